' Renders cover pages into a print-preview document and sends them to the printer. PrintCover
' reads the print options through LoadOption and opens the document. For one or two pages it calls
' PrintUCover, which sorts the items of frmTop.uCovers by z-order and hands each one to the line,
' text, table or picture routine for its kind. Those routines draw at inch positions, with
' X1Inch/Y1Inch as the origin and X2Inch/Y2Inch as the extent, and they measure text through
' GetTextWidthPrinter and GetTextHeightPrinter, which read the current doc.Style.Font, so each
' item sets that font before measuring. The pen widths held in the two fields are filled by
' LoadOption and must be set before InitLineDef builds any line, and most routines run under On
' Error Resume Next, so a failing statement is skipped rather than stopping the print.
Option Strict Off
Option Explicit On

Imports C1.Win.C1Preview
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports C1.C1Preview

Friend Class FormPrint
    ''' <summary>
    ''' Width of the bold pen in inches. LoadOption sets it from the outer-line option and
    ''' InitLineDef uses it for every bold line, so it stays 0 until LoadOption has run.
    ''' </summary>
    Private mBoldPenWidth As Double
    ''' <summary>
    ''' Width of the ordinary pen in inches. LoadOption sets it from the inner-line option and
    ''' InitLineDef uses it for every non-bold line.
    ''' </summary>
    Private mDefaultPenWidth As Double

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' A new PrinterSettings refers to the default printer. LoadOption later picks its paper
        ' size through GetPaperSizeFromKind, which searches this object's PaperSizes.
        prev.PreviewPane.PrinterSettings = New PrinterSettings()

    End Sub

    ''' <summary>
    ''' Applies the saved print options to the document and to the preview printer: paper kind,
    ''' orientation, margins, default font and the two pen widths. It runs at the start of
    ''' PrintCover and again before each table item, so it also resets margins, font and pen widths
    ''' partway through a page.
    ''' </summary>
    Private Sub LoadOption()

        On Error Resume Next
        'Printer object Size setting
        Select Case gtPrintStyle.ePrintSize
            ' Only A4 and B5 are handled. Any other size leaves both the document page and the
            ' printer's default page as they were.
            Case genumPrintSize.eA4
                frmPrint.doc.PageLayout.PageSettings.PaperKind = PaperKind.A4
                frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize = frmPrint.GetPaperSizeFromKind(PaperKind.A4)
            Case genumPrintSize.eB5
                frmPrint.doc.PageLayout.PageSettings.PaperKind = PaperKind.B5
                frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.PaperSize = frmPrint.GetPaperSizeFromKind(PaperKind.B5)
        End Select
        ' eTate selects portrait and eYoko landscape. As with the paper size, the document and
        ' printer settings are set together so the preview and the printed page match.
        Select Case gtPrintStyle.ePrintOrientation
            Case genumPrintOrientation.eTate
                frmPrint.doc.PageLayout.PageSettings.Landscape = False
                frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.Landscape = False
            Case genumPrintOrientation.eYoko
                frmPrint.doc.PageLayout.PageSettings.Landscape = True
                frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.Landscape = True
        End Select

        '    print margin setting
        doc.PageLayout.PageSettings.TopMargin = ThatsNullNum(dlgOption.GetOption(genumPrintOption.eMarginTop)) / doc.ConvertUnit(1, UnitTypeEnum.Mm) + GetTextHeightPrinter("あ", False)
        ' Margin options are in millimetres. Dividing by the size of one default unit in
        ' millimetres converts them, so with inches as the default a 20 mm margin becomes 20 /
        ' 25.4 ≈ 0.79. The top margin above also adds one line height of "あ", measured in whatever
        ' font doc.Style holds before the option font is set further down.
        doc.PageLayout.PageSettings.BottomMargin = ThatsNullNum(dlgOption.GetOption(genumPrintOption.eMarginBottom)) / doc.ConvertUnit(1, UnitTypeEnum.Mm)
        doc.PageLayout.PageSettings.LeftMargin = ThatsNullNum(dlgOption.GetOption(genumPrintOption.eMarginLeft)) / doc.ConvertUnit(1, UnitTypeEnum.Mm)
        doc.PageLayout.PageSettings.RightMargin = ThatsNullNum(dlgOption.GetOption(genumPrintOption.eMarginRight)) / doc.ConvertUnit(1, UnitTypeEnum.Mm)
        '    set font name and Size on print object
        doc.Style.Font = New Font(ThatsNull(dlgOption.GetOption(genumPrintOption.eFontName)), ThatsNullNumSingle(dlgOption.GetOption(genumPrintOption.eFontSize)))

        '    bold line option setting
        Select Case ThatsNullInt(dlgOption.GetOption(genumPrintOption.eLineOuter))
            Case 0
                ' Outer-line option 0 gives 12 pixels, 1 gives 8 and any other value gives 16,
                ' each converted to inches for LineDef.
                mBoldPenWidth = doc.ConvertUnit("12pix", UnitTypeEnum.Inch)
            Case 1
                mBoldPenWidth = doc.ConvertUnit("8pix", UnitTypeEnum.Inch)
            Case Else
                mBoldPenWidth = doc.ConvertUnit("16pix", UnitTypeEnum.Inch)
        End Select

        '    default line option setting
        Select Case ThatsNullInt(dlgOption.GetOption(genumPrintOption.eLineInner))
            Case 0
                ' The inner-line option maps the same way: 0 gives 3 pixels, 1 gives 2 and any
                ' other value gives 4.
                mDefaultPenWidth = doc.ConvertUnit("3pix", UnitTypeEnum.Inch)
            Case 1
                mDefaultPenWidth = doc.ConvertUnit("2pix", UnitTypeEnum.Inch)
            Case Else
                mDefaultPenWidth = doc.ConvertUnit("4pix", UnitTypeEnum.Inch)
        End Select

        ' Under On Error Resume Next a failed statement above is skipped and the rest still run.
        ' This check only clears the error so it is not left set for the caller.
        If Err.Number <> 0 Then
            Err.Clear() : Exit Sub
        End If
    End Sub

    '********************************************************************************
    '*  Procedure:      PrintCover
    '*  Description:    print the cover pages
    '********************************************************************************
    Friend Sub PrintCover(ByRef bPreview As Boolean)
        ' Builds the cover document from frmTop's items and, when bPreview is True, brings this
        ' form to the front afterwards. LoadOption must run before StartDoc so that page settings
        ' and pen widths are in place for the first page.
        On Error Resume Next

        Dim iPtnNo As Integer
        Dim iPageCnt As Integer = 0
        Dim lrMar(3) As Double
        Dim bReFrash As Boolean
        Dim iLoopCount As Integer = 0
        Dim lCurrentPage As Integer = 0

        iPtnNo = dlgStyle.Ptn2

        LoadOption()

        'remember the selected page and hide the page selector
        glReturnPage = TryCast(frmMain.cboMovePage.Items.Item(frmMain.cboMovePage.SelectedIndex), ClassComboBoxItem).ItemData
        ' The ItemData of the selected entry in frmMain.cboMovePage is saved to glReturnPage
        ' before the selector is hidden. With no selection the lookup fails and is skipped.
        frmMain.fraMovePage.Visible = False

        ' Every position the print routines pass (X1Inch, Y1Inch, line heights) is in inches, so
        ' the default unit is set to match before the document starts.
        doc.DefaultUnit = UnitTypeEnum.Inch

        Dim bXPage(0) As Integer
        Dim iXPage As Integer = 0
        Dim bYPage(0) As Integer
        Dim iYPage As Integer = 0

        'start the document
        doc.StartDoc()

        With frmTop

            '    get left top right bottom margin setting Size
            lrMar(0) = doc.PageLayout.PageSettings.LeftMargin.Value
            ' The margins are captured once here because LoadOption, run again for each table
            ' item, rewrites them from the options. Each page pass below restores these values
            ' before drawing.
            lrMar(1) = doc.PageLayout.PageSettings.TopMargin.Value
            lrMar(2) = doc.PageLayout.PageSettings.RightMargin.Value
            lrMar(3) = doc.PageLayout.PageSettings.BottomMargin.Value

            'show the first page unless a single page is printed
            If gtPrintStyle.ePrintPageType <> genumPrintPage.e1Page Then
                ' For multi-page types frmTop is switched to page 1 first. Single-page printing
                ' keeps whichever page is currently shown.
                frmTop.ShowCurrentPage(1)
            End If

            ' Each pass draws one page. e1Page stops after the first pass. e2PageOtherStyle shows
            ' page 2, starts a new document page and loops once more. Any other page type also
            ' ends after one pass, because bReFrash stays False.
            Do
                bReFrash = False
                iPageCnt = iPageCnt + 1
                lCurrentPage = iLoopCount
                doc.PageLayout.PageSettings.LeftMargin = lrMar(0)
                doc.PageLayout.PageSettings.TopMargin = lrMar(1)
                doc.PageLayout.PageSettings.RightMargin = lrMar(2)
                doc.PageLayout.PageSettings.BottomMargin = lrMar(3)

                '    print the current page
                PrintUCover()

                '    page Change
                If gtPrintStyle.ePrintPageType = genumPrintPage.e1Page Then Exit Do
                ' The iPageCnt = 1 test allows only one extra pass, so the loop draws at most two
                ' pages.
                If gtPrintStyle.ePrintPageType = genumPrintPage.e2PageOtherStyle And iPageCnt = 1 Then
                    frmTop.ShowCurrentPage(2)
                    bReFrash = True
                End If

                ' NewPage is called only when another pass follows, so no blank trailing page is
                ' added.
                If bReFrash Then doc.NewPage()
            Loop Until Not bReFrash
        End With

        '    end the document
        doc.EndDoc()

        ' bPreview is read only here.
        If bPreview Then Me.BringToFront()

        If Err.Number <> 0 Then
            Err.Clear() : Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Draws every item of frmTop.uCovers on the current page, with the lowest z-order value drawn
    ''' last. Index 0 of uCovers is never drawn. Each row of iZCnt holds an item index and its
    ''' z-order.
    ''' </summary>
    Private Sub PrintUCover()

        On Error Resume Next

        With frmTop
            Dim iZCnt(,) As Integer
            ' Runs only when uCovers has at least two elements, that is, at least one item besides
            ' index 0.
            If .uCovers.Length - 1 - 1 >= 0 Then
                ReDim iZCnt(.uCovers.Length - 1 - 1, 1)
                Dim i As Integer
                Dim j As Integer
                'collect item numbers and z-order
                For i = 1 To .uCovers.Length - 1
                    iZCnt(i - 1, 0) = i
                    If .uCovers(i).Protect Then
                        ' Protected items get -1000, so they sort ahead of ordinary z-order
                        ' values. Because printing walks the array backwards, they are drawn after
                        ' everything else.
                        iZCnt(i - 1, 1) = -1000
                    Else
                        iZCnt(i - 1, 1) = ThatsNullInt(.uCovers(i).Value(genumCovProp.eItemZOrder))
                    End If
                Next i
                'sort by z-order
                Dim iMax As Integer
                Dim [iN] As Integer
                Dim iTmp As Integer
                iMax = UBound(iZCnt)
                ' Selection sort, ascending by z-order. Whole rows are swapped so each item index
                ' stays paired with its z-order.
                For i = 0 To iMax - 1
                    [iN] = i
                    For j = i + 1 To iMax
                        If iZCnt([iN], 1) > iZCnt(j, 1) Then
                            [iN] = j
                        End If
                    Next j
                    If [iN] <> i Then
                        iTmp = iZCnt(i, 0)
                        iZCnt(i, 0) = iZCnt([iN], 0)
                        iZCnt([iN], 0) = iTmp
                        iTmp = iZCnt(i, 1)
                        iZCnt(i, 1) = iZCnt([iN], 1)
                        iZCnt([iN], 1) = iTmp
                    End If
                Next i
                'print the items in z-order
                Dim k As Integer
                ' Walking from the end prints the highest z-order first. Example: items 1, 2 and 3
                ' with z-order 3, protected and 1 sort to (2,-1000), (3,1), (1,3) and print as
                ' item 1, then item 3, then item 2.
                For k = UBound(iZCnt) To 0 Step -1
                    i = iZCnt(k, 0)
                    Select Case ClassifyKind(.uCovers(i).Kind)
                        Case genumCoverItemKind.eLine
                            PrintUCoverLine(.uCovers(i))
                        Case genumCoverItemKind.eTextDB
                            PrintUCoverText(.uCovers(i))
                        Case genumCoverItemKind.eGridT
                            ' LoadOption is re-run before each table, so margins, the option font
                            ' and the pen widths start from the saved options rather than from
                            ' what the previous text item left in doc.Style.
                            LoadOption()
                            PrintUCoverTable(.uCovers(i))
                        Case genumCoverItemKind.ePicture
                            PrintUCoverPicture(.uCovers(i))
                        Case genumCoverItemKind.eText
                            ' Plain text items copy Data into PrintText first. eTextDB items print
                            ' the PrintText they already carry.
                            .uCovers(i).PrintText = .uCovers(i).Data
                            PrintUCoverText(.uCovers(i))
                    End Select
                Next k
            End If
        End With

        If Err.Number <> 0 Then
            Err.Clear() : Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Fits the form to frmMain's MDI client area and points help at EditCover.chm under the
    ''' application path, opening the preview topic by its numeric id.
    ''' </summary>
    Private Sub frmPrint_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

        'set our object Size 
        Me.SetBounds(0, 0, frmMain.GetMdiClientWidth, frmMain.GetMdiClientHeight)

        'set help file name
        hlp.HelpNamespace = gsAppPath & "Help\" & "EditCover.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.ePreview).ToString)

        If Err.Number <> 0 Then
            Err.Clear() : Exit Sub
        End If
    End Sub

    '********************************************************************************
    '*  Procedure:      PrintPreview
    '*  Description:    print the document for a page range
    '********************************************************************************
    Friend Sub PrintPreview(Optional ByVal lStartPage As Integer = -1, Optional ByVal lEndPage As Integer = 0)

        Dim i As Integer
        Dim lPages() As Integer

        On Error Resume Next

        ' Prints only in ePreview work mode; in any other mode nothing happens. The default start
        ' of -1, or an end before the start, prints every page.
        If geWorkMode = genumWorkMode.ePreview Then

            If lStartPage = -1 OrElse (lEndPage - lStartPage) < 0 Then
                prev.PreviewPane.Print()

            Else
                '    assign page number range
                ReDim lPages(lEndPage - lStartPage)
                ' Builds the page numbers from start to end inclusive, so start 3 and end 5 give
                ' {3, 4, 5}. Passing only a start of 2 leaves the end at 0, which is below the
                ' start, so the whole document prints.
                For i = 0 To lEndPage - lStartPage
                    lPages(i) = i + lStartPage
                Next i
                ' The page list is sent to the printer named in the pane's page settings.
                prev.PreviewPane.Print(prev.PreviewPane.PageSettings.PrinterSettings.PrinterName, lPages)
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear() : Exit Sub
        End If

    End Sub

    '********************************************************************************
    '*  Procedure:      PrintUCoverPicture
    '*  Description:    print a picture item
    '********************************************************************************
    Private Sub PrintUCoverPicture(ByVal uCoverTarget As UserCover)

        On Error Resume Next

        ' Items with SData5 = 2 are never printed. Pictures have no document-type check.
        If uCoverTarget.SData5 = 2 Then
            Exit Sub
        End If

        With doc
            ' The image is loaded into a temporary PictureBox, which the Using block disposes once
            ' the image has been rendered.
            Using pctBox As New PictureBox()

                uCoverTarget.GetImage(pctBox)

                ' X1Inch/Y1Inch give the top-left corner and X2Inch/Y2Inch the width and height.
                ' If no image was loaded, nothing is drawn.
                If Not (pctBox.Image Is Nothing) Then
                    Dim wX As Unit = uCoverTarget.X1Inch
                    Dim wY As Unit = uCoverTarget.Y1Inch
                    Dim wCX As Unit = uCoverTarget.X2Inch
                    Dim wCY As Unit = uCoverTarget.Y2Inch
                    ' The image is anchored at the top-left of that box.
                    Dim imgA As New C1.C1Preview.ImageAlign(ImageAlignHorzEnum.Left, ImageAlignVertEnum.Top, True, True, False, False, False)
                    .RenderDirectImage(wX, wY, pctBox.Image, wCX, wCY, imgA)
                End If
            End Using
        End With

        If Err.Number <> 0 Then
            Err.Clear() : Exit Sub
        End If

    End Sub

    '********************************************************************************
    '*  Procedure:      PrintUCoverText
    '*  Description:    print a text item line by line
    '********************************************************************************
    Private Sub PrintUCoverText(ByVal uCoverTarget As UserCover)

        Dim sText As String
        Dim aText As String()
        Dim i As Integer
        Dim j As Integer
        Dim wY As Double
        Dim wH As Double
        Dim textStyle As C1.C1Preview.Style
        On Error Resume Next

        ' Prints PrintText, not Data, so callers must fill PrintText first. An empty text prints
        ' nothing.
        sText = uCoverTarget.PrintText

        If Len(sText) = 0 Then
            Exit Sub
        End If

        ' SData5 = 2 always skips the item. Values 11 to 16 skip it when its Kind is eText and
        ' gclsCover.CoverSyorui differs from the paired type; an eTextDB item with these values
        ' still prints.
        Select Case uCoverTarget.SData5
            Case 2 : Exit Sub
            Case 11 : If uCoverTarget.Kind = genumCoverItemKind.eText And gclsCover.CoverSyorui <> genumCoverSyoruiType.eAll Then Exit Sub
            Case 12 : If uCoverTarget.Kind = genumCoverItemKind.eText And gclsCover.CoverSyorui <> genumCoverSyoruiType.eSeikyu Then Exit Sub
            Case 13 : If uCoverTarget.Kind = genumCoverItemKind.eText And gclsCover.CoverSyorui <> genumCoverSyoruiType.eTyumon Then Exit Sub
            Case 14 : If uCoverTarget.Kind = genumCoverItemKind.eText And gclsCover.CoverSyorui <> genumCoverSyoruiType.eJikou Then Exit Sub
            Case 15 : If uCoverTarget.Kind = genumCoverItemKind.eText And gclsCover.CoverSyorui <> genumCoverSyoruiType.eItaku Then Exit Sub
            Case 16 : If uCoverTarget.Kind = genumCoverItemKind.eText And gclsCover.CoverSyorui <> genumCoverSyoruiType.eUke Then Exit Sub
        End Select

        With doc
            ' The item's font is set on doc.Style before any measuring, because
            ' GetTextHeightPrinter and GetTextWidthPrinter read doc.Style.Font.
            SetDocStyleFont(ThatsNull(uCoverTarget.Value(genumCovProp.eFont)), ThatsNullNumSingle(uCoverTarget.Value(genumCovProp.eFontSize)), uCoverTarget.FontBold, uCoverTarget.FontItalic)
            textStyle = doc.Style
            textStyle.TextColor = ColorTranslator.FromOle(ThatsNullInt(uCoverTarget.Value(genumCovProp.eForeColor)))
            Select Case uCoverTarget.Align
                Case 0, 1, 2
                    ' Left, right and centred text with MulitiLine set gets explicit CRLF breaks
                    ' from CheckWordWrap. Distributed text (Align 3) is not wrapped here.
                    If uCoverTarget.MulitiLine Then
                        sText = CheckWordWrap(sText, uCoverTarget.X2Inch, uCoverTarget.Y2Inch)
                    End If
            End Select
            textStyle.WordWrap = uCoverTarget.MulitiLine(sText)

            ' Each CRLF-separated piece is drawn as its own line.
            aText = Split(sText, vbCrLf)

            wY = uCoverTarget.Y1Inch
            Dim wY2 As Unit
            ' Y2Inch = 0 means no height was given, so one line height of "あ" is used as the box
            ' height.
            If uCoverTarget.Y2Inch = 0 Then
                wY2 = GetTextHeightPrinter("あ", False)
            Else
                wY2 = uCoverTarget.Y2Inch
            End If
            ' The per-line render height wH is the smaller of the box height and one line height;
            ' with Y2Inch 0.1 and a 0.17 line, wH is 0.1. Only a box height of zero or less takes
            ' the last branch, which also adds the underline allowance.
            If wY2.Value > 0 Then
                If CDbl(wY2) < GetTextHeightPrinter("あ", False) Then
                    wH = wY2.Value
                Else
                    wH = GetTextHeightPrinter("あ", False)
                End If
            Else
                wH = GetTextHeightPrinter("あ", ThatsNullInt(uCoverTarget.Value(genumCovProp.eUnderLine)) > 0)
            End If
            Select Case uCoverTarget.Align
                Case 0 'left
                    textStyle.TextAlignHorz = AlignHorzEnum.Left
                    For i = 0 To UBound(aText)

                        ' A blank line becomes one space, so it still renders and its underline is
                        ' measured as the width of a space.
                        If Len(aText(i)) = 0 Then aText(i) = " "
                        ' The render width is X2Inch plus 0.1, which extends the box 0.1 to the
                        ' right.
                        doc.RenderDirectText(uCoverTarget.X1Inch, wY, aText(i), uCoverTarget.X2Inch + 0.1, wH, textStyle)
                        ' The cursor moves down one line height per line. PrintUnderLine moves it
                        ' further through its ByRef lTop, and 20 twips (20/1440 inch) are added
                        ' after the underlines.
                        wY = wY + GetTextHeightPrinter("あ", False)
                        If ThatsNullInt(uCoverTarget.Value(genumCovProp.eUnderLine)) > 0 Then
                            PrintUnderLine(uCoverTarget, wY, GetTextWidthPrinter(aText(i), 1.01))
                            wY = wY + (20 / doc.ConvertUnit(1, UnitTypeEnum.Twip))
                        End If
                        If uCoverTarget.Y2Inch > 0 Then
                            If wY > uCoverTarget.Y1Inch + wY2.Value Then
                                Exit For
                            End If
                        End If
                    Next
                Case 1 'right
                    textStyle.TextAlignHorz = AlignHorzEnum.Right
                    For i = 0 To UBound(aText)
                        If Len(aText(i)) = 0 Then aText(i) = " "
                        ' Starting 0.1 to the left with 0.1 extra width keeps the right edge at
                        ' X1Inch + X2Inch.
                        doc.RenderDirectText(uCoverTarget.X1Inch - 0.1, wY, aText(i), uCoverTarget.X2Inch + 0.1, wH, textStyle)
                        wY = wY + GetTextHeightPrinter("あ", False)
                        If ThatsNullInt(uCoverTarget.Value(genumCovProp.eUnderLine)) > 0 Then
                            PrintUnderLine(uCoverTarget, wY, GetTextWidthPrinter(aText(i), 1.01))
                            wY = wY + (20 / doc.ConvertUnit(1, UnitTypeEnum.Twip))
                        End If
                        If uCoverTarget.Y2Inch > 0 Then
                            If wY > uCoverTarget.Y1Inch + wY2.Value Then
                                Exit For
                            End If
                        End If

                    Next
                Case 2 'center
                    textStyle.TextAlignHorz = AlignHorzEnum.Center
                    For i = 0 To UBound(aText)
                        If Len(aText(i)) = 0 Then aText(i) = " "
                        ' Widening the box by 0.1 on both sides leaves its centre unchanged.
                        doc.RenderDirectText(uCoverTarget.X1Inch - 0.1, wY, aText(i), uCoverTarget.X2Inch + 0.2, wH, textStyle)
                        wY = wY + GetTextHeightPrinter("あ", False)
                        If ThatsNullInt(uCoverTarget.Value(genumCovProp.eUnderLine)) > 0 Then
                            PrintUnderLine(uCoverTarget, wY, GetTextWidthPrinter(aText(i), 1.01))
                            wY = wY + (20 / doc.ConvertUnit(1, UnitTypeEnum.Twip))
                        End If
                        If uCoverTarget.Y2Inch > 0 Then
                            If wY > uCoverTarget.Y1Inch + wY2.Value Then
                                Exit For
                            End If
                        End If

                    Next
                Case 3 'distributed
                    textStyle.TextAlignHorz = AlignHorzEnum.Left
                    For i = 0 To UBound(aText)

                        If Len(aText(i)) = 0 Then aText(i) = " "
                        ' Distributed text starts its first character at X1Inch and spreads the
                        ' rest so the last ends near X1Inch + X2Inch. The gap between characters
                        ' is the spare width divided by the number of gaps.
                        If Len(aText(i)) > 1 Then
                            Dim d As Double
                            d = (uCoverTarget.X2Inch - GetTextWidthPrinter(aText(i), 1)) / (Len(aText(i)) - 1)
                            For j = 0 To Len(aText(i)) - 1
                                doc.RenderDirectText(uCoverTarget.X1Inch + d * j + GetTextWidthPrinter(aText(i).Substring(0, j), 1), wY, aText(i).Substring(j, 1), uCoverTarget.X2Inch, wY2, textStyle)
                            Next
                        Else
                            ' A single character cannot be spread, so it is drawn at the left.
                            doc.RenderDirectText(uCoverTarget.X1Inch, wY, aText(i), uCoverTarget.X2Inch, wH, textStyle)
                        End If
                        wY = wY + GetTextHeightPrinter("あ", False)
                        If ThatsNullInt(uCoverTarget.Value(genumCovProp.eUnderLine)) > 0 Then
                            PrintUnderLine(uCoverTarget, wY, GetTextWidthPrinter(aText(i), 1.01))
                            wY = wY + (20 / doc.ConvertUnit(1, UnitTypeEnum.Twip))
                        End If
                        If uCoverTarget.Y2Inch > 0 Then
                            If wY > uCoverTarget.Y1Inch + wY2.Value Then
                                Exit For
                            End If
                        End If
                    Next
            End Select
        End With

        If Err.Number <> 0 Then
            Err.Clear() : Exit Sub
        End If
    End Sub

    '********************************************************************************
    '*  Procedure:      PrintUnderLine
    '*  Description:    print the underlines of a text line
    '********************************************************************************
    Private Sub PrintUnderLine(ByVal uCoverTarget As UserCover,
                              ByRef lTop As Double,
                              ByVal lWidth As Double)
        ' Draws eUnderLine parallel rules below a text line, each one a tenth of a line height
        ' below the previous. The lowest position is returned through lTop, which the caller uses
        ' as its cursor. lWidth is the text width, and Align decides where the rule sits.
        With doc
            Dim i As Integer
            Dim ItemHeight As Double

            ItemHeight = GetTextHeightPrinter("あ")

            If ThatsNullInt(uCoverTarget.Value(genumCovProp.eUnderLine)) > 0 Then
                ' The line-style value is cast straight to DashStyle. InitLineDef falls back to
                ' Solid for values it does not list.
                Dim lLineStyle As DashStyle = CType(uCoverTarget.Value(genumCovProp.eLineStyle), DashStyle)
                Dim underLine As LineDef = InitLineDef(lLineStyle,
                                                       ThatsNullInt(uCoverTarget.Value(genumCovProp.eForeColor)),
                                                       uCoverTarget.FontBold)

                ' Example: eUnderLine 2 with a 0.17 line height draws rules at lTop + 0.017 and
                ' lTop + 0.034.
                For i = 1 To ThatsNullInt(uCoverTarget.Value(genumCovProp.eUnderLine))
                    lTop = lTop + (ItemHeight / 10)
                    Select Case uCoverTarget.Align
                        Case 0 'left
                            .RenderDirectLine(uCoverTarget.X1Inch,
                                              lTop,
                                              uCoverTarget.X1Inch + lWidth,
                                              lTop,
                                              underLine)
                        Case 1 'right
                            ' Right-aligned rules end at the box's right edge, X1Inch + X2Inch,
                            ' and extend lWidth to the left.
                            .RenderDirectLine(uCoverTarget.X1Inch + uCoverTarget.X2Inch - lWidth,
                                              lTop,
                                              uCoverTarget.X1Inch + uCoverTarget.X2Inch,
                                              lTop,
                                              underLine)
                        Case 2 'center
                            ' Centred rules start half the spare width in: X2Inch 2.0 and lWidth
                            ' 0.8 give a rule from X1Inch + 0.6 to X1Inch + 1.4.
                            .RenderDirectLine(uCoverTarget.X1Inch + ((uCoverTarget.X2Inch - lWidth) / 2),
                                              lTop,
                                              uCoverTarget.X1Inch + lWidth + ((uCoverTarget.X2Inch - lWidth) / 2),
                                              lTop,
                                              underLine)
                        Case 3 'distributed
                            If lWidth > 0 Then
                                ' For distributed text the rule spans the full box width whenever
                                ' the text has any width.
                                .RenderDirectLine(uCoverTarget.X1Inch,
                                                  lTop,
                                                  uCoverTarget.X1Inch + uCoverTarget.X2Inch,
                                                  lTop,
                                                  underLine)
                            Else
                                .RenderDirectLine(0, lTop, 0, lTop, underLine)
                            End If
                    End Select
                Next
            End If
        End With
    End Sub

    '********************************************************************************
    '*  Procedure:      PrintUCoverLine
    '*  Description:    print a line or rectangle item
    '********************************************************************************
    Private Sub PrintUCoverLine(ByVal uCoverTarget As UserCover)

        ' Draws a line or rectangle item, with X2Inch and Y2Inch as its width and height. FontBold
        ' selects the bold pen.
        On Error Resume Next

        With doc
            ' SData5 = 2 is never printed. The document-type check applies only when Kind is
            ' eLine. Any other kind with values 11 to 16 always prints.
            Select Case uCoverTarget.SData5
                Case 2 : Exit Sub
                Case 11 : If uCoverTarget.Kind = genumCoverItemKind.eLine And gclsCover.CoverSyorui <> genumCoverSyoruiType.eAll Then Exit Sub
                Case 12 : If uCoverTarget.Kind = genumCoverItemKind.eLine And gclsCover.CoverSyorui <> genumCoverSyoruiType.eSeikyu Then Exit Sub
                Case 13 : If uCoverTarget.Kind = genumCoverItemKind.eLine And gclsCover.CoverSyorui <> genumCoverSyoruiType.eTyumon Then Exit Sub
                Case 14 : If uCoverTarget.Kind = genumCoverItemKind.eLine And gclsCover.CoverSyorui <> genumCoverSyoruiType.eJikou Then Exit Sub
                Case 15 : If uCoverTarget.Kind = genumCoverItemKind.eLine And gclsCover.CoverSyorui <> genumCoverSyoruiType.eItaku Then Exit Sub
                Case 16 : If uCoverTarget.Kind = genumCoverItemKind.eLine And gclsCover.CoverSyorui <> genumCoverSyoruiType.eUke Then Exit Sub
            End Select
            Dim lLineStyle As DashStyle = CType(uCoverTarget.Value(genumCovProp.eLineStyle), DashStyle)
            Dim line As LineDef = InitLineDef(lLineStyle,
                                              ThatsNullInt(uCoverTarget.Value(genumCovProp.eForeColor)),
                                              uCoverTarget.FontBold)

            ' eBox draws a rectangle outline. Any other Flg draws a single line across the same
            ' box.
            If uCoverTarget.Flg = genumCoverItemLineFlg.eBox Then 'rectangle

                .RenderDirectRectangle(uCoverTarget.X1Inch,
                                       uCoverTarget.Y1Inch,
                                       uCoverTarget.X2Inch,
                                       uCoverTarget.Y2Inch,
                                       line)
            Else
                ' Align 0 runs from top-left to bottom-right; any other Align runs from
                ' bottom-left to top-right. A zero Y2Inch gives a horizontal line either way.
                If uCoverTarget.Align = 0 Then 'left
                    .RenderDirectLine(uCoverTarget.X1Inch,
                                      uCoverTarget.Y1Inch,
                                      uCoverTarget.X1Inch + uCoverTarget.X2Inch,
                                      uCoverTarget.Y1Inch + uCoverTarget.Y2Inch,
                                      line)
                Else
                    .RenderDirectLine(uCoverTarget.X1Inch,
                                      uCoverTarget.Y1Inch + uCoverTarget.Y2Inch,
                                      uCoverTarget.X1Inch + uCoverTarget.X2Inch,
                                      uCoverTarget.Y1Inch,
                                      line)
                End If
            End If
        End With

        If Err.Number <> 0 Then
            Err.Clear() : Exit Sub
        End If
    End Sub


    '********************************************************************************
    '*  Procedure:      PrintUCoverTable
    '*  Description:    print a table item
    '********************************************************************************
    Private Sub PrintUCoverTable(ByVal uCoverTarget As UserCover)

        ' Draws a ruled table from the item's top-left corner to the page's right and bottom
        ' margins. It has one bold header row and seven columns, whose widths and titles come from
        ' SetTableCol.
        On Error Resume Next

        Dim i As Integer
        Dim x As Double
        Dim y As Double
        Dim aColWidth(6) As Double
        Dim aColText(6) As String
        Dim wWidth As Double
        Dim wHeight As Double
        Dim X2 As Double
        Dim TableHeight As Double
        Dim lTableWidth As Double
        Dim lTableHeight As Double
        Dim tableStyle As C1.C1Preview.Style

        With doc
            ' Font name and size come from the print options, not from the item. Only bold and
            ' italic follow the item.
            SetDocStyleFont(ThatsNull(dlgOption.GetOption(genumPrintOption.eFontName)), ThatsNullNumSingle(dlgOption.GetOption(genumPrintOption.eFontSize)), uCoverTarget.FontBold, uCoverTarget.FontItalic)
            tableStyle = doc.Style
            tableStyle.TextColor = ColorTranslator.FromOle(ThatsNullInt(uCoverTarget.Value(genumCovProp.eForeColor)))

            Dim lLineStyle As DashStyle = CType(uCoverTarget.Value(genumCovProp.eLineStyle), DashStyle)
            Dim line As LineDef
            ' Each row is 2.5 line heights of the current font.
            Dim rowHeight As Double = GetTextHeightPrinter("あ") * 2.5
            '------------------------------------------
            'table area
            '------------------------------------------
            X2 = .PageLayout.PageSettings.Width.ConvertUnit(UnitTypeEnum.Inch) - .PageLayout.PageSettings.RightMargin.Value
            ' X2 is the page's right margin edge in inches, so the table width runs to that edge
            ' and X2Inch does not set it.
            lTableWidth = X2 - uCoverTarget.X1Inch
            lTableHeight = .PageLayout.PageSettings.Height.ConvertUnit(UnitTypeEnum.Inch) - .PageLayout.PageSettings.BottomMargin.Value - uCoverTarget.Y1Inch
            ' The height is rounded down to whole rows. Example: page height 11.69, bottom margin
            ' 0.5 and Y1Inch 1.0 leave 10.19; with 0.4-inch rows, Int(25.475) = 25 rows, or 10.0
            ' inches.
            lTableHeight = Int(lTableHeight / rowHeight) * rowHeight
            TableHeight = uCoverTarget.Y1Inch + lTableHeight

            '    set column widths and titles
            uCoverTarget.SetTableCol(aColWidth, aColText, uCoverTarget.X2Inch)

            '    outer frame and header line
            line = InitLineDef(lLineStyle,
                               ThatsNullInt(uCoverTarget.Value(genumCovProp.eForeColor)),
                               True)

            ' Frame and header rule use the bold pen. The rectangle takes a width and height,
            ' while the line takes end coordinates.
            .RenderDirectRectangle(uCoverTarget.X1Inch,
                                   uCoverTarget.Y1Inch,
                                   lTableWidth,
                                   lTableHeight,
                                   line)
            .RenderDirectLine(uCoverTarget.X1Inch,
                              uCoverTarget.Y1Inch + rowHeight,
                              X2,
                              uCoverTarget.Y1Inch + rowHeight,
                              line)

            '    row lines
            line = InitLineDef(lLineStyle,
                               ThatsNullInt(uCoverTarget.Value(genumCovProp.eForeColor)),
                               False)
            ' Row rules start at the second row boundary, because the first boundary is the header
            ' rule drawn above.
            y = uCoverTarget.Y1Inch + (rowHeight * 2)
            ' The last rule is drawn one row above the bottom, where the frame already is. The
            ' quarter-row tolerance keeps floating-point drift from the repeated additions from
            ' dropping that last rule.
            Do While y <= (TableHeight - rowHeight + (rowHeight / 4))
                .RenderDirectLine(uCoverTarget.X1Inch,
                                  y,
                                  X2,
                                  y,
                                  line)
                y = y + rowHeight
            Loop

            '    column lines
            x = uCoverTarget.X1Inch
            ' Only the first six column edges are ruled, so the right edge of the last column gets
            ' no rule of its own.
            For i = 0 To UBound(aColWidth) - 1
                x = x + aColWidth(i)
                .RenderDirectLine(x,
                                  uCoverTarget.Y1Inch,
                                  x,
                                  TableHeight,
                                  line)
            Next i

            '    header text
            x = uCoverTarget.X1Inch

            tableStyle.TextAlignHorz = AlignHorzEnum.Center
            ' Each title is centred horizontally in its column, and vertically in the header row
            ' by offsetting half the spare row height.
            For i = 0 To UBound(aColWidth)
                wWidth = GetTextWidthPrinter(aColText(i))
                wHeight = GetTextHeightPrinter(aColText(i))
                y = uCoverTarget.Y1Inch + (rowHeight - wHeight) / 2
                .RenderDirectText(x,
                                  y,
                                  aColText(i),
                                  aColWidth(i),
                                  wHeight,
                                  tableStyle)
                x = x + aColWidth(i)
            Next i
        End With
        If Err.Number <> 0 Then
            Err.Clear() : Exit Sub
        End If
    End Sub

    '********************************************************************************
    '*  Procedure:      CheckWordWrap
    '*  Description:    insert line breaks so that the text fits the area width
    '********************************************************************************
    Private Function CheckWordWrap(ByVal sText As String, ByVal wAreaWidth As Double, ByVal wAreaHeight As Double) As String

        ' Returns sText with CRLF inserted wherever the next character would push the line past
        ' wAreaWidth, measured with no padding (factor 1). An existing CR ends a line and LF is
        ' dropped, so a CRLF becomes one break and a bare LF is removed.
        On Error Resume Next
        Dim i As Integer
        Dim wChar As String
        Dim wChkHeightAll As Double = 0
        Dim sStackLine As String = ""
        Dim sOneLine As String = ""
        Dim length As Integer = Len(sText)

        For i = 1 To length
            wChar = Mid(sText, i, 1)
            Dim wChkHeight As Double = GetTextHeightPrinter(wChar)

            If (wChar = vbCr) Then
                sStackLine = sStackLine + sOneLine + vbCrLf
                sOneLine = ""
            ElseIf (wChar = vbLf) Then

            Else

                ' Example: with a 1.0 area and characters 0.3 wide, "abcd" becomes "abc" + CRLF +
                ' "d", because "abcd" would measure 1.2. A first character wider than the area
                ' produces an empty line before it.
                If (GetTextWidthPrinter(sOneLine + wChar, 1) <= wAreaWidth) Then
                    sOneLine = sOneLine + wChar
                Else
                    ' Only width-forced breaks add to the accumulated height; explicit CR breaks
                    ' do not.
                    wChkHeightAll = wChkHeightAll + wChkHeight
                    sStackLine = sStackLine + sOneLine + vbCrLf
                    sOneLine = wChar
                End If
            End If
            ' Once the forced breaks exceed a positive wAreaHeight, the loop stops and the
            ' remaining characters are dropped. A height of 0 or less means no limit. The partial
            ' line already gathered is still returned.
            If (wChkHeightAll > wAreaHeight) Then
                If wAreaHeight <= 0 Then
                Else
                    Exit For
                End If
            End If
        Next

        CheckWordWrap = sStackLine + sOneLine

        If Err.Number <> 0 Then
            Err.Clear() : Exit Function
        End If
    End Function

    ''' <summary>
    ''' Text width with no padding factor.
    ''' </summary>
    Private Function GetTextWidthPrinterTight(ByVal s As String) As Double
        Return GetTextWidthPrinter(s, 1)
    End Function

    ''' <summary>
    ''' Text width padded by 2 percent.
    ''' </summary>
    Private Function GetTextWidthPrinter(ByVal s As String) As Double
        Return GetTextWidthPrinter(s, 1.02)
    End Function

    ' The width of s in doc.Style.Font, in inches, times wFactor (the counterpart of GetTextHeightPrinter).
    Private Function GetTextWidthPrinter(ByVal s As String, ByVal wFactor As Double) As Double
        If s = "" Then Return 0
        ' Measuring on a 1x1 bitmap's Graphics gives pixels at that bitmap's resolution, and
        ' dividing by DpiX turns the result into inches.
        Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp), fmt As New StringFormat(StringFormat.GenericTypographic)
            ' The typographic format drops GDI+'s default padding, and the flag makes trailing
            ' spaces count. This matters for the single-space lines that PrintUCoverText measures.
            fmt.FormatFlags = fmt.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
            Return g.MeasureString(s, doc.Style.Font, PointF.Empty, fmt).Width / g.DpiX * wFactor
        End Using
    End Function

    ''' <summary>
    ''' Returns the height of s in inches for doc.Style.Font. An empty string, or one that starts
    ''' with CR or LF, gives 0. Otherwise it is one font line per line in s, plus 20 twips per line
    ''' when bUnderLine is set.
    ''' </summary>
    Private Function GetTextHeightPrinter(ByVal s As String, Optional bUnderLine As Boolean = False) As Double

        On Error Resume Next

        If s = "" Then
            GetTextHeightPrinter = 0
        Else
            Select Case Asc(s)
                Case 10, 13
                    GetTextHeightPrinter = 0
                Case Else
                    ' Line spacing from the font divided by the vertical resolution from
                    ' GetDPIVertical.
                    GetTextHeightPrinter = doc.Style.Font.GetHeight() / GetDPIVertical()
                    ' If that gives 0 and a document is open, s and "あ" are both measured on the
                    ' document's direct graphics, and the reference height is scaled by their
                    ' ratio.
                    If GetTextHeightPrinter = 0 Then
                        If doc.IsStartEndDocMode Then
                            doc.RenderDirectGraphicsBegin(0, 0)
                            Dim wTmp1, wTmp2 As Double
                            Using g As Graphics = doc.CurrentDirectGraphics
                                wTmp1 = g.MeasureString(s, doc.Style.Font).Height
                                wTmp2 = g.MeasureString("あ", doc.Style.Font).Height
                            End Using
                            GetTextHeightPrinter = (GetTextHeightPrinter("あ") * wTmp1) / wTmp2
                            doc.RenderDirectGraphicsEnd()
                        End If
                    End If
                    If s.IndexOf(vbCr) > -1 Then
                        ' Lines are counted as the number of CR characters plus one. "ab" CR LF
                        ' "cd" counts as two lines, which doubles the height.
                        Dim iLineCnt As Integer = s.Length - s.Replace(vbCr, "").Length + 1
                        GetTextHeightPrinter *= iLineCnt
                    End If

                    If bUnderLine Then
                        If s.IndexOf(vbCr) = -1 Then
                            ' 20 / ConvertUnit(1, Twip) is 20 twips in the default unit. With
                            ' inches that is 20/1440 ≈ 0.014 per line.
                            GetTextHeightPrinter += 20 / doc.ConvertUnit(1, UnitTypeEnum.Twip)
                        Else
                            Dim iLineCnt As Integer = s.Length - s.Replace(vbCr, "").Length + 1
                            GetTextHeightPrinter += (20 / doc.ConvertUnit(1, UnitTypeEnum.Twip) * iLineCnt)
                        End If
                    End If
            End Select
        End If

        If Err.Number <> 0 Then
            Err.Clear() : Exit Function
        End If
    End Function

    '***********************************************************************************
    '* name : GetPaperSizeFromKind
    '* function : find the paper size of the printer settings
    '* input : paperKind — PaperKind of the paper
    '* return : PaperSize of the printer settings
    '***********************************************************************************
    Friend Function GetPaperSizeFromKind(
        ByVal paperKind As PaperKind) As PaperSize

        ' Returns the printer's PaperSize whose Kind matches. With no match, the loop variable
        ' keeps the last size enumerated; it is Nothing only when the printer lists no sizes.
        Dim paperSize As PaperSize = Nothing

        On Error Resume Next

        For Each paperSize In prev.PreviewPane.PrinterSettings.PaperSizes
            If paperSize.Kind = paperKind Then
                Exit For
            End If
        Next

        Return paperSize
    End Function

    Private Sub SetDocStyleFont(Optional ByVal sFontName As String = "",
                                Optional ByVal wFontSize As Single = 0,
                                Optional ByVal bBold As Boolean = False,
                                Optional ByVal bItalic As Boolean = False,
                                Optional ByVal bUnderline As Boolean = False,
                                Optional ByVal bStrikeout As Boolean = False)

        On Error Resume Next

        ' Replaces doc.Style.Font, which every measuring routine reads. An empty name or a zero
        ' size keeps the current font's value, and the unit is always taken from the current font.
        If sFontName = "" Then
            sFontName = doc.Style.Font.Name
        End If
        If wFontSize = 0 Then
            wFontSize = doc.Style.Font.Size
        End If

        ' Each flag adds one FontStyle bit, so bold and italic together give Bold Or Italic.
        Dim fs As FontStyle = FontStyle.Regular

        If bBold Then fs = fs Or FontStyle.Bold
        If bItalic Then fs = fs Or FontStyle.Italic
        If bUnderline Then fs = fs Or FontStyle.Underline
        If bStrikeout Then fs = fs Or FontStyle.Strikeout

        'Japanese fonts use the Shift-JIS character set
        Select Case sFontName
            ' Names must match exactly; any other spelling falls to the Else branch.
            Case "ＭＳ 明朝", "ＭＳ ゴシック"
                doc.Style.Font = New Font(sFontName, wFontSize, fs, doc.Style.Font.Unit, CByte(128))
            Case Else
                doc.Style.Font = New Font(sFontName, wFontSize, fs, doc.Style.Font.Unit, CByte(1))
        End Select

        If Err.Number > 0 Then
            Err.Clear() : Exit Sub
        End If
    End Sub

    Private Function InitLineDef(
                         ByVal lineDashStyle As Drawing.Drawing2D.DashStyle,
                         ByVal lineOleColor As Integer,
                         ByVal lineBold As Boolean) As LineDef

        On Error Resume Next

        Dim penWidth As Double
        Dim line As LineDef
        Dim lineStyle As DashStyle

        ' The dash style passes through when it is one of the six listed values. Anything else,
        ' such as a number cast from item data that matches no DashStyle member, becomes Solid.
        Select Case lineDashStyle
            Case DashStyle.Solid
                lineStyle = DashStyle.Solid
            Case DashStyle.Dash
                lineStyle = DashStyle.Dash
            Case DashStyle.Dot
                lineStyle = DashStyle.Dot
            Case DashStyle.DashDot
                lineStyle = DashStyle.DashDot
            Case DashStyle.DashDotDot
                lineStyle = DashStyle.DashDotDot
            Case DashStyle.Custom
                lineStyle = DashStyle.Custom
            Case Else
                lineStyle = DashStyle.Solid
        End Select

        ' The colour is an OLE value in BGR order, so 255 gives red.
        Dim lineColor As Color = System.Drawing.ColorTranslator.FromOle(lineOleColor)

        ' The width comes from the fields LoadOption fills. Before LoadOption runs, both are 0.
        If lineBold Then
            penWidth = mBoldPenWidth
        Else
            penWidth = mDefaultPenWidth
        End If

        line = New LineDef(penWidth, lineColor, lineStyle)

        If Err.Number > 0 Then
            Err.Clear() : Exit Function
        End If

        Return line
    End Function

End Class
