''' <summary>
''' The peer commission rate of a flight or an itinerary, asked of the ETservice GetPolicy
''' operation. Several segments come "#"-joined in each argument and are asked as "rt". The
''' answer "&lt;carrier&gt;#&lt;base&gt;/&lt;carrier&gt;#&lt;add-on&gt;#&lt;flat&gt;" is returned as
''' "base,add-on,flat", the form MainWin.showagentrate shows; no rate gives "".
''' </summary>
Public Class GetEflyPolicy
    Public Function Getpolicy(ByVal passport As String, ByVal dep As String, ByVal arr As String, ByVal carrier As String, ByVal flightno As String, ByVal cabin As String, ByVal flightdate As String, ByVal returndate As String, ByVal price As String, ByVal user As String) As String
        Dim itapi As New ETservice.itermAPIClient
        Dim routetype As String = IIf(InStr(carrier, "#") > 0, "rt", "ow")
        Dim reply As String = itapi.GetPolicy(Split(carrier, "#")(0), routetype, Split(dep, "#")(0), Split(arr, "#")(0), cabin, flightdate, flightno, "")
        If InStr(reply, "/") = 0 Then Return ""
        Dim parts As String() = Split(reply, "/")
        Dim addon As String() = Split(parts(1), "#")
        Return Split(parts(0), "#")(1) & "," & addon(1) & "," & addon(2)
    End Function
End Class
