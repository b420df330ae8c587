''' <summary>
''' Makes a vertically stacked tool strip collapse to its first item and expand again, with the
''' height animated by a timer, when that first item is a ToolStripButton. UpdateStyleParams picks
''' up that button as the header, works out the collapsed height and copies the colour settings into
''' the renderer. Checking or unchecking the header calls CollapseExpand, which turns AutoSize off
''' and starts the timer, and each tick moves the height 8 pixels toward expandedHeight or
''' collapsedHeight. LayoutCompleted keeps both target heights current. SectionToolStripRenderer
''' fills label backgrounds with a vertical gradient and paints no item background.
''' </summary>
Public Class SectionToolStrip
    Inherits ToolStrip

    Private Class tsiInfo
        Public N As String
        Public V As Boolean
    End Class

#Region "Properties"
    ''' <summary>
    ''' Timer interval in milliseconds between 8-pixel height steps, so smaller values animate
    ''' faster; at 10, growing by 80 pixels takes about 10 ticks, roughly 100 ms.
    ''' </summary>
    Public Property AnimationSpeed() As Integer = 10
    ''' <summary>
    ''' Extra pixels left below the header when collapsed; the renderer also gets this value.
    ''' </summary>
    Public Property BorderOffsetBottom As Integer = 3
    Public Property BorderColor As Color = Color.Gainsboro
    ''' <summary>
    ''' Copied to the renderer, where True paints each label in its own BackColor instead of the
    ''' gradient colours.
    ''' </summary>
    Public Property UseItemBackColor As Boolean = True

    ''' <summary>
    ''' A WinForms timer, so Tick runs on the UI thread and can set Height directly.
    ''' </summary>
    Private WithEvents tmrExpandCollapse As New Timer
    Public MyRenderer As New SectionToolStripRenderer

    ''' <summary>
    ''' Set only by UpdateStyleParams, to the first item; stays Nothing when the first item is not a
    ''' button, which turns collapse and expand off.
    ''' </summary>
    Private WithEvents tsbtnHeader As ToolStripButton

    ''' <summary>
    ''' Header height plus its top and bottom margins plus BorderOffsetBottom, e.g. 25 + 1 + 2 + 3 =
    ''' 31.
    ''' </summary>
    Private collapsedHeight As Integer
    ''' <summary>
    ''' Full height with all items shown, taken while AutoSize is on; the target when expanding.
    ''' </summary>
    Private expandedHeight As Integer
    ''' <summary>
    ''' Direction read by each timer tick: True grows the strip, False shrinks it.
    ''' </summary>
    Private expandingYN As Boolean

    Private b_BackColorTop As Color = Color.Gainsboro
    Public Property BackColorTop() As Color
        Get
            Return b_BackColorTop
        End Get
        Set(ByVal value As Color)
            b_BackColorTop = value
            ' Before the control exists, OnCreateControl applies the colours instead.
            If Created Then UpdateStyleParams()
        End Set
    End Property
    Private b_BackColorBottom As Color = Color.GhostWhite
    Public Property BackColorBottom() As Color
        Get
            Return b_BackColorBottom
        End Get
        Set(ByVal value As Color)
            b_BackColorBottom = value
            If Created Then UpdateStyleParams()
        End Set
    End Property
#End Region

    Public Sub New()
        MyBase.New()

        ' Stacking items vertically with no overflow means that cutting the height hides the items
        ' below the header instead of moving them to an overflow menu.
        LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
        CanOverflow = False
        Me.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.Renderer = MyRenderer
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        ' Must run before CollapseExpand, which does nothing until the header button has been
        ' found; an unchecked header makes the strip shrink to its collapsed height when it first
        ' appears.
        UpdateStyleParams()
        CollapseExpand()
    End Sub

    Public Sub UpdateStyleParams()
        ' On no items or a non-button first item, the earlier header and renderer settings stay as
        ' they were.
        If Me.Items.Count = 0 Then Exit Sub
        tsbtnHeader = TryCast(Me.Items(0), ToolStripButton)
        If tsbtnHeader Is Nothing Then Exit Sub
        With tsbtnHeader
            .AutoSize = True
            .Visible = True

            .Alignment = ToolStripItemAlignment.Left
            .Overflow = ToolStripItemOverflow.Never
            ' Each click flips Checked, which raises CheckedChanged and so drives CollapseExpand.
            .CheckOnClick = True
            collapsedHeight = .Height + .Margin.Top + .Margin.Bottom + BorderOffsetBottom
        End With
        With MyRenderer
            .BackColorTop = BackColorTop
            .BackColorBottom = BackColorBottom
            .BorderOffsetBottom = BorderOffsetBottom
            .UseItemBackColor = UseItemBackColor
            .BorderColor = BorderColor
        End With
    End Sub

    Private Sub tsbtnHeader_CheckedChanged(sender As Object, e As EventArgs) Handles tsbtnHeader.CheckedChanged
        CollapseExpand()
    End Sub

    Private Sub CollapseExpand()
        If myCommon.BizCtrlsUC <> 19653472 Then Exit Sub
        If tsbtnHeader Is Nothing Then Exit Sub
        ' Checked means expand, toward the expandedHeight already recorded; unchecked records the
        ' current full height first so a later expand returns to it, and suspends layout while the
        ' strip shrinks.
        If tsbtnHeader.Checked Then
            expandingYN = True
        Else
            expandedHeight = Me.Height
            expandingYN = False
            Me.SuspendLayout()
        End If
        ' With AutoSize on, the control would resize itself to its items and undo each Height
        ' step.
        Me.AutoSize = False
        tmrExpandCollapse.Interval = AnimationSpeed
        tmrExpandCollapse.Start()
    End Sub
    Private Sub tmrExpandCollapse_Tick(sender As Object, e As EventArgs) Handles tmrExpandCollapse.Tick
        If expandingYN Then
            ' For example, from 31 toward 100 the height goes 39, 47 … 95, 103, then clamps to 100
            ' on the ninth tick. AutoSize is turned back on so the strip fits its items again.
            Me.Height += 8
            If Me.Height >= expandedHeight Then
                Me.Height = expandedHeight
                tmrExpandCollapse.Stop()
                Me.AutoSize = True
                Me.ResumeLayout()
                Me.PerformLayout()
            End If
        Else
            ' Collapsing leaves AutoSize off so the height stays at the header height.
            Me.Height -= 8
            If Me.Height <= collapsedHeight Then
                Me.Height = collapsedHeight
                tmrExpandCollapse.Stop()
                Me.ResumeLayout()
                Me.PerformLayout()
            End If
        End If
    End Sub

    Private Sub SectionToolStrip_LayoutCompleted(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LayoutCompleted
        If tsbtnHeader IsNot Nothing Then
            With tsbtnHeader
                ' Recomputed after each layout because the header's size can change with its text
                ' or font.
                collapsedHeight = .Height + .Margin.Top + .Margin.Bottom + BorderOffsetBottom
            End With
        End If
        ' Only while AutoSize is on does Height match the full content, so heights taken in the
        ' middle of an animation or while collapsed are never stored.
        If AutoSize Then
            expandedHeight = Me.Height
        End If
    End Sub
End Class

Public Class SectionToolStripRenderer
    Inherits ToolStripSystemRenderer

    Public TabRounding As Integer = 2
    Public BorderOffsetBottom As Integer = 3

    Public BorderColor As Color = Color.Gainsboro
    Public BackColorTop As Color = Color.WhiteSmoke
    Public BackColorBottom As Color = Color.GhostWhite

    Public HdrBackColorTop As Color = Color.GhostWhite
    Public HdrBackColorBottom As Color = Color.LightSteelBlue
    Public HdrSelBackColorTop As Color = Color.GhostWhite
    Public HdrSelBackColorBottom As Color = Color.NavajoWhite
    Public HdrBorderColor As Color = Color.Gainsboro

    Public LblBackColorTop As Color = Color.WhiteSmoke
    Public LblBackColorBottom As Color = Color.AliceBlue

    Public ItemBorderColor As Color = Color.Empty
    Public ItemSelBorderColor As Color = Color.Orange
    Public ItemBackColorTop As Color = Color.PowderBlue
    Public ItemBackColorBottom As Color = Color.GhostWhite

    Public UseItemBackColor As Boolean = False

    Private TopColor0 As Color
    Private TopColor1 As Color
    Private BottomColor0 As Color
    Private BottomColor1 As Color

    Private Arrow As Image
    Private upArrow As Image = My.Resources.panel_arrow_up_16   ' 16 x 16
    Private downArrow As Image = My.Resources.panel_arrow_down_16   ' 16 x 16
    Private points As Point()
    Private p1 As Point()
    Private p2 As Point()

    Private bounds As Rectangle

    Protected Overrides Sub OnRenderLabelBackground(e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        Dim g As Graphics = e.Graphics
        Dim rect As Rectangle = New Rectangle(Point.Empty, e.Item.Size)
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality

        ' Writes over the gradient fields themselves, so both ends equal the label's BackColor and
        ' the fill is solid; the fields keep that colour afterwards.
        If UseItemBackColor Then
            LblBackColorTop = e.Item.BackColor
            LblBackColorBottom = e.Item.BackColor
        End If

        ' Vertical gradient from the top colour to the bottom colour over the item's own area; the
        ' Using block disposes the brush.
        Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(rect, LblBackColorTop, LblBackColorBottom, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            g.FillRectangle(brush, rect)
        End Using
    End Sub

    ''' <summary>
    ''' An empty override, so the system renderer paints no item backgrounds.
    ''' </summary>
    Protected Overrides Sub OnRenderItemBackground(e As System.Windows.Forms.ToolStripItemRenderEventArgs)
    End Sub
End Class
