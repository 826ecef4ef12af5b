' Formats a host reply into rich text and appends it to a caller's RichtextboxEx. update_av_info
' does all of the work in a scratch RichtextboxEx and then copies that box's RTF across. The reply
' is split into lines and regrouped so that each line starting with a digit owns the non-digit
' lines that follow it. Header groups set date state that later numbered groups read, so the
' groups must be processed in order. In numbered groups the identifier and each non-blank
' two-character cell become underlined colored text, followed by hidden RTF that holds an "fd:" or
' "ss:" command string. Text between Chr(28) and Chr(29) is then colored red, and Update_Lastinfo
' adds a footer of previous/next day and page commands.
Partial Public Class MainWin
    Inherits Form

    ''' <summary>
    ''' Returns the length of the text that was built and inserted, not the new length of rc. A
    ''' reply that contains none of the marker strings takes a plain-text path. Any exception also
    ''' falls back to plain text, and in both cases messagereceive is inserted unchanged apart from
    ''' ReplaceTrg.
    ''' </summary>
    Private Function update_av_info(ByVal rc As RichtextboxEx, ByVal messagereceive As String) As Integer
        Try
            Dim preinfolen As Integer = rc.TextLength
            Dim ic, i As Integer
            ic = 0
            ' Scratch box where all formatting happens, so the caller's box receives a single RTF
            ' insert; both normal paths dispose it at the end.
            Dim rcf As New RichtextboxEx
            Debug.WriteLine("_cabinbcolor" & _cabinBcolor)
            ' The formatted path runs when the reply contains at least one of "#", "!", "DS*", "'"
            ' or "^"; otherwise the Else branch below inserts it as plain text.
            If Not (InStr(messagereceive, "#") = 0 And InStr(messagereceive, "!") = 0 And InStr(messagereceive, "DS*") = 0 And InStr(messagereceive, "'") = 0 And InStr(messagereceive, "^") = 0) Then
                rcf.Font = New Font(nowfont, Val(_fontsize))
                rcf.LanguageOption = RichTextBoxLanguageOptions.UIFonts
                Dim splinfo(), fbcont(), xstr, fdate, Ids, cbinA, cbin_a_d, flightdate, lastfdate, cai_av As String
                Dim akt_ids, lasfxx, cddline As String
                Dim splcont As Integer
                ' Lines are regrouped into fbcont. Index 0 collects the lines before the first
                ' digit-led line, and each digit-led line opens a new slot that also takes the
                ' lines after it. A line gets a trailing vbCrLf only when the next line does not
                ' open a new slot, so no slot ends with a line break. Example: "A","1x","  y","2z"
                ' gives fbcont = {"A", "1x" & vbCrLf & "  y", "2z"}.
                splinfo = Split(messagereceive, vbCrLf)
                xstr = "" : cbinA = "" : flightdate = "" : lasfxx = "" : Ids = "" : fdate = "" : lastfdate = "" : akt_ids = "" : cai_av = "" : cbin_a_d = ""
                splcont = 0
                ReDim fbcont(splcont)
                For i = 0 To UBound(splinfo)
                    If i < UBound(splinfo) Then
                        If IsNumeric(Mid(splinfo(i), 1, 1)) Then
                            splcont = splcont + 1
                            ReDim Preserve fbcont(splcont)
                            If IsNumeric(Mid(splinfo(i + 1), 1, 1)) Then
                                fbcont(splcont) = fbcont(splcont) & splinfo(i)
                            Else
                                fbcont(splcont) = fbcont(splcont) & splinfo(i) & vbCrLf
                            End If
                        Else
                            If IsNumeric(Mid(splinfo(i + 1), 1, 1)) Then
                                fbcont(splcont) = fbcont(splcont) & splinfo(i)
                            Else
                                fbcont(splcont) = fbcont(splcont) & splinfo(i) & vbCrLf
                            End If
                        End If
                    Else
                        ' The final line always opens its own slot, even when it does not start
                        ' with a digit, because there is no next line to test with IsNumeric.
                        splcont = splcont + 1
                        ReDim Preserve fbcont(splcont)
                        fbcont(splcont) = fbcont(splcont) & splinfo(i)
                    End If
                Next
                For i = 0 To UBound(fbcont)
                    ' Per-group fields are cleared here, but flightdate and lastfdate are not.
                    ' Values set by an earlier header group therefore carry into every later
                    ' numbered group and into the footer.
                    xstr = "" : Ids = "" : fdate = "" : cbinA = "" : akt_ids = "" : cai_av = "" : lasfxx = ""
                    rcf.SelectionStart = rcf.TextLength
                    Dim tagx, tagf, tagxf As Integer
                    ' tagx locates where the cell area begins. It uses the earlier of "#" or "!",
                    ' else "DS*", else "TY*", else a fixed column 13 when columns 11-16 are blank
                    ' or "    * ".
                    tagx = InStr(fbcont(i), "#") : tagf = 0 : tagxf = 0
                    If tagx = 0 Then
                        tagx = InStr(fbcont(i), "!")
                    ElseIf InStr(fbcont(i), "!") > 0 And InStr(fbcont(i), "!") < tagx Then
                        tagx = InStr(fbcont(i), "!")
                    End If
                    If tagx = 0 Then
                        tagx = InStr(fbcont(i), "DS*")
                        If tagx = 0 Then
                            tagx = InStr(fbcont(i), "TY*")
                        End If
                        If tagx = 0 Then
                            If Mid(fbcont(i), 11, 6) = "      " Or Mid(fbcont(i), 11, 6) = "    * " Then
                                tagx = 13
                            End If
                        End If
                        ' With no marker at all, tagx becomes 2 here, which sends any group not
                        ' starting with ">" to the header branch at go_next_pag.
                        tagx = tagx + 2
                        If tagx = 2 And Mid(fbcont(i), 1, 1) <> ">" Then GoTo go_next_pag
                    End If
                    ' After this step tagx is the marker position plus 1 for "#" or "!", plus 3
                    ' for "DS*" or "TY*", and 16 in the fixed-column case. Cells are read from
                    ' tagx + 1.
                    tagx = tagx + 1
                    cddline = ""
                    ' Only groups whose first character is a digit are rendered as entries; a
                    ' ">"-led group with no marker still ends up in the Else branch.
                    If IsNumeric(Mid(fbcont(i), 1, 1)) And tagx <> 0 Then
                        rcf.SelectionStart = rcf.TextLength
                        rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                        ' Ids is the identifier in columns 5-10, and xstr is "1" when column 4
                        ' holds "*". The first four columns are copied through unchanged.
                        Ids = Trim(Mid(fbcont(i), 5, 6))
                        xstr = IIf(Trim(Mid(fbcont(i), 4, 1)) = "*", "1", "0")
                        rcf.AppendText(Microsoft.VisualBasic.Left(fbcont(i), 4))
                        ' When tagx is below 20, the date and the 4-character field are read
                        ' relative to the marker; otherwise fixed columns 13 and 20 are used.
                        ' Example: tagx = 16 reads fdate from columns 48-53 and cbin_a_d from
                        ' columns 55-58.
                        If tagx < 20 Then
                            fdate = Mid(fbcont(i), tagx + 32, 6)
                            cbin_a_d = Mid(fbcont(i), tagx + 39, 4)
                        Else
                            fdate = Mid(fbcont(i), 13, 6)
                            cbin_a_d = Mid(fbcont(i), 20, 4)
                        End If
                        ' Looks for a continuation line in the group that starts with four spaces
                        ' or "   *". tagf is the position of its vbCrLf, so tagf + 5 and tagf + 6
                        ' are that line's columns 4 and 5. If column 5 is blank, the next such
                        ' line is used instead.
                        If InStr(fbcont(i), vbCrLf & "    ") > 0 Or InStr(fbcont(i), vbCrLf & "   *") > 0 Then
                            tagf = InStr(fbcont(i), vbCrLf & "    ")
                            If tagf = 0 Then tagf = InStr(fbcont(i), vbCrLf & "   *")
                            If Mid(fbcont(i), tagf + 6, 1) = " " Then
                                Dim blankf As Integer = tagf
                                tagf = InStr(blankf + 1, fbcont(i), vbCrLf & "    ")
                                If tagf = 0 Then tagf = InStr(blankf + 1, fbcont(i), vbCrLf & "   *")
                            End If
                            If tagf > 0 Then
                                ' A continuation line supplies a second identifier and flag, which
                                ' makes every command string below carry a second ";"-separated
                                ' part.
                                akt_ids = Trim(Mid(fbcont(i), tagf + 6, 6))
                                cbinA = IIf(Trim(Mid(fbcont(i), tagf + 5, 1)) = "*", "1", "0")
                                If tagx < 20 Then
                                    ' cai_av joins the last three characters of fdate with three
                                    ' characters taken from the continuation line. If a "+"
                                    ' appears at the checked column, lasfxx is flightdate
                                    ' converted through anadate and DateValue, shifted by the
                                    ' single digit after the "+", and passed to enadate; otherwise
                                    ' it is flightdate as is.
                                    cai_av = Microsoft.VisualBasic.Right(fdate, 3) & Mid(fbcont(i), tagf + 52, 3)
                                    If Mid(fbcont(i), tagf + 60, 1) = "+" Then
                                        lasfxx = enadate(DateValue(anadate(flightdate, True)).AddDays(Val(Mid(fbcont(i), tagf + 61, 1))))
                                    Else
                                        lasfxx = flightdate
                                    End If
                                Else
                                    cai_av = Microsoft.VisualBasic.Right(fdate, 3) & Mid(fbcont(i), tagf + 17, 3)
                                    If Mid(fbcont(i), tagf + 25, 1) = "+" Then
                                        lasfxx = enadate(DateValue(anadate(flightdate, True)).AddDays(Val(Mid(fbcont(i), tagf + 26, 1))))
                                    Else
                                        lasfxx = flightdate
                                    End If
                                End If
                            End If
                        End If
                        rcf.SelectionStart = rcf.TextLength
                        ' The identifier is written underlined in _cabinAcolor and followed by
                        ' hidden RTF (\v ... \v0) holding "#" plus the command, so only the
                        ' identifier is visible. Backslashes are removed from the command so that
                        ' it cannot end or alter the RTF group.
                        rcf.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                        rcf.SelectionColor = Color.FromArgb(Val(_cabinAcolor))
                        If akt_ids = "" Then
                            ' Example: with Ids "X1", flightdate "D1", fdate "D2" and cbin_a_d
                            ' "C", and no continuation line, the hidden command is
                            ' "fd:X1*D1*D2*C#".
                            cddline = "fd:" & Ids & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "#"
                        Else
                            cddline = "fd:" & Ids & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & ";fd:" & akt_ids & "*" & lasfxx & "*" & cai_av & "*" & cbin_a_d & "#"
                        End If
                        ' Both branches insert the same RTF. Identifiers shorter than six
                        ' characters are then padded with spaces so the columns that follow stay
                        ' aligned.
                        If Ids.Length = 6 Then
                            rcf.SelectedRtf = "{\rtf1\ansi " & Ids & "\v #" & Replace(cddline, "\", "") & "\v0}"
                        Else
                            rcf.SelectedRtf = "{\rtf1\ansi " & Ids & "\v #" & Replace(cddline, "\", "") & "\v0}"
                            rcf.AppendText(Space(6 - Ids.Length))
                        End If
                        rcf.SelectionStart = rcf.TextLength
                        rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                        rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                        ' Copies the text between the identifier and the cells: columns 11-16 when
                        ' tagx < 20, otherwise columns 11 through tagx.
                        If tagx < 20 Then
                            rcf.AppendText(Mid(fbcont(i), 11, 6))
                        Else
                            rcf.AppendText(Mid(fbcont(i), 11, tagx - 10))
                        End If
                        cddline = ""
                        ' Scans ten 3-column cells starting at tagx + 1; the loop step plus ic =
                        ' ic + 2 advances 3 per cell, and the loop leaves ic = tagx + 31. A cell
                        ' whose second character is a nonzero digit or "A" gets _cabinAcolor, and
                        ' any other non-blank cell gets _cabinBcolor. A blank cell is copied as
                        ' its three raw characters. Example: "Y5" and "YA" use _cabinAcolor, while
                        ' "Y0" and "YL" use _cabinBcolor because Val gives 0.
                        For ic = tagx + 1 To tagx + 30
                            If Val(Mid(fbcont(i), ic + 1, 1)) > 0 Or Mid(fbcont(i), ic + 1, 1) = "A" Then
                                rcf.SelectionStart = rcf.TextLength
                                rcf.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                                rcf.SelectionColor = Color.FromArgb(Val(_cabinAcolor))
                                If akt_ids = "" Then
                                    ' The command carries the cell's first character, the dates,
                                    ' cbin_a_d and xstr. With a continuation line, a second "ss:"
                                    ' part repeats that character with akt_ids, lasfxx, cai_av and
                                    ' cbinA.
                                    cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & "#"
                                Else
                                    cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & ";ss:" & akt_ids & "*" & Mid(fbcont(i), ic, 1) & "*" & lasfxx & "*" & cai_av & "*" & cbin_a_d & "*" & cbinA & "#"
                                End If
                                ' Only the two cell characters are visible, and the separator
                                ' after them is written as a plain space rather than copied from
                                ' the reply.
                                rcf.SelectedRtf = "{\rtf1\ansi " & Mid(fbcont(i), ic, 2) & "\v #" & Replace(cddline, "\", "") & "\v0}"
                                rcf.SelectionStart = rcf.TextLength
                                rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                                rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                                rcf.AppendText(" ")
                            ElseIf Mid(fbcont(i), ic, 2) <> "  " Then
                                rcf.SelectionStart = rcf.TextLength
                                rcf.SelectionColor = Color.FromArgb(Val(_cabinBcolor))
                                rcf.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                                If akt_ids = "" Then
                                    cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & "#"
                                Else
                                    cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & ";ss:" & akt_ids & "*" & Mid(fbcont(i), ic, 1) & "*" & lasfxx & "*" & cai_av & "*" & cbin_a_d & "*" & cbinA & "#"
                                End If
                                rcf.SelectedRtf = "{\rtf1\ansi " & Mid(fbcont(i), ic, 2) & "\v #" & Replace(cddline, "\", "") & "\v0}"
                                rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                                rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                                rcf.AppendText(" ")
                            Else
                                rcf.SelectionStart = rcf.TextLength
                                rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                                rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                                rcf.AppendText(Mid(fbcont(i), ic, 3))
                            End If
                            ic = ic + 2
                        Next
                        ' A later line starting with ">" holds more cells. tagxf points to its
                        ' column 16 (the vbCrLf position + 17), and the text from ic up to that
                        ' point is copied. Up to 17 cells from column 17 onward are then scanned
                        ' with the same coloring rules.
                        If InStr(fbcont(i), vbCrLf & ">") > tagx Then
                            tagxf = InStr(fbcont(i), vbCrLf & ">") + 17
                            rcf.AppendText(Mid(fbcont(i), ic, tagxf - ic + 1))
                            For ic = tagxf + 1 To tagxf + 50
                                If Val(Mid(fbcont(i), ic + 1, 1)) > 0 Or Mid(fbcont(i), ic + 1, 1) = "A" Then
                                    rcf.SelectionStart = rcf.TextLength
                                    rcf.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                                    rcf.SelectionColor = Color.FromArgb(Val(_cabinAcolor))
                                    If akt_ids = "" Then
                                        cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & "#"
                                    Else
                                        cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & ";ss:" & akt_ids & "*" & Mid(fbcont(i), ic, 1) & "*" & lasfxx & "*" & cai_av & "*" & cbin_a_d & "*" & cbinA & "#"
                                    End If
                                    rcf.SelectedRtf = "{\rtf1\ansi " & Mid(fbcont(i), ic, 2) & "\v #" & Replace(cddline, "\", "") & "\v0}"
                                    rcf.SelectionStart = rcf.TextLength
                                    rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                                    rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                                    rcf.AppendText(" ")
                                ElseIf Mid(fbcont(i), ic, 2) <> "  " Then
                                    rcf.SelectionStart = rcf.TextLength
                                    rcf.SelectionColor = Color.FromArgb(Val(_cabinBcolor))
                                    rcf.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                                    If akt_ids = "" Then
                                        cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & "#"
                                    Else
                                        cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & ";ss:" & akt_ids & "*" & Mid(fbcont(i), ic, 1) & "*" & lasfxx & "*" & cai_av & "*" & cbin_a_d & "*" & cbinA & "#"
                                    End If
                                    rcf.SelectedRtf = "{\rtf1\ansi " & Mid(fbcont(i), ic, 2) & "\v #" & Replace(cddline, "\", "") & "\v0}"
                                    rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                                    rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                                    rcf.AppendText(" ")
                                Else
                                    rcf.SelectionStart = rcf.TextLength
                                    rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                                    rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                                    rcf.AppendText(Mid(fbcont(i), ic, 3))
                                End If
                                ic = ic + 2
                            Next
                        End If
                        ' Cells on the continuation line found earlier start after tagf + 17 when
                        ' tagx < 20, and after tagf + 51 otherwise. The gap from ic + 1 up to that
                        ' point is copied first, then ten cells are scanned.
                        If tagf > 0 Then
                            If tagx < 20 Then
                                tagxf = tagf + 17
                            Else
                                tagxf = tagf + 51
                            End If
                            Debug.WriteLine(Mid(fbcont(i), ic + 1, tagxf - ic))
                            rcf.AppendText(Mid(fbcont(i), ic + 1, tagxf - ic))
                            For ic = tagxf + 1 To tagxf + 30
                                If Val(Mid(fbcont(i), ic + 1, 1)) > 0 Or Mid(fbcont(i), ic + 1, 1) = "A" Then
                                    rcf.SelectionStart = rcf.TextLength
                                    rcf.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                                    rcf.SelectionColor = Color.FromArgb(Val(_cabinAcolor))
                                    If akt_ids = "" Then
                                        cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & "#"
                                    Else
                                        cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & ";ss:" & akt_ids & "*" & Mid(fbcont(i), ic, 1) & "*" & lasfxx & "*" & cai_av & "*" & cbin_a_d & "*" & cbinA & "#"
                                    End If
                                    rcf.SelectedRtf = "{\rtf1\ansi " & Mid(fbcont(i), ic, 2) & "\v #" & Replace(cddline, "\", "") & "\v0}"
                                    rcf.SelectionStart = rcf.TextLength
                                    rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                                    rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                                    rcf.AppendText(" ")
                                ElseIf Mid(fbcont(i), ic, 2) <> "  " Then
                                    rcf.SelectionStart = rcf.TextLength
                                    rcf.SelectionColor = Color.FromArgb(Val(_cabinBcolor))
                                    rcf.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                                    If akt_ids = "" Then
                                        cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & "#"
                                    Else
                                        cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & ";ss:" & akt_ids & "*" & Mid(fbcont(i), ic, 1) & "*" & lasfxx & "*" & cai_av & "*" & cbin_a_d & "*" & cbinA & "#"
                                    End If
                                    rcf.SelectedRtf = "{\rtf1\ansi " & Mid(fbcont(i), ic, 2) & "\v #" & Replace(cddline, "\", "") & "\v0}"
                                    rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                                    rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                                    rcf.AppendText(" ")
                                Else
                                    rcf.SelectionStart = rcf.TextLength
                                    rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                                    rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                                    rcf.AppendText(Mid(fbcont(i), ic, 3))
                                End If
                                ic = ic + 2
                            Next
                        End If
                        ' A second ">" line is handled like the first. Searching from tagxf + 1
                        ' skips any line already rendered before tagxf.
                        If InStr(tagxf + 1, fbcont(i), vbCrLf & ">") > tagxf Then
                            tagxf = InStr(tagxf + 1, fbcont(i), vbCrLf & ">") + 17
                            rcf.AppendText(Mid(fbcont(i), ic, tagxf - ic + 1))
                            For ic = tagxf + 1 To tagxf + 50
                                If Val(Mid(fbcont(i), ic + 1, 1)) > 0 Or Mid(fbcont(i), ic + 1, 1) = "A" Then
                                    rcf.SelectionStart = rcf.TextLength
                                    rcf.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                                    rcf.SelectionColor = Color.FromArgb(Val(_cabinAcolor))
                                    If akt_ids = "" Then
                                        cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & "#"
                                    Else
                                        cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & ";ss:" & akt_ids & "*" & Mid(fbcont(i), ic, 1) & "*" & lasfxx & "*" & cai_av & "*" & cbin_a_d & "*" & cbinA & "#"
                                    End If
                                    rcf.SelectedRtf = "{\rtf1\ansi " & Mid(fbcont(i), ic, 2) & "\v #" & Replace(cddline, "\", "") & "\v0}"
                                    rcf.SelectionStart = rcf.TextLength
                                    rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                                    rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                                    rcf.AppendText(" ")
                                ElseIf Mid(fbcont(i), ic, 2) <> "  " Then
                                    rcf.SelectionStart = rcf.TextLength
                                    rcf.SelectionColor = Color.FromArgb(Val(_cabinBcolor))
                                    rcf.SelectionFont = New Font(nowfont, CInt(Val(_fontsize)), FontStyle.Underline)
                                    If akt_ids = "" Then
                                        cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & "#"
                                    Else
                                        cddline = "ss:" & Ids & "*" & Mid(fbcont(i), ic, 1) & "*" & flightdate & "*" & fdate & "*" & cbin_a_d & "*" & xstr & ";ss:" & akt_ids & "*" & Mid(fbcont(i), ic, 1) & "*" & lasfxx & "*" & cai_av & "*" & cbin_a_d & "*" & cbinA & "#"
                                    End If
                                    rcf.SelectedRtf = "{\rtf1\ansi " & Mid(fbcont(i), ic, 2) & "\v #" & Replace(cddline, "\", "") & "\v0}"
                                    rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                                    rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                                    rcf.AppendText(" ")
                                Else
                                    rcf.SelectionStart = rcf.TextLength
                                    rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                                    rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                                    rcf.AppendText(Mid(fbcont(i), ic, 3))
                                End If
                                ic = ic + 2
                            Next
                        End If
                        rcf.SelectionStart = rcf.TextLength
                        rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                        rcf.SelectionFont = New Font(nowfont, Val(_fontsize))
                        ' Whatever follows the last scanned cell is copied as plain text. A line
                        ' break is added after every group except the last, restoring the breaks
                        ' that were removed when the groups were built.
                        If ic > fbcont(i).Length Then
                            If i <> UBound(fbcont) Then rcf.AppendText(vbCrLf)
                        Else
                            If i <> UBound(fbcont) Then
                                rcf.AppendText(Microsoft.VisualBasic.Right(fbcont(i), fbcont(i).Length - ic) & vbCrLf)
                            Else
                                rcf.AppendText(Microsoft.VisualBasic.Right(fbcont(i), fbcont(i).Length - ic))
                            End If
                        End If
                    Else
' go_next_pag is also reached by the GoTo above, for groups with no marker that do not start with
' ">".
go_next_pag:
                        ' Non-entry groups are copied unchanged. When column 2 is a space or
                        ' Chr(28) and isweek accepts columns 9-11 or 11-13, the dates stored here
                        ' feed later entries and the footer. Example: with the weekday at columns
                        ' 9-11, flightdate is columns 3-7 and lastfdate is columns 14-19.
                        If (Mid(fbcont(i), 2, 1) = " " Or Mid(fbcont(i), 2, 1) = Chr(28)) And isweek(Mid(fbcont(i), 9, 3)) = True Then
                            flightdate = Mid(fbcont(i), 3, 5)
                            lastfdate = Mid(fbcont(i), 14, 6)
                        ElseIf (Mid(fbcont(i), 2, 1) = " " Or Mid(fbcont(i), 2, 1) = Chr(28)) And isweek(Mid(fbcont(i), 11, 3)) = True Then
                            flightdate = Mid(fbcont(i), 3, 7)
                            lastfdate = Mid(fbcont(i), 16, 6)
                        End If
                        Debug.WriteLine("flightdate" & flightdate)
                        rcf.SelectionStart = rcf.TextLength
                        rcf.SelectionColor = Color.FromArgb(Val(_fontcolor))
                        rcf.SelectionFont = New Font(nowfont, Val(_fontsize))

                        If i <> UBound(fbcont) Then
                            rcf.AppendText(fbcont(i) & vbCrLf)
                        Else
                            rcf.AppendText(fbcont(i))
                        End If
                    End If
                Next
                Debug.WriteLine(rcf.Rtf)
                Dim trary, chary As Integer
                trary = 0
                chary = 0
                ' Colors the text between each Chr(28) and the next Chr(29) red. InStr positions
                ' are 1-based while SelectionStart is 0-based, so starting at trary selects from
                ' the character after Chr(28), and chary - trary - 1 leaves out both markers.
                ' Example: markers at 3 and 6 select the characters at positions 4-5. If the box
                ' reports a later start than the one requested, the start is moved back by one.
                Do
                    trary = InStr(trary + 1, rcf.Text, Chr(28))
                    If trary > 0 Then
                        chary = InStr(trary + 1, rcf.Text, Chr(29))
                        rcf.SelectionStart = trary
                        If rcf.SelectionStart > trary Then
                            trary = trary - 1
                            rcf.SelectionStart = trary
                        End If
                        rcf.SelectionLength = chary - trary - 1
                        rcf.SelectionColor = Color.Red
                    Else
                        Exit Do
                    End If
                Loop
                ' Adds four ";"-separated label,command pairs. The previous- and next-day pairs
                ' wrap lastfdate and flightdate, shifted by one day, between _formatavs and
                ' _formatave; "PB" and "PN" are the page commands. If CDate cannot convert the
                ' anadate result, it throws and the Catch path renders the reply as plain text.
                Update_Lastinfo(rcf, "[前一天]," & _formatavs & lastfdate & "/" & enadate(CDate(anadate(flightdate, True)).AddDays(-1)) & _formatave & ";[后一天]," & _formatavs & lastfdate & "/" & enadate(CDate(anadate(flightdate, True)).AddDays(1)) & _formatave & ";[上一页],PB;[下一页],PN")

                ReplaceTrg(rcf, "")
                Dim rcstr As String = ""
                ' The trailing \par before the closing brace is dropped so the insert adds no
                ' empty paragraph. The caret is moved to the end of rc so the text is appended
                ' rather than replacing a selection.
                rcstr = rcf.Rtf.Replace("\par" & vbCrLf & "}", "}")
                rc.Select(rc.TextLength, 0)
                rc.SelectedRtf = rcstr
                update_av_info = rcf.TextLength
                rcf.Dispose()
            Else
                ' Plain path: the reply is inserted at rc's current selection in the default font
                ' and color, with the trailing \par turned into vbCrLf.
                rcf.Font = New Font(nowfont, Val(_fontsize))
                rcf.ForeColor = Color.FromArgb(Val(_fontcolor))
                rcf.LanguageOption = RichTextBoxLanguageOptions.UIFonts
                rcf.Text = messagereceive
                ReplaceTrg(rcf, "")
                Dim rcream As String = rcf.Rtf
                rcream = rcream.Replace("\par" & vbCrLf & "}", vbCrLf & "}")
                rc.SelectedRtf = rcream
                update_av_info = rcf.TextLength
                rcf.Dispose()
            End If
        Catch ex As Exception
            ' Fallback for any exception on either path: the reply is inserted as plain text, and
            ' anything already built in rcf is not used. The \par cleanup is then applied to rc's
            ' whole RTF, not only to the inserted part.
            Dim rcs As New RichtextboxEx
            rcs.Font = New Font(nowfont, Val(_fontsize))
            rcs.ForeColor = Color.FromArgb(Val(_fontcolor))
            rcs.LanguageOption = RichTextBoxLanguageOptions.UIFonts
            rcs.Text = messagereceive
            ReplaceTrg(rcs, "")
            rc.SelectedRtf = rcs.Rtf
            rc.Rtf = rc.Rtf.Replace("\par" & vbCrLf & "}", vbCrLf & "}")
            update_av_info = rcs.TextLength
            rcs.Dispose()
        End Try
    End Function

End Class
