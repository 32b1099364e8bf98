-- Empty schema of the reference database msmc62.dll (read only), built with: sqlite3 msmc62.dll < msmc62.sql
-- Column order is the order the code reads by ordinal. Types are Jet's, as the OleDb stand-in
-- maps them: LONG -> Int32, YESNO -> Boolean, TEXT(n) -> String (ColumnSize n), LONGTEXT = Memo.
-- Text columns are COLLATE NOCASE because Jet compares and sorts text without regard to case.
-- Language columns: ordinal 1 (English) is the one the code names; German and Italian follow.

-- Ordinals 0-22 are fixed; from 23 on, every YESNO column is a licence feature (modMain.LicenceChecks.vb).
CREATE TABLE [Books] (
  [Book Code] LONG,
  [Book Name] TEXT(255) COLLATE NOCASE,
  [Book Screen Display Order] LONG,
  [Book Type] TEXT(50) COLLATE NOCASE,
  [RepDongleType] LONG,
  [MatMedFilePrefix] TEXT(50) COLLATE NOCASE,
  [MMType] TEXT(50) COLLATE NOCASE,
  [MM Rhodium Library] YESNO DEFAULT 0,
  [Copyable?] YESNO DEFAULT 0,
  [NonContiguous] YESNO DEFAULT 0,
  [Text Amount] LONG,
  [Book Author] TEXT(255) COLLATE NOCASE,
  [Book Edition] TEXT(50) COLLATE NOCASE,
  [Book Publisher] TEXT(255) COLLATE NOCASE,
  [Book Year] LONG,
  [Book Language] TEXT(50) COLLATE NOCASE,
  [Book Abbreviation] TEXT(50) COLLATE NOCASE,
  [Book Description] LONGTEXT COLLATE NOCASE,
  [Book Copyright] TEXT(255) COLLATE NOCASE,
  [Book Version] TEXT(50) COLLATE NOCASE,
  [Book Web Link] TEXT(255) COLLATE NOCASE,
  [Book Sort Name] TEXT(255) COLLATE NOCASE,
  [Book Notes] LONGTEXT COLLATE NOCASE,
  [German BgHausen Pack] YESNO DEFAULT 0,
  [Practical Repertory] YESNO DEFAULT 0,
  [Combined Rep Eng] YESNO DEFAULT 0,
  [Classic Reps English] YESNO DEFAULT 0,
  [Complete 4 5] YESNO DEFAULT 0
);

-- Ordinal 1 is printed as the book, ordinal 3 is the chapter name shown (sChapterName).
CREATE TABLE [Chapters] (
  [Chapter Code] LONG,
  [Book Name] TEXT(255) COLLATE NOCASE,
  [Chapter Name] TEXT(255) COLLATE NOCASE,
  [Chapter Display Name] TEXT(255) COLLATE NOCASE
);

-- Ordinals 5-10 are the miasm flags, named after [Miasm Types].[Type Text] (UCRemedy.vb).
CREATE TABLE [Remedies] (
  [Remedy_Number] LONG,
  [Abbreviation] TEXT(50) COLLATE NOCASE,
  [Long_Name] TEXT(255) COLLATE NOCASE,
  [Common Name] TEXT(255) COLLATE NOCASE,
  [Classification] LONG,
  [Psora] YESNO DEFAULT 0,
  [Sycosis] YESNO DEFAULT 0,
  [Syphilis] YESNO DEFAULT 0,
  [Tubercular] YESNO DEFAULT 0,
  [Cancer] YESNO DEFAULT 0,
  [Ringworm] YESNO DEFAULT 0,
  [Sub-Class 1] LONG,
  [Sub-Class 2] LONG,
  [Family_1] LONG,
  [Family_2] LONG,
  [Family_3] LONG,
  [Family_4] LONG,
  [Family_5] LONG,
  [Family_6] LONG,
  [General_1] LONG,
  [General_2] LONG,
  [General_3] LONG,
  [General_4] LONG,
  [General_5] LONG,
  [StateType] LONG,
  [Size] LONG,
  [FamilyTheme] LONG,
  [Sensation] LONGTEXT COLLATE NOCASE
);

CREATE TABLE [Families] (
  [Family Code] LONG,
  [Family Text] TEXT(255) COLLATE NOCASE,
  [Family Text German] TEXT(255) COLLATE NOCASE,
  [Family Text Italian] TEXT(255) COLLATE NOCASE
);

-- Five columns per language: name and sensation, then three more.
CREATE TABLE [FamilyThemes] (
  [FamilyID] LONG,
  [Family Name] TEXT(255) COLLATE NOCASE,
  [Sensation] LONGTEXT COLLATE NOCASE,
  [Theme 1] LONGTEXT COLLATE NOCASE,
  [Theme 2] LONGTEXT COLLATE NOCASE,
  [Theme 3] LONGTEXT COLLATE NOCASE,
  [Family Name German] TEXT(255) COLLATE NOCASE,
  [Sensation German] LONGTEXT COLLATE NOCASE,
  [Theme 1 German] LONGTEXT COLLATE NOCASE,
  [Theme 2 German] LONGTEXT COLLATE NOCASE,
  [Theme 3 German] LONGTEXT COLLATE NOCASE,
  [Family Name Italian] TEXT(255) COLLATE NOCASE,
  [Sensation Italian] LONGTEXT COLLATE NOCASE,
  [Theme 1 Italian] LONGTEXT COLLATE NOCASE,
  [Theme 2 Italian] LONGTEXT COLLATE NOCASE,
  [Theme 3 Italian] LONGTEXT COLLATE NOCASE
);

CREATE TABLE [Classifications] (
  [Class Code] LONG,
  [Class Text] TEXT(255) COLLATE NOCASE,
  [Class Text German] TEXT(255) COLLATE NOCASE,
  [Class Text Italian] TEXT(255) COLLATE NOCASE
);

-- One extra leading column ([Class Ref]): the language column is at ordinal nLangNum + 1.
CREATE TABLE [Sub Class 1] (
  [Sub Class 1 Ref] LONG,
  [Class Ref] LONG,
  [Sub Class 1 Name] TEXT(255) COLLATE NOCASE,
  [Sub Class 1 Name German] TEXT(255) COLLATE NOCASE,
  [Sub Class 1 Name Italian] TEXT(255) COLLATE NOCASE
);

CREATE TABLE [Sub Class 2] (
  [Sub-Class 2 Ref] LONG,
  [Sub-Class 1 Ref] LONG,
  [Sub-Class 2 Name] TEXT(255) COLLATE NOCASE,
  [Sub-Class 2 Name German] TEXT(255) COLLATE NOCASE,
  [Sub-Class 2 Name Italian] TEXT(255) COLLATE NOCASE
);

-- Two columns per language: the type at 2n - 1, the description at 2n.
CREATE TABLE [States] (
  [StateType] LONG,
  [StateTypeText] TEXT(255) COLLATE NOCASE,
  [StateDescription] LONGTEXT COLLATE NOCASE,
  [StateTypeText German] TEXT(255) COLLATE NOCASE,
  [StateDescription German] LONGTEXT COLLATE NOCASE,
  [StateTypeText Italian] TEXT(255) COLLATE NOCASE,
  [StateDescription Italian] LONGTEXT COLLATE NOCASE
);

CREATE TABLE [Generals] (
  [Generals Code] LONG,
  [Generals Text] TEXT(255) COLLATE NOCASE,
  [Generals Text German] TEXT(255) COLLATE NOCASE,
  [Generals Text Italian] TEXT(255) COLLATE NOCASE
);

-- Each [Type Text] is also the name of a YESNO column of Remedies.
CREATE TABLE [Miasm Types] (
  [Type Code] LONG,
  [Type Text] TEXT(50) COLLATE NOCASE,
  [Miasm Text German] TEXT(50) COLLATE NOCASE,
  [Miasm Text Italian] TEXT(50) COLLATE NOCASE
);

-- With [Family Code] present, the description of language n is at ordinal (n - 1) * 2 + 2.
CREATE TABLE [Period] (
  [Period Code] LONG,
  [Family Code] LONG,
  [Period Description] TEXT(255) COLLATE NOCASE,
  [Period Notes] LONGTEXT COLLATE NOCASE,
  [Period Description German] TEXT(255) COLLATE NOCASE,
  [Period Notes German] LONGTEXT COLLATE NOCASE,
  [Period Description Italian] TEXT(255) COLLATE NOCASE,
  [Period Notes Italian] LONGTEXT COLLATE NOCASE
);

-- [Type Code] is Remedies.Size; [Type Text] is Frequent, Infrequent, Polychrest, Small or Tiny.
CREATE TABLE [Sizes] (
  [Type Code] LONG,
  [Type Text] TEXT(50) COLLATE NOCASE,
  [Size Text German] TEXT(50) COLLATE NOCASE,
  [Size Text Italian] TEXT(50) COLLATE NOCASE
);

CREATE TABLE [Authors & Books] (
  [Author Number] LONG,
  [Author Name] TEXT(255) COLLATE NOCASE
);

CREATE TABLE [MM Browse] (
  [MM Book] TEXT(50) COLLATE NOCASE,
  [MM Remedy Name] TEXT(255) COLLATE NOCASE,
  [MM Remedy Abbrev] TEXT(50) COLLATE NOCASE
);

-- Sample rows, invented for the tests and the jobs (see the README's "Sample data"). Book codes:
-- repertories 9 and 10 (chapter code = book * 100 + n; files Data\SYMnnnnn.bin and the rest),
-- the quick repertory 17 (its chapter in 1700-1799, as the program's quick-repertory code takes it),
-- My Repertory 0 (chapter 38), materia medica books 51 and 52 and the dictionary 1000 (the program's
-- code for it), each Books\<MatMedFilePrefix>.txt (text) and .nma (chapter names).
-- The repertory names are among those the program lists for a full licence (modMain.StartupConfiguration.vb).
INSERT INTO [Books] ([Book Code], [Book Name], [Book Screen Display Order], [Book Type], [RepDongleType], [MatMedFilePrefix], [MMType], [MM Rhodium Library], [Copyable?], [NonContiguous], [Text Amount], [Book Author], [Book Year], [Book Language], [Book Abbreviation], [Book Sort Name]) VALUES
  (9, 'Combined', 1, 'Repertory', 0, NULL, NULL, 0, 1, 0, NULL, 'A. Example', 2001, 'English', 'Comb', 'Combined'),
  (10, 'Practical', 2, 'Repertory', 0, NULL, NULL, 0, 1, 0, NULL, 'B. Sample', 2005, 'English', 'Pract', 'Practical'),
  (0, 'My Repertory', 3, 'Repertory', 0, NULL, NULL, 0, 1, 0, NULL, NULL, NULL, 'English', 'MyRep', 'My Repertory'),
  (51, 'Sample Materia Medica', 4, 'Materia Medica', 0, 'SMPLMM', 'Classic', 1, 1, 0, 4, 'A. Example', 1999, 'English', 'SMM', 'Sample Materia Medica'),
  (52, 'Sample Provings', 5, 'Materia Medica', 0, 'SMPLPR', 'Provings', 1, 1, 0, 3, 'C. Writer', 2010, 'English', 'SPr', 'Sample Provings'),
  (1000, 'Dictionary', 6, 'Dictionary', 0, 'Diction', NULL, 0, 1, 0, 5, 'B. Sample', 2012, 'English', 'Dict', 'Dictionary'),
  (17, 'Sherr Qrep', 7, 'Repertory', 0, NULL, NULL, 0, 1, 0, NULL, 'D. Brief', 2015, 'English', 'QRep', 'Sherr Qrep');

INSERT INTO [Chapters] VALUES
  (38, 'My Repertory', 'My Repertory', 'My Repertory'),
  (901, 'Combined', 'Mind', 'Mind'),
  (902, 'Combined', 'Head', 'Head'),
  (903, 'Combined', 'Sleep', 'Sleep'),
  (1001, 'Practical', 'Mind', 'Mind'),
  (1002, 'Practical', 'Extremities', 'Extremities'),
  (1701, 'Sherr Qrep', 'Mind', 'Mind');

-- Remedy_Number is the remedy code of the rubrics (grade * 10000 + number). The codes of sub
-- classes, families and generals start at 2: the program takes a code of 1 or less as none.
INSERT INTO [Remedies] VALUES
  (1, 'Calx-v', 'Calx viridis', 'Green chalk', 2, 1, 0, 0, 1, 0, 0, 7, 8, 5, NULL, NULL, NULL, NULL, NULL, 4, NULL, NULL, NULL, NULL, 2, 3, NULL, 'Crumbling under pressure'),
  (2, 'Ferr-r', 'Ferrum roseum', 'Rosy iron ore', 2, 1, 0, 1, 0, 0, 0, 7, 2, 5, NULL, NULL, NULL, NULL, NULL, 2, 3, NULL, NULL, NULL, 1, 1, NULL, 'Must hold firm and perform'),
  (3, 'Lil-n', 'Lilium nocturnum', 'Night lily', 3, 0, 1, 0, 0, 0, 0, 2, 3, 7, NULL, NULL, NULL, NULL, NULL, 2, NULL, NULL, NULL, NULL, 2, 4, 1, 'Restless in the dark'),
  (4, 'Ros-m', 'Rosa montana', 'Mountain rose', 3, 1, 1, 0, 0, 0, 0, 2, 4, 2, NULL, NULL, NULL, NULL, NULL, 4, NULL, NULL, NULL, NULL, 1, 2, 2, 'Pricked and exposed'),
  (5, 'Ros-a', 'Rosa arvensis', 'Field rose', 3, 0, 0, 0, 1, 0, 0, 2, 4, 2, NULL, NULL, NULL, NULL, NULL, 3, NULL, NULL, NULL, NULL, -1, 5, 2, 'Trampled in the open'),
  (6, 'Apis-c', 'Apis caerulea', 'Blue bee', 4, 0, 1, 0, 0, 0, 1, 3, 5, 3, NULL, NULL, NULL, NULL, NULL, 2, 3, NULL, NULL, NULL, 1, 1, 3, 'Stung and swollen'),
  (7, 'Lac-v', 'Lac vulpinum', 'Fox milk', 4, 0, 0, 1, 0, 1, 0, 4, 6, 4, NULL, NULL, NULL, NULL, NULL, 4, NULL, NULL, NULL, NULL, 2, 4, NULL, 'Hunted and alone'),
  (8, 'Sep-al', 'Sepia alba', 'White cuttlefish ink', 4, 1, 1, 0, 0, 0, 0, 5, 7, 6, NULL, NULL, NULL, NULL, NULL, 4, NULL, NULL, NULL, NULL, 2, 3, NULL, 'Dragged down and detached');

INSERT INTO [Families] VALUES
  (7, 'Lilies', 'Lilien', 'Gigli'),
  (2, 'Roses', 'Rosen', 'Rose'),
  (3, 'Insects', 'Insekten', 'Insetti'),
  (4, 'Milks', 'Milchmittel', 'Latti'),
  (5, 'Metals', 'Metalle', 'Metalli'),
  (6, 'Molluscs', 'Weichtiere', 'Molluschi');

INSERT INTO [FamilyThemes] ([FamilyID], [Family Name], [Sensation], [Theme 1], [Theme 2], [Theme 3], [Family Name German], [Sensation German]) VALUES
  (1, 'Lilies', 'Restless at night', 'Weeping', 'Order', 'Sleeplessness', 'Lilien', 'Nachts unruhig'),
  (2, 'Roses', 'Tender and pricked', 'Beauty', 'Thorns', 'Joints', 'Rosen', 'Zart und gestochen'),
  (3, 'Insects', 'Busy and burning', 'Work', 'Stinging', 'Heat', 'Insekten', 'Geschäftig und brennend');

-- The kingdoms' codes and names are the program's (FrmKFilter, the charts' colours, Kingdoms\*.rtf):
-- 2 Minerals, 3 Plants, 4 Animals, 5 Other Energies. The minerals' sub classes are the periodic
-- table's series (Sub Class 1) and stages (Sub Class 2), as FrmPT's filter names them.
INSERT INTO [Classifications] VALUES
  (2, 'Minerals', 'Mineral', 'Minerale'),
  (3, 'Plants', 'Pflanze', 'Pianta'),
  (4, 'Animals', 'Tier', 'Animale'),
  (5, 'Other Energies', 'Andere Energien', 'Altre energie');

INSERT INTO [Sub Class 1] VALUES
  (7, 2, 'Iron series', 'Eisenserie', 'Serie del ferro'),
  (2, 3, 'Flowering plants', 'Blütenpflanzen', 'Piante da fiore'),
  (3, 4, 'Arthropods', 'Gliederfüßer', 'Artropodi'),
  (4, 4, 'Vertebrates', 'Wirbeltiere', 'Vertebrati'),
  (5, 4, 'Molluscs', 'Weichtiere', 'Molluschi'),
  (6, 5, 'Imponderables', 'Imponderabilien', 'Imponderabili');

INSERT INTO [Sub Class 2] VALUES
  (8, 7, 'Stage 2', 'Stufe 2', 'Stadio 2'),
  (2, 7, 'Stage 8', 'Stufe 8', 'Stadio 8'),
  (3, 2, 'Monocots', 'Einkeimblättrige', 'Monocotiledoni'),
  (4, 2, 'Dicots', 'Zweikeimblättrige', 'Dicotiledoni'),
  (5, 3, 'Insects', 'Insekten', 'Insetti'),
  (6, 4, 'Mammals', 'Säugetiere', 'Mammiferi'),
  (7, 5, 'Cephalopods', 'Kopffüßer', 'Cefalopodi');

INSERT INTO [States] VALUES
  (1, 'Acute', 'Sudden and intense', 'Akut', 'Plötzlich und heftig', 'Acuto', 'Improvviso e intenso'),
  (2, 'Chronic', 'Slow and lasting', 'Chronisch', 'Langsam und dauernd', 'Cronico', 'Lento e duraturo');

INSERT INTO [Generals] VALUES
  (4, 'Chilly', 'Fröstelnd', 'Freddoloso'),
  (2, 'Warm-blooded', 'Warmblütig', 'Caloroso'),
  (3, 'Thirsty', 'Durstig', 'Assetato');

INSERT INTO [Miasm Types] VALUES
  (1, 'Psora', 'Psora', 'Psora'),
  (2, 'Sycosis', 'Sykose', 'Sicosi'),
  (3, 'Syphilis', 'Syphilis', 'Sifilide'),
  (4, 'Tubercular', 'Tuberkulinie', 'Tubercolinismo'),
  (5, 'Cancer', 'Karzinogen', 'Cancerinismo'),
  (6, 'Ringworm', 'Ringelflechte', 'Tigna');

-- [Period Code] is the element's atomic number (FrmPT.ElementPosn); the description is
-- "stage: series", the names of its Sub Class 2 and Sub Class 1.
INSERT INTO [Period] VALUES
  (20, NULL, 'Stage 2: Iron series', 'Holding one''s place', 'Stufe 2: Eisenserie', 'Den Platz halten', 'Stadio 2: Serie del ferro', 'Tenere il posto'),
  (26, 5, 'Stage 8: Iron series', 'Task and performance', 'Stufe 8: Eisenserie', 'Aufgabe und Leistung', 'Stadio 8: Serie del ferro', 'Compito e prestazione');

INSERT INTO [Sizes] VALUES
  (1, 'Frequent', 'Häufig', 'Frequente'),
  (2, 'Infrequent', 'Selten', 'Raro'),
  (3, 'Polychrest', 'Polychrest', 'Policresto'),
  (4, 'Small', 'Klein', 'Piccolo'),
  (5, 'Tiny', 'Winzig', 'Minuscolo');

INSERT INTO [Authors & Books] VALUES
  (1, 'A. Example'),
  (2, 'B. Sample'),
  (3, 'C. Writer');

-- [MM Book] is the book's MatMedFilePrefix; [MM Remedy Name] is the chapter title in its .nma file.
INSERT INTO [MM Browse] VALUES
  ('SMPLMM', 'Calx viridis', 'Calx-v'),
  ('SMPLMM', 'Ferrum roseum', 'Ferr-r'),
  ('SMPLMM', 'Lilium nocturnum', 'Lil-n'),
  ('SMPLMM', 'Sepia alba', 'Sep-al'),
  ('SMPLPR', 'Rosa montana', 'Ros-m'),
  ('SMPLPR', 'Apis caerulea', 'Apis-c'),
  ('SMPLPR', 'Lac vulpinum', 'Lac-v');
