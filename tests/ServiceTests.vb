Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Manager = MailManager.MailManager

Public Class ServiceTests

    ''' <summary>A click on the window's system menu, which Windows sends as WM_SYSCOMMAND.</summary>
    Private Shared Sub SystemMenu(ByVal Form As Manager, ByVal Command As Integer)
        ' WParam carries the command id and LParam is zero, as for a click on the system menu.
        Dim Click As Message = Message.Create(Form.Handle, Manager.WM_SYSCOMMAND, New IntPtr(Command), IntPtr.Zero)
        ' WndProc is protected, so reflection calls the form's override directly, and its
        ' system-menu handling runs at once on the calling UI thread.
        GetType(Manager).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, {Click})
    End Sub

    ''' <summary>
    ''' Each line of the rules file is a rule name, a protocol and a port list, separated by tabs
    ''' and ended by a line feed, as the assertions read it.
    ''' </summary>
    Private Shared Function Rules() As String
        Return File.ReadAllText(Path.Combine(Folder, "firewall.rules"))
    End Function

    <Fact>
    Public Sub TheServiceIsStartedAndStoppedFromEachPlace()
        Dim Form = Program.Start(True)
        Try
            ' The first start applies the derived settings, which starts the stopped service.
            Assert.Equal("Running", Service()(1))
            OnUI(Sub()
                     Assert.Equal("S&top Service", Form.ServiceToolStripMenuItem.Text)
                     ' ThreadControl stops the running service, and the state file shows Stopped
                     ' right after the click.
                     Click(Form.ThreadControl)
                     Assert.Equal("Stopped", Service()(1))
                     ' The menu, tray and title texts are checked only after ShowServiceStatus has
                     ' set them from the service's state.
                     Form.ShowServiceStatus()
                     Assert.Equal("S&tart Service", Form.ServiceToolStripMenuItem.Text)
                     Assert.Equal("Start Service", Form.MyNewNTForm.ServiceControl.Text)
                     Assert.EndsWith("[Stopped]", Form.Text)
                     Assert.EndsWith("[Stopped]", Form.MyNewNTForm.notifyIcon.Text)
                     Assert.Equal("BeltaraSMTP Service is stopped.", Form.StatusLabel.Text)
                     Click(Form.ServiceToolStripMenuItem)
                     Assert.Equal("Running", Service()(1))
                     Form.ShowServiceStatus()
                     Assert.Equal("Stop Service", Form.MyNewNTForm.ServiceControl.Text)
                     Assert.Equal("BeltaraSMTP Service is started.", Form.StatusLabel.Text)
                     Click(Form.MyNewNTForm.ServiceControl)
                     Assert.Equal("Stopped", Service()(1))
                     Form.ShowServiceStatus()
                     ' The system-menu command one above IDM_About toggles the service: here it
                     ' starts it, and the second time it stops it again.
                     SystemMenu(Form, Manager.IDM_About + 1)
                     Assert.Equal("Running", Service()(1))
                     Form.ShowServiceStatus()
                     SystemMenu(Form, Manager.IDM_About + 1)
                     Assert.Equal("Stopped", Service()(1))
                     Form.ShowServiceStatus()
                     ' Started meanwhile by someone else: the refused start shows the service's state.
                     File.WriteAllText(Path.Combine(Folder, "services.state"), "BeltaraSMTP" & vbTab & "Running" & vbTab & "Auto")
                     Click(Form.ThreadControl)
                     ' The state file now says Running while the form last saw Stopped. The click
                     ' therefore tries a start, and the status reports the service as running.
                     Assert.Equal("TekSMTP Service is running", Form.StatusLabel.Text)
                 End Sub)
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub TheStartupModeIsShownAndChangedBySave()
        ' Manual is written as the start mode, the third field of the state file, before the form
        ' loads.
        Dim Form = Program.Start(True, "Manual")
        Try
            OnUI(Sub()
                     Assert.Equal("Manual", Form.StartupMode.Text)
                     Form.StartupMode.SelectedItem = "Disabled"
                     Click(Form.SaveSettings)
                 End Sub)
            ' Save writes the mode chosen in StartupMode back to that third field.
            Assert.Equal("Disabled", Service()(2))
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub ApplyOpensThePortsAndRestartsTheRunningServiceOrStartsAStoppedOne()
        Dim Form = Program.Start(True)
        Try
            Assert.Contains("TekSMTP (POP3)" & vbTab & "TCP" & vbTab & "110" & vbLf, Rules())
            Assert.Contains("TekSMTP (SMTP)" & vbTab & "TCP" & vbTab & "25" & vbLf, Rules())
            OnUI(Sub()
                     Form.POP3PortEntry.Text = "1110"
                     Form.SMTPPortEntry.Text = "587"
                     Click(Form.SMTPListenPortAdd)
                     Click(Form.SaveSettings)
                     Click(Form.ApplyButton)
                     Assert.Equal("New setting(s) applied.", Form.StatusLabel.Text)
                 End Sub)
            ' Both rules are rewritten: POP3 on its new port, and one SMTP rule listing the listen
            ' ports separated by commas.
            Assert.Equal("TekSMTP (POP3)" & vbTab & "TCP" & vbTab & "1110" & vbLf & "TekSMTP (SMTP)" & vbTab & "TCP" & vbTab & "587,25" & vbLf, Rules())
            Dim Messages = New EventLog("Application").Entries.Cast(Of EventLogEntry).Select(Function(Entry) Entry.Message)
            ' The log holds the start at launch, then a stop and a start, because Apply restarts a
            ' running service.
            Assert.Equal({"Service started successfully.", "Service stopped successfully.", "Service started successfully."}, Messages)
            OnUI(Sub()
                     Click(Form.ThreadControl)
                     ' The service is stopped before the next Apply, which then starts it, as the
                     ' Running state below shows. With abc in the entry, the POP3 rule afterwards
                     ' is on port 110.
                     Form.ShowServiceStatus()
                     Form.POP3PortEntry.Text = "1111"
                     Click(Form.SaveSettings)
                     Form.POP3PortEntry.Text = "abc"
                     Click(Form.ApplyButton)
                 End Sub)
            Assert.Equal("Running", Service()(1))
            Assert.Contains("TekSMTP (POP3)" & vbTab & "TCP" & vbTab & "110" & vbLf, Rules())
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub ApplyOpensEachSMTPPortOnItsOwnWithTheOlderFirewallSyntax()
        Dim Form = Program.Start(True)
        Try
            ' The older syntax is chosen on Windows XP and earlier, which this machine is not.
            GetType(Manager).GetField("XPMode", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, True)
            OnUI(Sub()
                     Form.SMTPPortEntry.Text = "587"
                     Click(Form.SMTPListenPortAdd)
                     Click(Form.SaveSettings)
                     Click(Form.ApplyButton)
                 End Sub)
            ' With the older syntax, each SMTP port gets a line of its own instead of one list
            ' separated by commas.
            Assert.Contains("TekSMTP (SMTP)" & vbTab & "TCP" & vbTab & "587" & vbLf, Rules())
            Assert.Contains("TekSMTP (SMTP)" & vbTab & "TCP" & vbTab & "25" & vbLf, Rules())
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub SettingsWithNoValidListenPortStartAndApplyAndLeaveTheSMTPRule()
        ' A first start and close write the settings file, which is then edited. Start(False)
        ' keeps the file, so the edited values are loaded.
        Program.Close(Program.Start(True))
        Dim Settings As String = Path.Combine(Folder, "BeltaraSMTP.ini")
        File.WriteAllText(Settings, File.ReadAllText(Settings).Replace("SMTPPorts=25", "SMTPPorts=;").Replace("POP3Port=110", "POP3Port=0"))
        Dim Form = Program.Start(False)
        Try
            OnUI(Sub()
                     Assert.Equal(0, Form.SMTPListenPortsList.Items.Count)
                     Form.POP3PortEntry.Text = "1110"
                     Click(Form.SaveSettings)
                     Click(Form.ApplyButton)
                     Assert.Equal("New setting(s) applied.", Form.StatusLabel.Text)
                 End Sub)
            Assert.Contains("TekSMTP (POP3)" & vbTab & "TCP" & vbTab & "1110" & vbLf, Rules())
            ' The SMTP rule for port 25 is still present after Apply, even though the list is
            ' empty.
            Assert.Contains("TekSMTP (SMTP)" & vbTab & "TCP" & vbTab & "25" & vbLf, Rules())
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub TheApplicationLogShowsRefreshesAndClearsTheServiceEntries()
        Dim Form = Program.Start(True)
        Try
            OnUI(Sub() Click(Form.LogRefresh_Button))
            ' The list is polled with WaitFor instead of being checked right after the click. Its
            ' fifth column holds the entry's message, here the start logged at launch.
            Assert.True(WaitFor(Function() Form.Logs.Items.Count = 1 AndAlso Form.Logs.Items(0).SubItems(4).Text = "Service started successfully."))
            OnUI(Sub()
                     Click(Form.ThreadControl)
                     Form.LogAutoRefresh.Checked = True
                 End Sub)
            ' Stopping the service logs a second entry, which the automatic refresh brings into
            ' the list.
            Assert.True(WaitFor(Function() Form.Logs.Items.Count = 2))
            OnUI(Sub()
                     ' Automatic refresh is turned off first, so no refresh runs between the clear
                     ' and the checks.
                     Form.LogAutoRefresh.Checked = False
                     Click(Form.ClearLog)
                     Assert.Equal("Log cleared", Form.StatusLabel.Text)
                     Assert.Equal(0, Form.Logs.Items.Count)
                 End Sub)
            ' The entries are gone from the application log itself, which is read through the
            ' folder that Start set in MONO_EVENTLOG_TYPE.
            Assert.Equal(0, New EventLog("Application").Entries.Count)
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub SaveRefusesAPortThatAnotherProgramListensOn()
        ' Port 0 lets the system choose a free port, and this listener holds it open for the whole
        ' test.
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim Port As Integer = DirectCast(Listener.LocalEndpoint, IPEndPoint).Port
        Dim Form = Program.Start(True)
        Try
            OnUI(Sub()
                     Form.SMTPPortEntry.Text = Port.ToString()
                     Click(Form.SMTPListenPortAdd)
                     Click(Form.SaveSettings)
                     Assert.Matches("^Selected SMTP port " & Port & " is being used by .+\. Choose another port\.$", Form.StatusLabel.Text)
                     Form.SMTPListenPortsList.SelectedItem = Port
                     ' The SMTP port is removed again, so the POP3 check below is the one that
                     ' gets reported.
                     Click(Form.SMTPListenPortRemove)
                     Form.POP3PortEntry.Text = Port.ToString()
                     Click(Form.SaveSettings)
                     Assert.Matches("^Selected POP3 port " & Port & " is being used by .+\. Choose another port\.$", Form.StatusLabel.Text)
                 End Sub)
        Finally
            Program.Close(Form)
            Listener.Stop()
        End Try
    End Sub

End Class
