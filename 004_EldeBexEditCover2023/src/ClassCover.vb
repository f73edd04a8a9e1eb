''' <summary>
''' Keeps the data behind a printable cover page and two header grids, and hands it to callers
''' through indexed properties. Cover items in mtCoverItem are created by LoadTitle from the
''' CoverItem table. LoadData then fills them, either from the work database at gsLpWorkFilePath or
''' from a saved file's SaveData table, and the constructor runs these two in that order. Item
''' lookups go through GetCoverIndex, which folds each lower-row kind onto its base item, so Title
''' and Value read the same storage for both rows. The grids msML4HeadTop and msML4Head are
''' column-by-row arrays, read and written through ValueHead, ValueHeadMatrix and ValueHeadRows, and
''' reshaped by the copy, cut, paste, insert and delete routines that share the msHeadLineData
''' buffer. Most members run under On Error Resume Next, so a failing statement is skipped and the
''' member returns its default value instead of raising.
''' </summary>
Friend Class ClassCover
    ''' <summary>
    ''' 表紙項目構造体
    ''' </summary>
    Private Structure TypeCoverItem
        ''' <summary>前付印字ＩＤ</summary>
        Dim ID As Integer
        ''' <summary>項目名</summary>
        Dim BaseTitle As String
        ''' <summary>項目名（題）</summary>
        <VBFixedArray(5)> Dim Title() As String
        ''' <summary>項目名（題）</summary>
        <VBFixedArray(5)> Dim TitleT() As String
        ''' <summary>データ</summary>
        <VBFixedArray(3)> Dim Data() As String
        ''' ----------------------------------------------------------------------
        ''' <summary>
        ''' 構造体初期化
        ''' </summary>
        ''' ----------------------------------------------------------------------
        Friend Sub Initialize()
            ' VBFixedArray only records a size and does not allocate under .NET, so Title, TitleT
            ' and Data stay Nothing until this runs; each item the class adds to mtCoverItem goes
            ' through Initialize before its slots are written. Title and TitleT get six slots (0
            ' to 5), one per cover type, and Data gets four (0 to 3), one per header type.
            ReDim Title(5)  'Optionのため
            ReDim TitleT(5) 'Optionのため
            ReDim Data(3)   'Optionのため
        End Sub
    End Structure

    ''' <summary>
    ''' 前付構造体
    ''' </summary>
    Private Structure TypeCover
        Dim ID As Integer
        Dim Value As String
    End Structure

    ''' <summary>見出し種類 */</summary>
    Private meCoverSyoruiType As genumCoverSyoruiType
    ''' <summary>見出し種類 */</summary>
    Private meHeadSyoruiType(1) As genumHeadSyoruiType
    ''' <summary>名称種類数 */</summary>
    Private mnTypeCount As Integer

    ''' <summary>表紙印刷容量</summary>
    Private mbNormal As Integer = -1
    ''' <summary>表紙印刷容量(1行の長さ)</summary>
    Private mnPtn3 As Integer
    ''' <summary>表紙印刷容量(行数)</summary>
    Private mnPtn2 As Integer
    ''' <summary>表紙項目</summary>
    Private mtCoverItem() As TypeCoverItem
    ''' <summary>書類名データ</summary>
    Private msDocName(5) As String
    ''' <summary>敬称リスト</summary>
    Private msKeisyo(3) As String
    Private mbNyoro As Boolean
    Private mtCini() As TypeCover
    Private mtTini() As TypeCover
    ''' <summary>編集用データ</summary>
    Private mtData() As TypeCover
    ''' <summary>ヘッダーデータ(上段)</summary>
    Private msML4HeadTop(,) As Object
    ''' <summary>ヘッダーデータ(下段)</summary>
    Private msML4Head(,) As Object
    ''' <summary>期間の月数</summary>
    Private mnDateIndex As Integer

    ''' <summary>税込でデータを計算させるか否か</summary>
    Private mbCalcInTax As Boolean

    ''' <summary>積算合計金額</summary>
    Private mcPrice(1) As Decimal
    ''' <summary>機械経費合計金額</summary>
    Private mcPriceNoTax(1) As Decimal
    ''' <summary>消費税金額</summary>
    Private mcTaxPrice(1) As Decimal
    ''' <summary>選択セル範囲のセル値</summary>
    Private msHeadLineData(,) As String

    ''' <summary>上段ヘッダー移動状況</summary>
    Private mMoveWay(33) As Integer

    ''' -----------------------------------------------------------------------
    ''' <summary>
    ''' 書類名リストを取得
    ''' </summary>
    ''' <param name="a"></param>
    ''' ----------------------------------------------------------------------
    Friend Sub GetCoverSyoruiList(ByRef a As String())
        ' Copies the six document names that LoadTitle reads from the CoverItem row with CoverID
        ' 0; before LoadTitle has run, each entry is Nothing.
        On Error Resume Next

        ' Because a is ByRef, the caller's array is replaced by a new one sized to msDocName
        ' (upper bound 5), so whatever it held before is discarded.
        ReDim a(UBound(msDocName))
        For i = 0 To 5
            a(i) = msDocName(i)
        Next i
        ' Any error raised during the copy was skipped statement by statement; clearing it here
        ' keeps Err from reaching the caller's own checks.
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The cover type selects which Title or TitleT slot Value reads when no type is passed, and
    ''' which entries of the global price and tax word arrays SetPriceText uses.
    ''' </summary>
    Friend Property CoverSyorui() As genumCoverSyoruiType
        Get
            On Error Resume Next

            CoverSyorui = meCoverSyoruiType
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As genumCoverSyoruiType)
            On Error Resume Next

            meCoverSyoruiType = Value
            ' Re-renders the price, tax and total texts at once, because their surrounding words
            ' come from arrays indexed by this type; without the call, items 3, 4 and 25 would
            ' keep the words of the previous type.
            Call SetPriceText()
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
    ''' <summary>
    ''' Default property over the two-entry header type array; index 0 is the header type Value
    ''' falls back to. An index outside 0 to 1 reads as the enum's zero value and writes nothing,
    ''' because the failing statement is skipped.
    ''' </summary>
    Default Friend Property HeadSyorui(ByVal nIndex As Integer) As genumHeadSyoruiType
        Get
            On Error Resume Next

            HeadSyorui = meHeadSyoruiType(nIndex)
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As genumHeadSyoruiType)
            On Error Resume Next

            meHeadSyoruiType(nIndex) = Value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    ''' <summary>
    ''' Thirty-four movement slots (0 to 33) for the top header; the getter returns 0 for an index
    ''' outside that range because the failing read is skipped.
    ''' </summary>
    Friend Property MoveWay(nIndex As Integer) As Integer
        Get
            On Error Resume Next

            MoveWay = mMoveWay(nIndex)
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(Value As Integer)
            On Error Resume Next

            ' Writes outside the array bounds are dropped without resizing, so the slot count
            ' stays fixed at 34.
            If LBound(mMoveWay) <= nIndex And UBound(mMoveWay) >= nIndex Then mMoveWay(nIndex) = Value  '添え字の範囲内ならば設定位置変更
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' 表紙印刷容量(2行の長さ)
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Friend Property Ptn2() As Integer
        Get
            On Error Resume Next

            Ptn2 = mnPtn2
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As Integer)
            On Error Resume Next

            mnPtn2 = Value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' 表紙印刷容量(1行の長さ)
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Friend Property Ptn3() As Integer
        Get
            On Error Resume Next

            ' mnPtn3 chooses the title set: Value reads Title when it is 1 and TitleT for any
            ' other value; the constructor starts it at 1.
            Ptn3 = mnPtn3
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As Integer)
            On Error Resume Next

            mnPtn3 = Value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' 表紙印刷容量
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Friend Property Normal() As Boolean
        Get
            On Error Resume Next

            ' mbNormal is kept as an Integer, and any nonzero value reads as True, so the initial
            ' -1 makes Normal True until it is changed.
            Normal = (mbNormal <> 0)
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As Boolean)
            On Error Resume Next

            ' In Visual Basic CInt(True) is -1 and CInt(False) is 0, so stored values stay in the
            ' same -1/0 convention as the field's initial value.
            mbNormal = CInt(Value)
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' 項目名タイトル
    ''' </summary>
    ''' <param name="nKind"></param>
    ''' <param name="nFlg"></param>
    ''' ----------------------------------------------------------------------
    Friend ReadOnly Property Title(ByVal nKind As Integer, ByVal nFlg As Integer) As String
        Get
            On Error Resume Next

            Dim nIndex As Integer
            Dim sTitle As String

            ' GetCoverIndex returns 0 when nothing matches, and slot 0 is only a placeholder, so a
            ' positive index means a real item; for an unknown kind the property is never assigned
            ' and returns Nothing.
            nIndex = GetCoverIndex(nKind)
            If nIndex > 0 Then
                sTitle = mtCoverItem(nIndex).BaseTitle
                ' These nine kinds are the lower-row variants that Value and GetCoverIndex fold
                ' onto kinds 1, 3, 4, 5, 19, 81, 83, 86 and 88, so they share the base item's
                ' BaseTitle and differ only by this suffix. Example: kind 27 with nFlg 1 gives
                ' item 3's BaseTitle followed by (下段)【題】.
                Select Case nKind
                    Case 23, 27, 28, 29, 30, 82, 84, 87, 89
                        sTitle = sTitle & "(下段)"
                End Select
                ' nFlg selects what the label describes: 1 the title only, 0 the value only, 4
                ' title plus value, matching the three cases Value handles; any other flag gives
                ' an empty label rather than Nothing.
                Select Case nFlg
                    Case 1 ' 題
                        sTitle = sTitle & "【題】"
                    Case 0 ' 値
                        sTitle = sTitle & "【値】"
                    Case 4 ' 題＋値
                        sTitle = sTitle & "【題＋値】"
                    Case Else
                        sTitle = ""
                End Select
                Title = sTitle
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Get
    End Property
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' 項目値
    ''' </summary>
    ''' <param name="nKind"></param>
    ''' <param name="nFlg"></param>
    ''' <param name="nS_Data5"></param>
    ''' <param name="nNoneUse"></param>
    ''' <param name="eCoverSyoruiType"></param>
    ''' <param name="eHeadSyoruiType"></param>
    ''' ----------------------------------------------------------------------
    Friend Property Value(ByVal nKind As Integer _
                            , ByVal nFlg As Integer _
                            , ByVal nS_Data5 As Integer _
                            , ByVal nNoneUse As Integer _
                            , Optional ByVal eCoverSyoruiType As genumCoverSyoruiType = genumCoverSyoruiType.eNothing _
                            , Optional ByVal eHeadSyoruiType As genumHeadSyoruiType = genumHeadSyoruiType.eNothing _
                            ) As String
        Get
            On Error Resume Next

            Dim sTitle As String
            Dim sValue As String

            ' When the cover type argument is negative, the current cover type stands in. A
            ' negative header type falls back first to HeadSyorui(0) and then, if that is also
            ' negative, to eHyojyun.
            If eCoverSyoruiType < 0 Then eCoverSyoruiType = meCoverSyoruiType
            If eHeadSyoruiType < 0 Then eHeadSyoruiType = meHeadSyoruiType(0)
            If eHeadSyoruiType < 0 Then eHeadSyoruiType = genumHeadSyoruiType.eHyojyun

            ' Lower-row kinds are rewritten to their base kind and forced to the eJikou cover and
            ' header types, so a lower-row cell always shows the base item's eJikou title and
            ' data, whatever the arguments. Example: kind 29 reads item 5 with Title(eJikou) and
            ' Data(eJikou). GetCoverIndex folds the same nine pairs, so the two lists have to
            ' change together.
            Select Case nKind
                Case 23
                    nKind = 1
                    eCoverSyoruiType = genumCoverSyoruiType.eJikou
                    eHeadSyoruiType = genumHeadSyoruiType.eJikou
                Case 27
                    nKind = 3
                    eCoverSyoruiType = genumCoverSyoruiType.eJikou
                    eHeadSyoruiType = genumHeadSyoruiType.eJikou
                Case 28
                    nKind = 4
                    eCoverSyoruiType = genumCoverSyoruiType.eJikou
                    eHeadSyoruiType = genumHeadSyoruiType.eJikou
                Case 29
                    nKind = 5
                    eCoverSyoruiType = genumCoverSyoruiType.eJikou
                    eHeadSyoruiType = genumHeadSyoruiType.eJikou
                Case 30
                    nKind = 19
                    eCoverSyoruiType = genumCoverSyoruiType.eJikou
                    eHeadSyoruiType = genumHeadSyoruiType.eJikou
                Case 82
                    nKind = 81
                    eCoverSyoruiType = genumCoverSyoruiType.eJikou
                    eHeadSyoruiType = genumHeadSyoruiType.eJikou
                Case 84
                    nKind = 83
                    eCoverSyoruiType = genumCoverSyoruiType.eJikou
                    eHeadSyoruiType = genumHeadSyoruiType.eJikou
                Case 87
                    nKind = 86
                    eCoverSyoruiType = genumCoverSyoruiType.eJikou
                    eHeadSyoruiType = genumHeadSyoruiType.eJikou
                Case 89
                    nKind = 88
                    eCoverSyoruiType = genumCoverSyoruiType.eJikou
                    eHeadSyoruiType = genumHeadSyoruiType.eJikou
            End Select

            ' A Ptn3 of 1 selects the Title set and any other value the TitleT set; both are
            ' indexed by cover type, which must lie in 0 to 5. An out-of-range type makes the read
            ' fail and be skipped, leaving sTitle as Nothing.
            If mnPtn3 = 1 Then
                sTitle = mtCoverItem(GetCoverIndex(nKind)).Title(eCoverSyoruiType)
            Else
                sTitle = mtCoverItem(GetCoverIndex(nKind)).TitleT(eCoverSyoruiType)
            End If
            ' Data is indexed by header type, so only types 0 to 3 reach a stored value; the
            ' rewrite above makes these lookups land on the base item for lower-row kinds.
            sValue = mtCoverItem(GetCoverIndex(nKind)).Data(eHeadSyoruiType)
            ' Any flag other than 1, 0 or 4 leaves the result unassigned, so the property returns
            ' Nothing.
            Select Case nFlg
                Case 1 ' 題
                    ' nS_Data5 controls blank values. With 1, the title appears only when the
                    ' value has text other than CR LF pairs; with 2, the title is always
                    ' suppressed; any other setting shows it unconditionally. Example: a value of
                    ' two CR LF pairs with setting 1 returns Nothing.
                    Select Case nS_Data5
                        Case 1
                            If Len(Replace(sValue, vbCrLf, "")) > 0 Then Value = sTitle
                        Case 2
                        Case Else
                            Value = sTitle
                    End Select
                Case 0 ' 値
                    Value = sValue
                Case 4 ' 題＋値
                    ' For item 3 the combined form shows item 25's data instead, which the loaders
                    ' and SetPriceText build as item 3 followed by item 4; the title stays item
                    ' 3's.
                    If nKind = 3 Then sValue = mtCoverItem(GetCoverIndex(25)).Data(eHeadSyoruiType)
                    ' The full-width space goes in only when there is a title, so an empty title
                    ' does not leave a leading space before the value.
                    If Len(sTitle) > 0 Then sTitle = sTitle & "　"
                    ' Same blank-value rule as the title-only case, testing only the value part.
                    ' Example: title T and value V with setting 0 give T, a full-width space, then
                    ' V.
                    Select Case nS_Data5
                        Case 1
                            If Len(Replace(sValue, vbCrLf, "")) > 0 Then Value = sTitle & sValue
                        Case 2
                        Case Else
                            Value = sTitle & sValue
                    End Select
            End Select
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next

            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' ヘッダー値
    ''' </summary>
    ''' <param name="nHeadType"></param>
    ''' <param name="nKind"></param>
    ''' <param name="lRow"></param>
    ''' <param name="lSyoruiIndex"></param>
    ''' ----------------------------------------------------------------------
    Friend Property ValueHead(ByVal nHeadType As Integer _
                                , ByVal nKind As Integer _
                                , ByVal lRow As Integer _
                                , ByVal lSyoruiIndex As Integer _
                                ) As String
        Get
            On Error Resume Next

            Dim sValue As String

            ' Reads go through GetValueHead, which maps the coded kind to a grid column and
            ' formats numbers, so the text can differ from what ValueHeadMatrix returns for the
            ' same cell.
            sValue = GetValueHead(nHeadType, nKind, lRow, lSyoruiIndex)
            ValueHead = sValue
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next

            ' Writes go through SetHead, which grows the grid to reach lRow if needed and
            ' normalizes numeric input before storing it.
            SetHead(nHeadType, nKind, lRow, lSyoruiIndex, Value)
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' ヘッダー値（マトリクス）
    ''' </summary>
    ''' <param name="nHeadType"></param>
    ''' <param name="lCol"></param>
    ''' <param name="lRow"></param>
    ''' ----------------------------------------------------------------------
    Friend Property ValueHeadMatrix(ByVal nHeadType As Integer _
                                    , ByVal lCol As genumLpWorkHead _
                                    , ByVal lRow As Integer _
                                    ) As String
        Get
            On Error Resume Next

            ' Raw cell access with no kind decoding or formatting: lCol indexes the first
            ' dimension and lRow the second. Header type 1 is the top grid and 2 the lower grid;
            ' any other type returns Nothing and writes nothing.
            If nHeadType = 1 Then
                ValueHeadMatrix = mdlProc.ThatsNull(msML4HeadTop(lCol, lRow))
            ElseIf nHeadType = 2 Then
                ValueHeadMatrix = mdlProc.ThatsNull(msML4Head(lCol, lRow))
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next

            If nHeadType = 1 Then
                msML4HeadTop(lCol, lRow) = Value
            ElseIf nHeadType = 2 Then
                msML4Head(lCol, lRow) = Value
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' ヘッダー行数
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Friend Property ValueHeadRows(ByVal nHeadType As Integer) As Integer
        Get
            On Error Resume Next

            ' The row count is the upper bound of the second dimension plus one; if the grid was
            ' never allocated, UBound fails and the getter returns 0.
            If nHeadType = 1 Then
                ValueHeadRows = UBound(msML4HeadTop, 2) + 1
            ElseIf nHeadType = 2 Then
                ValueHeadRows = UBound(msML4Head, 2) + 1
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As Integer)
            On Error Resume Next

            ' Types 1 and 2 resize the row dimension of the existing grid, keeping its column
            ' count and the contents of surviving rows. Types 3 and 4 rebuild the top or lower
            ' grid from scratch with 64 columns (0 to 63), discarding everything. Rows are the
            ' second index because ReDim Preserve can only change the last dimension. Example:
            ' setting 5 with type 4 leaves msML4Head sized (63, 4), five empty rows. The row
            ' routines below loop over columns 0 to 63, matching the grids built by types 3 and 4.
            Select Case nHeadType
                Case 1
                    ReDim Preserve msML4HeadTop(UBound(msML4HeadTop, 1), Value - 1)
                Case 2
                    ReDim Preserve msML4Head(UBound(msML4Head, 1), Value - 1)
                Case 3
                    ReDim msML4HeadTop(63, Value - 1)
                Case 4
                    ReDim msML4Head(63, Value - 1)
            End Select
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' 構造体初期化
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Friend Sub New()
        On Error Resume Next

        ' Starting state: Ptn2 at 2, the Title set (Ptn3 1), Normal True, eMitumori as cover type,
        ' eHyojyun for header index 0 and eNothing for index 1.
        mnPtn2 = 2
        mnPtn3 = 1
        mbNormal = -1
        meCoverSyoruiType = genumCoverSyoruiType.eMitumori
        meHeadSyoruiType(0) = genumHeadSyoruiType.eHyojyun
        meHeadSyoruiType(1) = genumHeadSyoruiType.eNothing

        ' Slot 0 is created first as the placeholder that GetCoverIndex returns when no item
        ' matches, so writes for unknown kinds land there instead of failing on an empty array.
        ReDim mtCoverItem(0)
        mtCoverItem(0).Initialize()

        ' LoadTitle must run before LoadData: it creates one item per print ID, and LoadData can
        ' only write into items it finds through GetCoverIndex. The empty path makes LoadData read
        ' the work database.
        LoadTitle()
        LoadData("")

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    
    ''' -----------------------------------------------------------------------
    ''' <summary>
    ''' プロパティヘッダー値取り出し
    ''' </summary>
    ''' <param name="nHeadType"></param>
    ''' <param name="nKind"></param>
    ''' <param name="lRow"></param>
    ''' <param name="lSyoruiIndex"></param>
    ''' ----------------------------------------------------------------------
    Private Function GetValueHead(ByVal nHeadType As Integer _
                                , ByVal nKind As Integer _
                                , ByVal lRow As Integer _
                                , ByVal lSyoruiIndex As Integer _
                                ) As String
        On Error Resume Next

        '項目のインデックスをメモリ上位2桁と下位2桁に分割
        Dim lKind As Integer
        Dim lSmallKind As Integer
        Dim iFieldType As genumLpWorkHead
        Dim sData As String
        Dim sRet As String

        sData = ""

        ' A row beyond the grid returns an empty string at once. Header types other than 1 and 2
        ' skip this check and still end with an empty result, because no grid cell is ever read
        ' into sData for them.
        If nHeadType = 1 Then
            If lRow > UBound(msML4HeadTop, 2) Then
                GetValueHead = ""
                Exit Function
            End If
        Else
            If nHeadType = 2 Then
                If lRow > UBound(msML4Head, 2) Then
                    GetValueHead = ""
                    Exit Function
                End If
            End If
        End If


        ' nKind packs a category into its hundreds and above and a sub-kind into its last two
        ' digits. Example: 80001 gives lKind 800 and lSmallKind 1, and 50000 gives lKind 500 and
        ' lSmallKind 0. Only lKind values 100 to 1200 in steps of 100 map to a column, so
        ' meaningful codes run from 10000 to 120099.
        lKind = Int(nKind / 100)
        lSmallKind = nKind - (lKind * 100)

        'LpWorkの何列をひくかを求める
        iFieldType = -1
        sRet = ""

        ' Categories 100 to 700 each map to one fixed column. Categories 800 to 1200 map to one of
        ' four columns chosen by lSyoruiIndex 0 to 3; any other index leaves iFieldType at -1 and
        ' the result empty. For the same index, category 1100 takes the odd-numbered outline
        ' columns and 1200 the even-numbered ones.
        Select Case lKind
            Case 100
                iFieldType = genumLpWorkHead.eHeadLevel0
            Case 200
                iFieldType = genumLpWorkHead.eHeadLevel1
            Case 300
                iFieldType = genumLpWorkHead.eHeadLevel2
            Case 400
                iFieldType = genumLpWorkHead.eHeadLevel3
            Case 500
                iFieldType = genumLpWorkHead.eHeadName
            Case 600
                iFieldType = genumLpWorkHead.eHeadStand
            Case 700
                iFieldType = genumLpWorkHead.eHeadUnit
            Case 800    '数量
                Select Case lSyoruiIndex
                    Case 0
                        iFieldType = genumLpWorkHead.eHeadQuantity1
                    Case 1
                        iFieldType = genumLpWorkHead.eHeadQuantity2
                    Case 2
                        iFieldType = genumLpWorkHead.eHeadQuantity3
                    Case 3
                        iFieldType = genumLpWorkHead.eHeadQuantity4
                End Select
            Case 900
                Select Case lSyoruiIndex
                    Case 0
                        iFieldType = genumLpWorkHead.eHeadPrice1
                    Case 1
                        iFieldType = genumLpWorkHead.eHeadPrice2
                    Case 2
                        iFieldType = genumLpWorkHead.eHeadPrice3
                    Case 3
                        iFieldType = genumLpWorkHead.eHeadPrice4
                End Select
            Case 1000
                Select Case lSyoruiIndex
                    Case 0
                        iFieldType = genumLpWorkHead.eHeadTotal1
                    Case 1
                        iFieldType = genumLpWorkHead.eHeadTotal2
                    Case 2
                        iFieldType = genumLpWorkHead.eHeadTotal3
                    Case 3
                        iFieldType = genumLpWorkHead.eHeadTotal4
                End Select
            Case 1100
                Select Case lSyoruiIndex
                    Case 0
                        iFieldType = genumLpWorkHead.eHeadOutLine1
                    Case 1
                        iFieldType = genumLpWorkHead.eHeadOutLine3
                    Case 2
                        iFieldType = genumLpWorkHead.eHeadOutLine5
                    Case 3
                        iFieldType = genumLpWorkHead.eHeadOutLine7
                End Select
            Case 1200
                Select Case lSyoruiIndex
                    Case 0
                        iFieldType = genumLpWorkHead.eHeadOutLine2
                    Case 1
                        iFieldType = genumLpWorkHead.eHeadOutLine4
                    Case 2
                        iFieldType = genumLpWorkHead.eHeadOutLine6
                    Case 3
                        iFieldType = genumLpWorkHead.eHeadOutLine8
                End Select
        End Select

        ' Column and row are both checked against the grid bounds before reading, so a column
        ' beyond the grid width gives an empty string rather than a skipped statement.
        If iFieldType > -1 Then
            If nHeadType = 1 Then
                If iFieldType > UBound(msML4HeadTop, 1) Or lRow > UBound(msML4HeadTop, 2) Then
                    sData = ""
                Else
                    sData = mdlProc.ThatsNull(msML4HeadTop(iFieldType, lRow))
                End If
            Else
                If nHeadType = 2 Then
                    If iFieldType > UBound(msML4Head, 1) Or lRow > UBound(msML4Head, 2) Then
                        sData = ""
                    Else
                        sData = mdlProc.ThatsNull(msML4Head(iFieldType, lRow))
                    End If
                End If
            End If

            ' For categories 200 to 500 the cell is hidden when the column whose enum value is one
            ' lower holds text on the same row. This depends on the genumLpWorkHead ordering, so
            ' reordering those members changes which cell is tested.
            Select Case lKind
                Case 200, 300, 400, 500
                    If nHeadType = 1 Then
                        If Len(mdlProc.ThatsNull(msML4HeadTop(iFieldType - 1, lRow))) Then sData = ""
                    Else
                        If Len(mdlProc.ThatsNull(msML4Head(iFieldType - 1, lRow))) Then sData = ""
                    End If
                Case 800
                    ' Quantity sub-kinds split one stored number into display parts: 0 and 5 give
                    ' the whole number with up to four decimals, 1 and 6 the integer part only, 2
                    ' and 7 the digits after the point only. Other sub-kinds return the stored
                    ' text unchanged. Example: for stored 1234.5, sub-kind 1 passes 1234 to
                    ' FormatNumericComma and sub-kind 2 returns 5; for stored 1234, sub-kind 2
                    ' returns empty.
                    If IsNumeric(sData) Then
                        Select Case lSmallKind
                            Case 0, 5
                                If InStr(sData, ".") > 0 Then
                                    sData = mdlProc.FormatNumericDecimal(sData, "#,##0.####")
                                Else
                                    sData = mdlProc.FormatNumericComma(sData)
                                End If
                            Case 1, 6
                                If InStr(sData, ".") > 0 Then
                                    sData = mdlProc.FormatNumericComma(Left(sData, InStr(sData, ".") - 1))
                                Else
                                    sData = mdlProc.FormatNumericComma(sData)
                                End If
                            Case 2, 7
                                If IsNumeric(sData) Then
                                    If InStr(sData, ".") > 0 Then
                                        sData = Mid(sData, InStr(sData, ".") + 1)
                                    Else
                                        sData = ""
                                    End If
                                Else
                                    sData = ""
                                End If
                        End Select
                    Else
                        ' Non-numeric text is shown unchanged for the whole and integer sub-kinds
                        ' but blanked for the decimal ones, so text never shows in a decimal-part
                        ' cell.
                        Select Case lSmallKind
                            Case 0, 1, 5, 6
                            Case 2, 7 '小数タイプ
                                sData = ""
                        End Select
                    End If
                ' Unit prices and totals are reformatted only when numeric: a value with a point
                ' keeps up to four decimals, one without goes through comma formatting, and text
                ' passes through unchanged.
                Case 900, 1000
                    If IsNumeric(sData) Then
                        If InStr(sData, ".") > 0 Then
                            sData = mdlProc.FormatNumericDecimal(sData, "#,##0.####")
                        Else
                            sData = mdlProc.FormatNumericComma(sData)
                        End If
                    End If
            End Select
            sRet = sData
        End If
        GetValueHead = sRet
        If Err.Number <> 0 Then Err.Clear()
    End Function
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' プロパティヘッダー値設定
    ''' </summary>
    ''' <param name="nHeadType"></param>
    ''' <param name="nKind"></param>
    ''' <param name="lRow"></param>
    ''' <param name="lSyoruiIndex"></param>
    ''' <param name="sValue"></param>
    ''' ----------------------------------------------------------------------
    Private Sub SetHead(ByVal nHeadType As Integer _
                            , ByVal nKind As Integer _
                            , ByVal lRow As Integer _
                            , ByVal lSyoruiIndex As Integer _
                            , ByVal sValue As String _
                            )
        On Error Resume Next

        Dim lKind As Integer
        Dim lSmallKind As Integer
        Dim iFieldType As genumLpWorkHead
        Dim sData As String

        sData = ""

        ' Unlike the read side, a row beyond the grid enlarges it so the write has a place to
        ' land; the new rows are empty and the column count is kept.
        If nHeadType = 1 Then
            If lRow > UBound(msML4HeadTop, 2) Then
                ReDim Preserve msML4HeadTop(UBound(msML4HeadTop, 1), lRow)
            End If
        Else
            If nHeadType = 2 Then
                If lRow > UBound(msML4Head, 2) Then
                    ReDim Preserve msML4Head(UBound(msML4Head, 1), lRow)
                End If
            End If
        End If

        'データの取り込み
        lKind = Int(nKind / 100)
        ' Same packing as GetValueHead: hundreds and above pick the column and the last two digits
        ' the sub-kind. The column table below mirrors GetValueHead's, so the two must change
        ' together.
        lSmallKind = nKind - (lKind * 100)
        iFieldType = -1

        Select Case lKind
            Case 100
                iFieldType = genumLpWorkHead.eHeadLevel0
            Case 200
                iFieldType = genumLpWorkHead.eHeadLevel1
            Case 300
                iFieldType = genumLpWorkHead.eHeadLevel2
            Case 400
                iFieldType = genumLpWorkHead.eHeadLevel3
            Case 500
                iFieldType = genumLpWorkHead.eHeadName
            Case 600
                iFieldType = genumLpWorkHead.eHeadStand
            Case 700
                iFieldType = genumLpWorkHead.eHeadUnit
            Case 800    '数量
                Select Case lSyoruiIndex
                    Case 0
                        iFieldType = genumLpWorkHead.eHeadQuantity1
                    Case 1
                        iFieldType = genumLpWorkHead.eHeadQuantity2
                    Case 2
                        iFieldType = genumLpWorkHead.eHeadQuantity3
                    Case 3
                        iFieldType = genumLpWorkHead.eHeadQuantity4
                End Select
            Case 900
                Select Case lSyoruiIndex
                    Case 0
                        iFieldType = genumLpWorkHead.eHeadPrice1
                    Case 1
                        iFieldType = genumLpWorkHead.eHeadPrice2
                    Case 2
                        iFieldType = genumLpWorkHead.eHeadPrice3
                    Case 3
                        iFieldType = genumLpWorkHead.eHeadPrice4
                End Select
            Case 1000
                Select Case lSyoruiIndex
                    Case 0
                        iFieldType = genumLpWorkHead.eHeadTotal1
                    Case 1
                        iFieldType = genumLpWorkHead.eHeadTotal2
                    Case 2
                        iFieldType = genumLpWorkHead.eHeadTotal3
                    Case 3
                        iFieldType = genumLpWorkHead.eHeadTotal4
                End Select
            Case 1100
                Select Case lSyoruiIndex
                    Case 0
                        iFieldType = genumLpWorkHead.eHeadOutLine1
                    Case 1
                        iFieldType = genumLpWorkHead.eHeadOutLine3
                    Case 2
                        iFieldType = genumLpWorkHead.eHeadOutLine5
                    Case 3
                        iFieldType = genumLpWorkHead.eHeadOutLine7
                End Select
            Case 1200
                Select Case lSyoruiIndex
                    Case 0
                        iFieldType = genumLpWorkHead.eHeadOutLine2
                    Case 1
                        iFieldType = genumLpWorkHead.eHeadOutLine4
                    Case 2
                        iFieldType = genumLpWorkHead.eHeadOutLine6
                    Case 3
                        iFieldType = genumLpWorkHead.eHeadOutLine8
                End Select
        End Select

        If iFieldType > -1 Then
            Select Case lKind
                Case 800
                    ' Quantity input is normalized only when it looks numeric after trimming;
                    ' other text is stored as typed.
                    If IsNumeric(Trim(sValue)) Then
                        ' The current cell value is fetched first because a decimal-part entry has
                        ' to be merged with the integer part already stored.
                        If nHeadType = 1 Then
                            If iFieldType > UBound(msML4HeadTop, 1) Or lRow > UBound(msML4HeadTop, 2) Then
                                sData = ""
                            Else
                                sData = mdlProc.ThatsNull(msML4HeadTop(iFieldType, lRow))
                            End If
                        Else
                            If nHeadType = 2 Then
                                If iFieldType > UBound(msML4Head, 1) Or lRow > UBound(msML4Head, 2) Then
                                    sData = ""
                                Else
                                    sData = mdlProc.ThatsNull(msML4Head(iFieldType, lRow))
                                End If
                            End If
                        End If
                        ' Whole and integer sub-kinds store the entry after mdlProc.TenChaun,
                        ' replacing the whole cell. Decimal sub-kinds treat input without a point
                        ' as digits after the point and join them to the stored integer part.
                        ' Example: stored 12.5 and input 75 give 12.75 through the 0.0### format;
                        ' with an empty cell the same input gives 0.75. Input that already
                        ' contains a point is stored as typed.
                        Select Case lSmallKind
                            Case 0, 5
                                sValue = mdlProc.TenChaun(sValue)
                            Case 1, 6
                                sValue = mdlProc.TenChaun(sValue)
                            Case 2, 7
                                If InStr(sValue, ".") = 0 Then
                                    If Len(sData) > 0 Then
                                        If InStr(sData, ".") > 0 Then
                                            sValue = mdlProc.FormatNumericDecimal(Left(sData, InStr(sData, ".") - 1) & "." & sValue, "0.0###")
                                        Else
                                            sValue = mdlProc.FormatNumericDecimal(sData & "." & sValue, "0.0###")
                                        End If
                                    Else
                                        sValue = mdlProc.FormatNumericDecimal("0." & sValue, "0.0###")
                                    End If
                                End If
                        End Select
                    End If
                ' Prices and totals are stored already formatted: with up to four decimals when a
                ' point is present, through comma formatting otherwise.
                Case 900, 1000
                    If IsNumeric(Trim(sValue)) Then
                        If InStr(sValue, ".") > 0 Then
                            sValue = mdlProc.FormatNumericDecimal(sValue, "#,##0.####")
                        Else
                            sValue = mdlProc.FormatNumericComma(sValue)
                        End If
                    End If
            End Select
            ' Only header types 1 and 2 store anything. The resize above has made room for lRow,
            ' but a column beyond the first dimension makes this write fail and be skipped.
            If nHeadType = 1 Then
                msML4HeadTop(iFieldType, lRow) = sValue
            Else
                If nHeadType = 2 Then
                    msML4Head(iFieldType, lRow) = sValue
                End If
            End If
        End If
        
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' 行の移動機能
    ''' - 選択セル範囲のデータを配列にコピーする機能
    ''' </summary>
    ''' <param name="nHeadType"></param>
    ''' <param name="lRow"></param>
    ''' <param name="lRows"></param>
    ''' ----------------------------------------------------------------------
    Friend Sub EditCopyData(ByVal nHeadType As Integer, ByVal lRow As Integer, ByVal lRows As Integer)
        On Error Resume Next

        Dim rdr As Integer
        Dim col As Integer

        ' The buffer msHeadLineData is rebuilt on each copy with 64 columns and lRows rows, so an
        ' earlier copy is lost. Cells are read from columns 0 to 63 of the source grid starting at
        ' lRow.
        If nHeadType = 1 Then
            ReDim msHeadLineData(63, lRows - 1)
            For rdr = lRow To lRow + lRows
                For col = 0 To 63
                    msHeadLineData(col, rdr - lRow) = mdlProc.ThatsNull(msML4HeadTop(col, rdr))
                Next col
            Next rdr
        Else
            If nHeadType = 2 Then
                ReDim msHeadLineData(63, lRows - 1)
                ' Rows lRow to lRow + lRows - 1 land in buffer rows 0 to lRows - 1; a source row
                ' past the end of the grid fails to read and its buffer cells stay empty.
                For rdr = lRow To lRow + lRows - 1
                    For col = 0 To 63
                        msHeadLineData(col, rdr - lRow) = mdlProc.ThatsNull(msML4Head(col, rdr))
                    Next col
                Next rdr
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' 行の移動機能
    ''' - 選択セル範囲のデータを配列にコピーする機能とセルを消去する機能,それ以降の行を上に移動する
    ''' </summary>
    ''' <param name="nHeadType"></param>
    ''' <param name="lRow"></param>
    ''' <param name="lRows"></param>
    ''' ----------------------------------------------------------------------
    Friend Sub EditCutData(ByVal nHeadType As Integer, ByVal lRow As Integer, ByVal lRows As Integer)
        ' The copy has to come before the delete, because EditDeleteLine shifts later rows up into
        ' the range and the buffer would otherwise capture the wrong rows.
        On Error Resume Next

        'コピー
        Call EditCopyData(nHeadType, lRow, lRows)

        '行を詰める
        Call EditDeleteLine(nHeadType, lRow, lRows)

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' 行の移動機能
    ''' - コピーされた値を新しい行に挿入する
    ''' </summary>
    ''' <param name="nHeadType"></param>
    ''' <param name="lRow"></param>
    ''' ----------------------------------------------------------------------
    Friend Sub EditPasteData(ByVal nHeadType As Integer, ByVal lRow As Integer)
        ' Pastes whatever the last copy or cut left in msHeadLineData; the buffer is not cleared
        ' afterwards, so the same rows can be pasted again.
        On Error Resume Next

        Dim lRows As Integer
        Dim rdr As Integer
        Dim col As Integer

        'ペースト先の行の取得
        lRows = UBound(msHeadLineData, 2) + 1

        '行を挿入する
        Call EditInsertLine(nHeadType, lRow, lRows)

        ' EditInsertLine has just opened lRows blank rows at lRow, so the buffer rows fill new
        ' space without overwriting existing data. Any header type other than 1 pastes into the
        ' lower grid. Example: a three-row buffer pasted at row 2 fills rows 2 to 4, and the old
        ' rows from 2 onward move to 5 onward.
        If nHeadType = 1 Then
            For rdr = 0 To lRows - 1
                For col = 0 To 63
                    msML4HeadTop(col, lRow + rdr) = mdlProc.ThatsNull(msHeadLineData(col, rdr))
                Next col
            Next rdr
        Else
            For rdr = 0 To lRows - 1
                For col = 0 To 63
                    msML4Head(col, lRow + rdr) = mdlProc.ThatsNull(msHeadLineData(col, rdr))
                Next col
            Next rdr
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' 行の移動機能
    ''' - 指定行に挿入行を追加する
    ''' </summary>
    ''' <param name="nHeadType"></param>
    ''' <param name="lRow"></param>
    ''' <param name="lRows"></param>
    Friend Sub EditInsertLine(ByVal nHeadType As Integer, ByVal lRow As Integer, ByVal lRows As Integer)
        On Error Resume Next

        Dim rdr As Integer
        Dim col As Integer

        ' Header type 1 works on the top grid; every other type, not only 2, works on the lower
        ' grid.
        If nHeadType = 1 Then
            '領域をブランクに広げる
            If lRow > UBound(msML4HeadTop, 2) Then
                ' Inserting past the end only extends the grid so the new block ends at lRow +
                ' lRows - 1; rows between the old end and lRow are created empty and nothing is
                ' shifted.
                ReDim Preserve msML4HeadTop(UBound(msML4HeadTop, 1), lRow + lRows - 1)
            Else
                ' Otherwise the grid grows by exactly lRows rows at the bottom to make room for
                ' the shift.
                ReDim Preserve msML4HeadTop(UBound(msML4HeadTop, 1), UBound(msML4HeadTop, 2) + lRows)
            End If
            'データを移動する
            For rdr = UBound(msML4HeadTop, 2) To lRow + lRows Step -1
                For col = 0 To 63
                    ' The shift runs from the bottom up so each source row is copied before it is
                    ' overwritten. Example: with rows 0 to 4 and 2 rows inserted at row 1, the
                    ' grid grows to 0 to 6, rows 6 down to 3 take rows 4 down to 1, then rows 1
                    ' and 2 are cleared.
                    msML4HeadTop(col, rdr) = mdlProc.ThatsNull(msML4HeadTop(col, rdr - lRows))
                Next col
            Next rdr
            'クリアする
            For rdr = lRow To lRow + lRows - 1
                For col = 0 To 63
                    ' The opened rows are set to empty strings instead of keeping the copies that
                    ' were moved down.
                    msML4HeadTop(col, rdr) = ""
                Next col
            Next rdr
        Else
            '領域をブランクに広げる
            If lRow > UBound(msML4Head, 2) Then
                ReDim Preserve msML4Head(UBound(msML4Head, 1), lRow + lRows - 1)
            Else
                ReDim Preserve msML4Head(UBound(msML4Head, 1), UBound(msML4Head, 2) + lRows)
            End If
            'データを移動する
            For rdr = UBound(msML4Head, 2) To lRow + lRows Step -1
                For col = 0 To 63
                    msML4Head(col, rdr) = mdlProc.ThatsNull(msML4Head(col, rdr - lRows))
                Next col
            Next rdr
            'クリアする
            For rdr = lRow To lRow + lRows - 1
                For col = 0 To 63
                    msML4Head(col, rdr) = ""
                Next col
            Next rdr
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' 行の移動機能
    ''' - 指定行に挿入行を削除する
    ''' </summary>
    ''' <param name="nHeadType"></param>
    ''' <param name="lRow"></param>
    ''' <param name="lRows"></param>
    Friend Sub EditDeleteLine(ByVal nHeadType As Integer, ByVal lRow As Integer, ByVal lRows As Integer)
        On Error Resume Next

        Dim rdr As Integer
        Dim col As Integer

        If nHeadType = 1 Then
            ' Deleting from a row past the end does nothing.
            If lRow > UBound(msML4HeadTop, 2) Then
                Exit Sub
            Else
                ' The count is clipped so the deletion never runs past the last row. Example: with
                ' rows 0 to 5, deleting 3 rows from row 4 becomes deleting 2 (rows 4 and 5).
                If lRow + lRows > UBound(msML4HeadTop, 2) + 1 Then lRows = UBound(msML4HeadTop, 2) - lRow + 1
            End If
            'データを移動する
            For rdr = lRow + lRows To UBound(msML4HeadTop, 2)
                For col = 0 To 63
                    ' Rows after the deleted block move up by lRows in top-down order, which works
                    ' because each destination lies above its source.
                    msML4HeadTop(col, rdr - lRows) = mdlProc.ThatsNull(msML4HeadTop(col, rdr))
                Next col
            Next rdr
            ' The grid then shrinks by lRows, dropping the stale copies left at the bottom.
            ReDim Preserve msML4HeadTop(UBound(msML4HeadTop, 1), UBound(msML4HeadTop, 2) - lRows)
        Else
            If lRow > UBound(msML4Head, 2) Then
                Exit Sub
            Else
                If lRow + lRows > UBound(msML4Head, 2) + 1 Then lRows = UBound(msML4Head, 2) - lRow + 1
            End If
            'データを移動する
            For rdr = lRow + lRows To UBound(msML4Head, 2)
                For col = 0 To 63
                    msML4Head(col, rdr - lRows) = mdlProc.ThatsNull(msML4Head(col, rdr))
                Next col
            Next rdr
            ' If every row of the lower grid is removed, it is rebuilt as one empty row with the
            ' same column count instead of shrinking below one row.
            If UBound(msML4Head, 2) - lRows >= 0 Then
                ReDim Preserve msML4Head(UBound(msML4Head, 1), UBound(msML4Head, 2) - lRows)
            Else
                ReDim msML4Head(UBound(msML4Head, 1), 0)
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Trims trailing empty rows from one grid. It scans from the last row up to row 1, stops at
    ''' the first row with any non-empty cell, and shrinks the grid to end there. Row 0 is always
    ''' kept, so a grid with nothing past row 0 ends with a single row. Example: rows 0 to 9 with
    ''' text last in row 3 become rows 0 to 3.
    ''' </summary>
    Private Sub CheckHeadData(ByVal nHeadType As Integer)
        On Error Resume Next

        Dim rdr As Integer
        Dim col As Integer
        Dim rct As Integer

        rct = 0
        Select Case nHeadType
            Case 1
                For rdr = UBound(msML4HeadTop, 2) To 1 Step -1
                    For col = 0 To UBound(msML4HeadTop, 1)
                        ' Len of an Object cell that is Nothing is 0, so cells that were never
                        ' written count as empty.
                        If Len(msML4HeadTop(col, rdr)) Then
                            rct = rdr
                            Exit For
                        End If
                    Next col
                    If rct > 0 Then Exit For
                Next rdr
                ReDim Preserve msML4HeadTop(UBound(msML4HeadTop, 1), rct)
            Case 2
                For rdr = UBound(msML4Head, 2) To 1 Step -1
                    For col = 0 To UBound(msML4Head, 1)
                        If Len(msML4Head(col, rdr)) Then
                            rct = rdr
                            Exit For
                        End If
                    Next col
                    If rct > 0 Then Exit For
                Next rdr
                ReDim Preserve msML4Head(UBound(msML4Head, 1), rct)
        End Select
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' LPデータ取り込み
    ''' </summary>
    ''' <param name="sFilePathName">"":lpwork</param>
    ''' ----------------------------------------------------------------------
    Friend Sub LoadData(ByVal sFilePathName As String)
        On Error Resume Next

        ' An empty path selects the work database at gsLpWorkFilePath; any other path is opened as
        ' a saved file and read from its SaveData table.
        If Len(sFilePathName) = 0 Then
            Call LoadDataLpWork()
        Else
            Call LoadDataMituFile(sFilePathName)
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' LPデータ取り込み
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Private Sub LoadDataLpWork()
        On Error Resume Next

        Dim DB As New ClassHandleDatabase(gclsHandleTempFile)
        Dim rdr As Integer
        Dim col As Integer
        Dim lIndex As Integer
        Dim lIndex2 As Integer
        Dim lIndex3 As Integer
        Dim sVal As String
        Dim lKeisyo As Integer

        'LpWorkの読み込み
        If System.IO.File.Exists(gsLpWorkFilePath) Then
            ' When the work file exists, its _Cover rows are mapped onto cover items; when it does
            ' not, only the date item gets a blank template, in the Else branch at the end.
            DB.ConnectionPath = gsLpWorkFilePath
            DB.ConnectionOpen("")
            ' Rows are read in ID order, which the date item depends on: ID 2 starts item 14's
            ' text and IDs 3, 4 and 5 append to it, so the start must be written first.
            Using dt As DataTable = DB.DataTable("SELECT * FROM _Cover WHERE 1 ORDER BY [ID];")
                For rdr = 0 To dt.Rows.Count - 1
                    Select Case dt.Rows(rdr).Item("ID")
                        ' ID 2 seeds both item 14 (with a trailing space when the value is
                        ' present) and item 24 (the bare value).
                        Case 2
                            lIndex = GetCoverIndex(14)
                            If Len(mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))) = 0 Then
                                mtCoverItem(lIndex).Data(0) = ""
                            Else
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData")) & " "
                            End If
                            lIndex = GetCoverIndex(24)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 3
                            lIndex = GetCoverIndex(14)
                            If Len(mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))) = 0 Then
                                ' A missing part still adds spaces before its unit, so the date
                                ' keeps its layout. Example: ID 2 empty, 3 = 5, 4 empty and 5 = 1
                                ' give 5年, four spaces, 月, a space, then 1日.
                                mtCoverItem(lIndex).Data(0) = mtCoverItem(lIndex).Data(0) & "   年 "
                            Else
                                mtCoverItem(lIndex).Data(0) = mtCoverItem(lIndex).Data(0) & mdlProc.ThatsNull(dt.Rows(rdr).Item("iData")) & "年 "
                            End If
                        Case 4
                            lIndex = GetCoverIndex(14)
                            If Len(mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))) = 0 Then
                                mtCoverItem(lIndex).Data(0) = mtCoverItem(lIndex).Data(0) & "   月 "
                            Else
                                mtCoverItem(lIndex).Data(0) = mtCoverItem(lIndex).Data(0) & mdlProc.ThatsNull(dt.Rows(rdr).Item("iData")) & "月 "
                            End If
                        Case 5
                            lIndex = GetCoverIndex(14)
                            If Len(mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))) = 0 Then
                                mtCoverItem(lIndex).Data(0) = mtCoverItem(lIndex).Data(0) & "   日"
                            Else
                                mtCoverItem(lIndex).Data(0) = mtCoverItem(lIndex).Data(0) & mdlProc.ThatsNull(dt.Rows(rdr).Item("iData")) & "日"
                            End If
                        Case 6
                            lIndex = GetCoverIndex(15)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        ' IDs 39 to 42 fill the four slots of item 2, which later gets the
                        ' honorific appended.
                        Case 39
                            lIndex = GetCoverIndex(2)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 40
                            lIndex = GetCoverIndex(2)
                            mtCoverItem(lIndex).Data(1) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 41
                            lIndex = GetCoverIndex(2)
                            mtCoverItem(lIndex).Data(2) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 42
                            lIndex = GetCoverIndex(2)
                            mtCoverItem(lIndex).Data(3) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        ' ID 8 carries no text; its iList value picks the honorific from msKeisyo,
                        ' whose entries are 0 to 3.
                        Case 8
                            lKeisyo = mdlProc.ThatsNullInt(dt.Rows(rdr).Item("iList"))
                        ' Odd IDs 9 to 15 fill item 3's slots 0 to 3 and even IDs 10 to 16 fill
                        ' item 4's; in the same way, odd IDs 17 to 23 go to item 5 and even IDs 18
                        ' to 24 to item 19.
                        Case 9
                            lIndex = GetCoverIndex(3)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 10
                            lIndex = GetCoverIndex(4)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 11
                            lIndex = GetCoverIndex(3)
                            mtCoverItem(lIndex).Data(1) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 12
                            lIndex = GetCoverIndex(4)
                            mtCoverItem(lIndex).Data(1) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 13
                            lIndex = GetCoverIndex(3)
                            mtCoverItem(lIndex).Data(2) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 14
                            lIndex = GetCoverIndex(4)
                            mtCoverItem(lIndex).Data(2) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 15
                            lIndex = GetCoverIndex(3)
                            mtCoverItem(lIndex).Data(3) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 16
                            lIndex = GetCoverIndex(4)
                            mtCoverItem(lIndex).Data(3) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 17
                            lIndex = GetCoverIndex(5)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 19
                            lIndex = GetCoverIndex(5)
                            mtCoverItem(lIndex).Data(1) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 21
                            lIndex = GetCoverIndex(5)
                            mtCoverItem(lIndex).Data(2) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 23
                            lIndex = GetCoverIndex(5)
                            mtCoverItem(lIndex).Data(3) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 18
                            lIndex = GetCoverIndex(19)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 20
                            lIndex = GetCoverIndex(19)
                            mtCoverItem(lIndex).Data(1) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 22
                            lIndex = GetCoverIndex(19)
                            mtCoverItem(lIndex).Data(2) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 24
                            lIndex = GetCoverIndex(19)
                            mtCoverItem(lIndex).Data(3) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 25
                            lIndex = GetCoverIndex(6)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 26
                            lIndex = GetCoverIndex(7)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 27
                            lIndex = GetCoverIndex(17)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 28
                            lIndex = GetCoverIndex(18)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 29
                            lIndex = GetCoverIndex(10)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 30
                            lIndex = GetCoverIndex(11)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 31
                            lIndex = GetCoverIndex(20)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 32
                            lIndex = GetCoverIndex(13)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        Case 33
                            lIndex = GetCoverIndex(16)
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                        ' The catch-alls come last: any other ID below 100 is ignored, IDs 100 to
                        ' 899 go to the item whose print ID equals the row ID, and 900 and above
                        ' are ignored. Example: ID 150 writes slot 0 of item 150, or of the
                        ' placeholder slot 0 if LoadTitle created no such item.
                        Case Is < 100
                        Case Is < 900
                            lIndex = GetCoverIndex(mdlProc.ThatsNullInt(dt.Rows(rdr).Item("ID")))
                            mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("iData"))
                    End Select
                Next rdr
            End Using
            '敬称を追加する
            lIndex = GetCoverIndex(2)
            ' Trailing CR LF pairs are stripped from each addressee slot before the honorific is
            ' added. The loop walks backwards, stepping over an LF and cutting at the CR before
            ' it, and stops at the first other character. Example: ABC followed by two CR LF pairs
            ' becomes ABC, then ABC, a space and the honorific.
            For col = 0 To 3
                sVal = mtCoverItem(lIndex).Data(col)
                For lIndex2 = Len(sVal) To 1 Step -1
                    If Mid(sVal, lIndex2, 1) = vbLf Then
                        Continue For
                    End If
                    If Mid(sVal, lIndex2, 2) = vbCrLf Then
                        sVal = Left(sVal, lIndex2 - 1)
                    Else
                        Exit For
                    End If
                Next lIndex2
                mtCoverItem(lIndex).Data(col) = sVal & " " & msKeisyo(lKeisyo)
            Next col

            lIndex = GetCoverIndex(17)
            lIndex2 = GetCoverIndex(18)
            lIndex3 = GetCoverIndex(8)
            ' Item 8 joins items 17 and 18 with ～ when both have text, otherwise takes whichever
            ' one has text; when both are empty, item 8 keeps its previous value.
            If Len(mtCoverItem(lIndex).Data(0)) > 0 And Len(mtCoverItem(lIndex2).Data(0)) > 0 Then
                mtCoverItem(lIndex3).Data(0) = mtCoverItem(lIndex).Data(0) & "～" & mtCoverItem(lIndex2).Data(0)
            Else
                If Len(mtCoverItem(lIndex).Data(0)) > 0 Then
                    mtCoverItem(lIndex3).Data(0) = mtCoverItem(lIndex).Data(0)
                Else
                    If Len(mtCoverItem(lIndex2).Data(0)) > 0 Then
                        mtCoverItem(lIndex3).Data(0) = mtCoverItem(lIndex2).Data(0)
                    End If
                End If
            End If

            lIndex = GetCoverIndex(25)
            lIndex2 = GetCoverIndex(3)
            lIndex3 = GetCoverIndex(4)
            ' Item 25 becomes item 3 and item 4 joined by a space in all four slots; SetPriceText
            ' later rebuilds slots 0 and 1 from the cached amounts.
            For col = 0 To 3
                mtCoverItem(lIndex).Data(col) = mtCoverItem(lIndex2).Data(col) & " " & mtCoverItem(lIndex3).Data(col)
            Next col

            ' The five amount items are blanked first so nothing from an earlier load remains if
            ' the key below turns out negative.
            For col = 0 To 3
                mtCoverItem(GetCoverIndex(81)).Data(col) = ""
                mtCoverItem(GetCoverIndex(83)).Data(col) = ""
                mtCoverItem(GetCoverIndex(85)).Data(col) = ""
                mtCoverItem(GetCoverIndex(86)).Data(col) = ""
                mtCoverItem(GetCoverIndex(88)).Data(col) = ""
            Next col
            Dim lBig As Integer
            ' The _Public row with ID 100 supplies the Big key used to select _LpExp rows; the
            ' amount items are filled only when that key is zero or more.
            lBig = DB.ExecuteScalarInteger("SELECT Result FROM _Public WHERE [ID]=100;")
            If lBig >= 0 Then
                lIndex = GetCoverIndex(81)
                Dim sSetting As String
                sSetting = GetLocalSettingStr("表紙", "法定福利費表示", False)
                ' Display settings are prefix;suffix pairs. Appending a semicolon before splitting
                ' guarantees at least two parts, so strPrint(1) exists even when the setting has
                ' no semicolon. Example: the default \ ; - splits into a backslash and space, a
                ' space and hyphen, and an empty third part.
                If sSetting = "" Then sSetting = "\ ; -"
                Dim strPrint() As String
                strPrint = (sSetting & ";").Split(";")
                Dim sBuf As String = ""
                Using dt As DataTable = DB.DataTable("SELECT * FROM _LpExp WHERE Big=" & lBig.ToString & " AND Mdl=44 AND Sml=0 AND Kind>-1 ORDER BY Kind;")
                    For rdr = 0 To dt.Rows.Count - 1
                        ' Kind is used directly as the slot number, so these rows must carry kinds
                        ' 0 to 3; an empty LclStr4 stores an empty slot rather than a bare prefix
                        ' and suffix.
                        col = mdlProc.ThatsNullInt(dt.Rows(rdr).Item("Kind"))
                        sBuf = mdlProc.ThatsNull(dt.Rows(rdr).Item("LclStr4")).Trim()
                        If sBuf.Length > 0 Then
                            sBuf = strPrint(0) & mdlProc.TenChaun(sBuf) & strPrint(1)
                        End If
                        mtCoverItem(lIndex).Data(col) = sBuf
                    Next rdr
                End Using
                ' When the _LpExp rows leave slot 0 empty, the _LpHead row with Recode 3011
                ' supplies the values instead: Total1 to Total4 go to slots 0 to 3, and a zero
                ' total leaves its slot untouched.
                If mtCoverItem(lIndex).Data(0) = "" Then
                    Using dt As DataTable = DB.DataTable("SELECT * FROM _LpHead WHERE [HeadNo]=-1 AND LEFT([Code],1)='5' AND [Recode]='3011';")
                        If dt.Rows.Count > 0 Then
                            For col = 1 To 4
                                If mdlProc.ThatsNullNum(dt.Rows(0)("Total" & col.ToString)) <> 0 Then
                                    mtCoverItem(lIndex).Data(col - 1) = strPrint(0) & mdlProc.TenChaun(mdlProc.ThatsNullNum(dt.Rows(0)("Total" & col.ToString))) & strPrint(1)
                                End If
                            Next col
                        End If
                    End Using
                End If

                lIndex = GetCoverIndex(83)  '税抜金額
                sSetting = GetLocalSettingStr("表紙", "税抜金額表示", False)
                If sSetting = "" Then sSetting = "\ ; -"
                strPrint = (sSetting & ";").Split(";")
                ' Each kind's tax-excluded amount is stored formatted, and the raw amounts for
                ' kinds 0 and 1 are kept in mcPriceNoTax for SetPriceText.
                Using dt As DataTable = DB.DataTable("SELECT * FROM _LpExp WHERE Big=" & lBig.ToString & " AND Mdl=50 AND Sml=0 AND Kind>-1 ORDER BY Kind;")
                    For rdr = 0 To dt.Rows.Count - 1
                        col = mdlProc.ThatsNullInt(dt.Rows(rdr).Item("Kind"))
                        mtCoverItem(lIndex).Data(col) = strPrint(0) & mdlProc.TenChaun(mdlProc.ThatsNullNum(dt.Rows(rdr).Item("Total"))) & strPrint(1)
                        Select Case col
                            Case 0
                                mcPriceNoTax(0) = mdlProc.ThatsNullNum(dt.Rows(rdr)("Total"))
                            Case 1
                                mcPriceNoTax(1) = mdlProc.ThatsNullNum(dt.Rows(rdr)("Total"))
                        End Select
                    Next rdr
                End Using

                lIndex = GetCoverIndex(85) '消費税率
                Dim lPrecent As Decimal
                lPrecent = DB.ExecuteScalarDecimal("SELECT Result FROM _Public WHERE [ID]=7;")
                ' A zero rate is shown as 10, and the same rate text goes into all four slots.
                If lPrecent = 0 Then lPrecent = 10
                sSetting = GetLocalSettingStr("表紙", "消費税率表示", False)
                If sSetting = "" Then sSetting = ";％"
                strPrint = (sSetting & ";").Split(";")
                sBuf = strPrint(0) & mdlProc.ThatsNull(lPrecent) & strPrint(1)
                For col = 0 To 3
                    mtCoverItem(lIndex).Data(col) = sBuf
                Next col

                ' Recode 4001 supplies the tax amounts and Recode 5000 the tax-included totals,
                ' with Total1 and Total2 going to cache entries 0 and 1.
                Using dt As DataTable = DB.DataTable("SELECT * FROM _LpHead WHERE [HeadNo]=-1 AND LEFT([Code],1)='5' AND ([Recode]='4001' OR [Recode]='5000');")
                    For rdr = 0 To dt.Rows.Count - 1
                        Select Case mdlProc.ThatsNullInt(dt.Rows(rdr)("Recode"))
                            Case 4001
                                mcTaxPrice(0) = mdlProc.ThatsNullNum(dt.Rows(rdr)("Total1"))
                                mcTaxPrice(1) = mdlProc.ThatsNullNum(dt.Rows(rdr)("Total2"))
                            Case 5000
                                mcPrice(0) = mdlProc.ThatsNullNum(dt.Rows(rdr)("Total1"))
                                mcPrice(1) = mdlProc.ThatsNullNum(dt.Rows(rdr)("Total2"))
                        End Select
                    Next rdr
                End Using

                lIndex = GetCoverIndex(86)  '税込金額
                sSetting = GetLocalSettingStr("表紙", "税込金額表示", False)
                If sSetting = "" Then sSetting = "\ ; -"
                strPrint = (sSetting & ";").Split(";")
                ' Slot 1 shows the second cached amount; slots 0, 2 and 3 all show the first.
                For col = 0 To 3
                    If col <> 1 Then
                        mtCoverItem(lIndex).Data(col) = strPrint(0) & mdlProc.TenChaun(mcPrice(0)) & strPrint(1)
                    Else
                        mtCoverItem(lIndex).Data(col) = strPrint(0) & mdlProc.TenChaun(mcPrice(1)) & strPrint(1)
                    End If
                Next col

                lIndex = GetCoverIndex(88)  '消費税額
                sSetting = GetLocalSettingStr("表紙", "消費税額表示", False)
                If sSetting = "" Then sSetting = "\ ; -"
                strPrint = (sSetting & ";").Split(";")
                For col = 0 To 3
                    If col <> 1 Then
                        mtCoverItem(lIndex).Data(col) = strPrint(0) & mdlProc.TenChaun(mcTaxPrice(0)) & strPrint(1)
                    Else
                        mtCoverItem(lIndex).Data(col) = strPrint(0) & mdlProc.TenChaun(mcTaxPrice(1)) & strPrint(1)
                    End If
                Next col
                ' The _LpExp flag row with Mdl 18 turns on tax-included pricing only when its
                ' Result is 1; any other value makes SetPriceText show tax-excluded prices and the
                ' no-tax word.
                mbCalcInTax = (DB.ExecuteScalarInteger("SELECT [Result] FROM _LpExp WHERE Big=" & lBig.ToString & " AND Mdl=18 AND Sml=-1 AND Kind=-1") = 1)
            End If
            ' Called outside the key check, so the price, tax and total texts are rebuilt even
            ' when the amounts were not reloaded; in that case they use whatever the caches
            ' already hold.
            Call SetPriceText()

            ' DB is not wrapped in a Using block, so the connection is closed and disposed here
            ' explicitly.
            DB.ConnectionClose("")
            DB.ConnectionDispose()
        Else
            ' Without a work file only the date item is touched: if it is empty, it gets the text
            ' FormatDateWareki produces for Now with format ggg, followed by blank year, month and
            ' day fields.
            lIndex = GetCoverIndex(14) '日付
            If Len(mtCoverItem(lIndex).Data(0)) = 0 Then mtCoverItem(lIndex).Data(0) = FormatDateWareki(Now, "ggg") & "    年    月    日"
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' 三代テンプレート読み込み
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Private Sub LoadDataMituFile(ByVal sFilePathName As String)
        On Error Resume Next

        Dim DB As New ClassHandleDatabase(gclsHandleTempFile)
        Dim rdr As Integer
        Dim col As Integer
        Dim lIndex As Integer
        Dim lIndex2 As Integer
        Dim lIndex3 As Integer
        Dim lKeisyo As Integer
        Dim bNoneUse As Boolean

        ' Reads the same cover fields as LoadDataLpWork, but from the SaveData table of the given
        ' file, where Field1 holds the ID, Field2 the list value and Field3 the text.
        If System.IO.File.Exists(sFilePathName) Then
            DB.ConnectionPath = sFilePathName
            DB.ConnectionOpen("")
            If DB Is Nothing Then Exit Sub
            ' Val(Field1) sorts the text IDs numerically, so ID 2 comes before 3, 4 and 5 and the
            ' date item is built in order.
            Using dt As DataTable = DB.DataTable("SELECT * FROM SaveData WHERE [ID]=4 ORDER BY Val(Field1);")
                If dt Is Nothing Then
                    bNoneUse = True
                ElseIf dt.Rows.Count = 0 Then
                    bNoneUse = True
                End If
                ' With no cover rows the user is told and no field is imported, but the honorific,
                ' period, combined-price and amount steps after the Using block still run on the
                ' current items.
                If bNoneUse Then
                    MsgBox("指定ファイルから表紙データを読み込めませんでした。", MsgBoxStyle.OkOnly, "確認メッセージ")
                Else
                    'データの取り込み
                    For lIndex = 0 To UBound(mtCoverItem)
                        ' All data slots are cleared before the import, so fields missing from the
                        ' file come out empty instead of keeping values from the work database;
                        ' titles stay as loaded.
                        For col = 0 To 3
                            mtCoverItem(lIndex).Data(col) = ""
                        Next col
                    Next lIndex
                    For rdr = 0 To dt.Rows.Count - 1
                        Select Case mdlProc.ThatsNullInt(dt.Rows(rdr).Item("Field1"))
                            Case 2
                                lIndex = GetCoverIndex(14)
                                If Len(mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))) = 0 Then
                                    ' The date spacing differs from LoadDataLpWork: an empty first
                                    ' part becomes full-width spaces, and each present part up to
                                    ' the month is followed by two spaces.
                                    mtCoverItem(lIndex).Data(0) = "　　 "
                                Else
                                    mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3")) & "  "
                                End If
                                lIndex = GetCoverIndex(24)
                                ' Item 24 gets the raw first part plus two spaces, even when the
                                ' part is empty.
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3")) & "  "
                            Case 3
                                lIndex = GetCoverIndex(14)
                                If Len(mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))) = 0 Then
                                    mtCoverItem(lIndex).Data(0) = mtCoverItem(lIndex).Data(0) & "   年"
                                Else
                                    mtCoverItem(lIndex).Data(0) = mtCoverItem(lIndex).Data(0) & mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3")) & "年  "
                                End If
                            Case 4
                                lIndex = GetCoverIndex(14)
                                If Len(mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))) = 0 Then
                                    mtCoverItem(lIndex).Data(0) = mtCoverItem(lIndex).Data(0) & "    月"
                                Else
                                    mtCoverItem(lIndex).Data(0) = mtCoverItem(lIndex).Data(0) & mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3")) & "月  "
                                End If
                            Case 5
                                lIndex = GetCoverIndex(14)
                                If Len(mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))) = 0 Then
                                    mtCoverItem(lIndex).Data(0) = mtCoverItem(lIndex).Data(0) & "    日"
                                Else
                                    mtCoverItem(lIndex).Data(0) = mtCoverItem(lIndex).Data(0) & mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3")) & "日"
                                End If
                            Case 6
                                lIndex = GetCoverIndex(15)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 39
                                lIndex = GetCoverIndex(2)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 40
                                lIndex = GetCoverIndex(2)
                                mtCoverItem(lIndex).Data(1) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 41
                                lIndex = GetCoverIndex(2)
                                mtCoverItem(lIndex).Data(2) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 42
                                lIndex = GetCoverIndex(2)
                                mtCoverItem(lIndex).Data(3) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 8
                                lKeisyo = mdlProc.ThatsNullInt(dt.Rows(rdr).Item("Field2"))
                            Case 9
                                lIndex = GetCoverIndex(3)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 10
                                lIndex = GetCoverIndex(4)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 11
                                lIndex = GetCoverIndex(3)
                                mtCoverItem(lIndex).Data(1) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 12
                                lIndex = GetCoverIndex(4)
                                mtCoverItem(lIndex).Data(1) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 13
                                lIndex = GetCoverIndex(3)
                                mtCoverItem(lIndex).Data(2) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 14
                                lIndex = GetCoverIndex(4)
                                mtCoverItem(lIndex).Data(2) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 15
                                lIndex = GetCoverIndex(3)
                                mtCoverItem(lIndex).Data(3) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 16
                                lIndex = GetCoverIndex(4)
                                mtCoverItem(lIndex).Data(3) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 17
                                lIndex = GetCoverIndex(5)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 19
                                lIndex = GetCoverIndex(5)
                                mtCoverItem(lIndex).Data(1) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 21
                                lIndex = GetCoverIndex(5)
                                mtCoverItem(lIndex).Data(2) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 23
                                lIndex = GetCoverIndex(5)
                                mtCoverItem(lIndex).Data(3) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 18
                                lIndex = GetCoverIndex(19)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 20
                                lIndex = GetCoverIndex(19)
                                mtCoverItem(lIndex).Data(1) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 22
                                lIndex = GetCoverIndex(19)
                                mtCoverItem(lIndex).Data(2) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 24
                                lIndex = GetCoverIndex(19)
                                mtCoverItem(lIndex).Data(3) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 25
                                lIndex = GetCoverIndex(6)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 26
                                lIndex = GetCoverIndex(7)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 27
                                lIndex = GetCoverIndex(17)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 28
                                lIndex = GetCoverIndex(18)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 29
                                lIndex = GetCoverIndex(10)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 30
                                lIndex = GetCoverIndex(11)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 31
                                lIndex = GetCoverIndex(20)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 32
                                lIndex = GetCoverIndex(13)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            Case 33
                                lIndex = GetCoverIndex(16)
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                            ' Same catch-all rule as LoadDataLpWork: other IDs under 100 are
                            ' ignored and 100 to 899 are copied to the item with the matching
                            ' print ID.
                            Case Is < 100
                            Case Is < 900
                                lIndex = GetCoverIndex(mdlProc.ThatsNullInt(dt.Rows(rdr).Item("Field1")))
                                mtCoverItem(lIndex).Data(0) = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field3"))
                        End Select
                    Next rdr
                End If
                dt.Dispose()
            End Using
            '敬称を追加する
            lIndex = GetCoverIndex(2)
            For col = 0 To 3
                ' Here the honorific is appended without first stripping trailing line breaks.
                mtCoverItem(lIndex).Data(col) = mtCoverItem(lIndex).Data(col) & " " & msKeisyo(lKeisyo)
            Next col

            lIndex = GetCoverIndex(17)  '積算期間
            lIndex2 = GetCoverIndex(18)
            lIndex3 = GetCoverIndex(8)
            If Len(mtCoverItem(lIndex).Data(0)) > 0 And Len(mtCoverItem(lIndex2).Data(0)) > 0 Then
                mtCoverItem(lIndex3).Data(0) = mtCoverItem(lIndex).Data(0) & "～" & mtCoverItem(lIndex2).Data(0)
            Else
                If Len(mtCoverItem(lIndex).Data(0)) > 0 Then
                    mtCoverItem(lIndex3).Data(0) = mtCoverItem(lIndex).Data(0)
                Else
                    If Len(mtCoverItem(lIndex2).Data(0)) > 0 Then
                        mtCoverItem(lIndex3).Data(0) = mtCoverItem(lIndex2).Data(0)
                    End If
                End If
            End If

            lIndex = GetCoverIndex(25)  '作成
            lIndex2 = GetCoverIndex(3)
            lIndex3 = GetCoverIndex(4)
            For col = 0 To 3
                mtCoverItem(lIndex).Data(col) = mtCoverItem(lIndex2).Data(col) & " " & mtCoverItem(lIndex3).Data(col)
            Next col

            For col = 0 To 3
                mtCoverItem(GetCoverIndex(81)).Data(col) = "" '法定福利
                mtCoverItem(GetCoverIndex(83)).Data(col) = "" '税抜金額
                mtCoverItem(GetCoverIndex(85)).Data(col) = "" '消費税率
                mtCoverItem(GetCoverIndex(86)).Data(col) = "" '税込金額
                mtCoverItem(GetCoverIndex(88)).Data(col) = "" '消費税額
            Next col
            Dim lBig As Integer
            ' The key comes from the SaveData row with ID 0 and Field1 100. The amount records are
            ' the ID 13 rows for that key, with Field2 playing the role of Mdl, Field3 of Sml and
            ' Field4 the slot.
            lBig = DB.ExecuteScalarInteger("SELECT Field2 FROM SaveData WHERE [ID]=0 AND Field1='100';")
            If lBig >= 0 Then
                lIndex = GetCoverIndex(81)
                Dim sSetting As String
                sSetting = GetLocalSettingStr("表紙", "法定福利費表示", False)
                If sSetting = "" Then sSetting = "\ ; -"
                Dim strPrint() As String
                strPrint = (sSetting & ";").Split(";")
                Dim sBuf As String
                Using dt As DataTable = DB.DataTable("SELECT * FROM SaveData WHERE [ID]=13 AND Field1='" & lBig.ToString & "' AND Field2='44' AND Field3='0' AND Field4<>'-1' ORDER BY Field4;")
                    For rdr = 0 To dt.Rows.Count - 1
                        col = mdlProc.ThatsNullInt(dt.Rows(rdr).Item("Field4"))
                        sBuf = mdlProc.ThatsNull(dt.Rows(rdr).Item("Field11"))
                        If sBuf.Length > 0 Then
                            sBuf = strPrint(0) & mdlProc.TenChaun(sBuf) & strPrint(1)
                        End If
                        mtCoverItem(lIndex).Data(col) = sBuf
                    Next rdr
                End Using
                If mtCoverItem(lIndex).Data(0) = "" Then
                    ' The fallback reads the ID 1 row with Field4 3011: its Field15, Field18,
                    ' Field21 and Field24 (every third field) feed slots 0 to 3, and a zero amount
                    ' leaves its slot untouched.
                    Using dt As DataTable = DB.DataTable("SELECT * FROM SaveData WHERE [ID]=1 AND Field1='-1' AND LEFT(Field3,1)='5' AND Field4='3011';")
                        If dt.Rows.Count > 0 Then
                            col = 0
                            For lIndex2 = 15 To 24 Step 3
                                If mdlProc.ThatsNullNum(dt.Rows(0)("Field" & lIndex2.ToString)) <> 0 Then
                                    mtCoverItem(lIndex).Data(col) = strPrint(0) & mdlProc.TenChaun(mdlProc.ThatsNullNum(dt.Rows(0)("Field" & lIndex2.ToString))) & strPrint(1)
                                End If
                                col = col + 1
                            Next lIndex2
                        End If
                    End Using
                End If

                lIndex = GetCoverIndex(83)  '税抜金額
                sSetting = GetLocalSettingStr("表紙", "税抜金額表示", False)
                If sSetting = "" Then sSetting = "\ ; -"
                strPrint = (sSetting & ";").Split(";")
                ' Unlike the work-database path, tax-excluded amounts come from the Field4 4000
                ' record in the same every-third-field layout, and Field15 and Field18 are cached
                ' as the first two amounts.
                Using dt As DataTable = DB.DataTable("SELECT * FROM SaveData WHERE [ID]=1 AND Field1='-1' AND LEFT(Field3,1)='5' AND Field4='4000';")
                    If dt.Rows.Count > 0 Then
                        col = 0
                        For lIndex2 = 15 To 24 Step 3
                            If mdlProc.ThatsNullNum(dt.Rows(0)("Field" & lIndex2.ToString)) <> 0 Then
                                mtCoverItem(lIndex).Data(col) = strPrint(0) & mdlProc.TenChaun(mdlProc.ThatsNullNum(dt.Rows(0)("Field" & lIndex2.ToString))) & strPrint(1)
                            End If
                            col = col + 1
                        Next lIndex2
                        mcPriceNoTax(0) = mdlProc.ThatsNullNum(dt.Rows(0)("Field15"))
                        mcPriceNoTax(1) = mdlProc.ThatsNullNum(dt.Rows(0)("Field18"))
                    End If
                End Using

                lIndex = GetCoverIndex(85) '消費税率
                Dim lPrecent As Decimal
                ' The tax rate comes from the ID 0 row with Field1 7; zero becomes 10, as in the
                ' work-database path.
                lPrecent = DB.ExecuteScalarDecimal("SELECT Field2 FROM SaveData WHERE [ID]=0 AND Field1='7';")
                If lPrecent = 0 Then lPrecent = 10
                sSetting = GetLocalSettingStr("表紙", "消費税率表示", False)
                If sSetting = "" Then sSetting = ";％"
                strPrint = (sSetting & ";").Split(";")
                sBuf = strPrint(0) & mdlProc.ThatsNull(lPrecent) & strPrint(1)
                For col = 0 To 3
                    mtCoverItem(lIndex).Data(col) = sBuf
                Next col

                ' Field4 4001 rows give the tax amounts and 5000 rows the tax-included totals,
                ' taken from Field15 and Field18.
                Using dt As DataTable = DB.DataTable("SELECT * FROM SaveData WHERE [ID]=1 AND Field1='-1' AND LEFT(Field3,1)='5' AND (Field4='4001' OR Field4='5000');")
                    For rdr = 0 To dt.Rows.Count - 1
                        Select Case mdlProc.ThatsNullInt(dt.Rows(rdr)("Field4"))
                            Case 4001
                                mcTaxPrice(0) = mdlProc.ThatsNullNum(dt.Rows(rdr)("Field15"))
                                mcTaxPrice(1) = mdlProc.ThatsNullNum(dt.Rows(rdr)("Field18"))
                            Case 5000
                                mcPrice(0) = mdlProc.ThatsNullNum(dt.Rows(rdr)("Field15"))
                                mcPrice(1) = mdlProc.ThatsNullNum(dt.Rows(rdr)("Field18"))
                        End Select
                    Next rdr
                End Using

                lIndex = GetCoverIndex(86)  '税込金額
                sSetting = GetLocalSettingStr("表紙", "税込金額表示", False)
                If sSetting = "" Then sSetting = "\ ; -"
                strPrint = (sSetting & ";").Split(";")
                For col = 0 To 3
                    If col <> 1 Then
                        mtCoverItem(lIndex).Data(col) = strPrint(0) & mdlProc.TenChaun(mcPrice(0)) & strPrint(1)
                    Else
                        mtCoverItem(lIndex).Data(col) = strPrint(0) & mdlProc.TenChaun(mcPrice(1)) & strPrint(1)
                    End If
                Next col

                lIndex = GetCoverIndex(88)  '消費税額
                sSetting = GetLocalSettingStr("表紙", "消費税額表示", False)
                If sSetting = "" Then sSetting = "\ ; -"
                strPrint = (sSetting & ";").Split(";")
                For col = 0 To 3
                    If col <> 1 Then
                        mtCoverItem(lIndex).Data(col) = strPrint(0) & mdlProc.TenChaun(mcTaxPrice(0)) & strPrint(1)
                    Else
                        mtCoverItem(lIndex).Data(col) = strPrint(0) & mdlProc.TenChaun(mcTaxPrice(1)) & strPrint(1)
                    End If
                Next col
                ' Field5 of the ID 13 row for this key with Field2 18 holds the tax-included flag;
                ' only the value 1 turns it on.
                mbCalcInTax = (DB.ExecuteScalarInteger("SELECT [Field5] FROM SaveData WHERE [ID]=13 AND [Field1]='" & lBig.ToString & "' AND [Field2]='18' AND [Field3]='-1' AND [Field4]='-1'") = 1)
            End If
            ' Rebuilds items 3, 4 and 25 in slots 0 and 1 from the caches, as at the end of the
            ' work-database load.
            Call SetPriceText()

            DB.ConnectionClose("")
            DB.ConnectionDispose()
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' タイトル取り込み
    ''' 従来はワークシートから取り込んでいたが，DBからロードすることに変更
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Friend Sub LoadTitle()
        On Error Resume Next

        Dim R As Integer
        Dim F As Integer
        Dim lPrintID As Integer
        Dim lIndex As Integer
        Dim lCoverID As Integer

        '項目名の全てを空白に
        For lIndex = 0 To UBound(mtCoverItem)
            ' Titles are reset only on items that already exist; the items and their data remain,
            ' so calling this again refreshes the names without losing loaded values.
            mtCoverItem(lIndex).BaseTitle = ""
            For F = 0 To 3
                mtCoverItem(lIndex).Title(F) = ""
                mtCoverItem(lIndex).TitleT(F) = ""
            Next F
        Next lIndex

        Using dt As DataTable = gclsDbCover.DataTable("SELECT * FROM CoverItem;")
            For R = 0 To dt.Rows.Count - 1
                ' ＩＤカラム取得
                lCoverID = mdlProc.ThatsNullInt(dt.Rows(R).Item("CoverID"))
                ' Two CoverIDs hold lists rather than items: 0 supplies the six document names
                ' from Word1 to Word6, and 24 the four honorifics from Word1 to Word4. Both skip
                ' item creation.
                Select Case lCoverID
                    Case 0
                        '書類名の取得
                        For lPrintID = 1 To 6
                            msDocName(lPrintID - 1) = mdlProc.ThatsNull(dt.Rows(R).Item("Word" & lPrintID))
                        Next lPrintID
                        Continue For
                    Case 24
                        '敬称リスト取得
                        For lPrintID = 1 To 4
                            msKeisyo(lPrintID - 1) = mdlProc.ThatsNull(dt.Rows(R).Item("Word" & lPrintID))
                        Next lPrintID
                        Continue For
                End Select

                ' CoverIDs above 96 are used directly as print IDs; lower ones are translated by
                ' ChangeID2PrintID, and a result of -1 means the row is skipped.
                If lCoverID > 96 Then
                    'sekisan_cover_redefine用 SEKISANCOVER → Cover_DB   ID変更
                    lPrintID = lCoverID
                Else
                    lPrintID = ChangeID2PrintID(lCoverID)      '前付の印刷ID
                End If

                If lPrintID >= 0 Then
                    '編集用項目を取得
                    lIndex = GetCoverIndex(lPrintID)
                    ' An index of 0 means no item has this print ID yet, so a new item is
                    ' appended, initialized and tagged. Rows that resolve to the same print ID
                    ' update one item instead of creating duplicates. Example: CoverID 4 becomes
                    ' print ID 2, and the first such row appends the item for print ID 2.
                    If lIndex = 0 Then
                        lIndex = UBound(mtCoverItem) + 1
                        ReDim Preserve mtCoverItem(lIndex)
                        mtCoverItem(lIndex).Initialize()
                        mtCoverItem(lIndex).ID = lPrintID
                    End If

                    mtCoverItem(lIndex).BaseTitle = mdlProc.ThatsNull(dt.Rows(R).Item("Name"))

                    ' Word1 to Word6 fill Title and WordT1 to WordT6 fill TitleT; slot F matches
                    ' the cover type that Value later uses as the index.
                    For F = 0 To 5
                        mtCoverItem(lIndex).Title(F) = mdlProc.ThatsNull(dt.Rows(R).Item("Word" & CStr(F + 1)))
                        mtCoverItem(lIndex).TitleT(F) = mdlProc.ThatsNull(dt.Rows(R).Item("WordT" & CStr(F + 1)))
                    Next F
                End If
            Next R
        End Using

        If Err.Number > 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Translates a CoverItem CoverID into the print ID used for item lookup. The amount IDs 81,
    ''' 83, 85, 86 and 88 map to themselves, and unlisted IDs give -1, which LoadTitle treats as
    ''' skip. Example: CoverID 3 maps to print ID 14 and CoverID 2 to 15. lCoverID is ByRef but is
    ''' not changed.
    ''' </summary>
    Friend Function ChangeID2PrintID(ByRef lCoverID As Integer) As Integer
        Select Case lCoverID
            Case 0
                ChangeID2PrintID = 26
            Case 1
                ChangeID2PrintID = 1
            Case 4
                ChangeID2PrintID = 2
            Case 24
                ChangeID2PrintID = 22
            Case 5
                ChangeID2PrintID = 3
            Case 6
                ChangeID2PrintID = 4
            Case 7
                ChangeID2PrintID = 5
            Case 8
                ChangeID2PrintID = 19
            Case 9
                ChangeID2PrintID = 6
            Case 10
                ChangeID2PrintID = 7
            Case 11
                ChangeID2PrintID = 8
            Case 14
                ChangeID2PrintID = 10
            Case 15
                ChangeID2PrintID = 11
            Case 16
                ChangeID2PrintID = 20
            Case 17
                ChangeID2PrintID = 13
            Case 3
                ChangeID2PrintID = 14
            Case 2
                ChangeID2PrintID = 15
            Case 18
                ChangeID2PrintID = 16
            Case 12
                ChangeID2PrintID = 17
            Case 13
                ChangeID2PrintID = 18
            Case 23
                ChangeID2PrintID = 12
            Case 81
                ChangeID2PrintID = 81
            Case 83
                ChangeID2PrintID = 83
            Case 85
                ChangeID2PrintID = 85
            Case 86
                ChangeID2PrintID = 86
            Case 88
                ChangeID2PrintID = 88
            Case Else
                ChangeID2PrintID = -1
        End Select
    End Function

    ''' ----------------------------------------------------------------------
    ''' <param name="lPrintID"></param>
    ''' ----------------------------------------------------------------------
    Private Function GetCoverIndex(ByVal lPrintID As Integer) As Integer
        ' Resolves a print ID to its slot in mtCoverItem. The nine lower-row IDs are first folded
        ' onto their base items (23 to 1, 27 to 3, 28 to 4, 29 to 5, 30 to 19, 82 to 81, 84 to 83,
        ' 87 to 86, 89 to 88), so both rows share one item.
        On Error Resume Next

        Dim lIndex As Integer
        Select Case lPrintID
            Case 23
                lPrintID = 1
            Case 27
                lPrintID = 3
            Case 28
                lPrintID = 4
            Case 29
                lPrintID = 5
            Case 30
                lPrintID = 19
            Case 82
                lPrintID = 81
            Case 84
                lPrintID = 83
            Case 87
                lPrintID = 86
            Case 89
                lPrintID = 88
        End Select
        ' Linear search. When nothing matches, the loop leaves lIndex one past the upper bound,
        ' and that becomes 0, so callers cannot tell a miss from slot 0, which serves only as the
        ' placeholder.
        For lIndex = 0 To UBound(mtCoverItem)
            If mtCoverItem(lIndex).ID = lPrintID Then Exit For
        Next lIndex
        If lIndex > UBound(mtCoverItem) Then
            GetCoverIndex = 0
        Else
            GetCoverIndex = lIndex
        End If
    End Function
    ''' <summary>
    ''' Builds the price, tax and total texts for slots 0 and 1 from the amounts the loaders cached,
    ''' wrapped in words chosen by the current cover type. It has no error handler of its own, so an
    ''' error passes to the caller; every caller here runs under On Error Resume Next.
    ''' </summary>
    Friend Sub SetPriceText()
        Dim nSyorui As Integer
        Dim lInx_Price As Integer
        Dim lInx_Tax As Integer
        Dim lInx_Sum As Integer
        Dim F As Integer

        ' The cover type is the index into the global gsCoverPrice and gsCoverTax word arrays.
        nSyorui = meCoverSyoruiType

        lInx_Price = GetCoverIndex(3)
        lInx_Tax = GetCoverIndex(4)
        lInx_Sum = GetCoverIndex(25)
        For F = 0 To 1
            ' With tax-included pricing, the price line shows the tax-included total (mcPrice) and
            ' the tax line shows the tax amount. Otherwise the price line shows the tax-excluded
            ' amount (mcPriceNoTax) and the tax line is the fixed gsCoverTaxNoneWord.
            If mbCalcInTax Then
                mtCoverItem(lInx_Price).Data(F) = gsCoverPriceLWord(nSyorui) & mdlProc.TenChaun(mcPrice(F)) & gsCoverPriceRWord(nSyorui)
            Else
                mtCoverItem(lInx_Price).Data(F) = gsCoverPriceLWord(nSyorui) & mdlProc.TenChaun(mcPriceNoTax(F)) & gsCoverPriceRWord(nSyorui)
            End If
            If mbCalcInTax Then
                mtCoverItem(lInx_Tax).Data(F) = gsCoverTaxLWord(nSyorui) & mdlProc.TenChaun(mcTaxPrice(F)) & gsCoverTaxRWord(nSyorui)
            Else
                mtCoverItem(lInx_Tax).Data(F) = gsCoverTaxNoneWord
            End If
            ' Item 25 is rebuilt from the new texts so the combined line matches items 3 and 4 in
            ' these two slots; slots 2 and 3 keep what the loaders wrote.
            mtCoverItem(lInx_Sum).Data(F) = mtCoverItem(lInx_Price).Data(F) & " " & mtCoverItem(lInx_Tax).Data(F)
        Next F
    End Sub
End Class
