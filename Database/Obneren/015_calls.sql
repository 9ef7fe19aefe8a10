-- Step 015: what 010's live view of the last calls (ObserversLastCalls) reads: the calls of step 001 under the
-- names it selects (tsCalls), and the subscribers' telephone numbers (tsTelephones) with their subscribers
-- (tsAbonents) that name each call's two sides.

CREATE VIEW tsCalls AS
SELECT CallID AS ID,
       CallDateTime,
       NumberA,
       NumberB,
       CallSeconds AS CallDuration,
       Cost,
       Originator AS FromTelephone,
       Terminator AS ToTelephone
  FROM viCalls
GO

CREATE TABLE tsAbonents (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Name nvarchar(100) NOT NULL
)
GO

-- A number of a subscriber: Prefix + Number is compared with a call's NumberA / NumberB.
CREATE TABLE tsTelephones (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    AbonentID int NOT NULL,
    Prefix nvarchar(20) NOT NULL DEFAULT '',
    Number nvarchar(50) NOT NULL
)
GO
