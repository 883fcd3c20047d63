-- Stand-in for the Virdi UNIS database's attendance table (not served here): the columns
-- VirdiFingerPrintMachine/src/TEnter.vb names. C_Date is yyyyMMdd and C_Time Hmmss, as text.
CREATE TABLE [dbo].[tEnter] (
    [C_Date] [varchar](8) NOT NULL,
    [C_Time] [varchar](6) NOT NULL,
    [L_TID] [int] NOT NULL DEFAULT ((0)),
    [L_UID] [int] NOT NULL DEFAULT ((0)),
    [C_Name] [nvarchar](50) NULL,
    [C_Unique] [nvarchar](50) NULL,
    [C_Office] [nvarchar](50) NULL,
    [C_Post] [nvarchar](50) NULL,
    [C_Card] [nvarchar](50) NULL,
    [L_UserType] [int] NOT NULL DEFAULT ((0)),
    [L_Mode] [int] NOT NULL DEFAULT ((0)),
    [L_MatchingType] [int] NOT NULL DEFAULT ((0)),
    [L_Result] [int] NOT NULL DEFAULT ((0)),
    [L_IsPicture] [int] NOT NULL DEFAULT ((0)),
    [L_JobCode] [int] NOT NULL DEFAULT ((0)),
    [L_Etc] [int] NOT NULL DEFAULT ((0)),
    [L_Trans] [int] NOT NULL DEFAULT ((0)),
    [L_NvrChannel1] [int] NOT NULL DEFAULT ((0)),
    [L_NvrChannel2] [int] NOT NULL DEFAULT ((0)),
    [L_NvrChannel3] [int] NOT NULL DEFAULT ((0)),
    [L_NvrChannel4] [int] NOT NULL DEFAULT ((0)),
    [L_Device] [int] NOT NULL DEFAULT ((0)),
    [L_OverCount] [int] NOT NULL DEFAULT ((0)),
    [C_Property] [nvarchar](50) NULL
) ON [PRIMARY]
GO
