-- LpExp.mdb of a second, older 歩掛・経費 data set beside 2023年度 (009 CombineData copies its expense tables).
CREATE TABLE [Version] ([Ver] TEXT(50), [Comment] TEXT(255));
INSERT INTO [Version] ([Ver], [Comment]) VALUES ('2023,0,0', '2023旧版');
CREATE TABLE [Expenses] ([ID] INTEGER PRIMARY KEY, [Big] INTEGER, [Mdl] INTEGER, [Sml] INTEGER,
  [Field1] TEXT(255), [Field2] TEXT(255), [Field3] TEXT(255), [Field4] TEXT(255), [Field5] TEXT(255), [Field6] TEXT(255), [Field7] TEXT(255),
  [Name1] TEXT(255), [Name2] TEXT(255), [Name3] TEXT(255), [Name4] TEXT(255), [Line] INTEGER,
  [経費Name] TEXT(255), [経費ToolTip] TEXT(255), [式Name] TEXT(255), [経費環境] BIT);
CREATE TABLE [ExpOption] ([ID] INTEGER PRIMARY KEY, [Big] INTEGER, [Mdl] INTEGER, [Kind] INTEGER, [Result] INTEGER,
  [LclStr1] TEXT(255), [Contents] TEXT(255), [Comment] TEXT(255));
CREATE TABLE [MinPrice] ([Big] INTEGER, [Mdl] INTEGER, [Sml] INTEGER, [NewItem] BIT, [SortOrder] INTEGER, [Text1] TEXT(255));
INSERT INTO [Expenses] VALUES (1, 1, 0, 0, '', '', '', '', '', '', '', '共通仮設費', '', '', '', 1, '共通仮設費（旧）', '', '', 0);
INSERT INTO [ExpOption] VALUES (1, 1, 0, 1, 0, '', '率計算', '旧版');
INSERT INTO [MinPrice] VALUES (1, 0, 0, 0, 1, '直接工事費');
