' Finds a given code in the form's cascade of category grids, gridGroup0 to gridGroup3, and in the
' item list gridList, selecting and scrolling to the matching row at each level; it also colours
' and filters gridList rows by the length of their code. FindCode calls FindSuper, FindID and
' FindBig, then FindMdl, FindSml and FindList, in that order, and each step runs only while the
' steps before it succeeded. Where the chain stops, FindCode calls gridGroup_AfterRowColChange
' directly on the grid at that level. FindMdl and FindSml reload their grid from the ID when its
' current row does not already match, so a lower level is searched only after the level above it
' is settled. The routines run under On Error Resume Next, so a failing statement is skipped
' instead of ending the routine, and the closing blocks show any error left in Err in staff mode
' and then clear it.
Option Strict Off
Option Explicit On

Imports EldeBex.CriMaster2023.mdlGrid
Imports EldeBex.CriMaster2023.mdlMain
Imports EldeBex.CriMaster2023.mdlProc

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selects the gridGroup2 row for the code and returns whether one was selected. If the grid's
    ''' current row does not already belong to the code's group, gridGroup2 is reloaded first.
    ''' </summary>
    Private Function FindMdl(ByRef eKind As genumCriKind, ByRef sCode As String, ByRef lID As Integer) As Boolean
        On Error Resume Next

        Dim i As Integer
        Dim lID1 As Integer
        Dim lID2 As Integer
        Dim bFind As Boolean
        Dim sValue As String

        sValue = ""

        ' Int floors the Double quotient, so lID1 is the first ID of lID's 10000 block and lID2
        ' the first ID of its 100 block. For lID 1234567 these are 1230001 and 1234501.
        lID1 = Int(lID / 10000) * 10000 + 1
        lID2 = Int(lID / 100) * 100 + 1
        '幼齢木は、品名まで : 2020/01/28
        If eKind = genumCriKind.eWood Or eKind = genumCriKind.eWoodKensetu Then
            ' Wood kinds reload by the full ID and match rows by name instead. The name is read
            ' from Woody, or from Woody_KB for eWoodKensetu, and single quotes in the code are
            ' doubled so they do not end the SQL literal.
            lID1 = lID

            Dim sSQL As String
            If eKind <> genumCriKind.eWoodKensetu Then
                sSQL = "SELECT cName FROM Woody WHERE [Code]='" & Replace(sCode, "'", "''") & "';"
            Else
                sSQL = "SELECT cName FROM Woody_KB WHERE [Code]='" & Replace(sCode, "'", "''") & "';"
            End If
            Using dtWoody As DataTable = gclsDbCri.DataTable(sSQL)
                If (Not dtWoody Is Nothing) AndAlso dtWoody.Rows.Count > 0 Then
                    sValue = ThatsNull(dtWoody.Rows(0)("cName"))
                End If
            End Using
        End If

        '既に表示されているかチェック
        With gridGroup2
            bFind = True
            ' The reload is skipped only when the grid has data rows and its current row's column
            ' 0 already equals lID1. An empty grid, or a row from another group, forces a reload.
            If .Rows.Count > .Rows.Fixed Then
                If lID1 = ThatsNullInt(.Item(.Row, 0)) Then
                    ''再検索可能に修正
                    bFind = True
                Else
                    bFind = False
                End If
            Else
                bFind = False
            End If
        End With

        If bFind = False Then
            ' Kinds not listed here search the grid as it already stands.
            Select Case eKind
                Case genumCriKind.eSizaiSekisan, genumCriKind.eRoumu, genumCriKind.eExt, genumCriKind.eUser, genumCriKind.eSizaiKensetu
                    LoadCriMiddle(lID1)
                Case genumCriKind.eKikai, genumCriKind.eOther
                    LoadCriMiddle(lID1)
                Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                    LoadWoodMiddle(lID1)
            End Select
        End If

        bFind = False
        '見出しの次の行から～
        With gridGroup2
            Dim nStart As Integer = .Rows.Fixed
            Dim nEnd As Integer = .Rows.Count - 1

            For i = nStart To nEnd
                ' The match test reads the global geCriKind, not eKind. Wood kinds compare column
                ' 1 with the name read above, and all other kinds compare column 0 with lID2.
                If geCriKind = genumCriKind.eWood Or geCriKind = genumCriKind.eWoodKensetu Then
                    If ThatsNull(.Item(i, 1)) = sValue Then
                        bFind = True
                        Exit For
                    End If
                Else
                    If ThatsNullInt(.Item(i, 0)) = lID2 Then
                        bFind = True
                        Exit For
                    End If
                End If
            Next
        End With
        If bFind = True Then
            '3/3保存の時の工種がずれる対策
            'カスタマイズの場合選択されていればその単価を抽出
            mbNoneRowColChange = True
            ' mbNoneRowColChange is set only while Row moves and ShowCell scrolls to the row, and
            ' is cleared right after.
            gridGroup2.Row = i
            gridGroup2.ShowCell(i, 1)
            mbNoneRowColChange = False
        End If

        FindMdl = bFind

' No statement jumps to this label; control reaches it by falling through from the code above.
FindMdl_ERR:
        If (Err.Number <> 0) Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "FindMdl")
            End If
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Selects the gridGroup3 row whose code range contains sCode and returns True only when a row
    ''' is selected. Unless the current row already carries lID itself, gridGroup3 is first reloaded
    ''' for lID's 100 block.
    ''' </summary>
    Private Function FindSml(ByRef eKind As genumCriKind, ByRef sCode As String, ByRef lID As Integer) As Boolean
        On Error Resume Next

        Dim i As Integer
        Dim lID1 As Integer
        Dim bFind As Boolean

        ' For lID 1234567, lID1 is 1234501; this is the value LoadCriSmall receives.
        lID1 = Int(lID / 100) * 100 + 1

        '既に表示されているかチェック
        '条件を逆にする  1/7
        With gridGroup3
            bFind = True
            If .Rows.Count > .Rows.Fixed Then
                If lID = ThatsNullInt(.Item(.Row, 0)) Then
                    ''再検索可能に修正
                    bFind = True
                Else
                    bFind = False
                End If
            Else
                bFind = False
            End If
        End With

        If bFind = False Then
            LoadCriSmall(lID1)
        End If

        '見出しの次の行から～
        With gridGroup3
            ' Columns 1 and 2 hold the lower and upper bounds of each row's code range. The test
            ' is a string comparison that includes the lower bound and excludes the upper one, so
            ' a code equal to column 2 falls to a later row. The first matching row wins.
            Dim nStart As Integer = .Rows.Fixed
            Dim nEnd As Integer = .Rows.Count - 1
            '幼齢木が反応する対策として=を追加 : 2020/01/30
            For i = nStart To nEnd
                '条件を逆にする  1/7
                If ThatsNull(.Item(i, 1)) <= sCode And _
                    ThatsNull(.Item(i, 2)) > sCode Then
                    '3/3保存の時の工種がずれる対策
                    'カスタマイズの場合選択されていればその単価を抽出
                    mbNoneRowColChange = True
                    gridGroup3.Row = i
                    gridGroup3.ShowCell(i, 1)
                    mbNoneRowColChange = False
                    ' FindSml keeps its default of False when no row matches.
                    FindSml = True
                    Exit For
                End If
            Next

        End With

FindSml_ERR:
        If (Err.Number <> 0) Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "FindSml")
            End If
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Fills gridList for the selection made at the level above, then selects the row whose Code
    ''' column matches sCode exactly. Returns True only when that row is found.
    ''' </summary>
    Private Function FindList(ByRef eKind As genumCriKind, ByRef sCode As String, ByRef lID As Integer) As Boolean
        On Error Resume Next

        Dim lRow As Integer
        Dim sID1 As String
        Dim sCode2 As String

        Select Case eKind
            ' For these kinds, the bounds held in the selected gridGroup3 row, columns 1 and 2,
            ' become LoadCri's arguments.
            Case genumCriKind.eSizaiSekisan, genumCriKind.eRoumu, genumCriKind.eExt, genumCriKind.eUser, genumCriKind.eSizaiKensetu, genumCriKind.eKikai, genumCriKind.eOther
                lRow = gridGroup3.Row
                sID1 = ThatsNull(gridGroup3.Item(lRow, 1))
                sCode2 = ThatsNull(gridGroup3.Item(lRow, 2))

                LoadCri(sID1, sCode2)
            Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                ' Wood kinds load by the ID together with the name shown in the selected
                ' gridGroup2 row.
                lRow = gridGroup2.Row

                LoadWood(lID, ThatsNull(gridGroup2.Item(lRow, 1)))
            ' eWoodStand loads straight from lID as text, because FindCode skips the middle and
            ' small levels for it. Any other kind keeps whatever gridList already shows.
            Case genumCriKind.eWoodStand
                LoadWoodSub(CStr(lID))
        End Select

        With gridList
            'FindRow時にVisibleをCheckしている為、表示を変化する前に呼び出すと、
            'Hiddensの行まで検索してしまう
            'つまり、見つかっても次の操作でVisibleチェックに引っかかると・・・
            '12/21 Highlight=Never 時にVisibleを参照する為継続を千からに戻す。
            lRow = .FindRow(sCode, 0, .Cols("Code").Index, True, True, False)
            ' FindRow searches from row 0 for a case-sensitive full match without wrapping. It
            ' returns -1 on a miss, which leaves the selection as it was.
            If lRow >= 0 Then
                .Row = lRow
                '    TopRowを当たりのさせれば、row移動でVisibleが働いてTopRowがずれる
                If lRow >= .TopRow And lRow <= .BottomRow Then
                Else
                    ' TopRow is changed only when the row lies outside the visible range, so a row
                    ' already on screen does not make the view jump.
                    .TopRow = lRow
                End If
                FindList = True
            End If
        End With

FindList_ERR:
        If (Err.Number <> 0) Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "FindList")
            End If
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Selects sCode at each grid level for the given kind and stops at the first level that fails,
    ''' calling the row-change handler on the grid at that point.
    ''' </summary>
    Friend Sub FindCode(ByRef sCode As String, ByRef eKind As genumCriKind)
        On Error Resume Next

        Dim i As Integer
        Dim bFind As Boolean
        Dim lID As Integer
        Dim g(3) As C1.Win.C1FlexGrid.C1FlexGrid

        g(0) = gridGroup0
        g(1) = gridGroup1
        g(2) = gridGroup2
        g(3) = gridGroup3

        bFind = FindSuper(eKind)
        If bFind = True Then

            ' A zero ID means the code could not be placed below the top level. In that case the
            ' gridGroup0 row whose UserData equals eKind is chosen through the row-change handler,
            ' and bFind stays False so the remaining levels are skipped.
            lID = FindID(eKind, sCode)

            If lID <> 0 Then
                bFind = FindBig(eKind, sCode, lID)
            Else
                bFind = False
                With gridGroup0
                    For i = .Rows.Fixed To .Rows.Count - 1
                        If eKind = ThatsNullInt(.Rows(i).UserData) Then
                            gridGroup_AfterRowColChange(gridGroup0, _
                                New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup0.GetCellRange(0, 0), gridGroup0.GetCellRange(i, 1)))
                            gridGroup0.ShowCell(i, 1)
                            Exit For
                        End If
                    Next
                End With
            End If
        End If

        ' eWoodStand skips the middle level, and all wood kinds skip the small level, so for them
        ' lID goes straight to FindList.
        If eKind <> genumCriKind.eWoodStand Then
            If bFind = True Then

                bFind = FindMdl(eKind, sCode, lID)

                If bFind = False Then

                    ' On a miss, the handler is called for gridGroup1 with a range that moves from
                    ' cell (0,0) to cell (1,1).
                    gridGroup_AfterRowColChange(gridGroup1, _
                        New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup1.GetCellRange(0, 0), gridGroup1.GetCellRange(1, 1)))
                End If
            End If
        End If

        If eKind <> genumCriKind.eWood AndAlso eKind <> genumCriKind.eWoodKensetu AndAlso eKind <> genumCriKind.eWoodStand Then
            If bFind = True Then
                bFind = FindSml(eKind, sCode, lID)
                If bFind = False Then
                    gridGroup_AfterRowColChange(gridGroup2, _
                            New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup2.GetCellRange(0, 0), gridGroup2.GetCellRange(1, 1)))
                End If
            End If
        End If

        ' FindList runs only when every earlier level succeeded. Otherwise, for non-wood kinds,
        ' gridGroup3's handler is called with cell (1,3).
        If bFind = True Then
            bFind = FindList(eKind, sCode, lID)
        Else
            If eKind <> genumCriKind.eWood AndAlso eKind <> genumCriKind.eWoodKensetu AndAlso eKind <> genumCriKind.eWoodStand Then
                gridGroup_AfterRowColChange(gridGroup3, _
                    New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup3.GetCellRange(0, 0), gridGroup3.GetCellRange(1, 3)))
            End If
        End If

FindCode_ERR:
        If (Err.Number <> 0) Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "FindCode")
            End If
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Walks the same levels for ePref data, choosing the building by lKenID, the group and kind by
    ''' lKindID, and finally the item by sCode. Each level runs only while all earlier levels
    ''' succeeded; a code missing from gridList leaves the higher selections in place.
    ''' </summary>
    Friend Sub FindCodeCriBase(ByVal lKenID As Integer, ByVal lKindID As Integer, ByVal sCode As String)
        On Error Resume Next

        Dim bFind As Boolean
        Dim rRow As Integer

        bFind = FindSuper(genumCriKind.ePref)
        If bFind = True Then
            'SuperのUserDataから選択する
            With gridGroup0
                For rRow = .Rows.Fixed To .Rows.Count - 1
                    If ThatsNullInt(.Rows(rRow).UserData) = genumCriKind.ePref Then
                        gridGroup_AfterRowColChange(gridGroup0, _
                                New C1.Win.C1FlexGrid.RangeEventArgs(gridGroup0.GetCellRange(0, 0), gridGroup0.GetCellRange(rRow, 1)))
                        gridGroup0.ShowCell(rRow, 1)
                        Exit For
                    End If
                Next
                ' When no row matches, the loop leaves rRow one past the last row, and that value
                ' marks the miss.
                If rRow > gridGroup0.Rows.Count - 1 Then bFind = False '見つかっていない場合
            End With
        End If
        If bFind = True Then
            'Bigの建物　
            With gridGroup1
                rRow = .FindRow(lKenID.ToString, 0, 0, True, True, False)
                ' The > 0 test rejects both FindRow's -1 and a match in row 0.
                If rRow > 0 Then
                    .Row = rRow
                    .ShowCell(rRow, 1)
                Else
                    bFind = False
                End If
            End With
        End If
        If bFind = True Then
            'medium
            With gridGroup2
                ' Scans from the bottom and stops at the first row whose column 0 is not above
                ' lKindID. With column 0 values 101, 201 and 301 and lKindID 250, the row holding
                ' 201 is chosen. If every value is larger, rRow ends below Rows.Fixed.
                For rRow = .Rows.Count - 1 To .Rows.Fixed Step -1
                    If lKindID >= ThatsNullInt(.Item(rRow, 0)) Then
                        Exit For
                    End If
                Next
                If rRow >= .Rows.Fixed Then
                    .Row = rRow
                    .ShowCell(rRow, 1)
                Else
                    bFind = False
                End If
            End With
        End If
        If bFind = True Then
            'gridGroup3  Small
            With gridGroup3
                ' gridGroup3 is matched on column 1 against the kind ID written as text, and the
                ' match must be exact and case-sensitive.
                rRow = .FindRow(lKindID.ToString, 0, 1, True, True, False)
                If rRow > 0 Then
                    .Row = rRow
                    .ShowCell(rRow, 1)
                Else
                    bFind = False
                End If
            End With
        End If
        If bFind = True Then
            With gridList
                rRow = .FindRow(sCode, 0, .Cols("Code").Index, True, True, False)
                If rRow >= 0 Then
                    .Row = rRow
                    .ShowCell(rRow, 1)
                End If
            End With
        End If

FindCode_ERR:
        If (Err.Number <> 0) Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "FindCode")
            End If
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Gives gridList's visible data rows alternating back colours, colours the HC cell of wood
    ''' items in ePref data as not editable, and writes '*' in the last row, which is also hidden
    ''' for ePref and ePack.
    ''' </summary>
    Private Sub GridRowNumber()
        On Error Resume Next

        Dim i As Integer
        Dim nRow As Integer
        Dim sCode As String

        nRow = 0

        With gridList
            '0行でもエラーにならない　'2006.09.18
            If .Rows.Count > .Rows.Fixed Then
                ' Only visible rows are counted, so the bands keep alternating past hidden rows.
                ' If row 1 is visible, row 2 hidden and row 3 visible, row 3 is counted second and
                ' gets glGridColorAltenate.
                Select Case geCriKind
                Case genumCriKind.ePref
                    'ここに描画が時間かかっているんではないか....'2006.09.18
                    SetGridBackColor(gridList, .Rows.Fixed, .Cols.Fixed, .Rows.Count - 1, .Cols.Count - 1, .Styles.Normal.BackColor)
                    For i = .Rows.Fixed To .Rows.Count - 1
                        If .Rows(i).Visible Then
                            nRow = nRow + 1
                            '新データ項目追加対応　
                            sCode = ThatsNull(.Item(i, "Code"))
                            If Len(sCode) <> 14 Then
                                If nRow Mod 2 = 0 Then
                                    SetGridBackColorOLE(gridList, i, .Cols.Fixed, i, .Cols.Count - 1, glGridColorAltenate)
                                Else
                                    SetGridBackColor(gridList, i, .Cols.Fixed, i, .Cols.Count - 1, .Styles.Normal.BackColor)
                                End If
                            Else
                                If nRow Mod 2 = 0 Then
                                    SetGridBackColorOLE(gridList, i, .Cols.Fixed, i, .Cols.Count - 1, glGridColorAltenate)
                                Else
                                    SetGridBackColor(gridList, i, .Cols.Fixed, i, .Cols.Count - 1, .Styles.Normal.BackColor)
                                End If
                                ' Only 14-character codes are checked with IsWood. For those, the
                                ' HC cell is recoloured after the band is painted, so the band
                                ' does not cover it.
                                If IsWood(sCode) Then
                                    SetGridBackColorOLE(gridList, i, .Cols("HC").Index, glGridColorNotEditable)
                                End If
                            End If
                        End If
                    Next
                Case Else
                    For i = .Rows.Fixed To .Rows.Count - 1
                        If .Rows(i).Visible Then
                            nRow = nRow + 1
                            If nRow Mod 2 = 0 Then
                                SetGridBackColorOLE(gridList, i, .Cols.Fixed, i, .Cols.Count - 1, glGridColorAltenate)
                            Else
                                SetGridBackColor(gridList, i, .Cols.Fixed, i, .Cols.Count - 1, .Styles.Normal.BackColor)
                            End If
                        End If
                    Next
                End Select

                ' Every kind gets '*' in column 0 of the last row.
                .Item(.Rows.Count - 1, 0) = "*"
                'プリントなので1重線の事もある'2006.09.19
                If geCriKind = genumCriKind.ePref OrElse geCriKind = genumCriKind.ePack Then
                    ' The row is hidden by setting both its height to 0 and Visible to False.
                    .Rows(.Rows.Count - 1).Height = 0
                    .Rows(.Rows.Count - 1).Visible = False
                End If

            End If

        End With

GridRowNumber_ERR:
        If (Err.Number <> 0) Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "GridRowNumber")
            End If
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Sets the text colour of one gridList row from the length of its Code. Lengths 10 and 15 use
    ''' the normal colour, 11 depends on cStand, 12 uses glColorUser, 14 uses glColorKen, and any
    ''' other length uses a fixed literal colour.
    ''' </summary>
    Private Sub RowForeColor(ByRef lRow As Integer)
        On Error Resume Next

        With gridList
            Select Case Len(.Item(lRow, "Code"))
                Case 10, 15
                    SetGridForeColor(gridList, lRow, .Cols.Fixed, lRow, .Cols.Count - 1, .Styles.Normal.ForeColor)
                    '機械リースの中古
                Case 11
                    ' For 11-character codes, a '⇒' anywhere in cStand selects glColorArrow;
                    ' otherwise glColorLand is used.
                    If InStr(ThatsNull(.Item(lRow, "cStand")), "⇒") > 0 Then
                        '使用中
                        SetGridForeColorOLE(gridList, lRow, .Cols.Fixed, lRow, .Cols.Count - 1, glColorArrow)
                    Else
                        '普通の色に戻す
                        SetGridForeColorOLE(gridList, lRow, .Cols.Fixed, lRow, .Cols.Count - 1, glColorLand)
                    End If
                Case 12
                    SetGridForeColorOLE(gridList, lRow, .Cols.Fixed, lRow, .Cols.Count - 1, glColorUser)
                Case 14
                    '14は特別
                    SetGridForeColorOLE(gridList, lRow, .Cols.Fixed, lRow, .Cols.Count - 1, glColorKen) '濃緑
                ' An empty code has length 0 and lands in this case.
                Case Else
                    SetGridForeColorOLE(gridList, lRow, .Cols.Fixed, lRow, .Cols.Count - 1, &H808080)
            End Select
        End With

RowForeColor_ERR:
        If (Err.Number <> 0) Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "RowForeColor")
            End If
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Returns whether the category of a gridList row's code is switched on in the bit mask
    ''' mnFilter. Bit 1 covers codes of 10 or 15 characters, bit 2 covers 11, bit 4 covers 12 and
    ''' bit 8 covers 14. For example, mnFilter 5 lets through lengths 10, 15 and 12. Other lengths,
    ''' and a grid with no Code column, give False.
    ''' </summary>
    Private Function GetRowFilter(ByRef Row As Integer) As Boolean
        On Error Resume Next

        If gridList.Cols("Code") Is Nothing Then Return False
        With gridList
            Select Case Len(.Item(Row, "Code"))
                Case 10, 15
                    GetRowFilter = ((mnFilter And 1) = 1)
                Case 11
                    GetRowFilter = ((mnFilter And 2) = 2)
                    ' In staff mode, an 11-character row whose cStand contains '⇒' gives False
                    ' even when bit 2 is set.
                    If GetRowFilter = True Then
                        '使用中の中古機械リース
                        If (InStr(ThatsNull(.Item(Row, "cStand")), "⇒") > 0 And gbStaffMode = True) Then
                            GetRowFilter = False
                        End If
                    End If
                Case 12
                    GetRowFilter = ((mnFilter And 4) = 4)
                Case 14
                    GetRowFilter = ((mnFilter And 8) = 8)
            End Select
        End With
        Exit Function

GetRowFilter_ERR:
        If (Err.Number <> 0) Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "GetRowFilter")
            End If
            Err.Clear()
        End If

    End Function

End Class
