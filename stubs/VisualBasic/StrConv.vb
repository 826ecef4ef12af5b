' Stand-in for Microsoft.VisualBasic.Strings.StrConv, compiled into RalleRex (RalleRex.vbproj).
' Mono's Visual Basic library throws PlatformNotSupportedException for
' VbStrConv.TraditionalChinese, which the itineraries in 繁体 ask for (Receiptdata). In the
' RalleRex namespace this module is found before the imported Microsoft.VisualBasic, so those
' calls reach it as they are written: simplified to traditional Chinese is handed on to Debian's
' OpenCC (libopencc1.1, s2t.json), every other conversion to Visual Basic's own StrConv.
Imports System.Runtime.InteropServices

Public Module VisualBasicStrings
    Private Declare Function opencc_open Lib "libopencc.so.1.1" (ByVal configFileName As String) As IntPtr
    Private Declare Function opencc_convert_utf8 Lib "libopencc.so.1.1" (ByVal opencc As IntPtr, ByVal input As Byte(), ByVal length As UIntPtr) As IntPtr
    Private Declare Sub opencc_convert_utf8_free Lib "libopencc.so.1.1" (ByVal str As IntPtr)
    Private Declare Function opencc_close Lib "libopencc.so.1.1" (ByVal opencc As IntPtr) As Integer

    Public Function StrConv(ByVal str As String, ByVal Conversion As VbStrConv, Optional ByVal LocaleID As Integer = 0) As String
        If Conversion <> VbStrConv.TraditionalChinese Then Return Microsoft.VisualBasic.Strings.StrConv(str, Conversion, LocaleID)
        Dim input As Byte() = System.Text.Encoding.UTF8.GetBytes(str)
        Dim opencc As IntPtr = opencc_open("s2t.json")
        Dim converted As IntPtr = opencc_convert_utf8(opencc, input, New UIntPtr(CUInt(input.Length)))
        Dim length As Integer = 0
        Do While Marshal.ReadByte(converted, length) <> 0
            length += 1
        Loop
        Dim output(length - 1) As Byte
        Marshal.Copy(converted, output, 0, length)
        opencc_convert_utf8_free(converted)
        opencc_close(opencc)
        Return System.Text.Encoding.UTF8.GetString(output)
    End Function
End Module
