' Test helpers: the program's window on a data folder of its own, and the wire to the stand-in meter.
Imports System.Reflection
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens Form1 as the program does, with the registry value Path pointing at a fresh folder, and
''' answers every message box it shows with Answer, keeping the box's text in Messages.
''' </summary>
Public Class Window
    Implements IDisposable

    ' Spelt as Form1_Load spells it: Mono caches a key by the name it was opened with.
    Public Const KEY As String = "Software\Dordanor\Modbus Master"
    Public ReadOnly Form As Form1
    Public ReadOnly Folder As String
    Public ReadOnly Messages As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    ''' <summary>What the folder dialog returns as chosen.</summary>
    Public ChosenFolder As String
    Private ReadOnly myAnswered As New HashSet(Of Form)
    Private WithEvents myCloser As New Timer With {.Interval = 20}

    ' The key goes when the test run ends, so a later start of the program does not find it.
    Shared Sub New()
        AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf RemoveKey
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf RemoveKey
    End Sub

    Private Shared Sub RemoveKey(ByVal sender As Object, ByVal e As EventArgs)
        Registry.LocalMachine.DeleteSubKeyTree(KEY, False)
    End Sub

    Public Sub New(Optional ByVal sFolder As String = Nothing, Optional ByVal sCustomer As String = Nothing)
        Folder = If(sFolder, NewFolder())
        Using myKey As RegistryKey = Registry.LocalMachine.CreateSubKey(KEY)
            myKey.SetValue("Path", Folder)
            If sCustomer Is Nothing Then myKey.DeleteValue("Customer", False) Else myKey.SetValue("Customer", sCustomer)
        End Using
        myCloser.Start()
        Form = New Form1
        Form.Show()
        Application.DoEvents()
    End Sub

    Public Shared Function NewFolder() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "mm-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>A new data folder whose counters.xml holds counters of one family, "alias=id", none ticked.</summary>
    Public Shared Function WithCounters(ByVal sType As String, ParamArray sCounters() As String) As String
        Dim sFolder As String = NewFolder()
        File.WriteAllText(Path.Combine(sFolder, "counters.xml"), "<counters>" & String.Concat(sCounters.Select(Function(s) String.Format("<counter ID=""{0}""><id>{1}</id><type>{2}</type><poll>No</poll></counter>", s.Split("="c)(0), s.Split("="c)(1), sType))) & "</counters>")
        Return sFolder
    End Function

    Public Function FilePath(ByVal sName As String) As String
        Return Path.Combine(Folder, sName)
    End Function

    ''' <summary>Clicks a button as a user does: its tab shown first.</summary>
    Public Sub Press(ByVal myButton As Button)
        Show(myButton)
        myButton.PerformClick()
        Application.DoEvents()
    End Sub

    Public Sub Show(ByVal myControl As Control)
        Dim myParent As Control = myControl
        While myParent IsNot Nothing AndAlso Not TypeOf myParent Is TabPage
            myParent = myParent.Parent
        End While
        If myParent IsNot Nothing Then Form.TabControl1.SelectedTab = DirectCast(myParent, TabPage)
        Application.DoEvents()
    End Sub

    ''' <summary>Ticks or unticks a poll-list entry as a click does: selected, then checked.</summary>
    Public Sub Tick(ByVal sAlias As String, ByVal bChecked As Boolean)
        Show(Form.listPoll)
        Form.listPoll.SelectedIndex = Form.listPoll.Items.IndexOf(sAlias)
        Form.listPoll.SetItemChecked(Form.listPoll.SelectedIndex, bChecked)
    End Sub

    Public Shared Function WaitFor(ByVal myCondition As Func(Of Boolean), Optional ByVal nSeconds As Integer = 20) As Boolean
        Dim myClock As Stopwatch = Stopwatch.StartNew()
        While Not myCondition()
            If myClock.Elapsed.TotalSeconds > nSeconds Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function

    Private Sub myCloser_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles myCloser.Tick
        For Each myForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If myForm Is Form OrElse Not myForm.Visible Then Continue For
            Dim myText As FieldInfo = myForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If myText Is Nothing Then
                ' The folder dialog's form is kept for its next showing, so it is answered anew.
                Form.FolderBrowserDialog1.SelectedPath = ChosenFolder
                myForm.DialogResult = DialogResult.None
                myForm.DialogResult = If(ChosenFolder Is Nothing, DialogResult.Cancel, DialogResult.OK)
            ElseIf myAnswered.Add(myForm) Then
                Messages.Add(CStr(myText.GetValue(myForm)))
                myForm.DialogResult = Answer
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
        Form.Dispose()
        myCloser.Stop()
        Application.DoEvents()
    End Sub
End Class
