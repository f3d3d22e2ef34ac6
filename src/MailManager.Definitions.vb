' Holds the shared types behind the mail manager form: record shapes for mailboxes and received
' messages, UI callback delegates, Win32 list-view message constants, a Triple DES string
' encryptor, a property-grid wrapper for mailbox settings with a yes/no dropdown converter, and a
' helper that turns on list-view double buffering. Text commands that arrive in a ReceivedMessage
' are split and routed to UpdateGUI together with the form they target. A tray-icon form works
' through the main form's default instance, MailManager, to show or hide it and to start or stop
' the Windows service, sharing ServiceStatus and OldMessage with it. The file ends with a handler
' that empties the MailQue table and deletes every file under MailBoxDirectory.
#Region "Imports"

Imports System.ComponentModel
Imports System.ServiceProcess
Imports System.Management
Imports System.Security.Cryptography
Imports System.IO
Imports Microsoft.Win32
Imports System.Net.Sockets
Imports System.Threading
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SQLite
Imports System.Runtime.InteropServices
Imports System.Net.NetworkInformation
#End Region

Partial Public Class MailManager
    Inherits System.Windows.Forms.Form

#Region "Global definitions"

    ''' <summary>
    ''' Plain record of one mailbox's settings, with the same seven members as MailboxProperty;
    ''' KeepCopy and Enabled are held as strings rather than Booleans, so any text can be stored in
    ''' them.
    ''' </summary>
    Public Structure Mailbox
        Dim Password As String
        Dim FullName As String
        Dim Description As String
        Dim Quota As Integer
        Dim Forward As String
        Dim KeepCopy As String
        Dim Enabled As String
    End Structure

    ''' <summary>
    ''' Pairs raw received text with the form it should update; UDPReceiver splits Message on CRLF
    ''' and passes FormHandle on to UpdateGUI unchanged.
    ''' </summary>
    Public Structure ReceivedMessage
        Dim Message As String
        Dim FormHandle As Form
    End Structure

    Public Delegate Sub SetMessageCB(ByVal [Message] As String)
    Public Delegate Sub SWLogSubCB(ByVal Start As Boolean)
    Public Delegate Sub ClearLogSubCB()

    ''' <summary>
    ''' AddRangeLogCB takes a whole list, so a batch of log rows can be handed over in one callback
    ''' instead of one call per ListViewItem.
    ''' </summary>
    Public Delegate Sub AddLogCB(ByVal CBListViewItem As ListViewItem)
    Public Delegate Sub AddRangeLogCB(ByVal CBListViewItems As List(Of ListViewItem))

    ''' <summary>
    ''' With no explicit values, the members number from zero: None = 0, Normal = 1, Aggressive = 2.
    ''' </summary>
    Public Enum SPFCheckLevel
        None
        Normal
        Aggressive
    End Enum

    ''' <summary>
    ''' First is the base of the Win32 list-view message range, so SetExtendedStyle works out to
    ''' &amp;H1000 + 54 = &amp;H1036 and GetExtendedStyle to &amp;H1037.
    ''' </summary>
    Public Enum ListViewMessages As Integer
        First = &H1000
        SetExtendedStyle = (First + 54)     ' LVM_SETEXTENDEDLISTVIEWSTYLE
        GetExtendedStyle = (First + 55)     ' LVM_GETEXTENDEDLISTVIEWSTYLE
    End Enum

    ''' <summary>
    ''' Each member is a single bit, so styles are combined with Or and tested with And;
    ''' ListViewHelper adds DoubleBuffer (&amp;H10000) and BorderSelect (&amp;H8000) to whatever is
    ''' already set.
    ''' </summary>
    Public Enum ListViewExtendedStyles As Integer
        ' LVM_SETEXTENDEDLISTVIEWSTYLE Extended Window Styles
        GridLines = &H1
        SubItemImages = &H2
        CheckBoxes = &H4
        TrackSelect = &H8
        HeaderDragDrop = &H10
        FullRowSelect = &H20            ' applies to report mode only
        OneClickActivate = &H40
        TwoClickActivate = &H80
        FlatsB = &H100
        Regional = &H200
        InfoTip = &H400                 ' listview does InfoTips for you
        UnderlineHot = &H800
        UnderlineCold = &H1000
        MultilWorkAreas = &H2000
        LabelTip = &H4000               ' listview unfolds partly hidden labels if it does not have infotip text
        BorderSelect = &H8000
        DoubleBuffer = &H10000
        HideLabels = &H20000
        SingleRow = &H40000
        SnapToGrid = &H80000
        SimpleSelect = &H100000
    End Enum
#End Region

#Region "Class Simple3Des"
    ''' <summary>
    ''' Encrypts and decrypts strings with Triple DES, using a key derived from a passphrase; two
    ''' instances built from the same key string produce the same Key and IV, so text encrypted by
    ''' one can be decrypted by the other, and both methods return an empty string on any failure.
    ''' </summary>
    Private NotInheritable Class Simple3Des
        Private TripleDes As TripleDESCryptoServiceProvider

        '--------------------------------------------------------------------------------
        ' truncates or expands the key to exactly 24 bytes. 
        ' 3des supports either 16 byte or 24 byte keys.
        '--------------------------------------------------------------------------------
        Private Function TruncateHash( _
          ByVal key As String, _
          ByVal length As Integer) As Byte()

            ' SHA1 always yields 20 bytes, and ReDim Preserve then cuts or zero-pads them to the
            ' requested length: for the default 192-bit key, length is 24, so the 20 hash bytes
            ' are kept and bytes 20 to 23 become zero; for the 64-bit block, length is 8, so only
            ' the first 8 hash bytes are kept.
            Dim sha1 As New SHA1CryptoServiceProvider()

            ' hash the encryption key
            Dim keyBytes() As Byte = _
              sha1.ComputeHash(System.Text.Encoding.Unicode.GetBytes(key))

            ' truncate or pad the hash
            ReDim Preserve keyBytes(length - 1)
            Return keyBytes

        End Function
        '--------------------------------------------------------------------------------
        Public Sub New(key As String)
            ' initialize the triple des provider
            TripleDes = New TripleDESCryptoServiceProvider

            ' set the secret key for the tripleDES algorithm
            TripleDes.Key = TruncateHash(key, TripleDes.KeySize \ 8)
            ' set the initialization vector for the tripleDES algorithm
            ' it's not really a secret, we can even store it with the cipher text
            TripleDes.IV = TruncateHash("", TripleDes.BlockSize \ 8)

        End Sub
        '--------------------------------------------------------------------------------
        Public Function EncryptData( _
          ByVal plaintext As String) As String

            ' Result stays empty whenever any step throws, so callers receive an empty string
            ' rather than an exception.
            Dim Result As String = ""

            Try
                'Translate the plaintext into bytes
                Dim plaintextBytes() As Byte = _
                  System.Text.Encoding.Unicode.GetBytes(plaintext)

                ' Create the stream
                Using ms As New System.IO.MemoryStream

                    ' Create the encoder to write to the stream
                    Using encStream As New CryptoStream(ms, _
                      TripleDes.CreateEncryptor(), _
                      System.Security.Cryptography.CryptoStreamMode.Write)

                        ' Use the crypto stream to write the byte array to the stream
                        encStream.Write(plaintextBytes, 0, plaintextBytes.Length)
                        ' Writes the padded last block; ToArray is only complete after this call.
                        ' For example, "abc" is 6 UTF-16 bytes, padded to one 8-byte block, giving
                        ' 12 Base64 characters, while "abcd" is 8 bytes and gains a full pad
                        ' block, giving 16 bytes and 24 characters.
                        encStream.FlushFinalBlock()

                        ' Convert back to a string
                        Result = Convert.ToBase64String(ms.ToArray)

                    End Using
                End Using
            Catch
            End Try

            Return Result

        End Function
        '--------------------------------------------------------------------------------
        Public Function DecryptData( _
          ByVal encryptedtext As String) As String

            ' Mirrors EncryptData in reverse: Base64 decode, then decrypt into the memory stream,
            ' then decode as UTF-16. Bad Base64, a different key or broken padding all throw, so
            ' an empty result cannot be told apart from an empty plaintext.
            Dim Result As String = ""

            Try
                'Convert the encrypted text into bytes
                Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedtext)

                ' Create the stream
                Using ms As New System.IO.MemoryStream

                    ' Create the decoder to write to the stream
                    Using decStream As New CryptoStream(ms, _
                      TripleDes.CreateDecryptor(), _
                      System.Security.Cryptography.CryptoStreamMode.Write)

                        ' Use the crypto stream to write the byte array to the stream
                        decStream.Write(encryptedBytes, 0, encryptedBytes.Length)
                        ' This call checks and strips the padding; ciphertext whose length is not
                        ' a multiple of 8 bytes, or whose padding is invalid, throws here.
                        decStream.FlushFinalBlock()

                        ' Convert back to a string
                        Result = System.Text.Encoding.Unicode.GetString(ms.ToArray())

                    End Using
                End Using
            Catch
            End Try

            Return Result

        End Function

    End Class
#End Region

#Region "Class MailboxProperty"
    ''' <summary>
    ''' Wraps mailbox settings for display in a PropertyGrid: DisplayName, Category and Description
    ''' control how each property appears, and PasswordPropertyText masks the password in the grid.
    ''' Values pass through the accessors unchanged.
    ''' </summary>
    Public Class MailboxProperty
        Private m_Password As String
        Private m_FullName As String
        Private m_Description As String
        Private m_Quota As Integer
        Private m_Forward As String
        Private m_KeepCopy As String
        Private m_Enabled As String

        <System.ComponentModel.DisplayName("Password"), _
         System.ComponentModel.PasswordPropertyText(True), _
         System.ComponentModel.Category("Mailbox properties"), _
         System.ComponentModel.Description("Enter password for this mailbox.")> _
        Public Property Password() As String
            Get
                Return m_Password
            End Get
            Set(ByVal value As String)
                m_Password = value
            End Set
        End Property

        <System.ComponentModel.Category("Mailbox properties"), _
         System.ComponentModel.Description("Enter password for this mailbox."), _
         System.ComponentModel.DisplayName("Full Name")> _
        Public Property FullName() As String
            Get
                Return m_FullName
            End Get
            Set(ByVal value As String)
                m_FullName = value
            End Set
        End Property

        <System.ComponentModel.DisplayName("Description"), _
         System.ComponentModel.Description("Enter a description for this mailbox."), _
         System.ComponentModel.Category("Mailbox properties")> _
        Public Property Description() As String
            Get
                Return m_Description
            End Get
            Set(ByVal value As String)
                m_Description = value
            End Set
        End Property

        <System.ComponentModel.Category("Mailbox properties"), _
         System.ComponentModel.Description("Enter mailbox quota in bytes."), _
         System.ComponentModel.DisplayName("Mailbox quota")> _
        Public Property Quota() As Integer
            Get
                Return m_Quota
            End Get
            Set(ByVal value As Integer)
                m_Quota = value
            End Set
        End Property

        <System.ComponentModel.Category("Mailbox properties"), _
         System.ComponentModel.DisplayName("Forward incoming mail to"), _
         System.ComponentModel.Description("Enter e-mail addresses concatenated with semicolons if recevied mails will be forwarded.")> _
        Public Property Forward() As String
            Get
                Return m_Forward
            End Get
            Set(ByVal value As String)
                m_Forward = value
            End Set
        End Property

        ''' <summary>
        ''' YesNoClass supplies the dropdown list for this property, but because its list is not
        ''' exclusive, any typed text is still accepted and stored.
        ''' </summary>
        <System.ComponentModel.TypeConverter(GetType(YesNoClass)), _
         System.ComponentModel.DisplayName("Keep local copy"), _
         System.ComponentModel.Category("Mailbox properties"), _
         System.ComponentModel.Description("Keep local copy of forwarded mails?")> _
        Public Property KeepCopy() As String
            Get
                Return m_KeepCopy
            End Get
            Set(ByVal value As String)
                m_KeepCopy = value
            End Set
        End Property

        <System.ComponentModel.TypeConverter(GetType(YesNoClass)), _
         System.ComponentModel.DisplayName("Enabled"), _
         System.ComponentModel.Category("Mailbox properties"), _
         System.ComponentModel.Description("Is this mailbox enabled?")> _
        Public Property Enabled() As String
            Get
                Return m_Enabled
            End Get
            Set(ByVal value As String)
                m_Enabled = value
            End Set
        End Property

        ''' <summary>
        ''' Stores all seven values as given, in the same order as the Mailbox structure's fields,
        ''' so a Mailbox can be copied across member by member.
        ''' </summary>
        Public Sub New(ByVal y_Password As String, ByVal y_FullName As String, ByVal y_Description As String, _
                       ByVal y_Quota As Integer, ByVal y_Forward As String, ByVal y_KeepCopy As String, ByVal y_Enabled As String)
            m_Password = y_Password
            m_FullName = y_FullName
            m_Description = y_Description
            m_Quota = y_Quota
            m_Forward = y_Forward
            m_KeepCopy = y_KeepCopy
            m_Enabled = y_Enabled
        End Sub
    End Class
#End Region

#Region "Class YesNoClass"
    ''' <summary>
    ''' Gives a string property a dropdown of the values in YesNoList. GetStandardValuesSupported
    ''' returning True makes the grid show the list, and GetStandardValuesExclusive returning False
    ''' keeps the cell editable, so values outside the list remain possible.
    ''' </summary>
    Public Class YesNoClass
        Inherits StringConverter

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
            Return New StandardValuesCollection(YesNoList)
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class
#End Region

#Region "ListViewHelper"
    ''' <summary>
    ''' Only shared members; the private constructor stops instances from being created.
    ''' </summary>
    Public Class ListViewHelper

        ''' <summary>
        ''' Integer wparam and lparam are wide enough here, because the style masks sent all fit in
        ''' 32 bits.
        ''' </summary>
        <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
        Private Shared Function SendMessage(ByVal handle As IntPtr, ByVal messg As Integer, _
                                            ByVal wparam As Integer, ByVal lparam As Integer) As Integer
        End Function

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Reads the current extended style, ORs in the two flags and writes the result back, so
        ''' styles already set are kept. For example, a current value of &amp;H21 (GridLines and
        ''' FullRowSelect) becomes &amp;H18021. A wparam of 0 on the set message means the mask
        ''' covers every style bit, which is why the full combined value must be sent. Reading
        ''' control.Handle creates the window handle if it does not exist yet.
        ''' </summary>
        Public Shared Sub EnableDoubleBuffer(ByVal control As Control)
            Dim lvstyles As ListViewExtendedStyles

            ' read the current style
            lvstyles = CType(SendMessage(control.Handle, ListViewMessages.GetExtendedStyle, 0, 0), ListViewExtendedStyles)

            ' enable double buffer and border select
            lvstyles = lvstyles Or ListViewExtendedStyles.DoubleBuffer Or ListViewExtendedStyles.BorderSelect

            ' write the new style
            SendMessage(control.Handle, ListViewMessages.SetExtendedStyle, 0, CInt(lvstyles))
        End Sub

    End Class
#End Region

#Region "UDPReceiver class"
    ''' <summary>
    ''' Holds one received message; ProcessMessage takes no arguments and catches
    ''' ThreadAbortException, so it can serve as a thread's start method.
    ''' </summary>
    Public Class UDPReceiver
        Private ReceivedMessage As ReceivedMessage
        Public Sub New(ByVal ReceivedMessage As ReceivedMessage)
            Me.ReceivedMessage = ReceivedMessage
        End Sub

        Public Sub ProcessMessage()
            Try
                ' The message is expected as a command line, CRLF, then an argument line, for
                ' example "AddSession" & vbCrLf & "abc" gives {"AddSession", "abc"}. Text with no
                ' CRLF leaves Entries(1) out of range, and that exception is swallowed below, so
                ' nothing is updated. An empty message gives {""} and is skipped. Unrecognised
                ' commands are ignored.
                Dim Entries() As String = System.Text.RegularExpressions.Regex.Split(Me.ReceivedMessage.Message, "\r\n")
                If Entries(0) <> "" Then
                    If Entries(0) = "AddSession" Then
                        UpdateGUI("AddSession", Entries(1), Me.ReceivedMessage.FormHandle)
                    ElseIf Entries(0) = "RemoveSession" Then
                        UpdateGUI("RemoveSession", Entries(1), Me.ReceivedMessage.FormHandle)
                    ElseIf Entries(0) = "SetRegistration" Then
                        UpdateGUI("SetRegistration", Entries(1), Me.ReceivedMessage.FormHandle)
                    ElseIf Entries(0) = "UnSetRegistration" Then
                        UpdateGUI("UnSetRegistration", Entries(1), Me.ReceivedMessage.FormHandle)
                    ElseIf Entries(0) = "SetRRegistration" Then
                        UpdateGUI("SetRRegistration", Entries(1), Me.ReceivedMessage.FormHandle)
                    ElseIf Entries(0) = "UnSetRRegistration" Then
                        UpdateGUI("UnSetRRegistration", Entries(1), Me.ReceivedMessage.FormHandle)
                    ElseIf Entries(0) = "StatusLabel" Then
                        UpdateGUI(Entries(0), Entries(1), Me.ReceivedMessage.FormHandle)
                    ElseIf Entries(0) = "SetQuarantine" Then
                        UpdateGUI("SetQuarantine", Entries(1), Me.ReceivedMessage.FormHandle)
                    ElseIf Entries(0) = "UnSetQuarantine" Then
                        UpdateGUI("UnSetQuarantine", Entries(1), Me.ReceivedMessage.FormHandle)
                    End If
                End If
            Catch err As System.Threading.ThreadAbortException
                'Thread Abort Exception
            Catch ex As Exception
            End Try
        End Sub

    End Class
#End Region

#Region "NTFIcon Form"
    ''' <summary>
    ''' Tray-icon form: Main runs it as the application's message loop, and its menu and icon events
    ''' act on the main form through the MailManager default instance.
    ''' </summary>
    Public Class NTForm
        Inherits Form

        ''' <summary>
        ''' Icons and bitmaps are loaded from embedded resources when the form is constructed; each
        ''' name must match the embedded resource name exactly, in the form default namespace plus
        ''' file name.
        ''' </summary>
        Private StopIcon As System.Drawing.Icon = New Icon(Me.GetType().Assembly.GetManifestResourceStream("MailManager.off_line.ico"), 16, 16)
        Private StartIcon As System.Drawing.Icon = New Icon(Me.GetType().Assembly.GetManifestResourceStream("MailManager.on_line.ico"), 16, 16)
        Private MinImage As System.Drawing.Bitmap = New Bitmap(Me.GetType().Assembly.GetManifestResourceStream("MailManager.FillDownHS.png"))
        Private MaxImage As System.Drawing.Bitmap = New Bitmap(Me.GetType().Assembly.GetManifestResourceStream("MailManager.FillUpHS.png"))

        Friend WithEvents MyContextMenuStrip As System.Windows.Forms.ContextMenuStrip
        Friend WithEvents ServiceControl As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents TrayExit As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents About As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents MinimizeToTrayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents notifyIcon As System.Windows.Forms.NotifyIcon
        Private components As System.ComponentModel.IContainer

        <STAThread()> _
        Public Shared Sub Main()
            ' Application.Run blocks until this form's message loop ends.
            System.Windows.Forms.Application.Run(New NTForm())
        End Sub 'Main

        Public Sub New()
            MyBase.New()
            components = New System.ComponentModel.Container()

            MyContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(components)
            ServiceControl = New System.Windows.Forms.ToolStripMenuItem()
            TrayExit = New System.Windows.Forms.ToolStripMenuItem()
            MinimizeToTrayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            About = New System.Windows.Forms.ToolStripMenuItem()

            ' The items appear in the menu in this order: service control, exit, minimize, about.
            MyContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {ServiceControl, TrayExit, MinimizeToTrayToolStripMenuItem, About})
            MyContextMenuStrip.Name = "ContextMenuStrip"
            MyContextMenuStrip.Size = New System.Drawing.Size(170, 70)

            '
            'ServiceControl
            '
            ServiceControl.Image = My.Resources.Resources.StopHS
            ServiceControl.Name = "ServiceControl"
            ServiceControl.Size = New System.Drawing.Size(162, 22)
            ServiceControl.Text = "Start Service"
            '
            'TrayExit
            '
            TrayExit.Image = My.Resources.Resources.WarningHS
            TrayExit.Name = "TrayExit"
            TrayExit.Size = New System.Drawing.Size(169, 22)
            TrayExit.Text = "Exit"
            '
            'MinimizeToTrayToolStripMenuItem
            '
            MinimizeToTrayToolStripMenuItem.Image = My.Resources.Resources.FillDownHS
            MinimizeToTrayToolStripMenuItem.Name = "MinimizeToTrayToolStripMenuItem"
            MinimizeToTrayToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
            MinimizeToTrayToolStripMenuItem.Text = "Minimize to Tray"
            '
            'About
            '
            About.Image = My.Resources.Resources.BarCodeHS
            About.Name = "About"
            About.Size = New System.Drawing.Size(169, 22)
            About.Text = "About BeltaraSMTP"

            '
            'TrayExit
            '
            TrayExit.Name = "TrayExit"
            ' This second block overrides the sizes set above for these three items, so 32 by 19
            ' is the value in effect.
            TrayExit.Size = New System.Drawing.Size(32, 19)
            '
            'MinimizeToTrayToolStripMenuItem
            '
            MinimizeToTrayToolStripMenuItem.Name = "MinimizeToTrayToolStripMenuItem"
            MinimizeToTrayToolStripMenuItem.Size = New System.Drawing.Size(32, 19)
            '
            'About
            '
            About.Name = "About"
            About.Size = New System.Drawing.Size(32, 19)
            '
            'NTForm
            '
            Me.ClientSize = New System.Drawing.Size(292, 266)

            ' Create the Notify Icon
            notifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
            ' Builds a 16 by 16 copy of StartIcon, so the tray starts with the online icon until
            ' makeoff or makeon swap it.
            notifyIcon.Icon = New System.Drawing.Icon(StartIcon, 16, 16)
            'Assign the ContextMenu
            notifyIcon.ContextMenuStrip = MyContextMenuStrip
            notifyIcon.Visible = True
            ' Sets the caption and image for the state where the main form is showing, matching
            ' the Else branch of notifyIcon_DoubleClick.
            MinimizeToTrayToolStripMenuItem.Text = "Minimize to Tray"
            MinimizeToTrayToolStripMenuItem.Image = MinImage
        End Sub 'New

        Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub 'Dispose

        ''' <summary>
        ''' One handler serves both the menu item and the icon double-click. It toggles the main
        ''' form's visibility, and the menu caption and image always name the next action: when the
        ''' form is hidden the item reads "Restore" with MaxImage, and when it is shown the item
        ''' reads "Minimize to Tray" with MinImage. Activate brings the restored window to the
        ''' front.
        ''' </summary>
        Private Sub notifyIcon_DoubleClick(ByVal Sender As Object, ByVal e As EventArgs) Handles MinimizeToTrayToolStripMenuItem.Click, notifyIcon.DoubleClick
            ' Restore window
            If Not MailManager.Visible Then
                MailManager.Visible = True
                MailManager.Activate()
                MinimizeToTrayToolStripMenuItem.Text = "Minimize to Tray"
                MinimizeToTrayToolStripMenuItem.Image = MinImage
            Else
                MailManager.Visible = False
                MinimizeToTrayToolStripMenuItem.Text = "Restore"
                MinimizeToTrayToolStripMenuItem.Image = MaxImage
            End If
        End Sub

        Private Sub ServiceControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ServiceControl.Click
            ' Does nothing unless the service is installed. ServiceStatus "Started" selects Stop,
            ' and any other value selects Start. After either command, the thread control and both
            ' service menu items are disabled and the current status text is saved in OldMessage;
            ' nothing in this handler enables them again.
            If MailManager.ServiceInstalled Then
                Try
                    If ServiceStatus = "Started" Then
                        MailManager.ServiceController.Stop()
                    Else
                        MailManager.ServiceController.Start()
                        ' Only the start path sets ServiceStatus here; the stop path leaves it
                        ' unchanged.
                        ServiceStatus = "Starting"
                    End If
                    MailManager.ThreadControl.Enabled = False
                    ServiceControl.Enabled = False
                    MailManager.ServiceToolStripMenuItem.Enabled = False
                    OldMessage = MailManager.StatusLabel.Text
                Catch ex As Exception
                    ' If the command throws, WMI's Win32_Service instances are scanned for the
                    ' service whose name is in the literal, and its State is reported in lower
                    ' case, for example "... is stopped". If no instance matches, the exception
                    ' message is shown instead.
                    Dim ServiceMsg As String = ""
                    Using MyWiMClass As New ManagementClass("Win32_Service")
                        For Each Service As ManagementObject In MyWiMClass.GetInstances
                            If Service.GetPropertyValue("Name").ToString = "BeltaraSMTP" Then
                                ServiceMsg =
                                    "BeltaraSMTP Service is " & Service.GetPropertyValue("State").ToString.ToLowerInvariant
                                Exit For
                            End If
                        Next
                    End Using
                    If ServiceMsg <> "" Then
                        MailManager.StatusLabel.Text = ServiceMsg
                    Else
                        MailManager.StatusLabel.Text = ex.Message
                    End If
                End Try
            End If

        End Sub

        ''' <summary>
        ''' The offline icon is paired with StartImage and the online icon with StopImage, so the
        ''' service menu image always shows the action that is available.
        ''' </summary>
        Public Sub makeoff()
            notifyIcon.Icon = StopIcon
            ServiceControl.Image = MailManager.StartImage
        End Sub

        Public Sub makeon()
            notifyIcon.Icon = StartIcon
            ServiceControl.Image = MailManager.StopImage
        End Sub

        Public Sub settext(ByVal texttoset As String)
            notifyIcon.Text = texttoset
        End Sub

        ''' <summary>
        ''' Closes the main form through its default instance.
        ''' </summary>
        Private Sub TrayExit_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles TrayExit.Click
            MailManager.Close()
        End Sub

        ''' <summary>
        ''' Shows the about box through its default instance.
        ''' </summary>
        Private Sub About_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles About.Click
            AboutBox.Visible = True
        End Sub

    End Class
#End Region

    ''' <summary>
    ''' Only a Yes answer proceeds; No and Cancel leave everything untouched. Rows in MailQue are
    ''' deleted first and the files after, so a database error leaves the files in place, while a
    ''' file error partway through leaves the table already emptied and some files already gone. The
    ''' error text then goes to the status label, and the Using blocks close the command and
    ''' connection either way.
    ''' </summary>
    Private Sub ClearMailboxesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearMailboxesToolStripMenuItem.Click
        If MsgBox("All mails stored in user mailboxes will be cleared." & vbCrLf & _
                  "Are you sure to clear all mailbox contents?", MsgBoxStyle.YesNoCancel, "Clear Mailboxes") = MsgBoxResult.Yes Then
            Try
                Using sqcnx As SQLiteConnection = New SQLiteConnection(Conn_Str)
                    sqcnx.Open()
                    Using sqcmd As SQLiteCommand = sqcnx.CreateCommand
                        sqcmd.CommandText = "Delete From MailQue"
                        sqcmd.ExecuteNonQuery()
                    End Using
                End Using
                ' GetFiles returns a full list before the loop begins, so deleting files does not
                ' disturb the enumeration. Files in every subdirectory are removed, but the
                ' directories themselves are left in place.
                For Each filePath As String In My.Computer.FileSystem.GetFiles(MailBoxDirectory, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                    ' DeletePermanently bypasses the Recycle Bin. OnlyErrorDialogs can still show
                    ' a modal dialog when a file cannot be deleted.
                    ' Called on FileIO.FileSystem, since Mono's My.Computer.FileSystem.DeleteFile with these
                    ' options deletes a directory of that name instead.
                    FileIO.FileSystem.DeleteFile(filePath, UIOption.OnlyErrorDialogs, RecycleOption.DeletePermanently)
                Next
                ' Reached only after the table and every file have been cleared without an
                ' exception.
                StatusLabel.Text = "Mailboxes are cleared."
            Catch ex As Exception
                StatusLabel.Text = ex.Message
            End Try
        End If
    End Sub

End Class
