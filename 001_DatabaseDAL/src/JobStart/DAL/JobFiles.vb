Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.Common

Namespace JobStart.DAL

''' <summary>
''' Database Data Access Layer for table dbo.tblJobFiles. All five columns make up the key.
''' </summary>
Public Class JobFiles

    ''' <summary>
    ''' A command for the procedure with the five key columns as its parameters.
    ''' </summary>
    Private Shared Function JobFileCommand(ByVal StoredProcedureName As String, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal FileId As Int32, ByVal FTPServerId As Int32) As DbCommand
        ' Assigning to the function name makes JobFileCommand both the result and the command that
        ' the parameters below are added to.
        JobFileCommand = DatabaseManager.SQLServer.GetStoredProcCommand(StoredProcedureName)
        With DatabaseManager.SQLServer
            ' The five key values go in as Int32 inputs. The insert, update and delete procedures
            ' and SelectByPriKey all get this same set, so a change here affects all four.
            .AddInParameter(JobFileCommand, k_fld_JBFJobId, DbType.Int32, JobId)
            .AddInParameter(JobFileCommand, k_fld_JBFServerId, DbType.Int32, ServerId)
            .AddInParameter(JobFileCommand, k_fld_JBFDatabaseId, DbType.Int32, DatabaseId)
            .AddInParameter(JobFileCommand, k_fld_JBFFileId, DbType.Int32, FileId)
            .AddInParameter(JobFileCommand, k_fld_JBFFTPServerId, DbType.Int32, FTPServerId)
        End With
    End Function

    ''' <summary>
    ''' Runs a write procedure alone or inside the caller's transaction and gives back its return
    ''' value.
    ''' </summary>
    Private Shared Function ExecuteWrite(ByVal trn As IDbTransaction, ByVal StoredProcedureName As String, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal FileId As Int32, ByVal FTPServerId As Int32, ByRef cmd As DbCommand) As Integer
        ' cmd is ByRef so the calling Do method keeps the executed command and can read
        ' k_prm_ErrorMessage from it after a nonzero return.
        cmd = JobFileCommand(StoredProcedureName, JobId, ServerId, DatabaseId, FileId, FTPServerId)
        With DatabaseManager.SQLServer
            ' The return and error parameters are added after the five key inputs, and only here,
            ' so only the write procedures receive them and the select by key does not.
            .AddParameter(cmd, k_prm_ReturnValue, DbType.Int32, 4, ParameterDirection.ReturnValue, True, 0, 0, String.Empty, DataRowVersion.Default, Nothing)
            .AddOutParameter(cmd, k_prm_ErrorMessage, DbType.String, 1000)
            DBHelper.ExecuteNonQuery(cmd, trn)
            ' The return value is read after execution. CInt turns the boxed value into the
            ' Integer that the Do methods compare with 0 and k_ItemInUse.
            Return CInt(.GetParameterValue(cmd, k_prm_ReturnValue))
        End With
    End Function

    ''' <summary>
    ''' A zero return means success. A nonzero return shows the procedure's error text and throws a
    ''' DataException, which the When filter lets pass without a second message box.
    ''' </summary>
    Protected Overridable Sub DoInsert(ByVal trn As IDbTransaction, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal FileId As Int32, ByVal FTPServerId As Int32)
        Try
            ' cmd stays Nothing until ExecuteWrite assigns it. The Catch below never reads cmd, so
            ' a failure before the assignment needs no special case.
            Dim cmd As DbCommand = Nothing
            If ExecuteWrite(trn, k_up_tblJobFiles_insert, JobId, ServerId, DatabaseId, FileId, FTPServerId, cmd) <> 0 Then
                MsgBox("Error inserting new JobFile into database." & vbNewLine & CStr(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ErrorMessage)), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Insert error")
                Throw New DataException("Error inserting new JobFile into database.")
            End If
        Catch ex As Exception When Not TypeOf ex Is DataException
            MsgBox("Error inserting new JobFile into database." & vbNewLine & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")
            ' Throw without an argument keeps the original exception and its stack trace for the
            ' caller.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This follows the same flow as DoInsert but runs the update procedure. Since all five columns
    ''' form the key, the procedure is given only key values.
    ''' </summary>
    Protected Overridable Sub DoUpdate(ByVal trn As IDbTransaction, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal FileId As Int32, ByVal FTPServerId As Int32)
        Try
            Dim cmd As DbCommand = Nothing
            If ExecuteWrite(trn, k_up_tblJobFiles_update, JobId, ServerId, DatabaseId, FileId, FTPServerId, cmd) <> 0 Then
                MsgBox("Error updating JobFile into database." & vbNewLine & CStr(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ErrorMessage)), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Update error")
                Throw New DataException("Error updating JobFile into database.")
            End If
        Catch ex As Exception When Not TypeOf ex Is DataException
            MsgBox("Error updating JobFile into database." & vbNewLine & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")
            Throw
        End Try
    End Sub

    Protected Overridable Sub DoDelete(ByVal trn As IDbTransaction, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal FileId As Int32, ByVal FTPServerId As Int32)
        Try
            Dim cmd As DbCommand = Nothing
            ' The return value is stored once and tested twice, k_ItemInUse before the general
            ' nonzero case. For example, k_ItemInUse shows "still being used", 0 passes with no
            ' message, and any other value shows "Error deleting JobFile."
            Dim ReturnValue As Integer = ExecuteWrite(trn, k_up_tblJobFiles_delete, JobId, ServerId, DatabaseId, FileId, FTPServerId, cmd)
            If ReturnValue = k_ItemInUse Then
                MsgBox("JobFile is still being used.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Can't delete JobFile")
                Throw New DataException("JobFile is still being used.")
            ElseIf ReturnValue <> 0 Then
                MsgBox("Error deleting JobFile.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")
                Throw New DataException("Error deleting JobFile.")
            End If
        Catch ex As SqlClient.SqlException
            ' Server errors raised during execution are caught here first. Number 547 gets the
            ' "still being used" message, every other number gets the generic one, and the
            ' exception is rethrown.
            Select Case ex.Number
                Case 547
                    MsgBox("JobFile is still being used.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Can't delete JobFile")
                Case Else
                    MsgBox("Error deleting JobFile.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")
            End Select
            Throw
        Catch ex As Exception When Not TypeOf ex Is DataException
            ' Other exceptions, such as a failed connection, get the generic message. The
            ' DataExceptions thrown above pass straight out.
            MsgBox("Error deleting JobFile.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' These overloads pass Nothing as trn, and the trn overloads pass the caller's transaction
    ''' down through the Do methods to ExecuteWrite.
    ''' </summary>
    Public Overridable Sub Insert(ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal FileId As Int32, ByVal FTPServerId As Int32)
        DoInsert(Nothing, JobId, ServerId, DatabaseId, FileId, FTPServerId)
    End Sub

    Public Overridable Sub Insert(ByVal trn As IDbTransaction, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal FileId As Int32, ByVal FTPServerId As Int32)
        DoInsert(trn, JobId, ServerId, DatabaseId, FileId, FTPServerId)
    End Sub

    Public Overridable Sub Update(ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal FileId As Int32, ByVal FTPServerId As Int32)
        DoUpdate(Nothing, JobId, ServerId, DatabaseId, FileId, FTPServerId)
    End Sub

    Public Overridable Sub Update(ByVal trn As IDbTransaction, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal FileId As Int32, ByVal FTPServerId As Int32)
        DoUpdate(trn, JobId, ServerId, DatabaseId, FileId, FTPServerId)
    End Sub

    Public Overridable Sub Delete(ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal FileId As Int32, ByVal FTPServerId As Int32)
        DoDelete(Nothing, JobId, ServerId, DatabaseId, FileId, FTPServerId)
    End Sub

    Public Overridable Sub Delete(ByVal trn As IDbTransaction, ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal FileId As Int32, ByVal FTPServerId As Int32)
        DoDelete(trn, JobId, ServerId, DatabaseId, FileId, FTPServerId)
    End Sub

    ''' <summary>
    ''' Gets all records from the JobFiles table as an IDataReader.
    ''' </summary>
    Public Overridable Function GetDataReader() As IDataReader
        ' Lists every row through k_up_tblJobFiles_select with no parameters, leaving the reader
        ' for the caller to read and close.
        GetDataReader = DBHelper.ExecuteReader(DBHelper.DBCommand(k_up_tblJobFiles_select), "JobFiles")
    End Function

    ''' <summary>
    ''' Gets the record with this five-column key from the JobFiles table as an IDataReader.
    ''' </summary>
    Public Overridable Function GetDataReader(ByVal JobId As Int32, ByVal ServerId As Int32, ByVal DatabaseId As Int32, ByVal FileId As Int32, ByVal FTPServerId As Int32) As IDataReader
        ' Reuses JobFileCommand, so this command has the five key inputs but no return or error
        ' parameters.
        GetDataReader = DBHelper.ExecuteReader(JobFileCommand(k_up_tblJobFiles_SelectByPriKey, JobId, ServerId, DatabaseId, FileId, FTPServerId), "JobFiles")
    End Function

End Class

End Namespace
