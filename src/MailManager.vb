' Declares the fields of a Windows Forms window: its controls and components, Win32 functions for
' editing the window's system menu, and the state its code works with. When the form is
' constructed, field initializers run first. They load four bitmaps from embedded resources and
' create an NTForm, and then InitializeComponent builds the controls. Shared fields hold one
' system menu handle and two UdpClient objects for the whole process. Instance fields hold the
' selected user and domain, thread state, numeric defaults and flags for saving and restarting.
' Dispose releases the component container before the base form is disposed.
Imports System.Threading
Imports System.Security.AccessControl
Imports System.Data.SQLite
Imports System.ServiceProcess
Imports System.Management
Imports System.Net.Sockets

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MailManager
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach event handlers to these fields. Assigning a new
    ''' object to one of these fields detaches the handlers from the old object and attaches them to
    ''' the new one. Friend makes each control reachable from anywhere in the assembly.
    ''' </summary>
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenLogFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SMTPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents POP3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ServiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainTab As System.Windows.Forms.TabControl
    Friend WithEvents MailBoxesTab As System.Windows.Forms.TabPage
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SettingsTab As System.Windows.Forms.TabPage
    Friend WithEvents ApplicationLog As System.Windows.Forms.TabPage
    Friend WithEvents QuarantineTab As System.Windows.Forms.TabPage
    Friend WithEvents LogAutoRefresh As System.Windows.Forms.CheckBox
    Friend WithEvents LogRefresh_Button As System.Windows.Forms.Button
    Friend WithEvents ClearLog As System.Windows.Forms.Button
    Friend WithEvents Logs As System.Windows.Forms.ListView
    Friend WithEvents EventIndex As System.Windows.Forms.ColumnHeader
    Friend WithEvents EventDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents EventTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents EventType As System.Windows.Forms.ColumnHeader
    Friend WithEvents EventMessage As System.Windows.Forms.ColumnHeader
    ''' <summary>
    ''' A System.Windows.Forms.Timer raises Tick on the UI thread, so its handlers can touch
    ''' controls directly without Invoke.
    ''' </summary>
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents SettingsSubTab As System.Windows.Forms.TabControl
    Friend WithEvents ServiceParameters As System.Windows.Forms.TabPage
    Friend WithEvents ServiceParametersGroup As System.Windows.Forms.GroupBox
    Friend WithEvents StartupModeLabel As System.Windows.Forms.Label
    Friend WithEvents LoggingLevel As System.Windows.Forms.ComboBox
    Friend WithEvents StartupMode As System.Windows.Forms.ComboBox
    Friend WithEvents ProtocolsTab As System.Windows.Forms.TabPage
    Friend WithEvents AuthGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AuthRequiredCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AntiSPAMTab As System.Windows.Forms.TabPage
    Friend WithEvents CountersSubTab As System.Windows.Forms.TabPage
    Friend WithEvents ResetCountersButton As System.Windows.Forms.Button
    Friend WithEvents StartupDate As System.Windows.Forms.Label
    Friend WithEvents CopyButton As System.Windows.Forms.Button
    Friend WithEvents StartupDateLabel As System.Windows.Forms.Label
    Friend WithEvents RefreshCounters As System.Windows.Forms.Button
    Friend WithEvents CounterList As System.Windows.Forms.ListView
    Friend WithEvents CounterName As System.Windows.Forms.ColumnHeader
    Friend WithEvents CounterValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents SaveSettings As System.Windows.Forms.Button
    Friend WithEvents RevertSettings As System.Windows.Forms.Button
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents AboutButton As System.Windows.Forms.Button
    Friend WithEvents ThreadControl As System.Windows.Forms.Button
    ''' <summary>
    ''' A component, not a visual control, declared alongside the controls so that its events can
    ''' also be handled through Handles clauses.
    ''' </summary>
    Friend WithEvents ServiceController As System.ServiceProcess.ServiceController
    Friend WithEvents SMTPDomainLabel As System.Windows.Forms.Label
    Friend WithEvents SMTPPortEntry As System.Windows.Forms.TextBox
    Friend WithEvents UsersSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents BrowseUsers As System.Windows.Forms.GroupBox
    Friend WithEvents UserList As System.Windows.Forms.ListView
    Friend WithEvents EditUserTxt As System.Windows.Forms.TextBox
    Friend WithEvents UserDetails As System.Windows.Forms.GroupBox
    Friend WithEvents User_Add As System.Windows.Forms.Button
    Friend WithEvents StatusImage As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' A PropertyGrid displays and edits the public properties of whatever object is assigned to
    ''' its SelectedObject.
    ''' </summary>
    Friend WithEvents MailboxGrid As System.Windows.Forms.PropertyGrid
    Friend WithEvents ServerCertLabel As System.Windows.Forms.Label
    Friend WithEvents ServerCert As System.Windows.Forms.ComboBox
    Friend WithEvents DiscoveryEndsEntry As System.Windows.Forms.DateTimePicker
    Friend WithEvents DiscoveryEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DiscoveryEnabledLabel As System.Windows.Forms.Label
    Friend WithEvents SMTPListenPortRemove As System.Windows.Forms.Button
    Friend WithEvents SMTPListenPortAdd As System.Windows.Forms.Button
    Friend WithEvents SMTPListenPortsList As System.Windows.Forms.ListBox
    Friend WithEvents SMTPDomainEntry As System.Windows.Forms.ComboBox
    Friend WithEvents POP3Group As System.Windows.Forms.GroupBox
    Friend WithEvents POP3PortEntry As System.Windows.Forms.TextBox
    Friend WithEvents POP3PortLabel As System.Windows.Forms.Label
    Friend WithEvents EnableSPFCheckLabel As System.Windows.Forms.Label
    Friend WithEvents DNSBLGroup As System.Windows.Forms.GroupBox
    Friend WithEvents Domain_Delete As System.Windows.Forms.Button
    Friend WithEvents Domain_Add As System.Windows.Forms.Button
    Friend WithEvents DomainList As System.Windows.Forms.ListView
    Friend WithEvents EditDomainTxt As System.Windows.Forms.TextBox
    Friend WithEvents DNSBLList As System.Windows.Forms.ListView
    Friend WithEvents DNSBLSuffix As System.Windows.Forms.ColumnHeader
    Friend WithEvents BLDirect As System.Windows.Forms.ComboBox
    Friend WithEvents BLSuffix As System.Windows.Forms.TextBox
    Friend WithEvents BLName As System.Windows.Forms.TextBox
    Friend WithEvents DeleteBL As System.Windows.Forms.Button
    Friend WithEvents AddBL As System.Windows.Forms.Button
    Friend WithEvents DNSBLDirect As System.Windows.Forms.ColumnHeader
    Friend WithEvents RetentionDurationLabel1 As System.Windows.Forms.Label
    ''' <summary>
    ''' A NumericUpDown holds its Value as a Decimal, kept within its Minimum and Maximum, so code
    ''' reading it as an Integer needs a conversion.
    ''' </summary>
    Friend WithEvents RetentionDurationEntry As System.Windows.Forms.NumericUpDown
    Friend WithEvents RetentionDurationLabel2 As System.Windows.Forms.Label
    Friend WithEvents QuarantineAutoRefresh As System.Windows.Forms.CheckBox
    Friend WithEvents RefreshQuarantineList As System.Windows.Forms.Button
    Friend WithEvents QuarantineList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents EditMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TLSEnabledCheck As System.Windows.Forms.CheckBox
    Friend WithEvents TLSEnabledLabel As System.Windows.Forms.Label
    Friend WithEvents FailureCountEntry As System.Windows.Forms.NumericUpDown
    Friend WithEvents QuarantinePeriodEntry As System.Windows.Forms.TextBox
    Friend WithEvents FailurePeriodEntry As System.Windows.Forms.TextBox
    Friend WithEvents BlacklistEPCheck As System.Windows.Forms.CheckBox
    Friend WithEvents BlacklistLabel1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' RadioButtons that share a parent container uncheck each other automatically, so at most one
    ''' of the two is checked at a time.
    ''' </summary>
    Friend WithEvents DNSLookup As System.Windows.Forms.RadioButton
    Friend WithEvents Proxy As System.Windows.Forms.RadioButton
    Friend WithEvents SMTPProxyEntry As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ClearMailboxesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProperHELOCheckCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ProperHELOCheckLabel As System.Windows.Forms.Label
    Friend WithEvents SPFCheckList As System.Windows.Forms.ComboBox

#Region "P/Invoke declarations from Win32"

#Region "Constants for Win32 API calls"
    'Constants that we need in subsequent calls 
    Public Const WM_SYSCOMMAND As Int32 = &H112
    ''' <summary>
    ''' Flags are combined with Or. MF_BYPOSITION Or MF_SEPARATOR gives &amp;HC00, which inserts a
    ''' separator at a zero-based position rather than by command ID.
    ''' </summary>
    Public Const MF_SEPARATOR As Int32 = &H800
    Public Const MF_BYPOSITION As Int32 = &H400
    ''' <summary>
    ''' Because this value is zero, Or-ing it into the flags changes nothing. MF_BYPOSITION Or
    ''' MF_STRING is still &amp;H400, and a text item is the default kind of item anyway.
    ''' </summary>
    Public Const MF_STRING As Int32 = &H0

    '  The second parameter of WM_SYSCOMMAND,you can handle yourself 
    Public Const IDM_About As Int32 = 1000
    ''' <summary>
    ''' These IDs come back in the wParam of WM_SYSCOMMAND (&amp;H112) when the added items are
    ''' clicked. They are 1000 and 1001, which is far below the standard SC_ commands starting at
    ''' &amp;HF000, so they do not collide with those.
    ''' </summary>
    Public Const IDM_Service As Int32 = 1001
#End Region

    ''' <summary>
    ''' With bRevert False, this returns a handle to the window's own copy of the system menu, which
    ''' can then be changed. With True, it resets the menu to the default. Declare Auto picks the
    ''' Unicode or ANSI entry point, which also decides how the lpNewItem string is marshalled.
    ''' </summary>
    Public Declare Auto Function GetSystemMenu Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal bRevert As Boolean) As IntPtr
    ''' <summary>
    ''' wPosition is read as either a position or a command ID, depending on whether MF_BYPOSITION
    ''' is present in wFlags. The function returns False if it fails.
    ''' </summary>
    Public Declare Auto Function InsertMenu Lib "user32.dll" (ByVal hMenu As IntPtr, ByVal wPosition As Int32, ByVal wFlags As Int32, ByVal wIDNewItem As Int32, ByVal lpNewItem As String) As Boolean
    ''' <summary>
    ''' Removes an item using the same position-or-ID rule as InsertMenu.
    ''' </summary>
    Public Declare Auto Function DeleteMenu Lib "user32.dll" (ByVal hMenu As IntPtr, ByVal wPosition As Int32, ByVal wFlags As Int32) As Boolean

    ''' <summary>
    ''' Because this is Shared, every instance of the form uses this single slot, so the last handle
    ''' stored replaces any earlier one.
    ''' </summary>
    Public Shared sysMenuHandle As IntPtr
#End Region

    ''' <summary>
    ''' Shared, so one listener exists for the whole process no matter how many forms are open.
    ''' </summary>
    Public Shared udplistener As UdpClient
    Public SelectedUser As String
    Public SelectedDomain As String
    Public Shared DNSClient As UdpClient
    ''' <summary>
    ''' Stays Nothing until a thread is assigned, so code has to test for Nothing before calling
    ''' Join or reading IsAlive.
    ''' </summary>
    Public UDPListenerThread As Thread = Nothing
    Public StopListenerThread As Boolean = False
    ''' <summary>
    ''' Me.GetType() returns the runtime type, so the resource is looked up in the assembly of the
    ''' actual form class. GetManifestResourceStream returns Nothing for a resource name it cannot
    ''' find, and the Bitmap constructor then throws, which stops the form from being built. The
    ''' Bitmap reads from the stream while it exists, so that stream has to stay open.
    ''' </summary>
    Dim StatusImageR As New Drawing.Bitmap(Me.GetType().Assembly.GetManifestResourceStream("MailManager.on_line.png"))
    Dim StatusImageS As New Drawing.Bitmap(Me.GetType().Assembly.GetManifestResourceStream("MailManager.off_line.png"))
    Dim StartImage As New Drawing.Bitmap(Me.GetType().Assembly.GetManifestResourceStream("MailManager.PlayHS.png"))
    Dim StopImage As New Drawing.Bitmap(Me.GetType().Assembly.GetManifestResourceStream("MailManager.StopHS.png"))
    Public ServiceInstalled As Boolean = False
    Public StartCompleted As Boolean = False
    Public BlacklistEP As Boolean = False
    ''' <summary>
    ''' Starting values for these settings. They keep these numbers until something assigns new
    ''' ones, for example FailureCount keeps 15 and FailurePeriod keeps 60.
    ''' </summary>
    Public QuarantinePeriod As Integer = 300
    Public FailureCount As Integer = 15
    Public FailurePeriod As Integer = 60
    ''' <summary>
    ''' The form starts out with no restart required and with its settings marked as saved.
    ''' </summary>
    Public RestartRequired As Boolean = False
    Public SettingsSaved As Boolean = True
    ''' <summary>
    ''' Created as part of each MailManager's field initialization, so it exists before
    ''' InitializeComponent runs.
    ''' </summary>
    Public MyNewNTForm As New NTForm
    ''' <summary>
    ''' Shared across all instances, so this field refers to at most one TabPage in the process.
    ''' </summary>
    Private Shared MyQuarantineTab As TabPage
    ''' <summary>
    ''' Stays Nothing until it is assigned.
    ''' </summary>
    Private FormHandle As Form

    ''' <summary>
    ''' Instance field initializers, including the bitmaps and the NTForm, have already run by the
    ''' time InitializeComponent is called here, so they are available while the controls are being
    ''' built.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form distesa dal metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is True only for an explicit Dispose call. components is Nothing when no
            ' component was registered with the container, so the check avoids a
            ' NullReferenceException.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placing this in Finally means the base form still disposes its window and child
            ' controls even if disposing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
