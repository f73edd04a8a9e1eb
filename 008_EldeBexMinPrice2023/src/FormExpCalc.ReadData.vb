' Loads the saved estimate options for the current calculation mode (meExpTemp) into this form's
' grids, check boxes and combo boxes, and into the shared structures mtSekouJiki and mudtKiki. For
' each Kind value -1, 0 and 1 it first asks the record set gclsDataExp for matches and walks them
' with FindFirst/FindNext; when there are none, it queries the ExpOption table through gclsDbExp
' and walks the returned rows in Mdl order. Each record is dispatched on its Mdl code, and for
' some codes also on its Sml sub-code, to a control or a field. After that, building mode reads
' its extra rate rows, the correction percentage is derived from the chosen correction method, and
' the building totals are recomputed. Runtime errors are suppressed for the whole routine.
Option Strict Off
Option Explicit On

Imports System.Math
Imports C1.Win.C1FlexGrid

Partial Friend Class FormExpCalc
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Reads settings only and saves nothing. Because On Error Resume Next is active, a failing
	''' conversion or an out-of-range SelectedIndex skips just that statement and the remaining
	''' records are still applied. A bad stored value therefore leaves that control in its previous
	''' state instead of stopping the load.
	''' </summary>
	Private Sub ReadData()
		'オリジナルはdbをfindして取得しているが、こっちは取得した全レコードを順番に設定している。
		
		On Error Resume Next
		
		Dim sTani As String = "", bRd As Boolean
		' cTemp holds the Decimal form of a rate from the table path before it is passed to
		' ReadData_GridRitu1. vTemp holds a rounding unit as text so that its character count can
		' pick a combo index.
		Dim cTemp As Decimal
		Dim vTemp As String
		Dim iCtrlIndex As Integer
		Dim iCls As Integer
		Dim iRow As Integer

        Dim dt As DataTable, dt2 As DataTable
        Dim n As Integer, i As Integer
		Dim sql As String

        ' Cleared before the lookup so that a value from an earlier read does not survive when the
        ' current mode has no matching record.
        mbDaitoshiAddGesui = False
        ' Separate query on the raw ExpOption table: only Kind -1 rows with Mdl above 10000 are
        ' scanned, and the flag turns on if any of them carries the eMdl_DtDaitoshiInner code.
        ' meExpTemp is concatenated as its numeric text.
        Sql = "SELECT * FROM ExpOption WHERE [Big] = " & CStr(meExpTemp) & " AND [Mdl]>10000 AND [Kind]=-1;"
        dt2 = gclsDbExp.DataTable(Sql)
        If Not dt2 Is Nothing Then
            If dt2.Rows.Count > 0 Then
                For i = 0 To dt2.Rows.Count - 1
                    Select Case ThatsNullInt(dt2.Rows(i)("Mdl"))
                        Case GEnumOptMdl2023.eMdl_DtDaitoshiInner
                            mbDaitoshiAddGesui = True
                    End Select
                Next
            End If
        End If

        'GridOption値の読み込み
        For n = -1 To 1    '汎用(=-1),最低賃金(=0),工事延長期間(=1)
            ' bRd is recomputed on every pass, so after the loop it reflects only the last pass (n
            ' = 1). Both the building-mode block and the correction-percentage step below depend
            ' on that value.
            bRd = False
			'指定レコードを取得
			If gclsDataExp.FindFirst(meExpTemp, -999999, -999999, n, 0) Then
                bRd = True
            Else
                bRd = False
            End If

            ' When the record set has matches for this Kind they are used; otherwise the Else
            ' branch reads the same options from the database table. The two branches handle the
            ' same codes but not identically: the machine arrays, the mudtKiki correction value
            ' and the extra seasonal fields are fully read only on the record-set path.
            If bRd Then
                '取得レコードをループ
                gclsDataExp.FindFirst(meExpTemp, -999999, -999999, n, 0)
                ' The first FindFirst only tested for a match. It is called again just above so
                ' that the walk starts at the first matching record. Each pass ends with FindNext,
                ' and the loop stops once NoMatch turns True.
                Do While gclsDataExp.NoMatch = False
                    '汎用データをコントロール毎にセット
                    Select Case n
                        ' Kind -1 holds the general settings: grid selections, check boxes, the
                        ' construction period, the correction fields in mtSekouJiki and the
                        ' machine cost data in mudtKiki.
                        Case -1   '汎用
                            Select Case gclsDataExp.Mdl

                                Case GEnumOptMdl2023.eMdl_Kousyu   '工種（大項目）設定値
                                    ' SetGridOpt receives the stored value as an integer;
                                    ' ThatsNullInt keeps a null Result from reaching it directly.
                                    SetGridOpt(GridKousyu, ThatsNullInt(gclsDataExp.Result))

                                Case GEnumOptMdl2023.eMdl_Basyo   '場所設定値
                                    SetGridOpt(GridBasyo, ThatsNullInt(gclsDataExp.Result))

                                Case GEnumOptMdl2023.eMdl_Maebarai   '前払い
                                    SetGridOpt(GridMaebarai, ThatsNullInt(gclsDataExp.Result))

                                Case GEnumOptMdl2023.eMdl_DtTiiki    '地域区分
                                    ' The region is kept as ItemData in mtSekouJiki rather than
                                    ' applied to a control here. The same applies to the
                                    ' correction kind, the period dates and the correction value
                                    ' further down.
                                    mtSekouJiki.cboTiiki_ItemData = ThatsNullInt(gclsDataExp.Result)

                                Case GEnumOptMdl2023.eMdl_Keiyaku   '標準契約による率
                                    SetGridOpt(GridKeiyaku, ThatsNullInt(gclsDataExp.Result))
                                    ' Reading the contract option resets the guarantee line
                                    ' settings to their defaults: no separate line, rounding
                                    ' position -3. An eMdl_DtHosyo record processed after this one
                                    ' replaces them, so the final values depend on record order.
                                    mbHosyoSeparateLine = False
                                    mbHosyoRoundPos = -3
                                Case GEnumOptMdl2023.eMdl_Yusou  '輸送費加算
                                    ' With Option Strict Off the numeric Result converts
                                    ' implicitly to CheckState: 0 is Unchecked, 1 is Checked and 2
                                    ' is Indeterminate.
                                    CheckYusou.CheckState = gclsDataExp.Result
                                Case GEnumOptMdl2023.eMdl_Saiyou
                                Case GEnumOptMdl2023.eMdl_HoseiSabou  '採用以外の積上
                                    CheckHoseiSabou.CheckState = gclsDataExp.Result
                                Case GEnumOptMdl2023.eMdl_DouroIji    '道路維持管理費
                                    ' Selects the item whose ItemData equals the stored value.
                                    ' Every item is checked, so if several match, the last one
                                    ' wins; if none match, the current selection is left as it
                                    ' was.
                                    For i = 0 To ComboDouroIji.Items.Count - 1
                                        If ThatsNullNum(CType(ComboDouroIji.Items(i), ClassComboBoxItem).ItemData, 0) = gclsDataExp.Result Then
                                            ComboDouroIji.SelectedIndex = i
                                        End If
                                    Next
                                Case GEnumOptMdl2023.eMdl_Image
                                    CheckImageUp.CheckState = gclsDataExp.Result
                                Case GEnumOptMdl2023.eMdl_Tax
                                    CheckTax.CheckState = gclsDataExp.Result
                                Case GEnumOptMdl2023.eMdl_ExpDisp
                                    CheckExpDisp.CheckState = gclsDataExp.Result  '単価表示
                                Case GEnumOptMdl2023.eMdl_DtHoseiKind    '補正方式
                                    mtSekouJiki.HoseiIndex = ThatsNullInt(gclsDataExp.Result)
                                Case GEnumOptMdl2023.eMdl_DateFrom    '施工期間from
                                    ' The period dates are stored as text in LclStr1 and converted
                                    ' with CDate. An unparsable value raises an error that On
                                    ' Error Resume Next skips, so the assignment does not happen.
                                    mtSekouJiki.DTPic0 = CDate(ThatsNullDate(gclsDataExp.LclStr1))
                                Case GEnumOptMdl2023.eMdl_DateTo    '施工期間to
                                    mtSekouJiki.DTPic1 = CDate(ThatsNullDate(gclsDataExp.LclStr1))
                                Case GEnumOptMdl2023.eMdl_DtHosei     '補正数値
                                    mtSekouJiki.cboHosei_ItemData = ThatsNullInt(gclsDataExp.Result)
                                Case GEnumOptMdl2023.eMdl_Daitoshi
                                    SelectComboIndex(ComboDaitoshi, ThatsNullInt(gclsDataExp.Result)) '大都市補正
                                Case GEnumOptMdl2023.eMdl_Rituu
                                Case GEnumOptMdl2023.eMdl_KikiKansetu
                                    CheckKikiKansetu.CheckState = gclsDataExp.Result '機器間接費
                                Case GEnumOptMdl2023.eMdl_DtKisou

                                Case GEnumOptMdl2023.eMdl_DtIct
                                    ' CBool maps any nonzero value to True and 0 to False.
                                    CheckHoseiIct.Checked = CBool(gclsDataExp.Result) '通信補正
                                Case GEnumOptMdl2023.eMdl_DtSpareIndex
                                    '2019.11.08 コメントアウト
                                Case GEnumOptMdl2023.eMdl_DtHisaiRoumu
                                    ' Here only a positive value ticks the box; zero or a negative
                                    ' value leaves it clear, unlike the CBool test used for the
                                    ' ICT and holiday flags.
                                    CheckHisaiRoumu.Checked = (gclsDataExp.Result > 0) '被災労務者加算
                                    '2019.04.22 コンボボックス設計ミスのため直接選択
                                    If ThatsNull(ComboHisaiTiku.Tag) = "1" Then
                                        '年度ー2008
                                        SelectComboIndex(ComboHisaiTiku, ThatsNullInt(gclsDataExp.Result))
                                        ' The area combo is driven only when its Tag is "1". If
                                        ' SelectComboIndex leaves nothing selected for the stored
                                        ' value, the combo falls back to its first entry. It is
                                        ' enabled only while the checkbox is ticked.
                                        If ComboHisaiTiku.SelectedIndex = -1 Then ComboHisaiTiku.SelectedIndex = 0
                                        ComboHisaiTiku.Enabled = CheckHisaiRoumu.Checked
                                    End If
                                Case GEnumOptMdl2023.eMdl_NUM_TatemonoKuiki
                                Case GEnumOptMdl2023.eMdl_DtSetubi
                                    '機器損料率採用区分
                                    Select Case gclsDataExp.Sml
                                        ' Sml sub-codes split this record type, and Select Case
                                        ' takes the first branch that matches in written order. -1
                                        ' is the index; values below -2000 are ignored; -2000
                                        ' sizes the base arrays; -1999 to -1001 are base elements;
                                        ' -1000 sizes the transport arrays; -999 to -2 are
                                        ' transport elements. Zero and positive values do nothing.
                                        Case -1    '機械設備輸送base以外
                                            mudtKiki.lSetubiIndex = ThatsNullInt(gclsDataExp.Result)
                                        Case Is < -2000
                                        Case -2000    '機械設備損料率Base行数
                                            ' ReDim Preserve makes Result the new upper bound of
                                            ' all three parallel arrays and keeps existing
                                            ' entries, so a Result of 5 gives indexes 0 to 5. This
                                            ' sizing record must be walked before the element
                                            ' records; otherwise their assignments fall outside
                                            ' the array and the error handler skips them.
                                            ReDim Preserve mudtKiki.sCode(ThatsNullInt(gclsDataExp.Result))
                                            ReDim Preserve mudtKiki.cQuantA(ThatsNullInt(gclsDataExp.Result))
                                            ReDim Preserve mudtKiki.cQuantB(ThatsNullInt(gclsDataExp.Result))
                                        Case Is < -1000    '機械設備損料率Base
                                            ' Sml maps to an array index by adding 1999, so -1999
                                            ' becomes 0 and -1001 becomes 998. The code comes from
                                            ' LclStr1 and the two quantities come from Result and
                                            ' Total, with null numbers read as 0.
                                            mudtKiki.sCode(gclsDataExp.Sml + 1999) = gclsDataExp.LclStr1
                                            mudtKiki.cQuantA(gclsDataExp.Sml + 1999) = ThatsNullNum(gclsDataExp.Result, 0)
                                            mudtKiki.cQuantB(gclsDataExp.Sml + 1999) = ThatsNullNum(gclsDataExp.Total, 0)
                                        Case -1000    '機械設備輸送損料率Base行数
                                            ReDim Preserve mudtKiki.sCodeSI(ThatsNullInt(gclsDataExp.Result))
                                            ReDim Preserve mudtKiki.cQuantSIA(ThatsNullInt(gclsDataExp.Result))
                                            ReDim Preserve mudtKiki.cQuantSIB(ThatsNullInt(gclsDataExp.Result))
                                        Case Is < -1      '機械設備輸送損料率Base
                                            ' Same layout for the transport arrays, with offset
                                            ' 999: -999 becomes index 0 and -2 becomes 997.
                                            mudtKiki.sCodeSI(gclsDataExp.Sml + 999) = gclsDataExp.LclStr1
                                            mudtKiki.cQuantSIA(gclsDataExp.Sml + 999) = ThatsNullNum(gclsDataExp.Result, 0)
                                            mudtKiki.cQuantSIB(gclsDataExp.Sml + 999) = ThatsNullNum(gclsDataExp.Total, 0)
                                    End Select
                                Case GEnumOptMdl2023.eMdl_DtKiki
                                    ' Sml -2 carries the machine correction value and -1 the
                                    ' machine type index; other sub-codes are ignored.
                                    Select Case gclsDataExp.Sml
                                        Case -2
                                            mudtKiki.cKikiHosei = gclsDataExp.Result
                                        Case -1
                                            mudtKiki.lKikiIndex = ThatsNullInt(gclsDataExp.Result)
                                    End Select
                                Case GEnumOptMdl2023.eMdl_DtPs
                                Case GEnumOptMdl2023.eMdl_DtHosyo
                                    ' Only a stored value of exactly 1 turns the separate line on.
                                    ' The rounding position is parsed from LclStr1.
                                    mbHosyoSeparateLine = (gclsDataExp.Result = 1)  '保証区分に以下を追加
                                    mbHosyoRoundPos = ThatsNullInt(gclsDataExp.LclStr1)     '保証区分に以下を追加
                                Case GEnumOptMdl2023.eMdl_MemoText

                                Case GEnumOptMdl2023.eMdl_DtMashin

                                Case GEnumOptMdl2023.eMdl_Any
                                    SetGridOpt(GridAnything, ThatsNullInt(gclsDataExp.Result))        '数式入力欄は汎用せず、配列にセット)
                                Case GEnumOptMdl2023.eMdl_DtHosei2019
                                    CheckHoseiHoliday.Checked = CBool(gclsDataExp.Result) '休日補正
                                    If ThatsNull(ComboHoseiHoliday.Tag) = "1" Then   'H31初期読み込み時と設定時はSIOICHI
                                        '年度ー2008
                                        SelectComboIndex(ComboHoseiHoliday, ThatsNullInt(gclsDataExp.Result))
                                        ' As with the area combo, the holiday combos are driven
                                        ' only when the Tag is "1". An unmatched value falls back
                                        ' to index 0, and both holiday combos follow the checkbox
                                        ' for their enabled state.
                                        If ComboHoseiHoliday.SelectedIndex = -1 Then ComboHoseiHoliday.SelectedIndex = 0
                                        ComboHoseiHoliday.Enabled = CheckHoseiHoliday.Checked
                                        ComboHoseiHolidayType.Enabled = CheckHoseiHoliday.Checked
                                    End If

                                Case GEnumOptMdl2023.eMdl_DtHoseiEtc
                                    ' This record packs four seasonal values: the summer factor in
                                    ' Result, and the summer days, work days and winter factor as
                                    ' text in LclStr1 to LclStr3. WinterHosei set here matters
                                    ' later, because the Kind 0 pass copies HoseiPer into it only
                                    ' while it is still 0.
                                    mtSekouJiki.SummerHosei = gclsDataExp.Result
                                    mtSekouJiki.SummerDays = ThatsNullInt(gclsDataExp.LclStr1)
                                    mtSekouJiki.WorkDays = ThatsNullInt(gclsDataExp.LclStr2)
                                    mtSekouJiki.WinterHosei = ThatsNullNum(gclsDataExp.LclStr3, 0)
                                Case GEnumOptMdl2023.eMdl_DtHoseiHoliday
                                    If ThatsNull(ComboHoseiHolidayType.Tag) = "1" Then  'H31 初期読み込み時と設定時はSIOICHI
                                        '年度ー2008
                                        SelectComboIndex(ComboHoseiHolidayType, ThatsNullInt(gclsDataExp.Result))
                                        If ComboHoseiHolidayType.SelectedIndex = -1 Then ComboHoseiHolidayType.SelectedIndex = 0
                                        ' Enabled from the checkbox's current state, so the
                                        ' outcome depends on whether the eMdl_DtHosei2019 record
                                        ' was applied earlier in the walk.
                                        ComboHoseiHolidayType.Enabled = CheckHoseiHoliday.Checked
                                    End If
                                Case GEnumOptMdl2023.eMdl_Anything1
                                    ' Explicit CType to CheckState, with the same 0/1/2 mapping as
                                    ' the other check boxes.
                                    CheckAnything1.CheckState = CType(gclsDataExp.Result, CheckState) 'その他工事/1
                                Case GEnumOptMdl2023.eMdl_Anything2
                                    CheckAnything2.CheckState = CType(gclsDataExp.Result, CheckState)  'その他工事/2
                            End Select
                        ' Kind 0 records hold the rounding settings for the combos ending in 0,
                        ' plus the correction percentage.
                        Case 0    '最低賃金
                            Select Case gclsDataExp.Mdl
                                Case GEnumOptMdl2023.eMdl_WageTyoku   '直接工事費
                                    vTemp = CType(gclsDataExp.Result, String)
                                    ' The rounding position index is the character count of the
                                    ' stored unit minus one: a stored 1 selects index 0, 100
                                    ' selects 2 and 1000 selects 3. If the text is longer than the
                                    ' combo has items, the assignment fails and the error handler
                                    ' skips it.
                                    ComboTyokuRoundPos0.SelectedIndex = Len(vTemp) - 1
                                    ' The rounding kind is stored as text in LclStr1 and used
                                    ' directly as the combo index.
                                    ComboTyokuRoundKind0.SelectedIndex = ThatsNullInt(gclsDataExp.LclStr1)
                                Case GEnumOptMdl2023.eMdl_WageTotal
                                    vTemp = CType(gclsDataExp.Result, String)
                                    ComboTotalRoundPos0.SelectedIndex = Len(vTemp) - 1
                                    ComboTotalRoundKind0.SelectedIndex = ThatsNullInt(gclsDataExp.LclStr1)
                                Case GEnumOptMdl2023.eMdl_KyoutsuKasan  '共通仮設費
                                    vTemp = CType(gclsDataExp.Result, String)
                                    ComboKyotuRoundPos0.SelectedIndex = Len(vTemp) - 1
                                    ComboKyotuRoundKind0.SelectedIndex = ThatsNullInt(gclsDataExp.LclStr1)
                                Case GEnumOptMdl2023.eMdl_GenbaKanri
                                    vTemp = CType(gclsDataExp.Result, String)
                                    ComboGenbaRoundPos0.SelectedIndex = Len(vTemp) - 1
                                    ComboGenbaRoundKind0.SelectedIndex = ThatsNullInt(gclsDataExp.LclStr1)
                                Case GEnumOptMdl2023.eMdl_ThisIppan
                                    vTemp = CType(gclsDataExp.Result, String)
                                    ComboIppanRoundPos0.SelectedIndex = Len(vTemp) - 1
                                    ComboIppanRoundKind0.SelectedIndex = ThatsNullInt(gclsDataExp.LclStr1)
                                Case GEnumOptMdl2023.eMdl_TotalRoundAdd
                                    ' The stored flag is compared with -1, the numeric value of VB
                                    ' True; 1 or any other value leaves the box clear.
                                    CheckTotalRoundAdd0.Checked = (ThatsNullNum(gclsDataExp.Result, 0) = -1)
                                Case GEnumOptMdl2023.eMdl_DtHoseiPer  '補正かかり長
                                    ' Only Kind 0 records set the correction percentage.
                                    ' WinterHosei inherits HoseiPer when no winter value was
                                    ' loaded in the Kind -1 pass, which runs first because n
                                    ' counts up from -1. After the loop, HoseiPer may be replaced
                                    ' by the HoseiIndex selection.
                                    If gclsDataExp.Kind = 0 Then
                                        mtSekouJiki.HoseiPer = gclsDataExp.Result
                                        if mtSekouJiki.WinterHosei = 0 Then mtSekouJiki.WinterHosei = gclsDataExp.Result
                                    End If
                            End Select
                        ' Kind 1 records mirror the Kind 0 rounding settings for the combos ending
                        ' in 1, then feed the rate grid for the current mode.
                        Case 1    '管理費・歩掛率
                            Select Case gclsDataExp.Mdl
                                Case GEnumOptMdl2023.eMdl_WageTyoku '直接工事費
                                    vTemp = CType(gclsDataExp.Result, String)
                                    ComboTyokuRoundPos1.SelectedIndex = Len(vTemp) - 1
                                    ComboTyokuRoundKind1.SelectedIndex = ThatsNullInt(gclsDataExp.LclStr1)
                                Case GEnumOptMdl2023.eMdl_WageTotal
                                    vTemp = CType(gclsDataExp.Result, String)
                                    ComboTotalRoundPos1.SelectedIndex = Len(vTemp) - 1
                                    ComboTotalRoundKind1.SelectedIndex = ThatsNullInt(gclsDataExp.LclStr1)
                                Case GEnumOptMdl2023.eMdl_KyoutsuKasan  '共通仮設費
                                    vTemp = CType(gclsDataExp.Result, String)
                                    ComboKyotuRoundPos1.SelectedIndex = Len(vTemp) - 1
                                    ComboKyotuRoundKind1.SelectedIndex = ThatsNullInt(gclsDataExp.LclStr1)
                                Case GEnumOptMdl2023.eMdl_GenbaKanri
                                    vTemp = CType(gclsDataExp.Result, String)
                                    ComboGenbaRoundPos1.SelectedIndex = Len(vTemp) - 1
                                    ComboGenbaRoundKind1.SelectedIndex = ThatsNullInt(gclsDataExp.LclStr1)
                                Case GEnumOptMdl2023.eMdl_ThisIppan
                                    vTemp = CType(gclsDataExp.Result, String)
                                    ComboIppanRoundPos1.SelectedIndex = Len(vTemp) - 1
                                    ComboIppanRoundKind1.SelectedIndex = ThatsNullInt(gclsDataExp.LclStr1)
                                Case GEnumOptMdl2023.eMdl_TotalRoundAdd
                                    CheckTotalRoundAdd1.Checked = (ThatsNullNum(gclsDataExp.Result, 0) = -1)
                            End Select
                            ' Which Mdl codes count as rate rows depends on the mode. eDenryoku
                            ' takes eMdl_Ritu through eMdl_BunruiGesui, eSuidouSai takes eMdl_Ritu
                            ' through eMdl_BunruiSyokai, and any other mode except eMinkan takes
                            ' eMdl_Ritu through eMdl_Ave44. eMinkan takes none on this path. The
                            ' ranges follow the enum's numeric order, and matching values go to
                            ' ReadData_GridRitu1 with their Mdl code.
                            Select Case meExpTemp
                                Case mdlMe.GEnumExpCalcMode.eMinkan
                                Case mdlMe.GEnumExpCalcMode.eDenryoku
                                    Select Case gclsDataExp.Mdl
                                        Case GEnumOptMdl2023.eMdl_Ritu To GEnumOptMdl2023.eMdl_BunruiGesui
                                            ReadData_GridRitu1(gclsDataExp.Mdl, gclsDataExp.Result)
                                    End Select
                                Case mdlMe.GEnumExpCalcMode.eSuidouSai
                                    Select Case gclsDataExp.Mdl
                                        Case GEnumOptMdl2023.eMdl_Ritu To GEnumOptMdl2023.eMdl_BunruiSyokai
                                            ReadData_GridRitu1(gclsDataExp.Mdl, gclsDataExp.Result)
                                    End Select
                                Case Else
                                    Select Case gclsDataExp.Mdl
                                        Case GEnumOptMdl2023.eMdl_Ritu To GEnumOptMdl2023.eMdl_Ave44
                                            ReadData_GridRitu1(gclsDataExp.Mdl, gclsDataExp.Result)
                                    End Select
                            End Select
                    End Select

                    ' Advances to the next record with the same search keys; without it the loop
                    ' would not end.
                    gclsDataExp.FindNext(meExpTemp, -999999, -999999, n)
                Loop
            Else
                '当該設定毎レコードを取得
                sql = "SELECT * FROM ExpOption WHERE [Big] = " & CStr(meExpTemp) _
                    & " And [Kind] = " & CStr(n) & " ORDER BY [Mdl]      ;"
                ' Runs when the record set had nothing for this Kind: it fetches all ExpOption
                ' rows for the mode and Kind, ordered by Mdl so they apply in ascending code
                ' order. A Nothing result or an empty table leaves every control untouched for
                ' this Kind.
                dt = gclsDbExp.DataTable(sql)

                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then

                        '取得レコードをループ
                        For i = 0 To dt.Rows.Count - 1

                            ' iCls holds the row's Mdl code, and every Select below dispatches on
                            ' it.
                            iCls = ThatsNullInt(dt.Rows(i)("Mdl"))
                            '汎用データをコントロール毎にセット
                            Select Case n
                                Case -1   '汎用
                                    Select Case iCls
                                        Case GEnumOptMdl2023.eMdl_Kousyu   '工種（大項目）設定値
                                            SetGridOpt(GridKousyu, ThatsNullInt(dt.Rows(i)("Result")))

                                        Case GEnumOptMdl2023.eMdl_Basyo   '場所設定値
                                            SetGridOpt(GridBasyo, ThatsNullInt(dt.Rows(i)("Result")))

                                        Case GEnumOptMdl2023.eMdl_Maebarai   '前払い
                                            SetGridOpt(GridMaebarai, ThatsNullInt(dt.Rows(i)("Result")))

                                        Case GEnumOptMdl2023.eMdl_DtTiiki    '地域区分
                                            mtSekouJiki.cboTiiki_ItemData = ThatsNullInt(dt.Rows(i)("Result"))

                                        Case GEnumOptMdl2023.eMdl_Keiyaku   '標準契約による率
                                            SetGridOpt(GridKeiyaku, ThatsNullInt(dt.Rows(i)("Result")))
                                        Case GEnumOptMdl2023.eMdl_Yusou  '輸送費加算
                                            ' The raw column value is assigned to CheckState. A
                                            ' DBNull here fails the conversion and is skipped by
                                            ' the error handler, leaving the box unchanged.
                                            CheckYusou.CheckState = dt.Rows(i)("Result")
                                        Case GEnumOptMdl2023.eMdl_Saiyou
                                        Case GEnumOptMdl2023.eMdl_HoseiSabou  '採用以外の積上
                                            CheckHoseiSabou.CheckState = dt.Rows(i)("Result")
                                        Case GEnumOptMdl2023.eMdl_DouroIji    '道路維持管理費
                                            ' Unlike the record-set path, the road maintenance
                                            ' combo is set through SelectComboIndex.
                                            SelectComboIndex(ComboDouroIji, ThatsNullInt(dt.Rows(i)("Result")))
                                        Case GEnumOptMdl2023.eMdl_Image
                                            CheckImageUp.CheckState = dt.Rows(i)("Result")
                                        Case GEnumOptMdl2023.eMdl_Tax
                                            CheckTax.CheckState = dt.Rows(i)("Result")
                                        Case GEnumOptMdl2023.eMdl_ExpDisp
                                            CheckExpDisp.CheckState = dt.Rows(i)("Result")
                                        Case GEnumOptMdl2023.eMdl_DtHoseiKind    '補正方式
                                            mtSekouJiki.HoseiIndex = ThatsNullInt(dt.Rows(i)("Result"))
                                        Case GEnumOptMdl2023.eMdl_DateFrom    '施工期間from
                                            mtSekouJiki.DTPic0 = CDate(ThatsNullDate(dt.Rows(i)("LclStr1")))
                                        Case GEnumOptMdl2023.eMdl_DateTo    '施工期間to
                                            mtSekouJiki.DTPic1 = CDate(ThatsNullDate(dt.Rows(i)("LclStr1")))
                                        Case GEnumOptMdl2023.eMdl_DtHosei     '補正数値
                                            mtSekouJiki.cboHosei_ItemData = ThatsNullInt(dt.Rows(i)("Result"))
                                        Case GEnumOptMdl2023.eMdl_Daitoshi
                                            SelectComboIndex(ComboDaitoshi, ThatsNullInt(dt.Rows(i)("Result")))
                                        Case GEnumOptMdl2023.eMdl_Rituu
                                        Case GEnumOptMdl2023.eMdl_KikiKansetu
                                            CheckKikiKansetu.CheckState = dt.Rows(i)("Result") '機器間接費
                                        Case GEnumOptMdl2023.eMdl_DtKisou

                                        Case GEnumOptMdl2023.eMdl_DtIct
                                            ' Result goes through ThatsNullInt first, so a null
                                            ' value does not reach CBool directly.
                                            CheckHoseiIct.Checked = CBool(ThatsNullInt(dt.Rows(i)("Result"))) '通信補正

                                        Case GEnumOptMdl2023.eMdl_DtSpareIndex
                                            '2019.11.08 コメントアウト
                                        Case GEnumOptMdl2023.eMdl_DtHisaiRoumu
                                            CheckHisaiRoumu.Checked = (ThatsNullInt(dt.Rows(i)("Result")) > 0) '被災労務者加算
                                            '2019.04.22 コンボボックス設計ミスのため直接選択
                                            If ThatsNull(ComboHisaiTiku.Tag) = "1" Then
                                                '年度ー2008
                                                SelectComboIndex(ComboHisaiTiku, ThatsNullInt(dt.Rows(i)("Result")))
                                                If ComboHisaiTiku.SelectedIndex = -1 Then ComboHisaiTiku.SelectedIndex = 0
                                                ComboHisaiTiku.Enabled = CheckHisaiRoumu.Checked
                                            End If
                                        Case GEnumOptMdl2023.eMdl_NUM_TatemonoKuiki
                                        Case GEnumOptMdl2023.eMdl_DtSetubi
                                            '機器損料率採用区分
                                            mudtKiki.lSetubiIndex = ThatsNullInt(dt.Rows(i)("Result"))   '機械設備輸送base以外
                                            ' On this path only the setting index is restored. The
                                            ' two code arrays are re-created with a single element
                                            ' each, discarding their earlier contents; the
                                            ' quantity arrays are not touched.
                                            ReDim mudtKiki.sCode(0)
                                            ReDim mudtKiki.sCodeSI(0)
                                        Case GEnumOptMdl2023.eMdl_DtKiki
                                            mudtKiki.lKikiIndex = ThatsNullInt(dt.Rows(i)("Result"))    '機械損料　種別

                                            ' The correction value is not read from the table
                                            ' here; it is fixed at 1.
                                            mudtKiki.cKikiHosei = 1 '機械補正（旧連動減価償却率）⇒印刷時自動計算に変更
                                        Case GEnumOptMdl2023.eMdl_DtPs
                                        Case GEnumOptMdl2023.eMdl_DtHosyo
                                            ' A null Result counts as 0, so the separate line
                                            ' stays off.
                                            mbHosyoSeparateLine = (ThatsNullNum(dt.Rows(i)("Result"), 0) = 1)  '保証区分に以下を追加
                                            mbHosyoRoundPos = ThatsNullInt(dt.Rows(i)("LclStr1"))     '保証区分に以下を追加
                                        Case GEnumOptMdl2023.eMdl_MemoText

                                        Case GEnumOptMdl2023.eMdl_DtMashin

                                        Case GEnumOptMdl2023.eMdl_Any
                                            SetGridOpt(GridAnything, ThatsNullInt(dt.Rows(i)("Result")))        '数式入力欄は汎用せず、配列にセット)
                                        Case GEnumOptMdl2023.eMdl_DtHosei2019
                                            CheckHoseiHoliday.Checked =
                                             CBool(ThatsNullInt(dt.Rows(i)("Result"))) '休日補正
                                            If ThatsNull(ComboHoseiHoliday.Tag) = "1" Then   ''H31初期読み込み時と設定時はSIOICHI
                                                '年度ー2008
                                                SelectComboIndex(ComboHoseiHoliday, ThatsNullInt(dt.Rows(i)("Result")))
                                                If ComboHoseiHoliday.SelectedIndex = -1 Then ComboHoseiHoliday.SelectedIndex = 0
                                                ComboHoseiHoliday.Enabled = CheckHoseiHoliday.Checked
                                                ComboHoseiHolidayType.Enabled = CheckHoseiHoliday.Checked
                                            End If
                                        Case GEnumOptMdl2023.eMdl_DtHoseiEtc
                                            ' Only the summer factor is available on this path.
                                            ' Summer days, work days and the winter factor are
                                            ' reset to 0, which lets the Kind 0 pass copy HoseiPer
                                            ' into WinterHosei.
                                            mtSekouJiki.SummerHosei = ThatsNullNum(dt.Rows(i)("Result"), 0)
                                            mtSekouJiki.SummerDays = 0
                                            mtSekouJiki.WorkDays = 0
                                            mtSekouJiki.WinterHosei = 0
                                        Case GEnumOptMdl2023.eMdl_DtHoseiHoliday
                                            If ThatsNull(ComboHoseiHolidayType.Tag) = "1" Then
                                                '年度ー2008
                                                SelectComboIndex(ComboHoseiHolidayType, ThatsNullInt(dt.Rows(i)("Result")))
                                                If ComboHoseiHolidayType.SelectedIndex = -1 Then ComboHoseiHolidayType.SelectedIndex = 0
                                                ComboHoseiHolidayType.Enabled = CheckHoseiHoliday.Checked
                                            End If
                                        Case GEnumOptMdl2023.eMdl_Anything1
                                            CheckAnything1.CheckState = dt.Rows(i)("Result") 'その他工事/1
                                        Case GEnumOptMdl2023.eMdl_Anything2
                                            CheckAnything2.CheckState = dt.Rows(i)("Result")  'その他工事/2
                                    End Select
                                Case 0    '最低賃金
                                    Select Case iCls
                                        Case GEnumOptMdl2023.eMdl_WageTyoku    '直接工事費
                                            ' A null Result becomes 0, whose text "0" has length 1
                                            ' and selects position index 0.
                                            vTemp = CStr(ThatsNullNum(dt.Rows(i)("Result"), 0))
                                            ComboTyokuRoundPos0.SelectedIndex = Len(vTemp) - 1
                                            ComboTyokuRoundKind0.SelectedIndex = ThatsNullInt(dt.Rows(i)("LclStr1"))
                                        Case GEnumOptMdl2023.eMdl_WageTotal
                                            vTemp = CStr(ThatsNullNum(dt.Rows(i)("Result"), 0))
                                            ComboTotalRoundPos0.SelectedIndex = Len(vTemp) - 1
                                            ComboTotalRoundKind0.SelectedIndex = ThatsNullInt(dt.Rows(i)("LclStr1"))
                                        Case GEnumOptMdl2023.eMdl_KyoutsuKasan
                                            vTemp = CStr(ThatsNullNum(dt.Rows(i)("Result"), 0))
                                            ComboKyotuRoundPos0.SelectedIndex = Len(vTemp) - 1
                                            ComboKyotuRoundKind0.SelectedIndex = ThatsNullInt(dt.Rows(i)("LclStr1"))
                                        Case GEnumOptMdl2023.eMdl_GenbaKanri
                                            vTemp = CStr(ThatsNullNum(dt.Rows(i)("Result"), 0))
                                            ComboGenbaRoundPos0.SelectedIndex = Len(vTemp) - 1
                                            ComboGenbaRoundKind0.SelectedIndex = ThatsNullInt(dt.Rows(i)("LclStr1"))
                                        Case GEnumOptMdl2023.eMdl_ThisIppan
                                            vTemp = CStr(ThatsNullNum(dt.Rows(i)("Result"), 0))
                                            ComboIppanRoundPos0.SelectedIndex = Len(vTemp) - 1
                                            ComboIppanRoundKind0.SelectedIndex = ThatsNullInt(dt.Rows(i)("LclStr1"))
                                        Case GEnumOptMdl2023.eMdl_TotalRoundAdd
                                            CheckTotalRoundAdd0.Checked = (ThatsNullNum(dt.Rows(i)("Result"), 0) = -1)
                                        Case GEnumOptMdl2023.eMdl_DtHoseiPer  '補正かかり長
                                            ' The query already limits rows to Kind 0, so this
                                            ' check passes for every row on this path.
                                            If ThatsNullInt(dt.Rows(i)("Kind")) = 0 Then
                                                mtSekouJiki.HoseiPer = ThatsNullNum(dt.Rows(i)("Result"), 0)
                                                If mtSekouJiki.WinterHosei = 0 _
                                                    Then mtSekouJiki.WinterHosei = mtSekouJiki.HoseiPer
                                            End If
                                    End Select
                                    ' On this path the eMinkan mode also fills its Kind 0 rate
                                    ' grid directly. eMdl_Ritu goes to row 1, and each code from
                                    ' eMdl_Chiryo to eMdl_Ave55 is located by its text in the
                                    ' grid's Mdl column.
                                    Select Case meExpTemp
                                        Case GEnumExpCalcMode.eMinkan
                                            Select Case iCls
                                                Case GEnumOptMdl2023.eMdl_Ritu
                                                    GridRitu0(1, "Per") = ThatsNullNum(dt.Rows(i)("Result"), 0)
                                                Case GEnumOptMdl2023.eMdl_Chiryo To GEnumOptMdl2023.eMdl_Ave55
                                                    ' FindRow searches from row 0 for an exact,
                                                    ' case-sensitive match of the code text without
                                                    ' wrapping. It returns -1 when no row carries the
                                                    ' code, and the value is then dropped.
                                                    iRow = GridRitu0.FindRow(ThatsNull(iCls), 0, GridRitu0.Cols("Mdl").Index, True, True, False)
                                                    If iRow > -1 Then
                                                        GridRitu0(iRow, "Per") = ThatsNullNum(dt.Rows(i)("Result"), 0)
                                                    End If
                                            End Select
                                    End Select
                                Case 1    '管理費・歩掛率
                                    Select Case iCls
                                        Case GEnumOptMdl2023.eMdl_WageTyoku '直接工事費
                                            vTemp = CStr(ThatsNullNum(dt.Rows(i)("Result"), 0))
                                            ComboTyokuRoundPos1.SelectedIndex = Len(vTemp) - 1
                                            ComboTyokuRoundKind1.SelectedIndex = ThatsNullInt(dt.Rows(i)("LclStr1"))
                                        Case GEnumOptMdl2023.eMdl_WageTotal
                                            vTemp = CStr(ThatsNullNum(dt.Rows(i)("Result"), 0))
                                            ComboTotalRoundPos1.SelectedIndex = Len(vTemp) - 1
                                            ComboTotalRoundKind1.SelectedIndex = ThatsNullInt(dt.Rows(i)("LclStr1"))
                                        Case GEnumOptMdl2023.eMdl_KyoutsuKasan
                                            vTemp = CStr(ThatsNullNum(dt.Rows(i)("Result"), 0))
                                            ComboKyotuRoundPos1.SelectedIndex = Len(vTemp) - 1
                                            ComboKyotuRoundKind1.SelectedIndex = ThatsNullInt(dt.Rows(i)("LclStr1"))
                                        Case GEnumOptMdl2023.eMdl_GenbaKanri
                                            vTemp = CStr(ThatsNullNum(dt.Rows(i)("Result"), 0))
                                            ComboGenbaRoundPos1.SelectedIndex = Len(vTemp) - 1
                                            ComboGenbaRoundKind1.SelectedIndex = ThatsNullInt(dt.Rows(i)("LclStr1"))
                                        Case GEnumOptMdl2023.eMdl_ThisIppan
                                            vTemp = CStr(ThatsNullNum(dt.Rows(i)("Result"), 0))
                                            ComboIppanRoundPos1.SelectedIndex = Len(vTemp) - 1
                                            ComboIppanRoundKind1.SelectedIndex = ThatsNullInt(dt.Rows(i)("LclStr1"))
                                        Case GEnumOptMdl2023.eMdl_TotalRoundAdd
                                            CheckTotalRoundAdd1.Checked = (ThatsNullNum(dt.Rows(i)("Result"), 0) = -1)
                                    End Select
                                    ' Rate rows for Kind 1: eMinkan writes GridRitu1 the same way
                                    ' GridRitu0 is written above, while the other modes pass
                                    ' values within their Mdl range to ReadData_GridRitu1.
                                    Select Case meExpTemp
                                        Case mdlMe.GEnumExpCalcMode.eMinkan
                                            Select Case iCls
                                                Case GEnumOptMdl2023.eMdl_Ritu
                                                    GridRitu1(1, "Per") = ThatsNullNum(dt.Rows(i)("Result"), 0)
                                                Case GEnumOptMdl2023.eMdl_Chiryo To GEnumOptMdl2023.eMdl_Ave55
                                                    iRow = GridRitu1.FindRow(ThatsNull(iCls), 0, GridRitu1.Cols("Mdl").Index, True, True, False)
                                                    If iRow > -1 Then
                                                        GridRitu1(iRow, "Per") = ThatsNullNum(dt.Rows(i)("Result"), 0)
                                                    End If
                                            End Select
                                        Case mdlMe.GEnumExpCalcMode.eDenryoku
                                            Select Case iCls
                                                Case GEnumOptMdl2023.eMdl_Ritu To GEnumOptMdl2023.eMdl_BunruiGesui
                                                    ' The value is held as Decimal in cTemp before the
                                                    ' call, with null read as 0.
                                                    cTemp = ThatsNullNum(dt.Rows(i)("Result"), 0)
                                                    ReadData_GridRitu1(iCls, cTemp)
                                            End Select
                                        Case mdlMe.GEnumExpCalcMode.eSuidouSai
                                            Select Case iCls
                                                Case GEnumOptMdl2023.eMdl_Ritu To GEnumOptMdl2023.eMdl_BunruiSyokai
                                                    cTemp = ThatsNullNum(dt.Rows(i)("Result"), 0)
                                                    ReadData_GridRitu1(iCls, cTemp)
                                            End Select
                                        Case Else
                                            Select Case iCls
                                                Case GEnumOptMdl2023.eMdl_Ritu To GEnumOptMdl2023.eMdl_Ave44
                                                    cTemp = ThatsNullNum(dt.Rows(i)("Result"), 0)
                                                    ReadData_GridRitu1(iCls, cTemp)
                                            End Select

                                    End Select
                            End Select
                        Next
                    End If
                End If
            End If
        Next

        ' Building mode reads its extra rate rows only when the record set had Kind 1 data, since
        ' bRd still holds the result of the n = 1 pass.
        If meExpTemp = mdlMe.GEnumExpCalcMode.eKenchiku Then
            If bRd Then

                ' Here -999999 is passed in the slot where the loop above passed n. The Select on
                ' Kind below then keeps records of Kind 0, 2 or 3 for the grid.
                gclsDataExp.FindFirst(meExpTemp, -999999, -999999, -999999, 0)
                Do While gclsDataExp.NoMatch = False
                    Select Case gclsDataExp.Kind
                        Case 0, 2, 3
                            Select Case gclsDataExp.Mdl
                                ' Two Mdl ranges, eMdl_Machine to eMdl_Hinnou and eMdl_Zyunbitaiki
                                ' to eMdl_HinnouC, are passed to SetGridRituKenchiku with the
                                ' record's Total, code and Kind.
                                Case GEnumOptMdl2023.eMdl_Machine To GEnumOptMdl2023.eMdl_Hinnou
                                    SetGridRituKenchiku(gclsDataExp.Total, gclsDataExp.Mdl, gclsDataExp.Kind)
                                Case GEnumOptMdl2023.eMdl_Zyunbitaiki To GEnumOptMdl2023.eMdl_HinnouC
                                    SetGridRituKenchiku(gclsDataExp.Total, gclsDataExp.Mdl, gclsDataExp.Kind)
                            End Select
                    End Select
                    'テキストボックスにセット

                    If gclsDataExp.Mdl = GEnumOptMdl2023.eMdl_KoukiHosei Then
                        ' Any walked eMdl_KoukiHosei record fills the text box, whatever its Kind;
                        ' if several match, the last one wins.
                        TextKouki.Text = ThatsNull(gclsDataExp.Result)
                    End If

                    gclsDataExp.FindNext(meExpTemp, -999999, -999999, -999999)
                Loop
            Else
                ' Without record-set data the text box is set to "0".
                TextKouki.Text = "0"
            End If
        End If

        If bRd Then
            ' HoseiPer is finally chosen by the correction method index: 1 takes WinterHosei, 2
            ' takes GetDBRituKinkyu, 3 takes SummerHosei and any other index gives 0. For example,
            ' with HoseiIndex 3 and a summer factor of 1.5 read earlier, HoseiPer ends as 1.5 and
            ' the Kind 0 value is replaced. This step runs only when the n = 1 pass found
            ' record-set data.
            Select Case mtSekouJiki.HoseiIndex
                Case 1
                    mtSekouJiki.HoseiPer = mtSekouJiki.WinterHosei
                Case 2
                    mtSekouJiki.HoseiPer = GetDBRituKinkyu()
                Case 3
                    mtSekouJiki.HoseiPer = mtSekouJiki.SummerHosei
                Case Else
                    mtSekouJiki.HoseiPer = 0
            End Select
        End If

        If meExpTemp = mdlMe.GEnumExpCalcMode.eKenchiku Then
            ' Recomputes the building grid totals after all the rate rows above have been placed.
            SetGridKenchikuTotal()
		End If

        ' Errors skipped by On Error Resume Next remain in Err. Clearing them keeps a caller that
        ' checks Err.Number from seeing a failure left over from this load.
        If Err.Number <> 0 Then
            Err.Clear() 'おまじない
        End If
    End Sub
End Class
