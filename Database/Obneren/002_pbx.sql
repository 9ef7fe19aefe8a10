-- Step 002: the nodes (the folders of the PBX tree) and the PBXs in them, with the PBX details procedure that
-- 011_Model (ActiveSelection) and 003 (cSQLPBXs.Details) call. 009's PBX picker reads both tables.

CREATE TABLE Nodes (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Name nvarchar(100) NOT NULL,
    Description nvarchar(255) NULL
)
GO

CREATE TABLE PBX (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    NodeID int NOT NULL,
    Name nvarchar(100) NOT NULL,
    PBXType nvarchar(100) NULL,
    Address nvarchar(255) NULL,
    Contact nvarchar(100) NULL,
    Telephone nvarchar(50) NULL,
    Email nvarchar(100) NULL,
    RegionalCode nvarchar(10) NULL,
    CountryCode nvarchar(10) NULL,
    LongDistanceCode nvarchar(10) NULL,
    InternationalCode nvarchar(10) NULL,
    CompleteToE164 bit NOT NULL DEFAULT 0,
    AutoCreateAbonents bit NOT NULL DEFAULT 0,
    AutoPlaneID int NULL,
    InternalTarifID int NOT NULL DEFAULT 0
)
GO

-- The PBX with @id, or every PBX when @id is not given.
CREATE PROCEDURE ab_mc_pbxdetails
    @id int = NULL
AS
    SELECT ID, NodeID, Name, PBXType, Address, Contact, Telephone, Email, RegionalCode, CountryCode,
           LongDistanceCode, InternationalCode, CompleteToE164, AutoCreateAbonents, AutoPlaneID, InternalTarifID
    FROM PBX
    WHERE @id IS NULL OR ID = @id
    ORDER BY Name
GO
