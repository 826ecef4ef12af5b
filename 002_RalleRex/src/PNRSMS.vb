' Turns raw PNR text into a Chinese itinerary SMS, sends it, and checks the account's SMS balance.
' The public updatedata method runs anapnrcont, which reads passenger names and fixed-column
' flight segments out of the text and formats them with the Format* and ConvertChnAir helpers.
' Sending and balance queries call the ETservice client on thread-pool threads and marshal label
' changes back to the form through Invoke with the delegates below. Credentials, signature and
' tail text live in the _nowsms* fields, are edited in Panel1 and saved to an INI file. The
' estimated segment count is recomputed whenever the phone list or the content changes.
Partial Public Class PNRSMS

    ''' <summary>
    ''' Callback signatures for Me.Invoke, so that code running on pool threads can update controls
    ''' on the form's thread; invisiblecallback and showleftcallback are used below.
    ''' </summary>
    Delegate Sub updatedatacallback(ByVal pnrcon As String)
    Delegate Sub invisiblecallback()
    Delegate Sub checksmsleftcallback()
    Delegate Sub showleftcallback(ByVal leftsum As String)
    Delegate Sub smssendcallback(ByVal smsobj As smsobject)


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            If _nowsmsuser = "" Then
                MsgBox("请设置短信用户！")
                Exit Sub
            End If

            ' A length check only, so a comma-separated list of numbers passes as long as its
            ' total length is at least 11.
            If telphone.Text.Length < 11 Then
                MsgBox("请输入正确的手机号")
                Exit Sub
            End If

            If smscontent.Text.Length = 0 Then
                MsgBox("请输入要发送的内容")
                Exit Sub
            End If
            ' Label10 is placed under the content box as a sending indicator and stays visible
            ' until smssend hides it through Invoke.
            Label10.Top = smscontent.Top + 30
            Label10.Visible = True
            ' The tail text is appended here, so it is sent and counted as part of the content,
            ' and the values are captured before the pool thread runs.
            Dim smsobj As New smsobject With {._tel = telphone.Text, ._content = smscontent.Text + _nowtailtxt}
            Threading.ThreadPool.QueueUserWorkItem(AddressOf smssend, smsobj)

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub smssend(ByVal smsobj As smsobject)
        Try
            ' A new client is created for each send and closed right after the call.
            Dim etservice As New ETservice.itermAPIClient
            Dim tel As String = smsobj._tel
            Dim content As String = smsobj._content
            Dim telcount As Integer = Split(tel, ",").Count
            If telcount = 0 Then telcount = 1
            ' Segments are 65 characters each, rounded up, times the recipient count; for example,
            ' 130 characters to "a,b" gives 2 * 2 = 4.
            Dim smscount As Integer = RoundCount(content.Length / 65) * telcount
            Dim reponse As String = etservice.ClientSendsms(_nowsmsuser, _nowsmspass, tel, content, _nowsmssign, smscount)
            etservice.Close()
            '发送成功后，隐藏label
            Dim asy0 As New invisiblecallback(AddressOf invisible)
            Me.Invoke(asy0)
            ' Only this exact reply counts as success; any other reply text is shown to the user
            ' as it is.
            If reponse = "Send Success!" Then
                MsgBox("发送成功！")
            Else
                MsgBox(reponse)
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
            MsgBox("发生错误!")
        End Try
    End Sub
    Private Sub invisible()
        Label10.Visible = False
    End Sub
    Public Sub updatedata(ByVal pnrcon As String)
        smscontent.Text = anapnrcont(pnrcon)
    End Sub
    ''' <summary>
    ''' The name block starts at the first "1." (or "0." if there is none) and ends at the first
    ''' case-insensitive match of the PNR number after it. Either search failing returns the error
    ''' text instead of a message.
    ''' </summary>
    Private Function anapnrcont(ByVal pnrcont As String) As String
        Dim start As Integer
        Dim [end] As Integer
        Dim infor As String

        start = InStr(pnrcont, "1.")
        If start = 0 Then
            start = InStr(pnrcont, "0.")
        End If
        If start = 0 Then Return "pnr信息提取有误，请确认pnr有效且已授权!"

        Dim server As Integer = InStr(start, pnrcont, Trim(prePnrno.Text), vbTextCompare) '获取pnr出票者资料
        If server = 0 Then Return "pnr信息提取有误，请确认pnr有效且已授权!"
        Dim servername As String = Trim(Mid(pnrcont, start, server - start))
        Debug.WriteLine(servername)
        Dim allname As String = ""
        start = 1
        [end] = 1
        Do While True
            ' Each name follows a dot. For "1.ZHANG/SAN 2.LI/SI", the first dot is at 2 and the
            ' next at 14, so Mid(3, 10) gives "ZHANG/SAN " before trimming. The length of end -
            ' start - 2 removes the next dot and the one-digit number in front of it.
            start = InStr([end], servername, ".")
            If start <= 0 Then
                Exit Do
            End If
            [end] = InStr(start + 1, servername, ".")
            If [end] <= 0 Then
                allname = allname & Trim(Mid$(servername, start + 1)) '获取最后的名字 即最后一个点到结尾的字符
                Exit Do
            Else
                allname = allname & Trim(Mid$(servername, start + 1, [end] - start - 2)) & ","
            End If
        Loop
        start = 0
        [end] = 0
        infor = ""
        Dim temps As Integer = 0
        '获取航班信息，因为国际航班与国内航班的pnr里面把“/”置非，故用"."和" *"分两次获取航班信息
        Do While True
            start = InStr(temps + 1, pnrcont, ".  ")
            [end] = InStr(temps + 1, pnrcont, ". *")
            ' ". *" is used when ".  " is missing or appears later, as long as ". *" was found at
            ' all.
            If start = 0 Or (start > [end] And [end] <> 0) Then
                start = [end]
            End If
            If start > 0 Then
                ' Offsets from the dot: airline at +3, flight number at +3 (6 chars), weekday at
                ' +14, date at +16 (5 chars), departure and arrival airports at +23 and +26, times
                ' at +36 and +41, and terminals at +57 and +59. A terminal is skipped when its
                ' first column is a space.
                infor = infor & FormatAirline(Mid(pnrcont, start + 3, 2)) & Trim(Mid(pnrcont, start + 3, 6)) & "/" & FormatDate(Mid(pnrcont, start + 16, 5)) & "/" & FormatWeek(Mid(pnrcont, start + 14, 2)) & "/" & ConvertChnAir(Mid(pnrcont, start + 23, 3)) & IIf(Mid(pnrcont, start + 57, 1) = " ", "", FormatTerm(Mid(pnrcont, start + 57, 2))) & FormatTime(Mid(pnrcont, start + 36, 4)) & "-" & ConvertChnAir(Mid(pnrcont, start + 26, 3)) & IIf(Mid(pnrcont, start + 59, 1) = " ", "", FormatTerm(Mid(pnrcont, start + 59, 2))) & FormatTime(Mid(pnrcont, start + 41, 4)) & ","
                temps = start
            Else
                Exit Do
            End If
        Loop
        Dim addmsg As String = ""
        addmsg = "请注意提前登机/编号" & UCase(prePnrno.Text)
        Return allname & " " & infor & addmsg
    End Function

    Private Function ConvertChnAir(ByVal airport As String) As String
        Dim ac As New airportcode
        Return ac.GetCHNAirport(airport)
    End Function

    ''' <summary>
    ''' Expects a day followed by a month abbreviation, for example "12MAR" becomes "3月12日". An
    ''' unmatched month keeps its three letters in uppercase.
    ''' </summary>
    Private Function FormatDate(ByVal datestr As String) As String
        Dim daystr As String = ""
        Dim monthstr As String = ""
        daystr = Strings.Left(datestr, 2)
        monthstr = UCase(Strings.Right(datestr, 3))
        Select Case monthstr
            Case "JAN"
                monthstr = "1月"
            Case "FEB"
                monthstr = "2月"
            Case "MAR"
                monthstr = "3月"
            Case "APR"
                monthstr = "4月"
            Case "MAY"
                monthstr = "5月"
            Case "JUN"
                monthstr = "6月"
            Case "JUL"
                monthstr = "7月"
            Case "AUG"
                monthstr = "8月"
            Case "SEP"
                monthstr = "9月"
            Case "OCT"
                monthstr = "10月"
            Case "NOV"
                monthstr = "11月"
            Case "DEC"
                monthstr = "12月"
        End Select
        Return monthstr & daystr & "日"
    End Function
    ''' <summary>
    ''' Maps a two-letter carrier code to a Chinese name, and any unlisted code to the generic "航班".
    ''' </summary>
    Private Function FormatAirline(ByVal airline As String) As String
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
    ''' <summary>
    ''' "0830" becomes "08:30"; blank input gives an empty string, so no time is shown.
    ''' </summary>
    Private Function FormatTime(ByVal timestr As String) As String
        If Trim(timestr).Length > 0 Then
            timestr = Strings.Left(timestr, 2) & ":" & Strings.Right(timestr, 2)
            Return timestr
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' "T2" becomes "T2航站楼"; input that is blank or only hyphens gives an empty string.
    ''' </summary>
    Private Function FormatTerm(ByVal term As String) As String
        Dim tmpterm As String = Replace(Trim(term), "-", "") '有时候航站用空格分隔，有时是用-分隔
        If tmpterm <> "" Then
            Return tmpterm & "航站楼"
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Unrecognised codes give an empty string, so the weekday part of the segment is left empty.
    ''' </summary>
    Private Function FormatWeek(ByVal week As String) As String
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

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        smscontent.Text = ""
        ' The Anapnr instance is not stored; it receives the main window's socket, this form and
        ' the trimmed PNR number.
        Dim ac As New Anapnr(NowMainWin.startsocket, Me, Trim(prePnrno.Text))
    End Sub

    ''' <summary>
    ''' Opens the settings panel filled with the values now in use.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Panel1.Visible = True
        smsusertxt.Text = _nowsmsuser
        smspasstxt.Text = _nowsmspass
        smssigntxt.Text = _nowsmssign
        smstailtxt.Text = _nowtailtxt
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Try
            ' The four values go to the SMS section of 3in1.ini in the startup folder, and the
            ' fields are updated only after every write succeeds. If a write fails, the panel
            ' stays open and the old values remain.
            Dim inifile As New Cini(Application.StartupPath & "\3in1.ini")
            inifile.WriteValue("SMS", "SMSUSER", smsusertxt.Text)
            inifile.WriteValue("SMS", "SMSPASS", smspasstxt.Text)
            inifile.WriteValue("SMS", "SMSSIGN", smssigntxt.Text)
            inifile.WriteValue("SMS", "SMSTAIL", smstailtxt.Text)
            inifile = Nothing
            _nowsmsuser = smsusertxt.Text
            _nowsmspass = smspasstxt.Text
            _nowsmssign = smssigntxt.Text
            _nowtailtxt = smstailtxt.Text
            Panel1.Visible = False
        Catch ex As Exception
            MsgBox("设置失败！")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the panel without saving; the text boxes are refilled the next time it opens.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Panel1.Visible = False
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        checksmsleft()
    End Sub
    ''' <summary>
    ''' Called on a pool thread at load and on the UI thread from Button3. The reply is always
    ''' passed to showleft through Invoke, so both paths update the label the same way.
    ''' </summary>
    Private Sub checksmsleft()
        Try
            Dim etserice As New ETservice.itermAPIClient
            Dim smsleftsum As String = ""
            smsleftsum = etserice.QueryLeftsms(_nowsmsuser, _nowsmspass)
            etserice.Close()
            Dim asy As New showleftcallback(AddressOf showleft)
            Me.Invoke(asy, smsleftsum)
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
            MsgBox("发生错误!")
        End Try
    End Sub
    Private Sub showleft(ByVal leftsum As String)
        ' Only this exact reply from the service is treated as bad credentials, and it also
        ' disables the content box until a later check succeeds.
        If leftsum <> "短信用户名或密码不正确!" Then
            Label8.Text = "您的短信余额：" & leftsum & "条"
            smscontent.Enabled = True
        Else
            Label8.Text = leftsum
            smscontent.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same estimate as smssend, but it uses only the box text; the tail text added at send time is
    ''' not counted here.
    ''' </summary>
    Private Sub smscontent_TextChanged(sender As Object, e As EventArgs) Handles smscontent.TextChanged
        Dim telcount As Integer = Split(telphone.Text, ",").Count
        If telcount = 0 Then telcount = 1
        Dim smscount As Integer = RoundCount(smscontent.TextLength / 65) * telcount

        Label9.Text = "预计" & smscount & "条"
    End Sub
    ''' <summary>
    ''' Rounds a non-negative value up: 1.2 gives 2, 2.0 gives 2, and 0 gives 0.
    ''' </summary>
    Private Function RoundCount(ByVal valcount As Double) As Integer
        If Fix(valcount) = valcount Then
            Return Fix(valcount)
        Else
            Return Fix(valcount) + 1
        End If
    End Function

    ''' <summary>
    ''' Repeats the estimate so the label follows changes to either box.
    ''' </summary>
    Private Sub telphone_TextChanged(sender As Object, e As EventArgs) Handles telphone.TextChanged
        Dim telcount As Integer = Split(telphone.Text, ",").Count
        If telcount = 0 Then telcount = 1
        Dim smscount As Integer = RoundCount(smscontent.TextLength / 65) * telcount

        Label9.Text = "预计" & smscount & "条"

    End Sub


    ''' <summary>
    ''' The balance check runs off the UI thread so the form can open without waiting for the
    ''' service.
    ''' </summary>
    Private Sub PNRSMS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Threading.ThreadPool.QueueUserWorkItem(AddressOf checksmsleft)
    End Sub
    ''' <summary>
    ''' Holds the phone list and final content for the queued send, because QueueUserWorkItem passes
    ''' a single state object.
    ''' </summary>
    Public Class smsobject
        Public _tel As String
        Public _content As String
    End Class
End Class
