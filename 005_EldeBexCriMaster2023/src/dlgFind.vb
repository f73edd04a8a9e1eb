' Searches the code catalogue tables for one or two keywords from the two combo boxes and lists
' the matches in a tree-structured FlexGrid, with a level-0 header per catalogue kind and level-1
' group headers under it. cmdFind_Click builds the list of kinds from geOyaType and the global
' flags. For each kind it asks GetFindSql for a query and passes it to FindWood, FindCri or
' FindCriBase, which append rows after the current last row; it then inserts a header row above
' whatever was appended. The fill loops share mbStop, which cmdStop_Click and FormClosing set, and
' they poll it while yielding to the message loop. A double-click walks up to the nearest level-0
' header to recover the kind and hands the row's code to frmTop. When the user closes the form it
' is only hidden, so its state survives between uses.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Imports EldeBex.CriMaster2023.mdlMain

Friend Class dlgFind
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Cancellation flag. It is cleared at the start of each search and set by the stop button and
	''' by FormClosing. The fill loops read it only when their row counter is a multiple of 100, so
	''' a stop takes effect at the next such checkpoint.
	''' </summary>
	Private mbStop As Boolean
	
	''' <summary>
	''' Hides the dialog instead of closing it, so the same form instance and its grid contents
	''' remain for the next time it is shown.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		On Error Resume Next
		Me.Hide()
		Me.DialogResult = System.Windows.Forms.DialogResult.None
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Appends the wood-kind matches as groups keyed by the first four characters of Code, each
	''' group under a bold level-1 header labelled from Woody_Index. Grouping relies on GetFindSql
	''' ordering wood queries by LEFT(Code,4). For example, codes 0101A, 0101B and 0102C produce
	''' header 0101, two item rows, header 0102 and one item row.
	''' </summary>
	Private Sub FindWood(ByVal sFindSQL As String)
		On Error Resume Next
		Dim iId As Integer
		Dim m As Integer
		Dim lCode_4 As Integer
		Dim lCode_4_Old As Integer
		Dim lMinId As Integer
		Dim lMaxId As Integer
		Dim sTemp() As String
		Dim rngCell As CellRange
		rngCell = Nothing 'add 2018/06/18
		' From here on, any failure jumps to L0, which still ends the grid update and clears the
		' error; rows already added stay in the grid.
		On Error GoTo L0

		lMinId = CInt(gclsDbCri.ExecuteScalarNum("SELECT MIN(ID) AS MINID FROM Woody_Index;"))
		lMaxId = CInt(gclsDbCri.ExecuteScalarNum("SELECT MAX(ID) AS MAXID FROM Woody_Index;"))
		' The label array is indexed directly by Woody_Index ID, so it gets MaxId+1 slots. An ID
		' outside that range raises an error, and control jumps to L0 with no rows added.
		ReDim sTemp(lMaxId)
		Using rs As DataTable = gclsDbCri.DataTable("SELECT * FROM Woody_Index")
			If Not rs Is Nothing Then
				If rs.Rows.Count > 0 Then
					For i As Integer = 0 To rs.Rows.Count - 1
						sTemp(ThatsNullInt(rs.Rows(i)("ID"))) = ThatsNull(rs.Rows(i)("BigIndex"))
					Next i
				End If
			End If
		End Using
		' m is the index of the last filled row, so this kind's rows are appended after those of
		' kinds searched earlier.
		m = grid.Rows.Count - 1
		Dim oFont As New Font(grid.Styles.Normal.Font.Name, grid.Styles.Normal.Font.Size, FontStyle.Bold)
		grid.BeginUpdate()
		Using rs As DataTable = gclsDbCri.DataTable(sFindSQL)
			If Not rs Is Nothing Then
				If rs.Rows.Count > 0 Then
					For i As Integer = 0 To rs.Rows.Count - 1
						' The counter starts at 0, so this block runs on the first row and then on
						' every 100th row. It closes the update batch and pumps messages so that
						' the Stop button and repainting work. If a stop was requested, it leaves
						' the loop.
						If iId Mod 100 = 0 Then
							grid.EndUpdate()
							Application.DoEvents()
							grid.BeginUpdate()
							If mbStop Then
								Exit For
							End If
						End If
						' Every 30 rows the grid scrolls so that the row last written sits at the
						' top, keeping progress visible.
						If iId Mod 30 = 0 Then
							grid.TopRow = m
						End If
						' lCode_4 is an Integer, so the four-character prefix is converted to a
						' number (for example "0101" becomes 101). A non-numeric prefix raises an
						' error and ends at L0. Because lCode_4_Old starts at 0, a first prefix
						' that converts to 0 does not open a header.
						lCode_4 = VB.Left(ThatsNull(rs.Rows(i)("Code")), 4)
						If lCode_4_Old <> lCode_4 Then
							m = m + 1
							grid.Rows.Count = m + 1
							grid.Item(m, 0) = lCode_4
							grid.Item(m, 1) = rs.Rows(i)("Code")
							rngCell = grid.GetCellRange(m, 2, m, 4)
							' The numeric prefix doubles as the Woody_Index ID whose BigIndex
							' labels the group.
							rngCell.Data = sTemp(lCode_4)
							rngCell.StyleNew.Font = oFont
							' The row becomes a level-1 node under the level-0 kind header that
							' cmdFind_Click inserts afterwards.
							grid.Rows(m).IsNode = True
							grid.Rows(m).Node.Level = 1
						End If
						m = m + 1
						grid.Rows.Count = m + 1
						grid.Item(m, 0) = lCode_4
						grid.Item(m, 1) = rs.Rows(i)("Code")
						grid.Item(m, 2) = ThatsNull(rs.Rows(i)("cName"))
						' Item rows carry the fixed marker text in column 3, which dlgFind_Load
						' hides. Header rows hold their header text there instead, because their
						' data range spans columns 2 to 4.
						grid.Item(m, 3) = "@@@"
						grid.Item(m, 4) = ThatsNull(rs.Rows(i)("cStand"))
						grid.Item(m, 5) = ThatsNull(rs.Rows(i)("cUnit"))
						Call RowColor(m)
						lCode_4_Old = lCode_4
						iId = iId + 1
					Next i
				End If
			End If
		End Using
		sTemp = Nothing
' Reached both after normal completion and on error, so EndUpdate always pairs with the last
' BeginUpdate.
L0: 
		grid.EndUpdate()
		Err.Clear()
	End Sub
	
	''' <summary>
	''' Appends matches for the general kinds in three stages. First the query results are copied
	''' into an in-memory work table. Next, each row is tagged with the ID of the index range whose
	''' [StrtCode, EndCode) bounds contain its code. Finally the tagged rows are emitted in ID
	''' order, with a level-1 header built from the Big/Mdl/Sml labels whenever the ID changes.
	''' </summary>
	Private Sub FindCri(ByVal sFindSQL As String, ByVal eKind As genumCriKind)
		On Error Resume Next
		Dim sSql_1 As String
		Dim sSql_Ind As String
		Dim iId As Integer
		Dim iId_Old As Integer
		Dim pro As Integer
		Dim i As Integer
		Dim iPut As Integer
		Dim m As Integer
		Dim sItem(2) As String
		Dim bExist As Boolean
		Dim rs_Ind As DataTable
		Dim rs_Src As DataTable
		Dim rs_Dst As DataTable
		Dim ar() As DataRow
		Dim rngCell As CellRange
		rngCell = Nothing 'add 2018/06/18
        Dim CriInd As String = ""
        On Error GoTo L0

        ' eSizaiKensetu takes its ranges from Cri_IndKB; every other kind reads Cri_Ind.
        If eKind <> genumCriKind.eSizaiKensetu Then
            CriInd = "Cri_Ind"
        Else
            CriInd = "Cri_IndKB"
        End If
        sSql_Ind = "SELECT ID, StrtCode, EndCode FROM " & CriInd & " ORDER BY StrtCode;"
		rs_Ind = gclsDbCri.DataTable(sSql_Ind)
		' With no index ranges, no row could be tagged, so the method returns before BeginUpdate
		' and adds nothing.
		If rs_Ind.Rows.Count <= 0 Then
			rs_Ind.Dispose()
			Exit Sub
		End If
		sSql_Ind = "SELECT ID, StrtCode, EndCode, BigIndex, MdlIndex, SmlIndex FROM " & CriInd & " ORDER BY ID;"
		rs_Src = gclsDbCri.DataTable(sSql_Ind)
		
		' Each copied row starts with a null ID; only the range match below fills it in.
		rs_Dst = MakeWorkTableCriWork
		Using rs_Prc As DataTable = gclsDbCri.DataTable(sFindSQL)
			If Not rs_Prc Is Nothing Then
				If rs_Prc.Rows.Count > 0 Then
					For pro = 0 To rs_Prc.Rows.Count - 1
						Dim drNew As DataRow = rs_Dst.NewRow()
						drNew.Item("Code") = rs_Prc.Rows(pro).Item("Code")
						drNew.Item("cName") = rs_Prc.Rows(pro).Item("cName")
						drNew.Item("cStand") = rs_Prc.Rows(pro).Item("cStand")
						drNew.Item("cUnit") = rs_Prc.Rows(pro).Item("cUnit")
						rs_Dst.Rows.Add(drNew)
					Next pro
				End If
			End If
		End Using
		
		iPut = 0
		' An empty filter returns every row, here sorted by Code. The returned rows are the
		' table's own DataRow objects, so setting their ID updates rs_Dst.
		ar = rs_Dst.Select("", "Code")
		If Not ar Is Nothing Then
			If ar.Length > 0 Then
				For pro = 0 To ar.Length - 1
					bExist = False
					' Ranges are in StrtCode order and codes are ascending, so the scan resumes at
					' the last matched range. A range matches when StrtCode <= Code < EndCode. If
					' StrtCode is already past the code while Code < EndCode, no later range can
					' hold it and the scan stops. Example with ranges [0100,0200) and [0200,0300):
					' code 0250 fails the first range and matches the second, while code 0050
					' stops at the first range unmatched.
					For i = iPut To rs_Ind.Rows.Count - 1
						If ThatsNull(rs_Ind.Rows(i).Item("StrtCode")) <= ThatsNull(ar(pro)("Code")) Then
							If ThatsNull(ar(pro)("Code")) < ThatsNull(rs_Ind.Rows(i).Item("EndCode")) Then
								iPut = i
								bExist = True
								Exit For
							End If
						Else
							If ThatsNull(ar(pro)("Code")) < ThatsNull(rs_Ind.Rows(i).Item("EndCode")) Then
								Exit For
							End If
						End If
					Next i
					' Unmatched rows keep a null ID, which the [ID]>0 filter below leaves out, so
					' they never reach the grid.
					If bExist = True Then
						ar(pro).Item("ID") = rs_Ind.Rows(i).Item("ID")
					End If
				Next pro
			End If
		End If
		
		' Emission restarts the forward walk over rs_Src. iId_Old is set to -1 so that the first
		' emitted row always opens a header.
		iPut = 0
		iId_Old = -1
		m = grid.Rows.Count - 1
		Dim oFont As New Font(grid.Styles.Normal.Font.Name, grid.Styles.Normal.Font.Size, FontStyle.Bold)
		grid.BeginUpdate()
		
		sSql_1 = ""
		sSql_1 = sSql_1 & "SELECT LinkCriWork.ID,    LinkCriWork.Code,   LinkCriWork.cName,     LinkCriWork.cStand,"
		sSql_1 = sSql_1 & "       LinkCriWork.cUnit, LinkCriWork.Price1, LinkCriWork.ChangeCode "
		sSql_1 = sSql_1 & "FROM LinkCriWork "
		sSql_1 = sSql_1 & "WHERE LinkCriWork.[ID] > 0 "
		sSql_1 = sSql_1 & "ORDER BY LinkCriWork.[ID], LinkCriWork.[Index], LinkCriWork.Code;"
		
		' The Index column is never filled in this method, so within one ID the rows come out in
		' Code order.
		ar = rs_Dst.Select("[ID]>0", "[ID], [Index], Code")
		If Not ar Is Nothing Then
			If ar.Length > 0 Then
				For pro = 0 To ar.Length - 1
					If iId Mod 100 = 0 Then
						grid.EndUpdate()
						Application.DoEvents()
						grid.BeginUpdate()
						If mbStop Then
							Exit For
						End If
					End If
					If iId Mod 30 = 0 Then
						grid.TopRow = m
					End If
					' Walks rs_Src (ordered by ID) forward to the row with this ID. Along the way
					' it keeps the latest non-empty BigIndex, MdlIndex and SmlIndex, so a range
					' row with blank levels inherits labels from earlier rows. Since the rows are
					' ID-sorted, the walk never has to go back.
					For i = iPut To rs_Src.Rows.Count - 1
						If Len(ThatsNull(rs_Src.Rows(i).Item("BigIndex"))) > 0 Then
							sItem(0) = ThatsNull(rs_Src.Rows(i).Item("BigIndex"))
						End If
						If Len(ThatsNull(rs_Src.Rows(i).Item("MdlIndex"))) > 0 Then
							sItem(1) = ThatsNull(rs_Src.Rows(i).Item("MdlIndex"))
						End If
						If Len(ThatsNull(rs_Src.Rows(i).Item("SmlIndex"))) > 0 Then
							sItem(2) = ThatsNull(rs_Src.Rows(i).Item("SmlIndex"))
						End If
						If ThatsNull(ar(pro).Item("ID")) = ThatsNull(rs_Src.Rows(i).Item("ID")) Then
							iPut = i
							Exit For
						End If
					Next i
					' A header opens whenever the matched rs_Src position changes, i.e. at each
					' new ID. Its text reads like "Big / Mdl / Sml". cmdFind_Click later clears
					' this merge and re-merges every node row across columns 2 to 5.
					If iId_Old <> iPut Then
						m = m + 1
						grid.Rows.Count = m + 1
						grid.Item(m, 0) = ar(pro).Item("ID")
						grid.Item(m, 1) = ar(pro).Item("Code")
						rngCell = grid.GetCellRange(m, 2, m, 4)
						rngCell.Data = sItem(0) & " / " & sItem(1) & " / " & sItem(2)
						rngCell.StyleNew.Font = oFont
						grid.MergedRanges.Add(rngCell)
						grid.Rows(m).IsNode = True
						grid.Rows(m).Node.Level = 1
					End If
					m = m + 1
					grid.Rows.Count = m + 1
					grid.Item(m, 0) = ar(pro).Item("ID")
					grid.Item(m, 1) = ar(pro).Item("Code")
					grid.Item(m, 2) = ThatsNull(ar(pro).Item("cName"))
					grid.Item(m, 3) = "@@@"
					grid.Item(m, 4) = ThatsNull(ar(pro).Item("cStand"))
					grid.Item(m, 5) = ThatsNull(ar(pro).Item("cUnit"))
					Call RowColor(m)
					iId_Old = iPut
					iId = iId + 1
				Next pro
			End If
		End If
' Runs on normal completion and on error. It disposes the three tables here; the query table is
' already disposed by its Using block.
L0: 
		grid.EndUpdate()
		If Not rs_Dst Is Nothing Then
			rs_Dst.Dispose()
		End If
		If Not rs_Ind Is Nothing Then
			rs_Ind.Dispose()
		End If
		If Not rs_Src Is Nothing Then
			rs_Src.Dispose()
		End If
		Err.Clear()
	End Sub
	
	''' <summary>
	''' Sets the foreground colour of a row from the length of its code in column 1. Lengths 10 and
	''' 15 keep the default colour, since 0 means "no change". Length 11 uses the arrow colour when
	''' the standard text contains ⇒ and the land colour otherwise. Lengths 12 and 14 map to the
	''' user and Ken colours, and any other length gets a fixed colour. For example, a 12-character
	''' code turns the whole row, from column 1 to the last column, glColorUser.
	''' </summary>
	Private Sub RowColor(ByRef lRow As Integer)
		On Error Resume Next
		Dim lColor As Integer
		Dim rngCell As CellRange
		rngCell = Nothing 'add 2018/06/18
		With grid
			Select Case Len(.Item(lRow, 1))
				Case 10, 15 '資材の明細
					lColor = 0
				Case 11
					If InStr(ThatsNull(.Item(lRow, 4)), "⇒") > 0 Then
						lColor = glColorArrow
					Else
						lColor = glColorLand
					End If
				Case 12
					lColor = glColorUser
				Case 14
					lColor = glColorKen
				Case Else
					lColor = &H808080
			End Select
			If lColor <> 0 Then
				rngCell = .GetCellRange(lRow, 1, lRow, .Cols.Count - 1)
				rngCell.StyleNew.ForeColor = System.Drawing.ColorTranslator.FromOle(lColor)
			End If
		End With
		' Errors are shown only in staff mode; otherwise they are cleared silently.
		If Err.Number Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "RowColor")
			End If
			Err.Clear()
		End If
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Runs a full search. It does nothing when both keyword boxes are empty. The input controls
	''' and the main form are disabled, and Find and Cancel are swapped for Stop until the search
	''' ends.
	''' </summary>
	Private Sub cmdFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFind.Click
		On Error Resume Next
		Dim i As Integer
		Dim sFindSQL As String
		Dim iKind() As genumCriKind
		Dim sMsg As String
		Dim lFirstRow As Integer
		Dim lRow As Integer
		Dim iLast As Integer
		Dim rngCell As CellRange
		rngCell = Nothing 'add 2018/06/18
		Dim objBekitai As CellStyle
		objBekitai = Nothing 'add 2018/06/18
		If cbo0.Text = "" And cbo1.Text = "" Then
			Exit Sub
		End If
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		mbStop = False
		cbo0.Enabled = False
		cbo1.Enabled = False
		cboJoken.Enabled = False
		grid.Enabled = False
		cmdFind.Visible = False
		cmdStop.Visible = True
		cmdCancel.Visible = False
        frmMain.Enabled = False
        lblHelp.Text = "検索中です。しばらくお待ちください..."
		lblHelp.Refresh()
        With grid
            ' Removes all previous result rows, so each search starts from an empty grid.
            .Rows.Count = .Rows.Fixed
            ' The kind list, and therefore the order of sections in the grid, depends on geOyaType
            ' and on whether the Kensetu catalogue exists.
            Select Case geOyaType
                Case genumOyaType.eMit

                    If gbExistCriKensetu = True Then
                        ReDim iKind(8)
                        iKind(0) = genumCriKind.eRoumu '労務費
                        iKind(1) = genumCriKind.eSizaiSekisan '土木資材費(積算)
                        iKind(2) = genumCriKind.eSizaiKensetu     '土木資材費(見積・展開)
                        iKind(3) = genumCriKind.eKikai '機械器具費
                        iKind(4) = genumCriKind.eOther '市場単価
                        iKind(5) = genumCriKind.eExt     '公共工事労務費
                        iKind(6) = genumCriKind.eWood '木造住宅(積算)
                        iKind(7) = genumCriKind.eWoodKensetu '木造住宅(見積・展開)
                        iKind(8) = genumCriKind.eUser '社内単価(個人)
                    Else
                        ReDim iKind(6)
                        iKind(0) = genumCriKind.eRoumu '労務費
                        iKind(1) = genumCriKind.eSizaiSekisan '土木資材費(積算)
                        iKind(2) = genumCriKind.eKikai '機械器具費
                        iKind(3) = genumCriKind.eOther '市場単価
                        iKind(4) = genumCriKind.eExt     '公共工事労務費
                        iKind(5) = genumCriKind.eWood '木造住宅(積算)
                        iKind(6) = genumCriKind.eUser '社内単価(個人)
                    End If

                Case genumOyaType.eDob

                    If gbExistCriKensetu = True Then
                        ReDim iKind(5)
                        iKind(0) = genumCriKind.eRoumu '労務費
                        iKind(1) = genumCriKind.eSizaiSekisan '土木資材費(積算)
                        iKind(2) = genumCriKind.eSizaiKensetu '土木資材費(展開)
                        iKind(3) = genumCriKind.eKikai '機械器具費
                        iKind(4) = genumCriKind.eOther '市場単価
                        iKind(5) = genumCriKind.eUser '社内単価(個人)
                    Else
                        ReDim iKind(4)
                        iKind(0) = genumCriKind.eRoumu '労務費
                        iKind(1) = genumCriKind.eSizaiSekisan '土木資材費(積算)
                        iKind(2) = genumCriKind.eKikai '機械器具費
                        iKind(3) = genumCriKind.eOther '市場単価
                        iKind(4) = genumCriKind.eUser '社内単価(個人)
                    End If

            End Select

            ' The ePref kind, when present, is always searched last.
            If gbExistCriPref = True Then
                ReDim Preserve iKind(UBound(iKind) + 1)
                iKind(UBound(iKind)) = genumCriKind.ePref
            End If
            ' With custom merging, only ranges added to MergedRanges are merged.
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
            .MergedRanges.Clear()
            For i = 0 To UBound(iKind)
                sMsg = GetCriKindName(iKind(i)) & "を検索中..."
                lblHelp.Text = sMsg
                lblHelp.Refresh()
                ' Remembers where this kind's rows will begin, so its header can be inserted above
                ' them afterwards.
                lFirstRow = .Rows.Count
                sFindSQL = GetFindSql(iKind(i))
                Select Case iKind(i)
                    Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                        FindWood(sFindSQL)
                    Case genumCriKind.eSizaiSekisan, genumCriKind.eRoumu, genumCriKind.eExt, genumCriKind.eUser, genumCriKind.eSizaiKensetu, genumCriKind.eKikai, genumCriKind.eOther
                        FindCri(sFindSQL, iKind(i))
                    Case genumCriKind.ePref
                        FindCriBase(sFindSQL)
                End Select
                ' A header is added only when the fill appended rows. AddItem inserts it at
                ' lFirstRow and pushes this kind's rows down by one. The kind value stored in
                ' column 0 is what grid_DoubleClick reads back. After a stop, later kinds still
                ' run their queries, but each fill loop sees mbStop on its first row and adds
                ' nothing, so those kinds get no header.
                If .Rows.Count > lFirstRow Then
                    .AddItem("", lFirstRow)
                    .Item(lFirstRow, 0) = iKind(i)
                    .Item(lFirstRow, 1) = iKind(i)
                    rngCell = .GetCellRange(lFirstRow, 2, lFirstRow, 4)
                    rngCell.Data = GetCriKindName(iKind(i))
                    rngCell.StyleNew.Font = New Font(rngCell.Style.Font.Name, rngCell.Style.Font.Size, System.Drawing.FontStyle.Bold)
                    .Rows(lFirstRow).IsNode = True
                    .Rows(lFirstRow).Node.Level = 0
                    Select Case iKind(i)
                        Case genumCriKind.eWood, genumCriKind.eWoodStand, genumCriKind.eWoodKensetu
                            .SetCellImage(lFirstRow, 2, frmTop.ils.Images.Item(2))
                        Case Else
                            .SetCellImage(lFirstRow, 2, frmTop.ils.Images.Item(1))
                    End Select
                End If
            Next i
            '中項目のマージ
            .MergedRanges.Clear()
            ' Every node row, of either level, is merged across columns 2 to 5, replacing the
            ' narrower merges made during filling. The loop starts at 1, matching the single
            ' header row.
            For lRow = 1 To .Rows.Count - 1
                If .Rows(lRow).IsNode Then
                    rngCell = .GetCellRange(lRow, 2, lRow, 5)
                    .MergedRanges.Add(rngCell)
                End If
            Next lRow
            ' This pass does two things. Unless the search was stopped, it selects and scrolls to
            ' the level-0 header whose kind equals geCriKind. It also counts the non-node rows,
            ' which is the number of results reported to the user.
            iLast = 0
            '最初に見つかった項目にフォーカスを移上する
            For lRow = 1 To .Rows.Count - 1
                If mbStop = False Then
                    If .Rows(lRow).Node.Level = 0 Then
                        If ThatsNull(.Item(lRow, 0)) = ThatsNull(geCriKind) Then
                            .Row = lRow
                            .TopRow = lRow
                        End If
                    End If
                End If
                '検索件数のカウント
                If .Rows(lRow).IsNode = False Then
                    iLast = iLast + 1
                End If
            Next lRow
        End With
		If iLast Then
			lblHelp.Text = "行をダブルクリックすると移動します (検索結果 " & iLast & " 件)"
		Else
			lblHelp.Text = "見つかりませんでした。"
		End If
		' The keywords just used are saved into the combo histories before the controls are
		' re-enabled.
		SetCombo()
		frmMain.Enabled = True
		cbo0.Enabled = True
		cbo1.Enabled = True
		cboJoken.Enabled = True
		grid.Enabled = True
		cmdStop.Visible = False
		cmdFind.Visible = True
		cmdCancel.Visible = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		If Err.Number Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "cmdFind_Click")
			End If
			Err.Clear()
		End If
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Builds the query for one kind. It returns "" when both keywords are empty. For ePref it
	''' returns only the WHERE clause, which FindCriBase splices into its own join. Single quotes
	''' are doubled so that a keyword stays inside its SQL string literal.
	''' </summary>
	Private Function GetFindSql(ByVal eKind As genumCriKind) As String
		On Error Resume Next
		Dim sSql As String
		Dim sFrom As String
		Dim sWhere As String
		Dim sKey_1 As String
		Dim sKey_2 As String
		GetFindSql = ""
		sKey_1 = cbo0.Text
		sKey_2 = cbo1.Text
		If sKey_1 = "" And sKey_2 = "" Then Exit Function
		sKey_1 = Replace(sKey_1, "'", "''")
		sKey_2 = Replace(sKey_2, "'", "''")
		'SELECT部
		sSql = "SELECT [Code],[cName],[cStand],[cUnit] "
		'FROM部
		Select Case eKind
			Case genumCriKind.eWood
				sFrom = "FROM Woody "
			Case genumCriKind.eWoodKensetu
				sFrom = "FROM Woody_KB "
			Case genumCriKind.eWoodStand
				sFrom = "FROM WoodySub "
			Case genumCriKind.ePref
				sFrom = "FROM Cri_Base "
			Case genumCriKind.eSizaiKensetu
				sFrom = "FROM Cri_KB "
			Case Else
				sFrom = "FROM Cri "
		End Select
		'WHERE部
		If gbStaffMode Then
			sWhere = "WHERE 1 "
		Else
			If eKind <> genumCriKind.ePref Then
				sWhere = "WHERE (INSTR(IIF(ISNULL([cStand]),'',[cStand]),'⇒')=0) AND LEN([Code])<>14 "
			Else
				sWhere = "WHERE (INSTR(IIF(ISNULL([cStand]),'',[cStand]),'⇒')=0)  "
			End If
		End If
		' Each kind keeps a band of codes by string comparison of their leading characters. For
		' example, 8105… falls in eRoumu via '81', and 8250… falls in eKikai. eSizaiSekisan and
		' eSizaiKensetu share one band but read different tables. Wood kinds and ePref get no
		' band.
		Select Case eKind
			Case genumCriKind.eRoumu
				sWhere = sWhere & "AND (LEFT([Code],2)='81') "
			Case genumCriKind.eSizaiSekisan
				sWhere = sWhere & "AND ((Left([Code], 4)>='0001' And LEFT([Code], 4)<'8100') OR LEFT([Code], 2)='85' OR LEFT([Code], 2)='87' OR (LEFT([Code],4)>='8900' And LEFT([Code],4)<'9700')) "
			Case genumCriKind.eSizaiKensetu
				sWhere = sWhere & "AND ((Left([Code], 4)>='0001' And LEFT([Code], 4)<'8100') OR LEFT([Code], 2)='85' OR LEFT([Code], 2)='87' OR (LEFT([Code],4)>='8900' And LEFT([Code],4)<'9700')) "
			Case genumCriKind.eKikai
				sWhere = sWhere & "AND ((Left([Code], 4)>='8200' And LEFT([Code], 4)<'8500') OR LEFT([Code], 2)='86' OR LEFT([Code], 2)='88') "
			Case genumCriKind.eOther
				sWhere = sWhere & "AND ((Left([Code], 4)>='9700' And LEFT([Code], 4)<'9850') OR (LEFT([Code],4)>='9900' And LEFT([Code],4)<'9950') OR LEFT([Code],4)>='9990') "
			Case genumCriKind.eExt
				sWhere = sWhere & "AND (LEFT([Code], 4) >= '9950' And LEFT([Code], 4) < '9960') "
			Case genumCriKind.eUser
				sWhere = sWhere & "AND (LEFT([Code], 4) >= '9850' And LEFT([Code], 4) < '9900') "
		End Select
		' A keyword matches when it occurs in cName or cStand, and for ePref also in 県Code. INSTR
		' yields the match position, and any non-zero position counts as true.
		Select Case eKind
			Case genumCriKind.ePref
				If Len(sKey_1) > 0 Then
					sKey_1 = "(INSTR([cName],'" & sKey_1 & "') OR INSTR([cStand],'" & sKey_1 & "') OR INSTR([県Code],'" & sKey_1 & "')) "
				End If
				If Len(sKey_2) > 0 Then
					sKey_2 = "(INSTR([cName],'" & sKey_2 & "') OR INSTR([cStand],'" & sKey_2 & "') OR INSTR([県Code],'" & sKey_2 & "')) "
				End If
			Case Else
				If Len(sKey_1) > 0 Then
					sKey_1 = "(INSTR([cName],'" & sKey_1 & "') OR INSTR([cStand],'" & sKey_1 & "')) "
				End If
				If Len(sKey_2) > 0 Then
					sKey_2 = "(INSTR([cName],'" & sKey_2 & "') OR INSTR([cStand],'" & sKey_2 & "')) "
				End If
		End Select
		
		' With a single keyword, only its term is used. With both, they are joined by the cboJoken
		' choice. For example, keys "pipe" and "100" with OR give (pipe term OR 100 term).
		If Len(sKey_1) = 0 Then
			sWhere = sWhere & "AND (" & sKey_2 & ") "
		Else
			If Len(sKey_2) = 0 Then
				sWhere = sWhere & "AND (" & sKey_1 & ") "
			Else
				If cboJoken.Text = "AND" Then
					sWhere = sWhere & "AND (" & sKey_1 & " AND " & sKey_2 & ") "
				Else
					sWhere = sWhere & "AND (" & sKey_1 & " OR " & sKey_2 & ") "
				End If
			End If
		End If
		' Wood results are ordered by the four-character prefix so that FindWood's groups are
		' contiguous. WoodStand uses a seven-character prefix, and every other kind sorts by Code.
		Select Case eKind
			Case genumCriKind.eWood, genumCriKind.eWoodKensetu
				GetFindSql = sSql & sFrom & sWhere & "ORDER BY LEFT([Code],4),[cName],[HC];"
			Case genumCriKind.eWoodStand
				GetFindSql = sSql & sFrom & sWhere & "ORDER BY LEFT([Code],7),[cName],[HC];"
			Case genumCriKind.ePref
				GetFindSql = sWhere
			Case Else
				GetFindSql = sSql & sFrom & sWhere & "ORDER BY Code;"
		End Select
		If Err.Number Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "GetFindSql")
			End If
			Err.Clear()
		End If
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Function
	
	''' <summary>
	''' Keeps a most-recent-first history in both keyword boxes. When a box's text matches no item,
	''' the inner loop ends with j equal to Items.Count; the text is then inserted at the top and
	''' the list is trimmed to 20 entries. Text already in the list is left where it is.
	''' </summary>
	Private Sub SetCombo()
		On Error Resume Next
		Dim i As Integer
		Dim j As Integer
		Dim cbo(1) As ComboBox
		cbo(0) = cbo0
		cbo(1) = cbo1
		For i = 0 To 1
			With cbo(i)
				For j = 0 To .Items.Count - 1
					If ThatsNull(cbo(i).Items(j)) = cbo(i).Text Then Exit For
				Next j
				If j > .Items.Count - 1 Then
					.Items.Insert(0, cbo(i).Text)
					If .Items.Count > 20 Then
						.Items.RemoveAt(.Items.Count - 1)
					End If
				End If
			End With
		Next i
		If Err.Number Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "SetCombo")
			End If
			Err.Clear()
		End If
		If Err.Number <> 0 Then
			Err.Clear()
		End If
		
	End Sub
	
	''' <summary>
	''' Only raises the flag; the running fill loop notices it at its next 100-row checkpoint.
	''' </summary>
	Private Sub cmdStop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStop.Click
		On Error Resume Next
		Call Beep()
		mbStop = True
		If Err.Number Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Sets the help topic and the six-column layout: ID, Code, name, the hidden marker column,
	''' standard and unit. ID and Code are visible only in staff mode. The join condition defaults
	''' to AND.
	''' </summary>
	Private Sub dlgFind_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		hlp.HelpNamespace = gsAppPath & "Help\EditCri.chm"
		hlp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
		hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eFind).ToString)
        With grid
            .Cols.Count = 6
            .Item(0, 0) = "ID"
            .Item(0, 1) = "Code"
            .Item(0, 2) = "名称"
            .Item(0, 3) = ""
            .Item(0, 4) = "規格"
            .Item(0, 5) = "単位"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(5).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(0).Visible = gbStaffMode
            .Cols(1).Visible = gbStaffMode
            .Cols(3).Visible = False
            .Cols(0).Width = 53
            .Cols(1).Width = 80
            .Cols(3).Width = 3
            .Cols(5).Width = 33
            .Cols.MinSize = 3
            SetGridAllColTextAlignFixed(grid, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
        End With
		cboJoken.Items.Add("AND")
		cboJoken.Items.Add("OR")
		cboJoken.SelectedIndex = 0
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' A user close is cancelled and the form is hidden instead; other close reasons proceed. The
	''' flag is raised in every case, so a search in progress exits at its next checkpoint.
	''' </summary>
	Private Sub dlgFind_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		On Error Resume Next
		mbStop = True
		If eventArgs.CloseReason = CloseReason.UserClosing Then
			eventArgs.Cancel = True
			Hide()
		End If
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Lays out one row of controls: two equal-width keyword boxes with the AND/OR box between them
	''' and the Find button after them. Stop and Cancel sit on top of Find, since only one of them
	''' is visible at a time. For example, with a client width of 800, Find 80 and the join box 60,
	''' each keyword box is (800-80-60)/2-16 = 314 wide.
	''' </summary>
	Private Sub dlgFind_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		On Error Resume Next
		lbl.SetBounds(8, 8, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
		cbo0.SetBounds(8, lbl.Top + lbl.Height + 4, (Me.ClientRectangle.Width - cmdFind.Width - cboJoken.Width) / 2 - 16, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
		cboJoken.SetBounds(cbo0.Left + cbo0.Width + 4, cbo0.Top, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
		cbo1.SetBounds(cboJoken.Left + cboJoken.Width + 4, cbo0.Top, cbo0.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
		cmdFind.SetBounds(cbo1.Left + cbo1.Width + 4, cbo1.Top - 4, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
		cmdStop.SetBounds(cmdFind.Left, cmdFind.Top, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
		cmdCancel.SetBounds(cmdFind.Left, cmdFind.Top, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
		lblHelp.SetBounds(8, Me.ClientRectangle.Height - lblHelp.Height, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
		grid.SetBounds(8, cmdFind.Top + cmdFind.Height + 8, Me.ClientRectangle.Width - 16, Me.ClientRectangle.Height - cmdFind.Top - cmdFind.Height - lblHelp.Height - 12)
		Dim lWidth As Integer
		' The remaining width is split equally between the name and standard columns, with 100 as
		' the fallback when nothing is left. For example, outside staff mode, with a client width
		' of 600, unit column 33 and a 17-pixel scrollbar, each column gets 275. A column-5 width
		' of -1 is replaced by the 33 that Load sets.
		With grid
            If .Cols(5).Width = -1 Then
                lWidth = grid.ClientSize.Width - 33 - System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
            Else
                If gbStaffMode Then
                    lWidth = grid.ClientSize.Width - .Cols(0).WidthDisplay - .Cols(1).WidthDisplay - .Cols(5).WidthDisplay - System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
                Else
                    lWidth = grid.ClientSize.Width - .Cols(5).WidthDisplay - System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
                End If
            End If
            If lWidth > 0 Then
                lWidth = lWidth / 2
            Else
                lWidth = 100
            End If
            .Cols(2).Width = lWidth
            .Cols(4).Width = lWidth
        End With
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Opens the clicked result in the main view. It walks upward to the nearest level-0 header to
	''' read the kind stored in column 0, defaulting to eSizaiSekisan when none is found. ePref rows
	''' carry "県ID;種別ID" in column 0; for example "13;5" splits into 13 and 5 for FindCodeCriBase.
	''' All other kinds pass the code and kind to FindCode.
	''' </summary>
	Private Sub grid_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grid.DoubleClick
		On Error Resume Next
		Dim i As Integer
		Dim lRow As Integer
		Dim sCode As String
		Dim eKind As genumCriKind
		Dim lPoint As Integer
		Dim lKen As Integer
		Dim lSyubetu As Integer
		With grid
			lRow = .MouseRow
			If lRow >= .Rows.Fixed And lRow <= .Rows.Count - 1 Then
				Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
				sCode = ThatsNull(.Item(lRow, 1))
				eKind = genumCriKind.eSizaiSekisan
				For i = lRow To .Rows.Fixed Step -1
					If .Rows(i).IsNode And .Rows(i).Node.Level = 0 Then
						eKind = CType(.Item(i, 0), genumCriKind)
						Exit For
					End If
				Next i
                Select Case eKind
                    Case genumCriKind.ePref
                        lPoint = InStr(ThatsNull(.Item(lRow, 0)), ";")
                        If lPoint > 0 Then
                            lKen = CType(VB.Left(ThatsNull(.Item(lRow, 0)), lPoint - 1), Integer)
                            lSyubetu = CType(VB.Mid(ThatsNull(.Item(lRow, 0)), lPoint + 1), Integer)
                            frmTop.FindCodeCriBase((lKen), (lSyubetu), sCode)
                        End If
                    Case Else
                        frmTop.FindCode(sCode, eKind)
                End Select
				Me.Cursor = System.Windows.Forms.Cursors.Default
			End If
		End With
		If Err.Number Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "grid_DblClick")
			End If
			Err.Clear()
		End If
		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Appends ePref matches from a join of Cri_Base with two copies of Cri_Base_Ind. The first
	''' Where becomes AND, so GetFindSql's conditions follow "Where KEN.種別ID = 0". That Replace is
	''' case-sensitive and limited to one replacement, and GetFindSql always writes upper-case
	''' WHERE. A level-1 header opens whenever IND1, IND2 or IND3 changes; it reads "IND1 / IND2 /
	''' IND3", with IND2 repeated when IND3 is empty.
	''' </summary>
	Private Sub FindCriBase(ByVal sFindSQL As String)
		On Error Resume Next
		Dim iId As Integer
		Dim m As Integer
        Dim vItem(2) As String
        Dim sItem(2) As String
        Dim sBase As String
        Dim rngCell As CellRange
        rngCell = Nothing 'add 2018/06/18
        Dim sSql As String = ""
        On Error GoTo L0
		m = grid.Rows.Count - 1
		Dim oFont As New Font(grid.Styles.Normal.Font.Name, grid.Styles.Normal.Font.Size, FontStyle.Bold)
		grid.BeginUpdate()
		
		sSql = ""
		sSql = sSql & "SELECT Cri_Base_Ind.県ID, Cri_Base_Ind.種別ID, Ken.BigName AS IND1, Cri_Base_Ind.BigName AS IND2, Cri_Base_Ind.MdlName AS IND3, Cri_Base.Code, Cri_Base.cName, Cri_Base.cStand, Cri_Base.cUnit "
		sSql = sSql & "FROM (Cri_Base INNER JOIN Cri_Base_Ind ON (Cri_Base_Ind.種別ID = Cri_Base.種別ID) AND (Cri_Base.県ID = Cri_Base_Ind.県ID)) INNER JOIN Cri_Base_Ind AS Ken ON Cri_Base_Ind.県ID = Ken.県ID "
		sSql = sSql & "Where KEN.種別ID = 0 " & Replace(sFindSQL, "WHERE", "AND", 1, 1)
		
		sSql = sSql & "ORDER BY Cri_Base.県ID,Cri_Base.種別ID,Cri_Base.[Index]"
		Using rs As DataTable = gclsDbCri.DataTable(sSql)
			If Not rs Is Nothing Then
				If rs.Rows.Count > 0 Then
					For i As Integer = 0 To rs.Rows.Count - 1
						If iId Mod 100 = 0 Then
							grid.EndUpdate()
							System.Windows.Forms.Application.DoEvents()
							grid.BeginUpdate()
							If mbStop Then
								Exit For
							End If
						End If
						If iId Mod 30 = 0 Then
	                        grid.TopRow = m
	                    End If
						If sItem(0) <> ThatsNull(rs.Rows(i).Item("IND1")) Or sItem(1) <> ThatsNull(rs.Rows(i).Item("IND2")) Or sItem(2) <> ThatsNull(rs.Rows(i).Item("IND3")) Then
							m = m + 1
	                        grid.Rows.Count = m + 1
							sBase = ThatsNull(rs.Rows(i).Item("IND1")) & " / " & ThatsNull(rs.Rows(i).Item("IND2")) & " / "
	                        If Len(ThatsNull(rs.Rows(i).Item("IND3"))) = 0 Then
	                            sBase = sBase & ThatsNull(rs.Rows(i).Item("IND2"))
	                        Else
	                            sBase = sBase & ThatsNull(rs.Rows(i).Item("IND3"))
	                        End If
	                        ' The header and every item row store "県ID;種別ID" in column 0, which
	                        ' grid_DoubleClick splits to locate the entry.
	                        grid.Item(m, 0) = ThatsNull(rs.Rows(i).Item("県ID")) & ";" & ThatsNull(rs.Rows(i).Item("種別ID"))
	                        grid.Item(m, 1) = ""
	                        rngCell = grid.GetCellRange(m, 2, m, 4)
	                        rngCell.Data = sBase
	                        rngCell.StyleNew.Font = oFont
	                        grid.Rows(m).IsNode = True
	                        grid.Rows(m).Node.Level = 1
	                        sItem(0) = ThatsNull(rs.Rows(i).Item("IND1"))
	                        sItem(1) = ThatsNull(rs.Rows(i).Item("IND2"))
	                        sItem(2) = ThatsNull(rs.Rows(i).Item("IND3"))
	                    End If
						m = m + 1
	                    grid.Rows.Count = m + 1
	                    grid.Item(m, 0) = ThatsNull(rs.Rows(i).Item("県ID")) & ";" & ThatsNull(rs.Rows(i).Item("種別ID"))
	                    grid.Item(m, 1) = ThatsNull(rs.Rows(i).Item("Code"))
	                    grid.Item(m, 2) = ThatsNull(rs.Rows(i).Item("cName"))
	                    grid.Item(m, 3) = "@@@"
	                    grid.Item(m, 4) = ThatsNull(rs.Rows(i).Item("cStand"))
	                    grid.Item(m, 5) = ThatsNull(rs.Rows(i).Item("cUnit"))
	                    Call RowColor(m)
						iId = iId + 1
					Next i
				End If
	        End If
		End Using
L0:
        grid.EndUpdate()
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Builds FindCri's in-memory work table. FindCri fills only Code, cName, cStand and cUnit, and
    ''' later ID; the price and other columns stay null. A value longer than a column's MaxLength
    ''' makes the assignment throw, which sends FindCri to its L0 cleanup.
    ''' </summary>
    Private Function MakeWorkTableCriWork() As DataTable
        Dim rsTmp As DataTable
        Dim rsX As DataColumn

        rsTmp = New DataTable("CriWork")
        rsX = rsTmp.Columns.Add("ID", Type.GetType("System.Int32"))

        rsX = rsTmp.Columns.Add("Code", Type.GetType("System.String"))
        rsX.MaxLength = 32

        rsX = rsTmp.Columns.Add("cName", Type.GetType("System.String"))
        rsX.MaxLength = 255

        rsX = rsTmp.Columns.Add("cStand", Type.GetType("System.String"))
        rsX.MaxLength = 255

        rsX = rsTmp.Columns.Add("cUnit", Type.GetType("System.String"))
        rsX.MaxLength = 12

        rsX = rsTmp.Columns.Add("Price1", Type.GetType("System.Decimal"))
        rsX = rsTmp.Columns.Add("Price2", Type.GetType("System.Decimal"))
        rsX = rsTmp.Columns.Add("Price3", Type.GetType("System.Decimal"))
        rsX = rsTmp.Columns.Add("Price4", Type.GetType("System.Decimal"))
        rsX = rsTmp.Columns.Add("Price5", Type.GetType("System.Decimal"))
        rsX = rsTmp.Columns.Add("Price6", Type.GetType("System.Decimal"))
        rsX = rsTmp.Columns.Add("Price7", Type.GetType("System.Decimal"))
        rsX = rsTmp.Columns.Add("Price8", Type.GetType("System.Decimal"))
        rsX = rsTmp.Columns.Add("Price9", Type.GetType("System.Decimal"))

        rsX = rsTmp.Columns.Add("Price10", Type.GetType("System.Decimal"))
        rsX = rsTmp.Columns.Add("Index", Type.GetType("System.Int32"))

        rsX = rsTmp.Columns.Add("ChangeCode", Type.GetType("System.String"))
        rsX.MaxLength = 15

        rsX = rsTmp.Columns.Add("PriceDay", Type.GetType("System.String"))
        rsX.MaxLength = 20

        rsX = rsTmp.Columns.Add("県Code", Type.GetType("System.String"))
        rsX.MaxLength = 255

        Return rsTmp
    End Function
End Class
