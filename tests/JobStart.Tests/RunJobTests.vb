Imports Microsoft.Win32

''' <summary>
''' Running a job from the main form through SQLJobClass against the SQL Server Agent stand-in,
''' whose jobs and logins match the seeded accounts.
''' </summary>
Public Class RunJobTests

    ''' <summary>
    ''' Picks the seeded account's row and presses Run, as a user does.
    ''' </summary>
    Private Shared Sub Run(ByVal form As JobStart.MainForm, ByVal accountId As Integer)
        For Each row As DataGridViewRow In form.dgvAccounts.Rows
            If CType(row.DataBoundItem, JobStart_BAL.DBUserAccountDisplay).DBUserAccountID = accountId Then
                form.dgvAccounts.CurrentCell = row.Cells(0)
            End If
        Next
        form.btnRun.PerformClick()
    End Sub

    ''' <summary>
    ''' Lets the form's timers tick until the run ends or the time is up.
    ''' </summary>
    Private Shared Sub WaitForRun(ByVal form As JobStart.MainForm, ByVal seconds As Integer)
        Dim until As Date = Now.AddSeconds(seconds)
        While form.SQLJob.CheckAtInterval.Enabled AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Hands the form's job check the details of a job, as Run leaves them, and lets it check.
    ''' </summary>
    Private Shared Sub Follow(ByVal form As JobStart.MainForm, ByVal job As String, ByVal server As String)
        Dim password As New BusAppsClasses.Security.Encyrption With {.TextToEncrypt = "Load#2024"}
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\QuavoRia\Job Start")
            key.SetValue("currApplication", job)
            key.SetValue("currServer", server)
            key.SetValue("currDB", "Sales")
            key.SetValue("currJob", job)
            key.SetValue("currAccount", "loader")
            key.SetValue("currPassword", password.Encrypt())
            key.SetValue("curr2", password.Key.Key)
            key.SetValue("curr3", password.Key.IV)
        End Using
        form.SQLJob.CheckAtInterval.Interval = 100
        form.SQLJob.CheckAtInterval.Start()
        WaitForRun(form, 5)
    End Sub

    <Fact>
    Public Sub RunSucceedsAndKeepsTheDuration()
        ' A zero duration kept from an earlier run: the first check comes after 2 seconds, while
        ' the 3-second job still runs, the next one 2 seconds later. Run stays unavailable until
        ' the outcome shows.
        Registry.CurrentUser.CreateSubKey("Software\QuavoRia\Job Start\NightlyLoad").SetValue("SqlJobDuration", "000000")
        Dim statuses As New List(Of String)
        Using form As New JobStart.MainForm, boxes As New MessageBoxes
            AddHandler form.SQLJob.SuccessStatus, Sub(status) statuses.Add(status & " " & form.btnRun.Enabled)
            form.Show()
            Run(form, 1)
            Assert.True(form.SQLJob.CheckAtInterval.Enabled)
            Assert.False(form.btnRun.Enabled)
            Assert.Equal(2000, form.SQLJob.CheckAtInterval.Interval)
            ' A first run of the application: its key is made when the duration is kept.
            Registry.CurrentUser.DeleteSubKeyTree("Software\QuavoRia\Job Start\NightlyLoad")
            WaitForRun(form, 20)
            Assert.Equal({"-1 False", "1 True"}, statuses)
            Assert.Equal("The job succeeded.", form.lblStatus.Text)
            Assert.True(form.prgRun.Value > 1)
            Assert.Empty(boxes.Titles)
        End Using
        Assert.Equal("000003", Registry.CurrentUser.OpenSubKey("Software\QuavoRia\Job Start\NightlyLoad").GetValue("SqlJobDuration"))
    End Sub

    <Fact>
    Public Sub FailedRunIsReported()
        Registry.CurrentUser.CreateSubKey("Software\QuavoRia\Job Start\FailingLoad").SetValue("SqlJobDuration", "000002")
        Using form As New JobStart.MainForm, boxes As New MessageBoxes
            form.Show()
            Run(form, 2)
            WaitForRun(form, 20)
            Assert.Equal("The job failed.", form.lblStatus.Text)
            Assert.Empty(boxes.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub RunningJobUnknownJobAndWrongPasswordAreRefused()
        Using first As New JobStart.MainForm, form As New JobStart.MainForm, boxes As New MessageBoxes
            first.Show()
            form.Show()
            Run(first, 3)
            Assert.True(first.SQLJob.CheckAtInterval.Enabled)
            ' The job runs for 30 seconds: a start from a second Job Start finds it running.
            Run(form, 3)
            Assert.Equal({"LongReport", "Job has not been scheduled to run."}, boxes.Titles)
            first.SQLJob.CheckAtInterval.Stop()
            first.SQLJob.ProgBar.Stop()

            ' Account 5's job is unknown to the server, account 4's password is refused.
            Run(form, 5)
            Assert.Equal("RetiredJob was not started.", form.lblStatus.Text)
            Run(form, 4)
            Assert.Equal("NightlyLoad was not started.", form.lblStatus.Text)
            Assert.Equal(4, boxes.Titles.Count)
            Assert.Equal(Cursors.Default, form.Cursor)
            Assert.True(form.btnRun.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CheckWithoutHistoryOrServerIsUndetermined()
        Using form As New JobStart.MainForm, boxes As New MessageBoxes
            form.Show()
            ' IdleJob is not running and has no history yet.
            Follow(form, "IdleJob", "127.0.0.1,14330")
            Assert.Equal("The job's outcome could not be determined.", form.lblStatus.Text)
            Assert.Empty(boxes.Titles)

            ' The server can't be reached any more: one message, and the check ends.
            Follow(form, "IdleJob", "127.0.0.1,1")
            Assert.False(form.SQLJob.CheckAtInterval.Enabled)
            Assert.Equal("The job's outcome could not be determined.", form.lblStatus.Text)
            Assert.Single(boxes.Titles)
        End Using
    End Sub

End Class
