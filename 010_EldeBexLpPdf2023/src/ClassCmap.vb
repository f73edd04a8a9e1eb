' Expands a font Differences array into two parallel class arrays: mlCidToUnicodeCharIndex (its
' row 0 holds character codes) and msCidToUnicodeChar (the matching four-digit hex text). The
' entries are read in order. A numeric entry sets a running code. Each "/name" entry is recorded
' under the current code and then advances it by one. When bAdd is False the arrays are rebuilt
' from scratch; when it is True the new pairs are appended after the existing ones and the
' combined arrays are passed to ShellSortChar. Every pair must sit at the same index in both
' arrays.
Partial Friend Class ClassCmap
    '*** 20170407 "DEFERENCES"配列[[[]]]
    Friend Sub LoadDifferencesArray(ByRef vArray As Object, ByRef bAdd As Boolean)
        ' Any runtime error here, such as a failed conversion or array access, skips only the
        ' failing statement and the loop carries on, so a bad entry cannot abort the expansion of
        ' the remaining ones.
        On Error Resume Next

        '' *** Difference配列の展開 ***

        Dim iCntU As Integer
        ' Running character code. A numeric entry sets it and every name entry increments it, so a
        ' name's code depends on all entries before it.
        Dim lCid As Integer
        Dim i As Integer
        ' Number of pairs stored so far. It doubles as the next free index, so pair k lives at
        ' index k - 1 of both arrays.
        Dim lNumCidToUnicodeChar As Integer
        ' Octal digit text taken from the name table, or empty when the name has no entry or is
        ' listed with an empty value.
        Dim sUniCode As String

        ' *** ユニコード格納数整数 ***
        lNumCidToUnicodeChar = 0

        ' Rebuild mode shrinks both arrays to a single slot and restarts the count at zero, so the
        ' first stored pair overwrites slot 0. If no name is stored, that one leftover slot stays
        ' in both arrays.
        If bAdd = False Then
            ' The index array is two-dimensional with a single row, which keeps it sized in its
            ' second dimension to match the one-dimensional string array.
            ReDim mlCidToUnicodeCharIndex(0, 0), msCidToUnicodeChar(0)
            lNumCidToUnicodeChar = 0
        Else
            ' Append mode continues after the last existing pair: with an upper bound of 4 (five
            ' pairs) the count starts at 5, so the next pair goes to index 5. Only this mode calls
            ' ShellSortChar after the loop, passing the string array, the index array and the
            ' total element count.
            lNumCidToUnicodeChar = mlCidToUnicodeCharIndex.GetUpperBound(1) + 1
        End If

        ' *** 格納数カウント ***
        lCid = 0
        ' The order of entries matters because codes are positional: in [10, /a, /xyz, /b], "a"
        ' gets code 10, "xyz" uses up 11 even though it is not stored, and "b" gets 12.
        For iCntU = 0 To UBound(vArray)
            '' *** データが存在しています ***
            If Len(ThatsNull(vArray(iCntU))) > 0 Then
                ' *** 1文字目が "/" ではない ***
                If Left(vArray(iCntU), 1) <> "/" Then
                    ' A non-name entry restarts the code sequence at whatever ThatsNullNum yields
                    ' for it. Names that follow are numbered upward from there.
                    lCid = ThatsNullNum(vArray(iCntU), 0)
                Else
                    ' Cleared for each name so that a value from the previous name cannot leak
                    ' into this one when the Select finds no match.
                    sUniCode = ""
                    ' *** 区分け ***
                    Select Case Mid(vArray(iCntU), 2)
                        ' Mid(..., 2) drops the leading slash. The comparison is case-sensitive by
                        ' default, so "A" and "a" are separate cases. Each value is a string of
                        ' octal digits, which is turned into hex only when it is stored.
                        Case "A" : sUniCode = "101"
                        Case "AE" : sUniCode = "306"
                        Case "Aacute" : sUniCode = "301"
                        Case "Acircumflex" : sUniCode = "302"
                        Case "Adieresis" : sUniCode = "304"
                        Case "Agrave" : sUniCode = "300"
                        Case "Aring" : sUniCode = "305"
                        Case "Atilde" : sUniCode = "303"
                        Case "B" : sUniCode = "102"
                        Case "C" : sUniCode = "103"
                        Case "Ccedilla" : sUniCode = "307"
                        Case "D" : sUniCode = "104"
                        Case "E" : sUniCode = "105"
                        Case "Eacute" : sUniCode = "311"
                        Case "Ecircumflex" : sUniCode = "312"
                        Case "Edieresis" : sUniCode = "313"
                        Case "Egrave" : sUniCode = "310"
                        Case "Eth" : sUniCode = "320"
                        Case "Euro1" : sUniCode = "200"
                        Case "F" : sUniCode = "106"
                        Case "G" : sUniCode = "107"
                        Case "H" : sUniCode = "110"
                        Case "I" : sUniCode = "111"
                        Case "Iacute" : sUniCode = "315"
                        Case "Icircumflex" : sUniCode = "316"
                        Case "Idieresis" : sUniCode = "317"
                        Case "Igrave" : sUniCode = "314"
                        Case "J" : sUniCode = "112"
                        Case "K" : sUniCode = "113"
                        Case "L" : sUniCode = "114"
                        ' Names listed with an empty value, like those missing from the table,
                        ' fail the length test below and fall through to the "/g" and "/uni"
                        ' checks. They are not stored there unless their spelling starts with
                        ' those prefixes.
                        Case "Lslash" : sUniCode = ""
                        Case "M" : sUniCode = "115"
                        Case "N" : sUniCode = "116"
                        Case "Ntilde" : sUniCode = "321"
                        Case "O" : sUniCode = "117"
                        Case "OE" : sUniCode = "214"
                        Case "Oacute" : sUniCode = "323"
                        Case "Ocircumflex" : sUniCode = "324"
                        Case "Odieresis" : sUniCode = "326"
                        Case "Ograve" : sUniCode = "322"
                        Case "Oslash" : sUniCode = "330"
                        Case "Otilde" : sUniCode = "325"
                        Case "P" : sUniCode = "120"
                        Case "Q" : sUniCode = "121"
                        Case "R" : sUniCode = "122"
                        Case "S" : sUniCode = "123"
                        Case "Scaron" : sUniCode = "212"
                        Case "T" : sUniCode = "124"
                        Case "Thorn" : sUniCode = "336"
                        Case "U" : sUniCode = "125"
                        Case "Uacute" : sUniCode = "332"
                        Case "Ucircumflex" : sUniCode = "333"
                        Case "Udieresis" : sUniCode = "334"
                        Case "Ugrave" : sUniCode = "331"
                        Case "V" : sUniCode = "126"
                        Case "W" : sUniCode = "127"
                        Case "X" : sUniCode = "130"
                        Case "Y" : sUniCode = "131"
                        Case "Yacute" : sUniCode = "335"
                        Case "Ydieresis" : sUniCode = "237"
                        Case "Z" : sUniCode = "132"
                        Case "Zcaron2" : sUniCode = "216"
                        Case "a" : sUniCode = "141"
                        Case "aacute" : sUniCode = "341"
                        Case "acircumflex" : sUniCode = "342"
                        Case "acute" : sUniCode = "264"
                        Case "adieresis" : sUniCode = "344"
                        Case "ae" : sUniCode = "346"
                        Case "agrave" : sUniCode = "340"
                        ' Short digit strings such as this two-digit one are still stored as four
                        ' characters, because the conversion below left-pads the hex result with
                        ' zeros.
                        Case "ampersand" : sUniCode = "46"
                        Case "aring" : sUniCode = "345"
                        Case "asciicircum" : sUniCode = "136"
                        Case "asciitilde" : sUniCode = "176"
                        Case "asterisk" : sUniCode = "52"
                        Case "at" : sUniCode = "100"
                        Case "atilde" : sUniCode = "343"
                        Case "b" : sUniCode = "142"
                        Case "backslash" : sUniCode = "134"
                        Case "bar" : sUniCode = "174"
                        Case "braceleft" : sUniCode = "173"
                        Case "braceright" : sUniCode = "175"
                        Case "bracketleft" : sUniCode = "133"
                        Case "bracketright" : sUniCode = "135"
                        Case "breve" : sUniCode = ""
                        Case "brokenbar" : sUniCode = "246"
                        Case "bullet3" : sUniCode = "225"
                        Case "c" : sUniCode = "143"
                        Case "caron" : sUniCode = ""
                        Case "ccedilla" : sUniCode = "347"
                        Case "cedilla" : sUniCode = "270"
                        Case "cent" : sUniCode = "242"
                        Case "circumflex" : sUniCode = "210"
                        Case "colon" : sUniCode = "72"
                        Case "comma" : sUniCode = "54"
                        Case "copyright" : sUniCode = "251"
                        Case "currency1" : sUniCode = "244"
                        Case "d" : sUniCode = "144"
                        Case "dagger" : sUniCode = "206"
                        Case "daggerdbl" : sUniCode = "207"
                        Case "degree" : sUniCode = "260"
                        Case "dieresis" : sUniCode = "250"
                        Case "divide" : sUniCode = "367"
                        Case "dollar" : sUniCode = "44"
                        Case "dotaccent" : sUniCode = ""
                        Case "dotlessi" : sUniCode = ""
                        Case "e" : sUniCode = "145"
                        Case "eacute" : sUniCode = "351"
                        Case "ecircumflex" : sUniCode = "352"
                        Case "edieresis" : sUniCode = "353"
                        Case "egrave" : sUniCode = "350"
                        Case "eight" : sUniCode = "70"
                        Case "ellipsis" : sUniCode = "205"
                        Case "emdash" : sUniCode = "227"
                        Case "endash" : sUniCode = "226"
                        Case "equal" : sUniCode = "75"
                        Case "eth" : sUniCode = "360"
                        Case "exclam" : sUniCode = "41"
                        Case "exclamdown" : sUniCode = "241"
                        Case "f" : sUniCode = "146"
                        ' Ligature and accent names listed as empty here are never mapped, but
                        ' they still consume a code when the counter advances.
                        Case "fi" : sUniCode = ""
                        Case "five" : sUniCode = "65"
                        Case "fl" : sUniCode = ""
                        Case "florin" : sUniCode = "203"
                        Case "four" : sUniCode = "64"
                        Case "fraction" : sUniCode = ""
                        Case "g" : sUniCode = "147"
                        Case "germandbls" : sUniCode = "337"
                        Case "grave" : sUniCode = "140"
                        Case "greater" : sUniCode = "76"
                        Case "guillemotleft4" : sUniCode = "253"
                        Case "guillemotright4" : sUniCode = "273"
                        Case "guilsinglleft" : sUniCode = "213"
                        Case "guilsinglright" : sUniCode = "233"
                        Case "h" : sUniCode = "150"
                        Case "hungarumlaut" : sUniCode = ""
                        Case "hyphen5" : sUniCode = "55"
                        Case "i" : sUniCode = "151"
                        Case "iacute" : sUniCode = "355"
                        Case "icircumflex" : sUniCode = "356"
                        Case "idieresis" : sUniCode = "357"
                        Case "igrave" : sUniCode = "354"
                        Case "j" : sUniCode = "152"
                        Case "k" : sUniCode = "153"
                        Case "l" : sUniCode = "154"
                        Case "less" : sUniCode = "74"
                        Case "logicalnot" : sUniCode = "254"
                        Case "lslash" : sUniCode = ""
                        Case "m" : sUniCode = "155"
                        Case "macron" : sUniCode = "257"
                        Case "minus" : sUniCode = ""
                        Case "mu" : sUniCode = "265"
                        Case "multiply" : sUniCode = "327"
                        Case "n" : sUniCode = "156"
                        Case "nine" : sUniCode = "71"
                        Case "ntilde" : sUniCode = "361"
                        Case "numbersign" : sUniCode = "43"
                        Case "o" : sUniCode = "157"
                        Case "oacute" : sUniCode = "363"
                        Case "ocircumflex" : sUniCode = "364"
                        Case "odieresis" : sUniCode = "366"
                        Case "oe" : sUniCode = "234"
                        Case "ogonek" : sUniCode = ""
                        Case "ograve" : sUniCode = "362"
                        Case "one" : sUniCode = "61"
                        Case "onehalf" : sUniCode = "275"
                        Case "onequarter" : sUniCode = "274"
                        Case "onesuperior" : sUniCode = "271"
                        Case "ordfeminine" : sUniCode = "252"
                        Case "ordmasculine" : sUniCode = "272"
                        Case "oslash" : sUniCode = "370"
                        Case "otilde" : sUniCode = "365"
                        Case "p" : sUniCode = "160"
                        Case "paragraph" : sUniCode = "266"
                        Case "parenleft" : sUniCode = "50"
                        Case "parenright" : sUniCode = "51"
                        Case "percent" : sUniCode = "45"
                        Case "period" : sUniCode = "56"
                        Case "periodcentered" : sUniCode = "267"
                        Case "perthousand" : sUniCode = "211"
                        Case "plus" : sUniCode = "53"
                        Case "plusminus" : sUniCode = "261"
                        Case "q" : sUniCode = "161"
                        Case "question" : sUniCode = "77"
                        Case "questiondown" : sUniCode = "277"
                        Case "quotedbl" : sUniCode = "42"
                        Case "quotedblbase" : sUniCode = "204"
                        Case "quotedblleft" : sUniCode = "223"
                        Case "quotedblright" : sUniCode = "224"
                        Case "quoteleft" : sUniCode = "221"
                        Case "quoteright" : sUniCode = "222"
                        Case "quotesinglbase" : sUniCode = "202"
                        Case "quotesingle" : sUniCode = "47"
                        Case "r" : sUniCode = "162"
                        Case "registered" : sUniCode = "256"
                        Case "ring" : sUniCode = ""
                        Case "s" : sUniCode = "163"
                        Case "scaron" : sUniCode = "232"
                        Case "section" : sUniCode = "247"
                        Case "semicolon" : sUniCode = "73"
                        Case "seven" : sUniCode = "67"
                        Case "six" : sUniCode = "66"
                        Case "slash" : sUniCode = "57"
                        Case "space" : sUniCode = "40"
                        Case "sterling" : sUniCode = "243"
                        Case "t" : sUniCode = "164"
                        Case "thorn" : sUniCode = "376"
                        Case "three" : sUniCode = "63"
                        Case "threequarters" : sUniCode = "276"
                        Case "threesuperior" : sUniCode = "263"
                        Case "tilde" : sUniCode = "230"
                        Case "trademark" : sUniCode = "231"
                        Case "two" : sUniCode = "62"
                        Case "twosuperior" : sUniCode = "262"
                        Case "u" : sUniCode = "165"
                        Case "uacute" : sUniCode = "372"
                        Case "ucircumflex" : sUniCode = "373"
                        Case "udieresis" : sUniCode = "374"
                        Case "ugrave" : sUniCode = "371"
                        Case "underscore" : sUniCode = "137"
                        Case "v" : sUniCode = "166"
                        Case "w" : sUniCode = "167"
                        Case "x" : sUniCode = "170"
                        Case "y" : sUniCode = "171"
                        Case "yacute" : sUniCode = "375"
                        Case "ydieresis" : sUniCode = "377"
                        Case "yen" : sUniCode = "245"
                        Case "z" : sUniCode = "172"
                        Case "zcaron2" : sUniCode = "236"
                        Case "zero" : sUniCode = "60"
                    End Select

                    ' *** 存在したか ***
                    If Len(sUniCode) > 0 Then
                        ' *** データ長の拡張 ***
                        lNumCidToUnicodeChar = lNumCidToUnicodeChar + 1
                        ' ReDim Preserve can only resize the last dimension of a multi-dimensional
                        ' array, which is why the index array grows along its second dimension and
                        ' keeps a single row.
                        ReDim Preserve mlCidToUnicodeCharIndex(0, lNumCidToUnicodeChar - 1)
                        ' Both arrays grow by exactly one slot together so that an index in one
                        ' always addresses the matching element of the other.
                        ReDim Preserve msCidToUnicodeChar(lNumCidToUnicodeChar - 1)

                        ' *** データの設定 ***
                        mlCidToUnicodeCharIndex(0, lNumCidToUnicodeChar - 1) = lCid
                        ' The octal digits get the "&O" octal-literal prefix before going to
                        ' ThatsNullNum, with 0 as its second argument. The numeric result goes
                        ' through Hex, and Right("0000" & ..., 4) pads it to four characters: a
                        ' Hex result of "41" becomes "0041", and a result longer than four digits
                        ' keeps only its last four.
                        msCidToUnicodeChar(lNumCidToUnicodeChar - 1) = Right("0000" & Hex(ThatsNullNum("&O" & sUniCode, 0)), 4)
                    ElseIf Left(vArray(iCntU), 2) = "/g" Then
                        ' *** データ長の拡張 ***
                        lNumCidToUnicodeChar = lNumCidToUnicodeChar + 1
                        ' Reached only for names outside the table (or listed as empty) whose text
                        ' begins with "g". The plain name "/g" matches the table entry above
                        ' first.
                        ReDim Preserve mlCidToUnicodeCharIndex(0, lNumCidToUnicodeChar - 1)
                        ReDim Preserve msCidToUnicodeChar(lNumCidToUnicodeChar - 1)

                        ' *** データの設定 ***
                        mlCidToUnicodeCharIndex(0, lNumCidToUnicodeChar - 1) = lCid
                        ' Stores the current code number itself, converted to its decimal text,
                        ' not any digits taken from the glyph name. For example, an unlisted "g"
                        ' name at code 5 stores "5".
                        msCidToUnicodeChar(lNumCidToUnicodeChar - 1) = lCid
                    ElseIf Left(vArray(iCntU), 4) = "/uni" Then
                        ' *** データ長の拡張 ***
                        lNumCidToUnicodeChar = lNumCidToUnicodeChar + 1
                        ' Handles "/uni" names. Because the "/g" test runs first, a name cannot
                        ' reach here if it also starts with "g", and "/uni..." names never match
                        ' the single-letter table case "u".
                        ReDim Preserve mlCidToUnicodeCharIndex(0, lNumCidToUnicodeChar - 1)
                        ReDim Preserve msCidToUnicodeChar(lNumCidToUnicodeChar - 1)

                        ' *** データの設定 ***
                        mlCidToUnicodeCharIndex(0, lNumCidToUnicodeChar - 1) = lCid
                        ' Takes everything after "/uni" as hex text and pads or trims it to four
                        ' characters: "/uni0041" gives "0041", "/uni41" gives "0041", and
                        ' "/uni00410042" keeps only "0042".
                        msCidToUnicodeChar(lNumCidToUnicodeChar - 1) = Right("0000" & Mid(vArray(iCntU), 5), 4)
                    End If
                    ' The code advances after every name entry, whether or not a pair was stored,
                    ' so unmapped names still occupy their position in the sequence.
                    lCid = lCid + 1

                End If
            End If
        Next

        ' *** OK? ***
        If bAdd = True Then
            ' *** Sort ***
            ShellSortChar(msCidToUnicodeChar, mlCidToUnicodeCharIndex, msCidToUnicodeChar.GetUpperBound(0) + 1)
        End If
End Sub
End Class
