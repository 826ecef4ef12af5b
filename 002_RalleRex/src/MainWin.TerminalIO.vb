' Runs a terminal-style console in which a rich text box, sized to its content inside a scrolling
' panel, serves as both the input line and the output log. A command is the text between the last
' Module1.TrgCode marker and the caret; transmit reads it, strips the #ss:, #fd: and #cmd: markers
' with Cleancmd, adds it to recentcmd and sends it through startsocket. Replies come back through
' Appendtxt, which moves onto the UI thread, trims the log once it grows too large, and picks a
' coloring routine from the reply's layout and Module1.nowcmd. leftfun and rightfun walk recentcmd
' with the shared index hcmd, and Appendtxt resets that index to 0 on every reply.
Imports System.Runtime.InteropServices

Partial Public Class MainWin
    Inherits System.Windows.Forms.Form

#Region "socket init defined"
    Private Declare Auto Function SendMessage Lib "user32" Alias "SendMessage" (ByVal hWnd As HandleRef, ByVal msg As Integer, ByVal wParam As Integer, ByRef lParam As PARAFORMAT2) As IntPtr
    Private Const EM_GETFIRSTVISIBLELINE As Int32 = &HCE
    ''' <summary>
    ''' Integer overload of SendMessage; ins_pause and TextFirstVisibleLine resolve to it because
    ''' they pass an IntPtr handle and integer arguments.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function SendMessage(ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function
    Public startsocket As Socket
    ''' <summary>
    ''' Each command sent by transmit is appended here, and leftfun and rightfun read it
    ''' newest-first through hcmd, where hcmd 0 means the last entry.
    ''' </summary>
    Private recentcmd As New ArrayList
    Private hcmd As Integer
    ''' <summary>
    ''' Set when rightfun reaches the newest entry, so that the next leftfun steps past index 0
    ''' instead of showing the same command again.
    ''' </summary>
    Private getzerofromright As Boolean
    ''' <summary>
    ''' Reset to 0 after each line break, pause marker and reply.
    ''' </summary>
    Private posint As Integer

    ''' <summary>
    ''' crlfun uses this to read the panel's window style and tell whether a horizontal scrollbar is
    ''' showing.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32", EntryPoint:="GetWindowLongA", ExactSpelling:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)>
    Private Shared Function GetWindowLong(hwnd As Integer, nIndex As Integer) As Integer
    End Function
    Private Const WS_HSCROLL As Integer = &H100000
    Private Const GWL_STYLE = (-16)
#End Region
#Region "AV Function Defined"
    Private isav As Boolean
    Private isrtpnr As Boolean
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const VK_RETURN As Integer = &HD
    Private Const WM_CHAR As Integer = 258
    Private Const WM_CLEAR As Integer = &H303
#End Region

    ''' <summary>
    ''' Caret pixel position captured by transmit; it moves to the end of the text when a command is
    ''' echoed again below the log.
    ''' </summary>
    Private nowp As Point
    Private needscrollscreen As Boolean
    Private lccwb As ExtendedWebBrowser

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents PanelEx1 As PanelEx
    Friend WithEvents RichtextboxEx1 As RichtextboxEx

    ''' <summary>
    ''' Trims the log first if it is over the size limits, then starts a new prompt line with a CR
    ''' and a trigger marker. The text box does not scroll itself: it is resized so that about one
    ''' panel height of room lies below the last character, and the panel is scrolled to its
    ''' maximum. Example: endY 1000, panel 600, margin 20 gives a height of 1580, or 1563 when a
    ''' 17-pixel horizontal scrollbar is subtracted.
    ''' </summary>
    Public Sub crlfun()
        Dim textLen, endY As Integer
        If RichtextboxEx1.TextLength > 500000 Or RichtextboxEx1.Height > 30000 Then CheckConHeight(RichtextboxEx1)
        RichtextboxEx1.AppendText(vbCr)
        Module1.AppendTextTrg(RichtextboxEx1)
        textLen = RichtextboxEx1.TextLength
        endY = RichtextboxEx1.GetPositionFromCharIndex(textLen).Y
        If (GetWindowLong(CInt(PanelEx1.Handle), GWL_STYLE) And WS_HSCROLL) <> 0 Then
            RichtextboxEx1.Height = endY + PanelEx1.Height - PanelEx1.AutoScrollMargin.Height - SystemInformation.HorizontalScrollBarHeight
        Else
            RichtextboxEx1.Height = endY + PanelEx1.Height - PanelEx1.AutoScrollMargin.Height
        End If
        PanelEx1.VerticalScroll.Value = PanelEx1.VerticalScroll.Maximum
        RichtextboxEx1.Focus()
        posint = 0
    End Sub

    ''' <summary>
    ''' Asks the control for the zero-based index of its top visible line and widens the result to
    ''' Long.
    ''' </summary>
    Public Function TextFirstVisibleLine(ByVal TBox As Control) As Long
        Return SendMessage(TBox.Handle, EM_GETFIRSTVISIBLELINE, 0, 0)
    End Function

    ''' <summary>
    ''' Deletes the caret's line together with its trailing line feed and keeps the column where it
    ''' can. InStrRev and InStr return 1-based positions of vbLf, which as 0-based indexes point
    ''' just past the feed. Example: in "ab\ncd\nef" with the caret at 4, lineStart is 3, colOffset
    ''' is 1 and lineEnd is 6, so "cd\n" is cleared and the caret goes to index 3, the start of
    ''' "ef".
    ''' </summary>
    Public Sub del_line()
        Dim colOffset, lineStart, lineEnd As Integer
        Dim selStart As Integer = RichtextboxEx1.SelectionStart
        If selStart > 0 Then
            lineStart = InStrRev(RichtextboxEx1.Text, vbLf, selStart)
        Else
            lineStart = 0
        End If
        colOffset = RichtextboxEx1.SelectionStart - lineStart
        lineEnd = InStr(selStart + 1, RichtextboxEx1.Text, vbLf)
        ' The last line has no line feed of its own and is removed through the end of the text.
        If lineEnd = 0 Then lineEnd = RichtextboxEx1.TextLength
        RichtextboxEx1.SelectionStart = lineStart
        If lineEnd >= lineStart Then
            RichtextboxEx1.SelectionLength = lineEnd - lineStart
            ' The selection is removed with WM_CLEAR sent to the control, not by assigning
            ' SelectedText.
            Module1.SendMessageW(RichtextboxEx1.Handle, WM_CLEAR, 0, 0)
        End If
        lineEnd = InStr(lineStart + 1, RichtextboxEx1.Text, vbLf)
        If lineStart + colOffset <= lineEnd Then
            RichtextboxEx1.SelectionStart = lineStart + colOffset
        Else
            RichtextboxEx1.SelectionStart = lineStart
        End If
    End Sub

    ''' <summary>
    ''' Inserts a trigger marker at the caret. Overwrite mode is switched off so the space is
    ''' inserted rather than typed over existing text. The space is then selected and given the
    ''' Wingdings 3 font, and TrgCode is typed over it, so the marker takes that font. The old mode
    ''' is restored afterwards.
    ''' </summary>
    Public Sub ins_pause()
        If ListBox1.Visible Then
            ListBox1.Visible = False
            RichtextboxEx1.Focus()
        End If
        Dim selStart As Integer = RichtextboxEx1.SelectionStart
        Dim oldMode As Boolean = Module1.overwriteMode
        Module1.overwriteMode = False
        RichtextboxEx1.SelectionLength = 0
        SendMessage(RichtextboxEx1.Handle, WM_CHAR, 32, 0)
        RichtextboxEx1.SelectionStart = selStart
        RichtextboxEx1.SelectionLength = 1
        RichtextboxEx1.SelectionFont = New Font("wingdings 3", CSng(Module1._fontsize))
        SendMessage(RichtextboxEx1.Handle, WM_CHAR, Asc(Module1.TrgCode), 0)
        RichtextboxEx1.SelectionLength = 0
        Module1.overwriteMode = oldMode
        posint = 0
    End Sub

    ''' <summary>
    ''' Types the string into the box one character at a time; each '^' (code 94) is sent as an
    ''' Enter key press instead of a character. The caret is then placed at the original position
    ''' plus the string's length, and each '^' counts as one character there.
    ''' </summary>
    Public Sub show_othercmd(ByVal cmdstring As String)
        Dim charCode As Integer
        Dim selStart As Integer = RichtextboxEx1.SelectionStart
        Dim i As Integer
        For i = 0 To cmdstring.Length - 1
            charCode = AscW(Mid(cmdstring, i + 1, 1))
            If charCode <> 94 Then
                Module1.SendMessageW(RichtextboxEx1.Handle, WM_CHAR, charCode, 0)
            Else
                Module1.SendMessageW(RichtextboxEx1.Handle, WM_KEYDOWN, VK_RETURN, 0)
            End If
        Next
        RichtextboxEx1.SelectionStart = selStart + Len(cmdstring)
    End Sub

    ''' <summary>
    ''' Works only while Module1.keyboardstate is set. Example: for "X&gt;AB" with marker '&gt;' and
    ''' the caret at 4, InStrRev finds 2 and Mid takes "AB"; with no marker before the caret, trgPos
    ''' is 0 and the whole text up to the caret is taken. "CP" is stored in the history but only
    ''' starts a new line and is never sent.
    ''' </summary>
    Public Sub transmit()
        Dim cmd As String
        Dim trgPos, caretPos As Integer
        If ListBox1.Visible Then ListBox1.Visible = False
        nowp = RichtextboxEx1.GetPositionFromCharIndex(RichtextboxEx1.SelectionStart)
        If Module1.keyboardstate Then
            caretPos = RichtextboxEx1.SelectionStart
            trgPos = If(caretPos > 0, InStrRev(RichtextboxEx1.Text, Module1.TrgCode, caretPos), 0)
            cmd = Mid(RichtextboxEx1.Text, trgPos + 1, caretPos - trgPos)
            cmd = Cleancmd(cmd)
            recentcmd.Add(cmd)
            If UCase(cmd) = "CP" Then
                crlfun()
                Exit Sub
            End If
            ' When the command was picked up away from the end of the text, it is echoed on a new
            ' prompt line at the bottom so the reply lands below it. Commands containing either of
            ' the two prefixes or the form heading are not echoed.
            If caretPos <> RichtextboxEx1.TextLength And InStr(cmd, "trfu:", CompareMethod.Text) = 0 And InStr(cmd, "trfx:", CompareMethod.Text) = 0 And InStr(cmd, "AIRLINE/BSP   TICKET   REFUND   INFORMATION   FORM", CompareMethod.Text) = 0 Then
                RichtextboxEx1.AppendText(vbLf)
                Module1.AppendTextTrg(RichtextboxEx1)
                RichtextboxEx1.AppendText(cmd)
                needscrollscreen = True
                nowp = RichtextboxEx1.GetPositionFromCharIndex(RichtextboxEx1.TextLength)
            End If
            If startsocket IsNot Nothing Then startsocket.sendcmd(cmd, 0)
        End If
    End Sub

    ''' <summary>
    ''' Removes each "#ss:…#", "#fd:…#" and "#cmd:…#" span, matched without regard to case, and
    ''' searches again from the start after every removal until none remain. A marker with no
    ''' closing "#" makes Remove throw, and the Catch then returns the text as cleaned up to that
    ''' point.
    ''' </summary>
    Private Function Cleancmd(ByVal tempstr As String) As String
        Dim ssPos, ssEnd, fdPos, fdEnd, cmdPos, cmdEnd As Integer
        Try
            If InStr(tempstr, "#ss:", CompareMethod.Text) > 0 Then
                ssPos = 0
                Do
                    ssPos = InStr(tempstr, "#ss:", CompareMethod.Text)
                    If Not ssPos > 0 Then Exit Do
                    ' Example: in "A#ss:PNR:#ABC123B" the next "#" is at 10 and "PNR:#" starts at
                    ' 6, and 6 + 4 = 10, so 15 characters are removed from index 1, leaving "AB".
                    If InStr(ssPos + 1, tempstr, "#") = InStr(ssPos + 1, tempstr, "PNR:#", CompareMethod.Text) + 4 Then
                        ssEnd = InStr(ssPos + 1, tempstr, "#", CompareMethod.Text)
                        ' When the marker closes at the "#" of "PNR:#", the six characters of the
                        ' booking code after it are removed as well, or those up to the end.
                        tempstr = tempstr.Remove(ssPos - 1, Math.Min(ssEnd - ssPos + 7, tempstr.Length - ssPos + 1))
                    Else
                        ssEnd = InStr(ssPos + 1, tempstr, "#", CompareMethod.Text)
                        tempstr = tempstr.Remove(ssPos - 1, ssEnd - ssPos + 1)
                    End If
                Loop
            End If
            If InStr(tempstr, "#fd:", CompareMethod.Text) > 0 Then
                fdPos = 0
                Do
                    fdPos = InStr(tempstr, "#fd:", CompareMethod.Text)
                    If Not fdPos > 0 Then Exit Do
                    fdEnd = InStr(fdPos + 1, tempstr, "#", CompareMethod.Text)
                    tempstr = tempstr.Remove(fdPos - 1, fdEnd - fdPos + 1)
                Loop
            End If
            If InStr(tempstr, "#cmd:", CompareMethod.Text) > 0 Then
                cmdPos = 0
                Do
                    cmdPos = InStr(tempstr, "#cmd:", CompareMethod.Text)
                    If Not cmdPos > 0 Then Exit Do
                    cmdEnd = InStr(cmdPos + 1, tempstr, "#", CompareMethod.Text)
                    tempstr = tempstr.Remove(cmdPos - 1, cmdEnd - cmdPos + 1)
                Loop
            End If
            Return tempstr
        Catch ex As Exception
            Return tempstr
        End Try
    End Function

    ''' <summary>
    ''' Sends the string through the same socket as transmit, but with 6 as the second argument
    ''' instead of 0.
    ''' </summary>
    Public Sub Send2eTerm(ByVal sid As String, ByVal cmdstring As String)
        startsocket.sendcmd(cmdstring, 6)
    End Sub

    Public Sub webdata(ByVal recstr As String)
        ' Hands the received string to the ReceiveFromeTerm script function of the page loaded in
        ' lccwb.
        lccwb.Document.InvokeScript("ReceiveFromeTerm", New Object() {recstr})
    End Sub

    ''' <summary>
    ''' Builds a fixed 13-byte packet. The socket's _pid and _rid are parsed as hexadecimal, so "1A"
    ''' becomes 26, and a value that is not hex or is above FF throws. Byte 11 is chosen by cmd:
    ''' "i", "r" or anything else.
    ''' </summary>
    Public Sub refund(ByVal cmd As String)
        Dim packet As Byte()
        Dim pid As String = startsocket._pid
        Dim rid As String = startsocket._rid
        packet = New Byte() {1, 0, 0, 13, 0, 0, 0, 1, CByte("&H" & pid), CByte("&H" & rid), 112, 32, 3}
        If cmd = "i" Then
            packet(11) = 87
        ElseIf cmd = "r" Then
            packet(11) = 103
        Else
            packet(11) = 32
        End If
        startsocket.Sendcmdbyte(packet, "", 0)
    End Sub

    ''' <summary>
    ''' Overload that sends a string as it is, without echo, cleaning or history.
    ''' </summary>
    Public Sub transmit(ByVal spcmd As String)
        startsocket.sendcmd(spcmd, 0)
    End Sub

    Public Sub add_time()
        transmit("[Timeadd_req]")
    End Sub

    ''' <summary>
    ''' Recalls an older command in place of the text after the last marker. Because InStrRev's
    ''' 1-based result is used as a 0-based index, the marker itself stays. Example: with history
    ''' [a, b, c] and hcmd 0, successive presses show c, b, a, and after that hcmd stays at 2. An
    ''' out-of-range hcmd, including an empty history, just swallows the key.
    ''' </summary>
    Public Sub leftfun(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim trgPos, caretPos As Integer
        Try
            If hcmd < 0 Or hcmd > recentcmd.Count - 1 Then
                e.Handled = True
                Exit Sub
            End If
            If hcmd = 0 And getzerofromright Then hcmd = hcmd + 1
            caretPos = RichtextboxEx1.SelectionStart
            trgPos = InStrRev(RichtextboxEx1.Text, Module1.TrgCode, caretPos)
            RichtextboxEx1.Select(trgPos, caretPos - trgPos)
            RichtextboxEx1.SelectedText = ""
            ' Resets the font so the recalled text uses Module1.nowfont and not the formatting at
            ' the insertion point.
            RichtextboxEx1.SelectionFont = New Font(Module1.nowfont, CSng(Module1._fontsize))
            RichtextboxEx1.SelectedText = CStr(recentcmd(recentcmd.Count - 1 - hcmd))
            If hcmd < recentcmd.Count - 1 Then
                hcmd = hcmd + 1
                getzerofromright = False
            Else
                hcmd = recentcmd.Count - 1
                getzerofromright = False
            End If
            e.Handled = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Steps hcmd toward newer entries and shows that entry. At index 0 it shows the newest entry
    ''' again and sets getzerofromright for leftfun.
    ''' </summary>
    Public Sub rightfun(ByVal sender As Object, ByVal e As KeyEventArgs)
        Debug.WriteLine("hcmd:" & CStr(hcmd))
        Dim trgPos, caretPos As Integer
        Try
            If hcmd < 0 Or hcmd > recentcmd.Count - 1 Then
                e.Handled = True
                Exit Sub
            End If
            If hcmd > 0 Then
                hcmd = hcmd - 1
                getzerofromright = False
            Else
                getzerofromright = True
                hcmd = 0
            End If
            caretPos = RichtextboxEx1.SelectionStart
            trgPos = InStrRev(RichtextboxEx1.Text, Module1.TrgCode, caretPos)
            RichtextboxEx1.Select(trgPos, caretPos - trgPos)
            RichtextboxEx1.SelectedText = ""
            RichtextboxEx1.SelectionFont = New Font(Module1.nowfont, CSng(Module1._fontsize))
            RichtextboxEx1.SelectedText = CStr(recentcmd(recentcmd.Count - 1 - hcmd))
            e.Handled = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves the caret 20 lines down, no further than the line holding the last character. It
    ''' places the caret one character into that line and scrolls the panel to the line's Y
    ''' position, since the panel does the scrolling and not the text box.
    ''' </summary>
    Public Sub pagedown(ByVal sender As Object, ByVal e As KeyEventArgs)
        RichtextboxEx1.Focus()
        Dim lastLine, lineStart, targetLine As Integer
        Dim pos As Point
        lastLine = RichtextboxEx1.GetLineFromCharIndex(RichtextboxEx1.TextLength)
        targetLine = RichtextboxEx1.GetLineFromCharIndex(RichtextboxEx1.SelectionStart) + 20
        If targetLine > lastLine Then targetLine = lastLine
        lineStart = RichtextboxEx1.GetFirstCharIndexFromLine(targetLine)
        RichtextboxEx1.Select(lineStart + 1, 0)
        pos = RichtextboxEx1.GetPositionFromCharIndex(lineStart)
        PanelEx1.VerticalScroll.Value = pos.Y
        e.Handled = True
    End Sub

    Public Sub pageup(ByVal sender As Object, ByVal e As KeyEventArgs)
        RichtextboxEx1.Focus()
        Dim lineStart As Integer
        Dim pos As Point
        Dim curLine As Integer = RichtextboxEx1.GetLineFromCharIndex(RichtextboxEx1.SelectionStart)
        If curLine - 20 > 0 Then
            lineStart = RichtextboxEx1.GetFirstCharIndexFromLine(curLine - 20)
        Else
            lineStart = 1
        End If
        RichtextboxEx1.Select(lineStart + 1, 0)
        pos = RichtextboxEx1.GetPositionFromCharIndex(lineStart)
        PanelEx1.VerticalScroll.Value = pos.Y
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Estimates the pixel height from the top of the view down to the line of spos. The character
    ''' at point (3,3) is taken as the first visible one, the text from there to spos is split on
    ''' line feeds, and the piece count is multiplied by the font height; for example, two feeds
    ''' give 3 × 20 = 60.
    ''' </summary>
    Public Function GetLineHeight(ByVal spos As Integer) As Single
        Dim firstChar As Integer
        Dim totalHeight, lineHeight As Single
        Dim lines As String()
        firstChar = RichtextboxEx1.GetCharIndexFromPosition(New Point(3, 3))
        Debug.WriteLine(Mid(RichtextboxEx1.Text, firstChar + 1, spos - firstChar - 1))
        lines = Split(Mid(RichtextboxEx1.Text, firstChar + 1, spos - firstChar), vbLf)
        Debug.WriteLine(RichtextboxEx1.Font.Height)
        lineHeight = RichtextboxEx1.Font.Height
        totalHeight = lines.Length * lineHeight
        Debug.WriteLine("RichTextBox1.Height" & CStr(RichtextboxEx1.Height - RichtextboxEx1.Margin.Top - RichtextboxEx1.Margin.Bottom))
        Debug.WriteLine("nowline" & CStr(lines.Length))
        Return totalHeight
    End Function

    Private Sub ToolStripButton2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButton2.Click
        ins_pause()
    End Sub

    ''' <summary>
    ''' A value of -1 or 100 hides the bar and resets it to 0. Any other value is shown, and one
    ''' outside the bar's range throws and is only logged.
    ''' </summary>
    Public Sub showprocess(ByVal process As Integer, ByVal p As ProgressBar)
        Try
            If process = -1 Or process = 100 Then
                p.Visible = False
                p.Value = 0
            Else
                p.Value = process
                p.Visible = True
            End If
        Catch ex As Exception
            Debug.WriteLine("process error")
        End Try
    End Sub

    ''' <summary>
    ''' Shrinks the log by deleting about its first third; for example, 600000 characters gives a
    ''' first cut of 200000. When the RTF contains "\v\", a fixed RTF fragment is inserted at the
    ''' start before cutting and again after a successful cut.
    ''' </summary>
    Public Sub CheckConHeight(ByVal c As RichtextboxEx)
        Dim lastCut, cutLen, newLen, oldLen As Integer
        If InStr(c.Rtf, "\v\") > 0 Then
            c.SelectionStart = 0
            c.SelectedRtf = "{\rtf1\ansi\ansicpg936\deff0\deflang1033\deflangfe2052{\fonttbl{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}}" & vbCrLf & "\viewkind4\uc1\pard\sl-240\slmult0\lang2052\ \par" & vbCrLf & "}"
        End If
        cutLen = CInt(c.TextLength / 3)
        lastCut = cutLen
        ' Protection is cleared and WM_CLEAR is sent each time. If the length does not change, the
        ' cut is retried one character shorter; if the selection is empty, the loop stops once the
        ' cut has shrunk by 100 from lastCut.
        Do
            If cutLen > 0 Then c.Select(0, cutLen)
            Debug.WriteLine("cut  length:" & CStr(c.SelectionLength))
            If c.SelectionLength > 0 Then
                oldLen = c.TextLength
                Debug.WriteLine("cut  length:" & CStr(c.SelectionLength))
                c.SelectionProtected = False
                Debug.WriteLine("old:" & CStr(c.TextLength))
                Module1.SendMessageW(c.Handle, WM_CLEAR, 0, 0)
                newLen = c.TextLength
                Debug.WriteLine(newLen)
                If oldLen = newLen Then
                    lastCut = cutLen
                    cutLen = cutLen - 1
                Else
                    Debug.WriteLine("new:" & CStr(c.TextLength))
                    Debug.WriteLine("1/3 cut")
                    If InStr(c.Rtf, "\v\") > 0 Then
                        c.SelectionStart = 0
                        c.SelectedRtf = "{\rtf1\ansi\ansicpg936\deff0\deflang1033\deflangfe2052{\fonttbl{\f0\fnil\fcharset134 \'cb\'ce\'cc\'e5;}}" & vbCrLf & "\viewkind4\uc1\pard\sl-240\slmult0\lang2052\ \par" & vbCrLf & "}"
                    End If
                    Exit Do
                End If
            Else
                cutLen = cutLen - 1
                If Not lastCut - cutLen < 100 Then Exit Do
            End If
        Loop
        ' Puts the caret at the end so that later output and prompts follow the remaining text.
        c.SelectionStart = c.TextLength
    End Sub

    Public Sub ChangeTabTitle(ByVal title As String)
        ' The first tab is titled with Module1.Tabpage1Title, a colon and the given title.
        TabControl1.TabPages(0).Text = Module1.Tabpage1Title & ":" & title
    End Sub

    ''' <summary>
    ''' Adds a reply to the log. Calls from another thread are re-invoked on the form's thread, and
    ''' hcmd is reset so the next history recall starts at the newest command.
    ''' </summary>
    Public Sub Appendtxt(ByVal txt As String, ByVal c As RichtextboxEx)
        Dim avCount As Integer
        Dim callback As AppendtxtCallBack
        Dim seatCode As String
        Dim idx As Integer
        Try
            avCount = 0
            hcmd = 0
            If Me.InvokeRequired Then
                callback = New AppendtxtCallBack(AddressOf Appendtxt)
                Me.Invoke(callback, New Object() {txt, c})
                Exit Sub
            Else
                ' When Module1._fontsize is empty, the box gets a 14-point Module1.nowfont.
                If Module1._fontsize = "" Then
                    c.Font = New Font(Module1.nowfont, 14.0F)
                End If
                c.LanguageOption = RichTextBoxLanguageOptions.UIFonts
                If c.TextLength > 500000 Or c.Height > 30000 Then
                    Debug.WriteLine("need cut")
                    CheckConHeight(c)
                End If
                ' And binds tighter than Or, so isav is set when either "(" is at position 8
                ' followed by a weekday abbreviation with no "/" at 13, or "(" is at position 10
                ' followed by a weekday; "ABCDEFG(TUE)…" matches the first form.
                If Mid(txt, 8, 1) = "(" And InStr("MON,TUE,WED,THU,FRI,SAT,SUN", Mid(txt, 9, 3), CompareMethod.Text) > 0 And Not Mid(txt, 13, 1) = "/" Or Mid(txt, 10, 1) = "(" And InStr("MON,TUE,WED,THU,FRI,SAT,SUN", Mid(txt, 11, 3), CompareMethod.Text) > 0 Then
                    isav = True
                Else
                    isav = False
                End If
                ' isrtpnr requires ".  " or ". *" in the reply and a current command of at least
                ' five characters that contains "rt" but not "rrt". Passenger names are then read
                ' from the reply, as they also are for replies to "nm1" commands.
                If (InStr(txt, ".  ", CompareMethod.Text) > 0 Or InStr(txt, ". *", CompareMethod.Text) > 0) And InStr(Module1.nowcmd, "rt", CompareMethod.Text) > 0 And InStr(Module1.nowcmd, "rrt", CompareMethod.Text) = 0 And Module1.nowcmd.Length >= 5 Then
                    isrtpnr = True
                    GetPassName(txt)
                Else
                    isrtpnr = False
                End If
                If InStr(txt, ".") > 0 And InStr(Module1.nowcmd, "nm1", CompareMethod.Text) > 0 Then GetPassName(txt)
                If InStr(txt, ".") > 0 And (InStr(Module1.nowcmd, "ssr ", CompareMethod.Text) > 0 Or InStr(Module1.nowcmd, "ssr:", CompareMethod.Text) > 0) Then UpdateIDinfo(Module1.nowcmd)
                ' Only one routine runs, in this order: isav, isrtpnr, control character 28 or 14,
                ' then the default. Module1._nocabincolor turns off the first two, so such replies
                ' fall through to the later checks.
                If isav And Not Module1._nocabincolor Then
                    avCount = update_av_info(c, txt)
                    Debug.WriteLine("update_av_info")
                ElseIf isrtpnr And Not Module1._nocabincolor Then
                    update_rt_info(c, txt)
                ElseIf InStr(txt, Chr(28)) > 0 Or InStr(txt, Chr(14)) > 0 Then
                    avCount = update_other_info(c, txt)
                    Debug.WriteLine("update_other_info")
                Else
                    ' The default is ReplaceTrg unless Module1.nowcmd, with colons and spaces
                    ' removed, contains "xsfsq", "QTE" or "QTB".
                    If InStr(Replace(Replace(Module1.nowcmd, ":", ""), " ", ""), "xsfsq", CompareMethod.Text) = 0 And InStr(Module1.nowcmd, "QTE", CompareMethod.Text) = 0 And InStr(Module1.nowcmd, "QTB", CompareMethod.Text) = 0 Then
                        Module1.ReplaceTrg(c, txt)
                    Else
                        ' Module1.nowcmd is itself rewritten here, so later checks of it see the
                        ' stripped form.
                        Module1.nowcmd = Replace(Replace(Module1.nowcmd, ":", ""), " ", "")
                        seatCode = "01"
                        ' The digits after a leading "xsfsq" become the two-digit code: "xsfsq3"
                        ' gives "03", "xsfsq12" gives "12", and no digits keep "01". Longer runs
                        ' are not cut, since PadLeft only pads. Any other match goes to
                        ' update_qte_info.
                        If InStr(Module1.nowcmd, "xsfsq", CompareMethod.Text) = 1 Then
                            For idx = 6 To Module1.nowcmd.Length
                                If Not IsNumeric(Mid(Module1.nowcmd, idx, 1)) Then Exit For
                                seatCode = Mid(Module1.nowcmd, 6, idx - 5).PadLeft(2, "0"c)
                            Next
                            Update_Lastinfo(c, "[XS:FSG" & seatCode & "//16],XS:FSG" & seatCode & "//16;[DFSQ:A],DFSQ:A")
                            Module1.ReplaceTrg(c, txt)
                        Else
                            update_qte_info(c, txt)
                        End If
                    End If
                    Debug.WriteLine("c.AppendText")
                End If
            End If
            c.SelectionStart = c.TextLength
            posint = 0
        Catch ex As Exception
            ' On any failure the reply is still written through ReplaceTrg, just without the
            ' specialized coloring.
            Module1.ReplaceTrg(c, txt)
        End Try
    End Sub
End Class
