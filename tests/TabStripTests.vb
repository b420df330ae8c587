Imports BizControls
Imports TabCancel = BizControls.TabToolStrip.TabCancelEventArgs
Imports TabArgs = BizControls.TabToolStrip.TabEventArgs

''' <summary>
''' TabStripControl, TabToolStrip and TabToolStripOld, run unlicensed.
''' </summary>
Public Class TabStripTests

    ''' <summary>
    ''' Builds an unshown strip with tabs "Tab 1" to "Tab count".
    ''' </summary>
    Private Shared Function NewTabStrip(count As Integer) As TabToolStrip
        Dim ts As New TabToolStrip
        For i = 1 To count
            ts.AddNewTab("Tab " & i)
        Next
        Return ts
    End Function

    ''' <summary>
    ''' Eight tabs in a 300 px control overflow their panel. Each scroll step moves the tabs by 24
    ''' px, clamped between 0 and the panel's right edge.
    ''' </summary>
    <Fact>
    Sub TabStripControlScrollsTabsInsidePanelAndStopsAtItsEdges()
        Dim tsc As New TabStripControl With {.Width = 300}
        For i = 1 To 8
            tsc.Tabs.AddNewTab("Tab number " & i)
        Next
        Using f = ShowInForm(tsc)
            Dim panel As Control = tsc.Tabs.Parent
            ' edge is the lowest Left the tabs can reach, where their right end meets the panel's
            ' right side. For example, a 250 px panel and 800 px of tabs give -550.
            Dim edge As Integer = panel.Width - tsc.Tabs.Width
            ' edge < -48 ensures that the two forward steps below are not clamped.
            Assert.True(edge < -48)
            tsc.ScrollForward() : tsc.ScrollForward()
            Assert.Equal(-48, tsc.Tabs.Left)
            tsc.ScrollBack()
            Assert.Equal(-24, tsc.Tabs.Left)
            ' From -24, the first step back reaches 0, and the second would go to +24 but stays at
            ' 0.
            tsc.ScrollBack() : tsc.ScrollBack()
            Assert.Equal(0, tsc.Tabs.Left)
            tsc.ScrollToEnd()
            Assert.Equal(edge, tsc.Tabs.Left)
            ' At the end, a further forward step stays clamped at edge.
            tsc.ScrollForward()
            Assert.Equal(edge, tsc.Tabs.Left)
            tsc.ScrollToBeginning()
            Assert.Equal(0, tsc.Tabs.Left)

            tsc.Tabs.ActivateTab(7)
            ' Activating the last tab scrolls it into view with its right edge on the panel's
            ' right side. Its Bounds.Right is in strip coordinates, so Left is added to get panel
            ' coordinates.
            Assert.Equal(panel.Width, tsc.Tabs.ActiveTab.Bounds.Right + tsc.Tabs.Left)
            tsc.Tabs.ActivateTab(0)
            Assert.Equal(0, tsc.Tabs.Left)

            tsc.BackColorTop = Color.Red : tsc.BackColorBottom = Color.Blue
            ' UpdateStyle copies the control's gradient colours onto the inner tab strip.
            tsc.UpdateStyle()
            Assert.Equal(Color.Red, tsc.Tabs.BackColorTop)
            Assert.Equal(Color.Blue, tsc.Tabs.BackColorBottom)
        End Using
    End Sub

    ''' <summary>
    ''' Automatic names count only tabs added without a name, so the explicit "x" leaves the
    ''' numbering at "1", "2", "3". The tab given a colour gets Tag 2, and the others get Tag 1.
    ''' </summary>
    <Fact>
    Sub TabToolStripAddNewTabNamesAndTagsTabsAndActivatesTheFirst()
        Dim ts As New TabToolStrip
        ts.AddNewTab("Plain")
        ts.AddNewTab("Coloured", , Color.Yellow)
        ts.AddNewTab("Named", "x")
        ts.AddNewTab("Fourth")
        Assert.Equal({"1", "2", "x", "3"}, ts.Items.Cast(Of ToolStripItem).Select(Function(t) t.Name))
        Assert.Equal({1, 2, 1, 1}, ts.Items.Cast(Of ToolStripItem).Select(Function(t) CInt(t.Tag)))
        Assert.Equal(Color.Yellow, ts.Items(1).BackColor)
        ' No tab is active until the strip has been shown. Once shown, the first tab is active,
        ' checked and bold.
        Assert.Null(ts.ActiveTab)
        Using f = ShowInForm(ts)
            Assert.Equal(0, ts.ActiveIndex)
            Assert.True(DirectCast(ts.Items(0), ToolStripButton).Checked)
            Assert.True(ts.Items(0).Font.Bold)
        End Using
    End Sub

    ''' <summary>
    ''' TabActivating fires before TabActivated. Setting Cancel in the handler keeps the current tab
    ''' active, and activating another tab unchecks the previous one.
    ''' </summary>
    <Fact>
    Sub TabToolStripActivateTabRaisesEventsAndCancelKeepsTheActiveTab()
        Dim ts = NewTabStrip(3)
        Using f = ShowInForm(ts)
            Dim log As New List(Of String), cancel As Boolean
            ' The ByRef parameter lets the handler's Cancel reach the strip.
            AddHandler ts.TabActivating, Sub(ByRef s As Object, ByRef e As TabCancel)
                                             log.Add("activating " & e.TabItem.Text) : e.Cancel = cancel
                                         End Sub
            AddHandler ts.TabActivated, Sub(ByRef s As Object, ByRef e As TabArgs) log.Add("activated " & e.TabItem.Text)
            ts.ActivateTab(2)
            Assert.Equal({"activating Tab 3", "activated Tab 3"}, log)
            Assert.Same(ts.Items(2), ts.ActiveTab)
            Assert.False(DirectCast(ts.Items(0), ToolStripButton).Checked)
            cancel = True
            ts.ActivateTab(ts.Items(1))
            Assert.Same(ts.Items(2), ts.ActiveTab)
            Assert.Equal(2, ts.ActiveIndex)
        End Using
    End Sub

    ''' <summary>
    ''' Trace: the first close of Tab 3 is cancelled, so 4 tabs remain. The second close logs
    ''' closing and closed, and the left neighbour Tab 2 becomes active. Closing the active Tab 1
    ''' leaves Tab 2 (now at index 0) active. Then Tab 4 is activated at index 1, and closing Tab 2
    ''' moves it to index 0. That makes 7 log entries, and removing a button that is not in the
    ''' strip adds none.
    ''' </summary>
    <Fact>
    Sub TabToolStripRemoveTabRaisesEventsAndActivatesLeftNeighbour()
        Dim ts = NewTabStrip(4)
        Using f = ShowInForm(ts)
            Dim log As New List(Of String), cancel As Boolean = True
            AddHandler ts.TabClosing, Sub(ByRef s As Object, ByRef e As TabCancel)
                                          log.Add("closing " & e.TabItem.Text) : e.Cancel = cancel
                                      End Sub
            AddHandler ts.TabClosed, Sub(ByRef s As Object, ByRef e As TabArgs) log.Add("closed " & e.TabItem.Text)
            ts.ActivateTab(2)
            ts.RemoveTab(ts.Items(2))
            ' The closing handler cancelled the removal, so all 4 tabs remain.
            Assert.Equal(4, ts.Count)
            cancel = False
            ts.RemoveTab(ts.Items(2))
            Assert.Equal({"closing Tab 3", "closing Tab 3", "closed Tab 3"}, log)
            Assert.Equal("Tab 2", ts.ActiveTab.Text)
            ts.ActivateTab(0)
            ts.RemoveTab(ts.Items(0))
            Assert.Equal("Tab 2", ts.ActiveTab.Text)
            ' Closing a tab left of the active one moves the active index with it.
            ts.ActivateTab(1)
            ts.RemoveTab(ts.Items(0))
            Assert.Equal(0, ts.ActiveIndex)
            ' The button belongs to no strip, so no event is raised and the log stays at 7.
            ts.RemoveTab(New ToolStripButton("stranger"))
            Assert.Equal(7, log.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Trace: the first tab is active at index 0, so MoveTabLeft does nothing and raises nothing.
    ''' The three MoveTabRight calls go 0→1 and 1→2 and then stop at the end, logging 1 and 2. The
    ''' last MoveTabLeft goes 2→1. The order ends as Tab 2, Tab 3, Tab 1 before that last move.
    ''' </summary>
    <Fact>
    Sub TabToolStripMovesActiveTabAndRaisesTabsReordered()
        Dim ts = NewTabStrip(3)
        Using f = ShowInForm(ts)
            Dim moves As New List(Of Integer)
            AddHandler ts.TabsReordered, Sub(ByRef s As Object, ByRef e As TabToolStrip.ActiveTabEventArgs) moves.Add(e.ActiveTabIndex)
            ts.MoveTabLeft()
            ts.MoveTabRight() : ts.MoveTabRight() : ts.MoveTabRight()
            Assert.Equal({"Tab 2", "Tab 3", "Tab 1"}, ts.Items.Cast(Of ToolStripItem).Select(Function(t) t.Text))
            ts.MoveTabLeft()
            Assert.Equal({1, 2, 1}, moves)
            Assert.Equal(1, ts.ActiveIndex)
        End Using
    End Sub

    ''' <summary>
    ''' A double-click opens an edit box over the active tab, filled with its text. Typing renames
    ''' the tab at once, and validation hides the box and keeps the name.
    ''' </summary>
    <Fact>
    Sub TabToolStripDoubleClickOpensEditBoxThatRenamesActiveTab()
        Dim ts = NewTabStrip(2)
        Using f = ShowInForm(ts)
            ts.ActivateTab(1)
            Raise(ts, "DoubleClick", EventArgs.Empty)
            Assert.True(ts.EditBox.Visible)
            Assert.Equal("Tab 2", ts.EditBox.Text)
            Dim tab As Rectangle = ts.ActiveTab.Bounds
            ' EditBox.Left is in form coordinates, so the strip's Left is added to the tab's
            ' bounds.
            Assert.InRange(ts.EditBox.Left, ts.Left + tab.Left, ts.Left + tab.Right)
            ts.EditBox.Text = "Renamed"
            Assert.Equal("Renamed", ts.ActiveTab.Text)
            ' Validating and then Validated are raised in the order the framework uses when focus
            ' leaves the box.
            Raise(ts.EditBox, "Validating", New CancelEventArgs)
            Raise(ts.EditBox, "Validated", EventArgs.Empty)
            Assert.False(ts.EditBox.Visible)
            Assert.Equal("Renamed", ts.Items(1).Text)
        End Using
    End Sub

    <Fact>
    Sub TabToolStripShowWaitIconAndIndexLookups()
        Dim ts = NewTabStrip(2)
        Using f = ShowInForm(ts)
            ' "2" is the automatic name of the second tab. Showing the wait icon sets an image
            ' with ImageAndText, and hiding it restores text only.
            ts.ShowWaitIcon("2", True)
            Assert.NotNull(ts.Items(1).Image)
            Assert.Equal(ToolStripItemDisplayStyle.ImageAndText, ts.Items(1).DisplayStyle)
            ts.ShowWaitIcon("2", False)
            Assert.Null(ts.Items(1).Image)
            Assert.Equal(ToolStripItemDisplayStyle.Text, ts.Items(1).DisplayStyle)

            Assert.Equal(1, ts.ZeroBasedTabIndex(ts.Items(1)))
            ' A tab that is not in the strip gives -1, and indexes out of range at either end give
            ' Nothing.
            Assert.Equal(-1, ts.ZeroBasedTabIndex(New ToolStripButton))
            Assert.Same(ts.Items(1), ts.GetTabFromZeroBasedIndex(1))
            Assert.Null(ts.GetTabFromZeroBasedIndex(2))
            Assert.Null(ts.GetTabFromZeroBasedIndex(-1))
        End Using
    End Sub

    ''' <summary>
    ''' Without a licence, a MouseDown inside a tab empties either kind of tab strip. The point is
    ''' 20 px right of and 5 px below the last tab's top left corner.
    ''' </summary>
    <Fact>
    Sub TabStripsUnlicensedClearTheirItemsOnMouseDown()
        Dim ts = NewTabStrip(2)
        ' Top 40 keeps the old strip clear of the first one.
        Dim old As New TabToolStripOld With {.Top = 40}
        old.AddNewTab("Alpha")
        Using f = ShowInForm(ts, old)
            For Each strip As ToolStrip In {ts, old}
                Dim tab As Rectangle = strip.Items(strip.Items.Count - 1).Bounds
                Raise(strip, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, tab.Left + 20, tab.Top + 5, 0))
                Assert.Equal(0, strip.Items.Count)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' With the scroll panel shown, five items (the last one a label) come before the tabs, so two
    ''' tabs make seven items. Hiding the panel leaves one item before the tabs. Tab indexes stay
    ''' zero-based over tabs only.
    ''' </summary>
    <Fact>
    Sub TabToolStripOldPutsScrollPanelBeforeTabsAndCountsTabsOnly()
        Dim old As New TabToolStripOld
        old.AddNewTab("Alpha") : old.AddNewTab("Beta")
        Using f = ShowInForm(old)
            Assert.Equal(5, old.StartTabIx)
            Assert.Equal(7, old.Items.Count)
            Assert.Equal(2, old.TabCount)
            Assert.IsType(Of ToolStripLabel)(old.Items(4))
            Assert.Equal("Alpha", old.GetTabFromZeroBasedIndex(0).Text)
            Assert.Equal(1, old.ZeroBasedTabIndex(old.Items(6)))
            ' Item 5 is the first tab, active and so bold.
            Assert.True(old.Items(5).Font.Bold)
            old.ShowScrollPanel = False
            Assert.Equal(1, old.StartTabIx)
            Assert.Equal(3, old.Items.Count)
            Assert.Equal("Beta", old.GetTabFromZeroBasedIndex(1).Text)
        End Using
    End Sub

    ''' <summary>
    ''' Trace: selecting C logs selecting and selected. A cancelled select of A logs only selecting.
    ''' A cancelled close of C logs only closing. The allowed close logs closing and closed, then
    ''' selects the left neighbour B with both of its events.
    ''' </summary>
    <Fact>
    Sub TabToolStripOldSelectsAndRemovesTabsWithEvents()
        Dim old As New TabToolStripOld
        For Each name In {"A", "B", "C"}
            old.AddNewTab(name)
        Next
        Using f = ShowInForm(old)
            Dim log As New List(Of String), cancel As Boolean
            AddHandler old.TabSelecting, Sub(ByRef s As Object, ByRef e As TabToolStripOld.TabCancelEventArgs)
                                             log.Add("selecting " & e.ClickedItem.Text) : e.Cancel = cancel
                                         End Sub
            AddHandler old.TabSelected, Sub(ByRef s As Object, ByRef e As TabToolStripOld.TabEventArgs) log.Add("selected " & e.ClickedItem.Text)
            AddHandler old.TabClosing, Sub(ByRef s As Object, ByRef e As TabToolStripOld.TabCancelEventArgs)
                                           log.Add("closing " & e.ClickedItem.Text) : e.Cancel = cancel
                                       End Sub
            AddHandler old.TabClosed, Sub(ByRef s As Object, ByRef e As TabToolStripOld.TabEventArgs) log.Add("closed " & e.ClickedItem.Text)
            old.SelectTab(2)
            Assert.Equal("C", old.ActiveTab.Text)
            cancel = True
            old.SelectTab(0)
            old.RemoveTab(old.ActiveTab)
            Assert.Equal("C", old.ActiveTab.Text)
            cancel = False
            old.RemoveTab(old.ActiveTab)
            Assert.Equal("B", old.ActiveTab.Text)
            Assert.Equal({"selecting C", "selected C", "selecting A", "closing C", "closing C", "closed C", "selecting B", "selected B"}, log)
            ' The return value indexes Items, which include the panel items. The fourth argument
            ' makes the new tab active.
            Dim added As Integer = old.AddNewTab("D", , , True)
            Assert.Equal("D", old.Items(added).Text)
            Assert.Same(old.Items(added), old.ActiveTab)
        End Using
    End Sub

    ''' <summary>
    ''' Ten tabs in 400 px with no panel. Scrolling hides or shows tabs by Available, stops at both
    ''' ends, and selecting a hidden tab brings it back onto the main row.
    ''' </summary>
    <Fact>
    Sub TabToolStripOldScrollsTabsOnlyWhileTooNarrowAndBringsActiveTabIntoView()
        Dim old As New TabToolStripOld With {.Dock = DockStyle.None, .AutoSize = False, .Width = 400, .ShowScrollPanel = False}
        For i = 1 To 10
            old.AddNewTab("Tab " & i)
        Next
        Using f = ShowInForm(old)
            ' The function recounts hidden items on each call.
            Dim HiddenCount = Function() old.Items.Cast(Of ToolStripItem).Count(Function(t) Not t.Available)
            Dim first As ToolStripItem = old.GetTabFromZeroBasedIndex(0)
            old.ScrollToNext()
            Assert.False(first.Available)
            old.ScrollToEnd()
            Assert.Equal(ToolStripItemPlacement.Main, old.Items(old.Items.Count - 1).Placement)
            Dim hidden As Integer = HiddenCount()
            ' At the end, another ScrollToNext hides nothing more, and ScrollToPrevious shows one
            ' tab again.
            old.ScrollToNext()
            Assert.Equal(hidden, HiddenCount())
            old.ScrollToPrevious()
            Assert.Equal(hidden - 1, HiddenCount())

            ' Closing the first shown tab while active selects the hidden tab on its left.
            Dim shown As ToolStripItem = old.Items.Cast(Of ToolStripItem).First(Function(t) t.Available AndAlso TypeOf t.Tag Is Integer)
            old.SelectTab(shown)
            old.RemoveTab(shown)
            Dim active As ToolStripItem = old.ActiveTab
            ' Messages are pumped for up to 3 seconds, stopping as soon as the new active tab
            ' reaches the main row, so work queued by the removal gets to run before the asserts.
            Dim waited As Stopwatch = Stopwatch.StartNew()
            While active.Placement <> ToolStripItemPlacement.Main AndAlso waited.ElapsedMilliseconds < 3000
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Assert.True(active.Available)
            Assert.Equal(ToolStripItemPlacement.Main, active.Placement)

            ' Scrolling to the beginning leaves no item hidden.
            old.ScrollToBeginning()
            Assert.Equal(0, HiddenCount())
        End Using
    End Sub
End Class
