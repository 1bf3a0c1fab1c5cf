Imports Microsoft.Win32

''' <summary>
''' The program's start: lists the stored accounts, opens the four dialogs, and runs the selected
''' account's job through SQLJobClass.
''' </summary>
Public Class MainForm
    Public DBUserAccountDisplayList As New JobStart_BAL.DBUserAccountDisplayList
    Public WithEvents SQLJob As New SQLJobClass

    Private Const k_RegistryKey As String = "Software\QuavoRia\Job Start"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        LoadAccounts()
    End Sub

    ''' <summary>
    ''' Lists the accounts as they are stored now.
    ''' </summary>
    Private Sub LoadAccounts()
        DBUserAccountDisplayList.Load()
        dgvAccounts.DataSource = Nothing
        dgvAccounts.DataSource = DBUserAccountDisplayList
    End Sub

    Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click
        If dgvAccounts.CurrentRow Is Nothing Then Exit Sub
        Dim account As JobStart_BAL.DBUserAccountDisplay = CType(DBUserAccountDisplayList.Item(dgvAccounts.CurrentRow.Index), JobStart_BAL.DBUserAccountDisplay)
        ' The job's name serves as the application.
        Dim Application As String = account.JobName

        ' What SQLJobClass's timer reads back: the job's details, and the password encrypted with
        ' its key and IV.
        Dim Password As New BusAppsClasses.Security.Encyrption With {.TextToEncrypt = account.DBAccountPassword}
        Dim RegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(k_RegistryKey)
        RegKey.SetValue("currApplication", Application)
        RegKey.SetValue("currServer", account.ServerName)
        RegKey.SetValue("currDB", account.DatabaseName)
        RegKey.SetValue("currJob", account.JobName)
        RegKey.SetValue("currAccount", account.DBAccountName)
        RegKey.SetValue("currPassword", Password.Encrypt())
        RegKey.SetValue("curr2", Password.Key.Key)
        RegKey.SetValue("curr3", Password.Key.IV)
        RegKey.Close()

        prgRun.Value = 0
        lblStatus.Text = "Running " & account.JobName & " on " & account.ServerName & "..."
        Cursor = Cursors.WaitCursor
        ' One job is followed at a time: its timer reads the values written above.
        btnRun.Enabled = False
        SQLJob.SqlServerJobControl(Application, account.ServerName, account.DatabaseName, account.JobName, account.DBAccountName, account.DBAccountPassword)
        If Not SQLJob.CheckAtInterval.Enabled Then
            ' The job was not started, and its messages have been shown.
            Cursor = Cursors.Default
            lblStatus.Text = account.JobName & " was not started."
            btnRun.Enabled = True
        End If
    End Sub

    Private Sub SQLJob_FurtherProgress() Handles SQLJob.FurtherProgress
        prgRun.PerformStep()
    End Sub

    Private Sub SQLJob_SetCursor(ByVal CursorType As Cursor) Handles SQLJob.SetCursor
        Cursor = CursorType
    End Sub

    Private Sub SQLJob_SuccessStatus(ByVal Status As Short) Handles SQLJob.SuccessStatus
        Select Case Status
            Case 1
                lblStatus.Text = "The job succeeded."
            Case 0
                lblStatus.Text = "The job failed."
            Case -1
                lblStatus.Text = "The job is still running..."
                Exit Sub
            Case Else
                lblStatus.Text = "The job's outcome could not be determined."
        End Select
        prgRun.Value = prgRun.Maximum
        Cursor = Cursors.Default
        btnRun.Enabled = True
    End Sub

    Private Sub btnFTPServers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFTPServers.Click
        Using Dialog As New FTPServer
            Dialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnDBUserAccounts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDBUserAccounts.Click
        Using Dialog As New DBUserAccountDisplay
            Dialog.ShowDialog(Me)
        End Using
        LoadAccounts()
    End Sub

    Private Sub btnDBUserAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDBUserAccount.Click
        Using Dialog As New DBUserAccount
            Dialog.ShowDialog(Me)
        End Using
        LoadAccounts()
    End Sub

    Private Sub btnDUD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDUD.Click
        Using Dialog As New DUD
            Dialog.ShowDialog(Me)
        End Using
    End Sub

End Class
