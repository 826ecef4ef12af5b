''' <summary>
''' Sees the key messages before any control. The keypad's Enter arrives as VK_RETURN like the main
''' Enter key, so KeyDown could never tell them apart; for the terminal box this filter hands it on
''' as Keys.Separator, the code that keyshort.ini stores for "ENTER[NUMPAD]" (see ShortCut), and
''' swallows the original, so a shortcut such as [TRAN] can sit on that key while the main Enter
''' still starts a new line.
''' </summary>
Public Class KeyFilter
    Implements IMessageFilter

    Private Const WM_KEYDOWN As Integer = &H100
    Private Const VK_RETURN As Integer = &HD
    Private Const KF_EXTENDED As Integer = &H1000000
    ''' <summary>
    ''' Mono under X11 marks either Enter as extended and carries the X key code in the scan-code
    ''' byte, where the main Enter is 36 (&amp;H24); on Windows that byte is &amp;H1C for both.
    ''' </summary>
    Private Const X11_RETURN As Integer = &H24

    Private ReadOnly _mainwin As MainWin

    Public Sub New(ByVal mainwin As MainWin)
        _mainwin = mainwin
    End Sub

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If m.Msg <> WM_KEYDOWN OrElse m.WParam.ToInt64() <> VK_RETURN Then Return False
        Dim lparam As Integer = CInt(m.LParam.ToInt64() And &H7FFFFFFF)
        If (lparam And KF_EXTENDED) = 0 OrElse ((lparam >> 16) And &HFF) = X11_RETURN Then Return False
        If m.HWnd <> _mainwin.RichtextboxEx1.Handle Then Return False
        Module1.SendMessageW(m.HWnd, WM_KEYDOWN, Keys.Separator, lparam)
        Return True
    End Function
End Class
