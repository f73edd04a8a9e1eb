-- LpEstWork.mdb: estimate work index the cover reader fills (003 data carry-over copies every table but Version).
CREATE TABLE [Version] ([Ver] INTEGER, [Comment] TEXT(255));
INSERT INTO [Version] ([Ver], [Comment]) VALUES (2023, '2023');
CREATE TABLE [EstIndex] ([EstCode] INTEGER PRIMARY KEY, [EstFileName] TEXT(255), [EstPath] TEXT(255),
  [EstCreationTime] DATETIME, [EstLastAccessTime] DATETIME, [EstLastWriteTime] DATETIME, [EstFileSize] INTEGER,
  [EstData0] TEXT(255), [EstData1] TEXT(255), [EstData2] TEXT(255), [EstData3] TEXT(255), [EstData4] TEXT(255),
  [EstData5] TEXT(255), [EstData6] TEXT(255), [EstMakeLandVer] INTEGER);
CREATE TABLE [EstContents] ([EstCode] INTEGER, [ID] INTEGER, [List] INTEGER, [Data] TEXT(255));
CREATE TABLE [EstCoverItem] ([CoverID] INTEGER PRIMARY KEY, [Title] TEXT(255));
