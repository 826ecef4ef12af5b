''' <summary>
''' The terminal box: a RichTextBox that inserts RTF at a character position, inserts a token with
''' its command hidden behind it, and draws the caret one character wide.
''' </summary>
Public Class RichtextboxEx
    Inherits RichTextBox

    Private Shared ReadOnly OnMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
    Private _contentheight As Integer = -1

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
