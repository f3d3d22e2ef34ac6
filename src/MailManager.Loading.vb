' Runs the main form's start-up sequence, then refills the settings controls and listens for UDP
' status messages. The load handler works in a fixed order: it starts the loopback UDP listener,
' makes sure the database and its tables exist, and reads the settings. It then adds the SMTP
' domain to the database, shows the settings, and writes firewall rules from the SMTP port list
' that ShowSettings fills. After that it checks the registration file, reads the service state
' through WMI and selects the first domain and user. ShowSettings is shared with the Revert
' button, and ListenUDP runs on a background thread until its stop flag is set.
Imports System.Net
Imports System.Data.SQLite
Imports System.Text.RegularExpressions
Imports System.ServiceProcess
Imports System.Data.Common
Imports Microsoft.Win32
Imports System.Management
Imports System.Threading
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Security.Cryptography

Partial Public Class MailManager
    Inherits System.Windows.Forms.Form

#Region " APP Loading "

    ''' <summary>
    ''' Steps that depend on earlier results are ordered: settings before the domain check,
    ''' ShowSettings before the firewall rules, the service lookup before the timer start.
    ''' StartCompleted is set only at the very end.
    ''' </summary>
    Public Sub MailManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ==========================================================
        ' ======== Check if an instance already exists  ============
        ' ==========================================================
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
            MsgBox("Another administrative session detected for TekSMTP Manager." & vbCrLf & "Closing application.", , "TekSMTP Manager")
            Application.Exit()
            Exit Sub
        End If

        Try
            ' The "koi" file beside the executable is only marked hidden when present; any
            ' file-system error is ignored so start-up continues.
            If IO.File.Exists(My.Application.Info.DirectoryPath & "\koi") Then
                IO.File.SetAttributes(My.Application.Info.DirectoryPath & "\koi", IO.FileAttributes.Hidden)
            End If
        Catch
        End Try

        ' ==========================================================
        ' ======== Initializing Globals ============================
        ' ==========================================================
        GetIPList()
        FormHandle = Me
        ' Port 0 on the loopback address lets the OS choose a free local port, so no fixed port
        ' can clash; ListenUDP reads from this client on its own background thread.
        udplistener = New Sockets.UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
        UDPListenerThread = New Thread(AddressOf ListenUDP) With {.IsBackground = True}
        UDPListenerThread.Start()

        ' ==========================================================
        ' ======== Showing Splash Screen ===========================
        ' ==========================================================
        SplashScreen.PerformProgress()
        SplashScreen.DisplayProgress("Checking TekSMTP Database...")

        ' ==========================================================
        ' ======== Adding items to the system menu ==================
        ' ==========================================================
        sysMenuHandle = GetSystemMenu(Me.Handle, False)
        ' Separator, service item and About are inserted at positions 5, 6 and 7. Position 6 is
        ' the slot the service-state code below deletes and re-inserts to switch between Start and
        ' Stop text.
        InsertMenu(sysMenuHandle, 5, MF_SEPARATOR Or MF_BYPOSITION, 0, "")
        InsertMenu(sysMenuHandle, 6, MF_BYPOSITION, IDM_Service, "S&tart Service")
        InsertMenu(sysMenuHandle, 7, MF_BYPOSITION, IDM_About, "About")

        ' ==========================================================
        ' ======== Checking TekSMTP Database =======================
        ' ==========================================================
        If IO.File.Exists(My.Application.Info.DirectoryPath & "\BeltaraSMTP.db3") = False Then
            Try
                Using sqlConn As New SQLiteConnection(Conn_Str)
                    sqlConn.Open()
                End Using
                If CreateTables("All") = True Then
                    isConn_Str_Initialized = True
                Else
                    isConn_Str_Initialized = False
                End If
            Catch
            End Try
        End If

        CheckTables()

        SplashScreen.PerformProgress()
        SplashScreen.DisplayProgress("Initiating DNS client...")

        ' ==========================================================
        ' ======== Initiating DNS Client  ==========================
        ' ==========================================================
        Dim cont As Boolean = False
        ' Binds the DNS client to the first UDP port from 1015 upward that is free, so for example
        ' 1015 and 1016 in use gives 1017.
        Dim port As Integer = 1015
        While cont = False
            Try
                DNSClient = New System.Net.Sockets.UdpClient(port)
                cont = True
            Catch
                port += 1
            End Try
        End While

        ' ==========================================================
        ' ======== Bring front the form ============================
        ' ==========================================================
        MyNewNTForm.Activate()

        ' ==========================================================
        ' ======== Initiating basic form properties ================
        ' ==========================================================
        SplashScreen.PerformProgress()
        SplashScreen.DisplayProgress("Initiating form controls...")

        ListViewHelper.EnableDoubleBuffer(DomainList)
        ListViewHelper.EnableDoubleBuffer(UserList)
        ListViewHelper.EnableDoubleBuffer(DNSBLList)
        ListViewHelper.EnableDoubleBuffer(CounterList)
        ListViewHelper.EnableDoubleBuffer(Logs)
        ListViewHelper.EnableDoubleBuffer(QuarantineList)

        ' The two dictionaries map both ways between level names and their numeric strings.
        ' ShowSettings turns the stored Logging value into a name with ReverseLoggingLevels, for
        ' example Logging 2 gives "Sessions".
        LoggingLevels.Add("None", "0")
        LoggingLevels.Add("Errors", "1")
        LoggingLevels.Add("Sessions", "2")
        LoggingLevels.Add("Debug", "3")

        ReverseLoggingLevels.Add("0", "None")
        ReverseLoggingLevels.Add("1", "Errors")
        ReverseLoggingLevels.Add("2", "Sessions")
        ReverseLoggingLevels.Add("3", "Debug")

        StartupMode.Text = "Automatic"
        BLDirect.Text = "No"

        SplashScreen.PerformProgress()
        SplashScreen.DisplayProgress("Reading settings...")

        ' ==========================================================
        ' ======== Creating Mail Directories =======================
        ' ==========================================================
        Try
            If IO.Directory.Exists(MailBoxDirectory) = False Then
                System.IO.Directory.CreateDirectory(MailBoxDirectory)
            End If
        Catch
        End Try
        Try
            If IO.Directory.Exists(MailQueDirectory) = False Then
                System.IO.Directory.CreateDirectory(MailQueDirectory)
            End If
        Catch
        End Try

        ' ==========================================================
        ' ======== Creating Logs Directories =======================
        ' ==========================================================
        Try
            If IO.Directory.Exists(My.Application.Info.DirectoryPath & "\Logs") = False Then
                System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\Logs")
            End If
        Catch
        End Try

        ' ==========================================================
        ' ======== Populating DNSBL lists ==========================
        ' ==========================================================
        PopulateDNSBLList()

        ' ==========================================================
        ' ======== Removing Quarantine Tab for Freeware Version ====
        ' ==========================================================
        MyQuarantineTab = MainTab.TabPages(3)
        If Freeware = True Then
            MainTab.TabPages.Remove(MainTab.TabPages(3))
        End If

        ' ==========================================================
        ' ======== Disabling XP Mode on newer OS Versions ==========
        ' ==========================================================
        If Environment.OSVersion.Version.Major > 5 Then
            XPMode = False
        End If

        ' ==========================================================
        ' ======== Reading settings ================================
        ' ==========================================================
        Dim AreSettingsKnown As Integer = Read_Settings()


        ' ==========================================================
        ' ======== Reading event log ===============================
        ' ==========================================================
        SplashScreen.PerformProgress()
        SplashScreen.DisplayProgress("Reading event log")

        ' The event log is read on a background thread so the splash sequence is not held up.
        Dim EventLogThread As New Thread(AddressOf GetEventlog) With {.IsBackground = True}
        EventLogThread.Start()

        SplashScreen.PerformProgress()
        SplashScreen.DisplayProgress("Reading certificates")

        PopulateCertList()

        ' ==========================================================
        ' ======== Verify SMTP Domain Where Settings not known =====
        ' ==========================================================

        If AreSettingsKnown = 1 Then
            Try
                SMTPDomain = Dns.GetHostEntry(PreferredIP).HostName
            Catch
                SMTPDomain = PreferredIP
            End Try

            If SMTPDomain.Contains(".") = True Then
                If Resolve(SMTPDomain) <> PreferredIP Then
                    SMTPDomain = PreferredIP
                End If
            Else
                SMTPDomain = PreferredIP
            End If

            ' With freshly derived defaults nothing is pending yet, so the revert, apply and save
            ' buttons start disabled.
            RevertSettings.Enabled = False
            ApplyButton.Enabled = False
            SaveSettings.Enabled = False

            StatusLabel.Text = "Initialized with default values"
        End If

        ' ==========================================================
        ' ======== Deactivating Discovery Mode =====================
        ' ==========================================================
        If isConn_Str_Initialized = True AndAlso DiscoveryMode = True Then
            Using sqlConn As New SQLiteConnection(Conn_Str)
                sqlConn.Open()
                Using sqlCmd As SQLiteCommand = sqlConn.CreateCommand

                    sqlCmd.CommandText = "Select Count(*) From Users where [Password] = ''"
                    If sqlCmd.ExecuteScalar = 0 Then
                        DiscoveryMode = False
                    End If
                End Using
            End Using
        End If

        ' ==========================================================
        ' ======== Normalizing SMTP Domain =========================
        ' ==========================================================
        If SMTPDomain <> "" Then
            ' Lower-casing and trimming here means the Contains test and the database insert below
            ' both see the same normalized name.
            SMTPDomain = SMTPDomain.ToLowerInvariant.Trim
        End If

        ' ==========================================================
        ' ======== Adding new Domain to Database ===================
        ' ==========================================================
        Populate_DomainEntryList()

        ' The domain is added only if it is not already in the entry list and a database is
        ' available. The SELECT guards against a row that exists in the table even when the list
        ' lacks it.
        If SMTPDomain <> "" AndAlso SMTPDomainEntry.Items.Contains(SMTPDomain) = False AndAlso isConn_Str_Initialized = True Then
            Using sqlConn As New SQLiteConnection(Conn_Str)
                Using sqlCmd As SQLiteCommand = sqlConn.CreateCommand
                    Using sqlCmd2 As SQLiteCommand = sqlConn.CreateCommand
                        Dim Value_Ex As Boolean = False

                        sqlCmd.CommandText = "SELECT DISTINCT Count(*) " & _
                                            "from Domains " & _
                                            "where Domain=@Domain"
                        ' Quotes and semicolons are stripped from the value in both commands, so
                        ' the existence check and the insert use identical text.
                        sqlCmd.Parameters.AddWithValue("@Domain", SMTPDomain.Replace("'", "").Replace(";", ""))

                        sqlCmd2.CommandText = "INSERT into Domains (Domain, Enabled) values (@Domain, 1)"
                        sqlCmd2.Parameters.AddWithValue("@Domain", SMTPDomain.Replace("'", "").Replace(";", ""))

                        Try
                            sqlConn.Open()
                            If sqlCmd.ExecuteScalar > 0 Then
                                Value_Ex = True
                            End If
                            If Value_Ex = False Then
                                sqlCmd2.ExecuteReader()
                            End If
                        Catch ex As SQLiteException
                            StatusLabel.Text = ex.Message.Replace(vbCrLf, " : ")
                        Finally
                            ' The Finally branch runs whenever no existing row was found,
                            ' including when the insert threw. It selects the new domain and
                            ' reloads both the domain list and the entry list.
                            If Value_Ex = False Then
                                SelectedDomain = SMTPDomain
                                Update_DomainList()
                                Populate_DomainEntryList()
                            End If
                        End Try
                    End Using
                End Using
            End Using
        End If

        ' ShowSettings must run before the firewall section because it fills SMTPListenPortsList,
        ' which is the source of the SMTP ports opened there.
        ShowSettings()

        ' ==========================================================
        ' ======== Setting firewall rules ==========================
        ' ==========================================================

        SplashScreen.PerformProgress()
        SplashScreen.DisplayProgress("Setting firewall...")

        ' The old rule is deleted before a new one is added, so repeated start-ups do not pile up
        ' duplicate rules. Shell waits for each netsh call, and failures are ignored.
        Try
            If XPMode = True Then
                Shell("netsh firewall delete portopening protocol=TCP port=" & POP3Port, AppWinStyle.Hide, True)
            Else
                Shell("netsh advfirewall firewall delete rule name=""" & "TekSMTP (POP3)" & """", AppWinStyle.Hide, True)
            End If
        Catch

        End Try

        Try
            If XPMode = True Then
                Shell("netsh firewall add portopening name=""" & "TekSMTP (POP3)" & """ protocol=TCP " & _
                      "port=" & POP3Port & " mode=enable", AppWinStyle.Hide, True)
            Else
                Shell("netsh advfirewall firewall add rule name=""" & "TekSMTP (POP3)" & """ dir=in " & _
                      "action=allow protocol=TCP localport=" & POP3Port, AppWinStyle.Hide, True)
            End If
        Catch

        End Try

        ' A settings value with no valid port leaves the list, and so the SMTP rule, empty.
        If SMTPListenPortsList.Items.Count > 0 Then
            Dim smtpListenPorts As String = SMTPListenPortsList.Items(0)
            ' The ports are joined in reverse order. For example, items 25, 587 and 465 give
            ' "465,587,25". This comma list is what advfirewall gets as its port value; the older
            ' "netsh firewall" syntax takes one port a call.
            For counter = 1 To SMTPListenPortsList.Items.Count - 1
                smtpListenPorts = SMTPListenPortsList.Items(counter) & "," & smtpListenPorts
            Next

            ' In XP mode the old syntax takes one port per call, so the joined list is split again
            ' and each port is deleted and then opened separately.
            Try
                If XPMode = True Then
                    For Each ListenPort As String In smtpListenPorts.Split(","c)
                        Shell("netsh firewall delete portopening protocol=TCP port=" & ListenPort, AppWinStyle.Hide, True)
                    Next
                Else
                    Shell("netsh advfirewall firewall delete rule name=""" & "TekSMTP (SMTP)" & """", AppWinStyle.Hide, True)
                End If
            Catch

            End Try

            Try
                If XPMode = True Then
                    For Each ListenPort As String In smtpListenPorts.Split(","c)
                        Shell("netsh firewall add portopening name=""" & "TekSMTP (SMTP)" & """ protocol=TCP " & _
                              "port=" & ListenPort & " mode=enable", AppWinStyle.Hide, True)
                    Next
                Else
                    Shell("netsh advfirewall firewall add rule name=""" & "TekSMTP (SMTP)" & """ dir=in " & _
                          "action=allow protocol=TCP localport=" & smtpListenPorts, AppWinStyle.Hide, True)
                End If
            Catch
            End Try
        End If


        ' ==========================================================
        ' ======== Checking Registration Key =======================
        ' ==========================================================
        If IO.File.Exists(My.Application.Info.DirectoryPath & "\Registration.Key") Then
            ' The key file is read as CRLF-separated lines. Line one is combined with the
            ' lower-cased MAC address, line two must equal the computed hash, and both must be
            ' non-empty.
            Dim mySR As New IO.StreamReader(My.Application.Info.DirectoryPath & "\Registration.Key")
            Dim marray() As String

            marray = Regex.Split(mySR.ReadToEnd, "\r\n")
            If marray.Length > 1 AndAlso marray(0) <> "" AndAlso marray(1) <> "" Then
                Dim macaddress As String = getmac()

                If macaddress <> "" Then
                    Dim RegisData As Stream = Me.GetType.Assembly.GetManifestResourceStream(Resource)
                    ' VB array bounds are inclusive, so this buffer holds Length + 1 bytes; the
                    ' ReDim below then resizes it to 4000 + Length(line one) + 19 bytes, cutting
                    ' off or zero-padding the resource data.
                    Dim RegisDataBuff(RegisData.Length) As Byte
                    RegisData.Read(RegisDataBuff, 0, RegisData.Length)
                    RegisData.Close()

                    ReDim Preserve RegisDataBuff(4000 + marray(0).Length + 18)
                    ' The last Length(line one) + 19 bytes of the buffer are overwritten with the
                    ' ASCII text of line one, "TekSMTP" and the MAC. That copy count needs the
                    ' combined string to have at least that many bytes, which holds when the MAC
                    ' string has at least 12 characters.
                    Array.Copy(Encoding.ASCII.GetBytes((marray(0) & "TekSMTP" & macaddress).ToLowerInvariant), 0, _
                               RegisDataBuff, RegisDataBuff.Length - (marray(0).Length + 19), marray(0).Length + 19)

                    ' Only an exact match between the hash of the buffer and the file's second
                    ' line clears Freeware; any other outcome leaves it unchanged.
                    If GeneratehashII(RegisDataBuff) = marray(1) Then
                        Freeware = False
                    End If
                End If
            End If
            mySR.Close()
        End If

        ' ==========================================================
        ' ======== Show Service Status =============================
        ' ==========================================================
        Try
            ' All Win32_Service instances are scanned for the service by name. The first match
            ' sets every service-related control, the tray form and system-menu slot 6 to either
            ' the running or the stopped state.
            Dim MyService As New ManagementClass("Win32_Service")
            Dim ServiceFound As Boolean = False

            For Each SVC As ManagementObject In MyService.GetInstances
                If SVC.GetPropertyValue("Name").ToString = "BeltaraSMTP" Then
                    If SVC.GetPropertyValue("State").ToString = "Running" Then
                        MyNewNTForm.makeon()

                        StatusImage.Image = StatusImageR
                        ThreadControl.Image = StopImage
                        ServiceToolStripMenuItem.Image = StopImage
                        ServiceToolStripMenuItem.Text = "S&top Service"
                        MyNewNTForm.ServiceControl.Text = "Stop Service"

                        DeleteMenu(sysMenuHandle, 6, MF_BYPOSITION)
                        InsertMenu(sysMenuHandle, 6, MF_BYPOSITION, IDM_Service, "&Stop Service")

                        StatusLabel.Text = "TekSMTP Service is started."
                        Me.Text = "TekSMTP " & My.Application.Info.Version.ToString.Substring(0, 3) & " - [" & SMTPDomain & "]"
                        MyNewNTForm.settext("TekSMTP " & My.Application.Info.Version.ToString.Substring(0, 3) & " - [" & SMTPDomain & "]")

                        ThreadControl.Enabled = True
                        MyNewNTForm.ServiceControl.Enabled = True
                        ServiceToolStripMenuItem.Enabled = True
                        ServiceStatus = "Started"
                    Else
                        MyNewNTForm.makeoff()

                        StatusImage.Image = StatusImageS
                        ThreadControl.Image = StartImage
                        ServiceToolStripMenuItem.Image = StartImage
                        ServiceToolStripMenuItem.Text = "S&tart Service"
                        MyNewNTForm.ServiceControl.Text = "Start Service"

                        DeleteMenu(sysMenuHandle, 6, MF_BYPOSITION)
                        InsertMenu(sysMenuHandle, 6, MF_BYPOSITION, IDM_Service, "S&tart Service")

                        ' The stopped message and re-enabled controls are only applied when the
                        ' previous ServiceStatus matches one of these two strings; ServiceStatus
                        ' then becomes "Stopped" either way.
                        If ServiceStatus = "Started" Or ServiceStatus = "ServiceStatus" Then
                            StatusLabel.Text = "TekSMTP Service is stopped."
                            Me.Text = "TekSMTP " & My.Application.Info.Version.ToString.Substring(0, 3) & " - [Stopped]"
                            MyNewNTForm.settext("TekSMTP " & My.Application.Info.Version.ToString.Substring(0, 3) & " - [Stopped]")

                            ThreadControl.Enabled = True
                            MyNewNTForm.ServiceControl.Enabled = True
                            ServiceToolStripMenuItem.Enabled = True
                        End If

                        ServiceStatus = "Stopped"
                    End If

                    ServiceFound = True
                    Exit For
                End If
            Next

            ' When no service matches, the tray text is set to "Service is not installed". The
            ' check after this block reads that same text to decide whether to start the timer and
            ' mark the service as installed.
            If ServiceFound = False Then
                MyNewNTForm.makeoff()
                MyNewNTForm.settext("Service is not installed")

                StartupMode.Enabled = False
                ServiceToolStripMenuItem.Enabled = False
                MyNewNTForm.ServiceControl.Enabled = False
                StatusImage.Image = StatusImageS
            End If
        Catch ex As Exception
            StatusLabel.Text = ex.Message & " (ShowServiceStatus [i])"
        End Try


        ' The tray text doubles as the installed flag here, so this test must stay in step with
        ' the text set above when no service is found.
        If MyNewNTForm.notifyIcon.Text <> "Service is not installed" Then
            Timer.Start()
            GetStartupMode()
            ServiceInstalled = True
        End If

        Me.Text = "TekSMTP " & My.Application.Info.Version.ToString.Substring(0, 3) & " - [" & SMTPDomain & "]"
        MyNewNTForm.settext("TekSMTP " & My.Application.Info.Version.ToString.Substring(0, 3) & " - [" & SMTPDomain & "]")

        ' Default settings derived at this start-up are written back once, so the next start reads
        ' them as known values.
        If AreSettingsKnown = 1 Then
            SaveSettingsSub()
        End If

        If ServiceInstalled = True Then
            ' A stopped service gets the current settings through ApplyChanges(False, False). A
            ' service in any other state only has its running images and texts refreshed, and
            ' ShowServiceStatus then runs in both cases.
            If ServiceController.Status = ServiceControllerStatus.Stopped Then
                ApplyChanges(False, False)
            Else
                MyNewNTForm.makeon()
                StatusImage.Image = StatusImageR
                ServiceToolStripMenuItem.Image = StopImage
                ServiceToolStripMenuItem.Text = "S&top Service"
                MyNewNTForm.ServiceControl.Text = "Stop Service"
            End If

            ShowServiceStatus()
        End If

        ' ==========================================================
        ' ======== Updating domain and users lists =================
        ' ==========================================================
        If isConn_Str_Initialized = True Then
            Update_DomainList()

            ' The first domain and user are preselected so the detail panes are filled. The user
            ' is shown in bold, and in red when its name is "default" in any case.
            If DomainList.Items.Count > 0 Then
                DomainList.Items.Item(0).Selected = True
                DomainList.Items.Item(0).EnsureVisible()
            End If

            Update_UserList()
            If UserList.Items.Count > 0 Then
                SelectedUser = UserList.Items.Item(0).Name
                UserList.Items.Item(0).Font = New Font(UserList.Items.Item(0).Font, FontStyle.Bold)
                If SelectedUser.ToLower = "default" Then
                    UserList.Items.Item(0).ForeColor = Color.Red
                End If
                UserDetails.Text = "User " & SelectedUser
                StatusLabel.Text = "User '" & SelectedUser & "' selected..."

                EditUserTxt.Text = SelectedUser.Split("@").GetValue(0)

                Dim user As Mailbox = getmailbox(SelectedUser)
                If Not user.Equals(Nothing) Then
                    MailboxGrid.SelectedObject = New MailboxProperty(user.Password, user.FullName, user.Description, user.Quota, user.Forward, user.KeepCopy, user.Enabled)
                End If
            End If
        End If

        GetCounters(False)
        Me.BringToFront()

        ' These resets come after every control has been filled, so changes made while loading
        ' leave nothing pending; StartCompleted is set last of all.
        RevertSettings.Enabled = False
        ApplyButton.Enabled = False
        SaveSettings.Enabled = False
        RestartRequired = False
        SettingsSaved = True
        StartCompleted = True

    End Sub

    ''' <summary>
    ''' Fills the settings controls from the settings fields, at load and when Revert is clicked.
    ''' </summary>
    Private Sub ShowSettings()
        ' ==========================================================
        ' ======== Initiating basic form properties ================
        ' ==========================================================

        LoggingLevel.Text = ReverseLoggingLevels(Logging.ToString)
        SMTPDomainEntry.Text = SMTPDomain
        AuthRequiredCheck.Checked = RequestSMTPAuthentication

        SPFCheckList.Text = [Enum].GetName(GetType(SPFCheckLevel), SPFCheck)
        ProperHELOCheckCheck.Checked = ProperHELOCheck
        RetentionDurationEntry.Value = RetentionDuration
        POP3PortEntry.Text = POP3Port
        SMTPProxyEntry.Text = SMTPProxy

        ' A SMTPDelivery of 0 selects direct delivery by DNS lookup and disables the proxy entry;
        ' any other value selects the proxy option.
        If SMTPDelivery = 0 Then
            DNSLookup.Checked = True
            SMTPProxyEntry.Enabled = False
        Else
            Proxy.Checked = True
        End If

        DiscoveryEnabled.Checked = DiscoveryMode
        DiscoveryEndsEntry.Value = DiscoveryEnds

        ' Without any server certificate a placeholder item is shown, TLS is forced off and its
        ' checkbox disabled, whatever the stored TLSEnabled value was.
        If ServerCert.Items.Count = 0 Then
            ServerCert.Items.Add("No certificate found")
            ServerCert.Text = "No certificate found"
            TLSEnabled = False
            TLSEnabledCheck.Enabled = False
        Else
            TLSEnabledCheck.Checked = TLSEnabled
        End If

        ' A value containing ";" is split, and entries that are not integers or are duplicates are
        ' skipped, for example "25;587;x;25" gives 25 and 587. A value without ";" that does not
        ' parse falls back to port 25.
        SMTPListenPortsList.Items.Clear()
        If SMTPPorts.Contains(";") Then
            Dim PortNumber As Integer
            For Each PortEntry As String In SMTPPorts.Split(";")
                If Integer.TryParse(PortEntry, PortNumber) Then
                    If Not SMTPListenPortsList.Items.Contains(PortNumber) Then
                        SMTPListenPortsList.Items.Add(PortNumber)
                    End If
                End If
            Next
        Else
            Dim SinglePort As Integer
            If Integer.TryParse(SMTPPorts, SinglePort) = False Then
                SinglePort = 25
            End If

            SMTPListenPortsList.Items.Add(SinglePort)
        End If

        ' ==========================================================
        ' ======== Enable Blacklisting Components ==================
        ' ==========================================================
        If AuthRequiredCheck.Checked = True Then
            BlacklistEPCheck.Enabled = True
            If BlacklistEPCheck.Checked = True Then
                QuarantinePeriodEntry.Enabled = True
                FailureCountEntry.Enabled = True
                FailurePeriodEntry.Enabled = True
            Else
                QuarantinePeriodEntry.Enabled = False
                FailureCountEntry.Enabled = False
                FailurePeriodEntry.Enabled = False
            End If
        Else
            BlacklistEPCheck.Enabled = False
            QuarantinePeriodEntry.Enabled = False
            FailureCountEntry.Enabled = False
            FailurePeriodEntry.Enabled = False
        End If

        BlacklistEPCheck.Checked = BlacklistEP
        QuarantinePeriodEntry.Text = QuarantinePeriod
        FailureCountEntry.Value = FailureCount
        FailurePeriodEntry.Text = FailurePeriod
    End Sub

    ''' <summary>
    ''' Restores the settings controls and the DNSBL list to the saved settings, with nothing left
    ''' pending to apply or save.
    ''' </summary>
    Private Sub RevertSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RevertSettings.Click
        ' Read_Settings reloads the stored values into the fields first, so ShowSettings then
        ' shows the saved state rather than unsaved edits.
        Read_Settings()
        ShowSettings()
        If ServiceInstalled Then GetStartupMode()
        ' The DNSBL list is emptied before it is refilled, so reverting starts from the same empty
        ' list the load handler fills.
        DNSBLList.Items.Clear()
        PopulateDNSBLList()
        RevertSettings.Enabled = False
        ApplyButton.Enabled = False
        SaveSettings.Enabled = False
        SettingsSaved = True
    End Sub

    ''' <summary>
    ''' Receives the service's status messages on udplistener and hands each one, with FormHandle,
    ''' to a new UDPReceiver, until MailManager_FormClosing sets StopListenerThread and closes the
    ''' listener.
    ''' </summary>
    Private Sub ListenUDP()
        ' Receive overwrites this endpoint with each sender's address; it starts as any address
        ' and port 0.
        Dim RemoteEndPoint As New IPEndPoint(IPAddress.Any, 0)
        Do Until StopListenerThread
            Try
                ' Receive blocks until a datagram arrives, and its bytes are decoded as UTF-8 text
                ' before being handed to a UDPReceiver.
                Dim Message As String = Encoding.UTF8.GetString(udplistener.Receive(RemoteEndPoint))
                Dim Receiver As New UDPReceiver(New ReceivedMessage With {.Message = Message, .FormHandle = FormHandle})
                Receiver.ProcessMessage()
            Catch
            End Try
        Loop
    End Sub
#End Region
End Class
