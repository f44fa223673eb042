-- Properties a door-sign template is assigned to: fmsProject ids, ';'-separated
CREATE TABLE [dbo].[T_TS_LIEGZUWEISUNG](
	[autoid] [int] IDENTITY(1,1) NOT NULL PRIMARY KEY,
	[tuerschildname] [nvarchar](255) NOT NULL,
	[rkvids] [nvarchar](max) NULL
)
GO
