'GAP: skeleton, to be written
Public Class fontsetup
    Inherits System.Windows.Forms.Form
End Class
