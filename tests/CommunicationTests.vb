' Polling meters from the Communication tab, and copying its lists.
Public Class CommunicationTests

    ''' <summary>
    ''' Each line follows the layout LoadMeters reads: id, type, number format, then values by
    ''' quantity index. Id "07" still matches Modbus address 7, because FindByAddress parses it as a
    ''' number. Quantity 3 is 1.5 for meter 07 and 100.25 for meter 5, the readings the first test
    ''' waits for.
    ''' </summary>
    Private Const METERS As String = "07 1 float 12 0 0 1.5 2.5" & vbLf & "5 4 int 3 0 1 100.25" & vbLf

    ''' <summary>
    ''' The label and the value are matched at the two ends, so the padding between them does not
    ''' matter.
    ''' </summary>
    Private Shared Function Shows(ByVal myList As ListBox, ByVal sStart As String, ByVal sEnd As String) As Boolean
        Return myList.Items.Cast(Of String)().Any(Function(s) s.StartsWith(sStart) AndAlso s.EndsWith(sEnd))
    End Function

    <Fact>
    Public Sub StartPollsEachTickedCounterInTurnAndStopClosesThePort()
        Using wire As New Wire(METERS), w As New Window(Window.WithCounters("Modbus", "Main=7", "Flat=5", "Spare=9"))
            w.Tick("Main", True)
            w.Tick("Flat", True)
            w.Form.txtPollTimeout.Text = "1"
            w.Press(w.Form.btnRead)
            Assert.Equal("Stop", w.Form.btnRead.Text)

            Assert.True(Window.WaitFor(Function() w.Form.lblCurCounter.Text = "Counter: Main - Three phase multicounter" AndAlso Shows(w.Form.lstReadings, "Active energy T1,import L1 (kWh) ", "1.500"), 30))
            Assert.True(Window.WaitFor(Function() w.Form.lblCurCounter.Text = "Counter: Flat - Single phase energy counter" AndAlso Shows(w.Form.lstReadings, "Active energy T1,import L1 (kWh) ", "100.25"), 30))
            Assert.Contains("TX >> ", w.Form.lstStatus.Items.Cast(Of String))
            Assert.Contains("RX << ", w.Form.lstStatus.Items.Cast(Of String))
            ' Spare is not ticked, so no frame addressed to 9 may reach the meter program. Its
            ' Show logs a binary frame as "RX " followed by hex bytes, with the address first.
            Assert.False(wire.Received("RX 09"))

            w.Press(w.Form.btnRead)
            Assert.Equal("Start", w.Form.btnRead.Text)
            Assert.True(Window.WaitFor(Function() w.Form.lstStatus.Items.Contains("Stop Communication.")))
        End Using
    End Sub

    <Fact>
    Public Sub AnAbsentCounterShowsNoAnswer()
        ' No meter in METERS has address 9, so Answer returns Nothing, no reply is sent, and the
        ' form must report it.
        Using wire As New Wire(METERS), w As New Window(Window.WithCounters("Modbus", "Spare=9"))
            w.Tick("Spare", True)
            w.Press(w.Form.btnRead)
            Assert.True(Window.WaitFor(Function() w.Form.lstStatus.Items.Contains("No Answer")))
            Assert.Equal("No answer from the counter", w.Form.lblComState.Text)
            w.Press(w.Form.btnRead)
        End Using
    End Sub

    <Fact>
    Public Sub CopyPutsTheLogAndTheReadingsOnTheClipboard()
        Using w As New Window()
            w.Form.DiagCopy.PerformClick()
            ' DiagCopy adds a newline after every item, so a status list holding only "Ready"
            ' copies as "Ready" plus CR LF.
            Assert.Equal("Ready" & vbCrLf, Clipboard.GetText())
            w.Form.lstReadings.Items.AddRange({"Frequency (Hz) 50.000", "Current L1 (A) 1.500"})
            w.Form.ReadingsCopy.PerformClick()
            Assert.Equal("Frequency (Hz) 50.000" & vbCrLf & "Current L1 (A) 1.500" & vbCrLf, Clipboard.GetText())
        End Using
    End Sub
End Class
