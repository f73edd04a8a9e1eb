''' <summary>
''' Shared helpers that turn possibly null or non-numeric values into plain strings and numbers,
''' measure Shift JIS byte width, check user input for a rate and a unit price (rewriting the
''' caller's string on success), and read this executable's file version. The two validators report
''' errors as message text, with "" meaning valid, so callers test for an empty result. The final
''' region assembles short strings from literal pieces and a single character returned by a helper.
''' </summary>
Module mdlProc
    ''' <summary>
    ''' Nothing and DBNull both become "", so database fields can be concatenated or compared
    ''' without null checks.
    ''' </summary>
    Friend Function ThatsNull(ByVal vValue As Object) As String
        Try
            If vValue Is Nothing Then Return ""
            If IsDBNull(vValue) Then Return ""
            If vValue Is Nothing Then Return ""

            Return vValue.ToString()
        Catch ex As Exception
            ThatsNull = ""
            Err.Clear()
        End Try
    End Function
    ''' <summary>
    ''' wInit is returned for Nothing, DBNull, non-numeric input or a failed conversion, e.g.
    ''' ("abc", 5) gives 5 and ("12.5", 5) gives 12.5.
    ''' </summary>
    Friend Function ThatsNullNum(ByVal vValue As Object, _
   Optional ByVal wInit As Decimal = 0) As Decimal

        Dim retValue As Decimal = 0
        Try
            If vValue Is Nothing Then
                retValue = wInit
            ElseIf IsDBNull(vValue) Then
                retValue = wInit
            ElseIf Not IsNumeric(vValue) Then
                retValue = wInit
            Else
                retValue = CDec(vValue)
            End If
        Catch ex As Exception
            retValue = wInit
            Err.Clear()
        End Try
        Return retValue
    End Function
    Friend Function ThatsNullInt(ByVal vValue As Object) As Integer
        Dim retValue As Integer = 0

        Try
            If Not IsNumeric(vValue) Then
                retValue = 0
            Else
                ' Int rounds toward negative infinity before CInt, so "3.9" gives 3 and "-2.5"
                ' gives -3; DBNull, Nothing and text are non-numeric and give 0, and an overflow
                ' in CInt is caught and also gives 0.
                retValue = CInt(Int(vValue))
            End If
        Catch ex As Exception
            retValue = 0
            Err.Clear()
        End Try
        Return retValue
    End Function
    '↑--------------------------------------------------------------------------------------------
    '	機能：	半角換算文字数取得(Shift JIS)
    '				GN_LenMbcs(sText )
    '	引数：	.sText			INPUT
    '	戻値：	半角換算文字数
    '
    '--------------------------------------------------------------------------------------------
    Friend Function GN_LenMbcs(ByRef sText As String) As Integer
        On Error Resume Next
        ' Shift JIS uses two bytes for full-width characters and one for half-width, so "AB" plus
        ' one kana gives 4; if the encoding call fails the result stays 0.
        GN_LenMbcs = System.Text.Encoding.GetEncoding("shift-jis").GetByteCount(sText)
        If Err.Number <> 0 Then Err.Clear()
    End Function

    '↑--------------------------------------------------------------------------------------------
    '	機能：	正常端数桁に切り替える
    '	引数：	.sJPer			INPUT
    '	戻値：	""			-	引数のデータは正常
    '			""以外			-	引数のデータは異常
    '
    '	備考：	
    '
    '--------------------------------------------------------------------------------------------
    Friend Function GS_JPerError(ByRef sJPer As String) As String
        Dim gfJPer As Single
        Dim sReturn As String

        sReturn = ""
        On Error GoTo PROC_ERR

        ' An empty rate is accepted as valid, unlike an empty price in GS_PriceError.
        If sJPer = "" Then Return ""

        If Not IsNumeric(sJPer) Then
            sReturn = "数値を入力してください"
        Else
            gfJPer = CSng(sJPer)
            If gfJPer < 0 Or gfJPer > 1000 Then
                sReturn = "0～1000の範囲で入力してください"
            Else
                ' On success the caller's string is overwritten by the Single converted back to
                ' text, so "0050" becomes "50".
                sJPer = gfJPer
            End If
        End If

' Normal flow also falls through this label; Err.Number is then 0, so the result set above is
' kept.
PROC_ERR:
        If Err.Number <> 0 Then
            sReturn = "入力が不正です"
            Err.Clear()
        End If

        Return sReturn
    End Function
    '↑--------------------------------------------------------------------------------------------
    '	機能：	正常単価値に切り替える
    '         
    '	引数：	.sPrice			INPUT
    '	戻値：	""			-	引数のデータは正常
    '			""以外			-	引数のデータは異常
    '
    '	備考：	
    '
    '--------------------------------------------------------------------------------------------
    Friend Function GS_PriceError(ByRef sPrice As String) As String
        Dim gfPrice As Single
        Dim sReturn As String

        sReturn = ""
        On Error GoTo PROC_ERR
        If Not IsNumeric(sPrice) Then
            sReturn = "数値を入力してください"
        Else
            gfPrice = CSng(sPrice)
            If gfPrice < 0 Or gfPrice > 100000000 Then
                sReturn = "0～100,000,000の範囲で入力してください"
            Else
                ' The accepted price is written back through a Single, which holds only about
                ' seven significant digits, so the caller's text can change for large values with
                ' decimals.
                sPrice = gfPrice
            End If
        End If

PROC_ERR:
        If Err.Number <> 0 Then
            sReturn = "複合単価の入力が不正です"
            Err.Clear()
        End If

        Return sReturn
    End Function
    Friend Function GetMyFileVersion(Optional ByVal lIndex As Integer = -1) As String
        Dim sRetval As String
        On Error Resume Next
        Dim objVersion As System.Diagnostics.FileVersionInfo = _
                    System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.ExecutablePath)

        ' 0, 1 and 2 return the major, minor and build parts; any other index, including the
        ' default -1, returns the whole FileVersion string. Because errors are resumed, a failed
        ' lookup can return Nothing.
        Select Case lIndex
            Case 0
                sRetval = objVersion.FileMajorPart.ToString
            Case 1
                sRetval = objVersion.FileMinorPart.ToString
            Case 2
                sRetval = objVersion.FileBuildPart.ToString
            Case Else
                sRetval = objVersion.FileVersion
        End Select

        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return sRetval

    End Function
#Region "self-hosted"

    '仮想ibモジュール
    Friend Function GetLongP() As String
        On Error Resume Next
        ' The initial text is discarded because GetPNumString ignores its argument.
        Dim s As String = "abcdefgh"

        s = GetPNumString(s)

        Dim A As String = "B"
        Dim B As String = "o"
        B += "n"

        ' The result is "L", then the character from GetPNumString, then the A & B pair twice;
        ' GetShortP builds the same start with the pair once.
        s = "L" & s & A & B & A & B

        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return s
    End Function

    Friend Function GetShortP() As String
        On Error Resume Next
        Dim s As String = "abcde"

        s = GetPNumString(s)

        Dim A As String = "B"
        Dim B As String = "o"
        B += "n"

        s = "L" & s & A & B

        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return s
    End Function

    Private Function GetPNumString(s As String) As String
        ' Returns the character for code 112 no matter what s is; ThatsNull just passes that
        ' string through unchanged.
        Return mdlProc.ThatsNull(Chr(112))
    End Function

#End Region


End Module
