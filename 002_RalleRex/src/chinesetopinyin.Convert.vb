' Converts a string to pinyin one character at a time by encoding it in GB2312. One-byte
' characters pass through unchanged, two-byte hanzi are looked up in the shared two-column _Allhz
' table, and other two-byte characters are handed to ChinesetopinyinGBK. A Nothing input returns
' Nothing.
Partial Public Class chinesetopinyin


    Public Function convert(str As String) As String
        Try
            If str Is Nothing Then
                Return Nothing
            End If
            Dim gbEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("GB2312")
            If gbEncoding Is Nothing Then
                Throw New ArgumentException("没有找到编码集GB2312")
            End If
            Dim cTemp As Integer = 0
            Dim cTemp2 As Integer = 0
            Dim strArr As Char() = str.ToCharArray()
            Dim byteArr As Byte() = New Byte(2) {}

            Dim result As New System.Text.StringBuilder()
            Dim i As Integer = 0
            While i < strArr.Length
                ' A character GB2312 cannot encode becomes a one-byte replacement, so the next
                ' branch keeps the original character.
                byteArr = gbEncoding.GetBytes(strArr(i).ToString())
                If byteArr.Length = 1 Then
                    result.Append(strArr(i))
                Else
                    cTemp = CInt(byteArr(0))
                    cTemp2 = CInt(byteArr(1))
                    '"!汉字在Gb2312表中的范围： [176,247][161,254] (176,247)是区位,需要处理 ,前后各加数161"!
                    '"!字母和特殊符号区域为：[161,174][164][167,168][170][173,186][192,215][216]"!
                    If 176 <= cTemp And cTemp <= 247 And cTemp2 >= 161 And cTemp2 <= 254 Then
                        Dim Ispy As Boolean = False
                        ' _Allhz.Length counts every element, so halving it gives the row count. A
                        ' hanzi found in no row appends nothing.
                        For j As Double = 0 To _Allhz.Length / 2 - 1
                            If _Allhz(CInt(j), 0).IndexOf(strArr(i)) <> -1 Then
                                result.Append(_Allhz(CInt(j), 1))
                                Ispy = True
                                Exit For
                            End If
                        Next
                    Else
                        Dim gbkconverter As New ChinesetopinyinGBK()
                        result.Append(gbkconverter.convert(CStr(strArr(i))))
                    End If
                End If
                i += 1
            End While
            Return result.ToString()
        Catch ex As Exception
            ' Any failure, including a missing GB2312 encoding, returns the whole input rather
            ' than partial output.
            Return str
        End Try
    End Function

End Class
