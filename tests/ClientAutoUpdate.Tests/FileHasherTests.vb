Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports ClientAutoUpdate

''' <summary>
''' Each test gets its own work folder under the temp path: srv holds Setup.msi, which WebHost
''' serves over loopback, and target is where the updater is expected to put its copy. The package
''' array has 200001 random bytes, because New Byte(200000) gives the upper bound, not the count.
''' Dispose kills the server and deletes the whole work folder, target included.
''' </summary>
Public Class FileHasherTests
    Implements IDisposable

    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "updater-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly served As String = Path.Combine(work, "srv")
    Private ReadOnly target As String = Path.Combine(work, "target")
    Private ReadOnly port As Integer = Stubs.FreePort()
    Private ReadOnly web As Process
    Private ReadOnly package As Byte() = New Byte(200000) {}

    Public Sub New()
        Directory.CreateDirectory(served)
        ' A fixed seed of 7 gives the same package bytes on every run. Call is needed because a VB
        ' statement cannot begin with New.
        Call New Random(7).NextBytes(package)
        File.WriteAllBytes(Path.Combine(served, "Setup.msi"), package)
        ' The folder is quoted so that a temp path with spaces reaches WebHost as one argument.
        ' WebHost serves a file by its name whatever path comes before it, so the URI's /Setup.msi
        ' finds srv\Setup.msi.
        web = Stubs.Start("WebHost", port & " """ & served & """", port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        web.Kill()
        Directory.Delete(work, True)
    End Sub

    Private Function Md5Hex(ByVal data As Byte()) As String
        ' BitConverter gives uppercase pairs joined by dashes, so stripping the dashes leaves 32
        ' uppercase hex digits. Callers lower the result where the test needs lowercase.
        Return BitConverter.ToString(MD5.Create().ComputeHash(data)).Replace("-", "")
    End Function

    <Fact>
    Public Sub UpdaterDownloadsInstallsAndThenSkipsACurrentPackage()
        ' These are the values the updater run below reads. Updated is deleted with False, so
        ' there is no error when it is absent, and the first run starts with nothing recorded as
        ' installed.
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\ClientAutoUpdate")
            key.SetValue("MSIURI", "http://127.0.0.1:" & port & "/Setup.msi")
            key.SetValue("MSILocation", target)
            key.SetValue("MSIHash", Md5Hex(package).ToLower())
            key.SetValue("MSIParams", "TARGETDIR=C:\Apps REINSTALL=ALL")
            key.DeleteSubKeyTree("Updated", False)
        End Using
        Dim log As String = Path.Combine(work, "msiexec.log")
        Dim run = Sub()
                      ' The program runs under mono as a process of its own. PATH puts the msiexec
                      ' folder first so that it is the msiexec found, and MSIEXEC_LOG sends its
                      ' record into the work folder. MONO_IOMAP=all lets Mono map the backslash
                      ' paths the program builds.
                      Dim info As New ProcessStartInfo("mono", """" & GetType(Form1).Assembly.Location & """") With {.UseShellExecute = False}
                      info.EnvironmentVariables("PATH") = Path.Combine(Stubs.Root, "stubs", "msiexec") & ":" & Environment.GetEnvironmentVariable("PATH")
                      info.EnvironmentVariables("MSIEXEC_LOG") = log
                      info.EnvironmentVariables("MONO_IOMAP") = "all"
                      ' WaitForExit returns False after 60 s, so a run that hangs fails the test
                      ' instead of blocking it.
                      Assert.True(Process.Start(info).WaitForExit(60000))
                  End Sub

        run()
        Assert.Equal(package, File.ReadAllBytes(Path.Combine(target, "Setup.msi")))
        Dim lines As String() = File.ReadAllLines(log)
        Assert.Single(lines)
        ' Each log line has tab-separated fields, and Skip(1) drops the leading timestamp. The
        ' package path is expected with a backslash before Setup.msi, which is why msiexec also
        ' tries it with slashes.
        Assert.Equal({"installed", target & "\Setup.msi", "TARGETDIR=C:\Apps REINSTALL=ALL"}, lines(0).Split(ControlChars.Tab).Skip(1).ToArray())

        ' On the second run the downloaded package already matches MSIHash, so the log must still
        ' hold only the first install. The Updated subkey must then hold the four values that were
        ' installed.
        run()
        Assert.Single(File.ReadAllLines(log))
        Using updated As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ClientAutoUpdate\Updated")
            Assert.Equal({"http://127.0.0.1:" & port & "/Setup.msi", target, Md5Hex(package).ToLower(), "TARGETDIR=C:\Apps REINSTALL=ALL"},
                         {updated.GetValue("URI"), updated.GetValue("Location"), updated.GetValue("Hash"), updated.GetValue("Params")})
        End Using
    End Sub

    <Fact>
    Public Sub IsMSICurrentTellsWhetherTheFolderHoldsThePackage()
        Dim status As New Label()
        Directory.CreateDirectory(target)
        Dim hash As String = Md5Hex(package)
        ' This runs three cases with one hash: a folder that does not exist, a Setup.msi with the
        ' wrong bytes, and the right bytes with the hash lowercased. Only the last may report
        ' current.
        Assert.False(FileHasher.IsMSICurrent(hash, "", Path.Combine(work, "none"), status))
        File.WriteAllBytes(Path.Combine(target, "Setup.msi"), {1, 2, 3})
        Assert.False(FileHasher.IsMSICurrent(hash, "", target, status))
        File.WriteAllBytes(Path.Combine(target, "Setup.msi"), package)
        Assert.True(FileHasher.IsMSICurrent(hash.ToLower(), "", target, status))
    End Sub

    <Fact>
    Public Sub DownloadFileSavesIntoTheTargetFolderOrFails()
        Dim bar As New ProgressBar()
        Dim status As New Label()
        ' The result of this call is ignored. It is made with target before DownloadFile, which
        ' takes only a file name, and the download below is then expected to land in target.
        FileHasher.IsMSICurrent("x", "", target, status)
        Assert.True(FileHasher.DownloadFile("http://127.0.0.1:" & port & "/Setup.msi", "Setup.msi", bar, status))
        Assert.Equal(package, File.ReadAllBytes(Path.Combine(target, "Setup.msi")))
        Assert.Equal(100, bar.Value)

        ' WebHost answers 404 for a name it does not hold. DownloadFile must then return False and
        ' leave no file of that name in target.
        Assert.False(FileHasher.DownloadFile("http://127.0.0.1:" & port & "/None.msi", "None.msi", bar, status))
        Assert.False(File.Exists(Path.Combine(target, "None.msi")))
    End Sub
End Class
