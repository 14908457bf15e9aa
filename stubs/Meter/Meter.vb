' Stand-in meter for tests and tries, not a real device. A console program that answers the
' frames Rs485_Modbus_Protocol sends (Rs485, old Rs485, Modbus RTU, Modbus ASCII and the
' configuration commands) over a serial link, with meters described in a text file.
' Usage: Meter.exe <port number> <meters file>
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Text

Public Class MeterData
    Public Id As String
    Public Type As Integer          ' 1 three-phase multi, 2 three-phase energy, 3 single-phase multi, 4 single-phase energy
    Public Format As String         ' "float", "floatle" or "int"
    Public FloatLE As Boolean       ' endianness kept for a later switch back to float
    Public Values(60) As Double     ' by quantity index (qtyEngArray)
    Public Regs As New Dictionary(Of Integer, Integer)   ' registers written with function 6
End Class

Public Module Program
    Const MAP_START As Integer = 4099
    Const MAP_END As Integer = 4304
    ' Byte widths of values 3 to 60 from register 4119 (nSizeThreeMulti).
    ReadOnly Sizes() As Integer = {2, 2, 2, 8, 8, 8, 8, 8, 8, 8, 8, 4, 4, 4, _
        8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, _
        4, 4, 4, 8, 4, 4, 4, 4, 4, 4, 4, 4, 4, 4, 4, 4, 8, 4, 4, 4, 4, 4}
    ReadOnly OrderSingleEnergy() As Integer = {0, 1, 2, 3, 7, 11, 15, 19, 23, 27, 31, 35, 39}
    ReadOnly OrderSingleMulti() As Integer = {0, 1, 2, 3, 7, 11, 15, 19, 23, 27, 31, 35, 39, 43, 49, 52, 56, 60}
    ReadOnly OrderOldType() As Integer = {11, 43, 49, 52, 56, 46, 12, 44, 50, 53, 57, 47, 13, 45, 51, 54, 58, 48, _
        0, 0, 60, 55, 14, 59, 42, 6, 18, 10, 22, 26, 34, 30, 38, 0, 0}

    Dim Meters As New List(Of MeterData)
    Dim Inv As CultureInfo = CultureInfo.InvariantCulture

    Sub Main(ByVal args() As String)
        LoadMeters(args(1))
        Dim port As New Rs232
        port.Port = CInt(args(0))
        port.BaudRate = 19200
        port.DataBit = 8
        port.Parity = Rs232.DataParity.Parity_None
        port.StopBit = Rs232.DataStopBit.StopBit_1
        port.Timeout = 1000
        port.Open()
        Console.WriteLine("Listening on COM" & port.Port)
        Console.Out.Flush()
        Do
            Dim n As Integer = port.Read(4096)
            If n > 0 Then
                Dim frame(n - 1) As Byte
                Array.Copy(port.InputStream, frame, n)
                Show("RX ", frame)
                Dim answer() As Byte = Handle(frame)
                If answer IsNot Nothing Then
                    port.Write(answer)
                    Show("TX ", answer)
                End If
            End If
        Loop
    End Sub

    Sub LoadMeters(ByVal path As String)
        For Each line As String In File.ReadAllLines(path)
            Dim t As String = line.Trim()
            If t.Length = 0 OrElse t.StartsWith("#") Then Continue For
            Dim f() As String = t.Split(New Char() {" "c, ChrW(9)}, StringSplitOptions.RemoveEmptyEntries)
            Dim m As New MeterData
            m.Id = f(0)
            m.Type = CInt(f(1))
            m.Format = f(2).ToLowerInvariant()
            m.FloatLE = (m.Format = "floatle")
            For i As Integer = 3 To f.Length - 1
                If i - 3 <= 60 Then m.Values(i - 3) = Double.Parse(f(i), Inv)
            Next
            Meters.Add(m)
        Next
    End Sub

    Sub Show(ByVal prefix As String, ByVal b() As Byte)
        Dim text As Boolean = True
        For Each c As Byte In b
            If Not ((c >= &H20 And c <= &H7E) Or c = 13 Or c = 10) Then text = False
        Next
        Dim sb As New StringBuilder(prefix)
        For i As Integer = 0 To b.Length - 1
            If text Then
                If b(i) = 13 Then
                    sb.Append("<CR>")
                ElseIf b(i) = 10 Then
                    sb.Append("<LF>")
                Else
                    sb.Append(ChrW(b(i)))
                End If
            Else
                If i > 0 Then sb.Append(" ")
                sb.Append(b(i).ToString("X2"))
            End If
        Next
        Console.WriteLine(sb.ToString())
        Console.Out.Flush()
    End Sub

    Function Handle(ByVal f() As Byte) As Byte()
        If f(0) = Asc("*") Then
            ' Configuration command: first two bytes, "OK", CR.
            If f(f.Length - 1) <> 13 Then Return Nothing
            Return New Byte() {f(0), f(1), Asc("O"), Asc("K"), 13}
        End If
        If f(0) = Asc(":") Then
            Dim s As String = Encoding.ASCII.GetString(f).TrimEnd(ChrW(13), ChrW(10)).Substring(1)
            Dim isHex As Boolean = s.Length >= 4 And s.Length Mod 2 = 0
            For Each c As Char In s
                If "0123456789ABCDEFabcdef".IndexOf(c) < 0 Then isHex = False
            Next
            ' A hex body is answered as Modbus ASCII even when it did not end in CR LF, which
            ' Modbus ASCII framing requires.
            If isHex Then Return HandleAscii(s)
            Return HandleRs485(s)
        End If
        Return HandleRtu(f)
    End Function

    Function FindById(ByVal id As String) As MeterData
        For Each m As MeterData In Meters
            If m.Id = id Then Return m
        Next
        Return Nothing
    End Function

    Function FindByAddress(ByVal adr As Integer) As MeterData
        For Each m As MeterData In Meters
            Dim n As Integer
            If Integer.TryParse(m.Id, NumberStyles.None, Inv, n) AndAlso n = adr Then Return m
        Next
        Return Nothing
    End Function

    Function Txt(ByVal v As Double) As String
        Return v.ToString(Inv)
    End Function

    ' ---- Rs485 (text) ----
    Function HandleRs485(ByVal s As String) As Byte()
        Dim p() As String = s.Split(","c)
        If p.Length < 2 Then Return Nothing
        Dim m As MeterData = FindById(p(1))
        If m Is Nothing Then Return Nothing
        Dim sb As New StringBuilder(m.Id & "#")
        If p(0) = "REB" Then
            sb.Append(m.Type & "#")
            Dim order() As Integer
            Select Case m.Type
                Case 3 : order = OrderSingleMulti
                Case 4 : order = OrderSingleEnergy
                Case Else
                    ReDim order(IIf(m.Type = 2, 42, 60))
                    For i As Integer = 0 To order.Length - 1 : order(i) = i : Next
            End Select
            For Each q As Integer In order
                sb.Append(Txt(m.Values(q)) & "#")
            Next
        ElseIf p(0) = "REA" Then
            For Each q As Integer In OrderOldType
                sb.Append(Txt(m.Values(q)) & "#")
            Next
        ElseIf p(0) = "CMD" And p.Length = 4 AndAlso p(2) = "4119" Then
            ResetEnergies(m, CInt(p(3)))
            sb.Append(m.Type & "#")
        Else
            Return Nothing
        End If
        sb.Append(vbCr)
        Return Encoding.ASCII.GetBytes(sb.ToString())
    End Function

    Sub ResetEnergies(ByVal m As MeterData, ByVal n As Integer)
        If (n And 1) <> 0 Then
            For q As Integer = 3 To 22 : m.Values(q) = 0 : Next
        End If
        If (n And 2) <> 0 Then
            For q As Integer = 23 To 38 : m.Values(q) = 0 : Next
        End If
    End Sub

    ' ---- Modbus ----
    Function Crc16(ByVal b() As Byte, ByVal n As Integer) As Integer
        Dim crc As Integer = &HFFFF
        For i As Integer = 0 To n - 1
            crc = crc Xor b(i)
            For k As Integer = 0 To 7
                If (crc And 1) <> 0 Then crc = (crc >> 1) Xor &HA001 Else crc >>= 1
            Next
        Next
        Return crc
    End Function

    Function Lrc(ByVal b() As Byte, ByVal n As Integer) As Byte
        Dim sum As Integer = 0
        For i As Integer = 0 To n - 1 : sum += b(i) : Next
        Return CByte((-sum) And &HFF)
    End Function

    Function HandleRtu(ByVal f() As Byte) As Byte()
        If f.Length < 4 Then Return Nothing
        Dim crc As Integer = Crc16(f, f.Length - 2)
        If f(f.Length - 2) <> (crc And &HFF) Or f(f.Length - 1) <> (crc >> 8) Then Return Nothing
        Dim pdu(f.Length - 3) As Byte
        Array.Copy(f, pdu, f.Length - 2)
        Dim r() As Byte = Answer(pdu)
        If r Is Nothing Then Return Nothing
        Dim o(r.Length + 1) As Byte
        Array.Copy(r, o, r.Length)
        crc = Crc16(r, r.Length)
        o(r.Length) = crc And &HFF
        o(r.Length + 1) = crc >> 8
        Return o
    End Function

    Function HandleAscii(ByVal s As String) As Byte()
        Dim b(s.Length \ 2 - 1) As Byte
        For i As Integer = 0 To b.Length - 1
            b(i) = Convert.ToByte(s.Substring(2 * i, 2), 16)
        Next
        If Lrc(b, b.Length - 1) <> b(b.Length - 1) Then Return Nothing
        Dim pdu(b.Length - 2) As Byte
        Array.Copy(b, pdu, b.Length - 1)
        Dim r() As Byte = Answer(pdu)
        If r Is Nothing Then Return Nothing
        Dim sb As New StringBuilder(":")
        For Each c As Byte In r : sb.Append(c.ToString("X2")) : Next
        sb.Append(Lrc(r, r.Length).ToString("X2"))
        sb.Append(vbCrLf)
        Return Encoding.ASCII.GetBytes(sb.ToString())
    End Function

    ' Address, function and data in; the reply without CRC/LRC out (Nothing: no answer).
    Function Answer(ByVal p() As Byte) As Byte()
        Dim m As MeterData = FindByAddress(p(0))
        If m Is Nothing Then Return Nothing
        Dim reg As Integer = If(p.Length >= 4, p(2) * 256 + p(3), 0)
        Dim value As Integer = If(p.Length >= 6, p(4) * 256 + p(5), 0)
        If p(1) = 3 Then
            ' A zero quantity gets exception code 2 here, and up to the whole 206-register map is
            ' answered in one reply. The Modbus standard allows only 1 to 125 registers per read
            ' and answers any other quantity with exception code 3.
            If reg < MAP_START Or value < 1 Or reg + value - 1 > MAP_END Then Return New Byte() {p(0), &H83, 2}
            Dim map() As Byte = BuildMap(m)
            Dim r(2 + 2 * value) As Byte
            ' Above 127 registers the byte count wraps through And &HFF. Under the standard's
            ' 125-register limit it is at most 250.
            r(0) = p(0) : r(1) = 3 : r(2) = CByte((2 * value) And &HFF)
            Array.Copy(map, 2 * (reg - MAP_START), r, 3, 2 * value)
            Return r
        ElseIf p(1) = 6 Then
            If reg < MAP_START Or reg > MAP_END Then Return New Byte() {p(0), &H86, 2}
            If reg = 4117 Then
                If value = 1 Then
                    m.Format = "int"
                ElseIf value = 0 Then
                    m.Format = IIf(m.FloatLE, "floatle", "float")
                End If
            ElseIf reg = 4118 Then
                ResetEnergies(m, value)
            End If
            m.Regs(reg) = value
            Return p
        End If
        Return New Byte() {p(0), CByte(p(1) Or &H80), 1}
    End Function

    ' The whole register map 4099..4304 in wire order for the meter's current format.
    Function BuildMap(ByVal m As MeterData) As Byte()
        Dim map(2 * (MAP_END - MAP_START + 1) - 1) As Byte
        PutReg(m, map, 4099, m.Type)
        PutReg(m, map, 4100, CInt(m.Values(0)))
        PutReg(m, map, 4101, CInt(m.Values(1)))
        If m.Format = "int" Then
            PutInt(map, 6, CInt(Math.Round(m.Values(2) * 10000)))
        Else
            ' The parser takes the tariff float in received order as little-endian, for both
            ' float formats.
            Array.Copy(BitConverter.GetBytes(CSng(m.Values(2))), 0, map, 6, 4)
        End If
        PutReg(m, map, 4117, IIf(m.Format = "int", 1, 0))
        Dim pos As Integer = 2 * (4119 - MAP_START)
        For q As Integer = 3 To 60
            If m.Format = "int" Then
                Dim scaled As Long = CLng(Math.Round(m.Values(q) * 10000))
                If Sizes(q) = 4 Then
                    PutInt(map, pos, CInt(scaled))
                Else
                    PutInt(map, pos, CInt(scaled \ 1000000000L))
                    PutInt(map, pos + 4, CInt(scaled Mod 1000000000L))
                End If
            Else
                Dim fb() As Byte = BitConverter.GetBytes(CSng(m.Values(q)))   ' little-endian
                If m.Format = "float" Then Array.Reverse(fb)
                Array.Copy(fb, 0, map, pos, 4)
            End If
            pos += Sizes(q)
        Next
        For Each kv As KeyValuePair(Of Integer, Integer) In m.Regs
            PutReg(m, map, kv.Key, kv.Value)
        Next
        Return map
    End Function

    ' One register: high byte first for a big-endian float meter, low byte first otherwise.
    Sub PutReg(ByVal m As MeterData, ByVal map() As Byte, ByVal reg As Integer, ByVal v As Integer)
        Dim o As Integer = 2 * (reg - MAP_START)
        Dim hi As Byte = CByte((v >> 8) And &HFF), lo As Byte = CByte(v And &HFF)
        If m.Format = "float" Then
            map(o) = hi : map(o + 1) = lo
        Else
            map(o) = lo : map(o + 1) = hi
        End If
    End Sub

    ' A 32-bit integer as the parser reads it: high register first, bytes swapped inside each.
    Sub PutInt(ByVal map() As Byte, ByVal o As Integer, ByVal v As Integer)
        map(o) = CByte((v >> 16) And &HFF)
        map(o + 1) = CByte((v >> 24) And &HFF)
        map(o + 2) = CByte(v And &HFF)
        map(o + 3) = CByte((v >> 8) And &HFF)
    End Sub
End Module
