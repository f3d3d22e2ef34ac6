Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Each test starts the program with Program.Start, drives or inspects the form, and closes it in a
''' Finally block, so a failed assertion still shuts the program down before the next test starts
''' another instance.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub FirstStartMakesTheDatabaseAndListsTheDefaultBlacklists()
        Dim Form = Program.Start(True)
        Try
            ' Controls are read inside OnUI, while the database counts below are queried outside
            ' it.
            OnUI(Sub()
                     Assert.True(Form.StartCompleted)
                     Assert.Equal(4, Form.DNSBLList.Items.Count)
                     Assert.Equal("dnsbl.sorbs.net", Form.DNSBLList.Items("SORBS").SubItems(1).Text)
                     Assert.Equal({"Mailboxes", "Settings", "Application Log"}, Form.MainTab.TabPages.Cast(Of TabPage).Select(Function(Page) Page.Text))
                 End Sub)
            Assert.Equal(6L, Query("Select Count(*) From sqlite_master where type = 'table'"))
            ' The four DNSBL rows match the four entries shown in the list, SORBS among them.
            Assert.Equal(4L, Query("Select Count(*) From DNSBL"))
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub SavedSettingsAreReadBackAtTheNextStart()
        Dim Form = Program.Start(True)
        Try
            ' Before any edit the ini file holds FailureCount=15, so reading 20 after the restart
            ' shows the saved value was used rather than the default.
            Assert.Contains("FailureCount=15", File.ReadAllText(Path.Combine(Folder, "BeltaraSMTP.ini")))
            OnUI(Sub()
                     Form.EditDomainTxt.Text = "example.org"
                     Click(Form.Domain_Add)
                     Form.RetentionDurationEntry.Value = 90
                     Form.FailureCountEntry.Value = 20
                     Click(Form.SaveSettings)
                     Assert.Equal("New setting(s) saved.", Form.StatusLabel.Text)
                 End Sub)
        Finally
            Program.Close(Form)
        End Try
        ' Start(False) is expected to reuse the data saved by the previous run instead of creating
        ' defaults. The DNSBL list still holding 4 entries shows the defaults were not inserted a
        ' second time.
        Form = Program.Start(False)
        Try
            OnUI(Sub()
                     Assert.Equal(90D, Form.RetentionDurationEntry.Value)
                     Assert.Equal(20D, Form.FailureCountEntry.Value)
                     Assert.True(Form.DomainList.Items.ContainsKey("example.org"))
                     Assert.Equal(4, Form.DNSBLList.Items.Count)
                 End Sub)
            Assert.True(Global.MailManager.MailManager.isConn_Str_Initialized)
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub RevertRestoresTheSavedSettings()
        Dim Form = Program.Start(True)
        Try
            OnUI(Sub()
                     ' The edits are never saved, so Revert should bring back the stored values:
                     ' 60 and Automatic, with the removed SORBS entry restored.
                     Form.RetentionDurationEntry.Value = 120
                     Form.StartupMode.SelectedItem = "Disabled"
                     Form.DNSBLList.Items("SORBS").Remove()
                     Click(Form.RevertSettings)
                     Assert.Equal(60D, Form.RetentionDurationEntry.Value)
                     Assert.Equal("Automatic", Form.StartupMode.Text)
                     Assert.True(Form.DNSBLList.Items.ContainsKey("SORBS"))
                     Assert.Equal(4, Form.DNSBLList.Items.Count)
                     ' After a revert nothing is pending, so all three buttons are expected to be
                     ' disabled.
                     Assert.False(Form.SaveSettings.Enabled Or Form.RevertSettings.Enabled Or Form.ApplyButton.Enabled)
                     Assert.True(Form.SettingsSaved)
                 End Sub)
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub AStatusMessageFromTheServiceShowsInTheStatusBar()
        Dim Form = Program.Start(True)
        Try
            ' Send returns before the form reacts, so the label is polled with WaitFor.
            Send("Queue flushed")
            Assert.True(WaitFor(Function() Form.StatusLabel.Text = "Queue flushed"))
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub TheServicesLicenceModeShowsOrHidesTheQuarantineTab()
        Dim Form = Program.Start(True)
        Try
            Send("Running in commercial mode")
            Assert.True(WaitFor(Function() Form.MainTab.TabPages.Contains(Form.QuarantineTab)))
            ' A repeated commercial-mode message must not add the tab twice. After the freeware
            ' message, a count of 3 shows no copy of the tab remains.
            Send("Running in commercial mode")
            Send("Running in freeware mode")
            Assert.True(WaitFor(Function() Form.MainTab.TabPages.Count = 3 AndAlso Not Form.MainTab.TabPages.Contains(Form.QuarantineTab)))
        Finally
            Program.Close(Form)
        End Try
    End Sub

    ''' <summary>Sends a status text to the program's listener, as the mail service does.</summary>
    Private Shared Sub Send(ByVal Text As String)
        Using Sender As New UdpClient()
            ' The payload is UTF-8 text: the word StatusLabel, a CRLF, then the status text.
            Dim Message() As Byte = Encoding.UTF8.GetBytes("StatusLabel" & vbCrLf & Text)
            ' The target is the listener socket's own bound endpoint, so the test needs no fixed
            ' port.
            Sender.Send(Message, Message.Length, DirectCast(Global.MailManager.MailManager.udplistener.Client.LocalEndPoint, IPEndPoint))
        End Using
    End Sub

End Class
