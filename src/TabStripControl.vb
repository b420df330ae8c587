' Scrolls a row of tabs sideways inside Panel1 by moving the tab strip's Location.X between 0 and
' a negative edge, which is Panel1's width minus the strip's width, capped at 0. Buttons on
' ToolStripRight either jump to an end or step 24 pixels. Holding a back or forward button starts
' a timer that repeats the step until the mouse is released. All five scroll methods do nothing
' while the tab edit box is visible. BackColorTop and BackColorBottom reach the tabs and the right
' renderer through UpdateStyle, and Panel1 reads them directly when it paints.
Option Explicit On

Imports System
Imports BizControls.MyCommon
Imports System.Threading

Partial Public Class TabStripControl

    ''' <summary>
    ''' Delay between repeats once a hold has passed its first 280 ms tick.
    ''' </summary>
    Const ScrollTmrInterval As Integer = 70
    Private RendererRight As New TabToolStripRenderer

    Public Property BackColorTop As Color = Color.Gainsboro
    Public Property BackColorBottom As Color = Color.GhostWhite

    Private WithEvents tmrScrollTabsLeftRight As New System.Windows.Forms.Timer
    Private WithEvents tmrScrollActiveTabToView As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Direction for the timer ticks, set by whichever button's MouseDown started the hold.
    ''' </summary>
    Private ScrollForwardYN As Boolean


    Public Sub New()

        ' BizCtrlsUILang ISO language name to override application UI language
        If (Len(BizCtrlsUILang) > 1) Then
            Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(BizCtrlsUILang)
        End If

        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Tabs.AutoSize = True

        AddHandler Me.Panel1.Paint, AddressOf Panel1_Paint
    End Sub

    Private Sub TabStripControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.Load

        Me.ToolStripRight.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.ToolStripRight.Renderer = RendererRight
        ' Sizes the button column to the toolstrip so its buttons are not clipped.
        TableLayoutPanelMain.ColumnStyles(1).Width = ToolStripRight.Width

        With Me.tmrScrollTabsLeftRight
            .Interval = 280
        End With

        ' Pushes the colour properties, which may have been set after construction, to the tabs
        ' and renderer.
        Me.UpdateStyle()
    End Sub

    ''' <summary>
    ''' Call again after changing either colour property, since Tabs and RendererRight keep their
    ''' own copies.
    ''' </summary>
    Public Sub UpdateStyle()
        With Me.Tabs
            .BackColorTop = Me.BackColorTop
            .BackColorBottom = Me.BackColorBottom
        End With
        With Me.RendererRight
            .BackColorTop = Me.BackColorTop
            .BackColorBottom = Me.BackColorBottom
        End With
    End Sub

    Private Sub TabStripControl_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) _
        Handles Me.Layout
        ' The control follows the auto-sized tab strip's height, and Panel1 is repainted so its
        ' gradient covers the new height.
        Me.Height = Me.Tabs.Height
        Me.Panel1.Refresh()
    End Sub

    Private Sub tsbtnBeg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles tsbtnBeg.Click
        Me.ScrollToBeginning()
    End Sub

    Private Sub tsbtnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles tsbtnEnd.Click
        Me.ScrollToEnd()
    End Sub

    Public Sub ScrollToBeginning()
        If (Me.Tabs.EditBox.Visible) Then
            Exit Sub
        End If
        Me.Tabs.Location = New Point(0, 0)
    End Sub

    Public Sub ScrollToEnd()
        If (Me.Tabs.EditBox.Visible) Then
            Exit Sub
        End If
        ' For example, with Panel1 300 wide and Tabs 500 wide, X becomes -200 and the last tab
        ' sits at the right edge. A narrower strip stays at 0.
        Me.Tabs.Location = New Point(Math.Min(Me.Panel1.Width - Me.Tabs.Width, 0), 0)
    End Sub

    Public Sub ScrollBack()
        If (Me.Tabs.EditBox.Visible) Then
            Exit Sub
        End If
        Dim x As Integer = Me.Tabs.Location.X

        x = x + 24
        ' Clamps at 0. For example, X = -10 steps to 14 and is then held at 0.
        If (x > 0) Then x = 0

        Me.Tabs.Location = New Point(x, 0)
    End Sub

    Public Sub ScrollForward()
        If (Me.Tabs.EditBox.Visible) Then
            Exit Sub
        End If
        Dim edge As Integer = Math.Min(Me.Panel1.Width - Me.Tabs.Width, 0)
        Dim x As Integer = Me.Tabs.Location.X

        x = x - 24
        ' Keeps the strip's right end from moving past Panel1's right edge.
        If (x < edge) Then x = edge

        Me.Tabs.Location = New Point(x, 0)
    End Sub

    Private Sub tsbtnBackForward_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles tsbtnBack.MouseUp, tsbtnForward.MouseUp

        Me.tmrScrollTabsLeftRight.Stop()
    End Sub

    Private Sub tmrScrollTabsLeftRight_Tick(ByVal sender As Object, ByVal e As EventArgs) _
        Handles tmrScrollTabsLeftRight.Tick

        If Me.ScrollForwardYN = True Then
            Me.ScrollForward()
        Else
            Me.ScrollBack()
        End If
        ' The first tick comes after 280 ms and later ticks every 70 ms, giving a pause before the
        ' repeat speeds up.
        Me.tmrScrollTabsLeftRight.Interval = ScrollTmrInterval
    End Sub

    Private Sub tsbtnBack_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles tsbtnBack.MouseDown
        Me.ScrollForwardYN = False
        Me.ScrollBack()
        ' Reset here because a previous hold left the interval at 70.
        Me.tmrScrollTabsLeftRight.Interval = 280
        Me.tmrScrollTabsLeftRight.Start()
    End Sub
    Private Sub tsbtnForward_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles tsbtnForward.MouseDown
        Me.ScrollForwardYN = True
        Me.ScrollForward()
        Me.tmrScrollTabsLeftRight.Interval = 280
        Me.tmrScrollTabsLeftRight.Start()
    End Sub

    Public Sub ScrollActiveTabToView()
        Dim atab As ToolStripItem = Me.Tabs.ActiveTab
        If atab Is Nothing OrElse Me.Tabs.EditBox.Visible Then
            Exit Sub
        End If

        Dim box As Rectangle = atab.Bounds
        ' For example, a tab with Left 120 and X = -150 shows at -30, so X becomes -120 and the
        ' tab sits flush left. A tab past the right edge is moved only until its right side meets
        ' Panel1's edge.
        If (box.Left + Me.Tabs.Location.X < 0) Then
            Me.Tabs.Location = New Point(0 - box.Left, 0)
        ElseIf (box.Right + Me.Tabs.Location.X > Me.Panel1.Width) Then
            Me.Tabs.Location = New Point(Me.Panel1.Width - box.Right, 0)
        End If
    End Sub

    Private Sub Tabs_TabActivated(ByRef sender As Object, ByRef e As TabToolStrip.TabEventArgs) _
        Handles Tabs.TabActivated
        Me.ScrollActiveTabToView()
    End Sub

    ''' <summary>
    ''' Panel1 shows beside the last tab: it gets the tabs' gradient and their DarkGray bottom line.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim r As Rectangle = Me.Panel1.ClientRectangle
        Using b As New Drawing2D.LinearGradientBrush(r, Me.BackColorTop, Me.BackColorBottom, Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(b, r)
        End Using
        ' Drawn on the last pixel row and column, because Bottom and Right lie just outside the
        ' rectangle.
        e.Graphics.DrawLine(Pens.DarkGray, 0, r.Bottom - 1, r.Right - 1, r.Bottom - 1)
    End Sub

End Class
