' Stand-in for the framework's System.ServiceProcess, whose ServiceController Mono cannot make.
' It keeps the framework's names and signatures for the members that MailManager calls, and reads
' and changes the services in ServiceTable's state file.
Imports System.ComponentModel

Namespace System.ServiceProcess

    Public Enum ServiceControllerStatus
        Stopped = 1
        Running = 4
    End Enum

    Public Class ServiceController
        Inherits Component

        Public Property ServiceName As String = ""

        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                Dim Service As String() = ServiceTable.Find(ServiceName)
                If Service Is Nothing Then
                    Throw New InvalidOperationException("Service " & ServiceName & " was not found on computer '.'.")
                End If
                Return If(Service(1) = "Running", ServiceControllerStatus.Running, ServiceControllerStatus.Stopped)
            End Get
        End Property

        Public Sub Start()
            ServiceTable.ChangeState(ServiceName, True)
        End Sub

        Public Sub [Stop]()
            ServiceTable.ChangeState(ServiceName, False)
        End Sub

        Public Sub WaitForStatus(ByVal desiredStatus As ServiceControllerStatus)
            Do Until Status = desiredStatus
                Threading.Thread.Sleep(250)
            Loop
        End Sub
    End Class

End Namespace
