Imports BizControls

''' <summary>
''' The navigation, search, section, drop-down and zoom strips, the control host and the
''' ToolStripBizRenderer's styles, run unlicensed.
''' </summary>
Public Class StripTests

    ''' <summary>
    ''' Copies the items into a list at the moment of the call, so each call after a width change
    ''' reads the new widths and placements.
    ''' </summary>
    Private Shared Function Tabs(strip As ToolStrip) As List(Of ToolStripItem)
        Return strip.Items.Cast(Of ToolStripItem).ToList()
    End Function

    ''' <summary>
    ''' At first the tabs shrink in proportion to their full widths. When even that is too wide,
    ''' each tab on the main row drops to 24 px and the rest move into the overflow.
    ''' </summary>
    <Fact>
    Sub NaviToolStripShrinksTabsInProportionThenToMinimumAndOverflow()
        ' Dock None with AutoSize off lets Width alone decide how much room the tabs get.
        Dim navi As New NaviToolStripVer2 With {.Dock = DockStyle.None, .AutoSize = False, .Width = 650}
        For Each caption In {"Home", "Documents and files", "Settings of the program"}
            navi.Items.Add(New ToolStripButton(caption) With {.Tag = 1})
        Next
        ' Under Mono a strip's items count as visible at creation only once laid out in a shown form.
        Using f = ShowInForm()
            navi.PerformLayout()
            f.Controls.Add(navi)
            ' At 650 px all three captions fit, so these are the tabs' full widths.
            Dim full As Integer() = Tabs(navi).Select(Function(t) t.Width).ToArray()
            ' Taking 40 px off forces the tabs to shrink. For example, if the widths summed to
            ' 400, the strip would get 360, and proportional shrinking would leave every tab at
            ' about 0.9 of its width, which is under 0.95 and within 0.05 of the others.
            navi.Width = full.Sum() - 40
            Dim shrunk As Double() = Tabs(navi).Select(Function(t, i) t.Width / full(i)).ToArray()
            ' If the assert fails, the message lists every ratio.
            Assert.True(shrunk.All(Function(ratio) ratio < 0.95), String.Join(" ", shrunk))
            Assert.InRange(shrunk.Max() - shrunk.Min(), 0, 0.05)
            ' While shrinking is enough, the strip should not overflow.
            Assert.False(navi.CanOverflow)

            ' 60 px is too narrow even at the minimum width. The strip should switch CanOverflow
            ' on, keep main-row tabs at exactly 24 px and send at least one tab to the overflow.
            navi.Width = 60
            Assert.True(navi.CanOverflow)
            Assert.All(Tabs(navi).Where(Function(t) t.Placement = ToolStripItemPlacement.Main), Sub(t) Assert.Equal(24, t.Width))
            Assert.Contains(Tabs(navi), Function(t) t.Placement = ToolStripItemPlacement.Overflow)
        End Using
    End Sub

    ''' <summary>
    ''' Without a licence, any item click empties the strip.
    ''' </summary>
    <Fact>
    Sub NaviToolStripUnlicensedClearsItsItemsOnClick()
        Dim navi As New NaviToolStripVer2
        navi.Items.Add(New ToolStripButton("Home") With {.Tag = 1})
        navi.Items.Add(New ToolStripButton("Docs") With {.Tag = 2})
        Using f = ShowInForm(navi)
            Raise(navi, "ItemClicked", New ToolStripItemClickedEventArgs(navi.Items(1)))
            Assert.Equal(0, navi.Items.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Covers the search box's life cycle. The prompt shows gray and italic until text is typed.
    ''' Typed text is reported with CancelSearch False. Clearing reports an empty text with
    ''' CancelSearch True and swaps the buttons. The prompt text itself is never reported.
    ''' </summary>
    <Fact>
    Sub SearchBoxShowsPromptSendsTypedTextAndClears()
        Dim strip As New ToolStrip
        Dim host As New SearchBoxToolStripControlHost("Search here")
        strip.Items.Add(host)
        ' Under Mono the host leaves its strip undisposed, and a text box finalized at unload fails the run.
        Using f = ShowInForm(strip), sb As SearchBoxToolStrip = host.SearchBoxToolStrip
            Assert.Equal("Search here", sb.SearchBox.Text)
            Assert.Equal(Color.Gray, sb.SearchBox.ForeColor)
            Assert.True(sb.SearchBox.Font.Italic)
            Dim sent As New List(Of String)
            ' The handler's parameters are ByRef to match the event's delegate. Each report is
            ' logged as "Text|CancelSearch", for example "invoice|False".
            AddHandler sb.SearchTextChanged, Sub(ByRef s As Object, ByRef e As SearchBoxToolStrip.SearchEventArgs) sent.Add(e.Text & "|" & e.CancelSearch)

            sb.SearchBox.Text = "invoice"
            Assert.Equal("invoice|False", sent.Last())
            ' While the box holds text, the clear button is shown in place of the search button,
            ' and the font is no longer italic.
            Assert.True(sb.tsbtnClear.Available)
            Assert.False(sb.tsbtnSearch.Available)
            Assert.False(sb.SearchBox.Font.Italic)
            sb.tsbtnClear.PerformClick()
            Assert.Equal("", sb.SearchBox.Text)
            Assert.Equal("|True", sent.Last())
            Assert.False(sb.tsbtnClear.Available)
            ' Putting the prompt text back directly adds no new report. The last entry stays
            ' "|True", and no entry starts with "Search".
            sb.SearchBox.Text = "Search here"
            Assert.Equal("|True", sent.Last())
            Assert.DoesNotContain(sent, Function(s) s.StartsWith("Search"))
        End Using
    End Sub

    ''' <summary>
    ''' A strip whose first item is a button turns that button into a header with CheckOnClick. The
    ''' second strip starts with a label, so its button gets no CheckOnClick. Without a licence,
    ''' checking or unchecking the header leaves the strip's height unchanged.
    ''' </summary>
    <Fact>
    Sub SectionToolStripMakesFirstButtonItsHeaderAndUnlicensedKeepsItsHeight()
        Dim section As New SectionToolStrip With {.Dock = DockStyle.None}
        Dim header As New ToolStripButton("Header")
        section.Items.Add(header)
        section.Items.Add(New ToolStripButton("One"))
        section.Items.Add(New ToolStripButton("Two"))
        ' Left 200 keeps the two strips from overlapping in the form.
        Dim noHeader As New SectionToolStrip With {.Dock = DockStyle.None, .Left = 200}
        noHeader.Items.Add(New ToolStripLabel("Label"))
        noHeader.Items.Add(New ToolStripButton("Button"))
        Using f = ShowInForm(section, noHeader)
            Assert.True(header.CheckOnClick)
            Assert.False(DirectCast(noHeader.Items(1), ToolStripButton).CheckOnClick)
            Dim height As Integer = section.Height
            For Each check In {True, False}
                header.Checked = check
                ' The 100 ms pause and a pass of the message loop let any delayed resize happen
                ' before the height is compared.
                Threading.Thread.Sleep(100)
                Application.DoEvents()
                Assert.Equal(height, section.Height)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' A click or SelectItem checks the chosen item, makes it bold, copies its text onto the header
    ''' and raises SelectedItemChanged. Selecting the same item again, or the header itself, raises
    ''' nothing.
    ''' </summary>
    <Fact>
    Sub DropDownToolStripSelectsOneItemOntoItsHeader()
        Dim dd As New DropDownToolStrip With {.Dock = DockStyle.None}
        For Each caption In {"Choose", "Red", "Green"}
            dd.Items.Add(New ToolStripButton(caption))
        Next
        Dim header, red, green As ToolStripButton
        header = dd.Items(0) : red = dd.Items(1) : green = dd.Items(2)
        Using f = ShowInForm(dd)
            Dim selected As New List(Of String)
            AddHandler dd.SelectedItemChanged, Sub(ByRef s As Object, ByRef e As DropDownToolStrip.SelectedItemEventArgs) selected.Add(e.ClickedItem.Text)
            ' Calling OnItemClicked stands in for a user clicking "Red".
            Raise(dd, "ItemClicked", New ToolStripItemClickedEventArgs(red))
            Assert.True(red.Checked AndAlso red.Font.Bold)
            Assert.Equal("Red", header.Text)
            ' Reselecting red and then selecting the header add no events, so the log stays at
            ' {"Red"}.
            dd.SelectItem(red)
            dd.SelectItem(header)
            Assert.Equal({"Red"}, selected)
            dd.SelectItem(green)
            Assert.True(green.Checked AndAlso green.Font.Bold)
            ' Selecting green unmarks red, so at most one item is checked and bold at a time.
            Assert.False(red.Checked OrElse red.Font.Bold)
            Assert.Equal("Green", header.Text)
            Assert.Equal({"Red", "Green"}, selected)
        End Using
        ' A strip whose first item is no button has no header, so selecting only marks the item.
        Dim noHeader As New DropDownToolStrip With {.Dock = DockStyle.None}
        noHeader.Items.Add(New ToolStripLabel("Colour"))
        Dim blue As New ToolStripButton("Blue")
        noHeader.Items.Add(blue)
        Using f = ShowInForm(noHeader)
            ' Without a header, the item is still checked and bolded. The label keeps its text
            ' because nothing is copied onto it.
            Raise(noHeader, "ItemClicked", New ToolStripItemClickedEventArgs(blue))
            Assert.True(blue.Checked AndAlso blue.Font.Bold)
            noHeader.SelectItem(blue)
            Assert.Equal("Colour", noHeader.Items(0).Text)
        End Using
    End Sub

    ''' <summary>
    ''' The zoom factor starts at 1.0 and is clamped into ZoomMin..ZoomMax whether set directly or
    ''' stepped with the buttons. Without a licence, ZoomFactorChanged never fires, and item 0 keeps
    ''' showing "100%".
    ''' </summary>
    <Fact>
    Sub ZoomSliderKeepsFactorInRangeAndUnlicensedRaisesNothing()
        Dim strip As New ToolStrip
        Dim zoom As New ZoomSliderToolStripControlHost
        strip.Items.Add(zoom)
        Using f = ShowInForm(strip)
            Dim raised As Integer
            AddHandler zoom.ZoomFactorChanged, Sub(ByRef s As Object, ByRef e As ZoomSliderToolStripControlHost.ZoomEventArgs) raised += 1
            Assert.Equal(1.0, zoom.ZoomFactor)
            zoom.ZoomFactor = 9
            Assert.Equal(zoom.ZoomMax, zoom.ZoomFactor)
            ' Item 3 of the child strip serves as the plus button and item 1 as the minus button.
            Dim plus As ToolStripItem = zoom.ChildToolStrip.Items(3), minus As ToolStripItem = zoom.ChildToolStrip.Items(1)
            ' A MouseDown and MouseUp pair at (2, 2) inside the item stands in for a press and
            ' release. At ZoomMax, a step up must leave the factor where it is.
            Raise(plus, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
            Raise(plus, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
            Assert.Equal(zoom.ZoomMax, zoom.ZoomFactor)
            ' 0.01 lies below the range and is clamped up to ZoomMin.
            zoom.ZoomFactor = 0.01
            Assert.Equal(zoom.ZoomMin, zoom.ZoomFactor)
            Raise(minus, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
            Raise(minus, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
            Assert.Equal(zoom.ZoomMin, zoom.ZoomFactor)
            Assert.Equal(0, raised)
            Assert.Equal("100%", zoom.ChildToolStrip.Items(0).Text)
        End Using
    End Sub

    ''' <summary>
    ''' Hovering the child sets HostSelected and turns the child PapayaWhip; leaving restores its
    ''' own White. With CheckOnClick set, each MouseDown on the child toggles Checked.
    ''' </summary>
    <Fact>
    Sub BizToolStripControlHostColoursChildOnHoverAndTogglesCheckedOnMouseDown()
        Dim strip As New ToolStrip
        Dim child As New Label With {.Text = "Child", .BackColor = Color.White}
        Dim host As New bizToolStripControlHost(child) With {.CheckOnClick = True}
        strip.Items.Add(host)
        Using f = ShowInForm(strip)
            Raise(child, "MouseEnter", EventArgs.Empty)
            Assert.True(host.HostSelected)
            Assert.Equal(Color.PapayaWhip, child.BackColor)
            Raise(child, "MouseLeave", EventArgs.Empty)
            Assert.False(host.HostSelected)
            Assert.Equal(Color.White, child.BackColor)
            Raise(child, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
            Assert.True(host.Checked)
            Raise(child, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
            Assert.False(host.Checked)
        End Using
    End Sub

    ''' <summary>
    ''' Tags L, M, R, T and B choose which corners of a tab button are rounded, and "ddTabStyle"
    ''' gives a drop-down button the tab look. A checked tab is filled NavajoWhite, and an unchecked
    ''' tab keeps its own BackColor.
    ''' </summary>
    <Fact>
    Sub ToolStripBizRendererPaintsEachStyleInItsStateColours()
        Dim strip As New ToolStrip With {.Renderer = New ToolStripBizRenderer}
        For Each tag In {"L", "M", "R", "T", "B"}
            strip.Items.Add(New ToolStripButton("Tab " & tag) With {.Tag = tag, .BackColor = Color.LightBlue})
        Next
        DirectCast(strip.Items(0), ToolStripButton).Checked = True
        Dim dd As New ToolStripDropDownButton("Standard")
        Dim ddTab As New ToolStripDropDownButton("Tabbed") With {.Tag = "ddTabStyle", .BackColor = Color.LightGreen}
        Dim split As New ToolStripSplitButton("Split")
        strip.Items.AddRange({dd, ddTab, split})
        Using f = ShowInForm(strip)
            dd.Select()
            Dim bmp = Snapshot(strip)
            ' At turns item-relative coordinates into strip coordinates through the item's Bounds,
            ' so each tab can be sampled at its own corners.
            Dim At = Function(item As ToolStripItem, x As Integer, y As Integer) bmp.GetPixel(item.Bounds.Left + x, item.Bounds.Top + y)
            Dim Outlined = Function(item As ToolStripItem, x As Integer, y As Integer) SameColor(Color.DarkGray, At(item, x, y))
            ' w and h are the last column and last row of item 0. h is reused for the other tabs,
            ' which share its height.
            Dim w As Integer = strip.Items(0).Width - 1, h As Integer = strip.Items(0).Height - 1
            Assert.True(SameColor(Color.NavajoWhite, At(strip.Items(0), 3, 4)))
            Assert.True(SameColor(Color.LightBlue, At(strip.Items(1), 3, 4)))
            ' Rounded corners: L left, R right, T top, B bottom, M none.
            Assert.Equal({False, True, True, True}, {Outlined(strip.Items(0), 0, 0), Outlined(strip.Items(0), w, 0), Outlined(strip.Items(0), w, h), Outlined(strip.Items(0), w \ 2, h)})
            ' M has square corners on the left side as well.
            Assert.True(Outlined(strip.Items(1), 0, 0) AndAlso Outlined(strip.Items(1), 0, h))
            ' R is square at top left and rounded at top right, so the right corner is checked
            ' with that item's own width.
            Assert.Equal({True, False}, {Outlined(strip.Items(2), 0, 0), Outlined(strip.Items(2), strip.Items(2).Width - 1, 0)})
            ' T rounds the top-left corner and B the bottom-left, so the two asserts expect mirror
            ' results.
            Assert.Equal({False, True}, {Outlined(strip.Items(3), 0, 0), Outlined(strip.Items(3), 0, h)})
            Assert.Equal({True, False}, {Outlined(strip.Items(4), 0, 0), Outlined(strip.Items(4), 0, h)})
            ' The selected standard drop-down gets an orange top edge.
            Assert.True(SameColor(Color.Orange, At(dd, dd.Width \ 2, 0)))
            Dim hovered As Color = At(dd, 3, dd.Height - 2)
            ' Near the bottom of the hovered drop-down, the fill should have full red and blue
            ' under 190.
            Assert.True(hovered.R = 255 AndAlso hovered.B < 190, hovered.ToString)
            Assert.True(Outlined(ddTab, ddTab.Width \ 2, 0))
            Dim top As Color = At(ddTab, 3, 1), low As Color = At(ddTab, 3, ddTab.Height - 2)
            ' LightGreen has R = 144. R above 240 at the top means the gradient starts near white,
            ' and R under 175 at the bottom means it approaches the back colour.
            Assert.True(top.R > 240 AndAlso low.R < 175, top.ToString & low.ToString)
            ' The split button is not selected, so its top edge must not be orange.
            Assert.False(SameColor(Color.Orange, At(split, split.Width \ 2, 0)))
        End Using
    End Sub
End Class
