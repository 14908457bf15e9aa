' Handles the form's data-storage controls and CSV logging. Storage starts either at once or, in
' advanced mode, at a planned start time; btnStart_Click and StorageTimeout set bStorageActive,
' and btnStop_Click clears it. StoreCsv appends timestamped lines to a CSV file under PathXml and
' writes a header first when it creates the file. RetStoreFileIsOpen checks whether that file can
' be opened for writing. Other handlers update counter settings labels, choose the Modbus float
' byte order and copy list contents to the clipboard.
Imports System.Threading
Imports System.Text
Imports System.IO
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Entwurf überarbeitet/ OK "


#End Region
    ''' <summary>
    ''' Selecting a counter enables the energy and chip boxes and shows the value stored in
    ''' myHashCounters for the selected text. In Modbus mode it is labelled as the Modbus address
    ''' and the Modbus set and test boxes are enabled; otherwise it is labelled as the counter ID.
    ''' </summary>
    Private Sub listCmdCounters_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listCmdCounters.SelectedIndexChanged
        boxEnergy.Enabled = True
        boxChip.Enabled = True
        If rbtnModbus.Checked Then
            boxSetModbus.Enabled = True
            lblSettingsID.Text = myMsg.sModbusAddress & ":  " & myHashCounters(listCmdCounters.Text)
            boxTestModbus.Enabled = True
        Else
            lblSettingsID.Text = myMsg.sCounterID & ":  " & myHashCounters(listCmdCounters.Text)
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the CSV file exists but cannot be opened for writing, for example because
    ''' another process holds it. A missing file returns False. Any exception, from File.Exists or
    ''' OpenWrite, skips the assignment to False, so bRet stays True.
    ''' </summary>
    Private Function RetStoreFileIsOpen(ByVal sFilename As String) As Boolean
        Dim myFileStream As FileStream
        Dim bRet As Boolean = True

        sFilename = PathXml & "\" & sFilename & ".csv"
        Try
            If File.Exists(sFilename) Then
                myFileStream = File.OpenWrite(sFilename)
                myFileStream.Close()
            End If
            'If File doesn't exist or write access is granted: return false
            bRet = False
        Catch ex As Exception
        End Try
        Return bRet
    End Function


    ' PROZESSINGDATA: btnStart_Click
    ' --------------------------------------------------------------------------------------
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        ' The enabled state of pickerStartTime selects the mode, and
        ' chkAdvancedStorage_CheckedChanged sets it.
        If pickerStartTime.Enabled Then 'If Start is enabled, then start storage with planned time
            If pickerStartTime.Value < pickerStopTime.Value Then 'Check if startime is before stoptime
                bStorageWithTimer = True
                ' Seconds from now until the planned start. For example, a start 30 seconds ahead
                ' gives 30, so the timer waits; a start already past gives a negative value, so
                ' storage begins at once.
                Dim lDiff As Long = DateDiff(DateInterval.Second, Now, pickerStartTime.Value)
                If lDiff <= 0 Then
                    bStorageActive = True
                    MsgBox(myMsg.GetString(UserMessages.Codes.STORAGE_STARTED), MsgBoxStyle.Information)
                    lblStorageState.Text = myMsg.sStorageActive
                Else
                    myStorageTimer.Enabled = True
                    lblStorageState.Text = myMsg.sStorageWaiting
                    MsgBox(myMsg.GetString(UserMessages.Codes.STORAGE_DELAYED), MsgBoxStyle.Information)
                End If
            Else
                MsgBox(myMsg.GetString(UserMessages.Codes.STORAGE_NOT_STARTED), MsgBoxStyle.Critical)
                ' Leaving here keeps Start enabled and the pickers editable so the user can
                ' correct the time range.
                Exit Sub
            End If
        Else 'Start storage now
            bStorageActive = True
            lblStorageState.Text = myMsg.sStorageActive
            MsgBox(myMsg.GetString(UserMessages.Codes.STORAGE_STARTED), MsgBoxStyle.Information)
        End If

        ' Adjust start-/stop-buttons and other fields
        btnStart.Enabled = False
        btnStop.Enabled = True
        chkAdvancedStorage.Enabled = False
        pickerStartTime.Enabled = False
        pickerStopTime.Enabled = False
        txtSeconds.Enabled = False
    End Sub


    ' PROZESSINGDATA: btnStop_Click
    ' --------------------------------------------------------------------------------------
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        ' Clearing both flags and disabling the timer also cancels a pending delayed start.
        bStorageActive = False
        bStorageWithTimer = False

        btnStart.Enabled = True
        btnStop.Enabled = False
        chkAdvancedStorage.Enabled = True
        lblStorageState.Text = myMsg.sStorageInactive
        myStorageTimer.Enabled = False
    End Sub

    ' PROCESSINGDATA: myAdvancedStorage_Checked
    ' --------------------------------------------------------------------------------------
    ' Description:  Activate/deactivate advanced storage on demand
    '               
    Private Sub chkAdvancedStorage_CheckedChanged( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAdvancedStorage.CheckedChanged
        If chkAdvancedStorage.Checked Then
            pickerStartTime.Enabled = True
            pickerStopTime.Enabled = True
            txtSeconds.Enabled = True
        Else
            pickerStartTime.Enabled = False
            pickerStopTime.Enabled = False
            txtSeconds.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Elapsed handler for myStorageTimer. Each tick recomputes the seconds to the planned start.
    ''' Once that time is reached, it activates storage and disables the timer so it fires only
    ''' once.
    ''' </summary>
    Private Sub StorageTimeout(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs)
        Dim lDiff As Long = DateDiff(DateInterval.Second, Now, pickerStartTime.Value)
        If lDiff <= 0 Then
            bStorageActive = True
            myStorageTimer.Enabled = False
            lblStorageState.Text = myMsg.sStorageActive
        End If
    End Sub

    Public Sub StoreCsv(ByVal sString As String, ByVal sFilename As String)
        Dim sLine As String
        Dim oSWriter As StreamWriter

        ' sLine starts as Nothing, which concatenates as an empty string. Each line is
        ' date;time;payload, separated by semicolons.
        sLine = sLine & Today() & ";"
        sLine = sLine & TimeString & ";"
        sLine = sLine & sString

        sFilename = PathXml & "\" & sFilename & ".csv"
        Try
            If File.Exists(sFilename) Then ' File exists 
                oSWriter = File.AppendText(sFilename)
            Else
                oSWriter = File.CreateText(sFilename)
                ' A new file gets the header chosen by myRMP.CounterType as its first line.
                ' Appended lines therefore follow the header of whatever counter type created the
                ' file.
                oSWriter.WriteLine(sStorageHeaders(myRMP.CounterType))
            End If
            oSWriter.WriteLine(sLine)
            oSWriter.Close()
        Catch ex As Exception
            ' Write errors are reported in a message box titled with the form's caption, and the
            ' line is lost.
            MsgBox(ex.Message, MsgBoxStyle.Critical, Text)
        End Try
    End Sub


    ' The float byte order chosen in boxFloatFormat: BE is 1, LE is 0 (see ParseDataModbus).
    Private Sub rbtnBE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnBE.CheckedChanged
        nRtuFloatFormat = IIf(rbtnBE.Checked, 1, 0)
    End Sub

    Private Sub DiagCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiagCopy.Click
        Dim sb As StringBuilder
        Dim i As Integer
        ' The wait cursor is shown while every item is joined with newlines and placed on the
        ' clipboard.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        sb = New StringBuilder
        For i = 0 To lstStatus.Items.Count - 1
            sb.Append(lstStatus.Items(i) & ControlChars.NewLine)
        Next
        Clipboard.SetDataObject(sb.ToString)
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub ReadingsCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReadingsCopy.Click
        Dim sb As StringBuilder
        Dim i As Integer
        ' Same as DiagCopy_Click, but copies the readings list instead of the status list.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        sb = New StringBuilder
        For i = 0 To lstReadings.Items.Count - 1
            sb.Append(lstReadings.Items(i) & ControlChars.NewLine)
        Next
        Clipboard.SetDataObject(sb.ToString)
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub


End Class
