<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.tbxComMessage = New System.Windows.Forms.TextBox()
        Me.ECAT2610Console = New System.IO.Ports.SerialPort(Me.components)
        Me.btnSendData = New System.Windows.Forms.Button()
        Me.tbxCOMNum = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.btnAddCMD = New System.Windows.Forms.Button()
        Me.btnUNDOCMD = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.gpMRTUSetting = New System.Windows.Forms.GroupBox()
        Me.chkKeepMRTU = New System.Windows.Forms.CheckBox()
        Me.tbxTimeout = New System.Windows.Forms.TextBox()
        Me.lblTimeout = New System.Windows.Forms.Label()
        Me.cbxStopbit = New System.Windows.Forms.ComboBox()
        Me.lblStopbit = New System.Windows.Forms.Label()
        Me.cbxDSize = New System.Windows.Forms.ComboBox()
        Me.lblDsize = New System.Windows.Forms.Label()
        Me.cbxParity = New System.Windows.Forms.ComboBox()
        Me.lblParity = New System.Windows.Forms.Label()
        Me.cbxBaud = New System.Windows.Forms.ComboBox()
        Me.lblBaud = New System.Windows.Forms.Label()
        Me.cbxConsoleCMD = New System.Windows.Forms.ComboBox()
        Me.ofdCMDINI = New System.Windows.Forms.OpenFileDialog()
        Me.sfdCMDINI = New System.Windows.Forms.SaveFileDialog()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.gpEtherCATPDOView = New System.Windows.Forms.GroupBox()
        Me.tvPDOInfo = New System.Windows.Forms.TreeView()
        Me.gbEditor = New System.Windows.Forms.GroupBox()
        Me.dvgProperty = New System.Windows.Forms.DataGridView()
        Me.colPropertyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPropertyValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gpConsoleMsg = New System.Windows.Forms.GroupBox()
        Me.gpConsoleSetting = New System.Windows.Forms.GroupBox()
        Me.lblConsoleDelay = New System.Windows.Forms.Label()
        Me.lblConsoleDelayUnit = New System.Windows.Forms.Label()
        Me.tbxCOMDelay = New System.Windows.Forms.TextBox()
        Me.msMenu = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CreateESIxmlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.gpESISetting = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxPDODataType = New System.Windows.Forms.ComboBox()
        Me.StatusStrip1.SuspendLayout()
        Me.gpMRTUSetting.SuspendLayout()
        Me.gpEtherCATPDOView.SuspendLayout()
        Me.gbEditor.SuspendLayout()
        CType(Me.dvgProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpConsoleMsg.SuspendLayout()
        Me.gpConsoleSetting.SuspendLayout()
        Me.msMenu.SuspendLayout()
        Me.gpESISetting.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbxComMessage
        '
        Me.tbxComMessage.BackColor = System.Drawing.Color.Black
        Me.tbxComMessage.Font = New System.Drawing.Font("Noto Sans SemCond", 12.0!)
        Me.tbxComMessage.ForeColor = System.Drawing.SystemColors.Window
        Me.tbxComMessage.Location = New System.Drawing.Point(7, 17)
        Me.tbxComMessage.Margin = New System.Windows.Forms.Padding(4)
        Me.tbxComMessage.MaxLength = MAX_MSG_LEN
        Me.tbxComMessage.Multiline = True
        Me.tbxComMessage.Name = "tbxComMessage"
        Me.tbxComMessage.ReadOnly = True
        Me.tbxComMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbxComMessage.Size = New System.Drawing.Size(878, 916)
        Me.tbxComMessage.TabIndex = 0
        '
        'ECAT2610Console
        '
        Me.ECAT2610Console.BaudRate = 115200
        Me.ECAT2610Console.PortName = "COM2"
        Me.ECAT2610Console.WriteBufferSize = 8
        '
        'btnSendData
        '
        Me.btnSendData.Location = New System.Drawing.Point(738, 941)
        Me.btnSendData.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSendData.Name = "btnSendData"
        Me.btnSendData.Size = New System.Drawing.Size(147, 23)
        Me.btnSendData.TabIndex = 3
        Me.btnSendData.Text = "SEND"
        Me.btnSendData.UseVisualStyleBackColor = True
        '
        'tbxCOMNum
        '
        Me.tbxCOMNum.Location = New System.Drawing.Point(56, 25)
        Me.tbxCOMNum.Margin = New System.Windows.Forms.Padding(4)
        Me.tbxCOMNum.MaxLength = 3
        Me.tbxCOMNum.Name = "tbxCOMNum"
        Me.tbxCOMNum.Size = New System.Drawing.Size(37, 25)
        Me.tbxCOMNum.TabIndex = 4
        Me.tbxCOMNum.Text = "1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 28)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 15)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "COM"
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(101, 25)
        Me.btnConnect.Margin = New System.Windows.Forms.Padding(4)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(96, 28)
        Me.btnConnect.TabIndex = 6
        Me.btnConnect.Text = "&Connect"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'btnAddCMD
        '
        Me.btnAddCMD.Location = New System.Drawing.Point(465, 25)
        Me.btnAddCMD.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAddCMD.Name = "btnAddCMD"
        Me.btnAddCMD.Size = New System.Drawing.Size(80, 52)
        Me.btnAddCMD.TabIndex = 8
        Me.btnAddCMD.Text = "ADD"
        Me.btnAddCMD.UseVisualStyleBackColor = True
        '
        'btnUNDOCMD
        '
        Me.btnUNDOCMD.Location = New System.Drawing.Point(465, 85)
        Me.btnUNDOCMD.Margin = New System.Windows.Forms.Padding(4)
        Me.btnUNDOCMD.Name = "btnUNDOCMD"
        Me.btnUNDOCMD.Size = New System.Drawing.Size(80, 52)
        Me.btnUNDOCMD.TabIndex = 9
        Me.btnUNDOCMD.Text = "UNDO"
        Me.btnUNDOCMD.UseVisualStyleBackColor = True
        Me.btnUNDOCMD.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel3, Me.ToolStripProgressBar1, Me.ToolStripStatusLabel2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 1013)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip1.Size = New System.Drawing.Size(1482, 30)
        Me.StatusStrip1.TabIndex = 10
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(150, 25)
        Me.ToolStripStatusLabel1.Text = "Disconnect"
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.AutoSize = False
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(700, 25)
        Me.ToolStripStatusLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(150, 24)
        Me.ToolStripProgressBar1.Step = 1
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 25)
        Me.ToolStripStatusLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gpMRTUSetting
        '
        Me.gpMRTUSetting.Controls.Add(Me.chkKeepMRTU)
        Me.gpMRTUSetting.Controls.Add(Me.tbxTimeout)
        Me.gpMRTUSetting.Controls.Add(Me.lblTimeout)
        Me.gpMRTUSetting.Controls.Add(Me.cbxStopbit)
        Me.gpMRTUSetting.Controls.Add(Me.lblStopbit)
        Me.gpMRTUSetting.Controls.Add(Me.cbxDSize)
        Me.gpMRTUSetting.Controls.Add(Me.lblDsize)
        Me.gpMRTUSetting.Controls.Add(Me.cbxParity)
        Me.gpMRTUSetting.Controls.Add(Me.lblParity)
        Me.gpMRTUSetting.Controls.Add(Me.cbxBaud)
        Me.gpMRTUSetting.Controls.Add(Me.lblBaud)
        Me.gpMRTUSetting.Location = New System.Drawing.Point(12, 484)
        Me.gpMRTUSetting.Margin = New System.Windows.Forms.Padding(4)
        Me.gpMRTUSetting.Name = "gpMRTUSetting"
        Me.gpMRTUSetting.Padding = New System.Windows.Forms.Padding(4)
        Me.gpMRTUSetting.Size = New System.Drawing.Size(556, 108)
        Me.gpMRTUSetting.TabIndex = 12
        Me.gpMRTUSetting.TabStop = False
        Me.gpMRTUSetting.Text = "Modbus RTU Commucation Setting"
        '
        'chkKeepMRTU
        '
        Me.chkKeepMRTU.AutoSize = True
        Me.chkKeepMRTU.Checked = True
        Me.chkKeepMRTU.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkKeepMRTU.Location = New System.Drawing.Point(20, 82)
        Me.chkKeepMRTU.Name = "chkKeepMRTU"
        Me.chkKeepMRTU.Size = New System.Drawing.Size(291, 19)
        Me.chkKeepMRTU.TabIndex = 10
        Me.chkKeepMRTU.Text = "Keep commucation after state machine change"
        Me.chkKeepMRTU.UseVisualStyleBackColor = True
        '
        'tbxTimeout
        '
        Me.tbxTimeout.Location = New System.Drawing.Point(428, 21)
        Me.tbxTimeout.Margin = New System.Windows.Forms.Padding(4)
        Me.tbxTimeout.MaxLength = 4
        Me.tbxTimeout.Name = "tbxTimeout"
        Me.tbxTimeout.ShortcutsEnabled = False
        Me.tbxTimeout.Size = New System.Drawing.Size(71, 25)
        Me.tbxTimeout.TabIndex = 9
        Me.tbxTimeout.Text = "1000"
        '
        'lblTimeout
        '
        Me.lblTimeout.AutoSize = True
        Me.lblTimeout.Location = New System.Drawing.Point(324, 25)
        Me.lblTimeout.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTimeout.Name = "lblTimeout"
        Me.lblTimeout.Size = New System.Drawing.Size(85, 15)
        Me.lblTimeout.TabIndex = 8
        Me.lblTimeout.Text = "Timeout (ms)"
        '
        'cbxStopbit
        '
        Me.cbxStopbit.FormattingEnabled = True
        Me.cbxStopbit.Items.AddRange(New Object() {"1", "2"})
        Me.cbxStopbit.Location = New System.Drawing.Point(428, 50)
        Me.cbxStopbit.Margin = New System.Windows.Forms.Padding(4)
        Me.cbxStopbit.Name = "cbxStopbit"
        Me.cbxStopbit.Size = New System.Drawing.Size(71, 23)
        Me.cbxStopbit.TabIndex = 7
        '
        'lblStopbit
        '
        Me.lblStopbit.AutoSize = True
        Me.lblStopbit.Location = New System.Drawing.Point(324, 54)
        Me.lblStopbit.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStopbit.Name = "lblStopbit"
        Me.lblStopbit.Size = New System.Drawing.Size(91, 15)
        Me.lblStopbit.TabIndex = 6
        Me.lblStopbit.Text = "Stop bits (bits)"
        '
        'cbxDSize
        '
        Me.cbxDSize.FormattingEnabled = True
        Me.cbxDSize.Items.AddRange(New Object() {"7", "8"})
        Me.cbxDSize.Location = New System.Drawing.Point(268, 50)
        Me.cbxDSize.Margin = New System.Windows.Forms.Padding(4)
        Me.cbxDSize.Name = "cbxDSize"
        Me.cbxDSize.Size = New System.Drawing.Size(47, 23)
        Me.cbxDSize.TabIndex = 5
        '
        'lblDsize
        '
        Me.lblDsize.AutoSize = True
        Me.lblDsize.Location = New System.Drawing.Point(169, 54)
        Me.lblDsize.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDsize.Name = "lblDsize"
        Me.lblDsize.Size = New System.Drawing.Size(95, 15)
        Me.lblDsize.TabIndex = 4
        Me.lblDsize.Text = "Data Size (bits)"
        '
        'cbxParity
        '
        Me.cbxParity.FormattingEnabled = True
        Me.cbxParity.Items.AddRange(New Object() {"None", "Odd", "Even"})
        Me.cbxParity.Location = New System.Drawing.Point(67, 50)
        Me.cbxParity.Margin = New System.Windows.Forms.Padding(4)
        Me.cbxParity.Name = "cbxParity"
        Me.cbxParity.Size = New System.Drawing.Size(93, 23)
        Me.cbxParity.TabIndex = 3
        '
        'lblParity
        '
        Me.lblParity.AutoSize = True
        Me.lblParity.Location = New System.Drawing.Point(16, 54)
        Me.lblParity.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblParity.Name = "lblParity"
        Me.lblParity.Size = New System.Drawing.Size(41, 15)
        Me.lblParity.TabIndex = 2
        Me.lblParity.Text = "Parity"
        '
        'cbxBaud
        '
        Me.cbxBaud.FormattingEnabled = True
        Me.cbxBaud.Items.AddRange(New Object() {"0:      1200", "1:      2400", "2:      4800", "3:      9600", "4:    14400", "5:    19200", "6:    38400", "7:    57600", "8:  115200"})
        Me.cbxBaud.Location = New System.Drawing.Point(128, 24)
        Me.cbxBaud.Margin = New System.Windows.Forms.Padding(4)
        Me.cbxBaud.Name = "cbxBaud"
        Me.cbxBaud.Size = New System.Drawing.Size(131, 23)
        Me.cbxBaud.TabIndex = 1
        '
        'lblBaud
        '
        Me.lblBaud.AutoSize = True
        Me.lblBaud.Location = New System.Drawing.Point(16, 28)
        Me.lblBaud.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBaud.Name = "lblBaud"
        Me.lblBaud.Size = New System.Drawing.Size(98, 15)
        Me.lblBaud.TabIndex = 0
        Me.lblBaud.Text = "Baud Rate (bps)"
        '
        'cbxConsoleCMD
        '
        Me.cbxConsoleCMD.FormattingEnabled = True
        Me.cbxConsoleCMD.Items.AddRange(New Object() {"READ1", "READ2", "SHOW0", "SHOW1", "SHOW2", "SHOW3 ", "SHOW4", "SHOW5", "ERASE", "CLEARSCR"})
        Me.cbxConsoleCMD.Location = New System.Drawing.Point(7, 942)
        Me.cbxConsoleCMD.Margin = New System.Windows.Forms.Padding(4)
        Me.cbxConsoleCMD.Name = "cbxConsoleCMD"
        Me.cbxConsoleCMD.Size = New System.Drawing.Size(723, 23)
        Me.cbxConsoleCMD.TabIndex = 14
        '
        'ofdCMDINI
        '
        Me.ofdCMDINI.FileName = "OpenFileDialog1"
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(465, 145)
        Me.btnReset.Margin = New System.Windows.Forms.Padding(4)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(80, 52)
        Me.btnReset.TabIndex = 17
        Me.btnReset.Text = "RESET"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'gpEtherCATPDOView
        '
        Me.gpEtherCATPDOView.Controls.Add(Me.tvPDOInfo)
        Me.gpEtherCATPDOView.Location = New System.Drawing.Point(12, 99)
        Me.gpEtherCATPDOView.Name = "gpEtherCATPDOView"
        Me.gpEtherCATPDOView.Size = New System.Drawing.Size(556, 378)
        Me.gpEtherCATPDOView.TabIndex = 19
        Me.gpEtherCATPDOView.TabStop = False
        Me.gpEtherCATPDOView.Text = "EtherCAT PDO Mapping Viewer(16-bit/offline)"
        '
        'tvPDOInfo
        '
        Me.tvPDOInfo.Location = New System.Drawing.Point(7, 24)
        Me.tvPDOInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.tvPDOInfo.Name = "tvPDOInfo"
        Me.tvPDOInfo.Size = New System.Drawing.Size(537, 342)
        Me.tvPDOInfo.TabIndex = 8
        '
        'gbEditor
        '
        Me.gbEditor.Controls.Add(Me.dvgProperty)
        Me.gbEditor.Controls.Add(Me.btnAddCMD)
        Me.gbEditor.Controls.Add(Me.btnUNDOCMD)
        Me.gbEditor.Controls.Add(Me.btnReset)
        Me.gbEditor.Location = New System.Drawing.Point(12, 593)
        Me.gbEditor.Name = "gbEditor"
        Me.gbEditor.Size = New System.Drawing.Size(556, 409)
        Me.gbEditor.TabIndex = 20
        Me.gbEditor.TabStop = False
        Me.gbEditor.Text = "Command Editor"
        '
        'dvgProperty
        '
        Me.dvgProperty.AllowUserToAddRows = False
        Me.dvgProperty.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dvgProperty.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgProperty.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colPropertyName, Me.colPropertyValue})
        Me.dvgProperty.EnableHeadersVisualStyles = False
        Me.dvgProperty.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.dvgProperty.Location = New System.Drawing.Point(7, 25)
        Me.dvgProperty.Margin = New System.Windows.Forms.Padding(4)
        Me.dvgProperty.MultiSelect = False
        Me.dvgProperty.Name = "dvgProperty"
        Me.dvgProperty.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dvgProperty.RowHeadersVisible = False
        Me.dvgProperty.RowTemplate.Height = 24
        Me.dvgProperty.Size = New System.Drawing.Size(450, 384)
        Me.dvgProperty.TabIndex = 12
        '
        'colPropertyName
        '
        Me.colPropertyName.FillWeight = 145.0!
        Me.colPropertyName.HeaderText = "Property"
        Me.colPropertyName.Name = "colPropertyName"
        Me.colPropertyName.Width = 145
        '
        'colPropertyValue
        '
        Me.colPropertyValue.FillWeight = 190.0!
        Me.colPropertyValue.HeaderText = "Value"
        Me.colPropertyValue.Name = "colPropertyValue"
        Me.colPropertyValue.Width = 190
        '
        'gpConsoleMsg
        '
        Me.gpConsoleMsg.Controls.Add(Me.tbxComMessage)
        Me.gpConsoleMsg.Controls.Add(Me.cbxConsoleCMD)
        Me.gpConsoleMsg.Controls.Add(Me.btnSendData)
        Me.gpConsoleMsg.Location = New System.Drawing.Point(578, 30)
        Me.gpConsoleMsg.Name = "gpConsoleMsg"
        Me.gpConsoleMsg.Size = New System.Drawing.Size(892, 972)
        Me.gpConsoleMsg.TabIndex = 21
        Me.gpConsoleMsg.TabStop = False
        Me.gpConsoleMsg.Text = "Console Message(Disconnect)  "
        '
        'gpConsoleSetting
        '
        Me.gpConsoleSetting.Controls.Add(Me.lblConsoleDelay)
        Me.gpConsoleSetting.Controls.Add(Me.lblConsoleDelayUnit)
        Me.gpConsoleSetting.Controls.Add(Me.tbxCOMDelay)
        Me.gpConsoleSetting.Controls.Add(Me.btnConnect)
        Me.gpConsoleSetting.Controls.Add(Me.tbxCOMNum)
        Me.gpConsoleSetting.Controls.Add(Me.Label1)
        Me.gpConsoleSetting.Location = New System.Drawing.Point(12, 30)
        Me.gpConsoleSetting.Name = "gpConsoleSetting"
        Me.gpConsoleSetting.Size = New System.Drawing.Size(340, 63)
        Me.gpConsoleSetting.TabIndex = 22
        Me.gpConsoleSetting.TabStop = False
        Me.gpConsoleSetting.Text = "Console port Setup"
        '
        'lblConsoleDelay
        '
        Me.lblConsoleDelay.AutoSize = True
        Me.lblConsoleDelay.Location = New System.Drawing.Point(219, 29)
        Me.lblConsoleDelay.Name = "lblConsoleDelay"
        Me.lblConsoleDelay.Size = New System.Drawing.Size(40, 15)
        Me.lblConsoleDelay.TabIndex = 9
        Me.lblConsoleDelay.Text = "Delay"
        '
        'lblConsoleDelayUnit
        '
        Me.lblConsoleDelayUnit.AutoSize = True
        Me.lblConsoleDelayUnit.Location = New System.Drawing.Point(311, 28)
        Me.lblConsoleDelayUnit.Name = "lblConsoleDelayUnit"
        Me.lblConsoleDelayUnit.Size = New System.Drawing.Size(23, 15)
        Me.lblConsoleDelayUnit.TabIndex = 8
        Me.lblConsoleDelayUnit.Text = "ms"
        '
        'tbxCOMDelay
        '
        Me.tbxCOMDelay.Location = New System.Drawing.Point(265, 25)
        Me.tbxCOMDelay.Name = "tbxCOMDelay"
        Me.tbxCOMDelay.Size = New System.Drawing.Size(38, 25)
        Me.tbxCOMDelay.TabIndex = 7
        Me.tbxCOMDelay.Text = "200"
        '
        'msMenu
        '
        Me.msMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ProjectToolStripMenuItem})
        Me.msMenu.Location = New System.Drawing.Point(0, 0)
        Me.msMenu.Name = "msMenu"
        Me.msMenu.Size = New System.Drawing.Size(1482, 27)
        Me.msMenu.TabIndex = 23
        Me.msMenu.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportToolStripMenuItem, Me.ImportToolStripMenuItem, Me.ToolStripSeparator1, Me.CreateESIxmlToolStripMenuItem, Me.ToolStripSeparator2, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(45, 23)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(197, 24)
        Me.ExportToolStripMenuItem.Text = "Export"
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        Me.ImportToolStripMenuItem.Size = New System.Drawing.Size(197, 24)
        Me.ImportToolStripMenuItem.Text = "Import"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(194, 6)
        '
        'CreateESIxmlToolStripMenuItem
        '
        Me.CreateESIxmlToolStripMenuItem.Name = "CreateESIxmlToolStripMenuItem"
        Me.CreateESIxmlToolStripMenuItem.Size = New System.Drawing.Size(197, 24)
        Me.CreateESIxmlToolStripMenuItem.Text = "Create ESI(*.xml) "
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(194, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(197, 24)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ProjectToolStripMenuItem
        '
        Me.ProjectToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DownloadToolStripMenuItem})
        Me.ProjectToolStripMenuItem.Name = "ProjectToolStripMenuItem"
        Me.ProjectToolStripMenuItem.Size = New System.Drawing.Size(69, 23)
        Me.ProjectToolStripMenuItem.Text = "Project"
        '
        'DownloadToolStripMenuItem
        '
        Me.DownloadToolStripMenuItem.Name = "DownloadToolStripMenuItem"
        Me.DownloadToolStripMenuItem.Size = New System.Drawing.Size(150, 24)
        Me.DownloadToolStripMenuItem.Text = "Download"
        '
        'gpESISetting
        '
        Me.gpESISetting.Controls.Add(Me.Label2)
        Me.gpESISetting.Controls.Add(Me.cbxPDODataType)
        Me.gpESISetting.Location = New System.Drawing.Point(358, 30)
        Me.gpESISetting.Name = "gpESISetting"
        Me.gpESISetting.Size = New System.Drawing.Size(210, 62)
        Me.gpESISetting.TabIndex = 24
        Me.gpESISetting.TabStop = False
        Me.gpESISetting.Text = "PDO Date Base(For ESI file)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "DataType"
        '
        'cbxPDODataType
        '
        Me.cbxPDODataType.FormattingEnabled = True
        Me.cbxPDODataType.Items.AddRange(New Object() {"0: BYTE", "1: WORD(Default) ", "2: BITARR8", "3: BITARR16"})
        Me.cbxPDODataType.Location = New System.Drawing.Point(74, 26)
        Me.cbxPDODataType.Name = "cbxPDODataType"
        Me.cbxPDODataType.Size = New System.Drawing.Size(130, 23)
        Me.cbxPDODataType.TabIndex = 0
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(1482, 1043)
        Me.Controls.Add(Me.gpESISetting)
        Me.Controls.Add(Me.gpConsoleSetting)
        Me.Controls.Add(Me.gpConsoleMsg)
        Me.Controls.Add(Me.gbEditor)
        Me.Controls.Add(Me.gpEtherCATPDOView)
        Me.Controls.Add(Me.gpMRTUSetting)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.msMenu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.msMenu
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ECAT-2610 Configuator V1.31 Beta(2023.Feb.10)"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.gpMRTUSetting.ResumeLayout(False)
        Me.gpMRTUSetting.PerformLayout()
        Me.gpEtherCATPDOView.ResumeLayout(False)
        Me.gbEditor.ResumeLayout(False)
        CType(Me.dvgProperty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpConsoleMsg.ResumeLayout(False)
        Me.gpConsoleMsg.PerformLayout()
        Me.gpConsoleSetting.ResumeLayout(False)
        Me.gpConsoleSetting.PerformLayout()
        Me.msMenu.ResumeLayout(False)
        Me.msMenu.PerformLayout()
        Me.gpESISetting.ResumeLayout(False)
        Me.gpESISetting.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbxComMessage As System.Windows.Forms.TextBox
    Friend WithEvents ECAT2610Console As System.IO.Ports.SerialPort
    Friend WithEvents btnSendData As System.Windows.Forms.Button
    Friend WithEvents tbxCOMNum As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents btnAddCMD As System.Windows.Forms.Button
    Friend WithEvents btnUNDOCMD As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents gpMRTUSetting As System.Windows.Forms.GroupBox
    Friend WithEvents cbxStopbit As System.Windows.Forms.ComboBox
    Friend WithEvents lblStopbit As System.Windows.Forms.Label
    Friend WithEvents cbxDSize As System.Windows.Forms.ComboBox
    Friend WithEvents lblDsize As System.Windows.Forms.Label
    Friend WithEvents cbxParity As System.Windows.Forms.ComboBox
    Friend WithEvents lblParity As System.Windows.Forms.Label
    Friend WithEvents cbxBaud As System.Windows.Forms.ComboBox
    Friend WithEvents lblBaud As System.Windows.Forms.Label
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents cbxConsoleCMD As System.Windows.Forms.ComboBox
    Friend WithEvents ofdCMDINI As System.Windows.Forms.OpenFileDialog
    Friend WithEvents sfdCMDINI As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents tbxTimeout As System.Windows.Forms.TextBox
    Friend WithEvents lblTimeout As System.Windows.Forms.Label
    Friend WithEvents chkKeepMRTU As System.Windows.Forms.CheckBox
    Friend WithEvents gpEtherCATPDOView As System.Windows.Forms.GroupBox
    Friend WithEvents tvPDOInfo As System.Windows.Forms.TreeView
    Friend WithEvents gbEditor As System.Windows.Forms.GroupBox
    Friend WithEvents dvgProperty As System.Windows.Forms.DataGridView
    Friend WithEvents gpConsoleMsg As System.Windows.Forms.GroupBox
    Friend WithEvents gpConsoleSetting As System.Windows.Forms.GroupBox
    Friend WithEvents msMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DownloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CreateESIxmlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents gpESISetting As System.Windows.Forms.GroupBox
    Friend WithEvents cbxPDODataType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblConsoleDelay As System.Windows.Forms.Label
    Friend WithEvents lblConsoleDelayUnit As System.Windows.Forms.Label
    Friend WithEvents tbxCOMDelay As System.Windows.Forms.TextBox
    Friend WithEvents colPropertyName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPropertyValue As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
