' Paints a tab-style tool strip: a vertical gradient background, then an outline around the active
' tab. The background and border passes both call the same outline routine, which reads the public
' ActiveTab, slope, rounding and close-button flag, so callers set those fields before the strip
' repaints.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class TabToolStripRenderer
	Inherits ToolStripProfessionalRenderer

	Public TabRounding As Integer = 2
	Public TabSlope As Integer = 12

	Public TabCloseBtnActive As Boolean
	'Determines if tabs paint with overlap and order
	Public TabsOverlap As Boolean = True

    'Gradient Control
    Public BackColorTop As Color = Color.Gainsboro
	Public BackColorBottom As Color = Color.GhostWhite

    Private TabOutlinePen As New Pen(Color.DarkGray, 1.0F)
    Private TabOutlineEraserPen As New Pen(Color.White, 1.0F)
	Private ButtonSelOutlinePen As New Pen(Color.NavajoWhite, 1.0F)

	Sub New()
		MyBase.New()
		' Turns off the base renderer's rounded strip corners.
		RoundedEdges = False
	End Sub


    Public ActiveTab As ToolStripItem
	Dim ActiveTabBoundsLeft As Integer, ActiveTabBoundsRight As Integer

	Protected Overloads Overrides Sub OnRenderToolStripBackground(e As ToolStripRenderEventArgs)
		Dim g As Graphics = e.Graphics
        Dim bounds As Rectangle = New Rectangle(Point.Empty, e.AffectedBounds.Size)
        ' Fills all but the bottom two rows, while the brush spans the full height; at height 25,
        ' rows 0 to 22 get the gradient.
        Dim gradTop As Rectangle = New Rectangle(0, 0, bounds.Width, bounds.Height - 2)

        Using brush As New LinearGradientBrush(bounds, BackColorTop, BackColorBottom, LinearGradientMode.Vertical)
            g.FillRectangle(brush, gradTop)
        End Using

        ' Drawn after the fill so the gradient cannot cover the outline.
        RedrawTabOutline(e.ToolStrip, e.Graphics)

    End Sub

	Protected Overloads Overrides Sub OnRenderToolStripBorder(e As ToolStripRenderEventArgs)
		RedrawTabOutline(e.ToolStrip, e.Graphics)
	End Sub

	Protected Overloads Overrides Sub OnRenderOverflowButtonBackground(e As ToolStripItemRenderEventArgs)
		MyBase.OnRenderOverflowButtonBackground(e)
	End Sub

	''' <summary>
	''' Draws the bottom line, open under the active tab, and the active tab's outline and close glyph.
	''' </summary>
	Private Sub RedrawTabOutline(ByVal ts As ToolStrip, ByVal g As Graphics)
		' The close glyph uses the NavajoWhite pen only while TabCloseBtnActive is set; otherwise
		' it uses the same dark gray pen as the outline.
		DrawTabOutline(ts, g, New ToolStripItem() {ActiveTab}, ActiveTab, TabSlope, TabRounding, TabOutlinePen, TabOutlineEraserPen,
					   If(TabCloseBtnActive, ButtonSelOutlinePen, TabOutlinePen))
	End Sub
End Class
