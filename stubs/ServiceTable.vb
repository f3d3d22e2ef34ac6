' Stand-in for Windows' service manager, shared by the System.ServiceProcess and System.Management
' stand-ins. It keeps the installed services in one small file beside the program, a line each:
' Name, State ("Running" or "Stopped") and StartMode ("Auto", "Manual" or "Disabled"), tab
' separated, so that every process that reads it sees the same services.
' The mail service itself is a host program and is not rebuilt: its stand-in only writes an
' Information entry under its own name to the Application event log when it starts or stops.
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO

Friend Module ServiceTable

    Friend ReadOnly Property StateFile As String
        Get
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "services.state")
        End Get
    End Property

    ''' <summary>Each installed service as {Name, State, StartMode}.</summary>
    Friend Function Services() As List(Of String())
        Dim Result As New List(Of String())
        If File.Exists(StateFile) Then
            For Each Line As String In File.ReadAllLines(StateFile)
                Dim Fields() As String = Line.Split(ControlChars.Tab)
                If Fields.Length = 3 Then Result.Add(Fields)
            Next
        End If
        Return Result
    End Function

    ''' <summary>The service's fields, or Nothing when it is not installed.</summary>
    Friend Function Find(ByVal Name As String) As String()
        For Each Service As String() In Services()
            If String.Equals(Service(0), Name, StringComparison.OrdinalIgnoreCase) Then Return Service
        Next
        Return Nothing
    End Function

    ''' <summary>Stores one field (1 State, 2 StartMode) of an installed service.</summary>
    Friend Sub Store(ByVal Name As String, ByVal Field As Integer, ByVal Value As String)
        Dim All As List(Of String()) = Services()
        Dim Lines As New List(Of String)
        For Each Service As String() In All
            If String.Equals(Service(0), Name, StringComparison.OrdinalIgnoreCase) Then Service(Field) = Value
            Lines.Add(String.Join(ControlChars.Tab, Service))
        Next
        File.WriteAllLines(StateFile, Lines)
    End Sub

    ''' <summary>
    ''' Starts or stops a service as Windows does: an unknown service, or one already in the asked
    ''' state, throws InvalidOperationException.
    ''' </summary>
    Friend Sub ChangeState(ByVal Name As String, ByVal Start As Boolean)
        Dim Service As String() = Find(Name)
        If Service Is Nothing Then
            Throw New InvalidOperationException("Service " & Name & " was not found on computer '.'.")
        End If
        If Start = (Service(1) = "Running") Then
            Throw New InvalidOperationException("Cannot " & If(Start, "start", "stop") & " service " & Name & " on computer '.'.")
        End If
        Store(Name, 1, If(Start, "Running", "Stopped"))
        Try
            If Not EventLog.SourceExists(Service(0)) Then EventLog.CreateEventSource(Service(0), "Application")
            EventLog.WriteEntry(Service(0), "Service " & If(Start, "started", "stopped") & " successfully.", EventLogEntryType.Information)
        Catch
        End Try
    End Sub

End Module
