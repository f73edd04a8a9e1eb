' Computes the cost layers of an estimate for one column index nMit, reading and writing shared
' per-index arrays: mtExpPrice holds amounts, mtExpPer rates, mtExpCalcMode whether each item is
' calculated or fixed, and m合算 a parallel set of combined amounts written only when m合算(nMit).合算
' is True. Equipment indirect cost (engineer indirect plus equipment management) feeds 工事原価, which
' feeds the general-management rate and amount; these, with contract guarantee and statutory
' welfare, feed 工事価格. Each step reads amounts that earlier steps left in these arrays, so they
' depend on that sequence. All but Sum_Exp_契約保証費 swallow runtime errors with On Error Resume Next
' and clear Err before returning.
Partial Class ClassExpKokudo
    '*****************************************************************************************************************************

    Private Sub Sum_Exp_機器間接費(nMit As Integer)
        ' bGoukei is simply True, so each "Case bGoukei" below means combined totals are on. In
        ' that case the amount is written to both mtExpPrice and m合算.
        Dim bGoukei As Boolean = True
        ' ※［機器間接費］を集計
        On Error Resume Next


        ' Runs only in Kokudo mode with equipment indirect cost switched on; otherwise the stored
        ' amounts are left as they are.
        If geExp <> GEnumExpCalcMode.eKokudo Then Exit Sub

        If Not mDisp.機器間接費.Value Then Exit Sub

        Dim dbl工事原価 As Decimal
        Dim Kikanaka1 As Decimal
        Dim Kikanaka2 As Decimal

        '国土交通省は、その工事原価(補正損率)等

        '技術者間接費
        '機器間接費のみ
        Select Case mtExpCalcMode(nMit).技術者間接費
            ' In fixed-price mode nothing is recomputed, so the entered mtExpPrice(nMit).技術者間接費 is
            ' used as-is in the total at the end.
            Case GEnumExpCalcFixedMode.eFixedPrice

            Case Else

                Dim dbl技術者間接費 As Decimal = 0

                ' The engineer base is the sum of Quant(nMit) times the row's price over every row
                ' of mclsGijyutusya. MoveFirst resets the cursor so an earlier pass can't leave it
                ' at EOF. E.g. rows of 2×300,000 and 1×400,000 give 1,000,000, which at a rate of
                ' 5 adds 50,000.
                dbl工事原価 = 0
                '直接小計に含めない
                mclsGijyutusya.MoveFirst()
                Do Until mclsGijyutusya.EOF
                    dbl工事原価 = dbl工事原価 + mclsGijyutusya.Quant(nMit) * mclsGijyutusya(nMit)
                    mclsGijyutusya.MoveNext()
                Loop
                Kikanaka1 = dbl工事原価 * mtExpPer(nMit).機器間接費.技術者間接費 * 0.01D
                dbl技術者間接費 = dbl技術者間接費 + Kikanaka1

                dbl工事原価 = 0
                ' The SI collection is summed the same way with its own rate, and both parts are
                ' added before a single RoundDown at position -3. Truncation therefore happens
                ' once on the sum, not per part.
                mclsGijyutusyaSI.MoveFirst()
                Do Until mclsGijyutusyaSI.EOF
                    dbl工事原価 = dbl工事原価 + mclsGijyutusyaSI.Quant(nMit) * mclsGijyutusyaSI(nMit)
                    mclsGijyutusyaSI.MoveNext()
                Loop
                Kikanaka2 = dbl工事原価 * mtExpPer(nMit).機器間接費.技術者間接費SI * 0.01D
                dbl技術者間接費 = dbl技術者間接費 + Kikanaka2

                dbl技術者間接費 = RoundDown(dbl技術者間接費, -3)


                Select Case m合算(nMit).合算
                    Case bGoukei
                        mtExpPrice(nMit).技術者間接費 = dbl技術者間接費
                        m合算(nMit).技術者間接費 = dbl技術者間接費
                    Case Else
                        mtExpPrice(nMit).技術者間接費 = dbl技術者間接費
                End Select
        End Select

        '=================================

        '機器管理費
        mtTargetPrice(nMit).機器単体費 = m補正(nMit).共通仮設費.機器単体費 * -1

        ' 機器単体費 is the negated value stored in the correction, so a negative stored figure becomes
        ' a positive base. In calc mode the base rate comes from three bands: at or below Field5
        ' it is Field1, above Field6 it is Field4, and between them it is Round(base^Field3 ×
        ' Field2, 2). E.g. base 1,000,000 with Field3 -0.1 and Field2 10 gives 10^-0.6 ≈ 0.2512
        ' and a rate of 2.51.
        If mtExpCalcMode(nMit).機器管理費 = GEnumExpCalcFixedMode.eCalc Then
            With 経費範囲.機器管理費

                If mtTargetPrice(nMit).機器単体費 <= .Field5 Then
                    '　機器単体費がField5以下の場合は一定率Field1%とする。
                    mtExpPer(nMit).機器間接費.機器管理費基本 = .Field1
                ElseIf mtTargetPrice(nMit).機器単体費 > .Field6 Then
                    '　機器単体費がField6を超える場合は、あらかじめテーブルに登録されている一定率を適用するものとする
                    mtExpPer(nMit).機器間接費.機器管理費基本 = .Field4
                Else
                    mtExpPer(nMit).機器間接費.機器管理費基本 = Round((mtTargetPrice(nMit).機器単体費 ^ CDbl(.Field3)) * .Field2, 2)
                End If
            End With
        End If

        ' The overall rate is base × correction, rounded to 2 places. It is computed before the
        ' fixed-price branch below, which resets the base and correction but does not recompute
        ' this overall rate.
        mtExpPer(nMit).機器間接費.機器管理費全体 = Round(mtExpPer(nMit).機器間接費.機器管理費基本 * mtExpPer(nMit).機器間接費.機器管理補正, 2)

        With mtExpPer(nMit).機器間接費

            Select Case mtExpCalcMode(nMit).機器管理費
                ' Fixed-price keeps the entered amount and back-derives the base rate as amount ÷
                ' unit cost × 100, rounded up to 2 places; e.g. 70,000 on 2,000,000 gives 3.5. The
                ' rate is 0 when the net construction cost truncates to zero or less, or when the
                ' unit cost is 0, which also avoids dividing by zero.
                Case GEnumExpCalcFixedMode.eFixedPrice
                    Select Case GW_RoundDown(mtTargetPrice(nMit).純工事費, 0)
                        Case Is > 0
                            If mtTargetPrice(nMit).機器単体費 <> 0 Then
                                .機器管理費基本 = RoundUp((mtExpPrice(nMit).機器管理費 / mtTargetPrice(nMit).機器単体費) * 100, 2)
                            Else
                                .機器管理費基本 = 0
                            End If
                        Case Else
                            .機器管理費基本 = 0
                    End Select
                    .機器管理補正 = 0

                ' Otherwise the amount is unit cost × overall rate %, truncated by RoundDown at
                ' position -3; e.g. 2,000,000 at 3.5 gives 70,000.
                Case Else
                    Select Case m合算(nMit).合算
                        Case bGoukei
                            mtExpPrice(nMit).機器管理費 = RoundDown((mtTargetPrice(nMit).機器単体費 * (.機器管理費全体 / 100)), -3)
                            m合算(nMit).機器管理費 = RoundDown((mtTargetPrice(nMit).機器単体費 * (.機器管理費全体 / 100)), -3)
                        Case Else
                            mtExpPrice(nMit).機器管理費 = RoundDown((mtTargetPrice(nMit).機器単体費 * (.機器管理費全体 / 100)), -3)
                    End Select
            End Select
        End With
        Select Case m合算(nMit).合算
            Case bGoukei
                ' Equipment indirect cost is the sum of the two parts. The combined side adds the
                ' m合算 parts, which this method leaves unwritten for any part that is in
                ' fixed-price mode.
                mtExpPrice(nMit).機器間接費 = mtExpPrice(nMit).技術者間接費 + mtExpPrice(nMit).機器管理費
                m合算(nMit).機器間接費 = m合算(nMit).技術者間接費 + m合算(nMit).機器管理費
            Case Else
                mtExpPrice(nMit).機器間接費 = mtExpPrice(nMit).技術者間接費 + mtExpPrice(nMit).機器管理費
        End Select

        ' Clears any error skipped by On Error Resume Next so Err.Number is not left set for later
        ' code.
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub CalcKoujigenka(nMit As Integer)
        '工事原価
        Dim bGoukei As Boolean = True
        On Error Resume Next
        Select Case m合算(nMit).合算
            Case bGoukei
                ' 工事原価 is net construction cost + site management + stacked site management (m積上)
                ' + equipment indirect. The same m積上 value is added to both the column total and
                ' the combined total.
                mtExpPrice(nMit).工事原価 = mtExpPrice(nMit).純工事費 + mtExpPrice(nMit).現場管理費 + m積上(nMit).現場管理費 + mtExpPrice(nMit).機器間接費
                m合算(nMit).工事原価 = m合算(nMit).純工事費 + m合算(nMit).現場管理費 + m積上(nMit).現場管理費 + m合算(nMit).機器間接費
            Case Else
                mtExpPrice(nMit).工事原価 = mtExpPrice(nMit).純工事費 + mtExpPrice(nMit).現場管理費 + m積上(nMit).現場管理費 + mtExpPrice(nMit).機器間接費
        End Select
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub CalcIppanKanri(nMit As Integer)
        '一般管理費
        Dim bGoukei As Boolean = True
        Dim dRows() As DataRow
        On Error Resume Next
        Select Case m合算(nMit).合算
            Case bGoukei
                ' The rate band below is chosen from mtTargetPriceGassan(nMit).工事原価, which holds
                ' the combined cost when combining is on and this column's own cost otherwise. The
                ' amounts further down are based on mtTargetPrice(nMit).工事原価.
                mtTargetPriceGassan(nMit).工事原価 = m合算(nMit).工事原価
            Case Else

                mtTargetPriceGassan(nMit).工事原価 = mtExpPrice(nMit).工事原価
        End Select


        Get_処分費_一般管理費(nMit)
        ' Only calc mode derives the base rate; other modes keep the base rate already stored in
        ' mtExpPer.
        If mtExpCalcMode(nMit).一般管理費 = GEnumExpCalcFixedMode.eCalc Then

            With 経費範囲.一般管理費
                ' For Nexco, a cost above Field6 loads a second parameter row from dtExp (Big =
                ' current mode, Mdl 3, Sml 3), with missing cells read as 0. The values overwrite
                ' the shared 経費範囲.一般管理費 fields, so they persist for later calls, and the band
                ' tests below use the new Field5 and Field6.
                If geExp = GEnumExpCalcMode.eNexco Then
                    If mtTargetPriceGassan(nMit).工事原価 > .Field6 Then
                        dRows = dtExp.Select("[Big] = " & geExp & " AND [Mdl] = 3 AND [Sml] = 3;")
                        If dRows IsNot Nothing AndAlso dRows.Length > 0 Then
                            .Field1 = ThatsNullNum(dRows(0).Item("Field1"), 0)
                            .Field2 = ThatsNullNum(dRows(0).Item("Field2"), 0)
                            .Field3 = ThatsNullNum(dRows(0).Item("Field3"), 0)
                            .Field4 = ThatsNullNum(dRows(0).Item("Field4"), 0)
                            .Field5 = ThatsNullNum(dRows(0).Item("Field5"), 0)
                            .Field6 = ThatsNullNum(dRows(0).Item("Field6"), 0)
                        End If
                    End If
                End If
                ' Three bands: at or below Field5 the rate is Field1; up to Field6 it is
                ' Round(log10(cost) × Field2 + Field3, 2); above Field6 it is Field4. E.g. a cost
                ' of 100,000,000 has log10 8, so with Field2 -2 and Field3 30 the rate is 14.
                If mtTargetPriceGassan(nMit).工事原価 <= .Field5 Then
                    '工事原価がField5以下の場合は一定率Field1%とする。
                    mtExpPer(nMit).一般管理費.基本率 = .Field1

                ElseIf mtTargetPriceGassan(nMit).工事原価 <= .Field6 Then
                    '経費計算式 Field2 * Log(mtTargetPriceGassan(nMit).工事原価) / Log(10) + Field3
                    mtExpPer(nMit).一般管理費.基本率 = Round((Math.Log(mtTargetPriceGassan(nMit).工事原価) / Math.Log(10)) * .Field2 + .Field3, 2)

                Else
                    ' Field6を超える場合は一定率Field4とする
                    mtExpPer(nMit).一般管理費.基本率 = .Field4
                End If
            End With
        End If

        ' Called before 全体率 is built, because the guarantee rate it sets is added into 全体率 when
        ' the guarantee is not listed separately.
        Sum_Exp_契約保証費(nMit)

        With mtExpPer(nMit).一般管理費
            Select Case mtExpCalcMode(nMit).一般管理費
                ' Fixed-price keeps the entered amount and back-derives the base rate against
                ' mtTargetPrice's cost, rounded up to 2 places; the > 0 guard tests mtExpPrice's
                ' cost. 前払金 is forced to 1, and the guarantee rate is zeroed when not separate, so
                ' 全体率 equals the base rate.
                Case GEnumExpCalcFixedMode.eFixedPrice
                    '金額が入ったときは契約保証は０％前払０％
                    Select Case mtExpPrice(nMit).工事原価
                        Case Is > 0
                            .基本率 = RoundUp((mtExpPrice(nMit).一般管理費 / mtTargetPrice(nMit).工事原価) * 100, 2)
                        Case Else
                            .基本率 = 0
                    End Select
                    If Not mnExp.一般管理費.契約保証費別記.Used Then
                        .全体率 = .基本率
                        .前払金 = 1
                        .契約保証 = 0
                    Else
                        .全体率 = .基本率
                        .前払金 = 1
                    End If

                    '0をもとめる　丸めたのが金額
                    mtExpPrice(nMit).一般管理費合算用調整前 = mtExpPrice(nMit).一般管理費

                    ' With this option on, the amount is reduced by the gap between the raw price
                    ' total and that total rounded by the 工事価格 setting, so the total lands on the
                    ' rounded value. E.g. a total of 12,345,678 that rounds to 12,345,000 takes
                    ' 678 off 一般管理費.
                    If mbIppanFixedPriceRound = True Then
                        mtExpPrice(nMit).一般管理費 = mtExpPrice(nMit).一般管理費 - ((mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 + mtExpPrice(nMit).契約保証費 + mtExpPrice(nMit).法定福利費) - RoundExpPrice(mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 + mtExpPrice(nMit).契約保証費 + mtExpPrice(nMit).法定福利費, -mDisp.工事価格の切捨.Pos(nMit), mDisp.工事価格の切捨.Kind(nMit)))
                        mtExpPrice(nMit).一般管理費調整 = 0
                    End If
                Case Else
                    '@1008
                    If .前払金 = 0 Then .前払金 = 1

                    ' 全体率 is the base rate, multiplied by 前払金 and rounded to 2 places only when
                    ' 前払金 is used. The guarantee rate is added only when the guarantee is not
                    ' listed separately. E.g. base 10, 前払金 1.05 and guarantee 0.04 give 10.5 +
                    ' 0.04 = 10.54.
                    If Not mnExp.一般管理費.契約保証費別記.Used Then
                        If mnExp.一般管理費.前払金.Used Then
                            .全体率 = Round(.基本率 * .前払金, 2) + .契約保証
                        Else
                            .全体率 = .基本率 + .契約保証
                        End If

                    Else
                        If mnExp.一般管理費.前払金.Used Then
                            .全体率 = Round(.基本率 * .前払金, 2)
                        Else
                            .全体率 = .基本率
                        End If

                    End If

                    Dim dIppanGassanTyoseimaeKingaku As Decimal

                    Select Case m合算(nMit).合算
                        Case bGoukei
                            Select Case geExp
                                ' Nexco and Kokudo round the amount by the 一般管理費 position and kind
                                ' settings; other modes truncate with GW_RoundDown at position 0.
                                Case GEnumExpCalcMode.eNexco, GEnumExpCalcMode.eKokudo
                                    'm
                                    '0をもとめる　丸めたのが金額
                                    mtExpPrice(nMit).一般管理費 = RoundExpPrice(mtTargetPrice(nMit).工事原価 * (.全体率 / 100), -mDisp.一般管理費の切捨.Pos(nMit), mDisp.一般管理費の切捨.Kind(nMit))
                                    m合算(nMit).一般管理費 = RoundExpPrice(mtTargetPrice(nMit).工事原価 * (.全体率 / 100), -mDisp.一般管理費の切捨.Pos(nMit), mDisp.一般管理費の切捨.Kind(nMit))
                                Case Else
                                    'L
                                    mtExpPrice(nMit).一般管理費 = GW_RoundDown(mtTargetPrice(nMit).工事原価 * (.全体率 / 100), 0)
                                    m合算(nMit).一般管理費 = GW_RoundDown(mtTargetPrice(nMit).工事原価 * (.全体率 / 100), 0)
                            End Select

                            '添付だった


                            If mDisp.bTotalRoundAdd(nMit) = True Then

                                ' With bTotalRoundAdd, the price total's rounding gap is absorbed
                                ' into 一般管理費 and the adjustment is 0. Otherwise the amount stays
                                ' and the gap goes to 一般管理費調整, which CalcKoujikakaku subtracts.
                                ' The combined-side totals leave out 法定福利費.
                                mtExpPrice(nMit).一般管理費 = mtExpPrice(nMit).一般管理費 - ((mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 + mtExpPrice(nMit).契約保証費 + mtExpPrice(nMit).法定福利費) - RoundExpPrice(mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 + mtExpPrice(nMit).契約保証費 + mtExpPrice(nMit).法定福利費, -mDisp.工事価格の切捨.Pos(nMit), mDisp.工事価格の切捨.Kind(nMit)))

                                m合算(nMit).一般管理費 = m合算(nMit).一般管理費 - ((m合算(nMit).工事原価 + m合算(nMit).一般管理費 + m積上(nMit).一般管理費 + m合算(nMit).契約保証費) - RoundExpPrice(m合算(nMit).工事原価 + m合算(nMit).一般管理費 + m積上(nMit).一般管理費 + m合算(nMit).契約保証費, -mDisp.工事価格の切捨.Pos(nMit), mDisp.工事価格の切捨.Kind(nMit)))
                                mtExpPrice(nMit).一般管理費調整 = 0
                                m合算(nMit).一般管理費調整 = 0
                            Else
                                mtExpPrice(nMit).一般管理費調整 = (mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 + mtExpPrice(nMit).契約保証費 + mtExpPrice(nMit).法定福利費) - RoundExpPrice(mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 + mtExpPrice(nMit).契約保証費 + mtExpPrice(nMit).法定福利費, -mDisp.工事価格の切捨.Pos(nMit), mDisp.工事価格の切捨.Kind(nMit))
                                m合算(nMit).一般管理費調整 = (m合算(nMit).工事原価 + m合算(nMit).一般管理費 + m積上(nMit).一般管理費 + m合算(nMit).契約保証費) - RoundExpPrice(m合算(nMit).工事原価 + m合算(nMit).一般管理費 + m積上(nMit).一般管理費 + m合算(nMit).契約保証費, -mDisp.工事価格の切捨.Pos(nMit), mDisp.工事価格の切捨.Kind(nMit))
                            End If

                        ' Same calculation, but only this column's amounts are written and m合算 is
                        ' left untouched.
                        Case Else

                            Select Case geExp
                                Case GEnumExpCalcMode.eNexco, GEnumExpCalcMode.eKokudo
                                    'm
                                    '0をもとめる　丸めたのが金額
                                    mtExpPrice(nMit).一般管理費 = RoundExpPrice(mtTargetPrice(nMit).工事原価 * (.全体率 / 100), -mDisp.一般管理費の切捨.Pos(nMit), mDisp.一般管理費の切捨.Kind(nMit))
                                Case Else
                                    'L
                                    mtExpPrice(nMit).一般管理費 = GW_RoundDown(mtTargetPrice(nMit).工事原価 * (.全体率 / 100), 0)
                            End Select
                            If mDisp.bTotalRoundAdd(nMit) = True Then

                                mtExpPrice(nMit).一般管理費 = mtExpPrice(nMit).一般管理費 - ((mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 + mtExpPrice(nMit).契約保証費 + mtExpPrice(nMit).法定福利費) - RoundExpPrice(mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 + mtExpPrice(nMit).契約保証費 + mtExpPrice(nMit).法定福利費, -mDisp.工事価格の切捨.Pos(nMit), mDisp.工事価格の切捨.Kind(nMit)))
                                mtExpPrice(nMit).一般管理費調整 = 0

                            Else
                                mtExpPrice(nMit).一般管理費調整 = (mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 + mtExpPrice(nMit).契約保証費 + mtExpPrice(nMit).法定福利費) - RoundExpPrice(mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 + mtExpPrice(nMit).契約保証費 + mtExpPrice(nMit).法定福利費, -mDisp.工事価格の切捨.Pos(nMit), mDisp.工事価格の切捨.Kind(nMit))

                            End If
                    End Select


                    ' 一般管理費合算用調整前 holds the amount at the base rate (times 前払金 when used), without
                    ' the guarantee rate and before any rounding-gap adjustment. It uses the same
                    ' rounding as the main amount.
                    If mnExp.一般管理費.前払金.Used Then
                        dIppanGassanTyoseimaeKingaku = Round(.基本率 * .前払金, 2)
                    Else
                        dIppanGassanTyoseimaeKingaku = .基本率
                    End If

                    Select Case geExp
                        Case GEnumExpCalcMode.eNexco, GEnumExpCalcMode.eKokudo
                            'm
                            '0をもとめる　丸めたのが金額
                            mtExpPrice(nMit).一般管理費合算用調整前 = RoundExpPrice(mtTargetPrice(nMit).工事原価 * (dIppanGassanTyoseimaeKingaku / 100), -mDisp.一般管理費の切捨.Pos(nMit), mDisp.一般管理費の切捨.Kind(nMit))
                        Case Else
                            'L
                            mtExpPrice(nMit).一般管理費合算用調整前 = GW_RoundDown(mtTargetPrice(nMit).工事原価 * (dIppanGassanTyoseimaeKingaku / 100), 0)
                    End Select

            End Select
        End With
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The guarantee is computed only when it is listed separately; otherwise both amounts are
    ''' zeroed and its rate goes into 全体率 in CalcIppanKanri.
    ''' </summary>
    Private Sub Sum_Exp_契約保証費(nMit As Integer)
        '契約保証費
        If mnExp.一般管理費.契約保証費別記.Used Then
            Select Case mtExpCalcMode(nMit).契約保証費
                ' Fixed-price back-derives the rate from the entered amount, rounded up to 2
                ' places; m合算 is not written in this mode.
                Case GEnumExpCalcFixedMode.eFixedPrice
                    Select Case mtExpPrice(nMit).工事原価
                        Case Is > 0
                            mtExpPer(nMit).一般管理費.契約保証 = RoundUp((mtExpPrice(nMit).契約保証費 / mtTargetPrice(nMit).工事原価) * 100, 2)
                        Case Else
                            mtExpPer(nMit).一般管理費.契約保証 = 0
                    End Select
                ' Calc and fixed-rate modes compute amount = cost × rate %, truncated at the
                ' position held in 契約保証費別記.Value.
                Case GEnumExpCalcFixedMode.eCalc, GEnumExpCalcFixedMode.eFixedPer
                    '0となる値を求める
                    mtExpPrice(nMit).契約保証費 = GW_RoundDown(mtTargetPrice(nMit).工事原価 * (mtExpPer(nMit).一般管理費.契約保証 / 100), mnExp.一般管理費.契約保証費別記.Value)
                    m合算(nMit).契約保証費 = GW_RoundDown(mtTargetPrice(nMit).工事原価 * (mtExpPer(nMit).一般管理費.契約保証 / 100), mnExp.一般管理費.契約保証費別記.Value)
                    ' With a nonzero rate and a negative position, an amount that truncates to 0
                    ' is raised to one unit of that position, 10^-Value; e.g. Value -3 gives
                    ' 1,000.
                    If mtExpPer(nMit).一般管理費.契約保証 <> 0 AndAlso mnExp.一般管理費.契約保証費別記.Value < 0 Then
                        If mtExpPrice(nMit).契約保証費 = 0 Then mtExpPrice(nMit).契約保証費 = ThatsNullNum(10 ^ -mnExp.一般管理費.契約保証費別記.Value, 0)

                        If m合算(nMit).契約保証費 = 0 Then m合算(nMit).契約保証費 = ThatsNullNum(10 ^ -mnExp.一般管理費.契約保証費別記.Value, 0)

                    End If
            End Select
        Else
            mtExpPrice(nMit).契約保証費 = 0
            m合算(nMit).契約保証費 = 0
        End If
    End Sub

    Private Sub Sum_Exp_法定福利費(nMit As Integer)
        '法定福利費
        On Error Resume Next

        ' When statutory welfare is off, all three stored values are zeroed so no later sum picks
        ' up a stale figure.
        If Not mnExp.法定福利費.Used Then
            mtExpPrice(nMit).法定福利費 = 0
            mtExpPer(nMit).法定福利費.Price = 0
            mtExpPer(nMit).法定福利費.PriceOutline = 0
        Else

            ' dHoutei has slots 0 to 3 and is indexed by nMit, so nMit is expected in that range.
            Const cnummax As Byte = 3
            Dim dHoutei(cnummax) As Decimal

            ' For single or temporary estimates, calc mode yields 0; other modes keep the entered
            ' amount and label it as direct input. Combined estimates read the value from the 合算
            ' database setting keyed by column, defaulting to 0. Any other flag leaves 0.
            Select Case meSumFlg
                Case GEnumExpSumFlg.eMit, GEnumExpSumFlg.eTemp
                    Select Case mtExpCalcMode(nMit).法定福利費
                        Case GEnumExpCalcFixedMode.eCalc
                            dHoutei(nMit) = 0
                        Case Else
                            dHoutei(nMit) = mtExpPrice(nMit).法定福利費
                            mn式(nMit).法定福利費.計算式 = TenChaun(dHoutei(nMit))
                            mn式(nMit).法定福利費.説明 = "（直接入力）"

                    End Select

                Case GEnumExpSumFlg.eMultiple
                    dHoutei(nMit) = GetDBSettingNumValue(GEnumSettingType.eDBSetting_Gassan, "合算.法定福利費" & nMit, True, 0)
                    mn式(nMit).法定福利費.計算式 = TenChaun(dHoutei(nMit))
                    mn式(nMit).法定福利費.説明 = "（集計結果）"
            End Select


            ' Location 0 puts the amount inside the price, where it enters the 工事価格 sum. Any other
            ' location zeroes it there and shows it only as PriceOutline.
            If mnExp.法定福利費.Location = 0 Then
                mtExpPrice(nMit).法定福利費 = dHoutei(nMit)
                mtExpPer(nMit).法定福利費.Price = dHoutei(nMit)
                mtExpPer(nMit).法定福利費.PriceOutline = 0
            Else
                mtExpPrice(nMit).法定福利費 = 0
                mtExpPer(nMit).法定福利費.Price = 0
                mtExpPer(nMit).法定福利費.PriceOutline = dHoutei(nMit)
            End If
        End If
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub CalcKoujikakaku(nMit As Integer)
        '工事価格
        On Error Resume Next

        ' 工事価格 is 工事原価 + 一般管理費 + stacked 一般管理費 + guarantee + statutory welfare, less the gap in
        ' 一般管理費調整, so those amounts must already be set. Fixed-price switches the amount
        ' correction off. Both branches subtract the pre-tax discount AllowCur last.
        Select Case mtExpCalcMode(nMit).一般管理費
            Case GEnumExpCalcFixedMode.eFixedPrice


                mtExpPrice(nMit).工事価格 = (mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 + mtExpPrice(nMit).契約保証費 + mtExpPrice(nMit).法定福利費) - mtExpPrice(nMit).一般管理費調整
                mn金額訂正の方法(nMit).Used = False
                '消費税調整
                mtExpPrice(nMit).工事価格 = mtExpPrice(nMit).工事価格 - mDisp.消費税前値引き(nMit).AllowCur
            Case Else
                mtExpPrice(nMit).工事価格 = (mtExpPrice(nMit).工事原価 + mtExpPrice(nMit).一般管理費 + m積上(nMit).一般管理費 + mtExpPrice(nMit).契約保証費 + mtExpPrice(nMit).法定福利費) - mtExpPrice(nMit).一般管理費調整

                ' A correction is kept only while the computed price equals the price it was
                ' recorded against. Any change disables it and zeroes its amount, so no stale
                ' correction is added.
                If mtExpPrice(nMit).工事価格 <> mn金額訂正の方法(nMit).工事価格 Then
                    mn金額訂正の方法(nMit).Used = False
                    mn金額訂正の方法(nMit).金額 = 0 '添付の１個しか含めない問題修正
                End If

                ' With eAddKeihi the correction is also added to 一般管理費, keeping the breakdown in
                ' line with the corrected price. The amount is added to 工事価格 whatever the mode, so
                ' a zero amount has no effect.
                If mn金額訂正の方法(nMit).調整方法 = GEnumExpAutoCorrectAdjustMode.eAddKeihi Then
                    mtExpPrice(nMit).一般管理費 = mtExpPrice(nMit).一般管理費 + mn金額訂正の方法(nMit).金額

                End If

                mtExpPrice(nMit).工事価格 = mtExpPrice(nMit).工事価格 + mn金額訂正の方法(nMit).金額


                '消費税調整
                mtExpPrice(nMit).工事価格 = mtExpPrice(nMit).工事価格 - mDisp.消費税前値引き(nMit).AllowCur
        End Select
        If Err.Number Then Err.Clear()
    End Sub

End Class
