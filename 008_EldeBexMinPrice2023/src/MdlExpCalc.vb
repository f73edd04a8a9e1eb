' Drives the "other" expense calculation for an estimate and keeps its results on FormHead's three
' linked grids. GridHead0 holds one row per line item, and GridHead1 and GridHead2 each hold two
' rows for it: for GridHead0 row r they are r*2-1 and r*2. ExpCalc stores the sum mode in meSumFlg
' and then runs a fixed sequence of ClassExpKokudo steps. Every other entry point reads meSumFlg
' to choose between FormHead and dlgExpRateTemp.gridWord, or to skip FormHead-only work. Row
' writers share gSetPos(1) as the next free GridHead0 row and advance it. GoExpCalc2 and
' GoExpCalc3 search digit by digit for a direct cost or expense rate that reproduces a corrected
' construction price.
Imports C1.Win.C1FlexGrid


Module MdlExpCalc

    ''' <summary>
    ''' Per-code estimate record. Its arrays hold four values, indexed 0 to 3 like every other
    ''' four-element total in this module; CalcTotalPriceOneCriKHead reads sParentCode and cTotal
    ''' from it.
    ''' </summary>
    Private Structure mtConstEst
        Dim sParentCode As String
        Dim sCode As String
        Dim cUnitQuant As Decimal
        Dim bReady As Boolean
        Dim bCaled As Boolean
        Dim cQuant() As Decimal
        Dim cPrice() As Decimal
        Dim cTotal() As Decimal

        ''' <summary>
        ''' A new structure has no arrays, so call this before indexing cQuant, cPrice or cTotal;
        ''' ReDim (3) gives each array elements 0 to 3.
        ''' </summary>
        Public Sub Initialize()
            ReDim cQuant(3)
            ReDim cPrice(3)
            ReDim cTotal(3)
        End Sub
    End Structure

#Region "定数の定義"
    Public Const gsSANKAKU As String = "　▲"
#End Region

#Region "メンバー変数の宣言"

    ''' <summary>
    ''' Set only by ExpCalc; any entry point called before it sees the enum default 0, which is
    ''' eMit.
    ''' </summary>
    Private meSumFlg As GEnumExpSumFlg
    ''' <summary>
    ''' Code counter kept as a String: ExpWriteKousyuWord starts it at "50001" and ExpNewSet at
    ''' "50002", and each written row adds one.
    ''' </summary>
    Private mNowCode As String

#End Region

#Region "列挙体の定義"
    '************************************************************
    '	列挙体：GEnumExpCalcFixedMode
    '	説明　：数値指定のモードを定義
    '************************************************************
    Friend Enum GEnumExpCalcFixedMode
        eCalc = 0               '通常計算モード
        eFixedPer = 1           '数値指定モード（率で指定）
        eFixedPrice = 2         '数値指定モード（額で指定）
        ''' <summary>
        ''' eRefer has the same value 0 as eCalc, so a Select Case on this enum cannot tell the two
        ''' apart.
        ''' </summary>
        eRefer = 0               '範囲表（Expenses）を参照して計算（通常計算と同じ）
    End Enum

    '************************************************************
    '	Enum	:GEnumExpSumFlg
    ' 説明      :通常とその他参照内訳書にて使用するフラグ
    '************************************************************
    Friend Enum GEnumExpSumFlg
        ''' <summary>
        ''' Within this module only eMit is tested: it sends reads and writes to the FormHead grids,
        ''' and any other value reads dlgExpRateTemp.gridWord and skips FormHead-only steps.
        ''' </summary>
        eMit = 0                '通常内訳書モード
        eMultiple = 1           'その他参照内訳書(複数内訳書印刷)
        eTemp = 2               '経費印刷の工種内訳書印刷時に使用
        eCalc = 3
        eAvg = 4
        eSum = 5
        eNone = -1
    End Enum

    ''' <summary>
    ''' Row codes (ReCode, Expenses.Field5 of the Mdl=99 rows) of the expense lines.
    ''' </summary>
    Friend Enum GEnum見積経費記号
        Ｈ_直接工事費 = 1000
        Ｈ_共通仮設費 = 1001
        Ｈ_イメージアップ = 1002
        Ｈ_共通仮設費_積上_rpt = 1003
        Ｈ_共通仮設費計_rpt = 1999
        Ｈ_純工事費 = 2000
        Ｈ_現場管理費_rpt = 2001
        Ｈ_現場管理費_積上_rpt = 2003
        Ｈ_機器間接費 = 2010
        Ｈ_技術者間接費 = 2011
        Ｈ_機器管理費_rpt = 2012
        Ｈ_法定福利費 = 2020
        Ｈ_現場管理費計_rpt = 2999
        Ｈ_工事原価 = 3000
        Ｈ_一般管理費 = 3001
        Ｈ_一般管理費_rpt = 3003
        Ｈ_契約保証費率 = 3010
        Ｈ_消費税前値引き = 3900
        Ｈ_一般管理費計_rpt = 3999
        Ｈ_工事価格 = 4000
    End Enum

    ''' <summary>
    ''' GoExpCalc_金額訂正_Detail branches on this value: eCorrect_AddKeihiProd searches an expense rate
    ''' with GoExpCalc3, and the other two search a direct cost with GoExpCalc2 in ratio mode (nType
    ''' 0).
    ''' </summary>
    Friend Enum GEnumExpFixed_AdjustMode
        eCorrect_AddKeihiProd = 0
        eCorrect_HosyouProd = 1
        eCorrect_ALL = 2
    End Enum

    Friend Enum GEnumHosei
        gh2017 = 2017
        gh2020 = 2020
    End Enum

    ''' <summary>
    ''' Integer copies of the GEnumHosei values, for code that compares against plain numbers.
    ''' </summary>
    Friend Const GNO_2017Hosei As Integer = GEnumHosei.gh2017
    Friend Const GNO_2020Hosei As Integer = GEnumHosei.gh2020

    ''' <summary>
    ''' Write_金額訂正の調整費を書く writes adjustment text only for eOutline; eNone and eAddKeihi leave the
    ''' outline cell blank.
    ''' </summary>
    Friend Enum GEnumExpAutoCorrectAdjustMode
        eNone = 0               '指定なし
        eOutline = 1            '下記のとおり調整
        eAddKeihi = 2           '経費に追加計上
    End Enum

    Friend Enum GEnumExpDiscountMode
        ePer = 0                '割引は率で指定
        ePrice = 1              '割引は額で指定
    End Enum

#End Region

    ''' <summary>
    ''' Stores the sum mode for the whole module, then wraps the mode-specific calculation between
    ''' ConnectionOpen and ConnectionClose. On Error Resume Next lets the close run even when a step
    ''' fails.
    ''' </summary>
    Public Sub ExpCalc(ByRef eSumFlg As GEnumExpSumFlg)
        On Error Resume Next

        meSumFlg = eSumFlg

        ' The same key string goes to ConnectionOpen and ConnectionClose so both calls name the
        ' same caller.
        Dim sFUNC As String = "cmdRestore_Click"

        '***** トランザクション処理開始 *****
        gclsDbWork.ConnectionOpen(sFUNC, False)

        '成果品のモジュールへ
        Select Case geExp
            ' The modes listed in their own cases run no calculation here; only the connection is
            ' opened and closed.
            Case GEnumExpCalcMode.eKenchiku

            Case GEnumExpCalcMode.eMinkan

            Case GEnumExpCalcMode.eDenryoku

            Case GEnumExpCalcMode.ePrice

            Case GEnumExpCalcMode.eHousuidou,
                 GEnumExpCalcMode.eHassuidou,
                 GEnumExpCalcMode.eVigorousWater,
                 GEnumExpCalcMode.eSuidou,
                 GEnumExpCalcMode.eGesui

            Case GEnumExpCalcMode.eKokudoUnit

            Case GEnumExpCalcMode.eUserUnit

            Case GEnumExpCalcMode.eSuidouSai

            Case Else
                ' Every mode not listed above is calculated through ExpCalc_その他, and GridHead0 is
                ' then renumbered because that pass can show or hide rows.
                ExpCalc_その他()

                LineNumber_Draw()

                If Err.Number <> 0 Then Err.Clear()
        End Select

        '***** トランザクション処理終了（成功） *****
        gclsDbWork.ConnectionClose(sFUNC, False)

    End Sub

    ''' <summary>
    ''' Writes running line numbers into column 0 of GridHead0, skipping hidden rows. Example: with
    ''' one fixed row and data rows 1 to 4 where row 2 is hidden, column 0 becomes 1, blank, 2, 3.
    ''' </summary>
    Public Sub LineNumber_Draw()
        On Error Resume Next

        Dim iRow As Int32, nCrCnt As Integer
        With FormHead.GridHead0
            nCrCnt = 1
            For iRow = .Rows.Fixed To .Rows.Count - 1
                ' A row counts only when it is Visible and has a positive display height, so a
                ' collapsed row gets no number even if Visible is True.
                If .Rows(iRow).Visible And .Rows(iRow).HeightDisplay > 0 Then
                    '行が表示の場合
                    .Item(iRow, 0) = nCrCnt
                    nCrCnt = nCrCnt + 1
                Else
                    '行が非表示の場合
                    .Item(iRow, 0) = ""
                End If
            Next
        End With
        If Err.Number <> 0 Then Err.Clear()

    End Sub

#Region "経費計算処理"
#Region "その他"
    ''' <summary>
    ''' 経費計算処理(その他)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ExpCalc_その他()
        On Error Resume Next

        ' One ClassExpKokudo instance carries the whole calculation. The calls below run in a
        ' fixed order: place correction type, environment, direct cost, combined amounts, stacked
        ' amounts, corrections, expense ranges, correction rates, equipment overhead setup, the
        ' price total, formulas, grid output, saving rates and the tax display.
        Dim clsBase As ClassExpKokudo                   '経費計算クラスの使用

        clsBase = New ClassExpKokudo
        ' SumFlg is set before any other call on the instance, so every later step runs in the
        ' same mode as this module.
        clsBase.SumFlg = meSumFlg           '合算参照を行うかどうかを指定する

        ' Only in normal estimate mode are the FormHead grids redrawn and prepared; other modes
        ' write no grid here.
        If meSumFlg = GEnumExpSumFlg.eMit Then
            'その他→表紙に戻であるとき、グリッドの再描画処理を実行
            RedrawON(1)
            RedrawON(2)
            Exp_DispSet()
        End If

        ' geOpt is switched to the trade breakdown view before the grid-writing calls below.
        geOpt = GEnumOptMain.eKousyu

        '経費内訳用に材料名を全て記載する
        If meSumFlg = GEnumExpSumFlg.eMit Then
            clsBase.SetGridKousyuWord()
        End If

        '***** 補正種類の取得 *****
        clsBase.GetPlaceHoseiType()

        'クラスの変数に環境を設定する(自動設定時)
        clsBase.Get_経費環境の取得()

        '***** 直接工事費（＝直接人件費）を取得する *****
        clsBase.Get_直接工事費の取得()

        '●●● 合算処理 ●●●
        clsBase.Exp_合算経費の取得()

        '***** 積上の補正金額の取得 *****
        clsBase.Get_積上金額()

        '***** 補正（都市、近畿、水成、豪雪）の取得 *****
        clsBase.Get_補正金額の取得()

        '***** 経費初期範囲を取得する *****
        clsBase.Get_経費範囲の取得()

        '***** 経費の補正率を設定する(積上げ工事) *****
        clsBase.Get_経費の補正率の取得()

        '***** 機器間接費の初期化処理 *****
        clsBase.Sum_Exp_機器間接費Init()

        '******* 工事価格の計算 ********
        clsBase.Sum_Exp()

        '***** 経費の比率、式、金額を編集する *****
        clsBase.Get_経費の式の取得()

        '各FlexGridに経費項目と計算式を設定する
        clsBase.Set_経費記載()

        '各内訳書に経費率を保存する
        clsBase.Save_ExpData(-1)

        '消費税率の表示
        clsBase.Set_消費税の表示()

        '経費内訳用に全ての経費を記載する
        If meSumFlg = GEnumExpSumFlg.eMit Then
            ' The expense-breakdown rows are written only in eMit mode, after rates have been
            ' saved and the tax shown.
            clsBase.SetGridKousyuExpenss()
            '経費内訳書での経費計算を記載処理
            clsBase.Write_経費内訳記載()
        End If

        ' The instance is released here; a new one is made on each call, so no class state is
        ' carried from one run to the next.
        clsBase = Nothing

        If Err.Number <> 0 Then Err.Clear()

    End Sub
#End Region

    ''' <summary>
    ''' Truncates the four direct cost totals (kinds 0 to 3) to the digit position set in the
    ''' Expenses table, returns them in cTotal and writes them back to gclsDataPublic. bSetUnitPrice
    ''' chooses the expense amount in LclStr2 instead of the normal amount in LclStr1.
    ''' </summary>
    Public Sub Set_直接工事費の設定(ByRef cTotal() As Decimal, ByVal bSetUnitPrice As Boolean)
        On Error Resume Next

        ' The digit count is the length of the Result text minus one, negated. Example: a Result
        ' of "1000" gives (4-1)*-1 = -3; a one-character Result gives 0.
        Dim nLen(3) As Integer	 '（常に負の数をセット）
        Dim lKind As Integer

        ' FindFirst and FindNext use the same key values, so the loop visits exactly the rows that
        ' the first call matched.
        Call gclsDataExp.FindFirst(geExp, 15, -999999, -999999, 0)

        Do Until gclsDataExp.NoMatch

            lKind = gclsDataExp.Kind

            ' Only kinds 0 to 3 are stored; rows with any other Kind are skipped, since nLen has
            ' just four slots.
            If Not (lKind > 3 Or lKind < 0) Then
                nLen(lKind) = (Len(ThatsNull(gclsDataExp.Result)) - 1) * -1
            End If

            Call gclsDataExp.FindNext(geExp, 15, -999999, -999999)
        Loop

        Call gclsDataPublic.MoveFirst()

        ' The public record Id picks the slot: 100, 200, 300 and 400 map to kinds 0 to 3, and any
        ' other Id is ignored.
        Do Until gclsDataPublic.EOF
            Select Case gclsDataPublic.Id
                Case 100
                    lKind = 0
                Case 200
                    lKind = 1
                Case 300
                    lKind = 2
                Case 400
                    lKind = 3
                Case Else
                    lKind = -1
            End Select

            If Not (lKind < 0) Then
                ' The rounded value goes both into cTotal for the caller and back into the record,
                ' so later readers of gclsDataPublic see the truncated amount.
                If Not bSetUnitPrice Then  '通常金額
                    cTotal(lKind) = GW_RoundDown(ThatsNullNum(gclsDataPublic.LclStr1, 0), nLen(lKind))
                    gclsDataPublic.LclStr1 = ThatsNull(cTotal(lKind))
                Else  '経費金額
                    cTotal(lKind) = GW_RoundDown(ThatsNullNum(gclsDataPublic.LclStr2, 0), nLen(lKind))
                    gclsDataPublic.LclStr2 = ThatsNull(cTotal(lKind))
                End If
            End If

            gclsDataPublic.MoveNext()
        Loop

        If meSumFlg = GEnumExpSumFlg.eMit Then


        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '****************************************************************
    '	関数名	    ：ExpWriteKousyuWord()
    '	機能	      ：工事設定書用経費内訳書
    '               ：経費経過書は、本番には関係ないので削除している
    '	返り値	    ：なし
    '	備考	：Void ExpWriteKousyuWord(meSumFlg As GEnumExpSumFlg)
    '****************************************************************
    Public Sub ExpWriteKousyuWord(ByRef meSumFlg As GEnumExpSumFlg)
        On Error Resume Next

        Dim nHeadNo As Integer

        ' Runs only in normal estimate mode, because every write below targets FormHead.
        If meSumFlg <> GEnumExpSumFlg.eMit Then Exit Sub

        With FormHead.GridHead0
            ' When the cursor is past the fixed rows, a heading row is written with code "50001"
            ' and ReCode -1. TopPosRowVisibleKHead and gSave_工種内訳書 both find this row by searching
            ' column 2 for "-1".
            If gSetPos(1) > .Rows.Fixed Then

                mNowCode = "50001"

                .Item(gSetPos(1), 1) = mNowCode
                .Item(gSetPos(1), 2) = -1                 '直接工事費
                .Item(gSetPos(1), 8) = ""                 '比率

                gSetPos(1) = gSetPos(1) + 1
                ' A String plus an Integer is added as a number, so "50001" + 1 stores "50002"
                ' back into the string.
                mNowCode = mNowCode + 1
            End If
        End With

        ' Only a minimum head number from -5 to -3 counts as an existing saved breakdown; any
        ' other value is forced to 0.
        nHeadNo = gclsDataHead.GetHeadNoMin()

        Select Case nHeadNo
            Case -5 To -3
            Case Else
                nHeadNo = 0
        End Select

        ' A saved breakdown is reloaded row by row with ExpWordDisp; without one, ExpNewSet builds
        ' the rows from the Expenses table.
        If nHeadNo <> 0 Then
            ExpWordDisp(nHeadNo)                            '経費内訳書
        Else
            ExpNewSet()
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Public Sub Exp_DispSet()
        On Error Resume Next
    End Sub

    '****************************************************************
    '	関数名	    ：ExpNewSet
    '	機能	      ：経費の合計行にタイトル書く
    '	返り値	    ：なし
    '	備考	：Void ExpNewSet()
    '****************************************************************
    Private Sub ExpNewSet()
        On Error GoTo ErrHandler

        Dim sSql As String
        Dim nCount As Integer
        Dim bHide As Boolean

        ' New rows are numbered from "50002" because "50001" is used by the heading row that
        ' ExpWriteKousyuWord writes.
        mNowCode = "50002"

        ' Reads the Mdl=99 expense lines for the current calculation mode, ordered by Sml, so rows
        ' appear in table order.
        sSql = "SELECT * FROM Expenses " & _
                "WHERE [Big]=" & geExp & " AND [Mdl]=99 ORDER BY [Sml];"

        Using Ds As DataTable = gclsDbExp.DataTable(sSql)
            If Ds IsNot Nothing AndAlso Ds.Rows.Count > 0 Then
                For i As Integer = 0 To Ds.Rows.Count - 1

                    bHide = False

                    '非表示フラグ
                    Select Case ThatsNullNum(Ds.Rows(i)("Field3"), 0)
                        ' Field3 of 0 hides the line and any other value shows it; the row code
                        ' check below can override this.
                        Case 0 '非表示

                            bHide = True
                        Case Else '表示

                            bHide = False
                    End Select


                    '項目コードによる表示・非表示
                    Select Case ThatsNullInt(Ds.Rows(i)("Field5"))
                        ' These codes are always shown and 1003, 2003 and 3003 are always hidden,
                        ' whatever Field3 says; other codes keep the Field3 result.
                        Case 1000, 1001, 2000, 2001, 3000, 3001, 4000

                            bHide = False
                        Case 1003, 2003, 3003

                            bHide = True
                    End Select

                    With FormHead.GridHead0
                        .Item(gSetPos(1), 1) = mNowCode
                        .Item(gSetPos(1), 2) = ThatsNull(Ds.Rows(i)("Field5"))
                        .Item(gSetPos(1), 10) = "式"
                        ' Field4 picks the level column (4 to 8) that gets the Field2 name, and
                        ' the name is copied into every level column to its right up to 8.
                        ' Example: Field4 = 6 fills columns 6, 7 and 8.
                        Select Case ThatsNullInt(Ds.Rows(i)("Field4"))
                            Case 4
                                .Item(gSetPos(1), 4) = ThatsNull(Ds.Rows(i)("Field2"))                                     '下位のレベルにもコピー
                                .Item(gSetPos(1), 5) = .Item(gSetPos(1), 4)
                                .Item(gSetPos(1), 6) = .Item(gSetPos(1), 4)
                                .Item(gSetPos(1), 7) = .Item(gSetPos(1), 4)
                                .Item(gSetPos(1), 8) = .Item(gSetPos(1), 4)
                            Case 5
                                .Item(gSetPos(1), 5) = ThatsNull(Ds.Rows(i)("Field2"))                                    '下位のレベルにもコピー
                                .Item(gSetPos(1), 6) = .Item(gSetPos(1), 5)
                                .Item(gSetPos(1), 7) = .Item(gSetPos(1), 5)
                                .Item(gSetPos(1), 8) = .Item(gSetPos(1), 5)
                            Case 6
                                .Item(gSetPos(1), 6) = ThatsNull(Ds.Rows(i)("Field2"))                                    '下位のレベルにもコピー
                                .Item(gSetPos(1), 7) = .Item(gSetPos(1), 6)
                                .Item(gSetPos(1), 8) = .Item(gSetPos(1), 6)
                            Case 7
                                .Item(gSetPos(1), 7) = ThatsNull(Ds.Rows(i)("Field2"))                                    '下位のレベルにもコピー
                                .Item(gSetPos(1), 8) = .Item(gSetPos(1), 7)
                            Case 8
                                .Item(gSetPos(1), 8) = ThatsNull(Ds.Rows(i)("Field2"))                                    'Level4

                        End Select

                        ' Column 8 always holds the name at this point, so it is left-centred for
                        ' every new row.
                        Call SetGridTextAlign(FormHead.GridHead0, gSetPos(1), 8, TextAlignEnum.LeftCenter)

                        .Rows(gSetPos(1)).Visible = Not bHide               '表示・非表示
                    End With
                    '表①②
                    With FormHead.GridHead1
                        For nCount = 0 To 3
                            ' The item's first GridHead1 row is gSetPos(1)*2-1, and all four
                            ' quantity sets start at 1. Example: GridHead0 row 3 maps to GridHead1
                            ' rows 5 and 6.
                            .Item(gSetPos(1) * 2 - 1, GetColHead1(GEnumColHead1Index.eQuant1, nCount)) = 1     '数量
                        Next
                        .Rows(gSetPos(1) * 2 - 1).Visible = Not bHide
                        .Rows(gSetPos(1) * 2 - 0).Visible = Not bHide
                    End With
                    With FormHead.GridHead2
                        .Rows(gSetPos(1) * 2 - 1).Visible = Not bHide
                        .Rows(gSetPos(1) * 2 - 0).Visible = Not bHide
                    End With

                    'カウント
                    gSetPos(1) = gSetPos(1) + 1
                    ' The next row gets the next code; see the String plus Integer note in
                    ' ExpWriteKousyuWord.
                    mNowCode = mNowCode + 1 '次の行の為
                Next
                'セルの結合を行う
                FormHead.SetGridHead1KousyuMerge(FormHead.GridHead0)
            End If
        End Using

' Both a normal finish and an error reach this label; any error is cleared, so the caller gets no
' error.
ErrHandler:
        If Err.Number <> 0 Then Err.Clear()

    End Sub


    '****************************************************************
    '	関数名	    ：ExpWordDisp
    '	機能	      ：文字関係を設定する
    '	返り値	    ：なし
    '	備考	：Void ExpWordDisp(nHeadNo As Integer)
    '****************************************************************
    Private Sub ExpWordDisp(ByRef nHeadNo As Integer)
        On Error Resume Next

        Dim nKousyuPos As Integer               '経費内訳書開始行
        Dim nCount As Integer
        Dim cr As CellRange

        If geExp = GEnumExpCalcMode.eMinkan Then
            nKousyuPos = gSetPos(1) + 3
        Else
            nKousyuPos = gSetPos(1) + 5
        End If

        '設定
        gclsDataHead.RemainPos()

        'nHeadNoが異なるかあるいはEndOfを迎えるまで行を収集する
        Call gclsDataHead.FindFirstHeadNo(nHeadNo, -999999, 0)

        ' RemainPos before the search and ResumePos after it restore the caller's position in
        ' gclsDataHead.
        Do Until gclsDataHead.NoMatch
            ' If the cursor row already holds a code, it moves down one row so that this row is
            ' not overwritten. It moves at most once per saved record.
            If ThatsNull(FormHead.GridHead0(gSetPos(1), 1)) <> "" Then
                gSetPos(1) = gSetPos(1) + 1
            End If

            '表示・非表示の切り替え
            SetGridHeadHideExplLine(gSetPos(1), (gclsDataHead.表示 = False))

            With FormHead.GridHead0
                ' The saved NewReCode is kept in the UserData of the column 2 cell; gSave_工種内訳書
                ' reads it back from there with GetGridCellUserData.
                cr = .GetCellRange(gSetPos(1), 2)
                cr.UserData = ThatsNull(gclsDataHead.NewReCode)        '追加する連番を保存
                .Item(gSetPos(1), 1) = gclsDataHead.Code
                .Item(gSetPos(1), 2) = gclsDataHead.ReCode

                .Item(gSetPos(1), 3) = gclsDataHead.NowCode
                .Item(gSetPos(1), 4) = gclsDataHead.Level0
                .Item(gSetPos(1), 5) = gclsDataHead.Level1
                .Item(gSetPos(1), 6) = gclsDataHead.Level2
                .Item(gSetPos(1), 7) = gclsDataHead.Level3
                .Item(gSetPos(1), 8) = gclsDataHead.hName
                ' A code of five characters starting with "5", together with a five-character
                ' NowCode, marks a subtotal row, which gets the same left-centred name as new
                ' rows.
                If Len(.Item(gSetPos(1), 1)) = 5 And Left(ThatsNull(.Item(gSetPos(1), 1)), 1) = "5" And Len(ThatsNull(.Item(gSetPos(1), 3))) = 5 Then
                    '小計項目についてはセルの表示位置を設定する。
                    SetGridTextAlign(FormHead.GridHead0, gSetPos(1), 8, TextAlignEnum.LeftCenter)
                End If
                .Item(gSetPos(1), 9) = gclsDataHead.hStand
                .Item(gSetPos(1), 10) = gclsDataHead.hUnit
            End With
            '表①
            With FormHead.GridHead1
                For nCount = 0 To 3
                    ' In VB, + binds tighter than &, so this reads field "Quantity1" to
                    ' "Quantity4" for nCount 0 to 3. The field names and row offsets here must
                    ' match the SetData calls in gSave_工種内訳書.
                    .Item(gSetPos(1) * 2 - 1, GetColHead1(GEnumColHead1Index.eQuant1, nCount)) = gclsDataHead.GetData("Quantity" & nCount + 1)  '数量
                    .Item(gSetPos(1) * 2 - 1, GetColHead1(GEnumColHead1Index.ePrice1, nCount)) = gclsDataHead.GetData("Price" & nCount + 1)  '単価
                    .Item(gSetPos(1) * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, nCount)) = gclsDataHead.GetData("Total" & nCount + 1)
                    .Item(gSetPos(1) * 2 - 1, GetColHead1(GEnumColHead1Index.eFPrice1, nCount)) = gclsDataHead.GetData("FPrice" & nCount + 1)
                    .Item(gSetPos(1) * 2 - 1, GetColHead1(GEnumColHead1Index.eFTotal1, nCount)) = gclsDataHead.GetData("FTotal" & nCount + 1)
                    .Item(gSetPos(1) * 2 - 1, GetColHead1(GEnumColHead1Index.eSPrice1, nCount)) = gclsDataHead.GetData("SPrice" & nCount + 1)
                    .Item(gSetPos(1) * 2 - 1, GetColHead1(GEnumColHead1Index.eSTotal1, nCount)) = gclsDataHead.GetData("STotal" & nCount + 1)
                    ' The second GridHead1 row of each item holds the Z, K, UK and UG price and
                    ' total values.
                    .Item(gSetPos(1) * 2 - 0, GetColHead1(GEnumColHead1Index.ePrice1, nCount)) = gclsDataHead.GetData("ZPrice" & nCount + 1)  '単価
                    .Item(gSetPos(1) * 2 - 0, GetColHead1(GEnumColHead1Index.eTotal1, nCount)) = gclsDataHead.GetData("ZTotal" & nCount + 1)
                    .Item(gSetPos(1) * 2 - 0, GetColHead1(GEnumColHead1Index.eFPrice1, nCount)) = gclsDataHead.GetData("KPrice" & nCount + 1)
                    .Item(gSetPos(1) * 2 - 0, GetColHead1(GEnumColHead1Index.eFTotal1, nCount)) = gclsDataHead.GetData("KTotal" & nCount + 1)
                    .Item(gSetPos(1) * 2 - 0, GetColHead1(GEnumColHead1Index.eUKPrice1, nCount)) = gclsDataHead.GetData("UKPrice" & nCount + 1)
                    .Item(gSetPos(1) * 2 - 0, GetColHead1(GEnumColHead1Index.eUGPrice1, nCount)) = gclsDataHead.GetData("UGPrice" & nCount + 1)
                Next
            End With
            '表②
            With FormHead.GridHead2
                ' Outline, standard, user code, reference and date go only to the item's first
                ' GridHead2 row, in columns 3 to 15.
                .Item(gSetPos(1) * 2 - 1, 3) = gclsDataHead.Outline1
                .Item(gSetPos(1) * 2 - 1, 4) = gclsDataHead.Outline2
                .Item(gSetPos(1) * 2 - 1, 5) = gclsDataHead.Outline3
                .Item(gSetPos(1) * 2 - 1, 6) = gclsDataHead.Outline4
                .Item(gSetPos(1) * 2 - 1, 7) = gclsDataHead.Outline5
                .Item(gSetPos(1) * 2 - 1, 8) = gclsDataHead.Outline6
                .Item(gSetPos(1) * 2 - 1, 9) = gclsDataHead.Outline7
                .Item(gSetPos(1) * 2 - 1, 10) = gclsDataHead.Outline8
                .Item(gSetPos(1) * 2 - 1, 11) = gclsDataHead.hStand1
                .Item(gSetPos(1) * 2 - 1, 12) = gclsDataHead.hStand2
                .Item(gSetPos(1) * 2 - 1, 13) = gclsDataHead.UserCode
                .Item(gSetPos(1) * 2 - 1, 14) = gclsDataHead.Reference
                .Item(gSetPos(1) * 2 - 1, 15) = gclsDataHead.Makeday
            End With
            gSetPos(1) = gSetPos(1) + 1  '次の行の為
            Call gclsDataHead.FindNextHeadNo(nHeadNo, -999999)
        Loop

        ' Merging runs once after all rows are written, so it covers the whole loaded breakdown.
        gclsDataHead.ResumePos()
        'セルの結合を行う
        FormHead.SetGridHead1KousyuMerge(FormHead.GridHead0)

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '*==============================================================
    '* 関 数 名: TopPosRowVisibleKHead
    '* 機能      :見出し行が一番上にあった場合非表示にする
    '* 返り値    : なし
    '*==============================================================
    Private Sub TopPosRowVisibleKHead()
        On Error Resume Next

        Dim bVisible As Boolean
        Dim lRow As Integer

        With FormHead
            ' Looks in column 2 for the "-1" heading row, from row 0, with a case-sensitive
            ' full-cell match and no wrap. If it is found at row 1, row 1 of GridHead0 and rows 1
            ' and 2 of the other grids are hidden; otherwise they are shown.
            lRow = .GridHead0.FindRow("-1", 0, 2, True, True, False)

            If lRow = 1 Then
                bVisible = True
            Else
                bVisible = False
            End If

            .GridHead0.Rows(1).Visible = Not bVisible
            .GridHead1.Rows(1).Visible = Not bVisible
            .GridHead1.Rows(2).Visible = Not bVisible
            .GridHead2.Rows(1).Visible = Not bVisible
            .GridHead2.Rows(2).Visible = Not bVisible

        End With

        If Err.Number <> 0 Then Err.Clear()

    End Sub


    '*==============================================================
    '* 関 数 名: Exp_工種の計算
    '* 機能      : 工種の工事価格、単価の作成
    '* 機能      : "6"で始まっていれば直接工事費とし、1行の工事価格、単価を求める
    '* 返り値    : なし
    '*==============================================================
    Public Sub Exp_工種の計算(ByVal nCode1 As Integer, ByVal nCode2 As Integer, ByRef cTotalA As Decimal, ByRef cTotalB As Decimal, ByRef cTotalC As Decimal, ByRef cTotalD As Decimal, ByVal bUnitPrice As Boolean)
        On Error Resume Next

        Dim lRow As Integer, i As Integer, j As Integer, k As Integer
        ' LevelTotl(k, i) is the running total for level k (0 to 3) in quantity set i (0 to 3); an
        ' ordinary row adds its total to all four levels. LevelUUTotl does the same for the
        ' stacked totals, and TotlTotl and TotlUUTotl hold the grand totals.
        Dim LevelTotl(3, 3) As Decimal
        Dim LevelUUTotl(3, 3) As Decimal
        Dim TotlTotl(3) As Decimal
        Dim TotlUUTotl(3) As Decimal
        Dim sTempKNo As String
        Dim nTempID As Short

        Array.Clear(LevelTotl, 0, LevelTotl.Length)

        With FormHead

            ' When gMoveWay(7) is 0 the rows are walked upward from the row above the cursor, and
            ' a "6" row receives the sum of the rows beneath it. Otherwise they are walked
            ' downward, and subtotal code rows receive the sums above them.
            If gMoveWay(7) = 0 Then    '1行ごと実行時
                '１行処理した場合
                For lRow = gSetPos(1) - 1 To .GridHead0.Rows.Fixed Step -1
                    ' Only rows whose ReCode (column 2) lies between nCode1 and nCode2 take part;
                    ' other rows neither add to nor receive totals.
                    Select Case ThatsNullNum(.GridHead0(lRow, 2), 0)
                        Case nCode1 To nCode2
                            '行が直接工事費“６”で始まる場合は同じ行でのその他処理
                            sTempKNo = ThatsNull(.GridHead0(lRow, 1))
                            ' A five-character code starting with "6" is a direct cost row. All
                            ' running totals are rounded per set with RoundHeadTotal before one is
                            ' written into this row.
                            If Left(sTempKNo, 1) = "6" And Len(sTempKNo) = 5 Then
                                For i = 0 To 3
                                    For k = 0 To 3
                                        LevelTotl(k, i) = RoundHeadTotal(LevelTotl(k, i), i)
                                        LevelUUTotl(k, i) = RoundHeadTotal(LevelUUTotl(k, i), i)
                                    Next
                                    TotlTotl(i) = RoundHeadTotal(TotlTotl(i), i)
                                    TotlUUTotl(i) = RoundHeadTotal(TotlUUTotl(i), i)
                                Next
                                ' The last digit of the code is the level. Example: "60002" gives
                                ' level 2, so the row gets LevelTotl(2, i), and levels 2 and 3
                                ' restart at zero while levels 0 and 1 keep accumulating.
                                nTempID = Right(sTempKNo, 1)
                                .GridHead0(lRow, 10) = "式"
                                For i = 0 To 3
                                    .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eQuant1, i)) = 1   '	/***** 直接工事費の行は数量 = 1 *****
                                    .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.ePrice1, i)) = ""  ' /***** 直接工事費の行は単価 = 工事価格 *****
                                    .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)) = LevelTotl(nTempID, i)
                                    For j = nTempID To 3
                                        LevelTotl(j, i) = 0
                                    Next

                                    .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUPrice1, i)) = "" '/***** 直接工事費の行は積上単価 = 積上金額 *****
                                    .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUTotal1, i)) = LevelUUTotl(nTempID, i)
                                    For j = nTempID To 3
                                        LevelUUTotl(j, i) = 0
                                    Next
                                Next
                            Else
                                ' An ordinary row adds its Total and stacked total to every level
                                ' and to the grand totals. Only these rows reach the grand total,
                                ' so the sums written into "6" rows are never counted twice.
                                For i = 0 To 3
                                    For k = 0 To 3
                                        LevelTotl(k, i) = LevelTotl(k, i) + ThatsNullNum(.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)), 0)
                                        LevelUUTotl(k, i) = LevelUUTotl(k, i) + ThatsNullNum(.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUTotal1, i)), 0)
                                    Next
                                    TotlTotl(i) = TotlTotl(i) + ThatsNullNum(.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)), 0)
                                    TotlUUTotl(i) = TotlUUTotl(i) + ThatsNullNum(.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUTotal1, i)), 0)
                                Next
                            End If
                    End Select
                Next

            Else
                '全行を処理する場合
                For lRow = .GridHead0.Rows.Fixed To gSetPos(1) - 1
                    ' The same code range filter as in the upward walk.
                    Select Case ThatsNullNum(.GridHead0(lRow, 2), 0)
                        Case nCode1 To nCode2
                            sTempKNo = ThatsNull(.GridHead0(lRow, 1))

                            ' Before any subtotal code row is written, every running total is
                            ' rounded per set, so the written value and the later sums both start
                            ' from the rounded amount.
                            Select Case sTempKNo
                                Case gtCriCodeRange.通常単価.小計1, gtCriCodeRange.通常単価.小計2
                                    For i = 0 To 3
                                        For k = 0 To 3
                                            LevelTotl(k, i) = RoundHeadTotal(LevelTotl(k, i), i)
                                            LevelUUTotl(k, i) = RoundHeadTotal(LevelUUTotl(k, i), i)
                                        Next
                                        TotlTotl(i) = RoundHeadTotal(TotlTotl(i), i)
                                        TotlUUTotl(i) = RoundHeadTotal(TotlUUTotl(i), i)
                                    Next
                                Case gtCriCodeRange.通常単価.計1, gtCriCodeRange.通常単価.計2
                                    For i = 0 To 3
                                        For k = 0 To 3
                                            LevelTotl(k, i) = RoundHeadTotal(LevelTotl(k, i), i)
                                            LevelUUTotl(k, i) = RoundHeadTotal(LevelUUTotl(k, i), i)
                                        Next
                                        TotlTotl(i) = RoundHeadTotal(TotlTotl(i), i)
                                        TotlUUTotl(i) = RoundHeadTotal(TotlUUTotl(i), i)
                                    Next
                                Case gtCriCodeRange.通常単価.合計, gtCriCodeRange.通常単価.総計
                                    For i = 0 To 3
                                        For k = 0 To 3
                                            LevelTotl(k, i) = RoundHeadTotal(LevelTotl(k, i), i)
                                            LevelUUTotl(k, i) = RoundHeadTotal(LevelUUTotl(k, i), i)
                                        Next
                                        TotlTotl(i) = RoundHeadTotal(TotlTotl(i), i)
                                        TotlUUTotl(i) = RoundHeadTotal(TotlUUTotl(i), i)
                                    Next
                            End Select

                            Select Case sTempKNo
                                ' 小計 rows take level 3 and reset only level 3. Example: ordinary
                                ' rows of 100, 200 and 300 followed by 小計1 give 600, and a later 計
                                ' row still sees 600 in level 2.
                                Case gtCriCodeRange.通常単価.小計1, gtCriCodeRange.通常単価.小計2
                                    'Redoo単価行　小計行は単価数量空白とする
                                    For i = 0 To 3
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eQuant1, i)) = ""
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.ePrice1, i)) = ""
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)) = LevelTotl(3, i)
                                        For k = 3 To 3
                                            LevelTotl(k, i) = 0
                                        Next
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUPrice1, i)) = ""
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUTotal1, i)) = LevelUUTotl(3, i)
                                        For k = 3 To 3
                                            LevelUUTotl(k, i) = 0
                                        Next
                                    Next
                                ' 計 rows take level 2 and reset levels 2 and 3.
                                Case gtCriCodeRange.通常単価.計1, gtCriCodeRange.通常単価.計2
                                    '表１　計は単価数量空白とする
                                    For i = 0 To 3
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eQuant1, i)) = ""
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.ePrice1, i)) = ""
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)) = LevelTotl(2, i)
                                        For k = 2 To 3
                                            LevelTotl(k, i) = 0
                                        Next
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUPrice1, i)) = ""
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUTotal1, i)) = LevelUUTotl(2, i)
                                        For k = 2 To 3
                                            LevelUUTotl(k, i) = 0
                                        Next
                                    Next
                                ' 合計 takes level 1 and resets levels 1 to 3.
                                Case gtCriCodeRange.通常単価.合計
                                    '表１合計は単価数量空白とする
                                    For i = 0 To 3
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eQuant1, i)) = ""
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.ePrice1, i)) = ""
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)) = LevelTotl(1, i)
                                        For k = 1 To 3
                                            LevelTotl(k, i) = 0
                                        Next
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUPrice1, i)) = ""
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUTotal1, i)) = LevelUUTotl(1, i)
                                        For k = 1 To 3
                                            LevelUUTotl(k, i) = 0
                                        Next
                                    Next
                                ' 総計 takes level 0 and resets every level.
                                Case gtCriCodeRange.通常単価.総計
                                    '表１総計は単価数量空白とする
                                    For i = 0 To 3
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eQuant1, i)) = ""
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.ePrice1, i)) = ""
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)) = LevelTotl(0, i)
                                        For k = 0 To 3
                                            LevelTotl(k, i) = 0
                                        Next
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUPrice1, i)) = ""
                                        .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUTotal1, i)) = LevelUUTotl(0, i)
                                        For k = 0 To 3
                                            LevelUUTotl(k, i) = 0
                                        Next
                                    Next

                                ' In the downward walk a "6" row is only formatted as one lump-sum
                                ' unit with its totals cleared. It is neither added to the sums
                                ' nor given a sum.
                                Case Else
                                    '行が直接工事費“６”で始まる場合は同じ行でのその他処理
                                    '合計行以外の行 --- ここから ---
                                    If Left(sTempKNo, 1) = "6" And Len(sTempKNo) = 5 Then
                                        .GridHead0(lRow, 10) = "式"
                                        For i = 0 To 3
                                            .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eQuant1, i)) = 1   '	/***** 直接工事費の行は数量 = 1 *****
                                            .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.ePrice1, i)) = ""  ' /***** 直接工事費の行は単価 = 工事価格 *****
                                            .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)) = ""
                                            .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUPrice1, i)) = "" '/***** 直接工事費の行は積上単価 = 積上金額 *****
                                            .GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUTotal1, i)) = ""
                                        Next
                                    Else
                                        ' The same accumulation as in the upward walk, for every
                                        ' row that is not a subtotal code and not a "6" row.
                                        For i = 0 To 3
                                            For k = 0 To 3
                                                LevelTotl(k, i) = LevelTotl(k, i) + ThatsNullNum(.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)), 0)
                                                LevelUUTotl(k, i) = LevelUUTotl(k, i) + ThatsNullNum(.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUTotal1, i)), 0)
                                            Next
                                            TotlTotl(i) = TotlTotl(i) + ThatsNullNum(.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)), 0)
                                            TotlUUTotl(i) = TotlUUTotl(i) + ThatsNullNum(.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUTotal1, i)), 0)
                                        Next
                                    End If
                                    '合計行以外の行 --- ここまで ---
                            End Select
                    End Select

                Next
            End If

            ' The grand totals are rounded once more per set after the walk, whichever direction
            ' was used.
            For i = 0 To 3
                TotlTotl(i) = RoundHeadTotal(TotlTotl(i), i)
                TotlUUTotl(i) = RoundHeadTotal(TotlUUTotl(i), i)
            Next

            ' bUnitPrice chooses whether the four output arguments receive the stacked totals or
            ' the ordinary totals.
            If bUnitPrice = False Then
                cTotalA = TotlTotl(0)
                cTotalB = TotlTotl(1)
                cTotalC = TotlTotl(2)
                cTotalD = TotlTotl(3)
            Else
                cTotalA = TotlUUTotl(0)
                cTotalB = TotlUUTotl(1)
                cTotalC = TotlUUTotl(2)
                cTotalD = TotlUUTotl(3)
            End If

        End With  'formhead----------------------

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '金額訂正の調整費を書く
    Public Sub Write_金額訂正の調整費を書く(ByRef lRow As Integer, ByRef nMit As Integer, ByRef Used As Boolean, ByVal 調整方法 As Integer, ByRef 調整費 As Decimal)
        On Error Resume Next

        ' Runs only in normal estimate mode with a real row; row 0 would map to GridHead2 row -1.
        If meSumFlg <> GEnumExpSumFlg.eMit Then Exit Sub

        If lRow = 0 Then Exit Sub

        With FormHead.GridHead2
            ' The outline cell for this set is cleared first, so a row whose adjustment is no
            ' longer used or not outlined ends up blank.
            .Item(lRow * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, nMit)) = ""

            '調整方法が
            If Used = False Then Exit Sub
            Select Case 調整方法
                Case GEnumExpAutoCorrectAdjustMode.eNone
                    '調整しない
                    Exit Sub
                Case GEnumExpAutoCorrectAdjustMode.eOutline
                    ' Only the outline mode writes text: "調整費 " followed by the amount formatted
                    ' by TenChaun.
                    .Item(lRow * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, nMit)) = "調整費 " & TenChaun(調整費)
                Case GEnumExpAutoCorrectAdjustMode.eAddKeihi
                    '不可
                    Exit Sub
            End Select
        End With

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Public Sub ExpDispRtrn()
        On Error Resume Next

        '返還とは統合前のグリッドに戻す処理なので使用しない
    End Sub

    ''' <summary>
    ''' Returns the ReCode of a row from whichever grid meSumFlg selects: column 2 of GridHead0 in
    ''' eMit mode, otherwise the "ReCode" column of dlgExpRateTemp.gridWord. ExpWriteKousyuTax loops
    ''' with this and the two row-bound functions below so that it works on either grid.
    ''' </summary>
    Public Function GetExpCalcGridReCode(ByRef lRow As Integer) As String
        On Error Resume Next

        If meSumFlg = GEnumExpSumFlg.eMit Then
            GetExpCalcGridReCode = ThatsNull(FormHead.GridHead0(lRow, 2))
        Else
            GetExpCalcGridReCode = ThatsNull(dlgExpRateTemp.gridWord(lRow, "ReCode"))
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Function

    '***************************************************************************
    '　Function 概要： 経費計算処理で使用するグリッドの一番下の行を返す
    '  　　　　　(Integer)	：内訳書モードによって返すグリッドを判断する
    '***************************************************************************
    Public Function GetExpCalcGridEndRow() As Integer
        On Error Resume Next

        ' The last row index of the grid chosen by the same meSumFlg test as GetExpCalcGridReCode.
        If meSumFlg = GEnumExpSumFlg.eMit Then
            GetExpCalcGridEndRow = FormHead.GridHead0.Rows.Count - 1
        Else
            GetExpCalcGridEndRow = dlgExpRateTemp.gridWord.Rows.Count - 1
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Function

    Public Function GetExpCalcGridBeginRow() As Integer
        On Error Resume Next

        ' The first non-fixed row index of that grid.
        If meSumFlg = GEnumExpSumFlg.eMit Then
            GetExpCalcGridBeginRow = FormHead.GridHead0.Rows.Fixed
        Else
            '参照経費内訳書のRows.Fixed
            GetExpCalcGridBeginRow = dlgExpRateTemp.gridWord.Rows.Fixed
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Function

#Region "合算処理"

    ''' <summary>
    ''' 合算参照処理を行う場合において処理を呼ぶ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GoExpCalc_合算(ByRef 合算金額() As Decimal, ByRef nMit As Integer)
        On Error Resume Next

        ' Every calculation mode takes the "other" combined-amount path.
        Select Case geExp
            Case Else
                'その他モード合算参照処理
                GoExpCalc_合算_その他(合算金額, nMit)
        End Select

        If Err.Number <> 0 Then Err.Clear()

    End Sub


    ''' <summary>
    ''' 合算参照処理を行う場合において処理を呼ぶ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GoExpCalc_合算_その他(ByRef 合算金額() As Decimal, ByRef nMit As Integer)
        On Error Resume Next

        ' A fresh ClassExpKokudo is made for each call, so the search below starts from the
        ' class's own recalculated state.
        Dim clsBase As New ClassExpKokudo

        GoExpCalc_合算_Detail(clsBase, 合算金額, nMit)

        clsBase = Nothing

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' The class is passed As Object, so its members are bound at run time; a method missing from
    ''' the instance only raises a run-time error, which On Error Resume Next then skips.
    ''' </summary>
    Private Sub GoExpCalc_合算_Detail(ByRef cls As Object, ByRef 合算金額() As Decimal, ByRef nMit As Integer)
        On Error Resume Next

        Dim i As Integer, j As Integer, k As Integer
        Dim cDKouji As Decimal

        cls.SumFlg = meSumFlg

        '***** 各行の補正と価格の取得をユーザー設定した時の条件で行う *****
        cls.GoExpCalc1()

        '***** 直接工事費の計算 *****
        cls.Get_直接工事費の取得()

        ' The direct cost is read once, before the search, and is the base for every ratio
        ' GoExpCalc2 computes.
        cDKouji = cls.直接工事費(nMit)

        ' nMit -1 means all four sets (0 to 3); any other value processes only that set.
        Select Case nMit
            Case -1     '合算
                i = 0
                j = 3

            Case Else   '単一
                i = nMit
                j = nMit
        End Select

        For k = i To j
            ' A zero amount is left as it is. A nonzero amount is replaced by the direct cost
            ' found by GoExpCalc2 in mode 1, where only the direct cost is set on each trial.
            Select Case 合算金額(k)
                Case Is <> 0
                    合算金額(k) = GoExpCalc2(cls, 合算金額(k), k, cDKouji, 1)
            End Select
        Next

        If Err.Number <> 0 Then Err.Clear()

    End Sub
#End Region

#Region "金額訂正"
    Public Sub GoExpCalc_金額訂正(ByRef 訂正金額 As Decimal, ByRef nMit As Integer, ByRef n金額訂正の種類 As Integer, ByRef c直接工事費 As Decimal)
        On Error Resume Next

        ' Every calculation mode takes the "other" correction path.
        Select Case geExp
            Case Else
                'その他モード
                GoExpCalc_金額訂正_その他(訂正金額, nMit, n金額訂正の種類, c直接工事費)
        End Select

        If Err.Number <> 0 Then Err.Clear()

    End Sub


    ''' <summary>
    ''' 経費金額訂正のための処理を他から呼びいだす
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GoExpCalc_金額訂正_その他(ByRef 訂正金額 As Decimal, ByRef nMit As Integer, ByRef n金額訂正の種類 As Integer, ByRef c直接工事費 As Decimal)
        On Error Resume Next

        Dim clsBase As New ClassExpKokudo

        '金額訂正処理
        GoExpCalc_金額訂正_Detail(clsBase, 訂正金額, nMit, n金額訂正の種類, c直接工事費)

        clsBase = Nothing

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    'パラメ－タb(○)が実行する処理
    Private Sub GoExpCalc_金額訂正_Detail(ByRef cls As Object, ByRef 訂正金額 As Decimal, ByRef nMit As Integer, ByRef n金額訂正の種類 As Integer, ByRef c直接工事費 As Decimal)
        On Error Resume Next

        ' The instance gets this module's sum mode before its recalculation so that it reads the
        ' same data source.
        cls.SumFlg = meSumFlg

        '***** 各行の補正と価格の取得をユーザー設定した時の条件で行う *****
        '但し建築においては端数の調整は積上げと人件費以外の経費のみに行うので、各行の補正と単価を取り出す必要が無い
        Select Case geExp
            Case GEnumExpCalcMode.eKenchiku
                cls.GoExpCalc1(nMit)
            Case Else
                cls.GoExpCalc1()
        End Select

        ' The first mode fixes the price by searching an expense rate from the freshly loaded
        ' direct cost. The other two search a direct cost in ratio mode, and the direct cost found
        ' is returned through 訂正金額.
        Select Case n金額訂正の種類
            Case GEnumExpFixed_AdjustMode.eCorrect_AddKeihiProd   '積上→経費
                cls.Get_直接工事費の取得()
                GoExpCalc3(cls, 訂正金額, nMit)
            Case GEnumExpFixed_AdjustMode.eCorrect_HosyouProd     '積上金額の訂正
                訂正金額 = GoExpCalc2(cls, 訂正金額, nMit, c直接工事費, 0)
            Case GEnumExpFixed_AdjustMode.eCorrect_ALL            '経費・積上金額の訂正
                訂正金額 = GoExpCalc2(cls, 訂正金額, nMit, c直接工事費, 0)
        End Select


        If Err.Number <> 0 Then Err.Clear()

    End Sub
#End Region

#Region "グリッドの作成、表示"

#Region "表示・非表示と一般行・見出し行"
    '工種の見出し行の表示/非表示を設定する
    Public Sub SetGridHeadHideExplLine(ByVal lRow As Integer, ByVal bValue As Boolean)
        On Error Resume Next

        ' bValue True hides and False shows the GridHead0 row and both linked rows (lRow*2-1 and
        ' lRow*2) in GridHead1 and GridHead2, so the three grids stay aligned.
        With FormHead.GridHead0
            .Rows(lRow).Visible = Not bValue
        End With

        With FormHead.GridHead1
            .Rows(lRow * 2 - 1).Visible = Not bValue
            .Rows(lRow * 2 - 0).Visible = Not bValue
        End With

        With FormHead.GridHead2
            .Rows(lRow * 2 - 1).Visible = Not bValue
            .Rows(lRow * 2 - 0).Visible = Not bValue
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' 経費計算(その他) 経費・積上げの訂正 第２版
    ''' </summary>
    ''' <param name="cls">クラスのインスタンス</param>
    ''' <param name="c訂正金額">補正後の金額(訂正後の金額)</param>
    ''' <param name="nMit">内訳書番号</param>
    ''' <param name="c直接工事費"></param>
    ''' <param name="nType">1:直接金額を入れる 0:比率を決める</param>
    ''' <remarks></remarks>
    Public Function GoExpCalc2(ByRef cls As Object, ByRef c訂正金額 As Decimal, ByRef nMit As Integer, ByRef c直接工事費 As Decimal, ByRef nType As Integer) As Decimal
        On Error Resume Next

        Dim i As Integer
        Dim c比率 As Decimal
        Dim cTmp As Object
        Dim cCalc As Decimal
        Dim cArr(1) As Decimal
        Dim s直接工事費 As String

        cCalc = 0


        ' Searches for a direct cost whose recalculated construction price equals c訂正金額, fixing
        ' one decimal digit at a time from the highest. The return value is the last direct cost
        ' tried, which may only approach the target when no exact match exists. In mode 0 each
        ' trial also scales the stacked amounts, and in some modes the correction, by candidate /
        ' c直接工事費.
        Select Case geExp
            Case GEnumExpCalcMode.eDenryoku

            Case Else

                ' The stacked amounts are saved before the loop because each ratio-mode trial
                ' scales them again from the saved values.
                Call cls.GoExpCalc2_金額訂正の積上の一時保存(nMit)

        End Select

        '***** 補正費を一時的に積上の補正額へ格納します *****
        Select Case geExp
            Case GEnumExpCalcMode.eMinkan, GEnumExpCalcMode.eHousuidou, GEnumExpCalcMode.eHassuidou, GEnumExpCalcMode.eVigorousWater, GEnumExpCalcMode.eSuidou, GEnumExpCalcMode.eGesui, GEnumExpCalcMode.eDenryoku

            Case GEnumExpCalcMode.eKenchiku

            Case Else
                ' The correction amounts are saved only for modes outside this list.
                Call cls.GoExpCalc2_金額訂正の補正の一時保存(nMit)

        End Select

        ' cArr(0) holds the digits already fixed, with 0 meaning none; cArr(1) holds the price
        ' from the previous trial.
        cArr(0) = 0
        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        For i = (Len(ThatsNull(c訂正金額)) - 1) To 0 Step -1

            cArr(1) = 0
            cCalc = ThatsNullNum(10 ^ i, 0)

            ' The fixed prefix is put in front of 10^i, so each digit starts at 1. Example: a
            ' five-digit target starts with "0" & "10000" = 10000; with prefix 3 and i = 3 the
            ' first candidate is "3" & "1000" = 31000.
            cCalc = ThatsNullNum(cArr(0) & cCalc, 0)

            ' A zero base direct cost gives a ratio of 0 instead of dividing by zero.
            If c直接工事費 = 0 Then
                c比率 = 0
            Else
                c比率 = cCalc / c直接工事費
            End If

            '*-----------------------------------------------*
            '* 積上、補正、経費から訂正前の金額をセットする
            '*-----------------------------------------------*
            For j As Integer = 0 To 93
                ' At most 94 trials are made for one digit before the search moves to the next
                ' digit.
                Select Case nType

                    Case 0
                        '比率で行く。
                        Select Case geExp
                            Case GEnumExpCalcMode.eDenryoku
                            Case Else
                                Call cls.GoExpCalc2_金額訂正の積上を一定比率で落とす(nMit, c比率)
                        End Select

                End Select

                cls.直接工事費(nMit) = cCalc

                Select Case nType
                    Case 0
                        Select Case geExp
                            Case GEnumExpCalcMode.eMinkan, GEnumExpCalcMode.eHousuidou, GEnumExpCalcMode.eHassuidou, GEnumExpCalcMode.eVigorousWater, GEnumExpCalcMode.eSuidou, GEnumExpCalcMode.eGesui

                            Case GEnumExpCalcMode.eDenryoku

                            Case Else

                                cls.補正額(nMit) = c比率

                        End Select

                End Select

                '/////////粗利率を求める

                Call cls.Sum_Exp_Detail(nMit)
                ' The candidate in text form is what the digit edits below slice with Left, Mid
                ' and Right.
                s直接工事費 = cCalc

                cTmp = cls.工事価格(nMit)
                '/////////////

                If cTmp < c訂正金額 Then
                    ' When the price is below the target and either the previous trial overshot or
                    ' the current digit is already 9, the digits up to the current one are fixed
                    ' as the new prefix.
                    If cArr(1) > c訂正金額 Or Mid(s直接工事費, Len(s直接工事費) - i, 1) = 9 Then
                        '小さい値が出てきたら、前の親の値を使う
                        '小さい親の子供が9の場合も親を使う
                        cArr(0) = ThatsNullNum(Left(s直接工事費, Len(s直接工事費) - i), 0)
                        Exit For
                    Else
                        ' Otherwise the current digit is raised by one and the rest kept. Example:
                        ' "10000" with i = 4 becomes "" & 2 & "0000" = 20000.
                        cCalc = ThatsNullNum(Left(s直接工事費, Len(s直接工事費) - (i + 1)) _
                                & (Mid(s直接工事費, Len(s直接工事費) - i, 1) + 1) _
                                & Right(s直接工事費, i), 0)
                        If c直接工事費 = 0 Then
                            c比率 = 0
                        Else
                            c比率 = cCalc / c直接工事費
                        End If
                    End If

                Else
                    If cTmp = c訂正金額 Then
                        '一緒の値 Or 0 の時

                        Exit For

                    Else
                        '大きい数が出てきた場合、0の時
                        If (cArr(0) = 0 And Left(s直接工事費, Len(s直接工事費) - i) = 1) _
                                Or (Mid(s直接工事費, Len(s直接工事費) - i, 1) = 0) Then '1で終わる
                            ' When the price is above the target and the current digit is 0, or
                            ' this is the first digit and it is 1, the prefix is fixed one below
                            ' the current digit. Example: "31000" with i = 3 fixes 31 - 1 = 30.
                            cArr(0) = ThatsNullNum(Left(s直接工事費, Len(s直接工事費) - (i + 1)) _
                                    & Mid(s直接工事費, Len(s直接工事費) - i, 1), 0) - 1
                            Exit For
                        Else
                            ' Otherwise the current digit is lowered by one. Example: "32000" with
                            ' i = 3 becomes "3" & 1 & "000" = 31000.
                            cCalc = ThatsNullNum(Left(s直接工事費, Len(s直接工事費) - (i + 1)) _
                                    & (Mid(s直接工事費, Len(s直接工事費) - i, 1) - 1) _
                                    & Right(s直接工事費, i), 0)
                            If c直接工事費 = 0 Then
                                c比率 = 0
                            Else
                                c比率 = cCalc / c直接工事費
                            End If
                        End If

                        '/////ここまで

                    End If
                End If

                ' This price is kept as the previous result, and the overshoot test compares
                ' against it on the next trial.
                cArr(1) = cls.工事価格(nMit)
            Next

            ' An exact match at any digit ends the whole search without trying lower digits.
            If c訂正金額 = cls.工事価格(nMit) Then

                Exit For
            End If

        Next

        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        GoExpCalc2 = cCalc

        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' 経費計算(その他) 積上・経費の訂正 第3版
    ''' </summary>
    ''' <param name="cls">クラスのインスタンス</param>
    ''' <param name="c訂正金額">補正後の金額(訂正後の金額)</param>
    ''' <param name="nMit">内訳書番号</param>
    ''' <remarks></remarks>
    Public Function GoExpCalc3(ByRef cls As Object, ByRef c訂正金額 As Decimal, ByRef nMit As Integer) As Boolean
        On Error Resume Next

        Dim i As Integer, j As Integer, k As Integer
        Dim cKei As Decimal
        Dim cArr(1) As Decimal

        ' Returns True only when one of the two failure messages below has been shown; otherwise
        ' it returns False after saving the new rates.
        GoExpCalc3 = False
        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        '合計金額の計算(仮保存)
        Call cls.Sum_Exp_Detail(nMit)

        '経費率を一旦保存
        Call cls.GoExpCalc3_経費率の一時保存(nMit)

        '強制的に上の桁からすり合わせ
        For i = 3 To -3 Step -1
            '経費率の端数を調整する

            cArr(0) = ThatsNullNum(10 ^ i, 0)
            ' Phase one passes 1000, 100, … 0.001 in turn to the rate-lowering method and stops at
            ' the first value whose price is at or below the target. That value sets the starting
            ' digit for phase two.
            Call cls.GoExpCalc3_経費率を一定比率で落とす(nMit, cArr(0))

            '合計金額を求める
            Call cls.Sum_Exp_Detail(nMit)

            ' At the 1000 step a price below the target stops the loop at i = 3, which is reported
            ' below as a failure.
            If i = 3 Then
                '計算された金額が訂正前の金額より小さい場合にはループを脱する
                If cls.工事価格(nMit) < c訂正金額 Then Exit For

            End If

            '計算された金額が訂正前の金額以下ならループを脱する
            If cls.工事価格(nMit) <= c訂正金額 Then Exit For
        Next

        ' If no step stopped the loop, the For variable has moved past -3 to -4 and is reported as
        ' too small. Stopping on the first step (i = 3) is reported as too large.
        Select Case i
            Case -4

                MsgBox("金額の訂正に失敗しました。金額が小さすぎます。" & vbCrLf & vbCrLf & "もう一度金額を確認してください。", MsgBoxStyle.Exclamation, "確認メッセージ")
                GoExpCalc3 = True
                Exit Function

            Case 3
                MsgBox("金額の訂正に失敗しました。金額が大きすぎます。" & vbCrLf & vbCrLf & "もう一度金額を確認してください。", MsgBoxStyle.Exclamation, "確認メッセージ")
                GoExpCalc3 = True
                Exit Function

        End Select

        '桁ごとに率を積み上げる
        j = i
        ' Phase two builds the value digit by digit from the starting digit down to the fourth
        ' decimal place. For each digit it tries 9 down to 0 and keeps the first digit whose price
        ' falls below the target.
        For i = j To -4 Step -1

            For k = 9 To 0 Step -1

                ' Each candidate is k times the place value of the current digit. Example: at i =
                ' 1 the candidates are 90, 80, … 0.
                Select Case i
                    Case -4
                        cArr(0) = ThatsNullNum(0.0001 * k, 0)
                    Case -3
                        cArr(0) = ThatsNullNum(0.001 * k, 0)
                    Case -2
                        cArr(0) = ThatsNullNum(0.01 * k, 0)
                    Case -1
                        cArr(0) = ThatsNullNum(0.1 * k, 0)
                    Case 0
                        cArr(0) = ThatsNullNum(1 * k, 0)
                    Case 1
                        cArr(0) = ThatsNullNum(10 * k, 0)
                    Case 2
                        cArr(0) = ThatsNullNum(100 * k, 0)
                    Case 3
                        cArr(0) = ThatsNullNum(1000 * k, 0)
                End Select

                ' The first digit is tried alone; later digits are added to the accepted total
                ' cKei. Example: with cKei = 30 at i = 0, the trials are 39, 38, … 30.
                Select Case i
                    Case j
                        cArr(1) = cArr(0)
                    Case Else
                        cArr(1) = cKei + cArr(0)

                End Select

                Call cls.GoExpCalc3_経費率を一定比率で落とす(nMit, cArr(1))

                '積上額を求める
                Call cls.Sum_Exp_Detail(nMit)

                ' A price below the target accepts this digit, and an exact match stops with cKei
                ' unchanged. If every k overshoots, the 0 for this place is added.
                Select Case cls.工事価格(nMit)
                    Case Is < c訂正金額
                        '求められた数が訂正金額より小さい場合、この桁の値を採用する
                        cKei = cKei + cArr(0)
                        Exit For

                    Case Is = c訂正金額
                        '完全一致

                        Exit For

                    Case Else

                        'この桁の最後なら
                        If k = 0 Then
                            cKei = cKei + cArr(0)

                        End If
                End Select
            Next

            ' Once a trial reaches or passes the target, no lower digit is tried.
            If cls.工事価格(nMit) >= c訂正金額 Then
                '訂正率が取れた場合にはfor文を抜ける
                Exit For

            End If

        Next

        ' The rate left in effect after the last trial is the one saved.
        cls.Save_ExpData()

        If Err.Number <> 0 Then Err.Clear()

    End Function
#End Region

#Region "内訳書を更新する"
#Region "工種内訳書の保存"
    ''' <summary>
    ''' Rebuilds the saved breakdown for HeadNo from the grids. It first deletes that breakdown's
    ''' records, then adds one record per GridHead0 row from just below the "-1" heading row up to
    ''' the row before the cursor. The fields match what ExpWordDisp reads back.
    ''' </summary>
    Public Sub gSave_工種内訳書(ByRef HeadNo As Integer)
        On Error Resume Next

        Dim j As Integer, lNewCode As Integer, lLineNo As Integer
        Dim nMinIndex As Integer

        '【見出し管理テーブル】に同じ内訳書番号があれば消去
        Call gclsDataHead.DeleteHeadNo(HeadNo, -999999)

        '削除した所から印刷内訳書の経費を挿入するためにまず初めに経費内訳書名がないか調べる
        With FormHead.GridHead0
            nMinIndex = -1
            ' FindRow returns -1 when no cell in column 2 fully matches "-1"; saving then starts
            ' at the first non-fixed row.
            nMinIndex = .FindRow(CStr(-1), 0, 2, True, True, False)

            If nMinIndex = -1 Then

                nMinIndex = .Rows.Fixed
            Else
                nMinIndex = nMinIndex + 1

            End If
        End With

        ' Rows whose ReCode lies in 1100–1998, 2100–2998 or 3100–3998 keep their grid code; all
        ' others are renumbered from 50003. Example: ReCodes 1000, 1150 and 2000 in that order get
        ' 50003, their own code, and 50004.
        lNewCode = 50003

        For lLineNo = nMinIndex To gSetPos(1) - 1 Step 1
            Call gclsDataHead.Add()

            gclsDataHead.HeadNo = HeadNo   '内訳書番号
            ' The record ID is the grid row index, so the saved order follows the grid order.
            gclsDataHead.ID = lLineNo      '識別番号

            With FormHead.GridHead0
                gclsDataHead.表示 = .Rows(lLineNo).Visible

                Select Case ThatsNullNum(.Item(lLineNo, 2), 0)
                    Case 1100 To 1998, 2100 To 2998, 3100 To 3998

                        gclsDataHead.Code = ThatsNull(.Item(lLineNo, 1))
                    Case Else

                        gclsDataHead.Code = ThatsNull(lNewCode)
                        lNewCode = lNewCode + 1   '次の行の為
                End Select

                gclsDataHead.ReCode = ThatsNull(.Item(lLineNo, 2))
                gclsDataHead.NowCode = ThatsNull(.Item(lLineNo, 3))
                ' The column 2 cell's UserData, set by ExpWordDisp, is saved as NewReCode.
                gclsDataHead.NewReCode = GetGridCellUserData(FormHead.GridHead0, lLineNo, 2)
                gclsDataHead.Level0 = ThatsNull(.Item(lLineNo, 4))
                gclsDataHead.Level1 = ThatsNull(.Item(lLineNo, 5))
                gclsDataHead.Level2 = ThatsNull(.Item(lLineNo, 6))
                gclsDataHead.Level3 = ThatsNull(.Item(lLineNo, 7))
                gclsDataHead.hName = ThatsNull(.Item(lLineNo, 8))
                gclsDataHead.hStand = ThatsNull(.Item(lLineNo, 9))
                gclsDataHead.hUnit = ThatsNull(.Item(lLineNo, 10))

            End With

            With FormHead.GridHead1
                '表①②を保存する
                For j = 0 To 3      '０：施工数量、１～３計画数量１～３
                    ' Field names are numbered 1 to 4 for quantity sets 0 to 3; the first
                    ' GridHead1 row gives the plain, F and S values and the second row the Z, K,
                    ' UK and UG values.
                    gclsDataHead.SetData("Quantity" & (j + 1), .Item(lLineNo * 2 - 1, GetColHead1(GEnumColHead1Index.eQuant1, j)))  '数量
                    gclsDataHead.SetData("Price" & (j + 1), .Item(lLineNo * 2 - 1, GetColHead1(GEnumColHead1Index.ePrice1, j)))
                    gclsDataHead.SetData("Total" & (j + 1), .Item(lLineNo * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, j)))	 '金額
                    gclsDataHead.SetData("FPrice" & (j + 1), .Item(lLineNo * 2 - 1, GetColHead1(GEnumColHead1Index.eFPrice1, j)))
                    gclsDataHead.SetData("FTotal" & (j + 1), .Item(lLineNo * 2 - 1, GetColHead1(GEnumColHead1Index.eFTotal1, j)))
                    gclsDataHead.SetData("SPrice" & (j + 1), .Item(lLineNo * 2 - 1, GetColHead1(GEnumColHead1Index.eSPrice1, j)))
                    gclsDataHead.SetData("STotal" & (j + 1), .Item(lLineNo * 2 - 1, GetColHead1(GEnumColHead1Index.eSTotal1, j)))
                    gclsDataHead.SetData("ZPrice" & (j + 1), .Item(lLineNo * 2 - 0, GetColHead1(GEnumColHead1Index.ePrice1, j)))
                    gclsDataHead.SetData("ZTotal" & (j + 1), .Item(lLineNo * 2 - 0, GetColHead1(GEnumColHead1Index.eTotal1, j)))
                    gclsDataHead.SetData("KPrice" & (j + 1), .Item(lLineNo * 2 - 0, GetColHead1(GEnumColHead1Index.eFPrice1, j)))
                    gclsDataHead.SetData("KTotal" & (j + 1), .Item(lLineNo * 2 - 0, GetColHead1(GEnumColHead1Index.eFTotal1, j)))
                    gclsDataHead.SetData("UKPrice" & (j + 1), .Item(lLineNo * 2 - 0, GetColHead1(GEnumColHead1Index.eUKPrice1, j)))
                    gclsDataHead.SetData("UGPrice" & (j + 1), .Item(lLineNo * 2 - 0, GetColHead1(GEnumColHead1Index.eUGPrice1, j)))
                Next
            End With

            With FormHead.GridHead2
                ' Only the first GridHead2 row of each item is saved, the same row ExpWordDisp
                ' fills.
                gclsDataHead.Outline1 = ThatsNull(.Item(lLineNo * 2 - 1, 3))
                gclsDataHead.Outline2 = ThatsNull(.Item(lLineNo * 2 - 1, 4))
                gclsDataHead.Outline3 = ThatsNull(.Item(lLineNo * 2 - 1, 5))
                gclsDataHead.Outline4 = ThatsNull(.Item(lLineNo * 2 - 1, 6))
                gclsDataHead.Outline5 = ThatsNull(.Item(lLineNo * 2 - 1, 7))
                gclsDataHead.Outline6 = ThatsNull(.Item(lLineNo * 2 - 1, 8))
                gclsDataHead.Outline7 = ThatsNull(.Item(lLineNo * 2 - 1, 9))
                gclsDataHead.Outline8 = ThatsNull(.Item(lLineNo * 2 - 1, 10))
                gclsDataHead.hStand1 = ThatsNull(.Item(lLineNo * 2 - 1, 11))
                gclsDataHead.hStand2 = ThatsNull(.Item(lLineNo * 2 - 1, 12))
                gclsDataHead.UserCode = ThatsNull(.Item(lLineNo * 2 - 1, 13))
                gclsDataHead.Reference = ThatsNull(.Item(lLineNo * 2 - 1, 14))
                gclsDataHead.Makeday = ThatsNull(.Item(lLineNo * 2 - 1, 15))

            End With
        Next

        If Err.Number <> 0 Then Err.Clear()

    End Sub
#End Region

#Region "経費内訳書"
    '経費内訳書を完全に削除する

    Public Sub Del_内訳書の経費()
        On Error Resume Next

    End Sub

    Public Sub SetGridKousyuExpenssDetail()
        On Error Resume Next

    End Sub
#End Region

#Region "内訳書"
    '************************************************************
    '	関数名	    ：ExpWriteKousyuTax()
    '	機能	      ：消費税の表示及び税込価格の計算
    '				  ：消費税の計算
    '	返り値	    ：None
    '************************************************************
    Friend Sub ExpWriteKousyuTax(ByVal bVisible As Boolean, ByRef 工事価格() As Decimal, ByRef 工事費() As Decimal, ByRef 消費税() As Decimal)
        On Error Resume Next

        Dim lRow As Integer, i As Integer
        Dim lRow1 As Integer

        ' bVisible False hides the tax rows and works only in eMit mode. bVisible True shows the
        ' tax rows and fills them on whichever grid meSumFlg selects. In both branches the cover
        ' prices are set at the end in eMit mode.
        If bVisible = False Then

            geOpt = GEnumOptMain.eKousyu

            If meSumFlg = GEnumExpSumFlg.eMit Then

                '非表示にする（4001～5000）
                If meSumFlg = GEnumExpSumFlg.eMit Then
                    lRow1 = GetExpCalcGridBeginRow()
                    ' Rows with ReCode 4001 to 5000 are hidden, and the cursor moves past each
                    ' one; the scan stops after the 5000 row.
                    For lRow = lRow1 To GetExpCalcGridEndRow()
                        '行ごとのコード呼び出し
                        Select Case ThatsNullNum(GetExpCalcGridReCode(lRow), 0)
                            Case 4001 To 5000
                                SetGridHeadHideExplLine(lRow, True)
                                gSetPos(1) = lRow + 1
                                If GetExpCalcGridReCode(lRow) = 5000 Then
                                    Exit For
                                End If
                        End Select
                    Next
                End If

                geOpt = GEnumOptMain.eHead

                ' The "表紙/税込表示" setting is compared after UCase, so any letter case of "true"
                ' enables tax. Otherwise 工事費 equals 工事価格 and the 消費税 array is left as passed in.
                Select Case UCase(ThatsNull(GetLocalSettingStr("表紙", "税込表示", False)))
                    Case "TRUE"  '税込表示の場合は消費税を計算する
                        For i = 0 To 3
                            消費税(i) = CalcSyouhizei(工事価格(i), False)
                            Call SetCoverPrice(1, 消費税(i), i)
                            工事費(i) = 工事価格(i) + 消費税(i)
                        Next
                    Case Else
                        '消費税0として表示する
                        For i = 0 To 3
                            Call SetCoverPrice(1, 0, i)
                            工事費(i) = 工事価格(i)
                        Next
                End Select

                '普通徴収の消費税を書込み
                For lRow = 0 To FormHead.GridHead0.Rows.Count - 1
                    ' Even while hidden, the 4001 row gets the tax amount and the 5000 row the
                    ' price plus tax, so both hold values if they are shown later.
                    If ThatsNull(FormHead.GridHead0(lRow, 2)) = "4001" Then
                        '普通徴収
                        For i = 0 To 3
                            FormHead.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)) = CalcSyouhizei(工事価格(i), False)
                        Next
                    End If
                Next

                '５０００番台についての処理
                For lRow = 0 To FormHead.GridHead0.Rows.Count - 1
                    If ThatsNull(FormHead.GridHead0(lRow, 2)) = "5000" Then
                        '預かり金
                        For i = 0 To 3
                            FormHead.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)) = CalcSyouhizei(工事価格(i), True)
                        Next
                    End If
                Next

            End If

        Else

            ' Rows are taken in grid order, and only ReCodes 4001 and 5000 are handled.
            For lRow = GetExpCalcGridBeginRow() To GetExpCalcGridEndRow()
                '行ごとに表①②を分ける
                Select Case ThatsNullNum(GetExpCalcGridReCode(lRow), 0)
                    Case 4001 '普通徴収
                        If meSumFlg = GEnumExpSumFlg.eMit Then
                            Call SetGridHeadHideExplLine(lRow, False)
                        End If
                        ' The tax for each set is computed from 工事価格 and written to the total and
                        ' stacked total on FormHead, or to the Total and Ritu columns on the
                        ' reference grid.
                        For i = 0 To 3
                            消費税(i) = CalcSyouhizei(工事価格(i), False)
                            If meSumFlg = GEnumExpSumFlg.eMit Then


                                FormHead.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)) = 消費税(i)
                                FormHead.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUTotal1, i)) = FormHead.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i))
                                FormHead.GridHead2(lRow * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, i)) = GetSyouhizeiOutlineText(工事価格(i))
                                Call SetCoverPrice(1, 消費税(i), i)
                            Else

                                ' The reference grid columns are named with the set index itself
                                ' ("Total0" to "Total3"), unlike the 1-based field names of the
                                ' head records.
                                dlgExpRateTemp.gridWord(lRow, "Total" & i) = 消費税(i)
                                dlgExpRateTemp.gridWord(lRow, "Ritu" & i) = FormatNumericDecimal(gcSyouhizei, "0.00")                  '消費税率

                            End If
                        Next
                    ' The 5000 row adds the 消費税 values set by the 4001 branch, so a 4001 row must
                    ' come first in the grid; otherwise the caller's 消費税 values are used.
                    Case 5000 '預かり金
                        If meSumFlg = GEnumExpSumFlg.eMit Then
                            Call SetGridHeadHideExplLine(lRow, False)
                        End If
                        For i = 0 To 3
                            工事費(i) = 工事価格(i) + 消費税(i)
                            If meSumFlg = GEnumExpSumFlg.eMit Then

                                FormHead.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i)) = 工事費(i)
                                FormHead.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eUUTotal1, i)) = FormHead.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, i))
                            Else

                                dlgExpRateTemp.gridWord(lRow, "Total" & i) = 工事費(i)

                            End If
                        Next
                        If meSumFlg = GEnumExpSumFlg.eMit Then
                            gSetPos(1) = lRow + 1
                        End If
                End Select
            Next
        End If

        ' In eMit mode the cover gets the final 工事費 for each set, whichever branch ran.
        If meSumFlg = GEnumExpSumFlg.eMit Then
            '表紙
            For i = 0 To 3
                Call SetCoverPrice(0, 工事費(i), i)
            Next
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

#Region "消費税"
    Private Sub Delete_Net()
        On Error Resume Next

        Dim drOutArray() As DataRow
        Dim i As Integer

        ' Only in eMit mode and outside the eMinkan mode, the iData of the selected Cover rows is
        ' cleared. Select returns an empty array when no row matches, so the loop then does
        ' nothing.
        If meSumFlg = GEnumExpSumFlg.eMit Then

            If geExp <> GEnumExpCalcMode.eMinkan Then

                '網掛け部分を元に戻す
                drOutArray = gdsWork.Tables("Cover").Select("(ID>=17 And ID<=24) OR (ID=52) OR (ID=55) OR (ID=58) OR (ID=61)")

                For i = 0 To drOutArray.Length - 1
                    drOutArray(i).Item("iData") = ""
                Next i

            End If

        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Public Function SetCoverPrice(ByRef nKind As Integer, ByRef cPrice As Decimal, ByRef nMit As Integer) As String
        On Error Resume Next

        '何もしない
        Return ""

    End Function

    Public Sub ResetCoverPrice(ByRef nMit As Integer)
        On Error Resume Next

    End Sub

    Public Function CalcSyouhizei(ByVal cTargetPrice As Decimal, ByVal bPlusTargetPrice As Boolean) As Decimal
        On Error Resume Next

        Dim cWork As Decimal

        ' gnSyouhizeiRound 1 rounds, 2 rounds up and any other value rounds down, to whole units.
        ' Example: 12345 at a rate of 10 gives 1234.5 before rounding.
        Select Case gnSyouhizeiRound
            Case 1
                cWork = GW_Round(cTargetPrice * (gcSyouhizei / 100), 0)          '消費税
            Case 2
                cWork = RoundUp(cTargetPrice * (gcSyouhizei / 100), 0)          '消費税
            Case Else
                cWork = GW_RoundDown(cTargetPrice * (gcSyouhizei / 100), 0)          '消費税
        End Select

        ' With bPlusTargetPrice True the result is price plus tax rather than tax alone, as used
        ' for the 5000 row.
        If bPlusTargetPrice = True Then            'cTargetPrice＝工事費である。
            cWork = cWork + cTargetPrice
        End If

        CalcSyouhizei = cWork

        If Err.Number <> 0 Then Err.Clear()

    End Function

    Public Function CalcSyouhizeiRemove(ByVal cTargetPrice As Decimal) As Decimal
        On Error Resume Next

        ' Splits a tax-inclusive amount and returns the net amount, not the tax. Example: 11000 at
        ' a rate of 10 gives 11000 - 11000/1.1 = 1000 as tax and 10000 as net.
        Dim cWork As Decimal = cTargetPrice - (cTargetPrice / ((gcSyouhizei / 100) + 1))
        Dim cWork2 As Decimal
        Dim cWork3 As Decimal

        '******************************************************
        '端数を丸める
        Select Case gnSyouhizeiRound
            Case 1
                cWork = GW_Round(cWork, 0)          '消費税
            Case 2
                cWork = RoundUp(cWork, 0)          '消費税
            Case Else
                cWork = GW_RoundDown(cWork, 0)          '消費税
        End Select
        '******************************************************

        '消費税が本体金額以上にならないように調整する -- ここから ---
        cWork2 = cTargetPrice - cWork
        cWork3 = CalcSyouhizei(cWork2, True)
        ' The net is checked by adding tax back onto it. If that exceeds the input, the net is
        ' lowered by one; for 11000 the check gives 11000, so 10000 is kept.
        If cWork3 > cTargetPrice Then
            cWork2 = cWork2 - 1
        End If
        CalcSyouhizeiRemove = cWork2
        '消費税が本体金額以上にならないように調整する --- ここまで ---

        If Err.Number <> 0 Then Err.Clear()

    End Function

#End Region

#End Region

#Region "合計時に金額の集計"
    '*==============================================================
    '* 関 数 名: CalcTotalKikiAndProv
    '* 機能      : 百分率中含む機器分
    '* 返り値    : なし
    '*==============================================================
    Public Sub CalcTotalKikiAndProv(ByRef cTotal As Decimal())
        On Error Resume Next

        Dim cTotalHead(3) As Decimal
        Dim cTotalKHead(3) As Decimal
        Dim i As Integer
        Dim iCount As Integer
        Dim sCodes() As String

        ' sCodes grows by one for each matching code. It is passed on only when iCount > 0, so the
        ' single empty slot from ReDim sCodes(0) is never used.
        iCount = 0
        ReDim sCodes(0)

        '***** 機器について *****
        Call gclsDataUsedCris.RemainPos()
        Call gclsDataUsedCris.MoveFirst()
        Do Until gclsDataUsedCris.EOF()
            ' Only codes flagged both as provided and as equipment are collected; RemainPos and
            ' ResumePos put back the caller's position in gclsDataUsedCris.
            If gclsDataUsedCris.CheckProvide = True And gclsDataUsedCris.CheckKiki = True Then
                iCount = iCount + 1
                ReDim Preserve sCodes(iCount - 1)
                sCodes(iCount - 1) = gclsDataUsedCris.Code
            End If
            Call gclsDataUsedCris.MoveNext()
        Loop

        Call gclsDataUsedCris.ResumePos()

        ' The four set totals from CalcTotalPriceOneCri, read from SUsedPrice, are added to the
        ' caller's cTotal rather than replacing it.
        If iCount > 0 Then
            Call CalcTotalPriceOneCri(sCodes, cTotalHead, cTotalKHead, "SUsedPrice")
            For i = 0 To 3
                cTotal(i) = cTotal(i) + cTotalHead(i)
            Next
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '*==============================================================
    '* 関 数 名: CalcTotalKeihiHoseiGenka
    '* 機能      : 単価作成用
    '* 返り値    : なし
    '*==============================================================
    Public Sub CalcTotalKeihiHoseiGenka(ByRef cTotal As Decimal())
        On Error Resume Next

        Dim cTotalHead(3) As Decimal
        Dim cTotalKHead(3) As Decimal
        Dim i As Integer
        Dim sCodes() As String
        Dim iCount As Integer

        iCount = 0
        ReDim sCodes(0)

        '***** 原価だけ *****
        Call gclsDataUsedCris.MoveFirst()
        ' Collects codes flagged as cost only. This scan starts with MoveFirst and leaves
        ' gclsDataUsedCris at its end.
        Do Until gclsDataUsedCris.EOF()
            If gclsDataUsedCris.CheckGenka() = True Then
                iCount = iCount + 1
                ReDim Preserve sCodes(iCount - 1)
                sCodes(iCount - 1) = gclsDataUsedCris.Code
            End If
            Call gclsDataUsedCris.MoveNext()
        Loop

        If iCount > 0 Then
            Call CalcTotalPriceOneCri(sCodes, cTotalHead, cTotalKHead, "UsedPrice")
            For i = 0 To 3
                cTotal(i) = cTotal(i) + cTotalHead(i)
            Next
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '*==============================================================
    '* 関 数 名: CalcTotalKeihiHoseiGijyutu
    '* 機能      :補正された工事費として技術者経費を登録する
    '*           : 経費計算の時使っているみたい
    '* 返り値    : なし
    '*==============================================================
    Public Sub CalcTotalKeihiHoseiGijyutu(ByRef cTotal As Decimal(), ByRef cTotalKHead As Decimal())
        On Error Resume Next

        Dim cTotalHead(3) As Decimal
        Dim cTotalKHead2(3) As Decimal
        Dim i As Integer
        Dim sCodes() As String
        Dim iCount As Integer

        iCount = 0
        ReDim sCodes(0)

        '***** 技術者経費だけ *****
        Call gclsDataUsedCris.MoveFirst()
        Do Until gclsDataUsedCris.EOF()
            ' Collects codes flagged as engineer; besides cTotal, the second array returned by
            ' CalcTotalPriceOneCri is added into the caller's cTotalKHead.
            If gclsDataUsedCris.CheckGijyutu() = True Then
                iCount = iCount + 1
                ReDim Preserve sCodes(iCount - 1)
                sCodes(iCount - 1) = gclsDataUsedCris.Code
            End If
            Call gclsDataUsedCris.MoveNext()
        Loop

        If iCount > 0 Then
            Call CalcTotalPriceOneCri(sCodes, cTotalHead, cTotalKHead2, "UsedPrice")
            For i = 0 To 3
                cTotal(i) = cTotal(i) + cTotalHead(i)
                cTotalKHead(i) = cTotalKHead(i) + cTotalKHead2(i)
            Next
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    '*==============================================================
    '* 関 数 名: CalcTotalKeihiHoseiScrap
    '* 機能      : スクラップ技術者分
    '* 返り値    : なし
    '*==============================================================
    Public Sub CalcTotalKeihiHoseiScrap(ByRef cTotal As Decimal(), ByRef cTotalKHead As Decimal())
        On Error Resume Next

        Dim cTotalHead(3) As Decimal
        Dim cTotalKHead2(3) As Decimal
        Dim i As Integer
        Dim iCount As Integer
        Dim sCodes() As String

        iCount = 0
        ReDim sCodes(0)

        '***** 解体だけ *****
        Call gclsDataUsedCris.MoveFirst()
        Do Until gclsDataUsedCris.EOF()
            ' The same collection for codes flagged as scrap, also adding into both caller arrays.
            If gclsDataUsedCris.CheckScrap() = True Then
                iCount = iCount + 1
                ReDim Preserve sCodes(iCount - 1)
                sCodes(iCount - 1) = gclsDataUsedCris.Code
            End If
            Call gclsDataUsedCris.MoveNext()
        Loop

        If iCount > 0 Then		 ' "UsedPrice"は一般引用金額という意味
            Call CalcTotalPriceOneCri(sCodes, cTotalHead, cTotalKHead2, "UsedPrice")
            For i = 0 To 3
                cTotal(i) = cTotal(i) + cTotalHead(i)
                cTotalKHead(i) = cTotalKHead(i) + cTotalKHead2(i)
            Next
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub


    '*==============================================================
    '* 関 数 名: CalcTotalKeihiHoseiKanzai
    '* 機能      :管財分
    '* 返り値    : なし
    '*==============================================================
    Public Sub CalcTotalKeihiHoseiKanzai(ByRef cTotal As Decimal())
        On Error Resume Next

        Dim cTotalHead(3) As Decimal
        Dim cTotalKHead(3) As Decimal
        Dim i As Integer
        Dim iCount As Integer
        Dim sCodes() As String

        iCount = 0
        ReDim sCodes(0)

        '***** 管財だけ********
        Call gclsDataUsedCris.MoveFirst()
        Do Until gclsDataUsedCris.EOF()
            If gclsDataUsedCris.CheckKanzai() = True Then
                iCount = iCount + 1
                ReDim Preserve sCodes(iCount - 1)
                sCodes(iCount - 1) = gclsDataUsedCris.Code
            End If
            Call gclsDataUsedCris.MoveNext()
        Loop

        ' Totals from both UsedPrice and SUsedPrice are added for the same codes, reusing one
        ' cTotalHead buffer for the two calls.
        If iCount > 0 Then
            Call CalcTotalPriceOneCri(sCodes, cTotalHead, cTotalKHead, "UsedPrice")
            For i = 0 To 3
                cTotal(i) = cTotal(i) + cTotalHead(i)
            Next

            Call CalcTotalPriceOneCri(sCodes, cTotalHead, cTotalKHead, "SUsedPrice")
            For i = 0 To 3
                cTotal(i) = cTotal(i) + cTotalHead(i)
            Next
        End If

        ' Each total is then halved and truncated with Int. This runs even when no code matched,
        ' so it also halves whatever cTotal held on entry. Example: 300 + 500 = 800 becomes 400,
        ' and 801 becomes 400.
        For i = 0 To 3
            cTotal(i) = Int(cTotal(i) / 2)
        Next

        If Err.Number <> 0 Then Err.Clear()

    End Sub
#End Region

    '*==============================================================
    '* 関 数 名: CalcTotalPriceOneCri
    '* 機能      :  百分率中含む機器分
    '* 説明      :  スクラップ技術者　百分率ｋ
    '*==============================================================
    Private Sub CalcTotalPriceOneCri(ByVal sCodes() As String, ByVal cTotalHead() As Decimal, ByVal cTotalKHead() As Decimal, ByVal sPriceFieldName As String)
        On Error Resume Next

    End Sub

    Private Sub CalcTotalPriceOneCriValCalc(ByRef tConstVal() As mtConstEst)
        On Error Resume Next

    End Sub

    Private Sub CalcTotalPriceOneCriHead(ByRef cTotal() As Decimal, ByRef tConstVal() As mtConstEst)
        On Error Resume Next

    End Sub

    Private Sub CalcTotalPriceOneCriKHead(cTotal() As Decimal, ByRef tConstVal() As mtConstEst)
        On Error Resume Next

        Dim sParentCode As String
        Dim cw As Decimal
        Dim i As Integer, nLen As Integer, lRow As Integer, j As Integer

        ' For each constant record, adds quantity times the record's cTotal to every grid row that
        ' holds its parent code.
        For j = 0 To UBound(tConstVal)
            sParentCode = tConstVal(j).sParentCode
            ' A parent code of 16 or more characters is searched in column 3, an empty one is
            ' skipped, and any other length is searched in column 1.
            Select Case Len(sParentCode)
                Case Is >= 16      '管財直接
                    nLen = 3
                Case 0        '自動最上プログラム
                    nLen = -1
                Case Else '一般直接
                    nLen = 1
            End Select

            If nLen > -1 Then
                With FormHead.GridHead0
                    ' Searches are case-sensitive, match the full cell and do not wrap. Each
                    ' search starts one row after the last hit, so the loop ends when FindRow
                    ' returns -1.
                    lRow = .FindRow(sParentCode, 0, nLen, True, True, False)
                    Do While lRow > -1
                        For i = 0 To 3
                            cw = ThatsNullNum(RoundQuantity(ThatsNull(FormHead.GridHead1(lRow * 2 - 1, GetColHead1(GEnumColHead1Index.eQuant1, i)))), 0)
                            ' The quantity is rounded with RoundQuantity, multiplied, and
                            ' truncated with Int for each set. Example: quantity 2.5 times 101
                            ' gives 252.5, which adds 252.
                            cTotal(i) = cTotal(i) + Int(cw * tConstVal(j).cTotal(i))
                        Next
                        lRow = .FindRow(sParentCode, lRow + 1, nLen, True, True, False)
                    Loop
                End With
            End If
        Next

        If Err.Number <> 0 Then Err.Clear()

    End Sub
#End Region

#Region "未統合"

#Region "経費率の保存無視版"

    '*==============================================================
    '* 関 数 名: SaveWorkDbExpHoseiPrice
    '* 機能      : DBへの保存
    '* 返り値    : なし
    '*==============================================================
    Public Sub SaveWorkDbExpHoseiPrice(ByVal lMdl As Integer, ByVal lSml As Integer, ByVal cTotalHosei() As Decimal)
        On Error Resume Next

        Dim i As Integer

        ' Writes the four set amounts into the expense records keyed by Mdl, Sml and set number,
        ' with -1 as the first key. A missing record is added with both Result and Total set.
        For i = 0 To 3
            '	経費用クラスオブジェクトから呼び出している。
            If gclsDataExp.FindFirst(-1, lMdl, lSml, i, 0) = False Then
                gclsDataExp.Add(-1, lMdl, lSml, i)  '	発見しない場合は新規追加
                gclsDataExp.Result = cTotalHosei(i)
                gclsDataExp.Total = cTotalHosei(i)
            Else
                ' An existing record always gets the new Total, but Result is overwritten only
                ' when its Move value is 0.
                If gclsDataExp.Move = 0 Then '動か無い場合は、結果・合計共に、cTotalHoseiの額
                    gclsDataExp.Result = cTotalHosei(i)
                End If
                gclsDataExp.Total = cTotalHosei(i)
            End If
        Next

        If Err.Number <> 0 Then Err.Clear()


    End Sub

    Public Sub SaveWorkDbExpHoseiAPrice(ByVal clsDataExp As ClassDataExp, ByVal lMdl As Integer, ByVal lSml As Integer, ByVal nMit As Integer, ByVal cATotalHosei As Decimal)
        On Error Resume Next

        ' The same add-or-update rule as SaveWorkDbExpHoseiPrice, for one set nMit and on the data
        ' object passed in.
        If clsDataExp.FindFirst(-1, lMdl, lSml, nMit, 0) = False Then

            clsDataExp.Add(-1, lMdl, lSml, nMit)  '	発見しない場合は新規追加
            clsDataExp.Result = cATotalHosei
            clsDataExp.Total = cATotalHosei

        Else
            If clsDataExp.Move = 0 Then  '動か無い場合の結果合計は補正金額
                clsDataExp.Result = cATotalHosei
            End If
            clsDataExp.Total = cATotalHosei
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

#End Region

#End Region

#Region "Subルーチン一般"

#Region "経費端数処理"
    '*============================================================
    '* 関 数 名: RoundExpPrice
    '* 機能      : 端数処理
    '* 返り値    : cPrice：金額　　lRoundPos：端数処理位置   lRoundKind：端数処理の種類
    '*============================================================
    Public Function RoundExpPrice(ByVal cPrice As Decimal, ByVal lRoundPos As Integer, ByVal lRoundKind As Integer) As Decimal
        On Error Resume Next

        RoundExpPrice = 0

        ' Kind 0 rounds down, 1 uses Round, 2 rounds up, and any other kind rounds down, all at
        ' lRoundPos.
        Select Case lRoundKind

            Case 0
                RoundExpPrice = GW_RoundDown(cPrice, lRoundPos)
            Case 1
                RoundExpPrice = Round(cPrice, lRoundPos)
            Case 2
                RoundExpPrice = RoundUp(cPrice, lRoundPos)

            Case Else            'デフォルトは切り捨て
                RoundExpPrice = GW_RoundDown(cPrice, lRoundPos)
        End Select

        ' Any error in the rounding call makes the result 0 instead of a partial value.
        If Err.Number <> 0 Then
            RoundExpPrice = 0
            Err.Clear()
        End If

    End Function
#End Region

#End Region

#Region "文字列・コード等から文字列を生成"
    Friend Function GetExpFormulaKeihiPer(sName As String, cPer As Decimal) As String
        On Error Resume Next

        Dim sWork As String

        sWork = sName & " = "
        ' A name ending in 率 after trimming is shown as a percentage. Any other name shows the
        ' value times 0.01 as a multiplier. Example: 5.25 gives TenChaun(5.25) & "％" or
        ' TenChaun(0.0525).
        If sName.Trim.EndsWith("率") Then
            sWork = sWork & TenChaun(cPer) & "％"
        Else
            sWork = sWork & TenChaun(cPer * 0.01)
        End If

        If Err.Number <> 0 Then Err.Clear()

        Return sWork

    End Function

    Friend Function GetExpFormulaExplainCalcMode(eExpCalcFixedMode As GEnumExpCalcFixedMode) As String
        On Error Resume Next

        ' The one-argument overload always puts a line break before the mode text.
        GetExpFormulaExplainCalcMode = GetExpFormulaExplainCalcMode(eExpCalcFixedMode, True)

        If Err.Number <> 0 Then Err.Clear()

    End Function

    Friend Function GetExpFormulaExplainCalcMode(eExpCalcFixedMode As GEnumExpCalcFixedMode, bCrLf As Boolean) As String
        On Error Resume Next

        ' Only the two fixed modes produce text; eCalc and eRefer, both 0, give an empty string.
        Select Case eExpCalcFixedMode
            Case GEnumExpCalcFixedMode.eFixedPer
                If bCrLf Then
                    GetExpFormulaExplainCalcMode = vbCrLf & "( 数値指定：経費率 )"
                Else
                    GetExpFormulaExplainCalcMode = "( 数値指定：経費率 )"
                End If

            Case GEnumExpCalcFixedMode.eFixedPrice
                If bCrLf Then
                    GetExpFormulaExplainCalcMode = vbCrLf & "( 数値指定：経費金額 )"
                Else
                    GetExpFormulaExplainCalcMode = "( 数値指定：経費金額 )"
                End If

            Case Else
                GetExpFormulaExplainCalcMode = ""
        End Select


        If Err.Number <> 0 Then Err.Clear()

    End Function

    Friend Function GetSyouhizeiOutlineText(ByVal cTaxTarget As Decimal) As String
        On Error Resume Next

        GetSyouhizeiOutlineText = ""
        ' A rate whose integer part is 0 to 9 gets two leading spaces and any other rate one, so
        ' one-digit and two-digit rates line up. Example: 8 gives "  8％" and 10 gives " 10％", with
        ' the number formatted by TenChaun.
        If Int(gcSyouhizei) >= 0 AndAlso Int(gcSyouhizei) < 10 Then
            GetSyouhizeiOutlineText = "  " & TenChaun(gcSyouhizei) & "％"
        Else
            GetSyouhizeiOutlineText = " " & TenChaun(gcSyouhizei) & "％"
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Function
#End Region

End Module
