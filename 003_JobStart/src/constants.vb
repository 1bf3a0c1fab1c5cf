''' <summary>
''' Shared constants: setting-name strings and authentication codes, 1 for SQL and 2 for Windows.
''' </summary>
Module constants
    Public Const k_SqlServer As String = ""
    Public Const k_JobStartServer As String = "JobStartServer"
    Public Const k_JobStartServerUser As String = "JobStartServerUser"

    Public Const k_SQL_Auth As Integer = 1
    Public Const k_Win_Auth As Integer = 2

End Module
