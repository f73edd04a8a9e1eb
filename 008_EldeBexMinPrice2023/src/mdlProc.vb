' Shared helpers for a Windows Forms program: null-tolerant conversion of database values, several
' rounding rules, display formatting of numbers and dates, Shift_JIS byte-length checks, reading
' and writing a Setting table and an XML settings file, path and file utilities, and keystroke
' filtering for numeric text and combo boxes. ThatsNull and ThatsNullNum sit underneath most of
' the rest, so DBNull, Nothing and unreadable values turn into "" or a fallback number instead of
' raising. Most routines run under On Error Resume Next or a blanket Catch and clear Err
' themselves, so callers get a default value rather than an exception. The settings routines rely
' on module-level objects gdsWork, gclsDbSet and gsAppPath being ready before they are called.
Imports System.Globalization
Imports System.Text
Imports System.IO
Imports System.Security
Imports System.Xml
Imports System.Threading

Module mdlProc
    'NULLの可能性のある関数を処理する
    '引　数：DB等から取得した可能性のある値
    '戻り値：NULLの場合      →""
    '　　　：空白文字のとき  →""
    '　　　：それ以外のとき  →そのままの文字
    Friend Function ThatsNull(ByVal vValue As Object) As String
        'DBNull(NULL含む)の場合は""をリターン
        Try
            ' Only Nothing and DBNull become ""; whitespace-only text comes back unchanged, and a
            ' ToString that throws is caught and also gives "".
            If vValue Is Nothing Then Return ""
            If IsDBNull(vValue) = True Then Return ""
            If vValue Is Nothing Then Return ""
            Return vValue.ToString()
        Catch
            ThatsNull = ""
            Err.Clear()
        End Try
    End Function

    'NULLの可能性のある関数を処理する
    '引　数：DB等から取得した可能性のある値
    '戻り値：NULLまたは数字以外の場合→0
    '　　　：それ以外のとき  →そのままの数字
    Friend Function ThatsNullNum(ByVal vValue As Object, Optional cInitValue As Decimal = 0) As Decimal
        'DBNull(NULL含む)の場合は0をリターン
        ThatsNullNum = 0
        ' Each failure path (Nothing, DBNull, non-numeric text, failed conversion) returns
        ' cInitValue, so callers choose the fallback; the 0 assigned above is always replaced.
        Try
            If vValue Is Nothing Then Return cInitValue
            If IsDBNull(vValue) = True Then Return cInitValue
            If IsNumeric(vValue) = False Then Return cInitValue
            ' Text longer than 28 characters is cut to its first 28 before conversion, to stay
            ' within the digits Decimal can hold; a cut that leaves unparseable text lands in the
            ' Catch and gives cInitValue.
            If vValue.ToString.Length > 28 Then
                Return CType(vValue.ToString.Substring(0, 28), Decimal)
            Else
                Return CDec(vValue)
            End If
        Catch
            ThatsNullNum = cInitValue
            Err.Clear()
        End Try
    End Function

    'NULLの可能性のある関数を処理する
    '引　数：DB等から取得した可能性のある値
    '戻り値：NULLまたは数字以外の場合→本日の日付
    '　　　：それ以外のとき　　　　　→そのままの文字
    Friend Function ThatsNullDate(ByVal vValue As Object) As String
        'NULLまたは日付以外の場合は本日をリターン
        On Error GoTo L0
        ' DBNull and any error jump to L0 and give today's date. Nothing is not DBNull, so it
        ' reaches FormatDate and returns "", and non-date text comes back as its own text, not
        ' today.
        If IsDBNull(vValue) = True Then GoTo L0
        Return FormatDate(vValue, "yyyy/MM/dd")
L0:
        ThatsNullDate = FormatDate(Today, "yyyy/MM/dd")
        If Err.Number <> 0 Then Err.Clear()
    End Function


    'NULLの可能性のある関数を処理する
    '引　数：DB等から取得した可能性のある値
    '戻り値：NULLまたは数字以外の場合→0
    '　　　：それ以外のとき  →小数点以下を切り捨てた数字
    Friend Function ThatsNullInt(ByVal vValue As Object) As Integer
        'NULLの場合は0をリターン
        ThatsNullInt = 0
        ' IsNumeric is False for Nothing and DBNull, so both give 0 here without a separate check.
        Try
            If IsNumeric(vValue) = False Then Return 0
            ' Int rounds toward negative infinity, so 3.9 gives 3 but -3.9 gives -4; values
            ' outside the Integer range throw and the Catch returns 0.
            Return CInt(Int(vValue))
        Catch
            ThatsNullInt = 0
            Err.Clear()
        End Try
    End Function

    'NULLの可能性のある関数を処理する
    '引　数：DB等から取得した可能性のある値
    '戻り値：DB等から取得した可能性のある値
    Friend Function ThatsNullBln(ByVal vValue As Object, Optional ByVal bInitValue As Boolean = False) As Boolean
        Try
            If vValue Is Nothing Then Return bInitValue
            If IsDBNull(vValue) = True Then Return bInitValue
            ' A real Boolean is returned as is; text "true" or "false" matches in any letter case;
            ' anything else goes to CType, where a number gives True when nonzero, and text that
            ' cannot convert falls to the Catch and returns bInitValue.
            If vValue.GetType Is Type.GetType("System.Boolean") Then
                Return CType(vValue, Boolean)
            ElseIf ThatsNull(vValue).ToUpper(CultureInfo.CurrentCulture) = "TRUE" Then
                Return True
            ElseIf ThatsNull(vValue).ToUpper(CultureInfo.CurrentCulture) = "FALSE" Then
                Return False
            End If
            Return CType(vValue, Boolean)
        Catch
            ThatsNullBln = bInitValue
            Err.Clear()
        End Try
    End Function

    '丸め処理
    '　関数：GW_Round (double X, int n) As double
    '　　X　　：丸め処理の対象となる数値
    '　　n　　：X 内の有効数字の桁数
    '　ローマ字 X (エックス)、n(エヌ) は引数
    '戻　値：
    '　丸め処理を行った値を返します
    '　n を正の整数にした場合は、小数点以下 n 桁まで (n 桁目で) 四捨五入を行います
    '　   <例> GW_Round (12.434, 2);
    '　   上の文は 12.43 を返します。
    '　n を負の整数にした場合は、整数部分を上位から n 桁目まで (n 桁目で) 丸めを行います。
    '　   <例> GW_Round (123435.2241, -3);
    '　   上の文は 123000 を返します。
    '　   <例> GW_Round (126000, -3);
    '　   上の文は 126000 を返します。
    '機　能：
    '　C言語の丸め関数です。
    Friend Function GW_Round(ByVal X As Double, ByVal n As Integer) As Decimal
        ' Rounds half away from zero at 10^-n, with the fractional test done in Double. Example
        ' X=2.5, n=0: pw=1, fraction 0.5, result 3; X=-2.5 gives Fix=-2, |fraction|=0.5, result
        ' -3. With n=-3 and X=123435.2241, X*pw=123.435, fraction below 0.5, result
        ' 123/0.001=123000.
        On Error Resume Next
        Dim pw As Double

        pw = 10 ^ (n)
        If X >= 0 Then
            If (X * pw) - Fix(X * pw) >= 0.5 Then
                GW_Round = CDec((Fix(X * pw) + 1) / pw)
            Else
                GW_Round = CDec(Fix(X * pw) / pw)
            End If
        Else
            ' For negatives Fix moves toward zero, so stepping one further down (Fix - 1) is what
            ' rounds the magnitude up.
            If Math.Abs((X * pw) - Fix(X * pw)) >= 0.5 Then
                GW_Round = CDec((Fix(X * pw) - 1) / pw)
            Else
                GW_Round = CDec(Fix(X * pw) / pw)
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Same half-away-from-zero rule as GW_Round, but X*pw is held as Decimal so the fractional
    ''' comparison avoids Double noise, such as 1.005*100 landing just under 100.5.
    ''' </summary>
    Friend Function Round(ByVal X As Double, ByVal n As Integer) As Decimal
        Dim pw As Double
        Dim pw_X As Decimal

        Round = 0

        'n:有効数字の桁数
        pw = 10 ^ (n)
        ' For a very negative n the Double power underflows to 0; returning 0 keeps the division
        ' below from dividing by zero.
        If pw = 0 Then Return 0

        pw_X = X * pw

        If X >= 0 Then
            If CDec(pw_X - Fix(pw_X)) >= 0.5 Then
                Round = CDec((Fix(pw_X) + 1) / pw)
            Else
                Round = CDec(Fix(pw_X) / pw)
            End If
        Else
            ' The magnitude of the negative fraction is compared so that -2.5 at n=0 rounds to -3,
            ' mirroring the positive branch.
            If ThatsNullNum(Math.Abs(pw_X - Fix(pw_X))) >= 0.5D Then
                Round = CDec((Fix(pw_X) - 1) / pw)
            Else
                Round = CDec(Fix(pw_X) / pw)
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Function

    '丸め処理
    '　関数：RoundDown (double X, int n) As double
    '　　x　　：丸め処理の対象となる数値
    '　　n　　：X 内の有効数字の桁数
    '　ローマ字 X (エックス)、n(エヌ) は引数
    '戻　値：
    '　切り捨て処理を行った値を返します。
    '機　能：
    '　 C言語の切り捨て関数です。
    Friend Function RoundDown(ByVal X As Decimal, ByVal n As Integer) As Decimal
        ' Cuts X at 10^-n. Positives truncate toward zero, negatives use Int and so move toward
        ' negative infinity: X=1.23456, n=2 gives 1.23, while X=-1.234, n=2 gives Int(-123.4)=-124
        ' and so -1.24. An n of 0 is replaced by 4, so n=0 cuts at four decimals, not at the
        ' integer.
        On Error Resume Next

        ' Declare variables.
        Dim pw As Double
        Dim Y As Double
        ''パラメータ処理
        If n = 0 Then n = 4

        RoundDown = 0

        'pw：累乗数
        pw = 10 ^ (n)
        ' A power that underflows to 0 leaves the result at 0 instead of dividing by it.
        If pw = 0 Then Exit Function

        '累乗した額から小数点が出てくることがあり、
        'その小数点をFixで消すと誤差が生じるため
        If X >= 0 Then
            ' For n below -4 the quotient is formed in two steps through 0.0001 and pw*10000.
            ' Example X=1234567, n=-5: pw=1E-5, Fix(12.34567)=12, Y=120000, pw*10000=0.1, result
            ' 1200000.
            If n < -4 Then '小数第4位より後を処理
                Y = Fix(CDbl(X) * pw) / 0.0001
                RoundDown = CDec(Y / CDec(pw * 10000))
            Else
                ' Multiplying by CDec(pw) keeps the product in Decimal before Fix, so the fraction
                ' is not upset by Double error.
                RoundDown = CDec(Fix(X * CDec(pw)) / pw)
            End If
        Else
            If n < -4 Then
                Y = Int(CDbl(X) * pw) / 0.0001
                RoundDown = CDec(Y / CDec(pw * 10000))
            Else
                RoundDown = CDec(Int(CDbl(X) * pw) / pw)
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Function

    '丸め処理
    '　関数：RoundUp (double X, int n) As double
    '　　X　　：丸め処理の対象となる数値
    '　　n　　：X 内の有効数字の桁数
    '　ローマ字 X (エックス)、n(エヌ) は引数
    '戻　値：
    '　繰り上げ処理を行った値を返します。
    '機　能：
    '　 C言語の切り上げ関数です。
    Friend Function RoundUp(ByVal X As Decimal, ByVal n As Integer) As Decimal
        ' Rounds toward positive infinity at 10^-n: X=1.231, n=2 gives Fix(123.1)=123, then
        ' (123+1)*0.01=1.24; X=-1.231 gives Fix(-123.1)*0.01=-1.23. A value already on the step
        ' comes back unchanged.
        Dim pw As Double
        Dim dECalu As Decimal

        On Error Resume Next
        pw = 10 ^ (n)
        ' The step is kept as a Decimal power of 0.1, so results like 1.24 are built in Decimal
        ' rather than by dividing a Double.
        dECalu = 0.1 ^ (n)
        ' If truncation does not change X it is already a multiple of the step, and adding one
        ' step would overshoot.
        If Fix(X * pw) * dECalu = X Then
            RoundUp = X
        Else
            If X < 0 Then
                RoundUp = CDec((Fix(X * pw)) * dECalu)
            Else
                RoundUp = CDec((Fix(X * pw) + 1) * dECalu)
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Function

    '丸め処理
    '　関数：GW_RoundDown (decimal cur, int pos) As decimal
    '　　cur　：丸め処理の対象となる数値
    '　　pos　：処理元数値を何桁精度であるか
    '　ローマ字 cur (シーユーアール)、pos(ピーオーエス) は引数
    '戻　値：
    '　処理元の数値が 120 円であれば<br>
    '　ｎ１桁精度であれば、１２<br>
    '　ｎ２桁精度であれば、１２０<br>
    '　数値処理のルールに従ってください<br>
    '　順位処理の場合、順位は自然数となり、<br>
    '　pos は０または負の整数となります。<br>
    '　<b><br>
    '機　能：</b><br>
    '　参照のため<br>
    '　GW_RoundDown (23456, 0)<br>
    '　GW_RoundDown (23456, -1)<br>
    '　GW_RoundDown (23456, -2)<br>
    '　の戻り値は、23456, 23450, 23400です。<br>
    '　特殊<br>
    '　GW_RoundDown (-100, 2)     → -100.00<br>
    '　GW_RoundDown (-100, 0)     → -100<br>
    '　GW_RoundDown (-100, -1)    → -100<br>
    Friend Function GW_RoundDown(ByVal cur As Decimal, ByVal pos As Integer) As Decimal
        ' Floors at 10^-pos: (23456, -1) gives Int(2345.6)=2345, then 23450. Int rounds toward
        ' negative infinity, so (-100.5, 0) gives -101. Any error during the steps returns 0.
        On Error Resume Next
        Dim wk As Decimal

        wk = CDec(cur * (10 ^ pos))
        wk = Int(wk)
        wk = CDec(wk / (10 ^ pos))

        If Err.Number = 0 Then
            GW_RoundDown = wk
        Else
            GW_RoundDown = 0
            Err.Clear()
        End If
    End Function

    '丸め処理
    '　関数：GW_RoundDown (double cur, int pos) As decimal
    '　　cur　：丸め処理の対象となる数値
    '　　pos　：処理元数値を何桁精度であるか
    '　ローマ字 cur (シーユーアール)、pos(ピーオーエス) は引数
    '戻　値：
    '　処理元の数値が 120 円であれば<br>
    '　ｎ１桁精度であれば、１２<br>
    '　ｎ２桁精度であれば、１２０<br>
    '　数値処理のルールに従ってください<br>
    '　順位処理の場合、順位は自然数となり、<br>
    '　pos は０または負の整数となります。<br>
    '　<b><br>
    '機　能：</b><br>
    '　参照のため<br>
    '　GW_RoundDown (23456, 0)<br>
    '　GW_RoundDown (23456, -1)<br>
    '　GW_RoundDown (23456, -2)<br>
    '　の戻り値は、23456, 23450, 23400です。<br>
    '　特殊<br>
    '　GW_RoundDown (-100, 2)     → -100.00<br>
    '　GW_RoundDown (-100, 0)     → -100<br>
    '　GW_RoundDown (-100, -1)    → -100<br>
    Friend Function GW_RoundDown(ByVal cur As Double, ByVal Pos As Integer) As Decimal
        ' Double overload with the same multiply, Int and divide steps; the product passes through
        ' Decimal before Int, so precision is fixed at that point.
        On Error Resume Next
        Dim wk As Decimal


        wk = CDec(cur * (10 ^ Pos))
        wk = Int(wk)
        wk = CDec(wk / (10 ^ Pos))

        If Err.Number = 0 Then
            GW_RoundDown = wk
        Else
            GW_RoundDown = 0
            Err.Clear()
        End If
    End Function
    '描画再開
    Friend Sub RedrawON(ByVal iIndex As Short)
    End Sub

    '描画中止
    Friend Sub RedrawOFF(ByVal iIndex As Integer)
    End Sub

    '英数調整
    Friend Function TenChaun(ByVal vValue As Object) As String
        ' Reformats numeric text for display: the integer part gets thousands separators, and
        ' zeros at the end of the fraction are removed. Example "-1234.500" becomes "-1,234.5".
        ' Text that is not numeric is returned unchanged, and Nothing or empty text gives "".
        Dim nTenNum As Integer
        Dim nIsMinus As Short
        Dim StrBuff As String, StrAns As String, StrBuff2 As String
        Dim nDotPos As Short
        StrAns = ""
        ' A Decimal goes through ThatsNullNum and a String is used as is; any other value goes
        ' through ThatsNull, so DBNull becomes "".
        Try
            If vValue Is Nothing Then
                StrBuff = ""
            ElseIf TypeOf vValue Is Decimal Then
                StrBuff = CType(ThatsNullNum(vValue), String)
            ElseIf TypeOf vValue Is String Then
                StrBuff = CType(vValue, String)
            Else
                StrBuff = ThatsNull(vValue)
            End If
        Catch
            StrBuff = ""
            Err.Clear()
        End Try

        Try
            nIsMinus = 0
            If StrBuff.Length > 0 Then
                If IsNumeric(StrBuff) = True Then
                    If StrBuff.Substring(0, 1) = "-" Then
                        nIsMinus = 1
                    End If
                    nDotPos = StrBuff.IndexOf(".")
                    If nDotPos >= 0 Then
                        ' Text starting with the point, such as ".5", gets a leading 0 so the
                        ' integer part is "0" and the result is "0.5".
                        If nDotPos = 0 Then
                            StrBuff = "0" & StrBuff
                            nDotPos = StrBuff.IndexOf(".")
                        End If
                        ' The integer part, sign included, goes through ThatsNullNum; for "-.5"
                        ' that part is just "-", which is not numeric and so gives 0, and the sign
                        ' is put back further down.
                        StrBuff2 = Format(ThatsNullNum(StrBuff.Substring(0, nDotPos)), "#,##0")
                        StrBuff = StrBuff.Substring(nDotPos + 1, StrBuff.Length - (nDotPos + 1))
                        ' Walks the fraction from its end, dropping each trailing "0" until a
                        ' nonzero digit is found; "500" becomes "5", and "000" becomes empty so no
                        ' point is written.
                        For nTenNum = StrBuff.Length - 1 To 0 Step -1
                            If StrBuff.Substring(nTenNum, 1) = "0" Then
                                StrBuff = StrBuff.Substring(0, nTenNum)
                            Else
                                Exit For
                            End If
                        Next
                        If StrBuff.Length > 0 Then
                            StrBuff2 = StrBuff2 & "." & StrBuff
                        End If
                        StrAns = StrBuff2
                    Else
                        StrAns = Format(CType(StrBuff, Decimal), "#,##0")
                    End If
                    If StrAns.Length > 0 AndAlso StrAns.Substring(0, 1) = "," Then
                        StrAns = StrAns.Substring(1, StrAns.Length - 1)
                    End If
                    ' Restores a minus sign that formatting of a zero integer part dropped, so
                    ' "-.5" ends as "-0.5"; existing signs are not doubled.
                    If nIsMinus = 1 Then
                        If StrAns.Substring(0, 1) <> "-" Then
                            StrAns = "-" & StrAns
                        End If
                    End If
                Else
                    StrAns = StrBuff
                End If
            Else
                StrAns = ""
            End If
        Catch
            If Err.Number <> 0 Then Err.Clear()
        End Try

        Return StrAns
    End Function

    ''' <summary>
    ''' Returns the longest prefix of sText whose Shift_JIS byte count fits in lByte. Example "aあb"
    ''' with lByte=2: 'a' uses 1 byte, 'あ' would make 3, so the loop stops at i=2 and the result is
    ''' "a". Characters are never split, and when all fit, i ends at length+1, so the whole text is
    ''' returned.
    ''' </summary>
    Friend Function CarefulLeftB(ByRef sText As String, ByRef lByte As Integer) As String
        On Error Resume Next
        Dim i As Integer
        Dim strtemp As String
        Dim temp As Integer
        Dim t_len As Integer
        Dim work As Integer
        t_len = Len(sText)
        For i = 1 To t_len
            strtemp = Mid(sText, i, 1)

            temp = GetLenB(strtemp)
            If work + temp <= lByte Then
                work = work + temp
            Else
                Exit For
            End If
        Next
        CarefulLeftB = Left(sText, i - 1)
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Full-width characters count 2 bytes and ASCII counts 1 under Shift_JIS, which is the measure
    ''' CarefulLeftB uses.
    ''' </summary>
    Friend Function GetLenB(ByRef sValue As String) As Integer
        On Error Resume Next

        Return Encoding.GetEncoding("Shift_JIS").GetByteCount(sValue)
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Returns True for text that is not numeric, or that is numeric but converts to zero such as
    ''' "0.0" or "00"; returns False for "", the exact text "0", and any nonzero number. An error
    ''' during the checks gives True.
    ''' </summary>
    Friend Function ValidateEditQuant(ByRef sValue As String) As Boolean

        On Error Resume Next

        ValidateEditQuant = False

        If sValue = "" Then
            ValidateEditQuant = False
            Exit Function
        End If

        If sValue = "0" Then
            ValidateEditQuant = False
            Exit Function
        End If

        If IsNumeric(sValue) = False Then
            ValidateEditQuant = True
            Exit Function
        End If

        ValidateEditQuant = (ThatsNullNum(sValue, 0) = 0)

        If Err.Number <> 0 Then
            ValidateEditQuant = True
            Err.Clear()
        End If

    End Function


    ''' <summary>
    ''' Several members share values: eCurrent, eGlobal, eUser and eDBSetting are all 1, and eTemp
    ''' and eDoboku are both 2, so rows saved under one of these names are read back under the
    ''' others.
    ''' </summary>
    Friend Enum GEnumSettingType
        eCurrent = 1
        eTemp = 2
        eGlobal = 1
        eUser = 1
        eDBSetting = 1
        eDoboku = 2
        eControl = 3
        PrivateProfile = 4
        eDBSetting_Gassan = 5
        FormSet = 6
    End Enum

    ''' <summary>
    ''' Sentinels mark "not given": sStrValue equal to the tab-wrapped marker and cNumValue equal to
    ''' -999999999 leave that column alone on update, and on insert become "" and 0 in the database
    ''' path. Single quotes in names and values are doubled so the text fits inside quoted literals.
    ''' </summary>
    Friend Sub SaveDBSetting(ByVal eSettingType As GEnumSettingType, ByVal sName As String, Optional ByVal sStrValue As String = vbTab & "NotSave" & vbTab, Optional ByVal cNumValue As Decimal = -999999999, Optional ByRef bWorkFile As Boolean = True)
        'Settingにレコードを作成し、項目に値をセットする
        'eSettingType = Setting.Type　ない場合は項目は追加される
        'sName        = Setting.Name
        'sStrValue    = Setting.StrValue  設定に使用する
        'cNumValue    = Setting.NumValue  設定に使用する
        'bWorkFile    = gdsWork側に作成する場合、True(default)
        On Error Resume Next

        ' The work path edits the Setting table of gdsWork in memory; it updates only the first
        ' matching row or adds a new one.
        If bWorkFile = True Then
            Dim arrDr() As DataRow = gdsWork.Tables("Setting").Select("[Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
            If Not arrDr Is Nothing AndAlso arrDr.Length > 0 Then
                If sStrValue <> vbTab & "NotSave" & vbTab Then
                    arrDr(0)("StrValue") = sStrValue
                End If
                If cNumValue <> -999999999 Then
                    arrDr(0)("NumValue") = cNumValue
                End If
            Else
                Dim NewRw As DataRow = gdsWork.Tables("Setting").NewRow
                NewRw("Type") = eSettingType
                NewRw("Name") = sName
                If sStrValue <> vbTab & "NotSave" & vbTab Then
                    NewRw("StrValue") = sStrValue
                End If
                If cNumValue <> -999999999 Then
                    NewRw("NumValue") = cNumValue
                End If
                gdsWork.Tables("Setting").Rows.Add(NewRw)
            End If
        Else
            ' The database path first reads the matching rows to choose between building an UPDATE
            ' and an INSERT, then runs that statement through gclsDbSet.
            Using dt As DataTable = gclsDbSet.DataTable("SELECT * FROM Setting WHERE [Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
                Dim StrSQL As String = ""
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    'UPDATE
                    StrSQL = "UPDATE Setting"
                    StrSQL = StrSQL & " SET "

                    If sStrValue <> vbTab & "NotSave" & vbTab Then
                        StrSQL = StrSQL & "StrValue='" & Replace(sStrValue, "'", "''") & "',"
                    End If
                    If cNumValue <> -999999999 Then
                        StrSQL = StrSQL & "NumValue=" & cNumValue & ","
                    End If
                    ' Each assignment is written with a trailing comma, and this cut removes the
                    ' last one before the WHERE clause.
                    StrSQL = StrSQL.Substring(0, StrSQL.Length - 1)
                    StrSQL = StrSQL & " WHERE [Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'"

                Else
                    'INSERT
                    StrSQL = "INSERT INTO Setting (Type,Name,StrValue,NumValue) "
                    StrSQL = StrSQL & "VALUES"
                    StrSQL = StrSQL & "(" & eSettingType & ",'" & Replace(sName, "'", "''") & "','" & IIf(sStrValue <> vbTab & "NotSave" & vbTab, Replace(sStrValue, "'", "''"), "") & "'," & IIf(cNumValue <> -999999999, CStr(cNumValue), 0) & ")"
                End If
                gclsDbSet.Execute(StrSQL)
            End Using
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns sInitValue when no row matches in the work table. A DBNull StrValue there becomes
    ''' "", and the database path returns whatever ExecuteScalarString gives.
    ''' </summary>
    Friend Function GetDBSettingStrValue(ByVal eSettingType As GEnumSettingType, ByVal sName As String, Optional ByRef bWorkFile As Boolean = True, Optional ByVal sInitValue As String = "") As String
        'Settingから指定された項目の値を取得する
        'eSettingType = Setting.Type
        'sName        = Setting.Name
        'bWorkFile    = gdsWork側から取得する場合、True(default)
        On Error Resume Next

        'StrValueはNULLにならないから、""を戻す
        GetDBSettingStrValue = sInitValue

        If bWorkFile = True Then
            Dim arrDr() As DataRow = gdsWork.Tables("Setting").Select("[Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
            If Not arrDr Is Nothing AndAlso arrDr.Length > 0 Then
                GetDBSettingStrValue = ThatsNull(arrDr(0)("StrValue"))
            End If
        Else
            GetDBSettingStrValue = gclsDbSet.ExecuteScalarString("SELECT StrValue FROM Setting WHERE [Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Either source is read as text, then ThatsNullNum turns it into a Decimal at the end.
    ''' </summary>
    Friend Function GetDBSettingNumValue(ByVal eSettingType As GEnumSettingType, ByVal sName As String, Optional ByRef bWorkFile As Boolean = True, Optional ByVal cInitValue As Decimal = 0) As Decimal
        'Settingから指定された項目の値を取得する
        'eSettingType = Setting.Type
        'sName        = Setting.Name
        'bWorkFile    = gdsWork側から取得する場合、True(default)
        On Error Resume Next
        Dim sNumV As String
        sNumV = CType(cInitValue, String)
        If bWorkFile = True Then
            Dim arrDr() As DataRow = gdsWork.Tables("Setting").Select("[Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
            If Not arrDr Is Nothing AndAlso arrDr.Length > 0 Then
                ' This inner call has the default fallback of 0, so a matching work row whose
                ' NumValue is DBNull gives 0 rather than cInitValue.
                sNumV = CType(ThatsNullNum(arrDr(0)("NumValue")), String)
            End If
        Else
            sNumV = gclsDbSet.ExecuteScalarString("SELECT NumValue FROM Setting WHERE [Type]=" & eSettingType & " AND [Name]='" & Replace(sName, "'", "''") & "'")
        End If
        ' ThatsNullNum is called here with cInitValue. A database value that is missing or cannot
        ' be read as a number therefore gives cInitValue.
        Return ThatsNullNum(sNumV, cInitValue)
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Rewrites a TextBox or ComboBox through TenChaun and moves the caret by the change in comma
    ''' count. Example "12345" with the caret after "123" (3) becomes "12,345"; commas go from 0 to
    ''' 1, so the caret moves to 4, still after the "3". Other control types are left as they are.
    ''' </summary>
    Friend Sub SetCommaText(ByRef ctrTarget As Windows.Forms.Control)
        'テキストボックスの3桁区切りのカンマを正しい位置に(カーソル位置も)
        On Error Resume Next
        Dim nSelStart As Short
        Dim nCommaCount As Short

        If TypeOf ctrTarget Is TextBox Then
            With CType(ctrTarget, TextBox)
                nSelStart = CType(.SelectionStart, Short)
                nCommaCount = CType(Len(.Text) - Len(Replace(.Text, ",", "")), Short)
                .Text = TenChaun(.Text)
                nSelStart = nSelStart - (nCommaCount - (Len(.Text) - Len(Replace(.Text, ",", ""))))
                ' The corrected position is clamped to between 0 and the new text length.
                Select Case nSelStart
                    Case Is <= 0
                        nSelStart = 0
                    Case Is > CType(Len(.Text), Short)
                        nSelStart = CType(Len(.Text), Short)
                End Select
                .SelectionStart = nSelStart
            End With
        ElseIf TypeOf ctrTarget Is ComboBox Then
            With CType(ctrTarget, ComboBox)
                nSelStart = CType(.SelectionStart, Short)
                nCommaCount = CType(Len(.Text) - Len(Replace(.Text, ",", "")), Short)
                .Text = TenChaun(.Text)
                nSelStart = nSelStart - (nCommaCount - (Len(.Text) - Len(Replace(.Text, ",", ""))))
                Select Case nSelStart
                    Case Is <= 0
                        nSelStart = 0
                    Case Is > CType(Len(.Text), Short)
                        nSelStart = CType(Len(.Text), Short)
                End Select
                .SelectionStart = nSelStart
            End With
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Slashes are turned into backslashes first, then everything up to and including the last
    ''' backslash is returned: "C:/a/b.txt" gives "C:\a\". A path with no separator gives "".
    ''' </summary>
    Friend Function GetFolderNameInPath(ByVal sFilePath As String) As String
        GetFolderNameInPath = "" : sFilePath = Replace(sFilePath, "/", "\")
        If Len(sFilePath) > 0 Then
            If InStrRev(sFilePath, "\") > 0 Then
                GetFolderNameInPath = Left$(sFilePath, InStrRev(sFilePath, "\"))
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the text after the last separator, so "C:/a/b.txt" gives "b.txt"; a bare name with
    ''' no separator gives "".
    ''' </summary>
    Friend Function GetFileNameInPath(ByVal sFilePath As String) As String
        GetFileNameInPath = "" : sFilePath = Replace(sFilePath, "/", "\")
        If Len(sFilePath) > 0 Then
            If InStrRev(sFilePath, "\") > 0 Then
                GetFileNameInPath = Mid(sFilePath, InStrRev(sFilePath, "\") + 1)
            End If
        End If
    End Function

    ''' <summary>
    ''' Swaps each character in the first array for the full-width or similar character at the same
    ''' index in the second; the double quote becomes a space. The two arrays must stay the same
    ''' length and in matching order.
    ''' </summary>
    Friend Function GetZenkakuFileName(ByVal sFileName As String) As String
        On Error Resume Next
        GetZenkakuFileName = sFileName
        Dim ZENItem() As String = {"/", "\", ":", "*", "?", """", "<", ">", "|", "$", "%", "#", "'"}
        Dim HANItem() As String = {"／", "￥", "：", "＊", "？", " ", "＜", "＞", "｜", "＄", "％", "＃", "’"}
        Dim nCount As Integer
        For nCount = 0 To ZENItem.GetUpperBound(0) Step 1
            If GetZenkakuFileName.IndexOf(ZENItem(nCount)) > -1 Then
                GetZenkakuFileName = Replace(GetZenkakuFileName, ZENItem(nCount), HANItem(nCount))
            End If
        Next
        If Err.Number <> 0 Then Err.Clear()
    End Function

    Friend Sub PutXmlSetting(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)
        On Error Resume Next
        Dim xmldom As New XmlDocument

        ' Nothing happens when the file is missing; this routine never creates the file.
        If File.Exists(sFileFullName) Then
            xmldom.Load(sFileFullName)
            Dim xnList As XmlNodeList
            ' Root/section/key is matched; only the first match is set, and when there is none a
            ' new key element is added under Root/section.
            xnList = xmldom.SelectNodes("Root/" & sSection & "/" & sKey)
            If xnList.Count > 0 Then
                For Each xNode As XmlNode In xnList
                    xNode.InnerText = sValue
                    Exit For
                Next
            Else
                Dim xNode As XmlNode = xmldom.SelectSingleNode("Root/" & sSection)
                Dim csNode As XmlElement = xmldom.CreateElement(sKey)
                csNode.InnerText = sValue
                xNode.AppendChild(csNode)
            End If
            xmldom.Save(sFileFullName)
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns the inner text of the first Root/section/key match, or "" when the file or node is
    ''' missing or loading fails.
    ''' </summary>
    Friend Function GetXmlSettingStr(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) As String
        On Error Resume Next
        Dim xmldom As New XmlDocument
        Dim sKeyValue As String = ""
        If File.Exists(sFileFullName) Then
            xmldom.Load(sFileFullName)
            Dim xnList As XmlNodeList
            xnList = xmldom.SelectNodes("Root/" & sSection & "/" & sKey)
            For Each xNode As XmlNode In xnList
                sKeyValue = xNode.InnerText
                Exit For
            Next
            xnList = Nothing
            xmldom = Nothing
        End If
        If Err.Number <> 0 Then Err.Clear()
        Return sKeyValue
    End Function

    Friend Function GetXmlSettingNum(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) As Decimal
        On Error Resume Next
        Dim xmldom As New XmlDocument
        Dim cKeyValue As Decimal = 0
        If File.Exists(sFileFullName) Then
            xmldom.Load(sFileFullName)
            Dim xnList As XmlNodeList
            xnList = xmldom.SelectNodes("Root/" & sSection & "/" & sKey)
            For Each xNode As XmlNode In xnList
                ' Node text goes through ThatsNullNum, so non-numeric text gives 0, the same as a
                ' missing node.
                cKeyValue = ThatsNullNum(xNode.InnerText)
                Exit For
            Next
            xmldom = Nothing
            If Err.Number <> 0 Then Err.Clear()
        End If
        Return cKeyValue
    End Function

    ''' <summary>
    ''' Returns "" as soon as GetLocalSettingFilePath finds no file, showing its message only when
    ''' bShowErrMessage is True.
    ''' </summary>
    Friend Function GetLocalSettingStr(ByVal sSection As String, ByVal sKey As String, ByVal bShowErrMessage As Boolean) As Object
        On Error Resume Next
        Dim sSettingFilePath As String
        sSettingFilePath = GetLocalSettingFilePath(bShowErrMessage)
        If sSettingFilePath <> "" Then
            GetLocalSettingStr = GetXmlSettingStr(sSettingFilePath, sSection, sKey)
        Else
            GetLocalSettingStr = ""
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Function

    Friend Function GetLocalSettingFilePath(Optional ByVal bShowErrMessage As Boolean = True) As String
        On Error Resume Next
        ' gsAppPath is joined straight to the file name, so it has to end with a separator
        ' already.
        Dim sFilePath As String = gsAppPath & "LandSetting.xml"
        GetLocalSettingFilePath = sFilePath
        If File.Exists(GetLocalSettingFilePath) = False Then
            If bShowErrMessage = True Then
                MsgBox("ファイル「" & sFilePath & "」が見つかりません", , "エラーメッセージ")
            End If
            GetLocalSettingFilePath = ""
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Cuts at the first Chr(0), as fixed-size buffers filled by Win32 calls leave it: "abc"
    ''' followed by nulls becomes "abc". Text with no null is returned unchanged.
    ''' </summary>
    Friend Function DelApiNullChar(ByVal sValue As String) As String
        On Error Resume Next
        Dim NullPoint As Short
        NullPoint = CType(InStr(sValue, Chr(0)), Short)
        If NullPoint > 0 Then
            DelApiNullChar = Left(sValue, NullPoint - 1)
        Else
            DelApiNullChar = sValue
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Adds one trailing backslash unless one is already there; empty text becomes "\".
    ''' </summary>
    Friend Function AddYenMark(ByRef sPath As String) As String
        On Error Resume Next
        If Right$(sPath, 1) = "\" Then
            AddYenMark = sPath
        Else
            AddYenMark = sPath & "\"
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Function

    Friend Sub DeleteFile10Times(ByRef sPath As String)
        On Error Resume Next
        Dim cnt As Short
        If File.Exists(sPath) = True Then
            ' Up to 10 tries; each try that fails with an IOException waits 100 ms in
            ' DeleteFileDetail, so a locked file can hold the caller for about one second.
            Do While cnt < 10
                If DeleteFileDetail(sPath) = True Then
                    Exit Do
                End If
                cnt = cnt + 1
            Loop
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    Private Function DeleteFileDetail(ByVal sPath As String) As Boolean
        DeleteFileDetail = True
        Try
            File.Delete(sPath)
        Catch ex As IOException
            Thread.Sleep(100)
            Application.DoEvents()
            Return False
        Finally
            Err.Clear()
        End Try
    End Function

    Friend Function GetLongP() As String
        On Error Resume Next
        Dim BasePStr As String
        BasePStr = "ab" & "cde" & "fgh"


        ' GetPNumString ignores its argument, so the initial value of BasePStr has no effect on
        ' the result.
        BasePStr = GetPNumString(BasePStr)
        Dim hoge As String
        hoge = "B"
        Dim hoge2 As String
        hoge2 = "o"
        hoge2 = hoge2 & "n"
        GetLongP = "L" & BasePStr & hoge & hoge2 & hoge & hoge2
        If Err.Number <> 0 Then Err.Clear()
    End Function

    Friend Function GetShortP() As String
        On Error Resume Next
        Dim BasePStr As String
        BasePStr = "ab" & "cd" & "e"

        BasePStr = GetPNumString(BasePStr)
        Dim hoge As String
        hoge = "B"
        Dim hoge2 As String
        hoge2 = "o"
        hoge2 = hoge2 & "n"
        GetShortP = "L" & BasePStr & hoge & hoge2
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Selects the first item whose ItemData, read through ThatsNullInt, equals nItemData; items of
    ''' other types are skipped, and when none match the selection is unchanged.
    ''' </summary>
    Friend Sub SelectComboIndex(ByVal cboTarget As ComboBox, ByVal nItemData As Integer)
        On Error Resume Next
        Dim i As Integer
        Dim item As ClassComboBoxItem
        For i = 0 To cboTarget.Items.Count - 1
            item = TryCast(cboTarget.Items(i), ClassComboBoxItem)
            If (item Is Nothing) = False AndAlso ThatsNullInt(item.ItemData) = nItemData Then
                cboTarget.SelectedIndex = i
                Exit For
            End If
        Next
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns nErrNumber when the list is empty, nothing is selected, or the selected item is not
    ''' a ClassComboBoxItem.
    ''' </summary>
    Friend Function GetComboSelectItemData(ByVal cboTarget As ComboBox, ByVal nErrNumber As Integer) As Integer
        On Error Resume Next
        Dim item As ClassComboBoxItem
        GetComboSelectItemData = nErrNumber
        If cboTarget.Items.Count > 0 AndAlso cboTarget.SelectedIndex > -1 Then
            item = TryCast(cboTarget.Items(cboTarget.SelectedIndex), ClassComboBoxItem)
            If (item Is Nothing) = False Then
                GetComboSelectItemData = item.ItemData
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Function

    Private Function GetPNumString(ByVal s As String) As String
        Return ThatsNull("p"c)
    End Function

    ''' <summary>
    ''' KeyPress filter: returns the key code to accept it or 0 to drop it. Unit caps decimal
    ''' digits, Minus lets '-' toggle the sign, and a nonzero nSeisuKeta caps integer digits. cKosu
    ''' first flags an unusable target and later whether the caret is left of the point.
    ''' </summary>
    Friend Function TenKeyOnly(ByVal KeyAscii As Integer, ByVal objTarget As Object, Optional ByRef Unit As Integer = 4, Optional ByVal Minus As Boolean = False, Optional ByVal nSeisuKeta As Integer = 0) As Integer
        ' Declare variables.
        On Error Resume Next
        Dim Index As Integer
        Dim strBuff As String
        Dim cKosu As Boolean
        Dim objTxtTarget As TextBox = Nothing
        Dim objCboTarget As ComboBox = Nothing
        Dim nTargetType As Integer

        If TypeOf objTarget Is TextBox Then
            objTxtTarget = TryCast(objTarget, TextBox)
            cKosu = (objTxtTarget Is Nothing)
            nTargetType = 0
        ElseIf TypeOf objTarget Is ComboBox Then
            objCboTarget = TryCast(objTarget, ComboBox)
            cKosu = (objCboTarget Is Nothing)
            nTargetType = 1
        Else
            cKosu = True
        End If

        If cKosu = False Then

            If nTargetType = 0 Then
                ' strBuff is the text with the current selection taken out, which is what stays
                ' around the typed character when it replaces the selection.
                strBuff = Left$(objTxtTarget.Text, objTxtTarget.SelectionStart) & Mid(objTxtTarget.Text, objTxtTarget.SelectionStart + objTxtTarget.SelectionLength + 1, Len(objTxtTarget.Text))
            Else
                strBuff = Left$(objCboTarget.Text, objCboTarget.SelectionStart) & Mid(objCboTarget.Text, objCboTarget.SelectionStart + objCboTarget.SelectionLength + 1, Len(objCboTarget.Text))
            End If

            Select Case KeyAscii
                ' Codes 0 to 10 include Backspace (8), so editing keys always pass through.
                Case 0 To 10
                    TenKeyOnly = KeyAscii
                ' A point is accepted only when the remaining text has none and decimals are
                ' allowed (Unit > 0).
                Case 46 '小数点入力
                    Index = InStr(1, strBuff, ".")
                    If Index = 0 Then '小数点が存在しない時
                        If Unit > 0 Then '小数点以下単位があるとき
                            TenKeyOnly = KeyAscii
                        Else                'ないとき
                            TenKeyOnly = 0
                        End If
                    Else                       '小数点が存在するとき。
                        TenKeyOnly = 0
                    End If
                Case 48 To 57 '数値入力
                    ' Without a point, Index is placed past the end, so every caret position
                    ' counts as the integer part.
                    Index = InStr(1, strBuff, ".")
                    If Index <= 0 Then
                        Index = Len(strBuff) + 1 '小数点なしなので、最後の文字の右にある。
                    End If
                    If nTargetType = 0 Then
                        cKosu = (objTxtTarget.SelectionStart < Index)
                    Else
                        cKosu = (objCboTarget.SelectionStart < Index)
                    End If
                    If cKosu Then '小数点の存在する位置より前なら
                        If nSeisuKeta = 0 Then
                            TenKeyOnly = KeyAscii
                        Else
                            If strBuff.Length > 0 AndAlso strBuff.Substring(0, 1) = "-" Then
                                Index = Index - 1 'マイナス記号が先頭にある場合は１ずらす
                            End If
                            ' Index-1 is the count of characters before the point, minus one for a
                            ' sign. Example nSeisuKeta=3: with "12" Index is 3, so a third digit
                            ' is accepted; with "123.4" Index is 4, so a fourth is refused.
                            If nSeisuKeta >= Index Then
                                TenKeyOnly = KeyAscii
                            Else
                                TenKeyOnly = 0
                            End If
                        End If
                    Else                                '小数点の存在する位置より後なら

                        ' Len-Index is the number of digits after the point: with Unit=2 and
                        ' "1.23" it is 2, so a further decimal digit is refused.
                        If (Len(strBuff) - Index) >= Unit Then '小数点以下入力された桁数が単位に足りているか
                            TenKeyOnly = 0
                        Else
                            TenKeyOnly = KeyAscii
                        End If
                    End If
                ' The sign is toggled by writing the control's text directly, and the caret is
                ' shifted by one to stay by the same digit. When a sign is removed, the text is
                ' rebuilt from strBuff, so a selection is dropped along with it.
                Case 45 '-記号
                    If Minus = True Then
                        If nTargetType = 0 Then
                            Index = objTxtTarget.SelectionStart
                            If Left$(strBuff, 1) = "-" Then
                                objTxtTarget.Text = Right$(strBuff, Len(strBuff) - 1)
                                Index = Index - 1
                            Else
                                objTxtTarget.Text = "-" & objTxtTarget.Text
                                Index = Index + 1
                            End If
                            If Index > 0 Then
                                objTxtTarget.SelectionStart = Index
                            End If
                        Else

                            Index = objCboTarget.SelectionStart
                            If Left$(strBuff, 1) = "-" Then
                                objCboTarget.Text = Right$(strBuff, Len(strBuff) - 1)
                                Index = Index - 1
                            Else
                                objCboTarget.Text = "-" & objCboTarget.Text
                                Index = Index + 1
                            End If
                            If Index > 0 Then
                                objCboTarget.SelectionStart = Index
                            End If
                        End If
                    End If
                    ' 0 is returned so the '-' key itself is not inserted on top of the toggle.
                    TenKeyOnly = 0
                Case Else
                    TenKeyOnly = 0
            End Select

            ' Once the remaining text passes 21 characters, digits (codes above 46) are refused;
            ' the point and the editing keys are not affected.
            If TenKeyOnly > 46 And Len(strBuff) > 21 Then TenKeyOnly = 0
        End If

        If Err.Number <> 0 Then
            TenKeyOnly = 0
            Err.Clear()
        End If

    End Function


    ''' <summary>
    ''' Sets sError and returns False at the first failed check: path syntax through GetFullPath,
    ''' then characters Shift_JIS cannot encode, then single quotes. sError is left unchanged when
    ''' the path passes.
    ''' </summary>
    Friend Function IsValidFilePath(ByVal sFilePath As String, ByRef sError As String) As Boolean

        'ファイル名として使えない文字が含まれていないことを調べる(WIN32専用)
        Try
            ' Only the exceptions raised here matter; the returned full path is discarded.
            IO.Path.GetFullPath(sFilePath)
        Catch expathSyn As ArgumentException
            sError = "ファイル名に不正な文字が含まれています。"
            Return False
        Catch pathEx As Security.SecurityException
            sError = "ファイル名にアクセスできません。"
            Return False
        Catch pathEx2 As NotSupportedException
            sError = "ボリューム識別子以外に「:」があります。"
            Return False
        Catch expathMaxLength As IO.PathTooLongException
            sError = "パス名が長すぎます。"
            Return False
        End Try

        Dim sErrorWord As String
        sErrorWord = ""
        If IsValidPathShiftJis(sFilePath, sErrorWord) = False Then
            sError = "ファイル名やファイルパスに扱えない文字が使用されています。" & vbCrLf & " ? で表示されている文字を変更してください。" & vbCrLf & vbCrLf & " " & sErrorWord
            Return False
        End If
        If ThatsNull(sFilePath).IndexOf("'") > -1 Then
            sError = "ファイル名やファイルパスにシングルコーテーションが使用されています。"
            Return False
        Else
            Return True
        End If
    End Function
    Private Function IsValidPathShiftJis(ByVal sPath As String, ByRef sErrorWord As String) As Boolean
        Dim sConvert As String
        On Error Resume Next
        ' Code page 932 is Shift_JIS; characters it cannot encode come back as "?" after the round
        ' trip, so any "?" marks a failure.
        sConvert = System.Text.Encoding.GetEncoding(932).GetString(System.Text.Encoding.GetEncoding(932).GetBytes(ThatsNull(sPath)))
        If Err.Number <> 0 Then Err.Clear()
        If ThatsNull(sConvert).IndexOf("?") = -1 Then
            sErrorWord = ""
            Return True
        Else
            ' The converted text is returned so the message can show the user where each "?"
            ' replaced a character.
            sErrorWord = sConvert
            Return False
        End If
    End Function


    Friend Function FormatPaddingZero(ByVal o As Object, ByVal ZeroFormat As String) As String
        On Error Resume Next
        'o が Nothing の場合は空文字を返す
        If o Is Nothing Then Return ""
        ' ThatsNullNum turns DBNull or non-numeric input into 0, so those values are formatted as
        ' zero; only Nothing gives "". Example 7 with "000" gives "007".
        Dim cNum As Decimal = ThatsNullNum(o)
        'ZeroFormat が ""(Empty) の場合は'0'でフォーマット
        If ThatsNull(ZeroFormat).Length = 0 Then ZeroFormat = "0"
        Dim result As String = cNum.ToString(ZeroFormat)

        CompareFormat("FormatPaddingZero", result, o, ZeroFormat)
        If Err.Number <> 0 Then Err.Clear()
        Return result
    End Function
    Friend Function FormatToString(ByVal o As Object) As String
        On Error Resume Next
        '小数点以下の末尾の0を除いた数字文字列
        'o が Nothing の場合は空文字を返す
        If o Is Nothing Then Return ""
        Dim result As String = ""
        If IsNumeric(o) Then
            result = ThatsNull(ThatsNullNum(o))

            ' Decimal keeps the scale of its source, so "12.500" prints as "12.500"; trailing
            ' zeros and then a bare point are cut, giving "12.5", and "3.00" gives "3".
            If result.IndexOf(".") > -1 Then
                While result.EndsWith("0")
                    result = result.Substring(0, result.Length - 1)
                End While
                If result.EndsWith(".") Then
                    result = result.Substring(0, result.Length - 1)
                End If
            End If
        Else
            result = ThatsNull(o)
        End If
        CompareFormat("FormatToString", result, o, "")

        If Err.Number <> 0 Then Err.Clear()
        Return result
    End Function
    Friend Function FormatNumericComma(ByVal o As Object) As String
        On Error Resume Next
        '3桁ずつ区切りの数字文字列(小数点以下は無視)
        'o が Nothing の場合は空文字を返す
        If o Is Nothing Then Return ""
        Dim result As String = ""
        If IsNumeric(o) Then
            ' The "#,0" format rounds the fraction instead of dropping it: 1234.5 gives "1,235".
            ' Non-numeric input comes back as its own text.
            result = ThatsNullNum(o).ToString("#,0")
        Else
            result = ThatsNull(o)
        End If

        CompareFormat("FormatNumericComma", result, o, "#,##0")
        If Err.Number <> 0 Then Err.Clear()
        Return result
    End Function
    ''' <summary>
    ''' Numeric input is formatted with DecimalFormat as given; other values come back as their
    ''' text, so DBNull gives "".
    ''' </summary>
    Friend Function FormatNumericDecimal(ByVal o As Object, ByVal DecimalFormat As String) As String
        On Error Resume Next
        '小数点以下まで有る数字のフォーマット | 小数点以下の桁数を維持したまま「小数点以下を維持」する場合は FormatToString を使用する(桁数を保持しない)
        'o が Nothing の場合は空文字を返す
        If o Is Nothing Then Return ""
        Dim result As String = ""
        If IsNumeric(o) Then
            result = ThatsNullNum(o).ToString(DecimalFormat)
        Else
            result = ThatsNull(o)
        End If
        CompareFormat("FormatNumericDecimal", result, o, DecimalFormat)
        If Err.Number <> 0 Then Err.Clear()
        Return result
    End Function

    Friend Function FormatDate(ByVal o As Object, ByVal DateFormat As String) As String
        On Error Resume Next
        'o が Nothing の場合は空文字を返す
        If o Is Nothing Then Return ""
        Dim result As String = ""
        Dim bAdded As Boolean
        ' A one-letter format is a standard .NET date format, such as "d" for the short date.
        ' Prefixing "仮" makes it a custom format, where "d" means the day of the month, and the
        ' extra character is removed afterwards.
        If DateFormat.Length = 1 Then
            DateFormat = "仮" & DateFormat
            bAdded = True
        End If
        If IsDate(o) Then
            Dim dt As DateTime = CDate(o)
            result = dt.ToString(DateFormat)
        Else
            result = ThatsNull(o)
        End If
        CompareFormat("FormatDate", result, o, DateFormat)
        ' The prefix is removed only when a date was actually formatted; for non-date input result
        ' is the original text and is left whole.
        If bAdded Then
            If DateFormat.StartsWith("仮") AndAlso IsDate(o) Then
                result = result.Substring(1)
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
        Return result
    End Function
    Friend Function FormatDateWareki(ByVal o As Object, ByVal DateFormat As String) As String
        On Error Resume Next
        'o が Nothing の場合は空文字を返す
        If o Is Nothing Then Return ""
        Dim result As String = ""
        Dim bAdded As Boolean
        If DateFormat.Length = 1 Then
            DateFormat = "仮" & DateFormat
            bAdded = True
        End If
        If IsDate(o) Then
            Dim dt As DateTime = CDate(o)

            ' create a Japanese culture with Japanese Calendar
            Dim jpnCal As CultureInfo = New System.Globalization.CultureInfo("ja-JP", False)
            ' Setting the Japanese calendar makes year and era specifiers produce era-based dates,
            ' such as "gg" for the era name and "yy" for the era year.
            jpnCal.DateTimeFormat.Calendar = New JapaneseCalendar()

            ' formats your DateTime to Japanese Date string
            result = dt.ToString(DateFormat, jpnCal)
        Else
            result = ThatsNull(o)
        End If

        ' The y-to-e swap affects only the format passed to CompareFormat; result was already
        ' produced with the original format.
        DateFormat = DateFormat.Replace("y", "e")

        CompareFormat("FormatDateWareki", result, o, DateFormat)
        If bAdded Then
            If DateFormat.StartsWith("仮") AndAlso IsDate(o) Then
                result = result.Substring(1)
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
        Return result
    End Function

    ''' <summary>
    ''' A CSV field: text holding a comma, a double quote or a line break is quoted, its quotes doubled.
    ''' </summary>
    Friend Function CsvField(ByVal vValue As Object) As String
        ' ThatsNull makes Nothing and DBNull empty fields. Example a"b,c becomes "a""b,c", while
        ' plain abc stays unquoted.
        Dim sValue As String = ThatsNull(vValue)
        If sValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & sValue.Replace("""", """""") & """"
        End If
        Return sValue
    End Function

    Private Sub CompareFormat(ByVal MethodName As String, ByVal result As String, ByVal o As Object, ByVal ZeroFormat As String)
    End Sub
End Module
