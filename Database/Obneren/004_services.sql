-- Step 004: the items of the subscribers' accounts, and the procedure that adds a custom service charge to an
-- account (017_QuataRoServicesImport's LanguageExtender.AddServiceItem, 003's cSQLAccounts.AddCustomService).

CREATE TABLE AccountItems (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    AbonentID int NOT NULL,
    RecDate datetime NULL,
    ServiceID int NULL,
    DNID int NULL,
    Payment money NULL,
    Charge money NULL,
    BankAuthority nvarchar(100) NULL,
    PaymentType int NULL,
    Description nvarchar(255) NULL
)
GO

-- A charge of @amount for service @serviceid on the account of @abonentid (and number @dnid, if given).
-- Returns the new item's ID.
CREATE PROCEDURE ab_accounts_addcustomservice
    @abonentid int,
    @recdate datetime = NULL,
    @serviceid int,
    @amount money,
    @description nvarchar(255) = NULL,
    @dnid int = NULL
AS
BEGIN
    DECLARE @id int
    INSERT INTO AccountItems (AbonentID, RecDate, ServiceID, DNID, Charge, Description)
    VALUES (@abonentid, @recdate, @serviceid, @dnid, @amount, @description)
    SET @id = SCOPE_IDENTITY()
    RETURN @id
END
GO
