' Holds the shared state of the MailManager form: file locations under the application folder,
' configuration defaults and in-memory lookup tables. Because every field is Shared, all instances
' of the form read and change the same values.
Imports System.Text.RegularExpressions
Imports System.Net.Sockets

Partial Public Class MailManager
    Inherits Form

    ''' <summary>
    ''' Both folder paths are built once from the executable's folder when the type is first
    ''' initialized.
    ''' </summary>
    Private Shared MailBoxDirectory As String = My.Application.Info.DirectoryPath & "\MailBoxes"
    Private Shared MailQueDirectory As String = My.Application.Info.DirectoryPath & "\MailQue"
    Private Shared sINIFile As String = "BeltaraSMTP.ini"
    ''' <summary>
    ''' The connection string names a database file beside the executable.
    ''' </summary>
    Private Shared Conn_Str As String = "Data Source=" & My.Application.Info.DirectoryPath & "\BeltaraSMTP.db3;"
    Public Shared isConn_Str_Initialized As Boolean = True

    Public Shared SMTPDomain As String = "127.0.0.1"
    Public Shared SMTPPorts As String = "25"
    Public Shared RequestSMTPAuthentication As Boolean = True
    Public Shared TLSEnabled As Boolean = False
    Public Shared SPFCheck As SPFCheckLevel = SPFCheckLevel.None
    Public Shared ProperHELOCheck As Boolean = True
    Public Shared RetentionDuration As Integer = 60
    Public Shared DiscoveryMode As Boolean = False
    ''' <summary>
    ''' This takes the clock time at type initialization.
    ''' </summary>
    Public Shared DiscoveryEnds As DateTime = Now
    Public Shared SMTPDelivery As Integer = 0
    Public Shared SMTPProxy As String = ""
    Public Shared SaveAttachments As Integer = 0
    Public Shared POP3Port As Integer = 110
    Public Shared Freeware As Boolean = True
    Public Shared Logging As Integer = 0
    ''' <summary>
    ''' Both tables start empty here.
    ''' </summary>
    Public Shared LoggingLevels As New Hashtable
    Public Shared ReverseLoggingLevels As New Hashtable
    Public Shared Developer As Boolean = False
    Private Shared CopiedMailboxes As New Hashtable

    Public Shared PreferredIP As String = ""
    Public Shared DNSCache As New Hashtable

    Public Shared OldMessage As String = ""
    Public Shared ServiceStatus As String = "ServiceStatus"

    Private Shared Resource As String = "MManager.BeltaraSMTP.ico"
    Private Shared TResource As String = "BeltaraSMTP.BeltaraSMTP.ico"
    Private Shared ReadingLog As Boolean = False
    Friend Shared YesNoList() As String = {"Yes", "No"}
    Private Shared XPMode As Boolean = True
    Private Shared AlphaEx As New Regex("[a-z]", RegexOptions.IgnoreCase)
End Class
