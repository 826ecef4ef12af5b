' Declares part of a class that holds a read-only two-dimensional string table.
Imports System.Web

Partial Public Class chinesetopinyin
  ''' <summary>
  ''' ReadOnly means only a constructor or field initializer can assign this array.
  ''' </summary>
  Private ReadOnly _Allhz(,) As String
End Class
