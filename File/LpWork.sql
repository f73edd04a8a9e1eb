-- LpWork.mdb: the working estimate the suite's main program leaves behind (other parts: append your tables, please).
-- 004 EditCover reads the cover values (_Cover ID/iData/iList), the public settings (_Public) and the totals.
CREATE TABLE [_Cover] ([ID] INTEGER PRIMARY KEY, [iData] TEXT(255), [iList] INTEGER);
INSERT INTO [_Cover] ([ID], [iData], [iList]) VALUES (2, '令和', 0), (3, '5', 0), (4, '4', 0), (5, '1', 0), (6, 'No.2023-001', 0),
  (8, '', 0), (9, '1,100,000', 0), (10, '100,000', 0), (25, '○○邸外構工事', 0), (26, '東京都千代田区', 0), (29, '契約後30日', 0),
  (30, '月末締め翌月末払い', 0), (32, '山田', 0), (39, '株式会社サンプル建設', 0);
CREATE TABLE [_Public] ([ID] INTEGER PRIMARY KEY, [Result] DOUBLE);
INSERT INTO [_Public] ([ID], [Result]) VALUES (7, 10), (100, 1);
CREATE TABLE [_LpExp] ([Big] INTEGER, [Mdl] INTEGER, [Sml] INTEGER, [Kind] INTEGER, [LclStr4] TEXT(255), [Total] DOUBLE, [Result] INTEGER);
INSERT INTO [_LpExp] VALUES (1, 50, 0, 0, '', 1000000, 0), (1, 50, 0, 1, '', 1000000, 0);
CREATE TABLE [_LpHead] ([HeadNo] INTEGER, [Code] TEXT(50), [Recode] TEXT(50), [Total1] DOUBLE, [Total2] DOUBLE, [Total3] DOUBLE, [Total4] DOUBLE);
INSERT INTO [_LpHead] VALUES (-1, '5000', '5000', 1000000, 1000000, 0, 0), (-1, '5000', '4001', 100000, 100000, 0, 0);
-- An estimate file (*.ML4..ML8 / *.CL4..CL8) keeps the same data as saved rows: SaveData ID 4 = cover values
-- (Field1 source ID, Field2 honorific index, Field3 value); 004's 【値】の呼出 reads it from a chosen file.
CREATE TABLE [SaveData] ([ID] INTEGER, [Field1] TEXT(255), [Field2] TEXT(255), [Field3] TEXT(255), [Field4] TEXT(255), [Field5] TEXT(255),
  [Field6] TEXT(255), [Field7] TEXT(255), [Field8] TEXT(255), [Field9] TEXT(255), [Field10] TEXT(255), [Field11] TEXT(255), [Field12] TEXT(255),
  [Field13] TEXT(255), [Field14] TEXT(255), [Field15] TEXT(255), [Field16] TEXT(255), [Field17] TEXT(255), [Field18] TEXT(255));
INSERT INTO [SaveData] ([ID], [Field1], [Field2], [Field3]) VALUES (0, '100', '1', NULL), (0, '7', '10', NULL),
  (4, '6', '0', 'No.2023-002'), (4, '8', '0', ''), (4, '9', '0', '2,200,000'), (4, '10', '0', '200,000'), (4, '25', '0', '△△ビル改修工事'),
  (4, '26', '0', '大阪府大阪市'), (4, '39', '0', '△△不動産株式会社');
-- 007 LpSpe (特殊代価): input history in staff mode (_SpeHistory), prefecture base prices in use (_CriBaseInd: Used is
-- the Price column, 0 = not used), the harbour level (_Public ID 30) and the search history (_Public 851-949, LclStr1).
CREATE TABLE [_SpeHistory] ([Special] TEXT(50), [Code] TEXT(255), [History] MEMO, [Vals] MEMO);
CREATE TABLE [_CriBaseInd] ([PrefId] INTEGER, [Kind] INTEGER, [Used] INTEGER);
INSERT INTO [_CriBaseInd] VALUES (1, 1, 1);
ALTER TABLE [_Public] ADD COLUMN [LclStr1] TEXT(255);
INSERT INTO [_Public] ([ID], [Result]) VALUES (30, 1);
-- 006 LpXls (見積書Excel/CSV → 作業DB): ClassXls.XlsToMdb/CsvToMdb empty both tables and write the workbook's lines to
-- PdfStreamHead (format rows with ReportNo/LineNo/PageNo -1, table heads LineNo 0, lines LineNo >= 1); PdfStreamTj is only emptied.
CREATE TABLE [PdfStreamHead] ([ReportId] INTEGER, [ReportNo] INTEGER, [LineNo] INTEGER, [PageNo] INTEGER,
  [MUSI] INTEGER, [BODYDELIMITER] INTEGER, [LEVEL0] TEXT(255), [LEVEL1] TEXT(255), [LEVEL2] TEXT(255), [LEVEL3] TEXT(255),
  [HNAME] TEXT(255), [HSTAND] MEMO, [HUNIT] TEXT(255), [QUANTITY1] DOUBLE, [QUANTITY2] DOUBLE, [PRICE1] DOUBLE, [PRICE2] DOUBLE,
  [TOTAL1] DOUBLE, [TOTAL2] DOUBLE, [USERCODE] INTEGER, [USERCODETYPE] INTEGER, [OUTLINE1] MEMO, [KANRICODE] TEXT(255),
  [TEMP1] MEMO, [TEMP2] MEMO, [TEMP3] MEMO, [ISPACKAGE] TEXT(255));
CREATE TABLE [PdfStreamTj] ([ReportId] INTEGER, [PageNo] INTEGER, [Tj] MEMO);
