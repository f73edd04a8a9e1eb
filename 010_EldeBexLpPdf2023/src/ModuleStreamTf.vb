' Holds the module-wide font state used while decoding PDF text-show strings: font entries (gtTf),
' a cache of CMap objects indexed by genmCmap (gcCmap), width objects (gcW) and XObject records.
' Font entries are added with AddTf and found with TfNameToTfIndex. Each entry's eCmapId chooses
' how TjWordToTjChar splits words, held as columns of a 2-D string array, into one column per
' character with its text, code and CID. TjCharToTjWord then merges characters back into words.
' InitializeTf must run first, because it creates the spare slots that AddTf and AddW fill and it
' empties the CMap cache. The decoders call gcCmap directly, so AddCmap must have filled the
' entry's slot beforehand.
Option Explicit On
Imports System
Imports System.IO
Imports System.Runtime.InteropServices

Friend Module ModuleStreamTf

    ''' <summary>
    ''' One slot per genmCmap value from ecmpNone (0) to ecmpEnd (88), hence the upper bound 88;
    ''' slots start as Nothing, are filled by AddCmap and are cleared by TerminateCmap.
    ''' </summary>
    Friend gcCmap(88) As ClassCmap           'cmapクラス

    ''' <summary>
    ''' After InitializeTf, indices 0 to glTfCount-1 are entries in use and index glTfCount is an
    ''' initialised spare that AddTf hands out next.
    ''' </summary>
    Friend gtTf() As gtypTf
    Friend gtXObject() As gtypXObject

    ''' <summary>
    ''' Order matters: TjWordToTjChar tests Identity_H to Identity_H24 and NoneToUnicode to
    ''' NoneToUnicode36 as ranges, and gcCmap is sized to ecmpEnd, so inserting a member inside
    ''' either run or before ecmpEnd shifts those ranges and the array size.
    ''' </summary>
    Friend Enum genmCmap
        ecmpNone                                    '0
        ecmp90ms_RKSJ_H
        ecmp90msp_RKSJ_H
        ecmp90ms_RKSJ_V
        ecmp90msp_RKSJ_V
        ecmpUniJIS_UCS2_H
        ecmpUniJIS_UCS2_HW_H
        ecmpUniJIS_UCS2_V
        ecmpUniJIS_UCS2_HW_V
        ecmpUniJIS_UTF16_H
        ecmpUniJIS_UTF16_V
        ecmpUniJIS_UTF32_H
        ecmpUniJIS_UTF32_V
        ecmpUniJIS_UTF8_H
        ecmpUniJIS_UTF8_V
        ecmpUniJISX0213_UTF32_H
        ecmpUniJISX0213_UTF32_V
        ecmpUniJISX02132004_UTF32_H
        ecmpUniJISX02132004_UTF32_V
        ecmpStandardEncoding
        ecmpMacRomanEncoding
        ecmpWinAnsiEncoding
        ecmpPDFDocEncoding
        ecmpSymbolFont
        ecmpUnknown
        ecmpIdentity_H
        ecmpIdentity_H1
        ecmpIdentity_H2
        ecmpIdentity_H3
        ecmpIdentity_H4
        ecmpIdentity_H5
        ecmpIdentity_H6
        ecmpIdentity_H7
        ecmpIdentity_H8
        ecmpIdentity_H9
        ecmpIdentity_H10
        ecmpIdentity_H11
        ecmpIdentity_H12
        ecmpIdentity_H13
        ecmpIdentity_H14
        ecmpIdentity_H15
        ecmpIdentity_H16
        ecmpIdentity_H17
        ecmpIdentity_H18
        ecmpIdentity_H19
        ecmpIdentity_H20
        ecmpIdentity_H21
        ecmpIdentity_H22
        ecmpIdentity_H23
        ecmpIdentity_H24
        ecmpNoneToUnicode
        ecmpNoneToUnicode1
        ecmpNoneToUnicode2
        ecmpNoneToUnicode3
        ecmpNoneToUnicode4
        ecmpNoneToUnicode5
        ecmpNoneToUnicode6
        ecmpNoneToUnicode7
        ecmpNoneToUnicode8
        ecmpNoneToUnicode9
        ecmpNoneToUnicode10
        ecmpNoneToUnicode11
        ecmpNoneToUnicode12
        ecmpNoneToUnicode13
        ecmpNoneToUnicode14
        ecmpNoneToUnicode15
        ecmpNoneToUnicode16
        ecmpNoneToUnicode17
        ecmpNoneToUnicode18
        ecmpNoneToUnicode19
        ecmpNoneToUnicode20
        ecmpNoneToUnicode21
        ecmpNoneToUnicode22
        ecmpNoneToUnicode23
        ecmpNoneToUnicode24
        ecmpNoneToUnicode25
        ecmpNoneToUnicode26
        ecmpNoneToUnicode27
        ecmpNoneToUnicode28
        ecmpNoneToUnicode29
        ecmpNoneToUnicode30
        ecmpNoneToUnicode31
        ecmpNoneToUnicode32
        ecmpNoneToUnicode33
        ecmpNoneToUnicode34
        ecmpNoneToUnicode35
        ecmpNoneToUnicode36
        ecmpError
        ecmpEnd                                     '88
        ' CMaps that take the code as Unicode for widths (ClassW.CidToW); they have no gcCmap slot.
        ecmpHojo
        ecmpNec
        ecmpNecV
        ecmpEtenms
        ecmpEtenmsV
        ecmpFive
        ecmpFiveV
        ecmpJis78
        ecmpJis78V
        ecmpJis78ms1
        ecmpJis78ms2
        ecmpJis90H
        ecmpJis90V
    End Enum

    ''' <summary>
    ''' Indices 0 to glWCount-1 are width entries in use; index glWCount holds a spare ClassW that
    ''' AddW replaces.
    ''' </summary>
    Friend gcW() As ClassW

    Friend glTfIndex As Integer                         'gtTfのindex
    Friend glTfCount As Integer                         'gtTfの数
    ''' <summary>
    ''' Number of gcW entries in use, which is also the index of the spare slot.
    ''' </summary>
    Friend glWCount As Integer

    ''' <summary>
    ''' Record for an XObject; Init resets the id, name and parent id and does not touch byStream.
    ''' </summary>
    Friend Structure gtypXObject
        Public lObjID As Integer
        Public sName As String
        Public lParentObjID As Integer
        Public byStream() As Byte
        Friend Sub Init()
            lObjID = 0
            sName = ""
            lParentObjID = 0
        End Sub
    End Structure

    ''' <summary>
    ''' One font entry. TfNameToTfIndex searches sObjIDs for ",id,", so it must be a comma-separated
    ''' list with a comma before the first id and after the last, e.g. ",12,40,".
    ''' </summary>
    Friend Structure gtypTf
        Public sObjIDs As String
        Public sTfName As String
        Public sBaseFontName As String
        Public eCmapId As genmCmap
        Public lWIndex As Integer
        Friend Sub Init()
            sObjIDs = ""
            sTfName = ""
            sBaseFontName = ""
            eCmapId = genmCmap.ecmpNone
            lWIndex = 0
        End Sub
    End Structure

    ''' <summary>
    ''' Resets the font list to zero entries with an initialised spare at index 0, rebuilds the
    ''' width list the same way and drops every cached CMap, so later AddTf, AddW and AddCmap calls
    ''' start from empty.
    ''' </summary>
    Friend Sub InitializeTf()
        glTfIndex = 0
        glTfCount = 0
        gtTf = Nothing
        ReDim gtTf(0)
        gtTf(0) = New gtypTf
        gtTf(0).Init()
        InitializeW()
        TerminateCmap()
    End Sub

    ''' <summary>
    ''' Leaves gtTf as Nothing with zero counts, disposes the width entries and rebuilds that list
    ''' with one spare, and empties the CMap cache.
    ''' </summary>
    Friend Sub TerminateTf()
        Dim i As Integer
        For i = 0 To glTfCount - 1
            gtTf(i).sObjIDs = ""
            gtTf(i).sTfName = ""
            gtTf(i).sBaseFontName = ""
            gtTf(i).eCmapId = genmCmap.ecmpNone
            gtTf(i).lWIndex = 0
        Next
        glTfIndex = 0
        glTfCount = 0
        gtTf = Nothing
        TerminateW()
        TerminateCmap()
    End Sub

    ''' <summary>
    ''' Grows the array by one and initialises the new last slot, then returns the index of the
    ''' former spare, which becomes the caller's entry. Example: after InitializeTf the count is 0;
    ''' AddTf raises it to 1, allocates slots 0 and 1, initialises slot 1 and returns 0.
    ''' </summary>
    Friend Function AddTf() As Integer
        Dim lTfIndex As Integer
        glTfCount = glTfCount + 1
        ReDim Preserve gtTf(glTfCount)
        gtTf(glTfCount) = New gtypTf
        gtTf(glTfCount).Init()
        lTfIndex = glTfCount - 1
        AddTf = lTfIndex
    End Function

    ''' <summary>
    ''' Creates the CMap object only when its slot is empty, so repeated calls for one id share a
    ''' single ClassCmap; ids after ecmpEnd have no slot and raise an index error.
    ''' </summary>
    Friend Sub AddCmap(ByRef eCmapId As genmCmap)
        If gcCmap(eCmapId) Is Nothing Then
            gcCmap(eCmapId) = New ClassCmap
        End If
    End Sub

    ''' <summary>
    ''' Linear search that returns the index of the first entry named sTfName, or -1. With lTfObjId
    ''' left at -1 any such entry matches. Otherwise that first name match must also list the id in
    ''' sObjIDs; if it does not, the result is -1 even when a later entry with the same name lists
    ''' it.
    ''' </summary>
    Friend Function TfNameToTfIndex(ByRef sTfName As String, Optional ByRef lTfObjId As Integer = -1) As Integer
        Dim i As Integer
        Dim bFound As Boolean
        For i = 0 To glTfCount - 1
            If sTfName = gtTf(i).sTfName Then
                If lTfObjId = -1 Then
                    bFound = True
                Else
                    bFound = InStr(gtTf(i).sObjIDs, "," & lTfObjId & ",") > 0
                End If
                Exit For
            End If
        Next
        ' When the loop runs to the end, i is left at glTfCount, so it is replaced by -1 to signal
        ' no match.
        If bFound = False Then
            i = -1
        End If
        TfNameToTfIndex = i
    End Function

    ''' <summary>
    ''' Puts a new ClassW with the given object id in the current spare slot, grows the array and
    ''' puts a fresh spare after it, then returns the index used. Example: with glWCount 2 the entry
    ''' goes into slot 2, glWCount becomes 3, slot 3 is the new spare and 2 is returned.
    ''' </summary>
    Friend Function AddW(ByRef lObjID As Object) As Integer
        Dim lWIndex As Integer
        gcW(glWCount) = New ClassW
        gcW(glWCount).ObjID = lObjID
        glWCount = glWCount + 1
        ReDim Preserve gcW(glWCount)
        gcW(glWCount) = New ClassW
        lWIndex = glWCount - 1
        AddW = lWIndex
    End Function

    ''' <summary>
    ''' Linear search of the gcW entries in use for the first with this ObjID; returns its index, or
    ''' -1 when none matches, in the same way as TfNameToTfIndex.
    ''' </summary>
    Friend Function WObjIdToWindex(ByRef lWObjId As Integer) As Integer
        Dim i As Integer
        Dim bFound As Boolean
        For i = 0 To glWCount - 1
            If gcW(i).ObjID = lWObjId Then
                bFound = True
                Exit For
            End If
        Next
        If bFound = False Then
            i = -1
        End If
        WObjIdToWindex = i
    End Function


    ''' <summary>
    ''' Both arrays are indexed (row, column), one column per word or character. Row 1 holds the
    ''' text, row 2 the code in hex, row 3 the CID in hex, row 4 a value kept only on a word's first
    ''' character, and rows 5 and 6 are written as "0". The font's eCmapId picks the decoder. Ids
    ''' that match no case, such as ecmpNone or ecmpError, call no decoder and leave lTjCharCnt as
    ''' passed in.
    ''' </summary>
    Friend Sub TjWordToTjChar(ByRef lTfIndex As Integer, ByRef sTjWord(,) As String, ByRef lTjWordCnt As Integer, ByRef sTjChar(,) As String, ByRef lTjCharCnt As Integer)
        Select Case gtTf(lTfIndex).eCmapId
            ' ecmpUnknown, which CmapNameToCmapId returns for any name it does not list, is
            ' decoded as Shift-JIS here.
            Case genmCmap.ecmp90ms_RKSJ_H, genmCmap.ecmp90msp_RKSJ_H, genmCmap.ecmp90ms_RKSJ_V, genmCmap.ecmp90msp_RKSJ_V, genmCmap.ecmpUnknown
                TjWordToTjCharShiftJis(gtTf(lTfIndex).eCmapId, sTjWord, lTjWordCnt, sTjChar, lTjCharCnt)
            ' All of Identity_H to Identity_H24 share one decoder, which reads its CMap through
            ' gtTf(glTfIndex) rather than lTfIndex.
            Case genmCmap.ecmpIdentity_H To genmCmap.ecmpIdentity_H24
                TjWordToTjCharIdentityHFromCid(sTjWord, lTjWordCnt, sTjChar, lTjCharCnt)
            Case genmCmap.ecmpUniJIS_UCS2_HW_H, genmCmap.ecmpUniJIS_UCS2_H, genmCmap.ecmpUniJIS_UCS2_HW_V, genmCmap.ecmpUniJIS_UCS2_V, genmCmap.ecmpUniJIS_UTF16_H, genmCmap.ecmpUniJIS_UTF16_V _
                , genmCmap.ecmpUniJIS_UTF32_H, genmCmap.ecmpUniJIS_UTF32_V, genmCmap.ecmpUniJIS_UTF8_H, genmCmap.ecmpUniJIS_UTF8_V, genmCmap.ecmpUniJISX0213_UTF32_H, genmCmap.ecmpUniJISX0213_UTF32_V _
                , genmCmap.ecmpUniJISX02132004_UTF32_H, genmCmap.ecmpUniJISX02132004_UTF32_V
                TjWordToTjCharUniJis(gtTf(lTfIndex).eCmapId, sTjWord, lTjWordCnt, sTjChar, lTjCharCnt)
            Case genmCmap.ecmpNoneToUnicode To genmCmap.ecmpNoneToUnicode36
                TjWordToTjCharFromCid(gtTf(lTfIndex).eCmapId, sTjWord, lTjWordCnt, sTjChar, lTjCharCnt)
            ' The single-byte encodings and the symbol font share the two-hex-digit decoder.
            Case genmCmap.ecmpStandardEncoding, genmCmap.ecmpMacRomanEncoding, genmCmap.ecmpWinAnsiEncoding, genmCmap.ecmpPDFDocEncoding, genmCmap.ecmpSymbolFont
                TjWordToTjCharFromCid2Byte(gtTf(lTfIndex).eCmapId, sTjWord, lTjWordCnt, sTjChar, lTjCharCnt)
        End Select
        ' Column lTjCharCnt, one past the last character, gets row 4 = "0" as an end marker.
        ' TjCharToTjWord reads row 4 of the next column to decide whether to start a word, so a
        ' stale value here would add an empty final word. The decoders keep lTjCharCnt at or below
        ' UBound(sTjChar, 2), so this column exists.
        sTjChar(4, lTjCharCnt) = "0"
        sTjChar(5, lTjCharCnt) = "0"
        sTjChar(6, lTjCharCnt) = "0"
    End Sub

    ''' <summary>
    ''' Concatenates rows 1 to 3 of consecutive characters into words and starts a new word at each
    ''' character whose row-4 value ThatsNullNum turns into a nonzero number; that word takes the
    ''' character's rows 4 to 6. Example: if only C's row 4 is nonzero, the characters A, B, C give
    ''' the words "AB" and "C".
    ''' </summary>
    Friend Sub TjCharToTjWord(ByRef sTjWord(,) As String, ByRef lTjWordCnt As Integer, ByRef sTjChar(,) As String, ByRef lTjCharCnt As Integer)
        Dim i As Integer
        ' Word 0 always gets row 4 = "0", whatever character 0 carries, and takes rows 5 and 6
        ' from character 0.
        sTjWord(1, 0) = ""
        sTjWord(2, 0) = ""
        sTjWord(3, 0) = ""
        sTjWord(4, 0) = "0"
        sTjWord(5, 0) = sTjChar(5, 0)
        sTjWord(6, 0) = sTjChar(6, 0)
        ' With no characters, lTjWordCnt is left as passed in and only word 0's rows are reset.
        If lTjCharCnt > 0 Then lTjWordCnt = 1
        For i = 0 To lTjCharCnt - 1
            sTjWord(1, lTjWordCnt - 1) = sTjWord(1, lTjWordCnt - 1) & sTjChar(1, i)
            sTjWord(2, lTjWordCnt - 1) = sTjWord(2, lTjWordCnt - 1) & sTjChar(2, i)
            sTjWord(3, lTjWordCnt - 1) = sTjWord(3, lTjWordCnt - 1) & sTjChar(3, i)
            ' Reads column i + 1, so for the last character this is the end marker written by
            ' TjWordToTjChar; a new word's rows 1 to 3 are cleared before characters are appended
            ' to them.
            If ThatsNullNum(sTjChar(4, i + 1), 0) <> 0 Then
                sTjWord(1, lTjWordCnt) = ""
                sTjWord(2, lTjWordCnt) = ""
                sTjWord(3, lTjWordCnt) = ""
                sTjWord(4, lTjWordCnt) = sTjChar(4, i + 1)
                sTjWord(5, lTjWordCnt) = sTjChar(5, i + 1)
                sTjWord(6, lTjWordCnt) = sTjChar(6, i + 1)
                lTjWordCnt += 1
            End If
        Next
    End Sub


    ''' <summary>
    ''' Splits each word's row 3 into 4-hex-digit CIDs and maps each one through the CMap of
    ''' gtTf(glTfIndex), so glTfIndex must point at the font being decoded and its gcCmap slot must
    ''' be filled. Row 2 receives the mapped Unicode hex, which can hold several 4-digit units, and
    ''' row 1 receives their text. Words with an empty row 3 produce no characters.
    ''' </summary>
    Private Sub TjWordToTjCharIdentityHFromCid(ByRef sTjWord(,) As String, ByRef lTjWordCnt As Integer, ByRef sTjChar(,) As String, ByRef lTjCharCnt As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim sTjWordCid As String
        Dim sTjWordCidLoop As String
        Dim k As Integer
        ' Any failing statement is skipped, so a missing CMap or bad hex leaves that cell
        ' unchanged and decoding continues.
        On Error Resume Next
        lTjCharCnt = 0
        For i = 0 To lTjWordCnt - 1
            sTjWordCid = sTjWord(3, i)
            For j = 1 To Len(sTjWordCid) Step 4
                sTjWordCidLoop = Mid(sTjWordCid, j, 4)
                sTjChar(2, lTjCharCnt) = gcCmap(gtTf(glTfIndex).eCmapId).CidToUnicode(sTjWordCidLoop)
                ' Several units, e.g. "00660069", are converted one by one and appended, giving
                ' two characters of text for one CID; row 1 is appended to, so it must be empty on
                ' entry.
                If Len(sTjChar(2, lTjCharCnt)) > 0 Then
                    For k = 1 To Len(sTjChar(2, lTjCharCnt)) Step 4
                        sTjChar(1, lTjCharCnt) = sTjChar(1, lTjCharCnt) & GetUnicodeChar(Mid(sTjChar(2, lTjCharCnt), k, 4))
                    Next
                Else
                    ' When there is no mapping, the CID value itself is used as the character
                    ' code, e.g. "0041" becomes "A".
                    sTjChar(1, lTjCharCnt) = Chr(CInt("&H" & sTjWordCidLoop))
                End If
                sTjChar(3, lTjCharCnt) = sTjWordCidLoop
                ' Only a word's first character inherits the word's row 4; the others get "0", so
                ' TjCharToTjWord does not split the word again.
                If j <= 1 Then
                    sTjChar(4, lTjCharCnt) = sTjWord(4, i)
                Else
                    sTjChar(4, lTjCharCnt) = "0"
                End If
                sTjChar(5, lTjCharCnt) = "0"
                sTjChar(6, lTjCharCnt) = "0"
                lTjCharCnt += 1
                ' Stops once the next character would land in the last column, which is kept for
                ' the end marker. Example: with UBound(sTjChar, 2) = 100, at most 100 characters
                ' (columns 0 to 99) are kept and the rest of the text is dropped.
                If lTjCharCnt > UBound(sTjChar, 2) Then
                    lTjCharCnt -= 1
                    Exit Sub
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Decodes the Unicode-based CMaps. A word's CID in row 3 is preferred, then its code in row 2;
    ''' a word with only row-1 text produces no characters. Either form is read four hex digits at a
    ''' time, and the CMap supplies the other form.
    ''' </summary>
    Private Sub TjWordToTjCharUniJis(ByRef eCmapId As genmCmap, ByRef sTjWord(,) As String, ByRef lTjWordCnt As Integer, ByRef sTjChar(,) As String, ByRef lTjCharCnt As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim sTjWordLoop As String = ""
        Dim sTjWordCidLoop As String = ""
        Dim sTjWordUnicodeLoop As String = ""
        Dim eTjItem As ClassStream.GEnumTjItem
        On Error Resume Next
        lTjCharCnt = 0
        For i = 0 To lTjWordCnt - 1
            ' Len returns zero for an empty string, which If treats as False, so this tests for a
            ' non-empty row.
            If Len(sTjWord(3, i)) Then
                sTjWordLoop = sTjWord(3, i)
                eTjItem = ClassStream.GEnumTjItem.etjiCid
            ElseIf Len(sTjWord(2, i)) Then
                sTjWordLoop = sTjWord(2, i)
                eTjItem = ClassStream.GEnumTjItem.etjiCode
            ElseIf Len(sTjWord(1, i)) Then
                sTjWordLoop = sTjWord(1, i)
                eTjItem = ClassStream.GEnumTjItem.etjiNone
            Else
                eTjItem = ClassStream.GEnumTjItem.etjiNone
            End If
            If eTjItem <> ClassStream.GEnumTjItem.etjiNone Then
                For j = 1 To Len(sTjWordLoop) Step 4
                    If eTjItem = ClassStream.GEnumTjItem.etjiCode Then
                        sTjWordUnicodeLoop = Mid(sTjWordLoop, j, 4)
                        ' A Unicode code is mapped to its CID, and its text comes straight from
                        ' GetUnicodeChar.
                        sTjWordCidLoop = gcCmap(eCmapId).CodeToCid(sTjWordUnicodeLoop)
                        sTjChar(1, lTjCharCnt) = GetUnicodeChar(sTjWordUnicodeLoop)
                        sTjChar(2, lTjCharCnt) = sTjWordUnicodeLoop
                        sTjChar(3, lTjCharCnt) = sTjWordCidLoop
                    ElseIf eTjItem = ClassStream.GEnumTjItem.etjiCid Then
                        sTjWordCidLoop = Mid(sTjWordLoop, j, 4)
                        sTjChar(2, lTjCharCnt) = gcCmap(eCmapId).CidToUnicode(sTjWordCidLoop)

                        ' If a 4-digit CID has no mapping and starts with "00", it is retried with
                        ' its last two digits, e.g. "0041" as "41".
                        If Len(sTjChar(2, lTjCharCnt)) = 0 Then
                            If Left(sTjWordCidLoop, 2) = "00" Then
                                sTjChar(2, lTjCharCnt) = gcCmap(eCmapId).CidToUnicode(Mid(sTjWordCidLoop, 3))
                            End If
                        End If

                        If Len(sTjChar(2, lTjCharCnt)) > 0 Then
                            For k = 1 To Len(sTjChar(2, lTjCharCnt)) Step 4
                                sTjChar(1, lTjCharCnt) = sTjChar(1, lTjCharCnt) & GetUnicodeChar(Mid(sTjChar(2, lTjCharCnt), k, 4))
                            Next
                        End If

                        sTjChar(3, lTjCharCnt) = sTjWordCidLoop
                    End If
                    If j <= 1 Then
                        sTjChar(4, lTjCharCnt) = sTjWord(4, i)
                    Else
                        sTjChar(4, lTjCharCnt) = "0"
                    End If
                    sTjChar(5, lTjCharCnt) = "0"
                    sTjChar(6, lTjCharCnt) = "0"
                    lTjCharCnt += 1
                    If lTjCharCnt > UBound(sTjChar, 2) Then
                        lTjCharCnt -= 1
                        Exit Sub
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads words like TjWordToTjCharUniJis does, for the NoneToUnicode CMaps, except that a word
    ''' given by code fills only rows 2 and 3, and row 1 keeps whatever it held.
    ''' </summary>
    Private Sub TjWordToTjCharFromCid(ByRef eCmapId As genmCmap, ByRef sTjWord(,) As String, ByRef lTjWordCnt As Integer, ByRef sTjChar(,) As String, ByRef lTjCharCnt As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim sTjWordLoop As String = ""
        Dim sTjWordCidLoop As String = ""
        Dim sTjWordUnicodeLoop As String = ""
        Dim eTjItem As ClassStream.GEnumTjItem
        On Error Resume Next
        lTjCharCnt = 0
        For k = 0 To lTjWordCnt - 1
            If Len(sTjWord(3, k)) Then
                sTjWordLoop = sTjWord(3, k)
                eTjItem = ClassStream.GEnumTjItem.etjiCid
            ElseIf Len(sTjWord(2, k)) Then
                sTjWordLoop = sTjWord(2, k)
                eTjItem = ClassStream.GEnumTjItem.etjiCode
            ElseIf Len(sTjWord(1, k)) Then
                sTjWordLoop = sTjWord(1, k)
                eTjItem = ClassStream.GEnumTjItem.etjiNone
            Else
                eTjItem = ClassStream.GEnumTjItem.etjiNone
            End If
            If eTjItem <> ClassStream.GEnumTjItem.etjiNone Then
                For j = 1 To Len(sTjWordLoop) Step 4
                    If eTjItem = ClassStream.GEnumTjItem.etjiCode Then
                        sTjWordUnicodeLoop = Mid(sTjWordLoop, j, 4)
                        sTjWordCidLoop = gcCmap(eCmapId).CodeToCid(sTjWordUnicodeLoop)
                        sTjChar(2, lTjCharCnt) = sTjWordUnicodeLoop
                        sTjChar(3, lTjCharCnt) = sTjWordCidLoop
                    ElseIf eTjItem = ClassStream.GEnumTjItem.etjiCid Then
                        sTjWordCidLoop = Mid(sTjWordLoop, j, 4)
                        sTjChar(2, lTjCharCnt) = gcCmap(eCmapId).CidToUnicode(sTjWordCidLoop)

                        ' Same two-digit retry as in TjWordToTjCharUniJis.
                        If Len(sTjChar(2, lTjCharCnt)) = 0 Then
                            If Left(sTjWordCidLoop, 2) = "00" Then
                                sTjChar(2, lTjCharCnt) = gcCmap(eCmapId).CidToUnicode(Mid(sTjWordCidLoop, 3))
                            End If
                        End If

                        If Len(sTjChar(2, lTjCharCnt)) > 0 Then
                            For i = 1 To Len(sTjChar(2, lTjCharCnt)) Step 4
                                sTjChar(1, lTjCharCnt) = sTjChar(1, lTjCharCnt) & GetUnicodeChar(Mid(sTjChar(2, lTjCharCnt), i, 4))
                            Next
                        End If

                        sTjChar(3, lTjCharCnt) = sTjWordCidLoop
                    End If
                    If j <= 1 Then
                        sTjChar(4, lTjCharCnt) = sTjWord(4, k)
                    Else
                        sTjChar(4, lTjCharCnt) = "0"
                    End If
                    sTjChar(5, lTjCharCnt) = "0"
                    sTjChar(6, lTjCharCnt) = "0"
                    lTjCharCnt += 1
                    If lTjCharCnt > UBound(sTjChar, 2) Then
                        lTjCharCnt -= 1
                        Exit Sub
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Decodes single-byte encodings: a code in row 2 is preferred, then row 3, then row-1 text.
    ''' The GEnumTjItem value is used directly as the row index into sTjWord. Each character gets
    ''' its two-digit code in row 2 and the same code, sized to four digits by KetaSoroe, in row 3.
    ''' </summary>
    Private Sub TjWordToTjCharFromCid2Byte(ByRef eCmapId As genmCmap, ByRef sTjWord(,) As String, ByRef lTjWordCnt As Integer, ByRef sTjChar(,) As String, ByRef lTjCharCnt As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim sTjWordLoop As String = ""
        Dim sTjWordCharCodeLoop As String = ""
        Dim sTjWordMojiLoop As String = ""
        Dim eTjItem As ClassStream.GEnumTjItem
        Dim lStep As Integer
        Dim lPitch As Integer
        Dim l As Integer
        On Error Resume Next
        lTjCharCnt = 0
        For k = 0 To lTjWordCnt - 1
            If Len(sTjWord(2, k)) Then
                eTjItem = ClassStream.GEnumTjItem.etjiCode
            ElseIf Len(sTjWord(3, k)) Then
                eTjItem = ClassStream.GEnumTjItem.etjiCid
            ElseIf Len(sTjWord(1, k)) Then
                eTjItem = ClassStream.GEnumTjItem.etjiMoji
            Else
                eTjItem = ClassStream.GEnumTjItem.etjiNone
            End If
            lStep = 1
            lPitch = 1
            sTjWordLoop = sTjWord(eTjItem, k)
            Do While lStep <= Len(sTjWordLoop)
                Select Case eTjItem
                    Case ClassStream.GEnumTjItem.etjiCode
                        sTjWordCharCodeLoop = Mid(sTjWordLoop, lStep, 2)
                        l = CInt("&h" & sTjWordCharCodeLoop)
                        ' Example: code "4142" gives "A" with code "41", then "B" with code "42".
                        sTjWordMojiLoop = Chr(CInt("&h" & sTjWordCharCodeLoop))
                        lPitch = 2
                    Case ClassStream.GEnumTjItem.etjiMoji
                        sTjWordMojiLoop = Mid(sTjWordLoop, lStep, 1)
                        ' Asc gives the character's code in the system ANSI code page, and Hex
                        ' turns it into the row-2 value.
                        l = Asc(sTjWordMojiLoop)
                        sTjWordCharCodeLoop = Hex(l)
                        sTjWordCharCodeLoop = KetaSoroe(sTjWordCharCodeLoop, 2)
                        lPitch = 1
                End Select
                sTjChar(1, lTjCharCnt) = sTjWordMojiLoop
                sTjChar(2, lTjCharCnt) = sTjWordCharCodeLoop
                sTjChar(3, lTjCharCnt) = KetaSoroe(sTjWordCharCodeLoop, 4)
                If lStep <= 1 Then
                    sTjChar(4, lTjCharCnt) = sTjWord(4, k)
                Else
                    sTjChar(4, lTjCharCnt) = "0"
                End If
                sTjChar(5, lTjCharCnt) = "0"
                sTjChar(6, lTjCharCnt) = "0"
                lTjCharCnt += 1
                If lTjCharCnt > UBound(sTjChar, 2) Then
                    lTjCharCnt -= 1
                    Exit Sub
                End If
                ' lPitch is 2 for hex codes and 1 for text, so lStep lands on the start of the
                ' next character.
                lStep += lPitch
            Loop
        Next
    End Sub


    ''' <summary>
    ''' Decodes Shift-JIS: a code in row 2 is preferred, then row 3, then row-1 text, and each
    ''' character's CID comes from CodeToCid on its code. This decoder has no On Error Resume Next,
    ''' so a failing lookup or conversion raises to the caller.
    ''' </summary>
    Private Sub TjWordToTjCharShiftJis(ByRef eCmapId As genmCmap, ByRef sTjWord(,) As String, ByRef lTjWordCnt As Integer, ByRef sTjChar(,) As String, ByRef lTjCharCnt As Integer)
        Dim lWord As Integer
        Dim j As Integer
        Dim i As Integer
        Dim sTjWordLoop As String
        Dim sTjWordCharCodeLoop As String = ""
        Dim sTjWordMojiLoop As String = ""
        Dim eTjItem As ClassStream.GEnumTjItem
        Dim lStep As Integer
        Dim lPitch As Integer
        Dim lTmp As Integer
        lTjCharCnt = 0
        For i = 0 To lTjWordCnt - 1
            If Len(sTjWord(2, i)) Then
                eTjItem = ClassStream.GEnumTjItem.etjiCode
            ElseIf Len(sTjWord(3, i)) Then
                eTjItem = ClassStream.GEnumTjItem.etjiCid
            ElseIf Len(sTjWord(1, i)) Then
                eTjItem = ClassStream.GEnumTjItem.etjiMoji
            Else
                eTjItem = ClassStream.GEnumTjItem.etjiNone
            End If
            lStep = 1
            lPitch = 1
            sTjWordLoop = sTjWord(eTjItem, i)
            Do While lStep <= Len(sTjWordLoop)
                Select Case eTjItem
                    Case ClassStream.GEnumTjItem.etjiCode
                        sTjWordCharCodeLoop = Mid(sTjWordLoop, lStep, 2)
                        lWord = CInt("&h" & sTjWordCharCodeLoop)
                        ' Bytes 0x00-0x7F and 0xA1-0xDF (161-223) are single-byte characters; any
                        ' other byte leads a two-byte code, so the next two hex digits are joined
                        ' to it. Example: "41" is one character that advances 2 digits, while
                        ' "82A0" is one character that advances 4.
                        If (lWord >= 0 AndAlso lWord <= &H7F) OrElse (lWord >= 161 AndAlso lWord <= 223) Then
                            lPitch = 2
                        Else
                            sTjWordCharCodeLoop = sTjWordCharCodeLoop & Mid(sTjWordLoop, lStep + 2, 2)
                            lPitch = 4
                        End If
                        sTjWordMojiLoop = Chr(CInt("&h" & sTjWordCharCodeLoop))
                    Case ClassStream.GEnumTjItem.etjiMoji
                        sTjWordMojiLoop = Mid(sTjWordLoop, lStep, 1)
                        lTmp = Asc(sTjWordMojiLoop)
                        sTjWordCharCodeLoop = Hex(lTmp)
                        lWord = lTmp
                        ' Same single-byte test on the ANSI value, which decides whether the hex
                        ' code is sized to 2 or 4 digits.
                        If (lWord >= 0 AndAlso lWord <= &H7F) OrElse (lWord >= 161 AndAlso lWord <= 223) Then
                            sTjWordCharCodeLoop = KetaSoroe(sTjWordCharCodeLoop, 2)
                        Else
                            sTjWordCharCodeLoop = KetaSoroe(sTjWordCharCodeLoop, 4)
                        End If
                        lPitch = 1
                End Select
                sTjChar(2, lTjCharCnt) = sTjWordCharCodeLoop
                sTjChar(1, lTjCharCnt) = sTjWordMojiLoop

                sTjChar(3, lTjCharCnt) = gcCmap(eCmapId).CodeToCid(sTjWordCharCodeLoop)

                ' CInt reads CodeToCid's result as a decimal number, and Hex rewrites it in hex
                ' before KetaSoroe sizes it to four digits, e.g. "843" becomes "34B".
                sTjChar(3, lTjCharCnt) = KetaSoroe(Hex(CInt(sTjChar(3, lTjCharCnt))), 4)
                If lStep <= 1 Then
                    sTjChar(4, lTjCharCnt) = sTjWord(4, i)
                Else
                    sTjChar(4, lTjCharCnt) = "0"
                End If
                sTjChar(5, lTjCharCnt) = "0"
                sTjChar(6, lTjCharCnt) = "0"
                lTjCharCnt += 1
                If lTjCharCnt > UBound(sTjChar, 2) Then
                    lTjCharCnt -= 1
                    Exit Sub
                End If
                lStep += lPitch
            Loop
        Next
    End Sub

    ''' <summary>
    ''' Turns one Unicode code in hex into text. The code is first reduced to four uppercase digits:
    ''' shorter input is zero-padded ("41" becomes "0041") and longer input keeps its last four.
    ''' Because sCode is ByRef, a variable passed in comes back in that form.
    ''' </summary>
    Friend Function GetUnicodeChar(ByRef sCode As String) As String
        Dim i As Integer
        Dim sRtn As String
        On Error Resume Next
        sRtn = ""
        sCode = UCase(Right("0000" & sCode, 4))
        Select Case sCode
            ' This is a string range test. It matches the numeric range because both sides are
            ' four uppercase hex digits, whose text order equals their numeric order. Private-use
            ' codes are looked up in gsGaijiConvert (row 0 code, row 1 replacement) and give an
            ' empty string when absent.
            Case "E000" To "F8FF"
                For i = 0 To UBound(gsGaijiConvert, 2)
                    If gsGaijiConvert(0, i) = sCode Then
                        sRtn = gsGaijiConvert(1, i)
                        Exit For
                    End If
                Next i
            Case Else
                ' Codes 0080 to 009F get plain substitutes and FFFD becomes empty. Other codes
                ' become their own character through ChrW; a code that is not valid hex fails
                ' there and, through On Error Resume Next, leaves the empty string.
                Select Case sCode
                    Case "33A5"
                        sRtn = "m3"
                    Case "2113"
                        sRtn = "L"
                    Case "740A"
                        sRtn = "－"
                    Case "FFFD"
                        sRtn = ""
                    Case "0080"
                        sRtn = "EUR"
                    Case "0082"
                        sRtn = ","
                    Case "0083"
                        sRtn = "f"
                    Case "0084"
                        sRtn = ",,"
                    Case "0085"
                        sRtn = "…"
                    Case "0086"
                        sRtn = "†"
                    Case "0087"
                        sRtn = "‡"
                    Case "0088"
                        sRtn = "^"
                    Case "0089"
                        sRtn = "‰"
                    Case "008A"
                        sRtn = "S("
                    Case "008B"
                        sRtn = "<"
                    Case "008C"
                        sRtn = "OE"
                    Case "008E"
                        sRtn = "Z("
                    Case "0091"
                        sRtn = "‘"
                    Case "0092"
                        sRtn = "’"
                    Case "0093"
                        sRtn = ChrW(&H201C)
                    Case "0094"
                        sRtn = ChrW(&H201D)
                    Case "0095"
                        sRtn = "."
                    Case "0096"
                        sRtn = "--"
                    Case "0097"
                        sRtn = "―"
                    Case "0098"
                        sRtn = "~"
                    Case "0099"
                        sRtn = "(TM)"
                    Case "009A"
                        sRtn = "s("
                    Case "009B"
                        sRtn = ">"
                    Case "009C"
                        sRtn = "oe"
                    Case "009E"
                        sRtn = "z("
                    Case "009F"
                        sRtn = "Y"""
                    Case "003F"
                        sRtn = "?"
                    Case Else
                        sRtn = ChrW(CInt("&h" & sCode))
                End Select
                ' A result starting with "?" goes through the same substitution table again; for
                ' FFFD the empty result makes AscW fail, and On Error Resume Next skips that
                ' statement.
                If AscW(sRtn) = 63 Then
                    Select Case sCode
                        Case "33A5"
                            sRtn = "m3"
                        Case "2113"
                            sRtn = "L"
                        Case "740A"
                            sRtn = "－"
                        Case "FFFD"
                            sRtn = ""
                        Case "0080"
                            sRtn = "EUR"
                        Case "0082"
                            sRtn = ","
                        Case "0083"
                            sRtn = "f"
                        Case "0084"
                            sRtn = ",,"
                        Case "0085"
                            sRtn = "…"
                        Case "0086"
                            sRtn = "†"
                        Case "0087"
                            sRtn = "‡"
                        Case "0088"
                            sRtn = "^"
                        Case "0089"
                            sRtn = "‰"
                        Case "008A"
                            sRtn = "S("
                        Case "008B"
                            sRtn = "<"
                        Case "008C"
                            sRtn = "OE"
                        Case "008E"
                            sRtn = "Z("
                        Case "0091"
                            sRtn = "‘"
                        Case "0092"
                            sRtn = "’"
                        Case "0093"
                            sRtn = ChrW(&H201C)
                        Case "0094"
                            sRtn = ChrW(&H201D)
                        Case "0095"
                            sRtn = "."
                        Case "0096"
                            sRtn = "--"
                        Case "0097"
                            sRtn = "―"
                        Case "0098"
                            sRtn = "~"
                        Case "0099"
                            sRtn = "(TM)"
                        Case "009A"
                            sRtn = "s("
                        Case "009B"
                            sRtn = ">"
                        Case "009C"
                            sRtn = "oe"
                        Case "009E"
                            sRtn = "z("
                        Case "009F"
                            sRtn = "Y"""
                        Case "003F"
                            sRtn = "?"
                    End Select

                End If
        End Select
        GetUnicodeChar = sRtn
    End Function

    ''' <summary>
    ''' Maps a CMap or encoding name, including its leading slash, to its genmCmap value; every name
    ''' not listed gives ecmpUnknown.
    ''' </summary>
    Friend Function CmapNameToCmapId(sCmapName As String) As genmCmap

        Dim eCmapId As genmCmap = genmCmap.ecmpNone

        Select Case sCmapName
            Case "/90ms-RKSJ-H"
                eCmapId = genmCmap.ecmp90ms_RKSJ_H
            Case "/90msp-RKSJ-H"
                eCmapId = genmCmap.ecmp90msp_RKSJ_H
            Case "/90ms-RKSJ-V"
                eCmapId = genmCmap.ecmp90ms_RKSJ_V
            Case "/90msp-RKSJ-V"
                eCmapId = genmCmap.ecmp90msp_RKSJ_V
            Case "/Identity-H"
                eCmapId = genmCmap.ecmpIdentity_H
            ' Identity-V gets the same id as Identity-H, so vertical and horizontal identity fonts
            ' decode the same way.
            Case "/Identity-V"
                eCmapId = genmCmap.ecmpIdentity_H
            Case "/UniJIS-UCS2-H"
                eCmapId = genmCmap.ecmpUniJIS_UCS2_H
            Case "/UniJIS-UCS2-HW-H"
                eCmapId = genmCmap.ecmpUniJIS_UCS2_HW_H
            Case "/UniJIS-UCS2-V"
                eCmapId = genmCmap.ecmpUniJIS_UCS2_V
            Case "/UniJIS-UCS2-HW-V"
                eCmapId = genmCmap.ecmpUniJIS_UCS2_HW_V
            Case "/UniJIS-UTF16-H"
                eCmapId = genmCmap.ecmpUniJIS_UTF16_H
            Case "/UniJIS-UTF16-V"
                eCmapId = genmCmap.ecmpUniJIS_UTF16_V
            Case "/UniJIS-UTF32-H"
                eCmapId = genmCmap.ecmpUniJIS_UTF32_H
            Case "/UniJIS-UTF32-V"
                eCmapId = genmCmap.ecmpUniJIS_UTF32_V
            Case "/UniJIS-UTF8-H"
                eCmapId = genmCmap.ecmpUniJIS_UTF8_H
            Case "/UniJIS-UTF8-V"
                eCmapId = genmCmap.ecmpUniJIS_UTF8_V
            Case "/UniJISX0213-UTF32-H"
                eCmapId = genmCmap.ecmpUniJISX0213_UTF32_H
            Case "/UniJISX0213-UTF32-V"
                eCmapId = genmCmap.ecmpUniJISX0213_UTF32_V
            Case "/UniJISX02132004-UTF32-H"
                eCmapId = genmCmap.ecmpUniJISX02132004_UTF32_H
            Case "/UniJISX02132004-UTF32-V"
                eCmapId = genmCmap.ecmpUniJISX02132004_UTF32_V
            Case "/WinAnsiEncoding"
                eCmapId = genmCmap.ecmpWinAnsiEncoding
            Case "/StandardEncoding"
                eCmapId = genmCmap.ecmpStandardEncoding
            Case "/MacRomanEncoding"
                eCmapId = genmCmap.ecmpMacRomanEncoding
            Case "/PDFDocEncoding"
                eCmapId = genmCmap.ecmpPDFDocEncoding
            Case Else
                If File.Exists(gsMLAppPath & "Utility\Cmap\" & CutLeftBar(sCmapName)) Then
                    eCmapId = genmCmap.ecmpUnknown
                Else
                    eCmapId = genmCmap.ecmpUnknown
                End If
        End Select

        CmapNameToCmapId = eCmapId
    End Function

    ''' <summary>
    ''' Releases every CMap slot from ecmpNone to ecmpEnd, the full range of gcCmap, and resets
    ''' geCmapIDLoadedAdobeJapan1UCS2 to ecmpNone along with them.
    ''' </summary>
    Private Sub TerminateCmap()
        Dim i As genmCmap
        For i = genmCmap.ecmpNone To genmCmap.ecmpEnd
            gcCmap(i) = Nothing
        Next
        geCmapIDLoadedAdobeJapan1UCS2 = genmCmap.ecmpNone
    End Sub
    ''' <summary>
    ''' Starts the width list empty, with one spare ClassW at index 0 that AddW fills first.
    ''' </summary>
    Private Sub InitializeW()
        glWCount = 0
        gcW = Nothing
        ReDim gcW(0)
        gcW(0) = New ClassW
    End Sub
    ''' <summary>
    ''' Disposes the width entries in use, then rebuilds the list exactly as InitializeW does.
    ''' </summary>
    Private Sub TerminateW()
        Dim i As Integer
        For i = 0 To glWCount - 1
            gcW(i).Dispose()
            gcW(i) = Nothing
        Next
        glWCount = 0
        gcW = Nothing
        ReDim gcW(0)
        gcW(0) = New ClassW

    End Sub

End Module
