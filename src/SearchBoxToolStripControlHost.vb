' Wraps a new SearchBoxToolStrip as an item for another ToolStrip, filling the item.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Public Class SearchBoxToolStripControlHost
    Inherits ToolStripControlHost

    Public SearchBoxToolStrip As SearchBoxToolStrip

    Public Sub New(ByVal PromptText As String)
        MyBase.New(New SearchBoxToolStrip)
        SearchBoxToolStrip = DirectCast(MyBase.Control, SearchBoxToolStrip)
        With Me
            .AutoSize = False
        End With
        With SearchBoxToolStrip
            .Dock = DockStyle.Fill
            ' Set before creation, because OnCreateControl turns Text into the prompt.
            .Text = PromptText
        End With
    End Sub

End Class
