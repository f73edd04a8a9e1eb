' Saves the expense-calculation dialog's settings when OK is pressed. The OK handler validates the
' construction period and clears the records already stored in gclsDataExp for the current mode.
' SaveData then dispatches on meExpTemp to a mode routine, which calls a fixed sequence of Save
' helpers. MakeExpBook then rebuilds the LpExp_Book work table from the records just written. Each
' routine runs under On Error Resume Next and clears Err on exit, so a failing step is skipped and
' later steps still run. The grid helpers locate GridRitu0 and GridRitu1 rows by their Mdl and
' Kind columns.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form


#Region "GridRitu1"


    ''' <summary>
    ''' Writes Value into the Per column of the GridRitu1 row whose Mdl column matches. In eDenryoku
    ''' mode, codes 54, 51 and 53 are rotated before the search, so a call with Mdl 54 fills the row
    ''' showing 51, 51 fills 53, and 53 fills 54. Neither ByRef argument is modified.
    ''' </summary>
    Private Sub ReadData_GridRitu1(ByRef Mdl As Integer, ByRef Value As Decimal)
        On Error Resume Next

        Dim iIndex As Integer, nMdl As Integer

        ' Any mode other than eDenryoku, and any code outside the three rotated ones, searches for
        ' the code unchanged.
        Select Case meExpTemp
            Case GEnumExpCalcMode.eDenryoku
                Select Case Mdl
                    Case 54
                        nMdl = 51
                    Case 51
                        nMdl = 53
                    Case 53
                        nMdl = 54
                    Case Else
                        nMdl = Mdl
                End Select

            Case Else
                nMdl = Mdl

        End Select

        With GridRitu1
            ' FindRow compares the code as a case-sensitive full-match string in the Mdl column,
            ' starting at row 0 without wrapping. It returns -1 when no row matches, and then
            ' nothing is written.
            iIndex = .FindRow(ThatsNull(nMdl), 0, .Cols("Mdl").Index, True, True, False)
            If iIndex > -1 Then
                .Item(iIndex, .Cols("Per").Index) = Value
            End If
        End With

        If Err.Number Then Err.Clear()

    End Sub



    ''' <summary>
    ''' Stores Total in every GridRitu0 row whose Kind equals Kind and whose Mdl1 or Mdl2 equals
    ''' Mdl. Codes 150–152 go to Total1 and are matched against Mdl1; codes 160–162 go to Total2 and
    ''' are matched against Mdl2. For example, Mdl 161 with Kind 3 sets Total2 on each Kind 3 row
    ''' whose Mdl2 is 161. Any other Mdl changes nothing.
    ''' </summary>
    Private Sub SetGridRituKenchiku(ByRef Total As Decimal, ByRef Mdl As Integer, ByRef Kind As Integer)
        On Error Resume Next

        Dim iRow As Integer, nMdl As Integer
        With GridRitu0
            For iRow = .Rows.Fixed To .Rows.Count - 1
                Select Case ThatsNullInt(.Item(iRow, "Kind"))
                    Case Kind
                        Select Case Mdl
                            Case 150 To 152
                                nMdl = ThatsNullInt(.Item(iRow, "Mdl1"))
                                If nMdl = Mdl Then .Item(iRow, "Total1") = Total
                            Case 160 To 162
                                nMdl = ThatsNullInt(.Item(iRow, "Mdl2"))
                                If nMdl = Mdl Then .Item(iRow, "Total2") = Total
                        End Select
                End Select
            Next
        End With
        If Err.Number Then Err.Clear()

    End Sub

#End Region


#Region "ボタン"

    ''' <summary>
    ''' When the period box is shown, a value that ThatsNullNum turns into 0 or less focuses the
    ''' box, shows a prompt, and leaves without deleting, saving or closing.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        On Error Resume Next

        If TextKouki.Visible Then
            If ThatsNullNum(TextKouki.Text, 0) <= 0 Then
                TextKouki.Focus()
                MsgBox("工期を設定してください", MsgBoxStyle.OkOnly, "確認メッセージ")
                Exit Sub
            End If
        End If

        Select Case meExpTemp
            Case GEnumExpCalcMode.eDenryoku
                ' eDenryoku removes this mode's records except Mdl 150–159. After each Delete the
                ' search restarts with FindFirst. A kept record advances with FindNext. The loop
                ' ends when NoMatch is set.
                gclsDataExp.FindFirst(CInt(meExpTemp), -999999, -999999, -999999, 0)
                Do While Not gclsDataExp.NoMatch
                    If Not (gclsDataExp.Mdl >= 150 AndAlso gclsDataExp.Mdl <= 159) Then
                        gclsDataExp.Delete()
                        gclsDataExp.FindFirst(CInt(meExpTemp), -999999, -999999, -999999, 0)
                    Else
                        gclsDataExp.FindNext(CInt(meExpTemp), -999999, -999999, -999999)
                    End If
                Loop

            Case Else
                ' Other modes drop every record in the mode's range. Stale records are therefore
                ' gone before the Save helpers Add new ones.
                gclsDataExp.DeleteRange(CInt(meExpTemp), -999999, -999999, -999999)

        End Select

        'save
        SaveData()
        ' DialogResult is set after SaveData regardless of what SaveData reported. Setting it
        ' closes the dialog when it is shown modally.
        DialogResult = Windows.Forms.DialogResult.OK

        If Err.Number Then Err.Clear()

    End Sub

#End Region


#Region "保存"

    ''' <summary>
    ''' Routes the save to the routine for meExpTemp, then rebuilds the book table for the same
    ''' mode. Because Select Case takes the first matching branch, a value caught by an earlier case
    ''' never reaches a later one.
    ''' </summary>
    Private Sub SaveData()
        On Error Resume Next

        '***
        '工事区分
        Select Case meExpTemp
            Case GEnumExpCalcMode.eKenchiku
                SaveKenchiku()

            Case GEnumExpCalcMode.eDenryoku
                SaveDenryoku()

            Case GEnumExpCalcMode.eMinkan
                SaveMinkan()

            ' Mode values 11 through 15 all share SaveUser.
            Case 11 To 15
                SaveUser()

            Case GEnumExpCalcMode.eSuidouSai
                SaveSuidouSai()

            Case GEnumExpCalcMode.eOkugai
                SaveOkugai()

            ' eKokudoUnit, eUserUnit and every mode not listed above end in SaveExpOther.
            Case GEnumExpCalcMode.eKokudoUnit
                SaveExpOther()

            Case GEnumExpCalcMode.eUserUnit
                SaveExpOther()

            Case Else
                SaveExpOther()

        End Select

        'book
        MakeExpBook(meExpTemp)

        ' A message with the error number and description is shown only if Err is still set when
        ' control returns here. The error is then cleared.
        If Err.Number Then
            MsgBox("経費条件の保存中にエラーが発生しました" & vbCrLf & vbCrLf & CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
            Err.Clear()
        End If

    End Sub


    ''' <summary>
    ''' Clears LpExp_Book and inserts row ID -1, holding the Exp_Ind name for Big = eOpt. For slots
    ''' 0–17, it maps each slot to an expense Mdl and reads the stored selection as Sml. It then
    ''' takes the main name from the Expenses row with Sml -1 and the sub name from the row with Sml
    ''' equal to the selection. A slot row is inserted when either name is non-empty, with single
    ''' quotes doubled for the SQL text.
    ''' </summary>
    Private Sub MakeExpBook(ByVal eOpt As GEnumExpCalcMode)
        On Error Resume Next

        Dim iID As Integer, iStr As String, nKoukata As Integer, iKoukatatype As Integer, nContract As Integer
        Dim iMdl As Integer, nSml As Integer, sMain As String, sSub As String, aryDetail() As DataRow
        Dim dt1 As DataTable

        '書き出し
        gclsDbWork.Execute("DELETE FROM LpExp_Book ;")

        '工種区分
        dt1 = gclsDbExp.DataTable("SELECT * FROM Exp_Ind WHERE [Big] = " & CInt(eOpt) & ";")
        If Not dt1 Is Nothing AndAlso dt1.Rows.Count > 0 Then
            gclsDbWork.Execute("INSERT INTO LpExp_Book([ID], LclStr1, LclStr2) VALUES (" & CInt(-1) & ", '" & Replace(ThatsNull(dt1.Rows(0).Item("Name")), "'", "''") & "', '') ;")
        End If

        '経費詳細
        iStr = "SELECT * FROM Expenses WHERE [Big] = " & CInt(eOpt) & " ORDER BY [ID] ;"
        dt1 = gclsDbExp.DataTable(iStr)
        If Not dt1 Is Nothing AndAlso dt1.Rows.Count > 0 Then
            ' Slot order matters. Slot 0 (Mdl 2) sets nKoukata before slot 10 tests it. Slot 13
            ' (Mdl 1101) sets iKoukatatype before slot 14 (Mdl 46) reads it.
            For iID = 0 To 17

                iMdl = -1

                Select Case iID
                    Case 0
                        iMdl = 2
                    Case 1
                        iMdl = 5
                    Case 2
                        iMdl = 164
                    Case 3
                        iMdl = 7
                    Case 4
                        iMdl = 10
                    Case 5
                        iMdl = 13
                    Case 6
                        iMdl = 27
                    Case 7
                        iMdl = 33
                    Case 8
                        iMdl = 21
                    Case 9
                        iMdl = 11
                    Case 10
                        ' Slot 10 is only used for eNexco when the Mdl 2 selection was 7 or 27;
                        ' for example, a selection of 7 maps slot 10 to Mdl 14. Otherwise iMdl
                        ' stays -1 and the slot is skipped.
                        If eOpt = GEnumExpCalcMode.eNexco AndAlso (nKoukata = 7 Or nKoukata = 27) Then
                            iMdl = 14
                        End If
                    Case 11
                        iMdl = 1103
                    Case 12
                        iMdl = 1104
                    Case 13
                        iMdl = 1101
                    Case 14
                        iMdl = 46
                    Case 15
                        iMdl = 31
                    Case 16
                        iMdl = 17
                    Case 17
                        iMdl = 18
                End Select

                ' A slot with no stored record for its Mdl, or with Mdl -1, adds no row.
                If iMdl <> -1 Then
                    'select
                    If gclsDataExp.FindFirst(CInt(eOpt), iMdl, -999999, -1, 0) Then
                        '選択区分
                        nSml = ThatsNullInt(gclsDataExp.Result)

                        '補正用
                        If iMdl = 2 AndAlso eOpt = GEnumExpCalcMode.eNexco Then
                            nKoukata = nSml
                        End If
                        If iMdl = 1101 Then
                            iKoukatatype = nSml
                        End If
                        ' The Mdl 46 selection is kept in nContract. When the Mdl 1101 selection
                        ' was 2 or 3, the names are read from Mdl 1105 instead, while the Sml
                        ' still comes from the Mdl 46 record.
                        If iMdl = 46 Then
                            nContract = nSml
                            If iKoukatatype = 2 OrElse iKoukatatype = 3 Then
                                iMdl = 1105
                            End If
                        End If

                        sMain = ""
                        sSub = ""
                        ' The first matching Expenses row supplies each name. A missing row leaves
                        ' that name empty.
                        aryDetail = dt1.Select("[Mdl] = " & CStr(iMdl) & " And [Sml] = -1 ")
                        If Not aryDetail Is Nothing AndAlso aryDetail.Length > 0 Then
                            sMain = ThatsNull(aryDetail(0)("経費Name"))
                        End If

                        aryDetail = dt1.Select("[Mdl] = " & CStr(iMdl) & " And [Sml] = " & CStr(nSml) & " ")
                        If Not aryDetail Is Nothing AndAlso aryDetail.Length > 0 Then
                            sSub = ThatsNull(aryDetail(0)("経費Name"))
                        End If

                        ' A row is written when at least one of the two names was found. Its ID is
                        ' the slot number, not the Mdl.
                        If Len(sMain) + Len(sSub) > 0 Then
                            gclsDbWork.Execute("INSERT INTO LpExp_Book([ID], LclStr1, LclStr2) VALUES (" & CStr(iID) & ", '" & Replace(sMain, "'", "''") & "', '" & Replace(sSub, "'", "''") & "') ;")
                        End If

                    End If
                End If

            Next
        End If

        '維持補正
        If nContract = 0 Then
            ' When the Mdl 46 selection was 0 or was never found, slot 12's row is removed. Slot
            ' 12 is the Mdl 1104 entry.
            gclsDbWork.Execute("DELETE FROM LpExp_Book WHERE [ID]=12;")
        End If

        If Err.Number Then Err.Clear()

    End Sub



    ''' <summary>
    ''' Before saving, adjusts the form for the current mode and the selected GridKousyu option.
    ''' Depending on the case, it selects a fixed GridBasyo row through its click handler, unchecks
    ''' the snow-melting check box, or resets ComboDaitoshi to index 0. Later Save calls then read
    ''' these adjusted values.
    ''' </summary>
    Private Sub CheckBeforeSave()
        On Error Resume Next

        Dim r As Integer
        Select Case meExpTemp
            Case GEnumExpCalcMode.eKokudo
                With GridKousyu
                    Select Case GetGridOptIndex(GridKousyu)
                        Case 19, 20
                            '工事場所設定
                            With GridBasyo
                                ' The first row with Sml 4 gets its fore colour reset to
                                ' WindowText, becomes the current row, and is greyed to
                                ' ControlDark. The click handler then runs as if the user had
                                ' picked it. Exit For stops at the first match.
                                For r = .Rows.Fixed To .Rows.Count - 1
                                    If ThatsNullInt(.Item(r, "Sml")) = 4 Then
                                        SetGridForeColor(GridBasyo, r, 0, r, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)
                                        .Row = r
                                        SetGridForeColor(GridBasyo, r, 0, r, .Cols.Count - 1, System.Drawing.SystemColors.ControlDark)
                                        Call GridBasyo_Click(GridBasyo, New System.EventArgs())
                                        Exit For
                                    End If
                                Next
                            End With
                        Case 10
                            '工事場所設定2020日数自動時のみ
                            If mnPlaceHoseiType = 0 Then
                                With GridBasyo
                                    If .Row = 1 OrElse .Row = 2 Then
                                        .Row = 3
                                        GridBasyo_Click(GridBasyo, New System.EventArgs())
                                    End If
                                End With
                            End If
                    End Select

                    Select Case GetGridOptIndex(GridKousyu)
                        Case 8
                            '融雪剤散布機械
                        Case Else
                            '融雪剤散布機械
                            CheckHoseiSabou.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End Select

                    Select Case GetGridOptIndex(GridKousyu)
                        Case 5, 7, 10, 11
                            ' This branch runs exactly when mnPlaceHoseiType is 2017. The ElseIf
                            ' covers every other value except 2020, so with 2020 the combo is left
                            ' untouched.
                            If mnPlaceHoseiType = 2017 AndAlso mnPlaceHoseiType <> 2020 Then
                                '大都市補正2017

                                Select Case ThatsNullInt(GridBasyo.Item(GridBasyo.Row, "Sml"))
                                    ' Place Sml values 1, 3 and 5 keep the chosen combo value. Any
                                    ' other place resets the combo to index 0.
                                    Case 1, 3, 5
                                        '河川、港湾、道路
                                        '既定値が対象
                                    Case Else
                                        SelectComboIndex(ComboDaitoshi, 0)
                                End Select

                            ElseIf mnPlaceHoseiType <> 2020 Then
                                '大都市補正
                                '一般のみ対象
                                If ThatsNullInt(GridBasyo.Item(GridBasyo.Row, "Sml")) <> 1 Then
                                    ' Outside 2017 and 2020, only place Sml 1 keeps its combo
                                    ' value.
                                    SelectComboIndex(ComboDaitoshi, 0)
                                End If

                            End If

                        Case 16, 17
                            '大都市補正
                            If mbDaitoshiAddGesui Then
                                ' With mbDaitoshiAddGesui set, options 16 and 17 follow the same
                                ' 1/3/5 rule. Without it, the combo is always reset.
                                Select Case ThatsNullInt(GridBasyo.Item(GridBasyo.Row, "Sml"))
                                    Case 1, 3, 5
                                        '河川、港湾、道路
                                        '既定値が対象
                                    Case Else
                                        SelectComboIndex(ComboDaitoshi, 0)
                                End Select
                            Else
                                SelectComboIndex(ComboDaitoshi, 0)
                            End If

                        Case Else
                            ' Every option not listed above resets the combo to index 0.
                            SelectComboIndex(ComboDaitoshi, 0)

                    End Select
                End With

            ' eTotikairyo options 11 and 12 pick the first Sml 4 place row. Here the click handler
            ' runs before the row is greyed, which is the reverse of the eKokudo case.
            Case GEnumExpCalcMode.eTotikairyo
                With GridKousyu
                    Select Case GetGridOptIndex(GridKousyu)
                        Case 11, 12
                            '非舗装トンネル工事区分
                            With GridBasyo
                                For r = .Rows.Fixed To .Rows.Count - 1
                                    If ThatsNullNum(.Item(r, "Sml"), 0) = 4 Then
                                        SetGridForeColor(GridBasyo, r, 0, r, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)
                                        .Row = r
                                        Call GridBasyo_Click(GridBasyo, New System.EventArgs())
                                        SetGridForeColor(GridBasyo, r, 0, r, .Cols.Count - 1, System.Drawing.SystemColors.ControlDark)
                                        Exit For
                                    End If
                                Next
                            End With
                    End Select
                End With

            ' eTosi option 7 picks the first place row with Sml 3 in the same way as eKokudo.
            Case GEnumExpCalcMode.eTosi
                With GridKousyu
                    Select Case GetGridOptIndex(GridKousyu)
                        Case 7
                            With GridBasyo
                                For r = .Rows.Fixed To .Rows.Count - 1
                                    If ThatsNullNum(.Item(r, "Sml"), 0) = 3 Then
                                        SetGridForeColor(GridBasyo, r, 0, r, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)
                                        .Row = r
                                        SetGridForeColor(GridBasyo, r, 0, r, .Cols.Count - 1, System.Drawing.SystemColors.ControlDark)
                                        Call GridBasyo_Click(GridBasyo, New System.EventArgs())
                                        Exit For
                                    End If
                                Next
                            End With
                    End Select
                End With

            ' eRindou keeps the snow-melting check only for option 3. Options 8, 10 and 12 then
            ' apply the same 2017/2020 combo rules as eKokudo.
            Case GEnumExpCalcMode.eRindou
                Select Case GetGridOptIndex(GridKousyu)
                    Case 3
                        '融雪剤散布機械
                    Case Else
                        '融雪剤散布機械
                        CheckHoseiSabou.Checked = False
                End Select

                Select Case GetGridOptIndex(GridKousyu)
                    Case 8, 10, 12
                        '大都市補正
                        If mnPlaceHoseiType = 2017 AndAlso mnPlaceHoseiType <> 2020 Then
                            Select Case ThatsNullInt(GridBasyo.Item(GridBasyo.Row, "Sml"))
                                Case 1, 3, 5
                                    '河川、港湾、道路
                                    '既定値が対象
                                Case Else
                                    SelectComboIndex(ComboDaitoshi, 0)
                            End Select

                        ElseIf mnPlaceHoseiType <> 2020 Then
                            '大都市補正
                            '一般のみ対象
                            If ThatsNullInt(GridBasyo.Item(GridBasyo.Row, "Sml")) <> 1 Then
                                SelectComboIndex(ComboDaitoshi, 0)
                            End If

                        End If

                    Case Else
                        SelectComboIndex(ComboDaitoshi, 0)

                End Select


        End Select
        If Err.Number Then Err.Clear()

    End Sub


    '***********************************************************************************************
    '   保存個別
    '***********************************************************************************************

    'User //////////////////////////////////////////////////////////////////////////////////////////
    Private Sub SaveUser()

        ' User modes save the image, rounding, tax and breakdown-note settings, then the execution
        ' setting with argument 1.
        On Error Resume Next

        '画像
        SaveImageUp()

        '丸め
        Save丸め()

        '消費税
        Save消費税()

        '経費内訳記載
        Save経費内訳記載()


        '実行
        Save実行(1)


        If Err.Number Then Err.Clear()

    End Sub


    '建築 //////////////////////////////////////////////////////////////////////////////////////////
    Private Sub SaveKenchiku()

        ' Saves the building settings. Category argument 2 is saved before the temporary-cost
        ' rates and category argument 1 before the site-management rates.
        On Error Resume Next

        '直工比率
        Save直接工事費の割合()

        '区分 共通費
        Save工種区分(2)

        '共通仮設費
        SaveCheckAnything1()

        '区分 仮設費率
        Save工種区分(1)

        '現場管理費率
        SaveCheckAnything2()

        '一般管理費
        Save一般管理費()

        '前払金支出
        Save前払金()

        '公共工事履行保証
        Save契約保証()

        '消費税
        Save消費税()

        '経費内訳記載
        Save経費内訳記載()

        '丸め
        Save丸め()

        '実行
        Save実行(1)

        '工期
        gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_KoukiHosei, -1, -1)
        ' Result applies to the record added just above, so the Add must come first. An empty
        ' period box is stored as 0.
        gclsDataExp.Result = ThatsNullNum(TextKouki.Text, 0)


        If Err.Number Then Err.Clear()

    End Sub


    '電力 //////////////////////////////////////////////////////////////////////////////////////////
    Private Sub SaveDenryoku()

        ' Power mode saves only category 2, tax, breakdown notes and execution 1.
        On Error Resume Next

        'その他
        Save工種区分(2)

        '消費税
        Save消費税()

        '経費内訳記載
        Save経費内訳記載()


        '実行
        Save実行(1)


        If Err.Number Then Err.Clear()

    End Sub


    '民間歩掛り //////////////////////////////////////////////////////////////////////////////////////////
    Private Sub SaveMinkan()

        ' Private-sector mode saves execution settings for arguments 0 through 3, in that order.
        On Error Resume Next

        '消費税
        Save消費税()

        '経費内訳記載
        Save経費内訳記載()

        '法定福利費
        Save法定福利費()

        '丸め歩掛
        Save丸め()


        '実行
        Save実行(0)
        Save実行(1)
        Save実行(2)
        Save実行(3)


        If Err.Number Then Err.Clear()

    End Sub


    '下水道砂防 //////////////////////////////////////////////////////////////////////////////////////////
    Private Sub SaveSuidouSai()

        ' CheckBeforeSave runs first, so any place or combo value it changes is what the later
        ' Save calls read.
        On Error Resume Next

        'Check
        CheckBeforeSave()

        '砂防ダム
        Save工種区分(2)

        '下水道工事場所
        Save工事場所(5)

        '画像
        SaveImageUp()

        '消費税
        Save消費税()

        '経費内訳記載
        Save経費内訳記載()


        '丸め歩掛
        Save丸め()

        '実行
        Save実行(1)


        If Err.Number Then Err.Clear()

    End Sub

    '屋外 //////////////////////////////////////////////////////////////////////////////////////////
    Private Sub SaveOkugai()
        ' Outdoor mode checks the form, then saves categories 2 and 1, general management, tax,
        ' notes, rounding and execution 1.
        On Error Resume Next

        'Check
        CheckBeforeSave()

        'その他
        Save工種区分(2)

        '区分 仮設費率
        Save工種区分(1)

        '一般管理費
        Save一般管理費()

        '消費税
        Save消費税()

        '経費内訳記載
        Save経費内訳記載()


        '丸め歩掛
        Save丸め()


        '実行
        Save実行(1)

        If Err.Number Then Err.Clear()

    End Sub


    '国土 //////////////////////////////////////////////////////////////////////////////////////////
    Private Sub SaveExpOther()

        ' Used for national and most other modes. After the check, the calls run in a fixed
        ' sequence: place settings for arguments 5, 6 and 4, the surcharge and correction items,
        ' the cost items, and finally rounding and execution 1.
        On Error Resume Next

        'Check
        CheckBeforeSave()

        'その他
        Save工種区分(2)

        '工事場所
        Save工事場所(5)

        '海上輸送費
        Save海上輸送()

        '維持補正
        If meExpTemp = GEnumExpCalcMode.eNexco Then
            ' Road-maintenance correction is stored only for eNexco. MakeExpBook likewise reads
            ' Mdl 14 only in that mode.
            Save維持補正()
        End If

        '画像
        SaveImageUp()

        '日当
        '積上
        Save工事場所(6)

        '区分 仮設費率
        Save工種区分(1)

        '工事場所
        '歩掛本表
        Save工事場所(4)

        '砂防工事
        '積上
        Save砂防工事()

        '大都市補正
        '積上
        Save大都市補正()

        '被災地労働
        '積上
        Save被災地労働()

        '市街地特別
        '積上
        Save市街地特別()

        '週休二日
        '積上
        Save週休２日()

        'ICT補正
        SaveHoseiICT()

        '一般管理費
        Save一般管理費()

        '前払金支出
        Save前払金()

        '公共工事履行保証
        Save契約保証()

        '消費税
        Save消費税()

        '経費内訳記載
        Save経費内訳記載()


        '施工時期補正
        Save施工時期補正()

        '機器間接
        Save機器間接費()

        '法定福利費
        Save法定福利費()

        '補正工種
        SaveGridAnything()


        '丸め歩掛
        Save丸め()


        '実行
        Save実行(1)


        If Err.Number Then Err.Clear()

    End Sub



    '単価一覧 //////////////////////////////////////////////////////////////////////////////////////////
    Private Sub SaveUnitPrice()

        ' Saves the same sequence as SaveExpOther without CheckBeforeSave and without the
        ' maintenance, erosion-control, city, disaster-area, special-district, two-day-off, ICT,
        ' equipment-indirect and correction-grid steps.
        On Error Resume Next

        'その他
        Save工種区分(2)

        '工事場所
        Save工事場所(5)

        '海上輸送費
        Save海上輸送()

        '画像
        SaveImageUp()

        '日当
        '積上
        Save工事場所(6)

        '区分 仮設費率
        Save工種区分(1)

        '工事場所
        '歩掛本表
        Save工事場所(4)

        '一般管理費
        Save一般管理費()

        '前払金支出
        Save前払金()

        '公共工事履行保証
        Save契約保証()

        '消費税
        Save消費税()

        '経費内訳記載
        Save経費内訳記載()


        '施工時期補正
        Save施工時期補正()

        '法定福利費
        Save法定福利費()


        '丸め歩掛
        Save丸め()

        '実行
        Save実行(1)


        If Err.Number Then Err.Clear()

    End Sub


    Private Sub Save直接工事費の割合()
        On Error Resume Next

        Dim aryTotal(1) As Decimal, iRow As Integer, iMdl As Integer
        With GridRitu0
            '集計
            For iRow = .Rows.Fixed To .Rows.Count - 1
                Select Case ThatsNullInt(.Item(iRow, "Mdl1"))
                    Case 150 To 152
                        aryTotal(0) += ThatsNullNum(.Item(iRow, "Total1"), 0)
                End Select
                Select Case ThatsNullInt(.Item(iRow, "Mdl2"))
                    Case 160 To 162
                        aryTotal(1) += ThatsNullNum(.Item(iRow, "Total2"), 0)
                End Select
            Next

            '保存
            For iRow = .Rows.Fixed To .Rows.Count - 1
                ' Each GridRitu0 row can add up to two records, keyed by (mode, code, 0, Kind).
                ' Mdl1 codes 150–152 take Total1, and Mdl2 codes 160–162 take Total2; rows with
                ' other codes add nothing.
                iMdl = ThatsNullInt(.Item(iRow, "Mdl1"))
                Select Case iMdl
                    Case 150 To 152
                        gclsDataExp.Add(CInt(meExpTemp), iMdl, 0, ThatsNullInt(.Item(iRow, "Kind")))
                        gclsDataExp.Total = ThatsNullNum(.Item(iRow, "Total1"), 0)
                End Select
                iMdl = ThatsNullInt(.Item(iRow, "Mdl2"))
                Select Case iMdl
                    Case 160 To 162
                        gclsDataExp.Add(CInt(meExpTemp), iMdl, 0, ThatsNullInt(.Item(iRow, "Kind")))
                        gclsDataExp.Total = ThatsNullNum(.Item(iRow, "Total2"), 0)
                End Select
            Next
        End With

        If Err.Number Then Err.Clear()

    End Sub


    ''' <summary>
    ''' Stores the detail value for index 14 with its two names under eMdl_DouroIji. A record is
    ''' added whatever the value is.
    ''' </summary>
    Private Sub Save維持補正()
        On Error Resume Next

        mValue.維持補正.Value = GetExpDetailValue(14)
        gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_DouroIji, -1, -1)
        gclsDataExp.Result = mValue.維持補正.Value
        gclsDataExp.LclStr1 = mValue.維持補正.Name1
        gclsDataExp.LclStr2 = mValue.維持補正.Name2

        If Err.Number Then Err.Clear()

    End Sub

    Private Sub Save海上輸送()
        On Error Resume Next

        '海上輸送費
        mValue.海上輸送.Value = GetExpDetailValue(11)
        ' The sea-transport record is only added when the detail value for index 11 is above -1. A
        ' value of -1 leaves no record, and MakeExpBook then shows nothing for it.
        If mValue.海上輸送.Value > -1 Then
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_Yusou, -1, -1)
            gclsDataExp.Result = mValue.海上輸送.Value
            gclsDataExp.LclStr1 = mValue.海上輸送.Name1
            gclsDataExp.LclStr2 = mValue.海上輸送.Name2
        End If

        If Err.Number Then Err.Clear()

    End Sub

#End Region

End Class
