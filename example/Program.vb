''' <summary>
''' One form that hosts each control of the library once. It sets no licence code, so the strips
''' run unlicensed, as the README says.
''' </summary>
Module Program
    Sub Main()
        Application.EnableVisualStyles()
        Dim form As New Form With {.Text = "BizControls example", .ClientSize = New Size(760, 560)}

        Dim tabStrip As New TabStripControl With {.Location = New Point(10, 10), .Width = 740}
        tabStrip.Tabs.AddNewTab("Customers")
        tabStrip.Tabs.AddNewTab("Invoices", , Color.LightSkyBlue)
        tabStrip.Tabs.AddNewTab("Reports")

        Dim oldTabs As New TabToolStripOld With {.Dock = DockStyle.None, .Location = New Point(10, 55)}
        For Each name In {"January", "February", "March"}
            oldTabs.AddNewTab(name)
        Next

        Dim navi As New NaviToolStripVer2 With {.Dock = DockStyle.None, .Location = New Point(10, 95)}
        navi.Items.Add(New ToolStripButton("Home") With {.Tag = 1})
        navi.Items.Add(New ToolStripButton("Documents") With {.Tag = 1})
        navi.Items.Add(New ToolStripButton("Settings") With {.Tag = 2})

        Dim hosts As New ToolStrip With {.Dock = DockStyle.None, .Location = New Point(10, 135)}
        Dim search As New SearchBoxToolStripControlHost("Search...") With {.Width = 200}
        ' Mono sizes a hosted control by its preferred size, which a search box gets only when shown.
        search.SearchBoxToolStrip.MinimumSize = New Size(200, 22)
        hosts.Items.Add(search)
        hosts.Items.Add(New ZoomSliderToolStripControlHost)
        hosts.Items.Add(New bizToolStripControlHost(New CheckBox With {.Text = "Draft", .AutoSize = True}) With {.CheckOnClick = True})

        Dim buttons As New ToolStrip With {.Dock = DockStyle.None, .Location = New Point(10, 180), .Renderer = New ToolStripBizRenderer}
        For Each tag In {"L", "M", "R"}
            buttons.Items.Add(New ToolStripButton("Day " & tag) With {.Tag = tag})
        Next
        buttons.Items.Add(New ToolStripDropDownButton("View", Nothing, New ToolStripMenuItem("List"), New ToolStripMenuItem("Cards")))
        buttons.Items.Add(New ToolStripSplitButton("Print", Nothing, New ToolStripMenuItem("Preview")))

        ' Under Mono a new Dock resets the layout style, so the vertical one is set again after it.
        Dim section As New SectionToolStrip With {.Dock = DockStyle.None, .LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow, .Location = New Point(10, 225)}
        Dim dropDown As New DropDownToolStrip With {.Dock = DockStyle.None, .LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow, .Location = New Point(160, 225)}
        For Each strip As ToolStrip In {section, dropDown}
            For Each caption In {"Header", "First", "Second", "Third"}
                strip.Items.Add(New ToolStripButton(caption))
            Next
        Next

        Dim textBox As New xTextBox With {.Location = New Point(320, 225), .Width = 200, .Text = "Validated text"}
        Dim richTextBox As New xRichTextBox With {.Location = New Point(320, 260), .Size = New Size(200, 80), .Text = "Rich text"}
        Dim tabControl As New xTabControl With {.Location = New Point(10, 360), .Size = New Size(510, 180)}
        tabControl.TabPages.Add(New xTabPage With {.Text = "Orders", .Description1 = "Orders", .Description2 = "Open orders"})
        tabControl.TabPages.Add(New xTabPage With {.Text = "Stock", .Description1 = "Stock", .Description2 = "Items in stock"})

        form.Controls.AddRange({tabStrip, oldTabs, navi, hosts, buttons, section, dropDown, textBox, richTextBox, tabControl})
        ' Mono validates hidden controls too when a form closes, and the empty rename boxes would refuse it.
        For Each renameBox In {tabStrip.Tabs.EditBox, oldTabs.EditBox, tabControl.xtbRepID}
            renameBox.CausesValidation = False
        Next
        Application.Run(form)
    End Sub
End Module
