-- The stock card page's tables (MariaDB). Re-runnable: creates only what is missing.
SET NAMES utf8mb4;

CREATE TABLE IF NOT EXISTS MaterialGroup (
  MaterialGroupID INT NOT NULL PRIMARY KEY,
  MaterialGroupName VARCHAR(100) NOT NULL,
  Deleted TINYINT NOT NULL DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS MaterialDept (
  MaterialDeptID INT NOT NULL PRIMARY KEY,
  MaterialGroupID INT NOT NULL,
  MaterialDeptName VARCHAR(100) NOT NULL,
  Deleted TINYINT NOT NULL DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS Materials (
  MaterialID INT NOT NULL PRIMARY KEY,
  MaterialDeptID INT NOT NULL,
  MaterialCode VARCHAR(50) NOT NULL,
  MaterialName VARCHAR(200) NOT NULL,
  UnitName VARCHAR(50) NOT NULL DEFAULT '',
  Deleted TINYINT NOT NULL DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS InventoryGroup (
  InventoryGroupID INT NOT NULL PRIMARY KEY,
  InventoryGroupName VARCHAR(100) NOT NULL
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS ProductLevel (
  ProductLevelID INT NOT NULL PRIMARY KEY,
  ProductLevelName VARCHAR(100) NOT NULL,
  InventoryGroupID INT NOT NULL,
  Deleted TINYINT NOT NULL DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS StaffRoleInventory (
  StaffRoleID INT NOT NULL,
  ProductLevelID INT NOT NULL,
  PRIMARY KEY (StaffRoleID, ProductLevelID)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS Staffs (
  StaffID INT NOT NULL PRIMARY KEY,
  StaffFirstName VARCHAR(100) NOT NULL,
  StaffLastName VARCHAR(100) NOT NULL
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS Products (
  ProductID INT NOT NULL PRIMARY KEY,
  ProductCode VARCHAR(50) NOT NULL,
  ProductName VARCHAR(200) NOT NULL,
  Deleted TINYINT NOT NULL DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS ProductComponent (
  ProductID INT NOT NULL,
  MaterialID INT NOT NULL,
  MaterialAmount DECIMAL(18,4) NOT NULL,
  PRIMARY KEY (ProductID, MaterialID)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS Document (
  DocumentID INT NOT NULL PRIMARY KEY,
  ProductLevelID INT NOT NULL,
  DocumentTypeID INT NOT NULL,
  DocumentDate DATETIME NOT NULL
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS DocDetail (
  DocumentID INT NOT NULL,
  MaterialID INT NOT NULL,
  MaterialAmount DECIMAL(18,4) NOT NULL
) DEFAULT CHARSET=utf8mb4;

-- The columns of the stock card: ColumnGroupName is the Thai header, GroupHeader the English one.
CREATE TABLE IF NOT EXISTS StockCardViewColumn (
  ColumnID INT NOT NULL PRIMARY KEY,
  ColumnName VARCHAR(50) NOT NULL,
  ColumnGroupName VARCHAR(100) NOT NULL,
  GroupHeader VARCHAR(100) NOT NULL,
  DocumentTypeID INT NULL,
  MovementInStock INT NOT NULL DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

INSERT IGNORE INTO StockCardViewColumn (ColumnID, ColumnName, ColumnGroupName, GroupHeader, DocumentTypeID, MovementInStock) VALUES
  (1, 'BeginStock', 'ยอดยกมา', 'Brought forward', NULL, 0),
  (2, 'Receive', 'รับเข้า', 'Receive', 1, 1),
  (3, 'TransferOut', 'โอนออก', 'Transfer out', 2, -1),
  (4, 'Sale', 'ขาย', 'Sale', 3, -1),
  (5, 'Waste', 'ของเสีย', 'Waste', 4, -1),
  (6, 'EndStock', 'คงเหลือ', 'Balance', NULL, 0);
