' Builds a 256-entry code-to-Unicode table that emulates a standard single-byte encoding, filling
' the two class arrays mlCidToUnicodeCharIndex and msCidToUnicodeChar. Each code from 0 to 255 is
' split into octal digits and matched against a table of octal source codes. The paired octal
' target is converted to a four-digit hex string, and codes with no target fall back to "00A5".
' ReDim without Preserve rebuilds both arrays on every call to MakeStandardEncoding, so whatever
' they held before is discarded.
Partial Friend Class ClassCmap

    Private Sub MakeStandardEncoding()
        'from Cid To Unicode
        'unicode 'A5' is Chr(165) is Yen, so standard UniChar() might be Yen 

        On Error Resume Next

        '------------------------------------------------------------------------------------
        'emulate standard encoding (4byte*256cid)
        'octal is xxx/yyy example NormalSizeNum (use ordinaly count 1 to 256 ) 
        'if baseEncode is StandardEncoding then use like below
        Dim iNCode As Integer
        ' Holds the three octal digits of the current code, most significant first.
        Dim iOctal(2) As Integer

        ' Only row 0 is used, and indexes 0 to 256 exist, so slot 256 is never filled by the loop.
        ReDim mlCidToUnicodeCharIndex(0, 256)
        ReDim msCidToUnicodeChar(256)
        For iNCode = 0 To 255
            ' The shifts peel off octal digits, e.g. 225: Int(225/64)=3, Int((225-192)/8)=4,
            ' 225-192-32=1, giving 3,4,1.
            iOctal(0) = Int(iNCode / 64)
            iOctal(1) = Int((iNCode - iOctal(0) * 64) / 8)
            iOctal(2) = iNCode - iOctal(0) * 64 - iOctal(1) * 8

            Dim msExtend As String
            ' The digits are packed as a decimal-looking number and turned into text, so leading
            ' zeros vanish: 32 becomes 0,4,0, then 40 and "40", and codes below 8 yield a single
            ' digit. Case labels therefore carry no leading zeros.
            Select Case CStr(iOctal(0) * 100 + iOctal(1) * 10 + iOctal(2))
                ' Each Case pairs an octal source code with an octal target code. Many map to
                ' themselves, e.g. "101" (decimal 65). Others move, e.g. "341" (decimal 225) to
                ' "306" (decimal 198).
                Case "101" : msExtend = "101"
                Case "341" : msExtend = "306"
                Case "" : msExtend = "301"
                Case "102" : msExtend = "102"
                Case "103" : msExtend = "103"
                Case "104" : msExtend = "104"
                Case "105" : msExtend = "105"
                Case "106" : msExtend = "106"
                Case "107" : msExtend = "107"
                Case "110" : msExtend = "110"
                Case "111" : msExtend = "111"
                Case "112" : msExtend = "112"
                Case "113" : msExtend = "113"
                Case "114" : msExtend = "114"
                ' An empty target means the code has no mapping here and takes the "00A5" fallback
                ' below.
                Case "350" : msExtend = ""
                Case "115" : msExtend = "115"
                Case "116" : msExtend = "116"
                Case "117" : msExtend = "117"
                Case "352" : msExtend = "214"
                Case "351" : msExtend = "330"
                Case "120" : msExtend = "120"
                Case "121" : msExtend = "121"
                Case "122" : msExtend = "122"
                Case "123" : msExtend = "123"
                Case "124" : msExtend = "124"
                Case "125" : msExtend = "125"
                Case "126" : msExtend = "126"
                Case "127" : msExtend = "127"
                Case "130" : msExtend = "130"
                Case "131" : msExtend = "131"
                Case "132" : msExtend = "132"
                Case "141" : msExtend = "141"
                Case "302" : msExtend = "264"
                Case "361" : msExtend = "346"
                Case "46" : msExtend = "46"
                Case "136" : msExtend = "136"
                Case "176" : msExtend = "176"
                Case "52" : msExtend = "52"
                Case "100" : msExtend = "100"
                Case "142" : msExtend = "142"
                Case "134" : msExtend = "134"
                Case "174" : msExtend = "174"
                Case "173" : msExtend = "173"
                Case "175" : msExtend = "175"
                Case "133" : msExtend = "133"
                Case "135" : msExtend = "135"
                Case "306" : msExtend = ""
                Case "267" : msExtend = "225"
                Case "143" : msExtend = "143"
                Case "317" : msExtend = ""
                Case "313" : msExtend = "270"
                Case "242" : msExtend = "242"
                Case "303" : msExtend = "210"
                Case "72" : msExtend = "72"
                Case "54" : msExtend = "54"
                Case "250" : msExtend = "244"
                Case "144" : msExtend = "144"
                Case "262" : msExtend = "206"
                Case "263" : msExtend = "207"
                Case "310" : msExtend = "250"
                Case "44" : msExtend = "44"
                Case "307" : msExtend = ""
                Case "365" : msExtend = ""
                Case "145" : msExtend = "145"
                Case "70" : msExtend = "70"
                Case "274" : msExtend = "205"
                Case "320" : msExtend = "227"
                Case "261" : msExtend = "226"
                Case "75" : msExtend = "75"
                Case "41" : msExtend = "41"
                Case "241" : msExtend = "241"
                Case "146" : msExtend = "146"
                Case "256" : msExtend = ""
                Case "65" : msExtend = "65"
                Case "257" : msExtend = ""
                Case "246" : msExtend = "203"
                Case "64" : msExtend = "64"
                Case "244" : msExtend = ""
                Case "147" : msExtend = "147"
                Case "373" : msExtend = "337"
                Case "301" : msExtend = "140"
                Case "76" : msExtend = "76"
                Case "253" : msExtend = "253"
                Case "273" : msExtend = "273"
                Case "254" : msExtend = "213"
                Case "255" : msExtend = "233"
                Case "150" : msExtend = "150"
                Case "315" : msExtend = ""
                Case "55" : msExtend = "55"
                Case "151" : msExtend = "151"
                Case "152" : msExtend = "152"
                Case "153" : msExtend = "153"
                Case "154" : msExtend = "154"
                Case "74" : msExtend = "74"
                Case "370" : msExtend = ""
                Case "155" : msExtend = "155"
                Case "305" : msExtend = "257"
                Case "156" : msExtend = "156"
                Case "71" : msExtend = "71"
                Case "43" : msExtend = "43"
                Case "157" : msExtend = "157"
                Case "372" : msExtend = "234"
                Case "316" : msExtend = ""
                Case "61" : msExtend = "61"
                Case "343" : msExtend = "252"
                Case "353" : msExtend = "272"
                Case "371" : msExtend = "370"
                Case "160" : msExtend = "160"
                Case "266" : msExtend = "266"
                Case "50" : msExtend = "50"
                Case "51" : msExtend = "51"
                Case "45" : msExtend = "45"
                Case "56" : msExtend = "56"
                Case "264" : msExtend = "267"
                Case "275" : msExtend = "211"
                Case "53" : msExtend = "53"
                Case "161" : msExtend = "161"
                Case "77" : msExtend = "77"
                Case "277" : msExtend = "277"
                Case "42" : msExtend = "42"
                Case "271" : msExtend = "204"
                Case "252" : msExtend = "223"
                Case "272" : msExtend = "224"
                Case "140" : msExtend = "221"
                Case "47" : msExtend = "222"
                Case "270" : msExtend = "202"
                Case "251" : msExtend = "47"
                Case "162" : msExtend = "162"
                Case "312" : msExtend = ""
                Case "163" : msExtend = "163"
                Case "247" : msExtend = "247"
                Case "73" : msExtend = "73"
                Case "67" : msExtend = "67"
                Case "66" : msExtend = "66"
                Case "57" : msExtend = "57"
                Case "40" : msExtend = "40"
                Case "243" : msExtend = "243"
                Case "164" : msExtend = "164"
                Case "63" : msExtend = "63"
                Case "304" : msExtend = "230"
                Case "62" : msExtend = "62"
                Case "165" : msExtend = "165"
                Case "137" : msExtend = "137"
                Case "166" : msExtend = "166"
                Case "167" : msExtend = "167"
                Case "170" : msExtend = "170"
                Case "171" : msExtend = "171"
                Case "245" : msExtend = "245"
                Case "172" : msExtend = "172"
                Case "60" : msExtend = "60"
                ' Every code not listed, including all codes 0 to 31, also takes the "00A5"
                ' fallback.
                Case Else : msExtend = ""
            End Select

            ' Both branches map the index entry to the code itself; only the character string
            ' differs.
            If Len(msExtend) > 0 Then
                mlCidToUnicodeCharIndex(0, iNCode) = iNCode
                ' "&O" is the Visual Basic octal prefix, so the target text is read as octal. When
                ' ThatsNullNum returns that value, target "306" gives 198, Hex gives "C6", and
                ' padding with "0000" then keeping the right four characters gives "00C6".
                ' Likewise "101" gives 65, hex "41" and "0041".
                msCidToUnicodeChar(iNCode) = Right("0000" & Hex(ThatsNullNum("&O" & msExtend, 0)), 4)
            Else
                mlCidToUnicodeCharIndex(0, iNCode) = iNCode
                ' Stored as the same four-digit hex text form as the converted entries, so callers
                ' see one format for every code.
                msCidToUnicodeChar(iNCode) = "00A5"
            End If

        Next


    End Sub

End Class
