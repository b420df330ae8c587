Imports System.Globalization
Imports System.Threading
Imports BizControls

''' <summary>
''' xTextBox, xTabControl and the UI language setting.
''' </summary>
Public Class TextTests

    ''' <summary>
    ''' Reports whether xTextBox marks the key as handled when a KeyPress carrying that character is
    ''' raised on it. The tests treat a handled press as a refused one.
    ''' </summary>
    Private Shared Function Refused(tb As xTextBox, key As Char) As Boolean
        Dim e As New KeyPressEventArgs(key)
        Raise(tb, "KeyPress", e)
        Return e.Handled
    End Function

    <Fact>
    Sub XTextBoxKeyPressRefusesDisallowedAndOptionallyUnlistedCharacters()
        Dim tb As New xTextBox
        ' With the default settings, '#' is refused while '@' and a space are accepted. So the
        ' default filter rejects only some characters and lets white space through.
        Assert.Equal({True, False, False}, {Refused(tb, "#"c), Refused(tb, "@"c), Refused(tb, " "c)})
        tb.AllowWhiteSpace = False
        Assert.True(Refused(tb, " "c))
        ' Turning on DoEarlyPosValid refuses '@' as well. A letter, a digit and backspace
        ' (ChrW(8)) are still accepted, so this switch adds a stricter filter on top of the
        ' default one.
        tb.DoEarlyPosValid = True
        Assert.Equal({True, False, False, False}, {Refused(tb, "@"c), Refused(tb, "Q"c), Refused(tb, "7"c), Refused(tb, ChrW(8))})
        ' A handler added from outside still receives a character the box accepts. Accepted
        ' presses are therefore passed on to other subscribers.
        Dim pressed As New List(Of Char)
        AddHandler tb.KeyPress, Sub(s, e) pressed.Add(e.KeyChar)
        Refused(tb, "Q"c)
        Assert.Equal({"Q"c}, pressed)
    End Sub

    <Fact>
    Sub XTextBoxValidatingTrimsThenRefusesShortOrLeadingDigitText()
        Dim tb As New xTextBox With {.Text = " ;ab/ "}
        Using f = ShowInForm(tb)
            ' Sets the text, raises Validating with a fresh CancelEventArgs and returns the Cancel
            ' flag joined to the text that CloseMessageBox reports. That text is empty when no
            ' message box appeared.
            Dim Validate = Function(text As String) As String
                               tb.Text = text
                               Dim e As New CancelEventArgs
                               Dim shown As String = CloseMessageBox(Sub() Raise(tb, "Validating", e))
                               Return e.Cancel & " " & shown
                           End Function
            ' Valid text is not cancelled, and the stored text is trimmed: " ;ab/ " becomes "ab".
            ' Trimming therefore strips more than spaces.
            Assert.Equal("False ", Validate(" ;ab/ "))
            Assert.Equal("ab", tb.Text)
            tb.MinLength = 1
            ' With MinLength 1, text that trims down to nothing is cancelled, and the
            ' missing-value message is shown.
            Assert.Equal("True Please enter a value for ID and Description fields.", Validate(" ; "))
            tb.MinLength = 3
            ' "ab" is two characters long, below MinLength 3, so it is refused with the
            ' not-permitted message.
            Assert.Equal("True The value of the field {0} is not permitted", Validate("ab"))
            tb.AllowLeadingDigit = False
            ' With AllowLeadingDigit off, "1abc" is refused even though it meets the length.
            ' "abc1" passes, so only the first character is checked.
            Assert.Equal("True The value of the field {0} is not permitted", Validate("1abc"))
            Assert.Equal("False ", Validate("abc1"))
        End Using
    End Sub

    <Fact>
    Sub XTextBoxEscapeRestoresTextAndEnterMovesFocus()
        Dim tb As New xTextBox With {.Text = "original"}
        Dim nextBox As New TextBox With {.Top = 40}
        Using f = ShowInForm(tb, nextBox)
            ' Enter is raised before the edit, so Escape restores the text the box held on entry.
            Raise(tb, "Enter", EventArgs.Empty)
            tb.Text = "changed"
            Raise(tb, "KeyDown", New KeyEventArgs(Keys.Escape))
            Assert.Equal("original", tb.Text)
            ' Enter moves focus only after MoveFocusOnKey and NextFocusCtrl are both set. The
            ' form's ActiveControl then shows where focus landed.
            tb.MoveFocusOnKey = True
            tb.NextFocusCtrl = nextBox
            Raise(tb, "KeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Same(nextBox, f.ActiveControl)
        End Using
    End Sub

    ''' <summary>
    ''' Each tab gets a Description1 equal to its text, which the rename test later compares
    ''' against.
    ''' </summary>
    Private Shared Function NewTabControl() As xTabControl
        Dim tc As New xTabControl With {.Size = New Size(400, 150)}
        For Each name In {"First", "Second", "Third"}
            tc.TabPages.Add(New xTabPage With {.Text = name, .Description1 = name, .Description2 = name & " page"})
        Next
        Return tc
    End Function

    Private Shared Sub MoveMouse(tc As xTabControl, buttons As MouseButtons, p As Point)
        Raise(tc, "MouseMove", New MouseEventArgs(buttons, 0, p.X, p.Y, 0))
    End Sub

    Private Shared Function Centre(r As Rectangle) As Point
        Return New Point(r.Left + r.Width \ 2, r.Top + r.Height \ 2)
    End Function

    <Fact>
    Sub XTabControlClosesTabByItsCloseZoneAndSelectsLeftNeighbour()
        Dim tc = NewTabControl()
        Using f = ShowInForm(tc)
            tc.SelectedIndex = 2
            Dim r As Rectangle = tc.GetTabRect(2)
            ' A point five pixels inside the third tab's right edge, vertically centred, falls in
            ' its close zone. The mouse move comes first so the control tracks which tab is under
            ' the cursor before the click.
            Dim closeZone As New Point(r.Right - 5, r.Top + r.Height \ 2)
            MoveMouse(tc, MouseButtons.None, closeZone)
            Raise(tc, "MouseClick", New MouseEventArgs(MouseButtons.Left, 1, closeZone.X, closeZone.Y, 0))
            Assert.Equal(2, tc.TabPages.Count)
            ' Closing the selected last tab selects its left neighbour, so the index goes from 2
            ' to 1.
            Assert.Equal(1, tc.SelectedIndex)
            MoveMouse(tc, MouseButtons.None, Centre(tc.GetTabRect(0)))
            ' A click at (5,5), away from any close zone, removes nothing.
            Raise(tc, "MouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Assert.Equal(2, tc.TabPages.Count)
        End Using
    End Sub

    <Fact>
    Sub XTabControlDoubleClickRenamesSelectedTab()
        Dim tc = NewTabControl()
        Using f = ShowInForm(tc)
            tc.SelectedIndex = 1
            Raise(tc, "DoubleClick", EventArgs.Empty)
            ' A double-click shows the rename box prefilled with the selected tab's text. It sits
            ' horizontally within that tab's bounds, offset by the control's Left.
            Assert.True(tc.xtbRepID.Visible)
            Assert.Equal("Second", tc.xtbRepID.Text)
            Assert.InRange(tc.xtbRepID.Left, tc.Left + tc.GetTabRect(1).Left, tc.Left + tc.GetTabRect(1).Right)
            tc.xtbRepID.Text = "Renamed"
            ' Raising Validated on the rename box hides it and stores the new text in the selected
            ' tab's Description1.
            Raise(tc.xtbRepID, "Validated", EventArgs.Empty)
            Assert.False(tc.xtbRepID.Visible)
            Assert.Equal("Renamed", DirectCast(tc.SelectedTab, xTabPage).Description1)
        End Using
    End Sub

    <Fact>
    Sub XTabControlDragMovesSelectedTab()
        Dim tc = NewTabControl()
        Using f = ShowInForm(tc)
            Dim first As TabPage = tc.TabPages(0)
            ' Moving with the left button held over the second tab's centre shifts the first tab
            ' to index 1 and keeps it selected. Moving back over index 0 returns it.
            MoveMouse(tc, MouseButtons.Left, Centre(tc.GetTabRect(1)))
            Assert.Same(first, tc.TabPages(1))
            Assert.Same(first, tc.SelectedTab)
            MoveMouse(tc, MouseButtons.Left, Centre(tc.GetTabRect(0)))
            Assert.Same(first, tc.TabPages(0))
        End Using
    End Sub

    <Fact>
    Sub UILanguageSetsThreadCultureOnlyForACultureName()
        ' The UI culture is saved so the Finally block can restore it along with the language
        ' setting.
        Dim before As CultureInfo = Thread.CurrentThread.CurrentUICulture
        Try
            ' Neither Nothing nor "d" changes the thread's UI culture when a SearchBoxToolStrip is
            ' created, whereas "de" sets it.
            For Each lang In {Nothing, "d"}
                myCommon.BizCtrlsUILang = lang
                Using unchanged As New SearchBoxToolStrip
                    Assert.Equal(before, Thread.CurrentThread.CurrentUICulture)
                End Using
            Next
            myCommon.BizCtrlsUILang = "de"
            Using german As New SearchBoxToolStrip
                Assert.Equal("de", Thread.CurrentThread.CurrentUICulture.Name)
            End Using
        Finally
            myCommon.BizCtrlsUILang = Nothing
            Thread.CurrentThread.CurrentUICulture = before
        End Try
    End Sub
End Class
