Imports System.IO
Imports System.Windows.Forms

Public Class FTP
    'Expirence on project 26318 for class created 6/28/07
    'This is a class to perform interactive ftp instead of the "wrong system with getting VB2005 to support webftp" method
    'The following are the parameters needed to perform the FTP
    'FTPCommandType as a Read Only property
    'BatFileName set prior to creating BATCH FILE and performing FTP
    'FTPUsrName user name that can FTP
    'FTPUsrPassword password for the user name
    'ClntFileName send the ABSOLUTE path and name of the file you want to manipulate
    'FTPHostCommonName set the host's common name is you will be connecting with a WINNT userid
    'FTPHostFullName send in the full dns name of the machine you are connecting to
    'FTPHostSuffix set what the domain suffix is if you have one and don't want to send the full name
    'FTPFileName this will be a comma seperated list of what the file names will be on the FTP site 
    'FileCount read only property that returns the number of files to be put or got
    'FTPFolderPath  set FTP folder path if you are going to download or put into a directory on the ftp site
    'PutOrGet you must specify this to tell what type of process you will be doing, PUT if putting to the FTP site, GET if you want to get a file 
    'PerformFTP create and execute the FTP process, currently returns false as no value is set
    Private _BatFileName As String
    Private _FTPUserName As String
    Private _FTPUserPassword As String
    Private _ClientPathFileName() As String
    Private _FTPHostCommonName As String
    Private _FTPHostFullName As String
    Private _FTPHostSuffix As String
    Private _FTPFolderPath As String
    Private _FTPFileName() As String
    Private _GetOrPut() As String
    Private _FTPCommandType As String = String.Empty
    Private ClientFileCount As Integer = 0
    Private FTPServerFileCount As Integer = 0
    Private FTPPutGetCount As Integer = 0
    Protected sClientFileName() As String
    Protected sFTPFileName() As String

    Public ReadOnly Property FTPCommandType() As String
        'read the value of the FTP command
        Get
            Return _FTPCommandType
        End Get
    End Property
    Public WriteOnly Property BatFileName() As String
        Set(ByVal value As String)
            'set the name of the BATCH file to do the FTP
            If Trim(value) = "" Then
                _BatFileName = "FtpCmd.bat"
            Else
                _BatFileName = Trim(value)
            End If
        End Set
    End Property
    Public Property FTPUsrName() As String
        'set the User ID for the FTP session
        Get
            Return _FTPUserName
        End Get
        Set(ByVal value As String)
            _FTPUserName = Trim(value)
        End Set
    End Property
    Public Property FTPUsrPassword() As String
        'set the password for user
        Get
            Return _FTPUserPassword
        End Get
        Set(ByVal value As String)
            _FTPUserPassword = Trim(value)
        End Set
    End Property
    Public WriteOnly Property ClntFileName() As String
        '****IMPORTANT****
        'you MUST send this path name minus the drive letter 
        'i.e. CDDRIVE:\testdir1\subdir10\filename  or just D:\filename
        '****IMPORTANT****
        'set the client's full path name of the file needing FTP
        Set(ByVal value As String)
            ReDim Preserve _ClientPathFileName(ClientFileCount)
            _ClientPathFileName(ClientFileCount) = Trim(value)
            ClientFileCount += 1
        End Set
    End Property
    Public Property FTPHostFullName() As String
        'set the full name of the host you will be connecting to
        Get
            Return _FTPHostFullName
        End Get
        Set(ByVal value As String)
            _FTPHostFullName = Trim(value)
        End Set
    End Property
    Public Property FTPHostSuffix() As String
        'set the network suffix
        Get
            Return _FTPHostSuffix
        End Get
        Set(ByVal value As String)
            _FTPHostSuffix = Trim(value)
        End Set
    End Property
    Public Property FTPHostCommonName() As String
        'set the value of the host you are trying to connect to
        Get
            Return _FTPHostCommonName
        End Get
        Set(ByVal value As String)
            _FTPHostCommonName = Trim(value)
        End Set
    End Property
    Public WriteOnly Property FTPFileName() As String
        'set the full file name of the file on the remote system
        Set(ByVal value As String)
            ReDim Preserve _FTPFileName(FTPServerFileCount)
            _FTPFileName(FTPServerFileCount) = Trim(value)
            FTPServerFileCount += 1
        End Set
    End Property
    Public ReadOnly Property FileCount() As Integer
        'retuns the count (total) of the number of files you want to have FTP'd
        Get
            Return FTPServerFileCount
        End Get
    End Property
    Public Property FTPFolderPath() As String
        'set the FOLDER path (if any) to put the file
        Get
            Return _FTPFolderPath
        End Get
        Set(ByVal value As String)
            _FTPFolderPath = Trim(value)
        End Set
    End Property
    Public WriteOnly Property PutOrGet() As String
        'send the value of GET if you want to get the file
        'send the value of PUT if you want to put the file
        Set(ByVal value As String)
            ReDim Preserve _GetOrPut(FTPPutGetCount)
            _GetOrPut(FTPPutGetCount) = Trim(value)
            FTPPutGetCount += 1
            If FTPPutGetCount = 1 Then
                _FTPCommandType = Trim(value)
            End If
        End Set
    End Property
    Function PerformFTP() As Boolean
        Dim FTPInfo As New ProcessStartInfo
        Dim i As Integer
        Dim iCount As Integer
        Dim p As Process
        Dim Drive As String

        ReDim sClientFileName(ClientFileCount - 1) : ReDim sFTPFileName(FTPServerFileCount - 1)

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Drive = Left(_ClientPathFileName(0), 2)
        i = InStrRev(_ClientPathFileName(0), "\") - 1
        iCount = InStrRev(_ClientPathFileName(0), "\") + 1
        Dim sPath As String = Left(_ClientPathFileName(0), i)
        Dim sPathNoDrive As String = Mid(_ClientPathFileName(0), 4, Math.Max(i - 3, 0))

        For i = 0 To ClientFileCount - 1
            sClientFileName(i) = Microsoft.VisualBasic.Right(_ClientPathFileName(i), _ClientPathFileName(i).Length - iCount + 1)
            sFTPFileName(i) = _FTPFileName(i)
        Next
        'now create BATCH file in proper directory
        If p Is Nothing Then
            'process was never created
            CreateBatchFile(Drive, sPathNoDrive)
            FTPInfo.WorkingDirectory = sPath
            FTPInfo.FileName = "ftp"
            FTPInfo.Arguments = "-s:" + _BatFileName
            FTPInfo.CreateNoWindow = True
            FTPInfo.WindowStyle = ProcessWindowStyle.Hidden
            FTPInfo.UseShellExecute = False
            p = Process.Start(FTPInfo)
            p.WaitForExit()
            File.Delete(sPath + "\" + _BatFileName)
        ElseIf p.HasExited = True Then
            CreateBatchFile(Drive, sPathNoDrive)
            FTPInfo.WorkingDirectory = sPath
            FTPInfo.FileName = "ftp"
            FTPInfo.Arguments = "-s:" + _BatFileName
            FTPInfo.CreateNoWindow = True
            FTPInfo.WindowStyle = ProcessWindowStyle.Hidden
            FTPInfo.UseShellExecute = False
            p = Process.Start(FTPInfo)
            p.WaitForExit()
            File.Delete(sPath + "\" + _BatFileName)
        Else
            MsgBox("An existing FTP copy is running.", MsgBoxStyle.Information, "Be patient")
        End If
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Function
    Private Function CreateBatchFile(ByVal sDrive As String, ByVal sPathNoDrive As String) As Integer
        Dim iX As Integer
        Dim iFileNumber As Integer
        Dim sPutOrGet As String
        iFileNumber = FreeFile()
        FileOpen(iFileNumber, sDrive + "\" + sPathNoDrive + "\" + _BatFileName, OpenMode.Output, OpenAccess.Write, OpenShare.LockRead)
        PrintLine(iFileNumber, "open " + _FTPHostFullName)
        PrintLine(iFileNumber, _FTPUserName)
        PrintLine(iFileNumber, _FTPUserPassword)
        If Trim(_FTPFolderPath) <> "" Then
            PrintLine(iFileNumber, "cd " + _FTPFolderPath)
        End If
        For iX = 0 To ClientFileCount - 1
            sPutOrGet = LCase(_GetOrPut(iX))
            If sPutOrGet = "put" Then
                PrintLine(iFileNumber, "put """ + sClientFileName(iX) + """ """ + sFTPFileName(iX) + """ ")
            ElseIf sPutOrGet = "get" Then
                PrintLine(iFileNumber, "get """ + sFTPFileName(iX) + """ """ + sClientFileName(iX) + """ ")
            ElseIf sPutOrGet = "delete" Then
                PrintLine(iFileNumber, "delete " + """" + sFTPFileName(iX) + """ ")
            End If
        Next
        PrintLine(iFileNumber, "close")
        PrintLine(iFileNumber, "quit")
        FileClose(iFileNumber)
        Return iFileNumber
    End Function

End Class
