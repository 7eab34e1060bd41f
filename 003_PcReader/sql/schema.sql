-- The CRM database tables modGetPrinters keeps printer and supply rows in (LoadMyPrinter,
-- SaveMyPrinter, SaveMyPrinterSupplies, MyPrinterSupplyID): only the columns the code names.
CREATE DATABASE IF NOT EXISTS `lexmarkbackups`;

CREATE TABLE IF NOT EXISTS `lexmarkbackups`.`tblprinters` (
  `ID` INT AUTO_INCREMENT PRIMARY KEY,
  `tblGroups_ID` INT,
  `SiteName` VARCHAR(255),
  `IpAddress` VARCHAR(64),
  `Model` VARCHAR(255),
  `SerialNumber` VARCHAR(255),
  `LastMessage` TEXT,
  `DownloadDate` DATETIME,
  `SuppliesPage` TEXT,
  `UserName` VARCHAR(255),
  `Password` VARCHAR(255),
  `BrandName` VARCHAR(255),
  `CanaMonGroupName` VARCHAR(255),
  `CanaMonSiteName` VARCHAR(255),
  `FromCanaMon` INT
);

CREATE TABLE IF NOT EXISTS `lexmarkbackups`.`tblprintersupplies` (
  `ID` INT AUTO_INCREMENT PRIMARY KEY,
  `tblPrinters_ID` INT,
  `Descriptor` VARCHAR(255),
  `Percentage` INT
);
