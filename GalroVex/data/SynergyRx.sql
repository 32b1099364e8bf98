-- Empty schema of the remedy player database SynergyDRAVIRIO/<DRAVIRIO or Akiva>Rx.mdb (read
-- only), built with: sqlite3 SynergyDRAVIRIO/DRAVIRIORx.mdb < SynergyRx.sql (and AkivaRx.mdb).
-- Each YESNO column is a potency; its name is the label of the checkbox shown when True.
CREATE TABLE [Remedies] (
  [Abbreviation] TEXT(50) COLLATE NOCASE,
  [6C] YESNO DEFAULT 0,
  [12C] YESNO DEFAULT 0,
  [30C] YESNO DEFAULT 0,
  [200C] YESNO DEFAULT 0,
  [1M] YESNO DEFAULT 0,
  [10M] YESNO DEFAULT 0
);

-- Sample rows, invented.
INSERT INTO [Remedies] VALUES
  ('Calx-v', 1, 1, 1, 0, 0, 0),
  ('Lil-n', 0, 1, 1, 1, 0, 0),
  ('Apis-c', 1, 0, 1, 0, 1, 0);
