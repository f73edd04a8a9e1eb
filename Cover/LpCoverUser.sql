-- LpCoverUser.mdb: the user's cover layouts (表紙（控） Ptn1 1-2, ユーザー設定 Ptn1 11-16), same 印刷 table as LpCover.
CREATE TABLE [VERSION] ([Ver] INTEGER, [Comment] TEXT(255));
INSERT INTO [VERSION] ([Ver], [Comment]) VALUES (2023, '2023');
-- The columns stand in genumCovProp order (0..27): the program reads and writes them by position.
CREATE TABLE [印刷] ([Ptn1] INTEGER, [Ptn2] INTEGER, [Ptn_Nm] TEXT(50), [Ptn3] INTEGER, [Flg] INTEGER, [種別] INTEGER,
  [Data] TEXT(255), [Font] TEXT(50), [FontSize] SINGLE, [FontBold] BIT, [X1] INTEGER, [Y1] INTEGER, [X2] INTEGER, [Y2] INTEGER,
  [Lines] INTEGER, [Align] INTEGER, [LineStyle] INTEGER, [S_DATA1] TEXT(255), [S_DATA2] TEXT(255), [S_DATA3] TEXT(255),
  [S_DATA4] TEXT(255), [S_DATA5] TEXT(50), [UnderLine] INTEGER, [FontItalic] BIT, [ForeColor] INTEGER, [PROTECT] INTEGER,
  [Logo] LONGBINARY, [ItemZOrder] INTEGER);
INSERT INTO [印刷] ([Ptn1], [Ptn2], [Ptn_Nm], [Ptn3], [Flg], [種別]) VALUES (1, 0, '表紙（控）1', 0, 1, 0);
INSERT INTO [印刷] ([Ptn1], [Ptn2], [Ptn_Nm], [Ptn3], [Flg], [種別]) VALUES (2, 0, '表紙（控）2', 0, 1, 0);
INSERT INTO [印刷] ([Ptn1], [Ptn2], [Ptn_Nm], [Ptn3], [Flg], [種別]) VALUES (11, 0, 'ユーザー設定1', 0, 1, 0);
INSERT INTO [印刷] ([Ptn1], [Ptn2], [Ptn_Nm], [Ptn3], [Flg], [種別]) VALUES (12, 0, 'ユーザー設定2', 0, 1, 0);
INSERT INTO [印刷] ([Ptn1], [Ptn2], [Ptn_Nm], [Ptn3], [Flg], [種別]) VALUES (13, 0, 'ユーザー設定3', 0, 1, 0);
INSERT INTO [印刷] ([Ptn1], [Ptn2], [Ptn_Nm], [Ptn3], [Flg], [種別]) VALUES (14, 0, 'ユーザー設定4', 0, 1, 0);
INSERT INTO [印刷] ([Ptn1], [Ptn2], [Ptn_Nm], [Ptn3], [Flg], [種別]) VALUES (15, 0, 'ユーザー設定5', 0, 1, 0);
INSERT INTO [印刷] ([Ptn1], [Ptn2], [Ptn_Nm], [Ptn3], [Flg], [種別]) VALUES (16, 0, 'ユーザー設定6', 0, 1, 0);
