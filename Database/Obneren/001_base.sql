-- Step 1 of the Obneren schema: the version record and the calls.
-- Each step file holds one step; batches are separated by GO lines. The upgrade (013) applies
-- the steps that a database lacks in order and records the step reached in DatabaseVersion.

CREATE TABLE DatabaseVersion (
    Version int NOT NULL
)
GO

CREATE TABLE Calls (
    CallID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    ParentCallID int NULL,
    PBXID int NOT NULL,
    RecType int NOT NULL,
    CallType int NOT NULL DEFAULT 0,
    Originator nvarchar(50) NULL,
    Terminator nvarchar(50) NULL,
    CallDate datetime NOT NULL,
    CallTime datetime NOT NULL,
    CallDateTime datetime NOT NULL,
    CallDuration datetime NULL,
    CallDurationDays int NOT NULL DEFAULT 0,
    CallSeconds int NOT NULL DEFAULT 0,
    Dialnumber nvarchar(50) NULL,
    CLID nvarchar(50) NULL,
    DNIS nvarchar(50) NULL,
    NoAnswerReasonID int NULL,
    ProjectCode nvarchar(50) NULL,
    AuthCode nvarchar(50) NULL,
    RingTime datetime NULL,
    Tarif money NULL,
    Cost money NULL
)
GO

CREATE VIEW viCalls AS
SELECT CallID,
       ParentCallID,
       PBXID,
       RecType,
       CallType,
       COALESCE(NULLIF(CLID, ''), Originator) AS NumberA,
       COALESCE(NULLIF(Dialnumber, ''), Terminator) AS NumberB,
       Originator,
       Terminator,
       CallDate,
       CallDateTime,
       CallSeconds,
       Tarif,
       Cost,
       Originator AS FromAbonent
  FROM Calls
GO

-- Times come as a time of day after 1899-12-30; a duration as such a time plus whole days.
-- With @returncall = 1 the new call comes back as a result set (CallID first), else in @callid.
CREATE PROCEDURE ab_addcall
    @PBXID int,
    @RecType int,
    @Originator nvarchar(50) = NULL,
    @Terminator nvarchar(50) = NULL,
    @CallDate datetime,
    @CallTime datetime,
    @CallDuration datetime = NULL,
    @CallDurationDays int = 0,
    @Dialnumber nvarchar(50) = NULL,
    @CLID nvarchar(50) = NULL,
    @DNIS nvarchar(50) = NULL,
    @NoAnswerReasonID int = NULL,
    @ProjectCode nvarchar(50) = NULL,
    @AuthCode nvarchar(50) = NULL,
    @RingTime datetime = NULL,
    @Cost money = 0,
    @ParentCallID int = NULL,
    @tariff bit = 1,
    @updateaccounts bit = 1,
    @returncall bit = 0,
    @callid int = NULL OUTPUT
AS
BEGIN
    DECLARE @seconds int
    SET @seconds = COALESCE(DATEDIFF(second, '18991230', @CallDuration), 0) + COALESCE(@CallDurationDays, 0) * 86400
    INSERT INTO Calls (ParentCallID, PBXID, RecType, Originator, Terminator, CallDate, CallTime, CallDateTime,
                       CallDuration, CallDurationDays, CallSeconds, Dialnumber, CLID, DNIS, NoAnswerReasonID,
                       ProjectCode, AuthCode, RingTime, Cost)
    VALUES (@ParentCallID, @PBXID, @RecType, @Originator, @Terminator, @CallDate, @CallTime,
            DATEADD(second, DATEDIFF(second, '18991230', @CallTime), @CallDate),
            @CallDuration, COALESCE(@CallDurationDays, 0), @seconds, @Dialnumber, @CLID, @DNIS, @NoAnswerReasonID,
            @ProjectCode, @AuthCode, @RingTime, @Cost)
    SET @callid = SCOPE_IDENTITY()
    IF @ParentCallID IS NULL
        UPDATE Calls SET ParentCallID = @callid WHERE CallID = @callid
    IF @returncall = 1
        SELECT * FROM viCalls WHERE CallID = @callid
    RETURN 0
END
GO
