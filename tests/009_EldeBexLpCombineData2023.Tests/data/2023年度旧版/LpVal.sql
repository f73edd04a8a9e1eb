-- LpVal.mdb of a second, older 歩掛・経費 data set beside 2023年度: 009 CombineData takes chosen categories from it.
-- Only the tables 009's market (市場単価) and package (施工パッケージ) copies read; prices differ from 2023年度.
CREATE TABLE [Version] ([Ver] TEXT(255));
INSERT INTO [Version] ([Ver]) VALUES ('2023,0,0');
CREATE TABLE [Val190_Ind] ([ID] INTEGER PRIMARY KEY, [StrtCode] TEXT(255), [EndCode] TEXT(255), [BigIndex] TEXT(255), [MdlIndex] TEXT(255), [SmlIndex] TEXT(255));
CREATE TABLE [Val190] ([Code] TEXT(255), [vName] TEXT(255), [vStand] TEXT(255), [vStand2] TEXT(255), [vUnit] TEXT(255), [ValPrice1] CURRENCY, [ValPrice2] CURRENCY, [JPer] INTEGER, [UserCode] TEXT(255), [Reference] TEXT(255), [Search1] TEXT(255), [Search2] TEXT(255), [SortOrder] INTEGER, [Outline] TEXT(255), [Special] TEXT(255), [PackageStandardPrice] CURRENCY, [vQuite] DOUBLE, [Zappi] TEXT(255), [ReCode] TEXT(255), [KanriCode] TEXT(255));
CREATE TABLE [Val190s] ([ValCode] TEXT(255), [Code] TEXT(255), [Zappi] TEXT(255), [ID] INTEGER, [Quantity] DOUBLE);
CREATE TABLE [SpeExe] ([Special] TEXT(50), [No] INTEGER, [Property] INTEGER, [Value] MEMO, [Condition] MEMO);
CREATE TABLE [Special_Package] ([SpecialCode] INTEGER, [DataOrder] INTEGER, [J1] TEXT(255), [J2] TEXT(255));
INSERT INTO [Val190_Ind] VALUES (10001, '1901000000100000', '1901000000200000', '共通', '型枠', '型枠（旧）');
INSERT INTO [Val190] VALUES ('1901000000100010', '型枠', '一般型枠', NULL, 'm2', 6800, 6300, 90, NULL, NULL, '型枠', NULL, 1, '', NULL, 0, 1, '', NULL, 'K190-1');
INSERT INTO [Val190s] VALUES ('1901000000100010', '8101000001', '', 1, 0.35);
INSERT INTO [SpeExe] VALUES ('120000000001', 0, 1, '1', ''), ('190100000001', 0, 1, '1', ''), ('150100000009', 0, 1, '1', '');
INSERT INTO [Special_Package] VALUES (-1, 1, '土工（旧）', '10000');
