Imports System.Data.SQLite
Imports System.Reflection
Imports System.Runtime.ExceptionServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program's main form as the application framework does, through its default instance,
''' on one UI thread that all tests share, in the test folder, where the program keeps its settings,
''' database, mail folders, event log, firewall rules and the stand-in service manager's state.
''' </summary>
Public Module Program
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>The buttons that the user clicks on the next message boxes, in turn.</summary>
    Public ReadOnly Answers As New Queue(Of String)
    Private UI As Control

    ''' <summary>Runs Action on the UI thread and hands back what it throws.</summary>
    Public Sub OnUI(ByVal Action As Action)
        If UI Is Nothing Then
            Dim Ready As New ManualResetEvent(False)
            Dim UIThread As New Thread(Sub() RunUI(Ready)) With {.IsBackground = True}
            UIThread.SetApartmentState(ApartmentState.STA)
            UIThread.Start()
            Ready.WaitOne()
        End If
        Dim Failure As Exception = Nothing
        UI.Invoke(New MethodInvoker(Sub()
                                        Try
                                            Action()
                                        Catch ex As Exception
                                            Failure = ex
                                        End Try
                                    End Sub))
        If Failure IsNot Nothing Then ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    Private Sub RunUI(ByVal Ready As ManualResetEvent)
        UI = New Control()
        UI.CreateControl()
        Dim Answering As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
        AddHandler Answering.Tick, AddressOf AnswerMessageBox
        Ready.Set()
        Application.Run()
    End Sub

    Private Sub AnswerMessageBox(ByVal sender As Object, ByVal e As EventArgs)
        If Answers.Count = 0 Then Return
        For Each Box As Form In Application.OpenForms.Cast(Of Form).ToList()
            For Each Choice As Button In Box.Controls.OfType(Of Button)()
                If Choice.Text.Replace("&", "") = Answers.Peek() Then
                    Answers.Dequeue()
                    Choice.PerformClick()
                    Return
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Starts the program as a new process would: Fresh clears the folder of what earlier starts
    ''' left. The mail service is installed, stopped, with the start mode Mode.
    ''' </summary>
    Public Function Start(ByVal Fresh As Boolean, Optional ByVal Mode As String = "Auto") As Global.MailManager.MailManager
        If Fresh Then
            For Each Name As String In {"BeltaraSMTP.db3", "BeltaraSMTP.ini", "BeltaraSMTP.old.ini", "firewall.rules"}
                File.Delete(Path.Combine(Folder, Name))
            Next
            For Each Name As String In {"MailBoxes", "MailQue", "EventLog"}
                If Directory.Exists(Path.Combine(Folder, Name)) Then Directory.Delete(Path.Combine(Folder, Name), True)
            Next
        End If
        Directory.CreateDirectory(Path.Combine(Folder, "EventLog", "Application"))
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & Path.Combine(Folder, "EventLog"))
        File.WriteAllText(Path.Combine(Folder, "services.state"), "BeltaraSMTP" & vbTab & "Stopped" & vbTab & Mode & vbLf)
        Environment.CurrentDirectory = Folder
        ' A new process starts with the shared fields as they are declared.
        GetType(Global.MailManager.MailManager).TypeInitializer.Invoke(Nothing, Nothing)
        Dim Form As Global.MailManager.MailManager = Nothing
        OnUI(Sub()
                 Form = Global.MailManager.My.MyProject.Forms.MailManager
                 Form.Show()
             End Sub)
        Return Form
    End Function

    Public Sub Close(ByVal Form As Global.MailManager.MailManager)
        OnUI(Sub() Form.Close())
    End Sub

    ''' <summary>A user's click: the control must be enabled, and raises Click as a click does.</summary>
    Public Sub Click(ByVal Target As Object)
        Dim Item As ToolStripItem = TryCast(Target, ToolStripItem)
        Assert.True(If(Item IsNot Nothing, Item.Enabled, DirectCast(Target, Control).Enabled), "disabled")
        Target.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {EventArgs.Empty})
    End Sub

    ''' <summary>The stand-in service manager's line for the mail service: Name, State, StartMode.</summary>
    Public Function Service() As String()
        Return File.ReadAllText(Path.Combine(Folder, "services.state")).Trim().Split(ControlChars.Tab)
    End Function

    ''' <summary>The first value of a query on the program's database.</summary>
    Public Function Query(ByVal Sql As String) As Object
        Using Connection As New SQLiteConnection("Data Source=" & Path.Combine(Folder, "BeltaraSMTP.db3"))
            Connection.Open()
            Using Command As SQLiteCommand = Connection.CreateCommand()
                Command.CommandText = Sql
                Return Command.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>Waits up to ten seconds for Condition, checked on the UI thread.</summary>
    Public Function WaitFor(ByVal Condition As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 100
            Dim Met As Boolean = False
            OnUI(Sub() Met = Condition())
            If Met Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function
End Module
