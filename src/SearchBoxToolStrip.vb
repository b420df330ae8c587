' Builds a search box out of a ToolStrip: a borderless text box shows a grey italic prompt while
' nothing is typed, and a search button and a clear button sit on the right, with only one of them
' visible at a time. The prompt, the items and the renderer are only set up in OnCreateControl,
' which copies the prompt from the strip's Text, so Text has to be set before the control is
' created. Focus, mouse and text events flip the renderer's StateSel flag and repaint. They also
' remove or restore the prompt and raise SearchTextChanged, where the prompt is reported as an
' empty string and CancelSearch is set for empty text.
Imports System.Windows.Forms
Imports System.Drawing

Public Class SearchBoxToolStrip
    Inherits ToolStrip

    ''' <summary>
    ''' Compared with the box text to tell the prompt from real input, so typing exactly the prompt
    ''' text counts as empty input.
    ''' </summary>
    Property PromptTxt As String
    Property MyRenderer As SearchBoxRenderer

    Public WithEvents SearchBox As ToolStripTextBox           ' SearchBox Control
    Public WithEvents tsbtnClear As ToolStripButton           ' Clear Button in SearchBox
    Public WithEvents tsbtnSearch As ToolStripButton           ' Search Button in SearchBox

    ' this event signals the originating control that the search text has changed, and passes the new
    ' search text in the SearchEventArgs
    Public Event SearchTextChanged(ByRef sender As Object, ByRef e As SearchEventArgs)

    Public Sub New()
        MyBase.New()
        SearchBox = New ToolStripTextBox
        tsbtnClear = New ToolStripButton
        tsbtnSearch = New ToolStripButton

        ' Changes the UI culture of the whole current thread, not just this control, and only when
        ' BizCtrlsUILang is longer than one character.
        If Len(BizCtrlsUILang) > 1 Then
            System.Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(BizCtrlsUILang)
        End If

        ' remove gripstyle
        MyBase.GripStyle = ToolStripGripStyle.Hidden

        ' do not overflow
        MyBase.CanOverflow = False
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()

        ' set tool strip renderer
        MyBase.RenderMode = ToolStripRenderMode.ManagerRenderMode
        ' MyRenderer stays Nothing until this runs, and the mouse handlers below dereference it.
        MyRenderer = New SearchBoxRenderer
        MyBase.Renderer = MyRenderer

        ' add child controls
        MyBase.Items.AddRange(New ToolStripItem() {SearchBox, tsbtnClear, tsbtnSearch})
        MyBase.Padding = New Padding(1, 0, 1, 0)

        MyBase.AutoSize = False
        ' Read once at creation, so later changes to Text do not change the prompt.
        PromptTxt = MyBase.Text

        With SearchBox
            .AutoSize = False
            .Padding = New Padding(12, 0, 0, 0)         ' inset child text box
            .BorderStyle = BorderStyle.None
            ' Setting the prompt raises TextChanged, so listeners get one SearchTextChanged with
            ' empty text and CancelSearch True.
            .Text = PromptTxt
            .Font = New Font(MyBase.Font, FontStyle.Italic)
            .ForeColor = Color.Gray
        End With

        With tsbtnClear
            .AutoSize = False
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.clear_16
            .Alignment = ToolStripItemAlignment.Right
            .Visible = False
        End With

        With tsbtnSearch
            .AutoSize = False
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .Image = My.Resources.search_16
            .Alignment = ToolStripItemAlignment.Right
            .Visible = True
        End With

        ' no vertical overflow of child search box, else flickering occurs
        ResizeSearchBox()
    End Sub

    Private Sub SearchBox_TextChanged(sender As Object, e As EventArgs) Handles SearchBox.TextChanged
        Dim CancelSearch As Boolean
        Dim InitialState As Boolean

        ' The initial state is empty text or the prompt. For example, typing "abc" hides the
        ' search button and shows the clear button.
        If SearchBox.Text.Length = 0 OrElse SearchBox.Text = PromptTxt Then InitialState = True

        If InitialState Then
            tsbtnClear.Visible = False
            tsbtnSearch.Visible = True
        Else
            tsbtnClear.Visible = True
            tsbtnSearch.Visible = False
        End If

        With SearchBox
            If SearchBox.Text = PromptTxt Then
                ' Only the exact prompt text is shown grey italic; empty text after focus entry
                ' falls to the regular branch.
                .Font = New Font(Font, FontStyle.Italic)
                .ForeColor = Color.Gray
            Else
                ' Checking Italic first avoids creating a new Font on every keystroke once the
                ' text is already regular.
                If .Font.Italic Then .Font = New Font(.Font, FontStyle.Regular)
                .ForeColor = SystemColors.ControlText
            End If
        End With

        Dim txt As String = SearchBox.Text
        ' Listeners never receive the prompt as search text.
        If txt = PromptTxt Then
            txt = ""
        End If

        ' send event that text has changed
        If txt.Length = 0 Then CancelSearch = True Else CancelSearch = False
        Dim e1 As New SearchEventArgs(txt, CancelSearch)
        RaiseEvent SearchTextChanged(Me, e1)
    End Sub

    Private Sub tsbtnClear_Click(sender As Object, e As EventArgs) Handles tsbtnClear.Click
        ' Clearing raises TextChanged with empty text, so CancelSearch is sent. Refocusing keeps
        ' Leave from putting the prompt back straight away.
        SearchBox.Clear()
        ' focus always on SearchBox
        SearchBox.Focus()
    End Sub

    Private Sub items_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles tsbtnClear.MouseEnter, SearchBox.MouseEnter, tsbtnSearch.MouseEnter
        MyRenderer.StateSel = True
        Me.Invalidate()
    End Sub

    Private Sub items_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles tsbtnClear.MouseLeave, SearchBox.MouseLeave, tsbtnSearch.MouseLeave
        Dim InitialState As Boolean
        ' The highlight is only dropped when nothing has been entered, so a box holding search
        ' text stays highlighted after the mouse leaves.
        If SearchBox.Text.Length = 0 OrElse SearchBox.Text = PromptTxt Then InitialState = True

        If InitialState Then
            MyRenderer.StateSel = False
            Me.Invalidate()
        End If
    End Sub

    Private Sub SearchBox_Enter(sender As Object, e As EventArgs) Handles SearchBox.Enter
        MyRenderer.StateSel = True
        Me.Invalidate()
        With SearchBox
            ' Removing the prompt on entry lets typing start from an empty box; this also raises
            ' SearchTextChanged with CancelSearch True.
            If .Text = PromptTxt Then .Text = ""
        End With
    End Sub

    Private Sub SearchBox_Leave(sender As Object, e As EventArgs) Handles SearchBox.Leave
        ' Only an empty box gets the prompt back and loses its highlight; entered text stays as it
        ' is.
        If SearchBox.Text.Length = 0 Then
            MyRenderer.StateSel = False
            Me.Invalidate()
            SearchBox.Text = PromptTxt
        End If
    End Sub

    Private Sub Me_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
        ResizeSearchBox()
    End Sub

    Private Sub ResizeSearchBox()
        ' no vertical overflow of child search box, else flickering occurs
        With SearchBox
            ' Fills the width left after padding and the clear button. For example, width 200,
            ' padding 1+1 and a clear button 23 wide give 200-2-23-3 = 172.
            .Width = Me.Width - Me.Padding.Left - Me.Padding.Right - tsbtnClear.Width - 3
            ' Keeps the box shorter than the strip. For example, height 25 with zero margins and
            ' padding gives 19.
            .Height = Me.Height - .Margin.Top - .Margin.Bottom - Me.Padding.Top - Me.Padding.Bottom - 6
        End With
    End Sub

    ''' <summary>
    ''' Carries the search text (never the prompt) and CancelSearch, which is True exactly when that
    ''' text is empty.
    ''' </summary>
    Public Class SearchEventArgs
        Inherits EventArgs

        Public Text As String
        Public CancelSearch As Boolean

        Public Sub New(ByRef txt As String, ByVal cancel As Boolean)
            Text = txt
            CancelSearch = cancel
        End Sub
    End Class

End Class
