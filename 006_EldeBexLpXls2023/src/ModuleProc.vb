' Shared helpers for the program: reading and updating values in an XML settings file whose nodes
' sit under "Root/section/key", converting loosely typed values without throwing, pulling the
' first number out of free text, rounding, cleaning text, formatting values for output, loading
' and editing C1Excel workbooks, and saving one parsed report line through gclsDbWork. Most
' routines run under On Error Resume Next and clear Err before returning. A failure inside them
' therefore yields a default result, usually "" or 0, instead of an exception. The ThatsNull,
' ThatsNullNum and ThatsNullInt converters are the base that the settings, number-parsing and
' formatting helpers build on. GetLocalSettingStr depends on GetLocalSettingFilePath, which in
' turn depends on gsAppPath being set first.
Imports System.Runtime.InteropServices
Imports C1.C1Excel
Imports System.Environment
Friend Module ModuleProc

    ''' <summary>
    ''' 処理を中止させない
    ''' </summary>
    Friend Sub ShowError()

    End Sub

    ''' <summary>
    ''' フォルダの末尾に円マーク(パスの区切り記号)が付いていない場合，円マークを付加して返します
    ''' </summary>
    Friend Function AddYenMark(ByRef sPath As String) As String
        ' The argument is only read, never changed. An empty path gives "\", and "C:\data" gives
        ' "C:\data\".
        On Error Resume Next

        If Right$(sPath, 1) = "\" Then
            AddYenMark = sPath
        Else
            AddYenMark = sPath & "\"
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' XML中の設定値の更新
    ''' </summary>
    Friend Sub PutXmlSetting(ByVal sFileFullName As String,
                      ByVal sSection As String,
                      ByVal sKey As String,
                      ByVal sValue As String)

        ' Nothing is created when the file is missing. When no node matches, the document is still
        ' loaded and saved again with no value changed. Section and key are joined into the XPath
        ' expression as they are, so they must be valid XPath step names.
        On Error Resume Next

        Dim xml As New Xml.XmlDocument
        Dim nodes As Xml.XmlNodeList  'XMLノード配列

        'XML書き込み
        If IO.File.Exists(sFileFullName) Then
            xml.Load(sFileFullName)
            nodes = xml.SelectNodes("Root/" & sSection & "/" & sKey)
            If nodes.Count > 0 Then
                ' Only the first matching node is updated; Exit For skips any later duplicates
                ' with the same path.
                For Each node As Xml.XmlNode In nodes
                    node.InnerText = sValue
                    Exit For
                Next
            End If
            xml.Save(sFileFullName)
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' XmlSettingのデータを読込み
    ''' </summary>
    ''' <param name="sFileFullName">設定ファイルフルパス</param>
    ''' <param name="sSection">セクション名</param>
    ''' <param name="sKey">キー名</param>
    Friend Function GetXmlSettingStr(ByVal sFileFullName As String,
                                     ByVal sSection As String,
                                     ByVal sKey As String) As String
        ' Returns "" when the file is missing, when no node matches, or when loading or the XPath
        ' query fails. When several nodes share the path, only the first one's text is used.
        On Error Resume Next

        Dim xml As New Xml.XmlDocument
        Dim nodes As Xml.XmlNodeList  'XMLノード配列
        Dim sReturn As String = ""

        'XML読込み
        If IO.File.Exists(sFileFullName) Then
            xml.Load(sFileFullName)
            nodes = xml.SelectNodes("Root/" & sSection & "/" & sKey)
            For Each node As Xml.XmlNode In nodes
                sReturn = node.InnerText
                Exit For
            Next
            nodes = Nothing
            xml = Nothing
        End If

        If Err.Number <> 0 Then Err.Clear()
        Return sReturn
    End Function

    ''' <summary>
    ''' XmlSettingのデータを読込み
    ''' </summary>
    ''' <param name="sFileFullName">設定ファイルフルパス</param>
    ''' <param name="sSection">セクション名</param>
    ''' <param name="sKey">キー名</param>
    Friend Function GetXmlSettingNum(ByVal sFileFullName As String,
                                     ByVal sSection As String,
                                     ByVal sKey As String) As Decimal
        ' Same lookup as GetXmlSettingStr, but the node text goes through ThatsNullNum, so a
        ' missing node, missing file or non-numeric text all give 0.
        On Error Resume Next

        Dim xml As New Xml.XmlDocument
        Dim nodes As Xml.XmlNodeList  'XMLノード配列
        Dim cReturn As Decimal = 0

        'XML読込み
        If IO.File.Exists(sFileFullName) Then
            xml.Load(sFileFullName)
            nodes = xml.SelectNodes("Root/" & sSection & "/" & sKey)
            For Each node As Xml.XmlNode In nodes
                cReturn = ThatsNullNum(node.InnerText)
                Exit For
            Next
            xml = Nothing

            If Err.Number <> 0 Then Err.Clear()
        End If

        Return cReturn
    End Function

    ''' <summary>
    ''' An empty path from GetLocalSettingFilePath means the file is missing, and "" is returned
    ''' without reading. bShowErrMessage decides whether the user sees the missing-file message.
    ''' </summary>
    Friend Function GetLocalSettingStr(ByVal sSection As String, ByVal sKey As String, ByVal bShowErrMessage As Boolean) As String
        On Error Resume Next

        Dim sPath As String = GetLocalSettingFilePath(bShowErrMessage)
        GetLocalSettingStr = If(sPath <> "", GetXmlSettingStr(sPath, sSection, sKey), "")

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' The file name is appended directly to gsAppPath, so gsAppPath must already end with a path
    ''' separator. Callers treat the "" result as "no settings file".
    ''' </summary>
    Friend Function GetLocalSettingFilePath(Optional ByVal bShowErrMessage As Boolean = True) As String

        Dim sSettingFileName As String = "LandSetting.xml"
        GetLocalSettingFilePath = gsAppPath & sSettingFileName

        If Not IO.File.Exists(GetLocalSettingFilePath) Then
            If bShowErrMessage Then
                MsgBox("ファイル「" & sSettingFileName & "」が見つかりません", , "エラーメッセージ")
            End If
            GetLocalSettingFilePath = ""
        End If
    End Function

    ''' <summary>
    ''' DBNull/Nothingチェック関数
    ''' </summary>
    ''' <param name="vValue">元の値</param>
    Friend Function ThatsNull(ByVal vValue As Object) As String
        ' Nothing and DBNull both map to "". Every other value uses its own ToString, and "" is
        ' returned if that throws.
        Try
            If vValue Is Nothing OrElse IsDBNull(vValue) Then Return ""
            Return vValue.ToString
        Catch
            ThatsNull = ""
            Err.Clear()
        End Try
    End Function

    ''' <summary>
    ''' DBNull/Nothingチェック関数
    ''' </summary>
    ''' <param name="vValue">元の値</param>
    Friend Function ThatsNullNum(ByVal vValue As Object) As Decimal
        ' Any value that IsNumeric rejects gives 0, including Nothing, DBNull and "". A value that
        ' passes IsNumeric but cannot convert to Decimal is caught and also gives 0.
        Try
            If Not IsNumeric(vValue) Then Return 0

            Return CDec(vValue)
        Catch
            ThatsNullNum = 0
            Err.Clear()
        End Try
    End Function

    ''' <summary>
    ''' DBNull/Nothingチェック関数
    ''' </summary>
    ''' <param name="vValue">元の値</param>
    Friend Function ThatsNullInt(ByVal vValue As Object) As Integer
        ' Int floors before CInt, so 2.7 gives 2 and -2.3 gives -3. A value outside the Integer
        ' range throws in CInt, is caught, and gives 0.
        Try
            If Not IsNumeric(vValue) Then Return 0

            Return CInt(Int(vValue))
        Catch
            ThatsNullInt = 0
            Err.Clear()
        End Try
    End Function
    Public Function DeleteDoubleSpace(ByVal sText As String) As String
        On Error Resume Next

        Dim nInStr As Integer
        ' One Replace pass is not enough, because four spaces become two. The loop repeats until
        ' no pair is left. Half-width spaces are collapsed first, then full-width spaces
        ' separately, so a mixed pair of one of each is kept.
        nInStr = InStr(sText, "  ")
        Do Until nInStr = 0
            sText = Replace(sText, "  ", " ")
            nInStr = InStr(sText, "  ")
        Loop

        nInStr = InStr(sText, "　　")
        Do Until nInStr = 0
            sText = Replace(sText, "　　", "　")
            nInStr = InStr(sText, "　　")
        Loop
        DeleteDoubleSpace = sText

        If Err.Number <> 0 Then ShowError()
        If Err.Number <> 0 Then Err.Clear()
    End Function
    ''' <summary>
    ''' 文字列中の最初の数値の個所
    ''' </summary>
    Friend Function GetNumInTextInt(ByVal sText As String) As Integer
        ' Because ThatsNullInt floors, "-12.5kg" gives -13 here, not -12.
        Return ThatsNullInt(GetNumInText(sText))
    End Function
    Friend Function GetNumInTextStr(ByVal sText As String) As String
        Return ThatsNull(GetNumInText(sText))
    End Function
    ''' <summary>
    ''' Scans left to right and keeps digits, turning full-width digits into half-width ones. Commas
    ''' are ignored, so "1,234円" gives 1234. A leading "." becomes "0.", so ".5" gives 0.5. A second
    ''' "." ends the scan, so "1.2.3" gives 1.2. A "-" anywhere before the first digit negates the
    ''' result: "abc-12.5kg" gives -12.5. A "-" after digits ends the scan. Text with no digits
    ''' returns 0, the Decimal default.
    ''' </summary>
    Friend Function GetNumInText(ByVal sText As String) As Decimal
        On Error Resume Next

        Dim i As Integer
        Dim sNum As String = ""
        Dim s As String
        Dim bNumStart As Boolean, bPointFound As Boolean, bMinusFound As Boolean
        For i = 1 To Len(sText)
            s = Mid(sText, i, 1)
            Select Case s
                Case "0" To "9"
                    sNum = sNum & s
                    bNumStart = True
                Case "０" To "９"
                    sNum = sNum & StrConv(s, VbStrConv.Narrow)
                    bNumStart = True
                Case "."
                    If bNumStart Then
                        If Not bPointFound Then
                            sNum = sNum & s
                            bPointFound = True
                        Else
                            Exit For
                        End If
                    Else
                        sNum = sNum & "0" & s
                        bNumStart = True
                        bPointFound = True
                    End If
                Case "-"
                    If bNumStart Then
                        Exit For
                    Else
                        If Not bMinusFound Then
                            bMinusFound = True
                        Else
                            Exit For
                        End If
                    End If
                Case ","
                Case Else
                    ' Letters and other characters before the first digit are skipped. Once digits
                    ' have started, the first such character ends the number.
                    If bNumStart Then
                        Exit For
                    End If
            End Select
        Next
        If Len(sNum) > 0 Then
            If bMinusFound Then
                GetNumInText = ThatsNullNum(sNum) * -1
            Else
                GetNumInText = ThatsNullNum(sNum)
            End If
        End If

        If Err.Number <> 0 Then ShowError()
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' The function value is assigned only on failure, so a successful load returns 0. On failure
    ''' the user sees a message and the error number is returned. Any book already held in xlsBook
    ''' is handed to ReleaseObject first and then replaced by a new C1XLBook.
    ''' </summary>
    Friend Function OpenXlsBook(ByVal sFileFullName As String, ByRef xlsBook As C1XLBook) As Integer
        On Error Resume Next

        ' ReleaseObject acts only on COM objects. For any other object it leaves the variable as
        ' it is, and the next statement replaces it anyway.
        ReleaseObject(xlsBook, True)

        xlsBook = New C1XLBook
        xlsBook.Load(sFileFullName)
        If xlsBook Is Nothing Then
            MsgBox("エクセル変換の初期化に失敗しました。" & vbCrLf & vbCrLf _
                   & Err.Number & vbTab & Err.Description, , "確認メッセージ")
            If Err.Number = 0 Then Return glUNDEFINEERRNO
        End If

        If Err.Number <> 0 Then
            MsgBox("エクセル変換の初期化に失敗しました。" & vbCrLf & vbCrLf _
                    & Err.Number & vbTab & Err.Description, , "確認メッセージ")
            OpenXlsBook = Err.Number
            Err.Clear()
        End If


    End Function

    ''' <summary>
    ''' 改行コードで区切られた文字列に含まれる各行の左右のスペースを除く
    ''' </summary>
    ''' <param name="sSource">元の文字列</param>
    ''' <remarks>2010/01/19 各行の左側のスペースと改行コードをトリムする誤りを修正</remarks>
    Friend Function TrimMultiline(ByVal sSource As String) As String
        ' Splits on LF only, trims each line, and joins the lines again with LF. Each piece gets a
        ' leading LF, and Mid removes the first one afterwards, so the result has no extra line
        ' break at either end.
        On Error Resume Next

        Dim vValues As String()
        TrimMultiline = ""
        vValues = Split(sSource, vbLf)
        For i As Integer = 0 To UBound(vValues)
            TrimMultiline &= vbLf & Trim(vValues(i))
        Next
        TrimMultiline = Mid(TrimMultiline, Len(vbLf) + 1)
    End Function

    ''' <summary>
    ''' Writes one PdfStreamHead record from sLine elements 18 to 40, so the array needs at least 41
    ''' elements. Column names come from gsColName at the same index. Each element is trimmed and
    ''' has its full-width spaces turned into half-width ones, and the cleaned text is written back
    ''' into the caller's array.
    ''' </summary>
    Friend Sub SaveDBLineData(ByRef eReportId As genumReport, ByRef lReportNo As Integer, ByRef lLineNo As Integer,
                                ByRef lPageNo As Integer, ByRef sLine() As String)
        On Error Resume Next

        ' AddNew starts the record, each AddData sets one column, and AddUpdate commits it. That
        ' order must be kept.
        gclsDbWork.AddNew("PdfStreamHead")
        gclsDbWork.AddData("ReportId", eReportId)
        gclsDbWork.AddData("ReportNo", lReportNo)
        gclsDbWork.AddData("LineNo", lLineNo)
        gclsDbWork.AddData("PageNo", lPageNo)
        For i As Integer = 18 To 40
            sLine(i) = Replace(Trim(sLine(i)), "　", " ")
            Select Case i
                Case 26 ' 取引先名
                    gclsDbWork.AddData(gsColName(i), sLine(i))
                Case 27 To 32
                    ' Elements 27 to 32 are stored as Decimal, and text that is not numeric is
                    ' stored as 0.
                    gclsDbWork.AddData(gsColName(i), ThatsNullNum(sLine(i)))
                Case 40 ' 納品日　暫定対応
                    ' An empty element 40 adds no column at all, so that column is left unset in
                    ' the record rather than getting "".
                    If ThatsNull(sLine(i)) <> "" Then gclsDbWork.AddData(gsColName(i), sLine(i))
                Case Else
                    gclsDbWork.AddData(gsColName(i), DeleteDoubleSpace(sLine(i)))
            End Select
        Next
        gclsDbWork.AddUpdate()
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' エクセル中の指定のUnicode文字を指定の文字列に置換する。
    ''' </summary>
    Friend Sub ReplaceNotReadUnicode(ByRef xlsSheet As XLSheet, ByVal lFindCharCode As Integer, ByVal sReplaceString As String)
        On Error Resume Next

        Dim oTemp As Object = xlsSheet(1, 1).Value
        Dim sTemp As String = ThatsNull(oTemp)
        Dim sFindString As String = ChrW(lFindCharCode)
        ' Cell (1,1) temporarily holds the search character and its old text is saved in sTemp.
        ' The loop then replaces it like any other cell, and it is put back after the loop. Cell
        ' (1,1) gets its own text replaced there, and otherwise keeps its original value.
        xlsSheet(1, 1).Value = sFindString
        Dim sCellValue As String
        For Row As Integer = 0 To xlsSheet.Rows.Count - 1
            For Col As Integer = 0 To xlsSheet.Columns.Count - 1
                ' Every cell is read as text through ThatsNull. Only cells whose text contains the
                ' character are rewritten, and they then hold a string value. Cells without it
                ' keep their original value and type.
                sCellValue = ThatsNull(xlsSheet(Row, Col).Value)
                If sCellValue.Length > 0 Then
                    If sCellValue.IndexOf(sFindString) > -1 Then
                        xlsSheet(Row, Col).Value = sCellValue.Replace(sFindString, sReplaceString)
                    End If
                End If
            Next
        Next
        If sTemp.IndexOf(sFindString) > -1 Then
            xlsSheet(1, 1).Value = sTemp.Replace(sFindString, sReplaceString)
        Else
            xlsSheet(1, 1).Value = oTemp
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Cuts the string at the first null character, the usual way to read fixed-size buffers filled
    ''' by Win32 API calls. "abc" followed by nulls gives "abc", and a string with no null comes
    ''' back unchanged.
    ''' </summary>
    Friend Function DelApiNullChar(ByVal Str As String) As String
        On Error Resume Next

        Dim nInStr As Integer
        nInStr = InStr(Str, vbNullChar)
        If nInStr > 0 Then
            DelApiNullChar = Left(Str, nInStr - 1)
        Else
            DelApiNullChar = Str
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Function
    ''' <summary>
    ''' 数値の切り捨て
    ''' </summary>
    Public Function RoundDown(ByVal x As Decimal, ByVal n As Integer) As Decimal
        ' Non-negative values truncate toward zero with Fix, while negative values use Int, which
        ' floors. RoundDown(1.239, 2) gives 1.23, and RoundDown(-1.231, 2) gives -1.24. A negative
        ' n works on the integer digits: RoundDown(123456, -2) gives 123400.
        On Error Resume Next

        Dim c As Double = Math.Pow(10, n)
        ' Math.Pow(10, n) is 0 only when a very negative n underflows the Double. That case
        ' returns 0 instead of dividing by zero.
        If c = 0 Then Return 0
        Dim y As Double
        If x >= 0 Then
            ' For n below -4, dividing by 0.0001 and then by c*10000 is the same as dividing by c.
            ' The divisor is simply split into two factors.
            If n < -4 Then
                y = Fix(x * c) / 0.0001
                RoundDown = y / ThatsNullNum(c * 10000)
            Else
                RoundDown = Fix(x * ThatsNullNum(c)) / c
            End If
        Else
            If n < -4 Then
                y = Int(x * c) / 0.0001
                RoundDown = y / ThatsNullNum(c * 10000)
            Else
                RoundDown = Int(x * c) / c
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Rounds half away from zero at n decimal places. Round(1.25, 1): y is 12.5, its fraction 0.5
    ''' reaches the threshold, and (12+1)/10 gives 1.3. Round(-1.25, 1): Fix(y) is -12, the absolute
    ''' fraction is 0.5, and (-12-1)/10 gives -1.3. The scaled value y is held as Decimal.
    ''' </summary>
    Public Function Round(ByVal x As Double, ByVal n As Integer) As Decimal
        On Error Resume Next

        Dim c As Double = Math.Pow(10, n)
        If c = 0 Then Return 0
        Dim y As Decimal = x * c
        If x >= 0 Then
            If CDbl(y - Fix(y)) >= 0.5 Then
                Round = (Fix(y) + 1) / c
            Else
                Round = Fix(y) / c
            End If
        Else
            If ThatsNullNum(Math.Abs(y - Fix(y))) >= 0.5D Then
                Round = (Fix(y) - 1) / c
            Else
                Round = Fix(y) / c
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Function

    Friend Function GetLongP() As String
        On Error Resume Next

        Dim s As String = "abcdefgh"
        s = GetPNumString(s)
        Dim pp As String = "B"
        Dim oo As String = "o"
        oo = oo & "n"
        s = "L" & s & pp & oo & pp & oo
        GetLongP = s

        If Err.Number <> 0 Then Err.Clear()
    End Function

    Friend Function GetShortP() As String
        On Error Resume Next

        Dim s As String = "abcde"
        s = GetPNumString(s)
        Dim pp As String = "B"
        Dim oo As String = "o"
        oo = oo & "n"
        GetShortP = "L" & s & pp & oo

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Numeric text comes back in Decimal form, so " 12 " gives "12". Text that is not numeric
    ''' gives "".
    ''' </summary>
    Friend Function GetNumericString(ByVal sValue As String) As String
        On Error Resume Next

        Dim dValue As Decimal
        Dim sTemp As String = ""
        If IsNumeric(sValue) Then
            dValue = ThatsNullNum(sValue)
            sTemp = ThatsNull(dValue)
        Else
            sTemp = ""
        End If

        If Err.Number <> 0 Then Err.Clear()
        Return sTemp
    End Function

    ''' <summary>
    ''' Only COM objects are released and set to Nothing. Any other object is left untouched. With
    ''' force, FinalReleaseComObject drops every runtime reference to the COM object at once.
    ''' Without it, ReleaseObject drops a single reference.
    ''' </summary>
    Friend Sub ReleaseObject(Of T)(ByRef o As T, Optional ByVal force As Boolean = False)

        On Error Resume Next

        If Not o Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(o) Then
                If force Then
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(o)
                Else
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
                End If
                o = Nothing
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Private Function GetPNumString(ByVal s As String) As String
        Return ThatsNull("p"c)
    End Function

    ''' <summary>
    '''  XlsWriteDirectExecの中でしか使わない関数でありながら、内容を確認するためだけに使っている。必須ではない。
    ''' </summary>
    Friend Function FormatPaddingZero(ByVal o As Object, ByVal ZeroFormat As String) As String
        ' Nothing gives "". Other values that are not numeric are formatted as 0. An empty format
        ' falls back to "0". For example, 7 with "000" gives "007".
        On Error Resume Next

        If o Is Nothing Then
            Return ""
        End If
        Dim dValue As Decimal
        dValue = ThatsNullNum(o)
        If ThatsNull(ZeroFormat).Length = 0 Then
            ZeroFormat = "0"
        End If
        Dim result As String = dValue.ToString(ZeroFormat)
        CompareFormat("FormatPaddingZero", result, o, ZeroFormat)

        If Err.Number <> 0 Then Err.Clear()

        Return result
    End Function

    Friend Function FormatToString(ByVal o As Object) As String
        On Error Resume Next

        If o Is Nothing Then
            Return ""
        End If
        Dim result As String = ""
        ' Trailing zeros are removed only when the text has a ".", so "100" keeps its zeros while
        ' "12.500" gives "12.5" and "3.0" gives "3". Values that are not numeric use their own
        ' text.
        If IsNumeric(o) Then
            result = ThatsNull(ThatsNullNum(o))
            If result.IndexOf(".") > -1 Then
                While result.EndsWith("0")
                    result = result.Substring(0, result.Length - 1)
                End While
                If result.EndsWith(".") Then
                    result = result.Substring(0, result.Length - 1)
                End If
            End If
        Else
            result = ThatsNull(o)
        End If
        CompareFormat("FormatToString", result, o, "")

        If Err.Number <> 0 Then Err.Clear()

        Return result

    End Function

    Friend Function FormatNumericComma(ByVal o As Object) As String
        On Error Resume Next

        If o Is Nothing Then
            Return ""
        End If
        Dim result As String = ""
        If IsNumeric(o) Then
            ' The "#,0" format adds group separators and drops the decimals with rounding, so
            ' 1234567.8 gives "1,234,568". Values that are not numeric pass through as text.
            result = ThatsNullNum(o).ToString("#,0")
        Else
            result = ThatsNull(o)
        End If
        CompareFormat("FormatNumericComma", result, o, "#,##0")

        If Err.Number <> 0 Then Err.Clear()

        Return result
    End Function

    Friend Function FormatNumericDecimal(ByVal o As Object, ByVal DecimalFormat As String) As String
        On Error Resume Next

        If o Is Nothing Then
            Return ""
        End If
        Dim result As String = ""
        If IsNumeric(o) Then
            ' DecimalFormat is used as given, for example "0.00". Values that are not numeric are
            ' returned as their text and never formatted.
            result = ThatsNullNum(o).ToString(DecimalFormat)
        Else
            result = ThatsNull(o)
        End If
        CompareFormat("FormatNumericDecimal", result, o, DecimalFormat)

        If Err.Number <> 0 Then Err.Clear()

        Return result
    End Function

    Friend Function FormatDate(ByVal o As Object, ByVal DateFormat As String) As String
        On Error Resume Next

        If o Is Nothing Then
            Return ""
        End If
        Dim result As String = ""
        Dim b仮追加 As Boolean
        ' A one-character format such as "d" would be read as a standard .NET date pattern. Adding
        ' the literal "仮" in front forces it to be a custom pattern, so "d" yields the day number.
        ' The "仮" is copied into the output and removed again below.
        If DateFormat.Length = 1 Then
            DateFormat = "仮" & DateFormat
            b仮追加 = True
        End If
        If IsDate(o) Then
            Dim dateValue As Date
            dateValue = CDate(o)
            result = dateValue.ToString(DateFormat)
        Else
            result = ThatsNull(o)
        End If
        CompareFormat("FormatDate", result, o, DateFormat)

        ' The prefix is stripped only when a date was formatted. For a value that is not a date,
        ' result is its plain text and never held the prefix.
        If b仮追加 AndAlso DateFormat.StartsWith("仮") AndAlso IsDate(o) Then
            result = result.Substring(1)
        End If

        If Err.Number <> 0 Then Err.Clear()

        Return result
    End Function

    Friend Function FormatDateWareki(ByVal o As Object, ByVal DateFormat As String) As String
        On Error Resume Next

        If o Is Nothing Then
            Return ""
        End If
        Dim result As String = ""
        Dim b仮追加 As Boolean
        If DateFormat.Length = 1 Then
            DateFormat = "仮" & DateFormat
            b仮追加 = True
        End If
        If IsDate(o) Then
            Dim dateValue As Date
            dateValue = CDate(o)
            ' The culture uses the Japanese calendar, so year specifiers give the era year and
            ' "gg" gives the era name. The single-character handling matches FormatDate.
            Dim culture As New Globalization.CultureInfo("ja-JP", False)
            culture.DateTimeFormat.Calendar = New Globalization.JapaneseCalendar()
            result = dateValue.ToString(DateFormat, culture)
        Else
            result = ThatsNull(o)
        End If
        ' The y-to-e substitution happens after formatting, so it does not change result. It also
        ' leaves the leading "仮" in place for the check that follows.
        DateFormat = DateFormat.Replace("y", "e")
        CompareFormat("FormatDateWareki", result, o, DateFormat)
        If b仮追加 AndAlso DateFormat.StartsWith("仮") AndAlso IsDate(o) Then
            result = result.Substring(1)
        End If

        If Err.Number <> 0 Then Err.Clear()

        Return result
    End Function

    Private Sub CompareFormat(ByVal MethodName As String, ByVal result As String, ByVal o As Object, ByVal ZeroFormat As String)
    End Sub


    Friend Function ATrim(ByVal s As String) As String
        Return ThatsNull(s).Replace(ChrW(&H3000), "").Replace(" ", "")
    End Function


End Module
