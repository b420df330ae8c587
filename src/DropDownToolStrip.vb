' Turns a vertical ToolStrip into a collapsible list whose first item, a ToolStripButton, acts as
' its header. Checking the header grows the strip, and unchecking it shrinks the strip back to the
' header's height. A Forms timer animates the height in 8-pixel steps between collapsedHeight and
' expandedHeight, which LayoutCompleted and UpdateStyleParams keep current. Clicking any other
' button makes it the single checked, bold item and raises SelectedItemChanged; with AutoCollapse
' set, the header also takes its text and the strip collapses. UpdateStyleParams copies the style
' properties into a DropDownToolStripRenderer.
Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Public Class DropDownToolStrip
    Inherits ToolStrip

    Private Class tsiInfo
        Public N As String
        Public V As Boolean
    End Class

#Region "Properties"

    ''' <summary>
    ''' Timer interval in milliseconds for each 8-pixel animation step; it is read only when an
    ''' expand or collapse starts.
    ''' </summary>
    Public Property AnimationSpeed As Integer = 10
    ''' <summary>
    ''' Extra pixels added below the header when collapsedHeight is computed; the value is also
    ''' passed to the renderer.
    ''' </summary>
    Public Property BorderOffsetBottom As Integer = 3
    Public Property BorderColor As Color = Color.Gainsboro
    Public Property UseItemBackColor As Boolean = True
    Public Property AutoCollapse As Boolean = True
    Public Property ShowColorBullets As Boolean = True

    ''' <summary>
    ''' Being a Forms timer, its Tick runs on the UI thread, so the handler can resize the control
    ''' directly.
    ''' </summary>
    Private WithEvents tmrExpandCollapse As New Timer
    Public MyRenderer As New DropDownToolStripRenderer
    ''' <summary>
    ''' WithEvents lets the CheckedChanged handler follow whichever button UpdateStyleParams assigns
    ''' here.
    ''' </summary>
    Private WithEvents tsbtnHeader As ToolStripButton

    '/// <summary> Collapsed height of the drop-down toolstrip. </summary>
    Private collapsedHeight As Integer
    '/// <summary> Expanded height of the drop-down toolstrip. </summary>
    Private expandedHeight As Integer
    '/// <summary> YES if expanding, NO if collapsing. </summary>
    Private expandingYN As Boolean

    Private b_BackColorTop As Color = Color.Gainsboro
    Public Property BackColorTop As Color
        Get
            Return b_BackColorTop
        End Get
        Set(value As Color)
            b_BackColorTop = value
            ' Before the control exists, the value is only stored; OnCreateControl copies it to
            ' the renderer later.
            If Me.Created Then
                UpdateStyleParams()
            End If
        End Set
    End Property
    Private b_BackColorBottom As Color = Color.GhostWhite
    Public Property BackColorBottom As Color
        Get
            Return b_BackColorBottom
        End Get
        Set(value As Color)
            b_BackColorBottom = value
            If Me.Created Then
                UpdateStyleParams()
            End If
        End Set
    End Property

#End Region

#Region "Events"

    Public Class SelectedItemEventArgs : Inherits EventArgs
        Public ClickedItem As ToolStripItem
        Sub New(ByRef tsi As ToolStripItem)
            ClickedItem = tsi
        End Sub
    End Class
    Public Delegate Sub SelectedItemChangedEventHandler(ByRef sender As Object, ByRef e As SelectedItemEventArgs)
    Public Event SelectedItemChanged As SelectedItemChangedEventHandler

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Vertical stacking with overflow off keeps every item inside the strip, so its height alone
    ''' decides how many items show; ManagerRenderMode with an explicit Renderer makes MyRenderer do
    ''' the painting.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        With Me
            .LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
            .CanOverflow = False
            .RenderMode = ToolStripRenderMode.ManagerRenderMode
            .Renderer = MyRenderer
        End With

    End Sub

#End Region


    ''' <summary>
    ''' Header and renderer are set up first so collapsedHeight is known; CollapseExpand then starts
    ''' from the header's checked state, and an unchecked header animates the strip down to its
    ''' collapsed height.
    ''' </summary>
    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        UpdateStyleParams()

        CollapseExpand()

    End Sub

    ''' <summary>
    ''' Requires the header to be Items(0) and a ToolStripButton; otherwise it returns before
    ''' copying any style to the renderer. Example: a header height of 22 with margins 1 and 2 and
    ''' BorderOffsetBottom 3 gives collapsedHeight 28. Properties such as BorderColor reach the
    ''' renderer only when this runs.
    ''' </summary>
    Public Sub UpdateStyleParams()
        If (Me.Items.Count = 0) Then Exit Sub
        tsbtnHeader = TryCast(Me.Items(0), ToolStripButton)
        If tsbtnHeader Is Nothing Then Exit Sub
        With tsbtnHeader
            .AutoSize = True
            .Visible = True
            .Alignment = ToolStripItemAlignment.Left
            .Overflow = ToolStripItemOverflow.Never
            ' CheckOnClick makes each header click flip Checked and so fire CheckedChanged, which
            ' starts the animation.
            .CheckOnClick = True
            collapsedHeight = .Height + .Margin.Top + .Margin.Bottom + BorderOffsetBottom
        End With
        With MyRenderer
            .BackColorTop = BackColorTop
            .BackColorBottom = BackColorBottom
            .BorderOffsetBottom = BorderOffsetBottom
            .UseItemBackColor = UseItemBackColor
            .BorderColor = BorderColor
            .ShowColorBullets = ShowColorBullets
        End With
    End Sub


#Region "Collapse/Expand"

    Private Sub tsbtnHeader_CheckedChanged(sender As Object, e As EventArgs) Handles tsbtnHeader.CheckedChanged
        CollapseExpand()
    End Sub

    ''' <summary>
    ''' Exits without animating unless the shared check value matches and a header exists.
    ''' Collapsing first records the current full height as the target for the next expand. AutoSize
    ''' is turned off so that layout does not undo the timer's Height changes.
    ''' </summary>
    Private Sub CollapseExpand()
        'Does license key allow to use BizCtrls?
        If BizControls.myCommon.BizCtrlsUC <> 19653472 Then Exit Sub
        If tsbtnHeader Is Nothing Then Exit Sub

        If tsbtnHeader.Checked Then
            'expanding
            expandingYN = True
        Else
            'collapsing
            expandedHeight = Me.Height
            expandingYN = False
            Me.SuspendLayout()
        End If
        Me.AutoSize = False
        tmrExpandCollapse.Interval = AnimationSpeed
        tmrExpandCollapse.Start()
    End Sub

    ''' <summary>
    ''' Example of expanding from 28 toward 100: the height goes 36, 44 and on to 100 in nine ticks,
    ''' and any overshoot is clamped to the target before the timer stops. AutoSize is restored only
    ''' after expanding, so a collapsed strip keeps its header-only height.
    ''' </summary>
    Private Sub tmrExpandCollapse_Tick(sender As Object, e As EventArgs) Handles tmrExpandCollapse.Tick
        If expandingYN Then
            Me.Height += 8
            If Me.Height >= expandedHeight Then
                Me.Height = expandedHeight
                tmrExpandCollapse.Stop()
                Me.AutoSize = True
                Me.ResumeLayout()
                Me.PerformLayout()
            End If
        Else
            Me.Height -= 8
            If Me.Height <= collapsedHeight Then
                Me.Height = collapsedHeight
                tmrExpandCollapse.Stop()
                Me.ResumeLayout()
                Me.PerformLayout()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recomputes collapsedHeight after each layout. It records expandedHeight only while AutoSize
    ''' is on, that is while no animation has disabled it, so the stored value is the natural full
    ''' height.
    ''' </summary>
    Private Sub DropDownToolStrip_LayoutCompleted(sender As Object, e As EventArgs) Handles Me.LayoutCompleted
        If tsbtnHeader IsNot Nothing Then
            With tsbtnHeader
                collapsedHeight = .Height + .Margin.Top + .Margin.Bottom + BorderOffsetBottom
            End With
        End If
        If Me.AutoSize Then expandedHeight = Me.Height
    End Sub


#End Region

    ''' <summary>
    ''' The base call raises ItemClicked before the selection logic runs.
    ''' </summary>
    Protected Overrides Sub OnItemClicked(e As ToolStripItemClickedEventArgs)
        MyBase.OnItemClicked(e)
        SelectItem(e.ClickedItem)
    End Sub
    ''' <summary>
    ''' Ignores the header and any item that is not a button. Clicking the item that is already
    ''' checked only unchecks the header, which collapses the strip and raises no event.
    ''' </summary>
    Public Sub SelectItem(ActiveItem As ToolStripItem)
        Dim activeTsb As ToolStripButton = TryCast(ActiveItem, ToolStripButton)
        If activeTsb Is Nothing OrElse activeTsb Is tsbtnHeader Then Exit Sub
        If activeTsb.Checked Then
            'This item is already selected, Toggle is handled by tsbtnHeader
            If tsbtnHeader IsNot Nothing Then tsbtnHeader.Checked = False
        Else
            ' Leaves one checked, bold button besides the header; only bold fonts are replaced, so
            ' regular fonts are not recreated on every click.
            For Each item As ToolStripItem In Me.Items
                If TypeOf item Is ToolStripButton AndAlso item IsNot ActiveItem AndAlso item IsNot tsbtnHeader Then
                    'Deactivate item
                    With CType(item, ToolStripButton)
                        .Checked = False
                        If .Font.Bold Then .Font = New Font(.Font, FontStyle.Regular)
                    End With
                End If
            Next
            'Activate item
            With activeTsb
                .Checked = True
                .Font = New Font(.Font, FontStyle.Bold)
            End With
            ' With AutoCollapse off, or with no header, the strip stays open and keeps its header text.
            If AutoCollapse AndAlso tsbtnHeader IsNot Nothing Then
                'Update header, collapses
                tsbtnHeader.Checked = False
                tsbtnHeader.Text = activeTsb.Text
            End If

            'RAISE EVENT
            RaiseEvent SelectedItemChanged(Me, New SelectedItemEventArgs(ActiveItem))
        End If

    End Sub


End Class
