' Test helper: the wire to the stand-in meter. socat links two pseudo-terminals as COM1 and COM2 in
' a folder of their own, which becomes the current folder, so the program's port 1 is COM1; the
' stand-in meter listens on COM2 with the meters given, and what it prints is kept in Lines.
Public Class Wire
    Implements IDisposable

    Public ReadOnly Folder As String = Window.NewFolder()
    Public ReadOnly Lines As New List(Of String)
    Private ReadOnly myProcesses As New List(Of Process)
    Private ReadOnly sOldFolder As String = Environment.CurrentDirectory

    Public Sub New(ByVal sMeters As String)
        Start("socat", "pty,raw,echo=0,link=COM1 pty,raw,echo=0,link=COM2")
        Assert.True(Window.WaitFor(Function() File.Exists(Path.Combine(Folder, "COM1")) AndAlso File.Exists(Path.Combine(Folder, "COM2")), 10))
        Environment.CurrentDirectory = Folder
        If sMeters IsNot Nothing Then
            File.WriteAllText(Path.Combine(Folder, "meters.txt"), sMeters)
            Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Meter.exe") & """ 2 meters.txt")
            Assert.True(Window.WaitFor(Function() Received("Listening"), 20))
        End If
    End Sub

    ''' <summary>True once the stand-in printed a line holding sText.</summary>
    Public Function Received(ByVal sText As String) As Boolean
        SyncLock Lines
            Return Lines.Any(Function(s) s.Contains(sText))
        End SyncLock
    End Function

    Private Sub Start(ByVal sFile As String, ByVal sArguments As String)
        Dim myInfo As New ProcessStartInfo(sFile, sArguments) With {.WorkingDirectory = Folder, .UseShellExecute = False, .RedirectStandardOutput = True}
        Dim myProcess As Process = Process.Start(myInfo)
        AddHandler myProcess.OutputDataReceived, Sub(sender, e)
                                                     If e.Data Is Nothing Then Exit Sub
                                                     SyncLock Lines
                                                         Lines.Add(e.Data)
                                                     End SyncLock
                                                 End Sub
        myProcess.BeginOutputReadLine()
        myProcesses.Add(myProcess)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = sOldFolder
        For Each myProcess As Process In myProcesses
            If Not myProcess.HasExited Then myProcess.Kill()
            myProcess.WaitForExit()
        Next
    End Sub
End Class
