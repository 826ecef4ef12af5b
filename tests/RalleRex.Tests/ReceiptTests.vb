Imports RalleRex

''' <summary>The 3in1 tab and the offline receipt form: ranges, calculator, DETR parsing, registration.</summary>
Public Class ReceiptTests
    ''' <summary>A DETR screen of one ticket, lines ended by CR as the receipt service gives them.</summary>
    Private Shared ReadOnly Detr As String = Join({
        "ISSUED BY: AIR CHINA                 ORG/DST: PEK/CAN                 BSP-D",
        "E/R: NON-END ",
        "TOUR CODE: ",
        "PASSENGER: WANG/WU",
        "EXCH:                               CONJ TKT: ",
        "O FM:1PEK CA    1301  F 20MAR 0930 OK F          20MAR /20MAR  40K OPEN FOR USE",
        "     T3-- RL:JQ8T7P  /      1E",
        "  TO: CAN",
        "FC: PEK CA CAN 2800.00CNY2800.00END",
        "FARE:           CNY 2800.00|FOP:CASH",
        "TAX:            CNY 50.00CN|OI:",
        "TAX:            CNY110.00YQ|",
        "TOTAL:          CNY 2960.00|TKTN: 999-1234567890"}, vbCr)

    ''' <summary>A return trip with terminals on both segments and a single tax.</summary>
    Private Shared ReadOnly Detr2 As String = Join({
        "PASSENGER: WANG/WU",
        "EXCH:                               CONJ TKT: ",
        "O FM:1PEK CA    1301  F 20MAR 0930 OK F          20MAR /20MAR  40K OPEN FOR USE",
        "     T3-- RL:JQ8T7P  /      1E",
        "O TO:2CAN CA    1302  F 25MAR 1030 OK F          25MAR /25MAR  40K OPEN FOR USE",
        "     T2T3 RL:JQ8T7P  /      1E",
        "  TO: PEK",
        "FC: PEK CA CAN 2800.00CA PEK 2800.00CNY5600.00END",
        "FARE:           CNY 5600.00|FOP:CASH",
        "TAX:            CNY 50.00CN|OI:",
        "TOTAL:          CNY 5650.00|TKTN: 999-1234567890"}, vbCr)

    <Fact>
    Public Sub ConjunctionRangeListsEachTicket()
        ' GetConTkt reads the part after the last separator as the new ending of the serial. Here
        ' 92 replaces the final two digits of 1234567890, so 90, 91 and 92 come out, each with the
        ' 999- prefix kept. For 98/02 the five serials are 1234567898, 1234567899, 1234567900,
        ' 1234567901 and 1234567902.
        Assert.Equal({"999-1234567890", "999-1234567891", "999-1234567892"}, GetConTkt("999-1234567890-92").ToArray())
        ' A smaller end suffix runs into the next block of leading digits.
        Assert.Equal(5, GetConTkt("999-1234567898/02").Count)
        ' A serial that starts with zero keeps its ten digits.
        Assert.Equal({"999-0123456789", "999-0123456790"}, GetConTkt("999-0123456789-90").ToArray())
    End Sub

    <Fact>
    Public Sub DayAndMonthOfTodayStayInThisYear()
        ' The invariant culture gives an English month abbreviation, upper-cased to the form the
        ' DETR rows use, such as 20MAR.
        Dim today As String = Now.ToString("ddMMM", Globalization.CultureInfo.InvariantCulture).ToUpper()
        ' formatdate is expected to return the day and month it was given with the current year
        ' appended, so the expectation is built from the same clock.
        Assert.Equal(today & Now.Year, formatdate(today))
    End Sub

    <Fact>
    Public Sub CalculatorAnswersInTheSecondBox()
        ' The window is never shown. Setting cal1.Text evaluates the expression into cal2 at once,
        ' so each assertion can follow its assignment directly.
        Using mw As New MainWin()
            mw.cal1.Text = "(1200+50)*2-100/4"
            ' Multiplication and division bind before subtraction: (1200+50)*2 is 2500, 100/4 is
            ' 25, and 2500-25 is 2475, shown without decimals.
            Assert.Equal("2475", mw.cal2.Text)
            ' A minus after * or /, typed or a function's result, signs the operand that follows.
            mw.cal1.Text = "2*-3"
            Assert.Equal("-6", mw.cal2.Text)
            ' lg is the base-ten logarithm, so lg(0.01) is -2 and 3 times it is -6, the same
            ' result as the typed 2*-3.
            mw.cal1.Text = "3*lg(0.01)"
            Assert.Equal("-6", mw.cal2.Text)
            ' A function name whose bracket is not typed yet adds nothing.
            mw.cal1.Text = "2+sqrt"
            ' Only the 2 counts while sqrt has no bracket yet, so the box shows 2 rather than an
            ' error.
            Assert.Equal("2", mw.cal2.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DetrReplyFillsTheOfflineReceiptPanelAndFareEditsTheTotal()
        ' inidetr splits the reply on CR and fills each box from its labelled line. The fields
        ' come from PASSENGER, from RL on the row under the segment, from the O FM row (airline
        ' and flight number joined), from FARE and from TKTN.
        Using mw As New MainWin()
            mw.inidetr(Detr)
            Assert.Equal("WANG/WU", mw.passname.Text)
            Assert.Equal("JQ8T7P", mw.pnrno.Text)
            Assert.Equal("CA1301", mw.flight0.Text)
            Assert.Equal("2800.00", mw.fare.Text)
            Assert.Equal("999-1234567890", mw.tnumber.Text)
            ' The total follows the fare box: 3000 plus the taxes 50.00 and 110.00 gives 3160.00,
            ' written with two decimals like the parsed amounts.
            mw.fare.Text = "3000"
            Assert.Equal("3160.00", mw.ftotal.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DetrOfTwoSegmentsAndOneTaxAfterAThreeTaxTicket()
        Using mw As New MainWin()
            ' A third TAX line, XT 20.00, is spliced in after YQ, so the first parse fills all
            ' three tax boxes and otax holds 20.00.
            mw.inidetr(Replace(Detr, "YQ|", "YQ|" & vbCr & "TAX:            CNY 20.00XT|"))
            Assert.Equal("20.00", mw.otax.Text)
            ' Detr2 is parsed into the same window, so the assertions below also check that the
            ' earlier ticket's values are replaced rather than kept.
            mw.inidetr(Detr2)
            ' Each segment's two terminals are the two stations of its row.
            Assert.Equal({"T3", "", "T2", "T3"}, {mw.station0.Text, mw.station1.Text, mw.station2.Text, mw.station3.Text})
            ' One tax: the other two boxes are empty, neither the fare nor the last ticket's tax.
            Assert.Equal({"CN", "50.00", "", "", "", ""}, {mw.ataxtype.Text, mw.atax.Text, mw.ftaxtype.Text, mw.ftax.Text, mw.otaxfare.Text, mw.otax.Text})
        End Using
    End Sub

    <Fact>
    Public Sub OfflinePrintFillsItsFieldsFromATicketDisplay()
        ' addtktno takes the ticket number and its DETR text together and fills the offline form's
        ' own boxes, the same fields inidetr fills on the main window.
        Using op As New OfflinePrint()
            op.addtktno("999-1234567890", Detr)
            Assert.Equal("WANG/WU", op.passname.Text)
            Assert.Equal("JQ8T7P", op.pnrno.Text)
            Assert.Equal("CA1301", op.flight0.Text)
            ' Taxes go to the boxes in the order of their TAX lines: CN 50.00 to atax, then YQ to
            ' ftaxtype. The total 2960.00 agrees with 2800 plus 50 plus 110.
            Assert.Equal("50.00", op.atax.Text)
            Assert.Equal("YQ", op.ftaxtype.Text)
            Assert.Equal("2960.00", op.ftotal.Text)
            Assert.Equal("999-1234567890", op.tnumber.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OfflinePrintShowsEachSegmentsStationsOnItsRow()
        ' The final TO line is replaced by a second segment row for CA1302, its terminal row T1T3
        ' and a new final TO: PEK, turning Detr into a two-segment ticket.
        Dim two As String = Detr.Replace("  TO: CAN", "O TO:2CAN CA    1302  F 25MAR 1400 OK F          25MAR /25MAR  40K OPEN FOR USE" & vbCr & "     T1T3 RL:JQ8T7P  /      1E" & vbCr & "  TO: PEK")
        Using op As New OfflinePrint()
            op.addtktno("999-1234567890", two)
            ' Each terminal row is split into two two-letter codes: T3-- fills station0 and leaves
            ' station1 empty, and T1T3 fills station2 and station3.
            Assert.Equal({"T3", "", "T1", "T3"}, {op.station0.Text, op.station1.Text, op.station2.Text, op.station3.Text})
            Assert.Equal("CA1302", op.flight1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RegistrationCheckRefusesAStoredCode()
        ' The stored code is read first and written back in the Finally block, where If turns a
        ' missing value into an empty string, so the registration is left as it was found.
        Dim before As String = redreg()
        Try
            Using reg As New RegWin()
                reg.Show()
                reg.TextBox2.Text = "0123456789ABCDEF"
                reg.Button1.PerformClick()
            End Using
            ' redreg reads back exactly the typed text, so the refusal below cannot come from a
            ' failed write.
            Assert.Equal("0123456789ABCDEF", redreg())
            Using mw As New MainWin()
                Dim passed As Boolean
                Try
                    ' The check must fail for this code: its return value and the shared reged
                    ' flag both stay False, whether it returns normally or throws.
                    passed = mw.getreginfo()
                Catch ex As Exception
                    ' On Mono the machine's disk query throws: the check ends in its error path.
                End Try
                Assert.False(passed)
                Assert.False(reged)
            End Using
        Finally
            writereg(If(before, ""))
        End Try
    End Sub
End Class

''' <summary>Receipt statements through the connection and the stand-in host.</summary>
Public Class ReceiptHostTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test starts its own EtermHost process,
    ''' window and connection, and Dispose tears them down.
    ''' </summary>
    Private ReadOnly host As Process
    Private ReadOnly mw As New MainWin()
    Private ReadOnly sock As Socket

    Public Sub New()
        Dim port As Integer = FreePort()
        ' The host is given a plain port and a second free port as its arguments, and Stubs.Start
        ' also receives the plain port.
        host = Stubs.Start("EtermHost", port & " " & FreePort(), port)
        ' Reading Handle creates the window handles the connection's callbacks need. ListView1
        ' gets its own handle because replies are added to it.
        Dim h As IntPtr = mw.Handle
        h = mw.ListView1.Handle
        ' The connection signs in as AGENT01 on the plain port with security "0", and Pump then
        ' waits until _etermconn reports the sign-in done.
        sock = New Socket("R", "127.0.0.1", CStr(port), "1", "AGENT01", "PASS01", "", "", "0", mw, 0)
        Pump(Function() sock._etermconn)
    End Sub

    ''' <summary>
    ''' Polls done up to 200 times with 50 ms sleeps, about ten seconds, running
    ''' Application.DoEvents each turn so queued callbacks reach the window. On timeout it returns
    ''' quietly, and the assertion that follows fails.
    ''' </summary>
    Private Shared Sub Pump(ByVal done As Func(Of Boolean))
        For i As Integer = 1 To 200
            If done() Then Exit Sub
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Next
    End Sub

    <Fact>
    Public Sub OfflineFormExtractsByTicketAndByPnr()
        Using op As New OfflinePrint()
            Dim h As IntPtr = op.Handle
            ' 方式1 fills the offline form before the constructor returns, so the boxes are checked
            ' at once. The ticket goes in as thirteen digits and comes back as 999-1234567890.
            Dim byticket As New DetrPrint("9991234567890", "", op, sock, "方式1")
            Assert.Equal("ZHANG/SAN", op.passname.Text)
            Assert.Equal("NON-END", op.ei.Text)
            Assert.Equal("CA1501", op.flight0.Text)
            Assert.Equal("999-1234567890", op.tnumber.Text)
            op.ListView1.Items.Clear()
            op.tnumber.Items.Clear()
            ' By PNR the form lists each ticket of the booking in ListView1 without the hyphen.
            ' Both lists were cleared first, so only this query's rows count.
            Dim bypnr As New DetrPrint("HX1234", "", op, sock, "PNR")
            Assert.Equal({"9991234567890", "9991234567891"}, op.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
            ' An unknown PNR: its message, and no other box.
            Using boxes As New MsgBoxAnswers
                Dim unknown As New DetrPrint("HX9999", "", op, sock, "PNR")
                Assert.Equal({"请提供正确的票号或PNR!"}, boxes.Texts)
            End Using
        End Using
        ' The 3in1 tab by the host's DETR reply (方式2).
        Dim bydetr As New DetrPrint("9991234567890", "", mw, sock, "方式2")
        ' 方式2 fills the main window through the host's reply, so the test waits for tnumber before
        ' reading it.
        Pump(Function() mw.tnumber.Text <> "")
        Assert.Equal("999-1234567890", mw.tnumber.Text)
        ' querydata2 with no window returns the host's reply as a string. An unknown ticket comes
        ' back as NOT FOUND text with the number undashed.
        Assert.Equal("TICKET NUMBER 9990000000000 NOT FOUND", New Receiptdata().querydata2("R", "行程单:电子客票", "", "999-0000000000", Nothing))
    End Sub

    <Fact>
    Public Sub ReceiptLandsInTheTicketListAndMovesTheNumber()
        ' nowno is the shared current receipt number. A domestic receipt prints it as ITTN and
        ' advances it by one, from 1000000005 to 1000000006.
        nowno = "1000000005"
        Call New Receiptdata().querydata("R", "打印国内报销凭证", nowno, "999-1234567891", mw)
        Pump(Function() mw.ListView1.Items.Count > 0)
        Assert.Contains("ITTN: 1000000005", mw.ListView1.Items(0).SubItems(1).Text)
        Assert.Contains("LI/SI", mw.ListView1.Items(0).SubItems(1).Text)
        Assert.Equal("1000000006", nowno)
        ' The trailing "3000" replaces the fare, which the reply in the second row shows as FARE
        ' CNY 3000.00.
        Call New Receiptdata().querydata("R", "打印国际报销凭证", nowno, "999-1234567890", mw, "3000")
        Pump(Function() mw.ListView1.Items.Count > 1)
        Assert.Contains("FARE CNY 3000.00", mw.ListView1.Items(1).SubItems(1).Text)
    End Sub

    <Fact>
    Public Sub QueryThatFailsSaysSoAndFreesTheButton()
        ' Button1 queries through startsocket, so it is pointed at this class's connection.
        mw.startsocket = sock
        ' A range typed as two whole numbers cannot be expanded.
        mw.TextBox1.Text = "999-1234567890-999-1234567891"
        Using boxes As New MsgBoxAnswers
            ' SmsTests.Click raises Click without showing the window, and the one collected box is
            ' the failure message.
            SmsTests.Click(mw.Button1)
            Assert.Single(boxes.Texts)
        End Using
        ' The button must be enabled again after the failure, or no further query could be sent.
        Assert.True(mw.Button1.Enabled)
    End Sub

    <Fact>
    Public Sub ItineraryPageComesFromTheStylesheetItsHrefNamesBesideTheExe()
        ' The language and format globals choose the stylesheet: 英文 with 国航 gives
        ' CA\ItinBSPENG.xsl.
        invoicelang = "英文"
        invoiceformat = "国航"
        Call New Receiptdata().querydata("R", "行程单:电子客票", "", "999-1234567890", mw)
        Pump(Function() mw.ListView1.Items.Count > 0)
        Dim reply As String = mw.ListView1.Items(0).SubItems(1).Text
        ' The href is taken from the xml-stylesheet processing instruction at the head of the
        ' reply.
        Dim href As String = Text.RegularExpressions.Regex.Match(reply, "href='([^']*)'").Groups(1).Value
        Assert.Equal("CA\ItinBSPENG.xsl", href)
        Dim xsl As New Xml.Xsl.XslCompiledTransform()
        ' The href is relative to the folder of the program's assembly and uses backslashes, so it
        ' is converted to the platform's separator before loading.
        xsl.Load(Path.Combine(Path.GetDirectoryName(GetType(MainWin).Assembly.Location), href.Replace("\", Path.DirectorySeparatorChar)))
        Dim page As New StringWriter()
        xsl.Transform(Xml.XmlReader.Create(New StringReader(reply)), Nothing, page)
        Assert.Contains("NAME: ZHANG/SAN", page.ToString())
        Assert.Contains("FLIGHTNO: 1501", page.ToString())
    End Sub

    <Fact>
    Public Sub ItineraryInTraditionalChineseIsDeclaredBig5()
        ' 繁体 selects the CHT stylesheet and a BIG5 encoding declaration in the reply's XML header.
        invoicelang = "繁体"
        invoiceformat = "国航"
        Using boxes As New MsgBoxAnswers
            Call New Receiptdata().querydata("R", "行程单:电子客票", "", "999-1234567892", mw)
            Pump(Function() mw.ListView1.Items.Count > 0)
            ' No message box may appear while the traditional-Chinese reply is built.
            Assert.Empty(boxes.Texts)
        End Using
        Dim reply As String = mw.ListView1.Items(0).SubItems(1).Text
        Assert.StartsWith("<?xml version='1.0' encoding='BIG5'?><?xml-stylesheet type='text/xsl' href='CA\ItinBSPCHT.xsl'?>", reply)
        ' The window writes the reply in code page 936, so its bytes are those of the BIG5 text.
        Dim big5 As String = Text.Encoding.GetEncoding(950).GetString(Text.Encoding.GetEncoding(936).GetBytes(reply))
        Assert.Contains("<NAME>張國際/機場</NAME>", big5)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The connection is closed first, so the close runs while the window and the host process
        ' still exist.
        sock.client_close(False)
        mw.Dispose()
        host.Kill()
        host.Dispose()
    End Sub
End Class
