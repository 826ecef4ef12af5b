Imports System.IO
Imports System.Net
Imports System.Security.Cryptography

''' <summary>
''' Compares the MSI in the target folder with the hash from the registry, and downloads the
''' MSI into that folder with the progress bar and status label following.
''' </summary>
Module FileHasher
    ' The target folder of the last IsMSICurrent call; DownloadFile saves the MSI there.
    Private targetFolder As String = ""

    ''' <summary>
    ''' True when an MSI in the target folder already has the expected hash (MD5, hex), so that
    ''' no update is needed; False when none has it or the folder is missing.
    ''' </summary>
    Public Function IsMSICurrent(ByVal strHash As String, ByVal strParams As String, ByVal strLoc As String, ByVal lblStatus As Label) As Boolean
        targetFolder = strLoc
        If strHash = "" OrElse Not Directory.Exists(strLoc) Then Return False
        For Each strFile As String In Directory.GetFiles(strLoc, "*.msi")
            If String.Equals(GetHash(strFile), strHash, StringComparison.OrdinalIgnoreCase) Then
                lblStatus.Text = "No update required"
                lblStatus.Refresh()
                Return True
            End If
        Next
        Return False
    End Function

    Private Function GetHash(ByVal strFile As String) As String
        Using md5 As MD5 = MD5.Create(), fs As FileStream = File.OpenRead(strFile)
            Return BitConverter.ToString(md5.ComputeHash(fs)).Replace("-", "")
        End Using
    End Function

    ''' <summary>
    ''' Downloads strURI into strTargetFile under the target folder. False when it fails.
    ''' </summary>
    Public Function DownloadFile(ByVal strURI As String, ByVal strTargetFile As String, ByVal ProgressBar1 As ProgressBar, ByVal lblStatus As Label) As Boolean
        Dim strPath As String = Path.Combine(targetFolder, strTargetFile)
        Try
            If targetFolder <> "" Then Directory.CreateDirectory(targetFolder)
            lblStatus.Text = "Downloading " & strTargetFile & " ..."
            Using response As WebResponse = WebRequest.Create(strURI).GetResponse(),
                  input As Stream = response.GetResponseStream(),
                  output As FileStream = File.Create(strPath)
                Dim total As Long = response.ContentLength
                Dim done As Long = 0
                Dim buffer(8191) As Byte
                Dim n As Integer = input.Read(buffer, 0, buffer.Length)
                While n > 0
                    output.Write(buffer, 0, n)
                    done += n
                    If total > 0 Then ProgressBar1.Value = CInt(done * 100 \ total)
                    ProgressBar1.Refresh()
                    lblStatus.Refresh()
                    n = input.Read(buffer, 0, buffer.Length)
                End While
            End Using
            ProgressBar1.Value = 100
            lblStatus.Text = "Downloaded " & strTargetFile
            lblStatus.Refresh()
            Return True
        Catch ex As Exception
            lblStatus.Text = "Download failed: " & ex.Message
            lblStatus.Refresh()
            If File.Exists(strPath) Then File.Delete(strPath)
            Return False
        End Try
    End Function
End Module
