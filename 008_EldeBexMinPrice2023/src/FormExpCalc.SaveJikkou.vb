' Copies the expense-calculation form's current inputs into gclsDataExp. Each Add call opens an
' entry keyed by the mode meExpTemp, an item number and two further indices, and the Move, Result
' and LclStr fields are set only after it. Save実行 reads rate rows out of GridRitu0 or GridRitu1 by
' their Mdl code. Save消費税, Save経費内訳記載 and Save施工時期補正 copy single controls and the mtSekouJiki
' settings, and Save丸め copies the rounding labels and combo sets. Every routine runs under On
' Error Resume Next, so a failing step is skipped while the rest still run, and each clears Err
' before returning.
Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form

    '画面入力項目退避用========
    '========================


    Private Sub Save実行(ByVal nMit As Integer)
        '-------------------------------------------------------------
        ' 機能      : 実行内容をデータベース項目にコピーする
        '
        ' 返り値    : なし
        '-------------------------------------------------------------
        On Error Resume Next

        ' nGrid picks the grid for the second stage and nGridTemp is the value stored in Move. In
        ' the loops below, myRow holds the Mdl code and nFoundRow the grid row.
        Dim nGridTemp As Integer
        Dim nGrid As Integer 'Mit
        Dim nFoundRow As Integer
        Dim myRow As Integer

        ' First stage: modes not listed here copy the GridRitu1 rows with Mdl codes 51 to 54 into
        ' the low item numbers. eKenchiku and the listed modes skip this stage and use only the
        ' second one.
        Select Case meExpTemp
            Case GEnumExpCalcMode.eKenchiku

                '経費率比較
            Case GEnumExpCalcMode.eUser1 To GEnumExpCalcMode.eUser5, GEnumExpCalcMode.eMinkan, GEnumExpCalcMode.eDenryoku, GEnumExpCalcMode.eSuidouSai


            Case Else
                With GridRitu1
                    '一般を計上する
                    myRow = .FindRow("51", 0, .Cols("Mdl").Index, True, True, False)
                    ' FindRow does a case-sensitive full match on the Mdl column from row 0
                    ' without wrapping and returns -1 when no row has the code, so a group is
                    ' written only if its row exists. Mdl 51 fills item 2 with Per and zeroes
                    ' items 5 and 11; eNexco also sets item 14 to 1.
                    If myRow > -1 Then
                        '一般管理費
                        gclsDataExp.Add(CInt(meExpTemp), 2, 1, nMit)
                        ' nGridTemp is assigned only after this Select, so it is still 0 here and
                        ' every Move in the first stage is 0.
                        gclsDataExp.Move = nGridTemp
                        gclsDataExp.Result = ThatsNullNum(.Item(myRow, "Per"), 0)

                        '一般会社経費
                        gclsDataExp.Add(CInt(meExpTemp), 5, 1, nMit)
                        gclsDataExp.Move = nGridTemp
                        gclsDataExp.Result = 0

                        '一般会社経費
                        gclsDataExp.Add(CInt(meExpTemp), 11, 1, nMit)
                        gclsDataExp.Move = nGridTemp
                        gclsDataExp.Result = 0

                        Select Case meExpTemp
                            Case GEnumExpCalcMode.eNexco
                                gclsDataExp.Add(CInt(meExpTemp), 14, 1, nMit)
                                gclsDataExp.Move = nGridTemp
                                gclsDataExp.Result = 1
                        End Select
                    End If


                    '現場管理費
                    myRow = .FindRow("52", 0, .Cols("Mdl").Index, True, True, False)
                    ' Mdl 52 fills item 8 with the Per value and zeroes item 6.
                    If myRow > -1 Then
                        '現場管理費
                        gclsDataExp.Add(CInt(meExpTemp), 8, 1, nMit)
                        gclsDataExp.Move = nGridTemp
                        gclsDataExp.Result = ThatsNullNum(.Item(myRow, "Per"), 0)

                        '現場会社経費
                        gclsDataExp.Add(CInt(meExpTemp), 6, 1, nMit)
                        gclsDataExp.Move = nGridTemp
                        gclsDataExp.Result = 0

                    End If

                    '共通を計上する
                    myRow = .FindRow("53", 0, .Cols("Mdl").Index, True, True, False)
                    ' Mdl 53 fills item 1 with the Per value and zeroes items 4, 13 and 21.
                    If myRow > -1 Then
                        '共通仮設費
                        gclsDataExp.Add(CInt(meExpTemp), 1, 1, nMit)
                        gclsDataExp.Move = nGridTemp
                        gclsDataExp.Result = ThatsNullNum(.Item(myRow, "Per"), 0)

                        '共通仮設費
                        gclsDataExp.Add(CInt(meExpTemp), 4, 1, nMit)
                        gclsDataExp.Move = nGridTemp
                        gclsDataExp.Result = 0

                        gclsDataExp.Add(CInt(meExpTemp), 13, 1, nMit)
                        gclsDataExp.Move = nGridTemp
                        gclsDataExp.Result = 0

                        gclsDataExp.Add(CInt(meExpTemp), 21, 1, nMit)
                        gclsDataExp.Move = nGridTemp
                        gclsDataExp.Result = 0
                    End If

                    '河川を計上する
                    myRow = .FindRow("54", 0, .Cols("Mdl").Index, True, True, False)
                    ' Mdl 54 fills item 3 with the Per value, sets item 7 to 1 and zeroes item 10.
                    If myRow > -1 Then
                        '河川諸経費
                        gclsDataExp.Add(CInt(meExpTemp), 3, 1, nMit)
                        gclsDataExp.Move = nGridTemp
                        gclsDataExp.Result = ThatsNullNum(.Item(myRow, "Per"), 0)

                        gclsDataExp.Add(CInt(meExpTemp), 7, 1, nMit)
                        gclsDataExp.Move = nGridTemp
                        gclsDataExp.Result = 1

                        gclsDataExp.Add(CInt(meExpTemp), 10, 1, nMit)
                        gclsDataExp.Move = nGridTemp
                        gclsDataExp.Result = 0

                    End If

                    '消費税の率をクリアーする
                    gclsDataExp.Add(CInt(meExpTemp), 10, 1, nMit)
                    ' Item 10 is zeroed again whether or not Mdl 54 was found, and no Move is set
                    ' for this entry.
                    gclsDataExp.Result = 0

                End With
        End Select

        '積み上げ
        Select Case meExpTemp
            ' Second stage: picks the grid and the Move value. For eKouji, nMit 0, 2 and 3 map to
            ' grid 0 and any other nMit to grid 1, with Move equal to the grid. For other modes
            ' nMit itself selects the grid and Move is always 1. Example: eKouji with nMit 3 gives
            ' GridRitu0 and Move 0.
            Case GEnumExpCalcMode.eKouji
                Select Case nMit
                    Case 0, 2, 3
                        nGrid = 0
                        nGridTemp = 0
                    Case Else
                        nGrid = 1
                        nGridTemp = 1
                End Select
            Case Else
                nGrid = nMit
                nGridTemp = 1
        End Select

        Dim myGridB As C1.Win.C1FlexGrid.C1FlexGrid
        ' Choose is 1-based, hence nGrid + 1: 0 gives GridRitu0 and 1 gives GridRitu1.
        myGridB = Choose(nGrid + 1, GridRitu0, GridRitu1)
        With myGridB
            Select Case meExpTemp
                ' eDenryoku does not map codes one to one: 51 goes to item 54, 53 to 51 and 54 to
                ' 53, while 55 and 56 keep their numbers, and code 52 is not read. Each Per passes
                ' through ThatsNullNum with 0 and GW_RoundDown with 2 before it is stored.
                Case GEnumExpCalcMode.eDenryoku
                    With myGridB
                        myRow = .FindRow("51", 0, .Cols("Mdl").Index, True, True, False)
                        If myRow > -1 Then
                            '一般管理費
                            gclsDataExp.Add(CInt(meExpTemp), 54, 1, nMit)
                            gclsDataExp.Move = nGridTemp
                            gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(myRow, "Per"), 0), 2)
                        End If

                        myRow = .FindRow("53", 0, .Cols("Mdl").Index, True, True, False)
                        If myRow > -1 Then
                            '安全補償費
                            gclsDataExp.Add(CInt(meExpTemp), 51, 1, nMit)
                            gclsDataExp.Move = nGridTemp
                            gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(myRow, "Per"), 0), 2)
                        End If

                        myRow = .FindRow("54", 0, .Cols("Mdl").Index, True, True, False)
                        If myRow > -1 Then
                            '道路占用費
                            gclsDataExp.Add(CInt(meExpTemp), 53, 1, nMit)
                            gclsDataExp.Move = nGridTemp
                            gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(myRow, "Per"), 0), 2)
                        End If

                        myRow = .FindRow("55", 0, .Cols("Mdl").Index, True, True, False)
                        If myRow > -1 Then
                            '水道占用費
                            gclsDataExp.Add(CInt(meExpTemp), 55, 1, nMit)
                            gclsDataExp.Move = nGridTemp
                            gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(myRow, "Per"), 0), 2)
                        End If

                        myRow = .FindRow("56", 0, .Cols("Mdl").Index, True, True, False)
                        If myRow > -1 Then
                            '船舶通航時間調整
                            gclsDataExp.Add(CInt(meExpTemp), 56, 1, nMit)
                            gclsDataExp.Move = nGridTemp
                            gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(myRow, "Per"), 0), 2)
                        End If

                    End With

                Case GEnumExpCalcMode.eSuidouSai
                    With myGridB
                        ' Here myRow is the code itself. Mdl codes 51 to 58 map one to one onto
                        ' data items 51 to 58, and nFoundRow holds the grid row found.
                        For myRow = 51 To 58
                            ' The loop number goes through ThatsNull to form the search text, so
                            ' code myRow is stored under the same item number.
                            nFoundRow = .FindRow(ThatsNull(myRow), 0, .Cols("Mdl").Index, True, True, False)
                            If nFoundRow > -1 Then
                                gclsDataExp.Add(CInt(meExpTemp), myRow, 1, nMit)
                                gclsDataExp.Move = nGridTemp
                                gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(nFoundRow, "Per"), 0), 2)
                            End If
                        Next myRow
                    End With
                ' eMinkan uses the same one-to-one copy as eSuidouSai, but only for codes 51 to
                ' 55.
                Case GEnumExpCalcMode.eMinkan
                    With myGridB
                        For myRow = 51 To 55
                            nFoundRow = .FindRow(ThatsNull(myRow), 0, .Cols("Mdl").Index, True, True, False)
                            If nFoundRow > -1 Then
                                gclsDataExp.Add(CInt(meExpTemp), myRow, 1, nMit)
                                gclsDataExp.Move = nGridTemp
                                gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(nFoundRow, "Per"), 0), 2)
                            End If
                        Next myRow
                    End With
                ' All remaining modes, including eKouji, eKenchiku and eUser1 to eUser5, copy Mdl
                ' 51, 53 and 54 to the same item numbers. They copy 52 only under the condition
                ' below.
                Case Else
                    With myGridB
                        '一般を計上する
                        myRow = .FindRow("51", 0, .Cols("Mdl").Index, True, True, False)
                        If myRow > -1 Then
                            '一般管理費
                            gclsDataExp.Add(CInt(meExpTemp), 51, 1, nMit)
                            gclsDataExp.Move = nGridTemp
                            gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(myRow, "Per"), 0), 2)

                        End If

                        ' eKouji and eKenchiku never store item 52; other modes store it only when
                        ' mValue.ImageUp.Value is 1.
                        Select Case meExpTemp
                            Case GEnumExpCalcMode.eKouji, GEnumExpCalcMode.eKenchiku
                                '------------------------------------------------------------------------------------------------------------------------
                                '経費率比較先を計上する
                                '------------------------------------------------------------------------------------------------------------------------

                            Case Else
                                If mValue.ImageUp.Value = 1 Then
                                    myRow = .FindRow("52", 0, .Cols("Mdl").Index, True, True, False)
                                    If myRow > -1 Then
                                        '現場管理費
                                        gclsDataExp.Add(CInt(meExpTemp), 52, 1, nMit)
                                        gclsDataExp.Move = nGridTemp
                                        gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(myRow, "Per"), 0), 2)

                                    End If
                                End If

                        End Select

                        '共通を計上する
                        myRow = .FindRow("53", 0, .Cols("Mdl").Index, True, True, False)
                        If myRow > -1 Then
                            '共通仮設費
                            gclsDataExp.Add(CInt(meExpTemp), 53, 1, nMit)
                            gclsDataExp.Move = nGridTemp
                            gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(myRow, "Per"), 0), 2)


                        End If

                        '河川を計上する
                        myRow = .FindRow("54", 0, .Cols("Mdl").Index, True, True, False)
                        If myRow > -1 Then
                            '河川諸経費
                            gclsDataExp.Add(CInt(meExpTemp), 54, 1, nMit)
                            gclsDataExp.Move = nGridTemp
                            gclsDataExp.Result = GW_RoundDown(ThatsNullNum(.Item(myRow, "Per"), 0), 2)

                        End If
                        '機材関係
                        gclsDataExp.Add(CInt(meExpTemp), 57, 1, nMit)
                        ' Item 57 is written with Result 0 even when none of the codes were found.
                        gclsDataExp.Move = nGridTemp
                        gclsDataExp.Result = 0
                    End With
            End Select
        End With
        ' Clears any error swallowed by On Error Resume Next so it is not left in Err when the
        ' routine returns.
        If Err.Number Then Err.Clear()
    End Sub


    ''' <summary>
    ''' Refreshes mValue.消費税.Value from GetExpDetailValue(18) before storing it, so item 18 holds
    ''' that value with both names. It uses -1 for both indices, unlike the per-nMit entries of
    ''' Save実行.
    ''' </summary>
    Private Sub Save消費税()
        On Error Resume Next

        mValue.消費税.Value = GetExpDetailValue(18)
        gclsDataExp.Add(CInt(meExpTemp), 18, -1, -1)

        gclsDataExp.Result = mValue.消費税.Value

        gclsDataExp.LclStr1 = mValue.消費税.Name1
        gclsDataExp.LclStr2 = mValue.消費税.Name2

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Stores the check box state as item 19, where CheckState gives 0 for unchecked, 1 for checked
    ''' and 2 for indeterminate. The box text goes in LclStr1.
    ''' </summary>
    Private Sub Save経費内訳記載()
        On Error Resume Next

        gclsDataExp.Add(CInt(meExpTemp), 19, -1, -1)
        gclsDataExp.Result = CheckExpDisp.CheckState
        gclsDataExp.LclStr1 = CheckExpDisp.Text

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Copies the mtSekouJiki settings. Item 21 is written four times, for indices 0 to 3, with the
    ''' same rate, title and text. Items 22, 9, 24, 25, 26 and 48 are single entries with -1
    ''' indices, most of them with a label naming the source field in a LclStr.
    ''' </summary>
    Private Sub Save施工時期補正()
        On Error Resume Next

        Dim Ci As Integer
        For Ci = 0 To 3
            ' Keyed with 0 and Ci, whereas Save実行 writes item 21 with 1 and nMit.
            gclsDataExp.Add(CInt(meExpTemp), 21, 0, Ci)
            gclsDataExp.Result = mtSekouJiki.HoseiPer
            gclsDataExp.LclStr1 = mtSekouJiki.HoseiTitle
            gclsDataExp.LclStr2 = mtSekouJiki.HoseiText
        Next Ci

        gclsDataExp.Add(CInt(meExpTemp), 22, -1, -1)
        gclsDataExp.Result = mtSekouJiki.HoseiIndex
        gclsDataExp.LclStr1 = mtSekouJiki.HoseiTitle & "Index"

        gclsDataExp.Add(CInt(meExpTemp), 9, -1, -1)
        gclsDataExp.Result = mtSekouJiki.cboTiiki_ItemData
        gclsDataExp.LclStr1 = "cboTiiki_ItemData"

        gclsDataExp.Add(CInt(meExpTemp), 24, -1, -1)
        ' Items 24 and 25 keep only text: the date from ThatsNullDate in LclStr1 and the picker
        ' name in LclStr2, with no Result.
        gclsDataExp.LclStr1 = ThatsNullDate(mtSekouJiki.DTPic0)
        gclsDataExp.LclStr2 = "DTPic0"

        gclsDataExp.Add(CInt(meExpTemp), 25, -1, -1)
        gclsDataExp.LclStr1 = ThatsNullDate(mtSekouJiki.DTPic1)
        gclsDataExp.LclStr2 = "DTPic1"

        gclsDataExp.Add(CInt(meExpTemp), 26, -1, -1)
        gclsDataExp.Result = mtSekouJiki.cboHosei_ItemData
        gclsDataExp.LclStr1 = "Cbohosei_ItemData"

        ' Item 48 puts the summer correction in Result, and the day counts and winter correction
        ' as text in LclStr1 to LclStr3.
        gclsDataExp.Add(CInt(meExpTemp), 48, -1, -1)
        gclsDataExp.Result = mtSekouJiki.SummerHosei
        gclsDataExp.LclStr1 = ThatsNull(mtSekouJiki.SummerDays)
        gclsDataExp.LclStr2 = ThatsNull(mtSekouJiki.WorkDays)
        gclsDataExp.LclStr3 = ThatsNull(mtSekouJiki.WinterHosei)

        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Saves the rounding settings: first the label texts as single entries, then the combo values
    ''' for each index ci from 0 to 3.
    ''' </summary>
    Private Sub Save丸め()
        On Error Resume Next

        gclsDataExp.Add(CInt(meExpTemp), 15, -1, -1)
        gclsDataExp.LclStr1 = LabelRoundTyoku0.Text
        ' LclStr2 is set to an empty string on each label entry.
        gclsDataExp.LclStr2 = ""

        gclsDataExp.Add(CInt(meExpTemp), 16, -1, -1)
        gclsDataExp.LclStr1 = LabelRoundTotal0.Text
        gclsDataExp.LclStr2 = ""

        ' Items 201 to 204 are saved only when the control's Tag is "1", so rounding rows not
        ' marked that way leave no entry.
        If ThatsNull(LabelRoundKyotu0.Tag) = "1" Then
            gclsDataExp.Add(CInt(meExpTemp), 201, -1, -1)
            gclsDataExp.LclStr1 = LabelRoundKyotu0.Text
            gclsDataExp.LclStr2 = ""
        End If

        If ThatsNull(LabelRoundGenba0.Tag) = "1" Then
            '現場管理
            gclsDataExp.Add(CInt(meExpTemp), 202, -1, -1)
            gclsDataExp.LclStr1 = LabelRoundGenba0.Text
            gclsDataExp.LclStr2 = ""
        End If

        If ThatsNull(LabelRoundIppan0.Tag) = "1" Then
            '一般
            gclsDataExp.Add(CInt(meExpTemp), 203, -1, -1)
            gclsDataExp.LclStr1 = LabelRoundIppan0.Text
            gclsDataExp.LclStr2 = ""
        End If

        If ThatsNull(CheckTotalRoundAdd0.Tag) = "1" Then
            gclsDataExp.Add(CInt(meExpTemp), 204, -1, -1)
            ' Checked is stored as -1 and unchecked as 0, the integer values of True and False in
            ' Visual Basic.
            If CheckTotalRoundAdd0.Checked Then
                gclsDataExp.Result = -1
            Else
                gclsDataExp.Result = 0
            End If
        End If

        ' ci 1 reads control set 1, while ci 0, 2 and 3 read set 0, the same split eKouji uses for
        ' nMit in Save実行. Example: ci 2 stores the values of set 0 under index 2.
        For ci As Integer = 0 To 3
            Dim nts As Integer
            If ci <> 1 Then
                nts = 0
            Else
                nts = 1
            End If
            gclsDataExp.Add(CInt(meExpTemp), 15, -1, ci)
            ' Result holds the position combo text as a number, through FormatToString and
            ' ThatsNullNum with 0. LclStr1 holds the kind combo's SelectedIndex as text.
            gclsDataExp.Result = ThatsNullNum(FormatToString(GetComboTyokuRoundPosObject(nts).Text), 0)
            gclsDataExp.LclStr1 = ThatsNull(GetComboTyokuRoundKindObject(nts).SelectedIndex)

            gclsDataExp.Add(CInt(meExpTemp), 16, -1, ci)
            gclsDataExp.Result = ThatsNullNum(FormatToString(GetComboTotalRoundPosObject(nts).Text), 0)
            gclsDataExp.LclStr1 = ThatsNull(GetComboTotalRoundKindObject(nts).SelectedIndex)

            ' In this loop the Tag tested is the one on the current set's position combo, not the
            ' label Tag tested above.
            If ThatsNull(GetComboKyotuRoundPosObject(nts).Tag) = "1" Then
                gclsDataExp.Add(CInt(meExpTemp), 201, -1, ci)
                gclsDataExp.Result = ThatsNullNum(FormatToString(GetComboKyotuRoundPosObject(nts).Text), 0)
                gclsDataExp.LclStr1 = ThatsNull(GetComboKyotuRoundKindObject(nts).SelectedIndex)
            End If

            If ThatsNull(GetComboGenbaRoundPosObject(nts).Tag) = "1" Then
                gclsDataExp.Add(CInt(meExpTemp), 202, -1, ci)
                gclsDataExp.Result = ThatsNullNum(FormatToString(GetComboGenbaRoundPosObject(nts).Text), 0)
                gclsDataExp.LclStr1 = ThatsNull(GetComboGenbaRoundKindObject(nts).SelectedIndex)
            End If

            If ThatsNull(GetComboIppanRoundPosObject(nts).Tag) = "1" Then
                gclsDataExp.Add(CInt(meExpTemp), 203, -1, ci)
                gclsDataExp.Result = ThatsNullNum(FormatToString(GetComboIppanRoundPosObject(nts).Text), 0)
                gclsDataExp.LclStr1 = ThatsNull(GetComboIppanRoundKindObject(nts).SelectedIndex)
            End If

            If ThatsNull(GetCheckTotalRoundAddObject(nts).Tag) = "1" Then
                gclsDataExp.Add(CInt(meExpTemp), 204, -1, ci)
                If GetCheckTotalRoundAddObject(nts).Checked Then
                    gclsDataExp.Result = -1
                Else
                    gclsDataExp.Result = 0
                End If
            End If
        Next ci

        If Err.Number Then Err.Clear()
    End Sub

End Class
