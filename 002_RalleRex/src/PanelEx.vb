Imports System.Windows.Forms, System.Runtime.InteropServices, System.ComponentModel, System.Drawing, System.Drawing.Design
Public Class PanelEx
   Inherits Panel

   Protected Overrides Function ScrollToControl(ByVal activeControl As Control) As Point
      Return AutoScrollPosition
   End Function

End Class
