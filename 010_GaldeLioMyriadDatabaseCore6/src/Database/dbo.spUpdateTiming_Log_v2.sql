-- Writes the timings of a batch of log items (MyriadLog's timing update) to a station's log table and
-- returns the number of rows updated. CreateStationAsync swaps "Log]" and "_Log_" for the station's table name.
IF TYPE_ID(N'dbo.LogTimingUpdateType_v2') IS NULL
CREATE TYPE [dbo].[LogTimingUpdateType_v2] AS TABLE (
    [Reference] INT NOT NULL,
    [ItemStatus] INT NULL,
    [ActualLength] FLOAT NULL,
    [SpecificLength] FLOAT NULL,
    [EstimatedStartDateUtc] DATETIME2 NULL,
    [LastEditLocationId] INT NULL,
    [LastModifiedDateUtc] DATETIME2 NULL
)
GO
CREATE PROCEDURE [dbo].[spUpdateTiming_Log_v2]
    @Updates [dbo].[LogTimingUpdateType_v2] READONLY
AS
BEGIN
    SET NOCOUNT ON;
    DECLARE @RowsUpdated INT;
    UPDATE L
    SET L.[ItemStatus] = U.[ItemStatus],
        L.[ActualLength] = U.[ActualLength],
        L.[SpecificLength] = U.[SpecificLength],
        L.[EstimatedStartDateUtc] = U.[EstimatedStartDateUtc],
        L.[LastEditLocationId] = U.[LastEditLocationId],
        L.[LastModifiedDateUtc] = U.[LastModifiedDateUtc]
    FROM [dbo].[Log] AS L
    INNER JOIN @Updates AS U ON L.[Reference] = U.[Reference];
    SET @RowsUpdated = @@ROWCOUNT;
    RETURN @RowsUpdated;
END
GO
