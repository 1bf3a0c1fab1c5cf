' Stand-in for Microsoft Enterprise Library Data (assembly Microsoft.Practices.EnterpriseLibrary.Data),
' which no package registry here serves. It holds only the members Job Start calls and no database
' logic of its own: it reads the named connection string and its providerName from the program's
' configuration and hands every command on to that ADO.NET provider through DbProviderFactories.
Imports System.Configuration
Imports System.Data
Imports System.Data.Common

Namespace Microsoft.Practices.EnterpriseLibrary.Data

    Public NotInheritable Class DatabaseFactory

        Private Sub New()
        End Sub

        ''' <summary>
        ''' A Database over the connection string of this name in the program's configuration.
        ''' </summary>
        Public Shared Function CreateDatabase(ByVal name As String) As Database
            Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(name)
            If settings Is Nothing Then
                Throw New ConfigurationErrorsException("No connection string named '" & name & "' is configured.")
            End If
            Return New Database(settings.ConnectionString, DbProviderFactories.GetFactory(settings.ProviderName))
        End Function

    End Class

    Public Class Database

        Private ReadOnly _ConnectionString As String
        Private ReadOnly _Factory As DbProviderFactory

        Public Sub New(ByVal connectionString As String, ByVal factory As DbProviderFactory)
            _ConnectionString = connectionString
            _Factory = factory
        End Sub

        Public Function GetStoredProcCommand(ByVal storedProcedureName As String) As DbCommand
            Dim cmd As DbCommand = _Factory.CreateCommand()
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = storedProcedureName
            Return cmd
        End Function

        Public Sub AddInParameter(ByVal cmd As DbCommand, ByVal name As String, ByVal dbType As DbType, ByVal value As Object)
            AddParameter(cmd, name, dbType, 0, ParameterDirection.Input, True, 0, 0, String.Empty, DataRowVersion.Default, value)
        End Sub

        Public Sub AddOutParameter(ByVal cmd As DbCommand, ByVal name As String, ByVal dbType As DbType, ByVal size As Integer)
            AddParameter(cmd, name, dbType, size, ParameterDirection.Output, True, 0, 0, String.Empty, DataRowVersion.Default, Nothing)
        End Sub

        Public Sub AddParameter(ByVal cmd As DbCommand, ByVal name As String, ByVal dbType As DbType, ByVal size As Integer,
                                ByVal direction As ParameterDirection, ByVal nullable As Boolean, ByVal precision As Byte,
                                ByVal scale As Byte, ByVal sourceColumn As String, ByVal sourceVersion As DataRowVersion,
                                ByVal value As Object)
            Dim prm As DbParameter = cmd.CreateParameter()
            prm.ParameterName = name
            prm.DbType = dbType
            prm.Size = size
            prm.Direction = direction
            prm.IsNullable = nullable
            CType(prm, IDbDataParameter).Precision = precision
            CType(prm, IDbDataParameter).Scale = scale
            prm.SourceColumn = sourceColumn
            prm.SourceVersion = sourceVersion
            prm.Value = If(value Is Nothing AndAlso direction = ParameterDirection.Input, DBNull.Value, value)
            cmd.Parameters.Add(prm)
        End Sub

        Public Function GetParameterValue(ByVal cmd As DbCommand, ByVal name As String) As Object
            Return cmd.Parameters(name).Value
        End Function

        ''' <summary>
        ''' Runs the command on a connection of its own, opened and closed here.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal cmd As DbCommand) As Integer
            Using cn As DbConnection = OpenConnection()
                cmd.Connection = cn
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' Runs the command on the transaction's connection, inside that transaction.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal cmd As DbCommand, ByVal transaction As DbTransaction) As Integer
            cmd.Connection = transaction.Connection
            cmd.Transaction = transaction
            Return cmd.ExecuteNonQuery()
        End Function

        ''' <summary>
        ''' The connection closes when the caller closes the reader.
        ''' </summary>
        Public Function ExecuteReader(ByVal cmd As DbCommand) As IDataReader
            Dim cn As DbConnection = OpenConnection()
            Try
                cmd.Connection = cn
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        Public Function ExecuteDataSet(ByVal cmd As DbCommand) As DataSet
            Using cn As DbConnection = OpenConnection()
                cmd.Connection = cn
                Dim adapter As DbDataAdapter = _Factory.CreateDataAdapter()
                adapter.SelectCommand = cmd
                Dim ds As New DataSet()
                adapter.Fill(ds)
                Return ds
            End Using
        End Function

        Private Function OpenConnection() As DbConnection
            Dim cn As DbConnection = _Factory.CreateConnection()
            cn.ConnectionString = _ConnectionString
            cn.Open()
            Return cn
        End Function

    End Class

End Namespace
