' Storing readings as CSV from the Settings tab while the Communication tab polls.
Public Class StorageTests

    Private Const METERS As String = "07 1 float 12 0 0 1.5 2.5" & vbLf

    Private Shared Function Rows(ByVal w As Window) As String()
        ' Returns no rows until the CSV exists, so WaitFor can check it before the first write.
        Return If(File.Exists(w.FilePath("Main.csv")), File.ReadAllLines(w.FilePath("Main.csv")), New String() {})
    End Function

    Private Shared Sub StartPolling(ByVal w As Window)
        ' Ticks Main, sets a poll timeout of 1 and starts polling; storage must already be started
        ' for rows to be recorded.
        w.Tick("Main", True)
        w.Form.txtPollTimeout.Text = "1"
        w.Press(w.Form.btnRead)
    End Sub

    <Fact>
    Public Sub StartStoresAHeaderAndARowPerPollUntilStop()
        Using wire As New Wire(METERS), w As New Window(Window.WithCounters("Modbus", "Main=7"))
            ' Comma is chosen as the decimal separator, so values appear as 1,500, with semicolons
            ' separating the fields.
            w.Form.rbtnComma.Checked = True
            w.Press(w.Form.btnStart)
            Assert.Equal({"Storage started"}, w.Messages)
            StartPolling(w)
            Assert.True(Window.WaitFor(Function() Rows(w).Length >= 2, 30))
            Dim sRows() As String = Rows(w)
            Assert.StartsWith("Date;Time;Fw version;Overflow;Tariff;Active energy T1,import L1 (kWh);Active energy T1,import L2 (kWh);", sRows(0))
            Assert.EndsWith(";Frequency (Hz);", sRows(0))
            Dim sFields() As String = sRows(1).Split(";"c)
            ' The date field is compared with today's date in the current culture's short form.
            Assert.Equal(CStr(Today), sFields(0))
            ' Skipping date and time, the row holds fw 12, overflow 0, tariff 1 (the held 0 shown
            ' plus one), then 1,500 and 2,500.
            Assert.Equal({"12", "0", "1", "1,500", "2,500"}, sFields.Skip(2).Take(5))
            ' 61 quantities plus date and time make 63 fields, and the trailing semicolon adds an
            ' empty 64th.
            Assert.Equal(61 + 3, sFields.Length)

            ' The Settings tab is locked while polling: polling stops, then storage, then polling
            ' goes on without storing.
            w.Press(w.Form.btnRead)
            w.Press(w.Form.btnStop)
            Assert.Equal("State: INACTIVE", w.Form.lblStorageState.Text)
            Dim nRows As Integer = Rows(w).Length
            Dim nFrames As Integer = wire.Lines.Count
            w.Press(w.Form.btnRead)
            ' Six more wire lines show that polling went on, yet the row count must not grow.
            Assert.True(Window.WaitFor(Function() wire.Lines.Count >= nFrames + 6, 30))
            Assert.Equal(nRows, Rows(w).Length)
            w.Press(w.Form.btnRead)
        End Using
    End Sub

    <Fact>
    Public Sub APlannedStopTimeEndsStorage()
        Using wire As New Wire(METERS), w As New Window(Window.WithCounters("Modbus", "Main=7"))
            w.Form.chkAdvancedStorage.Checked = True
            ' A start time a minute ago makes storage begin at once, and the stop time is six
            ' seconds ahead.
            w.Form.pickerStartTime.Value = Now.AddMinutes(-1)
            w.Form.pickerStopTime.Value = Now.AddSeconds(6)
            w.Form.txtSeconds.Text = "0"
            w.Press(w.Form.btnStart)
            Assert.Equal("State: ACTIVE", w.Form.lblStorageState.Text)
            StartPolling(w)
            ' Allows up to 40 seconds for the planned stop to switch the state.
            Assert.True(Window.WaitFor(Function() w.Form.lblStorageState.Text = "State: INACTIVE", 40))
            Assert.True(Rows(w).Length >= 2)
            w.Press(w.Form.btnRead)
            ' Once polling stops, Start is enabled again.
            Assert.True(w.Form.btnStart.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' The start is an hour ahead. A stop 60 minutes later leaves storage waiting, and a stop equal
    ''' to the start is refused.
    ''' </summary>
    <Theory>
    <InlineData(60, "State: WAITING", "The storage will be started at the requested time")>
    <InlineData(0, "State: INACTIVE", "Storage not started. Stop time less or equal the start time!")>
    Public Sub APlannedStartWaitsAndAStopNotAfterItIsRefused(ByVal nStopAfterStart As Integer, ByVal sState As String, ByVal sMessage As String)
        Using w As New Window()
            w.Form.chkAdvancedStorage.Checked = True
            Dim dStart As DateTime = Now.AddHours(1)
            w.Form.pickerStartTime.Value = dStart
            w.Form.pickerStopTime.Value = dStart.AddMinutes(nStopAfterStart)
            w.Press(w.Form.btnStart)
            Assert.Equal({sMessage}, w.Messages)
            Assert.Equal(sState, w.Form.lblStorageState.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PollingIsRefusedWhileTheCsvIsInUse()
        Using wire As New Wire(METERS), w As New Window(Window.WithCounters("Modbus", "Main=7"))
            w.Press(w.Form.btnStart)
            ' FileShare.None keeps the CSV locked while polling starts, and the lock is released
            ' when this block ends.
            Using myLock As New FileStream(w.FilePath("Main.csv"), FileMode.Create, FileAccess.ReadWrite, FileShare.None)
                StartPolling(w)
            End Using
            Assert.Equal("The file is already in use by another process", w.Messages.Last())
            ' The button still reads Start, so polling never began.
            Assert.Equal("Start", w.Form.btnRead.Text)
        End Using
    End Sub
End Class
