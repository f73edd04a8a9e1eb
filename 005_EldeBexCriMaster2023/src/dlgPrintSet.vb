''' <summary>
''' Lets the user choose paper size, orientation, page numbers, colour and which price columns to
''' print, plus a checkbox tree of categories to include, and then hands itself to frmPrint to
''' print, preview or, for eUser, write a CSV. The constructor seeds defaults, Load replaces most of
''' them from saved settings and lays out gridPrice and grid, and the first Activated or Shown event
''' fills grid through the loader that the global geCriKind selects. Mouse handlers flip ticks and
''' call CheckTarget to enable the two print buttons; cmdPrint_Click copies the controls into the
''' fields behind the Friend properties, saves the settings and calls frmPrint, and GetGroupName
''' gives the label path of a tree row. In the tree, column 3 holds the tick, column 4 the label,
''' and columns 0 to 2 the keys that the loaders compare with the rows selected on frmTop. Every
''' member runs under On Error Resume Next, so a failing line is skipped rather than stopping the
''' method.
''' </summary>
Friend Class dlgPrintSet

    '※印刷共通ダイアログ
    Private mbAgain As Boolean             'ダイアログが呼びだされるのが２回めならTrue

    ''' <summary>
    ''' Paper size for printing; the radio buttons only ever write A4 or B5, while Load takes
    ''' whatever the saved setting holds.
    ''' </summary>
    Private mdPaperKind As Printing.PaperKind
    ''' <summary>
    ''' True for landscape, mirroring optOrientationYoko once cmdPrint_Click has run.
    ''' </summary>
    Private mbPaperLandscape As Boolean

    ''' <summary>
    ''' One flag per gridPrice row, indexed by the grid row number 0 to 9; cmdPrint_Click and
    ''' cmdSaveCSV_Click copy the column-0 ticks into it, and before that the constructor defaults
    ''' decide the first ticks Load shows.
    ''' </summary>
    Private mbPriceVisible(9) As Boolean
    ''' <summary>
    ''' Number of ticked price rows at the last copy; starts at 5 to match the five default flags.
    ''' </summary>
    Private mnPriceVisibleCount As Integer

    Private mbPageNumber As Boolean
    Private mbColor As Boolean
    ''' <summary>
    ''' True only when printing was started from cmdPrint1, the preview button.
    ''' </summary>
    Private mbPreview As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Runs after InitializeComponent so the fields hold defaults before Load reads
        ' PriceVisible to set the price ticks.
        Form_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Readable and writable, but Load replaces the value with the saved setting and cmdPrint_Click
    ''' replaces it again from the radio buttons, so a value set before the form loads does not
    ''' survive.
    ''' </summary>
    Friend Property PaperKind() As Printing.PaperKind
        Get
            ' Property bodies are plain field copies; the error guard only leaves Err cleared when
            ' the getter or setter returns.
            On Error Resume Next
            PaperKind = mdPaperKind
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        End Get
        Set(ByVal Value As Printing.PaperKind)
            On Error Resume Next
            mdPaperKind = Value
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        End Set
    End Property

    Friend Property PaperLandscape() As Boolean
        Get
            On Error Resume Next
            PaperLandscape = mbPaperLandscape
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        End Get
        Set(ByVal Value As Boolean)
            On Error Resume Next
            mbPaperLandscape = Value
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Default property, so the dialog can be indexed directly; in eWoodStand mode every index
    ''' reads False whatever the stored flag, and an index outside 0 to 9 fails inside the guard,
    ''' leaving the Boolean default False.
    ''' </summary>
    Default Friend ReadOnly Property PriceVisible(ByVal Index As Integer) As Boolean
        Get
            On Error Resume Next
            If geCriKind = genumCriKind.eWoodStand Then
                PriceVisible = False
            Else
                PriceVisible = mbPriceVisible(Index)
            End If
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reports 0 in eWoodStand mode to agree with PriceVisible returning False for every index
    ''' there.
    ''' </summary>
    Friend ReadOnly Property PriceVisibleCount() As Integer
        Get
            On Error Resume Next
            If geCriKind = genumCriKind.eWoodStand Then
                PriceVisibleCount = 0
            Else
                PriceVisibleCount = mnPriceVisibleCount
            End If
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        End Get
    End Property

    ''' <summary>
    ''' Holds the saved setting read in Load until cmdPrint_Click copies chkPage into it.
    ''' </summary>
    Friend ReadOnly Property PageNumber() As Boolean
        Get
            On Error Resume Next
            PageNumber = mbPageNumber
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        End Get
    End Property

    ''' <summary>
    ''' Holds the saved setting read in Load until cmdPrint_Click copies chkColor into it.
    ''' </summary>
    Friend ReadOnly Property Color() As Boolean
        Get
            On Error Resume Next
            Color = mbColor
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        End Get
    End Property

    Friend ReadOnly Property Preview() As Boolean
        Get
            On Error Resume Next
            Preview = mbPreview
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds the tree for eWoodStand: one level-0 heading row and one level-2 row per WoodySub
    ''' record, in code order, then ticks the row matching the item selected in frmTop.gridGroup1.
    ''' </summary>
    Private Sub LoadWoodSub()

        On Error Resume Next

        Dim X As Integer, Y As Integer, Cnt As Integer                'グリッド操作用
        Dim aRng As C1.Win.C1FlexGrid.CellRange
        Dim bRange As C1.Win.C1FlexGrid.CellStyle = Nothing     'セルスタイル
        Dim sqlWk As String
        Dim WkKey As Integer

        With lblWait0
            .Visible = True
        End With
        With lblWait1
            .Visible = True
        End With

        With grid

            ' Repainting is suspended while rows are added; because errors resume, the EndUpdate
            ' below is still reached and the grid redraws.
            .BeginUpdate()

            '見出し行にセット
            Y = .Rows.Fixed
            ' Y starts at Rows.Fixed, so the indexes written below line up with the rows AddItem
            ' appends only while the grid holds no data rows yet.
            .AddItem("")
            .Item(Y, 4) = "規格樹木"
            lblWait1.Text = "規格樹木"
            lblWait1.Refresh()
            .SetCellImage(Y, 4, frmTop.ils.Images(3))
            .Rows(Y).IsNode = True
            .Rows(Y).Node.Level = 0
            Y += 1

            '樹木2000コードを追加
            sqlWk = "SELECT * FROM WoodySub WHERE RIGHT([CODE],4)='0000' ORDER BY [Code];"
            ' Only records whose code ends in the four characters 0000 are listed, ordered by
            ' code.
            Using rsWk = gclsDbCri.DataTable(sqlWk)
                If Not rsWk Is Nothing _
                        AndAlso rsWk.Rows.Count > 0 Then
                    For X = 0 To rsWk.Rows.Count - 1
                        .AddItem("")
                        .Rows(Y).IsNode = True
                        .Rows(Y).Node.Level = 2
                        ' Column 0 keeps the first seven characters of the code, e.g. a code
                        ' 12345670000 gives 1234567, the value compared with the gridGroup1 key
                        ' below; a code shorter than seven characters makes Substring fail and,
                        ' under Resume Next, leaves that cell empty.
                        .Item(Y, 0) = ThatsNull(rsWk.Rows(X)!Code).Substring(0, 7)
                        .Item(Y, 4) = ThatsNull(rsWk.Rows(X)!cName)
                        Y += 1
                    Next X
                End If
            End Using

            ' Every data row, heading included, gets an unticked box in column 3, the column that
            ' CheckTarget and grid_MouseDown read.
            aRng = .GetCellRange(.Rows.Fixed, 3, .Rows.Count - 1, 3)
            aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Unchecked

            .EndUpdate()

            '上位の予定工区があればチェックを入れる
            WkKey = ThatsNullInt(frmTop.gridGroup1.Item(frmTop.gridGroup1.Row, 0))
            ' The search starts below the heading and stops at the first row whose column 0 equals
            ' the key from the current gridGroup1 row; that row is ticked and, when outside the
            ' visible rows, scrolled to the top.
            For X = .Rows.Fixed + 1 To .Rows.Count - 1
                If ThatsNullInt(.Item(X, 0)) = WkKey Then
                    aRng = .GetCellRange(X, 3)
                    aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Checked
                    If X >= .TopRow And X <= .BottomRow Then
                    Else
                        .TopRow = X
                    End If
                    Exit For
                End If
            Next X

        End With

        With lblWait0
            .Visible = False
        End With
        With lblWait1
            .Visible = False
        End With

        If Err.Number <> 0 Then
            ' Err keeps the last error raised while lines were skipped; in staff mode its text is
            ' shown with the method name as the title.
            If gbStaffMode Then MsgBox(Err.Description, vbCritical + vbOKOnly, "LoadWoodSub")
            Err.Clear()
        End If
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Builds the tree for eWood and eWoodKensetu from grids already on frmTop rather than from the
    ''' database: the heading is the current cell of gridGroup0, and each data row of gridGroup1
    ''' becomes a level-1 node with its ID in column 0 and its name in column 4.
    ''' </summary>
    Private Sub LoadWood()

        On Error Resume Next

        Dim WkKey As Integer
        Dim X As Integer, Y As Integer, Cnt As Integer
        Dim aRng As C1.Win.C1FlexGrid.CellRange

        With lblWait0
            .Visible = True
        End With
        With lblWait1
            ' No per-item progress text is shown here, so the second wait label stays hidden.
            .Visible = False
        End With

        With grid

            .BeginUpdate()

            '見出し行にセット
            Y = .Rows.Fixed
            .AddItem("")
            .Item(Y, 4) = frmTop.gridGroup0.Item(frmTop.gridGroup0.Row, frmTop.gridGroup0.Col)
            .SetCellImage(Y, 4, frmTop.ils.Images(3))
            .Rows(Y).IsNode = True
            .Rows(Y).Node.Level = 0
            Y += 1

            '発注者セット
            For X = frmTop.gridGroup1.Rows.Fixed To frmTop.gridGroup1.Rows.Count - 1
                .AddItem("")
                .Rows(Y).IsNode = True
                .Rows(Y).Node.Level = 1
                .Item(Y, 0) = frmTop.gridGroup1.Item(X, 0)
                .Item(Y, 4) = frmTop.gridGroup1.Item(X, 1)
                Y += 1
            Next X

            aRng = .GetCellRange(.Rows.Fixed, 3, .Rows.Count - 1, 3)
            aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Unchecked

            .EndUpdate()

            '上位の予定工区があればチェックを入れる
            WkKey = ThatsNullInt(frmTop.gridGroup2.Item(frmTop.gridGroup2.Row, 0))
            ' The key comes from the current gridGroup2 row. Exit For sits inside the scroll
            ' branch, so a match already on screen is ticked and the search goes on, ticking any
            ' later row with the same key, while an off-screen match is scrolled into view and
            ' ends the search.
            For X = .Rows.Fixed + 1 To .Rows.Count - 1
                If ThatsNullInt(.Item(X, 0)) = WkKey Then
                    aRng = .GetCellRange(X, 3)
                    aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Checked
                    If X >= .TopRow And X <= .BottomRow Then
                    Else
                        .ShowCell(X, 3)
                        Exit For
                    End If
                End If
            Next X

        End With

        With lblWait0
            .Visible = False
        End With

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, vbCritical + vbOKOnly, "LoadWood")
            Err.Clear()
        End If
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Used in ePref mode, where gridPrice is hidden and this combo stands in for it: choosing
    ''' index n ticks gridPrice rows 0 to n and clears the rest, so the third entry ticks rows 0, 1
    ''' and 2; with no selection (index -1) all ten rows are cleared.
    ''' </summary>
    Private Sub cboCriBase_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCriBase.SelectedIndexChanged

        On Error Resume Next

        Dim X As Integer
        Dim aRng As C1.Win.C1FlexGrid.CellRange

        With gridPrice

            For X = 0 To 9
                If X <= cboCriBase.SelectedIndex Then
                    aRng = .GetCellRange(X, 0)
                    aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Checked
                Else
                    aRng = .GetCellRange(X, 0)
                    aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Unchecked
                End If
            Next X

            ' Both print buttons share one state, enabled only when CheckTarget finds a ticked
            ' tree row and a ticked price row.
            cmdPrint0.Enabled = CheckTarget()
            cmdPrint1.Enabled = cmdPrint0.Enabled

        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Handles both Activated and Shown; mbAgain makes the tree load run once, on whichever event
    ''' arrives first, and later activations do nothing.
    ''' </summary>
    Private Sub dlgPrintSet_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.Shown

        On Error Resume Next

        If mbAgain = False Then

            ' Painting the form first keeps it visible while the possibly slow load below fills
            ' the tree.
            Me.Refresh()
            cmdCancel.Focus()

            'ダイアログの初期表示
            Select Case geCriKind
                ' geCriKind picks the loader; every kind not named here, such as eRoumu or eUser,
                ' goes to LoadCri.
                Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                    LoadWood()
                Case genumCriKind.eWoodStand
                    LoadWoodSub()
                Case genumCriKind.ePref
                    LoadCriBase()
                Case genumCriKind.ePack
                    LoadCriPac()
                Case Else
                    LoadCri()
            End Select

            cmdPrint0.Enabled = CheckTarget()
            cmdPrint1.Enabled = cmdPrint0.Enabled

            ' Focus moves to the print button only when something printable is already ticked;
            ' otherwise it stays on Cancel.
            If cmdPrint0.Enabled Then cmdPrint0.Focus()

            ' CSV export is offered only for eUser.
            cmdSaveCSV.Visible = geCriKind = genumCriKind.eUser

            mbAgain = True

        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Sets the constructor-time defaults: A4 landscape, page numbers on, colour off and the first
    ''' five price types shown. Load later overwrites the paper, orientation, page-number and colour
    ''' fields from saved settings but keeps these price flags, which therefore decide the first
    ''' ticks in gridPrice.
    ''' </summary>
    Private Sub Form_Initialize_Renamed()

        On Error Resume Next

        mdPaperKind = Printing.PaperKind.A4
        mbPaperLandscape = True

        mbPageNumber = True
        mbColor = False
        mbPriceVisible(0) = True
        mbPriceVisible(1) = True
        mbPriceVisible(2) = True
        mbPriceVisible(3) = True
        mbPriceVisible(4) = True
        mnPriceVisibleCount = 5

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Prepares the form before it is shown: help link, printer name, saved print settings mapped
    ''' onto the controls, the price list and the tree columns. Filling the tree waits for the first
    ''' Activated or Shown event.
    ''' </summary>
    Private Sub dlgPrintSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

        Dim X As Integer
        Dim aRng As C1.Win.C1FlexGrid.CellRange

        'ヘルプ
        hlp.HelpNamespace = gsAppPath & "Help\EditCri.chm"                          'ヘルプファイルを指定する

        hlp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.ePrintSet).ToString)

        ' frmMain shows a wait cursor; because errors resume, the reset at the end is still
        ' reached.
        frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Cleared here so that the next Activated or Shown event loads the tree.
        mbAgain = False

        lblPrinter.Text = frmPrint.PrinterName

        ' These keys are the same ones cmdPrint_Click saves, so the dialog reopens with the last
        ' choices.
        mdPaperKind = GetDBSettingNumValueInteger(genumSettingType.eSystem, "単価管理.Print.PaperKind", , Printing.PaperKind.A4)
        mbPaperLandscape = GetDBSettingNumValueBoolean(genumSettingType.eSystem, "単価管理.Print.PaperLandscape", , True)
        mbPageNumber = GetDBSettingNumValueBoolean(genumSettingType.eSystem, "単価管理.Print.PaperPageNumber", , True)
        mbColor = GetDBSettingNumValueBoolean(genumSettingType.eSystem, "単価管理.Print.PaperColor", , False)

        If mbPaperLandscape Then
            optOrientationYoko.Checked = True
        Else
            optOrientationTate.Checked = True
        End If

        ' Only A4 and B5 have radio buttons; any other saved size shows as B5, and cmdPrint_Click
        ' then stores B5.
        If mdPaperKind = Printing.PaperKind.A4 Then
            optSizeA4.Checked = True
        Else
            optSizeB5.Checked = True
        End If


        With gridPrice

            ' A Control back colour makes the price list read-only: gridPrice_MouseDown toggles a
            ' box only when the back colour is Window, so in eWoodStand and ePref the user cannot
            ' tick prices by hand.
            Select Case geCriKind
                Case genumCriKind.eWoodStand, genumCriKind.ePref
                    .BackColor = System.Drawing.SystemColors.Control
                Case Else
                    .BackColor = System.Drawing.SystemColors.Window
            End Select

            .Cols(0).Width = 20
            ' ePack offers three fixed price columns and hides rows 3 and beyond; other kinds
            ' label all ten rows from gsPriceName.
            If geCriKind = genumCriKind.ePack Then

                For X = 0 To 2
                    .Item(X, 1) = Choose(X + 1, "基準単価", "建設物価(参考)", "積算資料(参考)")
                    If PriceVisible(X) = True Then
                        aRng = .GetCellRange(X, 0)
                        aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Checked
                    Else
                        aRng = .GetCellRange(X, 0)
                        aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Unchecked
                    End If
                Next X
                For X = 3 To .Rows.Count - 1
                    .Rows(X).Visible = False
                Next X

            Else

                For X = 0 To 9
                    .Item(X, 1) = gsPriceName(X)
                    If PriceVisible(X) = True Then
                        aRng = .GetCellRange(X, 0)
                        aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Checked
                    Else
                        aRng = .GetCellRange(X, 0)
                        aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Unchecked
                    End If
                Next X

            End If

        End With

        With grid

            ' Column layout shared by every loader: columns 0 to 2 carry keys and show only in
            ' staff mode, column 3 holds the selection tick and column 4 the tree label.
            .Cols.Count = 5
            .Item(0, 0) = "ID"
            .Item(0, 1) = "StrtCode"
            .Item(0, 2) = "EndCode"
            .Item(0, 3) = ""
            .Item(0, 4) = "分類名"

            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(4).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

            .Cols(0).Visible = gbStaffMode
            .Cols(1).Visible = gbStaffMode
            .Cols(2).Visible = gbStaffMode

            .Cols(0).Width = 6
            .Cols(1).Width = 6
            .Cols(2).Width = 6
            .Cols(3).Width = 20

            If gbStaffMode Then
                SetGridAllColTextAlignFixed(grid, C1.Win.C1FlexGrid.TextAlignEnum.CenterTop)
            Else
                ' Outside staff mode the header row is hidden as well.
                .Rows(0).Visible = False
            End If

        End With

        If mbPageNumber = True Then
            chkPage.CheckState = CheckState.Checked
        Else
            chkPage.CheckState = CheckState.Unchecked
        End If

        If mbColor = True Then
            chkColor.CheckState = CheckState.Checked
        Else
            chkColor.CheckState = CheckState.Unchecked
        End If

        ' ePref swaps the price grid for cboCriBase; gridPrice stays in use behind it because
        ' CheckTarget and cmdPrint_Click read its ticks, so the handler is called directly to
        ' bring them in line with the combo.
        If geCriKind = genumCriKind.ePref Then

            gridPrice.Visible = False
            cboCriBase.Visible = True
            SetCboCriBase()
            cboCriBase_SelectedIndexChanged(cboCriBase, New EventArgs)

        Else

            gridPrice.Visible = True
            cboCriBase.Visible = False

        End If

        frmMain.Cursor = System.Windows.Forms.Cursors.Default

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, vbCritical + vbOKOnly, "Form_Load")
            Err.Clear()
        End If
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Builds the tree for the remaining kinds from Cri_Ind, or from Cri_IndKB for eSizaiKensetu,
    ''' filtered by StrtCode ranges that geCriKind selects. It counts first and sizes the grid once,
    ''' then fills rows by index, so the count and fill queries must select the same records. Each
    ''' record expands into one or more tree rows; afterwards, nodes on the path to the ID selected
    ''' in frmTop.gridGroup3 are opened and the last matching row is ticked.
    ''' </summary>
    Private Sub LoadCri()

        On Error Resume Next

        Dim WkLevel As Integer, WkLevel1 As Integer, WkLevel2 As Integer, Level As Integer, i As Integer, BaseKeyDeg As Integer
        Dim sqlStr As String = ""
        Dim bExp As Boolean
        Dim BaseKey As Integer = ThatsNullInt(frmTop.gridGroup3.Item(frmTop.gridGroup3.Row, 0))
        Dim aRng As C1.Win.C1FlexGrid.CellRange
        Dim Cnt As Integer, tCnt As Integer

        With lblWait0
            .Visible = True
        End With
        With lblWait1
            .Visible = True
        End With

        With grid

            .BeginUpdate()

            ' The count queries end without a closing clause so that the ID conditions below can
            ' be appended with AND.
            Select Case geCriKind
                Case genumCriKind.eRoumu
                    sqlStr = "SELECT COUNT([ID]) FROM Cri_Ind WHERE LEFT(StrtCode,2)='81' "
                Case genumCriKind.eSizaiSekisan
                    sqlStr = "SELECT COUNT([ID]) FROM Cri_Ind WHERE ((LEFT(StrtCode, 4)>='0001' And LEFT(StrtCode, 4)<'8100') OR LEFT(StrtCode, 2)='85' OR LEFT(StrtCode, 2)='87' OR (LEFT(StrtCode,4)>='8900' And LEFT(StrtCode,4)<'9700')) "
                Case genumCriKind.eSizaiKensetu
                    sqlStr = "SELECT COUNT([ID]) FROM Cri_IndKB WHERE ((LEFT(StrtCode, 4)>='0001' And LEFT(StrtCode, 4)<'8100') OR LEFT(StrtCode, 2)='85' OR LEFT(StrtCode, 2)='87' OR (LEFT(StrtCode,4)>='8900' And LEFT(StrtCode,4)<'9700')) "
                Case genumCriKind.eKikai
                    sqlStr = "SELECT COUNT([ID]) FROM Cri_Ind WHERE ((LEFT(StrtCode, 4)>='8200' And LEFT(StrtCode, 4)<'8500') OR LEFT(StrtCode, 2)='86' OR LEFT(StrtCode, 2)='88') "
                Case genumCriKind.eOther
                    sqlStr = "SELECT COUNT([ID]) FROM Cri_Ind WHERE (((Left(StrtCode, 4)>='9700' And LEFT(StrtCode, 4)<'9850') OR (LEFT(StrtCode,4)>='9900' And LEFT(StrtCode,4)<'9950') OR LEFT(StrtCode,4)>='9990')) "
                Case genumCriKind.eExt
                    sqlStr = "SELECT COUNT([ID]) FROM Cri_Ind WHERE LEFT(StrtCode, 4) >= '9950' And LEFT(StrtCode, 4) < '9960' "
                Case genumCriKind.eUser
                    sqlStr = "SELECT COUNT([ID]) FROM Cri_Ind WHERE LEFT(StrtCode, 4) >= '9850' And LEFT(StrtCode, 4) < '9900' "
            End Select

            'まず、グリッドの行数をセット
            Cnt = 2
            'FH(1)の数を追加

            Using rsWk = gclsDbCri.DataTable(sqlStr & " AND [ID] MOD 10000=1;")
                If Not rsWk Is Nothing _
                        AndAlso rsWk.Rows.Count > 0 Then
                    Cnt += ThatsNullInt(rsWk.Rows(0)(0))
                End If
            End Using

            'FH(2)の数を追加
            Using rsWk = gclsDbCri.DataTable(sqlStr & " AND [ID] MOD 100=1;")
                If Not rsWk Is Nothing _
                        AndAlso rsWk.Rows.Count > 0 Then
                    Cnt += ThatsNullInt(rsWk.Rows(0)(0))
                End If
            End Using

            'SH数を追加
            If Not (geCriKind <> genumCriKind.eSizaiSekisan AndAlso
                geCriKind <> genumCriKind.eSizaiKensetu AndAlso
                geCriKind <> genumCriKind.eKikai AndAlso
                geCriKind <> genumCriKind.eOther AndAlso
                geCriKind <> genumCriKind.eUser) _
                OrElse geCriKind = genumCriKind.eExt Then
                ' The condition holds for eSizaiSekisan, eSizaiKensetu, eKikai, eOther, eUser and
                ' eExt, so only eRoumu skips adding one row per record.
                Using rsWk = gclsDbCri.DataTable(sqlStr)
                    If Not rsWk Is Nothing _
                            AndAlso rsWk.Rows.Count > 0 Then
                        Cnt += ThatsNullInt(rsWk.Rows(0)(0))
                    End If
                End Using
            End If

            ' Row total = 2 (header and heading) + records with ID mod 10000 = 1 + records with ID
            ' mod 100 = 1 + all records when the tree goes to level 3. This matches the fill loop:
            ' with level 3, record 10001 yields rows at levels 1, 2 and 3, record 10101 at levels
            ' 2 and 3, and record 10102 at level 3 only. For eRoumu the tree stops at level 2, so
            ' a plain record yields no row and is not counted.
            .Rows.Count = Cnt

            Select Case geCriKind
                Case genumCriKind.eRoumu
                    sqlStr = "SELECT * FROM Cri_Ind WHERE LEFT(StrtCode,2)='81' ORDER BY [ID]"
                Case genumCriKind.eSizaiSekisan
                    sqlStr = "SELECT * FROM Cri_Ind WHERE ((LEFT(StrtCode, 4)>='0001' And LEFT(StrtCode, 4)<'8100') OR LEFT(StrtCode, 2)='85' OR LEFT(StrtCode, 2)='87' OR (LEFT(StrtCode,4)>='8900' And LEFT(StrtCode,4)<'9700')) ORDER BY [ID]"
                Case genumCriKind.eSizaiKensetu
                    sqlStr = "SELECT * FROM Cri_IndKB WHERE ((LEFT(StrtCode, 4)>='0001' And LEFT(StrtCode, 4)<'8100') OR LEFT(StrtCode, 2)='85' OR LEFT(StrtCode, 2)='87' OR (LEFT(StrtCode,4)>='8900' And LEFT(StrtCode,4)<'9700')) ORDER BY [ID]"
                Case genumCriKind.eKikai
                    sqlStr = "SELECT * FROM Cri_Ind WHERE ((LEFT(StrtCode, 4)>='8200' And LEFT(StrtCode, 4)<'8500') OR LEFT(StrtCode, 2)='86' OR LEFT(StrtCode, 2)='88') ORDER BY [ID]"
                Case genumCriKind.eOther
                    sqlStr = "SELECT * FROM Cri_Ind WHERE (((Left(StrtCode, 4)>='9700' And LEFT(StrtCode, 4)<'9850') OR (LEFT(StrtCode,4)>='9900' And LEFT(StrtCode,4)<'9950') OR LEFT(StrtCode,4)>='9990')) ORDER BY [ID]"
                Case genumCriKind.eExt
                    sqlStr = "SELECT * FROM Cri_Ind WHERE LEFT(StrtCode,3)='995' ORDER BY [ID]"
                Case genumCriKind.eUser
                    sqlStr = "SELECT * FROM Cri_Ind WHERE StrtCode>='985' AND StrtCode<'990' ORDER BY [ID]"
            End Select

            Using rsWk = gclsDbCri.DataTable(sqlStr)
                If Not rsWk Is Nothing _
                        AndAlso rsWk.Rows.Count > 0 Then
                    ' Filling starts right after the fixed rows, with the kind's display name as
                    ' the level-0 heading.
                    Cnt = .Rows.Fixed
                    .Item(Cnt, 4) = GetCriKindName(geCriKind)
                    .SetCellImage(Cnt, 4, frmTop.ils.Images(2))
                    .Rows(Cnt).IsNode = True
                    .Rows(Cnt).Node.Level = 0
                    Cnt += 1
                    ' eRoumu trees stop at level 2; all other kinds reach level 3.
                    If geCriKind = genumCriKind.eRoumu Then
                        Level = 2
                    Else
                        Level = 3
                    End If
                    For tCnt = 0 To rsWk.Rows.Count - 1
                        BaseKeyDeg = ThatsNullInt(rsWk.Rows(tCnt)(0))
                        ' A record's level comes from its ID: mod 10000 = 1 marks a top group, mod
                        ' 100 = 1 a second-level group, anything else a leaf; top groups also
                        ' update the progress label from record column 3.
                        If BaseKeyDeg Mod 10000 = 1 Then

                            WkLevel = 1
                            lblWait1.Text = ThatsNull(rsWk.Rows(tCnt)(3))
                            lblWait1.Refresh()
                        Else
                            If BaseKeyDeg Mod 100 = 1 Then
                                WkLevel = 2
                            Else
                                WkLevel = 3
                            End If
                        End If
                        ' One row per level, from the record's own level down to Level, each
                        ' carrying the same ID and codes; the label for level i comes from record
                        ' column i + 2, so columns 3, 4 and 5 name levels 1, 2 and 3, and a null
                        ' leaves the label empty.
                        For i = WkLevel To Level
                            .Rows(Cnt).IsNode = True
                            .Rows(Cnt).Node.Level = i
                            .Item(Cnt, 0) = rsWk.Rows(tCnt)(0)
                            .Item(Cnt, 1) = rsWk.Rows(tCnt)(1)
                            .Item(Cnt, 2) = rsWk.Rows(tCnt)(2)
                            If Not IsDBNull(rsWk.Rows(tCnt)(i + 2)) Then
                                .Item(Cnt, 4) = rsWk.Rows(tCnt)(i + 2)
                            End If
                            Cnt += 1
                        Next i
                    Next
                End If
            End Using

            ' All boxes start unticked before the selected row is ticked below.
            aRng = .GetCellRange(.Rows.Fixed, 3, .Rows.Count - 1, 3)
            aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Unchecked

            tCnt = 0
            ' BaseKey is the ID selected in frmTop.gridGroup3, and Int of a / division floors the
            ' quotient. Level-1 rows open when the ID / 10000 parts match, level-2 rows when the
            ' ID / 100 parts match, and deeper rows when the ID matches or shares its / 100 part;
            ' every other node is collapsed. With BaseKey 10203, rows of 10001 and 10201 open and
            ' the leaf 10203 sets tCnt; a leaf matching only on / 100 opens but does not set tCnt.
            For Cnt = .Rows.Fixed + 1 To .Rows.Count - 1
                bExp = False
                Select Case .Rows(Cnt).Node.Level
                    Case 1
                        If Int(ThatsNullInt(.Item(Cnt, 0)) / 10000) = Int(BaseKey / 10000) Then
                            bExp = True
                            tCnt = Cnt
                        End If
                    Case 2
                        If Int(ThatsNullInt(.Item(Cnt, 0)) / 100) = Int(BaseKey / 100) Then
                            bExp = True
                            tCnt = Cnt
                        End If
                    Case Else
                        If ThatsNullInt(.Item(Cnt, 0)) = BaseKey Then
                            bExp = True
                            tCnt = Cnt
                        ElseIf Int(ThatsNullInt(.Item(Cnt, 0)) / 100) = Int(BaseKey / 100) Then
                            bExp = True
                        End If
                End Select
                If bExp Then
                    .Rows(Cnt).Node.Collapsed = False
                Else
                    .Rows(Cnt).Node.Collapsed = True
                End If
            Next Cnt

            .EndUpdate()

            ' A non-zero row number counts as True; 0 cannot be a match because the scan starts
            ' below the heading.
            If tCnt Then

                aRng = .GetCellRange(tCnt, 3)
                aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Checked

                If tCnt >= .TopRow And tCnt <= .BottomRow Then
                Else
                    .ShowCell(tCnt, 3)
                End If

            End If

        End With

        With lblWait0
            .Visible = False
        End With
        With lblWait1
            .Visible = False
        End With

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, vbCritical + vbOKOnly, "LoadCri")
            Err.Clear()
        End If
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' ePack needs no category tree: the grid is cut back to a single level-0 row, already ticked,
    ''' so whether printing is enabled then depends only on the price ticks.
    ''' </summary>
    Private Sub LoadCriPac()

        On Error Resume Next

        Dim Cnt As Integer
        Dim aRng As C1.Win.C1FlexGrid.CellRange

        With grid
            ' Setting the count to Rows.Fixed + 1 discards any earlier data rows.
            .Rows.Count = .Rows.Fixed + 1
            .Rows(.Rows.Count - 1).IsNode = True
            .Rows(.Rows.Count - 1).Node.Level = 0
            .Item(.Rows.Count - 1, 4) = "代表規格単価"
            aRng = .GetCellRange(.Rows.Count - 1, 3)
            aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Checked

        End With

        With lblWait0
            .Visible = False
        End With
        With lblWait1
            .Visible = False
        End With

        Exit Sub

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        On Error Resume Next

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Opens the printer setup with the size and orientation currently chosen on the form, not the
    ''' stored fields, then shows the printer name frmPrint reports afterwards.
    ''' </summary>
    Private Sub cmdPrintSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintSetting.Click

        On Error Resume Next

        Dim PaperKind As Printing.PaperKind = If(optSizeA4.Checked = True, Printing.PaperKind.A4, Printing.PaperKind.B5)
        Dim PaperLandscape As Boolean = optOrientationYoko.Checked

        frmPrint.ShowPrinterSetup(PaperKind, PaperLandscape)
        lblPrinter.Text = frmPrint.PrinterName

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Shared by both print buttons: cmdPrint0 prints directly and cmdPrint1 previews. It copies
    ''' the form's choices into the fields behind the Friend properties, saves them as settings and
    ''' runs frmPrint with this dialog as the source.
    ''' </summary>
    Friend Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrint0.Click, cmdPrint1.Click

        On Error Resume Next

        Dim PriceCount As Integer

        Dim PrintMode As Integer
        Dim X As Integer

        If sender Is cmdPrint0 Then
            PrintMode = 0
        Else
            PrintMode = 1
        End If

        ' eWoodStand has no prices, so the price ticks are neither counted nor copied, leaving the
        ' earlier flags in place; PriceVisible reports False there anyway.
        Select Case geCriKind
            Case genumCriKind.eWoodStand
                'Do Nothing
            Case Else
                '単価セット
                With gridPrice
                    For X = .Rows.Fixed To .Rows.Count - 1
                        If .GetCellCheck(X, 0) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                            PriceCount += 1
                        End If
                    Next X
                    If optOrientationYoko.Checked Then
                        'Do Nothing
                    Else
                        ' Portrait allows at most five price types; with six or more ticked the
                        ' method stops here, leaving every field and setting unchanged and the
                        ' dialog open. In ePref mode SetCboCriBase already limits portrait to five
                        ' entries.
                        If PriceCount > 5 Then
                            MsgBox("縦印刷では単価を５種類までしか選択できません。", vbCritical + vbOKOnly, "確認メッセージ")
                            gridPrice.Focus()
                            Exit Sub
                        End If
                    End If
                    ' Each gridPrice row overwrites the flag slot with its own row number.
                    For X = .Rows.Fixed To .Rows.Count - 1
                        mbPriceVisible(X) = (.GetCellCheck(X, 0) = C1.Win.C1FlexGrid.CheckEnum.Checked)
                        mnPriceVisibleCount = PriceCount
                    Next X
                End With
        End Select

        If optSizeA4.Checked Then
            mdPaperKind = Printing.PaperKind.A4
        Else
            mdPaperKind = Printing.PaperKind.B5
        End If
        If optOrientationYoko.Checked Then
            mbPaperLandscape = True
        Else
            mbPaperLandscape = False
        End If
        mbPageNumber = (chkPage.CheckState = CheckState.Checked)
        mbColor = (chkColor.CheckState = CheckState.Checked)
        mbPreview = (PrintMode = 1)

        frmMain.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Saved under the same keys Load reads, so the next opening starts from these choices.
        SaveDBSetting(genumSettingType.eSystem, "単価管理.Print.PaperKind", vbTab & "NotSave" & vbTab, mdPaperKind)
        SaveDBSetting(genumSettingType.eSystem, "単価管理.Print.PaperLandscape", vbTab & "NotSave" & vbTab, mbPaperLandscape)
        SaveDBSetting(genumSettingType.eSystem, "単価管理.Print.PaperPageNumber", vbTab & "NotSave" & vbTab, mbPageNumber)
        SaveDBSetting(genumSettingType.eSystem, "単価管理.Print.PaperColor", vbTab & "NotSave" & vbTab, mbColor)

        ' The result is Cancel while printing runs and becomes OK only at the end; frmPrint is
        ' hidden before it renders.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        frmPrint.Hide()

        Select Case geCriKind
            Case genumCriKind.ePref
                ' ePref output goes through PrintCriBase and every other kind through Print; both
                ' receive the dialog itself.
                frmPrint.PrintCriBase(Me)
            Case Else
                frmPrint.Print(Me)
        End Select

        ' Direct printing hides frmPrint again; preview shows it modally, owned by this dialog,
        ' and the method waits until it closes.
        If PrintMode = 0 Then
            frmPrint.Hide()
        Else
            frmPrint.ShowDialog(Me)
        End If

        frmMain.Cursor = System.Windows.Forms.Cursors.Default

        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, vbCritical + vbOKOnly, "cmdPrint_Click")
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' In ePref mode the number of price types on offer depends on orientation, so the combo is
    ''' rebuilt when the orientation changes. Both buttons raise CheckedChanged on a switch, but
    ''' only the one that became checked does the rebuild.
    ''' </summary>
    Private Sub optOrientation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optOrientationTate.CheckedChanged, optOrientationYoko.CheckedChanged

        On Error Resume Next

        Dim Rdo As RadioButton = TryCast(sender, RadioButton)
        If Rdo.Checked Then
            If geCriKind = genumCriKind.ePref Then
                SetCboCriBase()
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Double-clicking a label in column 4 opens or closes that row's node; clicks elsewhere,
    ''' including on the header, are ignored.
    ''' </summary>
    Private Sub grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.DoubleClick

        On Error Resume Next

        Dim tRow As Integer, tCol As Integer
        With grid
            tRow = .MouseRow
            tCol = .MouseCol
            If tCol = 4 And tRow >= .Rows.Fixed And tRow <= .Rows.Count - 1 Then
                If .Rows(tRow).Node.Collapsed = True Then
                    .Rows(tRow).Node.Collapsed = False
                Else
                    .Rows(tRow).Node.Collapsed = True
                End If
            End If
        End With
        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, vbCritical + vbOKOnly, "grid_DblClick")
            Err.Clear()
        End If
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Clicking a box in column 3 flips it and carries the new state to the row's subtree, the
    ''' following rows with a deeper level. Unchecking also clears the ancestors, so no group stays
    ''' ticked with part of it cleared; checking does not tick ancestors.
    ''' </summary>
    Private Sub grid_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseDown

        On Error Resume Next

        Dim X As Integer, Y As Integer
        Dim aRng As C1.Win.C1FlexGrid.CellRange
        Dim Level As Integer, bExp As C1.Win.C1FlexGrid.CheckEnum
        Dim BaseLevel As Integer, WkLevel As Integer

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        With grid
            Y = .MouseRow
            X = .MouseCol

            If X = 3 And Y >= .Rows.Fixed And Y <= .Rows.Count - 1 Then
                '縦軸３列目をクリックした時の処理
                Level = .Rows(Y).Node.Level
                bExp = .GetCellCheck(Y, 3)
                If bExp = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                    bExp = C1.Win.C1FlexGrid.CheckEnum.Unchecked
                Else
                    bExp = C1.Win.C1FlexGrid.CheckEnum.Checked
                End If
                aRng = .GetCellRange(Y, 3)
                aRng.Checkbox = bExp
                ' Walking upward, each row shallower than BaseLevel is the next ancestor: it is
                ' cleared and BaseLevel drops by one. For a level-3 row this clears the nearest
                ' level-2 row above, then the level-1 row above that, then the level-0 heading.
                If bExp = C1.Win.C1FlexGrid.CheckEnum.Unchecked Then
                    BaseLevel = Level
                    For WkLevel = Y - 1 To .Rows.Fixed Step -1
                        If BaseLevel > .Rows(WkLevel).Node.Level Then
                            aRng = .GetCellRange(WkLevel, 3)
                            aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Unchecked
                            BaseLevel -= 1
                        End If
                    Next WkLevel
                End If
                ' The subtree ends at the first following row whose level is not deeper than the
                ' clicked row's.
                For WkLevel = Y + 1 To .Rows.Count - 1
                    If Level >= .Rows(WkLevel).Node.Level Then
                        Exit For
                    End If
                    aRng = .GetCellRange(WkLevel, 3)
                    aRng.Checkbox = bExp
                Next WkLevel
                cmdPrint0.Enabled = CheckTarget()
                cmdPrint1.Enabled = cmdPrint0.Enabled
            End If

        End With

        Me.Cursor = System.Windows.Forms.Cursors.Default
        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, vbCritical + vbOKOnly, "grid_MouseDown")
            Err.Clear()
        End If
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Decides whether printing can start: at least one ticked row in grid column 3 and, except in
    ''' eWoodStand, at least one ticked row in gridPrice column 0. The tick handlers and the first
    ''' activation call it to set both print buttons.
    ''' </summary>
    Private Function CheckTarget() As Boolean

        On Error Resume Next

        Dim X As Integer
        Dim bOK As Boolean

        With grid
            For X = .Rows.Fixed To .Rows.Count - 1
                If .GetCellCheck(X, 3) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                    bOK = True
                    Exit For
                End If
            Next X
        End With
        If bOK Then
            Select Case geCriKind
                Case genumCriKind.eWoodStand
                    'Do Nothing
                Case Else
                    ' The tree condition held, so now the price condition alone decides.
                    bOK = False
                    '単価セット
                    With gridPrice
                        For X = .Rows.Fixed To .Rows.Count - 1
                            If .GetCellCheck(X, 0) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                                bOK = True
                                Exit For
                            End If
                        Next X
                    End With
            End Select
        End If
        CheckTarget = bOK

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, vbCritical + vbOKOnly, "CheckTarget")
            Err.Clear()
        End If
        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' Toggles the clicked price tick and re-evaluates the print buttons; the back-colour test
    ''' keeps the list fixed in the modes where Load greys it.
    ''' </summary>
    Private Sub gridPrice_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridPrice.MouseDown

        On Error Resume Next

        Dim X As Integer, Y As Integer
        Dim aRng As C1.Win.C1FlexGrid.CellRange

        With gridPrice

            Y = .MouseRow
            X = .MouseCol

            If X = 0 And Y >= .Rows.Fixed And Y <= .Rows.Count - 1 _
                    And .BackColor.Equals(System.Drawing.SystemColors.Window) Then
                If .GetCellCheck(Y, X) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                    aRng = .GetCellRange(Y, X)
                    aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Unchecked
                Else
                    aRng = .GetCellRange(Y, X)
                    aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Checked
                End If
                cmdPrint0.Enabled = CheckTarget()
                cmdPrint1.Enabled = cmdPrint0.Enabled
            End If

        End With

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, vbCritical + vbOKOnly, "gridPrice_MouseDown")
            Err.Clear()
        End If
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Builds the tree for ePref from Cri_Base_Ind ordered by 県ID then 種別ID, adding rows one at a
    ''' time. A record with 種別ID 0 starts a level-1 prefecture node and sets KenID for the records
    ''' after it. Any other record adds a level-2 group row when its BigName differs from the
    ''' previous group's, then always adds a level-3 row.
    ''' </summary>
    Private Sub LoadCriBase()

        On Error Resume Next

        Dim Row As Integer, WkLevel As Integer, Level As Integer, i As Integer, KenID As Integer, BigName As String = ""
        Dim bExp As Boolean, BaseKey(2) As Integer
        Dim aRng As C1.Win.C1FlexGrid.CellRange, Cnt As Integer, tCnt As Integer
        Dim sqlWk As String

        With lblWait0
            .Visible = True
        End With
        With lblWait1
            .Visible = True
        End With

        With grid

            .BeginUpdate()

            '件数の読み込み
            .Rows.Count = .Rows.Fixed
            Cnt = .Rows.Count
            .Rows.Count = Cnt + 1

            '見出し行にセット
            .Item(Cnt, 4) = "県単価"
            .Rows(Cnt).IsNode = True
            .Rows(Cnt).Node.Level = 0

            '項目リスト
            sqlWk = "SELECT * FROM Cri_Base_Ind ORDER BY 県ID,種別ID;"
            Using rsWk = gclsDbCri.DataTable(sqlWk)
                If Not rsWk Is Nothing _
                        AndAlso rsWk.Rows.Count > 0 Then
                    For tCnt = 0 To rsWk.Rows.Count - 1

                        If ThatsNullInt(rsWk.Rows(tCnt)!種別ID) = 0 Then
                            Cnt = .Rows.Count
                            .Rows.Count = Cnt + 1
                            KenID = ThatsNullInt(rsWk.Rows(tCnt)!県ID)
                            .Item(Cnt, 0) = KenID
                            .Item(Cnt, 4) = ThatsNull(rsWk.Rows(tCnt)!BigName)
                            .Rows(Cnt).IsNode = True
                            .Rows(Cnt).Node.Level = 1
                        Else
                            ' Example: records (1, 0, A), (1, 10, X with MdlName m1) and (1, 11, X
                            ' with no MdlName) give A at level 1, X at level 2 with 10 in column
                            ' 1, then leaves m1 (10) and X (11) at level 3, the last falling back
                            ' to BigName as its label.
                            If ThatsNull(rsWk.Rows(tCnt)!BigName) <> BigName Then
                                Cnt = .Rows.Count
                                .Rows.Count = Cnt + 1
                                .Item(Cnt, 0) = KenID
                                .Item(Cnt, 1) = ThatsNullInt(rsWk.Rows(tCnt)!種別ID)
                                .Item(Cnt, 4) = ThatsNull(rsWk.Rows(tCnt)!BigName)
                                .Rows(Cnt).IsNode = True
                                .Rows(Cnt).Node.Level = 2
                                BigName = ThatsNull(rsWk.Rows(tCnt)!BigName)
                            End If
                            Cnt = .Rows.Count
                            .Rows.Count = Cnt + 1
                            .Item(Cnt, 0) = KenID
                            .Item(Cnt, 1) = ThatsNullInt(rsWk.Rows(tCnt)!種別ID)
                            If Len(ThatsNull(rsWk.Rows(tCnt)!MdlName)) > 0 Then
                                .Item(Cnt, 4) = ThatsNull(rsWk.Rows(tCnt)!MdlName)
                            Else
                                .Item(Cnt, 4) = ThatsNull(rsWk.Rows(tCnt)!BigName)
                            End If
                            .Rows(Cnt).IsNode = True
                            .Rows(Cnt).Node.Level = 3
                        End If

                    Next
                End If
            End Using

            aRng = .GetCellRange(.Rows.Fixed, 3, .Rows.Count - 1, 3)
            aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Unchecked

            ' Matching keys come from frmTop.gridGroup3: the prefecture from column 0 of the
            ' current row, the group from column 1 of its first data row, and the leaf from column
            ' 1 of the current row.
            BaseKey(0) = ThatsNullInt(frmTop.gridGroup3.Item(frmTop.gridGroup3.Row, 0))
            BaseKey(1) = ThatsNullInt(frmTop.gridGroup3.Item(frmTop.gridGroup3.Rows.Fixed, 1))
            BaseKey(2) = ThatsNullInt(frmTop.gridGroup3.Item(frmTop.gridGroup3.Row, 1))

            tCnt = 0
            ' Same open-and-tick rule as LoadCri, but keyed by prefecture and 種別ID instead of ID
            ' parts; tCnt ends as the last matching row.
            For Row = .Rows.Fixed + 1 To .Rows.Count - 1
                bExp = False
                Select Case .Rows(Row).Node.Level
                    Case 1
                        If ThatsNullInt(.Item(Row, 0)) = BaseKey(0) Then
                            bExp = True
                            tCnt = Row
                        End If
                    Case 2
                        If ThatsNullInt(.Item(Row, 0)) = BaseKey(0) _
                                And ThatsNullInt(.Item(Row, 1)) = BaseKey(1) Then
                            bExp = True
                            tCnt = Row
                        End If
                    Case Else
                        If ThatsNullInt(.Item(Row, 0)) = BaseKey(0) _
                                And ThatsNullInt(.Item(Row, 1)) = BaseKey(2) Then
                            bExp = True
                            tCnt = Row
                        End If
                End Select
                If bExp Then
                    .Rows(Row).Node.Collapsed = False
                Else
                    .Rows(Row).Node.Collapsed = True
                End If
            Next Row

            .EndUpdate()

            If tCnt Then
                '上位の予定工区があればチェックを入れる
                aRng = .GetCellRange(tCnt, 3)
                aRng.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Checked
                If tCnt >= .TopRow And tCnt <= .BottomRow Then
                Else
                    .ShowCell(tCnt, 3)
                End If
            End If

        End With

        With lblWait0
            .Visible = False
        End With
        With lblWait1
            .Visible = False
        End With

        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, vbCritical + vbOKOnly, "LoadCriPac")
            Err.Clear()
        End If
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Refills cboCriBase with 1 to 10 entries in landscape or 1 to 5 in portrait, keeping the
    ''' earlier index when it still exists; it is read before the list is cleared. With nothing
    ''' selected yet, index 4 (five types) is chosen, and an index beyond the new list falls back to
    ''' 0, so switching from landscape with nine types (index 8) to portrait selects one type.
    ''' Changing SelectedIndex raises SelectedIndexChanged, which re-ticks gridPrice.
    ''' </summary>
    Private Sub SetCboCriBase()

        On Error Resume Next

        Dim idx As Integer
        Dim KindCnt As Integer, Kind As Integer

        With cboCriBase

            If .SelectedIndex >= 0 Then
                idx = .SelectedIndex
            Else
                idx = 4
            End If

            If optOrientationYoko.Checked Then
                KindCnt = 10
            Else
                KindCnt = 5
            End If

            .Items.Clear()

            For Kind = 1 To KindCnt
                .Items.Add(Kind & "種類")
            Next Kind

            If idx <= .Items.Count - 1 Then
                .SelectedIndex = idx
            Else
                .SelectedIndex = 0
            End If

        End With

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Returns the label path from the top group down to the given row, joined with " / " and
    ''' excluding the level-0 heading. Walking upward, it prepends each row shallower than the last
    ''' one added and stops at the heading, so a leaf m1 under X under A gives "A / X / m1". Row is
    ''' only read.
    ''' </summary>
    Friend Function GetGroupName(ByRef Row As Integer) As String

        On Error Resume Next

        Dim i As Integer, Level As Integer, strGroup As String

        With grid
            Level = .Rows(Row).Node.Level
            strGroup = ThatsNull(.Item(Row, 4))
            For i = Row - 1 To .Rows.Fixed Step -1
                If .Rows(i).Node.Level = 0 Then
                    Exit For
                ElseIf Level > .Rows(i).Node.Level Then
                    strGroup = ThatsNull(.Item(i, 4)) & " / " & strGroup
                    Level = .Rows(i).Node.Level
                End If
            Next i
        End With

        Return strGroup

        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' Copies the price ticks into the flags and count as cmdPrint_Click does, but without the
    ''' portrait limit, then asks for a file name and has frmPrint.MakeCsv write the file.
    ''' </summary>
    Private Sub cmdSaveCSV_Click(sender As Object, e As EventArgs) Handles cmdSaveCSV.Click

        On Error Resume Next

        ' Static keeps the flag for the life of this dialog instance, so the folder under
        ' gsAppPath is preset only for the first save.
        Static bInitDirSet As Boolean
        Dim myRet As Integer
        mnPriceVisibleCount = 0
        With gridPrice
            For X As Integer = .Rows.Fixed To .Rows.Count - 1
                mbPriceVisible(X) = (.GetCellCheck(X, 0) = C1.Win.C1FlexGrid.CheckEnum.Checked)
                If .GetCellCheck(X, 0) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                    mnPriceVisibleCount += 1
                End If
            Next X
        End With

        Using MyDialog = New SaveFileDialog With {
                .CheckPathExists = True,
                .ValidateNames = True,
                .Filter = "CSV文書 (*.csv)|*.csv"
                }
            If Not bInitDirSet Then
                MyDialog.InitialDirectory = gsAppPath & "Data\見積書"
                bInitDirSet = True
            End If
            MyDialog.FileName = "無題1"
            If MyDialog.ShowDialog() = DialogResult.OK Then
                ' Err is cleared first so that the check below reflects only MakeCsv.
                Err.Clear()
                frmPrint.MakeCsv(Me, MyDialog.FileName)
                If Err.Number <> 0 Then
                    MsgBox("ファイルを保存できませんでした" & vbCrLf & Err.Description, vbCritical + vbOKOnly, "確認メッセージ")
                    Err.Clear()
                Else
                    myRet = MsgBox("ファイルを保存しました" & vbCrLf & "作成したCSVファイルを表示しますか？" & vbCrLf & vbCrLf &
                                   "保存した場所：" & vbCrLf & ChrW(12288) & MyDialog.FileName, MsgBoxStyle.YesNo, "確認メッセージ")
                    ' 6 is the Yes result of MsgBox; on Yes the saved file is passed to
                    ' ExecuteFile with a maximised window style.
                    If myRet = 6 Then
                        ExecuteFile(MyDialog.FileName, False, ProcessWindowStyle.Maximized)
                    End If
                End If
            End If
        End Using

        If Err.Number <> 0 Then Err.Clear()

    End Sub

End Class
