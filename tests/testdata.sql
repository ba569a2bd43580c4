-- The tests' data: empties the tables and loads a small set, dated relative to today.
TRUNCATE ProgramSetting; TRUNCATE StaffRole; TRUNCATE Staffs; TRUNCATE Shops; TRUNCATE StaffRoleShop;
TRUNCATE MaterialGroup; TRUNCATE MaterialDept; TRUNCATE Materials;
TRUNCATE DocumentBatch; TRUNCATE BatchMaterial; TRUNCATE PrefinishRecipe;

INSERT INTO ProgramSetting VALUES (1, 2, 1);
INSERT INTO StaffRole VALUES (2, 1, 1, 1);
INSERT INTO Staffs VALUES (2, 'Somchai', 'Jaidee', 2);
INSERT INTO Shops VALUES (1), (2);
INSERT INTO StaffRoleShop VALUES (2, 1), (2, 2);

INSERT INTO MaterialGroup VALUES (1, 'Dry goods'), (2, 'Fresh');
INSERT INTO MaterialDept VALUES (1, 1, 'Rice'), (2, 1, 'Flour'), (3, 2, 'Meat');
INSERT INTO Materials VALUES
  (1, 'M001', 'Jasmine rice', 1, 'Bag'), (2, 'M002', 'Wheat flour', 2, 'Sack'), (3, 'M003', 'Pork', 3, 'Kg'),
  (4, 'P001', 'Pork dumpling', 3, 'Box'), (5, 'P002', 'Fried rice kit', 1, 'Set');
-- prefinish P001 and P002 by their raw materials
INSERT INTO PrefinishRecipe VALUES (4, 2, 0.5), (4, 3, 0.25), (5, 1, 0.15), (5, 3, 0.3);

-- batches of type 3 in inventory 1, and others that a search must leave out
INSERT INTO DocumentBatch VALUES
  (1, 1, 3, 1, 'PK-001', CURDATE() - INTERVAL 3 DAY, CURDATE() + INTERVAL 1 DAY, 3, 'first <b>fragile</b>', 2),
  (2, 1, 3, 1, 'PK-002', CURDATE() - INTERVAL 2 DAY, NULL, 3, 'second', 2),
  (3, 1, 3, 1, 'PK-003', CURDATE() - INTERVAL 1 DAY, NULL, 4, 'approved', 2),
  (1, 2, 3, 1, 'PK-001B', CURDATE() - INTERVAL 1 DAY, NULL, 99, 'void', 2),
  (4, 1, 5, 1, 'OT-004', CURDATE() - INTERVAL 1 DAY, NULL, 3, 'other type', 2),
  (5, 1, 3, 2, 'IN-005', CURDATE() - INTERVAL 1 DAY, NULL, 3, 'other inventory', 2),
  (6, 1, 3, 1, 'OLD-006', CURDATE() - INTERVAL 2 MONTH, NULL, 3, 'too old', 2),
  (7, 1, 3, 1, 'NEW-007', CURDATE(), NULL, 0, 'new', 2);

-- requested materials: batch, batch shop, requesting shop, material, amount
INSERT INTO BatchMaterial VALUES
  (1, 1, 1, 1, 1000), (1, 1, 2, 1, 230), (1, 1, 1, 3, 2.5), (1, 1, 1, 4, 4),
  (2, 1, 1, 1, 4.5), (2, 1, 1, 2, 3), (2, 1, 1, 5, 10),
  (1, 2, 1, 1, 100);
