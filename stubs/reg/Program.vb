' Stand-in for Windows' reg.exe, for setting up the registry (Mono keeps it on disk) from a shell:
'   reg add HKLM\<key> /v <name> /d <data>      writes a string value
'   reg query HKLM\<key> /v <name>              prints the value
' HKLM and HKCU are understood. Exit code 1 on a bad command or a missing value.
Imports Microsoft.Win32

Module Program
    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then Return 1
        Dim root As RegistryKey = Registry.LocalMachine
        Dim keyPath As String = args(1)
        Dim sep As Integer = keyPath.IndexOf("\"c)
        Dim hive As String = If(sep < 0, keyPath, keyPath.Substring(0, sep)).ToUpper()
        If hive = "HKCU" OrElse hive = "HKEY_CURRENT_USER" Then root = Registry.CurrentUser
        keyPath = If(sep < 0, "", keyPath.Substring(sep + 1))
        Dim name As String = Nothing, data As String = ""
        For i As Integer = 2 To args.Length - 2
            If args(i).ToLower() = "/v" Then name = args(i + 1)
            If args(i).ToLower() = "/d" Then data = args(i + 1)
        Next
        Select Case args(0).ToLower()
            Case "add"
                Using key As RegistryKey = root.CreateSubKey(keyPath)
                    If name IsNot Nothing Then key.SetValue(name, data)
                End Using
                Return 0
            Case "query"
                Using key As RegistryKey = root.OpenSubKey(keyPath)
                    If key Is Nothing Then Return 1
                    For Each n As String In If(name Is Nothing, key.GetValueNames(), {name})
                        Dim v As Object = key.GetValue(n)
                        If v Is Nothing Then Return 1
                        Console.WriteLine("    {0}    {1}", n, v)
                    Next
                End Using
                Return 0
        End Select
        Return 1
    End Function
End Module
