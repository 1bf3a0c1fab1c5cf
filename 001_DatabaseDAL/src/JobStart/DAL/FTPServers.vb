Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.Common

Namespace JobStart.DAL

''' <summary>
''' Database Data Access Layer for table dbo.tblFTPServers
''' </summary>
Public Class FTPServers

    ''' <summary>
    ''' Adds the parameters that insert and update share, in the procedures' order.
    ''' </summary>
    Private Shared Sub AddFTPServerParameters(ByVal cmd As DbCommand, ByVal FTPServerID As Int32, ByVal AppId As Int32, ByVal ServerId As Int32, ByVal FTPHostCommonName As String, ByVal FTPHostFullName As String, ByVal FTPHostSuffix As String, ByVal FTPUserName As String, ByVal FTPSecurity_1 As Byte(), ByVal FTPSecurity_2 As Byte(), ByVal FTPSecurity_3 As Byte(), ByVal FTPSecurity_4 As Int32, ByVal FTPLocationSubDirectory As String)
        ' Both DoInsert and DoUpdate build their commands here, so adding, removing or reordering
        ' a parameter changes what both the insert and update procedures receive.
        With DatabaseManager.SQLServer
            ' The return-value parameter carries the procedure's RETURN code. The callers read it
            ' by k_prm_ReturnValue after execution and treat 0 as success.
            .AddParameter(cmd, k_prm_ReturnValue, DbType.Int32, 4, ParameterDirection.ReturnValue, True, 0, 0, String.Empty, DataRowVersion.Default, Nothing)

            ' The ID goes in as an input for both procedures. After a zero return, DoInsert reads
            ' this same parameter back and hands its value to its ByRef argument.
            .AddInParameter(cmd, k_fld_FTPFTPServerId, DbType.Int32, FTPServerID)
            .AddInParameter(cmd, k_fld_FTPAppId, DbType.Int32, AppId)
            .AddInParameter(cmd, k_fld_FTPServerId, DbType.Int32, ServerId)
            .AddInParameter(cmd, k_fld_FTPFTPHostCommonName, DbType.String, FTPHostCommonName)
            .AddInParameter(cmd, k_fld_FTPFTPHostFullName, DbType.String, FTPHostFullName)
            .AddInParameter(cmd, k_fld_FTPFTPHostSuffix, DbType.String, FTPHostSuffix)
            .AddInParameter(cmd, k_fld_FTPFTPUserName, DbType.String, FTPUserName)
            ' The three byte arrays go as DbType.Binary and the fourth security value as Int32,
            ' passed as given with no conversion here.
            .AddInParameter(cmd, k_fld_FTPFTPSecurity_1, DbType.Binary, FTPSecurity_1)
            .AddInParameter(cmd, k_fld_FTPFTPSecurity_2, DbType.Binary, FTPSecurity_2)
            .AddInParameter(cmd, k_fld_FTPFTPSecurity_3, DbType.Binary, FTPSecurity_3)
            .AddInParameter(cmd, k_fld_FTPFTPSecurity_4, DbType.Int32, FTPSecurity_4)
            .AddInParameter(cmd, k_fld_FTPFTPLocationSubDirectory, DbType.String, FTPLocationSubDirectory)
            ' The output holds up to 1000 characters. The callers read it only for the message
            ' box, and only when the return code is nonzero.
            .AddOutParameter(cmd, k_prm_ErrorMessage, DbType.String, 1000)
        End With
    End Sub

    ''' <summary>
    ''' Runs the insert procedure and, when the return code is 0, writes the ID parameter's value to
    ''' FTPServerID. A nonzero code shows the procedure's error text and throws a DataException. Any
    ''' other exception shows its own message and is rethrown.
    ''' </summary>
    Protected Overridable Sub DoInsert(ByVal trn As IDbTransaction, ByRef FTPServerID As Int32, ByVal AppId As Int32, ByVal ServerId As Int32, ByVal FTPHostCommonName As String, ByVal FTPHostFullName As String, ByVal FTPHostSuffix As String, ByVal FTPUserName As String, ByVal FTPSecurity_1 As Byte(), ByVal FTPSecurity_2 As Byte(), ByVal FTPSecurity_3 As Byte(), ByVal FTPSecurity_4 As Int32, ByVal FTPLocationSubDirectory As String)

        Try

            Dim cmd As DbCommand = DatabaseManager.SQLServer.GetStoredProcCommand(k_up_tblFTPServers_insert)
            AddFTPServerParameters(cmd, FTPServerID, AppId, ServerId, FTPHostCommonName, FTPHostFullName, FTPHostSuffix, FTPUserName, FTPSecurity_1, FTPSecurity_2, FTPSecurity_3, FTPSecurity_4, FTPLocationSubDirectory)
            ' trn is passed straight on. The public Insert overload without a transaction passes
            ' Nothing here.
            DBHelper.ExecuteNonQuery(cmd, trn)
            ' The return value is read only after ExecuteNonQuery, since a ReturnValue parameter
            ' has no result until the command has run.
            If CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ReturnValue)) = 0 Then
                FTPServerID = CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, k_fld_FTPFTPServerId))
            Else
                MsgBox("Error inserting new FTPServer into database." & vbNewLine & CStr(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ErrorMessage)), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Insert error")
                ' The When filter below lets this DataException pass, so the user sees one message
                ' box, not two.
                Throw New DataException("Error inserting new FTPServer into database.")
            End If

        Catch ex As Exception When Not TypeOf ex Is DataException
            ' This is reached for any exception except DataException, for example a failure
            ' opening the connection or running the procedure, and the box shows that exception's
            ' own text.
            MsgBox("Error inserting new FTPServer into database." & vbNewLine & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")
            ' Throw without an argument passes the original exception and its stack trace on to
            ' the caller.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' This has the same parameter set and error handling as DoInsert, but FTPServerID is ByVal and
    ''' nothing is read back. Only a nonzero return code counts as failure.
    ''' </summary>
    Protected Overridable Sub DoUpdate(ByVal trn As IDbTransaction, ByVal FTPServerID As Int32, ByVal AppId As Int32, ByVal ServerId As Int32, ByVal FTPHostCommonName As String, ByVal FTPHostFullName As String, ByVal FTPHostSuffix As String, ByVal FTPUserName As String, ByVal FTPSecurity_1 As Byte(), ByVal FTPSecurity_2 As Byte(), ByVal FTPSecurity_3 As Byte(), ByVal FTPSecurity_4 As Int32, ByVal FTPLocationSubDirectory As String)

        Try

            Dim cmd As DbCommand = DatabaseManager.SQLServer.GetStoredProcCommand(k_up_tblFTPServers_update)
            AddFTPServerParameters(cmd, FTPServerID, AppId, ServerId, FTPHostCommonName, FTPHostFullName, FTPHostSuffix, FTPUserName, FTPSecurity_1, FTPSecurity_2, FTPSecurity_3, FTPSecurity_4, FTPLocationSubDirectory)
            DBHelper.ExecuteNonQuery(cmd, trn)
            If CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ReturnValue)) <> 0 Then
                MsgBox("Error updating FTPServer into database." & vbNewLine & CStr(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ErrorMessage)), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Update error")
                Throw New DataException("Error updating FTPServer into database.")
            End If

        Catch ex As Exception When Not TypeOf ex Is DataException
            MsgBox("Error updating FTPServer into database." & vbNewLine & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Delete needs only the ID, so it builds its three parameters itself rather than using
    ''' AddFTPServerParameters.
    ''' </summary>
    Protected Overridable Sub DoDelete(ByVal trn As IDbTransaction, ByVal FTPServerID As Int32)
        Try

            Dim cmd As DbCommand = DatabaseManager.SQLServer.GetStoredProcCommand(k_up_tblFTPServers_delete)
            With DatabaseManager.SQLServer
                .AddParameter(cmd, k_prm_ReturnValue, DbType.Int32, 4, ParameterDirection.ReturnValue, True, 0, 0, String.Empty, DataRowVersion.Default, Nothing)
                .AddInParameter(cmd, k_fld_FTPFTPServerId, DbType.Int32, FTPServerID)
                .AddOutParameter(cmd, k_prm_ErrorMessage, DbType.String, 1000)
            End With
            DBHelper.ExecuteNonQuery(cmd, trn)
            ' k_ItemInUse is tested before the general nonzero case, and reversing the order would
            ' turn an in-use refusal into the generic error. For example, k_ItemInUse shows "still
            ' being used", 0 passes with no message, and any other value shows "Error deleting
            ' FTPServer."
            If CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ReturnValue)) = k_ItemInUse Then
                MsgBox("FTPServer is still being used.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Can't delete FTPServer")
                Throw New DataException("FTPServer is still being used.")
            ElseIf CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ReturnValue)) <> 0 Then
                MsgBox("Error deleting FTPServer.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")
                Throw New DataException("Error deleting FTPServer.")
            End If

        Catch ex As SqlClient.SqlException

            ' A SqlException raised during execution lands in this Catch ahead of the general one,
            ' since only the first matching Catch runs, so each failure shows exactly one message
            ' box.
            Select Case ex.Number

                ' Error number 547 gets the same "still being used" message as the k_ItemInUse
                ' return code. Every other number gets the generic one.
                Case 547
                    MsgBox("FTPServer is still being used.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Can't delete FTPServer")
                Case Else
                    MsgBox("Error deleting FTPServer.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")

            End Select
            ' The exception is rethrown after the message, so the caller still sees the failure,
            ' as on every other error path here.
            Throw

        Catch ex As Exception When Not TypeOf ex Is DataException
            ' DataExceptions thrown above are excluded by the filter and pass out without this
            ' second message.
            MsgBox("Error deleting FTPServer.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Database error")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The public overloads differ only in the transaction: these pass Nothing as trn, and the trn
    ''' overloads pass the caller's. The ByRef FTPServerID carries the ID from DoInsert back to the
    ''' caller.
    ''' </summary>
    Public Overridable Sub Insert(ByRef FTPServerID As Int32, ByVal AppId As Int32, ByVal ServerId As Int32, ByVal FTPHostCommonName As String, ByVal FTPHostFullName As String, ByVal FTPHostSuffix As String, ByVal FTPUserName As String, ByVal FTPSecurity_1 As Byte(), ByVal FTPSecurity_2 As Byte(), ByVal FTPSecurity_3 As Byte(), ByVal FTPSecurity_4 As Int32, ByVal FTPLocationSubDirectory As String)
        DoInsert(Nothing, FTPServerID, AppId, ServerId, FTPHostCommonName, FTPHostFullName, FTPHostSuffix, FTPUserName, FTPSecurity_1, FTPSecurity_2, FTPSecurity_3, FTPSecurity_4, FTPLocationSubDirectory)
    End Sub

    Public Overridable Sub Insert(ByVal trn As IDbTransaction, ByRef FTPServerID As Int32, ByVal AppId As Int32, ByVal ServerId As Int32, ByVal FTPHostCommonName As String, ByVal FTPHostFullName As String, ByVal FTPHostSuffix As String, ByVal FTPUserName As String, ByVal FTPSecurity_1 As Byte(), ByVal FTPSecurity_2 As Byte(), ByVal FTPSecurity_3 As Byte(), ByVal FTPSecurity_4 As Int32, ByVal FTPLocationSubDirectory As String)
        DoInsert(trn, FTPServerID, AppId, ServerId, FTPHostCommonName, FTPHostFullName, FTPHostSuffix, FTPUserName, FTPSecurity_1, FTPSecurity_2, FTPSecurity_3, FTPSecurity_4, FTPLocationSubDirectory)
    End Sub

    Public Overridable Sub Update(ByVal FTPServerID As Int32, ByVal AppId As Int32, ByVal ServerId As Int32, ByVal FTPHostCommonName As String, ByVal FTPHostFullName As String, ByVal FTPHostSuffix As String, ByVal FTPUserName As String, ByVal FTPSecurity_1 As Byte(), ByVal FTPSecurity_2 As Byte(), ByVal FTPSecurity_3 As Byte(), ByVal FTPSecurity_4 As Int32, ByVal FTPLocationSubDirectory As String)
        DoUpdate(Nothing, FTPServerID, AppId, ServerId, FTPHostCommonName, FTPHostFullName, FTPHostSuffix, FTPUserName, FTPSecurity_1, FTPSecurity_2, FTPSecurity_3, FTPSecurity_4, FTPLocationSubDirectory)
    End Sub

    Public Overridable Sub Update(ByVal trn As IDbTransaction, ByVal FTPServerID As Int32, ByVal AppId As Int32, ByVal ServerId As Int32, ByVal FTPHostCommonName As String, ByVal FTPHostFullName As String, ByVal FTPHostSuffix As String, ByVal FTPUserName As String, ByVal FTPSecurity_1 As Byte(), ByVal FTPSecurity_2 As Byte(), ByVal FTPSecurity_3 As Byte(), ByVal FTPSecurity_4 As Int32, ByVal FTPLocationSubDirectory As String)
        DoUpdate(trn, FTPServerID, AppId, ServerId, FTPHostCommonName, FTPHostFullName, FTPHostSuffix, FTPUserName, FTPSecurity_1, FTPSecurity_2, FTPSecurity_3, FTPSecurity_4, FTPLocationSubDirectory)
    End Sub

    Public Overridable Sub Delete(ByVal FTPServerID As Int32)
        DoDelete(Nothing, FTPServerID)
    End Sub

    Public Overridable Sub Delete(ByVal trn As IDbTransaction, ByVal FTPServerID As Int32)
        DoDelete(trn, FTPServerID)
    End Sub

    ''' <summary>
    ''' Gets all records from the FTPServers table as an IDataReader.
    ''' </summary>
    Public Overridable Function GetDataReader() As IDataReader
        ' Runs k_up_tblFTPServers_select with no parameters and hands the reader to the caller,
        ' who reads and closes it.
        GetDataReader = DBHelper.ExecuteReader(DBHelper.DBCommand(k_up_tblFTPServers_select), "FTPServers")
    End Function

    ''' <summary>
    ''' Gets the record with this key from the FTPServers table as an IDataReader.
    ''' </summary>
    Public Overridable Function GetDataReader(ByVal FTPServerID As Int32) As IDataReader
        ' This works like the list overload, but the command carries FTPServerID under the key
        ' field's name so the procedure receives the key to select by.
        GetDataReader = DBHelper.ExecuteReader(DBHelper.DBCommand(k_up_tblFTPServers_SelectByPriKey, k_fld_FTPFTPServerId, FTPServerID), "FTPServers")
    End Function

End Class

End Namespace
