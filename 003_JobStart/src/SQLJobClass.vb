Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports BusAppsClasses.Security
Imports Microsoft.SqlServer.Management.Smo

''' <summary>
''' Starts a SQL Server Agent job, then polls it with a Windows Forms timer, so every tick runs on
''' the UI thread.
''' </summary>
Public Class SQLJobClass

    Public Delegate Sub TimerDelg(ByVal Status As Short)
    Public Delegate Sub ProgDelg()
    Public Delegate Sub CursorDelg(ByVal CursorType As Cursor)

    Public WithEvents CheckAtInterval As New Timer()
    Public Event SuccessStatus As TimerDelg ' returns whether job was successful or not
    Public WithEvents ProgBar As New Timer()
    Public Event FurtherProgress As ProgDelg  ' signals module to progress the progressbar
    Public Event SetCursor As CursorDelg  ' used to reset the cursor from hourglass, eg when run form unloaded by user mid-process

    ''' <summary>
    ''' Status codes passed to SuccessStatus. CheckLastRunStatus returns them too.
    ''' </summary>
    Private JOB_STILL_RUNNING As Short = -1
    Private JOB_SUCCESSFUL As Short = 1
    Private JOB_FAILED As Short = 0
    Private JOB_STATUS_UNDETERMINED As Short = -2

    ' two main functions: starts running the sql job and sets off a timer which checks when the job has concluded
    Public Sub SqlServerJobControl(ByVal Application As String, ByVal sServer As String, ByVal Database As String, ByVal JobName As String, ByVal Account As String, ByVal Password As String)

        Dim cmd As SqlCommand = New SqlCommand
        Dim cn As SqlConnection = New SqlConnection
        Dim dr As SqlDataReader
        Dim JobRunning As Boolean = False
        Dim Success As Boolean = False

        Dim mServer As Microsoft.SqlServer.Management.Smo.Server ' no reference now necessary as it's hidden inside the smo object
        Dim msdbserver As Microsoft.SqlServer.Management.Smo.Agent.JobServer
        mServer = New Microsoft.SqlServer.Management.Smo.Server(sServer)

        Try
            msdbserver = mServer.JobServer

        Catch ex As Exception
            MsgBox("Unable to connect to database." & vbCrLf & _
                   ex.Message & vbCrLf & _
                   "Advise your DBA with the above details.", _
                   CType(MsgBoxStyle.OkOnly + _
                         MsgBoxStyle.Information, _
                         MsgBoxStyle), _
                   "database error")
        End Try

        If ConnectToDbSQLServerAuth(cn, cmd, sServer, Database, Account, Password) = False Then
            RaiseEvent SetCursor(Cursors.Default)
            ' No timer has been started, so the cursor is handed back here.
            Return ' abandon job
        End If

        ' No EXEC is needed because the procedure call is the first statement in the batch.
        Dim sSql As String = "msdb.dbo.sp_help_job @job_name = @JobName, @job_aspect = 'JOB', @execution_status = 1"

        cmd.CommandText = sSql
        cmd.CommandType = CommandType.Text
        cmd.Parameters.AddWithValue("@JobName", JobName)

        ' establish whether job is currently running
        Try
            dr = cmd.ExecuteReader()
            While dr.Read()
                ' Columns are read by position, so these indexes depend on the column order of
                ' sp_help_job's result set. Value 1 in column 25 is taken as running, column 7 is
                ' shown as the message and column 2 as the title.
                If CType(dr.GetValue(25), Integer) = 1 Then
                    MsgBox(dr.GetValue(7), MsgBoxStyle.DefaultButton2, dr.GetValue(2))
                    JobRunning = True
                Else
                    MsgBox(dr.GetValue(7), MsgBoxStyle.DefaultButton2, dr.GetValue(2))
                End If
            End While
            dr.Close()
            Success = True  ' successfully established job current status 
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & _
                   "Check DB security to ensure that the" & vbCrLf & _
                   "'DB user account' has access to run the job." _
                   , CType(MsgBoxStyle.OkOnly + _
                         MsgBoxStyle.Information, _
                         MsgBoxStyle), _
                   ex.InnerException)

            RaiseEvent SetCursor(Cursors.Default)
            cn.Close()
        End Try

        If Success Then
            ' job may or may not be running
            If JobRunning Then
                MsgBox("Job is currently running.", _
                    CType(MsgBoxStyle.OkOnly + _
                          MsgBoxStyle.Information, _
                          MsgBoxStyle), _
                    "Job has not been scheduled to run.")
            Else
                'execute sql job
                sSql = "EXEC msdb.dbo.sp_start_job @job_name = @JobName, @server_name = @ServerName"
                cmd.CommandText = sSql
                cmd.CommandType = CommandType.Text
                ' The command still holds @JobName from the status query. Only @ServerName is
                ' added, so reusing cmd relies on that earlier AddWithValue.
                cmd.Parameters.AddWithValue("@ServerName", sServer)

                Try
                    cmd.ExecuteNonQuery()

                    ' see how long previous run took from registry
                    ' set an interval over which to check on progress
                    ' and a timer to count it down
                    CheckAtInterval.Interval = GetJobDuration(Application)
                    CheckAtInterval.Start()

                    ' 5% of scheduled time
                    ProgBar.Interval = CInt(CheckAtInterval.Interval / 19)
                    ' The progress interval is the check interval split 19 ways, e.g. 32000 ms /
                    ' 19 = 1684 ms, giving about 19 bar steps before the first status check.
                    ProgBar.Start()
                Catch ex2 As Exception
                    MsgBox(ex2.Message, MsgBoxStyle.OkOnly, ex2.InnerException)
                    RaiseEvent SetCursor(Cursors.Default)

                End Try
            End If
            ' close database connection
            cn.Close()
        End If

    End Sub

    ' reads the duration of the previous run from the registry, stored as a 6-character hhmmss string
    Private Function GetJobDuration(ByVal Application As String) As Integer

        Dim JobDuration As String
        Dim RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\QuavoRia\Job Start\" & Application, True)

        If RegKey Is Nothing Then
            ' no registry entry for this application, set duration to 30 seconds for first-time run
            JobDuration = "000030"
            ' "000030" gives (0 + 0 + 30)*1000 + 2000 = 32000 ms. A missing SqlJobDuration value
            ' under an existing key falls back to the same default.
            Return CInt((CInt(Left(JobDuration, 2)) * 3600 + CInt(Mid(JobDuration, 3, 2)) * 60 + CInt(Right(JobDuration, 2))) * 1000 + 2000) ' as milliseconds, with 2 extra seconds as a margin
        End If

        Try
            RegKey.OpenSubKey("Software\QuavoRia\Job Start\" & Application, True)?.Close()
            JobDuration = CStr(RegKey.GetValue("SqlJobDuration", "000030")) ' duration held as a 6-character hhmmss string

            RegKey.Close()

            ' The hhmmss string becomes milliseconds plus 2000, e.g. "012030" gives (1*3600 +
            ' 20*60 + 30)*1000 + 2000 = 4832000.
            Return CInt((CInt(Left(JobDuration, 2)) * 3600 + CInt(Mid(JobDuration, 3, 2)) * 60 + CInt(Right(JobDuration, 2))) * 1000 + 2000) ' as milliseconds, with 2 extra seconds as a margin

        Catch ex As Exception
            MsgBox("Unable to obtain job duration from registry." & vbCrLf & _
            "Advise your system administrator.", _
            CType(MsgBoxStyle.OkOnly + _
                  MsgBoxStyle.Information, _
                  MsgBoxStyle), _
            "registry error")
        End Try

    End Function

    Private Sub CheckAtInterval_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckAtInterval.Tick
        ' Event Handler checks for completion of the job a set interval after starting

        Dim cmd As SqlCommand = New SqlCommand
        Dim cn As SqlConnection = New SqlConnection
        Dim dr As SqlDataReader

        Dim Application, Server, Database, JobName, Account, sPass As String
        ' Starting at JOB_STILL_RUNNING means a tick that finds the job still executing, or fails
        ' in the catch below, reports it while the timer keeps ticking.
        Dim Status As Integer = JOB_STILL_RUNNING
        Dim Password As Encyrption = New Encyrption()

        ' The tick has none of SqlServerJobControl's arguments, so it reads the current job's
        ' details from this key. The password is stored encrypted together with its key and IV.
        Dim RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\QuavoRia\Job Start", True)

        If RegKey Is Nothing Then
            MsgBox("Error obtaining information about current job." & vbCrLf & _
           "Unable to determine whether job was successful or not." & vbCrLf & _
           "Advise software author.", _
           CType(MsgBoxStyle.OkOnly + _
                 MsgBoxStyle.Information, _
                 MsgBoxStyle), _
           "Registry error")
            ' Both timers stop so no further ticks or progress steps follow an undetermined
            ' result.
            CheckAtInterval.Stop()
            ProgBar.Stop()
            RaiseEvent SuccessStatus(JOB_STATUS_UNDETERMINED)
            Exit Sub
        End If

        RegKey.OpenSubKey("Software\QuavoRia\Job Start", True)?.Close()
        Application = CStr(RegKey.GetValue("currApplication", " "))
        Server = CStr(RegKey.GetValue("currServer", " "))
        Database = CStr(RegKey.GetValue("currDB", " "))
        JobName = CStr(RegKey.GetValue("currJob", " "))
        Account = CStr(RegKey.GetValue("currAccount", " "))

        Password.TextToDecrypt = CType(RegKey.GetValue("currPassword", ""), Byte())
        Password.Key.Key = CType(RegKey.GetValue("curr2", ""), Byte())
        Password.Key.IV = CType(RegKey.GetValue("curr3", ""), Byte())

        sPass = Password.Decrypt()

        RegKey.Close()

        ' check if run was successful; no tick starts while the connection, and any message box it
        ' shows, is pending
        CheckAtInterval.Stop()
        If ConnectToDbSQLServerAuth(cn, cmd, Server, Database, Account, sPass) = False Then
            ' The server can't be reached, so the check ends as undetermined.
            ProgBar.Stop()
            RaiseEvent SuccessStatus(JOB_STATUS_UNDETERMINED)
            Exit Sub
        End If
        CheckAtInterval.Start()

        Dim sSql As String = "msdb.dbo.sp_help_job @job_name = @JobName, @job_aspect = 'JOB', @execution_status = 1"

        cmd.CommandText = sSql
        cmd.CommandType = CommandType.Text
        cmd.Parameters.AddWithValue("@JobName", JobName)

        Try
            ' check if job is still running
            dr = cmd.ExecuteReader()

            ' The query filters on execution_status = 1, so any returned row means the job is
            ' still executing.
            If dr.Read Then
                ' still running, do nothing
            Else
                ' job may not be running
                CheckAtInterval.Stop()

                ' The check timer is already stopped, so a message box shown during this check,
                ' which pumps messages, cannot let another tick start a second check.
                Status = CheckLastRunStatus(Application, Server, Database, JobName, Account, sPass)
                ProgBar.Stop()
            End If
            dr.Close()

        Catch ex As Exception
            MsgBox("Unable to obtain job information from database." & vbCrLf & _
            ex.Message & vbCrLf & _
            "Advise your DBA with the above details.", _
            CType(MsgBoxStyle.OkOnly + _
                  MsgBoxStyle.Information, _
                  MsgBoxStyle), _
            "database error")

        Finally
            cn.Close()

        End Try

        ' Any status outside the four codes is reported as undetermined.
        Select Case Status
            Case JOB_FAILED
                RaiseEvent SuccessStatus(JOB_FAILED)

            Case JOB_SUCCESSFUL
                RaiseEvent SuccessStatus(JOB_SUCCESSFUL)

            Case JOB_STILL_RUNNING
                RaiseEvent SuccessStatus(JOB_STILL_RUNNING)

            Case JOB_STATUS_UNDETERMINED
                RaiseEvent SuccessStatus(JOB_STATUS_UNDETERMINED)

            Case Else
                RaiseEvent SuccessStatus(JOB_STATUS_UNDETERMINED)

        End Select

    End Sub

    ' function to check the run status and duration of the recent execution of the mds load sp
    ' 1 = success
    ' 0 = failed
    ' -2 = undetermined

    Private Function CheckLastRunStatus(ByVal Application As String, ByVal Server As String, ByVal Database As String, ByVal JobName As String, ByVal Account As String, ByVal Password As String) As Integer

        ' retrieve cmd time from database
        ' retrieve job history for command time

        Dim cmd As SqlCommand = New SqlCommand
        Dim cmd2 As SqlCommand = New SqlCommand
        Dim cn As SqlConnection = New SqlConnection
        Dim dr As SqlDataReader

        ' Stays undetermined unless the job's history gives its outcome.
        CheckLastRunStatus = JOB_STATUS_UNDETERMINED
        ConnectToDbSQLServerAuth(cn, cmd, Server, Database, Account, Password)

        ' The date comes from the server clock, not the client's, so it matches the run dates in
        ' the server's job history.
        Dim sSql As String = "select current_timestamp"
        cmd.CommandText = sSql
        cmd.CommandType = CommandType.Text

        Dim CurrentTime As String
        Dim currDate As Date

        Try
            dr = cmd.ExecuteReader()

            If dr.Read() Then
                currDate = dr.GetDateTime(0)
            End If

            dr.Close()
            cn.Close()

            Dim d As Integer
            Dim m As Integer
            Dim y As Integer

            ' last run history is only held for today so search for date x only
            d = DatePart(Microsoft.VisualBasic.DateInterval.Day, currDate)
            m = DatePart(Microsoft.VisualBasic.DateInterval.Month, currDate)
            y = DatePart(Microsoft.VisualBasic.DateInterval.Year, currDate)

            CurrentTime = CStr(y) & CStr(IIf(m < 10, "0" & CStr(m), CStr(m))) & CStr(IIf(d < 10, "0" & CStr(d), CStr(d)))

            ' Month and day are zero-padded, so the value is always yyyymmdd as eight digits, the
            ' integer form used for @start_run_date.
            Dim jobday As Integer = CInt(CurrentTime)

            ConnectToDbSQLServerAuth(cn, cmd2, Server, Database, Account, Password)

            ' @oldest_first = 0 puts the newest run first, so only the first row is read. @step_id
            ' = 0 asks for the job outcome row, whose columns 8 and 11 are read as status and
            ' duration.
            sSql = "msdb.dbo.sp_help_jobhistory @job_name = @JobName, @start_run_date = " & jobday & ", @step_id = 0, @oldest_first = 0, @server = @ServerName, @mode = 'FULL'"
            cmd2.CommandText = sSql
            cmd2.CommandType = CommandType.Text
            cmd2.Parameters.AddWithValue("@JobName", JobName)
            cmd2.Parameters.AddWithValue("@ServerName", Server)

            Try
                dr = cmd2.ExecuteReader()
                ' If no history row is read, or an exception is caught, the function returns
                ' JOB_STATUS_UNDETERMINED.
                If dr.Read Then
                    ' check if history exists for the above
                    If Not IsDBNull(dr.GetValue(8)) Then
                        If CType(dr.GetValue(8), Integer) <> 1 Then
                            ' status of 1 indicates job ran successfully
                            CheckLastRunStatus = JOB_FAILED
                        Else
                            ' only do the update if the job has completed successfully
                            CheckLastRunStatus = JOB_SUCCESSFUL

                            ' get job duration and save to registry
                            ' RUN_DURATION : A value representing the time at which the job was completed.
                            ' retrieved in a 6-8 (mostly 6) digit form as, for example, '5552' or '95952'
                            ' this value is written to the registry padded to 6 digits
                            ' 000030 = 30 seconds, 005230 = 5 mins 30 secs

                            Dim regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\QuavoRia\Job Start\" & Application)
                            regKey.OpenSubKey("Software\QuavoRia\Job Start\" & Application, True)?.Close()

                            Dim Ch(5) As String
                            Dim i As Integer

                            For i = 0 To 5
                                Ch(i) = "0"
                            Next

                            ' Str puts a leading space before non-negative numbers, which Trim
                            ' removes before the length is taken.
                            Dim RunDuration As String = Trim(Str(dr.GetValue(11)))
                            Dim Blanks As Integer = 6 - Len(RunDuration)
                            Dim Start As Integer = 0

                            ' Digits are copied right to left into the last slots, e.g. "5552"
                            ' gives Blanks = 2 and "005552". The duration must have at most six
                            ' digits for every index to stay in range.
                            For i = Len(RunDuration) - 1 To 0 Step -1
                                Ch(i + Blanks) = Mid(RunDuration, Len(RunDuration) - Start, 1)
                                Start = Start + 1
                            Next

                            Dim PaddedDuration As String = Space(6)

                            For i = 0 To 5
                                Mid(PaddedDuration, i + 1, 1) = Ch(i)
                            Next

                            regKey.SetValue("SqlJobDuration", PaddedDuration)
                            regKey.Close()

                        End If
                    Else
                        CheckLastRunStatus = JOB_STATUS_UNDETERMINED ' the last step isn't ready?
                    End If
                End If

                dr.Close()

            Catch ex As Exception
                MsgBox("Unable to obtain job history from database." & vbCrLf & _
                "Advise software author.", _
                CType(MsgBoxStyle.OkOnly + _
                      MsgBoxStyle.Information, _
                      MsgBoxStyle), _
                "database error")
            End Try

        Catch ex As Exception
            MsgBox("Unable to determine whether the job has been successfully run." & vbCrLf & _
                   "Advise your DBA with the above details.", _
                   CType(MsgBoxStyle.OkOnly + _
                       MsgBoxStyle.Information, _
                       MsgBoxStyle), _
            "database error")

        End Try

        ' close database connection
        cn.Close()

    End Function

    ''' <summary>
    ''' Each tick only raises FurtherProgress. Ticks continue until the status check stops ProgBar.
    ''' </summary>
    Private Sub ProgBar_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProgBar.Tick
        RaiseEvent FurtherProgress()
    End Sub

End Class
