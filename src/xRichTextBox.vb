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
End Class
