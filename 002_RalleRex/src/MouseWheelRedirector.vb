''' <summary>
''' Sends the mouse wheel to an attached scrolling control while the pointer is over it, whatever
''' control has the focus: the terminal box grows with its text inside PanelEx1, so the wheel must
''' scroll the panel rather than the box.
''' </summary>
Public Class MouseWheelRedirector
    Implements IMessageFilter

    Private Const WM_MOUSEWHEEL As Integer = &H20A
    Private Shared ReadOnly _filter As New MouseWheelRedirector
    Private Shared ReadOnly _controls As New List(Of Control)

    Public Shared Sub Attach(ByVal control As Control)
        SyncLock _controls
            If _controls.Contains(control) Then Return
            If _controls.Count = 0 Then Application.AddMessageFilter(_filter)
            _controls.Add(control)
        End SyncLock
    End Sub

    Public Shared Sub Detach(ByVal control As Control)
        SyncLock _controls
            If Not _controls.Remove(control) Then Return
            If _controls.Count = 0 Then Application.RemoveMessageFilter(_filter)
        End SyncLock
    End Sub

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If m.Msg <> WM_MOUSEWHEEL Then Return False
        SyncLock _controls
            For Each c As Control In _controls
                Dim panel As ScrollableControl = TryCast(c, ScrollableControl)
                If panel Is Nothing OrElse Not panel.Visible OrElse Not panel.RectangleToScreen(panel.ClientRectangle).Contains(Control.MousePosition) Then Continue For
                ' The high word of wParam is the wheel distance, 120 per notch, positive away from
                ' the user; a scrolling panel moves by that many pixels, as WinForms' own does.
                Dim delta As Integer = CInt((m.WParam.ToInt64() << 32) >> 48)
                panel.AutoScrollPosition = New Point(-panel.AutoScrollPosition.X, Math.Max(0, -panel.AutoScrollPosition.Y - delta))
                Return True
            Next
        End SyncLock
        Return False
    End Function
End Class
