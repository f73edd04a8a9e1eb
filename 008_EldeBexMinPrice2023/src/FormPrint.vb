''' <summary>
''' Reads print options from the SetOption table, applies them to the preview document's font and
''' margins, and renders a three-part report from labels and grids on FormHead. ReadOption fills the
''' mtOption array by option ID, and SetOption then reads from that array, so ReadOption has to run
''' first for the settings to take effect. PrintDocSet clears the document and wraps PrintMastaOther
''' between StartDoc and EndDoc; the toolbar's print button sends whatever the document then holds
''' to the print dialog. Most members run under On Error Resume Next and clear Err at the end, so a
''' failing step is skipped and later steps still run. Closing the window only hides it, so the same
''' instance and its document can be shown again.
''' </summary>
Friend Class FormPrint

    ''' <summary>
    ''' Top and bottom margins worked out in SetOption as a scaled option value plus one line of
    ''' text height. They are kept here because the document's own top and bottom margins are set to
    ''' zero.
    ''' </summary>
    Private mwMarginBottom As Double
    Private mwMarginTop As Double

    ''' <summary>
    ''' Highest option ID that ReadOption loads. mtOption is indexed directly by ID, so the array
    ''' has slots 0 to 664, and only the IDs that ReadOption handles ever receive values.
    ''' </summary>
    Private Const MAX_OPTION As Integer = 664
    ''' <summary>
    ''' One option row: Result holds numeric settings and Contents holds text settings, such as the
    ''' font name under ID 631.
    ''' </summary>
    Private Structure mtypOption
        Public Result As Integer
        Public Contents As String
    End Structure

    Const mlBoldPenWidth As Integer = 20
    Const mlDefaultPenWidth As Integer = 5

    'UPGRADE_WARNING: Octal, hexadecimal, or alternate constant type was used. 詳細については、'ms-help://MS.VSCC.2013/commoner/redir/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"' をクリックしてください。
    Const mlTitleBackColor As Integer = &HE0E0E0

    ''' <summary>
    ''' Page counter, reset to 0 on load and at the start of each PrintDocSet.
    ''' </summary>
    Private mnPageNum As Short
    Private mnNowPage As Short
    ''' <summary>
    ''' Indexed by option ID. Slots never filled keep Result 0 and Contents Nothing, so SetOption
    ''' uses those defaults for options missing from the table.
    ''' </summary>
    Private mtOption(MAX_OPTION) As mtypOption
    Private mlCurrentY As Integer
    Private msHiddenFormName() As String
    Private mbBeforePrintVisible(5) As Boolean
    ''' <summary>
    ''' Header text, cleared on load, in SetOption and in PrintDocSet before each build.
    ''' </summary>
    Private msUserHeader As String
    Private msBackupHeaderString As String

    Public Sub ReadOption()

        'On Error Resume Next


        Dim wID As Integer
        Dim wResult As Integer
        Dim wContents As String


        'オプション処理
        'ユーザフォームをMDI子画面に移したので不要のはずだが
        Dim adotemp As DataTable
        ' The upper bound is taken from MAX_OPTION, so the query selects IDs 631 to 664.
        adotemp = MdlDatabase.gclsDbSet.DataTable("SELECT * FROM SetOption WHERE [ID] BETWEEN 631 AND " & MAX_OPTION)
        Try
            ' A Nothing table or an empty result leaves mtOption unchanged, so values from an
            ' earlier call stay in place.
            If Not adotemp Is Nothing Then
                If adotemp.Rows.Count > 0 Then
                    For i As Integer = 0 To adotemp.Rows.Count - 1
                        ' Null columns become 0 or an empty string. A null ID therefore becomes 0,
                        ' matches no Case, and the row is skipped.
                        If Not IsDBNull(adotemp.Rows(i)("ID")) Then
                            wID = adotemp.Rows(i)("ID")
                        Else
                            wID = 0
                        End If
                        If Not IsDBNull(adotemp.Rows(i)("Result")) Then
                            wResult = adotemp.Rows(i)("Result")
                        Else
                            wResult = 0
                        End If
                        If Not IsDBNull(adotemp.Rows(i)("Contents")) Then
                            wContents = adotemp.Rows(i)("Contents")
                        Else
                            wContents = ""
                        End If


                        ' Only the IDs listed below are stored; other IDs in the range, such as
                        ' 639 or 641, are ignored. IDs 631 to 633 keep their text, and all others
                        ' keep their number.
                        Select Case wID
                            Case 631, 632, 633
                                mtOption(wID).Contents = wContents
                            Case 634, 635, 636
                                mtOption(wID).Result = wResult
                            Case 637
                                mtOption(wID).Result = wResult
                            Case 638
                                mtOption(wID).Result = wResult
                            Case 640
                                mtOption(wID).Result = wResult
                            Case 643 To 646
                                mtOption(wID).Result = wResult
                            Case 647
                                mtOption(wID).Result = wResult
                            Case 649
                                ' Inverts a 0/1 flag: a stored 1 becomes 0 and a stored 0 becomes
                                ' 1. Any other value is mirrored around 1, so 3 becomes 2.
                                mtOption(wID).Result = System.Math.Abs(wResult - 1)
                            Case 652
                                mtOption(wID).Result = wResult
                            Case 656
                                mtOption(wID).Result = wResult
                            ' MAX_OPTION is 664.
                            Case MAX_OPTION
                                mtOption(wID).Result = wResult
                            Case 666
                                mtOption(wID).Result = wResult
                        End Select
                    Next i
                End If
            End If
        Finally
            ' Disposes the table on every path. There is no Catch and error trapping is off here,
            ' so a failed conversion of a row value leaves the method after this cleanup runs.
            If Not adotemp Is Nothing Then adotemp.Dispose()
        End Try

        If Err.Number <> 0 Then
            Err.Clear()
        End If


    End Sub
    Public Sub SetOption()

        ' Each failing assignment below is skipped, and that setting keeps its previous value
        ' while the rest are still applied.
        On Error Resume Next

        With prev
            '初期化
            msUserHeader = ""

            ' The option 634 font size is applied before measuring, so GetTextHeightPrinter
            ' measures at the print size. Each margin is the option value times 56.7, divided by
            ' the document size of one twip, plus one line height of "あ". For example, option 643
            ' = 10 with a twip factor of 56.7 gives 10 plus the line height.
            doc.Style.Font = New Font(doc.Style.Font.FontFamily, CSng(mtOption(634).Result), doc.Style.Font.Style)
            mwMarginTop = mtOption(643).Result * 56.7 / doc.ConvertUnit(1, C1.C1Preview.UnitTypeEnum.Twip) + GetTextHeightPrinter("あ")

            ' The same font is set again so the bottom-margin measurement starts from the same
            ' style as the top one.
            doc.Style.Font = New Font(doc.Style.Font.FontFamily, CSng(mtOption(634).Result), doc.Style.Font.Style)
            mwMarginBottom = mtOption(644).Result * 56.7 / doc.ConvertUnit(1, C1.C1Preview.UnitTypeEnum.Twip) + GetTextHeightPrinter("あ")


            ' The document itself gets zero top and bottom margins; the computed values stay in
            ' mwMarginTop and mwMarginBottom.
            doc.PageLayout.PageSettings.TopMargin = 0
            doc.PageLayout.PageSettings.BottomMargin = 0

            ' Same formula as the top margin, without the text height. The divisor passes through
            ' ThatsNullNum with a zero fallback and then ToString, and VB converts the string back
            ' to a number for the division.
            doc.PageLayout.PageSettings.LeftMargin = mtOption(645).Result * 56.7 / mdlProc.ThatsNullNum(doc.ConvertUnit(1, C1.C1Preview.UnitTypeEnum.Twip), 0D).ToString()
            doc.PageLayout.PageSettings.RightMargin = mtOption(646).Result * 56.7 / mdlProc.ThatsNullNum(doc.ConvertUnit(1, C1.C1Preview.UnitTypeEnum.Twip), 0D).ToString()


            ' Text options apply in order: font name from 631, size from 634, bold and italic off,
            ' so rendered text starts plain unless a call overrides it.
            doc.Style.FontName = mtOption(631).Contents
            doc.Style.FontSize = mtOption(634).Result
            doc.Style.FontBold = False
            doc.Style.FontItalic = False


            ' The printer's default margins follow the document: zero at top and bottom, and the
            ' same option-based values at left and right.
            .PreviewPane.PrinterSettings.DefaultPageSettings.Margins.Top = 0
            .PreviewPane.PrinterSettings.DefaultPageSettings.Margins.Bottom = 0
            .PreviewPane.PrinterSettings.DefaultPageSettings.Margins.Left = mtOption(645).Result * 56.7 / doc.ConvertUnit(1, C1.C1Preview.UnitTypeEnum.Twip)
            .PreviewPane.PrinterSettings.DefaultPageSettings.Margins.Right = mtOption(646).Result * 56.7 / doc.ConvertUnit(1, C1.C1Preview.UnitTypeEnum.Twip)

            'デフオルト設定
            doc.PageLayout.PageSettings.Color = False
            ' Defaults for later rendering are black text and solid black shape lines one unit
            ' wide.
            doc.Style.TextColor = System.Drawing.Color.Black
            doc.Style.ShapeLine = New C1.C1Preview.LineDef(1, System.Drawing.Color.Black, System.Drawing.Drawing2D.DashStyle.Solid)

        End With
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Private Sub tlbClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tlbClose.Click

        On Error Resume Next

        ' The button ends the preview's ShowDialog, which hides the form; it is not disposed here.
        Me.DialogResult = DialogResult.Cancel

    End Sub

    Private Sub tlbPrintAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tlbPrintAll.Click
        ' Prints whatever the document currently contains, so content appears only after
        ' PrintDocSet has built it.
        doc.PrintDialog()
    End Sub
    ''' <summary>
    ''' Resets the page counter and header, takes the position and size of FormHead, and sets A4
    ''' portrait paper. Errors are swallowed so the form still opens.
    ''' </summary>
    Private Sub frmPrint_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        On Error Resume Next
        ' The wait cursor is restored before the error check, so it is reset even when an earlier
        ' step fails.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        'タイトルを表示
        Me.Text = My.Application.Info.Title & " - 印刷プレビュー"


        '初期値設定
        mnNowPage = 0
        msUserHeader = ""

        '表示位置決定
        Me.SetBounds(FormHead.Left, FormHead.Top, FormHead.Width, FormHead.Height)

        doc.PageLayout.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.A4
        doc.PageLayout.PageSettings.Landscape = False
        Me.Cursor = Cursors.Default

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Hides the form and writes e.Cancel back unchanged, so the close continues unless something
    ''' had already cancelled it.
    ''' </summary>
    Private Sub frmPrint_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = e.Cancel
        Dim UnloadMode As CloseReason = e.CloseReason

        On Error Resume Next
        Me.Hide()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
        e.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Returns the name of the printer chosen in the preview pane's settings. If reading it fails,
    ''' prname is never assigned and Nothing is returned.
    ''' </summary>
    Public Function GetPrinterInfo() As String

        On Error Resume Next
        Dim prname As String

        prname = prev.PreviewPane.PrinterSettings.PrinterName

        If Err.Number <> 0 Then
            Err.Clear()
        End If
        GetPrinterInfo = prname

    End Function

    'グリッドの幅を印刷用の幅に自動設定する
    Public Sub SetGridAdjustColWidth(ByRef vsgTarget As C1.Win.C1FlexGrid.C1FlexGrid, Optional ByRef bAdjustAllCol As Boolean = False)
        ' Makes the visible columns fill the grid's client width. The widths are summed; when
        ' bAdjustAllCol is set, each width is scaled by client width over the total and the sum is
        ' taken again. Finally, the last visible non-zero column absorbs the remaining difference.
        ' Example: client 500 with widths 100 and 150 gives a total of 250. Without scaling, the
        ' last column becomes 500-250+150=400; with scaling, the widths become 200 and 300 and the
        ' last stays 300. If the total is 0, the scaling step fails and is skipped by the error
        ' handler.
        On Error Resume Next
        Dim i, TOTALWDTH As Integer

        With vsgTarget
            For i = 0 To .Cols.Count - 1
                If .Cols(i).Visible = True Then TOTALWDTH = TOTALWDTH + .Cols(i).WidthDisplay
            Next i
            If bAdjustAllCol = True Then
                For i = 0 To .Cols.Count - 1
                    If .Cols(i).Visible = True Then
                        .Cols(i).Width = CInt(.Cols(i).WidthDisplay * (vsgTarget.ClientSize.Width / TOTALWDTH))
                    End If
                Next i
                ' The sum is taken again because CInt rounding can leave the scaled total a few
                ' units off, and the last-column step below needs the real total.
                TOTALWDTH = 0
                For i = 0 To .Cols.Count - 1
                    If .Cols(i).Visible = True Then TOTALWDTH = TOTALWDTH + .Cols(i).WidthDisplay
                Next i
            End If
            ' Scans from the right to find the last visible column with a width above zero; hidden
            ' or zero-width trailing columns are passed over.
            For i = .Cols.Count - 1 To 0 Step -1
                If .Cols(i).Visible = True And .Cols(i).WidthDisplay > 0 Then
                    .Cols(i).Width = vsgTarget.ClientSize.Width - TOTALWDTH + .Cols(i).WidthDisplay
                    Exit For
                End If
            Next i
        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the document from scratch each time: the state is reset, old content is cleared,
    ''' and the report is rendered between StartDoc and EndDoc.
    ''' </summary>
    Public Sub PrintDocSet()

        On Error Resume Next
        With doc


            mnNowPage = 0
            msUserHeader = ""
            doc.Clear()  '印刷整理
            doc.AllowNonReflowableDocs = True

            ' PrintMastaOther clears its own errors, so EndDoc is still reached if rendering fails
            ' partway.
            .StartDoc()

            PrintMastaOther()

            .EndDoc()


        End With
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Renders three titled tables one after another: a two-cell summary of FormHead labels, a
    ''' breakdown listing built from GridHead0 to GridHead2, and a two-column table copied from
    ''' GridExplain.
    ''' </summary>
    Private Sub PrintMastaOther()

        On Error Resume Next
        Dim tmp As String
        Dim cnt As Integer

        Dim strMakerName As String
        Dim strName As String

        Dim s As String
        Dim strTemp As String
        Dim str As String
        Dim tbl As C1.C1Preview.RenderTable
        Dim i As Integer
        Dim lRow As Integer
        Dim r As C1.C1Preview.TableRowCollection
        Dim w As Integer

        ' Printable width is the page width converted to unit type 3, minus the left and right
        ' margins, rounded into an Integer. The tables split it by percentage; for example, w =
        ' 180 gives breakdown columns of 18, 72, 36 and 54.
        w = doc.PageLayout.PageSettings.Width.ConvertUnit(CType(3, C1.C1Preview.UnitTypeEnum)) - doc.PageLayout.PageSettings.LeftMargin.Value - doc.PageLayout.PageSettings.RightMargin.Value

        s = vbCrLf & "基準額計算の基になる情報："
        doc.Style.Font = New Font("ＭＳ　ゴシック", 9.0#)
        ' The leading line break puts a blank line above each bold title.
        doc.RenderInlineText(s, FontStyle.Bold)

        'セルの初期化のためのテーブル
        Dim objTable As New C1.C1Preview.RenderTable()
        ' All three tables share this setup: full grid lines, repeated horizontal grid lines, size
        ' 11 font for an A4 layout kind and size 10 otherwise, and 1mm cell padding.
        objTable.Style.GridLines.All = C1.C1Preview.LineDef.Default
        objTable.SplitVertBehavior = CType(2, C1.C1Preview.SplitBehaviorEnum)
        objTable.RepeatGridLinesHorz = True
        If doc.PageLayout.Kind = C1.C1Preview.PageLayoutKindEnum.A4 Then
            objTable.Style.Font = New Font(prev.PreviewPane.Font.Name, 11)
        Else
            objTable.Style.Font = New Font(prev.PreviewPane.Font.Name, 10)
        End If
        objTable.CellStyle.Padding.All = "1mm"
        objTable.RowsSplitBehavior = CType(1, C1.C1Preview.SplitBehaviorEnum)

        'サイズ設定
        objTable.Rows.Count = 1
        ' One row of two cells: the left cell holds sections ① and ②, and the right cell holds ③
        ' to ⑤.
        objTable.Cols.Count = 2

        '表内容
        strTemp = vbCrLf
        strTemp = strTemp & "①工事情報" & vbCrLf
        strTemp = strTemp & "　" & Replace(FormHead.LabelConstInfo.Text, vbCrLf, vbCrLf & "　") & vbCrLf
        strTemp = strTemp & vbCrLf
        strTemp = strTemp & "②経費条件" & vbCrLf
        strTemp = strTemp & "　" & Replace(FormHead.LabelExpMain.Text, vbCrLf, vbCrLf & "　")
        objTable.Cells(0, 0).Text = strTemp


        strTemp = vbCrLf
        strTemp = strTemp & "③積上経費" & vbCrLf
        strTemp = strTemp & "　" & Replace(FormHead.LabelExpTumiage.Text, vbCrLf, vbCrLf & "　") & vbCrLf
        strTemp = strTemp & vbCrLf
        strTemp = strTemp & "④経費補正" & vbCrLf
        strTemp = strTemp & "　" & Replace(FormHead.LabelExpHosei.Text, vbCrLf, vbCrLf & "　") & vbCrLf

        strTemp = strTemp & vbCrLf
        strTemp = strTemp & "⑤制限価格基準" & vbCrLf
        strTemp = strTemp & "　" & Replace(FormHead.LabelMinPrice.Text, vbCrLf, vbCrLf & "　")
        objTable.Cells(0, 1).Text = strTemp
        objTable.RowSizingMode = CType(2, C1.C1Preview.TableSizingModeEnum)
        'UPGRADE_ISSUE: マクロ'PrintTable'が示す結果を再現できません。詳細については、'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="FCC509A0-EFD6-47F9-BBAA-C9ECB735F43A"'をクリックしてください。
        doc.RenderBlock(objTable)

        '総括表部分タイトル
        s = vbCrLf & "基準額計算の基になる内訳："
        doc.Style.Font = New Font("ＭＳ　ゴシック", 9.0#)
        doc.RenderInlineText(s, FontStyle.Bold)

        'セルの初期化のためのテーブル
        Dim objTable2 As New C1.C1Preview.RenderTable()
        objTable2.Style.GridLines.All = C1.C1Preview.LineDef.Default
        objTable2.SplitVertBehavior = CType(2, C1.C1Preview.SplitBehaviorEnum)
        objTable2.RepeatGridLinesHorz = True
        If doc.PageLayout.Kind = C1.C1Preview.PageLayoutKindEnum.A4 Then
            objTable2.Style.Font = New Font(prev.PreviewPane.Font.Name, 11)
        Else
            objTable2.Style.Font = New Font(prev.PreviewPane.Font.Name, 10)
        End If
        objTable2.CellStyle.Padding.All = "1mm"
        objTable2.RowsSplitBehavior = CType(1, C1.C1Preview.SplitBehaviorEnum)

        'サイズ設定
        objTable2.Rows.Count = 0
        ' Resetting to 0 and then 1 leaves exactly one header row, whatever the table held before.
        objTable2.Rows.Count = 1
        objTable2.Cols.Count = 4

        'ヘッダー内容
        objTable2.Cells(0, 0).Text = "No."
        objTable2.Cells(0, 1).Text = "工種/名称"
        objTable2.Cells(0, 2).Text = "金額"
        objTable2.Cells(0, 3).Text = "摘要"

        ' Starts at the first non-fixed row of GridHead0. The first row with an empty column 2
        ' ends the listing, while hidden rows are skipped without ending it.
        For lRow = FormHead.GridHead0.Rows.Fixed To FormHead.GridHead0.Rows.Count - 1
            If FormHead.GridHead0(lRow, 2) = "" Then Exit For
            If FormHead.GridHead0.Rows(lRow).Visible = True Then
                objTable2.Rows.Count += 1
                objTable2.Cells(objTable2.Rows.Count - 1, 0).Text = FormHead.GridHead0(lRow, 0)
                ' The name comes from the first non-empty column among 4 to 8 and is indented one
                ' full-width space per level; only column 6 filled gives two spaces. When columns
                ' 4 to 7 are all empty, column 8 is used with four spaces even if it is empty too.
                If FormHead.GridHead0(lRow, 4) <> "" Then
                    objTable2.Cells(objTable2.Rows.Count - 1, 1).Text = FormHead.GridHead0(lRow, 4)
                Else
                    If FormHead.GridHead0(lRow, 5) <> "" Then
                        objTable2.Cells(objTable2.Rows.Count - 1, 1).Text = "　" & FormHead.GridHead0(lRow, 5)
                    Else
                        If FormHead.GridHead0(lRow, 6) <> "" Then
                            objTable2.Cells(objTable2.Rows.Count - 1, 1).Text = "　　" & FormHead.GridHead0(lRow, 6)
                        Else
                            If FormHead.GridHead0(lRow, 7) <> "" Then
                                objTable2.Cells(objTable2.Rows.Count - 1, 1).Text = "　　　" & FormHead.GridHead0(lRow, 7)
                            Else
                                objTable2.Cells(objTable2.Rows.Count - 1, 1).Text = "　　　　" & FormHead.GridHead0(lRow, 8)
                            End If
                        End If
                    End If
                End If
                ' Amount and remarks are read from row lRow*2-1 of GridHead1 and GridHead2: row 1
                ' for lRow 1, row 5 for lRow 3.
                objTable2.Cells(objTable2.Rows.Count - 1, 2).Text = FormHead.GridHead1(lRow * 2 - 1, 3)
                objTable2.Cells(objTable2.Rows.Count - 1, 3).Text = FormHead.GridHead2(lRow * 2 - 1, 1)
            End If
        Next lRow


        '表幅設定
        objTable2.Cols(0).Width = w * 0.1
        ' Together with column 0 set just above, the widths are 10, 40, 20 and 30 percent of w,
        ' covering the whole printable width.
        objTable2.Cols(1).Width = w * 0.4
        objTable2.Cols(2).Width = w * 0.2
        objTable2.Cols(3).Width = w * 0.3
        ' Shades the number column and the header row.
        objTable2.Cols(0).Style.BackColor = Color.LightGray
        objTable2.Rows(0).Style.BackColor = Color.LightGray

        '罫線文字位置設定
        objTable2.Cols(0).Style.TextAlignHorz = CType(2, C1.C1Preview.AlignHorzEnum)
        objTable2.Cols(0).Style.TextAlignVert = CType(1, C1.C1Preview.AlignVertEnum)
        objTable2.Cols(1).Style.TextAlignHorz = CType(0, C1.C1Preview.AlignHorzEnum)
        objTable2.Cols(1).Style.TextAlignVert = CType(1, C1.C1Preview.AlignVertEnum)
        objTable2.Cols(2).Style.TextAlignHorz = CType(2, C1.C1Preview.AlignHorzEnum)
        objTable2.Cols(2).Style.TextAlignVert = CType(1, C1.C1Preview.AlignVertEnum)
        objTable2.Cols(3).Style.TextAlignHorz = CType(0, C1.C1Preview.AlignHorzEnum)
        objTable2.Cols(3).Style.TextAlignVert = CType(1, C1.C1Preview.AlignVertEnum)
        ' Header cells override their column's alignment, so every heading shares one horizontal
        ' alignment.
        objTable2.Cells(0, 0).Style.TextAlignHorz = CType(1, C1.C1Preview.AlignHorzEnum)
        objTable2.Cells(0, 0).Style.TextAlignVert = CType(1, C1.C1Preview.AlignVertEnum)
        objTable2.Cells(0, 1).Style.TextAlignHorz = CType(1, C1.C1Preview.AlignHorzEnum)
        objTable2.Cells(0, 1).Style.TextAlignVert = CType(1, C1.C1Preview.AlignVertEnum)
        objTable2.Cells(0, 2).Style.TextAlignHorz = CType(1, C1.C1Preview.AlignHorzEnum)
        objTable2.Cells(0, 2).Style.TextAlignVert = CType(1, C1.C1Preview.AlignVertEnum)
        objTable2.Cells(0, 3).Style.TextAlignHorz = CType(1, C1.C1Preview.AlignHorzEnum)
        objTable2.Cells(0, 3).Style.TextAlignVert = CType(1, C1.C1Preview.AlignVertEnum)

        'UPGRADE_ISSUE: マクロ'PrintTable'が示す結果を再現できません。詳細については、'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="FCC509A0-EFD6-47F9-BBAA-C9ECB735F43A"'をクリックしてください。
        doc.RenderBlock(objTable2)

        '総括表部分タイトル
        s = vbCrLf & "制限価格基準："
        doc.Style.Font = New Font("ＭＳ　ゴシック", 9.0#)
        doc.RenderInlineText(s, FontStyle.Bold)

        'テーブル生成
        'セルの初期化のためのテーブル
        Dim objTable3 As New C1.C1Preview.RenderTable()
        objTable3.Style.GridLines.All = C1.C1Preview.LineDef.Default
        objTable3.SplitVertBehavior = CType(2, C1.C1Preview.SplitBehaviorEnum)
        objTable3.RepeatGridLinesHorz = True
        If doc.PageLayout.Kind = C1.C1Preview.PageLayoutKindEnum.A4 Then
            objTable3.Style.Font = New Font(prev.PreviewPane.Font.Name, 11)
        Else
            objTable3.Style.Font = New Font(prev.PreviewPane.Font.Name, 10)
        End If
        objTable3.CellStyle.Padding.All = "1mm"
        objTable3.RowsSplitBehavior = CType(1, C1.C1Preview.SplitBehaviorEnum)

        'サイズ設定
        objTable3.Rows.Count = 0
        ' Starts with no rows and no header row; every row comes from GridExplain.
        objTable3.Cols.Count = 2

        '表内容
        For lRow = FormHead.GridExplain.Rows.Fixed To FormHead.GridExplain.Rows.Count - 1
            ' Each visible GridExplain row is copied. Unlike the breakdown loop, empty rows do not
            ' stop this one.
            If FormHead.GridExplain.Rows(lRow).Visible = True Then
                objTable3.Rows.Count += 1
                objTable3.Cells(objTable3.Rows.Count - 1, 0).Text = FormHead.GridExplain(lRow, 0)
                objTable3.Cells(objTable3.Rows.Count - 1, 1).Text = FormHead.GridExplain(lRow, 1)
            End If
        Next lRow

        '表幅設定
        objTable3.Cols(0).Width = w * 0.2
        ' Label column takes 20 percent of w and text column 80 percent.
        objTable3.Cols(1).Width = w * 0.8
        objTable3.Cols(0).Style.TextAlignHorz = CType(1, C1.C1Preview.AlignHorzEnum)
        objTable3.Cols(1).Style.TextAlignHorz = CType(0, C1.C1Preview.AlignHorzEnum)

        ' Inserts a 1mm spacer row above every row whose label reads "基準名", including the first
        ' row. Scanning from the bottom keeps the indices of rows not yet visited valid after each
        ' insert.
        For i = objTable3.Rows.Count - 1 To 0 Step -1
            If objTable3.Cells(i, 0).Text = "基準名" Then
                objTable3.Rows.Insert(i)
                objTable3.Rows(i).Height = "1mm"
            End If
        Next i

        ' Set after the spacers are inserted, so the column style also covers the spacer rows.
        objTable3.Cols(0).Style.BackColor = Color.LightGray

        'UPGRADE_ISSUE: マクロ'PrintTable'が示す結果を再現できません。詳細については、'ms-help://MS.VSCC.2003/commoner/redir/redirect.htm?keyword="FCC509A0-EFD6-47F9-BBAA-C9ECB735F43A"'をクリックしてください。
        doc.RenderBlock(objTable3)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Returns a line height for s, or 0 when s is empty or starts with a carriage return or line
    ''' feed. Normally this is the current document font's Font.GetHeight divided by 96. When that
    ''' is 0 and the document is between StartDoc and EndDoc, s and "あ" are measured on direct
    ''' graphics, and the height of "あ" is scaled by their ratio; "あ" at 16 and s at 32, with "あ"
    ''' height 0.2, gives 0.4.
    ''' </summary>
    Private Function GetTextHeightPrinter(ByVal s As String, Optional ByVal bUnderLine As Boolean = False) As Double

        On Error Resume Next
        Dim wx, wxx As Double
        Dim st, st2 As String

        st = s
        st2 = "あ"

        If st = "" Then
            GetTextHeightPrinter = 0
            Exit Function
        End If
        'ANSI範囲だと正常にサイズが取得できないらしい
        Select Case Asc(st)
            Case 13, 10

                '改行コード、単なるテキストだと文字は書かないのに位置がずれる

                GetTextHeightPrinter = 0
                Exit Function

        End Select

        'UPGRADE_ISSUE: フォント プロパティ doc.Style.Font の既定のメンバーがサポートされていません。  詳細については、'ms-help://MS.VSCC.2013/commoner/redir/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
        'UPGRADE_WARNING: オブジェクト doc.Style.Font.GetHeight() の既定のメンバーを解決できませんでした。詳細については、'ms-help://MS.VSCC.2013/commoner/redir/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
        GetTextHeightPrinter = doc.Style.Font.GetHeight / 96 'スケールによって異なる

        If GetTextHeightPrinter = 0 Then

            'UPGRADE_ISSUE: オブジェクト doc.IsStartEndDocMode の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.2013/commoner/redir/redirect.htm?keyword="6344A49F-1CEB-43B5-984C-DE6FF80E00C9"' をクリックしてください。
            If doc.IsStartEndDocMode Then

                'UPGRADE_ISSUE: オブジェクト doc.Style.Font の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.2013/commoner/redir/redirect.htm?keyword="6344A49F-1CEB-43B5-984C-DE6FF80E00C9"' をクリックしてください。
                'UPGRADE_ISSUE: テキスト レンダリング メソッド doc.RenderText は呼び出されないため、doc.Style.Font はデフォルト値に戻ります。 この動作の違いがコードの正しさに影響を及ぼす場合があります。 詳細については、'ms-help://MS.VSCC.2013/commoner/redir/redirect.htm?keyword="200D6D0A-3017-461F-8CAC-BA9F5532C15F" をクリックしてください。
                doc.RenderDirectGraphicsBegin(0, 0)
                'UPGRADE_ISSUE: オブジェクト doc.Style.Font の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.2013/commoner/redir/redirect.htm?keyword="6344A49F-1CEB-43B5-984C-DE6FF80E00C9"' をクリックしてください。
                Using g As Graphics = doc.CurrentDirectGraphics
                    wx = g.MeasureString(st, doc.Style.Font).Height
                    wxx = g.MeasureString(st2, doc.Style.Font).Height
                    g.Dispose()
                End Using
                'UPGRADE_WARNING: オブジェクト GetTextHeightPrinter の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.2013/commoner/redir/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
                GetTextHeightPrinter = GetTextHeightPrinter(st2) * wx / wxx
                ' Closes the direct-graphics block opened for the measurement.
                doc.RenderDirectGraphicsEnd()
            End If
        End If


        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function


    '----------------------------------------------
    'Documents : GetPaperSizeFromKind
    '
    'Parameters : paperKind 
    'Remarks :   Gets a PaperSize instance by paper kind.
    'Returns : PaperSize object
    '
    '----------------------------------------------
    Private Function GetPaperSizeFromKind(ByVal paperKind As System.Drawing.Printing.PaperKind) As System.Drawing.Printing.PaperSize

        ' Returns the first paper size whose Kind matches. If none matches, the loop variable
        ' keeps the last size enumerated, and it stays Nothing when the printer lists no sizes.
        Dim paperSize As System.Drawing.Printing.PaperSize = Nothing

        'UPGRADE_ISSUE: コントロール PrinterSettings の呼び出されていない既定プロパティを参照できません。ユーザー コントロールに既定プロパティの宣言が存在することを確認してください。
        For Each paperSize In prev.PreviewPane.PrinterSettings.PaperSizes


            If paperSize.Kind = paperKind Then

                Exit For

            End If

        Next paperSize

        Return paperSize

    End Function


End Class
