' Starts or restarts the mail service when pending settings call for it, and makes sure the SQLite
' database holds its six tables. CheckTables looks up each table name in sqlite_master and calls
' CreateTables for each one that is missing; CreateTables builds the table and its indexes, and
' seeds DNSBL with default rows. The list routines load the DNSBL and quarantine rows into
' ListViews, SaveDNSBLList writes the DNSBL list back over the stored rows, and getmailbox reads
' one user row into a Mailbox. Every database routine opens its own connection from Conn_Str, and
' all but CheckTables do nothing unless isConn_Str_Initialized is set. Rows are read by column
' position, so the readers depend on the column order in the CREATE TABLE statements.
Imports System.Data.SQLite
Imports System.Media
Imports System.Management
Imports System.Net.Mail
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Partial Public Class MailManager
    Inherits Form

#Region "Service start and database tables"
    ''' <summary>
    ''' Restart chooses between only starting a stopped service and also stopping and starting a
    ''' running one; silent keeps the progress text off StatusLabel, though failure text is always
    ''' shown. Returns True when a start or restart was issued or a restart was asked for, and False
    ''' when nothing was pending or the start failed.
    ''' </summary>
    Public Function ApplyChanges(ByVal Restart As Boolean, ByVal silent As Boolean) As Boolean
        ' Acts only when there is something to apply. If neither branch below returns, for example
        ' when the service is not installed, or it is running and Restart is False, the function
        ' returns the default False.
        If ApplyButton.Enabled Or Not SettingsSaved = True Then
            If ServiceInstalled Then
                Try
                    ' ServiceStatus is a cached string, not a fresh query. It is set to "Starting"
                    ' right after Start is issued, without waiting for the service to report
                    ' Running.
                    If ServiceStatus = "Stopped" Then
                        If Not silent Then StatusLabel.Text = "TekSMTP Service is being started."
                        ServiceController.Start()
                        ServiceStatus = "Starting"
                        Return True
                    ElseIf Restart Then

                        ' With Restart True but RestartRequired False, no stop or start happens,
                        ' yet the function still returns True below.
                        If RestartRequired = True Then

                            If Not silent Then StatusLabel.Text = "TekSMTP Service is being restarted."
                            ServiceController.Stop()
                            ' WaitForStatus has no timeout here, so the call blocks until the
                            ' service reports Stopped. Start cannot be issued while a stop is
                            ' still pending.
                            ServiceController.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped)
                            ServiceController.Start()
                            ServiceStatus = "Starting"
                        End If
                        Return True
                    End If
                Catch ex As Exception
                    Dim Reason As String = ""
                    ' Queries WMI for every Win32_Service instance and matches on the hard-coded
                    ' service Name to learn the service's real state for the error text.
                    Using mc As New ManagementClass("Win32_Service")
                        For Each mo As ManagementObject In mc.GetInstances()
                            If mo.GetPropertyValue("Name").ToString = "BeltaraSMTP" Then
                                ' The WMI State value is lowercased for the sentence, so a State
                                ' of "Stopped" reads as "... Service is stopped".
                                Reason = "TekSMTP Service is " & mo.GetPropertyValue("State").ToString.ToLowerInvariant
                                Exit For
                            End If
                        Next
                    End Using
                    ' When the WMI lookup finds no matching service, Reason falls back to the
                    ' exception message, so the text built next always ends with a reason.
                    If Not Reason = "" Then StatusLabel.Text = Reason Else Reason = ex.Message
                    ' The "re" prefix follows the Restart argument, not the branch that failed. A
                    ' failed start from Stopped with Restart True still reads "Cannot restart".
                    StatusLabel.Text = "Cannot " & If(Restart, "re", "") & "start TekSMTP Service. " & Reason
                    MyNewNTForm.settext("TekSMTP " & My.Application.Info.Version.ToString.Substring(0, 3) & " - [Stopped]")
                    ThreadControl.Image = StartImage
                    MyNewNTForm.makeoff()
                    Return False
                End Try
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs six existence checks on one connection, each through CreateTables for a missing table.
    ''' The empty Catch means an exception in one check skips all checks after it, with no error
    ''' shown.
    ''' </summary>
    Public Sub CheckTables()
        Using Conn As New SQLiteConnection(Conn_Str)
            Using Comm As SQLiteCommand = Conn.CreateCommand
                Conn.Open()
                Comm.CommandTimeout = 5
                ' sqlite_master has a row for each table and index, and an index row carries its
                ' table's name in tbl_name. DISTINCT folds these into one name, so the count is 1
                ' when the table exists and 0 when it does not.
                Comm.CommandText = "Select Count(*) From (SELECT distinct tbl_name FROM sqlite_master where tbl_name = 'Users')"
                Try
                    ' ExecuteScalar returns the count as an Object, and the comparison with 1
                    ' converts it at run time. CreateTables opens its own second connection, so
                    ' the table is created outside this command.
                    If Comm.ExecuteScalar < 1 Then CreateTables("Users")
                    Comm.CommandText = "Select Count(*) From (SELECT distinct tbl_name FROM sqlite_master where tbl_name = 'Address')"
                    If Comm.ExecuteScalar < 1 Then CreateTables("Address")
                    Comm.CommandText = "Select Count(*) From (SELECT distinct tbl_name FROM sqlite_master where tbl_name = 'MailQue')"
                    If Comm.ExecuteScalar < 1 Then CreateTables("MailQue")
                    Comm.CommandText = "Select Count(*) From (SELECT distinct tbl_name FROM sqlite_master where tbl_name = 'Domains')"
                    If Comm.ExecuteScalar < 1 Then CreateTables("Domains")
                    Comm.CommandText = "Select Count(*) From (SELECT distinct tbl_name FROM sqlite_master where tbl_name = 'DNSBL')"
                    If Comm.ExecuteScalar < 1 Then CreateTables("DNSBL")
                    Comm.CommandText = "Select Count(*) From (SELECT distinct tbl_name FROM sqlite_master where tbl_name = 'Quarantine')"
                    If Comm.ExecuteScalar < 1 Then CreateTables("Quarantine")
                Catch
                End Try
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Table selects one table by name, or "All" to build every one. Returns True on success and
    ''' False when a SQLiteException stops the work. When isConn_Str_Initialized is False, nothing
    ''' runs and the default False is returned.
    ''' </summary>
    Private Function CreateTables(ByVal Table As String) As Boolean
        Using Conn As New SQLiteConnection(Conn_Str)
            Conn.Open()
            Dim UsersTable, DomainsTable, AddressTable, MailQueTable, QuarantineTable As SQLiteCommand
            UsersTable = Conn.CreateCommand
            DomainsTable = Conn.CreateCommand
            AddressTable = Conn.CreateCommand
            MailQueTable = Conn.CreateCommand
            Dim DNSBLTable As SQLiteCommand = Conn.CreateCommand
            QuarantineTable = Conn.CreateCommand

            If isConn_Str_Initialized Then
                ' Each table's command is prepared up front, and only the ones chosen by Table are
                ' run below. Users, Domains, MailQue and most other text columns use COLLATE
                ' NOCASE, so comparisons and indexes on them ignore letter case.
                UsersTable.CommandText = "CREATE TABLE Users ([UserName] TEXT COLLATE NOCASE NOT NULL, [Password] TEXT, [FullName] TEXT COLLATE NOCASE, [Description] TEXT COLLATE NOCASE, [Domain] TEXT COLLATE NOCASE, [Quota] INTEGER, [AuthenticationType] TEXT COLLATE NOCASE, [Forward] TEXT COLLATE NOCASE, [KeepCopy] INTEGER, [Enabled] INTEGER)"
                DomainsTable.CommandText = "CREATE TABLE Domains ([Domain] TEXT COLLATE NOCASE NOT NULL, [Enabled] INTEGER)"
                AddressTable.CommandText = "CREATE TABLE Address ([Address] TEXT NOT NULL, [Username] TEXT)"
                MailQueTable.CommandText = "CREATE TABLE MailQue ([MailId] TEXT NOT NULL, [UserName] TEXT COLLATE NOCASE, [From] TEXT COLLATE NOCASE, [Priority] TEXT, [Subject] TEXT COLLATE NOCASE, [ReceivedDate] TEXT COLLATE NOCASE, [Received] INTEGER)"

                DNSBLTable.CommandText = "CREATE TABLE DNSBL ([DNSBLName] TEXT NOT NULL, [DNSBLDomain] TEXT COLLATE NOCASE, [Direct] INTEGER, [Enabled] INTEGER)"
                QuarantineTable.CommandText = "CREATE TABLE Quarantine ([SMTPHost] TEXT NOT NULL, [DNSBL] TEXT COLLATE NOCASE, [EntryDate]  TEXT COLLATE NOCASE)"

                ' Spins until the connection opens, retrying with no delay and no limit.
                Do
                    If Not Conn.State = ConnectionState.Open Then
                        Try
                            Conn.Open()
                        Catch
                        End Try

                    End If
                Loop Until Conn.State = ConnectionState.Open

                ' A SQLiteException in any step, such as a table or index that already exists,
                ' ends the whole run and returns False. Objects created before the error are kept,
                ' because no transaction wraps these statements.
                Try
                    If Table = "Users" Or Table = "All" Then
                        UsersTable.ExecuteNonQuery()
                        ' The same command object is reused by swapping its CommandText, so each
                        ' index is created only after its table's CREATE has run.
                        UsersTable.CommandText = "CREATE INDEX [IX_Users] ON Users ([UserName] ASC)"
                        UsersTable.ExecuteNonQuery()

                    End If
                    If Table = "Domains" Or Table = "All" Then
                        DomainsTable.ExecuteNonQuery()
                        DomainsTable.CommandText = "CREATE INDEX [IX_Domains] ON Domains ([Domain] ASC)"
                        DomainsTable.ExecuteNonQuery()
                    End If
                    If Table = "Address" Or Table = "All" Then
                        AddressTable.ExecuteNonQuery()
                        AddressTable.CommandText = "CREATE INDEX [IX_Address] ON Address ([Address] ASC)"
                        AddressTable.ExecuteNonQuery()
                    End If
                    If Table = "MailQue" Or Table = "All" Then
                        MailQueTable.ExecuteNonQuery()
                        MailQueTable.CommandText = "CREATE INDEX [IX_MailQue_1] ON MailQue ([MailId] ASC)"
                        MailQueTable.ExecuteNonQuery()
                        MailQueTable.CommandText = "CREATE INDEX [IX_MailQue_2] ON MailQue ([UserName] ASC)"
                        MailQueTable.ExecuteNonQuery()
                        MailQueTable.CommandText = "CREATE INDEX [IX_MailQue_3] ON MailQue ([From] ASC)"
                        MailQueTable.ExecuteNonQuery()
                        MailQueTable.CommandText = "CREATE INDEX [IX_MailQue_4] ON MailQue ([ReceivedDate] ASC)"
                        MailQueTable.ExecuteNonQuery()
                    End If
                    ' Seeds the new DNSBL table with four default lookup zones. Direct is 0 for
                    ' all of them, and the last is stored with Enabled 0, so it appears unchecked
                    ' in the list.
                    If Table = "DNSBL" Or Table = "All" Then
                        DNSBLTable.ExecuteNonQuery()
                        DNSBLTable.CommandText = "INSERT into DNSBL ([DNSBLName], [DNSBLDomain], [Direct], [Enabled]) values ('ARM Research Labs', 'truncate.gbudb.net', 0, 1)"
                        DNSBLTable.ExecuteNonQuery()
                        DNSBLTable.CommandText = "INSERT into DNSBL ([DNSBLName], [DNSBLDomain], [Direct], [Enabled]) values ('SORBS', 'dnsbl.sorbs.net', 0, 1)"
                        DNSBLTable.ExecuteNonQuery()
                        DNSBLTable.CommandText = "INSERT into DNSBL ([DNSBLName], [DNSBLDomain], [Direct], [Enabled]) values ('Spamhaus SBL Advisory', 'sbl.spamhaus.org', 0, 1)"
                        DNSBLTable.ExecuteNonQuery()
                        DNSBLTable.CommandText = "INSERT into DNSBL ([DNSBLName], [DNSBLDomain], [Direct], [Enabled]) values ('proxyBL', 'dnsbl.proxybl.org', 0, 0)"
                        DNSBLTable.ExecuteNonQuery()
                    End If
                    ' Quarantine gets no index, unlike the other tables.
                    If Table = "Quarantine" Or Table = "All" Then
                        QuarantineTable.ExecuteNonQuery()
                    End If
                    Conn.Close()
                Catch ex As SQLiteException
                    Conn.Close()
                    Return False
                End Try
                Return True
            End If
        End Using
    End Function

#End Region
#Region "DNSBL, quarantine and mailbox data"
#Region "Populate Lists"

    ''' <summary>
    ''' Adds one ListView row per DNSBL record. The item Name holds the list name, which
    ''' SaveDNSBLList later writes back as DNSBLName. Any error is swallowed, leaving the rows added
    ''' so far.
    ''' </summary>
    Private Sub PopulateDNSBLList()
        If isConn_Str_Initialized Then
            Try
                Using Conn As New SQLiteConnection(Conn_Str.ToString)
                    Conn.Open()
                    Using Comm As SQLiteCommand = Conn.CreateCommand
                        Comm.CommandText = "Select * From DNSBL"
                        Using DR As SQLiteDataReader = Comm.ExecuteReader
                            If DR.HasRows Then
                                Dim NewItem As ListViewItem
                                While DR.Read
                                    NewItem = New ListViewItem
                                    ' Columns are read by position: 0 name, 1 domain, 2 Direct, 3
                                    ' Enabled, matching the CREATE TABLE order. NULL values become
                                    ' an empty string or 0 before the comparisons.
                                    Dim DNSBLName As String = Trim(If(IsDBNull(DR(0)), "", DR(0)))
                                    Dim DNSBLDomain As String = Trim(If(IsDBNull(DR(1)), "", DR(1)))
                                    ' Direct is shown as the text "Yes" or "No", and SaveDNSBLList
                                    ' turns that text back into 1 or 0. Any stored value other
                                    ' than 1 shows as "No".
                                    Dim DirectText As String = If(If(IsDBNull(DR(2)), 0, DR(2)) = 1, "Yes", "No")
                                    Dim IsEnabled As Boolean = If(IsDBNull(DR(3)), 0, DR(3)) = 1
                                    NewItem.Name = DNSBLName
                                    NewItem.Text = DNSBLName
                                    NewItem.SubItems.Add(DNSBLDomain)
                                    NewItem.SubItems.Add(DirectText)
                                    ' The checkbox carries the Enabled flag, and it is read back
                                    ' from item.Checked when the list is saved.
                                    NewItem.Checked = IsEnabled
                                    DNSBLList.Items.Add(NewItem)
                                End While

                            End If
                        End Using
                    End Using
                End Using
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clears and refills the quarantine list, sorted by host. A NULL or unparsable EntryDate makes
    ''' Date.Parse throw, and the empty Catch then stops the fill at that row.
    ''' </summary>
    Private Sub PopulateQuarantineList()
        QuarantineList.Items.Clear()
        If isConn_Str_Initialized Then
            Try
                Using Conn As New SQLiteConnection(Conn_Str.ToString)
                    Conn.Open()
                    Using Comm As SQLiteCommand = Conn.CreateCommand
                        Comm.CommandText = "Select * From Quarantine order by [SMTPHost]"
                        Using DR As SQLiteDataReader = Comm.ExecuteReader
                            If DR.HasRows Then
                                Dim NewItem As ListViewItem
                                While DR.Read
                                    NewItem = New ListViewItem
                                    Dim pHost As String = Trim(If(IsDBNull(DR(0)), "", DR(0)))
                                    Dim DNSBL As String = Trim(If(IsDBNull(DR(1)), "", DR(1)))
                                    Dim pDate As DateTime = Date.Parse(Trim(If(IsDBNull(DR(2)), "", DR(2))))
                                    NewItem.Name = pHost
                                    NewItem.Text = pHost
                                    NewItem.SubItems.Add(DNSBL)
                                    ' One stored date becomes two columns: a date as
                                    ' day.month.four-digit year and a time as
                                    ' hours:minutes.seconds, with a dot before the seconds.
                                    NewItem.SubItems.Add(Format(pDate, "dd.MM.yyyy"))
                                    NewItem.SubItems.Add(Format(pDate, "HH:mm.ss"))
                                    QuarantineList.Items.Add(NewItem)
                                End While
                            End If
                        End Using
                    End Using
                End Using
            Catch
            End Try
        End If
    End Sub
#End Region
#Region "Save Lists"
    ''' <summary>
    ''' Errors are not handled here. The Catch rethrows them to the caller after the Using blocks
    ''' have disposed the uncommitted transaction.
    ''' </summary>
    Private Sub SaveDNSBLList()
        If isConn_Str_Initialized Then
            Try
                Using Conn As New SQLiteConnection(Conn_Str.ToString)
                    Conn.Open()
                    Using Comm As SQLiteCommand = Conn.CreateCommand, Transaction As SQLiteTransaction = Conn.BeginTransaction
                        ' Replaces the whole table with the list contents, in one transaction: an
                        ' error partway rolls it back and keeps the stored rows, and the Catch
                        ' hands it on to the save.
                        Comm.CommandText = "Delete From DNSBL"
                        Comm.ExecuteNonQuery()
                        ' Sub-item 1 is the domain and sub-item 2 is the "Yes"/"No" Direct text,
                        ' the layout PopulateDNSBLList builds. An empty list leaves the table
                        ' empty after the commit.
                        For Each item As ListViewItem In DNSBLList.Items
                            Comm.CommandText = "INSERT into DNSBL ([DNSBLName], [DNSBLDomain], [Direct], [Enabled]) values (@DNSBLName, @DNSBLDomain, @Direct, @Enabled)"
                            ' The one command is reused for every row, so the parameters from the
                            ' previous row must be cleared before the new ones are added.
                            Comm.Parameters.Clear()
                            Comm.Parameters.AddWithValue("@DNSBLName", item.Name)
                            Comm.Parameters.AddWithValue("@DNSBLDomain", item.SubItems(1).Text)
                            ' Only the exact text "Yes" stores 1, and any other text stores 0.
                            Comm.Parameters.AddWithValue("@Direct", If(item.SubItems(2).Text = "Yes", 1, 0))
                            Comm.Parameters.AddWithValue("@Enabled", If(item.Checked, 1, 0))
                            Comm.ExecuteNonQuery()
                        Next
                        Transaction.Commit()
                    End Using
                End Using
            Catch
                Throw
            End Try
        End If
    End Sub
#End Region
#Region "get"
    ''' <summary>
    ''' Always returns a Mailbox. When the user is not found, the connection is not initialized, or
    ''' a read fails, its fields keep their defaults.
    ''' </summary>
    Private Function getmailbox(ByVal UserName As String) As Mailbox

        Dim NewMailbox As New Mailbox
        If isConn_Str_Initialized Then

            Try

                Using Conn As New SQLiteConnection(Conn_Str.ToString)
                    Conn.Open()
                    Using Comm As SQLiteCommand = Conn.CreateCommand
                        ' Users.UserName is declared COLLATE NOCASE, so this match ignores letter
                        ' case. Only the first matching row is read.
                        Comm.CommandText = "Select * From Users where [UserName] = @UserName"
                        Comm.Parameters.AddWithValue("@UserName", UserName)
                        Using DR As SQLiteDataReader = Comm.ExecuteReader
                            If DR.HasRows Then
                                DR.Read()
                                ' Columns are read by position: 1 Password, 2 FullName, 3
                                ' Description, 5 Quota, 7 Forward, 8 KeepCopy and 9 Enabled.
                                ' Domain (4) and AuthenticationType (6) are not copied.
                                NewMailbox.Password = Trim(If(IsDBNull(DR(1)), "", DR(1)))
                                NewMailbox.FullName = Trim(If(IsDBNull(DR(2)), "", DR(2)))
                                NewMailbox.Description = Trim(If(IsDBNull(DR(3)), "", DR(3)))
                                NewMailbox.Quota = CInt(If(IsDBNull(DR(5)), 0, DR(5)))
                                NewMailbox.Forward = Trim(If(IsDBNull(DR(7)), "", DR(7)))
                                ' KeepCopy and Enabled are stored as integers but handed back as
                                ' "Yes" or "No". Only a stored 1 gives "Yes", and NULL gives "No".
                                NewMailbox.KeepCopy = If(If(IsDBNull(DR(8)), 0, DR(8)) = 1, "Yes", "No")
                                NewMailbox.Enabled = If(If(IsDBNull(DR(9)), 0, DR(9)) = 1, "Yes", "No")

                            End If
                        End Using
                    End Using
                End Using
            Catch
            End Try


        End If
        Return NewMailbox
    End Function
#End Region
#End Region
End Class
