Imports System.Reflection

' The controls share one UI thread's state (forms, focus, UI culture), so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests need of WinForms: controls in a shown form, their painting, the events the
''' framework raises, and message boxes closed.
''' </summary>
Module Helpers
    ''' <summary>
    ''' Shows the controls in a new form, so they are created and laid out.
    ''' </summary>
    Function ShowInForm(ParamArray ctrls As Control()) As Form
        Dim f As New Form With {.Width = 700, .Height = 300}
        f.Controls.AddRange(ctrls)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' The control as it paints itself.
    ''' </summary>
    Function Snapshot(c As Control) As Bitmap
        Application.DoEvents()
        Dim bmp As New Bitmap(c.Width, c.Height)
        c.DrawToBitmap(bmp, New Rectangle(Point.Empty, c.Size))
        Return bmp
    End Function

    Function SameColor(expected As Color, actual As Color) As Boolean
        Return expected.ToArgb() = actual.ToArgb()
    End Function

    ''' <summary>
    ''' Calls target's On[name] method, as the framework does when the event happens.
    ''' </summary>
    Sub Raise(target As Object, name As String, e As EventArgs)
        target.GetType().GetMethod("On" & name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic,
                                   Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>
    ''' Runs action, closes the message box that it shows and returns the box's text ("" if none).
    ''' </summary>
    Function CloseMessageBox(action As Action) As String
        Dim text As String = ""
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If f.GetType().Name = "MessageBoxForm" Then
                        text = CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f))
                        f.Close()
                    End If
                Next
            End Sub
        t.Start()
        Try
            action()
        Finally
            t.Dispose()
        End Try
        Return text
    End Function
End Module
