-- Writes the start times and lengths of a batch of log items to a station's log table and returns the
-- number of rows updated. CreateStationAsync swaps "Log]" and "_Log_" for the station's table name.
IF TYPE_ID(N'dbo.LogTimingUpdateType') IS NULL
CREATE TYPE [dbo].[LogTimingUpdateType] AS TABLE (
    [Reference] INT NOT NULL,
    [ItemStatus] INT NULL,
    [ActualLength] FLOAT NULL,
    [EstimatedStartDateUtc] DATETIME2 NULL
)
GO
CREATE PROCEDURE [dbo].[spUpdateTimingLog]
    @Updates [dbo].[LogTimingUpdateType] READONLY
AS
BEGIN
    SET NOCOUNT ON;
    DECLARE @RowsUpdated INT;
    UPDATE L
    SET L.[ItemStatus] = U.[ItemStatus],
        L.[ActualLength] = U.[ActualLength],
        L.[EstimatedStartDateUtc] = U.[EstimatedStartDateUtc],
        L.[LastModifiedDateUtc] = GETUTCDATE()
    FROM [dbo].[Log] AS L
    INNER JOIN @Updates AS U ON L.[Reference] = U.[Reference];
    SET @RowsUpdated = @@ROWCOUNT;
    RETURN @RowsUpdated;
END
GO
