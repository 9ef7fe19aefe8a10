-- Step 012: the currency procedures the admin applets' currency page (010 CurrencyEdit, CurrencyNameRepository,
-- CurrencyRateRepository) calls on 003's CurrencyNames/CurrencyRates, and the tariffs with the procedures of 010's
-- TarifRepository (the tariff list of PBXEdit and TarifsEdit). Each procedure's result is its return value.

-- The currencies, or the one with @ID, with the latest rate of each.
CREATE PROCEDURE currency_select
    @ID int = NULL
AS
    SELECT c.ID, c.Name, c.Code, c.Description,
           (SELECT TOP 1 r.Rate FROM CurrencyRates r WHERE r.CurrencyID = c.ID ORDER BY r.RateDate DESC, r.ID DESC) AS CurrentRate
    FROM CurrencyNames c
    WHERE @ID IS NULL OR c.ID = @ID
    ORDER BY c.Name
GO

-- The ID of the main currency (0 when none is marked), as a one-row result.
CREATE PROCEDURE currency_clean
AS
    SELECT ISNULL((SELECT TOP 1 ID FROM CurrencyNames WHERE IsMain = 1), 0)
GO

-- Makes the currency @ID the main one.
CREATE PROCEDURE currency_delete_datas
    @ID int
AS
BEGIN
    UPDATE CurrencyNames SET IsMain = 0 WHERE ID <> @ID AND IsMain = 1
    UPDATE CurrencyNames SET IsMain = 1 WHERE ID = @ID
    RETURN @@ROWCOUNT
END
GO

CREATE PROCEDURE currency_insert
    @Name varchar(10),
    @Description nvarchar(100) = NULL,
    @Code varchar(10) = NULL
AS
BEGIN
    INSERT INTO CurrencyNames (Name, Description, Code) VALUES (@Name, @Description, @Code)
    RETURN SCOPE_IDENTITY()
END
GO

CREATE PROCEDURE currency_update
    @ID int,
    @Name varchar(10),
    @Description nvarchar(100) = NULL,
    @Code varchar(10) = NULL
AS
BEGIN
    UPDATE CurrencyNames SET Name = @Name, Description = @Description, Code = @Code WHERE ID = @ID
    RETURN @@ROWCOUNT
END
GO

CREATE PROCEDURE currency_delete
    @ID int
AS
BEGIN
    DELETE FROM CurrencyRates WHERE CurrencyID = @ID
    DELETE FROM CurrencyNames WHERE ID = @ID
    RETURN @@ROWCOUNT
END
GO

CREATE PROCEDURE CurrencyRates_Insert
    @CurrencyID int,
    @Date datetime,
    @Value decimal(18,6)
AS
BEGIN
    INSERT INTO CurrencyRates (CurrencyID, RateDate, Rate) VALUES (@CurrencyID, @Date, @Value)
    RETURN SCOPE_IDENTITY()
END
GO

CREATE PROCEDURE CurrencyRates_Save
    @ID int,
    @Date datetime,
    @Value decimal(18,6)
AS
BEGIN
    UPDATE CurrencyRates SET RateDate = @Date, Rate = @Value WHERE ID = @ID
    RETURN @@ROWCOUNT
END
GO

CREATE PROCEDURE CurrencyRates_Delete
    @ID int
AS
BEGIN
    DELETE FROM CurrencyRates WHERE ID = @ID
    RETURN @@ROWCOUNT
END
GO

-- A tariff belongs to a provider (or none) and to a plan (@Planned; NULL: the common tariffs).
CREATE TABLE Tarifs (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Name nvarchar(100) NOT NULL,
    ProviderID int NULL,
    PlaneID int NULL
)
GO

-- A tariff's price settings from a date on.
CREATE TABLE TarifSettings (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    TarifID int NOT NULL,
    PlaneID int NULL,
    RecDate datetime NULL,
    CurrencyID int NULL,
    Tarif money NULL,
    RoundTo int NULL,
    FreeSeconds int NULL,
    SubstractSeconds int NULL,
    RoundCostTo int NULL,
    RoundDurationDown bit NULL
)
GO

CREATE PROCEDURE Tarifs_GetList
    @Planned int = NULL
AS
    SELECT ID, ProviderID, Name FROM Tarifs
    WHERE (@Planned IS NULL AND PlaneID IS NULL) OR PlaneID = @Planned
    ORDER BY Name
GO

-- The tariffs (or the one with @ID) with their latest settings.
CREATE PROCEDURE Tarifs_GetListAt
    @ID int = NULL,
    @Planned int = NULL
AS
    SELECT t.ID, t.ProviderID, t.Name, s.Tarif, s.CurrencyID, s.RecDate, s.RoundTo, s.FreeSeconds,
           s.SubstractSeconds, s.RoundCostTo, s.RoundDurationDown, t.PlaneID
    FROM Tarifs t
    LEFT JOIN TarifSettings s ON s.ID = (SELECT TOP 1 x.ID FROM TarifSettings x WHERE x.TarifID = t.ID ORDER BY x.RecDate DESC, x.ID DESC)
    WHERE (@ID IS NULL OR t.ID = @ID) AND (@Planned IS NULL OR t.PlaneID = @Planned)
    ORDER BY t.Name
GO

CREATE PROCEDURE Tarifs_Save
    @ID int,
    @Name nvarchar(100)
AS
BEGIN
    UPDATE Tarifs SET Name = @Name WHERE ID = @ID
    RETURN @@ROWCOUNT
END
GO

CREATE PROCEDURE Tarifs_Delete
    @ID int
AS
BEGIN
    DELETE FROM TarifSettings WHERE TarifID = @ID
    DELETE FROM Tarifs WHERE ID = @ID
    RETURN @@ROWCOUNT
END
GO

-- A copy of tariff @ID (with its settings) named @Name; returns the copy's ID.
CREATE PROCEDURE Tarifs_Copy
    @ID int,
    @Name nvarchar(100)
AS
BEGIN
    DECLARE @newid int
    INSERT INTO Tarifs (Name, ProviderID, PlaneID) SELECT @Name, ProviderID, PlaneID FROM Tarifs WHERE ID = @ID
    SET @newid = SCOPE_IDENTITY()
    INSERT INTO TarifSettings (TarifID, PlaneID, RecDate, CurrencyID, Tarif, RoundTo, FreeSeconds, SubstractSeconds, RoundCostTo, RoundDurationDown)
    SELECT @newid, PlaneID, RecDate, CurrencyID, Tarif, RoundTo, FreeSeconds, SubstractSeconds, RoundCostTo, RoundDurationDown
    FROM TarifSettings WHERE TarifID = @ID
    RETURN ISNULL(@newid, 0)
END
GO

-- Copies the settings tariff @TarifID has in plan @FromPlaneID into plan @PlaneID; returns the rows copied.
CREATE PROCEDURE Tarifs_CopyToPlane
    @TarifID int,
    @PlaneID int,
    @FromPlaneID int
AS
BEGIN
    INSERT INTO TarifSettings (TarifID, PlaneID, RecDate, CurrencyID, Tarif, RoundTo, FreeSeconds, SubstractSeconds, RoundCostTo, RoundDurationDown)
    SELECT TarifID, @PlaneID, RecDate, CurrencyID, Tarif, RoundTo, FreeSeconds, SubstractSeconds, RoundCostTo, RoundDurationDown
    FROM TarifSettings WHERE TarifID = @TarifID AND ISNULL(PlaneID, 0) = ISNULL(@FromPlaneID, 0)
    RETURN @@ROWCOUNT
END
GO

CREATE PROCEDURE Tarifs_SetProvider
    @ID int,
    @ProviderID int = NULL
AS
BEGIN
    UPDATE Tarifs SET ProviderID = @ProviderID WHERE ID = @ID
    RETURN @@ROWCOUNT
END
GO
