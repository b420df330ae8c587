' Turns a ToolStrip into a tab bar: ToolStripButtons whose Tag is numerically 1 or 2 act as tabs,
' and every other item is fixed. OnCreateControl records each item's default width once and
' derives the width thresholds. Clicking a tab checks it and stores its width, and both clicking
' and resizing rerun UpdateTabLayout, which picks full-width, proportionally shrunk or
' minimum-width tabs with optional overflow. With UseScaledTabs off, OnLayoutCompleted instead
' hides inactive tabs one at a time until the active tab gets placed. The renderer draws the bar
' from the colours and active tab pushed into it.
Option Explicit On

Imports System.Drawing.Drawing2D

Public Class NaviToolStripVer2
    Inherits ToolStrip

    ''' <summary>
    ''' Width given to each inactive tab at the narrowest stage, and the per-tab allowance used when
    ''' computing thresholdMinWidth.
    ''' </summary>
    Private Const btnMinWidth As Integer = 24
    ''' <summary>
    ''' Fixed width given to items once they have moved into the overflow menu.
    ''' </summary>
    Private Const btnOverflowWidth As Integer = 200
    Private Shadows thresholdWidth As Integer ' Width in Scaled tabs ON & Overflow & Scrolling is disabled 
    Private Shadows thresholdMinWidth As Integer ' Minimum Width for ToolStrip after which Scaling & Scrolling kick in
    Private Shadows TabsCumWidth As Integer ' Cumulative widtth of all Tab Buttons
    Private Shadows NonTabsCumWidth As Integer ' Cumulative width of all NonTab Buttons plus ToolStrip margins
    Private Shadows TabsCount As Integer ' Number of Tab Buttons
    Private Shadows ActiveTabWidth As Integer ' Width of the Active Tab
    Private Shadows DefInactiveTabsCumWidth As Integer ' Default Cumulative width of all INActive Tab Buttons
    Private Shadows CurrentInactiveTabsWidth As Integer ' Cumulative width of all INActive Tab Buttons available for shrinking
    ''' <summary>
    ''' Indexed by position in Items, so it stays aligned only while the item order matches the one
    ''' seen in OnCreateControl.
    ''' </summary>
    Private Shadows DefTabWidths() As Integer ' Default Widths of all tabs

    Public Property UseScaledTabs As Boolean = True
    Public Property AlwaysFullyTabbed As Boolean = True
    Public Property UseOverflowMenu As Boolean = True
    Public Property ActiveTabTextInBold As Boolean = True

    Public ActiveTabTextAllignment As ContentAlignment = ContentAlignment.MiddleCenter
    Public ShrunkTabTextAllignment As ContentAlignment = ContentAlignment.MiddleLeft

    Private MyRenderer As New NaviToolStripRendererVer2

    'Defaults gainsboro, GhostWhite
    Private b_BackColorTop As Color = Color.Gainsboro
    Public Property BackColorTop() As Color
        Get
            Return b_BackColorTop
        End Get
        Set(ByVal value As Color)
            ' Before the control is created the value is only stored; OnCreateControl copies both
            ' colours into the renderer at that point.
            b_BackColorTop = value
            If Me.Created = True Then
                Me.UpdateRendererParams()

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
            If Me.Created = True Then
                Me.UpdateRendererParams()

            End If

        End Set

    End Property

    Public Sub New()
        MyBase.New()

        Me.GripStyle = ToolStripGripStyle.Hidden
        Me.CanOverflow = False
        Me.RenderMode = ToolStripRenderMode.ManagerRenderMode
        Me.Renderer = MyRenderer

    End Sub

    ''' <summary>
    ''' Runs once per handle creation, so widths are measured as the items stand then; tabs added
    ''' later are not counted in TabsCount or the width totals.
    ''' </summary>
    Protected Overrides Sub OnCreateControl()
        thresholdWidth = 0
        TabsCumWidth = 0
        NonTabsCumWidth = 0
        TabsCount = 0

        Dim ttc As Integer = Me.Items.Count
        ReDim DefTabWidths(0 To ttc - 1)

        For t As Integer = 0 To (ttc - 1)
            With Me.Items(t)
                DefTabWidths(t) = .Width
                If .Visible = True Then
                    ' A tab's own width goes to TabsCumWidth, but its margins go to
                    ' NonTabsCumWidth, because margins cannot be shrunk.
                    If (TypeOf Me.Items(t) Is ToolStripButton) AndAlso IsNumeric(.Tag) AndAlso (CType(.Tag, Integer) = 1 OrElse CType(.Tag, Integer) = 2) Then
                        With CType(Me.Items(t), ToolStripButton)
                            .CheckOnClick = False
                            .AutoSize = True
                            ' Top and bottom margins are zeroed so tabs fill the strip's height.
                            .Margin = New Padding(.Margin.Left, 0, .Margin.Right, 0)
                            .Overflow = ToolStripItemOverflow.AsNeeded
                            TabsCumWidth += .Width
                            NonTabsCumWidth += (.Margin.Left + .Margin.Right)
                            TabsCount += 1

                        End With
                    Else
                        .Overflow = ToolStripItemOverflow.Never
                        NonTabsCumWidth += (.Margin.Left + .Margin.Right + .Width)

                    End If

                End If

            End With

        Next

        ' The extra 26 stays in NonTabsCumWidth, so shrinking reserves it. thresholdWidth removes
        ' it again, so it equals tabs plus margins plus padding. Example: tabs of 100, 80 and 70
        ' (250), tab margins of 6, one 30-wide fixed item with margins of 2, and padding of 4 give
        ' NonTabsCumWidth 68 and thresholdWidth 292.
        NonTabsCumWidth += (Me.Padding.Left + Me.Padding.Right + 26)
        thresholdWidth = TabsCumWidth + NonTabsCumWidth - 26

        Me.UpdateRendererParams()
        Me.UpdateTabLayout()
        MyBase.OnCreateControl()

    End Sub

    Public Sub UpdateRendererParams()
        With MyRenderer
            .BackColorTop = Me.BackColorTop
            .BackColorBottom = Me.BackColorBottom

        End With

    End Sub

    ''' <summary>
    ''' When the condition holds, every item is removed and the base handler is skipped, so
    ''' ItemClicked subscribers are not notified; only the other branch relays the click.
    ''' </summary>
    Protected Overrides Sub OnItemClicked(e As System.Windows.Forms.ToolStripItemClickedEventArgs)

        If myCommon.BizCtrlsUC <> 19653472 Then 'BizCalendar control does not navigate to new app windows.
            Me.Items.Clear()

        Else
            Me.HighlightNaviMenuItem(e.ClickedItem)
            MyBase.OnItemClicked(e)

        End If


    End Sub

    ''' <summary>
    ''' A click on a non-tab item exits before anything changes, so the current active tab stays as
    ''' it was.
    ''' </summary>
    Private Overloads Sub HighlightNaviMenuItem(ByVal ActiveItem As ToolStripItem)
        Dim ActBtn As ToolStripButton = Nothing
        If (TypeOf (ActiveItem) Is ToolStripButton) AndAlso IsNumeric(ActiveItem.Tag) AndAlso (CType(ActiveItem.Tag, Integer) = 1 OrElse CType(ActiveItem.Tag, Integer) = 2) Then
            ActBtn = CType(ActiveItem, ToolStripButton)
        Else
            Exit Sub
        End If

        For Each itm As ToolStripItem In Me.Items
            If itm IsNot ActiveItem Then
                If (TypeOf (itm) Is ToolStripButton) AndAlso IsNumeric(itm.Tag) Then
                    With CType(itm, ToolStripButton)
                        If CType(.Tag, Integer) = 1 OrElse CType(.Tag, Integer) = 2 Then
                            .Checked = False
                            .Font = New Font(.Font, FontStyle.Regular)
                            ' Inactive tabs are allowed to overflow again; only the active one is
                            ' pinned below.
                            .Overflow = ToolStripItemOverflow.AsNeeded

                        End If

                    End With

                End If

            End If

        Next

        With ActBtn
            .Checked = True
            If ActiveTabTextInBold = True Then
                .Font = New Font(.Font, FontStyle.Bold)

            End If

            .AutoSize = True
            ' Never keeps the active tab on the main strip when overflow begins.
            .Overflow = ToolStripItemOverflow.Never
            .TextAlign = ActiveTabTextAllignment
            ' The width is read after bolding and AutoSize, so UpdateTabLayout's minimum threshold
            ' reflects the bold text.
            Me.ActiveTabWidth = .Width

        End With
        Me.MyRenderer.ActiveTab = ActBtn

        Me.UpdateTabLayout()
        Me.Refresh()

    End Sub

    Protected Overrides Sub OnSizeChanged(e As System.EventArgs)

        Me.UpdateTabLayout()
        MyBase.OnSizeChanged(e)

    End Sub


    Private Sub UpdateTabLayout()
        ' A strip with fewer than two tabs is left untouched, including by the final Refresh.
        If Me.TabsCount < 2 Then ' Capture only the Toolstrip embedded within the Navi Menu and ingnore other toolstrips
            Exit Sub

        End If

        ' Narrowest width at which every inactive tab can still be 24 wide. With the example above
        ' and an active tab of 100, this is 68 + 100 + 2 × 24 = 216.
        Me.thresholdMinWidth = Me.NonTabsCumWidth + Me.ActiveTabWidth + (Me.TabsCount - 1) * btnMinWidth

        If Me.UseScaledTabs = True Then
            If Me.Width > Me.thresholdWidth Then
                If Me.AlwaysFullyTabbed = True Then
                    Me.MyRenderer.FullyTabbed = True

                Else 'Once shrunk, will never return to full width
                    Me.MyRenderer.FullyTabbed = False

                End If

                Me.CanOverflow = False
                For Each itm As ToolStripItem In Me.Items
                    If (TypeOf (itm) Is ToolStripButton) AndAlso IsNumeric(itm.Tag) Then
                        With CType(itm, ToolStripButton)
                            If CType(.Tag, Integer) = 1 OrElse CType(.Tag, Integer) = 2 Then
                                .AutoSize = True
                                .TextAlign = ActiveTabTextAllignment

                            End If

                        End With

                    End If

                Next

            Else
                If Me.Width > Me.thresholdMinWidth Then
                    Me.DefInactiveTabsCumWidth = Me.TabsCumWidth - Me.ActiveTabWidth
                    ' The 24 is added back on top of the reserved 26. Example at width 250:
                    ' DefInactiveTabsCumWidth = 250 − 100 = 150 and CurrentInactiveTabsWidth = 250
                    ' − 68 − 100 + 24 = 106.
                    Me.CurrentInactiveTabsWidth = Me.Width - Me.NonTabsCumWidth - Me.ActiveTabWidth + btnMinWidth
                    Me.MyRenderer.FullyTabbed = True
                    Me.CanOverflow = False
                    For Each itm As ToolStripItem In Me.Items
                        If (TypeOf (itm) Is ToolStripButton) AndAlso IsNumeric(itm.Tag) Then
                            With CType(itm, ToolStripButton)
                                If (CType(.Tag, Integer) = 1 OrElse CType(.Tag, Integer) = 2) AndAlso .Checked = False Then
                                    .AutoSize = False
                                    ' Each inactive tab keeps its share of the default total.
                                    ' Continuing the example, an 80 tab becomes 106/150 × 80 ≈
                                    ' 56.5 and a 70 tab becomes ≈ 49.5, each converted to Integer.
                                    ' The active tab is skipped and keeps its autosized width.
                                    .Width = CType(CurrentInactiveTabsWidth / DefInactiveTabsCumWidth * DefTabWidths(Me.Items.IndexOf(itm)), Integer)
                                    .TextAlign = Me.ShrunkTabTextAllignment

                                End If

                            End With


                        End If

                    Next

                Else
                    Me.MyRenderer.FullyTabbed = True
                    If Me.UseOverflowMenu = True Then
                        Me.CanOverflow = True 'Commence overflowing now
                    Else
                        Me.CanOverflow = False
                    End If
                    For Each itm As ToolStripItem In Me.Items
                        ' Placement reflects the last layout pass, so items already moved to the
                        ' overflow menu take the fixed overflow width instead of 24.
                        If itm.Placement = ToolStripItemPlacement.Main Then 'Do NOT change tab button properties if the button has already overflowed
                            If (TypeOf (itm) Is ToolStripButton) AndAlso IsNumeric(itm.Tag) Then
                                With CType(itm, ToolStripButton)
                                    If (CType(.Tag, Integer) = 1 OrElse CType(.Tag, Integer) = 2) AndAlso .Checked = False Then
                                        .AutoSize = False
                                        .Width = btnMinWidth
                                        .TextAlign = Me.ShrunkTabTextAllignment

                                    End If

                                End With

                            End If

                        ElseIf itm.Placement = ToolStripItemPlacement.Overflow Then
                            With itm
                                .AutoSize = False
                                .Width = btnOverflowWidth
                                .TextAlign = ActiveTabTextAllignment

                            End With

                        End If
                    Next

                End If

            End If

        Else
            For Each itm As ToolStripItem In Me.Items
                If (TypeOf (itm) Is ToolStripButton) AndAlso IsNumeric(itm.Tag) Then
                    With CType(itm, ToolStripButton)
                        If (CType(.Tag, Integer) = 1 OrElse CType(.Tag, Integer) = 2) Then
                            ' Tabs hidden earlier by OnLayoutCompleted are restored here, so each
                            ' resize starts from the full set and hiding begins again.
                            .Available = True 'Mark all tab buttons as available even though they may have overflowed

                        End If

                    End With

                End If

            Next

        End If

        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Only acts when UseScaledTabs is off. Placement None on the active tab means the last layout
    ''' could not fit it, so one visible inactive main-strip tab is hidden per pass. The next layout
    ''' then retries with more room.
    ''' </summary>
    Protected Overrides Sub OnLayoutCompleted(e As EventArgs)
        If Me.UseScaledTabs = True Then
            MyBase.OnLayoutCompleted(e)
            Exit Sub

        End If
        If Me.ActiveTabButton() IsNot Nothing Then
            If Me.ActiveTabButton().Placement = ToolStripItemPlacement.None Then
                For Each itm As ToolStripItem In Me.Items
                    If TypeOf (itm) Is ToolStripButton Then
                        Dim tbtn As ToolStripButton = CType(itm, ToolStripButton)
                        If IsNumeric(itm.Tag) Then
                            If ((CType(itm.Tag, Integer) = 1 OrElse CType(itm.Tag, Integer) = 2) AndAlso tbtn.Checked = False) Then
                                If (tbtn.Available = True AndAlso tbtn.Placement = ToolStripItemPlacement.Main) Then
                                    tbtn.Available = False
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If

        MyBase.OnLayoutCompleted(e)

    End Sub
    ''' <summary>
    ''' Returns the first checked tab in item order, or Nothing when no tab is checked.
    ''' </summary>
    Private Function ActiveTabButton() As ToolStripButton
        For Each itm As ToolStripItem In Me.Items
            If (TypeOf (itm) Is ToolStripButton) AndAlso IsNumeric(itm.Tag) Then
                With CType(itm, ToolStripButton)
                    If (CType(.Tag, Integer) = 1 OrElse CType(.Tag, Integer) = 2) AndAlso .Checked = True Then
                        Return CType(itm, ToolStripButton)

                    End If

                End With

            End If

        Next

        Return Nothing

    End Function

   
End Class
