Imports Xunit
Imports dllCommon_cj

''' <summary>
''' Ciphertext from one instance decrypts in a fresh instance built from the same key text, so the
''' result depends only on the key, and the Chinese characters survive the round trip.
''' </summary>
Public Class claDESCryptTests
    <Fact>
    Public Sub EncryptThenDecryptGivesTheText()
        Dim oCrypt As New claDESCrypt("key 1")
        Dim cCipher As String = oCrypt.EncryptData("text 中文")
        Assert.NotEqual("text 中文", cCipher)
        Assert.Equal("text 中文", New claDESCrypt("key 1").DecryptData(cCipher))
    End Sub

    <Fact>
    Public Sub WrongKeyOrBadTextGivesNothing()
        Dim cCipher As String = New claDESCrypt("key 1").EncryptData("text")
        ' A different key, or text that is not Base64, makes DecryptData return Nothing instead of
        ' throwing.
        Assert.Null(New claDESCrypt("key 2").DecryptData(cCipher))
        Assert.Null(New claDESCrypt("key 1").DecryptData("not base64!"))
    End Sub
End Class
