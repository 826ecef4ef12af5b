''' <summary>
''' 编辑>字体设置: the terminal's font size and colours, and the two switches, in font.ini [FONT]
''' under the keys that GetFont reads. 确定 writes them, reads them back through GetFont and gives
''' them to the open terminal as the sign-in does (its font, then BK for the colours).
''' </summary>
Public Class fontsetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are WithEvents so that Handles can bind OkButton.Click. New builds every control in
    ''' code, with no designer file.
    ''' </summary>
    Friend WithEvents SizeBox As ComboBox
    Friend WithEvents BackButton As Button
    Friend WithEvents FontButton As Button
    Friend WithEvents CabinAButton As Button
    Friend WithEvents CabinBButton As Button
    Friend WithEvents PnrButton As Button
    Friend WithEvents NoCabinBox As CheckBox
    Friend WithEvents GbkBox As CheckBox
    Friend WithEvents OkButton As Button
    Friend WithEvents CancelButton1 As Button

    Public Sub New()
        Text = "字体设置"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(300, 290)
        SizeBox = New ComboBox With {.Location = New Point(120, 15), .Width = 80}
        SizeBox.Items.AddRange(New Object() {"9", "10", "10.5", "11", "12", "13", "14", "15", "16", "18", "20", "22", "24"})
        Controls.Add(New Label With {.Text = "字体大小", .Location = New Point(20, 19), .AutoSize = True})
        Controls.Add(SizeBox)
        ' Each colour is kept only in its button's BackColor. PickColour changes it there, and
        ' OkButton_Click reads it back. The rows are 30 pixels apart.
        BackButton = ColourRow("背景颜色", 50)
        FontButton = ColourRow("字体颜色", 80)
        CabinAButton = ColourRow("可售舱位颜色", 110)
        CabinBButton = ColourRow("不可售舱位颜色", 140)
        PnrButton = ColourRow("PNR颜色", 170)
        NoCabinBox = New CheckBox With {.Text = "不显示舱位颜色", .Location = New Point(20, 200), .AutoSize = True}
        GbkBox = New CheckBox With {.Text = "允许GBK字符", .Location = New Point(160, 200), .AutoSize = True}
        OkButton = New Button With {.Text = "确定", .Location = New Point(60, 245)}
        ' Its DialogResult of Cancel closes the dialog without writing font.ini. Setting it as
        ' CancelButton does the same for Escape.
        CancelButton1 = New Button With {.Text = "取消", .Location = New Point(165, 245), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {NoCabinBox, GbkBox, OkButton, CancelButton1})
        AcceptButton = OkButton
        CancelButton = CancelButton1
    End Sub

    ''' <summary>A label and the button that shows a colour and changes it.</summary>
    Private Function ColourRow(ByVal name As String, ByVal top As Integer) As Button
        Dim b As New Button With {.Location = New Point(120, top), .Size = New Size(80, 23), .FlatStyle = FlatStyle.Flat}
        AddHandler b.Click, AddressOf PickColour
        Controls.Add(New Label With {.Text = name, .Location = New Point(20, top + 4), .AutoSize = True})
        Controls.Add(b)
        Return b
    End Function

    ''' <summary>
    ''' The five colour buttons share this handler, and sender tells which button was clicked. The
    ''' dialog opens on the button's current colour, and cancelling it leaves that colour unchanged.
    ''' </summary>
    Private Sub PickColour(ByVal sender As Object, ByVal e As EventArgs)
        Using dialog As New ColorDialog With {.Color = CType(sender, Button).BackColor}
            If dialog.ShowDialog(Me) = DialogResult.OK Then CType(sender, Button).BackColor = dialog.Color
        End Using
    End Sub

    ''' <summary>
    ''' GetFont is called first so that the globals hold what font.ini holds. The colours are stored
    ''' as ARGB integers, and Val parses them before FromArgb.
    ''' </summary>
    Private Sub fontsetup_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        GetFont()
        SizeBox.Text = _fontsize
        BackButton.BackColor = Color.FromArgb(Val(_backcolor))
        FontButton.BackColor = Color.FromArgb(Val(_fontcolor))
        CabinAButton.BackColor = Color.FromArgb(Val(_cabinAcolor))
        CabinBButton.BackColor = Color.FromArgb(Val(_cabinBcolor))
        PnrButton.BackColor = Color.FromArgb(Val(_pnrcolor))
        NoCabinBox.Checked = _nocabincolor
        GbkBox.Checked = allowgbk
    End Sub

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        ' Every setting is written as a number. The size passes through Val, so "10.5" stays 10.5
        ' and text that is not a number becomes 0. Colours are written as ToArgb integers and the
        ' switches as 1 or 0.
        With New Cini(Application.StartupPath & "\font.ini")
            .WriteValue("FONT", "FONTSIZE", Val(SizeBox.Text))
            .WriteValue("FONT", "BACKCOLOR", BackButton.BackColor.ToArgb())
            .WriteValue("FONT", "FONTCOLOR", FontButton.BackColor.ToArgb())
            .WriteValue("FONT", "CABINACOLOR", CabinAButton.BackColor.ToArgb())
            .WriteValue("FONT", "CABINBCOLOR", CabinBButton.BackColor.ToArgb())
            .WriteValue("FONT", "PNRCOLOR", PnrButton.BackColor.ToArgb())
            .WriteValue("FONT", "NOCABINCOLOR", If(NoCabinBox.Checked, 1, 0))
            .WriteValue("FONT", "ALLOWGBK", If(GbkBox.Checked, 1, 0))
        End With
        ' The settings are read back so that _fontsize and _backcolor hold what was just written.
        ' If no terminal window is open, only the file changes.
        GetFont()
        If NowMainWin IsNot Nothing Then
            NowMainWin.RichtextboxEx1.Font = New Font(nowfont, CSng(Val(_fontsize)))
            NowMainWin.BK(Color.FromArgb(Val(_backcolor)), NowMainWin.RichtextboxEx1)
        End If
        ' Setting DialogResult tells a ShowDialog caller that the settings were saved.
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
