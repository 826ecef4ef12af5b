' Formats terminal replies into the rich-text box and manages the form's browser tabs. Each reply
' formatter builds the reply in a scratch RichtextboxEx, where hidden RTF runs (\v … \v0) attach
' command text to visible underlined or coloured tokens and control-character pairs become
' colours. It then calls ReplaceTrg on the scratch box and splices the scratch box's RTF onto the
' end of the target box. update_rt_info and update_qte_info also call Update_Lastinfo to add a row
' of command labels first. The tab handlers open extra browser tabs for pop-ups and links and
' start navigation on a background delegate call that marshals back to the browser's thread; tabs
' 0–2 are fixed, and later ones can be closed.
Partial Public Class MainWin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Delegate that WebBrowser1_NewWindow uses to run openurl asynchronously; iasync keeps the
    ''' IAsyncResult from that BeginInvoke.
    ''' </summary>
    Private del1 As openurlc
    ''' <summary>
    ''' Set by wb_newindowswithtage and read by showwebwinb, so both methods share whichever link
    ''' was captured last.
    ''' </summary>
    Private nowmessurl As String
    Private iasync As IAsyncResult

    Private curuser As String
    ''' <summary>
    ''' Index of the tab whose focus goes to cmdtext; TabControl1_Click tests it only after indexes
    ''' 0–2, so a value of 0, 1 or 2 never reaches that branch.
    ''' </summary>
    Private tasktabid As Integer
    Private cmdtext As New RichTextBox

    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ListView1 As System.Windows.Forms.ListView

    ''' <summary>
    ''' Writes a row of labels on a new line before the box's last line feed, right-aligned in 80
    ''' columns, then ensures a TrgCode prompt ends the text. cmdlist is
    ''' "label,command;label,command"; every entry must contain a comma, or the Split(…)(1) in the
    ''' second loop fails.
    ''' </summary>
    Sub Update_Lastinfo(ByVal rc As RichtextboxEx, ByVal cmdlist As String)
        Dim s1() As String = Split(cmdlist, ";")
        Dim i As Integer = 0
        Dim bufline As Integer = 0
        Dim bufstr As String = ""
        Dim buflastinfo As String = ""
        For i = 0 To s1.Length - 1
            ' Width counts bytes in the system default ANSI encoding, so a double-byte character
            ' counts as 2, plus 1 per label for the space written after it. Example: "[QTE:/CA]"
            ' and "[QTB:/CA]" give 10 + 10 = 20, so 60 spaces of padding are written.
            bufline = bufline + System.Text.Encoding.Default.GetByteCount(Split(s1(i), ",")(0)) + 1
        Next

        ' The \par starts a new paragraph for the padded row; labels totalling more than 80 bytes
        ' make Space receive a negative count and throw.
        buflastinfo = "{\rtf1\ansi\par " & Space(80 - bufline) & "}"
        ' InStrRev gives the 1-based position of the last line feed, so subtracting 1 puts the
        ' caret just before that line feed, inside the last line. The box text must contain a line
        ' feed.
        rc.SelectionStart = InStrRev(rc.Text, vbLf) - 1
        rc.SelectedRtf = buflastinfo

        For i = 0 To s1.Length - 1
            ' The label stays visible and the command follows as hidden text "#cmd:command#", so
            ' each label carries its command inside the RTF.
            bufstr = Split(s1(i), ",")(0) & "\v #cmd:" & Split(s1(i), ",")(1) & "#\v0"
            bufstr = "{\rtf1\ansi\ansicpg936 " & bufstr & "}"
            rc.SelectionColor = Color.FromArgb(Val(_cabinAcolor))
            rc.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Regular)
            rc.SelectedRtf = bufstr
            ' After each label the normal colour and font are restored and one space is inserted,
            ' which is the +1 counted per label in the width loop.
            rc.SelectionColor = Color.FromArgb(Val(_fontcolor))
            rc.SelectionFont = New Font(nowfont, Val(_fontsize))
            rc.SelectedRtf = "{\rtf1\ansi\ansicpg936  }"
        Next
        ' The prompt is appended only if TrgCode is absent from the last 10 characters, so
        ' repeated calls do not stack prompts.
        If InStr(Strings.Right(rc.Text, 10), TrgCode) = 0 Then
            rc.AppendText(vbCrLf & TrgCode)
        End If
    End Sub

    ''' <summary>
    ''' Turns a reply containing numbered segment lines into one where the six characters ending the
    ''' line before the first segment line become an underlined link. The link's hidden text holds
    ''' every parsed segment. Returns True only when that formatted text was inserted. When there is
    ''' no segment marker it writes nothing and returns False; the other failures fall back to
    ''' ReplaceTrg with the raw text.
    ''' </summary>
    Function update_rt_info(ByVal rc As RichtextboxEx, ByVal txt As String) As Boolean
        Try

            Dim ispnr As Integer = 0
            Dim ispnr2 As Integer = 0
            ispnr = InStr(txt, ".  ", CompareMethod.Text)
            ispnr2 = InStr(txt, ". *", CompareMethod.Text)
            ' InStr returns 0 for "not found", so this keeps the earlier of the two markers and
            ' uses ". *" when ".  " is missing.
            If ispnr = 0 And ispnr2 > 0 Then
                ispnr = ispnr2
            ElseIf ispnr > 0 And ispnr2 > 0 And ispnr > ispnr2 Then
                ispnr = ispnr2
            End If
            If ispnr > 0 Then
                Dim pnrno As Integer = 0
                ' InStrRev starting at the marker finds the CRLF that ends the previous line. The
                ' locator is taken from the end of that previous line.
                Dim pnrrow As Integer = InStrRev(txt, vbCrLf, ispnr, CompareMethod.Binary)
                Dim pnr As String = ""
                Dim rtstr() As String = Split(txt, vbCrLf)
                Dim buf As Integer = 0
                Dim prostr As String = ""
                ' A marker on the very first line has no preceding line to take a locator from, so
                ' the raw text is written unchanged.
                If pnrrow > 0 Then
                    Dim newstr As String = Trim(Strings.Left(txt, pnrrow - 1))
                    pnr = Strings.Right(newstr, 6)
                    ' pnrno is the first occurrence of those six characters anywhere in txt, which
                    ' can be earlier than the line they were taken from if the same text appears
                    ' before it.
                    pnrno = InStr(txt, pnr, CompareMethod.Text)
                Else
                    Call ReplaceTrg(rc, txt)
                    Return False
                End If
                Debug.WriteLine("pnrno:" & pnr & " " & pnrno)
                Dim ispro As String = ""
                For n As Integer = 0 To UBound(rtstr)
                    ' The marker is only searched within the first five characters, so only lines
                    ' that begin with a short sequence number count as segments; buf is the
                    ' 1-based position of the dot.
                    buf = InStr(Strings.Left(rtstr(n), 5), ".  ", CompareMethod.Binary)
                    If buf = 0 Then buf = InStr(Strings.Left(rtstr(n), 5), ". *", CompareMethod.Binary)
                    If buf > 0 Then
                        If ispro = "" Then
                            ' ispro is fixed from the first segment line only: the first two
                            ' characters of the six-character field that starts three columns
                            ' after the dot.
                            ispro = Strings.Left(Trim(Mid(rtstr(n), buf + 3, 6)), 2)
                        End If

                        ' Fields are cut at fixed columns relative to the dot. Example: with the
                        ' dot at column 2, they start at columns 5, 12, 18, 25 and 28 (joined),
                        ' and 38. The last flag is "1" when column 4 is '*', which is the ". *"
                        ' form. Each segment becomes "ss:a*b*c*de*f*flag;".
                        prostr = prostr & _
                                 "ss:" & Trim(Mid(rtstr(n), buf + 3, 6)) & "*" & Trim(Mid(rtstr(n), buf + 10, 1)) & "*" & _
                                 Trim(Mid(rtstr(n), buf + 16, 5)) & "*" & _
                                 Trim(Mid(rtstr(n), buf + 23, 3)) & _
                                 Trim(Mid(rtstr(n), buf + 26, 3)) & "*" & Trim(Mid(rtstr(n), buf + 36, 4)) & "*" & _
                                  IIf(Trim(Mid(rtstr(n), buf + 2, 1)) = "*", "1", "0") & ";"
                    End If
                Next
                If prostr <> "" Then
                    ' The segment list, followed by "PNR:#" and the upper-cased locator, becomes
                    ' the hidden payload of the locator link.
                    prostr = prostr & "PNR:#" & UCase(pnr)

                    Dim newclass As New RichtextboxEx
                    With newclass
                        .Font = New Font(nowfont, Val(_fontsize))
                        .LanguageOption = RichTextBoxLanguageOptions.UIFonts
                        .SelectionColor = Color.FromArgb(Val(_fontcolor))
                        .SelectionFont = New Font(nowfont, Val(_fontsize))
                        .AppendText(Strings.Left(txt, pnrno - 1))
                        .SelectionStart = .TextLength
                        .SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                        .SelectionColor = Color.FromArgb(_pnrcolor)
                        ' Only the six locator characters are visible; "#" and the payload are
                        ' hidden and carry the _pnrcolor, underline formatting.
                        .SelectedRtf = "{\rtf1\ansi " & pnr & "\v #" & prostr & "\v0}"

                        .SelectionStart = .TextLength
                        .SelectionColor = Color.FromArgb(Val(_fontcolor))
                        .SelectionFont = New Font(nowfont, Val(_fontsize))
                        .AppendText(Strings.Right(txt, txt.Length - pnrno - 6))

                        Dim xi As Integer = 0
                        Dim xi2 As Integer = 0
                        ' Colours red each run between a Chr(28) and the next Chr(29). InStr's
                        ' 1-based result used as a 0-based SelectionStart begins just after the
                        ' Chr(28). Example: Chr(28) at 5 and Chr(29) at 9 select start 5, length
                        ' 3, which are 1-based characters 6–8.
                        Do
                            xi = InStr(xi + 1, .Text, Chr(28), CompareMethod.Binary)
                            If xi > 0 Then
                                xi2 = InStr(xi + 1, .Text, Chr(29), CompareMethod.Binary)
                                .SelectionStart = xi
                                .SelectionLength = xi2 - xi - 1
                                .SelectionColor = Color.Red
                            Else
                                Exit Do
                            End If

                        Loop
                        ' The markers are replaced in the RTF only after colouring, since removing
                        ' them earlier would shift the positions the loop relies on; 0x1C becomes
                        ' one space and 0x1D two.
                        .Rtf = Replace(.Rtf, "\'1c", " ")
                        .Rtf = Replace(.Rtf, "\'1d", "  ")

                        ' Adds QTE and QTB command labels built from the two characters captured
                        ' in ispro.
                        update_Lastinfo(newclass, "[QTE:/" & ispro & "],QTE:/" & ispro & ";[QTB:/" & ispro & "],QTB:/" & ispro)

                        Call ReplaceTrg(newclass, "")
                        Dim strtmp As String = ""
                        ' Dropping the final \par before the closing brace keeps the insertion
                        ' from adding an empty paragraph to rc.
                        strtmp = newclass.Rtf.Replace("\par" & vbCrLf & "}", "}")
                        Debug.WriteLine(strtmp)
                        rc.Select(rc.TextLength, 0)
                        rc.SelectedRtf = strtmp
                        Return True
                    End With
                Else
                    Call ReplaceTrg(rc, txt)
                End If
            End If
            Return False
        Catch ex As Exception
            Call ReplaceTrg(rc, txt)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds a list reply so that each line starting with two digits and a space gets an extra
    ''' link after it, for example "05 …" followed by "xsfsq05" with hidden "#cmd:xsfsq05". All
    ''' other lines are copied as they are. The method has no error handling and returns True once
    ''' it reaches the end.
    ''' </summary>
    Function update_qte_info(ByVal rc As RichtextboxEx, ByVal txt As String) As Boolean
        Dim rtstr() As String = Split(txt, vbCrLf)
        Dim newrc As New RichtextboxEx
        With newrc
            .Font = New System.Drawing.Font(nowfont, Val(_fontsize))
            .LanguageOption = RichTextBoxLanguageOptions.UIFonts
            .SelectionColor = Color.FromArgb(Val(_fontcolor))
            .SelectionFont = New System.Drawing.Font(nowfont, Val(_fontsize))

            For i As Integer = 0 To rtstr.Length - 1
                If IsNumeric(Strings.Left(rtstr(i), 2)) And Mid(rtstr(i), 3, 1) = " " Then
                    .SelectionColor = Color.FromArgb(Val(_fontcolor))
                    .SelectionFont = New Font(nowfont, Val(_fontsize))
                    .AppendText(rtstr(i) & "    ")
                    .SelectionStart = .TextLength
                    .SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                    .SelectionColor = Color.FromArgb(_pnrcolor)
                    .SelectedRtf = "{\rtf1\ansi xsfsq" & Strings.Left(rtstr(i), 2) & "\v #cmd:xsfsq" & Strings.Left(rtstr(i), 2) & "\v0}"
                    .SelectionStart = .TextLength
                    .SelectionColor = Color.FromArgb(Val(_fontcolor))
                    .SelectionFont = New Font(nowfont, Val(_fontsize))
                    ' Each line, including the last one, is followed by a line break, so
                    ' Update_Lastinfo always finds a line feed to position before.
                    .AppendText(vbCrLf)
                Else

                    .SelectionColor = Color.FromArgb(Val(_fontcolor))
                    .SelectionFont = New Font(nowfont, Val(_fontsize))
                    .AppendText(rtstr(i) & vbCrLf)

                End If
            Next
            update_Lastinfo(newrc, "[XS:FSG01//16],XS:FSG01//16;[DFSQ:A],DFSQ:A")
            ReplaceTrg(newrc, "")
            Dim strtmp2 As String = ""
            strtmp2 = newrc.Rtf.Replace("\par" & vbCrLf & "}", "}")
            Debug.WriteLine(strtmp2)
            rc.Select(rc.TextLength, 0)
            rc.SelectedRtf = strtmp2
            Return True
        End With
    End Function

    ''' <summary>
    ''' Formats a general reply. Text between Chr(28) and Chr(29) turns red, text between Chr(14)
    ''' and Chr(15) turns blue and protected, and the result is inserted at the end of rc. Returns
    ''' the scratch box's text length, or txt.Length when an exception sends the raw text through
    ''' ReplaceTrg.
    ''' </summary>
    Function update_other_info(ByVal rc As RichtextboxEx, ByVal txt As String) As Integer
        Try
            Dim tmpstr As String

            Dim newrc As New RichtextboxEx

            With newrc
                .Font = New System.Drawing.Font(nowfont, _fontsize)
                .LanguageOption = RichTextBoxLanguageOptions.UIFonts
                .ForeColor = Color.FromArgb(Val(_fontcolor))
                ' Wrapping applies only when a Chr(14) occurs after index 0 and the first CR falls
                ' within the last 10 characters (IndexOf gives -1 with no CR, which fails the
                ' test). In practice this means a single long line carrying Chr(14) marks.
                If txt.IndexOf(ChrW(14)) > 0 And txt.IndexOf(ControlChars.Cr) > (txt.Length - 10) Then

                    Dim i As Integer = 0
                    For n As Integer = 1 To txt.Length
                        ' Chr(14), Chr(15) and CR do not count toward the 80 visible columns.
                        If Mid(txt, n, 1) <> ChrW(14) And Mid(txt, n, 1) <> ChrW(15) And Mid(txt, n, 1) <> vbCr Then
                            i = i + 1
                        End If

                        If i = 80 Then
                            ' n is the 1-based position of the 80th counted character, and used as
                            ' a 0-based Insert index it places the CR right after that character.
                            ' The next pass then reaches the inserted CR, which is not counted.
                            txt = txt.Insert(n, vbCr)
                            i = 0
                        End If

                    Next
                End If

                .AppendText(txt)
                Dim xi As Integer = 0
                Dim xi2 As Integer = 0
                Do
                    xi = InStr(xi + 1, .Text, Chr(28), CompareMethod.Binary)
                    If xi > 0 Then
                        xi2 = InStr(xi + 1, .Text, Chr(29), CompareMethod.Binary)
                        .SelectionStart = xi
                        .SelectionLength = xi2 - xi - 1
                        .SelectionColor = Color.Red


                    Else
                        Exit Do
                    End If

                Loop
                ' The same red-run handling as in update_rt_info: colour first, then turn the
                ' markers into spaces in the RTF.
                .Rtf = Replace(.Rtf, "\'1c", " ")
                .Rtf = Replace(.Rtf, "\'1d", "  ")

                xi = 0
                xi2 = 0
                Do
                    xi = InStr(xi + 1, .Text, Chr(14), CompareMethod.Binary)
                    If xi > 0 Then
                        ' A Chr(14) without a later Chr(15) ends the scan, leaving that and any
                        ' further marks uncoloured.
                        xi2 = InStr(xi + 1, .Text, Chr(15), CompareMethod.Binary)
                        If xi2 > 0 Then
                            .SelectionStart = xi
                            .SelectionLength = xi2 - xi - 1
                            .SelectionColor = Color.Blue
                            .SelectionProtected = True
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If

                Loop
                ReplaceTrg(newrc, "")

                tmpstr = .Rtf
                ' The Chr(14) and Chr(15) markers are removed only from the RTF string being
                ' inserted, so the length returned below still counts them.
                tmpstr = tmpstr.Replace("\'0e", "")
                tmpstr = tmpstr.Replace("\'0f", " ")
                tmpstr = tmpstr.Replace("\par" & vbCrLf & "}", vbCrLf & "}")
                rc.SelectionStart = rc.TextLength
                rc.SelectedRtf = tmpstr

                Return .TextLength
            End With
        Catch ex As Exception
            ReplaceTrg(rc, txt)
            Return txt.Length
        End Try
    End Function

    ''' <summary>
    ''' Returns True only for exact, upper-case three-letter English day abbreviations.
    ''' </summary>
    Private Function isweek(ByVal weekstr As String)
        If weekstr = "MON" Or weekstr = "TUE" Or weekstr = "WED" Or weekstr = "THU" Or weekstr = "FRI" Or weekstr = "SAT" Or weekstr = "SUN" Then
            Return True
        Else
            Return False
        End If
    End Function

    Sub changeselstart(ByVal c As RichtextboxEx)
        c.SelectionStart = c.TextLength
        c.SelectionLength = 0
        If (Not c.Focused) Then
            c.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Applies the background colour to both the box and PanelEx1; the foreground comes from
    ''' _fontcolor, or green when that setting is empty.
    ''' </summary>
    Sub BK(ByVal colors As Color, ByVal c As RichtextboxEx)
        c.BackColor = colors
        PanelEx1.BackColor = colors
        If _fontcolor <> "" Then
            c.ForeColor = Color.FromArgb(Val(_fontcolor))
        Else
            c.ForeColor = Color.Green
        End If
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        ' The command goes out only when a socket exists and _etermconn reports a connection.
        If startsocket IsNot Nothing AndAlso startsocket._etermconn Then
            Dim str1 As String
            Dim selstr As Integer = RichtextboxEx1.SelectionStart
            ' Sends from just after the start of the last TrgCode at or before the caret, up to
            ' the caret. With no prompt found, or the caret at the start, it sends from the start
            ' of the text.
            Dim selend As Integer = If(selstr > 0, InStrRev(RichtextboxEx1.Text, TrgCode, selstr, CompareMethod.Binary), 0)
            str1 = Mid(RichtextboxEx1.Text, selend + 1, selstr - selend)
            startsocket.sendcmd(str1, 0)
        End If
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        crlfun()
    End Sub

    ''' <summary>
    ''' Setting isVipChecked stops the parameterless checkvip from starting another check, and the
    ''' VIP-only controls become visible.
    ''' </summary>
    Sub checkvip(ByVal username As String)
        isVipChecked = True
        Button4.Visible = True
        Button7.Visible = True
        rb1.Visible = True
        rb2.Visible = True
    End Sub

    ''' <summary>
    ''' Indexes 0–2 are the fixed tabs. Any other tab gets focus moved to its first-level WebBrowser
    ''' or ExtendedWebBrowser control, matched by type name, so controls nested deeper are not
    ''' found.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        If Me.TabControl1.SelectedIndex = 0 Then
            RichtextboxEx1.Focus()
        ElseIf Me.TabControl1.SelectedIndex = 1 Then
            WebBrowser1.Focus()
        ElseIf Me.TabControl1.SelectedIndex = 2 Then
            SplitContainer1.SplitterDistance = 250
            checkvip()
        ElseIf Me.TabControl1.SelectedIndex = tasktabid Then
            cmdtext.Focus()
        Else
            For Each tmpctrl1 In Me.TabControl1.TabPages(Me.TabControl1.SelectedIndex).Controls
                If tmpctrl1.GetType().Name = "WebBrowser" Or tmpctrl1.GetType().Name = "ExtendedWebBrowser" Then
                    Debug.WriteLine(tmpctrl1.GetType().Name)
                    Dim bu1 As WebBrowser = CType(tmpctrl1, WebBrowser)
                    bu1.Focus()
                    ' Mono's browser has no engine, so there is no Document to focus.
                    If bu1.Document IsNot Nothing Then bu1.Document.Focus()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs at most until a check has completed and only while connected; everything happens inside
    ''' the CheckVipUser constructor, since the instance is discarded at once.
    ''' </summary>
    Private Sub checkvip()
        If Not isVipChecked And Not startsocket Is Nothing Then
            If startsocket._etermconn Then

                Dim client = New CheckVipUser(curuser, Me)
                client = Nothing

            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancels the default pop-up and opens the page in a new tab that hosts an ExtendedWebBrowser
    ''' showing a waiting message. The real navigation is chosen by openurl, run through a delegate
    ''' BeginInvoke on a thread-pool thread. The WBA gets an empty URL because openurl never reads
    ''' it.
    ''' </summary>
    Private Sub WebBrowser1_NewWindow(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WebBrowser1.NewWindow
        e.Cancel = True
        Me.TabControl1.TabPages.Add("中国航信信息系统")
        Dim n1 As New ExtendedWebBrowser
        n1.Parent = Me.TabControl1.TabPages(Me.TabControl1.TabCount - 1)
        n1.Dock = DockStyle.Fill
        n1.ScriptErrorsSuppressed = True
        n1.ObjectForScripting = Me
        n1.DocumentText = "正在打开网页,请稍候!"
        n1.Focus()
        n1.Visible = True
        Try
            ' Mono's browser has no engine, so there is no Document whose script errors to catch.
            If n1.Document IsNot Nothing Then AddHandler n1.Document.Window.Error, AddressOf Window_Error
            AddHandler n1.DocumentCompleted, AddressOf Document_Compelte
            AddHandler n1.Navigating, AddressOf wb_navigating
            AddHandler n1.NewWindowWithTaget, AddressOf wb_newindowswithtage

            del1 = New openurlc(AddressOf openurl)
            Dim del1arg = New WBA(n1, "")
            ' No callback is given, so the new tab is selected right away without waiting for
            ' openurl.
            iasync = del1.BeginInvoke(del1arg, Nothing, Nothing)
            Me.TabControl1.SelectedIndex = Me.TabControl1.TabCount - 1
        Catch ex As Exception
            n1.DocumentText = "打开网页失败，请联系管理员!"
        End Try
    End Sub

    ''' <summary>
    ''' Opens the link an ExtendedWebBrowser reports for a targeted new window in a new plain
    ''' WebBrowser tab. The URL is stored in nowmessurl before navigating.
    ''' </summary>
    Private Sub wb_newindowswithtage(ByVal sender As Object, ByVal e As WebBrowserExtendedNavigatingEventArgs)
        e.Cancel = True
        Me.TabControl1.TabPages.Add("消息")
        Dim n1 As New WebBrowser
        nowmessurl = e.Url
        Debug.WriteLine(nowmessurl)
        n1.Parent = Me.TabControl1.TabPages(Me.TabControl1.TabCount - 1)
        Me.TabControl1.SelectedIndex = Me.TabControl1.TabCount - 1
        n1.Dock = DockStyle.Fill
        n1.ScriptErrorsSuppressed = True
        n1.DocumentText = ""
        ' Mono's browser has no engine, so there is no Document whose script errors to catch.
        If n1.Document IsNot Nothing Then AddHandler n1.Document.Window.Error, AddressOf Window_Error
        AddHandler n1.DocumentCompleted, AddressOf Document_Compelte
        n1.Focus()
        n1.Visible = True
        n1.Navigate(nowmessurl)
    End Sub

    Sub focusobject(ByVal wb As WebBrowser)

        wb.Document.Focus()
    End Sub

    ''' <summary>
    ''' Completion callback for an asynchronous showwebwinCallBack call, with the browser and
    ''' delegate taken from a WBC state object. Focus is marshalled through Control.Invoke because
    ''' the callback runs off the UI thread.
    ''' </summary>
    Sub openend(ByVal ar As IAsyncResult)
        Dim context As WBC = CType(ar.AsyncState, WBC)
        Dim _wb = context._wb
        Dim O1 = CType(context._del1, showwebwinCallBack)
        O1.EndInvoke(ar)

        _wb.Invoke(New focusobjectCALLBACK(AddressOf focusobject), New Object() {_wb})
    End Sub

    ''' <summary>
    ''' Same as openend, for the showwebwinbCallBack delegate.
    ''' </summary>
    Sub openendb(ByVal ar As IAsyncResult)
        Dim context As WBC = CType(ar.AsyncState, WBC)
        Dim _wb = context._wb
        Dim O1 = CType(context._del1, showwebwinbCallBack)
        O1.EndInvoke(ar)

        _wb.Invoke(New focusobjectCALLBACK(AddressOf focusobject), New Object() {_wb})
    End Sub

    Sub showwebwin(ByVal wb As ExtendedWebBrowser, ByVal url As String)
        wb.Navigate(url)
    End Sub

    Sub showwebwina(ByVal wbo As WBA)
        Dim wb As ExtendedWebBrowser = wbo._wb
        Dim url = wbo._url
        wb.Navigate(url)
    End Sub

    Sub showwebwinb(ByVal wb As WebBrowser)
        wb.Navigate(nowmessurl)
    End Sub

    ''' <summary>
    ''' Adds a number with its content as the second column, then selects the first row rather than
    ''' the new one and shows that row's content through showrightcol.
    ''' </summary>
    Sub addtktno(ByVal tktnolist As ListView, ByVal tktno As String, ByVal tktcontent As String)
        Dim li = tktnolist.Items.Add(tktno)
        li.SubItems.Add(tktcontent)
        tktnolist.Items(0).Selected = True
        showrightcol(tktnolist.SelectedItems(0).SubItems(1).Text)
    End Sub

    ''' <summary>
    ''' Runs on a background thread. When connected, WebInfo.DoYunJia receives the first tab's
    ''' caption, the form and the browser. In every other case, including exceptions, error.html
    ''' under exepath is loaded, with the Navigate marshalled to the browser's thread by
    ''' BeginInvoke.
    ''' </summary>
    Private Sub openurl(ByVal wba As WBA)
        Try

            If Not startsocket Is Nothing Then
                If startsocket._etermconn Then
                    Dim winfo = New WebInfo
                    winfo.DoYunJia(TabControl1.TabPages(0).Text, Me, wba._wb)
                Else
                    wba._wb.BeginInvoke(New showwebwinCallBack(AddressOf showwebwin), wba._wb, exepath & "error.html")
                End If
            Else
                wba._wb.BeginInvoke(New showwebwinCallBack(AddressOf showwebwin), wba._wb, exepath & "error.html")
            End If
        Catch ex As Exception
            wba._wb.BeginInvoke(New showwebwinCallBack(AddressOf showwebwin), wba._wb, exepath & "error.html")
        End Try
    End Sub

    ''' <summary>
    ''' Same decision as openurl but hands off to DoLCC, and has no exception handler.
    ''' </summary>
    Private Sub openurllcc(ByVal wba As WBA)
        If Not startsocket Is Nothing Then
            If startsocket._etermconn Then
                Dim winfo = New WebInfo
                winfo.DoLCC(TabControl1.TabPages(0).Text, Me, wba._wb)
            Else
                wba._wb.BeginInvoke(New showwebwinCallBack(AddressOf showwebwin), wba._wb, exepath & "error.html")
            End If
        Else
            wba._wb.BeginInvoke(New showwebwinCallBack(AddressOf showwebwin), wba._wb, exepath & "error.html")
        End If

    End Sub

    ''' <summary>
    ''' Connected sessions load opengpurl; all others load error.html.
    ''' </summary>
    Private Sub openurlgp(ByVal wba As WBA)

        If Not startsocket Is Nothing Then
            If startsocket._etermconn Then
                wba._wb.BeginInvoke(New showwebwinCallBack(AddressOf showwebwin), wba._wb, opengpurl)
            Else
                wba._wb.BeginInvoke(New showwebwinCallBack(AddressOf showwebwin), wba._wb, exepath & "error.html")
            End If
        Else
            wba._wb.BeginInvoke(New showwebwinCallBack(AddressOf showwebwin), wba._wb, exepath & "error.html")
        End If

    End Sub

    ''' <summary>
    ''' Only tabs after the three fixed ones close on double-click, and the index is read before the
    ''' lock is taken.
    ''' </summary>
    Private Sub TabControl1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.DoubleClick
        Dim selindex As Integer = TabControl1.SelectedIndex
        SyncLock TabControl1
            If selindex > 2 Then
                ' As in 关闭: the terminal's tab is selected first, for Mono.
                TabControl1.SelectedIndex = 0
                TabControl1.TabPages.RemoveAt(selindex)
                RichtextboxEx1.Focus()
            End If
        End SyncLock
    End Sub

    Private Sub TabPage1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage1.DoubleClick

    End Sub

    ''' <summary>
    ''' Two detail columns, 200 and 110 pixels wide, with full-row selection that stays visible when
    ''' the list loses focus and scrolling turned off.
    ''' </summary>
    Private Sub inilistview()
        ListView1.HideSelection = False
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.Columns.Add("票号列表")
        ListView1.Columns(0).Width = 200
        ListView1.Columns.Add("DATA")
        ListView1.Columns(1).Width = 110
        ListView1.Scrollable = False
    End Sub

End Class
