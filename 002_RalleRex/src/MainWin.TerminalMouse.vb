' Turns tagged tokens in the terminal text box into hover and click targets, and shows a pop-up
' panel with details looked up for a token. Mouse move and mouse click both find the token under
' the pointer, bounded by spaces or line feeds. When it holds "#ss:", "#fd:" or "#cmd:", they keep
' the part from that tag onward in nowclicktext, and move mostly sets the hand cursor. Clicking a
' "#cmd:" token sends its command at once. Any other click hides Panel2 and queues a thread-pool
' item that marshals back to the UI thread through Invoke. showtooltip looks up the policy for
' each new token only once, by comparing nowclicktext with oldclicktext, and formats the cached
' result into tiptext. GetLastWord is a separate helper that returns the text between the last
' delimiter and a position.
Partial Public Class MainWin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by GetCaretPos on every mouse down in the text box, so it holds the caret position
    ''' from just before a click is handled.
    ''' </summary>
    Private nowcursorpoint As Point
    ''' <summary>
    ''' Current tagged token under the pointer, trimmed to start at its tag, or empty when the
    ''' pointer is over no tagged token.
    ''' </summary>
    Private nowclicktext As String
    ''' <summary>
    ''' Last token whose pop-up was opened; showtooltip compares it with nowclicktext, so moving
    ''' within one token does not reset the panel or repeat the lookup.
    ''' </summary>
    Private oldclicktext As String
    ''' <summary>
    ''' Cached result of GetPolicy for oldclicktext, reused until a different token is shown.
    ''' </summary>
    Private nowpolicystr As String

    ''' <summary>
    ''' Screen position from the last processed MouseMove; it lets the handler skip events where the
    ''' pointer did not actually move.
    ''' </summary>
    Private oldmousex As Integer
    Private oldmousey As Integer

    Private Declare Function GetCaretPos Lib "user32" (ByRef lpPoint As Point) As Integer

    ''' <summary>
    ''' Returns the text after the last TrgCode or line feed at or before 1-based position i, up to
    ''' and including i. Example: str "ab" &amp; vbLf &amp; "cd", i = 5, with no TrgCode found: the
    ''' line feed is at 3, so the result is Mid(str, 4, 2) = "cd". If neither delimiter is found,
    ''' index stays 0 and the whole prefix up to i comes back.
    ''' </summary>
    Public Function GetLastWord(ByVal str As String, ByVal i As Integer) As String


        GetLastWord = ""
        ' For i = 0, or when the character at i is itself the chosen delimiter, the result stays
        ' the empty string.
        If i > 0 Then
            Dim index As Integer = InStrRev(str, TrgCode, i)
            Dim index2 As Integer = InStrRev(str, vbLf, i)
            ' The delimiter closer to i wins, so the word never runs back across a line break or a
            ' trigger code.
            If index2 > index Then index = index2
            If i > index Then GetLastWord = Mid(str, index + 1, i - index)
        End If

    End Function

    Private Sub RichtextboxEx1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichtextboxEx1.LostFocus

        MouseWheelRedirector.Detach(PanelEx1)

    End Sub

    Private Sub RichtextboxEx1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichtextboxEx1.MouseClick


        If ListBox1.Visible Then
            ListBox1.Visible = False
        End If
        Debug.WriteLine(Now & " " & Now.Millisecond)


        ' Zero-based index of the character under the click; index 0 is excluded below, so a token
        ' at the very start of the text is never recognised.
        Dim indexstr As Integer = RichtextboxEx1.GetCharIndexFromPosition(e.Location)
        Dim textstr As String = RichtextboxEx1.Text

        If indexstr > 0 And indexstr <= textstr.Length Then
            Dim startstr As Integer = 0
            Dim endstr As Integer = 0
            Dim jj As Integer
            ' Scans right for the first space or line feed. Mid is 1-based, so Mid(textstr, jj +
            ' 1, 1) is the zero-based character jj, and endstr becomes the 1-based position of
            ' that delimiter. A token with no delimiter after it leaves endstr at 0 and is
            ' ignored.
            For jj = indexstr + 1 To textstr.Length - 1

                If Mid(textstr, jj + 1, 1) = " " Or Mid(textstr, jj + 1, 1) = vbLf Then
                    endstr = jj + 1
                    Exit For
                End If
            Next

            Dim ii As Integer
            ' Scans left for a space only, leaving startstr as its 1-based position. Example: in
            ' "ab #ss:X1 cd", a click on index 4 gives startstr 3 and endstr 10, so Mid(textstr,
            ' 4, 6) = "#ss:X1".
            For ii = indexstr To 1 Step -1

                If Mid(textstr, ii, 1) = " " Then
                    startstr = ii

                    Exit For
                End If
            Next


            If startstr > 0 And endstr > 0 Then
                ' The line-feed test rejects tokens whose left boundary lies on an earlier line,
                ' because the backward scan does not stop at line feeds.
                If InStr(Mid(textstr, startstr + 1, endstr - startstr - 1), "#ss:") > 0 And InStr(Mid(textstr, startstr + 1, endstr - startstr - 1), vbLf) = 0 Then
                    nowclicktext = Mid(textstr, startstr + 1, endstr - startstr - 1)
                    Dim index1 As Integer = InStr(nowclicktext, "#ss:", CompareMethod.Text)
                    ' Drops anything before the tag, so "ab#ss:X" is kept as "#ss:X".
                    nowclicktext = Mid(nowclicktext, index1, nowclicktext.Length - index1 + 1)

                    Debug.WriteLine(nowclicktext)
                    RichtextboxEx1.Cursor = Cursors.Hand


                    
                ElseIf InStr(Mid(textstr, startstr + 1, endstr - startstr - 1), "#fd:") > 0 And InStr(Mid(textstr, startstr + 1, endstr - startstr - 1), vbLf) = 0 Then
                    nowclicktext = Mid(textstr, startstr + 1, endstr - startstr - 1)
                    Dim index1 As Integer = InStr(nowclicktext, "#fd:", CompareMethod.Text)
                    nowclicktext = Mid(nowclicktext, index1, nowclicktext.Length - index1 + 1)

                    Debug.WriteLine(nowclicktext)

                ElseIf InStr(Mid(textstr, startstr + 1, endstr - startstr - 1), "#cmd:") > 0 And InStr(Mid(textstr, startstr + 1, endstr - startstr - 1), vbLf) = 0 Then
                    nowclicktext = Mid(textstr, startstr + 1, endstr - startstr - 1)
                    Dim index1 As Integer = InStr(nowclicktext, "#cmd:", CompareMethod.Text)
                    nowclicktext = Mid(nowclicktext, index1, nowclicktext.Length - index1 + 1)

                    ' Takes the piece after the first "#" and strips "cmd:", so "#cmd:AV" becomes
                    ' "AV".
                    Dim strcmd As String = Replace(Split(nowclicktext, "#")(1), "cmd:", "")

                    ' Moves the caret to the end of the text before ReplaceTrg and sending the
                    ' command. Exit Sub then skips hiding the panel and the tooltip refresh.
                    RichtextboxEx1.SelectionStart = RichtextboxEx1.TextLength
                    ReplaceTrg(RichtextboxEx1, strcmd)
                    startsocket.sendcmd(strcmd, 0)

                    Debug.WriteLine(nowclicktext)
                    Exit Sub
                Else
                    nowclicktext = ""
                    RichtextboxEx1.Cursor = Cursors.Arrow
                End If
            Else

                nowclicktext = ""
                RichtextboxEx1.Cursor = Cursors.Arrow
            End If
        End If
        Panel2.Visible = False


        ' Runs on a pool thread so the click handler returns first; startshowtooltip then uses
        ' Invoke to get back onto the UI thread.
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf startshowtooltip, sender)

    End Sub

    Private Sub RichtextboxEx1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichtextboxEx1.MouseDoubleClick


    End Sub


    Private Sub RichtextboxEx1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichtextboxEx1.MouseDown
        GetCaretPos(nowcursorpoint)

    End Sub

    Private Sub RichtextboxEx1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichtextboxEx1.MouseHover

    End Sub


    Private Sub RichtextboxEx1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichtextboxEx1.MouseMove

        ' MousePosition is read late-bound through sender and is in screen coordinates; any change
        ' on either axis triggers a rescan. The old position is stored only after the scan.
        If Math.Abs(sender.MousePosition.X - oldmousex) > 0 Or Math.Abs(sender.MousePosition.Y - oldmousey) > 0 Then
            Dim textstr As String = RichtextboxEx1.Text
            Dim indexstr As Integer = RichtextboxEx1.GetCharIndexFromPosition(e.Location)


            If indexstr > 0 And indexstr <= textstr.Length Then
                Dim startstr As Integer = 0
                Dim endstr As Integer = 0
                Dim jj As Integer
                For jj = indexstr + 1 To textstr.Length - 1

                    If Mid(textstr, jj + 1, 1) = " " Or Mid(textstr, jj + 1, 1) = vbLf Then
                        endstr = jj + 1
                        Exit For
                    End If
                Next

                Dim ii As Integer
                For ii = indexstr To 1 Step -1

                    If Mid(textstr, ii, 1) = " " Then
                        startstr = ii
                        Exit For
                    End If
                Next


                If startstr > 0 And endstr > 0 Then
                    If InStr(Mid(textstr, startstr + 1, endstr - startstr - 1), "#ss:") > 0 And InStr(Mid(textstr, startstr + 1, endstr - startstr - 1), vbLf) = 0 Then
                        nowclicktext = Mid(textstr, startstr + 1, endstr - startstr - 1)
                        Dim index1 As Integer = InStr(nowclicktext, "#ss:", CompareMethod.Text)
                        nowclicktext = Mid(nowclicktext, index1, nowclicktext.Length - index1 + 1)
                        RichtextboxEx1.Cursor = Cursors.Hand
                    ElseIf InStr(Mid(textstr, startstr + 1, endstr - startstr - 1), "#fd:") > 0 And InStr(Mid(textstr, startstr + 1, endstr - startstr - 1), vbLf) = 0 Then
                        nowclicktext = Mid(textstr, startstr + 1, endstr - startstr - 1)
                        Dim index1 As Integer = InStr(nowclicktext, "#fd:", CompareMethod.Text)
                        nowclicktext = Mid(nowclicktext, index1, nowclicktext.Length - index1 + 1)
                        RichtextboxEx1.Cursor = Cursors.Hand

                    ElseIf InStr(Mid(textstr, startstr + 1, endstr - startstr - 1), "#cmd:") > 0 And InStr(Mid(textstr, startstr + 1, endstr - startstr - 1), vbLf) = 0 Then
                        nowclicktext = Mid(textstr, startstr + 1, endstr - startstr - 1)
                        Dim index1 As Integer = InStr(nowclicktext, "#cmd:", CompareMethod.Text)
                        nowclicktext = Mid(nowclicktext, index1, nowclicktext.Length - index1 + 1)
                        RichtextboxEx1.Cursor = Cursors.Hand
                    Else
                        nowclicktext = ""
                        RichtextboxEx1.Cursor = Cursors.Arrow
                    End If
                Else

                    nowclicktext = ""
                    RichtextboxEx1.Cursor = Cursors.Arrow
                End If


            End If
            oldmousex = sender.MousePosition.X
            oldmousey = sender.MousePosition.Y
        End If


    End Sub

    Private Sub startshowtooltip(ByVal sender As Object)

        ' Blocks the pool thread until the delegate has run on the form's UI thread, because the
        ' panel controls can only be touched there.
        Me.Invoke(New showtool(AddressOf showtooltip_efly), New Object() {sender})

    End Sub

    Private Sub showtooltip(ByVal sender As Object)

        ' Uses the cursor that the click and move handlers set, so the hand cursor marks a pointer
        ' over a recognised token.
        If System.Windows.Forms.Cursor.Current = Cursors.Hand Then
            If nowclicktext <> oldclicktext And nowclicktext <> "" Then
                ' Puts the panel 40 pixels above and 10 pixels left of the pointer, converted from
                ' screen coordinates by subtracting the form and tab control offsets.
                Panel2.Top = Windows.Forms.Control.MousePosition.Y - Me.Top - TabControl1.Top - 40
                Panel2.Left = Windows.Forms.Control.MousePosition.X - Me.Left - 10


                PictureBox1.Visible = True
                tiptext.BackColor = Color.White
                Panel2.Visible = True
                tiptext.Text = ""
                oldclicktext = nowclicktext
                ' The lookup runs only when the token differs from the one last shown; later calls
                ' for the same token reuse nowpolicystr.
                nowpolicystr = GetPolicy(nowclicktext)
            End If


            Dim nowtext As String = ""
            ' Only tokens containing "PNR:" get the label text and hide Button10; for the others
            ' the label stays empty and Button10 is shown.
            If InStr(nowclicktext, "PNR:") = 0 Then
                nowtext = ""
                Button10.Visible = True
            Else
                Button10.Visible = False
                nowtext = " 获取扣率"
            End If

            If nowpolicystr <> "" Then
                ' Expects at least three "/"-separated parts. In the first part the first two
                ' characters are dropped, and the second and third parts carry "#"-separated
                ' values.
                Dim partstr() As String = Split(nowpolicystr, "/")
                Dim dwstr As String = Strings.Right(partstr(0), partstr(0).Length - 2)
                Dim gjzfdlstr As String = ""
                Dim gjzf_qcstr As String = ""
                Dim gjzf_hcstr As String = ""

                ' A value holding "^" is split into two values, one for each line of output, and
                ' each gets a "%" suffix; otherwise it becomes the single combined value.
                If partstr(1).Length > 2 Then
                    If InStr(Split(partstr(1), "#")(1), "^") > 0 Then

                        Dim zfstr() As String = Split(Split(partstr(1), "#")(1), "^")
                        gjzf_qcstr = zfstr(0) & "%"
                        gjzf_hcstr = zfstr(1) & "%"
                    Else
                        gjzfdlstr &= Split(partstr(1), "#")(1) & "%"
                    End If
                End If

                If partstr(2).Length > 2 Then
                    If InStr(Split(partstr(2), "#")(1), "^") = 0 Then

                        ' A positive first value is added as "+n%", or replaces the running value
                        ' when that is empty or "0.00%". Failing that, the second value is
                        ' appended without "%". Example: "3.00%" plus "Y#0#-5" gives "3.00%-5",
                        ' because a negative value supplies its own sign.
                        If Val(Split(partstr(2), "#")(1)) > 0 Then

                            If gjzfdlstr <> "" And gjzfdlstr <> "0.00%" Then
                                gjzfdlstr &= "+" & Split(partstr(2), "#")(1) & "%"
                            Else
                                gjzfdlstr = Split(partstr(2), "#")(1) & "%"
                            End If

                        ElseIf Val(Split(partstr(2), "#")(2)) > 0 Then
                            gjzfdlstr &= "+" & Split(partstr(2), "#")(2)
                        ElseIf Val(Split(partstr(2), "#")(2)) < 0 Then
                            gjzfdlstr &= Split(partstr(2), "#")(2)
                        End If
                    Else
                        ' Both the first and second values are "^" pairs; element 0 updates the
                        ' first line and element 1 the second, by the same rules as the
                        ' single-value case.
                        Dim filtersplit() As String = Split(Split(partstr(2), "#")(1), "^")
                        Dim filtersplit1() As String = Split(Split(partstr(2), "#")(2), "^")
                        If Val(filtersplit(0)) > 0 Then
                            If gjzf_qcstr <> "" And gjzf_qcstr <> "0.00%" Then
                                gjzf_qcstr &= "+" & filtersplit(0) & "%"
                            Else
                                gjzf_qcstr = filtersplit(0) & "%"
                               
                            End If
                        ElseIf Val(filtersplit1(0)) > 0 Then
                            gjzf_qcstr &= "+" & filtersplit1(0)
                        ElseIf Val(filtersplit1(0)) < 0 Then
                            gjzf_qcstr &= filtersplit1(0)
                        End If

                        If Val(filtersplit(1)) > 0 Then
                            If gjzf_hcstr <> "" And gjzf_hcstr <> "0.00%" Then
                                gjzf_hcstr &= "+" & filtersplit(1) & "%"
                            Else
                                gjzf_hcstr = filtersplit(1) & "%"
                            End If
                        ElseIf Val(filtersplit1(1)) > 0 Then
                            gjzf_hcstr &= "+" & filtersplit1(1)
                        ElseIf Val(filtersplit1(1)) < 0 Then
                            gjzf_hcstr &= filtersplit1(1)
                        End If
                        ' Replaces the combined value with two labelled lines built from the two
                        ' accumulated values.
                        gjzfdlstr = "去程:" & gjzf_qcstr & vbCrLf & " 回程:" & gjzf_hcstr
                    End If

                End If

                PictureBox1.Visible = False

                tiptext.BackColor = Color.FromArgb(255, 255, 216)

                Panel2.Top = Windows.Forms.Control.MousePosition.Y - Me.Top - TabControl1.Top - 40
                Panel2.Left = Windows.Forms.Control.MousePosition.X - Me.Left - 10

                tiptext.Text = nowtext & vbCrLf & vbCrLf & " 舱位:" & dwstr & vbCrLf & vbCrLf & " 同行扣率(参考):" & vbCrLf & " " & gjzfdlstr
                Panel2.Visible = True

            Else
                ' When the lookup gave nothing, the label for "PNR:" tokens changes to a
                ' not-available message; other tokens show an empty panel.
                If nowtext = " 获取扣率" Then
                    nowtext = " 暂时无法获得扣率"
                End If


                PictureBox1.Visible = False

                tiptext.BackColor = Color.FromArgb(255, 255, 216)

                Panel2.Top = Windows.Forms.Control.MousePosition.Y - Me.Top - TabControl1.Top - 40
                Panel2.Left = Windows.Forms.Control.MousePosition.X - Me.Left - 10
                tiptext.Text = nowtext

                Panel2.Visible = True

            End If
        Else

            ' Applies the same offsets as the placement, so this tests whether the pointer has
            ' moved left of or above the point where the panel was anchored, or past its width or
            ' height. Example: anchored at screen x 500 with width 200, it hides when x < 500 or x
            ' > 700.
            If Windows.Forms.Control.MousePosition.X - 10 < Me.Left + Panel2.Left Or Windows.Forms.Control.MousePosition.X - 10 > Me.Left + Panel2.Left + Panel2.Width Or Windows.Forms.Control.MousePosition.Y - TabControl1.Top - 40 < Me.Top + Panel2.Top Or Windows.Forms.Control.MousePosition.Y - TabControl1.Top - 40 > Me.Top + Panel2.Top + Panel2.Height Then
                Panel2.Visible = False

                tiptext.Text = ""
            End If

        End If


    End Sub


End Class
