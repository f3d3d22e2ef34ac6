' Event handlers and helpers for the mail server's management form. Picking a domain reloads its
' users from the SQLite database through Update_UserList, then selects the first user and loads
' that mailbox into the property grid; picking a user does the same for one mailbox.
' SelectedDomain and SelectedUser are shared form state that the other handlers read, and
' StatusLabel carries every result or error, with OldMessage holding the text the service-hover
' handlers restore. Other handlers start or stop the Windows service, open the daily log files,
' clear the event log, check and save port and domain settings, and copy the counters to the
' clipboard.
Imports System.ServiceProcess
Imports System.Data.SQLite
Imports Microsoft.Win32
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Management

Partial Public Class MailManager
    Inherits System.Windows.Forms.Form

#Region "Handles Events"
    Private Sub UserList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles UserList.SelectedIndexChanged
        If UserList.SelectedItems.Count = 1 Then
            Dim i As Integer

            ' With exactly one item selected, every row is first reset, and only then is the
            ' selected row made bold.
            For i = 0 To UserList.Items.Count - 1
                If UserList.Items(i).Text.ToLower = "default" Then
                    UserList.Items(i).Font = New Font(UserList.Items(i).Font, FontStyle.Bold)
                    UserList.Items(i).ForeColor = Color.Red
                Else
                    UserList.Items(i).Font = New Font(UserList.Items(i).Font, FontStyle.Regular)
                End If
            Next

            SelectedUser = UserList.SelectedItems(0).Name
            UserList.SelectedItems(0).Font = New Font(UserList.SelectedItems(0).Font, FontStyle.Bold)

            If SelectedUser.ToLower = "default" Then
                UserList.SelectedItems(0).ForeColor = Color.Red
            End If

            UserDetails.Text = "User " & SelectedUser
            StatusLabel.Text = "User '" & SelectedUser & "' selected..."

            EditUserTxt.Text = SelectedUser.Split("@").GetValue(0)
            Dim NewMailbox As Mailbox = getmailbox(SelectedUser)
            If Not NewMailbox.Equals(Nothing) Then
                ' The grid edits a MailboxProperty built from the mailbox's values, not the
                ' Mailbox itself.
                MailboxGrid.SelectedObject = New MailboxProperty(NewMailbox.Password, NewMailbox.FullName, NewMailbox.Description, NewMailbox.Quota, NewMailbox.Forward, NewMailbox.KeepCopy, NewMailbox.Enabled)
            End If
        Else
            Dim i As Integer
            ' With no selection or several, the shared selection is cleared and the grid is
            ' emptied so it cannot show a stale mailbox.
            If UserList.Items.Count > 0 Then
                For i = 0 To UserList.Items.Count - 1
                    If UserList.Items(i).Text.ToLower = "default" Then
                        UserList.Items(i).Font = New Font(UserList.Items(i).Font, FontStyle.Bold)
                        UserList.Items(i).ForeColor = Color.Red
                    Else
                        UserList.Items(i).Font = New Font(UserList.Items(i).Font, FontStyle.Regular)
                    End If
                Next
            End If
            SelectedUser = ""
            UserDetails.Text = "No user selected"
            StatusLabel.Text = "No user selected."
            MailboxGrid.SelectedObject = Nothing
        End If
        UserList.Refresh()
    End Sub

    ''' <summary>
    ''' Selecting a domain reloads its users and auto-selects the first one, so the user pane is
    ''' never left empty while the domain has mailboxes.
    ''' </summary>
    Private Sub DomainList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DomainList.SelectedIndexChanged
        Dim x As Integer
        For x = 0 To DomainList.Items.Count - 1
            DomainList.Items(x).Font = New Font(DomainList.Items(x).Font, FontStyle.Regular)
        Next
        ' Count is used as a Boolean here: any non-zero count enters the branch.
        If DomainList.SelectedItems.Count Then
            SelectedDomain = DomainList.SelectedItems(0).Text
            DomainList.Font = New Font(DomainList.Font, FontStyle.Regular)
            DomainList.SelectedItems(0).Font = New Font(DomainList.SelectedItems(0).Font, FontStyle.Bold)
            StatusLabel.Text = "Domain '" & SelectedDomain & "' selected..."
            EditDomainTxt.Text = SelectedDomain
            DomainList.Refresh()
            ' Update_UserList clears SelectedUser unless exactly one row loaded, so it is set
            ' again just below from the first row.
            Update_UserList()
            If UserList.Items.Count > 0 Then
                SelectedUser = UserList.Items(0).Name
                UserList.Items(0).Font = New Font(UserList.Items(0).Font, FontStyle.Bold)
                If SelectedUser.ToLower = "default" Then
                    UserList.Items(0).ForeColor = Color.Red
                End If
                UserDetails.Text = "User " & SelectedUser
                StatusLabel.Text = "User '" & SelectedUser & "' selected..."

                EditUserTxt.Text = SelectedUser.Replace("@" & SelectedDomain, "")
                Dim NewMailbox As Mailbox = getmailbox(SelectedUser)
                If Not NewMailbox.Equals(Nothing) Then
                    MailboxGrid.SelectedObject = New MailboxProperty(NewMailbox.Password, NewMailbox.FullName, NewMailbox.Description, NewMailbox.Quota, NewMailbox.Forward, NewMailbox.KeepCopy, NewMailbox.Enabled)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads the users of SelectedDomain, sorted by name. Returns True only when the query ran. It
    ''' returns False, with a status message, when the connection string is not ready, no domain is
    ''' selected, or any exception is thrown while opening or reading.
    ''' </summary>
    Public Function Update_UserList() As Boolean
        If isConn_Str_Initialized AndAlso (SelectedDomain <> "") Then
            Using sqlconnect As New SQLiteConnection(Conn_Str)
                Try
                    sqlconnect.Open()

                    Using sqlCommand As SQLiteCommand = sqlconnect.CreateCommand
                        Dim lstvwItm As ListViewItem

                        sqlCommand.CommandText = "SELECT UserName, Domain from Users where Domain=@Domain order by UserName asc"
                        ' The domain is passed as a parameter, not joined into the SQL text.
                        sqlCommand.Parameters.AddWithValue("@Domain", SelectedDomain)

                        UserList.Items.Clear()

                        Using dataReader As SQLiteDataReader = sqlCommand.ExecuteReader()
                            While dataReader.Read()
                                ' Both columns are trimmed, so padded values in the table still
                                ' match "default" and strip cleanly from the displayed name.
                                Dim UserName As String = Trim(dataReader(0))
                                Dim Domain As String = Trim(dataReader(1))

                                lstvwItm = New ListViewItem
                                lstvwItm.Name = UserName
                                lstvwItm.Text = UserName.Replace("@" & Domain, "")
                                If lstvwItm.Name.ToLower = "default" Then
                                    lstvwItm.Font = New Font(lstvwItm.Font, FontStyle.Bold)
                                    lstvwItm.ForeColor = Color.Red
                                End If

                                UserList.Items.Add(lstvwItm)
                            End While
                        End Using

                        ' With exactly one row the previous SelectedUser and grid are left as they
                        ' were; otherwise the selection is cleared, and the status line tells "no
                        ' selection" apart from "no mailboxes".
                        If UserList.Items.Count <> 1 Then
                            SelectedUser = ""
                            UserDetails.Text = "No user selected"
                            MailboxGrid.SelectedObject = Nothing
                            If UserList.Items.Count > 0 Then
                                StatusLabel.Text = "No user selected."
                            ElseIf UserList.Items.Count = 0 Then
                                StatusLabel.Text = "No mailbox found under " & SelectedDomain & " domain..."
                            End If
                        End If

                        UserList.Refresh()
                        Return True
                    End Using
                Catch
                    StatusLabel.Text = "SQL connection failed"
                    UserList.Refresh()
                    Return False
                End Try
            End Using
        End If
        ' Reached only when the guard above fails, because every path inside the guarded block
        ' returns.
        StatusLabel.Text = "Check SQL Connection parameters"
        UserList.Refresh()
        Return False
    End Function

    ''' <summary>
    ''' These four focus handlers emulate placeholder text: a grey hint when the box is empty,
    ''' cleared on focus. The comparison ignores case and surrounding spaces.
    ''' </summary>
    Private Sub EditUserTxt_GotFocus(sender As Object, e As EventArgs) Handles EditUserTxt.GotFocus
        If EditUserTxt.Text.Trim().ToLowerInvariant() = "enter username" Then
            EditUserTxt.Text = ""
            EditUserTxt.ForeColor = Color.Black
        End If
    End Sub

    Private Sub EditUserTxt_LostFocus(sender As Object, e As EventArgs) Handles EditUserTxt.LostFocus
        If EditUserTxt.Text.Trim() = "" Then
            EditUserTxt.Text = "Enter username"
            EditUserTxt.ForeColor = Color.Silver
        End If
    End Sub

    Private Sub EditDomainTxt_GotFocus(sender As Object, e As EventArgs) Handles EditDomainTxt.GotFocus
        If EditDomainTxt.Text.Trim().ToLowerInvariant() = "enter domain name" Then
            EditDomainTxt.Text = ""
            EditDomainTxt.ForeColor = Color.Black
        End If
    End Sub

    Private Sub EditDomainTxt_LostFocus(sender As Object, e As EventArgs) Handles EditDomainTxt.LostFocus
        If EditDomainTxt.Text.Trim() = "" Then
            EditDomainTxt.Text = "Enter domain name"
            EditDomainTxt.ForeColor = Color.Silver
        End If
    End Sub

    ''' <summary>
    ''' Any text other than the hint is drawn black, so pasted or typed text never stays grey.
    ''' </summary>
    Private Sub EditUserTxt_TextChanged(sender As Object, e As EventArgs) Handles EditUserTxt.TextChanged
        If Not EditUserTxt.Text.Trim().ToLowerInvariant() = "enter username" Then
            EditUserTxt.ForeColor = Color.Black
        End If
    End Sub

    Private Sub EditDomainTxt_TextChanged(sender As Object, e As EventArgs) Handles EditDomainTxt.TextChanged
        If Not EditDomainTxt.Text.Trim().ToLowerInvariant() = "enter domain name" Then
            EditDomainTxt.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Toggles the service according to the cached ServiceStatus string. Starting sets
    ''' ServiceStatus to "Starting" at once. Stopping leaves ServiceStatus as it was.
    ''' </summary>
    Private Sub ServiceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServiceToolStripMenuItem.Click
        If ServiceInstalled = True Then
            Try
                If ServiceStatus = "Started" Then
                    StatusLabel.Text = "Service is started. Stopping TekSMTP service."
                    ServiceController.Stop()
                Else
                    StatusLabel.Text = "Service is stopped. Starting TekSMTP service."
                    ServiceController.Start()
                    ServiceStatus = "Starting"
                End If
                ' The toggle controls are disabled after the request, so a second click cannot be
                ' sent while the service changes state. The resulting status text is saved in
                ' OldMessage, where the hover handlers restore it.
                ThreadControl.Enabled = False
                MyNewNTForm.ServiceControl.Enabled = False
                ServiceToolStripMenuItem.Enabled = False
                OldMessage = StatusLabel.Text
            Catch ex As Exception
                ' On failure, the actual service state is read through WMI. If no "BeltaraSMTP"
                ' service exists, the exception message is shown instead.
                Dim TempStr As String = ""
                Using SearchTekSMTP As New ManagementClass("Win32_Service")
                    For Each instance As ManagementObject In SearchTekSMTP.GetInstances()
                        If instance.GetPropertyValue("Name").ToString() = "BeltaraSMTP" Then
                            TempStr = "TekSMTP Service is " & instance.GetPropertyValue("State").ToString.ToLowerInvariant()
                            Exit For
                        End If
                    Next
                End Using
                If Not TempStr = "" Then
                    StatusLabel.Text = TempStr
                Else
                    StatusLabel.Text = ex.Message
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The hint is picked from the menu item's caption, not from ServiceStatus, so it follows
    ''' whatever caption the menu shows. The text in place beforehand is saved for MouseLeave.
    ''' </summary>
    Private Sub ThreadControl_MouseEnter(sender As Object, e As EventArgs) Handles ThreadControl.MouseEnter
        OldMessage = StatusLabel.Text
        If ServiceToolStripMenuItem.Text = "S&tart Service" Then
            StatusLabel.Text = "TekSMTP Service is stopped. Click to start..."
        Else
            StatusLabel.Text = "TekSMTP Service is started. Click to stop..."
        End If
    End Sub

    Private Sub ThreadControl_MouseLeave(sender As Object, e As EventArgs) Handles ThreadControl.MouseLeave
        StatusLabel.Text = OldMessage
    End Sub

    Private Sub SMTPToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SMTPToolStripMenuItem.Click
        Try
            Dim tmpDateTime As System.DateTime = Now
            ' Builds Logs\SMTP-yyyymmdd.log under the application folder. The If adds a leading 0
            ' to one-digit months and days, so month 3, day 7 become "03" and "07". Process.Start
            ' opens the file with its associated program. A missing file or a failed launch ends
            ' in the catch.
            Dim FileToOpen As String = My.Application.Info.DirectoryPath & "\Logs\SMTP-" & tmpDateTime.Year & If(tmpDateTime.Month < 10, 0, "") & tmpDateTime.Month & If(tmpDateTime.Day < 10, 0, "") & tmpDateTime.Day & ".log"
            Process.Start(FileToOpen)
        Catch
            StatusLabel.Text = "Can not open log file..."
        End Try
    End Sub

    Private Sub POP3ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles POP3ToolStripMenuItem.Click
        Try
            Dim tmpDateTime As System.DateTime = Now
            ' Same naming scheme as the SMTP log, with the POP3- prefix.
            Dim FileToOpen As String = My.Application.Info.DirectoryPath & "\Logs\POP3-" & tmpDateTime.Year & If(tmpDateTime.Month < 10, 0, "") & tmpDateTime.Month & If(tmpDateTime.Day < 10, 0, "") & tmpDateTime.Day & ".log"
            Process.Start(FileToOpen)
        Catch
            StatusLabel.Text = "Can not open log file..."
        End Try
    End Sub

    Private Sub LogRefresh_Button_Click(sender As Object, e As EventArgs) Handles LogRefresh_Button.Click
        ' ReadingLog guards against starting a second read while GetEventlog is still filling the
        ' list.
        If Not ReadingLog Then
            GetEventlog()
        Else
            StatusLabel.Text = "Reading event log"
        End If
    End Sub

    ''' <summary>
    ''' Clears the entire Windows Application event log, not just the list shown. It is refused
    ''' while a read is in progress. A missing permission or other failure surfaces as the exception
    ''' message.
    ''' </summary>
    Private Sub ClearLog_Click(sender As Object, e As EventArgs) Handles ClearLog.Click
        Try
            If Not ReadingLog Then
                Dim appLog As New System.Diagnostics.EventLog
                appLog.Log = "Application"
                appLog.Clear()
                Logs.Items.Clear()
                StatusLabel.Text = "Log cleared"
            Else
                StatusLabel.Text = "Reading event log, please wait."
            End If
        Catch ex As Exception
            StatusLabel.Text = ex.Message
        End Try
    End Sub


    ''' <summary>
    ''' Refills the SMTP domain combo box from the Domains table while keeping the current choice
    ''' when it still exists.
    ''' </summary>
    Public Sub Populate_DomainEntryList()
        If isConn_Str_Initialized Then
            Dim oldItem As String = SMTPDomainEntry.Text
            SMTPDomainEntry.Items.Clear()

            Using sqlconnect As New SQLiteConnection(Conn_Str)
                Try
                    sqlconnect.Open()

                    Using sqlCommand As SQLiteCommand = sqlconnect.CreateCommand
                        sqlCommand.CommandText = "SELECT distinct Domain from Domains order by Domain asc"

                        SMTPDomainEntry.Items.Clear()

                        Using dataReader As SQLiteDataReader = sqlCommand.ExecuteReader()
                            While dataReader.Read()
                                SMTPDomainEntry.Items.Add(Trim(dataReader(0)))
                            End While
                        End Using
                        If SMTPDomainEntry.Items.Count > 0 Then
                            ' When the old value is still present it is restored, and the settings
                            ' are marked saved, with save, revert and apply disabled. Otherwise
                            ' the first domain is chosen, and those button states are left alone.
                            If SMTPDomainEntry.Items.Contains(oldItem) Then
                                SMTPDomainEntry.Text = oldItem
                                SaveSettings.Enabled = False
                                RevertSettings.Enabled = False
                                ApplyButton.Enabled = False
                                SettingsSaved = True
                            Else
                                SMTPDomainEntry.Text = SMTPDomainEntry.Items(0)
                                oldItem = SMTPDomainEntry.Text
                            End If
                        End If
                    End Using
                Catch ex As SQLite.SQLiteException
                    StatusLabel.Text = "SQL connection failed"
                End Try
            End Using
        End If
    End Sub


    ''' <summary>
    ''' Checks every port against SocketUsed before anything is stored. A port already held by
    ''' another process aborts the save and names the holder.
    ''' </summary>
    Private Sub SaveSettings_Click(sender As Object, e As EventArgs) Handles SaveSettings.Click
        Dim ParsedPort As Integer = 0

        Dim UsedBy As String = ""

        If SMTPListenPortsList.Items.Count > 0 Then
            If SMTPListenPortsList.Items.Count = 1 Then
                SMTPPorts = SMTPListenPortsList.Items(0)
                UsedBy = SocketUsed("TCP", "0.0.0.0", SMTPPorts, "BeltaraSMTP")
                If UsedBy <> "" Then
                    StatusLabel.Text = "Selected SMTP port " & SMTPPorts & " is being used by " & UsedBy & ". Choose another port."
                    Exit Sub
                End If
            Else
                SMTPPorts = ""
                ' Free ports are joined with ";", so a list holding 25 and 587 gives "25;587". On
                ' the first busy port the save stops, and SMTPPorts keeps only the ports joined
                ' before it.
                For Each item In SMTPListenPortsList.Items
                    UsedBy = SocketUsed("TCP", "0.0.0.0", item, "BeltaraSMTP")
                    If UsedBy <> "" Then
                        StatusLabel.Text = "Selected SMTP port " & item & " is being used by " & UsedBy & ". Choose another port."
                        Exit Sub
                    Else
                        If SMTPPorts = "" Then
                            SMTPPorts = item
                        Else
                            SMTPPorts = SMTPPorts & ";" & item
                        End If

                    End If
                Next
            End If
        End If

        ' Non-numeric text makes CInt throw. The catch then writes ParsedPort, still 0, back into
        ' the box, and the range check below turns 0 into 110. For example, "abc" ends as port
        ' 110.
        Try
            POP3Port = CInt(POP3PortEntry.Text)
            Int16.TryParse(POP3Port, Globalization.NumberStyles.Integer, Nothing, ParsedPort)
        Catch
            POP3PortEntry.Text = ParsedPort
            POP3Port = CInt(POP3PortEntry.Text)
        End Try
        ' Ports of 0 or less and of 65535 or more fall back to 110.
        If (POP3Port <= 0) Or (POP3Port >= 65535) Then
            POP3Port = 110
            POP3PortEntry.Text = POP3Port
        End If

        UsedBy = SocketUsed("TCP", "0.0.0.0", POP3Port, "BeltaraSMTP")
        If UsedBy <> "" Then
            StatusLabel.Text = "Selected POP3 port " & POP3Port & " is being used by " & UsedBy & ". Choose another port."
            Exit Sub
        End If

        'Validates entry for SMTP Domain
        If AlphaEx.Match(SMTPDomainEntry.Text).Success AndAlso (Not Resolves(SMTPDomainEntry.Text) Or Not (Resolve(SMTPDomainEntry.Text) = PreferredIP)) Then
            SMTPDomainEntry.Text = Dns.GetHostEntry(PreferredIP).HostName
        End If
        SMTPDomain = SMTPDomainEntry.Text

        DiscoveryMode = DiscoveryEnabled.Checked
        DiscoveryEnds = DiscoveryEndsEntry.Value
        TLSEnabled = TLSEnabledCheck.Checked

        ' A blank domain blocks the save. The fields assigned above keep their new values either
        ' way.
        If SMTPDomainEntry.Text.Trim() <> "" Then
            StatusLabel.Text = "Saving configuration..."

            Dim SettingsResult As Boolean = SaveSettingsSub()

            If SettingsResult = True Then
                StatusLabel.Text = "New setting(s) saved."
                SettingsSaved = True
                RevertSettings.Enabled = False
                SaveSettings.Enabled = False
                ' Apply is enabled only when the saved changes need a service restart.
                If RestartRequired = True Then ApplyButton.Enabled = True
            Else
                StatusLabel.Text = "Settings could not be saved..."
            End If
        Else
            StatusLabel.Text = "Can not save changes; enter minimum valid configuration"
        End If
    End Sub


    ''' <summary>
    ''' True only when a DNS lookup of the input succeeds. Any exception, including an unknown host
    ''' or empty input, yields False.
    ''' </summary>
    Public Shared Function Resolves(ByVal input As String) As Boolean
        Try
            Dns.GetHostEntry(input)
        Catch
            Return False
        End Try
        Return True
    End Function

    Private Sub ResetCountersButton_Click(sender As Object, e As EventArgs) Handles ResetCountersButton.Click
        GetCounters(True)
    End Sub

    Private Sub RefreshCounters_Click(sender As Object, e As EventArgs) Handles RefreshCounters.Click
        GetCounters(False)
    End Sub

    Private Sub CopyButton_Click(sender As Object, e As EventArgs) Handles CopyButton.Click
        CopyListViewToClipboard(CounterList)
    End Sub

    ''' <summary>
    ''' Builds tab-separated text: one header row of column titles, then one line per item. Every
    ''' cell, the last in a row included, is followed by a tab. The list must have at least as many
    ''' sub-items per row as it has columns, or SubItems(c) throws. An empty list copies only the
    ''' header row.
    ''' </summary>
    Sub CopyListViewToClipboard(lv As ListView)
        Dim builder As New System.Text.StringBuilder
        '-- Put the column titles into the string
        For i As Integer = 0 To lv.Columns.Count - 1
            builder.Append(lv.Columns(i).Text)
            builder.Append(vbTab)
        Next
        builder.Append(vbNewLine)
        '-- Add every row to the string
        For r As Integer = 0 To lv.Items.Count - 1
            '-- For every column
            For c As Integer = 0 To lv.Columns.Count - 1
                builder.Append(lv.Items(r).SubItems(c).Text)
                builder.Append(vbTab)
            Next
            builder.Append(vbNewLine)
        Next
        '-- Put the string in the clipboard
        Clipboard.SetText(builder.ToString())
    End Sub
#End Region
End Class
