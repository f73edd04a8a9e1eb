' Works out indirect-cost rates and amounts. Get_経費範囲の取得 copies rate-range rows from dtExp into
' 経費範囲 and fills the 機器間接費 rates in mtExpPer. Sum_Exp runs Sum_Exp_機器間接費Init, then the
' Sum_Exp_Detail chain for indexes 0 and 2. That chain works through arrays indexed by nMit
' (mtExpPer, mtExpPrice, mtTargetPrice, m合算, mtTargetPriceGassan), which the steps read and write
' in a fixed order. CalcKyotukasetu reads 経費範囲.共通仮設費 as left by Get_経費範囲の取得, turns it into the
' 共通仮設費 rate and prices it. Most errors are swallowed through On Error Resume Next.
Partial Friend Class ClassExpKokudo

    ''' <summary>
    ''' Each block builds a DataTable.Select filter from geExp as Big, a fixed Mdl code and a
    ''' selection value as Sml, then copies Field1 to Field6 of the first matching row, with nulls
    ''' read as 0. If no row matches, that block's fields keep their earlier values.
    ''' </summary>
    Public Sub Get_経費範囲の取得()
        ' An error jumps straight to ErrorHandler, so any blocks after the failing one are
        ' skipped.
        On Error GoTo ErrorHandler
        Dim strFilter As String
        Dim fRow() As DataRow

        With 経費範囲.共通仮設費
            ' For example, geExp 3 and 工種区分 5 give the filter "[Big] = 3 AND [Mdl] = 2 AND [Sml] =
            ' 5".
            strFilter = "[Big] = " & geExp & " AND [Mdl] = 2 AND [Sml] = " & mnExp.共通仮設費.工種区分.Value
            fRow = dtExp.Select(strFilter)
            ' Only row 0 is used, and any further matches are ignored.
            If Not fRow Is Nothing AndAlso fRow.Length > 0 Then
                .Field1 = ThatsNullNum(fRow(0)("Field1"), 0)
                .Field2 = ThatsNullNum(fRow(0)("Field2"), 0)
                .Field3 = ThatsNullNum(fRow(0)("Field3"), 0)
                .Field4 = ThatsNullNum(fRow(0)("Field4"), 0)
                .Field5 = ThatsNullNum(fRow(0)("Field5"), 0)
                .Field6 = ThatsNullNum(fRow(0)("Field6"), 0)
            End If
        End With

        With 経費範囲.ImageUp
            ' ImageUp is keyed by 基本率 under Mdl 8, not by 工種区分.
            strFilter = "[Big] = " & geExp & " AND [Mdl] = 8 AND [Sml] = " & mnExp.ImageUp.基本率.Value
            fRow = dtExp.Select(strFilter)
            If Not fRow Is Nothing AndAlso fRow.Length > 0 Then
                .Field1 = ThatsNullNum(fRow(0)("Field1"), 0)
                .Field2 = ThatsNullNum(fRow(0)("Field2"), 0)
                .Field3 = ThatsNullNum(fRow(0)("Field3"), 0)
                .Field4 = ThatsNullNum(fRow(0)("Field4"), 0)
                .Field5 = ThatsNullNum(fRow(0)("Field5"), 0)
                .Field6 = ThatsNullNum(fRow(0)("Field6"), 0)
            End If
        End With

        With 経費範囲.現場管理費
            strFilter = "[Big] = " & geExp & " AND [Mdl] = 1 AND [Sml] = " & mnExp.現場管理費.工種区分.Value
            fRow = dtExp.Select(strFilter)
            If Not fRow Is Nothing AndAlso fRow.Length > 0 Then
                .Field1 = ThatsNullNum(fRow(0)("Field1"), 0)
                .Field2 = ThatsNullNum(fRow(0)("Field2"), 0)
                .Field3 = ThatsNullNum(fRow(0)("Field3"), 0)
                .Field4 = ThatsNullNum(fRow(0)("Field4"), 0)
                .Field5 = ThatsNullNum(fRow(0)("Field5"), 0)
                .Field6 = ThatsNullNum(fRow(0)("Field6"), 0)
            End If
        End With

        With 経費範囲.一般管理費
            ' For eUserPublic and eUser2017, the 一般管理費 row is keyed by the 現場管理費 工種区分. Every other
            ' mode keys it by 一般管理費.基本率.
            Select Case geExp
                Case GEnumExpCalcMode.eUserPublic, GEnumExpCalcMode.eUser2017
                    strFilter = "[Big] = " & geExp & " AND [Mdl] = 3 AND [Sml] = " & mnExp.現場管理費.工種区分.Value
                Case Else
                    strFilter = "[Big] = " & geExp & " AND [Mdl] = 3 AND [Sml] = " & mnExp.一般管理費.基本率.Value
            End Select

            fRow = dtExp.Select(strFilter)
            If Not fRow Is Nothing AndAlso fRow.Length > 0 Then
                .Field1 = ThatsNullNum(fRow(0)("Field1"), 0)
                .Field2 = ThatsNullNum(fRow(0)("Field2"), 0)
                .Field3 = ThatsNullNum(fRow(0)("Field3"), 0)
                .Field4 = ThatsNullNum(fRow(0)("Field4"), 0)
                .Field5 = ThatsNullNum(fRow(0)("Field5"), 0)
                .Field6 = ThatsNullNum(fRow(0)("Field6"), 0)
            End If
        End With
        With 経費範囲.機器管理費
            ' 機器管理費 always reads Sml 1, whatever the user has selected.
            strFilter = "[Big] = " & geExp & " AND [Mdl] = 36 AND [Sml] = 1"
            fRow = dtExp.Select(strFilter)
            If Not fRow Is Nothing AndAlso fRow.Length > 0 Then
                .Field1 = ThatsNullNum(fRow(0)("Field1"), 0)
                .Field2 = ThatsNullNum(fRow(0)("Field2"), 0)
                .Field3 = ThatsNullNum(fRow(0)("Field3"), 0)
                .Field4 = ThatsNullNum(fRow(0)("Field4"), 0)
                .Field5 = ThatsNullNum(fRow(0)("Field5"), 0)
                .Field6 = ThatsNullNum(fRow(0)("Field6"), 0)
            End If
        End With

        ' One query fetches both the row for the selected 技術者間接費 and the Sml 18 row, and the loop
        ' below routes each row by its Sml.
        strFilter = "[Big] = " & geExp & " AND [Mdl] = 35 AND ([Sml] = " & mnExp.機器間接費.技術者間接費.Value & " OR [Sml]=18)"
        fRow = dtExp.Select(strFilter)
        If Not fRow Is Nothing AndAlso fRow.Length > 0 Then
            Dim i, k As Integer

            For i = 0 To fRow.Length - 1
                ' k holds the row's Sml here and is then reused as the loop counter. The If/ElseIf
                ' test has already been decided by then, so this is harmless. If the selected
                ' value is itself 18, the first branch wins and 技術者間接費SI is not set from that row.
                k = ThatsNullInt(fRow(i)("Sml"))
                If k = mnExp.機器間接費.技術者間接費.Value Then
                    ' Indexes 0 to 3 are written only when their 技術者間接費 mode is eCalc, so indexes
                    ' in a fixed mode keep their rate.
                    For k = 0 To 3
                        If mtExpCalcMode(k).技術者間接費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(k).機器間接費.技術者間接費 = ThatsNullNum(fRow(i)("Field1"), 0)
                        End If
                    Next
                ElseIf k = 18 Then
                    For k = 0 To 3
                        If mtExpCalcMode(k).技術者間接費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(k).機器間接費.技術者間接費SI = ThatsNullNum(fRow(i)("Field1"), 0)
                        End If
                    Next
                End If
            Next
        End If

ErrorHandler:
        ' Normal flow also reaches this label, and Err.Number 0 means the method finished without
        ' an error.
        If Err.Number = 0 Then Exit Sub

        MsgBox("経費範囲の取得中にエラーが発生しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, , "エラーメッセージ")
        ' Clearing the error stops it from leaking into the caller's Err state.
        Err.Clear()

    End Sub

    Public Sub Sum_Exp()
        ' Errors are swallowed, so a failure inside one detail pass does not stop the other.
        On Error Resume Next

        ' The initialisation runs once, before either detail pass.
        Sum_Exp_機器間接費Init()

        ' Only indexes 0 and 2 are computed here.
        Sum_Exp_Detail(0)
        Sum_Exp_Detail(2)

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Public Sub Sum_Exp_Detail(nMit As Integer)

        On Error Resume Next

        ' GetPlaceHoseiType runs first in the chain, and CalcKyotukasetu branches on
        ' mnPlaceHoseiType. Under Resume Next, a failing step does not stop the steps after it.
        Call GetPlaceHoseiType()
        Call CalcKyotukasetu(nMit)
        Call Sum_Exp_ImageUp(nMit)
        Call CalcJyunkouji(nMit)
        Call CalcGenbakanri(nMit)
        Call Sum_Exp_機器間接費(nMit)
        Call CalcKoujigenka(nMit)
        Call Sum_Exp_法定福利費(nMit)
        Call CalcIppanKanri(nMit)
        Call CalcNebikiBeforeTax(nMit)
        Call CalcKoujikakaku(nMit)

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' When the before-tax discount is in use, AllowCur is set to Total. Otherwise nothing changes.
    ''' </summary>
    Private Sub CalcNebikiBeforeTax(nMit As Integer)
        On Error Resume Next
        With mDisp.消費税前値引き(nMit)
            If .IsUsed = False Then
                Exit Sub
            End If

            .AllowCur = .Total

        End With
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub CalcKyotukasetu(nMit As Integer)
        On Error Resume Next

        ' Picks the base for the range lookup: this index's own 直接工事費, or the combined 直接工事費 when
        ' 合算 is on.
        Select Case m合算(nMit).合算
            Case False
                mtTargetPriceGassan(nMit).直接工事費 = mtExpPrice(nMit).直接工事費
            Case True
                mtTargetPriceGassan(nMit).直接工事費 = m合算(nMit).直接工事費
        End Select

        Call Get_処分費_共通仮設費(nMit)

        ' Only in eRefer mode is the 工種区分 rate derived from the table ranges. In other modes the
        ' existing 工種区分 is kept.
        If mtExpCalcMode(nMit).共通仮設費 = GEnumExpCalcFixedMode.eRefer Then
            With 経費範囲.共通仮設費


                Select Case geExp
                    Case GEnumExpCalcMode.eNexco
                        ' Nexco has one threshold and no upper cap. At or below Field5 the rate is
                        ' Field1; above it the rate is amount^Field3 × Field2, rounded to 2
                        ' places. For example, with an amount of 1,000,000, Field3 -0.2 and Field2
                        ' 50, the rate is 50 × 0.0631 = 3.15.
                        If mtTargetPriceGassan(nMit).直接工事費 <= .Field5 Then
                            mtExpPer(nMit).共通仮設費.工種区分 = .Field1
                        Else
                            mtExpPer(nMit).共通仮設費.工種区分 = Round(Convert.ToDouble(mtTargetPriceGassan(nMit).直接工事費) ^ .Field3 * .Field2, 2)
                        End If
                    Case GEnumExpCalcMode.eOkugai
                        ' Okugai uses the same bands as the default case, but the amount is
                        ' multiplied by 0.001 before the power is taken.
                        Select Case mtTargetPriceGassan(nMit).直接工事費
                            Case Is <= .Field5
                                mtExpPer(nMit).共通仮設費.工種区分 = .Field1
                            Case Is <= .Field6
                                mtExpPer(nMit).共通仮設費.工種区分 = Round((Convert.ToDouble(mtTargetPriceGassan(nMit).直接工事費) * 0.001) ^ .Field3 * .Field2, 2)
                            Case Else
                                mtExpPer(nMit).共通仮設費.工種区分 = .Field4
                        End Select
                    Case Else
                        ' There are three bands: Field1 at or below Field5, the power formula up
                        ' to Field6, and the flat Field4 above Field6.
                        Select Case mtTargetPriceGassan(nMit).直接工事費
                            Case Is <= .Field5
                                mtExpPer(nMit).共通仮設費.工種区分 = .Field1
                            Case Is <= .Field6
                                mtExpPer(nMit).共通仮設費.工種区分 = Round(Convert.ToDouble(mtTargetPriceGassan(nMit).直接工事費) ^ .Field3 * .Field2, 2)
                            Case Else
                                mtExpPer(nMit).共通仮設費.工種区分 = .Field4
                        End Select

                End Select
            End With
        End If

        With mtExpPer(nMit).共通仮設費

            Select Case mtExpCalcMode(nMit).共通仮設費
                ' In fixed-price mode the rate is worked back from the existing price and rounded
                ' up to 2 places. For example, 1,234 on 100,000 gives 1.234, which becomes 1.24.
                ' The corrections are then set to neutral values: 0 for additive ones and 1 for
                ' multiplying ones.
                Case GEnumExpCalcFixedMode.eFixedPrice

                    Select Case mtTargetPrice(nMit).直接工事費
                        Case Is > 0
                            .全体率 = RoundUp(mtExpPrice(nMit).共通仮設費 / mtTargetPrice(nMit).直接工事費 * 100, 2)
                        ' A zero or negative base gives a rate of 0, which avoids dividing by
                        ' zero.
                        Case Else
                            .全体率 = CDec(0)
                    End Select

                    .工種区分 = .全体率
                    .工事場所区分 = CDec(0)
                    .海上輸送 = CDec(0)
                    .維持補正 = CDec(1)
                    .大都市補正 = CDec(1)
                    .被災地労働 = CDec(1)
                    .市街地特別 = CDec(1)
                    .週休２日 = CDec(1)
                    .ICT = CDec(1)

                    ' Leaving here skips the pricing below, so the fixed price is not overwritten.
                    Exit Sub

                Case Else
                    Select Case geExp
                        Case GEnumExpCalcMode.eKouwan
                            ' Kouwan adds its parts with no zero-to-one defaulting.
                            .全体率 = .工種区分 + .工事場所区分 + .海上輸送
                        Case GEnumExpCalcMode.eNexco
                            ' With the 2017 type the factors multiply, and a 0 is read as "not
                            ' set" and becomes 1. For example, 5.00 × 1.1 = 5.50, then × 1 × 1.04
                            ' gives 5.72.
                            If mnPlaceHoseiType = 2017 Then
                                If .工事場所区分 = 0 Then .工事場所区分 = 1
                                If .維持補正 = 0 Then .維持補正 = 1
                                If .被災地労働 = 0 Then .被災地労働 = 1
                                If .週休２日 = 0 Then .週休２日 = 1
                                Select Case mnExp.共通仮設費.工種区分.Value
                                    ' Only 工種区分 codes 7 and 27 apply 維持補正.
                                    Case 7, 27
                                        .全体率 = Round(Round(.工種区分 * .工事場所区分 * .維持補正, 2) * .被災地労働 * .週休２日, 2)
                                    Case Else
                                        .全体率 = Round(Round(.工種区分 * .工事場所区分, 2) * .被災地労働 * .週休２日, 2)
                                End Select
                            Else
                                ' With the older type, 工事場所区分 is added to the rate rather than
                                ' multiplied.
                                If .維持補正 = 0 Then .維持補正 = 1
                                Select Case mnExp.共通仮設費.工種区分.Value
                                    Case 7, 27
                                        .全体率 = Round((.工種区分 + .工事場所区分) * .維持補正, 2)
                                    Case Else
                                        .全体率 = Round((.工種区分 + .工事場所区分), 2)
                                End Select
                            End If
                        Case GEnumExpCalcMode.eKokudo
                            If mnPlaceHoseiType = 2020 OrElse mnPlaceHoseiType = 2017 Then
                                If .工事場所区分 = 0 Then .工事場所区分 = 1
                                If .大都市補正 = 0 Then .大都市補正 = 1
                                If .被災地労働 = 0 Then .被災地労働 = 1
                                If .市街地特別 = 0 Then .市街地特別 = 1
                                If .週休２日 = 0 Then .週休２日 = 1
                                If .ICT = 0 Then .ICT = 1
                                ' When 大都市補正 or 市街地特別 is in effect, 工事場所区分 is made neutral (1
                                ' here, 0 in the additive branch), so it is not applied on top of
                                ' them.
                                If .大都市補正 <> 1 OrElse .市街地特別 <> 1 Then .工事場所区分 = 1
                                ' ICT is multiplied inside the first rounding, and 被災地労働 and 週休２日
                                ' are applied after it.
                                .全体率 = Round(Round(.工種区分 * .大都市補正 * .市街地特別 * .工事場所区分 * .ICT, 2) * .被災地労働 * .週休２日, 2)
                            Else
                                If .大都市補正 = 0 Then .大都市補正 = 1
                                If .被災地労働 = 0 Then .被災地労働 = 1
                                If .市街地特別 = 0 Then .市街地特別 = 1
                                If .大都市補正 <> 1 OrElse .市街地特別 <> 1 Then .工事場所区分 = 0
                                .全体率 = Round((Round(.工種区分 * .大都市補正 * .市街地特別, 2) + .工事場所区分) * .被災地労働, 2)
                            End If
                        Case GEnumExpCalcMode.eUser2017, GEnumExpCalcMode.eJyosen
                            If mnPlaceHoseiType = 2017 Then
                                If .工事場所区分 = 0 Then .工事場所区分 = 1
                                If .被災地労働 = 0 Then .被災地労働 = 1
                                .全体率 = Round(Round(.工種区分 * .工事場所区分, 2) * .被災地労働, 2)
                            Else
                                If .被災地労働 = 0 Then .被災地労働 = 1
                                .全体率 = Round((.工種区分 + .工事場所区分) * .被災地労働, 2)
                            End If
                        Case GEnumExpCalcMode.eTosi
                            If mnPlaceHoseiType = 2017 Then
                                If .工事場所区分 = 0 Then .工事場所区分 = 1
                                If .被災地労働 = 0 Then .被災地労働 = 1
                                If .週休２日 = 0 Then .週休２日 = 1
                                .全体率 = Round(Round(.工種区分 * .工事場所区分, 2) * .被災地労働 * .週休２日, 2)
                            Else
                                If .被災地労働 = 0 Then .被災地労働 = 1
                                .全体率 = Round((.工種区分 + .工事場所区分) * .被災地労働, 2)
                            End If
                        Case GEnumExpCalcMode.eTotikairyo
                            If mnPlaceHoseiType = 2017 Then
                                If .工事場所区分 = 0 Then .工事場所区分 = 1
                                If .被災地労働 = 0 Then .被災地労働 = 1
                                If .週休２日 = 0 Then .週休２日 = 1
                                If .ICT = 0 Then .ICT = 1
                                ' Totikairyo multiplies every factor with a single rounding at the
                                ' end.
                                .全体率 = Round(.工種区分 * .工事場所区分 * .被災地労働 * .週休２日 * .ICT, 2)
                            Else
                                If .被災地労働 = 0 Then .被災地労働 = 1
                                .全体率 = Round((.工種区分 + .工事場所区分) * .被災地労働, 2)
                            End If
                        Case GEnumExpCalcMode.eRindou
                            If mnPlaceHoseiType = 2017 Then
                                If .工事場所区分 = 0 Then .工事場所区分 = 1
                                If .大都市補正 = 0 Then .大都市補正 = 1
                                If .被災地労働 = 0 Then .被災地労働 = 1
                                If .市街地特別 = 0 Then .市街地特別 = 1
                                If .週休２日 = 0 Then .週休２日 = 1
                                If .ICT = 0 Then .ICT = 1
                                If .大都市補正 <> 1 OrElse .市街地特別 <> 1 Then .工事場所区分 = 1
                                ' Unlike Kokudo, Rindou applies ICT after the inner rounding,
                                ' together with 被災地労働 and 週休２日.
                                .全体率 = Round(Round(.工種区分 * .大都市補正 * .市街地特別 * .工事場所区分, 2) * .被災地労働 * .週休２日 * .ICT, 2)
                            Else
                                If .大都市補正 = 0 Then .大都市補正 = 1
                                If .被災地労働 = 0 Then .被災地労働 = 1
                                If .市街地特別 = 0 Then .市街地特別 = 1
                                If .大都市補正 <> 1 OrElse .市街地特別 <> 1 Then .工事場所区分 = 0
                                .全体率 = Round((Round(.工種区分 * .大都市補正 * .市街地特別, 2) + .工事場所区分) * .被災地労働, 2)
                            End If
                        Case GEnumExpCalcMode.eSuidou
                            If mnPlaceHoseiType = 2017 Then
                                If .工事場所区分 = 0 Then .工事場所区分 = 1
                                If .被災地労働 = 0 Then .被災地労働 = 1
                                If .週休２日 = 0 Then .週休２日 = 1
                                .全体率 = Round(Round(.工種区分 * .工事場所区分, 2) * .被災地労働 * .週休２日, 2)
                            Else
                                If .被災地労働 = 0 Then .被災地労働 = 1
                                .全体率 = Round((.工種区分 + .工事場所区分) * .被災地労働, 2)
                            End If
                        Case Else
                            ' Every other mode adds 工事場所区分 and scales by 被災地労働.
                            If .被災地労働 = 0 Then .被災地労働 = 1
                            .全体率 = Round((.工種区分 + .工事場所区分) * .被災地労働, 2)
                    End Select

            End Select
        End With


        ' The amount is 全体率 percent of this index's 直接工事費, rounded by RoundExpPrice using the
        ' negated 共通仮設費の切捨 position and kind for this index. When 合算 is on, the same rate, derived
        ' from the combined amount, also prices the combined 直接工事費 into m合算.
        Select Case m合算(nMit).合算
            Case True
                mtExpPrice(nMit).共通仮設費 = RoundExpPrice(mtTargetPrice(nMit).直接工事費 * (mtExpPer(nMit).共通仮設費.全体率 / 100), -mDisp.共通仮設費の切捨.Pos(nMit), mDisp.共通仮設費の切捨.Kind(nMit))
                m合算(nMit).共通仮設費 = RoundExpPrice(mtTargetPriceGassan(nMit).直接工事費 * (mtExpPer(nMit).共通仮設費.全体率 / 100), -mDisp.共通仮設費の切捨.Pos(nMit), mDisp.共通仮設費の切捨.Kind(nMit))
            Case Else
                mtExpPrice(nMit).共通仮設費 = RoundExpPrice(mtTargetPrice(nMit).直接工事費 * (mtExpPer(nMit).共通仮設費.全体率 / 100), -mDisp.共通仮設費の切捨.Pos(nMit), mDisp.共通仮設費の切捨.Kind(nMit))
        End Select

        ' Clears any error swallowed by Resume Next so it is not passed on to the caller.
        If Err.Number <> 0 Then Err.Clear()

    End Sub

End Class
