''' <summary>
''' 特殊代価の共通処理（Null 変換・書式・丸め・設定の読み書きなど）
''' </summary>
Module ModuleSpeProc

#Region "定数・列挙"
    ''' <summary>文字列の区切り（Ctrl+A）</summary>
    Friend Const CC_Ctrl_A As String = ChrW(1)

    ''' <summary>Cri テーブルの Price 列数（0 = 未取得）</summary>
    Friend gnPriceFieldCnt As Integer

    ''' <summary>利用者が入力した行（グリッド行の UserData）</summary>
    Friend Const gciChoiTemp As Integer = genumGridCriEditable.eIsUserInput

    ''' <summary>ResizeMe が使う mcCtr の列</summary>
    Friend Enum eCtrLp
        TableWidthToBorder = genmProperty.ePropertyStart
        ctl_Type = genmProperty.eType
        ctl_Shown = genmProperty.eVisible
        ctl_HeaderBold = genmProperty.eHeadBold
        FraTitleNum = genmProperty.eLines
        SizeType = genmProperty.ePosition
        FramePosX = genmProperty.eOther
        TableWidth = genmProperty.eWidth
    End Enum

    ''' <summary>コントロールの幅の取り方（SizeType の値）</summary>
    Friend Enum eSizeType
        eListGyo = 0
        eList
        eRightEdge2
        eEdgeToForm
        eTitleOnly
        eAuto
    End Enum

    ''' <summary>LoadControl などが使う mcCtr の列</summary>
    Friend Enum genm
        ''' <summary>
        ''' genmVvP and genmColNo share the value ePropertyStart, so both names address the same
        ''' mcCtr column. A Select Case on this enum cannot tell them apart.
        ''' </summary>
        genmVvP = genmProperty.ePropertyStart
        genmColNo = genmProperty.ePropertyStart
        genmControl = genmProperty.eType
        genmGrid = genmProperty.eGridItem
        genmCaption = genmProperty.eCaption
        ''' <summary>
        ''' genmHead and genmLabel both map to eHead and name the same column.
        ''' </summary>
        genmHead = genmProperty.eHead
        genmLabel = genmProperty.eHead
        genmNoEdit = genmProperty.eLocked
        genmSpace = genmProperty.eOther2
    End Enum

    ''' <summary>単価グリッドの表示形式（genm.genmGrid の値）</summary>
    Friend Enum genmGridMode
        eModeDefn = 0
        eDiagCheck
        eUserData1
        eUserData2
        eUserTitle1
        eUserTitle2
        eUserTitle3
        eDiagTitle1
        eDiagTitle2
    End Enum

    ''' <summary>単価グリッドの列番号</summary>
    Friend Enum genGridIndex
        eRow = 1
        eCode = 2
        eName = 3
        eStand = 4
        eUnit = 5
        ''' <summary>
        ''' ePrice and eCRate are both 6, so the price and rate share one grid column.
        ''' </summary>
        ePrice = 6
        eCRate = 6
    End Enum

    ''' <summary>mcCtr の種類（列 1）の値</summary>
    Friend Enum genmCtrlType
        eFrame = genmControl.eFrame
        eSprLabel = genmControl.eValInfo
        eSummLabel = genmControl.eValContent
    End Enum

    ''' <summary>単価グリッド行の扱い（ビット）</summary>
    <Flags()> Friend Enum genumGridCriLine
        ''' <summary>
        ''' Each member is a distinct power of two, so a row can carry several at once. For example,
        ''' eCheckUnit Or eCheckLand gives 5, and each bit is tested separately with And.
        ''' </summary>
        eCheckUnit = 1
        eCheckEdited = 2
        eCheckLand = 4
        eCheckKen = 8
    End Enum

    ''' <summary>リンク先コントロールの種類</summary>
    Friend Enum genctmCtrKind
        vbLine = 0
        vbFrame = genmControl.eFrame
        vbCri = genmControl.eGrid
    End Enum

    ''' <summary>親アプリケーションの種類</summary>
    Friend Enum genumAppKind
        eSpe = geOyaApp.eOyaZouen
    End Enum

#End Region

#Region "Null 変換"
    Friend Function ThatsNull(ByVal vValue As Object) As String
        ' Nothing and DBNull both come back as "". Callers can then test for "" without knowing
        ' which kind of missing value they received.
        If vValue Is Nothing OrElse IsDBNull(vValue) Then Return ""
        Return vValue.ToString
    End Function

    Friend Function ThatsNullNum(ByVal vValue As Object, Optional ByVal cDefault As Decimal = 0) As Decimal
        Try
            ' Nothing, DBNull and non-numeric text all return cDefault. The Catch handles text
            ' that IsNumeric accepts but CDec cannot hold, such as "1E30", which is beyond the
            ' Decimal range.
            If Not IsNumeric(vValue) Then Return cDefault
            Return CDec(vValue)
        Catch
            Return cDefault
        End Try
    End Function

    Friend Function ThatsNullCur(ByVal vValue As Object, Optional ByVal cDefault As Decimal = 0) As Decimal
        Return ThatsNullNum(vValue, cDefault)
    End Function

    Friend Function ThatsNullInt(ByVal vValue As Object, Optional ByVal nDefault As Integer = 0) As Integer
        Try
            If Not IsNumeric(vValue) Then Return nDefault
            ' Int floors toward negative infinity before CInt, so 2.7 gives 2 and -2.3 gives -3.
            ' CInt alone would round instead. A value outside the Integer range fails in CInt and
            ' returns nDefault.
            Return CInt(Int(CDec(vValue)))
        Catch
            Return nDefault
        End Try
    End Function

    Friend Function ThatsNullBln(ByVal vValue As Object, Optional ByVal bDefault As Boolean = False) As Boolean
        ' Missing or empty input returns bDefault. Whitespace-only text is not "" here, so it goes
        ' on to GetToBln, which trims it to "" and returns False rather than bDefault.
        If vValue Is Nothing OrElse IsDBNull(vValue) OrElse ThatsNull(vValue) = "" Then Return bDefault
        Return GetToBln(vValue)
    End Function

    ''' <summary>"True"/"-1"/0 以外の数値 → True、それ以外 → False</summary>
    Friend Function GetToBln(ByVal vValue As Object) As Boolean
        ' The value is trimmed before the tests. Numeric text is true when it is not zero, so "-1"
        ' and "2" give True while "0" and "0.00" give False. Any other text is true only when it
        ' equals "True" ignoring case, so "yes" gives False.
        Dim s As String = ThatsNull(vValue).Trim
        If IsNumeric(s) Then Return CDec(s) <> 0
        Return String.Compare(s, "True", True) = 0
    End Function

    Friend Function GetBool(ByVal vValue As Object) As Boolean
        Return GetToBln(vValue)
    End Function

    Friend Function GetBlnToNum(ByVal bValue As Boolean) As Integer
        Return If(bValue, 1, 0)
    End Function
#End Region

#Region "文字列"
    ''' <summary>Shift_JIS でのバイト数</summary>
    Friend Function GetLenB(ByVal sValue As String) As Integer
        ' Code page 932 is Shift_JIS. Full-width characters count as two bytes and ASCII
        ' characters as one, so "aあ" gives 3. Nothing counts as 0 because ThatsNull turns it into
        ' "".
        Return System.Text.Encoding.GetEncoding(932).GetByteCount(ThatsNull(sValue))
    End Function

    ''' <summary>";" 区切りの n 番目（1 から）。無ければ ""</summary>
    Friend Function ChooseData(ByVal sData As String, ByVal nIndex As Integer) As String
        ' Indexing starts at 1. For "a;b", index 1 gives "a" and 3 gives "". An index below 1 also
        ' gives "" instead of raising an error.
        Dim as1() As String = Split(ThatsNull(sData), ";")
        If nIndex < 1 OrElse nIndex > as1.Length Then Return ""
        Return as1(nIndex - 1)
    End Function

    ''' <summary>文字列中の数字部分（"ARGV12" → 12、"2UP" → 2）。無ければ 0</summary>
    Friend Function GetInNum(ByVal sText As String) As Integer
        ' Digits are gathered from anywhere in the text, not just one run, so "A1B2" gives 12. A
        ' minus sign is kept only before anything else has been gathered, so "-2UP" gives -2 and
        ' "2-3" gives 23. Text with no digits leaves "" or "-", which ThatsNullInt turns into 0.
        Dim s As String = ""
        For Each c As Char In ThatsNull(sText)
            If Char.IsDigit(c) OrElse (c = "-"c AndAlso s = "") Then s &= c
        Next
        Return ThatsNullInt(s, 0)
    End Function

    ''' <summary>文字列中の数字以外の部分（"2UP" → "UP"）</summary>
    Friend Function GetInStr(ByVal sText As String) As String
        Dim s As String = ""
        For Each c As Char In ThatsNull(sText)
            ' Every digit and every minus sign is dropped, wherever it appears. The rest is
            ' trimmed and upper-cased, so "2up" gives "UP" and "0 down" gives "DOWN". That is the
            ' form Fract compares against.
            If Not (Char.IsDigit(c) OrElse c = "-"c) Then s &= c
        Next
        Return s.Trim.ToUpper
    End Function

    ''' <summary>全角・半角の空白をすべて除く</summary>
    Friend Function Atrim(ByVal sText As Object) As String
        ' ChrW(&H3000) is the full-width ideographic space. Spaces inside the text are removed as
        ' well as those at the ends, while tabs and line breaks are left as they are.
        Return ThatsNull(sText).Replace(ChrW(&H3000), "").Replace(" ", "")
    End Function

    ''' <summary>フルパスのフォルダ部分（末尾の区切りを含む）</summary>
    Friend Function GetFilePath(ByVal sFileFullName As String) As String
        ' Both "\" and "/" count as separators, and the last one found wins. "C:\a\b.txt" gives
        ' "C:\a\". A bare file name gives "". Nothing also gives "", because i is -1 and Substring
        ' is never reached.
        Dim i As Integer = ThatsNull(sFileFullName).LastIndexOfAny(New Char() {"\"c, "/"c})
        If i < 0 Then Return ""
        Return sFileFullName.Substring(0, i + 1)
    End Function

    Friend Sub SortArray(ByRef sArray() As String)
        ' Ordinal comparison orders by character code with no culture rules, so "B" sorts before
        ' "a". A Nothing array is left untouched.
        If sArray IsNot Nothing Then Array.Sort(sArray, StringComparer.Ordinal)
    End Sub

    Friend Function GetShortP() As String
        ' The result is assembled from fixed one- and two-letter pieces, so every call returns the
        ' same string.
        Dim s As String = "p"
        Dim pp As String = "B"
        Dim oo As String = "o"
        oo = oo & "n"
        Return "L" & s & pp & oo
    End Function
#End Region

#Region "書式"
    Friend Function FormatPaddingZero(ByVal o As Object, ByVal ZeroFormat As String) As String
        ' Only Nothing gives "". DBNull and non-numeric text pass through ThatsNullNum and are
        ' formatted as 0. An empty format falls back to "0", and 5 with "000" gives "005".
        If o Is Nothing Then Return ""
        If ThatsNull(ZeroFormat).Length = 0 Then ZeroFormat = "0"
        Return ThatsNullNum(o).ToString(ZeroFormat)
    End Function

    ''' <summary>数値は末尾の 0 を除いた文字列、それ以外はそのまま</summary>
    Friend Function FormatToString(ByVal o As Object) As String
        If Not IsNumeric(o) Then Return ThatsNull(o)
        Dim s As String = ThatsNullNum(o).ToString
        ' Trailing zeros are stripped only when a "." is present, so "100" keeps its zeros. 1.500
        ' gives "1.5", and 2.0 first becomes "2." and then "2".
        If s.IndexOf(".") > -1 Then s = s.TrimEnd("0"c).TrimEnd("."c)
        Return s
    End Function

    Friend Function FormatNumericDecimal(ByVal o As Object, ByVal DecimalFormat As String) As String
        ' Non-numeric input is returned as plain text instead of being formatted as 0, unlike
        ' FormatPaddingZero.
        If Not IsNumeric(o) Then Return ThatsNull(o)
        Return ThatsNullNum(o).ToString(DecimalFormat)
    End Function

    Friend Function FormatDate(ByVal o As Object, ByVal DateFormat As String) As String
        If Not IsDate(o) Then Return ThatsNull(o)
        Return CDate(o).ToString(DateFormat)
    End Function

    ''' <summary>単価セルの表示（3 桁区切り、小数は必要な桁だけ）</summary>
    Friend Function GetNumFormat(ByVal o As Object) As String
        If Not IsNumeric(o) Then Return ThatsNull(o)
        ' At most four decimals are shown, and zeros after the point are dropped. For example,
        ' 1234.5 gives "1,234.5", 12 gives "12" and 0.123456 gives "0.1235".
        Return ThatsNullNum(o).ToString("#,##0.####")
    End Function

    ''' <summary>単価として正しければ ""、そうでなければメッセージ</summary>
    Friend Function CheckGridPriceErr(ByVal sText As String) As String
        ' The blank check comes first, so empty or whitespace-only input gets the "please enter"
        ' message, not the "must be numeric" one. The empty string is the success result.
        If ThatsNull(sText).Trim = "" Then Return "単価を入力してください。"
        If Not IsNumeric(sText) Then Return "単価は数値で入力してください。"
        Return ""
    End Function
#End Region

#Region "丸め（計算式の ROUND・FRACT・EFFECT など）"
    ''' <summary>小数 nDigit 桁に四捨五入（負の桁は整数部）</summary>
    Friend Function RoundCur(ByVal vValue As Object, ByVal nDigit As Object) As Decimal
        ' The value is scaled by 10^nDigit, rounded with halves going away from zero, and scaled
        ' back. 2.345 with 2 gives 234.5, then 235, then 2.35. 1234.5 with -2 gives 12.345, then
        ' 12, then 1200.
        Dim p As Decimal = Pow10(ThatsNullInt(nDigit))
        Return Math.Round(ThatsNullNum(vValue) * p, MidpointRounding.AwayFromZero) / p
    End Function

    Friend Function RoundCur2(ByVal vValue As Object, ByVal nDigit As Object) As Decimal
        Return RoundCur(vValue, nDigit)
    End Function

    ''' <summary>小数 nDigit 桁に切り上げ（0 から遠い方へ）</summary>
    Friend Function RoundUpCur(ByVal vValue As Object, ByVal nDigit As Object) As Decimal
        Dim p As Decimal = Pow10(ThatsNullInt(nDigit))
        Dim d As Decimal = ThatsNullNum(vValue) * p
        ' Negative values use Floor so that both signs move away from zero. For example, -1.231
        ' with 2 gives -123.1, then -124, then -1.24.
        Return If(d < 0, Math.Floor(d), Math.Ceiling(d)) / p
    End Function

    ''' <summary>小数 nDigit 桁に切り捨て（0 の方へ）</summary>
    Friend Function RoundDownCur(ByVal vValue As Object, ByVal nDigit As Object) As Decimal
        Dim p As Decimal = Pow10(ThatsNullInt(nDigit))
        ' Truncate drops the fraction toward zero, so -1.239 with 2 gives -1.23 and 1.239 gives
        ' 1.23.
        Return Math.Truncate(ThatsNullNum(vValue) * p) / p
    End Function

    ''' <summary>端数処理：sRound は桁数と方法（"2UP" "0DOWN" "1"）</summary>
    Friend Function Fract(ByVal vValue As Object, ByVal sRound As Object) As Decimal
        ' sRound is split into a digit count and a method word. "2UP" gives RoundUpCur with 2
        ' digits. "0DOWN" truncates to an integer. "1" has no word and rounds to 1 decimal. Any
        ' unknown word also rounds normally, and missing digits mean 0.
        Dim nDigit As Integer = GetInNum(ThatsNull(sRound))
        Select Case GetInStr(ThatsNull(sRound))
            Case "UP" : Return RoundUpCur(vValue, nDigit)
            Case "DOWN" : Return RoundDownCur(vValue, nDigit)
            Case Else : Return RoundCur(vValue, nDigit)
        End Select
    End Function

    ''' <summary>有効数字 nEffect 桁に四捨五入</summary>
    Friend Function Effect(ByVal vValue As Object, ByVal nEffect As Object) As Decimal
        ' EffectDigit converts a count of significant digits into decimal places, so 1234 with 2
        ' gives -2 and rounds to 1200. 0.012345 with 3 gives 4 places and rounds to 0.0123.
        Return RoundCur(vValue, EffectDigit(vValue, nEffect))
    End Function

    Friend Function EffectUp(ByVal vValue As Object, ByVal nEffect As Object) As Decimal
        Return RoundUpCur(vValue, EffectDigit(vValue, nEffect))
    End Function

    Friend Function EffectDown(ByVal vValue As Object, ByVal nEffect As Object) As Decimal
        Return RoundDownCur(vValue, EffectDigit(vValue, nEffect))
    End Function

    ''' <summary>有効数字 nEffect 桁を残す小数桁（1234 と 2 → -2）</summary>
    Private Function EffectDigit(ByVal vValue As Object, ByVal nEffect As Object) As Integer
        Dim d As Decimal = Math.Abs(ThatsNullNum(vValue))
        ' Zero has no leading digit for Log10, so it keeps 0 places. Rounding zero gives zero
        ' anyway.
        If d = 0 Then Return 0
        ' Floor(Log10) is the exponent of the leading digit. For 1234 it is 3, so 2 significant
        ' digits give 2 - 3 - 1 = -2.
        Return ThatsNullInt(nEffect) - CInt(Math.Floor(Math.Log10(CDbl(d)))) - 1
    End Function

    Private Function Pow10(ByVal n As Integer) As Decimal
        Dim p As Decimal = 1
        ' The power is built by repeated Decimal multiplication so that it stays exact. Decimal
        ' can hold at most 10^28, so larger magnitudes overflow.
        For i As Integer = 1 To Math.Abs(n)
            p *= 10D
        Next
        ' A negative exponent returns the reciprocal, so -2 gives 0.01. Dividing by that in
        ' RoundCur then multiplies the value back up.
        Return If(n < 0, 1D / p, p)
    End Function
#End Region

#Region "画面"
    Friend Sub ToZeroIjou(ByRef a As Integer, Optional ByRef b As Integer = 0)
        ' The arguments are clamped in place through ByRef. Because b is optional, one call can
        ' clamp either one value or two.
        If a < 0 Then a = 0
        If b < 0 Then b = 0
    End Sub

    Friend Function GetScrollBarWidth() As Integer
        Return SystemInformation.VerticalScrollBarWidth
    End Function

    Friend Sub SetControlnputMaxLength(ByVal ctrl As Control, ByVal nMax As Integer)
        ' Controls that are neither TextBox nor ComboBox are left unchanged.
        If TypeOf ctrl Is TextBox Then
            DirectCast(ctrl, TextBox).MaxLength = nMax
        ElseIf TypeOf ctrl Is ComboBox Then
            DirectCast(ctrl, ComboBox).MaxLength = nMax
        End If
    End Sub
#End Region

#Region "データベース"
    ''' <summary>使用する県単価の県 ID（_CriBaseInd で使用中のもの）。無ければ -1</summary>
    Friend Function GetKenId() As Integer
        ' With no work database, -1 is returned, the same as when no row is found.
        If gclsDbWork Is Nothing Then Return -1
        ' Only rows with Used not equal to 0 count. Sorting by PrefId means the lowest such id is
        ' chosen when several are marked.
        Using dt As DataTable = gclsDbWork.DataTable("SELECT PrefId FROM _CriBaseInd WHERE Used<>0 ORDER BY PrefId;")
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return -1
            Return ThatsNullInt(dt.Rows(0)("PrefId"), -1)
        End Using
    End Function

    ''' <summary>Cri テーブルの Price 列の数（10 以上）</summary>
    Friend Function GetPriceFieldCnt() As Integer
        If gnPriceFieldCnt = 0 Then
            ' 10 is the floor. The count replaces it only when larger, and if gclsDbCri is Nothing
            ' the 10 is cached and kept.
            gnPriceFieldCnt = 10
            If gclsDbCri IsNot Nothing Then
                Dim asNames() As String = gclsDbCri.GetDbFieldNames("Cri")
                If asNames IsNot Nothing Then
                    ' A column counts only when the text after "Price" is numeric. Price1 through
                    ' Price12 give 12, while "Price" alone and "PriceUnit" are not counted.
                    Dim n As Integer = asNames.Count(Function(s) s IsNot Nothing AndAlso s.StartsWith("Price", StringComparison.OrdinalIgnoreCase) AndAlso IsNumeric(s.Substring(5)))
                    If n > gnPriceFieldCnt Then gnPriceFieldCnt = n
                End If
            End If
        End If
        Return gnPriceFieldCnt
    End Function

    ''' <summary>LpSet の Setting に設定を保存する（"NotSave"・-999999999 の値は書かない）</summary>
    Friend Sub SaveDBSetting(ByVal eSettingType As genumSettingType, ByVal sName As String,
                Optional ByVal sStrValue As String = vbTab & "NotSave" & vbTab,
                Optional ByVal cNumValue As Decimal = -999999999,
                Optional ByVal bWorkFile As Boolean = True)
        If gclsDbSet Is Nothing Then Exit Sub
        ' Each optional value is written only if it differs from its default sentinel, so a caller
        ' can update StrValue without touching NumValue. It follows that the exact sentinel values
        ' can never be saved through this method.
        Dim bStr As Boolean = sStrValue <> vbTab & "NotSave" & vbTab
        Dim bNum As Boolean = cNumValue <> -999999999
        ' If the count query fails, SettingCommand returns Nothing. CInt turns that into 0, so a
        ' failure leads to the INSERT path.
        Dim nCount As Integer = CInt(SettingCommand("SELECT COUNT(*) FROM Setting WHERE [Type]=? AND [Name]=?", CInt(eSettingType), sName))
        If nCount > 0 Then
            If bStr Then SettingCommand("UPDATE Setting SET StrValue=? WHERE [Type]=? AND [Name]=?", sStrValue, CInt(eSettingType), sName)
            If bNum Then SettingCommand("UPDATE Setting SET NumValue=? WHERE [Type]=? AND [Name]=?", cNumValue, CInt(eSettingType), sName)
        Else
            ' On insert, a value that was not supplied is stored as "" or 0 rather than as its
            ' sentinel.
            SettingCommand("INSERT INTO Setting ([Type],[Name],StrValue,NumValue) VALUES (?,?,?,?)", CInt(eSettingType), sName, If(bStr, sStrValue, ""), If(bNum, cNumValue, 0D))
        End If
    End Sub

    ''' <summary>LpSet の Setting の数値設定（無ければ nInitValue）</summary>
    Friend Function GetDBSettingNumValueInteger(ByVal eSettingType As genumSettingType, ByVal sName As String,
                Optional ByVal bWorkFile As Boolean = True, Optional ByVal nInitValue As Integer = 0) As Integer
        If gclsDbSet Is Nothing Then Return nInitValue
        ' A missing row or a failed query returns Nothing, which gives nInitValue. A stored
        ' fractional NumValue is floored by ThatsNullInt.
        Dim v As Object = SettingCommand("SELECT NumValue FROM Setting WHERE [Type]=? AND [Name]=?", CInt(eSettingType), sName)
        Return ThatsNullInt(v, nInitValue)
    End Function

    ''' <summary>
    ''' OleDb parameters are positional, so aValues must be in the same order as the "?" marks in
    ''' sSql. Any exception returns Nothing, which callers cannot tell apart from an empty result.
    ''' </summary>
    Private Function SettingCommand(ByVal sSql As String, ByVal ParamArray aValues() As Object) As Object
        Dim key As New Object
        Try
            gclsDbSet.ConnectionOpen(key)
            Using cmd As New OleDbCommand(sSql, gclsDbSet.GetCon())
                For Each v As Object In aValues
                    cmd.Parameters.AddWithValue("?", v)
                Next
                ' The prefix test is case-sensitive, so only an upper-case "SELECT" returns the
                ' first cell of the first row. Every other statement returns the affected row
                ' count.
                If sSql.StartsWith("SELECT") Then Return cmd.ExecuteScalar()
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Return Nothing
        Finally
            ' Finally runs after either Return and after the Catch. It passes ConnectionClose the
            ' same key object that ConnectionOpen received.
            gclsDbSet.ConnectionClose(key)
        End Try
    End Function
#End Region

End Module
