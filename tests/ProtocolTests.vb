Imports System.Globalization
Imports P = SocketServer.Rs485_Modbus_Protocol

' The polling rules: one poll per protocol through Rs485_Modbus_Protocol against the stand-in meter, and
' the errors a user meets.
Public Class ProtocolTests

    ' Value of quantity q held by the stand-ins: fw 12, overflow 0, tariff 0, then q + 0.25.
    Private Shared Function Held(ByVal q As Integer) As Double
        Return If(q = 0, 12, If(q < 3, 0, q + 0.25))
    End Function

    ''' <summary>
    ''' Joins the 61 held values with invariant formatting, so the decimal point stays a dot under
    ''' any culture: "12 0 0 3.25 4.25 … 60.25".
    ''' </summary>
    Private Shared ReadOnly VALUES As String = String.Join(" ", Enumerable.Range(0, 61).Select(Function(q) Held(q).ToString(CultureInfo.InvariantCulture)))
    ' 07 three-phase multicounter (float), 9 single-phase multicounter (integer).
    Private Shared ReadOnly METERS As String = "07 1 float " & VALUES & vbLf & "9 3 int " & VALUES & vbLf

    ''' <summary>
    ''' Opens port 0 at 19200 baud, no parity and one stop bit, and fails at once if the port will
    ''' not open. The protocol is set afterwards and can be changed again on the returned object.
    ''' </summary>
    Private Shared Function Open(ByVal nProtocol As P.Protocols) As P
        Dim myRMP As New P
        Assert.True(myRMP.OpenComPort(0, "19200", "None", "1"))
        myRMP.Protocol = nProtocol
        Return myRMP
    End Function

    ' Each shown value is the one the meter holds for the quantity named beside it; the tariff is
    ' shown plus one.
    Private Shared Sub AssertReadings(ByVal myRMP As P, ByVal nRecords As Integer, ByVal fQuantity As Func(Of Integer, Integer))
        ' A separate three-phase instance supplies the full list of 61 names, so record i of any
        ' meter is checked against the name of its quantity in that list.
        Dim myNames As New P With {.CounterType = P.CounterTypes.THREE_MULTI}
        Dim sNames() As String = Enumerable.Range(0, 61).Select(Function(q) myNames.GetQuantity(q)).ToArray()
        Assert.Equal(nRecords, myRMP.RecordCount)
        For i As Integer = 0 To nRecords - 1
            Dim q As Integer = fQuantity(i)
            Assert.Equal(sNames(q), myRMP.GetQuantity(i))
            ' The tariff, quantity 2, holds 0 but is expected as 1; every value is compared to
            ' three decimal places.
            Assert.Equal(If(q = 2, 1, Held(q)), Double.Parse(myRMP.GetValue(i)), 3)
        Next
    End Sub

    <Fact>
    Public Sub EachProtocolReadsTheMetersValuesUnderTheirNames()
        ' The quantity numbers the single-phase meter reports, in record order: 18 of the 61.
        Dim nSingleMulti() As Integer = {0, 1, 2, 3, 7, 11, 15, 19, 23, 27, 31, 35, 39, 43, 49, 52, 56, 60}
        ' The quantity behind each of the 35 records under OLD_RS485; an entry of 0 expects the fw
        ' name and the value 12.
        Dim nOld() As Integer = {11, 43, 49, 52, 56, 46, 12, 44, 50, 53, 57, 47, 13, 45, 51, 54, 58, 48, 0, 0, 60, 55, 14, 59, 42, 6, 18, 10, 22, 26, 34, 30, 38, 0, 0}
        Using wire As New Wire(METERS)
            Dim myRMP As P = Open(P.Protocols.RS485)
            ' Under RS485 the address is passed as "07", while the Modbus protocols below take "7"
            ' and "9".
            Assert.True(myRMP.Poll("07"))
            Assert.Equal("Three phase multicounter", myRMP.GetCounterTypeString())
            AssertReadings(myRMP, 61, Function(i) i)

            ' The same open port is reused, and only Protocol changes between polls.
            myRMP.Protocol = P.Protocols.OLD_RS485
            Assert.True(myRMP.Poll("07"))
            AssertReadings(myRMP, nOld.Length, Function(i) nOld(i))

            myRMP.Protocol = P.Protocols.MODBUS_RTU
            Assert.True(myRMP.Poll("7"))
            AssertReadings(myRMP, 61, Function(i) i)

            myRMP.Protocol = P.Protocols.MODBUS_ASCII
            Assert.True(myRMP.Poll("9"))
            Assert.Equal("Single phase multicounter", myRMP.GetCounterTypeString())
            AssertReadings(myRMP, nSingleMulti.Length, Function(i) nSingleMulti(i))
            myRMP.CloseComPort()
        End Using
    End Sub

    <Fact>
    Public Sub AnAbsentIdGetsNoAnswer()
        Using wire As New Wire(METERS)
            Dim myRMP As P = Open(P.Protocols.RS485)
            ' No meter on the wire has address 08, so the poll fails with NO_ANSWER.
            Assert.False(myRMP.Poll("08"))
            Assert.Equal(P.ErrCodes.NO_ANSWER, CType(myRMP.ErrorCode, P.ErrCodes))
            Assert.Equal("No answer from the counter", myRMP.GetErrorMessage)
            myRMP.CloseComPort()
        End Using
    End Sub

    <Fact>
    Public Sub AnAnswerFromAnotherIdIsRefused()
        ' The wire holds no meter, so the task below is the only thing that replies.
        Using wire As New Wire(Nothing)
            ' The far end answers every request as meter 08.
            Dim myFarEnd As New Global.Meter.Rs232 With {.Port = 2, .Timeout = 5000}
            myFarEnd.Open()
            ' Reads up to 1024 bytes and, if any arrived, answers with a frame tagged 08 whatever
            ' was asked.
            Dim myAnswer As Task = Task.Run(Sub()
                                                If myFarEnd.Read(1024) > 0 Then myFarEnd.Write(Text.Encoding.ASCII.GetBytes("08#1#12#0#0#" & vbCr))
                                            End Sub)
            Dim myRMP As P = Open(P.Protocols.RS485)
            ' The poll asks for 07 but gets the reply from 08, so it fails with
            ' INVALID_ID_RESPONSE rather than NO_ANSWER.
            Assert.False(myRMP.Poll("07"))
            Assert.Equal(P.ErrCodes.INVALID_ID_RESPONSE, CType(myRMP.ErrorCode, P.ErrCodes))
            ' The reply task is awaited before either port closes.
            myAnswer.Wait()
            myRMP.CloseComPort()
            myFarEnd.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AModbusExceptionIsReported()
        Using wire As New Wire(METERS)
            Dim myRMP As P = Open(P.Protocols.MODBUS_RTU)
            ' Writing register 5000 on meter 7 fails. Under the Modbus standard, 86 is function 06
            ' with its exception bit set, and 02 is the exception code.
            Assert.False(myRMP.ModbusWriteSingleRegister("7", 5000, 1))
            Assert.Equal(P.ErrCodes.INVALID_REGISTER_ADDRESS, CType(myRMP.ErrorCode, P.ErrCodes))
            Assert.True(wire.Received("07 86 02"))
            ' A failed write leaves no reading, so the first value is empty.
            Assert.Equal("", myRMP.GetValue(0))
            myRMP.CloseComPort()
        End Using
    End Sub
End Class
