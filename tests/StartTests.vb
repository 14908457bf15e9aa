Imports System.Globalization

' Starting the program.
Public Class StartTests

    <Fact>
    Public Sub StartWritesDefaultFilesShowsEnglishCaptionsAndHidesProductionBoxes()
        Using w As New Window()
            Dim xSettings As New XmlDocument
            ' The program wrote settings.xml and counters.xml with defaults into the empty folder
            ' at start.
            xSettings.Load(w.FilePath("settings.xml"))
            Assert.Equal("COM1", xSettings.DocumentElement("com_port").InnerText)
            Assert.Equal("Modbus", xSettings.DocumentElement("protocol").InnerText)
            Dim xCounters As New XmlDocument
            xCounters.Load(w.FilePath("counters.xml"))
            Assert.Equal("counters", xCounters.DocumentElement.Name)

            ' Under the default culture the tab captions are English.
            Assert.Equal({"Counters", "Communication", "Settings"}, w.Form.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray())
            Assert.Equal("Ready", w.Form.lstStatus.Items(w.Form.lstStatus.Items.Count - 1))
            Assert.True(w.Form.rbtnModbus.Checked)
            ' A control on a tab that is not selected reports Visible as false anyway, so its tab
            ' is shown first; a false result then means the box itself is hidden.
            w.Show(w.Form.boxProduction)
            Assert.False(w.Form.boxProduction.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ProductionFileShowsProductionBoxes()
        ' The file is deleted in Finally, so later tests start without production boxes even if
        ' this one fails.
        Dim sMarker As String = Path.Combine(Application.StartupPath, "production.txt")
        File.WriteAllText(sMarker, "")
        Try
            Using w As New Window()
                w.Show(w.Form.boxProduction)
                Assert.True(w.Form.boxProduction.Visible)
                Assert.True(w.Form.boxTestModbus.Visible)
                Assert.True(w.Form.boxFloatFormat.Visible)
            End Using
        Finally
            File.Delete(sMarker)
        End Try
    End Sub

    <Theory>
    <InlineData("it-IT", "Contatori|Comunicazione|Impostazioni", "Tutti i campi devono essere riempiti")>
    <InlineData("de-DE", "Zähler|Datenübertragung|Einstellungen", "Alle Felder müssen ausgefüllt werden")>
    Public Sub CaptionsAndMessagesFollowTheCurrentCulture(ByVal sCulture As String, ByVal sTabs As String, ByVal sMessage As String)
        ' The culture is restored in Finally, so later tests see English again.
        Dim myCulture As CultureInfo = Application.CurrentCulture
        Application.CurrentCulture = New CultureInfo(sCulture)
        Try
            Using w As New Window()
                Assert.Equal(sTabs, String.Join("|", w.Form.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Text)))
                ' The first press proposes an address but leaves the alias empty, so the second
                ' press is refused in the chosen language.
                w.Press(w.Form.btnNewCounter)
                w.Press(w.Form.btnNewCounter)
                Assert.Equal({sMessage}, w.Messages)
            End Using
        Finally
            Application.CurrentCulture = myCulture
        End Try
    End Sub

    <Fact>
    Public Sub TheCustomerValueShowsThatCustomersLogo()
        ' The customer value goes into the registry key read at start; that customer's logo shows
        ' and the other stays hidden.
        Using w As New Window(sCustomer:="Siemens")
            w.Show(w.Form.picSiemens)
            Assert.True(w.Form.picSiemens.Visible)
            Assert.False(w.Form.picDordanor.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AMissingDataFolderEndsTheProgram()
        ' A Guid-named folder that does not exist: the program reports this first, and its form
        ' does not stay visible.
        Using w As New Window(Path.Combine(Path.GetTempPath(), "mm-missing-" & Guid.NewGuid().ToString("N")))
            Assert.Equal("Installation folder not found. Install again the application", w.Messages(0))
            Assert.False(w.Form.Visible)
        End Using
    End Sub
End Class
