Imports System.ComponentModel
Imports System.Reflection
Imports RalleRex

''' <summary>The itinerary translation and the web pages fetched through the host connection.</summary>
Public Class WebTabsTests
    <Fact>
    Public Sub SegmentLinesOfAnRtReplyBecomeChineseItineraryLines()
        Using f As New sdtranslate()
            ' Show creates the form's handles before the buttons are clicked.
            f.Show()
            ' As the stand-in host's RT shows a booking, typed into the box (Mono ends a typed line
            ' with LF); then a segment line with its terminals after the "E", as real screens end it.
            f.TextBox1.Text = Join({
                " 1.ZHANG/SAN 2.LI/SI HX1234",
                " 3.  CA1501 Y   TU16JUN  PEKSHA HK2   0800 1010          E",
                " 4.  MU5101 Y   SA20JUN  SHAPEK HK2   0700 0915          E",
                " 5.  CZ3100 B   MO22JUN  PEKCAN HK2   0800 1115          E",
                " 6.CT 13800000000"}, vbLf)
            f.Button1.PerformClick()
            ' Only the three segment lines give output. The name and CT lines are dropped, and the
            ' segments are renumbered from 1. For example, TU16JUN becomes 6月16日(周二), and 0800
            ' becomes 08:00.
            Assert.Equal("1. 国航CA1501 6月16日(周二) 北京首都机场-上海虹桥机场 起飞08:00 到达10:10" & vbCrLf &
                         "2. 东航MU5101 6月20日(周六) 上海虹桥机场-北京首都机场 起飞07:00 到达09:15" & vbCrLf &
                         "3. 南航CZ3100 6月22日(周一) 北京首都机场-广州白云机场 起飞08:00 到达11:15" & vbCrLf, f.TextBox2.Text)
            f.TextBox1.Text = " 2.  CA1519 Y   FR03JUL  PEKSHA HK1   1030 1245          E T3T2"
            f.Button1.PerformClick()
            ' The "T3T2" after the E is split into a departure terminal (T3) and an arrival
            ' terminal (T2), each placed after its airport.
            Assert.Equal("1. 国航CA1519 7月03日(周五) 北京首都机场T3航站楼-上海虹桥机场T2航站楼 起飞10:30 到达12:45" & vbCrLf, f.TextBox2.Text)
            f.TextBox1.Text = ""
            f.Button1.PerformClick()
            ' Empty input gives empty output, not a leftover from the earlier translation.
            Assert.Equal("", f.TextBox2.Text)
            f.TextBox1.Text = "x"
            f.Button2.PerformClick()
            ' Button2 clears both boxes.
            Assert.Equal("", f.TextBox1.Text & f.TextBox2.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LccAndPopupPagesComeThroughTheHostConnection()
        Dim port As Integer = FreePort()
        ' The host gets two free ports. Start waits only on the first, the one the Socket connects
        ' to.
        Dim host As Process = Stubs.Start("EtermHost", port & " " & FreePort(), port)
        Dim dir As String = Path.Combine(Path.GetTempPath(), "webtabs" & port)
        ' exepath is a shared global, so it is saved here and restored in Finally, while the pages
        ' are written into the temporary folder.
        Dim before As String = exepath
        Directory.CreateDirectory(dir)
        exepath = dir & Path.DirectorySeparatorChar
        Try
            Using mw As New MainWin()
                ' The first tab is given the same name as the Socket's first argument.
                mw.TabControl1.TabPages(0).Text = "WEBTEST"
                mw.startsocket = New Socket("WEBTEST", "127.0.0.1", CStr(port), "1", "AGENT01", "PASS01", "", "", "0", mw, 1)
                WaitFor(Function() mw.startsocket._etermconn)
                ' LCC: WebInfo.DoLCC's frame; the host's answer comes back in frames, gzipped.
                mw.ToolStripButton7.PerformClick()
                WaitFor(Function() File.Exists(Path.Combine(dir, "lcc.html")))
                Assert.Equal("LCC分销系统", mw.TabControl1.SelectedTab.Text)
                Dim page As String = File.ReadAllText(Path.Combine(dir, "lcc.html"))
                Assert.Contains("<title>LCC分销系统</title>", page)
                Assert.Contains("<td>CA1501</td>", page)
                ' The browser's popup: WebInfo.DoYunJia's frame.
                GetType(MainWin).GetMethod("WebBrowser1_NewWindow", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mw, {mw.WebBrowser1, New CancelEventArgs()})
                WaitFor(Function() File.Exists(Path.Combine(dir, "yunjia.html")))
                Assert.Equal("中国航信信息系统", mw.TabControl1.SelectedTab.Text)
                Assert.Contains("<td>MU5101</td>", File.ReadAllText(Path.Combine(dir, "yunjia.html")))
                ' The client is closed before the window is disposed.
                mw.startsocket.client_close(False)
            End Using
        Finally
            exepath = before
            host.Kill()
        End Try
    End Sub

    Private Shared Sub WaitFor(ByVal done As Func(Of Boolean))
        ' Polls up to 200 times at 50 ms intervals, about 10 s in all, without pumping window
        ' messages.
        For i As Integer = 1 To 200
            If done() Then Return
            Threading.Thread.Sleep(50)
        Next
        ' The last check is asserted so that a timeout fails the test instead of passing silently.
        Assert.True(done())
    End Sub
End Class
