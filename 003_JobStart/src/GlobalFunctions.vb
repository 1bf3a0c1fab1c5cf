' Opens database connections in two ways: through Enterprise Library's DatabaseFactory using a
' configured connection-string name, or by building a SqlConnection string from a server name and
' a database name. The SqlConnection helpers open the caller's connection and attach it to the
' caller's command. They return True on success; on failure they show a message box and return
' False instead of throwing.
Imports Microsoft.Practices.EnterpriseLibrary.Data
Imports System.Data.SqlClient

Module GlobalFunctions
    Public Function ConnectToDb(ByVal ConStrName As String) As Database
        Return DatabaseFactory.CreateDatabase(ConStrName)

    End Function
    Public Function ConnectToDatabase(ByRef Connection As SqlConnection, ByRef Cmd As SqlCommand, ByVal Server As String, ByVal Database As String) As Boolean
        ' Authenticates with the caller's Windows identity (SSPI), so no account or password is
        ' needed.
        Connection.ConnectionString = "data source=" + Server + "; initial catalog=" + Database + "; integrated security=SSPI;Trusted_Connection=Yes"
        Try
            Connection.Open()
            Cmd.Connection = Connection
            Return True
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Information, Ex.InnerException)
            Return False
        End Try

    End Function
    Public Function ConnectToDbSQLServerAuth(ByRef Connection As SqlConnection, ByRef Cmd As SqlCommand, ByVal Server As String, ByVal Database As String, ByVal Account As String, ByVal Password As String) As Boolean
        ' Authenticates with a SQL Server login, inserting the account and password directly into
        ' the connection string.
        Connection.ConnectionString = "uid=" + Account + ";pwd=" + Password + ";server=" + Server + ";database=" + Database
        Try
            Connection.Open()
            Cmd.Connection = Connection
            Return True
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Information, Ex.InnerException)
            Return False
        End Try
    End Function
End Module
