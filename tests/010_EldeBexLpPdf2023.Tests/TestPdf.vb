''' <summary>
''' Writes the design-document PDFs the tests read: pages of text placed in a table, Shift_JIS
''' text in a Type0 font (/90ms-RKSJ-H) or two-byte codes read through a ToUnicode CMap (/Identity-H),
''' optionally a compressed content stream and standard security encryption (RC4 R3 or AESV2 R4) with
''' an empty or given user password.
''' </summary>
Friend Class TestPdf
    Private Shared ReadOnly Pad() As Byte = {&H28, &HBF, &H4E, &H5E, &H4E, &H75, &H8A, &H41, &H64, &H0, &H4E, &H56, &HFF, &HFA, &H1, &H8,
                                             &H2E, &H2E, &H0, &HB6, &HD0, &H68, &H3E, &H80, &H2F, &HC, &HA9, &HFE, &H64, &H53, &H69, &H7A}
    Private Shared ReadOnly Sjis As Encoding = Encoding.GetEncoding(932)
    Private Shared ReadOnly Latin As Encoding = Encoding.GetEncoding(28591)

    ''' <summary>A 内訳書 page: title, header row, the given rows (name, stand, quantity, unit[, ratio]) and 合計.</summary>
    Friend Shared Function UtiwakePage(ParamArray rows()() As String) As List(Of Tuple(Of String, Integer, Integer))
        ' The title goes at x 250, y 60; y is measured down from the top of the page, and Build
        ' turns it into PDF's bottom-up coordinate.
        Dim l As New List(Of Tuple(Of String, Integer, Integer)) From {Tuple.Create("内訳書", 250, 60)}
        ' Column x positions; the fifth is used only by rows that carry the optional ratio, so a
        ' row may hold at most five cells.
        Dim cols() As Integer = {60, 180, 320, 420, 520}
        Dim head() As String = {"名称", "規格", "数量", "単位"}
        For c As Integer = 0 To 3
            l.Add(Tuple.Create(head(c), cols(c), 100))
        Next
        For r As Integer = 0 To rows.Length - 1
            For c As Integer = 0 To rows(r).Length - 1
                ' Row r sits at y 130 + 20r. With two rows, the cells land at 130 and 150, and 合計
                ' follows at 130 + 40 + 10 = 180.
                l.Add(Tuple.Create(rows(r)(c), cols(c), 130 + r * 20))
            Next
        Next
        l.Add(Tuple.Create("合計", 60, 130 + rows.Length * 20 + 10))
        Return l
    End Function

    Friend Shared Function Build(pages As IList(Of List(Of Tuple(Of String, Integer, Integer))), Optional flate As Boolean = False,
                                 Optional crypt As String = "", Optional userPass As String = "", Optional toUnicode As Boolean = False,
                                 Optional differences As Boolean = False, Optional idLiteral As Boolean = False,
                                 Optional lines As String = "") As Byte()
        ' Three placeholders hold objects 1 to 3 (catalog, page tree, Type0 font), which are
        ' filled in last. That makes the CIDFont object 4 and, when encrypting, the Encrypt
        ' dictionary object 5, as the font and trailer references assume.
        Dim objs As New List(Of Byte()) From {Nothing, Nothing, Nothing}
        ' The widths array starts at CID 231 and gives 95 entries of 500 each.
        Dim w As String = "[231 [" & String.Join(" ", Enumerable.Repeat("500", 95)) & "]]"
        ' ToUnicode codes: ASCII as itself, the other characters numbered from 0100
        Dim other As List(Of Char) = pages.SelectMany(Function(p) p.SelectMany(Function(t) t.Item1)).Where(Function(ch) AscW(ch) > 126).Distinct().ToList()
        objs.Add(B("<< /Type /Font /Subtype /CIDFontType0 /BaseFont /MS-Gothic /DW 1000 /W " & w & " >>"))
        ' Without idLiteral the file ID is 16 zero bytes. Either way the same bytes feed the key
        ' and are written twice in the trailer.
        Dim id() As Byte = If(idLiteral, Latin.GetBytes("EldeBexTestFile1"), New Byte(15) {})
        Dim o() As Byte = Nothing, key() As Byte = Nothing
        ' This must run before the pages are added, so the Encrypt dictionary takes object number
        ' 5 and the key is ready for the streams.
        If crypt <> "" Then MakeKeys(userPass, id, o, key, objs, crypt)
        Dim kids As New List(Of String)
        For Each pg In pages
            Dim c As New List(Of Byte)
            For Each t In pg
                ' The page is 842 high, so a text at (250, 60) is placed with "1 0 0 1 250 782
                ' Tm".
                c.AddRange(B(String.Format("BT /F1 10 Tf 1 0 0 1 {0} {1} Tm ", t.Item2, 842 - t.Item3)))
                If toUnicode Then
                    ' Each character becomes four hex digits. ASCII keeps its own code, and any
                    ' other character becomes 256 plus its index in other (distinct characters in
                    ' order of first use). So "A内" with 内 first gives <00410100>.
                    c.AddRange(B("<" & String.Concat(t.Item1.Select(Function(ch) If(AscW(ch) > 126, 256 + other.IndexOf(ch), AscW(ch)).ToString("X4"))) & ">"))
                Else
                    c.Add(&H28)
                    ' With differences, each character is one byte: ASCII as itself, others 128
                    ' plus their index in other. CByte therefore allows at most 128 distinct
                    ' non-ASCII characters.
                    For Each ch As Byte In If(differences, t.Item1.Select(Function(ch2) CByte(If(AscW(ch2) > 126, 128 + other.IndexOf(ch2), AscW(ch2)))).ToArray(), Sjis.GetBytes(t.Item1))
                        ' Backslash and parentheses are escaped inside the literal string. This
                        ' also catches Shift_JIS second bytes that equal &H5C.
                        If ch = &H5C OrElse ch = &H28 OrElse ch = &H29 Then c.Add(&H5C)
                        c.Add(ch)
                    Next
                    c.Add(&H29)
                End If
                c.AddRange(B(" Tj ET" & vbLf))
            Next
            ' Each page ends with a rule line at y 737, followed by any extra drawing operators
            ' the caller passes in lines.
            c.AddRange(B("0.5 w 50 737 m 500 737 l S" & vbLf & lines))
            Dim data() As Byte = c.ToArray()
            If flate Then data = Deflate(data)
            ' The page object will get number objs.Count + 1, and its content stream the next
            ' number, which Encrypt needs before either is added.
            Dim lContent As Integer = objs.Count + 2
            ' Encryption is applied after compression, keyed by the content stream's own object
            ' number.
            If crypt <> "" Then data = Encrypt(key, lContent, data, crypt = "aes")
            kids.Add(objs.Count + 1 & " 0 R")
            objs.Add(B("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " & lContent & " 0 R >>"))
            objs.Add(B("<< /Length " & data.Length & If(flate, " /Filter /FlateDecode", "") & " >>" & vbLf & "stream" & vbLf).Concat(data).Concat(B(vbLf & "endstream")).ToArray())
        Next
        Dim sUni As String = ""
        If toUnicode Then   ' a range, single characters, and a range with an array
            ' The first h characters are listed singly. The rest form one range mapped by an
            ' array, e.g. 5 characters give bfchar for 0100 and 0101 and a range 0102 to 0104 with
            ' three entries.
            Dim h As Integer = other.Count \ 2
            Dim cm As String = "begincmap 1 begincodespacerange <0000> <FFFF> endcodespacerange 1 beginbfrange <0020> <007E> <0020> endbfrange " &
                h & " beginbfchar " & String.Concat(other.Take(h).Select(Function(ch, i) "<" & (256 + i).ToString("X4") & "> <" & AscW(ch).ToString("X4") & "> ")) & "endbfchar " &
                "1 beginbfrange <" & (256 + h).ToString("X4") & "> <" & (255 + other.Count).ToString("X4") & "> [" & String.Concat(other.Skip(h).Select(Function(ch) "<" & AscW(ch).ToString("X4") & "> ")) & "] endbfrange endcmap"
            ' The CMap text is pure ASCII, so its character count equals its byte length.
            objs.Add(B("<< /Length " & cm.Length & " >>" & vbLf & "stream" & vbLf & cm & vbLf & "endstream"))
            sUni = " /ToUnicode " & objs.Count & " 0 R"
        End If
        ' The Type0 font is written last because the ToUnicode object number is known only after
        ' the CMap stream is added.
        objs(2) = B("<< /Type /Font /Subtype /Type0 /BaseFont /MS-Gothic /Encoding /" & If(toUnicode, "Identity-H", "90ms-RKSJ-H") & " /DescendantFonts [4 0 R]" & sUni & " >>")
        If differences Then   ' a simple font whose codes are named /uniXXXX: ASCII as itself, the other characters from 128
            ' Codes 32 to 126 are named uni0020 to uni007E, and codes from 128 name the other
            ' characters in their order in other, matching the bytes written above.
            objs(2) = B("<< /Type /Font /Subtype /TrueType /BaseFont /MS-Gothic /Encoding << /Differences [32 " & String.Concat(Enumerable.Range(32, 95).Select(Function(n) "/uni" & n.ToString("X4") & " ")) &
                        "128 " & String.Concat(other.Select(Function(ch) "/uni" & AscW(ch).ToString("X4") & " ")) & "] >> >>")
        End If
        objs(0) = B("<< /Type /Catalog /Pages 2 0 R >>")
        objs(1) = B("<< /Type /Pages /Kids [" & String.Join(" ", kids) & "] /Count " & kids.Count & " >>")
        Dim out As New List(Of Byte)(B("%PDF-1.4" & vbLf))
        Dim offs As New List(Of Integer)
        For i As Integer = 0 To objs.Count - 1
            ' Each offset is taken before "n 0 obj" is written. Every xref entry below is exactly
            ' 20 bytes: ten digits, space, five digits, " n ", LF.
            offs.Add(out.Count)
            out.AddRange(B(i + 1 & " 0 obj" & vbLf)) : out.AddRange(objs(i)) : out.AddRange(B(vbLf & "endobj" & vbLf))
        Next
        ' startxref points at this offset, where the xref keyword begins.
        Dim x As Integer = out.Count
        Dim sb As New StringBuilder("xref" & vbLf & "0 " & objs.Count + 1 & vbLf & "0000000000 65535 f " & vbLf)
        For Each off In offs
            sb.Append(off.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        sb.Append("trailer" & vbLf & "<< /Size " & objs.Count + 1 & " /Root 1 0 R")
        If crypt <> "" Then sb.Append(" /Encrypt 5 0 R /ID [" & If(idLiteral, "(" & Latin.GetString(id) & ") (" & Latin.GetString(id) & ")", "<" & Hex(id) & "> <" & Hex(id) & ">") & "]")
        sb.Append(" >>" & vbLf & "startxref" & vbLf & x & vbLf & "%%EOF" & vbLf)
        out.AddRange(B(sb.ToString()))
        Return out.ToArray()
    End Function

    Private Shared Sub MakeKeys(userPass As String, id() As Byte, ByRef o() As Byte, ByRef key() As Byte, objs As List(Of Byte()), crypt As String)
        ' The same P value goes into the file key and into the Encrypt dictionary.
        Dim p As Integer = -3904
        Using md5 As MD5 = MD5.Create()
            Dim ko() As Byte = md5.ComputeHash(PadPass("owner"))
            ' The owner key is MD5 of the padded fixed password "owner", rehashed 50 more times.
            For i As Integer = 1 To 50 : ko = md5.ComputeHash(ko) : Next
            o = PadPass(userPass)
            ' Twenty RC4 passes; pass i uses the owner key with each byte XORed with i, so pass 0
            ' uses it unchanged.
            For i As Integer = 0 To 19 : o = Rc4(ko.Select(Function(k) CByte(k Xor i)).ToArray(), o) : Next
            ' P enters as four bytes in BitConverter's machine byte order, then the 16 ID bytes.
            key = md5.ComputeHash(PadPass(userPass).Concat(o).Concat(BitConverter.GetBytes(p)).Concat(id).ToArray())
            For i As Integer = 1 To 50 : key = md5.ComputeHash(key) : Next
            Dim u() As Byte = Rc4(key, md5.ComputeHash(Pad.Concat(id).ToArray()))
            ' The U value starts from RC4 of MD5(padding + ID), then 19 more passes with the key
            ' XORed with 1 to 19.
            For i As Integer = 1 To 19 : u = Rc4(key.Select(Function(k) CByte(k Xor i)).ToArray(), u) : Next
            Dim sEnc As String = If(crypt = "aes", "/V 4 /R 4 /Length 128 /CF << /StdCF << /CFM /AESV2 /AuthEvent /DocOpen /Length 16 >> >> /StmF /StdCF /StrF /StdCF",
                                    "/V 2 /R 3 /Length 128")
            ' U is 16 computed bytes followed by 16 zero bytes, to make 32.
            objs.Add(B("<< /Filter /Standard " & sEnc & " /O <" & Hex(o) & "> /U <" & Hex(u.Concat(New Byte(15) {}).ToArray()) & "> /P " & p & " >>"))
        End Using
    End Sub

    Private Shared Function Encrypt(key() As Byte, lObj As Integer, data() As Byte, bAes As Boolean) As Byte()
        Dim k As New List(Of Byte)(key)
        ' The object key appends three object-number bytes, low first, and two zero generation
        ' bytes.
        k.AddRange({CByte(lObj And 255), CByte(lObj >> 8), 0, 0, 0})
        ' For AESV2, "sAlT" is appended before hashing.
        If bAes Then k.AddRange(Latin.GetBytes("sAlT"))
        Dim ok() As Byte
        Using md5 As MD5 = MD5.Create() : ok = md5.ComputeHash(k.ToArray()) : End Using
        If Not bAes Then Return Rc4(ok, data)
        Using a As Aes = Aes.Create()
            a.Key = ok : a.GenerateIV()
            Using e = a.CreateEncryptor()
                ' The random IV is prepended to the ciphertext, which uses Aes's default CBC mode
                ' with PKCS7 padding.
                Return a.IV.Concat(e.TransformFinalBlock(data, 0, data.Length)).ToArray()
            End Using
        End Using
    End Function

    Private Shared Function PadPass(s As String) As Byte()
        ' Passwords longer than 32 bytes are cut, and shorter ones are filled from Pad.
        Return Latin.GetBytes(s).Concat(Pad).Take(32).ToArray()
    End Function

    Private Shared Function Rc4(key() As Byte, data() As Byte) As Byte()
        Dim s(255) As Integer, j As Integer = 0
        For i As Integer = 0 To 255 : s(i) = i : Next
        For i As Integer = 0 To 255
            ' Key scheduling cycles through the key bytes; the key must not be empty.
            j = (j + s(i) + key(i Mod key.Length)) And 255
            Dim t As Integer = s(i) : s(i) = s(j) : s(j) = t
        Next
        Dim r(data.Length - 1) As Byte, a As Integer = 0
        j = 0
        For n As Integer = 0 To data.Length - 1
            a = (a + 1) And 255 : j = (j + s(a)) And 255
            Dim t As Integer = s(a) : s(a) = s(j) : s(j) = t
            ' RC4 is its own inverse, so the same function serves encryption and decryption.
            r(n) = CByte(data(n) Xor s((s(a) + s(j)) And 255))
        Next
        Return r
    End Function

    Private Shared Function Deflate(data() As Byte) As Byte()
        Using ms As New IO.MemoryStream
            ' A two-byte zlib header is written ahead of the raw deflate data.
            ms.Write({&H78, &H9C}, 0, 2)
            ' leaveOpen keeps ms alive; disposing ds flushes the last block before ToArray.
            Using ds As New IO.Compression.DeflateStream(ms, IO.Compression.CompressionMode.Compress, True)
                ds.Write(data, 0, data.Length)
            End Using
            Return ms.ToArray()
        End Using
    End Function

    Private Shared Function B(s As String) As Byte()
        ' Latin-1 gives one byte per character 0 to 255, so string lengths equal byte counts.
        Return Latin.GetBytes(s)
    End Function

    Private Shared Function Hex(b() As Byte) As String
        ' The result is uppercase hex with the separators removed.
        Return BitConverter.ToString(b).Replace("-", "")
    End Function
End Class
