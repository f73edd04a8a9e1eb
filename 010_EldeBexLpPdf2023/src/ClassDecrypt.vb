Option Strict Off
Option Explicit On


''' <summary>
''' PDF standard security handler (/Filter /Standard, revisions 2 to 4): finds the file key from
''' the given passwords and the /O, /U, /P, /ID values, and decrypts stream data with RC4 or, in
''' AESV2 mode, AES-128-CBC. Byte values are handed in as hex text.
''' </summary>
Friend Class ClassDecrypt

    ''' <summary>
    ''' Fixed 32-byte padding. PadPassword uses it to fill short passwords, revision 2 encrypts it
    ''' directly to check /U, and revisions 3 and 4 hash it together with the file ID.
    ''' </summary>
    Private Shared ReadOnly mbPad() As Byte = {&H28, &HBF, &H4E, &H5E, &H4E, &H75, &H8A, &H41, &H64, &H0, &H4E, &H56, &HFF, &HFA, &H1, &H8,
                                               &H2E, &H2E, &H0, &HB6, &HD0, &H68, &H3E, &H80, &H2F, &HC, &HA9, &HFE, &H64, &H53, &H69, &H7A}

    Private msOwnerPassInput As String = ""
    Private msUserPassInput As String = ""
    ''' <summary>
    ''' Only the first 32 bytes of /O are used. /U is compared in full 32 bytes for revision 2 and
    ''' only its first 16 bytes for revisions 3 and 4.
    ''' </summary>
    Private mbOwner() As Byte = {}
    Private mbUser() As Byte = {}
    ''' <summary>
    ''' MakeFileKey hashes this as four bytes, lowest first, so a negative /P adds its
    ''' two's-complement bytes.
    ''' </summary>
    Private mlPermission As Integer
    Private mlRevision As Integer
    ''' <summary>
    ''' Key length in bits. KeyBytes turns it into a byte count, and revision 2 ignores it.
    ''' </summary>
    Private mlKeyLength As Integer = 40
    Private mbFileID() As Byte = {}
    ''' <summary>
    ''' Stays Nothing until IsPossibleDecrypt succeeds. While it is Nothing, DecryptData returns its
    ''' input unchanged.
    ''' </summary>
    Private mbKey() As Byte

    Friend Property OwnerPassInput() As String
        Get
            Return msOwnerPassInput
        End Get
        Set(ByVal value As String)
            msOwnerPassInput = ThatsNull(value)
        End Set
    End Property

    Friend Property OwnerPassCrypted() As String
        Get
            ' BitConverter gives uppercase digits with the dashes removed, so bytes set from
            ' "28bf" read back as "28BF".
            Return BytesToHex(mbOwner)
        End Get
        Set(ByVal value As String)
            ' HexToBytes drops non-hex characters such as spaces or angle brackets, so "<28 BF>"
            ' gives two bytes.
            mbOwner = HexToBytes(value)
        End Set
    End Property

    Friend Property UserPassInput() As String
        Get
            Return msUserPassInput
        End Get
        Set(ByVal value As String)
            msUserPassInput = ThatsNull(value)
        End Set
    End Property

    Friend Property UserPassCrypted() As String
        Get
            Return BytesToHex(mbUser)
        End Get
        Set(ByVal value As String)
            mbUser = HexToBytes(value)
        End Set
    End Property

    Friend Property Permission() As Integer
        Get
            Return mlPermission
        End Get
        Set(ByVal value As Integer)
            mlPermission = value
        End Set
    End Property

    Friend Property Revision() As Integer
        Get
            Return mlRevision
        End Get
        Set(ByVal value As Integer)
            mlRevision = value
        End Set
    End Property

    Friend Property KeyLength() As Integer
        Get
            Return mlKeyLength
        End Get
        Set(ByVal value As Integer)
            mlKeyLength = value
        End Set
    End Property

    Friend Property FileID() As String
        Get
            Return BytesToHex(mbFileID)
        End Get
        Set(ByVal value As String)
            mbFileID = HexToBytes(value)
        End Set
    End Property

    ''' <summary>
    ''' True when the user password, or failing that the owner password, opens the file; the file
    ''' key is then kept for DecryptData.
    ''' </summary>
    Friend Function IsPossibleDecrypt() As Boolean
        ' Cleared first, so a failed call also drops any key found by an earlier successful call.
        mbKey = Nothing
        ' Unsupported revisions and /O or /U values shorter than 32 bytes are refused before any
        ' hashing.
        If mlRevision < 2 OrElse mlRevision > 4 OrElse mbOwner.Length < 32 OrElse mbUser.Length < 32 Then Return False
        ' Code page 28591 turns each character into one byte. An empty user password pads to the
        ' whole mbPad.
        Dim bKey() As Byte = MakeFileKey(PadPassword(Text.Encoding.GetEncoding(28591).GetBytes(msUserPassInput)))
        If CheckUserKey(bKey) Then
            mbKey = bKey
            Return True
        End If
        ' The owner password gives back the padded user password (Algorithm 7).
        Dim bUserPad() As Byte = DecryptOwner()
        ' If the user password recovered from /O also fails to reproduce /U, both attempts have
        ' failed.
        bKey = MakeFileKey(bUserPad)
        If CheckUserKey(bKey) Then
            mbKey = bKey
            Return True
        End If
        Return False
    End Function

    ''' <summary>Decrypts the data of object lObjNum (generation lGen) with the file key.</summary>
    Friend Function DecryptData(ByVal bData() As Byte, ByVal lObjNum As Integer, ByVal lGen As Integer, ByVal bAes As Boolean) As Byte()
        If mbKey Is Nothing OrElse bData Is Nothing OrElse bData.Length = 0 Then Return bData
        ' The object key input is the file key, then three bytes of the object number and two of
        ' the generation, lowest first. For example, object 300 generation 0 appends 2C 01 00 00
        ' 00.
        Dim b As New List(Of Byte)(mbKey)
        b.Add(CByte(lObjNum And 255))
        b.Add(CByte((lObjNum >> 8) And 255))
        b.Add(CByte((lObjNum >> 16) And 255))
        b.Add(CByte(lGen And 255))
        b.Add(CByte((lGen >> 8) And 255))
        If bAes Then b.AddRange(New Byte() {&H73, &H41, &H6C, &H54})
        Dim bHash() As Byte
        Using md5 As MD5 = MD5.Create()
            bHash = md5.ComputeHash(b.ToArray())
        End Using
        ' The file key length plus 5, capped at 16. A 5-byte key gives 10 and a 16-byte key gives
        ' 16.
        Dim lLen As Integer = Math.Min(mbKey.Length + 5, 16)
        Dim bObjKey(lLen - 1) As Byte
        Array.Copy(bHash, bObjKey, lLen)
        If bAes Then
            ' The first 16 bytes are the IV, and at least one 16-byte ciphertext block must
            ' follow. Shorter input returns an empty array.
            If bData.Length < 32 Then Return New Byte() {}
            Using aes As Aes = Aes.Create()
                aes.Key = bObjKey
                aes.Mode = CipherMode.CBC
                aes.Padding = PaddingMode.PKCS7
                Dim iv(15) As Byte
                Array.Copy(bData, iv, 16)
                aes.IV = iv
                Using dec As ICryptoTransform = aes.CreateDecryptor()
                    Return dec.TransformFinalBlock(bData, 16, bData.Length - 16)
                End Using
            End Using
        End If
        ' RC4 is symmetric, so the same routine that encrypts also decrypts.
        Return Rc4(bObjKey, bData)
    End Function

    Private Function KeyBytes() As Integer
        ' For example, 40 or 0 bits give 5 bytes, and 128 bits give 16.
        If mlRevision = 2 Then Return 5
        Dim l As Integer = mlKeyLength \ 8
        If l < 5 Then l = 5
        If l > 16 Then l = 16
        Return l
    End Function

    Private Function PadPassword(ByVal bPass() As Byte) As Byte()
        Dim r(31) As Byte
        ' Passwords longer than 32 bytes are cut. A 3-byte password is followed by the first 29
        ' pad bytes.
        Dim n As Integer = Math.Min(bPass.Length, 32)
        Array.Copy(bPass, r, n)
        Array.Copy(mbPad, 0, r, n, 32 - n)
        Return r
    End Function

    ''' <summary>Algorithm 2: the file key from a padded user password.</summary>
    Private Function MakeFileKey(ByVal bPaddedPass() As Byte) As Byte()
        Dim n As Integer = KeyBytes()
        Dim b As New List(Of Byte)(bPaddedPass)
        ' Hash input order: padded password, the first 32 bytes of /O, the four /P bytes, then the
        ' file ID.
        b.AddRange(mbOwner.Take(32))
        b.Add(CByte(mlPermission And 255))
        b.Add(CByte((mlPermission >> 8) And 255))
        b.Add(CByte((mlPermission >> 16) And 255))
        b.Add(CByte((mlPermission >> 24) And 255))
        b.AddRange(mbFileID)
        Dim bHash() As Byte
        Using md5 As MD5 = MD5.Create()
            bHash = md5.ComputeHash(b.ToArray())
            If mlRevision >= 3 Then
                ' For revisions 3 and 4, each of the 50 extra rounds hashes only the first n bytes
                ' of the previous hash.
                For i As Integer = 1 To 50
                    bHash = md5.ComputeHash(bHash, 0, n)
                Next
            End If
        End Using
        Dim r(n - 1) As Byte
        Array.Copy(bHash, r, n)
        Return r
    End Function

    ''' <summary>Algorithms 4 and 5: does the key reproduce /U?</summary>
    Private Function CheckUserKey(ByVal bKey() As Byte) As Boolean
        If mlRevision = 2 Then
            ' Revision 2: RC4 of the pad under the key must equal all 32 bytes of /U.
            Return Rc4(bKey, mbPad).SequenceEqual(mbUser.Take(32))
        End If
        Dim bHash() As Byte
        Using md5 As MD5 = MD5.Create()
            bHash = md5.ComputeHash(mbPad.Concat(mbFileID).ToArray())
        End Using
        ' The first round uses the key itself, and rounds 1 to 19 use the key XORed with the round
        ' number. Only the first 16 bytes of /U are compared.
        Dim x() As Byte = Rc4(bKey, bHash)
        For i As Integer = 1 To 19
            x = Rc4(XorKey(bKey, i), x)
        Next
        Return x.SequenceEqual(mbUser.Take(16))
    End Function

    Private Function DecryptOwner() As Byte()
        Dim n As Integer = KeyBytes()
        Dim bHash() As Byte
        Using md5 As MD5 = MD5.Create()
            ' For revisions 3 and 4, unlike MakeFileKey, each of the 50 extra rounds rehashes the
            ' full 16-byte hash.
            bHash = md5.ComputeHash(PadPassword(Text.Encoding.GetEncoding(28591).GetBytes(msOwnerPassInput)))
            If mlRevision >= 3 Then
                For i As Integer = 1 To 50
                    bHash = md5.ComputeHash(bHash)
                Next
            End If
        End Using
        Dim bKey(n - 1) As Byte
        Array.Copy(bHash, bKey, n)
        Dim x() As Byte = mbOwner.Take(32).ToArray()
        If mlRevision = 2 Then Return Rc4(bKey, x)
        ' Runs the 20 rounds of CheckUserKey backwards, from 19 down to 0, so the result is the
        ' padded user password that IsPossibleDecrypt passes to MakeFileKey.
        For i As Integer = 19 To 0 Step -1
            x = Rc4(XorKey(bKey, i), x)
        Next
        Return x
    End Function

    Private Shared Function XorKey(ByVal bKey() As Byte, ByVal i As Integer) As Byte()
        Dim r(bKey.Length - 1) As Byte
        For k As Integer = 0 To bKey.Length - 1
            ' The round number is at most 19, so the XOR result always fits in a byte.
            r(k) = CByte(bKey(k) Xor i)
        Next
        Return r
    End Function

    ''' <summary>
    ''' Key scheduling fills and shuffles s, then each keystream byte is XORed into the data. The
    ''' output has the input's length, and empty data gives an empty array.
    ''' </summary>
    Private Shared Function Rc4(ByVal bKey() As Byte, ByVal bData() As Byte) As Byte()
        Dim s(255) As Byte
        Dim i As Integer
        Dim j As Integer = 0
        Dim t As Byte
        For i = 0 To 255
            s(i) = CByte(i)
        Next
        For i = 0 To 255
            ' The mask keeps j within 0 to 255 for indexing s.
            j = (j + s(i) + bKey(i Mod bKey.Length)) And 255
            t = s(i) : s(i) = s(j) : s(j) = t
        Next
        Dim r(bData.Length - 1) As Byte
        i = 0
        j = 0
        For k As Integer = 0 To bData.Length - 1
            i = (i + 1) And 255
            j = (j + s(i)) And 255
            t = s(i) : s(i) = s(j) : s(j) = t
            ' CInt makes the sum an Integer, so adding two Bytes cannot overflow before the mask
            ' is applied.
            r(k) = bData(k) Xor s((CInt(s(i)) + s(j)) And 255)
        Next
        Return r
    End Function

    Private Shared Function HexToBytes(ByVal sHex As String) As Byte()
        Dim h As String = ""
        For Each c As Char In ThatsNull(sHex)
            If Uri.IsHexDigit(c) Then h &= c
        Next
        ' An odd digit count gets a trailing zero, so "ABC" gives AB C0.
        If h.Length Mod 2 = 1 Then h &= "0"
        ' No hex digits at all gives an upper bound of -1, which is an empty array.
        Dim r(h.Length \ 2 - 1) As Byte
        For i As Integer = 0 To r.Length - 1
            r(i) = Convert.ToByte(h.Substring(i * 2, 2), 16)
        Next
        Return r
    End Function

    Private Shared Function BytesToHex(ByVal b() As Byte) As String
        Return BitConverter.ToString(b).Replace("-", "")
    End Function
End Class
