''' <summary>
''' Shared state and helpers for the special-price (特殊代価) forms: database handles, shared
''' DataTables, enums for control and property indices, code-length constants and the string code
''' ranges that classify price codes. ShowSpecialForm opens a FormSpe, or reuses the one already
''' open for the same special code, and keeps it in the 1-based frmSpecials array that GetFormNumber
''' searches and CloseSpeForm empties. MakePlantValData reads a base Val### row and the Planttable
''' rows for its size, and builds up to 40 detail rows in a ValWorkType. It applies option rows
''' selected by the auto-calculation condition text, then writes the header and detail rows under a
''' newly composed code in one transaction. GetCriPrice and GetCriPriceCalc pick or combine two
''' price sources according to gUseCriNo. GetUseCriKindIndex, GetTabCriKindIndex and IsKijyunTanka
''' classify codes against gtCriCodeRange, so InitCriCodeRange must run before any of them, and
''' InitColor before the grid colouring helpers.
''' </summary>
Module ModuleSpe
#Region "API関数定義、定数定義和暦"
    ''' <summary>
    ''' Used as the caption of the error report box shown by ShowSpeError.
    ''' </summary>
    Friend Const gsTITLE As String = "特殊代価"

    ''' <summary>
    ''' Shared database handles; in this module gclsDbVal serves the Val### tables, Planttable and
    ''' Version, gclsDbCri serves the Cri price tables, and gclsDbWork serves the _Public table read
    ''' by GetHarborLevel.
    ''' </summary>
    Friend gclsDbCri As ClassHandleDatabase
    Friend gclsDbVal As ClassHandleDatabase
    Friend gclsDbSet As ClassHandleDatabase
    Friend gclsDbWork As ClassHandleDatabase
    Friend gsDbValPath As String
    Friend gsDbCriPath As String
    Friend gsDbSetPath As String
    Friend gsDbWorkPath As String

    ''' <summary>
    ''' gdtUsedCri holds one row per price code (looked up by its Code column) that AddUsedCri
    ''' inserts or updates and ShowBeforeVal reads; gdtValCode holds price-table header rows by Code
    ''' and gdtValSave their detail rows by ValCode, both read by ShowBeforeVal.
    ''' </summary>
    Friend gdtUsedCri As DataTable
    Friend gdtValCode As DataTable
    Friend gdtValSave As DataTable
    Friend gdtWorkSetting As DataTable

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'コントロールプロパティ定義
    Friend Enum genmControl
        ''' <summary>
        ''' eForm starts at 1, so each following member without an explicit value is one more than
        ''' the member before it, and ELABELHIKISU, eDateText and eFilebox continue counting past
        ''' eControlEnd.
        ''' </summary>
        eForm = 1
        eFrame
        eCboList
        eCboText
        eOptionBox
        eTextBox
        eLabel
        eCheckBox
        eListBox
        eGrid
        eCommandButton
        eValInfo
        eValContent

        eControlEnd
        ELABELHIKISU
        eDateText
        eFilebox

        ' 別名（同じ種類の呼び方違い）
        eComboUserText = eCboList
        ''' <summary>
        ''' Each alias carries the same value as its target, so a Select Case or comparison cannot
        ''' tell an alias from the member it names.
        ''' </summary>
        elabelCombo = eCboList
        eUserCombo = eCboText
        eUserOptionGroup = eOptionBox
        eTextInformation = eTextBox
        eCheck = eCheckBox
        eList = eListBox
        eUserCris = eGrid
        eButton = eCommandButton
        eTextPassword = eValInfo
        eLink = eValContent
    End Enum
    Friend Enum genmProperty
        ''' <summary>
        ''' ePropertyStart takes the value 0, so eType is 1 and the real properties run up to
        ''' ePropertyEnd, which also sizes gePropertyOrder.
        ''' </summary>
        ePropertyStart
        eType
        eItem
        eGridItem
        eNo
        eListIndex
        eCaption
        eRound
        eNumOnly
        eText
        eValue
        eVisible
        eHeadBold
        eHead
        eTitleBold
        eTitle
        eHip

        eInfo1
        eInfo2
        eEnabled
        eLimit
        eMaxBytes
        eLocked
        eLines
        eEditable
        ecCode
        eCName
        ecStand
        eCUnit
        eCPrice

        ePosition
        eArgv
        eAns1
        eAns2
        eAns3
        eAns4
        eAns5
        eAns6
        eAns7
        eAns8
        eAns9
        eAns10
        eOther
        eOther2
        eWidth
        eHistory

        ePropertyEnd

        ' 別名（mcCtr の列 0～45 の呼び方違い）
        eText2 = eInfo2
        ''' <summary>
        ''' The aliases below share values with earlier members; for example eRows equals
        ''' eListIndex, so code that sets either one writes the same column.
        ''' </summary>
        [eNum] = eNo
        eRows = eListIndex
        ePrecision = eRound
        eCondition = eLimit
        eBoxType = eNumOnly
        eInNum = eNumOnly
        eCoes = eText
        eObject = eType
        ethisGridLine = eEditable
        ecEdit = eOther2
        eEdition = eAns1
        ''' <summary>
        ''' This eCommandButton is an alias of eAns10 and is unrelated to
        ''' genmControl.eCommandButton, so the enum name must be written out wherever both enums are
        ''' in scope.
        ''' </summary>
        eCommandButton = eAns10
        eAnother = eAns1
        eAnother2 = eAns2
        eAnother3 = eAns3
        eAnother4 = eAns4
        eAnother5 = eAns5
        eAnother6 = eAns6
        eAnother7 = eAns7
        eAnother8 = eAns8
        eAnother9 = eAns9
        eAnother10 = eAns10
        eFieldSize = eHistory
        eCoeffi = eHistory
    End Enum
    ''' <summary>
    ''' The upper bound is ePropertyEnd, so every genmProperty value from ePropertyStart through
    ''' ePropertyEnd has its own slot.
    ''' </summary>
    Friend gePropertyOrder(genmProperty.ePropertyEnd) As genmProperty
    ''' <summary>
    ''' Code-length and position constants; GetSpeCodeValCode uses some of them as Mid start and
    ''' length, while ValOneErase, CheckValWorkQuant and GetUseCriKindIndex use gnCodeKeta積算資料 (10)
    ''' as the length of the price-code prefix they compare.
    ''' </summary>
    Friend Const gnCodeKeta工種 As Integer = 5
    Friend Const gnCodeKeta経費 As Integer = 5
    Friend Const gnCodeKeta明細 As Integer = 6
    Friend Const gnCodeKeta計算 As Integer = 8
    Friend Const gnCodeKeta手入力 As Integer = 9
    Friend Const gnCodeKeta積算資料 As Integer = 10
    Friend Const gnCodeKetaランド As Integer = 11
    Friend Const gnCodeKeta保存単価 As Integer = 12
    Friend Const gnCodeKeta自動保存 As Integer = 13
    Friend Const gnCodeKeta県単価 As Integer = 14
    Friend Const gnCodeKeta建設物価 As Integer = 15
    ''' <summary>
    ''' gnCodeKeta代価表MinOld and gnCodeKeta建設物価 both equal 15, and gnCodeKeta代価表Min (16) is the
    ''' length at which IsKijyunTanka and ShowBeforeVal stop treating a code as a unit-price code.
    ''' </summary>
    Friend Const gnCodeKeta代価表MinOld As Integer = 15
    Friend Const gnCodeKeta代価表Min As Integer = 16
    ''' <summary>
    ''' MakePlantValData pads the code it builds to this total length of 35 characters.
    ''' </summary>
    Friend Const gnCodeKeta代価表SpeMadeMin As Integer = 35
    Friend Const gnCodeKeta保存代価表 As Integer = 18
    Friend Const gnCodeKeta代価表自動保存 As Integer = 19

    Friend gsSep As String
    Friend gsMakeInfo As String
    Public Structure TempCriType
        Dim gCode As String
        Dim gName As String
        Dim gStand As String
        Dim gUnit As String
        Dim gPrice As Decimal
        Dim gQuant As Decimal
    End Structure

    '数量集計用部品
    Friend Structure ValType
        ''' <summary>
        ''' The fields mirror the columns of a Val### header row that MakePlantValData reads and
        ''' writes back; Zappi holds a list of percentage values separated by commas, which the
        ''' option rows rewrite position by position.
        ''' </summary>
        Public Code As String
        Public vName As String
        Public vStand As String
        Public vStand2 As String '計算条件により数字がはいったりする
        Public vQuite As String
        Public vUnit As String
        Public Zappi As String
        Public OutLine As String
        Public ReCode As String
        Public UserCode As String
        Public Reference As String
        Public MakeDay As String
        Public Search1 As String
        Public Search2 As String
        Public Search3 As String
        Public Message1 As String
        Public Message2 As String
        Public JPer As Single
        '初期化
        Friend Sub Initialize()
            ' Every string starts as "" rather than Nothing, so the Len, Right$ and InStr tests in
            ' MakePlantValData see an empty value from the first call onward.
            Code = ""
            vName = ""
            vStand = ""
            vStand2 = ""
            vQuite = ""
            vUnit = ""
            Zappi = ""
            OutLine = ""
            ReCode = ""
            UserCode = ""
            Reference = ""
            MakeDay = ""
            Search1 = ""
            Search2 = ""
            Search3 = ""
            Message1 = ""
            Message2 = ""
            JPer = 0.0!
        End Sub
    End Structure

    ''' <summary>
    ''' Parallel arrays that describe one detail row per index: the same index in Code, Zappi, ID,
    ''' Quantity, Quantity2 and OutLine belongs to the same row.
    ''' </summary>
    Friend Structure ValWorkType '数量集計用部品
        Public Code() As String
        Public Zappi() As String
        Public ID() As Integer
        Public Quantity() As Decimal
        Public Quantity2() As Decimal
        Public OutLine() As String
        '初期化
        Friend Sub Initialize()
            ' ReDim(40) makes 41 slots, 0 to 40; rows live in 0 to 39 and slot 40 receives the row
            ' that the insert loops push out when they copy n into n + 1 with n = 39.
            ReDim Code(40)
            ReDim Zappi(40)
            ReDim ID(40)
            ReDim Quantity(40)
            ReDim Quantity2(40)
            ReDim OutLine(40)
            Dim i As Integer
            For i = 0 To 40
                Code(i) = ""
                Zappi(i) = ""
                ID(i) = 0
                Quantity(i) = 0.0#
                Quantity2(i) = 0.0#
                OutLine(i) = ""
            Next i
        End Sub
    End Structure
    ''' <summary>
    ''' The parent application type decides whether GetCriPrice reads wood prices from the Woody
    ''' tables and whether GetTabCriKindIndex reports wood codes as a wood tab.
    ''' </summary>
    Friend Enum geOyaApp
        eOyaZouen = 0
        eOyaDoboku = 1
    End Enum
    Friend Structure mtypOyaInfo
        Public OyaYear As Integer
        Public OyaVersion As Integer
        Public OyaApp As geOyaApp
    End Structure
    Friend gtOyaInfo As mtypOyaInfo


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '自動計算用

    Friend gsAutoCalcCondition As String
    ''' <summary>
    ''' ShowSpecialForm lets the first hidden form run its OK handler automatically only when this
    ''' string or gsAutoCalcCondition is non-empty.
    ''' </summary>
    Friend gsBookAutoCalcCondition As String
    ''' <summary>
    ''' ShowSpecialForm clears this flag before showing a form; if it is set by the time a hidden
    ''' form comes back, the form's result is set to -2 instead of 0.
    ''' </summary>
    Friend gbBookAutoCalcError As Boolean

    '自動保存用
    Friend gsBeforeValCode As String = ""
    ''' <summary>
    ''' Digit counts for automatically saved price-table codes.
    ''' </summary>
    Friend Const gnCodeKeta自動代価表 As Integer = 9
    Friend Const gnCodeKeta自動バージョン As Integer = 3
    Friend Const gnCodeKeta自動保存数 As Integer = 3

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Color設定

    Friend gcolorGridFocusForeColor As Color
    ''' <summary>
    ''' Grid editor and focus colours applied by SetGridEnabledColor when a grid is enabled and has
    ''' more than two rows.
    ''' </summary>
    Friend gcolorGridFocusBackColor As Color
    Friend gcolorGridHighlightForeColor As Color
    Friend gcolorGridHighlightBackColor As Color

    ''' <summary>
    ''' OLE colour integers set by InitColor; SetGridEnabledColor2 picks one of them per grid row
    ''' according to the kind of code in that row.
    ''' </summary>
    Friend glColorHand As Integer
    Friend glColorCri As Integer
    Friend glColorLand As Integer
    Friend glColorArrow As Integer
    Friend glColorUser As Integer
    Friend glColorKen As Integer
    Friend glColorAuto As Integer
    Friend glColorCellBackColor As Integer
    Friend glColorCellTitleBackColor As Integer
    Friend gcolorWordRed As Color
    Friend gcolorBackGray As Color
    Friend gcolorBackSoftGray As Color

#End Region

    ''' <summary>
    ''' in_oRegSpe is an alias of eSpeWindow and carries the value 4.
    ''' </summary>
    Friend Enum genumSettingType
        eSave = 1
        eTemp = 2
        eSetWIN = 3
        eSpeWindow = 4
        in_oRegSpe = eSpeWindow
    End Enum
    Friend gbStaffMode As Boolean

    ''' <summary>
    ''' The comparison mode that GetCriPriceCalc switches on when it combines the price from each
    ''' source.
    ''' </summary>
    Friend Enum genumCriUseHikaku
        eAverage = 0
        eLower = 1
        eHigher = 2
        eSekisan = 3
        eKensetu = 4
        eNotCompare = 5
    End Enum '資材用
    ''' <summary>
    ''' Selects whether GetCriPriceCalc rounds the averaged price to nearest, down or up.
    ''' </summary>
    Friend Enum genumCriRoundMethod
        eRound = 0
        eRoundDown = 1
        eRoundUp = 2
    End Enum
    ''' <summary>
    ''' Price settings for one code kind and one price slot: the comparison mode, the number n of
    ''' the Price&lt;n&gt; column to read, and a rounding rule for each of six price-size bands.
    ''' </summary>
    Structure gtypeUseCriNo
        Public eCriHikaku As genumCriUseHikaku
        Public nCriNo As Integer
        Public nCriRound() As gtypeCriUseCriRound
        Friend Structure gtypeCriUseCriRound
            Public nPos As Integer
            Public nMethod As genumCriRoundMethod
        End Structure
        Public bExpandDigit As Boolean '有効桁数を保持するか
        ''' <summary>
        ''' Init must run before nCriRound is used, because the array is Nothing until its ReDim;
        ''' the defaults are average, column Price1, no digit expansion, and round down at position
        ''' 0 in all six bands.
        ''' </summary>
        Friend Sub Init() '初期化
            eCriHikaku = genumCriUseHikaku.eAverage
            nCriNo = 1
            bExpandDigit = False
            ReDim nCriRound(5)
            Dim i As Integer
            For i = 0 To 5
                nCriRound(i).nPos = 0
                nCriRound(i).nMethod = genumCriRoundMethod.eRoundDown
            Next
        End Sub
    End Structure
    ''' <summary>
    ''' The first index is a genumUseCriKindIndex from eRoumu (0) to eHyojyun (4) and the second is
    ''' the price slot, 0 or 1; eEnd (5) is out of range, so every caller tests for eEnd before it
    ''' indexes.
    ''' </summary>
    Friend gUseCriNo(4, 1) As gtypeUseCriNo '(0 To genumUseCriKindIndex.eHyojyun, 0 To 1) As gtypeUseCriNo

    Structure gtypVariable
        Dim Key As String
        Dim Item As String
    End Structure
    Friend gtVariable() As gtypVariable
    ''' <summary>
    ''' When False, GetCriPriceCalc returns the first price unchanged and GetCriPrice sets the price
    ''' label to "".
    ''' </summary>
    Friend gbCriExistKensetu As Boolean
    Friend gbCriExistMaker As Boolean = False
    Friend gbCriExistExterior As Boolean
    Friend Structure gtypeCodeRangeDetail
        Dim Min As String
        Dim Max As String
    End Structure
    ''' <summary>
    ''' Each range pairs an inclusive Min with an exclusive Max and is compared as a string,
    ''' character by character; a short bound such as "0001" therefore matches any longer code that
    ''' begins with the same or a higher prefix below the Max.
    ''' </summary>
    Friend Structure gtypeCriCodeRangeKind
        Dim 雑費 As gtypeCodeRangeDetail
        Dim 空白行 As String
        Dim 計算式 As gtypeCodeRangeDetail
        Dim 労務 As gtypeCodeRangeDetail
        Dim 機械1 As gtypeCodeRangeDetail
        Dim 機械2 As gtypeCodeRangeDetail
        Dim 機械3 As gtypeCodeRangeDetail
        Dim 機械4 As gtypeCodeRangeDetail
        Dim 機械5 As gtypeCodeRangeDetail
        Dim 樹木1 As gtypeCodeRangeDetail
        Dim 樹木2 As gtypeCodeRangeDetail
        Dim 樹木3 As gtypeCodeRangeDetail
        Dim 樹木4 As gtypeCodeRangeDetail
        Dim 改良材1 As gtypeCodeRangeDetail
        Dim 改良材2 As gtypeCodeRangeDetail
        Dim 市場単価 As gtypeCodeRangeDetail
        Dim 標準単価1 As gtypeCodeRangeDetail
        Dim 標準単価2 As gtypeCodeRangeDetail
        Dim 標準単価3 As gtypeCodeRangeDetail
        Dim 標準単価4 As gtypeCodeRangeDetail
        Dim 費用項目 As gtypeCodeRangeDetail
        Dim 資材 As gtypeCodeRangeDetail
        Dim 新体系目次 As gtypeCodeRangeDetail
        Dim エクステリア As gtypeCodeRangeDetail
        Dim Maker As gtypeCodeRangeDetail
        Dim ユーザ設定 As gtypeCodeRangeDetail
        Dim その他1 As gtypeCodeRangeDetail
        Dim その他2 As gtypeCodeRangeDetail
        Dim その他3 As gtypeCodeRangeDetail
        Dim その他4 As gtypeCodeRangeDetail
        Dim 小計1 As String
        Dim 小計2 As String
        Dim 計1 As String
        Dim 計2 As String
        Dim 合計 As String
        Dim 総計 As String
        Dim 植栽割増費 As String
        Dim 諸雑費 As String
        Dim PackageK As String '積算時の根回し部分
        Dim PackageR As String
        Dim PackageZ As String
        Dim PackageS As String
        Dim PackageFuyou As String
        Dim HeadHosei As String
        Dim SijyouHosei As String
        Dim 諸雑費User As gtypeCodeRangeDetail
        Dim 諸雑費Stand As gtypeCodeRangeDetail
        Dim 基準単価1 As gtypeCodeRangeDetail
        Dim 基準単価2 As gtypeCodeRangeDetail
        Dim 基準単価3 As gtypeCodeRangeDetail
        Dim 基準単価4 As gtypeCodeRangeDetail
    End Structure
    ''' <summary>
    ''' Filled by InitCriCodeRange; until that runs every bound is Nothing, and the classifiers
    ''' below cannot match any range.
    ''' </summary>
    Friend gtCriCodeRange As gtypeCriCodeRangeKind

#Region "初期設定"
    ''' <summary>
    ''' Overload for callers without a book auto-calculation condition; it passes "" for that
    ''' argument.
    ''' </summary>
    Public Function ShowSpecialForm(ByRef sSpeCode As String, _
                ByRef sValCode As String, ByRef sParentCode As String, ByRef sHistory As String, _
                ByRef vArgv As Object, ByRef bVisible As Boolean, _
                ByRef bMakeVals As Boolean, ByVal sBookCondition As String) As Integer
        Return ShowSpecialForm(sSpeCode, sValCode, sParentCode, sHistory, vArgv, bVisible, bMakeVals, sBookCondition, "")
    End Function
    ''' <summary>
    ''' Returns the index in frmSpecials of the form it showed or created. A visible form is shown
    ''' modally; a hidden form may run its OK handler automatically and leaves its outcome in
    ''' gnResult.
    ''' </summary>
    Public Function ShowSpecialForm(ByRef sSpeCode As String, _
                ByRef sValCode As String, ByRef sParentCode As String, ByRef sHistory As String, _
                ByRef vArgv As Object, ByRef bVisible As Boolean, _
                ByRef bMakeVals As Boolean, ByVal sBookCondition As String, _
                ByVal sBookAutoCalcCondition As String) As Integer
        'パラメータ
        '   sSpeCode    key-IN
        '   sValCode    key-IN
        '   sParentCode key-IN
        '   sHistory    key-IN
        '   vArgv       key-IN
        Dim lNth As Integer
        Dim sSpe As String, sVal As String 'speコード*-*ｺｰﾄﾞ第2弾
        ' Records the current routine and its arguments so ShowSpeError can report where an error
        ' came from.
        gsProcName = "mdlSpe.ShowSpecialForm(" & sSpeCode & "," & sValCode & "," & sParentCode & ")"

        '起動されているSpecialIDをチェックし
        'すでにある場合、そのフォームをアクティブ
        'なければSpecialを起動する
        sSpe = sSpeCode : sVal = sValCode
        ' Works on copies, so the blanks that GetSpeCodeValCode fills in do not change the
        ' caller's ByRef special and price codes.
        Call GetSpeCodeValCode(sSpe, sVal, sHistory)

        ' GetFormNumber returns 0 when no open form has this special code, which selects the
        ' branch that creates a new one.
        lNth = GetFormNumber(sSpe)
        gbBookAutoCalcError = False
        If lNth = 0 Then
            '指定されたフォームはない
            lNth = gnSpeCount + 1
            ' frmSpecials is 1-based and slot 0 is never used; ReDim Preserve grows the array by
            ' one and keeps the forms that are already open.
            gnSpeCount = lNth
            ReDim Preserve frmSpecials(gnSpeCount)
            frmSpecials(lNth) = New FormSpe
            ' Only a newly created form receives the codes, history and conditions; a reused form
            ' keeps the ones it was opened with.
            Call frmSpecials(lNth).ShowSpecial(sSpe, sVal, sParentCode, _
                        sHistory, vArgv, bMakeVals, sBookCondition, sBookAutoCalcCondition)
        Else
            '指定されたフォームが既にある場合　
            frmSpecials(lNth).RefreshArgv(vArgv)
            ' A form that is already open gets only the new argument and the make-values flag; its
            ' codes are not reapplied.
            frmSpecials(lNth).gbMakeVals = bMakeVals
        End If

        ' TopMost is set before the modal call so the dialog stays above gfrmParent, which owns
        ' it.
        If bVisible Then
            frmSpecials(lNth).TopMost = True
            Call frmSpecials(lNth).ShowDialog(gfrmParent)


        Else
            ' Hidden mode: the form does its work without being shown, and only gnResult tells the
            ' caller the outcome.
            frmSpecials(lNth).Visible = False

            ' A book auto-calculation error raised during ShowSpecial or RefreshArgv is reported
            ' as -2 and skips the automatic OK.
            If gbBookAutoCalcError Then
                frmSpecials(lNth).gnResult = -2
            Else
                ' When the form has produced no new price code yet, its OK handler is called
                ' directly. This always happens for forms after the first; the first form needs a
                ' non-empty auto-calculation condition. For example, with lNth = 1 and both
                ' condition strings empty, no OK runs and gnResult is still 0.
                If Len(frmSpecials(lNth).gsNewValCode) = 0 Then
                    '代価が作成されていない場合、自動計算を行つて表示する
                    If lNth > 1 OrElse (lNth = 1 AndAlso (gsAutoCalcCondition <> "" OrElse _
                                gsBookAutoCalcCondition <> "")) Then
                        frmSpecials(lNth).ButtonOK_Click(frmSpecials(lNth), New System.EventArgs)
                    End If

                End If
                frmSpecials(lNth).gnResult = 0
            End If

        End If
        ' The caller uses this index to reach the form in frmSpecials, for example to read
        ' gnResult or gsNewValCode.
        ShowSpecialForm = lNth
    End Function
    ''' <summary>
    ''' Fills an empty special code or price code from the other inputs, trying each source in turn;
    ''' a later step runs only while its target is still empty. The results travel back through the
    ''' ByRef arguments.
    ''' </summary>
    Public Function GetSpeCodeValCode(ByRef sSpeCode As String, _
                        ByRef sValCode As String, ByRef sHistory As String) As String
        Dim sRet As String
        gsProcName = "mdlSpe.GetSpeCodeValCode"
        sRet = ""

        ' A price code of 120 or more characters carries the special code in characters 18 to 29
        ' (start gnCodeKeta保存代価表 = 18, length gnCodeKeta保存単価 = 12).
        If Len(sSpeCode) = 0 AndAlso Len(sValCode) >= 120 Then
            sSpeCode = Mid(sValCode, gnCodeKeta保存代価表, gnCodeKeta保存単価)
        End If
        ' Otherwise the special code is taken from characters 13 to 24 of the history string,
        ' provided the history is non-empty.
        If Len(sSpeCode) = 0 AndAlso Len(sHistory) Then
            sSpeCode = Mid(sHistory, gnCodeKeta自動保存, gnCodeKeta保存単価)
        End If
        If Len(sValCode) = 0 AndAlso Len(sHistory) Then
            ' The price code is taken from characters 38 to 54 of the history, 17 characters.
            sValCode = Mid(sHistory, 38, 17) 'bCode + gCode(20)
        End If
        ' Looks for the first price code in the table named from the special code's first three
        ' characters; for example, special "90410" is looked up in Val904, matching on the Special
        ' column.
        If Len(sValCode) = 0 Then
            sValCode = ThatsNull(gclsDbVal.ExecuteScalarString _
                        ("SELECT TOP 1 Code FROM Val" & Left(sSpeCode, 3) & " WHERE Special='" & _
                        Replace(sSpeCode, "'", "''") & "';"))
        End If
        ' Falls back to every other table whose upper-cased name is VAL followed by three digits,
        ' and stops at the first one that returns a code.
        If Len(sValCode) = 0 Then
            Dim sAllTableName() As String, i As Integer
            sAllTableName = gclsDbVal.GetDbTableNames()
            For i = 0 To sAllTableName.GetUpperBound(0)
                If UCase(sAllTableName(i)) Like "VAL###" And UCase(sAllTableName(i)) <> "VAL" & Left(sSpeCode, 3) Then
                    sValCode = ThatsNull(gclsDbVal.ExecuteScalarString _
                            ("SELECT TOP 1 Code FROM " & sAllTableName(i) & " WHERE Special='" & _
                            Replace(sSpeCode, "'", "''") & "';"))
                    If Len(sValCode) Then Exit For
                End If
            Next

        End If

        GetSpeCodeValCode = sRet
    End Function
    ''' <summary>
    ''' Linear scan of slots 1 to gnSpeCount for the first form with an equal special code; the
    ''' result stays 0 when nothing matches or no form is open.
    ''' </summary>
    Friend Function GetFormNumber(ByRef sSpeCode As String) As Integer
        Dim i As Integer
        For i = 1 To gnSpeCount
            If frmSpecials(i).gsSpeCode = sSpeCode Then
                GetFormNumber = i
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' Closes and disposes the forms from the last slot down to the first, decreasing the count as
    ''' it goes; On Error Resume Next lets the loop continue past a form that fails to close.
    ''' </summary>
    Public Sub CloseSpeForm()
        On Error Resume Next
        ' Clears the count of used-price entries together with the forms.
        mnUsePrice = 0
        Do While gnSpeCount >= 1
            frmSpecials(gnSpeCount).Close()
            frmSpecials(gnSpeCount).Dispose()
            gnSpeCount -= 1
        Loop
        ' Resetting the count and shrinking the array to slot 0 leaves the same state as before
        ' the first ShowSpecialForm, so the next form again gets index 1.
        gnSpeCount = 0
        'gnSpeCountをガベージコレクトする
        ReDim frmSpecials(0)
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Reads the level only while the cached value is 0. It stores 1 before the query, so a missing
    ''' row or a null Result still leaves 1 and the query is never repeated.
    ''' </summary>
    Public Function GetHarborLevel() As Integer
        Dim sSql As String
        gsProcName = "mdlSpe.GetHarborLevel"
        If gnHarborLevel = 0 Then
            gnHarborLevel = 1
            sSql = "SELECT TOP 1 [Result] FROM _Public WHERE [ID]=30;"
            Using dtResult As DataTable = gclsDbWork.DataTable(sSql)
                If Not dtResult Is Nothing AndAlso 0 < dtResult.Rows.Count AndAlso _
                            Not IsDBNull(dtResult.Rows(0)("Result")) Then
                    gnHarborLevel = dtResult.Rows(0)("Result")
                End If
            End Using
            ' The progress event is raised only on the call that actually reads the database.
            If gClsSpe IsNot Nothing Then gClsSpe.RaiseEventProgress(gsSpeCodeOya, "")
        End If
        Return gnHarborLevel
    End Function

    ''' <summary>
    ''' When Err holds an error number, it builds a report of time, application, special code, error
    ''' details and gsProcName, shows it, appends it to a log and hides every open special form.
    ''' </summary>
    Public Sub ShowSpeError()
        On Error Resume Next
        Dim sMsg As String, sName As String
        Dim bAppend As Boolean
        Dim sw As System.IO.StreamWriter
        If Err.Number Then
            sMsg = "日付 : " & FormatDate(Now(), "yy/MM/dd HH:mm") & vbCrLf
            sMsg = sMsg & "アプリケーション名 : " & Err.Source & vbCrLf
            sMsg = sMsg & "アプリケーションパス : " & My.Application.Info.DirectoryPath & vbCrLf
            sMsg = sMsg & "アプリケーションバージョン : " & _
                        My.Application.Info.Version.Major & "." & _
                        My.Application.Info.Version.Minor & "." & _
                        My.Application.Info.Version.Revision & vbCrLf
            sMsg = sMsg & "Special : " & gsSpeCodeOya & vbCrLf
            sMsg = sMsg & "エラー内容 : " & Err.Description & vbCrLf
            sMsg = sMsg & "エラー番号 : " & Err.Number & vbCrLf
            sMsg = sMsg & "エラー発生場所 : " & gsProcName & vbCrLf
            sMsg = sMsg & "ヘルプ コンテキスト番号 : " & Err.HelpContext & vbCrLf
            sMsg = sMsg & "ヘルプ ファイルパス : " & Err.HelpFile & vbCrLf
            sMsg = sMsg & "最後に呼び出したDLL : " & Err.LastDllError & vbCrLf

            'アーギュメントメッセージの表示
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(sMsg, MsgBoxStyle.Critical, gsTITLE)

            'iniファイル書き込み　
            sName = My.Application.Info.DirectoryPath
            ' The log file LpSpeErr.ini sits in the application folder and is written in
            ' Shift_JIS.
            If Not sName.EndsWith("\") Then sName = sName & "\"
            sName = sName & "LpSpeErr.ini"
            bAppend = False
            If System.IO.File.Exists(sName) Then
                'ＩＮＩファイル存在する場合、ファイルサイズ
                If 32000 > New System.IO.FileInfo(sName).Length Then
                    bAppend = True
                End If
            End If
            sw = New System.IO.StreamWriter(sName, bAppend, _
                        System.Text.Encoding.GetEncoding("shift_jis"))
            sw.Write(sMsg)
            sw.Close()

            Dim i As Integer
            ' Hides the forms rather than closing them, so frmSpecials and gnSpeCount stay
            ' unchanged.
            For i = 1 To gnSpeCount
                frmSpecials(i).Hide()
            Next i

            If Err.Number Then Err.Clear()
        End If

    End Sub
    ''' <summary>
    ''' Builds a SELECT column list of Price columns for the price table chosen by Index; any other
    ''' Index gives "".
    ''' </summary>
    Public Function GetSqlFindPrice(ByRef Index As Integer) As String
        On Error Resume Next
        Dim ret As String
        Dim i As Integer
        ret = ""
        '単価目次に応じて単価index番目をとり出す
        Select Case Index
            ' Cri supplies Price1 to Price10 and zero columns fill Price11 up to
            ' GetPriceFieldCnt(); for example, a count of 12 adds "0 AS Price11,0 AS Price12". The
            ' loop variable is 11 when the second loop starts.
            Case 1
                For i = 1 To 10
                    If Len(ret) Then ret = ret & ","
                    ret = ret & "Cri.Price" & i
                Next i
                For i = i To GetPriceFieldCnt()
                    If Len(ret) Then ret = ret & ","
                    ret = ret & "0 AS Price" & i
                Next
            ' Cri_Base supplies Price1 to GetPriceFieldCnt(), then zeros fill up to Price10; for
            ' example, a count of 8 adds Price9 and Price10 as zeros. Both branches therefore
            ' cover Price1 to the larger of 10 and the field count.
            Case 2
                For i = 1 To GetPriceFieldCnt()
                    If Len(ret) Then ret = ret & ","
                    ret = ret & "Cri_Base.Price" & i
                Next i
                For i = i To 10
                    If Len(ret) Then ret = ret & ","
                    ret = ret & "0 AS Price" & i
                Next
        End Select
        GetSqlFindPrice = ret
        If Err.Number Then Err.Clear()
    End Function
#End Region

    ''' <summary>
    ''' Builds a planting composite price breakdown from a base code and a calculation condition. It
    ''' then saves the result under a new code that encodes the applied options, and returns that
    ''' code, or "-1" when the base code is not found or the save fails.
    ''' </summary>
    Public Function MakePlantValData( _
                    ByVal sValCode As String, _
                    ByVal sSpeCode As String, _
                    ByVal sAutoCalcCondition As String) As String
        ' Pt holds the header row of the base code and Pw the detail rows being built; both start
        ' empty through Initialize.
        Dim Pt As ValType, Pw As ValWorkType
        ' Errors are resumed during the build; the handler switches to ErrProc just before the
        ' save transaction.
        On Error Resume Next

        Pt.Initialize()
        Pw.Initialize()

        Dim i As Integer, n As Integer
        Dim sp As String, sTable As String, s As String
        Dim sName As String = ""
        Dim sClassA As String = ""
        Dim sClassB As String = ""
        Dim cHC As Decimal, nPos As Integer, nPos2 As Integer, nZappi As Integer
        Dim sWork As String, sp2 As String
        Dim vHC(5) As Decimal
        Dim nOption As Integer, nMain As Integer, nBit As Integer
        Dim d(3) As Double
        Dim b(8) As Boolean
        Dim bOverCri2 As Boolean
        Dim sSQL As String, nSta As Integer, nEnd As Integer
        Dim bNumShoot As Boolean

        ' The table is named from the first three characters of the code; for example, a code
        ' starting "904" reads Val904.
        sTable = "Val" & Left(sValCode, 3)
        sSQL = "SELECT * FROM " & sTable & " WHERE CODE ='" & Replace(sValCode, "'", "''") & "';"
        Using rs As DataTable = gclsDbVal.DataTable(sSQL)
            ' An unknown base code returns "-1" before anything is built or written.
            If Not rs Is Nothing AndAlso 0 < rs.Rows.Count Then
                Pt.Code = ThatsNull(rs.Rows(0)("Code"))
                Pt.vName = ThatsNull(rs.Rows(0)("vName"))
                Pt.vStand = ThatsNull(rs.Rows(0)("vStand"))
                Pt.vQuite = ThatsNull(rs.Rows(0)("vQuite"))
                Pt.vUnit = ThatsNull(rs.Rows(0)("vUnit"))
                Pt.Zappi = ThatsNull(rs.Rows(0)("Zappi"))
                ' vStand2 is not read from the base row; it stays "" from Initialize and is built
                ' below from labels derived from the condition text.
                Pt.OutLine = ""
                Pt.ReCode = ThatsNull(rs.Rows(0)("ReCode"))
                Pt.UserCode = ThatsNull(rs.Rows(0)("UserCode"))
                Pt.Reference = ThatsNull(rs.Rows(0)("Reference"))
                Pt.MakeDay = ThatsNull(rs.Rows(0)("MakeDay"))
                Pt.Search1 = ThatsNull(rs.Rows(0)("Search1"))
                Pt.Search2 = ThatsNull(rs.Rows(0)("Search2"))
                Pt.Search3 = ThatsNull(rs.Rows(0)("Search3"))
                Pt.Message1 = ThatsNull(rs.Rows(0)("Message1"))
                Pt.Message2 = ThatsNull(rs.Rows(0)("Message2"))
                Pt.JPer = ThatsNullCur(rs.Rows(0)("JPer"), 0)
            Else
                MakePlantValData = "-1"
                Exit Function
            End If
        End Using

        ' Special codes 90410 and 90411 get a fixed note in Message2; for 90410 this happens only
        ' when characters 8 to 12 of the price code parse to 5 or more.
        Select Case sSpeCode
            Case "90410"
                If ThatsNullCur(Mid(sValCode, 8, 5), 0) >= 5 Then
                    If ThatsNullCur(Mid(sValCode, 8, 5), 0) < 60 Then
                        Pt.Message2 = "補植において枯木の撤去を行った場合、枯木の運搬は含まれるが処分費は別途計上すること。"
                    Else
                        Pt.Message2 = "補植において枯木の撤去を行った場合、枯木の運搬は含まれるが処分費は別途計上すること。"
                    End If
                End If
            Case "90411"
                Pt.Message2 = "移植工には､堀り取り後の埋戻し土(不足土)の材料費及び運搬費は別途計上する｡" & _
                "また低木は根巻きを含まない｡樹木運搬における運搬距離は問わない｡"
        End Select

        ' sp starts as the base code, and the option digits are appended to it to form the new
        ' code.
        sp = sValCode
        ' The last four characters of the special code select the Planttable Kind; for example,
        ' "90410" gives "0410".
        sp2 = Right$(sSpeCode, 4)
        ' Characters 7 to 12 of the price code are read as hundredths; for example, "000150" gives
        ' 1.50. cHC selects the Planttable rows for this size and the band used by operation 10.
        cHC = (ThatsNullCur(Mid$(sValCode, 7, 6), 0)) * 0.01
        sWork = ""
        bNumShoot = False

        ' d(0) to d(3) are thresholds read from the condition text as the six characters after a
        ' tag, times 0.01. The third character of the special code decides which tags are summed;
        ' for example, SM1 "000150" and SM2 "000050" give d(1) = 2.00.
        If Mid$(sSpeCode, 3, 1) = "2" Then
            d(0) = Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "GC1") + 3, 6)) * 0.01
            d(1) = (Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM1") + 3, 6)) + Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM2") + 3, 6))) * 0.01
            d(2) = Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "ME1") + 3, 6)) * 0.01
            d(3) = d(2)
        ElseIf Mid$(sSpeCode, 3, 1) = "4" Then
            ' A pile-driving code ("4" with last digit "1") folds ME1 into d(1) and d(2) and takes
            ' d(3) from LA1; the other "4" codes add LA1 to ME1 instead.
            If Right$(sSpeCode, 1) = "1" Then '杭打込工ならば
                d(0) = Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "GC1") + 3, 6)) * 0.01
                d(1) = (Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM1") + 3, 6)) + Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM2") + 3, 6)) + Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "ME1") + 3, 6))) * 0.01
                d(2) = d(1)
                d(3) = Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "LA1") + 3, 6)) * 0.01
            Else
                d(0) = Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "GC1") + 3, 6)) * 0.01
                d(1) = (Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM1") + 3, 6)) + Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM2") + 3, 6))) * 0.01
                d(2) = (Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "ME1") + 3, 6)) + Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "LA1") + 3, 6))) * 0.01
                d(3) = d(2)
            End If
        Else
            d(0) = Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "GC1") + 3, 6)) * 0.01
            d(1) = (Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM1") + 3, 6)) + Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "SM2") + 3, 6))) * 0.01
            d(2) = Val(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, "ME1") + 3, 6)) * 0.01
            d(3) = d(2)
        End If

        ' Each ID starts as its own slot number, so an option row can find the row that was
        ' originally in slot k even after inserts and deletes have moved it.
        nPos = 0
        For i = 0 To 39
            Pw.ID(i) = i
        Next

        ' The HC = 0 rows of this Kind hold per-column option data: Code holds the words that
        ' switch an option on, Disp the ClassB delimiters, and Zappi words that cancel the option.
        sSQL = "SELECT * FROM Planttable WHERE Kind = '" & Replace(sp2, "'", "''") & _
               "'AND HC = 0 ORDER BY Col,HC;"
        Dim dtMarutoha As DataTable = gclsDbVal.DataTable(sSQL)

        ' These are the rows for this exact size, in column order, so base rows fill the slots in
        ' column sequence before any option row modifies them.
        sSQL = "SELECT * FROM Planttable WHERE Kind='" & Replace(sp2, "'", "''") & _
              "' AND HC=" & cHC & " ORDER BY Col,HC;"
        Using rs1 As DataTable = gclsDbVal.DataTable(sSQL)
            If Not rs1 Is Nothing AndAlso 0 < rs1.Rows.Count Then
                For i = 0 To rs1.Rows.Count - 1
                    ' Columns 0 to 49 are base rows and columns 50 to 98 are option rows; rows
                    ' with other column numbers are ignored.
                    Dim Col As Decimal = ThatsNullNum(rs1.Rows(i)("Col"), 0)
                    If 0 <= Col AndAlso Col <= 49 Then
                        If 0 < Len(ThatsNull(rs1.Rows(i)("Code"))) Then
                            Select Case ThatsNull(rs1.Rows(i)("Code"))
                                ' A base row with Code "5" does not add a detail row; it rewrites
                                ' one position of the header's Zappi percentage list, and that
                                ' position is taken from item 3 of Number.
                                Case "5"
                                    nZappi = 1
                                    nPos2 = ThatsNullInt(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 3), 0)
                                    sName = "" : s = ""
                                    ' Appending a trailing comma makes every item, the last one
                                    ' included, end with a comma, so the scan below closes each
                                    ' item on a comma.
                                    Pt.Zappi &= IIf(Right$(Pt.Zappi, 1) = ",", "", ",")
                                    ' Marks this Zappi position as used, so a fixed row for it is
                                    ' inserted after the loop.
                                    b(nPos2) = True
                                    For n = 1 To Len(Pt.Zappi)
                                        If Mid$(Pt.Zappi, n, 1) = "," Then
                                            If nZappi = nPos2 Then
                                                If Val(sName) Then
                                                    ' A numeric old value is compounded with the new
                                                    ' one: (old + 100) × (new + 100) × 0.01 − 100; for
                                                    ' example, old 10 and new 5 give 115.5 − 100 =
                                                    ' "15.50". A non-numeric or zero old value is
                                                    ' replaced by the new one.
                                                    s = s & FormatNumericDecimal(CDbl((ThatsNullCur(sName, 0) + 100) * (ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i) _
                                                        ("Number")), 1), 0) + 100)) * 0.01 - 100, "0.00") & ","
                                                Else
                                                    s = s & FormatNumericDecimal(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), "0.00") & ","
                                                End If
                                            Else
                                                s = s & sName & ","
                                            End If
                                            nZappi = nZappi + 1
                                            sName = ""
                                        Else
                                            sName = sName & Mid$(Pt.Zappi, n, 1)
                                        End If
                                    Next
                                    ' Drops the trailing comma added before the scan.
                                    Pt.Zappi = Left$(s, Len(s) - 1)
                                ' Any other code fills the next free slot in column order, with
                                ' the Number text as its quantity.
                                Case Else
                                    Pw.Zappi(nPos) = ThatsNull(rs1.Rows(i)("Zappi"))
                                    Pw.Code(nPos) = ThatsNull(rs1.Rows(i)("Code"))
                                    Pw.Quantity(nPos) = ThatsNull(rs1.Rows(i)("Number"))
                                    Pw.OutLine(nPos) = ""
                            End Select
                            ' nPos advances for every base row that has a code, a Code "5" row
                            ' included, so such a row leaves its slot empty.
                            nPos = nPos + 1
                        End If
                    ElseIf 50 <= Col AndAlso Col <= 98 Then
                        ' Counts option rows from 1; the n-th option row owns bit n of nOption, so
                        ' the first row adds 2 and the second adds 4 when each is applied.
                        If nBit < 1 Then nBit = 1 Else nBit = nBit + 1

                        ' Only option rows whose Number contains ";" are processed; the others
                        ' still count toward nBit.
                        If InStr(ThatsNull(rs1.Rows(i)("Number")), ";") Then 'オプション有り
                            If Not (dtMarutoha Is Nothing) Then
                                For n = 0 To dtMarutoha.Rows.Count - 1
                                    ' Takes the switch words, delimiters and cancel words from the
                                    ' HC = 0 row in the same column.
                                    If ThatsNull(dtMarutoha.Rows(n)("Col")) = ThatsNull(rs1.Rows(i)("Col")) Then
                                        sClassA = ThatsNull(dtMarutoha.Rows(n)("Code"))
                                        sClassB = ThatsNull(dtMarutoha.Rows(n)("Disp"))
                                        sWork = ThatsNull(dtMarutoha.Rows(n)("Zappi"))
                                        Exit For
                                    End If
                                Next
                            End If
                            nPos2 = 0
                            ' The option applies when any switch word (up to 39, ending at the
                            ' first empty one) appears in the condition text.
                            For n = 1 To 39 'マルトハの種類
                                sName = ChooseData(sClassA, n)
                                If Len(sName) = 0 Then Exit For
                                If InStr(sAutoCalcCondition, sName) > 0 Then
                                    nPos2 = 1 '計算式のなかで記述された語を検索（一個でも見つかった時点で数量集計も行う）
                                    Exit For
                                End If
                            Next
                            If nPos2 Then
                                ' If any cancel word also appears in the condition, the whole
                                ' option row is skipped and adds no bit.
                                If Len(sWork) > 0 Then 'Class Aがある場合
                                    For n = 1 To 39 '計算式のなか再度、Class Aの選択肢を検索
                                        If Len(ChooseData(sWork, n)) = 0 Then Exit For
                                        If InStr(sAutoCalcCondition, ChooseData(sWork, n)) > 0 Then
                                            GoTo NextFor1 '見つかったら次の工種に移る
                                        End If
                                    Next
                                End If
                                ' Item 3 of Number is the 1-based original slot; the search finds
                                ' the first row whose ID is at least that slot. If no such row
                                ' exists, Exit For ends processing of all remaining rows.
                                nPos = CInt(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i) _
                                      ("Number")), 3), 0) - 1) '格納場所を決めている
                                nPos2 = 0
                                Do
                                    If Pw.ID(nPos2) >= nPos Then Exit Do
                                    nPos2 = nPos2 + 1
                                Loop While nPos2 <= 39
                                If nPos2 > 39 Then
                                    Exit For
                                End If

                                ' Item 2 of Number is the operation code that the cases below
                                ' carry out on the located row.
                                Select Case ChooseData(ThatsNull(rs1.Rows(i)("Number")), 2)
                                    Case "1"
                                        ' Replace: requires a row whose ID equals the target
                                        ' exactly, then overwrites its code, Zappi and quantity,
                                        ' taking the quantity from item 1.
                                        nPos2 = 0
                                        Do
                                            If Pw.ID(nPos2) = nPos Then Exit Do
                                            nPos2 = nPos2 + 1
                                        Loop While nPos2 <= 39
                                        If nPos2 > 39 Then
                                            Exit For
                                        End If
                                        Pw.Zappi(nPos2) = ThatsNull(rs1.Rows(i)("Zappi"))
                                        Pw.Code(nPos2) = ThatsNull(rs1.Rows(i)("Code"))
                                        Pw.Quantity(nPos2) = ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), 0)
                                        Pw.OutLine(nPos2) = ""
                                    ' Insert: rows from the found position down move one slot
                                    ' lower (row 39 moves into overflow slot 40), and the new row
                                    ' gets ID -1 so later ID searches never match it.
                                    Case "2"
                                        nPos2 = 0
                                        Do
                                            If Pw.ID(nPos2) >= nPos Then Exit Do
                                            nPos2 = nPos2 + 1
                                        Loop While nPos2 <= 39
                                        If nPos2 > 39 Then
                                            Exit For
                                        End If
                                        For n = 39 To nPos2 Step -1 '項目の挿入
                                            Pw.Zappi(n + 1) = Pw.Zappi(n)
                                            Pw.ID(n + 1) = Pw.ID(n)
                                            Pw.Code(n + 1) = Pw.Code(n)
                                            Pw.Quantity(n + 1) = Pw.Quantity(n)
                                            Pw.OutLine(n + 1) = Pw.OutLine(n)
                                        Next
                                        Pw.Zappi(nPos2) = ThatsNull(rs1.Rows(i)("Zappi"))
                                        Pw.ID(nPos2) = -1
                                        Pw.Code(nPos2) = ThatsNull(rs1.Rows(i)("Code"))
                                        Pw.Quantity(nPos2) = ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), 0)
                                        Pw.OutLine(nPos2) = ""
                                    ' Delete: the rows after the match move up one slot, and slot
                                    ' 39 is cleared with ID -1.
                                    Case "3"
                                        nPos2 = 0
                                        Do
                                            If Pw.ID(nPos2) = nPos Then Exit Do
                                            nPos2 = nPos2 + 1
                                        Loop While nPos2 <= 39
                                        If nPos2 > 39 Then
                                            Exit For
                                        End If
                                        For n = nPos2 + 1 To 39 '項目の消去
                                            Pw.Zappi(n - 1) = Pw.Zappi(n)
                                            Pw.ID(n - 1) = Pw.ID(n)
                                            Pw.Code(n - 1) = Pw.Code(n)
                                            Pw.Quantity(n - 1) = Pw.Quantity(n)
                                            Pw.OutLine(n - 1) = Pw.OutLine(n)
                                        Next
                                        Pw.Zappi(39) = ""
                                        Pw.ID(39) = -1
                                        Pw.Code(39) = ""
                                        Pw.Quantity(39) = 0.0#
                                        Pw.OutLine(39) = ""
                                    ' Always targets Zappi position 8 and treats item 1 as a
                                    ' multiplier; with a non-numeric old value, 1.1 becomes 1.1 ×
                                    ' 100 − 100 = "10.00".
                                    Case "4"
                                        nPos = 1
                                        nPos2 = 8
                                        sName = "" : s = ""
                                        Pt.Zappi &= IIf(Right$(Pt.Zappi, 1) = ",", "", ",")
                                        b(nPos2) = True
                                        For n = 1 To Len(Pt.Zappi)
                                            If Mid$(Pt.Zappi, n, 1) = "," Then
                                                If nPos = nPos2 Then
                                                    If Val(sName) Then '計算結果ならば
                                                        s = s & FormatNumericDecimal(CDbl((ThatsNullCur(sName, 0) + 100) * _
                                                            (ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), 0) * 100)) * 0.01 - 100, "0.00") & ","
                                                    Else '計算結果でないならば
                                                        s = s & FormatNumericDecimal(ThatsNullCur(ChooseData _
                                                            (ThatsNull(rs1.Rows(i)("Number")), 1), 0) * 100 - 100, "0.00") & ","
                                                    End If
                                                Else
                                                    s = s & sName & ","
                                                End If
                                                nPos = nPos + 1
                                                sName = ""
                                            Else
                                                sName = sName & Mid$(Pt.Zappi, n, 1)
                                            End If
                                        Next
                                        Pt.Zappi = Left$(s, Len(s) - 1)
                                    ' Like a Code "5" base row, but item 1 equal to "0" forces
                                    ' "0.00" at the position given by item 3.
                                    Case "5"
                                        nPos = 1
                                        nPos2 = ThatsNullInt(ChooseData(ThatsNull(rs1.Rows(i) _
                                                ("Number")), 3), 0) 'Class　Bの値
                                        sName = "" : s = ""
                                        Pt.Zappi &= IIf(Right$(Pt.Zappi, 1) = ",", "", ",")
                                        b(nPos2) = True

                                        For n = 1 To Len(Pt.Zappi)
                                            If Mid$(Pt.Zappi, n, 1) = "," Then
                                                If nPos = nPos2 Then
                                                    If ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1) = "0" Then
                                                        s = s & "0.00,"
                                                    ElseIf Val(sName) Then
                                                        s = s & FormatNumericDecimal(CDbl((ThatsNullCur(sName, 0) + 100) * _
                                                            (ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), 0) + 100)) * 0.01 - 100, "0.00") & ","
                                                    Else
                                                        s = s & FormatNumericDecimal(ChooseData(ThatsNull _
                                                            (rs1.Rows(i)("Number")), 1), "0.00") & ","
                                                    End If
                                                Else
                                                    s = s & sName & ","
                                                End If
                                                nPos = nPos + 1
                                                sName = ""
                                            Else
                                                sName = sName & Mid$(Pt.Zappi, n, 1)
                                            End If
                                        Next
                                        Pt.Zappi = Left$(s, Len(s) - 1)
                                    ' Scale check: no size below 0.02 qualifies; otherwise the
                                    ' size band picks d(0) below 0.05, d(1) below 0.6, d(2) below
                                    ' 3 and d(3) above that, and the row applies when item 4 ≤ d <
                                    ' item 5. For example, a size of 1.5 with d(2) = 2.0 and
                                    ' bounds 1 and 3 applies.
                                    Case "10" '施工規模の設定
                                        sClassA = ""
                                        ' The three branches on the special code's third character
                                        ' run the same test.
                                        Select Case Mid(sSpeCode, 3, 1)
                                            Case "2", "6"
                                                If cHC >= 0.02 Then
                                                    If cHC < 0.05 Then
                                                        If d(0) >= CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 4), 0)) And _
                                                            d(0) < CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 5), 0)) Then
                                                            sClassA = "YES"
                                                        End If
                                                    ElseIf cHC < 0.6 Then
                                                        If d(1) >= CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 4), 0)) And _
                                                            d(1) < CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 5), 0)) Then
                                                            sClassA = "YES"
                                                        End If
                                                    ElseIf cHC < 3 Then
                                                        If d(2) >= CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 4), 0)) And _
                                                            d(2) < CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 5), 0)) Then
                                                            sClassA = "YES"
                                                        End If
                                                    Else
                                                        If d(3) >= CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 4), 0)) And _
                                                            d(3) < CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 5), 0)) Then
                                                            sClassA = "YES"
                                                        End If
                                                    End If
                                                End If
                                            Case "4"
                                                If cHC >= 0.02 Then
                                                    If cHC < 0.05 Then
                                                        If d(0) >= CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 4), 0)) And _
                                                            d(0) < CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 5), 0)) Then
                                                            sClassA = "YES"
                                                        End If
                                                    ElseIf cHC < 0.6 Then
                                                        If d(1) >= CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 4), 0)) And _
                                                            d(1) < CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 5), 0)) Then
                                                            sClassA = "YES"
                                                        End If
                                                    ElseIf cHC < 3 Then
                                                        If d(2) >= CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 4), 0)) And _
                                                            d(2) < CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 5), 0)) Then
                                                            sClassA = "YES"
                                                        End If
                                                    Else
                                                        If d(3) >= CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 4), 0)) And _
                                                            d(3) < CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 5), 0)) Then
                                                            sClassA = "YES"
                                                        End If
                                                    End If
                                                End If
                                            Case Else
                                                If cHC >= 0.02 Then
                                                    If cHC < 0.05 Then
                                                        If d(0) >= CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 4), 0)) And _
                                                            d(0) < CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 5), 0)) Then
                                                            sClassA = "YES"
                                                        End If
                                                    ElseIf cHC < 0.6 Then
                                                        If d(1) >= CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 4), 0)) And _
                                                            d(1) < CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 5), 0)) Then
                                                            sClassA = "YES"
                                                        End If
                                                    ElseIf cHC < 3 Then
                                                        If d(2) >= CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 4), 0)) And _
                                                            d(2) < CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 5), 0)) Then
                                                            sClassA = "YES"
                                                        End If
                                                    Else
                                                        If d(3) >= CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 4), 0)) And _
                                                            d(3) < CDbl(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 5), 0)) Then
                                                            sClassA = "YES"
                                                        End If
                                                    End If
                                                End If
                                        End Select
                                        ' A scale row that does not apply is skipped whole, adding
                                        ' no bit and no label.
                                        If Len(sClassA) = 0 Then Continue For
                                        If sClassA <> "YES" Then
                                            GoTo NextPlant
                                        End If
                                        ' Appending "施工規模" to the condition lets later option rows
                                        ' match on it; sAutoCalcCondition is ByVal, so the
                                        ' caller's string stays as it was.
                                        b(8) = True
                                        sAutoCalcCondition = sAutoCalcCondition & "施工規模"

                                        ' Compounds item 1 into Zappi position 8 with the same
                                        ' formula as the Code "5" base rows.
                                        nPos = 1 : nPos2 = 8
                                        sName = "" : s = ""
                                        Pt.Zappi &= IIf(Right$(Pt.Zappi, 1) = ",", "", ",")
                                        b(nPos2) = True
                                        For n = 1 To Len(Pt.Zappi)
                                            If Mid$(Pt.Zappi, n, 1) = "," Then
                                                If nPos = nPos2 Then
                                                    If Val(sName) Then
                                                        s = s & FormatNumericDecimal(CDbl((ThatsNullCur(sName, 0) + 100) * (ThatsNullCur(ChooseData(ThatsNull _
                                                            (rs1.Rows(i)("Number")), 1), 0) + 100)) * 0.01 - 100, "0.00") & ","
                                                    Else
                                                        s = s & FormatNumericDecimal(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), "0.00") & ","
                                                    End If
                                                Else
                                                    s = s & sName & ","
                                                End If
                                                nPos = nPos + 1
                                                sName = ""
                                            Else
                                                sName = sName & Mid$(Pt.Zappi, n, 1)
                                            End If
                                        Next
                                        Pt.Zappi = Left$(s, Len(s) - 1)

                                        ' The destination of the scale row comes from item 6 of
                                        ' Number, not item 3.
                                        nPos = CInt(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i) _
                                                ("Number")), 6), 0) - 1) '格納場所を決めている
                                        nPos2 = 0
                                        Do
                                            If Pw.ID(nPos2) >= nPos Then Exit Do
                                            nPos2 = nPos2 + 1
                                        Loop While nPos2 <= 39
                                        If nPos2 > 39 Then
                                            Exit For
                                        End If

                                        ' Overwrites the first row whose ID is at least the
                                        ' target; the quantity is scaled by 0.01 when item 2 of
                                        ' Disp, converted to narrow characters, is "%".
                                        Pw.Zappi(nPos2) = ThatsNull(rs1.Rows(i)("Zappi"))
                                        Pw.Code(nPos2) = ThatsNull(rs1.Rows(i)("Code"))
                                        'Class Aの単位が１の場合と、0.01の場合がある
                                        Pw.Quantity(nPos2) = ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), 0) * _
                                            IIf(StrConv(ThatsNull(ChooseData(ThatsNull(rs1.Rows(i)("Disp")), 2)), _
                                                VbStrConv.Narrow) = "%", 0.01, 1)
                                        Pw.OutLine(nPos2) = ""
                                        '必要歩掛りを計算文字列に繰り入れ
                                        Dim sDisp As String = ThatsNull(rs1.Rows(i)("Disp"))
                                        ' The text between the square brackets of Disp becomes the
                                        ' label appended to vStand2; for example, "abc[X1]" gives
                                        ' "X1".
                                        If InStr(sDisp, "[") Then
                                            sClassA = Mid$(sDisp, InStr(sDisp, "[") + 1, InStr(sDisp, "]") - InStr(sDisp, "[") - 1)
                                        Else
                                            sClassA = ""
                                        End If
                                    ' Adds item 1 to the quantity of the row with ID nPos; nPos is
                                    ' not recomputed here and still holds the target found above.
                                    Case "21"
                                        nPos2 = 0
                                        Do
                                            If Pw.ID(nPos2) = nPos Then Exit Do
                                            nPos2 = nPos2 + 1
                                        Loop While nPos2 <= 39
                                        If nPos2 > 39 Then
                                            Exit For
                                        End If
                                        Pw.Quantity(nPos2) = Pw.Quantity(nPos2) + ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), 0)
                                    ' Multiplies that row's quantity by item 1 and rounds the
                                    ' result to four decimals.
                                    Case "22"
                                        nPos2 = 0
                                        Do
                                            If Pw.ID(nPos2) = nPos Then Exit Do
                                            nPos2 = nPos2 + 1
                                        Loop While nPos2 <= 39
                                        If nPos2 > 39 Then
                                            Exit For
                                        End If
                                        Pw.Quantity(nPos2) = RoundCur2(Pw.Quantity(nPos2) * ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), 0), 4)
                                    ' Finds the first switch word present in the condition; each
                                    ' word passed over adds another bit to nOption, so the choice
                                    ' is part of the code. For example, words A, B, C with only C
                                    ' present add two extra bits.
                                    Case "25"
                                        For n = 1 To 39
                                            If InStr(sAutoCalcCondition, ChooseData(sClassA, n)) > 0 Then Exit For
                                            nOption = CInt(nOption + 2 ^ nBit)
                                            nBit = nBit + 1
                                        Next
                                        ' Item n + 2 of Number is the rate for the chosen word,
                                        ' and item n of Code is its replacement code.
                                        sName = ChooseData(ThatsNull(rs1.Rows(i)("Number")), n + 2)
                                        sClassA = ChooseData(sClassA, n)
                                        ' nPos2 still holds the slot found by the ID search above.
                                        If nPos2 > 0 And Len(ChooseData(ThatsNull(rs1.Rows(i)("Code")), n)) > 0 Then
                                            Pw.Code(nPos2) = ChooseData(ThatsNull(rs1.Rows(i)("Code")), n)
                                            Pw.Quantity(nPos2) = ThatsNullCur(sName, 0)
                                        End If
                                        ' A Zappi list of 1-based slots, other than "99",
                                        ' multiplies each listed row's quantity by the rate; an
                                        ' empty Zappi folds the rate into Zappi position 8
                                        ' instead.
                                        If Len(ThatsNull(rs1.Rows(i)("Zappi"))) > 0 Then
                                            If ThatsNull(rs1.Rows(i)("Zappi")) <> "99" Then
                                                For n = 1 To 40
                                                    If Len(ChooseData(ThatsNull(rs1.Rows(i)("Zappi")), n)) = 0 Then Exit For
                                                    nPos = CInt(ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Zappi")), n), 0) - 1)
                                                    nPos2 = 0
                                                    Do
                                                        If Pw.ID(nPos2) = nPos Then
                                                            Pw.Quantity(nPos2) = Pw.Quantity(nPos2) * ThatsNullCur(sName, 0)
                                                            Exit Do
                                                        End If
                                                        nPos2 = nPos2 + 1
                                                    Loop While nPos2 <= 39
                                                Next
                                            End If
                                        Else
                                            Dim sRate As String = sName
                                            nPos = 1 : nPos2 = 8
                                            sName = "" : s = ""
                                            Pt.Zappi &= IIf(Right$(Pt.Zappi, 1) = ",", "", ",")
                                            b(nPos2) = True
                                            For n = 1 To Len(Pt.Zappi)
                                                If Mid$(Pt.Zappi, n, 1) = "," Then
                                                    If nPos = nPos2 Then
                                                        If ThatsNullNum(sName, 0) <> 0 Then
                                                            s = s & FormatNumericDecimal(CDbl((ThatsNullCur(sName, 0) + 100) * _
                                                                (ThatsNullCur(sRate, 0) * 100)) * 0.01 - 100, "0.00") & ","
                                                        Else
                                                            s = s & FormatNumericDecimal(ThatsNullCur(sRate, 0) * 100 - 100, "0.00") & ","
                                                        End If
                                                    Else
                                                        s = s & sName & ","
                                                    End If
                                                    nPos = nPos + 1
                                                    sName = ""
                                                Else
                                                    sName = sName & Mid$(Pt.Zappi, n, 1)
                                                End If
                                            Next
                                            Pt.Zappi = Left$(s, Len(s) - 1)
                                        End If
                                        ' Appending the first code item lets later option rows
                                        ' match on it.
                                        sAutoCalcCondition = sAutoCalcCondition & ChooseData(ThatsNull(rs1.Rows(i)("Code")), 1)
                                    ' Operations 100 and 101 only store the stepped-quantity
                                    ' parameters: the base limit and base quantity, then the step
                                    ' size and the step increment.
                                    Case "100"
                                        vHC(1) = ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 3), 0)
                                        vHC(2) = ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), 0)
                                        sClassA = ""
                                    Case "101"
                                        vHC(3) = ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 3), 0)
                                        vHC(4) = ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), 0)
                                        sClassA = ""
                                    ' Reads the number between switch words 1 and 2 in the
                                    ' condition. At or below the limit the base quantity applies;
                                    ' above it, each started step adds the increment. For example,
                                    ' limit 10, base 2, step 5, increment 1 and value 23 give 5.
                                    Case "102"
                                        vHC(0) = ThatsNullCur(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sClassA, 1)) + Len(ChooseData(sClassA, 1)), _
                                            InStr(sAutoCalcCondition, ChooseData(sClassA, 2)) - InStr(sAutoCalcCondition, ChooseData(sClassA, 1)) - Len(ChooseData(sClassA, 1))), 0)
                                        If vHC(0) <= vHC(1) Then
                                            vHC(5) = vHC(2)
                                        Else
                                            vHC(5) = vHC(2)
                                            vHC(0) = vHC(0) - vHC(1)
                                            Do While vHC(0) > 0
                                                vHC(5) = vHC(5) + vHC(4)
                                                vHC(0) = vHC(0) - vHC(3)
                                            Loop
                                        End If
                                        ' If no row has ID nPos, the row is skipped before
                                        ' NextPlant, so it adds no label and no bit.
                                        nPos2 = 0
                                        Do
                                            If Pw.ID(nPos2) = nPos Then Exit Do
                                            nPos2 = nPos2 + 1
                                        Loop While nPos2 <= 39
                                        If nPos2 > 39 Then
                                            Continue For
                                        End If
                                        Pw.Quantity(nPos2) = vHC(5)
                                        ' The value times 100 becomes nMain, which replaces part
                                        ' of the new code; for example, 23 gives 2300.
                                        nMain = CInt(RoundCur2(ThatsNullNum(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sClassA, 1)) + Len(ChooseData(sClassA, 1)), _
                                            InStr(sAutoCalcCondition, ChooseData(sClassA, 2)) - InStr(sAutoCalcCondition, ChooseData(sClassA, 1)) - Len(ChooseData(sClassA, 1))), 0) * 100, 0))
                                        ' The label runs from the first switch word through the
                                        ' first two characters of the second one.
                                        sClassA = Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sClassA, 1)), InStr(sAutoCalcCondition, ChooseData(sClassA, 2)) - InStr(sAutoCalcCondition, ChooseData(sClassA, 1)) + 2)
                                    ' Reads the distance like operation 102; when none of "8t",
                                    ' "4t" or "2t" is in the condition, "8t" is appended so later
                                    ' rows see that default.
                                    Case "105"
                                        vHC(0) = ThatsNullCur(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sClassA, 1)) + Len(ChooseData(sClassA, 1)), _
                                            InStr(sAutoCalcCondition, ChooseData(sClassA, 2)) - InStr(sAutoCalcCondition, ChooseData(sClassA, 1)) - Len(ChooseData(sClassA, 1))), 0)
                                        nMain = CInt(RoundCur2(vHC(0) * 100, 0))
                                        sClassA = Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sClassA, 1)), InStr(sAutoCalcCondition, ChooseData(sClassA, 2)) - InStr(sAutoCalcCondition, ChooseData(sClassA, 1)) + 2)
                                        If InStr(sAutoCalcCondition, "8t") + InStr(sAutoCalcCondition, "4t") + InStr(sAutoCalcCondition, "2t") = 0 Then
                                            sAutoCalcCondition = sAutoCalcCondition & "8t"
                                        End If
                                    ' A zero distance is treated as 1, and the label gets a
                                    ' prefix. The row code is taken from the first HC > 0 row of
                                    ' the same Kind and column, in ascending HC, whose item 1 is
                                    ' at least the distance.
                                    Case "106"
                                        If vHC(0) = 0 Then
                                            vHC(0) = 1
                                            nMain = 1
                                            sClassA = "運搬1㎞ " & sClassA
                                        End If
                                        sSQL = "SELECT * FROM PlantTable WHERE Kind ='" & Replace(ThatsNull(rs1.Rows(i)("Kind")), "'", "''") & _
                                            "' AND COL = " & ThatsNull(rs1.Rows(i)("Col")) & " AND HC > 0 ORDER BY HC;"
                                        Using dtHC As DataTable = gclsDbVal.DataTable(sSQL)
                                            If Not dtHC Is Nothing AndAlso 0 < dtHC.Rows.Count Then
                                                For n = 0 To dtHC.Rows.Count - 1
                                                    If vHC(0) <= Val(ChooseData(ThatsNull(dtHC.Rows(n)("Number")), 1)) Then
                                                        Pw.Code(nPos2) = dtHC.Rows(n)("Code")
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End Using
                                        ' The label goes in front of any existing vStand2 text
                                        ' unless vStand2 already contains it.
                                        If Len(Pt.vStand2) = 0 Then
                                            Pt.vStand2 = sClassA
                                        ElseIf InStr(Pt.vStand2, sClassA) = 0 Then
                                            Pt.vStand2 = sClassA & " " & Pt.vStand2
                                        End If
                                        sClassA = ""
                                    ' Sets the quantity to 1000 divided by item 1, rounded to two
                                    ' decimals; for example, 400 gives 2.5.
                                    Case "107"
                                        vHC(2) = ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), 0)
                                        Pw.Quantity(nPos2) = ThatsNullCur(RoundCur2(1000 / vHC(2), 2), 0)
                                        sClassA = ""
                                    ' Reads the value between the switch words and replaces
                                    ' nOption with that value times 100; the bit at NextPlant is
                                    ' added afterwards.
                                    Case "110"
                                        vHC(0) = ThatsNullCur(Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sClassA, 1)) + Len(ChooseData(sClassA, 1)), _
                                            InStr(sAutoCalcCondition, ChooseData(sClassA, 2)) - InStr(sAutoCalcCondition, ChooseData(sClassA, 1)) - Len(ChooseData(sClassA, 1))), 0)
                                        nOption = CInt(RoundCur2(vHC(0) * 100, 0))
                                        sClassA = Mid$(sAutoCalcCondition, InStr(sAutoCalcCondition, ChooseData(sClassA, 1)), InStr(sAutoCalcCondition, ChooseData(sClassA, 2)) - InStr(sAutoCalcCondition, ChooseData(sClassA, 1)) + 2)
                                    ' Items 4 to 23 of Number are ascending upper bounds. The
                                    ' first one at or above the value picks Disp item n + 1 as the
                                    ' code, and the quantity is vQuite divided by item 1, rounded
                                    ' to two decimals.
                                    Case "111"
                                        sClassA = ""
                                        If vHC(0) = 0 Then
                                            vHC(0) = 1 : nOption = 1
                                        End If
                                        For n = 1 To 20
                                            If vHC(0) <= Val(ChooseData(ThatsNull(rs1.Rows(i)("Number")), n + 3)) Then
                                                sClassA = ChooseData(ThatsNull(rs1.Rows(i)("Disp")), 1) & sClassA
                                                Pw.Code(nPos2) = ChooseData(ThatsNull(rs1.Rows(i)("Disp")), n + 1)
                                                Pw.Quantity(nPos2) = ThatsNullCur(RoundCur2(ThatsNullCur(Pt.vQuite, 0) / _
                                                    ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), 0), 2), 0)
                                                Exit For
                                            End If
                                        Next
                                        If Len(Pt.vStand2) = 0 Then
                                            Pt.vStand2 = sClassA
                                        ElseIf InStr(Pt.vStand2, sClassA) = 0 Then
                                            Pt.vStand2 = sClassA & " " & Pt.vStand2
                                        End If
                                        sClassA = ""
                                    ' Operations 112 and 113 read one number each between the
                                    ' ClassB delimiters; a delimiter pair that is missing or out
                                    ' of order gives 0.
                                    Case "112"
                                        nSta = InStr(sAutoCalcCondition, ChooseData(sClassB, 1)) + Len(ChooseData(sClassB, 1))
                                        nEnd = InStr(nSta, sAutoCalcCondition, ChooseData(sClassB, 2))
                                        If nEnd > nSta Then
                                            vHC(0) = ThatsNullCur(Mid$(sAutoCalcCondition, nSta, nEnd - nSta), 0)
                                        Else
                                            vHC(0) = 0
                                        End If
                                        ' The label is formed as ClassA item 1, then the value,
                                        ' then ClassA item 2.
                                        sClassA = ChooseData(sClassA, 1) & vHC(0) & ChooseData(sClassA, 2)
                                    Case "113"
                                        nSta = InStr(sAutoCalcCondition, ChooseData(sClassB, 1)) + Len(ChooseData(sClassB, 1))
                                        nEnd = InStr(nSta, sAutoCalcCondition, ChooseData(sClassB, 2))
                                        If nEnd > nSta Then
                                            vHC(1) = ThatsNullCur(Mid$(sAutoCalcCondition, nSta, nEnd - nSta), 0)
                                        Else
                                            vHC(1) = 0
                                        End If
                                        sClassA = ChooseData(sClassA, 1) & vHC(1) & ChooseData(sClassA, 2)
                                    ' The quantity is vQuite × (first + second value) × item 1,
                                    ' rounded to four decimals, and nMain packs both values; for
                                    ' example, 3 and 2 give nMain 30200.
                                    Case "114"
                                        vHC(2) = ThatsNullCur(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 1), 0)
                                        Pw.Quantity(nPos2) = ThatsNullCur(RoundCur2(ThatsNullCur(Pt.vQuite, 0) * (vHC(0) + vHC(1)) * vHC(2), 4), 0)
                                        nMain = CInt(vHC(0) * 10000 + vHC(1) * 100)
                                        ' Suppresses the two-decimal rounding of CheckValWorkQuant
                                        ' for this result.
                                        bNumShoot = True
                                    Case "999"
                                        sClassA = ""
                                End Select
' Every applied option row that has an operation code adds its label to vStand2 unless vStand2
' already contains it; an empty label is never appended to existing text, because InStr finds ""
' at position 1.
NextPlant:
                                If Len(ChooseData(ThatsNull(rs1.Rows(i)("Number")), 2)) > 0 Then
                                    'すでに 'vStand2'に計算文字列が入っていることがあるので追加する
                                    If Len(Pt.vStand2) = 0 Then
                                        Pt.vStand2 = sClassA
                                    ElseIf InStr(Pt.vStand2, sClassA) = 0 Then
                                        Pt.vStand2 = Pt.vStand2 & " " & sClassA
                                    End If
                                End If
                                ' Sets this option row's own bit, so the set of applied rows is
                                ' encoded in the new code.
                                nOption = CInt(nOption + 2 ^ nBit)
                            End If
                        End If
                    End If
NextFor1:
                Next
            End If
        End Using
        ' dtMarutoha is created outside a Using block, so it is disposed here by hand.
        dtMarutoha.Dispose() : dtMarutoha = Nothing

        ' Renumbers every ID to its slot + 1, and from the bottom finds the last row with a code
        ' of at least 15 characters or a prefix above "0000002000"; the fixed rows go after it.
        nPos = 999
        For i = 39 To 0 Step -1
            Pw.ID(i) = i + 1
            If nPos = 999 Then
                If 15 <= Len(Pw.Code(i)) Then
                    nPos = i
                ElseIf Left$(Pw.Code(i), gnCodeKeta積算資料) > "0000002000" Then
                    nPos = i
                End If
            End If
        Next
        ' With no such row, nPos remains 999 and is clamped to 37, like any higher value, to keep
        ' room for the inserts.
        If nPos > 37 Then nPos = 37
        ' Each Zappi position 2 to 8 marked in b adds a row with code position + 2 and quantity 1;
        ' for example, position 8 gives "0000000010", the marker tested below.
        For i = 2 To 8

            If b(i) = True Then
                For n = 39 To (nPos + 1) Step -1
                    Pw.Zappi(n + 1) = Pw.Zappi(n)
                    Pw.Code(n + 1) = Pw.Code(n)
                    Pw.Quantity(n + 1) = Pw.Quantity(n)
                    Pw.OutLine(n + 1) = Pw.OutLine(n)
                Next

                Pw.Zappi(nPos + 1) = ""
                Pw.Code(nPos + 1) = FormatPaddingZero(i + 2, "0000000000")
                Pw.Quantity(nPos + 1) = 1.0#
                Pw.OutLine(nPos + 1) = ""
                nPos = nPos + 1
            End If
        Next i

        ' Makes room for three rows after nPos; each pass shifts the rows down by one, and
        ' anything pushed past slot 40 is lost.
        If nPos > 38 Then nPos = 38

        For i = 1 To 3

            For n = 39 To (nPos + 1) Step -1
                Pw.Zappi(n + 1) = Pw.Zappi(n)
                Pw.Code(n + 1) = Pw.Code(n)
                Pw.Quantity(n + 1) = Pw.Quantity(n)
                Pw.OutLine(n + 1) = Pw.OutLine(n)

            Next
        Next

        ' The fixed rows use the codes that InitCriCodeRange assigns to 諸雑費, 計1 and 空白行;
        ' CheckValWorkQuant stops at the "0000000001" row.
        Pw.Zappi(nPos + 1) = "" : Pw.Code(nPos + 1) = "0000000003" : Pw.Quantity(nPos + 1) = 1
        Pw.OutLine(nPos + 1) = ""

        Pw.Zappi(nPos + 2) = "" : Pw.Code(nPos + 2) = "0000000001" : Pw.Quantity(nPos + 2) = 0
        Pw.OutLine(nPos + 2) = ""

        Pw.Zappi(nPos + 3) = "" : Pw.Code(nPos + 3) = "0000000100" : Pw.Quantity(nPos + 3) = 0
        Pw.OutLine(nPos + 3) = ""

        ' Removes single-quantity expense rows before the code is composed.
        Call ValOneErase(False, Pw)
        sTable = "Val" & Left(sp, 3)

        ' Both forms give 35 characters when the option number fits. For example, a 12-character
        ' sp and nOption 10 give 23 digits. Otherwise nMain takes 6 digits and nOption takes 29 −
        ' 12 = 17, since Len(sp) is read before the append.
        If nMain = 0 Then
            sp = sp & FormatPaddingZero(nOption, StrDup(gnCodeKeta代価表SpeMadeMin - Len(sp), "0"))
        Else
            sp = sp & FormatPaddingZero(nMain, "000000") & FormatPaddingZero(nOption, StrDup(29 - Len(sp), "0"))
        End If

        ' When the new code already exists, its JPer (if non-empty) and its positive Quantity2
        ' values are carried over.
        sSQL = "SELECT JPer FROM " & sTable & " WHERE Code='" & Replace(sp, "'", "''") & "';"

        Using dtValCode As DataTable = gclsDbVal.DataTable(sSQL)
            If Not dtValCode Is Nothing AndAlso 0 < dtValCode.Rows.Count Then
                If 0 < Len(ThatsNull(dtValCode.Rows(0)(0))) Then
                    Pt.JPer = ThatsNullCur(dtValCode.Rows(0)(0), 0)
                End If
                bOverCri2 = False
                sSQL = "SELECT [ID],[Code],[Quantity2] FROM  " & sTable & _
                    "s WHERE ValCode = '" & Replace(sp, "'", "''") & "' ORDER BY [ID];"
                ' Quantity2 values are copied by row position in ID order, not matched by code.
                Using dtValSpe As DataTable = gclsDbVal.DataTable(sSQL)
                    If Not dtValSpe Is Nothing AndAlso 0 < dtValSpe.Rows.Count Then
                        For i = 0 To dtValSpe.Rows.Count - 1
                            If 0 < ThatsNullCur(dtValSpe.Rows(i)("Quantity2"), 0) Then
                                bOverCri2 = True
                                Pw.Quantity2(i) = ThatsNullCur(dtValSpe.Rows(i)("Quantity2"), 0)
                            End If
                        Next
                    End If
                End Using
            End If
        End Using
        ' Rounds quantities in the labour and 15-character ranges to two decimals unless operation
        ' 114 ran.
        If bNumShoot = False Then
            Call CheckValWorkQuant(Pw)
        End If

        ' The marker row "0000000010" triggers a restructuring of the Zappi list and the rows for
        ' the market correction.
        Dim bSijyouHosei As Boolean = False
        For i = 0 To 39
            If Pw.Code(i) = "0000000010" Then bSijyouHosei = True
        Next

        If bSijyouHosei Then
            ' The eighth item moves to the end and is replaced by "0.00", followed by ";" and the
            ' SijyouHosei code; for example, "a,b,c,d,e,f,g,h" becomes
            ' "a,b,c,d,e,f,g,0.00,h;0000000099".
            Dim buf() As String = Pt.Zappi.Split(","c)
            Dim strBefore As String = "", strKai As String = "", strAfter As String = ""
            For i = 0 To buf.Length - 1
                Select Case i
                    Case 0
                        strBefore = strBefore & "," & buf(i)
                        strAfter = buf(i)
                    Case 7
                        strBefore = strBefore & ",0.00"
                        strKai = buf(i)
                    Case Else
                        strBefore = strBefore & "," & buf(i)
                End Select
            Next

            Pt.Zappi = strBefore.Substring(1) & "," & strKai & ";" & gtCriCodeRange.SijyouHosei

            For i = 0 To 39
                If Pw.Code(i) = "0000000010" Then Pw.Code(i) = gtCriCodeRange.SijyouHosei
                ' Rows tied to Zappi position 8 now point to the moved item, numbered one past the
                ' original count; for example, with 8 items they point to 9.
                If Pw.Zappi(i) = "8" Then Pw.Zappi(i) = CType(buf.Length + 1, String)
            Next i

            ' When the first Zappi item is zero or non-numeric, the first 諸雑費 row is removed and
            ' the rows below it move up.
            If ThatsNullNum(strAfter, 0) = 0 Then
                For i = 0 To 39
                    If Pw.Code(i) = gtCriCodeRange.諸雑費 Then
                        Dim j As Integer
                        For j = i + 1 To 39
                            Pw.Code(j - 1) = Pw.Code(j)
                            Pw.Zappi(j - 1) = Pw.Zappi(j)
                            Pw.Quantity(j - 1) = Pw.Quantity(j)
                            Pw.Quantity2(j - 1) = Pw.Quantity2(j)
                            Pw.OutLine(j - 1) = Pw.OutLine(j)
                        Next
                        Pw.Code(39) = ""
                        Pw.Zappi(39) = ""
                        Pw.Quantity(39) = 0
                        Pw.Quantity2(39) = 0
                        Pw.OutLine(39) = ""
                        Exit For
                    End If
                Next
            End If
        End If

        ' The header and detail rows for the code are deleted and rewritten in one transaction, so
        ' repeating the same input replaces rather than duplicates.
        ' A failure in the save goes to ErrProc, which rolls it back and returns "-1".
        On Error GoTo ErrProc
        ' Clears the handle's stored error so the check after the inserts sees only errors from
        ' this save.
        gclsDbVal.ClearErr()
        gclsDbVal.BeginTrans()
        gclsDbVal.Execute("DELETE * FROM " & sTable & " WHERE Code = '" & Replace(sp, "'", "''") & "';")

        gclsDbVal.AddNew(sTable)
        ' The new code is saved with an empty Special value.
        gclsDbVal.AddData("Special", "")
        gclsDbVal.AddData("Code", sp)
        gclsDbVal.AddData("vName", Pt.vName)
        gclsDbVal.AddData("vStand", Pt.vStand)
        gclsDbVal.AddData("vQuite", Pt.vQuite)
        gclsDbVal.AddData("vUnit", Pt.vUnit)
        gclsDbVal.AddData("Zappi", Pt.Zappi)
        gclsDbVal.AddData("outLine", Pt.OutLine)
        gclsDbVal.AddData("ReCode", Pt.ReCode)
        gclsDbVal.AddData("UserCode", Pt.UserCode)
        gclsDbVal.AddData("Reference", Pt.Reference)
        gclsDbVal.AddData("MakeDay", Pt.MakeDay)
        gclsDbVal.AddData("Search1", Pt.Search1)
        gclsDbVal.AddData("Search2", Pt.Search2)
        gclsDbVal.AddData("Search3", Pt.Search3)
        gclsDbVal.AddData("vStand2", Pt.vStand2)
        gclsDbVal.AddData("Message1", Pt.Message1)
        gclsDbVal.AddData("Message2", Pt.Message2)
        ' A negative JPer is written as an empty value.
        gclsDbVal.AddData("Jper", IIf(Pt.JPer >= 0.0, Pt.JPer, ""))
        gclsDbVal.AddUpdate()
        gclsDbVal.Execute("DELETE * FROM " & sTable & "s WHERE ValCode = '" & Replace(sp, "'", "''") & "';")

        ' Only slots with a code are written; each ID is the slot number + 1 set by the
        ' renumbering, because the later shifts move codes but not IDs.
        For i = 0 To 39
            If (Pw.Code(i)).Length > 0 Then
                gclsDbVal.AddNew(sTable & "s")
                gclsDbVal.AddData("ValCode", sp)
                gclsDbVal.AddData("Zappi", Pw.Zappi(i))
                gclsDbVal.AddData("ID", Pw.ID(i))
                gclsDbVal.AddData("Code", Pw.Code(i))
                gclsDbVal.AddData("Quantity", Pw.Quantity(i))
                gclsDbVal.AddData("OutLine", Pw.OutLine(i))
                ' The Quantity2 column is written only when the existing code had a positive
                ' Quantity2.
                If bOverCri2 Then
                    gclsDbVal.AddData("Quantity2", Pw.Quantity2(i))
                End If
                gclsDbVal.AddUpdate()
            End If

        Next
        ' A failed insert is kept for GetLastErrNumber instead of raised, so it is raised here.
        If gclsDbVal.GetLastErrNumber <> 0 Then Err.Raise(gclsDbVal.GetLastErrNumber, , gclsDbVal.GetLastErrDescription)
        gclsDbVal.CommitTrans()
        Pt.Code = sp
        MakePlantValData = sp
        Exit Function
ErrProc:
        gclsDbVal.Rollback()
        MsgBox("保存できませんでした。" & vbCrLf & Err.Description, , "確認メッセージ")
        Err.Clear()
        MakePlantValData = "-1" : Exit Function
    End Function
    ''' <summary>
    ''' Scans from slot 38 upward and removes each row whose code is shorter than 15 characters, has
    ''' a ten-character prefix above 100 and below 2000, has a quantity of exactly 1 and is not one
    ''' of four listed codes. Scanning backward keeps a removal from skipping the next row.
    ''' </summary>
    Private Function ValOneErase(ByVal mFlg As Boolean, ByRef ValWork As ValWorkType) As String
        Dim i As Integer
        On Error GoTo L0

        ValOneErase = ""

        ' For example, "0000000150" with quantity 1 is removed, while the fixed rows "0000000004"
        ' to "0000000010" (prefix below 100) and "0000000100" (not above 100) are kept.
        For i = 38 To 0 Step -1
            If Len(ValWork.Code(i)) < 15 _
                AndAlso Val(Left$(ValWork.Code(i), gnCodeKeta積算資料)) > 100 _
                AndAlso Val(Left$(ValWork.Code(i), gnCodeKeta積算資料)) < 2000 _
                AndAlso ValWork.Quantity(i) = 1.0 _
                AndAlso ValWork.Code(i) <> "0000000160" _
                AndAlso ValWork.Code(i) <> "0000000353" _
                AndAlso ValWork.Code(i) <> "00000019056" _
                AndAlso ValWork.Code(i) <> "00000019194" Then
                ValWorkMove(i + 1, 39, -1, ValWork)
            End If
        Next

        Exit Function
L0:
        Err.Clear()
    End Function
    ''' <summary>
    ''' Moves the Zappi, Code, Quantity and OutLine entries of MoveMin to MoveMax by MoveCount slots
    ''' and clears the slots left behind; ID and Quantity2 stay in place.
    ''' </summary>
    Private Sub ValWorkMove( _
            ByVal MoveMin As Integer, _
            ByVal MoveMax As Integer, _
            ByVal MoveCount As Integer, _
            ByRef ValWork As ValWorkType)
        Dim i As Integer
        ' A forward move copies from the top down so no entry is overwritten before it is copied,
        ' and then clears MoveMin to MoveMin + MoveCount − 1.
        If MoveCount > 0 Then
            For i = 0 To MoveMax - MoveMin
                ValWork.Zappi(MoveMax - i + MoveCount) = ValWork.Zappi(MoveMax - i)
                ValWork.Code(MoveMax - i + MoveCount) = ValWork.Code(MoveMax - i)
                ValWork.Quantity(MoveMax - i + MoveCount) = ValWork.Quantity(MoveMax - i)
                ValWork.OutLine(MoveMax - i + MoveCount) = ValWork.OutLine(MoveMax - i)
            Next i
            For i = MoveMin To MoveMin + MoveCount - 1
                ValWork.Zappi(i) = ""
                ValWork.Code(i) = ""
                ValWork.Quantity(i) = 0.0#
                ValWork.OutLine(i) = ""
            Next i
        Else
            ' A backward move copies from the bottom up; with MoveCount −1 the clearing loop runs
            ' from MoveMax to MoveMax, so only the last slot is emptied.
            For i = MoveMin To MoveMax
                ValWork.Zappi(i + MoveCount) = ValWork.Zappi(i)
                ValWork.Code(i + MoveCount) = ValWork.Code(i)
                ValWork.Quantity(i + MoveCount) = ValWork.Quantity(i)
                ValWork.OutLine(i + MoveCount) = ValWork.OutLine(i)
            Next i
            For i = MoveMax To MoveMax + MoveCount + 1
                ValWork.Zappi(i) = ""
                ValWork.Code(i) = ""
                ValWork.Quantity(i) = 0.0#
                ValWork.OutLine(i) = ""
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Rounds quantities to two decimals for codes in the labour prefix range 8100000000 to
    ''' 8200000000 and in the 15-character range beginning "15".
    ''' </summary>
    Private Sub CheckValWorkQuant(ByRef ValWork As ValWorkType)
        Dim nPos As Integer, sWork As String
        For nPos = 0 To 40
            sWork = ValWork.Code(nPos)
            ' Stops at the 計1 row, so the rows below it are not rounded.
            If sWork = "0000000001" Then Exit Sub
            Select Case Len(sWork)
                ' A code of 9 to 14 characters is padded with zeros or cut to 10 characters before
                ' the range test; for example, "810001234" becomes "8100012340".
                Case 9 To 14
                    sWork = Left$(sWork & "00000", gnCodeKeta積算資料)
                    If sWork >= "8100000000" AndAlso sWork < "8200000000" Then
                        ValWork.Quantity(nPos) = RoundCur2(ValWork.Quantity(nPos), 2)
                    End If
                ' A longer code is padded or cut to 15 characters and tested against the
                ' 15-character bounds.
                Case Is > 14
                    sWork = Left$(sWork & "000000", 15)
                    If sWork >= "150000000000000" AndAlso sWork < "160000000000000" Then
                        ValWork.Quantity(nPos) = RoundCur2(ValWork.Quantity(nPos), 2)
                    End If
            End Select
        Next
    End Sub

#Region "新バージョン"
    ''' <summary>
    ''' Enabled grids get highlight colours and per-row code colours; disabled grids get grey text
    ''' and no highlight.
    ''' </summary>
    Friend Sub SetGridEnabledColor(ByRef gridCri As C1.Win.C1FlexGrid.C1FlexGrid, _
                ByVal bEnabled As Boolean)
        Dim i As Integer
        On Error Resume Next
        With gridCri
            If bEnabled Then
                ' Highlighting is shown only when there are more than two rows; otherwise the
                ' focus style copies the normal style, so the focused cell looks unselected.
                If .Rows.Count > 2 Then
                    .HighLight = C1.Win.C1FlexGrid.HighLightEnum.Always
                    .Styles.Editor.BackColor = gcolorGridFocusBackColor
                    .Styles.Editor.ForeColor = gcolorGridFocusForeColor
                    .Styles.Focus.BackColor = gcolorGridHighlightBackColor
                    .Styles.Focus.ForeColor = gcolorGridHighlightForeColor
                Else
                    .HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
                    .Styles.Focus.BackColor = .Styles.Normal.BackColor
                    .Styles.Focus.ForeColor = .Styles.Normal.ForeColor
                End If

                ' Restores the header range to ControlText before each data row is recoloured by
                ' SetGridEnabledColor2.
                SetGridForeColor(gridCri, 0, 2, 0, 6, SystemColors.ControlText)
                For i = 1 To .Rows.Count - 1
                    Call SetGridEnabledColor2(gridCri, i)
                Next
            Else
                ' The disabled colour covers rows 0 to the last row.
                If .Rows.Count >= 1 Then
                    SetGridForeColor(gridCri, 0, 3, .Rows.Count - 1, 6, SystemColors.GrayText)
                End If
                .HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
            End If
        End With
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Chooses a row's text colour: a row with the edited bit set in column 0 takes the hand
    ''' colour, otherwise the length of the code in column 2 decides.
    ''' </summary>
    Friend Sub SetGridEnabledColor2(ByRef gridCri As C1.Win.C1FlexGrid.C1FlexGrid, ByVal nRow As Integer)
        Dim color As Integer
        On Error Resume Next
        ' Tests the eTrue bit (2) with And; for example, a flag of 3 gives 2, so the row takes the
        ' hand colour.
        If ThatsNullInt(gridCri.Item(nRow, 0), 0) And genumGridCriEdited.eTrue Then
            color = glColorHand
        ElseIf ThatsNull(gridCri.Item(nRow, 2)) = "NOTHING" Then
            color = glColorCri
        Else
            ' 10 characters take the material colour, 11 take the arrow colour when column 4
            ' contains "⇒" and the land colour otherwise, 12 take the user colour, 14 take the
            ' prefecture colour, and all other lengths take the hand colour.
            Select Case Len(gridCri.Item(nRow, 2))
                Case 10 '資材
                    color = glColorCri
                Case 11
                    If InStr(gridCri.Item(nRow, 4), "⇒") Then '矢印使用単価
                        color = glColorArrow
                    Else 'ランド単価
                        color = glColorLand
                    End If
                Case 12 'ユーザー設定
                    color = glColorUser
                Case 14
                    color = glColorKen '県単価、建設物価
                Case Else
                    color = glColorHand
            End Select
        End If
        ' The chosen colour applies to columns 2 to 6 of the row.
        Call SetGridForeColorOLE(gridCri, nRow, 2, nRow, 6, color)
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Inserts or updates the gdtUsedCri row for a code, storing the used price in all four
    ''' used-price columns and the current Cri prices as the entry prices.
    ''' </summary>
    Friend Sub AddUsedCri(ByVal sCode As String, ByVal sName As String, _
                ByVal sStand As String, ByVal sUnit As String, ByVal sPrice As String)
        'gdtUsedCriへ１レコードを追加する
        gsProcName = "formSpe.AddUsedCri"
        ' Normalises the price to numeric text, so non-numeric input is stored as "0".
        sPrice = ThatsNullNum(sPrice, 0).ToString

        Dim eKind As genumUseCriKindIndex
        ' A code that GetUseCriKindIndex cannot classify (Nothing, or shorter than 10 characters)
        ' is ignored.
        eKind = GetUseCriKindIndex(sCode)
        If eKind <> genumUseCriKindIndex.eEnd Then
            ' Reads the Price<n> columns set for this kind's two slots; missing or null values
            ' stay "0".
            Dim sPrice1 As String = "Price" & gUseCriNo(eKind, 0).nCriNo.ToString
            Dim sPrice2 As String = "Price" & gUseCriNo(eKind, 1).nCriNo.ToString
            Dim sOldPrice1 As String = "0", sOldPrice2 As String = "0"
            Using dtPrice As DataTable = gclsDbCri.DataTable("SELECT " & _
                        sPrice1 & "," & sPrice2 & _
                        " FROM Cri WHERE [Code]='" & Replace(sCode, "'", "''") & "';")
                If Not dtPrice Is Nothing AndAlso 0 < dtPrice.Rows.Count Then
                    If Not IsDBNull(dtPrice.Rows(0)(sPrice1)) Then
                        sOldPrice1 = dtPrice.Rows(0)(sPrice1)
                    End If
                    If Not IsDBNull(dtPrice.Rows(0)(sPrice2)) Then
                        sOldPrice2 = dtPrice.Rows(0)(sPrice2)
                    End If
                End If
            End Using
            Dim sCriteria As String, drUsed() As DataRow
            sCriteria = "Code='" & sCode & "'"
            drUsed = gdtUsedCri.Select(sCriteria)
            ' A new row gets CriKind 6 and its entry prices from Cri; an existing row keeps its
            ' entry prices.
            If drUsed Is Nothing OrElse drUsed.Length = 0 Then
                Dim drAdd As DataRow
                drAdd = gdtUsedCri.NewRow
                drAdd("Code") = sCode
                drAdd("cName") = sName
                drAdd("cStand") = sStand
                drAdd("cUnit") = sUnit
                drAdd("UsedPrice1") = sPrice
                drAdd("UsedPrice2") = sPrice
                drAdd("UsedPrice3") = sPrice
                drAdd("UsedPrice4") = sPrice
                drAdd("EntPrice1") = sOldPrice1
                drAdd("EntPrice2") = sOldPrice2
                drAdd("CriKind") = 6
                gdtUsedCri.Rows.Add(drAdd)
            Else
                drUsed(0)("cName") = sName
                drUsed(0)("cStand") = sStand
                drUsed(0)("cUnit") = sUnit
                drUsed(0)("UsedPrice1") = sPrice
                drUsed(0)("UsedPrice2") = sPrice
                drUsed(0)("UsedPrice3") = sPrice
                drUsed(0)("UsedPrice4") = sPrice
                ' The factory, supplied and leftover price sets are overwritten only on rows whose
                ' flag column is true.
                If Not IsDBNull(drUsed(0)("FactChk")) AndAlso drUsed(0)("FactChk") Then
                    drUsed(0)("FUsedPrice1") = sPrice
                    drUsed(0)("FUsedPrice2") = sPrice
                    drUsed(0)("FUsedPrice3") = sPrice
                    drUsed(0)("FUsedPrice4") = sPrice
                End If
                If Not IsDBNull(drUsed(0)("ProvideChk")) AndAlso drUsed(0)("ProvideChk") Then
                    drUsed(0)("SUsedPrice1") = sPrice
                    drUsed(0)("SUsedPrice2") = sPrice
                    drUsed(0)("SUsedPrice3") = sPrice
                    drUsed(0)("SUsedPrice4") = sPrice
                End If
                If Not IsDBNull(drUsed(0)("ZandoChk")) AndAlso drUsed(0)("ZandoChk") Then
                    drUsed(0)("ZUsedPrice1") = sPrice
                    drUsed(0)("ZUsedPrice2") = sPrice
                    drUsed(0)("ZUsedPrice3") = sPrice
                    drUsed(0)("ZUsedPrice4") = sPrice
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scales the form's width and its controls' positions and widths by the horizontal DPI
    ''' relative to 96, and centres the form horizontally in its screen's working area; it returns
    ''' True only when it scaled.
    ''' </summary>
    Friend Function ResizeControlDpiAuto(ByRef frmTarget As Form) As Boolean
        Dim cHoseiPer As Decimal '補正率
        Dim gr As System.Drawing.Graphics
        On Error Resume Next
        ResizeControlDpiAuto = False
        gr = frmTarget.CreateGraphics
        ' For example, 144 DPI gives a factor of 1.5 and 96 DPI gives 1, which changes nothing.
        cHoseiPer = gr.DpiX / 96
        gr.Dispose()

        If cHoseiPer <> 1 Then
            With frmTarget
                .Width = .Width * cHoseiPer
                ' The new Left centres the scaled width; Top and Height are not changed.
                .Left = System.Windows.Forms.Screen.GetWorkingArea(frmTarget).Left + _
                  (System.Windows.Forms.Screen.GetWorkingArea(frmTarget).Width - frmTarget.Width) / 2
                Call ResizeControlAuto2(frmTarget, cHoseiPer)
                ResizeControlDpiAuto = True
            End With
        Else
            ResizeControlDpiAuto = False
        End If
        If Err.Number Then Err.Clear()
    End Function
    ''' <summary>
    ''' Scales each child's Left and Width, and recurses into children that have children; Top and
    ''' Height are not scaled.
    ''' </summary>
    Private Sub ResizeControlAuto2(ByRef ctl As Control, ByVal cHoseiPer As Decimal)
        Dim child As Control
        Dim ctlr As Control
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim nLastColNo As Integer
        On Error Resume Next

        For Each child In ctl.Controls
            With child
                ctlr = child
                ctlr.Left = ctlr.Left * cHoseiPer
                ctlr.Width = ctlr.Width * cHoseiPer
                ' Visible grid columns are widened by the same factor, and the last visible one is
                ' remembered for the adjustment below.
                If TypeOf child Is C1.Win.C1FlexGrid.C1FlexGrid Then
                    grid = DirectCast(child, C1.Win.C1FlexGrid.C1FlexGrid)
                    Dim i As Integer
                    For i = 0 To grid.Cols.Count - 1
                        If grid.Cols(i).Visible Then
                            grid.Cols(i).Width = grid.Cols(i).Width * cHoseiPer
                            nLastColNo = i
                        End If
                    Next
                    'スクロールバー分の補正(スクロールバーの幅セットできないため)
                    If (Not grid.ExtendLastCol) Then
                        ' Without ExtendLastCol, the last visible column absorbs the difference
                        ' between the client width and the visible total; for example, a client
                        ' width of 500 and a total of 480 widen it by 20.
                        Dim cWidth As Decimal = 0
                        Dim j As Integer
                        For j = 0 To grid.Cols.Count - 1
                            If grid.Cols(j).Visible Then
                                cWidth = cWidth + grid.Cols(j).Width
                            End If
                        Next
                        grid.Cols(nLastColNo).Width = grid.Cols(nLastColNo).Width + (grid.ClientSize.Width - cWidth)
                    End If
                End If
            End With
            If child.HasChildren Then
                Call ResizeControlAuto2(child, cHoseiPer)
            End If
        Next

        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Picks one of two palettes according to the HighContrast setting (compared case-insensitively
    ''' with "TRUE"); both branches set the same twelve colours.
    ''' </summary>
    Friend Sub InitColor()
        If GetXmlSettingStr(GetLocalSettingFilePath(True), "FontSize", "HighContrast").ToUpper <> "TRUE" Then
            glColorHand = CType(&HC000C0L, Integer)
            glColorCri = System.Drawing.ColorTranslator.ToOle(SystemColors.ControlText)
            glColorLand = CType(&H800000L, Integer)
            glColorArrow = CType(&H808080L, Integer)
            glColorUser = System.Drawing.ColorTranslator.ToOle(Color.Blue)
            glColorKen = CType(&H6000L, Integer)
            glColorAuto = CType(&HC000C0L, Integer)
            glColorCellBackColor = CType(&HFEF0F1L, Integer) 'セル背景色
            glColorCellTitleBackColor = CType(&HFED1D3L, Integer) '指定単価背景色

            gcolorWordRed = Color.Red 'フォントの色（赤）
            gcolorBackGray = Color.FromArgb(64, 64, 64)
            gcolorBackSoftGray = SystemColors.AppWorkspace

        Else
            glColorHand = CType(&HDC00DCL, Integer)
            glColorCri = System.Drawing.ColorTranslator.ToOle(SystemColors.ControlText)
            glColorLand = CType(&HFFD0D0L, Integer)
            glColorUser = CType(&HFFA0A0L, Integer)
            glColorAuto = CType(&HEC00ECL, Integer)
            glColorKen = &HD000L
            glColorArrow = CType(&HA0A0A0L, Integer)
            glColorCellBackColor = CType(&H403030L, Integer) 'セル背景色
            glColorCellTitleBackColor = CType(&H402020L, Integer) '指定単価背景色

            gcolorWordRed = System.Drawing.ColorTranslator.FromOle(RGB(255, 48, 48)) 'フォントの色（赤）
            gcolorBackGray = System.Drawing.ColorTranslator.FromOle(RGB(224, 224, 224))
            gcolorBackSoftGray = System.Drawing.ColorTranslator.FromOle(RGB(128, 128, 128))

        End If
    End Sub
    ''' <summary>
    ''' Returns the two prices for a material row according to gUseCriNo, optionally combining them
    ''' with the matching price from the other source, and reports the source label in sKind.
    ''' </summary>
    Friend Sub GetCriPrice(ByVal drCri As System.Data.DataRow, ByRef cPrice1 As Decimal, ByRef cPrice2 As Decimal, _
                Optional ByVal bSourceIsSekisan As Boolean = True, Optional ByRef sKind As String = "", _
                Optional ByRef cPriceS As Decimal = 0, Optional ByRef cPriceK As Decimal = 0)
        Dim eKind As genumUseCriKindIndex
        Dim sCode As String
        Dim sSql As String
        On Error Resume Next

        '指定kindで、有効な資材は第1・第2単価共に有効な資材
        cPrice1 = 0 : cPrice2 = 0 : cPriceS = 0 : cPriceK = 0

        ' All outputs are zeroed first, so a null row or an unclassified code returns zeros.
        If drCri Is Nothing Then Exit Sub

        sCode = ThatsNull(drCri("Code"))
        eKind = GetUseCriKindIndex(sCode)
        If eKind = genumUseCriKindIndex.eEnd Then Exit Sub

        Dim cMitsum1 As Decimal, cMitsum2 As Decimal
        ' Both branches read the same two columns; bSourceIsSekisan only decides whether the first
        ' price is also returned as cPriceS or as cPriceK.
        If bSourceIsSekisan Then '積算資料が第１単価である
            cMitsum1 = CType(drCri("Price" & gUseCriNo(eKind, 0).nCriNo), Decimal)
            cMitsum2 = CType(drCri("Price" & gUseCriNo(eKind, 1).nCriNo), Decimal)
            cPriceS = cMitsum1
        Else '物価資料が第１単価である
            cMitsum1 = CType(drCri("Price" & gUseCriNo(eKind, 0).nCriNo), Decimal)
            cMitsum2 = CType(drCri("Price" & gUseCriNo(eKind, 1).nCriNo), Decimal)
            cPriceK = cMitsum1
        End If

        ' No comparison is made when the second source is absent, when the code is not 10, 11 or
        ' 15 characters long, when the kind is not material, wood or standard, or when the code is
        ' not in a 基準単価 range; sKind is then "" and the raw prices are returned.
        If Not gbCriExistKensetu OrElse _
                    (((sCode.Length <> gnCodeKeta積算資料 And _
                                        sCode.Length <> gnCodeKetaランド) And sCode.Length <> 15) Or _
                    (eKind <> genumUseCriKindIndex.eSizai And _
                                eKind <> genumUseCriKindIndex.eWood And _
                                eKind <> genumUseCriKindIndex.eHyojyun) OrElse _
                    Not IsKijyunTanka(sCode)) Then
            sKind = ""
        Else '建物＆資材及び資材がある時。
            ' In no-compare mode only the label is set, from the source; 11-character codes get no
            ' label.
            If gUseCriNo(eKind, 0).eCriHikaku = genumCriUseHikaku.eNotCompare Then
                If sCode.Length <> gnCodeKetaランド Then
                    If bSourceIsSekisan Then
                        sKind = "資料"
                    Else
                        sKind = "物価"
                    End If
                Else
                    sKind = ""
                End If
            Else
                '違う方にもある可能性がある
                Dim nPriceNo1 As Integer, nPriceNo2 As Integer
                ' The partner price is looked up through Cri_Relation in the other source's table;
                ' the Woody tables serve wood codes only when the parent application is not
                ' eOyaDoboku.
                nPriceNo1 = gUseCriNo(eKind, 0).nCriNo
                nPriceNo2 = gUseCriNo(eKind, 1).nCriNo
                sSql = ""
                If bSourceIsSekisan Then '積算資料が第１単価である
                    sKind = "資料"
                    If eKind <> genumUseCriKindIndex.eWood OrElse gtOyaInfo.OyaApp = geOyaApp.eOyaDoboku Then
                        sSql = "SELECT CodeK, Price" & nPriceNo1 & ", Price" & nPriceNo2 & _
                                " FROM Cri_Relation LEFT JOIN Cri_KB ON Cri_Relation.CodeK=Cri_KB.Code WHERE CodeS='" & Replace(sCode, "'", "''") & "';"
                    Else
                        sSql = "SELECT CodeK, Price" & nPriceNo1 & ", Price" & nPriceNo2 & _
                                " FROM Cri_Relation LEFT JOIN Woody_KB ON Cri_Relation.CodeK=Woody_KB.Code WHERE CodeS='" & Replace(sCode, "'", "''") & "';"
                    End If
                Else '物価資料が第１単価である
                    sKind = "物価"
                    If eKind <> genumUseCriKindIndex.eWood OrElse gtOyaInfo.OyaApp = geOyaApp.eOyaDoboku Then
                        sSql = "SELECT CodeS, Price" & nPriceNo1 & ", Price" & nPriceNo2 & _
                                " FROM Cri_Relation LEFT JOIN Cri ON Cri_Relation.CodeS=Cri.Code WHERE CodeK='" & Replace(sCode, "'", "''") & "';"
                    Else
                        sSql = "SELECT CodeS, Price" & nPriceNo1 & ", Price" & nPriceNo2 & _
                                " FROM Cri_Relation LEFT JOIN Woody ON Cri_Relation.CodeS=Woody.Code WHERE CodeK='" & Replace(sCode, "'", "''") & "';"
                    End If
                End If
                ' Only a first row with a non-empty partner code counts; with no such row the raw
                ' prices and the source label remain.
                Using dtSlave As DataTable = gclsDbCri.DataTable(sSql)
                    If Not dtSlave Is Nothing AndAlso 0 < dtSlave.Rows.Count AndAlso _
                                ThatsNull(dtSlave.Rows(0)(0)) <> "" Then
                        Dim cSlavePrice1 As Decimal, cSlavePrice2 As Decimal
                        cSlavePrice1 = ThatsNullNum(dtSlave.Rows(0)(1), 0)
                        cSlavePrice2 = ThatsNullNum(dtSlave.Rows(0)(2), 0)
                        ' When the first partner row has a zero first price, a second partner row
                        ' is used if one exists.
                        If cSlavePrice1 = 0 AndAlso 2 <= dtSlave.Rows.Count Then
                            cSlavePrice1 = ThatsNullNum(dtSlave.Rows(1)(1), 0)
                            cSlavePrice2 = ThatsNullNum(dtSlave.Rows(1)(2), 0)
                        End If
                        ' The price from the sekisan source is always passed as cPriceS, and sKind
                        ' is taken from slot 0 only.
                        If bSourceIsSekisan Then
                            cMitsum1 = GetCriPriceCalc(sCode, cMitsum1, cSlavePrice1, eKind, 0, sKind)
                            cMitsum2 = GetCriPriceCalc(sCode, cMitsum2, cSlavePrice2, eKind, 1)
                            cPriceK = cSlavePrice1
                        Else
                            cMitsum1 = GetCriPriceCalc(sCode, cSlavePrice1, cMitsum1, eKind, 0, sKind)
                            cMitsum2 = GetCriPriceCalc(sCode, cSlavePrice2, cMitsum2, eKind, 1)
                            cPriceS = cSlavePrice1
                        End If
                    End If
                End Using
                ' 11-character codes drop a plain source label but keep a comparison label such as
                ' 平均.
                If sCode.Length = gnCodeKetaランド Then
                    If sKind = "資料" OrElse sKind = "物価" Then sKind = ""
                End If
            End If
        End If
        cPrice1 = cMitsum1
        cPrice2 = cMitsum2

    End Sub
    ''' <summary>
    ''' Combines the two source prices according to the mode of the given kind and slot, and sets
    ''' sKind to the label of the outcome.
    ''' </summary>
    Friend Function GetCriPriceCalc(ByVal sCode As String, _
                        ByVal cPriceS As Decimal, _
                        ByVal cPriceK As Decimal, _
                        ByVal eCriKind As genumUseCriKindIndex, _
                        ByVal nMit As Integer, _
                        Optional ByRef sKind As String = "") As Decimal
        On Error Resume Next
        Dim cKensetu As Decimal = 0.0#
        ' An unclassified kind or a null code yields 0.
        If eCriKind = genumUseCriKindIndex.eEnd Then Return 0.0#
        If sCode Is Nothing Then Return 0.0#

        ' Without the second source the first price is returned as is.
        If Not gbCriExistKensetu Then
            Return cPriceS
        End If
        Select Case gUseCriNo(eCriKind, nMit).eCriHikaku
            Case genumCriUseHikaku.eAverage, _
                        genumCriUseHikaku.eLower, _
                        genumCriUseHikaku.eHigher
                ' In the three comparing modes a zero on either side selects the other price,
                ' whatever the mode.
                If cPriceK = 0 Then
                    cKensetu = cPriceS
                    sKind = "資料"
                ElseIf cPriceS = 0 Then
                    cKensetu = cPriceK
                    sKind = "物価"
                Else
                    Select Case gUseCriNo(eCriKind, nMit).eCriHikaku
                        Case genumCriUseHikaku.eAverage
                            ' Averages the two prices, then picks a rounding band by the size of
                            ' the mean: below 10 is band 5, and each further power of ten lowers
                            ' the band by one, down to 0 at 100000 and above. For example, 1000
                            ' and 1250 give 1125, which is band 2.
                            cKensetu = (cPriceS + cPriceK) / 2
                            Dim nIndex As Integer
                            Select Case cKensetu
                                Case Is < 10 : nIndex = 5
                                Case Is < 100 : nIndex = 4
                                Case Is < 1000 : nIndex = 3
                                Case Is < 10000 : nIndex = 2
                                Case Is < 100000 : nIndex = 1
                                Case Else : nIndex = 0
                            End Select
                            Dim nKetaPos As Integer
                            nKetaPos = gUseCriNo(eCriKind, nMit).nCriRound(nIndex).nPos
                            ' Digit expansion raises the rounding position so that the significant
                            ' digits of either input are kept; for example, 12.5 has 3 significant
                            ' digits and 2 integer digits, which gives at least position 1.
                            If gUseCriNo(eCriKind, nMit).bExpandDigit Then
                                Dim nRetuKeta As Integer = GetYukouKeta(cPriceS)
                                Dim nKenKeta As Integer = GetYukouKeta(cPriceK)
                                Dim nRetuFigure As Integer = GetPriceKeta(cPriceS)
                                Dim nKenFigure As Integer = GetPriceKeta(cPriceK)
                                If cPriceS <> 0 AndAlso nKetaPos < 0 - nRetuFigure + nRetuKeta Then
                                    nKetaPos = 0 - nRetuFigure + nRetuKeta
                                End If
                                If cPriceK <> 0 AndAlso nKetaPos < 0 - nKenFigure + nKenKeta Then
                                    nKetaPos = 0 - nKenFigure + nKenKeta
                                End If
                            End If
                            ' The band's method picks RoundCur2, RoundDownCur or RoundUpCur at the
                            ' chosen position.
                            Select Case gUseCriNo(eCriKind, nMit).nCriRound(nIndex).nMethod
                                Case genumCriRoundMethod.eRound
                                    cKensetu = RoundCur2(cKensetu, nKetaPos)
                                Case genumCriRoundMethod.eRoundDown
                                    cKensetu = RoundDownCur(cKensetu, nKetaPos)
                                Case genumCriRoundMethod.eRoundUp
                                    cKensetu = RoundUpCur(CDbl(cKensetu), nKetaPos)
                            End Select
                            sKind = "平均"
                        ' The lower price is used, or the higher one for eHigher; on a tie cPriceS
                        ' is returned.
                        Case genumCriUseHikaku.eLower
                            If cPriceS > cPriceK Then
                                cKensetu = cPriceK
                            Else
                                cKensetu = cPriceS
                            End If
                            sKind = "安値"
                        Case genumCriUseHikaku.eHigher
                            If cPriceS < cPriceK Then
                                cKensetu = cPriceK
                            Else
                                cKensetu = cPriceS
                            End If
                            sKind = "高値"
                    End Select
                End If
            ' The fixed-source modes return their price even when it is zero; a mode with no Case
            ' here, such as eNotCompare, returns 0.
            Case genumCriUseHikaku.eSekisan
                cKensetu = cPriceS
                sKind = "資料"
            Case genumCriUseHikaku.eKensetu
                cKensetu = cPriceK
                sKind = "物価"
        End Select
        If Err.Number Then Err.Clear()
        Return cKensetu
    End Function
    ''' <summary>
    ''' Counts significant digits: it keeps only the digit characters of the value's text and strips
    ''' leading and trailing zeros; for example, text "1200" gives "12", so 2, and zero gives 0.
    ''' </summary>
    Friend Function GetYukouKeta(ByVal c As Decimal) As Integer
        Dim sWk As String, sRet As String
        Dim i As Integer
        On Error Resume Next
        sWk = ThatsNull(c)
        sRet = ""
        For i = 0 To sWk.Length - 1
            Select Case sWk.Substring(i, 1)
                Case "0" To "9"
                    sRet = sRet & sWk.Substring(i, 1)
            End Select
        Next
        Do While sRet.StartsWith("0")
            sRet = sRet.Substring(1)
        Loop
        Do While sRet.EndsWith("0")
            sRet = sRet.Substring(0, sRet.Length - 1)
        Loop
        If Err.Number Then Err.Clear()
        Return sRet.Length
    End Function
    ''' <summary>
    ''' Returns the number of integer digits for |c| ≥ 1 (1234 gives 4, 10 gives 2) and a negative
    ''' position for smaller non-zero values (0.5 gives −1, 0.05 gives −2); 0 returns 0.
    ''' </summary>
    Friend Function GetPriceKeta(ByVal c As Decimal) As Integer
        Dim i As Integer
        On Error Resume Next
        Select Case c
            Case Is >= 1
                i = 1
                Do While CType(c, Double) >= 10 ^ i
                    i = i + 1
                Loop
            Case Is > 0
                i = -1
                Do While CType(c, Double) <= 10 ^ i
                    i = i - 1
                Loop
            Case 0
                Return 0
            Case Is > -1
                i = -1
                Do While CType(c, Double) >= 10 ^ i * -1
                    i = i - 1
                Loop
            Case Else
                i = 1
                Do While CType(c, Double) <= 10 ^ i * -1
                    i = i + 1
                Loop
        End Select
        If Err.Number Then Err.Clear()
        Return i
    End Function
#End Region
    ''' <summary>
    ''' Powers of two, so the values can be combined as flags.
    ''' </summary>
    Friend Enum genmCriKind
        eCri = 1
        eMan = 2
        eExterior = 4
        eUser = 8
    End Enum

    ''' <summary>
    ''' Also powers of two, except eFalse, so several editing permissions can be combined with Or.
    ''' </summary>
    Friend Enum genumGridCriEditable
        eFalse = 0
        ePriceOnly = 1
        eTrue = 2
        eNewCode = 4
        eDontUnit = 8
        eIsUserInput = 16
    End Enum
    ''' <summary>
    ''' SetGridEnabledColor2 tests eTrue as a bit of the flag value in grid column 0.
    ''' </summary>
    Friend Enum genumGridCriEdited
        eFalse = 0
        ePriceOnly = 1
        eTrue = 2
    End Enum

    ''' <summary>
    ''' The values 0 to 4 index the first dimension of gUseCriNo; eEnd means the code has no price
    ''' kind.
    ''' </summary>
    Friend Enum genumUseCriKindIndex
        eRoumu = 0
        eSizai = 1
        eWood = 2
        eKikai = 3
        eHyojyun = 4
        eEnd = 5
    End Enum
    ''' <summary>
    ''' The values do not follow declaration order; eExterior is 3 and eUserMade is 4.
    ''' </summary>
    Friend Enum genumTabCriKindIndex
        eRoumu = 1
        eSizaiSekisan = 2
        eSizaiKensetu = 5
        eKikai = 6
        eOther = 7
        eExterior = 3
        eUserMade = 4
        eMaker = 8
        eRefresh = 9
        eWoodSekisan = 10
        eWoodKensetu = 11
        eEnd = 12
    End Enum

    ''' <summary>
    ''' Classifies a code by the first range it falls in, testing in the order written: labour,
    ''' machinery, wood, standard, reference.
    ''' </summary>
    Friend Function GetUseCriKindIndex(ByVal sCode As String) As genumUseCriKindIndex
        On Error Resume Next
        If sCode Is Nothing Then Return genumUseCriKindIndex.eEnd
        ' Codes shorter than 10 characters, and Nothing, get eEnd.
        If sCode.Length < gnCodeKeta積算資料 Then Return genumUseCriKindIndex.eEnd
        If sCode >= gtCriCodeRange.労務.Min AndAlso _
                    sCode < gtCriCodeRange.労務.Max Then
            Return genumUseCriKindIndex.eRoumu
        ElseIf sCode >= gtCriCodeRange.機械1.Min AndAlso _
                    sCode < gtCriCodeRange.機械1.Max Then
            Return genumUseCriKindIndex.eKikai
        ElseIf sCode >= gtCriCodeRange.機械2.Min AndAlso _
                    sCode < gtCriCodeRange.機械2.Max Then
            Return genumUseCriKindIndex.eKikai
        ElseIf sCode >= gtCriCodeRange.機械3.Min AndAlso _
            sCode < gtCriCodeRange.機械3.Max Then
            Return genumUseCriKindIndex.eKikai
        ElseIf sCode >= gtCriCodeRange.機械4.Min AndAlso _
            sCode < gtCriCodeRange.機械4.Max Then
            Return genumUseCriKindIndex.eKikai
        ElseIf sCode >= gtCriCodeRange.機械5.Min AndAlso _
            sCode < gtCriCodeRange.機械5.Max Then
            Return genumUseCriKindIndex.eKikai
        ElseIf sCode >= gtCriCodeRange.樹木1.Min AndAlso _
            sCode < gtCriCodeRange.樹木1.Max Then
            Return genumUseCriKindIndex.eWood
        ElseIf sCode >= gtCriCodeRange.樹木2.Min AndAlso _
            sCode < gtCriCodeRange.樹木2.Max Then
            Return genumUseCriKindIndex.eWood
        ElseIf sCode >= gtCriCodeRange.樹木3.Min AndAlso _
            sCode < gtCriCodeRange.樹木3.Max Then
            Return genumUseCriKindIndex.eWood
        ElseIf sCode >= gtCriCodeRange.樹木4.Min AndAlso _
            sCode < gtCriCodeRange.樹木4.Max Then
            Return genumUseCriKindIndex.eWood
        ElseIf sCode >= gtCriCodeRange.標準単価1.Min AndAlso _
            sCode < gtCriCodeRange.標準単価1.Max Then
            Return genumUseCriKindIndex.eHyojyun
        ElseIf sCode >= gtCriCodeRange.標準単価2.Min AndAlso _
            sCode < gtCriCodeRange.標準単価2.Max Then
            Return genumUseCriKindIndex.eHyojyun
        ElseIf sCode >= gtCriCodeRange.標準単価3.Min AndAlso _
            sCode < gtCriCodeRange.標準単価3.Max Then
            Return genumUseCriKindIndex.eHyojyun
        ElseIf sCode >= gtCriCodeRange.標準単価4.Min AndAlso _
            sCode < gtCriCodeRange.標準単価4.Max Then
            Return genumUseCriKindIndex.eHyojyun

        ElseIf sCode >= gtCriCodeRange.基準単価1.Min AndAlso _
            sCode < gtCriCodeRange.基準単価1.Max Then
            Return genumUseCriKindIndex.eSizai
        ElseIf sCode >= gtCriCodeRange.基準単価2.Min AndAlso _
            sCode < gtCriCodeRange.基準単価2.Max Then
            Return genumUseCriKindIndex.eSizai
        ElseIf sCode >= gtCriCodeRange.基準単価3.Min AndAlso _
            sCode < gtCriCodeRange.基準単価3.Max Then
            Return genumUseCriKindIndex.eSizai
        ElseIf sCode >= gtCriCodeRange.基準単価4.Min AndAlso _
            sCode < gtCriCodeRange.基準単価4.Max Then
            Return genumUseCriKindIndex.eSizai
        Else
            ' Any code of 10 or more characters outside the listed ranges is material, so the 基準単価
            ' branches above return the same as this fallback; for example, "8150000000" is
            ' labour, "1410000000" is wood and "0000050000" is material.
            Return genumUseCriKindIndex.eSizai
        End If
        If Err.Number Then Err.Clear()
    End Function
    Friend Function GetTabCriKindIndex(ByVal sCode As String) As genumTabCriKindIndex
        On Error Resume Next
        ' Chooses the tab for a code; wood ranges count as wood only for the eOyaZouen
        ' application, so in the other application a wood code falls through to the later tests.
        If sCode >= gtCriCodeRange.労務.Min AndAlso _
                sCode < gtCriCodeRange.労務.Max Then
            Return genumTabCriKindIndex.eRoumu
        ElseIf sCode >= gtCriCodeRange.機械1.Min AndAlso _
                sCode < gtCriCodeRange.機械1.Max Then
            Return genumTabCriKindIndex.eKikai
        ElseIf sCode >= gtCriCodeRange.機械2.Min AndAlso _
                sCode < gtCriCodeRange.機械2.Max Then
            Return genumTabCriKindIndex.eKikai
        ElseIf sCode >= gtCriCodeRange.機械3.Min AndAlso _
                sCode < gtCriCodeRange.機械3.Max Then
            Return genumTabCriKindIndex.eKikai
        ElseIf sCode >= gtCriCodeRange.機械4.Min AndAlso _
                sCode < gtCriCodeRange.機械4.Max Then
            Return genumTabCriKindIndex.eKikai
        ElseIf sCode >= gtCriCodeRange.機械5.Min AndAlso _
                sCode < gtCriCodeRange.機械5.Max Then
            Return genumTabCriKindIndex.eKikai
        ElseIf sCode >= gtCriCodeRange.樹木1.Min AndAlso _
                sCode < gtCriCodeRange.樹木1.Max AndAlso _
                gtOyaInfo.OyaApp = geOyaApp.eOyaZouen Then
            Return genumTabCriKindIndex.eWoodSekisan
        ElseIf sCode >= gtCriCodeRange.樹木2.Min AndAlso _
                sCode < gtCriCodeRange.樹木2.Max AndAlso _
                gtOyaInfo.OyaApp = geOyaApp.eOyaZouen Then
            Return genumTabCriKindIndex.eWoodSekisan
        ElseIf sCode >= gtCriCodeRange.樹木3.Min AndAlso _
                sCode < gtCriCodeRange.樹木3.Max AndAlso _
                gtOyaInfo.OyaApp = geOyaApp.eOyaZouen Then
            Return genumTabCriKindIndex.eWoodSekisan
        ElseIf sCode >= gtCriCodeRange.樹木4.Min AndAlso _
                sCode < gtCriCodeRange.樹木4.Max AndAlso _
                gtOyaInfo.OyaApp = geOyaApp.eOyaZouen Then
            Return genumTabCriKindIndex.eWoodSekisan
        ElseIf sCode >= gtCriCodeRange.エクステリア.Min AndAlso _
                sCode < gtCriCodeRange.エクステリア.Max Then
            Return genumTabCriKindIndex.eExterior
        ElseIf sCode >= gtCriCodeRange.Maker.Min AndAlso _
                sCode < gtCriCodeRange.Maker.Max Then
            Return genumTabCriKindIndex.eMaker
        ElseIf sCode >= gtCriCodeRange.ユーザ設定.Min AndAlso _
                sCode < gtCriCodeRange.ユーザ設定.Max Then
            Return genumTabCriKindIndex.eUserMade
        ElseIf sCode < gtCriCodeRange.資材.Min Then
            Return genumTabCriKindIndex.eOther
        ElseIf sCode >= gtCriCodeRange.その他1.Min AndAlso _
                sCode < gtCriCodeRange.その他1.Max Then
            Return genumTabCriKindIndex.eOther
        ElseIf sCode >= gtCriCodeRange.その他2.Min AndAlso _
                sCode < gtCriCodeRange.その他2.Max Then
            Return genumTabCriKindIndex.eOther
        ElseIf sCode >= gtCriCodeRange.その他3.Min AndAlso _
                sCode < gtCriCodeRange.その他3.Max Then
            Return genumTabCriKindIndex.eOther
        ElseIf sCode >= gtCriCodeRange.その他4.Min AndAlso _
                sCode < gtCriCodeRange.その他4.Max Then
            Return genumTabCriKindIndex.eOther
        ElseIf sCode.Length = 15 Then
            Return genumTabCriKindIndex.eSizaiKensetu
        Else
            Return genumTabCriKindIndex.eSizaiSekisan
        End If
        If Err.Number Then Err.Clear()
    End Function
    ''' <summary>
    ''' True only for codes of 10 to 15 characters that fall in one of the four 基準単価 ranges.
    ''' </summary>
    Friend Function IsKijyunTanka(ByVal sCode As String) As Boolean
        On Error Resume Next
        IsKijyunTanka = False
        If sCode Is Nothing Then
            Return False
        End If
        If sCode.Length < gnCodeKeta積算資料 OrElse sCode.Length >= gnCodeKeta代価表Min Then
            Return False
        End If
        ' The four-character bounds compare as prefixes; for example, "0500000000" lies between
        ' "0001" and "8100" and "8550000000" between "8500" and "8600", while "8150000000" matches
        ' none.
        If sCode >= gtCriCodeRange.基準単価1.Min AndAlso _
                sCode < gtCriCodeRange.基準単価1.Max Then
            Return True
        ElseIf sCode >= gtCriCodeRange.基準単価2.Min AndAlso _
                sCode < gtCriCodeRange.基準単価2.Max Then
            Return True
        ElseIf sCode >= gtCriCodeRange.基準単価3.Min AndAlso _
                sCode < gtCriCodeRange.基準単価3.Max Then
            Return True
        ElseIf sCode >= gtCriCodeRange.基準単価4.Min AndAlso _
                sCode < gtCriCodeRange.基準単価4.Max Then
            Return True
        End If
        If Err.Number Then Err.Clear()
    End Function
    ''' <summary>
    ''' Fills gtCriCodeRange; it must run before any code classification, because until then every
    ''' bound is Nothing. Each range includes its Min and excludes its Max.
    ''' </summary>
    Friend Sub InitCriCodeRange()
        On Error Resume Next
        '資材関連
        gtCriCodeRange.計算式.Min = "0000000000"
        ' Codes 0000000000 to 0000001999 are formula codes, which ValOneErase and the insertion
        ' point search in MakePlantValData treat specially.
        gtCriCodeRange.計算式.Max = "0000002000"
        gtCriCodeRange.費用項目.Min = "0000002000"
        gtCriCodeRange.費用項目.Max = "0000009000"
        gtCriCodeRange.新体系目次.Min = "0000009000"
        gtCriCodeRange.新体系目次.Max = "0000010000"
        gtCriCodeRange.労務.Min = "8100000000"
        gtCriCodeRange.労務.Max = "8200000000"
        gtCriCodeRange.機械1.Min = "8200000000"
        gtCriCodeRange.機械1.Max = "8300000000"
        gtCriCodeRange.機械2.Min = "8300000000"
        gtCriCodeRange.機械2.Max = "8400000000"
        gtCriCodeRange.機械3.Min = "8400000000"
        gtCriCodeRange.機械3.Max = "8500000000"
        gtCriCodeRange.機械4.Min = "8600000000"
        gtCriCodeRange.機械4.Max = "8700000000"
        gtCriCodeRange.機械5.Min = "8800000000"
        gtCriCodeRange.機械5.Max = "8900000000"
        gtCriCodeRange.市場単価.Min = "9600000000"
        gtCriCodeRange.市場単価.Max = "9700000000"
        ' 標準単価1 lies inside the 市場単価 range; GetUseCriKindIndex tests only the 標準単価 ranges.
        gtCriCodeRange.標準単価1.Min = "9650000000"
        gtCriCodeRange.標準単価1.Max = "9660000000"
        gtCriCodeRange.標準単価2.Min = "9200000000"
        gtCriCodeRange.標準単価2.Max = "9300000000"
        gtCriCodeRange.標準単価3.Min = "9680000000"
        gtCriCodeRange.標準単価3.Max = "9681000000"
        gtCriCodeRange.標準単価4.Min = "9681000000"
        gtCriCodeRange.標準単価4.Max = "9682000000"
        '樹木関連
        gtCriCodeRange.樹木1.Min = "1405000000"
        gtCriCodeRange.樹木1.Max = "1425000000"
        gtCriCodeRange.樹木2.Min = "1400000000"
        gtCriCodeRange.樹木2.Max = "1401000000"
        gtCriCodeRange.樹木3.Min = "1425010000"
        gtCriCodeRange.樹木3.Max = "1425030000"
        gtCriCodeRange.樹木4.Min = "1425040000"
        gtCriCodeRange.樹木4.Max = "1425050000"
        gtCriCodeRange.改良材1.Min = "1427000000"
        gtCriCodeRange.改良材1.Max = "1427070000"
        gtCriCodeRange.改良材2.Min = "1427090000"
        gtCriCodeRange.改良材2.Max = "1427100000"
        '資材以外単価で県単価に優先するコード範囲
        gtCriCodeRange.資材.Min = "0000010000"
        ' Only the Min of this range is read in this module, by GetTabCriKindIndex, so the empty
        ' Max is never compared.
        gtCriCodeRange.資材.Max = "" '最大は"9"
        'エクステリア
        gtCriCodeRange.エクステリア.Min = "9950000000"
        gtCriCodeRange.エクステリア.Max = "9952000000"
        'Maker
        gtCriCodeRange.Maker.Min = "9952000000"
        gtCriCodeRange.Maker.Max = "9953000000"
        'ユーザ設定(ユーザ追加資材)
        gtCriCodeRange.ユーザ設定.Min = "9850000000"
        gtCriCodeRange.ユーザ設定.Max = "9900000000"
        'その他1
        gtCriCodeRange.その他1.Min = "9700000000"
        gtCriCodeRange.その他1.Max = "9850000000"
        'その他2
        gtCriCodeRange.その他2.Min = "9900000000"
        gtCriCodeRange.その他2.Max = "9950000000"
        'その他3
        gtCriCodeRange.その他3.Min = "9990000000"
        gtCriCodeRange.その他3.Max = "9999999999"
        'その他4
        gtCriCodeRange.その他4.Min = "0000100000"
        gtCriCodeRange.その他4.Max = "0000200000"
        '費用項目
        gtCriCodeRange.雑費.Min = ""
        ' An empty Min includes every code, since any string compares at or above "".
        gtCriCodeRange.雑費.Max = "0000000100"
        '諸雑費
        gtCriCodeRange.諸雑費Stand.Min = "0000000003" '標準積算資料
        gtCriCodeRange.諸雑費Stand.Max = "0000000012"
        ' These bounds have 11 characters, one more than the other 10-character codes.
        gtCriCodeRange.諸雑費User.Min = "00000000401" 'ユーザー設定資料
        gtCriCodeRange.諸雑費User.Max = "00000000450"
        ' MakePlantValData inserts this code as a fixed row and removes it when the first Zappi
        ' item is zero; SijyouHosei replaces the marker row "0000000010".
        gtCriCodeRange.諸雑費 = "0000000003"
        gtCriCodeRange.植栽割増費 = "0000000009"
        gtCriCodeRange.空白行 = "0000000100"
        '部品
        gtCriCodeRange.PackageK = "0000000101"
        gtCriCodeRange.PackageR = "0000000102"
        gtCriCodeRange.PackageZ = "0000000103"
        gtCriCodeRange.PackageS = "0000000104"
        gtCriCodeRange.PackageFuyou = "0000000105"
        gtCriCodeRange.HeadHosei = "0000000106"
        gtCriCodeRange.SijyouHosei = "0000000099"
        '単価種目indexからcode
        gtCriCodeRange.小計1 = "0000000002"
        ' The 8-character totals are shorter than the 10-character row codes.
        gtCriCodeRange.小計2 = "10000004"
        gtCriCodeRange.計1 = "0000000001"
        gtCriCodeRange.計2 = "10000003"
        gtCriCodeRange.合計 = "10000002"
        gtCriCodeRange.総計 = "10000001"
        '利用規準単価byIndex
        gtCriCodeRange.基準単価1.Min = "0001"
        ' The four-character bounds act as prefixes; see IsKijyunTanka.
        gtCriCodeRange.基準単価1.Max = "8100"
        gtCriCodeRange.基準単価2.Min = "8500"
        gtCriCodeRange.基準単価2.Max = "8600"
        gtCriCodeRange.基準単価3.Min = "8700"
        gtCriCodeRange.基準単価3.Max = "8800"
        gtCriCodeRange.基準単価4.Min = "8900"
        gtCriCodeRange.基準単価4.Max = "9700"
        If Err.Number Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Converts the unit to lower case, narrow width and katakana, then maps known spellings to one
    ''' canonical form; for example, "kg", "㎏" and "ｷﾛｸﾞﾗﾑ" all give "㎏".
    ''' </summary>
    Friend Function ConvertStandardUnit(ByVal sUnit As String) As String
        On Error Resume Next
        '''''''''''''''''''''''''''''''''''''''''''''''''
        '全てを半角カナ小文字に統一する
        sUnit = StrConv(sUnit, VbStrConv.Lowercase Or VbStrConv.Narrow Or VbStrConv.Katakana)
        ' "h" and "hr" both become "時間", and "株" becomes "本".
        Select Case sUnit
            Case "m2", "㎡" : Return "m2"
            Case "km", "㎞" : Return "㎞"
            Case "mm", "㎜" : Return "㎜"
            Case "a", "ｱｰﾙ" : Return "a"
            Case "ha", "ﾍｸﾄｱｰﾙ", "ﾍｸﾀｰﾙ" : Return "ha"
            Case "km2", "k㎡" : Return "k㎡"
            Case "mm2", "m㎡" : Return "m㎡"
            Case "㍑", "l", "ﾘｯﾄﾙ" : Return "ﾘｯﾄﾙ"
            Case "k㍑", "kl", "ｷﾛﾘｯﾄﾙ" : Return "ｷﾛﾘｯﾄﾙ"
            Case "cc", "㏄", "ｼｰｼｰ" : Return "㏄"
            Case "g", "ｸﾞﾗﾑ" : Return "g"
            Case "kg", "㎏", "ｷﾛｸﾞﾗﾑ" : Return "㎏"
            Case "mg", "㎎", "ﾐﾘｸﾞﾗﾑ" : Return "㎎"
            Case "t", "ﾄﾝ", "ton" : Return "t"
            Case "秒", "sec" : Return "秒"
            Case "分", "min" : Return "分"
            Case "時間", "hr", "h" : Return "時間"
            Case "本", "株" : Return "本"
        End Select

        If Err.Number Then Err.Clear()
        ' An unmatched unit is returned in its converted form, not as originally passed.
        Return sUnit
    End Function
    ''' <summary>
    ''' Collects the header text and up to 40 detail rows of gsBeforeValCode from the shared tables
    ''' and shows them in the info form.
    ''' </summary>
    Friend Sub ShowBeforeVal()
        Dim sName As String
        Dim sStand As String
        Dim sQuite As String
        ' Indexed by row (ID − 1, from 0 to 39), then name, specification, unit and quantity.
        Dim sProg(39, 3) As String  '項目単位の存在をも含めた項目配列
        On Error Resume Next

        sName = "" : sStand = "" : sQuite = ""
        Dim drs() As DataRow
        ' If the code is not found, the header texts stay "".
        drs = gdtValCode.Select("Code='" & gsBeforeValCode & "'")
        If drs.Length > 0 Then
            sName = ThatsNull(drs(0)("vName"))
            sStand = ThatsNull(drs(0)("vStand")) & vbCrLf & ThatsNull(drs(0)("vStand2"))
            sQuite = ThatsNull(drs(0)("vQuite")) & " " & ThatsNull(drs(0)("vUnit")) & " 当り"
        End If

        Dim drsSave() As DataRow
        drsSave = gdtValSave.Select("ValCode='" & gsBeforeValCode & "'")
        For i As Integer = 0 To drsSave.Length - 1
            Dim sKeySaved As String = ThatsNull(drsSave(i)("Code")), nPos As Integer = ThatsNullInt(drsSave(i)("ID"), 0) - 1
            Select Case sKeySaved.Length
                ' Codes shorter than 8 characters are skipped; codes shorter than 16 are unit
                ' prices from gdtUsedCri; longer ones are price tables from gdtValCode.
                Case Is < gnCodeKeta計算
                    Continue For
                Case Is < gnCodeKeta代価表Min
                    Dim drsTany() As DataRow = gdtUsedCri.Select("[Code]='" & sKeySaved & "'")
                    If drsTany.Length > 0 Then
                        If Not IsDBNull(drsTany(0)("Code")) Then
                            sProg(nPos, 0) = ThatsNull(drsTany(0)("cName"))
                            sProg(nPos, 1) = ThatsNull(drsTany(0)("cStand"))
                            sProg(nPos, 2) = ThatsNull(drsTany(0)("cUnit"))
                        End If
                    End If
                    ' A unit-price row shows a quantity only when its code is above "0000000100",
                    ' the blank-row code.
                    If sKeySaved > "0000000100" Then
                        sProg(nPos, 3) = ThatsNull(drsSave(i)("Quantity1"))
                    End If
                Case Else
                    drs = gdtValCode.Select("Code='" & sKeySaved & "'")
                    If drs.Length > 0 Then
                        sProg(nPos, 0) = ThatsNull(drs(0)("vName"))
                        sProg(nPos, 1) = ThatsNull(drs(0)("vStand")) & vbCrLf & ThatsNull(drs(0)("vStand2"))
                        sProg(nPos, 2) = ThatsNull(drs(0)("vUnit"))
                    End If
                    sProg(nPos, 3) = ThatsNull(drsSave(i)("Quantity1"))

            End Select
        Next

        ' The info form object is created on first use and reused afterwards.
        If gclsInfoBeforeVal Is Nothing Then
            gclsInfoBeforeVal = New EldeBex.LpSpeInfo2023.ClassInfo
        End If
        Call gclsInfoBeforeVal.ShowFormBeforeVal(sName, sStand, sQuite, sProg, gfrmParent)

        If Err.Number Then Err.Clear()
    End Sub
    Friend gclsInfo As EldeBex.LpSpeInfo2023.ClassInfo
    Friend gclsInfoBeforeVal As EldeBex.LpSpeInfo2023.ClassInfo

    ''' <summary>
    ''' Returns the first six characters of the first Version comment when the comment is longer
    ''' than six characters and those six are numeric; otherwise it returns "".
    ''' </summary>
    Friend Function GetSourceDate() As String
        Dim sRet As String
        sRet = ""
        Using dtVersion As DataTable = gclsDbVal.DataTable("SELECT Comment FROM Version;")
            If 0 < dtVersion.Rows.Count Then
                sRet = ThatsNull(dtVersion.Rows(0)(0))
                ' For example, "123456 text" gives "123456", while a comment of exactly six
                ' characters gives "".
                If 6 < sRet.Length Then
                    If IsNumeric(sRet.Substring(0, 6)) Then
                        sRet = sRet.Substring(0, 6)
                    Else
                        sRet = ""
                    End If
                Else
                    sRet = ""
                End If
            End If
        End Using
        Return sRet
    End Function
#Region "見積項目"
    ''' <summary>
    ''' Owner window for the modal special forms and the before-value info form.
    ''' </summary>
    Friend gfrmParent As Form
    ''' <summary>
    ''' Set at the start of many routines so ShowSpeError can report the routine in which an error
    ''' occurred.
    ''' </summary>
    Friend gsProcName As String
    Friend gsSpeCodeOya As String
    ''' <summary>
    ''' Cache for GetHarborLevel, where 0 means not read yet.
    ''' </summary>
    Friend gnHarborLevel As Integer
    Friend gbOnceInfo2 As Boolean '一旦保存("Update")したことがある
    Friend gClsSpe As ClassSpecialB
    'Specialのコレクション
    Friend frmSpecials() As FormSpe, gnSpeCount As Integer
    ''' <summary>
    ''' Reset to 0 by CloseSpeForm together with the forms.
    ''' </summary>
    Private mnUsePrice As Integer ' gblUsePriceコレクション件数

#End Region


End Module
