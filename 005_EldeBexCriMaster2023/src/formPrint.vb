''' <summary>
''' Builds a price-list report from the groups ticked in a print-settings dialog and either shows it
''' in the preview pane, sends it to the printer, or writes it as a CSV file. Print and MakeCsv walk
''' the dialog's tree grid and, for each ticked leaf row, pick LoadWood, LoadPac or LoadCri by the
''' global geCriKind; each loader runs a query and reshapes the rows so that column 0 is the code,
''' column 1 a sort number, columns 2 to 4 name, standard and unit, and the remaining columns
''' prices. PrintCriBase does the same from per-prefecture base tables through LoadCriBase, and
''' splits a long price list into several column blocks. Initialize must run before Header, because
''' Header reads the margins that Initialize sets, and Header must run before any data row is added,
''' because it sizes every column and fills row 0. Most routines run under On Error Resume Next, so
''' a failing statement is skipped and only staff mode shows the error text.
''' </summary>
Friend Class formPrint

    Public Sub New()
        InitializeComponent()
        ' A new PrinterSettings starts on the system default printer, so PrinterName,
        ' ShowPrinterSetup and every Print call below find a non-null settings object from
        ' construction on.
        prev.PreviewPane.PrinterSettings = New System.Drawing.Printing.PrinterSettings()
    End Sub

    Friend ReadOnly Property PrinterName() As String
        Get
            ' If reading the settings fails, the property keeps its default of Nothing rather than
            ' raising an error to the caller.
            On Error Resume Next
            If prev.PreviewPane.PrinterSettings IsNot Nothing Then
                PrinterName = prev.PreviewPane.PrinterSettings.PrinterName
            Else
                ' The fallback creates a PrintDocument only to read its default printer name, and
                ' disposes of it straight away.
                Dim pd As New System.Drawing.Printing.PrintDocument()
                PrinterName = pd.PrinterSettings.PrinterName

                pd.Dispose()
            End If
            'エラー発生時は何もしない
            If (Err.Number <> 0) Then Err.Clear()
        End Get
    End Property
    ''' <summary>
    ''' Report title, taken in Header from the selected cell of frmTop.gridGroup0; Print uses it as
    ''' the text of each page header.
    ''' </summary>
    Private msTitle As String
    Private mlCurrentX As Double
    Private mlCurrentY As Double
    '******************************************************************
    '概要　: 初期化処理
    '引数　: ref dlgPrintSetTemp As dlgPrintSet
    '戻値　: なし
    '備考　: 全てのメソッドの最初に呼ばれる 
    '******************************************************************
    Private Sub Initialize(ByRef dlgPrintSetTemp As dlgPrintSet)

        ' A failing assignment is skipped and the remaining settings are still applied.
        On Error Resume Next

        ' Applies the dialog's orientation, paper and colour, then fixed margins of 10 mm on the
        ' left, right and bottom and 15 mm on the top. Header later subtracts the left and right
        ' margins when it sizes the name columns, and Print subtracts the top and bottom margins
        ' when it counts rows per page, so this must come first.
        With Me.doc.PageLayout
            .PageSettings.Landscape = dlgPrintSetTemp.PaperLandscape
            .PageSettings.PaperKind = dlgPrintSetTemp.PaperKind
            .PageSettings.Color = dlgPrintSetTemp.Color
            'ページの余白を設定
            .PageSettings.LeftMargin = CType("10mm", C1.C1Preview.Unit)
            .PageSettings.RightMargin = CType("10mm", C1.C1Preview.Unit)
            .PageSettings.TopMargin = CType("15mm", C1.C1Preview.Unit)
            .PageSettings.BottomMargin = CType("10mm", C1.C1Preview.Unit)

            'ドキュメント情報
            Me.doc.DocumentInfo.Title = gsTitle
            ' The document subject is the kind name for the current global geCriKind, and the
            ' title comes from gsTitle.
            Me.doc.DocumentInfo.Subject = mdlProc.GetCriKindName(geCriKind)

        End With

        'エラー発生時は何もしない。
        If (Err.Number <> 0) Then Err.Clear()

    End Sub
    '******************************************************************
    '概要　: 子要素が存在するか調査する
    '引数　: ByRef dlgPrintSetTemp As dlgPrintSet:ダイアログオブジェクト
    '      : ByVal Row As Integer:Row番号
    '戻値　: Boolean:結果
    '備考　: dlgPrintSetTempとRowを指定
    '******************************************************************

    Private Function CheckHaveChild(ByRef dlgPrintSetTemp As dlgPrintSet, ByVal Row As Integer) As Boolean
        ' A row counts as having children when the next row sits at a deeper tree level. The last
        ' row has no next row, so nothing is assigned and the Boolean default False comes back.
        ' Print, PrintCriBase and MakeCsv use this test so that only leaf rows produce output.
        On Error Resume Next

        With dlgPrintSetTemp.grid
            '次の行が存在する場合の処理
            If Row < .Rows.Count - 1 Then
                'Treeレベルが違う場合 子アイテムが存在する
                If .Rows(Row).Node.Level < .Rows(Row + 1).Node.Level Then
                    CheckHaveChild = True
                Else
                    'Treeレベルが同じ or 次の場合 子アイテムは存在しない
                    CheckHaveChild = False
                End If
            End If
        End With

        'エラー発生時は何もしない。
        If (Err.Number <> 0) Then Err.Clear()

    End Function

    '******************************************************************
    '概要　: フィルタ作成
    '引数　: なし
    '戻値　: String型:部分SQL文
    '備考　: frmTopのチェック状況からフィルタを生成する
    '******************************************************************
    Private Function GetFilter() As String
        ' Turns the four filter check boxes on frmTop into an extra SQL condition on the length of
        ' [Code], which the loaders append after their own WHERE text.
        On Error Resume Next

        '    売上:004-4510   標準:004-4520   見積:004-4530
        'SQL "... AND ([Code]='1010010410' OR [Code]='1020010410' OR [Code]='1030010410)"

        Dim strSQL As String = ""
        Dim i As Integer, iChk As Integer
        ' The index order matters below: boxes 0 to 2 map to code lengths 10, 11 and 12, box 3
        ' adds length 14, and box 0 also adds length 15.
        Dim chkFilter(3) As CheckBox

        'チェックボックスはfrmTop上にある
        '順番変わると↓も一緒に変える必要アリ
        chkFilter(0) = frmTop.chkFilter0Stan
        chkFilter(1) = frmTop.chkFilter1Land
        chkFilter(2) = frmTop.chkFilter2User
        chkFilter(3) = frmTop.chkFilter3Ken

        'フィルタ作成（目的：▽コードを取得する）
        For i = 0 To 3
            ' Counts the ticked boxes. When all four are ticked, no restriction is needed and an
            ' empty string is returned.
            If (chkFilter(i).Checked) Then iChk += 1
        Next i

        'チェック無し(4つ全部選択時)
        If (iChk = 4) Then
            Return ""
        End If

        'フィルタ作成
        strSQL = ""
        ' Worked example: with boxes 0 and 2 ticked, this loop yields " OR LEN([Code])=10 OR
        ' LEN([Code])=12", and the box 0 test below appends " OR LEN([Code])=15".
        For i = 0 To 2
            If (chkFilter(i).Checked) Then
                strSQL = strSQL & " OR LEN([Code])=" & 10 + i
                iChk += 1
            End If
        Next i

        '県優先がONなら14バイト台もOR
        If (chkFilter(3).Checked) Then
            ' Box 3 adds 14-character codes.
            strSQL = strSQL & " OR LEN([Code])=14"
        End If

        'スタンダードはONにして選択した場合１５バイト台(index=0)もOR
        If (chkFilter(0).Checked) Then
            ' Box 0 also adds 15-character codes, so one box covers both length 10 and length 15.
            strSQL = strSQL & " OR LEN([Code])=15"
        End If

        ' The string is empty only when no box is ticked, because every ticked box appends text.
        If (strSQL.Length = 0) Then
            ' A constant false condition, so the query returns no rows when every filter is off.
            strSQL = " AND 0 "
        Else
            '部分SQL
            strSQL = " AND (" & strSQL.Substring(" OR ".Length, strSQL.Length - " OR ".Length) & ") "
        End If

        ' A non-empty result starts and ends with a space so that it can be spliced between a
        ' caller's WHERE text and its ORDER BY.
        GetFilter = strSQL

        'エラー発生時の処理
        If Err.Number <> 0 Then
            ' After an error, whatever string was built so far is still returned; staff mode also
            ' shows the message.
            If (gbStaffMode) Then MsgBox(Err.Description, MsgBoxStyle.Critical, "GetFilter")
            Err.Clear()
        End If

        'エラー発生時は何もしない。
        If (Err.Number <> 0) Then Err.Clear()

    End Function


    ''' <summary>
    ''' Fills dt with rows whose Code begins with sStrtCode. Codes starting with "1400" are read
    ''' from WoodySub, without price columns and ordered by HC. All other codes are read from Woody,
    ''' or from Woody_KB for eWoodKensetu, with one price column per visible price and ordered by
    ''' name and then HC.
    ''' </summary>
    Private Sub LoadWood(ByRef dt As DataTable, ByVal sStrtCode As String, ByRef dlgPrintSetTemp As dlgPrintSet)
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        Dim sSQL As String

        sSQL = "SELECT Code,HC,cName,cStand,cUnit"

        '新規登録用コード
        If sStrtCode.Substring(0, 4) = "1400" Then
            ' Single quotes in the code are doubled before it goes into the literal. LEFT over the
            ' code's own length makes this a prefix match, and rows whose code ends in "0000" are
            ' left out.
            sSQL &= " FROM WoodySub WHERE LEFT([Code]," & Len(sStrtCode) & ")= '" & Replace(sStrtCode, "'", "''") & "' AND RIGHT([CODE],4)<>'0000'" & GetFilter() & "ORDER BY [HC];"
        Else
            For i = 0 To 9
                ' dlgPrintSetTemp(i) is the dialog's default indexed property. True at index i
                ' adds the column Price(i+1), so visible indices 0 and 3 give ",Price1,Price4".
                If dlgPrintSetTemp(i) Then
                    sSQL &= ",Price" & (i + 1)
                End If
            Next i
            ' Only eWoodKensetu reads Woody_KB. Every other kind that reaches this point reads
            ' Woody.
            If geCriKind <> genumCriKind.eWoodKensetu Then
                sSQL &= " FROM Woody "
            Else
                sSQL &= " FROM Woody_KB "
            End If
            sSQL &= "WHERE LEFT([Code]," & Len(sStrtCode) & ")= '" & Replace(sStrtCode, "'", "''") & "' " & GetFilter() & "ORDER BY [cName],[HC];"
        End If
        ' Columns 0 to 4 are passed through ThatsNull, and every later column through
        ' FormatNumComma. Print relies on this layout, because it reads prices by position from
        ' column 5 onward.
        dt = gclsDbCri.DataTable(sSQL)

        For i = 0 To dt.Rows.Count - 1
            dt.Rows(i).Item(0) = ThatsNull(dt.Rows(i).Item(0))
            dt.Rows(i).Item(1) = ThatsNull(dt.Rows(i).Item(1))
            dt.Rows(i).Item(2) = ThatsNull(dt.Rows(i).Item(2))
            dt.Rows(i).Item(3) = ThatsNull(dt.Rows(i).Item(3))
            dt.Rows(i).Item(4) = ThatsNull(dt.Rows(i).Item(4))
            For j = 5 To dt.Columns.Count - 1
                dt.Rows(i).Item(j) = FormatNumComma(dt.Rows(i).Item(j))
            Next j
        Next i

        If Err.Number <> 0 Then
            If (gbStaffMode) Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadWood")
            Err.Clear()
        End If

        'エラー発生時は何もしない。
        If (Err.Number <> 0) Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Ignores sStrtCode and the dialog, and returns the whole package standard list whose
    ''' PStandCode compares as text at or above '10000'.
    ''' </summary>
    Private Sub LoadPac(ByRef dt As DataTable, ByVal sStrtCode As String, ByRef dlgPrintSetTemp As dlgPrintSet)
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        Dim sSQL As String

        ' Every row gets the same ten-character literal as Code, so in colour mode Print's length
        ' test gives it the colour used for 10-character codes. pStandCode fills column 1, where
        ' the other loaders put HC or Index, and the three price columns are fixed.
        sSQL = "SELECT '1111111111' AS Code ,pStandCode, pName AS cName, pStand AS cStand, pUnit AS cUnit, Price, PriceKen, PriceKei "
        sSQL &= "FROM Cri_PackageStand WHERE PStandCode>='10000' ORDER BY [SortOrder],[PStandCode];"
        dt = gclsDbCri.DataTable(sSQL)

        ' Same normalisation as LoadWood: text for columns 0 to 4, comma-formatted numbers after
        ' them.
        For i = 0 To dt.Rows.Count - 1
            dt.Rows(i).Item(0) = ThatsNull(dt.Rows(i).Item(0))
            dt.Rows(i).Item(1) = ThatsNull(dt.Rows(i).Item(1))
            dt.Rows(i).Item(2) = ThatsNull(dt.Rows(i).Item(2))
            dt.Rows(i).Item(3) = ThatsNull(dt.Rows(i).Item(3))
            dt.Rows(i).Item(4) = ThatsNull(dt.Rows(i).Item(4))
            For j = 5 To dt.Columns.Count - 1
                dt.Rows(i).Item(j) = FormatNumComma(dt.Rows(i).Item(j))
            Next j
        Next i

        If Err.Number <> 0 Then
            If (gbStaffMode) Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadPac")
            Err.Clear()
        End If

        'エラー発生時は何もしない。
        If (Err.Number <> 0) Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Reads the rows whose Code lies in the text range from sStrtCode (inclusive) to sEndCode
    ''' (exclusive), with one price column per visible price, ordered by Index and then Code.
    ''' </summary>
    Private Sub LoadCri(ByRef dt As DataTable, ByVal sStrtCode As String, ByVal sEndCode As String, ByRef dlgPrintSetTemp As dlgPrintSet)
        On Error Resume Next

        Dim i As Integer
        Dim j As Integer
        Dim sSQL As String
        Dim intBuf As Integer

        'GridListの文字列のフォーマット
        '1234567890123456789012345678901234567890
        '1020010400  土工         80    1ｍ3  1200    1200

        sSQL = "SELECT Code,[Index],cName,cStand,cUnit"
        ' Same selection of visible price columns as in LoadWood.
        For i = 0 To 9
            If dlgPrintSetTemp(i) Then
                sSQL &= ",Price" & (i + 1)
            End If
        Next i
        ' eSizaiKensetu reads Cri_KB, and every other kind reads Cri.
        If geCriKind <> genumCriKind.eSizaiKensetu Then
            sSQL &= " FROM Cri "
        Else
            sSQL &= " FROM Cri_KB "
        End If

        '標準・見積(4500)も表示する仕様に変更
        If gbStaffMode Then
            sSQL &= " WHERE [Code] >= '" & Replace(sStrtCode, "'", "''") & "' AND [Code] < '" & Replace(sEndCode, "'", "''") & "' " & GetFilter() & "ORDER BY [Index],[Code];"
        Else
            ' Outside staff mode, the query also drops 11-character codes whose cStand contains ⇒.
            ' Rows with a null cStand are kept explicitly, so that the INSTR test cannot exclude
            ' them.
            sSQL &= " WHERE [Code] >= '" & Replace(sStrtCode, "'", "''") & "' AND [Code] < '" & Replace(sEndCode, "'", "''") & "' AND (ISNULL([cStand]) OR NOT(LEN([Code])=11 AND INSTR([cStand],'⇒')>0)) " & GetFilter() & "ORDER BY [Index],[Code];"
        End If
        '・県規格⇒標準規格の連絡コード削除
        dt = gclsDbCri.DataTable(sSQL)
        j = 0

        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            ' Only staff mode can return such rows. Their Index is set to DBNull here, before the
            ' conversion below, so they carry no sort number when printed.
            For intBuf = 0 To dt.Rows.Count - 1
                If (Len(ThatsNull(dt.Rows(intBuf)("Code"))) = 11) AndAlso (InStr(ThatsNull(dt.Rows(intBuf)("cStand")), "⇒") > 0) Then
                    dt.Rows(intBuf)("Index") = DBNull.Value
                End If
            Next

            For i = 0 To dt.Rows.Count - 1
                dt.Rows(i).Item(0) = ThatsNull(dt.Rows(i).Item(0))              'code
                dt.Rows(i).Item(1) = ThatsNullInt(dt.Rows(i).Item(1))           'Index 上記SQLが[Code]なら暗号化解除が必要だが、[Index]なので変換不要
                ' The three leading spaces are part of the printed name. MakeCsv trims these
                ' fields, so the spaces do not reach the CSV file.
                dt.Rows(i).Item(2) = "   " & ThatsNull(dt.Rows(i).Item(2))      'cName
                dt.Rows(i).Item(3) = ThatsNull(dt.Rows(i).Item(3))              'cStand
                dt.Rows(i).Item(4) = ThatsNull(dt.Rows(i).Item(4))              'cUnit

                For j = 5 To dt.Columns.Count - 1
                    dt.Rows(i).Item(j) = FormatNumComma(dt.Rows(i).Item(j))       'Price
                Next j
            Next i
        End If

        If Err.Number <> 0 Then
            If (gbStaffMode) Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadCri")
            Err.Clear()
        End If

        'エラー発生時は何もしない。
        If (Err.Number <> 0) Then Err.Clear()

    End Sub

    '******************************************************************
    '概要　: DtiledTable にヘッダをセット
    '引数　: ByRef doc As C1.C1Preview.C1PrintDocument, ByRef rt As C1.C1Preview.RenderTable,ByRef dlgPrintSet As dlgPrintSet
    '戻値　: なし
    '備考　: 
    '******************************************************************

    Private Sub Header(ByRef doc As C1.C1Preview.C1PrintDocument, ByRef rt As C1.C1Preview.RenderTable, ByRef dlgPrintSetTemp As dlgPrintSet)
        ' Sets up the table's header row and column widths. The widths depend on the page layout
        ' of doc, so they follow the paper size and margins already in place.
        On Error Resume Next

        'タイトルテキスト
        msTitle = ThatsNull(frmTop.gridGroup0(frmTop.gridGroup0.Row, frmTop.gridGroup0.Col))

        ' 開始座標
        mlCurrentX = 33
        ' Starting coordinates are stored here, although nothing shown in this class reads them.
        mlCurrentY = 60

        Dim i As Integer
        Dim n As Integer
        Dim fScale As Single
        '列数をセットする
        With rt

            '行数
            .Rows.Count = 1

            '列数を設定
            .Cols.Count = 4 + dlgPrintSetTemp.PriceVisibleCount

            '倍率
            If doc.PageLayout.Kind = C1.C1Preview.PageLayoutKindEnum.A3 Then
                ' Fixed column widths are scaled by 1.0 on A3 and by 0.82 on every other layout.
                ' The scale applies to the HC column and to each price column, but not to the unit
                ' column's fixed 46.
                fScale = 1.0F
            Else
                fScale = 0.82F
            End If


            ' Only the wood kinds show column 0, the HC column. For every other kind its width is
            ' 0, which hides it.
            Select Case geCriKind
                Case genumCriKind.eWood, genumCriKind.eWoodStand, genumCriKind.eWoodKensetu
                    .Cols(0).Width = 53 * fScale
                Case Else
                    .Cols(0).Width = 0
            End Select


            .Cols(3).Width = 46
            'A3横の場合を基準とし、残りのPRICE列の幅に応じて相対的に変化
            n = doc.PageLayout.PageSettings.Width.ConvertUnit(C1.C1Preview.UnitTypeEnum.Pixel)
            ' Available width is the page width minus both margins, converted to pixels.
            n = n - doc.PageLayout.PageSettings.LeftMargin.ConvertUnit(C1.C1Preview.UnitTypeEnum.Pixel) 'ページ端の余白
            n = n - doc.PageLayout.PageSettings.RightMargin.ConvertUnit(C1.C1Preview.UnitTypeEnum.Pixel)
            ' The fixed columns and every price column are subtracted first. Because n is an
            ' Integer, each step rounds. For example, with 1000 px left after the margins, a
            ' hidden column 0, a non-A3 layout and 3 prices: 1000 − 46 − 179.58 rounds to 774.
            n = n - .Cols(0).Width.Value - .Cols(3).Width.Value - (dlgPrintSetTemp.PriceVisibleCount * (73) * fScale)  'PRICE列は下で指定するが、先に減じておく
            ' The remainder is halved, so 774 gives 387 for the name column and 387 for the
            ' standard column.
            n = n / 2    '2で割る。
            ' Packages have no standard column, so the name column takes both halves and column 2
            ' gets width 0.
            Select Case geCriKind
                Case genumCriKind.ePack
                    .Cols(1).Width = n * 2
                    .Cols(2).Width = 0
                Case Else
                    .Cols(1).Width = n
                    .Cols(2).Width = .Cols(1).Width
            End Select

            ''出力内容をセット（上部ヘッダ内容）
            .Cells(0, 0).Text = ThatsNull(frmTop.gridList(0, "HC"))
            .Cells(0, 1).Text = ThatsNull(frmTop.gridList(0, "cName"))
            .Cells(0, 2).Text = ThatsNull(frmTop.gridList(0, "cStand"))
            .Cells(0, 3).Text = ThatsNull(frmTop.gridList(0, "cUnit"))
            ' Marking row 0 as a page header repeats it at the top of every printed page.
            .RowGroups(0, 1).PageHeader = True

            .RowGroups(0, 1).Style.BackColor = Color.LightGray

            '各列のテキスト配置設定
            .Cols(0).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
            .Cols(1).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
            .Cols(2).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
            .Cols(3).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center

            .Cols(0).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
            .Cols(1).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
            .Cols(2).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
            .Cols(3).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center


            ' i starts at 3, so the first visible price lands in column 4. Hidden prices take no
            ' column: visible indices 1 and 4 fill columns 4 and 5 with the captions of Price2 and
            ' Price5.
            i = 3
            For n = 0 To 9
                If dlgPrintSetTemp(n) Then
                    i += 1

                    ''出力内容をセット（上部ヘッダ内容）
                    .Cells(0, i).Text = ThatsNull(frmTop.gridList(0, "Price" & (n + 1)))
                    ' Price columns are 73 scaled, which matches the amount subtracted in the
                    ' width calculation above.
                    .Cols(i).Width = 73 * fScale
                    .Cols(i).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
                    .Cols(i).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
                End If
            Next n


            '上部ヘッダの配置
            For n = 0 To .Cols.Count - 1
                ' Centres every cell of row 0, overriding the per-column alignment for the header
                ' row only.
                .Cells(0, n).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
                .Cells(0, n).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
            Next n

        End With

        'エラー発生時の処理
        If Err.Number <> 0 Then
            If (gbStaffMode) Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Header")
            Err.Clear()
        End If

        'エラー発生時は何もしない。
        If (Err.Number <> 0) Then Err.Clear()


    End Sub

    '******************************************************************
    '概要　: 印刷プレビュー画面表示
    '引数　:  ByRef dlgPrintSetTemp As dlgPrintSet　: 印刷設定
    '戻値　:       なし
    '備考　: 
    '******************************************************************
    Friend Sub Print(ByRef dlgPrintSetTemp As dlgPrintSet)

        ' Rebuilds Me.doc from scratch. It clears the document, applies the page settings, builds
        ' the header row, appends one titled block per ticked leaf group, pads the last page, and
        ' then previews or prints.
        On Error Resume Next

        Dim rt As New C1.C1Preview.RenderTable
        Dim i As Integer
        Dim j As Integer
        Dim c As Integer
        Dim k As Integer
        Dim sGroupName As String
        Dim bColor As Boolean
        Dim txtColor As Color
        Dim dt As DataTable = Nothing

        '前のレポート出力（プレビュー）を消す
        Me.doc.Clear()

        '用紙方向、サイズ、色などを設定
        Me.doc.PageLayout.PageSettings.Landscape = dlgPrintSetTemp.PaperLandscape
        Me.doc.PageLayout.PageSettings.PaperKind = dlgPrintSetTemp.PaperKind
        Me.doc.PageLayout.PageSettings.Color = dlgPrintSetTemp.Color

        '初期化
        Call Initialize(dlgPrintSetTemp)

        ' When colour is on, each data row is tinted by the length of its code.
        bColor = dlgPrintSetTemp.Color

        'ヘッダを出力
        Call Header(Me.doc, rt, dlgPrintSetTemp)

        '全ノードチェック
        frmMain.Enabled = False
        dlgPrintSetTemp.Enabled = False

        Using frm As dlgWait = New dlgWait
            frm.TopMost = True 'メッセージを最上位に
            frm.Show(frmMain)
            frm.Refresh()
            frm.UserCancel = False

            '罫線を引く
            rt.Style.GridLines.All = C1.C1Preview.LineDef.Default

            '横方向ページ単位責任
            rt.SplitVertBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfLarge

            '頭行たち（ヘッダーのようなもの）を各ページに表示させる
            rt.RepeatGridLinesHorz = True

            ' The font is 11 pt on A3 and 10 pt on every other layout, the same rule used for the
            ' page header below.
            If Me.doc.PageLayout.Kind = C1.C1Preview.PageLayoutKindEnum.A3 Then
                rt.Style.Font = New Font(Me.prev.PreviewPane.Font.Name, 11)
            Else
                rt.Style.Font = New Font(Me.prev.PreviewPane.Font.Name, 10)
            End If
            ' Horizontal padding of 1 mm is applied to every cell.
            rt.CellStyle.Padding.Left = "1mm"
            rt.CellStyle.Padding.Right = "1mm"


            ' k is the next free table row. After Header it is 1, just below the header row.
            k = rt.Rows.Count

            ' Visits every non-fixed grid row, but only leaves whose column 3 check box is ticked
            ' produce output.
            For i = dlgPrintSetTemp.grid.Rows.Fixed To dlgPrintSetTemp.grid.Rows.Count - 1

                If CheckHaveChild(dlgPrintSetTemp, i) = False And dlgPrintSetTemp.grid.GetCellCheck(i, 3) = C1.Win.C1FlexGrid.CheckEnum.Checked Then

                    'かかっている経費内容取得
                    sGroupName = dlgPrintSetTemp.GetGroupName(i)

                    ' Shows the group being processed, then repaints the wait window so the change
                    ' is visible during the long loop.
                    frm.LabelCaption = sGroupName & vbNewLine & "を印刷中..."
                    frm.Refresh()

                    'fgridから項目取得し、それをキーにデータベース検索(採用単価のところ)

                    Select Case geCriKind
                        ' Wood kinds and packages take their start code from grid column 0. Every
                        ' other kind takes a start code from column 1 and an end code from column
                        ' 2.
                        Case genumCriKind.eWood, genumCriKind.eWoodStand, genumCriKind.eWoodKensetu
                            LoadWood(dt, ThatsNull(dlgPrintSetTemp.grid(i, 0)), dlgPrintSetTemp)
                        Case genumCriKind.ePack
                            LoadPac(dt, ThatsNull(dlgPrintSetTemp.grid(i, 0)), dlgPrintSetTemp)
                        Case Else
                            LoadCri(dt, ThatsNull(dlgPrintSetTemp.grid(i, 1)), ThatsNull(dlgPrintSetTemp.grid(i, 2)), dlgPrintSetTemp)
                    End Select


                    ' A group with no rows adds nothing, not even its heading.
                    If dt.Rows.Count > 0 Then
                        '行数変更
                        rt.Rows.Count = rt.Rows.Count + (dt.Rows.Count + 1)


                        '2行目に存在するすべての列を結合
                        rt.Cells(k, 0).Text = sGroupName
                        ' The heading row spans every column. Each group uses dt.Rows.Count+1
                        ' rows: a group of 3 rows starting at k=1 fills rows 1 to 4 and leaves k
                        ' at 5.
                        rt.Cells(k, 0).SpanCols = rt.Cols.Count
                        rt.Cells(k, 0).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left


                        ' Data rows follow directly under the heading.
                        k += 1
                        'データ部出力 1行目は階層でスキップしているので、2行目以降となる
                        For j = 0 To dt.Rows.Count - 1

                            ' txtColor is not reset between rows, so a code whose length matches
                            ' no case keeps the previous row's colour; on the first such row it is
                            ' the empty default Color.
                            If bColor Then
                                ' Code length chooses the colour: 10 or 15 gives glColorCri, 11
                                ' gives glColorArrow when the standard contains ⇒ and glColorLand
                                ' otherwise, 12 gives glColorUser, and 14 gives glColorKen.
                                Select Case dt.Rows(j).Item(0).ToString.Length
                                    Case 10, 15
                                        txtColor = Drawing.ColorTranslator.FromOle(glColorCri)
                                    Case 11
                                        '⇒があるかないか
                                        If InStr(ThatsNull(dt.Rows(j).Item(3)), "⇒") > 0 Then
                                            txtColor = Drawing.ColorTranslator.FromOle(glColorArrow)
                                        Else
                                            txtColor = Drawing.ColorTranslator.FromOle(glColorLand)
                                        End If
                                    Case 12
                                        txtColor = Drawing.ColorTranslator.FromOle(glColorUser)
                                    Case 14
                                        txtColor = Drawing.ColorTranslator.FromOle(glColorKen)
                                End Select
                                For c = 0 To rt.Cols.Count - 1
                                    rt.Cells(k, c).Style.TextColor = txtColor
                                Next c
                            End If

                            ' Column 0 shows dt column 1, HC or Index, passed through
                            ' GetPlantHCNum2Word.
                            rt.Cells(k, 0).Text = GetPlantHCNum2Word(ThatsNull(dt.Rows(j).Item(1)))             'HC

                            ' Table columns 1 to 3 take dt columns 2 to 4: name, standard and
                            ' unit.
                            For c = 1 To 3
                                rt.Cells(k, c).Text = ThatsNull(dt.Rows(j).Item(c + 1))
                            Next c

                            ' Table column c takes dt column c+1. With P prices dt has 5+P
                            ' columns, so c runs from 4 to 3+P and the last table column takes
                            ' dt's last column.
                            For c = 4 To dt.Columns.Count - 2                                                   '2010/12/20 12行目で Column数より１多い数が来ているので-1を-2へ
                                rt.Cells(k, c).Text = FormatNumComma(dt.Rows(j).Item(c + 1))
                            Next c

                            ' Advances past the data row just written.
                            k += 1
                        Next j

                    End If

                End If

                ' DoEvents lets the wait window handle its cancel button. After a cancel, the loop
                ' stops but everything built so far is still laid out and output.
                My.Application.DoEvents()
                ' Only the grid loop stops; the page setup, padding and output below still run.
                If frm.UserCancel Then Exit For

            Next i

            ' The caption changes for the layout and output phase, which runs after the grid loop.
            frm.LabelCaption = "出力中..."
            frm.Refresh()

            '空のPageでも呼ばれるので。
            If rt.Rows.Count = 0 Then rt.Rows.Count = 1


            'すべてのセル高さを変更
            For i = 0 To rt.Rows.Count - 1
                ' Every row gets the same 15 pt height, because the rows-per-page calculation
                ' below uses row 0's height for all rows.
                rt.Rows(i).Height = "15pt"
            Next i
            'ヘッダーおよびフッターを取得等を設定
            Me.doc.PageLayout.PageHeader = New C1.C1Preview.RenderText(Me.doc, msTitle, C1.C1Preview.AlignHorzEnum.Left)
            ' The page header is 15 pt high, and that height is subtracted from the usable page
            ' height below.
            Me.doc.PageLayout.PageHeader.Height = "15pt"
            If Me.doc.PageLayout.Kind = C1.C1Preview.PageLayoutKindEnum.A3 Then
                Me.doc.PageLayout.PageHeader.Style.Font = New Font(Me.prev.PreviewPane.Font.Name, 11)
            Else
                Me.doc.PageLayout.PageHeader.Style.Font = New Font(Me.prev.PreviewPane.Font.Name, 10)
            End If


            ' Page numbers add a centred footer that shows the page number.
            If dlgPrintSetTemp.PageNumber Then
                Me.doc.PageLayout.PageFooter = New C1.C1Preview.RenderText(Me.doc, "[PageNo]", C1.C1Preview.AlignHorzEnum.Center)
                Me.doc.PageLayout.PageFooter.Height = "15pt"
                ' The footer's 15 pt, about 5.29 mm, is taken out of the bottom margin so that the
                ' footer fits in the original space: 10 mm becomes about 4.71 mm.
                Me.doc.PageLayout.PageSettings.BottomMargin = (Me.doc.PageLayout.PageSettings.BottomMargin.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm) - Me.doc.PageLayout.PageFooter.Height.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)) & "mm"
            End If

            '■行数チェック
            Dim dd As Double = Me.doc.ConvertUnit((1 / 3) & "mm", C1.C1Preview.UnitTypeEnum.Mm) 'ちょっと大目に見ておく
            ' Usable height is the page height minus both margins, the page header, any footer,
            ' the repeated header row and five slivers of slack. For a 297 mm page without page
            ' numbers: 297 − 25 − 5.29 − 5.29 − 1.67 = 259.75 mm.
            Dim d As Double = Me.doc.PageLayout.PageSettings.Height.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)
            d = d - Me.doc.PageLayout.PageSettings.TopMargin.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)
            d = d - Me.doc.PageLayout.PageSettings.BottomMargin.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)
            d = d - Me.doc.PageLayout.PageHeader.Height.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)
            If dlgPrintSetTemp.PageNumber Then  'フッター行が必要な場合、後が決めておかないと
                d = d - Me.doc.PageLayout.PageFooter.Height.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)
            End If
            d = d - rt.Rows(0).Height.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)
            d = d - (dd * 5)
            ' Each row is counted at its height plus a third of a millimetre. Continuing the
            ' example, 259.75 / 5.62 gives 46 rows per page.
            Dim pageRows As Integer = Int(d / (rt.Rows(0).Height.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm) + dd))

            '最終ページの行数補正（空のRowを追加）
            If (rt.Rows.Count - 1) Mod pageRows <> 0 Then
                Dim rcnt As Integer = rt.Rows.Count
                ' rcnt marks the first padding row, so the loop below touches only the new rows.
                rt.Rows.Count = rt.Rows.Count + (pageRows - ((rt.Rows.Count - 1) Mod pageRows))
                For i = rcnt To rt.Rows.Count - 1
                    rt.Cells(i, 1).Text = "　" 'REPORTの仕様非表示行補正
                    rt.Rows(i).Height = "15pt"
                Next i
            End If

            'ページへもっていく
            '-------------------------------------------------------
            doc.Body.Children.Add(rt)
            ' Reflow lays the document out into pages once the table is in the body, before it is
            ' previewed or printed.
            doc.Reflow()
            '-------------------------------------------------------
            'プレビューに表示
            '-------------------------------------------------------
            If dlgPrintSetTemp.Preview Then
                ' Preview hands the document to the pane. Otherwise it goes straight to the
                ' printer chosen in the pane's settings.
                Me.prev.PreviewPane.Document = Me.doc
                Me.prev.PreviewPane.Update()

            Else
                Me.doc.Print(Me.prev.PreviewPane.PrinterSettings)
            End If
            frm.Close()
            frm.Dispose()
        End Using
        dlgPrintSetTemp.Enabled = False
        frmMain.Enabled = True

        'エラー発生時の処理
        If Err.Number <> 0 Then
            If (gbStaffMode) Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Print")
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Closing the window by any means reports Cancel as the dialog result, the same as the close
    ''' button.
    ''' </summary>
    Private Sub frmPrint_FormClosing(ByVal sender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        On Error Resume Next

        'DialogResultプロパティにダイアログの結果(DialogResult.None以外の値)を返す
        '取消ボタンが押されたことにする
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        'エラー発生時の処理
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '******************************************************************
    '概要　: 印刷プレビュー画面表示
    '引数　:  ByRef dlgPrintSetTemp As dlgPrintSet　: 印刷設定
    '戻値　:       なし
    '備考　: 
    '******************************************************************
    Friend Sub PrintCriBase(ByRef dlgPrintSetTemp As dlgPrintSet)

        ' Prints base prices per prefecture and kind. The header columns are renamed to numbered
        ' price captions, and each group's own captions come from Cri_Base_Ind. When a group has
        ' more prices than there are price columns, it is printed in several blocks.
        Dim rt As New C1.C1Preview.RenderTable
        Dim i As Integer
        Dim j As Integer
        Dim c As Integer
        Dim k As Integer
        Dim sGroupName As String
        Dim bColor As Boolean
        Dim PriceTemp() As String
        Dim pcnt As Integer = 1 '2段目のp
        Dim lKenId As Integer
        Dim lKindID As Integer
        Dim pagecount As Integer
        Dim pnum As Integer
        Dim txtColor As Color
        Dim dt As DataTable = Nothing

        ' The error trap is set only here, after the declarations, and covers all of the work
        ' below.
        On Error Resume Next

        '前のレポート出力（プレビュー）を消す
        Me.doc.Clear()

        '用紙方向、サイズ、色などを設定
        Me.doc.PageLayout.PageSettings.Landscape = dlgPrintSetTemp.PaperLandscape
        Me.doc.PageLayout.PageSettings.PaperKind = dlgPrintSetTemp.PaperKind
        Me.doc.PageLayout.PageSettings.Color = dlgPrintSetTemp.Color


        '初期化
        Call Initialize(dlgPrintSetTemp)

        bColor = dlgPrintSetTemp.Color

        ' Header sizes the columns from the page layout of the pane's current document rather than
        ' from Me.doc, although the table is later added to Me.doc.
        Dim doc1 As C1.C1Preview.C1PrintDocument = TryCast(prev.PreviewPane.Document, C1.C1Preview.C1PrintDocument)
        'ヘッダを出力
        Call Header(doc1, rt, dlgPrintSetTemp)
        'ヘッダ設定PHASE2
        For k = 4 To rt.Cols.Count - 1
            ' Table column k is captioned with price number k−3, so columns 4, 5 and 6 read 単価1,
            ' 単価2 and 単価3.
            rt.Cells(0, k).Text = "単価" & (k - 3)
        Next

        ' pnum is the number of price columns, that is, how many prices each block can show.
        pnum = rt.Cols.Count - 4

        '全ノードチェック
        frmMain.Enabled = False
        ' As in Print, the main form and the dialog stay disabled until the run ends.
        dlgPrintSetTemp.Enabled = False

        Using frm As dlgWait = New dlgWait

            frm.TopMost = True 'メッセージを最上位に
            frm.Show(frmMain)
            frm.Refresh()
            frm.UserCancel = False

            '罫線を引く
            rt.Style.GridLines.All = C1.C1Preview.LineDef.Default
            rt.Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
            rt.Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Top

            '横方向ページ単位責任
            rt.SplitVertBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded

            '頭行たち（ヘッダーのようなもの）を各ページに表示させる
            rt.RepeatGridLinesHorz = True

            If Me.doc.PageLayout.Kind = C1.C1Preview.PageLayoutKindEnum.A3 Then
                rt.Style.Font = New Font(Me.prev.PreviewPane.Font.Name, 11)
            Else
                rt.Style.Font = New Font(Me.prev.PreviewPane.Font.Name, 10)
            End If
            ' Unlike Print, padding of 1 mm is applied on all four sides of each cell.
            rt.CellStyle.Padding.All = "1mm"

            Dim dt2 As DataTable
            ' Every caption row is loaded once, and each group then filters it in memory.
            dt2 = gclsDbCri.DataTable("SELECT * FROM Cri_Base_Ind")

            ' k is the next free table row, just below the header row.
            k = rt.Rows.Count

            For i = dlgPrintSetTemp.grid.Rows.Fixed To dlgPrintSetTemp.grid.Rows.Count - 1

                If CheckHaveChild(dlgPrintSetTemp, i) = False And dlgPrintSetTemp.grid.GetCellCheck(i, 3) = C1.Win.C1FlexGrid.CheckEnum.Checked Then

                    'かかっている経費内容取得
                    sGroupName = dlgPrintSetTemp.GetGroupName(i)

                    frm.LabelCaption = sGroupName & vbNewLine & "を印刷中..."
                    frm.Refresh()


                    ' Grid columns 0 and 1 hold the prefecture ID and the kind ID used as keys for
                    ' both tables.
                    lKenId = dlgPrintSetTemp.grid(i, 0)
                    lKindID = dlgPrintSetTemp.grid(i, 1)
                    pcnt = 0
                    ' ReDim gives glPrefPriceFieldMax+1 slots, and slot j−1 holds caption j. pcnt
                    ' becomes the highest j with a caption, so gaps still count: captions at 1, 2
                    ' and 5 give pcnt 5, with slots 2 and 3 empty.
                    ReDim PriceTemp(glPrefPriceFieldMax)
                    ' The IDs are concatenated unquoted, as numbers. Only the first matching row
                    ' is used.
                    Dim r() As DataRow = dt2.Select("[県ID] = " & lKenId & " And [種別ID] = " & lKindID)
                    If Not r Is Nothing AndAlso r.Length > 0 Then
                        For j = 1 To glPrefPriceFieldMax
                            If Len(ThatsNull(r(0)("Price" & j))) > 0 Then
                                PriceTemp(j - 1) = ThatsNull(r(0)("Price" & j))
                                pcnt = j
                            End If
                        Next j
                    End If

                    ' Only the first pcnt price columns are formatted, matching the captions
                    ' found.
                    LoadCriBase(dt, lKenId, lKindID, pcnt)

                    If dt.Rows.Count > 0 Then
                        ' Number of blocks is (pcnt−1)\pnum+1. With pcnt 7 and pnum 3 this gives
                        ' blocks 0, 1 and 2 for prices 1–3, 4–6 and 7. When pcnt is 0, −1\pnum
                        ' truncates to 0, so one block prints with no prices.
                        For pagecount = 0 To (pcnt - 1) \ pnum

                            '行数変更 1の右隣の空セルの罫線を触らないよう変更
                            rt.Rows.Count = rt.Rows.Count + dt.Rows.Count + 2


                            '2行目に存在するすべての列を結合
                            If (pcnt - 1) \ pnum > 0 Then
                                ' When there is more than one block, each heading gets a suffix
                                ' such as (1) or (2).
                                rt.Cells(k, 1).Text = sGroupName & "(" & pagecount + 1 & ")"
                            Else
                                rt.Cells(k, 1).Text = sGroupName
                            End If
                            ' The heading spans the name, standard and unit columns, and the price
                            ' cells to its right carry the block's captions.
                            rt.Cells(k, 1).SpanCols = 3

                            ' Block b covers prices pnum*b to pnum*b+pnum−1 and places price c in
                            ' column 4 + c Mod pnum. With pnum 3, block 1 puts captions 4 to 6 in
                            ' columns 4 to 6. The UBound test keeps c inside PriceTemp.
                            For c = pnum * pagecount To pnum * pagecount + pnum - 1
                                If UBound(PriceTemp) >= c Then
                                    rt.Cells(k, 4 + c Mod pnum).Text = PriceTemp(c)
                                    rt.Cells(k, 4 + c Mod pnum).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
                                    rt.Cells(k, 4 + c Mod pnum).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
                                End If
                            Next c


                            k += 1
                            For j = 0 To dt.Rows.Count - 1

                                If bColor Then
                                    Select Case dt.Rows(j).Item(0).ToString.Length
                                        Case 10, 15
                                            txtColor = Drawing.ColorTranslator.FromOle(glColorCri)
                                        Case 11
                                            '⇒があるかないか
                                            If InStr(ThatsNull(dt.Rows(j).Item(3)), "⇒") > 0 Then
                                                txtColor = Drawing.ColorTranslator.FromOle(glColorArrow)
                                            Else
                                                txtColor = Drawing.ColorTranslator.FromOle(glColorLand)
                                            End If
                                        Case 12
                                            txtColor = Drawing.ColorTranslator.FromOle(glColorUser)
                                        Case 14
                                            txtColor = Drawing.ColorTranslator.FromOle(glColorKen)
                                    End Select
                                    For c = 0 To rt.Cols.Count - 1
                                        rt.Cells(k, c).Style.TextColor = txtColor
                                    Next c
                                End If

                                For c = 1 To 3
                                    rt.Cells(k, c).Text = ThatsNull(dt.Rows(j).Item(c + 1))
                                Next c

                                ' Price c+1 sits in dt column 4+c+1, where LoadCriBase stored
                                ' Price(c+1). The loop stops once c reaches pcnt, so the last
                                ' block can be partly empty.
                                For c = pnum * pagecount To pnum * pagecount + pnum - 1
                                    If c < pcnt Then
                                        rt.Cells(k, 4 + c Mod pnum).Text = FormatNumComma(dt.Rows(j).Item(4 + c + 1))
                                    Else
                                        Exit For
                                    End If

                                Next c

                                k += 1
                            Next j
                        Next pagecount

                    End If

                End If

                My.Application.DoEvents()
                ' A cancel takes effect only between grid rows, and the rows already built are
                ' still output.
                If frm.UserCancel Then Exit For

            Next i

            ' The caption table is released once every group has been read.
            dt2.Dispose()
            dt2 = Nothing

            frm.LabelCaption = "出力中..."
            frm.Refresh()

            '空のPageでも呼ばれるので。
            If rt.Rows.Count = 0 Then rt.Rows.Count = 1


            '用紙方向、サイズ、色などを設定
            Me.doc.PageLayout.PageSettings.Landscape = dlgPrintSetTemp.PaperLandscape
            ' The page settings are applied again before the table is added. This report sets no
            ' page header, and it does no row padding or bottom-margin adjustment.
            Me.doc.PageLayout.PageSettings.PaperKind = dlgPrintSetTemp.PaperKind
            Me.doc.PageLayout.PageSettings.Color = dlgPrintSetTemp.Color

            'ページへもっていく
            '-------------------------------------------------------
            doc.Body.Children.Add(rt)
            '-------------------------------------------------------
            'ヘッダーおよびフッターを取得等を設定
            Me.doc.PageLayout.PageHeader = Nothing

            If dlgPrintSetTemp.PageNumber Then
                ' The page-number footer is the same one Print uses.
                Me.doc.PageLayout.PageFooter = New C1.C1Preview.RenderText(Me.doc, "[PageNo]", C1.C1Preview.AlignHorzEnum.Center)
            End If
            '-------------------------------------------------------
            Me.doc.Reflow()
            '-------------------------------------------------------
            'プレビューに表示
            '-------------------------------------------------------
            If dlgPrintSetTemp.Preview Then
                ' Same preview-or-print choice as in Print.
                Me.prev.PreviewPane.Document = Me.doc
                Me.prev.PreviewPane.Update()
            Else
                Me.doc.Print(Me.prev.PreviewPane.PrinterSettings)
            End If

            frm.Close()
            frm.Dispose()
        End Using

        ' Both forms are enabled again once the output is done.
        dlgPrintSetTemp.Enabled = True
        frmMain.Enabled = True

        'エラー発生時の処理
        If Err.Number <> 0 Then
            If (gbStaffMode) Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Print")
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Fills dt with the base rows for one prefecture and kind. After this runs, dt column 4+j
    ''' holds Price j, comma-formatted, for j from 1 to lPriceFields.
    ''' </summary>
    Private Sub LoadCriBase(ByRef dt As DataTable, ByVal lKenID As Integer, ByVal lKindID As Integer, ByVal lPriceFields As Integer)

        On Error Resume Next

        'データセット変更
        Dim i As Integer
        Dim j As Integer
        Dim sSQL As String
        Dim Temp As DataTable
        Dim lMaxCount As Integer

        ' Fetches one row only to learn the table's column names. Every column from position 9
        ' onward is added to the select list after the five fixed columns.
        Temp = gclsDbCri.DataTable("SELECT TOP 1 * FROM Cri_Base WHERE [県ID] = " & lKenID & " AND [種別ID] = " & lKindID & ";")
        sSQL = "SELECT Code,県Code,cName,cStand,cUnit"
        For i = 9 To Temp.Columns.Count - 1
            sSQL &= "," & Temp.Columns(i).ColumnName
        Next
        Temp.Dispose()
        ' Rows are ordered by Index and then Code, and both IDs are concatenated as numbers.
        sSQL &= " FROM Cri_Base WHERE [県ID] = " & lKenID & " AND [種別ID] = " & lKindID & " ORDER BY [Index],[Code];"
        lMaxCount = 0
        dt = gclsDbCri.DataTable(sSQL)

        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

            ' Columns 0 to 4 are reset by name, and the name gets the same three-space prefix as
            ' in LoadCri.
            For i = 0 To dt.Rows.Count - 1
                dt.Rows(i).Item(0) = ThatsNull(dt.Rows(i).Item("Code"))
                dt.Rows(i).Item(1) = ThatsNull(dt.Rows(i).Item("県Code"))
                dt.Rows(i).Item(2) = "   " & ThatsNull(dt.Rows(i).Item("cName"))
                dt.Rows(i).Item(3) = ThatsNull(dt.Rows(i).Item("cStand"))
                dt.Rows(i).Item(4) = ThatsNull(dt.Rows(i).Item("cUnit"))

                ' Each price is written by position but read by name, so column 4+j holds Price j
                ' even when the columns selected above arrive in a different order.
                For j = 1 To lPriceFields
                    dt.Rows(i).Item(4 + j) = FormatNumComma(dt.Rows(i).Item("Price" & j))
                Next j
            Next i

        End If


        If Err.Number <> 0 Then
            If (gbStaffMode) Then MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadCri")
            Err.Clear()
        End If

        'エラー発生時は何もしない。
        If (Err.Number <> 0) Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Setting DialogResult on a form shown modally closes it and returns Cancel to the caller.
    ''' </summary>
    Private Sub tlbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlbClose.Click
        On Error Resume Next
        'DialogResultプロパティにダイアログの結果(DialogResult.None以外の値)を返す
        '取消ボタンが押されたことにする
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        'エラー発生時の処理
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '全ページ印刷
    Private Sub tlbPrintAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlbPrintAll.Click
        ' Prints every page with the pane's printer and its default page settings.
        Me.doc.Print(Me.prev.PreviewPane.PrinterSettings, Me.prev.PreviewPane.PrinterSettings.DefaultPageSettings, False)
    End Sub
    '表示中のページを印刷
    Private Sub tlbPrintOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlbPrintOne.Click
        '.StartPageIdxがスタートページ
        Dim r As New C1.C1Preview.OutputRange(Me.prev.PreviewPane.StartPageIdx + 1, Me.prev.PreviewPane.StartPageIdx + 1)
        '指定したページのみを印刷
        Me.doc.Print(Me.prev.PreviewPane.PrinterSettings, Me.prev.PreviewPane.PrinterSettings.DefaultPageSettings, r, False)
    End Sub
    ''' <summary>
    ''' Opens the printer setup with the pane's current paper kind and orientation as the starting
    ''' values.
    ''' </summary>
    Private Sub tlbSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.ShowPrinterSetup(Me.prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize.Kind, Me.prev.PreviewPane.PrinterSettings.DefaultPageSettings.Landscape)
    End Sub
    ''' <summary>
    ''' Opens the printer dialog on the preview pane's settings and returns True only when it closes
    ''' with OK.
    ''' </summary>
    Friend Function ShowPrinterSetup(ByVal nPaperKind As Integer, ByVal bLandscape As Boolean) As Boolean
        ' A negative nPaperKind leaves the current paper size untouched.
        If nPaperKind > -1 Then
            'つまり初期値
            Dim n As System.Drawing.Printing.PaperKind = CType(nPaperKind, System.Drawing.Printing.PaperKind)
            ' When no paper size matches, GetPaperSizeFromKind returns the last size it
            ' enumerated, or Nothing when the printer lists none.
            prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize = GetPaperSizeFromKind(n)
        End If

        ' Orientation is always applied, whatever nPaperKind is.
        prev.PreviewPane.PrinterSettings.DefaultPageSettings.Landscape = bLandscape

        Using dlg As New dlgPrinterSetting
            dlg.goPreviewPane = Me.prev.PreviewPane
            ' The dialog edits the pane's settings directly through goPreviewPane, so its changes
            ' are in place when it returns.
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                'すべてB5とA4に統一（要望）
                If prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize.Kind <> System.Drawing.Printing.PaperKind.B5 Then
                    ' After OK, any choice other than B5 is replaced by A4.
                    prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize = GetPaperSizeFromKind(System.Drawing.Printing.PaperKind.A4)
                End If
                ShowPrinterSetup = True
            Else
                ShowPrinterSetup = False
            End If
            dlg.Dispose()
        End Using

        'エラー発生時は何もしない。
        If (Err.Number <> 0) Then Err.Clear()

    End Function

    ''' <summary>
    ''' Finds the printer's paper size for the given kind. The loop variable is declared outside the
    ''' loop, so after a full pass without a match it still holds the last size.
    ''' </summary>
    Private Function GetPaperSizeFromKind(ByVal paperKind As System.Drawing.Printing.PaperKind) As System.Drawing.Printing.PaperSize

        Dim ps As System.Drawing.Printing.PaperSize = Nothing

        For Each ps In Me.prev.PreviewPane.PrinterSettings.PaperSizes
            If ps.Kind = paperKind Then
                Exit For
            End If
        Next
        ' The result is the matching size, or the fallback described above when nothing matches.
        Return ps

    End Function

    '--------------------'
    'プリンタ名を取得
    '--------------------'
    Friend Function GetPrinterInfo() As String

        On Error Resume Next
        ' Reads the same setting as PrinterName but without its fallback, and returns Nothing if
        ' reading fails.
        GetPrinterInfo = Me.prev.PreviewPane.PrinterSettings.PrinterName

        'エラー発生時の処理
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Connects the form to a help file under gsAppPath so that F1 opens a topic by number.
    ''' </summary>
    Private Sub formPrint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        'ヘルプファイル名をセット
        hlp.HelpNamespace = gsAppPath & "Help\EditCri.chm"

        'コンテキスト番号を指定してヘルプトピックを表示する
        hlp.SetHelpNavigator(Me, Windows.Forms.HelpNavigator.TopicId)
        ' The topic ID is the number of genumHelpId.ePreview, converted to text.
        hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.ePreview).ToString())

        'エラー発生時は何もしない。
        If (Err.Number <> 0) Then Err.Clear()

    End Sub

    '******************************************************************
    '概要　: データグリッドの内容をCSVで出力する
    '引数　: ByRef dlgPrintSetTemp As dlgPrintSet
    '      : ByVal sFileName As String
    '戻値　: なし
    '備考　: 
    '******************************************************************
    Friend Sub MakeCsv(ByRef dlgPrintSetTemp As dlgPrintSet, ByVal sFileName As String)

        ' Writes the same groups that Print would show as a CSV file. It writes a caption line,
        ' then for each ticked leaf group a bare group-name line, one quoted line per data row,
        ' and a blank line.
        On Error Resume Next


        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim dt As DataTable = Nothing
        Dim sLine As String = ""
        Dim sGroupName As String

        '全ノードチェック
        frmMain.Enabled = False
        dlgPrintSetTemp.Enabled = False

        '出力ファイルオープン
        '-------------------------------------------------------
        Dim hFile As Integer = FreeFile()
        ' Output mode creates the file or overwrites an existing one.
        FileOpen(hFile, sFileName, OpenMode.Output)
        ' A file that cannot be written leaves Err set for the caller, which tells the user.
        If Err.Number <> 0 Then
            dlgPrintSetTemp.Enabled = True
            frmMain.Enabled = True
            Exit Sub
        End If

        '-------------------------------------------------------
        '出力実行＆データグリッドコピー
        '-------------------------------------------------------
        Using frm As New dlgWait


            ' The wait window carries the cancel flag checked after each grid row.
            frm.TopMost = True 'メッセージを最上位に
            frm.Show(frmMain)
            frm.Refresh()
            frm.UserCancel = False

            'ヘッダー部分-------------------------------------------
            '↓カンマキリさせる
            sLine = """並び順"",""名称"",""規格"",""単位"""
            ' The caption line has four fixed columns plus one gsPriceName entry per visible
            ' price, in the same order the loaders select their price columns.
            For i = 0 To 9
                If dlgPrintSetTemp(i) Then
                    sLine &= ",""" & gsPriceName(i) & """"
                End If
            Next i

            ' The caption line is written before any group, and it is written even if no group has
            ' rows.
            PrintLine(hFile, sLine)
            '-------------------------------------------------

            'fgridコピー実行
            '------------------------------------------------------------------------
            With dlgPrintSetTemp.grid
                ' Same traversal as Print: every non-fixed row, with only ticked leaves producing
                ' output.
                For i = .Rows.Fixed To .Rows.Count - 1

                    ' The same loader choice by geCriKind as in Print follows below.
                    If CheckHaveChild(dlgPrintSetTemp, i) = False And dlgPrintSetTemp.grid.GetCellCheck(i, 3) = C1.Win.C1FlexGrid.CheckEnum.Checked Then

                        'かかっている経費内容取得
                        sGroupName = dlgPrintSetTemp.GetGroupName(i)

                        frm.LabelCaption = sGroupName & vbNewLine & "を保存中..."
                        frm.Refresh()

                        'fgridから項目取得し、それをキーにデータベース検索
                        Select Case geCriKind
                            Case genumCriKind.eWood, genumCriKind.eWoodStand, genumCriKind.eWoodKensetu
                                LoadWood(dt, ThatsNull(dlgPrintSetTemp.grid(i, 0)), dlgPrintSetTemp)
                            Case genumCriKind.ePack
                                LoadPac(dt, ThatsNull(dlgPrintSetTemp.grid(i, 0)), dlgPrintSetTemp)
                            Case Else
                                LoadCri(dt, ThatsNull(dlgPrintSetTemp.grid(i, 1)), ThatsNull(dlgPrintSetTemp.grid(i, 2)), dlgPrintSetTemp)
                        End Select

                        ' Groups without rows write nothing, not even their name.
                        If dt.Rows.Count > 0 Then
                            ' The group name is written unquoted, on a line of its own.
                            PrintLine(hFile, sGroupName)

                            'データ部分---------------------------------------------------------------
                            For j = 0 To dt.Rows.Count - 1
                                ' The first field is HC or Index, passed through
                                ' GetPlantHCNum2Word and quoted.
                                sLine = """" & GetPlantHCNum2Word(ThatsNull(dt.Rows(j).Item(1))) & """"
                                '1234567890123456789012345678901234567890
                                '1020010400  土工         80    1ｍ3  1200    1200

                                'ヘッダーは';'を取っているので追加
                                For k = 1 To 3
                                    ' Name, standard and unit are trimmed, which removes the
                                    ' three-space prefix added by the loaders.
                                    sLine &= ",""" & ThatsNull(dt.Rows(j).Item(k + 1)).Trim & """"
                                Next k
                                For k = 4 To dt.Columns.Count - 2
                                    ' Prices go through ThatsNullNum instead of keeping the
                                    ' comma-formatted text. With P prices, k runs from 4 to 3+P
                                    ' and reads dt columns 5 to 4+P.
                                    sLine &= ",""" & ThatsNullNum(dt.Rows(j).Item(k + 1)).ToString & """"
                                Next k

                                PrintLine(hFile, sLine)
                            Next j
                            ' A blank line separates each group from the next.
                            PrintLine(hFile, "")
                        End If

                    End If

                    My.Application.DoEvents()
                    ' Cancelling stops the loop, and the file is still closed with the groups
                    ' already written.
                    If frm.UserCancel Then Exit For

                Next i
            End With
            ' The wait window is closed before the file is closed, and the file is closed whether
            ' or not the run was cancelled.
            frm.Close()
            frm.Dispose()
        End Using
        '----------------------------------------------------------------------

        'ファイルクローズ
        FileClose(hFile)

        dlgPrintSetTemp.Enabled = False
        frmMain.Enabled = True

        'エラー発生時の処理
        ' A file that could not be written (a full disk) leaves Err set for the caller, which tells the user.
        If Err.Number <> 0 Then
            If (gbStaffMode) Then MsgBox(Err.Description, MsgBoxStyle.Critical, "MakeCsv")
        End If

    End Sub

End Class
