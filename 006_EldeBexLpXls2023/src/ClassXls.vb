' Converts Excel workbooks, or a CSV file, into rows of the work database's PdfStreamHead and
' PdfStreamTj tables, behind a COM ProgId. XlsToMdb and CsvToMdb follow the same sequence. They
' store the caller's settings in module-level globals, take a seven-character format id from a
' dialog or from the start of sDefPath, and empty both tables. They then pick a late-bound
' converter by that id, let it state which books and sheets it needs, pass it each opened sheet,
' and finally adjust the header rows. While a conversion runs, gclsXls points at this instance and
' is cleared afterwards.
Imports C1.C1Excel

<System.Runtime.InteropServices.ProgId("clsXls_NET.clsXls")>
Public Class ClassXls
#Region "変数"
    ''' <summary>
    ''' Reset to False at the start of each conversion and set when the format dialog is cancelled
    ''' or no id can be read. Callers must read Cancel, because a cancelled run still returns 0.
    ''' </summary>
    Dim mbCancel As Boolean
#End Region
#Region "イベント定義(終了と進捗状況)"
    Public Class ProgressEventArgs
        Inherits EventArgs
        Public ProcName As String
        Public Message As String
        Public Percent As Integer
    End Class
    Public Event Progress(ByVal sender As Object, ByVal e As ProgressEventArgs)
    ''' <summary>
    ''' Handler errors are swallowed so that a failing listener cannot stop a conversion. DoEvents
    ''' lets the parent form repaint and handle input between the long steps.
    ''' </summary>
    Friend Sub RaiseEventProgress(ByVal sProc As String, ByVal sMsg As String, ByVal lPer As Integer)
        On Error Resume Next
        Dim e As New ProgressEventArgs
        e.ProcName = sProc
        e.Message = sMsg
        e.Percent = lPer
        RaiseEvent Progress(Me, e)
        System.Windows.Forms.Application.DoEvents()
        If Err.Number <> 0 Then Err.Clear()
    End Sub
#End Region
#Region "プロパティー"
    ReadOnly Property Cancel() As Boolean
        Get
            On Error Resume Next
            Cancel = mbCancel
            If Err.Number <> 0 Then Err.Clear()
        End Get
    End Property
    ''' <summary>
    ''' Passes straight through to the module-level gbStaffMode flag, so the value is shared by
    ''' every instance.
    ''' </summary>
    Property StaffMode() As Boolean
        Get
            On Error Resume Next
            StaffMode = gbStaffMode
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal value As Boolean)
            On Error Resume Next
            gbStaffMode = value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
    ''' <summary>
    ''' Passes straight through to the module-level gsMLAppPath, so the value is shared by every
    ''' instance.
    ''' </summary>
    Property MLAppPath() As String
        Get
            On Error Resume Next
            MLAppPath = gsMLAppPath
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal value As String)
            On Error Resume Next
            gsMLAppPath = value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
    ''' <summary>
    ''' Filled by the converter's GetConvertPackagename during XlsToMdb and emptied at the start of
    ''' each XlsToMdb call. CsvToMdb leaves it untouched.
    ''' </summary>
    Friend gsConvertPackageName As String = ""
    ReadOnly Property ConvertPackageName() As String
        Get
            On Error Resume Next
            ConvertPackageName = gsConvertPackageName
            If Err.Number <> 0 Then Err.Clear()
        End Get
    End Property
    Friend gsConvertSpecialName As String = ""
    ReadOnly Property ConvertSpecialName() As String
        Get
            On Error Resume Next
            ConvertSpecialName = gsConvertSpecialName
            If Err.Number <> 0 Then Err.Clear()
        End Get
    End Property
#End Region
#Region "ファンクション"
    ''' <summary>
    ''' Returns 0 on success or on cancel, and glUNDEFINEERRNO when the format id has no converter.
    ''' Bit 0 of lFlg switches on gbDebugMultiBookAutoSelect; other bits are not read here.
    ''' </summary>
    Public Function XlsToMdb(ByVal sFileFullName As String, ByVal sDbWorkPath As String, ByVal sDefPath As String, ByVal lFlg As Integer, ByVal frmParent As System.Windows.Forms.Form) As Integer
        On Error Resume Next
        Dim sDefId As String
        Dim ctlXls As Object
        Dim sFileNames() As String
        Dim sSheetNames() As String
        Dim sDocumentName(,) As String
        Dim nConvertFile() As Integer
        Dim i As Integer
        Dim xlsBook() As C1XLBook = Nothing
        Dim lRet As Integer = 0
        mbCancel = False
        gbDebugMultiBookAutoSelect = ((lFlg And &H1) > 0)
        gsXlsFileNameOriginal = sFileFullName
        gclsDbWork.ConnectionPath = sDbWorkPath
        gfrmParent = frmParent
        gsConvertPackageName = ""
        gsConvertSpecialName = ""
        gsAppPath = My.Application.Info.DirectoryPath
        ' Makes sure gsAppPath ends with a separator, for example "C:\App" becomes "C:\App\".
        Dim sLastCh As String = Right(gsAppPath, 1)
        If sLastCh <> "\" AndAlso sLastCh <> "/" Then gsAppPath = gsAppPath & "\"
        Call InitDefList()
        Call InitColName()
        If sDefPath = "" Then
            Using frmX As New FormDefOpen
                frmX.ShowDialog(frmParent)
                mbCancel = frmX.Cancel
                sDefId = frmX.DefId
            End Using
            If mbCancel Then Exit Function
        Else
            ' A path shorter than seven characters makes Substring raise. Under On Error Resume
            ' Next sDefId then stays Nothing, which compares equal to "", so the not-found message
            ' is shown.
            sDefId = sDefPath.Substring(0, 7)
            If sDefId = "" Then
                MsgBox("書式ファイルが存在しません")
                mbCancel = True
                Exit Function
            End If
        End If
        RaiseEventProgress("エクセル変換の初期化中...", "1/4", 0)
        ' Both result tables are emptied before any converter runs, so each call starts from no
        ' rows; WHERE 1 matches every row.
        gclsDbWork.Execute("DELETE * FROM PdfStreamTj WHERE 1;")
        gclsDbWork.Execute("DELETE * FROM PdfStreamHead WHERE 1;")
        ReDim sDocumentName(1, 0)
        ReDim sFileNames(0)
        ReDim sSheetNames(0)
        ReDim nConvertFile(0)
        ' Replaces the one-column array just dimensioned with the fixed table of document types.
        Call InitDocumentName(sDocumentName)

        ' Set before the converter is created and cleared after it is released, so gclsXls is only
        ' non-Nothing during a conversion.
        gclsXls = Me

        ' The format id alone selects the converter class; an unknown id reports an error and
        ' skips the whole conversion block.
        Select Case sDefId
            Case "9020009"
                ctlXls = New XlsReportConverter
            Case "9082191"
                ctlXls = New ExcelReportConverter
            Case "9170001"
                ctlXls = New XlsToMdbConverter
            Case "9210001"
                ctlXls = New XlsToMdbConverter2
            Case "9270008"
                ctlXls = New PdfStreamExporter
            Case "9270009"
                ctlXls = New XlsBookExporter
            Case "9271401"
                ctlXls = New ExcelToDbConverter
            Case "9271402"
                ctlXls = New EstimateSheetImporter
            Case "9271403"
                ctlXls = New XlsToMdbConverter3
            Case "9271404"
                ctlXls = New XlsToMdbConverter4
            Case "9271405"
                ctlXls = New SheetDbImporter
            Case "9320009"
                ctlXls = New XlsToMdbConverter5
            Case "9330001"
                ctlXls = New XlsBookToMdbConverter
            Case "9330002"
                ctlXls = New EstimateWorkbookExporter
            Case "9400001"
                ctlXls = New UtiwakeMeisaiXlsConverter
            Case "9440001"
                ctlXls = New EstimaXlsConverter
            Case "9440002"
                ctlXls = New BreakdownSheetConverter
            Case "9990001"
                ctlXls = New MainCostSheetConverter
            Case Else
                Call ShowError()
                lRet = glUNDEFINEERRNO
                ctlXls = Nothing
        End Select
        If lRet = 0 Then
            gclsXls.RaiseEventProgress("エクセル変換の初期化中...", "2/4", 10)
            ' The converter is held As Object, so these calls are bound at run time. Each one
            ' fills the arrays passed ByRef with the file suffixes, sheet names and document names
            ' it expects.
            ctlXls.XlsToMdbInitType()
            ctlXls.GetFileNames(sFileNames)
            ctlXls.GetSheetNames(sSheetNames)
            ctlXls.GetDocumentNames(sDocumentName)
            ctlXls.GetConvertPackagename(gsConvertPackageName, gsConvertSpecialName)

            ' Opens every book the converter asked for and maps each requested sheet to the index
            ' of the book that contains it. That index is -1 when the sheet is not found.
            Call OpenXlsBooks(sFileFullName, sFileNames, sSheetNames, xlsBook, nConvertFile)

            ' Only sheets that were found are converted, in the order of sSheetNames.
            For i = 0 To UBound(nConvertFile)
                If nConvertFile(i) > -1 Then
                    Call ctlXls.XlsToMdb(xlsBook(nConvertFile(i)), ThatsNull(sSheetNames(i)))
                End If
            Next
            If Not xlsBook Is Nothing Then Call CloseXls(xlsBook)
            gclsXls.RaiseEventProgress("エクセル変換を終了中...", "4/4", 100)
            ' The multiple-book check runs before the unit fix-up, so deleted header rows are not
            ' touched by the update.
            Call SetMdbStreamHeadCheckMultipleBook(sDocumentName)
            Call SetMdbStreamHeadCheckNullUnit()
        End If
        ctlXls = Nothing
        gclsXls = Nothing
        If lRet = 0 Then
            ' If no row with LineNo above -1 was written, nothing in the books matched the format,
            ' and the user is told so.
            If gclsDbWork.ExecuteScalarInteger("SELECT COUNT(ReportId) FROM PdfStreamHead WHERE LineNo>-1") = 0 Then
                MsgBox("書式ファイルで定義されている情報と一致しなかったため、" & vbNewLine & "変換できませんでした。", , "確認メッセージ")
            End If
        End If
        XlsToMdb = lRet
        If Err.Number <> 0 Then Err.Clear()
    End Function
    ''' <summary>
    ''' sDels is a comma-separated list of entries whose fields are split by ";". An entry starting
    ''' with 4 deletes a range of ReportId 4 rows. An entry starting with a higher number deletes
    ''' one page of that report. Entries starting below 4 are ignored.
    ''' </summary>
    Private Sub SetMdbStreamHeadCheckMultipleBook(ByRef sDocumentName(,) As String)
        On Error Resume Next
        Dim sDels As String
        Using frmX As New FormCheckMultipleBook
            sDels = frmX.CheckMultipleBook(sDocumentName)
        End Using
        If sDels <> "" Then
            Dim TDelDocument() As String
            Dim TDelDocument2() As String
            Dim TFirst() As String
            Dim TLast() As String
            Dim i As Integer
            Dim nSheetNo As Integer
            Dim nUserCode As Integer
            Dim nPageNo As Integer
            Dim nReportNo As Integer
            ' The LineNo=0 header rows are read once, before any deletion, and are used only to
            ' look up ReportNo.
            Using rsxHead As DataTable = gclsDbWork.DataTable("SELECT * FROM PdfStreamHead WHERE LineNo=0")
                With rsxHead
                    TDelDocument = Split(sDels, ",")
                    For i = 0 To UBound(TDelDocument)
                        TDelDocument2 = Split(TDelDocument(i), ";")
                        ' Padding to three fields means indexes 1 and 2 exist even when an entry
                        ' has fewer parts.
                        ReDim Preserve TDelDocument2(2)
                        Select Case ThatsNullNum(TDelDocument2(0))
                            Case 4
                                TFirst = Split(TDelDocument2(1), ".")
                                ReDim Preserve TFirst(1)
                                TLast = Split(TDelDocument2(2), ".")
                                ReDim Preserve TLast(1)
                                gclsDbWork.Execute("DELETE FROM PdfStreamHead WHERE ReportId=4 AND (PageNo>" & ThatsNullNum((TFirst(0))) & " OR (PageNo=" & ThatsNullNum((TFirst(0))) & " AND LineNo>=" & ThatsNullNum(TFirst(1)) & ")) AND (PageNo<" & ThatsNullNum(TLast(0)) & " OR (PageNo=" & ThatsNullNum(TLast(0)) & " AND LineNo <=" & ThatsNullNum(TLast(1)) & "));")
                            Case Is > 4
                                If Not rsxHead Is Nothing AndAlso .Rows.Count > 0 Then
                                    nSheetNo = ThatsNullInt(TDelDocument2(0))
                                    nUserCode = ThatsNullInt(TDelDocument2(1))
                                    nPageNo = ThatsNullInt(TDelDocument2(2))
                                    ' The entry gives ReportId, UserCode and PageNo. The first
                                    ' matching header row supplies ReportNo, and every line of
                                    ' that ReportId, ReportNo and PageNo is then deleted.
                                    Dim dRows() As DataRow = .Select("ReportId=" & nSheetNo & " AND UserCode=" & nUserCode & " AND PageNo=" & nPageNo)
                                    If Not (dRows Is Nothing) AndAlso (dRows.Length > 0) Then
                                        nReportNo = ThatsNullInt(dRows(0)("ReportNo"))
                                        gclsDbWork.Execute("DELETE FROM PdfStreamHead WHERE ReportId=" & nSheetNo & " AND ReportNo=" & nReportNo & " AND PageNo=" & nPageNo & ";")
                                    End If
                                End If
                        End Select
                    Next
                End With
            End Using
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    Private Sub SetMdbStreamHeadCheckNullUnit()
        On Error Resume Next
        ' Header rows (LineNo=0) of ReportId 5 and above that have an empty or null hUnit get a
        ' full-width space instead.
        gclsDbWork.Execute("UPDATE PdfStreamHead SET hUnit='　' WHERE ReportId>=5 AND LineNo=0 AND (hUnit='' OR ISNULL(hUnit))")
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Derives each book path from sFileFullName and the converter's suffixes. The result goes in
    ''' xlsBook and gsXlsFileNames, and nConvertFile(j) receives the index of the book that holds
    ''' sheet j.
    ''' </summary>
    Private Sub OpenXlsBooks(ByVal sFileFullName As String, ByRef sFileNames() As String, ByRef sSheetNames() As String, ByRef xlsBook() As C1XLBook, ByRef nConvertFile() As Integer)
        On Error Resume Next
        Dim sFP As String
        Dim lp As Integer
        Dim sPath As String
        Dim sRoot As String
        Dim sEx As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim lp2 As Integer
        sFileFullName = Replace(sFileFullName, "/", "\")
        lp = InStrRev(sFileFullName, "\")
        ' A name without any folder separator yields a single empty suffix and opens no book, so
        ' xlsBook stays Nothing.
        If lp = 0 Then
            ReDim sFileNames(0)
            Exit Sub
        End If
        sPath = Left(sFileFullName, lp)
        sRoot = Mid(sFileFullName, lp + 1)
        lp = InStrRev(sRoot, ".")
        If lp > 0 Then
            sEx = Mid(sRoot, lp)
            sRoot = Left(sRoot, lp - 1)
        End If
        ' Strips a known suffix from the chosen file's base name so that every sibling can be
        ' rebuilt. With suffixes "_1" and "_2", choosing "ABC_1.xls" gives the base "ABC" and
        ' opens ABC_1.xls and ABC_2.xls. Only the base is uppercased, so a suffix matches only if
        ' it is already uppercase.
        For i = 0 To UBound(sFileNames)
            If Len(sFileNames(i)) > 0 Then
                If UCase(Right(sRoot, Len(sFileNames(i)))) = sFileNames(i) Then
                    sRoot = Left(sRoot, Len(sRoot) - Len(sFileNames(i)))
                End If
            End If
        Next i
        ReDim gsXlsFileNames(UBound(sFileNames))
        ReDim xlsBook(UBound(sFileNames))
        ' A first sheet name of "*" means every sheet of the book is converted; otherwise only the
        ' listed names are.
        If sSheetNames(0) <> "*" Then
            ReDim nConvertFile(UBound(sSheetNames))
        Else
            ReDim nConvertFile(0)
        End If
        For i = 0 To UBound(nConvertFile)
            nConvertFile(i) = -1
        Next
        For i = 0 To UBound(sFileNames)
            gsXlsFileNames(i) = sPath & sRoot & sFileNames(i) & sEx
            sFP = sPath & sRoot & sFileNames(i) & sEx
            Debug.Print("" & sFP)
            ' Missing files are skipped, and their sheets keep the value -1.
            If Dir(sFP) <> "" Then
                If OpenXlsBook(sFP, xlsBook(i)) = 0 Then
                    If sSheetNames(0) <> "*" Then
                        With xlsBook(i)
                            For lp2 = 0 To .Sheets.Count - 1
                                ' Scans names from the end and stops at the first match, so a
                                ' duplicated name maps only its highest index. A sheet present in
                                ' several books ends up pointing at the last book opened.
                                For j = UBound(sSheetNames) To 0 Step -1
                                    If .Sheets(lp2).Name = sSheetNames(j) Then
                                        nConvertFile(j) = i
                                        Exit For
                                    End If
                                Next
                            Next
                        End With
                    Else
                        ' In "*" mode both arrays are rebuilt from each opened book in turn, so
                        ' after the loop they describe only the sheets of the last book that
                        ' opened.
                        ReDim sSheetNames(0 To xlsBook(i).Sheets.Count - 1)
                        ReDim nConvertFile(0 To xlsBook(i).Sheets.Count - 1)
                        For lp2 = 0 To UBound(nConvertFile)
                            With xlsBook(i)
                                sSheetNames(lp2) = .Sheets(lp2).Name
                                nConvertFile(lp2) = i
                            End With
                        Next
                    End If
                End If
            End If
        Next
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Disposes every opened book and clears its slot, then forces a garbage collection once all
    ''' are released.
    ''' </summary>
    Private Sub CloseXls(ByRef xlsBook() As C1XLBook)
        On Error Resume Next
        Dim i As Integer
        For i = 0 To UBound(xlsBook)
            If xlsBook(i) Is Nothing = False Then
                xlsBook(i).Dispose()
                xlsBook(i) = Nothing
            End If
        Next
        GC.Collect()
        If Err.Number <> 0 Then Err.Clear()
    End Sub


    ''' <summary>
    ''' Builds a 2 x 12 table in which column 0 is unused. Row 0 holds the name of each document
    ''' type 1 to 11. Row 1 holds a comma-separated pair of strings, whose halves are both empty for
    ''' types 1 to 4 and 11.
    ''' </summary>
    Private Sub InitDocumentName(ByRef sDocumentName(,) As String)
        On Error Resume Next
        Dim i As Integer
        Dim sKey As String = ""
        Dim sToriatsukai As String = ""
        ReDim sDocumentName(1, 11)
        For i = 1 To 11
            Select Case i
                Case 1
                    sKey = "情報"
                    sToriatsukai = ","
                Case 2
                    sKey = "表紙"
                    sToriatsukai = ","
                Case 3
                    sKey = "工種内訳書"
                    sToriatsukai = ","
                Case 4
                    sKey = "内訳書"
                    sToriatsukai = ","
                Case 5
                    sKey = "明細書"
                    sToriatsukai = "第,号明細書"
                Case 6
                    sKey = "代価表A"
                    sToriatsukai = "第,号代価表"
                Case 7
                    sKey = "代価表B"
                    sToriatsukai = "第,号代価表"
                Case 8
                    sKey = "代価表C"
                    sToriatsukai = "第,号代価表"
                Case 9
                    sKey = "代価表D"
                    sToriatsukai = "第,号代価表"
                Case 10
                    sKey = "代価表E"
                    sToriatsukai = "第,号代価表"
                Case 11
                    sKey = "他書類"
                    sToriatsukai = ","
            End Select
            sDocumentName(0, i) = sKey
            sDocumentName(1, i) = sToriatsukai
        Next
        If Err.Number <> 0 Then Err.Clear()
    End Sub
#End Region
#Region "CsvToMdb"
    ''' <summary>
    ''' Same flow as XlsToMdb but for a single CSV file and a separate list of format ids. It
    ''' neither resets the package names nor runs the hUnit fix-up.
    ''' </summary>
    Public Function CsvToMdb(ByVal sFileFullName As String, ByVal sDbWorkPath As String, ByVal sDefPath As String, ByVal lFlg As Integer, ByVal frmParent As System.Windows.Forms.Form) As Integer
        On Error Resume Next
        Dim sDefId As String
        Dim ctlXls As Object
        Dim sFileNames() As String
        Dim sSheetNames() As String
        Dim sDocumentName(,) As String
        Dim nConvertFile() As Integer
        Dim i As Integer
        Dim lRet As Integer = 0
        mbCancel = False
        gbDebugMultiBookAutoSelect = ((lFlg And &H1) > 0)
        gsXlsFileNameOriginal = sFileFullName
        gclsDbWork.ConnectionPath = sDbWorkPath
        gfrmParent = frmParent
        gsAppPath = My.Application.Info.DirectoryPath
        Dim sLastCh As String = Right(gsAppPath, 1)
        If sLastCh <> "\" AndAlso sLastCh <> "/" Then gsAppPath = gsAppPath & "\"
        Call InitDefListCsv()
        Call InitColName()
        If sDefPath = "" Then
            Using frmX As New FormDefOpen
                frmX.ShowDialog(frmParent)
                mbCancel = frmX.Cancel
                sDefId = frmX.DefId
            End Using
            If mbCancel Then Exit Function
        Else
            sDefId = sDefPath.Substring(0, 7)
            If sDefId = "" Then
                MsgBox("書式ファイルが存在しません")
                mbCancel = True
                Exit Function
            End If
        End If
        RaiseEventProgress("CSVファイル変換の初期化中...", "1/4", 0)
        gclsDbWork.Execute("DELETE * FROM PdfStreamTj WHERE 1;")
        gclsDbWork.Execute("DELETE * FROM PdfStreamHead WHERE 1;")
        ReDim sDocumentName(1, 0)
        ReDim sFileNames(0)
        ReDim sSheetNames(0)
        ReDim nConvertFile(0)
        Call InitDocumentName(sDocumentName)

        gclsXls = Me

        Select Case sDefId
            Case "1010013"
                ctlXls = New Class1010013Csv
            Case Else
                Call ShowError()
                lRet = glUNDEFINEERRNO
                ctlXls = Nothing
        End Select
        If lRet = 0 Then
            gclsXls.RaiseEventProgress("CSVファイル変換の初期化中...", "2/4", 10)

            ctlXls.CsvToMdbInitType()
            ctlXls.GetDocumentNames(sDocumentName)

            ' nConvertFile is only dimensioned to one element, whose default 0 is above -1, so the
            ' converter's CsvToMdb runs exactly once on the whole file.
            For i = 0 To UBound(nConvertFile)
                If nConvertFile(i) > -1 Then
                    ctlXls.CsvToMdb(sFileFullName)
                End If
            Next
            gclsXls.RaiseEventProgress("CSVファイル変換を終了中...", "4/4", 100)
            Call SetMdbStreamHeadCheckMultipleBook(sDocumentName)
        End If
        ctlXls = Nothing
        gclsXls = Nothing
        If lRet = 0 Then
            If gclsDbWork.ExecuteScalarInteger("SELECT COUNT(ReportId) FROM PdfStreamHead WHERE LineNo>-1") = 0 Then
                MsgBox("書式ファイルで定義されている情報と一致しなかったため、" & vbNewLine & "変換できませんでした。", , "確認メッセージ")
            End If
        End If
        CsvToMdb = lRet
        If Err.Number <> 0 Then Err.Clear()
    End Function

#End Region
End Class
