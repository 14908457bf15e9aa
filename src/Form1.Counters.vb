' Keeps the counter list and the serial settings in two XML files in the install folder and fills
' the form from them. Form1_Load finds that folder, creates default files if they are missing,
' then calls GetSettings. Setting the protocol radio buttons there fires their CheckedChanged
' handlers, which fill the poll and counter lists. myHashPoll holds the ticked counters by alias.
' It is saved back to counters.xml by SetPolls when the protocol switches and when the form
' closes. Traffic events from myRMP go through DumpString into the status list.
Imports Microsoft.Win32
Imports System.Threading
Imports System.ComponentModel
Imports System.IO
Imports System.Timers


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Property IpSelectedLanServer() As String
        Get
            Return _ipSelectedLanServer
        End Get
        Set(ByVal Value As String)
            _ipSelectedLanServer = Value
        End Set
    End Property

    ''' <summary>
    ''' Folder that holds settings.xml and counters.xml. Form1_Load sets it from the registry or the
    ''' startup folder.
    ''' </summary>
    Public Property PathXml() As String
        Get
            Return _PathXml
        End Get
        Set(ByVal Value As String)
            _PathXml = Value
        End Set
    End Property

    ''' <summary>
    ''' Full path of counters.xml, built in Form1_Load from PathXml. Every counter read and write
    ''' below goes through it.
    ''' </summary>
    Public Property CountersXml() As String
        Get
            Return _CountersXml
        End Get
        Set(ByVal Value As String)
            _CountersXml = Value
        End Set
    End Property

    Public Property SecondaryAdr() As String
        Get
            Return _SecondaryAdr
        End Get
        Set(ByVal Value As String)
            _SecondaryAdr = Value
        End Set
    End Property

    Public Property SubnetMask() As String
        Get
            Return _subnetmask
        End Get
        Set(ByVal Value As String)
            _subnetmask = Value
        End Set
    End Property

    Public Property IPServer() As String
        Get
            Return _IPServer
        End Get
        Set(ByVal Value As String)
            _IPServer = Value
        End Set
    End Property

    Public Property IPGateway() As String
        Get
            Return _iPGateway
        End Get
        Set(ByVal Value As String)
            _iPGateway = Value
        End Set
    End Property

    ''' <summary>
    ''' Shows the not-found message itself, so callers only need to stop on False.
    ''' </summary>
    Private Function CheckCountersXml() As Boolean
        If System.IO.File.Exists(CountersXml) = False Then
            MsgBox(myMsg.GetString(UserMessages.Codes.FILE_NOT_FOUND), MsgBoxStyle.Critical)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns True only for a non-empty string of hex digits in either case: "1aF" passes, while
    ''' "" and "0x1" fail.
    ''' </summary>
    Private Function CheckHexField(ByVal sField As String) As Boolean
        Dim n As Integer

        ' Empty String
        If sField.Length = 0 Then
            Return False
        End If

        ' Check if hexadecimal
        For n = 0 To sField.Length - 1
            If System.Uri.IsHexDigit(sField.Chars(n)) = False Then
                Return False
            End If
        Next

        Return True
    End Function
    ''' <summary>
    ''' Writes the direction prefix as its own status line, then the bytes. In hex mode each byte is
    ''' padded to two digits ("A" becomes "0A ") and a line is flushed every 16 bytes. In text mode
    ''' CR and LF become the markers &lt;CR&gt; and &lt;LF&gt;, and other bytes become one character
    ''' each. Any tail shorter than a full line is flushed at the end.
    ''' </summary>
    Private Sub DumpString(ByVal bsBuffer As Byte(), ByVal nLength As Integer, ByVal bHex As Boolean, ByVal sDirection As String)
        Dim i As Integer
        Dim s As String = ""

        UpdateStatus(sDirection)

        For i = 0 To nLength - 1
            If bHex = True Then
                ' ToString("X") drops leading zeros, so one-digit values get a "0" in front to
                ' keep the columns even.
                s = s & (IIf(bsBuffer(i).ToString("X").Length = 1, "0", "") & bsBuffer(i).ToString("X") & " ")
                If (i + 1) Mod 16 = 0 Then
                    UpdateStatus(s)
                    s = ""
                End If
            Else
                If bsBuffer(i) = 13 Then
                    s += "<CR>"
                ElseIf bsBuffer(i) = 10 Then
                    s += "<LF>"
                Else
                    s = s + ChrW(bsBuffer(i))
                    ' The length check follows only ordinary characters, so a run of CR/LF markers
                    ' can push a line past 50 before it is flushed.
                    If s.Length >= 50 Then
                        UpdateStatus(s)
                        s = ""
                    End If
                End If
            End If
        Next
        If s.Length > 0 Then
            UpdateStatus(s)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds both counter combo boxes and myHashCounters from counters.xml, keeping only
    ''' counters whose type matches the selected protocol. Both boxes get the same aliases in file
    ''' order.
    ''' </summary>
    Private Sub FillInCounterLists()
        Dim rTargetList(1) As System.Windows.Forms.ComboBox
        Dim x As Integer
        Dim myNode As System.Xml.XmlNode
        Dim xDoc As New System.Xml.XmlDocument
        Dim sType As String

        rTargetList(0) = listCounters
        rTargetList(1) = listCmdCounters
        xDoc.Load(CountersXml)
        For x = 0 To 1
            rTargetList(x).Items.Clear()
            rTargetList(x).Text = myMsg.sSelect
        Next
        ' Any state other than Rs485 is treated as Modbus, so the string must match the type
        ' values written into counters.xml exactly.
        If rbtnRs485.Checked = True Then
            sType = "Rs485"
        Else
            sType = "Modbus"
        End If
        myHashCounters.Clear()
        For Each myNode In xDoc.DocumentElement.ChildNodes
            ' A counter node without a type or id element yields Nothing here, and reading
            ' InnerText on it throws out of this method.
            If myNode("type").InnerText = sType Then
                ' The alias is the node's first attribute, and it maps to the text of its id
                ' element.
                myHashCounters.Add(myNode.Attributes.Item(0).Value, myNode("id").InnerText)
                For x = 0 To 1
                    rTargetList(x).Items.Add(myNode.Attributes.Item(0).Value)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the poll checklist, myHashPoll and the readings combo for the current protocol. A
    ''' counter whose poll element is "Yes" is ticked, entered in myHashPoll and offered for
    ''' display. btnRead is enabled only if at least one counter is ticked.
    ''' </summary>
    Private Sub FillInPollList()
        Dim myNode As System.Xml.XmlNode
        Dim xDoc As New System.Xml.XmlDocument
        Dim sType As String

        xDoc.Load(CountersXml)
        If rbtnRs485.Checked = True Then
            sType = "Rs485"
        Else
            sType = "Modbus"
        End If
        myHashPoll.Clear()
        listPoll.Items.Clear()
        listDisplayReadings.Items.Clear()
        listDisplayReadings.Text = myMsg.sSelect
        btnRead.Enabled = False
        For Each myNode In xDoc.DocumentElement.ChildNodes
            If myNode("type").InnerText = sType Then
                ' First add the item to the list.
                listPoll.Items.Add(myNode.Attributes.Item(0).Value)
                ' Now we will handle the Poll flag.  
                'PREVIOUSLY when searching the correct counter in the counters.xml, we didn't add the item to the list of counters
                'Actually we do the same: if the counter was specified to be polled we will add it and mark the checkbox instead
                If myNode("poll").InnerText = "Yes" Then
                    ' The item was just added, so it is the last one, at Count - 1.
                    listPoll.SetItemChecked(listPoll.Items.Count - 1, True)
                    myHashPoll.Add(myNode.Attributes.Item(0).Value, myNode("id").InnerText)
                    listDisplayReadings.Items.Add(myNode.Attributes.Item(0).Value)
                    btnRead.Enabled = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Settings go to settings.xml. Ticked counters are written as poll flags for the protocol
    ''' still selected, so FillInPollList restores them on the next start.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        SetSettings()
        SetPolls(IIf(rbtnRs485.Checked, "Rs485", "Modbus"))
    End Sub

    Private Sub myTest()
        Dim myBuffer(3) As Byte
        Dim myInt As Int32 = Convert.ToInt32("40490FDB", 16)
        Dim myS As String
        Dim mySingle As Double = 3.141592653589793

        myS = mySingle.ToString("R")
        myS = Format(mySingle, "#,##0.00")

        mySingle = 3.1415
        myBuffer(0) = CType(mySingle, Int64) And &HFF
        myBuffer(1) = (CType(mySingle, Int64) >> 8) And &HFF
        myBuffer(2) = (CType(mySingle, Int64) >> 16) And &HFF
        myBuffer(3) = (CType(mySingle, Int64) >> 24) And &HFF

        myInt = &H43643670
        myBuffer(3) = &H43
        myBuffer(2) = &H66
        myBuffer(1) = &H7D
        myBuffer(0) = &H70
        mySingle = BitConverter.ToSingle(myBuffer, 0)
        myS = Format(mySingle, "F")

        mySingle = 2.104518211E+09
        myS = Format(mySingle, "F")
        mySingle = 1.887257446E+09
        myS = Format(mySingle, "F")

        mySingle = 3.1415
        myInt = Convert.ToInt32("435C9B65", 16)
        mySingle = Convert.ToSingle(myInt)
        myInt = Convert.ToInt32("5C43659B", 16)
        mySingle = Convert.ToSingle(myInt)
        myInt = Convert.ToInt32("659B5C43", 16)
        mySingle = Convert.ToSingle(myInt)

        myBuffer(0) = &H0
        myBuffer(1) = &H0
        myBuffer(2) = &H9B
        myBuffer(3) = &H65
    End Sub

    ''' <summary>
    ''' Startup order matters. CountersXml must be set and both files must exist before GetSettings,
    ''' because the radio-button handlers it fires load counters.xml.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim myKey, myDir As RegistryKey
        Dim sCustomer As String
        Dim file As System.IO.StreamWriter
        Dim sCurCulture As String
        Dim n As Integer
        Dim i As Integer

        ' Get Current Culture
        sCurCulture = System.Windows.Forms.Application.CurrentCulture.Name

        ' Load labels based on culture
        myMsg.LoadLabels(sCurCulture)
        ' myRMP is given the same culture name as the labels.
        myRMP.Language = sCurCulture

        ' Get name from registry
        PathXml = System.Windows.Forms.Application.StartupPath
        ' With no registry key, the startup folder is kept. With a key present but an empty or
        ' missing Path folder, the application exits instead of falling back.
        myKey = Registry.LocalMachine
        myDir = myKey.OpenSubKey("Software\Dordanor\Modbus Master")
        If IsNothing(myDir) Then
            PathXml = System.Windows.Forms.Application.StartupPath
        Else
            PathXml = myDir.GetValue("Path")
            If PathXml = "" Or Directory.Exists(PathXml) = False Then
                MsgBox(myMsg.GetString(UserMessages.Codes.MISSING_INSTALL_FOLDER), MsgBoxStyle.Critical)
                System.Windows.Forms.Application.Exit()
                Exit Sub
            End If
            sCustomer = myDir.GetValue("Customer")
            myDir.Close()
            ' Shows one logo picture for the Customer value, with two accepted spellings for each.
            ' Any other value, or none, shows no logo.
            Select Case sCustomer
                Case "Dordanor"
                    Me.picDordanor.Visible = True
                Case "dordanor"
                    Me.picDordanor.Visible = True
                Case "alsara"
                    Me.picAlsara.Visible = True
                Case "Alsara"
                    Me.picAlsara.Visible = True
                Case "siemens"
                    Me.picSiemens.Visible = True
                Case "Siemens"
                    Me.picSiemens.Visible = True
                Case "lanvovex"
                    Me.picLanvovex.Visible = True
                Case "Lanvovex"
                    Me.picLanvovex.Visible = True
                Case "BRADEZA"
                    Me.picBradeza.Visible = True
                Case "Bradeza"
                    Me.picBradeza.Visible = True
                Case "Garneno"
                    Me.picGarneno.Visible = True
                Case "garneno"
                    Me.picGarneno.Visible = True
            End Select
        End If

        ' Storage fires every 60 s and repeats. The reading timer fires once after 10 s and must
        ' be started again for each wait. Elapsed runs on the UI thread, through the form as
        ' SynchronizingObject, since both handlers touch controls.
        myStorageTimer = New Timers.Timer(60000)
        AddHandler myStorageTimer.Elapsed, AddressOf Me.StorageTimeout
        myStorageTimer.AutoReset = True
        myStorageTimer.SynchronizingObject = Me

        myReadingTimer = New Timers.Timer(10000)
        AddHandler myReadingTimer.Elapsed, AddressOf Me.ReadingTimeout
        myReadingTimer.AutoReset = False
        myReadingTimer.SynchronizingObject = Me


        ' Traffic in both directions and the diagnostics from myRMP all end up as lines in
        ' lstStatus.
        AddHandler myRMP.MsgReceived, AddressOf MsgReceived
        AddHandler myRMP.MsgSent, AddressOf MsgSent
        AddHandler myRMP.MsgDiagnostic, AddressOf UpdateStatus
        CountersXml = PathXml & "\counters.xml"
        ' we create two files in the beginning 
        If Not System.IO.File.Exists(PathXml & "\settings.xml") Then
            file = System.IO.File.CreateText(PathXml & "\settings.xml")
            file.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
            file.WriteLine("<settings>")
            file.WriteLine("  <com_port>COM1</com_port>")
            file.WriteLine("  <com_speed>19200</com_speed>")
            file.WriteLine("  <com_parity>None</com_parity>")
            file.WriteLine("  <com_stop_bits>1</com_stop_bits>")
            file.WriteLine("  <protocol>Modbus</protocol>")
            file.WriteLine("  <type>RTU</type>")
            file.WriteLine("</settings>")
            file.Close()
        End If
        If Not System.IO.File.Exists(CountersXml) Then
            file = System.IO.File.CreateText(CountersXml)
            ' An empty counters root, so the loops over ChildNodes find nothing rather than
            ' failing.
            file.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<counters>" & vbCrLf & "</counters>" & vbCrLf)
            file.Close()
        End If

        ' Set labels based on language
        SetLabels()

        GetSettings()
        ' A production.txt file in the startup folder shows the test and production boxes. Without
        ' it those boxes are hidden. If Modbus is then selected, the protocol radio buttons are
        ' hidden too, which leaves the user with Modbus only.
        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\production.txt") Then
            boxTestModbus.Visible = True
            boxProduction.Visible = True
            boxChip.Visible = True
            rbtnProtOldRs485.Visible = True
            boxFloatFormat.Visible = True
        Else
            boxTestModbus.Visible = False
            boxProduction.Visible = False
            boxChip.Visible = False
            rbtnProtOldRs485.Visible = False
            boxFloatFormat.Visible = False
            ' Remove Rs485 functionality
            If rbtnModbus.Checked = True Then
                rbtnRs485.Visible = False
                rbtnCountersRs485.Visible = False
                rbtnProtRs485.Visible = False
                rbtnModbus.Visible = False
            End If
        End If
        CleanUpCounterPage()
        UpdateStatus("Ready")

        SetCPanelControls(CPANEL_NEW, False, True, False, False)

        'Initialize the storageheaders based on the values
        For n = 0 To 3
            ' GetQuantity reads from the type set here, so CounterType must be set before the
            ' inner loop.
            myRMP.CounterType = n
            i = 0
            sStorageHeaders(n) = "Date;Time;"
            While myRMP.GetQuantity(i) <> ""
                sStorageHeaders(n) += RTrim(myRMP.GetQuantity(i)) & ";"
                i += 1
            End While
        Next
        TabControl1.Refresh()
    End Sub

    ''' <summary>
    ''' Fills sID, sType and sPoll for the counter whose ID attribute equals the alias, and returns
    ''' True. If there is no such counter, myNode is Nothing and the first access throws, so the
    ''' catch returns False. The ByRef values may then be partly filled.
    ''' </summary>
    Private Function GetCounterRecord(ByVal sAlias As String, ByRef sID As String, ByRef sType As String, ByRef sPoll As String) As Boolean
        Dim xDoc As New System.Xml.XmlDocument
        xDoc.Load(CountersXml)

        Dim myRoot As System.Xml.XmlNode = xDoc.DocumentElement
        Dim myNode As System.Xml.XmlNode
        myNode = myRoot.SelectSingleNode("counter[@ID=" & XPathLiteral(sAlias) & "]")
        Try
            sID = myNode("id").InnerText
            sType = myNode("type").InnerXml
            sPoll = myNode("poll").InnerXml
        Catch
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Quotes an alias for the XPath queries. Each apostrophe in it is joined in through concat.
    ''' </summary>
    Private Function XPathLiteral(ByVal sText As String) As String
        ' Wrapping in concat keeps apostrophes usable. For example, O'Neil gives concat('O', "'",
        ' 'Neil', ''), and abc gives concat('abc', ''). The trailing '' gives concat at least two
        ' arguments even when the alias has no apostrophe.
        Return "concat('" & Replace(sText, "'", "', ""'"", '") & "', '')"
    End Function

    ''' <summary>
    ''' Copies settings.xml into the COM controls and protocol buttons, and returns True. A missing
    ''' element throws, and the catch resets every control to the defaults and returns False. The
    ''' file itself must load, because Load is outside the Try.
    ''' </summary>
    Private Function GetSettings() As Boolean
        Dim xDoc As New System.Xml.XmlDocument
        xDoc.Load(PathXml & "\settings.xml")
        Dim myRoot As System.Xml.XmlNode = xDoc.DocumentElement
        Try
            listCOMPort.Text = myRoot("com_port").InnerXml
            listCOMBaudRate.Text = myRoot("com_speed").InnerXml
            listCOMParity.Text = myRoot("com_parity").InnerXml
            listCOMStopBits.Text = myRoot("com_stop_bits").InnerXml
            ' Checking a protocol button fires its CheckedChanged handler, which refills the poll
            ' and counter lists from counters.xml.
            If myRoot("protocol").InnerXml = "Rs485" Then
                rbtnRs485.Checked = True
            Else
                rbtnModbus.Checked = True
            End If
            ' SetSettings writes "Rs485" as the type for Rs485. That matches neither branch, so
            ' the Modbus type buttons are left as they are.
            If myRoot("type").InnerXml = "RTU" Then
                rbtnProtModbusRTU.Checked = True
                rbtnCountersModbusRTU.Checked = True
            ElseIf myRoot("type").InnerXml = "Ascii" Then
                rbtnProtModbusAscii.Checked = True
                rbtnCountersModbusAscii.Checked = True
            End If
        Catch
            listCOMPort.Text = "COM1"
            listCOMBaudRate.Text = "19200"
            listCOMParity.Text = "None"
            listCOMStopBits.Text = "1"
            rbtnModbus.Checked = True
            rbtnProtModbusRTU.Checked = True
            rbtnCountersModbusRTU.Checked = True
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Only the first nLength bytes are shown, because the received buffer can be longer than the
    ''' message.
    ''' </summary>
    Private Sub MsgReceived(ByVal myBuffer As Byte(), ByVal nLength As Integer, ByVal bHex As Boolean)
        DumpString(myBuffer, nLength, bHex, "RX << ")
    End Sub

    ''' <summary>
    ''' A sent buffer is dumped whole.
    ''' </summary>
    Private Sub MsgSent(ByVal myBuffer As Byte(), ByVal bHex As Boolean)
        DumpString(myBuffer, myBuffer.Length, bHex, "TX >> ")
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires on the button being unchecked, so all work happens only in the
    ''' checked branch.
    ''' </summary>
    Private Sub rbtnModbus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnModbus.CheckedChanged
        If rbtnModbus.Checked = True Then
            lblCounterID.Text = myMsg.sModbusAddress
            lblSettingsID.Text = myMsg.sModbusAddress & ": ---"
            rbtnProtRs485.Enabled = False
            rbtnProtModbusRTU.Enabled = True
            rbtnProtModbusRTU.Checked = True
            rbtnProtModbusAscii.Enabled = True
            listCOMBaudRate.Enabled = True
            lblCOMBaudRate.Enabled = True
            listCOMParity.Enabled = True
            lblCOMParity.Enabled = True
            listCOMStopBits.Enabled = True
            lblCOMStopBits.Enabled = True
            rbtnCountersRs485.Enabled = False
            rbtnCountersModbusRTU.Enabled = True
            rbtnCountersModbusRTU.Checked = True
            rbtnCountersModbusAscii.Enabled = True
            boxSetModbus.Enabled = True
            boxEnergy.Enabled = False
            ' The poll flags still held in myHashPoll belong to the protocol being left, so they
            ' are saved under "Rs485" before FillInPollList clears and rebuilds the table.
            ' Reversing these calls would lose them. At start the poll list is still empty and
            ' holds no flags to save.
            If listPoll.Items.Count > 0 Then SetPolls("Rs485")
            FillInPollList()
            FillInCounterLists()
        End If
    End Sub
    ''' <summary>
    ''' Rs485 runs at fixed line settings. The COM controls are forced to 19200, None and 1 and then
    ''' locked.
    ''' </summary>
    Private Sub rbtnRs485_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnRs485.CheckedChanged
        If rbtnRs485.Checked = True Then
            lblCounterID.Text = myMsg.sCounterID
            lblSettingsID.Text = myMsg.sCounterID & ": ---"
            rbtnProtRs485.Enabled = True
            rbtnProtRs485.Checked = True
            rbtnProtModbusRTU.Enabled = False
            rbtnProtModbusAscii.Enabled = False
            rbtnCountersRs485.Enabled = True
            rbtnCountersRs485.Checked = True
            rbtnCountersModbusRTU.Enabled = False
            rbtnCountersModbusAscii.Enabled = False
            boxSetModbus.Enabled = False
            boxEnergy.Enabled = False
            listCOMBaudRate.Enabled = False
            lblCOMBaudRate.Enabled = False
            listCOMBaudRate.Text = "19200"
            listCOMParity.Enabled = False
            lblCOMParity.Enabled = False
            listCOMParity.Text = "None"
            listCOMStopBits.Enabled = False
            lblCOMStopBits.Enabled = False
            listCOMStopBits.Text = "1"
            ' The same order as in the Modbus handler. The flags still in myHashPoll belong to
            ' Modbus and are saved under that type before the list is rebuilt.
            If listPoll.Items.Count > 0 Then SetPolls("Modbus")
            FillInPollList()
            FillInCounterLists()
        End If
    End Sub

    ''' <summary>
    ''' Fills every caption from myMsg for the current culture. The window title also carries the
    ''' application's product version.
    ''' </summary>
    Private Sub SetLabels()
        ' Tooltip
        ToolTip1.AutoPopDelay = 5000
        ToolTip1.InitialDelay = 200
        ToolTip1.ReshowDelay = 500

        ' Counters Page
        Me.Text = myMsg.Title & " - BE - V." & System.Windows.Forms.Application.ProductVersion
        tabCounters.Text = myMsg.tabCounters
        tabCommunication.Text = myMsg.tabCommunication
        tabSettings.Text = myMsg.tabSettings
        rbtnRs485.Text = myMsg.rbtnRs485
        lblCounterList.Text = myMsg.lblCounterList
        lblAliasName.Text = myMsg.lblAlias
        btnImport.Text = myMsg.btnImport
        btnExport.Text = myMsg.btnExport
        btnNewCounter.Text = myMsg.btnNew
        btnDeleteCounter.Text = myMsg.btnRemove
        btnChangeCounter.Text = myMsg.btnChange
        boxManagement.Text = myMsg.boxManagement
        boxCountersList.Text = myMsg.lblCounterList
        listCounters.Text = myMsg.sSelect

        ' COM Page
        lblProtocol.Text = myMsg.lblProtocol
        lblPollList.Text = myMsg.lblPollList
        lblComPort.Text = myMsg.lblCOMPort
        lblCOMBaudRate.Text = myMsg.lblCOMBaudRate
        lblCOMParity.Text = myMsg.lblParity
        boxPCCom.Text = myMsg.boxPCCom
        btnRead.Text = myMsg.btnStart
        lblComState.Text = ""
        lblCurCounter.Text = myMsg.lblCurCounter
        lblPollTimeout.Text = myMsg.lblPollTimeout
        listDisplayReadings.Text = myMsg.sSelect
        chkActive.Text = myMsg.chkActiveEnergy
        chkReactive.Text = myMsg.chkReactiveEnergy
        btnResetEnergy.Text = myMsg.btnReset
        btnSetSend.Text = myMsg.btnSend
        btnChip.Text = myMsg.btnChange
        boxEnergy.Text = myMsg.boxEnergy
        boxSetModbus.Text = myMsg.boxModbus
        boxChip.Text = myMsg.boxChip
        listCmdCounters.Text = myMsg.sSelect
        lblSetSpeed.Text = myMsg.lblCOMBaudRate
        lblSetParity.Text = myMsg.lblParity
        lblSetAddress.Text = myMsg.sModbusAddress

        ' Storage
        boxStorage.Text = myMsg.boxStorage
        btnStart.Text = myMsg.btnStart
        btnStop.Text = myMsg.btnStop
        lblStorageState.Text = myMsg.sStorageInactive
        lblStartStorage.Text = myMsg.lblStartStorage
        lblStopStorage.Text = myMsg.lblStopStorage
        lblStorageTimeout.Text = myMsg.lblStorageTimeout

        chkAdvancedStorage.Text = myMsg.boxAdvancedSettings
        rbtnComma.Text = myMsg.rbtnComma
        rbtnDot.Text = myMsg.rbtnDot
        lblDecimal.Text = myMsg.lblDecimal
    End Sub

    ''' <summary>
    ''' For each counter of the given type, sets poll to "Yes" if its alias is in myHashPoll and to
    ''' "No" otherwise, then saves the file. Counters of other types keep their flags. The method
    ''' returns True only after a save. If counters.xml is missing or any step throws, it reaches
    ''' the failure message and returns False.
    ''' </summary>
    Private Function SetPolls(ByVal sType As String) As Boolean
        Dim xDoc As New System.Xml.XmlDocument
        Dim myNodeList As System.Xml.XmlNode
        Dim myRoot As System.Xml.XmlNode

        Try
            If CheckCountersXml() = True Then
                xDoc.Load(CountersXml)
                myRoot = xDoc.DocumentElement
                For Each myNodeList In myRoot.ChildNodes
                    ' A node without a type or poll element throws here, which aborts the whole
                    ' save, with nothing written.
                    If myNodeList("type").InnerText = sType Then
                        If myHashPoll.ContainsKey(myNodeList.Attributes.Item(0).Value) = True Then
                            ' Change Poll status
                            myNodeList("poll").InnerText = "Yes"
                        Else
                            myNodeList("poll").InnerText = "No"
                        End If
                    End If
                Next
                xDoc.Save(CountersXml)
                Return True
            End If
        Catch
        End Try
        MsgBox(myMsg.GetString(UserMessages.Codes.DB_UPDATE_FAILURE), MsgBoxStyle.Critical)
        Return False
    End Function
    ''' <summary>
    ''' Rebuilds the settings root from the current controls and saves it over settings.xml.
    ''' Failures return False with no message; on close that means the settings are simply not
    ''' saved.
    ''' </summary>
    Private Function SetSettings() As Boolean
        Dim xDoc As System.Xml.XmlDocument
        Dim xRoot As System.Xml.XmlElement

        Try
            xDoc = New System.Xml.XmlDocument
            xDoc.Load(PathXml & "\settings.xml")
            ' RemoveAll clears the children and attributes of the root, so the file ends up with
            ' exactly these six elements in this order.
            xDoc.DocumentElement.RemoveAll()

            xRoot = xDoc.CreateElement("com_port")
            ' InnerXml parses the text as markup, so text containing "<" or "&" throws here and
            ' the save is skipped.
            xRoot.InnerXml = listCOMPort.Text
            xDoc.DocumentElement.AppendChild(xRoot)

            xRoot = xDoc.CreateElement("com_speed")
            xRoot.InnerXml = listCOMBaudRate.Text
            xDoc.DocumentElement.AppendChild(xRoot)

            xRoot = xDoc.CreateElement("com_parity")
            xRoot.InnerXml = listCOMParity.Text
            xDoc.DocumentElement.AppendChild(xRoot)

            xRoot = xDoc.CreateElement("com_stop_bits")
            xRoot.InnerXml = listCOMStopBits.Text
            xDoc.DocumentElement.AppendChild(xRoot)

            xRoot = xDoc.CreateElement("protocol")
            If rbtnRs485.Checked = True Then
                xRoot.InnerXml = "Rs485"
            Else
                xRoot.InnerXml = "Modbus"
            End If
            xDoc.DocumentElement.AppendChild(xRoot)

            xRoot = xDoc.CreateElement("type")
            If rbtnRs485.Checked = True Then
                xRoot.InnerXml = "Rs485"
            ElseIf rbtnProtModbusRTU.Checked = True Then
                xRoot.InnerXml = "RTU"
            Else
                xRoot.InnerXml = "Ascii"
            End If
            xDoc.DocumentElement.AppendChild(xRoot)
            xDoc.Save(PathXml & "\settings.xml")
        Catch
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Selecting the newest line keeps it in view, so lstStatus scrolls along with the traffic.
    ''' </summary>
    Private Sub UpdateStatus(ByVal t As String)
        lstStatus.Items.Add(t)
        lstStatus.SetSelected(lstStatus.Items.Count - 1, True)
    End Sub

    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeCounter.Click
        ' CPANEL_NEW puts the panel into edit mode (CPANEL_CHANGE). CPANEL_CHANGE validates and
        ' saves. Other states do nothing.
        Select Case nCPanelState
            Case CPANEL_NEW
                ' No Counters yet
                SetCPanelControls(CPANEL_CHANGE, True, False, True, True)

            Case CPANEL_CHANGE
                ' Change Mode
                If txtAliasName.Text = "" Or txtCounterID.Text = "" Then
                    MsgBox(myMsg.GetString(UserMessages.Codes.FILL_IN_ALL_FIELDS), MsgBoxStyle.Critical)
                    Exit Sub
                ElseIf rbtnModbus.Checked = True Then
                    Dim n As Integer
                    For n = 0 To txtCounterID.Text.Length - 1
                        If Char.IsNumber(txtCounterID.Text.Chars(n)) = False Then
                            MsgBox(myMsg.GetString(UserMessages.Codes.INVALID_MODBUS_ADR), MsgBoxStyle.Critical)
                            Exit Sub
                        End If
                    Next
                    If Val(txtCounterID.Text) = 0 Or Val(txtCounterID.Text) > 254 Then
                        MsgBox(myMsg.GetString(UserMessages.Codes.INVALID_MODBUS_ADR), MsgBoxStyle.Critical)
                        Exit Sub
                    End If
                End If
                ' change counters.xml
                If UpdateCountersXml(XML_CHANGE, CType(listCounters.SelectedItem, String), txtCounterID.Text, rbtnRs485.Checked, "No") = False Then
                    Exit Sub
                End If
                ' A ticked counter is polled at its new ID or address from now on.
                If myHashPoll.ContainsKey(listCounters.SelectedItem) Then myHashPoll(listCounters.SelectedItem) = txtCounterID.Text
                MsgBox(myMsg.GetString(UserMessages.Codes.CHANGE_DONE), MsgBoxStyle.Information)
                ' Only the counter combo boxes are rebuilt. The poll checklist keeps its current
                ' items.
                CleanUpCounterPage()
                SetCPanelControls(CPANEL_NEW, False, True, False, False)
                ' Refresh the counter lists
                FillInCounterLists()
        End Select
    End Sub

    ''' <summary>
    ''' Removal order matters. The XML goes first, and a failure there leaves every list untouched.
    ''' The poll list, myHashPoll and the readings combo are cleaned next, while SelectedItem still
    ''' names the counter; removing it from listCounters clears that selection. The panel reset at
    ''' the end also runs when the user cancels or the panel is not in CPANEL_NEW.
    ''' </summary>
    Private Sub btnDeleteCounter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteCounter.Click
        If nCPanelState = CPANEL_NEW Then
            ' Deletion runs only in CPANEL_NEW, and only after the user confirms.
            If MsgBox(myMsg.GetString(UserMessages.Codes.CONFIRM_REMOVE), MsgBoxStyle.OkCancel + MsgBoxStyle.Information) = MsgBoxResult.Ok Then
                ' Delete Counter
                ' Change counters.xml
                If UpdateCountersXml(XML_REMOVE, CType(listCounters.SelectedItem, String), "", rbtnRs485.Checked, "") = False Then
                    Exit Sub
                End If
                ' Remove item from polllist
                listPoll.Items.Remove(listCounters.SelectedItem)
                ' disable button if necessary
                If myHashPoll.ContainsKey(listCounters.SelectedItem) Then
                    myHashPoll.Remove(listCounters.SelectedItem)
                    If myHashPoll.Count = 0 Then
                        ' With no ticked counter left, there is nothing to read.
                        btnRead.Enabled = False
                    End If
                    listDisplayReadings.Items.Remove(listCounters.SelectedItem)
                    ' If the deleted counter was being displayed, the combo goes back to the
                    ' select prompt.
                    If listDisplayReadings.Text = listCounters.SelectedItem Then
                        listDisplayReadings.Text = myMsg.sSelect
                        listDisplayReadings.Refresh()
                    End If
                End If
                ' Remove item from counterlist
                listCounters.Items.Remove(listCounters.SelectedItem)
                ' Refresh the counter lists
                FillInCounterLists()
            End If
        End If
        SetCPanelControls(CPANEL_NEW, False, True, False, False)
        CleanUpCounterPage()
    End Sub

    ''' <summary>
    ''' Copies counters.xml into the chosen folder, replacing any file of that name there. The
    ''' copy's attributes are set to Normal so that a read-only counters.xml there does not block a
    ''' later export or import.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            Dim sDirectory As String
            sDirectory = FolderBrowserDialog1.SelectedPath
            File.Copy(CountersXml, sDirectory & "\counters.xml", True)
            File.SetAttributes(sDirectory & "\counters.xml", FileAttributes.Normal)
            MsgBox(myMsg.GetString(UserMessages.Codes.LIST_EXPORTED) & vbCrLf & sDirectory, MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the working counters.xml with the file in the chosen folder, then rebuilds both
    ''' counter lists and the poll list from it. myHashPoll is rebuilt too, so the ticks come from
    ''' the poll flags of the imported file.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            Dim sDirectory As String
            sDirectory = FolderBrowserDialog1.SelectedPath
            ' The folder must contain a file named exactly counters.xml; otherwise nothing is
            ' copied.
            If File.Exists(sDirectory & "\counters.xml") Then
                File.Copy(sDirectory & "\counters.xml", CountersXml, True)
                ' Clearing the attributes keeps the copied file writable, so later saves by
                ' SetPolls and the counter updates can overwrite it.
                File.SetAttributes(CountersXml, FileAttributes.Normal)
                MsgBox(myMsg.GetString(UserMessages.Codes.LIST_IMPORTED), MsgBoxStyle.Information)
                FillInCounterLists()
                FillInPollList()
                CleanUpCounterPage()
            Else
                MsgBox(myMsg.GetString(UserMessages.Codes.FILE_NOT_FOUND), MsgBoxStyle.Information)
            End If
        End If
    End Sub

End Class
