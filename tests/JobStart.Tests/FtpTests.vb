Imports System.IO
Imports BusAppsClasses

Public Class FtpTests
    ''' <summary>
    ''' The FTP server serves this directory as "transfer", so tests read and write server-side
    ''' files directly. FTP_ROOT overrides the default root.
    ''' </summary>
    Private ReadOnly ServerFolder As String = Path.Combine(If(Environment.GetEnvironmentVariable("FTP_ROOT"), "/tmp/jobstart-ftp"), "transfer")
    ''' <summary>
    ''' CreateDirectory returns the directory whether or not it already existed, so the field holds
    ''' a full path either way.
    ''' </summary>
    Private ReadOnly ClientFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "jobstart-ftp-client")).FullName

    ' The classes want a client path shaped like X:\dir\file; under MONO_IOMAP=all "/.\dir\file" is one.
    Private Function ClientPath(name As String) As String
        ' For example, ClientFolder "/tmp/jobstart-ftp-client" and name "a.txt" give
        ' "/.\tmp\jobstart-ftp-client\a.txt".
        Return "/." + Path.Combine(ClientFolder, name).Replace("/", "\")
    End Function

    Private Function Content(job As String) As Byte()
        ' A fresh GUID makes each run's bytes distinct, so a file left behind by an earlier run
        ' cannot pass the byte comparison.
        Return Text.Encoding.ASCII.GetBytes(job + " " + Guid.NewGuid().ToString())
    End Function

    Private Sub ByScript(job As String, clientName As String, serverName As String)
        ' The script-driven class takes the host and port separated by a space. FTPWeb below takes
        ' them as host:port.
        Dim ftp As New FTP With {.BatFileName = "FtpCmd.bat", .FTPHostFullName = "127.0.0.1 2121",
            .FTPUsrName = "ftpuser", .FTPUsrPassword = "ftp#pass1", .FTPFolderPath = "transfer",
            .ClntFileName = ClientPath(clientName), .FTPFileName = serverName, .PutOrGet = job}
        ftp.PerformFTP()
    End Sub

    ''' <summary>
    ''' This returns PerformFTP's Boolean. The server parameter lets one test aim at a port where
    ''' nothing listens.
    ''' </summary>
    Private Function ByWebRequest(job As String, clientName As String, serverName As String, Optional server As String = "127.0.0.1:2121") As Boolean
        Dim ftp As New FTPWeb With {.FTPServer = server, .FTPUsrName = "ftpuser",
            .FTPUsrPassword = "ftp#pass1", .FTPFolderPath = "transfer",
            .ClntFileName = ClientPath(clientName), .FTPFileName = serverName, .PutOrGet = job}
        Return ftp.PerformFTP()
    End Function

    <Fact>
    Public Sub ScriptPutSendsTheClientFile()
        Dim bytes As Byte() = Content("script put")
        File.WriteAllBytes(Path.Combine(ClientFolder, "script-put.txt"), bytes)
        ' The remote file is removed first so the assertion can only pass if the put wrote it.
        ' File.Delete does nothing when the file is absent.
        File.Delete(Path.Combine(ServerFolder, "script-put-remote.txt"))
        ByScript("put", "script-put.txt", "script-put-remote.txt")
        Assert.Equal(bytes, File.ReadAllBytes(Path.Combine(ServerFolder, "script-put-remote.txt")))
    End Sub

    <Fact>
    Public Sub ScriptGetFetchesTheServerFile()
        Dim bytes As Byte() = Content("script get")
        File.WriteAllBytes(Path.Combine(ServerFolder, "script-get-remote.txt"), bytes)
        File.Delete(Path.Combine(ClientFolder, "script-get.txt"))
        ' Upper case, as the class's own notes ask.
        ByScript("GET", "script-get.txt", "script-get-remote.txt")
        Assert.Equal(bytes, File.ReadAllBytes(Path.Combine(ClientFolder, "script-get.txt")))
    End Sub

    <Fact>
    Public Sub ScriptDeleteRemovesTheServerFile()
        File.WriteAllBytes(Path.Combine(ServerFolder, "script-delete-remote.txt"), Content("script delete"))
        ' A client name is still given even though delete only touches the server file, and no
        ' file of that name is ever written.
        ByScript("delete", "script-delete.txt", "script-delete-remote.txt")
        Assert.False(File.Exists(Path.Combine(ServerFolder, "script-delete-remote.txt")))

        ' A client file in the root, as in D:\filename.
        File.WriteAllBytes(Path.Combine(ServerFolder, "script-delete-remote.txt"), Content("script delete"))
        Dim ftp As New FTP With {.BatFileName = "FtpCmd.bat", .FTPHostFullName = "127.0.0.1 2121",
            .FTPUsrName = "ftpuser", .FTPUsrPassword = "ftp#pass1", .FTPFolderPath = "transfer",
            .ClntFileName = "/.\script-delete.txt", .FTPFileName = "script-delete-remote.txt", .PutOrGet = "delete"}
        ftp.PerformFTP()
        Assert.False(File.Exists(Path.Combine(ServerFolder, "script-delete-remote.txt")))
    End Sub

    <Fact>
    Public Sub WebPutSendsTheClientFile()
        Dim bytes As Byte() = Content("web put")
        File.WriteAllBytes(Path.Combine(ClientFolder, "web-put.txt"), bytes)
        File.Delete(Path.Combine(ServerFolder, "web-put-remote.txt"))
        ' Upper case, as the class's own notes ask.
        Assert.True(ByWebRequest("PUT", "web-put.txt", "web-put-remote.txt"))
        Assert.Equal(bytes, File.ReadAllBytes(Path.Combine(ServerFolder, "web-put-remote.txt")))

        ' No server there: the client file is closed all the same.
        Assert.ThrowsAny(Of Exception)(Function() ByWebRequest("put", "web-put.txt", "web-put-remote.txt", "127.0.0.1:1"))
        ' Opening with FileShare.None fails while any handle to the file is still open, so this
        ' line checks that the failed put released it.
        File.Open(Path.Combine(ClientFolder, "web-put.txt"), FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
    End Sub

    <Fact>
    Public Sub WebGetFetchesTheServerFile()
        Dim bytes As Byte() = Content("web get")
        File.WriteAllBytes(Path.Combine(ServerFolder, "web-get-remote.txt"), bytes)
        File.Delete(Path.Combine(ClientFolder, "web-get.txt"))
        ' Lower-case "get" is accepted as well as the upper case used above.
        Assert.True(ByWebRequest("get", "web-get.txt", "web-get-remote.txt"))
        Assert.Equal(bytes, File.ReadAllBytes(Path.Combine(ClientFolder, "web-get.txt")))

        ' A client file in the root, as in D:\filename.
        Dim ftp As New FTPWeb With {.FTPServer = "127.0.0.1:2121", .FTPUsrName = "ftpuser",
            .FTPUsrPassword = "ftp#pass1", .FTPFolderPath = "transfer",
            .ClntFileName = "/.\web-get-root.txt", .FTPFileName = "web-get-remote.txt", .PutOrGet = "get"}
        Try
            Assert.True(ftp.PerformFTP())
            ' Under the path mapping, "/.\web-get-root.txt" lands at the filesystem root. The
            ' Finally block removes it even when an assert fails.
            Assert.Equal(bytes, File.ReadAllBytes("/web-get-root.txt"))
        Finally
            File.Delete("/web-get-root.txt")
        End Try
    End Sub

End Class
