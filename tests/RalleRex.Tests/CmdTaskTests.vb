Imports System.Reflection
Imports NPOI.SS.UserModel
Imports RalleRex

''' <summary>The command task tab (工具>指令任务), as getreginfo2 builds it on a pass.</summary>
Public Class CmdTaskTests
    Implements IDisposable

    ''' <summary>
    ''' boxes supplies save paths through SaveAs and collects the texts shown in Texts.
    ''' ExportsWriteTheGridRows uses both.
    ''' </summary>
    Private ReadOnly boxes As New MsgBoxAnswers
    Private ReadOnly win As New MainWin
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "cmdtask-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(work)
        ' showtaskpage is private, so it is reached through [Call] with False as its one argument.
        [Call]("showtaskpage", False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        boxes.Dispose()
        win.Dispose()
        Directory.Delete(work, True)
    End Sub

    ''' <summary>
    ''' The brackets are needed because Call is a VB keyword. GetMethod finds only non-public
    ''' instance methods here.
    ''' </summary>
    Private Sub [Call](ByVal name As String, ParamArray ByVal args As Object())
        GetType(MainWin).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(win, args)
    End Sub

    Private Function Field(ByVal name As String) As Object
        Return GetType(MainWin).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(win)
    End Function

    <Fact>
    Public Sub ATasksResultsReachTheGrid()
        Dim port As Integer = FreePort()
        Dim host As Diagnostics.Process = Stubs.Start("EtermHost", port & " " & FreePort(), port)
        Try
            ' Reading Handle creates the window before the connection starts using it.
            Dim h As IntPtr = win.Handle
            win.startsocket = New Socket("P1", "127.0.0.1", CStr(port), "1", "agent01", "PASS01", "", "", "0", win, 0)
            CType(Field("cmdtext"), RichTextBox).Text = "AV PEKSHA/16JUN" & vbLf & "DETR:TN/9991234567890" & vbLf & "RT HX1234"
            Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
            ' DoEvents keeps the test's UI thread pumping so that replies reach the grid. One
            ' stopwatch spans every phase, and the deadlines climb from 15 s to 30, 40 and 45 s.
            While Not win.startsocket._etermconn And sw.ElapsedMilliseconds < 15000
                Application.DoEvents()
            End While
            [Call]("SendCmdList", Nothing, EventArgs.Empty)
            Dim status As Label = Field("statelable")
            While Not status.Text.Contains("完成") And sw.ElapsedMilliseconds < 30000
                Application.DoEvents()
            End While
            ' The three listed commands count as 3 tasks, and the command count of 4 matches the
            ' four command rows checked below, with "i" ahead of the list.
            Assert.Equal("3条任务完成!累计指令数：4", status.Text)
            Assert.Equal({"i", "AV PEKSHA/16JUN", "DETR:TN/9991234567890", "RT HX1234"}, win.rsdata.Rows.Cast(Of DataGridViewRow).Take(4).Select(Function(r) CStr(r.Cells(0).Value)))
            ' Row 1 is the availability query, and MU5102 is expected in its fifth cell.
            Assert.Contains("MU5102", CStr(win.rsdata.Rows(1).Cells(4).Value))

            ' The finished task resumes at a given command and runs the rest of its list again.
            Dim task As CmdTask = Field("ctclass")
            ' Setting tempi to 1 makes ContinueTask resume at the list's second command. Rows 4
            ' and 5 must then be the second and third commands again.
            task.tempi = 1
            task.ContinueTask()
            While win.rsdata.RowCount < 7 And sw.ElapsedMilliseconds < 40000
                Application.DoEvents()
            End While
            Assert.Equal({"DETR:TN/9991234567890", "RT HX1234"}, win.rsdata.Rows.Cast(Of DataGridViewRow).Skip(4).Take(2).Select(Function(r) CStr(r.Cells(0).Value)))

            ' A finished task has left Alltasks, so that 停止任务 stops a second, longer one part way.
            Assert.Empty(CmdTask.Alltasks)
            ' The 200 RT commands ensure the task is still running when it is stopped after 10
            ' rows. After about 1 s of pumping (40 × 25 ms), at most one more row may appear.
            CType(Field("cmdtext"), RichTextBox).Text = String.Join(vbLf, Enumerable.Repeat("RT HX1234", 200))
            [Call]("SendCmdList", Nothing, EventArgs.Empty)
            While win.rsdata.RowCount < 10 And sw.ElapsedMilliseconds < 45000
                Application.DoEvents()
            End While
            [Call]("StopCmd")
            Dim stopped As Integer = win.rsdata.RowCount
            For i As Integer = 1 To 40
                Application.DoEvents()
                Threading.Thread.Sleep(25)
            Next
            Assert.InRange(win.rsdata.RowCount, stopped, stopped + 1)
            Assert.Equal("任务停止!", status.Text)
        Finally
            ' This runs even when an assertion fails, so the host process is never left running.
            win.startsocket.client_close(False)
            host.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ExportsWriteTheGridRows()
        ' The first row has values in fields 0 to 2 and the second in fields 0 and 12, as the
        ' comma positions give. The exports are checked against those positions below.
        win.rsaddline("CA1501,PEK,SHA^0")
        win.rsaddline("MU5101,,,,,,,,,,,,M^1")
        For Each name As String In {"r.txt", "r.xls", "r.xlsx"}
            ' The queued path answers the save dialog, and its extension chooses the format: text,
            ' xls or xlsx.
            boxes.SaveAs.Enqueue(Path.Combine(work, name))
            [Call]("ExportRst")
            Assert.Equal("导出" & Path.Combine(work, name) & "成功！", boxes.Texts.Last())
        Next
        ' Each text line starts with a tab and has 14 tabs in all. Lines are joined by CRLF, and
        ' there is none after the last.
        Assert.Equal(vbTab & "CA1501" & vbTab & "PEK" & vbTab & "SHA" & StrDup(11, vbTab) & vbCrLf & vbTab & "MU5101" & StrDup(12, vbTab) & "M" & vbTab, File.ReadAllText(Path.Combine(work, "r.txt")))
        For Each name As String In {"r.xls", "r.xlsx"}
            Dim sheet As ISheet = WorkbookFactory.Create(Path.Combine(work, name)).GetSheetAt(0)
            ' Row 0 of each sheet is a header whose first cell is "A". The grid rows follow from
            ' row 1 on, and cells 2 and 12 carry SHA and M.
            Assert.Equal({"A", "CA1501", "MU5101"}, {0, 1, 2}.Select(Function(r) sheet.GetRow(r).GetCell(0).StringCellValue))
            Assert.Equal({"SHA", "M"}, {sheet.GetRow(1).GetCell(2).StringCellValue, sheet.GetRow(2).GetCell(12).StringCellValue})
        Next
    End Sub
End Class
