' Applies the form's settings and handles the DNS blacklist editor, mailbox copy and paste,
' starting and stopping the service, and finding which process owns a listening socket. Apply
' reads the SMTP port list and POP3 port, corrects the SMTP domain, replaces the netsh firewall
' rules, and then calls ApplyChanges. The blacklist, proxy and check-box handlers don't apply
' anything themselves. They mark the settings unsaved through SettingsSaved, the Save and Revert
' buttons and StatusLabel. Paste only works after Copy has filled CopiedMailboxes.
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Data.SQLite

Partial Public Class MailManager
    Inherits System.Windows.Forms.Form

    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click

        ' The old port is kept because POP3Port is overwritten below, and in XP mode the old
        ' firewall opening is deleted by this port number.
        Dim OldPOP3Port As Int32 = POP3Port
        Dim ParsedPort As Int32 = 0

        ' The ports are joined with semicolons in list order, so 25 and 587 give "25;587". An
        ' empty list leaves SMTPPorts at its previous value.
        If SMTPListenPortsList.Items.Count > 0 Then
            If SMTPListenPortsList.Items.Count = 1 Then
                SMTPPorts = SMTPListenPortsList.Items(0)
            Else
                SMTPPorts = ""
                For Each i In SMTPListenPortsList.Items
                    If SMTPPorts = "" Then
                        SMTPPorts = i
                    Else
                        SMTPPorts = SMTPPorts & ";" & i
                    End If
                Next
            End If
        End If

        Try
            ' Non-numeric text throws here and the Catch runs with ParsedPort still 0. The range
            ' check below then turns that 0 into 110.
            POP3Port = POP3PortEntry.Text
            Int16.TryParse(POP3Port, Globalization.NumberStyles.Integer, Nothing, ParsedPort)
        Catch
            POP3PortEntry.Text = ParsedPort
            POP3Port = POP3PortEntry.Text
        End Try

        ' Anything outside 1 to 65534 falls back to 110. For example, "70000" becomes 110, and so
        ' does the 0 left by a failed parse.
        If POP3Port <= 0 Or POP3Port >= 65535 Then
            POP3Port = 110
            POP3PortEntry.Text = POP3Port
        End If

        ' The entry is replaced by the reverse-lookup host name of PreferredIP when AlphaEx
        ' doesn't match, when Resolve gives an address other than PreferredIP, or when Resolves
        ' returns False. Because Or doesn't short-circuit, both lookups run even when the pattern
        ' already fails.
        If Not AlphaEx.Match(SMTPDomainEntry.Text).Success Or Resolve(SMTPDomainEntry.Text) <> PreferredIP Or Resolves(SMTPDomainEntry.Text) = False Then
            SMTPDomainEntry.Text = Dns.GetHostEntry(PreferredIP).HostName
        End If
        SMTPDomain = SMTPDomainEntry.Text


        ' The named rule is deleted before it is added again, so repeated Applies don't pile up
        ' rules with the same name. Shell waits for each netsh call, and any failure is ignored so
        ' that Apply carries on.
        Try
            If XPMode Then
                Shell("netsh firewall delete portopening protocol=TCP port=" & OldPOP3Port, AppWinStyle.Hide, True)
            Else
                Shell("netsh advfirewall firewall delete rule name=""TekSMTP (POP3)""", AppWinStyle.Hide, True)
            End If
        Catch
        End Try

        Try
            If XPMode Then
                Shell("netsh firewall add portopening name=""TekSMTP (POP3)"" protocol=TCP port=" & POP3Port & " mode=enable", AppWinStyle.Hide, True)
            Else
                Shell("netsh advfirewall firewall add rule name=""TekSMTP (POP3)"" dir=in action=allow protocol=TCP localport=" & POP3Port, AppWinStyle.Hide, True)
            End If
        Catch
        End Try

        ' The firewall port list is built in reverse list order. For example, items 25, 587 and
        ' 2525 give "2525,587,25". An empty list leaves the SMTP rule as it is, like SMTPPorts.
        If SMTPListenPortsList.Items.Count > 0 Then
            Dim enumeratedPorts As String = SMTPListenPortsList.Items(0)
            For i As Int32 = 1 To SMTPListenPortsList.Items.Count - 1
                enumeratedPorts = SMTPListenPortsList.Items(i) & "," & enumeratedPorts
            Next

            ' The older "netsh firewall" syntax takes one port a call.
            Try
                ' In XP mode the deletes use the ports now in the list, not the ports that were
                ' open before this Apply.
                If XPMode Then
                    For Each ListenPort As String In enumeratedPorts.Split(","c)
                        Shell("netsh firewall delete portopening protocol=TCP port=" & ListenPort, AppWinStyle.Hide, True)
                    Next
                Else
                    Shell("netsh advfirewall firewall delete rule name=""TekSMTP (SMTP)""", AppWinStyle.Hide, True)
                End If
            Catch
            End Try

            Try
                If XPMode Then
                    For Each ListenPort As String In enumeratedPorts.Split(","c)
                        Shell("netsh firewall add portopening name=""TekSMTP (SMTP)"" protocol=TCP port=" & ListenPort & " mode=enable", AppWinStyle.Hide, True)
                    Next
                Else
                    Shell("netsh advfirewall firewall add rule name=""TekSMTP (SMTP)"" dir=in action=allow protocol=TCP localport=" & enumeratedPorts, AppWinStyle.Hide, True)
                End If
            Catch
            End Try
        End If

        ' These values are stored before ApplyChanges is called below.
        DiscoveryMode = DiscoveryEnabled.Checked
        DiscoveryEnds = DiscoveryEndsEntry.Value
        TLSEnabled = TLSEnabledCheck.Checked

        If SMTPDomainEntry.Text.Trim <> "" Then
            StatusLabel.Text = "Applying changes, please wait..."
            If ApplyChanges(True, False) Then
                Me.Text = "TekSMTP " & My.Application.Info.Version.ToString.Substring(0, 3) & " - [" & SMTPDomain & "]"
                MyNewNTForm.settext("TekSMTP " & My.Application.Info.Version.ToString.Substring(0, 3) & " - [" & SMTPDomain & "]")
                StatusLabel.Text = "New setting(s) applied."
            End If
        Else
            StatusLabel.Text = "Can not apply changes; enter minimum configuration"
        End If
        ApplyButton.Enabled = False

    End Sub

    ''' <summary>
    ''' The blacklist name box shows a grey placeholder. Focus clears it, and the check is trimmed
    ''' and ignores case, so typing the placeholder text itself also counts as empty.
    ''' </summary>
    Private Sub BLName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BLName.GotFocus

        If BLName.Text.Trim.ToLowerInvariant = "enter black list name" Then
            BLName.Text = ""
            BLName.ForeColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' When the box loses focus with only blanks, the grey placeholder comes back.
    ''' </summary>
    Private Sub BLName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BLName.LostFocus

        If BLName.Text.Trim = "" Then
            BLName.Text = "Enter black list name"
            BLName.ForeColor = Color.Silver
        End If

    End Sub

    ''' <summary>
    ''' Any text other than the placeholder is shown in black, including text that was pasted or set
    ''' from code.
    ''' </summary>
    Private Sub BLName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BLName.TextChanged

        If BLName.Text.Trim.ToLowerInvariant <> "enter black list name" Then
            BLName.ForeColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' The suffix box follows the same placeholder pattern as the name box, with its own
    ''' placeholder text.
    ''' </summary>
    Private Sub BLSuffix_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BLSuffix.GotFocus

        If BLSuffix.Text.Trim.ToLowerInvariant = "enter dns suffix" Then
            BLSuffix.Text = ""
            BLSuffix.ForeColor = Color.Black
        End If

    End Sub

    Private Sub BLSuffix_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles BLSuffix.LostFocus

        If BLSuffix.Text.Trim = "" Then
            BLSuffix.Text = "Enter DNS suffix"
            BLSuffix.ForeColor = Color.Silver
        End If

    End Sub

    Private Sub BLSuffix_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BLSuffix.TextChanged

        If BLSuffix.Text.Trim.ToLowerInvariant <> "enter dns suffix" Then
            BLSuffix.ForeColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' Both fields are trimmed in place first. Then both must be non-blank, must not be their
    ''' placeholders, and the suffix must match AlphaEx. BLDirect is taken as it is. Items are keyed
    ''' by name, so adding an existing name removes the old entry and appends the new one at the
    ''' end, checked.
    ''' </summary>
    Private Sub AddBL_Sub()

        BLName.Text = BLName.Text.Trim
        BLSuffix.Text = BLSuffix.Text.Trim

        If BLName.Text <> "" AndAlso BLName.Text.ToLowerInvariant <> "enter black list name" AndAlso BLSuffix.Text <> "" AndAlso BLSuffix.Text.ToLowerInvariant <> "enter dns suffix" AndAlso AlphaEx.IsMatch(BLSuffix.Text) Then
            Dim NewDNSBL As New ListViewItem
            NewDNSBL.Name = BLName.Text
            NewDNSBL.Text = BLName.Text
            NewDNSBL.SubItems.Add(BLSuffix.Text)
            NewDNSBL.SubItems.Add(BLDirect.Text)
            NewDNSBL.Checked = True
            If DNSBLList.Items.ContainsKey(NewDNSBL.Name) Then DNSBLList.Items.RemoveByKey(NewDNSBL.Name)
            DNSBLList.Items.Add(NewDNSBL)
            SaveSettings.Enabled = True
            RevertSettings.Enabled = True
            SettingsSaved = False
            StatusLabel.Text = "Click Apply or Save to make settings change active"
        Else
            StatusLabel.Text = "Enter all needed information"
        End If

    End Sub

    Private Sub AddBL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddBL.Click

        AddBL_Sub()

    End Sub

    ''' <summary>
    ''' One handler serves all three editor boxes, so pressing Enter in any of them adds the entry.
    ''' </summary>
    Private Sub BLName_Add_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BLDirect.KeyDown, BLSuffix.KeyDown, BLName.KeyDown

        If e.KeyCode = Windows.Forms.Keys.Return Then AddBL_Sub()

    End Sub

    ''' <summary>
    ''' Nothing is marked unsaved when no item is selected.
    ''' </summary>
    Private Sub DeleteBL_Sub()

        If DNSBLList.SelectedItems.Count > 0 Then
            For Each i As ListViewItem In DNSBLList.SelectedItems
                DNSBLList.Items.Remove(i)
            Next
            SaveSettings.Enabled = True
            RevertSettings.Enabled = True
            SettingsSaved = False
            StatusLabel.Text = "Click Apply or Save to make settings change active"
        End If

    End Sub

    ''' <summary>
    ''' Ctrl+A inverts each item's selection rather than selecting all. With 2 of 5 items selected,
    ''' the other 3 become selected and the 2 are deselected.
    ''' </summary>
    Private Sub DNSBLList_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DNSBLList.KeyDown

        If e.KeyCode = Windows.Forms.Keys.Delete Then
            DeleteBL_Sub()
        ElseIf e.Control AndAlso e.KeyCode = Windows.Forms.Keys.A Then
            For Each i As ListViewItem In DNSBLList.Items
                i.Selected = Not (i.Selected)
            Next
        End If

    End Sub

    Private Sub DeleteBL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBL.Click

        DeleteBL_Sub()

    End Sub

    ''' <summary>
    ''' Fills the editor fields from the first selected item, using its name, suffix and BLDirect
    ''' columns.
    ''' </summary>
    Private Sub DNSBLList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DNSBLList.Click

        ' The sub-item indexes 1 and 2 match the order in which AddBL_Sub adds the suffix and
        ' BLDirect.
        If DNSBLList.SelectedItems.Count <> 0 Then
            BLName.Text = DNSBLList.SelectedItems.Item(0).Text
            BLSuffix.Text = DNSBLList.SelectedItems.Item(0).SubItems(1).Text
            BLDirect.Text = DNSBLList.SelectedItems.Item(0).SubItems(2).Text
        End If

    End Sub

    ''' <summary>
    ''' Every check or uncheck, including ones made from code, marks the settings unsaved.
    ''' </summary>
    Private Sub DNSBLList_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles DNSBLList.ItemChecked

        SaveSettings.Enabled = True
        RevertSettings.Enabled = True
        SettingsSaved = False
        StatusLabel.Text = "Click Apply or Save to make settings change active"

    End Sub

    Private Sub RefreshQuarantineList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshQuarantineList.Click

        PopulateQuarantineList()

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click, AboutButton.Click

        AboutBox.Visible = True

    End Sub

    ''' <summary>
    ''' Each Copy replaces the previous contents. Entries are keyed by the item's Name, the full
    ''' mailbox name, and hold the Mailbox returned by getmailbox.
    ''' </summary>
    Private Sub CopyAttributes()

        CopiedMailboxes.Clear()
        For Each i As ListViewItem In UserList.SelectedItems
            Dim _MailBox As String = i.Name
            CopiedMailboxes.Add(_MailBox, getmailbox(_MailBox))
        Next

    End Sub

    ''' <summary>
    ''' Paste is enabled only once a copy has been taken from a non-empty selection.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click

        If UserList.SelectedItems.Count <> 0 Then
            CopyAttributes()
            PasteToolStripMenuItem.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Each copied mailbox is written into SelectedDomain under its original local part. Nothing
    ''' happens without copied entries or an initialised connection string. The user list is
    ''' reloaded afterwards so that the pasted rows show.
    ''' </summary>
    Private Sub PasteActions()

        Dim PasteCount As Int32 = 0
        Dim CopyMailbox As Mailbox

        If CopiedMailboxes.Count > 0 AndAlso isConn_Str_Initialized Then
            Using _SQLLite_Connection As New SQLiteConnection(Conn_Str)
                _SQLLite_Connection.Open()
                Using _SQLLite_Command As SQLiteCommand = _SQLLite_Connection.CreateCommand
                    Dim pasteKey As DictionaryEntry
                    For Each pasteKey In CopiedMailboxes
                        CopyMailbox = pasteKey.Value
                        ' The parameters are cleared on each pass because the insert branch adds
                        ' @Domain, which would otherwise still be there on the next row.
                        _SQLLite_Command.Parameters.Clear()
                        _SQLLite_Command.Parameters.AddWithValue("@UserName", pasteKey.Key.ToString.Split("@"c).GetValue(0) & "@" & SelectedDomain)
                        _SQLLite_Command.Parameters.AddWithValue("@Password", CopyMailbox.Password)
                        _SQLLite_Command.Parameters.AddWithValue("@FullName", CopyMailbox.FullName)
                        _SQLLite_Command.Parameters.AddWithValue("@Description", CopyMailbox.Description)
                        _SQLLite_Command.Parameters.AddWithValue("@Quota", CopyMailbox.Quota)
                        _SQLLite_Command.Parameters.AddWithValue("@Forward", CopyMailbox.Forward)
                        ' The "Yes"/"No" text fields are stored as 1 or 0. Any value other than
                        ' "Yes" gives 0.
                        _SQLLite_Command.Parameters.AddWithValue("@KeepCopy", If(CopyMailbox.KeepCopy = "Yes", 1, 0))
                        _SQLLite_Command.Parameters.AddWithValue("@Enabled", If(CopyMailbox.Enabled = "Yes", 1, 0))
                        ' If the current list already shows the name written, the row is updated.
                        ' Otherwise a new row is inserted, and only the insert needs @Domain.
                        If UserList.Items.ContainsKey(_SQLLite_Command.Parameters("@UserName").Value) Then
                            _SQLLite_Command.CommandText = "UPDATE Users Set Password = @Password,  Fullname = @FullName,  Description = @Description, Quota = @Quota, Forward = @Forward, KeepCopy = @KeepCopy, Enabled = @Enabled where UserName = @UserName"
                            _SQLLite_Command.ExecuteNonQuery()
                        Else
                            _SQLLite_Command.Parameters.AddWithValue("@Domain", SelectedDomain)
                            _SQLLite_Command.CommandText = "INSERT into Users (UserName, Domain, Password, Fullname, Description, Quota, Forward, KeepCopy, Enabled) values (@UserName, @Domain, @Password, @FullName, @Description, @Quota, @Forward, @KeepCopy, @Enabled)"
                            _SQLLite_Command.ExecuteNonQuery()
                        End If
                    Next
                End Using
            End Using
            Update_UserList()
        End If

    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click

        PasteActions()

    End Sub

    ''' <summary>
    ''' Only the exact status "Started" stops the service. Any other status starts it and sets the
    ''' status to "Starting". The controls are disabled, and the current status text is saved in
    ''' OldMessage.
    ''' </summary>
    Private Sub ThreadControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThreadControl.Click

        If ServiceInstalled Then
            Try
                If ServiceStatus = "Started" Then
                    ServiceController.Stop()
                Else
                    ServiceController.Start()
                    ServiceStatus = "Starting"
                    ApplyButton.Enabled = False
                End If
                ThreadControl.Enabled = False
                MyNewNTForm.ServiceControl.Enabled = False
                ServiceToolStripMenuItem.Enabled = False
                OldMessage = StatusLabel.Text
            Catch ex As Exception
                ' When Start or Stop throws, WMI is searched for the service with the fixed name
                ' below. Its lower-case state is shown if found, and the exception message
                ' otherwise.
                Dim errMsg As String = ""
                Using _Management_Class As New System.Management.ManagementClass("Win32_Service")
                    For Each _ManagementService As System.Management.ManagementObject In _Management_Class.GetInstances
                        If _ManagementService.GetPropertyValue("Name").ToString = "BeltaraSMTP" Then
                            errMsg = "TekSMTP Service is " & _ManagementService.GetPropertyValue("State").ToString.ToLowerInvariant
                            Exit For
                        End If
                    Next
                End Using
                If errMsg <> "" Then
                    StatusLabel.Text = errMsg
                Else
                    StatusLabel.Text = ex.Message
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' The proxy entry is enabled exactly when the box is checked, and any toggle marks the
    ''' settings unsaved.
    ''' </summary>
    Private Sub Proxy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Proxy.CheckedChanged

        If Proxy.Checked Then
            SMTPProxyEntry.Enabled = True
        Else
            SMTPProxyEntry.Enabled = False
        End If
        SaveSettings.Enabled = True
        RevertSettings.Enabled = True
        SettingsSaved = False
        StatusLabel.Text = "Click Apply or Save to make settings change active"

    End Sub

    ''' <summary>
    ''' Runs "netstat -ano" and builds a table of listening endpoints, each mapped to its owner's
    ''' window title or, when that is blank, its process name. The table is keyed
    ''' "address:port:PROTO" and, for non-wildcard addresses, also "port:PROTO". Endpoints owned by
    ''' the name in Service are left out.
    ''' </summary>
    Private Function SocketUsed(ByVal Protocol As String, ByVal IPAddr As String, ByVal Port As String, ByVal Service As String) As String

        Dim Listener As String = ""

        Dim SocketList As New Hashtable
        Dim Listening As New Hashtable
        Dim ProcessNames As New Hashtable

        Dim ProcessList As Process() = Process.GetProcesses
        Dim InfoCapture As New ProcessStartInfo With {.CreateNoWindow = True, .WindowStyle = ProcessWindowStyle.Hidden, .UseShellExecute = False, .RedirectStandardOutput = True, .FileName = "netstat", .Arguments = "-ano"}

        For Each ProcInfo As Process In ProcessList
            ProcessNames.Add(ProcInfo.Id.ToString, If(ProcInfo.MainWindowTitle = "", ProcInfo.ProcessName, ProcInfo.MainWindowTitle))
        Next

        Dim ShellCapture As Process = Process.Start(InfoCapture)
        Try
            Using NetStatStream As StreamReader = ShellCapture.StandardOutput
                ' The three lines before the column header are skipped. The header row itself gets
                ' through the filters below, since its fourth column is not LISTENING and its
                ' third is not "*:*".
                For k As Int32 = 0 To 2
                    NetStatStream.ReadLine()
                Next
                While Not NetStatStream.EndOfStream
                    Try
                        Dim SocketLine As String = NetStatStream.ReadLine.Trim
                        ' Runs of spaces are reduced to one so that Split gives fixed columns. TCP
                        ' lines give protocol, local, foreign, state and PID. UDP lines have
                        ' foreign "*:*" and no state, so their PID sits in column 3.
                        Do While SocketLine.Contains("  ")
                            SocketLine = SocketLine.Replace("  ", " ")
                        Loop
                        Dim Columns As String() = SocketLine.Split(" "c)
                        If Columns.Length > 1 Then
                            Dim LocalEndPoint As String = Columns(1).Trim
                            Dim State As String = Columns(3).Trim
                            Dim NoStateColumn As Boolean = Columns(2).Trim = "*:*"
                            ' Bracketed IPv6 endpoints are skipped, which also keeps their colons
                            ' from breaking the address and port split.
                            If Not LocalEndPoint.Contains("[") Then
                                If State = "LISTENING" OrElse NoStateColumn Then
                                    Dim SocketProtocol As String = Columns(0).ToUpper.Trim
                                    Dim LocalAddress As String = LocalEndPoint.Split(":"c).GetValue(0)
                                    Dim LocalPort As String = LocalEndPoint.Split(":"c).GetValue(1)
                                    Dim OwnerPID As String = If(NoStateColumn, Columns(3).Trim, Columns(4).Trim)
                                    ' The first owner seen for a key is kept. Later duplicates are
                                    ' ignored rather than making Hashtable.Add throw.
                                    If Not SocketList.ContainsKey(LocalEndPoint & ":" & SocketProtocol) AndAlso ProcessNames(OwnerPID) <> Service Then
                                        SocketList.Add(LocalEndPoint & ":" & SocketProtocol, If(ProcessNames.ContainsKey(OwnerPID), ProcessNames(OwnerPID), "Unknown"))
                                    End If
                                    If LocalAddress <> "0.0.0.0" AndAlso Not SocketList.ContainsKey(LocalPort & ":" & SocketProtocol) AndAlso ProcessNames(OwnerPID) <> Service Then
                                        SocketList.Add(LocalPort & ":" & SocketProtocol, If(ProcessNames.ContainsKey(OwnerPID), ProcessNames(OwnerPID), "Unknown"))
                                    End If
                                End If
                            End If
                        End If
                    Catch
                    End Try
                End While
            End Using
            ShellCapture.WaitForExit()
        Catch
        End Try
        ShellCapture.Dispose()

        If SocketList.ContainsKey(IPAddr & ":" & Port & ":" & Protocol) Then
            Listener = SocketList.Item(IPAddr & ":" & Port & ":" & Protocol)
        ElseIf SocketList.ContainsKey("0.0.0.0" & ":" & Port & ":" & Protocol) Then
            Listener = SocketList.Item("0.0.0.0" & ":" & Port & ":" & Protocol)
        End If

        If IPAddr = "0.0.0.0" AndAlso Listener = "" Then
            Listener = SocketList.Item(Port & ":" & Protocol)
        End If

        Return Listener

    End Function

End Class
