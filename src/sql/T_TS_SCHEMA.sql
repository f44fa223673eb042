-- Door-sign schemas: named room lists (rooms in T_FM_BELEGFLAECHE with BER_ID 17, BELEG_ID = autoid)
CREATE TABLE [dbo].[T_TS_SCHEMA](
	[autoid] [int] IDENTITY(1,1) NOT NULL PRIMARY KEY,
	[schemaname] [nvarchar](255) NOT NULL
)
GO
