Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Reversible encryption of settings values such as stored passwords. The key text is hashed into
''' an AES key; the result is Base64 text, so a registry string value holds it. Encrypting the same
''' text with the same key gives the same result, so a stored value can be compared with a new one.
''' </summary>
Public Module modEncryption

    ''' <summary>
    ''' Replaces Data with its encrypted form. Reserved is kept for the call form and has no effect.
    ''' On failure Data stays as it was and ErrorText receives what went wrong.
    ''' </summary>
    Public Sub Encrypt(ByRef Data As String, ByVal Key As String, Optional ByVal Reserved As Object = Nothing, Optional ByRef ErrorText As String = "")
        Try
            Using oAes As Aes = CreateCipher(Key)
                Dim abPlain() As Byte = Encoding.UTF8.GetBytes(Data)
                Dim abCipher() As Byte = oAes.CreateEncryptor().TransformFinalBlock(abPlain, 0, abPlain.Length)
                Dim abMac() As Byte = Signature(Key, abCipher)
                Data = Convert.ToBase64String(abCipher.Concat(abMac).ToArray())
            End Using
        Catch ex As Exception
            ErrorText = (ErrorText & " " & ex.Message).Trim()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces Data with the text that Encrypt took with the same key. Data that was not encrypted
    ''' with this key is left as it was and ErrorText receives what went wrong.
    ''' </summary>
    Public Sub Decrypt(ByRef Data As String, ByVal Key As String, Optional ByRef ErrorText As String = "")
        Try
            Dim abAll() As Byte = Convert.FromBase64String(Data)
            If abAll.Length < MAC_LENGTH Then Throw New CryptographicException("The data is too short to be encrypted.")
            Dim abCipher() As Byte = abAll.Take(abAll.Length - MAC_LENGTH).ToArray()
            If Not Signature(Key, abCipher).SequenceEqual(abAll.Skip(abCipher.Length)) Then
                Throw New CryptographicException("The data was not encrypted with this key.")
            End If
            Using oAes As Aes = CreateCipher(Key)
                Data = Encoding.UTF8.GetString(oAes.CreateDecryptor().TransformFinalBlock(abCipher, 0, abCipher.Length))
            End Using
        Catch ex As Exception
            ErrorText = (ErrorText & " " & ex.Message).Trim()
        End Try
    End Sub

    Private Const MAC_LENGTH As Integer = 32

    Private Function CreateCipher(ByVal Key As String) As Aes
        Dim abHash() As Byte
        Using oSha As SHA256 = SHA256.Create()
            abHash = oSha.ComputeHash(Encoding.UTF8.GetBytes(Key))
        End Using
        Dim oAes As Aes = Aes.Create()
        oAes.Key = abHash
        oAes.IV = abHash.Take(16).ToArray()
        Return oAes
    End Function

    Private Function Signature(ByVal Key As String, ByVal abCipher() As Byte) As Byte()
        Using oMac As New HMACSHA256(Encoding.UTF8.GetBytes(Key))
            Return oMac.ComputeHash(abCipher)
        End Using
    End Function

End Module
