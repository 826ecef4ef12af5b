''' <summary>
''' The registration window that getreginfo opens on a mismatch. It shows this machine's code (Uid)
''' and stores the registration code the user enters where getreginfo reads it (writereg /
''' redreg). Storing grants nothing by itself: the next check compares the code.
''' </summary>
Public Class RegWin
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As New Label With {.Text = "机器码:", .Location = New Point(12, 15), .AutoSize = True}
    Friend WithEvents TextBox1 As New TextBox With {.Location = New Point(80, 12), .Width = 260, .ReadOnly = True}
    Friend WithEvents Label2 As New Label With {.Text = "注册码:", .Location = New Point(12, 45), .AutoSize = True}
    Friend WithEvents TextBox2 As New TextBox With {.Location = New Point(80, 42), .Width = 260}
    Friend WithEvents Button1 As New Button With {.Text = "注册", .Location = New Point(184, 75)}
    Friend WithEvents Button2 As New Button With {.Text = "取消", .Location = New Point(265, 75)}

    Public Sub New()
        Text = "注册"
        ClientSize = New Size(355, 110)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        AcceptButton = Button1
        CancelButton = Button2
        Controls.AddRange(New Control() {Label1, TextBox1, Label2, TextBox2, Button1, Button2})
    End Sub

    Private Sub RegWin_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        TextBox1.Text = Uid
        TextBox2.Text = redreg()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        writereg(Trim(TextBox2.Text))
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        Close()
    End Sub
End Class
