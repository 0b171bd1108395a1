-- The POS database: the tables and procedures that BusinessObjects and MimeFen use.
CREATE DATABASE IF NOT EXISTS redtail;
USE redtail;

CREATE OR REPLACE TABLE tbltax (
  Tax1Name VARCHAR(20), Tax2Name VARCHAR(20), Tax1Rate DECIMAL(8,4), Tax2Rate DECIMAL(8,4),
  TaxOnTax TINYINT(1), TaxNo INT
);

CREATE OR REPLACE TABLE tblwoocom (
  `Type` TEXT, `SKU` TEXT, `Name` TEXT, `Published` TEXT, `IsFeatured` TEXT,
  `VisibilityinCatalog` TEXT, `ShortDescription` TEXT, `Description` TEXT,
  `DateSalePriceStarts` TEXT, `DateSalePriceEnds` TEXT, `TaxStatus` TEXT, `TaxClass` TEXT,
  `InStock` TEXT, `Stock` TEXT, `LowStockAmount` TEXT, `BackOrdersAllowed` TEXT,
  `SoldIndividually` TEXT, `Weight` TEXT, `Length` TEXT, `Width` TEXT, `Height` TEXT,
  `AllowCustomerReviews` TEXT, `PurchaseNote` TEXT, `SalePrice` TEXT, `RegularPrice` TEXT,
  `Categories` TEXT, `Tags` TEXT, `ShippingClass` TEXT, `Images` TEXT, `DownloadLimit` TEXT,
  `DownloadExpiryDays` TEXT, `Parent` TEXT, `GroupedProducts` TEXT, `UpSells` TEXT,
  `CrossSells` TEXT, `ExternalURL` TEXT, `ButtonText` TEXT, `Position` TEXT
);

-- Amounts per merchant and date, totalled by usp_ARMGCSAmt.
CREATE OR REPLACE TABLE tblrmgcs (
  MerchantID VARCHAR(20), TransDate DATETIME, Amount DECIMAL(12,2)
);

-- The settings row.
CREATE OR REPLACE TABLE tblcr (
  OnlineAddress VARCHAR(255)
);

CREATE OR REPLACE TABLE tblevents (
  EventID INT AUTO_INCREMENT PRIMARY KEY, EventDate TIMESTAMP DEFAULT CURRENT_TIMESTAMP,
  AppCode VARCHAR(3), ModuleCode VARCHAR(3), EventType VARCHAR(20), EventSource VARCHAR(20),
  Message TEXT, ComputerName VARCHAR(50), ExceptionText TEXT, Flagged INT, OnlineID INT
);

CREATE OR REPLACE TABLE tblorders (
  OrderNumber INT NOT NULL PRIMARY KEY, Source VARCHAR(30), ReadyTime DATETIME, CustomerID INT,
  Company VARCHAR(45), FirstName VARCHAR(20), LastName VARCHAR(35), Address1 VARCHAR(40),
  Address2 VARCHAR(40), City VARCHAR(35), State VARCHAR(20), Country VARCHAR(20), Zip VARCHAR(20),
  Phone VARCHAR(10), PhoneExt VARCHAR(10), TableNo INT, Guests INT, TakenBy VARCHAR(20),
  ServerName VARCHAR(20), Charges DECIMAL(12,4), Paid INT, Discount DECIMAL(12,4),
  Deposit DECIMAL(12,4), Status VARCHAR(20), Voided TINYINT(1), Tendered DECIMAL(12,4),
  ChangeDue DECIMAL(12,4), StationNo INT, Notes VARCHAR(255), ShipCompany VARCHAR(45),
  ShipFirstName VARCHAR(20), ShipLastName VARCHAR(35), ShipAddress1 VARCHAR(40),
  ShipAddress2 VARCHAR(40), ShipCity VARCHAR(35), ShipState VARCHAR(20), ShipCountry VARCHAR(20),
  ShipZip VARCHAR(20), ShipPhone VARCHAR(10), Tax1Name VARCHAR(10), Tax2Name VARCHAR(10),
  PaymentType VARCHAR(20), PaymentRef VARCHAR(45), AuthCode VARCHAR(20), DateCreated DATETIME,
  DateModified DATETIME, ModifiedBy VARCHAR(20), PrintCount INT, Taxable TINYINT(1),
  Email VARCHAR(75), AltEmail VARCHAR(75), Channel VARCHAR(20), Gratuity DECIMAL(12,4),
  SubTotal DECIMAL(12,4), Reference VARCHAR(45), Memo VARCHAR(255), OnlineDate DATETIME,
  OnlineID INT, ProjectTitle TEXT, Tax1 DECIMAL(12,4), Tax2 DECIMAL(12,4),
  AllowText TINYINT(1), Tip DECIMAL(12,4), ComputerName VARCHAR(50)
);

CREATE OR REPLACE TABLE tblorderdetails (
  DetailID INT AUTO_INCREMENT PRIMARY KEY, SeatNo INT, OrderNumber INT, Quantity DECIMAL(12,4),
  OrigQuantity DECIMAL(12,4), ItemID VARCHAR(18), Description VARCHAR(100), Size VARCHAR(20),
  CategoryID INT, Voided TINYINT(1), Price DECIMAL(12,4), Tax1Charge DECIMAL(12,4),
  Tax2Charge DECIMAL(12,4), Discount DECIMAL(12,4), Discounted TINYINT(1), Cost DECIMAL(12,4),
  Surcharge DECIMAL(12,4), KitchenNo INT, Printed TINYINT(1), Sent TINYINT(1), CourseNo INT,
  Comped TINYINT(1), Sequence INT, Tax1Applies TINYINT(1), EmployeeID INT, SplitNo INT,
  Notes VARCHAR(255), Tax2Applies TINYINT(1), GroupNo INT, PrinterNo INT,
  Instructions VARCHAR(255), DiscountPercent DECIMAL(12,4), OrigPrice DECIMAL(12,4), Points INT,
  Weight DECIMAL(12,4), Weighed TINYINT(1), Unit VARCHAR(10), Returned TINYINT(1),
  UnitQuantity DECIMAL(12,4), PriceLevel INT, Barcode VARCHAR(20), ListPrice DECIMAL(12,4),
  Department VARCHAR(20), Category VARCHAR(20), KitchenQuantity DECIMAL(12,4),
  Multiplier DECIMAL(12,4), Tax1Rate DECIMAL(12,4), Tax2Rate DECIMAL(12,4), Tax3Rate DECIMAL(12,4),
  LineNo INT, ParentLineNo INT, ReasonID INT, DateCreated DATETIME, DateModified DATETIME,
  ModifiedBy VARCHAR(20), OrigOrderNumber INT, SerialNo VARCHAR(20), Reference VARCHAR(45),
  Refunded TINYINT(1), Memo VARCHAR(255)
);

DELIMITER //
CREATE OR REPLACE PROCEDURE usp_SelectTaxs()
  SELECT Tax1Name, Tax2Name, Tax1Rate, Tax2Rate, TaxOnTax, TaxNo FROM tbltax//

CREATE OR REPLACE PROCEDURE usp_DeleteWooCom()
  DELETE FROM tblwoocom//

CREATE OR REPLACE PROCEDURE usp_ARMGCSAmt(iBDate DATETIME, iEDate DATETIME, iMID VARCHAR(20))
  SELECT IFNULL(SUM(Amount), 0) FROM tblrmgcs
  WHERE MerchantID = iMID AND TransDate BETWEEN iBDate AND iEDate//
DELIMITER ;
