''' <summary>
''' Holds the fixed names the data access layer sends to the database: stored procedure names,
''' parameter names and field names for each entity, plus a return code and an empty-date marker.
''' Applications and DBHelper use these constants to build stored procedure commands and read their
''' results, so each string must match the object name on the server exactly. A Module with no
''' access modifier is Friend, so even the Public constants are visible only inside this assembly,
''' where Module members can be used without qualification. Each entity region follows one pattern:
''' field names under k_fld_ plus a short entity tag, then procedure names under k_up_.
''' </summary>
Module Constants


#Region "Application processing procedure parameters constants"

#Region "Return procedure parameters constants"

    ''' <summary>
    ''' Name of the ReturnValue-direction parameter that each Do method adds first and reads back
    ''' after execution; 0 counts as success, k_ItemInUse as a row still referenced, and any other
    ''' value as a failure.
    ''' </summary>
    Friend Const k_prm_ReturnValue As String = "@Return_Value"
    ''' <summary>
    ''' Output parameter added with size 1000; when an insert or update fails, its text follows a
    ''' line break in the message box, while the delete path shows fixed text instead.
    ''' </summary>
    Friend Const k_prm_ErrorMessage As String = "@ErrorMessage"

#End Region

#Region "Errors processing constants"

    ''' <summary>
    ''' Return code a delete procedure sends back when the row is still referenced; DoDelete tests
    ''' for it before testing for 0, so -100 shows the in-use message and raises a DataException.
    ''' </summary>
    Friend Const k_ItemInUse As Integer = -100

#End Region

#End Region


#Region "Application Buisness Entities fields constants"

#Region "Applications"

    ''' <summary>
    ''' Field names also serve as parameter names: Applications passes this string, with no @
    ''' prefix, as the AppID input of the insert, update, delete and key-select commands.
    ''' </summary>
    Public Const k_fld_AppAppID As String = "AppID"
    Public Const k_fld_AppAppName As String = "AppName"
    Public Const k_fld_AppCombined As String = "Combined"

#End Region


#End Region


#Region "Buisness Entities Stored procedures constants"

#Region "Applications stored procedures constants"

    ''' <summary>
    ''' Each procedure name is the constant name without its k_ prefix; the string is sent as
    ''' written, so keep its casing when editing, for example selectbyPriKey here against
    ''' SelectByPriKey in other groups.
    ''' </summary>
    Public Const k_up_tblApplications_insert As String = "up_tblApplications_insert"
    Public Const k_up_tblApplications_delete As String = "up_tblApplications_delete"
    Public Const k_up_tblApplications_update As String = "up_tblApplications_update"
    Public Const k_up_tblApplications_select As String = "up_tblApplications_select"
    ''' <summary>
    ''' Run by Applications.GetDataReader(Integer) with one Int32 parameter named by k_fld_AppAppID.
    ''' </summary>
    Public Const k_up_tblApplications_selectbyPriKey As String = "up_tblApplications_selectbyPriKey"
    ''' <summary>
    ''' Run by Applications.GetDataReader(Boolean) with no input parameters.
    ''' </summary>
    Public Const k_up_tblApplications_SelectCombined As String = "up_tblApplications_SelectCombined"
    Public Const k_up_tblApplications_selectbywhere As String = "up_tblApplications_selectbywhere"

#End Region


#End Region

#Region "Databases Buisness Entities fields constants"

    ''' <summary>
    ''' The Databases group spells the key DatabaseID, while DBServers, DBUserAccounts, Jobs and the
    ''' later groups use DatabaseId; the two strings differ only in case, so use the constant of the
    ''' group being called.
    ''' </summary>
    Public Const k_fld_DABDatabaseID As String = "DatabaseID"
    Public Const k_fld_DABDatabaseName As String = "DatabaseName"

    Public Const k_up_tblDatabases_insert As String = "up_tblDatabases_insert"
    Public Const k_up_tblDatabases_delete As String = "up_tblDatabases_delete"
    Public Const k_up_tblDatabases_update As String = "up_tblDatabases_update"
    Public Const k_up_tblDatabases_select As String = "up_tblDatabases_select"
    Public Const k_up_tblDatabases_SelectByPriKey As String = "up_tblDatabases_SelectByPriKey"
    Public Const k_up_tblDatabases_SelectCombined As String = "up_tblDatabases_SelectCombined"
    Public Const k_up_tblDatabases_selectbywhere As String = "up_tblDatabases_selectbywhere"

#End Region

#Region "DBServers Buisness Entities fields constants"

    Public Const k_fld_DBSServerID As String = "ServerID"
    Public Const k_fld_DBSDatabaseId As String = "DatabaseId"

    ''' <summary>
    ''' Only insert, delete and select procedure names are defined for DBServers; this group has no
    ''' update constant.
    ''' </summary>
    Public Const k_up_tblDBServers_insert As String = "up_tblDBServers_insert"
    Public Const k_up_tblDBServers_delete As String = "up_tblDBServers_delete"
    Public Const k_up_tblDBServers_select As String = "up_tblDBServers_select"
    Public Const k_up_tblDBServers_SelectByPriKey As String = "up_tblDBServers_SelectByPriKey"
    Public Const k_up_tblDBServers_selectbywhere As String = "up_tblDBServers_selectbywhere"

#End Region

#Region "DBUserAccounts Buisness Entities fields constants"

    ''' <summary>
    ''' DBUserAccounts fields combine a job, a server and a database key with the account name and
    ''' four Security columns; the same strings reappear in the DBUserAccountDisplays group.
    ''' </summary>
    Public Const k_fld_DUADBUserAccountID As String = "DBUserAccountID"
    Public Const k_fld_DUAJobId As String = "JobId"
    Public Const k_fld_DUAServerId As String = "ServerId"
    Public Const k_fld_DUADatabaseId As String = "DatabaseId"
    Public Const k_fld_DUADBAccountName As String = "DBAccountName"
    Public Const k_fld_DUASecurity_1 As String = "Security_1"
    Public Const k_fld_DUASecurity_2 As String = "Security_2"
    Public Const k_fld_DUASecurity_3 As String = "Security_3"
    Public Const k_fld_DUASecurity_4 As String = "Security_4"

    Public Const k_up_tblDBUserAccounts_insert As String = "up_tblDBUserAccounts_insert"
    Public Const k_up_tblDBUserAccounts_delete As String = "up_tblDBUserAccounts_delete"
    Public Const k_up_tblDBUserAccounts_update As String = "up_tblDBUserAccounts_update"
    Public Const k_up_tblDBUserAccounts_select As String = "up_tblDBUserAccounts_select"
    Public Const k_up_tblDBUserAccounts_SelectByPriKey As String = "up_tblDBUserAccounts_SelectByPriKey"
    Public Const k_up_tblDBUserAccounts_SelectByPriKeyAndWhere As String = "up_tblDBUserAccounts_SelectByPriKeyAndWhere"
    Public Const k_up_tblDBUserAccounts_selectbywhere As String = "up_tblDBUserAccounts_selectbywhere"

#End Region

#Region "Files Buisness Entities fields constants"

    Public Const k_fld_FilFileID As String = "FileID"
    ''' <summary>
    ''' Same string as k_fld_FTPFTPServerId and k_fld_JBFFTPServerId, so all three constants name
    ''' the same parameter.
    ''' </summary>
    Public Const k_fld_FilFTPServerId As String = "FTPServerId"
    Public Const k_fld_FilGet_Put As String = "Get_Put"
    Public Const k_fld_FilFileName As String = "FileName"

    Public Const k_up_tblFiles_insert As String = "up_tblFiles_insert"
    Public Const k_up_tblFiles_delete As String = "up_tblFiles_delete"
    Public Const k_up_tblFiles_update As String = "up_tblFiles_update"
    Public Const k_up_tblFiles_select As String = "up_tblFiles_select"
    Public Const k_up_tblFiles_SelectByPriKey As String = "up_tblFiles_SelectByPriKey"
    Public Const k_up_tblFiles_selectbywhere As String = "up_tblFiles_selectbywhere"

#End Region

#Region "FTPServers Buisness Entities fields constants"

    ''' <summary>
    ''' The FTP tag comes before the field name, so k_fld_FTPFTPServerId holds FTPServerId, while
    ''' k_fld_FTPServerId, the tag plus ServerId, holds ServerId; the two are easy to swap by
    ''' mistake.
    ''' </summary>
    Public Const k_fld_FTPFTPServerId As String = "FTPServerId"
    Public Const k_fld_FTPAppId As String = "AppId"
    Public Const k_fld_FTPServerId As String = "ServerId"
    Public Const k_fld_FTPFTPHostCommonName As String = "FTPHostCommonName"
    Public Const k_fld_FTPFTPHostFullName As String = "FTPHostFullName"
    Public Const k_fld_FTPFTPHostSuffix As String = "FTPHostSuffix"
    Public Const k_fld_FTPFTPUserName As String = "FTPUserName"
    Public Const k_fld_FTPFTPSecurity_1 As String = "FTPSecurity_1"
    Public Const k_fld_FTPFTPSecurity_2 As String = "FTPSecurity_2"
    Public Const k_fld_FTPFTPSecurity_3 As String = "FTPSecurity_3"
    Public Const k_fld_FTPFTPSecurity_4 As String = "FTPSecurity_4"
    Public Const k_fld_FTPFTPLocationSubDirectory As String = "FTPLocationSubDirectory"

    Public Const k_up_tblFTPServers_insert As String = "up_tblFTPServers_insert"
    Public Const k_up_tblFTPServers_delete As String = "up_tblFTPServers_delete"
    Public Const k_up_tblFTPServers_update As String = "up_tblFTPServers_update"
    Public Const k_up_tblFTPServers_select As String = "up_tblFTPServers_select"
    Public Const k_up_tblFTPServers_SelectByPriKey As String = "up_tblFTPServers_SelectByPriKey"
    Public Const k_up_tblFTPServers_selectbywhere As String = "up_tblFTPServers_selectbywhere"

#End Region

#Region "Jobs Buisness Entities fields constants"

    ''' <summary>
    ''' JobId, ServerId and DatabaseId carry the same strings as the matching constants in the
    ''' DBUserAccounts, JobFiles and UserAccess groups.
    ''' </summary>
    Public Const k_fld_JOBJobId As String = "JobId"
    Public Const k_fld_JOBServerId As String = "ServerId"
    Public Const k_fld_JOBDatabaseId As String = "DatabaseId"
    Public Const k_fld_JOBJobName As String = "JobName"
    Public Const k_fld_JOBStartAtStep As String = "StartAtStep"

    Public Const k_up_tblJobs_insert As String = "up_tblJobs_insert"
    Public Const k_up_tblJobs_delete As String = "up_tblJobs_delete"
    Public Const k_up_tblJobs_update As String = "up_tblJobs_update"
    Public Const k_up_tblJobs_select As String = "up_tblJobs_select"
    Public Const k_up_tblJobs_SelectByPriKey As String = "up_tblJobs_SelectByPriKey"
    Public Const k_up_tblJobs_selectbywhere As String = "up_tblJobs_selectbywhere"

#End Region

#Region "JobFiles Buisness Entities fields constants"

    ''' <summary>
    ''' JobFiles rows are keyed by five integers: job, server, database, file and FTP server, each
    ''' spelled as in its own entity group.
    ''' </summary>
    Public Const k_fld_JBFJobId As String = "JobId"
    Public Const k_fld_JBFServerId As String = "ServerId"
    Public Const k_fld_JBFDatabaseId As String = "DatabaseId"
    Public Const k_fld_JBFFileId As String = "FileId"
    Public Const k_fld_JBFFTPServerId As String = "FTPServerId"

    Public Const k_up_tblJobFiles_insert As String = "up_tblJobFiles_insert"
    Public Const k_up_tblJobFiles_delete As String = "up_tblJobFiles_delete"
    Public Const k_up_tblJobFiles_update As String = "up_tblJobFiles_update"
    Public Const k_up_tblJobFiles_select As String = "up_tblJobFiles_select"
    Public Const k_up_tblJobFiles_SelectByPriKey As String = "up_tblJobFiles_SelectByPriKey"
    Public Const k_up_tblJobFiles_selectbywhere As String = "up_tblJobFiles_selectbywhere"

#End Region

#Region "Servers Buisness Entities fields constants"

    Public Const k_fld_SERServerId As String = "ServerId"
    ''' <summary>
    ''' The constant name drops the word Server, but its value is the full column name ServerName.
    ''' </summary>
    Public Const k_fld_SERName As String = "ServerName"

    Public Const k_up_tblServers_insert As String = "up_tblServers_insert"
    Public Const k_up_tblServers_delete As String = "up_tblServers_delete"
    Public Const k_up_tblServers_update As String = "up_tblServers_update"
    Public Const k_up_tblServers_select As String = "up_tblServers_select"
    Public Const k_up_tblServers_SelectByPriKey As String = "up_tblServers_SelectByPriKey"
    Public Const k_up_tblServers_SelectCombined As String = "up_tblServers_SelectCombined"
    Public Const k_up_tblServers_selectbywhere As String = "up_tblServers_selectbywhere"

#End Region

#Region "Users Buisness Entities fields constants"

    ''' <summary>
    ''' DomainUserId is reused with the same value by the UserAccess and UserAccessFiles groups
    ''' under their own tags.
    ''' </summary>
    Public Const k_fld_USEDomainUserId As String = "DomainUserId"
    Public Const k_fld_USEDomainUserName As String = "DomainUserName"

    Public Const k_up_tblUsers_insert As String = "up_tblUsers_insert"
    Public Const k_up_tblUsers_delete As String = "up_tblUsers_delete"
    Public Const k_up_tblUsers_update As String = "up_tblUsers_update"
    Public Const k_up_tblUsers_select As String = "up_tblUsers_select"
    Public Const k_up_tblUsers_SelectByPriKey As String = "up_tblUsers_SelectByPriKey"
    Public Const k_up_tblUsers_SelectCombined As String = "up_tblUsers_SelectCombined"
    Public Const k_up_tblUsers_selectbywhere As String = "up_tblUsers_selectbywhere"

#End Region

#Region "UserAccess Buisness Entities fields constants"

    Public Const k_fld_USADomainUserId As String = "DomainUserId"
    Public Const k_fld_USADBUserAccountId As String = "DBUserAccountId"
    Public Const k_fld_USAJobId As String = "JobId"
    Public Const k_fld_USAServerId As String = "ServerId"
    Public Const k_fld_USADatabaseId As String = "DatabaseId"
    ''' <summary>
    ''' AccessLevel is the only UserAccess field that is not also a key field of another group.
    ''' </summary>
    Public Const k_fld_USAAccessLevel As String = "AccessLevel"

    Public Const k_up_tblUserAccess_insert As String = "up_tblUserAccess_insert"
    Public Const k_up_tblUserAccess_delete As String = "up_tblUserAccess_delete"
    Public Const k_up_tblUserAccess_update As String = "up_tblUserAccess_update"
    Public Const k_up_tblUserAccess_select As String = "up_tblUserAccess_select"
    Public Const k_up_tblUserAccess_SelectByPriKey As String = "up_tblUserAccess_SelectByPriKey"
    Public Const k_up_tblUserAccess_selectbywhere As String = "up_tblUserAccess_selectbywhere"

#End Region

#Region "UserAccessFiles Buisness Entities fields constants"

    Public Const k_fld_UAFDomainUserId As String = "DomainUserId"
    Public Const k_fld_UAFFileId As String = "FileId"
    Public Const k_fld_UAFFTPServerId As String = "FTPServerId"

    ''' <summary>
    ''' Like DBServers, this group defines insert, delete and select names but no update name.
    ''' </summary>
    Public Const k_up_tblUserAccessFiles_insert As String = "up_tblUserAccessFiles_insert"
    Public Const k_up_tblUserAccessFiles_delete As String = "up_tblUserAccessFiles_delete"
    Public Const k_up_tblUserAccessFiles_select As String = "up_tblUserAccessFiles_select"
    Public Const k_up_tblUserAccessFiles_SelectByPriKey As String = "up_tblUserAccessFiles_SelectByPriKey"
    Public Const k_up_tblUserAccessFiles_selectbywhere As String = "up_tblUserAccessFiles_selectbywhere"

#End Region

#Region "DBUserAccountDisplays Buisness Entities fields constants"

    ''' <summary>
    ''' Display fields repeat the DBUserAccounts columns and add JobName, ServerName and
    ''' DatabaseName next to their keys.
    ''' </summary>
    Public Const k_fld_DUDDBUserAccountID As String = "DBUserAccountID"
    Public Const k_fld_DUDJobId As String = "JobId"
    Public Const k_fld_DUDJobName As String = "JobName"
    Public Const k_fld_DUDServerId As String = "ServerId"
    Public Const k_fld_DUDServerName As String = "ServerName"
    Public Const k_fld_DUDDatabaseId As String = "DatabaseId"
    Public Const k_fld_DUDDatabaseName As String = "DatabaseName"
    Public Const k_fld_DUDDBAccountName As String = "DBAccountName"
    Public Const k_fld_DUDSecurity_1 As String = "Security_1"
    Public Const k_fld_DUDSecurity_2 As String = "Security_2"
    Public Const k_fld_DUDSecurity_3 As String = "Security_3"
    Public Const k_fld_DUDSecurity_4 As String = "Security_4"

    ''' <summary>
    ''' These names carry vw instead of tbl, and only select procedures are defined for this group,
    ''' so it has no write constants.
    ''' </summary>
    Public Const k_up_vwDBUserAccountDisplays_select As String = "up_vwDBUserAccountDisplays_select"
    Public Const k_up_vwDBUserAccountDisplays_SelectByPriKey As String = "up_vwDBUserAccountDisplays_SelectByPriKey"
    Public Const k_up_vwDBUserAccountDisplays_selectbywhere As String = "up_vwDBUserAccountDisplays_selectbywhere"

#End Region

#Region "Date constants"

    ''' <summary>
    ''' A second empty-date marker besides Date.MinValue; DBHelper.ReplaceEmptyDateWithNull turns
    ''' either one into DBNull.Value, so a date equal to this constant is never written as a value.
    ''' </summary>
    Public Const k_Empty_Date As Date = #2/1/0001#

#End Region


End Module
