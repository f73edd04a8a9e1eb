-- LpVal.mdb: the unit-price (代価) master that 001 代価管理 edits (tables and columns its code reads and writes).
-- Every Val### table has one layout and every Val###s table another (001 copies rows between them with SELECT *); the
-- Val### column order is the one 007 writes new rows by (LpSpe, FormSpe.ValOutput.vb), with MakeDay, Search3, Message1/2, ChangeCode.
CREATE TABLE [Version] ([Ver] TEXT(255));
INSERT INTO [Version] ([Ver]) VALUES ('2023,1,0');
CREATE TABLE [Val_Ind_Top] ([Val_Index] INTEGER, [Index] TEXT(255));
INSERT INTO [Val_Ind_Top] VALUES (1, '標準代価');
INSERT INTO [Val_Ind_Top] VALUES (2, 'ユーザー代価');
CREATE TABLE [Val_Ind] ([ID] INTEGER PRIMARY KEY, [Code] TEXT(255), [Index] TEXT(255), [Val_Index] INTEGER);
INSERT INTO [Val_Ind] VALUES (1, '150', '一般代価', 1);
INSERT INTO [Val_Ind] VALUES (2, '190', '共通代価', 1);
INSERT INTO [Val_Ind] VALUES (3, '160', 'ユーザー設定', 2);
CREATE TABLE [Val_IndD] ([ID] INTEGER PRIMARY KEY, [Code] TEXT(255), [Index] TEXT(255), [Val_Index] INTEGER);
INSERT INTO [Val_IndD] SELECT * FROM [Val_Ind];
CREATE TABLE [Val150_Ind] ([ID] INTEGER PRIMARY KEY, [StrtCode] TEXT(255), [EndCode] TEXT(255), [BigIndex] TEXT(255), [MdlIndex] TEXT(255), [SmlIndex] TEXT(255));
INSERT INTO [Val150_Ind] VALUES (10001, '1501000000100000', '1501000000200000', '土工', '掘削', '機械掘削');
INSERT INTO [Val150_Ind] VALUES (10002, '1501000000200000', '1501000000300000', '', '', '人力掘削');
INSERT INTO [Val150_Ind] VALUES (10101, '1501000000300000', '1501000000400000', '', '埋戻し', '埋戻し');
INSERT INTO [Val150_Ind] VALUES (20001, '1502000000100000', '1502000000200000', 'コンクリート工', '打設', 'コンクリート打設');
CREATE TABLE [Val190_Ind] ([ID] INTEGER PRIMARY KEY, [StrtCode] TEXT(255), [EndCode] TEXT(255), [BigIndex] TEXT(255), [MdlIndex] TEXT(255), [SmlIndex] TEXT(255));
INSERT INTO [Val190_Ind] VALUES (10001, '1901000000100000', '1901000000200000', '共通', '型枠', '型枠');
CREATE TABLE [Val160_Ind] ([ID] INTEGER PRIMARY KEY, [StrtCode] TEXT(255), [EndCode] TEXT(255), [BigIndex] TEXT(255), [MdlIndex] TEXT(255), [SmlIndex] TEXT(255));
INSERT INTO [Val160_Ind] VALUES (10001, '1602100000100000', '1602100000200000', 'ユーザー大分類', 'ユーザー中分類', 'ユーザー小分類');
INSERT INTO [Val160_Ind] VALUES (10002, '1602100000200000', '1602100000300000', '', '', 'ユーザー小分類2');
CREATE TABLE [Val150] ([Code] TEXT(255), [Special] TEXT(255), [vName] TEXT(255), [vStand] TEXT(255), [vStand2] TEXT(255), [vQuite] DOUBLE, [vUnit] TEXT(255), [Zappi] TEXT(255), [Outline] TEXT(255), [ReCode] TEXT(255), [UserCode] TEXT(255), [Reference] TEXT(255), [MakeDay] TEXT(50), [Search1] TEXT(255), [Search2] TEXT(255), [Search3] TEXT(255), [Message1] TEXT(255), [Message2] TEXT(255), [JPer] INTEGER, [ChangeCode] TEXT(50), [PackageStandardPrice] CURRENCY, [ValPrice1] CURRENCY, [ValPrice2] CURRENCY, [SortOrder] INTEGER, [KanriCode] TEXT(255));
CREATE TABLE [Val190] ([Code] TEXT(255), [Special] TEXT(255), [vName] TEXT(255), [vStand] TEXT(255), [vStand2] TEXT(255), [vQuite] DOUBLE, [vUnit] TEXT(255), [Zappi] TEXT(255), [Outline] TEXT(255), [ReCode] TEXT(255), [UserCode] TEXT(255), [Reference] TEXT(255), [MakeDay] TEXT(50), [Search1] TEXT(255), [Search2] TEXT(255), [Search3] TEXT(255), [Message1] TEXT(255), [Message2] TEXT(255), [JPer] INTEGER, [ChangeCode] TEXT(50), [PackageStandardPrice] CURRENCY, [ValPrice1] CURRENCY, [ValPrice2] CURRENCY, [SortOrder] INTEGER, [KanriCode] TEXT(255));
CREATE TABLE [Val160] ([Code] TEXT(255), [Special] TEXT(255), [vName] TEXT(255), [vStand] TEXT(255), [vStand2] TEXT(255), [vQuite] DOUBLE, [vUnit] TEXT(255), [Zappi] TEXT(255), [Outline] TEXT(255), [ReCode] TEXT(255), [UserCode] TEXT(255), [Reference] TEXT(255), [MakeDay] TEXT(50), [Search1] TEXT(255), [Search2] TEXT(255), [Search3] TEXT(255), [Message1] TEXT(255), [Message2] TEXT(255), [JPer] INTEGER, [ChangeCode] TEXT(50), [PackageStandardPrice] CURRENCY, [ValPrice1] CURRENCY, [ValPrice2] CURRENCY, [SortOrder] INTEGER, [KanriCode] TEXT(255));
CREATE TABLE [Val800] ([Code] TEXT(255), [Special] TEXT(255), [vName] TEXT(255), [vStand] TEXT(255), [vStand2] TEXT(255), [vQuite] DOUBLE, [vUnit] TEXT(255), [Zappi] TEXT(255), [Outline] TEXT(255), [ReCode] TEXT(255), [UserCode] TEXT(255), [Reference] TEXT(255), [MakeDay] TEXT(50), [Search1] TEXT(255), [Search2] TEXT(255), [Search3] TEXT(255), [Message1] TEXT(255), [Message2] TEXT(255), [JPer] INTEGER, [ChangeCode] TEXT(50), [PackageStandardPrice] CURRENCY, [ValPrice1] CURRENCY, [ValPrice2] CURRENCY, [SortOrder] INTEGER, [KanriCode] TEXT(255));
CREATE TABLE [Val810] ([Code] TEXT(255), [Special] TEXT(255), [vName] TEXT(255), [vStand] TEXT(255), [vStand2] TEXT(255), [vQuite] DOUBLE, [vUnit] TEXT(255), [Zappi] TEXT(255), [Outline] TEXT(255), [ReCode] TEXT(255), [UserCode] TEXT(255), [Reference] TEXT(255), [MakeDay] TEXT(50), [Search1] TEXT(255), [Search2] TEXT(255), [Search3] TEXT(255), [Message1] TEXT(255), [Message2] TEXT(255), [JPer] INTEGER, [ChangeCode] TEXT(50), [PackageStandardPrice] CURRENCY, [ValPrice1] CURRENCY, [ValPrice2] CURRENCY, [SortOrder] INTEGER, [KanriCode] TEXT(255));
INSERT INTO [Val150] ([Code], [vName], [vStand], [vStand2], [vUnit], [ValPrice1], [ValPrice2], [JPer], [UserCode], [Reference], [Search1], [Search2], [SortOrder], [Outline], [Special], [PackageStandardPrice], [vQuite], [Zappi], [ReCode], [KanriCode]) VALUES ('1501000000100010', '機械掘削', 'バックホウ 0.8m3', '普通土', '100m3', 1000, 1000, 90, 'U-001', '土木工事積算基準|土工', '掘削', '機械', 1, '', NULL, 0, 100, '', NULL, 'K150-1');
INSERT INTO [Val150] ([Code], [vName], [vStand], [vStand2], [vUnit], [ValPrice1], [ValPrice2], [JPer], [UserCode], [Reference], [Search1], [Search2], [SortOrder], [Outline], [Special], [PackageStandardPrice], [vQuite], [Zappi], [ReCode], [KanriCode]) VALUES ('1501000000200010', '人力掘削', '普通土', NULL, 'm3', 11000, 11000, 90, NULL, NULL, '掘削', '人力', 2, '', NULL, 0, 1, '', NULL, 'K150-2');
INSERT INTO [Val150] ([Code], [vName], [vStand], [vStand2], [vUnit], [ValPrice1], [ValPrice2], [JPer], [UserCode], [Reference], [Search1], [Search2], [SortOrder], [Outline], [Special], [PackageStandardPrice], [vQuite], [Zappi], [ReCode], [KanriCode]) VALUES ('1501000000200020', '特殊掘削', '岩盤', NULL, 'm3', 5000, 5000, NULL, NULL, NULL, '掘削', NULL, 3, '特殊代価', '1', 0, 1, '', NULL, 'K150-3');
INSERT INTO [Val150] ([Code], [vName], [vStand], [vStand2], [vUnit], [ValPrice1], [ValPrice2], [JPer], [UserCode], [Reference], [Search1], [Search2], [SortOrder], [Outline], [Special], [PackageStandardPrice], [vQuite], [Zappi], [ReCode], [KanriCode]) VALUES ('1501000000300010', '埋戻し', 'タンパ締固め', NULL, 'm3', 5000, 5000, 90, NULL, NULL, '埋戻し', NULL, 4, '', NULL, 0, 1, '', NULL, 'K150-4');
INSERT INTO [Val150] ([Code], [vName], [vStand], [vStand2], [vUnit], [ValPrice1], [ValPrice2], [JPer], [UserCode], [Reference], [Search1], [Search2], [SortOrder], [Outline], [Special], [PackageStandardPrice], [vQuite], [Zappi], [ReCode], [KanriCode]) VALUES ('1502000000100010', 'コンクリート打設', '18-8-40', '無筋', 'm3', 16000, 15500, 90, NULL, NULL, 'コンクリート', '打設', 5, '', NULL, 0, 1, '', NULL, 'K150-5');
INSERT INTO [Val190] ([Code], [vName], [vStand], [vStand2], [vUnit], [ValPrice1], [ValPrice2], [JPer], [UserCode], [Reference], [Search1], [Search2], [SortOrder], [Outline], [Special], [PackageStandardPrice], [vQuite], [Zappi], [ReCode], [KanriCode]) VALUES ('1901000000100010', '型枠', '一般型枠', NULL, 'm2', 7000, 6500, 90, NULL, NULL, '型枠', NULL, 1, '', NULL, 0, 1, '', NULL, 'K190-1');
INSERT INTO [Val160] ([Code], [vName], [vStand], [vStand2], [vUnit], [ValPrice1], [ValPrice2], [JPer], [UserCode], [Reference], [Search1], [Search2], [SortOrder], [Outline], [Special], [PackageStandardPrice], [vQuite], [Zappi], [ReCode], [KanriCode]) VALUES ('1602100000100010', 'ユーザー代価A', '規格A', NULL, '式', 23000, 22000, 95, 'USR-A', NULL, 'ユーザー', NULL, 1, '', NULL, 0, 1, '', NULL, NULL);
INSERT INTO [Val160] ([Code], [vName], [vStand], [vStand2], [vUnit], [ValPrice1], [ValPrice2], [JPer], [UserCode], [Reference], [Search1], [Search2], [SortOrder], [Outline], [Special], [PackageStandardPrice], [vQuite], [Zappi], [ReCode], [KanriCode]) VALUES ('1602100000100020', 'ユーザー代価B', '規格B', NULL, '式', 30000, 28000, 95, 'USR-B', NULL, 'ユーザー', NULL, 2, '', NULL, 0, 1, '', NULL, NULL);
CREATE TABLE [Val150s] ([ValCode] TEXT(255), [Code] TEXT(255), [Zappi] TEXT(255), [ID] INTEGER, [Quantity] DOUBLE);
CREATE TABLE [Val190s] ([ValCode] TEXT(255), [Code] TEXT(255), [Zappi] TEXT(255), [ID] INTEGER, [Quantity] DOUBLE);
CREATE TABLE [Val160s] ([ValCode] TEXT(255), [Code] TEXT(255), [Zappi] TEXT(255), [ID] INTEGER, [Quantity] DOUBLE);
CREATE TABLE [Val800s] ([ValCode] TEXT(255), [Code] TEXT(255), [Zappi] TEXT(255), [ID] INTEGER, [Quantity] DOUBLE);
CREATE TABLE [Val810s] ([ValCode] TEXT(255), [Code] TEXT(255), [Zappi] TEXT(255), [ID] INTEGER, [Quantity] DOUBLE);
INSERT INTO [Val150s] VALUES ('1501000000100010', '8101000001', '', 1, 2);
INSERT INTO [Val150s] VALUES ('1501000000100010', '8200000001', '', 2, 3);
INSERT INTO [Val150s] VALUES ('1501000000200010', '8101000001', '', 1, 0.5);
INSERT INTO [Val150s] VALUES ('1501000000300010', '8101000001', '', 1, 0.2);
INSERT INTO [Val150s] VALUES ('1501000000300010', '1501000000100010', '', 2, 0.5);
INSERT INTO [Val150s] VALUES ('1502000000100010', '0102000001', '', 1, 1.02);
INSERT INTO [Val150s] VALUES ('1502000000100010', '1901000000100010', '', 2, 0.1);
INSERT INTO [Val150s] VALUES ('1502000000100010', '13010000001', '', 3, 2);
INSERT INTO [Val190s] VALUES ('1901000000100010', '8101000001', '', 1, 0.3);
INSERT INTO [Val160s] VALUES ('1602100000100010', '8101000001', '', 1, 1);
-- 005 CriMaster: construction-package names (SpecialCode -1: J1 name, J2 first PStandCode) and the plant table whose Code lists start with a price code.
CREATE TABLE [Special_Package] ([SpecialCode] INTEGER, [DataOrder] INTEGER, [J1] TEXT(255), [J2] TEXT(255));
INSERT INTO [Special_Package] VALUES (-1, 1, '土工', '10000'), (-1, 2, '', '20000');
CREATE TABLE [PlantTable] ([ID] INTEGER PRIMARY KEY, [Code] TEXT(255));
INSERT INTO [PlantTable] ([ID], [Code]) VALUES (1, '989000000001;1');
-- 007 LpSpe (特殊代価): definitions (SpeExe: one control starts at each No that is a multiple of 100000; Property is the
-- genmProperty number: 1 Type, 2 Item, 3 GridItem, 4 No, 6 Caption, 9 Text, 11 Visible, 15 Title, 16 Hip, 42 Other,
-- 44 Width; Type 1 form, 2 frame, 3 list combo, 6 text box, 10 price grid, 12 sheet head, 13 sheet rows; values and
-- conditions are tab-separated postfix formulas, $n.p = property p of control n), input history (SpeHistory) and the
-- sheet the generic special 150100000001 is used by (Val150).
CREATE TABLE [SpeExe] ([Special] TEXT(50), [No] INTEGER, [Property] INTEGER, [Value] MEMO, [Condition] MEMO);
CREATE TABLE [SpeHistory] ([Special] TEXT(50), [Code] TEXT(255), [History] MEMO, [Vals] MEMO);
INSERT INTO [Val150] ([Code], [vName], [vStand], [vUnit], [ValPrice1], [SortOrder], [Special], [vQuite]) VALUES ('15010000002000301', '特殊掘削', '条件による', 'm3', 0, 6, '150100000001', 1);
INSERT INTO [SpeExe] VALUES
 ('150100000001', 0, 1, '1', ''),
 ('150100000001', 1, 6, '"特殊掘削"', 'TRUE'),
 ('150100000001', 2, 44, '"150,600,150,1500,150,2250,150,750,150,1500"', 'TRUE'),
 ('150100000001', 100000, 1, '2', ''),
 ('150100000001', 100001, 6, '"条件"', 'TRUE'),
 ('150100000001', 100002, 11, 'TRUE', 'TRUE'),
 ('150100000001', 200000, 1, '3', ''),
 ('150100000001', 200001, 15, '"土質"', 'TRUE'),
 ('150100000001', 200002, 2, '"普通土"', 'TRUE'),
 ('150100000001', 200003, 2, '"硬土"', 'TRUE'),
 ('150100000001', 200004, 4, '0', 'TRUE'),
 ('150100000001', 200005, 11, 'TRUE', 'TRUE'),
 ('150100000001', 200006, 18, '"soil.txt"', 'TRUE'),
 ('150100000001', 300000, 1, '6', ''),
 ('150100000001', 300001, 15, '"数量"', 'TRUE'),
 ('150100000001', 300002, 9, '1', 'TRUE'),
 ('150100000001', 300003, 16, '"m3"', 'TRUE'),
 ('150100000001', 300004, 11, 'TRUE', 'TRUE'),
 ('150100000001', 400000, 1, '10', ''),
 ('150100000001', 400001, 15, '"運搬"', 'TRUE'),
 ('150100000001', 400002, 3, '9700000001', 'TRUE'),
 ('150100000001', 400003, 24, '5', 'TRUE'),
 ('150100000001', 400004, 11, 'TRUE', 'TRUE'),
 ('150100000001', 400005, 19, 'TRUE', 'TRUE'),
 ('150100000001', 400006, 23, '2', 'TRUE'),
 ('150100000001', 500000, 1, '12', ''),
 ('150100000001', 500001, 42, char(1) || '$0.32' || char(1) || char(1) || '$2.9' || replace('............', '.', char(1)), 'TRUE'),
 ('150100000001', 600000, 1, '13', ''),
 ('150100000001', 600001, 42, char(1) || char(1) || char(1) || '"8100000001"' || char(1) || char(1) || char(1) || char(1) || '$3.9' || char(1) || char(1), '$2.5' || char(9) || '0' || char(9) || '='),
 ('150100000001', 600002, 42, char(1) || char(1) || char(1) || '"8101000001"' || char(1) || char(1) || char(1) || char(1) || '$3.9' || char(9) || '2' || char(9) || '*' || char(1) || char(1), '$2.5' || char(9) || '1' || char(9) || '='),
 ('150100000001', 600003, 42, char(1) || char(1) || char(1) || '$4.25' || char(1) || '$4.26' || char(1) || '$4.27' || char(1) || '$4.28' || char(1) || '1' || char(1) || '$4.29' || char(1), 'TRUE');
ALTER TABLE [Version] ADD COLUMN [Comment] TEXT(255);
UPDATE [Version] SET [Comment] = '2023';
-- 003 Hikitugi: the plant-table columns the carry-over reads and writes (planting rows Kind 1100-1599, soil/改良材 rows Kind 9…).
ALTER TABLE [PlantTable] ADD COLUMN [Kind] TEXT(50);
ALTER TABLE [PlantTable] ADD COLUMN [Col] INTEGER;
ALTER TABLE [PlantTable] ADD COLUMN [HC] DOUBLE;
ALTER TABLE [PlantTable] ADD COLUMN [Number] TEXT(255);
ALTER TABLE [Val150s] ADD COLUMN [OutLine] TEXT(255); ALTER TABLE [Val150s] ADD COLUMN [Quantity2] DOUBLE; ALTER TABLE [Val150s] ADD COLUMN [PackageStandardCode] TEXT(50);
ALTER TABLE [Val190s] ADD COLUMN [OutLine] TEXT(255); ALTER TABLE [Val190s] ADD COLUMN [Quantity2] DOUBLE; ALTER TABLE [Val190s] ADD COLUMN [PackageStandardCode] TEXT(50);
ALTER TABLE [Val160s] ADD COLUMN [OutLine] TEXT(255); ALTER TABLE [Val160s] ADD COLUMN [Quantity2] DOUBLE; ALTER TABLE [Val160s] ADD COLUMN [PackageStandardCode] TEXT(50);
ALTER TABLE [Val800s] ADD COLUMN [OutLine] TEXT(255); ALTER TABLE [Val800s] ADD COLUMN [Quantity2] DOUBLE; ALTER TABLE [Val800s] ADD COLUMN [PackageStandardCode] TEXT(50);
ALTER TABLE [Val810s] ADD COLUMN [OutLine] TEXT(255); ALTER TABLE [Val810s] ADD COLUMN [Quantity2] DOUBLE; ALTER TABLE [Val810s] ADD COLUMN [PackageStandardCode] TEXT(50);
-- 007 planting (special codes 90000 < n < 100000, Kind = last 4 characters; the value code's characters 7-12 / 100 are
-- the size HC): Col 0-49 rows of that HC are the breakdown, Col > 49 rows are conditions (HC 0: Number field 1 = 1 check
-- box, Code = the words that switch it on, Disp = its text; HC = size: Number = quantity;operation;slot, operation 1
-- replaces the slot's price).
ALTER TABLE [PlantTable] ADD COLUMN [Disp] TEXT(255);
ALTER TABLE [PlantTable] ADD COLUMN [Zappi] TEXT(50);
INSERT INTO [PlantTable] ([Kind], [HC], [Col], [Code], [Number], [Disp], [Zappi]) VALUES
 ('0100', 3.0, 0, '8100000001', '0.5', '', ''),
 ('0100', 3.0, 1, '9700000001', '0.1', '', ''),
 ('0100', 0, 50, '夜間', '1', '夜間作業', ''),
 ('0100', 3.0, 50, '8101000001', '0.6;1;1', '', '');
INSERT INTO [Val150] ([Code], [vName], [vStand], [vUnit], [ValPrice1], [SortOrder], [vQuite], [Zappi]) VALUES ('15010000030000001', '高木植栽', 'H3.0', '本', 0, 7, 1, '');
-- 007 construction package ("P" codes: SpecialCode = the number after P): DataOrder 0 J5 = name<tab>spec<tab>spec2<tab>unit,
-- 1 = the labels, 2 = the kinds (COMBO, OPTION, INPUT, CRI…), rows over 100 = one answer each (J1… the choices) with its
-- standard price and its components: KPer → 0000000101, every other *Per between KPer and SPer → the land code of its
-- *CODE (Cri_PackageStand), SPer → 0000000104.
ALTER TABLE [Special_Package] ADD COLUMN [J3] TEXT(255);
ALTER TABLE [Special_Package] ADD COLUMN [J4] TEXT(255);
ALTER TABLE [Special_Package] ADD COLUMN [J5] TEXT(255);
ALTER TABLE [Special_Package] ADD COLUMN [K1CODE] TEXT(20);
ALTER TABLE [Special_Package] ADD COLUMN [KPer] DOUBLE;
ALTER TABLE [Special_Package] ADD COLUMN [K1Per] DOUBLE;
ALTER TABLE [Special_Package] ADD COLUMN [SPer] DOUBLE;
ALTER TABLE [Special_Package] ADD COLUMN [StandardPrice] CURRENCY;
INSERT INTO [Special_Package] ([SpecialCode], [DataOrder], [J1], [J5]) VALUES (1, 0, '', '土工 掘削' || char(9) || '土砂' || char(9) || '' || char(9) || 'm3');
INSERT INTO [Special_Package] ([SpecialCode], [DataOrder], [J1]) VALUES (1, 1, '土質'), (1, 2, 'COMBO');
INSERT INTO [Special_Package] ([SpecialCode], [DataOrder], [J1], [K1CODE], [KPer], [K1Per], [SPer], [StandardPrice]) VALUES
 (1, 101, '土砂', '10001', 0.3, 1, 0, 520),
 (1, 102, '岩塊', '10002', 0.4, 1, 0, 1800);
INSERT INTO [Val150] ([Code], [vName], [vStand], [vUnit], [vQuite], [SortOrder]) VALUES ('15010000004000001', '土工 掘削', '施工パッケージ', 'm3', 1, 8);
-- 007 package favourites (P00002): a price grid (CRI, CRILIST entries, TARGETCODE = the component it fills) and a
-- correction grid (CRIHOSEI), which brings the ☆ button over price grids listing 0303… prices; OK counts the picked
-- price in LpSet FavoriteSpecial.
INSERT INTO [Special_Package] ([SpecialCode], [DataOrder], [J1], [J5]) VALUES (2, 0, '', '舗装' || char(9) || 'アスファルト' || char(9) || '' || char(9) || 'm2');
INSERT INTO [Special_Package] ([SpecialCode], [DataOrder], [J1], [J2]) VALUES (2, 1, '合材規格', '補正'), (2, 2, 'CRI', 'CRIHOSEI'), (2, 3, 'J0', 'J0'),
 (2, 10, 'CRILIST:0303000001', ''), (2, 11, 'CRILIST:0303000002', ''), (2, 12, 'TARGETCODE:10001', '');
INSERT INTO [Special_Package] ([SpecialCode], [DataOrder], [J1], [K1CODE], [KPer], [K1Per], [SPer], [StandardPrice]) VALUES (2, 101, '', '10001', 0.3, 1, 0, 700);
INSERT INTO [Val150] ([Code], [vName], [vStand], [vUnit], [vQuite], [SortOrder]) VALUES ('15010000005000001', '舗装', '施工パッケージ', 'm2', 1, 9);
-- 007 child special: 150100000003's sheet row is the sheet its command button (type 11: 31 Argv = the child's
-- special code, 42 = make the child's sheet) makes with the child 150100000002; the child's new code comes back as $2.32.
INSERT INTO [Val150] ([Code], [vName], [vStand], [vUnit], [vQuite], [SortOrder], [Special]) VALUES
 ('15010000002000302', '矢板打込', '条件による', '枚', 1, 10, '150100000002'),
 ('15010000002000303', '土留工', '条件による', 'm', 1, 11, '150100000003');
INSERT INTO [SpeExe] VALUES
 ('150100000002', 0, 1, '1', ''),
 ('150100000002', 1, 6, '"矢板打込"', 'TRUE'),
 ('150100000002', 2, 44, '"150,600,150,1500,150,2250,150,750,150,1500"', 'TRUE'),
 ('150100000002', 100000, 1, '2', ''),
 ('150100000002', 100001, 6, '"条件"', 'TRUE'),
 ('150100000002', 100002, 11, 'TRUE', 'TRUE'),
 ('150100000002', 200000, 1, '6', ''),
 ('150100000002', 200001, 15, '"人数"', 'TRUE'),
 ('150100000002', 200002, 9, '1', 'TRUE'),
 ('150100000002', 200003, 11, 'TRUE', 'TRUE'),
 ('150100000002', 300000, 1, '12', ''),
 ('150100000002', 300001, 42, char(1) || '$0.32' || replace('..............', '.', char(1)), 'TRUE'),
 ('150100000002', 400000, 1, '13', ''),
 ('150100000002', 400001, 42, char(1) || char(1) || char(1) || '"8100000001"' || char(1) || char(1) || char(1) || char(1) || '$2.9' || char(1) || char(1), 'TRUE'),
 ('150100000003', 0, 1, '1', ''),
 ('150100000003', 1, 6, '"土留工"', 'TRUE'),
 ('150100000003', 2, 44, '"150,600,150,1500,150,2250,150,750,150,1500"', 'TRUE'),
 ('150100000003', 100000, 1, '2', ''),
 ('150100000003', 100001, 6, '"条件"', 'TRUE'),
 ('150100000003', 100002, 11, 'TRUE', 'TRUE'),
 ('150100000003', 200000, 1, '11', ''),
 ('150100000003', 200001, 15, '"矢板"', 'TRUE'),
 ('150100000003', 200002, 6, '"矢板打込..."', 'TRUE'),
 ('150100000003', 200003, 31, '"150100000002"', 'TRUE'),
 ('150100000003', 200004, 42, 'TRUE', 'TRUE'),
 ('150100000003', 200005, 11, 'TRUE', 'TRUE'),
 ('150100000003', 300000, 1, '12', ''),
 ('150100000003', 300001, 42, char(1) || '$0.32' || replace('..............', '.', char(1)), 'TRUE'),
 ('150100000003', 400000, 1, '13', ''),
 ('150100000003', 400001, 42, char(1) || char(1) || char(1) || '$2.32' || char(1) || char(1) || char(1) || char(1) || '1' || char(1) || char(1), 'TRUE');
