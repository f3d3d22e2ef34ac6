' Manages the users and domains of the mail manager form, which are stored in a SQLite database,
' and sends status and log updates to the UI thread. Each add or delete opens its own connection
' from Conn_Str and runs a count-then-insert or a delete. It then rebuilds the views through
' Update_UserList, Update_DomainList and Populate_DomainEntryList. SelectedUser and SelectedDomain
' are shared state: handlers read them to build database keys and reset them so the selection
' stays consistent after a change. A user's key in Users is the full address, name "@" domain, and
' that same string is the Name of its UserList item.
Imports System.Threading
Imports System.Security.Cryptography
Imports System.Security
Imports System.Net.Sockets
Imports Microsoft.VisualBasic
Imports System.Data.SQLite


Partial Public Class MailManager
    Inherits System.Windows.Forms.Form

#Region "Cross thread calls"
    'Status label cross thread call wrapper
    Private Shared Sub SetMessage(ByVal Message As String)
        ' When called from a worker thread, the method passes itself through SetMessageCB to the
        ' form's thread, and that second call takes the Else branch. Every exception in the body
        ' is caught and dropped, so a status update never throws back to its caller.
        Try
            If MailManager.InvokeRequired Then
                Dim d As New SetMessageCB(AddressOf SetMessage)
                MailManager.Invoke(d, New Object() {Message})
            Else
                SyncLock MailManager.StatusLabel
                    MailManager.StatusLabel.Text = Message
                    ' Besides setting the label, the message text switches the edition state.
                    ' "commercial" is tested first, so a message containing both words takes this
                    ' branch.
                    If Message.Contains("commercial") Then
                        ' The tab is added only when exactly 3 tabs are present, so a repeated
                        ' "commercial" message does not add it twice.
                        If MailManager.MainTab.TabPages.Count = 3 Then MailManager.MainTab.TabPages.Add(MyQuarantineTab)
                        Freeware = False
                    Else
                        ' The Not Freeware test limits removal to the switch from the commercial
                        ' state. Index 3 is the fourth tab, the position the commercial branch
                        ' adds to when three tabs are present.
                        If Message.Contains("freeware") AndAlso Not Freeware Then
                            If MailManager.MainTab.TabPages.Count = 4 Then MailManager.MainTab.TabPages.Remove(MailManager.MainTab.TabPages.Item(3))
                            Freeware = True
                        End If
                    End If
                End SyncLock
            End If
        Catch
        End Try
    End Sub

    'Cross thread calls for logging controls
    Private Shared Sub AddLog(ByVal CBListViewItem As ListViewItem)
        Try
            ' Uses the same pattern as SetMessage: off the UI thread, the item goes through
            ' AddLogCB and comes back into this method on the UI thread.
            If MailManager.Logs.InvokeRequired Then
                Dim d As New AddLogCB(AddressOf AddLog)
                MailManager.Logs.Invoke(d, New Object() {CBListViewItem})
            Else
                SyncLock MailManager.Logs
                    MailManager.Logs.Items.Add(CBListViewItem)
                End SyncLock
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Adds the whole batch in one AddRange call between BeginUpdate and EndUpdate, so the list
    ''' view repaints once rather than once per item.
    ''' </summary>
    Private Shared Sub AddRangeLog(ByVal CBListViewItems As List(Of ListViewItem))
        Try
            If MailManager.Logs.InvokeRequired Then
                Dim d As New AddRangeLogCB(AddressOf AddRangeLog)
                MailManager.Logs.Invoke(d, New Object() {CBListViewItems})
            Else
                SyncLock MailManager.Logs
                    MailManager.Logs.BeginUpdate()
                    MailManager.Logs.Items.AddRange(CBListViewItems.ToArray)
                    MailManager.Logs.EndUpdate()
                End SyncLock
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' The delegate takes no arguments, so Invoke is called without an argument array. Refresh
    ''' repaints the emptied list at once.
    ''' </summary>
    Private Shared Sub ClearLogSub()
        Try
            If MailManager.Logs.InvokeRequired Then
                MailManager.Logs.Invoke(New ClearLogSubCB(AddressOf ClearLogSub))
            Else
                SyncLock MailManager.Logs
                    MailManager.Logs.Items.Clear()
                    MailManager.Logs.Refresh()
                End SyncLock
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Start = True suspends painting with BeginUpdate and False resumes it with EndUpdate. Callers
    ''' pair the two calls, because the list view stays unpainted until EndUpdate runs.
    ''' </summary>
    Private Shared Sub SWLogSub(ByVal Start As Boolean)
        Try
            If MailManager.Logs.InvokeRequired Then
                Dim d As New SWLogSubCB(AddressOf SWLogSub)
                MailManager.Logs.Invoke(d, New Object() {Start})
            Else
                SyncLock MailManager.Logs
                    If Start Then
                        MailManager.Logs.BeginUpdate()
                    Else
                        MailManager.Logs.EndUpdate()
                    End If
                End SyncLock
            End If
        Catch
        End Try
    End Sub
#End Region


#Region "Add/delete/update users"
    Private Sub User_Add_Sub()
        ' Trimming in place also writes the trimmed text back to the box, so the messages and keys
        ' below all use it.
        EditUserTxt.Text = EditUserTxt.Text.Trim
        If MailManager.isConn_Str_Initialized AndAlso (EditUserTxt.Text <> "" AndAlso Not EditUserTxt.Text.ToLowerInvariant = "enter username") AndAlso SelectedDomain <> "" Then
            Using SQLiteConn1 As New SQLiteConnection(Conn_Str)
                SQLiteConn1.Open()
                Dim SQLiteComm1 As SQLiteCommand = SQLiteConn1.CreateCommand
                Dim SQLiteComm3 As SQLiteCommand = SQLiteConn1.CreateCommand
                Dim IsDoubled As Boolean = False
                Dim Failure As String = ""
                SQLiteComm1.CommandTimeout = 5
                SQLiteComm3.CommandTimeout = 5
                SQLiteComm1.CommandText = "SELECT Count(*) from Users where UserName=@UserName"
                ' Quotes and semicolons are stripped from the name before the domain is appended.
                ' The insert uses the same stripped form, as does the selection key built after
                ' the insert.
                SQLiteComm1.Parameters.AddWithValue("@UserName", EditUserTxt.Text.Replace("'", "").Replace(";", "") & "@" & SelectedDomain)
                SQLiteComm3.CommandText = "INSERT into Users (UserName, Domain) values (@UserName, @Domain)"
                SQLiteComm3.Parameters.AddWithValue("@UserName", EditUserTxt.Text.Replace("'", "").Replace(";", "") & "@" & SelectedDomain)
                SQLiteComm3.Parameters.AddWithValue("@Domain", SelectedDomain)
                Try
                    ' The insert runs only when the count finds no matching row, so an existing
                    ' address leaves the table unchanged and sets IsDoubled. A SQLite error from
                    ' either command is kept as a one-line message instead of being thrown.
                    If SQLiteComm1.ExecuteScalar > 0 Then IsDoubled = True
                    If Not IsDoubled Then SQLiteComm3.ExecuteNonQuery()
                Catch ex As SQLiteException
                    Failure = ex.Message.Replace(vbNewLine, " : ")
                Finally
                    ' The Finally block runs for all three outcomes (new, duplicate, error). Only
                    ' a new insert without errors reloads the list and loads the new mailbox into
                    ' the property grid.
                    If Not IsDoubled AndAlso Failure = "" Then
                        StatusLabel.Text = "User '" & EditUserTxt.Text & "' has been added. Configure check and reply attributes for the user."
                        SelectedUser = EditUserTxt.Text & "@" & SelectedDomain
                        UserDetails.Text = "User " & SelectedUser
                        Update_UserList()
                        Dim mb As Mailbox = getmailbox(SelectedUser)
                        If Not mb.Equals(Nothing) Then MailboxGrid.SelectedObject = New MailboxProperty(mb.Password, mb.FullName, mb.Description, mb.Quota, mb.Forward, mb.KeepCopy, mb.Enabled)
                    End If
                    ' The selection is cleared and rebuilt so that the added or already existing
                    ' user ends up as the only selected item.
                    UserList.SelectedItems.Clear()
                    SelectedUser = EditUserTxt.Text.Replace("'", "").Replace(";", "") & "@" & SelectedDomain
                    ' The UserList item's Name is the full address. A failed insert leaves no
                    ' item with that key, and nothing is selected.
                    If UserList.Items.ContainsKey(SelectedUser) Then
                        UserList.Items(SelectedUser).Selected = True
                        UserList.Items(SelectedUser).EnsureVisible()
                    End If
                    ' Set after the selection, whose handler writes its own status text.
                    If IsDoubled Then StatusLabel.Text = "User '" & EditUserTxt.Text & "' exists..."
                    If Failure <> "" Then StatusLabel.Text = Failure
                End Try
            End Using
        Else
            ' Reached when the connection string is unset, the name is blank or still the
            ' placeholder, or no domain is selected. The placeholder with a valid connection and
            ' domain sets no message at all.
            If EditUserTxt.Text.Trim = "" Or SelectedDomain = "" Then
                StatusLabel.Text = "Blank User or Domain name"
            Else
                If Not MailManager.isConn_Str_Initialized Then StatusLabel.Text = "Check SQL Connection parameters"
            End If
        End If
    End Sub
    Private Sub User_Add_KeyDown(sender As Object, e As KeyEventArgs) Handles EditUserTxt.KeyDown
        If e.KeyCode = Keys.Return Then
            User_Add_Sub()
        End If
    End Sub
    Private Sub User_Add_Click(sender As Object, e As EventArgs) Handles User_Add.Click
        User_Add_Sub()
    End Sub
    ''' <summary>
    ''' Adds the text of EditDomainTxt as an enabled domain (Enabled = 1), but only after a count
    ''' shows it is not already present. The placeholder "enter domain name" is rejected.
    ''' </summary>
    Private Sub Domain_Add_Sub()
        EditDomainTxt.Text = EditDomainTxt.Text.Trim
        If MailManager.isConn_Str_Initialized AndAlso (EditDomainTxt.Text <> "" AndAlso Not EditDomainTxt.Text.ToLowerInvariant = "enter domain name") Then
            Using SQLiteConn1 As New SQLiteConnection(Conn_Str)
                SQLiteConn1.Open()
                Using SQLiteComm1 As SQLiteCommand = SQLiteConn1.CreateCommand
                    Using SQLiteComm2 As SQLiteCommand = SQLiteConn1.CreateCommand
                        Dim IsDoubled As Boolean = False, Failed As Boolean = False
                        SQLiteComm1.CommandText = "SELECT DISTINCT Count(*) from Domains where Domain=@Domain"
                        SQLiteComm1.Parameters.AddWithValue("@Domain", EditDomainTxt.Text.Replace("'", "").Replace(";", ""))
                        SQLiteComm2.CommandText = "INSERT into Domains (Domain, Enabled) values (@Domain, 1)"
                        SQLiteComm2.Parameters.AddWithValue("@Domain", EditDomainTxt.Text.Replace("'", "").Replace(";", ""))
                        Try
                            If SQLiteComm1.ExecuteScalar > 0 Then IsDoubled = True
                            ' The insert runs through ExecuteReader, and the returned reader is
                            ' not kept.
                            If Not IsDoubled Then SQLiteComm2.ExecuteReader()
                        Catch ex As SQLiteException
                            StatusLabel.Text = ex.Message.Replace(vbNewLine, " : ")
                            Failed = True
                        Finally
                            ' On a SQLite error the Catch has already put the message on the
                            ' status label, and neither branch here overwrites it. A new domain
                            ' becomes SelectedDomain before the lists are rebuilt, so
                            ' Update_DomainList marks it as selected.
                            If Not IsDoubled AndAlso Not Failed Then
                                StatusLabel.Text = "Domain '" & EditDomainTxt.Text & "' has been added. Configure parameters for the domain."
                                SelectedDomain = EditDomainTxt.Text
                                Update_DomainList()
                                Populate_DomainEntryList()
                            ElseIf IsDoubled Then
                                StatusLabel.Text = "Domain '" & EditDomainTxt.Text & "' exists..."
                            End If
                        End Try
                    End Using
                End Using
            End Using
        Else
            ' An unset connection with a blank name reports the blank name. The placeholder with a
            ' valid connection leaves the status unchanged.
            If EditDomainTxt.Text = "" Then
                StatusLabel.Text = "Blank domain name"
            Else
                If Not MailManager.isConn_Str_Initialized Then StatusLabel.Text = "Check SQL Connection parameters"
            End If
        End If
    End Sub
    Private Sub Domain_Add_Click(sender As Object, e As EventArgs) Handles Domain_Add.Click
        Domain_Add_Sub()
    End Sub
    Private Sub Domain_Add_KeyDown(sender As Object, e As KeyEventArgs) Handles EditDomainTxt.KeyDown
        If e.KeyCode = Keys.Return Then
            Domain_Add_Sub()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds DomainList from Domains in ascending order. Each item gets the trimmed domain as
    ''' both Name and Text, so RemoveByKey and ContainsKey work with the plain domain string.
    ''' Returns True after a full read. Returns False with a status message when the connection
    ''' string is unset or a SQLite error occurs.
    ''' </summary>
    Public Function Update_DomainList() As Boolean
        If isConn_Str_Initialized Then
            Using SQLiteConn1 As New SQLiteConnection(Conn_Str)
                Try
                    SQLiteConn1.Open()
                    Dim DomainListViewItem As ListViewItem

                    Using SQLiteComm1 As SQLiteCommand = SQLiteConn1.CreateCommand
                        Dim DomainName As String
                        Dim SQLiteCommReader As SQLiteDataReader
                        SQLiteComm1.CommandText = "SELECT distinct Domain from Domains order by Domain asc"
                        ' The list is cleared before the query executes, so a read that fails
                        ' after this point leaves it empty rather than showing stale domains.
                        DomainList.Items.Clear()
                        SQLiteCommReader = SQLiteComm1.ExecuteReader
                        Using SQLiteCommReader
                            Do While SQLiteCommReader.Read()
                                DomainName = Trim(SQLiteCommReader.Item(0))
                                DomainListViewItem = New ListViewItem
                                DomainListViewItem.Name = DomainName
                                DomainListViewItem.Text = DomainName
                                ' The item matching SelectedDomain is selected before it is added.
                                ' EnsureVisible waits until after Add, once the item belongs to
                                ' the list and has a position to scroll to.
                                If DomainName = SelectedDomain Then
                                    DomainListViewItem.Selected = True
                                End If
                                DomainList.Items.Add(DomainListViewItem)
                                If DomainName = SelectedDomain Then DomainListViewItem.EnsureVisible()

                            Loop
                        End Using
                        Return True
                    End Using

                Catch ex As SQLiteException
                    StatusLabel.Text = "SQL connection failed"
                    Return False
                End Try
            End Using

        End If
        ' Reached only when isConn_Str_Initialized is false, because every path inside the If
        ' either returns or throws.
        StatusLabel.Text = "Check SQL Connection parameters"
        Return False


    End Function
    ''' <summary>
    ''' Deletes the selected users after a Yes/No confirmation. A single selection deletes by
    ''' SelectedUser; several selected items are deleted by each item's Name. Afterwards the list is
    ''' reloaded and its first user becomes the current one.
    ''' </summary>
    Private Sub User_Delete_Sub()
        ' Count is used as a Boolean here, so any non-zero number of selected items passes.
        If UserList.SelectedItems.Count Then
            Select Case MsgBox("Are you sure to delete selected user(s)?", MsgBoxStyle.YesNo, "Delete confirmation")
                Case MsgBoxResult.Yes
                    Using SQLiteConn1 As New SQLiteConnection(Conn_Str)
                        SQLiteConn1.Open()


                        Using SQLiteComm1 As SQLiteCommand = SQLiteConn1.CreateCommand
                            SQLiteComm1.CommandTimeout = 5


                            If UserList.SelectedItems.Count = 1 Then
                                'Delete all user to domain link
                                SQLiteComm1.CommandText = "DELETE from Users where UserName = @UserName"
                                SQLiteComm1.Parameters.AddWithValue("@UserName", SelectedUser)
                                Try
                                    SQLiteComm1.ExecuteNonQuery()
                                Catch ex As SQLiteException
                                    StatusLabel.Text = ex.Message.Replace(vbNewLine, " : ")
                                    ' Exit Sub leaves before the reload at the end, so a failed
                                    ' single delete leaves the list and the grid as they were.
                                    Exit Sub
                                End Try
                                StatusLabel.Text = "User '" & SelectedUser & "' deleted..."
                                UserList.Items.RemoveByKey(SelectedUser)
                                SelectedUser = ""
                                UserDetails.Text = "No user selected"

                                MailboxGrid.SelectedObject = Nothing
                            ElseIf (UserList.SelectedItems.Count > 1) Then
                                Try
                                    ' The command is reused, so its parameters are cleared on each
                                    ' pass; otherwise it would collect one @UserName per user. An
                                    ' exception stops the loop: users already processed stay
                                    ' deleted and the rest remain.
                                    For Each lv As ListViewItem In UserList.SelectedItems
                                        SQLiteComm1.CommandText = "DELETE from Users where UserName = @UserName"
                                        SQLiteComm1.Parameters.Clear()
                                        ' The item's Name holds the full address, the UserName key.
                                        SQLiteComm1.Parameters.AddWithValue("@UserName", lv.Name)
                                        SQLiteComm1.ExecuteNonQuery()
                                    Next

                                    SelectedUser = ""
                                    UserDetails.Text = "No user selected"

                                Catch ex As Exception
                                    StatusLabel.Text = ex.Message.Replace(vbNewLine, " : ")
                                End Try


                            End If

                        End Using
                    End Using
                    ' The grid is cleared on every path that reaches this point, and the user list
                    ' is then reloaded from the database.
                    MailboxGrid.SelectedObject = Nothing
                    Update_UserList()
                    If UserList.Items.Count > 0 Then
                        SelectedUser = UserList.Items(0).Name
                        UserList.Items(0).Font = New Font(UserList.Items(0).Font, FontStyle.Bold)
                        If SelectedUser.ToLower = "default" Then UserList.Items(0).ForeColor = Color.Red
                        UserDetails.Text = "User " & SelectedUser
                        StatusLabel.Text = "User '" & SelectedUser & "' selected..."
                        EditUserTxt.Text = SelectedUser.Replace("@" & SelectedDomain, "")


                        Dim mb As Mailbox = getmailbox(SelectedUser)
                        If Not mb.Equals(Nothing) Then MailboxGrid.SelectedObject = New MailboxProperty(mb.Password, mb.FullName, mb.Description, mb.Quota, mb.Forward, mb.KeepCopy, mb.Enabled)
                    End If
            End Select
        End If

    End Sub
    Private Sub User_Delete_Click(sender As Object, e As EventArgs) Handles User_Delete.Click, DeleteToolStripMenuItem.Click
        User_Delete_Sub()
    End Sub
    ''' <summary>
    ''' Delete removes the selection. Ctrl+C copies the selected user's attributes and enables
    ''' Paste, and Ctrl+V pastes them. Ctrl+A inverts each item's selection rather than selecting
    ''' every item.
    ''' </summary>
    Private Sub User_Delete_KeyDown(sender As Object, e As KeyEventArgs) Handles UserList.KeyDown
        If e.KeyCode = Keys.Delete Then
            User_Delete_Sub()
        ElseIf e.Control Then
            If e.KeyCode = Keys.C Then
                If UserList.SelectedItems.Count Then
                    CopyAttributes()
                    PasteToolStripMenuItem.Enabled = True
                End If
            ElseIf e.KeyCode = Keys.V Then
                PasteActions()
            ElseIf e.KeyCode = Keys.A Then
                For Each lv As ListViewItem In UserList.Items
                    lv.Selected = Not lv.Selected
                Next

            End If
        End If
    End Sub
    ''' <summary>
    ''' Whenever any grid value changes, writes the whole edited MailboxProperty back to the Users
    ''' row of SelectedUser. It then reloads the mailbox so the grid shows the stored values.
    ''' </summary>
    Private Sub PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles MailboxGrid.PropertyValueChanged
        Dim ParsedQuota As Integer
        Dim isOK As Boolean = True
        Dim mp As MailboxProperty = CType(MailboxGrid.SelectedObject, MailboxProperty)


        ' A quota that does not parse as a UShort (0 to 65535) is reset to 0 before it is written;
        ' "-1", "70000" and "abc" all become 0.
        If Not UShort.TryParse(mp.Quota, Globalization.NumberStyles.Integer, Nothing, ParsedQuota) Then mp.Quota = 0
        ' An empty or all-blank password blocks the update unless DiscoveryMode is set.
        If (mp.Password.Trim() = "") AndAlso Not DiscoveryMode Then
            StatusLabel.Text = "Enter a valid password for this mailbox."
            isOK = False
        End If
        If isOK AndAlso isConn_Str_Initialized Then
            Using SQLiteConn2 As New SQLiteConnection(Conn_Str)
                SQLiteConn2.Open()
                Using SQLiteComm1 As SQLiteCommand = SQLiteConn2.CreateCommand
                    ' Quota, KeepCopy and Enabled go into the SQL text directly. KeepCopy and
                    ' Enabled store 1 only for the exact string "Yes" and 0 for anything else. The
                    ' text fields are passed as trimmed parameters, and a Nothing Forward is
                    ' stored as an empty string.
                    SQLiteComm1.CommandText = "UPDATE Users Set Password = @Password,  Fullname = @FullName,  Description = @Description, Quota = " & mp.Quota & ", Forward = @Forward, KeepCopy = " & If(mp.KeepCopy = "Yes", 1, 0) & ", Enabled = " & If(mp.Enabled = "Yes", 1, 0) & " where UserName = @UserName"
                    SQLiteComm1.Parameters.AddWithValue("@Password", mp.Password.Trim())
                    SQLiteComm1.Parameters.AddWithValue("@FullName", mp.FullName.Trim())
                    SQLiteComm1.Parameters.AddWithValue("@Description", mp.Description.Trim())
                    SQLiteComm1.Parameters.AddWithValue("@Forward", If(mp.Forward, ""))
                    SQLiteComm1.Parameters.AddWithValue("@UserName", SelectedUser)
                    SQLiteComm1.ExecuteNonQuery()
                End Using
            End Using
            ' After the reload, the grid shows the values actually stored, such as a quota of 0
            ' after an invalid entry.
            Dim mb As Mailbox = getmailbox(SelectedUser)
            If Not mb.Equals(Nothing) Then MailboxGrid.SelectedObject = New MailboxProperty(mb.Password, mb.FullName, mb.Description, mb.Quota, mb.Forward, mb.KeepCopy, mb.Enabled)


        End If
    End Sub
#End Region

#Region "Deletion users/domains"

    ''' <summary>
    ''' Deletes the selected domains after confirmation. For each one it asks a second time whether
    ''' to send its mailbox folders to the Recycle Bin. The domain's Users rows are deleted whether
    ''' or not the folders are. Two connections are opened, and each carries one command.
    ''' </summary>
    Private Sub Domain_Delete_Sub()
        If DomainList.SelectedItems.Count Then
            Select Case MsgBox("Are you sure to delete selected Domain(s)?", MsgBoxStyle.YesNo, "Delete confirmation")
                Case MsgBoxResult.Yes
                    Using SQLiteConn1 As New SQLiteConnection(Conn_Str)
                        SQLiteConn1.Open()
                        Using SQLiteConn2 As New SQLiteConnection(Conn_Str)
                            SQLiteConn2.Open()

                            Using SQLiteComm1 As SQLiteCommand = SQLiteConn1.CreateCommand
                                SQLiteComm1.CommandTimeout = 5
                                SQLiteComm1.CommandText = "DELETE from Domains where Domain = @Domain"
                                SQLiteComm1.Parameters.AddWithValue("@Domain", SelectedDomain)
                                Using SQLiteComm2 As SQLiteCommand = SQLiteConn2.CreateCommand
                                    SQLiteComm2.CommandTimeout = 5
                                    ' A single selection works on SelectedDomain rather than on
                                    ' the selected item's text.
                                    If DomainList.SelectedItems.Count = 1 Then
                                        Try


                                            ' The Domains row is removed first. The Users rows are
                                            ' still in place, so the query below can list the
                                            ' folders before those rows are deleted.
                                            SQLiteComm1.ExecuteReader()
                                            If MsgBox("Do you want to delete mailboxes domain '" & SelectedDomain & "'?", MsgBoxStyle.YesNo, "Delete confirmation") = MsgBoxResult.Yes Then
                                                SQLiteComm2.CommandText = "SELECT UserName from Users where Domain=@Domain"
                                                SQLiteComm2.Parameters.AddWithValue("@Domain", SelectedDomain)
                                                Using SQLiteCommReader As SQLiteDataReader = SQLiteComm2.ExecuteReader
                                                    While SQLiteCommReader.Read()
                                                        ' Each mailbox folder is MailBoxDirectory plus the
                                                        ' full user name.
                                                        clearFolder(MailBoxDirectory & "\" & Trim(SQLiteCommReader.Item(0)))
                                                    End While

                                                End Using

                                            End If
                                            ' SQLiteComm2 already holds @Domain from the folder
                                            ' query whenever the folders were requested, so its
                                            ' parameters are cleared before it is added again.
                                            SQLiteComm2.CommandText = "DELETE from Users where Domain = @Domain"
                                            SQLiteComm2.Parameters.Clear()
                                            SQLiteComm2.Parameters.AddWithValue("@Domain", SelectedDomain)
                                            SQLiteComm2.ExecuteReader()
                                        Catch ex As SQLiteException
                                            StatusLabel.Text = ex.Message.Replace(vbNewLine, " : ")
                                            ' Exit Sub skips every refresh, including the user
                                            ' list reload at the end.
                                            Exit Sub
                                        End Try
                                        StatusLabel.Text = "Domain '" & SelectedDomain & "' deleted..."
                                        DomainList.Items.RemoveByKey(SelectedDomain)
                                        Populate_DomainEntryList()
                                        Update_DomainList()

                                    ElseIf DomainList.SelectedItems.Count > 1 Then
                                        Try
                                            For Each lv As ListViewItem In DomainList.SelectedItems
                                                ' In a multiple deletion, items whose text is
                                                ' exactly "Default" are skipped; the comparison is
                                                ' case-sensitive.
                                                If lv.SubItems(0).Text <> "Default" Then
                                                    SQLiteComm1.CommandText = "DELETE from Domains where Domain = @Domain"
                                                    SQLiteComm1.Parameters.Clear()
                                                    SQLiteComm1.Parameters.AddWithValue("@Domain", lv.SubItems(0).Text)
                                                    SQLiteComm1.ExecuteNonQuery()
                                                    If MsgBox("Do you want to delete mailboxes domain '" & lv.SubItems(0).Text & "'?", MsgBoxStyle.YesNo, "Delete confirmation") = MsgBoxResult.Yes Then
                                                        ' SQLiteComm1 is reused for the query, and its
                                                        ' @Domain parameter still holds this item's domain
                                                        ' from the delete just above.
                                                        SQLiteComm1.CommandText = "SELECT UserName from Users where Domain=@Domain"
                                                        Using SQLiteCommReader As SQLiteDataReader = SQLiteComm1.ExecuteReader
                                                            While SQLiteCommReader.Read()
                                                                clearFolder(MailBoxDirectory & "\" & Trim(SQLiteCommReader.Item(0)))
                                                            End While

                                                        End Using
                                                    End If

                                                    SQLiteComm2.CommandText = "DELETE from Users where Domain = @Domain"
                                                    SQLiteComm2.Parameters.Clear()
                                                    SQLiteComm2.Parameters.AddWithValue("@Domain", lv.SubItems(0).Text)
                                                    SQLiteComm2.ExecuteNonQuery()
                                                End If
                                            Next
                                            Populate_DomainEntryList()
                                            Update_DomainList()
                                        Catch ex As Exception
                                            StatusLabel.Text = ex.Message.Replace(vbNewLine, " : ")
                                        End Try
                                    End If
                                End Using
                            End Using
                        End Using
                    End Using
                    ' Runs after either branch completes, so users of removed domains disappear
                    ' from the user list.
                    Update_UserList()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Sends the folder to the Recycle Bin and shows only error dialogs. Any exception, such as one
    ''' for a folder that does not exist, is ignored so that one missing mailbox does not stop the
    ''' calling loop.
    ''' </summary>
    Private Sub clearFolder(Folder As String)
        Try
            FileIO.FileSystem.DeleteDirectory(Folder, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        Catch
        End Try
    End Sub
    Private Sub Domain_Delete_Click(sender As Object, e As EventArgs) Handles Domain_Delete.Click
        Domain_Delete_Sub()
    End Sub

    ''' <summary>
    ''' Ctrl+A inverts each item's selection, as in the user list.
    ''' </summary>
    Private Sub Domain_Delete_KeyDown(sender As Object, e As KeyEventArgs) Handles DomainList.KeyDown
        If e.KeyCode = Keys.Delete Then
            Domain_Delete_Sub()
        ElseIf e.Control Then
            If e.KeyCode = Keys.A Then
                For Each lv As ListViewItem In DomainList.Items
                    lv.Selected = Not lv.Selected
                Next

            End If
        End If
    End Sub
#End Region



End Class
