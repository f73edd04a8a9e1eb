' Reads a layered report format definition file into the four-dimensional mtJokenValue table,
' which is indexed by report, section, column and stack type; GetJokenValue then hands that table
' out. LoadPdfDefFile first resets every cell through InitJokenValue and then reads the file line
' by line in order. Lines at levels 0 to 3 set the current report, section, column and stack type.
' Each level 4 line is split by SplitStackValue into a name/value pair and appended to the cell
' those current ids select.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid
Imports System.Security.Cryptography

Partial Friend Class ClassPdfDef
	'＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃
	'＃＃　レポート定義用テーブルクラス
	'＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃
	
	
	'書式定義ファイル用のコレクションクラス
	
	'変換後の内部ID
	
	' 属性名 **************************************************************************
	'  機能    = ＪｏｋｅｎＶａｌｕｅ配列の初期化
	'
	'＊＊ 引数 ＊＊
	'
	'  tJokenValue       = JokenValue配列
	'
	'***********************************************************************************
	Private Sub InitJokenValue(ByRef tJokenValue(,,,) As Object)

        Dim i As EnumReport
        Dim j As EnumSection
        Dim k As EnumCol
        Dim m As EnumStackType
        Dim v As Object

        'ＪｏｋｅｎＶａｌｕｅの初期化
        ReDim v(1, 0)

        ' The upper bounds are fixed literals, so mtJokenValue must already be dimensioned to
        ' allow indices up to 15, 5, 54 and 6.
        For i = EnumReport.erepInfo To 15
            For j = EnumSection.esecReport To 5
                For k = EnumCol.ecolReportColNone To 54

                    For m = EnumStackType.esttJoken To 6
                        ' Every cell starts from its own two-by-one array instead of being left
                        ' as Nothing.
                        ReDim v(1, 0)
                        tJokenValue(i, j, k, m) = v
                    Next m
                Next k
            Next j
        Next i

	End Sub
	
	' 属性名 **************************************************************************
	'  機能    = ＪｏｋｅｎＶａｌｕｅ配列の取得
	'
	'＊＊ 引数 ＊＊
	'
	'  v      = JokenValue配列 JOKENVALUE配列変数
	'
	'***********************************************************************************
	Friend Sub GetJokenValue(ByRef v As Object)
			' Hands back the member array itself, so the caller sees the cells filled by the last
			' LoadPdfDefFile.
			v = mtJokenValue
	End Sub
	
    ''' <summary>
    ''' レポート書式定義ファイル読込み
    ''' </summary>
    ''' <param name="sDefFileName">書式定義ファイル名</param>
    Friend Sub LoadPdfDefFile(ByVal sDefFileName As String)

        ' パス **************************************************************************
        '  機能    = レポート書式定義ファイル読込み
        '
        '＊＊ 引数 ＊＊
        '
        '  型      = String
        '  sDefFileName = 書式定義ファイル
        '
        '***********************************************************************************

        On Error Resume Next

        Dim tHakkoId As EnumReport
        Dim tSecId As EnumSection
        Dim tColId As EnumCol
        Dim tStackTypeId As EnumStackType

        Dim n As Object
        Dim lLineLevel As Integer, lFile As Integer
        Dim sLine As String = "", sBuf As String = ""
        Dim sStackValueName As String = "", sStackValue As String = ""

        Dim lStackValueCount As Integer
        Dim tValue As Object

        '書式定義ファイルを読込み
        gclsPdf.RaiseEventProgress("書式ファイルを読込中...", "1/4", 0)

        'ＪｏｋｅｎとＶａｌｕｅ値配列を初期化
        Call InitJokenValue(mtJokenValue)

        lFile = FreeFile()
        FileOpen(lFile, sDefFileName, OpenMode.Input)
        ' Only the open is checked. If it fails, the table stays freshly reset and the 100 percent
        ' progress event is not raised.
        If Err.Number <> 0 Then
            Err.Clear()
            Exit Sub
        End If

        '定義ファイルのEOFまで処理
        Do Until EOF(lFile)

            sLine = LineInput(lFile)
            lLineLevel = GetLineLevel(sLine)
            ' Drops the first lLineLevel characters; for example, a level 2 line of 6 characters
            ' keeps its last 4.
            If lLineLevel >= 0 Then sBuf = Right(sLine, Len(sLine) - lLineLevel)
            Select Case lLineLevel

                Case 0   'レベル0(レポートタイトル)
                    ' Under On Error Resume Next, a name that mcoToId cannot find makes Item fail
                    ' and leaves the id unchanged, so the lines that follow go on filling the
                    ' previous report.
                    tHakkoId = mcoToId(lLineLevel).Item(sBuf)

                Case 1  'レベル1(部分名称)
                    tSecId = mcoToId(lLineLevel).Item(sBuf)

                Case 2      'レベル2(列名称)
                    tColId = mcoToId(lLineLevel).Item(sBuf)

                Case 3    'レベル3(スタック形式)
                    ' An unrecognised stack name also leaves tStackTypeId unchanged.
                    Select Case sBuf
                        Case "JOKEN"
                            tStackTypeId = EnumStackType.esttJoken
                        Case "JOKEN2"
                            tStackTypeId = EnumStackType.esttJoken2
                        Case "JOKEN3"
                            tStackTypeId = EnumStackType.esttJoken3
                        Case "VALUE"
                            tStackTypeId = EnumStackType.esttValue
                        Case "VALUE2"
                            tStackTypeId = EnumStackType.esttValue2
                        Case "VALUE3"
                            tStackTypeId = EnumStackType.esttValue3
                    End Select

                Case 4
                    Call SplitStackValue(sBuf, sStackValueName, sStackValue)

                    ' The last column is always an empty spare slot. A fresh (1,0) cell gets the
                    ' first pair in column 0 and grows to (1,1); the second pair fills column 1
                    ' and grows it to (1,2). A cell therefore holds n pairs plus one trailing
                    ' empty column.
                    tValue = mtJokenValue(tHakkoId, tSecId, tColId, tStackTypeId)

                    'スタック位置を取得
                    lStackValueCount = UBound(tValue, 2)
                    tValue(0, lStackValueCount) = sStackValueName
                    tValue(1, lStackValueCount) = sStackValue

                    ReDim Preserve tValue(1, lStackValueCount + 1)

                    'Jokenデータ領域クリア
                    mtJokenValue(tHakkoId, tSecId, tColId, tStackTypeId) = Nothing

                    '各フィールドの値をJokenValueに格納
                    mtJokenValue(tHakkoId, tSecId, tColId, tStackTypeId) = tValue

                ' Lines at level -1 are skipped, and levels above 4 match no case, so they are
                ' ignored too.
                Case -1
                    GoTo NEXT_LINE
            End Select
NEXT_LINE:
        Loop

        Call FileClose(lFile)

        '定義ファイルの読込完了
        gclsPdf.RaiseEventProgress("書式ファイルを読込中...", "1/4", 100)

        'エラーが発生してる場合クリア
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' スタック値の分解！！
    ''' </summary>
    ''' <param name="vStackValue">[i]スタック項目値文字列 "name_value"</param>
    ''' <param name="sLeft">[o]スタック項目名</param>
    ''' <param name="sRight">[o]スタック項目値</param>
    Private Sub SplitStackValue(ByVal vStackValue As String, ByRef sLeft As String, ByRef sRight As String)
        Dim tNo(1) As String
        Dim s As String
        Dim i As Integer, j As Integer

        j = 0
        For i = 1 To Len(vStackValue)
            s = Mid$(vStackValue, i, 1)

            ' Only the first underscore splits the text. For example, "A_B_C" gives "A" and "B_C";
            ' with no underscore, everything goes to sLeft and nothing is ever appended to tNo(1).
            If j = 0 And s = "_" Then
                j = j + 1
            Else
                tNo(j) = tNo(j) & s
            End If
        Next

        sLeft = tNo(0)
        sRight = tNo(1)
    End Sub

End Class
