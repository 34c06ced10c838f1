Imports System.Security.Cryptography
Imports System.IO

''' <summary>
''' Encryption class using the Rijndael algorithm.
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class RijndaelEncryptor

    Private Rij As Rijndael
    Private bufferSize As Integer = 8192

    ''' <summary>
    ''' Key and IV go straight to the Rijndael setters, which throw on unsupported lengths.
    ''' </summary>
    Public Sub New(ByVal Key() As Byte, ByVal IV() As Byte)
        Rij = Rijndael.Create()
        Rij.Key = Key
        Rij.IV = IV
    End Sub
End Class
