' Fills four C1 FlexGrid lists on the form from the Cri database through gclsDbCri, from coarse to
' fine. gridGroup1 gets the 種別ID 0 rows per 県ID, gridGroup2 gets the BigName groups of one 県ID,
' gridGroup3 gets the records of one BigName, and gridList gets the Cri_Base items of one 県ID and
' 種別ID. The ';'-joined price-name string built for gridGroup3 has the shape that LoadCriBase
' splits into Price column captions. CheckExistCriBase sets glPrefPriceFieldMax and
' glPriceFieldMax, which those price loops read. The Index helpers convert between a stored Index
' and a user-facing offset above the highest Index of 14-character codes.
Imports C1.Win.C1FlexGrid

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    '------------------------------------------
    'FlexGrid　ノンロー変更
    '------------------------------------------

    '------------------------------------------
    'iGrid.Index=0 のsBuf用
    '------------------------------------------

    '---------------------------------------------------------------------
    'デフォルトのFlexGrid更新
    '---------------------------------------------------------------------
    Private Sub LoadCriBaseBig()

        ' Errors do not stop the fill or reach the caller; failing statements are skipped, and the
        ' check at the end shows the error left in Err only when gbStaffMode is set.
        On Error Resume Next

        Dim lRow As Int32
        Dim sSQL As String
        Dim oRs As DataTable
        Dim oDbf As classHandleDatabase

        With Me.gridGroup1
            .BeginUpdate()
            ' Cutting back to the fixed rows clears earlier data but keeps the header rows; the
            ' grid then grows once by the record count, because every record gets its own row.
            .Rows.Count = .Rows.Fixed

            sSQL = "SELECT * " _
                    & "FROM Cri_Base_Ind " _
                    & "WHERE [種別ID]=0 " _
                    & "ORDER BY [県ID];"

            oDbf = gclsDbCri
            oRs = oDbf.DataTable(sSQL)
            If Not oRs Is Nothing Then
                If oRs.Rows.Count > 0 Then
                    .Rows.Count += oRs.Rows.Count

                    lRow = .Rows.Fixed
                    For i As Integer = 0 To oRs.Rows.Count - 1
                        .Item(lRow, 0) = oRs.Rows(i).Item("県ID")
                        .Item(lRow, 1) = ThatsNull(oRs.Rows(i).Item("BigName"))

                        lRow += 1
                    Next
                End If
                oRs.Dispose()
            End If

            If .Rows.Count > .Rows.Fixed Then
                ' The flag is True only while the cursor moves to the first data row, so code that
                ' checks it can tell this move from one made by the user.
                mbNoneRowColChange = True
                .Row = .Rows.Fixed
                mbNoneRowColChange = False
            End If

            .EndUpdate()
        End With

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadCriBaseBig")
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Lists the BigName groups of one 県ID, leaving out 種別ID 0, which LoadCriBaseBig shows. A zero
    ''' or negative lKenID empties the grid instead. lKenID is ByRef but is not changed here.
    ''' </summary>
    Private Sub LoadCriBaseMiddle(ByRef lKenID As Integer)

        On Error Resume Next

        Dim lRow As Int32
        Dim sWork As String

        sWork = ""
        With Me.gridGroup2
            If lKenID > 0 Then
                .BeginUpdate()
                .Rows.Count = .Rows.Fixed

                Dim sSQL As String = "SELECT * " _
                        & "FROM Cri_Base_Ind " _
                        & "WHERE [県ID]=" & CStr(lKenID) _
                        & " AND [種別ID]>0 " _
                        & "ORDER BY [種別ID];"

                Dim oDbf As classHandleDatabase = gclsDbCri
                Dim oRs As DataTable = oDbf.DataTable(sSQL)
                If Not oRs Is Nothing Then
                    If oRs.Rows.Count > 0 Then
                        lRow = .Rows.Fixed
                        For i As Integer = 0 To oRs.Rows.Count - 1
                            ' A record adds a row only when its BigName differs from the last name
                            ' added, so adjacent repeats collapse into one row keyed by the first
                            ' 種別ID of the run. Example: BigName A, A, B, A at 種別ID 1 to 4 gives
                            ' rows (1,A), (3,B), (4,A). Because sWork starts empty, leading
                            ' records with an empty BigName add no row.
                            If ThatsNull(oRs.Rows(i).Item("BigName")) = sWork Then
                            Else
                                '2015/12/08 追加
                                .Rows.Count = lRow + 1

                                .Item(lRow, 0) = oRs.Rows(i).Item("種別ID")
                                .Item(lRow, 1) = ThatsNull(oRs.Rows(i).Item("BigName"))
                                sWork = ThatsNull(oRs.Rows(i).Item("BigName"))

                                lRow += 1
                            End If
                        Next
                    End If
                    oRs.Dispose()
                End If

                If .Rows.Count > .Rows.Fixed Then
                    mbNoneRowColChange = True
                    .Row = .Rows.Fixed
                    mbNoneRowColChange = False
                End If

                .EndUpdate()
            Else
                .Rows.Count = .Rows.Fixed
            End If

            If gbStaffMode = True Then
                SetGridAllRowVisible(Me.gridGroup2, True)
            End If
        End With

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadCriBaseMiddle")
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Lists every record of one 県ID whose BigName equals sBigName, showing its joined price names,
    ''' MdlName and info. It needs lKenID above zero and a non-empty name; otherwise the grid is
    ''' emptied.
    ''' </summary>
    Private Sub LoadCriBaseSmall(ByVal lKenID As Integer, ByVal sBigName As String)

        On Error Resume Next

        Dim i As Int32
        Dim lRow As Int32
        Dim sWork As String

        With Me.gridGroup3
            If lKenID > 0 And Len(sBigName) > 0 Then
                .BeginUpdate()
                .Rows.Count = .Rows.Fixed

                lRow = .Rows.Fixed

                ' Single quotes in the name are doubled so the value stays one SQL string literal.
                Dim sSQL As String = "SELECT * " _
                        & "FROM Cri_Base_Ind " _
                        & "WHERE [県ID]=" & CStr(lKenID) _
                        & " AND [BigName]='" & Replace(sBigName, "'", "''") & "' " _
                        & "ORDER BY [種別ID];"

                Dim oDbf As classHandleDatabase = gclsDbCri
                Dim oRs As DataTable = oDbf.DataTable(sSQL)
                If Not oRs Is Nothing Then
                    If oRs.Rows.Count > 0 Then
                        For i = 0 To oRs.Rows.Count - 1
                            '2015/12/08 追加
                            .Rows.Count = lRow + 1

                            sWork = ""
                            Dim sGap As String = ""
                            ' Example with glPrefPriceFieldMax 4 and Price1 to Price4 set to
                            ' empty, A, empty, B. At z=1 the gap becomes ";". At z=2 sWork becomes
                            ' ";A;". At z=3 the gap becomes ";". At z=4 sWork becomes ";A;;B;".
                            ' Splitting on ';' therefore keeps each name at its field position.
                            For z As Integer = 1 To glPrefPriceFieldMax
                                ' Empty price names before a set name keep their place as empty
                                ' entries and trailing empty names are dropped, so the names join
                                ' as "A;B;" with a trailing ";".
                                If Len(ThatsNull(oRs.Rows(i).Item("Price" & CStr(z)))) > 0 Then
                                    sWork = sWork & sGap & ThatsNull(oRs.Rows(i).Item("Price" & CStr(z))) & ";"
                                    sGap = ""
                                Else
                                    sGap = sGap & ";"
                                End If
                            Next

                            .Item(lRow, 0) = oRs.Rows(i).Item("県ID")
                            .Item(lRow, 1) = oRs.Rows(i).Item("種別ID")
                            .Item(lRow, 2) = sWork
                            If Len(ThatsNull(oRs.Rows(i).Item("MdlName"))) > 0 Then
                                .Item(lRow, 3) = ThatsNull(oRs.Rows(i).Item("MdlName"))
                            Else
                                ' Records without a MdlName are shown under the BigName being
                                ' listed.
                                .Item(lRow, 3) = sBigName
                            End If
                            ' The info text rides on the row's UserData rather than in a visible
                            ' column.
                            .Rows(lRow).UserData = ThatsNull(oRs.Rows(i).Item("info"))

                            lRow += 1
                        Next
                    End If
                    oRs.Dispose()
                End If

                If .Rows.Count > .Rows.Fixed Then
                    mbNoneRowColChange = True
                    .Row = .Rows.Fixed
                    mbNoneRowColChange = False
                End If

            Else
                .Rows.Count = .Rows.Fixed
            End If

            If gbStaffMode = True Then
                ' In staff mode SetGridAllRowVisible gets False for the eRoumu kind and True for
                ' every other kind.
                If geCriKind = genumCriKind.eRoumu Then
                    SetGridAllRowVisible(Me.gridGroup3, False)
                Else
                    SetGridAllRowVisible(Me.gridGroup3, True)
                End If
            End If

            .EndUpdate()
        End With

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadCriBaseSmal")
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Shows the Cri_Base items of one 県ID and 種別ID in gridList, with as many Price columns as
    ''' sTikus names, and appends one blank row after the data.
    ''' </summary>
    Private Sub LoadCriBase(ByVal lKenID As Integer, ByVal lKindID As Integer, ByVal sTikus As String)

        On Error Resume Next

        Dim lRow As Int32
        Dim lKenban As Int32
        Dim sSQL As String
        Dim oRs As DataTable

        Dim Lines() As String
        Dim bIsWood As Boolean

        Me.gridList.BeginUpdate()
        Me.gridList.Rows.Count = Me.gridList.Rows.Fixed

        '---------------------------------------------
        'カラムを不可視
        '---------------------------------------------
        For i As Integer = 1 To glPriceFieldMax
            ' All columns up to glPriceFieldMax are hidden first, so Price columns left visible by
            ' an earlier, wider list do not stay shown.
            Me.gridList.Cols("Price" & CStr(i)).Visible = False
        Next

        '--------------------------------------------------
        '表示(単価)
        '--------------------------------------------------
        If InStr(sTikus, ";") = 0 Then
            ' With no ';' the array holds two empty strings, so only Price1 is shown and its
            ' caption is empty.
            ReDim Lines(1)
        Else
            Lines = Split(sTikus, ";")
        End If
        ' The loop stops at UBound, which drops the element after the final ';'. Example: ";A;;B;"
        ' splits into five parts, and Price1 to Price4 are shown with captions empty, A, empty, B.
        For i As Integer = 1 To UBound(Lines)
            Me.gridList.Item(0, "Price" & CStr(i)) = Lines(i - 1)
            Me.gridList.Cols("Price" & CStr(i)).Visible = True
        Next

        Me.gridList.Item(0, "県Code") = "県コード"

        sSQL = ""
        sSQL = sSQL & "SELECT Cri_Base.* "
        sSQL = sSQL & "FROM Cri_Base "

        '---------------------------------------------------------------------
        'v5.0. 大種別が一致
        '---------------------------------------------------------------------
        sSQL = sSQL & "WHERE [県ID] = " & CStr(lKenID)
        ' Both IDs are integers, so they go into the SQL through CStr without quoting.
        sSQL = sSQL & " AND [種別ID] = " & CStr(lKindID) & " "

        '---------------------------------------------------------------------
        'Order
        '---------------------------------------------------------------------
        sSQL = sSQL & "ORDER BY Cri_Base.[Index], Cri_Base.Code;"

        '---------------------------------------------------------------------
        'データ取得
        '---------------------------------------------------------------------
        lRow = Me.gridList.Rows.Fixed

        oRs = gclsDbCri.DataTable(sSQL)
        If Not oRs Is Nothing Then
            If oRs.Rows.Count > 0 Then
                ' The grid is sized once, because each record fills exactly one row.
                Me.gridList.Rows.Count = Me.gridList.Rows.Fixed + oRs.Rows.Count

                '---------------------------------------------------------------------------------------
                'Read Data Set Field
                '---------------------------------------------------------------------------------------
                lKenban = 1

                For i As Integer = 0 To oRs.Rows.Count - 1

                    Me.gridList.Item(lRow, "Code") = ThatsNull(oRs.Rows(i).Item("Code"))
                    Me.gridList.Item(lRow, "HC") = ThatsNull(oRs.Rows(i).Item("HC"))        '2015/11/16
                    ' HCDisplay is derived from the HC value just written to the grid, so it must
                    ' come after that line.
                    Me.gridList.Item(lRow, "HCDisplay") = GetPlantHCNum2Word(ThatsNull(Me.gridList.Item(lRow, "HC")))    '2015/11/16

                    ' Outside staff mode the Index column shows a running 1, 2, 3 in query order;
                    ' staff mode shows the stored Index.
                    If gbStaffMode = False Then
                        Me.gridList.Item(lRow, "Index") = lKenban
                    Else
                        Me.gridList.Item(lRow, "Index") = ThatsNull(oRs.Rows(i).Item("Index"))
                    End If
                    Me.gridList.Item(lRow, "cName") = ThatsNull(oRs.Rows(i).Item("cName"))
                    Me.gridList.Item(lRow, "cStand") = ThatsNull(oRs.Rows(i).Item("cStand"))
                    Me.gridList.Item(lRow, "cUnit") = ThatsNull(oRs.Rows(i).Item("cUnit"))

                    For f As Integer = 0 To UBound(Lines) - 1
                        ' Only as many price fields are copied as there are captions shown.
                        Me.gridList.Item(lRow, "Price" & CStr(f + 1)) = FormatNumComma(oRs.Rows(i).Item("Price" & CStr(f + 1)))
                    Next

                    Me.gridList.Item(lRow, "県Code") = ThatsNull(oRs.Rows(i).Item("県Code"))
                    Me.gridList.Item(lRow, "Memo") = GetCriMemo(ThatsNull(oRs.Rows(i).Item("Code")))

                    ' Visibility and colour are applied after the row's cells are written, since
                    ' both are worked out from the row number.
                    Me.gridList.Rows(lRow).Visible = GetRowFilter(lRow)

                    Call RowForeColor(lRow)

                    '---------------------------------------------------------------------
                    'v5.0.K 木工事の2次製品判定
                    '---------------------------------------------------------------------
                    If bIsWood = False Then bIsWood = IsWood(ThatsNull(oRs.Rows(i).Item("Code")))

                    lRow += 1
                    lKenban += 1
                Next
            End If
            oRs.Dispose()
        End If

        ' The extra row is added even when the query returns nothing, and rows are renumbered
        ' after it.
        Me.gridList.Rows.Count = Me.gridList.Rows.Count + 1
        GridRowNumber()

        '最初の使用可能行へ
        For i As Integer = 1 To Me.gridList.Rows.Count - 1
            ' Scanning starts at index 1; if no row is visible, the current row is left where it
            ' was.
            If Me.gridList.Rows(i).Visible = True Then
                Me.gridList.Row = i
                Exit For
            End If
        Next

        Me.gridList.EndUpdate()

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadCriBase")
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Checks whether Cri_Base has data and how many PriceN columns it has, sets
    ''' glPrefPriceFieldMax, gbExistCriPref and glPriceFieldMax, then shows or hides the ePrefSelect
    ''' row of gridGroup0.
    ''' </summary>
    Friend Function CheckExistCriBase() As Boolean

        On Error Resume Next

        Dim i As Int32

        If gclsDbCri.ExecuteScalarNum("SELECT COUNT(Code) FROM Cri_Base;") = 0 Then
            gbExistCriPref = False
            glPrefPriceFieldMax = 0
        Else
            ' One row is enough because only the column captions are read.
            Dim dt As DataTable = gclsDbCri.DataTable("SELECT TOP 1 * FROM Cri_Base;")
            If Not dt Is Nothing Then
                ' If no row comes back, glPrefPriceFieldMax keeps whatever value it had before.
                If dt.Rows.Count > 0 Then
                    glPrefPriceFieldMax = 0
                    For i = 0 To dt.Columns.Count - 1
                        ' Captions starting with PRICE in any case count, and the text after the
                        ' fifth character gives the field number; columns Price1 to Price12 give
                        ' 12.
                        If UCase(Microsoft.VisualBasic.Left(dt.Columns(i).Caption, 5)) = "PRICE" Then
                            If ThatsNullNum(Mid(dt.Columns(i).Caption, 6)) > glPrefPriceFieldMax Then
                                glPrefPriceFieldMax = ThatsNullInt(Mid(dt.Columns(i).Caption, 6))
                            End If
                        End If
                    Next
                End If
                dt.Dispose()
            End If
            gbExistCriPref = CBool(glPrefPriceFieldMax > 0)
        End If

        'すくなくても初期値は10にセット
        If glPrefPriceFieldMax > 10 Then
            ' Example: a max of 12 gives 12, while 6 or 0 gives 10, so at least Price1 to Price10
            ' are handled by the column loops.
            glPriceFieldMax = glPrefPriceFieldMax
        Else
            glPriceFieldMax = 10
        End If

        '----------------------
        '表示設定
        '----------------------
        For i = 0 To Me.gridGroup0.Rows.Count - 1
            ' Only the first ePrefSelect row is changed because of Exit For. Hiding sets both the
            ' height to 0 and Visible to False.
            If ThatsNullInt(Me.gridGroup0.Rows(i).UserData) = geCriObjectConst.ePrefSelect Then
                If gbExistCriPref = True Then
                    Me.gridGroup0.Rows(i).Height = Me.gridGroup0.Rows.DefaultSize
                    Me.gridGroup0.Rows(i).Visible = True
                Else
                    Me.gridGroup0.Rows(i).Height = 0
                    Me.gridGroup0.Rows(i).Visible = False
                End If
                Exit For
            End If
        Next

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Sets gbExistCriKensetu from whether Cri_KB has rows, then shows or hides the matching rows
    ''' of gridGroup0.
    ''' </summary>
    Private Function CheckExistCriKensetu() As Boolean

        On Error Resume Next

        Dim i As Int32

        gbExistCriKensetu = CBool(gclsDbCri.ExecuteScalarNum("SELECT COUNT(Code) FROM Cri_KB;") > 0)

        ' Unlike CheckExistCriBase, this loop has no Exit For, so every row with a matching
        ' UserData is updated.
        For i = 0 To Me.gridGroup0.Rows.Count - 1
            '-----------------------------------------------
            '建設物価の値を調査(基幹)
            '-----------------------------------------------
            Select Case ThatsNullNum(Me.gridGroup0.Rows(i).UserData)
                Case geCriObjectConst.eKensetu
                    If gbExistCriKensetu = True Then
                        Me.gridGroup0.Rows(i).Height = Me.gridGroup0.Rows.DefaultSize
                        Me.gridGroup0.Rows(i).Visible = True
                    Else
                        Me.gridGroup0.Rows(i).Height = 0
                        Me.gridGroup0.Rows(i).Visible = False
                    End If

                Case geCriObjectConst.eKensetu4P
                    ' eKensetu4P rows are shown only when geOyaType is eMit and Cri_KB has rows;
                    ' in every other case they are hidden.
                    If geOyaType = genumOyaType.eMit Then
                        If gbExistCriKensetu = True Then
                            Me.gridGroup0.Rows(i).Height = Me.gridGroup0.Rows.DefaultSize
                            Me.gridGroup0.Rows(i).Visible = True
                        Else
                            Me.gridGroup0.Rows(i).Height = 0
                            Me.gridGroup0.Rows(i).Visible = False
                        End If
                    Else
                        Me.gridGroup0.Rows(i).Height = 0
                        Me.gridGroup0.Rows(i).Visible = False
                    End If

            End Select
        Next

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Fills IndexUser for rows whose Code is not 14 characters, as Index minus the highest Index
    ''' among 14-character codes. Example: a max of 250 and an Index of 253 give 3. It runs only
    ''' when the IndexUser column is visible; rows with an empty Index, such as the trailing blank
    ''' row, are skipped.
    ''' </summary>
    Private Sub SetIndexUser()

        On Error Resume Next

        Dim i As Int32
        Dim lWk As Int32
        Dim lCol As Int32

        With Me.gridList
            If .Cols("IndexUser").Visible = True Then
                lWk = GetCriBaseIndexMax()

                lCol = .Cols("IndexUser").Index

                For i = .Rows.Fixed To .Rows.Count - 1
                    If Len(.Item(i, "Code")) <> 14 And Len(.Item(i, "Index")) > 0 Then
                        .Item(i, lCol) = ThatsNullNum(.Item(i, "Index")) - lWk
                    End If
                Next
            End If
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The reverse of SetIndexUser: an entered offset becomes an Index by adding
    ''' GetCriBaseIndexMax. Example: "3" with a max of 250 becomes "253". The result is returned
    ''' through ByRef sBuf and also written to the row's Index cell.
    ''' </summary>
    Private Sub GetIndexUser2Index(ByVal lRow As Integer, ByRef sBuf As String)

        On Error Resume Next

        With Me.gridList
            '2016/08/18. IndexはIndex欄で管理する
            sBuf = CStr(CDbl(sBuf) + GetCriBaseIndexMax())
            ' A non-numeric sBuf makes CDbl fail; the sub then leaves before touching the grid or
            ' msBeforeEdit, and sBuf keeps the text that was entered.
            If Err.Number <> 0 Then
                Err.Clear()
                Exit Sub
            End If
            ' The old Index is saved before it is overwritten.
            msBeforeEdit = ThatsNull(.Item(lRow, "Index"))
            .Item(lRow, "Index") = sBuf
        End With

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns the highest Index among rows whose Code is exactly 14 characters. It returns 0 when
    ''' there are no such rows or the grid has only fixed rows.
    ''' </summary>
    Private Function GetCriBaseIndexMax() As Int32

        On Error Resume Next

        Dim i As Int32
        Dim lMaxIndex As Int32

        With Me.gridList
            If .Rows.Count > .Rows.Fixed Then
                Dim cr As CellRange = .GetCellRange(.Rows.Fixed, .Cols("Code").Index, .Rows.Count - 1, .Cols("Code").Index)
                ' Clip returns the column text with rows separated by CR, so the Code and Index
                ' arrays line up by position. Element i is grid row Rows.Fixed + i.
                Dim sTmp As String = cr.Clip
                Dim Lines1() As String = Split(sTmp, vbCr)

                Dim cr2 As CellRange = .GetCellRange(.Rows.Fixed, .Cols("Index").Index, .Rows.Count - 1, .Cols("Index").Index)
                sTmp = cr2.Clip
                Dim Lines2() As String = Split(sTmp, vbCr)

                For i = 0 To UBound(Lines1)
                    If Len(Lines1(i)) = 14 Then
                        If CInt(Lines2(i)) > lMaxIndex Then lMaxIndex = CInt(Lines2(i))
                    End If
                Next
            End If
        End With

        GetCriBaseIndexMax = lMaxIndex

        If Err.Number <> 0 Then Err.Clear()
    End Function

End Class
