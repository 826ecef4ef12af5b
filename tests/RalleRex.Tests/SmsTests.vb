Imports System.Reflection
Imports RalleRex

''' <summary>PNRSMS (工具>发短信): the PNR parsed into the message, the count estimate, the checks.</summary>
Public Class SmsTests
    ' An RT reply as the reservation host gives it: names, the booking code, a flight line.
    Private Const Reply As String =
        " 1.ZHANGSAN 2.LISI HXYZ12" & vbCrLf &
        " 3.  CA1501 Y   SA15MAR  PEKSHA HK2   0830 1040          E T3T2" & vbCrLf &
        " 4.PEK/T PEK/T010-12345678/ABC" & vbCrLf &
        " 5.TL/0630/15MAR/PEK123" & vbCrLf

    <Fact>
    Public Sub PnrReplyBecomesTheMessage()
        Using sms As New PNRSMS
            sms.prePnrno.Text = "HXYZ12"
            sms.Handle.ToString()
            Dim ana As New Anapnr(Nothing, sms, "HXYZ12")
            ana.checkpnrinfo(Reply)
            Assert.Equal("ZHANGSAN,LISI 国航CA1501/3月15日/周六/北京首都机场T3航站楼08:30-上海虹桥机场T2航站楼10:40,请注意提前登机/编号HXYZ12", sms.smscontent.Text)
            ' A reply without a passenger index gives the message, not an error.
            sms.updatedata("NO PNR")
            Assert.Equal("pnr信息提取有误，请确认pnr有效且已授权!", sms.smscontent.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EstimateCountsMessagesPerNumber()
        Using sms As New PNRSMS
            sms.telphone.Text = "13800138000,13900139000"
            sms.smscontent.Text = New String("字"c, 66)
            Assert.Equal("预计4条", sms.Label9.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ShortNumberIsRefused()
        Using sms As New PNRSMS
            _nowsmsuser = "agent01"
            sms.telphone.Text = "1380013800"
            sms.smscontent.Text = "航班提醒"
            sms.Handle.ToString()
            Assert.Equal("请输入正确的手机号", MessageOf(Sub() Click(sms.Button2)))
            Assert.False(sms.Label10.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SendWithoutTheServiceTellsOfTheError()
        Using sms As New PNRSMS
            sms.Handle.ToString()
            Dim send As MethodInfo = GetType(PNRSMS).GetMethod("smssend", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' No service answers here: the send's own pool-thread work, run on this thread.
            Assert.Equal("发生错误!", MessageOf(Sub() send.Invoke(sms, {New PNRSMS.smsobject With {._tel = "13800138000", ._content = "航班提醒"}})))
        End Using
    End Sub

    <Fact>
    Public Sub SmsAccountIsReadPastAnEmptySwitch()
        Dim dir As String = AppFolder.Make()
        Try
            File.WriteAllLines(Path.Combine(dir, "3in1.ini"), {"[PRINTER]", "ISLPT=", "[SMS]", "SMSUSER=agent01"})
            _nowsmsuser = ""
            get3in1info()
            Assert.Equal("agent01", _nowsmsuser)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>Raises a button's Click as a user's click does, on a form that is not shown.</summary>
    Friend Shared Sub Click(ByVal b As Button)
        GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(b, {EventArgs.Empty})
    End Sub

    ''' <summary>Runs action and returns the text of the message box it shows, closing it.</summary>
    Friend Shared Function MessageOf(ByVal action As Action) As String
        Dim text As String = Nothing
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       text = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                                       t.Stop()
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Dispose()
        End Try
        Return text
    End Function
End Class
