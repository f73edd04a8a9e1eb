' Computes, for the estimate at index nMit, an expense amount (the ImageUp item), the net
' construction cost (純工事費) and the site management cost (現場管理費), writing rates into mtExpPer and
' amounts into mtExpPrice, with parallel figures in m合算 when that estimate is combined (合算). Each
' step builds a base amount from direct cost plus the correction fields of m補正. Unless the amount
' was entered as a fixed price, it then looks up a basic rate in the 経費範囲 bands, turns it into an
' overall rate and applies that rate to the base as a rounded amount. CalcJyunkouji reads the
' ImageUp amounts that Sum_Exp_ImageUp writes, and CalcGenbakanri reads the 純工事費 that
' CalcJyunkouji writes, so for one nMit they must run in that order. Every routine uses On Error
' Resume Next, so a failing statement is skipped and its target keeps the value it held before.
Option Strict Off
Option Explicit On

Imports BaseDefine
Imports KRSV
Imports EldeBex.Define
Imports EldeBex.DB

Partial Friend Class ClassExpKokudo

    ''' <summary>
    ''' Decimal zero and one; in CalcGenbakanri a correction factor equal to C0 is treated as unset
    ''' and replaced by C1, the neutral multiplier, so it cannot zero out a product.
    ''' </summary>
    Private Const C0 As Decimal = 0D, C1 As Decimal = 1D

    ''' <summary>
    ''' Fills mtTargetPriceGassan(nMit).ImageUp, the amount that selects the rate band, then the
    ''' rate in mtExpPer(nMit).ImageUp and the amount in mtExpPrice(nMit).ImageUp, plus
    ''' m合算(nMit).ImageUp for a combined estimate. Nothing is changed when the ImageUp item is
    ''' switched off in mDisp.
    ''' </summary>
    Private Sub Sum_Exp_ImageUp(nMit As Integer)
        ' 異常時は次に行く
        On Error Resume Next
        ' Amount that selects the band; for the harbour mode it is the stored base plus 事業損失防止費.
        Dim dblNOSHGEN As Decimal

        If mDisp.ImageUp.Value = False Then
            Exit Sub
        End If

        ' A combined estimate takes its band amount from the combined direct cost, and any other
        ' estimate from its own direct cost. The eight 共通仮設費 corrections are then added, and the
        ' disposal cost already inside direct cost is subtracted.
        Select Case m合算(nMit).合算
            Case True
                mtTargetPriceGassan(nMit).ImageUp = m合算(nMit).直接工事費
            Case Else
                mtTargetPriceGassan(nMit).ImageUp = mtExpPrice(nMit).直接工事費
        End Select
        mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + m補正(nMit).共通仮設費.桁等購入
        mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + m補正(nMit).共通仮設費.支給品
        mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + m補正(nMit).共通仮設費.機器単体費
        mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + m補正(nMit).共通仮設費.工場製作原価
        mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + m補正(nMit).共通仮設費.土壌調査等費
        mtTargetPriceGassan(nMit).ImageUp += m補正(nMit).共通仮設費.現場発生材
        mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + m補正(nMit).共通仮設費.管材費
        mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp + m補正(nMit).共通仮設費.補正額
        mtTargetPriceGassan(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp - m補正(nMit).処分費.直工内処分費

        '************************************************************************
        '経費率の計算 ----
        '************************************************************************
        If (mDisp.ImageUp.Value = True) And _
           (mtExpCalcMode(nMit).ImageUp <> MdlExpCalc.GEnumExpCalcFixedMode.eFixedPrice) Then

            ' Band lookup: up to Field5 the fixed rate Field1, up to Field6 the curve Round(amount
            ' ^ Field3 * Field2, 2), above Field6 the fixed rate Field4. A fixed-price entry skips
            ' the lookup, because its rate is back-calculated below.
            If mtExpCalcMode(nMit).ImageUp = mdlMe.GEnumExpCalcMode.eKokudo Then

                With 経費範囲.ImageUp
                    Select Case geExp
                        ' Composite types always take Field4, whatever the amount.
                        Case mdlMe.GEnumExpCalcMode.eCompositType_A To mdlMe.GEnumExpCalcMode.eCompositType_E ' 複合型
                            mtExpPer(nMit).ImageUp.基本率 = .Field4
                        ' The harbour mode has no zero guard, so a zero or negative amount lands
                        ' in the Field1 band whenever it is at or below Field5.
                        Case mdlMe.GEnumExpCalcMode.eKouwan ' 港湾
                            dblNOSHGEN = mtTargetPriceGassan(nMit).ImageUp + m補正(nMit).共通仮設費.事業損失防止費
                            Select Case dblNOSHGEN
                                Case Is <= .Field5
                                    mtExpPer(nMit).ImageUp.基本率 = .Field1
                                Case Is <= .Field6
                                    mtExpPer(nMit).ImageUp.基本率 = Round((dblNOSHGEN ^ CDbl(.Field3) * .Field2), 2)
                                Case Else
                                    mtExpPer(nMit).ImageUp.基本率 = .Field4
                            End Select
                        Case Else
                            dblNOSHGEN = mtTargetPriceGassan(nMit).ImageUp
                            Select Case dblNOSHGEN
                                ' A zero or negative base gives a basic rate of zero instead of
                                ' Field1.
                                Case Is <= 0
                                    mtExpPer(nMit).ImageUp.基本率 = 0
                                Case Is <= .Field5
                                    mtExpPer(nMit).ImageUp.基本率 = .Field1
                                Case Is <= .Field6
                                    mtExpPer(nMit).ImageUp.基本率 = Round((dblNOSHGEN ^ CDbl(.Field3) * .Field2), 2)
                                Case Else
                                    mtExpPer(nMit).ImageUp.基本率 = .Field4
                            End Select
                    End Select
                End With
            End If
        End If

        Select Case mtExpCalcMode(nMit).ImageUp

            ' For a fixed-price entry the amount already in mtExpPrice is kept and the rate is
            ' derived from it. With an amount of 500,000 on a base of 20,000,000 the overall rate
            ' is RoundUp(2.5, 2) = 2.5.
            Case MdlExpCalc.GEnumExpCalcFixedMode.eFixedPrice       ' 実額入力

                mtTargetPrice(nMit).ImageUp = mtTargetPriceGassan(nMit).ImageUp

                ' 全体率の計算
                If mnExp.ImageUp.基本率.Value = 1 And mtTargetPrice(nMit).直接工事費 > 0 And mtTargetPrice(nMit).ImageUp <> 0 Then
                    ' The rate is derived only when the 基本率 option is 1, the direct cost is
                    ' positive and the base is nonzero, which also keeps the division from
                    ' dividing by zero; in every other case the rate is 0.
                    mtExpPer(nMit).ImageUp.全体率 = RoundUp((mtExpPrice(nMit).ImageUp) / mtTargetPrice(nMit).ImageUp * 100, 2)
                Else
                    mtExpPer(nMit).ImageUp.全体率 = 0
                End If

                ' 基本率に全体率をセット
                mtExpPer(nMit).ImageUp.基本率 = mtExpPer(nMit).ImageUp.全体率

                ' The basic rate mirrors the derived overall rate and the site-location addition
                ' is cleared, so 基本率 + 工事場所区分 still equals 全体率, as it does in the calculated
                ' branch.
                mtExpPer(nMit).ImageUp.工事場所区分 = 0

            Case Else

                ' With the 基本率 option at 0 the amounts are forced to zero in the final Else.
                ' Otherwise the overall rate is the basic rate plus the site-location addition,
                ' e.g. 3.2 + 0.5 = 3.7.
                If mnExp.ImageUp.基本率.Value <> 0 Then
                    ' 全体率の計算
                    mtExpPer(nMit).ImageUp.全体率 = mtExpPer(nMit).ImageUp.基本率 + mtExpPer(nMit).ImageUp.工事場所区分

                    ' The base the rate is applied to is rebuilt here rather than copied from
                    ' mtTargetPriceGassan. The harbour mode uses only direct cost less disposal
                    ' cost, while other modes repeat the same corrections. m合算 gets the combined
                    ' version in both cases, even when the estimate is not combined.
                    Select Case geExp
                        Case mdlMe.GEnumExpCalcMode.eKouwan      ' 港湾
                            mtTargetPrice(nMit).ImageUp = mtExpPrice(nMit).直接工事費 - m補正(nMit).処分費.直工内処分費
                            ' 補正
                            m合算(nMit).ImageUp = m合算(nMit).直接工事費 - m補正(nMit).処分費.直工内処分費
                        Case Else
                            mtTargetPrice(nMit).ImageUp = mtExpPrice(nMit).直接工事費
                            ' 補正
                            mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.桁等購入
                            mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.支給品
                            mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.機器単体費
                            mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.工場製作原価
                            mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.土壌調査等費
                            mtTargetPrice(nMit).ImageUp += m補正(nMit).共通仮設費.現場発生材
                            mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.管材費
                            mtTargetPrice(nMit).ImageUp = mtTargetPrice(nMit).ImageUp + m補正(nMit).共通仮設費.補正額
                            ' 処分費 再計上
                            mtTargetPrice(nMit).ImageUp += -m補正(nMit).処分費.直工内処分費

                            m合算(nMit).ImageUp = m合算(nMit).直接工事費
                            ' 補正
                            m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.桁等購入
                            m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.支給品
                            m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.機器単体費
                            m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.工場製作原価
                            m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.土壌調査等費
                            m合算(nMit).ImageUp += m補正(nMit).共通仮設費.現場発生材
                            m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.管材費
                            m合算(nMit).ImageUp = m合算(nMit).ImageUp + m補正(nMit).共通仮設費.補正額
                            ' 処分費 再計上
                            m合算(nMit).ImageUp += -m補正(nMit).処分費.直工内処分費
                    End Select

                    ' 最大額補正
                    Select Case geExp
                        ' For these modes both bases are capped at the top band limit Field6, so
                        ' an amount above it earns no more than the rate times Field6. The
                        ' water-supply mode and any mode not listed stay uncapped.
                        Case mdlMe.GEnumExpCalcMode.eKokudo, mdlMe.GEnumExpCalcMode.eTosi, mdlMe.GEnumExpCalcMode.eNexco, _
                             mdlMe.GEnumExpCalcMode.eTotikairyo, mdlMe.GEnumExpCalcMode.eRindou
                            If mtTargetPrice(nMit).ImageUp > 経費範囲.ImageUp.Field6 Then
                                mtTargetPrice(nMit).ImageUp = 経費範囲.ImageUp.Field6
                            End If

                            If m合算(nMit).ImageUp > 経費範囲.ImageUp.Field6 Then
                                m合算(nMit).ImageUp = 経費範囲.ImageUp.Field6
                            End If

                        Case mdlMe.GEnumExpCalcMode.eSuidou
                    End Select

                    ' The amount is the rate, as a percentage, of the capped base, passed to
                    ' RoundDown with -3 digits; a zero or negative base yields zero.
                    If mtTargetPrice(nMit).ImageUp > 0 Then
                        ' A non-combined estimate leaves m合算(nMit).ImageUp holding the base built
                        ' above, not a rate-applied amount.
                        Select Case m合算(nMit).合算
                            Case True
                                mtExpPrice(nMit).ImageUp = RoundDown(mtTargetPrice(nMit).ImageUp * (mtExpPer(nMit).ImageUp.全体率 / 100), -3)
                                m合算(nMit).ImageUp = RoundDown(m合算(nMit).ImageUp * (mtExpPer(nMit).ImageUp.全体率 / 100), -3)
                            Case Else
                                mtExpPrice(nMit).ImageUp = RoundDown(mtTargetPrice(nMit).ImageUp * (mtExpPer(nMit).ImageUp.全体率 / 100), -3)
                        End Select
                    Else
                        Select Case m合算(nMit).合算
                            Case True
                                mtExpPrice(nMit).ImageUp = C0
                                m合算(nMit).ImageUp = C0
                            Case Else
                                mtExpPrice(nMit).ImageUp = C0
                        End Select
                    End If
                Else
                    ' Same zeroing as for a zero or negative base above, here because the 基本率
                    ' option is 0.
                    Select Case m合算(nMit).合算
                        Case True
                            mtExpPrice(nMit).ImageUp = C0
                            m合算(nMit).ImageUp = C0
                        Case Else
                            mtExpPrice(nMit).ImageUp = C0
                    End Select

                End If
        End Select

    End Sub

    ''' <summary>
    ''' Net construction cost is direct cost plus common temporary cost plus the 共通仮設費 of m積上 plus
    ''' the ImageUp amount. For example, 10,000,000 + 800,000 + 200,000 + 300,000 = 11,300,000. The
    ''' combined total adds the same m積上 value to its own combined figures.
    ''' </summary>
    Private Sub CalcJyunkouji(nMit As Integer)
        ' 異常時は次に行く
        On Error Resume Next

        Select Case m合算(nMit).合算
            Case True
                mtExpPrice(nMit).純工事費 = mtExpPrice(nMit).直接工事費 _
                                          + mtExpPrice(nMit).共通仮設費 _
                                          + m積上(nMit).共通仮設費 _
                                          + mtExpPrice(nMit).ImageUp
                m合算(nMit).純工事費 = m合算(nMit).直接工事費 _
                                          + m合算(nMit).共通仮設費 _
                                          + m積上(nMit).共通仮設費 _
                                          + m合算(nMit).ImageUp
            Case Else
                mtExpPrice(nMit).純工事費 = mtExpPrice(nMit).直接工事費 _
                                          + mtExpPrice(nMit).共通仮設費 _
                                          + m積上(nMit).共通仮設費 _
                                          + mtExpPrice(nMit).ImageUp
        End Select
    End Sub

    ' 現場管理費の計算
    Private Sub CalcGenbakanri(nMit As Integer)

        On Error Resume Next

        ' The band amount for the site management rate is the combined net cost for a combined
        ' estimate and the estimate's own net cost otherwise. The amount itself is later computed
        ' on mtTargetPrice(nMit).純工事費.
        Select Case m合算(nMit).合算
            Case True
                mtTargetPriceGassan(nMit).純工事費 = m合算(nMit).純工事費
            Case Else
                mtTargetPriceGassan(nMit).純工事費 = mtExpPrice(nMit).純工事費
        End Select

        ' 処分費オペレータ修正金額を抽出する
        Get_処分費_現場管理費(nMit)

        ' 管理費基本率の計算 *************************************************
        If mtExpCalcMode(nMit).現場管理費 = MdlExpCalc.GEnumExpCalcFixedMode.eCalc Then

            ' The work-type rate is looked up only in calculated mode; any other mode keeps the
            ' stored 工種区分.
            With 経費範囲.現場管理費
                Select Case geExp

                    ' NEXCO has no upper band: everything above Field5 follows the curve, and
                    ' Field4 is not used.
                    Case mdlMe.GEnumExpCalcMode.eNexco
                        Select Case mtTargetPriceGassan(nMit).純工事費
                            Case Is <= .Field5
                                mtExpPer(nMit).現場管理費.工種区分 = .Field1
                            Case Else
                                mtExpPer(nMit).現場管理費.工種区分 = Round((mtTargetPriceGassan(nMit).純工事費 ^ CDbl(.Field3) * .Field2), 2)
                        End Select
                    Case mdlMe.GEnumExpCalcMode.eOkugai
                        Select Case mtTargetPriceGassan(nMit).純工事費
                            Case Is <= .Field5
                                mtExpPer(nMit).現場管理費.工種区分 = .Field1
                            Case Is <= .Field6
                                ' The net cost is multiplied by 0.001 before being raised to
                                ' Field3.
                                mtExpPer(nMit).現場管理費.工種区分 = Round(((mtTargetPriceGassan(nMit).純工事費 * 0.001) ^ CDbl(.Field3) * .Field2), 2)
                            Case Else
                                mtExpPer(nMit).現場管理費.工種区分 = .Field4
                        End Select
                    Case Else
                        Select Case mtTargetPriceGassan(nMit).純工事費
                            Case Is <= .Field5
                                mtExpPer(nMit).現場管理費.工種区分 = .Field1
                            Case Is <= .Field6
                                mtExpPer(nMit).現場管理費.工種区分 = Round((mtTargetPriceGassan(nMit).純工事費 ^ CDbl(.Field3) * .Field2), 2)
                            Case Else
                                mtExpPer(nMit).現場管理費.工種区分 = .Field4
                        End Select
                End Select
            End With
        End If
        ' 管理費全体率の計算 *************************************************
        With mtExpPer(nMit).現場管理費
            ' Overall rate from the work-type rate and its correction fields. Under the 2017 or
            ' 2020 placement scheme most corrections are multipliers, so each one that is zero is
            ' set to 1 and written back. In the other form the place, period and sabo corrections
            ' are added to the work-type rate.
            Select Case geExp
                Case mdlMe.GEnumExpCalcMode.eKokudo
                    If mnPlaceHoseiType = MdlExpCalc.GNO_2020Hosei Or mnPlaceHoseiType = MdlExpCalc.GNO_2017Hosei Then
                        If .工事場所区分 = C0 Then .工事場所区分 = C1
                        If .大都市補正 = C0 Then .大都市補正 = C1
                        If .被災地労働 = C0 Then .被災地労働 = C1
                        If .市街地特別 = C0 Then .市街地特別 = C1
                        If .週休２日 = C0 Then .週休２日 = C1
                        If .ICT = C0 Then .ICT = C1
                        ' When the big-city or urban special factor is not 1, the place factor is
                        ' made neutral (1 here, 0 in the additive form below) so it does not stack
                        ' on them.
                        If .大都市補正 <> 1 Or .市街地特別 <> 1 Then
                            .工事場所区分 = 1
                        End If
                        ' Worked example: 工種区分 30, 工事場所区分 1.1, other multipliers 1, additions 0
                        ' and 週休２日 1.05 give Round(30 × 1.1, 2) = 33, then Round(33 × 1.05, 2) =
                        ' 34.65.
                        .全体率 = Round((Round((.工種区分 * .大都市補正 * .市街地特別 * .工事場所区分 + .時期補正 + .砂防補正) * .ICT, 2)) * .被災地労働 * .週休２日, 2)
                    Else
                        If .大都市補正 = C0 Then .大都市補正 = C1
                        If .被災地労働 = C0 Then .被災地労働 = C1
                        If .市街地特別 = C0 Then .市街地特別 = C1

                        If .大都市補正 <> 1 Or .市街地特別 <> 1 Then
                            .工事場所区分 = C0
                        End If
                        .全体率 = Round((Round(.工種区分 * .大都市補正 * .市街地特別, 2) + .工事場所区分 + .時期補正 + .砂防補正) * .被災地労働, 2)
                    End If

                ' In the 2017 scheme these modes scale only by place and disaster-area labour. In
                ' the other form 工事場所区分 is an addition and may stay zero.
                Case mdlMe.GEnumExpCalcMode.eUser2017, mdlMe.GEnumExpCalcMode.eJyosen
                    If mnPlaceHoseiType = MdlExpCalc.GNO_2017Hosei Then
                        If .工事場所区分 = C0 Then .工事場所区分 = C1
                        If .被災地労働 = C0 Then .被災地労働 = C1
                        .全体率 = Round((Round(.工種区分 * .工事場所区分, 2) + .時期補正) * .被災地労働, 2)
                    Else
                        If .被災地労働 = C0 Then .被災地労働 = C1
                        .全体率 = Round((.工種区分 + .工事場所区分 + .時期補正) * .被災地労働, 2)
                    End If

                Case mdlMe.GEnumExpCalcMode.eTosi
                    If mnPlaceHoseiType = MdlExpCalc.GNO_2017Hosei Then
                        If .工事場所区分 = C0 Then .工事場所区分 = C1
                        If .被災地労働 = C0 Then .被災地労働 = C1
                        If .週休２日 = C0 Then .週休２日 = C1
                        .全体率 = Round(((Round(.工種区分 * .工事場所区分, 2) + .時期補正) * .被災地労働) * .週休２日, 2)
                    Else
                        If .被災地労働 = C0 Then .被災地労働 = C1
                        .全体率 = Round((.工種区分 + .工事場所区分 + .時期補正) * .被災地労働, 2)
                    End If

                Case mdlMe.GEnumExpCalcMode.eTotikairyo
                    If mnPlaceHoseiType = MdlExpCalc.GNO_2017Hosei Then
                        If .工事場所区分 = C0 Then .工事場所区分 = C1
                        If .被災地労働 = C0 Then .被災地労働 = C1
                        If .週休２日 = C0 Then .週休２日 = C1
                        If .ICT = C0 Then .ICT = C1
                        ' Here 時期補正 is added after all the multipliers rather than before them.
                        .全体率 = Round((.工種区分 * .工事場所区分 * .被災地労働 * .週休２日 * .ICT) + .時期補正, 2)
                    Else
                        If .被災地労働 = C0 Then .被災地労働 = C1
                        .全体率 = Round((.工種区分 + .工事場所区分 + .時期補正) * .被災地労働, 2)
                    End If

                Case mdlMe.GEnumExpCalcMode.eRindou
                    If mnPlaceHoseiType = MdlExpCalc.GNO_2017Hosei Then
                        If .工事場所区分 = C0 Then .工事場所区分 = C1
                        If .大都市補正 = C0 Then .大都市補正 = C1
                        If .被災地労働 = C0 Then .被災地労働 = C1
                        If .市街地特別 = C0 Then .市街地特別 = C1
                        If .週休２日 = C0 Then .週休２日 = C1
                        If .ICT = C0 Then .ICT = C1

                        If .大都市補正 <> 1 Or .市街地特別 <> 1 Then
                            .工事場所区分 = 1
                        End If

                        ' Unlike eKokudo, the inner rounding excludes the period and sabo
                        ' additions, and ICT multiplies after them.
                        .全体率 = Round((Round(.工種区分 * .大都市補正 * .市街地特別 * .工事場所区分, 2) + .時期補正 + .砂防補正) * .被災地労働 * .週休２日 * .ICT, 2)
                    Else
                        If .大都市補正 = C0 Then .大都市補正 = C1
                        If .被災地労働 = C0 Then .被災地労働 = C1
                        If .市街地特別 = C0 Then .市街地特別 = C1

                        If .大都市補正 <> 1 Or .市街地特別 <> 1 Then
                            .工事場所区分 = C0
                        End If

                        .全体率 = Round((Round(.工種区分 * .大都市補正 * .市街地特別, 2) + .工事場所区分 + .時期補正 + .砂防補正) * .被災地労働, 2)
                    End If

                Case mdlMe.GEnumExpCalcMode.eNexco
                    If mnPlaceHoseiType = MdlExpCalc.GNO_2017Hosei Then
                        If .工事場所区分 = C0 Then .工事場所区分 = C1
                        If .被災地労働 = C0 Then .被災地労働 = C1
                        If .週休２日 = C0 Then .週休２日 = C1
                        .全体率 = Round(((Round(.工種区分 * .工事場所区分, 2) + .時期補正) * .被災地労働 * .週休２日), 2)
                    Else
                        ' Outside the 2017 scheme NEXCO ignores 被災地労働 entirely.
                        .全体率 = Round(.工種区分 + .工事場所区分 + .時期補正, 2)
                    End If

                Case mdlMe.GEnumExpCalcMode.eSuidou
                    If mnPlaceHoseiType = MdlExpCalc.GNO_2017Hosei Then
                        If .工事場所区分 = C0 Then .工事場所区分 = C1
                        If .被災地労働 = C0 Then .被災地労働 = C1
                        If .週休２日 = C0 Then .週休２日 = C1
                        .全体率 = Round((Round(.工種区分 * .工事場所区分, 2) + .時期補正) * .被災地労働 * .週休２日, 2)
                    Else
                        If .被災地労働 = C0 Then .被災地労働 = C1
                        .全体率 = Round((.工種区分 + .工事場所区分 + .時期補正) * .被災地労働, 2)
                    End If

                ' Every mode not listed uses the plain additive form.
                Case Else
                    If .被災地労働 = C0 Then .被災地労働 = C1
                    .全体率 = Round((.工種区分 + .工事場所区分 + .時期補正) * .被災地労働, 2)
            End Select
        End With

        ' For a fixed price the work-type rate is back-calculated from the entered amount over the
        ' net cost, e.g. 1,500,000 / 30,000,000 × 100 = 5 after RoundUp to 2 digits. It is zero
        ' when the net cost after GW_RoundDown is not positive, which avoids a division by zero.
        Select Case mtExpCalcMode(nMit).現場管理費
            Case MdlExpCalc.GEnumExpCalcFixedMode.eFixedPrice     ' 実額入力である

                ' 経費入力(補正後)の純工事費
                Select Case mdlProc.GW_RoundDown(mtTargetPrice(nMit).純工事費, 0)
                    Case Is > 0
                        With mtExpPer(nMit).現場管理費
                            .工種区分 = mdlProc.RoundUp(mtExpPrice(nMit).現場管理費 / mtTargetPrice(nMit).純工事費 * 100, 2)
                        End With
                    Case Else
                        With mtExpPer(nMit).現場管理費
                            .工種区分 = mdlProc.ThatsNullNum("0", 0)
                        End With
                End Select
                ' 全体率の計算
                With mtExpPer(nMit).現場管理費
                    ' The corrections are reset to neutral values (additions 0, multipliers 1) so
                    ' that the overall rate equals the back-calculated rate exactly.
                    .全体率 = mtExpPer(nMit).現場管理費.工種区分
                    .工事場所区分 = 0
                    .砂防補正 = 0
                    .時期補正 = 0
                    .大都市補正 = 1
                    .被災地労働 = 1
                    .市街地特別 = 1
                    .週休２日 = 1
                    .ICT = 1
                End With

            ' In calculated mode the amount is the rate, as a percentage, of the net cost, rounded
            ' by RoundExpPrice at position -Pos with method Kind, both set per estimate in
            ' mDisp.現場管理費の切捨. A combined estimate also gets a combined amount at the same rate,
            ' taken from the combined net cost.
            Case Else

                Select Case m合算(nMit).合算
                    Case True
                        mtExpPrice(nMit).現場管理費 = RoundExpPrice(mtTargetPrice(nMit).純工事費 * (mtExpPer(nMit).現場管理費.全体率 / 100), -mDisp.現場管理費の切捨.Pos(nMit), mDisp.現場管理費の切捨.Kind(nMit))
                        m合算(nMit).現場管理費 = RoundExpPrice(mtTargetPriceGassan(nMit).純工事費 * (mtExpPer(nMit).現場管理費.全体率 / 100), -mDisp.現場管理費の切捨.Pos(nMit), mDisp.現場管理費の切捨.Kind(nMit))
                    Case Else
                        mtExpPrice(nMit).現場管理費 = RoundExpPrice(mtTargetPrice(nMit).純工事費 * (mtExpPer(nMit).現場管理費.全体率 / 100), -mDisp.現場管理費の切捨.Pos(nMit), mDisp.現場管理費の切捨.Kind(nMit))
                End Select
        End Select

    End Sub

End Class
