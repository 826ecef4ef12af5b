''' <summary>The reading half of opensslStream (its BeginRead runs readdata on a pool thread).</summary>
Public Module sslread
    ''' <summary>
    ''' Reads what the TLS connection has, at most one record (16 KB); no bytes when the connection
    ''' has ended or failed.
    ''' </summary>
    Public Function readdata(ByVal ol As opensslStream) As Byte()
        Dim buf(16383) As Byte
        Dim n As Integer = opensslStream.SSL_read(ol.ssl_socket, buf, buf.Length)
        If n <= 0 Then Return New Byte() {}
        ReDim Preserve buf(n - 1)
        Return buf
    End Function
End Module
