' Manages the user-defined three-level index (big, middle and small items) shown in three
' side-by-side C1FlexGrid grids. LayoutUserData sizes the grids and their rows of five buttons,
' and shows the buttons and column 12 of gridValList only when the combo's selected item data
' equals mnUSER. The Add handler takes the selected row's ID and derives a free ID from it. It
' then moves that row's link values onto the new record and inserts the record into Val160_Ind
' with a code range from GetNewUserCodeRange, writing the links back if the insert fails.
' Afterwards it refreshes the grids through existing selection handlers while keeping each grid's
' current and top rows; every procedure runs under On Error Resume Next and clears Err at its
' normal end.
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recomputes the bounds of the three grids and their buttons; all three grids share one top,
    ''' width and height, so the button rows beneath them line up.
    ''' </summary>
    Private Sub LayoutUserData()
        On Error Resume Next

        ' Grids start 3 pixels below the combo, and the client width minus 12 (a 3-pixel margin on
        ' each side plus two gaps) is split three ways; for example, a client width of 912 gives
        ' grids at 3, 306 and 609, each 300 wide.
        Dim xTop As Integer = cboTopValIndex.Top + cboTopValIndex.Height + 3
        Dim xWidth As Integer = (Me.ClientRectangle.Width - 12) / 3
        Dim xHeight As Integer = lblBorder.Top - xTop
        '大項目の項目削減ボタンが非表示の場合　とりあえずHeight計算用に非表示ボタンの高さの分縮める(後で表示非表示に伴い再設定)
        Dim lCurrentVal = 0
        ' With no selection (-1) the item data counts as 0, so layout follows the non-user mode
        ' unless mnUSER itself is 0.
        If cboTopValIndex.SelectedIndex = -1 Then
            lCurrentVal = 0
        Else
            lCurrentVal = CType(cboTopValIndex.Items(cboTopValIndex.SelectedIndex), classComboBoxItem).ItemData
        End If
        If lCurrentVal = mnUSER Then
            xHeight = xHeight - cmdIndexAdd1.Height
        End If
        ' Each grid is placed 3 pixels right of the previous one, using the bounds just set on it.
        gridBigValIndex.SetBounds(3, xTop, xWidth, xHeight)
        gridMdlValIndex.SetBounds(gridBigValIndex.Left + gridBigValIndex.Width + 3, xTop, xWidth, xHeight)
        gridSmlValIndex.SetBounds(gridMdlValIndex.Left + gridMdlValIndex.Width + 3, xTop, xWidth, xHeight)

        ' Add and Edit each get a third of the grid width left after the two arrow buttons, and
        ' Delete takes the remainder so the five buttons span the grid exactly; for example, width
        ' 300 with 30-pixel arrows gives 80, 80, 80, 30 and 30.
        Dim xBtnWidth As Integer = (gridBigValIndex.Width - cmdIndexUpper1.Width - cmdIndexLower1.Width) / 3

        '大項目操作用ボタン()
        cmdIndexAdd1.SetBounds(gridBigValIndex.Left, gridBigValIndex.Top + gridBigValIndex.Height, xBtnWidth, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        ' Each button follows the previous one at the Add button's top, directly under the grid;
        ' only position and width are set, so heights keep their designer values, which is why one
        ' button height was subtracted from the grids in user mode.
        cmdIndexEdit1.SetBounds(cmdIndexAdd1.Left + cmdIndexAdd1.Width, cmdIndexAdd1.Top, cmdIndexAdd1.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        cmdIndexDelete1.SetBounds(cmdIndexEdit1.Left + cmdIndexEdit1.Width, cmdIndexAdd1.Top, gridBigValIndex.Width - cmdIndexAdd1.Width - cmdIndexEdit1.Width - cmdIndexUpper1.Width - cmdIndexLower1.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        ' The arrow buttons keep their own size and are only moved to follow Delete.
        cmdIndexUpper1.SetBounds(cmdIndexDelete1.Left + cmdIndexDelete1.Width, cmdIndexAdd1.Top, 0, 0, BoundsSpecified.Location)
        cmdIndexLower1.SetBounds(cmdIndexUpper1.Left + cmdIndexUpper1.Width, cmdIndexAdd1.Top, 0, 0, BoundsSpecified.Location)

        '中項目操作用ボタン
        cmdIndexAdd2.SetBounds(gridMdlValIndex.Left, gridMdlValIndex.Top + gridMdlValIndex.Height, xBtnWidth, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        cmdIndexEdit2.SetBounds(cmdIndexAdd2.Left + cmdIndexAdd2.Width, cmdIndexAdd2.Top, cmdIndexAdd2.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        ' The middle and small Delete widths use the big grid's width, which matches because all
        ' three grids were given the same width.
        cmdIndexDelete2.SetBounds(cmdIndexEdit2.Left + cmdIndexEdit2.Width, cmdIndexAdd2.Top, gridBigValIndex.Width - cmdIndexAdd2.Width - cmdIndexEdit2.Width - cmdIndexUpper2.Width - cmdIndexLower2.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        cmdIndexUpper2.SetBounds(cmdIndexDelete2.Left + cmdIndexDelete2.Width, cmdIndexAdd2.Top, 0, 0, BoundsSpecified.Location)
        cmdIndexLower2.SetBounds(cmdIndexUpper2.Left + cmdIndexUpper2.Width, cmdIndexAdd2.Top, 0, 0, BoundsSpecified.Location)

        '小項目操作用ボタン
        cmdIndexAdd3.SetBounds(gridSmlValIndex.Left, gridSmlValIndex.Top + gridSmlValIndex.Height, xBtnWidth, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        cmdIndexEdit3.SetBounds(cmdIndexAdd3.Left + cmdIndexAdd3.Width, cmdIndexAdd3.Top, cmdIndexAdd3.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        cmdIndexDelete3.SetBounds(cmdIndexEdit3.Left + cmdIndexEdit3.Width, cmdIndexAdd3.Top, gridBigValIndex.Width - cmdIndexAdd3.Width - cmdIndexEdit3.Width - cmdIndexUpper3.Width - cmdIndexLower3.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        cmdIndexUpper3.SetBounds(cmdIndexDelete3.Left + cmdIndexDelete3.Width, cmdIndexAdd3.Top, 0, 0, BoundsSpecified.Location)
        cmdIndexLower3.SetBounds(cmdIndexUpper3.Left + cmdIndexUpper3.Width, cmdIndexAdd3.Top, 0, 0, BoundsSpecified.Location)

        ' All fifteen buttons show only in user mode; otherwise the grids were not shortened and
        ' extend into the space the buttons would occupy.
        cmdIndexAdd1.Visible = lCurrentVal = mnUSER
        cmdIndexEdit1.Visible = lCurrentVal = mnUSER
        cmdIndexDelete1.Visible = lCurrentVal = mnUSER
        cmdIndexUpper1.Visible = lCurrentVal = mnUSER
        cmdIndexLower1.Visible = lCurrentVal = mnUSER

        cmdIndexAdd2.Visible = lCurrentVal = mnUSER
        cmdIndexEdit2.Visible = lCurrentVal = mnUSER
        cmdIndexDelete2.Visible = lCurrentVal = mnUSER
        cmdIndexUpper2.Visible = lCurrentVal = mnUSER
        cmdIndexLower2.Visible = lCurrentVal = mnUSER

        cmdIndexAdd3.Visible = lCurrentVal = mnUSER
        cmdIndexEdit3.Visible = lCurrentVal = mnUSER
        cmdIndexDelete3.Visible = lCurrentVal = mnUSER
        cmdIndexUpper3.Visible = lCurrentVal = mnUSER
        cmdIndexLower3.Visible = lCurrentVal = mnUSER

        ' In non-user mode column 12 is hidden and its width share is given to columns 10 and 11.
        gridValList.Cols(12).Visible = lCurrentVal = mnUSER

        ' Widths are fractions of the grid width less a vertical scroll bar and 6 pixels; for
        ' example, 1000 gives 55, 55 and 30 in user mode and 70, 70 and 0 otherwise.
        Dim lWidth As Integer = gridValList.Width - SystemInformation.VerticalScrollBarWidth - 6
        If lCurrentVal = mnUSER Then
            gridValList.Cols(10).Width = lWidth * 0.055
            gridValList.Cols(11).Width = lWidth * 0.055
            gridValList.Cols(12).Width = lWidth * 0.03
        Else                'BigMstUserIndex以外
            gridValList.Cols(10).Width = lWidth * 0.07
            gridValList.Cols(11).Width = lWidth * 0.07
            gridValList.Cols(12).Width = 0
        End If

        ' Any layout error skipped by On Error Resume Next is cleared, so Err reads zero after the
        ' call.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Shared handler for the three Edit buttons; it picks the grid beside the sender, and any
    ''' sender other than the first two falls to the small grid.
    ''' </summary>
    Private Sub cmdIndexEdit_Click(sender As Object, eventArgs As EventArgs) Handles cmdIndexEdit1.Click, cmdIndexEdit2.Click, cmdIndexEdit3.Click
        On Error Resume Next

        Dim gridObj As C1.Win.C1FlexGrid.C1FlexGrid
        If sender Is cmdIndexEdit1 Then
            gridObj = gridBigValIndex
        ElseIf sender Is cmdIndexEdit2 Then
            gridObj = gridMdlValIndex
        Else
            gridObj = gridSmlValIndex
        End If

        ' Editing starts only on a data row; a Row below Rows.Fixed, including -1 when nothing is
        ' selected, is ignored.
        If gridObj.Row >= gridObj.Rows.Fixed Then
            '現在行にデータがあれば
            gridObj.StartEditing()
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    '現在のユーザデータから現在の最大コードを調べ、それより採番する
    Private Sub GetNewUserCodeRange(ByRef sStartCode As String, ByRef sEndCode As String)
        On Error Resume Next

        Dim decWkStartCode As Decimal
        Dim decWkEndCode As Decimal

        ' The new range starts at the largest EndCode in Val160_Ind and spans 100000, so it begins
        ' where the highest existing range ends; for example, a maximum of 5000000 yields 5000000
        ' to 5100000.
        Using ds As DataTable = gclsDbVal.DataTable("SELECT MAX(EndCode) FROM Val160_Ind")
            If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                decWkStartCode = ThatsNullNum(ds.Rows(0).Item(0), 0)
            Else
                ' With no table or no row returned, the fixed seed is used; a zero maximum is
                ' replaced by the same seed just below.
                decWkStartCode = 1602100000100000D
            End If
        End Using

        'データがない場合
        If decWkStartCode = 0 Then
            decWkStartCode = 1602100000100000D
        End If

        decWkEndCode = decWkStartCode + 100000  'EndCodeに加算

        sStartCode = ThatsNull(decWkStartCode)
        sEndCode = ThatsNull(decWkEndCode)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ' ユーザ項目をテーブルに追加する（リンクする項目が出た時に追加に変更）
    Private Sub cmdIndexAdd_Click(sender As Object, eventArgs As EventArgs) Handles cmdIndexAdd1.Click, cmdIndexAdd2.Click, cmdIndexAdd3.Click
        ' The level (0 big, 1 middle, 2 small) comes from the clicked button. The selected row's
        ' ID then fixes both the ID block searched for a free slot and the row whose links are
        ' moved to the new record.
        On Error Resume Next

        Dim cIdx As Integer         '1=大、2=中、3=小項目
        Dim lCurrentRow As Integer
        Dim lCodeValue As Integer
        Dim lStartCode As Integer
        Dim lEndCode As Integer
        Dim lNewUserID As Integer
        Dim lStartNoStr As String = ""
        Dim lEndNoStr As String = ""
        Dim sParentNos(2) As String
        Dim lWrkUserIdx As Integer
        Dim arrTop(2) As Integer
        Dim arrRow(2) As Integer

        Dim arrGrid(2) As C1.Win.C1FlexGrid.C1FlexGrid

        Dim sqlstr As String

        ' Compares the sender's hash code with those of the first two Add buttons; any other
        ' sender is treated as the small level.
        Select Case sender.GetHashCode()
            Case cmdIndexAdd1.GetHashCode()
                cIdx = 0
            Case cmdIndexAdd2.GetHashCode()
                cIdx = 1
            Case Else
                cIdx = 2
        End Select

        arrGrid(0) = gridBigValIndex
        arrGrid(1) = gridMdlValIndex
        arrGrid(2) = gridSmlValIndex

        ' When the chosen grid has no data rows, the add always proceeds as a middle-level add. A
        ' row holding the first ID, 10001, goes into the middle grid and becomes its current row.
        If arrGrid(cIdx).Rows.Count <= arrGrid(cIdx).Rows.Fixed Then
            '現在１行もない場合
            cIdx = 1

            'DBから新規コード範囲を取得
            Dim decWkStartCode As Decimal
            Dim decWkEndCode As Decimal
            Using ds As DataTable = gclsDbVal.DataTable("SELECT MAX(EndCode) FROM Val160_Ind")
                If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                    decWkStartCode = ThatsNullNum(ds.Rows(0).Item(0), 0)
                Else
                    decWkStartCode = 1602100000100000D
                End If
            End Using
            If decWkStartCode = 0 Then
                decWkStartCode = 1602100000100000D
            End If
            decWkEndCode = decWkStartCode + 100000
            lStartNoStr = ThatsNull(decWkStartCode)
            lEndNoStr = ThatsNull(decWkEndCode)

            '採番
            arrGrid(cIdx).AddItem("10001")
            ' Making the added row current lets the common code below read its ID as the code
            ' value.
            arrGrid(cIdx).Row = arrGrid(cIdx).Rows.Count - 1
        Else
            '見えてる行にデータがある場合
            If arrGrid(cIdx).Row < arrGrid(cIdx).Rows.Fixed Then
                'データ行にレコードがない場合は終了
                Exit Sub
            End If
        End If

        ' The selected row and its column-0 ID are kept; the row is restored after the refresh,
        ' and the ID drives the new ID, the link move and the rollback.
        lCurrentRow = arrGrid(cIdx).Row
        lCodeValue = CInt(arrGrid(cIdx)(arrGrid(cIdx).Row, 0))

        Select Case cIdx
            Case 0          '大項目の場合
                ' Big level: IDs whose remainder mod 10000 is 1 are tried in steps of 10000 from
                ' the selected ID's block; for example, ID 30105 gives a start of 30001 and
                ' candidates 30001, 40001, up to 1010001.
                lStartCode = CInt(Int(lCodeValue * 0.0001)) * 10000 + 1
                lEndCode = 9999999
                sParentNos(0) = "-"
                sParentNos(1) = "-"
                sParentNos(2) = "-"

                ' If the query finds nothing, the start itself becomes the new ID.
                lWrkUserIdx = 0
                lNewUserID = lStartCode + (lWrkUserIdx * 10000)
                sqlstr = "SELECT [ID] FROM Val160_Ind " _
                            & "WHERE [ID] BETWEEN " & lStartCode & " AND " & lEndCode & " AND ([ID] MOD 10000=1);"
                Using ds As DataTable = gclsDbVal.DataTable(sqlstr)
                    If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                        '既存のテーブルから新規の番号を割り出す
                        For lWrkUserIdx = 0 To 98
                            Dim row As DataRow()
                            ' ds.Select filters the fetched rows in memory, and a candidate with
                            ' no match is free; if all 99 candidates match, the loop ends with the
                            ' counter at 99, which the check below reports as full.
                            row = ds.Select("ID=" & lStartCode + (lWrkUserIdx * 10000))
                            If row Is Nothing OrElse row.Length = 0 Then
                                lNewUserID = lStartCode + (lWrkUserIdx * 10000)
                                Exit For
                            End If
                        Next
                    End If
                End Using

                '追加可能か判断
                If lWrkUserIdx > 98 Then
                    MsgBox("大目次の数が上限を超えているため、目次を追加できません", vbOKOnly, "確認メッセージ")
                    Exit Sub
                End If

            Case 1          '中項目の場合
                ' Middle level: within the selected ID's 10000 block, IDs ending in 01 are tried
                ' in steps of 100; for example, 30105 gives a start of 30001, an end of 39999 and
                ' candidates 30001, 30101, up to 39801.
                lStartCode = CInt(Int(lCodeValue * 0.0001)) * 10000 + 1
                lEndCode = lStartCode + 9998
                ' Parent values start as "-" for this and lower levels and "" for the big level,
                ' which the link move below may fill.
                sParentNos(0) = ""
                sParentNos(1) = "-"
                sParentNos(2) = "-"

                ' With no existing rows the first candidate is used, since the counter is still 0
                ' from its declaration.
                lNewUserID = lStartCode
                sqlstr = "SELECT [ID] FROM Val160_Ind " _
                            & "WHERE [ID] BETWEEN " & lStartCode & " AND " & lEndCode & " AND ([ID] MOD 100=1);"
                Using ds As DataTable = gclsDbVal.DataTable(sqlstr)
                    If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                        '既存のテーブルから新規の番号を割り出す
                        For lWrkUserIdx = 0 To 98
                            Dim row As DataRow()
                            row = ds.Select("ID=" & lStartCode + (lWrkUserIdx * 100))
                            If row Is Nothing OrElse row.Length = 0 Then
                                lNewUserID = lStartCode + (lWrkUserIdx * 100)
                                Exit For
                            End If
                        Next
                    End If
                End Using

                '追加可能か判断
                If lWrkUserIdx > 98 Then
                    MsgBox("中目次の数が上限を超えているため、目次を追加できません", vbOKOnly, "確認メッセージ")
                    Exit Sub
                End If

                ' リンク項目を調査し関連する情報を移す（リンク項目を外す）
                ' 大項目　内容・リンク項目確認
                sqlstr = "SELECT [ID],BigIndex FROM Val160_Ind WHERE [ID] = " & lCodeValue & ";"
                ' A non-empty BigIndex on the selected row is copied into the new record's parent
                ' value and cleared on the selected row at once, before the insert; the rollback
                ' after a failed insert writes it back.
                Using ds As DataTable = gclsDbVal.DataTable(sqlstr)
                    If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                        If Len(ThatsNull(ds.Rows(0).Item("BigIndex"))) > 0 Then
                            'リンク項目有
                            ' 大項目
                            sParentNos(0) = ThatsNull(ds.Rows(0).Item("BigIndex"))
                            sqlstr = "UPDATE Val160_Ind SET BigIndex='' "
                            sqlstr = sqlstr & "WHERE [ID]=" & ThatsNull(ds.Rows(0).Item("ID"))
                            gclsDbVal.Execute(sqlstr)
                        End If
                    End If
                End Using

            Case 2          '小項目
                ' Small level: every ID in the selected ID's 100 block counts, with no MOD filter;
                ' for example, 30105 gives a start of 30101 and candidates 30101 to 30199.
                lStartCode = CInt(Int(lCodeValue * 0.01)) * 100 + 1
                lEndCode = lStartCode + 98
                sParentNos(0) = ""
                sParentNos(1) = ""
                sParentNos(2) = "-"

                lNewUserID = lStartCode
                sqlstr = "SELECT [ID] FROM Val160_Ind " _
                            & "WHERE [ID] BETWEEN " & lStartCode & " AND " & lEndCode & ";"
                Using ds As DataTable = gclsDbVal.DataTable(sqlstr)
                    If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                        '既存のテーブルから新規の番号を割り出す
                        For lWrkUserIdx = 0 To 98
                            Dim row As DataRow()
                            row = ds.Select("ID=" & lStartCode + lWrkUserIdx)
                            If row Is Nothing OrElse row.Length = 0 Then
                                lNewUserID = lStartCode + lWrkUserIdx
                                Exit For
                            End If
                        Next
                    End If
                End Using

                '追加可能か判断
                If lWrkUserIdx > 98 Then
                    MsgBox("小目次の数が上限を超えているため、目次を追加できません", vbOKOnly, "確認メッセージ")
                    Exit Sub
                End If

                ' リンク項目を調査し関連する情報を移す（リンク項目を外す）
                ' 大目次　内容・リンク項目確認
                ' 中目次　内容・リンク項目確認
                sqlstr = "SELECT [ID],BigIndex,MdlIndex FROM Val160_Ind WHERE [ID] = " & lCodeValue & ";"
                ' BigIndex and MdlIndex of the selected row are each moved to the new record's
                ' parent values only when non-empty, and cleared on the selected row.
                Using ds As DataTable = gclsDbVal.DataTable(sqlstr)
                    If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                        If Len(ThatsNull(ds.Rows(0).Item("BigIndex"))) > 0 Then
                            'リンク項目有
                            ' 大項目
                            sParentNos(0) = ThatsNull(ds.Rows(0).Item("BigIndex"))
                            sqlstr = "UPDATE Val160_Ind SET BigIndex='' "
                            sqlstr = sqlstr & "WHERE [ID]=" & ThatsNull(ds.Rows(0).Item("ID"))
                            gclsDbVal.Execute(sqlstr)
                        End If

                        If Len(ThatsNull(ds.Rows(0).Item("MdlIndex"))) > 0 Then
                            'リンク項目有
                            ' 中項目
                            sParentNos(1) = ThatsNull(ds.Rows(0).Item("MdlIndex"))
                            sqlstr = "UPDATE Val160_Ind SET MdlIndex='' "
                            sqlstr = sqlstr & "WHERE [ID]=" & ThatsNull(ds.Rows(0).Item("ID"))
                            gclsDbVal.Execute(sqlstr)
                        End If
                    End If
                End Using
        End Select

        'DBから新規コード範囲を取得
        GetNewUserCodeRange(lStartNoStr, lEndNoStr)

        ' Err is cleared first so that the check after AddUpdate sees only errors from the insert
        ' itself; the StrtCode and EndCode pair comes from GetNewUserCodeRange whatever the level.
        Err.Clear()
        gclsDbVal.AddNew("Val160_Ind")
        gclsDbVal.AddData("ID", lNewUserID)
        gclsDbVal.AddData("StrtCode", lStartNoStr)
        gclsDbVal.AddData("EndCode", lEndNoStr)
        gclsDbVal.AddData("BigIndex", sParentNos(0))
        gclsDbVal.AddData("MdlIndex", sParentNos(1))
        gclsDbVal.AddData("SmlIndex", sParentNos(2))
        gclsDbVal.AddUpdate()
        If Err.Number <> 0 Then
            ' The insert's error text is kept before clearing Err so it can still be shown after
            ' the rollback.
            Dim sErrDesc As String = Err.Description
            Err.Clear()
            'リンク項目を元に戻す
            Using ds As DataTable = gclsDbVal.EditTable("SELECT [ID],BigIndex,MdlIndex FROM Val160_Ind WHERE [ID] = " & lCodeValue & ";")
                If cIdx > 0 AndAlso Len(sParentNos(0)) > 0 Then ds.Rows(0).Item("BigIndex") = sParentNos(0)
                If cIdx = 2 AndAlso Len(sParentNos(1)) > 0 Then ds.Rows(0).Item("MdlIndex") = sParentNos(1)
                gclsDbVal.EditTableUpdate()
            End Using
            Err.Clear()
            MsgBox(sErrDesc, vbOKOnly, "確認メッセージ")
            Exit Sub
        End If

        '表示順略
        ResetIndexOrder(lStartCode, lEndCode, lNewUserID, lNewUserID, lCodeValue, True, cIdx)

        'グリッドTopRow更新
        For lWrkUserIdx = 0 To 2
            ' Current and top rows of all three grids are saved before the refresh calls below, so
            ' each view can be put back afterwards.
            arrRow(lWrkUserIdx) = arrGrid(lWrkUserIdx).Row
            arrTop(lWrkUserIdx) = arrGrid(lWrkUserIdx).TopRow
        Next

        For lWrkUserIdx = 0 To 2
            ' A saved row is restored only if the grid still has that many rows.
            If arrGrid(lWrkUserIdx).Rows.Count > arrRow(lWrkUserIdx) Then
                arrGrid(lWrkUserIdx).Row = arrRow(lWrkUserIdx)
            End If
        Next

        Select Case cIdx
            Case 0          '大項目の場合
                ' The refresh goes through the selection handler one level above the new item: the
                ' combo for a big item, the big grid for a middle item and the middle grid for a
                ' small item, each given a range ending at that grid's current row.
                cboTopValIndex_SelectedIndexChanged(cboTopValIndex, Nothing)

            Case 1          '中項目の場合
                gridBigValIndex_AfterRowColChange(gridBigValIndex, New C1.Win.C1FlexGrid.RangeEventArgs(gridBigValIndex.GetCellRange(0, 0), gridBigValIndex.GetCellRange(gridBigValIndex.Row, 1)))

            Case 2          '小項目の場合
                gridMdlValIndex_AfterRowColChange(gridMdlValIndex, New C1.Win.C1FlexGrid.RangeEventArgs(gridMdlValIndex.GetCellRange(0, 0), gridMdlValIndex.GetCellRange(gridMdlValIndex.Row, 1)))
        End Select

        ' The target grid's earlier current row is restored, clamped to its last row when fewer
        ' rows remain; an empty grid is left alone.
        If arrGrid(cIdx).Rows.Count > arrGrid(cIdx).Rows.Fixed Then
            '現在行にデータがあれば現在行に移動
            If arrGrid(cIdx).Rows.Count - 1 >= lCurrentRow Then
                arrGrid(cIdx).Row = lCurrentRow
            Else
                arrGrid(cIdx).Row = arrGrid(cIdx).Rows.Count - 1
            End If
        End If

        '戻す
        For lWrkUserIdx = 0 To 2
            ' Top rows are restored last so the scroll position survives all the row changes
            ' above; gbNeedSave below is set only on this completed path, and every early exit
            ' leaves it unchanged.
            arrGrid(lWrkUserIdx).TopRow = arrTop(lWrkUserIdx)
        Next

        '見出しを追加された場合,やぬしで変更更新
        gbNeedSave = True

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class
