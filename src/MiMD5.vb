Imports System.Security.Cryptography

''' <summary>
''' MD5 digest of a byte array: set ValueAsByte, then read FingerPrint.
''' </summary>
Public Class MiMD5
    Public Property ValueAsByte As Byte()

    Public ReadOnly Property FingerPrint As Byte()
        Get
            Using Hasher As MD5 = MD5.Create()
                Return Hasher.ComputeHash(ValueAsByte)
            End Using
        End Get
    End Property
End Class
