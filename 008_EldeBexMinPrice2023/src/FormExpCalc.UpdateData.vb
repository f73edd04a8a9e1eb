' Writes the settings chosen on the calculation-expression form back to the ExpOption table and to
' related tables, using the current mode meExpTemp as the [Big] key. UpdateDataEtc,
' UpdateDataKenchiku, UpdateDataUser and UpdateDataMinkan are separate entry points that write
' different sets of option rows (Kind=-1) with single-row UPDATE statements. Each then calls the
' shared table updaters in a fixed order that ends with the output order. These four trap errors
' with On Error GoTo and raise them again unchanged, so one failure stops every later step.
' UpdateDataRound instead resumes past errors and writes two sets of rounding settings, one for
' Kind 0 and one for Kind 1.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form

#Region "プロパティ"
#End Region

#Region "計算式画面:DB更新"
    ''' <summary>
    ''' 計算式画面:DB更新【その他】
    ''' </summary>
    Private Sub UpdateDataEtc()

        ' Any failure jumps to ErrorHandler and skips every later update, including rounding, tax
        ' and output order. The error is raised again to ButtonRenewal_Click, which rolls back the
        ' rows already written in its transaction.
        On Error GoTo ErrorHandler

        '項目表示テーブル更新
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(Me.GridKousyu) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=2 And [Kind]=-1")
        ' Every option row is addressed by mode, Mdl and Kind -1. An UPDATE that matches no row
        ' changes nothing, and no row is inserted here.
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(Me.GridBasyo) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=5 And [Kind]=-1")
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(Me.GridMaebarai) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=7 And [Kind]=-1")
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(Me.GridKeiyaku) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=10 And [Kind]=-1")
        ' Mdl 40 is written in two statements, Result for the line choice and LclStr1 for the
        ' rounding position. If the second fails, the caller rolls back the first as well.
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & VB.IIf(mbHosyoSeparateLine = True, 1, 0) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=40 And [Kind]=-1")
        gclsDbExp.Execute("UPDATE ExpOption SET LclStr1=" & mbHosyoRoundPos.ToString & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=40 And [Kind]=-1")
        ' Mode-specific rows follow. eKenchiku, eSaigai and any unlisted mode add nothing in this
        ' block.
        Select Case meExpTemp
            Case Is = mdlMe.GEnumExpCalcMode.eKokudo
                '国土は、整地作業に砂防を使用するかどうか。
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" & VB.IIf(Me.CheckHoseiSabou.CheckState = CheckState.Checked, 1, 0) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=13 And [Kind]=-1")
                '国土は、１人当り教育費計算に、代諾人０の計算式を採用するかどうか
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetComboSelectItemData(Me.ComboDaitoshi, 0) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=27 And [Kind]=-1")
                ' Mdl 27 and 28 always receive the same ComboDaitoshi value, so the two rows stay
                ' equal after each save.
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetComboSelectItemData(Me.ComboDaitoshi, 0) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=28 And [Kind]=-1")
                ' Check boxes are stored as 1 or 0. Because only CheckState.Checked is compared,
                ' an Indeterminate box counts as 0.
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" & VB.IIf(Me.CheckKikiKansetu.CheckState = CheckState.Checked, 1, 0) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=29 And [Kind]=-1")
                ' Mdl 45 is written only when mnPlaceHoseiType is 2020 or 2017. For any other
                ' value the row keeps whatever was saved before.
                If mnPlaceHoseiType = 2020 OrElse mnPlaceHoseiType = 2017 Then
                    '状況等による補正項目表示テーブル更新
                    gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(Me.GridAnything) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=45 And [Kind]=-1")
                End If
            Case Is = mdlMe.GEnumExpCalcMode.eKouwan
                '港湾は、輸送の設定を採用するかどうか。
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" & VB.IIf(Me.CheckYusou.CheckState = CheckState.Checked, 1, 0) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=11 And [Kind]=-1")
            ' The selected ComboDouroIji item's ItemData becomes Mdl 14. With no selection,
            ' SelectedIndex is -1 and Items.Item(-1) throws, which ends the whole save through
            ' ErrorHandler.
            Case Is = mdlMe.GEnumExpCalcMode.eNexco
                '道路位置は、用地費計算に、この値を使用する。
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" & ThatsNull(CType(Me.ComboDouroIji.Items.Item(Me.ComboDouroIji.SelectedIndex), ClassComboBoxItem).ItemData) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=14 And [Kind]=-1")
                '状況等による補正項目表示テーブル更新
                If mnPlaceHoseiType = 2017 Then
                    ' Unlike the other modes, eNexco writes Mdl 45 only for type 2017 and only
                    ' while GridAnything is shown. A hidden grid leaves the row unchanged.
                    If Me.GridAnything.Visible = True Then
                        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(Me.GridAnything) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=45 And [Kind]=-1")
                    End If
                End If
            ' eTotikairyo has no rows of its own. It only writes Mdl 45, under the same 2020/2017
            ' rule as eKokudo.
            Case Is = mdlMe.GEnumExpCalcMode.eTotikairyo
                If mnPlaceHoseiType = 2020 OrElse mnPlaceHoseiType = 2017 Then
                    '土地改良に状況等による補正項目表示テーブル更新
                    gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(Me.GridAnything) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=45 And [Kind]=-1")
                End If
            ' eRindou repeats the eKokudo Mdl 27/28 pair and the Mdl 45 rule, but without the
            ' check-box rows.
            Case Is = mdlMe.GEnumExpCalcMode.eRindou
                '林道は、１人当り教育費計算に、代諾人０の計算式を採用するかどうか
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetComboSelectItemData(Me.ComboDaitoshi, 0) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=27 And [Kind]=-1")
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetComboSelectItemData(Me.ComboDaitoshi, 0) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=28 And [Kind]=-1")
                If mnPlaceHoseiType = 2020 OrElse mnPlaceHoseiType = 2017 Then
                    '林道に状況等による補正項目表示テーブル更新
                    gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(Me.GridAnything) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=45 And [Kind]=-1")
                End If

            ' eTosi and eSuidou share one branch and accept only type 2017 for Mdl 45, not 2020.
            Case Is = mdlMe.GEnumExpCalcMode.eTosi,
                    mdlMe.GEnumExpCalcMode.eSuidou
                If mnPlaceHoseiType = 2017 Then
                    '下水・(水道)に状況等による補正項目表示テーブル更新
                    gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(Me.GridAnything) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=45 And [Kind]=-1")
                End If

            ' eUser2017 likewise writes Mdl 45 only for type 2017.
            Case Is = mdlMe.GEnumExpCalcMode.eUser2017
                If mnPlaceHoseiType = 2017 Then
                    'ユーザー計算式に状況等による補正項目表示テーブル更新
                    gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(Me.GridAnything) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=45 And [Kind]=-1")
                End If

            ' These empty cases leave such modes with only the common rows written below.
            Case Is = mdlMe.GEnumExpCalcMode.eKenchiku
            Case Is = mdlMe.GEnumExpCalcMode.eSaigai
            Case Else
        End Select

        '全科目によく適用されるもの
        If ThatsNull(Me.CheckHisaiRoumu.Tag) = "1" Then

            ' strOption starts as "1" or "0" from the check state. With Option Strict Off, the IIf
            ' result is converted to text on assignment.
            Dim strOption As String = VB.IIf(Me.CheckHisaiRoumu.CheckState = CheckState.Checked, 1, 0)
            ' When the box is on, the district combo is tagged "1" and it has a selection, its
            ' ItemData replaces the plain flag. Example: checked with an item whose ItemData is 3
            ' writes 3 to both Mdl 33 and 34, while unchecked writes 0 to both. Checked is also
            ' True for Indeterminate, so an Indeterminate box starts as 0 but still takes the
            ' combo value.
            If Me.CheckHisaiRoumu.Checked = True AndAlso
                ThatsNull(Me.ComboHisaiTiku.Tag) = "1" AndAlso
                Me.ComboHisaiTiku.SelectedIndex > -1 Then

                Dim cmbI As ClassComboBoxItem
                ' TryCast yields Nothing for an item that is not a ClassComboBoxItem. Reading
                ' ItemData then raises an error, which goes to ErrorHandler.
                cmbI = TryCast(Me.ComboHisaiTiku.Items.Item(Me.ComboHisaiTiku.SelectedIndex), ClassComboBoxItem)
                strOption = cmbI.ItemData

            End If

            '公害・防災類型は、ドカ上げかどうか(公害/防災)
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" & strOption & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=33 And [Kind]=-1")
            '公害・防災類型は、ドカ上げかどうか(防災)
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" & strOption & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=34 And [Kind]=-1")

        End If

        ' This follows the same pattern as the block above. Mdl 46 and 47 both get the flag, or
        ' the ComboHoseiHoliday ItemData when the box is checked with a selection.
        If ThatsNull(Me.CheckHoseiHoliday.Tag) = "1" Then
            Dim strOption As String = VB.IIf(Me.CheckHoseiHoliday.CheckState = CheckState.Checked, 1, 0)
            If Me.CheckHoseiHoliday.Checked = True AndAlso
                ThatsNull(Me.ComboHoseiHoliday.Tag) = "1" AndAlso
                Me.ComboHoseiHoliday.SelectedIndex > -1 Then

                Dim cmbI As ClassComboBoxItem
                cmbI = TryCast(Me.ComboHoseiHoliday.Items.Item(Me.ComboHoseiHoliday.SelectedIndex), ClassComboBoxItem)
                strOption = cmbI.ItemData
            End If

            gclsDbExp.Execute("UPDATE ExpOption SET Result=" & strOption & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=46 And [Kind]=-1")
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" & strOption & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=47 And [Kind]=-1")

            ' Mdl 1101 is written only when the box is checked and a type is selected; otherwise
            ' it keeps its old value. strOption is overwritten here, but Mdl 46 and 47 were
            ' already written with the earlier value.
            If Me.CheckHoseiHoliday.Checked = True AndAlso
                ThatsNull(Me.ComboHoseiHolidayType.Tag) = "1" AndAlso
                Me.ComboHoseiHolidayType.SelectedIndex > -1 Then
                Dim cmbI As ClassComboBoxItem
                cmbI = TryCast(Me.ComboHoseiHolidayType.Items.Item(Me.ComboHoseiHolidayType.SelectedIndex), ClassComboBoxItem)
                strOption = cmbI.ItemData
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" & strOption & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=1101 And [Kind]=-1")
            End If

        End If

        If ThatsNull(Me.CheckHoseiIct.Tag) = "1" Then
            ' This uses Checked rather than CheckState, so an Indeterminate box writes 1 here,
            ' while the other flags in this method would write 0. Mdl 31 and 32 both get the same
            ' flag.
            Dim strOption As String = VB.IIf(Me.CheckHoseiIct.Checked = True, 1, 0)
            'ICT補正:大科目:事務費ICT補正:（１）積み上げによる方法
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" & strOption & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=31 And [Kind]=-1")
            'ICT補正:大科目:事務費ICT補正:（２）簡便な算定による方法（率計上）
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" & strOption & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=32 And [Kind]=-1")
        End If

        '実行単価テーブルの更新
        UpdateDataJikkouTab(meExpTemp, 1)

        '端数処理表の更新
        UpdateDataRound(meExpTemp)

        '画像UP表の更新
        UpdateDataImageUp(meExpTemp)

        '地方消費税率の更新
        UpdateDataTax(meExpTemp)

        '費目出力順序
        UpdateDataExpDisp(meExpTemp)

' Normal completion also falls through to this label. Err.Number is then zero and nothing is
' raised.
ErrorHandler:
        ' A nonzero Err.Number converts to True. The error is raised again with its number and
        ' description so that the caller sees it.
        If Err.Number Then Err.Raise(Err.Number, , Err.Description)

    End Sub

    ''' <summary>
    ''' 計算式画面:DB更新【建築】
    ''' </summary>
    Private Sub UpdateDataKenchiku()

        ' Uses the same error pattern as UpdateDataEtc but writes fewer rows. It writes grid rows
        ' Mdl 2, 7 and 10 only (no Mdl 5), adds no mode-specific Select block and skips the
        ' image-up table.
        On Error GoTo ErrorHandler

        '項目表示テーブル更新
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(Me.GridKousyu) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=2 And [Kind]=-1")
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(Me.GridMaebarai) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=7 And [Kind]=-1")
        gclsDbExp.Execute("UPDATE ExpOption SET Result=" & GetGridOptIndex(Me.GridKeiyaku) & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=10 And [Kind]=-1")

        ' Mdl 1103 and 1104 are touched only when their check boxes are tagged "1". Untagged boxes
        ' leave those rows as they were saved.
        If ThatsNull(Me.CheckAnything1.Tag) = "1" Then
            Dim strOption As String = VB.IIf(Me.CheckAnything1.CheckState = CheckState.Checked, 1, 0)
            '大科目:代行補正:代行手数料(建築の代行補正を適用するかどうか)
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" & strOption & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=1103 And [Kind]=-1")
        End If
        If ThatsNull(Me.CheckAnything2.Tag) = "1" Then
            Dim strOption As String = VB.IIf(Me.CheckAnything2.CheckState = CheckState.Checked, 1, 0)
            '大科目:既存建物の解体等工事補正:解体工事費内訳書（解体地積）を用いる
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" & strOption & " WHERE [Big] = " & CInt(meExpTemp) & " AND [Mdl]=1104 And [Kind]=-1")
        End If


        '実行単価テーブルの更新
        UpdateDataJikkouTab(meExpTemp, 1)

        '端数処理表の更新
        UpdateDataRound(meExpTemp)

        '地方消費税率の更新
        UpdateDataTax(meExpTemp)

        '費目出力順序
        UpdateDataExpDisp(meExpTemp)

ErrorHandler:
        ' Reached on normal completion as well as on error, like the label in UpdateDataEtc.
        If Err.Number Then Err.Raise(Err.Number, , Err.Description)

    End Sub

    ''' <summary>
    ''' 計算式画面:DB更新【ユーザー】
    ''' </summary>
    Private Sub UpdateDataUser()

        ' Writes no ExpOption option rows of its own. Only the shared updaters run, in the same
        ' order as in UpdateDataEtc.
        On Error GoTo ErrorHandler

        '実行単価テーブルの更新
        UpdateDataJikkouTab(meExpTemp, 1)

        '端数処理表の更新
        UpdateDataRound(meExpTemp)

        '画像UP表の更新
        UpdateDataImageUp(meExpTemp)

        '地方消費税率の更新
        UpdateDataTax(meExpTemp)

        '費目出力順序
        UpdateDataExpDisp(meExpTemp)

ErrorHandler:
        If Err.Number Then Err.Raise(Err.Number, , Err.Description)

    End Sub

    ''' <summary>
    ''' 計算式画面:DB更新【民間】
    ''' </summary>
    Private Sub UpdateDataMinkan()

        ' Writes no option rows and no image-up table. The execution unit-price table is updated
        ' twice, with second argument 0 and then 1, before rounding.
        On Error GoTo ErrorHandler

        '実行単価テーブルの更新(0)
        UpdateDataJikkouTab(meExpTemp, 0)

        '実行単価テーブルの更新
        UpdateDataJikkouTab(meExpTemp, 1)

        '端数処理表の更新
        UpdateDataRound(meExpTemp)

        '地方消費税率の更新
        UpdateDataTax(meExpTemp)

        '費目出力順序
        UpdateDataExpDisp(meExpTemp)

ErrorHandler:
        If Err.Number Then Err.Raise(Err.Number, , Err.Description)

    End Sub

    ''' <summary>
    ''' 計算式画面:DB更新【端数処理】
    ''' </summary>
    Private Sub UpdateDataRound(eExpDisp As mdlMe.GEnumExpCalcMode)

        ' Errors are resumed, not raised. A failing statement is skipped and the rest of both
        ' passes still runs, so callers never see an error from rounding.
        On Error Resume Next

        Dim i As Integer

        ' i selects one of two rounding sets and is written as Kind, so each Mdl below gets a Kind
        ' 0 row and a Kind 1 row.
        For i = 0 To 1
            ' A combo with no selection is forced to its first item, so Text and SelectedIndex
            ' name a real entry before the write. Setting SelectedIndex raises
            ' SelectedIndexChanged, so any handler on these combos runs here.
            If GetComboTotalRoundPosObject(i).SelectedIndex < 0 Then
                GetComboTotalRoundPosObject(i).SelectedIndex = 0
            End If
            If GetComboTyokuRoundPosObject(i).SelectedIndex < 0 Then
                GetComboTyokuRoundPosObject(i).SelectedIndex = 0
            End If

            ' The Kyotu, Genba and Ippan combos apply only when their Tag is "1". Untagged ones
            ' are neither defaulted nor written.
            If ThatsNull(GetComboKyotuRoundPosObject(i).Tag) = "1" Then
                '計算式表の「共通仮設と現場管理費(道路)」「処分費と諸経費(道路)」「一般行政分」は端数処理の設定が無い場合がある
                If GetComboKyotuRoundPosObject(i).SelectedIndex < 0 Then GetComboKyotuRoundPosObject(i).SelectedIndex = 0
            End If
            '「経費-2018」
            If ThatsNull(GetComboGenbaRoundPosObject(i).Tag) = "1" Then
                If GetComboGenbaRoundPosObject(i).SelectedIndex < 0 Then GetComboGenbaRoundPosObject(i).SelectedIndex = 0
            End If
            '「経費-2018」
            If ThatsNull(GetComboIppanRoundPosObject(i).Tag) = "1" Then
                If GetComboIppanRoundPosObject(i).SelectedIndex < 0 Then GetComboIppanRoundPosObject(i).SelectedIndex = 0
            End If

            ' The kind combos get the same first-item default as the position combos above.
            If GetComboTotalRoundKindObject(i).SelectedIndex < 0 Then
                GetComboTotalRoundKindObject(i).SelectedIndex = 0
            End If
            If GetComboTyokuRoundKindObject(i).SelectedIndex < 0 Then
                GetComboTyokuRoundKindObject(i).SelectedIndex = 0
            End If

            If ThatsNull(GetComboKyotuRoundKindObject(i).Tag) = "1" Then
                '計算式表の「共通仮設と現場管理費(道路)」「処分費と諸経費(道路)」「一般行政分」は端数処理の設定が無い場合がある
                If GetComboKyotuRoundKindObject(i).SelectedIndex < 0 Then GetComboKyotuRoundKindObject(i).SelectedIndex = 0
            End If
            '「経費-2018」
            If ThatsNull(GetComboGenbaRoundKindObject(i).Tag) = "1" Then
                If GetComboGenbaRoundKindObject(i).SelectedIndex < 0 Then GetComboGenbaRoundKindObject(i).SelectedIndex = 0
            End If
            '「経費-2018」
            If ThatsNull(GetComboIppanRoundKindObject(i).Tag) = "1" Then
                If GetComboIppanRoundKindObject(i).SelectedIndex < 0 Then GetComboIppanRoundKindObject(i).SelectedIndex = 0
            End If


            ' Result takes the position combo's Text and LclStr1 takes the kind combo's index,
            ' both passed through FormatToString. Example: for i=0 with no kind selected, the
            ' index was set to 0 above, so the Mdl 15 Kind 0 row gets LclStr1 from
            ' FormatToString(0).
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" & FormatToString(GetComboTyokuRoundPosObject(i).Text) & ",LclStr1=" & FormatToString(GetComboTyokuRoundKindObject(i).SelectedIndex) & " WHERE [Big] = " & CInt(eExpDisp) & " AND [Mdl]=15 And [Kind]=" & i)
            ' Total rounding goes to Mdl 16 with the same Result/LclStr1 layout.
            gclsDbExp.Execute("UPDATE ExpOption SET Result=" & FormatToString(GetComboTotalRoundPosObject(i).Text) & ",LclStr1=" & FormatToString(GetComboTotalRoundKindObject(i).SelectedIndex) & " WHERE [Big] = " & CInt(eExpDisp) & " AND [Mdl]=16 And [Kind]=" & i)

            ' Mdl 201, 202 and 203 are written only when the position combo's Tag is "1". In each
            ' case the LclStr1 index comes from the matching kind combo.
            If ThatsNull(GetComboKyotuRoundPosObject(i).Tag) = "1" Then
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" & FormatToString(GetComboKyotuRoundPosObject(i).Text) & ",LclStr1=" & FormatToString(GetComboKyotuRoundKindObject(i).SelectedIndex) & " WHERE [Big] = " & CInt(eExpDisp) & " AND [Mdl]=201 And [Kind]=" & i)
            End If

            '賃金構造変更に伴い2018年当初の国土労務単価の「経費-2018」を更新。
            If ThatsNull(GetComboGenbaRoundPosObject(i).Tag) = "1" Then
                '「経費-2018」計算式：端数処理の現場管理費計
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" & FormatToString(GetComboGenbaRoundPosObject(i).Text) & ",LclStr1=" & FormatToString(GetComboGenbaRoundKindObject(i).SelectedIndex) & " WHERE [Big] = " & CInt(eExpDisp) & " AND [Mdl]=202 And [Kind]=" & i)
            End If
            If ThatsNull(GetComboIppanRoundPosObject(i).Tag) = "1" Then
                '「経費-2018」計算式：端数処理の当初(2)
                gclsDbExp.Execute("UPDATE ExpOption SET Result=" & FormatToString(GetComboIppanRoundPosObject(i).Text) & ",LclStr1=" & FormatToString(GetComboIppanRoundKindObject(i).SelectedIndex) & " WHERE [Big] = " & CInt(eExpDisp) & " AND [Mdl]=203 And [Kind]=" & i)
            End If
            ' Mdl 204 stores -1 for checked and 0 for unchecked, unlike the 1/0 flags written in
            ' UpdateDataEtc.
            If ThatsNull(GetCheckTotalRoundAddObject(i).Tag) = "1" Then
                '2020年から追加した、「端数処理の集計の加算」。

                Dim strTemp As String
                If GetCheckTotalRoundAddObject(i).Checked = True Then
                    strTemp = "-1"
                Else
                    strTemp = "0"
                End If

                gclsDbExp.Execute("UPDATE ExpOption SET Result=" & strTemp & " WHERE [Big] = " & CInt(eExpDisp) & " AND [Mdl]=204 And [Kind]=" & i)
            End If

        Next
        ' Clearing leaves no swallowed error in Err, which the calling methods test at their
        ' ErrorHandler labels.
        If Err.Number Then Err.Clear()

    End Sub
#End Region


End Class
