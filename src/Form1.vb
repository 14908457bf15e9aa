' Declares the state a Windows Forms window keeps between events: a serial port object whose
' events are received through WithEvents, protocol and message helpers, timers, storage flags,
' hashtables, string fields and the designer's controls. The constructor builds the controls
' through InitializeComponent before any handler can reach them. Dispose releases the designer's
' component container before the base form. Small groups of integer constants give named values
' for state fields such as nCPanelState.
Imports System
Imports System.Math
Imports System.Text.Encoding
Imports System.Threading
Imports System.Net.Sockets
Imports System.Net.IPAddress
Imports System.Net.IPEndPoint
Imports System.Collections

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents, so Handles clauses on this field attach automatically to each Rs232
    ''' instance assigned to it and detach from the one it replaces.
    ''' </summary>
    Dim WithEvents moRS232 As Rs232
    'EVO_1_19 --------------------------------------------------------
    Private myRMP As New Rs485_Modbus_Protocol
    Private myMsg As New UserMessages
    ''' <summary>
    ''' Holds Nothing until assigned, unlike the two helper fields above, which are created when the
    ''' form is constructed.
    ''' </summary>
    Private myReadingTimer As Timers.Timer
    'End of EVO_1_19 -----------------------------------------------------------
    Public Shared nRtuFloatFormat As Int32 = 1

    ''' <summary>
    ''' An Integer field starts at zero, which equals CPANEL_NEW, so the form begins in that state
    ''' until code assigns another value.
    ''' </summary>
    Private nCPanelState As Integer
    Private Const CPANEL_NEW = 0
    Private Const CPANEL_ADD = 1
    Private Const CPANEL_CHANGE = 2

    ''' <summary>
    ''' A separate set of codes from the CPANEL values even though the numbers coincide, so compare
    ''' each field only against its own group.
    ''' </summary>
    Private Const XML_REMOVE = 0
    Private Const XML_ADD = 1
    Private Const XML_CHANGE = 2

    Private Const RST_ACTIVE = 0
    Private Const RST_REACTIVE = 1

    ''' <summary>
    ''' All three flags start False, so storage counts as inactive and no file counts as open until
    ''' code sets them.
    ''' </summary>
    Private bStorageActive As Boolean = False
    Private bStoreFileIsOpen As Boolean = False
    Private bStorageWithTimer As Boolean = False
    ''' <summary>
    ''' Visual Basic array bounds give the upper index, so this holds four strings, indexes 0 to 3,
    ''' each Nothing until set.
    ''' </summary>
    Private sStorageHeaders(3) As String

    ''' <summary>
    ''' Like myReadingTimer, this is a System.Timers.Timer, so its Elapsed handler runs on the UI
    ''' thread only through SynchronizingObject. It holds Nothing until it is created.
    ''' </summary>
    Private myStorageTimer As Timers.Timer

    ''' <summary>
    ''' A DateTime field holds DateTime.MinValue until first assigned, so any interval measured from
    ''' it before then is very large.
    ''' </summary>
    Private myLastStorage As DateTime
    ''' <summary>
    ''' Non-generic Hashtables take Object keys and values, so reads need a cast, and a missing key
    ''' returns Nothing rather than throwing.
    ''' </summary>
    Private myHashStorage As New Hashtable
    Private myHashCounters As New Hashtable
    Private myHashPoll As New Hashtable

    Private sCounterType As String
    Private sCounterPoll As String
    ''' <summary>
    ''' Starts at zero until code assigns another value.
    ''' </summary>
    Private nPollIndex As Integer

    ''' <summary>
    ''' These String fields start as Nothing, so code that reads them must handle Nothing before a
    ''' value is stored.
    ''' </summary>
    Private _ipSelectedLanServer As String
    ''---------------- TCP SERVER PROPERTIES --------------------
    Private _PathXml As String
    Private _CountersXml As String
    Private _SecondaryAdr As String
    Private _subnetmask As String
    Private _IPServer As String
    Private _iPGateway As String

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' MyBase.New runs first, and then InitializeComponent creates the designer controls, so no
    ''' control handler can fire before the controls exist.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer added no container-owned components, which is
        ' why it is checked. When disposing is False, only the base class cleans up.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region

    ''' <summary>
    ''' Handles clauses for these controls depend on WithEvents, and assigning a new control
    ''' instance moves its handlers to that instance.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents rbtnRs485 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnModbus As System.Windows.Forms.RadioButton
    Friend WithEvents tabProduction As System.Windows.Forms.TabPage
    Friend WithEvents DiagMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents DiagCopy As System.Windows.Forms.MenuItem
    Friend WithEvents ReadingsMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ReadingsCopy As System.Windows.Forms.MenuItem
    Friend WithEvents tabCounters As System.Windows.Forms.TabPage
    Friend WithEvents btnDeleteCounter As System.Windows.Forms.Button
    Friend WithEvents btnNewCounter As System.Windows.Forms.Button
    Friend WithEvents listCounters As System.Windows.Forms.ComboBox
    Friend WithEvents lblCounterList As System.Windows.Forms.Label
    Friend WithEvents txtCounterID As System.Windows.Forms.TextBox
    Friend WithEvents txtAliasName As System.Windows.Forms.TextBox
    Friend WithEvents lblCounterID As System.Windows.Forms.Label
    Friend WithEvents lblAliasName As System.Windows.Forms.Label
    Friend WithEvents boxCountersList As System.Windows.Forms.GroupBox
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnChangeCounter As System.Windows.Forms.Button
    Friend WithEvents boxManagement As System.Windows.Forms.GroupBox
    Friend WithEvents tabCommunication As System.Windows.Forms.TabPage
    Friend WithEvents lblComState As System.Windows.Forms.Label
    Friend WithEvents rbtnProtOldRs485 As System.Windows.Forms.RadioButton
    Friend WithEvents picEcs As System.Windows.Forms.PictureBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmbModbusLan As System.Windows.Forms.ComboBox
    Friend WithEvents picNzr As System.Windows.Forms.PictureBox
    Friend WithEvents picFrako As System.Windows.Forms.PictureBox
    Friend WithEvents boxFloatFormat As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnBE As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnLE As System.Windows.Forms.RadioButton
End Class
