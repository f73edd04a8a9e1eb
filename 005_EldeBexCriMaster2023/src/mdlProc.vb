' Shared helpers used across the program. The ThatsNull family turns database values into plain
' strings and numbers with fallbacks, and most other helpers build on it. The rest cover SQL
' literal text, input checks, rounding, path text, Shift-JIS byte lengths, plant-spec label
' mapping, and reading and writing settings and memos through the global gclsDbSet and gclsDbCri
' objects. The Check*Error functions return an empty string when the input passes and a Japanese
' message when it fails. Most routines catch their own errors and return a fallback value, and
' some show the error in a message box only when gbStaffMode is set.
Option Strict Off
Option Explicit On
Module mdlProc
    ''' <summary>
    ''' SaveDBSetting and the GetDBSetting* readers write these numbers into the Setting.[Type]
    ''' column and filter on them, so changing a value would disconnect rows that are already
    ''' stored.
    ''' </summary>
    Friend Enum genumSettingType
        eSave = 1
        eTemp = 2
        eSystem = 3
    End Enum

    Friend Function AddYenMark(ByVal sDir As String) As String
        ' フォルダ文字列の最後が　￥　もしくは　/　でなければ　￥　を加算する

        Dim bYen As Boolean
        Dim sYen As String

        ' The result starts as an empty string, so an empty sDir yields "" rather than a lone
        ' separator.
        AddYenMark = ""

        If Len(sDir) = 0 Then
            Exit Function
        End If

        ' Either separator counts as already terminated. For example, "C:\data" becomes
        ' "C:\data\", while "C:\data\" and "http:/x/" come back unchanged.
        bYen = False
        sYen = Right(sDir, 1)
        If sYen = "\" Then bYen = True
        If sYen = "/" Then bYen = True

        If bYen = False Then
            AddYenMark = sDir & "\"
        Else
            AddYenMark = sDir
        End If
    End Function
    Friend Function ToNullString(ByVal vValue As Object) As String
        '-------------------------------------------------------------------------------
        ' 機能      : DBのNull値を処理し DB挿入用の文字列を作成する
        ' 機能説明  : 引数１：DBから読込んだ値
        ' 返り値    : DB挿入用の文字列
        '-------------------------------------------------------------------------------
        On Error GoTo ERROR_

        ' Nothing, DBNull and values whose text is empty all give the bare keyword NULL. Other
        ' values are returned as unquoted text, so this suits numeric columns. AddSingleQuote is
        ' the quoted counterpart for text.
        If vValue Is Nothing Then
            ' NULL
            ToNullString = "NULL"
        ElseIf IsDBNull(vValue) Then
            ' NULL
            ToNullString = "NULL"
        Else
            If ThatsNull(vValue).Length > 0 Then
                ToNullString = ThatsNull(vValue)
            Else
                ToNullString = "NULL"
            End If
        End If

' The label is also reached on the normal path, where Err.Number is 0 and nothing happens. After
' an error the result keeps whatever was assigned before the failure.
ERROR_:
        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "ToNullString")
            Err.Clear()
        End If
    End Function
    Friend Function FormatNumComma(ByVal vValue As Object) As String
        '-------------------------------------------------------------------------------
        ' 機能      : DBのNull値を処理し カンマ区切り文字列を作成する
        ' 機能説明  : 引数１：DBから読込んだ値
        ' 返り値    : カンマ区切り文字列
        '-------------------------------------------------------------------------------
        On Error GoTo ERROR_

        ' Null or non-numeric input is shown as "0" instead of an empty cell.
        If vValue Is Nothing Then
            ' NULL
            FormatNumComma = "0"
        ElseIf IsDBNull(vValue) Then
            ' NULL
            FormatNumComma = "0"
        Else
            If IsNumeric(vValue) Then
                Dim cValue As Decimal = ThatsNullNum(vValue)
                ' The pattern is chosen by whether a fractional part exists. 1234.5 gives
                ' "1,234.5" and 1234 gives "1,234". For -1234.5, Int gives -1235, so the
                ' difference is 0.5 and the decimal pattern is still used.
                If cValue - Int(cValue) > 0 Then
                    ' The pattern shows at most two decimals. For example, 1234.567 is formatted
                    ' as "1,234.57".
                    FormatNumComma = Format(cValue, "#,##0.0#")
                Else
                    FormatNumComma = Format(cValue, "#,##0")
                End If
            Else
                FormatNumComma = "0"
            End If
        End If

ERROR_:
        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "FormatNumComma")
            Err.Clear()
        End If

    End Function
    Friend Function AddSingleQuote(ByVal vValue As Object) As String
        '-------------------------------------------------------------------------------
        ' 機能      : DBのNull値を処理し DB挿入用の文字列を作成する
        ' 機能説明  : 引数１：DBから読込んだ値
        ' 返り値    : DB挿入用の文字列
        '-------------------------------------------------------------------------------
        On Error GoTo ERROR_

        If vValue Is Nothing Then
            ' NULL
            AddSingleQuote = "NULL"
        ElseIf IsDBNull(vValue) Then
            ' NULL
            AddSingleQuote = "NULL"
        Else
            ' An empty string is treated the same as a null and becomes NULL, so an empty text
            ' value cannot be written through this helper.
            Dim sValue As String = ThatsNull(vValue)
            If Len(sValue) > 0 Then
                ' Each embedded apostrophe is doubled inside the quoted literal. For example,
                ' O'Neil becomes 'O''Neil'.
                AddSingleQuote = "'" & Replace(sValue, "'", "''") & "'"
            Else
                AddSingleQuote = "NULL"
            End If
        End If

ERROR_:
        If Err.Number <> 0 Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "AddSingleQuote")
            Err.Clear()
        End If

    End Function
    Friend Function CheckHcwError(ByVal sValue As String) As String
        '-------------------------------------------------------------------------------
        ' 機能      : 規格数値のエラーチェック
        ' 機能説明  : 引数１：チェックする規格
        ' 返り値    : エラーメッセージ
        '-------------------------------------------------------------------------------
        Dim sRet As String
        Dim sError As String
        Dim nData As Integer
        Dim dData As Double

        sRet = ""

        ' Under Resume Next a failing conversion does not stop the checks. Any pending error
        ' replaces the message at the end.
        On Error Resume Next

        ' Text longer than 7 characters is rejected before any numeric test, so "1000.001" (8
        ' characters) reports "too large" instead of the decimal-places message.
        Select Case Len(sValue)
            Case 0
                sError = "値を入力してください"
            Case Is > 7
                sError = "値が大きすぎます。"
            Case Else
                ' 数値？
                If Not IsNumeric(sValue) Then
                    sError = "数値を入力してください。"
                    ' This jump skips the range and decimal checks, which need a valid number.
                    GoTo NEXT_STEP
                End If
                ' ０以下、1000初過ぎは警告
                dData = CType(sValue, Double)
                ' The accepted range is above 0 and at most 1000. For example, 0 and -3 get the
                ' "greater than 0" message and 1000.5 gets "too large".
                Select Case dData
                    Case Is > 1000
                        sError = "値が大きすぎます。"
                    Case Is <= 0
                        sError = "０より大きい値を入力してください。"
                    Case Else
                        ' 小数点以下３桁以上不可
                        nData = InStr(sValue, ".")
                        ' The number of digits after the point is the length minus the point's
                        ' position. For "1.234", InStr gives 2 and Len gives 5, so 3 digits fail.
                        ' "12.34" passes.
                        If nData > 0 Then
                            If Len(sValue) - nData > 2 Then
                                sError = "小数点以下は２桁までで入力してください。"
                            End If
                        End If
                End Select
        End Select

NEXT_STEP:
        If Len(sError) > 0 Then
            sRet = sError
        End If

        ' An empty return means the value is acceptable. Any runtime error is reported by its
        ' description instead.
        If Err.Number <> 0 Then
            CheckHcwError = Err.Description
            Err.Clear()
        Else
            CheckHcwError = sRet
        End If
    End Function
    ''' <summary>
    ''' The accepted range is whole numbers from 1 to 2000. Converting to Short makes values beyond
    ''' that type's range raise overflow (error 6).
    ''' </summary>
    Friend Function CheckIndexError(ByVal sValue As String) As String
        '-------------------------------------------------------------------------------
        ' 機能      : 並び順のエラーチェック
        ' 機能説明  : 引数１：チェックする文字列
        ' 返り値    : エラーメッセージ
        '-------------------------------------------------------------------------------

        Dim sRet As String
        Dim nData As Integer

        sRet = ""
        On Error Resume Next

        If IsNumeric(sValue) Then
            ' On overflow, such as "40000", nData stays 0, so the next check briefly sets the "1
            ' or more" message. The error-6 test after it then overwrites it with "too large", so
            ' that test must stay last.
            nData = CType(sValue, Short)
            If nData > 2000 Then
                sRet = "値が大きすぎます。"
            End If
            If nData <= 0 Then
                sRet = "１以上の値を入力してください。"
            End If
            If Err.Number = 6 Then
                sRet = "値が大きすぎます。"
            End If
        Else
            sRet = "数値を入力してください。"
        End If

        ' Other runtime errors are reported by their description only when no validation message
        ' was set.
        If Err.Number > 0 And sRet = "" Then
            sRet = Err.Description
        End If

        CheckIndexError = sRet

        If Err.Number Then
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Empty input is accepted and returns "". Otherwise the value must be a number from 0 to
    ''' 100000000 with at most two decimal places.
    ''' </summary>
    Friend Function CheckPriceError(ByVal sValue As String) As String
        '-------------------------------------------------------------------------------
        ' 機能      : 単価のエラーチェック
        ' 機能説明  : 引数１：チェックする文字列
        ' 返り値    : エラーメッセージ
        '-------------------------------------------------------------------------------

        Dim sRet As String
        Dim nData As Integer

        sRet = ""
        On Error Resume Next

        If sValue <> "" Then
            If IsNumeric(sValue) Then
                ' A value beyond the Integer range, such as "3000000000", fails here with error 6
                ' and is reported as "too large" below.
                nData = CType(sValue, Integer)
                If nData > 100000000 Then
                    sRet = "値が大きすぎます。"
                End If
                If nData < 0 Then
                    sRet = "０以上の値を入力してください。"
                End If
                If Err.Number = 6 Then
                    sRet = "値が大きすぎます。"
                End If
                ' The decimal-places check reads the original text, not nData, so "12.345" is
                ' rejected even though its Integer conversion succeeded.
                If sRet = "" Then
                    nData = InStr(sValue, ".")
                    If nData > 0 Then
                        If Len(sValue) - nData > 2 Then
                            sRet = "小数点以下は２桁までで入力してください。"
                        End If
                    End If
                End If
            Else
                sRet = "数値を入力してください。"
            End If
        End If

        If Err.Number > 0 And sRet = "" Then
            sRet = Err.Description
        End If

        CheckPriceError = sRet

        If Err.Number Then
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Length is measured in Shift-JIS bytes through GetLenB, so nMaxLength is a byte count. For
    ''' example, a two-character kanji name needs a limit of at least 4.
    ''' </summary>
    Friend Function CheckNameError(ByVal sValue As String, ByVal bEmptyOK As Boolean, ByVal nMaxLength As Integer) As String
        '-------------------------------------------------------------------------------
        ' 機能      : 名称・工種コード等のエラーチェック
        ' 機能説明  : 引数１：チェックする文字列
        '           : 引数２：空文字状態が可のときTrue
        '           : 引数３：最大文字数値
        ' 返り値    : エラーメッセージ
        '-------------------------------------------------------------------------------
        Dim sRet As String

        sRet = ""
        On Error Resume Next

        ' RTrim makes a value of only trailing spaces count as empty when empty input is not
        ' allowed.
        If Not bEmptyOK And RTrim(sValue).Length = 0 Then
            sRet = "名称を入力してください。"
        End If

        ' This check runs after the empty check and overwrites its message. For example, "   "
        ' with a limit of 2 reports "too long".
        If GetLenB(sValue) > nMaxLength Then
            sRet = "入力した文字が長すぎます。"
        End If

        If Err.Number <> 0 Then
            CheckNameError = Err.Description
            Err.Clear()
        Else
            CheckNameError = sRet
        End If
    End Function
    ''' <summary>
    ''' The check is by instance: it is True only when this exact object is in
    ''' Application.OpenForms. Another open instance of the same form class does not count.
    ''' </summary>
    Friend Function IsLoadedForm(ByRef frm As Windows.Forms.Form) As Boolean
        '-------------------------------------------------------------------------------
        ' 機能      : 指定されたフォームが起動中かどうか
        ' 機能説明  : 引数１：チェックするフォーム
        ' 返り値    : True:起動中
        '-------------------------------------------------------------------------------
        Dim nLoop As Integer
        Dim bRet As Boolean

        On Error Resume Next

        ' A form that has been closed is no longer in OpenForms, so it returns False even though
        ' the reference is still held.
        For nLoop = 0 To Windows.Forms.Application.OpenForms.Count - 1
            If Windows.Forms.Application.OpenForms.Item(nLoop) Is frm Then
                bRet = True
                Exit For
            End If
        Next

        IsLoadedForm = bRet

        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "IsLoadedForm")
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Returns the display label for a price category. Unlisted values, and eNon, give an empty
    ''' string.
    ''' </summary>
    Friend Function GetCriKindName(ByVal eKind As genumCriKind) As String
        '-------------------------------------------------------------------------------
        ' 機能      : 単価区分名を取得する
        ' 機能説明  : 引数１：区分
        ' 返り値    : 単価区分名
        '-------------------------------------------------------------------------------
        Select Case eKind
            Case genumCriKind.eNon
                GetCriKindName = ""
            Case genumCriKind.eSizaiSekisan
                ' When gbExistCriKensetu is set, the two-source categories get a suffix naming the
                ' source, so they can be told apart from their 建設物価 counterparts.
                If gbExistCriKensetu Then
                    GetCriKindName = "材料単価 - 積算資料"
                Else
                    GetCriKindName = "材料単価"
                End If
            Case genumCriKind.eSizaiKensetu
                GetCriKindName = "材料単価 - 建設物価"
            Case genumCriKind.eKikai
                GetCriKindName = "機械損料"
            Case genumCriKind.eOther
                GetCriKindName = "その他の単価"
            Case genumCriKind.eRoumu
                GetCriKindName = "労務単価"
            Case genumCriKind.eExt
                GetCriKindName = "エクステリア単価"
            Case genumCriKind.eWood
                If gbExistCriKensetu Then
                    GetCriKindName = "樹木単価 - 積算資料"
                Else
                    GetCriKindName = "樹木単価"
                End If
            Case genumCriKind.eWoodKensetu
                GetCriKindName = "樹木単価 - 建設物価"
            Case genumCriKind.eWoodStand
                GetCriKindName = "規格樹木"
            Case genumCriKind.eUser
                GetCriKindName = "ユーザー設定"
            Case genumCriKind.eGomi
                GetCriKindName = "ごみ箱"
            Case genumCriKind.ePref
                GetCriKindName = "県単価"
            Case genumCriKind.ePack
                GetCriKindName = "施工パッケージ代表規格単価"
            Case Else
                GetCriKindName = ""
        End Select
    End Function
    ''' <summary>
    ''' The backward scan stops at the last separator, and the result keeps it. For example,
    ''' "C:\a\b.txt" gives "C:\a\".
    ''' </summary>
    Friend Function GetFileDir(ByRef sFilePath As String) As String
        '-------------------------------------------------------------------------------
        ' 機能      : フルパスからファイル名を抜いた文字列（フォルダパス）を取得する
        ' 機能説明  : 引数１：フルパス
        ' 返り値    : フォルダパス
        '-------------------------------------------------------------------------------
        Dim nLen As Integer
        Dim nLoop As Integer
        Dim sStr As String

        nLen = Len(sFilePath)
        For nLoop = nLen To 1 Step -1
            sStr = Mid(sFilePath, nLoop, 1)
            If sStr = "\" Or sStr = "/" Then
                Exit For
            End If
        Next

        ' nLoop reaches 0 only when no separator was found (including empty input), and then the
        ' whole string is returned unchanged.
        If nLoop > 0 Then
            GetFileDir = Left(sFilePath, nLoop)
        Else
            GetFileDir = sFilePath
        End If

    End Function
    ''' <summary>
    ''' The value is scaled by 10000, and trailing zero digits of the scaled value are then tested
    ''' from the lowest upward. This counts the decimal places, up to 4.
    ''' </summary>
    Friend Function GetDecimalBeam(ByVal cValue As Decimal) As Integer
        '-------------------------------------------------------------------------------
        ' 機能      : 小数点以下の桁数を取得する
        ' 機能説明  : 引数１：対象となる数値
        ' 返り値    : 小数点以下桁数（最大4）
        '-------------------------------------------------------------------------------
        Dim nLoop As Integer

        cValue = ThatsNullNum(cValue * 10000.0)
        ' Each step tests the remainder modulo 10, 100, 1000, then 10000. The first nonzero
        ' remainder fixes the count. For 1.25 the scaled value is 12500, and the remainders are 0,
        ' 0, then 500, so the result is 2. For 3 every remainder is 0, the loop runs out and nLoop
        ' ends at 0.
        For nLoop = 4 To 1 Step -1
            If cValue - Int(cValue / (10 ^ (4 - nLoop + 1))) * 10 ^ (4 - nLoop + 1) = 0 Then
            Else
                Exit For
            End If
        Next
        ' Digits beyond the fourth decimal cannot be seen after scaling. For example, 1.23456
        ' becomes 12345.6, whose remainder modulo 10 is nonzero, so it reports 4.
        GetDecimalBeam = nLoop
    End Function
    ''' <summary>
    ''' Fix truncates toward zero, so negative values move up. For example, 1.239 at 2 places gives
    ''' 1.23, and -1.239 gives -1.23.
    ''' </summary>
    Friend Function GetRoundDown(ByVal cValue As Decimal, ByVal nDecimalBeam As Integer) As Decimal
        '-------------------------------------------------------------------------------
        ' 機能      : 小数点以下の情報に変換し答えを返す（指定小数点以下は切捨）
        ' 機能説明  : 　引数１：元となる数値
        '           　引数２：桁数
        ' 返り値    : 答え
        '-------------------------------------------------------------------------------
        GetRoundDown = Fix(cValue * CDec(10 ^ nDecimalBeam)) / CDec(10 ^ nDecimalBeam)
    End Function
    ''' <summary>
    ''' Rounds away from zero: the magnitude is rounded up with -Int(-x) and the sign is restored.
    ''' For example, 1.231 at 2 places gives 1.24, -1.231 gives -1.24, and 0 stays 0 because its
    ''' sign is 0.
    ''' </summary>
    Friend Function GetRoundUp(ByVal cur As Decimal, ByVal pos As Integer) As Decimal
        '-------------------------------------------------------------------------------
        ' 機能      : 指定位以下を切り上げる
        ' 機能説明  : 　引数１：元となる数値
        '           　引数２：桁数
        ' 返り値    : 答え
        '-------------------------------------------------------------------------------
        Return Math.Sign(cur) * -Int(-System.Math.Abs(cur * CDec(System.Math.Pow(10, pos)))) / CDec(System.Math.Pow(10, pos))
    End Function
    ''' <summary>
    ''' Rounds half away from zero by adding 0.5 with the value's sign before truncating. For
    ''' example, 1.235 at 2 places gives 124/100 = 1.24, -1.235 gives -1.24, and 1.234 gives 1.23.
    ''' </summary>
    Friend Function GetRound(ByVal cur As Decimal, ByVal pos As Integer) As Decimal
        '-------------------------------------------------------------------------------
        ' 機能      : 指定位以下を四捨五入する
        ' 機能説明  : 　引数１：元となる数値
        '           　引数２：桁数
        ' 返り値    : 答え
        '-------------------------------------------------------------------------------

        Return Fix(cur * CDec(System.Math.Pow(10, pos)) + Math.Sign(cur) * 0.5D) / CDec(System.Math.Pow(10, pos))
    End Function
    Friend Function GetAverage(ByVal cSource1 As Decimal, ByVal cSource2 As Decimal) As Decimal
        '-------------------------------------------------------------------------------
        ' 機能      : 中央値を取得
        ' 機能説明  : 渡された数値の平均額を算出する。
        ' 返り値    : 　中央値
        '-------------------------------------------------------------------------------
        On Error GoTo ERROR_CATCH

        ' Only positive values take part in the mean. For example, 100 and 200 give 150, and 100
        ' and 0 give 100. When the first value is not positive, the second is returned as it
        ' stands, even if it is also 0 or negative.
        If cSource1 > 0 Then
            If cSource2 > 0 Then
                If cSource1 = cSource2 Then
                    GetAverage = cSource1
                Else
                    GetAverage = (cSource1 + cSource2) / 2
                End If
            Else
                GetAverage = cSource1
            End If
        Else
            GetAverage = cSource2
        End If

        Exit Function

' On a runtime error the function returns the Decimal default of 0.
ERROR_CATCH:
        Err.Clear()
    End Function
    ''' <summary>
    ''' Walks back from the end counting separators and stops at number nUe+1, keeping the text up
    ''' to and including it. For "C:\a\b\c.txt", nUe=0 gives "C:\a\b\" and nUe=1 gives "C:\a\".
    ''' </summary>
    Friend Function GetFileUeDir(ByVal sFilePath As String, ByVal nUe As Integer) As String
        '-------------------------------------------------------------------------------
        ' 機能      : 指定されたフォルダの上位フォルダパスを取得する
        ' 機能説明  : 　引数１：パス
        '           : 　引数２：上位数
        ' 返り値    : 上位パス
        '-------------------------------------------------------------------------------
        Dim nLoop As Integer
        Dim nLen As Integer
        Dim nCount As Integer
        Dim sStr As String
        Dim sRet As String

        nLen = Len(sFilePath)
        For nLoop = Len(sFilePath) To 1 Step -1
            sStr = Mid(sFilePath, nLoop, 1)
            If sStr = "\" Or sStr = "/" Then
                nLen = nLoop
                nCount = nCount + 1
                ' If there are fewer separators than needed, nLen is left at the leftmost
                ' separator found. If there are none, nLen stays at the full length and the whole
                ' path is returned.
                If nCount >= nUe + 1 Then Exit For
            End If
        Next

        sRet = Left(sFilePath, nLen)

        Return sRet

    End Function
    ''' <summary>
    ''' The keys and labels match GetPlantHCWord2Num and GetPlantHCNum2Word, so all three lists need
    ''' to change together.
    ''' </summary>
    Friend Function GetHCDataMap() As Hashtable
        On Error Resume Next

        Dim h As New Hashtable

        h.Add(0.01, "芝生")
        h.Add(0.02, "地被1")
        h.Add(0.03, "地被2")
        h.Add(0.04, "草花")
        ' This key is an Integer while the others are Double. Hashtable matches keys by both type
        ' and value, so a lookup has to use the same boxed type as the key it wants.
        h.Add(1000, "不明")

        Return h

    End Function
    Friend Function GetHCComboList(ByVal bEditable As Boolean) As String
        '-------------------------------------------------------------------------------
        ' 機能      : 高木の規格単位を表すコンボに表示する文字列を返す
        ' 機能説明  : 引数１：リストがコンボボックスハンドルタイプならTrue
        ' 返り値    : 表示文字列（|区切り）
        '-------------------------------------------------------------------------------

        On Error Resume Next

        ' The two lists differ only by a leading separator, which adds an empty first entry when
        ' the list is split on "|".
        If bEditable Then
            GetHCComboList = "|芝生|地被1|地被2|草花|不明"
        Else
            GetHCComboList = "芝生|地被1|地被2|草花|不明"
        End If
    End Function
    Friend Function GetPlantHCWord2Num(ByVal sHC As String) As String
        '-------------------------------------------------------------------------------
        ' 機能      : 高木の規格単位もワード→数値に修正する
        ' 機能説明  : 引数１：単位文字列
        ' 返り値    : 単位数値
        '-------------------------------------------------------------------------------

        GetPlantHCWord2Num = ""

        ' Converts a label to its stored number in text form. Text that is not a known label,
        ' including text that is already numeric, passes through unchanged.
        Select Case sHC
            Case "芝生"
                GetPlantHCWord2Num = "0.01"
            Case "地被1"
                GetPlantHCWord2Num = "0.02"
            Case "地被2"
                GetPlantHCWord2Num = "0.03"
            Case "草花"
                GetPlantHCWord2Num = "0.04"
            Case "不明"
                GetPlantHCWord2Num = "1000"
            Case Else
                GetPlantHCWord2Num = sHC
        End Select

    End Function
    Friend Function GetPlantHCNum2Word(ByVal sHC As String) As String
        '-------------------------------------------------------------------------------
        ' 機能      : 高木の規格単位を数値→文字列に変換する
        ' 機能説明  : 引数１：単位文字列
        ' 返り値    : 単位数値
        '-------------------------------------------------------------------------------

        GetPlantHCNum2Word = ""

        ' The match is on exact text, so "0.010" or "1000.0" are not recognised and come back as
        ' they were given.
        Select Case sHC
            Case "0.01"
                GetPlantHCNum2Word = "芝生"
            Case "0.02"
                GetPlantHCNum2Word = "地被1"
            Case "0.03"
                GetPlantHCNum2Word = "地被2"
            Case "0.04"
                GetPlantHCNum2Word = "草花"
            Case "1000"
                GetPlantHCNum2Word = "不明"
            Case Else
                GetPlantHCNum2Word = sHC
        End Select

    End Function
    Friend Function GetGridEdgeHeight(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid) As Integer
        '-------------------------------------------------------------------------------
        ' 機能      : グリッドの余白を計算する
        ' 機能説明  : 引数１：対象グリッド
        ' 返り値    : 目開き位置
        '-------------------------------------------------------------------------------
        On Error Resume Next

        ' Maps the grid's border style to an edge allowance of 0, 1 or 2. Styles not listed leave
        ' the Integer default of 0.
        Select Case gridTarget.BorderStyle
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
                GetGridEdgeHeight = 0
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle, C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D, C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
                GetGridEdgeHeight = 1
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
                GetGridEdgeHeight = 2
        End Select
    End Function
    Friend Function GetLenB(ByVal sText As String) As Integer
        '-------------------------------------------------------------------------------
        ' 機能      : 文字数を返す
        ' 機能説明  : 引数１：調査する文字列
        ' 返り値    : 文字数
        '-------------------------------------------------------------------------------

        On Error Resume Next

        ' Shift-JIS uses 1 byte for ASCII and half-width kana and 2 for full-width characters. For
        ' example, "ab名" counts 4. Nothing counts 0.
        If sText IsNot Nothing Then
            Return System.Text.Encoding.GetEncoding("Shift-JIS").GetByteCount(sText)
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' Returns the longest leading part whose Shift-JIS byte count fits within lLength, without
    ''' splitting a double-byte character.
    ''' </summary>
    Friend Function GetLeftB(ByVal sText As String, ByVal lLength As Integer) As String
        '-------------------------------------------------------------------------------
        ' 機能      : 左文字列を取得する
        ' 機能説明  : 引数１：調査する文字列
        '           : 引数２：取得文字数
        ' 返り値    : 処理付短縮文字列
        '-------------------------------------------------------------------------------
        Dim oChar As Char
        Dim lLoop As Integer
        Dim lLen As Integer

        On Error Resume Next

        For lLoop = 1 To Len(sText)
            oChar = CType(Mid(sText, lLoop, 1), Char)
            ' Bytes are added one character at a time. For "ab名c" with a limit of 3, the totals
            ' are 1, 2, then 4, which exceeds 3 at the third character.
            lLen += System.Text.Encoding.GetEncoding("Shift-JIS").GetByteCount(oChar)
            If lLen > lLength Then
                Exit For
            End If
        Next
        ' lLoop points at the first character that did not fit, so one less is kept ("ab" in the
        ' example above). If everything fits, the loop ends at Len+1 and the whole string is
        ' returned.
        Return Left(sText, lLoop - 1)

    End Function
    ''' <summary>
    ''' Nothing and DBNull become an empty string and other values become their ToString text. Any
    ''' exception also yields "", so callers never receive Nothing from this function.
    ''' </summary>
    Friend Function ThatsNull(ByVal vValue As Object) As String
        ThatsNull = ""

        Try
            'Nullの場合
            If vValue Is Nothing OrElse IsDBNull(vValue) Then
                ThatsNull = ""
            Else
                ThatsNull = vValue.ToString
            End If
        Catch
            ThatsNull = ""
            Err.Clear()
        End Try

    End Function
    ''' <summary>
    ''' Anything IsNumeric rejects (Nothing, DBNull, "", "abc") becomes 0. A conversion failure such
    ''' as Decimal overflow is caught and also gives 0.
    ''' </summary>
    Friend Function ThatsNullNum(ByVal vValue As Object) As Decimal
        ThatsNullNum = 0.0

        Try
            '数値でない場合
            If Not IsNumeric(vValue) Then
                ThatsNullNum = 0.0
            Else
                ThatsNullNum = CType(vValue, Decimal)
            End If
        Catch
            ThatsNullNum = 0.0
            Err.Clear()
        End Try

    End Function
    Friend Function ThatsNullInt(ByVal vValue As Object) As Integer
        ThatsNullInt = 0

        Try
            '数値でない場合
            If Not IsNumeric(vValue) Then
                ThatsNullInt = 0
            Else
                ' Int rounds toward negative infinity before the conversion. For example, 2.7
                ' becomes 2 and -2.7 becomes -3. Values outside the Integer range are caught and
                ' return 0.
                ThatsNullInt = CType(Int(vValue), Integer)
            End If
        Catch
            ThatsNullInt = 0
            Err.Clear()
        End Try

    End Function
    ''' <summary>
    ''' Nothing and DBNull return bInitValue. A value that is neither a Boolean, nor the text "true"
    ''' or "false" in any case, nor convertible by CType also falls back to bInitValue through the
    ''' Catch.
    ''' </summary>
    Friend Function ThatsNullBln(ByVal vValue As Object, Optional ByVal bInitValue As Boolean = False) As Boolean
        Try
            'Nullの場合
            If vValue Is Nothing OrElse IsDBNull(vValue) Then
                ThatsNullBln = bInitValue
            Else
                If vValue.GetType Is Type.GetType("System.Boolean") Then
                    ThatsNullBln = CBool(vValue)
                ElseIf ThatsNull(vValue).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = "TRUE" Then
                    ThatsNullBln = True
                ElseIf ThatsNull(vValue).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = "FALSE" Then
                    ThatsNullBln = False
                Else
                    ' ここに飛んできたときには異常値なので、BOOLに変換できないString
                    ' もしくはCLRが知らない値タイプであり、あえて強制変換を指示
                    ThatsNullBln = CType(vValue, Boolean)
                End If
            End If
        Catch
            ' Any failed conversion, such as "yes", lands here and returns the caller's default.
            ThatsNullBln = bInitValue
            Err.Clear()
        End Try

    End Function
    ''' <summary>
    ''' Inserts or updates: a row is looked up by code first, and the memo is then written with
    ''' UPDATE if a row exists or INSERT otherwise. Apostrophes are doubled in both values, and
    ''' errors are ignored by Resume Next.
    ''' </summary>
    Friend Sub SaveCriMemo(ByVal sCode As String, ByVal sMemo As String)
        '-------------------------------------------------------------------------------
        ' 機能      : 単価マスターのメモを保存する
        ' 機能説明  : 引数１：単価コード
        ' 　　　　　  引数２：メモ
        '-------------------------------------------------------------------------------
        Dim sSql As String

        On Error Resume Next
        Using DT As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri_Memo WHERE Code='" & Replace(sCode, "'", "''") & "';")
            ' A Nothing result from the lookup is treated like "no row", so the INSERT branch is
            ' taken.
            If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then
                sSql = "UPDATE Cri_Memo " & "SET MemoUser='" & Replace(sMemo, "'", "''") & "' " & "WHERE Code='" & Replace(sCode, "'", "''") & "';"
            Else
                sSql = "INSERT INTO Cri_Memo (Code, MemoUser) " & "VALUES ('" & Replace(sCode, "'", "''") & "','" & Replace(sMemo, "'", "''") & "')"
            End If
            gclsDbCri.Execute(sSql)
        End Using
    End Sub
    Friend Function GetCriMemo(ByVal sCode As String) As String
        '-------------------------------------------------------------------------------
        ' 機能      : 単価マスターのメモ情報を取り出す
        ' 機能説明  : 引数１：単価コード
        ' 返り値    : メモ
        '-------------------------------------------------------------------------------

        On Error Resume Next

        ' If the query raises an error, Resume Next leaves the function without a value assigned,
        ' so the caller receives Nothing.
        Return gclsDbCri.ExecuteScalarStr("SELECT MemoUser FROM Cri_Memo WHERE Code='" & Replace(sCode, "'", "''") & "';")
    End Function
    Friend Function GetMyFileVersion(Optional ByVal lIndex As Integer = -1) As String
        '-------------------------------------------------------------------------------
        ' 機能      : 自分自信のファイルバージョンを取り出す
        ' 機能説明  : 引数１：分割キー
        ' 　　　　　  lIndex = -1は文字列そのものを返す
        ' 　　　　　 ０が整数の始まり（バージョン）で１以降の数字にはピリオドが入る
        ' 返り値    : バージョン番号
        '-------------------------------------------------------------------------------
        On Error Resume Next

        Dim vInfo As FileVersionInfo

        vInfo = FileVersionInfo.GetVersionInfo(Windows.Forms.Application.ExecutablePath)

        ' Index 0, 1 or 2 returns the major, minor or build part as bare numeric text. Any other
        ' index, including the default -1, returns the complete FileVersion string.
        Select Case lIndex
            Case 0
                GetMyFileVersion = ThatsNull(vInfo.FileMajorPart)
            Case 1
                GetMyFileVersion = ThatsNull(vInfo.FileMinorPart)
            Case 2
                GetMyFileVersion = ThatsNull(vInfo.FileBuildPart)
            Case Else
                GetMyFileVersion = vInfo.FileVersion
        End Select

        If Err.Number Then Err.Clear()

    End Function
    Friend Function GetLongP() As String
        '-------------------------------------------------------------------------------
        ' 機能      : 長いプレイガード名を獲得
        '-------------------------------------------------------------------------------
        On Error Resume Next
        Dim st As String
        st = "abcdefgh"

        ' GetPNumString ignores its argument and always returns the same one-character string, so
        ' the literal above has no effect on the result.
        st = GetPNumString(st)

        Dim sLabel As String
        sLabel = "B"
        sLabel &= "o"
        sLabel &= "n"


        ' The result is "L", then that character, then the three-letter label twice. GetShortP
        ' builds the same text with the label only once.
        st = "L" & st & sLabel & sLabel

        GetLongP = st
        If Err.Number Then Err.Clear()
    End Function
    Friend Function GetShortP() As String
        On Error Resume Next
        Dim st As String
        st = "abcde"

        st = GetPNumString(st)

        Dim sLabel As String
        sLabel = "B"
        sLabel &= "o"
        sLabel &= "n"

        ' Same construction as GetLongP, but with the label appended once.
        st = "L" & st & sLabel

        GetShortP = st
        If Err.Number Then Err.Clear()
    End Function
    ''' <summary>
    ''' The optional parameters use sentinels: a tab-wrapped "NotSave" for text and -999999999 for
    ''' numbers mean "not supplied". An existing row keeps its current value in any column whose
    ''' argument was not supplied.
    ''' </summary>
    Friend Sub SaveDBSetting(ByVal eSettingType As genumSettingType, ByVal sName As String, _
                Optional ByVal sStrValue As String = vbTab & "NotSave" & vbTab, _
                Optional ByVal cNumValue As Decimal = -999999999, _
                Optional ByRef bWorkFile As Boolean = True)
        '-------------------------------------------------------------------------------
        ' 機能      : CRIMASTER上の設定をDBに保存する
        ' 機能説明  : 引数１：設定区分
        ' 　　　　　  引数２：設定名
        ' 　　　　　  引数３：{文字列}設定値
        ' 　　　　　  引数４：{数値(Double)}設定値
        ' 　　　　　  引数５：作業DB（メモリー上）を操作する場合 True
        '-------------------------------------------------------------------------------
        Dim sSql As String
        On Error Resume Next
        ' The row is matched on the enum's numeric value together with the name, the same key the
        ' GetDBSetting* readers use.
        Using DT As DataTable = gclsDbSet.DataTable("SELECT * FROM Setting WHERE [Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
            sSql = ""
            If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then
                sSql = "UPDATE Setting SET "
                ' Only the supplied columns go into the SET list, and each is followed by a comma.
                If sStrValue <> vbTab & "NotSave" & vbTab Then sSql &= "StrValue='" & Replace(sStrValue, "'", "''") & "',"
                If cNumValue <> -999999999 Then sSql &= "NumValue=" & cNumValue & ","
                ' Removes the comma after the last assignment before the WHERE clause is added.
                sSql = sSql.Substring(0, sSql.Length - 1)
                sSql &= " WHERE [Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'"
            Else
                ' A new row always gets both columns: an empty string when text was not supplied
                ' and 0 when the number was not supplied.
                sSql = "INSERT INTO Setting (Type,Name,StrValue,NumValue) "
                sSql &= "VALUES"
                sSql &= "(" & eSettingType & ",'" & Replace(sName, "'", "''") & "'," & _
                                "'" & IIf(sStrValue <> vbTab & "NotSave" & vbTab, sStrValue, "").ToString.Replace("'", "''") & "'," & _
                                IIf(cNumValue <> -999999999, ThatsNull(cNumValue), "0").ToString & ")"
            End If
            gclsDbSet.Execute(sSql)
        End Using

        If Err.Number Then Err.Clear()
    End Sub
    Friend Function GetDBSettingStrValue(ByVal eSettingType As genumSettingType, ByVal sName As String, _
                                         Optional ByRef bWorkFile As Boolean = True, _
                                         Optional ByVal sInitValue As String = "") As String
        '-------------------------------------------------------------------------------
        ' 機能      : ファイル上に登録された設定情報の文字列設定値を取り出す
        ' 機能説明  : 引数１：設定区分
        ' 　　　　　  引数２：設定名
        ' 　　　　　  引数３：作業DB（メモリー上）を操作する場合 True
        ' 　　　　　  引数４：設定が１件もなかった場合の戻り値
        ' 返り値    : 設定された戻り値、もしくは引数４
        '-------------------------------------------------------------------------------
        Dim sRet As String
        Dim sStr As String

        On Error Resume Next

        ' A stored value that is empty, Nothing or missing gives sInitValue, so a deliberately
        ' saved empty string cannot be told apart from no setting.
        sRet = sInitValue
        sStr = gclsDbSet.ExecuteScalarStr("SELECT StrValue FROM Setting WHERE [Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
        If ThatsNull(sStr) <> "" Then sRet = sStr

        If Err.Number Then Err.Clear()
        Return sRet
    End Function
    Friend Function GetDBSettingNumValue(ByVal eSettingType As genumSettingType, ByVal sName As String, _
                                         Optional ByRef bWorkFile As Boolean = True, _
                                         Optional ByVal cInitValue As Decimal = 0) As Decimal
        '-------------------------------------------------------------------------------
        ' 機能      : ファイル上に登録された設定情報の数値設定値を取り出す
        ' 機能説明  : 引数１：設定区分
        ' 　　　　　  引数２：設定名
        ' 　　　　　  引数３：作業DB（メモリー上）を操作する場合 True
        ' 　　　　　  引数４：設定が１件もなかった場合の戻り値
        ' 返り値    : 設定された戻り値、もしくは引数４
        '-------------------------------------------------------------------------------
        Dim sRet As String
        Dim sStr As String

        On Error Resume Next

        ' The default is kept as text so that it passes through the same ThatsNullNum conversion
        ' as a stored value.
        sRet = ThatsNull(cInitValue)
        sStr = gclsDbSet.ExecuteScalarStr("SELECT NumValue FROM Setting WHERE [Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
        ' Comparing Nothing with "" is True in Visual Basic, so a missing row keeps the default.
        ' Stored text that is not numeric, however, ends up as 0 rather than the default.
        If sStr <> "" Then sRet = ThatsNull(sStr)

        Return ThatsNullNum(sRet)
    End Function
    ''' <summary>
    ''' Reads the Decimal value and then floors it with ThatsNullInt. For example, a stored 2.9
    ''' gives 2 and -0.5 gives -1.
    ''' </summary>
    Friend Function GetDBSettingNumValueInteger(ByVal eSettingType As genumSettingType, ByVal sName As String, _
                                                Optional ByRef bWorkFile As Boolean = True, _
                                                Optional ByVal cInitValue As Integer = 0) As Integer
        '-------------------------------------------------------------------------------
        ' 機能      : ファイル上に登録された設定情報の数値設定値を取り出す
        ' 機能説明  : 引数１：設定区分
        ' 　　　　　  引数２：設定名
        ' 　　　　　  引数３：作業DB（メモリー上）を操作する場合 True
        ' 　　　　　  引数４：設定が１件もなかった場合の戻り値
        ' 返り値    : 設定された戻り値、もしくは引数４
        '-------------------------------------------------------------------------------

        Return ThatsNullInt(GetDBSettingNumValue(eSettingType, sName, bWorkFile, ThatsNullNum(cInitValue)))
    End Function
    ''' <summary>
    ''' The Decimal goes through the CType branch of ThatsNullBln, so a stored 0 gives False and any
    ''' other number gives True. A True default also becomes nonzero and comes back as True.
    ''' </summary>
    Friend Function GetDBSettingNumValueBoolean(ByVal eSettingType As genumSettingType, ByVal sName As String, _
                                         Optional ByRef bWorkFile As Boolean = True, _
                                         Optional ByVal bInitValue As Boolean = False) As Boolean
        '-------------------------------------------------------------------------------
        ' 機能      : ファイル上に登録された設定情報の数値設定値を取り出す
        ' 機能説明  : 引数１：設定区分
        ' 　　　　　  引数２：設定名
        ' 　　　　　  引数３：作業DB（メモリー上）を操作する場合 True
        ' 　　　　　  引数４：設定が１件もなかった場合の戻り値
        ' 返り値    : 設定された戻り値、もしくは引数４
        '-------------------------------------------------------------------------------

        Return ThatsNullBln(GetDBSettingNumValue(eSettingType, sName, bWorkFile, ThatsNullNum(bInitValue)))
    End Function
    ''' <summary>
    ''' Returns the one-character text "p" whatever s holds.
    ''' </summary>
    Private Function GetPNumString(ByVal s As String) As String
        Return ThatsNull("p"c)
    End Function
    ''' <summary>
    ''' The result is True only when the file exists and Process.Start did not throw. It says
    ''' nothing about how the launched program ends.
    ''' </summary>
    Friend Function ExecuteFile(ByVal sFileName As String, Optional ByVal bWaitForExit As Boolean = False, Optional ByVal eWindowStyle As System.Diagnostics.ProcessWindowStyle = ProcessWindowStyle.Normal) As Boolean
        Dim p As New System.Diagnostics.Process()
        Dim b As Boolean = True
        ' A missing file returns False without trying to start anything.
        If System.IO.File.Exists(sFileName) Then
            ' ファイルが存在する場合は実行
            Try
                p.StartInfo.FileName = sFileName
                p.StartInfo.Verb = "Open"
                p.StartInfo.WindowStyle = eWindowStyle
                p.Start()
                ' With bWaitForExit the call blocks the current thread until the started process
                ' exits.
                If bWaitForExit Then
                    p.WaitForExit()
                End If
                ' Close releases this object's link to the process without ending it. Dispose in
                ' Finally still runs when Start throws before Close is reached.
                p.Close()
            Catch
                b = False
            Finally
                p.Dispose()
            End Try
        Else
            b = False
        End If

        Return b
    End Function

End Module
