-- Logger2008.mdb: the template database. basData copies it beside an installation as the working
-- database (<name>.mdb) and opens it as gLDB; CheckWorkingDatabase adds what an older copy lacks.
-- The build turns this text into the SQLite file with sqlite3. Column types follow the DAO
-- stand-in: AutoNumber INTEGER PRIMARY KEY AUTOINCREMENT, Date DATETIME (OADate numbers), Yes/No
-- BIT, Long LONG, Integer SHORT, Byte BYTE, Double DOUBLE, Text TEXT, Memo MEMO.
CREATE TABLE Session (Counter INTEGER PRIMARY KEY AUTOINCREMENT, Start DATETIME, [End] DATETIME, Baskets LONG,
  OperatorOpening TEXT, OperatorClosing TEXT, Log MEMO);
CREATE TABLE Baskets (Counter INTEGER PRIMARY KEY AUTOINCREMENT, SessionID LONG, Name TEXT, Number LONG, Code BYTE,
  Created DATETIME, Entered DATETIME, Exited DATETIME, Barcode TEXT, Barcodes MEMO DEFAULT '', Description MEMO,
  TimeInLine DOUBLE, Remark BIT, Difference DOUBLE, AlarmsString TEXT, Result TEXT, Simulation BIT, SimFactor SHORT);
CREATE TABLE Visits (Counter INTEGER PRIMARY KEY AUTOINCREMENT, BasketID LONG, Entered DATETIME, Exited DATETIME,
  Post LONG, PostIndex SHORT, Residence DOUBLE);
CREATE TABLE [Visit Values] (BasketID LONG, VisitID LONG, InstrumentID LONG, Instrument TEXT, Average DOUBLE,
  [Max] DOUBLE, [Min] DOUBLE, [Values] MEMO);
CREATE TABLE Exposures (BasketID LONG NOT NULL, VisitID LONG NOT NULL, Counter INTEGER PRIMARY KEY AUTOINCREMENT,
  AccessoryID LONG NOT NULL, Total LONG NOT NULL, [Values] MEMO, Message MEMO);
CREATE INDEX BasketID ON Exposures (BasketID);
CREATE INDEX VisitID ON Exposures (VisitID);
CREATE TABLE Alarms (Counter INTEGER PRIMARY KEY AUTOINCREMENT, SessionID LONG, Time DATETIME, Type TEXT, Name TEXT,
  ObjectID LONG, Description TEXT, Resetted BIT, ResTime DATETIME, Acknowledged BIT);
CREATE TABLE Interventions (Counter INTEGER PRIMARY KEY AUTOINCREMENT, SessionID LONG, Name TEXT, Comment MEMO,
  Operator TEXT, Created DATETIME, Typ SHORT, IX LONG);
CREATE TABLE Instruments (InstrumentID LONG, Value DOUBLE, Time DATETIME, SetPoint DOUBLE);
CREATE TABLE Objects (IX LONG, Name TEXT, Installed DATETIME, Removed DATETIME);
CREATE TABLE Settings (Setting TEXT NOT NULL, [Group] TEXT NOT NULL, Tip MEMO, Value LONG, Type TEXT NOT NULL,
  Password BIT NOT NULL, [Min] SHORT NOT NULL, [Max] SHORT NOT NULL, Unit TEXT, PRIMARY KEY (Setting, [Group]));
CREATE TABLE AlarmCheckmarks (ID LONG PRIMARY KEY NOT NULL);
-- Id must stay the first column (frmOperators maps grid columns to the fields after it).
CREATE TABLE Operators (Id INTEGER PRIMARY KEY AUTOINCREMENT, [Login Name] TEXT, Password TEXT,
  PasswordChanged DATETIME, [Pass Valid days] LONG DEFAULT 0, [First Name] TEXT, [Last Name] TEXT);
-- A new operator logs in with the password "password" and must then choose a new one (frmLogin).
INSERT INTO Operators ([Login Name], Password, [Pass Valid days]) VALUES ('Supervisor', 'password', 0);
