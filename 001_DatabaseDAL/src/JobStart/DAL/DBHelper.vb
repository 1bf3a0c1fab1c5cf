' Provides shared helpers that the DAL classes use to build stored procedure commands, run them,
' and turn marker values into database nulls. The DBCommand overloads create a command from
' DatabaseManager.SQLServer and add Int32 or String inputs under names the caller supplies.
' ExecuteReader and ExecuteDataset run such commands and, when they fail, show a numbered message
' box and return Nothing instead of throwing. ExecuteNonQuery picks between a plain call and a
' transactional one, and the Replace functions map 0 and empty dates to DBNull.Value for parameter
' values.
Imports System.Data
Imports System.Data.Common
Namespace JobStart.DAL
''' <summary>
''' Friend, with only Shared members, so it is used without an instance and only inside this
''' assembly.
''' </summary>
Friend Class DBHelper

    ' выполнение запрос на чтение записей из базы
    Public Shared Function ExecuteReader(ByVal cmd As DbCommand, ByVal EntityName As String) As IDataReader
        ' A CommandTimeout of 0 lifts the time limit for the read; on any exception the function
        ' value is never set, so the caller receives Nothing after the 501 message.
        Try
            ' get data from the database
            cmd.CommandTimeout = 0

            ' The reader is returned wrapped in a SafeDataReader, and the caller owns the returned
            ' reader.
            Dim dr As IDataReader = DatabaseManager.SQLServer.ExecuteReader(cmd)
            ' return filled data reader

            ExecuteReader = New SafeDataReader(dr)
        Catch ex As Exception

            MsgBox("501. Unable to get data from database." & vbCrLf & ex.Message, MsgBoxStyle.Information, "database error")
        End Try
    End Function


    ' выполнение запрос на чтение записей из базы
    Friend Shared Function ExecuteDataset(ByVal cmd As DbCommand, ByVal EntityName As String) As DataSet
        ' Unlike ExecuteReader, this keeps the command's own timeout; a failure shows the 502
        ' message and returns Nothing.
        Try
            ' заполнение датасета
            Dim ds As DataSet = DatabaseManager.SQLServer.ExecuteDataSet(cmd)

            ' return filled dataset
            ExecuteDataset = ds
        Catch ex As Exception
            MsgBox("502. Unable to get data from database." & vbCrLf & ex.Message, _
                    MsgBoxStyle.Information, "database error")
        End Try
    End Function

    ''' <summary>
    ''' Runs a write command on a connection of its own, or inside the caller's transaction.
    ''' </summary>
    Friend Shared Sub ExecuteNonQuery(ByVal cmd As DbCommand, ByVal trn As IDbTransaction)
        If trn Is Nothing Then
            DatabaseManager.SQLServer.ExecuteNonQuery(cmd)
        Else
            ' CType requires the transaction to be a DbTransaction; any other IDbTransaction
            ' implementation raises InvalidCastException here.
            DatabaseManager.SQLServer.ExecuteNonQuery(cmd, CType(trn, DbTransaction))
        End If
    End Sub

    ' Checks the value passed in and returns the corresponding null 
    ' database value it needs be passed null.
    Friend Shared Function ReplaceZeroWithNull(ByVal Value As Integer) As Object
        ' For example, 0 becomes DBNull.Value and 42 is returned as 42, so a real value of 0 can
        ' never be written through this helper.
        If Value = 0 Then
            Return DBNull.Value
        Else
            Return Value
        End If
    End Function

    ' Checks the date passed in and returns the corresponding null 
    ' date value it needs be passed null.
    Friend Shared Function ReplaceEmptyDateWithNull(ByVal Value As Date) As Object
        ' OrElse stops at the first match; Date.MinValue and k_Empty_Date both give DBNull.Value,
        ' and any other date is returned unchanged.
        If Value = Date.MinValue OrElse Value = k_Empty_Date Then
            Return DBNull.Value
        Else
            Return Value
        End If
    End Function

    ''' <summary>
    ''' Returns a bare command with no parameters, for procedures such as select and SelectCombined.
    ''' </summary>
    Friend Shared Function DBCommand(ByVal StoredProcedureName As String) As DbCommand
        DBCommand = DatabaseManager.SQLServer.GetStoredProcCommand(StoredProcedureName)
    End Function

    ''' <summary>
    ''' This overload is chosen over the Filter overload when the third argument is an Integer; for
    ''' example, the name AppID with ID 7 adds one Int32 input, AppID = 7.
    ''' </summary>
    Friend Shared Function DBCommand(ByVal StoredProcedureName As String, _
                                     ByVal ParameterName As String, _
                                     ByVal ID As Integer) As DbCommand

        DBCommand = DatabaseManager.SQLServer.GetStoredProcCommand(StoredProcedureName)

        ' параметры процедуры
        ' *** обязательные входные параметры ***
        DatabaseManager.SQLServer.AddInParameter(DBCommand, ParameterName, DbType.Int32, ID)

    End Function


    ''' <summary>
    ''' Adds four Int32 inputs, in the order of the name and value pairs given.
    ''' </summary>
    Friend Shared Function DBCommand(ByVal StoredProcedureName As String, _
                                     ByVal ParameterName_1 As String, _
                                     ByVal ID_1 As Integer, _
                                     ByVal ParameterName_2 As String, _
                                     ByVal ID_2 As Integer, _
                                     ByVal ParameterName_3 As String, _
                                     ByVal ID_3 As Integer, _
                                     ByVal ParameterName_4 As String, _
                                     ByVal ID_4 As Integer) As DbCommand

        DBCommand = DatabaseManager.SQLServer.GetStoredProcCommand(StoredProcedureName)

        ' параметры процедуры
        ' *** обязательные входные параметры ***
        DatabaseManager.SQLServer.AddInParameter(DBCommand, ParameterName_1, DbType.Int32, ID_1)
        DatabaseManager.SQLServer.AddInParameter(DBCommand, ParameterName_2, DbType.Int32, ID_2)
        DatabaseManager.SQLServer.AddInParameter(DBCommand, ParameterName_3, DbType.Int32, ID_3)
        DatabaseManager.SQLServer.AddInParameter(DBCommand, ParameterName_4, DbType.Int32, ID_4)

    End Function

    ''' <summary>
    ''' Adds the same four Int32 inputs plus a String input; the where text goes in as a parameter
    ''' value and is not joined into SQL here.
    ''' </summary>
    Friend Shared Function DBCommand(ByVal StoredProcedureName As String, _
                                 ByVal ParameterName_1 As String, _
                                 ByVal ID_1 As Integer, _
                                 ByVal ParameterName_2 As String, _
                                 ByVal ID_2 As Integer, _
                                 ByVal ParameterName_3 As String, _
                                 ByVal ID_3 As Integer, _
                                 ByVal ParameterName_4 As String, _
                                 ByVal ID_4 As Integer, _
                                 ByVal ParameterName_5 As String, _
                                 ByVal WhereClause As String) As DbCommand

        DBCommand = DatabaseManager.SQLServer.GetStoredProcCommand(StoredProcedureName)

        ' параметры процедуры
        ' *** обязательные входные параметры ***
        DatabaseManager.SQLServer.AddInParameter(DBCommand, ParameterName_1, DbType.Int32, ID_1)
        DatabaseManager.SQLServer.AddInParameter(DBCommand, ParameterName_2, DbType.Int32, ID_2)
        DatabaseManager.SQLServer.AddInParameter(DBCommand, ParameterName_3, DbType.Int32, ID_3)
        DatabaseManager.SQLServer.AddInParameter(DBCommand, ParameterName_4, DbType.Int32, ID_4)
        DatabaseManager.SQLServer.AddInParameter(DBCommand, ParameterName_5, DbType.String, WhereClause)

    End Function


    ''' <summary>
    ''' Adds a single String input, such as filter text, under the parameter name the caller
    ''' supplies.
    ''' </summary>
    Friend Shared Function DBCommand(ByVal StoredProcedureName As String, _
                                     ByVal ParameterName As String, _
                                     ByVal Filter As String) As DbCommand

        DBCommand = DatabaseManager.SQLServer.GetStoredProcCommand(StoredProcedureName)

        ' параметры процедуры
        ' *** обязательные входные параметры ***
        DatabaseManager.SQLServer.AddInParameter(DBCommand, ParameterName, DbType.String, Filter)

    End Function


End Class
End Namespace
