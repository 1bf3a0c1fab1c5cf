Imports BusAppsClasses

Public Class EncryptionTests

    <Fact>
    Public Sub DesRoundTripWithItsOwnKeyAndIV()
        Dim enc As New Security.Encyrption With {.TextToEncrypt = "s3cret pass"}
        ' Encrypt returns raw bytes and leaves the key and IV it used on enc.Key, which the lines
        ' below copy.
        Dim cipher As Byte() = enc.Encrypt()
        Assert.NotEqual(Text.Encoding.UTF8.GetBytes("s3cret pass"), cipher)

        ' A second instance decrypts with the key and IV stored beside the cipher, as the data is kept.
        Dim dec As New Security.Encyrption With {.TextToDecrypt = cipher}
        ' Both the key and the IV must be copied. The next test shows that a second instance using
        ' its own key does not give the text back.
        dec.Key.Key = enc.Key.Key
        dec.Key.IV = enc.Key.IV
        Assert.Equal("s3cret pass", dec.Decrypt())
    End Sub

    <Fact>
    Public Sub DesDecryptWithoutCipherGivesEmptyAndWrongKeyFails()
        ' With no cipher set, Decrypt returns an empty string rather than throwing.
        Assert.Equal(String.Empty, New Security.Encyrption().Decrypt())

        Dim enc As New Security.Encyrption With {.TextToEncrypt = "s3cret pass"}
        Dim dec As New Security.Encyrption With {.TextToDecrypt = enc.Encrypt()}
        Dim decrypted As String = Nothing
        ' A wrong key may either throw CryptographicException or produce other text. Both are
        ' accepted, and only getting the original text back fails the test.
        Try
            decrypted = dec.Decrypt()
        Catch ex As System.Security.Cryptography.CryptographicException
        End Try
        Assert.NotEqual("s3cret pass", decrypted)
    End Sub

    <Fact>
    Public Sub PasswordRoundTrip()
        Dim enc As New Password.Encryption With {.TextToEncrypt = "abcXYZ09"}
        Dim cipher As String = enc.Encrypt()
        Assert.NotEqual("abcXYZ09", cipher)
        Dim dec As New Password.Encryption With {.TextToDecrypt = cipher}
        Assert.Equal("abcXYZ09", dec.Decrypt())
        ' Empty input encrypts to an empty string rather than to a cipher.
        Assert.Equal(String.Empty, New Password.Encryption With {.TextToEncrypt = ""}.Encrypt())

        ' A trailing space begins the cipher; a character past 255, or a long text, shifts past 255.
        For Each plain In {"pass word ", "Paß€", New String("z"c, 200)}
            cipher = New Password.Encryption With {.TextToEncrypt = plain}.Encrypt()
            ' Each case must decrypt back to exactly the text that went in.
            Assert.Equal(plain, New Password.Encryption With {.TextToDecrypt = cipher}.Decrypt())
        Next
    End Sub

End Class
