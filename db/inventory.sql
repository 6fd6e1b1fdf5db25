CREATE OR REPLACE DATABASE inventory CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'inventory'@'127.0.0.1' IDENTIFIED BY 'inventory';
GRANT SELECT ON inventory.* TO 'inventory'@'127.0.0.1';
USE inventory;
CREATE TABLE Inventory (InventoryID INT PRIMARY KEY, InventoryName VARCHAR(100) NOT NULL);
CREATE TABLE StaffRoleInventory (StaffRoleID INT, DocumentTypeID INT, InventoryID INT, PRIMARY KEY (StaffRoleID, DocumentTypeID, InventoryID));
CREATE TABLE Document (DocumentID INT, ShopID INT, DocumentTypeID INT NOT NULL, InventoryID INT NOT NULL, DocumentNumber VARCHAR(20) NOT NULL,
  DocumentDate DATE NOT NULL, DocumentStatus INT NOT NULL, DocumentNote VARCHAR(255) NOT NULL DEFAULT '', PRIMARY KEY (DocumentID, ShopID));
INSERT INTO Inventory VALUES (1, 'Main Warehouse'), (2, 'Kitchen'), (3, 'Bar');
INSERT INTO StaffRoleInventory VALUES (1, 12, 1), (1, 12, 2), (2, 1, 3);
INSERT INTO Document SELECT seq, 1, 12, 1, CONCAT('PF-', LPAD(seq, 4, '0')), CURDATE() - INTERVAL (seq MOD DAY(CURDATE())) DAY, 1, CONCAT('Batch ', seq) FROM seq_1_to_60;
INSERT INTO Document VALUES
  (61, 1, 12, 1, 'PF-0061', CURDATE(), 2, 'Waiting for approval'),
  (62, 1, 12, 1, 'PF-0062', CURDATE() - INTERVAL DAY(CURDATE()) - 1 DAY, 3, 'Cancelled'),
  (63, 2, 12, 2, 'PF-0063', CURDATE(), 1, 'Kitchen <prep> & sauce'),
  (64, 1, 12, 1, 'PF-0064', LAST_DAY(CURDATE() - INTERVAL 1 MONTH), 1, 'Last month'),
  (65, 1, 1, 1, 'RO-0065', CURDATE(), 1, 'Another document type');
