Imports EldeBex.MinPrice2023.MdlExpCalc
Imports EldeBex.MinPrice2023.MdlProc

Partial Friend Class ClassExpKokudo
    ''' <summary>
    ''' For each of the four price columns, writes the readable formula (計算式) and the list of terms
    ''' behind it (説明) for every indirect cost. Nothing is calculated here. The left-hand amount
    ''' comes from mtTargetPrice, the rates and factors from mtExpPer, and the figure after "＝" from
    ''' mtExpPrice. The operators printed here must therefore be kept in step with whatever fills
    ''' mtExpPrice, or the text will not reproduce the amount shown.
    ''' </summary>
    Public Sub Get_経費の式の取得()
        ' With On Error Resume Next, any statement that raises an error is skipped and execution
        ' goes on with the next one. A formula or explanation that fails to build keeps the value
        ' it held before, and the remaining costs and columns are still produced. For that reason
        ' the resets of 説明 below matter even though each branch starts with an assignment.
        On Error Resume Next
        ' This call runs once, before all four columns. Under On Error Resume Next an error inside
        ' it skips the call only, and formula building carries on.
        Call Get_経費の式の説明の取得()
        Dim i2 As Integer
        ' i2 selects one of four columns and uses the same slot in mn式, mtTargetPrice, mtExpPer,
        ' mtExpPrice and mtExpCalcMode. Each of these must therefore have indexes 0 to 3.
        For i2 = 0 To 3
            ' None of the branch tests below (geExp, mnPlaceHoseiType, the mnExp values and Used
            ' flags) is indexed by i2. Every column therefore gets the same formula shape, and
            ' only the numbers printed from the per-column arrays differ.
            With mn式(i2).共通仮設費
                ' Every branch below starts 説明 with an assignment, so this reset only matters when
                ' that first assignment fails under On Error Resume Next. In that case the
                ' calc-mode text at the end is appended to an empty string rather than to the
                ' previous run's text. 計算式 needs no reset because every path assigns it outright.
                .説明 = ""
                ' The same stored value changes role with the standard. In the multiplicative
                ' forms (eKokudo, eTotikairyo and the 2017/2020 bases), 工事場所区分 is printed raw as a
                ' factor. In the additive 2018 forms and in eKouwan, it is multiplied by 0.01 and
                ' added as a rate. 工種区分 is held as a percentage and is scaled by 0.01 in every
                ' branch, e.g. 10 prints as 0.1.
                Select Case geExp
                    ' No Used flag is checked in eKokudo. ICT, 被災地労働 and 週休２日 are printed on every
                    ' run, so a factor that does not apply still shows its stored value, which is
                    ' normally neutral.
                    Case mdlMe.GEnumExpCalcMode.eKokudo

                        ' Worked example: 10,000,000 × (( 0.1 × 1.1 × 1.0 ) × 1.0 × 1.05 ) ＝
                        ' 1,155,000. Here 工種区分 10 is scaled to 0.1, and the place, ICT,
                        ' disaster-area and 週休２日 factors are printed as they are.
                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun((mtExpPer(i2).共通仮設費.工種区分) * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " × " & TenChaun(mtExpPer(i2).共通仮設費.ICT) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " × " & TenChaun(mtExpPer(i2).共通仮設費.週休２日) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)


                        ' Terms that the formula scales by 0.01 go through GetExpFormulaKeihiPer.
                        ' Terms used as raw factors are written as "Name = value". Keep that
                        ' pairing, and the same order as the formula, when adding a term. Entries
                        ' are separated by ", " and a vbNewLine follows every two or three of them
                        ' to keep lines short.
                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                        ' 工事場所区分 is listed as "Name = value" because the formula multiplies by it
                        ' raw. If it were moved into the additive form, this entry would need
                        ' GetExpFormulaKeihiPer instead.
                        .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", "
                        .説明 = .説明 & mnExp.共通仮設費.ICT.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.ICT) & ", " & vbNewLine
                        .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & ", "
                        .説明 = .説明 & mnExp.共通仮設費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.週休２日)
                    ' Like eKokudo, eTotikairyo tests no Used flag, so all five terms always
                    ' appear in both the formula and the explanation.
                    Case mdlMe.GEnumExpCalcMode.eTotikairyo

                        ' ICT sits last in one flat product instead of being grouped with the base
                        ' rate as in eKokudo. The product is the same: the same numbers again give
                        ' 1,155,000. The explanation lists the terms in this mode's own order.
                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × ( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " × " & TenChaun(mtExpPer(i2).共通仮設費.週休２日) & " × " & TenChaun(mtExpPer(i2).共通仮設費.ICT) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                        .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", " & vbNewLine
                        .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & ", "
                        .説明 = .説明 & mnExp.共通仮設費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.週休２日) & ", " & vbNewLine
                        .説明 = .説明 & mnExp.共通仮設費.ICT.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.ICT)
                    Case mdlMe.GEnumExpCalcMode.eOkugai

                        ' eOkugai shows the base rate alone. No place or correction factor appears
                        ' for any base year.
                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                        ' The explanation here is a single term with no trailing ", ", so the
                        ' calc-mode text added after the Select follows it directly.
                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分)
                    ' 海上輸送 appears only in this mode, for this cost.
                    Case mdlMe.GEnumExpCalcMode.eKouwan

                        ' eKouwan adds all three percentages to each other. Example: 10,000,000 ×
                        ' ( 0.08 ＋ 0.01 ＋ 0.005 ) ＝ 950,000.
                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × ( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) _
                                  & " ＋ " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分 * 0.01) _
                                  & " ＋ " & TenChaun(mtExpPer(i2).共通仮設費.海上輸送 * 0.01) _
                                  & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                        ' Each of the three terms is scaled by 0.01 in the formula, so each one
                        ' goes through GetExpFormulaKeihiPer, and the raw stored percentage is
                        ' handed over rather than the scaled value.
                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.共通仮設費.工事場所区分.Name, mtExpPer(i2).共通仮設費.工事場所区分) & ", "
                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.共通仮設費.海上輸送.Name, mtExpPer(i2).共通仮設費.海上輸送)
                    Case mdlMe.GEnumExpCalcMode.eNexco

                        ' For eNexco, only base year 2017 uses the multiplicative form. Any other
                        ' mnPlaceHoseiType, 2020 included, takes the 2018 additive form below.
                        ' This differs from the modes under Case Else, where 2020 is treated like
                        ' 2017.
                        If mnPlaceHoseiType = 2017 Then
                            ' Here the outer test is 週休２日.Used and the inner choice is the 工種区分
                            ' value. 被災地労働 is printed in every 2017 eNexco formula whatever its
                            ' Used flag says.
                            If Not mnExp.共通仮設費.週休２日.Used Then
                                ' The choice uses the shared mnExp value, while the printed 工種区分
                                ' comes from mtExpPer(i2). A column can therefore take the 7/27
                                ' shape even if its own rate was stored differently.
                                Select Case mnExp.共通仮設費.工種区分.Value
                                    ' 工種区分 values 7 and 27 add the 維持補正 factor to the inner
                                    ' product. Every other value leaves it out.
                                    Case 7, 27
                                        ' Example: 10,000,000 × (( 0.1 × 1.1 × 1.05 ) × 1.0 ) ＝
                                        ' 1,155,000, with 維持補正 1.05 inside the inner product and
                                        ' 被災地労働 1.0 outside it.
                                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " × " & TenChaun(mtExpPer(i2).共通仮設費.維持補正) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.維持補正.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.維持補正) & ", " & vbNewLine
                                        .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働)

                                    ' Every 工種区分 other than 7 and 27, including values not
                                    ' otherwise recognised, lands here and gets the product
                                    ' without 維持補正.
                                    Case Else
                                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", " & vbNewLine
                                        .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働)
                                End Select
                            Else
                                ' This is the 週休２日 counterpart of the split above. The same two
                                ' shapes are used, with 週休２日 appended after 被災地労働, outside the
                                ' inner parentheses.
                                Select Case mnExp.共通仮設費.工種区分.Value
                                    Case 7, 27
                                        ' Example: 10,000,000 × (( 0.1 × 1.1 × 1.05 ) × 1.0 × 1.05
                                        ' ) ＝ 1,212,750, since 0.1155 × 1.05 = 0.121275.
                                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " × " & TenChaun(mtExpPer(i2).共通仮設費.維持補正) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " × " & TenChaun(mtExpPer(i2).共通仮設費.週休２日) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.維持補正.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.維持補正) & ", " & vbNewLine
                                        .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.週休２日)
                                    Case Else
                                        ' Example: 10,000,000 × (( 0.1 × 1.1 ) × 1.0 × 1.05 ) ＝
                                        ' 1,155,000.
                                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " × " & TenChaun(mtExpPer(i2).共通仮設費.週休２日) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", " & vbNewLine
                                        .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.週休２日)
                                End Select
                            End If
                        Else
                            '2018年度基準の計算式
                            Select Case mnExp.共通仮設費.工種区分.Value
                                ' Neither 2018 eNexco shape reads 被災地労働 or 週休２日, so those factors
                                ' never appear in this cost for eNexco unless the base year is
                                ' 2017.
                                Case 7, 27
                                    ' For 7 and 27 in the 2018 form, 維持補正 multiplies the sum of
                                    ' the two rates. Example: 10,000,000 × (( 0.1 ＋ 0.02 ) × 1.1 )
                                    ' ＝ 1,320,000.
                                    .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.維持補正) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                    .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.共通仮設費.工事場所区分.Name, mtExpPer(i2).共通仮設費.工事場所区分) & ", "
                                    .説明 = .説明 & mnExp.共通仮設費.維持補正.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.維持補正)
                                Case Else
                                    ' Example: 10,000,000 × ( 0.1 ＋ 0.02 ) ＝ 1,200,000, where
                                    ' 工事場所区分 2 is scaled to 0.02 and added.
                                    .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × ( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                    .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.共通仮設費.工事場所区分.Name, mtExpPer(i2).共通仮設費.工事場所区分)
                            End Select
                        End If
                    ' eKokudo, eTotikairyo, eOkugai, eKouwan and eNexco have their own Case above,
                    ' so only the remaining modes reach this point.
                    Case Else
                        ' These modes use the multiplicative form only with base year 2020 or
                        ' 2017. Any other year, and any geExp not handled by an earlier Case,
                        ' falls to the 2018 additive form.
                        If (geExp = mdlMe.GEnumExpCalcMode.eRindou OrElse _
                            geExp = mdlMe.GEnumExpCalcMode.eTosi OrElse _
                            geExp = mdlMe.GEnumExpCalcMode.eSuidou OrElse _
                            geExp = mdlMe.GEnumExpCalcMode.eJyosen OrElse _
                            geExp = mdlMe.GEnumExpCalcMode.eUser2017) AndAlso (mnPlaceHoseiType = 2020 OrElse mnPlaceHoseiType = 2017) Then
                            ' A Select with only Case Else always runs that single arm and adds no
                            ' condition.
                            Select Case geExp
                                Case Else
                                    ' Flags are tested in a fixed order: 大都市補正, then 被災地労働, then
                                    ' 市街地特別, then 週休２日, then ICT. A flag is only looked at on the
                                    ' paths that reach it, so its term appears only when every
                                    ' test above it took the branch leading there. ICT, for
                                    ' example, is tested only when 被災地労働 and 週休２日 are both used
                                    ' and 大都市補正 and 市街地特別 are not.
                                    If Not mnExp.共通仮設費.大都市補正.Used Then
                                        ' On this path 市街地特別 is never tested, so it cannot appear
                                        ' unless 被災地労働 is used as well.
                                        If Not mnExp.共通仮設費.被災地労働.Used Then
                                            If Not mnExp.共通仮設費.週休２日.Used Then
                                                ' Example with only the place factor: 10,000,000 × (
                                                ' 0.1 × 1.1 ) ＝ 1,100,000.
                                                .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × ( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                                .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                                .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分)
                                            Else
                                                ' Example: 10,000,000 × (( 0.1 × 1.1 ) × 1.05 ) ＝
                                                ' 1,155,000, with 週休２日 1.05 outside the inner
                                                ' product.
                                                .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.週休２日) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                                .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                                .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", "
                                                .説明 = .説明 & mnExp.共通仮設費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.週休２日)
                                            End If
                                        Else
                                            ' 市街地特別 decides the shape before 週休２日 does. When it is
                                            ' used, the path at the end of this If is taken and
                                            ' 週休２日 is ignored.
                                            If Not mnExp.共通仮設費.市街地特別.Used Then
                                                If Not mnExp.共通仮設費.週休２日.Used Then
                                                    ' Example: 10,000,000 × (( 0.1 × 1.1 ) × 1.0 ) ＝
                                                    ' 1,100,000.
                                                    .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                                    .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                                    .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", " & vbNewLine
                                                    .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働)
                                                Else
                                                    ' ICT is only ever tested at this one point in the
                                                    ' 共通仮設費 tree.
                                                    If Not mnExp.共通仮設費.ICT.Used Then
                                                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " × " & TenChaun(mtExpPer(i2).共通仮設費.週休２日) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                                        .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", " & vbNewLine
                                                        .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & ", "
                                                        .説明 = .説明 & mnExp.共通仮設費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.週休２日)
                                                    Else
                                                        ' Example: 10,000,000 × (( 0.1 × 1.1 ) × 1.0 × 1.05
                                                        ' × 1.1 ) ＝ 1,270,500, since 0.11 × 1.05 × 1.1 =
                                                        ' 0.12705.
                                                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " × " & TenChaun(mtExpPer(i2).共通仮設費.週休２日) & " × " & TenChaun(mtExpPer(i2).共通仮設費.ICT) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                                        .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", " & vbNewLine
                                                        .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & ", "
                                                        .説明 = .説明 & mnExp.共通仮設費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.週休２日) & ", " & vbNewLine
                                                        .説明 = .説明 & mnExp.共通仮設費.ICT.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.ICT)
                                                    End If
                                                End If
                                            Else
                                                ' 市街地特別 is placed between the base rate and the
                                                ' place factor. On this path 週休２日 is not tested.
                                                ' Example: 10,000,000 × (( 0.1 × 1.05 × 1.1 ) × 1.0
                                                ' ) ＝ 1,155,000.
                                                .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                                .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                                .説明 = .説明 & mnExp.共通仮設費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & ", " & vbNewLine
                                                .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", "
                                                .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働)
                                            End If
                                        End If
                                    Else
                                        If Not mnExp.共通仮設費.被災地労働.Used Then
                                            ' With 大都市補正 used and 被災地労働 not used, 週休２日 is
                                            ' considered only when 市街地特別 is also used. 大都市補正 alone
                                            ' has no 週休２日 term.
                                            If Not mnExp.共通仮設費.市街地特別.Used Then
                                                ' 大都市補正 multiplies directly after the base rate,
                                                ' ahead of the place factor.
                                                .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × ( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                                .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                                .説明 = .説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & ", "
                                                .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分)
                                            Else
                                                If Not mnExp.共通仮設費.週休２日.Used Then
                                                    ' Example: 10,000,000 × ( 0.1 × 1.2 × 1.05 × 1.1 ) ＝
                                                    ' 1,386,000, since 0.12 × 1.05 = 0.126 and 0.126 ×
                                                    ' 1.1 = 0.1386.
                                                    .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × ( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & " × " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                                    .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                                    .説明 = .説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & ", "
                                                    .説明 = .説明 & mnExp.共通仮設費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & ", " & vbNewLine
                                                    .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分)
                                                Else
                                                    ' Only here does 週休２日 add an outer factor, which
                                                    ' opens a second pair of parentheses around the
                                                    ' product of the base rate, the corrections and the
                                                    ' place factor.
                                                    .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & " × " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.週休２日) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                                    .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                                    .説明 = .説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & ", "
                                                    .説明 = .説明 & mnExp.共通仮設費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & ", " & vbNewLine
                                                    .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", "
                                                    .説明 = .説明 & mnExp.共通仮設費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.週休２日)
                                                End If
                                            End If
                                        Else
                                            ' With both 大都市補正 and 被災地労働 used, 週休２日 is tested only
                                            ' under 市街地特別, and ICT is never tested.
                                            If Not mnExp.共通仮設費.市街地特別.Used Then
                                                ' Example: 10,000,000 × (( 0.1 × 1.2 × 1.1 ) × 1.0 )
                                                ' ＝ 1,320,000.
                                                .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                                .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                                .説明 = .説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & ", "
                                                .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", " & vbNewLine
                                                .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働)
                                            Else
                                                If Not mnExp.共通仮設費.週休２日.Used Then
                                                    .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & " × " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                                    .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                                    .説明 = .説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & ", "
                                                    .説明 = .説明 & mnExp.共通仮設費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & ", " & vbNewLine
                                                    .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", "
                                                    .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働)
                                                Else
                                                    ' This is the longest 共通仮設費 shape: four multiplied
                                                    ' terms inside, then 被災地労働 and 週休２日 outside. The
                                                    ' explanation lists them in the same order, split
                                                    ' after 市街地特別.
                                                    .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & " × " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & " × " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " × " & TenChaun(mtExpPer(i2).共通仮設費.週休２日) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                                    .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                                    .説明 = .説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & ", "
                                                    .説明 = .説明 & mnExp.共通仮設費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & ", " & vbNewLine
                                                    .説明 = .説明 & mnExp.共通仮設費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分) & ", "
                                                    .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & ", "
                                                    .説明 = .説明 & mnExp.共通仮設費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.週休２日)
                                                End If
                                            End If
                                        End If
                                    End If
                            End Select
                        Else
                            '2018年度基準の計算式
                            If Not mnExp.共通仮設費.大都市補正.Used Then
                                ' The 2018 tree tests only 大都市補正, 被災地労働 and 市街地特別. 週休２日 and ICT
                                ' never appear here, whatever their Used flags say.
                                If Not mnExp.共通仮設費.被災地労働.Used Then
                                    ' In the 2018 form the place value is a percentage added to
                                    ' the base rate. Example: 10,000,000 × ( 0.1 ＋ 0.02 ) ＝
                                    ' 1,200,000.
                                    .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × ( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                    .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                    ' The place value is added as a percentage here, so it goes
                                    ' through GetExpFormulaKeihiPer rather than being written as
                                    ' "Name = value" as in the multiplicative forms.
                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.共通仮設費.工事場所区分.Name, mtExpPer(i2).共通仮設費.工事場所区分)
                                Else
                                    If Not mnExp.共通仮設費.市街地特別.Used Then
                                        ' Example: 10,000,000 × (( 0.1 ＋ 0.02 ) × 1.0 ) ＝
                                        ' 1,200,000.
                                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.共通仮設費.工事場所区分.Name, mtExpPer(i2).共通仮設費.工事場所区分) & ", " & vbNewLine
                                        .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働)
                                    Else
                                        ' In the 2018 form, 市街地特別 scales only the base rate before
                                        ' the place rate is added, and 被災地労働 then scales the whole
                                        ' sum. Example: 10,000,000 × (( 0.1 × 1.05 ＋ 0.02 ) × 1.0
                                        ' ) ＝ 1,250,000.
                                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & " ＋ " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & ", " & vbNewLine
                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.共通仮設費.工事場所区分.Name, mtExpPer(i2).共通仮設費.工事場所区分) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働)
                                    End If
                                End If
                            Else
                                ' The four shapes on this side all keep the place percentage
                                ' outside the product that 大都市補正 scales.
                                If Not mnExp.共通仮設費.被災地労働.Used Then
                                    If Not mnExp.共通仮設費.市街地特別.Used Then
                                        ' 大都市補正 scales only the base rate here, before the place
                                        ' percentage is added.
                                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × ( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & " ＋ " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & ", "
                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.共通仮設費.工事場所区分.Name, mtExpPer(i2).共通仮設費.工事場所区分)
                                    Else
                                        ' Example: 10,000,000 × ( 0.1 × 1.2 × 1.05 ＋ 0.02 ) ＝
                                        ' 1,460,000, since 0.126 + 0.02 = 0.146.
                                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × ( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & " × " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & " ＋ " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & ", " & vbNewLine
                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.共通仮設費.工事場所区分.Name, mtExpPer(i2).共通仮設費.工事場所区分)
                                    End If
                                Else
                                    If Not mnExp.共通仮設費.市街地特別.Used Then
                                        ' Example: 10,000,000 × (( 0.1 × 1.2 ＋ 0.02 ) × 1.0 ) ＝
                                        ' 1,400,000.
                                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & " ＋ " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & ", "
                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.共通仮設費.工事場所区分.Name, mtExpPer(i2).共通仮設費.工事場所区分) & ", " & vbNewLine
                                        .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働)
                                    Else
                                        ' The explanation order follows the formula: base rate,
                                        ' 大都市補正, 市街地特別, place percentage, then 被災地労働.
                                        .計算式 = TenChaun(mtTargetPrice(i2).直接工事費) & " × (( " & TenChaun(mtExpPer(i2).共通仮設費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & " × " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & " ＋ " & TenChaun(mtExpPer(i2).共通仮設費.工事場所区分 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).共通仮設費)
                                        .説明 = GetExpFormulaKeihiPer(mnExp.共通仮設費.工種区分.Name, mtExpPer(i2).共通仮設費.工種区分) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.大都市補正) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.市街地特別) & ", " & vbNewLine
                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.共通仮設費.工事場所区分.Name, mtExpPer(i2).共通仮設費.工事場所区分) & ", "
                                        .説明 = .説明 & mnExp.共通仮設費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).共通仮設費.被災地労働)
                                    End If
                                End If
                            End If
                        End If
                End Select
                ' Appended after the Select so that every mode and branch ends with the calc-mode
                ' text. It must stay after the branches, because they assign 説明 rather than append
                ' to it.
                .説明 = .説明 & GetExpFormulaExplainCalcMode(mtExpCalcMode(i2).共通仮設費)

                ' The image-upgrade text is built only while its display flag is set. Otherwise
                ' mn式(i2).ImageUp is not touched and keeps whatever it held. The inner With refers
                ' to ImageUp, and the outer 共通仮設費 With resumes after End With.
                If mDisp.ImageUp.Value Then

                    With mn式(i2).ImageUp
                        .説明 = ""
                        ' This mode list differs from the one for 共通仮設費. It includes eKokudo,
                        ' eTotikairyo and eNexco but not eJyosen. eJyosen, eOkugai, eKouwan and
                        ' every other base year get the additive form that shows 工事場所区分.
                        If (geExp = mdlMe.GEnumExpCalcMode.eKokudo OrElse geExp = mdlMe.GEnumExpCalcMode.eTotikairyo OrElse _
                           geExp = mdlMe.GEnumExpCalcMode.eRindou OrElse geExp = mdlMe.GEnumExpCalcMode.eNexco OrElse _
                           geExp = mdlMe.GEnumExpCalcMode.eTosi OrElse geExp = mdlMe.GEnumExpCalcMode.eSuidou OrElse _
                           geExp = mdlMe.GEnumExpCalcMode.eUser2017) AndAlso (mnPlaceHoseiType = 2020 OrElse mnPlaceHoseiType = 2017) Then


                            ' In the 2017/2020 form only the base rate is shown, and 工事場所区分 is
                            ' left out.
                            .計算式 = TenChaun(mtTargetPrice(i2).ImageUp) & " × " & TenChaun(mtExpPer(i2).ImageUp.基本率 * 0.01) & " ＝ " & TenChaun(mtExpPrice(i2).ImageUp)
                            ' Only the base rate is listed, and there is no trailing separator
                            ' before the calc-mode text appended below.
                            .説明 = GetExpFormulaKeihiPer(mnExp.ImageUp.基本率.Name, mtExpPer(i2).ImageUp.基本率)
                        Else
                            ' Example: 5,000,000 × ( 0.02 ＋ 0.01 ) ＝ 150,000.
                            .計算式 = TenChaun(mtTargetPrice(i2).ImageUp) & " × ( " & TenChaun(mtExpPer(i2).ImageUp.基本率 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).ImageUp.工事場所区分 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).ImageUp)
                            ' These rates come from mtExpPer(i2).ImageUp and its 工事場所区分, not from
                            ' the 共通仮設費 values used above.
                            .説明 = GetExpFormulaKeihiPer(mnExp.ImageUp.基本率.Name, mtExpPer(i2).ImageUp.基本率) & ", "
                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.ImageUp.工事場所区分.Name, mtExpPer(i2).ImageUp.工事場所区分)
                        End If
                        ' This append sits inside the display-flag If. When the flag is off, the
                        ' ImageUp explanation keeps its earlier text together with its earlier
                        ' calc-mode suffix.
                        .説明 = .説明 & GetExpFormulaExplainCalcMode(mtExpCalcMode(i2).ImageUp)
                    End With

                End If

            End With
            ' 現場管理費 is based on 純工事費, not 直接工事費. 説明 is reset for the same reason as for 共通仮設費.
            With mn式(i2).現場管理費
                .説明 = ""
                ' The Used flags read in this Select belong to mnExp.現場管理費 and are separate from
                ' those of 共通仮設費, so the two costs in one column can show different terms.
                Select Case geExp
                    ' eKokudo again checks no Used flag. 砂防補正 and ICT are printed on every run,
                    ' even when the stored values are neutral.
                    Case mdlMe.GEnumExpCalcMode.eKokudo
                        ' The place factor multiplies only the base rate. 時期補正 and 砂防補正 are
                        ' percentages added after that, ICT multiplies the sum, and 被災地労働 and 週休２日
                        ' multiply the result. Example: 20,000,000 × ((( 0.3 × 1.1 ＋ 0.01 ＋ 0 ) ×
                        ' 1.0 ) × 1.0 × 1.0 ) ＝ 6,800,000.
                        .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × ((( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × "

                        ' The formula is built across three statements. Under On Error Resume
                        ' Next, a failure in a later piece leaves a partial formula in 計算式.
                        .計算式 = .計算式 & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01)
                        .計算式 = .計算式 & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.ICT) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " × " & TenChaun(mtExpPer(i2).現場管理費.週休２日) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)

                        .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                        .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正) & ", "
                        .説明 = .説明 & mnExp.現場管理費.ICT.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.ICT) & ", " & vbNewLine
                        .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & ", "
                        .説明 = .説明 & mnExp.現場管理費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.週休２日)
                    Case mdlMe.GEnumExpCalcMode.eTotikairyo

                        ' In eTotikairyo, 時期補正 is added after the whole product, so none of the
                        ' factors scale it. Example: 20,000,000 × ( 0.3 × 1.1 × 1.0 × 1.05 × 1.0 ＋
                        ' 0.01 ) ＝ 20,000,000 × 0.3565 ＝ 7,130,000.
                        .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × ( " & TenChaun((mtExpPer(i2).現場管理費.工種区分) * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分)
                        ' Operator precedence here follows the text. Everything up to "＋" is one
                        ' product, and 時期補正 is added last.
                        .計算式 = .計算式 & "  × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " × " & TenChaun(mtExpPer(i2).現場管理費.週休２日) & " × " & TenChaun(mtExpPer(i2).現場管理費.ICT) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01)
                        .計算式 = .計算式 & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)

                        .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                        .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", " & vbNewLine
                        .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & ", "
                        .説明 = .説明 & mnExp.現場管理費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.週休２日) & ", " & vbNewLine
                        .説明 = .説明 & mnExp.現場管理費.ICT.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.ICT) & ", "
                        ' 時期補正 comes last in the explanation because it is added last in the
                        ' formula.
                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正)
                    Case mdlMe.GEnumExpCalcMode.eOkugai

                        ' Example: 20,000,000 × 0.3 ＝ 6,000,000.
                        .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                        .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分)
                    ' eJyosen has its own case for this cost. Only base year 2017 gives the
                    ' multiplicative form, and 2020 goes to the additive form. In 共通仮設費, by
                    ' contrast, eJyosen with 2020 falls into the multiplicative group.
                    Case mdlMe.GEnumExpCalcMode.eJyosen

                        ' For eJyosen, 週休２日, 時期補正 and 砂防補正 never appear in this cost, and 被災地労働 is
                        ' printed whatever its Used flag says.
                        If mnPlaceHoseiType = 2017 Then
                            ' Example: 20,000,000 × (( 0.3 × 1.1 ) × 1.0 ) ＝ 6,600,000.
                            .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                            .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                            .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", " & vbNewLine
                            .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働)
                        Else
                            ' The additive form here still multiplies by 被災地労働, unlike eNexco's
                            ' additive form. Example: 20,000,000 × (( 0.3 ＋ 0.02 ) × 1.0 ) ＝
                            ' 6,400,000.
                            .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                            .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.工事場所区分.Name, mtExpPer(i2).現場管理費.工事場所区分) & ", " & vbNewLine
                            .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働)
                        End If
                    ' Neither 時期補正 nor 砂防補正 appears for eNexco in this cost, in any base year.
                    Case mdlMe.GEnumExpCalcMode.eNexco

                        ' eNexco has no split by 工種区分 value for this cost. The multiplicative form
                        ' is used for 2017 only.
                        If mnPlaceHoseiType = 2017 Then
                            If Not mnExp.現場管理費.週休２日.Used Then
                                .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", " & vbNewLine
                                .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働)
                            Else
                                ' Example: 20,000,000 × (( 0.3 × 1.1 ) × 1.0 × 1.05 ) ＝ 6,930,000.
                                .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " × " & TenChaun(mtExpPer(i2).現場管理費.週休２日) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", " & vbNewLine
                                .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & ", "
                                .説明 = .説明 & mnExp.現場管理費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.週休２日)
                            End If
                        Else
                            ' The 2018 eNexco form has no 被災地労働 factor. Example: 20,000,000 × (
                            ' 0.3 ＋ 0.02 ) ＝ 6,400,000.
                            .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × ( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                            .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.工事場所区分.Name, mtExpPer(i2).現場管理費.工事場所区分)
                        End If
                    ' eKouwan has no Case of its own for this cost and is not in the list below,
                    ' so it reaches the 2018 tree in every base year.
                    Case Else
                        ' eJyosen is not in this list because it was handled by its own Case
                        ' above.
                        If (geExp = mdlMe.GEnumExpCalcMode.eRindou OrElse _
                            geExp = mdlMe.GEnumExpCalcMode.eTosi OrElse _
                            geExp = mdlMe.GEnumExpCalcMode.eSuidou OrElse _
                            geExp = mdlMe.GEnumExpCalcMode.eUser2017) AndAlso (mnPlaceHoseiType = 2020 OrElse mnPlaceHoseiType = 2017) Then
                            ' As for 共通仮設費, this Select holds a single Case Else arm and adds no
                            ' condition.
                            Select Case geExp
                                Case Else
                                    ' Flags here are tested in the order 砂防補正, 大都市補正, 被災地労働,
                                    ' 市街地特別, 週休２日, ICT. When 砂防補正 is unused, 大都市補正 and 市街地特別 are
                                    ' never tested and only 時期補正 is added to the product. ICT is
                                    ' tested only when 被災地労働 and 週休２日 are both used and neither
                                    ' 大都市補正 nor 市街地特別 is.
                                    If Not mnExp.現場管理費.砂防補正.Used Then
                                        If Not mnExp.現場管理費.被災地労働.Used Then
                                            ' 週休２日 is tested directly here, so with 砂防補正 and 被災地労働
                                            ' both off the only optional factor is 週休２日.
                                            If Not mnExp.現場管理費.週休２日.Used Then
                                                ' Example: 20,000,000 × ( 0.3 × 1.1 ＋ 0.01 ) ＝
                                                ' 6,800,000. 時期補正 is added after the place factor,
                                                ' so the place factor does not scale it.
                                                .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × ( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                                .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正)
                                            Else
                                                ' Example: 20,000,000 × (( 0.3 × 1.1 ＋ 0.01 ) × 1.05
                                                ' ) ＝ 7,140,000, since 0.34 × 1.05 = 0.357.
                                                .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.週休２日) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                                .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", "
                                                .説明 = .説明 & mnExp.現場管理費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.週休２日)
                                            End If
                                        Else
                                            If Not mnExp.現場管理費.週休２日.Used Then
                                                ' Example: 20,000,000 × (( 0.3 × 1.1 ＋ 0.01 ) × 1.0
                                                ' ) ＝ 6,800,000.
                                                .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                                .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                                .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働)
                                            Else
                                                If Not mnExp.現場管理費.ICT.Used Then
                                                    .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " × " & TenChaun(mtExpPer(i2).現場管理費.週休２日) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                    .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                    .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                                    .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & ", "
                                                    .説明 = .説明 & mnExp.現場管理費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.週休２日)
                                                Else
                                                    ' Example: 20,000,000 × (( 0.3 × 1.1 ＋ 0.01 ) × 1.0
                                                    ' × 1.05 × 1.1 ) ＝ 7,854,000, since 0.34 × 1.05 ×
                                                    ' 1.1 = 0.3927.
                                                    .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " × " & TenChaun(mtExpPer(i2).現場管理費.週休２日) & " × " & TenChaun(mtExpPer(i2).現場管理費.ICT) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                    .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                    .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                                    .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & ", "
                                                    .説明 = .説明 & mnExp.現場管理費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.週休２日) & ", " & vbNewLine
                                                    .説明 = .説明 & mnExp.現場管理費.ICT.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.ICT)
                                                End If
                                            End If
                                        End If
                                    Else
                                        If Not mnExp.現場管理費.大都市補正.Used Then
                                            ' On this side 週休２日 is tested only after both 被災地労働
                                            ' and not 市街地特別, so 砂防補正 with no 被災地労働 never shows
                                            ' 週休２日.
                                            If Not mnExp.現場管理費.被災地労働.Used Then
                                                ' 砂防補正 is added as a percentage in the same way as
                                                ' 時期補正.
                                                .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × ( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                                .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                                .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正)
                                            Else
                                                If Not mnExp.現場管理費.市街地特別.Used Then
                                                    If Not mnExp.現場管理費.週休２日.Used Then
                                                        ' Example: 20,000,000 × (( 0.3 × 1.1 ＋ 0.01 ＋ 0.005
                                                        ' ) × 1.0 ) ＝ 6,900,000.
                                                        .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                        .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                        .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正) & ", "
                                                        .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働)
                                                    Else
                                                        If Not mnExp.現場管理費.ICT.Used Then
                                                            .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " × " & TenChaun(mtExpPer(i2).現場管理費.週休２日) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                            .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                            .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正) & ", "
                                                            .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & ", " & vbNewLine
                                                            .説明 = .説明 & mnExp.現場管理費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.週休２日)
                                                        Else
                                                            .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " × " & TenChaun(mtExpPer(i2).現場管理費.週休２日) & " × " & TenChaun(mtExpPer(i2).現場管理費.ICT) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                            .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                            .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正) & ", "
                                                            .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & ", " & vbNewLine
                                                            .説明 = .説明 & mnExp.現場管理費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.週休２日) & ", "
                                                            .説明 = .説明 & mnExp.現場管理費.ICT.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.ICT)
                                                        End If
                                                    End If
                                                Else
                                                    ' 週休２日 is not tested once 市街地特別 is used. Example:
                                                    ' 20,000,000 × (( 0.3 × 1.05 × 1.1 ＋ 0.01 ＋ 0.005 )
                                                    ' × 1.0 ) ＝ 7,230,000, since 0.3465 + 0.015 =
                                                    ' 0.3615.
                                                    .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                    .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                    .説明 = .説明 & mnExp.現場管理費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & ", "
                                                    .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", " & vbNewLine
                                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", "
                                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正) & ", " & vbNewLine
                                                    .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働)
                                                End If
                                            End If
                                        Else
                                            ' ICT is never tested anywhere under 大都市補正 for this
                                            ' cost.
                                            If Not mnExp.現場管理費.被災地労働.Used Then
                                                If Not mnExp.現場管理費.市街地特別.Used Then
                                                    ' 大都市補正 joins the multiplied part with the base rate
                                                    ' and place factor, ahead of the added percentages.
                                                    .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × ( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                    .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                    .説明 = .説明 & mnExp.現場管理費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & ", "
                                                    .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正)
                                                Else
                                                    ' Example: 20,000,000 × ( 0.3 × 1.2 × 1.05 × 1.1 ＋
                                                    ' 0.01 ＋ 0.005 ) ＝ 8,616,000, since 0.4158 + 0.015 =
                                                    ' 0.4308.
                                                    .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × ( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & " × " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                    .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                    .説明 = .説明 & mnExp.現場管理費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & ", "
                                                    .説明 = .説明 & mnExp.現場管理費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & ", " & vbNewLine
                                                    .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正)
                                                End If
                                            Else
                                                If Not mnExp.現場管理費.市街地特別.Used Then
                                                    ' Example: 20,000,000 × (( 0.3 × 1.2 × 1.1 ＋ 0.01 ＋
                                                    ' 0.005 ) × 1.0 ) ＝ 8,220,000, since 0.396 + 0.015 =
                                                    ' 0.411.
                                                    .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                    .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                    .説明 = .説明 & mnExp.現場管理費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & ", "
                                                    .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", " & vbNewLine
                                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", "
                                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正) & ", " & vbNewLine
                                                    .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働)
                                                Else
                                                    If Not mnExp.現場管理費.週休２日.Used Then
                                                        .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & " × " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                        .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                        .説明 = .説明 & mnExp.現場管理費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & ", "
                                                        .説明 = .説明 & mnExp.現場管理費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & ", " & vbNewLine
                                                        .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正) & ", "
                                                        .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働)
                                                    Else
                                                        ' This is the longest 現場管理費 shape in the
                                                        ' multiplicative group. 週休２日 is reached only when
                                                        ' 砂防補正, 大都市補正, 被災地労働 and 市街地特別 are all used.
                                                        .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & " × " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & " × " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " × " & TenChaun(mtExpPer(i2).現場管理費.週休２日) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)
                                                        .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                                        .説明 = .説明 & mnExp.現場管理費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & ", "
                                                        .説明 = .説明 & mnExp.現場管理費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & ", " & vbNewLine
                                                        .説明 = .説明 & mnExp.現場管理費.工事場所区分.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正) & ", "
                                                        .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & ", "
                                                        .説明 = .説明 & mnExp.現場管理費.週休２日.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.週休２日)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                            End Select
                        Else
                            '2018年度基準の計算式
                            If Not mnExp.現場管理費.砂防補正.Used Then
                                ' The 2018 tree never tests 週休２日 or ICT. Because 大都市補正 is tested
                                ' only after 砂防補正 is found used, 大都市補正 never appears without 砂防補正.
                                If Not mnExp.現場管理費.被災地労働.Used Then
                                    ' The 2018 form adds three percentages. Example: 20,000,000 ×
                                    ' ( 0.3 ＋ 0.02 ＋ 0.01 ) ＝ 6,600,000.
                                    .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × ( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)

                                    .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.工事場所区分.Name, mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正)
                                Else
                                    ' Example: 20,000,000 × (( 0.3 ＋ 0.02 ＋ 0.01 ) × 1.0 ) ＝
                                    ' 6,600,000.
                                    .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)

                                    .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.工事場所区分.Name, mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                    .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                    .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働)
                                End If
                            Else
                                If Not mnExp.現場管理費.大都市補正.Used Then
                                    If Not mnExp.現場管理費.被災地労働.Used Then
                                        ' Example: 20,000,000 × ( 0.3 ＋ 0.02 ＋ 0.01 ＋ 0.005 ) ＝
                                        ' 6,700,000.
                                        .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × ( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)

                                        .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.工事場所区分.Name, mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                        .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正)
                                    Else
                                        If Not mnExp.現場管理費.市街地特別.Used Then

                                            .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)

                                            .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.工事場所区分.Name, mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正) & ", "
                                            .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働)
                                        Else
                                            ' As for 共通仮設費, 市街地特別 scales only the base rate. The
                                            ' place, 時期補正 and 砂防補正 percentages are added after it,
                                            ' and 被災地労働 multiplies the total.
                                            .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)

                                            .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                            .説明 = .説明 & mnExp.現場管理費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & ", "
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.工事場所区分.Name, mtExpPer(i2).現場管理費.工事場所区分) & ", " & vbNewLine
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", "
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正) & ", " & vbNewLine
                                            .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働)
                                        End If
                                    End If
                                Else
                                    If Not mnExp.現場管理費.被災地労働.Used Then
                                        If Not mnExp.現場管理費.市街地特別.Used Then
                                            ' Example: 20,000,000 × ( 0.3 × 1.2 ＋ 0.02 ＋ 0.01 ＋
                                            ' 0.005 ) ＝ 7,900,000, since 0.36 + 0.035 = 0.395.
                                            .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × ( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)

                                            .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                            .説明 = .説明 & mnExp.現場管理費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & ", "
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.工事場所区分.Name, mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正)
                                        Else
                                            .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × ( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & " × " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)

                                            .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                            .説明 = .説明 & mnExp.現場管理費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & ", "
                                            .説明 = .説明 & mnExp.現場管理費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & ", " & vbNewLine
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.工事場所区分.Name, mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正)
                                        End If
                                    Else
                                        If Not mnExp.現場管理費.市街地特別.Used Then
                                            .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)

                                            .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                            .説明 = .説明 & mnExp.現場管理費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & ", "
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.工事場所区分.Name, mtExpPer(i2).現場管理費.工事場所区分) & ", " & vbNewLine
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", "
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正) & ", " & vbNewLine
                                            .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働)
                                        Else
                                            ' Only 大都市補正 and 市街地特別 scale the base rate in the 2018
                                            ' form. Every other percentage is added, and 被災地労働
                                            ' multiplies the total.
                                            .計算式 = TenChaun(mtTargetPrice(i2).純工事費) & " × (( " & TenChaun(mtExpPer(i2).現場管理費.工種区分 * 0.01) & " × " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & " × " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.工事場所区分 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.時期補正 * 0.01) & " ＋ " & TenChaun(mtExpPer(i2).現場管理費.砂防補正 * 0.01) & " ) × " & TenChaun(mtExpPer(i2).現場管理費.被災地労働) & " ) ＝ " & TenChaun(mtExpPrice(i2).現場管理費)

                                            .説明 = GetExpFormulaKeihiPer(mnExp.現場管理費.工種区分.Name, mtExpPer(i2).現場管理費.工種区分) & ", "
                                            .説明 = .説明 & mnExp.現場管理費.大都市補正.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.大都市補正) & ", "
                                            .説明 = .説明 & mnExp.現場管理費.市街地特別.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.市街地特別) & ", " & vbNewLine
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.工事場所区分.Name, mtExpPer(i2).現場管理費.工事場所区分) & ", "
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.時期補正.Name, mtExpPer(i2).現場管理費.時期補正) & ", " & vbNewLine
                                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.現場管理費.砂防補正.Name, mtExpPer(i2).現場管理費.砂防補正) & ", "
                                            .説明 = .説明 & mnExp.現場管理費.被災地労働.Name & " = " & TenChaun(mtExpPer(i2).現場管理費.被災地労働)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                End Select
                .説明 = .説明 & GetExpFormulaExplainCalcMode(mtExpCalcMode(i2).現場管理費)
            End With
            With mn式(i2).一般管理費
                .説明 = ""

                ' 一般管理費 is based on 工事原価. Apart from eOkugai, neither geExp nor the base year
                ' changes its shape; only 契約保証費別記 does.
                Select Case geExp
                    ' eOkugai shows the base rate alone and ignores 契約保証費別記 here. 契約保証費 is still
                    ' built separately at the end whenever that flag is used.
                    Case mdlMe.GEnumExpCalcMode.eOkugai

                        ' Example: 30,000,000 × 0.1 ＝ 3,000,000.
                        .計算式 = TenChaun(mtTargetPrice(i2).工事原価) & " × " & TenChaun(mtExpPer(i2).一般管理費.基本率 * 0.01) & " ＝ " & TenChaun(mtExpPrice(i2).一般管理費)
                        .説明 = GetExpFormulaKeihiPer(mnExp.一般管理費.基本率.Name, mtExpPer(i2).一般管理費.基本率)
                    Case Else
                        ' The same 契約保証費別記 flag decides whether 契約保証 is added inside 一般管理費 here or
                        ' shown on its own as 契約保証費 further down, so the guarantee is listed once.
                        ' Worked example with the guarantee included: 30,000,000 × ( 0.1 × 1.05 ＋
                        ' 0.0004 ) ＝ 3,162,000, where 契約保証 0.04 is scaled to 0.0004.
                        If Not mnExp.一般管理費.契約保証費別記.Used Then

                            .計算式 = TenChaun(mtTargetPrice(i2).工事原価) & " × ( " & TenChaun(mtExpPer(i2).一般管理費.基本率 * 0.01) & " × " & TenChaun(mtExpPer(i2).一般管理費.前払金) & " ＋ " & TenChaun(mtExpPer(i2).一般管理費.契約保証 * 0.01) & " ) ＝ " & TenChaun(mtExpPrice(i2).一般管理費)

                            .説明 = GetExpFormulaKeihiPer(mnExp.一般管理費.基本率.Name, mtExpPer(i2).一般管理費.基本率) & ", "
                            ' 前払金 multiplies the base rate, so it is listed raw as "Name = value",
                            ' while 契約保証 is added as a percentage and goes through
                            ' GetExpFormulaKeihiPer.
                            .説明 = .説明 & mnExp.一般管理費.前払金.Name & " = " & TenChaun(mtExpPer(i2).一般管理費.前払金) & ", "
                            .説明 = .説明 & GetExpFormulaKeihiPer(mnExp.一般管理費.契約保証.Name, mtExpPer(i2).一般管理費.契約保証)

                        Else


                            ' Example: 30,000,000 × ( 0.1 × 1.05 ) ＝ 3,150,000. The guarantee then
                            ' appears as 契約保証費 at the end of the loop.
                            .計算式 = TenChaun(mtTargetPrice(i2).工事原価) & " × ( " & TenChaun(mtExpPer(i2).一般管理費.基本率 * 0.01) & " × " & TenChaun(mtExpPer(i2).一般管理費.前払金) & " ) ＝ " & TenChaun(mtExpPrice(i2).一般管理費)

                            .説明 = GetExpFormulaKeihiPer(mnExp.一般管理費.基本率.Name, mtExpPer(i2).一般管理費.基本率) & ", "
                            .説明 = .説明 & mnExp.一般管理費.前払金.Name & " = " & TenChaun(mtExpPer(i2).一般管理費.前払金)

                        End If

                End Select

                ' This append runs after both branches because each of them assigns 説明 outright.
                .説明 = .説明 & GetExpFormulaExplainCalcMode(mtExpCalcMode(i2).一般管理費)
            End With
            ' 技術者間接費 and 機器管理費 are built only while the 機器間接費 display flag is set. Otherwise their
            ' text is left as it was.
            If mDisp.機器間接費.Value Then
                With mn式(i2).技術者間接費
                    ' 説明 for this cost is assigned outright further down, so only 計算式 is started
                    ' here.
                    .計算式 = "( "

                    ' Each loop runs its cursor through to EOF, so any later reader of these lists
                    ' must call MoveFirst again. The same cursor position is not kept between
                    ' columns.
                    mclsGijyutusya.MoveFirst()

                    ' The first row is written without the zero test used for later rows, so the
                    ' sum never opens with "＋", even when both of its values are zero. The row is
                    ' read straight after MoveFirst without checking EOF.
                    .計算式 = .計算式 & TenChaun(mclsGijyutusya.Quant(i2)) & " × " & TenChaun(mclsGijyutusya.Price(i2))

                    mclsGijyutusya.MoveNext()

                    Do Until mclsGijyutusya.EOF
                        ' Later rows are left out only when both Data and Quant are zero. A row
                        ' with just one of them nonzero is still printed.
                        If mclsGijyutusya.Price(i2) <> 0 OrElse mclsGijyutusya.Quant(i2) <> 0 Then
                            ' Quant and Price take i2, so each column prints its own quantities
                            ' and prices from the shared rows.
                            .計算式 = .計算式 & " ＋ " & TenChaun(mclsGijyutusya.Quant(i2)) & " × " & TenChaun(mclsGijyutusya.Price(i2))
                        End If
                        mclsGijyutusya.MoveNext()
                    Loop

                    ' The sum of quantity × unit price is scaled by the percentage rate. Example:
                    ' ( 2 × 30,000 ＋ 1 × 50,000 ) × 0.2 ＝ 22,000.
                    .計算式 = .計算式 & " ) × " & TenChaun(mtExpPer(i2).機器間接費.技術者間接費 * 0.01)

                    ' This literal joins the two bracketed sums into one formula, ahead of the
                    ' single "＝".
                    .計算式 = .計算式 & " ＋ ( "

                    ' The second list follows the same pattern with its own rate, 技術者間接費SI. The
                    ' two bracketed parts are added to give the one amount after "＝".
                    mclsGijyutusyaSI.MoveFirst()

                    .計算式 = .計算式 & TenChaun(mclsGijyutusyaSI.Quant(i2)) & " × " & TenChaun(mclsGijyutusyaSI.Price(i2))

                    mclsGijyutusyaSI.MoveNext()

                    Do Until mclsGijyutusyaSI.EOF
                        If mclsGijyutusyaSI.Price(i2) <> 0 OrElse mclsGijyutusyaSI.Quant(i2) <> 0 Then
                            .計算式 = .計算式 & " ＋ " & TenChaun(mclsGijyutusyaSI.Quant(i2)) & " × " & TenChaun(mclsGijyutusyaSI.Price(i2))
                        End If
                        mclsGijyutusyaSI.MoveNext()
                    Loop

                    .計算式 = .計算式 & " ) × " & TenChaun(mtExpPer(i2).機器間接費.技術者間接費SI * 0.01)

                    ' Example: ( 2 × 30,000 ) × 0.2 ＋ ( 1 × 40,000 ) × 0.1 ＝ 16,000, since 12,000
                    ' + 4,000 = 16,000.
                    .計算式 = .計算式 & " ＝ " & TenChaun(mtExpPrice(i2).技術者間接費)

                    ' The SI rate is printed raw with "％" appended, not through
                    ' GetExpFormulaKeihiPer, and it sits in parentheses. The next line tells the
                    ' reader what the parentheses mean.
                    .説明 = GetExpFormulaKeihiPer(mnExp.機器間接費.技術者間接費.Name, mtExpPer(i2).機器間接費.技術者間接費) & " ( " & TenChaun(mtExpPer(i2).機器間接費.技術者間接費SI) & "％ ), " & vbNewLine

                    ' The note comes after the vbNewLine and has no separator of its own, so the
                    ' calc-mode text is appended right after it.
                    .説明 = .説明 & "( 括弧内はシステム・インテグレータのデータ )"

                    .説明 = .説明 & GetExpFormulaExplainCalcMode(mtExpCalcMode(i2).技術者間接費)
                End With

                ' 機器管理費 is based on 機器単体費, unlike the other costs, which use 直接工事費, 純工事費 or 工事原価.
                With mn式(i2).機器管理費
                    ' Example: 8,000,000 × ( 0.05 × 1.2 ) ＝ 480,000.
                    .計算式 = TenChaun(mtTargetPrice(i2).機器単体費) & " × ( " & TenChaun(mtExpPer(i2).機器間接費.機器管理費基本 * 0.01) & " × " & TenChaun(mtExpPer(i2).機器間接費.機器管理補正) & " ) ＝ " & TenChaun(mtExpPrice(i2).機器管理費)
                    ' The label comes from 機器管理費.Name, while the value shown is 機器管理費基本.
                    .説明 = GetExpFormulaKeihiPer(mnExp.機器間接費.機器管理費.Name, mtExpPer(i2).機器間接費.機器管理費基本) & ", "
                    ' 機器管理補正 multiplies the base rate, so it is listed raw instead of through
                    ' GetExpFormulaKeihiPer.
                    .説明 = .説明 & mnExp.機器間接費.機器管理補正.Name & " = " & TenChaun(mtExpPer(i2).機器間接費.機器管理補正)
                    .説明 = .説明 & GetExpFormulaExplainCalcMode(mtExpCalcMode(i2).機器管理費)
                End With
            End If

            ' Built only when 契約保証費別記 is used, independent of geExp and of the display flags. This
            ' is the counterpart of the 一般管理費 branch that leaves 契約保証 out. Example: 30,000,000 ×
            ' 0.0004 ＝ 12,000.
            If mnExp.一般管理費.契約保証費別記.Used Then
                With mn式(i2).契約保証費
                    ' This uses the same 契約保証 rate that the 一般管理費 branch adds when the flag is
                    ' off. Which of the two shows it depends only on 契約保証費別記.
                    .計算式 = TenChaun(mtTargetPrice(i2).工事原価) & " × " & TenChaun(mtExpPer(i2).一般管理費.契約保証 * 0.01) & " ＝ " & TenChaun(mtExpPrice(i2).契約保証費)
                    .説明 = GetExpFormulaKeihiPer(mnExp.一般管理費.契約保証.Name, mtExpPer(i2).一般管理費.契約保証)
                    ' When the flag is off, 契約保証費 is not rebuilt and keeps its earlier formula and
                    ' explanation.
                    .説明 = .説明 & GetExpFormulaExplainCalcMode(mtExpCalcMode(i2).契約保証費)
                End With

            End If

        Next i2
        ' Clear whatever error On Error Resume Next left behind, so Err.Number is 0 when this
        ' method returns.
        If Err.Number <> 0 Then Err.Clear()
    End Sub
End Class
