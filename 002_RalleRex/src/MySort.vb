''' <summary>Orders the keys of idlist as text, ignoring case.</summary>
Public Class MySort
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return String.Compare(CStr(x), CStr(y), StringComparison.OrdinalIgnoreCase)
    End Function
End Class
