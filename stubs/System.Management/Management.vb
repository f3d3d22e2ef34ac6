' Stand-in for the framework's System.Management (WMI), whose calls Mono does not implement. It
' keeps the framework's names and signatures for the members that MailManager calls. Win32_Service
' instances come from ServiceTable's state file; other classes have no instances here.
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Namespace System.Management

    Public Class ManagementPath
        Public Property Server As String = "."
        Public Property NamespacePath As String = "root\CIMV2"
        Public Property RelativePath As String = ""

    End Class

    Public Class ManagementBaseObject
        Inherits Component

        Friend Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Function GetPropertyValue(ByVal propertyName As String) As Object
            ' An unknown property throws ArgumentException in this stub, where the framework
            ' throws ManagementException with a NotFound error code.
            If Not Properties.ContainsKey(propertyName) Then Throw New ArgumentException("Not found", propertyName)
            Return Properties(propertyName)
        End Function

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Return GetPropertyValue(propertyName)
            End Get
        End Property
    End Class

    Public Class ManagementObject
        Inherits ManagementBaseObject

        Friend ClassName As String = ""

        Public Sub New()
        End Sub

        ''' <summary>A path such as Win32_service.Name='X' names one instance.</summary>
        Public Sub New(ByVal path As ManagementPath)
            Dim Parts As Match = Regex.Match(path.RelativePath, "^(\w+)(?:\.Name\s*=\s*'([^']*)')?$", RegexOptions.IgnoreCase)
            ClassName = Parts.Groups(1).Value
            If Parts.Groups(2).Success AndAlso String.Equals(ClassName, "Win32_Service", StringComparison.OrdinalIgnoreCase) Then
                Dim Service As String() = ServiceTable.Find(Parts.Groups(2).Value)
                ' An unknown service throws InvalidOperationException here as the object is built,
                ' where the framework binds lazily and throws ManagementException on first access.
                If Service Is Nothing Then Throw New InvalidOperationException("Not found")
                Load(Service)
            End If
        End Sub

        Friend Sub Load(ByVal Service As String())
            ClassName = "Win32_Service"
            Properties("Name") = Service(0)
            Properties("State") = Service(1)
            Properties("StartMode") = Service(2)
        End Sub

        ''' <summary>Win32_Service's ChangeStartMode: returns 0, or 21 for an unknown mode.</summary>
        Public Function InvokeMethod(ByVal methodName As String, ByVal args As Object()) As Object
            If methodName = "ChangeStartMode" AndAlso Properties.ContainsKey("Name") Then
                Dim Mode As String = CStr(args(0))
                Select Case Mode
                    Case "Automatic" : Mode = "Auto"
                    Case "Manual", "Disabled"
                    ' Only Automatic, Manual and Disabled are accepted in this stub. Win32_Service
                    ' also accepts Boot and System, which this stub answers with 21.
                    Case Else : Return 21UI
                End Select
                ServiceTable.Store(CStr(Properties("Name")), 2, Mode)
                Properties("StartMode") = Mode
                Return 0UI
            End If
            ' Any other method throws InvalidOperationException in this stub, where the framework
            ' throws ManagementException.
            Throw New InvalidOperationException("Invalid method")
        End Function
    End Class

    Public Class ManagementClass
        Inherits ManagementObject

        Public Sub New(ByVal path As String)
            ClassName = path
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            Return Instances(ClassName)
        End Function

        Friend Shared Function Instances(ByVal ClassName As String) As ManagementObjectCollection
            Dim Found As New List(Of ManagementBaseObject)
            If String.Equals(ClassName, "Win32_Service", StringComparison.OrdinalIgnoreCase) Then
                For Each Service As String() In ServiceTable.Services()
                    Dim Instance As New ManagementObject()
                    Instance.Load(Service)
                    Found.Add(Instance)
                Next
            End If
            Return New ManagementObjectCollection(Found)
        End Function
    End Class

    Public Class ManagementObjectSearcher
        Inherits Component

        Private Query As String

        Public Sub New(ByVal queryString As String)
            Query = queryString
        End Sub

        Public Sub New(ByVal scope As String, ByVal queryString As String)
            ' The scope argument is ignored, so every query reads ServiceTable's state file
            ' whatever scope is given.
            Query = queryString
        End Sub

        ''' <summary>Answers "SELECT * FROM Class" with every instance of that class.</summary>
        Public Function [Get]() As ManagementObjectCollection
            Return ManagementClass.Instances(Regex.Match(Query, "\bFROM\s+(\w+)", RegexOptions.IgnoreCase).Groups(1).Value)
        End Function
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable, IDisposable

        Private Items As List(Of ManagementBaseObject)

        Friend Sub New(ByVal Found As List(Of ManagementBaseObject))
            Items = Found
        End Sub

        Public Function GetEnumerator() As ManagementObjectEnumerator
            Return New ManagementObjectEnumerator(Items)
        End Function

        Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Class ManagementObjectEnumerator
            Implements IEnumerator, IDisposable

            Private Items As List(Of ManagementBaseObject)
            Private Index As Integer = -1

            Friend Sub New(ByVal Found As List(Of ManagementBaseObject))
                Items = Found
            End Sub

            Public ReadOnly Property Current As ManagementBaseObject
                Get
                    Return Items(Index)
                End Get
            End Property

            Private ReadOnly Property IEnumerator_Current As Object Implements IEnumerator.Current
                Get
                    Return Current
                End Get
            End Property

            Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
                Index += 1
                Return Index < Items.Count
            End Function

            Public Sub Reset() Implements IEnumerator.Reset
                Index = -1
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
            End Sub
        End Class
    End Class

End Namespace
