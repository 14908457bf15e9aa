' Talks to metering devices over a serial port using a '#'-separated text protocol in two
' variants, Modbus RTU and Modbus ASCII, plus fixed ASCII configuration commands. Each public
' command builds a frame, writes it through moRS232, raises MsgSent, then calls DoRead. DoRead
' reads the reply into myBuffer and nRead and hands it to the parser that Protocol selects. The
' parsers fill sValues, the counter type and the record count, which GetValue, GetQuantity and
' GetCounterTypeString read later. Every failure goes through SetError, which stores a message
' chosen by Language. OpenComPort must succeed first, and Protocol must be set before sending,
' because both the framing and the parser depend on it.
Imports System.Text

Public Class Rs485_Modbus_Protocol

#Region "Private properties"
    ''' <summary>
    ''' Assigned only in OpenComPort. Every command method dereferences it, so OpenComPort must run
    ''' before any of them.
    ''' </summary>
    Private WithEvents moRS232 As Rs232
    Private Const MAX_VALUES As Integer = 100
    ''' <summary>
    ''' Sentinel returned by GetQuantityIndex for an unmapped index. sValues is declared with upper
    ''' bound OUT_OF_BOUND - 1, so its valid indices are 0 to 100 and the sentinel is never a valid
    ''' slot.
    ''' </summary>
    Private Const OUT_OF_BOUND As Integer = 101
    ''' <summary>
    ''' Byte count and buffer of the last reply, set by DoRead and read by every parser. For Modbus
    ''' ASCII, ParseDataModbus replaces both with the decoded binary frame.
    ''' </summary>
    Private nRead As Integer
    Private myBuffer() As Byte
    Private cReadAddress As Byte
    ''' <summary>
    ''' Parsed values as strings, shared by all parsers and read by GetValue. Entries are
    ''' overwritten by each poll but never cleared, so slots beyond the latest RecordCount keep
    ''' values from earlier replies.
    ''' </summary>
    Private sValues(OUT_OF_BOUND - 1) As String
    ''' <summary>
    ''' ID used for the last request. The parsers compare the reply's address byte or first text
    ''' field with it, to reject answers from another device.
    ''' </summary>
    Private sRspPollID As String
    ''' <summary>
    ''' Position in nRtuRegisterSize and sValues, carried across the three Modbus replies of one
    ''' Poll. Poll resets it to 0 before the first read, which tells ParseDataModbus to read the
    ''' header fields first.
    ''' </summary>
    Private nRtuRegisterIndex As Integer
    ''' <summary>
    ''' Value-format byte taken from the first Modbus reply. 0 selects single-precision float
    ''' decoding; 1 selects scaled-integer decoding built from hex digit strings.
    ''' </summary>
    Private nRtuFormat As Integer
    ''' <summary>
    ''' Byte length of each value record. It is picked from the size tables when the device type is
    ''' read, and drives where each record ends.
    ''' </summary>
    Private nRtuRegisterSize() As Integer

#Region "Modbus constants"
    ''' <summary>
    ''' Poll reads 100 registers from MB_START_ADR (4099), then 100 from MB_START2_ADR - 2 (4197),
    ''' then 8 from MB_START2_ADR + 98 (4297). This covers the ranges 4099–4198, 4197–4296 and
    ''' 4297–4304.
    ''' </summary>
    Private Const MB_START_ADR As Integer = 4099
    Private Const MB_START2_ADR As Integer = 4199
    ''' <summary>
    ''' ChangeValueFormat and ResetEnergyCounters write these registers as the literal byte pairs
    ''' 0x10,0x15 and 0x10,0x16, which equal 4117 and 4118.
    ''' </summary>
    Private Const MB_VALUE_FORMAT_ADR As Integer = 4117
    Private Const MB_RESET_CMD_ADR As Integer = 4118
    Private Const MB_REG_NUMBER As Integer = 100
    Private Const MB_READ_HOLDING_REGISTERS As Integer = &H3
    Private Const MB_WRITE_SINGLE_REGISTER As Integer = &H6
    ''' <summary>
    ''' Reply function codes. 0x83 and 0x86 are the read and write function codes with the high bit
    ''' set, which Modbus uses for exception replies.
    ''' </summary>
    Private Const MB_RSP_ACK As Integer = &H6
    Private Const MB_RSP_READ_NAK As Integer = &H83
    Private Const MB_RSP_ERROR As Integer = &H86
#End Region

#Region "Rtu response offset constants"
    ''' <summary>
    ''' Byte offsets in the first Modbus reply after ASCII decoding: 3 header bytes, then 2 bytes
    ''' per register counted from 4099. For example, RTU_VALUE_FORMAT = 3 + 2 × (4117 − 4099) = 39,
    ''' and RTU_FIRST_VALUE = 3 + 2 × 20 = 43, where the value records begin.
    ''' </summary>
    Private Const RTU_MODBUS_ADR As Integer = 0
    Private Const RTU_MODBUS_FUNCTION As Integer = 1
    Private Const RTU_MODBUS_ERR_CODE As Integer = 2
    Private Const RTU_DEVICE_TYPE As Integer = 3
    Private Const RTU_FW_VERSION As Integer = 5
    Private Const RTU_OVERFLOW As Integer = 7
    Private Const RTU_TARIFF As Integer = 9
    Private Const RTU_PID As Integer = 13
    Private Const RTU_VALUE_FORMAT As Integer = 39
    Private Const RTU_RESET_CMD As Integer = 42
    Private Const RTU_FIRST_VALUE As Integer = 43

    ''' <summary>
    ''' RTU_MINIMUM_LENGTH is the five-byte exception frame: address, function, code and two CRC
    ''' bytes. RTU_MINIMUM_DATA_LENGTH (17) is the shortest data reply Poll accepts. It is also the
    ''' length of every Modbus ASCII request built here: start byte, 12 hex digits, 2 LRC digits, CR
    ''' and LF.
    ''' </summary>
    Private Const RTU_MINIMUM_LENGTH As Integer = 5
    Private Const RTU_MINIMUM_DATA_LENGTH As Integer = 17

#End Region

#Region "Register size definitions"
    ''' <summary>
    ''' Record sizes in bytes: WR is one 16-bit register, DW is two registers and QW is four.
    ''' </summary>
    Private Const WR As Integer = 2
    Private Const DW As Integer = 4
    Private Const QW As Integer = 8

    ''' <summary>
    ''' Byte lengths of the records in reply order. The first three WR entries belong to firmware
    ''' version, overflow and tariff, which ParseDataModbus reads from fixed offsets, so its loop
    ''' starts at table index 3. nSizeThreeEnergy has 43 entries and nSizeThreeMulti has 61,
    ''' matching RTU_THREE_ENERGY_RECORDS and RTU_THREE_MULTI_RECORDS.
    ''' </summary>
    Private nSizeSingleEnergy() As Integer = New Integer(12) {WR, WR, WR, QW, QW, DW, QW, QW, QW, QW, QW, QW, DW}
    Private nSizeSingleMulti() As Integer = New Integer(17) {WR, WR, WR, QW, QW, DW, QW, QW, QW, QW, QW, QW, DW, DW, DW, DW, DW, DW}
    Private nSizeThreeEnergy() As Integer = New Integer(RTU_THREE_ENERGY_RECORDS - 1) {WR, WR, WR, _
        QW, QW, QW, QW, QW, QW, QW, QW, _
        DW, DW, DW, _
        QW, QW, QW, QW, QW, QW, QW, QW, QW, QW, _
        QW, QW, QW, QW, QW, QW, QW, QW, QW, QW, _
        QW, QW, QW, QW, QW, _
        DW, DW, DW, QW}
    Private nSizeThreeMulti() As Integer = New Integer(RTU_THREE_MULTI_RECORDS - 1) {WR, WR, WR, _
        QW, QW, QW, QW, QW, QW, QW, QW, _
        DW, DW, DW, _
        QW, QW, QW, QW, QW, QW, QW, QW, QW, QW, _
        QW, QW, QW, QW, QW, QW, QW, QW, QW, QW, _
        QW, QW, QW, QW, QW, _
        DW, DW, DW, QW, _
        DW, DW, DW, DW, DW, DW, DW, DW, DW, DW, DW, DW, _
        QW, DW, DW, DW, DW, DW}

#End Region

#End Region

#Region "Public methods, properties"
#Region "Events and delegates"
    ''' <summary>
    ''' MsgSent and MsgReceived pass the raw frame to listeners. bHexDump is True only for Modbus
    ''' RTU frames, which are binary; every other framing passes False.
    ''' </summary>
    Public Event MsgReceived(ByVal myBuffer As Byte(), ByVal nLength As Integer, ByVal bHexDump As Boolean)
    Public Event MsgSent(ByVal myBuffer As Byte(), ByVal bHexDump As Boolean)
    Public Event MsgDiagnostic(ByVal sDiagnostic As String)

#End Region

#Region "Enumerations"
    ''' <summary>
    ''' Selects both the outgoing framing and the parser DoRead uses. NONE has no parser, so DoRead
    ''' reports NO_PROTOCOL for it.
    ''' </summary>
    Public Enum Protocols
        NONE = 0
        RS485 = 1
        MODBUS_RTU = 2
        MODBUS_ASCII = 3
        CONFIG = 4
        OLD_RS485 = 5
    End Enum
    ''' <summary>
    ''' The values double as indices into typeEngArray and typeItArray, so CT_ERROR (4) selects the
    ''' last entry of each.
    ''' </summary>
    Public Enum CounterTypes
        SINGLE_ENERGY = 0
        SINGLE_MULTI = 1
        THREE_ENERGY = 2
        THREE_MULTI = 3
        CT_ERROR = 4
    End Enum
    ''' <summary>
    ''' Each value indexes the three error-message arrays. Each array has 19 entries, so LAST (18)
    ''' is the final one.
    ''' </summary>
    Public Enum ErrCodes
        OK = 0
        NO_ANSWER = 1
        OPEN_COM_FAILED = 2
        INVALID_ID = 3
        INDEX_OUT_OF_BOUNDARY = 4
        INVALID_ID_RESPONSE = 5
        MISSING_TERMINATOR = 6
        INCOMPLETE_RESPONSE = 7
        INVALID_FRAME_LENGTH = 8
        CRC_ERROR = 9
        INVALID_MODBUS_ADR = 10
        FUNCTION_NOT_SUPPORTED = 11
        INVALID_REGISTER_ADDRESS = 12
        WRITE_REGISTER_FAILURE = 13
        NO_PROTOCOL = 14
        CMD_REJECTED = 15
        NO_IR_COMMUNICATION = 16
        INVALID_DEVICE_TYPE = 17
        LAST = 18
    End Enum
    Private Enum ParsingCodes
        PARSE_ERROR = -1
        PARSE_ACK = 0
        PARSE_LONG_FRAME = 1
    End Enum
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Writes 0 (float) or 1 to register 0x1015 (4117) and returns whether the device acknowledged
    ''' the write. Every protocol other than MODBUS_RTU gets the Modbus ASCII frame. sID must
    ''' convert to a number that fits in a byte; CheckModbusAddress limits it to 1 to 247.
    ''' </summary>
    Public Function ChangeValueFormat(ByVal sID As String, ByVal bFloat As Boolean) As Boolean
        Dim nCrc As Integer
        Dim nPos As Integer
        ' Drops stale bytes in both directions, so DoRead sees only the reply to this frame.
        moRS232.PurgeBuffer(Rs232.PurgeBuffers.RXClear Or Rs232.PurgeBuffers.TxClear)
        If Protocol = Protocols.MODBUS_RTU Then
            Dim ModbusFrame(7) As Byte
            sRspPollID = sID
            ModbusFrame(RTU_MODBUS_ADR) = CInt(sID)
            ModbusFrame(RTU_MODBUS_FUNCTION) = MB_WRITE_SINGLE_REGISTER
            ModbusFrame(2) = &H10
            ModbusFrame(3) = &H15
            ModbusFrame(4) = 0
            ModbusFrame(5) = IIf(bFloat, 0, 1)
            ' The CRC covers the six bytes before it and is sent low byte first, as Modbus RTU
            ' requires.
            nCrc = ModbusRtuCrc(ModbusFrame, 6)
            ModbusFrame(6) = nCrc And &HFF
            ModbusFrame(7) = nCrc >> 8
            moRS232.Write(ModbusFrame)
            RaiseEvent MsgSent(ModbusFrame, True)
        Else
            ' Frame layout: byte 0 is the start character, bytes 1–12 hold the six Bin2 bytes as
            ' two hex digits each, bytes 13–14 hold the LRC, and bytes 15–16 hold CR LF. For
            ' example, address 5 becomes the digits '0','5' at bytes 1–2.
            Dim ModbusFrame(RTU_MINIMUM_DATA_LENGTH - 1) As Byte
            Dim Bin2(10) As Byte
            sRspPollID = sID
            ModbusFrame(0) = &H3A
            Bin2(0) = CInt(sID)
            Bin2(1) = MB_WRITE_SINGLE_REGISTER
            Bin2(2) = &H10
            Bin2(3) = &H15
            Bin2(4) = 0
            Bin2(5) = IIf(bFloat, 0, 1)
            nPos = 1
            For nByte As Integer = 0 To 5
                Hex2Ascii(ModbusFrame(nPos), ModbusFrame(nPos + 1), Bin2(nByte))
                nPos += 2
            Next
            ' The LRC is computed over the binary bytes, not the hex text. Masking the negated sum
            ' gives its two's complement; a sum of 0x1F gives 0xE1.
            nCrc = ModbusAsciiLrc(Bin2, 0, 6)
            Hex2Ascii(ModbusFrame(13), ModbusFrame(14), nCrc And &HFF)
            ModbusFrame(15) = 13
            ModbusFrame(16) = 10
            moRS232.Write(ModbusFrame)
            RaiseEvent MsgSent(ModbusFrame, False)
        End If
        ' True makes ParseDataModbus expect a write acknowledgement instead of register data.
        Return DoRead(True)
    End Function
    ''' <summary>
    ''' Sends a fixed 24-byte ASCII command. Bytes 5 and 7 carry one digit per flag, '1' when set
    ''' and '0' otherwise. Bytes 14–21 are the first eight characters of sID, so an sID shorter than
    ''' eight characters throws. The parser that Protocol selects checks the reply.
    ''' </summary>
    Public Function ChangeInterfaceProtocol(ByVal bChangeToRs485 As Boolean, ByVal bChangeToMotorola As Boolean, ByVal sID As String) As Boolean
        Dim Buffer(23) As Byte
        Buffer(0) = &H2A
        Buffer(1) = &H43
        Buffer(2) = &H46
        Buffer(3) = &H47
        Buffer(4) = &H2C
        Buffer(5) = IIf(bChangeToRs485, &H31, &H30)
        Buffer(6) = &H2C
        Buffer(7) = IIf(bChangeToMotorola, &H31, &H30)
        Buffer(8) = &H2C
        Buffer(9) = &H2D
        Buffer(10) = &H2D
        Buffer(11) = &H2D
        Buffer(12) = &H2D
        Buffer(13) = &H2D
        Buffer(14) = &H36
        Buffer(14) = Asc(sID(0))
        Buffer(15) = Asc(sID(1))
        Buffer(16) = Asc(sID(2))
        Buffer(17) = Asc(sID(3))
        Buffer(18) = Asc(sID(4))
        Buffer(19) = Asc(sID(5))
        Buffer(20) = Asc(sID(6))
        Buffer(21) = Asc(sID(7))
        Buffer(22) = &H2D
        Buffer(23) = &HD
        moRS232.Write(Buffer)
        RaiseEvent MsgSent(Buffer, False)
        Return DoRead(True)
    End Function
    ''' <summary>
    ''' Every failing check sets INVALID_MODBUS_ADR, which through SetError also resets CounterType
    ''' and RecordCount. Leading zeros pass, so '007' is accepted as 7, while '12a' fails in the
    ''' digit loop.
    ''' </summary>
    Public Function CheckModbusAddress(ByVal sAdr As String) As Boolean
        If sAdr.Length = 0 Then
            SetError(ErrCodes.INVALID_MODBUS_ADR)
            Return False
        End If
        For nPos As Integer = 0 To sAdr.Length - 1
            If Not Char.IsNumber(sAdr.Chars(nPos)) Then
                SetError(ErrCodes.INVALID_MODBUS_ADR)
                Return False
            End If
        Next
        ' Modbus unicast addresses run from 1 to 247. Non-digits are rejected above, before Val.
        If Val(sAdr) = 0 Or Val(sAdr) > 247 Then
            SetError(ErrCodes.INVALID_MODBUS_ADR)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Always returns True. moRS232 is not cleared, and the next OpenComPort replaces it with a new
    ''' instance.
    ''' </summary>
    Public Function CloseComPort() As Boolean
        moRS232.Close()
        RaiseEvent MsgDiagnostic("Stop Communication.")
        Return True
    End Function
    ''' <summary>
    ''' Returns Italian for 'it-IT' and English for every other language, including 'de-DE', which
    ''' SetError does localize.
    ''' </summary>
    Public Function GetCounterTypeString() As String
        Select Case _Language
            Case "it-IT"
                Return typeItArray(_CounterType)
            Case Else
                Return typeEngArray(_CounterType)
        End Select
    End Function
    ''' <summary>
    ''' Returns the label for the nIndex-th value of the current counter type, mapped through
    ''' GetQuantityIndex and padded to 46 characters. For SINGLE_ENERGY, index 4 maps to slot 7,
    ''' whose English label is 'Active energy T2,import L1 (kWh)'.
    ''' </summary>
    Public Function GetQuantity(ByVal nIndex As Integer) As String
        Dim nRealIndex As Integer
        nRealIndex = GetQuantityIndex(nIndex)
        If nRealIndex = OUT_OF_BOUND Then
            SetError(ErrCodes.INDEX_OUT_OF_BOUNDARY)
            Return ""
        End If
        Select Case _Language
            Case "it-IT"
                Return qtyItArray(nRealIndex).PadRight(46)
            Case Else
                Return qtyEngArray(nRealIndex).PadRight(46)
        End Select
    End Function
    ''' <summary>
    ''' Modbus values are stored in full three-phase slot order, so the index goes through the same
    ''' mapping GetQuantity uses. For SINGLE_MULTI, index 13 reads sValues(43).
    ''' </summary>
    Public Function GetValue(ByVal nIndex As Integer) As String
        If _Protocol = Protocols.MODBUS_RTU Or _Protocol = Protocols.MODBUS_ASCII Then nIndex = GetQuantityIndex(nIndex)
        If nIndex = OUT_OF_BOUND Then
            SetError(ErrCodes.INDEX_OUT_OF_BOUNDARY)
            Return ""
        End If
        ' RS485 values are positional. Modbus ones went through GetQuantityIndex above. NONE and
        ' CONFIG return Nothing.
        If _Protocol = Protocols.RS485 Or _Protocol = Protocols.OLD_RS485 Then
            Return sValues(nIndex)
        ElseIf _Protocol = Protocols.MODBUS_RTU Or _Protocol = Protocols.MODBUS_ASCII Then
            Return sValues(nIndex)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Splits address and value into high and low bytes, most significant first, so only their low
    ''' 16 bits are sent. For example, address 4117 becomes 0x10, 0x15. The framing and the
    ''' acknowledgement check match ChangeValueFormat.
    ''' </summary>
    Public Function ModbusWriteSingleRegister(ByVal sID As String, ByVal nAddress As Integer, ByVal nValue As Integer) As Boolean
        Dim nCrc As Integer
        Dim nPos As Integer
        If Protocol = Protocols.MODBUS_RTU Then
            Dim ModbusFrame(7) As Byte
            sRspPollID = sID
            ModbusFrame(RTU_MODBUS_ADR) = CInt(sID)
            ModbusFrame(RTU_MODBUS_FUNCTION) = MB_WRITE_SINGLE_REGISTER
            ModbusFrame(2) = (nAddress And &HFF00) >> 8
            ModbusFrame(3) = nAddress And &HFF
            ModbusFrame(4) = (nValue And &HFF00) >> 8
            ModbusFrame(5) = nValue And &HFF
            nCrc = ModbusRtuCrc(ModbusFrame, 6)
            ModbusFrame(6) = nCrc And &HFF
            ModbusFrame(7) = nCrc >> 8
            moRS232.Write(ModbusFrame)
            RaiseEvent MsgSent(ModbusFrame, True)
        Else
            Dim ModbusFrame(RTU_MINIMUM_DATA_LENGTH - 1) As Byte
            Dim Bin2(10) As Byte
            sRspPollID = sID
            ModbusFrame(0) = &H3A
            Bin2(0) = CInt(sID)
            Bin2(1) = MB_WRITE_SINGLE_REGISTER
            Bin2(2) = (nAddress And &HFF00) >> 8
            Bin2(3) = nAddress And &HFF
            Bin2(4) = (nValue And &HFF00) >> 8
            Bin2(5) = nValue And &HFF
            nPos = 1
            For nByte As Integer = 0 To 5
                Hex2Ascii(ModbusFrame(nPos), ModbusFrame(nPos + 1), Bin2(nByte))
                nPos += 2
            Next
            nCrc = ModbusAsciiLrc(Bin2, 0, 6)
            Hex2Ascii(ModbusFrame(13), ModbusFrame(14), nCrc And &HFF)
            ModbusFrame(15) = 13
            ModbusFrame(16) = 10
            moRS232.Write(ModbusFrame)
            RaiseEvent MsgSent(ModbusFrame, False)
        End If
        Return DoRead(True)
    End Function
    ''' <summary>
    ''' nPort is zero-based, so 0 opens port 1. Parity or stop-bit strings other than the listed
    ''' ones leave that setting unset here. The timeout falls as speed rises: 300 baud gets 10000
    ''' ms, 1200 gets 5000, 4800 gets 2500, and 9600 or more gets 1500.
    ''' </summary>
    Public Function OpenComPort(ByVal nPort As Integer, ByVal sBaudRate As String, ByVal sParity As String, ByVal sStopBits As String) As Boolean
        moRS232 = New Rs232

        Try
            With moRS232
                .Port = nPort + 1
                .BaudRate = CInt(sBaudRate)
                .DataBit = 8
                If sParity = "None" Then
                    .Parity = Rs232.DataParity.Parity_None
                ElseIf sParity = "Even" Then
                    .Parity = Rs232.DataParity.Parity_Even
                ElseIf sParity = "Odd" Then
                    .Parity = Rs232.DataParity.Parity_Odd
                End If
                If sStopBits = "1" Then
                    .StopBit = Rs232.DataStopBit.StopBit_1
                ElseIf sStopBits = "2" Then
                    .StopBit = Rs232.DataStopBit.StopBit_2
                End If
                If .BaudRate = 300 Then
                    .Timeout = 10000
                ElseIf .BaudRate < 2400 Then
                    .Timeout = 5000
                ElseIf .BaudRate < 9600 Then
                    .Timeout = 2500
                Else
                    .Timeout = 1500
                End If
            End With
            ' Both control lines are raised before Open. Any exception in the Try block, including
            ' CInt on a non-numeric baud string, ends as OPEN_COM_FAILED. That message names the
            ' port only if the COMPort property was set.
            moRS232.Dtr = True
            moRS232.Rts = True
            moRS232.Open()
            RaiseEvent MsgDiagnostic("Start Communication.")
            Return True
        Catch objEx As Exception
            SetError(ErrCodes.OPEN_COM_FAILED)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Requests a full reading. The text protocols need one request and one reply. Modbus needs
    ''' three read requests, with a 1500 ms pause between them; ParseDataModbus joins their replies
    ''' through nRtuRegisterIndex. A failed step returns False with the error already stored by
    ''' SetError.
    ''' </summary>
    Public Function Poll(ByVal sID As String) As Boolean
        Dim nPos As Integer
        Dim bRes As Boolean
        If sID.Length = 0 Then
            SetError(ErrCodes.INVALID_ID)
            Return False
        End If
        moRS232.PurgeBuffer(Rs232.PurgeBuffers.RXClear Or Rs232.PurgeBuffers.TxClear)
        If Protocol = Protocols.RS485 Or Protocol = Protocols.OLD_RS485 Then
            ' The size is 5 header bytes plus the ID plus a CR. For example, ID '12' gives an
            ' 8-byte buffer with the CR at index 7.
            Dim Buffer(sID.Length + 5) As Byte
            sRspPollID = sID
            Buffer(0) = &H3A
            Buffer(1) = &H52
            Buffer(2) = &H45
            ' Only this fourth header byte differs between the two text protocol variants.
            If Protocol = Protocols.RS485 Then
                Buffer(3) = &H42
            Else
                Buffer(3) = &H41
            End If
            Buffer(4) = &H2C
            For nPos = 0 To sID.Length - 1
                Buffer(5 + nPos) = Asc(sID(nPos))
            Next
            ' After the For loop nPos equals sID.Length, so this writes the byte just past the ID.
            Buffer(5 + nPos) = &HD
            moRS232.Write(Buffer)
            RaiseEvent MsgSent(Buffer, False)
            bRes = DoRead(False)
        Else
            PollModbus(sID, MB_START_ADR, MB_REG_NUMBER)
            ' Reset after sending so the first reply is parsed as the header block. The next two
            ' replies continue from the record where the previous reply stopped.
            nRtuRegisterIndex = 0
            bRes = DoRead(False)
            If Not bRes Then
                Return False
            End If
            System.Threading.Thread.Sleep(1500)
            PollModbus(sID, MB_START2_ADR - 2, MB_REG_NUMBER)
            bRes = DoRead(False)
            If Not bRes Then
                Return False
            End If
            System.Threading.Thread.Sleep(1500)
            PollModbus(sID, MB_START2_ADR + 98, 8)
            bRes = DoRead(False)
            If Not bRes Then
                Return False
            End If
        End If
        Return bRes
    End Function
    ''' <summary>
    ''' Sends a 15-byte ASCII command: a device-type digit, a protocol digit ('1' for 'Rs485', '0'
    ''' for 'Modbus RTU', '2' for anything else), a flag digit and a three-digit watchdog value. The
    ''' string arguments are compared exactly, case included.
    ''' </summary>
    Public Function ProductConfiguration(ByVal sType As String, ByVal sProtocol As String, ByVal sWatchDog As String, ByVal bDynamic As Boolean) As Boolean
        Dim Buffer(14) As Byte
        Buffer(0) = &H2A
        Buffer(1) = &H53
        Buffer(2) = &H45
        Buffer(3) = &H54
        Buffer(4) = &H2C
        Buffer(5) = IIf(sType = "Analizzatore", &H31, &H30)
        Buffer(6) = &H2C
        Buffer(7) = IIf(sProtocol = "Rs485", &H31, IIf(sProtocol = "Modbus RTU", &H30, &H32))
        Buffer(8) = &H2C
        Buffer(9) = IIf(bDynamic, &H31, &H30)
        Buffer(10) = &H2C
        ' Pads to three characters, so '5' becomes '005'. Longer strings send only their first
        ' three characters.
        sWatchDog = sWatchDog.PadLeft(3, "0"c)
        Buffer(11) = Asc(sWatchDog(0))
        Buffer(12) = Asc(sWatchDog(1))
        Buffer(13) = Asc(sWatchDog(2))
        Buffer(14) = &HD
        moRS232.Write(Buffer)
        RaiseEvent MsgSent(Buffer, False)
        ' For 'Trasparente' the reply is still read, but its result is ignored, so the call
        ' reports success even when nothing answers.
        If sProtocol = "Trasparente" Then
            DoRead(True)
            Return True
        End If
        Return DoRead(True)
    End Function
    ''' <summary>
    ''' Clears energy counters. RS485 sends a text command; Modbus writes a bit mask to register
    ''' 0x1016 (4118). Only RS485 takes the text branch, so OLD_RS485, CONFIG and NONE all fall into
    ''' the Modbus ASCII branch.
    ''' </summary>
    Public Function ResetEnergyCounters(ByVal sID As String, ByVal bActiveEnergy As Boolean, ByVal bReactiveEnergy As Boolean) As Boolean
        Dim nPos As Integer
        moRS232.PurgeBuffer(Rs232.PurgeBuffers.RXClear Or Rs232.PurgeBuffers.TxClear)
        If Protocol = Protocols.RS485 Then
            Dim nLength As Integer = 12 + sID.Length
            ' The buffer holds 13 + ID length bytes: 5 header bytes, the ID, 7 command bytes, then
            ' a CR at index 12 + ID length. For example, ID '12' puts the CR at index 14.
            Dim Buffer(nLength) As Byte
            sRspPollID = sID

            Buffer(0) = &H3A
            Buffer(1) = &H43
            Buffer(2) = &H4D
            Buffer(3) = &H44
            Buffer(4) = &H2C
            For nPos = 0 To sID.Length - 1
                Buffer(5 + nPos) = Asc(sID(nPos))
            Next
            ' nPos equals sID.Length after the loop, so this moves it to the first byte after the
            ' ID.
            nPos += 5
            Buffer(nPos) = &H2C
            Buffer(nPos + 1) = &H34
            Buffer(nPos + 2) = &H31
            Buffer(nPos + 3) = &H31
            Buffer(nPos + 4) = &H39
            Buffer(nPos + 5) = &H2C
            ' Both flags give '3', active only gives '1' and reactive only gives '2'. With neither
            ' flag set the byte stays 0 and is sent as 0.
            If bActiveEnergy And bReactiveEnergy Then
                Buffer(nPos + 6) = &H33
            ElseIf bActiveEnergy Then
                Buffer(nPos + 6) = &H31
            ElseIf bReactiveEnergy Then
                Buffer(nPos + 6) = &H32
            End If
            nPos += 7
            Buffer(nPos) = &HD
            moRS232.Write(Buffer)
            RaiseEvent MsgSent(Buffer, False)
        ElseIf Protocol = Protocols.MODBUS_RTU Then
            Dim ModbusFrame(7) As Byte
            sRspPollID = sID
            ModbusFrame(RTU_MODBUS_ADR) = CInt(sID)
            ModbusFrame(RTU_MODBUS_FUNCTION) = MB_WRITE_SINGLE_REGISTER
            ModbusFrame(2) = &H10
            ModbusFrame(3) = &H16
            ModbusFrame(4) = 0
            ' Bit 0 selects active energy and bit 1 reactive energy. Both flags give 3, and
            ' neither gives 0, which is still written.
            If bActiveEnergy Then
                ModbusFrame(5) = 1
            End If
            If bReactiveEnergy Then
                ModbusFrame(5) = ModbusFrame(5) Or 2
            End If
            Dim nCrc As Integer = ModbusRtuCrc(ModbusFrame, 6)
            ModbusFrame(6) = nCrc And &HFF
            ModbusFrame(7) = nCrc >> 8
            moRS232.Write(ModbusFrame)
            RaiseEvent MsgSent(ModbusFrame, True)
        Else
            Dim ModbusFrame(RTU_MINIMUM_DATA_LENGTH - 1) As Byte
            Dim Data(12) As Byte
            sRspPollID = sID
            ModbusFrame(0) = &H3A
            Data(0) = CInt(sID)
            Data(1) = MB_WRITE_SINGLE_REGISTER
            Data(2) = &H10
            Data(3) = &H16
            Data(4) = 0
            Data(5) = IIf(bActiveEnergy, 1, 0) Or IIf(bReactiveEnergy, 2, 0)
            nPos = 1
            For nByte As Integer = 0 To 5
                Hex2Ascii(ModbusFrame(nPos), ModbusFrame(nPos + 1), Data(nByte))
                nPos += 2
            Next
            Dim Crc As Integer = ModbusAsciiLrc(Data, 0, 6)
            Hex2Ascii(ModbusFrame(13), ModbusFrame(14), Crc And &HFF)
            ModbusFrame(15) = 13
            ModbusFrame(16) = 10
            moRS232.Write(ModbusFrame)
            RaiseEvent MsgSent(ModbusFrame, False)
        End If
        Return DoRead(True)
    End Function
    ''' <summary>
    ''' Sends an ASCII command with a mode digit ('0' for RTU, '1' otherwise), the speed text, the
    ''' first character of parity and of stop bits, and a three-digit address. An empty parity or
    ''' stop-bit string throws at index 0.
    ''' </summary>
    Public Function SendModbusConfiguration(ByVal bIsRTU As Boolean, ByVal sAddress As String, ByVal sSpeed As String, ByVal sParity As String, ByVal sStopBits As String) As Boolean
        Dim nLength As Integer = 15 + sSpeed.Length
        ' The array holds 16 + speed length bytes. With '9600' that is 20 bytes: speed at 7–10,
        ' parity at 12, stop bits at 14, address at 16–18 and the CR at 19.
        Dim Buffer(nLength) As Byte
        Dim nPos, i As Integer
        Buffer(0) = &H2A
        Buffer(1) = &H4D
        Buffer(2) = &H4F
        Buffer(3) = &H44
        Buffer(4) = &H2C
        Buffer(5) = IIf(bIsRTU, &H30, &H31)
        Buffer(6) = &H2C
        nPos = 7
        For i = 0 To sSpeed.Length - 1
            Buffer(nPos + i) = Asc(sSpeed(i))
        Next
        ' After the loop i equals sSpeed.Length, so nPos lands on the byte right after the speed
        ' text.
        nPos += i
        Buffer(nPos) = &H2C
        Buffer(nPos + 1) = Asc(sParity(0))
        Buffer(nPos + 2) = &H2C
        Buffer(nPos + 3) = Asc(sStopBits(0))
        Buffer(nPos + 4) = &H2C
        ' '7' becomes '007'. Addresses longer than three characters send only their first three.
        sAddress = sAddress.PadLeft(3, "0"c)
        Buffer(nPos + 5) = Asc(sAddress(0))
        Buffer(nPos + 6) = Asc(sAddress(1))
        Buffer(nPos + 7) = Asc(sAddress(2))
        Buffer(nPos + 8) = &HD
        moRS232.Write(Buffer)
        RaiseEvent MsgSent(Buffer, False)
        Return DoRead(True)
    End Function

#End Region

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Turns pairs of ASCII hex digits, starting at nStart and ending at index nLength, into bytes,
    ''' high digit first. Only 0–9 and uppercase A–F are converted. The digits are converted in
    ''' place, so Frame no longer holds the received text afterwards. For example, '1','A' becomes
    ''' 0x1A.
    ''' </summary>
    Private Function AsciiToHex(ByVal Frame() As Byte, ByVal nStart As Integer, ByVal nLength As Integer) As Byte()
        Dim i, j As Integer
        ' nLength 14 gives 8 slots for 7 pairs. ParseDataModbus uses nRead, not the array length,
        ' so the extra slot is never read.
        Dim Binary() As Byte = New Byte(CInt(nLength / 2)) {}
        j = 0
        For i = nStart To nLength - 1 Step 2
            If Frame(i) >= &H41 And Frame(i) <= &H46 Then
                Frame(i) -= &H37
            ElseIf Frame(i) >= &H30 And Frame(i) <= &H39 Then
                Frame(i) -= &H30
            End If
            If Frame(i + 1) >= &H41 And Frame(i + 1) <= &H46 Then
                Frame(i + 1) -= &H37
            ElseIf Frame(i + 1) >= &H30 And Frame(i + 1) <= &H39 Then
                Frame(i + 1) -= &H30
            End If
            Binary(j) = ((Frame(i) And &HF) << 4) Or (Frame(i + 1))
            j += 1
        Next
        Return Binary
    End Function
    ''' <summary>
    ''' Makes one Read call of up to 1024 bytes within the port timeout, and the parsers work only
    ''' on what that call returned. bWaitRsp matters only to ParseDataModbus.
    ''' </summary>
    Private Function DoRead(ByVal bWaitRsp As Boolean) As Boolean
        Dim bRet As Boolean
        Try
            nRead = moRS232.Read(1024)
            myBuffer = moRS232.InputStream
            If nRead = 0 Then
                SetError(ErrCodes.NO_ANSWER)
                Return False
            End If
            If Protocol = Protocols.RS485 Then
                bRet = ParseDataRs485()
                RaiseEvent MsgReceived(myBuffer, nRead, False)
            ElseIf Protocol = Protocols.OLD_RS485 Then
                bRet = ParseDataOldRs485()
                RaiseEvent MsgReceived(myBuffer, nRead, False)
            ElseIf Protocol = Protocols.MODBUS_RTU Then
                bRet = ParseDataModbus(bWaitRsp)
                RaiseEvent MsgReceived(myBuffer, nRead, True)
            ElseIf Protocol = Protocols.MODBUS_ASCII Then
                RaiseEvent MsgReceived(myBuffer, nRead, False)
                bRet = ParseDataModbus(bWaitRsp)
            ElseIf Protocol = Protocols.CONFIG Then
                bRet = ParseDataConfig()
                RaiseEvent MsgReceived(myBuffer, nRead, False)
            Else
                SetError(ErrCodes.NO_PROTOCOL)
                Return False
            End If
            Return bRet
        Catch objEx As Exception
            _ReadErrorMessage = "Error: " & objEx.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Maps a display index to a slot in sValues and in the label arrays. OLD_RS485 uses
    ''' orderOldType whatever the counter type. Single-phase types look up their order table, and
    ''' three-phase types use the index unchanged up to their record count. Out-of-range indices and
    ''' CT_ERROR yield OUT_OF_BOUND. For example, SINGLE_MULTI index 14 gives slot 49.
    ''' </summary>
    Private Function GetQuantityIndex(ByVal nIndex As Integer) As Integer
        Dim nRealIndex As Integer = OUT_OF_BOUND
        If Protocol = Protocols.OLD_RS485 Then
            If nIndex <= orderOldType.Length - 1 Then
                nRealIndex = orderOldType(nIndex)
            End If
        Else
            Select Case _CounterType
                Case Rs485_Modbus_Protocol.CounterTypes.SINGLE_ENERGY
                    If nIndex > orderSingleEnergy.Length - 1 Then
                        Exit Select
                    End If
                    nRealIndex = orderSingleEnergy(nIndex)
                Case Rs485_Modbus_Protocol.CounterTypes.SINGLE_MULTI
                    If nIndex > orderSingleMulti.Length - 1 Then
                        Exit Select
                    End If
                    nRealIndex = orderSingleMulti(nIndex)
                Case Rs485_Modbus_Protocol.CounterTypes.THREE_ENERGY
                    If nIndex > RTU_THREE_ENERGY_RECORDS - 1 Then
                        Exit Select
                    End If
                    nRealIndex = nIndex
                Case Rs485_Modbus_Protocol.CounterTypes.THREE_MULTI
                    If nIndex > RTU_THREE_MULTI_RECORDS - 1 Then
                        Exit Select
                    End If
                    nRealIndex = nIndex
            End Select
        End If
        Return nRealIndex
    End Function
    ''' <summary>
    ''' Writes a byte as two uppercase hex digits into the two ByRef targets, with a leading '0'
    ''' when needed. For example, 10 becomes '0','A' and 200 becomes 'C','8'.
    ''' </summary>
    Private Sub Hex2Ascii(ByRef cDest1 As Byte, ByRef cDest2 As Byte, ByVal cOrigin As Byte)
        Dim sTemp As String
        sTemp = IIf(cOrigin.ToString("X").Length = 1, "0", "") & cOrigin.ToString("X")
        cDest1 = Asc(sTemp(0))
        cDest2 = Asc(sTemp(1))
    End Sub
    ''' <summary>
    ''' Sums the bytes modulo 256 and returns the negated sum. Callers mask the result with &amp;HFF
    ''' to get the LRC byte. Frame is passed ByRef but not modified.
    ''' </summary>
    Private Function ModbusAsciiLrc(ByRef Frame() As Byte, ByVal nStart As Integer, ByVal nLength As Integer) As Integer
        Dim nSum As Integer
        For i As Integer = nStart To nStart + nLength - 1
            nSum += Frame(i)
            nSum = nSum And &HFF
        Next
        Return -nSum
    End Function
    ''' <summary>
    ''' Standard Modbus CRC-16. It starts at 0xFFFF, XORs in each byte, then shifts right eight
    ''' times, XORing 0xA001 whenever a 1 bit falls out. Callers send and compare the result low
    ''' byte first.
    ''' </summary>
    Private Function ModbusRtuCrc(ByVal Frame() As Byte, ByVal nLength As Integer) As Integer
        Dim nCRC As Integer = &HFFFF
        Dim i As Integer
        Dim nLowBit As Integer
        For i = 0 To nLength - 1
            nCRC = nCRC Xor Frame(i)
            For nBit As Integer = 0 To 7
                nLowBit = nCRC And &H1
                nCRC >>= 1
                If nLowBit = 1 Then
                    nCRC = nCRC Xor &HA001
                End If
            Next
        Next
        Return nCRC
    End Function
    ''' <summary>
    ''' Accepts the reply only when bytes 2 and 3 equal two fixed values; any other reply becomes
    ''' CMD_REJECTED.
    ''' </summary>
    Private Function ParseDataConfig() As Boolean
        If myBuffer(2) = &H4F And myBuffer(3) = &H4B Then
            Return True
        Else
            SetError(ErrCodes.CMD_REJECTED)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Checks length, decodes ASCII, then checks address and checksum. After that it either handles
    ''' a write acknowledgement (bWaitRsp True) or decodes data. Decoding walks this reply's bytes
    ''' record by record using nRtuRegisterSize, converting each record when its last byte arrives.
    ''' If the reply ends before the table does, it returns True and keeps nRtuRegisterIndex, so the
    ''' next Poll reply continues from there.
    ''' </summary>
    Private Function ParseDataModbus(ByVal bWaitRsp As Boolean) As Boolean
        Dim nCrc As Integer
        Dim i, j As Integer
        Dim sByteValue(7) As String
        Dim bsFloat(3) As Byte
        Dim fValue As Single
        Dim nStart, nEnd As Integer
        Dim nRegValue As Integer
        Dim nQuadValue As Long
        If nRead < RTU_MINIMUM_LENGTH Then
            SetError(ErrCodes.INCOMPLETE_RESPONSE)
            Return False
        End If
        If Protocol = Protocols.MODBUS_ASCII Then
            ' Skips the start character at index 0 and stops before CR LF. A 17-character reply
            ' gives 7 binary bytes, the last of which is the LRC.
            myBuffer = AsciiToHex(myBuffer, 1, nRead - 3)
            nRead = CInt((nRead - 3) / 2)
        End If
        If myBuffer(RTU_MODBUS_ADR) <> CInt(sRspPollID) Then
            SetError(ErrCodes.INVALID_ID_RESPONSE)
            Return False
        End If
        If Protocol = Protocols.MODBUS_ASCII Then
            ' The LRC covers every decoded byte except the last, which holds the LRC itself.
            nCrc = ModbusAsciiLrc(myBuffer, 0, nRead - 1)
            If myBuffer(nRead - 1) <> (nCrc And &HFF) Then
                SetError(ErrCodes.CRC_ERROR)
                Return False
            End If
        Else
            ' The CRC covers all but the last two bytes, which must hold it low byte first.
            nCrc = ModbusRtuCrc(myBuffer, nRead - 2)
            If (myBuffer(nRead - 2) <> (nCrc And &HFF)) Or (myBuffer(nRead - 1) <> (nCrc >> 8)) Then
                SetError(ErrCodes.CRC_ERROR)
                Return False
            End If
        End If
        ' Any function code other than the write echo is treated as an exception reply. Codes 1–4
        ' map to errors; any other code returns False without touching the stored error state.
        If bWaitRsp Then
            If myBuffer(RTU_MODBUS_FUNCTION) = MB_RSP_ACK Then
                Return True
            Else
                Select Case myBuffer(RTU_MODBUS_ERR_CODE)
                    Case 1
                        SetError(ErrCodes.FUNCTION_NOT_SUPPORTED)
                    Case 2
                        SetError(ErrCodes.INVALID_REGISTER_ADDRESS)
                    Case 3
                        SetError(ErrCodes.INVALID_REGISTER_ADDRESS)
                    Case 4
                        SetError(ErrCodes.WRITE_REGISTER_FAILURE)
                End Select
                Return False
            End If
        Else
            ' A read exception reply has exactly five bytes and function code 0x83.
            If nRead = 5 And myBuffer(RTU_MODBUS_FUNCTION) = MB_RSP_READ_NAK Then
                Select Case myBuffer(RTU_MODBUS_ERR_CODE)
                    Case 1
                        SetError(ErrCodes.FUNCTION_NOT_SUPPORTED)
                    Case 2
                        SetError(ErrCodes.INVALID_REGISTER_ADDRESS)
                    Case 3
                        SetError(ErrCodes.INVALID_REGISTER_ADDRESS)
                    Case 4
                        SetError(ErrCodes.WRITE_REGISTER_FAILURE)
                End Select
                Return False
            End If

            If nRead < RTU_MINIMUM_DATA_LENGTH Then
                SetError(ErrCodes.INCOMPLETE_RESPONSE)
                Return False
            End If

            ' First reply of a poll: the value format, device type, firmware, overflow and tariff
            ' come from fixed offsets. Values then start at offset 43, with record index 3.
            If nRtuRegisterIndex = 0 Then
                nRtuFormat = myBuffer(RTU_VALUE_FORMAT)
                ' The device-type offset is shifted by Form1.nRtuFloatFormat − nRtuFormat; when
                ' the two are equal it is read at offset 3. Digits 1–4 set the counter type and
                ' record count; 0 and every other value fail.
                Select Case myBuffer(RTU_DEVICE_TYPE + Form1.nRtuFloatFormat - nRtuFormat)
                    Case 0
                        _CounterType = CounterTypes.CT_ERROR
                        SetError(ErrCodes.NO_PROTOCOL)
                        Return False
                    Case 1
                        _CounterType = CounterTypes.THREE_MULTI
                        nRtuRegisterSize = nSizeThreeMulti
                        _RecordCount = RTU_THREE_MULTI_RECORDS
                    Case 2
                        _CounterType = CounterTypes.THREE_ENERGY
                        nRtuRegisterSize = nSizeThreeMulti
                        _RecordCount = RTU_THREE_ENERGY_RECORDS
                    Case 3
                        _CounterType = CounterTypes.SINGLE_MULTI
                        nRtuRegisterSize = nSizeThreeMulti
                        _RecordCount = orderSingleMulti.Length
                    Case 4
                        _CounterType = CounterTypes.SINGLE_ENERGY
                        nRtuRegisterSize = nSizeThreeMulti
                        _RecordCount = orderSingleEnergy.Length
                    Case Else
                        _CounterType = CounterTypes.CT_ERROR
                        SetError(ErrCodes.INVALID_DEVICE_TYPE)
                        Return False
                End Select
                ' Firmware version and overflow use the same shifted offsets (5 and 7 when there
                ' is no shift).
                sValues(0) = CStr(myBuffer(RTU_FW_VERSION + Form1.nRtuFloatFormat - nRtuFormat))
                sValues(1) = CStr(myBuffer(RTU_OVERFLOW + Form1.nRtuFloatFormat - nRtuFormat))
                nRtuRegisterIndex = 3
                nStart = RTU_FIRST_VALUE
                ' The tariff comes from the four bytes at offset 9 and is shown plus one. Format 0
                ' reads it as a float; otherwise it is the word-swapped hex integer divided by
                ' 10000.
                If nRtuFormat = 0 Then
                    bsFloat(3) = myBuffer(RTU_TARIFF + 3)
                    bsFloat(2) = myBuffer(RTU_TARIFF + 2)
                    bsFloat(1) = myBuffer(RTU_TARIFF + 1)
                    bsFloat(0) = myBuffer(RTU_TARIFF)
                    fValue = BitConverter.ToSingle(bsFloat, 0)
                    sValues(2) = CStr(CInt(fValue) + 1)
                Else
                    j = 0
                    For i = RTU_TARIFF To RTU_TARIFF + 3
                        If nRtuFormat = 1 Then
                            sByteValue(j) = IIf(myBuffer(i).ToString("X").Length = 1, "0", "") & myBuffer(i).ToString("X")
                            j += 1
                        End If
                    Next
                    ' Digits are joined in the order 1,0,3,2. For example, bytes 0x00 0x00 0x10
                    ' 0x27 give 0x00002710 = 10000, shown as 2.
                    nRegValue = Convert.ToInt32(sByteValue(1) & sByteValue(0) & sByteValue(3) & sByteValue(2), 16)
                    sValues(2) = CStr(nRegValue / 10000 + 1)
                End If
            Else
                nStart = 3
            End If
            ' nEnd is the last byte of the current record. At index 3 of nSizeThreeMulti, a QW
            ' entry, with nStart 43, nEnd = 50.
            nEnd = nStart + nRtuRegisterSize(nRtuRegisterIndex) - 1
            j = 0
            For i = nStart To nRead - 1
                ' In format 1, each byte of the record is kept as two hex digits until nEnd is
                ' reached and the record is converted.
                If nRtuFormat = 1 Then
                    sByteValue(j) = IIf(myBuffer(i).ToString("X").Length = 1, "0", "") & myBuffer(i).ToString("X")
                    j += 1
                End If
                If i = nEnd Then
                    If nRtuFormat = 0 Then
                        Try
                            ' In format 0, a four-byte record is one float, and an eight-byte
                            ' record is read as a float from its first four bytes, with the rest
                            ' unused. When Form1.nRtuFloatFormat is 0, the bytes go to
                            ' BitConverter in received order; any other value reverses them.
                            If nRtuRegisterSize(nRtuRegisterIndex) = DW Then
                                If Form1.nRtuFloatFormat = 0 Then
                                    bsFloat(3) = myBuffer(i)
                                    bsFloat(2) = myBuffer(i - 1)
                                    bsFloat(1) = myBuffer(i - 2)
                                    bsFloat(0) = myBuffer(i - 3)
                                Else
                                    bsFloat(3) = myBuffer(i - 3)
                                    bsFloat(2) = myBuffer(i - 2)
                                    bsFloat(1) = myBuffer(i - 1)
                                    bsFloat(0) = myBuffer(i)
                                End If
                            Else
                                If Form1.nRtuFloatFormat = 0 Then
                                    bsFloat(3) = myBuffer(i - 4)
                                    bsFloat(2) = myBuffer(i - 5)
                                    bsFloat(1) = myBuffer(i - 6)
                                    bsFloat(0) = myBuffer(i - 7)
                                Else
                                    bsFloat(3) = myBuffer(i - 7)
                                    bsFloat(2) = myBuffer(i - 6)
                                    bsFloat(1) = myBuffer(i - 5)
                                    bsFloat(0) = myBuffer(i - 4)
                                End If
                            End If
                            fValue = BitConverter.ToSingle(bsFloat, 0)
                        Catch objEx As Exception
                            _ReadErrorMessage = "Error: " & objEx.Message
                        End Try
                        sValues(nRtuRegisterIndex) = Format(fValue, "0.##0")
                    Else
                        ' The word-swapped 32-bit integer is divided by 10000, so digits giving
                        ' 0x00002710 show as 1.
                        If nRtuRegisterSize(nRtuRegisterIndex) = DW Then
                            nRegValue = Convert.ToInt32(sByteValue(1) & sByteValue(0) & sByteValue(3) & sByteValue(2), 16)
                            sValues(nRtuRegisterIndex) = CStr(nRegValue / 10000)
                        Else
                            ' The first four bytes form the high part, counted in units of 10^9,
                            ' and the next four form the low part; both are word-swapped, and the
                            ' sum is divided by 10000. For example, high 1 and low 5000 give
                            ' (1000000000 + 5000) / 10000 = 100000.5.
                            nQuadValue = Convert.ToInt64(sByteValue(1) & sByteValue(0) & sByteValue(3) & sByteValue(2), 16) * 1000000000L
                            nRegValue = Convert.ToInt32(sByteValue(5) & sByteValue(4) & sByteValue(7) & sByteValue(6), 16)
                            sValues(nRtuRegisterIndex) = CStr((nRegValue + nQuadValue) / 10000)
                        End If
                        j = 0
                    End If
                    ' Reaching the last table entry ends the parse even if bytes remain. Otherwise
                    ' nEnd moves forward by the size of the next record.
                    If nRtuRegisterIndex = nRtuRegisterSize.Length - 1 Then
                        Return True
                    Else
                        nRtuRegisterIndex += 1
                        nEnd += nRtuRegisterSize(nRtuRegisterIndex)
                        j = 0
                    End If
                End If
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Splits the reply at each '#' until a CR. The first field must equal the polled ID, later
    ''' fields fill sValues in order from 0, and RecordCount becomes their number. There is no
    ''' device-type field, so on success CounterType keeps its previous value. Text after the last
    ''' '#' before the CR is discarded, and a reply with no CR gives MISSING_TERMINATOR.
    ''' </summary>
    Private Function ParseDataOldRs485() As Boolean
        Dim sTemp As New StringBuilder
        Dim i As Integer
        Dim nState As Integer
        Dim n As Integer = 0
        nState = 0
        For i = 0 To nRead - 1
            If ChrW(myBuffer(i)) = "#" Then
                If nState = 0 Then
                    nState = 2
                    'Controllo che l'ID coincida
                    If sRspPollID <> sTemp.ToString Then
                        SetError(ErrCodes.INVALID_ID_RESPONSE)
                        Return False
                    End If
                Else
                    sValues(n) = sTemp.ToString
                    n += 1
                End If
                sTemp.Remove(0, sTemp.Length)
            Else
                If myBuffer(i) = &HD Then
                    _RecordCount = n
                    Return True
                End If
                sTemp.Append(ChrW(myBuffer(i)))
            End If
        Next
        SetError(ErrCodes.MISSING_TERMINATOR)
        Return False
    End Function
    ''' <summary>
    ''' Uses the same field splitting, with nState tracking the field. Field one is the ID, and
    ''' field two is the device-type digit, where '0' is the NO_IR_COMMUNICATION error. Later fields
    ''' fill sValues. For example, with ID '12', the text '12#3#7#0#5#' followed by CR yields
    ''' SINGLE_MULTI, values '7','0','6' and RecordCount 3. More than 101 value fields make
    ''' sValues(n) throw, and DoRead catches it.
    ''' </summary>
    Private Function ParseDataRs485() As Boolean
        Dim sTemp As New StringBuilder
        Dim i As Integer
        Dim nState As Integer
        Dim n As Integer = 0
        nState = 0
        For i = 0 To nRead - 1
            If ChrW(myBuffer(i)) = "#" Then
                If nState = 0 Then
                    nState = 1
                    'Controllo che l'ID coincida
                    If sRspPollID <> sTemp.ToString Then
                        SetError(ErrCodes.INVALID_ID_RESPONSE)
                        Return False
                    End If
                ElseIf nState = 1 Then
                    nState = 2
                    'Controllo che la tipologia del contatore sia valida

                    Select Case sTemp.ToString
                        Case "0"
                            _CounterType = CounterTypes.CT_ERROR
                            SetError(ErrCodes.NO_IR_COMMUNICATION)
                            Return False
                        Case "1"
                            _CounterType = CounterTypes.THREE_MULTI
                        Case "2"
                            _CounterType = CounterTypes.THREE_ENERGY
                        Case "3"
                            _CounterType = CounterTypes.SINGLE_MULTI
                        Case "4"
                            _CounterType = CounterTypes.SINGLE_ENERGY
                        Case Else
                            _CounterType = CounterTypes.CT_ERROR
                            SetError(ErrCodes.INVALID_DEVICE_TYPE)
                            Return False
                    End Select
                Else
                    If n = 2 Then
                        sValues(n) = CStr(CDbl(sTemp.ToString) + 1) 'Aggiungo 1 alla versione Fw
                    Else
                        sValues(n) = sTemp.ToString
                    End If
                    n += 1
                End If
                sTemp.Remove(0, sTemp.Length)
            Else
                If myBuffer(i) = &HD Then
                    _RecordCount = n
                    Return True
                End If
                sTemp.Append(ChrW(myBuffer(i)))
            End If
        Next
        SetError(ErrCodes.MISSING_TERMINATOR)
        Return False
    End Function
    ''' <summary>
    ''' Sends a Read Holding Registers request without reading the reply; Poll calls DoRead
    ''' afterwards. For example, nStart 4099 (0x1003) and 100 registers give the bytes 0x10, 0x03,
    ''' 0x00, 0x64 after the address and function code.
    ''' </summary>
    Private Sub PollModbus(ByVal sID As String, ByVal nStart As Integer, ByVal nRegisters As Integer)
        Dim nCrc As Integer
        Dim nPos As Integer
        If Protocol = Protocols.MODBUS_RTU Then
            Dim ModbusFrame(7) As Byte
            sRspPollID = sID
            ModbusFrame(RTU_MODBUS_ADR) = CInt(sID)
            ModbusFrame(RTU_MODBUS_FUNCTION) = MB_READ_HOLDING_REGISTERS
            ModbusFrame(2) = (nStart And &HFF00) >> 8
            ModbusFrame(3) = nStart And &HFF
            ModbusFrame(4) = (nRegisters And &HFF00) >> 8
            ModbusFrame(5) = nRegisters And &HFF
            nCrc = ModbusRtuCrc(ModbusFrame, 6)
            ModbusFrame(6) = nCrc And &HFF
            ModbusFrame(7) = nCrc >> 8
            moRS232.Write(ModbusFrame)
            RaiseEvent MsgSent(ModbusFrame, True)
        Else
            Dim ModbusFrame(RTU_MINIMUM_DATA_LENGTH - 1) As Byte
            Dim Bin2(10) As Byte
            sRspPollID = sID
            ModbusFrame(0) = &H3A
            Bin2(0) = CInt(sID)
            Bin2(1) = MB_READ_HOLDING_REGISTERS
            Bin2(2) = (nStart And &HFF00) >> 8
            Bin2(3) = nStart And &HFF
            Bin2(4) = (nRegisters And &HFF00) >> 8
            Bin2(5) = nRegisters And &HFF
            nPos = 1
            For nByte As Integer = 0 To 5
                Hex2Ascii(ModbusFrame(nPos), ModbusFrame(nPos + 1), Bin2(nByte))
                nPos += 2
            Next
            nCrc = ModbusAsciiLrc(Bin2, 0, 6)
            Hex2Ascii(ModbusFrame(13), ModbusFrame(14), nCrc And &HFF)
            ModbusFrame(15) = 13
            ModbusFrame(16) = 10
            moRS232.Write(ModbusFrame)
            RaiseEvent MsgSent(ModbusFrame, False)
        End If
    End Sub
    ''' <summary>
    ''' Every failure passes through here. It sets ErrorCode, marks the counter type unknown and
    ''' zeroes RecordCount, so GetQuantityIndex returns OUT_OF_BOUND for every protocol except
    ''' OLD_RS485 until a parse sets a type again. The message is Italian for 'it-IT', German for
    ''' 'de-DE' and English otherwise.
    ''' </summary>
    Private Sub SetError(ByVal nID As ErrCodes)
        _ErrorCode = nID
        _CounterType = CounterTypes.CT_ERROR
        _RecordCount = 0
        Select Case _Language
            Case "it-IT"
                _ReadErrorMessage = errItArray(nID)
            Case "de-DE"
                _ReadErrorMessage = errDeArray(nID)
            Case Else
                _ReadErrorMessage = errEngArray(nID)
        End Select
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Normally set by the parsers. Writing it directly changes which order table GetQuantityIndex
    ''' uses and which label GetCounterTypeString returns.
    ''' </summary>
    Public Property CounterType() As Integer
        Get
            Return _CounterType
        End Get
        Set(ByVal value As Integer)
            _CounterType = value
        End Set
    End Property
    Public Property Language() As String
        Get
            Return _Language
        End Get
        Set(ByVal Value As String)
            _Language = Value
        End Set
    End Property
    ''' <summary>
    ''' Decides the framing in every command and the parser in DoRead. Setting it does nothing to
    ''' the open port.
    ''' </summary>
    Public Property Protocol() As Protocols
        Get
            Return _Protocol
        End Get
        Set(ByVal value As Protocols)
            _Protocol = value
        End Set
    End Property
    ''' <summary>
    ''' Number of values the last successful parse stored; SetError sets it to 0.
    ''' </summary>
    Public ReadOnly Property RecordCount() As Integer
        Get
            Return _RecordCount
        End Get
    End Property
    Public ReadOnly Property GetErrorMessage() As String
        Get
            Return _ReadErrorMessage
        End Get
    End Property
    ''' <summary>
    ''' Changed only by SetError, so it still holds the last failure after a later call succeeds.
    ''' </summary>
    Public ReadOnly Property ErrorCode() As Integer
        Get
            Return _ErrorCode
        End Get
    End Property
    ''' <summary>
    ''' Only stored; OpenComPort takes its baud rate from its own argument.
    ''' </summary>
    Public Property COMBaudRate() As String
        Get
            Return _COMBaudRate
        End Get
        Set(ByVal Value As String)
            _COMBaudRate = Value
        End Set
    End Property
    ''' <summary>
    ''' Also rewrites the Italian and English OPEN_COM_FAILED messages with the one-based port
    ''' number; 0 gives 'COM1 port opening failed!'. The German message stays generic.
    ''' </summary>
    Public Property COMPort() As Integer
        Get
            Return _COMPort
        End Get
        Set(ByVal Value As Integer)
            _COMPort = Value
            errItArray(ErrCodes.OPEN_COM_FAILED) = "Apertura porta COM" & Value + 1 & " fallita!"
            errEngArray(ErrCodes.OPEN_COM_FAILED) = "COM" & Value + 1 & " port opening failed!"
        End Set
    End Property



    Private _CounterType As Integer
    Private _Language As String
    Private _Protocol As Protocols
    Private _RecordCount As Integer
    Private _ReadErrorMessage As String
    Private _ErrorCode As Integer
    Private _COMBaudRate As String
    Private _COMPort As Integer
#End Region

    ''' <summary>
    ''' Indexed by CounterTypes, including CT_ERROR for the last entry.
    ''' </summary>
    Private typeEngArray() As String = {"Single phase energy counter", "Single phase multicounter", "Three phase energy counter", "Three phase multicounter", "Unidentified type"}
    Private typeItArray() As String = {"Contatore di energia monofase", "Analizzatore monofase", "Contatore di energia trifase", "Analizzatore trifase", "Tipo sconosciuto"}
    ''' <summary>
    ''' Slots used by single-phase counters, indexing sValues and the label arrays. Their lengths,
    ''' 13 and 18, are the record counts ParseDataModbus reports for these types.
    ''' </summary>
    Private orderSingleEnergy() As Integer = New Integer(12) {0, 1, 2, 3, 7, 11, 15, 19, 23, 27, 31, 35, 39}
    Private orderSingleMulti() As Integer = New Integer(17) {0, 1, 2, 3, 7, 11, 15, 19, 23, 27, 31, 35, 39, 43, 49, 52, 56, 60}
    ''' <summary>
    ''' Record counts for the three-phase types. They also size nSizeThreeEnergy and nSizeThreeMulti
    ''' and bound the unchanged index mapping in GetQuantityIndex.
    ''' </summary>
    Private Const RTU_THREE_MULTI_RECORDS As Integer = 61
    Private Const RTU_THREE_ENERGY_RECORDS As Integer = 43
    'Old type
    Private orderOldType() As Integer = New Integer(34) {11, 43, 49, 52, 56, 46, _
       12, 44, 50, 53, 57, 47, _
       13, 45, 51, 54, 58, 48, _
       0, 0, 60, 55, 14, 59, _
       42, 6, 18, 10, 22, 26, _
       34, 30, 38, 0, 0}


    ''' <summary>
    ''' 61 labels, one per slot, matching RTU_THREE_MULTI_RECORDS and read through GetQuantityIndex.
    ''' qtyItArray keeps the same order.
    ''' </summary>
    Private qtyEngArray() As String = {"Fw version", "Overflow", "Tariff", "Active energy T1,import L1 (kWh)", "Active energy T1,import L2 (kWh)", _
                          "Active energy T1,import L3 (kWh)", "Active energy T1,import Total (kWh)", "Active energy T2,import L1 (kWh)", _
                          "Active energy T2,import L2 (kWh)", "Active energy T2,import L3 (kWh)", "Active energy T2,import Total (kWh)", _
                          "Active power L1 (kW)", "Active power L2 (kW)", "Active power L3 (kW)", "Active power Total (kW)", "Active energy T1,export L1 (kWh)", _
                          "Active energy T1,export L2 (kWh)", "Active energy T1,export L3 (kWh)", "Active energy T1,export Total (kWh)", _
                          "Active energy T2,export L1 (kWh)", "Active energy T2,export L2 (kWh)", "Active energy T2,export L3 (kWh)", _
                          "Active energy T2,export Total (kWh)", _
                          "Reactive energy T1,import L1 (kVARh)", "Reactive energy T1,import L2 (kVARh)", "Reactive energy T1,import L3 (kVARh)", _
                          "Reactive energy T1,import Total (kVARh)", "Reactive energy T2,import L1 (kVARh)", "Reactive energy T2,import L2 (kVARh)", _
                          "Reactive energy T2,import L3 (kVARh)", "Reactive energy T2,import Total (kVARh)", _
                          "Reactive energy T1,export L1 (kVARh)", "Reactive energy T1,export L2 (kVARh)", "Reactive energy T1,export L3 (kVARh)", _
                          "Reactive energy T1,export Total (kVARh)", "Reactive energy T2,export L1 (kVARh)", "Reactive energy T2,export L2 (kVARh)", _
                          "Reactive energy T2,export L3 (kVARh)", "Reactive energy T2,export Total (kVARh)", _
                          "Reactive power L1 (kVAR)", "Reactive power L2 (kVAR)", "Reactive power L3 (kVAR)", "Reactive power Total (kVAR)", _
                          "Voltage L1-N (V)", "Voltage L2-N (V)", "Voltage L3-N (V)", "Voltage L1-L2 (V)", "Voltage L2-L3 (V)", "Voltage L3-L1 (V)", _
                          "Current L1 (A)", "Current L2 (A)", "Current L3 (A)", _
                          "Apparent power L1 (kVA)", "Apparent power L2 (kVA)", "Apparent power L3 (kVA)", "Apparent power total (kVA)", _
                          "Power factor cos phi L1", "Power factor cos phi L2", "Power factor cos phi L3", "Power factor cos phi Total", _
                          "Frequency (Hz)"}

    Private qtyItArray() As String = {"Versione fw", "Overflow", "Tariffa", "Energia attiva T1,assorbita L1 (kWh)", "Energia attiva T1,assorbita L2 (kWh)", _
                          "Energia attiva T1,assorbita L3 (kWh)", "Energia attiva T1,assorbita Totale (kWh)", "Energia attiva T2,assorbita L1 (kWh)", _
                          "Energia attiva T2,assorbita L2 (kWh)", "Energia attiva T2,assorbita L3 (kWh)", "Energia attiva T2,assorbita Totale (kWh)", _
                          "Potenza attiva L1 (kW)", "Potenza attiva L2 (kW)", "Potenza attiva L3 (kW)", "Potenza attiva totale (kW)", "Energia attiva T1,generata L1 (kWh)", _
                          "Energia attiva T1,generata L2 (kWh)", "Energia attiva T1,generata L3 (kWh)", "Energia attiva T1,generata Totale (kWh)", _
                          "Energia attiva T2,generata L1 (kWh)", "Energia attiva T2,generata L2 (kWh)", "Energia attiva T2,generata L3 (kWh)", _
                          "Energia attiva T2,generata Totale (kWh)", _
                          "Energia reattiva T1,assorbita L1 (kvarh)", "Energia reattiva T1,assorbita L2 (kvarh)", "Energia reattiva T1,assorbita L3 (kvarh)", _
                          "Energia reattiva T1,assorbita Totale (kvarh)", "Energia reattiva T2,assorbita L1 (kvarh)", "Energia reattiva T2,assorbita L2 (kvarh)", _
                          "Energia reattiva T2,assorbita L3 (kvarh)", "Energia reattiva T2,assorbita Totale (kvarh)", _
                          "Energia reattiva T1,generata L1 (kvarh)", "Energia reattiva T1,generata L2 (kvarh)", "Energia reattiva T1,generata L3 (kvarh)", _
                          "Energia reattiva T1,generata Totale (kvarh)", "Energia reattiva T2,generata L1 (kvarh)", "Energia reattiva T2,generata L2 (kvarh)", _
                          "Energia reattiva T2,generata L3 (kvarh)", "Energia reattiva T2,generata Totale (kvarh)", _
                          "Potenza reattiva L1 (kvar)", "Potenza reattiva L2 (kvar)", "Potenza reattiva L3 (kvar)", "Potenza reattiva Totale (kvar)", _
                          "Tensione L1-N (V)", "Tensione L2-N (V)", "Tensione L3-N (V)", "Tensione L1-L2 (V)", "Tensione L2-L3 (V)", "Tensione L3-L1 (V)", _
                          "Corrente L1 (A)", "Corrente L2 (A)", "Corrente L3 (A)", _
                          "Potenza apparente L1 (kVA)", "Potenza apparente L2 (kVA)", "Potenza apparente L3 (kVA)", "Potenza apparente Totale (kVA)", _
                          "Cos phi L1", "Cos phi L2", "Cos phi L3", "Cos phi Totale", _
                          "Frequenza (Hz)"}

    ''' <summary>
    ''' Indexed by ErrCodes, with 19 entries in each language array. The COMPort setter rewrites the
    ''' OPEN_COM_FAILED entry here and in errEngArray.
    ''' </summary>
    Private errItArray() As String = {"Nessun errore", _
                              "Nessuna risposta dal contatore", _
                              "Apertura porta COM fallita!", _
                              "Poll ID non valido", _
                              "Indice fuori dall'intervallo di validità", _
                              "Risposta al poll: ID non valido", _
                              "Terminatore <CR> mancante", _
                              "Risposta non completa", _
                              "Lunghezza della risposta non valida", _
                              "Errore nel CRC", _
                              "L'indirizzo Modbus non è valido", _
                              "L'interfaccia non supporta la funzione richiesta", _
                              "L'interfaccia segnala che l'indirizzo" & vbCrLf & "o il numero di registri richiesti non è valido", _
                              "L'interfaccia ha fallito la scrittura del registro", _
                              "Nessun protocollo selezionato", _
                              "Comando rifutato dall'interafccia", _
                              "La comunicazione IR tra interfaccia e contatore non è attiva" & vbCrLf & "Gli ultimi dati ricevuti sono archiviati nella memoria interna dell'interfaccia", _
                              "Tipo strumento non valido", _
                              "Ultimo"}

    Private errEngArray() As String = {"No error", _
                          "No answer from the counter", _
                          "COM port opening failed!", _
                          "Invalid poll ID", _
                          "Index out of boundary", _
                          "Poll response: invalid ID", _
                          "Terminatore <CR> mancante", _
                          "Incomplete response", _
                          "Invalid response length", _
                          "CRC error", _
                          "Invalid Modbus address", _
                          "The remote interface doesn't support the request function", _
                          "The remote interface reports an invalid register address" & vbCrLf & "or an invalid number of requested registers", _
                          "The remote interface failed to write the register", _
                          "No protocol selected", _
                           "Command rejected by the interface", _
                           "The IR communication between the interface and the counter is inactive." & vbCrLf & "The last data received are stored in the interface internal memory.", _
                          "Invalid device type", _
                          "Last"}

    Private errDeArray() As String = {"Kein Fehler", _
                          "keine Antwort von Zähler", _
                          "Öffnung COM-Port fehlgeschlagen!", _
                          "Poll ID ungültig", _
                          "Index außerhalb des zulässigen Intervalls ", _
                          "Antwort an Poll: ID ungültig", _
                          "<CR> nicht vorhaben", _
                          "Antwort unvollständig ", _
                          "Länge der Antwort unzulässig", _
                          "Fehler in CRC", _
                          "Modbus-Adresse ungültig", _
                          "Funktion wird von der Schnittstelle nicht unterstützt", _
                          "Die Schnittstelle meldet, daß die Adresse" & vbCrLf & "oder die Anzahl der beantragten Verzeichnisse unzulässig ist", _
                          "Schnittstelle hat die Eintragung des Verzeichnisses nicht ausgeführt", _
                          "kein Protokoll selektioniert", _
                           "Steuerbefehl von Schnittstelle verweigert", _
                           "IR-Übertragung zwischen Schnittstelle und Zähler nicht aktiviert " & vbCrLf & "die zuletzt eingegangenen Daten wurden im internen Speicher der Schnittstelle archiviert", _
                          "Instrumententyp ungültig", _
                          "Last"}


End Class
