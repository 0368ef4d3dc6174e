-- Sample data: one client, one store, one supplier, a saved order and its pending copy.
INSERT INTO cities VALUES (1, 'Kochi'), (2, 'Chennai');
INSERT INTO stores VALUES (10, 'Gardenix Fresh', 'Door 12', 'MG Road', 'Ernakulam', 1, '682016', '0484-2345678', 'TIN32010', 'CST4411', 'DL-KL-778');
INSERT INTO suppliers VALUES (501, 'Coastal Traders', '4 Harbour Lane', 'Parrys', 'George Town', 2, '600001', '', '9840012345', 'CST9001', 'TIN33077', 'DL-TN-123');
INSERT INTO setup VALUES (1, 'Gardenix', 'Gardenix Retail');
INSERT INTO options VALUES (10, 'POShowMRPValue', 'True');

INSERT INTO poheader VALUES
    (10, '2026-12-01', 42, 'A', false, 501, 0, 'Deliver before noon', NULL, 30, 1100, 134.5, 1234.5, 'anu', 'ravi'),
    (10, '2026-12-01', 42, 'A', true, 501, 0, '', 41, 12, 240, 10, 250, 'anu', '');
INSERT INTO podetail VALUES
    (10, '2026-12-01', 42, 'A', false, 1, 'Basmati Rice 5kg', 'BAG', 10, 2, 4, 60, '5kg', 72.5, 'GST 5%', 630),
    (10, '2026-12-01', 42, 'A', false, 2, 'Sunflower Oil 1L', 'BTL', 12, 0, 5, 25, '1L', 29, 'GST 12%', 285),
    (10, '2026-12-01', 42, 'A', false, 3, 'Tea Dust 250g', 'PKT', 8, 3, 0, 40.5, '250g', 48, 'GST 5%', 319.5),
    (10, '2026-12-01', 42, 'A', true, 1, 'Basmati Rice 5kg', 'BAG', 4, 0, 0, 60, '5kg', 72.5, 'GST 5%', 250);
