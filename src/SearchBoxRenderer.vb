' Renderer for a search box that keeps square corners, holds border and highlight colours, and
' paints no button backgrounds.
Imports System.Drawing.Drawing2D

Public Class SearchBoxRenderer
    Inherits ToolStripProfessionalRenderer

   
    Public Property CornerRounding As Integer = 2
    Public Property BackColorSearchBox() As Color = Color.White
    Public Property BorderColor() As Color = Color.DarkGray
    Public Property BorderHighlightColor() As Color = Color.Orange
    Public Property StateSel As Boolean


    Private r, rr As Rectangle
    Private g As Graphics
    Private p(8) As Point
    ''' <summary>
    ''' Both pens take the colour values the properties hold at construction, so later changes to
    ''' BorderColor or BorderHighlightColor do not reach them.
    ''' </summary>
    Private OutlinePen As New Pen(BorderColor, 1)
    Private SelOutlinePen As New Pen(BorderHighlightColor, 1)

    Public Sub New()
        MyBase.New()
        MyBase.RoundedEdges = False

    End Sub

    ''' <summary>
    ''' Left empty so the base renderer draws no button background.
    ''' </summary>
    Protected Overrides Sub OnRenderButtonBackground(e As System.Windows.Forms.ToolStripItemRenderEventArgs)
    
    End Sub


End Class
