-- Step 016: the backup history that 010's DatabaseBackup lists. LogRepository.GetReader calls CurrencyRates_GetList
-- (the name the code gives it) and the list reads the fields its columns are tagged with: the entry's ID first
-- (kept as the item's tag), LABEL, BACKUP_DATE, BACKUP_TYPE (0 full, 1 differential, 3 history cleared), BACKUP_FILE
-- and BACKUP_RESULT. The procedures that write and purge the log (LogRepository.InsertLogEntry, CheckEntryExists,
-- PurgeLog) and most of their parameter names are hidden strings, so they are not made here.

CREATE TABLE BackupLog (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    LABEL nvarchar(200) NULL,
    BACKUP_DATE datetime NOT NULL DEFAULT getdate(),
    BACKUP_TYPE int NOT NULL,
    BACKUP_FILE nvarchar(4000) NULL,
    BACKUP_RESULT int NULL
)
GO

-- The backup history, newest first.
CREATE PROCEDURE CurrencyRates_GetList
AS
    SELECT ID, LABEL, BACKUP_DATE, BACKUP_TYPE, BACKUP_FILE, BACKUP_RESULT
    FROM BackupLog
    ORDER BY BACKUP_DATE DESC, ID DESC
GO
