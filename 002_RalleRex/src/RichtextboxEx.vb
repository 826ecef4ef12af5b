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
        If documentfield Is Nothing Then
            Me.SelectedRtf = rtf
            Return
        End If
        ' Mono's SelectedRtf keeps a closing line end inside the last line without starting the
        ' next one, so text typed after it is laid out a line too low once that line is edited.
        ' There the content goes in as text, a run of one font and colour at a time.
        Using source As New RichTextBox
            ' Where the RTF names no colour or font, the box's own hold, as when it goes in directly.
            source.ForeColor = ForeColor
            source.Font = Font
            ' Mono writes RTF lines with LF where Windows writes CR LF, so the closing paragraph
            ' mark that the callers take off in the Windows form ("\par" CR LF "}") goes here.
            source.Rtf = rtf.Replace("\par" & vbLf & "}", "}")
            Dim start As Integer = 0
            While start < source.TextLength
                source.Select(start, 1)
                Dim runfont As Font = source.SelectionFont
                Dim runcolor As Color = source.SelectionColor
                Dim finish As Integer = start + 1
                While finish < source.TextLength
                    source.Select(finish, 1)
                    If Not source.SelectionColor.Equals(runcolor) OrElse Not Object.Equals(source.SelectionFont, runfont) Then Exit While
                    finish += 1
                End While
                If runfont IsNot Nothing Then Me.SelectionFont = runfont
                Me.SelectionColor = runcolor
                Me.SelectedText = source.Text.Substring(start, finish - start)
                start = finish
            End While
        End Using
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
    ''' <summary>
    ''' Windows raises ContentsResized whenever the content's height changes, and MainWin sizes the
    ''' box inside its scrolling panel from it; Mono's RichTextBox never raises it, so there the box
    ''' raises it itself after each change of text, with the height of Mono's laid-out text (its
    ''' internal document, which only Mono's text boxes have) and margins.
    ''' </summary>
    Private Shared ReadOnly documentfield As Reflection.FieldInfo = GetType(TextBoxBase).GetField("document", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
    Private _contentheight As Integer = -1

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        If documentfield Is Nothing Then Return
        Dim document As Object = documentfield.GetValue(Me)
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
        Dim height As Integer = CInt(document.GetType().GetProperty("Height", flags).GetValue(document, Nothing)) + 2 * CInt(document.GetType().GetField("top_margin", flags).GetValue(document)) + Me.Height - ClientRectangle.Height + 2
        If height = _contentheight Then Return
        _contentheight = height
        OnContentsResized(New ContentsResizedEventArgs(New Rectangle(Left, Top, Width, height)))
    End Sub

    ''' <summary>
    ''' Windows' ForeColor colours all the text in the box too, so the colour that the sign-in and
    ''' 字体设置 give reaches the text on the screen; Mono's colours only text that comes later, so
    ''' there the text is coloured as well.
    ''' </summary>
    Public Overrides Property ForeColor As Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal value As Color)
            MyBase.ForeColor = value
            If documentfield Is Nothing OrElse TextLength = 0 Then Return
            Dim start As Integer = SelectionStart
            Dim length As Integer = SelectionLength
            SelectAll()
            SelectionColor = value
            Me.Select(start, length)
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
        End Set
    End Property

    Public Sub DrawCaret()
        Dim width As Integer = TextRenderer.MeasureText("W", Me.Font, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding).Width
        CreateCaret(Me.Handle, IntPtr.Zero, width, Me.Font.Height)
        ShowCaret(Me.Handle)
    End Sub
End Class
