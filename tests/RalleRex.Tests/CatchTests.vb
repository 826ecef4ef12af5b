Imports System.Reflection
Imports RalleRex

''' <summary>Cabin catching (工具>抓位子): tasks run on a profile's connection to the stand-in host.</summary>
<Collection("App folder")>
Public Class CatchTests
    Implements IDisposable

    ' The program's folder for these tests; it stays, as the tests after them write there too.
    Private Shared ReadOnly dir As String = AppFolder.Make()
    Private ReadOnly hostport As Integer = FreePort()
    Private ReadOnly host As Process = Stubs.Start("EtermHost", hostport & " " & FreePort(), hostport)
    Private ReadOnly smsport As Integer = FreePort()
    Private ReadOnly record As String = Path.Combine(dir, "sms.log")
    Private ReadOnly gateway As Process = Stubs.Start("SmsGateway", smsport & " """ & record & """", smsport)
    Private ReadOnly tasks As New Cini(Path.Combine(dir, "taskinfo.ini"))
    Private ReadOnly mw As New MainWin()
    Private ReadOnly conn As RalleRex.Socket

    Public Sub New()
        Call New Cini(Path.Combine(dir, "3in1.ini")).WriteValue("SMSGATEWAY", "URL", "127.0.0.1:" & smsport)
        conn = New RalleRex.Socket("CATCH", "127.0.0.1", hostport, "1", "AGENT01", "PASS01", "", "", "0", mw, 0)
        For i As Integer = 1 To 100
            If conn._etermconn Then Exit For
            Threading.Thread.Sleep(100)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        conn.client_close(False)
        mw.Dispose()
        host.Kill()
        gateway.Kill()
    End Sub

    ''' <summary>What read gives once it is neither empty nor "0", within 20 s.</summary>
    Private Shared Function Outcome(ByVal read As Func(Of String)) As String
        For i As Integer = 1 To 200
            If read() <> "" And read() <> "0" Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return read()
    End Function

    ''' <summary>The task's state in taskinfo.ini once it has ended.</summary>
    Private Function Outcome(ByVal cid As String) As String
        Return Outcome(Function() tasks.ReadValue(cid, "STATE"))
    End Function

    <Fact>
    Public Sub TaskOnAnExistingPnrBooksTheOpenCabinAndSendsTheNotice()
        Using cc As New Cctool()
            cc.Show()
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
            Dim cid As String = Split(CStr(cc.ListBox2.Items(cc.ListBox2.Items.Count - 1)), "-")(0)
            ' MainWin's timer starts the waiting task; CA4111 is on the second page of the flights.
            GetType(Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mw.Timer1, {EventArgs.Empty})
            Assert.Equal("8", Outcome(cid))
            Assert.Equal("HX1234", tasks.ReadValue(cid, "PREPNRNO"))
            ' The record is the class's: wait for this task's own line, not for another test's notice.
            Assert.Contains(vbTab & "13900000001" & vbTab & "HX1234抓位成功!【民航信息】", Outcome(Function() If(File.Exists(record), String.Concat(File.ReadAllLines(record).Where(Function(l) l.Contains(vbTab & "13900000001" & vbTab))), "")))
        End Using
    End Sub

    <Fact>
    Public Sub NewTaskBooksAPnr()
        Dim task As New Catchcabin(conn, "catchtest1", "", "", "1", "PEK", "SHA", "CA1501", "16JUN", "0800", "WANG/WU", "Y", "", "0", "", "", "")
        Assert.Equal("8", Outcome("catchtest1"))
        Assert.Matches("^[A-Z0-9]{6}$", tasks.ReadValue("catchtest1", "PREPNRNO"))
    End Sub

    <Fact>
    Public Sub TaskOnAFullFlightStopsAtItsEndTime()
        Dim ends As String = Now.AddSeconds(3).ToString("yyyy-MM-dd HH:mm:ss")
        Dim task As New Catchcabin(conn, "catchtest2", "", ends, "1", "PEK", "CTU", "CA4113", "16JUN", "2100", "WANG/WU", "Y", "", "0", "", "", "")
        Assert.Equal("", tasks.ReadValue("catchtest2", "STATE"))
        Assert.Equal("4", Outcome("catchtest2"))
        Assert.True(Now >= CDate(ends))
        task.Dispose()
    End Sub

    <Fact>
    Public Sub DisconnectEndsEveryTaskAndTheConnection()
        mw.startsocket = conn
        For Each cid As String In {"catchtest3", "catchtest4"}
            Dim task As New Catchcabin(conn, cid, "", Now.AddHours(1).ToString("yyyy-MM-dd HH:mm:ss"), "60", "PEK", "CTU", "CA4113", "16JUN", "2100", "WANG/WU", "Y", "", "0", "", "", "")
        Next
        mw.ToolStripButton1.PerformClick()
        Assert.Empty(Catchcabin.alltask)
        Assert.False(conn._etermconn)
    End Sub
End Class
