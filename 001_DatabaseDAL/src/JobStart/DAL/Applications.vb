' Inserts, updates, deletes and reads application rows through the stored procedures named in
' Constants. Each public write overload forwards to a Protected Overridable Do method, passing
' either Nothing or the caller's transaction, so a subclass can change a write in one place. A Do
' method builds its command from DatabaseManager.SQLServer with a return-value parameter, the
' business inputs and an @ErrorMessage output, runs it, and then judges success by the return
' code. Reads return readers built by DBHelper, which reports its own failures.
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Diagnostics.CodeAnalysis

Namespace JobStart.DAL
''' <summary>
''' Data access for the applications list through stored procedures. A write that fails is shown to
''' the user in a message box and then thrown on, so the caller, and its transaction, can see it.
''' </summary>
Public Class Applications

    ''' <summary>
    ''' The ByRef AppID is sent as an input and, when the return code is 0, reassigned from the
    ''' command's AppID parameter; a non-zero code leaves it unchanged and raises a DataException.
    ''' </summary>
    Protected Overridable Sub DoInsert(ByVal trn As IDbTransaction, _
                                       ByRef AppID As Integer, _
                                       ByVal AppName As String)

        ' Command creation is inside the Try too, so a failure while building the command also
        ' reaches the message box and is rethrown.
        Try
            ' создание команды для вставки в базу
            Dim cmd As DbCommand = DatabaseManager.SQLServer.GetStoredProcCommand(k_up_tblApplications_insert)

            ' параметры процедуры
            With DatabaseManager.SQLServer

                ' обязательный выходной
                .AddParameter(cmd, k_prm_ReturnValue, DbType.Int32, 4, ParameterDirection.ReturnValue, _
                              True, 0, 0, "", DataRowVersion.Default, Nothing)

                ' *** обязательные бизнес параметры***
                .AddInParameter(cmd, k_fld_AppAppID, DbType.Int32, AppID)
                .AddInParameter(cmd, k_fld_AppAppName, DbType.String, AppName)


                ' обязательный выходной ошибки
                .AddOutParameter(cmd, k_prm_ErrorMessage, DbType.String, 1000)
            End With

            ' выполнение команды
            If trn Is Nothing Then
                DatabaseManager.SQLServer.ExecuteNonQuery(cmd)
            Else
                ' Inside a transaction the insert commits or rolls back with the caller's other
                ' work; the exceptions thrown below are what let the caller decide to roll back.
                DatabaseManager.SQLServer.ExecuteNonQuery(cmd, trn)
            End If

            ' чтение возвращенных параметров
            If CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ReturnValue)) = 0 Then

                ' *** возвращаемые параметры ***
                AppID = CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, k_fld_AppAppID))
            Else
                ' For example, a return code of -1 with some @ErrorMessage text shows the fixed
                ' line, a line break, and then that text.
                MsgBox("Error inserting new application into database." & vbCrLf _
                       & CType(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ErrorMessage), String), _
                       MsgBoxStyle.Information, "Insert error")
                ' A DataException is used because the filtered Catch below skips it, so the user
                ' sees one message box and the caller still gets the exception.
                Throw New DataException("Error inserting new application into database.")
            End If

        Catch ex As Exception When Not TypeOf ex Is DataException
            ' Any other exception, including connection errors, is shown and passed on to the caller.
            MsgBox("Error inserting new application into database." _
                       & vbCrLf & ex.Message, _
                       MsgBoxStyle.Information, "Database error")
            ' Throw with no argument rethrows the same exception and keeps its original stack
            ' trace.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same steps as DoInsert, but AppID is passed by value and nothing is read back;
    ''' the empty Then branch makes return code 0 the only success.
    ''' </summary>
    Protected Overridable Sub DoUpdate(ByVal trn As IDbTransaction, _
                                       ByVal AppID As Integer, _
                                       ByVal AppName As String)


        Try
            ' создание команды для обновления записи
            Dim cmd As DbCommand = DatabaseManager.SQLServer.GetStoredProcCommand(k_up_tblApplications_update)

            ' параметры процедуры
            With DatabaseManager.SQLServer

                ' обязательный выходной
                .AddParameter(cmd, k_prm_ReturnValue, DbType.Int32, 4, ParameterDirection.ReturnValue, _
                              True, 0, 0, "", DataRowVersion.Default, Nothing)

                ' *** обязательные бизнес параметры***
                .AddInParameter(cmd, k_fld_AppAppID, DbType.Int32, AppID)
                .AddInParameter(cmd, k_fld_AppAppName, DbType.String, AppName)


                ' обязательный выходной ошибки
                .AddOutParameter(cmd, k_prm_ErrorMessage, DbType.String, 1000)
            End With

            ' выполнение команды
            If trn Is Nothing Then
                DatabaseManager.SQLServer.ExecuteNonQuery(cmd)
            Else
                DatabaseManager.SQLServer.ExecuteNonQuery(cmd, trn)
            End If

            ' чтение возвращенных параметров
            If CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ReturnValue)) = 0 Then
            Else
                MsgBox("Error updating application into database." & vbCrLf _
                       & CType(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ErrorMessage), String), _
                       MsgBoxStyle.Information, "Update error")
                Throw New DataException("Error updating application into database.")
            End If

        Catch ex As Exception When Not TypeOf ex Is DataException
            MsgBox("Error updating application into database." & vbCrLf _
                   & ex.Message, _
                   MsgBoxStyle.Information, "Database error")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Delete has three outcomes from the return code (in use, success, other failure), plus
    ''' separate handling of a SqlException raised during execution.
    ''' </summary>
    Protected Overridable Sub DoDelete(ByVal trn As IDbTransaction, _
                                       ByVal AppID As Integer)


        Try
            ' создание команды для удаления записи
            Dim cmd As DbCommand = DatabaseManager.SQLServer.GetStoredProcCommand(k_up_tblApplications_delete)

            ' параметры процедуры
            With DatabaseManager.SQLServer

                ' обязательный выходной
                .AddParameter(cmd, k_prm_ReturnValue, DbType.Int32, 4, ParameterDirection.ReturnValue, _
                              True, 0, 0, "", DataRowVersion.Default, Nothing)

                ' *** обязательные бизнес параметры***
                .AddInParameter(cmd, k_fld_AppAppID, DbType.Int32, AppID)

                ' обязательный выходной ошибки
                .AddOutParameter(cmd, k_prm_ErrorMessage, DbType.String, 1000)
            End With

            ' выполнение команды
            If trn Is Nothing Then
                DatabaseManager.SQLServer.ExecuteNonQuery(cmd)
            Else
                DatabaseManager.SQLServer.ExecuteNonQuery(cmd, trn)
            End If

            ' чтение возвращенных параметров
            If CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ReturnValue)) = k_ItemInUse Then
                ' Tested before 0: a return of -100, the value of k_ItemInUse, shows the in-use
                ' message.
                MsgBox("Application is still being used.", _
                       MsgBoxStyle.Information, "Can't delete application")
                ' This DataException passes both Catch clauses below, because it is not a
                ' SqlException and the filter excludes it.
                Throw New DataException("Application is still being used.")
            ElseIf CInt(DatabaseManager.SQLServer.GetParameterValue(cmd, k_prm_ReturnValue)) = 0 Then
            Else
                ' Any other non-zero code, for example -1, gets only the generic text; the
                ' @ErrorMessage output is not shown on this path.
                MsgBox("Error deleting application.", _
                       MsgBoxStyle.Information, "Database error")
                Throw New DataException("Error deleting application.")
            End If
        Catch sqlex As SqlException
            ' Error number 547 gets the same in-use wording as the k_ItemInUse return code; every
            ' other number gets the generic text, and both are rethrown.
            Select Case sqlex.Number
                Case 547
                    MsgBox("Application is still being used.", MsgBoxStyle.Information, "Can't delete application")
                Case Else
                    MsgBox("Error deleting application.", MsgBoxStyle.Information, "Database error")
            End Select
            Throw
        Catch ex As Exception When Not TypeOf ex Is DataException
            ' Non-SQL exceptions also show the generic message, and are passed on to the caller.
            MsgBox("Error deleting application.", _
                   MsgBoxStyle.Information, "Database error")
            ' This clause must stay after the SqlException clause: VB takes the first matching
            ' Catch, and this filter would also match a SqlException and show the generic text for
            ' it.
            Throw
        End Try
    End Sub

    ' вставка записи в базу
    Public Overridable Sub Insert(ByRef AppID As Integer, _
                                  ByVal AppName As String)
        ' Passing Nothing runs the insert outside any transaction of the caller.
        DoInsert(Nothing, AppID, AppName)
    End Sub

    ' вставка записи в базу
    Public Overridable Sub Insert(ByVal trn As IDbTransaction, _
                                  ByRef AppID As Integer, _
                                  ByVal AppName As String)
        DoInsert(trn, AppID, AppName)
    End Sub
    ' обновление записи в базе
    Public Overridable Sub Update(ByVal AppID As Integer, _
                                  ByVal AppName As String)
        DoUpdate(Nothing, AppID, AppName)
    End Sub

    ' обновление записи в базе
    Public Overridable Sub Update(ByVal trn As IDbTransaction, _
                                  ByVal AppID As Integer, _
                                  ByVal AppName As String)
        DoUpdate(trn, AppID, AppName)
    End Sub
    ' удаление записи из базы
    Public Overridable Sub Delete(ByVal AppID As Integer)
        DoDelete(Nothing, AppID)
    End Sub

    ' удаление записи из базы
    Public Overridable Sub Delete(ByVal trn As IDbTransaction, _
                                  ByVal AppID As Integer)
        DoDelete(trn, AppID)

    End Sub

    ' чтение записей из базы
    Public Overridable Function GetDataReader() As IDataReader
        ' Runs the parameterless select procedure; if DBHelper.ExecuteReader fails, it shows its
        ' own message and this function returns Nothing, so callers should check for it.
        GetDataReader = DBHelper.ExecuteReader(DBHelper.DBCommand(k_up_tblApplications_select), "Applications")
    End Function

    ' чтение записей из базы
    Public Overridable Function GetDataReader(ByVal Combined As Boolean) As IDataReader
        ' Runs SelectCombined with no input parameters, built by the one-argument DBCommand
        ' overload.
        GetDataReader = DBHelper.ExecuteReader(DBHelper.DBCommand(k_up_tblApplications_SelectCombined), "Applications")
    End Function

    ' чтение записей из базы по столбцу
    Public Overridable Function GetDataReader(ByVal ID As Integer) As IDataReader

        ' The Integer overload of DBHelper.DBCommand adds ID as an Int32 parameter named AppID;
        ' for example, ID 7 selects through selectbyPriKey with AppID = 7.
        GetDataReader = DBHelper.ExecuteReader(DBHelper.DBCommand(k_up_tblApplications_selectbyPriKey, k_fld_AppAppID, ID), "Applications")

    End Function


End Class
End Namespace
