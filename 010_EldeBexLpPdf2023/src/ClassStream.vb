Partial Friend Class ClassStream
    ''' <summary>
    ''' Maps each parameter key ("Tf", "Tfs", "Tl", "S", "F" and so on) to its slot number in
    ''' mvPara. InitializeClass fills it and GetPara reads it, so a key that is not registered here
    ''' cannot be read through GetPara.
    ''' </summary>
    Private mcoParaId As Collection
    ''' <summary>
    ''' Current text and path parameters in slots 1 to 12, numbered as in GEnumPara. MoveFirst
    ''' resets them, q and Q save and restore the whole row, and GetPara hands them to callers.
    ''' </summary>
    Private mvPara() As Object                              'check similar section in MoveFirst()
    ''' <summary>
    ''' True between BT and ET. The text-state and show operators in MoveNext are acted on only
    ''' while it is set. It is saved and restored whenever a Do enters or leaves a form stream.
    ''' </summary>
    Private mbStreamBT As Boolean
    ''' <summary>
    ''' Operator read by the most recent MoveNext. An empty value together with a position past the
    ''' last byte is the condition EndOfStream reports as finished.
    ''' </summary>
    Private msStreamOpe As String
    ''' <summary>
    ''' Bytes being parsed: the page content installed by SetStream, or a form XObject's bytes while
    ''' MoveNext is inside a Do.
    ''' </summary>
    Private mbStream() As Byte
    ''' <summary>
    ''' Byte offset in mbStream where the next MoveNext starts tokenizing. It is advanced only at
    ''' the end of MoveNext, which lets a Do replace it with 0 for the nested stream.
    ''' </summary>
    Private mlStreamPosB As Int32
    ''' <summary>
    ''' Upper bound of the second dimension of the word and character tables that MoveNext allocates
    ''' on each call, so each table has 513 columns.
    ''' </summary>
    Private Const mlTJITEMLIMIT As Integer = 512
    ''' <summary>
    ''' Page /Rotate plus glInitValueRotate. CalcRotate and SitaYToUeY change coordinates only for
    ''' the exact values 90, 180 and 270.
    ''' </summary>
    Private mlParaRotate As Integer
    ''' <summary>
    ''' The first four /MediaBox entries of the page or its parents. Entries 2 and 3 are the upper x
    ''' and upper y that the rotation and Y-flip arithmetic subtract from.
    ''' </summary>
    Private mcParaMediaBox(3) As Decimal
    ''' <summary>
    ''' All three matrices use the layout written by SetOpeTm: a and b in row 0, c and d in row 1, e
    ''' and f in row 2, with column 2 held at 0, 0, 1.
    ''' </summary>
    Private mmatCtm(2, 2) As Decimal      'current transformation matrix
    Private mmatTm(2, 2) As Decimal       'text matrix
    Private mmatTlm(2, 2) As Decimal      'text line matrix
    ''' <summary>
    ''' Saved CTMs for q and Q, with slot 0 the most recent. A push shifts every slot down by one
    ''' and drops slot 20. A pop shifts every slot up and refills slot 20 with identity, so at most
    ''' 21 levels are kept.
    ''' </summary>
    Private mmatCtmQ(20, 2, 2) As Decimal
    ''' <summary>
    ''' Saved copies of mvPara slots 0 to 13, one row per q level. The rows shift in the same way as
    ''' mmatCtmQ, and the row kept at the bottom is refilled with MoveFirst's defaults on a pop.
    ''' </summary>
    Private mvGrapicStateStack(20, 13) As Object            'check similar section in MoveFirst()
    ''' <summary>
    ''' Packed colour values: index 0 is stroking and is written into GetOpeS segments, index 1 is
    ''' non-stroking and is written into GetOpeF segments. MoveFirst and CS/cs set both to 0.
    ''' </summary>
    Private mlParaColor(1) As Integer
    ''' <summary>
    ''' Index of the last point written into mcParaLine. Each path operator increments it before
    ''' writing, so -1 makes the next m or l write point 0.
    ''' </summary>
    Private mlParaLineIndex As Integer
    ''' <summary>
    ''' Path points, with row 0 holding x and row 1 holding y, already transformed by the CTM.
    ''' SetOpeL, SetOpeH and SetOpeF grow the second dimension to 100 beyond the index being
    ''' written.
    ''' </summary>
    Private mcParaLine(,) As Decimal
    ''' <summary>
    ''' Number of subpaths started by m or re in the current path. SetOpeN brings it back to 0 after
    ''' every paint or n.
    ''' </summary>
    Private mlParaLineStartCount As Integer
    ''' <summary>
    ''' Point index at which each subpath starts. GetOpeS and GetOpeF walk these backwards to split
    ''' the point list into subpaths, and SetOpeH and SetOpeF close to the most recent one.
    ''' </summary>
    Private mlParaLineStartIndex() As Integer
    ''' <summary>
    ''' Distinct gtTf indexes of the fonts found for the current page, rebuilt from scratch by each
    ''' SetPageResourceFont call.
    ''' </summary>
    Private mlTfIndexInPage() As Integer
    ''' <summary>
    ''' Nesting depth of form XObject streams. At 0 MoveNext is reading the page stream itself, and
    ''' reaching its end stops the parse.
    ''' </summary>
    Private mlXObjectCurrentLevel As Integer
    ''' <summary>
    ''' Object id of the XObject whose stream is being read. A Do looks only among gtXObject entries
    ''' whose parent id equals this value, unless the value is 0.
    ''' </summary>
    Private mlXObjectCurrentObjID As Integer
    ''' <summary>
    ''' Caller streams saved by Do, indexed by nesting level. Level n holds the stream that was
    ''' active before the level n+1 stream was entered.
    ''' </summary>
    Private mtStreamBefore() As TypeStreamBefore
    ''' <summary>
    ''' One saved caller: its bytes, the position to resume at (just past the Do), its BT flag and
    ''' its XObject id.
    ''' </summary>
    Private Structure TypeStreamBefore
        Dim bStream() As Byte
        Dim lPosB As Integer
        Dim bBT As Boolean
        Dim lObjID As Integer
    End Structure
    ''' <summary>
    ''' Slot numbers of mvPara. These must stay equal to the numbers InitializeClass registers in
    ''' mcoParaId, and epEnd equals the upper bound given to mvPara and to the state-stack rows.
    ''' </summary>
    Private Enum GEnumPara
        epNone = 0
        epTf                        'フォント名．オペランドは2つ目。最初に出現しないときは、ObjectSource/Resources/Font配列から取得する必要がある
        epTfs                       '某フォントセットを示す辞書オブジェクト
        epTl
        epTw
        epTh
        epTc
        epTrise
        epTj
        epTjCnt
        eps
        epf
        epl
        epEnd
    End Enum
    ''' <summary>
    ''' Indexes into mlParaColor: eclStroking is 0 and eclNonStroking is 1.
    ''' </summary>
    Private Enum GEnumColorPara
        eclStroking
        eclNonStroking
        eclEnd
    End Enum
    ''' <summary>
    ''' Row numbers of the Tj word and character tables. etjiEnd (7) is the upper bound of their
    ''' first dimension.
    ''' </summary>
    Friend Enum GEnumTjItem
        etjiNone = 0
        etjiMoji                    ' Define string as (moji)Tj
        etjiCode                    ' Define string as <code>Tj
        etjiCid
        etjiTume
        etjiX1
        etjiY1
        etjiEnd
    End Enum
    ''' <summary>
    ''' Builds the font table for a page. It finds the page's /Resources/Font list, falling back to
    ''' fonts reachable through chained XObjects. For each font key it reuses a gtTf entry that
    ''' matches both name and object, or creates or updates one with a cmap slot and a width table.
    ''' Every distinct index is recorded in mlTfIndexInPage. Returns False only when the page id is
    ''' -1 or no font list is found.
    ''' </summary>
    Private Function SetPageResourceFont(ByRef lPageObjId As Int32) As Boolean
        '
        'Resources/Fontオブジェクトがある場合は、それを使う
        '無い場合は親オブジェクトをたどって、Fontオブジェクトを探す。それでもない場合は、親オブジェクトのResourcesオブジェクトがある。それを使うことと思われる

        Dim i As Integer
        Dim lFontIdIndex As Integer
        Dim lFontAttributeIndex As Integer

        Dim v As Object                         '可変的な使い方をする
        Dim vFontId() As Object
        Dim lFontId As Integer
        Dim lCidToGidId As Integer
        Dim sCMapEncodingName As String
        Dim l As Integer
        Dim lXObjectId As Integer
        Dim lResourceXObjectId As Integer
        Dim sResourceXObjectName As String = ""
        '
        Dim lTfAdded As Integer                                                             '
        Dim cZokusei() As GTypeZokusei
        Dim lCmapResourceTfIndex As Integer
        Dim lWResourceTfIndex As Integer
        Dim byFontBuffer() As Byte
        Dim sR As String = ""
        Dim gfcCmap As genmCmap
        Dim bSame As Boolean
        Dim lObjectSourceId As Integer
        Dim lObjectSourceIndex As Integer
        Dim lWIndex As Integer

        ' The per-page list restarts empty. Slot 0 exists after the ReDim but is only filled by
        ' the first append.
        lTfAdded = 0
        ReDim mlTfIndexInPage(0)

        If lPageObjId = -1 Then
            ' Page object not defined
            SetPageResourceFont = False
            '
            Exit Function
            '
        End If
        ' CalcZokuseiValueParent is asked for /Resources/Font on the page or its parents. The
        ' result goes through ArraysToArray into vFontId, and the temporary is released.
        v = CalcZokuseiValueParent(lPageObjId, "/Resources/Font", 0)
        '
        ArraysToArray(v, vFontId, 0)
        ' lFontIdIndex is still 0 here, so the emptiness test below checks only the first entry.
        EraseArrays(v)
        '
        If IsNothing(vFontId(lFontIdIndex)) Then
            '
            ' 親オブジェクトから検索する
            '
            l = lPageObjId
            ' Walks a chain of /Resources/XObject references starting at the page. Each step
            ' resolves an XObject with GetXObjectID and asks for a font list on it or its parents.
            ' The walk stops at the first list found, at a step without an XObject, or when
            ' resolution fails.
            Do While (True)
                '
                v = CalcZokuseiValue(l, "/Resources/XObject", 0)
                '
                If IsNothing(v) Then
                    '
                    Exit Do
                    '
                End If
                '
                l = RtoID(CStr(v))
                '
                If GetXObjectID(l, lXObjectId, sResourceXObjectName) = False Then
                    '
                    Exit Do
                    '
                End If

                ' A font list found here replaces vFontId and ends the walk. Otherwise the walk
                ' continues from the resolved XObject.
                v = CalcZokuseiValueParent(lXObjectId, "/Resources/Font", 0)
                '
                If IsNothing(v) = False Then
                    ArraysToArray(v, vFontId, 0)
                    EraseArrays(v)
                    ' Leaving the loop with vFontId unchanged means the first entry is still
                    ' empty, which the next test treats as "no fonts".
                    Exit Do
                    '
                End If
                '
                l = lXObjectId
                '
            Loop
            '
            ' まだ取得出来ていない場合
            '
            If IsNothing(vFontId(lFontIdIndex)) Then
                ' Neither the page nor any XObject in the chain supplied fonts, so no page font
                ' list is built.
                SetPageResourceFont = False
                Exit Function
            End If
        End If
        '
        ' このページのフォント一覧を作成する
        '
        For lFontIdIndex = 0 To vFontId.Length - 2
            '
            lFontId = RtoID(CStr(vFontId(lFontIdIndex)))
            '
            cZokusei = GetZokusei(lFontId)
            '
            For lFontAttributeIndex = 0 To cZokusei.Length - 2
                '
                v = CalcZokuseiValue(lFontId, cZokusei(lFontAttributeIndex).Name, 0)
                ' Each attribute name of a font dictionary is used as the Tf name, and its value
                ' is resolved to the font object id. Both surrounding loops stop at Length - 2, so
                ' the final element of vFontId and of cZokusei is not read.
                lObjectSourceId = RtoID(CStr(v))
                ' When TfNameToTfIndex finds this name together with this object id, all cmap and
                ' width setup is skipped and only the page list is updated. Otherwise the name
                ' alone is looked up. A new gtTf entry is added when the name is absent, and bSame
                ' is True exactly in that case.
                EraseArrays(v)
                '
                lObjectSourceIndex = TfNameToTfIndex(cZokusei(lFontAttributeIndex).Name, lObjectSourceId)
                '
                If lObjectSourceIndex < 0 Then
                    '
                    lObjectSourceIndex = TfNameToTfIndex(cZokusei(lFontAttributeIndex).Name, -1)
                    '
                    bSame = (lObjectSourceIndex = -1)
                    '
                    If bSame Then
                        '
                        ' not exist in Tf collection. add new.
                        '
                        lObjectSourceIndex = AddTf()
                        '
                        gtTf(lObjectSourceIndex).sTfName = cZokusei(lFontAttributeIndex).Name
                        '
                    End If
                    '
                    gtTf(lObjectSourceIndex).sObjIDs = "," & CStr(lObjectSourceId) & ","
                    '
                    v = CalcZokuseiValue(lObjectSourceId, "/Encoding", 0)
                    '
                    If IsNothing(v) = False Then
                        '
                        If RtoID(CStr(v)) = -1 Then
                            '
                            ' value is Name Object
                            ' Adobe-Japan1-UCS2    predefined CMap name used with CMap encoding
                            ' /90ms-RKSJ-V localy embedded CMap file
                            '
                            If bSame = False Then
                                '
                                gfcCmap = CmapNameToCmapId(CStr(v))
                                '
                                If gfcCmap <> gtTf(lObjectSourceIndex).eCmapId Then
                                    ' An existing entry under this name but from another object
                                    ' keeps bSame False unless its encoding now maps to a
                                    ' different cmap id. In that case the cmap is rebuilt instead
                                    ' of extended.
                                    bSame = True
                                End If
                                '
                            End If
                            '
                            If bSame Then
                                '
                                gfcCmap = CmapNameToCmapId(CStr(v))
                                '
                                If gfcCmap = genmCmap.ecmpIdentity_H Then
                                    ' Each Identity-H font gets its own slot: the counter is added
                                    ' to the Identity-H id and cycles 0 to 24, covering the 25 to
                                    ' 49 block that the Select below treats as Identity-H. The
                                    ' 26th such font in a run reuses the first slot of the cycle.
                                    gfcCmap += glCmapIdentityHCount
                                    glCmapIdentityHCount += 1
                                    If glCmapIdentityHCount > 24 Then
                                        glCmapIdentityHCount = 0
                                    End If
                                End If
                                '
                                AddCmap(gfcCmap)
                                ' The Tf entry now points at the slot, so TjLineToTjWord and
                                ' TjLineToTjWordConvert later choose their decoding branch from
                                ' this id.
                                gtTf(lObjectSourceIndex).eCmapId = gfcCmap
                                '
                            Else
                                ' Same encoding as the existing entry: keep its slot so the loads
                                ' below add to the same cmap.
                                gfcCmap = gtTf(lObjectSourceIndex).eCmapId
                            End If
                            '
                            Select Case gfcCmap
                                ' Identity-H block. A /ToUnicode stream, when present, is read
                                ' into the slot. Without one, the bundled UCS2 BF file under
                                ' Utility\Cmap is loaded.
                                Case 25 To 49
                                    ' Identity-H
                                    '
                                    v = CalcZokuseiValue(lObjectSourceId, "/ToUnicode", 0)
                                    '
                                    If IsNothing(v) = False Then
                                        '
                                        lCidToGidId = RtoID(CStr(v))
                                        ' The /ToUnicode reference is resolved and its stream
                                        ' bytes fetched into byFontBuffer before the slot is
                                        ' prepared.
                                        GetStream(lCidToGidId, byFontBuffer)
                                        '
                                        AddCmap(gfcCmap)
                                        gtTf(lObjectSourceIndex).eCmapId = gfcCmap
                                        '
                                        If bSame Or gbInitValueCmapDontAdd Then
                                            ' Load replaces the slot's mapping for a new or
                                            ' changed font, or when gbInitValueCmapDontAdd is set;
                                            ' otherwise AddBfStream merges into the mapping
                                            ' already there.
                                            gcCmap(gfcCmap).LoadBfStream(byFontBuffer)
                                        Else
                                            gcCmap(gfcCmap).AddBfStream(byFontBuffer)
                                        End If
                                        '
                                    Else
                                        ' File Name for Adobe-Japan1-UCS2
                                        '
                                        sR = gsMLAppPath & "Utility\Cmap\Adobe-Japan1-UCS2"
                                        ' LoadBfFile skips work when this slot already holds the
                                        ' file, and copies from another slot that does instead of
                                        ' rereading it.
                                        LoadBfFile(sR, gfcCmap)
                                        '
                                    End If
                                    '
                                Case genmCmap.ecmp90ms_RKSJ_H, genmCmap.ecmp90msp_RKSJ_H
                                    '
                                    sR = CmapFilePath(CutLeftBar(CStr(v)))
                                    ' The file name comes from the /Encoding value after
                                    ' CutLeftBar, joined to Utility\Cmap by CmapFilePath.
                                    LoadCmapFile(sR, gfcCmap)
                                    '
                                Case genmCmap.ecmp90ms_RKSJ_V
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\" & "90ms_RKSJ_H"
                                    ' Vertical forms load the matching horizontal file as a base,
                                    ' then add the file named by the encoding with AddCmapFile, so
                                    ' both sets of entries end up in one slot.
                                    LoadCmapFile(sR, gfcCmap)
                                    sR = CmapFilePath(CutLeftBar(CStr(v)))
                                    gcCmap(gfcCmap).AddCmapFile(sR)
                                    '
                                Case genmCmap.ecmp90msp_RKSJ_V
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\" & "90msp_RKSJ_H"
                                    LoadCmapFile(sR, gfcCmap)
                                    sR = CmapFilePath(CutLeftBar(CStr(v)))
                                    gcCmap(gfcCmap).AddCmapFile(sR)
                                    '
                                Case genmCmap.ecmpUniJIS_UCS2_H
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\" & "UniJIS-UCS2-H"
                                    ' UCS2-H needs both tables that TjLineToTjWordConvert queries
                                    ' for this group: the CMap file for CodeToCid and the BF file
                                    ' for CidToUnicode.
                                    LoadCmapFile(sR, gfcCmap)
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\Adobe-Japan1-UCS2"
                                    LoadBfFile(sR, gfcCmap)
                                    '
                                Case genmCmap.ecmpUniJIS_UCS2_HW_H, genmCmap.ecmpUniJIS_UCS2_HW_V, genmCmap.ecmpUniJIS_UCS2_V
                                    '
                                    ' file cmap \Utility\Cmap\UniJIS-UCS2-HW-H file by make_ml.pl
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\UniJIS-UCS2-H"
                                    ' The three UCS2 variants share the UCS2-H base. The
                                    ' encoding's own file is added on top, and the same BF file
                                    ' follows.
                                    LoadCmapFile(sR, gfcCmap)
                                    '
                                    sR = CmapFilePath(CutLeftBar(CStr(v)))
                                    gcCmap(gfcCmap).AddCmapFile(sR)
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\Adobe-Japan1-UCS2"
                                    LoadBfFile(sR, gfcCmap)
                                    '
                                Case genmCmap.ecmpStandardEncoding, genmCmap.ecmpMacRomanEncoding, genmCmap.ecmpWinAnsiEncoding, genmCmap.ecmpPDFDocEncoding
                                    '
                                    gcCmap(gfcCmap).MakeType1StandardFont(gfcCmap)
                                    '
                                    '２バイト対応なし（１バイト文字コードを考える）、Encoding文字コードについて、
                                    '対応表を作る
                                    '
                                Case genmCmap.ecmpUniJIS_UTF16_H
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\" & "UniJIS-UTF16-H"
                                    ' UTF16, UTF32 and UTF8 H forms load a single file; each V
                                    ' form loads its H file and then adds its own file.
                                    LoadCmapFile(sR, gfcCmap)
                                    '
                                Case genmCmap.ecmpUniJIS_UTF16_V
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\" & "UniJIS-UTF16-H"
                                    ' Same base-then-overlay order as the RKSJ vertical cases.
                                    LoadCmapFile(sR, gfcCmap)
                                    '
                                    sR = CmapFilePath(CutLeftBar(CStr(v)))
                                    gcCmap(gfcCmap).AddCmapFile(sR)
                                    '
                                Case genmCmap.ecmpUniJIS_UTF32_H
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\" & "UniJIS-UTF32-H"
                                    LoadCmapFile(sR, gfcCmap)
                                    '
                                Case genmCmap.ecmpUniJIS_UTF32_V
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\" & "UniJIS-UTF32-H"
                                    LoadCmapFile(sR, gfcCmap)
                                    sR = CmapFilePath(CutLeftBar(CStr(v)))
                                    gcCmap(gfcCmap).AddCmapFile(sR)
                                    '
                                Case genmCmap.ecmpUniJIS_UTF8_H
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\" & "UniJIS-UTF8-H"
                                    LoadCmapFile(sR, gfcCmap)
                                    '
                                Case genmCmap.ecmpUniJIS_UTF8_V
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\" & "UniJIS-UTF8-H"
                                    LoadCmapFile(sR, gfcCmap)
                                    sR = CmapFilePath(CutLeftBar(CStr(v)))
                                    gcCmap(gfcCmap).AddCmapFile(sR)
                                    '
                                Case genmCmap.ecmpUniJISX0213_UTF32_H
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\" & "UniJISX0213-UTF32-H"
                                    LoadCmapFile(sR, gfcCmap)
                                    '
                                Case genmCmap.ecmpUniJISX0213_UTF32_V
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\" & "UniJISX0213-UTF32-H"
                                    LoadCmapFile(sR, gfcCmap)
                                    sR = CmapFilePath(CutLeftBar(CStr(v)))
                                    gcCmap(gfcCmap).AddCmapFile(sR)
                                    '
                                Case genmCmap.ecmpUniJISX02132004_UTF32_H
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\" & "UniJISX02132004-UTF32-H"
                                    LoadCmapFile(sR, gfcCmap)
                                    '
                                Case genmCmap.ecmpUniJISX02132004_UTF32_V
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\" & "UniJISX02132004-UTF32-H"
                                    LoadCmapFile(sR, gfcCmap)
                                    sR = CmapFilePath(CutLeftBar(CStr(v)))
                                    gcCmap(gfcCmap).AddCmapFile(sR)
                                    '
                                Case genmCmap.ecmpUnknown
                                    '
                                    sR = CmapFilePath(CutLeftBar(CStr(v)))
                                    ' An unrecognised encoding name uses its own file when one
                                    ' exists under Utility\Cmap, and otherwise falls back to the
                                    ' UCS2-H file. The BF file is loaded in both cases.
                                    If System.IO.File.Exists(sR) = False Then
                                        sR = gsMLAppPath & "Utility\Cmap\" & "UniJIS-UCS2-H"
                                    End If
                                    LoadCmapFile(sR, gfcCmap)
                                    '
                                    sR = gsMLAppPath & "Utility\Cmap\Adobe-Japan1-UCS2"
                                    LoadBfFile(sR, gfcCmap)
                                    '
                                Case Else
                                    '
                                    ShowError()
                                    '
                            End Select
                            '
                        Else
                            '
                            lCidToGidId = RtoID(CStr(v))
                            '
                            v = CalcZokuseiValue(lCidToGidId, "/Differences", 0)
                            ' Here /Encoding is a reference to an object. That object is checked
                            ' for /Differences first and for /Type /CMap second; anything else
                            ' ends in ShowError.
                            If IsNothing(v) = False Then
                                '
                                ' MS ゴシック 
                                ' MS P ゴシック
                                ' MS 明朝 
                                ' MS P 明朝 
                                '
                                gfcCmap = 50 + glCmapNoneToUnicodeCount
                                ' Fonts without a named encoding get slots from a second cycle: 50
                                ' plus a counter running 0 to 36, giving the 50 to 86 block that
                                ' TjLineToTjWordConvert decodes two bytes at a time with a
                                ' one-byte fallback.
                                glCmapNoneToUnicodeCount += 1
                                If glCmapNoneToUnicodeCount > 36 Then
                                    glCmapNoneToUnicodeCount = 0
                                End If
                                '
                                AddCmap(gfcCmap)
                                ' The slot is registered and linked before either source is
                                ' loaded, so both branches below fill the same slot.
                                gtTf(lObjectSourceIndex).eCmapId = gfcCmap
                                '
                                v = CalcZokuseiValue(lObjectSourceId, "/ToUnicode", 0)
                                If IsNothing(v) Then
                                    v = CalcZokuseiValue(lCidToGidId, "/Differences", 0)
                                    If bSame Then
                                        ' Without /ToUnicode, the /Differences array itself is
                                        ' loaded. The flag passed is the inverse of bSame.
                                        gcCmap(gfcCmap).LoadDifferencesArray(v, False)
                                    Else
                                        gcCmap(gfcCmap).LoadDifferencesArray(v, True)
                                    End If
                                Else
                                    lCidToGidId = RtoID(CStr(v))
                                    ' With /ToUnicode, its stream is read. LoadBfStream replaces
                                    ' the slot's table for a new or changed font, and AddBfStream
                                    ' merges into it otherwise.
                                    GetStream(lCidToGidId, byFontBuffer)
                                    '
                                    AddCmap(gfcCmap)
                                    gtTf(lObjectSourceIndex).eCmapId = gfcCmap
                                    '
                                    If bSame Then
                                        gcCmap(gfcCmap).LoadBfStream(byFontBuffer)
                                    Else
                                        gcCmap(gfcCmap).AddBfStream(byFontBuffer)
                                    End If
                                    '
                                End If
                                '
                            Else
                                v = CalcZokuseiValue(lCidToGidId, "/Type", 0)
                                If IsNothing(v) = False Then
                                    ' An embedded CMap stream is loaded into a fresh slot from the
                                    ' 50 to 86 cycle. The font's /ToUnicode stream, when present,
                                    ' is then loaded into that same slot.
                                    If v = "/CMap" Then
                                        '
                                        ' touka seikei
                                        '
                                        GetStream(lCidToGidId, byFontBuffer)
                                        ' Same slot allocation as the /Differences case, so both
                                        ' kinds of fonts share the 50 to 86 cycle.
                                        gfcCmap = 50 + glCmapNoneToUnicodeCount
                                        glCmapNoneToUnicodeCount += 1
                                        If glCmapNoneToUnicodeCount > 36 Then
                                            glCmapNoneToUnicodeCount = 0
                                        End If
                                        '
                                        AddCmap(gfcCmap)
                                        gtTf(lObjectSourceIndex).eCmapId = gfcCmap
                                        '
                                        gcCmap(gfcCmap).LoadCmapStream(byFontBuffer)
                                        '
                                        v = CalcZokuseiValue(lObjectSourceId, "/ToUnicode", 0)
                                        If IsNothing(v) = False Then
                                            '
                                            lCidToGidId = RtoID(CStr(v))
                                            GetStream(lCidToGidId, byFontBuffer)
                                            '
                                            AddCmap(gfcCmap)
                                            gtTf(lObjectSourceIndex).eCmapId = gfcCmap
                                            '
                                            If bSame Or gbInitValueCmapDontAdd Then
                                                gcCmap(gfcCmap).LoadBfStream(byFontBuffer)
                                            Else
                                                gcCmap(gfcCmap).AddBfStream(byFontBuffer)
                                            End If
                                            '
                                        End If
                                    Else
                                        '
                                        ShowError()
                                        '
                                    End If
                                Else
                                    '
                                    ShowError()
                                    '
                                End If
                            End If
                            '
                        End If
                    Else
                        '
                        ' /Enocding not exist
                        '
                        ' ToUnicode
                        ' MS P明朝
                        ' MS P ゴシック
                        ' MS 明朝
                        ' MS ゴシック
                        v = CalcZokuseiValue(lObjectSourceId, "/ToUnicode", 0)
                        If IsNothing(v) = False Then
                            ' With no /Encoding but a /ToUnicode, an entry whose slot already lies
                            ' in 50 to 86 keeps it, and any other id gets a new slot. The stream
                            ' always replaces the table through LoadBfStream here, whatever bSame
                            ' is.
                            gfcCmap = gtTf(lObjectSourceIndex).eCmapId
                            If gfcCmap < 50 OrElse gfcCmap > 86 Then
                                '
                                gfcCmap = 50 + glCmapNoneToUnicodeCount
                                glCmapNoneToUnicodeCount += 1
                                If glCmapNoneToUnicodeCount > 36 Then
                                    glCmapNoneToUnicodeCount = 0
                                End If
                                '
                                AddCmap(gfcCmap)
                                gtTf(lObjectSourceIndex).eCmapId = gfcCmap
                                '
                            End If
                            lCidToGidId = RtoID(CStr(v))
                            ' The /ToUnicode stream is fetched only after the slot has been
                            ' settled.
                            GetStream(lCidToGidId, byFontBuffer)
                            '
                            gcCmap(gfcCmap).LoadBfStream(byFontBuffer)
                            '
                        Else
                            '
                            v = CalcZokuseiValue(lObjectSourceId, "/BaseFont", 0)
                            '
                            If IsNothing(v) = False Then
                                ' With neither /Encoding nor /ToUnicode, only /BaseFont decides.
                                ' The two symbolic names checked here get the symbol table; any
                                ' other name gets the WinAnsi table and a ShowError call.
                                Dim sBaseFont As String = ThatsNull(v)
                                If sBaseFont = "ZapfDingbats" OrElse sBaseFont = "Symbol" Then
                                    gfcCmap = genmCmap.ecmpSymbolFont
                                    AddCmap(gfcCmap)
                                    gtTf(lObjectSourceIndex).eCmapId = gfcCmap
                                    gcCmap(gfcCmap).MakeType1StandardFont(genmCmap.ecmpSymbolFont)
                                Else
                                    gfcCmap = genmCmap.ecmpWinAnsiEncoding
                                    AddCmap(gfcCmap)
                                    gtTf(lObjectSourceIndex).eCmapId = gfcCmap
                                    gcCmap(gfcCmap).MakeType1StandardFont(gfcCmap)

                                    ShowError()
                                End If
                            End If
                        End If
                    End If
                    '
                    EraseArrays(v)
                    '
                    v = CalcZokuseiValue(lObjectSourceId, "/DescendantFonts", 0)
                    ' Composite fonts: widths come from the descendant font reference, or from the
                    ' font object itself when /DescendantFonts is an inline array.
                    If IsNothing(v) = False Then
                        '
                        If v.GetType().IsArray Then
                            lResourceXObjectId = lObjectSourceId
                        Else
                            lResourceXObjectId = RtoID(CStr(v))
                            EraseArrays(v)
                        End If
                        '
                        lWIndex = WObjIdToWindex(lResourceXObjectId)
                        ' A width table already registered for that object is shared. Otherwise
                        ' one is added and filled from /DW, /W and /BaseFont.
                        If lWIndex < 0 Then
                            '
                            lWIndex = AddW(lResourceXObjectId)
                            '
                            v = CalcZokuseiValue(lResourceXObjectId, "/DW", 0)
                            If IsNothing(v) = False Then
                                ' /DW becomes the default width of the table.
                                gcW(lWIndex).DW = CInt(v)
                            End If
                            EraseArrays(v)
                            '
                            v = CalcZokuseiValue(lResourceXObjectId, "/W", 0)
                            If IsNothing(v) = False Then
                                ' An array-valued /W is first rebuilt as text. A value that is not
                                ' an array is passed to LoadW as its string form.
                                If IsArray(v) Then
                                    Dim sW As String
                                    sW = "["
                                    ' Each entry is a start code followed either by a bracketed
                                    ' width list, or by a last code and a width written with
                                    ' spaces. In the second case j += 1 plus Step 2 consumes all
                                    ' three numbers. Both loops stop one element before the upper
                                    ' bound. For example, v holding 1, an array of 500, 600 and
                                    ' one more element, and one more slot, gives "[1[500 600]]".
                                    For j As Integer = 0 To UBound(CType(v, Array)) - 1 Step 2
                                        sW = sW & v(j)
                                        If IsArray(v(j + 1)) Then
                                            sW = sW & "[" & v(j + 1)(0)
                                            For k As Integer = 1 To UBound(CType(v(j + 1), Array)) - 1
                                                sW = sW & " " & v(j + 1)(k)
                                            Next
                                            sW = sW & "]"
                                        Else
                                            sW = sW & " " & v(j + 1) & " " & v(j + 2) & " "
                                            j += 1
                                        End If
                                    Next
                                    v = sW & "]"
                                End If
                                ' LoadW receives the text form in both cases.
                                gcW(lWIndex).LoadW(CStr(v))
                            End If
                            EraseArrays(v)
                            '
                            v = CalcZokuseiValue(lResourceXObjectId, "/BaseFont", 0)
                            If IsNothing(v) = False Then
                                ' /BaseFont of the descendant is kept with the width table.
                                gcW(lWIndex).FontName = CStr(v)
                            End If
                            EraseArrays(v)
                        End If
                        '
                        gtTf(lObjectSourceIndex).lWIndex = lWIndex
                        '
                    Else
                        '
                        ' resource/Widths
                        lWIndex = AddW(lResourceXObjectId)
                        '
                        v = CalcZokuseiValue(lObjectSourceId, "/FontDescriptor/MissingWidth", 0)
                        ' Simple fonts get a new width table on every pass. Its default width
                        ' comes from /FontDescriptor/MissingWidth, it takes /FontMatrix when
                        ' present, and it takes /Widths spread over /FirstChar to /LastChar, both
                        ' of which stay 0 when absent.
                        If IsNothing(v) = False Then
                            gcW(lWIndex).DW = CInt(v)
                        End If
                        EraseArrays(v)

                        v = CalcZokuseiValue(lObjectSourceId, "/FontMatrix", 0)
                        If IsNothing(v) = False Then
                            ' The /FontMatrix value is stored as returned, without conversion.
                            gcW(lWIndex).FontMatrix = v
                        End If
                        EraseArrays(v)
                        '
                        Dim vFirstChar, vLastChar As Integer
                        v = CalcZokuseiValue(lObjectSourceId, "/FirstChar", 0)
                        If IsNothing(v) = False Then vFirstChar = CInt(v)
                        EraseArrays(v)
                        '
                        v = CalcZokuseiValue(lObjectSourceId, "/LastChar", 0)
                        If IsNothing(v) = False Then vLastChar = CInt(v)
                        EraseArrays(v)
                        '
                        v = CalcZokuseiValue(lObjectSourceId, "/Widths", 0)
                        If IsNothing(v) = False Then
                            ' LoadWidths is called only when /Widths exists, but the Tf entry is
                            ' linked to the table either way.
                            gcW(lWIndex).LoadWidths(vFirstChar, vLastChar, v)
                        End If
                        gtTf(lObjectSourceIndex).lWIndex = lWIndex    'Only type3 font check column Widths()
                    End If
                    '
                End If
                '
                If lObjectSourceIndex > -1 Then
                    ' Appends the Tf index to mlTfIndexInPage unless it is already there; the For
                    ' leaves i at lTfAdded when nothing matched. Example: with list 3, 7 and index
                    ' 7, i stops at 1 and nothing is added; with index 9, i reaches 2 and the list
                    ' becomes 3, 7, 9.
                    For i = 0 To lTfAdded - 1
                        If mlTfIndexInPage(i) = lObjectSourceIndex Then Exit For
                    Next i
                    If i > lTfAdded - 1 Then
                        ' Preserve keeps earlier indexes while the list grows by one.
                        ReDim Preserve mlTfIndexInPage(lTfAdded)
                        mlTfIndexInPage(lTfAdded) = lObjectSourceIndex
                        lTfAdded = lTfAdded + 1
                    End If
                    '
                End If
                '
            Next lFontAttributeIndex
            '
            Erase cZokusei
            '
        Next lFontIdIndex
        '
        Erase vFontId
        ' Reached after every font key has been handled. ShowError calls inside the loops do not
        ' change this result.
        SetPageResourceFont = True
        '
    End Function
    ''' <summary>
    ''' Loads a BF file into the destination slot at most once. If any slot already holds the same
    ''' file, its table is copied with CopyBfArray; otherwise the file is read from disk when it
    ''' exists. When the search finds nothing, the For leaves i one past UBound, which is the "not
    ''' found" test below.
    ''' </summary>
    Private Sub LoadBfFile(ByRef sBfFileName As String, ByRef eDestCmapId As genmCmap)
        '
        ' Load BF file to Cmap
        '
        Dim i As genmCmap
        Dim iTo As genmCmap
        '
        On Error Resume Next
        '
        If gcCmap(eDestCmapId).BFFileName = sBfFileName Then Exit Sub
        '
        iTo = UBound(gcCmap)
        ' Every slot is searched and empty slots are skipped. The destination cannot match here,
        ' because the first check already returned when it held this file.
        For i = genmCmap.ecmpNone To iTo
            If gcCmap(i) IsNot Nothing Then
                ' The first slot holding the same file name stops the search.
                If gcCmap(i).BFFileName = sBfFileName Then Exit For
            End If
        Next i
        '
        If i > UBound(gcCmap) Then
            '
            ' not exist Cmap in class
            '
            If System.IO.File.Exists(sBfFileName) Then
                '
                gcCmap(eDestCmapId).LoadBfFile(sBfFileName)
                '
            End If
            '
        Else
            ' Copies only from a different slot.
            If i <> eDestCmapId Then
                ' CopyBfArray receives the source slot's object.
                gcCmap(eDestCmapId).CopyBfArray(gcCmap(i))
            End If
        End If
        '
    End Sub
    ''' <summary>
    ''' Same load-once scheme as LoadBfFile, but keyed on CMapFileName and sharing through
    ''' CopyCmapArray.
    ''' </summary>
    Private Sub LoadCmapFile(ByRef sCMapFileName As String, ByRef eDestCmapId As genmCmap)
        '
        '
        Dim i As genmCmap
        Dim iTo As genmCmap
        '
        On Error Resume Next
        '
        If gcCmap(eDestCmapId).CMapFileName = sCMapFileName Then Exit Sub
        '
        iTo = UBound(gcCmap)
        For i = genmCmap.ecmpNone To iTo
            If gcCmap(i) IsNot Nothing Then
                If gcCmap(i).CMapFileName = sCMapFileName Then Exit For
            End If
        Next i
        '
        If i > UBound(gcCmap) Then
            '
            ' not exist Cmap in class
            '
            If System.IO.File.Exists(sCMapFileName) Then
                '
                gcCmap(eDestCmapId).LoadCmapFile(sCMapFileName)
                '
            End If
            '
        Else
            '
            If i <> eDestCmapId Then
                ' Another slot already has this CMap file, so its table is copied instead of being
                ' read from disk.
                gcCmap(eDestCmapId).CopyCmapArray(gcCmap(i))
            End If
        End If
        '
    End Sub
    ''' <summary>
    ''' Joins the name onto Utility\Cmap under gsMLAppPath. The joined path is returned only when
    ''' its full form lies strictly below the directory's full form. A name such as ..\x that
    ''' resolves elsewhere, or a path GetFullPath rejects, gives an empty string.
    ''' </summary>
    Private Function CmapFilePath(ByVal sName As String) As String
        Dim sDir As String = gsMLAppPath & "Utility\Cmap\"
        Dim sPath As String = sDir & sName
        Try
            Dim sFullDir As String = System.IO.Path.GetFullPath(sDir)
            Dim sFullPath As String = System.IO.Path.GetFullPath(sPath)
            ' The comparison is made on the full forms, but the joined path is returned in its
            ' unnormalised form.
            If sFullPath.Length > sFullDir.Length AndAlso sFullPath.StartsWith(sFullDir, StringComparison.OrdinalIgnoreCase) Then
                Return sPath
            End If
        Catch ex As Exception
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Prepares a page before streaming. Fonts come first and a failure returns False. /MediaBox is
    ''' required, /Rotate defaults to 0, and then the form XObject table is built. MoveNext depends
    ''' on gtTf, the MediaBox and gtXObject, so this needs to run before it.
    ''' </summary>
    Friend Function SetPageResource(ByRef lPageObjId As Int32) As Boolean
        Dim bSuccess As Boolean
        Dim v As Object

        ' Under On Error Resume Next a failing step moves on to the next one, and the error is
        ' cleared before returning.
        On Error Resume Next
        bSuccess = SetPageResourceFont(lPageObjId)
        If bSuccess = False Then
            SetPageResource = False
            Exit Function
        End If
        '
        v = CalcZokuseiValueParent(lPageObjId, "/MediaBox", 0)
        If IsNothing(v) = False Then
            ' Only the first four entries of the /MediaBox array are copied.
            mcParaMediaBox(0) = v(0)
            mcParaMediaBox(1) = v(1)
            mcParaMediaBox(2) = v(2)
            mcParaMediaBox(3) = v(3)
        Else
            SetPageResource = False
            Exit Function
        End If
        EraseArrays(v)
        '
        v = CalcZokuseiValueParent(lPageObjId, "/Rotate", 0)
        If IsNothing(v) = False Then
            ' Example: /Rotate 90 with glInitValueRotate 0 gives 90. A sum such as 450 matches
            ' none of the cases in CalcRotate, so points pass through unrotated.
            mlParaRotate = v + glInitValueRotate
        Else
            ' Without /Rotate only glInitValueRotate remains.
            mlParaRotate = 0 + glInitValueRotate
        End If
        EraseArrays(v)
        '
        SetPageResourceXObject(lPageObjId)
        '
        SetPageResource = True
        ' Success is reported even when an earlier step raised an error that Resume Next skipped.
        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' Rebuilds gtXObject for the page. Slot 0 is an initialised blank entry. The single XObject
    ''' reference found on the page or its parents is then resolved, and when it is a /Form it is
    ''' registered with parent -1. SetPageResourceXObjectChild then adds its nested forms.
    ''' </summary>
    Private Sub SetPageResourceXObject(ByRef lPageObjId As Int32)
        Dim v As Object
        Dim bExist As Boolean
        Dim lObjIdIndex As Integer
        Dim lXObjectId As Integer
        Dim sXObjectName As String = ""
        '
        ReDim gtXObject(0)
        ' Slot 0 always exists, so the searches below start from an initialised entry.
        gtXObject(0) = New gtypXObject
        gtXObject(0).Init()
        v = CalcZokuseiValueParent(lPageObjId, "/Resources/XObject", 0)
        If IsNothing(v) = False Then
            ' MoveFirst sets this field back to -1, so the value assigned here lasts only until
            ' streaming starts.
            mlXObjectCurrentObjID = RtoID(CStr(v))
            If GetXObjectID(mlXObjectCurrentObjID, lXObjectId, sXObjectName) Then
                v = CalcZokuseiValueParent(lXObjectId, "/Subtype", 0)
                If IsNothing(v) = False Then
                    ' Only the /Form subtype is registered.
                    If v = "/Form" Then bExist = True
                End If
            End If
        End If
        ' An entry with the same name and id is not added twice. When nothing matched, the For
        ' leaves lObjIdIndex one past the end, and that becomes the new slot.
        If bExist Then
            '
            For lObjIdIndex = 0 To gtXObject.Length - 1
                ' Both the name and the object id must match.
                If gtXObject(lObjIdIndex).sName = sXObjectName AndAlso gtXObject(lObjIdIndex).lObjID = lXObjectId Then
                    Exit For
                End If
            Next
            If lObjIdIndex > gtXObject.Length - 1 Then
                ReDim Preserve gtXObject(lObjIdIndex)
                gtXObject(lObjIdIndex) = New gtypXObject
                gtXObject(lObjIdIndex).Init()
                gtXObject(lObjIdIndex).lObjID = lXObjectId
                gtXObject(lObjIdIndex).sName = sXObjectName
                gtXObject(lObjIdIndex).lParentObjID = -1
                ' The child call also fills this entry's stream bytes.
                SetPageResourceXObjectChild(lXObjectId, lObjIdIndex)
            End If
        End If
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Loads the parent form's stream bytes into its gtXObject entry, then registers the form
    ''' referenced by the parent's /Resources/XObject with lParentObjID set to the parent, and
    ''' recurses. An existing name and id pair is never re-added, so a form already in the table
    ''' ends the recursion.
    ''' </summary>
    Private Sub SetPageResourceXObjectChild(ByVal lParentXObjectID As Integer, ByVal nParentXObjectIndex As Integer)
        Dim v As Object
        Dim bExist As Boolean
        Dim lObjIdIndex As Integer
        Dim lXObjectId As Integer
        Dim sXObjectName As String = ""
        '
        GetStream(lParentXObjectID, gtXObject(nParentXObjectIndex).byStream)
        '
        v = CalcZokuseiValueParent(lParentXObjectID, "/Resources/XObject", 0)
        If IsNothing(v) = False Then
            If GetXObjectID(RtoID(CStr(v)), lXObjectId, sXObjectName) Then
                v = CalcZokuseiValueParent(lXObjectId, "/Subtype", 0)
                If IsNothing(v) = False Then
                    If v = "/Form" Then bExist = True
                End If
            End If
        End If
        If bExist Then
            '
            For lObjIdIndex = 0 To gtXObject.Length - 1
                If gtXObject(lObjIdIndex).sName = sXObjectName AndAlso gtXObject(lObjIdIndex).lObjID = lXObjectId Then
                    Exit For
                End If
            Next
            If lObjIdIndex > gtXObject.Length - 1 Then
                ReDim Preserve gtXObject(lObjIdIndex)
                gtXObject(lObjIdIndex) = New gtypXObject
                gtXObject(lObjIdIndex).Init()
                gtXObject(lObjIdIndex).lObjID = lXObjectId
                gtXObject(lObjIdIndex).sName = sXObjectName
                gtXObject(lObjIdIndex).lParentObjID = lParentXObjectID
                ' The recursion goes one reference deep per level, following the chain until a
                ' form repeats or no /Form is found.
                SetPageResourceXObjectChild(lXObjectId, lObjIdIndex)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resets the parser to the start of mbStream: default text state, identity matrices, an empty
    ''' path and empty q/Q stacks. It then reads the first operator, so OperatorName and GetPara
    ''' already describe it on return. mvPara slots 0, 8 and 13 keep their previous values.
    ''' </summary>
    Friend Sub MoveFirst()
        mlStreamPosB = 0
        msStreamOpe = ""
        mbStreamBT = False
        '
        mlParaLineIndex = -1            'important
        mlParaColor(0) = 0
        mlParaColor(1) = 0
        mlParaLineStartCount = 0
        ReDim mlParaLineStartIndex(0)
        '
        mvPara(1) = ""                      'Tf
        mvPara(2) = 0D                      'Tfs
        mvPara(3) = 0D                      'Tl
        mvPara(4) = 0D                      'Tw
        ' Horizontal scaling defaults to 100, the value Tz overwrites.
        mvPara(5) = 100                     'Th
        mvPara(6) = 0D                      'Tc
        mvPara(7) = 0                       'Trise
        '
        mvPara(9) = 0                       'TjCnt
        mvPara(10) = ""
        mvPara(11) = ""
        mvPara(12) = ""
        '
        ClearMatrix(mmatTm)         ' Tm
        ClearMatrix(mmatTlm)        ' Tlm
        ClearMatrix(mmatCtm)        ' Ctm
        ClearMatrixCtmQ()
        ' Every saved state row becomes Nothing. RestoreGraphicStateQ later refills only the
        ' bottom row with defaults.
        Array.Clear(mvGrapicStateStack, 0, mvGrapicStateStack.Length)
        '
        mlXObjectCurrentLevel = 0
        ' -1 matches no registered parent except through the top-level branch of the Do lookup.
        mlXObjectCurrentObjID = -1
        ' The XObject stack restarts empty, with mbStream taken as the page stream.
        ReDim mtStreamBefore(0)
        '
        MoveNext()
        '
    End Sub
    ''' <summary>
    ''' Reads one operator with its operands and applies it. It handles graphics state and matrices,
    ''' Do for entering form XObjects, font and text state inside BT/ET, Tj decoding into word
    ''' tables, and, when line output is enabled, path building and colours. Results stay in fields
    ''' exposed by OperatorName and GetPara. The position then advances, and a finished form stream
    ''' is popped back to its caller.
    ''' </summary>
    Friend Sub MoveNext()
        Dim lRet As Int32

        Dim i As Integer
        Dim sArray() As String
        Dim bFlg As Integer
        Dim bErr As Boolean
        Dim matTmp(2, 2) As Decimal
        Dim sColor As String = ""
        Dim sPara As String = ""
        Dim bPara() As Byte = Nothing
        '
        Dim sWork1 As String
        Dim sWork2 As String
        Dim sWork3 As String
        '
        Dim iCodeLen As Integer
        Dim eCmapId As genmCmap
        '       
        ' TJのスタック 文字列単位で管理
        ' sTjPara において Indexは 0始まり
        ' (abc)Tj 
        Dim iTjWord As Integer
        Dim lTjWordCnt As Integer
        Dim lTjCharCnt As Integer
        ' Tj word table, with rows indexed by GEnumTjItem and one column per word. It is built
        ' fresh on each call and stored whole in mvPara(8).
        Dim saTjWord(7, mlTJITEMLIMIT) As String
        ' Per-character table filled by TjWordToTjChar and then read by TjCharToTjXY and
        ' TjCharToTjWord.
        Dim saCodeChar(7, mlTJITEMLIMIT) As String

        Dim lNextPosB As Int32
        Dim lParaCurrent As Integer
        Dim lObjIdIndex As Integer
        Dim lGraphicStateLevel As Integer
        '
        ' stream文字列のすべてのoperatorとoperandを取得する
        '   stream文字列をperatorとoperandをひとつのレコードにして
        '   収集する
        ' 常に、operand, operatorの順に取り出す
        ' 描画系operatorのoperand
        '   文字列
        '   数字
        ' その他のoperator(非描画系operator)のoperand
        '   文字列
        '   数字
        '   名前（これもtext扱い）
        '   配列 operand, operator
        '   メタデータのXml
        '   辞書
        '   関数

        bErr = False
        '
        If mlXObjectCurrentLevel = 0 Then
            '
            If mlStreamPosB > mbStream.Length - 1 Then msStreamOpe = "" : GoTo ExitErr
            ' At page level, reaching the end sets the operator to empty and skips every step
            ' below, which is the state EndOfStream reports.
            SetNextStreamLine(mbStream, mlStreamPosB, lNextPosB, msStreamOpe, sPara, bPara)
            '
        ElseIf mlStreamPosB <= mbStream.Length - 1 Then
            ' Inside a form stream with bytes left, reading continues normally.
            SetNextStreamLine(mbStream, mlStreamPosB, lNextPosB, msStreamOpe, sPara, bPara)
            '
        ElseIf mlXObjectCurrentLevel > 0 Then
            ' A form stream that is already exhausted is popped first: the caller's bytes, resume
            ' position, BT flag and XObject id come back before the next operator is read.
            mlXObjectCurrentLevel = mlXObjectCurrentLevel - 1
            mbStream = mtStreamBefore(mlXObjectCurrentLevel).bStream
            mlStreamPosB = mtStreamBefore(mlXObjectCurrentLevel).lPosB
            mbStreamBT = mtStreamBefore(mlXObjectCurrentLevel).bBT
            mlXObjectCurrentObjID = mtStreamBefore(mlXObjectCurrentLevel).lObjID
            SetNextStreamLine(mbStream, mlStreamPosB, lNextPosB, msStreamOpe, sPara, bPara)
            '
        End If

        '
        ' strValueはTJ命令の中で、(abc)TJ、<1010>TJのとき
        ' (str) <string> Tj
        '   itemOperand String(str) or HexString<string>
        ' [item item] TJ
        '   itemOperand Array[item item]
        '
        ' do graphic command
        '   operation of Ctm and TextMatrix
        '
        Select Case msStreamOpe                         'optimize v4.5.2
            ' BT resets Tm and Tlm to identity. The text operators further down run only while
            ' mbStreamBT is set.
            Case "BT"
                ' text begin
                ClearMatrix(mmatTlm)                    'TLM move to TM
                ClearMatrix(mmatTm)                     'TM clear
                mbStreamBT = True
            Case "ET"
                mbStreamBT = False
            ' q pushes both the parameter row and the CTM, and resets the path index so the next m
            ' writes point 0.
            Case "q"
                CopyGraphicStateQ()
                ' The CTM is pushed after the parameter row. Q pops in the same pairing.
                CopyMatrixCtmQ(mmatCtm)
                mlParaLineIndex = -1
                lGraphicStateLevel = lGraphicStateLevel + 1
                '
            Case "Q"
                ' Q restores both stacks. RestoreGraphicStateQ also recomputes glTfIndex from the
                ' restored font name.
                RestoreGraphicStateQ()
                RestoreMatrixCtmQ(mmatCtm)
                mlParaLineIndex = -1
                lGraphicStateLevel = lGraphicStateLevel - 1
                '
            Case "cm"
                '
                sArray = SplitSp(sPara)
                ' cm takes six numbers to build a matrix that MulMatrix combines with the CTM,
                ' with the new matrix first. The point index returns to -1 and point 0 is zeroed,
                ' because later points go through the new CTM.
                bErr = Not CheckArray(sArray, 6, True)
                If bErr Then Exit Select
                SetOpeTm(sArray, matTmp)
                MulMatrix(matTmp, mmatCtm, mmatCtm)
                '
                mlParaLineIndex = -1    'important
                mcParaLine(0, 0) = 0
                mcParaLine(1, 0) = 0
            ' Do requires the operand text to split with upper bound 1. The whole operand text is
            ' compared with registered XObject names. No match leaves the operator without effect.
            Case "Do"
                sArray = SplitSp(sPara)
                bErr = Not (sArray.Length - 1 = 1)
                If bErr Then Exit Select

                ' With current id 0 only top-level forms (parent -1) are candidates; otherwise
                ' only children of the current XObject are.
                If mlXObjectCurrentObjID = 0 Then
                    For lObjIdIndex = 0 To gtXObject.Length - 1
                        If gtXObject(lObjIdIndex).sName = sPara And gtXObject(lObjIdIndex).lParentObjID = -1 Then Exit For
                    Next
                Else
                    For lObjIdIndex = 0 To gtXObject.Length - 1
                        If gtXObject(lObjIdIndex).sName = sPara And gtXObject(lObjIdIndex).lParentObjID = mlXObjectCurrentObjID Then Exit For
                    Next
                End If
                If lObjIdIndex > gtXObject.Length - 1 Then Exit Select
                '
                ReDim Preserve mtStreamBefore(mlXObjectCurrentLevel)
                mtStreamBefore(mlXObjectCurrentLevel).bStream = mbStream
                mtStreamBefore(mlXObjectCurrentLevel).lPosB = lNextPosB
                mtStreamBefore(mlXObjectCurrentLevel).bBT = mbStreamBT
                mtStreamBefore(mlXObjectCurrentLevel).lObjID = mlXObjectCurrentObjID
                '
                mbStream = gtXObject(lObjIdIndex).byStream
                mlStreamPosB = 0
                lNextPosB = 0
                mbStreamBT = False
                ' The current id becomes the form's id, so a Do inside it searches among that
                ' form's children.
                mlXObjectCurrentObjID = gtXObject(lObjIdIndex).lObjID
                mlXObjectCurrentLevel = mlXObjectCurrentLevel + 1
            ' Tf expects a name and then a size, and requires the split upper bound to be 2. A
            ' non-numeric size leaves the old size in place and flags an error, but the font name
            ' is still processed.
            Case "Tf"
                sArray = SplitSp(sPara)
                If sArray.Length - 1 <> 2 Then bErr = True
                If bErr = False Then
                    If IsNumeric(sArray(1)) Then mvPara(2) = ThatsNullNum(sArray(1), 0) Else bErr = True
                    ' glTfIndex is global and is set even when the lookup fails (-1), which then
                    ' stops the Tj decoding branch until a known font is selected.
                    glTfIndex = TfNameToTfIndex(sArray(0), -1)
                    If glTfIndex >= 0 Then
                        mvPara(1) = sArray(0)
                    Else
                        bErr = True
                    End If
                End If
        End Select

        If mbStreamBT Then
            Select Case msStreamOpe
                ' Each numeric text-state operator writes one mvPara slot. A non-numeric operand
                ' leaves the slot unchanged and leads to ShowError at the end of the call.
                Case "Tc"
                    ' set chars spacing on Tj
                    If IsNumeric(sPara) Then
                        mvPara(6) = ThatsNullNum(sPara, 0)
                    Else
                        bErr = True
                    End If
                Case "Tw"
                    ' set words spacing on Tj
                    If IsNumeric(sPara) Then
                        mvPara(4) = ThatsNullNum(sPara, 0)
                    Else
                        bErr = True
                    End If
                ' Tz stores its value in slot 5, which GetPara returns under the key "Th".
                Case "Tz"
                    ' Set horizontal scaling on Tj
                    If IsNumeric(sPara) Then
                        mvPara(5) = ThatsNullNum(sPara, 0)
                    Else
                        bErr = True
                    End If
                ' TL stores its value in slot 3 (key "Tl"), which T*, ', " and TD read as the line
                ' step.
                Case "TL"
                    'set veritical line space on Tj
                    If IsNumeric(sPara) Then
                        mvPara(3) = ThatsNullNum(sPara, 0)
                    Else
                        bErr = True
                    End If

                ' Tr is accepted without any effect.
                Case "Tr"
                Case "Ts"
                    ' Set vertical rise on Tj
                    If IsNumeric(sPara) Then
                        mvPara(7) = ThatsNullNum(sPara, 0)
                    Else
                        bErr = True
                    End If

                ' Td moves the line matrix by tx and ty through SetOpeTd, then the text matrix is
                ' set equal to it.
                Case "Td"              'MArray =TxByTy
                    'add line pos
                    sArray = SplitSp(sPara)
                    bErr = Not CheckArray(sArray, 2, True)
                    If bErr Then
                        GoTo EndSw
                    End If
                    SetOpeTd(sArray, mmatTlm)
                    CopyMatrix(mmatTlm, mmatTm)

                ' TD is Td that also sets the leading to -ty. Example: "0 -14 TD" puts 14 in slot
                ' 3, so a later T* moves by -14.
                Case "TD"              'MArray =TxByTy
                    'add line pos and obarite TL
                    sArray = SplitSp(sPara)
                    bErr = Not CheckArray(sArray, 2, True)
                    If bErr Then
                        GoTo EndSw
                    End If
                    mvPara(3) = CDec(sArray(1)) * -1    'change offset to linefeed
                    SetOpeTd(sArray, mmatTlm)
                    CopyMatrix(mmatTlm, mmatTm)

                ' Tm replaces the line matrix outright with the six operands, then copies it into
                ' the text matrix.
                Case "Tm"
                    sArray = SplitSp(sPara)
                    bErr = Not CheckArray(sArray, 6, True)
                    If bErr Then
                        GoTo EndSw
                    End If
                    SetOpeTm(sArray, mmatTlm)
                    CopyMatrix(mmatTlm, mmatTm)
                ' T* is a Td by 0 and minus the leading.
                Case "T*"
                    sWork1 = ""
                    SetOpeTAst(sWork1)
                ' The four show operators are normalised to one path. TJ loses its brackets in
                ' sPara. ' and " first perform T*, and " also sets Tw and Tc from its first two
                ' operands; both are then relabelled Tj.
                Case "Tj", "TJ", "'", """"
                    'set item
                    bErr = False
                    Select Case msStreamOpe             'optimize v4.5.1
                        Case "Tj"
                        Case "TJ"
                            ' Only sPara is trimmed here. The byte copy bPara keeps the brackets
                            ' and TjLineToTjWord trims it separately.
                            TrimKakko(sPara, "[", "]")
                        Case "'"
                            sWork1 = ""
                            SetOpeTAst(sWork1)
                            ' Relabelling means OperatorName reports Tj after a ' or " operator.
                            msStreamOpe = "Tj"
                        Case """"
                            sArray = SplitSp(sPara)
                            bErr = Not CheckArray(sArray, 3, True)
                            If bErr = False Then
                                If IsNumeric(sArray(0)) Then
                                    mvPara(4) = ThatsNullNum(sArray(0), 0)   'set spacing space
                                Else
                                    bErr = True
                                End If
                                If IsNumeric(sArray(1)) And bErr = False Then
                                    mvPara(6) = ThatsNullNum(sArray(1), 0)   'set spacing char
                                Else
                                    bErr = True
                                End If
                                If bErr = False Then
                                    sWork1 = ""
                                    SetOpeTAst(sWork1)
                                    msStreamOpe = "Tj"
                                    sWork2 = sArray(2)                      'text operand
                                End If
                            End If
                    End Select
                    '
                    If bErr = False Then
                        ' Decoding uses the raw bytes bPara, which still include the operator, in
                        ' four stages: TjLineToTjWord splits them into words, TjWordToTjChar turns
                        ' words into characters, TjCharToTjXY works with the font's width index,
                        ' and TjCharToTjWord rebuilds the words. Nothing happens until a font has
                        ' been selected.
                        If gtTf IsNot Nothing AndAlso glTfIndex > -1 Then
                            ' bPara is byte array, not string.
                            '
                            ' onebyte and two byte array
                            '
                            ' byte stream (sigle byte, chars)
                            ' string stream (<double-byte, char|cid>)
                            ' western font CID is unicode code
                            eCmapId = gtTf(glTfIndex).eCmapId
                            TjLineToTjWord(bPara, eCmapId, saTjWord, lTjWordCnt)
                            TjWordToTjChar(glTfIndex, saTjWord, lTjWordCnt, saCodeChar, lTjCharCnt)
                            TjCharToTjXY(gtTf(glTfIndex).lWIndex, saCodeChar, lTjCharCnt, eCmapId)
                            TjCharToTjWord(saTjWord, lTjWordCnt, saCodeChar, lTjCharCnt)

                            ' Callers read this table through GetPara("Tj") and its word count
                            ' through GetPara("TjCnt").
                            mvPara(8) = saTjWord
                            mvPara(9) = lTjWordCnt
                        End If
                    End If
            End Select
        End If

EndSw:
        ' Path and colour operators are processed only when gbInitValueGetLine or gbOutputLine is
        ' set; otherwise they are only stepped over.
        If gbInitValueGetLine OrElse gbOutputLine Then
            Select Case msStreamOpe
                ' m begins a subpath: the next index becomes its recorded start and holds the
                ' transformed point.
                Case "m"
                    'Set pos to current pos
                    sArray = SplitSp(sPara)
                    bErr = Not CheckArray(sArray, 2, True)
                    If bErr Then
                        GoTo EndErr
                    End If
                    ' The index is advanced before SetOpeM, so the new start and its point share
                    ' one index.
                    mlParaLineIndex += 1
                    SetOpeM(mlParaLineIndex)
                    SetOpeL(mlParaLineIndex, sArray(0), sArray(1))
                Case "l"
                    'recored the line and move current to next
                    sArray = SplitSp(sPara)
                    bErr = Not CheckArray(sArray, 2, True)
                    If bErr Then
                        GoTo EndErr
                    End If
                    mlParaLineIndex += 1
                    SetOpeL(mlParaLineIndex, sArray(0), sArray(1))
                ' Curves are kept as straight segments: only the end point is recorded, which is
                ' operands 4 and 5 for c and operands 2 and 3 for v and y.
                Case "c"
                    'cx1 cy1 cx2 cy2 cx3 cy3
                    'recored the line and move current to next
                    sArray = SplitSp(sPara)
                    bErr = Not CheckArray(sArray, 6, True)
                    If bErr Then
                        GoTo EndErr
                    End If
                    mlParaLineIndex += 1
                    SetOpeL(mlParaLineIndex, sArray(4), sArray(5))
                Case "v", "y"
                    'cx2 cy2 cx3 cy3
                    'recored the line and move current to next
                    sArray = SplitSp(sPara)
                    bErr = Not CheckArray(sArray, 4, True)
                    If bErr Then
                        GoTo EndErr
                    End If
                    mlParaLineIndex += 1
                    SetOpeL(mlParaLineIndex, sArray(2), sArray(3))
                ' h appends a copy of the current subpath's start point.
                Case "h"
                    'close current ope to last ope
                    mlParaLineIndex += 1
                    SetOpeH(mlParaLineIndex)

                ' re expands into five points. With an identity CTM, "10 20 30 40 re" gives
                ' (10,20), (40,20), (40,60), (10,60) and then (10,20) again.
                Case "re"
                    'cx cy dx dy
                    'draw rectangle
                    sArray = SplitSp(sPara)
                    bErr = Not CheckArray(sArray, 4, True)
                    If bErr Then
                        GoTo EndErr
                    End If
                    mlParaLineIndex += 1
                    ' The rectangle opens its own subpath, so GetOpeS treats it separately from
                    ' earlier lines.
                    SetOpeM(mlParaLineIndex)
                    SetOpeL(mlParaLineIndex, CDec(sArray(0)), CDec(sArray(1)))
                    mlParaLineIndex += 1
                    SetOpeL(mlParaLineIndex, CDec(sArray(0)) + CDec(sArray(2)), CDec(sArray(1)))
                    mlParaLineIndex += 1
                    SetOpeL(mlParaLineIndex, CDec(sArray(0)) + CDec(sArray(2)), CDec(sArray(1)) + CDec(sArray(3)))
                    mlParaLineIndex += 1
                    SetOpeL(mlParaLineIndex, CDec(sArray(0)), CDec(sArray(1)) + CDec(sArray(3)))
                    mlParaLineIndex += 1
                    SetOpeH(mlParaLineIndex)
                ' Paint operators. S, s, B, B*, b and b* put a segment string in mvPara(10); f, F
                ' and f* put one in mvPara(11). s, b and b* always close the subpath first, while
                ' the fill forms close it only when the last point differs from the start. The
                ' strings remain until overwritten.
                Case "s", "S", "f", "F", "f*", "b", "B", "b*", "B*"
                    Select Case msStreamOpe             'optimize v4.5.2
                        Case "S"
                            mvPara(10) = GetOpeS()      ' draw stroking line
                        Case "s"
                            'cal close line and stroke
                            mlParaLineIndex += 1
                            SetOpeH(mlParaLineIndex)
                            mvPara(10) = GetOpeS()      ' draw stroking line
                        Case "f", "F"
                            ' Closing before GetOpeF makes the final segment run back to the start
                            ' point.
                            SetOpeF(mlParaLineIndex)    ' save filling line
                            mvPara(11) = GetOpeF()      ' draw filling line
                        Case "f*"
                            SetOpeF(mlParaLineIndex)    ' save filling line
                            mvPara(11) = GetOpeF()      ' draw filling line
                        Case "B"
                            mvPara(10) = GetOpeS()      ' draw stroking line
                        Case "B*"
                            mvPara(10) = GetOpeS()      ' draw stroking line
                        Case "b"
                            'cal close line and stroke
                            mlParaLineIndex += 1
                            SetOpeH(mlParaLineIndex)
                            mvPara(10) = GetOpeS()      ' draw stroking line
                        Case "b*"
                            'cal close line and stroke
                            mlParaLineIndex += 1
                            SetOpeH(mlParaLineIndex)
                            mvPara(10) = GetOpeS()      ' draw stroking line
                    End Select
                    '
                    SetOpeN(True)   'all clear
                ' n discards the path without producing output.
                Case "n"
                    'Ope stack clear
                    SetOpeN(True)   'all clear

                ' CS and cs reset both colours to black, whichever of the two was named.
                Case "CS", "cs"
                    ' name is color space and operand is name
                    ' CS - color space for stroking
                    ' cs - color space for non-stroking
                    ' color space default is "/DeviceGray" 
                    '
                    ' DeviceRGB = red green blue
                    ' DeviceCMYK = cyan magenta yellow and black
                    ' Pattern = PatternType 1 for tiling pattern
                    '           PatternType 2 for shading pattern
                    ' ICCBased = xxx without name, need /N of color
                    ' Indexed = xxx without name
                    ' CalRGB = /DefaultRGB ... xxx
                    ' CalGray = /DefaultGray
                    ' both colors are reset to black
                    mlParaColor(GEnumColorPara.eclNonStroking) = 0
                    mlParaColor(GEnumColorPara.eclStroking) = 0

                ' SC, SCN, sc and scn pick the colour model from the number of split operands.
                Case "SC", "SCN", "sc", "scn"
                    ' name is color
                    ' SC is stroking color using color space and operand values are devided color space
                    ' sc is non-stroking color
                    ' SCN same SC and also add Ptn(name)
                    ' scn same sc

                    sArray = SplitSp(sPara)

                    bErr = Not (sArray.Length - 1 >= 1)
                    If bErr Then GoTo EndErr
                    ' The element just below the upper bound is checked. When it is not numeric it
                    ' is set to 0 and the upper bound drops by one; with "1 0 0 /P0" split to
                    ' upper bound 4, the RGB case still reads indices 0 to 2.
                    If IsNumeric(sArray(sArray.Length - 1 - 1)) = False Then
                        sArray(sArray.Length - 1 - 1) = 0
                        ReDim Preserve sArray(sArray.Length - 1 - 1)    ' cut out pattern name from array
                    End If
                    ' Upper bound 3 is read as RGB and 1 as grey. 4 and every other count give 0.
                    Select Case sArray.Length - 1
                        Case 3
                            ' RGB
                            'Red Green Blue
                            sColor = Right("00" & Hex(Int(&HFF * CDec(sArray(2)))), 2) & Right("00" & Hex(Int(&HFF * CDec(sArray(1)))), 2) & Right("00" & Hex(Int(&HFF * CDec(sArray(0)))), 2)
                        Case 1
                            ' gray scale
                            sColor = Right("00" & Hex(Int(&HFF * CDec(sArray(0)))), 2) & Right("00" & Hex(Int(&HFF * CDec(sArray(0)))), 2) & Right("00" & Hex(Int(&HFF * CDec(sArray(0)))), 2)
                        Case 4
                            ' CMYK ?
                            sColor = "0"
                        Case Else
                            ' ranges ..Cn
                            sColor = "0"
                    End Select


                    ' The lower-case forms set the non-stroking colour and the upper-case forms
                    ' set the stroking colour.
                    If msStreamOpe = "sc" Or msStreamOpe = "scn" Then
                        ' CInt of "&h" plus the six hex digits turns the text into the packed
                        ' integer.
                        mlParaColor(GEnumColorPara.eclNonStroking) = CInt("&h" & sColor)
                    Else
                        mlParaColor(GEnumColorPara.eclStroking) = CInt("&h" & sColor)
                    End If

                ' G and g take one grey level, packed the same way as the grey case above.
                Case "G", "g"
                    ' no name, so set value to color space
                    ' G - stroking color space
                    ' g - non-stroking color space 

                    sArray = SplitSp(sPara)
                    bErr = Not CheckArray(sArray, 1, True)
                    If bErr Then
                        GoTo EndErr
                    End If

                    ' gray scale
                    sColor = Right("00" & Hex(Int(&HFF * CDec(sArray(0)))), 2) & Right("00" & Hex(Int(&HFF * CDec(sArray(0)))), 2) & Right("00" & Hex(Int(&HFF * CDec(sArray(0)))), 2)

                    If msStreamOpe = "g" Then
                        mlParaColor(GEnumColorPara.eclNonStroking) = CInt("&h" & sColor)
                    Else
                        mlParaColor(GEnumColorPara.eclStroking) = CInt("&h" & sColor)
                    End If

                ' RG and rg need exactly three components and pack them in the same blue-high
                ' order.
                Case "RG", "rg"
                    ' set color to stroking and non stroking with name and operand
                    '   RG is stroking, rg is non-stroking
                    ' no need color space
                    sArray = SplitSp(sPara)
                    bErr = Not CheckArray(sArray, 3, True)
                    If bErr Then
                        GoTo EndErr
                    End If
                    ' Red Green Blue
                    sColor = Right("00" & Hex(Int(&HFF * CDec(sArray(2)))), 2) & Right("00" & Hex(Int(&HFF * CDec(sArray(1)))), 2) & Right("00" & Hex(Int(&HFF * CDec(sArray(0)))), 2)


                    If msStreamOpe = "rg" Then
                        mlParaColor(GEnumColorPara.eclNonStroking) = CInt("&h" & sColor)
                    Else
                        mlParaColor(GEnumColorPara.eclStroking) = CInt("&h" & sColor)
                    End If
            End Select
        End If
EndErr:
        ' The position advances only here, so a Do can point it at byte 0 of the form stream
        ' beforehand.
        mlStreamPosB = lNextPosB            'v4.5.0 for skip big data

        ' When this step used up a form stream, the caller is restored at once, so EndOfStream
        ' does not report the end while outer levels remain.
        If mlStreamPosB > UBound(mbStream) Then
            If mlXObjectCurrentLevel > 0 Then
                ' Popping only moves down one level. A deeper stack that also ends is handled by
                ' the next MoveNext.
                mlXObjectCurrentLevel = mlXObjectCurrentLevel - 1
                mbStream = mtStreamBefore(mlXObjectCurrentLevel).bStream
                mlStreamPosB = mtStreamBefore(mlXObjectCurrentLevel).lPosB
                mbStreamBT = mtStreamBefore(mlXObjectCurrentLevel).bBT
                mlXObjectCurrentObjID = mtStreamBefore(mlXObjectCurrentLevel).lObjID
            End If
        End If
        '
        Erase sArray
        ' Any operand problem flagged above is reported through ShowError once per call, after the
        ' state has been updated.
        If bErr Then
            ShowError()
        End If

' A finished page stream jumps straight here, so neither the position update nor ShowError runs.
ExitErr:
    End Sub
    ''' <summary>
    ''' Builds the stroke output from mcParaLine. Subpaths are visited from the last start back to
    ''' the first. Each point is rotated by CalcRotate and has its Y flipped by SitaYToUeY, and each
    ''' consecutive pair becomes ";x1,y1,x2,y2,colour,". Example: points (0,0) and (10,0) with
    ''' rotation 0, MediaBox upper y 792 and stroke colour 255 give "0,792,10,792,255,".
    ''' </summary>
    Private Function GetOpeS() As String
        Dim lLineIndex As Integer
        Dim iLine As Integer
        Dim cLine(1) As Decimal
        Dim cY(1) As Decimal
        Dim iPos As Integer
        Dim i As Integer
        ' s = close and stroke
        ' S = stroke
        On Error Resume Next
        '
        Dim sLine As String = ""
        Dim sb As New Text.StringBuilder
        ' The last subpath ends at mlParaLineIndex, and each earlier subpath ends just before the
        ' start of the subpath after it.
        lLineIndex = mlParaLineIndex
        '
        For iLine = mlParaLineStartCount - 1 To 0 Step -1
            '
            iPos = mlParaLineStartIndex(iLine)
            ' The start point is transformed once; afterwards each end point becomes the next
            ' segment's start.
            cLine(0) = mcParaLine(0, iPos)
            cY(0) = mcParaLine(1, iPos)
            CalcRotate(cLine(0), cY(0))
            cY(0) = SitaYToUeY(cY(0))
            '
            For i = iPos + 1 To lLineIndex
                cLine(1) = mcParaLine(0, i)
                cY(1) = mcParaLine(1, i)
                CalcRotate(cLine(1), cY(1))
                cY(1) = SitaYToUeY(cY(1))
                ' Every segment carries the stroking colour, mlParaColor(0).
                sb.Append(";")
                sb.Append(cLine(0))
                sb.Append(",")
                sb.Append(cY(0))
                sb.Append(",")
                sb.Append(cLine(1))
                sb.Append(",")
                sb.Append(cY(1))
                sb.Append(",")
                sb.Append(mlParaColor(0))
                sb.Append(",")

                cLine(0) = cLine(1)
                cY(0) = cY(1)
            Next i
            lLineIndex = iPos - 1
        Next iLine
        '
        sLine = sb.ToString()
        ' Only the leading ";" is removed; the trailing comma after the last colour stays.
        If Len(sLine) > 0 Then sLine = Mid(sLine, 2)
        GetOpeS = sLine
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Same walk and output format as GetOpeS, but each segment carries the non-stroking colour
    ''' mlParaColor(1).
    ''' </summary>
    Private Function GetOpeF() As String
        Dim lLineIndex As Integer
        Dim iLine As Integer
        Dim cLine(1) As Decimal
        Dim cY(1) As Decimal
        Dim iPos As Integer
        Dim i As Integer
        ' f = fill
        On Error Resume Next
        '
        Dim sLine As String = ""
        Dim sb As New Text.StringBuilder
        lLineIndex = mlParaLineIndex
        '
        For iLine = mlParaLineStartCount - 1 To 0 Step -1
            '
            iPos = mlParaLineStartIndex(iLine)
            cLine(0) = mcParaLine(0, iPos)
            cY(0) = mcParaLine(1, iPos)
            CalcRotate(cLine(0), cY(0))
            cY(0) = SitaYToUeY(cY(0))
            '
            For i = iPos + 1 To lLineIndex
                ' Each point gets the same rotation and Y flip as in GetOpeS.
                cLine(1) = Me.mcParaLine(0, i)
                cY(1) = Me.mcParaLine(1, i)
                CalcRotate(cLine(1), cY(1))
                cY(1) = SitaYToUeY(cY(1))
                sb.Append(";")
                sb.Append(cLine(0))
                sb.Append(",")
                sb.Append(cY(0))
                sb.Append(",")
                sb.Append(cLine(1))
                sb.Append(",")
                sb.Append(cY(1))
                sb.Append(",")
                sb.Append(mlParaColor(1))
                sb.Append(",")
                cLine(0) = cLine(1)
                cY(0) = cY(1)
            Next i
            lLineIndex = iPos - 1
        Next iLine
        '
        sLine = sb.ToString()
        If Len(sLine) > 0 Then sLine = Mid(sLine, 2)
        GetOpeF = sLine
        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' Appends a subpath start index, growing mlParaLineStartIndex by one entry.
    ''' </summary>
    Private Sub SetOpeM(ByVal lLineIndex As Integer)
        On Error Resume Next
        mlParaLineStartCount = mlParaLineStartCount + 1
        ' Preserve keeps the earlier starts, which GetOpeS and GetOpeF still need.
        ReDim Preserve mlParaLineStartIndex(mlParaLineStartCount - 1)
        mlParaLineStartIndex(mlParaLineStartCount - 1) = lLineIndex
        '
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Transforms the point by the CTM with MulMatrixXy before storing it, so stored points are
    ''' already past the CTM and later cm operators do not affect them.
    ''' </summary>
    Private Sub SetOpeL(ByVal lIndex As Integer, ByVal cX As Decimal, ByVal cY As Decimal)
        On Error Resume Next

        MulMatrixXy(cX, cY, mmatCtm)

        ' The array grows to 100 beyond the requested index to avoid a resize for each point.
        If lIndex > mcParaLine.GetUpperBound(1) Then
            ReDim Preserve mcParaLine(1, lIndex + 100)
        End If

        mcParaLine(0, lIndex) = cX
        mcParaLine(1, lIndex) = cY
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Copies the start point of the latest subpath, or of point 0 when there is none, into lIndex.
    ''' The copy is already transformed, so it does not pass through the CTM again.
    ''' </summary>
    Private Sub SetOpeH(ByVal lIndex As Integer)
        On Error Resume Next
        Dim lLastStartIndex As Integer
        If mlParaLineStartCount > 0 Then
            lLastStartIndex = mlParaLineStartIndex(mlParaLineStartCount - 1)
        Else
            lLastStartIndex = 0
        End If
        If lIndex > mcParaLine.GetUpperBound(1) Then
            ReDim Preserve mcParaLine(1, lIndex + 100)  'v4.5.2
        End If
        ' The closing point equals the start exactly, which GetOpeS turns into a final segment
        ' back to the start.
        mcParaLine(0, lIndex) = mcParaLine(0, lLastStartIndex)
        mcParaLine(1, lIndex) = mcParaLine(1, lLastStartIndex)
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Closes the latest subpath for filling by appending its start point when the last point
    ''' differs in x or y. It advances mlParaLineIndex itself, and does nothing while the index is
    ''' negative.
    ''' </summary>
    Private Sub SetOpeF(ByVal lIndex As Integer)
        Dim lLastStartIndex As Integer
        If mlParaLineStartCount > 0 Then
            lLastStartIndex = mlParaLineStartIndex(mlParaLineStartCount - 1)
        Else
            lLastStartIndex = 0
        End If
        If lIndex < 0 Then Exit Sub
        ' Example: start (10,20) and last point (40,60) differ, so (10,20) is appended; a path
        ' already closed by h adds nothing.
        If mcParaLine(0, lIndex) <> mcParaLine(0, lLastStartIndex) Or mcParaLine(1, lIndex) <> mcParaLine(1, lLastStartIndex) Then
            mlParaLineIndex += 1  '増やす
            If mlParaLineIndex > mcParaLine.GetUpperBound(1) Then
                ReDim Preserve mcParaLine(1, mlParaLineIndex + 100)
            End If
            mcParaLine(0, mlParaLineIndex) = mcParaLine(0, lLastStartIndex)
            mcParaLine(1, mlParaLineIndex) = mcParaLine(1, lLastStartIndex)
        End If
    End Sub

    ''' <summary>
    ''' Clears all subpath starts, or only drops the last one. When starts remain, the point index
    ''' goes to -1. When none remain it is left at 0, so after a full clear the next m writes index
    ''' 1 and slot 0 belongs to no subpath.
    ''' </summary>
    Private Sub SetOpeN(ByVal bAllClear As Boolean)
        On Error Resume Next

        If bAllClear Then
            mlParaLineStartCount = 0
        Else
            mlParaLineStartCount = mlParaLineStartCount - 1
        End If
        ' Shrinking with Preserve keeps the remaining starts in order.
        If mlParaLineStartCount > 0 Then
            ReDim Preserve mlParaLineStartIndex(mlParaLineStartCount - 1)
            mlParaLineIndex = -1    'important
        Else
            mlParaLineStartCount = 0
            ReDim mlParaLineStartIndex(0)
            mlParaLineIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Writes six operands a b c d e f, each rounded to 4 decimals, into a 3x3 matrix in row-vector
    ''' form, with the third column set to 0, 0, 1.
    ''' </summary>
    Private Sub SetOpeTm(ByRef sItem() As String, ByRef matTarget(,) As Decimal)
        matTarget(0, 0) = Math.Round(ThatsNullNum(sItem(0), 0), 4)
        matTarget(0, 1) = Math.Round(ThatsNullNum(sItem(1), 0), 4)
        matTarget(0, 2) = 0
        matTarget(1, 0) = Math.Round(ThatsNullNum(sItem(2), 0), 4)
        matTarget(1, 1) = Math.Round(ThatsNullNum(sItem(3), 0), 4)
        matTarget(1, 2) = 0
        matTarget(2, 0) = Math.Round(ThatsNullNum(sItem(4), 0), 4)
        matTarget(2, 1) = Math.Round(ThatsNullNum(sItem(5), 0), 4)
        matTarget(2, 2) = 1
    End Sub

    ''' <summary>
    ''' Builds a translation by tx and ty and multiplies it in front of the target. Example: an
    ''' identity target and "5 -12" give e = 5 and f = -12.
    ''' </summary>
    Private Sub SetOpeTd(ByRef sItem() As String, ByRef matTarget(,) As Decimal)
        Dim matTmp(2, 2) As Decimal
        matTmp(0, 0) = 1
        matTmp(0, 1) = 0
        matTmp(0, 2) = 0
        matTmp(1, 0) = 0
        matTmp(1, 1) = 1
        matTmp(1, 2) = 0
        matTmp(2, 0) = Math.Round(ThatsNullNum(sItem(0), 0), 4)
        matTmp(2, 1) = Math.Round(ThatsNullNum(sItem(1), 0), 4)
        matTmp(2, 2) = 1
        ' The translation comes first, the same order cm uses with the CTM.
        MulMatrix(matTmp, matTarget, matTarget)
    End Sub

    ''' <summary>
    ''' Performs T*: a Td by 0 and minus the leading held in slot 3, after which the text matrix
    ''' copies the line matrix.
    ''' </summary>
    Private Sub SetOpeTAst(ByRef s As String)
        Dim sItem(2) As String
        sItem(0) = 0
        ' Example: leading 14 gives ty = -14 for the translation.
        sItem(1) = mvPara(3) * -1
        SetOpeTd(sItem, mmatTlm)
        CopyMatrix(mmatTlm, mmatTm)
    End Sub
    ''' <summary>
    ''' Splits the raw bytes of a show operation into words. Each literal string in () or hex string
    ''' in &lt;&gt; ends one word, and bytes between strings go into the next word's etjiTume row.
    ''' Literals are decoded by TjLineToTjWordConvert into the moji, code and CID rows; hex text
    ''' goes into the code row, or into the CID row for slots 25 to 49. Example: [(A) -250 (B)]TJ
    ''' gives word 0 "A", word 1 "B" with Tume " -250 ", and lTjWordCnt ends at 2.
    ''' </summary>
    Private Sub TjLineToTjWord(ByRef bTjPara() As Byte, ByRef eCmapId As genmCmap, ByRef sTjWord(,) As String, ByRef lTjWordCnt As Integer)
        'sTjPara must be byte array
        'was changed in Ver4.4.0

        Dim i As Integer
        Dim iTjWord As GEnumTjItem
        Dim iBuffer As GEnumTjItem
        Dim iChar As Integer
        Dim bSpace As Boolean
        Dim bByteStream() As Byte
        Dim bByteChar As Byte
        Dim bByteCharUse As Boolean
        Dim lFrom As Long
        Dim lTo As Long
        Dim sTjWordMoji As String = ""
        Dim sTjWordCode As String = ""
        Dim sTjWordCID As String = ""

        ' default buffer kind outside of (moji)
        If eCmapId >= 25 AndAlso eCmapId <= 49 Then
            iTjWord = GEnumTjItem.etjiCid
        Else
            iTjWord = GEnumTjItem.etjiCode
        End If
        lTjWordCnt = 0
        sTjWord(GEnumTjItem.etjiMoji, 0) = ""
        sTjWord(GEnumTjItem.etjiCode, 0) = ""
        sTjWord(GEnumTjItem.etjiCid, 0) = ""
        ' Word 0 starts with "0" in its Tume, X1 and Y1 rows, while later words start with empty
        ' text there.
        sTjWord(GEnumTjItem.etjiTume, 0) = "0"
        sTjWord(GEnumTjItem.etjiX1, 0) = "0"
        sTjWord(GEnumTjItem.etjiY1, 0) = "0"
        iChar = 0
        ReDim bByteStream(iChar)
        lFrom = 0
        lTo = UBound(bTjPara)
        ' [ ... ]TJ
        If UBound(bTjPara) > 2 AndAlso (bTjPara(0) = Asc("[") And bTjPara(UBound(bTjPara) - 2) = Asc("]") And bTjPara(UBound(bTjPara) - 1) = Asc("T") And bTjPara(UBound(bTjPara)) = Asc("J")) Then
            ' For TJ the bytes begin with "[" and end with "]TJ", so only what lies between them
            ' is scanned.
            lFrom = 1
            lTo = UBound(bTjPara) - 3
        End If
        For i = lFrom To lTo
            Select Case bTjPara(i)          'adjust v4.4.0
                Case Asc("<")
                    'string start
                    If iBuffer <> GEnumTjItem.etjiMoji Then
                        'current buffer is not moji, so end buffer
                        '< and number
                        If iChar > 0 Then
                            ' Pending bytes before a hex string are replaced by their sum when
                            ' every space-separated part is numeric; for example "-120 30" becomes
                            ' -90, passed through ThatsNull. A text with an empty part, such as
                            ' one starting with a space, is kept as it is.
                            Dim s As String = System.Text.Encoding.GetEncoding("Shift_JIS").GetString(bByteStream)
                            If s.IndexOf(" ") > -1 Then
                                Dim sa() As String = s.Split(" "c)
                                Dim dcNum As Decimal = 0
                                Dim ji As Integer
                                For ji = 0 To sa.Length - 1
                                    If Not IsNumeric(sa(ji)) Then Exit For
                                    dcNum += ThatsNullNum(sa(ji), 0)
                                Next
                                If ji > sa.Length - 1 Then s = ThatsNull(dcNum)
                            End If
                            ' The pending text lands in whichever row is current, normally Tume
                            ' after a preceding string.
                            sTjWord(iBuffer, lTjWordCnt) = s
                            iChar = 0
                            ReDim bByteStream(iChar)
                        End If
                        'end of with buffer
                        iBuffer = iTjWord   'buffer is replaced to default (str or code)
                    Else
                        'ok in moji
                        iChar = iChar + 1
                        ReDim Preserve bByteStream(iChar - 1)
                        bByteStream(iChar - 1) = bTjPara(i)
                    End If
                Case Asc("(")
                    'moji start
                    If iChar > 0 Then
                        ' Before a literal, pending bytes are stored as text without any summing.
                        sTjWord(iBuffer, lTjWordCnt) = System.Text.Encoding.GetEncoding("Shift_JIS").GetString(bByteStream)
                        iChar = 0
                        ReDim bByteStream(iChar)
                    End If
                    iBuffer = GEnumTjItem.etjiMoji
                ' ">" closes a hex string, but inside a literal it is an ordinary byte.
                Case Asc(">")
                    'string end
                    If iBuffer <> GEnumTjItem.etjiMoji Then
                        If iChar > 0 Then
                            sTjWord(iBuffer, lTjWordCnt) = System.Text.Encoding.GetEncoding("Shift_JIS").GetString(bByteStream)
                            iChar = 0
                            ReDim bByteStream(iChar)
                        End If
                        iBuffer = GEnumTjItem.etjiTume
                        ' Each closed string advances the word count and blanks every row of the
                        ' next column.
                        lTjWordCnt += 1
                        sTjWord(GEnumTjItem.etjiMoji, lTjWordCnt) = "" 'didcare
                        sTjWord(GEnumTjItem.etjiCode, lTjWordCnt) = "" 'code value
                        sTjWord(GEnumTjItem.etjiCid, lTjWordCnt) = "" 'cid
                        sTjWord(GEnumTjItem.etjiTume, lTjWordCnt) = ""
                        sTjWord(GEnumTjItem.etjiX1, lTjWordCnt) = ""
                        sTjWord(GEnumTjItem.etjiY1, lTjWordCnt) = ""
                    Else
                        'ok in moji
                        iChar = iChar + 1
                        ReDim Preserve bByteStream(iChar - 1)
                        bByteStream(iChar - 1) = bTjPara(i)
                    End If
                ' ")" always ends a word, so "()" still produces an empty word.
                Case Asc(")")
                    'moji end
                    If iChar > 0 Then
                        ' The literal's bytes are decoded once, and moji, code and CID are written
                        ' into the same column.
                        TjLineToTjWordConvert(bByteStream, sTjWordMoji, sTjWordCode, sTjWordCID, eCmapId)
                        sTjWord(iBuffer, lTjWordCnt) = sTjWordMoji
                        sTjWord(GEnumTjItem.etjiCode, lTjWordCnt) = sTjWordCode
                        sTjWord(GEnumTjItem.etjiCid, lTjWordCnt) = sTjWordCID
                        iChar = 0
                        ReDim bByteStream(iChar)
                    End If
                    iBuffer = GEnumTjItem.etjiTume
                    lTjWordCnt += 1
                    sTjWord(GEnumTjItem.etjiMoji, lTjWordCnt) = "" 'didcare
                    sTjWord(GEnumTjItem.etjiCode, lTjWordCnt) = "" 'code value
                    sTjWord(GEnumTjItem.etjiCid, lTjWordCnt) = "" 'cid
                    sTjWord(GEnumTjItem.etjiTume, lTjWordCnt) = ""
                    sTjWord(GEnumTjItem.etjiX1, lTjWordCnt) = ""
                    sTjWord(GEnumTjItem.etjiY1, lTjWordCnt) = ""

                Case Else
                    bSpace = False
                    If iBuffer = GEnumTjItem.etjiMoji Then
                        ' Escapes inside literals: \n, \r, \t, \b, \f, \\, \( and \) become the
                        ' byte they name, and a backslash plus three digits is read as octal, so
                        ' \101 gives 65. Any other escaped character stores byte 0.
                        If bTjPara(i) = Asc("\") Then
                            bByteChar = 0   ' special char
                            bByteCharUse = True
                            If bTjPara.Length - 1 >= i + 1 Then
                                Select Case bTjPara(i + 1)
                                    Case Asc("n") 'LF (linefeed) (LF  0Ah  10)
                                        bByteChar = 10
                                    Case Asc("r") 'CR (carriage return) (CR  0Dh  13)
                                        bByteChar = 13
                                    Case Asc("t") 'Horizontal tab (HT 09h 9 )
                                        bByteChar = 9
                                    Case Asc("b") 'BS(backspace)(BS 08h 8 )
                                        bByteChar = 8
                                    Case Asc("f") 'FF(formfeed) (FF 0Ch 12 )
                                        bByteChar = 12
                                    Case &H5C 'REVERSE SOLIDUS (5Ch  92 )
                                        bByteChar = 92
                                    Case &H28 'LEFT PARENTHESIS (28h  40 )
                                        bByteChar = 40
                                    Case &H29 'RIGHT PARENTHESIS (29h  41 )
                                        bByteChar = 41
                                    Case Else
                                        If bTjPara.Length - 1 >= i + 3 Then
                                            'ddd (\ followed by three octal digits) 
                                            If bTjPara(i + 1) >= &H30 And bTjPara(i + 1) <= &H39 And
                                                    bTjPara(i + 2) >= &H30 And bTjPara(i + 2) <= &H39 And
                                                    bTjPara(i + 3) >= &H30 And bTjPara(i + 3) <= &H39 Then
                                                ' The three digits are consumed together with the
                                                ' two extra steps here and the one below.
                                                bByteChar = CByte(ThatsNullNum("&O" & CStr(Chr(bTjPara(i + 1))) & CStr(Chr(bTjPara(i + 2))) & CStr(Chr(bTjPara(i + 3))), 0))
                                                i += 2
                                            End If
                                        End If
                                End Select
                                ' Skips the character after the backslash, so it is not stored a
                                ' second time.
                                i += 1  ' iteration
                            End If
                        End If
                    Else
                        Select Case bTjPara(i)
                            ' Outside literals, tabs, line feeds and carriage returns are dropped
                            ' but spaces are kept, which is why Tume text can carry surrounding
                            ' spaces.
                            Case &H9, &HA, &HD      'TAB, LF, CR
                                bSpace = True
                            Case &H20               'SPACE
                                bSpace = False
                        End Select
                    End If
                    If bSpace = False Then
                        iChar += 1
                        ReDim Preserve bByteStream(iChar - 1)
                        If bByteCharUse Then
                            bByteStream(iChar - 1) = bByteChar
                            bByteCharUse = False
                        Else
                            bByteStream(iChar - 1) = bTjPara(i)
                        End If
                    End If

            End Select
        Next
        ' Bytes left after the last string are stored in the current row of the final word.
        If iChar > 0 Then
            sTjWord(iBuffer, lTjWordCnt) = System.Text.Encoding.GetEncoding("Shift_JIS").GetString(bByteStream)
        End If
    End Sub

    ''' <summary>
    ''' Decodes a literal's bytes according to the font's cmap slot, filling moji with readable
    ''' text, code with Unicode hex and CID with CID hex. A byte group that does not resolve becomes
    ''' "?" in moji and adds nothing to code or CID.
    ''' </summary>
    Private Sub TjLineToTjWordConvert(ByRef byteWord() As Byte, ByRef sTjWordMoji As String, ByRef sTjWordCode As String, ByRef sTjWordCID As String, ByRef eCmapId As genmCmap)
        sTjWordMoji = ""                    'didcare unicode
        sTjWordCode = ""                    'code value
        sTjWordCID = ""                     'cid

        Dim i As Integer
        Dim iChar As Integer
        Dim iC2 As Integer
        Dim iC3 As Integer
        Dim cid As String
        Dim tmpCode As String

        Select Case eCmapId
            ' Shift_JIS-based and unknown encodings are decoded directly as Shift_JIS, and the
            ' code and CID rows stay empty.
            Case genmCmap.ecmp90ms_RKSJ_H, genmCmap.ecmp90msp_RKSJ_H, genmCmap.ecmp90ms_RKSJ_V, genmCmap.ecmp90msp_RKSJ_V, genmCmap.ecmpUnknown
                'sTjWordCode  = Shift_jis code and cid is Cmap value
                sTjWordMoji = System.Text.Encoding.GetEncoding("Shift_JIS").GetString(byteWord)
            ' Identity-H slots read two bytes per character as four hex digits, so bytes 00 41
            ' give "0041", which is looked up with CidToUnicode. An odd final byte yields "?".
            Case 25 To 49  'Identity_H 
                '
                'sTjWordCode and cid are same at 2Byte unicode
                '
                For i = 0 To byteWord.Length - 1
                    tmpCode = ""
                    ' The pair is consumed together; i skips the second byte.
                    If i + 1 <= byteWord.Length - 1 Then
                        cid = Hex(byteWord(i))
                        iChar = 2
                        tmpCode = KetaSoroe(cid, iChar)
                        cid = Hex(byteWord(i + 1))
                        iChar = 2
                        cid = tmpCode + KetaSoroe(cid, iChar)
                        tmpCode = cid
                        cid = gcCmap(eCmapId).CidToUnicode(tmpCode)
                        i = i + 1
                    Else
                        cid = ""
                    End If
                    If Len(cid) <> 0 Then
                        sTjWordCode = sTjWordCode + cid
                        sTjWordCID = sTjWordCID + tmpCode
                        iC2 = Len(cid)
                        iC3 = 1
                        Do While iC3 <= iC2
                            ' A result longer than four digits yields one character per group of
                            ' four, for example "00410042" gives two characters.
                            sTjWordMoji = sTjWordMoji & ChrW(CInt("&h" & Mid(cid, iC3, 4)))
                            iC3 = iC3 + 4
                        Loop
                    Else
                        sTjWordMoji = sTjWordMoji + "?"
                    End If
                Next
            ' UniJIS encodings first try a two-byte code with CodeToCid and fall back to the
            ' single byte when the answer is "0" or empty. Only a successful two-byte lookup
            ' consumes the second byte.
            Case genmCmap.ecmpUniJIS_UCS2_HW_H, genmCmap.ecmpUniJIS_UCS2_H, genmCmap.ecmpUniJIS_UCS2_HW_V, genmCmap.ecmpUniJIS_UCS2_V, genmCmap.ecmpUniJIS_UTF16_H, genmCmap.ecmpUniJIS_UTF16_V, genmCmap.ecmpUniJIS_UTF32_H,
                    genmCmap.ecmpUniJIS_UTF32_V, genmCmap.ecmpUniJIS_UTF8_H, genmCmap.ecmpUniJIS_UTF8_V, genmCmap.ecmpUniJISX0213_UTF32_H, genmCmap.ecmpUniJISX0213_UTF32_V, genmCmap.ecmpUniJISX02132004_UTF32_H, genmCmap.ecmpUniJISX02132004_UTF32_V
                ' genmCmap.UniJIS_UTF16_HのCmapファイル Adobe-Japan1-7について、調査
                ' jiは 4E00,  ㌀は 3300,  ①は 2460,  ウ゛は (U+30A6 U+3099)
                ' U+0080-33p は Cmapに存在しない
                'Referred CMap file
                '
                For i = 0 To byteWord.Length - 1
                    cid = ""
                    If i + 1 <= byteWord.Length - 1 Then
                        tmpCode = Hex(byteWord(i))  '1byte
                        iChar = 2
                        tmpCode = KetaSoroe(tmpCode, iChar)
                        '
                        cid = Hex(byteWord(i + 1))
                        iChar = 2
                        tmpCode = tmpCode + KetaSoroe(cid, iChar)
                        '
                        cid = gcCmap(eCmapId).CodeToCid(tmpCode)
                    End If
                    ' A two-byte miss re-reads the current byte alone, so i is not advanced.
                    If (cid = "0") Or (cid = "") Then
                        tmpCode = Hex(byteWord(i))  '1byte
                        iChar = 2
                        tmpCode = KetaSoroe(tmpCode, iChar)
                        cid = gcCmap(eCmapId).CodeToCid(tmpCode)
                    Else
                        i = i + 1
                    End If
                    '
                    If cid = "0" Then
                        tmpCode = ""
                        cid = ""
                    Else
                        ' The decimal CID is converted to hex and passed to KetaSoroe with 4
                        ' before the CidToUnicode lookup; for example CID 1200 becomes 4B0. A CID
                        ' of "0" after the fallback produces "?".
                        tmpCode = Hex(CInt(cid))
                        iChar = 4
                        cid = KetaSoroe(tmpCode, iChar)
                        tmpCode = gcCmap(eCmapId).CidToUnicode(cid)
                    End If

                    'cidはCodeをcmapテーブルで検索してcidを求める。
                    'unicode文字列を求める
                    If Len(tmpCode) <> 0 Then
                        sTjWordCode = sTjWordCode + tmpCode
                        sTjWordCID = sTjWordCID + cid
                        iC2 = Len(tmpCode)
                        iC3 = 1
                        Do While iC3 <= iC2
                            sTjWordMoji = sTjWordMoji & ChrW(CInt("&h" & Mid(tmpCode, iC3, 4)))
                            iC3 = iC3 + 4
                        Loop
                    Else
                        sTjWordMoji = sTjWordMoji + "?"                             'add ? when nothing word
                    End If
                Next

            ' Slots 50 to 86 look up two bytes directly with CidToUnicode and fall back to one
            ' byte. The CID row receives the looked-up code passed through KetaSoroe with 4.
            Case 50 To 86

                ' genmCmap.MS_P_gothic などのCmapファイル。
                '
                'Referred CMap file

                For i = 0 To byteWord.Length - 1
                    cid = ""
                    tmpCode = ""
                    If i + 1 <= byteWord.Length - 1 Then
                        tmpCode = Hex(byteWord(i))  '1byte
                        iChar = 2
                        tmpCode = KetaSoroe(tmpCode, iChar)
                        '
                        cid = Hex(byteWord(i + 1))
                        iChar = 2
                        cid = tmpCode + KetaSoroe(cid, iChar)
                        '
                        tmpCode = gcCmap(eCmapId).CidToUnicode(cid)
                    End If
                    ' The fallback also applies when the two-byte lookup returns "0".
                    If (tmpCode = "0") Or (tmpCode = "") Then
                        tmpCode = Hex(byteWord(i))  '1byte
                        iChar = 2
                        cid = KetaSoroe(tmpCode, iChar)
                        tmpCode = gcCmap(eCmapId).CidToUnicode(cid)
                    Else
                        i = i + 1
                    End If
                    '
                    If Len(tmpCode) = 0 Then
                        sTjWordMoji = sTjWordMoji + "?"                             'add ? when nothing word
                        Continue For
                    End If
                    sTjWordCode = sTjWordCode + tmpCode
                    iChar = 4
                    sTjWordCID = sTjWordCID & KetaSoroe(cid, iChar)
                    iC2 = Len(tmpCode)
                    iC3 = 1
                    Do While iC3 <= iC2
                        sTjWordMoji = sTjWordMoji & ChrW(CInt("&h" & Mid(tmpCode, iC3, 4)))
                        iC3 = iC3 + 4
                    Loop
                Next

            ' Single-byte standard encodings map each byte through the slot's table. A nonzero
            ' result also overwrites that byte in the caller's array, a zero result keeps the
            ' original byte, and GetUnicodeChar turns the hex value into the character.
            Case genmCmap.ecmpStandardEncoding, genmCmap.ecmpMacRomanEncoding,
             genmCmap.ecmpWinAnsiEncoding, genmCmap.ecmpPDFDocEncoding
                ' Ver4.4.0 charcode is bytecode 
                ' sCodeChar is one byte single char
                For i = 0 To byteWord.Length - 1
                    ' The byte is passed as unpadded hex to CidToUnicode, and the answer is read
                    ' back as a hex number.
                    iChar = CInt(ThatsNullNum("&H" & gcCmap(eCmapId).CidToUnicode(Hex(byteWord(i))), 0))
                    If iChar <> 0 Then
                        byteWord(i) = CByte(iChar)
                    Else
                        iChar = byteWord(i)
                    End If
                    sTjWordMoji = sTjWordMoji & GetUnicodeChar(Hex(iChar))
                Next
        End Select
    End Sub
    ''' <summary>
    ''' Tokenizes from lDefPosB up to the next operator. Operand tokens are collected until a token
    ''' that is neither numeric nor starts with (, /, &lt; or [ appears outside any bracket; that
    ''' token is the operator. sOpe gets the operator, sLine the operand text, byteStreamPara all
    ''' raw bytes including the operator, and lNextPosB the index just after the operator. Example:
    ''' "0 0 1 rg" followed by a line feed gives sOpe "rg", sLine "0 0 1", and lNextPosB at the line
    ''' feed.
    ''' </summary>
    Private Sub SetNextStreamLine(ByRef bStream() As Byte, ByRef lDefPosB As Integer, ByRef lNextPosB As Integer, ByRef sOpe As String, ByRef sLine As String, ByRef byteStreamPara() As Byte)
        Dim iParen(2) As Integer
        Dim i As Integer
        Dim iChar As Byte
        Dim iParaChars() As Byte
        Dim lParaCharCount As Integer

        Dim iLineChars() As Byte
        Dim lLineCharCount As Integer

        Dim iCheckCR As Integer                         ' nesting depth of operand delimiters
        Dim bNotName As Boolean
        Dim bInString As Boolean                        ' inside (string)
        '
        If lDefPosB < 0 Then lDefPosB = 0
        ' Depth, literal state and both buffers start empty on every call.
        iCheckCR = 0
        sOpe = ""                                    'new Operator hit check in sub program
        bInString = False

        lParaCharCount = 0
        ReDim iParaChars(lParaCharCount)

        lLineCharCount = 0
        ReDim iLineChars(lLineCharCount)

        ' lDefPosBから読む
        '   find first char pos
        For i = lDefPosB To bStream.Length - 1
            ' Leading NUL, tab, LF, CR and space bytes are skipped. i keeps its value and becomes
            ' the start of the main scan.
            iChar = bStream(i)
            Select Case iChar
                Case 0, 9, 10, 13, 32
                Case Else
                    Exit For
            End Select
        Next
        ' jump to non space pos

        ' 最初のoperand文字は
        '　　文字列か数値

        For i = i To bStream.Length - 1
            iChar = bStream(i)
            Select Case iChar
                ' Whitespace and the openers (, /, < and [ end a pending token. Inside brackets
                ' the byte is kept as part of the operand. At depth 0, a token starting with an
                ' opener or parsing as a number is an operand and is dropped; anything else ends
                ' the scan as the operator.
                Case 9, 10, 13, 32, 40, 47, 60, 91 'delimiters, ( / < [

                    If lParaCharCount > 0 Then

                        If iCheckCR > 0 Then
                            ' operandの中
                            lParaCharCount += 1
                            ReDim Preserve iParaChars(lParaCharCount - 1)
                            iParaChars(lParaCharCount - 1) = bStream(i)
                        Else
                            ' The first byte of the pending token tells operands such as names and
                            ' strings apart from bare words.
                            Select Case iParaChars(0)
                                Case Asc("("), Asc("/"), Asc("<"), Asc("[")
                                    ' New Operator Start
                                Case Else
                                    'Int、文字列などの、operand/operatorの間にスペースなしのstream文字列
                                    If Not IsNumeric(System.Text.Encoding.GetEncoding("Shift_JIS").GetString(iParaChars)) Then
                                        bNotName = True
                                        GoTo ExitF
                                    End If
                            End Select
                            'direct monly parameter clear
                            lParaCharCount = 0
                            ReDim iParaChars(0)
                        End If
                    End If
            End Select
            If bStream(i) <> 9 AndAlso bStream(i) <> 10 AndAlso bStream(i) <> 13 AndAlso bStream(i) <> 32 Then
                Select Case bStream(i)
                    Case 40, 60, 91             '( < [
                        ' An opening [ or < directly after a pending non-numeric token at depth 0
                        ' also ends that token as the operator, for input with no space before the
                        ' bracket.
                        If (bStream(i) = 91 Or bStream(i) = 60) And iCheckCR = 0 And iParaChars(0) > 0 AndAlso Not IsNumeric(System.Text.Encoding.GetEncoding("Shift_JIS").GetString(iParaChars)) Then
                            bNotName = True
                            GoTo ExitF
                        End If
                        'add paren
                        If Not bInString Then iCheckCR += 1
                        ' Depth rises once per opener outside a literal. Inside a literal only the
                        ' iParen counters track "(", and "[" and "<" are ignored.
                        If bStream(i) = Asc("(") Then bInString = True
                        Select Case bStream(i)
                            Case Asc("(")
                                iParen(0) += 1
                            Case Asc("[")
                                If Not bInString Then iParen(1) += 1
                            Case Asc("<")
                                If Not bInString Then iParen(2) += 1
                        End Select

                        'add char to iParaChars
                        lParaCharCount += 1
                        ReDim Preserve iParaChars(lParaCharCount - 1)
                        iParaChars(lParaCharCount - 1) = bStream(i)
                    ' A closer outside a literal lowers the depth by one. ")" lowers it once and
                    ' ends the literal. When the depth returns to 0, the finished operand is
                    ' dropped from the token buffer.
                    Case 41, 62, 93             ') > ]
                        'dec paren
                        If Not bInString Then iCheckCR -= 1
                        If bStream(i) = Asc(")") Then
                            iCheckCR -= 1
                            bInString = False
                        End If
                        If iCheckCR > 0 Then
                            lParaCharCount += 1
                            ReDim Preserve iParaChars(lParaCharCount - 1)
                            iParaChars(lParaCharCount - 1) = bStream(i)
                        Else
                            ' end parse operator and operand
                            lParaCharCount = 0
                            ReDim iParaChars(0)
                        End If
                        Select Case bStream(i)
                            Case Asc(")")
                                iParen(0) -= 1
                            Case Asc("]")
                                If Not bInString Then iParen(1) -= 1
                            Case Asc(">")
                                If Not bInString Then iParen(2) -= 1
                        End Select
                    ' A backslash keeps the pairs \(, \) and \\ together, so an escaped
                    ' parenthesis neither changes the depth nor ends the literal.
                    Case 92 'Asc("\")
                        lParaCharCount += 1
                        ReDim Preserve iParaChars(lParaCharCount - 1)
                        iParaChars(lParaCharCount - 1) = bStream(i)
                        If bStream.Length - 1 >= i + 1 Then
                            Select Case bStream(i + 1)
                                Case Asc("("), Asc(")"), &H5C
                                    lLineCharCount += 1
                                    ReDim Preserve iLineChars(lLineCharCount - 1)
                                    iLineChars(lLineCharCount - 1) = bStream(i)
                                    i = i + 1
                                    lParaCharCount += 1
                                    ReDim Preserve iParaChars(lParaCharCount - 1)
                                    iParaChars(lParaCharCount - 1) = bStream(i)
                            End Select
                        End If
                    Case Else
                        lParaCharCount += 1
                        ReDim Preserve iParaChars(lParaCharCount - 1)
                        iParaChars(lParaCharCount - 1) = bStream(i)

                End Select
            End If
            ' Every byte from the first non-space byte to the end of the operator is appended
            ' here, so operands and operator share one array.
            lLineCharCount += 1
            ReDim Preserve iLineChars(lLineCharCount - 1)
            iLineChars(lLineCharCount - 1) = bStream(i)
        Next
        ' At the end of the stream, a pending non-numeric token at depth 0 is still taken as the
        ' operator.
        If lParaCharCount > 0 AndAlso iCheckCR = 0 Then
            Select Case iParaChars(0)
                Case Asc("("), Asc("/"), Asc("<"), Asc("[")
                Case Else
                    If Not IsNumeric(System.Text.Encoding.GetEncoding("Shift_JIS").GetString(iParaChars)) Then bNotName = True
            End Select
        End If
ExitF:
        ' Without an operator all outputs are empty, and lNextPosB points past the scanned range
        ' so the caller stops.
        If bNotName = False Then
            sOpe = ""
            sLine = ""
            ReDim byteStreamPara(0)
            lNextPosB = i
        Else
            sOpe = System.Text.Encoding.GetEncoding("Shift_JIS").GetString(iParaChars)
            sLine = System.Text.Encoding.GetEncoding("Shift_JIS").GetString(iLineChars)
            ' The operand text is the line with the operator's length cut from the right and
            ' trailing spaces removed.
            sLine = CutRightStr(sLine, Len(sOpe))
            sLine = RTrim(sLine)
            ' The byte form keeps the operator, which TjLineToTjWord relies on to recognise "]TJ".
            byteStreamPara = iLineChars
            lNextPosB = i
        End If
        ' Unbalanced counts of (, [ and < against their closers are reported through ShowError,
        ' after the outputs have already been set.
        If iParen(0) + iParen(1) + iParen(2) <> 0 Then
            ShowError()
        End If
    End Sub
    ''' <summary>
    ''' Returns the operator from the last MoveNext, or an empty string once the page stream has
    ''' ended.
    ''' </summary>
    Friend ReadOnly Property OperatorName() As String
        Get
            OperatorName = msStreamOpe
        End Get
    End Property
    ''' <summary>
    ''' Returns a parameter by name: "Rotate", "MediaBox" (with lFlg choosing entry 0 to 3), or any
    ''' key registered in mcoParaId. For "Tfs" with lFlg 1, the size is scaled by the text matrix
    ''' times the CTM as |size*m01 + size*m11|, each product rounded to 4 places. Example: size 12
    ''' with an identity Tm gives 24 under a CTM scaled by 2, and 12 under the rotation 0 1 -1 0.
    ''' </summary>
    Default Friend ReadOnly Property _
     GetPara(ByVal sParaName As String, Optional ByVal lFlg As Int32 = Nothing) As Object
        Get
            '
            ' lFlg=0 現在のmetrixに、参照した位置のmatrix
            '　　　 graphic state座標系の位置
            ' lFlg=1 matrix
            '   　　 page座標系の位置
            Dim b As GEnumPara
            Dim vRet As Object
            Dim matUserCtm(2, 2) As Decimal
            Dim matTmp(2, 2) As Decimal

            '
            Select Case sParaName
                Case "Rotate"
                    vRet = mlParaRotate
                Case "MediaBox"
                    ' lFlg doubles as the MediaBox index; any value outside 0 to 3 is out of
                    ' range.
                    vRet = mcParaMediaBox(lFlg)
                Case Else
                    ' A name missing from mcoParaId makes the Collection lookup throw.
                    b = CInt(mcoParaId(sParaName))
                    vRet = mvPara(b)
            End Select
            '
            Select Case sParaName
                Case "Tfs"
                    If lFlg = 1 Then
                        ' Tm is multiplied first, then the CTM, giving the matrix in effect for
                        ' the current glyph.
                        MulMatrix(mmatTm, mmatCtm, matUserCtm)  '現在の位置での文字の大きさを計算
                        vRet = Math.Abs(Math.Round(vRet * matUserCtm(0, 1), 4) + Math.Round(vRet * matUserCtm(1, 1), 4))
                    End If
            End Select
            GetPara = vRet
        End Get
    End Property

    ''' <summary>
    ''' True only when the position is past the last byte and no operator was read, which is the
    ''' state MoveNext leaves at the end of the page stream.
    ''' </summary>
    Friend ReadOnly Property EndOfStream() As Boolean
        Get
            EndOfStream = (mbStream.Length - 1 < mlStreamPosB) AndAlso msStreamOpe = ""
        End Get
    End Property
    ''' <summary>
    ''' Example with MediaBox upper x 612 and upper y 792, point (100, 50): 90 gives (50, 512), 180
    ''' gives (512, 742), and 270 gives (742, 100). Any other value leaves the point unchanged.
    ''' </summary>
    Friend Sub CalcRotate(ByRef cX As Decimal, ByRef cY As Decimal)
        Dim cXw As Decimal
        Dim cYw As Decimal
        cXw = cX
        cYw = cY
        '
        Select Case mlParaRotate
            ' Both inputs are copied first, because each case reads the original x and y after
            ' assigning one of them.
            Case 90 : cX = cYw : cY = mcParaMediaBox(2) - cXw
            Case 180 : cX = mcParaMediaBox(2) - cXw : cY = mcParaMediaBox(3) - cYw
            Case 270 : cX = mcParaMediaBox(3) - cYw : cY = cXw
        End Select
    End Sub
    ''' <summary>
    ''' Flips Y against the page extent after rotation: for 90 and 270 the MediaBox upper x is used,
    ''' otherwise the upper y. Example: y 50 with upper y 792 gives 742.
    ''' </summary>
    Friend Function SitaYToUeY(ByRef cY As Decimal) As Decimal
        Select Case mlParaRotate
            Case 90, 270
                SitaYToUeY = mcParaMediaBox(2) - cY
            Case Else
                SitaYToUeY = mcParaMediaBox(3) - cY
        End Select
    End Function
    ''' <summary>
    ''' Installs the page content bytes. The array reference is stored rather than copied, and the
    ''' read position is not reset here; MoveFirst does that.
    ''' </summary>
    Friend Sub SetStream(ByRef bStream() As Byte)
        mbStream = bStream
    End Sub
    ''' <summary>
    ''' Registers the parameter keys with the slot numbers used by GEnumPara. It also sizes mvPara
    ''' to slots 0 to 13 and gives mbStream and mcParaLine initial sizes, so MoveNext and SetOpeL
    ''' can index them before any stream is set.
    ''' </summary>
    Private Sub InitializeClass()
        mcoParaId = New Collection
        ' for pdf content stream paras.
        mcoParaId.Add(1, "Tf")              'set font
        mcoParaId.Add(2, "Tfs")             'set font size
        mcoParaId.Add(3, "Tl")              'set line space
        mcoParaId.Add(4, "Tw")              'set word(only single M) space
        mcoParaId.Add(5, "Th")              'set char space
        mcoParaId.Add(6, "Tc")              'set Sentence space
        mcoParaId.Add(7, "Trise")           'set Sentence pos(option)
        mcoParaId.Add(8, "Tj")              'text letter code string
        mcoParaId.Add(9, "TjCnt")           'text letter code string count on Tj
        '
        mcoParaId.Add(10, "S")              'draw stroking line
        mcoParaId.Add(11, "F")              'draw color fill vector
        mcoParaId.Add(12, "l")              'draw line

        ' Slot 13 exists so that the state stack columns 0 to 13 line up with mvPara.
        ReDim mvPara(13)
        ReDim mbStream(0)
        ' 101 points per row before the first growth.
        ReDim mcParaLine(1, 100)            'v4.5.2
    End Sub
    Friend Sub New()
        InitializeClass()
    End Sub
    ''' <summary>
    ''' Drops the references to the stream, the parameters and the key map.
    ''' </summary>
    Private Sub FinalizeClass()
        mbStream = Nothing
        mvPara = Nothing
        mcoParaId = Nothing
    End Sub

    ''' <summary>
    ''' Sets a 3x3 matrix to identity, the state BT, MoveFirst and the stacks start from.
    ''' </summary>
    Private Sub ClearMatrix(ByRef matA(,) As Decimal)
        On Error Resume Next
        'v4.4.1
        matA(0, 0) = 1
        matA(0, 1) = 0
        matA(0, 2) = 0
        matA(1, 0) = 0
        matA(1, 1) = 1
        matA(1, 2) = 0
        matA(2, 0) = 0
        matA(2, 1) = 0
        matA(2, 2) = 1
    End Sub

    ''' <summary>
    ''' Puts every saved CTM slot back to identity, so a Q with nothing pushed restores identity.
    ''' </summary>
    Private Sub ClearMatrixCtmQ()
        Dim i As Int32
        '
        On Error Resume Next
        '
        For i = 0 To Me.mmatCtmQ.GetUpperBound(0)
            mmatCtmQ(i, 0, 0) = 1
            mmatCtmQ(i, 0, 1) = 0
            mmatCtmQ(i, 0, 2) = 0
            mmatCtmQ(i, 1, 0) = 0
            mmatCtmQ(i, 1, 1) = 1
            mmatCtmQ(i, 1, 2) = 0
            mmatCtmQ(i, 2, 0) = 0
            mmatCtmQ(i, 2, 1) = 0
            mmatCtmQ(i, 2, 2) = 1
        Next
    End Sub

    ''' <summary>
    ''' Pushes a CTM: slots 0 to 19 shift to 1 to 20, losing the old slot 20, and the source is
    ''' copied into slot 0.
    ''' </summary>
    Private Sub CopyMatrixCtmQ(ByRef matSource(,) As Decimal)
        Dim j As Int32
        Dim i As Int32
        Dim k As Int32
        '
        On Error Resume Next
        '
        For i = Me.mmatCtmQ.GetUpperBound(0) - 1 To 0 Step -1
            For j = 0 To Me.mmatCtmQ.GetUpperBound(1)
                For k = 0 To Me.mmatCtmQ.GetUpperBound(2)
                    ' Copying from the bottom up keeps each slot from being overwritten before it
                    ' has moved.
                    mmatCtmQ(i + 1, j, k) = mmatCtmQ(i, j, k)
                Next
            Next
        Next
        '
        For j = 0 To Me.mmatCtmQ.GetUpperBound(1)
            For k = 0 To Me.mmatCtmQ.GetUpperBound(2)
                mmatCtmQ(0, j, k) = matSource(j, k)
            Next
        Next
        '
    End Sub

    ''' <summary>
    ''' Pops a CTM: slot 0 is copied into the target, the remaining slots shift up, and slot 20 is
    ''' reset to identity. Once the saved levels are used up, further Q operators restore identity.
    ''' </summary>
    Private Sub RestoreMatrixCtmQ(ByRef matTarget(,) As Decimal)
        Dim i As Int32
        Dim j As Int32
        Dim k As Int32
        '
        On Error Resume Next
        '
        For j = 0 To Me.mmatCtmQ.GetUpperBound(1)
            For k = 0 To Me.mmatCtmQ.GetUpperBound(2)
                matTarget(j, k) = mmatCtmQ(0, j, k)
            Next
        Next
        '
        For i = 0 To Me.mmatCtmQ.GetUpperBound(0) - 1
            For j = 0 To Me.mmatCtmQ.GetUpperBound(1)
                For k = 0 To Me.mmatCtmQ.GetUpperBound(2)
                    mmatCtmQ(i, j, k) = mmatCtmQ(i + 1, j, k)
                Next
            Next
        Next
        '
        i = Me.mmatCtmQ.GetUpperBound(0)
        ' The freed bottom slot becomes identity.
        mmatCtmQ(i, 0, 0) = 1
        mmatCtmQ(i, 0, 1) = 0
        mmatCtmQ(i, 0, 2) = 0
        mmatCtmQ(i, 1, 0) = 0
        mmatCtmQ(i, 1, 1) = 1
        mmatCtmQ(i, 1, 2) = 0
        mmatCtmQ(i, 2, 0) = 0
        mmatCtmQ(i, 2, 1) = 0
        mmatCtmQ(i, 2, 2) = 1
    End Sub

    ''' <summary>
    ''' Pushes mvPara onto mvGrapicStateStack with the same shift-down scheme. Slot values are
    ''' copied as they are, so the Tj table in slot 8 is the same array object as in mvPara.
    ''' </summary>
    Private Sub CopyGraphicStateQ()
        Dim i As Integer
        Dim j As Integer
        '
        On Error Resume Next
        ' Move next record and clear current record
        For i = UBound(mvGrapicStateStack, 1) - 1 To 0 Step -1
            For j = 0 To UBound(mvGrapicStateStack, 2)
                ' Rows move from the bottom up, so the row at index 20 is discarded.
                mvGrapicStateStack(i + 1, j) = mvGrapicStateStack(i, j)
            Next
        Next
        ' current state to 0
        For j = 0 To UBound(mvGrapicStateStack, 2)
            mvGrapicStateStack(0, j) = mvPara(j)
        Next

    End Sub
    ''' <summary>
    ''' Pops a state: all 14 slots are restored from row 0, glTfIndex is set again from the restored
    ''' font name, the rows shift up, and the last row is filled with MoveFirst's defaults.
    ''' </summary>
    Private Sub RestoreGraphicStateQ()
        Dim i As Integer
        Dim j As Integer
        '
        On Error Resume Next
        ' 0 to current state
        For j = 0 To UBound(mvGrapicStateStack, 2)
            mvPara(j) = mvGrapicStateStack(0, j)
        Next
        ' glTfIndex is global and a Tf inside the q/Q pair may have changed it. Resetting it here
        ' makes text after Q decode with the restored font.
        Dim s As String = ThatsNull(mvPara(GEnumPara.epTf))
        glTfIndex = TfNameToTfIndex(s, -1)

        ' move from next to current
        For i = 0 To UBound(mvGrapicStateStack, 1) - 1
            For j = 0 To UBound(mvGrapicStateStack, 2)
                mvGrapicStateStack(i, j) = mvGrapicStateStack(i + 1, j)
            Next
        Next
        ' initialize at last
        i = UBound(mvGrapicStateStack, 1)
        ' The bottom row gets the MoveFirst defaults. Slots 0, 8 and 13 of that row are left as
        ' they were.
        mvGrapicStateStack(i, 1) = ""           'Tf
        mvGrapicStateStack(i, 2) = 0D           'Tfs
        mvGrapicStateStack(i, 3) = 0D           'Tl
        mvGrapicStateStack(i, 4) = 0D           'Tw
        mvGrapicStateStack(i, 5) = 100          'Th
        mvGrapicStateStack(i, 6) = 0D           'Tc
        mvGrapicStateStack(i, 7) = 0            'Trise

        mvGrapicStateStack(i, 9) = 0            'TjCnt
        mvGrapicStateStack(i, 10) = ""
        mvGrapicStateStack(i, 11) = ""
        mvGrapicStateStack(i, 12) = ""
    End Sub
End Class
