Option Explicit On
Option Strict On
Imports JobStart_BAL
Imports JobStart_BAL.JobStart.BLC
Imports System.Security
Imports BusAppsClasses

Public Class FTPServer

    Public CurrentFTPServer As New JobStart_BAL.FTPServer
    Public FTPServerList As New JobStart_BAL.FTPServerList
    Public BindSource As New BindingSource
    Public Event DataChanged(ByVal sender As Object, ByVal e As DataChangedEventsArgs)

    ''' <summary>
    ''' The raised event always carries Me as its sender; the sender argument is ignored.
    ''' </summary>
    Protected Sub OnDataChanged(ByVal sender As Object, ByVal change As DataChangedEventsArgs)
        RaiseEvent DataChanged(Me, change)
    End Sub

    ''' <summary>
    ''' Runs Encrypt on the caller's encryption object and discards the returned bytes.
    ''' </summary>
    Private Sub EncryptFieldNew(ByRef Cryption As BusAppsClasses.Security.Encyrption)
        Cryption.Encrypt()
    End Sub

    ''' <summary>
    ''' Builds a fresh encryption object with the caller's key and IV and returns its Encrypt
    ''' output. The button handlers differ: they read the key and IV from the object after
    ''' encrypting.
    ''' </summary>
    Private Function EncryptField(ByVal TextToEncrypt As String, _
                                  ByVal TheKey() As Byte, ByVal TheIV() As Byte) As Byte()
        Dim Cryption As New BusAppsClasses.Security.Encyrption
        Cryption.TextToEncrypt = TextToEncrypt
        Cryption.Key.Key = TheKey
        Cryption.Key.IV = TheIV
        EncryptField = Cryption.Encrypt()

    End Function

    ''' <summary>
    ''' Saves every changed row and writes each saved row's ID back into the grid. The loop assigns
    ''' the public CurrentFTPServer field, so after the click that field holds the last list item. A
    ''' single ServerRecord and a single Cypher are refilled for each row, so a row's values
    ''' overwrite the previous row's values instead of accumulating.
    ''' </summary>
    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        Dim i As Int32 = 0
        Dim NewRecs As Int32 = 0
        Dim UpdatedRecs As Int32 = 0
        Dim ServerRecord As New JobStart_BAL.FTPServer
        Dim Cypher As New BusAppsClasses.Security.Encyrption

        dgvFTPServer.FindForm.Text = "Processing..."
        Me.Cursor = Cursors.WaitCursor

        ' i counts every list item, including skipped ones, so it stays equal to the item's
        ' position in FTPServerList and to its grid row, since the grid is bound to that list.
        For Each CurrentFTPServer In FTPServerList
            ' Or evaluates both flags. Rows with neither flag set are skipped, but i still
            ' advances past them.
            If CurrentFTPServer.IsDirty Or CurrentFTPServer.IsNew Then
                ServerRecord.FTPServerID = CurrentFTPServer.FTPServerID
                ServerRecord.AppId = CurrentFTPServer.AppId
                ServerRecord.ServerId = CurrentFTPServer.ServerId
                ServerRecord.FTPHostCommonName = CurrentFTPServer.FTPHostCommonName
                ServerRecord.FTPHostFullName = CurrentFTPServer.FTPHostFullName
                ServerRecord.FTPHostSuffix = CurrentFTPServer.FTPHostSuffix
                ServerRecord.FTPUserName = CurrentFTPServer.FTPUserName
                'Password 
                If CurrentFTPServer.IsNew Then
                    Cypher.TextToEncrypt = CurrentFTPServer.FTPUserPassword
                    ' FTPSecurity_1 holds the encrypted password bytes, _2 and _3 hold the key and
                    ' IV read after Encrypt, and _4 holds the cipher length. For example, a
                    ' 16-byte result stores 16.
                    ServerRecord.FTPSecurity_1 = Cypher.Encrypt
                    ServerRecord.FTPSecurity_2 = Cypher.Key.Key
                    ServerRecord.FTPSecurity_3 = Cypher.Key.IV
                    ServerRecord.FTPSecurity_4 = ServerRecord.FTPSecurity_1.Length
                    ' A new row is counted only when its ID is above -1, so a new row with ID -1
                    ' adds to neither counter. The count is taken before Save runs, whatever Save
                    ' returns.
                    If ServerRecord.FTPServerID > -1 Then NewRecs += 1
                Else
                    ' Existing rows take the same encryption path. Each one is counted as updated
                    ' before Save runs.
                    Cypher.TextToEncrypt = CurrentFTPServer.FTPUserPassword
                    ServerRecord.FTPSecurity_1 = Cypher.Encrypt
                    ServerRecord.FTPSecurity_2 = Cypher.Key.Key
                    ServerRecord.FTPSecurity_3 = Cypher.Key.IV
                    ServerRecord.FTPSecurity_4 = ServerRecord.FTPSecurity_1.Length
                    UpdatedRecs += 1
                End If
                'End Password
                ServerRecord.FTPLocationSubDirectory = CurrentFTPServer.FTPLocationSubDirectory
                ServerRecord.IsActive = CurrentFTPServer.IsActive
                ' The state flags are copied so the record passed to Save carries the same new,
                ' dirty and removed state as the grid row.
                ServerRecord.IsNew = CurrentFTPServer.IsNew
                ServerRecord.IsDirty = CurrentFTPServer.IsDirty
                ServerRecord.IsRemoved = CurrentFTPServer.IsRemoved
                ' A row that isn't saved keeps its flags, so it is sent again as it is.
                If ServerRecord.Save(Nothing) Then
                    ' Column 0 of row i becomes the current cell and receives the FTPServerID that
                    ' ServerRecord holds after Save.
                    dgvFTPServer.CurrentCell = dgvFTPServer.Item(0, i)
                    dgvFTPServer.CurrentCell.Value = ServerRecord.FTPServerID
                    ' The flags are cleared on the list item rather than on ServerRecord, so a
                    ' later click skips this row unless it is edited again.
                    CType(FTPServerList.Item(i), JobStart_BAL.FTPServer).IsNew = False
                    CType(FTPServerList.Item(i), JobStart_BAL.FTPServer).IsDirty = False
                End If
                If Not dgvFTPServer.CurrentRow Is Nothing Then dgvFTPServer.CurrentRow.Selected = True
                ' The title is rebuilt after each changed row from the running totals, so it ends
                ' with the final counts. Two inserts and one update give "2 new rows inserted. 1
                ' row updated."
                If NewRecs = 1 Then
                    dgvFTPServer.FindForm.Text = "1 new row inserted. "
                ElseIf NewRecs > 1 Then
                    dgvFTPServer.FindForm.Text = CStr(NewRecs) & " new rows inserted. "
                Else
                    dgvFTPServer.FindForm.Text = "No new rows were inserted. "
                End If
                If UpdatedRecs = 1 Then
                    dgvFTPServer.FindForm.Text += "1 row updated."
                ElseIf UpdatedRecs > 1 Then
                    dgvFTPServer.FindForm.Text += CStr(UpdatedRecs) & " rows updated."
                Else
                    dgvFTPServer.FindForm.Text += "No rows were updated."
                End If
            End If
            i += 1
        Next

        ' When neither counter moved, the text is replaced with "No changes". This also happens
        ' when only new rows with ID -1 were processed.
        If NewRecs + UpdatedRecs = 0 Then
            dgvFTPServer.FindForm.Text = "No changes"
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same save loop as btnInsert_Click, except that saved IDs are not written back into grid
    ''' cells and the current cell is not moved.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim ServerRecord As New JobStart_BAL.FTPServer
        Dim i As Int32 = 0
        Dim NewRecs As Int32 = 0
        Dim UpdatedRecs As Int32 = 0
        Dim Cypher As New BusAppsClasses.Security.Encyrption

        dgvFTPServer.FindForm.Text = "Processing..."
        Me.Cursor = Cursors.WaitCursor

        For Each CurrentFTPServer In FTPServerList
            If CurrentFTPServer.IsDirty Or CurrentFTPServer.IsNew Then
                ServerRecord.FTPServerID = CurrentFTPServer.FTPServerID
                ServerRecord.AppId = CurrentFTPServer.AppId
                ServerRecord.ServerId = CurrentFTPServer.ServerId
                ServerRecord.FTPHostCommonName = CurrentFTPServer.FTPHostCommonName
                ServerRecord.FTPHostFullName = CurrentFTPServer.FTPHostFullName
                ServerRecord.FTPHostSuffix = CurrentFTPServer.FTPHostSuffix
                ServerRecord.FTPUserName = CurrentFTPServer.FTPUserName
                'Password 
                If CurrentFTPServer.IsNew Then
                    Cypher.TextToEncrypt = CurrentFTPServer.FTPUserPassword
                    ServerRecord.FTPSecurity_1 = Cypher.Encrypt
                    ServerRecord.FTPSecurity_2 = Cypher.Key.Key
                    ServerRecord.FTPSecurity_3 = Cypher.Key.IV
                    ServerRecord.FTPSecurity_4 = ServerRecord.FTPSecurity_1.Length
                    If ServerRecord.FTPServerID > -1 Then NewRecs += 1
                Else
                    Cypher.TextToEncrypt = CurrentFTPServer.FTPUserPassword
                    ServerRecord.FTPSecurity_1 = Cypher.Encrypt
                    ServerRecord.FTPSecurity_2 = Cypher.Key.Key
                    ServerRecord.FTPSecurity_3 = Cypher.Key.IV
                    ServerRecord.FTPSecurity_4 = ServerRecord.FTPSecurity_1.Length
                    UpdatedRecs += 1
                End If
                'End Password
                ServerRecord.FTPLocationSubDirectory = CurrentFTPServer.FTPLocationSubDirectory
                ServerRecord.IsActive = CurrentFTPServer.IsActive
                ServerRecord.IsNew = CurrentFTPServer.IsNew
                ServerRecord.IsDirty = CurrentFTPServer.IsDirty
                ServerRecord.IsRemoved = CurrentFTPServer.IsRemoved
                ' On a successful save the list item's flags are cleared. On failure the flags
                ' stay set, so the row is sent again on the next click.
                If ServerRecord.Save(Nothing) Then
                    CType(FTPServerList.Item(i), JobStart_BAL.FTPServer).IsNew = False
                    CType(FTPServerList.Item(i), JobStart_BAL.FTPServer).IsDirty = False
                End If
                If Not dgvFTPServer.CurrentRow Is Nothing Then dgvFTPServer.CurrentRow.Selected = True
                dgvFTPServer.FindForm.Text = "new row inserted"
                If NewRecs = 1 Then
                    dgvFTPServer.FindForm.Text = "1 new row inserted. "
                ElseIf NewRecs > 1 Then
                    dgvFTPServer.FindForm.Text = CStr(NewRecs) & " new rows inserted. "
                Else
                    dgvFTPServer.FindForm.Text = "No new rows were inserted. "
                End If
                If UpdatedRecs = 1 Then
                    dgvFTPServer.FindForm.Text += "1 row updated."
                ElseIf UpdatedRecs > 1 Then
                    dgvFTPServer.FindForm.Text += CStr(UpdatedRecs) & " rows updated."
                Else
                    dgvFTPServer.FindForm.Text += "No rows were updated."
                End If
            End If
            i += 1
        Next

        If NewRecs + UpdatedRecs = 0 Then
            dgvFTPServer.FindForm.Text = "No changes"
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Setting DialogResult before Close lets a caller that opened the form with ShowDialog see
        ' Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' InitializeComponent has to run first because it creates dgvFTPServer. Load runs before
    ''' binding so the grid opens showing the loaded rows.
    ''' </summary>
    Sub New()

        Me.InitializeComponent()
        FTPServerList.Load()
        dgvFTPServer.DataSource = FTPServerList

    End Sub

    ''' <summary>
    ''' The form handles its own DataChanged event to keep FTPServerList in step with the change.
    ''' Inserted adds e.BE, Updated leaves the list as it is, and Deleted removes e.BE. The grid is
    ''' then repainted.
    ''' </summary>
    Private Sub FTPServer_DataChanged(ByVal sender As Object, ByVal e As JobStart_BAL.JobStart.BLC.DataChangedEventsArgs) Handles Me.DataChanged

        Select Case e.Change
            Case DataChangedEventsArgs.ChangeType.Inserted
                If Not FTPServerList Is Nothing Then FTPServerList.Add(e.BE)
            Case DataChangedEventsArgs.ChangeType.Updated
            Case DataChangedEventsArgs.ChangeType.Deleted
                FTPServerList.Remove(e.BE)
        End Select
        dgvFTPServer.Refresh()
    End Sub

End Class
