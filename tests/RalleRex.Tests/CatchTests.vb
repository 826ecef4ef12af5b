Imports System.Reflection
Imports RalleRex

''' <summary>Cabin catching (工具>抓位子): tasks run on a profile's connection to the stand-in host.</summary>
<Collection("App folder")>
Public Class CatchTests
    Implements IDisposable

    ' The program's folder for these tests; it stays, as the tests after them write there too.
    Private Shared ReadOnly dir As String = AppFolder.Make()
    ''' <summary>
    ''' EtermHost gets the port the connection uses plus a second free port.
    ''' </summary>
    Private ReadOnly hostport As Integer = FreePort()
    Private ReadOnly host As Process = Stubs.Start("EtermHost", hostport & " " & FreePort(), hostport)
    Private ReadOnly smsport As Integer = FreePort()
    ''' <summary>
    ''' The SMS gateway appends the notices it receives to this file in the shared program folder.
    ''' The first test reads the notices from it.
    ''' </summary>
    Private ReadOnly record As String = Path.Combine(dir, "sms.log")
    Private ReadOnly gateway As Process = Stubs.Start("SmsGateway", smsport & " """ & record & """", smsport)
    ''' <summary>
    ''' The tests read task states from taskinfo.ini in the program's folder, one section per task
    ''' id.
    ''' </summary>
    Private ReadOnly tasks As New Cini(Path.Combine(dir, "taskinfo.ini"))
    Private ReadOnly mw As New MainWin()
    Private ReadOnly conn As RalleRex.Socket

    Public Sub New()
        ' The gateway URL is written before any task runs, so that notices go to the local
        ' gateway. Call is needed because the statement begins with New.
        Call New Cini(Path.Combine(dir, "3in1.ini")).WriteValue("SMSGATEWAY", "URL", "127.0.0.1:" & smsport)
        ' The profile is named CATCH, which is the name the first test types into whichconfig. The
        ' loop waits up to 10 s (100 × 100 ms) for the sign-in and goes on even if it never comes.
        conn = New RalleRex.Socket("CATCH", "127.0.0.1", hostport, "1", "AGENT01", "PASS01", "", "", "0", mw, 0)
        For i As Integer = 1 To 100
            If conn._etermconn Then Exit For
            Threading.Thread.Sleep(100)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The connection is closed before the host is killed. dir is shared and is not deleted
        ' here.
        conn.client_close(False)
        mw.Dispose()
        host.Kill()
        gateway.Kill()
    End Sub

    ''' <summary>What read gives once it is neither empty nor "0", within 20 s.</summary>
    Private Shared Function Outcome(ByVal read As Func(Of String)) As String
        ' The loop polls for at most 20 s (200 × 100 ms). "0" counts as not finished yet. If the
        ' poll times out, the last value read is still returned, so a failed assertion shows the
        ' state it stopped at.
        For i As Integer = 1 To 200
            If read() <> "" And read() <> "0" Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return read()
    End Function

    ''' <summary>The task's state in taskinfo.ini once it has ended.</summary>
    Private Function Outcome(ByVal cid As String) As String
        ' STATE is read from the section named by the task id.
        Return Outcome(Function() tasks.ReadValue(cid, "STATE"))
    End Function

    <Fact>
    Public Sub TaskOnAnExistingPnrBooksTheOpenCabinAndSendsTheNotice()
        Using cc As New Cctool()
            cc.Show()
            ' Button9 with empty fields must refuse, and the test checks the text of the message
            ' it raises.
            Assert.Equal("数据不全!", SmsTests.MessageOf(AddressOf cc.Button9.PerformClick))
            cc.dep.Text = "PEK" : cc.des.Text = "CTU" : cc.flightno.Text = "CA4111" : cc.cabin.Text = "Y"
            cc.flightdate.Text = "16JUN" : cc.flighttime.Text = "1900"
            cc.Button9.PerformClick()
            cc.freshinterval.Text = "1"
            cc.passenger.Text = "ZHANG/SAN,LI/SI"
            cc.prePnrno.Text = "HX1234"
            cc.xecmd.Text = "xe3"
            cc.tel.Text = "13900000001"
            cc.whichconfig.Text = "CATCH"
            Assert.Equal("添加任务成功!", SmsTests.MessageOf(AddressOf cc.Button8.PerformClick))
            ' The task id is the text of ListBox2's last item up to its first "-".
            Dim cid As String = Split(CStr(cc.ListBox2.Items(cc.ListBox2.Items.Count - 1)), "-")(0)
            ' MainWin's timer starts the waiting task; CA4111 is on the second page of the flights.
            GetType(Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mw.Timer1, {EventArgs.Empty})
            ' "8" is the state of a finished booking, and PREPNRNO keeps the record number the
            ' task was given. The notice is matched by the tab-separated phone number, because
            ' other tests write to the same record. Outcome's lambda joins only this task's lines
            ' and gives "" until one appears.
            Assert.Equal("8", Outcome(cid))
            Assert.Equal("HX1234", tasks.ReadValue(cid, "PREPNRNO"))
            ' The record is the class's: wait for this task's own line, not for another test's notice.
            Assert.Contains(vbTab & "13900000001" & vbTab & "HX1234抓位成功!【民航信息】", Outcome(Function() If(File.Exists(record), String.Concat(File.ReadAllLines(record).Where(Function(l) l.Contains(vbTab & "13900000001" & vbTab))), "")))
        End Using
    End Sub

    <Fact>
    Public Sub TasksAddedInOneSecondGetIdsOfTheirOwn()
        Using cc As New Cctool()
            cc.Show()
            cc.dep.Text = "PEK" : cc.des.Text = "CTU" : cc.flightno.Text = "CA4113" : cc.cabin.Text = "Y"
            cc.flightdate.Text = "16JUN" : cc.flighttime.Text = "2100"
            cc.Button9.PerformClick()
            cc.passenger.Text = "WANG/WU"
            cc.whichconfig.Text = "NOCONN"      ' no such connection: the tasks are not started
            ' This waits for a new second to begin, so that the two Button8 clicks below almost
            ' surely fall within the same second, the case where ids must still differ.
            Dim second As Integer = Now.Second
            While Now.Second = second
                Threading.Thread.Sleep(10)
            End While
            SmsTests.MessageOf(AddressOf cc.Button8.PerformClick)
            SmsTests.MessageOf(AddressOf cc.Button8.PerformClick)
            ' The ids are taken the same way as in the first test, from the text before "-".
            Dim ids As List(Of String) = cc.ListBox2.Items.Cast(Of String).Select(Function(x) Split(x, "-")(0)).ToList()
            Assert.Equal(ids.Count, ids.Distinct().Count())
        End Using
    End Sub

    <Fact>
    Public Sub AnalysedReplyWithoutPassengersIsNoRecord()
        Using cc As New Cctool()
            cc.Show()
            ' A previous record number is set, and updatedata is handed a reply that has a segment
            ' but no names line. The message is expected to be "pnr error!".
            cc.prePnrno.Text = "HX1234"
            ' A record display without its names line: the segment alone.
            Assert.Equal("pnr error!", SmsTests.MessageOf(Sub() cc.updatedata(" 2.  CA1501 Y   TU16JUN  PEKSHA HK1   0800 1010          E T3T2")))
        End Using
    End Sub

    <Fact>
    Public Sub NewTaskBooksAPnr()
        ' Positionally, the constructor takes the connection, the task id, an end time (empty
        ' here), the interval in seconds, the route, the flight, the date, the time, the passenger
        ' and the cabin. The record number and the phone come near the end, as the later tests
        ' show. With no record number given, the task must book a new one, a six-character code.
        Dim task As New Catchcabin(conn, "catchtest1", "", "", "1", "PEK", "SHA", "CA1501", "16JUN", "0800", "WANG/WU", "Y", "", "0", "", "", "")
        Assert.Equal("8", Outcome("catchtest1"))
        Assert.Matches("^[A-Z0-9]{6}$", tasks.ReadValue("catchtest1", "PREPNRNO"))
    End Sub

    <Theory>
    <InlineData("1")>
    <InlineData("")>
    Public Sub TaskOnAFullFlightStopsAtItsEndTime(ByVal interval As String)
        ' The end time is three seconds away, in the yyyy-MM-dd HH:mm:ss form the task is given.
        ' Each interval gets its own id, catchtest21 or catchtest2, so the two cases use separate
        ' sections. STATE is still empty just after construction. It must become "4" no sooner
        ' than the end time, well within Outcome's 20 s.
        Dim ends As String = Now.AddSeconds(3).ToString("yyyy-MM-dd HH:mm:ss")
        Dim task As New Catchcabin(conn, "catchtest2" & interval, "", ends, interval, "PEK", "CTU", "CA4113", "16JUN", "2100", "WANG/WU", "Y", "", "0", "", "", "")
        Assert.Equal("", tasks.ReadValue("catchtest2" & interval, "STATE"))
        Assert.Equal("4", Outcome("catchtest2" & interval))
        Assert.True(Now >= CDate(ends))
        task.Dispose()
    End Sub

    <Fact>
    Public Sub DisconnectEndsEveryTaskAndTheConnection()
        ' ToolStripButton1 acts on startsocket, so conn is set there first. Both tasks have an
        ' hour left and a 60 s interval, so only the click can end them. Afterwards alltask must
        ' be empty and the connection down.
        mw.startsocket = conn
        For Each cid As String In {"catchtest3", "catchtest4"}
            Dim task As New Catchcabin(conn, cid, "", Now.AddHours(1).ToString("yyyy-MM-dd HH:mm:ss"), "60", "PEK", "CTU", "CA4113", "16JUN", "2100", "WANG/WU", "Y", "", "0", "", "", "")
        Next
        mw.ToolStripButton1.PerformClick()
        Assert.Empty(Catchcabin.alltask)
        Assert.False(conn._etermconn)
    End Sub

    ''' <summary>An answer of SlowHost: the reply's text after ms.</summary>
    Private Shared Function Reply(ByVal ms As Integer, ByVal text As String) As KeyValuePair(Of Integer, String)
        ' Key is the delay in ms before the reply is sent, and Value is the reply's text.
        Return New KeyValuePair(Of Integer, String)(ms, text)
    End Function

    <Fact>
    Public Sub NoSecondQueryStartsWhileTheFirstAwaitsItsReply()
        ' Every command is answered only after 3 s, which is longer than the task's 1 s interval.
        ' Right after Dispose, Commands must hold just the one availability query.
        Dim host As New SlowHost(mw, Function(cmd) Reply(3000, " 16JUN(TUE) PEKCTU" & vbCr & "1-  CA4113  DS# FQ YQ BQ MS HS KL                PEKCTU 2100   2355   321 0^  E"))
        Dim task As New Catchcabin(host.Conn, "catchtest5", "", Now.AddHours(1).ToString("yyyy-MM-dd HH:mm:ss"), "1", "PEK", "CTU", "CA4113", "16JUN", "2100", "WANG/WU", "Y", "", "0", "", "", "")
        task.Dispose()
        Assert.Equal({"av h PEKCTU/16JUN*CA"}, host.Commands)
        host.Conn.client_close(False)
    End Sub

    <Fact>
    Public Sub BookingOnAnExistingPnrGetsItsFullWaitAfterASlowRetrieval()
        Dim host As New SlowHost(mw, Function(cmd) If(cmd.StartsWith("av"), Reply(0, " 16JUN(TUE) PEKSHA" & vbCr & "1-  CA1501  DS# FA YA BA MA HA KA               PEKSHA 0800   1010   33A 0^  E"),
                                                   If(cmd.StartsWith("rt"), Reply(8000, " 1.WANG/WU HX1234"), Reply(4000, "HX1234 -EOT SUCCESSFUL"))))
        Dim task As New Catchcabin(host.Conn, "catchtest6", "", Now.AddHours(1).ToString("yyyy-MM-dd HH:mm:ss"), "60", "PEK", "SHA", "CA1501", "16JUN", "0800", "WANG/WU", "Y", "", "0", "HX1234", "", "13900000006")
        Assert.Equal("8", Outcome("catchtest6"))
        task.Dispose()
        host.Conn.client_close(False)
    End Sub

    ''' <summary>
    ''' A host of the test's own, for replies that take their time: it signs in whoever comes, keeps
    ''' the commands it gets and answers each with what reply gives, after the ms that it gives.
    ''' </summary>
    Private Class SlowHost
        ''' <summary>
        ''' Commands is filled by the serve thread and read by the test.
        ''' </summary>
        Public ReadOnly Commands As New List(Of String)
        Public ReadOnly Conn As RalleRex.Socket
        Private ReadOnly stream As Net.Sockets.NetworkStream

        Public Sub New(ByVal mw As MainWin, ByVal reply As Func(Of String, KeyValuePair(Of Integer, String)))
            ' Port 0 lets the system pick a free port. The listener is stopped after its one
            ' accepted connection.
            Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            listener.Start()
            Conn = New RalleRex.Socket("SLOW", "127.0.0.1", CType(listener.LocalEndpoint, Net.IPEndPoint).Port, "1", "AGENT01", "PASS01", "", "", "0", mw, 0)
            ' AcceptTcpClient blocks until the Socket made on the line above connects.
            stream = listener.AcceptTcpClient().GetStream()
            listener.Stop()
            Dim r As New BinaryReader(stream)
            ' The first frame is the sign-in, and it is answered with an "o" frame before the
            ' serve thread starts.
            Read(r)
            Send("o"c, "SIGNED IN")
            Dim serve As New Threading.Thread(
                Sub()
                    Try
                        Do
                            Dim cmd As String = Read(r)
                            Commands.Add(cmd)
                            Dim answer As KeyValuePair(Of Integer, String) = reply(cmd)
                            ' Each reply waits on a thread-pool item of its own, so the read loop
                            ' keeps taking commands while slow replies are pending. A reply ends
                            ' with CR and ChrW(16), the same character that KeysTests appends as
                            ' TrgCode.
                            Threading.ThreadPool.QueueUserWorkItem(
                                Sub()
                                    Threading.Thread.Sleep(answer.Key)
                                    Try
                                        Send("r"c, answer.Value & vbCr & ChrW(16))
                                    Catch ex As Exception     ' the test has closed the connection
                                    End Try
                                End Sub)
                        Loop
                    Catch ex As Exception                    ' the connection has closed
                    End Try
                End Sub) With {.IsBackground = True}
            serve.Start()
            ' Until checks that the connection reports itself signed in before the constructor
            ' returns.
            Assert.True(Until(Function() Conn._etermconn))
        End Sub

        Private Shared Function Read(ByVal r As BinaryReader) As String
            ' Bytes 2 and 3 give the frame's total length, high byte first, so the rest of the
            ' frame is that length minus the 4 bytes already read. The text runs from byte 11 to
            ' just before the last byte. For example, a 21-byte frame has f(2)=0 and f(3)=21, so
            ' 17 more bytes are read and the text is bytes 11 to 19.
            Dim f As Byte() = r.ReadBytes(4)
            f = f.Concat(r.ReadBytes(f(2) * 256 + f(3) - 4)).ToArray()
            Return Text.Encoding.Default.GetString(f, 11, f.Length - 12)
        End Function

        Private Sub Send(ByVal type As Char, ByVal data As String)
            ' The header is 11 bytes, with the frame type at byte 10. The text follows, then a
            ' terminating 3, and the length is filled into bytes 2 and 3 last. For "SIGNED IN"
            ' that is 11+9+1 = 21. The lock keeps the thread-pool replies from writing into each
            ' other's frames.
            Dim f As New List(Of Byte) From {1, 0, 0, 0, 0, 0, 0, 1, 1, 1, CByte(AscW(type))}
            f.AddRange(Text.Encoding.Default.GetBytes(data))
            f.Add(3)
            f(2) = CByte(f.Count \ 256)
            f(3) = CByte(f.Count Mod 256)
            SyncLock stream
                stream.Write(f.ToArray(), 0, f.Count)
            End SyncLock
        End Sub
    End Class
End Class
