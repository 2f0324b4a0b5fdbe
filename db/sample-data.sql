-- Sample data for promotion 1. Users: alice has a cart and the promotion, bob a cart saved with a
-- dealer, carol neither.

INSERT INTO Dealers VALUES
    (1, 1, 'Ohio', 'Columbus', 'Tire Town', '12 High St', '2020-01-01', '2099-12-31'),
    (2, 1, 'Ohio', 'Columbus', 'Tire Town', '400 Broad St', '2020-01-01', '2099-12-31'),
    (3, 1, 'Ohio', 'Columbus', 'Wheel Works', '8 Main St', '2020-01-01', '2099-12-31'),
    (4, 1, 'Ohio', 'Columbus', 'Other', 'Other...', '2020-01-01', '2099-12-31'),
    (5, 1, 'Ohio', 'Dayton', 'Dayton Tire', '77 Oak Ave', '2020-01-01', '2099-12-31'),
    (6, 1, 'Ohio', 'Dayton', 'Summer Tires', '3 Elm St', '2026-07-01', '2099-12-31'),
    (7, 1, 'Texas', 'Austin', 'Lone Star Tire', '1 Congress Ave', '2020-01-01', '2099-12-31');

INSERT INTO TireSizes VALUES
    (1, 1, 'Trail Grip', '225/65R17'),
    (2, 1, 'Trail Grip', '235/60R18'),
    (3, 1, 'City Cruiser', '205/55R16');

INSERT INTO VehicleYears VALUES (1, 1, '2024'), (2, 1, '2025');

INSERT INTO VehicleMakes VALUES (1, 'Ford'), (2, 'Honda'), (3, 'Toyota');

INSERT INTO VehicleModels VALUES
    (1, 1, 1, 'Escape'),
    (2, 1, 1, 'F-150'),
    (3, 1, 2, 'Civic'),
    (4, 2, 3, 'Camry'),
    (5, 2, 1, 'Explorer');

INSERT INTO Users (UserID, LoginName, UniqueIdentifierID, CartID, PromotionID) VALUES
    ('6f1c2a52-0c4e-4d55-9a1e-3b8f0e7d1a01', 'alice', 1001, 101, 1),
    ('6f1c2a52-0c4e-4d55-9a1e-3b8f0e7d1a02', 'bob', 1002, 102, 1),
    ('6f1c2a52-0c4e-4d55-9a1e-3b8f0e7d1a03', 'carol', 1003, 0, 0);

INSERT INTO Carts (CartID) VALUES (101);
INSERT INTO Carts VALUES (102, 2, '', 'INV-2002', '2026-11-20', NULL, 'Trail Grip', '235/60R18', 2, 3, 4);
