''' <summary>
''' The business layer's bindable lists and the saves and loads of their items. Rows written here
''' use IDs 500 to 599 and are deleted again.
''' </summary>
Public Class ListTests

    ''' <summary>
    ''' Each call opens its own connection and returns ExecuteScalar's first column of the first
    ''' row, or Nothing when there is no result set. That lets it serve both DELETE and COUNT(*).
    ''' </summary>
    Private Shared Function Sql(ByVal text As String) As Object
        Using cn As New MySqlConnector.MySqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("JobStartServerUser").ConnectionString),
              cmd As New MySqlConnector.MySqlCommand(text, cn)
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Shared Sub DeleteTestRows()
        ' IDs 500 to 599 are cleared in all three tables. The Finally blocks call this, so rows
        ' from a failed run do not reach other tests.
        Sql("DELETE FROM tblDBUserAccounts WHERE DBUserAccountID BETWEEN 500 AND 599")
        Sql("DELETE FROM tblFTPServers WHERE FTPServerId BETWEEN 500 AND 599")
        Sql("DELETE FROM tblJobFiles WHERE JobId BETWEEN 500 AND 599")
    End Sub

    Private Shared Sub MakeSingleItemList(ByVal list As Object)
        ' IsSingleItemList is not public, so it is set through reflection. If that field is
        ' renamed, GetField returns Nothing and this line throws at run time.
        list.GetType().GetField("IsSingleItemList", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance).SetValue(list, True)
    End Sub

    ''' <summary>Two rows, then Remove with a third that was never added.</summary>
    Private Shared Sub AssertRemoveOfAStrangerChangesNothing(ByVal list As System.ComponentModel.IBindingList, ByVal first As Object, ByVal second As Object, ByVal stranger As Object)
        list.Add(first)
        list.Add(second)
        ' The second row must sit at index 1, so Add appends in order.
        Assert.Equal(1, list.IndexOf(second))
        Assert.Equal(-1, list.IndexOf(stranger))
        ' The stranger's ID, 3, differs from both stored IDs, so neither a reference match nor a
        ' key match may find it. Remove must then return quietly.
        list.Remove(stranger)
        Assert.Same(first, list(0))
        ' Removed rows are kept and flagged rather than dropped, so the check is on the flag, not
        ' only on the position.
        Assert.False(CBool(CallByName(first, "IsRemoved", CallType.Get)))
    End Sub

    <Fact>
    Public Sub IndexOfAndRemoveOfAnItemNotInTheList()
        ' The same check runs for each list type through IBindingList, so only the interface
        ' members are exercised.
        AssertRemoveOfAStrangerChangesNothing(New JobStart_BAL.DBUserAccountList, New JobStart_BAL.DBUserAccount With {.DBUserAccountID = 1},
            New JobStart_BAL.DBUserAccount With {.DBUserAccountID = 2}, New JobStart_BAL.DBUserAccount With {.DBUserAccountID = 3})
        AssertRemoveOfAStrangerChangesNothing(New JobStart_BAL.DBUserAccountDisplayList, New JobStart_BAL.DBUserAccountDisplay With {.DBUserAccountID = 1},
            New JobStart_BAL.DBUserAccountDisplay With {.DBUserAccountID = 2}, New JobStart_BAL.DBUserAccountDisplay With {.DBUserAccountID = 3})
        AssertRemoveOfAStrangerChangesNothing(New JobStart_BAL.FTPServerList, New JobStart_BAL.FTPServer With {.FTPServerID = 1},
            New JobStart_BAL.FTPServer With {.FTPServerID = 2}, New JobStart_BAL.FTPServer With {.FTPServerID = 3})
        AssertRemoveOfAStrangerChangesNothing(New JobStart_BAL.JobFileList, New JobStart_BAL.JobFile With {.JobId = 1},
            New JobStart_BAL.JobFile With {.JobId = 2}, New JobStart_BAL.JobFile With {.JobId = 3})
    End Sub

    <Fact>
    Public Sub AddNewOnEmptySingleItemAndRepeatedUse()
        ' An empty FTP server list, as when no servers are stored.
        Dim servers As New JobStart_BAL.FTPServerList
        ' AddNew on an empty list must add the row and return that same object.
        Dim server = servers.AddNew()
        Assert.Equal(1, servers.Count)
        Assert.Same(server, servers(0))

        ' Two new job files before either has its job id.
        Dim jobFiles As New JobStart_BAL.JobFileList
        jobFiles.AddNew()
        ' Both new job files share the unset default JobId, and both must be kept, so new rows are
        ' not merged by key.
        jobFiles.AddNew()
        Assert.Equal(2, jobFiles.Count)

        Dim accounts As New JobStart_BAL.DBUserAccountList
        MakeSingleItemList(accounts)
        Dim account = accounts.AddNew()
        Assert.Equal(1, accounts.Count)
        Assert.Same(account, accounts(0))
        ' In single-item mode AddNew replaces the held row instead of adding: the count stays 1
        ' and the newer object sits at index 0.
        Dim replacing = accounts.AddNew()
        Assert.Equal(1, accounts.Count)
        Assert.Same(replacing, accounts(0))

        ' Empty, then holding only the pending new row.
        Dim displays As New JobStart_BAL.DBUserAccountDisplayList
        MakeSingleItemList(displays)
        ' An empty single-item list accepts the first AddNew. The second call then replaces that
        ' pending row.
        Assert.Same(displays.AddNew(), displays(0))
        Dim second = displays.AddNew()
        Assert.Equal(1, displays.Count)
        Assert.Same(second, displays(0))
    End Sub

    ''' <summary>Three rows in a grid; the first is deleted as the grid deletes it.</summary>
    Private Shared Sub AssertGridKeepsInStep(ByVal list As System.ComponentModel.IBindingList)
        Using form As New Form, grid As New DataGridView
            form.Controls.Add(grid)
            grid.DataSource = list
            form.Show()
            ' Removing through the form's CurrencyManager is the path the grid itself takes when a
            ' user deletes a row. DoEvents lets the grid process the change before the checks.
            CType(form.BindingContext(list), CurrencyManager).RemoveAt(0)
            Application.DoEvents()
            ' The list keeps the removed row, at its end, for a later save to delete.
            Assert.True(CBool(CallByName(list(list.Count - 1), "IsRemoved", CallType.Get)))
            ' One grid row per item, and the row for new items.
            Assert.Equal(list.Count + 1, grid.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RemovingThroughABoundGrid()
        Dim accounts As New JobStart_BAL.DBUserAccountList
        Dim displays As New JobStart_BAL.DBUserAccountDisplayList
        Dim servers As New JobStart_BAL.FTPServerList
        Dim jobFiles As New JobStart_BAL.JobFileList
        ' Each list gets rows with IDs 1 to 3 before it is bound to a grid.
        For id As Integer = 1 To 3
            accounts.Add(New JobStart_BAL.DBUserAccount With {.DBUserAccountID = id})
            displays.Add(New JobStart_BAL.DBUserAccountDisplay With {.DBUserAccountID = id})
            servers.Add(New JobStart_BAL.FTPServer With {.FTPServerID = id})
            jobFiles.Add(New JobStart_BAL.JobFile With {.JobId = id})
        Next
        AssertGridKeepsInStep(accounts)
        AssertGridKeepsInStep(displays)
        AssertGridKeepsInStep(servers)
        AssertGridKeepsInStep(jobFiles)
    End Sub

    <Fact>
    Public Sub RemovingANewRowAfterItsIdIsTyped()
        Dim displays As New JobStart_BAL.DBUserAccountDisplayList
        CType(displays.AddNew(), JobStart_BAL.DBUserAccountDisplay).DBUserAccountID = 12
        ' The row was never saved, yet after RemoveAt it stays in the list flagged as removed
        ' instead of vanishing.
        displays.RemoveAt(0)
        Assert.True(CType(displays(0), JobStart_BAL.DBUserAccountDisplay).IsRemoved)

        Dim servers As New JobStart_BAL.FTPServerList
        CType(servers.AddNew(), JobStart_BAL.FTPServer).FTPServerID = 8
        servers.RemoveAt(0)
        Assert.True(CType(servers(0), JobStart_BAL.FTPServer).IsRemoved)
    End Sub

    <Fact>
    Public Sub SavingANewRowThatWasRemoved()
        Try
            Using boxes As New MessageBoxes
                Dim accounts As New JobStart_BAL.DBUserAccountList
                Dim account = CType(accounts.AddNew(), JobStart_BAL.DBUserAccount)
                account.DBUserAccountID = 501
                account.JobId = 3
                account.ServerId = 1
                account.DatabaseId = 2
                account.DBAccountName = "dropped"
                accounts.RemoveAt(0)
                Assert.True(account.Save())

                Dim servers As New JobStart_BAL.FTPServerList
                Dim server = CType(servers.AddNew(), JobStart_BAL.FTPServer)
                server.FTPServerID = 502
                server.FTPHostCommonName = "dropped"
                server.FTPHostFullName = "dropped.example"
                servers.RemoveAt(0)
                Assert.True(server.Save())

                Dim jobFiles As New JobStart_BAL.JobFileList
                Dim jobFile = CType(jobFiles.AddNew(), JobStart_BAL.JobFile)
                jobFile.JobId = 503
                jobFile.ServerId = 1
                jobFile.DatabaseId = 1
                jobFile.FileID = 503
                jobFile.FTPServerID = 1
                jobFiles.RemoveAt(0)
                Assert.True(jobFile.Save())
                ' Skipping a removed new row must not raise any message box.
                Assert.Empty(boxes.Titles)
            End Using
            ' ExecuteScalar returns Object, so the count is converted with CLng to compare against
            ' the Long 0L.
            Assert.Equal(0L, CLng(Sql("SELECT COUNT(*) FROM tblDBUserAccounts WHERE DBUserAccountID = 501")))
            Assert.Equal(0L, CLng(Sql("SELECT COUNT(*) FROM tblFTPServers WHERE FTPServerId = 502")))
            Assert.Equal(0L, CLng(Sql("SELECT COUNT(*) FROM tblJobFiles WHERE JobId = 503")))
        Finally
            DeleteTestRows()
        End Try
    End Sub

    <Fact>
    Public Sub SavingAnEditedAccountAndSavingInATransaction()
        Try
            Using boxes As New MessageBoxes
                ' A new entity saved outside any list is inserted.
                Assert.True(New JobStart_BAL.DBUserAccount With {.DBUserAccountID = 511, .JobId = 3, .ServerId = 1, .DatabaseId = 2, .DBAccountName = "before"}.Save())
                Dim loaded As New JobStart_BAL.DBUserAccount
                ' Load takes the four-part key: account, job, server and database IDs.
                loaded.Load(511, 3, 1, 2)
                loaded.DBAccountName = "after"
                ' A loaded entity is no longer new, so Save must update the row rather than insert
                ' it a second time.
                Assert.True(loaded.Save())
                Dim reloaded As New JobStart_BAL.DBUserAccount
                reloaded.Load(511, 3, 1, 2)
                Assert.Equal("after", reloaded.DBAccountName)

                Using cn As New MySqlConnector.MySqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("JobStartServerUser").ConnectionString)
                    cn.Open()
                    Dim trn = cn.BeginTransaction()
                    ' Save(trn) runs inside the caller's transaction. Rolling it back must undo
                    ' all three inserts, which the counts at 547 to 549 confirm.
                    Assert.True(New JobStart_BAL.DBUserAccount With {.DBUserAccountID = 512, .JobId = 3, .ServerId = 1, .DatabaseId = 2, .DBAccountName = "rolled back"}.Save(trn))
                    Assert.True(New JobStart_BAL.FTPServer With {.FTPServerID = 512, .AppId = 1, .ServerId = 1, .FTPHostCommonName = "rolled", .FTPHostFullName = "rolled.back"}.Save(trn))
                    Assert.True(New JobStart_BAL.JobFile With {.JobId = 512, .ServerId = 1, .DatabaseId = 1, .FileID = 512, .FTPServerID = 1}.Save(trn))
                    trn.Rollback()
                End Using
                Assert.Empty(boxes.Titles)
            End Using
            Assert.Equal(0L, CLng(Sql("SELECT COUNT(*) FROM tblDBUserAccounts WHERE DBUserAccountID = 512")))
            Assert.Equal(0L, CLng(Sql("SELECT COUNT(*) FROM tblFTPServers WHERE FTPServerId = 512")))
            Assert.Equal(0L, CLng(Sql("SELECT COUNT(*) FROM tblJobFiles WHERE JobId = 512")))
        Finally
            DeleteTestRows()
        End Try
    End Sub

    ''' <summary>One row: whole numbers in the first columns, then a NULL in the first text column.</summary>
    Private Shared Function RowWithANullName(ByVal numbers As Integer, ByVal columns As Integer) As IDataReader
        ' For example, (3, 12) gives three Integer columns holding 520, then nine String columns
        ' holding DBNull, so the first text value read is null.
        Dim table As New DataTable
        Dim values(columns - 1) As Object
        For i As Integer = 0 To columns - 1
            table.Columns.Add("c" & i, If(i < numbers, GetType(Integer), GetType(String)))
            values(i) = If(i < numbers, CObj(520), DBNull.Value)
        Next
        table.Rows.Add(values)
        Return table.CreateDataReader()
    End Function

    Private Class NullNameFTPServers
        Inherits Database_DAL.JobStart.DAL.FTPServers
        Public Overrides Function GetDataReader(ByVal FTPServerID As Integer) As IDataReader
            ' GetDataReader is overridden so that every load gets the null-name row, whatever ID
            ' is asked for.
            Return RowWithANullName(3, 12)
        End Function
    End Class

    Private Class NullNameFTPServer
        Inherits JobStart_BAL.FTPServer
        Public Sub New()
            ' The implicit MyBase.New runs before this line, so the stub replaces the DAL object
            ' the base constructor left. Loads then read the stub's row.
            _DalFTPServer = New NullNameFTPServers
        End Sub
    End Class

    Private Class NullNameDBUserAccounts
        Inherits Database_DAL.JobStart.DAL.DBUserAccounts
        Public Overrides Function GetDataReader(ByVal DBUserAccountID As Integer, ByVal JobId As Integer, ByVal ServerId As Integer, ByVal DatabaseId As Integer) As IDataReader
            Return RowWithANullName(4, 9)
        End Function
    End Class

    Private Class NullNameDBUserAccount
        Inherits JobStart_BAL.DBUserAccount
        Public Sub New()
            _DalDBUserAccount = New NullNameDBUserAccounts
        End Sub
    End Class

    <Fact>
    Public Sub ALoadThatFailsPartwayLeavesTheRecordNew()
        Using boxes As New MessageBoxes
            Dim server As New NullNameFTPServer
            ' Reading the null name fails partway through Load. Each failing load must raise one
            ' "Database error" box and leave IsNew True, so the record is not treated as loaded.
            server.Load(520)
            Assert.True(server.IsNew)
            Dim account As New NullNameDBUserAccount
            account.Load(520, 1, 1, 1)
            Assert.True(account.IsNew)
            Assert.Equal({"Database error", "Database error"}, boxes.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub DataChangedEventArgsCarryTheEntity()
        Dim entity As New JobStart_BAL.JobStart_BAL.BusinessEntities.BaseEntity
        ' The args keep the entity by reference and the ID as given. The change type Updated is
        ' passed but not checked here.
        Dim args As New JobStart_BAL.JobStart.BLC.DataChangedEventsArgs(7, JobStart_BAL.JobStart.BLC.DataChangedEventsArgs.ChangeType.Updated, entity)
        Assert.Same(entity, args.BE)
        Assert.Equal(7, args.ID)
    End Sub

End Class
