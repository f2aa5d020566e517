-- Tables and view that the invoice print form reads, in SQL that SQL Server and SQLite both accept.
CREATE TABLE AccList (
    ID INTEGER NOT NULL PRIMARY KEY,
    TotalID INTEGER NOT NULL,
    ControlID INTEGER NOT NULL,
    DetailID1 INTEGER NOT NULL,
    DetailID2 INTEGER NOT NULL,
    Code NVARCHAR(50) NOT NULL,
    Title NVARCHAR(200) NOT NULL
);

CREATE TABLE WarehouseInfo (
    AccListID INTEGER NOT NULL PRIMARY KEY,
    IranCode NVARCHAR(20) NULL,
    StandardCode NVARCHAR(20) NULL,
    BarCode NVARCHAR(30) NULL,
    Description NVARCHAR(200) NULL
);

CREATE TABLE AccFactor (
    ID INTEGER NOT NULL PRIMARY KEY,
    Number BIGINT NOT NULL,
    UserNumber BIGINT NOT NULL DEFAULT 0,
    Type INTEGER NOT NULL,
    Date DATETIME NOT NULL,
    PersonTotalID INTEGER NOT NULL,
    PersonControlID INTEGER NOT NULL,
    PersonDetailID1 INTEGER NOT NULL,
    PersonDetailID2 INTEGER NOT NULL,
    PersonName NVARCHAR(200) NULL,
    PersonAddress NVARCHAR(400) NULL,
    PersonFinancialCode NVARCHAR(20) NULL,
    PersonTel NVARCHAR(50) NULL,
    PersonFax NVARCHAR(50) NULL,
    PersonEmail NVARCHAR(100) NULL,
    PersonWeb NVARCHAR(100) NULL,
    PersonShenase NVARCHAR(20) NULL,
    PersonCodePosti NVARCHAR(20) NULL,
    Description NVARCHAR(1000) NULL,
    Discont DECIMAL(18,4) NOT NULL DEFAULT 0,
    DiscontIsPercent BIT NOT NULL DEFAULT 0,
    Avarez DECIMAL(18,4) NOT NULL DEFAULT 0,
    AvarezIsPercent BIT NULL,
    Haml DECIMAL(18,4) NOT NULL DEFAULT 0,
    HamlIsPercent BIT NULL,
    PrePayment DECIMAL(18,4) NULL,
    PayType BIT NOT NULL DEFAULT 1,
    PayTime INTEGER NULL,
    BuyerCredit DECIMAL(18,4) NOT NULL DEFAULT 0,
    FromWarehouse BIT NOT NULL DEFAULT 0,
    WarehouseID INTEGER NULL,
    OrderID INTEGER NOT NULL DEFAULT 0,
    TaxIns INTEGER NOT NULL DEFAULT 1,
    TaxUID NVARCHAR(50) NULL,
    IrID INTEGER NULL,
    Taxid NVARCHAR(30) NULL,
    Irtaxid NVARCHAR(30) NULL
);

-- Discont and Haml are amounts of the row; Maliat and Avarez are percentages.
CREATE TABLE AccFactorDetail (
    ID INTEGER NOT NULL PRIMARY KEY,
    FactorID INTEGER NOT NULL,
    OrderTotalID INTEGER NOT NULL,
    OrderControlID INTEGER NOT NULL,
    OrderDetailID1 INTEGER NOT NULL,
    OrderDetailID2 INTEGER NOT NULL,
    UnitName NVARCHAR(30) NULL,
    Unit2Name NVARCHAR(30) NULL,
    Request DECIMAL(18,4) NOT NULL,
    Value2 DECIMAL(18,4) NULL,
    NetPrice DECIMAL(18,4) NOT NULL,
    Discont DECIMAL(18,4) NULL,
    Maliat DECIMAL(9,4) NULL,
    Avarez DECIMAL(9,4) NULL,
    Haml DECIMAL(18,4) NOT NULL DEFAULT 0,
    Width DECIMAL(18,4) NULL,
    Lenght DECIMAL(18,4) NULL,
    Heigh DECIMAL(18,4) NULL,
    ZowjKol DECIMAL(18,4) NULL,
    ZowjInUnit DECIMAL(18,4) NULL
);

CREATE TABLE SmallLists (
    ID INTEGER NOT NULL PRIMARY KEY,
    Type INTEGER NOT NULL,
    Title NVARCHAR(100) NOT NULL,
    Description NTEXT NULL
);

CREATE TABLE Warehouse (
    ID INTEGER NOT NULL PRIMARY KEY,
    Number BIGINT NOT NULL,
    FactorID INTEGER NULL
);

CREATE TABLE TaxSend (
    ID INTEGER NOT NULL PRIMARY KEY,
    FactorID INTEGER NOT NULL,
    Success BIT NOT NULL,
    Status NVARCHAR(100) NULL
);

-- The amounts a row prints: TotalPrice = quantity x unit price; DiscontTotal = after the row's
-- discount and additions (Haml); MaliatAvarez = tax and duties on that; GrandTotal = both.
CREATE VIEW ViwAccFactorDetail AS
SELECT r.*, r.DiscontTotal + r.MaliatAvarez AS GrandTotal, r.DiscontTotal + r.MaliatAvarez AS SumInFactor
FROM (SELECT t.*, ROUND(t.DiscontTotal * (COALESCE(t.Maliat, 0) + COALESCE(t.Avarez, 0)) / 100, 0) AS MaliatAvarez
      FROM (SELECT d.ID, d.FactorID, d.OrderTotalID, d.OrderControlID, d.OrderDetailID1, d.OrderDetailID2,
                   a.Code AS OrderCode, a.Title AS OrderTitle, d.UnitName, d.Unit2Name, d.Request, d.Value2,
                   d.NetPrice, d.Discont, d.Maliat, d.Avarez, d.Haml, d.Width, d.Lenght, d.Heigh, d.ZowjKol,
                   d.ZowjInUnit, d.Request * d.NetPrice AS TotalPrice,
                   d.Request * d.NetPrice - COALESCE(d.Discont, 0) + d.Haml AS DiscontTotal
            FROM AccFactorDetail d
            LEFT JOIN AccList a ON a.TotalID = d.OrderTotalID AND a.ControlID = d.OrderControlID
                 AND a.DetailID1 = d.OrderDetailID1 AND a.DetailID2 = d.OrderDetailID2) t) r;
