Imports System.Drawing.Drawing2D

Partial Public Class TabToolStripRendererOld
    Inherits ToolStripProfessionalRenderer

    Public TabRounding As Integer = 2
    Public TabSlope As Integer = 12
    Public TabCloseBtnActive As Boolean
    Public TabsOverlap As Boolean = True
    Public BackColorTop As Color = Color.Gainsboro
    Public BackColorBottom As Color = Color.GhostWhite

    Private TabOutlinePen As Pen = New Pen(Color.DarkGray, 1)
    Private TabOutlineEraserPen As Pen = New Pen(Color.White, 1)
    Private ButtonSelOutlinePen As Pen = New Pen(Color.NavajoWhite, 1)
    Public ActiveTab As ToolStripItem
    'we need additional properties to calculate the tab outline of the ActiveTab
    Private ActiveTabBoundsLeft, ActiveTabBoundsRight As Integer

    Public Sub New()
        ' Rounded corners are off so the professional renderer draws square toolstrip corners.
        RoundedEdges = False
    End Sub

    'draws the backcolor (= the background of the toolstrip)
    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
        Dim g As Graphics = e.Graphics
        ' Only the size of AffectedBounds is used, so drawing always starts at the strip's own
        ' origin.
        Dim bounds As Rectangle = New Rectangle(Point.Empty, e.AffectedBounds.Size)
        'Create a rectangle with reduced height
        Dim bkgrndBounds As Rectangle = New Rectangle(0, 0, bounds.Width, bounds.Height - 2)

        ' The gradient spans the full height but fills 2 pixels less. With height 25 the fill
        ' covers 23 rows and ends just short of BackColorBottom.
        Using b As New LinearGradientBrush(bounds, BackColorTop, BackColorBottom, LinearGradientMode.Vertical)
            g.FillRectangle(b, bkgrndBounds)
        End Using

        ' The outline is redrawn after the fill, which would otherwise cover it.
        RedrawTabOutline(e.ToolStrip, e.Graphics)

    End Sub

    'draws the toolstrip borders
    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
        ' The base border is never drawn here. Only RedrawTabOutline paints on the border pass.
        RedrawTabOutline(e.ToolStrip, e.Graphics)
    End Sub

    'draws the overflow button
    Protected Overrides Sub OnRenderOverflowButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        MyBase.OnRenderOverflowButtonBackground(e)
    End Sub


    ''' <summary>
    ''' Draws the bottom line, open under the active tab, and the active tab's outline and close glyph.
    ''' </summary>
    Private Sub RedrawTabOutline(ByVal ts As ToolStrip, ByVal g As Graphics)
        DrawTabOutline(ts, g, New ToolStripItem() {ActiveTab}, ActiveTab, TabSlope, TabRounding, TabOutlinePen, TabOutlineEraserPen,
                       If(TabCloseBtnActive, ButtonSelOutlinePen, TabOutlinePen))
    End Sub

End Class
