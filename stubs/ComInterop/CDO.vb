Imports System.Text.RegularExpressions

' Stand-in for the COM libraries CDO (Microsoft CDO for Windows 2000, CDO.Message) and ADODB
' (ADODB.Stream), as MainWin.SavePage uses them to save a page as a web archive (.mht):
' CreateMHTMLBody reads the page and the pictures, style sheets and scripts it names, and
' DataSource.SaveToObject writes them as one MIME multipart/related message (MHTML) into an
' ADODB.Stream, whose SaveToFile writes the text in its Charset.
Namespace CDO
    Public Enum CdoMHTMLFlags
        cdoSuppressNone = 0
    End Enum

    Public Class Message
        Private ReadOnly parts As New List(Of KeyValuePair(Of Uri, Byte()))
        Private ReadOnly source As New DataSource(Me)

        Public Sub CreateMHTMLBody(ByVal url As String, ByVal flags As CdoMHTMLFlags, ByVal user As String, ByVal password As String)
            parts.Clear()
            Dim page As New Uri(Path.GetFullPath(url.Replace("\"c, "/"c)))
            If url.Contains("://") Then page = New Uri(url)
            Dim html As Byte() = Load(page, user, password)
            parts.Add(New KeyValuePair(Of Uri, Byte())(page, html))
            Dim text As String = Encoding.UTF8.GetString(html)
            For Each m As Match In Regex.Matches(text, "<(?:img|script|link|input)\b[^>]*?\b(?:src|href)\s*=\s*[""']?([^""'\s>]+)", RegexOptions.IgnoreCase)
                Dim res As Uri = Nothing
                If Not Uri.TryCreate(page, m.Groups(1).Value, res) OrElse parts.Exists(Function(p) p.Key = res) Then Continue For
                Try
                    parts.Add(New KeyValuePair(Of Uri, Byte())(res, Load(res, user, password)))
                Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is Net.WebException OrElse TypeOf ex Is UnauthorizedAccessException
                    ' A resource that cannot be read is left out, as the page keeps its link.
                End Try
            Next
        End Sub

        Public ReadOnly Property DataSource As DataSource
            Get
                Return source
            End Get
        End Property

        Private Shared Function Load(ByVal res As Uri, ByVal user As String, ByVal password As String) As Byte()
            If res.IsFile Then Return File.ReadAllBytes(res.LocalPath)
            Using client As New Net.WebClient()
                If user <> "" Then client.Credentials = New Net.NetworkCredential(user, password)
                Return client.DownloadData(res)
            End Using
        End Function

        Friend Function ToMime() As String
            Dim boundary As String = "----=_NextPart_" & Guid.NewGuid().ToString("N")
            Dim sb As New StringBuilder()
            sb.Append("MIME-Version: 1.0" & vbCrLf)
            sb.Append("Content-Type: multipart/related;" & vbCrLf & vbTab & "type=""text/html"";" & vbCrLf & vbTab & "boundary=""" & boundary & """" & vbCrLf & vbCrLf)
            sb.Append("This is a multi-part message in MIME format." & vbCrLf)
            For Each part As KeyValuePair(Of Uri, Byte()) In parts
                sb.Append(vbCrLf & "--" & boundary & vbCrLf)
                sb.Append("Content-Type: " & ContentType(part.Key, part.Value) & vbCrLf)
                sb.Append("Content-Transfer-Encoding: base64" & vbCrLf)
                sb.Append("Content-Location: " & part.Key.AbsoluteUri & vbCrLf & vbCrLf)
                sb.Append(Convert.ToBase64String(part.Value, Base64FormattingOptions.InsertLineBreaks) & vbCrLf)
            Next
            sb.Append(vbCrLf & "--" & boundary & "--" & vbCrLf)
            Return sb.ToString()
        End Function

        Private Function ContentType(ByVal res As Uri, ByVal data As Byte()) As String
            If res = parts(0).Key Then
                If data.Length >= 3 AndAlso data(0) = &HEF AndAlso data(1) = &HBB AndAlso data(2) = &HBF Then Return "text/html; charset=""utf-8"""
                Return "text/html"
            End If
            Select Case Path.GetExtension(res.AbsolutePath).ToLowerInvariant()
                Case ".png" : Return "image/png"
                Case ".gif" : Return "image/gif"
                Case ".jpg", ".jpeg" : Return "image/jpeg"
                Case ".bmp" : Return "image/bmp"
                Case ".css" : Return "text/css"
                Case ".js" : Return "application/x-javascript"
                Case Else : Return "application/octet-stream"
            End Select
        End Function
    End Class

    Public Class DataSource
        Private ReadOnly owner As Message

        Friend Sub New(ByVal message As Message)
            owner = message
        End Sub

        ''' <summary>Writes the message into an open ADODB.Stream ("_Stream").</summary>
        Public Sub SaveToObject(ByVal target As Object, ByVal interfaceName As String)
            ' The interfaceName argument is ignored here and the target is always cast to this
            ' stub's Stream, unlike CDO, which uses the interface name to choose how it writes
            ' into the target object.
            CType(target, ADODB.Stream).WriteText(owner.ToMime())
        End Sub
    End Class
End Namespace

Namespace ADODB
    Public Enum StreamTypeEnum
        adTypeBinary = 1
        adTypeText = 2
    End Enum

    Public Enum SaveOptionsEnum
        adSaveCreateNotExist = 1
        adSaveCreateOverWrite = 2
    End Enum

    Public Class Stream
        Private ReadOnly content As New StringBuilder()
        Private opened As Boolean

        ''' <summary>
        ''' Type is never read by this stub, so WriteText and SaveToFile treat the content as text
        ''' whatever Type holds; ADODB defaults Type to adTypeText and refuses WriteText on a binary
        ''' stream.
        ''' </summary>
        Public Property Type As StreamTypeEnum = StreamTypeEnum.adTypeBinary
        Public Property Charset As String = "unicode"

        Public Sub Open()
            opened = True
            content.Clear()
        End Sub

        Public Sub WriteText(ByVal text As String)
            If Not opened Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            content.Append(text)
        End Sub

        Public Sub SaveToFile(ByVal path As String, ByVal options As SaveOptionsEnum)
            If Not opened Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            If options = SaveOptionsEnum.adSaveCreateNotExist AndAlso File.Exists(path) Then Throw New IOException("Write to file failed.")
            ' The text is written with no byte order mark, unlike ADODB, which starts a saved text
            ' stream with one when Charset is unicode or utf-8.
            File.WriteAllBytes(path, Encoding.GetEncoding(Charset).GetBytes(content.ToString()))
        End Sub
    End Class
End Namespace
