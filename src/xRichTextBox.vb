Partial Public Class xRichTextBox
    Inherits System.Windows.Forms.RichTextBox

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        Debug.WriteLine("init")
        ' This runs on every handle creation, so any BorderStyle set in the designer is
        ' overwritten.
        Me.BorderStyle = BorderStyle.None
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Debug.WriteLine("e")
        PaintMe(e.Graphics, e.ClipRectangle)
    End Sub
    ''' <summary>
    ''' The base background painting is skipped. PaintMe handles the background instead.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
        Debug.WriteLine("e")
        PaintMe(pevent.Graphics, pevent.ClipRectangle)
    End Sub
    Protected Overrides Sub OnPrint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The base print runs first, so PaintMe draws over its output.
        MyBase.OnPrint(e)
        Debug.WriteLine("e")
        PaintMe(e.Graphics, e.ClipRectangle)
    End Sub
    Public Property BorderColor As System.Drawing.Color = Color.Gainsboro
    Public Property BackColorTop As System.Drawing.Color = Color.WhiteSmoke
    Public Property BackColorBottom As System.Drawing.Color = Color.WhiteSmoke
    ''' <summary>
    ''' Fills the client area with the BackColorTop to BackColorBottom gradient and frames it in
    ''' BorderColor, the border that BorderStyle None leaves out.
    ''' </summary>
    Private Sub PaintMe(ByVal g As Graphics, ByVal clip As Rectangle)
        Dim r As Rectangle = Me.ClientRectangle
        Using b As New Drawing2D.LinearGradientBrush(r, BackColorTop, BackColorBottom, Drawing2D.LinearGradientMode.Vertical)
            g.FillRectangle(b, r)
        End Using
        ' The fill covers what the base control drew, so the text is drawn again over it.
        TextRenderer.DrawText(g, Me.Text, Me.Font, r, Me.ForeColor, TextFormatFlags.WordBreak Or TextFormatFlags.TextBoxControl)
        Using p As New Pen(BorderColor)
            g.DrawRectangle(p, 0, 0, r.Width - 1, r.Height - 1)
        End Using
    End Sub
End Class
