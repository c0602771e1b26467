Imports Galtarix.Shared

Public Class EncryptionTests

    <Fact>
    Public Sub DecryptGivesBackWhatEncryptStored()
        ' Non-ASCII text checks that the UTF-8 round trip keeps every character.
        Dim sData As String = "Pa55 wörd"
        Dim sError As String = ""
        ' The empty third argument skips Reserved, which has no effect.
        modEncryption.Encrypt(sData, "key one", , sError)
        Assert.NotEqual("Pa55 wörd", sData)
        Dim sAgain As String = "Pa55 wörd"
        modEncryption.Encrypt(sAgain, "key one", , sError)
        ' The same text and key give the same cipher text, so stored values can be compared.
        Assert.Equal(sAgain, sData)
        modEncryption.Decrypt(sData, "key one", sError)
        Assert.Equal("Pa55 wörd", sData)
        Assert.Equal("", sError)
    End Sub

    <Fact>
    Public Sub WrongKeyLeavesDataAndReportsError()
        Dim sData As String = "secret"
        modEncryption.Encrypt(sData, "key one")
        Dim sStored As String = sData
        ' Preset text shows Decrypt appends its message after a space rather than replacing
        ' ErrorText.
        Dim sError As String = "Decryption failed."
        modEncryption.Decrypt(sData, "key two", sError)
        ' A wrong key fails the signature check, so Data keeps its encrypted value.
        Assert.Equal(sStored, sData)
        Assert.StartsWith("Decryption failed. ", sError)
    End Sub

End Class
