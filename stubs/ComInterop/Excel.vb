'GAP: skeleton, to be written
Namespace Microsoft.Office.Interop.Excel
    Public Class Application
        Public Property DisplayAlerts As Boolean
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As Object
        Public Property Cells(ByVal row As Integer, ByVal column As Integer) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
        Public Function Range(ByVal cell1 As Object, ByVal cell2 As Object) As Range
            Return Nothing
        End Function
        Public Sub Quit()
        End Sub
    End Class
    Public Class Range
        Public Property Value2 As Object
    End Class
End Namespace
