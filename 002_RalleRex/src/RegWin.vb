'GAP: skeleton, to be written
Public Class RegWin
    Inherits System.Windows.Forms.Form
End Class
