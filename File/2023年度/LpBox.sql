-- LpBox.mdb: trash of deleted unit prices (ごみ箱), written by 005 CriMaster.
CREATE TABLE [Version] ([Ver] TEXT(50), [Comment] TEXT(255));
INSERT INTO [Version] ([Ver], [Comment]) VALUES ('2023,1,0', '2023');
CREATE TABLE [Cri] ([Code] TEXT(20), [bName] TEXT(255), [bStand] TEXT(255), [bUnit] TEXT(50), [Price1] DOUBLE, [Price2] DOUBLE, [Price3] DOUBLE, [Price4] DOUBLE, [Price5] DOUBLE, [Price6] DOUBLE, [Price7] DOUBLE, [Price8] DOUBLE, [Price9] DOUBLE, [Price10] DOUBLE, [Index] INTEGER, [DelDate] TEXT(10), [ChangeCode] TEXT(20), [PriceDay] TEXT(10));
CREATE TABLE [Woody] ([Code] TEXT(20), [HC] TEXT(50), [bName] TEXT(255), [bStand] TEXT(255), [bUnit] TEXT(50), [Price1] DOUBLE, [Price2] DOUBLE, [Price3] DOUBLE, [Price4] DOUBLE, [Price5] DOUBLE, [Price6] DOUBLE, [Price7] DOUBLE, [Price8] DOUBLE, [Price9] DOUBLE, [Price10] DOUBLE, [Extra1] TEXT(20), [Extra2] TEXT(60), [DelDate] TEXT(10), [PriceDay] TEXT(10));
INSERT INTO [Cri] VALUES ('989000000003', '栗石', '', 'm3', 5000, 0, 0, 0, 0, 0, 0, 0, 0, 0, 3, '2023/05/01', '', '2023/04/01');
-- 001 ValMaster (代価管理): trash of deleted user unit prices (代価), emptied when a user index range is deleted.
CREATE TABLE [Val] ([Code] TEXT(255));
CREATE TABLE [Vals] ([ValCode] TEXT(255), [Code] TEXT(255));
