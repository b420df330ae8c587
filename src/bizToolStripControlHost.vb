' Hosts any control on a ToolStrip and paints a frame behind it: a rounded outline filled with a
' vertical gradient. Mouse enter and leave on the child set HostSelected and swap the child's back
' colour. A mouse down toggles Checked when CheckOnClick is set. Each of these refreshes the
' parent strip so that OnPaint redraws, using the selected colours while either flag is set. Both
' constructors apply the same defaults.
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class bizToolStripControlHost
    Inherits System.Windows.Forms.ToolStripControlHost

    ''' <summary>
    ''' Insets the frame one pixel on each side. For example, a 100x24 host gets a rectangle at
    ''' (1,1) sized 98x22.
    ''' </summary>
    Private Const IntOffset = 1
    Public TabRounding As Integer
    Public BorderColor As Color
    Public SelBorderColor As Color
    Public ChildBackColor As Color
    Public BackColorTop As Color
    Public BackColorBottom As Color
    Public ChildSelBackColor As Color
    Public SelBackColorTop As Color
    Public SelBackColorBottom As Color
    Public Checked As Boolean
    Public HostSelected As Boolean
    Public CheckOnClick As Boolean

    Private g As Graphics
    Private points() As Point
    Private p1() As Point
    Private p2() As Point
    Private border As Rectangle

    WithEvents Child As Control

    Private TopColor0 As Color
    Private TopColor1 As Color
    Private BottomColor0 As Color
    Private BottomColor1 As Color

    Public Sub New(ByVal ctrl As Control)
        MyBase.New(ctrl)

        ' defaults are orange theme
        TabRounding = 2
        BorderColor = Color.Gainsboro
        SelBorderColor = Color.Orange
        BackColorTop = Color.Gray
        BackColorBottom = Color.Gray
        ChildSelBackColor = Color.PapayaWhip
        SelBackColorTop = Color.PapayaWhip
        SelBackColorBottom = Color.PapayaWhip
        CheckOnClick = False
        Child = ctrl
        ' The child's back colour at construction becomes the colour restored on mouse leave and
        ' both unselected gradient colours, replacing the grey set above.
        ChildBackColor = Child.BackColor
        BackColorTop = Child.BackColor
        BackColorBottom = Child.BackColor

        ' Keeps the child inset from the item's edges so the painted frame stays visible around
        ' it.
        Me.Padding = New Padding(3)
    End Sub

    Public Sub New(ByVal ctrl As Control, ByVal name As String)
        MyBase.New(ctrl, name)

        ' defaults are orange theme
        TabRounding = 2
        BorderColor = Color.Gainsboro
        SelBorderColor = Color.Orange
        BackColorTop = Color.Gray
        BackColorBottom = Color.Gray
        ChildSelBackColor = Color.PapayaWhip
        SelBackColorTop = Color.PapayaWhip
        SelBackColorBottom = Color.PapayaWhip
        CheckOnClick = False
        Child = ctrl
        ChildBackColor = Child.BackColor
        BackColorTop = Child.BackColor
        BackColorBottom = Child.BackColor

        Me.Padding = New Padding(3)
    End Sub

    Private Sub Child_MouseDown(sender As Object, e As MouseEventArgs) Handles Child.MouseDown
        If CheckOnClick Then Checked = Not Checked
        ' Repaints the whole parent strip so the frame reflects the new Checked state.
        Me.Parent.Refresh()
    End Sub

    Private Sub Child_MouseEnter(sender As Object, e As EventArgs) Handles Child.MouseEnter
        HostSelected = True
        ' The child's own colour is swapped here, while the frame colours are chosen at paint time
        ' from HostSelected.
        Child.BackColor = ChildSelBackColor
        Me.Parent.Refresh()
    End Sub

    Private Sub Child_MouseLeave(sender As Object, e As EventArgs) Handles Child.MouseLeave
        HostSelected = False
        Child.BackColor = ChildBackColor
        Me.Parent.Refresh()
    End Sub

    Private Sub Child_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Child.MouseMove
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        PaintMe(e)
    End Sub

    ''' <summary>
    ''' Paints the frame around the hosted child: a vertical gradient inside an outline with
    ''' rounded corners, in the selected colours while hovered or checked.
    ''' </summary>
    Private Sub PaintMe(ByVal e As PaintEventArgs)
        g = e.Graphics
        border = New Rectangle(IntOffset, IntOffset, Me.Width - 2 * IntOffset, Me.Height - 2 * IntOffset)
        points = RoundedOutline(border, TabRounding)
        ' A checked host stays drawn as selected after the mouse leaves, because either flag is
        ' enough.
        Dim sel As Boolean = HostSelected OrElse Checked
        TopColor0 = If(sel, SelBackColorTop, BackColorTop)
        BottomColor1 = If(sel, SelBackColorBottom, BackColorBottom)
        ' The gradient spans the inset border rectangle, running from the top colour to the bottom
        ' colour.
        Using b As New LinearGradientBrush(border, TopColor0, BottomColor1, LinearGradientMode.Vertical)
            g.FillPolygon(b, points)
        End Using
        Using p As New Pen(If(sel, SelBorderColor, BorderColor))
            ' The outline is stroked through the same points that were filled, in the selected or
            ' normal border colour.
            g.DrawLines(p, points)
        End Using
    End Sub
End Class
