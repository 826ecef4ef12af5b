'GAP: skeleton, to be written
Namespace CDO
    Public Enum CdoMHTMLFlags
        cdoSuppressNone = 0
    End Enum
    Public Class Message
        Public Sub CreateMHTMLBody(ByVal url As String, ByVal flags As CdoMHTMLFlags, ByVal user As String, ByVal password As String)
        End Sub
        Public ReadOnly Property DataSource As Object
    End Class
End Namespace
Namespace ADODB
    Public Enum StreamTypeEnum
        adTypeBinary = 1
        adTypeText = 2
    End Enum
    Public Enum SaveOptionsEnum
        adSaveCreateNotExist = 1
        adSaveCreateOverWrite = 2
    End Enum
    Public Class Stream
        Public Property Type As StreamTypeEnum
        Public Property Charset As String
        Public Sub Open()
        End Sub
        Public Sub SaveToFile(ByVal path As String, ByVal options As SaveOptionsEnum)
        End Sub
    End Class
End Namespace
