'GAP: skeleton, to be written
Public Class Printer_Format
    Public Function SelectForm(ByVal formName As String, ByVal hwnd As IntPtr, ByVal printerName As String, ByVal width As Single, ByVal height As Single, ByVal create As Boolean, ByVal orientation As Integer) As Integer
        Return 0
    End Function

    Public Function DelForm(ByVal printerName As String, ByVal formName As String) As Boolean
        Return False
    End Function
End Class
