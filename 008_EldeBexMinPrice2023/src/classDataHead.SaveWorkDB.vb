' Holds the partial class's handling of the dtHead table: copying its rows into a work database
' table, reordering them, and checking the cursor position. SaveWorkDB empties the named table and
' then writes every dtHead row into it, column by column, through the classHandleDatabase
' instance. Sort orders rows by HeadNo and then ID, and SortID orders them by ID alone in either
' direction. Both sorts move values between existing rows through SortSwap. When a sort runs, it
' then sets mlCurrentPos and every mlRemainPos entry to zero, sets mbNoMatch to True and bNeedSort
' to False.
Partial Public Class classDataHead

    ''' <summary>
    ''' 作業DBにデータを保存
    ''' </summary>
    ''' <param name="clsDb">DBインスタンス</param>
    ''' <param name="sTableName"></param>
    ''' <remarks></remarks>
    Friend Sub SaveWorkDB(ByVal clsDb As classHandleDatabase, ByVal sTableName As String)
        Dim lRow As Long

        '作業テーブルをクリア
        clsDb.Execute("DELETE FROM " & sTableName & " WHERE 1")

        ' Each dtHead row becomes one record through AddNew, then one AddData per column, then
        ' AddUpdate, all between AddLoopBegin and AddLoopEnd. With zero rows the table is only
        ' emptied.
        clsDb.AddLoopBegin(sTableName)
        For lRow = 0 To dtHead.Rows.Count - 1
            clsDb.AddNew(sTableName)
            ' Each value is read from the dtHead column of the same name, so a column missing from
            ' dtHead throws ArgumentException partway through, after the DELETE has already run.
            clsDb.AddData("HeadNo", dtHead.Rows(lRow).Item("HeadNo"))
            clsDb.AddData("ID", dtHead.Rows(lRow).Item("ID"))
            clsDb.AddData("Code", dtHead.Rows(lRow).Item("Code"))
            clsDb.AddData("ReCode", dtHead.Rows(lRow).Item("ReCode"))
            clsDb.AddData("NowCode", dtHead.Rows(lRow).Item("NowCode"))
            clsDb.AddData("Level0", dtHead.Rows(lRow).Item("Level0"))
            clsDb.AddData("Level1", dtHead.Rows(lRow).Item("Level1"))
            clsDb.AddData("Level2", dtHead.Rows(lRow).Item("Level2"))
            clsDb.AddData("Level3", dtHead.Rows(lRow).Item("Level3"))
            clsDb.AddData("hName", dtHead.Rows(lRow).Item("hName"))
            clsDb.AddData("hStand", dtHead.Rows(lRow).Item("hStand"))
            clsDb.AddData("hUnit", dtHead.Rows(lRow).Item("hUnit"))
            clsDb.AddData("Quantity1", dtHead.Rows(lRow).Item("Quantity1"))
            clsDb.AddData("Price1", dtHead.Rows(lRow).Item("Price1"))
            clsDb.AddData("Total1", dtHead.Rows(lRow).Item("Total1"))
            clsDb.AddData("Quantity2", dtHead.Rows(lRow).Item("Quantity2"))
            clsDb.AddData("Price2", dtHead.Rows(lRow).Item("Price2"))
            clsDb.AddData("Total2", dtHead.Rows(lRow).Item("Total2"))
            clsDb.AddData("Quantity3", dtHead.Rows(lRow).Item("Quantity3"))
            clsDb.AddData("Price3", dtHead.Rows(lRow).Item("Price3"))
            clsDb.AddData("Total3", dtHead.Rows(lRow).Item("Total3"))
            clsDb.AddData("Quantity4", dtHead.Rows(lRow).Item("Quantity4"))
            clsDb.AddData("Price4", dtHead.Rows(lRow).Item("Price4"))
            clsDb.AddData("Total4", dtHead.Rows(lRow).Item("Total4"))
            clsDb.AddData("FPrice1", dtHead.Rows(lRow).Item("FPrice1"))
            clsDb.AddData("FTotal1", dtHead.Rows(lRow).Item("FTotal1"))
            clsDb.AddData("FPrice2", dtHead.Rows(lRow).Item("FPrice2"))
            clsDb.AddData("FTotal2", dtHead.Rows(lRow).Item("FTotal2"))
            clsDb.AddData("FPrice3", dtHead.Rows(lRow).Item("FPrice3"))
            clsDb.AddData("FTotal3", dtHead.Rows(lRow).Item("FTotal3"))
            clsDb.AddData("FPrice4", dtHead.Rows(lRow).Item("FPrice4"))
            clsDb.AddData("FTotal4", dtHead.Rows(lRow).Item("FTotal4"))
            clsDb.AddData("SPrice1", dtHead.Rows(lRow).Item("SPrice1"))
            clsDb.AddData("STotal1", dtHead.Rows(lRow).Item("STotal1"))
            clsDb.AddData("SPrice2", dtHead.Rows(lRow).Item("SPrice2"))
            clsDb.AddData("STotal2", dtHead.Rows(lRow).Item("STotal2"))
            clsDb.AddData("SPrice3", dtHead.Rows(lRow).Item("SPrice3"))
            clsDb.AddData("STotal3", dtHead.Rows(lRow).Item("STotal3"))
            clsDb.AddData("SPrice4", dtHead.Rows(lRow).Item("SPrice4"))
            clsDb.AddData("STotal4", dtHead.Rows(lRow).Item("STotal4"))
            clsDb.AddData("ZPrice1", dtHead.Rows(lRow).Item("ZPrice1"))
            clsDb.AddData("ZTotal1", dtHead.Rows(lRow).Item("ZTotal1"))
            clsDb.AddData("ZPrice2", dtHead.Rows(lRow).Item("ZPrice2"))
            clsDb.AddData("ZTotal2", dtHead.Rows(lRow).Item("ZTotal2"))
            clsDb.AddData("ZPrice3", dtHead.Rows(lRow).Item("ZPrice3"))
            clsDb.AddData("ZTotal3", dtHead.Rows(lRow).Item("ZTotal3"))
            clsDb.AddData("ZPrice4", dtHead.Rows(lRow).Item("ZPrice4"))
            clsDb.AddData("ZTotal4", dtHead.Rows(lRow).Item("ZTotal4"))
            clsDb.AddData("Outline1", dtHead.Rows(lRow).Item("Outline1"))
            clsDb.AddData("Outline2", dtHead.Rows(lRow).Item("Outline2"))
            clsDb.AddData("Outline3", dtHead.Rows(lRow).Item("Outline3"))
            clsDb.AddData("Outline4", dtHead.Rows(lRow).Item("Outline4"))
            clsDb.AddData("Outline5", dtHead.Rows(lRow).Item("Outline5"))
            clsDb.AddData("Outline6", dtHead.Rows(lRow).Item("Outline6"))
            clsDb.AddData("Outline7", dtHead.Rows(lRow).Item("Outline7"))
            clsDb.AddData("Outline8", dtHead.Rows(lRow).Item("Outline8"))
            clsDb.AddData("hStand1", dtHead.Rows(lRow).Item("hStand1"))
            clsDb.AddData("hStand2", dtHead.Rows(lRow).Item("hStand2"))
            clsDb.AddData("UserCode", dtHead.Rows(lRow).Item("UserCode"))
            clsDb.AddData("Reference", dtHead.Rows(lRow).Item("Reference"))
            clsDb.AddData("Makeday", dtHead.Rows(lRow).Item("Makeday"))
            clsDb.AddData("NewReCode", dtHead.Rows(lRow).Item("NewReCode"))
            clsDb.AddData("NewNowCode", dtHead.Rows(lRow).Item("NewNowCode"))
            clsDb.AddData("ChangeFlg", dtHead.Rows(lRow).Item("ChangeFlg"))
            clsDb.AddData("表示", dtHead.Rows(lRow).Item("表示"))
            clsDb.AddData("UKPrice1", dtHead.Rows(lRow).Item("UKPrice1"))
            clsDb.AddData("UGPrice1", dtHead.Rows(lRow).Item("UGPrice1"))
            clsDb.AddData("UKPrice2", dtHead.Rows(lRow).Item("UKPrice2"))
            clsDb.AddData("UGPrice2", dtHead.Rows(lRow).Item("UGPrice2"))
            clsDb.AddData("UKPrice3", dtHead.Rows(lRow).Item("UKPrice3"))
            clsDb.AddData("UGPrice3", dtHead.Rows(lRow).Item("UGPrice3"))
            clsDb.AddData("UKPrice4", dtHead.Rows(lRow).Item("UKPrice4"))
            clsDb.AddData("UGPrice4", dtHead.Rows(lRow).Item("UGPrice4"))
            clsDb.AddData("KPrice1", dtHead.Rows(lRow).Item("KPrice1"))
            clsDb.AddData("KTotal1", dtHead.Rows(lRow).Item("KTotal1"))
            clsDb.AddData("KPrice2", dtHead.Rows(lRow).Item("KPrice2"))
            clsDb.AddData("KTotal2", dtHead.Rows(lRow).Item("KTotal2"))
            clsDb.AddData("KPrice3", dtHead.Rows(lRow).Item("KPrice3"))
            clsDb.AddData("KTotal3", dtHead.Rows(lRow).Item("KTotal3"))
            clsDb.AddData("KPrice4", dtHead.Rows(lRow).Item("KPrice4"))
            clsDb.AddData("KTotal4", dtHead.Rows(lRow).Item("KTotal4"))
            ' Called once per row, after all of that row's AddData calls.
            clsDb.AddUpdate()
        Next lRow
        ' Closes the AddLoopBegin block, and is reached even when the loop body never ran.
        clsDb.AddLoopEnd()

    End Sub


    ''' <summary>
    ''' Sorts dtHead ascending by HeadNo, using ID to break ties. The rows are sorted as an index
    ''' table first, and the row contents are then moved to match.
    ''' </summary>
    Public Sub Sort()
        Dim lRow1 As Long, lRow2 As Long
        Dim bSwap As Boolean
        Dim iOrder(,) As Integer
        Dim iTemp(2) As Integer

        ' With zero or one row the method returns early, so the cursor and flag resets at the end
        ' are skipped.
        If dtHead.Rows.Count <= 1 Then Exit Sub

        ' Each row gets three slots: 0 holds HeadNo, 1 holds ID and 2 holds the row's original
        ' index.
        ReDim iOrder(dtHead.Rows.Count - 1, 2)

        '配列に順番データをセット
        For lRow1 = 0 To dtHead.Rows.Count - 1
            ' CType needs both keys to convert to Integer, so a DBNull or non-numeric value throws
            ' InvalidCastException here.
            iOrder(lRow1, 0) = CType(dtHead.Rows(lRow1).Item("HeadNo"), Integer)
            iOrder(lRow1, 1) = CType(dtHead.Rows(lRow1).Item("ID"), Integer)
            iOrder(lRow1, 2) = lRow1
        Next lRow1

        '単純交換法(順列番号でソートして入れ替え順序をエデットする)
        For lRow1 = 0 To dtHead.Rows.Count - 1
            ' Every outer pass scans the whole array without shrinking, so the work is always
            ' n×(n-1) comparisons, even on input that is already sorted.
            For lRow2 = 1 To dtHead.Rows.Count - 1
                bSwap = False

                ' Swaps happen only on a strictly smaller key, so rows with equal HeadNo and ID
                ' keep their original relative order.
                If iOrder(lRow2, 0) < iOrder(lRow2 - 1, 0) Then
                    bSwap = True
                ElseIf iOrder(lRow2, 0) = iOrder(lRow2 - 1, 0) Then
                    If iOrder(lRow2, 1) < iOrder(lRow2 - 1, 1) Then
                        bSwap = True
                    End If
                End If

                If bSwap = True Then        '順番入れ替え
                    iTemp(0) = iOrder(lRow2, 0)     '順列番号退避
                    iTemp(1) = iOrder(lRow2, 1)     'サブ番号退避
                    iTemp(2) = iOrder(lRow2, 2)     '順序退避
                    iOrder(lRow2, 0) = iOrder(lRow2 - 1, 0) '番号繰下げ
                    iOrder(lRow2, 1) = iOrder(lRow2 - 1, 1) 'サブ番号繰下げ
                    iOrder(lRow2, 2) = iOrder(lRow2 - 1, 2) '順序データ繰下げ
                    iOrder(lRow2 - 1, 0) = iTemp(0) '入れ替え
                    iOrder(lRow2 - 1, 1) = iTemp(1) '入れ替え
                    iOrder(lRow2 - 1, 2) = iTemp(2) '入れ替え
                End If
            Next lRow2
        Next lRow1

        '順序に従いデータを交換する
        For lRow1 = 0 To dtHead.Rows.Count - 1
            ' Slot 2 names the row whose contents belong at lRow1. For example, with HeadNo 3,1,2
            ' the targets are 1,2,0. At lRow1=0, rows 0 and 1 are swapped, giving 1,3,2. At
            ' lRow1=1, rows 1 and 2 are swapped, giving 1,2,3.
            If lRow1 <> iOrder(lRow1, 2) Then
                SortSwap(lRow1, iOrder(lRow1, 2))
                For lRow2 = 0 To dtHead.Rows.Count - 1
                    ' The contents that were at lRow1 now sit at iOrder(lRow1,2). Any later entry
                    ' still pointing at lRow1 is redirected there, as when the target 0 becomes 1
                    ' in that example.
                    If iOrder(lRow2, 2) = lRow1 Then
                        iOrder(lRow2, 2) = iOrder(lRow1, 2)
                    End If
                Next lRow2
            End If
        Next lRow1

        'カーソル位置初期化
        mlCurrentPos = 0

        ' The resets follow the reordering so that the old row positions no longer apply.
        For iCount As Integer = 0 To mlRemainPos.Length - 1 Step 1
            mlRemainPos(iCount) = 0
        Next

        mbNoMatch = True
        bNeedSort = False
    End Sub

    ''' <summary>
    ''' Bubble-sorts dtHead by ID, ascending when bAsc is True and descending otherwise. Each pass
    ''' stops one row earlier, because the extreme value has already moved to the end.
    ''' </summary>
    Public Sub SortID(Optional ByVal bAsc As Boolean = True)

        Dim i As Long
        Dim x As Long

        If bAsc Then
            For i = 0 To dtHead.Rows.Count - 1
                For x = 1 To (dtHead.Rows.Count - i) - 1
                    ' The comparison is made on the ID values as stored in the rows. Equal IDs are
                    ' never swapped, so ties keep their order.
                    If dtHead.Rows(x).Item("ID") < dtHead.Rows(x - 1).Item("ID") Then
                        SortSwap(x, x - 1)
                    End If
                Next x
            Next i
        Else
            For i = 0 To dtHead.Rows.Count - 1
                For x = 1 To (dtHead.Rows.Count - i) - 1
                    If dtHead.Rows(x).Item("ID") > dtHead.Rows(x - 1).Item("ID") Then
                        SortSwap(x, x - 1)
                    End If
                Next x
            Next i
        End If

        'カーソル位置初期化
        mlCurrentPos = 0

        For iCount As Integer = 0 To mlRemainPos.Length - 1 Step 1
            mlRemainPos(iCount) = 0
        Next

        mbNoMatch = True
        bNeedSort = False
    End Sub

    ''' <summary>
    ''' Exchanges two rows by swapping the value in every column. The DataRow objects themselves
    ''' stay at their positions.
    ''' </summary>
    Private Sub SortSwap(ByVal lSwapPos1 As Long, ByVal lSwapPos2 As Long)
        Dim iColno As Integer, wStr As Object

        For iColno = 0 To dtHead.Columns.Count - 1
            ' The Object temporary holds the value of any column type, including DBNull, while the
            ' two assignments swap it.
            wStr = dtHead.Rows(lSwapPos1).Item(iColno)
            dtHead.Rows(lSwapPos1).Item(iColno) = dtHead.Rows(lSwapPos2).Item(iColno)
            dtHead.Rows(lSwapPos2).Item(iColno) = wStr
        Next iColno

    End Sub

    ''' <summary>明細Tableのカーソル事前チェック</summary>
    ''' <returns>True - 有効データ件数あり / False - 有効データ件数なし</returns>
    Private Function CheckCurrentPosition() As Boolean

        ' The function starts from True and changes to False only when one of the checks below
        ' fails.
        CheckCurrentPosition = True

        ' An empty table fails the check whatever mlCurrentPos holds.
        If dtHead.Rows.Count = 0 Then
            CheckCurrentPosition = False
            Exit Function
        End If

        ' Only 0 to Count-1 passes. With 5 rows, a position of 5 or of -1 returns False.
        If mlCurrentPos < 0 Or mlCurrentPos >= dtHead.Rows.Count Then
            CheckCurrentPosition = False : Exit Function
        End If

    End Function

End Class
