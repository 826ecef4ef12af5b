''' <summary>
''' Cancelable event arguments that carry the URL of a window the browser is about to open.
''' </summary>
Public Class WebBrowserExtendedNavigatingEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    Private _Url As String
    Public Sub New(ByVal url As String)
        _Url = url
    End Sub

    Public ReadOnly Property Url() As String
        Get
            Return _Url
        End Get
    End Property

End Class
