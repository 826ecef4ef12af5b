Imports System.Windows.Forms, System.Runtime.InteropServices, System.ComponentModel, System.Drawing, System.Drawing.Design
Public Class PanelEx
   Inherits Panel

   ''' <summary>
   ''' Windows keeps a panel's scroll position within its content, so a VerticalScroll.Value set to
   ''' Maximum shows the end; Mono scrolls as far as the value says, past the content, leaving the
   ''' panel empty. There the position is brought back to the last one that shows content.
   ''' </summary>
   Private Shared ReadOnly vscrollfield As Reflection.FieldInfo = GetType(ScrollableControl).GetField("vscrollbar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

   Public Sub New()
      If vscrollfield IsNot Nothing Then AddHandler CType(vscrollfield.GetValue(Me), ScrollBar).ValueChanged, AddressOf KeepInContent
   End Sub

   Private Sub KeepInContent(ByVal sender As Object, ByVal e As EventArgs)
      Dim bar As ScrollBar = CType(sender, ScrollBar)
      Dim last As Integer = Math.Max(bar.Maximum - bar.LargeChange + 1, 0)
      If bar.Value > last Then bar.Value = last
   End Sub

   Protected Overrides Function ScrollToControl(ByVal activeControl As Control) As Point
      Return AutoScrollPosition
   End Function

End Class
