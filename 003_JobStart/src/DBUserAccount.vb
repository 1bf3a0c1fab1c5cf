''' <summary>
''' A form that binds all loaded DB user accounts to a grid and, on Insert, builds one account from
''' the inputs, encrypts the typed password and saves it. When the list has at least four entries,
''' the constructor decrypts the fourth one's stored bytes with its stored key and IV into the
''' account name box.
''' </summary>
Public Class DBUserAccount
    Public dbuserAccount As New JobStart_BAL.DBUserAccount
    Public DBUserAccountList As New JobStart_BAL.DBUserAccountList
    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        DialogResult = Windows.Forms.DialogResult.OK
        ' Val reads only the leading number, so "12abc" gives 12 and non-numeric text gives 0.
        dbuserAccount.DBUserAccountID = CInt(Val(cboDBUserAccount.Text))
        dbuserAccount.JobId = CInt(Val(cboJob.Text))
        dbuserAccount.ServerId = CInt(Val(cboServer.Text))
        dbuserAccount.DatabaseId = CInt(Val(cboDatabase.Text))
        dbuserAccount.DBAccountName = txtDBAccountName.Text
        Dim Password As New BusAppsClasses.Security.Encyrption With {.TextToEncrypt = txtDBAccountPassword.Text}
        dbuserAccount.Security_1 = Password.Encrypt
        dbuserAccount.Security_2 = Password.Key.Key
        dbuserAccount.Security_3 = Password.Key.IV
        ' The stored length tells the constructor how many elements to copy back before
        ' decrypting.
        dbuserAccount.Security_4 = dbuserAccount.Security_1.Length
        dbuserAccount.Save(Nothing)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        DBUserAccountList.Load()
        dgvDBUserAccount.DataSource = DBUserAccountList


        Dim enc As New BusAppsClasses.Security.Encyrption
        Dim jAccount As JobStart_BAL.DBUserAccount
        ' The fourth account is shown only when there is one.
        If DBUserAccountList.Count > 3 Then
            ' The index is zero-based, so 3 is the fourth entry.
            jAccount = DBUserAccountList.Item(3)

            ' A stored length of 16 gives a buffer with indexes 0 to 15.
            ReDim enc.TextToDecrypt(jAccount.Security_4 - 1)
            For i = 0 To jAccount.Security_4 - 1
                enc.TextToDecrypt(i) = jAccount.Security_1(i)
            Next
            enc.Key.Key = jAccount.Security_2
            enc.Key.IV = jAccount.Security_3
            txtDBAccountName.Text = enc.Decrypt
        End If
        ' Add any initialization after the InitializeComponent() call.

    End Sub


End Class
