''' <summary>
''' Turns flight-segment lines pasted into TextBox1 into numbered Chinese itinerary lines shown in
''' TextBox2. Button1_Click finds each segment by its ". " marker and cuts fixed-width fields at
''' offsets from that marker. Each field goes to a small converter: FormatAirline, FormatDate,
''' FormatWeek, FormatTime and FormatTerm map codes to Chinese text, and ConvertChnAir asks an
''' airportcode instance for airport names. The converters keep no state between calls, so their
''' order does not matter. Button2_Click clears both boxes.
''' </summary>
Public Class sdtranslate

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' idxnum starts at 0 and rises only for lines that contain a marker, so the output
        ' numbering skips lines that do not.
        Dim idxnum As Integer
        Dim sdstr As String = TextBox1.Text
        Dim seatstr As String = ""
        Dim asplit() As String
        Dim ipos As Integer
        Dim ipos1 As Integer
        Dim iclass As Integer
        Dim iname As Integer = 0
        ' CRLF or a lone LF breaks lines (Mono's text box ends a typed line with LF). A lone CR
        ' stays inside a line, which is why FormatTerm strips it.
        asplit = Split(Replace(sdstr, vbCrLf, vbLf), vbLf)
        For ig = 0 To asplit.Length - 1
            ipos = InStr(1, asplit(ig), ".  ")
            ipos1 = InStr(1, asplit(ig), ". *")
            ' VB's And binds tighter than Or, so this reads ipos = 0 Or (ipos > ipos1 And ipos1 <>
            ' 0), and the earlier of the two markers wins. For example, ".  " at 12 and ". *" at 4
            ' gives 4. ".  " at 3 with no ". *" keeps 3. If neither is found, ipos becomes 0 and
            ' the line is skipped.
            If ipos = 0 Or ipos > ipos1 And ipos1 <> 0 Then ipos = ipos1
            ' Every offset below is a 1-based position counted from the marker's first character.
            ' Mid returns "" when the start is past the end of the line, so a short line gives
            ' empty fields rather than an error.
            If ipos > 0 Then
                idxnum = idxnum + 1
                ' The layout decides where the terminals are read. "SEAME" at ipos+51 puts them at
                ' ipos+57 and ipos+59. An "E " at or after ipos+45 puts them after the last "E ".
                ' Otherwise they are at ipos+60 and ipos+62. The flight, date, weekday, airport
                ' and time offsets are the same in every branch.
                If Mid(asplit(ig), ipos + 51, 5) = "SEAME" Then
                    ' Output shape: "n. " + airline name + flight number + date + (weekday) +
                    ' origin[terminal] + "-" + destination[terminal] + " 起飞" + departure time + "
                    ' 到达" + arrival time. The airline code is also part of the six-character
                    ' flight number, so "MU5101" gives "东航MU5101". IIf evaluates FormatTerm even
                    ' when the field is two spaces, and that result is discarded.
                    seatstr = seatstr & idxnum & ". " & FormatAirline(Mid(asplit(ig), ipos + 3, 2)) & Trim(Mid(asplit(ig), ipos + 3, 6)) & " " & FormatDate(Mid(asplit(ig), ipos + 16, 5)) & "(" & FormatWeek(Mid(asplit(ig), ipos + 14, 2)) & ") " & ConvertChnAir(Mid(asplit(ig), ipos + 23, 3)) & IIf(Mid(asplit(ig), ipos + 57, 2) = "  ", "", FormatTerm(Mid(asplit(ig), ipos + 57, 2))) & "-" & ConvertChnAir(Mid(asplit(ig), ipos + 26, 3)) & IIf(Mid(asplit(ig), ipos + 59, 2) = "  ", "", FormatTerm(Mid(asplit(ig), ipos + 59, 2))) & " 起飞" & FormatTime(Mid(asplit(ig), ipos + 36, 4)) & " 到达" & FormatTime(Mid(asplit(ig), ipos + 41, 4)) & vbCrLf
                ElseIf InStr(ipos + 45, asplit(ig), "E ") > 0 Then
                    ' The last "E " on the line, past the arrival time, is taken, and the terminals
                    ' are read 2 and 4 characters after it.
                    iclass = InStrRev(asplit(ig), "E ")
                    If iclass > 0 Then
                        seatstr = seatstr & idxnum & ". " & FormatAirline(Mid(asplit(ig), ipos + 3, 2)) & Trim(Mid(asplit(ig), ipos + 3, 6)) & " " & FormatDate(Mid(asplit(ig), ipos + 16, 5)) & "(" & FormatWeek(Mid(asplit(ig), ipos + 14, 2)) & ") " & ConvertChnAir(Mid(asplit(ig), ipos + 23, 3)) & IIf(Mid(asplit(ig), iclass + 2, 2) = "  ", "", FormatTerm(Mid(asplit(ig), iclass + 2, 2))) & "-" & ConvertChnAir(Mid(asplit(ig), ipos + 26, 3)) & IIf(Mid(asplit(ig), iclass + 4, 2) = "  ", "", FormatTerm(Mid(asplit(ig), iclass + 4, 2))) & " 起飞" & FormatTime(Mid(asplit(ig), ipos + 36, 4)) & " 到达" & FormatTime(Mid(asplit(ig), ipos + 41, 4)) & vbCrLf
                    Else
                        seatstr = seatstr & idxnum & ". " & FormatAirline(Mid(asplit(ig), ipos + 3, 2)) & Trim(Mid(asplit(ig), ipos + 3, 6)) & " " & FormatDate(Mid(asplit(ig), ipos + 16, 5)) & "(" & FormatWeek(Mid(asplit(ig), ipos + 14, 2)) & ") " & ConvertChnAir(Mid(asplit(ig), ipos + 23, 3)) & IIf(Mid(asplit(ig), ipos + 60, 2) = "  ", "", FormatTerm(Mid(asplit(ig), ipos + 60, 2))) & "-" & ConvertChnAir(Mid(asplit(ig), ipos + 26, 3)) & IIf(Mid(asplit(ig), ipos + 62, 2) = "  ", "", FormatTerm(Mid(asplit(ig), ipos + 62, 2))) & " 起飞" & FormatTime(Mid(asplit(ig), ipos + 36, 4)) & " 到达" & FormatTime(Mid(asplit(ig), ipos + 41, 4)) & vbCrLf
                    End If
                Else
                    ' Neither "SEAME" nor a later "E " was found, so the terminals are read from
                    ' the default columns ipos+60 and ipos+62.
                    seatstr = seatstr & idxnum & ". " & FormatAirline(Mid(asplit(ig), ipos + 3, 2)) & Trim(Mid(asplit(ig), ipos + 3, 6)) & " " & FormatDate(Mid(asplit(ig), ipos + 16, 5)) & "(" & FormatWeek(Mid(asplit(ig), ipos + 14, 2)) & ") " & ConvertChnAir(Mid(asplit(ig), ipos + 23, 3)) & IIf(Mid(asplit(ig), ipos + 60, 2) = "  ", "", FormatTerm(Mid(asplit(ig), ipos + 60, 2))) & "-" & ConvertChnAir(Mid(asplit(ig), ipos + 26, 3)) & IIf(Mid(asplit(ig), ipos + 62, 2) = "  ", "", FormatTerm(Mid(asplit(ig), ipos + 62, 2))) & " 起飞" & FormatTime(Mid(asplit(ig), ipos + 36, 4)) & " 到达" & FormatTime(Mid(asplit(ig), ipos + 41, 4)) & vbCrLf
                End If
            End If
        Next
        ' The result replaces any earlier output. If no line has a marker, the box is left empty.
        TextBox2.Text = seatstr
    End Sub

    Private Function ConvertChnAir(ByVal airport As String) As String
        ' A new airportcode instance is created on every call, so each segment creates two.
        Dim itemp As New airportcode
        Return itemp.GetCHNAirport(airport)
    End Function

    Private Function FormatDate(ByVal datestr As String) As String
        Dim fmdate As String = ""
        Dim fmmonth As String = ""
        ' The day keeps both of its characters, including a leading zero: "05MAR" gives "3月05日".
        fmdate = Strings.Left(datestr, 2)
        fmmonth = UCase(Strings.Right(datestr, 3))
        Select Case fmmonth
            Case "JAN"
                fmmonth = "1月"
            Case "FEB"
                fmmonth = "2月"
            Case "MAR"
                fmmonth = "3月"
            Case "APR"
                fmmonth = "4月"
            Case "MAY"
                fmmonth = "5月"
            Case "JUN"
                fmmonth = "6月"
            Case "JUL"
                fmmonth = "7月"
            Case "AUG"
                fmmonth = "8月"
            Case "SEP"
                fmmonth = "9月"
            Case "OCT"
                fmmonth = "10月"
            Case "NOV"
                fmmonth = "11月"
            Case "DEC"
                fmmonth = "12月"
        End Select
        ' An unknown month keeps its upper-cased letters, so "05xyz" gives "XYZ05日".
        Return fmmonth & fmdate & "日"
    End Function

    Private Function FormatAirline(ByVal airline As String) As String
        ' The match is case-sensitive. Any unlisted code returns "航班", so the line still reads as
        ' a name followed by the flight number.
        Select Case airline
            Case "MU"
                Return "东航"
            Case "CA"
                Return "国航"
            Case "CZ"
                Return "南航"
            Case "ZH"
                Return "深航"
            Case "HU"
                Return "海航"
            Case "MF"
                Return "厦航"
            Case "HO"
                Return "吉祥航空"
            Case "9C"
                Return "春秋航空"
            Case "G5"
                Return "华夏航空"
            Case "VD"
                Return "鲲鹏航空"
            Case "OQ"
                Return "重庆航空"
            Case "VD"
                Return "鲲鹏航空"
            Case "NS"
                Return "河北航空"
            Case "3U"
                Return "川航"
            Case "SC"
                Return "山航"
            Case "FM"
                Return "上航"
            Case "EU"
                Return "成都航空"
            Case "BK"
                Return "奥凯航空"
            Case "8C"
                Return "东星航空"
            Case "8L"
                Return "祥鹏航空"
            Case "KN"
                Return "中联航"
            Case "GS"
                Return "天津航空"
            Case "PN"
                Return "西部航空"
            Case "CN"
                Return "大新华航空"
            Case "JD"
                Return "金鹿航空"
            Case "KA"
                Return "港龙航空"
            Case "NX"
                Return "澳门航空"
            Case "CI"
                Return "中华航空"
            Case "GE"
                Return "复兴航空"
            Case "BR"
                Return "长荣航空"
            Case "CX"
                Return "国泰航空"
            Case "TV"
                Return "西藏航空"
            Case "HX"
                Return "香港航空"
            Case "KY"
                Return "昆明航空"
            Case "UO"
                Return "香港快运"
            Case Else
                Return "航班"
        End Select
    End Function

    Private Function FormatTime(ByVal timestr As String) As String
        ' A blank or all-space field returns "", leaving the 起飞 or 到达 label with no time after it.
        If Len(Trim(timestr)) > 0 Then
            ' A four-digit HHMM value is expected: "0830" gives "08:30".
            timestr = Strings.Left(timestr, 2) & ":" & Strings.Right(timestr, 2)
            Return timestr
        Else
            Return ""
        End If
    End Function

    Private Function FormatTerm(ByVal term As String) As String
        Dim strterm As String
        ' Dashes and line-break characters are removed after trimming. "T2" becomes "T2航站楼", while
        ' "--" becomes "" and produces no terminal text.
        strterm = Replace(Replace(Replace(Trim(term), "-", ""), vbLf, ""), vbCr, "")
        If strterm <> "" And strterm <> "航站楼" Then
            Return strterm & "航站楼"
        Else
            Return ""
        End If
    End Function

    Private Function FormatWeek(ByVal week As String) As String
        ' An unknown weekday returns "", which leaves an empty "()" in the output line.
        Select Case week
            Case "MO"
                Return "周一"
            Case "TU"
                Return "周二"
            Case "WE"
                Return "周三"
            Case "TH"
                Return "周四"
            Case "FR"
                Return "周五"
            Case "SA"
                Return "周六"
            Case "SU"
                Return "周日"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Both the input and the translated output are cleared together.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        TextBox1.Text = ""
        TextBox2.Text = ""
    End Sub
End Class
