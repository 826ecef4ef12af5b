'GAP: skeleton, to be written
Public Module sslread
    Public Function readdata(ByVal ol As opensslStream) As Byte()
        Return New Byte() {}
    End Function
End Module
