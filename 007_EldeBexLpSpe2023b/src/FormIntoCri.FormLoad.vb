' Sets up a unit-price selection form on load and keeps its layout within limits when it is
' resized. The Load handler first fills the grid of price kinds and sets up the three
' classification grids and the price list. It then calls JumpCri with msCode. After that it sets
' up the made-price grid and the search-result grid, which it fills only in staff mode, and loads
' the search history and the saved window geometry. Both handlers run under On Error Resume Next,
' so a failing step is skipped, later steps still run, and Err is cleared at the end.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class FormIntoCri
    Inherits System.Windows.Forms.Form

    '単価の選択
    Private Sub FormIntoCri_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'KENSETU ADD start
        On Error Resume Next '07.02.21 ADD

        ' mnFindStop is reset to 0 on every load, before any grid is configured or filled.
        mnFindStop = 0

        tabPage0.BackColor = System.Drawing.SystemColors.Control
        tabPage1.BackColor = System.Drawing.SystemColors.Control
        tabPage2.BackColor = System.Drawing.SystemColors.Control

        '単価選択初期画面
        With gridCriGroup0
            ' Row 0 is the header and rows 1 to 8 hold one price kind each. Column 0 gets the
            ' kind's enum ID, column 1 its label, and column 2 is left empty here.
            .Rows.Count = 9
            .Cols.Count = 3
            .Item(0, 1) = "単価の種類"  '１行目名称
            .Item(1, 1) = "労務単価"
            ' When gbCriExistKensetu is true, row 3 is shown as well (see below), so row 2 gets a
            ' suffix to tell the two material-price rows apart; otherwise row 2 keeps the short
            ' label.
            .Item(2, 1) = IIf(gbCriExistKensetu, "材料単価 - 積算資料", "材料単価")
            .Item(3, 1) = "材料単価 - 建設物価"
            .Item(4, 1) = "機械損料"
            .Item(5, 1) = "その他"
            .Item(6, 1) = "エクステリア単価"
            .Item(7, 1) = "メーカー単価"
            .Item(8, 1) = "ユーザー設定"

            .Item(1, 0) = genumTabCriKindIndex.eRoumu
            .Item(2, 0) = genumTabCriKindIndex.eSizaiSekisan
            .Item(3, 0) = genumTabCriKindIndex.eSizaiKensetu
            .Item(4, 0) = genumTabCriKindIndex.eKikai
            .Item(5, 0) = genumTabCriKindIndex.eOther
            .Item(6, 0) = genumTabCriKindIndex.eExterior
            .Item(7, 0) = genumTabCriKindIndex.eMaker
            .Item(8, 0) = genumTabCriKindIndex.eUserMade

            .Cols(0).Visible = False    'ID
            .Cols(2).Visible = False    'Double Click Mode
            ' Rows are hidden rather than removed, so rows 1 to 8 keep their positions and their
            ' IDs in column 0 whichever flags are set.
            .Rows(3).Visible = gbCriExistKensetu    '材料単価 - 建設物価
            .Rows(6).Visible = gbCriExistExterior   '特殊代価 2003/10/16
            .Rows(7).Visible = gbCriExistMaker      '特殊代価 2003/10/16
            '樹木単価 2005/03/31
            If gtOyaInfo.OyaApp = genumAppKind.eSpe Then
                ' Only when OyaApp is eSpe does the grid grow from 9 to 11 rows, adding rows 9 and
                ' 10. These follow the pattern of rows 2 and 3: row 9's label gets a suffix, and
                ' row 10 is shown only when gbCriExistKensetu is true.
                .Rows.Count = 11
                .Item(9, 1) = IIf(gbCriExistKensetu, "樹木単価 - 積算資料", "樹木単価")
                .Item(10, 1) = "樹木単価 - 建設物価"
                .Item(9, 0) = genumTabCriKindIndex.eWoodSekisan
                .Item(10, 0) = genumTabCriKindIndex.eWoodKensetu
                '樹木単価 - 建設物価
                .Rows(10).Visible = gbCriExistKensetu
            End If
        End With
        ' The alignment is applied after the With block, so it also covers rows 9 and 10 when they
        ' were added.
        gridCriGroup0.Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        gridCriGroup0.Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        SetGridAllColTextAlignFixed(gridCriGroup0.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)



        '大分類の初期設定
        With gridCriGroup1
            ' Column 0 is hidden before the count is set to 2, which leaves the hidden ID column
            ' and the visible label column.
            .Cols(0).Visible = False
            .Cols.Count = 2
            .Item(0, 0) = "ID"
            .Item(0, 1) = "大分類"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
        End With

        '中分類の初期設定
        With gridCriGroup2
            .Cols(0).Visible = False
            .Cols.Count = 2
            .Item(0, 0) = "ID"
            .Item(0, 1) = "中分類"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
        End With

        '小分類の初期設定
        With gridCriGroup3
            .Cols(0).Visible = False
            ' Four columns: the hidden ID, StrtCode and EndCode (hidden below, after alignment),
            ' and the visible 小分類 label.
            .Cols.Count = 4
            .Item(0, 0) = "ID"
            .Item(0, 1) = "StrtCode"
            .Item(0, 2) = "EndCode"
            .Item(0, 3) = "小分類"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
            ' StrtCode and EndCode stay in the grid as data but are never shown to the user.
            .Cols(1).Visible = False
            .Cols(2).Visible = False
        End With

        With gridCriList
            .Cols.Count = 6
            .Item(0, 0) = "ID"
            .Item(0, 1) = "Code"
            .Item(0, 2) = "名称"
            .Item(0, 3) = "規格"
            .Item(0, 4) = "単位"
            .Item(0, 5) = "単価"

            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(5).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
            ' Naming the columns lets the lines below look them up by name. ID and CODE are shown
            ' only in staff mode and get width 4, so they take almost no space even when visible.
            .Cols(0).Name = "ID"
            .Cols(1).Name = "CODE"
            .Cols(2).Name = "NAME"
            .Cols(3).Name = "STAND"
            .Cols(4).Name = "UNIT"
            .Cols(5).Name = "PRICE"
            .Cols(.Cols("ID").Index).Visible = gbStaffMode
            .Cols(.Cols("CODE").Index).Visible = gbStaffMode

            .Cols(.Cols("ID").Index).Width = 4
            .Cols(.Cols("CODE").Index).Width = 4
            .Cols(.Cols("UNIT").Index).Width = 40
            .Cols(.Cols("PRICE").Index).Width = 53
        End With

        ' JumpCri runs after the kind grid, the three classification grids and gridCriList are set
        ' up, but before gridMade and gridFind are.
        JumpCri(msCode)
        'KENSETU ADD end

        '作成単価 一覧の初期設定
        With gridMade
            .Cols.Count = 6
            .Item(0, 0) = "ID"
            .Item(0, 1) = "Code"
            .Item(0, 2) = "名称"
            .Item(0, 3) = "規格"
            .Item(0, 4) = "単位"
            .Item(0, 5) = "単価"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(5).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
            .Cols(0).Name = "ID"
            .Cols(1).Name = "CODE"
            .Cols(2).Name = "NAME"
            .Cols(3).Name = "STAND"
            .Cols(4).Name = "UNIT"
            .Cols(5).Name = "PRICE"
            .Cols(.Cols("ID").Index).Visible = gbStaffMode
            .Cols(.Cols("CODE").Index).Visible = gbStaffMode
            .Cols(.Cols("ID").Index).Width = 4
            .Cols(.Cols("CODE").Index).Width = 4
            .Cols(.Cols("UNIT").Index).Width = 40
            .Cols(.Cols("PRICE").Index).Width = 53
        End With

        'スタッフモード以外は"作成した単価"を表示しない
        If gbStaffMode = False Then
            ' Without staff mode, tabPage1 is taken out of the tab control entirely rather than
            ' hidden. With staff mode, LoadMade runs only after gridMade's columns have been set
            ' up.
            tabPage.TabPages.Remove(tabPage1)
        Else
            LoadMade()

            ' optMade0 is checked only after LoadMade has run.
            optMade0.Checked = True
        End If

        '検索結果 一覧の初期設定
        With gridFind
            .Cols.Count = 6
            .Item(0, 0) = "ID"
            .Item(0, 1) = "Code"
            .Item(0, 2) = "名称"
            .Item(0, 3) = "規格"
            .Item(0, 4) = "単位"
            .Item(0, 5) = "単価"
            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(5).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
            SetGridAllColTextAlignFixed(.Cols, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
            .Cols(0).Name = "ID"
            .Cols(1).Name = "CODE"
            .Cols(2).Name = "NAME"
            .Cols(3).Name = "STAND"
            .Cols(4).Name = "UNIT"
            .Cols(5).Name = "PRICE"
            .Cols(.Cols("ID").Index).Visible = gbStaffMode
            .Cols(.Cols("CODE").Index).Visible = gbStaffMode
            .Cols(.Cols("ID").Index).Width = 4
            .Cols(.Cols("CODE").Index).Width = 4
            .Cols(.Cols("UNIT").Index).Width = 40
            .Cols(.Cols("PRICE").Index).Width = 53
        End With

        '設定
        cboCase.Items.Clear()
        ' OR is added first, so SelectedIndex 0 makes OR the default.
        cboCase.Items.Add("OR")
        cboCase.Items.Add("AND")
        cboCase.SelectedIndex = 0

        '履歴の読み込み
        LoadFindHistory()

        '画面のサイズ／位置を設定
        gridCriGroup0.Height = GetDBSettingNumValueInteger(genumSettingType.eSpeWindow, "特殊代価単価選択画面.picCriSplitTop", False, gridCriGroup0.Height)
        ' Setting Width or Height raises the Resize event, so FormIntoCri_Resize may clamp the
        ' size or call ResizeControl while these lines run.
        Me.Left = GetDBSettingNumValueInteger(genumSettingType.eSpeWindow, "特殊代価単価選択画面.Left", False, Me.Left)
        Me.Top = GetDBSettingNumValueInteger(genumSettingType.eSpeWindow, "特殊代価単価選択画面.Top", False, Me.Top)
        Me.Width = GetDBSettingNumValueInteger(genumSettingType.eSpeWindow, "特殊代価単価選択画面.Width", False, Me.Width)
        Me.Height = GetDBSettingNumValueInteger(genumSettingType.eSpeWindow, "特殊代価単価選択画面.Height", False, Me.Height + 1)

        ' Under On Error Resume Next, Err still holds the last error raised here, so it is cleared
        ' before the handler returns.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '表示画面をリサイズ 2002/09/20
    Private Sub FormIntoCri_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        ' As in the Load handler, errors in this handler are skipped and cleared at the end.
        On Error Resume Next '07.02.21 ADD

        ' Each dimension is clamped separately. For example, width 350 and height 500 give
        ' SetBounds(0, 0, 400, 500). BoundsSpecified.Size means the 0, 0 position is not applied.
        If Me.Width < 400 OrElse Me.Height < 400 Then
            ' SetBounds raises Resize again; with both sides now at least 400 that pass takes the
            ' Else branch, so ResizeControl still runs, only once the minimum holds.
            Me.SetBounds(0, 0, IIf(Me.Width < 400, 400, Me.Width), IIf(Me.Height < 400, 400, Me.Height), Windows.Forms.BoundsSpecified.Size)
        Else
            ResizeControl()
        End If


        ' Clears any error left by SetBounds or ResizeControl so it does not stay in Err after the
        ' handler returns.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class
