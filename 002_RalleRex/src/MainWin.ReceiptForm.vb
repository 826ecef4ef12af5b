' Parses a ticket-detail screen, given as one string split on carriage returns, into the receipt
' controls on Panel1 and later lays those controls back out as a fixed-column print image wrapped
' in XML. inidetrp fills the controls through a line-counting state machine, while the four fare
' and tax TextChanged handlers keep ftotal equal to their sum. Button8_Click reads the same
' controls, builds the image, puts it into ListView1 and passes it to showrightcol. It also saves
' the issuer name to 3in1.ini and ticketagent, which the next inidetrp call reads back. In both
' directions a double-byte character counts as two screen columns.
Imports System.Text
Imports System.IO.Ports
Imports IWshRuntimeLibrary
Imports ADODB
Imports RalleRex.EtermX.XEterm
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.Timers
Imports Scripting
Imports Microsoft.Win32
Imports RalleRex.TorsaVex.BLL
Imports RalleRex.TorsaVex.Model
Partial Public Class MainWin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows Panel1, then maps each screen line to controls by position: astate is the index of the
    ''' current line counted from the first ticket line, and each value from 1 to 17 owns one fixed
    ''' line layout.
    ''' </summary>
    Sub inidetrp(ByVal detrpdata As String)
        Panel1.Visible = True
        Panel1.Left = 50
        Panel1.Top = 50
        Dim i, ilen, ik As Integer
        Dim astate As Integer = 0

        Dim frdate As String
        Dim detrpline() As String
        ' A failing statement is skipped and the rest still run. For example, Asc on an empty Mid
        ' past the end of a short line fails, and that line's control keeps its previous text.
        On Error Resume Next
        detrpline = Split(detrpdata, vbCr)

        ' With fewer than 18 lines the panel stays visible but no control is changed.
        If detrpline.Length < 18 Then Exit Sub

        For ilen = 0 To UBound(detrpline)

            ' The double-byte counters restart on every line, so a shift found on one segment line
            ' never carries into the next.
            i = 0 : ik = 0
            '"电子客票行程单"这种情况表示首行或末行有结果。
            '"发票以下"表示还有部分，没有写完，但是需要在下一屏中打印出来


            ''帐单开始
            If InStr(detrpline(ilen), "AIR") > 0 And astate = 0 Then
                astate = 1
            Else
                ' Without an "AIR" line, the first non-blank line that lacks "detr" in any letter
                ' case starts parsing, which skips an echoed command line. Once astate is non-zero
                ' neither test can start it again.
                If InStr(1, detrpline(ilen), "detr", CompareMethod.Text) = 0 And astate = 0 And Len(Trim(detrpline(ilen))) > 0 Then
                    astate = 1
                End If
            End If

            ' State 1 is the line that just set astate, because these tests run after the start
            ' test on the same line.
            If astate = 1 Then
                '抬头和票号，xxx代理
                ctkt.Text = Trim(Mid(detrpline(ilen), 29, 17)) ';ticket
                agentcode.Text = Trim(Mid(detrpline(ilen), 57, 9))
            End If
            ' States 2, 4 and 5 each read one 30-character field starting at column 4 of
            ' consecutive lines.
            If astate = 2 Then

                ei.Text = Trim(Mid(detrpline(ilen), 4, 30))
            End If
            If astate = 3 Then

                pnrno.Text = Trim(Mid(detrpline(ilen), 43, 6))
                offcode.Text = Trim(Mid(detrpline(ilen), 57, 6))
            End If
            If astate = 4 Then
                passname.Text = Trim(Mid(detrpline(ilen), 4, 30))
            End If
            If astate = 5 Then
                idno.Text = Trim(Mid(detrpline(ilen), 4, 30))
            End If
            If astate = 6 Then


                station0.Text = Trim(Mid(detrpline(ilen), 1, 2))
                station1.Text = Trim(Mid(detrpline(ilen), 3, 2))

                ' A negative Asc marks a double-byte character, which fills two screen columns but
                ' one string position, so ik counts them in columns 6 to 9. With a two-character
                ' Chinese city name, ik=2: the city is read as 6 characters and the code starts at
                ' 13 instead of 15.
                If Asc(Mid(detrpline(ilen), 6, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 7, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 8, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 9, 1)) < 0 Then ik = ik + 1
                fromz0.Text = Trim(Mid(detrpline(ilen), 6, 8 - ik))

                fromc0.Text = Trim(Mid(detrpline(ilen), 15 - ik, 3))
                ' i counts double-byte characters at the carrier position, and every later field
                ' on this line moves left by ik+i.
                If Asc(Mid(detrpline(ilen), 21 - ik, 1)) < 0 Then i = i + 1
                If Asc(Mid(detrpline(ilen), 22 - ik, 1)) < 0 Then i = i + 1


                carrier0.Text = Trim(Mid(detrpline(ilen), 21 - ik, 2))
                ' Spaces inside the flight field are removed, so a number split across columns
                ' becomes one token.
                flight0.Text = Replace(Trim(Mid(detrpline(ilen), 25 - ik - i, 8)), " ", "")
                class0.Text = Trim(Mid(detrpline(ilen), 34 - ik - i, 1))
                fdate0.Text = Trim(Mid(detrpline(ilen), 36 - ik - i, 16))

                fbase0.Text = Trim(Mid(detrpline(ilen), 53 - ik - i, 7))
                vab0.Text = Trim(Mid(detrpline(ilen), 61 - ik - i, 5))
                vaa0.Text = Trim(Mid(detrpline(ilen), 66 - ik - i, 5))
                fallow0.Text = Trim(Mid(detrpline(ilen), 71 - ik - i, 4))

            End If


            ''帐单第二条
            If astate = 7 Then


                ' Segment lines two to four repeat segment one's layout with their own controls,
                ' each starting from zero shift.
                station2.Text = Trim(Mid(detrpline(ilen), 1, 2))
                station3.Text = Trim(Mid(detrpline(ilen), 3, 2))

                If Asc(Mid(detrpline(ilen), 6, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 7, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 8, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 9, 1)) < 0 Then ik = ik + 1
                fromz1.Text = Trim(Mid(detrpline(ilen), 6, 8 - ik))

                fromc1.Text = Trim(Mid(detrpline(ilen), 15 - ik, 3))
                If Asc(Mid(detrpline(ilen), 21 - ik, 1)) < 0 Then i = i + 1
                If Asc(Mid(detrpline(ilen), 22 - ik, 1)) < 0 Then i = i + 1

                carrier1.Text = Trim(Mid(detrpline(ilen), 21 - ik, 2))
                flight1.Text = Replace(Trim(Mid(detrpline(ilen), 25 - ik - i, 8)), " ", "")
                class1.Text = Trim(Mid(detrpline(ilen), 34 - ik - i, 1))
                fdate1.Text = Trim(Mid(detrpline(ilen), 36 - ik - i, 16))

                fbase1.Text = Trim(Mid(detrpline(ilen), 53 - ik - i, 7))
                vab1.Text = Trim(Mid(detrpline(ilen), 61 - ik - i, 5))
                vaa1.Text = Trim(Mid(detrpline(ilen), 66 - ik - i, 5))
                fallow1.Text = Trim(Mid(detrpline(ilen), 71 - ik - i, 4))

            End If

            ''帐单第三条
            If astate = 8 Then


                station4.Text = Trim(Mid(detrpline(ilen), 1, 2))
                station5.Text = Trim(Mid(detrpline(ilen), 3, 2))

                If Asc(Mid(detrpline(ilen), 6, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 7, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 8, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 9, 1)) < 0 Then ik = ik + 1
                fromz2.Text = Trim(Mid(detrpline(ilen), 6, 8 - ik))

                fromc2.Text = Trim(Mid(detrpline(ilen), 15 - ik, 3))
                If Asc(Mid(detrpline(ilen), 21 - ik, 1)) < 0 Then i = i + 1
                If Asc(Mid(detrpline(ilen), 22 - ik, 1)) < 0 Then i = i + 1

                carrier2.Text = Trim(Mid(detrpline(ilen), 21 - ik, 2))
                flight2.Text = Replace(Trim(Mid(detrpline(ilen), 25 - ik - i, 8)), " ", "")
                class2.Text = Trim(Mid(detrpline(ilen), 34 - ik - i, 1))
                fdate2.Text = Trim(Mid(detrpline(ilen), 36 - ik - i, 16))

                fbase2.Text = Trim(Mid(detrpline(ilen), 53 - ik - i, 7))
                vab2.Text = Trim(Mid(detrpline(ilen), 61 - ik - i, 5))
                vaa2.Text = Trim(Mid(detrpline(ilen), 66 - ik - i, 5))
                fallow2.Text = Trim(Mid(detrpline(ilen), 71 - ik - i, 4))

            End If

            ''帐单第四条
            If astate = 9 Then


                station6.Text = Trim(Mid(detrpline(ilen), 1, 2))
                station7.Text = Trim(Mid(detrpline(ilen), 3, 2))

                If Asc(Mid(detrpline(ilen), 6, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 7, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 8, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 9, 1)) < 0 Then ik = ik + 1

                fromz3.Text = Trim(Mid(detrpline(ilen), 6, 8 - ik))

                fromc3.Text = Trim(Mid(detrpline(ilen), 15 - ik, 3))
                If Asc(Mid(detrpline(ilen), 21 - ik, 1)) < 0 Then i = i + 1
                If Asc(Mid(detrpline(ilen), 22 - ik, 1)) < 0 Then i = i + 1

                carrier3.Text = Trim(Mid(detrpline(ilen), 21 - ik, 2))
                flight3.Text = Replace(Trim(Mid(detrpline(ilen), 25 - ik - i, 8)), " ", "")
                class3.Text = Trim(Mid(detrpline(ilen), 34 - ik - i, 1))
                fdate3.Text = Trim(Mid(detrpline(ilen), 36 - ik - i, 16))

                fbase3.Text = Trim(Mid(detrpline(ilen), 53 - ik - i, 7))
                vab3.Text = Trim(Mid(detrpline(ilen), 61 - ik - i, 5))
                vaa3.Text = Trim(Mid(detrpline(ilen), 66 - ik - i, 5))
                fallow3.Text = Trim(Mid(detrpline(ilen), 71 - ik - i, 4))

            End If

            ' ''帐单第五条
            If astate = 10 Then


                ' The fifth route line carries only the final station pair and city, with no
                ' flight data.
                station8.Text = Trim(Mid(detrpline(ilen), 1, 2))
                station9.Text = Trim(Mid(detrpline(ilen), 3, 2))

                If Asc(Mid(detrpline(ilen), 6, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 7, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 8, 1)) < 0 Then ik = ik + 1
                If Asc(Mid(detrpline(ilen), 9, 1)) < 0 Then ik = ik + 1

                fromz4.Text = Trim(Mid(detrpline(ilen), 6, 8 - ik))

                fromc4.Text = Trim(Mid(detrpline(ilen), 15 - ik, 3))

            End If

            If astate = 11 Then

                ' Fare type, amount and fare-calculation text come from one line. Setting fare
                ' fires fare_TextChanged, which recomputes ftotal.
                faretype.Text = Trim(Mid(detrpline(ilen), 4, 3))
                fare.Text = Trim(Mid(detrpline(ilen), 7, 8))
                fcinfo.Text = Trim(Mid(detrpline(ilen), 12, 60))
            End If
            '余下不足60字符的处理
            If astate = 12 Then
                ' The fare calculation continues on the next line from column 11 and is appended
                ' to the text read in state 11.
                fcinfo.Text = fcinfo.Text & Trim(Mid(detrpline(ilen), 11, 60))
            End If

            If astate = 13 Then
                ' Each tax line also fires its TextChanged handler. State 16 runs later and
                ' overwrites ftotal with the screen's total, so the screen value is the one that
                ' remains.
                ataxtype.Text = Trim(Mid(detrpline(ilen), 4, 3))
                atax.Text = Trim(Mid(detrpline(ilen), 7, 8))
            End If
            If astate = 14 Then
                ftaxtype.Text = Trim(Mid(detrpline(ilen), 4, 3))
                ftax.Text = Trim(Mid(detrpline(ilen), 7, 8))
            End If
            If astate = 15 Then
                otaxfare.Text = Trim(Mid(detrpline(ilen), 4, 3))
                otax.Text = Trim(Mid(detrpline(ilen), 7, 8))
            End If
            If astate = 16 Then
                ftotaltype.Text = Trim(Mid(detrpline(ilen), 4, 3))
                ftotal.Text = Trim(Mid(detrpline(ilen), 7, 8))
            End If

            If astate = 17 Then
                ' State 17 is the last mapped line. astate keeps rising on later lines, but none
                ' of them matches a state.
                tnumber.Text = Trim(Mid(detrpline(ilen), 17, 19))

            End If
            ' Blank lines also advance astate, so the screen's line positions must be exact.
            If astate > 0 Then astate = astate + 1

        Next ilen
        ' The issuer comes from ticketagent, which Button8_Click stores. The issue date is always
        ' today, not a date taken from the screen.
        issuedby.Text = ticketagent
        issueddate.Text = Format(Now, "yyyy-MM-dd")
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Each element is one printed row ending in CrLf, and rows 0 to 19 are joined in order.
        Dim tktline(20) As String
        Dim tktstring As String
        tktline(0) = vbCrLf
        ' The line still holds a blank row when the ticket is not international, so later rows do
        ' not move up.
        If tkttype.Text = "国际" Then tktline(1) = "  国际(I)" & vbCrLf Else tktline(1) = vbCrLf

        ' A failing control read skips only its own row assignment, and that row stays Nothing in
        ' the join.
        On Error Resume Next
        tktline(2) = vbCrLf
        tktline(3) = " " & passname.Text.PadRight(16) & idno.Text.PadRight(29) & ei.Text & vbCrLf

        ' Blank rows between fields keep every value on a fixed printed row.
        tktline(4) = vbCrLf
        tktline(5) = " " & pnrno.Text & vbCrLf

        ' Segment rows are padded field by field. City and carrier go through padc, so double-byte
        ' text still fills its full column width.
        tktline(6) = vbCrLf
        '帐单
        tktline(7) = station0.Text.PadRight(2) & padc(fromz0.Text, 11) & station1.Text.PadRight(2) & padc(carrier0.Text, 5) & flight0.Text.PadRight(8) & class0.Text.PadRight(2) & fdate0.Text.PadRight(18) & fbase0.Text.PadRight(12) & vab0.Text.PadRight(6) & vaa0.Text.PadRight(6) & fallow0.Text & vbCrLf
        tktline(8) = vbCrLf
        '帐单
        tktline(9) = station2.Text.PadRight(2) & padc(fromz1.Text, 11) & station3.Text.PadRight(2) & padc(carrier1.Text, 5) & flight1.Text.PadRight(8) & class1.Text.PadRight(2) & fdate1.Text.PadRight(18) & fbase1.Text.PadRight(12) & vab1.Text.PadRight(6) & vaa1.Text.PadRight(6) & fallow1.Text & vbCrLf
        tktline(10) = vbCrLf
        '帐单
        tktline(11) = station4.Text.PadRight(2) & padc(fromz2.Text, 11) & station5.Text.PadRight(2) & padc(carrier2.Text, 5) & flight2.Text.PadRight(8) & class2.Text.PadRight(2) & fdate2.Text.PadRight(18) & fbase2.Text.PadRight(12) & vab2.Text.PadRight(6) & vaa2.Text.PadRight(6) & fallow2.Text & vbCrLf
        tktline(12) = vbCrLf
        '帐单
        tktline(13) = station6.Text.PadRight(2) & padc(fromz3.Text, 11) & station7.Text.PadRight(2) & padc(carrier3.Text, 5) & flight3.Text.PadRight(8) & class3.Text.PadRight(2) & fdate3.Text.PadRight(18) & fbase3.Text.PadRight(12) & vab3.Text.PadRight(6) & vaa3.Text.PadRight(6) & fallow3.Text & vbCrLf
        ' The fifth row puts the last station pair and city before the fare and tax block. Type
        ' codes are padded to 3 and amounts are left-padded to 8, so the amounts line up on the
        ' right.
        tktline(14) = vbCrLf
        '帐单
        tktline(15) = station8.Text.PadRight(2) & padc(fromz4.Text, 11) & station9.Text.PadRight(2) & faretype.Text.PadRight(3) & fare.Text.PadLeft(8) & ataxtype.Text.PadRight(3) & atax.Text.PadLeft(8) & ftaxtype.Text.PadRight(3) & ftax.Text.PadLeft(8) & otaxfare.Text.PadRight(3) & otax.Text.PadLeft(8) & ftotaltype.Text.PadRight(3) & ftotal.Text & vbCrLf
        tktline(16) = "    " & tnumber.Text.PadRight(20) & ck.Text.PadRight(45) & insurance.Text & vbCrLf
        tktline(17) = "                                        " & ctkt.Text & vbCrLf
        tktline(18) = "    " & offcode.Text.PadRight(58) & issueddate.Text & vbCrLf
        tktline(19) = "    " & agentcode.Text.PadRight(20) & issuedby.Text & vbCrLf
        tktstring = ""
        For i As Integer = 0 To 19
            tktstring = tktstring & tktline(i)
        Next i
        ' The row text becomes the body of a TKT element in an XML string with a GB2312
        ' declaration and an INV.xsl stylesheet reference.
        tktstring = "<?xml version='1.0' encoding='GB2312'?>" & _
                                "<?xml-stylesheet type='text/xsl' href='INV.xsl'?>" & _
                                "<Response>" & _
                                "<TKT>" & tktstring & "</TKT>" & _
                                "</Response>"
        ' ListView1 is rebuilt to one row: TextBox1's text in the first column and the XML in
        ' subitem 1.
        ListView1.Clear()
        Call inilistview()
        Dim item As ListViewItem
        item = ListView1.Items.Add(TextBox1.Text) '使用内置的 Add 方法添加 Item（这种方法返回对刚刚添加的 Item 的引用）。
        item.SubItems.Add(tktstring)

        ListView1.Items(0).Selected = True
        ' showrightcol receives the XML from the selected row's subitem 1.
        Call showrightcol(ListView1.SelectedItems(0).SubItems(1).Text)
        Dim ini As New Cini(Application.StartupPath & "\3in1.ini")
        ' The trimmed issuer goes to ticketagent and the untrimmed text goes to the ini file, so
        ' the next inidetrp call prefills it.
        ticketagent = Trim(issuedby.Text)
        ini.WriteValue("INVOICESETUP", "TICKETAGENT", issuedby.Text)


        ini = Nothing
        Panel1.Visible = False
    End Sub

    ''' <summary>
    ''' Pads str on the right to tnum display columns, measuring length in the system default ANSI
    ''' encoding's bytes, so a double-byte character counts as two.
    ''' </summary>
    Private Function padc(ByVal str As String, ByVal tnum As Integer) As String
        Dim blen() As Byte = Encoding.Default.GetBytes(str)
        Dim plen As Integer = blen.Length
        ' For example, "北京" is 4 bytes under a GB2312 default encoding, so with tnum 11 seven
        ' spaces are added, giving 11 columns.
        If tnum >= plen Then

            If plen = str.Length Then

                padc = str & "".PadRight(tnum - plen)
            Else
                padc = str & "".PadRight(tnum - plen)
            End If

        Else
            ' When str is wider than tnum it is returned whole, not cut, so the rest of the row
            ' shifts right.
            padc = str
        End If
    End Function

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' Closes the panel without building output. The edited values stay in the controls.
        Panel1.Visible = False
    End Sub

    Private Sub fare_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fare.TextChanged
        ' Val reads the leading number of each box and gives 0 for empty or non-numeric text. For
        ' example, fare "1000", atax "50" and two empty boxes give "1050.00". Each of these four
        ' handlers performs the same sum.
        ftotal.Text = Format(Val(fare.Text) + Val(atax.Text) + Val(ftax.Text) + Val(otax.Text), ".00")
    End Sub

    Private Sub atax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles atax.TextChanged
        ftotal.Text = Format(Val(fare.Text) + Val(atax.Text) + Val(ftax.Text) + Val(otax.Text), ".00")
    End Sub

    Private Sub ftax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ftax.TextChanged
        ftotal.Text = Format(Val(fare.Text) + Val(atax.Text) + Val(ftax.Text) + Val(otax.Text), ".00")
    End Sub

    Private Sub otax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles otax.TextChanged
        ftotal.Text = Format(Val(fare.Text) + Val(atax.Text) + Val(ftax.Text) + Val(otax.Text), ".00")
    End Sub

    Private Sub ToolTip1_Draw(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawToolTipEventArgs) Handles ToolTip1.Draw

    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup

    End Sub

End Class
