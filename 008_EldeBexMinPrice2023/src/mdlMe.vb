''' <summary>
''' Holds the program-wide state and helpers: enums whose numbers serve as mode codes, saved option
''' codes and grid column indices, plus global settings arrays such as gMoveWay and gnHeadRound.
''' Start_Color_Value_Set and Start_Code_Price_Set fill the gtColorValue and gtCriCodeRange
''' structures, and GetWordSet fills gLpWord from a local XML settings file or from built-in words;
''' these must run before any code reads those globals, because unset members are 0, Color.Empty or
''' Nothing. GetColHead1 and GetColHead2 turn a column family and a set number 0–3 into a concrete
''' column. SetGridHeadBackColor paints FormHead's three header grids with the Kousyumei level
''' colors, while RoundQuantity and RoundHeadTotal format numbers according to gMoveWay and
''' gnHeadRound. Every procedure except GetLevelColor runs under On Error Resume Next and clears Err
''' before returning, so errors raised inside them never reach the caller.
''' </summary>
Module mdlMe
    Friend Const gnYear As Integer = 2023

    '印刷用フォーム 通常利用するグリッドへの定義項目
    Friend frmPrint As New FormPrint()

    ''' <summary>
    ''' These path strings are only declared here and stay Nothing until other code assigns them.
    ''' </summary>
    Friend gsAppPath As String
    Friend gsDbPathWork As String
    Friend gsDbPathMasta As String

    ''' <summary>
    ''' Created by the shared field initializer, so every caller that uses dlgExpCalc gets this same
    ''' FormExpCalc object rather than a new one; dlgExpRateTemp below has no initializer and stays
    ''' Nothing until assigned.
    ''' </summary>
    Friend dlgExpCalc As New FormExpCalc
    Friend dlgExpRateTemp As DialogExpRate

    ''' <summary>
    ''' The numbers do not follow declaration order (eSuidouSai is 32 while eUser1 is 11), so code
    ''' should compare members by name, and any stored integer must keep its meaning. Values 10, 19
    ''' and 40 are the free numbers below 41; every other value from -1 to 39, plus 41, is already
    ''' taken.
    ''' </summary>
    Friend Enum GEnumExpCalcMode
        eNone = -1
        eMinkan = 0
        eKokudo = 1
        eTosi = 2
        eKenchiku = 3
        eNexco = 4
        eTotikairyo = 5
        eRindou = 6
        eKouwan = 7
        eSaigai = 8
        eSuidou = 9
        eSuidouSai = 32
        eOkugai = 33
        eJyosen = 34
        eUser1 = 11
        eUser2 = 12
        eUser3 = 13
        eUser4 = 14
        eUser5 = 15
        eUserPublic = 16
        eUserUnit = 17
        eUser2017 = 18  '緩和令(32% or 22%)
        ePrice = 20

        '1998年版
        eVer98 = 30
        eDenryoku = 31
        eKokudoUnit = 41
        eHousuidou = 21
        eHassuidou = 22
        eVigorousWater = 23
        eGesui = 24
        eUser0 = 25
        eKouji = 26
        eNoExp = 27
        ePipe = 28
        eUser2020 = 29
        eCompositType_A = 35
        eCompositType_B = 36
        eCompositType_C = 37
        eCompositType_D = 38
        eCompositType_E = 39
    End Enum

    ''' <summary>
    ''' Mdl codes of the option records (work LpExp / LpExp.mdb ExpOption); the values are the
    ''' literal codes the save code of FormExpCalc writes.
    ''' </summary>
    Friend Enum GEnumOptMdl2023
        ''' <summary>
        ''' Records hold these raw numbers, so a member's value must never change; gaps such as 3,
        ''' 4, 6 and 8 simply have no member here.
        ''' </summary>
        eMdl_Ritu = 1
        eMdl_Kousyu = 2
        eMdl_Basyo = 5
        eMdl_Maebarai = 7
        eMdl_DtTiiki = 9
        eMdl_Keiyaku = 10
        eMdl_Yusou = 11
        eMdl_Saiyou = 12
        eMdl_HoseiSabou = 13
        eMdl_DouroIji = 14
        eMdl_WageTyoku = 15
        eMdl_WageTotal = 16
        eMdl_Image = 17
        eMdl_Tax = 18
        eMdl_ExpDisp = 19
        eMdl_Rituu = 20
        eMdl_DtHoseiPer = 21
        eMdl_DtHoseiKind = 22
        eMdl_DtKisou = 23
        eMdl_DateFrom = 24
        eMdl_DateTo = 25
        eMdl_DtHosei = 26
        eMdl_Daitoshi = 27
        eMdl_KikiKansetu = 29
        eMdl_DtSpareIndex = 30
        eMdl_DtIct = 31
        eMdl_DtHisaiRoumu = 33
        eMdl_DtSetubi = 35
        eMdl_NUM_TatemonoKuiki = 36
        eMdl_DtKiki = 37
        eMdl_DtHosyo = 40
        eMdl_DtPs = 41
        eMdl_MemoText = 42
        eMdl_DtMashin = 43
        eMdl_Any = 45
        eMdl_DtHosei2019 = 46
        eMdl_DtHoseiEtc = 48
        eMdl_Chiryo = 51
        eMdl_BunruiGesui = 56
        eMdl_BunruiSyokai = 57
        eMdl_Ave44 = 58
        eMdl_Ave55 = 59
        eMdl_Machine = 150
        eMdl_Hinnou = 152
        eMdl_Zyunbitaiki = 160
        eMdl_HinnouC = 162
        eMdl_KoukiHosei = 164
        eMdl_KyoutsuKasan = 201
        eMdl_GenbaKanri = 202
        eMdl_ThisIppan = 203
        eMdl_TotalRoundAdd = 204
        eMdl_DtHoseiHoliday = 1101
        eMdl_Anything1 = 1103
        eMdl_Anything2 = 1104
        eMdl_DtDaitoshiInner = 10001
    End Enum

    Friend Const NO_ERR As Integer = 0
    ''' <summary>
    ''' Resolves to 31 through genumHelpContextID.IDH_3.
    ''' </summary>
    Friend Const HL_TAIKEI_TUMIAGE As Integer = genumHelpContextID.IDH_3

    '経費種別判別変数
    Friend geExp As GEnumExpCalcMode
    ''' <summary>
    ''' Like geExp above, this starts at 0, which is eMinkan rather than eNone (-1), until code
    ''' assigns it, because an enum field defaults to zero.
    ''' </summary>
    Friend geExpBefore As GEnumExpCalcMode

    Friend Enum GEnumOptMain
        eCover = 0
        eKousyu = 1
        eHead = 2
        eMeisai = 3
        eVal = 4
        eValInp = 5
        eSValInp = 20
        eSVal = 21
        eValCalc = 40
        eValCalcS = 41
        eOptNone = 999
    End Enum

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '最低制限価格割合対応
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend gsMitTitle1 As String
    Friend gsMitTitle2 As String
    Friend gsMitTitle3 As String
    Friend gsMitTitle4 As String
    ''' <summary>
    ''' Defaults to eCover (0), not eOptNone (999), until assigned.
    ''' </summary>
    Friend geOpt As GEnumOptMain

    'wrkdb に書き込む場合の条件登録区分の定数
    Friend Const gnCodeKeta工種 As Integer = 5
    Friend Const gnCodeKeta経費 As Integer = 5
    Friend Const gnCodeKeta明細 As Integer = 6
    ''' <summary>
    ''' 計算 (8) and 積算資料 (10) are also the first and last GridHead0 columns of a range painted by
    ''' SetGridHeadBackColor, and 積算資料 through 県単価 (10–14) are slots of gLpWord filled by
    ''' GetWordSet, so changing these numbers moves those uses too.
    ''' </summary>
    Friend Const gnCodeKeta計算 As Integer = 8
    Friend Const gnCodeKeta手入力 As Integer = 9
    Friend Const gnCodeKeta積算資料 As Integer = 10
    Friend Const gnCodeKetaランド As Integer = 11
    Friend Const gnCodeKeta保存単価 As Integer = 12
    Friend Const gnCodeKeta自動保存 As Integer = 13
    Friend Const gnCodeKeta県単価 As Integer = 14
    Friend Const gnCodeKeta建設物価 As Integer = 15
    Friend Const gnCodeKeta代価表MinOld As Integer = 15
    Friend Const gnCodeKeta代価表Min As Integer = 16
    Friend Const gnCodeKeta代価表SpeMadeMin As Integer = 35 '複単の特別作成
    Friend Const gnCodeKeta保存代価表 As Integer = 18
    Friend Const gnCodeKeta代価表自動保存 As Integer = 19

    Friend gcSyouhizei As Decimal
    Friend gnSyouhizeiRound As Decimal
    Friend gTotalChangeFlg As Short

    '************************************************************************************************
    '条件設定画面
    Friend Enum GEnumMoveWay
        ''' <summary>
        ''' Members index gMoveWay, which is declared with upper bound 35 (slots 0–35). eEnd (36) is
        ''' one past the last slot, which makes it the slot count. A new setting therefore needs
        ''' both a member below eEnd and a larger gMoveWay. RoundQuantity reads the slots e小数表示桁 and
        ''' e桁揃え有無.
        ''' </summary>
        e小数表示桁 = 0     '代価、単価
        e桁揃え有無 = 1     '数量計
        eNone2 = 2
        e自動反映有 = 3
        e複単優先1 = 4
        eNone5 = 5
        e工種自動設定 = 6
        e工種金額表示 = 7
        e消費税率 = 8
        eNone9 = 9
        eNone10 = 10
        e明細書表示 = 11
        e二段表示 = 12
        e代価赤字Check = 13
        e内訳書Backup = 14
        e実行率 = 15
        e表示工種Level = 16
        e複単優先2 = 17
        e複単優先3 = 18
        e複単優先4 = 19
        e予備1表示 = 20
        e予備2表示 = 21
        e機械排対 = 22
        e港湾Rank = 23
        e植栽環境表示 = 24
        e印刷時再計算 = 25
        e確認画面状態 = 26
        e上下段表示 = 27
        e実行数量優先 = 28
        e計語句設定 = 29
        e雑費丸め有1 = 30
        e雑費丸め有2 = 31
        e雑費丸め有3 = 32
        e雑費丸め有4 = 33
        e代価自動計算 = 34
        e機械被災地 = 35
        制限価格複数行 = 12
        eEnd = 36
    End Enum

    Friend gnTitleHeight As Integer
    Friend gGridHeight As Integer
    Friend gDispMagH As Single
    Friend gDispMagW As Single
    Friend gDispHeight As Integer
    Friend gDispWidth As Integer
    Friend gDispToolBarH As Integer

    Friend Enum GEnumColHead0Index
        eNo = 0
        eCode = 1
        eReCode = 2
        eNowCode = 3
        ''' <summary>
        ''' eLevel1 to eLevel4 (4–7) are the GridHead0 columns that SetGridHeadBackColor shades with
        ''' Kousyumei Level0 to Level3.
        ''' </summary>
        eLevel1 = 4
        eLevel2 = 5
        eLevel3 = 6
        eLevel4 = 7
        eName = 8
        eStand = 9
        eUnit = 10
        eColEnd = 11
    End Enum

    '内訳書=ヘッダー１
    '事前積算=ヘッダー２
    Friend Enum GEnumColHead1Index
        ''' <summary>
        ''' GetColHead1 maps eIntQuant and eReQuant to GEnumColHead2Index eOut columns instead of to
        ''' members of this enum.
        ''' </summary>
        eIntQuant = 0 '内訳等注徐数量
        eReQuant = 1 '内訳再注徐数量
        ePrice = 2 '単価
        eTotal = 3 '計
        ''' <summary>
        ''' Each numbered set takes three consecutive slots (quantity, price, total), so set n
        ''' starts at 4 + 3·(n−1); for example, set 3 is eQuant3 10, ePrice3 11 and eTotal3 12. The
        ''' F groups follow the same stride from 16 and the S groups from 28.
        ''' </summary>
        eQuant1 = 4 '事前積算数量1
        ePrice1 = 5 '単価
        eTotal1 = 6 '計
        eQuant2 = 7 '事前積算数量2
        ePrice2 = 8 '単価
        eTotal2 = 9 '計
        eQuant3 = 10 '事前積算数量3
        ePrice3 = 11 '単価
        eTotal3 = 12 '計
        eQuant4 = 13 '事前積算数量4
        ePrice4 = 14 '単価
        eTotal4 = 15 '計

        eFQuant1 = 16 '内訳用設計数量1
        eFPrice1 = 17 '単価
        eFTotal1 = 18 '計
        eFQuant2 = 19 '内訳用設計数量2
        eFPrice2 = 20 '単価
        eFTotal2 = 21 '計
        eFQuant3 = 22 '内訳用設計数量3
        eFPrice3 = 23 '単価
        eFTotal3 = 24 '計
        eFQuant4 = 25 '内訳用設計数量4
        eFPrice4 = 26 '単価
        eFTotal4 = 27 '計

        eSQuant1 = 28 '内訳用設計数量1
        eSPrice1 = 29 '単価
        eSTotal1 = 30 '計
        eSQuant2 = 31 '内訳用設計数量2
        eSPrice2 = 32 '単価
        eSTotal2 = 33 '計
        eSQuant3 = 34 '内訳用設計数量3
        eSPrice3 = 35 '単価
        eSTotal3 = 36 '計
        eSQuant4 = 37 '内訳用設計数量4
        eSPrice4 = 38 '単価
        eSTotal4 = 39 '計

        ''' <summary>
        ''' These groups are four wide, so set n starts at 40 + 4·(n−1); for example, set 3 is
        ''' eUKPrice3 48, eUGPrice3 49, eUUPrice3 50 and eUUTotal3 51.
        ''' </summary>
        eUKPrice1 = 40
        eUGPrice1 = 41
        eUUPrice1 = 42 'UU単価1
        eUUTotal1 = 43 'UU計1
        eUKPrice2 = 44
        eUGPrice2 = 45
        eUUPrice2 = 46 'UU単価2
        eUUTotal2 = 47 'UU計2
        eUKPrice3 = 48
        eUGPrice3 = 49
        eUUPrice3 = 50 'UU単価3
        eUUTotal3 = 51 'UU計3
        eUKPrice4 = 52
        eUGPrice4 = 53
        eUUPrice4 = 54 'UU単価4
        eUUTotal4 = 55 'UU計4

        ''' <summary>
        ''' GetColHead1 accepts eUUPrice, eUUTotal, eUKPrice and eUGPrice as family keys and returns
        ''' the numbered member for the requested set; eUTPrice has no case there, so it yields 0.
        ''' </summary>
        eUUPrice = 56
        eUUTotal = 57
        eUTPrice = 58
        eUKPrice = 59
        eUGPrice = 60

        ''' <summary>
        ''' One past the last member (eUGPrice 60), i.e. the number of columns described here.
        ''' </summary>
        eColEnd = 61
    End Enum

    Friend Enum GEnumColHead2Index
        ''' <summary>
        ''' The design columns eOut1, eOut3, eOut5 and eOut7 sit at 3, 5, 7 and 9, and each
        ''' re-design column follows its design column, so set n uses 2n+1 and 2n+2; for example,
        ''' set 2 is eOut3 5 and eOut4 6.
        ''' </summary>
        eOutline1 = 0 ''概略数量１
        eOutline2 = 1 ''概略数量２
        eZappi = 2 '摘要
        eOut1 = 3 ''設計数量１
        eOut2 = 4 ''再設計数量１
        eOut3 = 5 ''設計数量２
        eOut4 = 6 ''再設計数量２
        eOut5 = 7 ''設計数量３
        eOut6 = 8 ''再設計数量３
        eOut7 = 9 ''設計数量４
        eOut8 = 10 ''再設計数量４
        eStand1 = 11 '規格
        eStand2 = 12 ''　-　-　
        eUser = 13 ''利用者
        eBook = 14 ''基礎本
        eFPrice = 15 ''単価
        eKDate = 16 ''更新日付
        eUnknown = 17 '不明
        eColEnd = 18
    End Enum

    '内訳書のみ
    Friend Enum GEnumColHeader
        ''' <summary>
        ''' Numbered independently of the other column enums, so eName here (5) is a different
        ''' number from GEnumColHead0Index.eName (8).
        ''' </summary>
        eNumber = 0
        eLevel1 = 1
        eLevel2 = 2
        eLevel3 = 3
        eLevel4 = 4
        eName = 5
        eStand = 6
        eUnit = 7
        eQuant = 8
        eReQuant = 9
        ePrice = 10
        eTotal = 11
        eUUPrice = 12
        eUUTotal = 13
        eUTTotal = 14
        eUKTotal = 15
        eUGTotal = 16
        eOutline1 = 17
        eOutline2 = 18
        eZappi = 19
        eEnd = 20
    End Enum

    Friend Enum genumAdjustError
        eNone = 0
        eLowerPricePlus = 1
        eUpperPriceMinus = 2
    End Enum

    Friend Enum genumConstCalcMethod
        eNone = -1
        e直接工事費 = 0
        e予定価格税抜 = 1
        e予定価格税込 = 2
        eNothing = 0
    End Enum

    '*************************************************************************
    'カラー
    Friend gtColorValue As GTypeOriginalColor

    ''' <summary>
    ''' Fills gtColorValue. Until it runs, every Integer member is 0 and every Color member is
    ''' Color.Empty, so GetLevelColor and SetGridHeadBackColor would paint with those. The Integer
    ''' members hold OLE color values, with ColorTranslator.ToOle converting system and named colors
    ''' into that form. Grid members other than Purple are Color values, with the RGB results
    ''' converted back by ColorTranslator.FromOle. On Error Resume Next lets a failing assignment
    ''' skip to the next one, and the final Err.Clear leaves no error for the caller.
    ''' </summary>
    Friend Sub Start_Color_Value_Set()
        On Error Resume Next

        ' With on the module field itself writes into gtColorValue in place; copying the structure
        ' to a local variable first would change only the copy.
        With gtColorValue.Cri
            .手入力 = &HC000C0
            .建設物価 = ColorTranslator.ToOle(SystemColors.ControlText)
            .ランド = &H800000
            .保存単価 = ColorTranslator.ToOle(Color.Blue)
            .自動保存 = &HC000C0
            .県単価 = &H6000
            .矢印 = &H808080
            .代価表 = ColorTranslator.ToOle(SystemColors.ControlText)
            With .条件表
                .複合単価 = &H808080
            End With
        End With

        gtColorValue.Grid.Purple = &HC0C0FF
        ' RGB puts red in the low byte, the same order OLE colors use, so FromOle turns RGB(224,
        ' 224, 224) into a Color with red, green and blue all 224.
        gtColorValue.Grid.Gray = ColorTranslator.FromOle(RGB(224, 224, 224))
        gtColorValue.Grid.Green = ColorTranslator.FromOle(RGB(192, 255, 192))
        gtColorValue.Grid.DotLine = SystemColors.Window
        gtColorValue.Grid.NormalBorderColor = SystemColors.Control
        gtColorValue.Grid.FixedBorderColor = SystemColors.Control
        With gtColorValue.条件表の背景色
            .目次 = &HC0C0FF
        End With
        With gtColorValue.ValInpFukugou
            .EnabledFalse = &H808080
            .EnabledTrue = System.Drawing.ColorTranslator.ToOle(SystemColors.ControlText)
        End With
        ' GetLevelColor returns these by level; Level4 and Level5 both follow the system window
        ' color.
        With gtColorValue.Kousyumei
            .Level0 = &HFEC0C4
            .Level1 = &HFED1D3
            .Level2 = &HFEE0E3
            .Level3 = &HFEF0F1
            .Level4 = System.Drawing.ColorTranslator.ToOle(SystemColors.Window)
            .Level5 = System.Drawing.ColorTranslator.ToOle(SystemColors.Window)
        End With
        With gtColorValue.Text
            .Gray = System.Drawing.ColorTranslator.ToOle(SystemColors.GrayText)
            .Normal = System.Drawing.ColorTranslator.ToOle(SystemColors.WindowText)
        End With
        With gtColorValue.経費背景
            .共通仮設費 = &HC0E0FF
            .イメージアップ経費 = &HC0FFFF
            .現場管理費 = &HC0FFC0
            .一般管理費 = &HC0C0FF
        End With
        gtColorValue.制限価格手入力 = &HC0FFEE
        gtColorValue.HeadLowerBack = &HC0FFFF

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '2012/6/14 Grid縦横方向のCurrentPosに下部ナビゲートボタン値をセットする
    Friend gSetPos(41) As Integer

    '2012/5/21 Grid内移動を上下段のみにする
    Friend gMoveWay(35) As Short

    Friend gGridRows(30) As Integer

    ''' <summary>
    ''' A Structure, so assigning gtColorValue to another variable copies every group; changes must
    ''' be written through gtColorValue itself to be seen by the rest of the program.
    ''' </summary>
    Friend Structure GTypeOriginalColor
        Public Kousyumei As TypeBackColor_工種
        Public Cri As GTypeForeColorCri
        Public Text As TypeForeColor_編集
        Public Grid As GTypeBackColorGrid
        Public 経費背景 As TypeBackColor_経費
        Public 条件表の背景色 As TypeBackColor_条件表の目次
        Public ValInpFukugou As GTypeBackColorValInpFukugou
        Public HeadLowerBack As Integer
        Public 制限価格手入力 As Integer
    End Structure

    Friend Structure GTypeForeColorCri
        Public 手入力 As Integer
        Public 建設物価 As Integer
        Public ランド As Integer
        Public 保存単価 As Integer
        Public 自動保存 As Integer
        Public 県単価 As Integer
        Public 矢印 As Integer
        Public 代価表 As Integer
        Public 条件表 As TypeForeColor_単価_条件表
    End Structure
    Friend Structure TypeForeColor_単価_条件表
        Public 複合単価 As Integer
    End Structure
    ''' <summary>
    ''' Purple is an OLE Integer while the other members are Color values, so code mixing them has
    ''' to convert with ColorTranslator.
    ''' </summary>
    Friend Structure GTypeBackColorGrid
        Public Purple As Integer
        Public Gray As Drawing.Color
        Public Green As Drawing.Color
        Public DotLine As Drawing.Color
        Public NormalBorderColor As Drawing.Color
        Public FixedBorderColor As Drawing.Color
    End Structure
    Friend Structure GTypeBackColorValInpFukugou
        Public EnabledTrue As Integer
        Public EnabledFalse As Integer
    End Structure
    Friend Structure TypeBackColor_条件表の目次
        Public 目次 As Integer
    End Structure
    Friend Structure TypeBackColor_経費
        Public 共通仮設費 As Integer
        Public イメージアップ経費 As Integer
        Public 現場管理費 As Integer
        Public 一般管理費 As Integer
    End Structure
    Friend Structure TypeForeColor_編集
        Public Gray As Integer
        Public Normal As Integer

    End Structure
    Friend Structure TypeBackColor_工種
        Public Level0 As Integer
        Public Level1 As Integer
        Public Level2 As Integer
        Public Level3 As Integer
        Public Level4 As Integer
        Public Level5 As Integer
        ''' <summary>
        ''' Levels 0–4 return Level0 to Level4, and any other n, negative or above 4, returns
        ''' Level5. SetGridHeadBackColor passes iCol − 4, so column 4 gives Level0 and column 8
        ''' gives Level4, while iCol 0 gives −4 and therefore Level5.
        ''' </summary>
        Friend Function GetLevelColor(n As Integer) As Integer
            Select Case n
                Case 0
                    Return Level0
                Case 1
                    Return Level1
                Case 2
                    Return Level2
                Case 3
                    Return Level3
                Case 4
                    Return Level4
                Case Else
                    Return Level5
            End Select
        End Function

    End Structure

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   関数:GetColHead1()
    '   機能：内訳書、事前積算の数量単価欄のインデックス登録
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Function GetColHead1(ByVal eColHead As GEnumColHead1Index, ByVal nIndex As Integer) As Integer
        On Error Resume Next
        Dim RCol As Integer
        ' Clamping keeps Choose's position within 1–4: nIndex 7 becomes 3 and selects set 4, and
        ' −2 becomes 0 and selects set 1.
        Select Case nIndex
            Case Is < 0
                nIndex = 0
            Case Is > 3
                nIndex = 3
        End Select

        Select Case eColHead
            Case GEnumColHead1Index.eQuant1, GEnumColHead1Index.eQuant2, GEnumColHead1Index.eQuant3, GEnumColHead1Index.eQuant4
                'まず数量、単価、計の順のインデックスにする
                RCol = Choose(nIndex + 1, GEnumColHead1Index.eQuant1, GEnumColHead1Index.eQuant2, _
                                         GEnumColHead1Index.eQuant3, GEnumColHead1Index.eQuant4)
            Case GEnumColHead1Index.ePrice, GEnumColHead1Index.ePrice1, GEnumColHead1Index.ePrice2, GEnumColHead1Index.ePrice3, GEnumColHead1Index.ePrice4
                RCol = Choose(nIndex + 1, GEnumColHead1Index.ePrice1, GEnumColHead1Index.ePrice2, _
                                         GEnumColHead1Index.ePrice3, GEnumColHead1Index.ePrice4)
            Case GEnumColHead1Index.eTotal, GEnumColHead1Index.eTotal1, GEnumColHead1Index.eTotal2, GEnumColHead1Index.eTotal3, GEnumColHead1Index.eTotal4
                RCol = Choose(nIndex + 1, GEnumColHead1Index.eTotal1, GEnumColHead1Index.eTotal2, _
                                         GEnumColHead1Index.eTotal3, GEnumColHead1Index.eTotal4)
            Case GEnumColHead1Index.eFQuant1, GEnumColHead1Index.eFQuant2, GEnumColHead1Index.eFQuant3, GEnumColHead1Index.eFQuant4
                RCol = Choose(nIndex + 1, GEnumColHead1Index.eFQuant1, GEnumColHead1Index.eFQuant2, _
                                         GEnumColHead1Index.eFQuant3, GEnumColHead1Index.eFQuant4)
            Case GEnumColHead1Index.eFPrice1, GEnumColHead1Index.eFPrice2, GEnumColHead1Index.eFPrice3, GEnumColHead1Index.eFPrice4
                RCol = Choose(nIndex + 1, GEnumColHead1Index.eFPrice1, GEnumColHead1Index.eFPrice2, _
                                         GEnumColHead1Index.eFPrice3, GEnumColHead1Index.eFPrice4)
            Case GEnumColHead1Index.eFTotal1, GEnumColHead1Index.eFTotal2, GEnumColHead1Index.eFTotal3, GEnumColHead1Index.eFTotal4
                RCol = Choose(nIndex + 1, GEnumColHead1Index.eFTotal1, GEnumColHead1Index.eFTotal2, _
                                         GEnumColHead1Index.eFTotal3, GEnumColHead1Index.eFTotal4)
            Case GEnumColHead1Index.eSQuant1, GEnumColHead1Index.eSQuant2, GEnumColHead1Index.eSQuant3, GEnumColHead1Index.eSQuant4
                RCol = Choose(nIndex + 1, GEnumColHead1Index.eSQuant1, GEnumColHead1Index.eSQuant2, _
                                         GEnumColHead1Index.eSQuant3, GEnumColHead1Index.eSQuant4)
            Case GEnumColHead1Index.eSPrice1, GEnumColHead1Index.eSPrice2, GEnumColHead1Index.eSPrice3, GEnumColHead1Index.eSPrice4
                RCol = Choose(nIndex + 1, GEnumColHead1Index.eSPrice1, GEnumColHead1Index.eSPrice2, _
                                         GEnumColHead1Index.eSPrice3, GEnumColHead1Index.eSPrice4)
            Case GEnumColHead1Index.eSTotal1, GEnumColHead1Index.eSTotal2, GEnumColHead1Index.eSTotal3, GEnumColHead1Index.eSTotal4
                RCol = Choose(nIndex + 1, GEnumColHead1Index.eSTotal1, GEnumColHead1Index.eSTotal2, _
                                         GEnumColHead1Index.eSTotal3, GEnumColHead1Index.eSTotal4)
            ' The inner Select handles the families whose results are not in the simple stride
            ' above, including the eIntQuant and eReQuant pair.
            Case Else

                Select Case eColHead
                    ' The result here is a GEnumColHead2Index number, not a member of this enum;
                    ' for example, nIndex 1 gives eOut3, which is 5.
                    Case GEnumColHead1Index.eIntQuant
                        RCol = Choose(nIndex + 1, GEnumColHead2Index.eOut1, GEnumColHead2Index.eOut3, _
                                                 GEnumColHead2Index.eOut5, GEnumColHead2Index.eOut7)
                    Case GEnumColHead1Index.eReQuant
                        RCol = Choose(nIndex + 1, GEnumColHead2Index.eOut2, GEnumColHead2Index.eOut4, _
                                                 GEnumColHead2Index.eOut6, GEnumColHead2Index.eOut8)
                    Case GEnumColHead1Index.eUKPrice1, GEnumColHead1Index.eUKPrice2, GEnumColHead1Index.eUKPrice3, GEnumColHead1Index.eUKPrice4, GEnumColHead1Index.eUKPrice
                        'すべてに対応しているが使用するのはpriceだけ
                        RCol = Choose(nIndex + 1, GEnumColHead1Index.eUKPrice1, GEnumColHead1Index.eUKPrice2, _
                                                 GEnumColHead1Index.eUKPrice3, GEnumColHead1Index.eUKPrice4)
                    Case GEnumColHead1Index.eUGPrice3, GEnumColHead1Index.eUGPrice4, GEnumColHead1Index.eUGPrice2, GEnumColHead1Index.eUGPrice1, GEnumColHead1Index.eUGPrice
                        RCol = Choose(nIndex + 1, GEnumColHead1Index.eUGPrice1, GEnumColHead1Index.eUGPrice2, _
                                                 GEnumColHead1Index.eUGPrice3, GEnumColHead1Index.eUGPrice4)
                    Case GEnumColHead1Index.eUUPrice1, GEnumColHead1Index.eUUPrice2, GEnumColHead1Index.eUUPrice3, GEnumColHead1Index.eUUPrice4, GEnumColHead1Index.eUUPrice
                        RCol = Choose(nIndex + 1, GEnumColHead1Index.eUUPrice1, GEnumColHead1Index.eUUPrice2, _
                                                 GEnumColHead1Index.eUUPrice3, GEnumColHead1Index.eUUPrice4)
                    Case GEnumColHead1Index.eUUTotal1, GEnumColHead1Index.eUUTotal2, GEnumColHead1Index.eUUTotal3, GEnumColHead1Index.eUUTotal4, GEnumColHead1Index.eUUTotal
                        RCol = Choose(nIndex + 1, GEnumColHead1Index.eUUTotal1, GEnumColHead1Index.eUUTotal2, GEnumColHead1Index.eUUTotal3, GEnumColHead1Index.eUUTotal4)
                End Select
        End Select

        ' If an error was swallowed above, RCol keeps whatever it last held, which is 0 if nothing
        ' was assigned.
        If Err.Number <> 0 Then Err.Clear()
        Return RCol
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   関数:GetColHead2()
    '   機能：内訳書、事前積算の数量単価欄のインデックス登録
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Function GetColHead2(ByVal eColHead As GEnumColHead2Index, ByVal nIndex As Integer) As Integer
        On Error Resume Next
        Dim RCol As Integer
        Select Case nIndex
            Case Is < 0
                nIndex = 0
            Case Is > 3
                nIndex = 3
        End Select

        Select Case eColHead
            Case GEnumColHead2Index.eOutline1, GEnumColHead2Index.eOut1, GEnumColHead2Index.eOut3, GEnumColHead2Index.eOut5, GEnumColHead2Index.eOut7
                RCol = Choose(nIndex + 1, GEnumColHead2Index.eOut1, GEnumColHead2Index.eOut3, _
                                         GEnumColHead2Index.eOut5, GEnumColHead2Index.eOut7)

            Case GEnumColHead2Index.eOutline2, GEnumColHead2Index.eOut2, GEnumColHead2Index.eOut4, GEnumColHead2Index.eOut6, GEnumColHead2Index.eOut8
                RCol = Choose(nIndex + 1, GEnumColHead2Index.eOut2, GEnumColHead2Index.eOut4, _
                                         GEnumColHead2Index.eOut6, GEnumColHead2Index.eOut8)
        End Select

        If Err.Number <> 0 Then Err.Clear()
        Return RCol
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   プロシージャ名:SetGridHeadBackColor()
    '
    '   機能：表示項目区切りの背景色を設定
    '
    '   返 り：なし
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Sub SetGridHeadBackColor(ByVal iMode As Short, ByVal iRow As Short, ByVal iCol As Short, _
                                    ByRef enTaget As GEnumOptMain)
        ' Shades rows of FormHead's GridHead0, GridHead1 and GridHead2 with the Kousyumei level
        ' colors, so Start_Color_Value_Set must have run first. Row r of GridHead0 pairs with rows
        ' 2r−1 and 2r of the other two grids; for example, row 3 pairs with rows 5 and 6. In modes
        ' 0 and 3, iCol is a GridHead0 column; in mode 4 it is a level number; mode 1 ignores both
        ' iRow and iCol.
        On Error Resume Next
        With FormHead
            Select Case iMode
                '行の指定
                Case 0, 3
                    ' Mode 3 forces iCol into 4–7 and always reaches the shading below: iCol 9
                    ' becomes 7 and paints columns 8–10 with Level3, and iCol 0 becomes 4 and uses
                    ' Level0.
                    If iMode = 3 And iCol > 7 Then iCol = 7
                    If iMode = 3 And iCol = 0 Then
                        iCol = 4
                    End If
                    ' Columns from 4 up to iCol take Level0 upward, one level per column, and the
                    ' level reached at iCol fills the rest through column 7; for example, iCol 6
                    ' gives Level0 on 4, Level1 on 5, and Level2 on 6 and 7. An iCol below 4 or
                    ' above 8 matches no case here.
                    Select Case iCol
                        '前半の色付けは統一
                        Case 4
                            Call SetGridBackColorOLE(.GridHead0, iRow, 4, iRow, 7 _
                                                                                , gtColorValue.Kousyumei.Level0)
                        Case 5
                            Call SetGridBackColorOLE(.GridHead0, iRow, 4, gtColorValue.Kousyumei.Level0)
                            Call SetGridBackColorOLE(.GridHead0, iRow, 5, iRow, 7, gtColorValue.Kousyumei.Level1)
                        Case 6
                            Call SetGridBackColorOLE(.GridHead0, iRow, 4, gtColorValue.Kousyumei.Level0)
                            Call SetGridBackColorOLE(.GridHead0, iRow, 5, gtColorValue.Kousyumei.Level1)
                            Call SetGridBackColorOLE(.GridHead0, iRow, 6, iRow, 7, gtColorValue.Kousyumei.Level2)
                        Case 7, 8
                            Call SetGridBackColorOLE(.GridHead0, iRow, 4, gtColorValue.Kousyumei.Level0)
                            Call SetGridBackColorOLE(.GridHead0, iRow, 5, gtColorValue.Kousyumei.Level1)
                            Call SetGridBackColorOLE(.GridHead0, iRow, 6, gtColorValue.Kousyumei.Level2)
                            Call SetGridBackColorOLE(.GridHead0, iRow, 7, gtColorValue.Kousyumei.Level3)
                    End Select
                    ' For iCol below 8, or in mode 3, the same row's columns 8–10 (gnCodeKeta計算 to
                    ' gnCodeKeta積算資料) and the paired rows of GridHead1 (all columns) and GridHead2
                    ' (columns 0–1) take GetLevelColor(iCol − 4). For example, iRow 4 with iCol 5
                    ' puts Level1 on rows 7 and 8. In mode 0, iCol 8 skips this step.
                    If iCol < 8 Or iMode = 3 Then
                        Call SetGridBackColorOLE(.GridHead0, iRow, gnCodeKeta計算, iRow, gnCodeKeta積算資料, gtColorValue.Kousyumei.GetLevelColor(iCol - 4))
                        Call SetGridBackColorOLE(.GridHead1, iRow * 2 - 1, 0, iRow * 2, .GridHead1.Cols.Count - 1, gtColorValue.Kousyumei.GetLevelColor(iCol - 4))
                        Call SetGridBackColorOLE(.GridHead2, iRow * 2 - 1, 0, iRow * 2, 1, gtColorValue.Kousyumei.GetLevelColor(iCol - 4))
                    End If
                Case 1
                    ' Paints columns 4–7 of every row from 1 to the last row, leaving row 0
                    ' untouched.
                    Call SetGridBackColorOLE(.GridHead0, 1, 4, .GridHead0.Rows.Count - 1, 4, gtColorValue.Kousyumei.Level0)
                    Call SetGridBackColorOLE(.GridHead0, 1, 5, .GridHead0.Rows.Count - 1, 5, gtColorValue.Kousyumei.Level1)
                    Call SetGridBackColorOLE(.GridHead0, 1, 6, .GridHead0.Rows.Count - 1, 6, gtColorValue.Kousyumei.Level2)
                    Call SetGridBackColorOLE(.GridHead0, 1, 7, .GridHead0.Rows.Count - 1, 7, gtColorValue.Kousyumei.Level3)
                Case 2
                    ' Repaints columns 4–7 of one row with Level0 to Level3, then gives columns
                    ' 8–10 and the paired GridHead1 rows and GridHead2 columns 0–3 the Level5
                    ' color.
                    Call SetGridBackColorOLE(.GridHead0, iRow, 4, gtColorValue.Kousyumei.Level0)
                    Call SetGridBackColorOLE(.GridHead0, iRow, 5, gtColorValue.Kousyumei.Level1)
                    Call SetGridBackColorOLE(.GridHead0, iRow, 6, gtColorValue.Kousyumei.Level2)
                    Call SetGridBackColorOLE(.GridHead0, iRow, 7, gtColorValue.Kousyumei.Level3)
                    Call SetGridBackColorOLE(.GridHead0, iRow, gnCodeKeta計算, iRow, gnCodeKeta積算資料, gtColorValue.Kousyumei.Level5)
                    Call SetGridBackColorOLE(.GridHead1, iRow * 2 - 1, 0, iRow * 2, .GridHead1.Cols.Count - 1, gtColorValue.Kousyumei.Level5)
                    Call SetGridBackColorOLE(.GridHead2, iRow * 2 - 1, 0, iRow * 2, 3, gtColorValue.Kousyumei.Level5)
                Case 4
                    ' Here iCol is a level, not a column: painting starts at column iCol + 4, so
                    ' iCol 2 colors columns 6–10 and the paired rows of the other grids with
                    ' Level2.
                    Call SetGridBackColorOLE(.GridHead0, iRow, iCol + 4, iRow, gnCodeKeta積算資料, gtColorValue.Kousyumei.GetLevelColor(iCol))
                    Call SetGridBackColorOLE(.GridHead1, iRow * 2 - 1, 0, iRow * 2, .GridHead1.Cols.Count - 1, gtColorValue.Kousyumei.GetLevelColor(iCol))
                    Call SetGridBackColorOLE(.GridHead2, iRow * 2 - 1, 0, iRow * 2, 3, gtColorValue.Kousyumei.GetLevelColor(iCol))
            End Select
        End With

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Friend Enum genumHelpContextID
        IDH_NONE = 1

        IDH_1 = 11
        IDH_2 = 21
        IDH_3 = 31
        IDH_4 = 41
        IDH_5 = 51
        IDH_5A = 52
        IDH_5B = 53

        IDH_FILESAVE = 101
        IDH_FILELOAD = 102
        IDH_FILEINIT = 103
        IDH_FILENENDO = 104
        IDH_TUR = 111

        IDH_FORMULA = 121

    End Enum

    Friend gReDisp As Boolean

    ''' <summary>
    ''' Writes 1, 2, 3 and so on into column 0 of each visible row from row 1 onward, so numbering
    ''' has no gaps for hidden rows. For example, rows 1–4 with row 2 hidden get 1, no change, 2 and
    ''' 3. Hidden rows keep whatever column 0 already held.
    ''' </summary>
    Friend Sub NumberSet(ByRef iVsg As C1.Win.C1FlexGrid.C1FlexGrid)
        On Error Resume Next
        Dim nLoop As Short
        Dim nI As Short
        For nLoop = 1 To iVsg.Rows.Count - 1
            If iVsg.Rows(nLoop).Visible = True Then
                nI = nI + 1
                iVsg.Item(nLoop, 0) = nI
            End If
        Next

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Friend gsKeihiNendo As String = ""

    Friend gnCboItem(1) As Integer

    Friend gnUseCriNo(2, 1) As Integer

    ''' <summary>
    ''' Filled by Start_Code_Price_Set; until then the string members are Nothing and the Short
    ''' members are 0.
    ''' </summary>
    Friend gtCriCodeRange As gtypeCriCodeRangeKind
    Friend Structure gtypeCriCodeRangeKind
        Public 通常単価 As gtypeCriCodeRange通常単価
        Public 手入力単価 As gtCriCodeRange手入力単価

    End Structure
    Friend Structure gtCriCodeRange手入力単価
        Public 労務 As Short
        Public 機械 As Short
        Public 資材 As Short
        Public 樹木 As Short
        Public 改良材 As Short
        Public 市場単価 As Short
        Public 手入力 As Short
        Public 複合単価 As Short
        Public その他 As Short

    End Structure

    Friend Structure gtypeCriCodeRange通常単価
        Public 雑費 As String
        Public 空白行 As String
        Public 計算式 As gtypeCriCodeRangeDetail
        Public 労務 As gtypeCriCodeRangeDetail
        Public 機械1 As gtypeCriCodeRangeDetail
        Public 機械2 As gtypeCriCodeRangeDetail
        Public 機械3 As gtypeCriCodeRangeDetail

        Public 樹木1 As gtypeCriCodeRangeDetail
        Public 樹木2 As gtypeCriCodeRangeDetail
        Public 樹木3 As gtypeCriCodeRangeDetail
        Public 樹木4 As gtypeCriCodeRangeDetail

        Public 改良材1 As gtypeCriCodeRangeDetail
        Public 改良材2 As gtypeCriCodeRangeDetail
        Public 市場単価 As gtypeCriCodeRangeDetail
        Public 複合単価 As gtypeCriCodeRangeDetail
        Public 資材 As String
        Public かっこ As gtypeCriCodeRangeDetail
        Public 小計1 As String
        Public 小計2 As String
        Public 計1 As String
        Public 計2 As String
        Public 合計 As String
        Public 総計 As String
        Public 植栽割増費 As String
        Public 諸雑費 As String
    End Structure

    ''' <summary>
    ''' Both ends are kept as strings, as set by Start_Code_Price_Set.
    ''' </summary>
    Friend Structure gtypeCriCodeRangeDetail
        Public Start As String
        Public EndRange As String
    End Structure

    ''' <summary>
    ''' Gives 手入力単価 the numbers 0–8 in declaration order and gives 通常単価 fixed code strings. Most
    ''' strings are ten characters, but 小計2, 計2, 合計 and 総計 are eight. Several neighbouring ranges
    ''' share an endpoint: 計算式 ends at "0000002000" where 複合単価 starts, 複合単価 ends where かっこ starts,
    ''' and かっこ ends at the same string as 資材. 雑費 and 空白行 hold the same string.
    ''' </summary>
    Friend Sub Start_Code_Price_Set()
        On Error Resume Next
        With gtCriCodeRange.手入力単価
            .労務 = 0
            .機械 = 1
            .資材 = 2
            .樹木 = 3
            .改良材 = 4
            .市場単価 = 5
            .手入力 = 6
            .複合単価 = 7
            .その他 = 8
        End With
        'gtypeCriCodeRange 全て文字列で定義

        With gtCriCodeRange.通常単価
            With .計算式
                .Start = "0000000000"
                .EndRange = "0000002000"
            End With
            With .労務
                .Start = "8100000000"
                .EndRange = "8200000000"
            End With
            With .機械1
                .Start = "8020000000"
                .EndRange = "8300000000"
            End With
            With .機械2
                .Start = "8300000000"
                .EndRange = "8400000000"
            End With
            With .機械3
                .Start = "8400000000"
                .EndRange = "8500000000"
            End With
            With .樹木1
                .Start = "1405000000"
                .EndRange = "1425000000"
            End With
            '一般的な苗木
            With .樹木2
                .Start = "1400000000"
                .EndRange = "1401000000"
            End With
            With .樹木3
                .Start = "1425010000"
                .EndRange = "1425030000"
            End With
            With .樹木4
                .Start = "1425040000"
                .EndRange = "1425050000"
            End With

            With .改良材1
                .Start = "1427000000"
                .EndRange = "1427070000"
            End With
            With .改良材2
                .Start = "1427090000"
                .EndRange = "1427100000"
            End With
            With .市場単価
                .Start = "9600000000"
                .EndRange = "9700000000"
            End With
            .資材 = "0000010000"
            With .複合単価
                .Start = "0000002000"
                .EndRange = "0000009000"
            End With
            .雑費 = "0000000100"
            .空白行 = "0000000100"
            .小計1 = "0000000002"
            .小計2 = "10000004"
            .計1 = "0000000001"
            .計2 = "10000003"
            .合計 = "10000002"
            .総計 = "10000001"
            .植栽割増費 = "0000000003"
            With .かっこ
                .Start = "0000009000"
                .EndRange = "0000010000"
            End With
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Formats a quantity string using gMoveWay(e小数表示桁) as the decimal digit count d and
    ''' gMoveWay(e桁揃え有無) as a padding switch. An empty input returns "", and d of 0 or less returns
    ''' the input unchanged. Digits are cut, not rounded: "12.3456" with d 2 becomes "12.34". With
    ''' padding on, "12.3" with d 3 becomes "12.300"; with padding off it stays "12.3".
    ''' </summary>
    Friend Function RoundQuantity(ByVal iLclStr As String) As String
        On Error Resume Next
        Dim nDiv As Short
        Dim sRoundPart As String
        Dim sRound As String = ""

        If Len(iLclStr) > 0 Then

            nDiv = InStr(1, iLclStr, ".")

            If gMoveWay(mdlMe.GEnumMoveWay.e小数表示桁) > 0 Then
                '数量があった場合
                If nDiv > 0 Then
                    '小数点がある場合
                    If gMoveWay(mdlMe.GEnumMoveWay.e桁揃え有無) Then
                        '桁揃え有の場合
                        sRound = Left$(Mid$(iLclStr, nDiv + 1, Len(iLclStr) - nDiv) & "00000", gMoveWay(mdlMe.GEnumMoveWay.e小数表示桁))
                    Else
                        '桁揃え無の場合
                        sRound = Mid$(iLclStr, nDiv + 1, gMoveWay(mdlMe.GEnumMoveWay.e小数表示桁))
                    End If
                    ' Everything before the point is kept as it stands, so ".5" yields an empty
                    ' integer part and returns ".5".
                    sRoundPart = Left$(iLclStr, nDiv - 1)
                Else
                    '小数点がない場合
                    If gMoveWay(mdlMe.GEnumMoveWay.e桁揃え有無) Then
                        '桁揃え有の場合
                        sRound = Left$("00000", gMoveWay(mdlMe.GEnumMoveWay.e小数表示桁))
                    End If
                    ' Without a decimal point, any padding built above is all zeros, so the check
                    ' below always returns the input unchanged.
                    sRoundPart = iLclStr
                End If
                '数量後にすべてのゼロの場合は .00000でなく単に整数で表す
                If Len(Replace(sRound, "0", "")) > 0 Then
                    RoundQuantity = sRoundPart & "." & sRound
                Else
                    RoundQuantity = sRoundPart
                End If
            Else
                '数量が無かった場合
                sRoundPart = iLclStr
                RoundQuantity = sRoundPart

            End If
        Else
            RoundQuantity = ""
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' The upper bound is gnCodeKeta県単価 (14), so slots 0–14 exist; GetWordSet fills only slots
    ''' 7–14, and slots 0–6 stay Nothing.
    ''' </summary>
    Friend gLpWord(gnCodeKeta県単価) As String ' 14)
    ''' <summary>
    ''' When GetLocalSettingFilePath returns an empty path, the eight built-in words are used.
    ''' Otherwise each word is read from the "単価摘要" section by its key, and a read that returns ""
    ''' falls back to the same built-in word. The result is the same slots either way. Slots 7–9 use
    ''' literal indices, while 10–14 use the gnCodeKeta constants.
    ''' </summary>
    Friend Sub GetWordSet()
        On Error Resume Next
        Dim sPath As String
        sPath = GetLocalSettingFilePath(False)
        If Len(sPath) = 0 Then
            gLpWord(7) = "桁等購入費"

            gLpWord(8) = "支給品費"

            gLpWord(9) = "処分費等"

            '追加2016/2/22/Mon
            gLpWord(gnCodeKeta積算資料) = "機器単体費"

            gLpWord(gnCodeKetaランド) = "工場製作原価"

            gLpWord(gnCodeKeta保存単価) = "土壌調査等費"

            gLpWord(gnCodeKeta自動保存) = "現場発生材費"

            gLpWord(gnCodeKeta県単価) = "管材費"

        Else
            gLpWord(7) = GetXmlSettingStr(sPath, "単価摘要", "桁等購入")
            If gLpWord(7) = "" Then gLpWord(7) = "桁等購入費"

            gLpWord(8) = GetXmlSettingStr(sPath, "単価摘要", "支給品")
            If gLpWord(8) = "" Then gLpWord(8) = "支給品費"

            gLpWord(9) = GetXmlSettingStr(sPath, "単価摘要", "処分費")
            If gLpWord(9) = "" Then gLpWord(9) = "処分費等"

            '追加2016/2/22/Mon
            gLpWord(gnCodeKeta積算資料) = GetXmlSettingStr(sPath, "単価摘要", "機器単体")
            If gLpWord(gnCodeKeta積算資料) = "" Then gLpWord(gnCodeKeta積算資料) = "機器単体費"

            gLpWord(gnCodeKetaランド) = GetXmlSettingStr(sPath, "単価摘要", "工場製作原価")
            If gLpWord(gnCodeKetaランド) = "" Then gLpWord(gnCodeKetaランド) = "工場製作原価"

            gLpWord(gnCodeKeta保存単価) = GetXmlSettingStr(sPath, "単価摘要", "土壌調査等費")
            If gLpWord(gnCodeKeta保存単価) = "" Then gLpWord(gnCodeKeta保存単価) = "土壌調査等費"

            gLpWord(gnCodeKeta自動保存) = GetXmlSettingStr(sPath, "単価摘要", "現場発生材費")
            If gLpWord(gnCodeKeta自動保存) = "" Then gLpWord(gnCodeKeta自動保存) = "現場発生材費"

            gLpWord(gnCodeKeta県単価) = GetXmlSettingStr(sPath, "単価摘要", "管材費")
            If gLpWord(gnCodeKeta県単価) = "" Then gLpWord(gnCodeKeta県単価) = "管材費"
            Dim sFontSize As String
            sFontSize = GetXmlSettingStr(sPath, "FontSize", "BigSize")

        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '丸めタイプの指定
    '0   指定桁数・四捨五入
    '1   指定桁数・切下げ
    '2   指定桁数・切上げ
    Friend gnHeadRound(1, 3) As Short   '0:指定桁数 1:(0)四捨五入 (1)切下げ (2)切上げ
    ''' <summary>
    ''' Row 0 of gnHeadRound gives the digit count and row 1 gives the mode for the set nMitIndex
    ''' (0–3). Mode 0 rounds through Round on a Double, mode 1 calls GW_RoundDown, and mode 2 calls
    ''' RoundUp. Any other mode leaves the result at its default of 0. An error, for instance an
    ''' nMitIndex outside 0–3 exceeding the array bounds, also returns 0.
    ''' </summary>
    Friend Function RoundHeadTotal(ByVal cTotal As Decimal, ByVal nMitIndex As Integer) As Decimal
        On Error Resume Next
        Select Case gnHeadRound(1, nMitIndex)
            Case 0
                RoundHeadTotal = Round(CDbl(cTotal), gnHeadRound(0, nMitIndex))
            Case 1
                RoundHeadTotal = GW_RoundDown(cTotal, gnHeadRound(0, nMitIndex))
            Case 2
                RoundHeadTotal = RoundUp(cTotal, gnHeadRound(0, nMitIndex))
        End Select

        If Err.Number <> 0 Then
            RoundHeadTotal = 0
            Err.Clear()
        End If
    End Function


    ''' <summary>
    ''' Centers frmTarget over FormHead. Both branches give Left + (FormHead.Width −
    ''' frmTarget.Width) / 2, and likewise for Top: FormHead at Left 100 and width 800 puts a
    ''' 400-wide form at 300 and a 1000-wide form at 0. The "/" result is a Double rounded to the
    ''' nearest integer on assignment, with halves going to even.
    ''' </summary>
    Friend Sub SetBoundsCenter(ByVal frmTarget As System.Windows.Forms.Form)
        On Error Resume Next
        Dim nLeft As Integer
        Dim nTop As Integer
        If FormHead.Width > frmTarget.Width Then
            nLeft = FormHead.Left + (FormHead.Width - frmTarget.Width) / 2
        Else
            nLeft = FormHead.Left - (frmTarget.Width - FormHead.Width) / 2
        End If
        If FormHead.Height > frmTarget.Height Then
            nTop = FormHead.Top + (FormHead.Height - frmTarget.Height) / 2
        Else
            nTop = FormHead.Top - (frmTarget.Height - FormHead.Height) / 2
        End If
        ' BoundsSpecified.Location moves the form without resizing it, so the zero width and
        ' height are ignored.
        frmTarget.SetBounds(nLeft, nTop, 0, 0, System.Windows.Forms.BoundsSpecified.Location)

        ' If anything above failed, for example FormHead could not be read, the form is centered
        ' on the working area of the screen that holds it instead.
        If Err.Number <> 0 Then
            frmTarget.Left = (System.Windows.Forms.Screen.GetWorkingArea(frmTarget).Left + (System.Windows.Forms.Screen.GetWorkingArea(frmTarget).Width - frmTarget.Width) / 2)
            frmTarget.Top = (System.Windows.Forms.Screen.GetWorkingArea(frmTarget).Top + (System.Windows.Forms.Screen.GetWorkingArea(frmTarget).Height - frmTarget.Height) / 2)
            Err.Clear()
        End If
    End Sub


End Module
