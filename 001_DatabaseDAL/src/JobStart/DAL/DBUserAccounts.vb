Option Strict On
Option Explicit On 

Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlTypes
Imports Microsoft.VisualBasic
Imports Database_DAL.JobStart.DAL

Namespace JobStart.DAL

''' <summary>
''' Database Data Access Layer for table dbo.tblDBUserAccounts
''' </summary>

#Region " DBUserAccounts Class "

''' <summary>
''' Reads and writes rows of dbo.tblDBUserAccounts through stored procedures. Each public Insert,
''' Update and Delete overload forwards to a protected overridable Do method, passing Nothing when
''' no transaction is given, so a subclass can change the database work in one place for both forms.
''' The Do methods build a stored procedure command on DatabaseManager.SQLServer, run it either on
''' the caller's transaction or without one, and read the procedure's return value, where 0 means
''' success. Any failure in a Do method is shown to the user in one message box and then raised to
''' the caller as an exception. The GetDataReader overloads go through DBHelper instead and hand
''' back the IDataReader it produces for all rows, for rows matching a where clause, or for one
''' four-part key.
''' </summary>
Public Class DBUserAccounts

    Protected Overridable Sub DoInsert(ByVal trn As IDbTransaction, ByRef DBUserAccountID As Int32, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal DBAccountName As String, ByVal Security_1 As Byte(), ByVal Security_2 As Byte(), ByVal Security_3 As Byte(), ByVal Security_4 As Int32)

        Try

            Dim cmd As DbCommand = DatabaseManager.SQLServer.GetStoredProcCommand("up_tblDBUserAccounts_insert")
            With DatabaseManager.SQLServer
                ' The return value parameter has to be on the command before it runs, or the
                ' procedure's RETURN code could not be read back for the status check after
                ' ExecuteNonQuery.
                .AddParameter(cmd, "@Return_Value", DbType.Int32, 4, ParameterDirection.ReturnValue, True, 0, 0, String.Empty, DataRowVersion.Default, Nothing)

                .AddInParameter(cmd, "DBUserAccountID", DbType.Int32, DBUserAccountID)
                .AddInParameter(cmd, "JobId", DbType.Int32, JobId)
                .AddInParameter(cmd, "ServerId", DbType.Int32, ServerId)
                .AddInParameter(cmd, "DatabaseId", DbType.Int32, DatabaseId)
                .AddInParameter(cmd, "DBAccountName", DbType.String, DBAccountName)

                ' The three byte arrays go in as DbType.Binary and Security_4 as an integer. They
                ' are passed through unchanged, with no length or null checks here.
                .AddInParameter(cmd, "Security_1", DbType.Binary, Security_1)
                .AddInParameter(cmd, "Security_2", DbType.Binary, Security_2)
                .AddInParameter(cmd, "Security_3", DbType.Binary, Security_3)
                .AddInParameter(cmd, "Security_4", DbType.Int32, Security_4)
                ' Size 1000 caps the text the procedure can hand back. It is read only when the
                ' return code is not 0, to add detail to the message box.
                .AddOutParameter(cmd, "@ErrorMessage", DbType.String, 1000)
            End With
            ' Execute the command
            If trn Is Nothing Then
                ' With no transaction the command runs by itself. Otherwise it is enlisted in the
                ' caller's transaction, so it commits or rolls back together with the caller's
                ' other work.
                DatabaseManager.SQLServer.ExecuteNonQuery(cmd)
            Else
                ' The IDbTransaction is cast to DbTransaction. A transaction of another type fails
                ' the cast, and the general catch below reports that failure and rethrows it.
                DatabaseManager.SQLServer.ExecuteNonQuery(cmd, CType(trn, DbTransaction))
            End If
            ' 0 is the only success code. Example: a return of 0 leads to reading the key back,
            ' while a return of 1 or -1 leads to the message box with the @ErrorMessage text and
            ' then a DataException.
            If CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, "@Return_Value")) = 0 Then
                DBUserAccountID = CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, "DBUserAccountID"))
            Else
                MsgBox("Error inserting new DBUserAccount into database." & vbNewLine & CStr(DatabaseManager.SQLServer.GetParameterValue(cmd, "@ErrorMessage")), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Insert error")
                ' The Catch filter below lets DataException through untouched, so the user sees
                ' this message box alone rather than a second one from the catch.
                Throw New DataException("Error inserting new DBUserAccount into database.")
            End If

        Catch ex As Exception When Not TypeOf ex Is DataException
            ' Exceptions from building or running the command, such as a SqlException or a failed
            ' cast, are shown here. A bare Throw then rethrows them with their original stack, so
            ' callers still see the failure.
            MsgBox("Error inserting new DBUserAccount into database." & vbNewLine & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same steps as DoInsert but calls up_tblDBUserAccounts_update. DBUserAccountID is
    ''' passed by value and nothing is read back into the caller's variables.
    ''' </summary>
    Protected Overridable Sub DoUpdate(ByVal trn As IDbTransaction, ByVal DBUserAccountID As Int32, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal DBAccountName As String, ByVal Security_1 As Byte(), ByVal Security_2 As Byte(), ByVal Security_3 As Byte(), ByVal Security_4 As Int32)

        Try

            Dim cmd As DbCommand = DatabaseManager.SQLServer.GetStoredProcCommand("up_tblDBUserAccounts_update")
            With DatabaseManager.SQLServer
                .AddParameter(cmd, "@Return_Value", DbType.Int32, 4, ParameterDirection.ReturnValue, True, 0, 0, String.Empty, DataRowVersion.Default, Nothing)

                .AddInParameter(cmd, "DBUserAccountID", DbType.Int32, DBUserAccountID)
                .AddInParameter(cmd, "JobId", DbType.Int32, JobId)
                .AddInParameter(cmd, "ServerId", DbType.Int32, ServerId)
                .AddInParameter(cmd, "DatabaseId", DbType.Int32, DatabaseId)
                .AddInParameter(cmd, "DBAccountName", DbType.String, DBAccountName)

                .AddInParameter(cmd, "Security_1", DbType.Binary, Security_1)
                .AddInParameter(cmd, "Security_2", DbType.Binary, Security_2)
                .AddInParameter(cmd, "Security_3", DbType.Binary, Security_3)
                .AddInParameter(cmd, "Security_4", DbType.Int32, Security_4)
                .AddOutParameter(cmd, "@ErrorMessage", DbType.String, 1000)
            End With
            ' Execute the command
            If trn Is Nothing Then
                DatabaseManager.SQLServer.ExecuteNonQuery(cmd)
            Else
                DatabaseManager.SQLServer.ExecuteNonQuery(cmd, CType(trn, DbTransaction))
            End If
            ' The success branch is empty: a return of 0 simply falls through, and any other value
            ' raises the message box and a DataException.
            If CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, "@Return_Value")) = 0 Then
            Else
                MsgBox("Error updating DBUserAccount into database." & vbNewLine & CStr(DatabaseManager.SQLServer.GetParameterValue(cmd, "@ErrorMessage")), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Update error")
                Throw New DataException("Error updating DBUserAccount into database.")
            End If

        Catch ex As Exception When Not TypeOf ex Is DataException
            MsgBox("Error updating DBUserAccount into database." & vbNewLine & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Deletes by the four key values alone through up_tblDBUserAccounts_delete. It tells an in-use
    ''' row apart from other failures in two ways: by the procedure returning k_ItemInUse, and by a
    ''' SqlException with number 547 raised while the command runs.
    ''' </summary>
    Protected Overridable Sub DoDelete(ByVal trn As IDbTransaction, ByVal DBUserAccountID As Int32, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32)
        Try

            Dim cmd As DbCommand = DatabaseManager.SQLServer.GetStoredProcCommand("up_tblDBUserAccounts_delete")
            With DatabaseManager.SQLServer
                .AddParameter(cmd, "@Return_Value", DbType.Int32, 4, ParameterDirection.ReturnValue, True, 0, 0, String.Empty, DataRowVersion.Default, Nothing)

                .AddInParameter(cmd, "DBUserAccountID", DbType.Int32, DBUserAccountID)
                .AddInParameter(cmd, "JobId", DbType.Int32, JobId)
                .AddInParameter(cmd, "ServerId", DbType.Int32, ServerId)
                .AddInParameter(cmd, "DatabaseId", DbType.Int32, DatabaseId)
                .AddOutParameter(cmd, "@ErrorMessage", DbType.String, 1000)
            End With
            ' Execute the command
            If trn Is Nothing Then
                DatabaseManager.SQLServer.ExecuteNonQuery(cmd)
            Else
                DatabaseManager.SQLServer.ExecuteNonQuery(cmd, CType(trn, DbTransaction))
            End If
            ' This code is checked before the general non-zero test, so that it gets the in-use
            ' message instead of the generic error text.
            If CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, "@Return_Value")) = k_ItemInUse Then
                MsgBox("DBUserAccount is still being used.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Can't delete DBUserAccount")
                Throw New DataException("DBUserAccount is still being used.")
            ElseIf CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, "@Return_Value")) <> 0 Then
                ' Any other non-zero code gets a generic message. Unlike insert and update, delete
                ' does not read @ErrorMessage.
                MsgBox("Error deleting DBUserAccount.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")
                Throw New DataException("Error deleting DBUserAccount.")
            End If

        Catch ex As SqlClient.SqlException

            ' A SqlException raised while the command runs skips the return code checks, and its
            ' error number picks the message. The DataExceptions thrown above are not
            ' SqlExceptions, so they bypass this block and are also excluded by the filtered catch
            ' below.
            Select Case ex.Number

                ' Error number 547 is reported with the same in-use wording as the k_ItemInUse
                ' return code.
                Case 547
                    MsgBox("DBUserAccount is still being used.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Can't delete DBUserAccount")
                Case Else
                    ' Other error
                    MsgBox("Error deleting DBUserAccount.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")

            End Select
            ' Both branches rethrow the original SqlException, so callers can still read its
            ' Number.
            Throw

        Catch ex As Exception When Not TypeOf ex Is DataException
            ' Handles anything that is neither a SqlException nor a DataException, such as a
            ' failed transaction cast.
            MsgBox("Error deleting DBUserAccount.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Insert records into the DBUserAccounts table.
    ''' </summary>
    ''' <param name="DBUserAccountID">DBUserAccountID</param>
    ''' <param name="JobId">JobId</param>
    ''' <param name="ServerId">ServerId</param>
    ''' <param name="DatabaseId">DatabaseId</param>
    ''' <param name="DBAccountName">DBAccountName</param>
    ''' <param name="Security_1">Security_1</param>
    ''' <param name="Security_2">Security_2</param>
    ''' <param name="Security_3">Security_3</param>
    ''' <param name="Security_4">Security_4</param>
    Public Overridable Sub Insert(ByRef DBUserAccountID As Int32, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal DBAccountName As String, ByVal Security_1 As Byte(), ByVal Security_2 As Byte(), ByVal Security_3 As Byte(), ByVal Security_4 As Int32)

        ' Passes Nothing as the transaction, so DoInsert runs the command without one. The ByRef
        ' key still flows back to the caller through DoInsert.
        DoInsert(Nothing, DBUserAccountID, JobId, ServerId, DatabaseId, DBAccountName, Security_1, Security_2, Security_3, Security_4)

    End Sub
    ''' <summary>
    ''' Insert records into the DBUserAccounts table.
    ''' </summary>
    ''' <param name="trn">An open IDbTransaction or Nothing</param>
    ''' <param name="DBUserAccountID">DBUserAccountID</param>
    ''' <param name="JobId">JobId</param>
    ''' <param name="ServerId">ServerId</param>
    ''' <param name="DatabaseId">DatabaseId</param>
    ''' <param name="DBAccountName">DBAccountName</param>
    ''' <param name="Security_1">Security_1</param>
    ''' <param name="Security_2">Security_2</param>
    ''' <param name="Security_3">Security_3</param>
    ''' <param name="Security_4">Security_4</param>
    Public Overridable Sub Insert(ByVal trn As IDbTransaction, ByRef DBUserAccountID As Int32, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal DBAccountName As String, ByVal Security_1 As Byte(), ByVal Security_2 As Byte(), ByVal Security_3 As Byte(), ByVal Security_4 As Int32)

        ' Passing Nothing for trn here behaves exactly like the overload without a transaction.
        DoInsert(trn, DBUserAccountID, JobId, ServerId, DatabaseId, DBAccountName, Security_1, Security_2, Security_3, Security_4)

    End Sub

    ''' <summary>
    ''' Update records in the DBUserAccounts table.
    ''' </summary>
    ''' <param name="DBUserAccountID">DBUserAccountID</param>
    ''' <param name="JobId">JobId</param>
    ''' <param name="ServerId">ServerId</param>
    ''' <param name="DatabaseId">DatabaseId</param>
    ''' <param name="DBAccountName">DBAccountName</param>
    ''' <param name="Security_1">Security_1</param>
    ''' <param name="Security_2">Security_2</param>
    ''' <param name="Security_3">Security_3</param>
    ''' <param name="Security_4">Security_4</param>
    Public Overridable Sub Update(ByVal DBUserAccountID As Int32, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal DBAccountName As String, ByVal Security_1 As Byte(), ByVal Security_2 As Byte(), ByVal Security_3 As Byte(), ByVal Security_4 As Int32)

        ' Runs the update outside any transaction.
        DoUpdate(Nothing, DBUserAccountID, JobId, ServerId, DatabaseId, DBAccountName, Security_1, Security_2, Security_3, Security_4)

    End Sub
    ''' <summary>
    ''' Update records in the DBUserAccounts table.
    ''' </summary>
    ''' <param name="trn">An open IDbTransaction or Nothing</param>
    ''' <param name="DBUserAccountID">DBUserAccountID</param>
    ''' <param name="JobId">JobId</param>
    ''' <param name="ServerId">ServerId</param>
    ''' <param name="DatabaseId">DatabaseId</param>
    ''' <param name="DBAccountName">DBAccountName</param>
    ''' <param name="Security_1">Security_1</param>
    ''' <param name="Security_2">Security_2</param>
    ''' <param name="Security_3">Security_3</param>
    ''' <param name="Security_4">Security_4</param>
    Public Overridable Sub Update(ByVal trn As IDbTransaction, ByVal DBUserAccountID As Int32, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal DBAccountName As String, ByVal Security_1 As Byte(), ByVal Security_2 As Byte(), ByVal Security_3 As Byte(), ByVal Security_4 As Int32)

        ' trn may be Nothing, in which case DoUpdate runs without a transaction.
        DoUpdate(trn, DBUserAccountID, JobId, ServerId, DatabaseId, DBAccountName, Security_1, Security_2, Security_3, Security_4)

    End Sub
    ''' <summary>
    ''' Delete records from the DBUserAccounts table.
    ''' </summary>
    ''' <param name="DBUserAccountID">DBUserAccountID</param>
    ''' <param name="JobId">JobId</param>
    ''' <param name="ServerId">ServerId</param>
    ''' <param name="DatabaseId">DatabaseId</param>
    Public Overridable Sub Delete(ByVal DBUserAccountID As Int32, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32)

        ' Runs the delete outside any transaction. In-use and other failures still reach the
        ' caller as exceptions after the message box.
        DoDelete(Nothing, DBUserAccountID, JobId, ServerId, DatabaseId)

    End Sub
    ''' <summary>
    ''' Delete records from the DBUserAccounts table.
    ''' </summary>
    ''' <param name="trn">An open IDbTransaction or Nothing</param>
    ''' <param name="DBUserAccountID">DBUserAccountID</param>
    ''' <param name="JobId">JobId</param>
    ''' <param name="ServerId">ServerId</param>
    ''' <param name="DatabaseId">DatabaseId</param>
    Public Overridable Sub Delete(ByVal trn As IDbTransaction, ByVal DBUserAccountID As Int32, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32)

        DoDelete(trn, DBUserAccountID, JobId, ServerId, DatabaseId)

    End Sub
    ''' <summary>
    ''' Gets the all records from the DBUserAccounts table as an IDataReader.
    ''' </summary>
    ''' <returns>DBUserAccounts</returns>
    Public Overridable Function GetDataReader() As IDataReader

        ' Runs up_tblDBUserAccounts_select with no parameters. The caller receives the reader and
        ' should dispose of it when done.
        GetDataReader = DBHelper.ExecuteReader(DBHelper.DBCommand("up_tblDBUserAccounts_select"), "DBUserAccounts")

    End Function
    ''' <summary>
    ''' Gets the records from the DBUserAccounts table matching the where clause as an IDataReader.
    ''' </summary>
    ''' <returns>DBUserAccounts</returns>
    Public Overridable Function GetDataReader(ByVal WhereClause As String) As IDataReader

        ' The where clause text goes in as the single value of the WhereClause parameter. How it
        ' is applied is decided inside up_tblDBUserAccounts_SelectByPriKeyAndWhere.
        GetDataReader = DBHelper.ExecuteReader(DBHelper.DBCommand("up_tblDBUserAccounts_SelectByPriKeyAndWhere", "WhereClause", WhereClause), "DBUserAccounts")

    End Function

    ''' <summary>
    ''' Gets the record from the DBUserAccounts table based on the WHERE clause of the SQL statement 
    ''' containing only the properties that make up the primary key.
    ''' </summary>
    ''' <returns>DBUserAccounts</returns>
    Public Overridable Function GetDataReader(ByVal DBUserAccountID As Int32, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32) As IDataReader

        ' Parameter names and values alternate in the DBHelper.DBCommand argument list, pairing
        ' each of the four key columns with its value.
        GetDataReader = DBHelper.ExecuteReader(DBHelper.DBCommand("up_tblDBUserAccounts_SelectByPriKey", "DBUserAccountID", DBUserAccountID, "JobId", JobId, "ServerId", ServerId, "DatabaseId", DatabaseId), "DBUserAccounts")

    End Function

End Class

#End Region

End Namespace
