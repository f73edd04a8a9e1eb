''' <summary>
''' Builds a price list from the checked leaf rows of a dlgPrintSet grid, then shows it in the
''' preview pane or sends it to the printer. G_Print drives the work. It resets the document and
''' page settings, has Header lay out the two heading rows and seven columns of one RenderTable, and
''' calls LoadVal once per selected outline row to fetch that code range. It then writes each record
''' as a pair of table rows, pads the table so the ruled grid fills the last page, and adds the page
''' header and optional page-number footer. Header must run before the row loop because it sets the
''' column count and the msTitle field that G_Print later puts in the page header. The toolbar
''' handlers and the printer-setup methods all share the preview pane's PrinterSettings.
''' </summary>
Friend Class frmPrint
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by Header from frmMain's combo box text and read by G_Print as the page header text, so
    ''' Header has to run first.
    ''' </summary>
    Dim msTitle As String
    Dim mlCurrentX As Double
    Dim mlCurrentY As Double

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' A new PrinterSettings starts on the system default printer; PrinterName, GetPrinterInfo,
        ' the print buttons and ShowPrinterSetup all read and change this one object.
        prev.PreviewPane.PrinterSettings = New Printing.PrinterSettings()

    End Sub

    Friend ReadOnly Property PrinterName() As String
        Get
            ' Errors are swallowed, so a failed read leaves s as Nothing and the property returns
            ' Nothing. When the pane has no settings, a temporary PrintDocument supplies the
            ' default printer's name and is disposed at once.
            On Error Resume Next
            Dim s As String
            If prev.PreviewPane.PrinterSettings IsNot Nothing Then
                s = prev.PreviewPane.PrinterSettings.PrinterName
            Else
                Dim pd As Printing.PrintDocument
                pd = New Printing.PrintDocument
                s = pd.PrinterSettings.PrinterName
                pd.Dispose()
            End If
            If Err.Number Then Err.Clear()
            Return s
        End Get
    End Property
    Private Sub InitializeForm(ByRef dlgPrintSetTemp As dlgPrintSet)
        ' The margins set here are only starting values. G_Print then lowers the bottom margin by
        ' the footer height and raises it in 1mm steps while it fits rows to the page.
        On Error Resume Next
        With doc.PageLayout
            .PageSettings.Landscape = dlgPrintSetTemp.PaperLandscape
            .PageSettings.PaperKind = dlgPrintSetTemp.PaperKind
            .PageSettings.Color = dlgPrintSetTemp.Color
            .PageSettings.LeftMargin = CType("10mm", C1.C1Preview.Unit)    '左マージン
            .PageSettings.RightMargin = CType("10mm", C1.C1Preview.Unit)   '右マージン
            .PageSettings.TopMargin = CType("15mm", C1.C1Preview.Unit)      '上マージン
            .PageSettings.BottomMargin = CType("15mm", C1.C1Preview.Unit)   '下マージン

            '標題
            doc.DocumentInfo.Title = "代価管理2023"
        End With
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' A row counts as having children when the next grid row sits deeper in the outline, for
    ''' example a level 1 row followed by a level 2 row. The last grid row has no successor, so it
    ''' is always treated as a leaf. G_Print prints only rows for which this returns False.
    ''' </summary>
    Private Function IsRowDataHaveChild(ByVal Row As Integer, ByRef dlgPrintSetTemp As dlgPrintSet) As Boolean
        On Error Resume Next
        IsRowDataHaveChild = False
        With dlgPrintSetTemp.grid
            If Row < .Rows.Count - 1 Then
                If .Rows(Row).Node.Level < .Rows(Row + 1).Node.Level Then
                    Return True
                Else
                    Return False
                End If
            End If
        End With
    End Function
    Private Sub LoadVal(ByRef dt As DataTable, ByVal sStrtCode As String, ByVal sEndCode As String)
        ' The table name is "Val" plus the first three characters of the start code, for example
        ' "123456" gives Val123. The range is half-open: Code is at least the start code and below
        ' the end code. Single quotes are doubled before the codes are spliced into the SQL.
        On Error Resume Next

        Dim sSQL As String

        ' G_Print reads these eleven columns by position: 0 name, 1 and 2 the two standard lines,
        ' 3 unit, 4 and 5 the two prices, 6 rate, 7 user code, 8 and 9 the search terms, 10
        ' reference.
        sSQL = "SELECT vName,vStand,vStand2,vUnit,ValPrice1,ValPrice2,JPer,UserCode,Search1,Search2,Reference "
        sSQL = sSQL & "FROM Val" & Strings.Left(sStrtCode, 3) & " "
        sSQL = sSQL & "WHERE [Code]>='" & Replace(sStrtCode, "'", "''") & "' AND [Code]<'" & Replace(sEndCode, "'", "''") & "' "
        If gbStaffMode = False Then
            '⇒行を非表示 & 基本形を非表示
            sSQL = sSQL & " AND (INSTR(IIF(ISNULL([vStand]),'',[vStand]),'⇒')=0) AND IIF(ISNULL([Outline]),'',[Outline])<>'基本形'"
        End If
        sSQL = sSQL & "ORDER BY [Code];"

        dt = gclsDbVal.DataTable(sSQL)

        ' When the query fails, dt is replaced by an empty table and the error is shown only in staff mode.
        If Err.Number Then
            dt = New DataTable
            If gbStaffMode Then
                Call MsgBox(Err.Description, MsgBoxStyle.Critical, "LoadVal")
            End If
            Err.Clear()
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        On Error Resume Next
        Me.Close()
    End Sub

    Private Sub Header(ByRef doc As C1.C1Preview.C1PrintDocument, ByRef rt As C1.C1Preview.RenderTable)
        'DataReportの各見出しをセットし、
        'ヘッダ部分に代価分析表のタイトルを追加

        On Error Resume Next
        ' The title is the combo text at the moment of printing, not when the form was opened.
        msTitle = frmMain.cboTopValIndex.Text
        mlCurrentX = 33
        mlCurrentY = 60

        '改ページされたときのヘッダー行
        '項目を２行目に表示するため、Rowsを２行に設定
        rt.Rows.Count = 2

        ' Seven columns match the seven cells G_Print fills per record; the group title spans all
        ' of them through Cols.Count.
        rt.Cols.Count = 7

        '1行目の項目
        rt.Cells(0, 0).Text = "種　別 ／ 名　称"
        rt.Cells(0, 1).Text = "規　格"
        rt.Cells(0, 2).Text = "単位"
        rt.Cells(0, 3).Text = "複合単価"
        rt.Cells(1, 3).Text = "標準/実行"
        rt.Cells(0, 4).Text = "実行率" & vbNewLine & "(％)"
        rt.Cells(0, 5).Text = "ﾕｰｻﾞｰｺｰﾄﾞ"
        rt.Cells(1, 5).Text = "参考文献"
        rt.Cells(0, 6).Text = "検索条件" & vbNewLine & "1 / 2"

        '2行結合
        rt.Cells(0, 0).SpanRows = 2
        rt.Cells(0, 1).SpanRows = 2
        rt.Cells(0, 2).SpanRows = 2
        rt.Cells(0, 4).SpanRows = 2
        rt.Cells(0, 6).SpanRows = 2

        Dim l As Double
        ' Columns 0 and 1 share the printable width between the left and right margins, worked in
        ' inches, the document's unit of the plain widths. The other five columns have fixed widths.
        l = doc.PageLayout.PageSettings.Width.ConvertUnit(C1.C1Preview.UnitTypeEnum.Inch)
        l -= doc.PageLayout.PageSettings.LeftMargin.ConvertUnit(C1.C1Preview.UnitTypeEnum.Inch)
        l -= doc.PageLayout.PageSettings.RightMargin.ConvertUnit(C1.C1Preview.UnitTypeEnum.Inch)

        l -= -1000 'Margin
        l /= 2

        rt.Cols(0).Width = l
        rt.Cols(1).Width = l

        rt.Cols(2).Width = CType(140, C1.C1Preview.Unit)
        rt.Cols(3).Width = CType(200, C1.C1Preview.Unit)
        rt.Cols(4).Width = CType(140, C1.C1Preview.Unit)
        rt.Cols(5).Width = CType(400, C1.C1Preview.Unit)
        rt.Cols(6).Width = CType(400, C1.C1Preview.Unit)

        'ヘッダーの背景色をグレーに
        rt.RowGroups(0, 2).PageHeader = True
        rt.RowGroups(0, 2).Style.BackColor = Color.LightGray
        rt.RowGroups(0, 2).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center

        rt.Rows(0).Height = CType("15pt", C1.C1Preview.Unit)
        rt.Rows(1).Height = CType("15pt", C1.C1Preview.Unit)

        '各列の水平位置
        rt.Cols(0).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
        rt.Cols(1).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
        rt.Cols(2).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
        rt.Cols(3).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
        rt.Cols(4).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
        rt.Cols(5).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
        rt.Cols(6).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left

        '各列の垂直位置
        rt.Cols(0).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
        rt.Cols(1).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
        rt.Cols(2).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
        rt.Cols(3).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
        rt.Cols(4).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
        rt.Cols(5).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
        rt.Cols(6).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center

        ' This overrides the column alignments for the two heading rows only, centring every
        ' heading cell, while body cells keep the per-column alignment set above.
        For i As Integer = 0 To 1
            For J As Integer = 0 To rt.Cols.Count - 1
                rt.Cells(i, J).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
            Next J
        Next

        ' Errors are reported only in staff mode and are always cleared, so G_Print carries on
        ' building the document.
        If Err.Number Then
            If gbStaffMode Then
                Call MsgBox(Err.Description, MsgBoxStyle.Critical, "Header")
            End If
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' The whole run is guarded by On Error Resume Next, so a failing step is skipped and the rest
    ''' still executes. That includes re-enabling frmMain and closing the wait dialog.
    ''' </summary>
    Friend Sub G_Print(ByRef dlgPrintSetTemp As dlgPrintSet)

        On Error Resume Next

        Dim rtChild As C1.C1Preview.RenderTable
        rtChild = New C1.C1Preview.RenderTable

        Dim l As Integer

        doc.Clear()
        doc.PageLayout.PageSettings.Landscape = dlgPrintSetTemp.PaperLandscape
        doc.PageLayout.PageSettings.PaperKind = dlgPrintSetTemp.PaperKind
        doc.PageLayout.PageSettings.Color = dlgPrintSetTemp.Color

        '用紙の初期化
        InitializeForm(dlgPrintSetTemp)

        Dim dt As DataTable = Nothing
        Dim r As Integer
        Dim Row As Integer
        Dim sTemp As String
        Dim bColor As Boolean

        bColor = dlgPrintSetTemp.Color

        Call Header(doc, rtChild)

        ' The main form stays disabled while the document is built and is re-enabled near the end.
        frmMain.Enabled = False

        Dim Wait As New dlgWait
        Wait.Show(dlgPrintSetTemp)
        ' UserCancel is checked after each grid row. Cancelling stops further groups, but the rows
        ' built so far are still padded and previewed or printed.
        Wait.UserCancel = False

        '罫線を初期化（すべての罫線をセットする）
        rtChild.Style.GridLines.All = C1.C1Preview.LineDef.[Default]

        rtChild.SplitVertBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded
        rtChild.RepeatGridLinesHorz = True


        If doc.PageLayout.Kind = 9 Then
            rtChild.Style.Font = New System.Drawing.Font(prev.PreviewPane.Font.Name, 9)
        Else
            rtChild.Style.Font = New System.Drawing.Font(prev.PreviewPane.Font.Name, 9)
        End If

        rtChild.CellStyle.Padding.All = CType("0.5mm", C1.C1Preview.Unit)

        Dim Height1 As String
        Dim Height2 As String
        Height1 = "14pt"
        Height2 = "29pt"
        ' Body rows start at index 2 because rows 0 and 1 hold the headings from Header.
        r = 2

        With dlgPrintSetTemp.grid
            For Row = .Rows.Fixed To .Rows.Count - 1
                ' Columns 1 and 2 of a checked leaf row hold the start and end codes passed to
                ' LoadVal.
                If IsRowDataHaveChild(Row, dlgPrintSetTemp) = 0 And .GetCellCheck(Row, 3) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                    sTemp = dlgPrintSetTemp.GetGroupName(Row)

                    '印刷中のメッセージをセット
                    Wait.ShowText = sTemp & vbNewLine & "を印刷中..."

                    '現在の見出しレベルの代価をすべて表示
                    Call LoadVal(dt, ThatsNull(.Item(Row, 1)), ThatsNull(.Item(Row, 2)))

                    ' A group whose query returns no records adds nothing, not even its title.
                    If dt.Rows.Count > 0 Then
                        rtChild.Rows.Count = rtChild.Rows.Count + (dt.Rows.Count * 2)

                        'ここでは最初行タイトル分
                        rtChild.Cells(r, 0).Text = sTemp
                        rtChild.Cells(r, 0).SpanCols = rtChild.Cols.Count
                        rtChild.Cells(r, 0).SpanRows = 2
                        rtChild.Rows(r).Height = CType(Height2, C1.C1Preview.Unit)
                        r += 1
                        rtChild.Rows(r).Height = CType("0pt", C1.C1Preview.Unit)
                        rtChild.Rows(r).Visible = False
                        r += 1

                        ' Each record fills rows r and r+1. Columns 0, 1, 2 and 4 span both rows,
                        ' while columns 3, 5 and 6 put one value in each row. For example,
                        ' ValPrice1 12345 with ValPrice2 empty shows "12,345" above and a blank
                        ' below. A price of 0 also prints blank, because "#,###" has no required
                        ' digit.
                        For l = 0 To dt.Rows.Count - 1
                            '工種等をセット
                            rtChild.Cells(r, 0).Text = "    " & ThatsNull(dt.Rows(l).Item(0))
                            rtChild.Cells(r, 0).SpanRows = 2

                            rtChild.Cells(r, 1).Text = ThatsNull(dt.Rows(l).Item(1)) & vbNewLine & ThatsNull(dt.Rows(l).Item(2))
                            rtChild.Cells(r, 1).SpanRows = 2

                            rtChild.Cells(r, 2).Text = ThatsNull(dt.Rows(l).Item(3))
                            rtChild.Cells(r, 2).SpanRows = 2

                            If ThatsNull(dt.Rows(l).Item(4)).Length > 0 Then
                                rtChild.Cells(r, 3).Text = Format(ThatsNullNum(dt.Rows(l).Item(4), 0), "#,###")
                            End If
                            If ThatsNull(dt.Rows(l).Item(5)).Length > 0 Then
                                rtChild.Cells(r + 1, 3).Text = Format(ThatsNullNum(dt.Rows(l).Item(5), 0), "#,###")
                            End If

                            rtChild.Cells(r, 4).Text = ThatsNull(dt.Rows(l).Item(6))
                            rtChild.Cells(r, 4).SpanRows = 2

                            'Trim()でStringのトリムを行う
                            rtChild.Cells(r, 5).Text = ThatsNull(dt.Rows(l).Item(7)).Trim()
                            rtChild.Cells(r + 1, 5).Text = ThatsNull(dt.Rows(l).Item(10)).Trim()

                            rtChild.Cells(r, 6).Text = ThatsNull(dt.Rows(l).Item(8)).Trim()
                            rtChild.Cells(r + 1, 6).Text = ThatsNull(dt.Rows(l).Item(9)).Trim()

                            rtChild.Rows(r).Height = CType(Height1, C1.C1Preview.Unit)
                            rtChild.Rows(r + 1).Height = CType(Height1, C1.C1Preview.Unit)

                            r += 2
                        Next

                    End If
                End If
                If Wait.UserCancel = True Then
                    'キャンセルボタンを押したとき
                    Exit For
                End If
            Next
        End With

        'ShowTextプロパティに文字列を設定しながら印刷中表示
        Wait.ShowText = "出力中..."

        '同じページで罫線出し分けるために2行の行を追加
        If rtChild.Rows.Count < 4 Then
            rtChild.Rows.Count = 4
            rtChild.Rows(0).Height = CType(Height2, C1.C1Preview.Unit)
            rtChild.Rows(1).Height = CType("0pt", C1.C1Preview.Unit)
            rtChild.Rows(1).Visible = False
            rtChild.Rows(2).Height = CType(Height2, C1.C1Preview.Unit)
            rtChild.Rows(3).Height = CType("0pt", C1.C1Preview.Unit)
            rtChild.Rows(3).Visible = False
        End If

        'ヘッダの設定
        doc.PageLayout.PageHeader = New C1.C1Preview.RenderText(doc, msTitle, C1.C1Preview.AlignHorzEnum.Left)
        doc.PageLayout.PageHeader.Height = CType("15pt", C1.C1Preview.Unit)

        If doc.PageLayout.Kind = 9 Then
            doc.PageLayout.PageHeader.Style.Font = New System.Drawing.Font(prev.PreviewPane.Font.Name, 11)
        Else
            doc.PageLayout.PageHeader.Style.Font = New System.Drawing.Font(prev.PreviewPane.Font.Name, 10)
        End If

        'ページ番号を設定
        If dlgPrintSetTemp.PageNumber Then
            'ページ番号の場所にマーキングする
            doc.PageLayout.PageFooter = New C1.C1Preview.RenderText(doc, "[PageNo]", C1.C1Preview.AlignHorzEnum.Center)
            doc.PageLayout.PageFooter.Height = CType("15pt", C1.C1Preview.Unit)

            'フッターの高さ分ボトムマージンを減らす
            doc.PageLayout.PageSettings.BottomMargin = CType(CStr(doc.PageLayout.PageSettings.BottomMargin.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm) - doc.PageLayout.PageFooter.Height.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)) & "mm", C1.C1Preview.Unit)
        End If

        Dim lh As Double
        Dim lf As Integer
        Dim lDmax As Integer
        Dim dlh As Double
        Dim dlr As Double
        Dim y As Integer

        ' A 1/3mm allowance is added to each row unit when counting how many units fit on a page.
        dlh = doc.ConvertUnit(CType(CStr(1 / 3) & "mm", C1.C1Preview.Unit), C1.C1Preview.UnitTypeEnum.Mm)

        'ヘッダ行の高さ
        dlr = rtChild.Rows(2).Height.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)

        'フッタの高さ
        lf = CInt(doc.PageLayout.PageSettings.BottomMargin.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm))

        'Dmax：１ページの印刷範囲
Retrial_Dmax:
        ' lh is recomputed on every pass because each retry changes the bottom margin.
        lh = doc.PageLayout.PageSettings.Height.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)
        'ページの高さ
        lh -= doc.PageLayout.PageSettings.TopMargin.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)
        'トップマージン把握
        lh -= doc.PageLayout.PageSettings.BottomMargin.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)
        'フッダーの高さ（ボトムマージン）
        lh -= doc.PageLayout.PageHeader.Height.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)
        'ヘッダーの高さ

        If dlgPrintSetTemp.PageNumber = True Then
            lh -= doc.PageLayout.PageFooter.Height.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)
            'ページ番号があればその部分の高さも除く
        End If

        '見出し行の高さを除く
        lh -= rtChild.Rows(0).Height.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)
        lh -= rtChild.Rows(1).Height.ConvertUnit(C1.C1Preview.UnitTypeEnum.Mm)

        ' lDmax is the number of row units (dlr plus dlh) that fit in lh. If more than half a unit is
        ' left over, the bottom margin grows by 1mm and the page is measured again, so the last
        ' unit on each page ends near the bottom. Example: lh 250.6mm, unit 10.23 + 0.33 =
        ' 10.56mm, lDmax 23, leftover 7.7mm; three retries bring it to 4.7mm, under the 5.1mm limit.
        lDmax = CType(Int(lh / (dlr + dlh)), Integer)
        If (lh - (lDmax * (dlr + dlh))) > (dlr / 2) Then
            lf += 1
            doc.PageLayout.PageSettings.BottomMargin = CType(CStr(lf) & "mm", C1.C1Preview.Unit)
            GoTo Retrial_Dmax
        End If

        ' Pads the last page with blank Height2 rows, each one row unit, so the ruled grid reaches
        ' the page bottom. Rows 0 and 1 are the page header, so the body holds Int(count/2) - 1
        ' units. Example: 22 rows and lDmax 23 give 11 pairs and 10 body units, so 23 - 10 = 13 rows
        ' are added and the page holds 23 units. Nothing is added when the body unit count is a
        ' multiple of lDmax.
        If (Int(rtChild.Rows.Count / 2) - 1) Mod lDmax <> 0 Then
            y = rtChild.Rows.Count
            rtChild.Rows.Count = rtChild.Rows.Count + lDmax - ((CType(Int(rtChild.Rows.Count / 2), Integer) - 1) Mod lDmax)

            ' Padding rows are Height2 tall and hold a full-width space in column 1, so each one
            ' takes up a full row unit of ruled grid.
            For Row = y To rtChild.Rows.Count - 1
                rtChild.Cells(Row, 1).Text = "　"
                rtChild.Rows(Row).Height = CType(Height2, C1.C1Preview.Unit)
            Next
        End If

        ' The table is added only after padding, so Reflow lays out its final row count.
        doc.Body.Children.Add(rtChild)

        '印刷内容の再フォーマット
        doc.Reflow()

        ' In preview mode the pane shows the document, and the toolbar buttons can print it later.
        ' Otherwise it goes straight to the pane's printer settings.
        If dlgPrintSetTemp.Preview = True Then
            prev.PreviewPane.Document = doc
            prev.PreviewPane.Update()
        Else
            doc.Print(prev.PreviewPane.PrinterSettings)
        End If

        frmMain.Enabled = True
        Wait.Close()
        Wait.Dispose()
        If Err.Number Then
            If gbStaffMode Then
                Call MsgBox(Err.Description, MsgBoxStyle.Critical, "G_Print")
            End If
            Err.Clear()
        End If

    End Sub

    Private Sub tlbClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlbClose.Click
        On Error Resume Next

        'ShowDialogで起動するので、DialogResultを設定すると閉じる
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private Sub tlbPrintAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlbPrintAll.Click
        ' Prints every page with the pane's printer and its default page settings.
        doc.Print(prev.PreviewPane.PrinterSettings, prev.PreviewPane.PrinterSettings.DefaultPageSettings, False)
    End Sub

    Private Sub tlbPrintOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlbPrintOne.Click
        ' StartPageIdx is zero-based and OutputRange pages are one-based, so an index of 0 prints
        ' page 1 only.
        Dim pr As New C1.C1Preview.OutputRange(prev.PreviewPane.StartPageIdx + 1, prev.PreviewPane.StartPageIdx + 1)
        doc.Print(prev.PreviewPane.PrinterSettings, prev.PreviewPane.PrinterSettings.DefaultPageSettings, pr, False)
    End Sub

    Private Sub tlbSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Opens the setup dialog with the pane's current paper kind and orientation.
        Call ShowPrinterSetup(prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize.Kind, prev.PreviewPane.PrinterSettings.DefaultPageSettings.Landscape)
    End Sub

    ''' <summary>
    ''' Numbers with a fractional part get up to two decimals, so 1234.5 gives "1,234.5" and 3.456
    ''' gives "3.46". Whole numbers get separators only, so 1234 gives "1,234". Non-numeric values
    ''' pass through ThatsNull, and DBNull gives an empty string.
    ''' </summary>
    Private Function MS_NumFormat(ByRef vValue As Object) As String
        On Error Resume Next

        MS_NumFormat = ""

        If Not IsDBNull(vValue) Then
            If IsNumeric(vValue) Then
                If ThatsNullNum(vValue, 0) - Int(ThatsNullNum(vValue, 0)) > 0 Then
                    MS_NumFormat = Format(ThatsNullNum(vValue, 0), "#,##0.0#")
                Else
                    MS_NumFormat = Format(ThatsNullNum(vValue, 0), "#,##0")
                End If
            Else
                MS_NumFormat = ThatsNull(vValue)
            End If
        End If

        If Err.Number Then
            If gbStaffMode Then
                Call MsgBox(Err.Description, MsgBoxStyle.Critical, "GS_NumFormat")
            End If
            Err.Clear()
        End If
    End Function

    Friend Function ShowPrinterSetup(ByVal paperKind As Printing.PaperKind, ByVal bLandscape As Boolean) As Boolean
        '用紙設定用ダイアログ起動

        prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize = GetPaperSizeFromKind(paperKind)
        prev.PreviewPane.PrinterSettings.DefaultPageSettings.Landscape = bLandscape

        Using dlg As New dlgPrinterSetting()
            dlg.goPreviewPane = prev.PreviewPane


            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' After OK, any paper other than B5 is reset to A4, so only B5 or A4 remain. The
                ' function returns True only when the dialog ends with OK.
                If prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize.Kind <> Printing.PaperKind.B5 Then
                    prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize = GetPaperSizeFromKind(Printing.PaperKind.A4)
                End If
                ShowPrinterSetup = True
            Else
                ShowPrinterSetup = False
            End If

            dlg.Dispose()

        End Using
        If Err.Number Then
            Err.Clear()
        End If
    End Function


    ''' <summary>
    ''' 用紙サイズオブジェクトの取得
    ''' </summary>
    ''' <param name="paperKind">用紙種類</param>
    ''' <returns>用紙情報オブジェクト</returns>
    ''' <remarks></remarks>
    Private Function GetPaperSizeFromKind(ByVal paperKind As Printing.PaperKind) As Printing.PaperSize
        ' The first size whose Kind matches is returned. If none matches, the loop leaves the last
        ' enumerated size, and Nothing is returned only when the printer lists no sizes.
        Dim paper_size As Printing.PaperSize = Nothing

        '登録されている用紙を調査し、適切なオブジェクトを取得
        For Each ps As Printing.PaperSize In prev.PreviewPane.PrinterSettings.PaperSizes
            paper_size = ps
            If (paper_size.Kind = paperKind) Then
                Exit For
            End If
        Next

        Return paper_size
    End Function

    ''' <summary>
    ''' プリンタ名の取得
    ''' </summary>
    ''' <returns>プリンタ名文字列</returns>
    ''' <remarks></remarks>
    Friend Function GetPrinterInfo() As String
        ' Unlike PrinterName, this has no fallback and no On Error Resume Next, so a failure
        ' reading the name reaches the caller.
        Dim name As String

        name = prev.PreviewPane.PrinterSettings.PrinterName

        If Err.Number Then Err.Clear()

        Return name
    End Function
End Class
