Option Strict Off
Option Explicit On

''' <summary>
''' PDF object layer and the globals of one run. Byte positions named ...B are 0-based offsets in
''' gbPdfFile unless a function says 1-based (InStrB, GetPosCurrentObj). Dictionary text is held
''' one character per byte (Latin-1), so it maps back to the file bytes unchanged.
''' </summary>
Friend Module mdlPdf

#Region "グローバル変数"
    Friend gclsPdf As ClassPdf
    Friend gclsDecrypt As ClassDecrypt
    Friend gfrmParent As System.Windows.Forms.Form

    Friend gbStaffMode As Boolean
    Friend gbOutputLine As Boolean
    Friend gbOutputStream As Boolean
    Friend gbStopPdf As Boolean
    Friend gbDebugMultiBookAutoSelect As Boolean
    Friend gbDebugAnlizePageAutoSelect As Boolean
    Friend gsMLAppPath As String = ""
    Friend gsAppPath As String = ""
    Friend gsConvertPackageName As String = ""
    Friend gsConvertSpecialName As String = ""
    Friend gsPdfFileNameOriginal As String = ""
    Friend gsPdfFileNames() As String
    Friend glAnalyzePageBegin As Integer
    Friend glAnalyzePageEnd As Integer
    Friend gnOutputStreamFileNumber As Integer

    '.def ;INITVALUE settings (LoadPdfDefInitValue)
    Friend gbInitValueGetLine As Boolean
    Friend gcInitValueLineYUp As Decimal
    Friend gcInitValueLineXLeft As Decimal
    Friend gbInitValueDeleteTjTrimNull As Boolean
    Friend gbInitValueDeleteTjSamePoint As Boolean
    Friend gsInitValueDeleteTjWord As String = ""
    Friend gbInitValueDeleteTjNullChar As Boolean
    Friend gbInitValueDeleteTjCrLf As Boolean
    Friend gbInitValueCheckMultiDoc As Boolean
    Friend glInitValueRoundTjY As Integer = -1
    Friend glInitValueRotate As Integer
    Friend gbInitValuePreCheckRangeBody As Boolean
    Friend gbInitValueCheckRangePaintWhite As Boolean
    Friend gwInitValueHorizontalLineXLonger As Double = 0.5
    Friend gcInitValueIntensiveRoundY As Decimal
    Friend gbInitValueAskAnalyzePage As Boolean
    Friend gbInitValueCmapDontAdd As Boolean
    Friend gbInitValueNotDeleteCrAfterSpace As Boolean
    Friend gbInitValueAnalyzeAsGrid As Boolean
    Friend gbInitValueAnalyzeAsGridNotTrim As Boolean
    Friend gbInitValueAnalyzeAsGridCheckHrzX As Boolean
    Friend gwInitValueDontGetLineLength As Double = 25
    Friend gcInitValueAnalyzeRowHLineSpanY As Decimal = 2
    Friend gsInitValueFiles() As String = {""}
    Friend gsGaijiConvert(,) As String = New String(1, 0) {}

    'PDF state
    Friend gbPdfFile() As Byte
    Friend gtObj() As GTypeObj
    Friend gvPages() As Object
    Friend gcStream As Object
    Friend gbEncryptFile As Boolean
    Friend gbDecryptAesMode As Boolean
    Friend gdicPosTrailer As New List(Of Integer)
    Friend gdicPosStartXref As New List(Of Integer)
    Friend gdicPosEOF As New List(Of Integer)
    Friend lPageCount As Integer
    Friend glCurrentPageNumber As Integer
    Friend glCurrentPageObjID As Integer
    Friend mlAfterCalcPage As Integer
    Friend mlPageObjId As Integer
    Friend glCmapIdentityHCount As Integer
    Friend glCmapNoneToUnicodeCount As Integer
    Friend geCmapIDLoadedAdobeJapan1UCS2 As genmCmap
#End Region

#Region "構造体"
    ''' <summary>
    ''' One indirect object (indexed by its id), the trailer, or a dictionary written inline in
    ''' another object (added at the end of gtObj when a caller asks for it).
    ''' </summary>
    Friend Structure GTypeObj
        Dim Exist As Boolean
        Dim StartPosB As Integer
        Dim Dic As String
        Dim DicBinary() As Byte
        Dim Compile As Boolean
        Dim StreamLenB As Integer
        Dim Zokusei() As GTypeZokusei
        Friend Sub Init()
            Exist = False
            StartPosB = -1
            Dic = ""
            DicBinary = New Byte() {0}
            Compile = False
            StreamLenB = 0
            Zokusei = Nothing
        End Sub
    End Structure

    ''' <summary>One key of a dictionary: Name with its "/" and the parsed value.</summary>
    Friend Structure GTypeZokusei
        Dim Name As String
        Dim Value As Object
    End Structure
#End Region

    Private ReadOnly mencLatin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)

    ''' <summary>Errors are noted and processing goes on (callers run under On Error Resume Next).</summary>
    Friend Sub ShowError()
        If Err.Number <> 0 Then
            Trace.WriteLine("EldeBexLpPdf2023: " & Err.Number & " " & Err.Description)
        End If
    End Sub

#Region "バイト検索"
    Friend Function InStrB(ByVal bTarget() As Byte, ByVal sFind As String) As Integer
        Return InStrB(1, bTarget, sFind)
    End Function

    ''' <summary>1-based position of sFind at or after lStart, 0 when absent.</summary>
    Friend Function InStrB(ByVal lStart As Integer, ByVal bTarget() As Byte, ByVal sFind As String) As Integer
        If bTarget Is Nothing OrElse String.IsNullOrEmpty(sFind) Then Return 0
        Dim bFind() As Byte = mencLatin1.GetBytes(sFind)
        Dim i As Integer
        Dim j As Integer
        If lStart < 1 Then lStart = 1
        For i = lStart - 1 To bTarget.Length - bFind.Length
            i = Array.IndexOf(bTarget, bFind(0), i)
            If i < 0 OrElse i > bTarget.Length - bFind.Length Then Exit For
            For j = 1 To bFind.Length - 1
                If bTarget(i + j) <> bFind(j) Then Exit For
            Next
            If j >= bFind.Length Then Return i + 1
        Next
        Return 0
    End Function

    Private Function InStrRevB(ByVal bTarget() As Byte, ByVal sFind As String) As Integer
        Dim bFind() As Byte = mencLatin1.GetBytes(sFind)
        Dim i As Integer
        Dim j As Integer
        For i = bTarget.Length - bFind.Length To 0 Step -1
            For j = 0 To bFind.Length - 1
                If bTarget(i + j) <> bFind(j) Then Exit For
            Next
            If j >= bFind.Length Then Return i + 1
        Next
        Return 0
    End Function

    ''' <summary>Offset of the newest cross-reference section (the number after the last "startxref"), -1 when none.</summary>
    Friend Function GetFirstXrefPosB(ByVal bPdfFile() As Byte) As Integer
        ' GetMainKeywordPos has listed the 1-based positions of every "startxref".
        Dim lPos As Integer = If(gdicPosStartXref.Count > 0, gdicPosStartXref(gdicPosStartXref.Count - 1), InStrRevB(bPdfFile, "startxref"))
        If lPos <= 0 Then Return -1
        Dim s As String = Trim$(PosToLineB(bPdfFile, GetPosNextLineB(bPdfFile, lPos - 1)))
        If IsNumeric(s) Then
            Dim l As Integer = CInt(s)
            If l >= 0 AndAlso l < bPdfFile.Length Then Return l
        End If
        Return -1
    End Function

    ''' <summary>Start of the line after the one holding lPosB; -1 at the end of the data.</summary>
    Friend Function GetPosNextLineB(ByVal bPdfFile() As Byte, ByVal lPosB As Integer) As Integer
        If lPosB < 0 OrElse bPdfFile Is Nothing Then Return -1
        Dim i As Integer = lPosB
        Do While i < bPdfFile.Length AndAlso bPdfFile(i) <> 13 AndAlso bPdfFile(i) <> 10
            i += 1
        Loop
        If i >= bPdfFile.Length Then Return -1
        If bPdfFile(i) = 13 AndAlso i + 1 < bPdfFile.Length AndAlso bPdfFile(i + 1) = 10 Then i += 1
        i += 1
        ' The buffer ends with one spare zero byte.
        If i >= bPdfFile.Length - 1 Then Return -1
        Return i
    End Function

    ''' <summary>The text of the line starting at lPosB, without its end of line.</summary>
    Friend Function PosToLineB(ByVal bPdfFile() As Byte, ByVal lPosB As Integer) As String
        If lPosB < 0 OrElse bPdfFile Is Nothing OrElse lPosB >= bPdfFile.Length Then Return ""
        Dim i As Integer = lPosB
        Do While i < bPdfFile.Length AndAlso bPdfFile(i) <> 13 AndAlso bPdfFile(i) <> 10
            i += 1
        Loop
        Return mencLatin1.GetString(bPdfFile, lPosB, i - lPosB)
    End Function

    ''' <summary>The object id when sText (from 1-based lStart) is exactly an "id gen obj" header, else 0.</summary>
    Friend Function CheckObjectID(ByVal sText As String, ByVal lStart As Integer) As Integer
        If sText Is Nothing OrElse lStart > Len(sText) Then Return 0
        Dim m = Text.RegularExpressions.Regex.Match(Mid(sText, lStart), "^(\d+)[ \t\r\n]+(\d+)[ \t\r\n]*obj(?![A-Za-z])")
        If Not m.Success Then Return 0
        Return CInt(m.Groups(1).Value)
    End Function

    ''' <summary>1-based position of the "id gen obj" header of the object that holds 1-based lPos.</summary>
    Friend Function GetPosCurrentObj(ByVal bPdfFile() As Byte, ByVal lPos As Integer) As Integer
        Dim i As Integer
        For i = Math.Min(lPos - 1, bPdfFile.Length - 3) To 0 Step -1
            If bPdfFile(i) = Asc("o") AndAlso bPdfFile(i + 1) = Asc("b") AndAlso bPdfFile(i + 2) = Asc("j") Then
                Dim lStart As Integer = i - 1
                Do While lStart >= 0 AndAlso (Char.IsDigit(ChrW(bPdfFile(lStart))) OrElse bPdfFile(lStart) = 32 OrElse bPdfFile(lStart) = 9)
                    lStart -= 1
                Loop
                lStart += 1
                Do While lStart < i AndAlso Not Char.IsDigit(ChrW(bPdfFile(lStart)))
                    lStart += 1
                Loop
                If CheckObjectID(mencLatin1.GetString(bPdfFile, lStart, i + 3 - lStart), 1) > 0 Then
                    Return lStart + 1
                End If
            End If
        Next
        Return 0
    End Function
#End Region

#Region "トークンと値"
    ''' <summary>PDF token scanner (PdfPig) over lLen bytes of bData from lStart.</summary>
    Private Function NewScanner(ByVal bData() As Byte, ByVal lStart As Integer, ByVal lLen As Integer) As UglyToad.PdfPig.Tokenization.Scanner.CoreTokenScanner
        Return New UglyToad.PdfPig.Tokenization.Scanner.CoreTokenScanner(New UglyToad.PdfPig.Core.MemoryInputBytes(New ReadOnlyMemory(Of Byte)(bData, lStart, lLen)),
                                                                      False, New UglyToad.PdfPig.Core.StackDepthGuard(256), UglyToad.PdfPig.Tokenization.Scanner.ScannerScope.None, Nothing, True)
    End Function

    ''' <summary>
    ''' The first token at or after lStartPosB that is not part of an object header ("id gen obj")
    ''' or "trailer"; lTokenStart and lTokenEnd give its byte range.
    ''' </summary>
    Private Function ReadBodyToken(ByVal bPdfFile() As Byte, ByVal lStartPosB As Integer, ByRef lTokenStart As Integer, ByRef lTokenEnd As Integer) As PdfTokens.IToken
        If bPdfFile Is Nothing OrElse lStartPosB < 0 OrElse lStartPosB >= bPdfFile.Length Then Return Nothing
        Try
            Dim sc = NewScanner(bPdfFile, lStartPosB, bPdfFile.Length - lStartPosB)
            Do While sc.MoveNext()
                Dim t As PdfTokens.IToken = sc.CurrentToken
                If TypeOf t Is PdfTokens.NumericToken Then Continue Do
                If TypeOf t Is PdfTokens.OperatorToken Then
                    Dim s As String = DirectCast(t, PdfTokens.OperatorToken).Data
                    If s = "obj" OrElse s = "trailer" Then Continue Do
                End If
                lTokenStart = lStartPosB + CInt(sc.CurrentTokenStart)
                lTokenEnd = lStartPosB + CInt(sc.CurrentPosition)
                Return t
            Loop
        Catch ex As Exception
            Trace.WriteLine("EldeBexLpPdf2023 token at " & lStartPosB & ": " & ex.Message)
        End Try
        Return Nothing
    End Function

    Private Function ParseDic(ByVal sDic As String) As GTypeZokusei()
        Dim lStart As Integer, lEnd As Integer
        Return DicToZokusei(TryCast(ReadBodyToken(mencLatin1.GetBytes(sDic & " "), 0, lStart, lEnd), PdfTokens.DictionaryToken))
    End Function

    Private Function DicToZokusei(ByVal dicToken As PdfTokens.DictionaryToken) As GTypeZokusei()
        If dicToken Is Nothing Then Return New GTypeZokusei() {}
        Return dicToken.Data.Select(Function(kv) New GTypeZokusei With {.Name = "/" & kv.Key, .Value = kv.Value}).ToArray()
    End Function

    ''' <summary>Text of the first dictionary at or after lStartPosB, skipping an object header or "trailer".</summary>
    Friend Function GetDic(ByVal bPdfFile() As Byte, ByVal lStartPosB As Integer, ByRef bDicBinary() As Byte) As String
        Dim lStart As Integer, lEnd As Integer
        bDicBinary = New Byte() {0}
        If Not TypeOf ReadBodyToken(bPdfFile, lStartPosB, lStart, lEnd) Is PdfTokens.DictionaryToken Then Return ""
        bDicBinary = New Byte(lEnd - lStart - 1) {}
        Array.Copy(bPdfFile, lStart, bDicBinary, 0, bDicBinary.Length)
        Return mencLatin1.GetString(bDicBinary)
    End Function

    ''' <summary>Top-level keys and values of a dictionary as text, in order: "/Prev", "123", ...</summary>
    Friend Function GetDicSplit(ByVal sDic As String) As String()
        Dim lst As New List(Of String)
        If sDic Is Nothing Then Return lst.ToArray()
        For Each z As GTypeZokusei In ParseDic(sDic)
            lst.Add(z.Name)
            lst.Add(ThatsNull(TokenToText(z.Value)))
        Next
        Return lst.ToArray()
    End Function

    Friend Function GetDicSplitBinary(ByVal bDic() As Byte) As String()
        If bDic Is Nothing Then Return New String() {}
        Return GetDicSplit(mencLatin1.GetString(bDic))
    End Function

    ''' <summary>A token as the text callers compare: "/Name", "12", "3 0 R", "(text)", "&lt;hex&gt;".</summary>
    Private Function TokenToText(ByVal vToken As Object) As Object
        If TypeOf vToken Is PdfTokens.NameToken Then Return "/" & DirectCast(vToken, PdfTokens.NameToken).Data
        If TypeOf vToken Is PdfTokens.NumericToken Then Return DirectCast(vToken, PdfTokens.NumericToken).Data.ToString(Globalization.CultureInfo.InvariantCulture)
        If TypeOf vToken Is PdfTokens.IndirectReferenceToken Then
            Dim r = DirectCast(vToken, PdfTokens.IndirectReferenceToken).Data
            Return r.ObjectNumber & " " & r.Generation & " R"
        End If
        If TypeOf vToken Is PdfTokens.HexToken Then Return "<" & DirectCast(vToken, PdfTokens.HexToken).GetHexString() & ">"
        If TypeOf vToken Is PdfTokens.StringToken Then Return "(" & DirectCast(vToken, PdfTokens.StringToken).Data & ")"
        If TypeOf vToken Is PdfTokens.BooleanToken Then Return If(DirectCast(vToken, PdfTokens.BooleanToken).Data, "true", "false")
        If TypeOf vToken Is PdfTokens.NullToken Then Return Nothing
        If TypeOf vToken Is PdfTokens.OperatorToken Then Return DirectCast(vToken, PdfTokens.OperatorToken).Data
        Return vToken
    End Function

    ''' <summary>Parses the dictionary of gtObj(lObjId) once.</summary>
    Private Function CompileObj(ByVal lObjId As Integer) As Boolean
        If gtObj Is Nothing OrElse lObjId < 0 OrElse lObjId > UBound(gtObj) Then Return False
        If gtObj(lObjId).Compile Then Return True
        If String.IsNullOrEmpty(gtObj(lObjId).Dic) Then
            ' Offset 0 is the file header, so no object starts there (an unset slot).
            If gtObj(lObjId).StartPosB <= 0 Then Return False
            gtObj(lObjId).Dic = GetDic(gbPdfFile, gtObj(lObjId).StartPosB, gtObj(lObjId).DicBinary)
        End If
        gtObj(lObjId).Zokusei = ParseDic(gtObj(lObjId).Dic)
        gtObj(lObjId).Compile = True
        Return True
    End Function

    Private Function FindKey(ByVal lObjId As Integer, ByVal sKey As String, ByRef lIndex As Integer) As Boolean
        If Not CompileObj(lObjId) Then Return False
        Dim z() As GTypeZokusei = gtObj(lObjId).Zokusei
        For lIndex = 0 To z.Length - 1
            If z(lIndex).Name = sKey Then Return True
        Next
        Return False
    End Function

    ''' <summary>The value written directly after "id gen obj" (for a number or array held as its own object).</summary>
    Private Function GetObjBodyValue(ByVal lObjId As Integer) As Object
        If gtObj Is Nothing OrElse lObjId < 0 OrElse lObjId > UBound(gtObj) OrElse gtObj(lObjId).StartPosB <= 0 Then Return Nothing
        Dim lStart As Integer, lEnd As Integer
        Return ReadBodyToken(gbPdfFile, gtObj(lObjId).StartPosB, lStart, lEnd)
    End Function

    ''' <summary>Turns a token into what callers get; an inline dictionary becomes an object of its own.</summary>
    Private Function ToCallerValue(ByVal vToken As Object) As Object
        If vToken Is Nothing Then Return Nothing
        If TypeOf vToken Is PdfTokens.DictionaryToken Then
            Dim d As PdfTokens.DictionaryToken = DirectCast(vToken, PdfTokens.DictionaryToken)
            Dim l As Integer = gtObj.Length
            ReDim Preserve gtObj(l)
            gtObj(l).Init()
            gtObj(l).Exist = True
            gtObj(l).Dic = d.ToString()
            gtObj(l).DicBinary = mencLatin1.GetBytes(gtObj(l).Dic)
            gtObj(l).Zokusei = DicToZokusei(d)
            gtObj(l).Compile = True
            Return l & " 0 R"
        End If
        If TypeOf vToken Is PdfTokens.ArrayToken Then
            Dim a = DirectCast(vToken, PdfTokens.ArrayToken).Data
            ' A one-element array is handed back as its element.
            If a.Count = 1 Then Return ToCallerValue(a(0))
            ' Arrays keep one spare slot after the last element.
            Dim r(a.Count) As Object
            For i As Integer = 0 To a.Count - 1
                r(i) = ToCallerValue(a(i))
            Next
            Return r
        End If
        Return TokenToText(vToken)
    End Function

    ''' <summary>Value at a key path such as "/Resources/Font"; references in the path are followed.</summary>
    Private Function GetPathValue(ByVal lObjId As Integer, ByVal sPath As String, ByRef lOwnerId As Integer, ByRef lOwnerIndex As Integer) As Object
        Dim sKeys() As String = Split(Mid(sPath, 2), "/")
        Dim k As Integer
        Dim lIndex As Integer
        Dim v As Object = Nothing
        For k = 0 To UBound(sKeys)
            If Not FindKey(lObjId, "/" & sKeys(k), lIndex) Then Return Nothing
            lOwnerId = lObjId
            lOwnerIndex = lIndex
            v = gtObj(lObjId).Zokusei(lIndex).Value
            If TypeOf v Is PdfTokens.IndirectReferenceToken OrElse (TypeOf v Is String AndAlso RtoID(v) >= 0) Then
                Dim lRef As Integer = RtoID(TokenToText(v))
                If k < UBound(sKeys) Then
                    lObjId = lRef
                Else
                    ' A reference to a number or an array is read through; one to a dictionary stays a reference.
                    If Not CompileObj(lRef) OrElse gtObj(lRef).Dic = "" Then
                        Dim vBody As Object = GetObjBodyValue(lRef)
                        If vBody IsNot Nothing AndAlso Not TypeOf vBody Is PdfTokens.DictionaryToken Then
                            lOwnerId = -1
                            Return vBody
                        End If
                    End If
                End If
            ElseIf TypeOf v Is PdfTokens.DictionaryToken Then
                If k < UBound(sKeys) Then
                    ' Keep the inline dictionary as an object so the walk can go on.
                    Dim sRef As String = ToCallerValue(v)
                    gtObj(lOwnerId).Zokusei(lOwnerIndex).Value = sRef
                    lObjId = RtoID(sRef)
                End If
            ElseIf k < UBound(sKeys) Then
                Return Nothing
            End If
        Next
        Return v
    End Function

    ''' <summary>
    ''' Value of sKeyPath in object lObjId: Nothing when absent, "id gen R" for references and
    ''' dictionaries, an array (with one spare slot) for arrays of two or more, otherwise the text.
    ''' </summary>
    Friend Function CalcZokuseiValue(ByVal lObjId As Integer, ByVal sKeyPath As String, ByVal lLevel As Integer) As Object
        On Error Resume Next
        Dim lOwnerId As Integer = -1
        Dim lOwnerIndex As Integer
        Dim v As Object = GetPathValue(lObjId, sKeyPath, lOwnerId, lOwnerIndex)
        CalcZokuseiValue = Nothing
        If v Is Nothing Then Exit Function
        If TypeOf v Is PdfTokens.DictionaryToken AndAlso lOwnerId >= 0 Then
            Dim sRef As String = ToCallerValue(v)
            gtObj(lOwnerId).Zokusei(lOwnerIndex).Value = sRef
            CalcZokuseiValue = sRef
        Else
            CalcZokuseiValue = ToCallerValue(v)
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>CalcZokuseiValue, looking up the /Parent chain for inherited keys.</summary>
    Friend Function CalcZokuseiValueParent(ByVal lObjId As Integer, ByVal sKeyPath As String, ByVal lLevel As Integer) As Object
        Dim v As Object
        Dim lDepth As Integer
        For lDepth = 0 To 63
            v = CalcZokuseiValue(lObjId, sKeyPath, lLevel)
            If v IsNot Nothing Then Return v
            lObjId = RtoID(CalcZokuseiValue(lObjId, "/Parent", lLevel))
            If lObjId < 0 Then Exit For
        Next
        Return Nothing
    End Function

    ''' <summary>CalcZokuseiValue that always gives an array with one spare slot, even for one value.</summary>
    Friend Function CalcZokuseiValueArray(ByVal lObjId As Integer, ByVal sKeyPath As String, ByVal lLevel As Integer) As Object
        Dim v As Object = CalcZokuseiValue(lObjId, sKeyPath, lLevel)
        If v Is Nothing Then Return New Object() {Nothing}
        If IsArray(v) Then Return v
        Return New Object() {v, Nothing}
    End Function

    ''' <summary>Object id of an "id gen R" reference, -1 otherwise.</summary>
    Friend Function RtoID(ByVal v As Object) As Integer
        If v Is Nothing OrElse IsArray(v) Then Return -1
        Dim s() As String = Split(Trim(CStr(v)), " ")
        If s.Length = 3 AndAlso s(2) = "R" AndAlso IsNumeric(s(0)) Then Return CInt(s(0))
        Return -1
    End Function

    ''' <summary>Keys of an object's dictionary, with one spare slot at the end.</summary>
    Friend Function GetZokusei(ByVal lObjId As Integer) As GTypeZokusei()
        Dim r() As GTypeZokusei
        If CompileObj(lObjId) Then
            Dim z() As GTypeZokusei = gtObj(lObjId).Zokusei
            ReDim r(z.Length)
            Array.Copy(z, r, z.Length)
        Else
            ReDim r(0)
        End If
        Return r
    End Function

    ''' <summary>The bytes of a string value, e.g. /O and /U of /Encrypt.</summary>
    Friend Function GetZokuseiValueBinary(ByRef tObj() As GTypeObj, ByVal lObjId As Integer, ByVal sKey As String) As Byte()
        Dim lIndex As Integer
        If Not FindKey(lObjId, sKey, lIndex) Then Return New Byte() {}
        Dim v As Object = tObj(lObjId).Zokusei(lIndex).Value
        If TypeOf v Is PdfTokens.HexToken Then Return DirectCast(v, PdfTokens.HexToken).Memory.ToArray()
        If TypeOf v Is PdfTokens.StringToken Then Return DirectCast(v, PdfTokens.StringToken).GetBytes()
        Return New Byte() {}
    End Function

    ''' <summary>
    ''' First Form XObject named in the /Resources/XObject dictionary lXObjectDicId (or the first
    ''' entry when none is a Form).
    ''' </summary>
    Friend Function GetXObjectID(ByVal lXObjectDicId As Integer, ByRef lXObjectId As Integer, ByRef sXObjectName As String) As Boolean
        Dim z() As GTypeZokusei = GetZokusei(lXObjectDicId)
        Dim i As Integer
        Dim lFirst As Integer = -1
        For i = 0 To z.Length - 2
            Dim l As Integer = RtoID(CalcZokuseiValue(lXObjectDicId, z(i).Name, 0))
            If l >= 0 Then
                If ThatsNull(CalcZokuseiValue(l, "/Subtype", 0)) = "/Form" Then
                    lXObjectId = l
                    sXObjectName = z(i).Name
                    Return True
                End If
                If lFirst < 0 Then
                    lFirst = i
                    lXObjectId = l
                    sXObjectName = z(i).Name
                End If
            End If
        Next
        Return lFirst >= 0
    End Function

    ''' <summary>Sets mlPageObjId to the object id of page lPageNo (1-based), -1 when out of range.</summary>
    Friend Sub GetPageObjIdSub(ByRef vPages() As Object, ByVal lPageNo As Integer)
        mlPageObjId = -1
        If vPages Is Nothing Then Exit Sub
        If lPageNo >= 1 AndAlso lPageNo <= UBound(vPages) Then
            If IsNumeric(vPages(lPageNo)) Then
                mlPageObjId = CInt(vPages(lPageNo))
            Else
                mlPageObjId = RtoID(vPages(lPageNo))
            End If
        End If
    End Sub
#End Region

#Region "ストリーム"
    ''' <summary>
    ''' Decoded data of stream object lObjId: decrypted when the file is encrypted, then run through
    ''' its /Filter list. Gives an empty array when the object has no stream.
    ''' </summary>
    Friend Sub GetStream(ByVal lObjId As Integer, ByRef bData() As Byte)
        bData = New Byte() {}
        Try
            If Not CompileObj(lObjId) OrElse gtObj(lObjId).Dic = "" Then Exit Sub
            Dim lPos As Integer = gtObj(lObjId).StartPosB
            If lPos <= 0 Then Exit Sub
            Dim lDic As Integer = InStrB(lPos + 1, gbPdfFile, "<<") - 1
            If lDic < 0 Then Exit Sub
            Dim lStream As Integer = InStrB(lDic + gtObj(lObjId).DicBinary.Length, gbPdfFile, "stream")
            If lStream <= 0 Then Exit Sub
            ' Only white space may stand between the dictionary and "stream".
            If mencLatin1.GetString(gbPdfFile, lDic + gtObj(lObjId).DicBinary.Length, lStream - 1 - (lDic + gtObj(lObjId).DicBinary.Length)).Trim() <> "" Then Exit Sub
            Dim lData As Integer = lStream - 1 + 6
            If gbPdfFile(lData) = 13 Then lData += 1
            If gbPdfFile(lData) = 10 Then lData += 1

            Dim lLen As Integer = -1
            Dim vLen As Object = CalcZokuseiValue(lObjId, "/Length", 0)
            If IsNumeric(vLen) Then lLen = CInt(vLen)
            If lLen < 0 OrElse lData + lLen > gbPdfFile.Length OrElse Not IsEndStream(lData + lLen) Then
                Dim lEnd As Integer = InStrB(lData + 1, gbPdfFile, "endstream") - 1
                If lEnd < 0 Then Exit Sub
                lLen = lEnd - lData
                If lLen > 0 AndAlso gbPdfFile(lData + lLen - 1) = 10 Then lLen -= 1
                If lLen > 0 AndAlso gbPdfFile(lData + lLen - 1) = 13 Then lLen -= 1
            End If
            gtObj(lObjId).StreamLenB = lLen
            Dim b(lLen - 1) As Byte
            Array.Copy(gbPdfFile, lData, b, 0, lLen)

            If gbEncryptFile AndAlso gclsDecrypt IsNot Nothing AndAlso ThatsNull(CalcZokuseiValue(lObjId, "/Type", 0)) <> "/XRef" Then
                b = gclsDecrypt.DecryptData(b, lObjId, GetObjGeneration(lObjId), gbDecryptAesMode)
            End If

            b = DecodeFilters(lObjId, b)
            bData = b

            If gbOutputStream Then WriteOutputStream(bData)
        Catch ex As Exception
            Trace.WriteLine("EldeBexLpPdf2023 GetStream " & lObjId & ": " & ex.Message)
        End Try
    End Sub

    Private Function IsEndStream(ByVal lPos As Integer) As Boolean
        Do While lPos < gbPdfFile.Length AndAlso (gbPdfFile(lPos) = 13 OrElse gbPdfFile(lPos) = 10 OrElse gbPdfFile(lPos) = 32)
            lPos += 1
        Loop
        Return InStrB(lPos + 1, gbPdfFile, "endstream") = lPos + 1
    End Function

    Private Function GetObjGeneration(ByVal lObjId As Integer) As Integer
        Dim s As String = PosToLineB(gbPdfFile, gtObj(lObjId).StartPosB)
        Dim m = Text.RegularExpressions.Regex.Match(s, "^\s*\d+\s+(\d+)\s+obj")
        If m.Success Then Return CInt(m.Groups(1).Value)
        Return 0
    End Function

    Private Sub WriteOutputStream(ByVal bData() As Byte)
        Try
            If gnOutputStreamFileNumber <= 0 Then Exit Sub
            If FileAttr(gnOutputStreamFileNumber) = OpenMode.Binary Then
                FilePut(gnOutputStreamFileNumber, bData)
            Else
                PrintLine(gnOutputStreamFileNumber, Text.Encoding.GetEncoding(932).GetString(bData))
            End If
        Catch
            Err.Clear()
        End Try
    End Sub

    ''' <summary>Runs the data through the stream's /Filter list (PdfPig's filters); /Filter and /DecodeParms may be references.</summary>
    Private Function DecodeFilters(ByVal lObjId As Integer, ByVal bData() As Byte) As Byte()
        Dim lIndex As Integer
        If Not FindKey(lObjId, "/Filter", lIndex) Then Return bData
        Dim dic As New Dictionary(Of PdfTokens.NameToken, PdfTokens.IToken)
        For Each z As GTypeZokusei In gtObj(lObjId).Zokusei
            Dim v As Object = z.Value
            If TypeOf v Is PdfTokens.IndirectReferenceToken AndAlso (z.Name = "/Filter" OrElse z.Name = "/DecodeParms") Then
                v = GetObjBodyValue(RtoID(TokenToText(v)))
            End If
            If TypeOf v Is PdfTokens.IToken Then dic(PdfTokens.NameToken.Create(Mid(z.Name, 2))) = DirectCast(v, PdfTokens.IToken)
        Next
        Dim d As New PdfTokens.DictionaryToken(dic)
        Dim provider = UglyToad.PdfPig.Filters.DefaultFilterProvider.Instance
        Dim filters = provider.GetFilters(d)
        Dim m As New Memory(Of Byte)(bData)
        For i As Integer = 0 To filters.Count - 1
            m = filters(i).Decode(m, d, provider, i)
        Next
        Return m.ToArray()
    End Function
#End Region

End Module
