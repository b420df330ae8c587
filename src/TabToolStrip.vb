Imports System.Globalization
Imports System.ComponentModel

Public Class TabToolStrip
    Inherits ToolStrip

    Public Class TabCancelEventArgs : Inherits CancelEventArgs
        Public TabItem As ToolStripItem
        Public Sub New(ByRef tsi As ToolStripItem)
            Me.TabItem = tsi
        End Sub
    End Class

    Public Class TabEventArgs : Inherits EventArgs
        Public TabItem As ToolStripItem
        Public Sub New(ByRef tsi As ToolStripItem)
            Me.TabItem = tsi
        End Sub
    End Class

    Public Class ActiveTabEventArgs : Inherits EventArgs
        Public ActiveTabItem As ToolStripItem
        Public ActiveTabIndex As Integer
        Public Sub New(ByRef tsi As ToolStripItem, ByVal Ix As Integer)
            Me.ActiveTabItem = tsi
            Me.ActiveTabIndex = Ix
        End Sub
    End Class

#Region "INITIALIZATION"
    Private Const btnMinWidth As Integer = 24
    Private Const ScrollTmrInterval As Integer = 70
    Private Const MouseDragSensitivity As Integer = 12
    Private TabCloseBtnActive As Boolean
    Private MouseMoveCounter As Integer
    Private AutoSizeYN As Boolean
    Private TabLeftMarginOffset As Integer  'for toolstripbutton none margin
    Private RecentlyClosedTabZeroBasedIndex As Integer = -1
    Private MyRenderer As New TabToolStripRenderer
    Public WithEvents EditBox As New xTextBox
#End Region

#Region "BIZ PROPERTIES"
    Public Property AllowTabClose As Boolean = True 'allow User to Shortcut Close using [X] button on Active Selected Tab
    Public Property AllowTabReorder As Boolean = True
    Public Property AllowTabRename As Boolean = True

    Public Property AutoActivateTabs As Boolean = True

#End Region

#Region "TS EXTENDED PROPERTIES & EVENTS"
    Private b_ActiveIndex As Integer = -1
    Private b_ActiveTab As ToolStripItem = Nothing
    'make these properties here instead of in Renderer so supports Designer
    Private b_TabsOverlap As Boolean = True
    Private b_BackColorTop As Color = Color.Gainsboro
    Private b_BackColorBottom As Color = Color.GhostWhite

    '---Active Tab---
    Public ReadOnly Property Count As Integer
        Get
            Return Me.Items.Count
        End Get
    End Property
    Public Property ActiveIndex As Integer
        Get
            Return b_ActiveIndex
        End Get
        Set(value As Integer)
            ' Out-of-range values and the current index are ignored without raising anything.
            ' ActiveTab's setter calls back into ActiveIndex, but b_ActiveIndex is already set
            ' here, so the callback finds no change and TabsActiveIndexChanged fires only once.
            If value <> b_ActiveIndex AndAlso value < Me.Items.Count AndAlso value >= -1 Then
                b_ActiveIndex = value
                If value = -1 Then
                    Me.ActiveTab = Nothing
                Else
                    Me.ActiveTab = Me.Items(value)
                End If
                'fire
                RaiseEvent TabsActiveIndexChanged(Me, New ActiveTabEventArgs(ActiveTab, value))
            End If
        End Set
    End Property

    Public Property ActiveTab As ToolStripItem
        Get
            Return b_ActiveTab
        End Get
        Set(value As ToolStripItem)
            ' Setting the same tab again does nothing. A new tab updates the renderer and
            ' highlighting, then syncs ActiveIndex, which raises TabsActiveIndexChanged. Setting
            ' Nothing unchecks every tab and gives index -1.
            If value IsNot b_ActiveTab Then
                b_ActiveTab = value
                MyRenderer.ActiveTab = value
                Me.ActivateTabItem(value)
                If value Is Nothing Then
                    Me.ActiveIndex = -1
                Else
                    Me.ActiveIndex = Me.Items.IndexOf(value)
                End If
            End If
        End Set
    End Property

    '---Renderer Properties---
    Public Property TabsOverlap As Boolean
        Get
            Return b_TabsOverlap
        End Get
        Set(value As Boolean)
            b_TabsOverlap = value
            If MyBase.Created Then UpdateStyleParams()
        End Set
    End Property
    Public Property BackColorTop As Color
        Get
            Return b_BackColorTop
        End Get
        Set(value As Color)
            b_BackColorTop = value
            If MyBase.Created Then UpdateStyleParams()
        End Set
    End Property
    Public Property BackColorBottom As Color
        Get
            Return b_BackColorBottom
        End Get
        Set(value As Color)
            b_BackColorBottom = value
            If MyBase.Created Then UpdateStyleParams()
        End Set
    End Property

    'Events
    Public Event TabClosing(ByRef sender As Object, ByRef e As TabCancelEventArgs)
    Public Event TabClosed(ByRef sender As Object, ByRef e As TabEventArgs)
    Public Event TabActivating(ByRef sender As Object, ByRef e As TabCancelEventArgs)
    Public Event TabActivated(ByRef sender As Object, ByRef e As TabEventArgs)

    Public Event TabsActiveIndexChanged(ByRef sender As Object, ByRef e As ActiveTabEventArgs)

    Public Event TabsReordered(ByRef sender As Object, ByRef e As ActiveTabEventArgs)

#End Region

    ''' <summary>
    ''' standard constructor with a few defaults
    ''' </summary>
    ''' <remarks>allow tabs to: Close, be Renamed, Reordered, AutoActivate</remarks>
    Public Sub New()
        MyBase.New()
        ' Len of Nothing is 0, so the culture changes only when a name longer than one character
        ' is set. The change applies to the whole calling thread, not just this control.
        If Len(BizCtrlsUILang) > 1 Then Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(BizCtrlsUILang)

        Me.GripStyle = ToolStripGripStyle.Hidden    'optionally sized margin on left
        Me.CanOverflow = False
        Me.RenderMode = ToolStripRenderMode.ManagerRenderMode
        Me.Renderer = MyRenderer
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()

        '---set defaults---
        UpdateStyleParams()
        ' Runs once the handle exists, so a host's TabActivating handler can still cancel this
        ' first activation.
        If Me.AutoActivateTabs AndAlso Me.Items.Count > 0 Then ActivateTab(0)
    End Sub

    Public Sub ActivateTab(ByVal tab As ToolStripItem)
        Dim TCEA As New TabCancelEventArgs(tab)
        RaiseEvent TabActivating(Me, TCEA)
        If Not TCEA.Cancel Then
            Me.ActiveTab = tab
            'fire
            RaiseEvent TabActivated(Me, New TabEventArgs(tab))
        End If
    End Sub
    ''' <summary>
    ''' No range check, so an invalid Ix throws from the Items indexer. Activating the already
    ''' active tab still raises both events.
    ''' </summary>
    Public Sub ActivateTab(ByVal Ix As Integer)
        Dim tab As ToolStripItem = Me.Items(Ix)
        Dim TCEA As New TabCancelEventArgs(tab)
        RaiseEvent TabActivating(Me, TCEA)
        If Not TCEA.Cancel Then
            Me.ActiveTab = tab
            'fire
            RaiseEvent TabActivated(Me, New TabEventArgs(tab))
        End If
    End Sub
    Public Sub RemoveTab(ByVal tab As ToolStripItem)

        ' A tab this strip does not own raises no events.
        If Not MyBase.Items.Contains(tab) Then Exit Sub

        'fire & give user option to halt
        Dim TCEA As New TabCancelEventArgs(tab)
        RaiseEvent TabClosing(Me, TCEA)
        If Not TCEA.Cancel Then
            'remember the index before the tab is removed
            RecentlyClosedTabZeroBasedIndex = MyBase.Items.IndexOf(tab)

            ' Removal raises ItemRemoved, so FormatTabs has already fixed margins before TabClosed
            ' fires.
            MyBase.Items.Remove(tab)

            'fire
            RaiseEvent TabClosed(Me, New TabEventArgs(tab))

            If Me.ActiveTab Is tab Then

                'Items.Count no longer holds the removed tab, so closing the very first tab (zbix=0)
                'activates the tab that moved into its place, which raises its events as usual.
                If AutoActivateTabs AndAlso Me.Items.Count > 0 Then
                    ' Example: closing the active tab at index 3 activates index 2, its left
                    ' neighbour. Closing index 0 activates the new index 0.
                    If RecentlyClosedTabZeroBasedIndex > 0 Then     'if it was Selected Tab closed, prefer left-sided Tab next
                        ActivateTab(RecentlyClosedTabZeroBasedIndex - 1)
                    Else
                        ActivateTab(RecentlyClosedTabZeroBasedIndex)
                    End If
                Else
                    Me.ActiveTab = Nothing
                End If

            Else
                ' A closed tab on the left moves the active tab, so its index follows.
                Me.ActiveIndex = Me.Items.IndexOf(Me.ActiveTab)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the style settings to the edit box, the renderer and the tabs
    ''' </summary>
    ''' <remarks>Called from OnCreateControl Override and when a renderer property changes</remarks>
    Public Sub UpdateStyleParams()   'StyleParams

        'set margin offset for left side buttons
        If Me.TabsOverlap Then
            ' Each tab after the first gets this as a negative left margin, so adjacent tabs
            ' overlap by one slope width.
            Me.TabLeftMarginOffset = Me.MyRenderer.TabSlope
        Else
            Me.TabLeftMarginOffset = 0
        End If

        '---xTextBox---
        With EditBox
            .Text = ""
            .Visible = False
            .SendToBack()
            .BorderStyle = Windows.Forms.BorderStyle.None
            .BackColor = Color.White
            .Margin = New Padding(0, 0, 0, 0)   'ensure txt fits tabitem
            .FocusedColor = Color.White
            ' 12 wide by 24 high, reusing the drag and button constants as minimum sizes.
            .MinimumSize = New Size(MouseDragSensitivity, btnMinWidth)
            .MinLength = 1
            .MaxLength = 100
            .AllowLeadingDigit = True
            .AllowWhiteSpace = True
            .DisallowedStr = "#$%&*~{}|,;"
        End With
        '---done---

        If Not Me.Parent.Controls.Contains(EditBox) Then Me.Parent.Controls.Add(EditBox)

        '---MyRenderer---
        With MyRenderer
            .TabsOverlap = Me.TabsOverlap
            .BackColorTop = Me.BackColorTop
            .BackColorBottom = Me.BackColorBottom
        End With

        FormatTabs()

    End Sub
    ''' <summary>
    ''' Tag 1 marks a plain tab and Tag 2 a tab with its own BackColor. Any other item is left
    ''' alone. Only the item at collection index 0 gets a zero margin.
    ''' </summary>
    Private Sub FormatTabs()
        Dim xc As Integer = Me.Items.Count
        For tix As Integer = 0 To xc - 1
            Dim tsi As ToolStripItem = Me.Items(tix)
            ' IsNumeric is checked first so that CInt never sees a non-numeric Tag.
            If TypeOf tsi Is ToolStripButton AndAlso IsNumeric(tsi.Tag) AndAlso (CInt(tsi.Tag) = 1 OrElse CInt(tsi.Tag) = 2) Then
                Dim tsBtn As ToolStripButton = tsi
                If tix = 0 Then
                    tsBtn.Margin = New Padding(0, 0, 0, 0)  'increase 0 for some space from left GripStyle
                Else
                    tsBtn.Margin = New Padding(-TabLeftMarginOffset, 0, 0, 0)  'overlap each other & renderer shows this + LeftSide
                End If
            End If
        Next
    End Sub
    'a new ToolStripItem has been added programatically or in Designer (same thing)
    Private Sub TabToolStrip_ItemAdded(sender As Object, e As ToolStripItemEventArgs) Handles Me.ItemAdded
        FormatTabs()
        If TypeOf e.Item Is ToolStripButton AndAlso IsNumeric(e.Item.Tag) AndAlso (CInt(e.Item.Tag) = 1 OrElse CInt(e.Item.Tag) = 2) Then
            Dim tsBtn As ToolStripButton = e.Item
            With tsBtn
                .ForeColor = Color.DarkSlateGray
                .CheckOnClick = False
                .AutoSize = True    'grow as you type the name
                ' The left padding makes room for the slope. The wider right padding leaves space
                ' for the close glyph, hit-tested in OnMouseMove 6 to 20 px from the right edge.
                .Padding = New Padding(MyRenderer.TabSlope + 2, 0, 16, 0)    'left inc by Slope, Top/Bottom changes CT dims, that's it...
                .TextAlign = ContentAlignment.MiddleCenter
                .ImageAlign = ContentAlignment.MiddleRight
                .Overflow = ToolStripItemOverflow.Never
            End With
        End If
    End Sub

    'a ToolStripItem has been removed programatically or in Designer
    Private Sub TabToolStrip_ItemRemoved(sender As Object, e As ToolStripItemEventArgs) Handles Me.ItemRemoved
        FormatTabs()
    End Sub

#Region "MOUSE EVENT HANDLERS"
    Protected Overrides Sub OnMouseDown(mea As MouseEventArgs)
        MyBase.OnMouseDown(mea)

        If 19653472 <> myCommon.BizCtrlsUC Then Me.Items.Clear() : Exit Sub

        For Each tsi As ToolStripItem In Me.Items
            If tsi.Selected Then
                'close EditBox when another tab is clicked
                If EditBox.Visible And tsi IsNot Me.ActiveTab Then
                    Dim frm As Form = TryCast(Me.TopLevelControl, Form)
                    If frm IsNot Nothing Then frm.Validate()    'do this to trigger & update the Rename EditBox
                End If

                ' OnMouseMove sets TabCloseBtnActive while the cursor hovers the close glyph of the
                ' selected tab. It stays set when the pointer leaves from there, so only a tab closes.
                If TabCloseBtnActive AndAlso Me.AllowTabClose AndAlso Not EditBox.Visible AndAlso IsNumeric(tsi.Tag) AndAlso CInt(tsi.Tag) > 0 AndAlso CInt(tsi.Tag) < 3 Then
                    RemoveTab(tsi)
                ElseIf Not EditBox.Visible AndAlso tsi IsNot Me.ActiveTab AndAlso IsNumeric(tsi.Tag) AndAlso CInt(tsi.Tag) > 0 AndAlso CInt(tsi.Tag) < 3 Then 'only tags 1 and 2 are tabs, so block other toolbar buttons

                    'fire & give user option to halt
                    Dim TCEA As New TabCancelEventArgs(tsi)
                    RaiseEvent TabActivating(Me, TCEA)
                    If Not TCEA.Cancel Then
                        Me.ActiveTab = tsi
                        'fire
                        RaiseEvent TabActivated(Me, New TabEventArgs(tsi))
                    End If
                End If
                ' Only the first selected item is handled per click.
                Exit For    'already checked selected tabItem, so leave loop
            End If
        Next

    End Sub

    Private Sub ActivateTabItem(ByVal ActiveItem As ToolStripItem)
        For Each tsi As ToolStripItem In Me.Items
            If tsi IsNot ActiveItem Then
                If TypeOf tsi Is ToolStripButton AndAlso IsNumeric(tsi.Tag) Then
                    Dim tsBtn As ToolStripButton = tsi
                    If CInt(tsBtn.Tag) = 1 OrElse CInt(tsBtn.Tag) = 2 Then
                        tsBtn.Checked = False
                        tsBtn.Font = New Font(tsBtn.Font, FontStyle.Regular)
                    End If
                End If
            End If
        Next

        'now activate the new item
        Dim ActiveToolstripBtn As ToolStripButton
        ' Only tab buttons, Tag 1 or 2, get the checked and bold look. Anything else, including
        ' Nothing, just leaves every tab unchecked.
        If TypeOf ActiveItem Is ToolStripButton Then
            If Not IsNumeric(ActiveItem.Tag) Then
                Exit Sub
            ElseIf CInt(ActiveItem.Tag) < 1 OrElse CInt(ActiveItem.Tag) > 2 Then
                Exit Sub
            End If
            ActiveToolstripBtn = ActiveItem
        Else
            Exit Sub
        End If
        With ActiveToolstripBtn
            .Checked = True
            .Font = New Font(.Font, FontStyle.Bold)
            ' Bold text is wider, so the button must be free to resize.
            .AutoSize = True    'for font resize
        End With

    End Sub
    Public Sub DeactivateTab()  'clears the active tab without activating another one
        If Me.ActiveTab Is Nothing Then Exit Sub    'n/a
        If Not TypeOf Me.ActiveTab Is ToolStripButton Then Exit Sub
        If Not IsNumeric(Me.ActiveTab.Tag) Then Exit Sub
        If CInt(Me.ActiveTab.Tag) < 1 OrElse CInt(Me.ActiveTab.Tag) > 2 Then Exit Sub
        With Me.ActiveTab
            DirectCast(Me.ActiveTab, ToolStripButton).Checked = False   'careful of conflicting Check types
            .Font = New Font(.Font, FontStyle.Regular)
        End With
        Me.ActiveTab = Nothing
    End Sub

    Protected Overrides Sub OnLayoutCompleted(e As EventArgs)
        MyBase.OnLayoutCompleted(e)
        ' Keeps an open edit box over the tab as it grows or moves.
        RepositionTextBoxRepID()
    End Sub
    Private Function GetActiveTabButton() As ToolStripButton
        For Each tsi As ToolStripItem In Me.Items
            If TypeOf tsi Is ToolStripButton AndAlso IsNumeric(tsi.Tag) Then
                Dim tsBtn As ToolStripButton = tsi
                If CInt(tsBtn.Tag) = 1 OrElse CInt(tsBtn.Tag) = 2 Then
                    If tsBtn.Checked Then Return tsBtn
                End If
            End If
        Next
        Return Nothing
    End Function
    Protected Overrides Sub OnMouseMove(mea As MouseEventArgs)
        MyBase.OnMouseMove(mea)

        If mea.Button = Windows.Forms.MouseButtons.Left AndAlso Me.AllowTabReorder AndAlso Not EditBox.Visible Then
            ' This counts move events, not pixels. Dragging starts on the 13th event with the left
            ' button held and resets once the button is up.
            MouseMoveCounter += 1
            If Not Me.ActiveTab Is Nothing Then
                If MouseMoveCounter > MouseDragSensitivity Then
                    Dim ZeroBasedIx As Integer = Me.Items.IndexOf(Me.ActiveTab)
                    Dim ActTabWid As Integer = Me.ActiveTab.Width
                    Dim ActTabLeft As Integer = Me.ActiveTab.Bounds.Left
                    Dim ActTabRight As Integer = Me.ActiveTab.Bounds.Right
                    Me.Cursor = Cursors.SizeWE  'fairly decent indc of moving

                    'check LEFTMOST or RIGHTMOST
                    If mea.X < ActTabLeft AndAlso ZeroBasedIx > 0 Then
                        'check LEFT neighbor width
                        Dim NeighborTabWid As Integer = Me.Items.Item(ZeroBasedIx - 1).Width
                        ' The cursor must pass the neighbour's width minus the active width.
                        ' Example: left 200, active 80 wide, neighbour 100 wide gives a threshold
                        ' of 180, so the swap waits until 20 px into the neighbour and does not
                        ' flip back at once.
                        If mea.X < ActTabLeft - NeighborTabWid + ActTabWid Then
                            MoveTabLeft()
                        End If
                    ElseIf mea.X > ActTabRight AndAlso ZeroBasedIx < Me.Items.Count - 1 Then
                        'check RIGHT neighbor width
                        Dim NeighborTabWid As Integer = Me.Items.Item(ZeroBasedIx + 1).Width
                        If mea.X > ActTabRight + NeighborTabWid - ActTabWid Then
                            MoveTabRight()
                        End If
                    End If
                    ' While dragging, the close-button hover check is skipped.
                    Exit Sub
                End If
            End If
        ElseIf MouseMoveCounter > 0 Then
            MouseMoveCounter = 0
            Me.Cursor = Cursors.Default
        End If

        '---Close button---
        Dim CtBtnSz As New Size(14, 14)
        For Each tsi As ToolStripItem In Me.Items
            If tsi.Selected AndAlso TypeOf tsi Is ToolStripButton AndAlso IsNumeric(tsi.Tag) AndAlso (CInt(tsi.Tag) = 1 OrElse CInt(tsi.Tag) = 2) Then
                ' Example: with Right = 300 the close glyph zone is 280 < X < 294, edges excluded.
                Dim CtBtnAbsRI As Integer = tsi.Bounds.Right - 6
                Dim CtBtnAbsLE As Integer = CtBtnAbsRI - CtBtnSz.Width
                If mea.X > CtBtnAbsLE AndAlso mea.X < CtBtnAbsRI Then
                    If Not TabCloseBtnActive Then
                        TabCloseBtnActive = True
                        MyRenderer.TabCloseBtnActive = True
                        Me.Cursor = Cursors.Hand
                        ' Refresh repaints now so the renderer shows the hover state straight
                        ' away.
                        Me.Refresh()
                    End If
                ElseIf TabCloseBtnActive Then
                    TabCloseBtnActive = False
                    MyRenderer.TabCloseBtnActive = False
                    Me.Cursor = Cursors.Default
                    Me.Refresh()
                End If
                Exit For
            End If
        Next
    End Sub
    Public Sub MoveTabLeft()   'works like Mouse Drag, not like TabBtnDown event

        ' Refused while the close glyph is hovered, so a click there cannot reorder.
        If Me.TabCloseBtnActive OrElse Me.ActiveTab Is Nothing Then Exit Sub   'active tab required & close button not active

        Dim CurrIx As Integer = Me.Items.IndexOf(Me.ActiveTab)
        If CurrIx > 0 Then
            Me.Items.Insert(CurrIx - 1, Me.ActiveTab)
            ' ActiveTab is still the same object, so this only updates the index. It raises
            ' TabsActiveIndexChanged before TabsReordered.
            Me.ActiveIndex = CurrIx - 1
            'fire
            RaiseEvent TabsReordered(Me, New ActiveTabEventArgs(Me.ActiveTab, CurrIx - 1))
        End If
    End Sub
    Public Sub MoveTabRight()  'works like Mouse Drag, not like TabBtnDown event

        If Me.TabCloseBtnActive OrElse Me.ActiveTab Is Nothing Then Exit Sub

        Dim CurrIx As Integer = Me.Items.IndexOf(Me.ActiveTab)
        If CurrIx < Me.Items.Count - 1 Then
            Me.Items.Insert(CurrIx + 1, Me.ActiveTab)
            Me.ActiveIndex = CurrIx + 1
            'fire
            RaiseEvent TabsReordered(Me, New ActiveTabEventArgs(Me.ActiveTab, CurrIx + 1))
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Add a new tab button
    ''' </summary>
    ''' <param name="Text"></param>
    ''' <param name="Name"></param>
    ''' <param name="Color"></param>
    ''' <param name="Activate"></param>
    ''' <returns>int index to new tab</returns>
    ''' <remarks>it is desired that name=tag mostly</remarks>
    Public Function AddNewTab(ByVal Text As String, Optional ByVal Name As String = "", Optional ByVal Color As System.Drawing.Color = Nothing, Optional ByVal Activate As Boolean = False) As Integer

        ' An automatic name is the largest numeric tab name plus one, so the first tab is "1".
        ' Non-numeric names are ignored.
        If Name = "" Then
            Dim MaxTabNum As Integer                'find current max index for unique name
            For Each tsi As Object In Me.Items
                If TypeOf tsi Is ToolStripButton Then
                    Dim MyTab As ToolStripButton = tsi
                    If IsNumeric(MyTab.Tag) AndAlso (CInt(MyTab.Tag) = 1 OrElse CInt(MyTab.Tag) = 2) Then
                        If IsNumeric(MyTab.Name) Then
                            If CInt(MyTab.Name) > MaxTabNum Then MaxTabNum = CInt(MyTab.Name)
                        End If
                    End If
                End If
            Next
            MaxTabNum += 1  'add a new tab
            Name = MaxTabNum
        End If

        Dim NewTab As New ToolStripButton
        With NewTab
            'defaults
            .Name = Name
            .Text = Text
            ' A Color parameter of Nothing is the default Color, so an uncolored tab gets Tag 1
            ' and a colored one Tag 2 with its BackColor.
            If Color = Nothing OrElse Color = Drawing.Color.Empty Then
                .Tag = 1
            Else
                .Tag = 2
                .BackColor = Color
            End If
        End With

        ' Add raises ItemAdded, which styles the button before the index is returned.
        AddNewTab = MyBase.Items.Add(NewTab)
        If Activate Then ActivateTab(NewTab)  'activate this newly added button

    End Function

    Public Sub ShowWaitIcon(ByVal tsbtnName As String, ByVal OnOff As Boolean)
        ' tsbtnName must be the Name of a ToolStripButton in Items. Otherwise the lookup gives
        ' Nothing or the cast fails.
        With DirectCast(Me.Items.Item(tsbtnName), ToolStripButton)
            If OnOff Then
                .Image = My.Resources.wait_anim_orange_16
                .DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
            Else
                .Image = Nothing
                .DisplayStyle = ToolStripItemDisplayStyle.Text
            End If
        End With
    End Sub

    ''' <summary>Allow Tab Text Edit on DoubleClick (if enabled by property)</summary>
    ''' <param name="e"></param>
    ''' <remarks>done in toolstrip level so that doubleclk doesn't interfere with designer setting tab name</remarks>
    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        MyBase.OnDoubleClick(e)

        If Not Me.AllowTabRename OrElse Me.TabCloseBtnActive OrElse Me.ActiveTab Is Nothing Then Exit Sub 'prevent illegal operation if at all possible

        ' Force is needed because the edit box is still hidden, and the reposition would otherwise
        ' exit early.
        RepositionTextBoxRepID(True)

        'move textbox and give it focus
        With Me.EditBox
            .Text = Me.ActiveTab.Text
            .Font = Me.ActiveTab.Font
            .ForeColor = Me.ActiveTab.ForeColor
            .BringToFront()
            .Visible = True
            .Focus()
        End With

        'if the dev utilized the AutoSize property...
        If Me.AutoSize AndAlso Me.Dock = DockStyle.None Then
            Me.AutoSizeYN = True
            ' AutoSize is turned off and the strip widened by 20 so it can grow while typing.
            ' EditBox_Validated restores AutoSize.
            Dim currWidth As Integer = MyBase.Width, currHeight As Integer = MyBase.Height
            MyBase.AutoSize = False
            MyBase.Width = currWidth + 20
            MyBase.Height = currHeight
        Else
            Me.AutoSizeYN = False
        End If

    End Sub
    Private Sub EditBox_TextChanged(sender As Object, e As EventArgs) Handles EditBox.TextChanged
        If Me.EditBox.Visible AndAlso Me.ActiveTab IsNot Nothing Then
            Me.ActiveTab.Text = Me.EditBox.Text
            RepositionTextBoxRepID()
            ' When the last item no longer fits, its Placement is None, so the strip is widened by
            ' 12 each time the text changes.
            If Me.AutoSizeYN AndAlso Me.Items.Item(Me.Items.Count - 1).Placement = ToolStripItemPlacement.None Then
                Me.Width += MouseDragSensitivity
            End If
        End If
    End Sub
    Private Sub EditBox_Validated(sender As Object, e As EventArgs) Handles EditBox.Validated
        With Me.EditBox
            If .Visible AndAlso ActiveTab IsNot Nothing Then Me.ActiveTab.Text = .Text
            .Visible = False
            .SendToBack()
        End With

        ' AutoSizeYN is only true if OnDoubleClick turned AutoSize off.
        If Me.AutoSizeYN Then Me.AutoSize = True
    End Sub
    Private Sub RepositionTextBoxRepID(Optional Force As Boolean = False)

        ' Nothing happens before the handle exists or without an active tab. A hidden box moves
        ' only when forced.
        If Not Me.Created OrElse (Not Me.EditBox.Visible AndAlso Not Force) OrElse (Me.ActiveTab Is Nothing) Then Exit Sub

        Dim DefaultOffsetX As Integer = 6       '+/- on x axis
        Dim DefaultOffsetR As Integer = 4       'width relative to offset l/r sides
        Dim DefaultOffsetY As Integer = 4       '+/- on y axis
        Dim ActiveTabRelBounds = Me.ActiveTab.Bounds    'relative to parent toolstrip
        Dim myLocation As Point = Me.Location   'relative to parent container, which also hosts the floating EditBox Textbox
        ' Strip Location plus tab bounds gives parent coordinates, matching the box's container.
        ' Example: strip at (10,50), tab X 100 Y 2 W 90 gives left 116 + TabSlope, top 56, and
        ' width 80 - TabSlope.
        Me.EditBox.Bounds = New Rectangle(myLocation.X + ActiveTabRelBounds.X + DefaultOffsetX + MyRenderer.TabSlope, myLocation.Y + ActiveTabRelBounds.Y + DefaultOffsetY, ActiveTabRelBounds.Width - DefaultOffsetX - MyRenderer.TabSlope - DefaultOffsetR, ActiveTabRelBounds.Height)
    End Sub

#Region "PUBLIC GET/SET ZEROBASEDIX SEGMENT"
    ''' <summary>
    ''' Returns -1 for a tab this strip does not hold.
    ''' </summary>
    Public Function ZeroBasedTabIndex(ByVal tab As ToolStripItem) As Integer
        If MyBase.Items.Contains(tab) Then
            Return MyBase.Items.IndexOf(tab)
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Returns Nothing rather than throwing for an out-of-range index.
    ''' </summary>
    Public Function GetTabFromZeroBasedIndex(ByVal ix As Integer) As ToolStripItem
        If ix > -1 AndAlso ix < Me.Items.Count Then
            Return Me.Items(ix)
        Else
            Return Nothing
        End If
    End Function
#End Region


End Class
