''' <summary>
''' The second converter of chinesetopinyin, for the double-byte characters outside the GB2312
''' hanzi area: symbols, full-width letters and GBK's added characters, which have no pinyin in the
''' table, so they are given back as they are.
''' </summary>
Public Class ChinesetopinyinGBK
    Public Function convert(ByVal str As String) As String
        Return str
    End Function
End Class
