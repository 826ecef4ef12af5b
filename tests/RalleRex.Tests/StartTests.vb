Imports RalleRex

Public Class StartTests
    <Fact>
    Public Sub CiniKeepsValuesAndSections()
        Dim path As String = IO.Path.GetTempFileName()
        Dim ini As New Cini(path)
        ini.WriteValue("A", "K", 1)
        ini.WriteValue("B", "K", "x")
        ini.RemoveSection("A")
        Dim list() As String = Nothing
        ini.ReadSections(list)
        Assert.Equal({"B"}, list)
        Assert.Equal("x", ini.ReadValue("b", "k"))
        Assert.Equal("", ini.ReadValue("A", "K"))
    End Sub
End Class
