Imports System.IO
Imports System.Net

Public Class FTPWeb
    Private FTPUserName As String
    Private FTPUserPassword As String
    Private ClientPathFileName() As String
    Private FTPServerName As String
    Private FTPFolder As String
    Private FTPServerFileName() As String
    Private GetOrPut As String
    Private ClientFileCount As Integer = 0
    Private FTPServerFileCount As Integer = 0
    Protected sClientFileName() As String
    Protected sFTPFileName() As String

    Public WriteOnly Property FTPUsrName() As String
        Set(ByVal sValue As String)
            FTPUserName = Trim(sValue)
        End Set
    End Property
    Public WriteOnly Property FTPUsrPassword() As String
        Set(ByVal sValue As String)
            FTPUserPassword = Trim(sValue)
        End Set
    End Property
    Public WriteOnly Property ClntFileName() As String
        Set(ByVal sValue As String)
            ReDim Preserve ClientPathFileName(ClientFileCount)
            ClientPathFileName(ClientFileCount) = Trim(sValue)
            ClientFileCount += 1
        End Set
    End Property
    Public WriteOnly Property FTPServer() As String
        Set(ByVal sValue As String)
            FTPServerName = Trim(sValue)
        End Set
    End Property
    Public WriteOnly Property FTPFileName() As String
        Set(ByVal sValue As String)
            ReDim Preserve FTPServerFileName(FTPServerFileCount)
            FTPServerFileName(FTPServerFileCount) = Trim(sValue)
            FTPServerFileCount += 1
        End Set
    End Property
    Public WriteOnly Property FTPFolderPath() As String
        Set(ByVal sValue As String)
            FTPFolder = Trim(sValue)
        End Set
    End Property
    Public WriteOnly Property PutOrGet() As String
        Set(ByVal Value As String)
            GetOrPut = LCase(Trim(Value))
        End Set
    End Property
    Function PerformFTP() As Boolean
        Dim fStream As FileStream
        Dim reqStream As Stream
        Dim ftpFullWebPath As String
        Dim iX As Integer
        Dim ftpReq As FtpWebRequest = Nothing
        Dim iCount As Integer
        Dim i As Integer
        Dim Drive As String
        Dim sPathNoDrive As String
        Dim sPath As String
        Dim ftpResponse As FtpWebResponse

        ReDim sClientFileName(ClientFileCount - 1) : ReDim sFTPFileName(FTPServerFileCount - 1)

        Drive = Left(ClientPathFileName(0), 2)
        i = InStrRev(ClientPathFileName(0), "\") - 1
        iCount = InStrRev(ClientPathFileName(0), "\") + 1
        sPath = Left(ClientPathFileName(0), i)
        sPathNoDrive = Mid(ClientPathFileName(0), 4, Math.Max(i - 3, 0))

        For iX = 0 To ClientFileCount - 1
            sClientFileName(iX) = Microsoft.VisualBasic.Right(ClientPathFileName(iX), ClientPathFileName(iX).Length - iCount + 1)
            sFTPFileName(iX) = FTPServerFileName(iX)
        Next
        If Trim(FTPFolder) <> "" Then
            ftpFullWebPath = "/" + Trim(FTPFolder)
        Else
            ftpFullWebPath = ""
        End If
        For iX = 0 To ClientFileCount - 1
            'Create FtpWebRequest object	
            '*****IMPORTANT*****
            'you MUST prefix your FTP address with: ftp://ftp address/folder...
            'if you do not fully specify a fully qualified path the FtpWebRequest will HANG your application
            '*****IMPORTANT*****
            ftpReq = CType(WebRequest.Create("ftp://" + FTPServerName + ftpFullWebPath + "/" + sFTPFileName(iX)), FtpWebRequest)
            '*****IMPORTANT*****
            'you can only PUT or GET a SINGLE file using this logic if you want to put or get more than one file you MUST call this method
            'each request must be for a single file
            '*****IMPORTANT*****
            'set proper file method of PUT or GET
            If GetOrPut = "put" Then
                ftpReq.Method = "STOR"
            Else
                ftpReq.Method = "RETR"
            End If
            ftpReq.Credentials = New NetworkCredential(FTPUserName, FTPUserPassword)
            ftpReq.UseBinary = True
            '*****IMPORTANT*****
            'when using your client file name to open the stream you MUST use the full path name including drive
            'fStream = File.OpenRead(ClientFileName) is WRONG
            'fStream = File.OpenRead(This machine cddrive:" + \ClientFileName") is correct
            '*****IMPORTANT*****
            If GetOrPut <> "put" Then
                ftpResponse = CType(ftpReq.GetResponse(), FtpWebResponse)
                fStream = File.Create(ClientPathFileName(iX))
                ftpResponse.GetResponseStream().CopyTo(fStream)
                fStream.Close()
                ftpResponse.Close()
                Continue For
            End If
            fStream = File.OpenRead(ClientPathFileName(iX))
            Dim myContent(CInt(fStream.Length)) As Byte
            fStream.Read(myContent, 0, CInt(fStream.Length))

            Try
                reqStream = ftpReq.GetRequestStream()
                reqStream.Write(myContent, 0, CInt(fStream.Length))
            Finally
                'Opens a file fStream and read file into buffer and write buffer to FTP stream.
                fStream.Close()
            End Try

            reqStream.Close()

            ftpResponse = CType(ftpReq.GetResponse(), FtpWebResponse)
            ftpResponse.Close()
            '*****IMPORTANT*****
            'when using your filename in the folder for the stream use ONLY your file name, path and drive do not allow any spaces in the file name
            '*****IMPORTANT*****
        Next
        Return True
    End Function
End Class
