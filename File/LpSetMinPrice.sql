-- LpSetMinPrice.mdb: settings of 008 MinPrice (制限価格逆算): options (ID 7 = consumption tax %) and named settings.
CREATE TABLE [SetOption] ([ID] INTEGER PRIMARY KEY, [Result] DOUBLE, [Contents] TEXT(255), [Comment] TEXT(255));
INSERT INTO [SetOption] ([ID], [Result], [Contents], [Comment]) VALUES (7, 10, '', '消費税率');
CREATE TABLE [Setting] ([Type] INTEGER, [Name] TEXT(255), [StrValue] TEXT(255), [NumValue] DOUBLE);
