Imports System.IO

Public Class Form1
    ''' <summary>
    ''' Set by GetRegSettings and read by the later steps. strTargetFile holds only the file name
    ''' taken from the URI, and strMSILoc holds the folder it is joined to.
    ''' </summary>
    Dim strMSIURI As String
    Dim strTargetFile As String
    Dim strMSILoc As String
    Dim strMSIParams As String
    Dim strMSIHash As String
    ''' <summary>
    ''' Any step that finds no further work sets this flag. Each later step checks it, so once it is
    ''' True the remaining steps are skipped and only ConfigGUI and CloseApp still run.
    ''' </summary>
    Dim DoNotUpdate As Boolean = False

    Private Sub Form1_Show(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.Refresh()

        '1. Get existing settings
        If Not GetRegSettings() Then
            DoNotUpdate = True
            ' The handler keeps going after Close. Setting DoNotUpdate first is what makes steps 3
            ' to 5 skip.
            Me.Close()
        End If

        '2. Configure GUI
        Call ConfigGUI()

        '3. Determine if any file updates are required
        If Not DoNotUpdate Then
            ' IsMSICurrent's result is reused as the skip flag. True means the MSI is already
            ' current, so the settings are recorded and the download and install are skipped.
            DoNotUpdate = FileHasher.IsMSICurrent(strMSIHash, strMSIParams, strMSILoc, lblStatus)
            If DoNotUpdate Then
                Call UpdateConfiguration()
            End If
        End If

        '4. Download required updates
        If Not DoNotUpdate Then
            ' A failed download sets the flag, so msiexec is never run on a missing or partial
            ' file.
            If FileHasher.DownloadFile(strMSIURI, strTargetFile, ProgressBar1, lblStatus) = False Then
                DoNotUpdate = True
            End If
        End If

        '5. Install Updates
        If Not DoNotUpdate Then
            Call InstallUpdate()

        End If

        '6. Completed
        Call CloseApp()
    End Sub

    Private Sub ConfigGUI()
        Try
            Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Reflection.Assembly.GetExecutingAssembly().Location)
            ' Places the form above and to the left of the cursor. With a MinimumSize of 300x200,
            ' Top = Y - 133.33 and Left = X - 225, rounded to whole pixels on assignment.
            Me.Top = Form1.MousePosition.Y - ((Me.MinimumSize.Height / 3) * 2)
            Me.Left = Form1.MousePosition.X - ((Me.MinimumSize.Width / 4) * 3)

            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 100

            Me.lblStatus.Text = "Checking for updates…"

        Catch
            ' Any failure while setting up the GUI closes the form.
            Me.Close()

        End Try

    End Sub

    Private Sub CloseApp()
        Me.Refresh()
        ' Keeps the final status text on screen for three seconds before the form closes.
        System.Threading.Thread.Sleep(3000)
        Me.Close()
    End Sub

    Private Function GetRegSettings() As Boolean
        Dim strRegMSILoc As String
        Dim strRegMSIHash As String
        Dim strRegMSIParams As String

        Try
            Dim key As Microsoft.Win32.RegistryKey
            ' CreateSubKey opens the key, or creates it if it is absent. A new key yields Nothing
            ' for each value, and CStr turns that into "". Lacking write access to LocalMachine
            ' throws, and the Catch then returns False.
            key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(System.Configuration.ConfigurationManager.AppSettings.Item("RegistryControlArea"))

            strMSIURI = CStr(key.GetValue(System.Configuration.ConfigurationManager.AppSettings.Item("MSIURIRegValue"))) 'String to contain the full path to the required MSI file
            strRegMSILoc = CStr(key.GetValue(System.Configuration.ConfigurationManager.AppSettings.Item("MSILocRegvalue"))) 'String to contain the target folder of the required MSI
            strRegMSIHash = CStr(key.GetValue(System.Configuration.ConfigurationManager.AppSettings.Item("MSIHashRegValue"))) 'String to contain the MSI hashvalue
            strRegMSIParams = CStr(key.GetValue(System.Configuration.ConfigurationManager.AppSettings.Item("MSIParamsRegValue"))) 'String to contain the MSI install parms

            ' Only the URI is required. An empty hash, params or location is accepted.
            If strMSIURI = "" Then
                Return False
            Else
                'Build the filepath for the target file
                strTargetFile = Microsoft.VisualBasic.Right(strMSIURI, Microsoft.VisualBasic.Len(strMSIURI) - Microsoft.VisualBasic.InStrRev(strMSIURI, "/"))

                'If required build the target MSI folder from the registry
                If strRegMSILoc = "" Then
                    strMSILoc = System.Configuration.ConfigurationManager.AppSettings.Item("DefaultTargetDirectory")
                Else
                    strMSILoc = strRegMSILoc
                End If

                'Set a hash for the MSI
                strMSIHash = strRegMSIHash

                'Set any params for the MSI
                strMSIParams = strRegMSIParams
            End If

            Return True

        Catch
            Return False
        End Try

    End Function

    Private Sub UpdateConfiguration()
        Dim key As Microsoft.Win32.RegistryKey
        key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(System.Configuration.ConfigurationManager.AppSettings.Item("RegistryControlArea"))

        Dim RegistryUpdateArea As Microsoft.Win32.RegistryKey
        ' Records the current settings under a child of the control key. SetValue failures are
        ' swallowed, and the key is still closed.
        RegistryUpdateArea = key.CreateSubKey(System.Configuration.ConfigurationManager.AppSettings.Item("RegistryUpdateArea"))

        Try
            RegistryUpdateArea.SetValue("URI", strMSIURI)
            RegistryUpdateArea.SetValue("Location", strMSILoc)
            RegistryUpdateArea.SetValue("Hash", strMSIHash)
            RegistryUpdateArea.SetValue("Params", strMSIParams)
        Catch
        End Try
        RegistryUpdateArea.Close()
    End Sub

    Private Sub InstallUpdate()
        Try
            Dim proUpdate As System.Diagnostics.Process = New System.Diagnostics.Process
            proUpdate.StartInfo.FileName = "msiexec"
            ' For example, this gives /package "C:\Apps\app.msi" /quiet followed by the raw
            ' params. The quotes keep a path with spaces as one argument.
            proUpdate.StartInfo.Arguments = "/package """ & strMSILoc & "\" & strTargetFile & """ /quiet " & strMSIParams
            ' Mono splits a command line by shell rules, where a backslash escapes the next character.
            If Environment.OSVersion.Platform = PlatformID.Unix Then proUpdate.StartInfo.Arguments = proUpdate.StartInfo.Arguments.Replace("\", "\\")
            lblStatus.Text = "Installing Update " & strTargetFile & " ..."
            lblStatus.Refresh()
            ProgressBar1.Value = 0
            proUpdate.Start()
            ' Busy-waits on the UI thread until msiexec exits. The exit code is not read.
            While Not proUpdate.HasExited
                proUpdate.Refresh()
            End While
            Me.Refresh()
        Catch
            ' Only exceptions, such as a failure to start msiexec, reach this branch. An installer
            ' that runs and fails does not.
            lblStatus.Text = "Installing Update Failed"
            lblStatus.Refresh()
        End Try
    End Sub

End Class
