-- The dailysales database that the program writes to, directly or through the web service.
-- The web service sends every value as quoted text, so flags and the update folder time are text.
CREATE DATABASE IF NOT EXISTS `dailysales`;
USE `dailysales`;

CREATE TABLE IF NOT EXISTS `tblresto` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `ComputerName` VARCHAR(255),
  `LastUpdateFolder` VARCHAR(255),
  `LastUpdateFolderTime` VARCHAR(50),
  `LastWrite` DATETIME,
  `RestoName` VARCHAR(255),
  `RestoNumber` VARCHAR(50),
  `RunningVersion` VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS `tblrestosales` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `tblResto_ID` INT,
  `MyDate` DATE,
  `Opening` DOUBLE,
  `Closing` DOUBLE,
  `Deposit` DOUBLE,
  `HS` DOUBLE,
  `PS` DOUBLE,
  `Labour` DOUBLE,
  `RestoClosed` VARCHAR(5)
);

CREATE TABLE IF NOT EXISTS `tblfiles` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `tblresto_id` INT,
  `MyDate` DATE,
  `CashSheetDate` DATETIME,
  `CashSheetFileName` VARCHAR(50),
  `CashSheetSize` BIGINT,
  `HourlyDate` DATETIME,
  `HourlyFileName` VARCHAR(50),
  `HourlySize` BIGINT,
  `LabourDate` DATETIME,
  `LabourFileName` VARCHAR(50),
  `LabourSize` BIGINT,
  `ProductDate` DATETIME,
  `ProductFileName` VARCHAR(50),
  `ProductSize` BIGINT
);

-- Holds one row: the latest version and where its exe is downloaded from.
CREATE TABLE IF NOT EXISTS `tblVersion` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `LatestMajor` INT,
  `LatestMinor` INT,
  `LatestBuild` INT,
  `LatestRevision` INT,
  `LatestExeLocation` VARCHAR(255)
);
