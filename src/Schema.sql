-- RFIDServer2017 database (SQL Server): the tables and the view that the program's queries use.
-- Load it into an empty database, e.g. sqlcmd -S server -d RFID -i Schema.sql
CREATE TABLE dbo.Brand (
    BrandID int NOT NULL PRIMARY KEY,
    Code varchar(50) NULL,
    TowTarget float NULL,
    FilterTarget float NULL)
GO
CREATE TABLE dbo.Batch (
    BatchID int NOT NULL PRIMARY KEY,
    Description varchar(50) NULL)
GO
CREATE TABLE dbo.Machine (
    MachineID int NOT NULL PRIMARY KEY,
    BrandID int NULL,
    BatchID int NULL,
    MTR_BrandID int NULL,
    Description varchar(200) NULL,
    BatchPackerID int NULL,
    BrandPackerID int NULL,
    MachinePacker varchar(200) NULL,
    Area varchar(50) NULL,
    Versi int NULL)
GO
CREATE TABLE dbo.IPAddressNew (
    IPAddressNewID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Machine varchar(200) NULL,
    IPAddress varchar(50) NULL DEFAULT '',
    IPHMI varchar(50) NULL,
    ErrorHMI int NULL,
    ResetError int NULL)
GO
CREATE TABLE dbo.MachineRuntime (
    MachineID int NOT NULL PRIMARY KEY,
    RunTime datetime NULL,
    HMI datetime NULL)
GO
CREATE TABLE dbo.Runtime (
    RunTime datetime NULL)
GO
INSERT INTO dbo.Runtime (RunTime) VALUES (getdate())
GO
CREATE TABLE dbo.HistoryNew (
    HistoryNewID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Brand varchar(50) NULL,
    DefBrand varchar(50) NULL,
    BatchID int NULL,
    SrcBatchID int NULL,
    MachineNo int NULL,
    SrcMachineNo int NULL,
    IDMachine int NULL,
    SrcIDMachine int NULL,
    TipeMachine int NULL,
    SrcTipeMachine int NULL,
    RTC datetime NULL,
    SrcRTC datetime NULL,
    Cnt int NULL)
GO
CREATE TABLE dbo.History (
    TypeID int NULL,
    RTCSource datetime NULL,
    MachineID int NULL,
    SRC_MachineID int NULL,
    BrandID int NULL,
    DEF_BrandID int NULL,
    BatchID int NULL,
    RTC datetime NULL)
GO
CREATE VIEW dbo._Machine_ViewAll AS
SELECT m.MachineID, m.Description AS Machine, m.MachinePacker, b.Code AS Brand, bp.Code AS BrandPacker,
    bt.Description AS Batch, btp.Description AS BatchPacker, m.BatchID, m.BatchPackerID,
    b.TowTarget, b.FilterTarget, m.Versi, m.Area
FROM dbo.Machine m
LEFT JOIN dbo.Brand b ON m.BrandID = b.BrandID
LEFT JOIN dbo.Brand bp ON m.BrandPackerID = bp.BrandID
LEFT JOIN dbo.Batch bt ON m.BatchID = bt.BatchID
LEFT JOIN dbo.Batch btp ON m.BatchPackerID = btp.BatchID
GO
