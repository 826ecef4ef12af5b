''' <summary>
''' Treats 32-bit unsigned words as signed values from -2147483648 to 2147483647, packed big-endian
''' from four bytes. Add and subtract convert both operands to 0..4294967295 via LongToUnsigned,
''' wrap modulo 2^32, and convert back with UnsignedToLong.
''' </summary>
Module basUnisignedWord
    Private Const OFFSET_4 As Double = 4294967296.0#
    Private Const MAXINT_4 = 2147483647
    Public Function uwJoin(ByRef a As Byte, ByRef b As Byte, ByRef C As Byte, ByRef d As Byte) As Long
        'Join the bytes to long word
        Dim v As Long
        v = CLng((a And &H7F)) << 24 Or CLng(b) << 16 Or CLng(C) << 8 Or d
        ' The high bit of a was masked off so the shift stays positive; it is restored here as the
        ' sign, so 255,0,0,0 gives a negative word.
        If (a And &H80) Then v = v Or &H80000000
        uwJoin = v
    End Function
    Public Sub uwSplit(ByVal w As Long, ByRef a As Byte, ByRef b As Byte, ByRef C As Byte, ByRef d As Byte)
        'Splits long to single bytes
        a = ((w And &HFF000000) \ &H1000000) And &HFF
        b = ((w And &HFF0000) \ &H10000) And &HFF
        C = ((w And &HFF00&) \ &H100) And &HFF
        d = (w And &HFF) And &HFF
    End Sub
    Public Function uw_ShiftLeftBy8(ByRef wordX As Integer) As Integer
        'Returns value X shifted by 8 bits to left
        Dim v As Integer
        ' Bits above 23 are dropped and bit 23 moves to bit 31, so &H800001 becomes 256 with the
        ' sign bit set.
        v = (wordX And &H7FFFFF) * 256
        If wordX And &H800000 Then v = v Or &H80000000
        uw_ShiftLeftBy8 = v
    End Function
    Public Function uw_WordAdd(ByRef wordA As Long, ByRef wordB As Long) As Long
        'unsigned add without overflow
        Dim v As Double
        v = LongToUnsigned(wordA) + LongToUnsigned(wordB)
        ' Example: -1 plus 1 is 4294967295 + 1, which wraps to 0.
        If v >= OFFSET_4 Then v = v - OFFSET_4
        uw_WordAdd = UnsignedToLong(v)
    End Function
    Public Function uw_WordSub(ByRef wordA As Long, ByRef wordB As Long) As Long
        'unsigned sub without underflow
        Dim v As Double
        v = LongToUnsigned(wordA) - LongToUnsigned(wordB)
        ' Example: 0 minus 1 is -1, raised to 4294967295 and returned as -1.
        If v < 0 Then v = v + OFFSET_4
        uw_WordSub = UnsignedToLong(v)
    End Function
    Public Function UnsignedToLong(ByRef value As Double) As Long
        ' Raises runtime error 6 for values outside 0 to 4294967295.
        If value < 0 Or value >= OFFSET_4 Then Error 6 'Overflow
        If value <= MAXINT_4 Then
            UnsignedToLong = value
        Else
            UnsignedToLong = value - OFFSET_4
        End If
    End Function
    Public Function LongToUnsigned(ByRef value As Long) As Double
        If value < 0 Then
            LongToUnsigned = value + OFFSET_4
        Else
            LongToUnsigned = value
        End If
    End Function
End Module
