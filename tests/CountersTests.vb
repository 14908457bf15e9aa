' The Counters tab, the counter families and the settings kept between runs.
Public Class CountersTests

    ''' <summary>
    ''' Reloads counters.xml from disk on every call, so assertions see what the program saved
    ''' rather than what it shows. It returns the first counter whose ID attribute equals the alias,
    ''' or Nothing when none does, which the removal test relies on.
    ''' </summary>
    Private Shared Function Counter(ByVal w As Window, ByVal sAlias As String) As XmlNode
        Dim xDoc As New XmlDocument
        xDoc.Load(w.FilePath("counters.xml"))
        Return xDoc.DocumentElement.ChildNodes.Cast(Of XmlNode).FirstOrDefault(Function(x) x.Attributes("ID").Value = sAlias)
    End Function

    <Fact>
    Public Sub AddSavesTheCounterAndListsItEverywhere()
        ' With no folder given, the window starts on a fresh empty folder, so the list begins with
        ' no counters.
        Using w As New Window()
            ' The first press opens a new entry and proposes 001 as the address; the second press
            ' further down is the one that checks and saves.
            w.Press(w.Form.btnNewCounter)
            Assert.Equal("001", w.Form.txtCounterID.Text)
            w.Form.txtAliasName.Text = "Kitchen"
            ' Overwrites the proposed 001, so the saved id proves that the typed value wins.
            w.Form.txtCounterID.Text = "12"
            w.Press(w.Form.btnNewCounter)
            ' Exactly one message is expected, so the first press must show none.
            Assert.Equal({"Interface added"}, w.Messages)
            Dim xCounter As XmlNode = Counter(w, "Kitchen")
            ' The address is saved in the child element id, while the alias is the ID attribute;
            ' type Modbus follows the family selected at start, and a new counter is saved
            ' unticked.
            Assert.Equal("12", xCounter("id").InnerText)
            Assert.Equal("Modbus", xCounter("type").InnerText)
            Assert.Equal("No", xCounter("poll").InnerText)
            ' The new counter must reach the counters list, the command list and the poll list
            ' alike.
            Assert.Contains("Kitchen", w.Form.listCounters.Items.Cast(Of String))
            Assert.Contains("Kitchen", w.Form.listCmdCounters.Items.Cast(Of String))
            Assert.Contains("Kitchen", w.Form.listPoll.Items.Cast(Of String))
        End Using
    End Sub

    ''' <summary>
    ''' Each row runs against a folder that already holds Kitchen at 12. The rows are an empty
    ''' alias, 248 (above the Modbus limit of 247), a number too long for an Integer, and the
    ''' existing alias.
    ''' </summary>
    <Theory>
    <InlineData("", "3", "All the fields must be filled")>
    <InlineData("Hall", "248", "Invalid Modbus address")>
    <InlineData("Hall", "99999999999", "Invalid Modbus address")>
    <InlineData("Kitchen", "3", "This interface name is already in the list")>
    Public Sub AddRefusesAnEmptyFieldABadAddressAndADuplicateAlias(ByVal sAlias As String, ByVal sID As String, ByVal sMessage As String)
        Using w As New Window(Window.WithCounters("Modbus", "Kitchen=12"))
            w.Press(w.Form.btnNewCounter)
            w.Form.txtAliasName.Text = sAlias
            w.Form.txtCounterID.Text = sID
            w.Press(w.Form.btnNewCounter)
            ' Last is used because only the message after the saving press matters here.
            Assert.Equal(sMessage, w.Messages.Last())
            ' In every case the list still holds just the seeded Kitchen, so nothing was added.
            Assert.Equal(1, w.Form.listCounters.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ChangeRewritesTheAddressAfterCheckingIt()
        Using w As New Window(Window.WithCounters("Modbus", "Kitchen=12"))
            w.Show(w.Form.listCounters)
            w.Form.listCounters.SelectedItem = "Kitchen"
            ' Selecting a counter fills the address box from the file.
            Assert.Equal("12", w.Form.txtCounterID.Text)
            ' The first press only turns the button into Confirm; each later press checks the box
            ' and saves it.
            w.Press(w.Form.btnChangeCounter)
            Assert.Equal("Confirm", w.Form.btnChangeCounter.Text)
            w.Form.txtCounterID.Text = "1x"
            w.Press(w.Form.btnChangeCounter)
            ' A non-numeric address is refused and the button stays in Confirm mode, so the next
            ' press checks again without reopening the edit.
            Assert.Equal({"Invalid Modbus address"}, w.Messages)
            w.Form.txtCounterID.Text = "99999999999"
            w.Press(w.Form.btnChangeCounter)
            Assert.Equal({"Invalid Modbus address", "Invalid Modbus address"}, w.Messages)
            w.Form.txtCounterID.Text = "14"
            w.Press(w.Form.btnChangeCounter)
            Assert.Equal("Counter modified", w.Messages.Last())
            ' Read back from the file, which proves the new address was written and not only
            ' shown.
            Assert.Equal("14", Counter(w, "Kitchen")("id").InnerText)
        End Using
    End Sub

    <Fact>
    Public Sub ATickedCounterIsPolledAtItsChangedAddress()
        ' The wire holds only a meter at address 5, while the counter is saved at 9, so the poll
        ' succeeds only if the changed address is used.
        Using wire As New Wire("5 4 int 3 0 1 100.25" & vbLf), w As New Window(Window.WithCounters("Modbus", "Flat=9"))
            ' The counter is ticked before the change, so its poll entry must follow the edit.
            w.Tick("Flat", True)
            w.Show(w.Form.listCounters)
            w.Form.listCounters.SelectedItem = "Flat"
            w.Press(w.Form.btnChangeCounter)
            w.Form.txtCounterID.Text = "5"
            w.Press(w.Form.btnChangeCounter)
            w.Press(w.Form.btnRead)
            ' Waits up to 30 seconds for either the reading line (the name padded to 46
            ' characters, then the value) or a No Answer status. A failing poll therefore ends the
            ' wait early, and the next line tells the two outcomes apart.
            Assert.True(Window.WaitFor(Function() w.Form.lstReadings.Items.Cast(Of String).Contains("Active energy T1,import L1 (kWh)".PadRight(46) & "100.25") OrElse w.Form.lstStatus.Items.Contains("No Answer"), 30))
            Assert.False(w.Form.lstStatus.Items.Contains("No Answer"))
            ' A second press stops polling before the window is disposed.
            w.Press(w.Form.btnRead)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveDropsTheCounterFromTheFileAndEveryList()
        ' One alias holds an apostrophe, and only that counter is ticked, so removing it must
        ' empty the displayed readings while Hall stays.
        Using w As New Window(Window.WithCounters("Modbus", "Bob's kitchen=12", "Hall=3"))
            w.Tick("Bob's kitchen", True)
            w.Show(w.Form.listCounters)
            w.Form.listCounters.SelectedItem = "Bob's kitchen"
            Assert.Equal("12", w.Form.txtCounterID.Text)
            w.Press(w.Form.btnDeleteCounter)
            ' Answer defaults to OK, so the confirmation is accepted and the removal goes ahead.
            Assert.Equal({"Do you really want to remove the interface?"}, w.Messages)
            Assert.Null(Counter(w, "Bob's kitchen"))
            Assert.Equal({"Hall"}, w.Form.listCounters.Items.Cast(Of String))
            Assert.Equal({"Hall"}, w.Form.listCmdCounters.Items.Cast(Of String))
            Assert.Equal({"Hall"}, w.Form.listPoll.Items.Cast(Of String))
            ' With the only ticked counter gone, nothing is left to display and reading is
            ' disabled.
            Assert.Empty(w.Form.listDisplayReadings.Items)
            Assert.False(w.Form.btnRead.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ExportAndImportCopyTheListThroughTheChosenFolder()
        Using w As New Window(Window.WithCounters("Modbus", "Kitchen=12"))
            ' ChosenFolder is what the folder dialog returns when the export asks where to write.
            w.ChosenFolder = Window.NewFolder()
            w.Press(w.Form.btnExport)
            ' The exported file must match the data folder's counters.xml character for character.
            Assert.Equal(File.ReadAllText(w.FilePath("counters.xml")), File.ReadAllText(Path.Combine(w.ChosenFolder, "counters.xml")))
            Assert.Equal("List exported to " & vbCrLf & w.ChosenFolder, w.Messages.Last())

            ' A folder holding only Hall is chosen next. Import replaces the list rather than
            ' merging it, so Kitchen disappears.
            w.ChosenFolder = Window.WithCounters("Modbus", "Hall=3")
            w.Press(w.Form.btnImport)
            Assert.Equal("List imported", w.Messages.Last())
            Assert.Equal({"Hall"}, w.Form.listCounters.Items.Cast(Of String))
            Assert.NotNull(Counter(w, "Hall"))
            Assert.Equal({"Hall"}, w.Form.listPoll.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub ImportRefusesAFolderWithoutCountersXml()
        Using w As New Window(Window.WithCounters("Modbus", "Kitchen=12"))
            ' An empty folder has no counters.xml, so the import is refused and the data folder's
            ' list is left as it was.
            w.ChosenFolder = Window.NewFolder()
            w.Press(w.Form.btnImport)
            Assert.Equal({"File counters.xml not found!"}, w.Messages)
            Assert.NotNull(Counter(w, "Kitchen"))
        End Using
    End Sub

    <Fact>
    Public Sub EachFamilyShowsItsCountersAndKeepsItsPollTicks()
        Dim sFolder As String = Window.WithCounters("Modbus", "Meter=7")
        Dim xDoc As New XmlDocument
        xDoc.Load(Path.Combine(sFolder, "counters.xml"))
        ' Appends two Rs485 counters by hand beside the Modbus Meter: Old is ticked and Spare is
        ' not.
        xDoc.DocumentElement.InnerXml &= "<counter ID=""Old""><id>07</id><type>Rs485</type><poll>Yes</poll></counter><counter ID=""Spare""><id>08</id><type>Rs485</type><poll>No</poll></counter>"
        xDoc.Save(Path.Combine(sFolder, "counters.xml"))
        Using w As New Window(sFolder)
            ' At start the Modbus family is selected, so only Meter is listed.
            Assert.Equal({"Meter"}, w.Form.listPoll.Items.Cast(Of String))
            w.Tick("Meter", True)
            w.Form.rbtnRs485.Checked = True
            ' Switching family swaps the lists to the Rs485 counters and restores Old's tick from
            ' the file.
            Assert.Equal({"Old", "Spare"}, w.Form.listCounters.Items.Cast(Of String))
            Assert.Equal({"Old"}, w.Form.listPoll.CheckedItems.Cast(Of String))
            w.Form.rbtnModbus.Checked = True
            ' Back on Modbus, the tick made on Meter before the switch is still there.
            Assert.Equal({"Meter"}, w.Form.listPoll.CheckedItems.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingKeepsPortSettingsProtocolAndTicksForTheNextStart()
        Dim sFolder As String = Window.WithCounters("Modbus", "Meter=7", "Spare=8")
        ' Everything is set in one window, which saves it as it closes at the end of the Using
        ' block; the second window reads it back from the same folder.
        Using w As New Window(sFolder)
            w.Form.listCOMPort.Text = "COM2"
            w.Form.listCOMBaudRate.Text = "9600"
            w.Form.listCOMParity.Text = "Even"
            w.Form.listCOMStopBits.Text = "2"
            w.Form.rbtnProtModbusAscii.Checked = True
            w.Tick("Meter", True)
        End Using
        Using w As New Window(sFolder)
            ' COM2 is checked by its position as the second port entry, not by its text.
            Assert.Equal(1, w.Form.listCOMPort.SelectedIndex)
            Assert.Equal("9600", w.Form.listCOMBaudRate.Text)
            Assert.Equal("Even", w.Form.listCOMParity.Text)
            Assert.Equal("2", w.Form.listCOMStopBits.Text)
            Assert.True(w.Form.rbtnProtModbusAscii.Checked)
            Assert.Equal({"Meter"}, w.Form.listPoll.CheckedItems.Cast(Of String))
        End Using
    End Sub
End Class
