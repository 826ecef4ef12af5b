'GAP: skeleton, to be written
Public Class LocalInfo
    Inherits System.Windows.Forms.Form
End Class
