Imports Microsoft.Practices.EnterpriseLibrary.Data
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Windows.Forms

Namespace JobStart.DAL

''' <summary>
''' Holds the shared Database objects that data access classes run their commands against, and can
''' switch the session over to a local database.
''' </summary>
Public Class DatabaseManager
    Private Shared _SQLServer As Database
    Private Shared _JobStartServer As Database
    Private Shared _Local As Database

    Private Const k_SqlServer As String = ""
    Private Const k_JobStartServerUser As String = "JobStartServerUser"
    Private Const k_DataConfiguration As String = "dataConfiguration"

    Private Const k_AppInstance As String = "JobStart"

    Public Shared Property SQLServer() As Database
        Get
            ' SQLServer is created lazily: until something assigns it, the first read falls back
            ' to JobStartServer. Once it is set, for example by SwitchToLocal, every later command
            ' uses the assigned Database.
            If _SQLServer Is Nothing Then
                _SQLServer = JobStartServer
            End If
            Return _SQLServer
        End Get
        Set(ByVal Value As Database)
            _SQLServer = Value
        End Set
    End Property

    Friend Shared Property JobStartServer() As Database
        Get
            If _JobStartServer Is Nothing Then
                ' Built on first use from the configuration entry named JobStartServerUser, then
                ' reused for the rest of the process.
                _JobStartServer = DatabaseFactory.CreateDatabase(k_JobStartServerUser)
            End If
            Return _JobStartServer
        End Get
        Set(ByVal Value As Database)
            _JobStartServer = Value
        End Set
    End Property

    Friend Shared ReadOnly Property Local() As Database
        Get
            If _Local Is Nothing Then
                ' Cached in the same way as JobStartServer. SwitchToLocal clears this cache, so
                ' the next read builds it again from the refreshed Local connection string.
                _Local = DatabaseFactory.CreateDatabase("Local")
            End If
            Return _Local
        End Get
    End Property

    ''' <summary>
    ''' Replaces the value of the first ;-separated part that starts with AttributeToModify and
    ''' returns that part's old value, or an empty string when no part matches. Example: with
    ''' "Server=A;Database=Old", "Database" and "New", the old value is 12 characters minus 1 for
    ''' "=" minus 8 for the name, giving "Old", and the ByRef string becomes
    ''' "Server=A;Database=New". The match is a case-sensitive prefix test.
    ''' </summary>
    Public Shared Function ModifyDatabaseConnectString(ByRef DatabaseConnectionString As String, ByVal AttributeToModify As String, ByVal NewAttributeValue As String) As String
        Dim CurAttributeValue As String = String.Empty
        Dim DBPartsString() As String = Split(DatabaseConnectionString, ";")

        For Cnt As Integer = 0 To DBPartsString.Length - 1
            If Left(DBPartsString(Cnt), Len(AttributeToModify)) = AttributeToModify Then
                CurAttributeValue = Right(DBPartsString(Cnt), DBPartsString(Cnt).Length - 1 - Len(AttributeToModify))
                DBPartsString(Cnt) = AttributeToModify & "=" & NewAttributeValue
                Exit For
            End If
        Next
        DatabaseConnectionString = Join(DBPartsString, ";")

        Return CurAttributeValue

    End Function

    ''' <summary>
    ''' Returns the text after the first "=" of the first part whose key equals Parameter exactly,
    ''' or an empty string when none does. For "Server=A;Database=B" and "Database" it returns "B".
    ''' </summary>
    Public Shared Function GetDataConfigurationValue(ByVal ConnectionStringName As String, ByVal Parameter As String) As String
        Dim ValueString() As String
        Dim DBPartsString() As String
        ' Read the current database connection string
        Dim Ret As String = System.Configuration.ConfigurationManager.ConnectionStrings(ConnectionStringName).ConnectionString
        Dim ParameterString As String = String.Empty

        DBPartsString = Split(Ret, ";")
        For Cnt1 As Integer = 0 To DBPartsString.Length - 1
            ValueString = Split(DBPartsString(Cnt1), "=")
            If ValueString(0) = Parameter Then
                ParameterString = ValueString(1)
                Exit For
            End If
        Next

        Return ParameterString

    End Function

    Public Shared Sub SwitchToLocal()

        Dim DBPartsString() As String
        Dim Cnt As Integer
        Dim NewLocationString As String

        ' Read the current local database connection string
        Dim Ret As String = System.Configuration.ConfigurationManager.ConnectionStrings("Local").ConnectionString
        Dim LocationString As String = String.Empty

        NewLocationString = SystemInformation.ComputerName & "\JobStart"

        DBPartsString = Split(Ret, ";")
        For Cnt = 0 To DBPartsString.Length - 1
            ' The test is a case-sensitive match on lowercase "database" at the start of a part.
            ' Right then drops the 9 characters of "database=" to leave the current location.
            If Left(DBPartsString(Cnt), 8) = "database" Then
                LocationString = Right(DBPartsString(Cnt), DBPartsString(Cnt).Length - 9)

                DBPartsString(Cnt) = "database=" & NewLocationString

                Exit For
            End If
        Next

        ' The comparison ignores case, so a stored location that differs only in casing causes no
        ' rewrite. A string with no database part always takes this branch, because LocationString
        ' stays empty.
        If LocationString.ToLower <> NewLocationString.ToLower Then
            ' Update the string if needed
            Ret = Join(DBPartsString, ";")

            Dim databaseConfiguration As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

            Dim conStrSection As System.Configuration.ConnectionStringsSection = CType(databaseConfiguration.GetSection("connectionStrings"), System.Configuration.ConnectionStringsSection)

            conStrSection.ConnectionStrings("Local").ConnectionString = Ret

            ' Saving writes the change into the application's configuration file, so it also
            ' applies on the next start.
            databaseConfiguration.Save()
            ' The session reads the saved string from here on, and the Local database is made anew.
            ConfigurationManager.RefreshSection("connectionStrings")
            _Local = Nothing
        End If

        ' Set the local database for use throughout the session
        SQLServer = Local

    End Sub


End Class


End Namespace
