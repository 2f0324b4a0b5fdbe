-- The tests' own users: saver saves a valid step 2 into cart 103; broken's profile names cart 999,
-- which does not exist, so its save reports -1.
INSERT INTO Users (UserID, LoginName, UniqueIdentifierID, CartID, PromotionID) VALUES
    ('6f1c2a52-0c4e-4d55-9a1e-3b8f0e7d1a04', 'saver', 1004, 103, 1),
    ('6f1c2a52-0c4e-4d55-9a1e-3b8f0e7d1a05', 'broken', 1005, 999, 1);

INSERT INTO Carts (CartID) VALUES (103);
