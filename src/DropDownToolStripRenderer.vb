' Paints the drop-down strip's items through the system renderer and overrides only label
' backgrounds, which it fills with a vertical gradient. DropDownToolStrip copies its style
' settings into the public fields, and the override reads the label colours and UseItemBackColor.
Imports System.Drawing.Drawing2D

Public Class DropDownToolStripRenderer : Inherits ToolStripSystemRenderer

    Public TabRounding As Integer = 2
    Public BorderOffsetBottom As Integer = 3
    Public BorderColor As Color = Color.Gainsboro
    Public BackColorTop As Color = Color.WhiteSmoke
    Public BackColorBottom As Color = Color.GhostWhite
    Public ShowColorBullets As Boolean = True
    Public BulletOffset As Integer = 3
    Public BulletSize As Integer = 12

    'default colors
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
    ''' <summary>
    ''' False here, but DropDownToolStrip overwrites it with its own property, which defaults to
    ''' True.
    ''' </summary>
    Public UseItemBackColor As Boolean = False

    Private TopColor0, TopColor1 As Color
    Private BottomColor0, BottomColor1 As Color

    Private Arrow As Image
    ''' <summary>
    ''' Both arrow images are loaded from the project resources when the renderer is constructed.
    ''' </summary>
    Private upArrow As Image = My.Resources.panel_arrow_up_16
    Private downArrow As Image = My.Resources.panel_arrow_down_16
    Private points(), p1(), p2() As Point
    Private bounds As Rectangle

    ''' <summary>
    ''' With UseItemBackColor set, both label colour fields are first overwritten by the item's
    ''' BackColor, which gives a flat fill; the fields keep that colour for later labels.
    ''' </summary>
    Protected Overrides Sub OnRenderLabelBackground(e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        Dim g As Graphics = e.Graphics
        ' The rectangle starts at 0,0 because the item render Graphics uses item coordinates.
        Dim bounds As New Rectangle(Point.Empty, e.Item.Size)

        g.SmoothingMode = SmoothingMode.HighQuality
        If UseItemBackColor Then
            LblBackColorTop = e.Item.BackColor
            LblBackColorBottom = e.Item.BackColor
        End If
        Using b As LinearGradientBrush = New LinearGradientBrush(bounds, LblBackColorTop, LblBackColorBottom, LinearGradientMode.Vertical)
            g.FillRectangle(b, bounds)
        End Using
    End Sub

End Class
