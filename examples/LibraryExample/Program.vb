Imports System.IO
Imports Database_DAL.JobStart.DAL
Imports JobStart_BAL

''' <summary>
''' Runs, against the seeded database and FTP server, the library calls that the program's forms do
''' not reach, and prints what came back.
''' </summary>
Module Program

    Sub Main()
        ' Applications: insert, update, the combined list, delete.
        Dim apps As New Applications
        Dim appId As Integer = 50
        apps.Insert(appId, "Example app")
        apps.Update(appId, "Example application")
        Dim rdr As IDataReader = apps.GetDataReader(True)
        While rdr.Read()
            Console.WriteLine("Application: " & rdr.GetString(2))
        End While
        rdr.Close()
        apps.Delete(appId)

        ' Job files: save one, list them all, delete it.
        Dim jobFile As New JobFile With {.JobId = 1, .ServerId = 1, .DatabaseId = 1, .FileID = 42, .FTPServerID = 1}
        jobFile.Save()
        Dim jobFiles As New JobFileList
        jobFiles.Load()
        For Each item As JobFile In jobFiles
            Console.WriteLine("Job file: job " & item.JobId & ", file " & item.FileID & ", FTP server " & item.FTPServerID)
        Next
        jobFile.IsRemoved = True
        jobFile.Save()

        ' DB user accounts: the where-clause load, then a save and delete of a new one.
        Dim accounts As New DBUserAccountList
        accounts.Load("DBAccountName = 'reporter'")
        For Each account As DBUserAccount In accounts
            Console.WriteLine("Account " & account.DBUserAccountID & ": " & account.DBAccountName & " on job " & account.JobId)
        Next
        Dim temporary As New DBUserAccount With {.DBUserAccountID = 60, .JobId = 3, .ServerId = 1, .DatabaseId = 2, .DBAccountName = "example"}
        temporary.Save()
        temporary.IsRemoved = True
        temporary.Save()
        accounts.Load("DBUserAccountID = 60")
        Console.WriteLine("Accounts with ID 60 after the delete: " & accounts.Count)

        ' FTP server 1 by its ID, then a file sent by script and fetched back by FtpWebRequest.
        Dim server As New FTPServer
        server.Load(1)
        Console.WriteLine("FTP server 1: " & server.FTPHostFullName & ", user " & server.FTPUserName & ", folder " & server.FTPLocationSubDirectory)
        Dim servers As New FTPServerList
        servers.Load(1)
        Dim password As String = servers.Item("1").FTPUserPassword

        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "jobstart-example")).FullName
        File.WriteAllText(Path.Combine(folder, "example.txt"), "Sent by Job Start's FTP class at " & Now)
        ' The classes want a path shaped like X:\dir\file; under MONO_IOMAP=all "/.\dir\file" is one.
        Dim clientPath As String = "/." & folder.Replace("/", "\") & "\"
        Dim ftp As New BusAppsClasses.FTP With {.BatFileName = "FtpCmd.bat", .FTPHostFullName = server.FTPHostFullName,
            .FTPUsrName = server.FTPUserName, .FTPUsrPassword = password, .FTPFolderPath = server.FTPLocationSubDirectory,
            .ClntFileName = clientPath & "example.txt", .FTPFileName = "example.txt", .PutOrGet = "put"}
        ftp.PerformFTP()
        Dim ftpWeb As New BusAppsClasses.FTPWeb With {.FTPServer = server.FTPHostFullName.Replace(" ", ":"),
            .FTPUsrName = server.FTPUserName, .FTPUsrPassword = password, .FTPFolderPath = server.FTPLocationSubDirectory,
            .ClntFileName = clientPath & "example-back.txt", .FTPFileName = "example.txt", .PutOrGet = "get"}
        ftpWeb.PerformFTP()
        Console.WriteLine("Fetched back: " & File.ReadAllText(Path.Combine(folder, "example-back.txt")))
    End Sub

End Module
