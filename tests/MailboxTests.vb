Imports System.ComponentModel
Imports System.Reflection

Public Class MailboxTests

    ''' <summary>Raises the grid's PropertyValueChanged, as an edit in the grid does.</summary>
    Private Shared Sub Edited(ByVal Form As Global.MailManager.MailManager)
        ' OnPropertyValueChanged is protected, so it is reached through reflection on
        ' PropertyGrid. Raising it on the form's grid runs the same save path as a user's edit.
        ' Both arguments are Nothing, and one call follows several property changes, so the single
        ' event stands for the whole edit.
        GetType(PropertyGrid).GetMethod("OnPropertyValueChanged", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form.MailboxGrid, {New PropertyValueChangedEventArgs(Nothing, Nothing)})
    End Sub

    ''' <summary>
    ''' Selects the item whose key equals Key and clears every other selection, so the next action
    ''' sees only that item. When no key matches, nothing stays selected.
    ''' </summary>
    Private Shared Sub SelectOnly(ByVal List As ListView, ByVal Key As String)
        For Each Item As ListViewItem In List.Items
            Item.Selected = (Item.Name = Key)
        Next
    End Sub

    ''' <summary>Adds the domain example.org and a mailbox in it, selected with its properties in the grid.</summary>
    Private Shared Function AddMailbox(ByVal Form As Global.MailManager.MailManager, ByVal User As String) As Global.MailManager.MailManager.MailboxProperty
        Form.EditDomainTxt.Text = "example.org"
        Click(Form.Domain_Add)
        ' The mailbox goes into the domain selected in DomainList, so that domain is selected
        ' before the user name is entered.
        SelectOnly(Form.DomainList, "example.org")
        Form.EditUserTxt.Text = User
        Click(Form.User_Add)
        ' After a refused add the grid can show nothing, and DirectCast then hands back Nothing
        ' instead of failing.
        Return DirectCast(Form.MailboxGrid.SelectedObject, Global.MailManager.MailManager.MailboxProperty)
    End Function

    <Fact>
    Public Sub MailboxesAreAddedEditedCopiedAndDeletedWithTheirDomains()
        ' Start(True) deletes the database, settings and mail folders, so nothing from an earlier
        ' test remains.
        Dim Form = Program.Start(True)
        Try
            OnUI(Sub()
                     Dim Mailbox = AddMailbox(Form, "alice")
                     Assert.Equal("alice@example.org", Form.SelectedUser)
                     Mailbox.Password = "secret"
                     Mailbox.FullName = "Alice"
                     Mailbox.Quota = 5000
                     ' The three values reach the Users row only when the grid's change event is
                     ' raised, and one event saves them all, as the queries below show.
                     Edited(Form)
                 End Sub)
            ' UI.Invoke waits for the action to finish, so the save is done before this query
            ' opens its own connection.
            Assert.Equal("secret", Query("Select Password From Users where UserName = 'alice@example.org'"))
            ' SQLite hands back integer columns as Int64, hence the Long literals in these
            ' queries.
            Assert.Equal(5000L, Query("Select Quota From Users where UserName = 'alice@example.org'"))
            OnUI(Sub()
                     SelectOnly(Form.UserList, "alice@example.org")
                     ' Copy takes the mailbox selected in UserList. Pasting into another domain
                     ' creates the same user name there with the copied properties, as the
                     ' FullName query shows.
                     Click(Form.CopyToolStripMenuItem)
                     Form.EditDomainTxt.Text = "example.net"
                     Click(Form.Domain_Add)
                     SelectOnly(Form.DomainList, "example.net")
                     Click(Form.PasteToolStripMenuItem)
                     Assert.True(Form.UserList.Items.ContainsKey("alice@example.net"))
                 End Sub)
            Assert.Equal("Alice", Query("Select FullName From Users where UserName = 'alice@example.net'"))
            ' The delete shows a confirmation box that blocks inside the UI call, so the answer is
            ' queued first. The UI thread's timer then clicks Yes.
            Answers.Enqueue("Yes")
            OnUI(Sub()
                     SelectOnly(Form.UserList, "alice@example.net")
                     Click(Form.DeleteToolStripMenuItem)
                     Assert.Equal(0, Form.UserList.Items.Count)
                 End Sub)
            Assert.Equal(0L, Query("Select Count(*) From Users where Domain = 'example.net'"))
            Dim MailboxFolder As String = Path.Combine(Folder, "MailBoxes", "alice@example.org")
            Directory.CreateDirectory(MailboxFolder)
            ' There is one answer for each of the two confirmations the domain delete is expected
            ' to show. An unused answer stays in the shared queue and would be given to a later
            ' test's first message box.
            Answers.Enqueue("Yes")
            Answers.Enqueue("Yes")
            OnUI(Sub()
                     SelectOnly(Form.DomainList, "example.org")
                     Click(Form.Domain_Delete)
                     Assert.False(Form.DomainList.Items.ContainsKey("example.org"))
                 End Sub)
            ' Deleting the domain also removes its mailboxes' rows and their folder on disk.
            Assert.Equal(0L, Query("Select Count(*) From Domains where Domain = 'example.org'"))
            Assert.Equal(0L, Query("Select Count(*) From Users where Domain = 'example.org'"))
            Assert.False(Directory.Exists(MailboxFolder))
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub PastingOverAMailboxUpdatesItAndDeleteRemovesEverySelectedMailbox()
        Dim Form = Program.Start(True)
        Try
            ' This is queued before the UI call for the confirmation of the delete at its end. One
            ' answer serves the delete of both selected mailboxes.
            Answers.Enqueue("Yes")
            OnUI(Sub()
                     Dim Mailbox = AddMailbox(Form, "alice")
                     Mailbox.Password = "secret"
                     Edited(Form)
                     Click(Form.CopyToolStripMenuItem)
                     Form.EditDomainTxt.Text = "example.net"
                     Click(Form.Domain_Add)
                     SelectOnly(Form.DomainList, "example.net")
                     ' alice is created in example.net before the paste, so the paste meets an
                     ' existing mailbox. The list stays at two entries, and that row takes the
                     ' copied password.
                     For Each User As String In {"alice", "bob"}
                         Form.EditUserTxt.Text = User
                         Click(Form.User_Add)
                     Next
                     Click(Form.PasteToolStripMenuItem)
                     Assert.Equal(2, Form.UserList.Items.Count)
                     Assert.Equal("secret", Query("Select Password From Users where UserName = 'alice@example.net'"))
                     ' Every item is selected, so one Delete click removes both mailboxes.
                     For Each Item As ListViewItem In Form.UserList.Items
                         Item.Selected = True
                     Next
                     Click(Form.DeleteToolStripMenuItem)
                     Assert.Equal(0, Form.UserList.Items.Count)
                 End Sub)
            Assert.Equal(0L, Query("Select Count(*) From Users where Domain = 'example.net'"))
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub BlankAndDuplicateNamesAreRefused()
        Dim Form = Program.Start(True)
        Try
            OnUI(Sub()
                     ' A name made only of a space counts as blank.
                     Form.EditDomainTxt.Text = " "
                     Click(Form.Domain_Add)
                     Assert.Equal("Blank domain name", Form.StatusLabel.Text)
                     Form.EditDomainTxt.Text = "example.org"
                     Click(Form.Domain_Add)
                     ' The second add of the same name is refused with a status message, and the
                     ' count below finds one domain row.
                     Click(Form.Domain_Add)
                     Assert.Equal("Domain 'example.org' exists...", Form.StatusLabel.Text)
                     SelectOnly(Form.DomainList, "example.org")
                     Form.EditUserTxt.Text = ""
                     Click(Form.User_Add)
                     Assert.Equal("Blank User or Domain name", Form.StatusLabel.Text)
                     Form.EditUserTxt.Text = "bob"
                     Click(Form.User_Add)
                     Form.EditUserTxt.Text = "carol"
                     Click(Form.User_Add)
                     ' Re-adding bob after carol is refused and moves the selection back to the
                     ' existing bob, not to carol, who was added last.
                     Form.EditUserTxt.Text = "bob"
                     Click(Form.User_Add)
                     Assert.Equal("User 'bob' exists...", Form.StatusLabel.Text)
                     Assert.Equal({"bob@example.org"}, Form.UserList.SelectedItems.Cast(Of ListViewItem).Select(Function(Item) Item.Name))
                 End Sub)
            Assert.Equal(1L, Query("Select Count(*) From Domains where Domain = 'example.org'"))
            Assert.Equal(1L, Query("Select Count(*) From Users where UserName = 'bob@example.org'"))
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub AMailboxThatTheDatabaseRefusesIsReportedAndNotSelected()
        Dim Form = Program.Start(True)
        Try
            ' The trigger aborts every insert into Users. It lives in the database file, which the
            ' next Start(True) deletes, so it does not reach other tests.
            Query("CREATE TRIGGER Refuse BEFORE INSERT ON Users BEGIN SELECT RAISE(ABORT, 'database or disk is full'); END")
            OnUI(Sub()
                     AddMailbox(Form, "dave")
                     ' The status shows the database's own error text, and the refused mailbox
                     ' appears in neither the list nor the selection.
                     Assert.Contains("database or disk is full", Form.StatusLabel.Text)
                     Assert.Equal(0, Form.UserList.Items.Count)
                     Assert.Equal(0, Form.UserList.SelectedItems.Count)
                 End Sub)
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub APasswordIsRequiredAndAQuotaOutOfRangeIsStoredAsZero()
        Dim Form = Program.Start(True)
        Try
            OnUI(Sub()
                     Dim Mailbox = AddMailbox(Form, "carol")
                     Mailbox.FullName = "Carol"
                     ' Without a password the edit is refused. The status asks for one, and the
                     ' query below still finds no name; ifnull turns a NULL column into an empty
                     ' string.
                     Edited(Form)
                     Assert.Equal("Enter a valid password for this mailbox.", Form.StatusLabel.Text)
                 End Sub)
            Assert.Equal("", Query("Select ifnull(FullName, '') From Users where UserName = 'carol@example.org'"))
            OnUI(Sub()
                     Dim Mailbox = DirectCast(Form.MailboxGrid.SelectedObject, Global.MailManager.MailManager.MailboxProperty)
                     Mailbox.Password = "pw"
                     ' With a password set the edit is saved, but 70000 is out of the accepted
                     ' quota range and is stored as 0, whereas the 5000 in the first test was
                     ' kept.
                     Mailbox.Quota = 70000
                     Edited(Form)
                 End Sub)
            Assert.Equal(0L, Query("Select Quota From Users where UserName = 'carol@example.org'"))
            Assert.Equal("pw", Query("Select Password From Users where UserName = 'carol@example.org'"))
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub ClearMailboxesEmptiesTheQueueAndTheMailboxFiles()
        Dim Form = Program.Start(True)
        Try
            ' A message file in a mailbox folder and a matching MailQue row give the clear both
            ' kinds of data to empty.
            Dim Mail As String = Path.Combine(Folder, "MailBoxes", "alice@example.org", "1.eml")
            Directory.CreateDirectory(Path.GetDirectoryName(Mail))
            File.WriteAllText(Mail, "Subject: hello")
            Query("INSERT into MailQue (MailId, UserName) values ('1', 'alice@example.org')")
            Answers.Enqueue("Yes")
            OnUI(Sub()
                     Click(Form.ClearMailboxesToolStripMenuItem)
                     Assert.Equal("Mailboxes are cleared.", Form.StatusLabel.Text)
                 End Sub)
            Assert.False(File.Exists(Mail))
            Assert.Equal(0L, Query("Select Count(*) From MailQue"))
        Finally
            Program.Close(Form)
        End Try
    End Sub

    <Fact>
    Public Sub TheQuarantineListIsFilledFromTheQuarantineTable()
        Dim Form = Program.Start(True)
        Try
            ' The entry date is written in the current culture's default format. The list is
            ' expected to show it as day.month.year and hour:minute.second.
            Query("INSERT into Quarantine (SMTPHost, DNSBL, EntryDate) values ('203.0.113.9', 'SORBS', '" & New DateTime(2026, 3, 7, 14, 5, 9).ToString() & "')")
            OnUI(Sub()
                     ' The quarantine tab is not among MainTab's pages, yet its refresh button is
                     ' enabled, which Click checks, and it fills the list.
                     Assert.False(Form.MainTab.TabPages.Contains(Form.QuarantineTab))
                     Click(Form.RefreshQuarantineList)
                     ' The item is keyed by host address, and its sub-items hold host, blacklist
                     ' name, date and time.
                     Dim Entry As ListViewItem = Form.QuarantineList.Items("203.0.113.9")
                     Assert.Equal({"203.0.113.9", "SORBS", "07.03.2026", "14:05.09"}, Entry.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(Part) Part.Text))
                 End Sub)
        Finally
            Program.Close(Form)
        End Try
    End Sub

End Class
