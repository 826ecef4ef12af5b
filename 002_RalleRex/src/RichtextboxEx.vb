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
    ''' <summary>
    ''' Windows raises ContentsResized whenever the content's height changes, and MainWin sizes the
    ''' box inside its scrolling panel from it; Mono's RichTextBox never raises it, so there the box
    ''' raises it itself after each change of text. The height is measured from the first
    ''' character, as the box may be scrolled.
    ''' </summary>
    Private _contentheight As Integer = -1

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        If Type.GetType("Mono.Runtime") Is Nothing Then Return
        Dim height As Integer = GetPositionFromCharIndex(TextLength).Y - GetPositionFromCharIndex(0).Y + Font.Height
        If height = _contentheight Then Return
        _contentheight = height
        OnContentsResized(New ContentsResizedEventArgs(New Rectangle(Left, Top, Width, height)))
    End Sub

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
