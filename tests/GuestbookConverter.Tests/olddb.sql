-- An old Guestbook database (the Access .mdb, version 7) as Main.vb reads it, for the Jet stand-in
-- in stubs/OleDb, which opens the file as SQLite. Make it with: sqlite3 old.mdb < olddb.sql
-- Flags are the old Norwegian texts 'Sann' (true) / 'Usann' (false). Test data only.

CREATE TABLE DBVersion (Version INTEGER);
INSERT INTO DBVersion VALUES (7);

CREATE TABLE Settings (Setting TEXT, Value TEXT);
INSERT INTO Settings VALUES
 ('Text_0','Norsk'),                  -- unknown culture name: the program asks the user
 ('Text_1','Velkommen'), ('Text_2','Skriv inn navn;Trykk Enter'), ('Text_3','Tilbake'),
 ('Text_4','en'),
 ('Text_5','Welcome'), ('Text_6','Type your name;Press Enter'), ('Text_7','Back'),
 ('Text_8','Vent her'), ('Text_9','Please wait here'),
 ('OnScreen_0','Neste'), ('OnScreen_1','Slett'), ('OnScreen_2','Mellomrom'),
 ('OnScreen_3','Next'), ('OnScreen_4','Delete'), ('OnScreen_5','Space'),
 ('AutoCheckOutInterval','4'), ('AutoDeleteInterval','3'), ('InUpdateInterval','3'),
 ('AvailableGroups','Gruppe A$Gruppe B'),
 ('EvacuationSaveToExcelFile','C:\Evakuering\liste.xls'),
 ('GuestBookPwd','test'), ('PrintThisAsCarLabel','Bilnummer'),
 ('AutoDeleteEnable','Sann'), ('AutoCheckOutEnable','Usann'),
 ('UsePrintThisAsCarLabel','Usann'), ('UserPrintLabel','Sann'), ('UserPrintCarLabel','Usann'),
 ('UsePressureScreen','Usann'), ('UserAutoGetVisitor','Usann'), ('UseGuestBookPwd','Usann'),
 ('StartupUsingSecondaryLanguage','Usann'),
 -- ID;Name;x;x;x;LogoSelfService;x;x;LogoLabel;x;LogoParking;x;EmployeePath
 ('Identity_1','1;Firma Nord AS;;;;logo1.bmp;;;label1.bmp;;parking1.bmp;;ansatte1.txt'),
 ('Identity_2','2;Firma Sør AS;;;;logo2.bmp;;;label2.bmp;;parking2.bmp;;ansatte2.txt'),
 ('Barcode_Action_0','1'), ('Barcode_Action_1','2'), ('Barcode_Action_2','3'),
 ('Barcode_Action_3','4'), ('Barcode_Action_4','5'), ('Barcode_Action_5','6'),
 ('Label(0)_ImagePath','etikett.bmp'), ('Label(0)_ImageAlignment','1'),
 ('Label(1)_ImagePath','parkering.bmp'), ('Label(1)_ImageAlignment','2'),
 -- value;text;size;bold;prefix
 ('Label(0)_Line(0)','1;Navn;12;Sann;Usann'), ('Label(0)_Line(1)','2;Firma;10;Usann;Usann'),
 ('Label(0)_Line(2)','3;Besøker;10;Usann;Sann'), ('Label(0)_Line(3)','0;;8;Usann;Usann'),
 ('Label(0)_Line(4)','0;;8;Usann;Usann'), ('Label(0)_Line(5)','4;Dato;8;Usann;Sann'),
 ('Label(1)_Line(0)','5;Bilnummer;14;Sann;Usann'), ('Label(1)_Line(1)','1;Navn;10;Usann;Usann'),
 ('Label(1)_Line(2)','0;;8;Usann;Usann'), ('Label(1)_Line(3)','0;;8;Usann;Usann'),
 ('Label(1)_Line(4)','0;;8;Usann;Usann'), ('Label(1)_Line(5)','4;Dato;8;Usann;Sann'),
 -- written to Settings.ini
 ('InUpdateEnable','Sann'), ('AskForPrint','Usann'), ('EvacuationSaveToExcel','Usann'),
 ('Printer_MarginLeft','10'), ('Printer_MarginTop','5'), ('Printer_Name','Etikettskriver'),
 ('Printer_Parking_MarginLeft','10'), ('Printer_Parking_MarginTop','5'),
 ('Printer_Parking_Name','Etikettskriver'),
 ('Barcode_SoundFile_Fail','feil.wav'), ('Barcode_SoundFile_OK','ok.wav'),
 ('Barcode_SoundMode0','1'), ('Barcode_SoundMode1','1'), ('Barcode_SoundMode2','0'),
 ('In_optFontSize','1'), ('Log_optFontSize','0');

CREATE TABLE Fields (StoreIndex INTEGER, Name TEXT, InUse INTEGER, Obligatory INTEGER,
 DisplayOrder INTEGER, FieldType INTEGER, ListMode INTEGER, ListText TEXT, ListFile TEXT,
 Administration INTEGER, Employee INTEGER, ListFileFields TEXT, ListFileFieldSep TEXT,
 ListFileFieldStart TEXT, Caption TEXT, HelpText TEXT, "Default" TEXT,
 Lng2Caption TEXT, Lng2HelpText TEXT, Lng2Default TEXT);
INSERT INTO Fields VALUES
 (1,'Navn',1,1,1,0,0,'','',0,0,'','','','Navn','Skriv ditt navn','','Name','Type your name',''),
 (2,'Firma',1,0,2,1,1,'Firma A_Firma B_Firma C','',0,0,'','','','Firma','Velg firma','Firma A','Company','Choose company','Firma A'),
 (3,'Besøker',1,0,3,1,2,'','ansatte.txt',0,1,'1;2',';','2','Besøker','Hvem besøker du','','Visiting','Who are you visiting','');

CREATE TABLE Searches (Id TEXT, Name TEXT, SearchOptions TEXT);
INSERT INTO Searches VALUES
 ('1','Alle i dag','Navn$Firma$Dato'),
 ('2','Per firma','Firma$Dato');

CREATE TABLE Visits (Id TEXT, GroupId TEXT, Arrangement TEXT, Identity TEXT,
 Registered DATETIME, InDate DATETIME, OutDate DATETIME, VisitStatus INTEGER, Fields TEXT);
INSERT INTO Visits VALUES
 ('V1','G1','Møte','Firma Nord AS','2023-03-01 08:55:00','2023-03-01 09:00:00','2023-03-01 11:30:00',2,
  'Ola Testmann$Firma A$Kari$$$$$$$$$$$$$'),
 ('V2',NULL,'Kurs','Firma Sør AS','2024-05-10 12:00:00','2024-05-10 12:05:00','2024-05-10 15:45:00',2,
  'Test Person$Firma B$$$$$$$$$$$$$$$'),
 ('V3','G1','Møte','Firma Nord AS','2024-11-20 07:30:00','2024-11-20 07:30:00','2024-11-20 16:00:00',1,
  'Ola Testmann$Firma A$Kari'),
 -- still checked in (no out date), and expected but not yet in (no in date either)
 ('V4','G1','Møte','Firma Sør AS','2024-12-01 08:00:00','2024-12-01 08:05:00',NULL,1,'Per Inne$Firma B'),
 ('V5','G1','Møte','Firma Nord AS','2024-12-01 08:00:00',NULL,NULL,0,'Kommer Snart$Firma A');
