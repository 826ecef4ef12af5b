<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainWin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWin))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.closeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SplitContainerEx1 = New RalleRex.SplitContainerEx(Me.components)
        Me.PanelEx1 = New RalleRex.PanelEx()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.tiptext = New System.Windows.Forms.TextBox()
        Me.RichtextboxEx1 = New RalleRex.RichtextboxEx()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.rb1 = New System.Windows.Forms.RadioButton()
        Me.rb2 = New System.Windows.Forms.RadioButton()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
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
        Me.tnumber = New System.Windows.Forms.TextBox()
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cal2 = New System.Windows.Forms.TextBox()
        Me.cal1 = New System.Windows.Forms.TextBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.rptcontent = New System.Windows.Forms.TextBox()
        Me.WebBrowser3 = New System.Windows.Forms.WebBrowser()
        Me.WebBrowser2 = New System.Windows.Forms.WebBrowser()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ucnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.exitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.fnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ccToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.smsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.taskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Offline_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.triptranslateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.abToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainerEx1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerEx1.Panel1.SuspendLayout()
        Me.SplitContainerEx1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButton1, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripButton5, Me.ToolStripButton7, Me.ToolStripButton8, Me.ToolStripButton6})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 25)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(689, 39)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSplitButton1.Image = CType(resources.GetObject("ToolStripSplitButton1.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.Size = New System.Drawing.Size(48, 36)
        Me.ToolStripSplitButton1.Text = "连接默认配置"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton1.Text = "断开连接"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton2.Text = "SOE"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton3.Text = "提交指令"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton4.Text = "清屏"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton5.Text = "设置"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton7.Image = CType(resources.GetObject("ToolStripButton7.Image"), System.Drawing.Image)
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton7.Tag = "LCC"
        Me.ToolStripButton7.Text = "LCC"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton8.Image = CType(resources.GetObject("ToolStripButton8.Image"), System.Drawing.Image)
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton8.Text = "ToolStripButton8"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton6.Text = "帮助"
        '
        'TabControl1
        '
        Me.TabControl1.ContextMenuStrip = Me.ContextMenuStrip2
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(0, 63)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = New System.Drawing.Point(3, 3)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(680, 351)
        Me.TabControl1.TabIndex = 2
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.closeToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(101, 26)
        '
        'closeToolStripMenuItem
        '
        Me.closeToolStripMenuItem.Name = "closeToolStripMenuItem"
        Me.closeToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.closeToolStripMenuItem.Text = "关闭"
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.SplitContainerEx1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.TabPage1.Size = New System.Drawing.Size(672, 325)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Eterm 黑屏"
        '
        'SplitContainerEx1
        '
        Me.SplitContainerEx1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainerEx1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SplitContainerEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerEx1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainerEx1.IsSplitterFixed = True
        Me.SplitContainerEx1.Location = New System.Drawing.Point(0, 3)
        Me.SplitContainerEx1.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.SplitContainerEx1.Name = "SplitContainerEx1"
        '
        'SplitContainerEx1.Panel1
        '
        Me.SplitContainerEx1.Panel1.Controls.Add(Me.PanelEx1)
        Me.SplitContainerEx1.Panel1MinSize = 0
        Me.SplitContainerEx1.Panel2MinSize = 0
        Me.SplitContainerEx1.Size = New System.Drawing.Size(669, 319)
        Me.SplitContainerEx1.SplitterButtonBackGround = Nothing
        Me.SplitContainerEx1.SplitterButtonBackGroundHover = Nothing
        Me.SplitContainerEx1.SplitterDistance = 663
        Me.SplitContainerEx1.SplitterFX = RalleRex.splitterFangXiang.Right
        Me.SplitContainerEx1.SplitterMinvalue = 0
        Me.SplitContainerEx1.SplitterShouQi = True
        Me.SplitContainerEx1.SplitterWidth = 6
        Me.SplitContainerEx1.TabIndex = 1
        '
        'PanelEx1
        '
        Me.PanelEx1.AutoScroll = True
        Me.PanelEx1.AutoScrollMargin = New System.Drawing.Size(0, 100)
        Me.PanelEx1.BackColor = System.Drawing.Color.Black
        Me.PanelEx1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.PanelEx1.Controls.Add(Me.ListBox1)
        Me.PanelEx1.Controls.Add(Me.ProgressBar2)
        Me.PanelEx1.Controls.Add(Me.Panel2)
        Me.PanelEx1.Controls.Add(Me.RichtextboxEx1)
        Me.PanelEx1.Cursor = System.Windows.Forms.Cursors.Default
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(661, 317)
        Me.PanelEx1.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(101, 70)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem2.Text = "剪切"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem6.Text = "复制"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(100, 22)
        Me.ToolStripMenuItem7.Text = "粘贴"
        '
        'ListBox1
        '
        Me.ListBox1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ListBox1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 16
        Me.ListBox1.Location = New System.Drawing.Point(38, 122)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(587, 84)
        Me.ListBox1.TabIndex = 7
        Me.ListBox1.Visible = False
        '
        'ProgressBar2
        '
        Me.ProgressBar2.BackColor = System.Drawing.SystemColors.Control
        Me.ProgressBar2.Location = New System.Drawing.Point(186, 90)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(295, 12)
        Me.ProgressBar2.TabIndex = 212
        Me.ProgressBar2.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PictureBox1)
        Me.Panel2.Controls.Add(Me.Button10)
        Me.Panel2.Controls.Add(Me.tiptext)
        Me.Panel2.Location = New System.Drawing.Point(337, 209)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(200, 121)
        Me.Panel2.TabIndex = 213
        Me.Panel2.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.small_load
        Me.PictureBox1.Location = New System.Drawing.Point(76, 26)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 50)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'Button10
        '
        Me.Button10.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button10.Location = New System.Drawing.Point(9, 3)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(49, 24)
        Me.Button10.TabIndex = 1
        Me.Button10.Text = "预订"
        Me.Button10.UseVisualStyleBackColor = False
        Me.Button10.Visible = False
        '
        'tiptext
        '
        Me.tiptext.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.tiptext.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tiptext.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tiptext.Location = New System.Drawing.Point(3, 0)
        Me.tiptext.Multiline = True
        Me.tiptext.Name = "tiptext"
        Me.tiptext.Size = New System.Drawing.Size(200, 121)
        Me.tiptext.TabIndex = 0
        '
        'RichtextboxEx1
        '
        Me.RichtextboxEx1.BackColor = System.Drawing.Color.Black
        Me.RichtextboxEx1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichtextboxEx1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RichtextboxEx1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.RichtextboxEx1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichtextboxEx1.ForeColor = System.Drawing.Color.Lime
        Me.RichtextboxEx1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RichtextboxEx1.Location = New System.Drawing.Point(-1, 0)
        Me.RichtextboxEx1.Name = "RichtextboxEx1"
        Me.RichtextboxEx1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichtextboxEx1.Size = New System.Drawing.Size(645, 416)
        Me.RichtextboxEx1.TabIndex = 3
        Me.RichtextboxEx1.Text = ""
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.WebBrowser1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(672, 325)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "中国航信信息平台"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(3, 3)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(666, 319)
        Me.WebBrowser1.TabIndex = 0
        Me.WebBrowser1.Url = New System.Uri("", System.UriKind.Relative)
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.SplitContainer1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(672, 325)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "3in1插件"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Panel1.Controls.Add(Me.rb1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.rb2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button7)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CheckBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListView1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TextBox2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TextBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ComboBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.AutoScroll = True
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.WebBrowser3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.WebBrowser2)
        Me.SplitContainer1.Size = New System.Drawing.Size(672, 325)
        Me.SplitContainer1.SplitterDistance = 237
        Me.SplitContainer1.TabIndex = 0
        '
        'rb1
        '
        Me.rb1.AutoSize = True
        Me.rb1.Checked = True
        Me.rb1.Location = New System.Drawing.Point(100, 8)
        Me.rb1.Name = "rb1"
        Me.rb1.Size = New System.Drawing.Size(53, 16)
        Me.rb1.TabIndex = 5
        Me.rb1.TabStop = True
        Me.rb1.Text = "方式1"
        Me.rb1.UseVisualStyleBackColor = True
        Me.rb1.Visible = False
        '
        'rb2
        '
        Me.rb2.AutoSize = True
        Me.rb2.Location = New System.Drawing.Point(161, 8)
        Me.rb2.Name = "rb2"
        Me.rb2.Size = New System.Drawing.Size(53, 16)
        Me.rb2.TabIndex = 6
        Me.rb2.Text = "方式2"
        Me.rb2.UseVisualStyleBackColor = True
        Me.rb2.Visible = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.SystemColors.Control
        Me.Button7.Location = New System.Drawing.Point(19, 5)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(75, 23)
        Me.Button7.TabIndex = 5
        Me.Button7.Text = "脱机创建"
        Me.Button7.UseVisualStyleBackColor = False
        Me.Button7.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(159, 161)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox1.TabIndex = 20
        Me.CheckBox1.Text = "所有"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.Control
        Me.Button4.Location = New System.Drawing.Point(161, 128)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(56, 23)
        Me.Button4.TabIndex = 19
        Me.Button4.Text = "修改"
        Me.Button4.UseVisualStyleBackColor = False
        Me.Button4.Visible = False
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(19, 222)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Scrollable = False
        Me.ListView1.Size = New System.Drawing.Size(198, 97)
        Me.ListView1.TabIndex = 18
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "票号列表"
        Me.ColumnHeader1.Width = 200
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Content"
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Location = New System.Drawing.Point(19, 186)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(136, 23)
        Me.Button3.TabIndex = 16
        Me.Button3.Text = "获取SCNY"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(81, 89)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(134, 21)
        Me.TextBox2.TabIndex = 15
        Me.TextBox2.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Label4"
        Me.Label4.Visible = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Location = New System.Drawing.Point(19, 157)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(136, 23)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "打印报销凭证"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Location = New System.Drawing.Point(19, 128)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 23)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "创建报销凭证"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 113)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "当前报销凭证号"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(81, 63)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(134, 21)
        Me.TextBox1.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Pnr或票号:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "功能:"
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"打印国内报销凭证", "打印国际报销凭证", "作废报销凭证", "作废空白报销凭证", "本票", "行程单:电子客票", "行程单:普通", "行程单:PNR"})
        Me.ComboBox1.Location = New System.Drawing.Point(80, 30)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(134, 20)
        Me.ComboBox1.TabIndex = 0
        Me.ComboBox1.Text = "打印国内报销凭证"
        '
        'Panel1
        '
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
        Me.Panel1.Controls.Add(Me.tnumber)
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
        Me.Panel1.Location = New System.Drawing.Point(4808, 12986)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(602, 374)
        Me.Panel1.TabIndex = 111
        Me.Panel1.Visible = False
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
        Me.Button9.Location = New System.Drawing.Point(304, 317)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(75, 23)
        Me.Button9.TabIndex = 204
        Me.Button9.Text = "关闭"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.AutoSize = True
        Me.Button8.Location = New System.Drawing.Point(210, 316)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(75, 23)
        Me.Button8.TabIndex = 203
        Me.Button8.Text = "确定"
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
        'tnumber
        '
        Me.tnumber.Location = New System.Drawing.Point(101, 240)
        Me.tnumber.Name = "tnumber"
        Me.tnumber.Size = New System.Drawing.Size(100, 21)
        Me.tnumber.TabIndex = 190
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cal2)
        Me.GroupBox1.Controls.Add(Me.cal1)
        Me.GroupBox1.Controls.Add(Me.Button6)
        Me.GroupBox1.Controls.Add(Me.Button5)
        Me.GroupBox1.Controls.Add(Me.rptcontent)
        Me.GroupBox1.Location = New System.Drawing.Point(5029, 13196)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(337, 234)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "修改报销凭证"
        Me.GroupBox1.Visible = False
        '
        'cal2
        '
        Me.cal2.Location = New System.Drawing.Point(98, 185)
        Me.cal2.Name = "cal2"
        Me.cal2.Size = New System.Drawing.Size(45, 21)
        Me.cal2.TabIndex = 4
        '
        'cal1
        '
        Me.cal1.Location = New System.Drawing.Point(26, 185)
        Me.cal1.Name = "cal1"
        Me.cal1.Size = New System.Drawing.Size(66, 21)
        Me.cal1.TabIndex = 3
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(202, 205)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(75, 23)
        Me.Button6.TabIndex = 2
        Me.Button6.Text = "取消"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(98, 205)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 23)
        Me.Button5.TabIndex = 1
        Me.Button5.Text = "保存"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'rptcontent
        '
        Me.rptcontent.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.rptcontent.Location = New System.Drawing.Point(26, 20)
        Me.rptcontent.Multiline = True
        Me.rptcontent.Name = "rptcontent"
        Me.rptcontent.Size = New System.Drawing.Size(281, 159)
        Me.rptcontent.TabIndex = 0
        '
        'WebBrowser3
        '
        Me.WebBrowser3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser3.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser3.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser3.Name = "WebBrowser3"
        Me.WebBrowser3.Size = New System.Drawing.Size(5410, 13430)
        Me.WebBrowser3.TabIndex = 1
        '
        'WebBrowser2
        '
        Me.WebBrowser2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser2.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser2.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser2.Name = "WebBrowser2"
        Me.WebBrowser2.Size = New System.Drawing.Size(5410, 13430)
        Me.WebBrowser2.TabIndex = 0
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(117, 422)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(232, 10)
        Me.ProgressBar1.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(41, 420)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 12)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "剩余时间:"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 500
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(371, 420)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "键盘可用"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(534, 420)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox2.TabIndex = 6
        Me.CheckBox2.Text = "显示扣率"
        Me.CheckBox2.UseVisualStyleBackColor = True
        Me.CheckBox2.Visible = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DToolStripMenuItem1, Me.cnToolStripMenuItem, Me.ucnToolStripMenuItem, Me.exitToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(44, 21)
        Me.ToolStripMenuItem1.Text = "系统"
        '
        'DToolStripMenuItem1
        '
        Me.DToolStripMenuItem1.Name = "DToolStripMenuItem1"
        Me.DToolStripMenuItem1.Size = New System.Drawing.Size(140, 22)
        Me.DToolStripMenuItem1.Text = "设置"
        '
        'cnToolStripMenuItem
        '
        Me.cnToolStripMenuItem.Name = "cnToolStripMenuItem"
        Me.cnToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.cnToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.cnToolStripMenuItem.Text = "连接"
        '
        'ucnToolStripMenuItem
        '
        Me.ucnToolStripMenuItem.Name = "ucnToolStripMenuItem"
        Me.ucnToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.ucnToolStripMenuItem.Text = "断开连接"
        '
        'exitToolStripMenuItem
        '
        Me.exitToolStripMenuItem.Name = "exitToolStripMenuItem"
        Me.exitToolStripMenuItem.Size = New System.Drawing.Size(140, 22)
        Me.exitToolStripMenuItem.Text = "退出"
        '
        'DToolStripMenuItem
        '
        Me.DToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.fnToolStripMenuItem})
        Me.DToolStripMenuItem.Name = "DToolStripMenuItem"
        Me.DToolStripMenuItem.Size = New System.Drawing.Size(44, 21)
        Me.DToolStripMenuItem.Text = "编辑"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem3.Text = "快捷键"
        '
        'fnToolStripMenuItem
        '
        Me.fnToolStripMenuItem.Name = "fnToolStripMenuItem"
        Me.fnToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.fnToolStripMenuItem.Text = "字体设置"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ccToolStripMenuItem, Me.smsToolStripMenuItem, Me.taskToolStripMenuItem, Me.Offline_ToolStripMenuItem, Me.triptranslateToolStripMenuItem})
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(44, 21)
        Me.ToolStripMenuItem5.Text = "工具"
        '
        'ccToolStripMenuItem
        '
        Me.ccToolStripMenuItem.Name = "ccToolStripMenuItem"
        Me.ccToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.ccToolStripMenuItem.Text = "抓位子"
        '
        'smsToolStripMenuItem
        '
        Me.smsToolStripMenuItem.Name = "smsToolStripMenuItem"
        Me.smsToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.smsToolStripMenuItem.Text = "发短信"
        '
        'taskToolStripMenuItem
        '
        Me.taskToolStripMenuItem.Name = "taskToolStripMenuItem"
        Me.taskToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.taskToolStripMenuItem.Text = "指令任务"
        '
        'Offline_ToolStripMenuItem
        '
        Me.Offline_ToolStripMenuItem.Name = "Offline_ToolStripMenuItem"
        Me.Offline_ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.Offline_ToolStripMenuItem.Text = "凭证打印"
        '
        'triptranslateToolStripMenuItem
        '
        Me.triptranslateToolStripMenuItem.Name = "triptranslateToolStripMenuItem"
        Me.triptranslateToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.triptranslateToolStripMenuItem.Text = "行程翻译"
        '
        'CToolStripMenuItem
        '
        Me.CToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.abToolStripMenuItem})
        Me.CToolStripMenuItem.Name = "CToolStripMenuItem"
        Me.CToolStripMenuItem.Size = New System.Drawing.Size(44, 21)
        Me.CToolStripMenuItem.Text = "帮助"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItem4.Text = "使用帮助"
        '
        'abToolStripMenuItem
        '
        Me.abToolStripMenuItem.Name = "abToolStripMenuItem"
        Me.abToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.abToolStripMenuItem.Text = "关于GarmeTo"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.DToolStripMenuItem, Me.ToolStripMenuItem5, Me.CToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(689, 25)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(456, 420)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox3.TabIndex = 7
        Me.CheckBox3.Text = "指令提示"
        Me.CheckBox3.UseVisualStyleBackColor = True
        Me.CheckBox3.Visible = False
        '
        'MainWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(689, 445)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "MainWin"
        Me.Text = "GarmeTo Client"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainerEx1.Panel1.ResumeLayout(False)
        CType(Me.SplitContainerEx1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerEx1.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WebBrowser2 As System.Windows.Forms.WebBrowser
    Friend WithEvents closeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
End Class
