' A ToolStrip that shows its items as tabs. Tab buttons are ToolStripButtons whose numeric Tag is
' 1 or 2, and they sit after a fixed run of leading items: four scroll arrows plus a separator, or
' the separator alone. StartTabIx holds the length of that run, and every zero-based tab index is
' counted from it. Selecting and closing raise cancellable events first; then ActivateTab marks
' one button Checked and bold and passes it to the renderer, which also gets the close-glyph hover
' flag and the colors. Scrolling hides leading tabs by setting Available False and shows them
' again, driven by the arrow buttons and by a timer that steps until the active tab is laid out. A
' double-click opens a text box, placed in the parent over the active tab, that renames the tab as
' the user types.
Option Explicit On
Option Strict Off
Imports BizControls.myCommon
Public Class TabToolStripOld
    Inherits ToolStrip

    ''' <summary>
    ''' Also used as the edit box's minimum height.
    ''' </summary>
    Const btnMinWidth As Integer = 24   'pixels
    ''' <summary>
    ''' Milliseconds between steps of both scroll timers.
    ''' </summary>
    Const ScrollTmrInterval As Integer = 70
    ''' <summary>
    ''' Used in several ways: the number of mouse-move events before a drag reorders tabs, the extra
    ''' horizontal padding of each tab, the edit box's minimum width, and the width step while
    ''' renaming.
    ''' </summary>
    Const MouseDragSensitivity As Integer = 12  'pixels

    ''' <summary>
    ''' The tab last passed to ActivateTab, or Nothing after DeactivateTab; it is shared with the
    ''' renderer through MyRenderer.ActiveTab.
    ''' </summary>
    Public ActiveTab As ToolStripItem
    ''' <summary>
    ''' True while the pointer is inside the close glyph of the hovered tab; OnMouseMove sets it,
    ''' and closing, reordering and renaming all check it.
    ''' </summary>
    Private TabCloseBtnActive As Boolean
    ''' <summary>
    ''' Counts mouse-move events with the left button held, not pixels; it is reset when the button
    ''' is released.
    ''' </summary>
    Private MouseMoveCounter As Integer
    ''' <summary>
    ''' Items index of the first tab: 5 with the scroll panel (four arrows and the separator), 1
    ''' without it (separator only). Example: with the panel, tab 0 is Items(5).
    ''' </summary>
    Public StartTabIx As Integer
    ''' <summary>
    ''' Direction of the arrow auto-repeat, set on MouseDown and read by each timer tick.
    ''' </summary>
    Private ScrollRightYN As Boolean
    ''' <summary>
    ''' Remembers that a rename turned AutoSize off, so that EditBox_Validated turns it back on.
    ''' </summary>
    Private AutoSizeYN As Boolean
    ''' <summary>
    ''' Equals the renderer's TabSlope when tabs overlap, else 0; tabs get it as a negative left
    ''' margin and the separator as a positive one.
    ''' </summary>
    Private TabLeftMarginOffset As Integer
    ''' <summary>
    ''' Position the last closed tab had, in zero-based tab terms, used to choose the next tab to
    ''' select; -1 until a tab is closed.
    ''' </summary>
    Private RecentlyClosedTabZeroBasedIndex As Integer = -1

    Public Class TabCancelEventArgs
        Inherits CancelEventArgs
        ''' <summary>
        ''' The tab being selected or closed. Setting Cancel in a TabSelecting handler blocks the
        ''' activation; in a TabClosing handler it blocks the removal.
        ''' </summary>
        Public ClickedItem As ToolStripItem
        Sub New(ByRef tsi As ToolStripItem)
            ClickedItem = tsi
        End Sub
    End Class

    Public Class TabEventArgs
        Inherits EventArgs
        Public ClickedItem As ToolStripItem
        Sub New(ByRef tsi As ToolStripItem)
            ClickedItem = tsi
        End Sub
    End Class

    Private WithEvents tmrScrollTabsLeftRight As New Timer
    Private WithEvents tmrScrollActiveTabToView As New Timer
    Private WithEvents tsbtnLeftArrow As ToolStripButton
    Private WithEvents tsbtnRightArrow As ToolStripButton
    Private WithEvents tsbtnFirstArrow As ToolStripButton
    Private WithEvents tsbtnLastArrow As ToolStripButton
    Private tslblSeparator As New ToolStripLabel
    Private MyRenderer As New TabToolStripRendererOld
    Public WithEvents EditBox As New xTextBox

    Public Property AllowTabClose As Boolean = True
    Public Property AllowTabReorder As Boolean = True
    Public Property AllowTabRename As Boolean = True
    Public Property AutoActivateTabs As Boolean = True
    Private backing_TabCount As Integer
    ''' <summary>
    ''' Counts only buttons whose Tag is 1 or 2, so the arrows and the separator are excluded. The
    ''' value is recomputed on every read and the backing field is overwritten each time.
    ''' </summary>
    Public ReadOnly Property TabCount As Integer
        Get
            backing_TabCount = 0
            Dim t As Object
            For Each t In Me.Items
                If TypeOf t Is ToolStripButton Then
                    With CType(t, ToolStripButton)
                        If IsNumeric(.Tag) AndAlso (CInt(.Tag) = 1 OrElse CInt(.Tag) = 2) Then
                            backing_TabCount += 1
                        End If
                    End With
                End If
            Next
            Return backing_TabCount
        End Get
    End Property

    Private b_ShowScrollPanel As Boolean = True
    ''' <summary>
    ''' Changing this after creation rebuilds the leading items through UpdateStyleParams, which
    ''' also moves StartTabIx between 5 and 1.
    ''' </summary>
    Public Property ShowScrollPanel() As Boolean
        Get
            Return b_ShowScrollPanel
        End Get
        Set(ByVal value As Boolean)
            b_ShowScrollPanel = value
            If Me.Created Then
                UpdateStyleParams()
            End If
        End Set
    End Property

    Private b_TabsOverlap As Boolean = True
    Public Property TabsOverlap() As Boolean
        Get
            Return b_TabsOverlap
        End Get
        Set(ByVal value As Boolean)
            b_TabsOverlap = value
            If Me.Created Then
                UpdateStyleParams()
            End If
        End Set
    End Property

    Private b_BackColorTop As Color = Color.Gainsboro
    Public Property BackColorTop() As Color
        Get
            Return b_BackColorTop
        End Get
        Set(ByVal value As Color)
            b_BackColorTop = value
            If Me.Created Then
                UpdateStyleParams()
            End If
        End Set
    End Property

    Private b_BackColorBottom As Color = Color.GhostWhite
    Public Property BackColorBottom() As Color
        Get
            Return b_BackColorBottom
        End Get
        Set(ByVal value As Color)
            b_BackColorBottom = value
            If Me.Created Then
                UpdateStyleParams()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raised with cancellable args before a tab is removed; TabClosed follows after removal, while
    ''' ActiveTab may still point at the removed tab.
    ''' </summary>
    Public Event TabClosing(ByRef sender As Object, ByRef e As TabCancelEventArgs)
    Public Event TabClosed(ByRef sender As Object, ByRef e As TabEventArgs)
    Public Event TabSelecting(ByRef sender As Object, ByRef e As TabCancelEventArgs)
    Public Event TabSelected(ByRef sender As Object, ByRef e As TabEventArgs)

    Sub New()
        MyBase.New()
        ' Changes the UI culture of the whole calling thread, not only this control, when the
        ' setting is longer than one character.
        If Len(BizCtrlsUILang) > 1 Then Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(BizCtrlsUILang)
        Me.GripStyle = ToolStripGripStyle.Hidden
        Me.CanOverflow = False
        ' The custom renderer draws the tab shapes, the close glyph and the gradient from
        ' BackColorTop to BackColorBottom.
        Me.RenderMode = ToolStripRenderMode.ManagerRenderMode
        Me.Renderer = MyRenderer
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        UpdateStyleParams()
        ' Count > StartTabIx means at least one item follows the leading run, so tab 0 exists to
        ' select.
        If AutoActivateTabs AndAlso Me.Items.Count > StartTabIx Then
            SelectTab(0)
        End If
    End Sub

    ''' <summary>
    ''' The tab goes through the same cancel-then-activate sequence as a mouse click. The scroll
    ''' timer starts even when a handler cancels, so the current active tab is still brought into
    ''' view.
    ''' </summary>
    Public Sub SelectTab(ByVal tab As ToolStripItem)
        Dim ea As New TabCancelEventArgs(tab)

        RaiseEvent TabSelecting(Me, ea)
        If Not ea.Cancel Then
            ActivateTab(tab)
            RaiseEvent TabSelected(Me, New TabEventArgs(tab))
        End If

        ScrollActiveTabToView()
    End Sub

    Public Sub SelectTab(ByVal ZeroBasedIx As Integer)
        ' The zero-based index is shifted past the leading items; an index outside the collection
        ' makes the indexer throw.
        Dim tab As ToolStripItem = Me.Items(StartTabIx + ZeroBasedIx)
        Dim ea As New TabCancelEventArgs(tab)

        RaiseEvent TabSelecting(Me, ea)
        If Not ea.Cancel Then
            ActivateTab(tab)
            RaiseEvent TabSelected(Me, New TabEventArgs(tab))
        End If

        ScrollActiveTabToView()
    End Sub

    Public Sub RemoveTab(ByVal tab As ToolStripItem)
        If Not Me.Items.Contains(tab) Then Exit Sub

        Dim ea As New TabCancelEventArgs(tab)
        RaiseEvent TabClosing(Me, ea)
        If Not ea.Cancel Then
            ' Taken before removal, while the tab still has an index. Example: tabs A, B, C at
            ' zero-based 0, 1, 2; closing B stores 1.
            RecentlyClosedTabZeroBasedIndex = Me.Items.IndexOf(tab) - StartTabIx

            ' and now actually remove and destroy the tab
            Me.Items.Remove(tab)

            RaiseEvent TabClosed(Me, New TabEventArgs(tab))

            ' A new tab is chosen only when the closed tab was the active one and at least one
            ' item remains after the leading run.
            If AutoActivateTabs AndAlso ActiveTab Is tab AndAlso Me.Items.Count > StartTabIx Then
                ' The left neighbour is preferred. Closing B at 1 selects 0 (A); closing A at 0
                ' selects the new 0 (B).
                If RecentlyClosedTabZeroBasedIndex > 0 Then
                    SelectTab(RecentlyClosedTabZeroBasedIndex - 1)
                Else
                    SelectTab(RecentlyClosedTabZeroBasedIndex)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds the leading items, copies the style settings to the renderer, and resets margin and
    ''' padding on every visible tab. Me.Parent must be set, because the edit box is added to the
    ''' parent's controls; the property setters call this only once Created is true.
    ''' </summary>
    Sub UpdateStyleParams()
        Dim n As Integer
        If TabsOverlap Then
            TabLeftMarginOffset = MyRenderer.TabSlope
        Else
            TabLeftMarginOffset = 0
        End If

        With Me.EditBox
            ' The edit box starts hidden and behind other controls until a double-click opens it.
            .Text = ""
            .Visible = False
            .SendToBack()
            .BorderStyle = BorderStyle.None
            .BackColor = Color.White
            .Margin = New Padding(0, 0, 0, 0)
            .FocusedColor = Color.White
            .MinimumSize = New Size(MouseDragSensitivity, btnMinWidth)
            .MinLength = 1
            .MaxLength = 100
            .AllowLeadingDigit = True
            .AllowWhiteSpace = True
            .DisallowedStr = "#$%&*~{}|,;"
        End With
        ' The box belongs to the parent rather than to the strip, which is why
        ' RepositionTextBoxRepID adds the strip's Location to the tab bounds.
        If Not Me.Parent.Controls.Contains(EditBox) Then
            Me.Parent.Controls.Add(EditBox)
        End If

        With Me.tslblSeparator
            .AutoSize = True
            .Visible = True
            .Text = ""
            .Width = 0
            .Padding = New Padding(0)
            ' A positive left margin of TabLeftMarginOffset cancels the first tab's negative
            ' margin. Example: with slope 8, +8 and -8 make the first tab start right after the
            ' separator.
            .Margin = New Padding(TabLeftMarginOffset, 0, 0, 0)
            .Alignment = ToolStripItemAlignment.Left
            .Overflow = ToolStripItemOverflow.Never
        End With

        If Me.ShowScrollPanel Then
            ' Five leading items: the four arrows inserted below and the separator.
            StartTabIx = 5
            ' The arrow buttons are created once and kept; only the Else branch releases them.
            If Me.tsbtnLeftArrow Is Nothing Then
                Me.tsbtnLeftArrow = New ToolStripButton
                Me.tsbtnRightArrow = New ToolStripButton
                Me.tsbtnFirstArrow = New ToolStripButton
                Me.tsbtnLastArrow = New ToolStripButton
            End If
            With Me.tsbtnFirstArrow
                .AutoSize = False
                .Height = 19
                .Width = .Height
                .Padding = New Padding(0)
                .Margin = New Padding(0, 0, 0, 1)
                .Alignment = ToolStripItemAlignment.Left
                .Overflow = ToolStripItemOverflow.Never
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.scroll_first_dbl_16
                .ImageScaling = ToolStripItemImageScaling.None
                .ImageAlign = Drawing.ContentAlignment.MiddleCenter
                .Text = "Scroll Left"
                .CheckOnClick = False
                .Visible = True
            End With
            With Me.tsbtnLeftArrow
                .AutoSize = False
                .Height = 19
                .Width = .Height
                .Padding = New Padding(0)
                .Margin = New Padding(0, 0, 0, 1)
                .Alignment = ToolStripItemAlignment.Left
                .Overflow = ToolStripItemOverflow.Never
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.scroll_previous_dbl_16
                .ImageScaling = ToolStripItemImageScaling.None
                .ImageAlign = Drawing.ContentAlignment.MiddleCenter
                .Text = "Scroll Left"
                .CheckOnClick = False
                .Visible = True
            End With
            With Me.tsbtnRightArrow
                .AutoSize = False
                .Height = 19
                .Width = .Height
                .Padding = New Padding(0)
                .Margin = New Padding(0, 0, 0, 1)
                .Alignment = ToolStripItemAlignment.Left
                .Overflow = ToolStripItemOverflow.Never
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.scroll_next_dbl_16
                .ImageScaling = ToolStripItemImageScaling.None
                .ImageAlign = Drawing.ContentAlignment.MiddleCenter
                .Text = "Scroll Right"
                .CheckOnClick = False
                .Visible = True
            End With
            With Me.tsbtnLastArrow
                .AutoSize = False
                .Height = 19
                .Width = .Height
                .Padding = New Padding(0)
                .Margin = New Padding(0, 0, 0, 1)
                .Alignment = ToolStripItemAlignment.Left
                .Overflow = ToolStripItemOverflow.Never
                .DisplayStyle = ToolStripItemDisplayStyle.Image
                .Image = My.Resources.scroll_last_dbl_16
                .ImageScaling = ToolStripItemImageScaling.None
                .ImageAlign = Drawing.ContentAlignment.MiddleCenter
                .Text = "Scroll To End"
                .CheckOnClick = False
                .Visible = True
            End With
            ' These inserts fix the order First, Left, Right, Last, Separator at indexes 0 to 4,
            ' matching StartTabIx = 5.
            Me.Items.Insert(0, Me.tsbtnFirstArrow)
            Me.Items.Insert(1, Me.tsbtnLeftArrow)
            Me.Items.Insert(2, Me.tsbtnRightArrow)
            Me.Items.Insert(3, Me.tsbtnLastArrow)
            Me.Items.Insert(4, Me.tslblSeparator)
        Else
            ' Without the panel, only the separator leads, so tabs start at Items(1).
            StartTabIx = 1
            If Not Me.tsbtnLeftArrow Is Nothing Then
                Me.Items.Remove(Me.tsbtnLeftArrow) : Me.tsbtnLeftArrow = Nothing
                Me.Items.Remove(Me.tsbtnRightArrow) : Me.tsbtnRightArrow = Nothing
                Me.Items.Remove(Me.tsbtnFirstArrow) : Me.tsbtnFirstArrow = Nothing
                Me.Items.Remove(Me.tsbtnLastArrow) : Me.tsbtnLastArrow = Nothing
            End If
            Me.Items.Insert(0, Me.tslblSeparator)
        End If

        With MyRenderer
            .TabsOverlap = Me.TabsOverlap
            .BackColorTop = Me.BackColorTop
            .BackColorBottom = Me.BackColorBottom
        End With

        Dim c As ToolStripItem
        ' Only visible tab buttons get the overlap margin and the drag-sensitive padding. Example:
        ' with slope 8, the padding is 20 on the left and 12 on the right.
        For n = 0 To Me.Items.Count - 1
            c = Me.Items(n)
            With c
                If .Visible Then
                    If TypeOf c Is ToolStripButton AndAlso IsNumeric(.Tag) AndAlso (CInt(.Tag) = 1 OrElse CInt(.Tag) = 2) Then
                        With CType(c, ToolStripButton)
                            .CheckOnClick = False
                            .AutoSize = True
                            .Margin = New Padding(0 - TabLeftMarginOffset, 0, 0, 0)
                            .Padding = New Padding(MyRenderer.TabSlope + MouseDragSensitivity, 0, MouseDragSensitivity, 0)
                        End With
                    End If
                End If
            End With
        Next n

    End Sub

    Protected Overrides Sub OnItemClicked(e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        ' First and last act on a click; the left and right arrows act on MouseDown through their
        ' own handlers so that holding the button repeats.
        If e.ClickedItem Is tsbtnFirstArrow Then
            ScrollToBeginning()
        ElseIf e.ClickedItem Is tsbtnLastArrow Then
            ScrollToEnd()
        End If
        MyBase.OnItemClicked(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal mea As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(mea)

        ' When BizCtrlsUC does not equal this fixed value, every item is removed and no tab
        ' handling takes place.
        If Not BizCtrlsUC = 19653472 Then
            Me.Items.Clear()

        Else
            Dim t As ToolStripItem
            ' Selected is the item under the pointer, so this finds the tab being clicked and
            ' stops at the first match.
            For Each t In Me.Items
                With t
                    If t.Selected Then
                        ' Clicking another item while renaming validates the form's active
                        ' control; when that control is the edit box, its Validated handler
                        ' commits the text and hides the box, so the checks below can then go on.
                        If Me.EditBox.Visible And t IsNot ActiveTab Then
                            Dim f As System.Windows.Forms.Form = TryCast(TopLevelControl, System.Windows.Forms.Form)
                            If f IsNot Nothing Then f.Validate()
                        End If
                        ' Closing happens only while the pointer is over the close glyph, which
                        ' OnMouseMove tracks, and never while a rename is open. The flag stays set
                        ' when the pointer leaves from the glyph, so only a tab closes.
                        If Me.TabCloseBtnActive AndAlso Me.AllowTabClose AndAlso Not Me.EditBox.Visible AndAlso IsNumeric(.Tag) AndAlso CInt(.Tag) > 0 AndAlso CInt(.Tag) < 3 Then
                            ' RemoveTab raises TabClosing and can still be cancelled there.
                            RemoveTab(t)
                        ElseIf Not Me.EditBox.Visible AndAlso t IsNot ActiveTab AndAlso IsNumeric(.Tag) AndAlso CInt(.Tag) > 0 AndAlso CInt(.Tag) < 3 Then
                            Dim ea As New TabCancelEventArgs(t)
                            RaiseEvent TabSelecting(Me, ea)
                            If Not ea.Cancel Then
                                ActivateTab(t)
                                RaiseEvent TabSelected(Me, New TabEventArgs(t))
                            End If
                        End If
                        Exit For
                    End If
                End With
            Next t
        End If

    End Sub

    ''' <summary>
    ''' Items other than tab buttons (Tag 1 or 2) are ignored, so ActiveTab keeps its previous value
    ''' for them.
    ''' </summary>
    Private Sub ActivateTab(ByVal ActiveItem As ToolStripItem)
        If Not TypeOf ActiveItem Is ToolStripButton Then Exit Sub
        If Not IsNumeric(ActiveItem.Tag) Then Exit Sub
        If CInt(ActiveItem.Tag) < 1 OrElse CInt(ActiveItem.Tag) > 2 Then Exit Sub
        Dim tabA As ToolStripButton = ActiveItem
        ActiveTab = ActiveItem
        MyRenderer.ActiveTab = ActiveItem

        Dim t As ToolStripItem
        ' Every other tab is unchecked and set to regular font. This keeps at most one tab
        ' Checked, which GetActiveTabButton and the scroll timer rely on.
        For Each t In Me.Items
            If t IsNot ActiveItem Then
                If (TypeOf t Is ToolStripButton AndAlso IsNumeric(t.Tag)) Then
                    With CType(t, ToolStripButton)
                        If CInt(.Tag) = 1 OrElse CInt(.Tag) = 2 Then
                            .Checked = False
                            .Font = New Font(.Font, FontStyle.Regular)
                        End If
                    End With
                End If
            End If
        Next

        With tabA
            .Checked = True
            .Font = New Font(.Font, FontStyle.Bold)
            .AutoSize = True
        End With

        ' Reordering calls this again, so a moved tab is also scrolled into view.
        ScrollActiveTabToView()
    End Sub

    ''' <summary>
    ''' Clears the active tab without raising any event, and leaves ActiveTab set when it does not
    ''' hold a tab button.
    ''' </summary>
    Public Sub DeactivateTab()
        If ActiveTab Is Nothing Then Exit Sub
        If Not TypeOf ActiveTab Is ToolStripButton Then Exit Sub
        If Not IsNumeric(ActiveTab.Tag) Then Exit Sub
        If CInt(ActiveTab.Tag) < 1 OrElse CInt(ActiveTab.Tag) > 2 Then Exit Sub
        Dim tabA As ToolStripItem = ActiveTab
        CType(ActiveTab, ToolStripButton).Checked = False
        tabA.Font = New Font(tabA.Font, FontStyle.Regular)
        ActiveTab = Nothing
        MyRenderer.ActiveTab = Nothing
    End Sub

    Protected Overrides Sub OnLayoutCompleted(e As System.EventArgs)
        MyBase.OnLayoutCompleted(e)
        ' Keeps an open edit box over the active tab after any relayout, such as a resize, a
        ' reorder or a text change.
        RepositionTextBoxRepID()
    End Sub

    Private Sub tmrScrollActiveTabToView_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrScrollActiveTabToView.Tick
        IncrementalScrollActiveTabToView()
    End Sub

    Private Sub ScrollActiveTabToView()
        ' Calling again while the timer runs only restarts it; IncrementalScrollActiveTabToView
        ' decides each step and stops the timer.
        tmrScrollActiveTabToView.Interval = ScrollTmrInterval
        tmrScrollActiveTabToView.Start()
    End Sub

    ''' <summary>
    ''' Runs on each timer tick and hides one leading tab per tick, or shows one again while the
    ''' active tab is hidden, until the active tab reaches Main placement. It stops when there is
    ''' no active tab, or when the tab is wider than the strip minus 200 pixels, so the timer does
    ''' not keep hiding tabs for a tab that would not fit.
    ''' </summary>
    Private Sub IncrementalScrollActiveTabToView()
        Dim atb As ToolStripButton = GetActiveTabButton()
        ' Placement Main means the item is laid out on the strip. A hidden leading tab is brought
        ' back one step at a time; a tab pushed past the right edge makes one more leading tab
        ' hide.
        If atb Is Nothing OrElse atb.Placement = ToolStripItemPlacement.Main OrElse atb.Width > Me.Width - 200 Then
            tmrScrollActiveTabToView.Stop()
            Me.Refresh()
        ElseIf Not atb.Available Then
            ScrollToPrevious()
        Else
            ScrollToNext()
        End If
    End Sub

    ''' <summary>
    ''' Returns the first checked tab button, or Nothing when none is checked, so it reads the state
    ''' set by ActivateTab rather than the ActiveTab field.
    ''' </summary>
    Private Function GetActiveTabButton() As ToolStripButton
        Dim t As ToolStripItem
        For Each t In Me.Items
            If TypeOf t Is ToolStripButton AndAlso IsNumeric(t.Tag) Then
                With CType(t, ToolStripButton)
                    If CInt(.Tag) = 1 OrElse CInt(.Tag) = 2 Then
                        If .Checked Then
                            Return CType(t, ToolStripButton)
                        End If
                    End If
                End With
            End If
        Next
        Return Nothing
    End Function

    Protected Overrides Sub OnMouseMove(ByVal mea As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(mea)

        ' The drag branch runs only with the left button held, reordering allowed and no rename
        ' open; any other move resets the counter and the cursor.
        If mea.Button = Windows.Forms.MouseButtons.Left AndAlso AllowTabReorder AndAlso Not EditBox.Visible Then
            MouseMoveCounter += 1
            If Me.ActiveTab IsNot Nothing Then
                ' The first 12 move events with the button held are treated as a click, not a
                ' drag.
                If MouseMoveCounter > MouseDragSensitivity Then
                    Dim t1 As Integer = Me.Items.IndexOf(Me.ActiveTab)
                    Dim w1 As Integer = Me.ActiveTab.Width
                    Dim x1 As Integer = Me.ActiveTab.Bounds.Left
                    Dim x2 As Integer = Me.ActiveTab.Bounds.Right
                    Me.Cursor = Cursors.SizeWE

                    ' t1 > StartTabIx keeps the tab from moving in front of the leading items.
                    If mea.X < x1 AndAlso t1 > StartTabIx Then
                        Dim w2 As Integer = Me.Items(t1 - 1).Width
                        ' The pointer must pass the width difference before the tabs swap, so
                        ' after the swap it lands on the moved tab and does not swap back.
                        ' Example: x1 = 200, w1 = 80, neighbour w2 = 100 gives a limit of 180;
                        ' after moving, the tab's right edge is at 180.
                        If mea.X < x1 - w2 + w1 Then
                            MoveTabLeft()
                        End If
                    ElseIf mea.X > x2 AndAlso t1 < Me.Items.Count - 1 Then
                        Dim w2 As Integer = Me.Items(t1 + 1).Width
                        If mea.X > x2 + w2 - w1 Then
                            MoveTabRight()
                        End If
                    End If
                    ' During a drag, close-glyph tracking below is skipped.
                    Exit Sub
                End If
            End If
        Else
            If MouseMoveCounter > 0 Then
                MouseMoveCounter = 0
                Me.Cursor = Cursors.Default
            End If
        End If


        ' The close glyph is a 14-pixel-wide zone ending 6 pixels inside the hovered tab's right
        ' edge. Example: Bounds.Right = 300 gives the open range from 280 to 294.
        Dim sz As New Size(14, 14)
        Dim r As Rectangle
        Dim CtBtnAbsRI As Integer
        Dim CtBtnAbsLE As Integer

        Dim x As ToolStripItem
        For Each x In Me.Items
            If x.Selected Then
                If TypeOf x Is ToolStripButton AndAlso IsNumeric(x.Tag) AndAlso (CInt(x.Tag) = 1 OrElse CInt(x.Tag) = 2) Then
                    r = x.Bounds
                    CtBtnAbsRI = r.Right - 6
                    CtBtnAbsLE = CtBtnAbsRI - sz.Width
                    If mea.X > CtBtnAbsLE AndAlso mea.X < CtBtnAbsRI Then
                        ' The flag, the renderer, the cursor and the repaint change only when the
                        ' state flips, so moves within one zone do not trigger repaints.
                        If Not TabCloseBtnActive Then
                            TabCloseBtnActive = True
                            MyRenderer.TabCloseBtnActive = True
                            Me.Cursor = Cursors.Hand
                            Me.Refresh()
                        End If
                    Else
                        If TabCloseBtnActive Then
                            TabCloseBtnActive = False
                            MyRenderer.TabCloseBtnActive = False
                            Me.Cursor = Cursors.Default
                            Me.Refresh()
                        End If
                    End If
                    Exit For
                End If
            End If
        Next

    End Sub

    Sub MoveTabLeft()
        ' No reordering while the pointer is on a close glyph.
        If TabCloseBtnActive Then Exit Sub

        ' do not allow simultenaous scroll and tab movement
        If Me.ShowScrollPanel AndAlso _
            (Me.tsbtnFirstArrow.Selected OrElse _
            Me.tsbtnLastArrow.Selected OrElse _
            Me.tsbtnLeftArrow.Selected OrElse _
            Me.tsbtnRightArrow.Selected) Then _
            Exit Sub

        If ActiveTab IsNot Nothing Then
            Dim ix As Integer = Me.Items.IndexOf(ActiveTab)
            If ix > StartTabIx Then
                ' Inserting an item the strip already owns moves it, here one place left;
                ' ActivateTab then reapplies the checked look and scrolls it into view.
                Me.Items.Insert(ix - 1, ActiveTab)
                ActivateTab(ActiveTab)
            End If
        End If
    End Sub

    Sub MoveTabRight()
        If TabCloseBtnActive Then Exit Sub

        ' do not allow simultenaous scroll and tab movement
        If Me.ShowScrollPanel AndAlso _
            (Me.tsbtnFirstArrow.Selected OrElse _
            Me.tsbtnLastArrow.Selected OrElse _
            Me.tsbtnLeftArrow.Selected OrElse _
            Me.tsbtnRightArrow.Selected) Then _
            Exit Sub

        If ActiveTab IsNot Nothing Then
            Dim ix As Integer = Me.Items.IndexOf(ActiveTab)
            ' Count - 1 is the last item, so the last tab stays where it is.
            If ix < Me.Items.Count - 1 Then
                Me.Items.Insert(ix + 1, ActiveTab)
                ActivateTab(ActiveTab)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a tab at the end and returns its index in Items, not its zero-based tab index; subtract
    ''' StartTabIx to get that.
    ''' </summary>
    Function AddNewTab(Text As String, _
                       Optional Name As String = "", _
                       Optional Color As Color = Nothing, _
                       Optional Activate As Boolean = False) As Integer

        Dim x As ToolStripButton = New ToolStripButton
        With x
            ' With no name given, the tab gets one more than the largest numeric name among the
            ' tabs. Example: names "1", "3" and "x" give "4"; with no numeric names it gives "1".
            If Name = "" Then
                Dim Max As Integer
                For Each t As Object In Me.Items
                    If TypeOf t Is ToolStripButton Then
                        With CType(t, ToolStripButton)
                            If IsNumeric(.Tag) AndAlso (CInt(.Tag) = 1 OrElse CInt(.Tag) = 2) Then
                                If IsNumeric(.Name) Then
                                    If CInt(.Name) > Max Then _
                                        Max = CInt(.Name)
                                End If
                            End If
                        End With
                    End If
                Next
                Max += 1 : Name = Max
            End If
            .Name = Name
            .Text = Text
            .ForeColor = Drawing.Color.DarkSlateGray
            .CheckOnClick = False
            .AutoSize = True
            .Margin = New Padding(0 - TabLeftMarginOffset, 0, 0, 0)
            ' UpdateStyleParams later replaces this padding with its own values for every visible
            ' tab.
            .Padding = New Padding(MyRenderer.TabSlope + 2, 0, 14, 0)
            .TextAlign = Drawing.ContentAlignment.MiddleCenter
            .ImageAlign = Drawing.ContentAlignment.MiddleRight
            .Overflow = ToolStripItemOverflow.AsNeeded
            ' For the Color structure, Nothing is Color.Empty, so both tests catch an omitted
            ' color; Tag 1 leaves the default back color and Tag 2 sets it.
            If Color = Nothing OrElse Color = Drawing.Color.Empty Then
                .Tag = 1 'labels only; no colors
            Else
                .Tag = 2 'labels only, + user defined colors
                .BackColor = Color
            End If
        End With

        Dim Ix = Me.Items.Add(x)
        If Activate Then
            SelectTab(x)
        End If
        AddNewTab = Ix
    End Function

    Sub ShowWaitIcon(ByVal tsbtnName As String, ByVal OnOff As Boolean)
        ' The string indexer finds the item by its Name, so the name must belong to a
        ' ToolStripButton on this strip.
        Dim x As ToolStripButton = Me.Items(tsbtnName)
        With x
            If OnOff Then
                .Image = My.Resources.wait_anim_orange_16
                .DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
            Else
                .Image = Nothing
                .DisplayStyle = ToolStripItemDisplayStyle.Text
            End If

        End With

    End Sub

    ''' <summary>
    ''' Walks from the end and shows the rightmost hidden tab. Tabs are hidden from the left, so
    ''' that is the hidden tab next to the visible ones.
    ''' </summary>
    Sub ScrollToPrevious()
        Dim cnt As Integer = Items.Count
        For n As Integer = cnt - 1 To 0 Step -1
            Dim t As ToolStripItem = Items(n)
            If TypeOf t Is ToolStripButton Then
                Dim b As ToolStripButton = t
                If IsNumeric(b.Tag) AndAlso (CInt(b.Tag) = 1 OrElse _
                                             CInt(b.Tag) = 2) Then
                    If Not b.Available Then
                        b.Available = True
                        Exit Sub
                    End If
                End If
            End If
        Next n

    End Sub

    ''' <summary>
    ''' Hides the leftmost visible tab, but only while the last item is not laid out (Placement not
    ''' Main), that is, while something still falls off the right edge.
    ''' </summary>
    Sub ScrollToNext()
        Dim cnt As Integer = Items.Count
        For n As Integer = 0 To cnt - 1
            Dim t As ToolStripItem = Items(n)
            If TypeOf t Is ToolStripButton Then
                Dim b As ToolStripButton = t
                If IsNumeric(b.Tag) AndAlso (CInt(b.Tag) = 1 OrElse _
                                             CInt(b.Tag) = 2) Then
                    If b.Available AndAlso Items(cnt - 1).Placement <> ToolStripItemPlacement.Main Then
                        b.Available = False
                        Exit Sub
                    End If
                End If
            End If
        Next n

    End Sub

    Private Sub tsbtnLeftRightArrows_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbtnRightArrow.MouseDown, tsbtnLeftArrow.MouseDown
        Dim b As ToolStripButton = sender
        If b Is tsbtnRightArrow Then
            ScrollRightYN = True
        Else
            ScrollRightYN = False
        End If
        If ScrollRightYN Then
            ScrollToNext()
        Else
            ScrollToPrevious()
        End If
        ' Blocks the UI thread for 250 ms after the first step, as a delay before the timer
        ' repeats every 70 ms until MouseUp.
        Threading.Thread.Sleep(250)
        tmrScrollTabsLeftRight.Interval = ScrollTmrInterval
        tmrScrollTabsLeftRight.Start()
    End Sub

    Private Sub tsbtnLeftRightArrows_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbtnRightArrow.MouseUp, tsbtnLeftArrow.MouseUp
        tmrScrollTabsLeftRight.Stop()
    End Sub


    Private Sub tmrScrollTabsLeftRight_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrScrollTabsLeftRight.Tick
        If ScrollRightYN Then
            ScrollToNext()
        Else
            ScrollToPrevious()
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Shows hidden tabs from the left until it reaches the first visible one, which relies on
    ''' hidden tabs forming a leading run.
    ''' </summary>
    Sub ScrollToBeginning()
        Dim cnt As Integer = Items.Count
        For n As Integer = 0 To cnt - 1
            Dim t As ToolStripItem = Items(n)
            If TypeOf t Is ToolStripButton Then
                Dim b As ToolStripButton = t
                If IsNumeric(b.Tag) AndAlso (CInt(b.Tag) = 1 OrElse _
                                             CInt(b.Tag) = 2) Then
                    If b.Available Then Exit For
                    b.Available = True
                End If
            End If
        Next n
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Hides tabs from the left, rechecking the last item on every pass, and stops once the last
    ''' item is laid out.
    ''' </summary>
    Sub ScrollToEnd()
        Dim cnt As Integer = Items.Count
        For n As Integer = 0 To cnt - 1
            Dim t As ToolStripItem = Items(n)
            If TypeOf t Is ToolStripButton Then
                Dim b As ToolStripButton = t
                If IsNumeric(b.Tag) AndAlso (CInt(b.Tag) = 1 OrElse _
                                             CInt(b.Tag) = 2) Then
                    If Items(cnt - 1).Placement <> ToolStripItemPlacement.Main Then
                        b.Available = False
                    Else
                        Exit For
                    End If
                End If
            End If
        Next n
        Me.Refresh()
    End Sub

	Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
		MyBase.OnDoubleClick(e)

		' Renaming starts on a double-click anywhere on the strip while a tab is active, but not
		' over a close glyph.
		If Me.AllowTabRename AndAlso Not Me.TabCloseBtnActive AndAlso Me.ActiveTab IsNot Nothing Then
			' Force places the box before it is visible, because the normal call returns early
			' while it is hidden.
			RepositionTextBoxRepID(True)
			With EditBox
				.Text = ActiveTab.Text
				.Font = Me.ActiveTab.Font
				.ForeColor = Me.ActiveTab.ForeColor
				.BringToFront()
				.Visible = True
				.Focus()
			End With

			' An auto-sized, undocked strip is frozen and widened by 20 pixels so that longer text
			' has room; AutoSizeYN makes Validated turn AutoSize back on.
			If Me.AutoSize AndAlso Me.Dock = DockStyle.None Then
				AutoSizeYN = True
				Dim currWidth = Me.Width
				Me.AutoSize = False
				Me.Width = currWidth + 20
			Else
				AutoSizeYN = False
			End If
		End If
	End Sub

	Private Sub EditBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditBox.TextChanged
		If EditBox.Visible AndAlso Me.ActiveTab IsNot Nothing Then
			' The tab text follows every keystroke, so the tab's width changes and the box is
			' moved to match.
			Me.ActiveTab.Text = EditBox.Text
			RepositionTextBoxRepID()
			' When the last item has been pushed off (Placement None), the strip grows by 12
			' pixels per change until it fits again.
			If AutoSizeYN AndAlso Me.Items(Me.Items.Count - 1).Placement = ToolStripItemPlacement.None Then
				Me.Width = Me.Width + MouseDragSensitivity
			End If
		End If
	End Sub

	Private Sub EditBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditBox.Validated
		With EditBox
			' The text is copied again in case it changed while the box was not visible; the box
			' is then hidden even when there is no active tab.
			If .Visible AndAlso Me.ActiveTab IsNot Nothing Then
				Me.ActiveTab.Text = .Text
			End If
			.Visible = False
			.SendToBack()
		End With
		If AutoSizeYN Then
			AutoSize = True
		End If
	End Sub

	Private Sub RepositionTextBoxRepID(Optional ByVal Force As Boolean = False)
		' Returns early before creation, without an active tab, or while the box is hidden, unless
		' Force is set.
		If Not Me.Created OrElse (Not EditBox.Visible AndAlso Not Force) OrElse Me.ActiveTab Is Nothing Then Exit Sub
		Dim mg = 6 ' margin
		Dim wo = 4 'width offset
		Dim yo = 4 'y offset
		Dim r = Me.ActiveTab.Bounds
		Dim l = Me.Location()
		' The tab bounds are relative to the strip, and the box is in the parent, so the strip's
		' Location is added. Example: strip at (10, 20), tab (100, 0, 90, 25), slope 8 gives the
		' box (124, 24, 72, 25).
		Me.EditBox.Bounds = New Rectangle(l.X + r.X + mg + Me.MyRenderer.TabSlope, l.Y + r.Y + yo, r.Width - mg - Me.MyRenderer.TabSlope - wo, r.Height)
	End Sub

	''' <summary>
	''' Returns -1 for an item the strip does not hold. A leading item gives a negative index or one
	''' smaller than its real position, so a result below 0 does not always mean the item is
	''' missing.
	''' </summary>
	Public Function ZeroBasedTabIndex(ByVal tab As ToolStripItem) As Integer
		If Me.Items.Contains(tab) Then
			Return (Me.Items.IndexOf(tab) - StartTabIx)
		Else
			Return -1
		End If
	End Function

	Public Function GetTabFromZeroBasedIndex(ByVal ix As Integer) As ToolStripItem
		' Out-of-range indexes return Nothing instead of throwing, unlike SelectTab(Integer).
		If ix > -1 AndAlso ix + StartTabIx < Me.Items.Count Then
			Return Me.Items(ix + StartTabIx)
		Else
			Return Nothing
		End If
	End Function


End Class
