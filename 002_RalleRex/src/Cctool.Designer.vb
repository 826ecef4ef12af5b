<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cctool
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.whichconfig = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tel = New System.Windows.Forms.TextBox()
        Me.taskendtime = New System.Windows.Forms.DateTimePicker()
        Me.taskstarttime = New System.Windows.Forms.DateTimePicker()
        Me.prePnrno = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.xecmd = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.passenger = New System.Windows.Forms.TextBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.flighttime = New System.Windows.Forms.TextBox()
        Me.flightdate = New System.Windows.Forms.TextBox()
        Me.flightno = New System.Windows.Forms.TextBox()
        Me.des = New System.Windows.Forms.TextBox()
        Me.dep = New System.Windows.Forms.TextBox()
        Me.cabin = New System.Windows.Forms.TextBox()
        Me.freshinterval = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Panel1)
        Me.GroupBox2.Controls.Add(Me.whichconfig)
        Me.GroupBox2.Controls.Add(Me.tel)
        Me.GroupBox2.Controls.Add(Me.taskendtime)
        Me.GroupBox2.Controls.Add(Me.taskstarttime)
        Me.GroupBox2.Controls.Add(Me.prePnrno)
        Me.GroupBox2.Controls.Add(Me.xecmd)
        Me.GroupBox2.Controls.Add(Me.passenger)
        Me.GroupBox2.Controls.Add(Me.flighttime)
        Me.GroupBox2.Controls.Add(Me.flightdate)
        Me.GroupBox2.Controls.Add(Me.flightno)
        Me.GroupBox2.Controls.Add(Me.des)
        Me.GroupBox2.Controls.Add(Me.dep)
        Me.GroupBox2.Controls.Add(Me.cabin)
        Me.GroupBox2.Controls.Add(Me.freshinterval)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Controls.Add(Me.ListBox1)
        Me.GroupBox2.Controls.Add(Me.Button10)
        Me.GroupBox2.Controls.Add(Me.Button9)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Button8)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(580, 220)
        Me.GroupBox2.TabIndex = 36
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "抓位设置(带*项,必填)"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Button5)
        Me.Panel1.Controls.Add(Me.Button4)
        Me.Panel1.Controls.Add(Me.ListView1)
        Me.Panel1.Location = New System.Drawing.Point(123, 14)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(372, 201)
        Me.Panel1.TabIndex = 40
        Me.Panel1.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(119, 12)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "请选择需抓位的航段:"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(200, 169)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 23)
        Me.Button5.TabIndex = 2
        Me.Button5.Text = "取消"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(96, 169)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 1
        Me.Button4.Text = "确定"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(9, 24)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(355, 133)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(84, 192)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(51, 23)
        Me.Button3.TabIndex = 68
        Me.Button3.Text = "分析"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'whichconfig
        '
        Me.whichconfig.FormattingEnabled = True
        Me.whichconfig.Location = New System.Drawing.Point(343, 194)
        Me.whichconfig.Name = "whichconfig"
        Me.whichconfig.Size = New System.Drawing.Size(121, 20)
        Me.whichconfig.TabIndex = 48
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(341, 179)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 67
        Me.Label2.Text = "执行配置"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(225, 179)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 12)
        Me.Label1.TabIndex = 66
        Me.Label1.Text = "手机号(短信通知)"
        '
        'tel
        '
        Me.tel.Location = New System.Drawing.Point(227, 194)
        Me.tel.Name = "tel"
        Me.tel.Size = New System.Drawing.Size(95, 21)
        Me.tel.TabIndex = 47
        '
        'taskendtime
        '
        Me.taskendtime.Location = New System.Drawing.Point(177, 37)
        Me.taskendtime.Name = "taskendtime"
        Me.taskendtime.ShowUpDown = True
        Me.taskendtime.Size = New System.Drawing.Size(147, 21)
        Me.taskendtime.TabIndex = 36
        '
        'taskstarttime
        '
        Me.taskstarttime.Location = New System.Drawing.Point(18, 35)
        Me.taskstarttime.Name = "taskstarttime"
        Me.taskstarttime.ShowUpDown = True
        Me.taskstarttime.Size = New System.Drawing.Size(141, 21)
        Me.taskstarttime.TabIndex = 35
        '
        'prePnrno
        '
        Me.prePnrno.Location = New System.Drawing.Point(18, 193)
        Me.prePnrno.Name = "prePnrno"
        Me.prePnrno.Size = New System.Drawing.Size(60, 21)
        Me.prePnrno.TabIndex = 45
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(16, 178)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(47, 12)
        Me.Label26.TabIndex = 60
        Me.Label26.Text = "已有PNR"
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 12
        Me.ListBox1.Location = New System.Drawing.Point(18, 111)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(452, 64)
        Me.ListBox1.TabIndex = 59
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(501, 122)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(25, 23)
        Me.Button10.TabIndex = 58
        Me.Button10.Text = "-"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(501, 84)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(25, 23)
        Me.Button9.TabIndex = 57
        Me.Button9.Text = "+"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(186, 22)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(59, 12)
        Me.Label19.TabIndex = 56
        Me.Label19.Text = "结束时间*"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(49, 20)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(59, 12)
        Me.Label18.TabIndex = 55
        Me.Label18.Text = "开始时间*"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(139, 179)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(41, 12)
        Me.Label23.TabIndex = 63
        Me.Label23.Text = "额外XE"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(325, 22)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(83, 12)
        Me.Label17.TabIndex = 54
        Me.Label17.Text = "指令间隔(秒)*"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(407, 23)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(155, 12)
        Me.Label15.TabIndex = 52
        Me.Label15.Text = "旅客姓名(多人用逗号隔开)*"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(411, 69)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(35, 12)
        Me.Label14.TabIndex = 51
        Me.Label14.Text = "舱位*"
        '
        'xecmd
        '
        Me.xecmd.Location = New System.Drawing.Point(141, 194)
        Me.xecmd.Name = "xecmd"
        Me.xecmd.Size = New System.Drawing.Size(80, 21)
        Me.xecmd.TabIndex = 46
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(326, 69)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(59, 12)
        Me.Label13.TabIndex = 50
        Me.Label13.Text = "出发时间*"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(239, 69)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(59, 12)
        Me.Label12.TabIndex = 49
        Me.Label12.Text = "出发日期*"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(177, 69)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(47, 12)
        Me.Label11.TabIndex = 48
        Me.Label11.Text = "航班号*"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(96, 69)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(83, 12)
        Me.Label10.TabIndex = 47
        Me.Label10.Text = "目的地三字码*"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(16, 69)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(83, 12)
        Me.Label9.TabIndex = 46
        Me.Label9.Text = "出发地三字码*"
        '
        'passenger
        '
        Me.passenger.Location = New System.Drawing.Point(409, 37)
        Me.passenger.Name = "passenger"
        Me.passenger.Size = New System.Drawing.Size(142, 21)
        Me.passenger.TabIndex = 38
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(483, 190)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(68, 23)
        Me.Button8.TabIndex = 49
        Me.Button8.Text = "添加任务"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'flighttime
        '
        Me.flighttime.Location = New System.Drawing.Point(328, 84)
        Me.flighttime.Name = "flighttime"
        Me.flighttime.Size = New System.Drawing.Size(75, 21)
        Me.flighttime.TabIndex = 43
        '
        'flightdate
        '
        Me.flightdate.Location = New System.Drawing.Point(236, 84)
        Me.flightdate.Name = "flightdate"
        Me.flightdate.Size = New System.Drawing.Size(86, 21)
        Me.flightdate.TabIndex = 42
        Me.flightdate.Tag = "如:2014-01-01"
        '
        'flightno
        '
        Me.flightno.Location = New System.Drawing.Point(169, 84)
        Me.flightno.Name = "flightno"
        Me.flightno.Size = New System.Drawing.Size(61, 21)
        Me.flightno.TabIndex = 41
        '
        'des
        '
        Me.des.Location = New System.Drawing.Point(98, 84)
        Me.des.Name = "des"
        Me.des.Size = New System.Drawing.Size(61, 21)
        Me.des.TabIndex = 40
        '
        'dep
        '
        Me.dep.Location = New System.Drawing.Point(18, 84)
        Me.dep.Name = "dep"
        Me.dep.Size = New System.Drawing.Size(61, 21)
        Me.dep.TabIndex = 39
        '
        'cabin
        '
        Me.cabin.Location = New System.Drawing.Point(409, 84)
        Me.cabin.Name = "cabin"
        Me.cabin.Size = New System.Drawing.Size(61, 21)
        Me.cabin.TabIndex = 44
        '
        'freshinterval
        '
        Me.freshinterval.Location = New System.Drawing.Point(343, 37)
        Me.freshinterval.Name = "freshinterval"
        Me.freshinterval.Size = New System.Drawing.Size(34, 21)
        Me.freshinterval.TabIndex = 37
        Me.freshinterval.Text = "60"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.ListBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 238)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(580, 108)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "任务状态"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(489, 49)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(37, 23)
        Me.Button2.TabIndex = 62
        Me.Button2.Text = "删除"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(489, 20)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(37, 23)
        Me.Button1.TabIndex = 61
        Me.Button1.Text = "暂停"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ListBox2
        '
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.ItemHeight = 12
        Me.ListBox2.Location = New System.Drawing.Point(18, 16)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(452, 76)
        Me.ListBox2.TabIndex = 60
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'Cctool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(604, 358)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.Name = "Cctool"
        Me.Text = "抓位工具"
        Me.TopMost = True
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents prePnrno As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents xecmd As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents passenger As System.Windows.Forms.TextBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents flighttime As System.Windows.Forms.TextBox
    Friend WithEvents flightdate As System.Windows.Forms.TextBox
    Friend WithEvents flightno As System.Windows.Forms.TextBox
    Friend WithEvents des As System.Windows.Forms.TextBox
    Friend WithEvents dep As System.Windows.Forms.TextBox
    Friend WithEvents cabin As System.Windows.Forms.TextBox
    Friend WithEvents freshinterval As System.Windows.Forms.TextBox
    Friend WithEvents taskstarttime As System.Windows.Forms.DateTimePicker
    Friend WithEvents taskendtime As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tel As System.Windows.Forms.TextBox
    Friend WithEvents whichconfig As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
End Class
