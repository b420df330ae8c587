Imports System.Windows.Forms
Imports System.Drawing


Public Class ZoomSliderToolStripControlHost
    Inherits ToolStripControlHost

    Private Const ScrollTmrInterval As Integer = 70
    Public ZoomStep As Double = 0.2
    Public MyRenderer As New ZoomSliderToolStripControlHostRenderer

    Public WithEvents ChildToolStrip As ToolStrip

    Public ZoomMin As Double = 0.1
    Public ZoomMax As Double = 4.0
    Private WithEvents tsbtnMinus As New ToolStripButton
    Private WithEvents tsbtnPlus As New ToolStripButton
    Private WithEvents tsbtnHead As New ToolStripButton

    Private WithEvents tssbtnZoom As New ToolStripSplitButton
    Private WithEvents tmrContinuousZoom As New Timer

    Dim ZoomInYN As Boolean
    Dim AvailableDistance As Integer
    Dim MouseMoveCounter As Integer

    ''' <summary>
    ''' Starts at -1, outside any allowed zoom, so the first assignment never hits the early exit
    ''' and always positions the head and raises the event.
    ''' </summary>
    Private b_ZoomFactor As Double = -1
    Public Property ZoomFactor() As Double
        Get
            Return b_ZoomFactor
        End Get
        Set(ByVal value As Double)
            ' This compares the incoming value before clamping, so the event is raised only when
            ' the stored factor would change.
            If b_ZoomFactor = value Then Exit Property

            If value < ZoomMin Then
                value = ZoomMin
            End If

            If value > ZoomMax Then
                value = ZoomMax
            End If

            b_ZoomFactor = value

            ' The distance is recalculated on every set so the head position follows the current
            ' widths.
            CalculateDistance()
            SetSliderControlToPosition(value)
        End Set
    End Property

    Public Event ZoomFactorChanged(ByRef sender As Object, ByRef e As ZoomEventArgs)
    Public Class ZoomEventArgs
        Inherits EventArgs
        Public ZoomFactor As Double
        Public Sub New(ByRef zf As Double)
            ZoomFactor = zf
        End Sub
    End Class


    Public Sub New()
        ' create a ToolStrip 
        MyBase.New(New ToolStrip())
        With Me
            .AutoSize = False
            .Width = 200
            .Margin = New Padding(8, 1, 8, 0)
            .Padding = New Padding(0)
        End With
        InitializeSlider()
        InitializeZoomMenu()
    End Sub

    Protected Overrides Sub OnOwnerChanged(ByVal e As System.EventArgs)
        MyBase.OnOwnerChanged(e)
        ' On the first owner the -1 start value lets this position the head at 100%. On later
        ' owner changes it only acts if the zoom is not already 100%.
        ZoomFactor = 1.0
    End Sub

    Private Sub InitializeSlider()
        tmrContinuousZoom.Interval = 280 'initialize to provide time for a single zoom before continuous zoom

        'given the fact that the drop down is small I want to have a color
        'area between it and the sliders Split
        With tssbtnZoom
            .Alignment = ToolStripItemAlignment.Left
            .DisplayStyle = ToolStripItemDisplayStyle.Text
            .Text = "100%"
            .TextAlign = ContentAlignment.MiddleRight
            .Padding = New Padding(1)
            .Margin = New Padding(1, 1, 8, 1)
            .AutoSize = False
            .Overflow = ToolStripItemOverflow.Never
            .Width = 80

            .Height = Me.Height - 6
            .Font = Me.Font
            .DropDownButtonWidth = 18

        End With

        With tsbtnMinus
            .Alignment = ToolStripItemAlignment.Left
            .DisplayStyle = ToolStripItemDisplayStyle.Text
            .Text = ""
            .ImageScaling = ToolStripItemImageScaling.None
            .Padding = New Padding(0)
            .Margin = New Padding(0)
            .AutoSize = False
            .Width = 24
            .Height = .Width
        End With

        With tsbtnHead
            .Alignment = ToolStripItemAlignment.Left
            .DisplayStyle = ToolStripItemDisplayStyle.None
            .Text = ""
            .Padding = New Padding(0)
            .Margin = New Padding(0)
            .AutoSize = False
            .Width = 12
        End With

        With tsbtnPlus
            .Alignment = ToolStripItemAlignment.Right
            .DisplayStyle = ToolStripItemDisplayStyle.Text
            .Text = ""
            .ImageScaling = ToolStripItemImageScaling.None
            .Padding = New Padding(0)
            .Margin = New Padding(0)
            .AutoSize = False
            .Width = 24
            .Height = .Width
        End With


        ' This is the ToolStrip passed to MyBase.New in the constructor.
        ChildToolStrip = DirectCast(Me.Control, ToolStrip)

        With ChildToolStrip
            .RenderMode = ToolStripRenderMode.ManagerRenderMode
            .Renderer = MyRenderer
            .LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
            .CanOverflow = False
            .Padding = New Padding(0)
            .GripStyle = ToolStripGripStyle.Hidden
            ' The head's left margin is its position, so it must sit directly after the minus
            ' button. The plus button is right-aligned and stays at the far end.
            .Items.AddRange(New ToolStripItem() {tssbtnZoom, tsbtnMinus, tsbtnHead, tsbtnPlus})

        End With


    End Sub


    Private Sub InitializeZoomMenu()
        ' Each entry becomes a menu item whose Tag holds the integer percent read by
        ' DropDownItemClicked.
        Dim btnZoomFactors() As String = {"25", "50", "75", "100", "125", "150", "200", "400"}
        Dim tsmi As ToolStripMenuItem
        For Each btn As String In btnZoomFactors
            tsmi = New ToolStripMenuItem()
            tsmi.Name = "tsmi" & btn
            tsmi.Text = btn & "%"
            tsmi.Tag = CInt(btn)
            tssbtnZoom.DropDownItems.Add(tsmi)

        Next
        With tssbtnZoom
            .DropDownDirection = ToolStripDropDownDirection.AboveLeft
        End With
    End Sub

    ''' <summary>
    ''' This is the travel left for the head's left margin: the full width minus the split button,
    ''' the minus and plus buttons and their margins, and the head's own width. The head's margins
    ''' are left out because its left margin is the value being placed.
    ''' </summary>
    Private Sub CalculateDistance()
        'Layoutstyle ToolStripLayoutStyle.HorizontalStackWithOverflow
        'only allocates the space to move the Sliderif the child toolstrip is wider Than the size of the toolstrip
        AvailableDistance = ChildToolStrip.Width
        With tssbtnZoom
            AvailableDistance = AvailableDistance - (.Width + .Margin.Left + .Margin.Right)
        End With
        With tsbtnMinus
            AvailableDistance = AvailableDistance - ((.Width + .Margin.Left) + .Margin.Right)
        End With

        With tsbtnHead
            AvailableDistance = AvailableDistance - .Width

        End With
        With tsbtnPlus
            AvailableDistance = AvailableDistance - ((.Width + .Margin.Left) + .Margin.Right)
        End With

    End Sub

    Private Sub SetSliderControlToPosition(ByVal zf As Double)
        If 19653472 <> myCommon.BizCtrlsUC Then Return
        Dim slidercenter As Integer  ' center to go relative to the left side
        ' The track is piecewise linear: the left half covers ZoomMin to 1 and the right half
        ' covers 1 to ZoomMax. With AvailableDistance 100, 0.55 maps to 25 and 2.5 maps to 75.
        If zf < 1 Then
            Dim percent As Double
            percent = (zf - ZoomMin) / (1 - ZoomMin)
            ' The Double result is converted implicitly to Integer and rounded to whole pixels.
            slidercenter = AvailableDistance * percent / 2
        ElseIf zf > 1 Then
            Dim percent As Double
            percent = (zf - 1) / (ZoomMax - 1)
            slidercenter = AvailableDistance * (percent + 1) / 2
        Else
            slidercenter = AvailableDistance / 2
        End If

        With tsbtnHead
            .Margin = New Padding(slidercenter, .Margin.Top, .Margin.Right, .Margin.Bottom)
        End With

        Me.tssbtnZoom.Text = Math.Round(zf * 100) & "%"

        Dim ev As ZoomEventArgs
        ev = New ZoomEventArgs(zf)
        ' Check for subscribers and notify them.
        RaiseEvent ZoomFactorChanged(Me, ev)

    End Sub

    Private Sub tsbtnPlusMinus_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbtnPlus.MouseDown, tsbtnMinus.MouseDown
        Dim tsb As ToolStripButton
        tsb = DirectCast(sender, ToolStripButton)
        If tsb Is Me.tsbtnMinus Then
            ZoomInYN = False
            ZoomOut()
        Else
            ZoomInYN = True
            ZoomIn()
        End If
        'initialize to provide time for a single zoom before continuous zoom
        tmrContinuousZoom.Interval = 280
        tmrContinuousZoom.Start()
    End Sub

    Private Sub tsbtnPlusMinus_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbtnPlus.MouseUp, tsbtnMinus.MouseUp
        tmrContinuousZoom.Stop()
    End Sub

    Private Sub tmrContinuousZoom_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrContinuousZoom.Tick
        If ZoomInYN = True Then
            ZoomIn()
        Else
            ZoomOut()
        End If
        tmrContinuousZoom.Interval = ScrollTmrInterval
    End Sub

    Private Sub ZoomIn()
        Dim zf As Double = ZoomFactor + ZoomStep
        zf = Math.Round(zf, 2)
        ' fix any calculation issues
        ' if zoomstep is 0.2 then 10% == .7, 20 % = 0.9, 30% =1.12
        ' by dividing by zoom step we get 3.5000001, 4.5, 5.6000002
        ' if we round we get 4,5,6 and multiple by the zoom step .8, 1, 1.2: giving us correct percentages
        zf = Math.Round(zf / ZoomStep, 0) * ZoomStep
        ' Clamping here also happens in the ZoomFactor setter. It keeps the snapped value within
        ' range before assignment.
        If zf > ZoomMax Then
            zf = ZoomMax
        End If

        ZoomFactor = zf
    End Sub

    Private Sub ZoomOut()
        Dim zf As Double = ZoomFactor - ZoomStep
        zf = Math.Round(zf, 2)
        ' fix any calculation issues
        ' if zoomstep is 0.2 then 10% == .7, 20 % = 0.9, 30% =1.12
        ' by dividing by zoom step we get 3.5000001, 4.5, 5.6000002
        ' if we round we get 4,5,6 and multiple by the zoom step .8, 1, 1.2: giving us correct percentages
        zf = Math.Round(zf / ZoomStep, 0) * ZoomStep
        ' Snapping to multiples of ZoomStep can give a value below ZoomMin, such as 0.0 from 0.2,
        ' and this lifts it back to ZoomMin.
        If zf < ZoomMin Then
            zf = ZoomMin
        End If
        ZoomFactor = zf
    End Sub

    Private Sub ChildToolStrip_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ChildToolStrip.MouseDown
        MoveSliderToMouse(e.X)
    End Sub
    Private Sub ChildToolStrip_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ChildToolStrip.MouseMove
        ' A move counts only while the left button is held, so a plain hover never changes the
        ' zoom.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MoveSliderToMouse(e.X)
        End If
    End Sub

    Private Sub MoveSliderToMouse(ByVal x As Integer)
        Dim zf As Double = GetFactorFromLocation(x)

        ' -1 marks a point outside the track, and clicks there are ignored.
        If zf <> -1 Then
            ZoomFactor = zf
        End If

    End Sub

    ''' <summary>
    ''' This mirrors SetSliderControlToPosition. It turns a child-toolstrip x into slider-relative
    ''' units, then maps the left half to ZoomMin..1 and the right half to 1..ZoomMax, snapped to
    ''' ZoomStep. With AvailableDistance 100 and relative x 25, percent is 0.5, zf is 0.55, and
    ''' snapping gives 0.6.
    ''' </summary>
    Private Function GetFactorFromLocation(ByVal x As Integer) As Double
        'first see which side we are on:
        Dim headrad As Integer = tsbtnHead.Width / 2
        With tssbtnZoom
            x = x - (.Width + .Margin.Left + .Margin.Right)
        End With
        With tsbtnMinus
            x = x - ((.Width + .Margin.Left) + .Margin.Right)
        End With


        ' Half the head width is subtracted so x refers to the head's left edge, which is what the
        ' margin positions.
        x = x - headrad
        'adding the "-10" is needed because we  move the head and add padding to keep it from going off the left and the 
        '+ 20 to keep it from going off the right ,  the +head width is seems to also be needed but why I don't know
        'so we need to account for this offset on the right less th
        If x < -10 Then
            'left
            Return -1
        ElseIf x > AvailableDistance + tsbtnHead.Width Then
            'right 
            Return -1
        End If


        Dim percent As Double
        Dim zf As Double

        ' The exact midpoint returns 1 directly, so 100% can always be reached by dragging.
        If x < CInt(AvailableDistance / 2) Then
            percent = (2 * x) / AvailableDistance
            zf = (1 - ZoomMin) * percent + ZoomMin

        ElseIf x > CInt(AvailableDistance / 2) Then
            percent = (2 * x - AvailableDistance) / AvailableDistance
            zf = (ZoomMax - 1) * percent + 1
        Else
            zf = 1
        End If
        ' fix any calculation issues
        ' if zoomstep is 0.2 then 10% == .7, 20 % = 0.9, 30% =1.12
        ' by dividing by zoom step we get 3.5000001, 4.5, 5.6000002
        zf = Math.Round(zf, 2)
        ' if we round we get 4,5,6 and multiple by the zoom step .8, 1, 1.2: giving us correct percentages
        zf = Math.Round(zf / ZoomStep, 0) * ZoomStep
        Return zf
    End Function

    Private Sub tssbtnZoom_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tssbtnZoom.ButtonClick

        ' Clicking the button part toggles from 100% to 150%. From any other zoom it returns to
        ' 100%.
        If tssbtnZoom.Text = "100%" Then
            ZoomFactor = 1.5
        Else
            ZoomFactor = 1.0
        End If

    End Sub

    Private Sub tssbtnZoom_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tssbtnZoom.DropDownItemClicked
        ' Items whose Tag is not numeric are ignored. Tags hold whole percentages, so 25 becomes
        ' 0.25.
        If IsNumeric(e.ClickedItem.Tag) Then
            Dim newzoom As Double = CInt(e.ClickedItem.Tag) / 100
            ZoomFactor = newzoom
        End If

    End Sub

End Class

Public Class ZoomSliderToolStripControlHostRenderer
    Inherits ToolStripSystemRenderer

#Region " common mid - level drawing functions "
    Public TabRounding As Integer = 2
    Public BorderOffsetBottom As Integer = 3 'shortens the bottom border by this amount to fit hidden calendar controls in the tab
    Public BorderColor As Color = Color.Gainsboro
    Public BackColorTop As Color = Color.WhiteSmoke
    Public BackColorBottom As Color = Color.GhostWhite


    Public ShowColorBullets As Boolean = True
    Public BulletOffset As Integer = 3

    Public HdrBackColorTop As Color = Color.GhostWhite
    Public HdrBackColorBottom As Color = Color.LightSteelBlue
    Public HdrSelBackColorTop As Color = Color.GhostWhite
    Public HdrSelBackColorBottom As Color = Color.NavajoWhite
    Public HdrBorderColor As Color = Color.Gainsboro
    Public LblBackColorTop As Color = Color.WhiteSmoke
    Public LblBackColorBottom As Color = Color.AliceBlue

    Public ItemBorderColor As Color = Color.Empty
    Public InactiveBackColor As Color = Color.White
    Public InactiveBorderColor As Color = Color.LightSlateGray
    Public ContentColor As Color = Color.LightSlateGray

    Public SelBackColor As Color = Color.PapayaWhip
    Public SelBorderColor As Color = Color.Orange
    Public SelBackColorTop As Color = Color.PowderBlue
    Public ItemBackColorBottom As Color = Color.GhostWhite
    Public UseItemBackColor As Boolean = False

    Private TopColor0 As Color
    Private TopColor1 As Color
    Private BottomColor0 As Color
    Private BottomColor1 As Color

    Dim points() As Point

    Public Sub New()

    End Sub



#End Region



End Class
