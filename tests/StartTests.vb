Imports System.Globalization
Imports System.Threading

' J1: starting the program.
Public Class StartTests

    <Fact>
    Public Sub StartWritesDefaultFilesShowsEnglishCaptionsAndHidesProductionBoxes()
        Using w As New Window()
            Dim xSettings As New XmlDocument
            xSettings.Load(w.FilePath("settings.xml"))
            Assert.Equal("COM1", xSettings.DocumentElement("com_port").InnerText)
            Assert.Equal("Modbus", xSettings.DocumentElement("protocol").InnerText)
            Dim xCounters As New XmlDocument
            xCounters.Load(w.FilePath("counters.xml"))
            Assert.Equal("counters", xCounters.DocumentElement.Name)

            Assert.Equal({"Counters", "Communication", "Settings"}, w.Form.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray())
            Assert.Equal("Ready", w.Form.lstStatus.Items(w.Form.lstStatus.Items.Count - 1))
            Assert.True(w.Form.rbtnModbus.Checked)
            w.Show(w.Form.boxProduction)
            Assert.False(w.Form.boxProduction.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ProductionFileShowsProductionBoxes()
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
End Class
