'GAP: skeleton, to be written
Public Class RichtextboxEx
    Inherits RichTextBox

    Public Sub InsertRtf(ByVal text As String, ByVal rtf As String, ByVal position As Integer)
    End Sub

    Public Sub InsertLink(ByVal text As String, ByVal link As String)
    End Sub

    Public Sub DrawCaret()
    End Sub
End Class
