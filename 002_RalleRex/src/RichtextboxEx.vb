''' <summary>
''' The terminal box: a RichTextBox that inserts RTF at a character position, inserts a token with
''' its command hidden behind it, and draws the caret one character wide.
''' Where Mono's RichTextBox differs from RichEdit on Windows in what the terminal's formatting relies
''' on, this box does as RichEdit does: its RTF has CR LF line ends, setting it adds no line at the
''' end, it reports the size of its content, ForeColor colours all its text,
''' RTF put in without a colour or font table takes the colour and font given to the selection, line
''' breaks after RTF put in stay, hidden text (\v ... \v0: the #ss:/#fd:/#cmd: links behind the
''' tokens) is kept, and characters beyond ASCII in RTF reach the box.
''' </summary>
Public Class RichtextboxEx
    Inherits RichTextBox

    Private Shared ReadOnly OnMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
    Private _contentheight As Integer = -1

    ''' <summary>
    ''' Puts rtf in at the 0-based character position; the caret ends after it. text is the plain
    ''' form of the same content: what the RTF holds beyond it is left out (the closing paragraph
    ''' mark that a RichTextBox writes, and on Mono one more for each time the caller's box had its
    ''' Rtf set). The text takes the box's text colour, which the caller's RTF carries on Windows
    ''' (Mono writes no colour for a box's ForeColor).
    ''' </summary>
    Public Sub InsertRtf(ByVal text As String, ByVal rtf As String, ByVal position As Integer)
        Dim before As Integer = Me.TextLength
        Me.Select(position, 0)
        Me.SelectedRtf = rtf
        Dim after As Integer = position + Me.TextLength - before
        Dim length As Integer = Replace(text, vbCrLf, vbLf).Length
        If after > position + length Then
            Me.Select(position + length, after - position - length)
            Me.SelectedText = ""
            after = position + length
        End If
        Me.Select(position, after - position)
        Me.SelectionColor = Me.ForeColor
        Me.Select(after, 0)
    End Sub

    ''' <summary>
    ''' Inserts text at the caret with link after it as hidden text, in the "text\v #link\v0" form
    ''' that the click handlers read.
    ''' </summary>
    Public Sub InsertLink(ByVal text As String, ByVal link As String)
        Me.SelectionLength = 0
        Me.SelectedRtf = "{\rtf1\ansi " & text & "\v #" & link & "\v0}"
    End Sub

    ''' <summary>
    ''' A block caret, as wide as one character of the box's font and as high as a line.
    ''' </summary>
    Public Sub DrawCaret()
        Dim width As Integer = TextRenderer.MeasureText("W", Me.Font, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding).Width
        CreateCaret(Me.Handle, IntPtr.Zero, width, Me.Font.Height)
        ShowCaret(Me.Handle)
    End Sub

    Public Shadows Property Rtf As String
        Get
            Return Unhide(WindowsRtf(MyBase.Rtf))
        End Get
        Set(ByVal value As String)
            ' RichEdit takes the last paragraph mark as the end of the text; Mono makes a line of it,
            ' so it is left out here (taking the line away afterwards breaks Mono's later inserts).
            If OnMono Then value = System.Text.RegularExpressions.Regex.Replace(value, "\\par\s*}\s*$", "}")
            MyBase.Rtf = Escaped(Hide(value))
        End Set
    End Property

    Public Shadows Property SelectedRtf As String
        Get
            Return Unhide(WindowsRtf(MyBase.SelectedRtf))
        End Get
        Set(ByVal value As String)
            Dim start As Integer = Me.SelectionStart
            Dim rest As Integer = Me.TextLength - Me.SelectionLength
            Dim breaks As Integer = LineBreaks(Me.Text) - LineBreaks(Me.SelectedText) + System.Text.RegularExpressions.Regex.Matches(value, "\\par(?![a-z])").Count
            MyBase.SelectedRtf = Escaped(Hide(value))
            Dim after As Integer = start + Me.TextLength - rest
            If LineBreaks(Me.Text) < breaks And after < Me.TextLength Then
                ' Mono drops the line break that follows where paragraphs are put in.
                after += 1
                Me.Select(after, 0)
                MyBase.SelectedText = vbLf
            End If
            Me.Select(start, after - start)
            If InStr(value, "\colortbl") = 0 Then MyBase.SelectionColor = _color
            If InStr(value, "\fonttbl") = 0 And _font IsNot Nothing Then MyBase.SelectionFont = _font
            Me.Select(after, 0)
            _hiddenend = OnMono And after = Me.TextLength And Hide(value) <> value
        End Set
    End Property

    ' The colour and font last given to the selection, which RTF without its own takes (Mono's
    ' SelectionColor and SelectionFont do not read back what was set for an empty selection).
    Private _color As Color = Color.Black
    Private _font As Font

    Public Shadows Property SelectionColor As Color
        Get
            Return MyBase.SelectionColor
        End Get
        Set(ByVal value As Color)
            MyBase.SelectionColor = value
            _color = value
        End Set
    End Property

    ''' <summary>
    ''' The font of the selection; Nothing when it has none, as Windows answers for mixed fonts.
    ''' Mono's getter throws where its caret sits on a line it split without a format of its own
    ''' (after a new line typed at the end), and the key handlers read it on every key.
    ''' </summary>
    Public Shadows Property SelectionFont As Font
        Get
            Try
                Return MyBase.SelectionFont
            Catch ex As NullReferenceException
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Font)
            MyBase.SelectionFont = value
            _font = value
        End Set
    End Property

    Public Overrides Property ForeColor As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal value As Color)
            MyBase.ForeColor = value
            Dim start As Integer = Me.SelectionStart
            Dim length As Integer = Me.SelectionLength
            Me.SelectAll()
            Me.SelectionColor = value
            Me.Select(start, length)
            Me.SelectionColor = value
        End Set
    End Property

    ''' <summary>Saves the box; as RTF, in the form its Rtf gives (Mono's own file would not read back).</summary>
    Public Shadows Sub SaveFile(ByVal path As String, ByVal fileType As RichTextBoxStreamType)
        If fileType = RichTextBoxStreamType.RichText Then
            IO.File.WriteAllText(path, Me.Rtf)
        Else
            MyBase.SaveFile(path, fileType)
        End If
    End Sub

    Public Shadows Sub LoadFile(ByVal path As String, ByVal fileType As RichTextBoxStreamType)
        If fileType = RichTextBoxStreamType.RichText Then
            Me.Rtf = IO.File.ReadAllText(path)
        Else
            MyBase.LoadFile(path, fileType)
        End If
    End Sub

    ' ---- Hidden text under Mono ----
    ' RichEdit keeps hidden text in the box: not drawn, yet in Text and in the character positions,
    ' where the click handlers find the links. Mono's RTF reader drops it. There each hidden
    ' character is kept as a Unicode tag character (U+E0000 + the character), which Mono draws as
    ' nothing; the RTF gives them back as \v ... \v0, and Text as the characters. A tag character
    ' takes two positions, so Text shows a hidden run of n characters as n zero-width spaces and
    ' then the n characters.

    Private _hiddenend As Boolean

    Public Overrides Property Text() As String
        Get
            Return Reveal(MyBase.Text)
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The selection as RichEdit gives it, hidden characters included; without the zero-width spaces
    ''' that keep Text's positions, which a copy would carry along to the clipboard.
    ''' </summary>
    Public Overrides Property SelectedText() As String
        Get
            Dim hidden As String = MyBase.SelectedText
            If hidden Is Nothing OrElse hidden.IndexOf(ChrW(&HDB40)) < 0 Then Return hidden
            Return Reveal(hidden).Replace(ChrW(&H200B), "")
        End Get
        Set(ByVal value As String)
            MyBase.SelectedText = value
        End Set
    End Property

    ''' <summary>
    ''' Mono gives appended text the colour and font set at the caret, but not right after hidden
    ''' text: there they are given here. A lone CR is a line break, as in RichEdit.
    ''' </summary>
    Public Shadows Sub AppendText(ByVal text As String)
        Dim start As Integer = Me.TextLength
        Dim hidden As Boolean = _hiddenend And Me.SelectionStart = start
        _hiddenend = False
        ' RichEdit takes a lone CR as a line break; Mono's box only LF.
        If OnMono Then text = System.Text.RegularExpressions.Regex.Replace(text, "\r(?!\n)", vbLf)
        MyBase.AppendText(text)
        If hidden Then
            Me.Select(start, Me.TextLength - start)
            MyBase.SelectionColor = _color
            If _font IsNot Nothing Then MyBase.SelectionFont = _font
            Me.Select(Me.TextLength, 0)
        End If
    End Sub

    ' "\v text\v0": the text's characters as tag characters, in \u escapes (surrogate pairs).
    Private Shared Function Hide(ByVal rtf As String) As String
        If Not OnMono OrElse rtf Is Nothing Then Return rtf
        Return System.Text.RegularExpressions.Regex.Replace(rtf, "\\v(?![a-z0-9]) ?(.*?)\\v0(?![0-9]) ?",
            Function(m)
                Dim sb As New System.Text.StringBuilder()
                For Each c As Char In System.Text.RegularExpressions.Regex.Replace(m.Groups(1).Value, "\\([\\{}])", "$1")
                    If AscW(c) < 128 Then sb.Append("\u-9408?\u" & (AscW(c) - &H2400) & "?") Else sb.Append(c)
                Next
                Return sb.ToString()
            End Function, System.Text.RegularExpressions.RegexOptions.Singleline)
    End Function

    ' Runs of tag characters (as WindowsRtf writes them) as "\v text\v0 " again.
    Private Shared Function Unhide(ByVal rtf As String) As String
        If Not OnMono OrElse rtf Is Nothing Then Return rtf
        Return System.Text.RegularExpressions.Regex.Replace(rtf, "(?:\\u-9408\?\\u-(9[0-2]\d\d)\?)+",
            Function(m)
                Dim sb As New System.Text.StringBuilder("\v ")
                For Each c As System.Text.RegularExpressions.Capture In m.Groups(1).Captures
                    Dim ch As Char = ChrW(&H2400 - CInt(c.Value))
                    If ch = "\"c Or ch = "{"c Or ch = "}"c Then sb.Append("\")
                    sb.Append(ch)
                Next
                Return sb.Append("\v0 ").ToString()
            End Function)
    End Function

    ' Each run of tag characters (two positions each) as zero-width spaces and then its characters.
    Private Shared Function Reveal(ByVal text As String) As String
        If text Is Nothing OrElse text.IndexOf(ChrW(&HDB40)) < 0 Then Return text
        Return System.Text.RegularExpressions.Regex.Replace(text, "(?:\uDB40[\uDC00-\uDC7F])+",
            Function(m)
                Dim sb As New System.Text.StringBuilder(New String(ChrW(&H200B), m.Length \ 2))
                For i As Integer = 1 To m.Length - 1 Step 2
                    sb.Append(ChrW(AscW(m.Value(i)) - &HDC00))
                Next
                Return sb.ToString()
            End Function)
    End Function


    ''' <summary>
    ''' RTF as RichEdit writes it: CR LF line ends (Mono writes LF), control characters as \'hh (Mono
    ''' writes them as they are) and characters beyond Latin-1 as \u escapes (Mono writes them as \'
    ''' with four hex digits, which no reader takes).
    ''' </summary>
    Private Shared Function WindowsRtf(ByVal rtf As String) As String
        rtf = System.Text.RegularExpressions.Regex.Replace(rtf, "\\'([0-9A-F]{4})", Function(m) "\u" & CShort(Convert.ToInt32(m.Groups(1).Value, 16) - If(Convert.ToInt32(m.Groups(1).Value, 16) > 32767, 65536, 0)) & "?")
        rtf = System.Text.RegularExpressions.Regex.Replace(rtf, "[\x00-\x08\x0B\x0C\x0E-\x1F]", Function(m) "\'" & Hex(AscW(m.Value)).ToLower().PadLeft(2, "0"c))
        Return rtf.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
    End Function

    Private Shared Function LineBreaks(ByVal text As String) As Integer
        Return text.Length - text.Replace(vbLf, "").Length
    End Function

    ''' <summary>
    ''' RTF with its characters beyond ASCII written as \u escapes: RichEdit reads them in the
    ''' system code page, Mono's reader makes "?" of them.
    ''' </summary>
    Private Shared Function Escaped(ByVal rtf As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In rtf
            If AscW(c) > 127 Then
                sb.Append("\u" & CShort(AscW(c) - If(AscW(c) > 32767, 65536, 0)) & "?")
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Windows' rich edit control reports the size of its content (EN_REQUESTRESIZE) when the box
    ''' is made and whenever that size changes, and MainWin sizes the box from ContentsResized;
    ''' Mono's RichTextBox never raises it, so here it is raised from the same events: the height
    ''' runs from the top of the first line to the bottom of the last, however the box is scrolled.
    ''' </summary>
    Private Sub ReportContents()
        If Not OnMono OrElse Not IsHandleCreated Then Return
        Dim height As Integer = GetPositionFromCharIndex(TextLength).Y - GetPositionFromCharIndex(0).Y + Font.Height
        If height = _contentheight Then Return
        _contentheight = height
        OnContentsResized(New ContentsResizedEventArgs(New Rectangle(0, 0, Width, height)))
    End Sub

    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)
        ReportContents()
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        ReportContents()
    End Sub

    Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
        MyBase.OnFontChanged(e)
        ReportContents()
    End Sub
End Class
