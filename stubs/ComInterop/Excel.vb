Imports NPOI.SS.UserModel

' Stand-in for Microsoft Excel's automation objects (Microsoft.Office.Interop.Excel, COM), which
' Mono cannot reach: only the members that the program calls. A workbook keeps the values written
' to its first sheet; SaveAs writes them as a real spreadsheet with NPOI, .xls (BIFF8) or .xlsx by
' the file name's extension.
Namespace Microsoft.Office.Interop.Excel
    Public Class Application
        Public Property DisplayAlerts As Boolean
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks

        ''' <summary>The cell of the active (first) sheet of the active workbook, 1-based.</summary>
        Public Property Cells(ByVal row As Integer, ByVal column As Integer) As Object
            Get
                Return New Range(Workbooks.Item(Workbooks.Count), row, column, row, column)
            End Get
            Set(ByVal value As Object)
                Workbooks.Item(Workbooks.Count).Values(Tuple.Create(row, column)) = value
            End Set
        End Property

        ''' <summary>The block from cell1 to cell2, as Cells gives them.</summary>
        Public Function Range(ByVal cell1 As Object, ByVal cell2 As Object) As Range
            Dim c1 As Range = cell1, c2 As Range = cell2
            Return New Range(c1.Book, c1.Row, c1.Column, c2.Row, c2.Column)
        End Function

        Public Sub Quit()
            Workbooks.Clear()
        End Sub
    End Class

    Public Class Workbooks
        Inherits List(Of Workbook)

        Public Function Add(Optional ByVal template As Object = Nothing) As Workbook
            Add = New Workbook
            MyBase.Add(Add)
        End Function

        ''' <summary>1-based, as in Excel.</summary>
        Public Function Item(ByVal index As Integer) As Workbook
            Return Me(index - 1)
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly Values As New Dictionary(Of Tuple(Of Integer, Integer), Object)

        Public Sub SaveAs(ByVal Filename As Object)
            Dim name As String = Filename
            Dim book As IWorkbook
            If name.EndsWith(".xls", StringComparison.OrdinalIgnoreCase) Then
                book = New NPOI.HSSF.UserModel.HSSFWorkbook()
            Else
                book = New NPOI.XSSF.UserModel.XSSFWorkbook()
            End If
            Dim sheet As ISheet = book.CreateSheet("Sheet1")
            For Each v In Values.Where(Function(x) x.Value IsNot Nothing).OrderBy(Function(x) x.Key.Item1)
                Dim row As IRow = If(sheet.GetRow(v.Key.Item1 - 1), sheet.CreateRow(v.Key.Item1 - 1))
                row.CreateCell(v.Key.Item2 - 1).SetCellValue(v.Value.ToString())
            Next
            Using fs As New FileStream(name, FileMode.Create)
                book.Write(fs)
            End Using
        End Sub
    End Class

    Public Class Range
        Friend ReadOnly Book As Workbook
        Friend ReadOnly Row, Column, LastRow, LastColumn As Integer

        Friend Sub New(ByVal book As Workbook, ByVal row As Integer, ByVal column As Integer, ByVal lastrow As Integer, ByVal lastcolumn As Integer)
            Me.Book = book
            Me.Row = row
            Me.Column = column
            Me.LastRow = lastrow
            Me.LastColumn = lastcolumn
        End Sub

        ''' <summary>Set from a two-dimensional array, its (0, 0) going to the range's first cell.</summary>
        Public WriteOnly Property Value2 As Object
            Set(ByVal value As Object)
                Dim arr As Array = value
                For r As Integer = 0 To Math.Min(arr.GetLength(0), LastRow - Row + 1) - 1
                    For c As Integer = 0 To Math.Min(arr.GetLength(1), LastColumn - Column + 1) - 1
                        Book.Values(Tuple.Create(Row + r, Column + c)) = arr.GetValue(r, c)
                    Next
                Next
            End Set
        End Property
    End Class
End Namespace
