-- Step 011: the providers (operators) and their zones, with the procedures 010's ProviderRepository and
-- ZoneRepository call. Each procedure that changes rows returns their count (or the new ID).

CREATE TABLE Providers (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Name nvarchar(100) NOT NULL,
    Description nvarchar(255) NULL
)
GO

-- A provider's zones: TypeID is the zone's class, ZoneType its kind.
CREATE TABLE Zones (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ProviderID int NOT NULL,
    Name nvarchar(100) NOT NULL,
    TarifID int NOT NULL DEFAULT 0,
    TypeID int NOT NULL DEFAULT 0,
    ZoneType int NOT NULL DEFAULT 0
)
GO

-- The providers, or the provider @ID.
CREATE PROCEDURE ProvidersListSmall
    @ID int = NULL
AS
    SELECT ID, Name, Description FROM Providers WHERE @ID IS NULL OR ID = @ID ORDER BY Name
GO

CREATE PROCEDURE ProvidersList
AS
    SELECT ID, Name, Description FROM Providers ORDER BY Name
GO

-- A parameter left NULL keeps its column.
CREATE PROCEDURE ProvidersUpdate
    @ID int,
    @Name nvarchar(100) = NULL,
    @Description nvarchar(255) = NULL
AS
    UPDATE Providers SET Name = ISNULL(@Name, Name), Description = ISNULL(@Description, Description) WHERE ID = @ID
    RETURN @@ROWCOUNT
GO

CREATE PROCEDURE ProvidersAdd
    @Name nvarchar(100),
    @Description nvarchar(255) = NULL
AS
    INSERT INTO Providers (Name, Description) VALUES (@Name, @Description)
    RETURN SCOPE_IDENTITY()
GO

-- A provider goes with its zones.
CREATE PROCEDURE ProvidersDelete
    @ID int
AS
BEGIN
    DECLARE @count int
    DELETE FROM Providers WHERE ID = @ID
    SET @count = @@ROWCOUNT
    DELETE FROM Zones WHERE ProviderID = @ID
    RETURN @count
END
GO

-- A copy of provider @ID named @Name, with copies of its zones; returns the copy's ID.
CREATE PROCEDURE ProvidersCopy
    @ID int,
    @Name nvarchar(100)
AS
BEGIN
    DECLARE @newid int
    INSERT INTO Providers (Name, Description) SELECT @Name, Description FROM Providers WHERE ID = @ID
    IF @@ROWCOUNT = 0 RETURN 0
    SET @newid = SCOPE_IDENTITY()
    INSERT INTO Zones (ProviderID, Name, TarifID, TypeID, ZoneType)
    SELECT @newid, Name, TarifID, TypeID, ZoneType FROM Zones WHERE ProviderID = @ID
    RETURN @newid
END
GO

-- The zones of provider @PlaneID.
CREATE PROCEDURE Zones_GetPlaneZones
    @PlaneID int
AS
    SELECT ID, ProviderID, Name, TarifID, TypeID, ZoneType FROM Zones WHERE ProviderID = @PlaneID ORDER BY Name
GO

CREATE PROCEDURE Zones_New
    @ZoneName nvarchar(100),
    @PlaneID int,
    @ZoneType int = 0,
    @ZoneClass int = 0
AS
    INSERT INTO Zones (ProviderID, Name, TypeID, ZoneType) VALUES (@PlaneID, @ZoneName, @ZoneClass, @ZoneType)
    RETURN SCOPE_IDENTITY()
GO
