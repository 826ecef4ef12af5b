' Stand-in for Windows Installer (msiexec), which does not exist off Windows. It takes the
' command line the updater gives it ("/package <file> /quiet <params>"), checks that the package
' exists, and records what it was asked to install as one line in the file named by the
' MSIEXEC_LOG environment variable (msiexec.log in the current folder when unset).
' Exit code 0 on success, 1619 (the package could not be opened) when the package is missing.
Module Program
    Function Main(ByVal args() As String) As Integer
        Dim package As String = ""
        Dim rest As New List(Of String)
        Dim i As Integer = 0
        While i < args.Length
            Dim a As String = args(i)
            If (a.ToLower() = "/package" OrElse a.ToLower() = "/i") AndAlso i + 1 < args.Length Then
                package = args(i + 1)
                i += 1
            ElseIf a.ToLower() <> "/quiet" Then
                rest.Add(a)
            End If
            i += 1
        End While
        ' Windows paths reach us with backslashes.
        Dim local As String = package.Replace("\"c, "/"c)
        Dim found As Boolean = package <> "" AndAlso (File.Exists(package) OrElse File.Exists(local))
        Dim log As String = Environment.GetEnvironmentVariable("MSIEXEC_LOG")
        If String.IsNullOrEmpty(log) Then log = "msiexec.log"
        File.AppendAllText(log, String.Format("{0:s}{1}{2}{1}{3}{1}{4}{5}", Now, vbTab,
            If(found, "installed", "missing"), package, String.Join(" ", rest), Environment.NewLine))
        Return If(found, 0, 1619)
    End Function
End Module
