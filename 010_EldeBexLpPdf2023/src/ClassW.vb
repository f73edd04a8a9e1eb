''' <summary>
''' Keeps a glyph-width table for one PDF font and returns the width of a character code in
''' thousandths. The table mlW holds columns of first code, last code and width. LoadW fills it from
''' a string of numbers and bracketed lists, and LoadWidths fills it from a FirstChar/LastChar run
''' of widths; each replaces the previous table. CidToW searches that table first. Otherwise it
''' falls back to DW, to a Unicode-based estimate from GetWidthUnicode, or to a width measured by
''' drawing the character with GDI+ in GetFontWidthInImage. Once FontMatrix has been given an array,
''' every CidToW result is scaled by its first entry.
''' </summary>
Friend Class ClassW
    Implements IDisposable
    Private mlObjID As Integer
    Private mlDW As Integer
    ''' <summary>
    ''' Width table with three rows per column: row 0 is the first code, row 1 the last code and row
    ''' 2 the width of that inclusive range. After loading, the last column is left empty, which is
    ''' why CidToW stops one short of the upper bound.
    ''' </summary>
    Private mlW(,) As Integer
    Private msFontName As String
    Private mbUseFontMatrix As Boolean
    ''' <summary>
    ''' The six font-matrix numbers laid out as a 3×3 affine matrix; only element (0,0) is ever
    ''' read, by CidToW.
    ''' </summary>
    Private mmatFont(2, 2) As Decimal
    ' 文字幅を取得するためのイメージ
    Private canvas As Image = New Bitmap(500, 100)
    ''' <summary>
    ''' The 500×100 canvas matches the layout rectangle in GetFontWidthInImage; g draws every
    ''' measurement on it, and both are released in Dispose.
    ''' </summary>
    Private g As Graphics = Graphics.FromImage(canvas)

    Friend Sub New()
        MyBase.New()

        mlObjID = 0
        mlDW = 1000
        ' An upper bound of 0 makes CidToW's search loop run zero times until a table is loaded.
        ReDim mlW(2, 0)
        mbUseFontMatrix = False
        Array.Clear(mmatFont, 0, mmatFont.Length)
    End Sub

    Friend Property DW() As Integer
        Get
            DW = mlDW
        End Get
        Set(ByVal Value As Integer)
            mlDW = Value
        End Set
    End Property

    Friend Property ObjID() As Integer
        Get
            ObjID = mlObjID
        End Get
        Set(ByVal Value As Integer)
            mlObjID = Value
        End Set
    End Property

    Friend Property FontName() As String
        Get
            FontName = msFontName
        End Get
        Set(ByVal Value As String)
            ' Strips the leading slash of a PDF name, so "/MS-PGothic" is stored as "MS-PGothic"
            ' and matches the case-insensitive MS-PGOTHIC checks.
            If Left(Value, 1) = "/" Then
                msFontName = Mid(Value, 2)
            Else
                msFontName = Value
            End If
        End Set
    End Property

    Friend WriteOnly Property FontMatrix() As Object
        Set(ByVal Value As Object)

            ' Any error while reading the array falls through to the check below, which turns the
            ' matrix off again and zeroes it.
            On Error Resume Next

            mbUseFontMatrix = False
            Array.Clear(mmatFont, 0, mmatFont.Length)

            If IsArray(Value) = True Then
                ' Pads a shorter array to six entries so indexes 0 to 5 exist; absent entries go
                ' through ThatsNullNum with default 0.
                ReDim Preserve Value(5)
                mbUseFontMatrix = True
                mmatFont(0, 0) = ThatsNullNum(Value(0), 0)
                mmatFont(0, 1) = ThatsNullNum(Value(1), 0)
                mmatFont(0, 2) = 0
                mmatFont(1, 0) = ThatsNullNum(Value(2), 0)
                mmatFont(1, 1) = ThatsNullNum(Value(3), 0)
                mmatFont(1, 2) = 0
                mmatFont(2, 0) = ThatsNullNum(Value(4), 0)
                mmatFont(2, 1) = ThatsNullNum(Value(5), 0)
                mmatFont(2, 2) = 1
            End If

            If (Err.Number <> 0) Then
                mbUseFontMatrix = False
                Array.Clear(mmatFont, 0, mmatFont.Length)
                Err.Clear()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Table ranges are inclusive and the first matching column wins; MS-PGOTHIC skips the table
    ''' entirely. Without a match, an sCode that is empty or longer than four characters gives DW.
    ''' Otherwise a Unicode hex value is derived and sized by GetWidthUnicode.
    ''' </summary>
    Friend Function CidToW(ByRef lCid As Integer, Optional ByVal sCode As String = "", Optional ByVal eCmapId As genmCmap = genmCmap.ecmpNone) As Integer
        Dim buffer As Integer
        Dim bGet As Boolean
        Dim matTmp(2, 2) As Decimal
        Dim matT(2, 2) As Decimal
        Dim matResult(2, 2) As Decimal
        Dim lNo As Integer
        Dim sUnicodeHex As String
        Select Case UCase(msFontName)
            Case "MS-PGOTHIC"
                bGet = False
            Case Else
                For lNo = 0 To mlW.GetUpperBound(1) - 1
                    If lCid >= mlW(0, lNo) And lCid <= mlW(1, lNo) Then
                        buffer = mlW(2, lNo)
                        bGet = True

                        Exit For
                    End If
                Next lNo
        End Select

        If bGet = False Then
            If Len(sCode) > 4 Then
                buffer = mlDW
            Else
                If Len(sCode) > 0 Then
                    Select Case eCmapId
                        Case genmCmap.ecmpHojo _
                            , genmCmap.ecmpNec _
                            , genmCmap.ecmpNecV _
                            , genmCmap.ecmpEtenms _
                            , genmCmap.ecmpEtenmsV _
                            , genmCmap.ecmpFive _
                            , genmCmap.ecmpFiveV _
                            , genmCmap.ecmpJis78 _
                            , genmCmap.ecmpJis78V _
                            , genmCmap.ecmpJis78ms1 _
                            , genmCmap.ecmpJis78ms2 _
                            , genmCmap.ecmpJis90H _
                            , genmCmap.ecmpJis90V
                            ' For these cmaps sCode already carries the Unicode hex, so its first
                            ' four digits are used as they are.
                            sUnicodeHex = Left(sCode, 4)
                        Case Else
                            ' Otherwise the CID becomes four hex digits (65 becomes "0041") and is
                            ' mapped through the table of the selected cmap.
                            sUnicodeHex = gcCmap(eCmapId).CidToUnicode(Right("0000" & Hex(lCid), 4))
                    End Select

                    If sUnicodeHex <> "" Then
                        buffer = GetWidthUnicode(sUnicodeHex)
                    Else
                        ' With no Unicode mapping, the RKSJ cmaps treat sCode as the character's
                        ' hex code and measure it; any other cmap leaves buffer at 0.
                        Select Case eCmapId
                            Case genmCmap.ecmp90ms_RKSJ_H _
                                    , genmCmap.ecmp90ms_RKSJ_V
                                buffer = GetFontWidthInImage("ＭＳ ゴシック", ChrW(ThatsNullNum("&H" & sCode, 0)))
                            Case genmCmap.ecmp90msp_RKSJ_H _
                                    , genmCmap.ecmp90msp_RKSJ_V
                                buffer = GetFontWidthInImage("ＭＳ Ｐゴシック", ChrW(ThatsNullNum("&H" & sCode, 0)))
                        End Select
                    End If
                Else
                    buffer = mlDW
                End If
            End If
        End If

        If mbUseFontMatrix = True Then
            ' Scales glyph-space widths to thousandths: a width of 500 with a matrix entry of
            ' 0.001 gives 500 × 0.001 × 1000 = 500.
            buffer = CInt(buffer * mmatFont(0, 0) * 1000)
        End If

        CidToW = buffer
    End Function

    ''' <summary>
    ''' Measures the character followed by the ideograph 一 in a 30-point font. It returns the
    ''' character's width relative to that ideograph in thousandths, truncated: widths of 15 and 30
    ''' give 500, and a character as wide as 一 gives 1000.
    ''' </summary>
    Private Function GetFontWidthInImage(ByVal sFontName As String, ByVal sUniCodeChar As String) As Integer
        Dim f As Font = New Font(sFontName, 30)
        Dim format As StringFormat = New StringFormat
        Dim buffer As Decimal
        Dim denomi As Decimal
        Dim charRanges() As CharacterRange = {
            New CharacterRange(0, 1),
            New CharacterRange(1, 1)
        }
        ' Two ranges, one per character, make MeasureCharacterRanges return one region for the
        ' character and one for 一.
        format.SetMeasurableCharacterRanges(charRanges)
        Dim rectf As New RectangleF(0, 0, 500, 100)
        Dim regions() As Region = g.MeasureCharacterRanges(sUniCodeChar & "一", f, rectf, format)
        buffer = CDec(regions(0).GetBounds(g).Width)
        denomi = CDec(regions(1).GetBounds(g).Width)
        regions(0).Dispose()
        regions(1).Dispose()
        format.Dispose()
        f.Dispose()
        GetFontWidthInImage = CInt(Int((buffer / denomi) * 1000))
    End Function
    Friend Function GetWidthUnicode(ByVal sUniCodeHex As String) As Integer

        Dim buffer As Integer

        ' Only the first four hex digits are used; an empty string gives DW.
        If Len(sUniCodeHex) = 0 Then
            buffer = mlDW
        Else
            sUniCodeHex = UCase(Left(sUniCodeHex, 4))
            Dim sUniCodeChar As String = ChrW(CInt("&H" & sUniCodeHex))
            Dim iUniCode As Integer = CInt(ThatsNullNum("&H" & sUniCodeHex, 0))
            Select Case UCase(msFontName)
                Case "MS-PGOTHIC"
                    ' Asc returns 63 ('?') when the character has no equivalent in the system code
                    ' page. An unmappable character that is not itself '?' therefore gets DW
                    ' instead of being measured.
                    If Asc(sUniCodeChar) = 63 And iUniCode <> 63 Then
                        buffer = mlDW
                    Else
                        buffer = GetFontWidthInImage("ＭＳ Ｐゴシック", sUniCodeChar)
                    End If
                Case Else
                    ' With DW 1000: ASCII such as 0041 gives 500, and half-width forms FF61 to
                    ' FFA0 (65377 to 65440) give 500. Code points 128 to 255 give 1000 only if
                    ' converting them to wide leaves them unchanged, and all other code points
                    ' give 1000.
                    If iUniCode <= 127 Then
                        buffer = CInt(mlDW / 2)
                    Else
                        If (iUniCode >= 65377 And iUniCode <= 65440) Then
                            buffer = CInt(mlDW / 2)
                        Else
                            If iUniCode <= 255 Then
                                If sUniCodeChar = StrConv(sUniCodeChar, vbWide) Then
                                    buffer = mlDW
                                Else
                                    buffer = CInt(mlDW / 2)
                                End If
                            Else
                                buffer = mlDW
                            End If
                        End If
                    End If
            End Select
        End If
        GetWidthUnicode = buffer
    End Function

    ''' <summary>
    ''' Parses a width string into mlW, replacing the old table. Only digits build numbers; any
    ''' other character ends the current number. Outside brackets, every three numbers form one
    ''' range (first, last, width). A bracketed list after a start code gives one single-code column
    ''' per width, with codes counting up from that start.
    ''' </summary>
    Friend Sub LoadW(ByVal sStream As String)

        Dim lWLEN As Integer = 128

        Dim lNo As Integer
        Dim lStart As Integer
        Dim lnextNum As Integer
        Dim sWork As String
        Dim sBuf(lWLEN) As String
        Dim bOpenKako As Boolean
        Dim k As Integer
        Dim lo As Integer


        sStream = TrimKakko(sStream, "[", "]")
        sStream = sStream & " "
        ' Allows one column per three characters of input; the size is trimmed to the real count
        ' at the end.
        ReDim mlW(2, Int(Len(sStream) / 3))
        k = 0

        For lNo = 1 To Len(sStream)
            sWork = Mid(sStream & " ", lNo, 1)
            Select Case sWork
                Case "0" To "9"
                    sBuf(lnextNum) = sBuf(lnextNum) & sWork
                Case Else
                    ' A finished number advances to the next slot, and sBuf grows by 128 slots
                    ' when full so that long bracketed lists fit.
                    If Len(sBuf(lnextNum)) Then
                        lnextNum = lnextNum + 1
                        If lnextNum > lWLEN Then
                            lWLEN = lWLEN + 128
                            ReDim Preserve sBuf(lWLEN)
                        End If
                    End If

                    If bOpenKako Then
                        If sWork = "]" Then
                            ' For "1 [500 600]", sBuf holds 1, 500 and 600 here and lnextNum is 3,
                            ' giving columns (1,1,500) and (2,2,600).
                            lStart = sBuf(0)
                            For lo = 1 To lnextNum - 1

                                mlW(0, k) = lStart
                                mlW(1, k) = lStart
                                mlW(2, k) = sBuf(lo)

                                lStart = lStart + 1
                                k = k + 1
                            Next lo
                            lnextNum = 0
                        End If
                    Else
                        ' For "10 20 700 ", the space after 700 completes the triple and yields
                        ' the range column (10,20,700).
                        If lnextNum = 3 Then
                            mlW(0, k) = sBuf(0)
                            mlW(1, k) = sBuf(1)
                            mlW(2, k) = sBuf(2)
                            k = k + 1
                            lnextNum = 0
                        End If
                    End If

                    ' Clears the slot about to receive digits, so a value left from an earlier
                    ' group is not appended to.
                    sBuf(lnextNum) = ""

                    If sWork = "[" Then
                        bOpenKako = True
                    ElseIf sWork = "]" Then
                        bOpenKako = False
                    End If
            End Select
        Next lNo
        ' Keeps columns 0 to k; column k is never written and stays zero, and CidToW's loop ends
        ' before it.
        ReDim Preserve mlW(2, k)

    End Sub

    ''' <summary>
    ''' Builds one single-code column per code from lFirstChar to lLastChar, with widths from
    ''' vWidth, plus an unused trailing column. When both bounds are equal, vWidth is read as a
    ''' single value rather than an array.
    ''' </summary>
    Friend Sub LoadWidths(ByVal lFirstChar As Integer, ByVal lLastChar As Integer, ByRef vWidth As Object)


        ReDim mlW(2, lLastChar - lFirstChar + 1)
        Dim lNo As Integer

        If lLastChar - lFirstChar Then
            For lNo = 0 To lLastChar - lFirstChar
                mlW(0, lNo) = lFirstChar + lNo
                mlW(1, lNo) = lFirstChar + lNo
                mlW(2, lNo) = CInt(ThatsNullNum(vWidth(lNo), 0))
            Next lNo
        Else
            ' lNo is still 0 here, so the single entry lands in column 0.
            mlW(0, lNo) = lFirstChar
            mlW(1, lNo) = lFirstChar
            mlW(2, lNo) = CInt(ThatsNullNum(vWidth, 0))
        End If
    End Sub

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes a second call do nothing; the Graphics is released before the bitmap
        ' it draws on.
        If Not Me.disposedValue Then
            If disposing Then
                Me.mlObjID = 0
                Me.mlW = Nothing
                If Not Me.g Is Nothing Then
                    Me.g.Dispose()
                End If
                If Not Me.canvas Is Nothing Then
                    Me.canvas.Dispose()
                End If
            End If
        End If
        disposedValue = True
    End Sub

#Region " IDisposable も実装 "

    ' Visual Basic によって追加されたコード。このコードは、破棄可能なパターンを正しく実装
    ' できるように追加されました。
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
    End Sub

#End Region
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには
End Class
