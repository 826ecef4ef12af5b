'GAP: skeleton, to be written
Public Class SplitContainerEx
    Inherits SplitContainer

    Public Property SplitterShouQi As Boolean
    Public Property SplitterFX As splitterFangXiang
    Public Property SplitterMinvalue As Integer
    Public Property SplitterButtonBackGround As Image
    Public Property SplitterButtonBackGroundHover As Image

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        container.Add(Me)
    End Sub
End Class
