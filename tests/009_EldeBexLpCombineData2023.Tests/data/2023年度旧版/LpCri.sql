-- (test data) LpCri.mdb of a second, older 歩掛・経費 data set beside 2023年度 (009 CombineData): the unit-price tables 009's
-- labour/material/machine/market/package/county copies read, with prices that differ from 2023年度. It has no
-- 建設物価 prices (Cri_KB empty), so with it as the base 009 hides the county-price (県単価) row.
CREATE TABLE [Version] ([Ver] TEXT(50), [Comment] TEXT(255));
INSERT INTO [Version] ([Ver], [Comment]) VALUES ('2023,0,0', '2023旧版');
CREATE TABLE [Cri] ([Code] TEXT(20) PRIMARY KEY, [cName] TEXT(255), [cStand] TEXT(255), [cUnit] TEXT(50), [Price1] DOUBLE, [Price2] DOUBLE, [Price3] DOUBLE, [Price4] DOUBLE, [Price5] DOUBLE, [Price6] DOUBLE, [Price7] DOUBLE, [Price8] DOUBLE, [Price9] DOUBLE, [Price10] DOUBLE, [Index] INTEGER, [ChangeCode] TEXT(20), [PriceDay] TEXT(10));
CREATE TABLE [Cri_KB] ([Code] TEXT(20) PRIMARY KEY, [cName] TEXT(255), [cStand] TEXT(255), [cUnit] TEXT(50), [Price1] DOUBLE, [Price2] DOUBLE, [Price3] DOUBLE, [Price4] DOUBLE, [Price5] DOUBLE, [Price6] DOUBLE, [Price7] DOUBLE, [Price8] DOUBLE, [Price9] DOUBLE, [Price10] DOUBLE, [Index] INTEGER, [ChangeCode] TEXT(20), [PriceDay] TEXT(10));
CREATE TABLE [Cri_Ind] ([ID] INTEGER PRIMARY KEY, [StrtCode] TEXT(20), [EndCode] TEXT(20), [BigIndex] TEXT(255), [MdlIndex] TEXT(255), [SmlIndex] TEXT(255));
CREATE TABLE [Cri_IndKB] ([ID] INTEGER PRIMARY KEY, [StrtCode] TEXT(20), [EndCode] TEXT(20), [BigIndex] TEXT(255), [MdlIndex] TEXT(255), [SmlIndex] TEXT(255));
CREATE TABLE [Cri_Memo] ([Code] TEXT(20) PRIMARY KEY, [MemoUser] TEXT(255), [MemoLand] TEXT(255));
CREATE TABLE [Woody] ([Code] TEXT(20) PRIMARY KEY, [HC] TEXT(50), [cName] TEXT(255), [cStand] TEXT(255), [cUnit] TEXT(50), [Price1] DOUBLE, [Price2] DOUBLE, [Price3] DOUBLE, [Price4] DOUBLE, [Price5] DOUBLE, [Price6] DOUBLE, [Price7] DOUBLE, [Price8] DOUBLE, [Price9] DOUBLE, [Price10] DOUBLE, [Extra1] TEXT(20), [Extra2] TEXT(60), [PriceDay] TEXT(10));
CREATE TABLE [Woody_KB] ([Code] TEXT(20) PRIMARY KEY, [HC] TEXT(50), [cName] TEXT(255), [cStand] TEXT(255), [cUnit] TEXT(50), [Price1] DOUBLE, [Price2] DOUBLE, [Price3] DOUBLE, [Price4] DOUBLE, [Price5] DOUBLE, [Price6] DOUBLE, [Price7] DOUBLE, [Price8] DOUBLE, [Price9] DOUBLE, [Price10] DOUBLE, [Extra1] TEXT(20), [Extra2] TEXT(60), [PriceDay] TEXT(10));
CREATE TABLE [Woody_Index] ([ID] INTEGER PRIMARY KEY, [BigIndex] TEXT(255));
CREATE TABLE [WoodySub] ([Code] TEXT(20) PRIMARY KEY, [HC] TEXT(50), [cName] TEXT(255), [cStand] TEXT(255), [cUnit] TEXT(50), [PriceDay] TEXT(10));
CREATE TABLE [Cri_Base] ([Code] TEXT(20) PRIMARY KEY, [HC] TEXT(50), [Index] INTEGER, [cName] TEXT(255), [cStand] TEXT(255), [cUnit] TEXT(50), [県Code] TEXT(20), [県ID] INTEGER, [種別ID] INTEGER, [Price1] DOUBLE, [Price2] DOUBLE, [Price3] DOUBLE, [Price4] DOUBLE, [Price5] DOUBLE, [Price6] DOUBLE, [Price7] DOUBLE, [Price8] DOUBLE, [Price9] DOUBLE, [Price10] DOUBLE);
CREATE TABLE [Cri_Base_Ind] ([県ID] INTEGER, [種別ID] INTEGER, [BigName] TEXT(255), [MdlName] TEXT(255), [info] TEXT(255), [Price1] TEXT(64), [Price2] TEXT(64));
CREATE TABLE [Cri_PackageStand] ([PStandCode] TEXT(20) PRIMARY KEY, [pName] TEXT(255), [pStand] TEXT(255), [pUnit] TEXT(50), [Price] DOUBLE, [PriceKen] DOUBLE, [PriceKei] DOUBLE, [SortOrder] INTEGER);
CREATE TABLE [Cri_IndRelation] ([CodeS] TEXT(20), [CodeK] TEXT(20));
CREATE TABLE [Cri_Relation] ([CodeS] TEXT(20), [CodeK] TEXT(20));
-- index tree: a BigIndex row opens a block of 10000, a MdlIndex row one of 100; the market (96) block comes first here
INSERT INTO [Cri_Ind] VALUES (10001, '8100000000', '8102000000', '労務', '土木一般', '作業員（旧）');
INSERT INTO [Cri_Ind] VALUES (15001, '9600000000', '9601000000', '市場単価', '土工', '掘削（旧）');
INSERT INTO [Cri_Ind] VALUES (20001, '0101000000', '0101010000', 'セメント・生コン', 'セメント', 'ポルトランドセメント（旧）'), (20101, '0102000000', '0102010000', '', '生コンクリート', '普通コンクリート（旧）');
INSERT INTO [Cri_Ind] VALUES (30001, '8200000000', '8201000000', '建設機械', 'ブルドーザ', '普通ブルドーザ（旧）');
INSERT INTO [Cri] VALUES ('8100000001', '普通作業員', '', '人', 19000, 19300, 18700, 0, 0, 0, 0, 0, 0, 0, 1, '', '2022/10/01');
INSERT INTO [Cri] VALUES ('8101000001', '特殊作業員', '', '人', 22500, 23000, 22000, 0, 0, 0, 0, 0, 0, 0, 1, '', '2022/10/01');
INSERT INTO [Cri] VALUES ('0101000001', 'ポルトランドセメント', '普通 袋物 25kg', '袋', 750, 770, 730, 0, 0, 0, 0, 0, 0, 0, 1, '', '2022/10/01');
INSERT INTO [Cri] VALUES ('0102000001', '生コンクリート', '18-8-40', 'm3', 14000, 14500, 13500, 0, 0, 0, 0, 0, 0, 0, 1, '', '2022/10/01');
INSERT INTO [Cri] VALUES ('8200000001', 'ブルドーザ', '普通 3t', '日', 20000, 20000, 20000, 0, 0, 0, 0, 0, 0, 0, 1, '', '2022/10/01');
INSERT INTO [Cri] VALUES ('9600000001', '掘削', '市場単価 土砂', 'm3', 350, 360, 340, 0, 0, 0, 0, 0, 0, 0, 1, '', '2022/10/01');
INSERT INTO [Cri_Memo] VALUES ('0101000001', '旧版の単価', '');
INSERT INTO [Woody_Index] VALUES (1201, '高木');
INSERT INTO [Woody] VALUES ('12010000001', '3.0', 'クスノキ', 'H3.0 C0.15 W0.8', '本', 17000, 17500, 16500, 0, 0, 0, 0, 0, 0, 0, '0000000000', '', '2022/10/01');
INSERT INTO [WoodySub] VALUES ('30000010000', '0', '規格高木', '', '', '2022/10/01');
INSERT INTO [Cri_Base_Ind] VALUES (1, 0, '東京都', '', '', '', ''), (1, 1, '土木資材', '骨材', 'tokyo.html', '東京', '多摩');
INSERT INTO [Cri_Base] ([Code], [HC], [Index], [cName], [cStand], [cUnit], [県Code], [県ID], [種別ID], [Price1], [Price2]) VALUES ('14000000000001', '', 1, '再生砕石', 'RC-40', 'm3', 'T-001', 1, 1, 2700, 2900);
INSERT INTO [Cri_PackageStand] VALUES ('10001', '土工 掘削', '土砂 オープンカット', 'm3', 480, 460, 500, 1);
INSERT INTO [Cri_IndRelation] VALUES ('8100000000', '8100000000');
INSERT INTO [Cri_Relation] VALUES ('8100000001', '8100000001');
