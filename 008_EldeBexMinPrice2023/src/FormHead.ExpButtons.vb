' Adjusts the general administrative cost in the work-type breakdown until a price computed on the
' head grids meets the target price, and wires the expense-related buttons around that search.
' CalcExpTargetPrice writes trial amounts into the shared gclsDataPublic records, reruns the
' ClassExpKokudo calculation chain and reads the result back from GridHead1. The expense-mode and
' other-expense click handlers rebuild or reuse the grids, call it, then persist head data and
' refresh the minimum price and labels in that order. The save handler writes module and global
' state into the working Access database, closes it, copies that file out as an .MLMP file and
' reopens it.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Partial Friend Class FormHead
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the outcome of the last target-price search; CalcExpTargetPrice blanks both labels at
    ''' the start of each run so an old message does not stay up, and the second label is filled
    ''' only when there is an extra detail such as the two-row explanation or the correction amount.
    ''' </summary>
    Private WithEvents Label2DanExplain1 As System.Windows.Forms.Label
    Private WithEvents Label2DanExplain2 As System.Windows.Forms.Label


    '制限価格を求める工種内訳書へ一般管理費を求める金額を入力する
    '経費率試算モードや、差額探索は、この金額に至るまで一般管理費を調整し、
    '目標をクリアーするのが目標です。
    Public Sub CalcExpTargetPrice()

        ' With Resume Next a failing step is skipped and the method carries on, so the EndUpdate
        ' calls and the cursor reset at the end still run; the trailing Err.Clear keeps the error
        ' from reaching the caller.
        On Error Resume Next

        Dim mcExpTarget As Decimal
        Dim mcExpTargetMinus As Decimal
        Dim mcExp As Decimal
        Dim mcExpPrev As Decimal
        Dim lExpLen As Integer
        Dim i As Integer
        Dim k As Integer
        Dim llRow As Integer
        Dim bMatch As Boolean
        ' A fresh calculator is built for each call; the loaders below fill it once, and every
        ' trial pass of the search reuses that loaded state instead of reloading it.
        Dim objclsExpKokudo As ClassExpKokudo = New ClassExpKokudo

        On Error Resume Next

        Label2DanExplain1.Text = ""
        Label2DanExplain2.Text = ""


        '数量行の行番号を取得する
        llRow = GridHead0.FindRow(4000, 0, 2, True, True, False)
        ' Exiting here, before BeginUpdate and the wait cursor, means no grid is left in update
        ' mode when the row is not found.
        If llRow = -1 Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        ' Each trial amount triggers a full recalculation, so repainting is suspended on all three
        ' grids until the paired EndUpdate calls at the end.
        GridHead0.BeginUpdate()
        GridHead1.BeginUpdate()
        GridHead2.BeginUpdate()


        objclsExpKokudo.SumFlg = MdlExpCalc.GEnumExpSumFlg.eMit

        '共通仮設費の再計算のために、mKouSyu（工種）で計算してもらう
        geOpt = mdlMe.GEnumOptMain.eKousyu

        '経費、一般管理費を削除する
        gclsDataExp.DeleteRange(geExp, 73, -999999, -999999)
        '経費の補正率を取得する
        Call objclsExpKokudo.GetPlaceHoseiType()
        ' The DeleteRange call above removes earlier records under geExp with key 73, the same key
        ' the correction branch adds further down, so repeated runs do not stack corrections;
        ' these loaders then run once, in this fixed order, before any Sum_Exp call.
        Call objclsExpKokudo.Get_経費環境の取得()
        Call objclsExpKokudo.Exp_合算経費の取得()
        Call objclsExpKokudo.Get_積上金額()
        Call objclsExpKokudo.Get_補正金額の取得()
        Call objclsExpKokudo.Get_経費範囲の取得()
        Call objclsExpKokudo.Get_経費の補正率の取得()


        ' eNothing uses the contract price itself as the amount and computes once with no search;
        ' the two planned-price modes search for an amount whose computed result equals
        ' mcConstPrice.
        Select Case meConstCalcMethod
            Case mdlMe.genumConstCalcMethod.eNothing
                ' FindFirst/FindNext walk the gclsDataPublic records under key 100, and only those
                ' whose Result equals geExp receive the amount, so rows of other expense modes
                ' keep their values.
                gclsDataPublic.FindFirst(100, -999999, 0) '契約単価
                Do Until gclsDataPublic.NoMatch
                    If gclsDataPublic.Result = geExp Then
                        gclsDataPublic.LclStr1 = mcConstPrice
                    End If
                    gclsDataPublic.FindNext(100, -999999)
                Loop

                '経費を計算する前の工事価格を求める
                Call objclsExpKokudo.Get_直接工事費の取得()

                '共通仮設費の再計算を行い、消費税を表示する
                '間接工事費の再計算を行い、消費税を表示する
                Call objclsExpKokudo.Sum_Exp_機器間接費Init()

                '一般管理費の計算を行う
                '（式：合算金額×一般管理費の補正率）
                Call objclsExpKokudo.Sum_Exp()
                Call objclsExpKokudo.Get_経費の式の取得()
                '経費名称の取得
                Call objclsExpKokudo.Set_経費記載()

                '経費の変更を保存する
                Call objclsExpKokudo.Save_ExpData(-1)

                '消費税を表示する。
                Call objclsExpKokudo.Set_消費税の表示()

            ' The search builds the amount one decimal place at a time, from the highest place
            ' down, rerunning the whole calculation chain for each trial value.
            Case mdlMe.genumConstCalcMethod.e予定価格税抜, mdlMe.genumConstCalcMethod.e予定価格税込

                Select Case meConstCalcMethod
                    Case mdlMe.genumConstCalcMethod.e予定価格税抜
                        mcExpTarget = mcConstPrice
                        ' lExpLen, the character count of the formatted target, sets the highest
                        ' power of ten tried; a target formatted as 7 characters starts at 10^7.
                        lExpLen = Len(FormatToString(mcExpTarget))
                        ' The tax-excluded mode compares against the row keyed 4000 and the
                        ' tax-included mode against the row keyed 5000.
                        llRow = GridHead0.FindRow(4000, 0, 2, True, True, False)
                    Case mdlMe.genumConstCalcMethod.e予定価格税込
                        mcExpTarget = mcConstPrice
                        lExpLen = Len(FormatToString(mcExpTarget))
                        llRow = GridHead0.FindRow(5000, 0, 2, True, True, False)
                End Select

                ' mcExpPrev holds the digits already settled; each place adds at most 9 times its
                ' power of ten to it.
                mcExpPrev = 0

                bMatch = False

                '再計算...機器調達に戻して計算する
                Call objclsExpKokudo.Sum_Exp_機器間接費Init()

                ' For place i, k runs 0 to 9 trying mcExpPrev + k·10^i; with nothing settled and i
                ' = 2, k = 1 gives 100 below the target, k = 2 gives 200 above it, so 100 is kept
                ' and the next place tries 100, 110, 120. This lands on the largest amount below
                ' the target only while the grid value rises as the amount rises.
                For i = lExpLen To 0 Step -1
                    For k = 0 To 9
                        mcExp = mcExpPrev + (k * 10 ^ i)

                        '経費の再計算を行う

                        '経費を請負工事費にセットして
                        gclsDataPublic.FindFirst(100, -999999, 0) '契約単価
                        ' Each candidate goes into both the key 100 and the key 300 records before
                        ' the chain reruns.
                        Do Until gclsDataPublic.NoMatch
                            If gclsDataPublic.Result = geExp Then
                                gclsDataPublic.LclStr1 = mcExp
                            End If
                            gclsDataPublic.FindNext(100, -999999)
                        Loop
                        gclsDataPublic.FindFirst(300, -999999, 0) '契約単価
                        Do Until gclsDataPublic.NoMatch
                            If gclsDataPublic.Result = geExp Then
                                gclsDataPublic.LclStr1 = mcExp
                            End If
                            gclsDataPublic.FindNext(300, -999999)
                        Loop

                        '経費を計算する前の工事価格を求める
                        Call objclsExpKokudo.Get_直接工事費の取得()

                        '一般管理費の計算を行う
                        '（式：合算金額×一般管理費の補正率）
                        Call objclsExpKokudo.Sum_Exp()
                        ' The comparison below reads GridHead1 only after the full chain, from
                        ' Sum_Exp through the tax display, has run for this candidate.
                        Call objclsExpKokudo.Get_経費の式の取得()
                        '経費名称の取得
                        Call objclsExpKokudo.Set_経費記載()

                        '経費の変更を保存する
                        Call objclsExpKokudo.Save_ExpData(-1)

                        '消費税を表示する。
                        Call objclsExpKokudo.Set_消費税の表示()

                        ' GridHead1 is read at row llRow*2-1 (llRow 5 reads row 9), column 6. On
                        ' an exact hit the digit is set one step below the hit and the hit is kept
                        ' in mcExpTargetMinus, so lower places keep probing beneath it; every
                        ' later hit is smaller and overwrites it, leaving the smallest matching
                        ' amount found.
                        If ThatsNullNum(GridHead1(llRow * 2 - 1, 6), 0) = mcExpTarget Then    '数量の1･2行目とも同じ行にセットされる
                            mcExpPrev = mcExpPrev + ((k - 1) * 10 ^ i)
                            mcExpTargetMinus = mcExp
                            bMatch = True
                            Exit For
                        ElseIf ThatsNullNum(GridHead1(llRow * 2 - 1, 6), 0) > mcExpTarget Then
                            ' On overshoot the digit falls back to k-1; with nothing settled and k
                            ' = 0 the place is left at zero rather than going negative.
                            If mcExpPrev <> 0 Or (mcExpPrev = 0 And k <> 0) Then
                                mcExpPrev = mcExpPrev + ((k - 1) * 10 ^ i)
                            End If
                            Exit For
                        End If

                    Next k

                    ' When a For loop runs to its end VB leaves k at 10, so k > 9 means no
                    ' candidate at this place reached or passed the target and the digit is taken
                    ' as 9.
                    If k > 9 Then     'とりあえず0にはならないものとして･･･
                        mcExpPrev = mcExpPrev + (9 * 10 ^ i)

                        ' At the last place only the key 300 records get one more than the settled
                        ' amount, and no new calculation pass follows.
                        If i = 0 Then
                            mcExp = mcExpPrev + 1
                            gclsDataPublic.FindFirst(300, -999999, 0) '契約単価
                            Do Until gclsDataPublic.NoMatch
                                If gclsDataPublic.Result = geExp Then
                                    gclsDataPublic.LclStr1 = mcExp
                                End If
                                gclsDataPublic.FindNext(300, -999999)
                            Loop
                        End If
                    End If
                    'mcExpPrev = 最終1の桁まで残る数字
                Next i


                ' The last pass may have left a non-matching candidate in place, so when the grid
                ' no longer shows the target, the key 100 records are set back to mcExpTargetMinus
                ' and the chain is rerun to leave the matching state on screen.
                If bMatch = True Then
                    If ThatsNullNum(GridHead1(llRow * 2 - 1, 6), 0) <> mcExpTarget Then
                        mcExpPrev = mcExpTargetMinus
                        gclsDataPublic.FindFirst(100, -999999, 0) '契約単価
                        Do Until gclsDataPublic.NoMatch
                            If gclsDataPublic.Result = geExp Then
                                gclsDataPublic.LclStr1 = mcExpPrev
                            End If
                            gclsDataPublic.FindNext(100, -999999)
                        Loop
                        '経費を計算する前の工事価格を求める
                        Call objclsExpKokudo.Get_直接工事費の取得()

                        Call objclsExpKokudo.Sum_Exp()
                        Call objclsExpKokudo.Get_経費の式の取得()
                        '経費名称の取得
                        Call objclsExpKokudo.Set_経費記載()

                        '経費の変更を保存する
                        Call objclsExpKokudo.Save_ExpData(-1)

                        '消費税を表示する。
                        Call objclsExpKokudo.Set_消費税の表示()

                    End If
                End If

                ' Without a match mcExpPrev holds the amount settled by the digit search; eNone
                ' stores it as it is, while the other adjust modes recompute and book the
                ' remaining gap as a correction record.
                If bMatch = False Then
                    If meAdjustError = mdlMe.genumAdjustError.eNone Then
                        gclsDataPublic.FindFirst(100, -999999, 0) '契約単価
                        Do Until gclsDataPublic.NoMatch
                            If gclsDataPublic.Result = geExp Then
                                gclsDataPublic.LclStr1 = mcExpPrev
                            End If
                            gclsDataPublic.FindNext(100, -999999)
                        Loop

                        ' Clearing, ExpCalc and saving head data under -1 rebuild the grids from
                        ' the stored amount, so the labels set next describe what is then shown.
                        Call ClearGridHead()

                        Call MdlExpCalc.ExpCalc(MdlExpCalc.GEnumExpSumFlg.eMit)

                        gclsDataHead.DeleteHeadNo(-1, -999999)
                        Call SaveGridHeadDetail("-1", mdlMe.GEnumOptMain.eKousyu)


                        If mbCalcBothPrice = True Then
                            Label2DanExplain1.Text = "目標金額に合致する数値が存在しませんでした。"
                            Label2DanExplain2.Text = "　上段：目標金額を下回る数値、下段：目標金額を上回る数値"
                        Else
                            Label2DanExplain1.Text = "目標金額に合致する数値が存在しませんでした。"

                        End If
                    Else

                        ' eUpperPriceMinus moves the amount up by 1 before recomputing, so the gap
                        ' below is measured from that amount.
                        If meAdjustError = mdlMe.genumAdjustError.eUpperPriceMinus Then
                            mcExpPrev = mcExpPrev + 1
                        End If

                        ''経費を計算する前の工事価格を求める
                        gclsDataPublic.FindFirst(100, -999999, 0) '契約単価
                        Do Until gclsDataPublic.NoMatch
                            If gclsDataPublic.Result = geExp Then
                                gclsDataPublic.LclStr1 = mcExpPrev
                            End If
                            gclsDataPublic.FindNext(100, -999999)
                        Loop

                        '再計算...共通仮設費に切り替えて計算する
                        Call objclsExpKokudo.Get_直接工事費の取得()

                        '一般管理費の計算を行う
                        '（式：合算金額×一般管理費の補正率）
                        Call objclsExpKokudo.Sum_Exp()
                        Call objclsExpKokudo.Get_経費の式の取得()
                        '経費名称の取得
                        Call objclsExpKokudo.Set_経費記載()

                        '経費の変更を保存する
                        Call objclsExpKokudo.Save_ExpData(-1)

                        '消費税を表示する。
                        Call objclsExpKokudo.Set_消費税の表示()

                        Dim mcBase As Decimal
                        Dim mcLast As Decimal


                        ' Tax-excluded: the gap is the target minus the computed row value, e.g.
                        ' target 1,000,000 and value 999,970 give 30.
                        If meConstCalcMethod = mdlMe.genumConstCalcMethod.e予定価格税抜 Then
                            mcBase = ThatsNullNum(GridHead1(llRow * 2 - 1, 6), 0)
                            mcLast = mcExpTarget - mcBase


                        ElseIf meConstCalcMethod = mdlMe.genumConstCalcMethod.e予定価格税込 Then
                            mcBase = ThatsNullNum(GridHead1(llRow * 2 - 1, 6), 0)
                            ' Tax-included: the gap is taken net of consumption tax at gcSyouhizei
                            ' percent and rounded by GW_Round to 0 digits; target 1,100,000, value
                            ' 1,099,890 and rate 10 give 110 / 1.1 = 100. The base is then reread
                            ' from the row keyed 4000, so the stored base is the tax-excluded
                            ' value.
                            mcLast = GW_Round((mcExpTarget - mcBase) / (1 + (gcSyouhizei * 0.01)), 0)

                            llRow = GridHead0.FindRow(4000, 0, 2, True, True, False)

                            mcBase = ThatsNullNum(GridHead1(llRow * 2 - 1, 6), 0)


                        End If

                        ' The correction record under geExp and key 73 carries Result 2, the gap
                        ' in Total and the base in LclStr1; the DeleteRange at the start of the
                        ' method removes it on the next run.
                        gclsDataExp.Add(geExp, 73, 0, 0)
                        gclsDataExp.Result = 2
                        gclsDataExp.Total = mcLast
                        gclsDataExp.LclStr1 = mcBase

                        Label2DanExplain1.Text = "目標金額に合致する数値が存在しないため、一般管理費を補正しました。"
                        Label2DanExplain2.Text = "　一般管理費の補正額：" & TenChaun(mcLast) & "円"

                        ' The grids are rebuilt and head data saved after adding the record so the
                        ' correction appears in the displayed totals.
                        Call ClearGridHead()

                        Call MdlExpCalc.ExpCalc(MdlExpCalc.GEnumExpSumFlg.eMit)

                        gclsDataHead.DeleteHeadNo(-1, -999999)

                        Call SaveGridHeadDetail("-1", mdlMe.GEnumOptMain.eKousyu)
                    End If


                Else
                    ' With mbCalcBothPrice a second digit search starts from the settled lower
                    ' amount to find an upper one, writing only the key 300 records and comparing
                    ' column 12 of the same GridHead1 row.
                    If mbCalcBothPrice = True Then
                        '再計算...共通仮設費に切り替えて計算する
                        Dim mcDivisionExpPrev As Decimal = mcExpPrev
                        ' The restart place is three below lExpLen, or lExpLen itself when that
                        ' would be under 3: lExpLen 7 starts at 10^4, lExpLen 5 starts at 10^5.
                        Dim mlDivisionLenPrev As Integer = lExpLen - 3
                        If mlDivisionLenPrev < 3 Then mlDivisionLenPrev = lExpLen
                        bMatch = False


                        Call objclsExpKokudo.Sum_Exp_機器間接費Init()

                        For i = mlDivisionLenPrev To 0 Step -1
                            For k = 0 To 9
                                mcExp = mcDivisionExpPrev + (k * 10 ^ i)

                                '経費の再計算を行う

                                gclsDataPublic.FindFirst(300, -999999, 0) '契約単価
                                Do Until gclsDataPublic.NoMatch
                                    If gclsDataPublic.Result = geExp Then
                                        gclsDataPublic.LclStr1 = mcExp
                                    End If
                                    gclsDataPublic.FindNext(300, -999999)
                                Loop

                                '経費を計算する前の工事価格を求める
                                Call objclsExpKokudo.Get_直接工事費の取得()

                                '一般管理費の計算を行う
                                '（式：合算金額×一般管理費の補正率）
                                Call objclsExpKokudo.Sum_Exp()
                                Call objclsExpKokudo.Get_経費の式の取得()
                                '経費名称の取得
                                Call objclsExpKokudo.Set_経費記載()

                                '経費の変更を保存する
                                Call objclsExpKokudo.Save_ExpData(-1)

                                '消費税を表示する。
                                Call objclsExpKokudo.Set_消費税の表示()

                                ' Only an overshoot ends a place; the digit steps back to k-1, so
                                ' under the same rising assumption mcDivisionExpPrev ends as the
                                ' largest amount whose column 12 value does not pass the target.
                                If ThatsNullNum(GridHead1(llRow * 2 - 1, 12), 0) > mcExpTarget Then    '数量の1･2行目とも同じ行にセットされる
                                    If mcDivisionExpPrev <> 0 Or (mcDivisionExpPrev = 0 And k <> 0) Then
                                        mcDivisionExpPrev = mcDivisionExpPrev + ((k - 1) * 10 ^ i)
                                    End If
                                    Exit For
                                End If

                            Next k
                            If bMatch = True Then
                                Exit For
                            Else
                                If k > 9 Then     'とりあえず0にはならないものとして･･･
                                    mcDivisionExpPrev = mcDivisionExpPrev + (9 * 10 ^ i)
                                End If
                            End If
                        Next i

                        '対象額より大きい制限かくをセットする
                        gclsDataPublic.FindFirst(300, -999999, 0) '契約単価
                        ' The bound found above is written to the key 300 records, and the chain
                        ' and grid rebuild run once more so the displayed upper row reflects it.
                        Do Until gclsDataPublic.NoMatch
                            If gclsDataPublic.Result = geExp Then
                                gclsDataPublic.LclStr1 = mcDivisionExpPrev
                            End If
                            gclsDataPublic.FindNext(300, -999999)
                        Loop

                        '一般管理費の計算を行う
                        '（式：合算金額×一般管理費の補正率）
                        '経費を計算する前の工事価格を求める
                        Call objclsExpKokudo.Get_直接工事費の取得()

                        '一般管理費の計算を行う
                        '（式：合算金額×一般管理費の補正率）
                        Call objclsExpKokudo.Sum_Exp()
                        Call objclsExpKokudo.Get_経費の式の取得()
                        '経費名称の取得
                        Call objclsExpKokudo.Set_経費記載()

                        '経費の変更を保存する
                        Call objclsExpKokudo.Save_ExpData(-1)

                        '消費税を表示する。
                        Call objclsExpKokudo.Set_消費税の表示()

                        Call ClearGridHead()

                        Call MdlExpCalc.ExpCalc(MdlExpCalc.GEnumExpSumFlg.eMit)

                        gclsDataHead.DeleteHeadNo(-1, -999999)

                        Call SaveGridHeadDetail("-1", mdlMe.GEnumOptMain.eKousyu)

                        Label2DanExplain1.Text = "目標金額に合致する数値が複数存在します。"
                        Label2DanExplain2.Text = "　上段：目標金額に合致する最小の数値、下段：目標金額に合致する最大の数値"
                    Else
                        Label2DanExplain1.Text = "目標金額に合致しました。（目標金額に合致する最小の数値）"
                    End If
                End If

        End Select


        ' These pair with the BeginUpdate calls above and run on every path that got past the row
        ' check, including the eNothing case.
        GridHead0.EndUpdate()
        GridHead1.EndUpdate()
        GridHead2.EndUpdate()
        Me.Cursor = Cursors.Default

        objclsExpKokudo = Nothing


        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Lets the user pick an expense mode, rebuilds the breakdown for it and runs the target
    ''' search; LoadForm(1) returns the chosen mode, and eNone makes the handler exit before any
    ''' data changes.
    ''' </summary>
    Private Sub ButtonExpMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExpMain.Click

        On Error Resume Next

        Dim lEXP As GEnumExpCalcMode
        Using frm As DialogExpRateSelect = New DialogExpRateSelect
            '---------------------------------------------------------
            'DialogExpRateSelectを開く

            Call SetBoundsCenter(frm)
            lEXP = frm.LoadForm(1)
        End Using

        '戻り値：選択した経費算定　eNoneの場合は終了する
        If lEXP = GEnumExpCalcMode.eNone Then Exit Sub

        'DialogExpKokudoを開いた後に、フォーム、経費（mKousyu、geExp）と経費率テーブルのidExpをセットする

        geExp = lEXP  '経費算定表の行番号が経費の行番号と同じ
        ' geExp now selects which gclsDataPublic and gclsDataExp records the search writes, and
        ' SetDBPrice runs only after it is set.
        Call SetDBPrice()

        '工種内訳書の削除と作成　（目的は工種毎の経費を作成するため）
        '工種内訳書の計算順序をブロック・工種毎単位の計算モードにする
        gclsDataHead.DeleteHeadNo(-3, -999999)    '「工種毎計算」と「工種内訳書連動フラグ」を削除

        ' The grid is cleared and recalculated through ExpCalc and SetGridHeadTumiage before the
        ' search, because CalcExpTargetPrice locates its rows in GridHead0 and reads its results
        ' from GridHead1.
        ClearGridHead()

        '工種内訳書の計算を行う
        Call MdlExpCalc.ExpCalc(MdlExpCalc.GEnumExpSumFlg.eMit)

        '借料料及び損料算定基準表の計算を行う
        Call SetGridHeadTumiage()

        Call LetGridHeadQuantAll()

        Call gSave_工種内訳書(-3)

        'GridHead1の経費高さ合わせを行う
        Call CalcExpTargetPrice()

        '湯手内訳書の保存（工種）モード
        gclsDataHead.DeleteHeadNo(-1, -999999)

        ' The searched result is saved under -1, quantities are reapplied and saved under -3, then
        ' the merged work-type view, minimum price, labels and button states are refreshed;
        ' mbEdited marks the work as unsaved for the save handler.
        Call SaveGridHeadDetail("-1", mdlMe.GEnumOptMain.eKousyu)

        Call LetGridHeadQuantAll()

        '工種内訳書の計算順序をブロック・工種毎単位の計算モードにする（GridHead1の数量を消す）
        Call gSave_工種内訳書(-3)

        Call SetGridHead1KousyuMerge(GridHead0)

        Call CalcMinPrice()
        Call SetLabelInfomation()

        Call SetEnabledButton()
        mbEdited = True

        If Err.Number <> 0 Then Err.Clear()

    End Sub



    ''' <summary>
    ''' Opens the other-expense dialog and, unless it was cancelled, reruns the target search on the
    ''' current grids without rebuilding them, then saves and refreshes as the main handler does.
    ''' </summary>
    Private Sub ButtonExpHosei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExpHosei.Click

        On Error Resume Next

        Dim bCancel As Boolean

        Using frm As DialogExpOther = New DialogExpOther

            '---------------------------------------------------------
            'DialogExpRateSelectを開く

            frm.LoadForm(1, GEnumExpCalcMode.eNone)
            ' The cancel state is captured inside the Using block, before Close and disposal of
            ' the dialog.
            bCancel = (frm.DialogResult = System.Windows.Forms.DialogResult.Cancel)

            '戻り値：選択した経費算定　eNoneの場合は終了する
            frm.Close()
        End Using

        If bCancel = False Then

            CalcExpTargetPrice()

            LetGridHeadQuantAll()

            Call gSave_工種内訳書(-3)

            'GridHead1の経費高さ合わせを行う
            CalcMinPrice()
            Call SetLabelInfomation()

            mbEdited = True
        End If


        If Err.Number <> 0 Then Err.Clear()
    End Sub


    ''' <summary>
    ''' Prepares frmPrint and shows it modally; any error is swallowed and cleared.
    ''' </summary>
    Private Sub ButtonPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPrint.Click
        On Error Resume Next
        frmPrint.PrintDocSet()
        frmPrint.ShowDialog()
        If Err.Number <> 0 Then Err.Clear()
    End Sub


    ''' <summary>
    ''' Saves the working database as an .MLMP file; the proposed name is the current file name,
    ''' else order and construction name, else the first free 無題N in the folder, else 無題1.
    ''' </summary>
    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSave.Click

        On Error GoTo ErrorHandler

        Dim sFile As String
        Dim sFolder As String
        Dim Index As Integer
        Dim bCurrentDir As Boolean
        Dim bCopied As Boolean

        sFile = ThatsNull(msFileName)
        ' The folder comes from a stored setting, defaulting to the Data folder under gsAppPath.
        sFolder = GetDBSettingStrValue(1, "制限価格sFolder", bCurrentDir, gsAppPath & "Data")

        If sFile = "" Then
            If Len(msConstOrder & msConstName) > 0 Then
                '① 工事名称を使っている場合
                sFile = msConstOrder & "_" & msConstName & ".MLMP"
            Else
                '② 無題で年度内のフォルダがある場合
                If sFolder.Length > 0 AndAlso System.IO.Directory.Exists(sFolder) = True Then
                    ' Picks the first unused 無題N name up to 10000. If all exist, 無題10000 is
                    ' proposed and the overwrite prompt decides.
                    For Index = 1 To 10000
                        sFile = "無題" & Index.ToString & ".MLMP"
                        If System.IO.File.Exists(System.IO.Path.Combine(sFolder, sFile)) = False Then
                            Exit For
                        End If
                    Next
                Else
                    sFile = "無題1.MLMP"
                End If
            End If
        End If

        ''改行コード対応
        sFile = sFile.Replace(Chr(13) & Chr(10), " ").Replace(Chr(13), " ").Replace(Chr(10), " ")

        ' Line breaks have already been replaced with spaces above; the name is then converted by
        ' GetZenkakuFileName and, if GetLenB reports over 100, cut by CarefulLeftB.
        sFile = mdlProc.GetZenkakuFileName(sFile)       'V18対応 全角扱いの顧客名を返す


        If GetLenB(sFile) > 100 Then
            sFile = CarefulLeftB(sFile, 100)
        End If

        DialogSave.AddExtension = True
        DialogSave.DefaultExt = "MLMP"
        DialogSave.Filter = "制限価格逆算ファイル (*.MLMP)|*.MLMP"
        DialogSave.FilterIndex = 0
        DialogSave.FileName = sFile
        DialogSave.InitialDirectory = sFolder
        DialogSave.OverwritePrompt = True
        ' Everything below runs only when the user confirms the dialog; the chosen name is capped
        ' again and given the .MLMP extension because the user may type any name.
        If DialogSave.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            sFolder = GetFolderNameInPath(DialogSave.FileName)
            msFileName = GetFileNameInPath(DialogSave.FileName)
            If GetLenB(msFileName) > 100 Then
                msFileName = CarefulLeftB(msFileName, 100)
            End If
            If Microsoft.VisualBasic.Right(msFileName, 5) <> ".MLMP" Then
                msFileName = msFileName & ".MLMP"
            End If
            ' String settings pass -999999999 in the numeric slot, while numeric settings pass the
            ' tab-wrapped NotSave marker in the string slot and their value in the numeric one.
            Call SaveDBSetting(1, "制限価格sFolder", sFolder, -999999999, False)
            Call SaveDBSetting(2, "制限価格MakeYear", vbTab & "NotSave" & vbTab, 2023, True)

            Call SaveDBSetting(2, "制限価格MakeKeihi", gsKeihiNendo, -999999999, True)
            Call SaveDBSetting(2, "制限価格mlMinPriceBigIndex", vbTab & "NotSave" & vbTab, mlMinPriceBigIndex, True)

            Call SaveDBSetting(2, "制限価格msConstName", msConstName, -999999999, True)
            Call SaveDBSetting(2, "制限価格msConstOrder", msConstOrder, -999999999, True)
            Call SaveDBSetting(2, "制限価格mcConstPrice", vbTab & "NotSave" & vbTab, mcConstPrice, True)
            Call SaveDBSetting(2, "制限価格meConstCalcMethod", vbTab & "NotSave" & vbTab, meConstCalcMethod, True)
            Call SaveDBSetting(2, "制限価格meAdjustError", vbTab & "NotSave" & vbTab, meAdjustError, True)
            Call SaveDBSetting(2, "制限価格mcTumiageKPrice", vbTab & "NotSave" & vbTab, mcTumiageKPrice, True)
            Call SaveDBSetting(2, "制限価格mcTumiageGPrice", vbTab & "NotSave" & vbTab, mcTumiageGPrice, True)
            Call SaveDBSetting(2, "制限価格mcTumiageIPrice", vbTab & "NotSave" & vbTab, mcTumiageIPrice, True)
            Call SaveDBSetting(2, "制限価格geExp", vbTab & "NotSave" & vbTab, geExp, True)
            Call SaveDBSetting(2, "制限価格gcSyouhizei", vbTab & "NotSave" & vbTab, gcSyouhizei, True)
            Call SaveSettingWorkToDb()

            ' The in-memory collections are written into the LpExp, LpHead, [Public] and UsedEntry
            ' tables of the working database.
            Call gclsDataExp.SaveWorkDB(gclsDbWork, "LpExp")
            Call gclsDataHead.SaveWorkDB(gclsDbWork, "LpHead")
            Call gclsDataPublic.SaveWorkDB(gclsDbWork, "[Public]")
            Call gclsDataUsedCris.SaveWorkDB(gclsDbWork, "UsedEntry")


            ' The connection is closed and the object replaced so the working .mdb is no longer
            ' open when it is copied.
            If gclsDbWork.ConnectionPath.Length > 0 Then
                Call gclsDbWork.ConnectionClose("", True)
                Call gclsDbWork.ConnectionDispose()
                gclsDbWork = Nothing
                gclsDbWork = New classHandleDatabase
            End If

            ' An existing target file is removed with DeleteFile10Times; the copy runs only if it
            ' is gone, otherwise a message is shown, the old file stays and mbEdited stays set.
            If System.IO.File.Exists(sFolder & msFileName) Then
                Call DeleteFile10Times(sFolder & msFileName)
            End If
            If System.IO.File.Exists(sFolder & msFileName) = False Then
                System.IO.File.Copy(gsDbPathWork & "LpWorkMinPrice.mdb", sFolder & msFileName)
                bCopied = True
            Else
                MsgBox("エラーが発生しました。" & vbCrLf & "ファイルを上書きできませんでした。" & vbCrLf & sFolder & msFileName)
            End If

            ' The working database is reopened on both outcomes so the form keeps working after
            ' the save.
            gclsDbWork.ConnectionPath = gsDbPathWork & "LpWorkMinPrice.mdb"
            Call gclsDbWork.ConnectionOpen("FirstTime", False)
            If bCopied Then mbEdited = False
            Call SetTitleText()
        End If
        Exit Sub
ErrorHandler:
        ' Err.Number 32755 gets no message; any other error is reported, then the working database
        ' is closed, replaced by a fresh copy of LpEmptyMinPrice.mdb and reopened, which resets
        ' the work data held in it.
        If Err.Number = 32755 Then

        Else
            MsgBox("エラーが発生しました。" & vbCrLf & Err.Number & vbCrLf & Err.Description)
        End If
        If gclsDbWork.ConnectionPath.Length > 0 Then
            Call gclsDbWork.ConnectionClose("", True)
            Call gclsDbWork.ConnectionDispose()
            gclsDbWork = Nothing
            gclsDbWork = New classHandleDatabase
        End If
        If System.IO.File.Exists(gsDbPathWork & "LpWorkMinPrice.mdb") Then
            Call DeleteFile10Times(gsDbPathWork & "LpWorkMinPrice.mdb")
        End If
        If System.IO.File.Exists(gsDbPathWork & "LpWorkMinPrice.mdb") = False Then
            System.IO.File.Copy(gsDbPathWork & "LpEmptyMinPrice.mdb", gsDbPathWork & "LpWorkMinPrice.mdb")
        End If

        gclsDbWork.ConnectionPath = gsDbPathWork & "LpWorkMinPrice.mdb"
        Call gclsDbWork.ConnectionOpen("FirstTime", False)

    End Sub

    ''' <summary>
    ''' Shows DialogExpItiran modally; any error is swallowed and cleared.
    ''' </summary>
    Private Sub ButtonExpItiran_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExpItiran.Click

        On Error Resume Next

        Using frm As DialogExpItiran = New DialogExpItiran()
            frm.ShowDialog()
        End Using

        If Err.Number <> 0 Then Err.Clear()
    End Sub
End Class
