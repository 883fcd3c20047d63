-- Table behind SharedEmailsSentLogs_DAO (the e-mail archive of sent reports).
-- Column names and types as the DAO reads and writes them; Servernow is filled by the server.
-- The DAO's Contains search needs a full-text index on the text columns on a real SQL Server.
CREATE TABLE [SharedEmailsSentLogs] (
    [Serial] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Fromemail] nvarchar(500) NULL,
    [Toemail] nvarchar(max) NULL,
    [Scode] int NULL,
    [Servernow] datetime NOT NULL DEFAULT (getdate()),
    [Worker] int NULL,
    [Movedate] int NULL,
    [Msgtitle] nvarchar(1000) NULL,
    [Msgbody] nvarchar(max) NULL,
    [Attachment] varbinary(max) NULL,
    [Filename] nvarchar(500) NULL,
    [Sendstatus] int NULL,
    [Rawdata] nvarchar(max) NULL
)
