Imports System.Reflection
Imports RalleRex

''' <summary>The terminal's keys, editing, history, command hints and font settings.</summary>
Public Class KeysTests
    Implements IDisposable

    Private ReadOnly _mw As New MainWin
    Private ReadOnly _box As RichtextboxEx = _mw.RichtextboxEx1
    ' keyshort.ini and font.ini are beside the exe, in a folder that no other test deletes.
    Private ReadOnly dir As String = AppFolder.Make()

    Public Sub Dispose() Implements IDisposable.Dispose
        _mw.Dispose()
        ' The folder is the one AppFolder.Make made for this instance.
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>The window's handles, made on the test's own thread as Mono's window layer wants.</summary>
    Private Sub Open()
        ' Reading Handle creates it, and h is used only to force that.
        Dim h As IntPtr = _mw.Handle
        h = _box.Handle
    End Sub

    ''' <summary>The text after the last prompt marker.</summary>
    Private Function Command() As String
        ' InStrRev gives the 1-based position of the last marker and Mid is 1-based, so +1 starts
        ' just after it. For example, TrgCode & "i" & TrgCode & "pn" gives position 3 and Mid from
        ' 4, which is "pn". With no marker the whole text is returned.
        Return Mid(_box.Text, InStrRev(_box.Text, TrgCode) + 1)
    End Function

    <Fact>
    Public Sub AKeyOfKeyshortTypesItsCommandWithCaretAsEnter()
        Open()
        ' Each row holds the modifier in column 0, the key code as text in column 2 and the
        ' command in column 3. Row 0 needs CTRL, so a plain F9 is sent as WM_KEYDOWN (&H100) to
        ' match only row 1. In the result, its "^" becomes a line feed after the prompt.
        _shortcutkey = New String(999, 5) {}
        _shortcutkey(0, 0) = "CTRL"
        _shortcutkey(0, 2) = CStr(Keys.F9)
        _shortcutkey(0, 3) = "[CLR]"
        _shortcutkey(1, 2) = CStr(Keys.F9)
        _shortcutkey(1, 3) = "rt^hx"
        _box.Text = TrgCode
        _box.SelectionStart = _box.TextLength
        ' F9 alone is the second row's key: the first wants CTRL as well.
        SendMessageW(_box.Handle, &H100, Keys.F9, 0)
        Assert.Equal(TrgCode & "rt" & vbLf & "hx", _box.Text)
    End Sub

    <Fact>
    Public Sub CopyAndCutLeaveTheLinksHiddenCommandsOut()
        Open()
        ' An availability line as the replies show it: tokens with their commands hidden behind.
        _box.Text = "1-  "
        ' Each InsertLink is made at the caret, so the caret is moved to the end before each one.
        _box.SelectionStart = _box.TextLength
        _box.InsertLink("CA1501", "ss:CA1501 Y 16JUN PEKSHA 1#")
        _box.AppendText("  DS# ")
        _box.SelectionStart = _box.TextLength
        _box.InsertLink("YA", "fd:CA1501*16JUN#")
        _box.AppendText(TrgCode)
        _box.SelectAll()
        _mw.RTCopy()
        ' The copy holds only the visible text, and TrgCode shows up as ChrW(16).
        Assert.Equal("1-  CA1501  DS# YA" & ChrW(16), Clipboard.GetText())
        ' The first 10 characters are exactly "1-  " and "CA1501". After cutting them and pasting
        ' at the end, they follow the prompt marker.
        _box.Select(0, 10)
        _mw.RTCut()
        Assert.Equal("1-  CA1501", Clipboard.GetText())
        _box.SelectionStart = _box.TextLength
        _mw.RTPaste()
        _box.SelectAll()
        _mw.RTCopy()
        Assert.Equal("  DS# YA" & ChrW(16) & "1-  CA1501", Clipboard.GetText())
        ' A booking's code further down, its segments hidden behind it, leaves the text after
        ' the cabin link above it whole.
        _box.SelectionStart = _box.TextLength
        ' The line feed added here comes back as CRLF on the clipboard. The copy must hold only
        ' HX1234 and its space, with the segments behind that link left out.
        _box.AppendText(vbLf & "  ")
        _box.SelectionStart = _box.TextLength
        _box.InsertLink("HX1234", "ss:CA1501*Y*16JUN*PEKSHA*0800*0;PNR:#HX1234")
        _box.AppendText(" ")
        _box.SelectAll()
        _mw.RTCopy()
        Assert.Equal("  DS# YA" & ChrW(16) & "1-  CA1501" & vbCrLf & "  HX1234 ", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub HistoryStepsBackAndForthThroughTheCommandsSent()
        Open()
        Dim port As Integer = FreePort()
        Dim host As Process = Stubs.Start("EtermHost", port & " " & FreePort(), port)
        Try
            ' Until waits for the host's sign-in text to appear in the terminal.
            _mw.startsocket = New Socket("K1", "127.0.0.1", CStr(port), "1", "agent01", "PASS01", "", "", "0", _mw, 0)
            Assert.True(Until(Function() _box.Text.Contains("SIGNED IN")))
            For Each cmd As String In {"i", "pn"}
                _box.AppendText(TrgCode & cmd)
                _box.SelectionStart = _box.TextLength
                ' Counting the pieces between markers before transmit, then waiting for more,
                ' waits for the reply's own marker to arrive.
                Dim answers As Integer = Split(_box.Text, TrgCode).Length
                _mw.transmit()
                Assert.True(Until(Function() Split(_box.Text, TrgCode).Length > answers))
            Next
            ' Each F2 steps one command back and stops at the oldest, so a third press still shows
            ' "i". rightfun steps forward again and marks the key handled.
            Dim key As New KeyEventArgs(Keys.F2)
            _mw.leftfun(_box, key)
            Assert.Equal("pn", Command())
            _mw.leftfun(_box, key)
            Assert.Equal("i", Command())
            _mw.leftfun(_box, key)
            Assert.Equal("i", Command())
            _mw.rightfun(_box, key)
            Assert.Equal("pn", Command())
            Assert.True(key.Handled)
        Finally
            _mw.startsocket.client_close(False)
            host.Kill()
        End Try
    End Sub

    ''' <summary>Types text into the terminal, a character at a time as the keyboard does.</summary>
    Private Sub Type(ByVal text As String)
        For Each c As Char In text
            ' Each character is posted as WM_CHAR (&H102), as the keyboard would send it.
            SendMessageW(_box.Handle, &H102, AscW(c), 0)
        Next
    End Sub

    <Fact>
    Public Sub TypingACommandsStartListsItsExamplesOnlyWhileHintsAreOn()
        Open()
        ' allclass is called again after each change to _cmdtip. Typing "cd:" lists one example. A
        ' new marker followed by "ab " lists two items with the first selected. With hints off,
        ' nothing may appear within 500 ms.
        _cmdtip = "1"
        allclass()
        _box.Text = TrgCode
        _box.SelectionStart = 1
        Type("cd:")
        Assert.True(Until(Function() _mw.ListBox1.Items.Count > 0))
        Assert.Equal({"例:CD:ORD"}, _mw.ListBox1.Items.Cast(Of String)())
        Type(TrgCode & "ab ")
        Assert.True(Until(Function() _mw.ListBox1.Items.Count = 2))
        Assert.Equal(0, _mw.ListBox1.SelectedIndex)
        _mw.ListBox1.Items.Clear()
        _cmdtip = "0"
        allclass()
        Type(TrgCode & "ab ")
        Assert.False(Until(Function() _mw.ListBox1.Items.Count > 0, 500))
    End Sub

    <Fact>
    Public Sub TypingInsideALineInOverwriteModeReplacesTheNextCharacter()
        Open()
        ' The handler is private, so it is reached by reflection. Caret 4 sits after the marker
        ' and "rt ", just before "h", so the preview of A followed by typing "a" replaces the "h".
        Dim preview As MethodInfo = GetType(MainWin).GetMethod("RichtextboxEx1_PreviewKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        overwriteMode = True
        _box.Text = TrgCode & "rt hx1234"
        _box.SelectionStart = 4
        preview.Invoke(_mw, {_box, New PreviewKeyDownEventArgs(Keys.A)})
        Type("a")
        Assert.Equal(TrgCode & "rt ax1234", _box.Text)
        ' Paging after it places the caret and selects nothing.
        _mw.pagedown(_box, New KeyEventArgs(Keys.PageDown))
        Assert.Equal(0, _box.SelectionLength)
        ' Keys with Ctrl type no character: nothing is taken to be typed over.
        preview.Invoke(_mw, {_box, New PreviewKeyDownEventArgs(Keys.Control Or Keys.V)})
        Assert.Equal(0, _box.SelectionLength)
        ' Nor does Insert, which only switches the mode.
        preview.Invoke(_mw, {_box, New PreviewKeyDownEventArgs(Keys.Insert)})
        Assert.Equal(0, _box.SelectionLength)
    End Sub

    <Fact>
    Public Sub TheShortcutFormPutsAPunctuationKeyOnItsKeyAndEditsOnlyAClickedRow()
        Open()
        ' Whatever keyshort.ini held is kept and written back in Finally. The file is deleted
        ' first so the form starts with no rows, and getkeyfun is called after each change to the
        ' file.
        Dim ini As String = Application.StartupPath & "\keyshort.ini"
        Dim given As String = If(File.Exists(ini), File.ReadAllText(ini), Nothing)
        File.Delete(ini)
        getkeyfun()
        Try
            Using boxes As New MsgBoxAnswers, f As New ShortCut
                f.Show()
                ' With CheckBox1 checked, the key is shown as CTRL+[. Button1 adds the key.
                ' Button2 with no row clicked must report failure and leave row 0 unchanged.
                f.CheckBox1.Checked = True
                f.ComboBox1.Text = "["
                f.TextBox1.Text = "rt"
                f.Button1.PerformClick()
                Assert.Equal("CTRL+[", f.ShortView1.Items(0).Text)
                ' 修改 with no row clicked changes no row.
                f.ComboBox1.Text = "F5"
                f.TextBox1.Text = "i"
                f.Button2.PerformClick()
                Assert.Equal({"添加成功!", "修改失败!"}, boxes.Texts)
                Assert.Equal("CTRL+[", f.ShortView1.Items(0).Text)
            End Using
            _box.Text = TrgCode
            _box.SelectionStart = 1
            ' OemOpenBrackets is the "[" key, so Ctrl with it must type the saved "rt" after the
            ' prompt.
            GetType(MainWin).GetMethod("RichtextboxEx1_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(_mw, {_box, New KeyEventArgs(Keys.Control Or Keys.OemOpenBrackets)})
            Assert.Equal(TrgCode & "rt", _box.Text)
        Finally
            If given Is Nothing Then File.Delete(ini) Else File.WriteAllText(ini, given)
            getkeyfun()
        End Try
    End Sub

    <Fact>
    Public Sub FontSettingsGoToFontIniAndToTheTerminal()
        Open()
        Dim ini As String = Application.StartupPath & "\font.ini"
        ' NowMainWin is pointed at this window so that the settings can be checked on its
        ' terminal. Finally clears it, deletes font.ini and reads the settings again.
        NowMainWin = _mw
        Try
            Using f As New fontsetup
                f.Show()
                f.SizeBox.Text = "16"
                f.BackButton.BackColor = Color.Navy
                f.FontButton.BackColor = Color.Yellow
                f.NoCabinBox.Checked = True
                f.OkButton.PerformClick()
            End Using
            ' _fontsize is cleared first, so "16" can only come back from font.ini through
            ' GetFont. The colours are stored as ToArgb numbers written as text.
            _fontsize = ""
            GetFont()
            Assert.Equal("16", _fontsize)
            Assert.Equal(CStr(Color.Navy.ToArgb()), _backcolor)
            Assert.Equal(CStr(Color.Yellow.ToArgb()), _fontcolor)
            Assert.True(_nocabincolor)
            Assert.Equal(16.0F, _box.Font.Size)
            Assert.Equal(Color.Navy.ToArgb(), _box.BackColor.ToArgb())
            Assert.Equal(Color.Yellow.ToArgb(), _box.ForeColor.ToArgb())
        Finally
            NowMainWin = Nothing
            File.Delete(ini)
            GetFont()
        End Try
    End Sub
End Class
