' Watches seat availability on flights for one task and books the seats once enough are free. The
' constructor registers the task in alltask and, when its state is 0, runs a first availability
' query. After that, the one-second timer repeats the query each time timesum passes the refresh
' interval. executeav sends the query over the bound socket and polls ccresult for the reply, and
' ana_av reads the cabin's code from that reply. Depending on the code, ana_av books through dosd,
' keeps waiting, or ends the task through changestate. timesum is shared: the timer raises it
' every second, and every reply wait gives up once it exceeds 10.
Imports System.Net
Imports System.Threading

Public Class Catchcabin
    Implements IDisposable
    ''' <summary>
    ''' Holds every live task under its cid. The constructor adds it with Hashtable.Add, which
    ''' throws on a duplicate cid, and Dispose removes it.
    ''' </summary>
    Public Shared alltask As New Hashtable
    Private WithEvents taskTimer As New Timers.Timer       '开始抓位后的快速请求
    Private _bindconfig As Socket
    Private _freshinterval As String
    Private _taskstarttime As String
    Private _taskendtime As String
    Private _dep() As String
    Private _des() As String
    Private _flightno() As String
    Private _flightdate() As String
    Private _flighttime() As String
    Private _passengername() As String
    Private _cabin() As String
    Private _cid As String
    Private _state As String
    Private _taskcreator As String
    Private _prePnrno As String
    Private _xecmd As String
    Private _defnickname As String
    ''' <summary>
    ''' Counts timer seconds. It serves both as the refresh counter and as the timeout for every
    ''' reply wait, so each reset restarts both.
    ''' </summary>
    Private timesum As Integer
    ''' <summary>
    ''' While True, each query carries the airline code, taken as the first two characters of the
    ''' flight number.
    ''' </summary>
    Private needairline As Boolean = True
    Private nowpidhashcode
    Private _mobile As String
    Private _thisno As Integer
    Private _thiscmd As String
    Private avbusy As Integer     ' 1 while executeav runs, so that no tick starts a second run
    ''' <summary>
    ''' Reply buffer. Each exchange clears it, sends a command and then polls every 50 ms until it
    ''' becomes non-empty or timesum exceeds 10.
    ''' </summary>
    Public ccresult As String


    Public Sub New(ByVal bindconfig As Socket, ByVal cid As String, ByVal taskstarttime As String, ByVal taskendtime As String, ByVal freshinterval As String, ByVal dep As String, ByVal des As String, ByVal flightno As String, ByVal flightdate As String, ByVal flighttime As String, ByVal passengername As String, ByVal cabin As String, ByVal taskcreator As String, ByVal state As String, prepnrno As String, ByVal xecmd As String, ByVal tel As String)
        _bindconfig = bindconfig
        ' Val turns "30" into 30, stored as the string "30". Non-numeric text gives 0, so a query
        ' becomes due after one tick.
        _freshinterval = Val(freshinterval)
        _taskstarttime = taskstarttime
        _taskendtime = taskendtime
        ' Each comma list gives one entry per segment, index-aligned, so segment a reads entry a
        ' of every list. Passenger names give one entry per person.
        _dep = Split(dep, ",")
        _des = Split(des, ",")
        _flightno = Split(flightno, ",")
        _flightdate = Split(flightdate, ",")
        _flighttime = Split(flighttime, ",")
        _passengername = Split(passengername, ",")
        _cabin = Split(cabin, ",")
        _xecmd = xecmd
        _cid = cid
        _state = state
        _taskcreator = taskcreator
        _prePnrno = prepnrno
        _mobile = tel
        ' An empty phone number falls back to a fixed default recipient for the SMS.
        If _mobile = "" Then
            _mobile = "13800000000"
        End If
        ' System.Timers.Timer raises Elapsed on pool threads, so ticks can arrive while the
        ' constructor's own query runs. avbusy keeps the two from overlapping.
        taskTimer.Enabled = True
        taskTimer.Interval = 1000
        alltask.Add(cid, Me)
        ' The constructor blocks until this first query, and any booking it triggers, has
        ' finished.
        If _state = 0 AndAlso Interlocked.Exchange(avbusy, 1) = 0 Then
            executeav()
            avbusy = 0
        End If
    End Sub

    Private Sub executeav()
        ' Builds one query per segment. For example, dep "PEK", des "SHA" and flight "CA1501" give
        ' "av h PEKSHA/<date>*CA".
        Dim avcmd(UBound(_dep)) As String
        timesum = 0
        For a = 0 To UBound(avcmd)
            If Not needairline Then
                avcmd(a) = "av h " + _dep(a) + _des(a) + "/" + _flightdate(a)
            Else
                avcmd(a) = "av h " + _dep(a) + _des(a) + "/" + _flightdate(a) + "*" + Left(_flightno(a), 2)
            End If

            Dim currentpid As DictionaryEntry
            nowpidhashcode = currentpid.Value
            Do
                ccresult = ""
                _bindconfig.sendcmd(avcmd(a), Me)
                ' The wait ends with an empty ccresult once timesum exceeds 10. Busy resends do
                ' not reset timesum, so repeated busy replies also run into this limit.
                While ccresult = "" And timesum <= 10
                    Thread.Sleep(50)
                End While
                ' A busy reply is resent after one second. The loop continues until some other
                ' reply, or none within the wait, comes back.
                If InStr(ccresult, "服务器忙") > 0 Or InStr(ccresult, "配置正忙") > 0 Or InStr(ccresult, "配置正在被") > 0 Then
                    Thread.Sleep(1000)
                Else
                    Exit Do
                End If
            Loop
            If Not ccresult = "" Then
                ana_av(ccresult, a)
                ccresult = ""
            End If
            ' This ends the loop after index 0, so each run queries and analyses the first segment
            ' only.
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Finds the reply line for segment no, reads the availability code that follows the wanted
    ''' cabin letter, and acts on it. If no line matches, it pages on with "pn" and calls itself on
    ''' the next page.
    ''' </summary>
    Sub ana_av(ByVal re As String, ByVal no As Integer)
        Try
            Dim arre As String = re
            Dim porder, nextorder, pos As Integer
            Dim wrflight As String = ""
            Dim m As Integer = 0
            Dim posb As Integer = 0
            Dim yushu As String = ""
            Dim nextposs() As String
            Dim act As String
            Dim tempnextpos As Integer

            nextposs = Split(arre, vbCr)
            For i = 0 To UBound(nextposs)
                Debug.WriteLine(InStr(nextposs(i), _flightno(no), CompareMethod.Text))
                ' A line counts only when the flight number starts within its first 11 characters.
                If InStr(nextposs(i), _flightno(no), CompareMethod.Text) < 12 And InStr(nextposs(i), _flightno(no), CompareMethod.Text) > 0 Then
                    porder = InStr(nextposs(i), _flightno(no), CompareMethod.Text)
                    If porder > 0 And UBound(_flightno) > 0 Then
                        ' For a multi-segment task, the match is kept only when the following line
                        ' holds the flight number at _thisno + 1. Otherwise porder is cleared and
                        ' the search goes on.
                        tempnextpos = If(i < UBound(nextposs), InStr(nextposs(i + 1), _flightno(_thisno + 1), CompareMethod.Text), 0)
                        If tempnextpos > 0 Then
                            wrflight = nextposs(i)
                            Exit For
                        Else
                            porder = 0
                        End If
                    ElseIf porder > 0 And UBound(_flightno) = 0 Then
                        wrflight = nextposs(i)
                        Exit For
                    End If
                End If
            Next
            '找到
            If porder = 0 And InStr(arre, vbCr) = 0 Then         '如果只有一行
                ' In a single-line reply, a hit is accepted when the character four places before
                ' it is a digit. The 160 characters from there are then treated as the flight's
                ' line.
                porder = InStr(porder + 1, arre, _flightno(no), CompareMethod.Text)
                Do While porder > 0
                    If IsNumeric(Mid(arre, porder - 4, 1)) Then
                        wrflight = Mid(arre, porder - 4, 160)
                        Exit Do
                    End If
                    porder = InStr(porder + 1, arre, _flightno(no), CompareMethod.Text)
                Loop
            End If

            If porder > 0 Then
                ' The cabin codes are taken from characters 16 to 45. If the line has ">", 40 more
                ' characters are added, starting 15 after it.
                act = Mid(wrflight, 16, 30)
                pos = InStr(wrflight, ">")
                If pos > 0 Then
                    act = act & Mid(wrflight, pos + 15, 40)
                End If
                ' For example, act containing " Y8" puts posb on the space, so Mid(act, posb + 2,
                ' 1) yields "8".
                posb = InStr(act, " " & _cabin(no), CompareMethod.Text)
                If posb > 0 Then
                    yushu = Trim(Mid(act, posb + 2, 1))
                End If

                ' The task books on "A" or on a number at least as large as the passenger count.
                ' For example, with two names "3" books, while "1" falls to the next branch and
                ' keeps checking.
                If yushu = "A" Or (Val(yushu) > 0 And Val(yushu) >= UBound(_passengername) + 1) Then
                    Debug.WriteLine("do sd")
                    ' The line's leading digit is its order in the listing, which is what the sd
                    ' command needs.
                    nextorder = Val(Mid(wrflight, 1, 1))
                    dosd(nextorder, no)
                ElseIf yushu = "S" Or yushu = "C" Or yushu = "R" Or yushu = "L" Or yushu = "Q" Or IsNumeric(yushu) Then
                    Debug.WriteLine("continue check")
                    ' While the end time lies ahead, timesum is reset so the next query waits a
                    ' full interval. Past the end time, the task ends with state 4.
                    If Now < _taskendtime Then
                        timesum = 0
                        If ismsl Then
                            _bindconfig.sendcmd("out", 0)
                            _bindconfig._getlefttime = 1
                        End If
                    Else
                        _state = 4
                        changestate("4")
                    End If
                Else
                    ' Any code not listed above ends the task with state 9.
                    _state = 9
                    changestate("9")
                    Debug.WriteLine("end check")
                End If
                Debug.WriteLine(wrflight)
                Debug.WriteLine(yushu)
            Else
                ccresult = ""
                _bindconfig.sendcmd("pn", Me)
                While ccresult = "" And timesum <= 10
                    Thread.Sleep(50)
                End While
                ' Paging recurses only while the next page still contains the segment's date.
                ' Otherwise the search stops.
                If Not ccresult = "" And InStr(ccresult, _flightdate(no), CompareMethod.Text) > 0 Then
                    ana_av(ccresult, no)
                    ccresult = ""
                End If
            End If

        Catch ex As Exception
            Debug.WriteLine(ex.Message + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    Public Sub changestate(ByVal st As String, Optional ByVal pnrno As String = "")
        _state = st
        ' Updates the row whose column 0 equals _cid, putting the state in column 12 and the
        ' record number in column 13. The scan stops at the first row with an empty column 0.
        For i = 0 To UBound(_eterm_catchcabin)
            If _eterm_catchcabin(i, 0) = "" Then
                Exit For
            ElseIf _eterm_catchcabin(i, 0) = _cid Then
                _eterm_catchcabin(i, 12) = st
                If Not pnrno = "" Then
                    _eterm_catchcabin(i, 13) = pnrno
                End If
            End If
        Next
        ' State "3" is kept in memory only. Every other state is also written to the cid's section
        ' of taskinfo.ini.
        If Not st = "3" Then
            Dim _eterm_catchcabin_ini As New Cini(Application.StartupPath + "\" + "taskinfo.ini")
            _eterm_catchcabin_ini.WriteValue(_cid, "STATE", st)
            If Not pnrno = "" Then
                _eterm_catchcabin_ini.WriteValue(_cid, "PREPNRNO", pnrno)
            End If
            _eterm_catchcabin_ini = Nothing
        End If

    End Sub

    Private Sub dosd(ByVal flightorder As Integer, ByVal cabinno As Integer)      '生成sd等指令
        Try
            ' The submission holds, in order: the sd line, one nm line with "1" before each name,
            ' contacts, a ticketing time limit, one foid line per passenger, and "@i".
            Dim fdcmd As String
            Dim submitstr As String
            Dim pnrno As String
            Dim ct As String = ""
            Dim os As String = "nm"
            Dim sscmd As String = ""
            If ctinfo = "" Then
                ct = "ct60000000" + vbCr        '如没有设定，则传入默认电话
            Else
                ct = "osi yy ctct " + ctinfo + vbCr
            End If
            ct = ct + "osi " + Left(_flightno(cabinno), 2) + " ctct 13800000001" + vbCr
            ' The limit is two hours before the first segment's hhmm time. For example, "0830"
            ' gives "630". "0130" would go negative, so it becomes 130 + 2400 - 200 = 2330 on the
            ' previous day, with the date rebuilt from day, changemon's month and a two-digit
            ' year.
            Dim outtime As String = Val(_flighttime(0)) - 200
            Dim outdate As String = _flightdate(0)
            If Val(_flighttime(0)) - 200 < 0 Then
                outtime = _flighttime(0) + 2400 - 200
                Dim mydate As Date = DateValue(formatdate(outdate))
                Dim newdate As Date = mydate.AddDays(-1)
                outdate = newdate.ToString("yyyy-MM-dd")
                outdate = Mid(outdate, 9, 2) + changemon(Mid(outdate, 6, 2)) + Mid(outdate, 3, 2)
            End If
            Dim tls As String
            If officeinfo = "" Then
                tls = "tk tl/" + outtime + "/" + outdate + "/OFFICE_ID" + vbCr
            Else
                tls = "tk tl/" + outtime + "/" + outdate + "/" + officeinfo + vbCr
            End If
            Dim rf As String = "@i"
            Dim xecmdrec As String = ""
            timesum = 0
            ' For example, flight order 3, cabin "Y" and two passengers give "sd3Y2".
            fdcmd = "sd" + CStr(flightorder) + _cabin(cabinno) + CStr(UBound(_passengername) + 1) + vbCr
            For iname = 0 To UBound(_passengername)
                os = os + "1" + _passengername(iname)
                ' The passenger numbers P1, P2 and so on follow the name order.
                sscmd += "ssr foid " + Left(_flightno(cabinno), 2) + " hk/ni1111111/P" & iname + 1 & vbCr
            Next
            os = os + vbCr
            submitstr = fdcmd + os + ct + tls + sscmd + rf
            ccresult = ""
            ' When a record already exists, it is retrieved first. Only the optional _xecmd and
            ' the sd line are sent to it, without names, contacts or time limit. Both replies come
            ' back here, the record's display cleared and the wait counted anew before the sd reply
            ' is awaited.
            If Not _prePnrno = "" Then
                _bindconfig.sendcmd("rt" + _prePnrno, Me)
                While ccresult = "" And timesum <= 10
                    Thread.Sleep(50)
                End While
                ccresult = ""
                timesum = 0
                If Not _xecmd = "" Then
                    fdcmd = _xecmd + vbCr + fdcmd + "@i"
                Else
                    fdcmd += "@i"
                End If
                _bindconfig.sendcmd(fdcmd, Me)
            Else
                _bindconfig.sendcmd(submitstr, Me)
            End If
            ' Replies containing "NO PNR" are not taken as the answer, so polling goes on until
            ' another reply arrives or the wait times out.
            While (ccresult = "" Or InStr(ccresult, "NO PNR", CompareMethod.Text) > 0) And timesum <= 10
                Thread.Sleep(50)
            End While
            pnrno = getpnr(ccresult)

            If Not pnrno = "" And InStr(ccresult, "PNR CANCELLED", CompareMethod.Text) = 0 Then     '抓位成功
                _state = 8
                changestate("8", pnrno)
                If _prePnrno = "" Then
                    sendsms("抓位成功!PNR:" + getpnr(ccresult), _mobile)
                Else
                    sendsms(_prePnrno + "抓位成功!", _mobile)
                End If
                Debug.WriteLine(ccresult)
                ' Dispose stops the timer and removes the task, so no further queries run after a
                ' booking.
                Me.Dispose()
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.Message + vbCrLf + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first line's leading six characters when the line does not start with a space,
    ''' has no space in those six, and has a space as its seventh character. If no line qualifies,
    ''' it returns "".
    ''' </summary>
    Private Function getpnr(ByVal messagereceive As String) As String
        Dim lines() As String = Split(messagereceive, vbCr)
        Dim pnr As String
        For i = 0 To UBound(lines)
            If Not Left(lines(i), 1) = " " And Mid(lines(i), 7, 1) = " " And InStr(Left(lines(i), 6), " ") = 0 Then
                pnr = Left(lines(i), 6)
                If Len(Trim(pnr)) = 6 Then
                    Return pnr
                End If
            End If
        Next
        Return ""
    End Function

    Private Function sendsms(ByVal content As String, ByVal tel As String) As Boolean
        Dim response As String
        Dim pwd As String
        Dim msgcontent As String = content + "【民航信息】"
        Dim userid As String = "YOUR_SMS_USERID"
        pwd = "YOUR_SMS_PASSWORD"
        ' The gateway's address is the setting 3in1.ini [SMSGATEWAY] URL, else the built-in one.
        Dim gateway As String = New Cini(Application.StartupPath & "\3in1.ini").ReadValue("SMSGATEWAY", "URL")
        If gateway = "" Then gateway = "203.0.113.10:5169"
        ' The message text is inserted into the query string as it is.
        response = Me.doGetRequest("http://" + gateway + "/HttpPostSendSms1.aspx?userid=" + userid + "&pwd=" + pwd + "&mobiles=" + tel + "&msgcontent=" + msgcontent)
        Debug.WriteLine("Get response is: " + response)
        ' Only a response containing error number 100 counts as sent, and a one-second pause
        ' follows it.
        If InStr(response, "<ErrorNumber>100</ErrorNumber>") > 0 Then
            Thread.Sleep(1000)
            Return True
        Else
            Debug.WriteLine("Send Failed! " + CStr(Now))
            Return False
        End If
    End Function

    ''' <summary>
    ''' Any exception, including the 5-second timeout, is swallowed and gives "". sendsms then
    ''' treats that as a failed send.
    ''' </summary>
    Private Function doGetRequest(ByVal url As String) As String

        Dim result As String = ""
        Try
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
            req.Timeout = 5000
            req.Method = "GET"
            req.ContentType = "application/x-www-form-urlencoded"
            Dim res As HttpWebResponse = DirectCast(req.GetResponse, HttpWebResponse)
            Dim sr As New System.IO.StreamReader(res.GetResponseStream, System.Text.Encoding.ASCII)
            result = sr.ReadToEnd()
            sr.Close()
            res.Close()
        Catch
        End Try
        Return result
    End Function

    Private Sub taskTimer_tick(sender As Object, e As EventArgs) Handles taskTimer.Elapsed
        ' Ticks keep counting during a running query, which lets that query's reply waits time
        ' out.
        timesum += 1
        ' The next query runs once more than _freshinterval seconds have passed since executeav
        ' last reset timesum, and only while the state is 0 and no run is under way.
        If timesum > _freshinterval And _state = 0 AndAlso Interlocked.Exchange(avbusy, 1) = 0 Then
            Debug.WriteLine(Me.GetHashCode)
            executeav()
            avbusy = 0
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer and drops the task from alltask. dosd calls this after a successful booking.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        taskTimer.Enabled = False
        alltask.Remove(_cid)
        GC.SuppressFinalize(Me)
    End Sub
End Class
