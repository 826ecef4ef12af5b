' Parses reply text in three ways: into a list of passenger names, into identity numbers stored in
' the iddata table and the idinfo.dat file, and into colored availability text with hidden data
' attached. GetPassName must run on a booking display before UpdateIDinfo. A FOID entry names its
' owner by a 1-based passenger number that indexes passengerlist, and entries whose number falls
' outside that list are dropped. update_av_info_old builds its output in a separate RichtextboxEx
' and pastes the finished RTF into the target box. It falls back to plain text when the message
' has none of its markers or when any step throws.
Imports System.IO
Partial Public Class MainWin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds names in booking order, so entry n-1 is passenger n. GetPassName clears and refills
    ''' it, and the FOID branch of UpdateIDinfo reads owners from it by that number.
    ''' </summary>
    Dim passengerlist As New ArrayList

    ''' <summary>
    ''' Takes the block from the first "1." up to the earlier of the ".  " and ". *" markers, or up
    ''' to "/T " when neither exists. It leaves passengerlist empty when there is no "1." or no end
    ''' marker. nowcarrier is read from the two characters starting three places after a dot marker,
    ''' and only when one of those markers exists.
    ''' </summary>
    Private Sub GetPassName(ByVal result As String)
        passengerlist.Clear()
        If InStr(result, "1.") > 0 Then
            Dim i As Integer = InStr(result, "1.")
            Dim iend As Integer = InStr(result, ".  ")
            Dim iend1 As Integer = InStr(result, ". *")
            ' And binds tighter than Or, so ". *" wins when it comes first or is the only one.
            ' With ".  " at 40 and ". *" at 25, iend becomes 25.
            If iend > iend1 And iend1 > 0 Or iend1 > 0 And iend = 0 Then
                iend = iend1
            End If
            If iend > 0 Then
                nowcarrier = Mid(result, iend + 3, 2)
            End If
            ' The "/T " fallback is used only when both dot markers are missing, and then
            ' nowcarrier keeps whatever value it already had.
            If iend = 0 And iend1 = 0 Then
                iend = InStr(result, "/T ")
                If iend = 0 Then
                    Exit Sub
                End If
            End If
            ' Cuts the block back to the last carriage return before the marker, so the line
            ' holding the marker is left out. With none after the first name, the block runs up to
            ' the marker.
            If InStrRev(result, vbCr, iend) > i Then iend = InStrRev(result, vbCr, iend)
            ' Mid is 1-based, so the block runs from the "1" up to, but not including, position
            ' iend.
            Dim part As String = Mid(result, i, iend - i)
            Dim array() As String
            ' Splitting on "." leaves the leading "1" in array(0). Each later segment is a name
            ' followed by the next passenger's number, so "1.AA/B 2.CC/D" gives "AA/B 2" first;
            ' the last one, "CC/D", may be a name alone.
            array = Split(part, ".")
            For j As Integer = 1 To array.Length - 1
                ' Split with no delimiter breaks on single spaces, so two adjacent spaces give an
                ' empty token and raise the count. One or two tokens, as in "AA/B 2", add the
                ' first token. Otherwise "AA BB/C 3" adds "AA BB/C", the first two tokens
                ' rejoined.
                If Split(array(j)).Length <= 2 Then

                    passengerlist.Add(Split(array(j))(0))
                ElseIf isrtpnr Then
                    If Split(array(j)).Length <= 4 Then


                        passengerlist.Add(Split(array(j))(0))
                    ElseIf Split(array(j)).Length = 5 Then

                        passengerlist.Add(Split(array(j))(0) & " " & Split(array(j))(1))
                    End If
                Else

                    passengerlist.Add(Split(array(j))(0) & " " & Split(array(j))(1))
                End If


            Next
        End If
    End Sub

    ''' <summary>
    ''' Scans each carriage-return line for SSR FOID or DOCS entries. Each identity number not yet
    ''' in the first table of iddata is added as a row with a name, and the same pair is appended to
    ''' idinfo.dat as "name=number". FOID names come from passengerlist, while DOCS names are cut
    ''' from the number itself.
    ''' </summary>
    Private Sub UpdateIDinfo(ByVal cmdstr As String)
        ' Uppercasing first lets the binary InStrRev search for "/P" match input typed in
        ' lowercase. The other searches already compare as text.
        cmdstr = UCase(cmdstr)
        Dim buff() As String = Split(cmdstr, vbCr)
        Dim idnumber As String = ""
        Dim hkpos As Integer = 0
        Dim hksplit As Integer = 1
        Dim passengerpos As Integer = 0
        Dim idinfo As String = Application.StartupPath & "\idinfo.dat"
        ' The file opens in append mode, so lines from earlier calls stay. The Finally closes it
        ' even when a line throws.
        Dim SW As StreamWriter = New StreamWriter(idinfo, True)
        Try
        For i As Integer = 0 To buff.Length - 1
            ' Every SSR line resets the per-line values, so a line never inherits a number or
            ' passenger from the line before it.
            If InStr(buff(i), "ssr ", CompareMethod.Text) > 0 Or InStr(buff(i), "ssr:", CompareMethod.Text) > 0 Then
                idnumber = ""
                hkpos = 0
                hksplit = 0
                passengerpos = 0
                '* find dox first 
                If InStr(buff(i), "ssr foid", CompareMethod.Text) > 0 Or InStr(buff(i), "ssr:foid", CompareMethod.Text) > 0 Then
                    hkpos = InStr(buff(i), "hk/", CompareMethod.Text)
                    ' Searches for the next "/" starting just after "hk/". For "...HK/X123/P2" the
                    ' number is "X123" and the passenger is 2. Without "hk/", hkpos is 0 and the
                    ' search starts at position 3.
                    hksplit = InStr(hkpos + 3, buff(i), "/")
                    If hksplit > 0 Then
                        '* there is a splitter if fqtv related informatin behind id number
                        idnumber = Mid(buff(i), hkpos + 3, hksplit - hkpos - 3)
                        ' Reads the number after the last "/P", so "/P2" gives passenger 2,
                        ' also when other data comes between the number and it.
                        passengerpos = Val(Mid(buff(i), InStrRev(buff(i), "/P") + 2))

                    Else
                        '* no splitter for fqtv 
                        idnumber = Strings.Right(buff(i), buff(i).Length - hkpos - 2)
                        ' With no later "/", the number is everything after "hk/", since the count
                        ' length-hkpos-2 skips the three characters from hkpos. The owner is then
                        ' taken to be passenger 1.
                        passengerpos = 1

                    End If

                    ' Numbers already in the table are neither added nor written again, nor those
                    ' of a passenger not in passengerlist. Quotes are doubled so a quote in the
                    ' number cannot break the filter expression.
                    If iddata.Tables(0).Select("身份证='" & idnumber.Replace("'", "''") & "'").Count = 0 And idnumber <> "" And passengerpos >= 1 And passengerpos <= passengerlist.Count Then
                        Dim itemrow As DataRow = iddata.Tables(0).NewRow
                        itemrow.Item(0) = passengerlist(passengerpos - 1)
                        itemrow.Item(1) = idnumber
                        iddata.Tables(0).Rows.Add(itemrow)
                        ' The row goes into the table before the file line. Each line is flushed
                        ' at once, so the file already holds it if a later line throws.
                        SW.WriteLine(passengerlist(passengerpos - 1) & "=" & idnumber)
                        SW.Flush()
                    End If

                ElseIf InStr(buff(i), "ssr docs", CompareMethod.Text) > 0 Or InStr(buff(i), "ssr:docs", CompareMethod.Text) > 0 Then
                    ' "/H/P" is preferred as the end marker; only when it is absent does the first
                    ' "/P" mark the end.
                    hkpos = InStr(buff(i), "HK1", CompareMethod.Text)
                    hksplit = InStr(buff(i), "/H/P", CompareMethod.Text)
                    If hksplit = 0 Then

                        hksplit = InStr(buff(i), "/P", CompareMethod.Text)

                    End If

                    ' The number here runs from "HK1" up to "/H/P" or "/P", so it includes "HK1"
                    ' itself. A line without either stays unrecorded.
                    If hkpos > 0 And hksplit > hkpos Then idnumber = Mid(buff(i), hkpos, hksplit - hkpos)

                    If iddata.Tables(0).Select("身份证='" & idnumber.Replace("'", "''") & "'").Count = 0 And idnumber <> "" Then
                        ' The name is the last two "/"-separated fields of the number joined with
                        ' "/", so "HK1/X/Y/AA/B" gives "AA/B". A number with no "/" gives index
                        ' -1, and that exception leaves the method once Finally has closed the
                        ' file.
                        Dim name As String = Split(idnumber, "/")(Split(idnumber, "/").Length - 2) & "/" & Split(idnumber, "/")(Split(idnumber, "/").Length - 1)
                        Dim itemrow As DataRow = iddata.Tables(0).NewRow
                        itemrow.Item(0) = name
                        itemrow.Item(1) = idnumber
                        iddata.Tables(0).Rows.Add(itemrow)
                        SW.WriteLine(name & "=" & idnumber)
                        SW.Flush()

                    End If


                End If
            End If
        Next
        Finally
            SW.Close()
        End Try
        SW = Nothing


    End Sub
    Private Sub linke( _
    ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.LinkClickedEventArgs _
    )
    End Sub
    ''' <summary>
    ''' Renders one message into rc and returns the text length of the box it was built in. Messages
    ''' containing "#", "!", "DS*", "'" or "^" are laid out line by line as availability. Other
    ''' messages, and any message whose layout throws, are pasted as plain text in the configured
    ''' font and color.
    ''' </summary>
    Private Function update_av_info_old(ByVal rc As RichtextboxEx, ByVal messagereceive As String) As Integer


        Try

            Dim messagelength As Integer = rc.TextLength
            Dim k As Integer = 0
            ' Composing in a separate box lets selections and colors change freely before the
            ' result reaches rc as one RTF paste.
            Dim singleav As RichtextboxEx = New Global.RalleRex.RichtextboxEx
            Debug.WriteLine("_cabinbcolor" & _cabinBcolor)
            If InStr(messagereceive, "#") = 0 And InStr(messagereceive, "!") = 0 And InStr(messagereceive, "DS*") = 0 And InStr(messagereceive, "'") = 0 And InStr(messagereceive, "^") = 0 Then
                'non avstyle do nothing
            Else
                singleav.Font = New Font(nowfont, Val(_fontsize))
                singleav.LanguageOption = RichTextBoxLanguageOptions.UIFonts
                Dim avsplit() As String = Split(messagereceive, vbCrLf)
                Dim flightdate As String = ""
                Dim flightnumber As String = ""
                Dim flightspace As String = ""
                Dim classstattus As String = ""
                Dim nonstop As Boolean = False
                For j As Integer = 0 To UBound(avsplit)
                    singleav.SelectionStart = singleav.TextLength()
                    ' pos ends up one column before the first cabin cell. "#" or "!" found at p
                    ' gives p+1, and "DS*" or "TY*" at p gives p+3. A blank or "    * " in columns
                    ' 11-16 gives 16. Finding nothing gives 3 and marks a date line unless the
                    ' line starts with ">".
                    Dim pos As Integer = InStr(avsplit(j), "#")
                    Dim isdateline As Boolean = False
                    If pos = 0 Then
                        pos = InStr(avsplit(j), "!")
                    End If
                    If pos = 0 Then
                        pos = InStr(avsplit(j), "DS*")
                        If pos = 0 Then
                            pos = InStr(avsplit(j), "TY*")
                        End If

                        If pos = 0 Then
                            If Mid(avsplit(j), 11, 6) = "      " Or Mid(avsplit(j), 11, 6) = "    * " Then

                                pos = 13
                            End If

                        End If
                        pos = pos + 2
                        If pos = 2 And Mid(avsplit(j), 1, 1) <> ">" Then
                            isdateline = True
                        End If
                    End If
                    pos = pos + 1
                    Dim fullline As String = ""
                    ' A flight line starts with a digit and is not a date line. Its first four
                    ' characters are copied unchanged, and columns 5-10, trimmed, give the flight
                    ' number.
                    If Not isdateline And IsNumeric(Mid(avsplit(j), 1, 1)) And pos <> 0 Then
                        singleav.SelectionStart = singleav.TextLength
                        singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
                        flightnumber = Trim(Mid(avsplit(j), 5, 6))
                        singleav.AppendText(Strings.Left(avsplit(j), 4))
                        ' When pos is below 20, the seat and status fields are read relative to
                        ' pos, so pos 16 reads columns 48 and 55. Otherwise they come from fixed
                        ' columns 13 and 20.
                        If pos < 20 Then
                            flightspace = Mid(avsplit(j), pos + 32, 6)
                            classstattus = Mid(avsplit(j), pos + 39, 4)
                        Else
                            flightspace = Mid(avsplit(j), 13, 6)
                            classstattus = Mid(avsplit(j), 20, 4)
                        End If
                        singleav.SelectionStart = singleav.TextLength
                        singleav.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                        singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_cabinAcolor))

                        ' The visible flight number is followed by RTF hidden text (\v ... \v0)
                        ' holding "fd:number*date*seat*status#". The date is the one taken from
                        ' the last date line above.
                        fullline = "fd:" & flightnumber & "*" & flightdate & "*" & flightspace & "*" & classstattus & "#"
                        ' Both branches insert the same RTF. Numbers shorter than six characters
                        ' are then padded with spaces so the columns after them stay aligned.
                        If flightnumber.Length = 6 Then
                            singleav.SelectedRtf = "{\rtf1\ansi " & flightnumber & "\v #" & fullline & "\v0}"
                        Else
                            singleav.SelectedRtf = "{\rtf1\ansi " & flightnumber & "\v #" & fullline & "\v0}"
                            singleav.AppendText(Space(6 - flightnumber.Length))
                        End If
                        singleav.SelectionStart = singleav.TextLength()
                        singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
                        singleav.SelectionFont = New Font(nowfont, Val(_fontsize))

                        ' Copies the columns before the cells: six characters from column 11, or
                        ' from column 11 up to pos when pos is 20 or more.
                        If pos < 20 Then
                            singleav.AppendText(Mid(avsplit(j), 11, 6))
                        Else

                            singleav.AppendText(Mid(avsplit(j), 11, pos - 10))
                        End If

                        fullline = ""

                        ' k also grows by 2 inside the body, so each pass moves three columns and
                        ' reads one two-character cell. For pos 16, k takes 17, 20, ... 44, which
                        ' is ten cells, and leaves the loop at 47.
                        For k = pos + 1 To pos + 30
                            ' A cell whose second character is a digit 1-9 or "A" gets cabinA
                            ' color. Any other non-blank cell, including one ending in 0, gets
                            ' cabinB color. Both kinds are underlined and carry hidden
                            ' "ss:number*class*date*seat*status#", with the cell's first character
                            ' as the class. Blank cells are copied as three plain characters.
                            If Val(Mid(avsplit(j), k + 1, 1)) > 0 Or Mid(avsplit(j), k + 1, 1) = "A" Then
                                singleav.SelectionStart = singleav.TextLength()
                                singleav.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                                singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_cabinAcolor))
                                fullline = "ss:" & flightnumber & "*" & Mid(avsplit(j), k, 1) & "*" & flightdate & "*" & flightspace & "*" & classstattus & "#"
                                singleav.SelectedRtf = "{\rtf1\ansi " & Mid(avsplit(j), k, 2) & "\v #" & fullline & "\v0}"
                                singleav.SelectionStart = singleav.TextLength()
                                singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
                                singleav.SelectionFont = New Font(nowfont, Val(_fontsize))
                                ' A space stands in for the separator column, so every cell still
                                ' takes three columns.
                                singleav.AppendText(" ")
                            Else
                                If Mid(avsplit(j), k, 2) <> "  " Then
                                    singleav.SelectionStart = singleav.TextLength()

                                    singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_cabinBcolor))
                                    singleav.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                                    fullline = "ss:" & flightnumber & "*" & Mid(avsplit(j), k, 1) & "*" & flightdate & "*" & flightspace & "*" & classstattus & "#"
                                    singleav.SelectedRtf = "{\rtf1\ansi " & Mid(avsplit(j), k, 2) & "\v #" & fullline & "\v0}"
                                    singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
                                    singleav.SelectionFont = New Font(nowfont, Val(_fontsize))
                                    singleav.AppendText(" ")
                                Else
                                    singleav.SelectionStart = singleav.TextLength()
                                    singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
                                    singleav.SelectionFont = New Font(nowfont, Val(_fontsize))
                                    singleav.AppendText((Mid(avsplit(j), k, 3)))
                                End If
                            End If
                            k = k + 2
                        Next

                        singleav.SelectionStart = singleav.TextLength()
                        singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
                        singleav.SelectionFont = New Font(nowfont, Val(_fontsize))
                        ' Anything from column k onward is copied after the cells, otherwise just
                        ' the line break. Flight lines always end with CrLf, even when they are
                        ' the last line.
                        If k > avsplit(j).Length Then
                            singleav.AppendText(vbCrLf)
                        Else

                            singleav.AppendText(Microsoft.VisualBasic.Right(avsplit(j), avsplit(j).Length - k + 1) & vbCrLf)
                        End If

                    Else
                        ' Lines starting with ">" reuse the number, date, seat and status of the
                        ' flight above. The first 16 columns are copied, seventeen cells are read
                        ' at 17, 20, ... 65, and then the line's last 12 characters are appended.
                        If Mid(avsplit(j), 1, 1) = ">" Then
                            singleav.SelectionStart = singleav.TextLength()

                            singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
                            singleav.AppendText(Strings.Left(avsplit(j), 16))
                            For k = 17 To 66
                                If Val(Mid(avsplit(j), k + 1, 1)) > 0 Or Mid(avsplit(j), k + 1, 1) = "A" Then
                                    singleav.SelectionStart = singleav.TextLength()
                                    singleav.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                                    singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_cabinAcolor))
                                    fullline = "ss:" & flightnumber & "*" & Mid(avsplit(j), k, 1) & "*" & flightdate & "*" & flightspace & "*" & classstattus & "#"
                                    singleav.SelectedRtf = "{\rtf1\ansi " & Mid(avsplit(j), k, 2) & "\v #" & fullline & "\v0}"
                                    singleav.SelectionStart = singleav.TextLength()
                                    singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
                                    singleav.SelectionFont = New Font(nowfont, Val(_fontsize))
                                    singleav.AppendText(" ")
                                Else
                                    If Mid(avsplit(j), k, 2) <> "  " Then
                                        singleav.SelectionStart = singleav.TextLength()

                                        singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_cabinBcolor))
                                        singleav.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                                        fullline = "ss:" & flightnumber & "*" & Mid(avsplit(j), k, 1) & "*" & flightdate & "*" & flightspace & "*" & classstattus & "#"
                                        singleav.SelectedRtf = "{\rtf1\ansi " & Mid(avsplit(j), k, 2) & "\v #" & fullline & "\v0}"
                                        singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
                                        singleav.SelectionFont = New Font(nowfont, Val(_fontsize))
                                        singleav.AppendText(" ")
                                    Else
                                        singleav.SelectionStart = singleav.TextLength()
                                        singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
                                        singleav.SelectionFont = New Font(nowfont, Val(_fontsize))
                                        singleav.AppendText((Mid(avsplit(j), k, 3)))
                                    End If
                                End If
                                k = k + 2
                            Next
                            singleav.SelectionStart = singleav.TextLength()
                            singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
                            singleav.SelectionFont = New Font(nowfont, Val(_fontsize))
                            singleav.AppendText(Strings.Right(avsplit(j), 12) & vbCrLf)
                        Else
                            ' A date is taken when column 2 is a space and isweek accepts columns
                            ' 9-11 or columns 11-13. The date is then the 5 or 7 characters from
                            ' column 3. flightdate persists, so each following flight uses it
                            ' until the next date line.
                            If (Mid(avsplit(j), 2, 1) = " " And isweek((Mid(avsplit(j), 9, 3))) = True) Then
                                flightdate = Mid(avsplit(j), 3, 5)
                            ElseIf (Mid(avsplit(j), 2, 1) = " " And isweek((Mid(avsplit(j), 11, 3))) = True) Then
                                flightdate = Mid(avsplit(j), 3, 7)
                            End If
                            Debug.WriteLine("flightdate" & flightdate)
                            singleav.SelectionStart = singleav.TextLength()
                            singleav.SelectionColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
                            singleav.SelectionFont = New Font(nowfont, Val(_fontsize))
                            ' Only the message's final line is added without a line break.
                            If j <> UBound(avsplit) Then
                                singleav.AppendText(avsplit(j) & vbCrLf)
                            Else
                                singleav.AppendText(avsplit(j))
                            End If
                        End If

                    End If
                Next
                Debug.WriteLine(singleav.Rtf)
                Dim cnt As Integer = 0
                Dim cnt2 As Integer = 0
                Do
                    ' Colors red the text between each Chr(28) and the next Chr(29), leaving the
                    ' markers themselves unchanged. InStr is 1-based and SelectionStart is
                    ' 0-based, so the selection starts just after Chr(28). With markers at 5 and
                    ' 9, it starts at index 5 with length 3, covering characters 6-8.
                    cnt = InStr(cnt + 1, singleav.Text, Chr(28))
                    If cnt > 0 Then
                        cnt2 = InStr(cnt + 1, singleav.Text, Chr(29))
                        singleav.SelectionStart = cnt
                        ''you must go from left to right when seleting a block
                        If singleav.SelectionStart > cnt Then
                            cnt = cnt - 1
                            singleav.SelectionStart = cnt
                        End If
                        singleav.SelectionLength = cnt2 - cnt - 1
                        singleav.SelectionColor = Color.Red
                    End If
                Loop While cnt > 0

                Dim avcolor As String = ""

                ' Dropping the final paragraph mark keeps the paste from leaving an empty line
                ' after the message in rc.
                avcolor = singleav.Rtf.Replace("\par" & vbCrLf & "}", "}")

                Debug.WriteLine(singleav.Rtf)
                ' Moves the caret to the end of rc so the message is appended there. The plain
                ' path below pastes at rc's current selection instead.
                rc.Select(rc.TextLength, 0)
                rc.SelectedRtf = avcolor

                Return singleav.TextLength
            End If
                Dim rtf As String
                singleav.Font = New Font(nowfont, Val(_fontsize))
                singleav.ForeColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
                singleav.LanguageOption = RichTextBoxLanguageOptions.UIFonts
                singleav.Text = messagereceive
                rtf = singleav.Rtf
                ' Unlike the layout path, the closing paragraph mark here becomes a plain line
                ' break rather than being dropped.
                rtf = rtf.Replace("\par" & vbCrLf & "}", vbCrLf & "}")
            rc.SelectedRtf = rtf
            Return singleav.TextLength
        Catch ex As Exception
            ' Any exception above lands here, and the whole message is pasted again as plain text.
            ' The paragraph replacement then runs over all of rc's RTF, not only the pasted part.
            Dim singleav As RichtextboxEx = New Global.RalleRex.RichtextboxEx
            singleav.Font = New Font(nowfont, Val(_fontsize))
            singleav.ForeColor = System.Drawing.Color.FromArgb(Val(_fontcolor))
            singleav.LanguageOption = RichTextBoxLanguageOptions.UIFonts
            singleav.Text = messagereceive
            rc.SelectedRtf = singleav.Rtf
            rc.Rtf = rc.Rtf.Replace("\par" & vbCrLf & "}", vbCrLf & "}")
            Return singleav.TextLength
        End Try

    End Function






End Class
