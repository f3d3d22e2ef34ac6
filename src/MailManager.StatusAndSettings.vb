' Drives the manager window's status and settings pages for the mail service. A timer polls the
' service state through WMI, reloads the event log on a background thread and refreshes the
' quarantine list. The performance counter list is read only when the service is shown as running.
' The service-state text that ShowServiceStatus writes to MyNewNTForm.ServiceControl is the gate
' GetCounters checks, so status must be refreshed before counters are read. Every settings edit
' enables Save and Revert and clears SettingsSaved, and edits to ports, certificate or TLS also
' set RestartRequired. SaveSettingsSub writes the ini file from those controls and fields, keeping
' one backup, and then sets the service start mode.
Imports System.Net.Sockets
Imports System.IO
Imports System.Threading
Imports System.Text.RegularExpressions
Imports System.Management
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Data
Imports System.Collections
Imports System.Data.SQLite
Imports System.ServiceProcess
Imports System.Drawing.SystemIcons
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class MailManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills CounterList with one row per performance counter of the service's category, showing
    ''' its name and raw value. Unless the service control reads "Stop Service", which is the label
    ''' ShowServiceStatus sets while the service runs, it only reports that the service is not
    ''' started. With Reset true, each counter except those whose names contain "emory" is made
    ''' writable and zeroed before its value is read, so the list shows zeros for them.
    ''' </summary>
    Private Sub GetCounters(ByVal Reset As Boolean)
        CounterList.Items.Clear()
        If MyNewNTForm.ServiceControl.Text = "Stop Service" Then
            Try
                Dim Counters = New ArrayList()
                Dim perfCounterCategory = New PerformanceCounterCategory("BeltaraSMTP")
                Dim counterInstances = perfCounterCategory.GetInstanceNames()
                Dim ServiceProcesses() As Process = System.Diagnostics.Process.GetProcessesByName("BeltaraSMTP")
                If ServiceProcesses.Length > 0 Then
                    ' The start time comes from the first process with the service's name; with
                    ' none running, the date reads N/A.
                    StartupDate.Text = ServiceProcesses(0).StartTime
                Else
                    StartupDate.Text = "N/A"
                End If

                ' A single-instance category reports no instance names and needs the parameterless
                ' GetCounters. A multi-instance one is read per instance, so the same counter name
                ' appears once per instance; for example, two instances of five counters give ten
                ' rows.
                If counterInstances.Length = 0 Then
                    Counters.AddRange(perfCounterCategory.GetCounters())
                Else
                    For i = 0 To counterInstances.Length - 1
                        Counters.AddRange(perfCounterCategory.GetCounters(counterInstances(i)))
                    Next
                End If

                Dim Counter As PerformanceCounter
                For Each Counter In Counters
                    Dim CounterItem As New ListViewItem()
                    If Reset Then
                        If Counter.CounterName.Contains("emory") = False Then
                            Counter.ReadOnly = False
                            Counter.RawValue = 0
                        End If
                    End If

                    If Counter.CounterName.Contains(" rate") = True Then
                        CounterItem.ForeColor = Color.DarkRed
                    End If

                    ' Name as well as Text is set to the counter name, so an item can be looked up
                    ' by key in CounterList.Items.
                    CounterItem.Name = Counter.CounterName
                    CounterItem.Text = Counter.CounterName
                    CounterItem.SubItems.Add(Counter.RawValue)
                    CounterList.Items.Add(CounterItem)
                Next
            Catch Ex As InvalidOperationException
                ' An InvalidOperationException from the counter calls is handled by rebuilding the
                ' performance counter registry. lodctr /R is tried, then tried once more if its
                ' output mentions an error. Only on success, after a one-second pause, are the
                ' .NET runtime's counter names reloaded. Output containing "error" in any case
                ' counts as failure, and the list is not re-read here, so the user is asked to
                ' refresh.
                Dim Status As String = RunCmd(1)
                If Status.ToLowerInvariant.Contains("error") Then
                    Status = RunCmd(1)
                End If
                If Not Status.ToLowerInvariant.Contains("error") Then
                    Thread.Sleep(1000)
                    Status = RunCmd(2)
                    If Not Status.ToLowerInvariant.Contains("error") Then
                        StatusLabel.Text = "Rebuilded the perf registry strings. Please refresh."
                    Else
                        StatusLabel.Text = "Performace registry strings are corrupted and cannot rebuilt."
                    End If
                Else
                    StatusLabel.Text = "Performace registry strings are corrupted."
                End If
            Catch ex As Exception
                ' Other failures only show their message, and the list keeps whatever rows were
                ' added before the failure.
                StatusLabel.Text = ex.Message
            End Try
        Else
            StartupDate.Text = "N/A"
            StatusLabel.Text = "BeltaraSMTP Service is not started."
        End If

    End Sub
    ''' <summary>
    ''' Runs lodctr hidden and returns its standard output. Op 1 passes /R, and any other value
    ''' passes the path of corperfmonsymbols.ini in the current runtime directory. A launch or read
    ''' failure returns the literal "Error", which callers catch with the same case-insensitive
    ''' "error" test they apply to lodctr's own output.
    ''' </summary>
    Private Function RunCmd(ByVal Op As Integer) As String
        Dim result As String = "Error"
        Try
            Using Process As New Process
                Process.StartInfo.UseShellExecute = False
                Process.StartInfo.RedirectStandardOutput = True
                Process.StartInfo.RedirectStandardError = True
                Process.StartInfo.FileName = "lodctr"
                Process.StartInfo.CreateNoWindow = True
                If Op = 1 Then
                    Process.StartInfo.Arguments = "/R"
                Else
                    Process.StartInfo.Arguments = System.Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory & "\corperfmonsymbols.ini"
                End If
                Process.EnableRaisingEvents = True
                Process.Start()
                ' Standard output is read to the end before WaitForExit, so the call blocks until
                ' lodctr closes its output.
                result = Process.StandardOutput.ReadToEnd()
                Process.WaitForExit()
            End Using
        Catch : Return "Error" : End Try
        Return result
    End Function

    ''' <summary>
    ''' Rebuilds the log view from Application event log entries whose source is the service; when
    ''' started from Timer_Tick it runs on a worker thread. Every UI change is queued with
    ''' FormHandle.BeginInvoke, and ReadingLog tells Timer_Tick that a read is still in progress.
    ''' The first 100 entries are posted one by one, and the rest are collected and posted as one
    ''' batch.
    ''' </summary>
    Private Sub GetEventlog()
        Dim LogCount As Integer = 0
        Dim MyLog As New EventLog("Application", ".")
        Try
            Dim LogMessage As String = ""
            ' The pattern is greedy: group 2 is the text between the first "<" that follows a
            ' character and the last ">" that is followed by one, on a single line. For example,
            ' "Bad value <port 0> given" yields "port 0".
            Dim RegExp As New Regex("(.<)(.+)(>.)")
            ' Entries is cast to Object and then to EventLogEntry because EventLogEntryCollection
            ' is not generic; the query is lazy, so the log is actually read during the For Each
            ' below.
            Dim MyLogFiltered = From row In MyLog.Entries.Cast(Of Object)() Where DirectCast(row, EventLogEntry).Source = "BeltaraSMTP"

            Dim LogList As New List(Of ListViewItem)
            ' Clearing and SWLogSub(True) are queued before any item. BeginInvoke calls run on the
            ' UI thread in posting order, so old rows are gone before new ones arrive.
            FormHandle.BeginInvoke(New ClearLogSubCB(AddressOf ClearLogSub))
            FormHandle.BeginInvoke(New SWLogSubCB(AddressOf SWLogSub), True)
            ReadingLog = True
            For Each MyLogItem As EventLogEntry In MyLogFiltered
                Dim LogItem As New ListViewItem()
                ' TimeGenerated is turned into text for the key and the first column; the next two
                ' columns split it into day.month.year and hours:minutes.seconds.
                LogItem.Name = MyLogItem.TimeGenerated
                LogItem.Text = MyLogItem.TimeGenerated
                LogItem.SubItems.Add(Format(MyLogItem.TimeGenerated, "dd.MM.yyyy"))
                LogItem.SubItems.Add(Format(MyLogItem.TimeGenerated, "HH:mm.ss"))
                LogItem.SubItems.Add(MyLogItem.EntryType.ToString)
                Select Case MyLogItem.EntryType
                    Case EventLogEntryType.Error
                        LogItem.ForeColor = Color.Red
                    Case EventLogEntryType.Warning
                        LogItem.ForeColor = Color.OrangeRed
                End Select

                LogMessage = MyLogItem.Message

                If LogMessage.Contains("ArgumentException") = True Then
                    LogMessage = RegExp.Match(LogMessage).Groups(2).Value
                End If
                LogItem.SubItems.Add(LogMessage)

                ' Counting from zero, entry 101 (LogCount 100) posts SWLogSub(False) and starts
                ' the batch, and every later entry joins LogList instead of being posted singly.
                If LogCount >= 100 Then
                    If LogCount = 100 Then
                        FormHandle.BeginInvoke(New SWLogSubCB(AddressOf SWLogSub), False)
                    End If
                    LogList.Add(LogItem)
                Else
                    FormHandle.BeginInvoke(New AddLogCB(AddressOf AddLog), LogItem)
                End If

                LogCount = LogCount + 1
            Next
            ' With more than 100 entries the batch is posted, and Exit Try skips the final
            ' SWLogSub(False), which was already posted at entry 101. With 100 or fewer, LogList
            ' is empty and the call below runs instead; for example, exactly 100 entries leave
            ' LogCount at 100 and an empty batch.
            If LogCount > 99 Then
                If LogList.Count > 0 Then
                    FormHandle.BeginInvoke(New AddRangeLogCB(AddressOf AddRangeLog), LogList)
                    Exit Try

                End If
            End If
            FormHandle.BeginInvoke(New SWLogSubCB(AddressOf SWLogSub), False)
        Catch ex As Exception
            ' Errors reach the status text through SetMessage on the UI thread.
            FormHandle.BeginInvoke(New SetMessageCB(AddressOf SetMessage), ex.Message & " (Event Log)")
        End Try
        ' These run after the Try, so the log handle is released and ReadingLog cleared even when
        ' reading failed, which lets the next tick start a new read.
        MyLog.Dispose()
        ReadingLog = False
    End Sub

    ''' <summary>
    ''' Port and certificate changes also set RestartRequired. SettingsChangedNoRestart handles the
    ''' changes that do not need a restart. A drop-down list's choice is handled by
    ''' SelectedIndexChanged as well, since Mono raises no TextChanged for it.
    ''' </summary>
    Private Sub SettingsChangedRestart(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMTPPortEntry.TextChanged, ServerCert.TextChanged, ServerCert.SelectedIndexChanged, POP3PortEntry.TextChanged

        ' Every change handler trims these three boxes; assigning Text here can itself raise
        ' TextChanged on the first two, which SettingsChangedNoRestart handles.
        QuarantinePeriodEntry.Text = QuarantinePeriodEntry.Text.Trim
        FailurePeriodEntry.Text = FailurePeriodEntry.Text.Trim
        SMTPProxyEntry.Text = SMTPProxyEntry.Text.Trim
        SaveSettings.Enabled = True
        RevertSettings.Enabled = True
        ' Unlike SettingsChangedNoRestart, this handler also sets RestartRequired, which none of
        ' the handlers here clears.
        RestartRequired = True
        SettingsSaved = False
        StatusLabel.Text = "Click Apply or Save to make settings change active"
    End Sub
    ''' <summary>
    ''' Applies the same dirty marking as the restart handler but without RestartRequired; numeric
    ''' entries report through ValueChanged and check boxes through CheckedChanged.
    ''' </summary>
    Private Sub SettingsChangedNoRestart(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoggingLevel.TextChanged, LoggingLevel.SelectedIndexChanged, StartupMode.TextChanged, StartupMode.SelectedIndexChanged, AuthRequiredCheck.CheckedChanged, DiscoveryEndsEntry.ValueChanged, RetentionDurationEntry.ValueChanged, FailureCountEntry.ValueChanged, QuarantinePeriodEntry.TextChanged, FailurePeriodEntry.TextChanged, ProperHELOCheckCheck.CheckedChanged, SPFCheckList.TextChanged, SPFCheckList.SelectedIndexChanged

        QuarantinePeriodEntry.Text = QuarantinePeriodEntry.Text.Trim
        FailurePeriodEntry.Text = FailurePeriodEntry.Text.Trim
        SMTPProxyEntry.Text = SMTPProxyEntry.Text.Trim
        SaveSettings.Enabled = True
        RevertSettings.Enabled = True
        SettingsSaved = False
        StatusLabel.Text = "Click Apply or Save to make settings change active"
    End Sub

    ''' <summary>
    ''' Runs together with SettingsChangedNoRestart for the same event. The blacklist check box
    ''' follows AuthRequiredCheck, and the three entries are enabled only when both boxes are
    ''' checked.
    ''' </summary>
    Private Sub AuthRequiredCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuthRequiredCheck.CheckedChanged
        If AuthRequiredCheck.Checked Then
            BlacklistEPCheck.Enabled = True
            If BlacklistEPCheck.Checked Then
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
        SaveSettings.Enabled = True
        RevertSettings.Enabled = True
        SettingsSaved = False
        StatusLabel.Text = "Click Apply or Save to make settings change active"
    End Sub
    ''' <summary>
    ''' Enables the three blacklist entries from this box alone; while authentication is off the box
    ''' itself is disabled, so a user click cannot reach this path then.
    ''' </summary>
    Private Sub BlacklistEPCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlacklistEPCheck.CheckedChanged
        If BlacklistEPCheck.Checked Then
            QuarantinePeriodEntry.Enabled = True
            FailureCountEntry.Enabled = True
            FailurePeriodEntry.Enabled = True
        Else
            QuarantinePeriodEntry.Enabled = False
            FailureCountEntry.Enabled = False
            FailurePeriodEntry.Enabled = False
        End If
        SaveSettings.Enabled = True
        RevertSettings.Enabled = True
        SettingsSaved = False
        StatusLabel.Text = "Click Apply or Save to make settings change active"
    End Sub
    ''' <summary>
    ''' The discovery end entry is editable only while discovery is enabled. The box itself is not
    ''' written by SaveSettingsSub, which writes the DiscoveryMode field instead.
    ''' </summary>
    Private Sub DiscoveryEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiscoveryEnabled.CheckedChanged
        If DiscoveryEnabled.Checked Then
            DiscoveryEndsEntry.Enabled = True
        Else
            DiscoveryEndsEntry.Enabled = False
        End If
        SaveSettings.Enabled = True
        RevertSettings.Enabled = True
        SettingsSaved = False
        StatusLabel.Text = "Click Apply or Save to make settings change active"
    End Sub
    ''' <summary>
    ''' TLS changes set RestartRequired, and the certificate list is usable only while TLS is on.
    ''' </summary>
    Private Sub TLSEnabledCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TLSEnabledCheck.CheckedChanged
        If TLSEnabledCheck.Checked Then
            ServerCert.Enabled = True
        Else
            ServerCert.Enabled = False
        End If
        SaveSettings.Enabled = True
        RevertSettings.Enabled = True
        RestartRequired = True
        SettingsSaved = False
        StatusLabel.Text = "Click Apply or Save to make settings change active"
    End Sub
    ''' <summary>
    ''' Accepts parsed integers from 1 to 65534. A port already in the list is ignored with no
    ''' message and marks nothing dirty. Items are stored as Integer, so Contains compares numbers
    ''' rather than text.
    ''' </summary>
    Private Sub SMTPListenPortAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMTPListenPortAdd.Click
        SMTPPortEntry.Text = SMTPPortEntry.Text.Trim
        Dim SMTPPort As Integer
        If Integer.TryParse(SMTPPortEntry.Text, SMTPPort) Then
            If SMTPPort > 0 And SMTPPort < 65535 Then
                If Not SMTPListenPortsList.Items.Contains(SMTPPort) Then
                    SMTPListenPortsList.Items.Add(SMTPPort)
                    SaveSettings.Enabled = True
                    RevertSettings.Enabled = True
                    RestartRequired = True
                    SettingsSaved = False
                    StatusLabel.Text = "Click Apply or Save to make settings change active"
                End If
            Else
                StatusLabel.Text = "Enter a valid port number"
            End If
        Else
            StatusLabel.Text = "Enter a valid port number"
        End If
    End Sub
    ''' <summary>
    ''' Does nothing unless some but not all ports are selected, so at least one listen port
    ''' remains; for example, with ports 25 and 587 both selected, nothing is removed.
    ''' </summary>
    Private Sub SMTPListenPortRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMTPListenPortRemove.Click
        If Not SMTPListenPortsList.SelectedItems.Count = 0 Then
            If Not SMTPListenPortsList.SelectedItems.Count = SMTPListenPortsList.Items.Count Then
                ' The selected items are copied out first because removing from Items changes
                ' SelectedItems during the loop.
                Dim SelectedPorts(SMTPListenPortsList.SelectedItems.Count - 1) As Object
                SMTPListenPortsList.SelectedItems.CopyTo(SelectedPorts, 0)
                For Each SMTPPort In SelectedPorts
                    SMTPListenPortsList.Items.Remove(SMTPPort)
                Next
                SaveSettings.Enabled = True
                RevertSettings.Enabled = True
                RestartRequired = True
                SettingsSaved = False
                StatusLabel.Text = "Click Apply or Save to make settings change active"
            End If
        End If
    End Sub
    ''' <summary>
    ''' A domain edit marks the settings dirty but sets no status text and no RestartRequired.
    ''' </summary>
    Private Sub SMTPDomainEntryChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMTPDomainEntry.TextChanged, SMTPDomainEntry.SelectedIndexChanged
        SaveSettings.Enabled = True
        RevertSettings.Enabled = True
        SettingsSaved = False
    End Sub
    ''' <summary>
    ''' Each tick refreshes the service status, starts a background log read unless one is still
    ''' running, and refreshes the quarantine list when its auto-refresh is on.
    ''' </summary>
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        ShowServiceStatus()
        If LogAutoRefresh.Checked Then
            If Not ReadingLog Then
                Dim ThreadLog As New Thread(AddressOf GetEventlog)
                ' IsBackground lets the process exit without waiting for a read that is in
                ' progress.
                ThreadLog.IsBackground = True
                ThreadLog.Start()
            End If
        End If
        If QuarantineAutoRefresh.Checked Then
            PopulateQuarantineList()
        End If
    End Sub

    ''' <summary>
    ''' Polls Win32_Service through WMI and updates the UI only when the ServiceStatus string
    ''' changes. A running service moves it from "Stopped", "ServiceStatus" or "Starting" to
    ''' "Started", and any other state moves it to "Stopped". Repeated ticks in the same state
    ''' therefore change nothing, and the move to "Started" also loads the counters without
    ''' resetting them.
    ''' </summary>
    Public Sub ShowServiceStatus()
        Try
            Dim RetObj As ManagementObject, InstalledService As Boolean = False
            Dim MemObjService As New ManagementClass("Win32_Service")
            ' All services are enumerated and compared by name; the loop stops at the first match,
            ' and InstalledService records that one was found.
            For Each RetObj In MemObjService.GetInstances()
                If RetObj.GetPropertyValue("Name").ToString = "BeltaraSMTP" Then
                    If RetObj.GetPropertyValue("State").ToString = "Running" Then
                        If ServiceStatus = "Stopped" OrElse ServiceStatus = "ServiceStatus" OrElse ServiceStatus = "Starting" Then
                            MyNewNTForm.makeon()
                            StatusImage.Image = StatusImageR
                            ThreadControl.Image = StopImage
                            ServiceToolStripMenuItem.Image = StopImage
                            ServiceToolStripMenuItem.Text = "S&top Service"
                            MyNewNTForm.ServiceControl.Text = "Stop Service"
                            ' The system menu entry at zero-based position 6 is deleted and
                            ' re-inserted with the new label, keeping IDM_Service as its command.
                            DeleteMenu(sysMenuHandle, 6, MF_BYPOSITION)
                            InsertMenu(sysMenuHandle, 6, MF_BYPOSITION, MailManager.IDM_Service, "&Stop Service")
                            StatusLabel.Text = "BeltaraSMTP Service is started."
                            Me.Text = "BeltaraSMTP " + My.Application.Info.Version.ToString.Substring(0, 3) + " - [" + SMTPDomain + "]"
                            MyNewNTForm.settext("BeltaraSMTP " + My.Application.Info.Version.ToString.Substring(0, 3) + " - [" + SMTPDomain + "]")
                            ThreadControl.Enabled = True
                            MyNewNTForm.ServiceControl.Enabled = True
                            ServiceToolStripMenuItem.Enabled = True
                            If Not ServiceStatus = "Started" Then ServiceStatus = "Started" : GetCounters(False)
                        End If
                    Else
                        ' Any WMI state other than Running, such as Stopped or Start Pending, is
                        ' treated as stopped here.
                        If ServiceStatus = "Started" OrElse ServiceStatus = "ServiceStatus" OrElse ServiceStatus = "Starting" Then
                            MyNewNTForm.makeoff()
                            StatusImage.Image = StatusImageS
                            ThreadControl.Image = StartImage
                            ServiceToolStripMenuItem.Image = StartImage
                            ServiceToolStripMenuItem.Text = "S&tart Service"
                            MyNewNTForm.ServiceControl.Text = "Start Service"
                            DeleteMenu(sysMenuHandle, 6, MF_BYPOSITION)
                            InsertMenu(sysMenuHandle, 6, MF_BYPOSITION, MailManager.IDM_Service, "S&tart Service")
                            StatusLabel.Text = "BeltaraSMTP Service is stopped."
                            Me.Text = "BeltaraSMTP " + My.Application.Info.Version.ToString.Substring(0, 3) + " - [Stopped]"
                            MyNewNTForm.settext("BeltaraSMTP " + My.Application.Info.Version.ToString.Substring(0, 3) + " - [Stopped]")
                            ThreadControl.Enabled = True
                            MyNewNTForm.ServiceControl.Enabled = True
                            ServiceToolStripMenuItem.Enabled = True
                            ServiceStatus = "Stopped"
                        End If
                    End If
                    InstalledService = True
                    Exit For
                End If
            Next
            ' No Win32_Service named BeltaraSMTP was found, so the start controls are disabled.
            If Not InstalledService Then
                MyNewNTForm.makeoff()
                MyNewNTForm.settext("Service is not installed")
                StartupMode.Enabled = False
                ServiceToolStripMenuItem.Enabled = False
                MyNewNTForm.ServiceControl.Enabled = False
                StatusImage.Image = StatusImageS
            End If
        Catch ex As Exception
            ' A WMI failure leaves the UI as it was and shows the message.
            StatusLabel.Text = ex.Message & " (ShowServiceStatus)"
        End Try
    End Sub

    Private Sub PopulateCertList()
        Dim store = New X509Store(StoreLocation.LocalMachine)
        Dim TempCert As X509Certificate2
        ' Group 2 takes the CN value up to a comma and space or the end, backtracking past later
        ' fields; for example, "CN=mailhost, OU=IT, O=Org" gives "mailhost". The O pattern is the
        ' fallback when no CN matches.
        Dim CNRegex As New Regex("(CN=)([\w|\s|\.|\d|\\|\-|,|\*|_|""]+)(,\s|$)")
        Dim ORegex As New Regex("(O=)([\w|\s|\.|\d|\\|\-|,|\*|_|""]+)(,\s|$)")
        Dim TempString As String = ""
        Dim EKUFound As Boolean = False
        Dim CertList As New Dictionary(Of String, String)
        store.Open(OpenFlags.ReadOnly)
        ServerCert.Items.Clear()
        For Each TempCert In store.Certificates
            If TempCert.HasPrivateKey = True Then
                Dim OIDList As New Hashtable()
                For Each TempExtension As X509Extension In TempCert.Extensions
                    If TempExtension.Oid.Value = "2.5.29.37" Then
                        Dim EKU As X509EnhancedKeyUsageExtension = TempExtension
                        Dim EKUList = EKU.EnhancedKeyUsages
                        ' EKUFound makes the fallback below skip certificates that carry the
                        ' extension but lack server authentication.
                        EKUFound = True
                        For Each TempOid As Oid In EKUList
                            If OIDList.ContainsKey(TempOid.Value) Then
                                OIDList(TempOid.Value) = TempOid.FriendlyName
                            Else
                                OIDList.Add(TempOid.Value, TempOid.FriendlyName)
                            End If
                        Next
                        If OIDList.ContainsKey("1.3.6.1.5.5.7.3.1") Then
                            If CNRegex.Match(TempCert.Subject).Success = True Then
                                TempString = CNRegex.Match(TempCert.Subject).Groups(2).Value
                            ElseIf ORegex.Match(TempCert.Subject).Success = True Then
                                TempString = ORegex.Match(TempCert.Subject).Groups(2).Value
                            End If
                            ' Double quotes are stripped from the name. An empty result leaves the
                            ' certificate out, and a thumbprint already in CertList is not added
                            ' twice.
                            TempString = TempString.Replace("""", "")
                            If Not TempString = "" Then
                                If Not CertList.ContainsKey(TempCert.Thumbprint) Then
                                    CertList.Add(TempCert.Thumbprint, TempString)
                                End If
                            End If
                            TempString = ""
                        End If
                    End If
                Next
                If EKUFound = False Then
                    If CNRegex.Match(TempCert.Subject).Success = True Then
                        TempString = CNRegex.Match(TempCert.Subject).Groups(2).Value
                    ElseIf ORegex.Match(TempCert.Subject).Success = True Then
                        TempString = ORegex.Match(TempCert.Subject).Groups(2).Value
                    End If
                    TempString = TempString.Replace("""", "")
                    If Not TempString = "" Then
                        If Not CertList.ContainsKey(TempCert.Thumbprint) Then
                            CertList.Add(TempCert.Thumbprint, TempString)
                        End If
                    End If
                    TempString = ""
                End If
                ' EKUFound is reset for each certificate so that one certificate's extension does
                ' not affect the next.
                EKUFound = False
            End If
        Next
        If Not CertList.Count = 0 Then
            ' Binding through a BindingSource makes each item show the name while SelectedValue
            ' returns the thumbprint that SaveSettingsSub writes.
            ServerCert.DataSource = New BindingSource(CertList, Nothing)
            ServerCert.DisplayMember = "Value"
            ServerCert.ValueMember = "Key"
        End If

        store.Close()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' Choosing No exits without saving; choosing Yes saves first.
        If Not SettingsSaved Then
            If MessageBox.Show("Setting changes not saved." + vbCrLf + "Save changes?", "Save changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                SaveSettings_Click(sender, e)
                ' A save that fails keeps the window open, with its reason in the status bar.
                If Not SettingsSaved Then Exit Sub
            End If
        End If
        StatusLabel.Text = "Shutting down BeltaraSMTP Manager..."
        Me.Close()
    End Sub


    ''' <summary>
    ''' Sets the listener stop flag and closes the sockets, the timer and MyNewNTForm. An exception
    ''' at any step is swallowed, the remaining steps are skipped, and the close goes on.
    ''' </summary>
    Private Sub MailManager_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            StopListenerThread = True
            udplistener.Close()
            DNSClient.Close()
            Timer.Stop()
            MyNewNTForm.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes the ini file in the current directory from the controls and some fields, then calls
    ''' SaveDNSBLList and sets the Windows service start mode through WMI. It returns False on any
    ''' exception, including one raised after the file is written, so False does not mean the file
    ''' is unchanged. A start-mode call that returns nonzero only changes the status text, and the
    ''' method still returns True.
    ''' </summary>
    Public Function SaveSettingsSub() As Boolean
        Dim SettingsFile As String = "BeltaraSMTP.ini"
        Dim OldSettingsFile As String = "BeltaraSMTP.old.ini"
        Dim SettingsWriter As StreamWriter = Nothing
        Try
            ' The current file becomes the single backup; an existing backup is deleted first
            ' because Rename fails when the target exists.
            If Dir(SettingsFile, FileAttribute.Normal) <> "" Then
                If Dir(OldSettingsFile, FileAttribute.Normal) = "" Then
                    Rename(SettingsFile, OldSettingsFile)
                Else
                    My.Computer.FileSystem.DeleteFile(OldSettingsFile)
                    Rename(SettingsFile, OldSettingsFile)
                End If
            End If
            ' Once the old file is renamed, a failure below leaves the backup and at most a
            ' partial new file.
            SettingsWriter = New StreamWriter(SettingsFile)
            Dim Params() As String
            Dim ServicePath As ManagementPath
            Dim Result As Object
            Dim ServiceObject As ManagementObject
            Dim Wrapper As New Simple3Des("KEY_PLACEHOLDER")
            SettingsWriter.WriteLine("[Server]")
            ' The certificate is written by thumbprint from SelectedValue and left out when the
            ' box is empty or shows "No certificate found".
            If ServerCert.Text <> "" AndAlso ServerCert.Text <> "No certificate found" Then
                SettingsWriter.WriteLine("ServerCert=" & ServerCert.SelectedValue)
            End If
            SettingsWriter.WriteLine("Logging=" & LoggingLevels(LoggingLevel.Text))
            SettingsWriter.WriteLine("StartupMode=" & StartupMode.Text)
            ' Int of a Boolean gives -1 for checked and 0 for unchecked, so these flags are
            ' written as -1 or 0, whereas SMTPDelivery below is written as 1 or 0.
            SettingsWriter.WriteLine("BlacklistEP=" & Int(BlacklistEPCheck.Checked))
            SettingsWriter.WriteLine("QuarantinePeriod=" & QuarantinePeriodEntry.Text)
            SettingsWriter.WriteLine("FailureCount=" & FailureCountEntry.Text)
            SettingsWriter.WriteLine("FailurePeriod=" & FailurePeriodEntry.Text)
            If Developer Then
                SettingsWriter.WriteLine("Developer=1")
            End If
            SettingsWriter.WriteLine(vbCrLf & "[SMTP]")
            ' The domain is trimmed and lower-cased on write. SMTPPorts, DiscoveryMode,
            ' DiscoveryEnds, SMTPProxy and SaveAttachments come from fields rather than from the
            ' controls on this page.
            SettingsWriter.WriteLine("SMTPDomain=" & SMTPDomainEntry.Text.Trim.ToLowerInvariant)
            SettingsWriter.WriteLine("SMTPPorts=" & SMTPPorts)
            SettingsWriter.WriteLine("RequestSMTPAuthentication=" & Int(AuthRequiredCheck.Checked))
            SettingsWriter.WriteLine("TLSEnabled=" & Int(TLSEnabledCheck.Checked))
            ' SPFCheckList.Text must match a member name of SPFCheckLevel; otherwise Enum.Parse
            ' throws and the save returns False.
            SettingsWriter.WriteLine("SPFCheck=" & [Enum].Parse(GetType(SPFCheckLevel), SPFCheckList.Text))
            SettingsWriter.WriteLine("ProperHELOCheck=" & Int(ProperHELOCheckCheck.Checked))
            SettingsWriter.WriteLine("RetentionDuration=" & RetentionDurationEntry.Value)
            SettingsWriter.WriteLine("DiscoveryMode=" & Int(DiscoveryMode))
            SettingsWriter.WriteLine("DiscoveryEnds=" & DiscoveryEnds)
            SettingsWriter.WriteLine("SMTPDelivery=" & If(Proxy.Checked, 1, 0))
            If SMTPProxy <> "" Then
                SettingsWriter.WriteLine("SMTPProxy=" & SMTPProxyEntry.Text)
            End If
            If SaveAttachments = 1 Then
                SettingsWriter.WriteLine("SaveAttachments=1")
            End If
            SettingsWriter.WriteLine(vbCrLf & "[POP3]")
            SettingsWriter.WriteLine("POP3Port=" & POP3PortEntry.Text)
            ' The writer is flushed and closed before the SaveDNSBLList and service calls, so the
            ' ini file is complete even if those fail.
            SettingsWriter.Flush()
            SettingsWriter.Close()
            SaveDNSBLList()
            ServicePath = New ManagementPath()
            ServicePath.Server = Environment.MachineName
            ServicePath.NamespacePath = "root\CIMV2"
            ServicePath.RelativePath = "Win32_service.Name='BeltaraSMTP'"
            ServiceObject = New ManagementObject(ServicePath)
            Params = New String() {StartupMode.Text}
            ' ChangeStartMode takes the start mode text from StartupMode, and Win32_Service
            ' returns 0 on success.
            Result = ServiceObject.InvokeMethod("ChangeStartMode", Params)
            If Result <> 0 Then
                StatusLabel.Text = "Settings saved but service start mode could not be changed..."
            End If
            Wrapper = Nothing
        Catch
            ' The file is released even when a write fails.
            If SettingsWriter IsNot Nothing Then SettingsWriter.Close()
            Return False
        End Try
        Return True
    End Function

End Class
