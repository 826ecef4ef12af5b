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

    <Fact>
    Public Sub ConjunctionRangeListsEachTicket()
        Assert.Equal({"999-1234567890", "999-1234567891", "999-1234567892"}, GetConTkt("999-1234567890-92").ToArray())
        ' A smaller end suffix runs into the next block of leading digits.
        Assert.Equal(5, GetConTkt("999-1234567898/02").Count)
    End Sub

    <Fact>
    Public Sub CalculatorAnswersInTheSecondBox()
        Using mw As New MainWin()
            mw.cal1.Text = "(1200+50)*2-100/4"
            Assert.Equal("2475", mw.cal2.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DetrReplyFillsTheOfflineReceiptPanelAndFareEditsTheTotal()
        Using mw As New MainWin()
            mw.inidetr(Detr)
            Assert.Equal("WANG/WU", mw.passname.Text)
            Assert.Equal("JQ8T7P", mw.pnrno.Text)
            Assert.Equal("CA1301", mw.flight0.Text)
            Assert.Equal("2800.00", mw.fare.Text)
            Assert.Equal("999-1234567890", mw.tnumber.Text)
            mw.fare.Text = "3000"
            Assert.Equal("3160.00", mw.ftotal.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OfflinePrintFillsItsFieldsFromATicketDisplay()
        Using op As New OfflinePrint()
            op.addtktno("999-1234567890", Detr)
            Assert.Equal("WANG/WU", op.passname.Text)
            Assert.Equal("JQ8T7P", op.pnrno.Text)
            Assert.Equal("CA1301", op.flight0.Text)
            Assert.Equal("50.00", op.atax.Text)
            Assert.Equal("YQ", op.ftaxtype.Text)
            Assert.Equal("2960.00", op.ftotal.Text)
            Assert.Equal("999-1234567890", op.tnumber.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RegistrationCheckRefusesAStoredCode()
        Dim before As String = redreg()
        Try
            Using reg As New RegWin()
                reg.Show()
                reg.TextBox2.Text = "0123456789ABCDEF"
                reg.Button1.PerformClick()
            End Using
            Assert.Equal("0123456789ABCDEF", redreg())
            Using mw As New MainWin()
                Dim passed As Boolean
                Try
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
