-- 005 CriMaster (単価管理): settings it reads in LpSet.mdb (year set, parent kind/year, region names, tree lists, version gate, print settings, window places).
CREATE TABLE [Version] ([Ver] TEXT(50));
INSERT INTO [Version] ([Ver]) VALUES ('2023,1,0');
CREATE TABLE [OpenChk] ([MdbName] TEXT(50), [Version] TEXT(50));
INSERT INTO [OpenChk] VALUES ('LPSET', '2023,1,0;2023,99,99'), ('LPVAL', '2023,1,0;2023,99,99'), ('LPCRI', '2023,1,0;2023,99,99');
CREATE TABLE [Environ] ([ID] INTEGER PRIMARY KEY, [SetName] TEXT(255));
INSERT INTO [Environ] ([ID], [SetName]) VALUES (60, '0'), (61, '2023年度'), (110, '2023年度'), (11, '東京'), (12, '大阪'), (13, '名古屋'), (14, '福岡'), (15, '札幌'), (16, '仙台'), (17, '広島'), (18, '高松'), (19, '新潟'), (20, '那覇'), (1101, '常緑'), (1102, '落葉'), (1201, '高木'), (1202, '中木'), (1203, '低木'), (1301, '針葉樹'), (1302, '広葉樹'), (1401, '株立'), (1402, '単幹'), (1501, '日向'), (1502, '日陰'), (1801, '速い'), (1802, '普通'), (1803, '遅い'), (1901, '強い'), (1902, '普通'), (1903, '弱い'), (2001, '有'), (2002, '無'), (1601, '春'), (1602, '初夏'), (1603, '夏'), (1604, '晩夏'), (1605, '秋'), (1606, '晩秋'), (1607, '冬'), (1608, '早春'), (1701, '白'), (1702, '赤'), (1703, '桃'), (1704, '黄'), (1705, '橙'), (1706, '紫'), (1707, '青'), (1708, '緑'), (1709, '茶'), (1710, '複色'), (2101, '芳香'), (2201, '紅葉'), (2301, '実もの'), (2401, '刈込可'), (2501, '耐潮'), (2601, '耐寒'), (2701, '耐暑'), (2801, '耐煙'), (2901, '耐陰'), (100100, 'ユーザー項目1'), (100200, 'ユーザー項目2'), (100300, 'ユーザー項目3'), (100400, 'ユーザー項目4'), (100500, 'ユーザー項目5'), (100601, '分類1'), (100602, '分類2'), (100603, '分類3'), (100604, '分類4'), (100605, '分類5'), (100701, '選択1-1'), (100702, '選択1-2'), (100703, '選択1-3'), (100801, '選択2-1'), (100802, '選択2-2'), (100803, '選択2-3'), (100901, '選択3-1'), (100902, '選択3-2'), (100903, '選択3-3'), (101001, '選択4-1'), (101002, '選択4-2'), (101003, '選択4-3'), (101101, '選択5-1'), (101102, '選択5-2'), (101103, '選択5-3');
CREATE TABLE [Setting] ([Type] INTEGER, [Name] TEXT(255), [StrValue] TEXT(255), [NumValue] DOUBLE);
CREATE TABLE [SetPlace] ([FormName] TEXT(255), [PosTop] INTEGER, [PosLeft] INTEGER, [PosHeight] INTEGER, [PosWidth] INTEGER);
-- 004 EditCover (表紙編集): Environ 1 (estimate folder), print options, cover-editor options, table column titles/widths.
INSERT INTO [Environ] ([ID], [SetName]) VALUES (1, '');
CREATE TABLE [SetOption] ([ID] INTEGER PRIMARY KEY, [Contents] TEXT(255), [Result] INTEGER);
INSERT INTO [SetOption] ([ID], [Contents], [Result]) VALUES (601, '', 0), (602, '', 1), (603, '', 1), (613, '', 0), (634, '', 12), (635, '', 10), (636, '', 9), (637, '', 0), (638, '', 0), (639, '', 70), (640, '', 0), (641, '', 0), (642, '', 0), (643, '', 15), (644, '', 10), (645, '', 15), (646, '', 15), (647, '', 1), (649, '', 0), (652, '', 0), (654, '', 0), (655, '', 0), (658, '', 1), (659, '', 1), (660, '', 1), (661, '', 0), (662, '', 0), (663, '', 0), (664, '', 0), (665, '', 100), (667, '', 0), (668, '', 0), (687, '', 0), (688, '', 0), (689, '', 0), (631, 'ＭＳ 明朝', 0), (632, 'ＭＳ 明朝', 0), (633, 'ＭＳ 明朝', 0), (691, '内 消費税等,', 0), (692, '消費税等含まず', 0);
CREATE TABLE [SetEditCover] ([ID] INTEGER PRIMARY KEY, [num] INTEGER, [Explain] TEXT(255));
INSERT INTO [SetEditCover] ([ID], [num], [Explain]) VALUES (1001, 5, 'グリッドの単位(mm)'), (1002, -1, 'グリッドに合わせる'), (1003, -1, '項目の枠'), (1004, 16777215, '色1'), (1005, 255, '色2'), (1006, 16711680, '色3'), (1007, 32768, '色4'), (1008, 12632256, '色5'), (1011, -1, 'グリッドの表示'), (1012, 0, 'テキストの表示');
CREATE TABLE [PrintWidth] ([ID] INTEGER PRIMARY KEY, [Ptn] INTEGER, [pData1] TEXT(50), [pData2] TEXT(50), [pData3] TEXT(50), [pData4] TEXT(50), [pData5] TEXT(50), [pData6] TEXT(50), [pData7] TEXT(50), [pData8] TEXT(50), [pData9] TEXT(50), [pData10] TEXT(50), [pData11] TEXT(50), [pData12] TEXT(50));
INSERT INTO [PrintWidth] ([ID], [Ptn], [pData1], [pData2], [pData3], [pData4], [pData5], [pData6], [pData7], [pData8], [pData9], [pData10], [pData11]) VALUES (11, 0, '名称', '', '', '', '', '数量', '単位', '単価', '金額', '摘要', ''), (12, 0, '30', '10', '0', '0', '0', '12', '8', '15', '18', '20', '0');
-- 001 ValMaster (代価管理): plant table whose codes follow a renamed unit-price (代価) code.
CREATE TABLE [PlantTable] ([ID] INTEGER PRIMARY KEY, [Code] TEXT(255));
INSERT INTO [PlantTable] ([ID], [Code]) VALUES (1, '1501000000100010;1');
-- 007 LpSpe: the unit prices picked most often for each package special (施工パッケージ型 favourites).
CREATE TABLE [FavoriteSpecial] ([SpecialCode] TEXT(50), [CriCode] TEXT(20), [UsedCount] INTEGER);
