Imports BizControls

''' <summary>
''' The outlines and frames that the renderers and controls paint.
''' </summary>
Public Class PaintingTests

    ''' <summary>
    ''' Shows three tabs with the second one active. The bottom line should be dark gray at both
    ''' ends of the strip and white under the middle of the active tab, so that tab looks open
    ''' toward whatever lies below it. The close glyph is sampled at rest and again after a hover.
    ''' </summary>
    <Fact>
    Sub TabToolStripOpensBottomLineUnderActiveTabAndHighlightsCloseGlyphOnHover()
        Dim ts As New TabToolStrip
        For Each name In {"One", "Two", "Three"}
            ts.AddNewTab(name)
        Next
        ' Bounds and Height mean something only after ShowInForm has created the strip and laid it
        ' out, so every measurement happens inside the Using block.
        Using f = ShowInForm(ts)
            ' The index is zero-based, so this activates "Two".
            ts.ActivateTab(1)
            Dim tab As Rectangle = ts.ActiveTab.Bounds
            ' Height - 1 is the last pixel row, where the bottom line runs.
            Dim bottom As Integer = ts.Height - 1
            Dim bmp = Snapshot(ts)
            ' x = 3 lies left of the first tab, where the line should stay closed.
            Assert.True(SameColor(Color.DarkGray, bmp.GetPixel(3, bottom)))
            Assert.True(SameColor(Color.White, bmp.GetPixel(tab.Left + tab.Width \ 2, bottom)))
            ' Width - 3 samples the line near the right end of the strip.
            Assert.True(SameColor(Color.DarkGray, bmp.GetPixel(ts.Width - 3, bottom)))
            ' The X's centre, in the zone 6 to 20 px left of the tab's right edge.
            Dim glyph As New Point(tab.Right - 13, tab.Top + tab.Height \ 2)
            ' Before any hover, the middle of the X is drawn in the plain dark gray.
            Assert.True(SameColor(Color.DarkGray, bmp.GetPixel(glyph.X, glyph.Y)))

            ' Calling OnMouseMove with the glyph's centre stands in for a real pointer, so the
            ' strip's hover handling runs without moving the mouse.
            Raise(ts, "MouseMove", New MouseEventArgs(MouseButtons.None, 0, glyph.X, glyph.Y, 0))
            ' A fresh snapshot is needed here, because the first bitmap still holds the unhovered
            ' painting.
            Assert.True(SameColor(Color.NavajoWhite, Snapshot(ts).GetPixel(glyph.X, glyph.Y)))
        End Using
    End Sub

    ''' <summary>
    ''' Two tabs with the second one selected. The bottom line is dark under the first tab and white
    ''' under the second. The second tab's right edge keeps its dark outline at half height.
    ''' </summary>
    <Fact>
    Sub TabToolStripOldOpensBottomLineUnderSelectedTab()
        Dim ts As New TabToolStripOld
        ts.AddNewTab("Alpha") : ts.AddNewTab("Beta")
        Using f = ShowInForm(ts)
            ts.SelectTab(1)
            ' GetTabFromZeroBasedIndex counts tabs only. The scroll panel items in front of them
            ' are skipped, as TabToolStripOldPutsScrollPanelBeforeTabsAndCountsTabsOnly shows.
            Dim first As Rectangle = ts.GetTabFromZeroBasedIndex(0).Bounds
            Dim second As Rectangle = ts.GetTabFromZeroBasedIndex(1).Bounds
            Dim bmp = Snapshot(ts)
            Assert.True(SameColor(Color.DarkGray, bmp.GetPixel(first.Left + first.Width \ 2, ts.Height - 1)))
            Assert.True(SameColor(Color.White, bmp.GetPixel(second.Left + second.Width \ 2, ts.Height - 1)))
            ' Rectangle.Right is exclusive, so Right - 1 is the last column of the tab, where its
            ' outline sits.
            Assert.True(SameColor(Color.DarkGray, bmp.GetPixel(second.Right - 1, second.Top + second.Height \ 2)))
        End Using
    End Sub

    ''' <summary>
    ''' Both gradient colours are red, so any dark gray pixel must come from an outline. Each tab
    ''' should be outlined on its left edge, its right edge and the bottom line under its middle.
    ''' </summary>
    <Fact>
    Sub NaviToolStripOutlinesEveryTabOnItsColours()
        Dim navi As New NaviToolStripVer2 With {.BackColorTop = Color.Red, .BackColorBottom = Color.Red}
        navi.Items.Add(New ToolStripButton("Home") With {.Tag = 1})
        navi.Items.Add(New ToolStripButton("Documents") With {.Tag = 2})
        Using f = ShowInForm(navi)
            Dim bmp = Snapshot(navi)
            For Each tab As ToolStripItem In navi.Items
                Dim r As Rectangle = tab.Bounds
                Assert.True(SameColor(Color.DarkGray, bmp.GetPixel(r.Left, r.Top + r.Height \ 2)))
                Assert.True(SameColor(Color.DarkGray, bmp.GetPixel(r.Right - 1, r.Top + r.Height \ 2)))
                Assert.True(SameColor(Color.DarkGray, bmp.GetPixel(r.Left + r.Width \ 2, navi.Height - 1)))
            Next
            ' Near the top right corner, away from the two short tabs, the background should show
            ' plain red.
            Assert.True(SameColor(Color.Red, bmp.GetPixel(navi.Width - 3, 3)))
        End Using
    End Sub

    ''' <summary>
    ''' A checked button under ToolStripBizRenderer should be filled PapayaWhip inside and outlined
    ''' in orange along its top and right edges.
    ''' </summary>
    <Fact>
    Sub ToolStripBizRendererFillsCheckedButtonPapayaWhipInOrangeOutline()
        Dim strip As New ToolStrip With {.Renderer = New ToolStripBizRenderer}
        Dim btn As New ToolStripButton("Common") With {.Checked = True}
        strip.Items.Add(btn)
        Using f = ShowInForm(strip)
            Dim r As Rectangle = btn.Bounds
            Dim bmp = Snapshot(strip)
            ' The 3 px inset keeps the sample off the outline and off any rounded corner.
            Assert.True(SameColor(Color.PapayaWhip, bmp.GetPixel(r.Left + 3, r.Top + 3)))
            Assert.True(SameColor(Color.Orange, bmp.GetPixel(r.Left + r.Width \ 2, r.Top)))
            Assert.True(SameColor(Color.Orange, bmp.GetPixel(r.Right - 1, r.Top + r.Height \ 2)))
        End Using
    End Sub

    ''' <summary>
    ''' Selecting the split button should give each half its own orange outline and draw the drop
    ''' arrow in the item's ForeColor. Red is used as that ForeColor so the arrow's pixels can be
    ''' counted.
    ''' </summary>
    <Fact>
    Sub ToolStripBizRendererOutlinesSplitButtonHalvesAndDrawsArrowWhileSelected()
        Dim strip As New ToolStrip With {.Renderer = New ToolStripBizRenderer}
        Dim split As New ToolStripSplitButton("Split") With {.ForeColor = Color.Red}
        strip.Items.Add(New ToolStripButton("Before"))
        strip.Items.Add(split)
        Using f = ShowInForm(strip)
            ' Select puts the item in its selected state, so the renderer paints the outlines and
            ' arrow that the asserts look for.
            split.Select()
            ' The two halves in the item's own coordinates, moved to the item's place in the strip.
            Dim dd As Integer = split.DropDownButtonWidth
            ' Item bounds are in strip coordinates, so these rectangles line up with the pixels of
            ' the strip's snapshot.
            Dim button As New Rectangle(split.Bounds.Left, split.Bounds.Top, split.Width - dd, split.Height)
            Dim arrow As New Rectangle(split.Bounds.Right - dd, split.Bounds.Top, dd, split.Height)
            Dim bmp = Snapshot(strip)
            ' Counts red pixels inside the arrow half only; the "Split" caption lies in the button
            ' half.
            Dim red As Integer = 0
            For x = arrow.Left To arrow.Right - 1
                For y = arrow.Top To arrow.Bottom - 1
                    If SameColor(Color.Red, bmp.GetPixel(x, y)) Then red += 1
                Next
            Next
            ' At least 3 red pixels prove an arrow was drawn, and at most 40 rule out the whole
            ' arrow half being filled red.
            Assert.InRange(red, 3, 40)
            ' The button half should have an orange left edge and top edge, and the arrow half an
            ' orange top edge and right edge.
            Assert.True(SameColor(Color.Orange, bmp.GetPixel(button.Left, button.Top + button.Height \ 2)))
            Assert.True(SameColor(Color.Orange, bmp.GetPixel(button.Left + button.Width \ 2, button.Top)))
            Assert.True(SameColor(Color.Orange, bmp.GetPixel(arrow.Left + arrow.Width \ 2, arrow.Top)))
            Assert.True(SameColor(Color.Orange, bmp.GetPixel(arrow.Right - 1, arrow.Top + arrow.Height \ 2)))
        End Using
    End Sub

    ''' <summary>
    ''' The host's frame should be Gainsboro at rest, orange while the hosted child has the mouse,
    ''' and Gainsboro again after the mouse leaves. The hover is raised on the child, not the host,
    ''' so the host has to follow its child's events.
    ''' </summary>
    <Fact>
    Sub BizToolStripControlHostFrameTakesSelBorderColorWhileChildIsHovered()
        Dim strip As New ToolStrip
        Dim child As New CheckBox With {.Text = "Check"}
        Dim host As New bizToolStripControlHost(child)
        strip.Items.Add(host)
        Using f = ShowInForm(strip)
            Dim r As Rectangle = host.Bounds
            ' The frame is sampled one row below the item's top edge, at half width.
            Dim frame As New Point(r.Left + r.Width \ 2, r.Top + 1)
            Assert.True(SameColor(Color.Gainsboro, Snapshot(strip).GetPixel(frame.X, frame.Y)))
            Raise(child, "MouseEnter", EventArgs.Empty)
            Assert.True(SameColor(Color.Orange, Snapshot(strip).GetPixel(frame.X, frame.Y)))
            Raise(child, "MouseLeave", EventArgs.Empty)
            Assert.True(SameColor(Color.Gainsboro, Snapshot(strip).GetPixel(frame.X, frame.Y)))
        End Using
    End Sub

    ''' <summary>
    ''' OnPaint is called directly with a Graphics on a 160 by 60 bitmap, so the bitmap holds
    ''' exactly what the control's paint handler draws.
    ''' </summary>
    <Fact>
    Sub XRichTextBoxHasNoBorderStyleAndPaintsItsGradientFrameAndText()
        Dim rtb As New xRichTextBox With {.Size = New Size(160, 60), .Text = "Rich text",
            .BackColorTop = Color.Yellow, .BackColorBottom = Color.Blue, .BorderColor = Color.Red}
        Using f = ShowInForm(rtb), bmp As New Bitmap(160, 60), g = Graphics.FromImage(bmp)
            ' With BorderStyle None, any border seen below must come from the control's own
            ' painting.
            Assert.Equal(BorderStyle.None, rtb.BorderStyle)
            Raise(rtb, "Paint", New PaintEventArgs(g, rtb.ClientRectangle))
            Dim r As Rectangle = rtb.ClientRectangle
            Assert.True(SameColor(Color.Red, bmp.GetPixel(0, r.Height \ 2)))
            Assert.True(SameColor(Color.Red, bmp.GetPixel(r.Width - 1, r.Height \ 2)))
            ' x = Width - 5 keeps clear of the text and the border, and rows 1 and Height - 2 lie
            ' just inside the frame. Yellow (255,255,0) at the top gives R > 200 and B < 50; blue
            ' (0,0,255) at the bottom gives the reverse.
            Dim top As Color = bmp.GetPixel(r.Width - 5, 1), low As Color = bmp.GetPixel(r.Width - 5, r.Height - 2)
            Assert.True(top.R > 200 AndAlso top.B < 50, top.ToString)
            Assert.True(low.B > 200 AndAlso low.R < 50, low.ToString)
            ' GetBrightness of yellow, blue and red is (max + min) / 2 = 0.5, so neither the
            ' gradient nor the border counts as dark. Pixels under 0.2 in the top 20 rows can only
            ' come from the text.
            Dim dark As Integer = 0
            For x = 1 To r.Width - 2
                For y = 1 To 20
                    If bmp.GetPixel(x, y).GetBrightness < 0.2 Then dark += 1
                Next
            Next
            Assert.True(dark > 10, "text pixels: " & dark)
        End Using
    End Sub

    ''' <summary>
    ''' The panel beside the tabs should carry the control's gradient (all red here) and end in a
    ''' dark gray line on its bottom row.
    ''' </summary>
    <Fact>
    Sub TabStripControlPanelBesideTabsCarriesGradientAndBottomLine()
        Dim tsc As New TabStripControl With {.Width = 650, .BackColorTop = Color.Red, .BackColorBottom = Color.Red}
        tsc.Tabs.AddNewTab("One")
        Using f = ShowInForm(tsc)
            ' The cell at column 0, row 0 of the main layout panel holds the control that is
            ' sampled.
            Dim bmp = Snapshot(tsc.TableLayoutPanelMain.GetControlFromPosition(0, 0))
            Assert.True(SameColor(Color.Red, bmp.GetPixel(bmp.Width - 5, 3)))
            Assert.True(SameColor(Color.DarkGray, bmp.GetPixel(bmp.Width - 5, bmp.Height - 1)))
        End Using
    End Sub
End Class
