' Manages the communication side of the main form: the list of counters kept in an XML file, the
' choice of counters to poll, cyclic reading over a serial port with optional CSV storage, and
' one-shot configuration commands. Counter edits go through SetCPanelControls, whose stored state
' decides what the New button does next, and through UpdateCountersXml, which loads, edits and
' saves the whole file. Polling starts in btnRead_Click, which opens the port and enables
' myReadingTimer. Each ReadingTimeout tick then reads one entry of listDisplayReadings and moves
' nPollIndex on. The dictionary myHashPoll holds the polled aliases with their addresses and is
' kept in step with listPoll and listDisplayReadings. Each command button opens the port with the
' COM list settings, sets myRMP.Protocol, sends one command, reports the result and closes the
' port again.
Imports System.Xml

Partial Public Class Form1
    Inherits Form

    Private Sub btnNewCounter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewCounter.Click
        ' Two-step button. In CPANEL_NEW the first press opens the fields (CPANEL_ADD, caption Add).
        ' The next press validates and saves.
        If nCPanelState = CPANEL_NEW Then
            ' The fields are enabled and Add stays enabled. Remove becomes Cancel while Change is
            ' disabled, so the second press of this button is the only way to save.
            SetCPanelControls(CPANEL_ADD, True, True, True, False)
            CleanUpCounterPage()
            ' A Modbus counter gets "001" as a starting ID. An Rs485 counter starts with an empty
            ' ID box, which the empty check below will reject until it is filled.
            If rbtnModbus.Checked = True Then
                txtCounterID.Text = "001"
            End If
        Else
            ' Or evaluates both sides, so a missing alias or a missing ID gives the same message.
            ' The form stays in the add state so the user can correct it.
            If txtAliasName.Text = "" Or txtCounterID.Text = "" Then
                MsgBox(myMsg.GetString(UserMessages.Codes.FILL_IN_ALL_FIELDS), MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' Only Modbus IDs go through the address check. For an Rs485 counter any non-empty
            ' text is accepted.
            If rbtnModbus.Checked = True Then
                If Not myRMP.CheckModbusAddress(txtCounterID.Text) Then
                    MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
                    Exit Sub
                End If
            End If
            ' On False UpdateCountersXml has already shown its own message, either a duplicate
            ' alias or a database failure, so this just leaves the fields open. The "No" argument
            ' has no effect, because XML_ADD always writes "No" as the poll value.
            If UpdateCountersXml(XML_ADD, txtAliasName.Text, txtCounterID.Text, rbtnRs485.Checked, "No") = False Then
                Exit Sub
            End If
            MsgBox(myMsg.GetString(UserMessages.Codes.INTERFACE_ADDED), MsgBoxStyle.Information)
            CleanUpCounterPage()
            ' After a successful add the panel returns to the idle state and both counter lists
            ' are refilled, so the new alias appears in the selection list and the poll list.
            SetCPanelControls(CPANEL_NEW, False, True, False, False)
            FillInCounterLists()
            FillInPollList()
        End If
    End Sub
    Private Sub CleanUpCounterPage()
        ' Setting the combo's text to the sSelect prompt shows that no counter is selected.
        listCounters.Text = myMsg.sSelect
        txtAliasName.Text = ""
        txtCounterID.Text = ""
    End Sub

    Private Sub listCounters_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listCounters.SelectedIndexChanged
        txtAliasName.Text = listCounters.SelectedItem
        ' GetCounterRecord gets the selected alias together with the ID box text and the
        ' sCounterType and sCounterPoll fields. Afterwards the panel goes idle with the fields
        ' locked, and Remove and Change are enabled because a counter is now selected.
        GetCounterRecord(listCounters.SelectedItem, txtCounterID.Text, sCounterType, sCounterPoll)
        SetCPanelControls(CPANEL_NEW, False, True, True, True)
    End Sub
    ''' <summary>
    ''' nState is kept in nCPanelState. CPANEL_ADD means entering a new counter, CPANEL_CHANGE a
    ''' change waiting for confirmation, anything else idle.
    ''' </summary>
    Private Sub SetCPanelControls(ByVal nState As Integer, _
                                ByVal bFieldsState As Boolean, ByVal bAddState As Boolean, _
                                ByVal bRemoveState As Boolean, ByVal bChangeState As Boolean)
        ' The labels follow their text boxes, so a locked field also looks greyed out.
        lblAliasName.Enabled = bFieldsState
        lblCounterID.Enabled = bFieldsState
        txtAliasName.Enabled = bFieldsState
        txtCounterID.Enabled = bFieldsState
        btnNewCounter.Enabled = bAddState
        btnDeleteCounter.Enabled = bRemoveState
        btnChangeCounter.Enabled = bChangeState
        nCPanelState = nState
        ' Only these three captions change. The add state turns Remove into Cancel and the change
        ' state turns Change into Confirm. In every other state the buttons read New, Remove and
        ' Change.
        If nState = CPANEL_ADD Then
            btnNewCounter.Text = myMsg.btnAdd
            btnDeleteCounter.Text = myMsg.btnCancel
            btnChangeCounter.Text = myMsg.btnChange
        ElseIf nState = CPANEL_CHANGE Then
            btnNewCounter.Text = myMsg.btnNew
            btnDeleteCounter.Text = myMsg.btnRemove
            btnChangeCounter.Text = myMsg.btnConfirm
        Else
            btnNewCounter.Text = myMsg.btnNew
            btnDeleteCounter.Text = myMsg.btnRemove
            btnChangeCounter.Text = myMsg.btnChange
        End If

    End Sub

    ''' <summary>
    ''' XML_REMOVE removes the counter named sAlias, XML_ADD adds a new one after a duplicate check,
    ''' and XML_CHANGE replaces it (remove, then add). Returns True only after the file is saved.
    ''' Otherwise DB_UPDATE_FAILURE is shown and False returned.
    ''' </summary>
    Private Function UpdateCountersXml(ByVal nAction As Integer, ByVal sAlias As String, ByVal sID As String, ByVal bRs485 As Boolean, ByVal sPoll As String) As Boolean
        ' The file is loaded, edited in memory and saved whole. The file is not written unless
        ' every step up to Save succeeds.
        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim xRoot, xNewNode As XmlNode

        Try
            ' If CheckCountersXml returns False, nothing is loaded and control drops to the
            ' failure message at the end.
            If CheckCountersXml() = True Then
                ' With no resolver, Load does not fetch external DTDs or entities named in the
                ' file.
                xmlDoc.XmlResolver = Nothing
                xmlDoc.Load(CountersXml)
                xRoot = xmlDoc.DocumentElement

                ' For XML_CHANGE the old node is removed first, so the node appended below takes
                ' its place at the end of the list. Any exception in this Try block, including one
                ' from a removal or from Load or Save, ends up in the empty Catch and then in the
                ' DB_UPDATE_FAILURE message.
                If nAction = XML_REMOVE Or nAction = XML_CHANGE Then
                    'Remove node from list
                    xNewNode = xRoot.SelectSingleNode("counter[@ID=" & XPathLiteral(sAlias) & "]")
                    xRoot.RemoveChild(xNewNode)
                End If

                'Check for existing Counter
                If nAction = XML_ADD Then
                    For Each xNewNode In xRoot.ChildNodes
                        ' Item(0) is the first attribute of each counter node. Nodes written by
                        ' this method have ID, holding the alias, as their only attribute. A
                        ' duplicate shows its own message and returns without the generic failure
                        ' message.
                        If xNewNode.Attributes.Item(0).Value = sAlias Then
                            MsgBox(myMsg.GetString(UserMessages.Codes.ALIAS_ALREADY_IN_LIST), MsgBoxStyle.Critical)
                            UpdateCountersXml = False
                            Exit Function
                        End If
                    Next xNewNode
                End If

                ' The node built here has the shape counter ID="alias" with the child elements id,
                ' type and poll, the layout the duplicate check and the removal query rely on.
                If nAction = XML_CHANGE Or nAction = XML_ADD Then
                    Dim xItem, xElement As XmlElement
                    Dim sNamespace As String
                    xItem = xmlDoc.CreateElement("counter")
                    xRoot.AppendChild(xItem)

                    sNamespace = xItem.GetNamespaceOfPrefix("ID")
                    xNewNode = xmlDoc.CreateNode(XmlNodeType.Attribute, "ID", sNamespace)
                    xNewNode.Value = sAlias
                    xItem.Attributes.SetNamedItem(xNewNode)

                    'ID
                    xElement = xmlDoc.CreateElement("id")
                    xElement.InnerText = sID
                    xItem.AppendChild(xElement)

                    'TYPE
                    xElement = xmlDoc.CreateElement("type")
                    ' The type text comes only from the Boolean flag: True writes "Rs485" and
                    ' False writes "Modbus".
                    If bRs485 = True Then
                        xElement.InnerXml = "Rs485"
                    Else
                        xElement.InnerXml = "Modbus"
                    End If
                    xItem.AppendChild(xElement)

                    'POLL
                    xElement = xmlDoc.CreateElement("poll")
                    ' A new counter always starts with poll "No" whatever sPoll holds. Only a
                    ' change keeps the poll value the caller passes in.
                    If nAction = XML_ADD Then
                        xElement.InnerXml = "No"
                    Else
                        xElement.InnerXml = sPoll
                    End If

                    xItem.AppendChild(xElement)
                End If

                'Save the document
                xmlDoc.Save(CountersXml)
                UpdateCountersXml = True
                Exit Function
            End If

        Catch
        End Try

        ' Reached when CheckCountersXml fails or when any exception was swallowed above.
        MsgBox(myMsg.GetString(UserMessages.Codes.DB_UPDATE_FAILURE), MsgBoxStyle.Critical)
        UpdateCountersXml = False
    End Function

    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click
        Dim sCounter As String = listDisplayReadings.Items(nPollIndex)
        Dim I As Integer

        ' Each character must be a digit. An empty box passes this loop because it has no
        ' characters, so the empty check below catches that case separately.
        For I = 0 To txtPollTimeout.Text.Length - 1
            If Char.IsNumber(txtPollTimeout.Text(I)) = False Then
                MsgBox(myMsg.GetString(UserMessages.Codes.INVALID_TIMEOUT), MsgBoxStyle.Critical)
                Exit Sub
            End If
        Next

        If txtPollTimeout.Text = "" Then
            MsgBox(myMsg.GetString(UserMessages.Codes.INVALID_TIMEOUT), MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The timeout must be from 1 to 3600 seconds. For example "0" passes the two checks above
        ' but fails here, while "60" is accepted.
        If CType(txtPollTimeout.Text, Integer) = 0 Or _
          CType(txtPollTimeout.Text, Integer) > 3600 Then
            MsgBox(myMsg.GetString(UserMessages.Codes.INVALID_TIMEOUT), MsgBoxStyle.Critical)
            Exit Sub
        End If

        If myHashPoll.Count = 0 Then
            MsgBox(myMsg.GetString(UserMessages.Codes.NO_COUNTERS_IN_POLL), MsgBoxStyle.Information)
            Exit Sub
        End If

        'verify if the associated file is open
        If btnRead.Text = myMsg.btnStart Then
            If bStorageActive Then
                If RetStoreFileIsOpen(sCounter) Then
                    MsgBox(myMsg.GetString(UserMessages.Codes.FILE_OPENED), MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If
        End If


        If btnRead.Text = myMsg.btnStart Then

            lblComState.Text = ""
            TabControl1.Refresh()

            If myRMP.OpenComPort(listCOMPort.SelectedIndex, listCOMBaudRate.Text, listCOMParity.Text, listCOMStopBits.Text) = True Then
                ' Locking the panel also changes the caption to btnStop, so the next press takes
                ' the stop branch.
                SetComPanelControls(False)
                ' The protocol follows the protocol radio buttons. If none of the first three is
                ' checked, Modbus ASCII is used.
                If rbtnProtRs485.Checked = True Then
                    myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.RS485
                ElseIf rbtnProtOldRs485.Checked = True Then
                    myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.OLD_RS485
                ElseIf rbtnProtModbusRTU.Checked = True Then
                    myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.MODBUS_RTU
                Else
                    myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.MODBUS_ASCII
                End If

                'Begin monitoring
                myReadingTimer.Interval = 50
                ' The first tick comes after 50 ms so that the first reading appears almost at
                ' once. ReadingTimeout then sets the real interval from the timeout box.
                myReadingTimer.Enabled = True

                lblCurCounter.Text = myMsg.lblCurCounter
            Else
                lblComState.Text = myRMP.GetErrorMessage
            End If
        Else
            ' The timer is stopped before the port is closed, so no further tick starts a new
            ' poll.
            myReadingTimer.Enabled = False
            SetComPanelControls(True)

            myRMP.CloseComPort()
        End If
    End Sub

    Private Sub listPoll_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles listPoll.ItemCheck
        ' check index validity
        If listPoll.SelectedIndex = -1 Then Exit Sub
        ' ItemCheck fires before the check state changes, so an unchecked item here is being
        ' checked now. It is added to myHashPoll with its address from myHashCounters and appended
        ' to the display list.
        If listPoll.GetItemChecked(listPoll.SelectedIndex) = False Then
            myHashPoll.Add(listPoll.SelectedItem, myHashCounters.Item(listPoll.SelectedItem))
            listDisplayReadings.Items.Add(listPoll.SelectedItem)

            'activate or not the read button
            btnRead.Enabled = True
        Else
            ' Unchecking removes the alias from the dictionary and the display list. Read is
            ' disabled once nothing is left to poll.
            myHashPoll.Remove(listPoll.SelectedItem)

            If myHashPoll.Count = 0 Then btnRead.Enabled = False

            ' remove from the Display Readings list the item 
            listDisplayReadings.Items.Remove(listPoll.SelectedItem)

            ' If the removed counter was shown in the display combo, the combo is reset to the
            ' sSelect prompt.
            If listDisplayReadings.Text = listPoll.SelectedItem Then
                listDisplayReadings.Text = myMsg.sSelect
                listDisplayReadings.Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on each myReadingTimer tick. It polls the counter at nPollIndex in listDisplayReadings,
    ''' shows its records, may store them as CSV, re-arms the timer and moves the index on.
    ''' </summary>
    Private Sub ReadingTimeout(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim sCounter As String = listDisplayReadings.Items(nPollIndex)
        Dim sID As String = myHashPoll.Item(sCounter)
        Dim I, nRecordCount As Integer

        ' Read stays disabled during the poll, so polling cannot be stopped in the middle of a
        ' request.
        btnRead.Enabled = False

        If myRMP.Poll(sID) Then
            lblComState.Text = ""
            TabControl1.Refresh()
            nRecordCount = myRMP.RecordCount

            'there are values...
            If nRecordCount > 0 Then
                lblCurCounter.Text = myMsg.lblCurCounter & sCounter & " - " & myRMP.GetCounterTypeString
                lstReadings.Items.Clear()
                Dim sReading, sQuantity, sValue, sOutput As String

                ' Each record is shown as quantity text followed by value text. For storage only
                ' the values are collected, each followed by ";". For example values 1.5 and 230
                ' with the comma option checked give "1,5;230;".
                For I = 0 To nRecordCount - 1
                    sValue = myRMP.GetValue(I)
                    sQuantity = myRMP.GetQuantity(I)

                    sReading = sQuantity & sValue

                    'Storing routine
                    If bStorageActive Then
                        'commas or dots
                        If rbtnComma.Checked = True Then
                            ' The separator is forced either way, so the stored values use the
                            ' chosen decimal mark whatever the device sends.
                            sValue = sValue.Replace(".", ",")
                        Else
                            sValue = sValue.Replace(",", ".")
                        End If

                        sOutput = sOutput & sValue & ";"
                    End If

                    lstReadings.Items.Add(sReading)
                    lstReadings.SetSelected(lstReadings.Items.Count - 1, True)
                Next I

                'with timer check
                If bStorageActive Then

                    If bStorageWithTimer Then

                        'check if the time was reached
                        Dim nSeconds As Long

                        ' DateDiff(stop time, now) is negative while now is still before the stop
                        ' time. For example, stop at 12:00 and now 11:59:30 gives -30, so storing
                        ' continues.
                        nSeconds = DateDiff(DateInterval.Second, pickerStopTime.Value, Now())
                        If nSeconds < 0 Then
                            ' the stop time has not been reached yet
                            nSeconds = DateDiff(DateInterval.Second, CType(myHashStorage(sCounter), DateTime), Now())

                            'check for the configured period 
                            If nSeconds >= CType(txtSeconds.Text, Double) Then
                                StoreCsv(sOutput, sCounter)

                                'update dictionary lastreading time
                                If myHashStorage.ContainsKey(sCounter) Then
                                    myHashStorage(sCounter) = Now()
                                Else
                                    myHashStorage.Add(sCounter, Now())
                                End If
                            End If
                        Else

                            'stop monitoring
                            bStorageActive = False
                            bStorageWithTimer = False
                            btnStart.Enabled = True
                            btnStop.Enabled = False
                            chkAdvancedStorage.Enabled = True

                            lblStorageState.Text = myMsg.sStorageInactive
                        End If
                    Else
                        ' Without the timer option, every successful poll of a counter is stored.
                        StoreCsv(sOutput, sCounter)
                    End If
                End If
            Else
                ' The poll succeeded but returned no records, so the device error text is shown
                ' instead of readings.
                lblComState.Text = myRMP.GetErrorMessage
            End If
        Else
            ' NO_ANSWER also goes to the status. Other codes only update the label.
            If myRMP.ErrorCode = Rs485_Modbus_Protocol.ErrCodes.NO_ANSWER Then
                Me.UpdateStatus("No Answer")
                lblComState.Text = myRMP.GetErrorMessage
            Else
                lblComState.Text = myRMP.GetErrorMessage
            End If
        End If

        btnRead.Enabled = True
        ' Later ticks use the poll timeout in milliseconds, for example 5 seconds gives 5000.
        myReadingTimer.Interval = CType(txtPollTimeout.Text, Integer) * 1000
        myReadingTimer.Enabled = True

        ' Round robin over the display list: with 3 entries the index goes 0, 1, 2 and then back
        ' to 0.
        If nPollIndex = listDisplayReadings.Items.Count - 1 Then
            nPollIndex = 0
        Else
            nPollIndex += 1
        End If
    End Sub
    Private Sub SetComPanelControls(ByVal bEnable As Boolean)
        ' When the panel is unlocked, only the protocol buttons that fit the counter type radio
        ' are re-enabled: the RS485 one for Rs485 and the two Modbus ones otherwise.
        ' rbtnProtOldRs485 is not changed in either branch.
        If bEnable = True Then
            boxPCCom.Enabled = True
            lblProtocol.Enabled = True
            If rbtnRs485.Checked = True Then
                rbtnProtRs485.Enabled = True
            Else
                rbtnProtModbusRTU.Enabled = True
                rbtnProtModbusAscii.Enabled = True
            End If
            lblPollTimeout.Enabled = True
            txtPollTimeout.Enabled = True
            lblSecs.Enabled = True
            lblPollList.Enabled = True
            listPoll.Enabled = True

            ' The caption set here is what btnRead_Click reads as its start or stop state.
            btnRead.Text = myMsg.btnStart

            'tab control
            tabSettings.Enabled = True
        Else
            boxPCCom.Enabled = False
            lblProtocol.Enabled = False
            rbtnProtRs485.Enabled = False
            rbtnProtModbusRTU.Enabled = False
            rbtnProtModbusAscii.Enabled = False
            lblPollTimeout.Enabled = False
            txtPollTimeout.Enabled = False
            lblSecs.Enabled = False
            lblPollList.Enabled = False
            listPoll.Enabled = False

            btnRead.Text = myMsg.btnStop

            'tab control
            tabSettings.Enabled = False
        End If


    End Sub
    Private Sub btnChip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChip.Click

        If MsgBox(myMsg.GetString(UserMessages.Codes.CONFIRM_CHANGE_PROTOCOL), MsgBoxStyle.Question Or MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        ' The wait cursor stays until the end. Every path after the confirmation resets it on the
        ' last line.
        Cursor.Current = Cursors.WaitCursor
        TabControl1.Refresh()

        If myRMP.OpenComPort(listCOMPort.SelectedIndex, listCOMBaudRate.Text, listCOMParity.Text, listCOMStopBits.Text) = True Then
            ' Interface commands are sent in the CONFIG protocol, not in the counter's own
            ' protocol. Each combo's choice is passed as a flag that is False only for index 0.
            myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.CONFIG

            If myRMP.ChangeInterfaceProtocol(cmbModbusLan.SelectedIndex <> 0, cmbIntelMotorola.SelectedIndex <> 0, txtLanID.Text) Then
                ' After a successful change the counter selected in listCmdCounters is dropped
                ' from every poll structure, from the display list and from the XML file. The
                ' configuration boxes are then disabled.
                Dim sCounter As String = listCmdCounters.Text

                ' remove from the poll list the item 
                listPoll.Items.Remove(sCounter)

                If myHashPoll.ContainsKey(sCounter) Then
                    myHashPoll.Remove(sCounter)

                    If myHashPoll.Count = 0 Then btnRead.Enabled = False
                End If

                If listDisplayReadings.Text = sCounter Then
                    listDisplayReadings.Text = myMsg.sSelect
                    listDisplayReadings.Refresh()
                End If
                ' remove from the Display Readings list the item 
                listDisplayReadings.Items.Remove(sCounter)

                ' XML_REMOVE uses only the alias. The other arguments have no effect there.
                UpdateCountersXml(XML_REMOVE, sCounter, "", cmbModbusLan.SelectedIndex <> 0, "")
                FillInCounterLists()

                boxSetModbus.Enabled = False
                boxEnergy.Enabled = False
                boxChip.Enabled = False

                MsgBox(myMsg.GetString(UserMessages.Codes.CHIP_SUCCESS), MsgBoxStyle.Information)
            Else
                MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
            End If
            ' The port is closed after the command whether it succeeded or failed. It is only
            ' skipped when opening failed.
            myRMP.CloseComPort()
        Else
            MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
        End If
        Cursor.Current = Cursors.Default
    End Sub


    Private Sub btnProdConfigura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProdConfigura.Click
        If MsgBox(myMsg.GetString(UserMessages.Codes.CONFIRM_CONFIG_PRODUCT), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question) = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        TabControl1.Refresh()

        Dim I As Integer
        'verify if the notifs are numbers
        For I = 0 To txtProdWatchDog.Text.Length - 1
            If Char.IsNumber(txtProdWatchDog.Text(I)) = False Then
                MsgBox(myMsg.GetString(UserMessages.Codes.INVALID_TIMEOUT), MsgBoxStyle.Critical)
                Exit Sub
            End If
        Next I
        ' The watchdog must be digits only, not empty, and at most 999.
        If txtProdWatchDog.Text = "" Or Val(txtProdWatchDog.Text) > 999 Then
            MsgBox(myMsg.GetString(UserMessages.Codes.INVALID_TIMEOUT), MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The product settings are sent over a port opened with the COM list settings, using the
        ' CONFIG protocol. The result is shown and the port closed in both cases.
        If myRMP.OpenComPort(listCOMPort.SelectedIndex, listCOMBaudRate.Text, listCOMParity.Text, listCOMStopBits.Text) = True Then
            myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.CONFIG

            If myRMP.ProductConfiguration(listProdTipo.Text, listProdProtocollo.Text, _
                                          txtProdWatchDog.Text, chkProdProtocolloDinamico.Checked) Then
                MsgBox(myMsg.GetString(UserMessages.Codes.CONFIG_SUCCESS), MsgBoxStyle.Information)
            Else
                MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
            End If
            myRMP.CloseComPort()
        Else
            MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnResetEnergy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetEnergy.Click
        If MsgBox(myMsg.GetString(UserMessages.Codes.CONFIRM_ENERGY_RESET), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question) = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        TabControl1.Refresh()

        If myRMP.OpenComPort(listCOMPort.SelectedIndex, listCOMBaudRate.Text, listCOMParity.Text, listCOMStopBits.Text) = True Then
            ' The device address is looked up in myHashCounters using the alias selected in
            ' listCmdCounters.
            Dim sAddress As String = myHashCounters(listCmdCounters.Text)

            ' The protocol comes from the counter type radio buttons on this page. If neither the
            ' RS485 nor the RTU button is checked, Modbus ASCII is used.
            If rbtnCountersRs485.Checked = True Then
                myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.RS485
            ElseIf rbtnCountersModbusRTU.Checked = True Then
                myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.MODBUS_RTU
            Else
                myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.MODBUS_ASCII
            End If


            ' The two check boxes choose which energy counters are reset. Their handlers keep this
            ' button enabled only while at least one of them is checked.
            If myRMP.ResetEnergyCounters(sAddress, chkActive.Checked, chkReactive.Checked) Then
                MsgBox(myMsg.GetString(UserMessages.Codes.TX_SUCCESS), MsgBoxStyle.Information)
            Else
                MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
            End If
            myRMP.CloseComPort()
        Else
            MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnSetSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetSend.Click
        ' The address is checked before the confirmation, so an invalid address never gets as far
        ' as the question or the port.
        If Not myRMP.CheckModbusAddress(txtSetAddress.Text) Then
            MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If MsgBox(myMsg.GetString(UserMessages.Codes.CONFIRM_CONFIG_PRODUCT), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question) = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        TabControl1.Refresh()

        If myRMP.OpenComPort(listCOMPort.SelectedIndex, listCOMBaudRate.Text, listCOMParity.Text, listCOMStopBits.Text) = True Then
            myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.CONFIG
            ' The RTU radio gives the framing flag. The address, speed, parity and stop bits are
            ' passed as the texts of their controls.
            If myRMP.SendModbusConfiguration(rbtnSetModbusRTU.Checked, txtSetAddress.Text, _
                                   listSetSpeed.Text, listSetParity.Text, listSetStop.Text) Then

                MsgBox(myMsg.GetString(UserMessages.Codes.CONFIG_SUCCESS), MsgBoxStyle.Information)
            Else
                MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
            End If
            myRMP.CloseComPort()
        Else
            MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub btnTestChangeDataFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestChangeDataFormat.Click
        If MsgBox(myMsg.GetString(UserMessages.Codes.CONFIRM_CHANGE_DATA_FORMAT), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question) = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        TabControl1.Refresh()

        If myRMP.OpenComPort(listCOMPort.SelectedIndex, listCOMBaudRate.Text, listCOMParity.Text, listCOMStopBits.Text) = True Then
            Dim sAddress As String
            sAddress = myHashCounters(listCmdCounters.Text)

            ' Only the exact text "Modbus RTU" selects RTU. Any other entry, including an empty
            ' one, uses Modbus ASCII.
            If listTestProtocol.Text = "Modbus RTU" Then
                myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.MODBUS_RTU
            Else
                myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.MODBUS_ASCII
            End If

            ' The float32 radio decides the value format requested from the counter.
            If myRMP.ChangeValueFormat(sAddress, rbtnTestFloat32.Checked) Then
                MsgBox(myMsg.GetString(UserMessages.Codes.CONFIG_SUCCESS), MsgBoxStyle.Information)
            Else
                MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
            End If

            myRMP.CloseComPort()
        Else
            MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub listWriteRegister_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listWriteRegister.SelectedIndexChanged
        ' Only these eight register numbers get a description. Any other text leaves the previous
        ' description in place. The value box is cleared on every change so that an old value is
        ' not written to a new register.
        Select Case listWriteRegister.Text
            Case "4112"
                lblWriteRegisterDescription.Text = "Protocol type"
            Case "4113"
                lblWriteRegisterDescription.Text = "Speed"
            Case "4114"
                lblWriteRegisterDescription.Text = "Parity"
            Case "4115"
                lblWriteRegisterDescription.Text = "Stop bits"
            Case "4116"
                lblWriteRegisterDescription.Text = "Modbus address"
            Case "4117"
                lblWriteRegisterDescription.Text = "Enable changes"
            Case "4118"
                lblWriteRegisterDescription.Text = "Value format"
            Case "4119"
                lblWriteRegisterDescription.Text = "Reset e-counters"
        End Select
        txtWriteValue.Text = ""
    End Sub

    Private Sub btnWriteSingleRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWriteSingleRegister.Click
        If txtWriteValue.Text = "" Then
            MsgBox(myMsg.GetString(UserMessages.Codes.MISSING_DATA_FIELD), MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' The empty check comes before the confirmation, so no write is offered without a value.
        If MsgBox(myMsg.GetString(UserMessages.Codes.CONFIRM_WRITING), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question) = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        TabControl1.Refresh()

        If myRMP.OpenComPort(listCOMPort.SelectedIndex, listCOMBaudRate.Text, listCOMParity.Text, listCOMStopBits.Text) = True Then
            Dim sAddress As String
            sAddress = myHashCounters(listCmdCounters.Text)

            If listTestProtocol.Text = "Modbus RTU" Then
                myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.MODBUS_RTU
            Else
                myRMP.Protocol = Rs485_Modbus_Protocol.Protocols.MODBUS_ASCII
            End If


            ' The register number is passed minus one. For example "4112" is sent as 4111. The
            ' value box text is converted to an Integer.
            If myRMP.ModbusWriteSingleRegister(sAddress, CType(listWriteRegister.Text, Integer) - 1, CType(txtWriteValue.Text, Integer)) Then
                MsgBox(myMsg.GetString(UserMessages.Codes.CONFIG_SUCCESS), MsgBoxStyle.Information)
            Else
                MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
            End If
            myRMP.CloseComPort()
        Else
            MsgBox(myRMP.GetErrorMessage, MsgBoxStyle.Critical)
        End If
        Cursor.Current = Cursors.Default
    End Sub


    Private Sub chkActive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkActive.CheckedChanged
        ' Reset stays enabled while at least one of the two boxes is checked. Unchecking Active
        ' disables it only if Reactive is also unchecked.
        If chkActive.Checked = True Then
            btnResetEnergy.Enabled = True
        Else
            If chkReactive.Checked = False Then
                btnResetEnergy.Enabled = False
            End If
        End If
    End Sub


    Private Sub chkReactive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReactive.CheckedChanged
        ' Same rule from the other box: with Active still checked, unchecking Reactive leaves
        ' Reset enabled.
        If chkReactive.Checked = True Then
            btnResetEnergy.Enabled = True
        Else
            If chkActive.Checked = False Then
                btnResetEnergy.Enabled = False
            End If
        End If
    End Sub
End Class
