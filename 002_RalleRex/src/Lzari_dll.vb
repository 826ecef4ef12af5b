''' <summary>
''' Binds UnComdata from the native lzari library; callers pass each buffer's first byte by
''' reference, and targetLength is by reference so the library can write it back.
''' </summary>
Public Module Lzari_dll
    Public Declare Function UnComdata Lib "lzari" (ByRef source As Byte, ByVal sourceLength As Integer, ByRef target As Byte, ByRef targetLength As Integer) As IntPtr
End Module
