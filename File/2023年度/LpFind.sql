-- LpFind.mdb: related-words dictionary (003 carries FindDictionary and Option over).
CREATE TABLE [Version] ([Ver] INTEGER, [Comment] TEXT(255));
INSERT INTO [Version] ([Ver], [Comment]) VALUES (2023, '2023');
CREATE TABLE [FindDictionary] ([ID] INTEGER PRIMARY KEY, [Word] TEXT(255), [FindWord] TEXT(255), [DefaultValue] BIT);
CREATE TABLE [Option] ([ID] INTEGER PRIMARY KEY, [Result] INTEGER, [Contents] TEXT(255));
