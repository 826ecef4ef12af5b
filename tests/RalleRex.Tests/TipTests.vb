Imports System.Configuration
Imports System.Reflection
Imports System.Xml.Linq
Imports RalleRex

''' <summary>
''' The web services stand-in (stubs/SoapHost) on a free port, with the program's own service
''' addresses (RalleRex.exe.config) pointed at it, for all tests of a class.
''' </summary>
Public Class SoapServices
    Implements IDisposable

    Public ReadOnly Data As String = Path.Combine(Path.GetTempPath(), "soap-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _host As Process

    Public Sub New()
        Directory.CreateDirectory(Data)
        File.WriteAllLines(Path.Combine(Data, "fares.txt"), {"CA1501,1240,PEK,SHA,Y,08:00", "CA1501,680,PEK,SHA,L,08:00", "CA1519,740,PEK,SHA,K,10:30", "MU5102,590,PEK,SHA,V,09:00"})
        File.WriteAllLines(Path.Combine(Data, "policy.txt"), {"CA,*,3.00,1.50,0"})
        Dim port As Integer = FreePort()
        _host = Stubs.Start("SoapHost", port & " """ & Data & """", port)
        Dim configfile As String = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
        Dim config As XDocument = XDocument.Load(configfile)
        config.Root.Elements("system.serviceModel").Remove()
        config.Root.Add(XElement.Parse(XDocument.Load(GetType(MainWin).Assembly.Location & ".config").Root.Element("system.serviceModel").ToString().Replace(":8733/", ":" & port & "/")))
        config.Save(configfile)
        ' Mono's ConfigurationManager keeps what it read of the file: it is to read it again.
        Dim system As Object = GetType(ConfigurationManager).GetField("configSystem", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        system.GetType().GetField("cfg", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(system, Nothing)
        Global.RalleRex.My.MySettings.Default("RalleRex_garmetoapi_Qservice") = "http://127.0.0.1:" & port & "/Qservice.asmx"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _host.Kill()
        Directory.Delete(Data, True)
    End Sub
End Class

''' <summary>The tips on a reply's links: commission rate, airline site fares, the airline site tab.</summary>
Public Class TipTests
    Implements IClassFixture(Of SoapServices), IDisposable

    Private ReadOnly _mw As New MainWin
    Private ReadOnly dir As String = AppFolder.Make()

    Public Sub New(ByVal services As SoapServices)
        ' The fares page goes beside the program, at exepath, which Load sets from the exe's folder.
        exepath = dir & Path.DirectorySeparatorChar
        Dim h As IntPtr = _mw.Handle
        ' The mouse handlers set the hand cursor over a link; the tip shows only then.
        _mw.RichtextboxEx1.Cursor = Cursors.Hand
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _mw.Dispose()
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>A click on a link of the screen: showtooltip_efly with the link's text.</summary>
    Private Sub ClickLink(ByVal link As String)
        GetType(MainWin).GetField("nowclicktext", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(_mw, link)
        GetType(MainWin).GetMethod("showtooltip_efly", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(_mw, {_mw.RichtextboxEx1})
    End Sub

    <Fact>
    Public Sub FareReplyFillsTheTipAndTheList()
        File.Delete(exepath & "airlineprice.html")
        ClickLink("#fd:CA1501*20DEC*PEKSHA*0800#")
        Assert.True(Until(Function() _mw.tiptext.Text.Contains("官网最低价")))
        Assert.Contains(" 舱位:CA1501*L" & vbCrLf & vbCrLf & " 官网最低价(参考):" & vbCrLf & " 680(不含税)", _mw.tiptext.Text)
        ' The airline's fares in the side panel, grouped by flight, the cheapest group first.
        Dim page As String = File.ReadAllText(exepath & "airlineprice.html")
        Assert.Matches("CA1501 08:00  L舱 680元 <ul id='U1'><li>L舱     680元</li><li>Y舱     1240元</li></ul></div>.*CA1519 10:30  K舱 740元", page)
        Assert.DoesNotContain("MU5102", page)
    End Sub

    <Fact>
    Public Sub CabinClickShowsTheRateAndSiteOpensATab()
        ClickLink("#ss:CA1501*Y*20DEC*PEKSHA*0800*0#")
        Assert.True(Until(Function() _mw.tiptext.Text.Contains("同行扣率")))
        Assert.Contains(" 舱位:CA1501*Y" & vbCrLf & vbCrLf & " 同行扣率(参考):" & vbCrLf & " 3.00+1.50", _mw.tiptext.Text)
        ' 官网 on a flight's tip adds a tab for the airline's site.
        GetType(MainWin).GetField("oldclicktext", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(_mw, "#fd:CA1501*20DEC*PEKSHA*0800#")
        Dim tabs As Integer = _mw.TabControl1.TabCount
        SmsTests.Click(_mw.Button10)
        Assert.Equal(tabs + 1, _mw.TabControl1.TabCount)
        Assert.Equal("航空公司官网", _mw.TabControl1.SelectedTab.Text)
    End Sub

    <Fact>
    Public Sub ItineraryWithASurfaceSegmentShowsTheRateOfItsFlight()
        ClickLink("#ss:CA1501*Y*20DEC*PEKSHA*0800*0;ss:ARNK#")
        Assert.True(Until(Function() _mw.tiptext.Text.Contains("同行扣率")))
        Assert.Contains(" 3.00+1.50", _mw.tiptext.Text)
    End Sub
End Class

''' <summary>QuickBook (the tip's 预订) books its segments and passengers on the stand-in host.</summary>
Public Class QuickBookTests
    Implements IDisposable

    Private ReadOnly _port As Integer = FreePort()
    Private ReadOnly _host As Process = Stubs.Start("EtermHost", _port & " " & FreePort(), _port)
    Private ReadOnly _mw As New MainWin

    Public Sub Dispose() Implements IDisposable.Dispose
        _mw.startsocket.client_close(False)
        _host.Kill()
        _mw.Dispose()
    End Sub

    <Fact>
    Public Sub BookingSendsTheSegmentsAndPassengers()
        Dim h As IntPtr = _mw.Handle
        NowMainWin = _mw
        _mw.startsocket = New Socket("P1", "127.0.0.1", CStr(_port), "1", "agent01", "PASS01", "", "", "0", _mw, 0)
        Assert.True(Until(Function() _mw.startsocket._etermconn))
        ctinfo = "13800138000"
        officeinfo = "PEK123"
        flightarrlist.Add("#ss:CA1501*Y*20DEC*PEKSHA*0800*0#")
        Using book As New QuickBook
            book.Show()
            book.passengertxt.Text = "ZHANG/SAN"
            book.idtxt.Text = "110101199001011234"
            SmsTests.Click(book.Button3)
            book.passengertxt.Text = "LI/SI"
            book.idtxt.Text = "110101199202022345"
            SmsTests.Click(book.Button3)
            SmsTests.Click(book.Button6)
        End Using
        ' The host answers the ss/nm/ssr/osi/tk..@i lines with a booking code; rt shows what it holds.
        Assert.True(Until(Function() _mw.RichtextboxEx1.Text.Contains("-EOT SUCCESSFUL")))
        Dim code As String = Text.RegularExpressions.Regex.Match(_mw.RichtextboxEx1.Text, "(\w{6}) -EOT SUCCESSFUL").Groups(1).Value
        _mw.startsocket.sendcmd("rt" & code, 0)
        Assert.True(Until(Function() _mw.RichtextboxEx1.Text.Contains("TK TL/0600/20DEC/PEK123")))
        Dim rt As String = _mw.RichtextboxEx1.Text.Substring(_mw.RichtextboxEx1.Text.LastIndexOf("1.ZHANG/SAN 2.LI/SI " & code))
        ' Every passenger's ID goes out.
        Assert.Matches("CA1501 Y .*20DEC  PEKSHA HK2.*SSR FOID CA HK/NI110101199001011234/P1.*SSR FOID CA HK/NI110101199202022345/P2.*OSI YY CTCT 13800138000", rt.Replace(vbLf, " "))
    End Sub
End Class

''' <summary>The IDs sent for a booking's passengers (idinfo.dat beside the exe) come back as suggestions for SSR.</summary>
<Collection("App folder")>
Public Class PassengerIdTests
    Implements IDisposable

    Private ReadOnly dir As String = AppFolder.Make()
    Private ReadOnly _mw As New MainWin

    Public Sub Dispose() Implements IDisposable.Dispose
        _mw.Dispose()
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub TheIdsSentForABookingsPassengersComeBackAsSsrSuggestions()
        iddata = New Data.DataSet
        GetIdInfo()
        ' A host that ends the names line without a blank.
        Module1.nowcmd = "nm1ZHANG/SAN1LI/SI"
        _mw.Appendtxt(vbLf & " 1.ZHANG/SAN 2.LI/SI" & vbCrLf & " 3.  CA1501 Y   FR20DEC  PEKSHA DK2   0800 1010", _mw.RichtextboxEx1)
        ' A DOCS line without its passenger; a FOID with a frequent flyer number before its passenger.
        Module1.nowcmd = "ssr docs ca hk1 p/cn/g1234567/cn/17feb80/m/20dec28/zhang/san" & vbCr & "ssr foid ca hk/ni110101199001011234/p1" & vbCr & "ssr foid ca hk/ni110101199202022345/ca778899/p2" & vbCr & "ssr docs ca hk1 p/cn/g7654321/cn/02feb92/f/20dec28/li/si/h/p2"
        _mw.Appendtxt(vbLf & " 1.ZHANG/SAN 2.LI/SI" & vbCrLf & " 3.  CA1501 Y   FR20DEC  PEKSHA DK2   0800 1010" & vbCrLf & " 4.SSR FOID CA HK1 NI110101199001011234/P1", _mw.RichtextboxEx1)
        GetType(MainWin).GetMethod("GetListItem", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(_mw, {"SSR"})
        Assert.Equal({"例:SSR FOID CA HK/NI123456789123456789/P1", "例:SSR DOCS CZ HK1 P/CN/123456789/CN/17FEB80/M/20DEC22/TEST/TT/H/P1",
                      "猜:SSR FOID CA HK/NI110101199001011234/P1", "猜:SSR FOID CA HK/NI110101199202022345/P2", "猜:SSR DOCS CA HK1 P/CN/G7654321/CN/02FEB92/F/20DEC28/LI/SI/P2"}, _mw.ListBox1.Items.Cast(Of String)())
        Assert.Equal(3, File.ReadAllLines(Path.Combine(dir, "idinfo.dat")).Length)
    End Sub
End Class
