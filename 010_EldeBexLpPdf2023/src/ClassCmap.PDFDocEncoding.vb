' Builds a 256-entry table that maps each single-byte code to a four-digit uppercase hex string.
' Each byte value from 0 to 255 is spelled as an octal digit string, looked up in a fixed table of
' octal target codes, and the target is converted to hex. The results go into the class-level
' arrays mlCidToUnicodeCharIndex and msCidToUnicodeChar, which are re-created with ReDim on every
' call, so any table built earlier is discarded. Bytes with no target, or an empty one, all get
' the same fixed string "00A5".
Partial Friend Class ClassCmap

    ''' <summary>
    ''' Takes no arguments and reads no other state; its only effect is to rebuild the two arrays.
    ''' </summary>
    Private Sub MakePDFDocEncoding()
        'PDFDocEncoding は、文字コード営16進の18から9f を含みisolatin1 と 異なる。
        'http://partners.adobe.com/public/developer/en/xml/5186.CMap_and_CIDFont_Files_Spec.pdf
        'に定義があって、8ビットフォントがうんたらこんたらにデフォルトの文字コード
        'になっていて、書いてある文字コード名と文字名の対応がAdobe 0.9prenorm.txtにある

        On Error Resume Next

        ' Because of the On Error Resume Next above, any statement that raises is skipped and the
        ' loop carries on. An entry whose assignment fails keeps whatever ReDim left in it: 0 for
        ' the index and Nothing for the string.
        Dim iCt As Integer
        ' Holds the three octal digits of the current byte. iNum(0) counts 64s and is 0 to 3;
        ' iNum(1) counts 8s and iNum(2) counts 1s, each 0 to 7.
        Dim iNum(2) As Integer
        ' An upper bound of 256 gives 257 slots. The loop fills only 0 to 255, so slot 256 keeps
        ' its default. ReDim without Preserve wipes any earlier contents.
        ReDim mlCidToUnicodeCharIndex(0, 256)
        ReDim msCidToUnicodeChar(256)
        ' Covers every single-byte value, so each of slots 0 to 255 is written once per call.
        For iCt = 0 To 255

            ' Int floors the floating division, making this integer division by 64. For example,
            ' iCt = 165 gives 2.
            iNum(0) = Int(iCt / 64)
            ' Continuing the example, 165 - 128 = 37, and 37 / 8 floors to 4.
            iNum(1) = Int((iCt - iNum(0) * 64) / 8)
            ' Finishing the example, 165 - 128 - 32 = 5, the last octal digit.
            iNum(2) = iCt - iNum(0) * 64 - iNum(1) * 8
            ' The digits are packed as a decimal number before CStr, which drops leading zeros. So
            ' 165 becomes "245", 38 becomes "46" and 7 becomes "7". The case labels below use this
            ' same form and never contain an 8 or a 9.
            Dim stNam As String = CStr(iNum(0) * 100 + iNum(1) * 10 + iNum(2))
            Dim stCod As String
            ' Keys and results are both octal code strings. Most labels map to themselves, which
            ' after conversion reproduces the byte's own value in hex. A few map to a different
            ' code and some map to an empty string. No label appears twice, so the order of the
            ' cases does not change the result.
            Select Case stNam
                Case "101" : stCod = "101"
                Case "306" : stCod = "306"
                Case "301" : stCod = "301"
                Case "302" : stCod = "302"
                Case "304" : stCod = "304"
                Case "300" : stCod = "300"
                Case "305" : stCod = "305"
                Case "303" : stCod = "303"
                Case "102" : stCod = "102"
                Case "103" : stCod = "103"
                Case "307" : stCod = "307"
                Case "104" : stCod = "104"
                Case "105" : stCod = "105"
                Case "311" : stCod = "311"
                Case "312" : stCod = "312"
                Case "313" : stCod = "313"
                Case "310" : stCod = "310"
                Case "320" : stCod = "320"
                ' Byte 160 (octal 240) is redirected to octal 200. Read as octal, that is 128,
                ' which the conversion below turns into "0080".
                Case "240" : stCod = "200"
                Case "106" : stCod = "106"
                Case "107" : stCod = "107"
                Case "110" : stCod = "110"
                Case "111" : stCod = "111"
                Case "315" : stCod = "315"
                Case "316" : stCod = "316"
                Case "317" : stCod = "317"
                Case "314" : stCod = "314"
                Case "112" : stCod = "112"
                Case "113" : stCod = "113"
                Case "114" : stCod = "114"
                ' An empty target sends the byte to the fallback branch, just as Case Else does.
                Case "225" : stCod = ""
                Case "115" : stCod = "115"
                Case "116" : stCod = "116"
                Case "321" : stCod = "321"
                Case "117" : stCod = "117"
                Case "226" : stCod = "214"
                Case "323" : stCod = "323"
                Case "324" : stCod = "324"
                Case "326" : stCod = "326"
                Case "322" : stCod = "322"
                Case "330" : stCod = "330"
                Case "325" : stCod = "325"
                Case "120" : stCod = "120"
                Case "121" : stCod = "121"
                Case "122" : stCod = "122"
                Case "123" : stCod = "123"
                Case "227" : stCod = "212"
                Case "124" : stCod = "124"
                Case "336" : stCod = "336"
                Case "125" : stCod = "125"
                Case "332" : stCod = "332"
                Case "333" : stCod = "333"
                Case "334" : stCod = "334"
                Case "331" : stCod = "331"
                Case "126" : stCod = "126"
                Case "127" : stCod = "127"
                Case "130" : stCod = "130"
                Case "131" : stCod = "131"
                Case "335" : stCod = "335"
                Case "230" : stCod = "237"
                Case "132" : stCod = "132"
                Case "231" : stCod = "216"
                Case "141" : stCod = "141"
                Case "341" : stCod = "341"
                Case "342" : stCod = "342"
                Case "264" : stCod = "264"
                Case "344" : stCod = "344"
                Case "346" : stCod = "346"
                Case "340" : stCod = "340"
                Case "46" : stCod = "46"
                Case "345" : stCod = "345"
                Case "136" : stCod = "136"
                Case "176" : stCod = "176"
                Case "52" : stCod = "52"
                Case "100" : stCod = "100"
                Case "343" : stCod = "343"
                Case "142" : stCod = "142"
                Case "134" : stCod = "134"
                Case "174" : stCod = "174"
                Case "173" : stCod = "173"
                Case "175" : stCod = "175"
                Case "133" : stCod = "133"
                Case "135" : stCod = "135"
                ' Byte 24 is the lowest value with a label of its own. Its target is empty, so it
                ' still ends up with the fallback.
                Case "30" : stCod = ""
                Case "246" : stCod = "246"
                ' Byte 128 (octal 200) takes octal 225, so its string is "0095" rather than its
                ' own value, "0080".
                Case "200" : stCod = "225"
                Case "143" : stCod = "143"
                Case "31" : stCod = ""
                Case "347" : stCod = "347"
                Case "270" : stCod = "270"
                Case "242" : stCod = "242"
                ' A low byte is given a high code here: byte 26 (octal 32) is sent to octal 210,
                ' which converts to "0088".
                Case "32" : stCod = "210"
                Case "72" : stCod = "72"
                Case "54" : stCod = "54"
                Case "251" : stCod = "251"
                Case "244" : stCod = "244"
                Case "144" : stCod = "144"
                Case "201" : stCod = "206"
                Case "202" : stCod = "207"
                Case "260" : stCod = "260"
                Case "250" : stCod = "250"
                Case "367" : stCod = "367"
                Case "44" : stCod = "44"
                Case "33" : stCod = ""
                Case "232" : stCod = ""
                Case "145" : stCod = "145"
                Case "351" : stCod = "351"
                Case "352" : stCod = "352"
                Case "353" : stCod = "353"
                Case "350" : stCod = "350"
                Case "70" : stCod = "70"
                Case "203" : stCod = "205"
                Case "204" : stCod = "227"
                Case "205" : stCod = "226"
                Case "75" : stCod = "75"
                Case "360" : stCod = "360"
                Case "41" : stCod = "41"
                Case "241" : stCod = "241"
                Case "146" : stCod = "146"
                Case "223" : stCod = ""
                Case "65" : stCod = "65"
                Case "224" : stCod = ""
                Case "206" : stCod = "203"
                Case "64" : stCod = "64"
                Case "207" : stCod = ""
                Case "147" : stCod = "147"
                Case "337" : stCod = "337"
                Case "140" : stCod = "140"
                Case "76" : stCod = "76"
                Case "253" : stCod = "253"
                Case "273" : stCod = "273"
                Case "210" : stCod = "213"
                Case "211" : stCod = "233"
                Case "150" : stCod = "150"
                Case "34" : stCod = ""
                Case "55" : stCod = "55"
                Case "151" : stCod = "151"
                Case "355" : stCod = "355"
                Case "356" : stCod = "356"
                Case "357" : stCod = "357"
                Case "354" : stCod = "354"
                Case "152" : stCod = "152"
                Case "153" : stCod = "153"
                Case "154" : stCod = "154"
                Case "74" : stCod = "74"
                Case "254" : stCod = "254"
                Case "233" : stCod = ""
                Case "155" : stCod = "155"
                Case "257" : stCod = "257"
                Case "212" : stCod = ""
                Case "265" : stCod = "265"
                Case "327" : stCod = "327"
                Case "156" : stCod = "156"
                Case "71" : stCod = "71"
                Case "361" : stCod = "361"
                Case "43" : stCod = "43"
                Case "157" : stCod = "157"
                Case "363" : stCod = "363"
                Case "364" : stCod = "364"
                Case "366" : stCod = "366"
                Case "234" : stCod = "234"
                Case "35" : stCod = ""
                Case "362" : stCod = "362"
                Case "61" : stCod = "61"
                Case "275" : stCod = "275"
                Case "274" : stCod = "274"
                Case "271" : stCod = "271"
                Case "252" : stCod = "252"
                Case "272" : stCod = "272"
                Case "370" : stCod = "370"
                Case "365" : stCod = "365"
                Case "160" : stCod = "160"
                Case "266" : stCod = "266"
                Case "50" : stCod = "50"
                Case "51" : stCod = "51"
                Case "45" : stCod = "45"
                Case "56" : stCod = "56"
                Case "267" : stCod = "267"
                Case "213" : stCod = "211"
                Case "53" : stCod = "53"
                Case "261" : stCod = "261"
                Case "161" : stCod = "161"
                Case "77" : stCod = "77"
                Case "277" : stCod = "277"
                Case "42" : stCod = "42"
                Case "214" : stCod = "204"
                Case "215" : stCod = "223"
                Case "216" : stCod = "224"
                Case "217" : stCod = "221"
                Case "220" : stCod = "222"
                Case "221" : stCod = "202"
                Case "47" : stCod = "47"
                Case "162" : stCod = "162"
                Case "256" : stCod = "256"
                Case "36" : stCod = ""
                Case "163" : stCod = "163"
                Case "235" : stCod = "232"
                Case "247" : stCod = "247"
                Case "73" : stCod = "73"
                Case "67" : stCod = "67"
                Case "66" : stCod = "66"
                Case "57" : stCod = "57"
                Case "40" : stCod = "40"
                Case "243" : stCod = "243"
                Case "164" : stCod = "164"
                Case "376" : stCod = "376"
                Case "63" : stCod = "63"
                Case "276" : stCod = "276"
                Case "263" : stCod = "263"
                Case "37" : stCod = "230"
                Case "222" : stCod = "231"
                Case "62" : stCod = "62"
                Case "262" : stCod = "262"
                Case "165" : stCod = "165"
                Case "372" : stCod = "372"
                Case "373" : stCod = "373"
                Case "374" : stCod = "374"
                Case "371" : stCod = "371"
                Case "137" : stCod = "137"
                Case "166" : stCod = "166"
                Case "167" : stCod = "167"
                Case "170" : stCod = "170"
                Case "171" : stCod = "171"
                Case "375" : stCod = "375"
                Case "377" : stCod = "377"
                Case "245" : stCod = "245"
                Case "172" : stCod = "172"
                Case "236" : stCod = "236"
                Case "60" : stCod = "60"
                ' Every byte that is not listed lands here, for example 0 to 23 (octal 0 to 27)
                ' and 127 (octal 177).
                Case Else : stCod = ""
            End Select

            ' Both branches store the same identity index (byte n goes in slot n of row 0); only
            ' the string differs.
            If Len(stCod) > 0 Then
                mlCidToUnicodeCharIndex(0, iCt) = iCt
                ' The "&O" prefix is VB's octal literal form, so ThatsNullNum is handed the target
                ' as an octal string, with 0 as its fallback. Read that way, "101" is 65. Hex$
                ' gives "41", and prefixing "0000" then keeping the rightmost four characters
                ' yields "0041". The padding assumes the value fits in four hex digits, which
                ' holds for any octal target up to 377.
                msCidToUnicodeChar(iCt) = Right$("0000" & Hex$(ThatsNullNum("&O" & stCod, 0)), 4)
            Else
                mlCidToUnicodeCharIndex(0, iCt) = iCt
                ' The same fixed string is used for every unmapped byte. Under the octal reading
                ' it also equals what byte 165 converts to, so this array alone cannot tell an
                ' unmapped byte from byte 165.
                msCidToUnicodeChar(iCt) = "00A5"
            End If
        Next iCt
    End Sub

End Class
