' Holds the program-wide state and lookup tables for reading estimate spreadsheets. These are the
' shared database helper gclsDbWork, the report and column enums, the column-name table gsColName
' and the definition list gsDefList. InitColName fills gsColName so that each genumCol value
' indexes its upper-case column name. The detail-row enums reuse those same genumCol values as
' array positions. InitDefList and InitDefListCsv each rebuild gsDefList from semicolon-separated
' text, so whichever runs last decides its contents. SetMdbStreamHeadUpperStand works through
' gclsDbWork on the PdfStreamHead table, copying name, standard and unit from detail rows into
' head rows.
Option Strict On
Option Explicit On

Imports System.Windows.Forms

Module ModuleXls

    ''2020.09.23 データベースを作成するクラスをこの2023用とは別にする
    ''  dbdef.vb, ClassCreateDatabase.vb を 前の年度Xlsからコピーしてきている
    ''  20.12.15追加 個別コントロール機能 2代用のなかでコントロールしていたものを個別Loadコントロール化

    Friend gclsDbWork As New ClassHandleDatabase

    '20.07.2 年度など基本情報のクラス作成
    Friend gsYear As Integer = 2023
    'データベース週単位更新版を区別するとき以下を付加する
    Friend gsMLAppPath As String
    Friend gsAppPath As String

    '20.08.30 社内使用モード
    Friend gbStaffMode As Boolean

    Friend gbDebugMultiBookAutoSelect As Boolean

#Region "定数"

    Friend Const glBODYDELIMITER_NONE As Integer = 0        'なし
    Friend Const glBODYDELIMITER_HEADTOP As Integer = 1        '1=表題行
    Friend Const glBODYDELIMITER_HEADEND As Integer = 2        '1=表題行　末行

    Friend Const glUNDEFINEERRNO As Integer = 999        '未定義だとしたときのエラー番号

#End Region

#Region "ユーザー定義定数"

    ''' <summary>
    ''' Values double as ReportId numbers in PdfStreamHead, since SetMdbStreamHeadUpperStand writes
    ''' CStr of these values into its SQL. eKeihi repeats 4 from eUtiwake, so the value 4 cannot
    ''' tell the two apart, and eEnd becomes 12, one past eOther.
    ''' </summary>
    Friend Enum genumReport
        eNone = 0
        eInfo = 1
        eCover = 2
        eKutiwake = 3
        eUtiwake = 4
        eKeihi = 4 '経費計算書（内訳書と同じ帳表）
        eMeisai = 5
        eDaika1 = 6
        eDaika2 = 7
        eDaika3 = 8
        eDaika4 = 9
        eDaika5 = 10
        eOther = 11 'その他
        eEnd
    End Enum

    '必要な用紙に要素を追加してください
    'ここに追加する場合は、必ず　m_cXXXX と　m_astrXXXX　(ModuleXls)も読み込むこと

    Friend gsColName(42) As String
    ''' <summary>
    ''' Members count up by one from eNone = 0, so eDocumentName is 2, eReportColEnd 16, eMusi 18,
    ''' eName 24, eOutline1 35, eTableColEnd 41 and eColEnd 42. gsColName has upper bound 42, so
    ''' every member including eColEnd is a valid index. Inserting a member in the middle shifts
    ''' every later value, including those reused by genumDaikaInputColumn and Detail.
    ''' </summary>
    Friend Enum genumCol
        eNone = 0 '新規時のデフォルト用
        eReportColNone ' クラス中のエラー値をなくすため、先頭からすこしずらす
        eDocumentName '文書名
        eIsReport '帳表出力を行うか
        eIsReportNext '次項目から帳表 （目的は帳表出力道場

        eAreaS '検索エリアのＳＴＡＲＴ
        eBasePointCntMax '検索時の最大検討列数

        eBasePointStart '帳表用 先頭行
        eBasePointEnd '帳表用 始め行

        eBasePageCon '検索時の基点となるページ
        eRowHeight '検索時明細行と想定する行の高さ
        eRowAnalyzeHLineX '   検索時｀罫線検査用Ｘ位置係数
        eRowAnalyzeHLineHoseiY '   検索時｀罫線検査用Ｙ位置行係数
        eUserCodeFormat '（帳表用検索条件）符号の状態

        eUpperStand '表作成時に上段規格を上書きする

        eSpecial '作成時に特別な処理を行う

        ''' <summary>
        ''' Separates report-setting columns (eDocumentName to eSpecial, 2 to 15) from table columns
        ''' (eMusi to eIsPackage, 18 to 40); these marker members get no name in InitColName.
        ''' </summary>
        eReportColEnd 'ここでエラー番号数をかえして、闘病作成時に変数の配列を大きくとれるようにする

        eTableColNone
        eMusi '無視
        eBodyDelimiter '帳表を始める行
        eLevel0 '内訳など、分類行
        eLevel1 '科目
        eLevel2 '細目
        eLevel3 '名目　５少なくとも４階層はある
        eName '摘要、品名
        eStand '規格
        eUnit '単位

        eQuant1 '数量
        eQuant2 '後場所数量

        ePrice1 '単価
        ePrice2 '後場所単価

        eTotal1 '金額
        eTotal2 '後場所金額

        eUserCode
        eUserCodeType

        eOutline1 '摘要(摘要行)

        '2020.02.08 
        eKanriCode
        eTemp1
        eTemp2
        eTemp3

        eIsPackage

        eTableColEnd

        eColEnd

    End Enum

    ''' <summary>
    ''' Column positions in gsDefList: field k (counted from 0) of a semicolon-separated line lands
    ''' in column k + 1, column 0 is never filled, and eEnd - 1 = 6 is the array's second upper
    ''' bound.
    ''' </summary>
    Friend Enum genumDefListCol
        '　定義リスト(今回非表示コンボボックス)
        eNone = 0
        eFolderId = 1
        eFolderName = 2
        eFileId = 3
        eFileName = 4
        eFileNaiyou = 5
        eConvertBook = 6
        eEnd = 7
    End Enum

    '導入するにあたり追加したcContextID
    Friend Enum genumHelpContextID As Integer
        IDH_TABXls = 120
    End Enum

    ''' <summary>
    ''' 代価表・内訳書の読込で使う行データ配列（SaveDBLineData に渡す sFields(41)）の位置。値は gsColName の列番号。
    ''' </summary>
    Friend Enum genumDaikaInputColumn
        ''' <summary>
        ''' Each value is a genumCol number, so DataCol1 is 21 and Biko is 35, both below the upper
        ''' bound 41 of the sFields array.
        ''' </summary>
        DataCol1 = genumCol.eLevel1 '工種
        DataCol4 = genumCol.eName '名称
        DataCol5 = genumCol.eStand '規格
        DataCol6 = genumCol.eUnit '単位
        DataCol7 = genumCol.eQuant1 '数量
        ValCol5 = genumCol.eUserCode '参照する内訳書・代価表の番号
        CodeNo5 = genumCol.eUserCodeType '参照する帳表の種別
        Biko = genumCol.eOutline1 '備考
    End Enum

    ''' <summary>
    ''' 経費・内訳書・代価表の読込で使う行データ配列（SaveDBLineData に渡す alValues(41)）の位置。値は gsColName の列番号。
    ''' </summary>
    Friend Enum Detail
        ''' <summary>
        ''' Values run from eMusi = 18 to eOutline1 = 35. DCount to DCount7 take the musi,
        ''' delimiter, second-quantity, price and total slots, so alValues(Detail.DCount6) reads the
        ''' eTotal1 column.
        ''' </summary>
        DCount = genumCol.eMusi
        DCount2 = genumCol.eBodyDelimiter
        DClass1 = genumCol.eLevel1 '工種
        DName = genumCol.eName '名称
        DClass4 = genumCol.eStand '規格
        DUnit = genumCol.eUnit '単位
        DNumValue = genumCol.eQuant1 '数量
        DCount3 = genumCol.eQuant2
        DCount4 = genumCol.ePrice1
        DCount5 = genumCol.ePrice2
        DCount6 = genumCol.eTotal1
        DCount7 = genumCol.eTotal2
        DNum = genumCol.eUserCode '参照する内訳書・代価表の番号
        DType = genumCol.eUserCodeType '参照する帳表の種別
        DBikou = genumCol.eOutline1 '備考
    End Enum

    ''' <summary>
    ''' 明細書・単価表の表題行と参照行の種別（UserCodeType）。値は GetDocumentNames の帳表番号。
    ''' </summary>
    Friend Enum eKosyuType
        ''' <summary>
        ''' Meisai is 5 and DaikaTanka 6, the same numbers as genumReport.eMeisai and eDaika1, so
        ''' these values compare directly with report ids.
        ''' </summary>
        Meisai = genumReport.eMeisai '明細書
        DaikaTanka = genumReport.eDaika1 '単価表（施工）
    End Enum


#End Region

    ''帳票クラスの宣言
    Friend gclsXls As ClassXls

    'メニューフォームを区別するため
    Friend gsXlsFileNames() As String
    Friend gsXlsFileNameOriginal As String

    '------------------------------------------------------------------------------------------------
    ' タイトル  定義リスト登録
    '------------------------------------------------------------------------------------------------
    Friend gfrmParent As Form                   '自分をShowModalしたフォーム

    ''' <summary>
    ''' Rows are entries and columns follow genumDefListCol; InitDefList and InitDefListCsv each
    ''' ReDim it without Preserve, so calling either discards what the other loaded.
    ''' </summary>
    Friend gsDefList(,) As String  '定義リスト

    ''' <summary>
    ''' Builds the definition list from fixed entries of five or six semicolon-separated fields,
    ''' each ended by vbCrLf; the sixth field, when present, goes to eConvertBook. Under On Error
    ''' Resume Next a failing statement is skipped and the loop carries on.
    ''' </summary>
    Friend Sub InitDefList()
        On Error Resume Next

        Dim sDefList As String
        sDefList = ""
        sDefList = sDefList & "902;青森県;0009;青森県 土木関連;工事数量総括表(本工事費工事数量総括表)" & vbCrLf
        sDefList = sDefList & "908;茨城県;2191;牛久市 土木関連;設計書(本工事費内訳書)" & vbCrLf
        sDefList = sDefList & "917;石川県;0001;石川県 土木関連;工事実施設計書(本工事費内訳表)" & vbCrLf
        sDefList = sDefList & "921;岐阜県;0001;岐阜県 土木関連;［試作］本工事費内訳書(内訳表)" & vbCrLf
        sDefList = sDefList & "927;大阪府;0008;大阪府 土木関連;金抜設計書パターン１;〇" & vbCrLf
        sDefList = sDefList & "927;大阪府;0009;大阪府 土木関連;金抜設計書パターン２" & vbCrLf
        sDefList = sDefList & "927;大阪府;1401;堺市 土木関連;設計書(内訳書) パターン１" & vbCrLf
        sDefList = sDefList & "927;大阪府;1402;堺市 土木関連;設計書(内訳書) パターン２" & vbCrLf
        sDefList = sDefList & "927;大阪府;1403;堺市 土木関連;設計書(内訳書) パターン３（共通を代価として取得）" & vbCrLf
        sDefList = sDefList & "927;大阪府;1404;堺市 土木関連;設計書(内訳書) パターン３（共通を単価として取得）" & vbCrLf
        sDefList = sDefList & "927;大阪府;1405;堺市 土木関連;設計書(金抜き設計書)" & vbCrLf
        sDefList = sDefList & "932;島根県;0009;島根県 土木関連;見積参考資料(工事内訳表);〇" & vbCrLf
        sDefList = sDefList & "933;岡山県;0001;岡山県 土木関連;設計図書(工事内訳表) パターン１" & vbCrLf
        sDefList = sDefList & "933;岡山県;0002;岡山県 土木関連;設計図書(工事内訳表) パターン２;〇" & vbCrLf
        sDefList = sDefList & "940;福岡県;0001;福岡県 土木関連;金抜設計書(本工事費内訳表)" & vbCrLf
        sDefList = sDefList & "944;大分県;0001;大分県 土木建築部;工事費内訳書" & vbCrLf
        sDefList = sDefList & "944;大分県;0002;大分県 総務部 振興局;見積参考資料(内訳書)" & vbCrLf
        '2020.06.08 エクセルにはもともと１行以下のブランク行があっても動作するのだが、
        ' 【LP_Taikei】の 定義一覧リストをこの方式に変換するとき、\rと\nの欠如による行頭の短い行があっても、
        ' 既存文字列を生かす作成になっている。
        ' この関数を除いて自動設定するときは semicon行末に必須とするようにしてほしい
        Dim sSettingPath As String = GetLocalSettingFilePath(True)
        Dim aLine() As String
        ' The 999/0001 entry is appended only when the local settings file exists and its
        ' XlsEtcLoad value under XlsDefOption contains 9990001, which is that entry's folder id
        ' followed by its file id.
        If System.IO.File.Exists(sSettingPath) Then
            Dim sEtcLoad As String = GetXmlSettingStr(sSettingPath, "XlsDefOption", "XlsEtcLoad")
            If sEtcLoad.IndexOf("9990001") > -1 Then
                sDefList = sDefList & "999;その他;0001;アトラス XLSファイル;本工事費表" & vbCrLf
            End If
        End If
        ' Because every entry ends with vbCrLf, Split leaves one empty element after the last
        ' entry. With the 17 fixed entries aLine has upper bound 17, so gsDefList gets 18 rows and
        ' the last one is built from an empty line.
        aLine = Split(sDefList, vbCrLf)
        ReDim gsDefList(UBound(aLine), genumDefListCol.eEnd - 1)
        For lLine As Integer = 0 To UBound(aLine)
            Dim aCol() As String = Split(aLine(lLine), ";")
            ' ReDim Preserve sets aCol to indexes 0 to 5, padding short lines with Nothing and
            ' dropping any seventh or later field, so the six reads below stay in range; for a
            ' five-field line aCol(5) is Nothing.
            ReDim Preserve aCol(genumDefListCol.eConvertBook - 1)
            gsDefList(lLine, genumDefListCol.eFolderId) = ThatsNull(aCol(genumDefListCol.eFolderId - 1))
            gsDefList(lLine, genumDefListCol.eFolderName) = ThatsNull(aCol(genumDefListCol.eFolderName - 1))
            gsDefList(lLine, genumDefListCol.eFileId) = ThatsNull(aCol(genumDefListCol.eFileId - 1))
            gsDefList(lLine, genumDefListCol.eFileName) = ThatsNull(aCol(genumDefListCol.eFileName - 1))
            gsDefList(lLine, genumDefListCol.eFileNaiyou) = ThatsNull(aCol(genumDefListCol.eFileNaiyou - 1))
            gsDefList(lLine, genumDefListCol.eConvertBook) = ThatsNull(aCol(genumDefListCol.eConvertBook - 1))
        Next
    End Sub

    ''' <summary>
    ''' Uses the same parsing as InitDefList, but for one fixed CSV entry and with no settings-file
    ''' check. The trailing vbCrLf gives aLine upper bound 1, so gsDefList has two rows, the second
    ''' built from an empty line.
    ''' </summary>
    Friend Sub InitDefListCsv()
        On Error Resume Next

        Dim sDefList As String
        sDefList = ""
        'csvは　帳票係数は自動では不可能。
        '2020.02.08 空欄colの時もcolを設けて空欄を出力する事としたので、必ず末尾まで入力すること
        sDefList = sDefList & "101;国土交通省;0013;関東地方整備局_工事数量総括表" & vbCrLf

        Dim aLine() As String = Split(sDefList, vbCrLf)
        ReDim gsDefList(UBound(aLine), genumDefListCol.eEnd - 1)
        ' aLine.Length - 1 equals UBound(aLine), so the loop covers the same rows as in
        ' InitDefList.
        For lLine As Integer = 0 To aLine.Length - 1
            Dim aCol() As String = Split(aLine(lLine), ";")
            ReDim Preserve aCol(genumDefListCol.eConvertBook - 1)
            gsDefList(lLine, genumDefListCol.eFolderId) = ThatsNull(aCol(genumDefListCol.eFolderId - 1))
            gsDefList(lLine, genumDefListCol.eFolderName) = ThatsNull(aCol(genumDefListCol.eFolderName - 1))
            gsDefList(lLine, genumDefListCol.eFileId) = ThatsNull(aCol(genumDefListCol.eFileId - 1))
            gsDefList(lLine, genumDefListCol.eFileName) = ThatsNull(aCol(genumDefListCol.eFileName - 1))
            gsDefList(lLine, genumDefListCol.eFileNaiyou) = ThatsNull(aCol(genumDefListCol.eFileNaiyou - 1))
            gsDefList(lLine, genumDefListCol.eConvertBook) = ThatsNull(aCol(genumDefListCol.eConvertBook - 1))
        Next
    End Sub

    ''' <summary>
    ''' Index 0 gets an empty string, while eReportColNone, eReportColEnd, eTableColNone,
    ''' eTableColEnd and eColEnd are never assigned and keep Nothing. Every other genumCol member
    ''' gets its upper-case column name.
    ''' </summary>
    Friend Sub InitColName()
        On Error Resume Next
        gsColName(0) = ""
        gsColName(genumCol.eDocumentName) = "DOCUMENTNAME"
        gsColName(genumCol.eIsReport) = "ISREPORT"
        gsColName(genumCol.eIsReportNext) = "ISREPORTNEXT"
        gsColName(genumCol.eAreaS) = "AREAS"
        gsColName(genumCol.eBasePointCntMax) = "BASEPOINTCNTMAX"
        gsColName(genumCol.eBasePointStart) = "BASEPOINTSTART"
        gsColName(genumCol.eBasePointEnd) = "BASEPOINTEND"
        gsColName(genumCol.eBasePageCon) = "BASEPAGECON"
        gsColName(genumCol.eRowHeight) = "ROWHEIGHT"
        gsColName(genumCol.eRowAnalyzeHLineX) = "ROWANALYZEHLINEX"
        gsColName(genumCol.eRowAnalyzeHLineHoseiY) = "ROWANALYZEHLINEHOSEIY"
        gsColName(genumCol.eUserCodeFormat) = "USERCODEFORMAT"
        gsColName(genumCol.eUpperStand) = "UPPERSTAND"
        gsColName(genumCol.eSpecial) = "SPECIAL"
        gsColName(genumCol.eBodyDelimiter) = "BODYDELIMITER"

        gsColName(genumCol.eMusi) = "MUSI"
        gsColName(genumCol.eLevel0) = "LEVEL0"
        gsColName(genumCol.eLevel1) = "LEVEL1"
        gsColName(genumCol.eLevel2) = "LEVEL2"
        gsColName(genumCol.eLevel3) = "LEVEL3"
        gsColName(genumCol.eName) = "HNAME"
        gsColName(genumCol.eStand) = "HSTAND"
        gsColName(genumCol.eUnit) = "HUNIT"
        gsColName(genumCol.eQuant1) = "QUANTITY1"
        gsColName(genumCol.eQuant2) = "QUANTITY2"
        gsColName(genumCol.ePrice1) = "PRICE1"
        gsColName(genumCol.ePrice2) = "PRICE2"
        gsColName(genumCol.eTotal1) = "TOTAL1"
        gsColName(genumCol.eTotal2) = "TOTAL2"
        gsColName(genumCol.eUserCode) = "USERCODE"
        gsColName(genumCol.eUserCodeType) = "USERCODETYPE"
        gsColName(genumCol.eOutline1) = "OUTLINE1"
        gsColName(genumCol.eKanriCode) = "KANRICODE"
        gsColName(genumCol.eTemp1) = "TEMP1"
        gsColName(genumCol.eTemp2) = "TEMP2"
        gsColName(genumCol.eTemp3) = "TEMP3"
        gsColName(genumCol.eIsPackage) = "ISPACKAGE"
        ' Any error raised under On Error Resume Next is cleared here, so the caller does not see
        ' it in Err.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Copies hName, hStand and hUnit from detail rows (LineNo not 0) into head rows (LineNo = 0)
    ''' of eTargetReport that share UserCode and UserCodeType, trying each report id as the source
    ''' in turn. eTargetReport is only read, although it is passed ByRef.
    ''' </summary>
    Friend Sub SetMdbStreamHeadUpperStand(ByRef eTargetReport As genumReport)
        On Error Resume Next
        Dim sCommand As String
        ' Report ids run from 11 (eOther) down to 1 (eInfo), and each UPDATE overwrites the
        ' previous one. A match in a lower ReportId therefore wins, and eInfo has the final say.
        ' Report types added after eOther are not searched unless the loop starts higher. The target report
        ' can also supply its own values when its id is in this range.
        For lReportId As Integer = genumReport.eOther To genumReport.eInfo Step -1
            ' UPDATE with an INNER JOIN on the same table is Access/Jet syntax. CStr on the enum
            ' yields its number, so for eMeisai the condition reads PdfTarget.ReportId=5. Source
            ' rows with a null hName are excluded, so they never blank out a head row.
            sCommand = "UPDATE PdfStreamHead AS PdfTarget " & _
                       "INNER JOIN PdfStreamHead AS PdfSource ON " & _
                       "(PdfTarget.UserCode     = PdfSource.UserCode) AND    " & _
                       "(PdfTarget.UserCodeType = PdfSource.UserCodeType) " & _
                       "SET " & _
                       "PdfTarget.hName = PdfSource.hName ," & _
                       "PdfTarget.hStand = PdfSource.hStand ," & _
                       "     PdfTarget.hUnit = PdfSource.hUnit " & _
                       "WHERE (PdfTarget.LineNo=0)" & _
                       "                       AND (PdfSource.LineNo<>0) " & _
                       "AND Not ISNULL(PdfSource.hName) AND       " & _
                       "(PdfTarget.ReportId=" & CStr(eTargetReport) & ") " & _
                       "AND (PdfSource.ReportId=" & lReportId.ToString & ");"
            ' Under On Error Resume Next a failed UPDATE does not stop the loop; the later report
            ' ids still run, and the error is cleared after the loop.
            gclsDbWork.Execute(sCommand)
        Next
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


End Module
