''' <summary>
''' Shown by the application framework while MailManager_Load runs. Load calls PerformProgress and
''' DisplayProgress from its own thread, so each call is passed to the thread that owns the window.
''' </summary>
Public NotInheritable Class SplashScreen
    Inherits System.Windows.Forms.Form

    Private ProgressLabel As New Label With {.Dock = DockStyle.Bottom, .Height = 20, .Text = "Loading..."}
    Private Progress As New ProgressBar With {.Dock = DockStyle.Bottom, .Height = 16, .Maximum = 8, .Step = 1}
    Private TitleLabel As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font("Arial", 16, FontStyle.Bold)}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(360, 160)
        ShowInTaskbar = False
        TitleLabel.Text = My.Application.Info.Title & " " & My.Application.Info.Version.ToString
        Controls.AddRange(New Control() {TitleLabel, Progress, ProgressLabel})
    End Sub

    Public Sub PerformProgress()
        If InvokeRequired Then
            Invoke(New MethodInvoker(AddressOf PerformProgress))
        Else
            Progress.PerformStep()
        End If
    End Sub

    Public Sub DisplayProgress(ByVal Text As String)
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf DisplayProgress), Text)
        Else
            ProgressLabel.Text = Text
            ProgressLabel.Refresh()
        End If
    End Sub
End Class
