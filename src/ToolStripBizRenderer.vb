' Renders a ToolStrip with vertical gradient fills and polygon outlines in place of the
' professional renderer's default look. Each button, drop-down and split-button background
' callback first calls PrepareOutlineDefinition, which stores the Graphics, the typed item, a
' Style string and the outline points in fields. PaintItem then reads those fields to pick two
' gradient colours by style and item state, fill the outline, and stroke a border. The Style comes
' from the item's kind and its Tag. The strip itself gets a top-to-bottom gradient and no border.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D

Partial Public Class ToolStripBizRenderer
    Inherits ToolStripProfessionalRenderer

    'tabs appearance
    Public TabRounding As Integer = 2 'used to round corners
    Public TabSlope As Integer = 12 'rotation corner
    Public TabCloseBtnActive As Boolean
    Public TabsOverlap As Boolean = True

    ''' <summary>
    ''' BackColorTop and BackColorBottom are the two ends of the strip gradient painted in
    ''' OnRenderToolStripBackground.
    ''' </summary>
    Public BackColorTop As Color
    Public BackColorBottom As Color
    ''' <summary>
    ''' TabOutlinePen strokes "ddTabStyle" drop-downs, SelOutlinePen strokes highlighted plain,
    ''' drop-down and split items, and BtnPanelOutlinePen strokes segmented buttons; the constructor
    ''' creates all three and the renderer keeps them.
    ''' </summary>
    Public TabOutlinePen As Pen
    Public SelOutlinePen As Pen
    Public BtnPanelOutlinePen As Pen
    ''' <summary>
    ''' Only TopColor0 and BottomColor1 are assigned; they are the gradient ends and keep their
    ''' values from one painted item to the next.
    ''' </summary>
    Private TopColor0 As Color
    Private TopColor1 As Color
    Private BottomColor0 As Color
    Private BottomColor1 As Color
    Private TabOutlineEraserPen As Pen

    ''' <summary>
    ''' Per-item state written by PrepareOutlineDefinition and read by PaintItem, so the two must
    ''' run in that order for the same item within one callback.
    ''' </summary>
    Private Style As String
    Private g As Graphics
    Private ts As ToolStrip
    Private tsi As ToolStripItem
    Private btn As ToolStripButton
    Private ddbtn As ToolStripDropDownButton
    Private splitbtn As ToolStripSplitButton
    ''' <summary>
    ''' points outlines the whole item; p1 and p2 outline the button and drop-down halves of a split
    ''' button.
    ''' </summary>
    Private points(), p1(), p2() As Point
    Private bounds As Rectangle

    Public Sub New()
        BackColorTop = Color.White
        BackColorBottom = Color.GhostWhite
        TabOutlinePen = New Pen(Color.DarkGray, 1)
        SelOutlinePen = New Pen(Color.Orange, 1)
        BtnPanelOutlinePen = New Pen(Color.DarkGray, 1)
        TabOutlineEraserPen = New Pen(Color.White, 1)

        ' RoundedEdges is the base renderer's flag; False keeps the strip's own corners square.
        Me.RoundedEdges = False
    End Sub

    Protected Overrides Sub OnRenderButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
        ' Prepare information for painting and paint the item
        PrepareOutlineDefinition(e)
        PaintItem(e)
    End Sub

    Protected Overrides Sub OnRenderDropDownButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
        PrepareOutlineDefinition(e)
        PaintItem(e)
    End Sub

    Protected Overrides Sub OnRenderSplitButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
        PrepareOutlineDefinition(e)
        PaintItem(e)
        ' This override does not call the base, so the arrow appears only while the item is
        ' hovered or pressed.
        If e.Item.Selected OrElse e.Item.Pressed Then
            PaintSplitArrow(e)
        End If
    End Sub

    Private Sub PaintItem(ByVal e As ToolStripItemRenderEventArgs)
        ' Choose the background colors.
        Select Case Style
            ' Plain buttons without a String Tag. Pressed, or hovered while checked, gives solid
            ' NavajoWhite. Hovered and unchecked gives a PapayaWhip-to-NavajoWhite gradient.
            ' Checked and idle gives PapayaWhip. Otherwise the fill is transparent and the strip
            ' gradient shows through.
            Case String.Empty 'common
                If btn Is Nothing Then Exit Select
                If btn.Pressed OrElse (btn.Selected AndAlso btn.Checked) Then
                    TopColor0 = Color.NavajoWhite
                    BottomColor1 = Color.NavajoWhite
                ElseIf btn.Selected AndAlso Not btn.Checked Then
                    TopColor0 = Color.PapayaWhip
                    BottomColor1 = Color.NavajoWhite
                Else
                    If btn.Checked Then
                        TopColor0 = Color.PapayaWhip
                        BottomColor1 = Color.PapayaWhip
                    Else
                        TopColor0 = Color.Transparent
                        BottomColor1 = Color.Transparent
                    End If
                End If

            ' Tab-like drop-downs blend their own BackColor with Gainsboro when pressed, with
            ' White when hovered, or from GhostWhite when idle.
            Case "ddTabStyle"
                If ddbtn Is Nothing Then Exit Select
                If ddbtn.Pressed Then
                    TopColor0 = ddbtn.BackColor
                    BottomColor1 = Color.Gainsboro
                ElseIf ddbtn.Selected Then
                    TopColor0 = ddbtn.BackColor
                    BottomColor1 = Color.White
                Else
                    TopColor0 = Color.GhostWhite
                    BottomColor1 = ddbtn.BackColor
                End If
            Case "splitStandard"
                If splitbtn Is Nothing Then Exit Select
                If splitbtn.Pressed Then
                    TopColor0 = Color.NavajoWhite
                    BottomColor1 = Color.NavajoWhite
                ElseIf splitbtn.Selected Then
                    TopColor0 = Color.PapayaWhip
                    BottomColor1 = Color.NavajoWhite
                Else
                    TopColor0 = Color.Transparent
                    BottomColor1 = Color.Transparent
                End If
            Case "ddStandard"
                If ddbtn Is Nothing Then Exit Select
                If ddbtn.Pressed Then
                    TopColor0 = Color.NavajoWhite
                    BottomColor1 = Color.NavajoWhite
                ElseIf ddbtn.Selected Then
                    TopColor0 = Color.PapayaWhip
                    BottomColor1 = Color.NavajoWhite
                Else
                    TopColor0 = Color.Transparent
                    BottomColor1 = Color.Transparent
                End If
            ' Segmented buttons stay NavajoWhite while pressed or checked, PapayaWhip while
            ' hovered, and otherwise take the button's BackColor.
            Case "L", "M", "R", "T", "B" 'tabs btn
                If btn Is Nothing Then Exit Select

                If btn.Pressed OrElse btn.Checked Then
                    TopColor0 = Color.NavajoWhite
                    BottomColor1 = Color.NavajoWhite
                ElseIf btn.Selected AndAlso Not btn.Checked Then
                    TopColor0 = Color.PapayaWhip
                    BottomColor1 = Color.PapayaWhip
                Else
                    TopColor0 = btn.BackColor
                    BottomColor1 = btn.BackColor
                End If

        End Select

        ' Draw the background.
        Select Case Style
            Case String.Empty, "ddStandard", "ddTabStyle", "L", "M", "R", "T", "B"
                ' The gradient runs vertically across the item's full bounds, so TopColor0 sits at
                ' the top edge and BottomColor1 at the bottom.
                Dim b As New LinearGradientBrush(bounds, TopColor0, BottomColor1, LinearGradientMode.Vertical)
                Try
                    g.FillPolygon(b, points)
                Finally
                    b.Dispose()
                End Try
            ' Each half is filled separately. With Width 40 and DropDownButtonWidth 11, p1 ends at
            ' x=28 and p2 starts at x=29, so their two outlines meet as a divider line.
            Case "splitStandard"
                Dim b As New LinearGradientBrush(bounds, TopColor0, BottomColor1, LinearGradientMode.Vertical)
                Try
                    g.FillPolygon(b, p1)
                    g.FillPolygon(b, p2)
                Finally
                    b.Dispose()
                End Try
        End Select

        ' Draw the borders based on the style parameters.
        Select Case Style
            Case String.Empty 'common
                If btn Is Nothing Then Exit Sub
                If btn.Pressed OrElse btn.Checked OrElse btn.Selected Then
                    g.DrawLines(SelOutlinePen, points)
                End If
            ' "ddTabStyle" is caught here first, so such drop-downs always get the grey outline
            ' whatever their state, and the next case acts only on "ddStandard".
            Case "ddTabStyle"
                g.DrawLines(TabOutlinePen, points)
            Case "ddStandard", "ddTabStyle"
                If ddbtn Is Nothing Then Exit Sub
                If ddbtn.Pressed OrElse ddbtn.Selected Then
                    g.DrawLines(SelOutlinePen, points)
                End If
            Case "splitStandard"
                If splitbtn Is Nothing Then Exit Sub
                If splitbtn.Pressed OrElse splitbtn.Selected Then
                    g.DrawLines(SelOutlinePen, p1)
                    g.DrawLines(SelOutlinePen, p2)
                End If
            ' Segments are outlined in every state, so neighbouring buttons of a group stay
            ' visibly separated.
            Case "L", "M", "R", "T", "B" 'tabs
                If btn Is Nothing Then Exit Sub
                g.DrawLines(BtnPanelOutlinePen, points)
        End Select
    End Sub

    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
        Dim g As Graphics = e.Graphics
        Dim r As Rectangle = New Rectangle(Point.Empty, e.AffectedBounds.Size)
        ' The fill stops 2 px above the bottom. For a strip 25 px high it covers rows 0 to 22,
        ' while the gradient is laid over all 25 rows.
        Dim r1 As Rectangle = New Rectangle(0, 0, r.Width, r.Height - 2)
        Dim b = New LinearGradientBrush(r, BackColorTop, BackColorBottom, LinearGradientMode.Vertical)
        Try
            g.FillRectangle(b, r1)
        Finally
            b.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Left empty so the base renderer's strip border is not drawn.
    ''' </summary>
    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
    End Sub

    Protected Overrides Sub OnRenderOverflowButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
        MyBase.OnRenderOverflowButtonBackground(e)
    End Sub

    ''' <summary>
    ''' Sets, for e.Item, the fields that PaintItem reads: the item by its kind, its bounds, its
    ''' Style and its outline, with the outlines of both halves of a split button.
    ''' </summary>
    Private Sub PrepareOutlineDefinition(ByVal e As ToolStripItemRenderEventArgs)
        g = e.Graphics
        ts = e.ToolStrip
        tsi = e.Item
        ' ToolStripSplitButton and ToolStripDropDownButton are sibling classes, so at most one of
        ' these casts succeeds; the others become Nothing, which clears references left from the
        ' previous item.
        btn = TryCast(tsi, ToolStripButton)
        ddbtn = TryCast(tsi, ToolStripDropDownButton)
        splitbtn = TryCast(tsi, ToolStripSplitButton)
        ' Renderer callbacks paint in the item's own coordinates, so bounds starts at the origin.
        bounds = New Rectangle(Point.Empty, tsi.Size)
        If splitbtn IsNot Nothing Then
            Style = "splitStandard"
            p1 = RoundedOutline(SplitButtonPart(splitbtn, False), TabRounding, Style)
            p2 = RoundedOutline(SplitButtonPart(splitbtn, True), TabRounding, Style)
        ElseIf ddbtn IsNot Nothing Then
            ' Equals with a String compares the Tag's value; a Nothing or non-matching Tag gives
            ' "ddStandard".
            Style = If(Equals(tsi.Tag, "ddTabStyle"), "ddTabStyle", "ddStandard")
        Else
            ' A String Tag such as "L", "M" or "R" marks a button of a segmented group.
            Style = If(TypeOf tsi.Tag Is String, CStr(tsi.Tag), String.Empty)
        End If
        ' With bounds 23x22, rounding 2 and style "L", RoundedOutline yields corners at (2,0),
        ' (22,0), (22,21), (2,21), (0,19) and (0,2): only the left corners are cut.
        ' "splitStandard" matches no listed style, so all four corners are cut.
        points = RoundedOutline(bounds, TabRounding, Style)
    End Sub

    ''' <summary>
    ''' Draws the down arrow centred in the split button's drop-down part.
    ''' </summary>
    Private Sub PaintSplitArrow(ByVal e As ToolStripItemRenderEventArgs)
        Dim sb As ToolStripSplitButton = DirectCast(e.Item, ToolStripSplitButton)
        ' The arrow uses the item's ForeColor and is laid in the drop-down part, so it lines up
        ' with the filled p2 half.
        DrawArrow(New ToolStripArrowRenderEventArgs(e.Graphics, sb, SplitButtonPart(sb, True), sb.ForeColor, ArrowDirection.Down))
    End Sub

    ''' <summary>
    ''' The button part, or the drop-down part (its last DropDownButtonWidth pixels), of a split
    ''' button in the item's own coordinates, where a renderer paints; Mono gives ButtonBounds and
    ''' DropDownButtonBounds in the strip's.
    ''' </summary>
    Private Function SplitButtonPart(ByVal sb As ToolStripSplitButton, ByVal dropDown As Boolean) As Rectangle
        ' For Width 40 and DropDownButtonWidth 11, x is 29: the button part is (0,0,29,H) and the
        ' drop-down part is (29,0,11,H).
        Dim x As Integer = sb.Width - sb.DropDownButtonWidth
        Return If(dropDown, New Rectangle(x, 0, sb.DropDownButtonWidth, sb.Height), New Rectangle(0, 0, x, sb.Height))
    End Function
End Class
