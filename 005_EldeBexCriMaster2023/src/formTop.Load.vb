' Sets up the top form when it loads: it attaches a help topic, sizes the form to the main
' window's client area, and builds the first grid as a tree of fixed unit-price kinds, each row
' keyed by an enum value in its UserData. Row captions are then replaced by names looked up from
' those keys, and the grid height is fitted to its visible rows. Three more grids get headers,
' column widths and fixed heights, and staff mode decides whether ID and code columns show and
' whether columns can be resized. Only after this layout does it call InitGridList, set the filter
' value, call RefreshAll and run the resize handler, in that order. Errors skipped along the way
' are reported at the end, and only in staff mode.
Partial Friend Class formTop
    Inherits System.Windows.Forms.Form
    '*****************************************************************************************
    '
    ' MM/yyyy/WW Ver.3.0 l{HOŁXg·VTVÓKp5FNè`ûÉÎǽɨvü)
    '*****************************************************************************************

#Region " tH[NXC xCg "
    Private Sub frmTop_Load(ByVal sender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Any failing statement is skipped and loading goes on, so a partly set-up form can still
        ' appear; Err keeps the most recent error for the check at the end of the method.
        On Error Resume Next
        '-------------------------------------------------------------------------------
        ' v{HOŁXg·VTVÓKp5FNè`ûÉÎǽ(2004/02/05)
        Dim ctl(3) As C1.Win.C1FlexGrid.C1FlexGrid
        Dim i As Integer, j As Integer

        hlp = New HelpProvider
        hlp.HelpNamespace = gsAppPath & "Help\EditCri.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        ' The help keyword is the numeric main topic id turned into a string, which works with the
        ' TopicId navigator set on the line above.
        hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eMain).ToString)

        ctl(0) = gridGroup0
        ctl(1) = gridGroup1
        ctl(2) = gridGroup2
        ctl(3) = gridGroup3
        '-------------------------------------------------------------------------------

        't[ EResizing
        SetBounds(0, 0, frmMain.ClientRectangle.Width - 4, frmMain.ClientRectangle.Height - frmMain.tlb.Height - frmMain.mnuMain.Height - 4)
        ' Both row/column change flags start cleared before the grids are filled.
        mbNoneRowColChange = False
        mbNoneGroupRowColChange = False

        'Jh
        chkFilter3Ken.Visible = gbStaffMode

        'Jƨ·
        With gridGroup0
            ' Column 0 of the kind grid is hidden in every mode, so the tree in column 1 is the
            ' only visible content.
            .Cols(0).Visible = False
            If gbStaffMode = True Then     'v{Týðs/¯¯¶Ó
                .AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Columns
            End If

            ' Oearg
            .Rows.Count = 15

            '^CgÌÝè
            .Item(0, 1) = "単価の種類"

            '1Lbv
            .Item(1, 1) = gsOyaTitle
            ' The enum kept in UserData is the row's real key; the caption loop below and other
            ' code go by it rather than by row position text.
            .Rows(1).UserData = genumCriKind.eNon   '\«f[^Æµ½L[
            '2Lbv
            .Item(2, 1) = "労務単価"
            .Rows(2).UserData = genumCriKind.eRoumu

            '3Lbv
            .Item(3, 1) = "材料単価 - 積算資料"
            .Rows(3).UserData = genumCriKind.eSizaiSekisan '499

            '4Lbv
            .Item(4, 1) = "材料単価 - 建設物価"
            .Rows(4).UserData = genumCriKind.eSizaiKensetu

            '5Lbv
            .Item(5, 1) = "機械損料"
            .Rows(5).UserData = genumCriKind.eKikai
            '6Lbv
            .Item(6, 1) = "その他の単価"
            .Rows(6).UserData = genumCriKind.eOther
            '\«f[^Æµ½L[   185 - 198     2005.01.28

            '7Lbv
            .Item(7, 1) = "エクステリア単価"
            .Rows(7).UserData = genumCriKind.eExt

            '8Lbv
            .Item(8, 1) = "樹木単価 - 積算資料"
            .Rows(8).UserData = genumCriKind.eWood

            '9Lbv
            .Item(9, 1) = "樹木単価 - 建設物価"
            .Rows(9).UserData = genumCriKind.eWoodKensetu

            '10Lbv
            .Item(10, 1) = "規格樹木"
            .Rows(10).UserData = genumCriKind.eWoodStand

            '11Lbv
            .Item(11, 1) = "ユーザー設定"
            .Rows(11).UserData = genumCriKind.eUser

            '12Lbv
            .Item(12, 1) = "県単価"
            .Rows(12).UserData = genumCriKind.ePref

            '13Lbv
            .Item(13, 1) = "施工パッケージ代表規格単価"
            .Rows(13).UserData = genumCriKind.ePack


            '14Lbv
            .Item(14, 1) = "ごみ箱"
            .Rows(14).UserData = genumCriKind.eGomi
            ' The recycle-bin row is given zero height and made invisible, so it is left out of
            ' the height count below.
            .Rows(14).Height = 0
            .Rows(14).Visible = False
            ' For the eDob parent type, rows 8 to 10 are hidden the same way, and the grid height
            ' shrinks by three rows.
            If geOyaType = genumOyaType.eDob Then
                .Rows(8).Height = 0
                .Rows(8).Visible = False
                .Rows(9).Height = 0
                .Rows(9).Visible = False
                .Rows(10).Height = 0
                .Rows(10).Visible = False
            End If

            '-----2011.12.26.Sn-----------------------------------------------------
            CheckExistCriBase()
            '-----2011.12.26.En-----------------------------------------------------

            'O[v2È~ÌÝè
            CheckExistCriKensetu()
            ' With 15 rows, Count is 14, so rows 2 to 14 are renamed; row 1 keeps the parent title
            ' and row 0 the header.
            Dim Count As Integer = .Rows.Count - 1
            Dim Str As String, iRow As Integer
            For iRow = 2 To Count
                Str = GetCriKindName(ThatsNullInt(.Rows(iRow).UserData))
                ' An empty name from GetCriKindName leaves the fixed caption set above in place.
                If Str.Length > 0 Then
                    .Item(iRow, 1) = Str
                End If
            Next iRow

            'OÌ³³m³
            Dim nGridHeight As Integer
            Dim nline As Integer
            Count = .Rows.Count - 1
            For nline = 0 To Count
                If .Rows(nline).Visible Then
                    nGridHeight += 1
                End If
            Next

            ' Only visible rows count, header included. With 15 rows and the bin hidden that is
            ' 14; in eDob mode it is 11. At a default row size of 20 that gives 280 or 220, plus
            ' the grid edge height twice.
            .Height = (.Rows.DefaultSize * nGridHeight) + GetGridEdgeHeight(gridGroup0) * 2

            '¬L p (Tree Node Attach)
            .Tree.Column = 1
            ' The tree is drawn in column 1, the caption column, because column 0 is hidden.
            .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf

            ' Row 1 is the single root at level 0, and every later row, including hidden ones, is
            ' a level-1 child beneath it.
            .Rows(1).IsNode = True
            .Rows(1).Node.Level = 0

            Count = .Rows.Count - 1
            For nline = 2 To Count
                .Rows(nline).IsNode = True             ' mNÉÝè
                .Rows(nline).Node.Level = 1            ' xÌÝè
            Next

            ''N[Ìæ¾
            .SetCellImage(1, 1, ils.Images(0)) ' vWFNg
            ' Image indexes follow the row layout: 0 for the root, 2 for rows 8 to 10, 3 for the
            ' bin and 1 for the rest.
            .SetCellImage(2, 1, ils.Images(1)) ' t@C
            .SetCellImage(3, 1, ils.Images(1)) ' t@C
            .SetCellImage(4, 1, ils.Images(1)) ' t@C
            .SetCellImage(5, 1, ils.Images(1)) ' t@C
            .SetCellImage(6, 1, ils.Images(1)) ' t@C
            .SetCellImage(7, 1, ils.Images(1)) ' t@C
            .SetCellImage(8, 1, ils.Images(2)) ' ­i
            .SetCellImage(9, 1, ils.Images(2)) ' ­i
            .SetCellImage(10, 1, ils.Images(2)) ' ­i
            .SetCellImage(11, 1, ils.Images(1)) ' t@C
            .SetCellImage(12, 1, ils.Images(1)) ' t@C
            .SetCellImage(13, 1, ils.Images(1)) ' t@C
            .SetCellImage(14, 1, ils.Images(3)) ' S~

        End With

        ' vDn\«    2004.02.02
        With gridGroup1                                                                                                                    ' g½¶î 2018.02.03
            ' Two columns: the ID column, shown only in staff mode, and the first-level category
            ' name.
            .Cols.Count = 2

            .Cols(0).Visible = gbStaffMode
            .Item(0, 0) = "ID"
            .Item(0, 1) = "大分類"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            'v{Týðs/¯¯¶Ó
            .Height = .Rows.DefaultSize * 15 + GetGridEdgeHeight(gridGroup1) * 2
            If gbStaffMode = True Then
                .AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Columns
            End If

            '-------------------------------------------------------------------------------
        End With
        ' Same layout as gridGroup1, but with the middle-level category header.
        With gridGroup2                                                                                                                       ' g½¶î 2018.02.04
            .Cols.Count = 2

            .Cols(0).Visible = gbStaffMode
            .Item(0, 0) = "ID"
            .Item(0, 1) = "中分類"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            ' The height is copied from gridGroup1, so gridGroup1 must be sized first.
            .Height = gridGroup1.Height
            'v{Týðs/¯¯¶Ó
            If gbStaffMode = True Then
                .AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Columns
            End If

            '-------------------------------------------------------------------------------
        End With

        With gridGroup3                                                                                                                        ' g½¶î 2018.02.04
            ' Five columns: ID, start code, end code, sub-category and item. The two code columns
            ' show only in staff mode, and columns can always be resized.
            .Cols.Count = 5
            ' RpÌÇÁ 2005.12.7  01B02
            .Cols(0).Visible = gbStaffMode
            .Item(0, 0) = "ID"
            .Item(0, 1) = "StrtCode"
            .Item(0, 2) = "EndCode"
            .Item(0, 3) = "小分類"
            .Item(0, 4) = "科目"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            ' This grid also takes gridGroup1's height, so all three list grids line up.
            .Height = gridGroup1.Height

            .Cols(1).Visible = gbStaffMode
            .Cols(2).Visible = gbStaffMode
            .Cols(1).Width = 20
            .Cols(2).Width = 20
            .Cols(4).Width = 50
            ' RpÌÇÁ 2005.12.7  01E
            .AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Columns
            '-------------------------------------------------------------------------------

        End With

        '-------------------------------------------------------------------------------
        ' v{HOŁXg·VTVÓKp5FNè`ûÉÎǽ(2004/02/05)
        ' Rèñ `  2004.02.18
        For i = 0 To UBound(ctl, 1)
            ' This runs after each grid's column count is set, so every grid gets a 43-wide first
            ' column and centered, top-aligned fixed cells on every column.
            ctl(i).Cols(0).Width = 43
            For j = 0 To ctl(i).Cols.Count - 1
                ctl(i).Cols(j).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterTop
            Next
        Next i
        '-------------------------------------------------------------------------------

        'À` (Layout)
        picSplit.Top = gridGroup1.Top + gridGroup1.Height

        'X gÝè
        Call InitGridList()

        'IuWFNgÌðÜÁÄ·
        mnFilter = 15
        ' The filter value is set just before RefreshAll so the first refresh runs with it.
        Call RefreshAll()

        'À` (Layout)
        Call frmTop_Resize(Me, New System.EventArgs())

        'G[gbv
        If Err.Number Then
            ' Outside staff mode the error is dropped without a message; in both cases Err is
            ' cleared so it does not carry over.
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "Form_Load")
            End If
            Err.Clear()
        End If


    End Sub


#End Region


End Class
