' Writes the computed overhead results into the shared gclsDataExp record store, and prepares and
' scales the rates and built-up amounts used when the overhead is recalculated. Each record is
' keyed by geExp, a fixed numeric code and an estimate index from 0 to 3. GoExpCalc1 runs the
' input-gathering routines in a fixed order. GoExpCalc3_経費率の一時保存 folds each category's adjustment
' factors into one base rate and copies them into the single snapshot mtExpPerBefore;
' GoExpCalc3_経費率を一定比率で落とす then rebuilds the rates from that snapshot, so the save must come first
' for the same index. Every routine runs under On Error Resume Next, so a failing statement is
' skipped, execution continues and Err is cleared before returning.
Imports C1.Win.C1FlexGrid
Partial Friend Class ClassExpKokudo
    ''' <summary>
    ''' With the default -1, summary rows 50–54 are rewritten for indices 0 to 3. Any other value
    ''' rewrites them only for that index. The clearing loop below still removes geExp rows for
    ''' every index, and the detail rows further down are always written for all four.
    ''' </summary>
    Public Sub Save_ExpData(Optional nMitSitei As Integer = -1)

        Dim nMit As Integer
        Dim nFrom As Integer
        Dim nTo As Integer
        Dim i As Integer
        On Error Resume Next

        ' Example: Save_ExpData(2) gives nFrom = nTo = 2, so the summary loop runs once.
        If nMitSitei = -1 Then
            nFrom = 0 : nTo = 3
        Else
            nFrom = nMitSitei : nTo = nMitSitei
        End If

        '経費を保存
        gclsDataExp.MoveFirst()
        ' MoveNext is called only when a record is kept. After Delete the loop tests the current
        ' position again without moving.
        Do While gclsDataExp.EOF() = False
            ' Only this category's rows with Sml above -1 are removed, so records of other
            ' categories survive and every row below is written fresh.
            If gclsDataExp.Big = geExp And gclsDataExp.Sml > -1 Then
                gclsDataExp.Delete()
            Else
                gclsDataExp.MoveNext()
            End If
        Loop

        For nMit = nFrom To nTo
            ' The assignments that follow each Add fill in the record just added. Code 50 holds
            ' the construction price in Total, with the direct cost stored as text in LclStr4.
            gclsDataExp.Add(geExp, 50, 0, nMit)
            gclsDataExp.Result = 0
            gclsDataExp.Total = mtExpPrice(nMit).工事価格
            gclsDataExp.LclStr1 = "工事価格"
            gclsDataExp.LclStr4 = ThatsNull(mtExpPrice(nMit).直接工事費)

            ' Codes 51–54 share one layout: Result is the overall rate, Total the amount, Move the
            ' calculation mode as a Decimal, LclStr1 and LclStr2 the formula and its description,
            ' and LclStr4 the base amount from mtTargetPrice.
            gclsDataExp.Add(geExp, 51, 0, nMit)
            gclsDataExp.Result = mtExpPer(nMit).共通仮設費.全体率
            gclsDataExp.Total = mtExpPrice(nMit).共通仮設費
            gclsDataExp.Move = CDec(mtExpCalcMode(nMit).共通仮設費)
            gclsDataExp.LclStr1 = mn式(nMit).共通仮設費.計算式
            gclsDataExp.LclStr2 = mn式(nMit).共通仮設費.説明
            gclsDataExp.LclStr4 = ThatsNull(mtTargetPrice(nMit).直接工事費)

            ' Code 52 exists only while the ImageUp display option is on. When it is off, no row
            ' is written for that category.
            If mDisp.ImageUp.Value = True Then
                gclsDataExp.Add(geExp, 52, 0, nMit)
                gclsDataExp.Result = mtExpPer(nMit).ImageUp.全体率
                gclsDataExp.Total = mtExpPrice(nMit).ImageUp
                gclsDataExp.Move = CDec(mtExpCalcMode(nMit).ImageUp)
                gclsDataExp.LclStr1 = mn式(nMit).ImageUp.計算式
                gclsDataExp.LclStr2 = mn式(nMit).ImageUp.説明
                gclsDataExp.LclStr4 = ThatsNull(mtTargetPrice(nMit).ImageUp)
            End If

            gclsDataExp.Add(geExp, 53, 0, nMit)
            gclsDataExp.Result = mtExpPer(nMit).現場管理費.全体率
            gclsDataExp.Total = mtExpPrice(nMit).現場管理費
            gclsDataExp.Move = CDec(mtExpCalcMode(nMit).現場管理費)
            gclsDataExp.LclStr1 = mn式(nMit).現場管理費.計算式
            gclsDataExp.LclStr2 = mn式(nMit).現場管理費.説明
            gclsDataExp.LclStr4 = ThatsNull(mtTargetPrice(nMit).純工事費)

            gclsDataExp.Add(geExp, 54, 0, nMit)
            gclsDataExp.Result = mtExpPer(nMit).一般管理費.全体率
            gclsDataExp.Total = mtExpPrice(nMit).一般管理費
            gclsDataExp.Move = CDec(mtExpCalcMode(nMit).一般管理費)
            gclsDataExp.LclStr1 = mn式(nMit).一般管理費.計算式
            gclsDataExp.LclStr2 = mn式(nMit).一般管理費.説明
            ' Only code 54 fills LclStr3, holding the amount before the combined-adjustment step.
            gclsDataExp.LclStr3 = ThatsNull(mtExpPrice(nMit).一般管理費合算用調整前)
            gclsDataExp.LclStr4 = ThatsNull(mtTargetPrice(nMit).工事原価)

        Next


        ' From here, each factor whose Used flag is set gets one row per index 0–3, carrying only
        ' its rate in Result. The codes are fixed per factor, so anything that reads these rows
        ' back depends on them.
        If mnExp.共通仮設費.工種区分.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 2, 0, i)
                gclsDataExp.Result = mtExpPer(i).共通仮設費.工種区分
            Next
        End If
        If mnExp.共通仮設費.工事場所区分.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 5, 0, i)
                gclsDataExp.Result = mtExpPer(i).共通仮設費.工事場所区分
            Next
        End If
        If mnExp.共通仮設費.海上輸送.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 11, 0, i)
                gclsDataExp.Result = mtExpPer(i).共通仮設費.海上輸送
            Next
        End If

        If mnExp.共通仮設費.維持補正.Used = True Then
            ' The maintenance correction is written only when the work-type value is 7 or 27, even
            ' when its Used flag is set.
            If mnExp.共通仮設費.工種区分.Value = 7 OrElse mnExp.共通仮設費.工種区分.Value = 27 Then
                For i = 0 To 3
                    gclsDataExp.Add(geExp, 14, 0, i)
                    gclsDataExp.Result = mtExpPer(i).共通仮設費.維持補正
                Next
            End If

        End If

        If mnExp.共通仮設費.大都市補正.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 27, 0, i)
                gclsDataExp.Result = mtExpPer(i).共通仮設費.大都市補正
            Next
        End If
        If mnExp.共通仮設費.被災地労働.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 34, 0, i)
                gclsDataExp.Result = mtExpPer(i).共通仮設費.被災地労働
            Next
        End If
        If mnExp.共通仮設費.市街地特別.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 38, 0, i)
                gclsDataExp.Result = mtExpPer(i).共通仮設費.市街地特別
            Next
        End If
        If mnExp.共通仮設費.週休２日.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 47, 0, i)
                gclsDataExp.Result = mtExpPer(i).共通仮設費.週休２日
            Next
        End If
        If mnExp.共通仮設費.ICT.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 32, 0, i)
                gclsDataExp.Result = mtExpPer(i).共通仮設費.ICT
            Next
        End If

        ' ImageUp detail rates are written under their own codes, 8 and 6, independently of the
        ' ImageUp display check used for code 52.
        If mnExp.ImageUp.基本率.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 8, 0, i)
                gclsDataExp.Result = mtExpPer(i).ImageUp.基本率
            Next
        End If
        If mnExp.ImageUp.工事場所区分.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 6, 0, i)
                gclsDataExp.Result = mtExpPer(i).ImageUp.工事場所区分
            Next
        End If

        ' Site management factors use codes distinct from the common temporary cost ones: for
        ' example, the large-city factor is 28 here and 27 above.
        If mnExp.現場管理費.工種区分.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 1, 0, i)
                gclsDataExp.Result = mtExpPer(i).現場管理費.工種区分
            Next
        End If
        If mnExp.現場管理費.工事場所区分.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 4, 0, i)
                gclsDataExp.Result = mtExpPer(i).現場管理費.工事場所区分
            Next
        End If
        If mnExp.現場管理費.砂防補正.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 13, 0, i)
                gclsDataExp.Result = mtExpPer(i).現場管理費.砂防補正
            Next
        End If

        If mnExp.現場管理費.大都市補正.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 28, 0, i)
                gclsDataExp.Result = mtExpPer(i).現場管理費.大都市補正
            Next
        End If
        If mnExp.現場管理費.時期補正.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 21, 0, i)
                gclsDataExp.Result = mtExpPer(i).現場管理費.時期補正
            Next
        End If
        If mnExp.現場管理費.被災地労働.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 33, 0, i)
                gclsDataExp.Result = mtExpPer(i).現場管理費.被災地労働
            Next
        End If
        If mnExp.現場管理費.市街地特別.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 39, 0, i)
                gclsDataExp.Result = mtExpPer(i).現場管理費.市街地特別
            Next
        End If


        If mnExp.現場管理費.週休２日.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 46, 0, i)
                gclsDataExp.Result = mtExpPer(i).現場管理費.週休２日
            Next
        End If

        If mnExp.現場管理費.ICT.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 31, 0, i)
                gclsDataExp.Result = mtExpPer(i).現場管理費.ICT
            Next
        End If

        If mnExp.一般管理費.基本率.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 3, 0, i)
                gclsDataExp.Result = mtExpPer(i).一般管理費.基本率
            Next
        End If
        If mnExp.一般管理費.前払金.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 7, 0, i)
                gclsDataExp.Result = mtExpPer(i).一般管理費.前払金
            Next
        End If
        ' Code 40 is written only inside this block, so it appears only when the contract
        ' guarantee factor itself is used.
        If mnExp.一般管理費.契約保証.Used = True Then
            For i = 0 To 3
                gclsDataExp.Add(geExp, 10, 0, i)
                gclsDataExp.Result = mtExpPer(i).一般管理費.契約保証

                '常に書き込む。２種類のファイルをインポートできるようマヌーバーしておく
                gclsDataExp.Add(geExp, 40, 0, i)
                If mnExp.一般管理費.契約保証費別記.Used = True Then
                    gclsDataExp.Result = 1
                Else
                    gclsDataExp.Result = 0
                End If
                gclsDataExp.LclStr1 = ThatsNull(mnExp.一般管理費.契約保証費別記.Value)
            Next

            ' When the guarantee cost is listed separately, code 57 stores it as a full amount
            ' row, with the same layout as codes 51–54.
            If mnExp.一般管理費.契約保証費別記.Used Then

                For i = 0 To 3
                    gclsDataExp.Add(geExp, 57, 0, i)
                    gclsDataExp.Result = mtExpPer(i).一般管理費.契約保証
                    gclsDataExp.Total = mtExpPrice(i).契約保証費
                    gclsDataExp.Move = CDec(mtExpCalcMode(i).契約保証費)
                    gclsDataExp.LclStr1 = mn式(i).契約保証費.計算式
                    gclsDataExp.LclStr2 = mn式(i).契約保証費.説明
                    gclsDataExp.LclStr4 = ThatsNull(mtTargetPrice(i).工事原価)
                Next


            End If


        End If
        ' Result holds the Location setting, which is the same for all four indices. Total holds
        ' the original amount, and LclStr3 holds the outline amount as text.
        If mnExp.法定福利費.Used = True Then

            For i = 0 To 3

                gclsDataExp.Add(geExp, 44, 0, i)
                gclsDataExp.Result = CDec(mnExp.法定福利費.Location)
                gclsDataExp.Total = mtExpPer(i).法定福利費.PriceMoto
                gclsDataExp.Move = ThatsNullNum(mtExpCalcMode(i).法定福利費, 0)
                gclsDataExp.LclStr1 = mn式(i).法定福利費.計算式
                gclsDataExp.LclStr2 = mn式(i).法定福利費.説明
                gclsDataExp.LclStr3 = mtExpPer(i).法定福利費.PriceOutline.ToString()
            Next
        End If

        ' Codes 71 and 73 are decided per index and independently, so an index can have either,
        ' both or neither.
        For i = 0 To 3
            If mDisp.消費税前値引き(i).IsUsed = True Then
                gclsDataExp.Add(geExp, 71, 0, i)
                gclsDataExp.Result = mDisp.消費税前値引き(i).Per
                gclsDataExp.Total = mDisp.消費税前値引き(i).Total
                ' Only whether the text is present is stored: an empty sStr gives "0", and any
                ' other value gives "1".
                Select Case mDisp.消費税前値引き(i).sStr
                    Case "" : gclsDataExp.LclStr1 = "0"
                    Case Else : gclsDataExp.LclStr1 = "1"
                End Select
                gclsDataExp.LclStr2 = ThatsNullNum(mDisp.消費税前値引き(i).Method, 0).ToString
            End If

            If mn金額訂正の方法(i).Used = True Then
                gclsDataExp.Add(geExp, 73, 0, i)
                gclsDataExp.Result = CDec(mn金額訂正の方法(i).調整方法)
                gclsDataExp.Total = mn金額訂正の方法(i).金額
                gclsDataExp.LclStr1 = mn金額訂正の方法(i).工事価格.ToString
                gclsDataExp.LclStr2 = "金額訂正の方法"
            End If
        Next

        '機器間接費
        If mDisp.機器間接費.Value = True Then
            If mnExp.機器間接費.技術者間接費.Used = True Then
                For i = 0 To 3
                    gclsDataExp.Add(geExp, 58, 0, i)
                    gclsDataExp.Result = mtExpPer(i).機器間接費.技術者間接費
                    gclsDataExp.Total = mtExpPrice(i).技術者間接費
                    gclsDataExp.Move = CDec(mtExpCalcMode(i).技術者間接費)
                    gclsDataExp.LclStr1 = mn式(i).技術者間接費.計算式
                    gclsDataExp.LclStr2 = mn式(i).技術者間接費.説明

                    gclsDataExp.Add(geExp, 35, 0, i)
                    gclsDataExp.Result = mtExpPer(i).機器間接費.技術者間接費
                    gclsDataExp.Total = mtExpPer(i).機器間接費.技術者間接費SI

                Next
            End If
            If mnExp.機器間接費.機器管理費.Used = True Then
                For i = 0 To 3
                    gclsDataExp.Add(geExp, 59, 0, i)
                    gclsDataExp.Result = mtExpPer(i).機器間接費.機器管理費基本
                    gclsDataExp.Total = mtExpPrice(i).機器管理費
                    gclsDataExp.Move = CDec(mtExpCalcMode(i).機器管理費)
                    gclsDataExp.LclStr1 = mn式(i).機器管理費.計算式
                    gclsDataExp.LclStr2 = mn式(i).機器管理費.説明

                    gclsDataExp.Add(geExp, 36, 0, i)
                    gclsDataExp.Result = mtExpPer(i).機器間接費.機器管理費基本
                    gclsDataExp.Add(geExp, 37, 0, i)
                    gclsDataExp.Result = mtExpPer(i).機器間接費.機器管理補正
                Next
            End If
        End If
        ' Clearing Err here means a failure partway through leaves the rows written so far in
        ' place, and the caller is not told.
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Delegates to SetGridKousyuExpenssDetail and discards any error it raises.
    ''' </summary>
    Public Sub SetGridKousyuExpenss()
        On Error Resume Next


        SetGridKousyuExpenssDetail()

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' The six steps run in this order, and later steps may use what earlier ones loaded. Because
    ''' errors are swallowed, a failing step is skipped and the next one still runs.
    ''' </summary>
    Public Sub GoExpCalc1()
        On Error Resume Next

        Call Get_補正金額の取得()
        Call Get_経費環境の取得()
        Call Get_経費範囲の取得()
        Call Get_経費の補正率の取得()
        Call Get_積上金額の取得()
        Call Sum_Exp_機器間接費Init()

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Collapses each category's factors into one base slot, so that later scaling only has to
    ''' multiply that slot. The result is then copied into mtExpPerBefore, a single snapshot not
    ''' indexed by nMit, so it holds only the most recently saved index.
    ''' </summary>
    Public Sub GoExpCalc3_経費率の一時保存(ByVal nMit As Integer)
        On Error Resume Next

        With mtExpPer(nMit).共通仮設費
            ' The overall rate moves into the work-type slot, and every other factor is zeroed, so
            ' the total is carried by that one field.
            .工種区分 = .全体率
            .工事場所区分 = 0@
            .海上輸送 = 0@
            .維持補正 = 0@
            .大都市補正 = 0@
            .被災地労働 = 0@
            .市街地特別 = 0@
            .週休２日 = 0@
            .ICT = 0@

            mtExpPerBefore.共通仮設費.工種区分 = .工種区分
        End With

        With mtExpPer(nMit).ImageUp
            ' Example: a base of 1.5 with a location rate of 0.3 becomes 1.8, and the location
            ' rate is set to 0. A second call then adds 0 and changes nothing.
            .基本率 += .工事場所区分
            .工事場所区分 = 0@

            mtExpPerBefore.ImageUp.基本率 = .基本率
        End With

        With mtExpPer(nMit).現場管理費
            .工種区分 = .全体率
            .工事場所区分 = 0@
            .砂防補正 = 0@
            .時期補正 = 0@
            ' The first four factors are set to 0 and these five to 1, leaving the work-type slot
            ' to carry the overall rate.
            .大都市補正 = 1
            .被災地労働 = 1
            .市街地特別 = 1
            .週休２日 = 1
            .ICT = 1

            mtExpPerBefore.現場管理費.工種区分 = .工種区分

        End With

        With mtExpPer(nMit).一般管理費

            ' In electric-power mode the base is left unchanged, yet 前払金 is still set to 1 below,
            ' so that factor is dropped from the base.
            Select Case geExp
                Case GEnumExpCalcMode.eDenryoku
                    .基本率 = .基本率
                Case Else
                    If mnExp.一般管理費.契約保証費別記.Used = False Then
                        ' Example: base 7.0, 前払金 1.05 and guarantee 0.04 give 7.0 × 1.05 + 0.04 =
                        ' 7.39, and the guarantee is zeroed. When it is listed separately, the
                        ' guarantee stays in its own field and is scaled on its own.
                        .基本率 = .基本率 * .前払金 + .契約保証
                        .契約保証 = 0
                    Else
                        .基本率 = .基本率 * .前払金
                    End If
            End Select

            .前払金 = 1
            mtExpPerBefore.一般管理費.基本率 = .基本率
            mtExpPerBefore.一般管理費.契約保証 = .契約保証

        End With
        With mtExpPer(nMit).機器間接費
            ' The correction factor is multiplied into the basic machinery rate and then reset to
            ' 1.
            .機器管理費基本 = .機器管理費基本 * .機器管理補正
            .機器管理補正 = 1
            mtExpPerBefore.機器間接費.技術者間接費 = .技術者間接費
            mtExpPerBefore.機器間接費.技術者間接費SI = .技術者間接費SI
            mtExpPerBefore.機器間接費.機器管理費基本 = .機器管理費基本
        End With
        ' The original welfare amount is kept so that the scaling step can restore it rather than
        ' scale it.
        mtExpPerBefore.法定福利費.PriceMoto = mtExpPer(nMit).法定福利費.PriceMoto

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Every rate is rebuilt from the snapshot, not from its current value, so repeated calls with
    ''' different ratios do not compound. Example: a snapshot of 7.39 with cPer 0.9 passes 6.651 to
    ''' RoundDown with 2 decimals.
    ''' </summary>
    Public Sub GoExpCalc3_経費率を一定比率で落とす(ByVal nMit As Integer, cPer As Decimal)
        On Error Resume Next

        mtExpPer(nMit).共通仮設費.工種区分 = RoundDown(mtExpPerBefore.共通仮設費.工種区分 * cPer, 2)
        mtExpPer(nMit).ImageUp.基本率 = RoundDown(mtExpPerBefore.ImageUp.基本率 * cPer, 2)
        mtExpPer(nMit).現場管理費.工種区分 = RoundDown(mtExpPerBefore.現場管理費.工種区分 * cPer, 2)
        mtExpPer(nMit).一般管理費.基本率 = RoundDown(mtExpPerBefore.一般管理費.基本率 * cPer, 2)
        mtExpPer(nMit).一般管理費.契約保証 = RoundDown(mtExpPerBefore.一般管理費.契約保証 * cPer, 2)
        mtExpPer(nMit).機器間接費.技術者間接費 = RoundDown(mtExpPerBefore.機器間接費.技術者間接費 * cPer, 2)
        mtExpPer(nMit).機器間接費.技術者間接費SI = RoundDown(mtExpPerBefore.機器間接費.技術者間接費SI * cPer, 2)
        mtExpPer(nMit).機器間接費.機器管理費基本 = RoundDown(mtExpPerBefore.機器間接費.機器管理費基本 * cPer, 2)
        ' The welfare amount is not scaled. With Location 0 the original amount goes into Price;
        ' with any other value it goes into PriceOutline, and the other field is set to 0.
        If mnExp.法定福利費.Location = 0 Then
            mtExpPrice(nMit).法定福利費 = mtExpPerBefore.法定福利費.PriceMoto
            mtExpPer(nMit).法定福利費.Price = mtExpPerBefore.法定福利費.PriceMoto
            mtExpPer(nMit).法定福利費.PriceOutline = 0
        Else
            mtExpPrice(nMit).法定福利費 = mtExpPerBefore.法定福利費.PriceMoto
            mtExpPer(nMit).法定福利費.Price = 0
            mtExpPer(nMit).法定福利費.PriceOutline = mtExpPerBefore.法定福利費.PriceMoto
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Snapshots the three built-up amounts into the single shared m積上_Before, so it must be called
    ''' for the same index just before the scaling routine below.
    ''' </summary>
    Public Sub GoExpCalc2_金額訂正の積上の一時保存(ByVal nMit As Integer)
        On Error Resume Next

        m積上_Before.共通仮設費 = m積上(nMit).共通仮設費
        m積上_Before.現場管理費 = m積上(nMit).現場管理費
        m積上_Before.一般管理費 = m積上(nMit).一般管理費
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Rebuilds the amounts from the snapshot with GW_RoundDown to 0 digits. Example: 123456 × 0.95
    ''' passes 117283.2.
    ''' </summary>
    Public Sub GoExpCalc2_金額訂正の積上を一定比率で落とす(ByVal nMit As Integer, cPer As Decimal)
        On Error Resume Next

        m積上(nMit).共通仮設費 = GW_RoundDown(m積上_Before.共通仮設費 * cPer, 0)
        m積上(nMit).現場管理費 = GW_RoundDown(m積上_Before.現場管理費 * cPer, 0)
        m積上(nMit).一般管理費 = GW_RoundDown(m積上_Before.一般管理費 * cPer, 0)

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    Private Sub Get_積上金額の取得()
        On Error Resume Next
        Dim sBunrui As String
        Dim n As Integer
        Dim i As Integer
        Dim nGyou As Integer
        Dim nChk(2) As Boolean

        ' Any meSumFlg value other than these three leaves m積上 as it was.
        Select Case meSumFlg
            Case GEnumExpSumFlg.eMit, GEnumExpSumFlg.eTemp
                With FormHead.GridHead0
                    Array.Clear(nChk, 0, nChk.Length)
                    For nGyou = .Rows.Fixed To .Rows.Count - 1
                        ' Column 2 holds a code whose thousands band picks the category. Example:
                        ' 2150 calls Get_積上金額_Detail(1, row, 1), and a code such as 1999 or 4101
                        ' is ignored.
                        Select Case ThatsNullNum(.Item(nGyou, 2), 0)
                            Case 1101 To 1998
                                Call Get_積上金額_Detail(0, nGyou, 1)
                                nChk(0) = True
                            Case 2101 To 2998
                                Call Get_積上金額_Detail(1, nGyou, 1)
                                nChk(1) = True
                            Case 3101 To 3998
                                Call Get_積上金額_Detail(2, nGyou, 1)
                                nChk(2) = True
                        End Select
                    Next
                End With

            ' Reads each amount from a stored setting whose key joins the category number and the
            ' index. Example: n = 1 and i = 2 read "合算.積上12" into m積上(2).現場管理費, and a missing
            ' setting gives 0.
            Case GEnumExpSumFlg.eMultiple
                For n = 0 To 2
                    For i = 0 To 3
                        sBunrui = "合算.積上" & n & i
                        With m積上(i)
                            Select Case n
                                Case 0
                                    .共通仮設費 = GetDBSettingNumValue(GEnumSettingType.PrivateProfile, sBunrui, True, 0)
                                Case 1
                                    .現場管理費 = GetDBSettingNumValue(GEnumSettingType.PrivateProfile, sBunrui, True, 0)
                                Case 2
                                    .一般管理費 = GetDBSettingNumValue(GEnumSettingType.PrivateProfile, sBunrui, True, 0)
                            End Select
                        End With
                    Next
                Next
        End Select


        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Class
