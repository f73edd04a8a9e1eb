' Loads and holds the overhead-cost (経費) settings, rates, fixed prices and display options for a
' set of estimate slots. It reads them from the shared MdlDatabase.gclsDataExp record set and
' exposes each slot's direct construction cost, construction price and scaled correction amounts.
' Get_経費環境の取得 walks the records for mdlMe.geExp and fills the shared fields. Records whose Kind is
' -1 set slot-independent switches in mnExp and mDisp, while any other Kind is used as the slot
' index into the per-slot arrays. The indexed properties and Get_直接工事費の取得 read and write those
' same per-slot arrays, and the 補正額 setter rebuilds m補正 from the m補正_Before baseline. Most members
' run under On Error Resume Next and clear Err before returning, so a failing statement is skipped
' rather than raised to the caller.
Imports C1.Win.C1FlexGrid


Partial Friend Class ClassExpKokudo

    ''' <summary>
    ''' Setting the flag also picks which data set meExpData refers to: eNone and eSum both map to
    ''' eCurrent, eTemp maps to eTemp, and any other value leaves meExpData as it was.
    ''' </summary>
    Public Property SumFlg() As MdlExpCalc.GEnumExpSumFlg
        Get
            Return meSumFlg
        End Get
        Set(ByVal value As MdlExpCalc.GEnumExpSumFlg)
            meSumFlg = value
            Select Case meSumFlg
                Case MdlExpCalc.GEnumExpSumFlg.eNone, MdlExpCalc.GEnumExpSumFlg.eSum
                    meExpData = genumExpData.eCurrent
                Case MdlExpCalc.GEnumExpSumFlg.eTemp
                    meExpData = genumExpData.eTemp
            End Select

            ' Clears any error number still pending so it does not reach the caller's own Err
            ' checks.
            If Err.Number <> 0 Then Err.Clear()

        End Set
    End Property
    ''' <summary>
    ''' Backing field for SumFlg; SetGridKousyuWord passes it on to MdlExpCalc.ExpWriteKousyuWord.
    ''' </summary>
    Private meSumFlg As MdlExpCalc.GEnumExpSumFlg
    ''' <summary>
    ''' Kept in step with meSumFlg by the SumFlg setter.
    ''' </summary>
    Private meExpData As genumExpData

    Private mnPlaceHoseiType As Integer

    Private dtExp As DataTable

    '品分比率用

    'Target工事価格・直接工事費

    Private mnExp As TypeExp
    Private mtExpPerBefore As TypeExpPer

    Public Sub SetGridKousyuWord()
        On Error Resume Next
        ' Writes the work-type wording for the current sum flag; errors from the call are
        ' swallowed.
        MdlExpCalc.ExpWriteKousyuWord(meSumFlg)
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Default indexed property, so an instance can be indexed directly by slot number. Under On
    ''' Error Resume Next an invalid nMit makes the getter return 0 and the setter do nothing.
    ''' </summary>
    Default Public Property 直接工事費(ByVal nMit As Integer) As Decimal
        Get
            On Error Resume Next
            直接工事費 = mtExpPrice(nMit).直接工事費
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As Decimal)
            On Error Resume Next
            mtExpPrice(nMit).直接工事費 = Value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    ''' <summary>
    ''' Round-trips the direct construction costs of slots 0 to 3 through MdlExpCalc.Set_直接工事費の設定.
    ''' The values are copied into a four-element array, and the call can change its elements in
    ''' place because the array object itself is shared. The results are then copied back into
    ''' mtExpPrice.
    ''' </summary>
    Public Sub Get_直接工事費の取得()
        On Error Resume Next
        ' Dim adcTmp(3) gives indexes 0 to 3, matching both loop bounds.
        Dim adcTmp(3) As Decimal
        Dim nCnt As Integer
        For nCnt = 0 To 3
            adcTmp(nCnt) = mtExpPrice(nCnt).直接工事費
        Next
        MdlExpCalc.Set_直接工事費の設定(adcTmp, False)

        ' The copy-back must follow the call so any adjustment made to adcTmp reaches the stored
        ' prices; if the call fails, Resume Next still copies back the unchanged values.
        For nCnt = 0 To 3
            mtExpPrice(nCnt).直接工事費 = adcTmp(nCnt)
        Next
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Read-only; an invalid index yields 0 because the failed read is skipped.
    ''' </summary>
    Public ReadOnly Property 工事価格(ByVal nMit As Integer) As Decimal
        Get
            On Error Resume Next
            工事価格 = mtExpPrice(nMit).工事価格
            If Err.Number <> 0 Then Err.Clear()
        End Get
    End Property

    ''' <summary>
    ''' Fills the overhead settings, per-slot rates, fixed prices, rounding rules and discounts from
    ''' every record matching mdlMe.geExp. Mdl selects the item and Kind selects slot-wide (-1) or a
    ''' slot. Fields with no matching record keep their previous values.
    ''' </summary>
    Public Sub Get_経費環境の取得()
        On Error Resume Next
        ' The record set is sorted before searching; a field written by more than one matching
        ' record keeps the value from whichever is visited last.
        MdlDatabase.gclsDataExp.Sort()
        ' Searches with mdlMe.geExp and -999999 for the next three keys; if nothing matches,
        ' NoMatch is already true and the loop body never runs.
        MdlDatabase.gclsDataExp.FindFirst(mdlMe.geExp, -999999, -999999, -999999, 0)
        Do While Not MdlDatabase.gclsDataExp.NoMatch
            Dim sText As String
            Dim asText() As String
            ' Kind -1 marks a slot-wide setting; any other Kind is a slot number.
            Select Case MdlDatabase.gclsDataExp.Kind
                Case -1
                    ' Mdl is the item code. For most codes the matching mnExp entry is marked Used
                    ' and takes Result through ThatsNullInt.
                    Select Case MdlDatabase.gclsDataExp.Mdl
                        Case 2
                            mnExp.共通仮設費.工種区分.Used = True
                            mnExp.共通仮設費.工種区分.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 5
                            mnExp.共通仮設費.工事場所区分.Used = True
                            mnExp.共通仮設費.工事場所区分.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 11
                            mnExp.共通仮設費.海上輸送.Used = True
                            mnExp.共通仮設費.海上輸送.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 14
                            mnExp.共通仮設費.維持補正.Used = True
                            mnExp.共通仮設費.維持補正.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 27
                            mnExp.共通仮設費.大都市補正.Used = True
                            mnExp.共通仮設費.大都市補正.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 34
                            mnExp.共通仮設費.被災地労働.Used = True
                            mnExp.共通仮設費.被災地労働.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 38
                            mnExp.共通仮設費.市街地特別.Used = True
                            mnExp.共通仮設費.市街地特別.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 47
                            mnExp.共通仮設費.週休２日.Used = True
                            mnExp.共通仮設費.週休２日.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 32
                            mnExp.共通仮設費.ICT.Used = True
                            mnExp.共通仮設費.ICT.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 8
                            mnExp.ImageUp.基本率.Used = True
                            mnExp.ImageUp.基本率.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 6
                            mnExp.ImageUp.工事場所区分.Used = True
                            mnExp.ImageUp.工事場所区分.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 1
                            mnExp.現場管理費.工種区分.Used = True
                            mnExp.現場管理費.工種区分.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 4
                            mnExp.現場管理費.工事場所区分.Used = True
                            mnExp.現場管理費.工事場所区分.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 13
                            mnExp.現場管理費.砂防補正.Used = True
                            mnExp.現場管理費.砂防補正.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 21
                            mnExp.現場管理費.時期補正.Used = True
                            mnExp.現場管理費.時期補正.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 28
                            mnExp.現場管理費.大都市補正.Used = True
                            mnExp.現場管理費.大都市補正.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 33
                            mnExp.現場管理費.被災地労働.Used = True
                            mnExp.現場管理費.被災地労働.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 39
                            mnExp.現場管理費.市街地特別.Used = True
                            mnExp.現場管理費.市街地特別.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 46
                            mnExp.現場管理費.週休２日.Used = True
                            mnExp.現場管理費.週休２日.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 31
                            mnExp.現場管理費.ICT.Used = True
                            mnExp.現場管理費.ICT.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 1101
                            mnExp.現場管理費.週休２日種別.Used = True
                            mnExp.現場管理費.週休２日種別.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 3
                            mnExp.一般管理費.基本率.Used = True
                            mnExp.一般管理費.基本率.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 7
                            mnExp.一般管理費.前払金.Used = True
                            mnExp.一般管理費.前払金.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 10
                            mnExp.一般管理費.契約保証.Used = True
                            mnExp.一般管理費.契約保証.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 17
                            ' Codes 17, 18 and 19 only toggle display flags: any non-zero Result
                            ' turns them on.
                            mDisp.ImageUp.Value = (MdlDatabase.gclsDataExp.Result <> 0)
                        Case 18
                            mDisp.消費税表示.Value = (MdlDatabase.gclsDataExp.Result <> 0)
                        Case 19
                            mDisp.内訳記載.Value = (MdlDatabase.gclsDataExp.Result <> 0)
                        Case 29
                            ' Code 29 drives both the display flag and the equipment indirect-cost
                            ' entry from the same Result.
                            mDisp.機器間接費.Value = (MdlDatabase.gclsDataExp.Result <> 0)
                            mnExp.機器間接費.機器間接費.Used = True
                            mnExp.機器間接費.機器間接費.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 35
                            mnExp.機器間接費.技術者間接費.Used = True
                            mnExp.機器間接費.技術者間接費.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 37
                            ' Code 37 marks both 機器管理費 and 機器管理補正 as used but stores the value
                            ' only in 機器管理補正.
                            mnExp.機器間接費.機器管理費.Used = True
                            mnExp.機器間接費.機器管理補正.Used = True
                            mnExp.機器間接費.機器管理補正.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.Result)
                        Case 40
                            ' Here Used depends on Result being non-zero, while the value comes
                            ' from the LclStr1 text.
                            mnExp.一般管理費.契約保証費別記.Used = (MdlDatabase.gclsDataExp.Result <> 0)
                            mnExp.一般管理費.契約保証費別記.Value = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.LclStr1)
                        Case 44
                            ' Legal welfare cost: Used comes from Result, while location and total
                            ' labour come from LclStr4 and LclStr5.
                            mnExp.法定福利費.Used = (MdlDatabase.gclsDataExp.Result <> 0)
                            mnExp.法定福利費.Location = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.LclStr4)
                            mnExp.法定福利費.TotalRoumu = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.LclStr5)
                            ' The stored text marks line breaks with the two characters backslash
                            ' and n; VB has no "\n" escape, so they are replaced literally with CR
                            ' LF.
                            sText = mdlProc.ThatsNull(MdlDatabase.gclsDataExp.LclStr2).Replace("\n", vbCrLf)
                            ' Appending a separator guarantees at least two elements, so asText(1)
                            ' always exists: "abc" becomes "abc|" and splits into "abc" and an
                            ' empty string, while "a|b" yields "a", "b" and an empty third part
                            ' that is not read.
                            asText = (sText & "|").Split("|"c)
                            mnExp.法定福利費.TextOutline1 = mdlProc.ThatsNull(asText(0))
                            mnExp.法定福利費.TextOutline2 = mdlProc.ThatsNull(asText(1))
                            ' Comparison binds tighter than And, so this is Used And (Location =
                            ' 0): the display flag is on only for a used entry at location 0.
                            mDisp.法定福利費.Value = mnExp.法定福利費.Used And mnExp.法定福利費.Location = 0
                        ' Codes listed here are accepted and leave every field unchanged.
                        Case 9, 12, 15, 16, 20, 22, 23, 24, 25, 26, 30, 36, 41, 42, 43, 45
                    End Select
                Case Else
                    ' nKind indexes every per-slot array below; an out-of-range Kind makes the
                    ' assignment fail, and Resume Next skips it.
                    Dim nKind As Integer = MdlDatabase.gclsDataExp.Kind
                    Select Case MdlDatabase.gclsDataExp.Mdl
                        Case 2
                            ' Rate records store Result directly into the slot's mtExpPer entry,
                            ' with no ThatsNullInt conversion.
                            mtExpPer(nKind).共通仮設費.工種区分 = MdlDatabase.gclsDataExp.Result
                        Case 5
                            mtExpPer(nKind).共通仮設費.工事場所区分 = MdlDatabase.gclsDataExp.Result
                        Case 11
                            mtExpPer(nKind).共通仮設費.海上輸送 = MdlDatabase.gclsDataExp.Result
                        Case 14
                            mtExpPer(nKind).共通仮設費.維持補正 = MdlDatabase.gclsDataExp.Result
                        Case 27
                            mtExpPer(nKind).共通仮設費.大都市補正 = MdlDatabase.gclsDataExp.Result
                        Case 34
                            mtExpPer(nKind).共通仮設費.被災地労働 = MdlDatabase.gclsDataExp.Result
                        Case 38
                            mtExpPer(nKind).共通仮設費.市街地特別 = MdlDatabase.gclsDataExp.Result
                        Case 47
                            mtExpPer(nKind).共通仮設費.週休２日 = MdlDatabase.gclsDataExp.Result
                        Case 32
                            mtExpPer(nKind).共通仮設費.ICT = MdlDatabase.gclsDataExp.Result
                        Case 8
                            mtExpPer(nKind).ImageUp.基本率 = MdlDatabase.gclsDataExp.Result
                        Case 6
                            mtExpPer(nKind).ImageUp.工事場所区分 = MdlDatabase.gclsDataExp.Result
                        Case 1
                            mtExpPer(nKind).現場管理費.工種区分 = MdlDatabase.gclsDataExp.Result
                        Case 4
                            mtExpPer(nKind).現場管理費.工事場所区分 = MdlDatabase.gclsDataExp.Result
                        Case 13
                            mtExpPer(nKind).現場管理費.砂防補正 = MdlDatabase.gclsDataExp.Result
                        Case 28
                            mtExpPer(nKind).現場管理費.大都市補正 = MdlDatabase.gclsDataExp.Result
                        Case 21
                            ' Code 21 also switches on the slot-independent 時期補正 flag, so a record
                            ' for any one slot marks it Used for all.
                            mnExp.現場管理費.時期補正.Used = True
                            mtExpPer(nKind).現場管理費.時期補正 = MdlDatabase.gclsDataExp.Result
                        Case 33
                            mtExpPer(nKind).現場管理費.被災地労働 = MdlDatabase.gclsDataExp.Result
                        Case 39
                            mtExpPer(nKind).現場管理費.市街地特別 = MdlDatabase.gclsDataExp.Result
                        Case 46
                            mtExpPer(nKind).現場管理費.週休２日 = MdlDatabase.gclsDataExp.Result
                        Case 31
                            mtExpPer(nKind).現場管理費.ICT = MdlDatabase.gclsDataExp.Result
                        Case 1101
                            mtExpPer(nKind).現場管理費.週休２日種別 = MdlDatabase.gclsDataExp.Result
                        Case 3
                            mtExpPer(nKind).一般管理費.基本率 = MdlDatabase.gclsDataExp.Result
                        Case 7
                            mtExpPer(nKind).一般管理費.前払金 = MdlDatabase.gclsDataExp.Result
                        Case 10
                            mtExpPer(nKind).一般管理費.契約保証 = MdlDatabase.gclsDataExp.Result
                        Case 15
                            ' The rounding position is the length of Result's text minus one: a
                            ' Result of 1000, read as "1000", gives 3. The rounding kind comes
                            ' from LclStr1.
                            mDisp.直接工事費の切捨.Pos(nKind) = Len(mdlProc.ThatsNull(MdlDatabase.gclsDataExp.Result)) - 1
                            mDisp.直接工事費の切捨.Kind(nKind) = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.LclStr1)
                        Case 16
                            mDisp.工事価格の切捨.Pos(nKind) = Len(mdlProc.ThatsNull(MdlDatabase.gclsDataExp.Result)) - 1
                            mDisp.工事価格の切捨.Kind(nKind) = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.LclStr1)
                        Case 51
                            ' Fixed-price records (51 to 54, 44, 57 to 59) store Total as the
                            ' slot's amount and Move, cast to GEnumExpCalcFixedMode, as its
                            ' calculation mode.
                            mtExpPrice(nKind).共通仮設費 = MdlDatabase.gclsDataExp.Total
                            mtExpCalcMode(nKind).共通仮設費 = CType(MdlDatabase.gclsDataExp.Move, MdlExpCalc.GEnumExpCalcFixedMode)
                        Case 52
                            mtExpPrice(nKind).ImageUp = MdlDatabase.gclsDataExp.Total
                            mtExpCalcMode(nKind).ImageUp = CType(MdlDatabase.gclsDataExp.Move, MdlExpCalc.GEnumExpCalcFixedMode)
                        Case 53
                            mtExpPrice(nKind).現場管理費 = MdlDatabase.gclsDataExp.Total
                            mtExpCalcMode(nKind).現場管理費 = CType(MdlDatabase.gclsDataExp.Move, MdlExpCalc.GEnumExpCalcFixedMode)
                        Case 54
                            mtExpPrice(nKind).一般管理費 = MdlDatabase.gclsDataExp.Total
                            mtExpCalcMode(nKind).一般管理費 = CType(MdlDatabase.gclsDataExp.Move, MdlExpCalc.GEnumExpCalcFixedMode)
                            ' mbIppanFixedPriceRound is one field, not per slot. It is true only
                            ' when LclStr6 is exactly "ROUND", and the last code-54 record visited
                            ' decides it.
                            mbIppanFixedPriceRound = (mdlProc.ThatsNull(MdlDatabase.gclsDataExp.LclStr6) = "ROUND")
                        Case 44
                            mtExpPrice(nKind).法定福利費 = MdlDatabase.gclsDataExp.Total
                            mtExpCalcMode(nKind).法定福利費 = CType(MdlDatabase.gclsDataExp.Move, MdlExpCalc.GEnumExpCalcFixedMode)
                            ' The same Total is also kept as the legal welfare base price in the
                            ' slot's rate data.
                            mtExpPer(nKind).法定福利費.PriceMoto = MdlDatabase.gclsDataExp.Total
                        Case 71
                            mDisp.消費税前値引き(nKind).IsUsed = True
                            mDisp.消費税前値引き(nKind).Total = MdlDatabase.gclsDataExp.Total
                            mDisp.消費税前値引き(nKind).Per = MdlDatabase.gclsDataExp.Result
                            ' An LclStr1 value of 1 prefixes the discount with a full-width space
                            ' and a triangle mark; any other value gives an empty prefix.
                            Select Case mdlProc.ThatsNullNum(MdlDatabase.gclsDataExp.LclStr1, 0)
                                Case 1
                                    mDisp.消費税前値引き(nKind).sStr = "　▲"
                                Case Else
                                    mDisp.消費税前値引き(nKind).sStr = ""
                            End Select
                            ' The discount method comes from LclStr2, with 0 passed as
                            ' ThatsNullNum's fallback argument.
                            mDisp.消費税前値引き(nKind).Method = CType(mdlProc.ThatsNullNum(MdlDatabase.gclsDataExp.LclStr2, 0), MdlExpCalc.GEnumExpDiscountMode)
                        Case 73
                            ' Amount correction: Total is the target amount, Result is the
                            ' adjustment mode and LclStr1 is the construction price.
                            mn金額訂正の方法(nKind).Used = True
                            mn金額訂正の方法(nKind).金額 = MdlDatabase.gclsDataExp.Total
                            mn金額訂正の方法(nKind).調整方法 = CType(MdlDatabase.gclsDataExp.Result, MdlExpCalc.GEnumExpAutoCorrectAdjustMode)
                            mn金額訂正の方法(nKind).工事価格 = mdlProc.ThatsNullNum(MdlDatabase.gclsDataExp.LclStr1, 0)
                        Case 57
                            ' Code 57 writes the same contract-guarantee rate field as code 10,
                            ' plus its own fixed price and mode.
                            mtExpPer(nKind).一般管理費.契約保証 = MdlDatabase.gclsDataExp.Result
                            mtExpPrice(nKind).契約保証費 = MdlDatabase.gclsDataExp.Total
                            mtExpCalcMode(nKind).契約保証費 = CType(MdlDatabase.gclsDataExp.Move, MdlExpCalc.GEnumExpCalcFixedMode)
                        Case 58
                            mtExpPrice(nKind).技術者間接費 = MdlDatabase.gclsDataExp.Total
                            mtExpCalcMode(nKind).技術者間接費 = CType(MdlDatabase.gclsDataExp.Move, MdlExpCalc.GEnumExpCalcFixedMode)
                        Case 59
                            mtExpPrice(nKind).機器管理費 = MdlDatabase.gclsDataExp.Total
                            mtExpCalcMode(nKind).機器管理費 = CType(MdlDatabase.gclsDataExp.Move, MdlExpCalc.GEnumExpCalcFixedMode)
                        Case 35
                            ' For a slot, code 35 keeps both the rate from Result and a second
                            ' figure from Total in 技術者間接費SI.
                            mtExpPer(nKind).機器間接費.技術者間接費 = MdlDatabase.gclsDataExp.Result
                            mtExpPer(nKind).機器間接費.技術者間接費SI = MdlDatabase.gclsDataExp.Total
                        Case 36
                            mtExpPer(nKind).機器間接費.機器管理費基本 = MdlDatabase.gclsDataExp.Result
                        Case 37
                            mtExpPer(nKind).機器間接費.機器管理補正 = MdlDatabase.gclsDataExp.Result
                        Case 201
                            mDisp.共通仮設費の切捨.Pos(nKind) = Len(mdlProc.ThatsNull(MdlDatabase.gclsDataExp.Result)) - 1
                            mDisp.共通仮設費の切捨.Kind(nKind) = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.LclStr1)
                        Case 202
                            mDisp.現場管理費の切捨.Pos(nKind) = Len(mdlProc.ThatsNull(MdlDatabase.gclsDataExp.Result)) - 1
                            mDisp.現場管理費の切捨.Kind(nKind) = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.LclStr1)
                        Case 203
                            mDisp.一般管理費の切捨.Pos(nKind) = Len(mdlProc.ThatsNull(MdlDatabase.gclsDataExp.Result)) - 1
                            mDisp.一般管理費の切捨.Kind(nKind) = mdlProc.ThatsNullInt(MdlDatabase.gclsDataExp.LclStr1)
                        Case 204
                            ' Only a Result of exactly -1 turns the total round-add on; 0 and
                            ' positive values leave it off.
                            mDisp.bTotalRoundAdd(nKind) = (mdlProc.ThatsNullNum(MdlDatabase.gclsDataExp.Result, 0) = -1)
                        ' Codes listed here are accepted for slot records and leave every field
                        ' unchanged.
                        Case 9, 12, 17, 18, 19, 20, 22, 23, 24, 25, 26, 29, 30, 40, 41, 42, 43, 45, 48, 49, 50, 55, 56, 60, 61, 62, 63, 64, 65, 66, 67, 68, 69, 70, 72
                    End Select
            End Select
            ' Advances with the same keys as FindFirst; without this step the loop would never
            ' reach NoMatch.
            MdlDatabase.gclsDataExp.FindNext(mdlMe.geExp, -999999, -999999, -999999)
        Loop
        ' Clears an error left by any skipped statement before returning.
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private mclsGijyutusya As ClassExpGijyutusyaCounter
    Private mclsGijyutusyaSI As ClassExpGijyutusyaCounter
    ''' <summary>
    ''' Display options, per-slot rounding positions and kinds, total round-add flags and pre-tax
    ''' discounts, all filled by Get_経費環境の取得.
    ''' </summary>
    Private mDisp As TypeExpDisp
    ''' <summary>
    ''' Whether the fixed general-administration price is rounded; set from code-54 records.
    ''' </summary>
    Private mbIppanFixedPriceRound As Boolean
    Private 経費範囲 As TypeKeihiData
    ''' <summary>
    ''' Baseline correction amounts. The 補正額 setter always scales from these, so repeated sets do
    ''' not compound.
    ''' </summary>
    Private m補正_Before As TypeExpHosei
    Private m積上_Before As TypeExpTumiage

    ''' <summary>
    ''' Setting a factor for slot nMit recomputes that slot's correction amounts as the m補正_Before
    ''' baseline times Value, each passed through GW_RoundDown with 0 digits. Because the baseline
    ''' stays fixed, setting 0.9 twice gives 0.9 times the baseline, not 0.81. Only the listed items
    ''' are rescaled, and an invalid nMit or a failing line is skipped.
    ''' </summary>
    Public WriteOnly Property 補正額(ByVal nMit As Integer) As Decimal
        Set(ByVal Value As Decimal)
            On Error Resume Next
            With m補正(nMit).共通仮設費
                ' Example: a baseline of 12345 with Value 0.95 gives 11727.75 before GW_RoundDown.
                .支給品 = mdlProc.GW_RoundDown(m補正_Before.共通仮設費.支給品 * Value, 0)
                .桁等購入 = mdlProc.GW_RoundDown(m補正_Before.共通仮設費.桁等購入 * Value, 0)
                .事業損失防止費 = mdlProc.GW_RoundDown(m補正_Before.共通仮設費.事業損失防止費 * Value, 0)
                .補正額 = mdlProc.GW_RoundDown(m補正_Before.共通仮設費.補正額 * Value, 0)
                .機器単体費 = mdlProc.GW_RoundDown(m補正_Before.共通仮設費.機器単体費 * Value, 0)
                .工場製作原価 = mdlProc.GW_RoundDown(m補正_Before.共通仮設費.工場製作原価 * Value, 0)
                .土壌調査等費 = mdlProc.GW_RoundDown(m補正_Before.共通仮設費.土壌調査等費 * Value, 0)
                .現場発生材 = mdlProc.GW_RoundDown(m補正_Before.共通仮設費.現場発生材 * Value, 0)
                .管材費 = mdlProc.GW_RoundDown(m補正_Before.共通仮設費.管材費 * Value, 0)
            End With
            With m補正(nMit).現場管理費
                .支給品 = mdlProc.GW_RoundDown(m補正_Before.現場管理費.支給品 * Value, 0)
                .補正額 = mdlProc.GW_RoundDown(m補正_Before.現場管理費.補正額 * Value, 0)
                .機器単体費 = mdlProc.GW_RoundDown(m補正_Before.現場管理費.機器単体費 * Value, 0)
                .工場製作原価 = mdlProc.GW_RoundDown(m補正_Before.現場管理費.工場製作原価 * Value, 0)
                .土壌調査等費 = mdlProc.GW_RoundDown(m補正_Before.現場管理費.土壌調査等費 * Value, 0)
                .現場発生材 = mdlProc.GW_RoundDown(m補正_Before.現場管理費.現場発生材 * Value, 0)
                .管材費 = mdlProc.GW_RoundDown(m補正_Before.現場管理費.管材費 * Value, 0)
            End With
            With m補正(nMit).一般管理費
                .補正額 = mdlProc.GW_RoundDown(m補正_Before.一般管理費.補正額 * Value, 0)
                .機器単体費 = mdlProc.GW_RoundDown(m補正_Before.一般管理費.機器単体費 * Value, 0)
                .土壌調査等費 = mdlProc.GW_RoundDown(m補正_Before.一般管理費.土壌調査等費 * Value, 0)
                .現場発生材 = mdlProc.GW_RoundDown(m補正_Before.一般管理費.現場発生材 * Value, 0)
            End With
            ' Disposal costs inside common temporary work and direct work are scaled the same way.
            With m補正(nMit).処分費
                .共仮内処分費 = mdlProc.GW_RoundDown(m補正_Before.処分費.共仮内処分費 * Value, 0)
                .直工内処分費 = mdlProc.GW_RoundDown(m補正_Before.処分費.直工内処分費 * Value, 0)
            End With
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
End Class
