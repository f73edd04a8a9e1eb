Option Strict Off
Option Explicit On

''' <summary>
''' The tables of one CMap: code to CID (a CMap file or embedded /Encoding stream: cidchar and
''' cidrange) and CID or code to Unicode (a ToUnicode stream or a bf file: bfchar and bfrange).
''' Char tables hold the source value in row 0 of the index and the target text; range tables
''' hold first and last source value in rows 0 and 1 and the target of the first.
''' </summary>
Partial Friend Class ClassCmap

    ''' <summary>
    ''' These names are set only when LoadBfFile or LoadCmapFile actually reads a file; stream loads
    ''' and AddCmapFile leave them unchanged.
    ''' </summary>
    Private msBFFileName As String = ""
    Private msCMapFileName As String = ""

    Friend ReadOnly Property BFFileName() As String
        Get
            Return msBFFileName
        End Get
    End Property

    Friend ReadOnly Property CMapFileName() As String
        Get
            Return msCMapFileName
        End Get
    End Property

    ''' <summary>
    ''' Each property returns the held array itself rather than a copy, so a caller that changes an
    ''' element changes what the lookups below find.
    ''' </summary>
    Friend ReadOnly Property ArrayCidToUnicodeChar() As String()
        Get
            Return msCidToUnicodeChar
        End Get
    End Property
    Friend ReadOnly Property ArrayCidToUnicodeCharIndex() As Integer(,)
        Get
            Return mlCidToUnicodeCharIndex
        End Get
    End Property
    Friend ReadOnly Property ArrayCidToUnicodeRange() As String()
        Get
            Return msCidToUnicodeRange
        End Get
    End Property
    Friend ReadOnly Property ArrayCidToUnicodeRangeIndex() As Integer(,)
        Get
            Return mlCidToUnicodeRangeIndex
        End Get
    End Property
    Friend ReadOnly Property ArraySourceToCidChar() As String()
        Get
            Return msSourceToCidChar
        End Get
    End Property
    Friend ReadOnly Property ArraySourceToCidCharIndex() As Integer(,)
        Get
            Return mlSourceToCidCharIndex
        End Get
    End Property
    Friend ReadOnly Property ArraySourceToCidRange() As String()
        Get
            Return msSourceToCidRange
        End Get
    End Property
    Friend ReadOnly Property ArraySourceToCidRangeIndex() As Integer(,)
        Get
            Return mlSourceToCidRangeIndex
        End Get
    End Property

#Region "読込み"
    ''' <summary>
    ''' The Load methods replace the Unicode or CID tables, while the Add methods merge into them;
    ''' the Bf methods fill the Unicode tables and the Cmap methods the CID tables.
    ''' </summary>
    Friend Sub LoadBfStream(ByVal bStream() As Byte)
        ReadCmap(bStream, True, False)
    End Sub

    Friend Sub AddBfStream(ByVal bStream() As Byte)
        ReadCmap(bStream, True, True)
    End Sub

    Friend Sub LoadCmapStream(ByVal bStream() As Byte)
        ReadCmap(bStream, False, False)
    End Sub

    Friend Sub LoadBfFile(ByVal sFileName As String)
        ' A missing file is ignored, and the tables and file name stay as they were.
        If Not IO.File.Exists(sFileName) Then Exit Sub
        ReadCmap(IO.File.ReadAllBytes(sFileName), True, False)
        msBFFileName = sFileName
    End Sub

    Friend Sub LoadCmapFile(ByVal sFileName As String)
        If Not IO.File.Exists(sFileName) Then Exit Sub
        ReadCmap(IO.File.ReadAllBytes(sFileName), False, False)
        msCMapFileName = sFileName
    End Sub

    Friend Sub AddCmapFile(ByVal sFileName As String)
        If Not IO.File.Exists(sFileName) Then Exit Sub
        ReadCmap(IO.File.ReadAllBytes(sFileName), False, True)
    End Sub

    ''' <summary>
    ''' Reads the char and range sections of a CMap into the Unicode tables (bBf) or the CID tables.
    ''' With bAdd the entries join the tables already held; otherwise they replace them.
    ''' </summary>
    Private Sub ReadCmap(ByVal bStream() As Byte, ByVal bBf As Boolean, ByVal bAdd As Boolean)
        ' A Nothing stream leaves every table untouched, even when replacement was asked for.
        If bStream Is Nothing Then Exit Sub
        ' Code page 28591 maps each byte to the char of the same value, so binary stream bytes
        ' turn into text one to one.
        Dim sText As String = Text.Encoding.GetEncoding(28591).GetString(bStream)
        Dim lChar As New List(Of KeyValuePair(Of Integer, String))
        Dim lRange As New List(Of Tuple(Of Integer, Integer, String))
        Dim t As List(Of String) = CmapTokens(sText)
        Dim i As Integer = 0
        Dim sMode As String = ""
        Do While i < t.Count
            Select Case t(i)
                Case "beginbfchar", "begincidchar"
                    sMode = "char"
                Case "beginbfrange", "begincidrange"
                    sMode = "range"
                Case "endbfchar", "endcidchar", "endbfrange", "endcidrange"
                    sMode = ""
                Case Else
                    ' In a char section a "<hex>" token is the source and the next token is the
                    ' target, so i is moved past the target; other tokens are skipped. For
                    ' example, "<0041> 17" stores key 65 with target "17".
                    If sMode = "char" AndAlso i + 1 < t.Count AndAlso t(i).StartsWith("<") Then
                        lChar.Add(New KeyValuePair(Of Integer, String)(HexValue(t(i)), TargetText(t(i + 1), bBf)))
                        i += 1
                    ElseIf sMode = "range" AndAlso i + 2 < t.Count AndAlso t(i).StartsWith("<") Then
                        Dim lLo As Integer = HexValue(t(i))
                        Dim lHi As Integer = HexValue(t(i + 1))
                        ' With an array, "<0010> <0012> [<0041> <0042> <0043>]" becomes three char
                        ' entries 16, 17 and 18, counted by the array items rather than by lHi.
                        If t(i + 2) = "[" Then
                            ' An array gives each code its own target.
                            i += 3
                            Dim n As Integer = 0
                            ' The loop stops on "]", and the i += 1 at the end of the outer loop
                            ' steps past it.
                            Do While i < t.Count AndAlso t(i) <> "]"
                                lChar.Add(New KeyValuePair(Of Integer, String)(lLo + n, TargetText(t(i), bBf)))
                                n += 1
                                i += 1
                            Loop
                        Else
                            ' A plain range keeps first, last and the first target; i += 2 here
                            ' plus the step at the end of the loop moves past all three tokens.
                            lRange.Add(Tuple.Create(lLo, lHi, TargetText(t(i + 2), bBf)))
                            i += 2
                        End If
                    End If
            End Select
            i += 1
        Loop

        Dim sChar() As String = Nothing
        Dim lCharIndex(,) As Integer = Nothing
        Dim sRange() As String = Nothing
        Dim lRangeIndex(,) As Integer = Nothing
        ' Without bAdd the old arrays stay Nothing, so lOld and lOldRange are 0 and only the
        ' entries just read survive.
        If bAdd Then
            If bBf Then
                sChar = msCidToUnicodeChar : lCharIndex = mlCidToUnicodeCharIndex
                sRange = msCidToUnicodeRange : lRangeIndex = mlCidToUnicodeRangeIndex
            Else
                sChar = msSourceToCidChar : lCharIndex = mlSourceToCidCharIndex
                sRange = msSourceToCidRange : lRangeIndex = mlSourceToCidRangeIndex
            End If
        End If
        Dim lOld As Integer = If(sChar Is Nothing, 0, sChar.Length)
        ' Entries read later win: old ones whose code is read again are dropped.
        Dim dic As New Dictionary(Of Integer, String)
        For k As Integer = 0 To lOld - 1
            ' Empty slots of the old table are dropped, so a table that held nothing adds nothing.
            If sChar(k) IsNot Nothing AndAlso sChar(k) <> "" Then dic(lCharIndex(0, k)) = sChar(k)
        Next
        For Each kv In lChar
            dic(kv.Key) = kv.Value
        Next
        Dim keys As List(Of Integer) = dic.Keys.ToList()
        ' Math.Max keeps at least one slot, so with no entries the table has one Nothing slot with
        ' key 0, and the lookups skip it because it is empty.
        Dim sNewChar(Math.Max(0, keys.Count - 1)) As String
        Dim lNewCharIndex(0, Math.Max(0, keys.Count - 1)) As Integer
        For k As Integer = 0 To keys.Count - 1
            lNewCharIndex(0, k) = keys(k)
            sNewChar(k) = dic(keys(k))
        Next
        ' Dictionary key order is not sorted, and FindChar's binary search needs the entries in
        ' ascending key order.
        If keys.Count > 1 Then ShellSortChar(sNewChar, lNewCharIndex, keys.Count)

        ' Only non-empty old ranges are counted, so the new arrays hold exactly the ranges copied
        ' below.
        Dim lOldRange As Integer = If(sRange Is Nothing, 0, sRange.Length)
        Dim nRange As Integer = lRange.Count
        For k As Integer = 0 To lOldRange - 1
            If sRange(k) IsNot Nothing AndAlso sRange(k) <> "" Then nRange += 1
        Next
        Dim sNewRange(Math.Max(0, nRange - 1)) As String
        Dim lNewRangeIndex(1, Math.Max(0, nRange - 1)) As Integer
        Dim r As Integer = 0
        ' New ranges come first so that they are found before older ones.
        For Each tr In lRange
            lNewRangeIndex(0, r) = tr.Item1
            lNewRangeIndex(1, r) = tr.Item2
            sNewRange(r) = tr.Item3
            r += 1
        Next
        For k As Integer = 0 To lOldRange - 1
            If sRange(k) IsNot Nothing AndAlso sRange(k) <> "" Then
                lNewRangeIndex(0, r) = lRangeIndex(0, k)
                lNewRangeIndex(1, r) = lRangeIndex(1, k)
                sNewRange(r) = sRange(k)
                r += 1
            End If
        Next

        ' The new arrays are assigned only at the end, so the old tables stay in place until the
        ' whole stream has been read.
        If bBf Then
            msCidToUnicodeChar = sNewChar : mlCidToUnicodeCharIndex = lNewCharIndex
            msCidToUnicodeRange = sNewRange : mlCidToUnicodeRangeIndex = lNewRangeIndex
        Else
            msSourceToCidChar = sNewChar : mlSourceToCidCharIndex = lNewCharIndex
            msSourceToCidRange = sNewRange : mlSourceToCidRangeIndex = lNewRangeIndex
        End If
    End Sub

    ''' <summary>Tokens of CMap text: "&lt;hex&gt;", "[", "]" and words; comments are dropped.</summary>
    Private Shared Function CmapTokens(ByVal sText As String) As List(Of String)
        Dim t As New List(Of String)
        Dim p As Integer = 0
        Do While p < sText.Length
            Dim c As Char = sText(p)
            If Char.IsWhiteSpace(c) Then
                p += 1
            ElseIf c = "%"c Then
                ' A comment runs to the end of its line, and the line break is then skipped as
                ' whitespace.
                Do While p < sText.Length AndAlso sText(p) <> vbCr AndAlso sText(p) <> vbLf
                    p += 1
                Loop
            ElseIf c = "<"c Then
                ' Without a closing ">" the token takes the rest of the text; spaces and line
                ' breaks inside are removed, so "<00 41>" becomes "<0041>".
                Dim e As Integer = sText.IndexOf(">"c, p)
                If e < 0 Then e = sText.Length - 1
                t.Add(sText.Substring(p, e - p + 1).Replace(" ", "").Replace(vbCr, "").Replace(vbLf, ""))
                p = e + 1
            ElseIf c = "["c OrElse c = "]"c Then
                t.Add(c)
                p += 1
            Else
                Dim q As Integer = p
                Do While q < sText.Length AndAlso Not Char.IsWhiteSpace(sText(q)) AndAlso "<>[]%".IndexOf(sText(q)) < 0
                    q += 1
                Loop
                ' Only a stray ">" gets here with q = p, so it becomes a one-character token and p
                ' still moves forward.
                If q = p Then q += 1
                t.Add(sText.Substring(p, q - p))
                p = q
            End If
        Loop
        Return t
    End Function

    Private Shared Function HexValue(ByVal s As String) As Integer
        s = s.Trim("<"c, ">"c)
        If s = "" Then Return 0
        ' The mask keeps 31 bits so that the value fits an Integer, and an 8-digit code loses its
        ' top bit.
        Return CInt(Convert.ToInt64(s, 16) And &H7FFFFFFF)
    End Function

    ''' <summary>Unicode targets stay hex text (upper case, 4 digits a unit); CID targets stay decimal text.</summary>
    Private Shared Function TargetText(ByVal s As String, ByVal bBf As Boolean) As String
        ' A hex target loses its brackets and is padded to whole 4-digit units, so "<41>" gives
        ' "0041" and "<1F600>" gives "0001F600"; a decimal CID token is returned unchanged.
        If s.StartsWith("<") Then
            s = s.Trim("<"c, ">"c).ToUpperInvariant()
            Do While s.Length Mod 4 <> 0
                s = "0" & s
            Loop
            Return s
        End If
        Return s
    End Function
#End Region

#Region "検索"
    ''' <summary>Unicode (hex text) of a CID or code given as hex text, "" when unmapped.</summary>
    Friend Function CidToUnicode(ByVal sCidHex As String) As String
        Dim lCid As Integer
        ' The char table is tried first and then the ranges in order, and new ranges were stored
        ' ahead of older ones.
        If Not TryHex(sCidHex, lCid) Then Return ""
        Dim k As Integer = FindChar(msCidToUnicodeChar, mlCidToUnicodeCharIndex, lCid)
        If k >= 0 Then Return msCidToUnicodeChar(k)
        If msCidToUnicodeRange IsNot Nothing Then
            For k = 0 To msCidToUnicodeRange.Length - 1
                If msCidToUnicodeRange(k) IsNot Nothing AndAlso msCidToUnicodeRange(k) <> "" AndAlso lCid >= mlCidToUnicodeRangeIndex(0, k) AndAlso lCid <= mlCidToUnicodeRangeIndex(1, k) Then
                    ' The last unit of the target counts up from the first code of the range.
                    Dim s As String = msCidToUnicodeRange(k)
                    Dim sLast As String = s.Substring(s.Length - 4)
                    ' For a range 0010-0020 with target "3042", CID 0x12 gives 3042 + 2 = "3044";
                    ' Right keeps only four digits, so a sum above FFFF loses its carry.
                    Return s.Substring(0, s.Length - 4) & Right("0000" & Hex(Convert.ToInt32(sLast, 16) + lCid - mlCidToUnicodeRangeIndex(0, k)), 4)
                End If
            Next
        End If
        Return ""
    End Function

    ''' <summary>CID (decimal text) of a code given as hex text, "0" when unmapped.</summary>
    Friend Function CodeToCid(ByVal sCodeHex As String) As String
        Dim lCode As Integer
        If Not TryHex(sCodeHex, lCode) Then Return "0"
        Dim k As Integer = FindChar(msSourceToCidChar, mlSourceToCidCharIndex, lCode)
        ' The identity table of MakeType1StandardFont holds hex text; a CMap file holds decimal CIDs.
        If k >= 0 Then
            Dim s As String = msSourceToCidChar(k)
            ' Four-character text that starts with "0" or is not numeric is read as hex, so "0041"
            ' gives "65", while "1234" is returned as is.
            If s.Length = 4 AndAlso (s.StartsWith("0") OrElse Not IsNumeric(s)) Then Return CStr(Convert.ToInt32(s, 16))
            Return s
        End If
        If msSourceToCidRange IsNot Nothing Then
            For k = 0 To msSourceToCidRange.Length - 1
                If msSourceToCidRange(k) IsNot Nothing AndAlso msSourceToCidRange(k) <> "" AndAlso lCode >= mlSourceToCidRangeIndex(0, k) AndAlso lCode <= mlSourceToCidRangeIndex(1, k) Then
                    ' For a range 8140-817E with CID 633, code 0x8142 gives 633 + 2 = "635".
                    Return CStr(CInt(msSourceToCidRange(k)) + lCode - mlSourceToCidRangeIndex(0, k))
                End If
            Next
        End If
        Return "0"
    End Function

    Private Shared Function TryHex(ByVal s As String, ByRef l As Integer) As Boolean
        s = ThatsNull(s).Trim()
        ' Bare hex digits are expected, since brackets make the conversion throw and so return
        ' False; text longer than 8 digits is refused before parsing.
        If s = "" OrElse s.Length > 8 Then Return False
        Try
            l = CInt(Convert.ToInt64(s, 16) And &H7FFFFFFF)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Index of lKey in a char table sorted by ShellSortChar (-1 when absent).</summary>
    Private Shared Function FindChar(ByVal sChar() As String, ByVal lIndex(,) As Integer, ByVal lKey As Integer) As Integer
        If sChar Is Nothing OrElse lIndex Is Nothing Then Return -1
        ' Using the smaller of the two lengths keeps the search inside both arrays when their
        ' lengths differ.
        Dim n As Integer = Math.Min(sChar.Length, lIndex.GetUpperBound(1) + 1)
        Dim lo As Integer = 0
        Dim hi As Integer = n - 1
        Do While lo <= hi
            Dim m As Integer = (lo + hi) \ 2
            If lIndex(0, m) = lKey Then
                ' A key found in an empty slot ends the binary search early, and the linear scan
                ' below still looks for a filled slot with the same key.
                If sChar(m) Is Nothing OrElse sChar(m) = "" Then Exit Do
                Return m
            End If
            If lIndex(0, m) < lKey Then lo = m + 1 Else hi = m - 1
        Loop
        ' Tables not built in order (a slot left at its default) are searched one by one.
        For m As Integer = 0 To n - 1
            If lIndex(0, m) = lKey AndAlso sChar(m) IsNot Nothing AndAlso sChar(m) <> "" Then Return m
        Next
        Return -1
    End Function

    ''' <summary>Sorts the first lCount entries of a char table by their source value (row 0 of the index).</summary>
    Private Sub ShellSortChar(ByRef sChar() As String, ByRef lIndex(,) As Integer, ByVal lCount As Integer)
        Dim h As Integer = 1
        ' The gaps follow 1, 4, 13, 40 and so on; with lCount 100 the loop stops at 40 (40 is not
        ' below 33), and the passes run with 40, 13, 4 and then 1.
        Do While h < lCount \ 3
            h = h * 3 + 1
        Loop
        Do While h >= 1
            For i As Integer = h To lCount - 1
                Dim lKey As Integer = lIndex(0, i)
                Dim sVal As String = sChar(i)
                Dim j As Integer = i
                Do While j >= h AndAlso lIndex(0, j - h) > lKey
                    lIndex(0, j) = lIndex(0, j - h)
                    sChar(j) = sChar(j - h)
                    j -= h
                Loop
                lIndex(0, j) = lKey
                sChar(j) = sVal
            Next
            ' The last pass uses h = 1, which is a plain insertion sort, so the table ends fully
            ' ordered; the keys come from a dictionary, so no two are equal.
            h \= 3
        Loop
    End Sub
#End Region

End Class
