' Reads and writes one named registry value under a key path in either HKEY_LOCAL_MACHINE or
' HKEY_CURRENT_USER. Callers set Key (the path under the hive) and SubKey (the value name) first.
' The read methods store their result in SubKeyValue and also return it. The write methods take
' the data to store from SubKeyValue, so that property carries state in both directions.
Imports Microsoft.Win32

Public Class GetRegistryValue
    Dim _Key As String
    Public Property Key() As String
        Get
            Return _Key
        End Get
        Set(ByVal Value As String)
            _Key = Value
        End Set
    End Property

    Dim _SubKey As String
    Public Property SubKey() As String
        Get
            Return _SubKey
        End Get
        Set(ByVal Value As String)
            _SubKey = Value
        End Set
    End Property


    Dim _SubKeyValue As String
    Public Property SubKeyValue() As String
        Get
            Return _SubKeyValue
        End Get
        Set(ByVal Value As String)
            _SubKeyValue = Value
        End Set
    End Property


    ''' <summary>
    ''' A missing key path gives an empty string, and a missing value name falls back to GetValue's
    ''' default of "". Either way the result also overwrites SubKeyValue.
    ''' </summary>
    Public Function GetLocalMachineSubKeyValue() As String

        Dim rk As RegistryKey
        rk = Registry.LocalMachine.OpenSubKey(_Key, True)

        If rk Is Nothing Then
            _SubKeyValue = ""
        Else
            rk.OpenSubKey(_Key, True)?.Close()
            _SubKeyValue = rk.GetValue(_SubKey, "")
            rk.Close()
        End If


        Return _SubKeyValue
    End Function

    ''' <summary>
    ''' The key must already exist, because OpenSubKey does not create it. SetValue then creates or
    ''' replaces the value named by SubKey.
    ''' </summary>
    Public Sub WriteLocalMachineSubKeyValue()
        Dim rk As RegistryKey
        rk = Registry.LocalMachine.OpenSubKey(_Key, True)
        rk.OpenSubKey(_Key, True)?.Close()
        rk.SetValue(_SubKey, _SubKeyValue)
        rk.Close()

    End Sub

    Public Function GetCurrentUserSubKeyValue() As String

        Dim rk As RegistryKey
        rk = Registry.CurrentUser.OpenSubKey(_Key, True)

        If rk Is Nothing Then
            _SubKeyValue = ""
        Else
            rk.OpenSubKey(_Key, True)?.Close()
            _SubKeyValue = rk.GetValue(_SubKey, "")
            rk.Close()
        End If


        Return _SubKeyValue
    End Function

    ''' <summary>
    ''' Same rules as the machine-wide write, but against the current user's hive.
    ''' </summary>
    Public Sub WriteCurrentUserSubKeyValue()
        Dim rk As RegistryKey
        rk = Registry.CurrentUser.OpenSubKey(_Key, True)
        rk.OpenSubKey(_Key, True)?.Close()
        rk.SetValue(_SubKey, _SubKeyValue)
        rk.Close()

    End Sub

End Class
