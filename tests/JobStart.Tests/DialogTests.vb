''' <summary>
''' The four dialogs, opened and used through their own controls as the main form opens them.
''' </summary>
Public Class DialogTests

    Private Shared Function FindServer(ByVal list As JobStart_BAL.FTPServerList, ByVal id As Integer) As JobStart_BAL.FTPServer
        Return list.Cast(Of JobStart_BAL.FTPServer)().SingleOrDefault(Function(s) s.FTPServerID = id)
    End Function

    Private Shared Function FindAccount(ByVal list As JobStart_BAL.DBUserAccountDisplayList, ByVal id As Integer) As JobStart_BAL.DBUserAccountDisplay
        Return list.Cast(Of JobStart_BAL.DBUserAccountDisplay)().SingleOrDefault(Function(a) a.DBUserAccountID = id)
    End Function

    <Fact>
    Public Sub FTPServersDialogAddsAndUpdates()
        ' Within each Using block below, the assertions on boxes.Titles expect the titles of any
        ' message boxes raised, in order, and an empty list when none were raised.
        Using dialog As New JobStart.FTPServer, boxes As New MessageBoxes
            ' The dialog is shown so its grid is created and bound. The reopened dialog below is
            ' never shown, so its list must already be filled when it is constructed.
            dialog.Show()
            ' AddNew goes through the bound list, so the grid sees the row as its pending new row.
            ' The ID is set by hand here, and the reopened dialog finds the row again by this
            ' value, 8.
            Dim added = CType(dialog.FTPServerList.AddNew(), JobStart_BAL.FTPServer)
            added.FTPServerID = 8
            added.AppId = 1
            added.ServerId = 1
            added.FTPHostCommonName = "backup"
            added.FTPHostFullName = "backup.example"
            added.FTPUserName = "bkuser"
            added.FTPUserPassword = "s3cret!"
            FindServer(dialog.FTPServerList, 1).FTPHostSuffix = "local"
            ' As after Tab out of the last column: the grid has no current row.
            dialog.dgvFTPServer.CurrentCell = Nothing
            dialog.btnUpdate.PerformClick()
            ' The status text reports inserts first, then updates. A count of 2 after adding one
            ' row means the store held one server before the test.
            Assert.Equal("1 new row inserted. 1 row updated.", dialog.Text)
            Assert.Equal(2, dialog.FTPServerList.Count)
            Assert.Empty(boxes.Titles)
        End Using
        Using reopened As New JobStart.FTPServer
            ' These values are read through a second dialog, so they show what the save left in
            ' storage, not what the first dialog's list held.
            Assert.Equal("s3cret!", FindServer(reopened.FTPServerList, 8).FTPUserPassword)
            Assert.Equal("local", FindServer(reopened.FTPServerList, 1).FTPHostSuffix)
            Assert.Equal("ftp#pass1", FindServer(reopened.FTPServerList, 1).FTPUserPassword)
        End Using
    End Sub

    <Fact>
    Public Sub FTPServersDialogRefusesARowWithoutAnId()
        Using dialog As New JobStart.FTPServer, boxes As New MessageBoxes
            dialog.Show()
            Dim added = CType(dialog.FTPServerList.AddNew(), JobStart_BAL.FTPServer)
            added.FTPHostCommonName = "noid"
            added.FTPHostFullName = "noid.example"
            ' No FTPServerID is set, so the row keeps whatever AddNew gave it, and Update must
            ' reject it.
            dialog.btnUpdate.PerformClick()
            Assert.Equal({"Invalid FTP Server information"}, boxes.Titles)
            Assert.Equal("No changes", dialog.Text)
        End Using
        Using reopened As New JobStart.FTPServer
            Assert.DoesNotContain(reopened.FTPServerList.Cast(Of JobStart_BAL.FTPServer)(), Function(s) s.FTPHostCommonName = "noid")
        End Using
    End Sub

    <Fact>
    Public Sub DBUserAccountsDialogAddsAndUpdates()
        Using dialog As New JobStart.DBUserAccountDisplay, boxes As New MessageBoxes
            dialog.Show()
            Dim added = CType(dialog.DBUserAccountDisplayList.AddNew(), JobStart_BAL.DBUserAccountDisplay)
            added.DBUserAccountID = 12
            added.JobId = 3
            added.ServerId = 1
            added.DatabaseId = 2
            added.DBAccountName = "analyst"
            added.DBAccountPassword = "An4lyst"
            ' The first click inserts the new row. The wording "No rows were updated." is what
            ' appears when the update count is zero.
            dialog.btnUpdate.PerformClick()
            Assert.Equal("1 new row inserted. No rows were updated.", dialog.Text)

            ' The same object is edited after it was saved. The second click must then count it as
            ' an update, so once saved a row no longer counts as new.
            added.DBAccountPassword = "An4lyst2"
            dialog.btnUpdate.PerformClick()
            Assert.Equal("No new rows were inserted. 1 row updated.", dialog.Text)
            Assert.Empty(boxes.Titles)
        End Using
        Using reopened As New JobStart.DBUserAccountDisplay
            Assert.Equal("An4lyst2", FindAccount(reopened.DBUserAccountDisplayList, 12).DBAccountPassword)
            ' JobName was never set on the added row, yet it comes back for job 3 on reload, so
            ' the display list fills it from JobId when loading.
            Assert.Equal("LongReport", FindAccount(reopened.DBUserAccountDisplayList, 12).JobName)
        End Using
    End Sub

    <Fact>
    Public Sub DBUserAccountsDialogRefusesARowWithoutAnIdOrName()
        Using dialog As New JobStart.DBUserAccountDisplay, boxes As New MessageBoxes
            dialog.Show()
            ' A new row keeps AddNew's placeholder ID until one is typed in.
            Dim added = CType(dialog.DBUserAccountDisplayList.AddNew(), JobStart_BAL.DBUserAccountDisplay)
            added.JobId = 3
            added.ServerId = 1
            added.DatabaseId = 2
            added.DBAccountName = "placeholder"
            dialog.btnUpdate.PerformClick()
            ' A row with a name but no ID is refused under the same title as a missing name.
            Assert.Equal({"Invalid DB user name"}, boxes.Titles)

            Dim unnamed = CType(dialog.DBUserAccountDisplayList.AddNew(), JobStart_BAL.DBUserAccountDisplay)
            unnamed.DBUserAccountID = 14
            unnamed.JobId = 3
            unnamed.ServerId = 1
            unnamed.DatabaseId = 2
            ' Both rows are invalid now: the placeholder row has no ID and row 14 has no name.
            dialog.btnUpdate.PerformClick()
            ' Two invalid rows still produce only one new title on this click, so Update raises a
            ' single box per click.
            Assert.Equal({"Invalid DB user name", "Invalid DB user name"}, boxes.Titles)

            ' A refused row stays new: once named it is inserted.
            unnamed.DBAccountName = "named"
            dialog.btnUpdate.PerformClick()
            ' Assert.All leaves the box count open, because the placeholder row is still present
            ' and may be refused again on this click.
            Assert.All(boxes.Titles, Sub(title) Assert.Equal("Invalid DB user name", title))
        End Using
        Dim stored As New JobStart_BAL.DBUserAccountList
        ' The filter string is passed as a condition on the stored table. No stored ID below 1,
        ' where the placeholder would fall, may exist.
        stored.Load("DBUserAccountID < 1")
        Assert.Equal(0, stored.Count)
        stored.Load("DBUserAccountID = 14")
        ' Item looks rows up by the ID written as text, "14", not by index. Row 14 being stored
        ' shows that a valid row is saved even while another row is still refused.
        Assert.Equal("named", stored.Item("14").DBAccountName)
    End Sub

    <Fact>
    Public Sub DBUserAccountDialogInsertsTheEnteredAccount()
        Using dialog As New JobStart.DBUserAccount, boxes As New MessageBoxes
            dialog.Show()
            ' The dialog shows the fourth account's password.
            Assert.Equal("WrongPass1", dialog.txtDBAccountName.Text)
            dialog.cboDBUserAccount.Text = "13"
            dialog.cboJob.Text = "1"
            dialog.cboServer.Text = "1"
            dialog.cboDatabase.Text = "1"
            dialog.txtDBAccountName.Text = "operator"
            dialog.txtDBAccountPassword.Text = "0perat0r"
            dialog.btnInsert.PerformClick()
            Assert.Empty(boxes.Titles)
        End Using
        Dim displays As New JobStart_BAL.DBUserAccountDisplayList
        displays.Load()
        Assert.Equal("operator", FindAccount(displays, 13).DBAccountName)
        Assert.Equal("0perat0r", FindAccount(displays, 13).DBAccountPassword)
        Assert.Equal("NightlyLoad", FindAccount(displays, 13).JobName)
    End Sub

    <Fact>
    Public Sub AccountStoredInADialogIsListedOnTheMainForm()
        ' The main form's button click does not return until the dialog is done, so the entry is
        ' made from a WinForms Timer. Its Tick runs on the UI thread inside the dialog's message
        ' loop. The assertions after the click expect the dialog to have been filled, inserted and
        ' closed by then.
        Using form As New JobStart.MainForm, boxes As New MessageBoxes, entry As New Timer With {.Interval = 50}
            AddHandler entry.Tick,
                Sub()
                    Dim dialog = Application.OpenForms.OfType(Of JobStart.DBUserAccount)().SingleOrDefault()
                    If dialog Is Nothing Then Exit Sub
                    ' Ticks that come before the dialog exists do nothing. Stopping the timer
                    ' first keeps a later tick from filling the same dialog a second time.
                    entry.Stop()
                    dialog.cboDBUserAccount.Text = "15"
                    dialog.cboJob.Text = "2"
                    dialog.cboServer.Text = "1"
                    dialog.cboDatabase.Text = "1"
                    dialog.txtDBAccountName.Text = "loader"
                    dialog.txtDBAccountPassword.Text = "Load#2024"
                    dialog.btnInsert.PerformClick()
                End Sub
            form.Show()
            entry.Start()
            form.btnDBUserAccount.PerformClick()
            ' The grid is bound to DBUserAccountDisplay items, so the new account must be listed
            ' there after the dialog closes, without the main form being reopened.
            Assert.Contains(form.dgvAccounts.Rows.Cast(Of DataGridViewRow)(), Function(row) CType(row.DataBoundItem, JobStart_BAL.DBUserAccountDisplay).DBUserAccountID = 15)
            Assert.Empty(boxes.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub DBUserAccountDialogOpensWithFewerThanFourAccounts()
        Using cn As New MySqlConnector.MySqlConnection(Configuration.ConfigurationManager.ConnectionStrings("JobStartServerUser").ConnectionString)
            cn.Open()
            Dim run = Sub(sql As String) Call New MySqlConnector.MySqlCommand(sql, cn).ExecuteNonQuery()
            run("CREATE TABLE KeptAccounts AS SELECT * FROM tblDBUserAccounts WHERE DBUserAccountID > 3")
            run("DELETE FROM tblDBUserAccounts WHERE DBUserAccountID > 3")
            Try
                Using dialog As New JobStart.DBUserAccount
                    Assert.Equal(3, dialog.DBUserAccountList.Count)
                    ' The dialog is never shown, so the text is set while it is constructed. With
                    ' fewer than four accounts the name box stays empty instead of failing.
                    Assert.Equal("", dialog.txtDBAccountName.Text)
                End Using
            Finally
                run("INSERT INTO tblDBUserAccounts SELECT * FROM KeptAccounts")
                run("DROP TABLE KeptAccounts")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DBUserAccountDialogRefusesAnEmptyEntry()
        Using dialog As New JobStart.DBUserAccount, boxes As New MessageBoxes
            dialog.Show()
            ' A cleared name alone is enough for Insert to refuse the entry, with exactly one box.
            dialog.txtDBAccountName.Text = ""
            dialog.btnInsert.PerformClick()
            Assert.Equal({"Invalid DB user name"}, boxes.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub AccountListDialogListsEveryAccount()
        Dim displays As New JobStart_BAL.DBUserAccountDisplayList
        displays.Load()
        Using dialog As New JobStart.DUD, boxes As New MessageBoxes
            dialog.Show()
            Dim grid As DataGridView = dialog.dgvDUD
            ' Columns are found by DataPropertyName, so the test does not depend on column order
            ' or header text.
            Dim column = Function(name As String) grid.Columns.Cast(Of DataGridViewColumn)().Single(Function(c) c.DataPropertyName = name).Index
            ' When AllowUserToAddRows is on, the grid shows one extra row for new entries, which
            ' is not counted against the stored accounts.
            Assert.Equal(displays.Count, grid.Rows.Count - If(grid.AllowUserToAddRows, 1, 0))
            Dim first As DataGridViewRow = grid.Rows(0)
            ' Row 0 is checked by value, so this test depends on the order in which the dialog
            ' loads its accounts.
            Assert.Equal("NightlyLoad", first.Cells(column("JobName")).Value)
            Assert.Equal("Load#2024", first.Cells(column("DBAccountPassword")).Value)
            Assert.Empty(boxes.Titles)
        End Using
    End Sub

End Class
