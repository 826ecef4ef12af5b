'GAP: skeleton, to be written
Public Class KeyFilter
    Implements IMessageFilter

    Private ReadOnly _mainwin As MainWin

    Public Sub New(ByVal mainwin As MainWin)
        _mainwin = mainwin
    End Sub

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        Return False
    End Function
End Class
