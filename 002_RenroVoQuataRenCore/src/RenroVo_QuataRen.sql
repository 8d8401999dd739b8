-- Schema of the RenroVo_QuataRen database: the tables the Core service's SQL reads and writes.
-- Plain form for the SQLite stand-in (stubs/SqlClient); run with: sqlite3 RenroVo_QuataRen.db < RenroVo_QuataRen.sql
CREATE TABLE [StationMaster] (
    [Name]          NVARCHAR(20) NOT NULL PRIMARY KEY,
    [StationType]   NVARCHAR(20) NOT NULL,
    [Description]   NVARCHAR(100),
    [CreationDate]  DATETIME,
    [ActivationKey] NVARCHAR(100),
    [IPAddress]     NVARCHAR(50),
    [AuthToken]     NVARCHAR(50),
    [AuthTimestamp] DATETIME,
    [LicenseKey]    NVARCHAR(2000)
);

CREATE TABLE [AntennaMaster] (
    [_id]           INTEGER PRIMARY KEY AUTOINCREMENT,
    [StationName]   NVARCHAR(20) NOT NULL,
    [PortalName]    NVARCHAR(18),
    [AntennaID]     INT NOT NULL,
    [RFIDAntenna]   INT,
    [TxPower]       FLOAT,
    [RxSensitivity] INT,
    [Enabled]       BIT,
    [TimeStamp]     DATETIME
);

CREATE TABLE [AssetMaster] (
    [RecordId]        INTEGER PRIMARY KEY AUTOINCREMENT,
    [RFIDEPC]         NVARCHAR(60) NOT NULL,
    [RFIDTID]         NVARCHAR(60),
    [TagFilterValue]  SMALLINT,
    [TagType]         NVARCHAR(10),
    [AssetID]         NVARCHAR(50) NOT NULL,
    [CreateDate]      DATETIME,
    [LastSeenStation] NVARCHAR(50),
    [LastSeen]        DATETIME,
    [Location]        NVARCHAR(50),
    [Description]     NVARCHAR(1000),
    [Notes]           NVARCHAR(1000),
    [Status]          NVARCHAR(20),
    [HN]              NVARCHAR(11),
    [Rack]            NVARCHAR(20),
    [Row]             NVARCHAR(20),
    [LoadDate]        DATETIME,
    [LoadNumber]      NVARCHAR(20),
    [LoadStatus]      NVARCHAR(20),
    [CompleteDate]    DATETIME,
    [TimeStamp]       DATETIME,
    [Field1Name]      NVARCHAR(50),
    [Field1Value]     NVARCHAR(100),
    [Field2Name]      NVARCHAR(50),
    [Field2Value]     NVARCHAR(100)
);

CREATE TABLE [ObservationLog] (
    [RecordId]        INTEGER PRIMARY KEY AUTOINCREMENT,
    [ObservationTime] DATETIME NOT NULL,
    [RFIDEPC]         NVARCHAR(60) NOT NULL,
    [RFIDTID]         NVARCHAR(60),
    [HN]              NVARCHAR(11),
    [Location]        NVARCHAR(50),
    [Status]          NVARCHAR(20),
    [StationName]     NVARCHAR(20),
    [Portal]          NVARCHAR(18),
    [Antenna]         INT,
    [ObsType]         NVARCHAR(5),
    [UserId]          NVARCHAR(10),
    [ErrorCode]       INT,
    [Code1]           NVARCHAR(30)
);

CREATE TABLE [RFIDLabelPrint] (
    [RecordId]         INTEGER PRIMARY KEY AUTOINCREMENT,
    [AssetId]          NVARCHAR(50) NOT NULL,
    [AssetType]        INT,
    [LabelField1Val]   NVARCHAR(50),
    [LabelField2Val]   NVARCHAR(50),
    [LabelField3Val]   NVARCHAR(50),
    [LabelField4Val]   NVARCHAR(50),
    [LabelField5Val]   NVARCHAR(50),
    [LabelField6Val]   NVARCHAR(50),
    [PrinterIPAddress] NVARCHAR(20),
    [PrintLabel]       BIT,
    [ReprintLabel]     BIT,
    [QtyToPrint]       INT,
    [OrigPrintDate]    DATETIME,
    [TimeStamp]        DATETIME
);
