-- Tables of the packing management summary (MariaDB / MySQL).
CREATE TABLE IF NOT EXISTS ProgramSetting (
  SettingID INT NOT NULL PRIMARY KEY,
  QtyDecimal INT NOT NULL,
  HasPrefinishFeature TINYINT(1) NOT NULL
);
INSERT IGNORE INTO ProgramSetting (SettingID, QtyDecimal, HasPrefinishFeature) VALUES (1, 2, 0);

CREATE TABLE IF NOT EXISTS StaffRole (
  StaffRoleID INT NOT NULL PRIMARY KEY,
  CanPO TINYINT(1) NOT NULL DEFAULT 0,
  CanApprove TINYINT(1) NOT NULL DEFAULT 0,
  CanCancel TINYINT(1) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS Staffs (
  StaffID INT NOT NULL PRIMARY KEY,
  StaffFirstName VARCHAR(100) NOT NULL,
  StaffLastName VARCHAR(100) NOT NULL,
  StaffRoleID INT NOT NULL
);

CREATE TABLE IF NOT EXISTS Shops (
  ShopID INT NOT NULL PRIMARY KEY
);

-- the shops that a staff role may use
CREATE TABLE IF NOT EXISTS StaffRoleShop (
  StaffRoleID INT NOT NULL,
  ShopID INT NOT NULL,
  PRIMARY KEY (StaffRoleID, ShopID)
);

CREATE TABLE IF NOT EXISTS MaterialGroup (
  MaterialGroupID INT NOT NULL PRIMARY KEY,
  MaterialGroupName VARCHAR(100) NOT NULL
);

CREATE TABLE IF NOT EXISTS MaterialDept (
  MaterialDeptID INT NOT NULL PRIMARY KEY,
  MaterialGroupID INT NOT NULL,
  MaterialDeptName VARCHAR(100) NOT NULL
);

CREATE TABLE IF NOT EXISTS Materials (
  MaterialID INT NOT NULL PRIMARY KEY,
  MaterialCode VARCHAR(50) NOT NULL,
  MaterialName VARCHAR(200) NOT NULL,
  MaterialDeptID INT NOT NULL,
  UnitLargeName VARCHAR(50) NOT NULL
);

CREATE TABLE IF NOT EXISTS DocumentBatch (
  DocumentBatchID INT NOT NULL,
  DocumentShopID INT NOT NULL,
  DocumentTypeID INT NOT NULL,
  InventoryID INT NOT NULL,
  BatchNumber VARCHAR(50) NOT NULL,
  BatchDate DATE NOT NULL,
  BatchDeliveryDate DATE NULL,
  BatchStatus INT NOT NULL,
  BatchNote VARCHAR(255) NULL,
  StaffID INT NOT NULL,
  PRIMARY KEY (DocumentBatchID, DocumentShopID)
);

-- the materials that each batch requests, by requesting shop
CREATE TABLE IF NOT EXISTS BatchMaterial (
  DocumentBatchID INT NOT NULL,
  DocumentShopID INT NOT NULL,
  RequestShopID INT NOT NULL,
  MaterialID INT NOT NULL,
  Amount DECIMAL(18, 4) NOT NULL,
  PRIMARY KEY (DocumentBatchID, DocumentShopID, RequestShopID, MaterialID)
);

-- standard recipes: raw material amount per unit of a prefinish material
CREATE TABLE IF NOT EXISTS PrefinishRecipe (
  PrefinishMaterialID INT NOT NULL,
  MaterialID INT NOT NULL,
  Amount DECIMAL(18, 4) NOT NULL,
  PRIMARY KEY (PrefinishMaterialID, MaterialID)
);
