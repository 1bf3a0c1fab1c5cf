Imports BusAppsClasses
Imports JobStart_BAL

Public Class DBUserAccountDisplay
    ''' <summary>
    ''' The save handlers use this field as their For Each variable, so after a save it refers to
    ''' the last row enumerated rather than staying the empty instance created here.
    ''' </summary>
    Public dbuserAccountDisplay As New JobStart_BAL.DBUserAccountDisplay
    ''' <summary>
    ''' The constructor loads this list and binds it to the grid, so grid edits land on its items,
    ''' and their IsNew and IsDirty flags decide which rows a save sends.
    ''' </summary>
    Public DBUserAccountDisplayList As New JobStart_BAL.DBUserAccountDisplayList

    ''' <summary>
    ''' Calls Encrypt on the caller's Encyrption object and drops the returned bytes, so the caller
    ''' sees only what Encrypt changes on that shared object.
    ''' </summary>
    Private Sub EncryptFieldNew(ByRef Cryption As Security.Encyrption)
        Cryption.Encrypt()
    End Sub
    ''' <summary>
    ''' Builds a fresh Encyrption for the text and replaces its Key and IV with the caller's before
    ''' encrypting, so the returned bytes come from the supplied key pair.
    ''' </summary>
    Private Function EncryptField(ByVal TextToEncrypt As String, ByVal TheKey As Byte(), ByVal TheIV As Byte()) As Byte()
        Dim Secure = New Security.Encyrption With {.TextToEncrypt = TextToEncrypt}

        Secure.Key.Key = TheKey
        Secure.Key.IV = TheIV

        Return Secure.Encrypt()
    End Function

    ''' <summary>
    ''' Walks the bound list and sends each new or changed row through one reused DBUserAccount,
    ''' encrypting its password on the way. Flags are cleared on each row that saves, and the form
    ''' caption reports the running insert and update totals.
    ''' </summary>
    Private Sub btnInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        ' iListCount goes up for every row, skipped ones too, so it always matches the position of
        ' the current row in the list.
        Dim iListCount As Integer = 0
        Dim iInsertCount As Integer = 0
        Dim iUpdateCount As Integer = 0
        ' One DBUserAccount serves every row; each property Save is given is reassigned per row
        ' before the call.
        Dim objDBUserAccount As New JobStart_BAL.DBUserAccount
        ' Reused for every row; after each Encrypt its Key and IV are copied out, so each row
        ' stores the key pair in effect for its own ciphertext.
        Dim objDBAccountPassword As New Security.Encyrption


       
        ' This caption stays only if no row is new or changed and nothing is counted; otherwise
        ' the loop or the final check replaces it.
        Me.dgvDBUserAccountDisplay.FindForm.Text = "Processing..."
        Me.Cursor = Cursors.WaitCursor

        For Each dbuserAccountDisplay In DBUserAccountDisplayList
            ' Rows that are neither new nor dirty are skipped, whatever their IsRemoved flag says.
            If dbuserAccountDisplay.IsDirty = True Or dbuserAccountDisplay.IsNew = True Then
                objDBUserAccount.DBUserAccountID = dbuserAccountDisplay.DBUserAccountID
                objDBUserAccount.JobId = dbuserAccountDisplay.JobId
                objDBUserAccount.ServerId = dbuserAccountDisplay.ServerId
                objDBUserAccount.DatabaseId = dbuserAccountDisplay.DatabaseId
                objDBUserAccount.DBAccountName = dbuserAccountDisplay.DBAccountName

                If dbuserAccountDisplay.IsNew = True Then
                    ' The password is encrypted again on every save, whether or not it changed.
                    objDBAccountPassword.TextToEncrypt = dbuserAccountDisplay.DBAccountPassword
                    objDBUserAccount.Security_1 = objDBAccountPassword.Encrypt
                    objDBUserAccount.Security_2 = objDBAccountPassword.Key.Key
                    objDBUserAccount.Security_3 = objDBAccountPassword.Key.IV
                    ' Security_4 keeps the ciphertext length, for example 32 for a 32-byte result.
                    objDBUserAccount.Security_4 = objDBUserAccount.Security_1.Length
                    ' The count is taken before Save and needs an ID above -1. A new row with ID
                    ' -1 is still saved but not counted, while ID 0 is counted.
                    If objDBUserAccount.DBUserAccountID > -1 Then
                        iInsertCount += 1
                    End If
                Else
                    objDBAccountPassword.TextToEncrypt = dbuserAccountDisplay.DBAccountPassword
                    objDBUserAccount.Security_1 = objDBAccountPassword.Encrypt
                    objDBUserAccount.Security_2 = objDBAccountPassword.Key.Key
                    objDBUserAccount.Security_3 = objDBAccountPassword.Key.IV
                    objDBUserAccount.Security_4 = objDBUserAccount.Security_1.Length
                    ' Every dirty existing row is counted before Save runs, so the total counts
                    ' attempts, not successful saves.
                    iUpdateCount += 1
                End If

                objDBUserAccount.IsActive = dbuserAccountDisplay.IsActive
                objDBUserAccount.IsNew = dbuserAccountDisplay.IsNew
                objDBUserAccount.IsDirty = dbuserAccountDisplay.IsDirty
                objDBUserAccount.IsRemoved = dbuserAccountDisplay.IsRemoved
                ' A row that isn't saved keeps its flags, so it is sent again as it is.
                If objDBUserAccount.Save(Nothing) Then
                    ' The flags are cleared through the list index, so the next click skips this
                    ' row.
                    CType(DBUserAccountDisplayList.Item(iListCount), JobStart_BAL.DBUserAccountDisplay).IsNew = False
                    CType(DBUserAccountDisplayList.Item(iListCount), JobStart_BAL.DBUserAccountDisplay).IsDirty = False
                End If
                
                ' The caption is rebuilt from the totals after each changed row, so the last one
                ' wins. With two counted inserts and one update it reads "2 new rows inserted. 1
                ' row updated."
                dgvDBUserAccountDisplay.CurrentRow.Selected = True
                If iInsertCount = 1 Then
                    dgvDBUserAccountDisplay.FindForm.Text = "1 new row inserted. "
                ElseIf iInsertCount > 1 Then
                    dgvDBUserAccountDisplay.FindForm.Text = iInsertCount.ToString & " new rows inserted. "
                Else
                    dgvDBUserAccountDisplay.FindForm.Text = "No new rows were inserted. "
                End If
                If iUpdateCount = 1 Then
                    dgvDBUserAccountDisplay.FindForm.Text = dgvDBUserAccountDisplay.FindForm.Text & "1 row updated."
                ElseIf iUpdateCount > 1 Then
                    dgvDBUserAccountDisplay.FindForm.Text = dgvDBUserAccountDisplay.FindForm.Text & iUpdateCount.ToString & " rows updated."
                Else
                    dgvDBUserAccountDisplay.FindForm.Text = dgvDBUserAccountDisplay.FindForm.Text & "No rows were updated."
                End If
            End If
            iListCount += 1
        Next

        ' Overrides the counts text when nothing was counted, so a single new row with ID -1 that
        ' was saved still shows "No changes".
        If (iInsertCount + iUpdateCount) = 0 Then
            dgvDBUserAccountDisplay.FindForm.Text = "No changes"
        End If
       

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Repeats the insert handler's steps on the same list with its own counters, so both buttons
    ''' save new and dirty rows alike.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim iInsertCount As Integer = 0
        Dim iUpdateCount As Integer = 0
        Dim iListCount As Integer = 0
        Dim objDBUserAccount As New JobStart_BAL.DBUserAccount
        Dim objDBAccountPassword As New Security.Encyrption


        Me.dgvDBUserAccountDisplay.FindForm.Text = "Processing..."
        Me.Cursor = Cursors.WaitCursor

        For Each dbuserAccountDisplay In DBUserAccountDisplayList
            If dbuserAccountDisplay.IsDirty = True Or dbuserAccountDisplay.IsNew = True Then
                objDBUserAccount.DBUserAccountID = dbuserAccountDisplay.DBUserAccountID
                objDBUserAccount.JobId = dbuserAccountDisplay.JobId
                objDBUserAccount.ServerId = dbuserAccountDisplay.ServerId
                objDBUserAccount.DatabaseId = dbuserAccountDisplay.DatabaseId
                objDBUserAccount.DBAccountName = dbuserAccountDisplay.DBAccountName
               
                If dbuserAccountDisplay.IsNew = True Then
                    objDBAccountPassword.TextToEncrypt = dbuserAccountDisplay.DBAccountPassword
                    objDBUserAccount.Security_1 = objDBAccountPassword.Encrypt
                    objDBUserAccount.Security_2 = objDBAccountPassword.Key.Key
                    objDBUserAccount.Security_3 = objDBAccountPassword.Key.IV
                    objDBUserAccount.Security_4 = objDBUserAccount.Security_1.Length
                    If objDBUserAccount.DBUserAccountID > -1 Then
                        iInsertCount += 1
                    End If
                Else
                    objDBAccountPassword.TextToEncrypt = dbuserAccountDisplay.DBAccountPassword
                    objDBUserAccount.Security_1 = objDBAccountPassword.Encrypt
                    objDBUserAccount.Security_2 = objDBAccountPassword.Key.Key
                    objDBUserAccount.Security_3 = objDBAccountPassword.Key.IV
                    objDBUserAccount.Security_4 = objDBUserAccount.Security_1.Length
                    iUpdateCount += 1
                End If

                objDBUserAccount.IsActive = dbuserAccountDisplay.IsActive
                objDBUserAccount.IsNew = dbuserAccountDisplay.IsNew
                objDBUserAccount.IsDirty = dbuserAccountDisplay.IsDirty
                objDBUserAccount.IsRemoved = dbuserAccountDisplay.IsRemoved
                ' A row that isn't saved keeps its flags, so it is sent again as it is.
                If objDBUserAccount.Save(Nothing) Then
                    CType(DBUserAccountDisplayList.Item(iListCount), JobStart_BAL.DBUserAccountDisplay).IsNew = False
                    CType(DBUserAccountDisplayList.Item(iListCount), JobStart_BAL.DBUserAccountDisplay).IsDirty = False
                End If


                dgvDBUserAccountDisplay.CurrentRow.Selected = True
                ' This text is always replaced by the If block that follows.
                dgvDBUserAccountDisplay.FindForm.Text = "new row inserted"
                If iInsertCount = 1 Then
                    dgvDBUserAccountDisplay.FindForm.Text = "1 new row inserted. "
                ElseIf iInsertCount > 1 Then
                    dgvDBUserAccountDisplay.FindForm.Text = iInsertCount.ToString & " new rows inserted. "
                Else
                    dgvDBUserAccountDisplay.FindForm.Text = "No new rows were inserted. "
                End If
                If iUpdateCount = 1 Then
                    dgvDBUserAccountDisplay.FindForm.Text = dgvDBUserAccountDisplay.FindForm.Text & "1 row updated."
                ElseIf iUpdateCount > 1 Then
                    dgvDBUserAccountDisplay.FindForm.Text = dgvDBUserAccountDisplay.FindForm.Text & iUpdateCount.ToString & " rows updated."
                Else
                    dgvDBUserAccountDisplay.FindForm.Text = dgvDBUserAccountDisplay.FindForm.Text & "No rows were updated."
                End If
            End If
            iListCount += 1
        Next
        ' As in the insert handler, a saved row that was never counted still leaves "No changes".
        If (iInsertCount + iUpdateCount) = 0 Then
            dgvDBUserAccountDisplay.FindForm.Text = "No changes"
        End If
        

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Closes without saving, so rows still flagged new or dirty are not written.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DBUserAccountDisplayList.Load()
        ' The list is loaded before binding, so the grid opens showing the loaded rows.
        dgvDBUserAccountDisplay.DataSource = DBUserAccountDisplayList
    End Sub

End Class
