Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The terminal box: a RichTextBox that inserts RTF at a character position, inserts a token with
''' its command hidden behind it, and draws the caret one character wide.
''' </summary>
Public Class RichtextboxEx
    Inherits RichTextBox

    ''' <summary>
    ''' Puts rtf in at the 0-based character position; the caret ends after it. text is the plain
    ''' form of the same content.
    ''' </summary>
    Public Sub InsertRtf(ByVal text As String, ByVal rtf As String, ByVal position As Integer)
        Me.Select(position, 0)
        Me.SelectedRtf = rtf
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
    ' ---- Hidden text (\v ... \v0) under Mono ----
    ' Windows keeps RTF hidden text in the box: not drawn, yet in Text and in the character
    ' positions, where the click handlers find the #ss:/#fd:/#cmd: links behind the tokens. Mono's
    ' RTF reader drops it. There each hidden character is kept as a Unicode tag character (U+E0000 +
    ' the character), which Mono draws as nothing; the RTF gives them back as \v ... \v0, and Text
    ' as the characters. A tag character takes two positions, so Text shows a hidden run of n
    ' characters as n zero-width spaces and then the n characters.

    Private Shared ReadOnly OnMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing

    Public Shadows Property SelectedRtf() As String
        Get
            Return Unhide(MyBase.SelectedRtf)
        End Get
        Set(ByVal value As String)
            If Not OnMono Then
                MyBase.SelectedRtf = value
                Return
            End If
            ' Windows gives a fragment without font and colour tables the format set at the caret,
            ' and leaves the caret after it; Mono gives it the defaults and leaves the caret short.
            Dim start As Integer = SelectionStart
            Dim rest As Integer = TextLength - SelectionLength
            Dim pending As Boolean = (start = _pendingat And TextLength = _pendinglength)
            MyBase.SelectedRtf = Hide(value)
            Dim length As Integer = TextLength - rest
            If pending And InStr(value, "\fonttbl") = 0 And InStr(value, "\colortbl") = 0 Then
                [Select](start, length)
                If _pendingfont IsNot Nothing Then MyBase.SelectionFont = _pendingfont
                If Not _pendingcolor.IsEmpty Then MyBase.SelectionColor = _pendingcolor
            End If
            [Select](start + length, 0)
        End Set
    End Property

    ' The font and colour set at the caret with nothing selected, which Mono does not report back.
    Private _pendingat As Integer = -1
    Private _pendinglength As Integer
    Private _pendingfont As Font
    Private _pendingcolor As Color

    Public Shadows Property SelectionFont() As Font
        Get
            Return MyBase.SelectionFont
        End Get
        Set(ByVal value As Font)
            MyBase.SelectionFont = value
            If Pend() Then _pendingfont = value
        End Set
    End Property

    Public Shadows Property SelectionColor() As Color
        Get
            Return MyBase.SelectionColor
        End Get
        Set(ByVal value As Color)
            MyBase.SelectionColor = value
            If Pend() Then _pendingcolor = value
        End Set
    End Property

    ' Mono gives appended text the format set at the caret, but not after hidden text.
    Public Shadows Sub AppendText(ByVal text As String)
        Dim start As Integer = TextLength
        Dim pending As Boolean = OnMono And start = _pendingat And start = _pendinglength And SelectionStart = start And SelectionLength = 0
        MyBase.AppendText(text)
        If pending Then
            [Select](start, TextLength - start)
            If _pendingfont IsNot Nothing Then MyBase.SelectionFont = _pendingfont
            If Not _pendingcolor.IsEmpty Then MyBase.SelectionColor = _pendingcolor
            [Select](TextLength, 0)
        End If
    End Sub

    Private Function Pend() As Boolean
        If SelectionLength > 0 Then Return False
        If SelectionStart <> _pendingat Or TextLength <> _pendinglength Then
            _pendingat = SelectionStart
            _pendinglength = TextLength
            _pendingfont = Nothing
            _pendingcolor = Color.Empty
        End If
        Return True
    End Function

    Public Shadows Property Rtf() As String
        Get
            Return Unhide(MyBase.Rtf)
        End Get
        Set(ByVal value As String)
            MyBase.Rtf = Hide(value)
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return Reveal(MyBase.Text)
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property

    Public Overrides Property SelectedText() As String
        Get
            Return Reveal(MyBase.SelectedText)
        End Get
        Set(ByVal value As String)
            MyBase.SelectedText = value
        End Set
    End Property

    ''' <summary>
    ''' MainWin saves the screen at close and loads it at connect as RTF, hidden text included.
    ''' </summary>
    Public Shadows Sub SaveFile(ByVal path As String, ByVal fileType As RichTextBoxStreamType)
        If OnMono And fileType = RichTextBoxStreamType.RichText Then
            IO.File.WriteAllText(path, Rtf)
        Else
            MyBase.SaveFile(path, fileType)
        End If
    End Sub

    Public Shadows Sub LoadFile(ByVal path As String, ByVal fileType As RichTextBoxStreamType)
        If OnMono And fileType = RichTextBoxStreamType.RichText Then
            Rtf = IO.File.ReadAllText(path)
        Else
            MyBase.LoadFile(path, fileType)
        End If
    End Sub

    ' "\v text\v0": the text's characters as tag characters, in \u escapes (surrogate pairs).
    Private Shared Function Hide(ByVal rtf As String) As String
        If Not OnMono OrElse rtf Is Nothing Then Return rtf
        Return Regex.Replace(rtf, "\\v(?![a-z0-9]) ?(.*?)\\v0(?![0-9]) ?",
            Function(m As Match)
                Dim sb As New StringBuilder()
                For Each c As Char In Regex.Replace(m.Groups(1).Value, "\\([\\{}])", "$1")
                    If AscW(c) < 128 Then sb.Append("\u-9408?\u" & (AscW(c) - &H2400) & "?") Else sb.Append(c)
                Next
                Return sb.ToString()
            End Function, RegexOptions.Singleline)
    End Function

    ' Mono writes a character above FF as \'XXXX, which RTF readers do not take: those become \u
    ' escapes, and runs of tag characters "\v text\v0 " again.
    Private Shared Function Unhide(ByVal rtf As String) As String
        If Not OnMono OrElse rtf Is Nothing Then Return rtf
        rtf = Regex.Replace(rtf, "\\'([0-9A-F]{4})",
            Function(m As Match)
                Dim code As Integer = Convert.ToInt32(m.Groups(1).Value, 16)
                Return "\u" & If(code > 32767, code - 65536, code) & "?"
            End Function)
        Return Regex.Replace(rtf, "(?:\\u-9408\?\\u-(9[0-2]\d\d)\?)+",
            Function(m As Match)
                Dim sb As New StringBuilder("\v ")
                For Each c As Capture In m.Groups(1).Captures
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
        Return Regex.Replace(text, "(?:\uDB40[\uDC00-\uDC7F])+",
            Function(m As Match)
                Dim sb As New StringBuilder(New String(ChrW(&H200B), m.Length \ 2))
                For i As Integer = 1 To m.Length - 1 Step 2
                    sb.Append(ChrW(AscW(m.Value(i)) - &HDC00))
                Next
                Return sb.ToString()
            End Function)
    End Function
End Class
