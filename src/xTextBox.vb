' A TextBox that filters typed characters against allow and deny lists, highlights itself when
' borderless, and trims and checks its text on validation. OnEnter saves the text in OldText and
' selects it, and OnKeyPress drops characters. Escape restores OldText, and Enter moves to
' NextFocusCtrl or validates the form. OnValidating trims, enforces MinLength and
' AllowLeadingDigit, and on failure reverts the last edit and refocuses the box.
' HostingAppInEditMode turns True on click or entry and False only at the end of OnValidated.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading

Public Class xTextBox
    Inherits System.Windows.Forms.TextBox
    Public Property DoEarlyPosValid As Boolean = False
    Public Property DoEarlyNegValid As Boolean = True
    Public Property MinLength As Integer = 0
    Public Property AllowLeadingDigit As Boolean = True
    Public Property AllowWhiteSpace As Boolean = True
    ''' <summary>
    ''' Used only when DoEarlyPosValid is set; matching is case-insensitive, so upper-case letters
    ''' pass as well.
    ''' </summary>
    Public Property AllowOnlyStr As String = "abcdefghijklmnopqrstuvwxyz-_0123456789()[]"
    Public Property DisallowedStr As String = "#$%&*~{}|"
    Public Property AutoSelectAll As Boolean = True
    Public Property MoveFocusOnKey As Boolean = False
    Public Property NextFocusCtrl As Control = Nothing
    Public Property FocusedColor As Color = Color.White
    Public Property OldText As String
    'New properties for trimming
    Public Property DoTrimWhite As Boolean = True
    Public Property DoTrimFull As Boolean = True
    Public Property TrimArray As Char() = {" "c, ";"c, "/"c, "\"c, "*"c}
    ''' <summary>
    ''' Makes only the first click after focus select all; OnLostFocus and OnValidated reset it.
    ''' </summary>
    Private DoneFirstClick As Boolean = False
    Public HostingAppInEditMode As Boolean
    Sub New()
        ' Sets the UI culture of the whole creating thread, not just of this control.
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("PL")
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        HostingAppInEditMode = True
        If Me.BorderStyle = Windows.Forms.BorderStyle.None Then
            Me.BackColor = FocusedColor
        End If
        ' OnEnter already selects all, but the click that focused the box would move the caret;
        ' later clicks position it normally.
        If Not DoneFirstClick Then
            DoneFirstClick = True
            If AutoSelectAll Then
                Me.SelectAll()
            End If
        End If
        MyBase.OnClick(e)
    End Sub
    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        HostingAppInEditMode = True
        OldText = Me.Text
        If Me.BorderStyle = Windows.Forms.BorderStyle.None Then
            Me.BackColor = FocusedColor
        End If
        If AutoSelectAll Then
            Me.SelectAll()
        End If
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        If Not Me.Focused AndAlso Me.BorderStyle = Windows.Forms.BorderStyle.None Then
            Me.BackColor = FocusedColor
        End If
        MyBase.OnMouseEnter(e)
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        If Not Me.Parent Is Nothing AndAlso (Not Me.Focused AndAlso Me.BorderStyle = Windows.Forms.BorderStyle.None) Then
            Me.BackColor = Me.Parent.BackColor
        End If
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        If Not Me.Parent Is Nothing AndAlso Me.BorderStyle = Windows.Forms.BorderStyle.None Then
            Me.BackColor = Me.Parent.BackColor
        End If
        DoneFirstClick = False
        MyBase.OnLostFocus(e)
    End Sub
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        Dim sGoodKeys As String
        Dim sBadKeys As String
        ' A space joins either the allowed list or the denied list; with AllowWhiteSpace False it
        ' is rejected whenever DoEarlyNegValid is set.
        If AllowWhiteSpace Then
            sGoodKeys = AllowOnlyStr & " "
            sBadKeys = DisallowedStr
        Else
            sGoodKeys = AllowOnlyStr
            sBadKeys = DisallowedStr & " "
        End If
        Dim ivalid As Integer
        If DoEarlyPosValid Then
            ' InStr returns a 1-based position or 0; with text comparison "A" is found at position
            ' 1 in the default list.
            ivalid = InStr(sGoodKeys, e.KeyChar, CompareMethod.Text)
            ' Control keys such as Backspace are not in the list but stay allowed.
            If ivalid = 0 AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
        End If
        If DoEarlyNegValid Then
            ' Runs after the positive check, so a key in both lists ends up rejected.
            ivalid = InStr(sBadKeys, e.KeyChar, CompareMethod.Text)
            If ivalid > 0 Then e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub
    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        'trim the string
        If DoTrimWhite Then
            Me.Text = Me.Text.Trim
        End If
        If DoTrimFull Then
            ' Example: " ;ab/ " becomes ";ab/" after Trim and "ab" after trimming the TrimArray
            ' characters.
            Me.Text = Me.Text.Trim(TrimArray)
        End If
        'then verify if this field is obligatory
        e.Cancel = False
        ' Empty text gets the obligatory-field message; shorter text, e.g. "ab" with MinLength 3,
        ' gets the general error.
        If Len(Me.Text) = 0 AndAlso MinLength > 0 Then
            e.Cancel = True
            MsgBox(My.Resources.StructureFormMsgFieldObligatory, MsgBoxStyle.Exclamation, My.Application.Info.Title)
        ElseIf Len(Me.Text) < MinLength Then
            e.Cancel = True
            MsgBox(My.Resources.AllFormsMsgValidationError, MsgBoxStyle.Exclamation, My.Application.Info.Title)
        ElseIf Not (AllowLeadingDigit) AndAlso IsNumeric(Microsoft.VisualBasic.Left(Me.Text, 1)) Then
            e.Cancel = True
            MsgBox(My.Resources.AllFormsMsgValidationError, MsgBoxStyle.Exclamation, My.Application.Info.Title)
        Else
            ' The base call, and so any Validating handlers, runs only when every check passes.
            MyBase.OnValidating(e)
        End If
        If e.Cancel Then
            'jeżeli validacja się nie powiodła to masz ponownie wejść do pola
            If Me.CanUndo Then
                Me.Undo()
                Me.ClearUndo()
            End If
            Me.SelectAll()
            ' Focus must not change inside Validating, so it is set once this returns.
            Me.BeginInvoke(New MethodInvoker(Sub() Me.Focus()))
        End If
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Nothing when the top-level control is not a Form, so only NextFocusCtrl can then be
        ' used.
        Dim helperForm As Form = TryCast(Me.TopLevelControl, Form)
        Select Case e.KeyCode
            Case Keys.Escape
                ' Restores the text saved by OnEnter; moving focus or validating the form then
                ' runs validation on it.
                Me.Text = OldText
                If MoveFocusOnKey AndAlso Not NextFocusCtrl Is Nothing Then
                    NextFocusCtrl.Select()
                ElseIf Not helperForm Is Nothing Then
                    helperForm.Validate()
                End If

            Case Keys.Enter
                If MoveFocusOnKey AndAlso Not NextFocusCtrl Is Nothing Then
                    NextFocusCtrl.Select()
                ElseIf Not helperForm Is Nothing Then
                    helperForm.Validate()
                End If

        End Select
        MyBase.OnKeyDown(e)
    End Sub
    Protected Overrides Sub OnValidated(ByVal e As EventArgs)
        If Not Me.Parent Is Nothing AndAlso Me.BorderStyle = Windows.Forms.BorderStyle.None Then
            Me.BackColor = Me.Parent.BackColor
        End If
        DoneFirstClick = False
        MyBase.OnValidated(e)
        ' Cleared after the base call, so Validated handlers still see edit mode on.
        HostingAppInEditMode = False
    End Sub
End Class
