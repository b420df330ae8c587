' Paints a band LineThickness pixels tall in NavajoWhite along the bottom edge of the tool strip
' it renders, and hides that strip's grip each time its background is drawn.
Imports System.Drawing.Drawing2D

Friend Class NaviToolStripRenderer
    Inherits ToolStripProfessionalRenderer
    Private Const LineThickness As Integer = 4

    Public Sub New()
        RoundedEdges = False
    End Sub
    Private Sub NaviToolStripRenderer_RenderToolStripBackground(ByVal sender As Object, ByVal e As ToolStripRenderEventArgs) Handles Me.RenderToolStripBackground
        Dim g As Graphics = e.Graphics

        Dim topColor As Color = Color.NavajoWhite
        Dim bottomColor As Color = Color.NavajoWhite

        ' draw fill
        Dim bounds As Rectangle = New Rectangle(Point.Empty, e.AffectedBounds.Size)
        ' Starts LineThickness pixels above the bottom and overruns the strip, so only the last
        ' rows show; for a strip 25 pixels tall the band covers y 21 to 25.
        Dim lineBounds As Rectangle = New Rectangle(bounds.X, bounds.Height - LineThickness, bounds.Width, bounds.Height)

        Dim gradBrush As LinearGradientBrush = New LinearGradientBrush(bounds, topColor, bottomColor, LinearGradientMode.Vertical)
        e.ToolStrip.GripStyle = ToolStripGripStyle.Hidden

        Try
            g.FillRectangle(gradBrush, lineBounds)
        Finally
            gradBrush.Dispose()
        End Try

    End Sub
End Class
