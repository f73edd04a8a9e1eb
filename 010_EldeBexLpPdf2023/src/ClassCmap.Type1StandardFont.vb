' Builds single-byte lookup tables for a standard Type 1 font: the chosen encoding routine fills
' the code-to-Unicode tables, then the source-to-code tables are filled as an identity map. Each
' table pairs an index array with a string array of four-digit hex codes.
Option Strict Off
Option Explicit On

Partial Friend Class ClassCmap

    ''SourceToCid

    Dim mlSourceToCidCharIndex(,) As Integer 'iVertical,iHorizontal
    Dim msSourceToCidChar() As String 'iCid

    ''CidToUnicode

    Dim mlCidToUnicodeCharIndex(,) As Integer 'iVertical,iHorizontal
    Dim msCidToUnicodeChar() As String 'iCid

    Friend Sub MakeType1StandardFont(ByRef eCmap As ModuleStreamTf.genmCmap)
        ''******************************************************************
        On Error Resume Next

        ' With no Case Else, an unlisted value leaves the Unicode tables as they were.
        Select Case eCmap
            Case ModuleStreamTf.genmCmap.ecmpStandardEncoding : Call MakeStandardEncoding()
            Case ModuleStreamTf.genmCmap.ecmpMacRomanEncoding : Call MakeMacRomanEncoding()
            Case ModuleStreamTf.genmCmap.ecmpWinAnsiEncoding : Call MakeWinAnsiEncoding()
            Case ModuleStreamTf.genmCmap.ecmpPDFDocEncoding : Call MakePDFDocEncoding()
            Case ModuleStreamTf.genmCmap.ecmpSymbolFont : Call MakeSymbolFont()
        End Select

        ''SourceToCid
        ReDim mlSourceToCidCharIndex(0, 256)
        ' Filled after the Select, so this table is built the same way whatever encoding was
        ' chosen.
        ReDim msSourceToCidChar(256)

        Dim i As Integer
        For i = 0 To 255
            mlSourceToCidCharIndex(0, i) = i
            ' Hex is left-padded to four digits, so 65 gives "41", then "000041", then "0041".
            msSourceToCidChar(i) = Right("0000" & Hex(i), 4)
        Next i

    End Sub
    Private Sub MakeWinAnsiEncoding()
        '******************************************************************
        On Error Resume Next

        ''CidTo
        ReDim mlCidToUnicodeCharIndex(0, 256)
        ReDim msCidToUnicodeChar(256)

        Dim i As Integer
        For i = 0 To 255
            ' Each code maps to itself, so byte 0x41 yields Unicode "0041".
            mlCidToUnicodeCharIndex(0, i) = i
            msCidToUnicodeChar(i) = Right("0000" & Hex(i), 4)
        Next i

    End Sub
    Private Sub MakeSymbolFont()
        '******************************************************************
        On Error Resume Next

        ''CidTo
        ReDim mlCidToUnicodeCharIndex(0, 256)
        ReDim msCidToUnicodeChar(256)

        Dim i As Integer
        For i = 0 To 255
            mlCidToUnicodeCharIndex(0, i) = i
            ' Every code maps to the same value, "00A5".
            msCidToUnicodeChar(i) = "00A5"
        Next i

    End Sub
End Class
