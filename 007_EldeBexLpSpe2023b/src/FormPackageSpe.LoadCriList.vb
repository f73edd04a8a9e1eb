' Fills a FlexGrid with candidate rows built from delimited code lists held in the per-object
' settings in mudObjects. LoadCriList handles a Chr(1)-separated list and appends to the grid.
' LoadCriList2 clears the grid and loads one entry whose code part may be a comma list. Both first
' call LoadCriListAddSameData, which inserts the related codes from Cri_Same into the list. They
' then build a cache with GetCriCache and resolve each code through GetCriDetail2, except the
' NEWCODE; and NOTHING; markers, which become literal rows. The grid Tag holds "LOADING" while
' rows are written.
Imports C1.Win.C1FlexGrid
Imports EldeBex.LpSpe2023b.ModuleSpeProc


Partial Public Class FormPackageSpe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends rows to the grid of object nIndex; it does not reset Rows.Count first. Each list
    ''' entry gives zero or more rows depending on its marker or its cache lookup. The grid may be
    ''' resized afterwards when same codes were added.
    ''' </summary>
    Private Sub LoadCriList(ByVal nIndex As Integer)

        ' Any failing statement is skipped and execution goes on, so a malformed entry can leave a
        ' half-filled row; the error is cleared at the end.
        On Error Resume Next
        Dim c1Grid As C1.Win.C1FlexGrid.C1FlexGrid = mudObjects(nIndex).objSelf

        Dim sCriLists() As String, sCriCodes() As String
        Dim sCriCode As String
        Dim sAnswerTextTemp As String = "", sTargetCodeTemp As String = "", sAnswerStandTemp As String = "", sNewStandardCodeTemp As String = ""

        Dim r As Integer
        Dim sCacheText As String
        Dim nAddData As Boolean

        ' Marks the grid as being filled until the Tag is reset after the rows and sort order are
        ' written.
        c1Grid.Tag = "LOADING"

        sCriLists = mudObjects(nIndex).sCriList.Split(Chr(1))

        ' Runs before the cache is built so that inserted same codes are part of the cache lookup;
        ' sCriLists is passed ByRef and grows in place.
        nAddData = LoadCriListAddSameData(sCriLists, nIndex)

        ' Clone gives GetCriCache a shallow copy, so the array iterated below is not the one
        ' handed to it.
        Dim dtCache As DataTable = GetCriCache(sCriLists.Clone)

        For rIndex As Integer = 0 To sCriLists.GetUpperBound(0)
            If sCriLists(rIndex).Length > 0 Then

                If sCriLists(rIndex).Contains("|") = True Then
                    sCriCodes = sCriLists(rIndex).Split("|")

                    sCriCode = sCriCodes(0) : sAnswerTextTemp = ""
                    ' Field positions come from the object's column settings; -1 disables a field,
                    ' and an index past the last field leaves it empty. For example, with
                    ' AnswerText column 1, "C1|yes" gives answer text "yes".
                    If mudObjects(nIndex).nCriListAnswerTextCol > -1 AndAlso sCriCodes.GetUpperBound(0) >= mudObjects(nIndex).nCriListAnswerTextCol Then
                        sAnswerTextTemp = sCriCodes(mudObjects(nIndex).nCriListAnswerTextCol)
                    Else
                        sAnswerTextTemp = ""
                    End If

                    sTargetCodeTemp = ""
                    If mudObjects(nIndex).nCriListTargetCodeCol > -1 AndAlso sCriCodes.GetUpperBound(0) >= mudObjects(nIndex).nCriListTargetCodeCol Then
                        sTargetCodeTemp = sCriCodes(mudObjects(nIndex).nCriListTargetCodeCol)
                    Else
                        sTargetCodeTemp = ""
                    End If

                    sAnswerStandTemp = ""
                    If mudObjects(nIndex).nCriListAnswerStandCol > -1 AndAlso sCriCodes.GetUpperBound(0) >= mudObjects(nIndex).nCriListAnswerStandCol Then
                        sAnswerStandTemp = sCriCodes(mudObjects(nIndex).nCriListAnswerStandCol)
                    Else
                        sAnswerStandTemp = ""
                    End If

                    sNewStandardCodeTemp = ""
                    If mudObjects(nIndex).nCriListNewStandardCodeCol > -1 AndAlso sCriCodes.GetUpperBound(0) >= mudObjects(nIndex).nCriListNewStandardCodeCol Then
                        sNewStandardCodeTemp = sCriCodes(mudObjects(nIndex).nCriListNewStandardCodeCol)
                    Else
                        sNewStandardCodeTemp = ""
                    End If

                Else
                    ' A bare entry is only a code and carries no extra fields.
                    sCriCode = sCriLists(rIndex)

                    sAnswerTextTemp = ""
                    sTargetCodeTemp = ""
                    sAnswerStandTemp = ""
                    sNewStandardCodeTemp = ""

                End If

                ' The marker test is case-insensitive because the code is upper-cased first.
                If sCriCode.ToUpper.IndexOf("NEWCODE;") > -1 Then
                    Dim sNewCodes() As String

                    sNewCodes = sCriCode.Split(";")
                    ' Padding to five elements lets indices 1 to 4 be read even from a short entry
                    ' such as "NEWCODE;name"; the missing elements are Nothing.
                    ReDim Preserve sNewCodes(4)

                    ' 検索コード(仕様上は"*"が含まれる標準様式コードが想定される)
                    ' ※標準様式名称登録がある場合は、標準様式名称に含まれる小分類表示コードが検索コードとして返る
                    ' 小分類表示コード
                    ' 小分類名称
                    ' 小分類規格
                    ' 小分類単位
                    ' 設計単価
                    Dim sTargetStandardCode As String = mudObjects(nIndex).sTargetStandardCode
                    ' The object's own target standard code takes priority, and the entry's
                    ' target-code field is used only when that is empty.
                    If sTargetStandardCode.Length = 0 Then
                        sTargetStandardCode = sTargetCodeTemp
                    End If

                    ' The Cri_PackageStand table is read again for every NEWCODE entry and
                    ' disposed after the conversion.
                    Using dtParStand As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri_PackageStand")
                        sTargetStandardCode = GetLandCodeFromStandardCode(sTargetStandardCode, dtParStand)
                    End Using
                    c1Grid.Rows.Count = c1Grid.Rows.Count + 1
                    r = c1Grid.Rows.Count - 1

                    ' EDIT 2 and INDEX "9998" set this row apart from cache rows, which have an
                    ' empty EDIT and a numeric index.
                    c1Grid.Item(r, "EDIT") = 2
                    c1Grid.Item(r, "INDEX") = "9998"
                    c1Grid.Item(r, "CODE") = sTargetStandardCode
                    c1Grid.Item(r, "NAME") = sNewCodes(1)
                    c1Grid.Item(r, "STAND") = sNewCodes(2)
                    c1Grid.Item(r, "UNIT") = sNewCodes(3)
                    c1Grid.Item(r, "PRICE") = GetNumFormat(sNewCodes(4))

                    c1Grid.Item(r, "ANSWERTEXT") = sAnswerTextTemp
                    c1Grid.Item(r, "TARGETCODE") = sTargetCodeTemp
                    c1Grid.Item(r, "ANSWERSTAND") = sAnswerStandTemp
                    c1Grid.Item(r, "NEWSTANDARDCODE") = sNewStandardCodeTemp

                ElseIf sCriCode.ToUpper.IndexOf("NOTHING;") > -1 Then
                    Dim sNewCodes() As String

                    sNewCodes = sCriCode.Split(";")
                    ' Padding to two elements lets sNewCodes(1) be read even when nothing follows
                    ' "NOTHING;".
                    ReDim Preserve sNewCodes(1)

                    c1Grid.Rows.Count = c1Grid.Rows.Count + 1
                    r = c1Grid.Rows.Count - 1

                    c1Grid.Item(r, "EDIT") = ""
                    c1Grid.Item(r, "INDEX") = "9999"
                    c1Grid.Item(r, "CODE") = "NOTHING"
                    c1Grid.Item(r, "NAME") = sNewCodes(1)
                    ' For this marker the answer text is shown in the STAND column as well as in
                    ' ANSWERTEXT.
                    c1Grid.Item(r, "STAND") = sAnswerTextTemp
                    c1Grid.Item(r, "UNIT") = ""
                    c1Grid.Item(r, "PRICE") = ""
                    c1Grid.Item(r, "ANSWERTEXT") = sAnswerTextTemp
                    c1Grid.Item(r, "TARGETCODE") = sTargetCodeTemp
                    c1Grid.Item(r, "ANSWERSTAND") = sAnswerStandTemp
                    c1Grid.Item(r, "NEWSTANDARDCODE") = sNewStandardCodeTemp

                    ' Custom merging is switched on only when a NOTHING row exists;
                    ' SetGridMergeRange below sets the ranges.
                    c1Grid.AllowMerging = AllowMergingEnum.Custom
                Else

                    sCacheText = GetCriDetail2(dtCache, sCriCode, True)

                    Dim sParam() As String

                    sParam = Split(sCacheText, gsSep)
                    ' The cache text is a flat run of six-field groups (index, code, name,
                    ' standard, unit, price); an upper bound of at least 5 means at least one full
                    ' group.
                    If UBound(sParam) >= 5 Then
                        For I As Integer = 0 To UBound(sParam) Step 6
                            ' Only groups whose code is 10, 11, 12 or 14 characters long become
                            ' rows; Continue For skips to the next group.
                            Select Case Len(sParam(I + 1))
                                Case 10, 11, 12, 14
                                Case Else
                                    Continue For
                            End Select

                            ' An empty index is stored as "0".
                            If Len(sParam(I)) = 0 Then sParam(I) = "0"

                            c1Grid.Rows.Count = c1Grid.Rows.Count + 1
                            r = c1Grid.Rows.Count - 1

                            c1Grid.Item(r, "EDIT") = ""
                            c1Grid.Item(r, "INDEX") = sParam(I)
                            c1Grid.Item(r, "CODE") = sParam(I + 1)
                            c1Grid.Item(r, "NAME") = sParam(I + 2)
                            c1Grid.Item(r, "STAND") = sParam(I + 3)
                            c1Grid.Item(r, "UNIT") = sParam(I + 4)
                            c1Grid.Item(r, "PRICE") = GetNumFormat(sParam(I + 5))

                            c1Grid.Item(r, "ANSWERTEXT") = sAnswerTextTemp
                            c1Grid.Item(r, "TARGETCODE") = sTargetCodeTemp
                            c1Grid.Item(r, "ANSWERSTAND") = sAnswerStandTemp
                            c1Grid.Item(r, "NEWSTANDARDCODE") = sNewStandardCodeTemp
                        Next
                    End If
                End If
            End If
        Next

        SetGridEnabledColor(c1Grid, c1Grid.Enabled)
        SetGridMergeRange(c1Grid)

        ' SORTORDER records each row's position in load order, counted from the first fixed row
        ' index.
        For rIndex As Integer = c1Grid.Rows.Fixed To c1Grid.Rows.Count - 1
            c1Grid.Item(rIndex, "SORTORDER") = rIndex
        Next

        c1Grid.Tag = ""

        dtCache.Dispose()
        ' The height is adjusted only when LoadCriListAddSameData inserted entries and the
        ' object's nCriRows setting is below 10.
        If nAddData = True Then
            If mudObjects(nIndex).nCriRows < 10 Then
                If c1Grid.Rows.Count - c1Grid.Rows.Fixed > mudObjects(nIndex).nCriRows Then

                    Dim nHi As Integer = c1Grid.Rows.Count - c1Grid.Rows.Fixed

                    If nHi > 10 Then
                        nHi = 10
                    End If

                    ' Shows up to 10 data rows plus one row of header height, plus the border. For
                    ' example, 12 rows with nCriRows 5 gives nHi 10; with a row height of 20 and a
                    ' 4-pixel border, the height is 11*20+4+1 = 225.
                    c1Grid.Height = CInt(((nHi + 1) * c1Grid.Rows(0).HeightDisplay)) + (c1Grid.Height - c1Grid.ClientSize.Height) + 1

                End If
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Replaces the grid content with rows for a single entry, sCriText. Its code part may list
    ''' several codes separated by commas. The NOTHING; marker is not handled here.
    ''' </summary>
    Private Sub LoadCriList2(ByVal nIndex As Integer, ByVal sCriText As String)

        On Error Resume Next

        Dim c1Grid As C1.Win.C1FlexGrid.C1FlexGrid = mudObjects(nIndex).objSelf

        Dim sCriCodes() As String
        Dim sCriCode As String
        Dim sAnswerStandTemps() As String
        Dim sAnswerTextTemp As String = "", sTargetCodeTemp As String = "", sAnswerStandTemp As String = "", sNewStandardCodeTemp As String = ""


        Dim r As Integer
        Dim sCacheText As String

        c1Grid.Tag = "LOADING"

        ' Existing data rows are removed before anything is checked, so "-" or an empty text
        ' leaves an empty grid.
        c1Grid.Rows.Count = c1Grid.Rows.Fixed

        If sCriText = "-" OrElse sCriText = "" Then
            c1Grid.Tag = ""
            Exit Sub
        End If

        If sCriText.Length > 0 Then

            If sCriText.Contains("|") = True Then
                sCriCodes = sCriText.Split("|")

                sCriCode = sCriCodes(0) : sAnswerTextTemp = ""
                If mudObjects(nIndex).nCriListAnswerTextCol > -1 AndAlso sCriCodes.GetUpperBound(0) >= mudObjects(nIndex).nCriListAnswerTextCol Then
                    sAnswerTextTemp = sCriCodes(mudObjects(nIndex).nCriListAnswerTextCol)
                Else
                    sAnswerTextTemp = ""
                End If

                sTargetCodeTemp = ""
                If mudObjects(nIndex).nCriListTargetCodeCol > -1 AndAlso sCriCodes.GetUpperBound(0) >= mudObjects(nIndex).nCriListTargetCodeCol Then
                    sTargetCodeTemp = sCriCodes(mudObjects(nIndex).nCriListTargetCodeCol)
                Else
                    sTargetCodeTemp = ""
                End If

                sAnswerStandTemp = ""
                If mudObjects(nIndex).nCriListAnswerStandCol > -1 AndAlso sCriCodes.GetUpperBound(0) >= mudObjects(nIndex).nCriListAnswerStandCol Then
                    sAnswerStandTemp = sCriCodes(mudObjects(nIndex).nCriListAnswerStandCol)
                Else
                    sAnswerStandTemp = ""
                End If

                sNewStandardCodeTemp = ""
                If mudObjects(nIndex).nCriListNewStandardCodeCol > -1 AndAlso sCriCodes.GetUpperBound(0) >= mudObjects(nIndex).nCriListNewStandardCodeCol Then
                    sNewStandardCodeTemp = sCriCodes(mudObjects(nIndex).nCriListNewStandardCodeCol)
                Else
                    sNewStandardCodeTemp = ""
                End If

            Else
                sCriCode = sCriText

                sAnswerTextTemp = ""
                sTargetCodeTemp = ""
                sAnswerStandTemp = ""
                sNewStandardCodeTemp = ""
            End If

            ' A code part without a comma becomes a one-element array so the same loop serves both
            ' forms.
            If sCriCode.IndexOf(",") = -1 Then
                ReDim sCriCodes(0)
                sCriCodes(0) = sCriCode
            Else
                sCriCodes = sCriCode.Split(",")
            End If

            ' The Boolean result is ignored here; only the in-place growth of sCriCodes is used,
            ' and the answer-stand array below is sized to that grown length.
            LoadCriListAddSameData(sCriCodes, nIndex)

            Dim dtCache As DataTable = GetCriCache(sCriCodes.Clone)

            ' A single answer stand is copied to every code; a comma list is matched by position
            ' and then truncated or padded with Nothing. For example, codes "A,B,C" with stand
            ' "x,y" give x, y and Nothing.
            If sAnswerStandTemp.IndexOf(",") = -1 Then
                ReDim sAnswerStandTemps(sCriCodes.Length - 1)
                For i As Integer = 0 To sAnswerStandTemps.Length - 1
                    sAnswerStandTemps(i) = sAnswerStandTemp
                Next
            Else
                sAnswerStandTemps = sAnswerStandTemp.Split(",")
                ReDim Preserve sAnswerStandTemps(sCriCodes.Length - 1)
            End If


            For rIndex As Integer = 0 To sCriCodes.GetUpperBound(0)

                ' Any entry without the NEWCODE; marker goes through the cache lookup, which uses
                ' the same six-field layout and code-length filter as LoadCriList.
                If sCriCodes(rIndex).ToUpper.IndexOf("NEWCODE;") = -1 Then

                    sCacheText = GetCriDetail2(dtCache, sCriCodes(rIndex), True)

                    Dim sParam() As String

                    sParam = Split(sCacheText, gsSep)
                    If UBound(sParam) >= 5 Then
                        For I As Integer = 0 To UBound(sParam) Step 6
                            Select Case Len(sParam(I + 1))
                                Case 10, 11, 12, 14
                                Case Else
                                    Continue For
                            End Select

                            If Len(sParam(I)) = 0 Then sParam(I) = "0"

                            c1Grid.Rows.Count = c1Grid.Rows.Count + 1
                            r = c1Grid.Rows.Count - 1

                            c1Grid.Item(r, "EDIT") = ""
                            c1Grid.Item(r, "INDEX") = sParam(I)
                            c1Grid.Item(r, "CODE") = sParam(I + 1)
                            c1Grid.Item(r, "NAME") = sParam(I + 2)
                            c1Grid.Item(r, "STAND") = sParam(I + 3)
                            c1Grid.Item(r, "UNIT") = sParam(I + 4)
                            c1Grid.Item(r, "PRICE") = GetNumFormat(sParam(I + 5))

                            c1Grid.Item(r, "ANSWERTEXT") = sAnswerTextTemp
                            c1Grid.Item(r, "TARGETCODE") = sTargetCodeTemp
                            ' Each code's rows get the answer stand at that code's position.
                            c1Grid.Item(r, "ANSWERSTAND") = sAnswerStandTemps(rIndex)
                            c1Grid.Item(r, "NEWSTANDARDCODE") = sNewStandardCodeTemp
                        Next
                    End If
                Else
                    Dim sNewCodes() As String

                    sNewCodes = sCriCodes(rIndex).Split(";")
                    ReDim Preserve sNewCodes(4)

                    ' 検索コード(仕様上は"*"が含まれる標準様式コードが想定される)
                    ' ※標準様式名称登録がある場合は、標準様式名称に含まれる小分類表示コードが検索コードとして返る
                    ' 小分類表示コード
                    ' 小分類名称
                    ' 小分類規格
                    ' 小分類単位
                    ' 設計単価
                    Dim sTargetStandardCode As String = mudObjects(nIndex).sTargetStandardCode
                    If sTargetStandardCode.Length = 0 Then
                        sTargetStandardCode = sTargetCodeTemp
                    End If

                    Using dtParStand As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri_PackageStand")
                        sTargetStandardCode = GetLandCodeFromStandardCode(sTargetStandardCode, dtParStand)
                    End Using

                    c1Grid.Rows.Count = c1Grid.Rows.Count + 1
                    r = c1Grid.Rows.Count - 1

                    c1Grid.Item(r, "EDIT") = 2
                    ' Here the NEWCODE row gets INDEX "9999", while LoadCriList uses "9998" for
                    ' it.
                    c1Grid.Item(r, "INDEX") = "9999"
                    c1Grid.Item(r, "CODE") = sTargetStandardCode
                    c1Grid.Item(r, "NAME") = sNewCodes(1)
                    c1Grid.Item(r, "STAND") = sNewCodes(2)
                    c1Grid.Item(r, "UNIT") = sNewCodes(3)
                    c1Grid.Item(r, "PRICE") = GetNumFormat(sNewCodes(4))

                    c1Grid.Item(r, "ANSWERTEXT") = sAnswerTextTemp
                    c1Grid.Item(r, "TARGETCODE") = sTargetCodeTemp
                    ' The NEWCODE row stores the whole answer-stand text, not the per-position
                    ' value.
                    c1Grid.Item(r, "ANSWERSTAND") = sAnswerStandTemp
                    c1Grid.Item(r, "NEWSTANDARDCODE") = sNewStandardCodeTemp
                End If
            Next

            dtCache.Dispose()
        End If

        SetGridEnabledColor(c1Grid, c1Grid.Enabled)

        ' The first data row is selected only when at least one row was added.
        If c1Grid.Rows.Count > c1Grid.Rows.Fixed Then
            c1Grid.Row = c1Grid.Rows.Fixed
        End If


        c1Grid.Tag = ""

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Expands sLists in place: after each entry, one entry is inserted for each Cri_Same row whose
    ''' Code matches. Each inserted entry is SameCode followed by a suffix copied from the source
    ''' entry. Returns True if anything was inserted.
    ''' </summary>
    Private Function LoadCriListAddSameData(ByRef sLists() As String, ByVal nObjectIndex As Integer) As Boolean

        On Error Resume Next

        Dim nAddData As Boolean
        Dim i As Integer
        Using dtSame As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri_Same")
            ' A While loop is used because the upper bound grows as entries are inserted.
            While i <= sLists.GetUpperBound(0)
                If sLists(i).Length > 0 Then
                    Dim sCode As String, sAnswerText As String = ""
                    If sLists(i).Contains("|") = True Then
                        '整理番号 | 選択項目（回答テキスト）| 対象コード | 回答規格 | 新規格コード
                        Dim sCodes() As String

                        sCodes = sLists(i).Split("|")
                        sCode = sCodes(0)
                        ' The suffix keeps the fields at the answer-text, target-code and
                        ' new-standard-code positions and empties the others. For example,
                        ' "C1|yes|T1|S1|N1" with those columns at 1, 2 and 4 gives "|yes|T1||N1".
                        For j As Integer = 1 To sCodes.Length - 1
                            Select Case j
                                Case mudObjects(nObjectIndex).nCriListAnswerTextCol,
                                     mudObjects(nObjectIndex).nCriListTargetCodeCol,
                                     mudObjects(nObjectIndex).nCriListNewStandardCodeCol

                                    sAnswerText = sAnswerText & "|" & sCodes(j)
                                Case Else
                                    sAnswerText = sAnswerText & "|"
                            End Select
                        Next
                    Else
                        sCode = sLists(i)
                    End If

                    Dim sTmp() As System.Data.DataRow
                    ' Single quotes are doubled so a code that contains one stays a valid
                    ' DataTable filter literal.
                    sTmp = dtSame.Select("Code='" & Replace(sCode, "'", "''") & "'")
                    If sTmp IsNot Nothing Then
                        For j As Integer = 0 To sTmp.Length - 1
                            ReDim Preserve sLists(sLists.GetUpperBound(0) + 1)

                            ' Each element after i moves one slot right to free i+1. For example,
                            ' with ["A","B"] and one match for A, "B" moves to index 2 and the
                            ' same code goes to index 1.
                            For k As Integer = sLists.GetUpperBound(0) - 1 To i + 1 Step -1
                                sLists(k + 1) = sLists(k)
                            Next
                            sLists(i + 1) = ThatsNull(sTmp(j).Item("SameCode")) & sAnswerText
                            ' i advances past each inserted entry, so inserted codes are not
                            ' looked up in Cri_Same again, and several matches keep the order in
                            ' which Select returned them.
                            i = i + 1
                            nAddData = True
                        Next
                    End If
                End If
                i = i + 1
            End While
        End Using

        If Err.Number <> 0 Then Err.Clear()
        Return nAddData

    End Function


End Class
