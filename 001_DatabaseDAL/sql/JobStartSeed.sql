-- Seed data of the Job Start database. Passwords are stored as the program stores them, encrypted
-- by BusAppsClasses.Security.Encyrption (DES): cipher bytes, key, IV and cipher length.
-- The server name is where the SQL Server Agent stand-in listens (stubs/SqlAgent/agent.txt holds
-- its logins and jobs): loader / Load#2024 and reporter / Rep0rt!2024. Account 4 holds a password
-- the server refuses, and account 5 a job the server does not know.

INSERT INTO tblServers (ServerId, ServerName) VALUES (1, '127.0.0.1,14330');

INSERT INTO tblDatabases (DatabaseID, DatabaseName) VALUES (1, 'Sales'), (2, 'Warehouse');

INSERT INTO tblJobs (JobId, ServerId, DatabaseId, JobName, StartAtStep) VALUES
    (1, 1, 1, 'NightlyLoad', 1),
    (2, 1, 1, 'FailingLoad', 1),
    (3, 1, 2, 'LongReport', 1),
    (4, 1, 2, 'RetiredJob', 1);

INSERT INTO tblDBUserAccounts (DBUserAccountID, JobId, ServerId, DatabaseId, DBAccountName, Security_1, Security_2, Security_3, Security_4) VALUES
    (1, 1, 1, 1, 'loader', 0xFD44E40C4B857F1C1F53E1531A6E96B1, 0x7FED1FB50356637A, 0xEAC296A5A2591BAE, 16),
    (2, 2, 1, 1, 'loader', 0x1C55D18A95B98AE8D90EAE75C2EA22D4, 0x698C1E04AD2BEFB4, 0x8719596A69128289, 16),
    (3, 3, 1, 2, 'reporter', 0x1CC49005232AF882C7F66213AEBD12C4, 0xA9A45237F9BC5A0A, 0x36A908FD596E5A2D, 16),
    (4, 1, 1, 1, 'loader', 0x7275212AC1BF67FF0689928C5F9C2EE0, 0x79003CEF2E209B32, 0x8356DC76F10635D7, 16),
    (5, 4, 1, 2, 'reporter', 0xD6756D84D21E8461355D6F78268BEAC6, 0xC2971CC048A68786, 0x3FC688C818D67454, 16);

INSERT INTO tblApplications (AppID, AppName) VALUES (1, 'Job Start');

-- The FTP server of the runs and tests (scripts/services.sh starts it): user ftpuser / ftp#pass1.
INSERT INTO tblFTPServers (FTPServerId, AppId, ServerId, FTPHostCommonName, FTPHostFullName, FTPHostSuffix, FTPUserName,
        FTPSecurity_1, FTPSecurity_2, FTPSecurity_3, FTPSecurity_4, FTPLocationSubDirectory) VALUES
    (1, 1, 1, 'localftp', '127.0.0.1 2121', '', 'ftpuser', 0xEC9FB56C463D84500C53425398FDE93E, 0xD30F439C247AEFD6, 0xD3FC80A420675308, 16, 'transfer');
