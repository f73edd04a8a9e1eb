-- LpExp.mdb: expense (経費) settings, their options and the minimum-price (制限価格) items; 003 carries a user's over.
CREATE TABLE [Version] ([Ver] TEXT(50), [Comment] TEXT(255));
INSERT INTO [Version] ([Ver], [Comment]) VALUES ('2023,1,0', '2023');
CREATE TABLE [Expenses] ([ID] INTEGER PRIMARY KEY, [Big] INTEGER, [Mdl] INTEGER, [Sml] INTEGER,
  [Field1] TEXT(255), [Field2] TEXT(255), [Field3] TEXT(255), [Field4] TEXT(255), [Field5] TEXT(255), [Field6] TEXT(255), [Field7] TEXT(255),
  [Name1] TEXT(255), [Name2] TEXT(255), [Name3] TEXT(255), [Name4] TEXT(255), [Line] INTEGER,
  [経費Name] TEXT(255), [経費ToolTip] TEXT(255), [式Name] TEXT(255), [経費環境] BIT);
CREATE TABLE [ExpOption] ([ID] INTEGER PRIMARY KEY, [Big] INTEGER, [Mdl] INTEGER, [Kind] INTEGER, [Result] INTEGER,
  [LclStr1] TEXT(255), [Contents] TEXT(255), [Comment] TEXT(255), [Sml] INTEGER, [Total] DOUBLE, [LclStr2] TEXT(255), [LclStr3] TEXT(255));
CREATE TABLE [MinPrice] ([Big] INTEGER, [Mdl] INTEGER, [Sml] INTEGER, [NewItem] BIT, [SortOrder] INTEGER, [Text1] TEXT(255), [Memo1] MEMO, [Explain] MEMO, [MakedLand] BIT);

-- 008 MinPrice (制限価格逆算): expense standards (Exp_Ind), rounding rows (Exp_Marume) and the rows of one standard, Big=1
-- (国土交通省), enough for one calculation end to end. Rate rows (Expenses Mdl 1/2/3, Sml = class): the rate is Field1 up to
-- the amount Field5, then up to Field6 Field2 × P ^ Field3 (Mdl 1, 2) or Field2 × log10(P) + Field3 (Mdl 3), rounded to 2
-- places, and Field4 above it. Mdl 99: the lines of
-- the breakdown (Field2 name, Field3 shown, Field4 level column, Field5 row code). 機器間接費 (DialogExpCalcKiki): Mdl 35
-- 設備等分類 (Field1 the engineers' rate %; Sml 18 the SI rate), Mdl 36 the 機器管理費 rate on the equipment cost (bands as
-- above), Mdl 37 its corrections (Field1; Sml 4 takes the user's); Exp_Marume 80/7, 81/4, 82/3 (LclStr1 1: subtracted) keep
-- the equipment cost out of the rate bases. Mdl 10 Sml 2: a 契約保証 rate. Sml -1 heads each group: 式Name names its term in
-- the formula list (DialogExpItiran); Mdl 5's Field1 '補正係数' makes the place a factor. The heads of Mdl 13, 31/32,
-- 33/34 and 46/47 show their corrections' checks in the conditions form; a check saves 0 or 1, the Sml of the row whose
-- Field1 the code takes (経費Name names the choice in the conditions): 33/46/31 現場管理費 and 34/47/32 共通仮設費 factors
-- (Sml 0: 1), Mdl 13 points added to the 現場管理費率 (Sml 0: 0), which 工種区分 Sml 8 (砂防工事) alone enables.
-- Figures are sample values.
CREATE TABLE [Exp_Ind] ([ID] INTEGER PRIMARY KEY, [Big] INTEGER, [Name] TEXT(255), [Visible] BIT);
INSERT INTO [Exp_Ind] ([ID], [Big], [Name], [Visible]) VALUES (1, 1, '国土交通省', -1);
CREATE TABLE [Exp_Marume] ([ID] INTEGER PRIMARY KEY, [Mdl] INTEGER, [Sml] INTEGER, [Value] TEXT(255),
  [LclStr1] TEXT(255), [LclStr2] TEXT(255), [LclStr3] TEXT(255), [LclStr4] TEXT(255));
INSERT INTO [Exp_Marume] ([ID], [Mdl], [Sml], [Value], [LclStr1], [LclStr2], [LclStr3], [LclStr4]) VALUES
 (1, 80, -1, '経費の金額補正', '', '0', '', ''),
 (2, 80, 4, '共通仮設費の補正額', '', '1', '', ''),
 (3, 80, 7, '機器単体費（共通仮設費）', '1', '0', '', ''),
 (4, 81, 4, '機器単体費（現場管理費）', '1', '0', '', ''),
 (5, 82, 3, '機器単体費（一般管理費等）', '1', '0', '', '');
INSERT INTO [Expenses] ([ID], [Big], [Mdl], [Sml], [経費Name], [経費ToolTip], [Name1], [Field1], [Field2], [Field3], [Field4], [Field5], [Field6]) VALUES
 (2, 1, 2, 1, '一般土木工事', '', '', '21.00', '100', '-0.1', '12.59', '6000000', '1000000000'),
 (3, 1, 2, 2, '舗装工事', '', '', '18.90', '90', '-0.1', '11.33', '6000000', '1000000000'),
 (57, 1, 2, 8, '砂防工事', '', '', '23.10', '110', '-0.1', '13.85', '6000000', '1000000000'),
 (4, 1, 1, 1, '一般土木工事', '', '', '42.00', '200', '-0.1', '25.18', '6000000', '1000000000'),
 (5, 1, 1, 2, '舗装工事', '', '', '37.80', '180', '-0.1', '22.66', '6000000', '1000000000'),
 (58, 1, 1, 8, '砂防工事', '', '', '46.20', '220', '-0.1', '27.70', '6000000', '1000000000'),
 (6, 1, 3, 1, '一般管理費', '', '', '23.00', '-5', '56.49', '9.10', '5000000', '3000000000'),
 (8, 1, 5, 1, '一般', '', '', '1', '', '', '', '', ''),
 (10, 1, 7, 1, '前払金支出割合が35%を超え40%以下', '', '', '0', '', '', '', '', ''),
 (12, 1, 10, 1, '保証なし', '', '', '0', '', '', '', '', ''),
 (15, 1, 10, 2, '金銭的保証を必要とする', '', '', '0.04', '', '', '', '', ''),
 (59, 1, 13, 0, '対象外', '', '', '0', '', '', '', '', ''),
 (60, 1, 13, 1, '対象', '', '', '2.00', '', '', '', '', ''),
 (61, 1, 33, 0, '補正なし', '', '', '1', '', '', '', '', ''),
 (62, 1, 33, 1, '対象', '', '', '1.2', '', '', '', '', ''),
 (63, 1, 34, 0, '補正なし', '', '', '1', '', '', '', '', ''),
 (64, 1, 34, 1, '対象', '', '', '1.5', '', '', '', '', ''),
 (65, 1, 46, 0, '補正なし', '', '', '1', '', '', '', '', ''),
 (66, 1, 46, 1, '対象', '', '', '1.05', '', '', '', '', ''),
 (67, 1, 47, 0, '補正なし', '', '', '1', '', '', '', '', ''),
 (68, 1, 47, 1, '対象', '', '', '1.02', '', '', '', '', ''),
 (69, 1, 31, 0, '補正なし', '', '', '1', '', '', '', '', ''),
 (70, 1, 31, 1, '対象', '', '', '1.1', '', '', '', '', ''),
 (71, 1, 32, 0, '補正なし', '', '', '1', '', '', '', '', ''),
 (72, 1, 32, 1, '対象', '', '', '1.2', '', '', '', '', ''),
 (13, 1, 9, -1, '再計算', '', '', '', '', '', '', '', ''),
 (14, 1, 29, -1, '機器間接費を計上する', '機器の間接費を計算します', '', '', '', '', '', '', ''),
 (16, 1, 35, 1, '機械設備', '', '', '40.00', '', '', '', '', ''),
 (17, 1, 35, 18, 'システムインテグレーション', '', '', '30.00', '', '', '', '', ''),
 (18, 1, 36, 1, '機器管理費', '', '', '3.00', '', '', '3.00', '1000000000', '1000000000'),
 (19, 1, 37, 1, '補正なし', '', '', '1.00', '', '', '', '', ''),
 (39, 1, 37, 4, '係数を入力する', '', '', '1.00', '', '', '', '', ''),
 (20, 1, 99, 1, '', '', '', '', '直接工事費', '1', '4', '1000', ''),
 (21, 1, 99, 2, '', '', '', '', '共通仮設費（率分）', '1', '5', '1001', ''),
 (22, 1, 99, 3, '', '', '', '', '共通仮設費（積上分）', '0', '5', '1003', ''),
 (23, 1, 99, 4, '', '', '', '', '共通仮設費計', '1', '4', '1999', ''),
 (24, 1, 99, 5, '', '', '', '', '純工事費', '1', '4', '2000', ''),
 (25, 1, 99, 6, '', '', '', '', '現場管理費（率分）', '1', '5', '2001', ''),
 (26, 1, 99, 7, '', '', '', '', '現場管理費（積上分）', '0', '5', '2003', ''),
 (27, 1, 99, 8, '', '', '', '', '現場管理費計', '1', '4', '2999', ''),
 (36, 1, 99, 9, '', '', '', '', '技術者間接費', '0', '5', '2011', ''),
 (37, 1, 99, 10, '', '', '', '', '機器管理費', '0', '5', '2012', ''),
 (38, 1, 99, 11, '', '', '', '', '機器間接費', '0', '4', '2010', ''),
 (28, 1, 99, 12, '', '', '', '', '工事原価', '1', '4', '3000', ''),
 (29, 1, 99, 13, '', '', '', '', '一般管理費等（率分）', '1', '5', '3001', ''),
 (30, 1, 99, 14, '', '', '', '', '一般管理費等（積上分）', '0', '5', '3003', ''),
 (35, 1, 99, 15, '', '', '', '', '契約保証費', '0', '5', '3010', ''),
 (31, 1, 99, 16, '', '', '', '', '一般管理費等計', '1', '4', '3999', ''),
 (32, 1, 99, 17, '', '', '', '', '工事価格', '1', '4', '4000', ''),
 (33, 1, 99, 18, '', '', '', '', '消費税等相当額', '1', '4', '4001', ''),
 (34, 1, 99, 19, '', '', '', '', '工事費計（税込）', '1', '4', '5000', '');
INSERT INTO [Expenses] ([ID], [Big], [Mdl], [Sml], [経費Name], [経費ToolTip], [Field1], [式Name]) VALUES
 (1, 1, 2, -1, '工種区分', '工事の種類を選びます', '', '共通仮設費率'),
 (43, 1, 1, -1, '工種区分', '', '', '現場管理費率'),
 (44, 1, 3, -1, '一般管理費', '', '', '一般管理費等率'),
 (7, 1, 5, -1, '工事場所', '施工地域を選びます', '補正係数', '工事場所補正'),
 (45, 1, 4, -1, '工事場所', '', '', '工事場所補正'),
 (9, 1, 7, -1, '前払金', '前払金の支出割合', '', '前払金補正'),
 (11, 1, 10, -1, '契約保証', '契約の保証の方法', '', '契約保証率'),
 (46, 1, 21, -1, '施工時期補正', '', '', '施工時期補正率'),
 (47, 1, 13, -1, '砂防構造物の補正', '', '', '砂防補正率'),
 (48, 1, 33, -1, '被災地労働補正', '', '', '被災地労働補正'),
 (49, 1, 34, -1, '被災地労働補正', '', '', '被災地労働補正'),
 (50, 1, 46, -1, '週休２日補正', '', '', '週休２日補正'),
 (51, 1, 47, -1, '週休２日補正', '', '', '週休２日補正'),
 (52, 1, 31, -1, 'ICT導入補正', '', '', 'ICT導入補正'),
 (53, 1, 32, -1, 'ICT導入補正', '', '', 'ICT導入補正'),
 (54, 1, 35, -1, '設備等分類', '', '', '技術者間接費率'),
 (55, 1, 36, -1, '機器管理費', '', '', '機器管理費率'),
 (56, 1, 37, -1, '機器管理費の補正', '', '', '機器管理費補正');
INSERT INTO [ExpOption] ([ID], [Big], [Mdl], [Kind], [Result], [LclStr1]) VALUES
 (1, 1, 2, -1, 1, ''), (2, 1, 5, -1, 1, ''), (3, 1, 7, -1, 1, ''), (4, 1, 10, -1, 1, ''), (5, 1, 9, -1, 0, '');
INSERT INTO [MinPrice] ([Big], [Mdl], [Sml], [Text1], [SortOrder], [NewItem], [MakedLand]) VALUES
 (-1, 0, 0, '1', 0, 0, 0),
 (1, 0, 0, '基準（例）', 1, 0, 0),
 (1, 1, 0, '制限価格', 0, 0, 0),
 (1, 1, 100, '答え=直接工事費計*0.97+共通仮設費*0.9+現場管理費計*0.9+一般管理費等計*0.68+入力1', 0, 0, 0),
 (1, 1, 201, '調整額', 0, 0, 0),
 (1, 1, 202, '0', 0, 0, 0),
 (1, 1, 300, '工事価格（税抜）', 0, 0, 0);
-- 施工時期補正 (DialogExpCalcTouki): winter class (Mdl 9, Field1 factor), winter region (Mdl 26, Field1 name, Field2-3 the
-- first and the day after the last winter day) and the summer (熱中症対策) factor (Mdl 48 Sml 1). Sample values.
INSERT INTO [Expenses] ([ID], [Big], [Mdl], [Sml], [経費Name], [Field1], [Field2], [Field3]) VALUES
 (40, 1, 9, 1, '積雪寒冷地域', '0.5', '', ''),
 (41, 1, 26, 1, '', '北海道', '2023/11/01', '2024/04/01'),
 (42, 1, 48, 1, '熱中症対策', '1.2', '', '');
