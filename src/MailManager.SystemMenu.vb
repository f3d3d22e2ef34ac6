Imports System.Threading

Partial Public Class MailManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the About and service system-menu ids itself. Every other message falls through to
    ''' the base form's handling.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_SYSCOMMAND Then
            Select Case m.WParam.ToInt32()
                Case IDM_About
                    ' Shows the About box by setting Visible, so it is not shown as a modal
                    ' dialog.
                    My.Forms.AboutBox.Visible = True
                    Return
                Case IDM_Service
                    Try
                        ' Toggles the service: a status of exactly "Started" stops it, and any
                        ' other status starts it.
                        If ServiceStatus = "Started" Then
                            Thread.Sleep(1000)
                            ServiceController.Stop()
                        Else
                            ServiceController.Start()
                            ' The status becomes "Starting" only when Start returns without
                            ' throwing.
                            ServiceStatus = "Starting"
                        End If
                        OldMessage = StatusLabel.Text
                    Catch ex As Exception
                        Dim s As String = ""
                        ' When the start or stop call throws, the service's actual state is found
                        ' by enumerating every Win32_Service instance and matching its Name.
                        Using o As New System.Management.ManagementClass("Win32_Service")
                            For Each Y As System.Management.ManagementObject In o.GetInstances()
                                If Y.GetPropertyValue("Name").ToString = "BeltaraSMTP" Then
                                    ' The state is lowercased, so a State of "Running" gives a
                                    ' message ending "is running".
                                    s = "NorvoTor Service is " & Y.GetPropertyValue("State").ToString.ToLowerInvariant
                                    Exit For
                                End If
                            Next
                        End Using
                        ' An empty s means no Win32_Service instance matched the name, so the
                        ' exception text is shown instead.
                        If s <> "" Then
                            StatusLabel.Text = s
                        Else
                            StatusLabel.Text = ex.Message
                        End If
                    End Try
                    ' Returning skips MyBase.WndProc, so Windows does no default system-command
                    ' handling for this id.
                    Return
            End Select
        End If
        MyBase.WndProc(m)
    End Sub

End Class
