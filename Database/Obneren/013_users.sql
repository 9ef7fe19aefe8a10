-- Step 013: the users' programs (roles), their PBX and department permissions and the login flags that 010's
-- UsersEdit (UserRepository, DatabaseUserRepository) reads and writes.

-- The programs (roles) a database user may run.
CREATE TABLE UserAppMap (
    Program nvarchar(100) NOT NULL,
    Username nvarchar(128) NOT NULL
)
GO

-- A user's permission on a PBX (PermissionType 1) or a department (2); RefID -1: all of them.
CREATE TABLE UserRecords (
    Username nvarchar(128) NOT NULL,
    PermissionType int NOT NULL,
    RefID int NOT NULL
)
GO

CREATE TABLE [user] (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    userName nvarchar(128) NOT NULL,
    Blocked bit NOT NULL DEFAULT 0,
    Deleted bit NOT NULL DEFAULT 0
)
GO

-- The logins that have a user in this database (or the user named @LoginName).
CREATE PROCEDURE APS_UM_SELECT_USERS
    @LoginName sysname = NULL
AS
    SELECT sp.name AS login, dp.name AS db_name, dp.principal_id AS db_id, sp.sid AS SID
    FROM sys.database_principals dp
    JOIN sys.server_principals sp ON sp.sid = dp.sid
    WHERE dp.type IN ('S', 'U', 'G') AND (@LoginName IS NULL OR dp.name = @LoginName)
    ORDER BY sp.name
GO

CREATE PROCEDURE spGetUserRecords
    @Username nvarchar(128) = NULL
AS
    SELECT Username, PermissionType, RefID FROM UserRecords
    WHERE @Username IS NULL OR Username = @Username
GO

CREATE PROCEDURE spAddUserRecord
    @Program nvarchar(100),
    @Username nvarchar(128)
AS
BEGIN
    IF NOT EXISTS (SELECT * FROM UserAppMap WHERE Program = @Program AND Username = @Username)
        INSERT INTO UserAppMap (Program, Username) VALUES (@Program, @Username)
    RETURN 0
END
GO

CREATE PROCEDURE spDeleteUserRecord
    @Program nvarchar(100),
    @Username nvarchar(128)
AS
BEGIN
    DELETE FROM UserAppMap WHERE Program = @Program AND Username = @Username
    RETURN 0
END
GO

CREATE PROCEDURE spAddUserRecordRefTypeRefID
    @Username nvarchar(128),
    @PermissionType int,
    @RefID int
AS
BEGIN
    IF NOT EXISTS (SELECT * FROM UserRecords WHERE Username = @Username AND PermissionType = @PermissionType AND RefID = @RefID)
        INSERT INTO UserRecords (Username, PermissionType, RefID) VALUES (@Username, @PermissionType, @RefID)
    RETURN 0
END
GO

-- Removes one permission, or every permission of the type when @RefID is NULL.
CREATE PROCEDURE spDeleteUserRecordRefTypeRefID
    @Username nvarchar(128),
    @PermissionType int,
    @RefID int = NULL
AS
BEGIN
    DELETE FROM UserRecords WHERE Username = @Username AND PermissionType = @PermissionType AND (@RefID IS NULL OR RefID = @RefID)
    RETURN 0
END
GO
