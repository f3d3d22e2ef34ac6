Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Partial Public Class MailManager
''' <summary>
''' Holds assemblies loaded from embedded resources, keyed by full name, so the resolve handler can
''' hand them back.
''' </summary>
Public Class EmbeddedAssembly
    Private Shared dic As Dictionary(Of String, System.Reflection.Assembly) = Nothing

    ''' <summary>
    ''' Tries an in-memory load first, then falls back to a temp file. Loading the same assembly
    ''' twice throws from dic.Add, since the key already exists.
    ''' </summary>
    Public Shared Sub Load(ByVal embeddedResource As String, ByVal fileName As String)
        If dic Is Nothing Then
            dic = New Dictionary(Of String, Assembly)
        End If
        Dim assemblyData() As Byte = Nothing
        Dim asm As System.Reflection.Assembly = Nothing
        Dim currentAsm As Assembly = Assembly.GetExecutingAssembly()

        Using stm As System.IO.Stream = currentAsm.GetManifestResourceStream(embeddedResource)
            ' Either the file is not existed or it is not mark as embedded resource  
            If stm Is Nothing Then
                Throw New Exception(embeddedResource & " is not found.")
            End If

            ' Get byte[] from the file from within the embedded resource
            ReDim assemblyData(CInt(stm.Length - 1))
            stm.Read(assemblyData, 0, CInt(stm.Length))
            Try
                ' Add the assembly/dll into dictionary
                asm = Assembly.Load(assemblyData)
                dic.Add(asm.FullName, asm)
                ' Skips the temp-file path once the in-memory load succeeds.
                Return
            Catch
                ' Purposely do nothing  
                ' Unmanaged dll or assembly cannot be loaded directly from byte[]   
                ' Let the process fall through for next part 
            End Try
        End Using

        ' Some assembly are actually a unmanaged assembly or a prebuilt dll file  
        ' Those will threw exception on the above call   
        Dim isFileWritten As Boolean = False
        Dim filePath As String = ""
        Using sha As New SHA1CryptoServiceProvider
            ' Get the hash value from embedded Resource  
            Dim hashEmbedded As String = BitConverter.ToString(sha.ComputeHash(assemblyData)).Replace("-", String.Empty)

            ' GetTempPath ends with a separator, so the file name is appended directly.
            filePath = System.IO.Path.GetTempPath() & fileName

            ' A file with the same SHA-1 hash is reused, not rewritten.
            If File.Exists(filePath) Then
                ' Do not unnecessary write the file, if the same dll/file exists   
                Dim assemblyDataDisk() As Byte = File.ReadAllBytes(filePath)
                Dim hashDisk As String = BitConverter.ToString(sha.ComputeHash(assemblyDataDisk)).Replace("-", String.Empty)
                ' Compare both hash value, only if both hash value is the same, we do not need to write the file  
                If (hashEmbedded = hashDisk) Then isFileWritten = True Else isFileWritten = False
            Else
                isFileWritten = False
            End If
        End Using

        If isFileWritten = False Then
            ' Write content of assembly/dll to temporary directory
            File.WriteAllBytes(filePath, assemblyData)
        End If

        ' If this is unmanaged assembly, it will load change to load from a file 
        asm = Assembly.LoadFile(filePath)
        ' Add the assembly/dll into dictionary   
        dic.Add(asm.FullName, asm)
        Return
    End Sub

    Public Shared Function [Get](ByVal assemblyFullName As String) As Assembly
        ' Returning Nothing tells the runtime this handler cannot supply the assembly.
        If dic Is Nothing OrElse dic.Count = 0 Then Return Nothing

        ' Must match the full name exactly, including version, culture and public key token.
        If dic.ContainsKey(assemblyFullName) Then
            Return dic(assemblyFullName)
        End If
        Return Nothing
    End Function
End Class
End Class
