-- The site's database: the tables and views the pages read and write.
-- Both connection strings (TALVITRAData and WGRData) reach these same objects.
-- A WTR device with NodeID d reports Reading3/4/5 for its channel nodes d, d+1 and d+2.

CREATE TABLE NodeSettings (
    NodeID int NOT NULL PRIMARY KEY,
    Description nvarchar(100),
    SampleRateSec int,
    Units nvarchar(50),
    MinValue real,
    MaxValue real,
    LCL real,
    UCL real,
    SMSAlarm int,
    LCL_Tripped bit,
    UCL_Tripped bit,
    Excursion_Limit int,
    DeviceID int,
    Precision int,
    NodeDetail nvarchar(200),
    NodeConfigDetail nvarchar(400),
    DeviceType nvarchar(50)
)

CREATE TABLE SiteSettings (
    Sitename nvarchar(100),
    COMPort nvarchar(20)
)

CREATE TABLE SMSRecipients (
    Phonenum nvarchar(50) NOT NULL,
    Description nvarchar(100),
    Email nvarchar(100)
)

CREATE TABLE Readings (
    NodeID int NOT NULL,
    Timestamp datetime NOT NULL,
    Data int,
    PRIMARY KEY (Timestamp, NodeID)
)

CREATE TABLE WTRReadings (
    [Index] INTEGER PRIMARY KEY,
    NodeID int NOT NULL,
    TimeStamp datetime NOT NULL,
    Reading3 float,
    Reading4 float,
    Reading5 float
)

CREATE TABLE NodeStatus (
    NodeID int NOT NULL,
    TimeStamp datetime NOT NULL,
    BatteryStatus float,
    Health1 float,
    Health2 float,
    Errors varbinary(8)
)

CREATE TABLE Diagnostic (
    NodeID int NOT NULL,
    Timestamp datetime NOT NULL,
    Message nvarchar(200)
)

CREATE VIEW Readings_EngValue AS
SELECT r.NodeID, r.Timestamp, r.Data AS Reading, n.Description, n.Units
FROM Readings r INNER JOIN NodeSettings n ON n.NodeID = r.NodeID

CREATE VIEW WTR2Readings_EngValue AS
SELECT r.NodeID, r.TimeStamp, r.Reading3, r.Reading4, r.Reading5, r.[Index], n.Description, n.Units,
    CASE WHEN r.Reading3 > n.UCL THEN 'TRUE' ELSE 'FALSE' END AS Above_UCL3,
    CASE WHEN r.Reading3 < n.LCL THEN 'TRUE' ELSE 'FALSE' END AS Below_LCL3,
    CASE WHEN r.Reading4 > n4.UCL THEN 'TRUE' ELSE 'FALSE' END AS Above_UCL4,
    CASE WHEN r.Reading4 < n4.LCL THEN 'TRUE' ELSE 'FALSE' END AS Below_LCL4,
    CASE WHEN r.Reading5 > n5.UCL THEN 'TRUE' ELSE 'FALSE' END AS Above_UCL5,
    CASE WHEN r.Reading5 < n5.LCL THEN 'TRUE' ELSE 'FALSE' END AS Below_LCL5
FROM WTRReadings r INNER JOIN NodeSettings n ON n.NodeID = r.NodeID
    LEFT JOIN NodeSettings n4 ON n4.NodeID = r.NodeID + 1
    LEFT JOIN NodeSettings n5 ON n5.NodeID = r.NodeID + 2

CREATE VIEW Node_Status_and_Health AS
SELECT s.NodeID, n.Description, s.TimeStamp, s.BatteryStatus AS Expr1, s.Health1 AS Temperature
FROM NodeStatus s INNER JOIN NodeSettings n ON n.NodeID = s.NodeID

CREATE VIEW WTRNode_Status_and_Health AS
SELECT s.NodeID, n.Description, s.BatteryStatus, s.Health1 AS Temperature, s.TimeStamp,
    s.BatteryStatus AS Expr1, s.Health2 AS Expr2, s.Errors
FROM NodeStatus s INNER JOIN NodeSettings n ON n.NodeID = s.NodeID

CREATE VIEW WTR2ExcursionDetect AS
SELECT NodeID, CASE WHEN LCL_Tripped = 1 OR UCL_Tripped = 1 THEN 'TRUE' ELSE 'FALSE' END AS Excursion
FROM NodeSettings
