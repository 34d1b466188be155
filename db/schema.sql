-- The database of the search page and its user; loading it again keeps what is there.
CREATE DATABASE IF NOT EXISTS inventory CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'inventory'@'127.0.0.1' IDENTIFIED BY 'inventory';
CREATE USER IF NOT EXISTS 'inventory'@'localhost' IDENTIFIED BY 'inventory';
GRANT SELECT ON inventory.* TO 'inventory'@'127.0.0.1';
GRANT SELECT ON inventory.* TO 'inventory'@'localhost';
USE inventory;

-- inventories
CREATE TABLE IF NOT EXISTS productlevel (
    ProductLevelID INT NOT NULL PRIMARY KEY,
    ProductLevelName VARCHAR(100) NOT NULL
);

-- the inventories that a staff role works with, for each document type
CREATE TABLE IF NOT EXISTS staffroleinventory (
    StaffRoleID INT NOT NULL,
    ProductLevelID INT NOT NULL,
    DocumentTypeID INT NOT NULL,
    PRIMARY KEY (StaffRoleID, ProductLevelID, DocumentTypeID)
);

-- documents: 12 prefinish, 2 received from the purchase order DocumentIDRef/DocIDRefShopID; ExtraText1 is the lot number
CREATE TABLE IF NOT EXISTS document (
    DocumentID INT NOT NULL,
    ShopID INT NOT NULL,
    DocumentTypeID INT NOT NULL,
    DocumentNumber VARCHAR(50) NOT NULL,
    DocumentDate DATE NOT NULL,
    DocumentStatus INT NOT NULL,
    DocumentNote VARCHAR(255),
    ProductLevelID INT NOT NULL,
    VendorShopID INT,
    DocumentIDRef INT,
    DocIDRefShopID INT,
    ExtraText1 VARCHAR(100),
    PRIMARY KEY (DocumentID, ShopID)
);
