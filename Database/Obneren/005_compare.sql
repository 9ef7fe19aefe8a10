-- Step 005: what 011's call compare (CompareSession) runs for every row of one side: it has uploaded the other
-- side into the connection's temporary table #tmpCompare (CallDate, Dialnumber, Duration, ID, IsFound) and asks
-- ab_compare_findrow for the row that matches one call.
--   The date and duration tolerances start at @mindatedeviation / @mindurationdeviation seconds and widen by
--   @datedeviationstep / @durationdeviationstep on each miss, for at most @maxmisscount tries (one at least).
--   @datecorrection / @durationcorrection (seconds) are added to the call's date / duration before comparing; on a
--   match they return the difference found, so the next call starts from it.
--   @ignorefound = 1 skips the rows matched before and marks the one found.
--   Returns 0 when nothing matches, 1 for one matching row, 2 when several rows fit (the closest is taken);
--   @rownumber is the found row's position in ID order (from 1), @misscount the tries that missed.

CREATE PROCEDURE ab_compare_findrow
    @maxmisscount int,
    @datedeviationstep int,
    @datecorrection int OUTPUT,
    @durationcorrection int OUTPUT,
    @mindatedeviation int,
    @mindurationdeviation int,
    @durationdeviationstep int,
    @ignorefound bit,
    @calldate datetime,
    @dialnumber varchar(200),
    @duration int,
    @rownumber int OUTPUT,
    @misscount int OUTPUT
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @date datetime, @length int, @datedeviation int, @durationdeviation int, @found int, @id int

    SET @date = DATEADD(second, ISNULL(@datecorrection, 0), @calldate)
    SET @length = @duration + ISNULL(@durationcorrection, 0)
    SET @datedeviation = ISNULL(@mindatedeviation, 0)
    SET @durationdeviation = ISNULL(@mindurationdeviation, 0)
    SET @misscount = 0
    SET @rownumber = 0

    WHILE 1 = 1
    BEGIN
        SELECT @found = COUNT(*) FROM #tmpCompare
         WHERE Dialnumber = @dialnumber
           AND ABS(DATEDIFF(second, @date, CallDate)) <= @datedeviation
           AND ABS(Duration - @length) <= @durationdeviation
           AND (@ignorefound = 0 OR ISNULL(IsFound, 0) = 0)
        IF @found > 0 BREAK
        SET @misscount = @misscount + 1
        IF @misscount >= ISNULL(@maxmisscount, 0) RETURN 0
        SET @datedeviation = @datedeviation + ISNULL(@datedeviationstep, 0)
        SET @durationdeviation = @durationdeviation + ISNULL(@durationdeviationstep, 0)
    END

    SELECT TOP 1 @id = ID,
           @datecorrection = DATEDIFF(second, @calldate, CallDate),
           @durationcorrection = Duration - @duration
      FROM #tmpCompare
     WHERE Dialnumber = @dialnumber
       AND ABS(DATEDIFF(second, @date, CallDate)) <= @datedeviation
       AND ABS(Duration - @length) <= @durationdeviation
       AND (@ignorefound = 0 OR ISNULL(IsFound, 0) = 0)
     ORDER BY ABS(DATEDIFF(second, @date, CallDate)), ABS(Duration - @length), ID

    IF @ignorefound = 1 UPDATE #tmpCompare SET IsFound = 1 WHERE ID = @id
    SELECT @rownumber = COUNT(*) FROM #tmpCompare WHERE ID <= @id

    IF @found > 1 RETURN 2
    RETURN 1
END
GO
