-- Example rows for the two example reports; report option 3 is the one the README's start command uses.
INSERT INTO BOM50703 VALUES ('Sales Summary', 'Sales', 0, 1, 1);
INSERT INTO BOM50703 VALUES ('Inventory Listing', 'Inventory', 75, 0, 0);
INSERT INTO BOM50705 VALUES ('Sales Summary', 'Region', 'String');
INSERT INTO BOM50705 VALUES ('Sales Summary', 'Period', 'String');
INSERT INTO BOM50705 VALUES ('Sales Summary', 'Salesperson', 'String');
INSERT INTO BOM50705 VALUES ('Sales Summary', 'StartDate', 'Date');
INSERT INTO BOM50705 VALUES ('Sales Summary', 'Territory', 'String');
INSERT INTO BOM50706 VALUES ('3', 'Sales Summary', 'Region', 'East', 'West');
INSERT INTO BOM50706 VALUES ('3', 'Sales Summary', 'Period', '2026-01', '2026-03');
INSERT INTO BOM50706 VALUES ('3', 'Sales Summary', 'Period', '2026-07', '2026-09');
INSERT INTO BOM50706 VALUES ('5', 'Sales Summary', 'Salesperson', 'Adams', 'Baker');
