Imports System.Runtime.InteropServices

''' <summary>
''' What CreateObject("Scripting.Dictionary") makes: keys kept in insertion order, Add refuses a
''' key that is already there, keys compare case-sensitively.
''' </summary>
<ProgId("Scripting.Dictionary")>
Public Class ScriptingDictionary
    Private ReadOnly items As New Specialized.OrderedDictionary()

    Public Sub Add(ByVal key As Object, ByVal item As Object)
        items.Add(key, item)
    End Sub
End Class
