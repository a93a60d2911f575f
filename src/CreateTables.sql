-- Creates the knocking-box tables in the database named by the connection. The setup removes
-- the batch separators and runs the whole script at once.

-- Key/value settings; RFiDSerialNumber is the last number given to an animal without a tag.
CREATE TABLE [CONFIG] (
    [fldConfigKey] [varchar](50) NOT NULL PRIMARY KEY,
    [fldConfigValue] [varchar](255) NULL
);
GO

INSERT INTO [CONFIG] ([fldConfigKey], [fldConfigValue]) VALUES ('RFiDSerialNumber', '0');
GO

-- One row per animal through the box.
CREATE TABLE [KNOCKINGBOX] (
    [fldKnockingBoxID] [bigint] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldKnockingBoxRFID] [varchar](50) NOT NULL,
    [fldKnockingBoxSex] [varchar](50) NULL,
    [fldKnockingBoxDentition] [smallint] NULL,
    [fldKnockingBoxEarTag] [varchar](50) NULL,
    [fldKnockingBoxNotes] [varchar](255) NULL,
    [fldKnockingBoxProcessed] [bit] NOT NULL,
    [fldNLISException] [varchar](50) NULL,
    [fldNLISTestingAction] [varchar](255) NULL,
    [fldNLISTestingInstructions] [varchar](1000) NULL,
    [fldKnockingBoxDateTime] [datetime] NULL,
    [fldKnockingBoxLiveWgt] [decimal](18, 2) NULL,
    [RFIDRightHook] [nvarchar](50) NULL,
    [RFIDLeftHook] [nvarchar](50) NULL
);
GO

-- NLIS exception list: status and program code per tag.
CREATE TABLE [NLISExceptions] (
    [fldNLISExceptionID] [bigint] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldNLISExceptionType] [varchar](50) NULL,
    [fldNLISExceptionNLISID] [varchar](50) NULL,
    [fldNLISExceptionRFID] [varchar](50) NOT NULL,
    [fldNLISExceptionStatusCode] [varchar](50) NOT NULL,
    [fldNLISExceptionProgramCode] [varchar](50) NOT NULL,
    [fldNLISExceptionDate] [datetime] NULL
);
GO

-- Action and instructions for each status code and program.
CREATE TABLE [NLISTesting] (
    [fldNLISTestingID] [bigint] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldNLISTestingstatusCode] [varchar](50) NOT NULL,
    [fldNLISTestingProgram] [varchar](50) NOT NULL,
    [fldNLISTestingAction] [varchar](255) NOT NULL,
    [fldNLISTestingInstructions] [varchar](1000) NOT NULL
);
GO

-- Every tag read from the reader; keys are made by the program.
CREATE TABLE [kbRFiDBuffer] (
    [RFiDBufferID] [uniqueidentifier] NOT NULL PRIMARY KEY,
    [ScannedDateTime] [datetime] NULL,
    [ScannedData] [nvarchar](255) NULL,
    [ScannedIsRFiD] [bit] NULL
);
GO

CREATE TABLE [kbScanned] (
    [ScannedID] [uniqueidentifier] NOT NULL PRIMARY KEY,
    [ScannedDateTime] [datetime] NULL,
    [ScannedData] [nvarchar](255) NULL,
    [ScannedIsRFiD] [bit] NULL
);
GO

-- Assets and their straight-line depreciation.
CREATE TABLE [eaDepreciation] (
    [DepreciationID] [bigint] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DepreciationPurchaseOrder] [varchar](50) NULL,
    [DepreciationBeginDate] [datetime] NULL,
    [DepreciationPurchaseDate] [datetime] NULL,
    [DepreciationLastDepreciationDate] [datetime] NULL,
    [DepreciationPurchaseCost] [decimal](18, 2) NULL,
    [DepreciationSalvageValue] [decimal](18, 2) NULL,
    [AssetID] [bigint] NULL,
    [DepreciationPeriod] [int] NULL,
    [DepreciationCurrentValue] [decimal](18, 2) NULL
);
GO
