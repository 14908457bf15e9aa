' Stand-in for the outside serial-port class that Rs485_Modbus_Protocol talks through. It is
' written from its callers only and holds just the members they use. It opens, configures, polls,
' reads, writes, flushes and closes the device through libc, because Mono's SerialPort cannot open
' a pseudo-terminal (its DTR ioctl fails). Port n opens the device named "COM" & n in the current
' folder: a real port linked there, or a link that socat makes.
Imports System.Runtime.InteropServices

Public Class Rs232
    Public Enum DataParity
        Parity_None = 0
        Parity_Odd = 1
        Parity_Even = 2
    End Enum
    Public Enum DataStopBit
        StopBit_1 = 1
        StopBit_2 = 2
    End Enum
    <Flags()> Public Enum PurgeBuffers
        RXClear = 1
        TxClear = 2
    End Enum

    Public Port As Integer = 1
    Public BaudRate As Integer = 9600
    Public DataBit As Integer = 8
    Public Parity As DataParity = DataParity.Parity_None
    Public StopBit As DataStopBit = DataStopBit.StopBit_1
    ''' <summary>Milliseconds Read waits for the first byte of a reply.</summary>
    Public Timeout As Integer = 1500
    Public Dtr As Boolean
    Public Rts As Boolean
    ''' <summary>The bytes of the last reply that Read received.</summary>
    Public InputStream As Byte() = New Byte() {}

    ' A reply ends when no byte follows for this many milliseconds.
    Private Const FRAME_GAP As Integer = 100
    Private nHandle As Integer = -1

    <StructLayout(LayoutKind.Sequential)> Private Structure PollFd
        Public fd As Integer
        Public events As Short
        Public revents As Short
    End Structure

    Private Declare Function open Lib "libc" (ByVal path As String, ByVal flags As Integer) As Integer
    Private Declare Function close Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function fcntl Lib "libc" (ByVal fd As Integer, ByVal cmd As Integer, ByVal arg As Integer) As Integer
    Private Declare Function tcgetattr Lib "libc" (ByVal fd As Integer, ByVal termios As Byte()) As Integer
    Private Declare Function tcsetattr Lib "libc" (ByVal fd As Integer, ByVal action As Integer, ByVal termios As Byte()) As Integer
    Private Declare Sub cfmakeraw Lib "libc" (ByVal termios As Byte())
    Private Declare Function cfsetspeed Lib "libc" (ByVal termios As Byte(), ByVal speed As UInteger) As Integer
    Private Declare Function tcflush Lib "libc" (ByVal fd As Integer, ByVal queue As Integer) As Integer
    Private Declare Function ioctl Lib "libc" (ByVal fd As Integer, ByVal request As UInteger, ByRef bits As Integer) As Integer
    Private Declare Function poll Lib "libc" (ByRef fds As PollFd, ByVal nfds As UInteger, ByVal timeout As Integer) As Integer
    Private Declare Function read Lib "libc" (ByVal fd As Integer, ByVal buffer As Byte(), ByVal count As IntPtr) As IntPtr
    Private Declare Function write Lib "libc" (ByVal fd As Integer, ByVal buffer As Byte(), ByVal count As IntPtr) As IntPtr

    Public Sub Open()
        ' O_RDWR Or O_NOCTTY Or O_NONBLOCK, so opening does not wait for a carrier.
        nHandle = open("COM" & Port, &H902)
        If nHandle < 0 Then
            Throw New System.IO.IOException("COM" & Port & " cannot be opened (errno " & Marshal.GetLastWin32Error() & ")")
        End If
        Dim termios(63) As Byte
        tcgetattr(nHandle, termios)
        cfmakeraw(termios)
        cfsetspeed(termios, CUInt(BaudRate))
        ' c_cflag lies at byte 8: CSIZE &H30, CSTOPB &H40, CREAD &H80, PARENB &H100, PARODD &H200, CLOCAL &H800.
        Dim nFlags As Integer = BitConverter.ToInt32(termios, 8) And Not (&H30 Or &H40 Or &H100 Or &H200)
        nFlags = nFlags Or ((DataBit - 5) << 4) Or &H80 Or &H800
        If StopBit = DataStopBit.StopBit_2 Then nFlags = nFlags Or &H40
        If Parity = DataParity.Parity_Even Then nFlags = nFlags Or &H100
        If Parity = DataParity.Parity_Odd Then nFlags = nFlags Or &H300
        BitConverter.GetBytes(nFlags).CopyTo(termios, 8)
        If tcsetattr(nHandle, 0, termios) <> 0 Then
            Close()
            Throw New System.IO.IOException("COM" & Port & " cannot be configured")
        End If
        ' Back to blocking writes (F_SETFL); reads wait in poll.
        fcntl(nHandle, 4, 0)
        ' TIOCMBIS / TIOCMBIC for DTR (2) and RTS (4). A pseudo-terminal refuses them, which is harmless.
        ioctl(nHandle, If(Dtr, &H5416UI, &H5417UI), 2)
        ioctl(nHandle, If(Rts, &H5416UI, &H5417UI), 4)
    End Sub

    Public Sub Close()
        If nHandle >= 0 Then
            close(nHandle)
            nHandle = -1
        End If
    End Sub

    Public Sub Write(ByVal Buffer As Byte())
        Dim nDone As Integer = 0
        While nDone < Buffer.Length
            Dim rest(Buffer.Length - nDone - 1) As Byte
            Array.Copy(Buffer, nDone, rest, 0, rest.Length)
            Dim n As Integer = write(nHandle, rest, New IntPtr(rest.Length)).ToInt32()
            If n < 0 Then Throw New System.IO.IOException("COM" & Port & " write failed")
            nDone += n
        End While
    End Sub

    ''' <summary>
    ''' Waits up to Timeout for a reply and keeps reading while bytes keep arriving, at most nBytes.
    ''' Returns the number of bytes received, 0 when none came; they are left in InputStream.
    ''' </summary>
    Public Function Read(ByVal nBytes As Integer) As Integer
        Dim myBuffer(nBytes - 1) As Byte
        Dim nGot As Integer = 0
        Dim nWait As Integer = Timeout
        While nGot < nBytes AndAlso WaitInput(nWait)
            Dim chunk(nBytes - nGot - 1) As Byte
            Dim n As Integer = read(nHandle, chunk, New IntPtr(chunk.Length)).ToInt32()
            If n <= 0 Then Exit While
            Array.Copy(chunk, 0, myBuffer, nGot, n)
            nGot += n
            nWait = FRAME_GAP
        End While
        ReDim Preserve myBuffer(nGot - 1)
        InputStream = myBuffer
        Return nGot
    End Function

    Public Sub PurgeBuffer(ByVal Mode As PurgeBuffers)
        ' TCIFLUSH 0, TCOFLUSH 1, TCIOFLUSH 2.
        If Mode = (PurgeBuffers.RXClear Or PurgeBuffers.TxClear) Then
            tcflush(nHandle, 2)
        ElseIf Mode = PurgeBuffers.RXClear Then
            tcflush(nHandle, 0)
        ElseIf Mode = PurgeBuffers.TxClear Then
            tcflush(nHandle, 1)
        End If
    End Sub

    ' True once a byte can be read within nMilliseconds; a signal that breaks the wait restarts it.
    Private Function WaitInput(ByVal nMilliseconds As Integer) As Boolean
        Dim myClock As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Dim myPoll As PollFd
        Do
            myPoll.fd = nHandle
            myPoll.events = 1
            myPoll.revents = 0
            Dim nLeft As Integer = CInt(Math.Max(0, nMilliseconds - myClock.ElapsedMilliseconds))
            Dim n As Integer = poll(myPoll, 1, nLeft)
            If n > 0 Then Return (myPoll.revents And 1) <> 0
            If n = 0 OrElse nLeft = 0 Then Return False
        Loop
    End Function
End Class
