Imports System.Security.Cryptography
Imports System.IO

Namespace Security
	'EXPIRENCE in project 26319
	Public Class Encyrption
        Private _TextToEncrypt As String
        Private _TextToDecrypt() As Byte
        ''' <summary>
        ''' A new provider carries its own generated key and IV; Decrypt only recovers text
        ''' encrypted with the same key and IV, so share this instance or set Key to one that
        ''' matches.
        ''' </summary>
        Private _key As DESCryptoServiceProvider = New DESCryptoServiceProvider
        Public Property TextToEncrypt() As String
            Get
                Return _TextToEncrypt
            End Get
            Set(ByVal Value As String)
                _TextToEncrypt = Value
            End Set
        End Property

        Public Property TextToDecrypt() As Byte()
            Get
                Return _TextToDecrypt
            End Get
            Set(ByVal Value As Byte())
                _TextToDecrypt = Value
            End Set
        End Property


        Public Property Key() As DESCryptoServiceProvider
            Get
                Return _key
            End Get
            Set(ByVal Value As DESCryptoServiceProvider)
                _key = Value
            End Set
        End Property


        Public Function Encrypt() As Byte()
            Dim mstream As MemoryStream = New MemoryStream
            Dim cStream As CryptoStream = New CryptoStream(mstream, _key.CreateEncryptor, CryptoStreamMode.Write)
            Dim sWriter As StreamWriter = New StreamWriter(cStream)
            ' WriteLine appends a line terminator that Decrypt's ReadLine later drops.
            sWriter.WriteLine(_TextToEncrypt)
            ' Closing the writer and crypto stream flushes the final padded block, so the memory
            ' stream must be read only after these calls.
            sWriter.Close()
            cStream.Close()
            Dim myByte() As Byte = mstream.ToArray()
            mstream.Close()
            Return myByte
        End Function

        Public Function Decrypt() As String
            If Not _TextToDecrypt Is Nothing Then
                Dim msDecrypt As New MemoryStream(_TextToDecrypt)
                Dim csDecrypt As New CryptoStream(msDecrypt, _key.CreateDecryptor, CryptoStreamMode.Read)
                Dim sRead As New StreamReader(csDecrypt)
                ' Only the first line is returned, so text that itself contained a line break
                ' comes back cut at that break.
                Dim sText As String = sRead.ReadLine
                sRead.Close()
                csDecrypt.Close()
                msDecrypt.Close()
                Return sText
            End If
            ' With no bytes set, Decrypt returns an empty string instead of decrypting.
            Return String.Empty
        End Function
    End Class
End Namespace
