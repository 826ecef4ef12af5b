Imports System.Threading
Imports RalleRex

''' <summary>
''' Tests in the "App folder" collection run one after another, so they never share the folder or
''' Module1's state at the same moment.
''' </summary>
<Collection("App folder")>
Public Class StartTests
    Implements IDisposable

    Private ReadOnly dir As String = AppFolder.Make()

    ''' <summary>
    ''' Runs after every test, whether it passed or failed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' A test that failed may have left the window open.
        Dim w As MainWin = Module1.NowMainWin
        Try
            ' The window is closed through Invoke so that Close runs on the window's own thread.
            ' The handle and dispose checks skip windows that were never shown or are already
            ' gone. Any exception is swallowed so that the folder is still deleted.
            If w IsNot Nothing AndAlso w.IsHandleCreated AndAlso Not w.IsDisposed Then w.Invoke(Sub() w.Close())
        Catch ex As Exception
        End Try
        ' The delete is recursive, so it also removes the files the program wrote, such as P1.rtf
        ' or the server folder.
        Directory.Delete(dir, True)
    End Sub

    Private Sub Write(ByVal name As String, ByVal ParamArray lines() As String)
        ' Creates or overwrites the named file in the test's folder, one array entry per line.
        File.WriteAllLines(Path.Combine(dir, name), lines)
    End Sub

    <Fact>
    Public Sub LoadReadsTheSettingsAndCloseWritesThem()
        Write("3in1.ini", "[PRINTER]", "ISLPT=0", "[PNRSYSTEM]", "CPNR=0", "[INVOICENO]", "ENDNO=150", "NOWNO=0000000100", "[INVOICESETUP]", "PRICEVIEW=0")
        Write("font.ini", "[FONT]", "FONTCOLOR=-256", "FONTSIZE=16", "WININIWIDTH=900", "WININIHEIGHT=700")
        Write("taskinfo.ini", "[TASK1]", "CID=1", "DEP=PEK", "DES=SHA")
        Write("idinfo.dat", "ZHANG/SAN=110101199001011234")
        Write("config.ini", "[P1]", "CONFIGNAME=P1", "SERVER_IP=127.0.0.1", "PORT=350")
        ' config.ini is encrypted in place before the start. The P1 menu item checked below is
        ' read from this encrypted file.
        Call New ND.DES().EncryptFile(Path.Combine(dir, "config.ini"))

        ' The program runs on its own thread. That thread is joined once the window closes.
        Dim t As Thread = AppFolder.Start("update")
        Dim w As MainWin = Module1.NowMainWin
        ' The controls belong to the program's thread, so every check and change goes through
        ' Invoke.
        w.Invoke(Sub()
                     ' The 51 follows from the ini data: the numbers 100 through 150 are left, and
                     ' 150 - 100 + 1 = 51.
                     Assert.Equal("当前报销凭证号:0000000100 剩余:51", w.Label3.Text)
                     Assert.Equal("-256", Module1._fontcolor)
                     Assert.Equal(16.0F, w.RichtextboxEx1.Font.Size)
                     Assert.Equal("[TRAN]", Module1._shortcutkey(0, 3))
                     Assert.Equal("PEK", Module1._eterm_catchcabin(0, 4))
                     ' The idinfo.dat line is split at "=" into a row, and column 1 holds the ID.
                     Assert.Equal("110101199001011234", Module1.iddata.Tables("idtable").Rows(0)(1))
                     ' The item text joins CONFIGNAME with SERVER_IP in parentheses.
                     Assert.Equal("P1(127.0.0.1)", w.ToolStripSplitButton1.DropDownItems(0).Text)
                     ' A double-click closes the last added tab.
                     w.TabControl1.TabPages.Add("LCC分销系统")
                     w.TabControl1.TabPages.Add("LCC分销系统")
                     ' Index 4 is the second page added, so three pages exist before it. The close
                     ' brings the count from five down to four.
                     w.TabControl1.SelectedIndex = 4
                     w.TabControl1.TabPages(4).Controls.Add(New TextBox)
                     w.TabControl1.TabPages(4).Controls(0).Focus()
                     ' The handler is private, so it is reached through reflection with NonPublic
                     ' and Instance.
                     GetType(MainWin).GetMethod("TabControl1_DoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w, {w.TabControl1, EventArgs.Empty})
                     Assert.Equal(4, w.TabControl1.TabCount)
                     ' The title makes the close save the screen text as P1.rtf, which is checked
                     ' after the thread ends.
                     Module1.Tabpage1Title = "P1"
                     w.RichtextboxEx1.AppendText("AV PEKSHA")
                     ' The width and height written back on close are checked afterwards against
                     ' font.ini's 900 and 700.
                     w.WindowState = FormWindowState.Normal
                     w.Close()
                 End Sub)
        ' Waits at most 20 s. A false result means the program's thread did not end after Close.
        Assert.True(t.Join(20000))

        Assert.False(File.Exists(Path.Combine(dir, "configtemp.ini")))
        Assert.Equal("0000000100", New Cini(Path.Combine(dir, "3in1.ini")).ReadValue("INVOICENO", "NOWNO"))
        Assert.Contains("AV PEKSHA", File.ReadAllText(Path.Combine(dir, "P1.rtf")))
        Dim font As New Cini(Path.Combine(dir, "font.ini"))
        Assert.Equal("900", font.ReadValue("FONT", "WININIWIDTH"))
        Assert.Equal("700", font.ReadValue("FONT", "WININIHEIGHT"))
    End Sub

    <Fact>
    Public Sub ANewerVersionOnTheUpdateServerPromptsAndYesStartsTheUpdater()
        Dim served As String = Path.Combine(dir, "server")
        Directory.CreateDirectory(served)
        File.WriteAllText(Path.Combine(served, "version.html"), "9.9.9.9")
        Dim port As Integer = Stubs.FreePort()
        ' Start waits until the web host accepts connections on the port.
        Dim web As Process = Stubs.Start("WebHost", port & " """ & served & """", port)
        Try
            Call New Cini(Path.Combine(dir, "3in1.ini")).WriteValue("UPDATESERVER", "URL", "127.0.0.1:" & port)
            ' The updater without its settings file: it starts and, finding no settings, ends.
            File.Copy(Path.Combine(Stubs.Root, "001_ClientAutoUpdate", "src", "bin", "Debug", "ClientAutoUpdate.exe"), Path.Combine(dir, "ClientAutoUpdate.exe"))
            Module1.needupdate = True
            Dim t As Thread = AppFolder.Start()

            ' The prompt, answered with its default button, Yes (as Enter does).
            Dim yes As Button = AppFolder.WaitFor(AddressOf YesButton)
            Assert.NotNull(yes)
            yes.Invoke(Sub() yes.PerformClick())
            ' Scans Linux's /proc for a process whose command line names both this test's folder
            ' and the updater exe.
            Dim updater As String = AppFolder.WaitFor(Function() Directory.GetDirectories("/proc").FirstOrDefault(Function(p) CommandLine(p).Contains(Path.GetFileName(dir)) AndAlso CommandLine(p).Contains("ClientAutoUpdate.exe")))
            Assert.NotNull(updater)

            Module1.NowMainWin.Invoke(Sub() Module1.NowMainWin.Close())
            Assert.True(t.Join(20000))
        Finally
            ' The host is killed in Finally so it does not outlive a failed assertion.
            web.Kill()
        End Try
    End Sub

    ''' <summary>The Yes button of a message box on screen (the window's thread may change the form list meanwhile).</summary>
    Private Shared Function YesButton() As Button
        Try
            ' Forms are matched by type name. Reading OpenForms while the window's thread changes
            ' it can throw InvalidOperationException, and that is answered with Nothing so WaitFor
            ' tries again.
            Return Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible).Select(Function(f) TryCast(f.AcceptButton, Button)).FirstOrDefault(Function(b) b IsNot Nothing AndAlso b.Text = "Yes")
        Catch ex As InvalidOperationException
            Return Nothing
        End Try
    End Function

    Private Shared Function CommandLine(ByVal proc As String) As String
        Try
            ' Entries of /proc that are not processes, or processes that have ended, throw here
            ' and yield "".
            Return File.ReadAllText(Path.Combine(proc, "cmdline"))
        Catch ex As Exception
            Return ""
        End Try
    End Function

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
        ' Reading "b"/"k" back as "x" shows that section and key lookups ignore case.
        Assert.Equal("x", ini.ReadValue("b", "k"))
        ' A key in a removed section reads as "".
        Assert.Equal("", ini.ReadValue("A", "K"))
    End Sub
End Class
