-- The tables of step 2 and one stored procedure for each call of the presenters and the profile.
-- Every list is for one promotion.

CREATE TABLE Users (
    UserID CHAR(36) NOT NULL PRIMARY KEY,
    LoginName VARCHAR(100) NOT NULL UNIQUE,
    UniqueIdentifierID INT NOT NULL,
    CartID INT NOT NULL DEFAULT 0,
    PromotionID INT NOT NULL DEFAULT 0,
    SubmissionID INT NOT NULL DEFAULT 0
);

-- One row a dealer location; a dealer takes part from StartDate to EndDate.
CREATE TABLE Dealers (
    DealerID INT NOT NULL PRIMARY KEY,
    PromotionID INT NOT NULL,
    State VARCHAR(50) NOT NULL,
    City VARCHAR(100) NOT NULL,
    DealerName VARCHAR(100) NOT NULL,
    Location VARCHAR(200) NOT NULL,
    StartDate DATE NOT NULL,
    EndDate DATE NOT NULL
);

CREATE TABLE TireSizes (
    TireSizeID INT NOT NULL PRIMARY KEY,
    PromotionID INT NOT NULL,
    TireModel VARCHAR(100) NOT NULL,
    TireSize VARCHAR(50) NOT NULL
);

CREATE TABLE VehicleYears (
    VehicleYearID INT NOT NULL PRIMARY KEY,
    PromotionID INT NOT NULL,
    YearName VARCHAR(4) NOT NULL
);

CREATE TABLE VehicleMakes (
    VehicleMakeID INT NOT NULL PRIMARY KEY,
    MakeName VARCHAR(50) NOT NULL
);

-- A model is made by one make in one year.
CREATE TABLE VehicleModels (
    VehicleModelID INT NOT NULL PRIMARY KEY,
    VehicleYearID INT NOT NULL,
    VehicleMakeID INT NOT NULL,
    ModelName VARCHAR(50) NOT NULL
);

CREATE TABLE Carts (
    CartID INT NOT NULL PRIMARY KEY,
    DealerID INT NULL,
    DealerNameOther VARCHAR(100) NULL,
    InvoiceNumber VARCHAR(50) NULL,
    PurchaseDate DATE NULL,
    TireSizeID INT NULL,
    TireModelOther VARCHAR(100) NULL,
    TireSizeOther VARCHAR(50) NULL,
    VehicleYearID INT NULL,
    VehicleMakeID INT NULL,
    VehicleModelID INT NULL
);

DELIMITER //

CREATE PROCEDURE GetProfile(IN p_LoginName VARCHAR(100))
    SELECT CartID, PromotionID, SubmissionID FROM Users WHERE LoginName = p_LoginName//

CREATE PROCEDURE SaveProfile(IN p_LoginName VARCHAR(100), IN p_CartID INT, IN p_PromotionID INT, IN p_SubmissionID INT)
    UPDATE Users SET CartID = p_CartID, PromotionID = p_PromotionID, SubmissionID = p_SubmissionID
    WHERE LoginName = p_LoginName//

CREATE PROCEDURE GetUserInformation(IN p_LoginName VARCHAR(100))
    SELECT UserID FROM Users WHERE LoginName = p_LoginName//

CREATE PROCEDURE GetUniqueIdentifierID(IN p_UserID CHAR(36))
    SELECT UniqueIdentifierID FROM Users WHERE UserID = p_UserID//

CREATE PROCEDURE GetDealerStates(IN p_PromotionID INT)
    SELECT DISTINCT State AS Value, State AS Text FROM Dealers
    WHERE PromotionID = p_PromotionID ORDER BY State//

CREATE PROCEDURE GetDealerCities(IN p_PromotionID INT, IN p_DealerState VARCHAR(50))
    SELECT DISTINCT City AS Value, City AS Text FROM Dealers
    WHERE PromotionID = p_PromotionID AND State = p_DealerState ORDER BY City//

CREATE PROCEDURE GetDealerNames(IN p_PromotionID INT, IN p_DealerState VARCHAR(50), IN p_DealerCity VARCHAR(100), IN p_PurchaseDate DATE)
    SELECT DISTINCT DealerName AS Value, DealerName AS Text FROM Dealers
    WHERE PromotionID = p_PromotionID AND State = p_DealerState AND City = p_DealerCity
      AND p_PurchaseDate BETWEEN StartDate AND EndDate
    ORDER BY DealerName//

CREATE PROCEDURE GetDealerLocations(IN p_PromotionID INT, IN p_DealerState VARCHAR(50), IN p_DealerCity VARCHAR(100), IN p_DealerName VARCHAR(100), IN p_PurchaseDate DATE)
    SELECT DealerID, Location AS DealerDisplay FROM Dealers
    WHERE PromotionID = p_PromotionID AND State = p_DealerState AND City = p_DealerCity
      AND DealerName = p_DealerName AND p_PurchaseDate BETWEEN StartDate AND EndDate
    ORDER BY Location//

CREATE PROCEDURE GetTireModels(IN p_PromotionID INT)
    SELECT DISTINCT TireModel AS Value, TireModel AS Text FROM TireSizes
    WHERE PromotionID = p_PromotionID ORDER BY TireModel//

CREATE PROCEDURE GetTireSizes(IN p_PromotionID INT, IN p_TireModel VARCHAR(100))
    SELECT TireSizeID AS Value, TireSize AS Text FROM TireSizes
    WHERE PromotionID = p_PromotionID AND TireModel = p_TireModel ORDER BY TireSize//

CREATE PROCEDURE GetVehicleYears(IN p_PromotionID INT)
    SELECT VehicleYearID AS Value, YearName AS Text FROM VehicleYears
    WHERE PromotionID = p_PromotionID ORDER BY YearName DESC//

CREATE PROCEDURE GetVehicleMakes(IN p_PromotionID INT, IN p_VehicleYearID INT)
    SELECT DISTINCT mk.VehicleMakeID AS Value, mk.MakeName AS Text
    FROM VehicleModels m
    JOIN VehicleMakes mk ON mk.VehicleMakeID = m.VehicleMakeID
    JOIN VehicleYears y ON y.VehicleYearID = m.VehicleYearID
    WHERE y.PromotionID = p_PromotionID AND m.VehicleYearID = p_VehicleYearID
    ORDER BY mk.MakeName//

CREATE PROCEDURE GetVehicleModels(IN p_PromotionID INT, IN p_VehicleMakeID INT, IN p_VehicleYearID INT)
    SELECT m.VehicleModelID AS Value, m.ModelName AS Text
    FROM VehicleModels m
    JOIN VehicleYears y ON y.VehicleYearID = m.VehicleYearID
    WHERE y.PromotionID = p_PromotionID AND m.VehicleMakeID = p_VehicleMakeID AND m.VehicleYearID = p_VehicleYearID
    ORDER BY m.ModelName//

-- Selects the cart's ID when the cart was saved, -1 when there is no such cart.
CREATE PROCEDURE SaveStep2Data(IN p_CartID INT, IN p_DealerID INT, IN p_DealerNameOther VARCHAR(100),
    IN p_InvoiceNumber VARCHAR(50), IN p_PurchaseDate DATE, IN p_TireSizeID INT, IN p_TireModelOther VARCHAR(100),
    IN p_TireSizeOther VARCHAR(50), IN p_VehicleYearID INT, IN p_VehicleMakeID INT, IN p_VehicleModelID INT)
BEGIN
    IF EXISTS (SELECT 1 FROM Carts WHERE CartID = p_CartID) THEN
        UPDATE Carts SET DealerID = p_DealerID, DealerNameOther = p_DealerNameOther,
            InvoiceNumber = p_InvoiceNumber, PurchaseDate = p_PurchaseDate, TireSizeID = p_TireSizeID,
            TireModelOther = p_TireModelOther, TireSizeOther = p_TireSizeOther, VehicleYearID = p_VehicleYearID,
            VehicleMakeID = p_VehicleMakeID, VehicleModelID = p_VehicleModelID
        WHERE CartID = p_CartID;
        SELECT p_CartID AS CartID;
    ELSE
        SELECT -1 AS CartID;
    END IF;
END//

-- A row only for a cart saved with a dealer of the promotion.
CREATE PROCEDURE GetStep2SavedData(IN p_PromotionID INT, IN p_CartID INT)
    SELECT c.CartID, c.DealerID, d.State AS DealerState, d.City AS DealerCity, d.DealerName,
        c.InvoiceNumber, c.PurchaseDate, c.TireModelOther, c.TireSizeOther,
        c.VehicleYearID, c.VehicleMakeID, c.VehicleModelID
    FROM Carts c
    JOIN Dealers d ON d.DealerID = c.DealerID AND d.PromotionID = p_PromotionID
    WHERE c.CartID = p_CartID//

DELIMITER ;
