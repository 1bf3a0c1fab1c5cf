Namespace Password
Public Class Encryption

    Private TextToEncrypt_Priv As String
    Private TextToDecrypt_Priv As String

#Region "Properties"

    Public Property TextToEncrypt() As String
        Get
            Return TextToEncrypt_Priv
        End Get
        Set(ByVal value As String)
            TextToEncrypt_Priv = value
        End Set
    End Property
    Public Property TextToDecrypt() As String
        Get
            Return TextToDecrypt_Priv
        End Get
        Set(ByVal value As String)
            TextToDecrypt_Priv = value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Function Encrypt() As String

        Dim ShiftedCodes() As Integer, i As Integer, s As String
        Dim ShiftedChars() As Char

        ' Encrypt reverses the text and adds each output position to the character code: "ab"
        ' becomes 'b'+0 and 'a'+1, giving "bb".
        Dim chars() As Char = TextToEncrypt_Priv.ToCharArray


        ' For empty text the bounds are -1, so the arrays are empty, the loop is skipped and an
        ' empty string is returned.
        ReDim ShiftedCodes(chars.Length - 1)
        ReDim ShiftedChars(chars.Length - 1)
        s = ""

        If chars.Length > 0 Then

            For i = 0 To chars.Length - 1
                ShiftedCodes(i) = AscW(chars(chars.Length - 1 - i)) + i
                ' ChrW throws if the shifted code goes above 65535.
                ShiftedChars(i) = ChrW(ShiftedCodes(i))
                s = s & ShiftedChars(i)
            Next i

        End If

        Return s
    End Function

    Public Function Decrypt() As String
        Dim ShiftedCodes() As Integer, ShiftedChars() As Char
        Dim len As Integer, i As Integer, s As String

        ' Trailing spaces are trimmed before decoding, so the position count comes from the
        ' trimmed length.
        Dim chars As Char() = CType(RTrim(New String(TextToDecrypt_Priv.ToCharArray)), Char())

        ReDim ShiftedCodes(chars.Length - 1)
        ReDim ShiftedChars(chars.Length - 1)
        s = ""

        If chars.Length > 0 Then

            ' len starts at the last index and falls by one each pass, undoing the shift Encrypt
            ' added: for "bb", 'b'-1 gives 'a', then 'b'-0 gives 'b', so "ab" is restored.
            len = chars.Length - 1
            For i = 0 To chars.Length - 1

                ShiftedCodes(i) = AscW(chars((chars.Length - 1) - i)) - len
                ShiftedChars(i) = ChrW(ShiftedCodes(i))
                s = s & ShiftedChars(i)
                len = len - 1
            Next i

        End If
        Return s
    End Function
#End Region
End Class
End Namespace
