Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents listDisplayReadings As System.Windows.Forms.ComboBox
    Friend WithEvents lblCurCounter As System.Windows.Forms.Label
    Friend WithEvents lstReadings As System.Windows.Forms.ListBox
    Friend WithEvents txtPollTimeout As System.Windows.Forms.TextBox
    Friend WithEvents lblPollTimeout As System.Windows.Forms.Label
    Friend WithEvents lblSecs As System.Windows.Forms.Label
    Friend WithEvents btnRead As System.Windows.Forms.Button
    Friend WithEvents listPoll As System.Windows.Forms.CheckedListBox
    Friend WithEvents rbtnProtRs485 As System.Windows.Forms.RadioButton
    Friend WithEvents lstStatus As System.Windows.Forms.ListBox
    Friend WithEvents boxPCCom As System.Windows.Forms.GroupBox
    Friend WithEvents listCOMStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents listCOMParity As System.Windows.Forms.ComboBox
    Friend WithEvents lblCOMParity As System.Windows.Forms.Label
    Friend WithEvents lblCOMStopBits As System.Windows.Forms.Label
    Friend WithEvents lblCOMBaudRate As System.Windows.Forms.Label
    Friend WithEvents listCOMBaudRate As System.Windows.Forms.ComboBox
    Friend WithEvents listCOMPort As System.Windows.Forms.ComboBox
    Friend WithEvents lblComPort As System.Windows.Forms.Label
    Friend WithEvents lblProtocol As System.Windows.Forms.Label
    Friend WithEvents rbtnProtModbusRTU As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnProtModbusAscii As System.Windows.Forms.RadioButton
    Friend WithEvents pnlProtocol As System.Windows.Forms.Panel
    Friend WithEvents lblPollList As System.Windows.Forms.Label
    Friend WithEvents tabSettings As System.Windows.Forms.TabPage
    Friend WithEvents boxStorage As System.Windows.Forms.GroupBox
    Friend WithEvents chkAdvancedStorage As System.Windows.Forms.CheckBox
    Friend WithEvents lblDecimal As System.Windows.Forms.Label
    Friend WithEvents rbtnComma As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnDot As System.Windows.Forms.RadioButton
    Friend WithEvents lblStorageState As System.Windows.Forms.Label
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents pickerStopTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents pickerStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblStopStorage As System.Windows.Forms.Label
    Friend WithEvents lblStorageTimeout As System.Windows.Forms.Label
    Friend WithEvents lblStartStorage As System.Windows.Forms.Label
    Friend WithEvents txtSeconds As System.Windows.Forms.TextBox
    Friend WithEvents boxTestModbus As System.Windows.Forms.GroupBox
    Friend WithEvents listTestProtocol As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbtnTestInteger As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnTestFloat32 As System.Windows.Forms.RadioButton
    Friend WithEvents btnTestChangeDataFormat As System.Windows.Forms.Button
    Friend WithEvents boxProduction As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkProdProtocolloDinamico As System.Windows.Forms.CheckBox
    Friend WithEvents txtProdWatchDog As System.Windows.Forms.TextBox
    Friend WithEvents listProdProtocollo As System.Windows.Forms.ComboBox
    Friend WithEvents btnProdConfigura As System.Windows.Forms.Button
    Friend WithEvents listProdTipo As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents boxChip As System.Windows.Forms.GroupBox
    Friend WithEvents btnChip As System.Windows.Forms.Button
    Friend WithEvents boxSetModbus As System.Windows.Forms.GroupBox
    Friend WithEvents listSetStop As System.Windows.Forms.ComboBox
    Friend WithEvents btnSetSend As System.Windows.Forms.Button
    Friend WithEvents txtSetAddress As System.Windows.Forms.TextBox
    Friend WithEvents listSetSpeed As System.Windows.Forms.ComboBox
    Friend WithEvents listSetParity As System.Windows.Forms.ComboBox
    Friend WithEvents lblSetAddress As System.Windows.Forms.Label
    Friend WithEvents rbtnSetModbusRTU As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnSetModbusAscii As System.Windows.Forms.RadioButton
    Friend WithEvents lblSetParity As System.Windows.Forms.Label
    Friend WithEvents lblSetSpeed As System.Windows.Forms.Label
    Friend WithEvents lblSetStop As System.Windows.Forms.Label
    Friend WithEvents boxEnergy As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnCountersRs485 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnCountersModbusRTU As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnCountersModbusAscii As System.Windows.Forms.RadioButton
    Friend WithEvents chkActive As System.Windows.Forms.CheckBox
    Friend WithEvents btnResetEnergy As System.Windows.Forms.Button
    Friend WithEvents chkReactive As System.Windows.Forms.CheckBox
    Friend WithEvents lblSettingsID As System.Windows.Forms.Label
    Friend WithEvents listCmdCounters As System.Windows.Forms.ComboBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents listWriteRegister As System.Windows.Forms.ComboBox
    Friend WithEvents btnWriteSingleRegister As System.Windows.Forms.Button
    Friend WithEvents lblWriteRegisterDescription As System.Windows.Forms.Label
    Friend WithEvents txtWriteValue As System.Windows.Forms.TextBox
    Friend WithEvents picDordanor As System.Windows.Forms.PictureBox
    Friend WithEvents picJanitza As System.Windows.Forms.PictureBox
    Friend WithEvents picIskra As System.Windows.Forms.PictureBox
    Friend WithEvents picSiemens As System.Windows.Forms.PictureBox
    Friend WithEvents txtLanID As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbIntelMotorola As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabCounters = New System.Windows.Forms.TabPage
        Me.tabCommunication = New System.Windows.Forms.TabPage
        Me.tabSettings = New System.Windows.Forms.TabPage
        Me.boxCountersList = New System.Windows.Forms.GroupBox
        Me.boxManagement = New System.Windows.Forms.GroupBox
        Me.picDordanor = New System.Windows.Forms.PictureBox
        Me.picSiemens = New System.Windows.Forms.PictureBox
        Me.picBradeza = New System.Windows.Forms.PictureBox
        Me.picGarneno = New System.Windows.Forms.PictureBox
        Me.picAlsara = New System.Windows.Forms.PictureBox
        Me.picLanvovex = New System.Windows.Forms.PictureBox
        Me.rbtnRs485 = New System.Windows.Forms.RadioButton
        Me.rbtnModbus = New System.Windows.Forms.RadioButton
        Me.lblCounterList = New System.Windows.Forms.Label
        Me.listCounters = New System.Windows.Forms.ComboBox
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        Me.lblAliasName = New System.Windows.Forms.Label
        Me.txtAliasName = New System.Windows.Forms.TextBox
        Me.lblCounterID = New System.Windows.Forms.Label
        Me.txtCounterID = New System.Windows.Forms.TextBox
        Me.btnNewCounter = New System.Windows.Forms.Button
        Me.btnDeleteCounter = New System.Windows.Forms.Button
        Me.btnChangeCounter = New System.Windows.Forms.Button
        Me.boxPCCom = New System.Windows.Forms.GroupBox
        Me.lblProtocol = New System.Windows.Forms.Label
        Me.pnlProtocol = New System.Windows.Forms.Panel
        Me.lblPollList = New System.Windows.Forms.Label
        Me.listPoll = New System.Windows.Forms.CheckedListBox
        Me.lblPollTimeout = New System.Windows.Forms.Label
        Me.txtPollTimeout = New System.Windows.Forms.TextBox
        Me.lblSecs = New System.Windows.Forms.Label
        Me.btnRead = New System.Windows.Forms.Button
        Me.lblComState = New System.Windows.Forms.Label
        Me.lblCurCounter = New System.Windows.Forms.Label
        Me.listDisplayReadings = New System.Windows.Forms.ComboBox
        Me.lstReadings = New System.Windows.Forms.ListBox
        Me.lstStatus = New System.Windows.Forms.ListBox
        Me.lblComPort = New System.Windows.Forms.Label
        Me.listCOMPort = New System.Windows.Forms.ComboBox
        Me.lblCOMBaudRate = New System.Windows.Forms.Label
        Me.listCOMBaudRate = New System.Windows.Forms.ComboBox
        Me.lblCOMParity = New System.Windows.Forms.Label
        Me.listCOMParity = New System.Windows.Forms.ComboBox
        Me.lblCOMStopBits = New System.Windows.Forms.Label
        Me.listCOMStopBits = New System.Windows.Forms.ComboBox
        Me.rbtnProtRs485 = New System.Windows.Forms.RadioButton
        Me.rbtnProtModbusRTU = New System.Windows.Forms.RadioButton
        Me.rbtnProtModbusAscii = New System.Windows.Forms.RadioButton
        Me.rbtnProtOldRs485 = New System.Windows.Forms.RadioButton
        Me.lblSettingsID = New System.Windows.Forms.Label
        Me.listCmdCounters = New System.Windows.Forms.ComboBox
        Me.boxEnergy = New System.Windows.Forms.GroupBox
        Me.boxSetModbus = New System.Windows.Forms.GroupBox
        Me.boxChip = New System.Windows.Forms.GroupBox
        Me.boxStorage = New System.Windows.Forms.GroupBox
        Me.boxFloatFormat = New System.Windows.Forms.GroupBox
        Me.boxTestModbus = New System.Windows.Forms.GroupBox
        Me.boxProduction = New System.Windows.Forms.GroupBox
        Me.rbtnCountersRs485 = New System.Windows.Forms.RadioButton
        Me.rbtnCountersModbusRTU = New System.Windows.Forms.RadioButton
        Me.rbtnCountersModbusAscii = New System.Windows.Forms.RadioButton
        Me.chkActive = New System.Windows.Forms.CheckBox
        Me.chkReactive = New System.Windows.Forms.CheckBox
        Me.btnResetEnergy = New System.Windows.Forms.Button
        Me.rbtnSetModbusRTU = New System.Windows.Forms.RadioButton
        Me.rbtnSetModbusAscii = New System.Windows.Forms.RadioButton
        Me.lblSetAddress = New System.Windows.Forms.Label
        Me.txtSetAddress = New System.Windows.Forms.TextBox
        Me.lblSetSpeed = New System.Windows.Forms.Label
        Me.listSetSpeed = New System.Windows.Forms.ComboBox
        Me.lblSetParity = New System.Windows.Forms.Label
        Me.listSetParity = New System.Windows.Forms.ComboBox
        Me.lblSetStop = New System.Windows.Forms.Label
        Me.listSetStop = New System.Windows.Forms.ComboBox
        Me.btnSetSend = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.cmbModbusLan = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cmbIntelMotorola = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtLanID = New System.Windows.Forms.TextBox
        Me.btnChip = New System.Windows.Forms.Button
        Me.lblStorageState = New System.Windows.Forms.Label
        Me.btnStart = New System.Windows.Forms.Button
        Me.btnStop = New System.Windows.Forms.Button
        Me.chkAdvancedStorage = New System.Windows.Forms.CheckBox
        Me.lblStartStorage = New System.Windows.Forms.Label
        Me.pickerStartTime = New System.Windows.Forms.DateTimePicker
        Me.lblStopStorage = New System.Windows.Forms.Label
        Me.pickerStopTime = New System.Windows.Forms.DateTimePicker
        Me.lblStorageTimeout = New System.Windows.Forms.Label
        Me.txtSeconds = New System.Windows.Forms.TextBox
        Me.lblDecimal = New System.Windows.Forms.Label
        Me.rbtnComma = New System.Windows.Forms.RadioButton
        Me.rbtnDot = New System.Windows.Forms.RadioButton
        Me.rbtnBE = New System.Windows.Forms.RadioButton
        Me.rbtnLE = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.listTestProtocol = New System.Windows.Forms.ComboBox
        Me.rbtnTestInteger = New System.Windows.Forms.RadioButton
        Me.rbtnTestFloat32 = New System.Windows.Forms.RadioButton
        Me.btnTestChangeDataFormat = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.listWriteRegister = New System.Windows.Forms.ComboBox
        Me.lblWriteRegisterDescription = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtWriteValue = New System.Windows.Forms.TextBox
        Me.btnWriteSingleRegister = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.listProdTipo = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.listProdProtocollo = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtProdWatchDog = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkProdProtocolloDinamico = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnProdConfigura = New System.Windows.Forms.Button
        Me.DiagMenu = New System.Windows.Forms.ContextMenu
        Me.DiagCopy = New System.Windows.Forms.MenuItem
        Me.ReadingsMenu = New System.Windows.Forms.ContextMenu
        Me.ReadingsCopy = New System.Windows.Forms.MenuItem
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.tabCounters.SuspendLayout()
        Me.tabCommunication.SuspendLayout()
        Me.tabSettings.SuspendLayout()
        Me.boxCountersList.SuspendLayout()
        Me.boxManagement.SuspendLayout()
        Me.boxPCCom.SuspendLayout()
        Me.pnlProtocol.SuspendLayout()
        Me.boxEnergy.SuspendLayout()
        Me.boxSetModbus.SuspendLayout()
        Me.boxChip.SuspendLayout()
        Me.boxStorage.SuspendLayout()
        Me.boxFloatFormat.SuspendLayout()
        Me.boxTestModbus.SuspendLayout()
        Me.boxProduction.SuspendLayout()
        CType(Me.picDordanor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSiemens, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBradeza, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picGarneno, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAlsara, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLanvovex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabCounters)
        Me.TabControl1.Controls.Add(Me.tabCommunication)
        Me.TabControl1.Controls.Add(Me.tabSettings)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(884, 664)
        Me.TabControl1.TabIndex = 0
        '
        'tabCounters
        '
        Me.tabCounters.Controls.Add(Me.boxCountersList)
        Me.tabCounters.Controls.Add(Me.boxManagement)
        Me.tabCounters.Controls.Add(Me.picDordanor)
        Me.tabCounters.Controls.Add(Me.picSiemens)
        Me.tabCounters.Controls.Add(Me.picBradeza)
        Me.tabCounters.Controls.Add(Me.picGarneno)
        Me.tabCounters.Controls.Add(Me.picAlsara)
        Me.tabCounters.Controls.Add(Me.picLanvovex)
        Me.tabCounters.Location = New System.Drawing.Point(4, 22)
        Me.tabCounters.Name = "tabCounters"
        Me.tabCounters.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCounters.Size = New System.Drawing.Size(876, 638)
        Me.tabCounters.TabIndex = 0
        Me.tabCounters.Text = "Counters"
        Me.tabCounters.UseVisualStyleBackColor = True
        '
        'tabCommunication
        '
        Me.tabCommunication.Controls.Add(Me.boxPCCom)
        Me.tabCommunication.Controls.Add(Me.lblProtocol)
        Me.tabCommunication.Controls.Add(Me.pnlProtocol)
        Me.tabCommunication.Controls.Add(Me.lblPollList)
        Me.tabCommunication.Controls.Add(Me.listPoll)
        Me.tabCommunication.Controls.Add(Me.lblPollTimeout)
        Me.tabCommunication.Controls.Add(Me.txtPollTimeout)
        Me.tabCommunication.Controls.Add(Me.lblSecs)
        Me.tabCommunication.Controls.Add(Me.btnRead)
        Me.tabCommunication.Controls.Add(Me.lblComState)
        Me.tabCommunication.Controls.Add(Me.lblCurCounter)
        Me.tabCommunication.Controls.Add(Me.listDisplayReadings)
        Me.tabCommunication.Controls.Add(Me.lstReadings)
        Me.tabCommunication.Controls.Add(Me.lstStatus)
        Me.tabCommunication.Location = New System.Drawing.Point(4, 22)
        Me.tabCommunication.Name = "tabCommunication"
        Me.tabCommunication.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCommunication.Size = New System.Drawing.Size(876, 638)
        Me.tabCommunication.TabIndex = 1
        Me.tabCommunication.Text = "Communication"
        Me.tabCommunication.UseVisualStyleBackColor = True
        '
        'tabSettings
        '
        Me.tabSettings.Controls.Add(Me.lblSettingsID)
        Me.tabSettings.Controls.Add(Me.listCmdCounters)
        Me.tabSettings.Controls.Add(Me.boxEnergy)
        Me.tabSettings.Controls.Add(Me.boxSetModbus)
        Me.tabSettings.Controls.Add(Me.boxChip)
        Me.tabSettings.Controls.Add(Me.boxStorage)
        Me.tabSettings.Controls.Add(Me.boxFloatFormat)
        Me.tabSettings.Controls.Add(Me.boxTestModbus)
        Me.tabSettings.Controls.Add(Me.boxProduction)
        Me.tabSettings.Location = New System.Drawing.Point(4, 22)
        Me.tabSettings.Name = "tabSettings"
        Me.tabSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSettings.Size = New System.Drawing.Size(876, 638)
        Me.tabSettings.TabIndex = 2
        Me.tabSettings.Text = "Settings"
        Me.tabSettings.UseVisualStyleBackColor = True
        '
        'boxCountersList
        '
        Me.boxCountersList.Controls.Add(Me.rbtnRs485)
        Me.boxCountersList.Controls.Add(Me.rbtnModbus)
        Me.boxCountersList.Controls.Add(Me.lblCounterList)
        Me.boxCountersList.Controls.Add(Me.listCounters)
        Me.boxCountersList.Controls.Add(Me.btnImport)
        Me.boxCountersList.Controls.Add(Me.btnExport)
        Me.boxCountersList.Location = New System.Drawing.Point(16, 16)
        Me.boxCountersList.Name = "boxCountersList"
        Me.boxCountersList.Size = New System.Drawing.Size(420, 166)
        Me.boxCountersList.TabIndex = 0
        Me.boxCountersList.Text = "Counters List"
        '
        'boxManagement
        '
        Me.boxManagement.Controls.Add(Me.lblAliasName)
        Me.boxManagement.Controls.Add(Me.txtAliasName)
        Me.boxManagement.Controls.Add(Me.lblCounterID)
        Me.boxManagement.Controls.Add(Me.txtCounterID)
        Me.boxManagement.Controls.Add(Me.btnNewCounter)
        Me.boxManagement.Controls.Add(Me.btnDeleteCounter)
        Me.boxManagement.Controls.Add(Me.btnChangeCounter)
        Me.boxManagement.Location = New System.Drawing.Point(16, 196)
        Me.boxManagement.Name = "boxManagement"
        Me.boxManagement.Size = New System.Drawing.Size(420, 160)
        Me.boxManagement.TabIndex = 1
        Me.boxManagement.Text = "Management"
        '
        'picDordanor
        '
        Me.picDordanor.Location = New System.Drawing.Point(456, 24)
        Me.picDordanor.Name = "picDordanor"
        Me.picDordanor.Size = New System.Drawing.Size(400, 300)
        Me.picDordanor.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picDordanor.TabIndex = 2
        Me.picDordanor.TabStop = False
        Me.picDordanor.Visible = False
        '
        'picSiemens
        '
        Me.picSiemens.Location = New System.Drawing.Point(456, 24)
        Me.picSiemens.Name = "picSiemens"
        Me.picSiemens.Size = New System.Drawing.Size(400, 300)
        Me.picSiemens.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picSiemens.TabIndex = 3
        Me.picSiemens.TabStop = False
        Me.picSiemens.Visible = False
        '
        'picBradeza
        '
        Me.picBradeza.Location = New System.Drawing.Point(456, 24)
        Me.picBradeza.Name = "picBradeza"
        Me.picBradeza.Size = New System.Drawing.Size(400, 300)
        Me.picBradeza.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picBradeza.TabIndex = 4
        Me.picBradeza.TabStop = False
        Me.picBradeza.Visible = False
        '
        'picGarneno
        '
        Me.picGarneno.Location = New System.Drawing.Point(456, 24)
        Me.picGarneno.Name = "picGarneno"
        Me.picGarneno.Size = New System.Drawing.Size(400, 300)
        Me.picGarneno.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picGarneno.TabIndex = 5
        Me.picGarneno.TabStop = False
        Me.picGarneno.Visible = False
        '
        'picAlsara
        '
        Me.picAlsara.Location = New System.Drawing.Point(456, 24)
        Me.picAlsara.Name = "picAlsara"
        Me.picAlsara.Size = New System.Drawing.Size(400, 300)
        Me.picAlsara.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picAlsara.TabIndex = 6
        Me.picAlsara.TabStop = False
        Me.picAlsara.Visible = False
        '
        'picLanvovex
        '
        Me.picLanvovex.Location = New System.Drawing.Point(456, 24)
        Me.picLanvovex.Name = "picLanvovex"
        Me.picLanvovex.Size = New System.Drawing.Size(400, 300)
        Me.picLanvovex.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picLanvovex.TabIndex = 7
        Me.picLanvovex.TabStop = False
        Me.picLanvovex.Visible = False
        '
        'rbtnRs485
        '
        Me.rbtnRs485.Location = New System.Drawing.Point(16, 24)
        Me.rbtnRs485.Name = "rbtnRs485"
        Me.rbtnRs485.Size = New System.Drawing.Size(170, 22)
        Me.rbtnRs485.TabIndex = 0
        Me.rbtnRs485.Text = "Rs485 Proprietary"
        Me.rbtnRs485.UseVisualStyleBackColor = True
        '
        'rbtnModbus
        '
        Me.rbtnModbus.Location = New System.Drawing.Point(200, 24)
        Me.rbtnModbus.Name = "rbtnModbus"
        Me.rbtnModbus.Size = New System.Drawing.Size(150, 22)
        Me.rbtnModbus.TabIndex = 1
        Me.rbtnModbus.Text = "Modbus"
        Me.rbtnModbus.UseVisualStyleBackColor = True
        '
        'lblCounterList
        '
        Me.lblCounterList.Location = New System.Drawing.Point(16, 56)
        Me.lblCounterList.Name = "lblCounterList"
        Me.lblCounterList.Size = New System.Drawing.Size(385, 16)
        Me.lblCounterList.TabIndex = 2
        Me.lblCounterList.Text = "Counters List"
        '
        'listCounters
        '
        Me.listCounters.Location = New System.Drawing.Point(16, 76)
        Me.listCounters.Name = "listCounters"
        Me.listCounters.Size = New System.Drawing.Size(385, 21)
        Me.listCounters.TabIndex = 3
        Me.listCounters.Text = "Select"
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(16, 118)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(110, 28)
        Me.btnImport.TabIndex = 4
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(140, 118)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(110, 28)
        Me.btnExport.TabIndex = 5
        Me.btnExport.Text = "Export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'lblAliasName
        '
        Me.lblAliasName.Location = New System.Drawing.Point(16, 28)
        Me.lblAliasName.Name = "lblAliasName"
        Me.lblAliasName.Size = New System.Drawing.Size(120, 21)
        Me.lblAliasName.TabIndex = 0
        Me.lblAliasName.Text = "Alias name"
        Me.lblAliasName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAliasName
        '
        Me.txtAliasName.Location = New System.Drawing.Point(140, 28)
        Me.txtAliasName.Name = "txtAliasName"
        Me.txtAliasName.Size = New System.Drawing.Size(261, 20)
        Me.txtAliasName.TabIndex = 1
        '
        'lblCounterID
        '
        Me.lblCounterID.Location = New System.Drawing.Point(16, 60)
        Me.lblCounterID.Name = "lblCounterID"
        Me.lblCounterID.Size = New System.Drawing.Size(120, 21)
        Me.lblCounterID.TabIndex = 2
        Me.lblCounterID.Text = "Counter ID"
        Me.lblCounterID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCounterID
        '
        Me.txtCounterID.Location = New System.Drawing.Point(140, 60)
        Me.txtCounterID.Name = "txtCounterID"
        Me.txtCounterID.Size = New System.Drawing.Size(120, 20)
        Me.txtCounterID.TabIndex = 3
        '
        'btnNewCounter
        '
        Me.btnNewCounter.Location = New System.Drawing.Point(16, 110)
        Me.btnNewCounter.Name = "btnNewCounter"
        Me.btnNewCounter.Size = New System.Drawing.Size(110, 28)
        Me.btnNewCounter.TabIndex = 4
        Me.btnNewCounter.Text = "New"
        Me.btnNewCounter.UseVisualStyleBackColor = True
        '
        'btnDeleteCounter
        '
        Me.btnDeleteCounter.Location = New System.Drawing.Point(140, 110)
        Me.btnDeleteCounter.Name = "btnDeleteCounter"
        Me.btnDeleteCounter.Size = New System.Drawing.Size(110, 28)
        Me.btnDeleteCounter.TabIndex = 5
        Me.btnDeleteCounter.Text = "Remove"
        Me.btnDeleteCounter.UseVisualStyleBackColor = True
        '
        'btnChangeCounter
        '
        Me.btnChangeCounter.Location = New System.Drawing.Point(264, 110)
        Me.btnChangeCounter.Name = "btnChangeCounter"
        Me.btnChangeCounter.Size = New System.Drawing.Size(110, 28)
        Me.btnChangeCounter.TabIndex = 6
        Me.btnChangeCounter.Text = "Change"
        Me.btnChangeCounter.UseVisualStyleBackColor = True
        '
        'boxPCCom
        '
        Me.boxPCCom.Controls.Add(Me.lblComPort)
        Me.boxPCCom.Controls.Add(Me.listCOMPort)
        Me.boxPCCom.Controls.Add(Me.lblCOMBaudRate)
        Me.boxPCCom.Controls.Add(Me.listCOMBaudRate)
        Me.boxPCCom.Controls.Add(Me.lblCOMParity)
        Me.boxPCCom.Controls.Add(Me.listCOMParity)
        Me.boxPCCom.Controls.Add(Me.lblCOMStopBits)
        Me.boxPCCom.Controls.Add(Me.listCOMStopBits)
        Me.boxPCCom.Location = New System.Drawing.Point(16, 16)
        Me.boxPCCom.Name = "boxPCCom"
        Me.boxPCCom.Size = New System.Drawing.Size(300, 160)
        Me.boxPCCom.TabIndex = 0
        Me.boxPCCom.Text = "PC Communication Port"
        '
        'lblProtocol
        '
        Me.lblProtocol.Location = New System.Drawing.Point(16, 186)
        Me.lblProtocol.Name = "lblProtocol"
        Me.lblProtocol.Size = New System.Drawing.Size(300, 16)
        Me.lblProtocol.TabIndex = 1
        Me.lblProtocol.Text = "Protocol"
        '
        'pnlProtocol
        '
        Me.pnlProtocol.Controls.Add(Me.rbtnProtRs485)
        Me.pnlProtocol.Controls.Add(Me.rbtnProtModbusRTU)
        Me.pnlProtocol.Controls.Add(Me.rbtnProtModbusAscii)
        Me.pnlProtocol.Controls.Add(Me.rbtnProtOldRs485)
        Me.pnlProtocol.Location = New System.Drawing.Point(16, 204)
        Me.pnlProtocol.Name = "pnlProtocol"
        Me.pnlProtocol.Size = New System.Drawing.Size(300, 100)
        Me.pnlProtocol.TabIndex = 2
        '
        'lblPollList
        '
        Me.lblPollList.Location = New System.Drawing.Point(16, 312)
        Me.lblPollList.Name = "lblPollList"
        Me.lblPollList.Size = New System.Drawing.Size(300, 16)
        Me.lblPollList.TabIndex = 3
        Me.lblPollList.Text = "Poll list"
        '
        'listPoll
        '
        Me.listPoll.CheckOnClick = True
        Me.listPoll.Location = New System.Drawing.Point(16, 330)
        Me.listPoll.Name = "listPoll"
        Me.listPoll.Size = New System.Drawing.Size(300, 154)
        Me.listPoll.TabIndex = 4
        '
        'lblPollTimeout
        '
        Me.lblPollTimeout.Location = New System.Drawing.Point(16, 496)
        Me.lblPollTimeout.Name = "lblPollTimeout"
        Me.lblPollTimeout.Size = New System.Drawing.Size(150, 21)
        Me.lblPollTimeout.TabIndex = 5
        Me.lblPollTimeout.Text = "Polling Timeout"
        Me.lblPollTimeout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPollTimeout
        '
        Me.txtPollTimeout.Location = New System.Drawing.Point(172, 496)
        Me.txtPollTimeout.MaxLength = 4
        Me.txtPollTimeout.Name = "txtPollTimeout"
        Me.txtPollTimeout.Size = New System.Drawing.Size(50, 20)
        Me.txtPollTimeout.TabIndex = 6
        Me.txtPollTimeout.Text = "10"
        '
        'lblSecs
        '
        Me.lblSecs.Location = New System.Drawing.Point(228, 496)
        Me.lblSecs.Name = "lblSecs"
        Me.lblSecs.Size = New System.Drawing.Size(60, 21)
        Me.lblSecs.TabIndex = 7
        Me.lblSecs.Text = "sec."
        Me.lblSecs.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(16, 530)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(130, 30)
        Me.btnRead.TabIndex = 8
        Me.btnRead.Text = "Start"
        Me.btnRead.UseVisualStyleBackColor = True
        '
        'lblComState
        '
        Me.lblComState.ForeColor = System.Drawing.Color.Red
        Me.lblComState.Location = New System.Drawing.Point(16, 570)
        Me.lblComState.Name = "lblComState"
        Me.lblComState.Size = New System.Drawing.Size(300, 54)
        Me.lblComState.TabIndex = 9
        '
        'lblCurCounter
        '
        Me.lblCurCounter.Location = New System.Drawing.Point(336, 16)
        Me.lblCurCounter.Name = "lblCurCounter"
        Me.lblCurCounter.Size = New System.Drawing.Size(524, 20)
        Me.lblCurCounter.TabIndex = 10
        Me.lblCurCounter.Text = "Counter: "
        Me.lblCurCounter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listDisplayReadings
        '
        Me.listDisplayReadings.Location = New System.Drawing.Point(336, 40)
        Me.listDisplayReadings.Name = "listDisplayReadings"
        Me.listDisplayReadings.Size = New System.Drawing.Size(250, 21)
        Me.listDisplayReadings.TabIndex = 11
        Me.listDisplayReadings.Text = "Select"
        '
        'lstReadings
        '
        Me.lstReadings.ContextMenu = Me.ReadingsMenu
        Me.lstReadings.IntegralHeight = False
        Me.lstReadings.Location = New System.Drawing.Point(336, 70)
        Me.lstReadings.Name = "lstReadings"
        Me.lstReadings.Size = New System.Drawing.Size(524, 262)
        Me.lstReadings.TabIndex = 12
        '
        'lstStatus
        '
        Me.lstStatus.ContextMenu = Me.DiagMenu
        Me.lstStatus.HorizontalScrollbar = True
        Me.lstStatus.IntegralHeight = False
        Me.lstStatus.Location = New System.Drawing.Point(336, 344)
        Me.lstStatus.Name = "lstStatus"
        Me.lstStatus.Size = New System.Drawing.Size(524, 280)
        Me.lstStatus.TabIndex = 13
        '
        'lblComPort
        '
        Me.lblComPort.Location = New System.Drawing.Point(14, 26)
        Me.lblComPort.Name = "lblComPort"
        Me.lblComPort.Size = New System.Drawing.Size(120, 21)
        Me.lblComPort.TabIndex = 0
        Me.lblComPort.Text = "COM Port"
        Me.lblComPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listCOMPort
        '
        Me.listCOMPort.Items.AddRange(New Object() {"COM1", "COM2", "COM3", "COM4", "COM5", "COM6", "COM7", "COM8", "COM9", "COM10", "COM11", "COM12", "COM13", "COM14", "COM15", "COM16"})
        Me.listCOMPort.Location = New System.Drawing.Point(140, 26)
        Me.listCOMPort.Name = "listCOMPort"
        Me.listCOMPort.Size = New System.Drawing.Size(145, 21)
        Me.listCOMPort.TabIndex = 1
        '
        'lblCOMBaudRate
        '
        Me.lblCOMBaudRate.Location = New System.Drawing.Point(14, 58)
        Me.lblCOMBaudRate.Name = "lblCOMBaudRate"
        Me.lblCOMBaudRate.Size = New System.Drawing.Size(120, 21)
        Me.lblCOMBaudRate.TabIndex = 2
        Me.lblCOMBaudRate.Text = "Baud rate"
        Me.lblCOMBaudRate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listCOMBaudRate
        '
        Me.listCOMBaudRate.Items.AddRange(New Object() {"300", "600", "1200", "2400", "4800", "9600", "19200", "38400"})
        Me.listCOMBaudRate.Location = New System.Drawing.Point(140, 58)
        Me.listCOMBaudRate.Name = "listCOMBaudRate"
        Me.listCOMBaudRate.Size = New System.Drawing.Size(145, 21)
        Me.listCOMBaudRate.TabIndex = 3
        '
        'lblCOMParity
        '
        Me.lblCOMParity.Location = New System.Drawing.Point(14, 90)
        Me.lblCOMParity.Name = "lblCOMParity"
        Me.lblCOMParity.Size = New System.Drawing.Size(120, 21)
        Me.lblCOMParity.TabIndex = 4
        Me.lblCOMParity.Text = "Parity"
        Me.lblCOMParity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listCOMParity
        '
        Me.listCOMParity.Items.AddRange(New Object() {"None", "Even", "Odd"})
        Me.listCOMParity.Location = New System.Drawing.Point(140, 90)
        Me.listCOMParity.Name = "listCOMParity"
        Me.listCOMParity.Size = New System.Drawing.Size(145, 21)
        Me.listCOMParity.TabIndex = 5
        '
        'lblCOMStopBits
        '
        Me.lblCOMStopBits.Location = New System.Drawing.Point(14, 122)
        Me.lblCOMStopBits.Name = "lblCOMStopBits"
        Me.lblCOMStopBits.Size = New System.Drawing.Size(120, 21)
        Me.lblCOMStopBits.TabIndex = 6
        Me.lblCOMStopBits.Text = "Stop bits"
        Me.lblCOMStopBits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listCOMStopBits
        '
        Me.listCOMStopBits.Items.AddRange(New Object() {"1", "2"})
        Me.listCOMStopBits.Location = New System.Drawing.Point(140, 122)
        Me.listCOMStopBits.Name = "listCOMStopBits"
        Me.listCOMStopBits.Size = New System.Drawing.Size(145, 21)
        Me.listCOMStopBits.TabIndex = 7
        '
        'rbtnProtRs485
        '
        Me.rbtnProtRs485.Location = New System.Drawing.Point(8, 2)
        Me.rbtnProtRs485.Name = "rbtnProtRs485"
        Me.rbtnProtRs485.Size = New System.Drawing.Size(280, 22)
        Me.rbtnProtRs485.TabIndex = 0
        Me.rbtnProtRs485.Text = "Rs485"
        Me.rbtnProtRs485.UseVisualStyleBackColor = True
        '
        'rbtnProtModbusRTU
        '
        Me.rbtnProtModbusRTU.Location = New System.Drawing.Point(8, 26)
        Me.rbtnProtModbusRTU.Name = "rbtnProtModbusRTU"
        Me.rbtnProtModbusRTU.Size = New System.Drawing.Size(280, 22)
        Me.rbtnProtModbusRTU.TabIndex = 1
        Me.rbtnProtModbusRTU.Text = "Modbus RTU"
        Me.rbtnProtModbusRTU.UseVisualStyleBackColor = True
        '
        'rbtnProtModbusAscii
        '
        Me.rbtnProtModbusAscii.Location = New System.Drawing.Point(8, 50)
        Me.rbtnProtModbusAscii.Name = "rbtnProtModbusAscii"
        Me.rbtnProtModbusAscii.Size = New System.Drawing.Size(280, 22)
        Me.rbtnProtModbusAscii.TabIndex = 2
        Me.rbtnProtModbusAscii.Text = "Modbus ASCII"
        Me.rbtnProtModbusAscii.UseVisualStyleBackColor = True
        '
        'rbtnProtOldRs485
        '
        Me.rbtnProtOldRs485.Location = New System.Drawing.Point(8, 74)
        Me.rbtnProtOldRs485.Name = "rbtnProtOldRs485"
        Me.rbtnProtOldRs485.Size = New System.Drawing.Size(280, 22)
        Me.rbtnProtOldRs485.TabIndex = 3
        Me.rbtnProtOldRs485.Text = "Old Rs485"
        Me.rbtnProtOldRs485.UseVisualStyleBackColor = True
        '
        'lblSettingsID
        '
        Me.lblSettingsID.Location = New System.Drawing.Point(12, 12)
        Me.lblSettingsID.Name = "lblSettingsID"
        Me.lblSettingsID.Size = New System.Drawing.Size(280, 20)
        Me.lblSettingsID.TabIndex = 0
        Me.lblSettingsID.Text = "Counter ID: ---"
        Me.lblSettingsID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listCmdCounters
        '
        Me.listCmdCounters.Location = New System.Drawing.Point(12, 34)
        Me.listCmdCounters.Name = "listCmdCounters"
        Me.listCmdCounters.Size = New System.Drawing.Size(280, 21)
        Me.listCmdCounters.TabIndex = 1
        Me.listCmdCounters.Text = "Select"
        '
        'boxEnergy
        '
        Me.boxEnergy.Controls.Add(Me.rbtnCountersRs485)
        Me.boxEnergy.Controls.Add(Me.rbtnCountersModbusRTU)
        Me.boxEnergy.Controls.Add(Me.rbtnCountersModbusAscii)
        Me.boxEnergy.Controls.Add(Me.chkActive)
        Me.boxEnergy.Controls.Add(Me.chkReactive)
        Me.boxEnergy.Controls.Add(Me.btnResetEnergy)
        Me.boxEnergy.Enabled = False
        Me.boxEnergy.Location = New System.Drawing.Point(12, 66)
        Me.boxEnergy.Name = "boxEnergy"
        Me.boxEnergy.Size = New System.Drawing.Size(280, 130)
        Me.boxEnergy.TabIndex = 2
        Me.boxEnergy.Text = "Reset Energy Counters"
        '
        'boxSetModbus
        '
        Me.boxSetModbus.Controls.Add(Me.rbtnSetModbusRTU)
        Me.boxSetModbus.Controls.Add(Me.rbtnSetModbusAscii)
        Me.boxSetModbus.Controls.Add(Me.lblSetAddress)
        Me.boxSetModbus.Controls.Add(Me.txtSetAddress)
        Me.boxSetModbus.Controls.Add(Me.lblSetSpeed)
        Me.boxSetModbus.Controls.Add(Me.listSetSpeed)
        Me.boxSetModbus.Controls.Add(Me.lblSetParity)
        Me.boxSetModbus.Controls.Add(Me.listSetParity)
        Me.boxSetModbus.Controls.Add(Me.lblSetStop)
        Me.boxSetModbus.Controls.Add(Me.listSetStop)
        Me.boxSetModbus.Controls.Add(Me.btnSetSend)
        Me.boxSetModbus.Enabled = False
        Me.boxSetModbus.Location = New System.Drawing.Point(12, 206)
        Me.boxSetModbus.Name = "boxSetModbus"
        Me.boxSetModbus.Size = New System.Drawing.Size(280, 220)
        Me.boxSetModbus.TabIndex = 3
        Me.boxSetModbus.Text = "Counter Modbus Settings"
        '
        'boxChip
        '
        Me.boxChip.Controls.Add(Me.Label9)
        Me.boxChip.Controls.Add(Me.cmbModbusLan)
        Me.boxChip.Controls.Add(Me.Label10)
        Me.boxChip.Controls.Add(Me.cmbIntelMotorola)
        Me.boxChip.Controls.Add(Me.Label11)
        Me.boxChip.Controls.Add(Me.txtLanID)
        Me.boxChip.Controls.Add(Me.btnChip)
        Me.boxChip.Enabled = False
        Me.boxChip.Location = New System.Drawing.Point(12, 436)
        Me.boxChip.Name = "boxChip"
        Me.boxChip.Size = New System.Drawing.Size(280, 166)
        Me.boxChip.TabIndex = 4
        Me.boxChip.Text = "Change Interface Protocol"
        '
        'boxStorage
        '
        Me.boxStorage.Controls.Add(Me.lblStorageState)
        Me.boxStorage.Controls.Add(Me.btnStart)
        Me.boxStorage.Controls.Add(Me.btnStop)
        Me.boxStorage.Controls.Add(Me.chkAdvancedStorage)
        Me.boxStorage.Controls.Add(Me.lblStartStorage)
        Me.boxStorage.Controls.Add(Me.pickerStartTime)
        Me.boxStorage.Controls.Add(Me.lblStopStorage)
        Me.boxStorage.Controls.Add(Me.pickerStopTime)
        Me.boxStorage.Controls.Add(Me.lblStorageTimeout)
        Me.boxStorage.Controls.Add(Me.txtSeconds)
        Me.boxStorage.Controls.Add(Me.lblDecimal)
        Me.boxStorage.Controls.Add(Me.rbtnComma)
        Me.boxStorage.Controls.Add(Me.rbtnDot)
        Me.boxStorage.Location = New System.Drawing.Point(304, 12)
        Me.boxStorage.Name = "boxStorage"
        Me.boxStorage.Size = New System.Drawing.Size(270, 300)
        Me.boxStorage.TabIndex = 5
        Me.boxStorage.Text = "Storage"
        '
        'boxFloatFormat
        '
        Me.boxFloatFormat.Controls.Add(Me.rbtnBE)
        Me.boxFloatFormat.Controls.Add(Me.rbtnLE)
        Me.boxFloatFormat.Location = New System.Drawing.Point(304, 322)
        Me.boxFloatFormat.Name = "boxFloatFormat"
        Me.boxFloatFormat.Size = New System.Drawing.Size(270, 60)
        Me.boxFloatFormat.TabIndex = 6
        Me.boxFloatFormat.Text = "Float format"
        '
        'boxTestModbus
        '
        Me.boxTestModbus.Controls.Add(Me.Label2)
        Me.boxTestModbus.Controls.Add(Me.listTestProtocol)
        Me.boxTestModbus.Controls.Add(Me.rbtnTestInteger)
        Me.boxTestModbus.Controls.Add(Me.rbtnTestFloat32)
        Me.boxTestModbus.Controls.Add(Me.btnTestChangeDataFormat)
        Me.boxTestModbus.Controls.Add(Me.Label3)
        Me.boxTestModbus.Controls.Add(Me.listWriteRegister)
        Me.boxTestModbus.Controls.Add(Me.lblWriteRegisterDescription)
        Me.boxTestModbus.Controls.Add(Me.Label4)
        Me.boxTestModbus.Controls.Add(Me.txtWriteValue)
        Me.boxTestModbus.Controls.Add(Me.btnWriteSingleRegister)
        Me.boxTestModbus.Enabled = False
        Me.boxTestModbus.Location = New System.Drawing.Point(586, 12)
        Me.boxTestModbus.Name = "boxTestModbus"
        Me.boxTestModbus.Size = New System.Drawing.Size(278, 250)
        Me.boxTestModbus.TabIndex = 7
        Me.boxTestModbus.Text = "Modbus Test"
        '
        'boxProduction
        '
        Me.boxProduction.Controls.Add(Me.Label5)
        Me.boxProduction.Controls.Add(Me.listProdTipo)
        Me.boxProduction.Controls.Add(Me.Label6)
        Me.boxProduction.Controls.Add(Me.listProdProtocollo)
        Me.boxProduction.Controls.Add(Me.Label7)
        Me.boxProduction.Controls.Add(Me.txtProdWatchDog)
        Me.boxProduction.Controls.Add(Me.Label1)
        Me.boxProduction.Controls.Add(Me.chkProdProtocolloDinamico)
        Me.boxProduction.Controls.Add(Me.Label8)
        Me.boxProduction.Controls.Add(Me.btnProdConfigura)
        Me.boxProduction.Location = New System.Drawing.Point(586, 272)
        Me.boxProduction.Name = "boxProduction"
        Me.boxProduction.Size = New System.Drawing.Size(278, 196)
        Me.boxProduction.TabIndex = 8
        Me.boxProduction.Text = "Production"
        '
        'rbtnCountersRs485
        '
        Me.rbtnCountersRs485.Location = New System.Drawing.Point(12, 22)
        Me.rbtnCountersRs485.Name = "rbtnCountersRs485"
        Me.rbtnCountersRs485.Size = New System.Drawing.Size(125, 22)
        Me.rbtnCountersRs485.TabIndex = 0
        Me.rbtnCountersRs485.Text = "Rs485"
        Me.rbtnCountersRs485.UseVisualStyleBackColor = True
        '
        'rbtnCountersModbusRTU
        '
        Me.rbtnCountersModbusRTU.Location = New System.Drawing.Point(12, 46)
        Me.rbtnCountersModbusRTU.Name = "rbtnCountersModbusRTU"
        Me.rbtnCountersModbusRTU.Size = New System.Drawing.Size(125, 22)
        Me.rbtnCountersModbusRTU.TabIndex = 1
        Me.rbtnCountersModbusRTU.Text = "Modbus RTU"
        Me.rbtnCountersModbusRTU.UseVisualStyleBackColor = True
        '
        'rbtnCountersModbusAscii
        '
        Me.rbtnCountersModbusAscii.Location = New System.Drawing.Point(12, 70)
        Me.rbtnCountersModbusAscii.Name = "rbtnCountersModbusAscii"
        Me.rbtnCountersModbusAscii.Size = New System.Drawing.Size(125, 22)
        Me.rbtnCountersModbusAscii.TabIndex = 2
        Me.rbtnCountersModbusAscii.Text = "Modbus ASCII"
        Me.rbtnCountersModbusAscii.UseVisualStyleBackColor = True
        '
        'chkActive
        '
        Me.chkActive.Location = New System.Drawing.Point(148, 22)
        Me.chkActive.Name = "chkActive"
        Me.chkActive.Size = New System.Drawing.Size(122, 22)
        Me.chkActive.TabIndex = 3
        Me.chkActive.Text = "Active energy"
        Me.chkActive.UseVisualStyleBackColor = True
        '
        'chkReactive
        '
        Me.chkReactive.Location = New System.Drawing.Point(148, 46)
        Me.chkReactive.Name = "chkReactive"
        Me.chkReactive.Size = New System.Drawing.Size(122, 22)
        Me.chkReactive.TabIndex = 4
        Me.chkReactive.Text = "Reactive energy"
        Me.chkReactive.UseVisualStyleBackColor = True
        '
        'btnResetEnergy
        '
        Me.btnResetEnergy.Enabled = False
        Me.btnResetEnergy.Location = New System.Drawing.Point(148, 88)
        Me.btnResetEnergy.Name = "btnResetEnergy"
        Me.btnResetEnergy.Size = New System.Drawing.Size(110, 28)
        Me.btnResetEnergy.TabIndex = 5
        Me.btnResetEnergy.Text = "Reset"
        Me.btnResetEnergy.UseVisualStyleBackColor = True
        '
        'rbtnSetModbusRTU
        '
        Me.rbtnSetModbusRTU.Checked = True
        Me.rbtnSetModbusRTU.Location = New System.Drawing.Point(12, 22)
        Me.rbtnSetModbusRTU.Name = "rbtnSetModbusRTU"
        Me.rbtnSetModbusRTU.Size = New System.Drawing.Size(120, 22)
        Me.rbtnSetModbusRTU.TabIndex = 0
        Me.rbtnSetModbusRTU.Text = "Modbus RTU"
        Me.rbtnSetModbusRTU.UseVisualStyleBackColor = True
        '
        'rbtnSetModbusAscii
        '
        Me.rbtnSetModbusAscii.Location = New System.Drawing.Point(140, 22)
        Me.rbtnSetModbusAscii.Name = "rbtnSetModbusAscii"
        Me.rbtnSetModbusAscii.Size = New System.Drawing.Size(125, 22)
        Me.rbtnSetModbusAscii.TabIndex = 1
        Me.rbtnSetModbusAscii.Text = "Modbus ASCII"
        Me.rbtnSetModbusAscii.UseVisualStyleBackColor = True
        '
        'lblSetAddress
        '
        Me.lblSetAddress.Location = New System.Drawing.Point(12, 54)
        Me.lblSetAddress.Name = "lblSetAddress"
        Me.lblSetAddress.Size = New System.Drawing.Size(112, 21)
        Me.lblSetAddress.TabIndex = 2
        Me.lblSetAddress.Text = "Modbus Address"
        Me.lblSetAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSetAddress
        '
        Me.txtSetAddress.Location = New System.Drawing.Point(130, 54)
        Me.txtSetAddress.MaxLength = 3
        Me.txtSetAddress.Name = "txtSetAddress"
        Me.txtSetAddress.Size = New System.Drawing.Size(135, 20)
        Me.txtSetAddress.TabIndex = 3
        '
        'lblSetSpeed
        '
        Me.lblSetSpeed.Location = New System.Drawing.Point(12, 84)
        Me.lblSetSpeed.Name = "lblSetSpeed"
        Me.lblSetSpeed.Size = New System.Drawing.Size(112, 21)
        Me.lblSetSpeed.TabIndex = 4
        Me.lblSetSpeed.Text = "Baud rate"
        Me.lblSetSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listSetSpeed
        '
        Me.listSetSpeed.Items.AddRange(New Object() {"300", "600", "1200", "2400", "4800", "9600", "19200", "38400"})
        Me.listSetSpeed.Location = New System.Drawing.Point(130, 84)
        Me.listSetSpeed.Name = "listSetSpeed"
        Me.listSetSpeed.Size = New System.Drawing.Size(135, 21)
        Me.listSetSpeed.TabIndex = 5
        Me.listSetSpeed.SelectedIndex = 6
        '
        'lblSetParity
        '
        Me.lblSetParity.Location = New System.Drawing.Point(12, 114)
        Me.lblSetParity.Name = "lblSetParity"
        Me.lblSetParity.Size = New System.Drawing.Size(112, 21)
        Me.lblSetParity.TabIndex = 6
        Me.lblSetParity.Text = "Parity"
        Me.lblSetParity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listSetParity
        '
        Me.listSetParity.Items.AddRange(New Object() {"None", "Even", "Odd"})
        Me.listSetParity.Location = New System.Drawing.Point(130, 114)
        Me.listSetParity.Name = "listSetParity"
        Me.listSetParity.Size = New System.Drawing.Size(135, 21)
        Me.listSetParity.TabIndex = 7
        Me.listSetParity.SelectedIndex = 0
        '
        'lblSetStop
        '
        Me.lblSetStop.Location = New System.Drawing.Point(12, 144)
        Me.lblSetStop.Name = "lblSetStop"
        Me.lblSetStop.Size = New System.Drawing.Size(112, 21)
        Me.lblSetStop.TabIndex = 8
        Me.lblSetStop.Text = "Stop bits"
        Me.lblSetStop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listSetStop
        '
        Me.listSetStop.Items.AddRange(New Object() {"1", "2"})
        Me.listSetStop.Location = New System.Drawing.Point(130, 144)
        Me.listSetStop.Name = "listSetStop"
        Me.listSetStop.Size = New System.Drawing.Size(135, 21)
        Me.listSetStop.TabIndex = 9
        Me.listSetStop.SelectedIndex = 0
        '
        'btnSetSend
        '
        Me.btnSetSend.Location = New System.Drawing.Point(130, 178)
        Me.btnSetSend.Name = "btnSetSend"
        Me.btnSetSend.Size = New System.Drawing.Size(135, 28)
        Me.btnSetSend.TabIndex = 10
        Me.btnSetSend.Text = "Send"
        Me.btnSetSend.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(12, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(112, 21)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Change to"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbModbusLan
        '
        Me.cmbModbusLan.Items.AddRange(New Object() {"Modbus", "Rs485"})
        Me.cmbModbusLan.Location = New System.Drawing.Point(130, 24)
        Me.cmbModbusLan.Name = "cmbModbusLan"
        Me.cmbModbusLan.Size = New System.Drawing.Size(135, 21)
        Me.cmbModbusLan.TabIndex = 1
        Me.cmbModbusLan.SelectedIndex = 0
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(12, 54)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(112, 21)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Byte order"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbIntelMotorola
        '
        Me.cmbIntelMotorola.Items.AddRange(New Object() {"Intel", "Motorola"})
        Me.cmbIntelMotorola.Location = New System.Drawing.Point(130, 54)
        Me.cmbIntelMotorola.Name = "cmbIntelMotorola"
        Me.cmbIntelMotorola.Size = New System.Drawing.Size(135, 21)
        Me.cmbIntelMotorola.TabIndex = 3
        Me.cmbIntelMotorola.SelectedIndex = 0
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(12, 84)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(112, 21)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Interface ID"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtLanID
        '
        Me.txtLanID.Location = New System.Drawing.Point(130, 84)
        Me.txtLanID.MaxLength = 8
        Me.txtLanID.Name = "txtLanID"
        Me.txtLanID.Size = New System.Drawing.Size(135, 20)
        Me.txtLanID.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.txtLanID, "The 8-character ID of the interface")
        '
        'btnChip
        '
        Me.btnChip.Location = New System.Drawing.Point(130, 122)
        Me.btnChip.Name = "btnChip"
        Me.btnChip.Size = New System.Drawing.Size(135, 28)
        Me.btnChip.TabIndex = 6
        Me.btnChip.Text = "Change"
        Me.btnChip.UseVisualStyleBackColor = True
        '
        'lblStorageState
        '
        Me.lblStorageState.Location = New System.Drawing.Point(12, 22)
        Me.lblStorageState.Name = "lblStorageState"
        Me.lblStorageState.Size = New System.Drawing.Size(246, 20)
        Me.lblStorageState.TabIndex = 0
        Me.lblStorageState.Text = "State: INACTIVE"
        Me.lblStorageState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(12, 46)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(110, 28)
        Me.btnStart.TabIndex = 1
        Me.btnStart.Text = "Start"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Enabled = False
        Me.btnStop.Location = New System.Drawing.Point(134, 46)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(110, 28)
        Me.btnStop.TabIndex = 2
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'chkAdvancedStorage
        '
        Me.chkAdvancedStorage.Location = New System.Drawing.Point(12, 84)
        Me.chkAdvancedStorage.Name = "chkAdvancedStorage"
        Me.chkAdvancedStorage.Size = New System.Drawing.Size(246, 22)
        Me.chkAdvancedStorage.TabIndex = 3
        Me.chkAdvancedStorage.Text = "Advanced settings"
        Me.chkAdvancedStorage.UseVisualStyleBackColor = True
        '
        'lblStartStorage
        '
        Me.lblStartStorage.Location = New System.Drawing.Point(12, 110)
        Me.lblStartStorage.Name = "lblStartStorage"
        Me.lblStartStorage.Size = New System.Drawing.Size(246, 16)
        Me.lblStartStorage.TabIndex = 4
        Me.lblStartStorage.Text = "Start time"
        '
        'pickerStartTime
        '
        Me.pickerStartTime.CustomFormat = "dd/MM/yyyy HH:mm:ss"
        Me.pickerStartTime.Enabled = False
        Me.pickerStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickerStartTime.Location = New System.Drawing.Point(12, 128)
        Me.pickerStartTime.Name = "pickerStartTime"
        Me.pickerStartTime.Size = New System.Drawing.Size(246, 20)
        Me.pickerStartTime.TabIndex = 5
        '
        'lblStopStorage
        '
        Me.lblStopStorage.Location = New System.Drawing.Point(12, 156)
        Me.lblStopStorage.Name = "lblStopStorage"
        Me.lblStopStorage.Size = New System.Drawing.Size(246, 16)
        Me.lblStopStorage.TabIndex = 6
        Me.lblStopStorage.Text = "Stop time"
        '
        'pickerStopTime
        '
        Me.pickerStopTime.CustomFormat = "dd/MM/yyyy HH:mm:ss"
        Me.pickerStopTime.Enabled = False
        Me.pickerStopTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickerStopTime.Location = New System.Drawing.Point(12, 174)
        Me.pickerStopTime.Name = "pickerStopTime"
        Me.pickerStopTime.Size = New System.Drawing.Size(246, 20)
        Me.pickerStopTime.TabIndex = 7
        '
        'lblStorageTimeout
        '
        Me.lblStorageTimeout.Location = New System.Drawing.Point(12, 206)
        Me.lblStorageTimeout.Name = "lblStorageTimeout"
        Me.lblStorageTimeout.Size = New System.Drawing.Size(180, 21)
        Me.lblStorageTimeout.TabIndex = 8
        Me.lblStorageTimeout.Text = "Storage time (sec.)"
        Me.lblStorageTimeout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSeconds
        '
        Me.txtSeconds.Enabled = False
        Me.txtSeconds.Location = New System.Drawing.Point(198, 206)
        Me.txtSeconds.MaxLength = 5
        Me.txtSeconds.Name = "txtSeconds"
        Me.txtSeconds.Size = New System.Drawing.Size(60, 20)
        Me.txtSeconds.TabIndex = 9
        Me.txtSeconds.Text = "60"
        '
        'lblDecimal
        '
        Me.lblDecimal.Location = New System.Drawing.Point(12, 238)
        Me.lblDecimal.Name = "lblDecimal"
        Me.lblDecimal.Size = New System.Drawing.Size(246, 16)
        Me.lblDecimal.TabIndex = 10
        Me.lblDecimal.Text = "Decimal separator"
        '
        'rbtnComma
        '
        Me.rbtnComma.Location = New System.Drawing.Point(12, 258)
        Me.rbtnComma.Name = "rbtnComma"
        Me.rbtnComma.Size = New System.Drawing.Size(110, 22)
        Me.rbtnComma.TabIndex = 11
        Me.rbtnComma.Text = "Comma"
        Me.rbtnComma.UseVisualStyleBackColor = True
        '
        'rbtnDot
        '
        Me.rbtnDot.Checked = True
        Me.rbtnDot.Location = New System.Drawing.Point(134, 258)
        Me.rbtnDot.Name = "rbtnDot"
        Me.rbtnDot.Size = New System.Drawing.Size(110, 22)
        Me.rbtnDot.TabIndex = 12
        Me.rbtnDot.Text = "Dot"
        Me.rbtnDot.UseVisualStyleBackColor = True
        '
        'rbtnBE
        '
        Me.rbtnBE.Checked = True
        Me.rbtnBE.Location = New System.Drawing.Point(12, 24)
        Me.rbtnBE.Name = "rbtnBE"
        Me.rbtnBE.Size = New System.Drawing.Size(110, 22)
        Me.rbtnBE.TabIndex = 0
        Me.rbtnBE.Text = "BE"
        Me.rbtnBE.UseVisualStyleBackColor = True
        '
        'rbtnLE
        '
        Me.rbtnLE.Location = New System.Drawing.Point(134, 24)
        Me.rbtnLE.Name = "rbtnLE"
        Me.rbtnLE.Size = New System.Drawing.Size(110, 22)
        Me.rbtnLE.TabIndex = 1
        Me.rbtnLE.Text = "LE"
        Me.rbtnLE.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 21)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Protocol"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listTestProtocol
        '
        Me.listTestProtocol.Items.AddRange(New Object() {"Modbus RTU", "Modbus ASCII"})
        Me.listTestProtocol.Location = New System.Drawing.Point(100, 24)
        Me.listTestProtocol.Name = "listTestProtocol"
        Me.listTestProtocol.Size = New System.Drawing.Size(165, 21)
        Me.listTestProtocol.TabIndex = 1
        Me.listTestProtocol.SelectedIndex = 0
        '
        'rbtnTestInteger
        '
        Me.rbtnTestInteger.Location = New System.Drawing.Point(100, 54)
        Me.rbtnTestInteger.Name = "rbtnTestInteger"
        Me.rbtnTestInteger.Size = New System.Drawing.Size(80, 22)
        Me.rbtnTestInteger.TabIndex = 2
        Me.rbtnTestInteger.Text = "Integer"
        Me.rbtnTestInteger.UseVisualStyleBackColor = True
        '
        'rbtnTestFloat32
        '
        Me.rbtnTestFloat32.Checked = True
        Me.rbtnTestFloat32.Location = New System.Drawing.Point(185, 54)
        Me.rbtnTestFloat32.Name = "rbtnTestFloat32"
        Me.rbtnTestFloat32.Size = New System.Drawing.Size(80, 22)
        Me.rbtnTestFloat32.TabIndex = 3
        Me.rbtnTestFloat32.Text = "Float32"
        Me.rbtnTestFloat32.UseVisualStyleBackColor = True
        '
        'btnTestChangeDataFormat
        '
        Me.btnTestChangeDataFormat.Location = New System.Drawing.Point(100, 80)
        Me.btnTestChangeDataFormat.Name = "btnTestChangeDataFormat"
        Me.btnTestChangeDataFormat.Size = New System.Drawing.Size(165, 28)
        Me.btnTestChangeDataFormat.TabIndex = 4
        Me.btnTestChangeDataFormat.Text = "Change data format"
        Me.btnTestChangeDataFormat.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 21)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Register"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listWriteRegister
        '
        Me.listWriteRegister.Items.AddRange(New Object() {"4112", "4113", "4114", "4115", "4116", "4117", "4118", "4119"})
        Me.listWriteRegister.Location = New System.Drawing.Point(100, 124)
        Me.listWriteRegister.Name = "listWriteRegister"
        Me.listWriteRegister.Size = New System.Drawing.Size(165, 21)
        Me.listWriteRegister.TabIndex = 6
        Me.listWriteRegister.SelectedIndex = 0
        '
        'lblWriteRegisterDescription
        '
        Me.lblWriteRegisterDescription.Location = New System.Drawing.Point(100, 150)
        Me.lblWriteRegisterDescription.Name = "lblWriteRegisterDescription"
        Me.lblWriteRegisterDescription.Size = New System.Drawing.Size(165, 18)
        Me.lblWriteRegisterDescription.TabIndex = 7
        Me.lblWriteRegisterDescription.Text = "Protocol type"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 174)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(86, 21)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Value"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtWriteValue
        '
        Me.txtWriteValue.Location = New System.Drawing.Point(100, 174)
        Me.txtWriteValue.Name = "txtWriteValue"
        Me.txtWriteValue.Size = New System.Drawing.Size(165, 20)
        Me.txtWriteValue.TabIndex = 9
        '
        'btnWriteSingleRegister
        '
        Me.btnWriteSingleRegister.Location = New System.Drawing.Point(100, 206)
        Me.btnWriteSingleRegister.Name = "btnWriteSingleRegister"
        Me.btnWriteSingleRegister.Size = New System.Drawing.Size(165, 28)
        Me.btnWriteSingleRegister.TabIndex = 10
        Me.btnWriteSingleRegister.Text = "Write register"
        Me.btnWriteSingleRegister.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(86, 21)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Type"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listProdTipo
        '
        Me.listProdTipo.Items.AddRange(New Object() {"Analizzatore", "Contatore"})
        Me.listProdTipo.Location = New System.Drawing.Point(100, 24)
        Me.listProdTipo.Name = "listProdTipo"
        Me.listProdTipo.Size = New System.Drawing.Size(165, 21)
        Me.listProdTipo.TabIndex = 1
        Me.listProdTipo.SelectedIndex = 0
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 54)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 21)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Protocol"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listProdProtocollo
        '
        Me.listProdProtocollo.Items.AddRange(New Object() {"Rs485", "Modbus RTU", "Trasparente"})
        Me.listProdProtocollo.Location = New System.Drawing.Point(100, 54)
        Me.listProdProtocollo.Name = "listProdProtocollo"
        Me.listProdProtocollo.Size = New System.Drawing.Size(165, 21)
        Me.listProdProtocollo.TabIndex = 3
        Me.listProdProtocollo.SelectedIndex = 0
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 84)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(86, 21)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Watchdog"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtProdWatchDog
        '
        Me.txtProdWatchDog.Location = New System.Drawing.Point(100, 84)
        Me.txtProdWatchDog.MaxLength = 3
        Me.txtProdWatchDog.Name = "txtProdWatchDog"
        Me.txtProdWatchDog.Size = New System.Drawing.Size(60, 20)
        Me.txtProdWatchDog.TabIndex = 5
        Me.txtProdWatchDog.Text = "0"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(166, 84)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 21)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "(0 - 999)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkProdProtocolloDinamico
        '
        Me.chkProdProtocolloDinamico.Location = New System.Drawing.Point(100, 114)
        Me.chkProdProtocolloDinamico.Name = "chkProdProtocolloDinamico"
        Me.chkProdProtocolloDinamico.Size = New System.Drawing.Size(18, 21)
        Me.chkProdProtocolloDinamico.TabIndex = 7
        Me.chkProdProtocolloDinamico.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(120, 114)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(145, 21)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Dynamic protocol"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnProdConfigura
        '
        Me.btnProdConfigura.Location = New System.Drawing.Point(100, 150)
        Me.btnProdConfigura.Name = "btnProdConfigura"
        Me.btnProdConfigura.Size = New System.Drawing.Size(165, 28)
        Me.btnProdConfigura.TabIndex = 9
        Me.btnProdConfigura.Text = "Configure"
        Me.btnProdConfigura.UseVisualStyleBackColor = True
        '
        'DiagMenu
        '
        Me.DiagMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.DiagCopy})
        '
        'DiagCopy
        '
        Me.DiagCopy.Index = 0
        Me.DiagCopy.Text = "Copy"
        '
        'ReadingsMenu
        '
        Me.ReadingsMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ReadingsCopy})
        '
        'ReadingsCopy
        '
        Me.ReadingsCopy.Index = 0
        Me.ReadingsCopy.Text = "Copy"
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.ShowNewFolderButton = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 680)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Rs485-Modbus Master"
        CType(Me.picDordanor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSiemens, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBradeza, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picGarneno, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAlsara, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLanvovex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.tabCounters.ResumeLayout(False)
        Me.tabCounters.PerformLayout()
        Me.tabCommunication.ResumeLayout(False)
        Me.tabCommunication.PerformLayout()
        Me.tabSettings.ResumeLayout(False)
        Me.tabSettings.PerformLayout()
        Me.boxCountersList.ResumeLayout(False)
        Me.boxCountersList.PerformLayout()
        Me.boxManagement.ResumeLayout(False)
        Me.boxManagement.PerformLayout()
        Me.boxPCCom.ResumeLayout(False)
        Me.boxPCCom.PerformLayout()
        Me.pnlProtocol.ResumeLayout(False)
        Me.pnlProtocol.PerformLayout()
        Me.boxEnergy.ResumeLayout(False)
        Me.boxEnergy.PerformLayout()
        Me.boxSetModbus.ResumeLayout(False)
        Me.boxSetModbus.PerformLayout()
        Me.boxChip.ResumeLayout(False)
        Me.boxChip.PerformLayout()
        Me.boxStorage.ResumeLayout(False)
        Me.boxStorage.PerformLayout()
        Me.boxFloatFormat.ResumeLayout(False)
        Me.boxFloatFormat.PerformLayout()
        Me.boxTestModbus.ResumeLayout(False)
        Me.boxTestModbus.PerformLayout()
        Me.boxProduction.ResumeLayout(False)
        Me.boxProduction.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
