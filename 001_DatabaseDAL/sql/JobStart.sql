-- The Job Start database on MariaDB, standing in for its SQL Server database: the tables and one
-- routine for each stored procedure name the data layer calls. Writes are FUNCTIONs returning INT
-- (0 success, non-zero failure, -100 while the row is still in use), because MySqlConnector calls
-- a stored-procedure command that holds a ReturnValue parameter as a function. Reads are
-- PROCEDUREs whose result columns follow the ordinals the readers use. IDs are given by the
-- caller, not generated. Loading this file again starts from empty tables.

DROP TABLE IF EXISTS tblJobFiles, tblFTPServers, tblDBUserAccounts, tblJobs, tblDatabases, tblServers, tblApplications;

CREATE TABLE tblApplications (
    AppID INT NOT NULL PRIMARY KEY,
    AppName VARCHAR(100) NOT NULL
);

CREATE TABLE tblServers (
    ServerId INT NOT NULL PRIMARY KEY,
    ServerName VARCHAR(100) NOT NULL
);

CREATE TABLE tblDatabases (
    DatabaseID INT NOT NULL PRIMARY KEY,
    DatabaseName VARCHAR(100) NOT NULL
);

CREATE TABLE tblJobs (
    JobId INT NOT NULL PRIMARY KEY,
    ServerId INT NOT NULL,
    DatabaseId INT NOT NULL,
    JobName VARCHAR(128) NOT NULL,
    StartAtStep INT NOT NULL DEFAULT 1
);

CREATE TABLE tblDBUserAccounts (
    DBUserAccountID INT NOT NULL,
    JobId INT NOT NULL,
    ServerId INT NOT NULL,
    DatabaseId INT NOT NULL,
    DBAccountName VARCHAR(128) NOT NULL,
    Security_1 VARBINARY(256),
    Security_2 VARBINARY(64),
    Security_3 VARBINARY(64),
    Security_4 INT NOT NULL DEFAULT 0,
    PRIMARY KEY (DBUserAccountID, JobId, ServerId, DatabaseId)
);

CREATE TABLE tblFTPServers (
    FTPServerId INT NOT NULL PRIMARY KEY,
    AppId INT NOT NULL,
    ServerId INT NOT NULL,
    FTPHostCommonName VARCHAR(100) NOT NULL DEFAULT '',
    FTPHostFullName VARCHAR(255) NOT NULL DEFAULT '',
    FTPHostSuffix VARCHAR(100) NOT NULL DEFAULT '',
    FTPUserName VARCHAR(100) NOT NULL DEFAULT '',
    FTPSecurity_1 VARBINARY(256),
    FTPSecurity_2 VARBINARY(64),
    FTPSecurity_3 VARBINARY(64),
    FTPSecurity_4 INT NOT NULL DEFAULT 0,
    FTPLocationSubDirectory VARCHAR(255) NOT NULL DEFAULT ''
);

CREATE TABLE tblJobFiles (
    JobId INT NOT NULL,
    ServerId INT NOT NULL,
    DatabaseId INT NOT NULL,
    FileId INT NOT NULL,
    FTPServerId INT NOT NULL,
    PRIMARY KEY (JobId, ServerId, DatabaseId, FileId, FTPServerId)
);

DELIMITER //

-- Applications

CREATE OR REPLACE FUNCTION up_tblApplications_insert(AppID INT, AppName VARCHAR(100)) RETURNS INT MODIFIES SQL DATA
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION RETURN 1;
    INSERT INTO tblApplications (AppID, AppName) VALUES (AppID, AppName);
    RETURN 0;
END //

CREATE OR REPLACE FUNCTION up_tblApplications_update(AppID INT, AppName VARCHAR(100)) RETURNS INT MODIFIES SQL DATA
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION RETURN 1;
    IF NOT EXISTS (SELECT 1 FROM tblApplications a WHERE a.AppID = AppID) THEN RETURN 1; END IF;
    UPDATE tblApplications a SET a.AppName = AppName WHERE a.AppID = AppID;
    RETURN 0;
END //

CREATE OR REPLACE FUNCTION up_tblApplications_delete(AppID INT) RETURNS INT MODIFIES SQL DATA
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION RETURN 1;
    IF EXISTS (SELECT 1 FROM tblFTPServers f WHERE f.AppId = AppID) THEN RETURN -100; END IF;
    IF NOT EXISTS (SELECT 1 FROM tblApplications a WHERE a.AppID = AppID) THEN RETURN 1; END IF;
    DELETE a FROM tblApplications a WHERE a.AppID = AppID;
    RETURN 0;
END //

CREATE OR REPLACE PROCEDURE up_tblApplications_select()
    SELECT a.AppID, a.AppName FROM tblApplications a ORDER BY a.AppID //

CREATE OR REPLACE PROCEDURE up_tblApplications_selectbyPriKey(AppID INT)
    SELECT a.AppID, a.AppName FROM tblApplications a WHERE a.AppID = AppID //

CREATE OR REPLACE PROCEDURE up_tblApplications_SelectCombined()
    SELECT a.AppID, a.AppName, CONCAT(a.AppID, ' - ', a.AppName) AS Combined FROM tblApplications a ORDER BY a.AppID //

-- DB user accounts

CREATE OR REPLACE FUNCTION up_tblDBUserAccounts_insert(DBUserAccountID INT, JobId INT, ServerId INT, DatabaseId INT, DBAccountName VARCHAR(128),
        Security_1 VARBINARY(256), Security_2 VARBINARY(64), Security_3 VARBINARY(64), Security_4 INT) RETURNS INT MODIFIES SQL DATA
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION RETURN 1;
    INSERT INTO tblDBUserAccounts (DBUserAccountID, JobId, ServerId, DatabaseId, DBAccountName, Security_1, Security_2, Security_3, Security_4)
        VALUES (DBUserAccountID, JobId, ServerId, DatabaseId, DBAccountName, Security_1, Security_2, Security_3, Security_4);
    RETURN 0;
END //

CREATE OR REPLACE FUNCTION up_tblDBUserAccounts_update(DBUserAccountID INT, JobId INT, ServerId INT, DatabaseId INT, DBAccountName VARCHAR(128),
        Security_1 VARBINARY(256), Security_2 VARBINARY(64), Security_3 VARBINARY(64), Security_4 INT) RETURNS INT MODIFIES SQL DATA
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION RETURN 1;
    IF NOT EXISTS (SELECT 1 FROM tblDBUserAccounts u WHERE u.DBUserAccountID = DBUserAccountID AND u.JobId = JobId
                   AND u.ServerId = ServerId AND u.DatabaseId = DatabaseId) THEN RETURN 1; END IF;
    UPDATE tblDBUserAccounts u SET u.DBAccountName = DBAccountName, u.Security_1 = Security_1, u.Security_2 = Security_2,
            u.Security_3 = Security_3, u.Security_4 = Security_4
        WHERE u.DBUserAccountID = DBUserAccountID AND u.JobId = JobId AND u.ServerId = ServerId AND u.DatabaseId = DatabaseId;
    RETURN 0;
END //

CREATE OR REPLACE FUNCTION up_tblDBUserAccounts_delete(DBUserAccountID INT, JobId INT, ServerId INT, DatabaseId INT) RETURNS INT MODIFIES SQL DATA
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION RETURN 1;
    IF NOT EXISTS (SELECT 1 FROM tblDBUserAccounts u WHERE u.DBUserAccountID = DBUserAccountID AND u.JobId = JobId
                   AND u.ServerId = ServerId AND u.DatabaseId = DatabaseId) THEN RETURN 1; END IF;
    DELETE u FROM tblDBUserAccounts u
        WHERE u.DBUserAccountID = DBUserAccountID AND u.JobId = JobId AND u.ServerId = ServerId AND u.DatabaseId = DatabaseId;
    RETURN 0;
END //

CREATE OR REPLACE PROCEDURE up_tblDBUserAccounts_select()
    SELECT u.DBUserAccountID, u.JobId, u.ServerId, u.DatabaseId, u.DBAccountName, u.Security_1, u.Security_2, u.Security_3, u.Security_4
        FROM tblDBUserAccounts u ORDER BY u.DBUserAccountID, u.JobId //

CREATE OR REPLACE PROCEDURE up_tblDBUserAccounts_SelectByPriKey(DBUserAccountID INT, JobId INT, ServerId INT, DatabaseId INT)
    SELECT u.DBUserAccountID, u.JobId, u.ServerId, u.DatabaseId, u.DBAccountName, u.Security_1, u.Security_2, u.Security_3, u.Security_4
        FROM tblDBUserAccounts u
        WHERE u.DBUserAccountID = DBUserAccountID AND u.JobId = JobId AND u.ServerId = ServerId AND u.DatabaseId = DatabaseId //

-- WhereClause is the caller's WHERE text over the table's columns, applied here as given.
CREATE OR REPLACE PROCEDURE up_tblDBUserAccounts_SelectByPriKeyAndWhere(WhereClause TEXT)
BEGIN
    SET @up_DBUserAccounts_sql = CONCAT('SELECT DBUserAccountID, JobId, ServerId, DatabaseId, DBAccountName, Security_1, Security_2, ',
        'Security_3, Security_4 FROM tblDBUserAccounts WHERE ', WhereClause, ' ORDER BY DBUserAccountID, JobId');
    PREPARE up_DBUserAccounts_stmt FROM @up_DBUserAccounts_sql;
    EXECUTE up_DBUserAccounts_stmt;
    DEALLOCATE PREPARE up_DBUserAccounts_stmt;
END //

CREATE OR REPLACE PROCEDURE up_vwDBUserAccountDisplays_select()
    SELECT u.DBUserAccountID, u.JobId, j.JobName, u.ServerId, s.ServerName, u.DatabaseId, d.DatabaseName, u.DBAccountName,
           u.Security_1, u.Security_2, u.Security_3, u.Security_4
        FROM tblDBUserAccounts u
        JOIN tblJobs j ON j.JobId = u.JobId
        JOIN tblServers s ON s.ServerId = u.ServerId
        JOIN tblDatabases d ON d.DatabaseID = u.DatabaseId
        ORDER BY u.DBUserAccountID, u.JobId //

-- FTP servers

CREATE OR REPLACE FUNCTION up_tblFTPServers_insert(FTPServerId INT, AppId INT, ServerId INT, FTPHostCommonName VARCHAR(100),
        FTPHostFullName VARCHAR(255), FTPHostSuffix VARCHAR(100), FTPUserName VARCHAR(100), FTPSecurity_1 VARBINARY(256),
        FTPSecurity_2 VARBINARY(64), FTPSecurity_3 VARBINARY(64), FTPSecurity_4 INT, FTPLocationSubDirectory VARCHAR(255)) RETURNS INT MODIFIES SQL DATA
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION RETURN 1;
    INSERT INTO tblFTPServers (FTPServerId, AppId, ServerId, FTPHostCommonName, FTPHostFullName, FTPHostSuffix, FTPUserName,
            FTPSecurity_1, FTPSecurity_2, FTPSecurity_3, FTPSecurity_4, FTPLocationSubDirectory)
        VALUES (FTPServerId, AppId, ServerId, FTPHostCommonName, FTPHostFullName, FTPHostSuffix, FTPUserName,
            FTPSecurity_1, FTPSecurity_2, FTPSecurity_3, FTPSecurity_4, FTPLocationSubDirectory);
    RETURN 0;
END //

CREATE OR REPLACE FUNCTION up_tblFTPServers_update(FTPServerId INT, AppId INT, ServerId INT, FTPHostCommonName VARCHAR(100),
        FTPHostFullName VARCHAR(255), FTPHostSuffix VARCHAR(100), FTPUserName VARCHAR(100), FTPSecurity_1 VARBINARY(256),
        FTPSecurity_2 VARBINARY(64), FTPSecurity_3 VARBINARY(64), FTPSecurity_4 INT, FTPLocationSubDirectory VARCHAR(255)) RETURNS INT MODIFIES SQL DATA
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION RETURN 1;
    IF NOT EXISTS (SELECT 1 FROM tblFTPServers f WHERE f.FTPServerId = FTPServerId) THEN RETURN 1; END IF;
    UPDATE tblFTPServers f SET f.AppId = AppId, f.ServerId = ServerId, f.FTPHostCommonName = FTPHostCommonName,
            f.FTPHostFullName = FTPHostFullName, f.FTPHostSuffix = FTPHostSuffix, f.FTPUserName = FTPUserName,
            f.FTPSecurity_1 = FTPSecurity_1, f.FTPSecurity_2 = FTPSecurity_2, f.FTPSecurity_3 = FTPSecurity_3,
            f.FTPSecurity_4 = FTPSecurity_4, f.FTPLocationSubDirectory = FTPLocationSubDirectory
        WHERE f.FTPServerId = FTPServerId;
    RETURN 0;
END //

CREATE OR REPLACE FUNCTION up_tblFTPServers_delete(FTPServerId INT) RETURNS INT MODIFIES SQL DATA
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION RETURN 1;
    IF EXISTS (SELECT 1 FROM tblJobFiles jf WHERE jf.FTPServerId = FTPServerId) THEN RETURN -100; END IF;
    IF NOT EXISTS (SELECT 1 FROM tblFTPServers f WHERE f.FTPServerId = FTPServerId) THEN RETURN 1; END IF;
    DELETE f FROM tblFTPServers f WHERE f.FTPServerId = FTPServerId;
    RETURN 0;
END //

CREATE OR REPLACE PROCEDURE up_tblFTPServers_select()
    SELECT f.FTPServerId, f.AppId, f.ServerId, f.FTPHostCommonName, f.FTPHostFullName, f.FTPHostSuffix, f.FTPUserName,
           f.FTPSecurity_1, f.FTPSecurity_2, f.FTPSecurity_3, f.FTPSecurity_4, f.FTPLocationSubDirectory
        FROM tblFTPServers f ORDER BY f.FTPServerId //

CREATE OR REPLACE PROCEDURE up_tblFTPServers_SelectByPriKey(FTPServerId INT)
    SELECT f.FTPServerId, f.AppId, f.ServerId, f.FTPHostCommonName, f.FTPHostFullName, f.FTPHostSuffix, f.FTPUserName,
           f.FTPSecurity_1, f.FTPSecurity_2, f.FTPSecurity_3, f.FTPSecurity_4, f.FTPLocationSubDirectory
        FROM tblFTPServers f WHERE f.FTPServerId = FTPServerId //

-- Job files (FileId is read back as text: JobFileList.PopulateRow reads it with GetString)

CREATE OR REPLACE FUNCTION up_tblJobFiles_insert(JobId INT, ServerId INT, DatabaseId INT, FileId INT, FTPServerId INT) RETURNS INT MODIFIES SQL DATA
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION RETURN 1;
    INSERT INTO tblJobFiles (JobId, ServerId, DatabaseId, FileId, FTPServerId) VALUES (JobId, ServerId, DatabaseId, FileId, FTPServerId);
    RETURN 0;
END //

-- Every column is part of the key, so an update can only confirm that the row is there.
CREATE OR REPLACE FUNCTION up_tblJobFiles_update(JobId INT, ServerId INT, DatabaseId INT, FileId INT, FTPServerId INT) RETURNS INT READS SQL DATA
BEGIN
    IF NOT EXISTS (SELECT 1 FROM tblJobFiles jf WHERE jf.JobId = JobId AND jf.ServerId = ServerId AND jf.DatabaseId = DatabaseId
                   AND jf.FileId = FileId AND jf.FTPServerId = FTPServerId) THEN RETURN 1; END IF;
    RETURN 0;
END //

CREATE OR REPLACE FUNCTION up_tblJobFiles_delete(JobId INT, ServerId INT, DatabaseId INT, FileId INT, FTPServerId INT) RETURNS INT MODIFIES SQL DATA
BEGIN
    DECLARE EXIT HANDLER FOR SQLEXCEPTION RETURN 1;
    IF NOT EXISTS (SELECT 1 FROM tblJobFiles jf WHERE jf.JobId = JobId AND jf.ServerId = ServerId AND jf.DatabaseId = DatabaseId
                   AND jf.FileId = FileId AND jf.FTPServerId = FTPServerId) THEN RETURN 1; END IF;
    DELETE jf FROM tblJobFiles jf WHERE jf.JobId = JobId AND jf.ServerId = ServerId AND jf.DatabaseId = DatabaseId
        AND jf.FileId = FileId AND jf.FTPServerId = FTPServerId;
    RETURN 0;
END //

CREATE OR REPLACE PROCEDURE up_tblJobFiles_select()
    SELECT jf.JobId, jf.ServerId, jf.DatabaseId, CAST(jf.FileId AS CHAR) AS FileId, jf.FTPServerId
        FROM tblJobFiles jf ORDER BY jf.JobId, jf.FileId //

CREATE OR REPLACE PROCEDURE up_tblJobFiles_SelectByPriKey(JobId INT, ServerId INT, DatabaseId INT, FileId INT, FTPServerId INT)
    SELECT jf.JobId, jf.ServerId, jf.DatabaseId, CAST(jf.FileId AS CHAR) AS FileId, jf.FTPServerId
        FROM tblJobFiles jf WHERE jf.JobId = JobId AND jf.ServerId = ServerId AND jf.DatabaseId = DatabaseId
        AND jf.FileId = FileId AND jf.FTPServerId = FTPServerId //

DELIMITER ;
