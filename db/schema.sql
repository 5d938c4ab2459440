-- The tables that the pages read and write, with only the columns their SQL names, and sample
-- master data (kept by the rest of the POS system) so that every page can be tried.
CREATE TABLE materialgroup (
  materialgroupid INT PRIMARY KEY,
  materialgroupname VARCHAR(100) NOT NULL,
  deleted TINYINT NOT NULL DEFAULT 0
);
CREATE TABLE materialdept (
  materialdeptid INT PRIMARY KEY,
  materialgroupid INT NOT NULL,
  materialdeptname VARCHAR(100) NOT NULL,
  deleted TINYINT NOT NULL DEFAULT 0
);
CREATE TABLE unitsmall (
  unitsmallid INT PRIMARY KEY
);
CREATE TABLE unitlarge (
  unitlargeid INT PRIMARY KEY,
  unitlargename VARCHAR(100) NOT NULL
);
CREATE TABLE unitratio (
  unitsmallid INT NOT NULL,
  unitlargeid INT NOT NULL,
  deleted TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (unitsmallid, unitlargeid)
);
CREATE TABLE materials (
  materialid INT PRIMARY KEY,
  materialcode VARCHAR(20) NOT NULL,
  materialname VARCHAR(100) NOT NULL,
  materialdeptid INT NOT NULL,
  unitsmallid INT NOT NULL,
  deleted TINYINT NOT NULL DEFAULT 0
);
CREATE TABLE MaterialYieldSetting (
  MaterialID INT NOT NULL,
  ReceiveLargeAmount DECIMAL(18,2) NOT NULL,
  YieldLargeAmount DECIMAL(18,2) NOT NULL,
  MaterialUnitLargeID INT NOT NULL
);

-- Drinks has no department.
INSERT INTO materialgroup VALUES (1,'Meat',0),(2,'Vegetables',0),(3,'Drinks',0);
INSERT INTO materialdept VALUES (1,1,'Pork',0),(2,1,'Chicken',0),(3,2,'Leafy',0);
INSERT INTO unitsmall VALUES (1),(2),(3);
INSERT INTO unitlarge VALUES (1,'Kilogram'),(2,'Box'),(3,'Crate');
-- Small unit 2 to Crate is deleted, so Chicken breast offers Box alone.
INSERT INTO unitratio VALUES (1,1,0),(1,2,0),(2,2,0),(2,3,1),(3,1,0);
INSERT INTO materials VALUES
  (1,'M001','Pork belly',1,1,0),(2,'M002','Pork loin',1,1,0),(3,'M003','Chicken breast',2,2,0),
  (4,'M004','Lettuce',3,3,0),(5,'M005','Cabbage',3,3,0);
INSERT INTO MaterialYieldSetting VALUES (1,10,8.5,1);
