Imports System.Runtime.InteropServices

''' <summary>
''' Paper forms of the print server through winspool. SelectForm looks a form up by name and, when
''' create is True and it is absent, adds it with the given size in millimetres; DelForm removes
''' one. winspool takes sizes in thousandths of a millimetre. hwnd and orientation are the caller's
''' window and the wanted orientation (0 portrait); the form itself carries no orientation.
''' </summary>
Public Class Printer_Format
    Public Const FORM_NOT_SELECTED As Integer = 0
    Public Const FORM_SELECTED As Integer = 1
    Public Const FORM_ADDED As Integer = 2

    <StructLayout(LayoutKind.Sequential)>
    Public Structure FORM_INFO_1
        Public Flags As Integer
        Public pName As String
        Public cx As Integer
        Public cy As Integer
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    Private Declare Function OpenPrinter Lib "winspool.drv" Alias "OpenPrinterA" (ByVal pPrinterName As String, ByRef phPrinter As IntPtr, ByVal pDefault As IntPtr) As Boolean
    Private Declare Function ClosePrinter Lib "winspool.drv" (ByVal hPrinter As IntPtr) As Boolean
    Private Declare Function GetForm Lib "winspool.drv" Alias "GetFormA" (ByVal hPrinter As IntPtr, ByVal pFormName As String, ByVal Level As Integer, ByVal pForm As IntPtr, ByVal cbBuf As Integer, ByRef pcbNeeded As Integer) As Boolean
    Private Declare Function AddForm Lib "winspool.drv" Alias "AddFormA" (ByVal hPrinter As IntPtr, ByVal Level As Integer, ByRef pForm As FORM_INFO_1) As Boolean
    Private Declare Function DeleteForm Lib "winspool.drv" Alias "DeleteFormA" (ByVal hPrinter As IntPtr, ByVal pFormName As String) As Boolean

    ''' <summary>FORM_SELECTED when the form exists, FORM_ADDED when it was created, else FORM_NOT_SELECTED.</summary>
    Public Function SelectForm(ByVal FormName As String, ByVal hwnd As IntPtr, ByVal PrinterName As String, ByVal width As Single, ByVal height As Single, ByVal create As Boolean, ByVal orientation As Integer) As Integer
        Dim hPrinter As IntPtr
        If Not OpenPrinter(PrinterName, hPrinter, IntPtr.Zero) Then
            Return FORM_NOT_SELECTED
        End If
        Try
            ' A zero-sized buffer only asks for the size, which is non-zero when the form exists.
            Dim needed As Integer = 0
            GetForm(hPrinter, FormName, 1, IntPtr.Zero, 0, needed)
            If needed > 0 Then
                Return FORM_SELECTED
            End If
            If Not create Then
                Return FORM_NOT_SELECTED
            End If
            Dim fi As New FORM_INFO_1
            fi.pName = FormName
            fi.cx = CInt(width * 1000)
            fi.cy = CInt(height * 1000)
            fi.right = fi.cx
            fi.bottom = fi.cy
            If AddForm(hPrinter, 1, fi) Then
                Return FORM_ADDED
            End If
            Return FORM_NOT_SELECTED
        Finally
            ClosePrinter(hPrinter)
        End Try
    End Function

    Public Function DelForm(ByVal PrinterName As String, ByVal FormName As String) As Boolean
        Dim hPrinter As IntPtr
        If Not OpenPrinter(PrinterName, hPrinter, IntPtr.Zero) Then
            Return False
        End If
        Try
            Return DeleteForm(hPrinter, FormName)
        Finally
            ClosePrinter(hPrinter)
        End Try
    End Function
End Class
