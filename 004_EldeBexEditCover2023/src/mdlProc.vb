' Shared helpers for the cover-editing application. The ThatsNull family turns Object values
' (including Nothing, DBNull and text) into strings, numbers or Booleans with fallbacks, and the
' other helpers build on it. The module also converts between twips, pixels, millimetres and
' points through a cached DPI, measures and trims text by Shift-JIS byte count, reads and writes
' an XML settings file, formats numbers and dates, filters key presses for numeric input, and
' starts and stops the global forms and the .mdb database connections. Most procedures run under
' On Error Resume Next and clear Err before returning, so a failing step leaves the default or
' partly built value instead of raising. Option Strict Off lets the code rely on implicit
' conversions, such as Double results being stored into Decimal variables.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports EldeBex
Imports System.Diagnostics
Imports System.IO
Imports System.Xml

Module mdlProc

    ''' <summary>
    ''' Cached horizontal pixel density shared by every GetScale conversion. It starts from
    ''' mdlMeasureText.GetDPIHorizontal. A value of 0 makes the conversions call GetDPI to fill it,
    ''' and after that the cached value is reused for the life of the process.
    ''' </summary>
    Dim mwDpi As Single = mdlMeasureText.GetDPIHorizontal    'ウィンドウのPixel密度(Pixcel/Inch)

    ''' <summary>
    ''' 文字列内のヌル文字以降を取り除く
    ''' </summary>
    ''' <param name="Str_Renamed">変換する文字列</param>
    ''' <returns>ヌル文字以降を取り除いた文字列を返す</returns>
    Private Function DelNullChar(ByRef Str_Renamed As String) As String

        On Error Resume Next

        Dim mlnPos As Integer

        ' InStr is 1-based, so the text before the first null character is its first mlnPos - 1
        ' characters: "ab" followed by a null and padding gives "ab". A string without a null is
        ' returned unchanged, and the ByRef argument itself is not modified.
        mlnPos = InStr(Str_Renamed, vbNullChar)
        If (mlnPos > 0) Then
            DelNullChar = Left$(Str_Renamed, mlnPos - 1)
        Else
            DelNullChar = Str_Renamed
        End If

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' ファイル名付きパスからファイルパスを取得する
    ''' </summary>
    ''' <param name="sFileFullName">ファイル名付きパス</param>
    ''' <returns>ファイルパス</returns>
    ''' <remarks></remarks>
    Friend Function GetFilePath(ByVal sFileFullName As String) As String

        On Error Resume Next

        Dim llLen As Integer
        Dim i As Integer

        llLen = Len(sFileFullName)
        ' Scans backwards from the last character for the last backslash. If there is none, the
        ' For loop runs out with i = 0; for an empty string it never runs and i also stays 0.
        For i = llLen To 1 Step -1
            If Mid(sFileFullName, i, 1) = "\" Then Exit For
        Next i

        ' The result keeps the trailing backslash: "C:\Data\a.txt" stops at i = 8 and gives
        ' "C:\Data\". A name with no backslash is returned whole rather than as an empty folder.
        If i > 0 Then
            GetFilePath = Left$(sFileFullName, i)
        Else
            GetFilePath = sFileFullName
        End If

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' ファイル名付きパスからファイル名を取得する
    ''' </summary>
    ''' <param name="sFileFullName">ファイル名付きパス</param>
    ''' <returns>ファイル名</returns>
    ''' <remarks></remarks>
    Friend Function GetFileName(ByVal sFileFullName As String) As String

        On Error Resume Next

        Dim llLen As Integer
        Dim i As Integer
        Dim sFileName As String

        llLen = Len(sFileFullName)
        For i = llLen To 1 Step -1
            If Mid(sFileFullName, i, 1) = "\" Then Exit For
        Next i

        ' Right takes everything after the last backslash: "C:\Data\a.txt" has length 13 and i =
        ' 8, so the 5 characters "a.txt" remain. A path that ends in "\" yields "", and text with
        ' no backslash is returned whole.
        If i > 0 Then
            sFileName = Right(sFileFullName, Len(sFileFullName) - i)
        Else
            sFileName = sFileFullName
        End If

        GetFileName = sFileName

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' 値が0以下の場合0に変換する
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub LetToZeroIjou(ByRef vp0 As Object, ByRef vp1 As Object)

        On Error Resume Next

        ' The two ByRef arguments are copied into an array so one loop can handle both, then
        ' written back at the end. A blank, Nothing or DBNull value becomes 0 and a negative
        ' number becomes 0. Non-numeric text such as "x" is left untouched, because ThatsNullNum
        ' returns 0 for it, which is not below 0.
        Dim vpAry() As Object = {vp0, vp1}
        Dim nNo As Integer

        For nNo = 0 To UBound(vpAry)
            If ThatsNull(vpAry(nNo)) = "" Then
                vpAry(nNo) = 0
            ElseIf ThatsNullNum(vpAry(nNo)) < 0 Then
                vpAry(nNo) = 0
            End If
        Next nNo
        ' Assigning to array elements does not reach the caller's variables, so the copy back is
        ' required: vp0 = -3 and vp1 = 5 leave the caller with 0 and 5.
        vp0 = vpAry(0) : vp1 = vpAry(1)

        If (Err.Number) Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' オブジェクト型の変数から整数型への型変換を行う
    ''' </summary>
    ''' <param name="vValue">オブジェクト型の変数</param>
    ''' <returns>値を返す(取得できない場合 0 を返す)</returns>
    Friend Function ThatsNullInt(ByVal vValue As Object) As Integer

        ThatsNullInt = 0

        Try
            ' IsNumeric is False for Nothing, DBNull and non-numeric text, so those return 0
            ' without any conversion. CInt rounds halves to the even integer, so "2.5" gives 2 and
            ' "3.5" gives 4. A value outside the Integer range throws inside the Try and also ends
            ' as 0.
            If IsNumeric(vValue) = False Then

                ThatsNullInt = 0

            Else

                ThatsNullInt = CInt(vValue)

            End If

        Catch ex As Exception

            ThatsNullInt = 0
            Err.Clear()

        End Try

    End Function

    ''' <summary>
    ''' オブジェクト型の変数から整数型への型変換を行う
    ''' </summary>
    ''' <param name="vValue">オブジェクト型の変数</param>
    ''' <param name="nInitValue">初期値</param>
    ''' <returns>値を返す(取得できない場合 初期値 を返す)</returns>
    Friend Function ThatsNullInt(ByVal vValue As Object, ByVal nInitValue As Integer) As Integer

        ThatsNullInt = 0

        Try
            ' Unlike the one-argument overload, the value is first floored with Int before CInt,
            ' so "2.7" gives 2 and "-2.3" gives -3. Nothing, DBNull, non-numeric input and
            ' out-of-range values all return nInitValue instead of 0.
            If vValue Is Nothing Then

                ThatsNullInt = nInitValue

            ElseIf IsDBNull(vValue) = True Then

                ThatsNullInt = nInitValue

            ElseIf IsNumeric(vValue) = False Then

                ThatsNullInt = nInitValue
            Else

                vValue = Int(vValue)
                ThatsNullInt = CInt(vValue)

            End If

        Catch ex As Exception

            ThatsNullInt = nInitValue
            Err.Clear()

        End Try

    End Function

    ''' <summary>
    ''' オブジェクト型の変数から数値型への変換を行う
    ''' </summary>
    ''' <param name="vValue">オブジェクト型の変数</param>
    ''' <returns>値を返す(取得できない場合 0 を返す)</returns>
    Friend Function ThatsNullNum(ByVal vValue As Object) As Decimal

        ThatsNullNum = 0

        Try
            ' CDec keeps the decimal digits as given, so "12.345" becomes exactly 12.345.
            ' Non-numeric or out-of-range input ends as 0.
            If IsNumeric(vValue) = False Then

                ThatsNullNum = 0

            Else

                ThatsNullNum = CDec(vValue)

            End If

        Catch ex As Exception

            ThatsNullNum = 0
            Err.Clear()

        End Try

    End Function

    ''' <summary>
    ''' オブジェクト型の変数から数値型への変換を行う
    ''' </summary>
    ''' <param name="vValue">オブジェクト型の変数</param>
    ''' <param name="cInitValue">初期値</param>
    ''' <returns>値を返す(取得できない場合 初期値 を返す)</returns>
    Friend Function ThatsNullNum(ByVal vValue As Object, ByVal cInitValue As Decimal) As Decimal

        ThatsNullNum = 0

        Try
            ' Nothing, DBNull and non-numeric values return cInitValue. Numeric text longer than
            ' 28 characters is cut to its first 28 characters before CDec, with any sign and
            ' decimal point counted among them, so "-" followed by 28 digits keeps the sign and 27
            ' digits. A conversion that still throws also returns cInitValue.
            If vValue Is Nothing Then

                ThatsNullNum = cInitValue

            ElseIf IsDBNull(vValue) = True Then

                ThatsNullNum = cInitValue

            ElseIf IsNumeric(vValue) = False Then

                ThatsNullNum = cInitValue

            ElseIf vValue.ToString.Length > 28 Then

                'オーバーフロー防止
                ThatsNullNum = CDec(vValue.ToString.Substring(0, 28))

            Else

                ThatsNullNum = CDec(vValue)

            End If

        Catch ex As Exception

            ThatsNullNum = cInitValue
            Err.Clear()

        End Try

    End Function

    ''' <summary>
    ''' オブジェクト型の変数を文字列型に変換する
    ''' </summary>
    ''' <param name="vValue">オブジェクト型の変数</param>
    ''' <returns>値を返す(取得できない場合 空の文字列 を返す)</returns>
    Friend Function ThatsNull(ByVal vValue As Object) As String

        Try

            ' Nothing and DBNull both map to "", so callers can test ThatsNull(x) = "" to treat
            ' missing database fields and empty text alike. Any other value uses its own ToString,
            ' so a Decimal 1.50 gives "1.50".
            If vValue Is Nothing Then Return ""
            If IsDBNull(vValue) Then Return ""

            Return vValue.ToString()

        Catch ex As Exception

            ThatsNull = ""
            Err.Clear()

        End Try

    End Function

    ''' <summary>
    ''' オブジェクト型の変数をBoolean型に変換する
    ''' </summary>
    ''' <param name="vValue">オブジェクト型の変数</param>
    ''' <param name="bInitValue">初期値</param>
    ''' <returns>値を返す(取得できない場合 初期値を返す)</returns>
    Friend Function ThatsNullBln(ByVal vValue As Object, Optional ByVal bInitValue As Boolean = False) As Boolean

        Try

            If vValue Is Nothing Then Return bInitValue
            If IsDBNull(vValue) Then Return bInitValue

            ' A real Boolean is returned as it is. Text is compared after ToUpper in the current
            ' culture, so "True", "true" and "TRUE" all give True. Anything else goes to CType: a
            ' number converts to False for 0 and True otherwise, while text such as "yes" throws
            ' and falls back to bInitValue.
            If vValue.GetType() Is System.Type.GetType("System.Boolean") Then
                Return CType(vValue, Boolean)
            ElseIf ThatsNull(vValue).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = "TRUE" Then
                Return True
            ElseIf ThatsNull(vValue).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = "FALSE" Then
                Return False
            End If

            Return CType(vValue, Boolean)

        Catch ex As Exception

            ThatsNullBln = bInitValue
            Err.Clear()

        End Try

    End Function

    ''' <summary>
    ''' オブジェクト型の変数を倍精度浮動小数点型へ変換する
    ''' </summary>
    ''' <param name="vValue">オブジェクト型の変数</param>
    ''' <returns>値を返す(取得できない場合 0 を返す)</returns>
    Friend Function ThatsNullNumDouble(ByVal vValue As Object) As Double

        ThatsNullNumDouble = 0

        Try
            ' Same pattern as ThatsNullNum but with CDbl, so the value becomes a binary
            ' floating-point number; non-numeric input gives 0.
            If IsNumeric(vValue) = False Then

                ThatsNullNumDouble = 0

            Else

                ThatsNullNumDouble = CDbl(vValue)

            End If

        Catch ex As Exception

            ThatsNullNumDouble = 0
            Err.Clear()

        End Try

    End Function

    ''' <summary>
    ''' オブジェクト型の変数を単精度浮動小数点型へ変換する
    ''' </summary>
    ''' <param name="vValue">オブジェクト型の変数</param>
    ''' <returns>値を返す(取得できない場合 0 を返す)</returns>
    Friend Function ThatsNullNumSingle(ByVal vValue As Object) As Single

        ThatsNullNumSingle = 0

        Try
            ' CSng keeps about seven significant digits, so "123456789" comes back as 123456792;
            ' non-numeric input gives 0.
            If IsNumeric(vValue) = False Then

                ThatsNullNumSingle = 0

            Else

                ThatsNullNumSingle = CSng(vValue)

            End If

        Catch ex As Exception

            ThatsNullNumSingle = 0
            Err.Clear()

        End Try

    End Function

    ''' <summary>
    ''' オブジェクト型の変数を数値型へ変換する
    ''' </summary>
    ''' <param name="vValue">オブジェクト型の変数</param>
    ''' <returns>値を返す(取得できない場合 0 を返す)</returns>
    Friend Function ThatsNullNumShort(ByVal vValue As Object) As Short

        ThatsNullNumShort = 0

        Try
            ' CShort rounds halves to even and throws outside -32768 to 32767, so "40000" reaches
            ' the Catch and gives 0.
            If IsNumeric(vValue) = False Then

                ThatsNullNumShort = 0

            Else

                ThatsNullNumShort = CShort(vValue)

            End If

        Catch ex As Exception

            ThatsNullNumShort = 0
            Err.Clear()

        End Try

    End Function

    ''' <summary>
    ''' Boolean型をInteger型へ変換する
    ''' </summary>
    ''' <param name="bValue">Boolean型変数</param>
    ''' <returns>Boolean型がFalseの場合0,Trueの場合1を返す</returns>
    Friend Function BoolToNum(ByRef bValue As Boolean) As Integer

        On Error Resume Next

        ' True maps to 1 here, unlike CInt(True), which gives -1 in Visual Basic.
        If bValue = True Then
            BoolToNum = 1
        Else
            BoolToNum = 0
        End If

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' PC内にインストールされているフォント名を返す
    ''' </summary>
    ''' <returns>フォント名</returns>
    Friend Function GetFontList() As String()

        On Error Resume Next

        Dim vInstalledFonts As System.Drawing.Text.InstalledFontCollection
        Dim vAfms As System.Drawing.FontFamily()
        Dim vAfm As System.Drawing.FontFamily

        Dim nCnt As Integer

        Dim bExist As Boolean

        ' Each family that offers a Regular style is tried as a 12-point font on the print preview
        ' document's style. A name is kept only when the document reports the same FontName back,
        ' so families the document substitutes with another font are left out. This needs frmPrint
        ' to exist, and it leaves the document's style font set to the last family tried.
        vInstalledFonts = New System.Drawing.Text.InstalledFontCollection
        vAfms = vInstalledFonts.Families
        ' The array starts with one empty slot, and the first kept name fills slot 0. If no name
        ' is kept, the caller gets a single Nothing entry rather than an empty array.
        ReDim GetFontList(0)

        For Each vAfm In vAfms

            If ((vAfm.IsStyleAvailable(FontStyle.Regular) = True)) Then

                Dim sName As String
                sName = vAfm.Name

                frmPrint.doc.Style.Font = New Font(sName, 12)
                bExist = (frmPrint.doc.Style.FontName = sName)

                If bExist Then

                    nCnt = nCnt + 1
                    ReDim Preserve GetFontList(nCnt - 1)
                    GetFontList.SetValue(sName, nCnt - 1)

                Else

                End If

            End If

        Next

        '並べ替え
        '----------------
        SortArray(GetFontList)
        '----------------

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' 配列並び替え(フォント用)
    ''' </summary>
    ''' <param name="a">配列(0番目からデータ)</param>
    Friend Sub SortArray(ByRef a() As String)

        On Error Resume Next

        Dim t, i, j, s, n As Integer
        Dim x As String

        ' Selection sort over indexes 0 to UBound: each pass finds the smallest remaining string
        ' and swaps it into position i, so {"c","a","b"} becomes {"a","c","b"} and then
        ' {"a","b","c"}. A one-element array is left as it is because the outer loop does not run.
        ' The > comparison follows the project's Option Compare setting.
        t = UBound(a)

        For i = 0 To t - 1
            s = i

            For j = i + 1 To t
                If a(s) > a(j) Then
                    s = j
                End If
            Next
            x = a(i)
            a(i) = a(s)
            a(s) = x
        Next

        If (Err.Number) Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' 別のアプリから呼ばれた場合のインスタンス調整処理
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub MakeFormInstance()

        'メニューバー
        If frmBar Is Nothing Then
            ' Each global form is created only if its variable is Nothing, so a second call keeps
            ' the existing instances. The order is bar, property, tool, top, print preview, main,
            ' then the two dialogs, so a constructor running later already finds the earlier
            ' globals assigned.
            frmBar = New FormBar
        End If
        'プロパティ
        If frmProp Is Nothing Then
            frmProp = New FormProp
        End If
        'ツールバー
        If frmTool Is Nothing Then
            frmTool = New FormTool
        End If
        'トップフォーム
        If frmTop Is Nothing Then
            frmTop = New FormTop
        End If
        '印刷プレビュー
        If frmPrint Is Nothing Then
            frmPrint = New FormPrint
        End If
        'メイン
        If frmMain Is Nothing Then
            frmMain = New FormMain
        End If

        'オプションフォーム
        If dlgOption Is Nothing Then
            dlgOption = New DialogOption
        End If
        'スタイル設定フォーム
        If dlgStyle Is Nothing Then
            dlgStyle = New DialogStyle
        End If


    End Sub

    ''' <summary>
    ''' 開いているフォームを全て閉じる
    ''' </summary>
    ''' <param name="frmParent"></param>
    ''' <remarks></remarks>
    Friend Sub CloseAllForm(ByVal frmParent As System.Windows.Forms.Form)

        On Error Resume Next

        'メニューバー
        '----------------
        Dim lnCnt As Integer

        ' Choose returns its lnCnt-th argument and Nothing for the eighth or any index past the
        ' list, so at most seven forms are visited. The loop also ends at the first form variable
        ' that is Nothing, leaving the forms after it in the list open. frmMain is not in the
        ' list, and the form passed as frmParent is skipped and stays open.
        For lnCnt = 1 To 20
            Dim vForm As Form = TryCast(Choose(lnCnt, frmBar, frmPrint, frmProp, frmTool, frmTop, dlgOption, dlgStyle, Nothing), Form)
            If vForm Is Nothing Then Exit For

            If vForm Is frmParent Then
            Else
                ' The global variables keep their references after Dispose. MakeFormInstance only
                ' creates forms for variables that are Nothing.
                vForm.Close()
                vForm.Dispose()
            End If
        Next
        '----------------

        If (Err.Number) Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' データベースをオープン/クローズする
    ''' </summary>
    ''' <param name="bOpen">オープン時True,クローズ時False</param>
    ''' <returns>オープン時オープン成功時True,失敗時False。[クローズ時 常にTrue]</returns>
    ''' <remarks></remarks>
    Friend Function HandleDatabase(ByVal bOpen As Boolean) As Boolean

        On Error Resume Next

        '変数初期化
        '----------------
        HandleDatabase = True

        ' HandleDatabase starts at True. On open it becomes False for a missing required file, for
        ' a failed version check, or for any error raised under On Error Resume Next. On close it
        ' becomes False only if a close or compaction step raises.
        If bOpen Then
            'データベースオープン(開始処理)
            '----------------
            gsCoverFilePath = gsDataPath & "LpCover.mdb"
            gsLpWorkFilePath = gsAppPath & "File\LpWork.mdb"
            gsCoverUserFilePath = gsDataPath & "LpCoverUser.mdb"
            ' The cover file under gsDataPath and the settings file under gsAppPath\File are both
            ' required; either one missing stops the open with a message and False. The user cover
            ' file is optional: its existence is recorded in gbExistCoverUserFile, which also
            ' decides whether its connection is opened.
            If Not File.Exists(gsCoverFilePath) Then
                MsgBox("LpCover.mdb(表紙)ファイルが見つかりません。" & vbNewLine & vbNewLine & gsTitle & "のパス" & vbNewLine & gsAppPath, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, gsTitle)
                Return False
            End If
            If File.Exists(gsAppPath & "File\LpSet.mdb") = False Then
                MsgBox("File\LpSet.mdb(設定)ファイルが見つかりません。" & vbNewLine & vbNewLine & gsTitle & "のパス" & vbNewLine & gsAppPath, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, gsTitle)
                Return False
            End If
            gbExistCoverUserFile = File.Exists(gsCoverUserFilePath)
            gclsDbCover.ConnectionPath = gsCoverFilePath
            gclsDbCover.ConnectionOpen("")
            gclsDbSet.ConnectionPath = gsAppPath & "File\LpSet.mdb"
            gclsDbSet.ConnectionOpen("")
            If gbExistCoverUserFile = True Then
                gclsDbCoverUser.ConnectionPath = gsCoverUserFilePath
                gclsDbCoverUser.ConnectionOpen("")
            End If
            '----------------

            'バージョン確認
            '----------------
            Dim sTables() As String
            ' Table names are compared with VERSION case-insensitively. If the loop runs to the
            ' end, or the database has no tables, lnCnt ends at sTables.Length and the open is
            ' reported as failed with the older-database message. The connections opened above are
            ' left open in that case.
            sTables = gclsDbCover.GetDbTableNames

            Dim lnCnt As Integer
            For lnCnt = 0 To sTables.Length - 1
                If (UCase(sTables(lnCnt)) = "VERSION") Then
                    Exit For
                End If
            Next
            If lnCnt > sTables.Length - 1 Then
                HandleDatabase = False
                If bOpen = True Then
                    MsgBox("表紙データベースが" & gsOyaTitle & "2005以前のものは開けません。" & vbNewLine & "表紙データベースを確認してください。", MsgBoxStyle.Critical, "確認メッセージ")
                End If
            End If
            '----------------

        Else

            'データベースクローズ(終了処理)
            '----------------
            If Not (gclsDbSet Is Nothing) Then
                ' All three connections are closed and disposed before compaction, so the .mdb
                ' files are no longer held by this process when CompactDB works on them; each
                ' object is checked for Nothing first.
                gclsDbSet.ConnectionClose("")
                gclsDbSet.ConnectionDispose()
            End If
            If Not (gclsDbCover Is Nothing) Then
                gclsDbCover.ConnectionClose("")
                gclsDbCover.ConnectionDispose()
            End If
            If Not (gclsDbCoverUser Is Nothing) Then
                gclsDbCoverUser.ConnectionClose("")
                gclsDbCoverUser.ConnectionDispose()
            End If

            ' Any existing LpCover.tmp is deleted first, because CompactDB is given that name as
            ' its temporary file in the same folder.
            Dim sTmpCover As String = gsDataPath & "LpCover.tmp"

            If File.Exists(sTmpCover) Then
                File.Delete(sTmpCover)
            End If

            Dim vLpHnd As New LpHandleDao.ClassHandleDao

            ' CompactDB receives the folder, the database file name, a temporary name and a backup
            ' path. A fresh ClassHandleDao is created for each of the two files, and the user
            ' cover file is handled the same way with its own temporary and backup names.
            vLpHnd.CompactDB(gsDataPath, "LpCover.mdb", "LpCover.tmp", gsDataPath & "LpCoverBackup.mdb")
            vLpHnd = Nothing

            vLpHnd = New LpHandleDao.ClassHandleDao

            vLpHnd.CompactDB(gsDataPath, "LpCoverUser.mdb", "LpCoverUser.tmp", gsDataPath & "LpCoverUserBackup.mdb")
            vLpHnd = Nothing

            '----------------

        End If

        ' Errors from any earlier step are handled here. On close the result is simply False. On
        ' open, error numbers 3356, 3044 and 3045 get a message asking to close related
        ' applications and then jump past the generic message; every other number is shown with
        ' the generic startup-failure message.
        If (Err.Number) Then
            HandleDatabase = False
            If bOpen = True Then
                Select Case Err.Number
                    Case 3356, 3044, 3045
                        MsgBox("関連アプリケーションを終了してください", MsgBoxStyle.Critical, "確認メッセージ")
                        GoTo ErrLine
                    Case Else
                End Select

                MsgBox("エラー番号" & Err.Number & vbNewLine & vbNewLine & "起動時にエラーが発生しました。" & vbNewLine & "データベースが開けません。", MsgBoxStyle.Critical, "確認メッセージ")

            End If
ErrLine:
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' 内部設定文字列取得
    ''' </summary>
    ''' <param name="chStr">設定されている文字列</param>
    ''' <param name="chNum">選択された番号</param>
    ''' <returns>選択された項目</returns>
    ''' <remarks></remarks>
    Friend Function ChooseItem(ByVal chStr As String, ByVal chNum As Integer) As String

        'カンマ区切りの文字列から有効な項目を取り出す

        On Error Resume Next

        Dim Buf(40) As String       ' バッファ
        Dim chI, chP As Integer     ' カウンタ
        Dim chAnk As String     ' 文字

        ' Text without a comma is a single item. Number 1 returns it whole, any other number
        ' returns "", and the range check below is never reached.
        If InStr(chStr, ",") = 0 Then
            If chNum = 1 Then
                ChooseItem = chStr
            Else
                ChooseItem = ""
            End If
            Exit Function
        End If

        ' Buf has slots 0 to 40. Because the scan stops at the chNum-th comma, writes stay at or
        ' below slot chNum - 1, so numbers 1 to 40 cannot overrun it.
        If chNum < 1 Or chNum > 40 Then
            ChooseItem = ""
            Exit Function
        End If

        '取得するブロック番号の調整
        chP = 0
        ' カンマ区切りの文字列から有効な項目を取り出す
        For chI = 1 To Len(chStr)
            ' Characters are appended to the current field's buffer, and each comma moves to the
            ' next field; the loop stops once the requested field is complete. For "A,BC,D" with
            ' chNum = 2 it collects "A", then "BC", stops at the second comma and returns "BC".
            ' chNum = 3 runs to the end and returns "D", and chNum = 5 returns an unfilled slot,
            ' which is Nothing.
            chAnk = Mid(chStr, chI, 1)
            If chAnk = "," Then
                chP = chP + 1
                If chP = chNum Then
                    Exit For
                End If
            Else
                Buf(chP) = Buf(chP) & chAnk
            End If
        Next chI

        ChooseItem = Buf(chNum - 1)

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' マウス現在座標を取得する
    ''' </summary>
    ''' <param name="x">マウス現在座標 X位置</param>
    ''' <param name="y">マウス現在座標 Y位置</param>
    ''' <returns>成功時True,失敗時False</returns>
    ''' <remarks>単位は 変換しない</remarks>
    Friend Function GetMousePos(ByRef x As Integer, ByRef y As Integer) As Boolean

        On Error Resume Next

        Dim ptNow As Point

        ' Cursor.Position is in screen pixels. x and y are written on every call, and the result
        ' is False only if reading the position raised an error.
        ptNow = System.Windows.Forms.Cursor.Position
        x = ptNow.X
        y = ptNow.Y

        GetMousePos = (Err.Number = 0)

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' 数値の3桁カンマ区切り
    ''' </summary>
    ''' <param name="sData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function TenChaun(ByVal sData As String) As String

        On Error Resume Next

        Dim nCnt As Integer
        Dim bMinus As Integer

        'データの変換
        '----------------
        If sData <> "" Then
            bMinus = 0
            ' A leading minus is remembered because formatting the integer part can lose it:
            ' "-0.5" has integer part "-0", which formats as "0", and the sign is put back below
            ' to give "-0.5".
            If Left(sData, 1) = "-" Then
                bMinus = 1
            End If
            ' nCnt is the 1-based position of the first point, and a leading point gets a "0" so
            ' ".5" becomes "0.5". Otherwise the integer part is formatted with thousands
            ' separators, and Mid appends the point with at most four following characters. So
            ' "1234.5678" gives "1,234.5678" and "1.234567" gives "1.2345".
            nCnt = InStr(1, sData, ".")
            If nCnt > 0 Then
                If nCnt = 1 Then
                    sData = "0" + sData
                    nCnt = 2
                End If
                If nCnt <> Len(sData) Then
                    TenChaun = FormatNumericComma(Left(sData, nCnt - 1)) + Mid(sData, nCnt, 5)
                Else
                    ' When the point is the last character, as in "12.", the whole string is
                    ' formatted, which drops the point and gives "12". Text with no point is
                    ' formatted whole, so "1234567" gives "1,234,567", and non-numeric text comes
                    ' back unchanged from FormatNumericComma.
                    TenChaun = FormatNumericComma(sData)
                End If
            Else
                TenChaun = FormatNumericComma(sData)
            End If

            If bMinus = 1 Then
                ' The sign is added only when the formatted text lacks it, so "-1234", which
                ' already formats to "-1,234", is not doubled.
                If Left(TenChaun, 1) <> "-" Then
                    TenChaun = "-" + TenChaun
                End If
            End If
        Else
            TenChaun = sData
        End If
        '----------------

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' 数値チェック用(KeyPress用)
    ''' </summary>
    ''' <param name="KeyAscii"></param>
    ''' <param name="objTarget"></param>
    ''' <param name="Unit">未指定 もしくは 入力文字数を0以上に制限(小数点第1位まで)
    ''' [-1]  整数のみ 
    ''' [-4]  入力文字数最大4バイト</param>
    ''' <param name="Minus">[Optional]マイナスを許容する場合True</param>
    ''' <param name="nSeisuKeta">[Optional]入力文字列の整数部が指定した桁数の場合のみ入力を許可する場合その桁数</param>
    ''' <returns>Keyasciiコード</returns>
    ''' <remarks></remarks>
    Friend Function TenKeyOnly(ByVal KeyAscii As Integer, ByVal objTarget As Object, Optional ByRef Unit As Integer = 4, Optional ByVal Minus As Boolean = False, Optional ByVal nSeisuKeta As Integer = 0) As Integer

        On Error Resume Next

        Dim lnPos As Integer
        Dim retKeyAscii As Integer
        Dim strString As String
        Dim bErr As Boolean
        Dim txtTarget As TextBox = Nothing
        Dim cboTarget As ComboBox = Nothing

        Dim TargetKind As Integer

        ' Only a TextBox or ComboBox is handled. Any other target, including Nothing, jumps to the
        ' end with 0, so the key is rejected.
        If TypeOf objTarget Is TextBox Then
            txtTarget = TryCast(objTarget, TextBox)
            bErr = txtTarget Is Nothing
            TargetKind = 0
        ElseIf TypeOf objTarget Is ComboBox Then
            cboTarget = TryCast(objTarget, ComboBox)
            bErr = cboTarget Is Nothing
            TargetKind = 1
        Else
            bErr = True
        End If

        If bErr Then GoTo ErrLine

        If TargetKind = 0 Then
            ' strString is the text as it would be once the typed character replaces the
            ' selection, minus that character. With "12345" and "23" selected (start 1, length 2)
            ' it is "145", and every later check measures this text.
            strString = Left(txtTarget.Text, txtTarget.SelectionStart) & Mid(txtTarget.Text, txtTarget.SelectionStart + txtTarget.SelectionLength + 1, Len(txtTarget.Text))
        Else
            strString = Left(cboTarget.Text, cboTarget.SelectionStart) & Mid(cboTarget.Text, cboTarget.SelectionStart + cboTarget.SelectionLength + 1, Len(cboTarget.Text))
        End If

        Select Case KeyAscii
            ' Codes 0 to 10 pass through unchanged; this range includes backspace (8), so deleting
            ' is never blocked here.
            Case 0 To 10
                retKeyAscii = KeyAscii
            ' Keys.Delete has the value 46, the character code of ".", so this case handles the
            ' decimal point. It is accepted only when the remaining text has no point yet and Unit
            ' is above 0, which makes Unit = -1 integer-only.
            Case Keys.Delete
                lnPos = InStr(1, strString, ".")
                If lnPos = 0 Then
                    If Unit > 0 Then
                        retKeyAscii = KeyAscii
                    Else
                        retKeyAscii = 0
                    End If
                Else
                    retKeyAscii = 0
                End If
            ' Keys.D0 to Keys.D9 are 48 to 57, the codes of "0" to "9". lnPos ends one past the
            ' integer part (the point position, or length plus 1); a leading "-" is taken off only
            ' for the count of integer digits.
            Case Keys.D0 To Keys.D9
                lnPos = InStr(1, strString, ".")
                If lnPos <= 0 Then
                    lnPos = Len(strString) + 1
                End If
                If TargetKind = 0 Then
                    ' Before the point, the only limit is nSeisuKeta, compared with the integer
                    ' digit count after the key. With nSeisuKeta = 3, "12" gives lnPos = 3 and the
                    ' digit is accepted, while "123" gives lnPos = 4 and it is rejected. "-12"
                    ' subtracts 1 for the sign and is also accepted.
                    If txtTarget.SelectionStart < lnPos Then
                        If nSeisuKeta = 0 Then
                            retKeyAscii = KeyAscii
                        Else
                            If nSeisuKeta >= lnPos - If(Left(strString, 1) = "-", 1, 0) Then
                                retKeyAscii = KeyAscii
                            Else
                                retKeyAscii = 0
                            End If
                        End If
                    Else
                        ' Len(strString) - lnPos is the number of digits already after the point,
                        ' and a digit is accepted while that count is below Unit. With Unit = 2,
                        ' "1.2" (3 - 2 = 1) accepts and "1.23" (4 - 2 = 2) rejects; the default
                        ' Unit of 4 allows four decimals.
                        If Len(strString) - lnPos < Unit Then
                            retKeyAscii = KeyAscii
                        Else
                            retKeyAscii = 0
                        End If
                    End If
                Else
                    ' The ComboBox branch applies the same integer and decimal rules using the
                    ' combo box's own selection.
                    If cboTarget.SelectionStart < lnPos Then
                        If nSeisuKeta = 0 Then
                            retKeyAscii = KeyAscii
                        Else
                            If nSeisuKeta >= lnPos - If(Left(strString, 1) = "-", 1, 0) Then
                                retKeyAscii = KeyAscii
                            Else
                                retKeyAscii = 0
                            End If
                        End If
                    Else
                        If Len(strString) - lnPos < Unit Then
                            retKeyAscii = KeyAscii
                        Else
                            retKeyAscii = 0
                        End If
                    End If
                End If
            Case 45
                If Minus = True Then
                    'マイナス記号の付け外し
                    If TargetKind = 0 Then
                        ' The minus key toggles a leading sign on the control directly and moves
                        ' the caret one place with it, so the caret stays after the same digit;
                        ' SelectionStart is set only when the new position is above 0. Removing
                        ' the sign writes strString back, so any selected text goes too, while
                        ' adding the sign prefixes the full current text.
                        lnPos = txtTarget.SelectionStart
                        If Left(strString, 1) = "-" Then
                            txtTarget.Text = Right(strString, Len(strString) - 1)
                            lnPos = lnPos - 1
                        Else
                            txtTarget.Text = "-" + txtTarget.Text
                            lnPos = lnPos + 1
                        End If
                        If lnPos > 0 Then
                            txtTarget.SelectionStart = lnPos
                        End If
                    Else
                        lnPos = cboTarget.SelectionStart
                        If Left(strString, 1) = "-" Then
                            cboTarget.Text = Right(strString, Len(strString) - 1)
                            lnPos = lnPos - 1
                        Else
                            cboTarget.Text = "-" + cboTarget.Text
                            lnPos = lnPos + 1
                        End If
                        If lnPos > 0 Then
                            cboTarget.SelectionStart = lnPos
                        End If
                    End If
                End If
                'マイナスキーの入力自体は弾く
                retKeyAscii = 0
            Case Else
                retKeyAscii = 0
        End Select

        ' Among accepted keys only digits have codes above 46, so this caps digit entry once more
        ' than 21 characters remain. With 21 characters one more digit is allowed, making 22; with
        ' 22 it is refused. The point and control keys are not limited by this.
        If retKeyAscii > Keys.Delete And Len(strString) > 21 Then
            retKeyAscii = 0
        End If

ErrLine:
        ' A runtime error while reading or changing the control also rejects the key.
        If (Err.Number) Then
            retKeyAscii = 0
            Err.Clear()
        End If

        TenKeyOnly = retKeyAscii

    End Function

    ''' <summary>
    ''' 表紙項目の種類を分類する
    ''' </summary>
    ''' <param name="vKind">項目の種類</param>
    ''' <returns>項目の分類</returns>
    ''' <remarks></remarks>
    Friend Function ClassifyKind(ByVal vKind As Object) As genumCoverItemKind

        On Error Resume Next

        ' Empty, Nothing and DBNull give eNone. Numeric kinds go through ThatsNullInt, which
        ' rounds with CInt, so "98.6" counts as 99 and is classed as eText. Negative codes and
        ' codes above 899 fall to eNone.
        If ThatsNull(vKind) = "" Then
            'Nothing
            ClassifyKind = genumCoverItemKind.eNone
        Else
            If IsNumeric(vKind) Then
                Select Case ThatsNullInt(vKind)
                    Case 0
                        '罫線
                        ClassifyKind = genumCoverItemKind.eLine
                    Case 1 To 96, 100 To 899
                        'データベースコピーのテキストボックス
                        ClassifyKind = genumCoverItemKind.eTextDB
                    Case 97
                        'テキストボックス(グリッドのセル)
                        ClassifyKind = genumCoverItemKind.eGridT
                    Case 98
                        'Pict
                        ClassifyKind = genumCoverItemKind.ePicture
                    Case 99
                        'テキストボックス(表紙の上に書くテキストボックス)
                        ClassifyKind = genumCoverItemKind.eText
                    Case Else
                        '>899
                        ClassifyKind = genumCoverItemKind.eNone
                End Select
            Else
                ' Non-numeric kinds must equal one of the enum member names as text; any other
                ' text, such as "Line", gives eNone.
                Select Case ThatsNull(vKind)
                    Case "eLine"
                        ClassifyKind = genumCoverItemKind.eLine
                    Case "eTextDB"
                        ClassifyKind = genumCoverItemKind.eTextDB
                    Case "eGridT"
                        ClassifyKind = genumCoverItemKind.eGridT
                    Case "ePicture"
                        ClassifyKind = genumCoverItemKind.ePicture
                    Case "eText"
                        ClassifyKind = genumCoverItemKind.eText
                    Case Else
                        ClassifyKind = genumCoverItemKind.eNone
                End Select
            End If
        End If

        If (Err.Number) Then
            ClassifyKind = genumCoverItemKind.eNone
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Gridオブジェクト表示列の合計幅を返す
    ''' </summary>
    ''' <param name="gridTarget">Grid</param>
    ''' <returns>列が隠れてしまう合計幅</returns>
    ''' <remarks></remarks>
    Friend Function GetTotalColWidth(ByVal gridTarget As C1.Win.C1FlexGrid.C1FlexGrid) As Integer

        On Error Resume Next

        Dim lnCnt As Integer
        Dim vC1FlGrid As C1FlexGrid

        Dim ClientWidth As Integer ' 隠れない基準幅のサイズ

        ClientWidth = 0

        vC1FlGrid = gridTarget

        ' Sums the displayed widths of visible columns, then adds the outer width minus the client
        ' width, which covers the borders and any scroll bar. The result is the outer width the
        ' grid needs so that no visible column is cut off: columns 50 and 80 in a grid 200 wide
        ' with a client width of 183 give 130 + 17 = 147.
        For lnCnt = 0 To vC1FlGrid.Cols.Count - 1

            If (vC1FlGrid.Cols(lnCnt).Visible = True) Then

                ClientWidth = ClientWidth + vC1FlGrid.Cols(lnCnt).WidthDisplay

            End If

        Next lnCnt

        GetTotalColWidth = ClientWidth + vC1FlGrid.Width - vC1FlGrid.ClientSize.Width

        vC1FlGrid = Nothing

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Gridオブジェクト表示行の合計幅を返す
    ''' </summary>
    ''' <param name="gridTarget">Grid</param>
    ''' <returns>行が隠れてしまう合計幅</returns>
    ''' <remarks></remarks>
    Friend Function GetTotalRowHeight(ByVal gridTarget As C1.Win.C1FlexGrid.C1FlexGrid) As Integer

        On Error Resume Next

        Dim lnCnt As Integer
        Dim vC1FlGrid As C1FlexGrid

        Dim ClientHeight As Integer ' 隠れない基準高さのサイズ

        ClientHeight = 0

        vC1FlGrid = gridTarget

        ' Same calculation for rows: visible row heights plus the outer height minus the client
        ' height.
        For lnCnt = 0 To vC1FlGrid.Rows.Count - 1

            If (vC1FlGrid.Rows(lnCnt).Visible = True) Then

                ClientHeight = ClientHeight + vC1FlGrid.Rows(lnCnt).HeightDisplay

            End If

        Next lnCnt

        GetTotalRowHeight = ClientHeight + vC1FlGrid.Height - vC1FlGrid.ClientSize.Height

        vC1FlGrid = Nothing

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' バーに情報を表示する
    ''' </summary>
    ''' <param name="sWord"></param>
    Friend Sub ShowInfo(ByVal sWord As String)

        On Error Resume Next

        Dim bChange As Boolean


        With frmMain.lblInfo

            ' Non-empty text is shown, and the label is repainted at once only when the text
            ' changed, so repeating the same message does not force a repaint. Empty text hides
            ' and clears the label. frmMain must exist.
            If Len(sWord) > 0 Then
                If .Text <> sWord Then
                    bChange = True
                End If
                .Text = sWord
                .Visible = True
                If bChange Then .Refresh()
            Else
                .Visible = False
                .Text = ""
            End If

        End With

        If (Err.Number) Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' 指定された位置で、引数を切り捨てする
    ''' </summary>
    ''' <param name="cur">切り捨てる数値</param>
    ''' <param name="pos">切り捨て位置,0なら小数点第0位で切り捨て、2なら小数点第2位まで取得
    '''              +5なら小数点第5位まで取得、-5なら10段目の位で切り捨て</param>
    ''' <returns>切り捨てした結果を返す</returns>
    ''' <remarks></remarks>
    Friend Function RoundDown(ByVal cur As Decimal, ByRef pos As Integer) As Decimal

        Dim dur As Decimal

        ' Scales by 10 ^ pos, drops the fraction with Fix, and scales back. 123.456 with pos = 2
        ' gives 12345.6, then 12345, then 123.45; pos = -1 gives 12.3456, 12, then 120. Fix
        ' truncates toward zero, so -1.25 with pos = 1 gives -1.2. Because 10 ^ pos is a Double,
        ' the intermediate products are Doubles before being stored in Decimal.
        dur = cur * 10 ^ (pos)
        dur = Fix(dur)
        RoundDown = dur / 10 ^ (pos)

    End Function

    ''' <summary>
    ''' 指定されたtwipの暫定pixel変換
    ''' </summary>
    ''' <param name="wTwips">対象となるtwip</param>
    ''' <returns>対象となるpixel</returns>
    ''' <remarks></remarks>
    Friend Function GetScaleTwipsToPixels(ByVal wTwips As Decimal) As Decimal

        If mwDpi = 0 Then
            GetDPI()
        End If

        ' A twip is 1/1440 inch, so one pixel spans 1440 / mwDpi twips. At 96 DPI that is 15, and
        ' 1440 twips give 96 pixels.
        GetScaleTwipsToPixels = wTwips / (1440 / mwDpi)

    End Function

    ''' <summary>
    ''' 指定されたpixelの暫定twip変換
    ''' </summary>
    ''' <param name="wPixels">対象となるpixel</param>
    ''' <returns>対象となるtwip</returns>
    ''' <remarks></remarks>
    Friend Function GetScalePixelsToTwips(ByVal wPixels As Decimal) As Decimal

        If mwDpi = 0 Then
            GetDPI()
        End If

        ' Inverse of the twips-to-pixels conversion: at 96 DPI, 10 pixels give 150 twips.
        GetScalePixelsToTwips = wPixels * (1440 / mwDpi)

    End Function

    ''' <summary>
    ''' 指定されたmmの暫定pixel変換
    ''' </summary>
    ''' <param name="wMm">対象となるmm</param>
    ''' <returns>対象となるpixel</returns>
    ''' <remarks></remarks>
    Friend Function GetScaleMmToPixels(ByVal wMm As Decimal) As Decimal

        If mwDpi = 0 Then
            GetDPI()
        End If

        ' An inch is 25.4 mm, so pixels are mm / 25.4 times the DPI. At 96 DPI, 25.4 mm give 96
        ' pixels and 10 mm give about 37.8.
        GetScaleMmToPixels = mwDpi * wMm / 25.4

    End Function

    ''' <summary>
    ''' 指定されたpixelの暫定mm変換
    ''' </summary>
    ''' <param name="wPixels">対象となるpixel</param>
    ''' <returns>対象となるmm</returns>
    ''' <remarks></remarks>
    Friend Function GetScalePixelsToMm(ByVal wPixels As Decimal) As Decimal

        If mwDpi = 0 Then
            GetDPI()
        End If

        ' If the DPI is still 0 after GetDPI, the result is 0 rather than a division by zero.
        ' Otherwise 96 pixels at 96 DPI give 25.4 mm.
        If mwDpi > 0 Then
            GetScalePixelsToMm = (wPixels / mwDpi) * 25.4
        Else
            GetScalePixelsToMm = 0.0
        End If


    End Function

    ''' <summary>
    ''' 指定されたmmの暫定twip変換
    ''' </summary>
    ''' <param name="wMm">対象となるmm</param>
    ''' <returns>対象となるtwip</returns>
    ''' <remarks></remarks>
    Friend Function GetScaleMmToTwips(ByVal wMm As Decimal) As Decimal

        If mwDpi = 0 Then
            GetDPI()
        End If

        ' The DPI cancels out, leaving wMm * 1440 / 25.4, so 25.4 mm give 1440 twips.
        GetScaleMmToTwips = ((mwDpi * wMm / 25.4) * (1440 / mwDpi))

    End Function

    ''' <summary>
    ''' 指定されたtwipの暫定mm変換  
    ''' </summary>
    ''' <param name="wTwips">対象となるtwip</param>
    ''' <returns>対象となるmm</returns>
    ''' <remarks></remarks>
    Friend Function GetScaleTwipsToMm(ByVal wTwips As Decimal) As Decimal

        If mwDpi = 0 Then
            GetDPI()
        End If

        If mwDpi > 0 Then
            ' Twips are turned into pixels and then into millimetres, and the DPI cancels, so 1440
            ' twips give 25.4 mm; 0 is returned while the DPI is unknown.
            GetScaleTwipsToMm = ((wTwips / (1440 / mwDpi)) / mwDpi) * 25.4
        Else
            GetScaleTwipsToMm = 0.0
        End If

    End Function

    ''' <summary>
    ''' 指定されたpixelの暫定point変換
    ''' </summary>
    ''' <param name="wPixels">対象となるpixel</param>
    ''' <returns>対象となるpoint</returns>
    ''' <remarks></remarks>
    Friend Function GetScalePixelsToPoints(ByVal wPixels As Decimal) As Single

        If mwDpi = 0 Then
            GetDPI()
        End If

        If mwDpi > 0 Then
            ' A point is 1/72 inch, so 96 pixels at 96 DPI give 72 points. The value passes
            ' through CDec before being returned as Single, and 0 is returned while the DPI is
            ' unknown.
            GetScalePixelsToPoints = CDec(wPixels * (72 / mwDpi))
        Else
            GetScalePixelsToPoints = 0.0
        End If

    End Function

    ''' <summary>
    ''' 指定されたpontの暫定pixel変換
    ''' </summary>
    ''' <param name="wPoints">対象となるpoint</param>
    ''' <returns>対象となるpixel</returns>
    ''' <remarks></remarks>
    Friend Function GetScalePointsToPixels(ByVal wPoints As Single) As Decimal

        If mwDpi = 0 Then
            GetDPI()
        End If

        ' Inverse of the pixels-to-points conversion: at 96 DPI, 72 points give 96 pixels and 12
        ' points give 16.
        GetScalePointsToPixels = wPoints * (mwDpi / 72)

    End Function

    ''' <summary>
    ''' 現在のpixel密度を取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetDPI()
        Dim sglDpi As Single      'ウィンドウのPixel密度(Pixcel/Inch)   

        Dim objMemImage As Bitmap
        Dim objMemGrph As Graphics

        'pixel密度を取得
        '------------------------
        If mwDpi = 0 Then
            ' Runs only while mwDpi is 0. It reads DpiX from a Graphics over a 1 by 1 in-memory
            ' bitmap and disposes both, so later conversions reuse the cached field.
            objMemImage = New Bitmap(1, 1)
            objMemGrph = Graphics.FromImage(objMemImage)

            'pixel密度をSingle型で格納
            mwDpi = CSng(CDec(objMemGrph.DpiX))

            objMemGrph.Dispose()
            objMemImage.Dispose()
        End If
        '------------------------
    End Sub

    ''' <summary>
    ''' 指定したファイルを関連付けされている形で開く
    ''' </summary>
    ''' <param name="sFileName">開くファイルパスを指定</param>
    ''' <returns>正常に開けた場合Trueを返す</returns>
    Friend Function ExecuteLink(ByVal sFileName As String, Optional ByVal bWaitForExit As Boolean = False, Optional ByVal eWindowStyle As ProcessWindowStyle = ProcessWindowStyle.Normal) As Boolean

        Dim oProcess As New Process

        ExecuteLink = True

        Try
            ' The Open verb and the chosen window style are set before Start. With bWaitForExit
            ' the call blocks until the started process ends. Any exception from starting or
            ' waiting gives False, and the Process object is disposed in every case, which
            ' releases this handle without ending the started program.
            oProcess.StartInfo.FileName = sFileName
            oProcess.StartInfo.Verb = "Open"
            oProcess.StartInfo.WindowStyle = eWindowStyle
            oProcess.Start()

            If bWaitForExit = True Then
                oProcess.WaitForExit()
            End If

        Catch
            ExecuteLink = False

        Finally
            oProcess.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' 長いPvを返す
    ''' </summary>
    ''' <returns>長いPv</returns>
    ''' <remarks></remarks>
    Friend Function GetLongP() As String

        On Error Resume Next

        Dim sTmp As String = "abcdefgh"
        Dim sLetter As String

        ' The result is assembled from literal pieces around the GetPNumString value; the initial
        ' text of sTmp only goes into GetPNumString, which does not read it.
        sTmp = GetPNumString(sTmp)
        sLetter = "B"
        Dim sl As String = "o"
        sl = sl + "n"
        sTmp = "L" & sTmp & sLetter & sl & sLetter & sl

        GetLongP = sTmp

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' 短いPvを返す
    ''' </summary>
    ''' <returns>短いPv</returns>
    ''' <remarks></remarks>
    Friend Function GetShortP() As String

        On Error Resume Next

        Dim sTmp As String = "abcde"
        Dim sLetter As String

        ' Built from the same pieces as GetLongP but without the repeated tail.
        sTmp = GetPNumString(sTmp)
        sLetter = "B"
        Dim sl As String = "o"
        sl = sl + "n"
        sTmp = "L" & sTmp & sLetter & sl


        GetShortP = sTmp

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    Private Function GetPNumString(ByVal s As String) As String
        ' The parameter s is not read; the result is always the one-character string of the char
        ' literal.
        Return ThatsNull("p"c)
    End Function

    ''' <summary>
    ''' XMLファイルに値を書き込む
    ''' </summary>
    ''' <param name="sFileFullName">書き込みするXMLファイルのファイル名付きパス</param>
    ''' <param name="sSection">書き込み先のセクション名</param>
    ''' <param name="sKey">書き込み先のキー名</param>
    ''' <param name="sValue">書き込む値</param>
    ''' <remarks></remarks>
    Friend Sub PutXmlSetting(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)

        On Error Resume Next

        Dim xmlDoc As New XmlDocument
        Dim objXmlNodes As XmlNodeList

        ' Only an existing file is updated. If the file is missing, nothing is created or written.
        If File.Exists(sFileFullName) = False Then
            Exit Sub
        End If

        xmlDoc.Load(sFileFullName)

        'ノードの検索
        objXmlNodes = xmlDoc.SelectNodes("Root/" & sSection & "/" & sKey)
        'ノードがなかったら途中から作る
        If objXmlNodes.Count > 0 Then
            ' The path is "Root/section/key" with the names inserted as given, so they must be
            ' valid XML element names. When several nodes match, only the first receives the
            ' value.
            For Each objNode As XmlNode In objXmlNodes
                objNode.InnerText = sValue
                Exit For
            Next
        Else
            ' With no match, the section is found or appended under Root, and then a new key
            ' element holding the value is appended under it. An existing section keeps its other
            ' keys.
            Dim objXmlNodesParent As XmlNode = xmlDoc.SelectSingleNode("Root/" & sSection)
            If objXmlNodesParent Is Nothing Then
                'セクションが存在しないなら追加
                Dim objXmlNodesRoot As XmlNode = xmlDoc.SelectSingleNode("Root")
                Dim xmlElm As XmlElement = xmlDoc.CreateElement(sSection)
                objXmlNodesRoot.AppendChild(xmlElm)
                objXmlNodesParent = xmlDoc.SelectSingleNode("Root/" & sSection)
                xmlElm = Nothing
                objXmlNodesRoot = Nothing
            End If

            Dim objXmlNodesChild As XmlElement
            'キーが存在しないなら追加
            objXmlNodesChild = xmlDoc.CreateElement(sKey)
            '値を設定
            objXmlNodesChild.InnerText = sValue
            objXmlNodesParent.AppendChild(objXmlNodesChild)
            objXmlNodesChild = Nothing
            objXmlNodesParent = Nothing
        End If
        objXmlNodes = Nothing

        'xmlを更新(上書き保存)
        xmlDoc.Save(sFileFullName)

        xmlDoc = Nothing

        If (Err.Number) Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' XMLから文字列として値を取得する
    ''' </summary>
    ''' <param name="sFileFullName">読み込みするXMLファイルのファイル名付きパス</param>
    ''' <param name="sSection">読み込み先のセクション名</param>
    ''' <param name="sKey">読み込み先のキー名</param>
    ''' <returns>読み込んだ値</returns>
    ''' <remarks>値がなかった場合、空文字のreturnを返す</remarks>
    Friend Function GetXmlSettingStr(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) As String

        On Error Resume Next

        Dim xmlDoc As New XmlDocument
        Dim objXmlNodes As XmlNodeList

        GetXmlSettingStr = ""

        If File.Exists(sFileFullName) = False Then
            Exit Function
        End If

        xmlDoc.Load(sFileFullName)
        'ノードの検索
        objXmlNodes = xmlDoc.SelectNodes("Root/" & sSection & "/" & sKey)
        ' Only the first node matching Root/section/key is read. A missing file, a missing node or
        ' a failed load leaves the result as "".
        For Each objNode As XmlNode In objXmlNodes
            GetXmlSettingStr = objNode.InnerText
            Exit For
        Next
        objXmlNodes = Nothing

        xmlDoc = Nothing

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' XMLから数値型として値を取得する
    ''' </summary>
    ''' <param name="sFileFullName">読み込みするXMLファイルのファイル名付きパス</param>
    ''' <param name="sSection">読み込み先のセクション名</param>
    ''' <param name="sKey">読み込み先のキー名</param>
    ''' <returns>読み込んだ値</returns>
    ''' <remarks>値がなかった場合、0のreturnを返す</remarks>
    Friend Function GetXmlSettingInteger(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) As Integer

        ' The Decimal from GetXmlSettingNum is rounded by CInt with halves going to even, so "2.5"
        ' gives 2 and "3.5" gives 4. Values outside the Integer range give 0.
        Return ThatsNullInt(GetXmlSettingNum(sFileFullName, sSection, sKey))

    End Function

    ''' <summary>
    ''' XMLから数値型として値を取得する
    ''' </summary>
    ''' <param name="sFileFullName">読み込みするXMLファイルのファイル名付きパス</param>
    ''' <param name="sSection">読み込み先のセクション名</param>
    ''' <param name="sKey">読み込み先のキー名</param>
    ''' <returns>読み込んだ値</returns>
    ''' <remarks>値がなかった場合、0のreturnを返す</remarks>
    Friend Function GetXmlSettingNum(ByVal sFileFullName As String, ByVal sSection As String, ByVal sKey As String) As Decimal

        On Error Resume Next

        Dim xmlDoc As New XmlDocument
        Dim objXmlNodes As XmlNodeList

        GetXmlSettingNum = 0

        If File.Exists(sFileFullName) = False Then
            Exit Function
        End If

        xmlDoc.Load(sFileFullName)
        'ノードの検索
        objXmlNodes = xmlDoc.SelectNodes("Root/" & sSection & "/" & sKey)
        For Each objNode As XmlNode In objXmlNodes
            ' Text that is not numeric reads as 0, the same as a missing key or file.
            GetXmlSettingNum = ThatsNullNum(objNode.InnerText)
            Exit For
        Next
        objXmlNodes = Nothing

        xmlDoc = Nothing

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' ローカル設定ファイルから文字列として値を取得する
    ''' </summary>
    ''' <param name="sSection">読み込み先のセクション名</param>
    ''' <param name="sKey">読み込み先のキー名</param>
    ''' <param name="bShowErrMessage">ファイルが見つからない場合にメッセージを表示するならTrue</param>
    ''' <returns>読み込んだ値</returns>
    ''' <remarks>値がなかった場合、空文字のreturnを返す</remarks>
    Friend Function GetLocalSettingStr(ByVal sSection As String, ByVal sKey As String, ByVal bShowErrMessage As Boolean) As Object

        On Error Resume Next

        ' When LandSetting.xml is missing the path comes back empty and "" is returned without
        ' reading any XML. bShowErrMessage decides whether the missing-file message appears.
        Dim sFilePath As String = GetLocalSettingFilePath(bShowErrMessage)
        If sFilePath <> "" Then
            GetLocalSettingStr = GetXmlSettingStr(sFilePath, sSection, sKey)
        Else
            GetLocalSettingStr = ""
        End If

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' ローカル設定ファイルのファイル名付きパスを返す
    ''' </summary>
    ''' <returns>ファイル名付きパス</returns>
    ''' <remarks></remarks>
    Friend Function GetLocalSettingFilePath(Optional ByVal bShowErrMessage As Boolean = True) As String

        On Error Resume Next

        ' The settings file is LandSetting.xml directly under gsAppPath. An empty return value
        ' signals that the file does not exist.
        Dim sXmlFilePath As String = gsAppPath & "LandSetting.xml"

        If Not File.Exists(sXmlFilePath) Then
            If bShowErrMessage Then
                MsgBox("設定保存用のファイルが見つかりません", MsgBoxStyle.OkOnly, "エラーメッセージ")
            End If
            sXmlFilePath = ""
        End If

        Return sXmlFilePath

        If (Err.Number) Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' パスの形式が正しい場合にTrueを返す
    ''' </summary>
    ''' <param name="sFilePath">ファイル名付パス文字列</param>
    ''' <param name="sError">エラーの場合かエラーの内容が格納される</param>
    ''' <returns>パスの形式が正しい場合にTrue</returns>
    ''' <remarks></remarks>
    Friend Function IsValidFilePath2(ByVal sFilePath As String, ByRef sError As String) As Boolean

        Try
            ' GetFullPath is called only to see whether it throws. Each exception type maps to its
            ' own message, and the first failure ends the check. sError is assigned only on
            ' failure, so on success it keeps whatever the caller passed in.
            System.IO.Path.GetFullPath(sFilePath)
        Catch ex As ArgumentException
            '・パスに、取得できるパス内で無効な文字が含まれている
            sError = "ファイル名に不正な文字が含まれています。"
            Return False
        Catch ex As System.Security.SecurityException
            '・セキュリティエラー
            sError = "ファイル名にアクセスできません。"
            Return False
        Catch ex As NotSupportedException
            '・パスの書式が正しくない(コロンが内部に置かれている場合にスローされる)
            sError = "ボリューム識別子以外に「:」があります。"
            Return False
        Catch ex As PathTooLongException
            '・パスの長さが、システム定義の最大長を超えている
            sError = "パス名が長すぎます。"
            Return False
        End Try

        Dim sErrorWord As String = ""

        ' After the format checks come three more, in order: characters that Shift-JIS cannot
        ' store, single quotes, and semicolons.
        If Not IsValidPathShiftJis(sFilePath, sErrorWord) Then
            sError = "ファイル名やファイルパスに扱えない文字が使用されています。" & vbNewLine & " ? で表示されている文字を変更してください。" & vbNewLine & vbNewLine & " " & sErrorWord
            Return False
        End If
        If ThatsNull(sFilePath).IndexOf("'") > -1 Then
            sError = "ファイル名やファイルパスにシングルコーテーションが使用されています。"
            Return False
        End If
        If ThatsNull(sFilePath).IndexOf(";") > -1 Then
            sError = "ファイル名やファイルパスにセミコロンが使用されています。"
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' パスが扱えない文字が含まれている場合にFalseを返し、文字を返す
    ''' </summary>
    ''' <param name="sPath">ファイル名付パス文字列</param>
    ''' <param name="sErrorWord">パスがShiftJISで扱えない文字が含まれる場合にその文字が返る</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsValidPathShiftJis(ByVal sPath As String, ByRef sErrorWord As String) As Boolean

        On Error Resume Next

        'Shiftjis 932
        Dim sTmpWord As String = System.Text.Encoding.GetEncoding(932).GetString(System.Text.Encoding.GetEncoding(932).GetBytes(ThatsNull(sPath)))

        If Err.Number <> 0 Then
            Err.Clear()
        End If

        ' The path is encoded to code page 932 and decoded again, and characters with no mapping
        ' come back as "?". Any "?" in the result therefore fails the check, and the whole
        ' round-tripped path is returned so the message can show where the "?" marks are. A "?"
        ' already present in the path fails the same way.
        If ThatsNull(sTmpWord).IndexOf("?") = -1 Then
            sErrorWord = ""
            Return True
        Else
            sErrorWord = sTmpWord
            Return False
        End If

    End Function


    ''' <summary>
    ''' 指定された桁数の0パディングを行う
    ''' </summary>
    ''' <param name="o">0パディング対象のデータ</param>
    ''' <param name="ZeroFormat">0パディングする桁数(文字数)</param>
    ''' <returns>0パディング後文字列</returns>
    ''' <remarks>データが数値でない場合は、そのまま文字列変換を行う</remarks>
    Friend Function FormatPaddingZero(ByVal o As Object, ByVal ZeroFormat As String) As String

        On Error Resume Next

        If o Is Nothing Then Return ""
        ' Non-numeric input becomes 0 through ThatsNullNum, so "abc" with "000" gives "000"; 7
        ' gives "007". The format rounds fractions, so 12.6 gives "013". An empty format is
        ' replaced by "0", and Nothing gives "".
        Dim n As Decimal = ThatsNullNum(o)
        If ThatsNull(ZeroFormat).Length = 0 Then ZeroFormat = "0"
        Dim result As String = n.ToString(ZeroFormat)
        CompareFormat("FormatPaddingZero", result, o, ZeroFormat)

        If Err.Number Then
            Err.Clear()
        End If

        Return result

    End Function

    ''' <summary>
    ''' 数値もしくは文字列に変換し、整数部分3桁区切りのフォーマットを行う
    ''' </summary>
    ''' <param name="o">変換対象のデータ</param>
    ''' <returns>変換後文字列</returns>
    ''' <remarks>データが数値の場合に数値もしくは文字列に変換し、数値でない場合は、そのまま文字列変換を行う</remarks>
    Friend Function FormatToString(ByVal o As Object) As String

        On Error Resume Next

        If o Is Nothing Then Return ""

        Dim result As String = ""

        If IsNumeric(o) Then
            'カンマ区切りとかの設定を全部外す
            result = ThatsNull(ThatsNullNum(o))
            If result.IndexOf(".") > -1 Then
                '小数点以下の末尾の0を取り除く
                Do While result.EndsWith("0")
                    result = result.Substring(0, result.Length - 1)
                Loop
                If result.EndsWith(".") Then
                    result = result.Substring(0, result.Length - 1)
                End If
            End If
        Else
            result = ThatsNull(o)
        End If

        CompareFormat("FormatToString", result, o, "")

        If Err.Number Then
            Err.Clear()
        End If

        Return result

    End Function

    ''' <summary>
    ''' 数値もしくは文字列に変換する
    ''' </summary>
    ''' <param name="o">変換対象のデータ</param>
    ''' <returns>変換後文字列</returns>
    ''' <remarks>データが数値の場合に数値もしくは文字列に変換し、数値でない場合は、そのまま文字列変換を行う
    '''          見出し項目として扱われるもの(変更の可能性は低い)はデフォルトのまま</remarks>
    Friend Function FormatNumericComma(ByVal o As Object) As String

        On Error Resume Next

        If o Is Nothing Then Return ""

        Dim result As String = ""

        If IsNumeric(o) Then
            ' Numbers get thousands separators and no decimals: 1234567 gives "1,234,567" and
            ' 1234.6 rounds to "1,235". Non-numeric text is returned as is, and Nothing gives "".
            result = ThatsNullNum(o).ToString("#,0")
        Else
            result = ThatsNull(o)
        End If

        CompareFormat("FormatNumericComma", result, o, "#,##0")

        If Err.Number Then
            Err.Clear()
        End If

        Return result

    End Function

    ''' <summary>
    ''' 指定された書式で数値もしくは文字列に変換する
    ''' </summary>
    ''' <param name="o">変換対象のデータ</param>
    ''' <param name="DecimalFormat">数値変換できる場合の書式指定文字列</param>
    ''' <returns>変換後文字列</returns>
    ''' <remarks>データが数値の場合に指定された書式に従って数値もしくは文字列に変換し、数値でない場合は、そのまま文字列変換を行う
    '''          見出し項目として扱われるもの(変更の可能性は低い)はデフォルトのまま</remarks>
    Friend Function FormatNumericDecimal(ByVal o As Object, ByVal DecimalFormat As String) As String

        On Error Resume Next

        If o Is Nothing Then Return ""

        Dim result As String = ""

        If IsNumeric(o) Then
            ' Works like FormatNumericComma but with the caller's format string, so "#,0.00" turns
            ' 1234.5 into "1,234.50".
            result = ThatsNullNum(o).ToString(DecimalFormat)
        Else
            result = ThatsNull(o)
        End If

        CompareFormat("FormatNumericDecimal", result, o, DecimalFormat)

        If Err.Number Then
            Err.Clear()
        End If

        Return result

    End Function

    ''' <summary>
    ''' 指定された書式で日付の変換を行う
    ''' </summary>
    ''' <param name="o">変換対象のデータ</param>
    ''' <param name="DateFormat">日付変換できる場合の書式指定文字列</param>
    ''' <returns>変換後文字列</returns>
    ''' <remarks>データが日付の場合に指定された書式に従って変換し、数値でない場合は、そのまま文字列変換を行う</remarks>
    Friend Function FormatDate(ByVal o As Object, ByVal DateFormat As String) As String

        On Error Resume Next

        If o Is Nothing Then Return ""

        Dim result As String = ""
        Dim IsOneString As Boolean

        ' .NET reads a one-character format as a standard format (for example "d" is the short
        ' date), so a placeholder character is put in front to make it a custom pattern. "d" then
        ' yields the day number without a leading zero, and the placeholder is cut off further
        ' down.
        If DateFormat.Length = 1 Then
            DateFormat = "仮" & DateFormat
            IsOneString = True
        End If

        If IsDate(o) Then
            ' CType accepts a Date or date text, and text is parsed under the current culture.
            ' Input that is not a date is returned as its plain text, so the format never applies
            ' to it.
            Dim d As Date = CType(o, Date)
            result = d.ToString(DateFormat)
        Else
            result = ThatsNull(o)
        End If

        CompareFormat("FormatDate", result, o, DateFormat)

        If IsOneString Then
            ' The placeholder is the first character of the result only when the format had one
            ' character and o was a date, so Substring(1) removes exactly that character.
            If DateFormat.StartsWith("仮") AndAlso IsDate(o) Then
                result = result.Substring(1)
            End If
        End If

        If Err.Number Then
            Err.Clear()
        End If

        Return result

    End Function

    ''' <summary>
    ''' 指定された書式で和暦形式の文字列として変換を行う
    ''' </summary>
    ''' <param name="o">変換対象のデータ</param>
    ''' <param name="DateFormat">日付変換できる場合の書式指定文字列</param>
    ''' <returns>変換後文字列</returns>
    ''' <remarks>データが日付の場合に 和暦形式の指定された書式に従って変換し、数値でない場合は、そのまま文字列変換を行う</remarks>
    Friend Function FormatDateWareki(ByVal o As Object, ByVal DateFormat As String) As String

        On Error Resume Next

        If o Is Nothing Then Return ""

        Dim result As String = ""
        Dim IsOneString As Boolean

        If DateFormat.Length = 1 Then
            DateFormat = "仮" & DateFormat
            IsOneString = True
        End If

        If IsDate(o) Then
            Dim d As Date = CType(o, Date)
            ' With the ja-JP culture and JapaneseCalendar, year patterns count years within the
            ' era and "g" prints the era name. One-character formats get the same placeholder
            ' handling as in FormatDate.
            Dim ci As New System.Globalization.CultureInfo("ja-JP", False)
            ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
            result = d.ToString(DateFormat, ci)
        Else
            result = ThatsNull(o)
        End If

        DateFormat = DateFormat.Replace("y", "e")
        CompareFormat("FormatDateWareki", result, o, DateFormat)

        If IsOneString Then
            If DateFormat.StartsWith("仮") AndAlso IsDate(o) Then
                result = result.Substring(1)
            End If
        End If

        If Err.Number Then
            Err.Clear()
        End If

        Return result

    End Function

    Private Sub CompareFormat(ByVal MethodName As String, ByVal result As String, ByVal o As Object, ByVal ZeroFormat As String)

    End Sub

    ''' <summary>
    ''' メッセージボックスを表示する
    ''' </summary>
    ''' <param name="sText">表示するメッセージ内容</param>
    ''' <param name="sCaption">表示するタイトル</param>
    ''' <param name="eButtons">表示するボタンの種類</param>
    ''' <param name="eIcon">表示するアイコンの種類</param>
    ''' <param name="eDefaultButton">デフォルトボタン</param>
    ''' <param name="eOptions">オプション</param>
    ''' <returns>押されたボタン</returns>
    ''' <remarks>メッセージボックスの親は必ずメインフォームにする</remarks>
    Friend Function ShowMessageBox(ByVal sText As String, ByVal sCaption As String, ByVal eButtons As MessageBoxButtons, ByVal eIcon As MessageBoxIcon, ByVal eDefaultButton As MessageBoxDefaultButton, ByVal eOptions As MessageBoxOptions) As System.Windows.Forms.DialogResult
        ' frmMain is passed as the owner, so the box stays in front of the main form and is modal
        ' to it. The other overloads differ only in which MessageBox.Show arguments they pass, and
        ' all of them need frmMain to exist.
        Return MessageBox.Show(frmMain, sText, sCaption, eButtons, eIcon, eDefaultButton, eOptions)
    End Function

    ''' <summary>
    ''' メッセージボックスを表示する
    ''' </summary>
    ''' <param name="sText">表示するメッセージ内容</param>
    ''' <param name="sCaption">表示するタイトル</param>
    ''' <param name="eButtons">表示するボタンの種類</param>
    ''' <param name="eIcon">表示するアイコンの種類</param>
    ''' <param name="eDefaultButton">デフォルトボタン</param>
    ''' <returns>押されたボタン</returns>
    ''' <remarks>メッセージボックスの親は必ずメインフォームにする</remarks>
    Friend Function ShowMessageBox(ByVal sText As String, ByVal sCaption As String, ByVal eButtons As MessageBoxButtons, ByVal eIcon As MessageBoxIcon, ByVal eDefaultButton As MessageBoxDefaultButton) As System.Windows.Forms.DialogResult
        Return MessageBox.Show(frmMain, sText, sCaption, eButtons, eIcon, eDefaultButton)
    End Function

    ''' <summary>
    ''' メッセージボックスを表示する
    ''' </summary>
    ''' <param name="sText">表示するメッセージ内容</param>
    ''' <param name="sCaption">表示するタイトル</param>
    ''' <param name="eButtons">表示するボタンの種類</param>
    ''' <param name="eIcon">表示するアイコンの種類</param>
    ''' <returns>押されたボタン</returns>
    ''' <remarks>メッセージボックスの親は必ずメインフォームにする</remarks>
    Friend Function ShowMessageBox(ByVal sText As String, ByVal sCaption As String, ByVal eButtons As MessageBoxButtons, ByVal eIcon As MessageBoxIcon) As System.Windows.Forms.DialogResult
        Return MessageBox.Show(frmMain, sText, sCaption, eButtons, eIcon)
    End Function

    ''' <summary>
    ''' メッセージボックスを表示する
    ''' </summary>
    ''' <param name="sText">表示するメッセージ内容</param>
    ''' <param name="sCaption">表示するタイトル</param>
    ''' <param name="eButtons">表示するボタンの種類</param>
    ''' <returns>押されたボタン</returns>
    ''' <remarks>メッセージボックスの親は必ずメインフォームにする</remarks>
    Friend Function ShowMessageBox(ByVal sText As String, ByVal sCaption As String, ByVal eButtons As MessageBoxButtons) As System.Windows.Forms.DialogResult
        Return MessageBox.Show(frmMain, sText, sCaption, eButtons)
    End Function

    ''' <summary>
    ''' メッセージボックスを表示する
    ''' </summary>
    ''' <param name="sText">表示するメッセージ内容</param>
    ''' <param name="sCaption">表示するタイトル</param>
    ''' <returns>押されたボタン</returns>
    ''' <remarks>メッセージボックスの親は必ずメインフォームにする</remarks>
    Friend Function ShowMessageBox(ByVal sText As String, ByVal sCaption As String) As System.Windows.Forms.DialogResult
        Return MessageBox.Show(frmMain, sText, sCaption)
    End Function

    ''' <summary>
    ''' Each member selects a byte limit in GetWordLength. eEnd has no case there and therefore
    ''' gives 0.
    ''' </summary>
    Friend Enum GEnumWordLengthIndex As Integer
        eName
        eNameKousyu
        eStandCri
        eStandVal
        eStandValLine
        eUnit
        eOutline
        eValUserCode
        eValKanriCode
        eValReference
        eValSearch
        eCoverCorpo
        eSetOption
        e255
        eNameW
        eTaxDivW

        eEnd
    End Enum

    ''' <summary>
    ''' 規約上の文字列の長さ(バイト数)を返す
    ''' </summary>
    ''' <param name="eIndex">長さを調べる対象のデータが示す規約上の長さ</param>
    ''' <returns>バイト数</returns>
    ''' <remarks></remarks>
    Friend Function GetWordLength(ByVal eIndex As GEnumWordLengthIndex) As Integer

        On Error Resume Next

        Dim lLength As Integer

        ' Limits are Shift-JIS byte counts as measured by GetLenB, so eUnit's 12 bytes hold 12
        ' half-width or 6 full-width characters. A value without a case returns 0.
        Select Case eIndex
            Case GEnumWordLengthIndex.eName
                lLength = 128
            Case GEnumWordLengthIndex.eNameKousyu
                lLength = 128
            Case GEnumWordLengthIndex.eStandCri
                lLength = 128
            Case GEnumWordLengthIndex.eStandVal
                lLength = 255
            Case GEnumWordLengthIndex.eStandValLine
                lLength = 127
            Case GEnumWordLengthIndex.eUnit
                lLength = 12
            Case GEnumWordLengthIndex.eOutline
                lLength = 128
            Case GEnumWordLengthIndex.eValUserCode
                lLength = 50
            Case GEnumWordLengthIndex.eValKanriCode
                lLength = 50
            Case GEnumWordLengthIndex.eValReference
                lLength = 64
            Case GEnumWordLengthIndex.eValSearch
                lLength = 255
            Case GEnumWordLengthIndex.eCoverCorpo
                lLength = 50
            Case GEnumWordLengthIndex.eSetOption
                lLength = 64
            Case GEnumWordLengthIndex.e255
                lLength = 255
            Case GEnumWordLengthIndex.eNameW, GEnumWordLengthIndex.eTaxDivW
                lLength = 50
        End Select

        GetWordLength = lLength

        If Err.Number Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' 規約上の文字列の長さから、データが長過ぎる場合は丸めて、
    ''' その結果をコントロールに適用し、呼び出し元に返す
    ''' </summary>
    ''' <param name="eIndex">長さを調べる対象のデータが示す規約上の長さ</param>
    ''' <param name="txtTarget">文字列長チェックを行うコントロール</param>
    ''' <remarks></remarks>
    Friend Sub VerifyWordLengthTextBox(ByVal eIndex As GEnumWordLengthIndex, ByRef txtTarget As System.Windows.Forms.TextBox)

        On Error Resume Next

        Dim after As String = ""
        If VerifyWordLength(eIndex, txtTarget.Text, after) Then
            ' Text is replaced only when VerifyWordLength reports a change. Setting Text moves the
            ' caret, so its former position is restored afterwards.
            Dim selIndex As Integer = txtTarget.SelectionStart
            txtTarget.Text = after
            txtTarget.SelectionStart = selIndex
        End If

        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' 規約上の文字列の長さから、データが長過ぎる場合は丸めて、
    ''' その結果をコントロールに適用し、呼び出し元に返す
    ''' </summary>
    ''' <param name="eIndex">長さを調べる対象のデータが示す規約上の長さ</param>
    ''' <param name="cboTarget">文字列長チェックを行うコントロール</param>
    ''' <remarks></remarks>
    Friend Sub VerifyWordLengthComboBox(ByVal eIndex As GEnumWordLengthIndex, ByRef cboTarget As System.Windows.Forms.ComboBox)

        On Error Resume Next

        Dim after As String = ""
        ' The combo box text goes through ThatsNull, so Nothing is checked as "".
        If VerifyWordLength(eIndex, ThatsNull(cboTarget.Text), after) Then
            Dim selIndex As Integer = cboTarget.SelectionStart
            cboTarget.Text = after
            cboTarget.SelectionStart = selIndex
        End If

        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' 規約上の文字列の長さからデータの補正が必要な場合はTrue、
    ''' 不要な場合はFalseを返す
    ''' </summary>
    ''' <param name="eIndex">長さを調べる対象のデータが示す規約上の長さ</param>
    ''' <param name="sBefore">規約上の長さ文字列調査対象</param>
    ''' <param name="sAfter">規約上の長さ文字列調査結果。
    '''               補正が必要ない場合、引数 before の値がそのまま返される。
    '''               補正が必要な場合、before の文字列を 規約上の length バイトに収まるように丸める。</param>
    ''' <returns>補正が必要な場合はTrue、
    '''          不要な場合はFalse</returns>
    ''' <remarks>戻り値は一度補正の判定が行われたのちに補正が必要なら再設定する用途</remarks>
    Friend Function VerifyWordLength(ByVal eIndex As GEnumWordLengthIndex, ByVal sBefore As String, ByRef sAfter As String) As Boolean

        On Error Resume Next

        Dim lMaxLengthByte As Integer
        Dim bOver As Boolean
        Select Case eIndex
            Case GEnumWordLengthIndex.eStandVal
                ' eStandVal is limited to at most 2 lines of 127 bytes each and 255 bytes overall;
                ' every other kind is cut to its own byte limit with CarefulLeftB. The result is
                ' True whenever sAfter differs from sBefore, so an untouched value returns False.
                GetLimitText(sBefore, 2, GetWordLength(GEnumWordLengthIndex.eStandValLine), GetWordLength(GEnumWordLengthIndex.eStandVal), sAfter, bOver)
            Case Else
                lMaxLengthByte = GetWordLength(eIndex)
                If GetLenB(sBefore) > lMaxLengthByte Then
                    sAfter = CarefulLeftB(sBefore, lMaxLengthByte)
                Else
                    sAfter = sBefore
                End If
        End Select

        VerifyWordLength = (sAfter <> sBefore)

        If Err.Number Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' バイト数を考慮し、引数の文字列の左端からその文字列の途中まで切り出し返す
    ''' </summary>
    ''' <param name="sText">切り出し対象の文字列</param>
    ''' <param name="lByte">切り出し位置</param>
    ''' <returns>切り出した文字列</returns>
    ''' <remarks>全角2バイトの考慮も含む</remarks>
    Friend Function CarefulLeftB(ByVal sText As String, ByVal lByte As Integer) As String

        On Error Resume Next

        Dim i, l, lb As Integer

        ' Adds up each character's Shift-JIS byte count and stops before the first one that would
        ' pass lByte, so a two-byte character is never split. "aあb" with lByte = 2 keeps "a",
        ' because "あ" would bring the total to 3. If everything fits, the loop ends with i one
        ' past the length and the whole string is returned; lByte = 0 gives "".
        For i = 1 To Len(sText)
            lb = GetLenB(Mid(sText, i, 1))
            If (lb + l) <= lByte Then
                l = lb + l
            Else
                Exit For
            End If
        Next

        CarefulLeftB = Left(sText, i - 1)

        If Err.Number Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' バイト数を返す
    ''' </summary>
    ''' <param name="sValue">バイト数を調査する文字列</param>
    ''' <returns>バイト数</returns>
    ''' <remarks></remarks>
    Friend Function GetLenB(ByVal sValue As String) As Integer

        On Error Resume Next

        Dim result As Integer = 0

        ' Shift-JIS counts ASCII and half-width katakana as 1 byte and most full-width characters
        ' as 2, so "abc" is 3 and "あい" is 4.
        result = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(sValue)

        Return result

        If Err.Number Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' 文字列が指定サイズに収まる形で返す
    ''' </summary>
    ''' <param name="sOldText">文字列</param>
    ''' <param name="lLineCntMax">行数上限</param>
    ''' <param name="lLineLenbMax">行の長さ上限</param>
    ''' <param name="lLenbMax">全体の長さ上限</param>
    ''' <param name="sNewText">上限いっぱいに調節した文字列</param>
    ''' <param name="bOverflow"></param>
    ''' <remarks>[ lLineCntMax ] → [ lLineLenbMax ] → [ lLenbMax ] の順で判定に比重をおく。
    '''          ※優先順が異なる場合、それに合わせた複数回チェックが必要</remarks>
    Friend Sub GetLimitText(ByVal sOldText As String, ByVal lLineCntMax As Integer, ByVal lLineLenbMax As Integer, ByVal lLenbMax As Integer, ByRef sNewText As String, ByRef bOverflow As Boolean)

        On Error Resume Next

        ' 戻り値に標準値を設定
        sNewText = ""
        ' The outputs are reset first, so empty input returns "" with bOverflow False.
        bOverflow = False

        ' 長さが0であれば即抜ける
        If Len(sOldText) = 0 Then Exit Sub

        Dim nCnt As Integer

        Dim sLine() As String
        ' Lines are split on CR LF, and lines from index lLineCntMax on are dropped. Each kept
        ' line longer than lLineLenbMax bytes is cut when that limit is above 0, and the kept
        ' lines are joined again with CR LF. "A", "B", "C" with lLineCntMax = 2 gives "A" CR LF
        ' "B" and sets bOverflow.
        sLine = Split(sOldText, vbNewLine)
        For nCnt = 0 To UBound(sLine)
            If nCnt >= lLineCntMax Then
                bOverflow = True
                Exit For
            End If

            If lLineLenbMax > 0 Then
                If GetLenB(sLine(nCnt)) > lLineLenbMax Then
                    sLine(nCnt) = CarefulLeftB(sLine(nCnt), lLineLenbMax)
                    bOverflow = True
                End If
            End If
            If nCnt = 0 Then
                sNewText = sLine(nCnt)
            Else
                sNewText = sNewText & vbNewLine & sLine(nCnt)
            End If
        Next
        sLine = Nothing

        ' The overall byte limit is applied last and counts each CR LF as 2 bytes. Two lines of
        ' 127 one-byte characters make 256 bytes, so with lLenbMax = 255 the second line loses its
        ' last character. bOverflow ends True if any of the three limits cut text.
        If GetLenB(sNewText) > lLenbMax Then
            sNewText = CarefulLeftB(sNewText, lLenbMax)
            bOverflow = True
        End If

        If Err.Number Then
            Err.Clear()
        End If

    End Sub


End Module
