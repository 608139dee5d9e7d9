-- A station's log notes table. CreateStationAsync swaps "LogNotes]" and "_LogNotes_" for the station's table name.
IF OBJECT_ID(N'[dbo].[LogNotes]', N'U') IS NULL
CREATE TABLE [dbo].[LogNotes] (
    [Reference] INT IDENTITY(1,1) NOT NULL,
    [LogReference] INT NOT NULL,
    [NoteType] INT NULL,
    [Notes] NVARCHAR(MAX) NULL,
    CONSTRAINT [PK_LogNotes_Reference] PRIMARY KEY CLUSTERED ([Reference])
)
GO
CREATE INDEX [IX_LogNotes_LogReference] ON [dbo].[LogNotes] ([LogReference])
GO
