' Extends a TabControl so that xTabPage tabs show a close mark, a tooltip, drag reordering and
' in-place renaming. Tab text is Description1 followed by either padding or "  X". Mouse movement
' gives the hovered tab the X form and returns the others to padding. Hovering the right 20 pixels
' of a tab sets TabCloseMode to that tab's index; OnSelecting then cancels the selection and the
' next click closes the tab. A double-click lays the xtbRepID text box over the selected tab;
' typing changes the tab text live, and Validated stores it in Description1. TabTextEditMode
' blocks closing and moving while editing.
#Region "class xTabControl"
Public Class xTabControl
    Inherits System.Windows.Forms.TabControl

    ''' <summary>
    ''' Both suffixes are three characters long, so swapping them changes the tab width little.
    ''' </summary>
    Private Const PaddingTabStr As String = "   "
    Private Const CloseTabStr As String = "  X"

    ''' <summary>
    ''' Added to the parent rather than to this control so it can sit over a tab header; its bounds
    ''' are therefore in the parent's coordinates.
    ''' </summary>
    Public WithEvents xtbRepID As New xTextBox
    Public ToolTip1 As New System.Windows.Forms.ToolTip
    ''' <summary>
    ''' -1 when no close area is hovered; otherwise the index of the tab whose close area is under
    ''' the pointer.
    ''' </summary>
    Private TabCloseMode As Integer = -1
    Private TabToolTipOn As Boolean
    Private TabTextEditMode As Boolean

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        'xtbRepID
        With xtbRepID
            .Text = ""
            .Visible = False
            ' Needs Parent to be set by the time the control is created.
            Parent.Controls.Add(xtbRepID)
            .SendToBack()
            .BorderStyle = Windows.Forms.BorderStyle.None
            .BackColor = Color.White
            .FocusedColor = Color.White
            .MinimumSize = New Size(12, 24)
            .MinLength = 1
            .MaxLength = 100
            .AllowLeadingDigit = True
            .AllowWhiteSpace = True
            .DisallowedStr = "#$%&*~{}|,;"
        End With
    End Sub
    Protected Overrides Sub OnLayout(ByVal levent As System.Windows.Forms.LayoutEventArgs)
        MyBase.OnLayout(levent)

        Dim pg As xTabPage = TryCast(levent.AffectedControl, xTabPage)
        If pg IsNot Nothing Then
            If SelectedTab Is pg Then
                ' Only the selected page shows the close mark after a layout that concerns it.
                pg.Text = pg.Description1 & CloseTabStr
            Else
                pg.Text = pg.Description1
            End If
        End If

        RepositionTextBoxRepID()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        Cursor = Cursors.Default
        ' Leaving the control clears the close target and returns every non-selected tab to its
        ' padded text; the selected tab keeps its mark.
        TabCloseMode = -1
        Dim pg As xTabPage

        If TabPages.Count = 0 Then Exit Sub

        For i As Integer = 0 To TabPages.Count - 1
            pg = TryCast(TabPages(i), xTabPage)
            If pg IsNot Nothing AndAlso pg IsNot SelectedTab Then
                pg.Text = pg.Description1 & PaddingTabStr
                If xtbRepID.Visible Then RepositionTextBoxRepID()
            End If
        Next

        TabToolTipOn = False
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' beforix is the selected tab before this move; movetoix becomes the tab whose centre band
        ' is under the pointer, used for dragging.
        Dim beforix As Integer = SelectedIndex
        Dim movetoix As Integer = -1

        If TabPages.Count = 0 Then Exit Sub

        For i As Integer = 0 To TabPages.Count - 1
            Dim r As Rectangle = GetTabRect(i)
            Dim pg As xTabPage = TryCast(TabPages(i), xTabPage)
            If pg Is Nothing Then
                Continue For
            End If
            ' Strict comparisons, so a point exactly on a tab edge counts as outside.
            If r.Left < e.X And r.Right > e.X And r.Top < e.Y And r.Bottom > e.Y Then
                ' A drag targets a tab only within 25 pixels of its centre; for a tab spanning X
                ' 100 to 180, that is 115 to 165.
                If r.Left + r.Width / 2 - 25 < e.X And r.Left + r.Width / 2 + 25 > e.X Then movetoix = i

                ' Hover effects apply only while no mouse button is down.
                If e.Button = Windows.Forms.MouseButtons.None Then
                    If pg.Text <> pg.Description1 & CloseTabStr Then
                        pg.Text = pg.Description1 & CloseTabStr
                        If xtbRepID.Visible Then RepositionTextBoxRepID()
                    End If

                    ' The rightmost 20 pixels are the close area; the hand cursor and TabCloseMode
                    ' change only when the tab changes, not on every move.
                    If e.X > r.Right - 20 Then
                        If TabCloseMode <> i Then
                            Cursor = Cursors.Hand
                            TabCloseMode = i
                        End If
                    ElseIf TabCloseMode > -1 Then
                        Cursor = Cursors.Default
                        TabCloseMode = -1
                    End If

                    ' Over the leftmost 20 pixels the tooltip is cleared; elsewhere it shows
                    ' Description2. TabToolTipOn avoids setting it again on every move, and the
                    ' tooltip belongs to the whole control.
                    If e.X < r.Left + 20 Then
                        If TabToolTipOn Then
                            TabToolTipOn = False
                            ToolTip1.SetToolTip(Me, "")
                        End If
                    ElseIf Not TabToolTipOn Then
                        TabToolTipOn = True
                        ToolTip1.SetToolTip(Me, pg.Description2)
                    End If
                End If
            Else
                ' Tabs not under the pointer, apart from the one selected before this move, go
                ' back to padded text.
                If i <> beforix Then
                    If pg.Text <> pg.Description1 & PaddingTabStr Then
                        pg.Text = pg.Description1 & PaddingTabStr
                        If xtbRepID.Visible Then RepositionTextBoxRepID()
                    End If
                End If
            End If
        Next

        ' During a left drag, each move event shifts the selected tab one place toward the tab
        ' under the pointer. Because the moved tab stays selected, a long drag steps one position
        ' at a time.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Cursor = Cursors.Default
            If movetoix > -1 AndAlso movetoix <> beforix Then
                If movetoix < beforix Then
                    MoveTabLeft()
                ElseIf movetoix > beforix Then
                    MoveTabRight()
                End If
            End If
        ElseIf Cursor = Cursors.VSplit Then
            Cursor = Cursors.Default
        End If
    End Sub

    Protected Overrides Sub OnSelecting(ByVal e As System.Windows.Forms.TabControlCancelEventArgs)
        MyBase.OnSelecting(e)
        ' A press on a close area must not select the tab, so the following click closes it
        ' instead.
        If TabCloseMode > -1 Then
            e.Cancel = True
        End If
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnDoubleClick(e)
        ' Double-clicking inside a close area does not start renaming.
        If TabCloseMode > -1 Then Exit Sub

        Dim pg As xTabPage = TryCast(SelectedTab, xTabPage)
        If pg IsNot Nothing Then
            TabTextEditMode = True
            With xtbRepID
                .Text = pg.Description1
                .Visible = True
                .BringToFront()
                .Focus()
            End With
            RepositionTextBoxRepID()
        End If
    End Sub

    Private Sub RepositionTextBoxRepID()
        If Not Created OrElse Not xtbRepID.Visible Then Exit Sub
        Dim Ix As Integer = SelectedIndex
        If Ix = -1 Then Exit Sub
        Dim r As Rectangle = GetTabRect(Ix)
        ' Location is in the parent's coordinates, as the box is; with tab rect (100,0,80,22) and
        ' Location (10,30) the box gets bounds (114,32,74,22).
        Dim p As Point = Me.Location
        xtbRepID.Bounds = New Rectangle(p.X + r.X + 4, p.Y + r.Y + 2, r.Width - 6, r.Height)
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)

        ' While renaming, a click moves focus to the control, off the box, so its Validated
        ' handler can end the edit.
        If TabTextEditMode Then
            Focus()
        Else
            ' Outside edit mode, a click closes the tab under the close mark; with -1, CloseTab
            ' does nothing.
            CloseTab(TabCloseMode)
        End If
    End Sub

    ''' <summary>
    ''' Removes a TabPage from the collection
    ''' </summary>
    Sub CloseTab(ByVal Ix As Integer)
        If Ix = -1 OrElse TabTextEditMode Then Exit Sub
        Dim seltab As Boolean
        If Ix > TabPages.Count - 1 Then Exit Sub
        ' Cleared first, or OnSelecting would cancel the selection of the neighbour below.
        TabCloseMode = -1
        With Me
            ' DirectCast throws if the page at Ix is not an xTabPage.
            Dim pg As xTabPage = DirectCast(.TabPages.Item(Ix), xTabPage)
            If .SelectedTab Is pg Then seltab = True
            .TabPages.Remove(pg)
            ' Closing the selected tab selects the one before it, or the new first tab when index
            ' 0 was closed; e.g. closing selected index 2 of 4 selects index 1.
            If seltab Then
                If Ix > 0 Then Ix -= 1
                If .TabPages.Count > 0 Then .SelectedIndex = Ix
            End If
        End With
    End Sub

    Private Sub MoveTabLeft()
        If TabCloseMode > -1 OrElse TabTextEditMode Then Exit Sub
        With Me
            Dim pg As TabPage = .SelectedTab
            Dim ix As Integer = .SelectedIndex
            If ix > 0 Then
                ' Removing the page changes the selection, so it is selected again after being
                ' inserted one place earlier.
                .TabPages.Remove(pg)
                .TabPages.Insert(ix - 1, pg)
                .SelectedTab = pg
            End If
        End With
    End Sub

    Private Sub MoveTabRight()
        If TabCloseMode > -1 OrElse TabTextEditMode Then Exit Sub
        With Me
            Dim pg As TabPage = .SelectedTab
            Dim ix As Integer = .SelectedIndex
            If ix < .TabPages.Count - 1 Then
                ' Mirror of MoveTabLeft; the last tab cannot move right.
                .TabPages.Remove(pg)
                .TabPages.Insert(ix + 1, pg)
                .SelectedTab = pg
            End If
        End With
    End Sub

    Private Sub xtbRepID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xtbRepID.TextChanged
        If SelectedIndex > -1 Then
            ' Runs only while the box is shown and focused, so the Text assignment in
            ' OnDoubleClick, made before it is shown, does not change the tab; Description1 stays
            ' unchanged until Validated.
            If xtbRepID.Focused AndAlso xtbRepID.Visible Then
                SelectedTab.Text = xtbRepID.Text & PaddingTabStr
                RepositionTextBoxRepID()
            End If
        End If
    End Sub

    Private Sub xtbRepID_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles xtbRepID.Validated
        Dim pg As xTabPage = TryCast(SelectedTab, xTabPage)
        ' Stores the edited text even when unchanged, then hides the box and leaves edit mode so
        ' closing and moving work again.
        If pg IsNot Nothing Then pg.Description1 = xtbRepID.Text
        With xtbRepID
            .Visible = False
            .SendToBack()
        End With
        TabTextEditMode = False
    End Sub
End Class
#End Region

#Region "class xTabPage"
Public Class xTabPage
    Inherits System.Windows.Forms.TabPage

    ''' <summary>
    ''' Description1 is the base tab text that the suffixes are added to; Description2 is the
    ''' tooltip text.
    ''' </summary>
    Public Property Description1 As String
    Public Property Description2 As String


End Class
#End Region
