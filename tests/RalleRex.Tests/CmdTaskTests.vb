Imports System.Reflection
Imports NPOI.SS.UserModel
Imports RalleRex

''' <summary>The command task tab (工具>指令任务), as getreginfo2 builds it on a pass.</summary>
Public Class CmdTaskTests
    Implements IDisposable

    Private ReadOnly boxes As New MsgBoxAnswers
    Private ReadOnly win As New MainWin
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "cmdtask-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(work)
        [Call]("showtaskpage", False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        boxes.Dispose()
        win.Dispose()
        Directory.Delete(work, True)
    End Sub

    Private Sub [Call](ByVal name As String, ParamArray ByVal args As Object())
        GetType(MainWin).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(win, args)
    End Sub

    <Fact>
    Public Sub ExportsWriteTheGridRows()
        win.rsaddline("CA1501,PEK,SHA^0")
        win.rsaddline("MU5101,,,,,,,,,,,,M^1")
        For Each name As String In {"r.txt", "r.xls", "r.xlsx"}
            boxes.SaveAs.Enqueue(Path.Combine(work, name))
            [Call]("ExportRst")
            Assert.Equal("导出" & Path.Combine(work, name) & "成功！", boxes.Texts.Last())
        Next
        Assert.Equal(vbTab & "CA1501" & vbTab & "PEK" & vbTab & "SHA" & StrDup(11, vbTab) & "MU5101" & StrDup(12, vbTab) & "M" & vbTab, File.ReadAllText(Path.Combine(work, "r.txt")))
        For Each name As String In {"r.xls", "r.xlsx"}
            Dim sheet As ISheet = WorkbookFactory.Create(Path.Combine(work, name)).GetSheetAt(0)
            Assert.Equal({"A", "CA1501", "MU5101"}, {0, 1, 2}.Select(Function(r) sheet.GetRow(r).GetCell(0).StringCellValue))
            Assert.Equal({"SHA", "M"}, {sheet.GetRow(1).GetCell(2).StringCellValue, sheet.GetRow(2).GetCell(12).StringCellValue})
        Next
    End Sub
End Class
