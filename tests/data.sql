-- Rows of the page's tests. Dates follow today: this month, and days of last year.
USE inventory;
DELETE FROM productlevel;
DELETE FROM staffroleinventory;
DELETE FROM document;

INSERT INTO productlevel VALUES (1, 'Main Store'), (2, 'Kitchen'), (3, 'Bar');

-- role 1: inventories 1 and 3 for prefinish documents, 1 and 2 for receipts; role 2: none
INSERT INTO staffroleinventory VALUES (1, 1, 12), (1, 3, 12), (1, 1, 2), (1, 2, 2);

SET @first = DATE_FORMAT(CURDATE(), '%Y-%m-01');
SET @march10 = MAKEDATE(YEAR(CURDATE()) - 1, 1) + INTERVAL 2 MONTH + INTERVAL 9 DAY;
SET @jan15 = MAKEDATE(YEAR(CURDATE()) - 1, 15);

INSERT INTO document (DocumentID, ShopID, DocumentTypeID, DocumentNumber, DocumentDate, DocumentStatus, DocumentNote, ProductLevelID, VendorShopID, DocumentIDRef, DocIDRefShopID, ExtraText1) VALUES
    (101, 1, 12, 'PF-101', @first, 2, 'first of month', 1, NULL, NULL, NULL, 'LOT-A'),
    (102, 1, 12, 'PF-102', CURDATE(), 2, 'today', 1, NULL, NULL, NULL, NULL),
    (103, 1, 12, 'PF-103', CURDATE(), 2, 'other inventory', 2, NULL, NULL, NULL, NULL),
    (104, 1, 12, 'PF-104', CURDATE(), 1, 'other status', 1, NULL, NULL, NULL, NULL),
    (105, 1, 12, 'PF-105', @first - INTERVAL 1 DAY, 2, 'last month', 1, NULL, NULL, NULL, NULL),
    (106, 1, 12, 'PF-106', @march10, 2, 'other type', 1, NULL, NULL, NULL, NULL),
    (201, 1, 1, 'PO-201', @march10, 3, 'completed order', 1, NULL, NULL, NULL, NULL),
    (202, 1, 1, 'PO-202', @march10, 2, 'open order', 1, NULL, NULL, NULL, NULL),
    (301, 1, 2, 'RO-301', @march10, 2, 'received', 1, 1, 201, 1, 'LOT-R'),
    (302, 1, 2, 'RO-302', @march10, 2, 'order not completed', 1, 1, 202, 1, NULL);

-- 2001 prefinish documents of inventory 3: two pages
SET max_recursive_iterations = 2001;
INSERT INTO document (DocumentID, ShopID, DocumentTypeID, DocumentNumber, DocumentDate, DocumentStatus, ProductLevelID)
WITH RECURSIVE n AS (SELECT 1 AS i UNION ALL SELECT i + 1 FROM n WHERE i < 2001)
SELECT 1000 + i, 3, 12, CONCAT('BAR-', i), @jan15, 2, 3 FROM n;
