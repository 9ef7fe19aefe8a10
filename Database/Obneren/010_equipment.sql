-- Step 010: the equipment the admin applets (010_tsAdmApplets) edit: nodes and their PBXs (tables of step 002), the
-- numbering plans (DN ranges) of a PBX and its routes, with the procedures 010's NodeRepository, PbxRepository,
-- DnRangeRepository and RouteRepository call. Each procedure that changes rows returns their count (or the new ID).

ALTER TABLE PBX ADD Description nvarchar(255) NULL
GO

-- The nodes with the number of PBXs in each, or the node with @id.
CREATE PROCEDURE tsp_NodeGetAll
    @id int = NULL
AS
    SELECT n.ID, n.Name, n.Description, (SELECT COUNT(*) FROM PBX p WHERE p.NodeID = n.ID) AS EquipmentCount
    FROM Nodes n
    WHERE @id IS NULL OR n.ID = @id
    ORDER BY n.Name
GO

-- A parameter left NULL keeps its column.
CREATE PROCEDURE tsp_NodeUpdate
    @id int,
    @name nvarchar(100) = NULL,
    @description nvarchar(255) = NULL
AS
    UPDATE Nodes SET Name = ISNULL(@name, Name), Description = ISNULL(@description, Description) WHERE ID = @id
    RETURN @@ROWCOUNT
GO

CREATE PROCEDURE tsp_NodeAdd
    @name nvarchar(100),
    @description nvarchar(255) = NULL
AS
    INSERT INTO Nodes (Name, Description) VALUES (@name, @description)
    RETURN SCOPE_IDENTITY()
GO

-- A node goes with its PBXs.
CREATE PROCEDURE tsp_NodeDelete
    @id int
AS
BEGIN
    DECLARE @count int
    DELETE FROM Nodes WHERE ID = @id
    SET @count = @@ROWCOUNT
    DELETE FROM PBX WHERE NodeID = @id
    RETURN @count
END
GO

CREATE PROCEDURE tsp_PbxGetByNode
    @NodeID int
AS
    SELECT * FROM PBX WHERE NodeID = @NodeID ORDER BY Name
GO

CREATE PROCEDURE tsp_PbxGet
    @ID int
AS
    SELECT * FROM PBX WHERE ID = @ID
GO

CREATE PROCEDURE tsp_PbxAdd
    @NodeID int,
    @Name nvarchar(100)
AS
    INSERT INTO PBX (NodeID, Name) VALUES (@NodeID, @Name)
    RETURN SCOPE_IDENTITY()
GO

-- Writes every property of the PBX @ID.
CREATE PROCEDURE tsp_PbxUpdate
    @ID int,
    @Name nvarchar(100),
    @PBXType nvarchar(100) = NULL,
    @LongDistanceCode nvarchar(10) = NULL,
    @InternationalCode nvarchar(10) = NULL,
    @RegionalCode nvarchar(10) = NULL,
    @InternalTarifID int = 0,
    @Contact nvarchar(100) = NULL,
    @Address nvarchar(255) = NULL,
    @Telephone nvarchar(50) = NULL,
    @Email nvarchar(100) = NULL,
    @CountryCode nvarchar(10) = NULL,
    @Description nvarchar(255) = NULL,
    @CompleteToE164 bit = 0,
    @AutoCreateAbonents bit = 0,
    @AutoPlaneID int = NULL
AS
    UPDATE PBX SET Name = @Name, PBXType = @PBXType, LongDistanceCode = @LongDistanceCode,
           InternationalCode = @InternationalCode, RegionalCode = @RegionalCode, InternalTarifID = @InternalTarifID,
           Contact = @Contact, Address = @Address, Telephone = @Telephone, Email = @Email, CountryCode = @CountryCode,
           Description = @Description, CompleteToE164 = @CompleteToE164, AutoCreateAbonents = @AutoCreateAbonents,
           AutoPlaneID = @AutoPlaneID
    WHERE ID = @ID
    RETURN @@ROWCOUNT
GO

CREATE PROCEDURE tsp_PbxUpdateName
    @ID int,
    @Name nvarchar(100)
AS
    UPDATE PBX SET Name = @Name WHERE ID = @ID
    RETURN @@ROWCOUNT
GO

-- A PBX goes with its numbering plan and routes.
CREATE PROCEDURE tsp_PbxDelete
    @ID int
AS
BEGIN
    DECLARE @count int
    DELETE FROM PBX WHERE ID = @ID
    SET @count = @@ROWCOUNT
    DELETE FROM DNRanges WHERE PBXID = @ID
    DELETE FROM Routes WHERE PBXID = @ID
    RETURN @count
END
GO

-- A PBX's ranges of numbers; Type 0 is a range of directory numbers (FromDN/ToDN hold them as numbers), 1 of IP
-- addresses, 2 anything else (FromStr/ToStr as typed).
CREATE TABLE DNRanges (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    PBXID int NOT NULL,
    Name nvarchar(100) NULL,
    Type int NOT NULL DEFAULT 0,
    FromStr nvarchar(50) NULL,
    ToStr nvarchar(50) NULL,
    FromDN bigint NULL,
    ToDN bigint NULL
)
GO

-- The ranges of PBX @pbxid, or the range @id.
CREATE PROCEDURE edrList
    @pbxid int = NULL,
    @id int = NULL
AS
    SELECT ID, PBXID, Name, Type, FromStr, ToStr, FromDN, ToDN
    FROM DNRanges
    WHERE (@pbxid IS NULL OR PBXID = @pbxid) AND (@id IS NULL OR ID = @id)
    ORDER BY FromStr
GO

CREATE PROCEDURE edrInsert
    @pbxid int,
    @name nvarchar(100),
    @type int,
    @fstr nvarchar(50),
    @tstr nvarchar(50)
AS
    INSERT INTO DNRanges (PBXID, Name, Type, FromStr, ToStr, FromDN, ToDN)
    VALUES (@pbxid, @name, @type, @fstr, @tstr,
            CASE WHEN @type = 0 THEN CAST(@fstr AS bigint) END, CASE WHEN @type = 0 THEN CAST(@tstr AS bigint) END)
    RETURN SCOPE_IDENTITY()
GO

CREATE PROCEDURE edrUpdate
    @id int,
    @name nvarchar(100),
    @type int,
    @fstr nvarchar(50),
    @tstr nvarchar(50)
AS
    UPDATE DNRanges SET Name = @name, Type = @type, FromStr = @fstr, ToStr = @tstr,
           FromDN = CASE WHEN @type = 0 THEN CAST(@fstr AS bigint) END, ToDN = CASE WHEN @type = 0 THEN CAST(@tstr AS bigint) END
    WHERE ID = @id
    RETURN @@ROWCOUNT
GO

CREATE PROCEDURE edrDelete
    @id int
AS
    DELETE FROM DNRanges WHERE ID = @id
    RETURN @@ROWCOUNT
GO

-- The routes of a PBX: RouteNumber -1 is the PBX's own (local) group, -2 a terminal (Gateway set) or SIP
-- registration (no Gateway); else a route by number on Trunk (-1: any trunk). ParentID puts a route under another.
CREATE TABLE Routes (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ParentID int NULL,
    PBXID int NOT NULL,
    Name nvarchar(100) NULL,
    RouteNumber int NOT NULL DEFAULT 0,
    Trunk int NOT NULL DEFAULT -1,
    Gateway nvarchar(100) NULL,
    AccessCode nvarchar(50) NULL,
    ProviderID int NOT NULL DEFAULT 0,
    ProviderID2 int NOT NULL DEFAULT 0,
    AbonentID int NOT NULL DEFAULT 0,
    HardwareID nvarchar(100) NULL,
    CreditType int NOT NULL DEFAULT 0,
    Credit money NULL,
    Debit money NULL,
    LastRestrictDate datetime NULL,
    RestrictStatus int NOT NULL DEFAULT 0,
    IsRemoteCabinet bit NOT NULL DEFAULT 0,
    RemoteCode nvarchar(50) NULL
)
GO

-- The routes of PBX @pbxid, or the route @id.
CREATE PROCEDURE tsp_RouteTreeGetItems
    @pbxid int = NULL,
    @id int = NULL
AS
    SELECT * FROM Routes
    WHERE (@pbxid IS NULL OR PBXID = @pbxid) AND (@id IS NULL OR ID = @id)
    ORDER BY RouteNumber, Trunk
GO

-- The routes under route @id, or the top routes of PBX @pbxid: the terminals and SIP registrations with
-- @noGroups = 1, the other routes with @noGroups = 0.
CREATE PROCEDURE tsp_RouteGetActive
    @id int = NULL,
    @pbxid int = NULL,
    @noGroups bit = 0
AS
    SELECT * FROM Routes
    WHERE (@id IS NOT NULL AND ParentID = @id)
       OR (@id IS NULL AND PBXID = @pbxid AND ParentID IS NULL
           AND ((@noGroups = 1 AND RouteNumber = -2) OR (@noGroups = 0 AND RouteNumber <> -2)))
    ORDER BY RouteNumber, Trunk
GO

-- Writes the settings of route @id (made by tsp_RouteAddNumber/tsp_RouteAddGateway); returns @id.
CREATE PROCEDURE tsp_RouteAdd
    @id int,
    @name nvarchar(100) = NULL,
    @code nvarchar(50) = NULL,
    @providerid int = 0,
    @abonentid int = 0,
    @hardwareID nvarchar(100) = NULL,
    @creditType int = 0,
    @credit money = NULL,
    @isRemoteCabinet bit = 0,
    @remoteCode nvarchar(50) = NULL,
    @providerId2 int = 0
AS
    UPDATE Routes SET Name = @name, AccessCode = @code, ProviderID = ISNULL(@providerid, 0), AbonentID = ISNULL(@abonentid, 0),
           HardwareID = @hardwareID, CreditType = ISNULL(@creditType, 0), Credit = @credit,
           IsRemoteCabinet = ISNULL(@isRemoteCabinet, 0), RemoteCode = @remoteCode, ProviderID2 = ISNULL(@providerId2, 0)
    WHERE ID = @id
    RETURN @id
GO

-- Renames a route (@name) or sets its trunk (@line) or number (@innLine).
CREATE PROCEDURE tsp_RouteUpdateField
    @id int,
    @name nvarchar(100) = NULL,
    @line int = NULL,
    @innLine int = NULL
AS
    UPDATE Routes SET Name = ISNULL(@name, Name), Trunk = ISNULL(@line, Trunk), RouteNumber = ISNULL(@innLine, RouteNumber)
    WHERE ID = @id
    RETURN @@ROWCOUNT
GO

CREATE PROCEDURE tsp_RouteDelete
    @id int
AS
BEGIN
    DECLARE @count int
    DELETE FROM Routes WHERE ID = @id
    SET @count = @@ROWCOUNT
    DELETE FROM Routes WHERE ParentID = @id
    RETURN @count
END
GO

-- The ID of PBX @PBXID's route with number @RouteNumber on trunk @Trunk, added when there is none.
CREATE PROCEDURE tsp_RouteAddNumber
    @PBXID int,
    @RouteNumber int,
    @Trunk int
AS
BEGIN
    DECLARE @id int
    SELECT @id = ID FROM Routes WHERE PBXID = @PBXID AND RouteNumber = @RouteNumber AND Trunk = @Trunk
    IF @id IS NULL
    BEGIN
        INSERT INTO Routes (PBXID, RouteNumber, Trunk) VALUES (@PBXID, @RouteNumber, @Trunk)
        SET @id = SCOPE_IDENTITY()
    END
    RETURN @id
END
GO

-- The ID of PBX @PBXID's terminal route to gateway @Gateway, added when there is none.
CREATE PROCEDURE tsp_RouteAddGateway
    @PBXID int,
    @Gateway nvarchar(100)
AS
BEGIN
    DECLARE @id int
    SELECT @id = ID FROM Routes WHERE PBXID = @PBXID AND RouteNumber = -2 AND Gateway = @Gateway
    IF @id IS NULL
    BEGIN
        INSERT INTO Routes (PBXID, RouteNumber, Trunk, Gateway) VALUES (@PBXID, -2, -1, @Gateway)
        SET @id = SCOPE_IDENTITY()
    END
    RETURN @id
END
GO
