' Copies three linked C1FlexGrid grids into gclsDataHead records, and clears those grids.
' GridHead0 has one row per item, holding its codes, levels, name, standard and unit. GridHead1
' and GridHead2 have two rows per item: item row n is read from their rows n*2-1 and n*2. Both
' save routines call gclsDataHead.Add and then assign fields, so each assignment fills the record
' just added. gSetPos sets how far down the rows are saved, and ClearGridHead resets gSetPos(1) so
' a later gSave_工種内訳書 sees an emptied range.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid


Partial Friend Class FormHead
    Inherits System.Windows.Forms.Form

    Public Sub ClearGridHead()
        ' Resume Next lets each later clear still run if an earlier one fails, and the final
        ' Err.Clear means callers never see the error.
        On Error Resume Next
        ' gSave_工種内訳書 uses gSetPos(1) as its inclusive last row, so resetting it here bounds the
        ' next save to row 1.
        gSetPos(1) = 1
        ' Only the content of non-fixed cells is cleared, from the first scrollable row and column
        ' to the last; fixed headers and formatting stay.
        GridHead0.Clear(ClearFlags.Content, GridHead0.Rows.Fixed, GridHead0.Cols.Fixed, GridHead0.Rows.Count - 1, GridHead0.Cols.Count - 1)
        GridHead1.Clear(ClearFlags.Content, GridHead1.Rows.Fixed, GridHead1.Cols.Fixed, GridHead1.Rows.Count - 1, GridHead1.Cols.Count - 1)
        GridHead2.Clear(ClearFlags.Content, GridHead2.Rows.Fixed, GridHead2.Cols.Fixed, GridHead2.Rows.Count - 1, GridHead2.Cols.Count - 1)
        ' Merged ranges are reset on GridHead0 only; GridHead1 and GridHead2 keep theirs.
        GridHead0.MergedRanges.Clear()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Replaces all stored records for nHeadNo with one record per GridHead0 row, from just after
    ''' the -1 marker row up to gSetPos(1) inclusive. The first error stops the loop and shows a
    ''' message, and records already added stay added.
    ''' </summary>
    Public Sub gSave_工種内訳書(ByVal nHeadNo As Integer)
        On Error GoTo L1
        ' Deleting comes before any Add, so if the loop fails, the old records for nHeadNo are
        ' already gone.
        gclsDataHead.DeleteHeadNo(nHeadNo, -999999)

        Dim nStart As Short
        Dim nRowList As Short
        Dim nKouNo As Integer
        Dim nCol1 As Short

        nRowList = -1
        ' Searches column 2 from row 0 for the exact text "-1" without wrapping, and returns -1
        ' when none is found. For example, a marker at row 4 makes saving start at row 5. With no
        ' marker, saving starts at the first non-fixed row.
        nRowList = GridHead0.FindRow(CStr(-1), 0, 2, True, True, False)
        If nRowList <> -1 Then
            nRowList = nRowList + 1
        Else
            nRowList = GridHead0.Rows.Fixed
        End If

        ' Rows outside the code ranges get numbers in sequence from 50003. For example, the first
        ' two such rows receive 50003 and 50004, whatever rows lie between them.
        nKouNo = 50003
        ' Both ends are inclusive and nStart is a Short, so gSetPos(1) must fit that type.
        For nStart = nRowList To gSetPos(1) Step 1
            gclsDataHead.Add()
            gclsDataHead.HeadNo = nHeadNo
            gclsDataHead.ID = nStart
            gclsDataHead.表示 = GridHead0.Rows(nStart).Visible

            ' When the cell holds text, the ranges compare as strings, so a value like "15" also
            ' falls in "1100" To "1998". Matching rows keep their own column-1 code.
            Select Case GridHead0(nStart, 2)
                Case "1100" To "1998", "2100" To "2998", "3100" To "3998"
                    gclsDataHead.Code = GridHead0(nStart, 1)
                Case Else
                    gclsDataHead.Code = nKouNo
                    nKouNo = nKouNo + 1
            End Select
            gclsDataHead.ReCode = GridHead0(nStart, 2)
            gclsDataHead.NowCode = GridHead0(nStart, 3)
            ' The cell's UserData is saved as NewReCode, separately from the visible column-2 text
            ' stored as ReCode.
            gclsDataHead.NewReCode = CStr(GridHead0.GetCellRange(nStart, 2).UserData)
            gclsDataHead.Level0 = GridHead0(nStart, 4)
            gclsDataHead.Level1 = GridHead0(nStart, 5)
            gclsDataHead.Level2 = GridHead0(nStart, 6)

            gclsDataHead.Level3 = GridHead0(nStart, 7)
            gclsDataHead.hName = GridHead0(nStart, 8)
            gclsDataHead.hStand = GridHead0(nStart, 9)
            gclsDataHead.hUnit = GridHead0(nStart, 10)

            ' nCol1 runs 0 to 3 to pick the column set, while field names carry suffixes 1 to 4.
            ' For nStart = 5, the first seven fields read GridHead1 row 9 and the rest read row
            ' 10.
            For nCol1 = 0 To 3 Step 1
                gclsDataHead.SetData("Quantity" & nCol1 + 1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.eQuant1, nCol1)))
                gclsDataHead.SetData("Price" & nCol1 + 1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.ePrice1, nCol1)))
                gclsDataHead.SetData("Total" & nCol1 + 1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, nCol1)))
                gclsDataHead.SetData("FPrice" & nCol1 + 1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.eFPrice1, nCol1)))
                gclsDataHead.SetData("FTotal" & nCol1 + 1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.eFTotal1, nCol1)))
                gclsDataHead.SetData("SPrice" & nCol1 + 1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.eSPrice1, nCol1)))
                gclsDataHead.SetData("STotal" & nCol1 + 1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.eSTotal1, nCol1)))
                ' The second row of the pair reuses the Price, Total, FPrice and FTotal column
                ' indexes, so Z and K values sit directly below their first-row counterparts.
                gclsDataHead.SetData("ZPrice" & nCol1 + 1, GridHead1(nStart * 2 - 0, GetColHead1(GEnumColHead1Index.ePrice1, nCol1)))
                gclsDataHead.SetData("ZTotal" & nCol1 + 1, GridHead1(nStart * 2 - 0, GetColHead1(GEnumColHead1Index.eTotal1, nCol1)))
                gclsDataHead.SetData("KPrice" & nCol1 + 1, GridHead1(nStart * 2 - 0, GetColHead1(GEnumColHead1Index.eFPrice1, nCol1)))
                gclsDataHead.SetData("KTotal" & nCol1 + 1, GridHead1(nStart * 2 - 0, GetColHead1(GEnumColHead1Index.eFTotal1, nCol1)))
                gclsDataHead.SetData("UKPrice" & nCol1 + 1, GridHead1(nStart * 2 - 0, GetColHead1(GEnumColHead1Index.eUKPrice1, nCol1)))
                gclsDataHead.SetData("UGPrice" & nCol1 + 1, GridHead1(nStart * 2 - 0, GetColHead1(GEnumColHead1Index.eUGPrice1, nCol1)))
            Next

            ' Only the first row of each GridHead2 pair is read, across columns 3 to 15.
            gclsDataHead.Outline1 = GridHead2(nStart * 2 - 1, 3)
            gclsDataHead.Outline2 = GridHead2(nStart * 2 - 1, 4)
            gclsDataHead.Outline3 = GridHead2(nStart * 2 - 1, 5)
            gclsDataHead.Outline4 = GridHead2(nStart * 2 - 1, 6)
            gclsDataHead.Outline5 = GridHead2(nStart * 2 - 1, 7)
            gclsDataHead.Outline6 = GridHead2(nStart * 2 - 1, 8)
            gclsDataHead.Outline7 = GridHead2(nStart * 2 - 1, 9)
            gclsDataHead.Outline8 = GridHead2(nStart * 2 - 1, 10)
            gclsDataHead.hStand1 = GridHead2(nStart * 2 - 1, 11)

            gclsDataHead.hStand2 = GridHead2(nStart * 2 - 1, 12)

            gclsDataHead.UserCode = GridHead2(nStart * 2 - 1, 13)

            gclsDataHead.Reference = GridHead2(nStart * 2 - 1, 14)

            gclsDataHead.Makeday = GridHead2(nStart * 2 - 1, 15)

        Next

L1:
        ' L1 is reached both after an error and after a normal finish, so Err.Number tells the two
        ' apart.
        If Err.Number <> 0 Then
            MsgBox("データの保存に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
            Err.Clear()

        End If
    End Sub

    ''' <summary>
    ''' Unlike gSave_工種内訳書, this routine deletes nothing first. It saves rows 1 up to
    ''' gSetPos(eTaget)-1, which excludes the gSetPos row, and stores the string sFieldCode as
    ''' HeadNo.
    ''' </summary>
    Private Sub SaveGridHeadDetail(ByRef sFieldCode As String, ByRef eTaget As GEnumOptMain)
        Dim nStart As Integer
        Dim nCol1 As Short
        Dim nDataNum As Short

        On Error GoTo L1

        ' nDataNum grows by 3 per target value: eTaget 1 gives 0, 2 gives 3 and 3 gives 6. Only
        ' results below 6 also save the UKPrice and UGPrice fields.
        nDataNum = (eTaget - 1) * 3

        For nStart = 1 To gSetPos(eTaget) - 1 Step 1
            'Head
            gclsDataHead.Add()
            gclsDataHead.HeadNo = sFieldCode
            gclsDataHead.ID = nStart
            With GridHead0
                ' For eKousyu the flag is stored inverted, so a visible row saves 表示 = False. For
                ' other targets 表示 is not assigned here.
                If eTaget = GEnumOptMain.eKousyu Then
                    If .Rows(nStart).Visible = True Then
                        gclsDataHead.表示 = False
                    Else
                        gclsDataHead.表示 = True
                    End If

                End If
                ' The "Code" column is looked up by key. When its value passed through ThatsNull
                ' has length zero, the blank-row code from gtCriCodeRange.通常単価.空白行 is stored
                ' instead.
                If Len(ThatsNull(GridHead0.Item(nStart, "Code"))) <> 0 Then
                    gclsDataHead.Code = GridHead0.Item(nStart, "Code")
                Else

                    gclsDataHead.Code = gtCriCodeRange.通常単価.空白行

                End If
                gclsDataHead.ReCode = GridHead0(nStart, 2)
                gclsDataHead.NewReCode = CStr(GridHead0.GetCellRange(nStart, 2).UserData)
                gclsDataHead.NowCode = GridHead0(nStart, 3)
                gclsDataHead.Level0 = GridHead0(nStart, 4) '*** H15 Level0 Add
                gclsDataHead.Level1 = GridHead0(nStart, 5) '*** H15 Level0 Add
                gclsDataHead.Level2 = GridHead0(nStart, 6) '*** H15 Level0 Add
                gclsDataHead.Level3 = GridHead0(nStart, 7) '*** H15 Level0 Add
                gclsDataHead.hName = GridHead0(nStart, 8)
                gclsDataHead.hStand = GridHead0(nStart, 9)
                gclsDataHead.hUnit = GridHead0(nStart, 10)
            End With

            With GridHead1
                ' Same two-row mapping as in gSave_工種内訳書, but the loop runs 1 to 4 and subtracts 1
                ' to get the column set.
                For nCol1 = 1 To 4 Step 1
                    gclsDataHead.SetData("Quantity" & nCol1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.eQuant1, nCol1 - 1)))
                    gclsDataHead.SetData("Price" & nCol1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.ePrice1, nCol1 - 1)))
                    gclsDataHead.SetData("Total" & nCol1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, nCol1 - 1)))
                    gclsDataHead.SetData("FPrice" & nCol1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.eFPrice1, nCol1 - 1)))
                    gclsDataHead.SetData("FTotal" & nCol1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.eFTotal1, nCol1 - 1)))
                    gclsDataHead.SetData("SPrice" & nCol1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.eSPrice1, nCol1 - 1)))
                    gclsDataHead.SetData("STotal" & nCol1, GridHead1(nStart * 2 - 1, GetColHead1(GEnumColHead1Index.eSTotal1, nCol1 - 1)))
                    gclsDataHead.SetData("ZPrice" & nCol1, GridHead1(nStart * 2 - 0, GetColHead1(GEnumColHead1Index.ePrice1, nCol1 - 1)))
                    gclsDataHead.SetData("ZTotal" & nCol1, GridHead1(nStart * 2 - 0, GetColHead1(GEnumColHead1Index.eTotal1, nCol1 - 1)))
                    gclsDataHead.SetData("KPrice" & nCol1, GridHead1(nStart * 2 - 0, GetColHead1(GEnumColHead1Index.eFPrice1, nCol1 - 1)))
                    gclsDataHead.SetData("KTotal" & nCol1, GridHead1(nStart * 2 - 0, GetColHead1(GEnumColHead1Index.eFTotal1, nCol1 - 1)))
                    'First版以外の時.
                    If nDataNum < 6 Then 'First版以外の時
                        gclsDataHead.SetData("UKPrice" & nCol1, GridHead1(nStart * 2 - 0, GetColHead1(GEnumColHead1Index.eUKPrice1, nCol1 - 1)))
                        gclsDataHead.SetData("UGPrice" & nCol1, GridHead1(nStart * 2 - 0, GetColHead1(GEnumColHead1Index.eUGPrice1, nCol1 - 1)))
                    End If
                Next
            End With

            With GridHead2
                gclsDataHead.Outline1 = GridHead2(nStart * 2 - 1, 3)
                gclsDataHead.Outline2 = GridHead2(nStart * 2 - 1, 4)
                gclsDataHead.Outline3 = GridHead2(nStart * 2 - 1, 5)
                gclsDataHead.Outline4 = GridHead2(nStart * 2 - 1, 6)
                gclsDataHead.Outline5 = GridHead2(nStart * 2 - 1, 7)
                gclsDataHead.Outline6 = GridHead2(nStart * 2 - 1, 8)
                gclsDataHead.Outline7 = GridHead2(nStart * 2 - 1, 9)
                gclsDataHead.Outline8 = GridHead2(nStart * 2 - 1, 10)
                gclsDataHead.hStand1 = GridHead2(nStart * 2 - 1, 11)
                gclsDataHead.hStand2 = GridHead2(nStart * 2 - 1, 12)
                gclsDataHead.UserCode = GridHead2(nStart * 2 - 1, 13)
                gclsDataHead.Reference = GridHead2(nStart * 2 - 1, 14)
                gclsDataHead.Makeday = GridHead2(nStart * 2 - 1, 15)
            End With

        Next

L1:
        ' As above, L1 runs on normal completion too, and only a set Err.Number shows the failure
        ' message. Records added before the failing row remain.
        If Err.Number <> 0 Then
            MsgBox("データの保存に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
            Err.Clear()

        End If

    End Sub

End Class
