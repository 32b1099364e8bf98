-- Empty schema of the patient and visit database Cases.mdb, built with: sqlite3 Cases.mdb < Cases.sql
-- This is the final layout, so the upgrade in AmendDBStructure is skipped (Patient has SSID) and
-- CheckFieldSize finds [Repertorisation File Name] 255 long. The columns that the upgrade's ALTER
-- TABLE adds come last, where it would put them. Types are Jet's, as the OleDb stand-in maps
-- them: LONG -> Int32, DATETIME -> DateTime ('yyyy-MM-dd HH:mm:ss'), CURRENCY -> Decimal,
-- TEXT(n) -> String (ColumnSize n), LONGTEXT = Memo. Text columns are COLLATE NOCASE as in Jet.

CREATE TABLE [Patient] (
  [Unique Id] LONG,
  [First Name] TEXT(50) COLLATE NOCASE,
  [Last Name] TEXT(50) COLLATE NOCASE,
  [Other Names] TEXT(50) COLLATE NOCASE,
  [Address 1] TEXT(255) COLLATE NOCASE,
  [Address 2] TEXT(255) COLLATE NOCASE,
  [City] TEXT(50) COLLATE NOCASE,
  [Zip] TEXT(20) COLLATE NOCASE,
  [Country] TEXT(50) COLLATE NOCASE,
  [Sex] TEXT(1) COLLATE NOCASE,
  [Phone] TEXT(50) COLLATE NOCASE,
  [Cell/Mobile] TEXT(50) COLLATE NOCASE,
  [Email] TEXT(255) COLLATE NOCASE,
  [Notes] LONGTEXT COLLATE NOCASE,
  [Date of Birth] DATETIME,
  [Occupation] varchar(50) NULL COLLATE NOCASE,
  [SSID] varchar(20) NULL COLLATE NOCASE,
  [Diagnosis1] LONGTEXT COLLATE NOCASE,
  [Diagnosis2] LONGTEXT COLLATE NOCASE,
  [Diagnosis3] LONGTEXT COLLATE NOCASE
);

-- [Time] holds a time on Jet's day zero (1899-12-30 HH:mm:00).
CREATE TABLE [Consultation] (
  [Unique Id] LONG,
  [Date] DATETIME,
  [Time] DATETIME,
  [Rx Prescribed] TEXT(255) COLLATE NOCASE,
  [Potency] TEXT(50) COLLATE NOCASE,
  [Frequency] TEXT(50) COLLATE NOCASE,
  [Rx Prescribed 2] TEXT(255) COLLATE NOCASE,
  [Potency 2] TEXT(50) COLLATE NOCASE,
  [Frequency 2] TEXT(50) COLLATE NOCASE,
  [Rx Prescribed 3] TEXT(255) COLLATE NOCASE,
  [Potency 3] TEXT(50) COLLATE NOCASE,
  [Frequency 3] TEXT(50) COLLATE NOCASE,
  [Wellbeing] TEXT(50) COLLATE NOCASE,
  [Setting] TEXT(50) COLLATE NOCASE,
  [Other Rx] TEXT(255) COLLATE NOCASE,
  [Fee] CURRENCY,
  [Height] TEXT(50) COLLATE NOCASE,
  [Weight] TEXT(50) COLLATE NOCASE,
  [Blood Pressure] TEXT(50) COLLATE NOCASE,
  [Image] TEXT(255) COLLATE NOCASE,
  [Case Notes] TEXT(255) COLLATE NOCASE,
  [Repertorisation File Name] varchar(255) NULL COLLATE NOCASE,
  [Confidence] varchar(20) NULL COLLATE NOCASE,
  [RepCImage] varchar(255) COLLATE NOCASE,
  [Hering] LONG
);

-- Links a consultation to its patient.
CREATE TABLE [athena active patient] (
  [patient id] LONG,
  [consultation id] LONG
);

-- At most one row: the patient and visit handed from the case manager to the repertory.
CREATE TABLE [Current Patient] (
  [Patient Unique ID] LONG,
  [Visit Unique ID] LONG,
  [Rep File Name] varchar(255) NULL COLLATE NOCASE
);

CREATE TABLE [Potency] ([Potency] TEXT(50) COLLATE NOCASE);
CREATE TABLE [Frequency] ([Frequency] TEXT(50) COLLATE NOCASE);
CREATE TABLE [Settings] ([Settings] TEXT(50) COLLATE NOCASE);
CREATE TABLE [Outcomes] ([Outcome] TEXT(50) COLLATE NOCASE);
CREATE TABLE [Confidence] ([Confidence] varchar(20) NULL COLLATE NOCASE);
CREATE TABLE [Hering] ([ID] LONG, [Hering] varchar(50) NULL COLLATE NOCASE);
-- Optional in the program (created on first use); its presence lets the remedy lists use it.
CREATE TABLE [Remedy] ([Remedy] varchar(20) NULL COLLATE NOCASE);

-- Sample rows, invented: two patients, the first with two consultations, the second with one.
INSERT INTO [Patient] ([Unique Id], [First Name], [Last Name], [Address 1], [City], [Zip], [Country], [Sex], [Phone], [Email], [Notes], [Date of Birth], [Occupation], [SSID], [Diagnosis1]) VALUES
  (1, 'Anna', 'Testperson', '1 Example Street', 'Sampleton', 'SA1 1AA', 'Exampleland', 'F', '01234 567890', 'anna@example.org', 'Invented patient for the sample data.', '1980-04-12 00:00:00', 'Teacher', 'P-0001', 'Sleeplessness'),
  (2, 'Carl', 'Muster', '2 Sample Road', 'Sampleton', 'SA1 2BB', 'Exampleland', 'M', '01234 567891', NULL, 'Second invented patient.', '1975-09-30 00:00:00', 'Gardener', 'P-0002', 'Headache');

INSERT INTO [Consultation] ([Unique Id], [Date], [Time], [Rx Prescribed], [Potency], [Frequency], [Wellbeing], [Setting], [Fee], [Height], [Weight], [Blood Pressure], [Case Notes], [Repertorisation File Name], [Confidence], [Hering]) VALUES
  (1, '2024-01-15 00:00:00', '1899-12-30 10:30:00', 'Lil-n', '30C', 'Once', 'Poor', 'Clinic', 60, '168 cm', '61 kg', '120/80', NULL, NULL, 'Moderate', 1),
  (2, '2024-02-19 00:00:00', '1899-12-30 11:00:00', 'Lil-n', '200C', 'Once', 'Better', 'Clinic', 45, '168 cm', '60 kg', '118/78', NULL, NULL, 'High', 2),
  (3, '2024-03-04 00:00:00', '1899-12-30 09:15:00', 'Ros-m', '30C', 'Daily', 'Same', 'Telephone', 30, '180 cm', '82 kg', '130/85', NULL, NULL, 'Low', 3);

INSERT INTO [athena active patient] VALUES (1, 1), (1, 2), (2, 3);

INSERT INTO [Potency] VALUES ('6C'), ('30C'), ('200C'), ('1M');
INSERT INTO [Frequency] VALUES ('Once'), ('Daily'), ('Twice daily'), ('Weekly');
INSERT INTO [Settings] VALUES ('Clinic'), ('Home visit'), ('Telephone');
INSERT INTO [Outcomes] VALUES ('Better'), ('Same'), ('Worse'), ('Poor');
INSERT INTO [Confidence] VALUES ('Low'), ('Moderate'), ('High');
INSERT INTO [Hering] VALUES (1, 'From above downwards'), (2, 'From within outwards'), (3, 'In reverse order of appearance');
INSERT INTO [Remedy] VALUES ('Calx-v'), ('Ferr-r'), ('Lil-n'), ('Ros-m'), ('Ros-a'), ('Apis-c'), ('Lac-v'), ('Sep-al');
