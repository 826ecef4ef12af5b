' Provides the editing commands and several menu, toolbar and button handlers of the main form. A
' completion entry picked from ListBox1 replaces the word before the caret in RichtextboxEx1, and
' typing re-checks that word against lists to show or hide the suggestions. Cut and copy strip
' "#ss:" and "#fd:" markers from the selection, convert line feeds to CRLF and map TrgCode to
' Chr(16) before writing the clipboard, while paste drops Chr(16) and inserts in the current font.
' Other handlers close extra tabs, open a web tab whose loading starts on another thread, and edit
' ticket text through GroupBox1, where nowtktsel links the Button4 opener with the Button5 saver.
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Net.Sockets
Imports System.Net.Mail
Imports System.IO.StringReader
Imports System.IO.StringWriter
Imports System.Runtime.InteropServices.ComVisibleAttribute

Partial Class MainWin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Win32 call that moves the system caret to client coordinates; used to pin the caret while a
    ''' selection exists.
    ''' </summary>
    Private Declare Function SetCaretPos Lib "User32" (ByVal x As Integer, ByVal y As Integer) As Boolean

#Region "全局定义"
#Disable Warning BC42105 ' 函数的所有代码路径未返回值
    ''' <summary>
    ''' Replaces the partial word before the caret with the selected ListBox1 entry; does nothing
    ''' when no entry is selected.
    ''' </summary>
    Private Sub GetCmdStr()
#Enable Warning BC42105 ' 函数的所有代码路径未返回值
        If ListBox1.SelectedIndices.Count = 0 Then Exit Sub
        Dim tag, tag2, v As Integer

        v = RichtextboxEx1.SelectionStart
        ' InStrRev returns a 1-based position, which as a 0-based index points just past the found
        ' TrgCode or line feed. The later of the two marks the word start, or 0 (start of text)
        ' when neither occurs.
        tag = InStrRev(RichtextboxEx1.Text, TrgCode, v)
        tag2 = InStrRev(RichtextboxEx1.Text, vbLf, v)
        If tag2 > tag Then tag = tag2
        RichtextboxEx1.Focus()
        ' Example: text "ab" & vbLf & "cd" with the caret at 5 finds the line feed at 3, so
        ' Select(3, 2) picks "cd" for replacement.
        RichtextboxEx1.Select(tag, v - tag)
        RichtextboxEx1.SelectedText = ""
        RichtextboxEx1.SelectionStart = tag

        ' The "例:" and "猜:" prefixes are stripped so that only the command text is inserted; the
        ' caret then lands right after it.
        RichtextboxEx1.SelectedText = Replace(Replace(ListBox1.Items(ListBox1.SelectedIndex).ToString, "例:", ""), "猜:", "")
        RichtextboxEx1.SelectionStart = tag + Replace(Replace(ListBox1.Items(ListBox1.SelectedIndex).ToString, "例:", ""), "猜:", "").Length
        ListBox1.Visible = False
    End Sub
    ''' <summary>
    ''' Set by the Protected event and cleared on every text change.
    ''' </summary>
    Dim isprotect As Boolean
    Private Sub RichtextboxEx1_Protected(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichtextboxEx1.Protected
        isprotect = True
    End Sub
    ''' <summary>
    ''' While a selection exists the caret is forced back to the point saved in nowcursorpoint; with
    ''' no selection that point is refreshed from the real caret, so the two branches depend on each
    ''' other.
    ''' </summary>
    Private Sub RichtextboxEx1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichtextboxEx1.SelectionChanged
        If RichtextboxEx1.SelectionLength >= 1 Then
            SetCaretPos(nowcursorpoint.X, nowcursorpoint.Y)
        Else
            GetCaretPos(nowcursorpoint)
        End If

    End Sub
    Dim nowtktsel As String
    Dim nowshowlen As Integer
    ''' <summary>
    ''' Re-evaluates the suggestion list after each edit, using the upper-cased word that ends at
    ''' the caret.
    ''' </summary>
    Private Sub RichtextboxEx1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichtextboxEx1.TextChanged
        isprotect = False
        Dim rtbox As RichtextboxEx
        rtbox = TryCast(sender, RichtextboxEx)
        Dim nowword As String

        nowword = UCase(GetLastWord(rtbox.Text, rtbox.SelectionStart))
        Debug.WriteLine("GetLastWord:" & nowword)
        If nowword.Length > 0 Then Debug.WriteLine(nowshowlen & " " & nowword.Length)

        ' The list is reconsidered only when it is hidden, or when the word became shorter than
        ' nowshowlen (for example after a backspace). While the list is shown and the word keeps
        ' growing, nothing changes.
        If ListBox1.Visible = False Or (ListBox1.Visible = True And nowshowlen > nowword.Length) Then

            If lists.Contains(nowword) Then
                    ' BeginInvoke defers showtip until this handler has returned, so the list
                    ' opens after the text update completes.
                    Me.BeginInvoke(New showtipcallback(AddressOf showtip), nowword)

                Else
                    ' An unknown word hides the list and returns focus to the editor.
                    RichtextboxEx1.Focus()
                    ListBox1.Visible = False

                End If
        Else

        End If
    End Sub

#Region "颜色自动控制"

#End Region

    Private Sub PanelEx1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PanelEx1.MouseClick

    End Sub
    Private Sub PanelEx1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PanelEx1.MouseUp
    End Sub
    Private Sub PanelEx1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelEx1.Paint

    End Sub
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        RTCut()
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        RTCopy()
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        RTPaste()
    End Sub
    ''' <summary>
    ''' Copies the selection in clipboard form; any exception, including a clipboard failure, is
    ''' swallowed and leaves the clipboard unchanged.
    ''' </summary>
    Public Sub RTCopy()
        Dim tmpstr As String
        Try
            If RichtextboxEx1.SelectedText.Length() > 0 Then
                tmpstr = RichtextboxEx1.SelectedText
                If InStr(tmpstr, "#ss:", CompareMethod.Text) > 0 Then
                    Dim a As Integer = 0
                    Dim b As Integer
                    ' Each pass searches again from the start, because the previous pass removed
                    ' the first marker.
                    While True

                        a = InStr(tmpstr, "#ss:", CompareMethod.Text)
                        If a <= 0 Then Exit While
                        ' This test is true only when the first "#" after the marker is the one in
                        ' "PNR:#". Example: "#ss:PNR:#ABC123" gives a = 1, "PNR:#" at 5 so 5 + 4 =
                        ' 9, and the next "#" is also at 9.
                        If InStr(a + 1, tmpstr, "#") = InStr(a + 1, tmpstr, "PNR:#", CompareMethod.Text) + 4 Then
                            b = InStr(a + 1, tmpstr, "#", CompareMethod.Text)
                            ' A "#ss:" marker that closes at the "#" of "PNR:#" is removed through
                            ' that "#" plus the six characters of the booking code, or to the end
                            ' of the text where it ends sooner. Example: a = 1, b = 10 removes 16
                            ' characters from index 0.
                            tmpstr = tmpstr.Remove(a - 1, Math.Min(b - a + 7, tmpstr.Length - a + 1))
                        Else
                            b = InStr(a + 1, tmpstr, "#", CompareMethod.Text)
                            ' A marker with no closing "#" ends the loop, so it and any later
                            ' "#ss:" markers stay in the text.
                            If b <= 0 Then Exit While
                            ' Otherwise only "#ss:" through the next "#" is removed.
                            ' Example: a = 5, b = 12 removes 8 characters from index 4.
                            tmpstr = tmpstr.Remove(a - 1, b - a + 1)
                        End If
                    End While

                End If
                ' "#fd:" markers are removed through their closing "#" in the same way, after all
                ' "#ss:" markers are gone.
                If InStr(tmpstr, "#fd:", CompareMethod.Text) > 0 Then
                    Dim a As Integer = 0
                    Dim b As Integer
                    While True

                        a = InStr(tmpstr, "#fd:", CompareMethod.Text)
                        If a <= 0 Then Exit While

                        b = InStr(a + 1, tmpstr, "#", CompareMethod.Text)
                        If b <= 0 Then Exit While
                        tmpstr = tmpstr.Remove(a - 1, b - a + 1)

                    End While

                End If
                ' Line feeds become CRLF for other programs. TrgCode is written as Chr(16), which
                ' RTPaste later removes.
                tmpstr = Replace(tmpstr, vbLf, vbCrLf)
                tmpstr = Replace(tmpstr, TrgCode, Chr(16))
                Clipboard.SetText(tmpstr)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same transformation as RTCopy. The selection is deleted only after Clipboard.SetText
    ''' succeeds, because an exception skips the deletion.
    ''' </summary>
    Public Sub RTCut()
        Dim tmpstr As String
        Try
            If RichtextboxEx1.SelectedText.Length() > 0 Then
                tmpstr = RichtextboxEx1.SelectedText
                If InStr(tmpstr, "#ss:", CompareMethod.Text) > 0 Then
                    Dim a As Integer = 0
                    Dim b As Integer
                    While True

                        a = InStr(tmpstr, "#ss:", CompareMethod.Text)
                        If a <= 0 Then Exit While
                        If InStr(a + 1, tmpstr, "#") = InStr(a + 1, tmpstr, "PNR:#", CompareMethod.Text) + 4 Then
                            b = InStr(a + 1, tmpstr, "#", CompareMethod.Text)
                            tmpstr = tmpstr.Remove(a - 1, Math.Min(b - a + 7, tmpstr.Length - a + 1))
                        Else
                            b = InStr(a + 1, tmpstr, "#", CompareMethod.Text)
                            If b <= 0 Then Exit While
                            tmpstr = tmpstr.Remove(a - 1, b - a + 1)
                        End If
                    End While

                End If
                If InStr(tmpstr, "#fd:", CompareMethod.Text) > 0 Then
                    Dim a As Integer = 0
                    Dim b As Integer
                    While True

                        a = InStr(tmpstr, "#fd:", CompareMethod.Text)
                        If a <= 0 Then Exit While

                        b = InStr(a + 1, tmpstr, "#", CompareMethod.Text)
                        If b <= 0 Then Exit While
                        tmpstr = tmpstr.Remove(a - 1, b - a + 1)

                    End While

                End If
                tmpstr = Replace(tmpstr, vbLf, vbCrLf)
                tmpstr = Replace(tmpstr, TrgCode, Chr(16))
                Clipboard.SetText(tmpstr)
                RichtextboxEx1.SelectedText = ""
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Inserts clipboard text at the selection, replacing it.
    ''' </summary>
    Public Sub RTPaste()
        Dim clips As String
        clips = Clipboard.GetText
        ' One trailing CRLF is trimmed only when the text is longer than 2 characters, so a
        ' clipboard holding just CRLF is pasted unchanged.
        If clips.Length > 2 Then
            If clips(clips.Length - 1) = vbLf And clips(clips.Length - 2) = vbCr Then
                clips = Strings.Left(clips, clips.Length - 2)
            End If
        End If


        If clips.Length > 0 Then
            ' Chr(16) from a copy is dropped here, not turned back into TrgCode.
            clips = Replace(clips, Chr(16), "")

            ' Setting SelectionFont before SelectedText makes the pasted text take nowfont at
            ' _fontsize instead of the font at the caret.
            RichtextboxEx1.SelectionFont = New Font(nowfont, _fontsize)
            RichtextboxEx1.SelectedText = clips
        End If
    End Sub

    Private Sub closeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeToolStripMenuItem.Click
        Dim tc As Integer
        tc = TabControl1.SelectedIndex
        Debug.WriteLine(tc)
        SyncLock TabControl1
            ' Tabs 0 to 2 are permanent. Only tabs added later, such as the web tabs from
            ' ToolStripButton7, can be closed.
            If tc > 2 Then
                ' The terminal's tab, where the focus goes next, is selected first: Mono cannot
                ' remove the selected tab (it looks the page up again while moving the focus).
                TabControl1.SelectedIndex = 0
                TabControl1.TabPages.RemoveAt(tc)
                RichtextboxEx1.Focus()
            Else
                MsgBox("本窗口不允许关闭!")
            End If
        End SyncLock
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        ' Opens the help site in the program's web tab, like 帮助 on the toolbar.
        webnav(helpsiteurl)
        TabControl1.SelectedTab = TabPage2
    End Sub
#End Region
#Disable Warning BC42105 ' 函数的所有代码路径未返回值
    ''' <summary>
    ''' Each click adds a new tab hosting an ExtendedWebBrowser and starts loading it without
    ''' blocking the UI thread.
    ''' </summary>
    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
#Enable Warning BC42105 ' 函数的所有代码路径未返回值
        TabControl1.TabPages.Add("LCC分销系统")
        Dim webbrwsr As New ExtendedWebBrowser
        ' The browser goes into the page just added, which is the last one.
        webbrwsr.Parent = TabControl1.TabPages(TabControl1.TabCount - 1)

        TabControl1.SelectedIndex = TabControl1.TabCount - 1

        webbrwsr.Dock = DockStyle.Fill
        webbrwsr.ScriptErrorsSuppressed = True
        ' Setting ObjectForScripting to the form lets the page's script reach the form's public
        ' members through window.external.
        webbrwsr.ObjectForScripting = Me
        webbrwsr.DocumentText = "正在打开网页,请稍候!"
        webbrwsr.Focus()
        webbrwsr.Visible = True
        Try
            ' Mono's browser has no engine, so there is no Document whose script errors to catch.
            If webbrwsr.Document IsNot Nothing Then AddHandler webbrwsr.Document.Window.Error, AddressOf Window_Error
            AddHandler webbrwsr.DocumentCompleted, AddressOf Document_Compelte
            AddHandler webbrwsr.Navigating, AddressOf wb_navigating
            AddHandler webbrwsr.NewWindowWithTaget, AddressOf wb_newindowswithtage
            ' The delegate's BeginInvoke runs openurllcc on a thread-pool thread with a WBA that
            ' wraps the new browser. iasync keeps the IAsyncResult.
            del2 = New openurllccc(AddressOf openurllcc)
            Dim tmpwba As New WBA(webbrwsr, "")
            iasync = del2.BeginInvoke(tmpwba, Nothing, Nothing)
        Catch ex As Exception
            webbrwsr.DocumentText = "打开页面出错,请与管理员联系!"
        End Try
    End Sub

    ''' <summary>
    ''' Records in lccwb the browser that started navigating most recently, since every web tab
    ''' shares this handler.
    ''' </summary>
    Private Sub wb_navigating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
        lccwb = sender
    End Sub

    ''' <summary>
    ''' Delegate used for the asynchronous page load in ToolStripButton7_Click.
    ''' </summary>
    Dim del2 As openurllccc


    ''' <summary>
    ''' Opens the editor for the selected ticket's text. It loads the second column into rptcontent
    ''' and remembers the first column in nowtktsel for Button5.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim tString As String

        If ListView1.SelectedItems.Count > 0 Then
            tString = ListView1.SelectedItems(0).SubItems(1).Text
            If tString = "" Then
                ' An empty entry falls back to the first row's text.
                tString = ListView1.Items(0).SubItems(1).Text
            End If
            nowtktsel = ListView1.SelectedItems(0).SubItems(0).Text
            rptcontent.Text = tString

        Else
            MsgBox("请先选中修改的票号！")
            Exit Sub
        End If
        GroupBox1.Visible = True
        GroupBox1.Top = 60
        GroupBox1.Left = 60
        ' The layout is fixed around rptcontent: cal1 and cal2 sit 430 pixels below its top and
        ' the buttons 450 below. The box width follows WebBrowser3 with a 100-pixel margin.
        GroupBox1.Width = WebBrowser3.Width - 100
        GroupBox1.Height = 500
        rptcontent.Width = GroupBox1.Width - 50
        rptcontent.Height = 420
        cal1.Top = rptcontent.Top + 430
        cal2.Top = rptcontent.Top + 430
        Button5.Top = rptcontent.Top + 450
        Button6.Top = rptcontent.Top + 450
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        rptcontent.Text = ""
        GroupBox1.Visible = False
    End Sub

    ''' <summary>
    ''' Writes the edited text back. With no ticket remembered it goes to the first row; otherwise
    ''' it goes to every row whose first column equals nowtktsel, duplicates included.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim i As Integer
        If nowtktsel = Nothing Or nowtktsel = "" Then

            ListView1.Items(0).SubItems(1).Text = rptcontent.Text

        Else

            For i = 0 To ListView1.Items.Count - 1
                If ListView1.Items(i).SubItems(0).Text = nowtktsel Then
                    ListView1.Items(i).SubItems(1).Text = rptcontent.Text
                End If

            Next

        End If
        ' showrightcol receives the saved text before the editor is hidden.
        showrightcol(rptcontent.Text)
        GroupBox1.Visible = False
    End Sub

    Private Sub smsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles smsToolStripMenuItem.Click
        PNRSMS.Show()
        PNRSMS.Focus()
    End Sub

    ''' <summary>
    ''' Enter runs Button1_Click synchronously with the box disabled, so further keystrokes are
    ''' ignored until it returns.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Return Then

            TextBox1.Enabled = False
            Call Button1_Click(sender, e)
            TextBox1.Enabled = True

        End If

    End Sub

#Disable Warning BC42105 ' 函数的所有代码路径未返回值
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
#Enable Warning BC42105 ' 函数的所有代码路径未返回值

    End Sub

    ''' <summary>
    ''' cal2 is recomputed from cal1's text on every change.
    ''' </summary>
    Private Sub cal1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cal1.TextChanged

        cal2.Text = Calc.Compute(cal1.Text)

    End Sub

    ''' <summary>
    ''' Builds a DetrPrint for one ticket number offline; any exception is swallowed.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Try
            ' Dashes and surrounding spaces are ignored in the length check. Example:
            ' "781-1234567890" counts 13 characters and passes, while a 14th digit is refused.
            If Replace(Trim(TextBox1.Text), "-", "").Length > 13 Then
                MsgBox("脱机创建目前只支持单票号")
                Exit Sub
            End If
            Dim newpring As DetrPrint
            ' The label of the checked radio button, rb1 or otherwise rb2, is passed to DetrPrint
            ' along with nowno, the form and startsocket.
            If rb1.Checked = True Then

                newpring = New DetrPrint(TextBox1.Text, nowno, Me, startsocket, rb1.Text)
            Else

                newpring = New DetrPrint(TextBox1.Text, nowno, Me, startsocket, rb2.Text)
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
