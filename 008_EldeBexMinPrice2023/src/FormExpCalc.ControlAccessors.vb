' Supports the expense calculation form's grids and rounding controls. GetGridRowTyokusetuK finds
' the common-total row of GridRitu0 for an estimate kind. SetGridKenchikuTotal uses it to round
' that total and to put the remainder into the Result1 = 1 row of the same kind. SetColImage draws
' check images in a grid's Opt column, and DispInitOtherTotalPrice builds GridOther from the
' Exp_Marume table and the gclsDataExp record search. Paired accessors map each rounding combo or
' check box to index 0 or 1 and back. The combo handlers enable ButtonRenewal only on a real index
' change and load tool-tip text on focus. The grid routines and handlers run under On Error Resume
' Next and clear Err before returning.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form
#Region " 宣言 "

#Region " 定数宣言 "

#End Region

#Region " 変数宣言 "

    '各種イベントからindexが呼ばれる場違い（SelectedIndexChange）への対応用

#Region " イベント毎退避変数 "

    'コンボ同士のイベントリンク用

#End Region

#End Region


#Region " アクセサデバイス宣言 "

#End Region
#End Region

#Region " 非イベントメソッド（その他非プライベートメソッド） "

    ''' <summary>
    ''' 建築・ 補正パネル等の  当初・  変更が１：Result１＝９９の時の定型作業
    ''' </summary>
    ''' <param name="nMit">
    ''' 見積種別　　0=見積時  1=変更見積時
    ''' </param>
    ''' <returns> 行番号(見つからない時はマイナス値)
    ''' </returns>
    ''' <remarks></remarks>
    Private Function GetGridRowTyokusetuK(ByVal nMit As Integer) As Integer
        ' Scans the body rows of GridRitu0 from the top and returns the first row whose Kind
        ' equals nMit and whose Result1 is 99. SetGridKenchikuTotal calls it for kinds 0 to 3 to
        ' find each kind's common-total row.
        Dim rowIndex As Integer                           '行番号

        'エラーは無視する
        On Error Resume Next

        ' Starts at -1 so that a scan with no matching row returns a negative value.
        rowIndex = -1
        With GridRitu0
            ' The loop starts at Rows.Fixed so header rows are skipped. Exit For stops at the
            ' first match, so a later duplicate row with the same Kind and 99 is never returned.
            For i As Integer = .Rows.Fixed To .Rows.Count - 1
                If ThatsNullInt(.Item(i, "Kind")) = nMit Then

                    If ThatsNullInt(.Item(i, "Result1")) = 99 Then
                        rowIndex = i
                        Exit For
                    End If
                End If
            Next
        End With

        ' Resume Next lets the loop keep going after a failed cell read. Any error raised during
        ' the scan forces the result to -1, even if rowIndex had been set.
        If Err.Number <> 0 Then
            '未入力の時にエラーとなる為、エラーならマイナス値にする
            rowIndex = -1
            Err.Clear()
        End If
        GetGridRowTyokusetuK = rowIndex

    End Function

    ''' <summary>
    ''' 建設業特化・建築７業務　共通最下行の値を設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetGridKenchikuTotal()

        ' Works in three passes over GridRitu0. First, each kind's Result1 = 99 total is rounded
        ' and written back. Second, per kind, it sums Total1 of every row whose Result1 is not 1,
        ' 98 or 99. Third, each Result1 = 1 row gets its kind's rounded total minus that sum.
        ' Example: a kind 0 total rounded to 1,000,000 with other rows of 300,000 and 200,000
        ' gives the Result1 = 1 row 500,000.
        Dim i As Integer
        Dim nLen As Integer                   '金額の桁数
        Dim nKind As Integer
        Dim nRow As Integer
        ' decKei and decNum have four elements each (0 to 3) and are indexed by the row's Kind
        ' value.
        Dim decKei(3) As Decimal
        Dim decNum(3) As Decimal              '一般的な数値
        Dim nResult1 As Decimal

        'エラーは無視する
        On Error Resume Next

        With GridRitu0
            ' The rounding position is the length of the formatted combo text minus one. If
            ' FormatToString returns four characters, nLen is 3 and RoundExpPrice receives -3.
            nLen = Len(FormatToString(ComboTyokuRoundPos0.Text)) - 1      '末尾までカウント用
            ' SelectedIndex is -1 when nothing is selected, which is why the next step clamps it
            ' to 0.
            nKind = ComboTyokuRoundKind0.SelectedIndex

            '新規・当初・変更・今回出力分　共通合計を合計（直接工事費）
            If nKind < 0 Then nKind = 0

            For i = 0 To 3
                ' Only a positive row number is processed, so a kind with no common-total row
                ' keeps decKei at 0.
                nRow = GetGridRowTyokusetuK(i)
                If nRow > 0 Then
                    nLen = Len(FormatToString(ComboTyokuRoundPos0.Text)) - 1
                    '最下行の共通値は切り上げ、切り捨ては入力しない
                    decKei(i) = ThatsNullNum(GetGridCellUserData(GridRitu0, nRow, .Cols("Total1").Index), 0)
                    ' The raw amount comes from the cell's UserData and only the displayed cell
                    ' value is overwritten. A second run therefore rounds from the stored amount
                    ' again, not from the already rounded figure.
                    decKei(i) = RoundExpPrice(decKei(i), -nLen, nKind)
                    .Item(nRow, .Cols("Total1").Index) = decKei(i)
                End If
            Next

            Array.Clear(decNum, 0, decNum.Length)    '初期化

            '建築・補正・建設事業課が入力する値
            For i = .Rows.Fixed To .Rows.Count - 1
                ' Result1 sorts the rows. A 1 marks the row that takes the remainder, 99 and 98
                ' are excluded from the sum, and every other value is added to its kind's
                ' subtotal.
                Select Case ThatsNullNum(.Item(i, "Result1"), 0)
                    Case 1  '一般的な入力（特に意味は無いが）
                    Case 99, 98
                    Case Else
                        '第２項が切り上げ計算される
                        nKind = ThatsNullInt(.Item(i, "Kind"))
                        ' Kind is used directly as the array index. A Kind outside 0 to 3 raises
                        ' an error that Resume Next skips, so that row's amount is left out of
                        ' every subtotal.
                        decNum(nKind) = decNum(nKind) + ThatsNullNum(.Item(i, "Total1"), 0)
                End Select

            Next i

            '測量試験等の業務入力値
            For i = .Rows.Fixed To .Rows.Count - 1
                ' This pass must come after both passes above, because it needs the rounded totals
                ' and the complete subtotals.
                nResult1 = ThatsNullNum(.Item(i, "Result1"), 0)
                If nResult1 = 1 Then
                    '測量試験等の業務入力値の時の計算,共通合計ー入力された業務の合計
                    nKind = ThatsNullInt(.Item(i, "Kind"))
                    ' A kind with no common-total row has decKei 0, so its Result1 = 1 row gets
                    ' the negative of the subtotal.
                    .Item(i, "Total1") = decKei(nKind) - decNum(nKind)
                End If
            Next i

        End With

        ' Errors are cleared so they do not reach the caller through Err.
        If Err.Number <> 0 Then
            '何かある場合エラーとなる為、エラーは空振り
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Sets the Opt column image of each body row from its Value cell. Nothing happens if the grid
    ''' has no Opt column. BeginUpdate and EndUpdate wrap the work so the grid repaints once.
    ''' </summary>
    Private Sub SetColImage(ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim nOn As Integer
        Dim nOff As Integer
        Dim rowIndex As Integer

        'エラーは無視する
        On Error Resume Next

        With grid
            If .Cols.Item("Opt") IsNot Nothing Then

                .BeginUpdate()

                ' An enabled grid uses images 0 (off) and 1 (on), and a disabled grid uses 2 (off)
                ' and 3 (on).
                If .Enabled Then
                    nOn = 1 : nOff = 0
                Else
                    nOn = 3 : nOff = 2
                End If

                'ヘッダー行（集計行）は未チェック,未チェックを表示
                If .Rows.Count - 1 >= .Rows.Fixed Then
                    .SetCellImage(.Rows.Fixed, .Cols.Item("Opt").Index, ImageList16.Images.Item(nOff))
                End If

                'その他の行は以下の項目の時
                For rowIndex = .Rows.Fixed To .Rows.Count - 1
                    ' Only a Value of exactly 1 counts as checked. A blank cell or any other
                    ' number shows the off image.
                    If ThatsNullInt(.Item(rowIndex, "Value")) = 1 Then
                        'チェックされている行はチェックOn
                        .SetCellImage(rowIndex, .Cols.Item("Opt").Index, ImageList16.Images.Item(nOn))
                    Else
                        ' An unchecked row whose Opt text is ControlDark always gets image 2,
                        ' whether or not the grid is enabled.
                        If GetGridCellForeColor(grid, rowIndex, .Cols.Item("Opt").Index) = System.Drawing.SystemColors.ControlDark Then
                            'グレー文字は、チェック無でも「Off2」を使う
                            .SetCellImage(rowIndex, .Cols.Item("Opt").Index, ImageList16.Images.Item(2))
                        Else
                            '未チェックはチェックOff
                            .SetCellImage(rowIndex, .Cols.Item("Opt").Index, ImageList16.Images.Item(nOff))
                        End If
                    End If
                Next
                ' Resume Next makes sure EndUpdate is reached even if a cell update above failed,
                ' so redraw is not left suspended.
                .EndUpdate()
            End If
        End With

        If Err.Number <> 0 Then Err.Clear()

    End Sub


    ''' <summary>
    '''  その他行の表示名称をセット・2013/11/26.現在使われていない
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DispInitOtherTotalPrice()
        ' Builds GridOther as a nine-row, two-column reference grid: a merged header, eight
        ' labelled amount rows starting at zero, and every row but the header hidden. Exp_Marume
        ' rows with Mdl 80 to 83 that pass the LclStr4 filter make their mapped rows visible
        ' again. The gclsDataExp search then fills column 1 with amounts.
        Dim rowIndex As Integer
        Dim nMdl As Integer

        Dim sSql As String
        Dim rcSet As DataTable
        Dim nCols As Integer
        Dim i As Integer
        Dim sStr() As String
        Dim sChk() As String
        Dim bFlg As Boolean

        On Error Resume Next

        With GridOther
            ' Row 0 is the only fixed row, and rows 1 to 8 line up with the row indices used by
            ' the two mapping sections below.
            .Rows.Count = 9
            .Cols.Count = 2
            .Rows.Fixed = 1
            .Cols.Fixed = 0
            .Enabled = True                 '使用可

            '行の高さを全体に大きくする１．１倍
            Call SetGridAllRowHeight(.Rows, CInt((.Rows.Item(0).HeightDisplay * 1.1)))
            '最上行の高さを１．２倍にする
            .Rows(0).Height = CInt((.Rows(0).HeightDisplay * 1.2))

            ' Both header cells hold the same text, so the free fixed-row merging set below joins
            ' them into one cell.
            .Item(0, 0) = "(参考)自動集計経費補正額"
            .Item(0, 1) = "(参考)自動集計経費補正額"
            .Item(1, 0) = gLpWord(7) '直接工事費
            .Item(2, 0) = gLpWord(8)    '共通仮設費（率計上）
            .Item(3, 0) = gLpWord(9)   '共通仮設費（積上）
            .Item(4, 0) = gLpWord(10)     '現場管理費
            .Item(5, 0) = gLpWord(11)      '一般管理費等
            .Item(6, 0) = gLpWord(12)      '業務原価総額
            .Item(7, 0) = gLpWord(13)       '上記に係る消費税計上額（Ⅰ型・Ⅱ型）
            .Item(8, 0) = gLpWord(14)      '契約補正額

            ' Every amount starts at 0. A row the record search never reaches keeps showing 0.
            .Item(1, 1) = 0
            .Item(2, 1) = 0
            .Item(3, 1) = 0
            .Item(4, 1) = 0
            .Item(5, 1) = 0
            .Item(6, 1) = 0
            .Item(7, 1) = 0
            .Item(8, 1) = 0

            Call SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter)
            .Cols.Item(0).Width = 86
            .Cols.Item(1).Width = 1       'それ以外は印刷されないので極小にする

            'ヘッダー部分はマージ
            .AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Free
            .Rows.Item(0).AllowMerging = True
        End With

        '行非表示
        Call SetGridAllRowVisible(GridOther.Rows, False)
        GridOther.Rows.Item(0).Visible = True

        ' Results are ordered by Mdl and then Sml.
        sSql = "SELECT * FROM Exp_Marume WHERE ([Mdl] BetWeen 80 And 83) ORDER BY [Mdl], [Sml];"

        rcSet = gclsDbExp.DataTable(sSql)

        If rcSet IsNot Nothing Then
            If rcSet.Rows.Count > 0 Then
                For nCols = 0 To rcSet.Rows.Count - 1
                    bFlg = True

                    ' LclStr4 holds comma-separated KEY:value tokens checked against meExpTemp.
                    ' With meExpTemp 3, NOT:3 hides the entry and ONLY:5 hides it too. An entry is
                    ' shown only when every token passes.
                    If Len(ThatsNull(rcSet.Rows(nCols).Item("LclStr4"))) > 0 Then
                        sStr = Split(ThatsNull(rcSet.Rows(nCols).Item("LclStr4")), ",")

                        For i = 0 To UBound(sStr)
                            If Len(sStr(i)) > 0 Then
                                sChk = Split(sStr(i), ":")
                                ' ReDim Preserve makes sure sChk(1) exists even when a token has
                                ' no colon, so reading it does not go out of range.
                                ReDim Preserve sChk(1)

                                ' UCase makes the keys case-insensitive, and any key other than
                                ' NOT or ONLY is ignored.
                                Select Case UCase(sChk(0))
                                    Case "NOT"
                                        If meExpTemp = ThatsNullNum(sChk(1), 0) Then bFlg = False
                                    Case "ONLY"
                                        If meExpTemp <> ThatsNullNum(sChk(1), 0) Then bFlg = False
                                End Select
                            End If
                        Next i
                    End If

                    If bFlg = True Then
                        ' rowIndex goes back to -1 for each record, so a Mdl/Sml pair with no
                        ' mapping, including every Mdl 83 record, makes no row visible.
                        rowIndex = -1
                        nMdl = ThatsNullInt(rcSet.Rows(nCols).Item("Mdl"))
                        '対象の行のみ見積時より表示
                        Select Case nMdl
                            Case 80 '人件費等
                                ' Several Mdl/Sml pairs point to the same row, for example row 3
                                ' from 80/5, 81/3 and 82/2. A row becomes visible if any passing
                                ' record maps to it.
                                Select Case ThatsNullInt(rcSet.Rows(nCols).Item("Sml"))
                                    Case 1  '補正なし金額
                                        rowIndex = 2
                                    Case 2  '補正後金額
                                        rowIndex = 1
                                    Case 5  '純工事費
                                        rowIndex = 3
                                    Case 7  '共通仮設費
                                        rowIndex = 4
                                    Case 8  '現場管理費
                                        rowIndex = 5
                                    Case 9  '一般管理費
                                        rowIndex = 7
                                    Case 10 '調査・企画等原価
                                        rowIndex = 8
                                    Case 11 '一般管理費率
                                        rowIndex = 6
                                End Select
                            Case 81 '業務原価総額
                                Select Case ThatsNullInt(rcSet.Rows(nCols).Item("Sml"))
                                    Case 1  '補正なし金額
                                        rowIndex = 2
                                    Case 3  '純工事費
                                        rowIndex = 3
                                    Case 4  '共通仮設費
                                        rowIndex = 4
                                    Case 5  '現場管理費
                                        rowIndex = 5
                                    Case 6  '一般管理費
                                        rowIndex = 6
                                    Case 7  '消費税相当額
                                        rowIndex = 7
                                    Case 8  '契約補正額
                                        rowIndex = 8
                                End Select
                            Case 82 '調査・企画等
                                Select Case ThatsNullInt(rcSet.Rows(nCols).Item("Sml"))
                                    Case 2  '補正なし金額
                                        rowIndex = 3
                                    Case 3  '業務原価
                                        rowIndex = 4
                                    Case 4  '一般管理費
                                        rowIndex = 6
                                    Case 5  '消費税相当額
                                        rowIndex = 7
                                End Select
                        End Select

                        If rowIndex > -1 Then GridOther.Rows.Item(rowIndex).Visible = True

                    End If
                Next nCols
            End If
        End If

        'gDbTypeがOLEDBだった名残がある為、引数にインデックス（整数）を使っているが、gnCboItem[0]だけしか使われていない。
        gclsDataExp.FindFirst(-1, -999999, -999999, gnCboItem(0) - 1, 0)
        Do Until gclsDataExp.NoMatch
            If gclsDataExp.Mdl >= 80 And gclsDataExp.Mdl <= 83 Then
                ' Most pairs overwrite their cell, so the last matching record wins. Mdl 83 with
                ' Sml 0 or Sml 1 is added to row 3 instead, so both records add up there.
                If gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 2 Then
                    '人件費等・補正なし金額
                    GridOther.Item(1, 1) = TenChaun(gclsDataExp.Result)
                ElseIf gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 1 Then
                    '人件費等・補正後金額
                    GridOther.Item(2, 1) = TenChaun(gclsDataExp.Result)
                ElseIf gclsDataExp.Mdl = 83 And gclsDataExp.Sml = 0 Then
                    '契約補正額
                    GridOther.Item(3, 1) = TenChaun(ThatsNullNum(GridOther.Item(3, 1), 0) + ThatsNullNum(gclsDataExp.Result, 0))
                ElseIf gclsDataExp.Mdl = 83 And gclsDataExp.Sml = 1 Then
                    '契約補正額
                    GridOther.Item(3, 1) = TenChaun(ThatsNullNum(GridOther.Item(3, 1), 0) + ThatsNullNum(gclsDataExp.Result, 0))
                ElseIf gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 7 Then
                    '人件費等･7共通仮設費
                    GridOther.Item(4, 1) = TenChaun(gclsDataExp.Result)
                ElseIf gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 8 Then
                    '人件費等・8現場管理費
                    GridOther.Item(5, 1) = TenChaun(gclsDataExp.Result)
                ElseIf gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 9 Then
                    '人件費等・9一般管理費
                    GridOther.Item(7, 1) = TenChaun(gclsDataExp.Result)
                ElseIf gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 10 Then
                    '人件費等・10調査・企画等原価
                    GridOther.Item(8, 1) = TenChaun(gclsDataExp.Result)
                ElseIf gclsDataExp.Mdl = 80 And gclsDataExp.Sml = 11 Then
                    '人件費等・11一般管理費等率
                    GridOther.Item(6, 1) = TenChaun(gclsDataExp.Result)
                End If
            End If
            '下記の条件に一致するデータを次のレコードより検索（インデックスは不使用とする）
            gclsDataExp.FindNext(-1, -999999, -999999, gnCboItem(0) - 1)
        Loop

        ' Errors from the grid setup, the query or the search are cleared here.
        If Err.Number <> 0 Then Err.Clear()

    End Sub

#End Region

#Region " 非イベントメソッド（コントロール値取得・設定,国土交通省有料版設定） "

    ''' <summary>
    ''' Returns 0 only when obj is ComboTotalRoundPos0. Any other object returns 1, including a
    ''' control outside this pair. No error handling is set up here, so calling Equals on Nothing
    ''' throws.
    ''' </summary>
    Private Function GetComboTotalRoundPosIndex(ByVal obj As Object) As Integer

        If obj.Equals(ComboTotalRoundPos0) Then
            GetComboTotalRoundPosIndex = 0
        Else
            GetComboTotalRoundPosIndex = 1
        End If

    End Function

    ''' <summary>
    ''' The inverse mapping: 0 gives ComboTotalRoundPos0, and any other value, negatives included,
    ''' gives ComboTotalRoundPos1. The pairs below follow the same 0-or-else-1 rule for their own
    ''' controls.
    ''' </summary>
    Private Function GetComboTotalRoundPosObject(ByVal Index As Integer) As ComboBox

        Select Case Index
            Case 0
                GetComboTotalRoundPosObject = ComboTotalRoundPos0
            Case Else
                GetComboTotalRoundPosObject = ComboTotalRoundPos1
        End Select

    End Function

    ''' <summary>
    ''' SetGridKenchikuTotal reads ComboTyokuRoundPos0 directly rather than through this accessor.
    ''' </summary>
    Private Function GetComboTyokuRoundPosIndex(ByVal obj As Object) As Integer

        If obj.Equals(ComboTyokuRoundPos0) Then
            GetComboTyokuRoundPosIndex = 0
        Else
            GetComboTyokuRoundPosIndex = 1
        End If

    End Function

    Private Function GetComboTyokuRoundPosObject(ByVal Index As Integer) As ComboBox

        Select Case Index
            Case 0
                GetComboTyokuRoundPosObject = ComboTyokuRoundPos0
            Case Else
                GetComboTyokuRoundPosObject = ComboTyokuRoundPos1
        End Select

    End Function

    Private Function GetComboKyotuRoundPosIndex(ByVal obj As Object) As Integer

        If obj.Equals(ComboKyotuRoundPos0) Then
            GetComboKyotuRoundPosIndex = 0
        Else
            GetComboKyotuRoundPosIndex = 1
        End If

    End Function

    Private Function GetComboKyotuRoundPosObject(ByVal Index As Integer) As ComboBox

        Select Case Index
            Case 0
                GetComboKyotuRoundPosObject = ComboKyotuRoundPos0
            Case Else
                GetComboKyotuRoundPosObject = ComboKyotuRoundPos1
        End Select

    End Function

    Private Function GetComboGenbaRoundPosIndex(ByVal obj As Object) As Integer

        If obj.Equals(ComboGenbaRoundPos0) Then
            GetComboGenbaRoundPosIndex = 0
        Else
            GetComboGenbaRoundPosIndex = 1
        End If

    End Function

    Private Function GetComboGenbaRoundPosObject(ByVal Index As Integer) As ComboBox

        Select Case Index
            Case 0
                GetComboGenbaRoundPosObject = ComboGenbaRoundPos0
            Case Else
                GetComboGenbaRoundPosObject = ComboGenbaRoundPos1
        End Select

    End Function

    Private Function GetComboIppanRoundPosIndex(ByVal obj As Object) As Integer

        If obj.Equals(ComboIppanRoundPos0) Then
            GetComboIppanRoundPosIndex = 0
        Else
            GetComboIppanRoundPosIndex = 1
        End If

    End Function

    Private Function GetComboIppanRoundPosObject(ByVal Index As Integer) As ComboBox

        Select Case Index
            Case 0
                GetComboIppanRoundPosObject = ComboIppanRoundPos0
            Case Else
                GetComboIppanRoundPosObject = ComboIppanRoundPos1
        End Select

    End Function

    Private Function GetComboTotalRoundKindIndex(ByVal obj As Object) As Integer

        If obj.Equals(ComboTotalRoundKind0) Then
            GetComboTotalRoundKindIndex = 0
        Else
            GetComboTotalRoundKindIndex = 1
        End If

    End Function

    Private Function GetComboTotalRoundKindObject(ByVal Index As Integer) As ComboBox

        Select Case Index
            Case 0
                GetComboTotalRoundKindObject = ComboTotalRoundKind0
            Case Else
                GetComboTotalRoundKindObject = ComboTotalRoundKind1
        End Select

    End Function

    ''' <summary>
    ''' SetGridKenchikuTotal reads the SelectedIndex of ComboTyokuRoundKind0 directly as the
    ''' rounding kind.
    ''' </summary>
    Private Function GetComboTyokuRoundKindIndex(ByVal obj As Object) As Integer

        If obj.Equals(ComboTyokuRoundKind0) Then
            GetComboTyokuRoundKindIndex = 0
        Else
            GetComboTyokuRoundKindIndex = 1
        End If

    End Function

    Private Function GetComboTyokuRoundKindObject(ByVal Index As Integer) As ComboBox

        Select Case Index
            Case 0
                GetComboTyokuRoundKindObject = ComboTyokuRoundKind0
            Case Else
                GetComboTyokuRoundKindObject = ComboTyokuRoundKind1
        End Select

    End Function

    Private Function GetComboKyotuRoundKindIndex(ByVal obj As Object) As Integer

        If obj.Equals(ComboKyotuRoundKind0) Then
            GetComboKyotuRoundKindIndex = 0
        Else
            GetComboKyotuRoundKindIndex = 1
        End If

    End Function

    Private Function GetComboKyotuRoundKindObject(ByVal Index As Integer) As ComboBox

        Select Case Index
            Case 0
                GetComboKyotuRoundKindObject = ComboKyotuRoundKind0
            Case Else
                GetComboKyotuRoundKindObject = ComboKyotuRoundKind1
        End Select

    End Function

    Private Function GetComboGenbaRoundKindIndex(ByVal obj As Object) As Integer

        If obj.Equals(ComboGenbaRoundKind0) Then
            GetComboGenbaRoundKindIndex = 0
        Else
            GetComboGenbaRoundKindIndex = 1
        End If

    End Function

    Private Function GetComboGenbaRoundKindObject(ByVal Index As Integer) As ComboBox

        Select Case Index
            Case 0
                GetComboGenbaRoundKindObject = ComboGenbaRoundKind0
            Case Else
                GetComboGenbaRoundKindObject = ComboGenbaRoundKind1
        End Select

    End Function

    Private Function GetComboIppanRoundKindIndex(ByVal obj As Object) As Integer

        If obj.Equals(ComboIppanRoundKind0) Then
            GetComboIppanRoundKindIndex = 0
        Else
            GetComboIppanRoundKindIndex = 1
        End If

    End Function

    Private Function GetComboIppanRoundKindObject(ByVal Index As Integer) As ComboBox

        Select Case Index
            Case 0
                GetComboIppanRoundKindObject = ComboIppanRoundKind0
            Case Else
                GetComboIppanRoundKindObject = ComboIppanRoundKind1
        End Select

    End Function

    ''' <summary>
    ''' Same 0-or-1 rule, applied to the rounding check boxes.
    ''' </summary>
    Private Function GetCheckTotalRoundAddIndex(ByVal obj As Object) As Integer

        If obj.Equals(CheckTotalRoundAdd0) Then
            GetCheckTotalRoundAddIndex = 0
        Else
            GetCheckTotalRoundAddIndex = 1
        End If

    End Function

    Private Function GetCheckTotalRoundAddObject(ByVal Index As Integer) As CheckBox

        Select Case Index
            Case 0
                GetCheckTotalRoundAddObject = CheckTotalRoundAdd0
            Case Else
                GetCheckTotalRoundAddObject = CheckTotalRoundAdd1
        End Select

    End Function

#End Region

#Region " イベントメソッド "

#Region " Fld(県, 政令市） "

    '----------Combo----------

#Region " 共通項目 "

    ''' <summary>
    ''' The saved index field screens out repeated SelectedIndexChanged calls for an unchanged
    ''' index. Only a real change enables ButtonRenewal and records the new index.
    ''' </summary>
    Private Sub ComboDouroIji_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDouroIji.SelectedIndexChanged

        On Error Resume Next

        If mnComboDouroIjiIndex <> ComboDouroIji.SelectedIndex Then
            ButtonRenewal.Enabled = True
            mnComboDouroIjiIndex = ComboDouroIji.SelectedIndex
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub ComboDouroIji_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDouroIji.Enter

        On Error Resume Next

        ' meExpTemp is joined into the SQL text as the Big key. If the lookup raises an error,
        ' Resume Next skips the assignment and the tool-tip keeps its previous text.
        TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = 14 And [Sml] = -1;")

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Same change detection as ComboDouroIji, using mnComboHisaiTikuIndex.
    ''' </summary>
    Private Sub ComboHisaiTiku_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboHisaiTiku.SelectedIndexChanged

        On Error Resume Next

        If mnComboHisaiTikuIndex <> ComboHisaiTiku.SelectedIndex Then
            ButtonRenewal.Enabled = True
            mnComboHisaiTikuIndex = ComboHisaiTiku.SelectedIndex
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub ComboHisaiTiku_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboHisaiTiku.Enter

        On Error Resume Next

        ' Same tool-tip lookup, using Mdl 33.
        TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = 33 And [Sml] = -1;")

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Same change detection, using mnComboHoseiHolidayIndex.
    ''' </summary>
    Private Sub ComboHoseiHoliday_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboHoseiHoliday.SelectedIndexChanged

        On Error Resume Next

        If mnComboHoseiHolidayIndex <> ComboHoseiHoliday.SelectedIndex Then
            ButtonRenewal.Enabled = True
            mnComboHoseiHolidayIndex = ComboHoseiHoliday.SelectedIndex
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Sub ComboHoseiHoliday_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboHoseiHoliday.Enter

        ' The Tag of ComboHoseiHolidayType picks the Mdl key. A Tag of "1" uses 1101, and any
        ' other Tag, blank included, uses 46.
        On Error Resume Next

        '補正率休日等設定
        If ThatsNull(ComboHoseiHolidayType.Tag) = "1" Then
            '測量試験の場合
            TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = 1101 And [Sml] = -1;")
        Else
            '設計業務の場合
            TextToolTip.Text = gclsDbExp.ExecuteScalarString("SELECT [経費ToolTip] FROM Expenses WHERE [Big] = " & meExpTemp & " And [Mdl] = 46 And [Sml] = -1;")
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

#End Region

#Region " その他項目 "

#End Region
#End Region

#End Region
End Class
