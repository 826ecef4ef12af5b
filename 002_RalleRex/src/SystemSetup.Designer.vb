<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SystemSetup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SystemSetup))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ConfigView1 = New System.Windows.Forms.ListView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.confignametxt = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.baktxt = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.bindiptxt = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.defaulttxt = New System.Windows.Forms.CheckBox()
        Me.porttxt = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.serveriptxt = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.securitytxt = New System.Windows.Forms.CheckBox()
        Me.remberpasstxt = New System.Windows.Forms.CheckBox()
        Me.rzmodetxt = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.passwordtxt = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.usernametxt = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Csystem = New System.Windows.Forms.RadioButton()
        Me.Bsystem = New System.Windows.Forms.RadioButton()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.nownum = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.endnum = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.beginnum = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblank = New System.Windows.Forms.TextBox()
        Me.tblank = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lptname = New System.Windows.Forms.ComboBox()
        Me.Allprinter = New System.Windows.Forms.ComboBox()
        Me.windowsprint = New System.Windows.Forms.RadioButton()
        Me.lptprint = New System.Windows.Forms.RadioButton()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(1, 1)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(558, 325)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Button4)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.Button2)
        Me.TabPage1.Controls.Add(Me.ConfigView1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(550, 299)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "配置列表"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(229, 258)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "修改"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(128, 258)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "新增"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(336, 258)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "删除"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ConfigView1
        '
        Me.ConfigView1.Location = New System.Drawing.Point(6, 8)
        Me.ConfigView1.Name = "ConfigView1"
        Me.ConfigView1.Size = New System.Drawing.Size(536, 235)
        Me.ConfigView1.TabIndex = 0
        Me.ConfigView1.UseCompatibleStateImageBehavior = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.confignametxt)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.Button3)
        Me.TabPage2.Controls.Add(Me.baktxt)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.bindiptxt)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.defaulttxt)
        Me.TabPage2.Controls.Add(Me.porttxt)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.serveriptxt)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.securitytxt)
        Me.TabPage2.Controls.Add(Me.remberpasstxt)
        Me.TabPage2.Controls.Add(Me.rzmodetxt)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.passwordtxt)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.usernametxt)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(550, 299)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "配置设置"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'confignametxt
        '
        Me.confignametxt.Location = New System.Drawing.Point(99, 163)
        Me.confignametxt.Name = "confignametxt"
        Me.confignametxt.Size = New System.Drawing.Size(100, 21)
        Me.confignametxt.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(30, 166)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(62, 33)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "配置名称(自定义)"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(229, 232)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 1
        Me.Button3.Text = "新增"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'baktxt
        '
        Me.baktxt.Location = New System.Drawing.Point(299, 163)
        Me.baktxt.Name = "baktxt"
        Me.baktxt.Size = New System.Drawing.Size(190, 21)
        Me.baktxt.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(264, 166)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 12)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "备注"
        '
        'bindiptxt
        '
        Me.bindiptxt.Location = New System.Drawing.Point(99, 130)
        Me.bindiptxt.Name = "bindiptxt"
        Me.bindiptxt.Size = New System.Drawing.Size(100, 21)
        Me.bindiptxt.TabIndex = 12
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(30, 133)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 12)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "绑定IP"
        '
        'defaulttxt
        '
        Me.defaulttxt.AutoSize = True
        Me.defaulttxt.Location = New System.Drawing.Point(99, 201)
        Me.defaulttxt.Name = "defaulttxt"
        Me.defaulttxt.Size = New System.Drawing.Size(72, 16)
        Me.defaulttxt.TabIndex = 1
        Me.defaulttxt.Text = "默认连接"
        Me.defaulttxt.UseVisualStyleBackColor = True
        '
        'porttxt
        '
        Me.porttxt.Location = New System.Drawing.Point(299, 94)
        Me.porttxt.Name = "porttxt"
        Me.porttxt.Size = New System.Drawing.Size(100, 21)
        Me.porttxt.TabIndex = 10
        Me.porttxt.Text = "350"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(264, 98)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "端口"
        '
        'serveriptxt
        '
        Me.serveriptxt.Location = New System.Drawing.Point(99, 94)
        Me.serveriptxt.Name = "serveriptxt"
        Me.serveriptxt.Size = New System.Drawing.Size(100, 21)
        Me.serveriptxt.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(30, 98)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "服务器地址"
        '
        'securitytxt
        '
        Me.securitytxt.AutoSize = True
        Me.securitytxt.Location = New System.Drawing.Point(266, 61)
        Me.securitytxt.Name = "securitytxt"
        Me.securitytxt.Size = New System.Drawing.Size(72, 16)
        Me.securitytxt.TabIndex = 6
        Me.securitytxt.Text = "安全传输"
        Me.securitytxt.UseVisualStyleBackColor = True
        '
        'remberpasstxt
        '
        Me.remberpasstxt.AutoSize = True
        Me.remberpasstxt.Location = New System.Drawing.Point(417, 24)
        Me.remberpasstxt.Name = "remberpasstxt"
        Me.remberpasstxt.Size = New System.Drawing.Size(72, 16)
        Me.remberpasstxt.TabIndex = 5
        Me.remberpasstxt.Text = "记住密码"
        Me.remberpasstxt.UseVisualStyleBackColor = True
        '
        'rzmodetxt
        '
        Me.rzmodetxt.FormattingEnabled = True
        Me.rzmodetxt.Items.AddRange(New Object() {"密码认证", "地址认证"})
        Me.rzmodetxt.Location = New System.Drawing.Point(99, 59)
        Me.rzmodetxt.Name = "rzmodetxt"
        Me.rzmodetxt.Size = New System.Drawing.Size(121, 20)
        Me.rzmodetxt.TabIndex = 1
        Me.rzmodetxt.Text = "密码认证"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(30, 63)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "认证模式"
        '
        'passwordtxt
        '
        Me.passwordtxt.Location = New System.Drawing.Point(299, 22)
        Me.passwordtxt.Name = "passwordtxt"
        Me.passwordtxt.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.passwordtxt.Size = New System.Drawing.Size(100, 21)
        Me.passwordtxt.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(264, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "密码"
        '
        'usernametxt
        '
        Me.usernametxt.Location = New System.Drawing.Point(99, 22)
        Me.usernametxt.Name = "usernametxt"
        Me.usernametxt.Size = New System.Drawing.Size(100, 21)
        Me.usernametxt.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "用户名"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.Controls.Add(Me.Button9)
        Me.TabPage3.Controls.Add(Me.Button8)
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(550, 299)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "3in1设置"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Csystem)
        Me.GroupBox5.Controls.Add(Me.Bsystem)
        Me.GroupBox5.Location = New System.Drawing.Point(19, 127)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(200, 30)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "PNR系统选择"
        '
        'Csystem
        '
        Me.Csystem.AutoSize = True
        Me.Csystem.Location = New System.Drawing.Point(136, 10)
        Me.Csystem.Name = "Csystem"
        Me.Csystem.Size = New System.Drawing.Size(53, 16)
        Me.Csystem.TabIndex = 2
        Me.Csystem.TabStop = True
        Me.Csystem.Text = "C系统"
        Me.Csystem.UseVisualStyleBackColor = True
        '
        'Bsystem
        '
        Me.Bsystem.AutoSize = True
        Me.Bsystem.Location = New System.Drawing.Point(77, 9)
        Me.Bsystem.Name = "Bsystem"
        Me.Bsystem.Size = New System.Drawing.Size(53, 16)
        Me.Bsystem.TabIndex = 1
        Me.Bsystem.TabStop = True
        Me.Bsystem.Text = "B系统"
        Me.Bsystem.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(274, 264)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(56, 23)
        Me.Button9.TabIndex = 24
        Me.Button9.Text = "取消"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(203, 264)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(56, 23)
        Me.Button8.TabIndex = 23
        Me.Button8.Text = "确定"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Button7)
        Me.GroupBox4.Controls.Add(Me.CheckBox2)
        Me.GroupBox4.Controls.Add(Me.CheckBox1)
        Me.GroupBox4.Controls.Add(Me.ComboBox4)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.ComboBox3)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Location = New System.Drawing.Point(225, 159)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(309, 90)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "行程单设置"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(160, 60)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(98, 23)
        Me.Button7.TabIndex = 23
        Me.Button7.Text = "代理人信息设置"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(9, 66)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(132, 16)
        Me.CheckBox2.TabIndex = 28
        Me.CheckBox2.Text = "使用本地代理人信息"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(9, 44)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(96, 16)
        Me.CheckBox1.TabIndex = 27
        Me.CheckBox1.Text = "价格信息显示"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'ComboBox4
        '
        Me.ComboBox4.FormattingEnabled = True
        Me.ComboBox4.Items.AddRange(New Object() {"国航", "港航", "澳航", "香港快运", "东航", "标准"})
        Me.ComboBox4.Location = New System.Drawing.Point(210, 21)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(68, 20)
        Me.ComboBox4.TabIndex = 26
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(148, 22)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(53, 12)
        Me.Label18.TabIndex = 25
        Me.Label18.Text = "模版设置"
        '
        'ComboBox3
        '
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Items.AddRange(New Object() {"中文", "繁体", "日文", "英文"})
        Me.ComboBox3.Location = New System.Drawing.Point(72, 20)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(68, 20)
        Me.ComboBox3.TabIndex = 24
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(10, 21)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(53, 12)
        Me.Label17.TabIndex = 23
        Me.Label17.Text = "语言选择"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.nownum)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.endnum)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.beginnum)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Location = New System.Drawing.Point(19, 159)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 90)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "行程单号管理"
        '
        'nownum
        '
        Me.nownum.Location = New System.Drawing.Point(77, 66)
        Me.nownum.Name = "nownum"
        Me.nownum.Size = New System.Drawing.Size(89, 21)
        Me.nownum.TabIndex = 27
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(21, 71)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(53, 12)
        Me.Label16.TabIndex = 26
        Me.Label16.Text = "当前单号"
        '
        'endnum
        '
        Me.endnum.Location = New System.Drawing.Point(77, 39)
        Me.endnum.Name = "endnum"
        Me.endnum.Size = New System.Drawing.Size(89, 21)
        Me.endnum.TabIndex = 25
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(21, 44)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(53, 12)
        Me.Label15.TabIndex = 24
        Me.Label15.Text = "结束单号"
        '
        'beginnum
        '
        Me.beginnum.Location = New System.Drawing.Point(77, 12)
        Me.beginnum.Name = "beginnum"
        Me.beginnum.Size = New System.Drawing.Size(89, 21)
        Me.beginnum.TabIndex = 23
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(21, 17)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(53, 12)
        Me.Label14.TabIndex = 22
        Me.Label14.Text = "开始单号"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button10)
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Controls.Add(Me.TextBox1)
        Me.GroupBox2.Controls.Add(Me.Button5)
        Me.GroupBox2.Controls.Add(Me.TextBox3)
        Me.GroupBox2.Controls.Add(Me.TextBox2)
        Me.GroupBox2.Controls.Add(Me.ListBox1)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Location = New System.Drawing.Point(225, 15)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(309, 138)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "纸张格式(单位:MM)"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(90, 40)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(75, 23)
        Me.Button10.TabIndex = 23
        Me.Button10.Text = "测试打印"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(245, 103)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(56, 23)
        Me.Button6.TabIndex = 22
        Me.Button6.Text = "删除"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(90, 12)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(62, 21)
        Me.TextBox1.TabIndex = 21
        Me.TextBox1.Text = "xcd"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(6, 39)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 23)
        Me.Button5.TabIndex = 16
        Me.Button5.Text = "创建格式"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(255, 12)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(46, 21)
        Me.TextBox3.TabIndex = 20
        Me.TextBox3.Text = "101.5"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(181, 12)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(45, 21)
        Me.TextBox2.TabIndex = 19
        Me.TextBox2.Text = "210"
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 12
        Me.ListBox1.Location = New System.Drawing.Point(6, 69)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(236, 64)
        Me.ListBox1.TabIndex = 17
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(232, 15)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(17, 12)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "高"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(158, 15)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(17, 12)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "宽"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(7, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 12)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "纸张格式名称"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblank)
        Me.GroupBox1.Controls.Add(Me.tblank)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.lptname)
        Me.GroupBox1.Controls.Add(Me.Allprinter)
        Me.GroupBox1.Controls.Add(Me.windowsprint)
        Me.GroupBox1.Controls.Add(Me.lptprint)
        Me.GroupBox1.Location = New System.Drawing.Point(19, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 113)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "打印设置(单位:MM)"
        '
        'lblank
        '
        Me.lblank.Location = New System.Drawing.Point(133, 85)
        Me.lblank.Name = "lblank"
        Me.lblank.Size = New System.Drawing.Size(56, 21)
        Me.lblank.TabIndex = 23
        '
        'tblank
        '
        Me.tblank.Location = New System.Drawing.Point(42, 85)
        Me.tblank.Name = "tblank"
        Me.tblank.Size = New System.Drawing.Size(56, 21)
        Me.tblank.TabIndex = 22
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(104, 88)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 12)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = "左空"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(7, 88)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(29, 12)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "顶空"
        '
        'lptname
        '
        Me.lptname.FormattingEnabled = True
        Me.lptname.Items.AddRange(New Object() {"LPT1:", "LPT2:", "LPT3:"})
        Me.lptname.Location = New System.Drawing.Point(86, 16)
        Me.lptname.Name = "lptname"
        Me.lptname.Size = New System.Drawing.Size(103, 20)
        Me.lptname.TabIndex = 4
        '
        'Allprinter
        '
        Me.Allprinter.FormattingEnabled = True
        Me.Allprinter.Location = New System.Drawing.Point(6, 56)
        Me.Allprinter.Name = "Allprinter"
        Me.Allprinter.Size = New System.Drawing.Size(183, 20)
        Me.Allprinter.TabIndex = 3
        '
        'windowsprint
        '
        Me.windowsprint.AutoSize = True
        Me.windowsprint.Location = New System.Drawing.Point(3, 39)
        Me.windowsprint.Name = "windowsprint"
        Me.windowsprint.Size = New System.Drawing.Size(95, 16)
        Me.windowsprint.TabIndex = 1
        Me.windowsprint.TabStop = True
        Me.windowsprint.Text = "WINDOWS打印:"
        Me.windowsprint.UseVisualStyleBackColor = True
        '
        'lptprint
        '
        Me.lptprint.AutoSize = True
        Me.lptprint.Location = New System.Drawing.Point(3, 17)
        Me.lptprint.Name = "lptprint"
        Me.lptprint.Size = New System.Drawing.Size(77, 16)
        Me.lptprint.TabIndex = 0
        Me.lptprint.TabStop = True
        Me.lptprint.Text = "并口打印:"
        Me.lptprint.UseVisualStyleBackColor = True
        '
        'SystemSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(561, 337)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "SystemSetup"
        Me.Text = "系统设置"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents ConfigView1 As System.Windows.Forms.ListView
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents baktxt As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents bindiptxt As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents defaulttxt As System.Windows.Forms.CheckBox
    Friend WithEvents porttxt As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents serveriptxt As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents securitytxt As System.Windows.Forms.CheckBox
    Friend WithEvents remberpasstxt As System.Windows.Forms.CheckBox
    Friend WithEvents rzmodetxt As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents passwordtxt As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents usernametxt As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents confignametxt As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents windowsprint As System.Windows.Forms.RadioButton
    Friend WithEvents lptprint As System.Windows.Forms.RadioButton
    Friend WithEvents lptname As System.Windows.Forms.ComboBox
    Friend WithEvents Allprinter As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblank As System.Windows.Forms.TextBox
    Friend WithEvents tblank As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents endnum As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents beginnum As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents nownum As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Csystem As System.Windows.Forms.RadioButton
    Friend WithEvents Bsystem As System.Windows.Forms.RadioButton
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
End Class
