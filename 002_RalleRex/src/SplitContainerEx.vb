''' <summary>
''' A SplitContainer whose splitter carries a button that folds one panel away (收起) toward
''' SplitterFX and opens it again. SplitterShouQi tells and sets whether it is folded; a folded
''' panel keeps SplitterMinvalue pixels. The button shows SplitterButtonBackGround, or
''' SplitterButtonBackGroundHover under the mouse, or an arrow when no image is set.
''' </summary>
Public Class SplitContainerEx
    Inherits SplitContainer

    Private _shouqi As Boolean
    Private _opensize As Integer
    Private _hover As Boolean

    Public Property SplitterFX As splitterFangXiang
    Public Property SplitterMinvalue As Integer
    Public Property SplitterButtonBackGround As Image
    Public Property SplitterButtonBackGroundHover As Image

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        container.Add(Me)
    End Sub

    Public Property SplitterShouQi As Boolean
        Get
            Return _shouqi
        End Get
        Set(ByVal value As Boolean)
            If value = _shouqi Then Return
            _shouqi = value
            If value Then
                ' Folded while the form is still being built (the designer's setting), the panel has
                ' no size of its own to come back to.
                If IsHandleCreated Then _opensize = FoldingSize()
                SetFoldingSize(SplitterMinvalue)
            Else
                ' The panel gets back the size it had before folding; one that was folded from the
                ' start opens to a quarter, as Form1_Resize places the splitter at three quarters.
                If _opensize <= SplitterMinvalue Then _opensize = Length() \ 4
                SetFoldingSize(_opensize)
            End If
            Invalidate()
        End Set
    End Property

    Private Function Length() As Integer
        If Orientation = Orientation.Vertical Then Return Width
        Return Height
    End Function

    ''' <summary>The size of the panel that SplitterFX folds away.</summary>
    Private Function FoldingSize() As Integer
        Select Case SplitterFX
            Case splitterFangXiang.Right, splitterFangXiang.Bottom
                Return Length() - SplitterWidth - SplitterDistance
            Case Else
                Return SplitterDistance
        End Select
    End Function

    Private Sub SetFoldingSize(ByVal size As Integer)
        Dim distance As Integer
        Select Case SplitterFX
            Case splitterFangXiang.Right, splitterFangXiang.Bottom
                distance = Length() - SplitterWidth - size
            Case splitterFangXiang.Left, splitterFangXiang.Up
                distance = size
            Case Else
                Return
        End Select
        distance = Math.Max(Panel1MinSize, Math.Min(distance, Length() - SplitterWidth - Panel2MinSize))
        If distance >= 0 Then SplitterDistance = distance
    End Sub

    Private Function ButtonRectangle() As Rectangle
        Dim r As Rectangle = SplitterRectangle
        If Orientation = Orientation.Vertical Then
            Return New Rectangle(r.X, r.Y + (r.Height - 40) \ 2, r.Width, 40)
        End If
        Return New Rectangle(r.X + (r.Width - 40) \ 2, r.Y, 40, r.Height)
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim b As Rectangle = ButtonRectangle()
        Dim img As Image = If(_hover AndAlso SplitterButtonBackGroundHover IsNot Nothing, SplitterButtonBackGroundHover, SplitterButtonBackGround)
        If img IsNot Nothing Then
            e.Graphics.DrawImage(img, b)
            Return
        End If
        ' The arrow points the way the button moves the splitter.
        Dim toward As ScrollButton
        Select Case SplitterFX
            Case splitterFangXiang.Right : toward = If(_shouqi, ScrollButton.Left, ScrollButton.Right)
            Case splitterFangXiang.Left : toward = If(_shouqi, ScrollButton.Right, ScrollButton.Left)
            Case splitterFangXiang.Up : toward = If(_shouqi, ScrollButton.Down, ScrollButton.Up)
            Case splitterFangXiang.Bottom : toward = If(_shouqi, ScrollButton.Up, ScrollButton.Down)
            Case Else : Return
        End Select
        ControlPaint.DrawScrollButton(e.Graphics, b, toward, If(_hover, ButtonState.Pushed, ButtonState.Flat))
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim hover As Boolean = ButtonRectangle().Contains(e.Location)
        If hover <> _hover Then
            _hover = hover
            Invalidate(ButtonRectangle())
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        If _hover Then
            _hover = False
            Invalidate(ButtonRectangle())
        End If
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        If e.Button = MouseButtons.Left AndAlso ButtonRectangle().Contains(e.Location) Then
            SplitterShouQi = Not SplitterShouQi
        End If
    End Sub
End Class
