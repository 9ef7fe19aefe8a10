-- Step 014: the database's named values (010's PlaneDataAccess: the date of the last backup that DatabaseBackup
-- keeps under LastBackupDate, and the variables that VariablesEdit lists, adds, edits and deletes).

CREATE TABLE DbProperties (
    Name nvarchar(100) NOT NULL PRIMARY KEY,
    Value nvarchar(4000) NULL,
    Description nvarchar(255) NULL
)
GO

-- The value named @AccountName in @LoginName (NULL when there is none).
CREATE PROCEDURE User_GetLoginName
    @AccountName nvarchar(100),
    @LoginName nvarchar(4000) = NULL OUTPUT
AS
    SET @LoginName = NULL
    SELECT @LoginName = Value FROM DbProperties WHERE Name = @AccountName
    RETURN 0
GO

-- Sets the value named @AccountName to @LoginName, adding it when it is not there.
CREATE PROCEDURE User_SetLoginName
    @AccountName nvarchar(100),
    @LoginName nvarchar(4000)
AS
BEGIN
    UPDATE DbProperties SET Value = @LoginName WHERE Name = @AccountName
    IF @@ROWCOUNT = 0
        INSERT INTO DbProperties (Name, Value) VALUES (@AccountName, @LoginName)
    RETURN 0
END
GO

-- Every named value.
CREATE PROCEDURE User_GetPropertyNames
AS
    SELECT Name, Value, Description FROM DbProperties ORDER BY Name
GO

-- Deletes the value named @AccountName.
CREATE PROCEDURE User_Delete
    @AccountName nvarchar(100)
AS
    DELETE FROM DbProperties WHERE Name = @AccountName
    RETURN 0
GO
