<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OfflinePrint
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ftotal = New System.Windows.Forms.TextBox()
        Me.otax = New System.Windows.Forms.TextBox()
        Me.ftax = New System.Windows.Forms.TextBox()
        Me.atax = New System.Windows.Forms.TextBox()
        Me.fare = New System.Windows.Forms.TextBox()
        Me.offcode = New System.Windows.Forms.TextBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.issueddate = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.issuedby = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.agentcode = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.insurance = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.ctkt = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.ck = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.ftotaltype = New System.Windows.Forms.TextBox()
        Me.otaxfare = New System.Windows.Forms.TextBox()
        Me.ftaxtype = New System.Windows.Forms.TextBox()
        Me.ataxtype = New System.Windows.Forms.TextBox()
        Me.faretype = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.station9 = New System.Windows.Forms.TextBox()
        Me.fromz4 = New System.Windows.Forms.TextBox()
        Me.station8 = New System.Windows.Forms.TextBox()
        Me.fallow3 = New System.Windows.Forms.TextBox()
        Me.vaa3 = New System.Windows.Forms.TextBox()
        Me.vab3 = New System.Windows.Forms.TextBox()
        Me.fbase3 = New System.Windows.Forms.TextBox()
        Me.fdate3 = New System.Windows.Forms.TextBox()
        Me.class3 = New System.Windows.Forms.TextBox()
        Me.flight3 = New System.Windows.Forms.TextBox()
        Me.carrier3 = New System.Windows.Forms.TextBox()
        Me.station7 = New System.Windows.Forms.TextBox()
        Me.fromz3 = New System.Windows.Forms.TextBox()
        Me.station6 = New System.Windows.Forms.TextBox()
        Me.fallow2 = New System.Windows.Forms.TextBox()
        Me.vaa2 = New System.Windows.Forms.TextBox()
        Me.vab2 = New System.Windows.Forms.TextBox()
        Me.fbase2 = New System.Windows.Forms.TextBox()
        Me.fdate2 = New System.Windows.Forms.TextBox()
        Me.class2 = New System.Windows.Forms.TextBox()
        Me.flight2 = New System.Windows.Forms.TextBox()
        Me.carrier2 = New System.Windows.Forms.TextBox()
        Me.station5 = New System.Windows.Forms.TextBox()
        Me.fromz2 = New System.Windows.Forms.TextBox()
        Me.station4 = New System.Windows.Forms.TextBox()
        Me.fallow1 = New System.Windows.Forms.TextBox()
        Me.vaa1 = New System.Windows.Forms.TextBox()
        Me.vab1 = New System.Windows.Forms.TextBox()
        Me.fbase1 = New System.Windows.Forms.TextBox()
        Me.fdate1 = New System.Windows.Forms.TextBox()
        Me.class1 = New System.Windows.Forms.TextBox()
        Me.flight1 = New System.Windows.Forms.TextBox()
        Me.carrier1 = New System.Windows.Forms.TextBox()
        Me.station3 = New System.Windows.Forms.TextBox()
        Me.fromz1 = New System.Windows.Forms.TextBox()
        Me.station2 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.fcinfo = New System.Windows.Forms.TextBox()
        Me.fromc4 = New System.Windows.Forms.TextBox()
        Me.fromc3 = New System.Windows.Forms.TextBox()
        Me.fromc2 = New System.Windows.Forms.TextBox()
        Me.fromc1 = New System.Windows.Forms.TextBox()
        Me.fromc0 = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.pnrno = New System.Windows.Forms.TextBox()
        Me.fallow0 = New System.Windows.Forms.TextBox()
        Me.vaa0 = New System.Windows.Forms.TextBox()
        Me.vab0 = New System.Windows.Forms.TextBox()
        Me.fbase0 = New System.Windows.Forms.TextBox()
        Me.fdate0 = New System.Windows.Forms.TextBox()
        Me.class0 = New System.Windows.Forms.TextBox()
        Me.flight0 = New System.Windows.Forms.TextBox()
        Me.carrier0 = New System.Windows.Forms.TextBox()
        Me.station1 = New System.Windows.Forms.TextBox()
        Me.fromz0 = New System.Windows.Forms.TextBox()
        Me.station0 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ei = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.idno = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.passname = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tkttype = New System.Windows.Forms.ComboBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.rb1 = New System.Windows.Forms.RadioButton()
        Me.rb2 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tnumber = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.ListView1)
        Me.Panel1.Controls.Add(Me.tnumber)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.ftotal)
        Me.Panel1.Controls.Add(Me.otax)
        Me.Panel1.Controls.Add(Me.ftax)
        Me.Panel1.Controls.Add(Me.atax)
        Me.Panel1.Controls.Add(Me.fare)
        Me.Panel1.Controls.Add(Me.offcode)
        Me.Panel1.Controls.Add(Me.Button9)
        Me.Panel1.Controls.Add(Me.Button8)
        Me.Panel1.Controls.Add(Me.issueddate)
        Me.Panel1.Controls.Add(Me.Label34)
        Me.Panel1.Controls.Add(Me.issuedby)
        Me.Panel1.Controls.Add(Me.Label33)
        Me.Panel1.Controls.Add(Me.agentcode)
        Me.Panel1.Controls.Add(Me.Label32)
        Me.Panel1.Controls.Add(Me.insurance)
        Me.Panel1.Controls.Add(Me.Label31)
        Me.Panel1.Controls.Add(Me.ctkt)
        Me.Panel1.Controls.Add(Me.Label30)
        Me.Panel1.Controls.Add(Me.ck)
        Me.Panel1.Controls.Add(Me.Label29)
        Me.Panel1.Controls.Add(Me.Label28)
        Me.Panel1.Controls.Add(Me.ftotaltype)
        Me.Panel1.Controls.Add(Me.otaxfare)
        Me.Panel1.Controls.Add(Me.ftaxtype)
        Me.Panel1.Controls.Add(Me.ataxtype)
        Me.Panel1.Controls.Add(Me.faretype)
        Me.Panel1.Controls.Add(Me.Label27)
        Me.Panel1.Controls.Add(Me.Label26)
        Me.Panel1.Controls.Add(Me.Label25)
        Me.Panel1.Controls.Add(Me.Label24)
        Me.Panel1.Controls.Add(Me.Label23)
        Me.Panel1.Controls.Add(Me.station9)
        Me.Panel1.Controls.Add(Me.fromz4)
        Me.Panel1.Controls.Add(Me.station8)
        Me.Panel1.Controls.Add(Me.fallow3)
        Me.Panel1.Controls.Add(Me.vaa3)
        Me.Panel1.Controls.Add(Me.vab3)
        Me.Panel1.Controls.Add(Me.fbase3)
        Me.Panel1.Controls.Add(Me.fdate3)
        Me.Panel1.Controls.Add(Me.class3)
        Me.Panel1.Controls.Add(Me.flight3)
        Me.Panel1.Controls.Add(Me.carrier3)
        Me.Panel1.Controls.Add(Me.station7)
        Me.Panel1.Controls.Add(Me.fromz3)
        Me.Panel1.Controls.Add(Me.station6)
        Me.Panel1.Controls.Add(Me.fallow2)
        Me.Panel1.Controls.Add(Me.vaa2)
        Me.Panel1.Controls.Add(Me.vab2)
        Me.Panel1.Controls.Add(Me.fbase2)
        Me.Panel1.Controls.Add(Me.fdate2)
        Me.Panel1.Controls.Add(Me.class2)
        Me.Panel1.Controls.Add(Me.flight2)
        Me.Panel1.Controls.Add(Me.carrier2)
        Me.Panel1.Controls.Add(Me.station5)
        Me.Panel1.Controls.Add(Me.fromz2)
        Me.Panel1.Controls.Add(Me.station4)
        Me.Panel1.Controls.Add(Me.fallow1)
        Me.Panel1.Controls.Add(Me.vaa1)
        Me.Panel1.Controls.Add(Me.vab1)
        Me.Panel1.Controls.Add(Me.fbase1)
        Me.Panel1.Controls.Add(Me.fdate1)
        Me.Panel1.Controls.Add(Me.class1)
        Me.Panel1.Controls.Add(Me.flight1)
        Me.Panel1.Controls.Add(Me.carrier1)
        Me.Panel1.Controls.Add(Me.station3)
        Me.Panel1.Controls.Add(Me.fromz1)
        Me.Panel1.Controls.Add(Me.station2)
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.fcinfo)
        Me.Panel1.Controls.Add(Me.fromc4)
        Me.Panel1.Controls.Add(Me.fromc3)
        Me.Panel1.Controls.Add(Me.fromc2)
        Me.Panel1.Controls.Add(Me.fromc1)
        Me.Panel1.Controls.Add(Me.fromc0)
        Me.Panel1.Controls.Add(Me.Label35)
        Me.Panel1.Controls.Add(Me.pnrno)
        Me.Panel1.Controls.Add(Me.fallow0)
        Me.Panel1.Controls.Add(Me.vaa0)
        Me.Panel1.Controls.Add(Me.vab0)
        Me.Panel1.Controls.Add(Me.fbase0)
        Me.Panel1.Controls.Add(Me.fdate0)
        Me.Panel1.Controls.Add(Me.class0)
        Me.Panel1.Controls.Add(Me.flight0)
        Me.Panel1.Controls.Add(Me.carrier0)
        Me.Panel1.Controls.Add(Me.station1)
        Me.Panel1.Controls.Add(Me.fromz0)
        Me.Panel1.Controls.Add(Me.station0)
        Me.Panel1.Controls.Add(Me.Label22)
        Me.Panel1.Controls.Add(Me.Label21)
        Me.Panel1.Controls.Add(Me.Label20)
        Me.Panel1.Controls.Add(Me.Label19)
        Me.Panel1.Controls.Add(Me.Label18)
        Me.Panel1.Controls.Add(Me.Label17)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.ei)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.idno)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.passname)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.tkttype)
        Me.Panel1.Location = New System.Drawing.Point(29, 43)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(602, 374)
        Me.Panel1.TabIndex = 112
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(150, 316)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 211
        Me.Button2.Text = "打印设置"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ftotal
        '
        Me.ftotal.Location = New System.Drawing.Point(491, 215)
        Me.ftotal.Name = "ftotal"
        Me.ftotal.Size = New System.Drawing.Size(69, 21)
        Me.ftotal.TabIndex = 210
        '
        'otax
        '
        Me.otax.Location = New System.Drawing.Point(420, 215)
        Me.otax.Name = "otax"
        Me.otax.Size = New System.Drawing.Size(40, 21)
        Me.otax.TabIndex = 209
        '
        'ftax
        '
        Me.ftax.Location = New System.Drawing.Point(348, 216)
        Me.ftax.Name = "ftax"
        Me.ftax.Size = New System.Drawing.Size(40, 21)
        Me.ftax.TabIndex = 208
        '
        'atax
        '
        Me.atax.Location = New System.Drawing.Point(277, 215)
        Me.atax.Name = "atax"
        Me.atax.Size = New System.Drawing.Size(40, 21)
        Me.atax.TabIndex = 207
        '
        'fare
        '
        Me.fare.Location = New System.Drawing.Point(192, 215)
        Me.fare.Name = "fare"
        Me.fare.Size = New System.Drawing.Size(54, 21)
        Me.fare.TabIndex = 206
        '
        'offcode
        '
        Me.offcode.Location = New System.Drawing.Point(101, 267)
        Me.offcode.Name = "offcode"
        Me.offcode.Size = New System.Drawing.Size(100, 21)
        Me.offcode.TabIndex = 205
        '
        'Button9
        '
        Me.Button9.AutoSize = True
        Me.Button9.Location = New System.Drawing.Point(347, 317)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(75, 23)
        Me.Button9.TabIndex = 204
        Me.Button9.Text = "清空"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.AutoSize = True
        Me.Button8.Location = New System.Drawing.Point(253, 316)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(75, 23)
        Me.Button8.TabIndex = 203
        Me.Button8.Text = "打印"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'issueddate
        '
        Me.issueddate.Location = New System.Drawing.Point(501, 277)
        Me.issueddate.Name = "issueddate"
        Me.issueddate.Size = New System.Drawing.Size(64, 21)
        Me.issueddate.TabIndex = 202
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(440, 283)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(53, 12)
        Me.Label34.TabIndex = 201
        Me.Label34.Text = "填开日期"
        '
        'issuedby
        '
        Me.issuedby.Location = New System.Drawing.Point(265, 278)
        Me.issuedby.Name = "issuedby"
        Me.issuedby.Size = New System.Drawing.Size(164, 21)
        Me.issuedby.TabIndex = 200
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(207, 285)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(53, 12)
        Me.Label33.TabIndex = 199
        Me.Label33.Text = "填开单位"
        '
        'agentcode
        '
        Me.agentcode.Location = New System.Drawing.Point(101, 291)
        Me.agentcode.Name = "agentcode"
        Me.agentcode.Size = New System.Drawing.Size(100, 21)
        Me.agentcode.TabIndex = 198
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(18, 281)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(77, 12)
        Me.Label32.TabIndex = 197
        Me.Label32.Text = "销售单位代号"
        '
        'insurance
        '
        Me.insurance.Location = New System.Drawing.Point(501, 240)
        Me.insurance.Name = "insurance"
        Me.insurance.Size = New System.Drawing.Size(64, 21)
        Me.insurance.TabIndex = 196
        Me.insurance.Text = "XXX"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(452, 244)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(41, 12)
        Me.Label31.TabIndex = 195
        Me.Label31.Text = "保险费"
        '
        'ctkt
        '
        Me.ctkt.Location = New System.Drawing.Point(371, 240)
        Me.ctkt.Name = "ctkt"
        Me.ctkt.Size = New System.Drawing.Size(82, 21)
        Me.ctkt.TabIndex = 194
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(315, 244)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(53, 12)
        Me.Label30.TabIndex = 193
        Me.Label30.Text = "提示信息"
        '
        'ck
        '
        Me.ck.Location = New System.Drawing.Point(254, 240)
        Me.ck.Name = "ck"
        Me.ck.Size = New System.Drawing.Size(51, 21)
        Me.ck.TabIndex = 192
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(208, 244)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(41, 12)
        Me.Label29.TabIndex = 191
        Me.Label29.Text = "验证码"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(18, 244)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(77, 12)
        Me.Label28.TabIndex = 189
        Me.Label28.Text = "电子客票号码"
        '
        'ftotaltype
        '
        Me.ftotaltype.Location = New System.Drawing.Point(466, 215)
        Me.ftotaltype.Name = "ftotaltype"
        Me.ftotaltype.Size = New System.Drawing.Size(27, 21)
        Me.ftotaltype.TabIndex = 188
        '
        'otaxfare
        '
        Me.otaxfare.Location = New System.Drawing.Point(394, 215)
        Me.otaxfare.Name = "otaxfare"
        Me.otaxfare.Size = New System.Drawing.Size(27, 21)
        Me.otaxfare.TabIndex = 187
        '
        'ftaxtype
        '
        Me.ftaxtype.Location = New System.Drawing.Point(321, 215)
        Me.ftaxtype.Name = "ftaxtype"
        Me.ftaxtype.Size = New System.Drawing.Size(27, 21)
        Me.ftaxtype.TabIndex = 186
        '
        'ataxtype
        '
        Me.ataxtype.Location = New System.Drawing.Point(251, 215)
        Me.ataxtype.Name = "ataxtype"
        Me.ataxtype.Size = New System.Drawing.Size(27, 21)
        Me.ataxtype.TabIndex = 185
        '
        'faretype
        '
        Me.faretype.Location = New System.Drawing.Point(167, 215)
        Me.faretype.Name = "faretype"
        Me.faretype.Size = New System.Drawing.Size(27, 21)
        Me.faretype.TabIndex = 184
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(488, 199)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(29, 12)
        Me.Label27.TabIndex = 183
        Me.Label27.Text = "合计"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(405, 198)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(53, 12)
        Me.Label26.TabIndex = 182
        Me.Label26.Text = "其他税费"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(333, 199)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(53, 12)
        Me.Label25.TabIndex = 181
        Me.Label25.Text = "燃油附加"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(260, 200)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(53, 12)
        Me.Label24.TabIndex = 180
        Me.Label24.Text = "机场建设"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(190, 200)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(29, 12)
        Me.Label23.TabIndex = 179
        Me.Label23.Text = "票价"
        '
        'station9
        '
        Me.station9.Location = New System.Drawing.Point(107, 215)
        Me.station9.Name = "station9"
        Me.station9.Size = New System.Drawing.Size(26, 21)
        Me.station9.TabIndex = 178
        '
        'fromz4
        '
        Me.fromz4.Location = New System.Drawing.Point(59, 215)
        Me.fromz4.Name = "fromz4"
        Me.fromz4.Size = New System.Drawing.Size(48, 21)
        Me.fromz4.TabIndex = 177
        '
        'station8
        '
        Me.station8.Location = New System.Drawing.Point(34, 215)
        Me.station8.Name = "station8"
        Me.station8.Size = New System.Drawing.Size(26, 21)
        Me.station8.TabIndex = 176
        '
        'fallow3
        '
        Me.fallow3.Location = New System.Drawing.Point(513, 174)
        Me.fallow3.Name = "fallow3"
        Me.fallow3.Size = New System.Drawing.Size(58, 21)
        Me.fallow3.TabIndex = 175
        '
        'vaa3
        '
        Me.vaa3.Location = New System.Drawing.Point(454, 174)
        Me.vaa3.Name = "vaa3"
        Me.vaa3.Size = New System.Drawing.Size(58, 21)
        Me.vaa3.TabIndex = 174
        '
        'vab3
        '
        Me.vab3.Location = New System.Drawing.Point(381, 174)
        Me.vab3.Name = "vab3"
        Me.vab3.Size = New System.Drawing.Size(72, 21)
        Me.vab3.TabIndex = 173
        '
        'fbase3
        '
        Me.fbase3.Location = New System.Drawing.Point(336, 174)
        Me.fbase3.Name = "fbase3"
        Me.fbase3.Size = New System.Drawing.Size(43, 21)
        Me.fbase3.TabIndex = 172
        '
        'fdate3
        '
        Me.fdate3.Location = New System.Drawing.Point(244, 174)
        Me.fdate3.Name = "fdate3"
        Me.fdate3.Size = New System.Drawing.Size(91, 21)
        Me.fdate3.TabIndex = 171
        '
        'class3
        '
        Me.class3.Location = New System.Drawing.Point(218, 174)
        Me.class3.Name = "class3"
        Me.class3.Size = New System.Drawing.Size(25, 21)
        Me.class3.TabIndex = 170
        '
        'flight3
        '
        Me.flight3.Location = New System.Drawing.Point(171, 174)
        Me.flight3.Name = "flight3"
        Me.flight3.Size = New System.Drawing.Size(52, 21)
        Me.flight3.TabIndex = 169
        '
        'carrier3
        '
        Me.carrier3.Location = New System.Drawing.Point(132, 174)
        Me.carrier3.Name = "carrier3"
        Me.carrier3.Size = New System.Drawing.Size(39, 21)
        Me.carrier3.TabIndex = 168
        '
        'station7
        '
        Me.station7.Location = New System.Drawing.Point(107, 174)
        Me.station7.Name = "station7"
        Me.station7.Size = New System.Drawing.Size(26, 21)
        Me.station7.TabIndex = 167
        '
        'fromz3
        '
        Me.fromz3.Location = New System.Drawing.Point(59, 174)
        Me.fromz3.Name = "fromz3"
        Me.fromz3.Size = New System.Drawing.Size(48, 21)
        Me.fromz3.TabIndex = 166
        '
        'station6
        '
        Me.station6.Location = New System.Drawing.Point(34, 174)
        Me.station6.Name = "station6"
        Me.station6.Size = New System.Drawing.Size(26, 21)
        Me.station6.TabIndex = 165
        '
        'fallow2
        '
        Me.fallow2.Location = New System.Drawing.Point(513, 149)
        Me.fallow2.Name = "fallow2"
        Me.fallow2.Size = New System.Drawing.Size(58, 21)
        Me.fallow2.TabIndex = 164
        '
        'vaa2
        '
        Me.vaa2.Location = New System.Drawing.Point(454, 149)
        Me.vaa2.Name = "vaa2"
        Me.vaa2.Size = New System.Drawing.Size(58, 21)
        Me.vaa2.TabIndex = 163
        '
        'vab2
        '
        Me.vab2.Location = New System.Drawing.Point(381, 149)
        Me.vab2.Name = "vab2"
        Me.vab2.Size = New System.Drawing.Size(72, 21)
        Me.vab2.TabIndex = 162
        '
        'fbase2
        '
        Me.fbase2.Location = New System.Drawing.Point(336, 149)
        Me.fbase2.Name = "fbase2"
        Me.fbase2.Size = New System.Drawing.Size(43, 21)
        Me.fbase2.TabIndex = 161
        '
        'fdate2
        '
        Me.fdate2.Location = New System.Drawing.Point(244, 149)
        Me.fdate2.Name = "fdate2"
        Me.fdate2.Size = New System.Drawing.Size(91, 21)
        Me.fdate2.TabIndex = 160
        '
        'class2
        '
        Me.class2.Location = New System.Drawing.Point(218, 149)
        Me.class2.Name = "class2"
        Me.class2.Size = New System.Drawing.Size(25, 21)
        Me.class2.TabIndex = 159
        '
        'flight2
        '
        Me.flight2.Location = New System.Drawing.Point(171, 149)
        Me.flight2.Name = "flight2"
        Me.flight2.Size = New System.Drawing.Size(52, 21)
        Me.flight2.TabIndex = 158
        '
        'carrier2
        '
        Me.carrier2.Location = New System.Drawing.Point(132, 149)
        Me.carrier2.Name = "carrier2"
        Me.carrier2.Size = New System.Drawing.Size(39, 21)
        Me.carrier2.TabIndex = 157
        '
        'station5
        '
        Me.station5.Location = New System.Drawing.Point(107, 149)
        Me.station5.Name = "station5"
        Me.station5.Size = New System.Drawing.Size(26, 21)
        Me.station5.TabIndex = 156
        '
        'fromz2
        '
        Me.fromz2.Location = New System.Drawing.Point(59, 149)
        Me.fromz2.Name = "fromz2"
        Me.fromz2.Size = New System.Drawing.Size(48, 21)
        Me.fromz2.TabIndex = 155
        '
        'station4
        '
        Me.station4.Location = New System.Drawing.Point(34, 149)
        Me.station4.Name = "station4"
        Me.station4.Size = New System.Drawing.Size(26, 21)
        Me.station4.TabIndex = 154
        '
        'fallow1
        '
        Me.fallow1.Location = New System.Drawing.Point(513, 123)
        Me.fallow1.Name = "fallow1"
        Me.fallow1.Size = New System.Drawing.Size(58, 21)
        Me.fallow1.TabIndex = 153
        '
        'vaa1
        '
        Me.vaa1.Location = New System.Drawing.Point(454, 123)
        Me.vaa1.Name = "vaa1"
        Me.vaa1.Size = New System.Drawing.Size(58, 21)
        Me.vaa1.TabIndex = 152
        '
        'vab1
        '
        Me.vab1.Location = New System.Drawing.Point(381, 123)
        Me.vab1.Name = "vab1"
        Me.vab1.Size = New System.Drawing.Size(72, 21)
        Me.vab1.TabIndex = 151
        '
        'fbase1
        '
        Me.fbase1.Location = New System.Drawing.Point(336, 123)
        Me.fbase1.Name = "fbase1"
        Me.fbase1.Size = New System.Drawing.Size(43, 21)
        Me.fbase1.TabIndex = 150
        '
        'fdate1
        '
        Me.fdate1.Location = New System.Drawing.Point(244, 123)
        Me.fdate1.Name = "fdate1"
        Me.fdate1.Size = New System.Drawing.Size(91, 21)
        Me.fdate1.TabIndex = 149
        '
        'class1
        '
        Me.class1.Location = New System.Drawing.Point(218, 123)
        Me.class1.Name = "class1"
        Me.class1.Size = New System.Drawing.Size(25, 21)
        Me.class1.TabIndex = 148
        '
        'flight1
        '
        Me.flight1.Location = New System.Drawing.Point(171, 123)
        Me.flight1.Name = "flight1"
        Me.flight1.Size = New System.Drawing.Size(52, 21)
        Me.flight1.TabIndex = 147
        '
        'carrier1
        '
        Me.carrier1.Location = New System.Drawing.Point(132, 123)
        Me.carrier1.Name = "carrier1"
        Me.carrier1.Size = New System.Drawing.Size(39, 21)
        Me.carrier1.TabIndex = 146
        '
        'station3
        '
        Me.station3.Location = New System.Drawing.Point(107, 123)
        Me.station3.Name = "station3"
        Me.station3.Size = New System.Drawing.Size(26, 21)
        Me.station3.TabIndex = 145
        '
        'fromz1
        '
        Me.fromz1.Location = New System.Drawing.Point(59, 123)
        Me.fromz1.Name = "fromz1"
        Me.fromz1.Size = New System.Drawing.Size(48, 21)
        Me.fromz1.TabIndex = 144
        '
        'station2
        '
        Me.station2.Location = New System.Drawing.Point(34, 123)
        Me.station2.Name = "station2"
        Me.station2.Size = New System.Drawing.Size(26, 21)
        Me.station2.TabIndex = 143
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(18, 220)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(17, 12)
        Me.Label14.TabIndex = 142
        Me.Label14.Text = "至"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(18, 181)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(17, 12)
        Me.Label13.TabIndex = 141
        Me.Label13.Text = "至"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(18, 156)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(17, 12)
        Me.Label12.TabIndex = 140
        Me.Label12.Text = "至"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(18, 131)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(17, 12)
        Me.Label11.TabIndex = 139
        Me.Label11.Text = "至"
        '
        'fcinfo
        '
        Me.fcinfo.Location = New System.Drawing.Point(249, 11)
        Me.fcinfo.Name = "fcinfo"
        Me.fcinfo.Size = New System.Drawing.Size(48, 21)
        Me.fcinfo.TabIndex = 138
        Me.fcinfo.Visible = False
        '
        'fromc4
        '
        Me.fromc4.Location = New System.Drawing.Point(490, 11)
        Me.fromc4.Name = "fromc4"
        Me.fromc4.Size = New System.Drawing.Size(48, 21)
        Me.fromc4.TabIndex = 137
        Me.fromc4.Visible = False
        '
        'fromc3
        '
        Me.fromc3.Location = New System.Drawing.Point(442, 11)
        Me.fromc3.Name = "fromc3"
        Me.fromc3.Size = New System.Drawing.Size(48, 21)
        Me.fromc3.TabIndex = 136
        Me.fromc3.Visible = False
        '
        'fromc2
        '
        Me.fromc2.Location = New System.Drawing.Point(394, 11)
        Me.fromc2.Name = "fromc2"
        Me.fromc2.Size = New System.Drawing.Size(48, 21)
        Me.fromc2.TabIndex = 135
        Me.fromc2.Visible = False
        '
        'fromc1
        '
        Me.fromc1.Location = New System.Drawing.Point(345, 11)
        Me.fromc1.Name = "fromc1"
        Me.fromc1.Size = New System.Drawing.Size(48, 21)
        Me.fromc1.TabIndex = 134
        Me.fromc1.Visible = False
        '
        'fromc0
        '
        Me.fromc0.Location = New System.Drawing.Point(311, 11)
        Me.fromc0.Name = "fromc0"
        Me.fromc0.Size = New System.Drawing.Size(48, 21)
        Me.fromc0.TabIndex = 133
        Me.fromc0.Visible = False
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(10, 83)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(23, 12)
        Me.Label35.TabIndex = 132
        Me.Label35.Text = "PNR"
        '
        'pnrno
        '
        Me.pnrno.Location = New System.Drawing.Point(34, 76)
        Me.pnrno.Name = "pnrno"
        Me.pnrno.Size = New System.Drawing.Size(65, 21)
        Me.pnrno.TabIndex = 131
        '
        'fallow0
        '
        Me.fallow0.Location = New System.Drawing.Point(513, 99)
        Me.fallow0.Name = "fallow0"
        Me.fallow0.Size = New System.Drawing.Size(58, 21)
        Me.fallow0.TabIndex = 130
        '
        'vaa0
        '
        Me.vaa0.Location = New System.Drawing.Point(454, 99)
        Me.vaa0.Name = "vaa0"
        Me.vaa0.Size = New System.Drawing.Size(58, 21)
        Me.vaa0.TabIndex = 129
        '
        'vab0
        '
        Me.vab0.Location = New System.Drawing.Point(381, 99)
        Me.vab0.Name = "vab0"
        Me.vab0.Size = New System.Drawing.Size(72, 21)
        Me.vab0.TabIndex = 128
        '
        'fbase0
        '
        Me.fbase0.Location = New System.Drawing.Point(336, 99)
        Me.fbase0.Name = "fbase0"
        Me.fbase0.Size = New System.Drawing.Size(43, 21)
        Me.fbase0.TabIndex = 127
        '
        'fdate0
        '
        Me.fdate0.Location = New System.Drawing.Point(244, 99)
        Me.fdate0.Name = "fdate0"
        Me.fdate0.Size = New System.Drawing.Size(91, 21)
        Me.fdate0.TabIndex = 126
        '
        'class0
        '
        Me.class0.Location = New System.Drawing.Point(218, 99)
        Me.class0.Name = "class0"
        Me.class0.Size = New System.Drawing.Size(25, 21)
        Me.class0.TabIndex = 125
        '
        'flight0
        '
        Me.flight0.Location = New System.Drawing.Point(171, 99)
        Me.flight0.Name = "flight0"
        Me.flight0.Size = New System.Drawing.Size(52, 21)
        Me.flight0.TabIndex = 124
        '
        'carrier0
        '
        Me.carrier0.Location = New System.Drawing.Point(132, 99)
        Me.carrier0.Name = "carrier0"
        Me.carrier0.Size = New System.Drawing.Size(39, 21)
        Me.carrier0.TabIndex = 123
        '
        'station1
        '
        Me.station1.Location = New System.Drawing.Point(107, 99)
        Me.station1.Name = "station1"
        Me.station1.Size = New System.Drawing.Size(26, 21)
        Me.station1.TabIndex = 122
        '
        'fromz0
        '
        Me.fromz0.Location = New System.Drawing.Point(59, 99)
        Me.fromz0.Name = "fromz0"
        Me.fromz0.Size = New System.Drawing.Size(48, 21)
        Me.fromz0.TabIndex = 121
        '
        'station0
        '
        Me.station0.Location = New System.Drawing.Point(34, 99)
        Me.station0.Name = "station0"
        Me.station0.Size = New System.Drawing.Size(26, 21)
        Me.station0.TabIndex = 120
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(518, 79)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(53, 12)
        Me.Label22.TabIndex = 119
        Me.Label22.Text = "免费行李"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(459, 79)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(53, 12)
        Me.Label21.TabIndex = 118
        Me.Label21.Text = "截止日期"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(400, 79)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(53, 12)
        Me.Label20.TabIndex = 117
        Me.Label20.Text = "生效日期"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(336, 79)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(53, 12)
        Me.Label19.TabIndex = 116
        Me.Label19.Text = "客票类别"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(265, 79)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(53, 12)
        Me.Label18.TabIndex = 115
        Me.Label18.Text = "日期时间"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(213, 79)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(53, 12)
        Me.Label17.TabIndex = 114
        Me.Label17.Text = "座位等级"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(171, 79)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(41, 12)
        Me.Label16.TabIndex = 113
        Me.Label16.Text = "航班号"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(130, 79)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(41, 12)
        Me.Label15.TabIndex = 112
        Me.Label15.Text = "承运人"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(18, 99)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(17, 12)
        Me.Label10.TabIndex = 111
        Me.Label10.Text = "自"
        '
        'ei
        '
        Me.ei.Location = New System.Drawing.Point(319, 50)
        Me.ei.Name = "ei"
        Me.ei.Size = New System.Drawing.Size(241, 21)
        Me.ei.TabIndex = 110
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(414, 35)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 12)
        Me.Label9.TabIndex = 109
        Me.Label9.Text = "签注"
        '
        'idno
        '
        Me.idno.Location = New System.Drawing.Point(156, 50)
        Me.idno.Name = "idno"
        Me.idno.Size = New System.Drawing.Size(139, 21)
        Me.idno.TabIndex = 108
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(154, 32)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 12)
        Me.Label8.TabIndex = 107
        Me.Label8.Text = "有效身份证号码"
        '
        'passname
        '
        Me.passname.Location = New System.Drawing.Point(9, 50)
        Me.passname.Name = "passname"
        Me.passname.Size = New System.Drawing.Size(124, 21)
        Me.passname.TabIndex = 106
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 35)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 12)
        Me.Label7.TabIndex = 105
        Me.Label7.Text = "旅客姓名"
        '
        'tkttype
        '
        Me.tkttype.FormattingEnabled = True
        Me.tkttype.Items.AddRange(New Object() {"国内", "国际"})
        Me.tkttype.Location = New System.Drawing.Point(9, 11)
        Me.tkttype.Name = "tkttype"
        Me.tkttype.Size = New System.Drawing.Size(62, 20)
        Me.tkttype.TabIndex = 104
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(84, 14)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(123, 21)
        Me.TextBox1.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(341, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(57, 23)
        Me.Button1.TabIndex = 114
        Me.Button1.Text = "提取"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'rb1
        '
        Me.rb1.AutoSize = True
        Me.rb1.Location = New System.Drawing.Point(216, 15)
        Me.rb1.Name = "rb1"
        Me.rb1.Size = New System.Drawing.Size(53, 16)
        Me.rb1.TabIndex = 115
        Me.rb1.Text = "方式1"
        Me.rb1.UseVisualStyleBackColor = True
        '
        'rb2
        '
        Me.rb2.AutoSize = True
        Me.rb2.Checked = True
        Me.rb2.Location = New System.Drawing.Point(277, 15)
        Me.rb2.Name = "rb2"
        Me.rb2.Size = New System.Drawing.Size(53, 16)
        Me.rb2.TabIndex = 116
        Me.rb2.TabStop = True
        Me.rb2.Text = "方式2"
        Me.rb2.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(37, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 117
        Me.Label1.Text = "票号："
        '
        'tnumber
        '
        Me.tnumber.FormattingEnabled = True
        Me.tnumber.Location = New System.Drawing.Point(101, 242)
        Me.tnumber.Name = "tnumber"
        Me.tnumber.Size = New System.Drawing.Size(101, 20)
        Me.tnumber.TabIndex = 212
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(416, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 12)
        Me.Label2.TabIndex = 119
        Me.Label2.Text = "PNR："
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(450, 14)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(58, 21)
        Me.TextBox2.TabIndex = 118
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(521, 12)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(57, 23)
        Me.Button3.TabIndex = 120
        Me.Button3.Text = "提取"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.Location = New System.Drawing.Point(491, 319)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(84, 21)
        Me.ListView1.TabIndex = 121
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.Visible = False
        '
        'OfflinePrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(666, 444)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rb1)
        Me.Controls.Add(Me.rb2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.Name = "OfflinePrint"
        Me.Text = "脱机打印"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ftotal As System.Windows.Forms.TextBox
    Friend WithEvents otax As System.Windows.Forms.TextBox
    Friend WithEvents ftax As System.Windows.Forms.TextBox
    Friend WithEvents atax As System.Windows.Forms.TextBox
    Friend WithEvents fare As System.Windows.Forms.TextBox
    Friend WithEvents offcode As System.Windows.Forms.TextBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents issueddate As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents issuedby As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents agentcode As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents insurance As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents ctkt As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents ck As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents ftotaltype As System.Windows.Forms.TextBox
    Friend WithEvents otaxfare As System.Windows.Forms.TextBox
    Friend WithEvents ftaxtype As System.Windows.Forms.TextBox
    Friend WithEvents ataxtype As System.Windows.Forms.TextBox
    Friend WithEvents faretype As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents station9 As System.Windows.Forms.TextBox
    Friend WithEvents fromz4 As System.Windows.Forms.TextBox
    Friend WithEvents station8 As System.Windows.Forms.TextBox
    Friend WithEvents fallow3 As System.Windows.Forms.TextBox
    Friend WithEvents vaa3 As System.Windows.Forms.TextBox
    Friend WithEvents vab3 As System.Windows.Forms.TextBox
    Friend WithEvents fbase3 As System.Windows.Forms.TextBox
    Friend WithEvents fdate3 As System.Windows.Forms.TextBox
    Friend WithEvents class3 As System.Windows.Forms.TextBox
    Friend WithEvents flight3 As System.Windows.Forms.TextBox
    Friend WithEvents carrier3 As System.Windows.Forms.TextBox
    Friend WithEvents station7 As System.Windows.Forms.TextBox
    Friend WithEvents fromz3 As System.Windows.Forms.TextBox
    Friend WithEvents station6 As System.Windows.Forms.TextBox
    Friend WithEvents fallow2 As System.Windows.Forms.TextBox
    Friend WithEvents vaa2 As System.Windows.Forms.TextBox
    Friend WithEvents vab2 As System.Windows.Forms.TextBox
    Friend WithEvents fbase2 As System.Windows.Forms.TextBox
    Friend WithEvents fdate2 As System.Windows.Forms.TextBox
    Friend WithEvents class2 As System.Windows.Forms.TextBox
    Friend WithEvents flight2 As System.Windows.Forms.TextBox
    Friend WithEvents carrier2 As System.Windows.Forms.TextBox
    Friend WithEvents station5 As System.Windows.Forms.TextBox
    Friend WithEvents fromz2 As System.Windows.Forms.TextBox
    Friend WithEvents station4 As System.Windows.Forms.TextBox
    Friend WithEvents fallow1 As System.Windows.Forms.TextBox
    Friend WithEvents vaa1 As System.Windows.Forms.TextBox
    Friend WithEvents vab1 As System.Windows.Forms.TextBox
    Friend WithEvents fbase1 As System.Windows.Forms.TextBox
    Friend WithEvents fdate1 As System.Windows.Forms.TextBox
    Friend WithEvents class1 As System.Windows.Forms.TextBox
    Friend WithEvents flight1 As System.Windows.Forms.TextBox
    Friend WithEvents carrier1 As System.Windows.Forms.TextBox
    Friend WithEvents station3 As System.Windows.Forms.TextBox
    Friend WithEvents fromz1 As System.Windows.Forms.TextBox
    Friend WithEvents station2 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents fcinfo As System.Windows.Forms.TextBox
    Friend WithEvents fromc4 As System.Windows.Forms.TextBox
    Friend WithEvents fromc3 As System.Windows.Forms.TextBox
    Friend WithEvents fromc2 As System.Windows.Forms.TextBox
    Friend WithEvents fromc1 As System.Windows.Forms.TextBox
    Friend WithEvents fromc0 As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents pnrno As System.Windows.Forms.TextBox
    Friend WithEvents fallow0 As System.Windows.Forms.TextBox
    Friend WithEvents vaa0 As System.Windows.Forms.TextBox
    Friend WithEvents vab0 As System.Windows.Forms.TextBox
    Friend WithEvents fbase0 As System.Windows.Forms.TextBox
    Friend WithEvents fdate0 As System.Windows.Forms.TextBox
    Friend WithEvents class0 As System.Windows.Forms.TextBox
    Friend WithEvents flight0 As System.Windows.Forms.TextBox
    Friend WithEvents carrier0 As System.Windows.Forms.TextBox
    Friend WithEvents station1 As System.Windows.Forms.TextBox
    Friend WithEvents fromz0 As System.Windows.Forms.TextBox
    Friend WithEvents station0 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ei As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents idno As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents passname As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tkttype As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents rb1 As System.Windows.Forms.RadioButton
    Friend WithEvents rb2 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents tnumber As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
End Class
