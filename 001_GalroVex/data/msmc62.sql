-- Empty schema of the reference database msmc62.dll (read only), built with: sqlite3 msmc62.dll < msmc62.sql
-- Column order is the order the code reads by ordinal. Types are Jet's, as the OleDb stand-in
-- maps them: LONG -> Int32, YESNO -> Boolean, TEXT(n) -> String (ColumnSize n), LONGTEXT = Memo.
-- Text columns are COLLATE NOCASE because Jet compares and sorts text without regard to case.
-- Language columns: ordinal 1 (English) is the one the code names; German and Italian follow.

-- Ordinals 0-22 are fixed; from 23 on, every YESNO column is a licence feature (modMain.23.vb).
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
  [FamilyTheme] LONG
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
