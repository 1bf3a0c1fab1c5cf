''' <summary>
''' Friend enums give zero-based column ordinals for data readers, one enum per table or view.
''' Members take implicit values 0, 1, 2 in declaration order, and code passes them straight to
''' reader getters such as GetInt32 as column indexes.
''' </summary>
Module constants

    ''' <summary>
    ''' None of these enums sets explicit values, so adding a member in the middle renumbers every
    ''' member after it.
    ''' </summary>
    Friend Enum UsersColumn
        DomainUserId
        DomainUserName
    End Enum

    Friend Enum UserAccessColumn
        DomainUserId
        DBUserAccountId
        JobId
        ServerId
        DatabaseId
        AccessLevel
    End Enum

    Friend Enum UserAccessFilesColumn
        DomainUserId
        FileId
        FTPServerId
    End Enum

    Friend Enum ServersColumn
        ServerId
        ServerName
    End Enum

    Friend Enum JobsColumn
        JobId
        ServerId
        DatabaseId
        JobName
        StartAtStep
    End Enum

    ''' <summary>
    ''' JobFileList.PopulateRow reads columns 0 to 4 by these values, so this order must match the
    ''' reader returned by the JobFiles data access object.
    ''' </summary>
    Friend Enum JobFilesColumn
        JobId
        ServerId
        DatabaseId
        FileId
        FTPServerId
    End Enum

    Friend Enum FilesColumn
        FileID
        FTPServerId
        Get_Put
        FileName
    End Enum

    Friend Enum FTPServersColumn
        FTPServerId
        AppId
        ServerId
        FTPHostCommonName
        FTPHostFullName
        FTPHostSuffix
        FTPUserName
        FTPSecurity_1
        FTPSecurity_2
        FTPSecurity_3
        FTPSecurity_4
        FTPLocationSubDirectory
    End Enum

    Friend Enum DatabasesColumn
        DatabaseID
        DatabaseName
    End Enum

    Friend Enum DBServersColumn
        ServerID
        DatabaseId
    End Enum

    Friend Enum ApplicationsColumn
        AppID
        AppName
        Combined
    End Enum

    Friend Enum ApplicationDatabasesColumn
        AppId
        DatabaseID
    End Enum

    Friend Enum DBUserAccountsColumn
        DBUserAccountID
        JobId
        ServerId
        DatabaseId
        DBAccountName
        Security_1
        Security_2
        Security_3
        Security_4
    End Enum

    ''' <summary>
    ''' The display form puts a name after each id, so ordinals shift: DatabaseId is 3 in
    ''' DBUserAccountsColumn but 5 here, and the two enums are not interchangeable.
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

End Module
