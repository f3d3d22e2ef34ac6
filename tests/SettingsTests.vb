''' <summary>
''' Checks the settings tabs through the form's controls: blacklists kept in DNSBLList and saved to
''' the DNSBL table, a save that the database refuses, the save prompt on Exit, and the SMTP
''' listen-port list. Each test starts the program fresh and drives the controls inside OnUI. It
''' then checks the form, the database or the settings file.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub BlacklistsAreAddedReplacedUncheckedDeletedAndSaved()
        Dim Form = Program.Start(True)
        Try
            OnUI(Sub()
                     Form.BLName.Text = "Example BL"
                     Form.BLSuffix.Text = "bl.example.org"
                     Form.BLDirect.Text = "Yes"
                     Click(Form.AddBL)
                     Form.BLSuffix.Text = "bl2.example.org"
                     Click(Form.AddBL)
                     ' Four lists exist from the start. The second add under the same name
                     ' replaces the first entry's suffix, so only one item is added.
                     Assert.Equal(5, Form.DNSBLList.Items.Count)
                     Form.BLName.Text = ""
                     Click(Form.AddBL)
                     ' A blank name refuses the add and leaves the list unchanged.
                     Assert.Equal("Enter all needed information", Form.StatusLabel.Text)
                     Form.DNSBLList.Items("SORBS").Checked = False
                     Form.DNSBLList.Items("proxyBL").Selected = True
                     Click(Form.DeleteBL)
                     Click(Form.SaveSettings)
                 End Sub)
            ' The five listed items lose the deleted proxyBL. The saved Example BL keeps the
            ' second suffix, stores Direct "Yes" as 1, and is enabled.
            Assert.Equal(4L, Query("Select Count(*) From DNSBL"))
            Assert.Equal("bl2.example.org", Query("Select DNSBLDomain From DNSBL where DNSBLName = 'Example BL' and Direct = 1 and Enabled = 1"))
            Assert.Equal(0L, Query("Select Enabled From DNSBL where DNSBLName = 'SORBS'"))
            Assert.Equal(0L, Query("Select Count(*) From DNSBL where DNSBLName = 'proxyBL'"))
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub ABlacklistSaveThatFailsKeepsTheStoredListsAndSaysSo()
        Dim Form = Program.Start(True)
        Try
            ' Every insert into DNSBL is aborted, so the save fails.
            Query("CREATE TRIGGER Refuse BEFORE INSERT ON DNSBL BEGIN SELECT RAISE(ABORT, 'database or disk is full'); END")
            OnUI(Sub()
                     Form.DNSBLList.Items("SORBS").Checked = False
                     Click(Form.SaveSettings)
                     Assert.Equal("Settings could not be saved...", Form.StatusLabel.Text)
                 End Sub)
            ' The failed save leaves all four stored lists, with SORBS still enabled, instead of a
            ' partly written table.
            Assert.Equal(4L, Query("Select Count(*) From DNSBL"))
            Assert.Equal(1L, Query("Select Enabled From DNSBL where DNSBLName = 'SORBS'"))
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub ExitSavesTheChangesWhenTheUserSaysYes()
        Dim Form = Program.Start(True)
        Try
            ' Exit asks whether to save the changes, and Yes is queued for that question.
            Answers.Enqueue("Yes")
            OnUI(Sub()
                     Form.SMTPPortEntry.Text = "587"
                     Click(Form.SMTPListenPortAdd)
                     Click(Form.ExitToolStripMenuItem)
                 End Sub)
            ' Listen ports are stored separated by semicolons, in the order of the list.
            Assert.Contains("SMTPPorts=25;587", File.ReadAllText(Path.Combine(Folder, "BeltaraSMTP.ini")))
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub ListenPortsAreAddedAndRemovedButInvalidOnesRefusedAndTheLastKept()
        Dim Form = Program.Start(True)
        Try
            OnUI(Sub()
                     For Each Entry As String In {"587", "65535", "smtp"}
                         Form.SMTPPortEntry.Text = Entry
                         Click(Form.SMTPListenPortAdd)
                     Next
                     ' 587 is added, while 65535 and the non-number are refused, so the list ends
                     ' as 25 and 587.
                     Assert.Equal("Enter a valid port number", Form.StatusLabel.Text)
                     Assert.Equal({25, 587}, Form.SMTPListenPortsList.Items.Cast(Of Integer))
                     Form.SMTPListenPortsList.SelectedItem = 25
                     Click(Form.SMTPListenPortRemove)
                     Form.SMTPListenPortsList.SelectedItem = 587
                     ' Removing 587 when it is the only port left is refused, so the list keeps
                     ' it.
                     Click(Form.SMTPListenPortRemove)
                     Assert.Equal({587}, Form.SMTPListenPortsList.Items.Cast(Of Integer))
                 End Sub)
        Finally
            Program.Close(Form)
        End Try
    End Sub

End Class
