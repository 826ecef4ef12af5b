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
End Class
