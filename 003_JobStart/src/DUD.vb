''' <summary>
''' Shows a dialog whose grid lists database user accounts. The constructor connects to the
''' Job_Start database and runs the select procedure. It passes the reader to a DUDList that builds
''' one object per row, then binds that list to dgvDUD. If the connection fails, a message is shown
''' and the grid is left unbound; if reading fails, the error text is shown and any rows read before
''' it stay bound. OK and Cancel only set DialogResult and close.
''' </summary>
Public Class DUD
	''' <summary>
	''' Column names of the account display view, followed by the names of three stored procedures;
	''' the constructor runs only the plain select.
	''' </summary>
	Public Const k_fld_DUDDBUserAccountID As String = "DBUserAccountID"
	Public Const k_fld_DUDJobId As String = "JobId"
	Public Const k_fld_DUDJobName As String = "JobName"
	Public Const k_fld_DUDServerId As String = "ServerId"
	Public Const k_fld_DUDServerName As String = "ServerName"
	Public Const k_fld_DUDDatabaseId As String = "DatabaseId"
	Public Const k_fld_DUDDatabaseName As String = "DatabaseName"
	Public Const k_fld_DUDDBAccountName As String = "DBAccountName"
	Public Const k_fld_DUDSecurity_1 As String = "Security_1"
	Public Const k_fld_DUDSecurity_2 As String = "Security_2"
	Public Const k_fld_DUDSecurity_3 As String = "Security_3"
	Public Const k_fld_DUDSecurity_4 As String = "Security_4"
	Public Const k_up_vwDBUserAccountDisplays_select As String = "up_vwDBUserAccountDisplays_select"
    Public Const k_up_vwDBUserAccountDisplays_SelectByPriKey As String = "up_vwDBUserAccountDisplays_SelectByPriKey"
    Public Const k_up_vwDBUserAccountDisplays_selectbywhere As String = "up_vwDBUserAccountDisplays_selectbywhere"

    ''' <summary>
    ''' Each ordinal, from DBUserAccountID = 0 to Security_4 = 11, matches a column position in the
    ''' reader, the same numbering DUDList uses.
    ''' </summary>
    Friend Enum DBUserAccountDisplaysColumn
        DBUserAccountID
        JobId
        JobName
        ServerId
        ServerName
        DatabaseId
        DatabaseName
        DBAccountName
        Security_1
        Security_2
        Security_3
        Security_4
    End Enum

	Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub
	Public Sub New()
		Dim cmdLoad As System.Data.Common.DbCommand
		Dim db As Microsoft.Practices.EnterpriseLibrary.Data.Database
		Dim dr As System.Data.IDataReader
        Dim oDUDList As DUDList

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
        dr = Nothing
        oDUDList = New DUDList

        ' db starts as Nothing, so a failed connect leaves it Nothing and the check below ends the
        ' constructor after the message, before any command is built.
        db = Nothing
        Try
            db = ConnectToDb(k_JobStartServerUser)
        Catch ex As Exception
            MsgBox("Unable to connect to Job_Start database." & vbNewLine & "Advise software author. Error number 10.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Job_Start database connection error")
        End Try
        If db Is Nothing Then Exit Sub
        cmdLoad = db.GetStoredProcCommand(k_up_vwDBUserAccountDisplays_select)
		cmdLoad.CommandType = CommandType.StoredProcedure
		Try
            ' A repeated account ID, or a null or mistyped column, makes PopulateList throw; the
            ' Catch reports it, and rows added before that remain in the list.
            dr = db.ExecuteReader(cmdLoad)
            ' The list holds one account for each record the procedure returns.
            oDUDList.PopulateList(dr)
            dr.Close()
		Catch e As Exception
            MsgBox("Unable to obtain information from database." & vbNewLine & e.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Database error")
		Finally
            If dr IsNot Nothing Then dr.Close()
		End Try
		dgvDUD.DataSource = oDUDList

	End Sub
End Class
