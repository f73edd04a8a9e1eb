' Fills and formats the form's pickers for the unit-price index: a top-level combo, a second
' combo, and three grids for big, middle and small categories, plus the two-row header of the
' price list grid. Category rows come from a table named Val plus the top code plus _Ind. The
' numeric ID encodes the level, so each reader selects rows by ID arithmetic, and each narrower
' reader takes the ID of a row from the level above. Every routine runs under On Error Resume
' Next, so a failing step is skipped, the rest still runs, and one message box reports the error
' at the end. Columns holding codes and IDs are shown only when gbStaffMode is set.
Option Strict Off
Option Explicit On

Imports EldeBex.define

Imports C1.Win.C1FlexGrid

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "「非公開」部分"
    '/****************************************************************************/
    '/*   構成リソース　                                                     */
    '/****************************************************************************/

    '/****************************************************************************/
    '/*  機能　：  デフォルト設定                                          */
    '/*  返送値：  なし                                                          */
    '/*  備考　：                                                                      */
    '/****************************************************************************/
    Private Sub SetDefault()
        ' A failure in one grid's setup does not stop the others; Err keeps the error for the
        ' report at the end of the routine.
        On Error Resume Next

        With gridBigValIndex
            .Cols.Count = 2
            .Item(0, 0) = "Code"
            .Item(0, 1) = "大分類"
            .Cols(0).TextAlign = TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = TextAlignEnum.LeftCenter

        End With

        With gridMdlValIndex
            .Cols.Count = 2
            .Item(0, 0) = "ID"
            .Item(0, 1) = "中分類"
            .Cols(0).TextAlign = TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = TextAlignEnum.LeftCenter
        End With

        With gridSmlValIndex
            .Cols.Count = 4
            .Item(0, 0) = "ID"
            .Item(0, 1) = "StrtCode"
            .Item(0, 2) = "EndCode"
            .Item(0, 3) = "小分類"
            .Cols(0).TextAlign = TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = TextAlignEnum.LeftCenter
        End With

        ' Only the header cell of the name column gets its own style, centered at the top; the
        ' data rows below keep the left-center alignment set on the column.
        With gridBigValIndex.GetCellRange(0, 1)
            .StyleNew.TextAlign = TextAlignEnum.CenterTop
        End With
        With gridMdlValIndex.GetCellRange(0, 1)
            .StyleNew.TextAlign = TextAlignEnum.CenterTop
        End With
        With gridSmlValIndex.GetCellRange(0, 3)
            .StyleNew.TextAlign = TextAlignEnum.CenterTop
        End With

        ' Code and ID columns are hidden from ordinary users, but their values stay in the grids,
        ' where the category readers below store them.
        gridBigValIndex.Cols(0).Visible = gbStaffMode
        gridMdlValIndex.Cols(0).Visible = gbStaffMode
        gridSmlValIndex.Cols(0).Visible = gbStaffMode
        gridSmlValIndex.Cols(1).Visible = gbStaffMode
        gridSmlValIndex.Cols(2).Visible = gbStaffMode

        gridBigValIndex.Cols(0).Width = 40
        gridMdlValIndex.Cols(0).Width = 40
        gridSmlValIndex.Cols(0).Width = 40
        gridSmlValIndex.Cols(1).Width = 20
        gridSmlValIndex.Cols(2).Width = 20

        ' 見積書面表示欄
        With gridValList
            .BeginUpdate()
            ' Thirteen columns: a narrow marker column, code, name, spec, unit, standard and
            ' actual compound unit price, rate, user code, reference, two search conditions, and a
            ' sort-order column that is hidden below.
            .Cols.Count = 13

            .Cols(0).TextAlign = TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = TextAlignEnum.LeftCenter
            .Cols(4).TextAlign = TextAlignEnum.CenterCenter
            .Cols(5).TextAlign = TextAlignEnum.RightCenter
            .Cols(6).TextAlign = TextAlignEnum.RightCenter
            .Cols(7).TextAlign = TextAlignEnum.RightCenter
            .Cols(8).TextAlign = TextAlignEnum.LeftCenter
            .Cols(9).TextAlign = TextAlignEnum.LeftCenter
            .Cols(10).TextAlign = TextAlignEnum.LeftCenter
            .Cols(11).TextAlign = TextAlignEnum.LeftCenter
            .Cols(12).TextAlign = TextAlignEnum.RightCenter

            'Row0
            .Item(0, 0) = " "
            ' Both fixed rows get text in every column. Equal texts stacked in rows 0 and 1 merge
            ' into one tall header. Columns 5 and 6 share 複合単価 across the top and split into 標準
            ' and 実行 below, and columns 10 and 11 split in the same way into 1 and 2.
            .Item(1, 0) = " "
            .Item(0, 1) = "コード"
            .Item(1, 1) = "コード"
            .Item(0, 2) = "名　　称"
            .Item(1, 2) = "名　　称"
            .Item(0, 3) = "規　　格"
            .Item(1, 3) = "規　　格"
            .Item(0, 4) = "単位"
            .Item(1, 4) = "単位"
            .Item(0, 5) = "複合単価"
            .Item(1, 5) = "標準"
            .Item(0, 6) = "複合単価"
            .Item(1, 6) = "実行"
            .Item(0, 7) = "実行率" & vbCrLf & "( ％ )"
            .Item(1, 7) = "実行率" & vbCrLf & "( ％ )"
            .Item(0, 8) = "ﾕｰｻﾞｰｺｰﾄﾞ"
            .Item(1, 8) = "ﾕｰｻﾞｰｺｰﾄﾞ"
            .Item(0, 9) = "参考文献"
            .Item(1, 9) = "参考文献"
            .Item(0, 10) = "検索条件"
            .Item(1, 10) = "1"
            .Item(0, 11) = "検索条件"
            .Item(1, 11) = "2"
            .Item(0, 12) = "並順"
            .Item(1, 12) = "並順"
            .Cols(1).Visible = gbStaffMode
            .Cols(1).Width = 133
            .Cols(12).Visible = False
            .Cols(12).Width = 0

            .Cols(0).Width = 20

            ' Free merging lets adjacent fixed cells with equal text merge both across and down;
            ' the row and column flags set below switch it on for every header cell.
            .AllowMergingFixed = AllowMergingEnum.Free

            .Rows(0).AllowMerging = True
            .Rows(1).AllowMerging = True

            Dim i As Integer
            For i = 0 To .Cols.Count - 1
                .Cols(i).AllowMerging = True
            Next

            ' Header cells from column 2 rightwards, across all fixed rows, are centered; columns
            ' 0 and 1 keep their left alignment.
            .GetCellRange(0, 2, .Rows.Fixed - 1, .Cols.Count - 1).StyleNew.TextAlign = TextAlignEnum.CenterCenter
            .EndUpdate()
        End With

        mnuEditLineCut.Visible = gbStaffMode
        mnuEditLinePut.Visible = gbStaffMode

        ' A nonzero Err.Number means some statement above failed; only the most recent error's
        ' description is shown.
        If Err.Number Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        End If
    End Sub


    '/****************************************************************************/
    '/*   機能 ：  アイテム最上部インデックスコード                                            */
    '/*   返送値：　なし
    '/*   機能説明
    '/****************************************************************************/
    Private Sub ReadSuperTopIndex()
        Dim sSql As String

        On Error Resume Next

        '常時表示対応
        sSql = "SELECT * FROM Val_Ind_Top ORDER BY [Val_Index];"

        Using tbl As DataTable = gclsDbVal.DataTable(sSql)

            ' A Nothing or empty result adds no items, and the selection step below is then
            ' skipped as well.
            If tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 Then

                For i As Integer = 0 To tbl.Rows.Count - 1
                    ' Each item shows the Index text, passed through ThatsNull, and carries
                    ' Val_Index as its number. If CInt fails on a row, Resume Next skips that Add,
                    ' so the row is left out.
                    cboSuperTopValIndex.Items.Add(New classComboBoxItem(ThatsNull(tbl.Rows(i).Item("Index")), CInt(tbl.Rows(i).Item("Val_Index"))))
                Next
            End If
        End Using
        ' Selects the first entry in Val_Index order; as with any WinForms combo, this raises the
        ' selection-change event when the index actually changes.
        If cboSuperTopValIndex.Items.Count > 0 Then
            cboSuperTopValIndex.SelectedIndex = 0
        End If

        If Err.Number Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        End If
    End Sub

    '/****************************************************************************/
    '/*   機能 ：  アイテム最上部インデックスコード                                            */
    '/*   返送値：　なし
    '/*   機能説明
    '/****************************************************************************/
    Private Sub ReadTopIndex(ByVal nValIndex As Integer)
        Dim nCount As Integer, sSql As String, sWhere As String
        Dim oItem As classComboBoxItem

        On Error Resume Next

        '常時表示対応
        cboTopValIndex.Items.Clear()
        ' A negative nValIndex lists every row; otherwise only matching rows are read, so 2 gives
        ' WHERE Val_Index=2.
        If nValIndex < 0 Then
            sWhere = ""
        Else
            sWhere = "WHERE Val_Index=" & nValIndex
        End If

        ' Parent types other than OYA_HOUJIN read Val_IndD, while OYA_HOUJIN reads Val_Ind; both
        ' supply the Index text and the Code value.
        If geOyaType <> eOyaType.OYA_HOUJIN Then
            '常時表示対応
            sSql = "SELECT * FROM Val_IndD " & sWhere & " ORDER BY [ID];"
        Else
            '常時表示対応
            sSql = "SELECT * FROM Val_Ind " & sWhere & " ORDER BY [ID];"
        End If

        '常時表示対応
        Using tbl As DataTable = gclsDbVal.DataTable(sSql)

            If tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 Then

                For i As Integer = 0 To tbl.Rows.Count - 1
                    ' The item value here is Code, not Val_Index as in the super-top combo.
                    oItem = New classComboBoxItem(ThatsNull(tbl.Rows(i).Item("Index")), CInt(tbl.Rows(i).Item("Code")))
                    cboTopValIndex.Items.Add(oItem)
                    nCount += 1
                Next
            End If
        End Using
        ' The loop's count is replaced by the combo's item count and then capped for the drop-down
        ' height: 50 items give 32 visible lines, and 5 items give 5. With no items, nothing is
        ' selected.
        nCount = cboTopValIndex.Items.Count
        If nCount > 32 Then nCount = 32
        If nCount > 0 Then
            cboTopValIndex.MaxDropDownItems = nCount

            cboTopValIndex.SelectedIndex = 0
        End If

        If Err.Number Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        End If
    End Sub

    '/****************************************************************************/
    '/*   機能 ：  アイテム大分類インデックス                                            */
    '/*   返送値：　なし                                                         */
    '/*   機能説明                                                                     */
    '/****************************************************************************/
    Private Sub ReadBigIndex(ByRef nTopCode As Integer)
        Dim sSql As String
        Dim oG As C1.Win.C1FlexGrid.C1FlexGrid

        On Error Resume Next

        '常時表示対応
        oG = gridBigValIndex
        oG.BeginUpdate()
        ' Setting the count to one row drops the old data and keeps only the header row laid out
        ' in SetDefault.
        oG.Rows.Count = 1

        ' A remainder of 1 after dividing by 10000 marks a big-category row. For example, nTopCode
        ' 3 reads Val3_Ind and keeps IDs such as 10001 and 20001.
        sSql = "SELECT * FROM Val" & nTopCode & "_Ind" & " WHERE [ID] MOD 10000=1 ORDER BY [ID];"

        '常時表示対応
        Using tbl As DataTable = gclsDbVal.DataTable(sSql)

            If tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 Then

                For i As Integer = 0 To tbl.Rows.Count - 1
                    oG.AddItem("")
                    ' Column 0 holds the raw ID, which has the same form ReadMdlIndex uses as
                    ' nBigID; column 1 holds the category name.
                    oG.Item(oG.Rows.Count - 1, 0) = tbl.Rows(i).Item("id")
                    oG.Item(oG.Rows.Count - 1, 1) = ThatsNull(tbl.Rows(i).Item("BigIndex"))
                Next
            End If
        End Using

        ' Only the top code equal to mnUSER makes the grid editable, with the IME on for Japanese
        ' entry; every other top code leaves it read-only.
        If nTopCode = mnUSER Then
            oG.ImeMode = ImeMode.[On]
            oG.AllowEditing = True
        Else
            oG.ImeMode = ImeMode.Off
            oG.AllowEditing = False
        End If
        ' One repaint follows the batch of AddItem calls begun with BeginUpdate.
        oG.EndUpdate()
        oG = Nothing

        If Err.Number Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        End If
    End Sub

    '/****************************************************************************/
    '/*   機能 ：  アイテム中分類インデックス                                            */
    '/*   返送値：　なし                                                         */
    '/*   機能説明                                                                     */
    '/****************************************************************************/
    Private Sub ReadMdlIndex(ByRef nTopCode As Integer, ByRef nBigID As Integer)
        Dim sSql As String
        Dim oG As C1.Win.C1FlexGrid.C1FlexGrid

        On Error Resume Next

        '常時表示対応
        oG = gridMdlValIndex
        oG.BeginUpdate()
        oG.Rows.Count = 1

        ' The database computes the range nBigID through nBigID+9999, and ID MOD 100 = 1 keeps
        ' only middle-category rows. For nBigID 20001 this yields 20001, 20101, 20201 up to 29901,
        ' so the big row itself appears as the first middle entry.
        sSql = "SELECT * FROM Val" & nTopCode & "_Ind" & _
            " WHERE ([ID] BETWEEN " & CStr(nBigID) & " AND " & CStr(nBigID) & " + 10000 - 1) AND ([ID] MOD 100 = 1)" & _
            " ORDER BY [ID];"

        '常時表示対応
        Using tbl As DataTable = gclsDbVal.DataTable(sSql)

            If tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 Then

                For i As Integer = 0 To tbl.Rows.Count - 1
                    oG.AddItem("")
                    oG.Item(oG.Rows.Count - 1, 0) = tbl.Rows(i).Item("id")
                    oG.Item(oG.Rows.Count - 1, 1) = ThatsNull(tbl.Rows(i).Item("MdlIndex"))
                Next
            End If
        End Using

        ' Editing follows the same mnUSER rule as the big-category grid.
        If nTopCode = mnUSER Then
            oG.ImeMode = ImeMode.[On]
            oG.AllowEditing = True
        Else
            oG.ImeMode = ImeMode.Off
            oG.AllowEditing = False
        End If
        oG.EndUpdate()
        oG = Nothing


        If Err.Number Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        End If
    End Sub

    '/****************************************************************************/
    '/*   機能 ：  アイテム小分類インデックス                                            */
    '/*   返送値：　なし                                                         */
    '/*   機能説明                                                                     */
    '/****************************************************************************/
    Private Sub ReadSmlIndex(ByRef nTopCode As Integer, ByRef nMdlID As Integer)
        Dim sSql As String
        Dim oG As C1.Win.C1FlexGrid.C1FlexGrid


        On Error Resume Next

        '常時表示対応
        oG = gridSmlValIndex
        oG.BeginUpdate()
        oG.Rows.Count = 1

        sSql = ""
        sSql = sSql & "SELECT * FROM Val" & nTopCode & "_Ind WHERE "
        ' The range nMdlID to nMdlID+99 has no MOD filter, so it returns every row under that
        ' middle category, including the middle row itself; 20101 gives IDs 20101 through 20200.
        sSql = sSql & "[ID] BETWEEN " & CStr(nMdlID) & " AND " & CStr(nMdlID) & " + 100 - 1 ORDER BY [ID];"

        '常時表示対応
        Using tbl As DataTable = gclsDbVal.DataTable(sSql)

            If tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 Then

                For i As Integer = 0 To tbl.Rows.Count - 1
                    oG.AddItem("")
                    oG.Item(oG.Rows.Count - 1, 0) = tbl.Rows(i).Item("id")
                    ' StrtCode and EndCode are copied as they are, without ThatsNull, so a
                    ' database null goes into the cell unchanged.
                    oG.Item(oG.Rows.Count - 1, 1) = tbl.Rows(i).Item("StrtCode")
                    oG.Item(oG.Rows.Count - 1, 2) = tbl.Rows(i).Item("EndCode")
                    oG.Item(oG.Rows.Count - 1, 3) = ThatsNull(tbl.Rows(i).Item("SmlIndex"))
                Next
            End If
        End Using

        If nTopCode = mnUSER Then
            oG.ImeMode = ImeMode.[On]
            oG.AllowEditing = True
        Else
            oG.ImeMode = ImeMode.Off
            oG.AllowEditing = False
        End If
        oG.EndUpdate()
        oG = Nothing

        If Err.Number Then
            MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        End If
    End Sub
#End Region
End Class
