'GAP: skeleton, to be written
Public Module basBlowfish
    Public Sub blf_KeyInit(ByVal key As Byte())
    End Sub
End Module

Public Module basBlowfishByteFns
    Public Function blf_BytesDec(ByVal data As Byte()) As Byte()
        Return data
    End Function
End Module

Public Module basRadix64
    Public Function DecodeBytes64(ByVal text As String) As Byte()
        Return New Byte() {}
    End Function
End Module
