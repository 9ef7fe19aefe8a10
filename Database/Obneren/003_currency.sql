-- Step 003: currencies and their exchange rates, with the procedures the currency downloader
-- (003_ObnerenCurrencyDownloader, Classes/cSQLCurrencyNames.vb and cSQLRates.vb) calls.

CREATE TABLE CurrencyNames (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Name varchar(10) NOT NULL,
    Description nvarchar(100) NULL,
    Code varchar(10) NULL,
    IsMain bit NOT NULL DEFAULT 0
)
GO

CREATE TABLE CurrencyRates (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    CurrencyID int NOT NULL,
    RateDate datetime NOT NULL,
    Rate decimal(18,6) NOT NULL
)
GO

-- The currencies, or the one with @id; the downloader matches Name against its currency codes.
CREATE PROCEDURE ab_mc_currencydetails
    @id int = NULL
AS
    SELECT ID, Name, Description, Code, IsMain
    FROM CurrencyNames
    WHERE @id IS NULL OR ID = @id
    ORDER BY Name
GO

-- Returns the ID of the main currency (0 when none is marked).
CREATE PROCEDURE ab_mc_maincurrencyid
AS
    DECLARE @id int
    SELECT @id = ID FROM CurrencyNames WHERE IsMain = 1
    RETURN ISNULL(@id, 0)
GO

-- Adds the rate of a currency on a date and returns the new rate's ID.
CREATE PROCEDURE ab_mc_rateadd
    @currencyid int,
    @recdate datetime,
    @rate decimal(18,6)
AS
    INSERT INTO CurrencyRates (CurrencyID, RateDate, Rate) VALUES (@currencyid, @recdate, @rate)
    RETURN SCOPE_IDENTITY()
GO
