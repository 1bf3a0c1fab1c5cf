' Exercises the data-access classes and the business objects built on them against a seeded
' database. Writes go through the data classes or through Save on business objects, and each test
' then reads back through a reader or a list to confirm the change; tests that insert rows delete
' them again. A MessageBoxes wrapper around the calls closes any box the code shows and keeps its
' title, so a test can assert which failures were shown, or that none were. The last two tests
' read and rewrite the connection settings held by DatabaseManager and restore them afterwards.
Imports Database_DAL.JobStart.DAL
Imports JobStart_BAL

''' <summary>
''' The data jobs against the seeded MariaDB database, through the data and business layers as the
''' program joins them. Each test uses IDs of its own, so the tests leave each other alone.
''' </summary>
Public Class DataTests

    ''' <summary>
    ''' One instance supplies the ciphertext from Encrypt and the matching Key.Key and Key.IV, so
    ''' the stored security columns must all come from the same object.
    ''' </summary>
    Private Shared Function Encrypted(ByVal password As String) As BusAppsClasses.Security.Encyrption
        Return New BusAppsClasses.Security.Encyrption With {.TextToEncrypt = password}
    End Function

    ''' <summary>
    ''' Copies every row into an array of column values and then closes the reader, so assertions
    ''' can use LINQ after the reader is gone. A reader with no rows gives an empty list.
    ''' </summary>
    Private Shared Function Rows(ByVal rdr As IDataReader) As List(Of Object())
        Rows = New List(Of Object())
        While rdr.Read()
            ' The bound is FieldCount - 1, so the array has exactly one slot per column, and
            ' GetValues fills it in column order.
            Dim values(rdr.FieldCount - 1) As Object
            rdr.GetValues(values)
            Rows.Add(values)
        End While
        rdr.Close()
    End Function

    <Fact>
    Public Sub ApplicationsInsertListUpdateDelete()
        Dim dal As New Applications
        ' The ID is held in a variable and checked after Insert, so the test fails if Insert
        ' changes the value it was given.
        Dim id As Integer = 101
        Using boxes As New MessageBoxes
            dal.Insert(id, "Payroll")
            Assert.Equal(101, id)
            Assert.Contains(Rows(dal.GetDataReader()), Function(r) CInt(r(0)) = 101 AndAlso CStr(r(1)) = "Payroll")
            ' With True, the reader has a third column joining ID and name, so 101 and Payroll
            ' give "101 - Payroll".
            Assert.Equal("101 - Payroll", CStr(Rows(dal.GetDataReader(True)).Single(Function(r) CInt(r(0)) = 101)(2)))

            dal.Update(101, "Payroll runs")
            ' The integer overload filters by application ID, so Single reads the new name and
            ' also asserts that only one row matches.
            Assert.Equal("Payroll runs", CStr(Rows(dal.GetDataReader(101)).Single()(1)))

            dal.Delete(101)
            Assert.Empty(Rows(dal.GetDataReader(101)))
            Assert.Empty(boxes.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub WritesReportFailuresFromTheReturnValue()
        Dim dal As New Applications
        Dim accounts As New DBUserAccounts
        Using boxes As New MessageBoxes
            ' Application 1 is seeded and used by FTP server 1. Each failure is shown, then thrown
            ' on to the caller.
            Assert.Throws(Of DataException)(Sub() dal.Insert(1, "Again"))
            Assert.Throws(Of DataException)(Sub() dal.Update(999, "Nobody"))
            Assert.Throws(Of DataException)(Sub() dal.Delete(1))
            Assert.Throws(Of DataException)(Sub() dal.Delete(998))
            ' Titles arrive in call order. Deleting an application that is still in use gets its
            ' own title, while deleting the absent 998 gets the general one.
            Assert.Equal({"Insert error", "Update error", "Can't delete application", "Database error"}, boxes.Titles)

            ' Account 1 is seeded; account 999 is not.
            Dim bytes As Byte() = Encrypted("x").Encrypt()
            ' Each of the three account calls shows one more box, which takes the count from four
            ' to seven; their titles are not checked.
            Assert.Throws(Of DataException)(Sub() accounts.Insert(1, 1, 1, 1, "again", bytes, bytes, bytes, 1))
            Assert.Throws(Of DataException)(Sub() accounts.Update(999, 1, 1, 1, "nobody", bytes, bytes, bytes, 1))
            Assert.Throws(Of DataException)(Sub() accounts.Delete(999, 1, 1, 1))
            Assert.Equal(7, boxes.Titles.Count)
        End Using
        ' Seeded application 1 still reads back under its seeded name, so none of the refused
        ' writes changed it.
        Assert.Equal("Job Start", CStr(Rows(dal.GetDataReader(1)).Single()(1)))
    End Sub

    <Fact>
    Public Sub DBUserAccountSaveAndListLoads()
        Dim cipher = Encrypted("pa55word")
        Dim account As New DBUserAccount With {.DBUserAccountID = 201, .JobId = 3, .ServerId = 1, .DatabaseId = 2,
            .DBAccountName = "auditor", .Security_1 = cipher.Encrypt(), .Security_2 = cipher.Key.Key, .Security_3 = cipher.Key.IV}
        ' Security_4 is set after the initializer because it needs the ciphertext's length. For
        ' this eight-character password that length is 16, as the reload below checks.
        account.Security_4 = account.Security_1.Length
        Using boxes As New MessageBoxes
            Assert.True(account.Save())

            Dim list As New DBUserAccountList
            ' The no-argument Load lists every account, keyed by ID as a string. The string
            ' overload applies a filter clause, and the four-integer overload selects by account,
            ' job, server and database.
            list.Load()
            Assert.Equal("auditor", list.Item("201").DBAccountName)
            list.Load("DBAccountName = 'auditor'")
            Assert.Equal(1, list.Count)
            list.Load(201, 3, 1, 2)
            Assert.Equal(16, list.Item("201").Security_4)

            account.DBAccountName = "auditor2"
            account.IsDirty = True
            Assert.True(account.Save())
            Dim reloaded As New DBUserAccount
            reloaded.Load(201, 3, 1, 2)
            Assert.Equal("auditor2", reloaded.DBAccountName)
            ' Load clears IsNew, so the object stands for an existing row.
            Assert.False(reloaded.IsNew)

            ' With IsRemoved set, Save deletes the row, and the keyed list load then finds
            ' nothing.
            reloaded.IsRemoved = True
            Assert.True(reloaded.Save())
            list.Load(201, 3, 1, 2)
            Assert.Equal(0, list.Count)
            Assert.Empty(boxes.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub DisplayListDecryptsThePasswords()
        ' Reads only seeded rows. The display list joins in the job, server and database names and
        ' decrypts each stored password back to text.
        Dim list As New DBUserAccountDisplayList
        list.Load()
        Dim first = list.Item("1")
        Assert.Equal("NightlyLoad", first.JobName)
        Assert.Equal("127.0.0.1,14330", first.ServerName)
        Assert.Equal("Sales", first.DatabaseName)
        Assert.Equal("Load#2024", first.DBAccountPassword)
        Assert.Equal("Rep0rt!2024", list.Item("3").DBAccountPassword)
    End Sub

    <Fact>
    Public Sub FTPServerSaveAndLoads()
        Dim cipher = Encrypted("up10ad")
        Dim server As New FTPServer With {.FTPServerID = 301, .AppId = 1, .ServerId = 1, .FTPHostCommonName = "files",
            .FTPHostFullName = "files.example", .FTPUserName = "uploader", .FTPLocationSubDirectory = "in",
            .FTPSecurity_1 = cipher.Encrypt(), .FTPSecurity_2 = cipher.Key.Key, .FTPSecurity_3 = cipher.Key.IV}
        server.FTPSecurity_4 = server.FTPSecurity_1.Length
        Using boxes As New MessageBoxes
            Assert.True(server.Save())
            ' Changing a property and saving again must update the same row, which a fresh Load of
            ' 301 confirms.
            server.FTPHostSuffix = "example"
            Assert.True(server.Save())

            Dim loaded As New FTPServer
            loaded.Load(301)
            Assert.Equal("example", loaded.FTPHostSuffix)
            Assert.Equal("in", loaded.FTPLocationSubDirectory)

            Dim list As New FTPServerList
            list.Load(301)
            Assert.Equal(1, list.Count)
            ' The list decrypts the password with the stored key and IV and returns the text the
            ' cipher was built from.
            Assert.Equal("up10ad", list.Item("301").FTPUserPassword)
            list.Load()
            Assert.Equal("ftp#pass1", list.Item("1").FTPUserPassword)
            Assert.Equal("files", list.Item("301").FTPHostCommonName)

            loaded.IsRemoved = True
            Assert.True(loaded.Save())
            list.Load(301)
            Assert.Equal(0, list.Count)
            Assert.Empty(boxes.Titles)
        End Using
    End Sub

    <Fact>
    Public Sub JobFileSaveAndLoads()
        Dim jobFile As New JobFile With {.JobId = 2, .ServerId = 1, .DatabaseId = 1, .FileID = 7, .FTPServerID = 1}
        Using boxes As New MessageBoxes
            Assert.True(jobFile.Save())
            Dim loaded As New JobFile
            loaded.Load(2, 1, 1, 7, 1)
            Assert.False(loaded.IsNew)
            Assert.Equal(7, loaded.FileID)

            Dim list As New JobFileList
            list.Load()
            Assert.Equal(7, list.Item("2").FileID)
            ' The result must be exactly the one job file saved above.
            list.Load(0, 2, 1, 1, 7, 1)
            Assert.Equal(1, list.Count)

            ' FTP server 1 now has a job file, so it can't be deleted.
            Dim server As New FTPServer
            server.Load(1)
            server.IsRemoved = True
            ' A refused delete makes Save return False rather than throw, and it shows two boxes;
            ' the second title is in lower case.
            Assert.False(server.Save())
            Assert.Equal({"Can't delete FTPServer", "database error"}, boxes.Titles)

            loaded.IsDirty = True
            Assert.True(loaded.Save())
            loaded.IsRemoved = True
            Assert.True(loaded.Save())
            list.Load(0, 2, 1, 1, 7, 1)
            Assert.Equal(0, list.Count)
            ' The count is still two, so saving and removing the job file showed no boxes.
            Assert.Equal(2, boxes.Titles.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ValidationRefusesMissingIdsAndNames()
        Using boxes As New MessageBoxes
            ' Each invalid object makes Save return False with one box: a zero FTP server ID,
            ' missing host names, a zero file ID and a missing account name.
            Assert.False(New FTPServer With {.FTPServerID = 0, .FTPHostCommonName = "a", .FTPHostFullName = "b"}.Save())
            Assert.False(New FTPServer With {.FTPServerID = 5}.Save())
            Assert.False(New JobFile With {.JobId = 1, .ServerId = 1, .DatabaseId = 1, .FileID = 0, .FTPServerID = 1}.Save())
            Assert.False(New DBUserAccount With {.DBUserAccountID = 9, .JobId = 1, .ServerId = 1, .DatabaseId = 1}.Save())
            Assert.Equal({"Invalid FTP Server information", "Invalid FTP Server information", "Invalid Job File data", "Invalid DB user name"}, boxes.Titles)
        End Using
        Dim list As New FTPServerList
        ' Loading ID 5 finds nothing, so the refused server was never written.
        list.Load(5)
        Assert.Equal(0, list.Count)
    End Sub

    <Fact>
    Public Sub DuplicateIdsStopTheLoad()
        Dim cipher = Encrypted("twice")
        Dim bytes = cipher.Encrypt()
        Dim dal As New DBUserAccounts
        Using boxes As New MessageBoxes
            dal.Insert(401, 1, 1, 1, "twin", bytes, cipher.Key.Key, cipher.Key.IV, bytes.Length)
            ' Both rows share account ID 401 but differ in job ID, and both inserts succeed.
            dal.Insert(401, 2, 1, 1, "twin", bytes, cipher.Key.Key, cipher.Key.IV, bytes.Length)
            Dim list As New DBUserAccountList
            list.Load("DBUserAccountID = 401")
            ' The list is keyed by account ID, so the second row's repeated key stops the load
            ' after the first row and shows one "Database error" box.
            Assert.Equal(1, list.Count)
            Assert.Equal({"Database error"}, boxes.Titles)
            dal.Delete(401, 1, 1, 1)
            dal.Delete(401, 2, 1, 1)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectionStringsAreReadAndRewritten()
        ' Reads the named connection string and returns one key's value from it. A key that is not
        ' there gives an empty string.
        Assert.Equal("jobstart", DatabaseManager.GetDataConfigurationValue("JobStartServerUser", "database"))
        Assert.Equal("", DatabaseManager.GetDataConfigurationValue("JobStartServerUser", "nothing"))

        Dim connect As String = "server=a;database=b;uid=c"
        ' The call returns the key's old value and rewrites the passed string in place. A key that
        ' is not there returns empty and leaves the string unchanged.
        Assert.Equal("b", DatabaseManager.ModifyDatabaseConnectString(connect, "database", "d"))
        Assert.Equal("server=a;database=d;uid=c", connect)
        Assert.Equal("", DatabaseManager.ModifyDatabaseConnectString(connect, "port", "1"))
        Assert.Equal("server=a;database=d;uid=c", connect)
    End Sub

    <Fact>
    Public Sub SwitchToLocalRewritesTheConfigurationAndSwitches()
        ' The configuration file's text and the shared SQLServer object are kept and then restored
        ' in Finally, so later tests get the original settings even if an assertion fails.
        Dim configFile As String = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
        Dim original As String = IO.File.ReadAllText(configFile)
        Dim before = DatabaseManager.SQLServer
        Try
            DatabaseManager.SwitchToLocal()
            ' SwitchToLocal writes a database entry built from the machine name and replaces the
            ' shared SQLServer object. The new object must still be able to read applications.
            Assert.Contains("database=" & SystemInformation.ComputerName & "\JobStart", IO.File.ReadAllText(configFile))
            Assert.NotSame(before, DatabaseManager.SQLServer)
            Assert.NotEmpty(Rows(New Applications().GetDataReader()))
        Finally
            DatabaseManager.SQLServer = before
            IO.File.WriteAllText(configFile, original)
        End Try
    End Sub

End Class
