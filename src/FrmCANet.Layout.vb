Partial Public Class FrmCANet
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.labDevice = New System.Windows.Forms.Label()
        Me.btnDownApp = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.btnDownLoad = New System.Windows.Forms.Button()
        Me.btnUpLoad = New System.Windows.Forms.Button()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.labTest = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.PanelModbus = New System.Windows.Forms.Panel()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.gpbFilter_V3 = New System.Windows.Forms.GroupBox()
        Me.labFilter = New System.Windows.Forms.Label()
        Me.labNum = New System.Windows.Forms.Label()
        Me.panelFilter_V3 = New System.Windows.Forms.Panel()
        Me.labFilterCH = New System.Windows.Forms.Label()
        Me.btnDelFilter_V3 = New System.Windows.Forms.Button()
        Me.btnAddFilter_V3 = New System.Windows.Forms.Button()
        Me.lvFilter_V3 = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txtStopID_V3 = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.cmbFilterMode_V3 = New System.Windows.Forms.ComboBox()
        Me.txtStartID_V3 = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.panelComm = New System.Windows.Forms.Panel()
        Me.labCaption = New System.Windows.Forms.Label()
        Me.txtComEdit = New System.Windows.Forms.TextBox()
        Me.labComName = New System.Windows.Forms.Label()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PanelModbusTop = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.ListViewComm = New System.Windows.Forms.ListView()
        Me.Items = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Value = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ListViewCan2 = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ListViewCan1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.labItems = New System.Windows.Forms.Label()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.PanelModbusLeft = New System.Windows.Forms.Panel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TreeViewDevices = New System.Windows.Forms.TreeView()
        Me.PanelFirst = New System.Windows.Forms.Panel()
        Me.TimerStatus = New System.Windows.Forms.Timer(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.PanelDownPro = New System.Windows.Forms.Panel()
        Me.btnOpenFile = New System.Windows.Forms.Button()
        Me.labProcess = New System.Windows.Forms.Label()
        Me.labSn = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.PanelModbus.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.gpbFilter_V3.SuspendLayout()
        Me.panelFilter_V3.SuspendLayout()
        Me.panelComm.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        Me.PanelModbusTop.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.PanelModbusLeft.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.PanelDownPro.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.PaleTurquoise
        Me.Panel1.Controls.Add(Me.labDevice)
        Me.Panel1.Controls.Add(Me.btnDownApp)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.btnSaveAs)
        Me.Panel1.Controls.Add(Me.btnOpen)
        Me.Panel1.Controls.Add(Me.Panel9)
        Me.Panel1.Controls.Add(Me.btnDownLoad)
        Me.Panel1.Controls.Add(Me.btnUpLoad)
        Me.Panel1.Controls.Add(Me.Panel10)
        Me.Panel1.Controls.Add(Me.btnConnect)
        Me.Panel1.Controls.Add(Me.Panel8)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(923, 72)
        Me.Panel1.TabIndex = 17
        '
        'labDevice
        '
        Me.labDevice.AutoSize = True
        Me.labDevice.Location = New System.Drawing.Point(623, 22)
        Me.labDevice.Name = "labDevice"
        Me.labDevice.Size = New System.Drawing.Size(41, 12)
        Me.labDevice.TabIndex = 43
        Me.labDevice.Text = "CANNet"
        '
        'btnDownApp
        '
        Me.btnDownApp.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnDownApp.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDownApp.Enabled = False
        Me.btnDownApp.Location = New System.Drawing.Point(458, 10)
        Me.btnDownApp.Name = "btnDownApp"
        Me.btnDownApp.Size = New System.Drawing.Size(89, 54)
        Me.btnDownApp.TabIndex = 42
        Me.btnDownApp.Text = "升级固件 UpDate App"
        Me.btnDownApp.UseVisualStyleBackColor = False
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Transparent
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel5.Location = New System.Drawing.Point(436, 10)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(22, 54)
        Me.Panel5.TabIndex = 41
        '
        'btnSaveAs
        '
        Me.btnSaveAs.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnSaveAs.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnSaveAs.Enabled = False
        Me.btnSaveAs.Location = New System.Drawing.Point(348, 10)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(88, 54)
        Me.btnSaveAs.TabIndex = 33
        Me.btnSaveAs.Text = "保存参数文件 SaveAs"
        Me.btnSaveAs.UseVisualStyleBackColor = False
        '
        'btnOpen
        '
        Me.btnOpen.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnOpen.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnOpen.Enabled = False
        Me.btnOpen.Location = New System.Drawing.Point(260, 10)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(88, 54)
        Me.btnOpen.TabIndex = 32
        Me.btnOpen.Text = "打开参数文件 Open"
        Me.btnOpen.UseVisualStyleBackColor = False
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.Transparent
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel9.Location = New System.Drawing.Point(250, 10)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(10, 54)
        Me.Panel9.TabIndex = 31
        '
        'btnDownLoad
        '
        Me.btnDownLoad.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnDownLoad.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnDownLoad.Enabled = False
        Me.btnDownLoad.Location = New System.Drawing.Point(170, 10)
        Me.btnDownLoad.Name = "btnDownLoad"
        Me.btnDownLoad.Size = New System.Drawing.Size(80, 54)
        Me.btnDownLoad.TabIndex = 30
        Me.btnDownLoad.Text = "下载参数 DownLoad"
        Me.btnDownLoad.UseVisualStyleBackColor = False
        '
        'btnUpLoad
        '
        Me.btnUpLoad.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnUpLoad.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnUpLoad.Enabled = False
        Me.btnUpLoad.Location = New System.Drawing.Point(92, 10)
        Me.btnUpLoad.Name = "btnUpLoad"
        Me.btnUpLoad.Size = New System.Drawing.Size(78, 54)
        Me.btnUpLoad.TabIndex = 29
        Me.btnUpLoad.Text = "读参数 UpLoad"
        Me.btnUpLoad.UseVisualStyleBackColor = False
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.Transparent
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10.Location = New System.Drawing.Point(82, 10)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(10, 54)
        Me.Panel10.TabIndex = 28
        '
        'btnConnect
        '
        Me.btnConnect.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnConnect.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnConnect.Location = New System.Drawing.Point(10, 10)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(72, 54)
        Me.btnConnect.TabIndex = 27
        Me.btnConnect.Text = "连接设备 Connect"
        Me.btnConnect.UseVisualStyleBackColor = False
        '
        'Panel8
        '
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel8.Location = New System.Drawing.Point(10, 64)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(913, 8)
        Me.Panel8.TabIndex = 2
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(10, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(913, 10)
        Me.Panel3.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(10, 72)
        Me.Panel2.TabIndex = 0
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(272, 101)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(75, 23)
        Me.Button6.TabIndex = 39
        Me.Button6.Text = "Button6"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(261, 57)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 23)
        Me.Button5.TabIndex = 38
        Me.Button5.Text = "Button5"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(69, 78)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 37
        Me.Button4.Text = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(152, 52)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 36
        Me.Button3.Text = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'labTest
        '
        Me.labTest.AutoSize = True
        Me.labTest.Location = New System.Drawing.Point(215, 14)
        Me.labTest.Name = "labTest"
        Me.labTest.Size = New System.Drawing.Size(47, 12)
        Me.labTest.TabIndex = 35
        Me.labTest.Text = "Label15"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(69, 49)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 34
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'PanelModbus
        '
        Me.PanelModbus.Controls.Add(Me.Splitter2)
        Me.PanelModbus.Controls.Add(Me.Panel7)
        Me.PanelModbus.Controls.Add(Me.PanelModbusTop)
        Me.PanelModbus.Controls.Add(Me.Splitter1)
        Me.PanelModbus.Controls.Add(Me.PanelModbusLeft)
        Me.PanelModbus.Location = New System.Drawing.Point(10, 81)
        Me.PanelModbus.Name = "PanelModbus"
        Me.PanelModbus.Size = New System.Drawing.Size(901, 539)
        Me.PanelModbus.TabIndex = 26
        Me.PanelModbus.Visible = False
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.SystemColors.Highlight
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(219, 248)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(682, 10)
        Me.Splitter2.TabIndex = 25
        Me.Splitter2.TabStop = False
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.SystemColors.HighlightText
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel7.Controls.Add(Me.gpbFilter_V3)
        Me.Panel7.Controls.Add(Me.panelComm)
        Me.Panel7.Controls.Add(Me.StatusStrip2)
        Me.Panel7.Location = New System.Drawing.Point(240, 264)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(641, 272)
        Me.Panel7.TabIndex = 22
        '
        'gpbFilter_V3
        '
        Me.gpbFilter_V3.Controls.Add(Me.labFilter)
        Me.gpbFilter_V3.Controls.Add(Me.labNum)
        Me.gpbFilter_V3.Controls.Add(Me.panelFilter_V3)
        Me.gpbFilter_V3.Location = New System.Drawing.Point(68, 17)
        Me.gpbFilter_V3.Name = "gpbFilter_V3"
        Me.gpbFilter_V3.Size = New System.Drawing.Size(633, 248)
        Me.gpbFilter_V3.TabIndex = 26
        Me.gpbFilter_V3.TabStop = False
        Me.gpbFilter_V3.Visible = False
        '
        'labFilter
        '
        Me.labFilter.AutoSize = True
        Me.labFilter.Location = New System.Drawing.Point(51, 25)
        Me.labFilter.Name = "labFilter"
        Me.labFilter.Size = New System.Drawing.Size(35, 12)
        Me.labFilter.TabIndex = 27
        Me.labFilter.Text = "Group"
        '
        'labNum
        '
        Me.labNum.AutoSize = True
        Me.labNum.Location = New System.Drawing.Point(18, 25)
        Me.labNum.Name = "labNum"
        Me.labNum.Size = New System.Drawing.Size(11, 12)
        Me.labNum.TabIndex = 25
        Me.labNum.Text = "0"
        '
        'panelFilter_V3
        '
        Me.panelFilter_V3.Controls.Add(Me.labFilterCH)
        Me.panelFilter_V3.Controls.Add(Me.btnDelFilter_V3)
        Me.panelFilter_V3.Controls.Add(Me.btnAddFilter_V3)
        Me.panelFilter_V3.Controls.Add(Me.lvFilter_V3)
        Me.panelFilter_V3.Controls.Add(Me.Label45)
        Me.panelFilter_V3.Controls.Add(Me.txtStopID_V3)
        Me.panelFilter_V3.Controls.Add(Me.Label46)
        Me.panelFilter_V3.Controls.Add(Me.cmbFilterMode_V3)
        Me.panelFilter_V3.Controls.Add(Me.txtStartID_V3)
        Me.panelFilter_V3.Controls.Add(Me.Label47)
        Me.panelFilter_V3.Location = New System.Drawing.Point(6, 43)
        Me.panelFilter_V3.Name = "panelFilter_V3"
        Me.panelFilter_V3.Size = New System.Drawing.Size(620, 226)
        Me.panelFilter_V3.TabIndex = 24
        '
        'labFilterCH
        '
        Me.labFilterCH.AutoSize = True
        Me.labFilterCH.Location = New System.Drawing.Point(490, 180)
        Me.labFilterCH.Name = "labFilterCH"
        Me.labFilterCH.Size = New System.Drawing.Size(11, 12)
        Me.labFilterCH.TabIndex = 24
        Me.labFilterCH.Text = "0"
        Me.labFilterCH.Visible = False
        '
        'btnDelFilter_V3
        '
        Me.btnDelFilter_V3.Location = New System.Drawing.Point(540, 106)
        Me.btnDelFilter_V3.Name = "btnDelFilter_V3"
        Me.btnDelFilter_V3.Size = New System.Drawing.Size(63, 29)
        Me.btnDelFilter_V3.TabIndex = 23
        Me.btnDelFilter_V3.Text = "删除Del"
        Me.btnDelFilter_V3.UseVisualStyleBackColor = True
        '
        'btnAddFilter_V3
        '
        Me.btnAddFilter_V3.Location = New System.Drawing.Point(457, 106)
        Me.btnAddFilter_V3.Name = "btnAddFilter_V3"
        Me.btnAddFilter_V3.Size = New System.Drawing.Size(63, 29)
        Me.btnAddFilter_V3.TabIndex = 22
        Me.btnAddFilter_V3.Text = "添加Add"
        Me.btnAddFilter_V3.UseVisualStyleBackColor = True
        '
        'lvFilter_V3
        '
        Me.lvFilter_V3.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7})
        Me.lvFilter_V3.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lvFilter_V3.FullRowSelect = True
        Me.lvFilter_V3.GridLines = True
        Me.lvFilter_V3.Location = New System.Drawing.Point(3, 1)
        Me.lvFilter_V3.Name = "lvFilter_V3"
        Me.lvFilter_V3.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lvFilter_V3.Size = New System.Drawing.Size(425, 222)
        Me.lvFilter_V3.TabIndex = 21
        Me.lvFilter_V3.UseCompatibleStateImageBehavior = False
        Me.lvFilter_V3.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "模式mode"
        Me.ColumnHeader5.Width = 100
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "起始帧Start ID(HEX)"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader6.Width = 150
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "结束帧End ID(HEX)"
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader7.Width = 150
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(440, 75)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(101, 12)
        Me.Label45.TabIndex = 19
        Me.Label45.Text = "结束End ID:   0x"
        '
        'txtStopID_V3
        '
        Me.txtStopID_V3.Location = New System.Drawing.Point(547, 72)
        Me.txtStopID_V3.Name = "txtStopID_V3"
        Me.txtStopID_V3.Size = New System.Drawing.Size(62, 21)
        Me.txtStopID_V3.TabIndex = 20
        Me.txtStopID_V3.Text = "00000000"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(440, 50)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(101, 12)
        Me.Label46.TabIndex = 17
        Me.Label46.Text = "起始Start ID: 0x"
        '
        'cmbFilterMode_V3
        '
        Me.cmbFilterMode_V3.FormattingEnabled = True
        Me.cmbFilterMode_V3.Items.AddRange(New Object() {"Standard", "Extend"})
        Me.cmbFilterMode_V3.Location = New System.Drawing.Point(508, 19)
        Me.cmbFilterMode_V3.Name = "cmbFilterMode_V3"
        Me.cmbFilterMode_V3.Size = New System.Drawing.Size(103, 20)
        Me.cmbFilterMode_V3.TabIndex = 19
        Me.cmbFilterMode_V3.Text = "Standard"
        '
        'txtStartID_V3
        '
        Me.txtStartID_V3.Location = New System.Drawing.Point(546, 45)
        Me.txtStartID_V3.Name = "txtStartID_V3"
        Me.txtStartID_V3.Size = New System.Drawing.Size(62, 21)
        Me.txtStartID_V3.TabIndex = 18
        Me.txtStartID_V3.Text = "00000000"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(441, 23)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(59, 12)
        Me.Label47.TabIndex = 18
        Me.Label47.Text = "模式Mode:"
        '
        'panelComm
        '
        Me.panelComm.Controls.Add(Me.labCaption)
        Me.panelComm.Controls.Add(Me.txtComEdit)
        Me.panelComm.Controls.Add(Me.labComName)
        Me.panelComm.Location = New System.Drawing.Point(105, 14)
        Me.panelComm.Name = "panelComm"
        Me.panelComm.Size = New System.Drawing.Size(538, 192)
        Me.panelComm.TabIndex = 1
        Me.panelComm.Visible = False
        '
        'labCaption
        '
        Me.labCaption.AutoSize = True
        Me.labCaption.Location = New System.Drawing.Point(24, 90)
        Me.labCaption.Name = "labCaption"
        Me.labCaption.Size = New System.Drawing.Size(257, 48)
        Me.labCaption.TabIndex = 2
        Me.labCaption.Text = "---                " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                " &
        "             " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                " &
        "                " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                " &
        "                          "
        '
        'txtComEdit
        '
        Me.txtComEdit.Location = New System.Drawing.Point(105, 51)
        Me.txtComEdit.Name = "txtComEdit"
        Me.txtComEdit.Size = New System.Drawing.Size(124, 21)
        Me.txtComEdit.TabIndex = 1
        '
        'labComName
        '
        Me.labComName.AutoSize = True
        Me.labComName.Location = New System.Drawing.Point(24, 54)
        Me.labComName.Name = "labComName"
        Me.labComName.Size = New System.Drawing.Size(23, 12)
        Me.labComName.TabIndex = 0
        Me.labComName.Text = "---"
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 246)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(637, 22)
        Me.StatusStrip2.TabIndex = 4
        Me.StatusStrip2.Text = "StatusStrip2"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(215, 17)
        Me.ToolStripStatusLabel1.Text = "示例公司   www.devicemaker.example"
        '
        'PanelModbusTop
        '
        Me.PanelModbusTop.Controls.Add(Me.Panel12)
        Me.PanelModbusTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelModbusTop.Location = New System.Drawing.Point(219, 0)
        Me.PanelModbusTop.Name = "PanelModbusTop"
        Me.PanelModbusTop.Size = New System.Drawing.Size(682, 248)
        Me.PanelModbusTop.TabIndex = 21
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.SystemColors.HighlightText
        Me.Panel12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel12.Controls.Add(Me.ListViewComm)
        Me.Panel12.Controls.Add(Me.ListViewCan2)
        Me.Panel12.Controls.Add(Me.ListViewCan1)
        Me.Panel12.Controls.Add(Me.Panel11)
        Me.Panel12.Location = New System.Drawing.Point(41, 16)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(578, 226)
        Me.Panel12.TabIndex = 4
        '
        'ListViewComm
        '
        Me.ListViewComm.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Items, Me.Value})
        Me.ListViewComm.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListViewComm.FullRowSelect = True
        Me.ListViewComm.GridLines = True
        Me.ListViewComm.Location = New System.Drawing.Point(213, 31)
        Me.ListViewComm.Name = "ListViewComm"
        Me.ListViewComm.Size = New System.Drawing.Size(249, 116)
        Me.ListViewComm.TabIndex = 5
        Me.ListViewComm.UseCompatibleStateImageBehavior = False
        Me.ListViewComm.View = System.Windows.Forms.View.Details
        Me.ListViewComm.Visible = False
        '
        'Items
        '
        Me.Items.Text = "Items"
        Me.Items.Width = 100
        '
        'Value
        '
        Me.Value.Text = "Value"
        Me.Value.Width = 200
        '
        'ListViewCan2
        '
        Me.ListViewCan2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListViewCan2.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListViewCan2.FullRowSelect = True
        Me.ListViewCan2.GridLines = True
        Me.ListViewCan2.Location = New System.Drawing.Point(82, 53)
        Me.ListViewCan2.Name = "ListViewCan2"
        Me.ListViewCan2.Size = New System.Drawing.Size(249, 116)
        Me.ListViewCan2.TabIndex = 9
        Me.ListViewCan2.UseCompatibleStateImageBehavior = False
        Me.ListViewCan2.View = System.Windows.Forms.View.Details
        Me.ListViewCan2.Visible = False
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Items"
        Me.ColumnHeader3.Width = 100
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Value"
        Me.ColumnHeader4.Width = 200
        '
        'ListViewCan1
        '
        Me.ListViewCan1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListViewCan1.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListViewCan1.FullRowSelect = True
        Me.ListViewCan1.GridLines = True
        Me.ListViewCan1.Location = New System.Drawing.Point(13, 73)
        Me.ListViewCan1.Name = "ListViewCan1"
        Me.ListViewCan1.Size = New System.Drawing.Size(249, 116)
        Me.ListViewCan1.TabIndex = 8
        Me.ListViewCan1.UseCompatibleStateImageBehavior = False
        Me.ListViewCan1.View = System.Windows.Forms.View.Details
        Me.ListViewCan1.Visible = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Items"
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Value"
        Me.ColumnHeader2.Width = 200
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.SystemColors.Highlight
        Me.Panel11.Controls.Add(Me.labItems)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New System.Drawing.Point(0, 0)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(574, 25)
        Me.Panel11.TabIndex = 3
        '
        'labItems
        '
        Me.labItems.AutoSize = True
        Me.labItems.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.labItems.Location = New System.Drawing.Point(17, 8)
        Me.labItems.Name = "labItems"
        Me.labItems.Size = New System.Drawing.Size(21, 14)
        Me.labItems.TabIndex = 0
        Me.labItems.Text = "\\"
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.SystemColors.Highlight
        Me.Splitter1.Location = New System.Drawing.Point(209, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(10, 539)
        Me.Splitter1.TabIndex = 20
        Me.Splitter1.TabStop = False
        '
        'PanelModbusLeft
        '
        Me.PanelModbusLeft.Controls.Add(Me.StatusStrip1)
        Me.PanelModbusLeft.Controls.Add(Me.TreeViewDevices)
        Me.PanelModbusLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelModbusLeft.Location = New System.Drawing.Point(0, 0)
        Me.PanelModbusLeft.Name = "PanelModbusLeft"
        Me.PanelModbusLeft.Size = New System.Drawing.Size(209, 539)
        Me.PanelModbusLeft.TabIndex = 18
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 517)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(209, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 17)
        '
        'TreeViewDevices
        '
        Me.TreeViewDevices.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TreeViewDevices.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewDevices.Name = "TreeViewDevices"
        Me.TreeViewDevices.Size = New System.Drawing.Size(171, 487)
        Me.TreeViewDevices.TabIndex = 0
        '
        'PanelFirst
        '
        Me.PanelFirst.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.PanelFirst.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelFirst.Location = New System.Drawing.Point(53, 234)
        Me.PanelFirst.Name = "PanelFirst"
        Me.PanelFirst.Size = New System.Drawing.Size(193, 197)
        Me.PanelFirst.TabIndex = 27
        '
        'TimerStatus
        '
        Me.TimerStatus.Interval = 300
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'PanelDownPro
        '
        Me.PanelDownPro.Controls.Add(Me.btnOpenFile)
        Me.PanelDownPro.Controls.Add(Me.labProcess)
        Me.PanelDownPro.Controls.Add(Me.labSn)
        Me.PanelDownPro.Controls.Add(Me.ProgressBar1)
        Me.PanelDownPro.Location = New System.Drawing.Point(146, 159)
        Me.PanelDownPro.Name = "PanelDownPro"
        Me.PanelDownPro.Size = New System.Drawing.Size(469, 257)
        Me.PanelDownPro.TabIndex = 28
        Me.PanelDownPro.Visible = False
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Location = New System.Drawing.Point(46, 92)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(75, 23)
        Me.btnOpenFile.TabIndex = 43
        Me.btnOpenFile.Text = "Open File"
        Me.btnOpenFile.UseVisualStyleBackColor = True
        '
        'labProcess
        '
        Me.labProcess.AutoSize = True
        Me.labProcess.Location = New System.Drawing.Point(348, 129)
        Me.labProcess.Name = "labProcess"
        Me.labProcess.Size = New System.Drawing.Size(17, 12)
        Me.labProcess.TabIndex = 42
        Me.labProcess.Text = "0%"
        '
        'labSn
        '
        Me.labSn.AutoSize = True
        Me.labSn.Location = New System.Drawing.Point(44, 59)
        Me.labSn.Name = "labSn"
        Me.labSn.Size = New System.Drawing.Size(59, 12)
        Me.labSn.TabIndex = 1
        Me.labSn.Text = "DeviceSN:"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(46, 127)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(296, 20)
        Me.ProgressBar1.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Button2)
        Me.Panel4.Controls.Add(Me.Button4)
        Me.Panel4.Controls.Add(Me.Button3)
        Me.Panel4.Controls.Add(Me.labTest)
        Me.Panel4.Controls.Add(Me.Button6)
        Me.Panel4.Controls.Add(Me.Button5)
        Me.Panel4.Location = New System.Drawing.Point(20, 493)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(522, 200)
        Me.Panel4.TabIndex = 29
        Me.Panel4.Visible = False
        '
        'FrmCANet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(923, 632)
        Me.Controls.Add(Me.PanelModbus)
        Me.Controls.Add(Me.PanelDownPro)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.PanelFirst)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "FrmCANet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CAN Net WiFi Config V5.1"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.PanelModbus.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.gpbFilter_V3.ResumeLayout(False)
        Me.gpbFilter_V3.PerformLayout()
        Me.panelFilter_V3.ResumeLayout(False)
        Me.panelFilter_V3.PerformLayout()
        Me.panelComm.ResumeLayout(False)
        Me.panelComm.PerformLayout()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.PanelModbusTop.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.PanelModbusLeft.ResumeLayout(False)
        Me.PanelModbusLeft.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.PanelDownPro.ResumeLayout(False)
        Me.PanelDownPro.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
