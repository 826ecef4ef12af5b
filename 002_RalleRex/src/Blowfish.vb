Imports Org.BouncyCastle.Crypto.Engines
Imports Org.BouncyCastle.Crypto.Parameters

''' <summary>
''' Blowfish for the receipt replies, handed on to BouncyCastle's engine. blf_KeyInit keeps the
''' key that the byte functions use afterwards.
''' </summary>
Public Module basBlowfish
    Friend blfKey As Byte()

    Public Sub blf_KeyInit(ByVal key As Byte())
        blfKey = key
    End Sub
End Module

Public Module basBlowfishByteFns
    ''' <summary>
    ''' Decrypts the whole 8-byte blocks in ECB mode and strips PKCS#5 padding when the last byte
    ''' names one (1 to 8); other endings are left for the caller to trim.
    ''' </summary>
    Public Function blf_BytesDec(ByVal data As Byte()) As Byte()
        Dim engine As New BlowfishEngine()
        engine.Init(False, New KeyParameter(blfKey))
        Dim n As Integer = data.Length - data.Length Mod 8
        Dim out(n - 1) As Byte
        For i As Integer = 0 To n - 1 Step 8
            engine.ProcessBlock(data, i, out, i)
        Next
        If n > 0 AndAlso out(n - 1) >= 1 AndAlso out(n - 1) <= 8 Then ReDim Preserve out(n - out(n - 1) - 1)
        Return out
    End Function
End Module

Public Module basRadix64
    ''' <summary>
    ''' Base64 text to bytes. Characters outside the alphabet (line breaks, NULs, the padding) are
    ''' skipped and the padding is put back.
    ''' </summary>
    Public Function DecodeBytes64(ByVal text As String) As Byte()
        Dim sb As New Text.StringBuilder()
        For Each c As Char In text
            If (c >= "A"c And c <= "Z"c) Or (c >= "a"c And c <= "z"c) Or (c >= "0"c And c <= "9"c) Or c = "+"c Or c = "/"c Then sb.Append(c)
        Next
        If sb.Length Mod 4 = 1 Then sb.Length -= 1
        Do While sb.Length Mod 4 <> 0
            sb.Append("="c)
        Loop
        Return Convert.FromBase64String(sb.ToString())
    End Function
End Module
