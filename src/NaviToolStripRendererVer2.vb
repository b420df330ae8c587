' Paints a tab-style strip with the professional renderer: a vertical gradient background, then a
' tab outline drawn over it by DrawTabOutline with a dark-gray 1-pixel pen and a white 2-pixel
' pen. The outline is redrawn after both background and border painting. It follows ActiveTab,
' which callers set on this renderer.
Imports System.Drawing.Drawing2D

Partial Public Class NaviToolStripRendererVer2 : Inherits ToolStripProfessionalRenderer

    Public TabRounding As Integer = 2
    ''' <summary>
    ''' When True the outline covers every item in the strip; otherwise it covers ActiveTab only.
    ''' </summary>
    Public FullyTabbed As Boolean = False
    Public BackColorTop As Color = Color.Gainsboro
    Public BackColorBottom As Color = Color.GhostWhite
    Private TabOutlinePen As New Pen(Color.DarkGray, 1.0F)
    Private TabOutlineEraserPen As New Pen(Color.White, 2.0F)
    Public ActiveTab As ToolStripButton
    Private ActiveTabBoundsLeft As Integer
    Private ActiveTabBoundsRight As Integer

    Public Sub New()
        MyBase.New()
        ' Turns off the base renderer's rounded strip corners.
        RoundedEdges = False
    End Sub

    Protected Overrides Sub OnRenderToolStripBackground(e As System.Windows.Forms.ToolStripRenderEventArgs)
        Dim g As Graphics = e.Graphics
        Dim bounds As New Rectangle(Point.Empty, e.AffectedBounds.Size)
        ' Leaves the bottom 2 pixels unfilled; the gradient is still scaled to the full height, so
        ' each row has the colour it would have in a full-height fill.
        Dim rec As New Rectangle(0, 0, bounds.Width, bounds.Height - 2)
        Using b As LinearGradientBrush = New LinearGradientBrush(bounds, BackColorTop, BackColorBottom, _
        LinearGradientMode.Vertical)
            g.FillRectangle(b, rec)
        End Using
        ' Drawn after the fill so that the gradient does not cover the outline.
        RedrawTabOutline(e.ToolStrip, e.Graphics)

    End Sub

    Protected Overrides Sub OnRenderToolStripBorder(e As System.Windows.Forms.ToolStripRenderEventArgs)
        RedrawTabOutline(e.ToolStrip, e.Graphics)
    End Sub

    ''' <summary>
    ''' Draws the bottom line, open under the active tab, and the outline with straight sides of
    ''' every tab while FullyTabbed, else of the active tab alone.
    ''' </summary>
    Private Sub RedrawTabOutline(ByVal ts As ToolStrip, ByVal g As Graphics)
        ' The cast lets If choose between the Items collection and a one-item array as a common
        ' IEnumerable.
        DrawTabOutline(ts, g, If(FullyTabbed, CType(ts.Items, IEnumerable), New ToolStripItem() {ActiveTab}), ActiveTab, 0, TabRounding,
                       TabOutlinePen, TabOutlineEraserPen, Nothing)
    End Sub

End Class
