Imports Microsoft.Win32
Public Module myCommon

    Friend Const myUC As Integer = &H12BE360
    ''' <summary>
    ''' Module members are shared, so every control reads the same value.
    ''' </summary>
    Public BizCtrlsUC As Integer
    Public BizCtrlsUILang As String

    ''' <summary>
    ''' Paints a tab strip's outline: its bottom row in outlinePen, cleared with eraserPen under the
    ''' active tab so that the tab opens downward, and the outline of each tab given that is shown,
    ''' its left side sloped over slope pixels and its top corners cut by rounding pixels. closePen,
    ''' where given, draws the active tab's close glyph. A tab is a ToolStripButton tagged 1 or 2.
    ''' </summary>
    Friend Sub DrawTabOutline(ByVal ts As ToolStrip, ByVal g As Graphics, ByVal tabs As IEnumerable, ByVal activeTab As ToolStripItem,
                              ByVal slope As Integer, ByVal rounding As Integer, ByVal outlinePen As Pen, ByVal eraserPen As Pen,
                              ByVal closePen As Pen)
        Dim bottom As Integer = ts.Height - 1
        g.DrawLine(outlinePen, 0, bottom, ts.Width - 1, bottom)
        For Each tab As ToolStripItem In tabs
            If TypeOf tab Is ToolStripButton AndAlso IsNumeric(tab.Tag) AndAlso (CInt(tab.Tag) = 1 OrElse CInt(tab.Tag) = 2) AndAlso
               ts.Items.Contains(tab) AndAlso tab.Visible AndAlso tab.Placement = ToolStripItemPlacement.Main Then
                Dim r As Rectangle = tab.Bounds
                If tab Is activeTab Then
                    g.DrawLine(eraserPen, r.Left + 1, bottom, r.Right - 2, bottom)
                    If closePen IsNot Nothing Then
                        ' A small X centred in the 14x14 zone that ends 6 px inside the right edge,
                        ' where TabToolStrip.OnMouseMove hit-tests the close button.
                        Dim x As Integer = r.Right - 16, y As Integer = r.Top + r.Height \ 2 - 3
                        g.DrawLine(closePen, x, y, x + 6, y + 6)
                        g.DrawLine(closePen, x, y + 6, x + 6, y)
                    End If
                End If
                g.DrawLines(outlinePen, New Point() {New Point(r.Left, bottom), New Point(r.Left + slope, r.Top + rounding),
                    New Point(r.Left + slope + rounding, r.Top), New Point(r.Right - 1 - rounding, r.Top),
                    New Point(r.Right - 1, r.Top + rounding), New Point(r.Right - 1, bottom)})
            End If
        Next
    End Sub

    ''' <summary>
    ''' Closed outline of r, one pixel inside its right and bottom edges, its corners cut by
    ''' rounding pixels: style "L" rounds only the left corners, "R" the right, "T" the top, "B" the
    ''' bottom, "M" none, and every other style all four.
    ''' </summary>
    Friend Function RoundedOutline(ByVal r As Rectangle, ByVal rounding As Integer, Optional ByVal style As String = "") As Point()
        Dim tl As Integer = If({"R", "B", "M"}.Contains(style), 0, rounding)
        Dim tr As Integer = If({"L", "B", "M"}.Contains(style), 0, rounding)
        Dim br As Integer = If({"L", "T", "M"}.Contains(style), 0, rounding)
        Dim bl As Integer = If({"R", "T", "M"}.Contains(style), 0, rounding)
        Dim x1 As Integer = r.Right - 1, y1 As Integer = r.Bottom - 1
        Return New Point() {New Point(r.Left + tl, r.Top), New Point(x1 - tr, r.Top), New Point(x1, r.Top + tr),
            New Point(x1, y1 - br), New Point(x1 - br, y1), New Point(r.Left + bl, y1), New Point(r.Left, y1 - bl),
            New Point(r.Left, r.Top + tl), New Point(r.Left + tl, r.Top)}
    End Function

End Module
