' Commands from the Settings tab to the stand-in meter, with production.txt beside
' the program so that the production boxes are shown.
Public Class SettingsCommandTests
    Implements IDisposable

    ''' <summary>
    ''' One float meter at address 07, holding 12, 0, 0, 1.5 and 2.5.
    ''' </summary>
    Private Const METERS As String = "07 1 float 12 0 0 1.5 2.5" & vbLf
    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards, so the file exists
    ''' only while each test runs.
    ''' </summary>
    Private ReadOnly sMarker As String = Path.Combine(Application.StartupPath, "production.txt")

    Public Sub New()
        File.WriteAllText(sMarker, "")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(sMarker)
    End Sub

    ' A window on the Modbus counter Main (address 7), chosen in the command list.
    Private Shared Function Open() As Window
        ' The list sits on a tab page, so that tab is shown before Main is selected; every command
        ' then goes to address 7.
        Dim w As New Window(Window.WithCounters("Modbus", "Main=7"))
        w.Show(w.Form.listCmdCounters)
        w.Form.listCmdCounters.SelectedItem = "Main"
        Return w
    End Function

    <Fact>
    Public Sub ResetSendsTheResetCommandAndShowsTheAnswer()
        Using wire As New Wire(METERS), w As Window = Open()
            w.Form.chkActive.Checked = True
            w.Press(w.Form.btnResetEnergy)
            ' A Modbus write-single-register frame (function 06) to 07, carrying 10 16 hex and the
            ' value 1.
            Assert.True(wire.Received("RX 07 06 10 16 00 01"))
            ' The confirmation prompt is answered OK, and only then is the result shown.
            Assert.Equal({"Do you really want to reset the energy counters?", "Command sent." & vbCr & "See the communication window for the response."}, w.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub SendModbusSettingsSendsTheValuesTyped()
        Using wire As New Wire(METERS), w As Window = Open()
            w.Form.rbtnSetModbusAscii.Checked = True
            w.Form.txtSetAddress.Text = "12"
            w.Form.listSetSpeed.Text = "9600"
            w.Form.listSetParity.Text = "Even"
            w.Form.listSetStop.Text = "2"
            w.Press(w.Form.btnSetSend)
            ' Address 12 goes out as three digits, 012, and parity Even goes out as E.
            Assert.True(wire.Received("RX *MOD,1,9600,E,2,012<CR>"))
            Assert.Equal("Configuration executed", w.Messages.Last())
        End Using
    End Sub

    <Fact>
    Public Sub ABadAddressIsRefusedBeforeAnythingIsSent()
        Using wire As New Wire(METERS), w As Window = Open()
            w.Form.txtSetAddress.Text = "248"
            w.Press(w.Form.btnSetSend)
            Assert.Equal({"Invalid Modbus address"}, w.Messages)
            ' Waits half a second before checking, so a send that arrived late would still be
            ' seen.
            Threading.Thread.Sleep(500)
            Assert.False(wire.Received("RX *"))
        End Using
    End Sub

    <Fact>
    Public Sub ChangeProtocolSendsTheCommandAndDropsTheCounter()
        Using wire As New Wire(METERS), w As Window = Open()
            w.Form.cmbModbusLan.SelectedIndex = 1
            w.Form.txtLanID.Text = "12345678"
            w.Press(w.Form.btnChip)
            ' The typed LAN id appears inside dashes in the frame.
            Assert.True(wire.Received("RX *CFG,1,0,-----12345678-<CR>"))
            Assert.StartsWith("Protocol changed.", w.Messages.Last())
            ' After a protocol change the counter is removed from counters.xml and from both
            ' lists.
            Assert.DoesNotContain("Main", File.ReadAllText(w.FilePath("counters.xml")))
            Assert.Empty(w.Form.listPoll.Items)
            Assert.Empty(w.Form.listCmdCounters.Items)
        End Using
    End Sub

    <Fact>
    Public Sub ConfigureProductSendsTypeProtocolWatchdogAndDynamic()
        Using wire As New Wire(METERS), w As Window = Open()
            w.Form.listProdTipo.Text = "Analizzatore"
            w.Form.listProdProtocollo.Text = "Modbus RTU"
            w.Form.txtProdWatchDog.Text = "45"
            w.Form.chkProdProtocolloDinamico.Checked = True
            w.Press(w.Form.btnProdConfigura)
            ' A watchdog of 45 goes out as three digits, 045.
            Assert.True(wire.Received("RX *SET,1,0,1,045<CR>"))
            Assert.Equal("Configuration executed", w.Messages.Last())
        End Using
    End Sub

    <Theory>
    <InlineData("1000")>
    <InlineData("4a")>
    <InlineData("")>
    Public Sub AWatchdogOver999OrNotANumberIsRefused(ByVal sWatchDog As String)
        Using wire As New Wire(METERS), w As Window = Open()
            w.Form.txtProdWatchDog.Text = sWatchDog
            w.Press(w.Form.btnProdConfigura)
            Assert.Equal("Please enter an interval between 1 and 3600", w.Messages.Last())
            Threading.Thread.Sleep(500)
            Assert.False(wire.Received("RX *"))
        End Using
    End Sub

    <Fact>
    Public Sub TestModbusChangesTheValueFormatAndWritesARegister()
        Using wire As New Wire(METERS), w As Window = Open()
            w.Form.rbtnTestInteger.Checked = True
            w.Press(w.Form.btnTestChangeDataFormat)
            ' Choosing integers writes 1 to register 10 15 hex, which is 4117.
            Assert.True(wire.Received("RX 07 06 10 15 00 01"))
            Assert.Equal("Configuration executed", w.Messages.Last())

            w.Form.listWriteRegister.Text = "4117"
            ' Choosing register 4117 shows its description.
            Assert.Equal("Enable changes", w.Form.lblWriteRegisterDescription.Text)
            w.Press(w.Form.btnWriteSingleRegister)
            ' With no value typed, the write is refused.
            Assert.Equal("Missing Data field content", w.Messages.Last())
            w.Form.txtWriteValue.Text = "5"
            w.Press(w.Form.btnWriteSingleRegister)
            ' The chosen 4117 goes out as 10 14 hex, which is 4116, one less than the number
            ' chosen, carrying the value 5.
            Assert.True(wire.Received("RX 07 06 10 14 00 05"))
            Assert.Equal("Configuration executed", w.Messages.Last())

            ' The meter now sends integers, and a poll reads them as such.
            w.Tick("Main", True)
            w.Press(w.Form.btnRead)
            ' The integer reading is expected as 1.5, whereas the float reading in the next test
            ' is shown as 2.500.
            Assert.True(Window.WaitFor(Function() w.Form.lstReadings.Items.Cast(Of String).Contains("Active energy T1,import L1 (kWh)".PadRight(46) & "1.5"), 30))
            w.Press(w.Form.btnRead)
        End Using
    End Sub

    <Fact>
    Public Sub LittleEndianFloatsReadRightWithLEChosen()
        ' This meter sends its floats little-endian, and big-endian is the form's default.
        Using wire As New Wire("07 1 floatle 12 0 0 1.5 2.5" & vbLf), w As Window = Open()
            Assert.True(w.Form.rbtnBE.Checked)
            w.Form.rbtnLE.Checked = True
            w.Tick("Main", True)
            w.Press(w.Form.btnRead)
            ' With LE chosen, the L2 value decodes to 2.5 and is shown with three decimals.
            Assert.True(Window.WaitFor(Function() w.Form.lstReadings.Items.Cast(Of String).Contains("Active energy T1,import L2 (kWh)".PadRight(46) & "2.500"), 30))
            w.Press(w.Form.btnRead)
            ' Big-endian is chosen again before the window closes.
            w.Form.rbtnBE.Checked = True
        End Using
    End Sub
End Class
