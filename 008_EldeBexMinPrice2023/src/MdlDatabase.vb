''' <summary>
''' Holds the application's shared database handlers, data objects and an in-memory working DataSet,
''' with paired routines that create and release them. MakeInstanceClassWork and
''' DisposeInstanceClassWork manage the data objects and gdsWork. MakeInstanceClassDB and
''' DisposeInstanceClassDB manage four of the database handlers. InitWorkDataSet builds gdsWork from
''' six tables, with Cover pre-filled with fixed-ID rows, and it must run before the two Find
''' helpers, which read and write single cells by primary key. SaveFileDataTable writes any
''' DataTable as tab-separated text to a fixed file on the desktop.
''' </summary>
Module MdlDatabase
    ' データベースインスタンス
    Friend gclsDbSet As classHandleDatabase
    Friend gclsDbCri As classHandleDatabase     ' 歩掛・抽出
    Friend gclsDbExp As classHandleDatabase     ' 見積データ
    Friend gclsDbWork As classHandleDatabase    ' 作業用 
    ''' <summary>
    ''' Unlike the four handlers above, this one is created when the module is first used.
    ''' MakeInstanceClassDB does not replace it and DisposeInstanceClassDB does not close it.
    ''' </summary>
    Friend gclsDbValWork As New classHandleDatabase    ' 作業用 

    ' データインスタンス
    Friend gclsDataExp As ClassDataExp
    Friend gclsDataPublic As classDataPublic    ' 見積書面情報
    Friend gclsDataHead As classDataHead        ' 対象数量書抽出用ヘッダー情報
    Friend gclsDataUsedCris As classDataUsedCris ' 見積データ登録済みの歩掛データインスタンス

    ' 作業用DataSet
    Friend gdsWork As DataSet

    ''' <summary>
    ''' データベース関連クラスのインスタンス作成(追加する場合もここへ)
    ''' </summary>
    Public Sub MakeInstanceClassWork()
        ' Each object is created only when its reference is Nothing, so repeated calls keep the
        ' existing instances and whatever they hold. Fresh objects appear only after
        ' DisposeInstanceClassWork has cleared the references.
        If gclsDataExp Is Nothing Then gclsDataExp = New ClassDataExp()
        If gclsDataPublic Is Nothing Then gclsDataPublic = New classDataPublic()
        If gclsDataHead Is Nothing Then gclsDataHead = New classDataHead()
        If gclsDataUsedCris Is Nothing Then gclsDataUsedCris = New classDataUsedCris()
    End Sub

    ''' <summary>
    ''' DBインスタンス作成
    ''' </summary>
    Public Sub MakeInstanceClassDB()
        ' Unlike MakeInstanceClassWork, this replaces all four handlers every time it runs. Any
        ' handler already held is overwritten without ConnectionClose, because closing happens
        ' only in DisposeInstanceClassDB.
        gclsDbSet = New classHandleDatabase()
        gclsDbCri = New classHandleDatabase()
        gclsDbExp = New classHandleDatabase()
        gclsDbWork = New classHandleDatabase()
    End Sub

    ''' <summary>
    ''' データベース関連クラスの破棄(追加する場合もここへ)
    ''' </summary>
    Friend Sub DisposeInstanceClassWork()
        ' These data objects are released only by dropping the reference; none of them gets a
        ' Clear or Dispose call here, unlike gdsWork below.
        If gclsDataHead IsNot Nothing Then gclsDataHead = Nothing
        If gclsDataUsedCris IsNot Nothing Then gclsDataUsedCris = Nothing
        If gclsDataPublic IsNot Nothing Then gclsDataPublic = Nothing
        If gclsDataExp IsNot Nothing Then gclsDataExp = Nothing
        If gdsWork IsNot Nothing Then
            ' Clear empties the rows of every table before Dispose. Setting gdsWork to Nothing
            ' means the Find helpers and SaveFileDataTable callers need InitWorkDataSet again
            ' before touching the working tables, or they hit a null reference.
            gdsWork.Clear()
            gdsWork.Dispose()
            gdsWork = Nothing
        End If
    End Sub

    ''' <summary>
    ''' DBインスタンス破棄
    ''' </summary>
    Friend Sub DisposeInstanceClassDB()
        ' DB関連もろもろ解放
        If gclsDbSet IsNot Nothing Then
            ' For each handler the order is close, then dispose, then drop the reference. The
            ' Nothing checks let this routine run again, or run before MakeInstanceClassDB,
            ' without calling into a missing handler.
            gclsDbSet.ConnectionClose("", True)
            gclsDbSet.ConnectionDispose()
            gclsDbSet = Nothing
        End If
        If gclsDbCri IsNot Nothing Then
            gclsDbCri.ConnectionClose("", True)
            gclsDbCri.ConnectionDispose()
            gclsDbCri = Nothing
        End If
        If gclsDbExp IsNot Nothing Then
            gclsDbExp.ConnectionClose("", True)
            gclsDbExp.ConnectionDispose()
            gclsDbExp = Nothing
        End If
        If gclsDbWork IsNot Nothing Then
            gclsDbWork.ConnectionClose("", True)
            gclsDbWork.ConnectionDispose()
            gclsDbWork = Nothing
        End If
    End Sub

#Region "作業用データセット関連"
    ''' <summary>
    ''' 作業用データセットの初期化
    ''' </summary>
    Friend Sub InitWorkDataSet()
        ' Each call builds a brand-new DataSet and drops the previous one together with all its
        ' rows. The builders below add their tables to gdsWork, so it must exist before they run.
        ' Their call order fixes the table order Cover, Process, Report, Setting, PlantTable,
        ' PlantTableW, which matters only to code that reaches tables by index rather than by
        ' name.
        gdsWork = New DataSet
        ' データセットをクリア
        gdsWork.Clear()
        ' 見出し情報
        Call InitWorkDataSetCover()
        ' 工種内訳書
        Call InitWorkDataSetReportProcess()
        ' 予算書
        Call InitWorkDataSetReport()
        ' 設定項目
        Call InitWorkDataSetSetting()
        ' 機械テーブル
        Call InitWorkDataSetPlantTable()
        ' 機械テーブル用作業用
        Call InitWorkDataSetPlantTableW()
    End Sub
    ''' <summary>
    ''' 作業用データセットテーブルの初期化[Process]
    ''' </summary>
    Private Sub InitWorkDataSetReportProcess()
        Dim dtNew As System.Data.DataTable
        ' Process has no primary key, so UpdateWorkDataSetOnFind and GetWorkDataSetOnFind cannot
        ' be used on it; DataRowCollection.Find throws when a table has no key. The four Quantity,
        ' Price and Total groups are plain stored Decimals, and nothing here derives a Total from
        ' its Quantity and Price.
        dtNew = New DataTable("Process")
        With dtNew.Columns
            .Add("ID", Type.GetType("System.Int32"))
            .Add("HeadID", Type.GetType("System.Int32"))
            .Add("ValLevel", Type.GetType("System.Int32"))
            .Add("ValOrder", Type.GetType("System.Int32"))
            .Add("RepCnt", Type.GetType("System.Int32"))
            ' MaxLength is enforced by the DataTable, so assigning a longer string to this or any
            ' capped column raises an exception instead of truncating.
            .Add("Code", Type.GetType("System.String")).MaxLength = 200
            .Add("ReCode", Type.GetType("System.String")).MaxLength = 200

            .Add("NowCode", Type.GetType("System.String")).MaxLength = 255
            .Add("LpName", Type.GetType("System.String")).MaxLength = 255
            .Add("LpStand", Type.GetType("System.String")).MaxLength = 255
            .Add("LpUnit", Type.GetType("System.String")).MaxLength = 12
            .Add("Quantity1", Type.GetType("System.Decimal"))       ' 数量
            .Add("Price1", Type.GetType("System.Decimal"))          ' 単価
            .Add("Total1", Type.GetType("System.Decimal"))          ' 金額
            .Add("Quantity2", Type.GetType("System.Decimal"))       ' 数量
            .Add("Price2", Type.GetType("System.Decimal"))          ' 単価
            .Add("Total2", Type.GetType("System.Decimal"))          ' 金額
            .Add("Quantity3", Type.GetType("System.Decimal"))       ' 数量
            .Add("Price3", Type.GetType("System.Decimal"))          ' 単価
            .Add("Total3", Type.GetType("System.Decimal"))          ' 金額
            .Add("Quantity4", Type.GetType("System.Decimal"))       ' 数量
            .Add("Price4", Type.GetType("System.Decimal"))          ' 単価
            .Add("Total4", Type.GetType("System.Decimal"))          ' 金額

            ' 各種項目
            .Add("Spare", Type.GetType("System.String")).MaxLength = 32

            .Add("CriKind", Type.GetType("System.Int32"))
        End With
        gdsWork.Tables.Add(dtNew)
    End Sub
    ''' <summary>
    ''' 作業用データセットテーブルの初期化[Report]
    ''' </summary>
    Private Sub InitWorkDataSetReport()
        Dim dtNew As System.Data.DataTable
        ' Report repeats the four Quantity, Price and Total groups of Process but has no key
        ' either, so it is reached by row scans rather than the Find helpers. NowCode is capped at
        ' 200 characters here, while Process allows 255.
        dtNew = New DataTable("Report")
        With dtNew.Columns
            .Add("ID", Type.GetType("System.Int32"))
            .Add("Code", Type.GetType("System.String")).MaxLength = 200
            .Add("ReCode", Type.GetType("System.String")).MaxLength = 200
            .Add("NowCode", Type.GetType("System.String")).MaxLength = 200
            .Add("RepPage", Type.GetType("System.Int32"))
            .Add("rName", Type.GetType("System.String")).MaxLength = 255
            .Add("rStand", Type.GetType("System.String")).MaxLength = 255
            .Add("rUnit", Type.GetType("System.String")).MaxLength = 12
            .Add("Quantity1", Type.GetType("System.Decimal"))       ' 数量
            .Add("Price1", Type.GetType("System.Decimal"))          ' 単価
            .Add("Total1", Type.GetType("System.Decimal"))          ' 金額
            .Add("Quantity2", Type.GetType("System.Decimal"))       ' 数量
            .Add("Price2", Type.GetType("System.Decimal"))          ' 単価
            .Add("Total2", Type.GetType("System.Decimal"))          ' 金額
            .Add("Quantity3", Type.GetType("System.Decimal"))       ' 数量
            .Add("Price3", Type.GetType("System.Decimal"))          ' 単価
            .Add("Total3", Type.GetType("System.Decimal"))          ' 金額
            .Add("Quantity4", Type.GetType("System.Decimal"))       ' 数量
            .Add("Price4", Type.GetType("System.Decimal"))          ' 単価
            .Add("Total4", Type.GetType("System.Decimal"))          ' 金額
            ' 項目の大分類(区別線専用)
            .Add("OutLine", Type.GetType("System.String")).MaxLength = 255
            ' 並び変えされているか・・・されたときに１が設定される
            .Add("ChangeFlg", Type.GetType("System.Byte"))
        End With
        gdsWork.Tables.Add(dtNew)
    End Sub
    ''' <summary>
    ''' 作業用データセットテーブルの初期化[見出し情報]
    ''' </summary>
    Private Sub InitWorkDataSetCover()
        Dim dtNew As System.Data.DataTable
        Dim drwNew As DataRow
        Dim i As Integer

        ' Cover is a key-value list. ID identifies the entry, iData carries the value as uncapped
        ' text, and iHelp carries a label of up to 50 characters.
        dtNew = New DataTable("Cover")
        With dtNew.Columns
            .Add("ID", Type.GetType("System.Int32"))            ' 識別(インデックス)
            .Add("iList", Type.GetType("System.Int32"))           ' 何も表示するもの無し
            .Add("iData", Type.GetType("System.String"))          ' データ
            .Add("iHelp", Type.GetType("System.String")).MaxLength = 50  ' 項目名称(ヘルプにもなる)
        End With
        ' Making ID the key is what lets Rows.Find in the two helpers below locate a Cover row
        ' from an integer ID. It also makes adding a second row with the same ID raise a
        ' constraint error.
        Dim primary_keys(1) As DataColumn
        primary_keys(0) = dtNew.Columns("ID")
        dtNew.PrimaryKey = primary_keys
        gdsWork.Tables.Add(dtNew)

        Dim idx As Integer
        Dim lst As Integer
        Dim dat As String = ""
        Dim hlp As String = ""
        ' Only the IDs named in the Select create rows, giving 63 rows in all: 2 to 6, 8 to 47, 50
        ' to 61, 999, and 1000 to 1004. For example, i = 7 falls to Case Else, so no row 7 exists
        ' and a lookup of ID 7 finds nothing. IDs 0 and 1 are never created either.
        For i = 0 To 1004
            Select Case i
                Case 2
                    idx = 2
                    lst = 0
                    dat = ""
                    hlp = "年号"
                Case 3
                    idx = 3
                    lst = 0
                    dat = ""
                    hlp = "日付(年)"
                Case 4
                    idx = 4
                    lst = 0
                    dat = ""
                    hlp = "日付(月)"
                Case 5
                    idx = 5
                    lst = 0
                    dat = ""
                    hlp = "日付(日)"
                Case 6
                    idx = 6
                    lst = 0
                    dat = ""
                    hlp = "№"
                Case 8
                    idx = 8
                    lst = 0
                    dat = ""
                    hlp = "様"
                Case 9
                    idx = 9
                    lst = 0
                    dat = ""
                    hlp = "金額(標準)"
                Case 10
                    idx = 10
                    lst = 0
                    dat = ""
                    hlp = "消費税(標準)"
                Case 11
                    idx = 11
                    lst = 0
                    dat = ""
                    hlp = "金額(実行)"
                Case 12
                    idx = 12
                    lst = 0
                    dat = ""
                    hlp = "消費税(実行)"
                Case 13
                    idx = 13
                    lst = 0
                    dat = ""
                    hlp = "金額(見積)"
                Case 14
                    idx = 14
                    lst = 0
                    dat = ""
                    hlp = "消費税(見積)"
                Case 15
                    idx = 15
                    lst = 0
                    dat = ""
                    hlp = "金額(変更)"
                Case 16
                    idx = 16
                    lst = 0
                    dat = ""
                    hlp = "消費税(変更)"
                Case 17
                    idx = 17
                    lst = 0
                    dat = ""
                    hlp = "NET標準(金額)"
                Case 18
                    idx = 18
                    lst = 0
                    dat = ""
                    hlp = "NET標準(％)"
                Case 19
                    idx = 19
                    lst = 0
                    dat = ""
                    hlp = "NET実行(金額)"
                Case 20
                    idx = 20
                    lst = 0
                    dat = ""
                    hlp = "NET実行(％)"
                Case 21
                    idx = 21
                    lst = 0
                    dat = ""
                    hlp = "NET見積(金額)"
                Case 22
                    idx = 22
                    lst = 0
                    dat = ""
                    hlp = "NET見積(％)"
                Case 23
                    idx = 23
                    lst = 0
                    dat = ""
                    hlp = "NET変更(金額)"
                Case 24
                    idx = 24
                    lst = 0
                    dat = ""
                    hlp = "NET変更(％)"
                Case 25
                    idx = 25
                    lst = 0
                    dat = ""
                    hlp = "工事名"
                Case 26
                    idx = 26
                    lst = 0
                    dat = ""
                    hlp = "工事場所"
                Case 27
                    idx = 27
                    lst = 0
                    dat = ""
                    hlp = "着工予定"
                Case 28
                    idx = 28
                    lst = 0
                    dat = ""
                    hlp = "完成予定"
                Case 29
                    idx = 29
                    lst = 0
                    dat = ""
                    hlp = "有効期間"
                Case 30
                    idx = 30
                    lst = 0
                    dat = ""
                    hlp = "条件"
                Case 31
                    idx = 31
                    lst = 0
                    dat = ""
                    hlp = "担当者"
                Case 32
                    idx = 32
                    lst = 0
                    dat = ""
                    hlp = "社内担当者"
                Case 33
                    idx = 33
                    lst = 0
                    dat = ""
                    hlp = "摘要"
                Case 34
                    idx = 34
                    lst = 0
                    dat = ""
                    hlp = "日付(Long)"
                Case 35
                    idx = 35
                    lst = 0
                    dat = ""
                    hlp = "書類の種類（標準）"
                Case 36
                    ' Row 36 is the only Cover row created with iList 3; every other row gets 0.
                    idx = 36
                    lst = 3
                    dat = ""
                    hlp = "書類の種類（実行）"
                Case 37
                    idx = 37
                    lst = 0
                    dat = ""
                    hlp = "書類の種類（見積1）"
                Case 38
                    idx = 38
                    lst = 0
                    dat = ""
                    hlp = "書類の種類（見積2）"
                Case 39
                    idx = 39
                    lst = 0
                    dat = ""
                    hlp = "宛先1"
                Case 40
                    idx = 40
                    lst = 0
                    dat = ""
                    hlp = "宛先2"
                Case 41
                    idx = 41
                    lst = 0
                    dat = ""
                    hlp = "宛先3"
                Case 42
                    idx = 42
                    lst = 0
                    dat = ""
                    hlp = "宛先4"
                Case 43
                    idx = 43
                    lst = 0
                    dat = ""
                    hlp = "予備1"
                Case 44
                    idx = 44
                    lst = 0
                    dat = ""
                    hlp = "予備2"
                Case 45
                    idx = 45
                    lst = 0
                    dat = ""
                    hlp = "予備3"
                Case 46
                    idx = 46
                    lst = 0
                    dat = ""
                    hlp = "予備4"
                Case 47
                    idx = 47
                    lst = 0
                    dat = ""
                    hlp = "予備5"
                Case 50
                    idx = 50
                    lst = 0
                    dat = ""
                    hlp = "金額(標準)"
                Case 51
                    idx = 51
                    lst = 0
                    dat = ""
                    hlp = "消費税(標準)"
                Case 52
                    idx = 52
                    lst = 0
                    dat = ""
                    hlp = "NET(標準)"
                Case 53
                    idx = 53
                    lst = 0
                    dat = ""
                    hlp = "金額(実行)"
                Case 54
                    idx = 54
                    lst = 0
                    dat = ""
                    hlp = "消費税(実行)"
                Case 55
                    idx = 55
                    lst = 0
                    dat = ""
                    hlp = "NET(実行)"
                Case 56
                    idx = 56
                    lst = 0
                    dat = ""
                    hlp = "金額(予備１)"
                Case 57
                    idx = 57
                    lst = 0
                    dat = ""
                    hlp = "消費税(予備１)"
                Case 58
                    idx = 58
                    lst = 0
                    dat = ""
                    hlp = "NET(予備１)"
                Case 59
                    idx = 59
                    lst = 0
                    dat = ""
                    hlp = "金額(予備２)"
                Case 60
                    idx = 60
                    lst = 0
                    dat = ""
                    hlp = "消費税(予備２)"
                Case 61
                    idx = 61
                    lst = 0
                    dat = ""
                    hlp = "NET(予備２)"
                Case 999
                    idx = 999
                    lst = 0
                    dat = ""
                    hlp = "ﾊﾞｰｼﾞｮﾝ情報"
                ' The label for row 1000 mentions a range up to 1049, but this loop stops at 1004.
                ' Lookups of 1005 to 1049 therefore find no row unless other code adds one.
                Case 1000
                    idx = 1000
                    lst = 0
                    dat = ""
                    hlp = "工種内訳書の下の項目(1000 ～ 1049)"
                Case 1001
                    idx = 1001
                    lst = 0
                    dat = ""
                    hlp = "工種内訳書の下の項目"
                Case 1002
                    idx = 1002
                    lst = 0
                    dat = ""
                    hlp = "工種内訳書の下の項目"
                Case 1003
                    idx = 1003
                    lst = 0
                    dat = ""
                    hlp = "工種内訳書の下の項目"
                Case 1004
                    idx = 1004
                    lst = 0
                    dat = ""
                    hlp = "工種内訳書の下の項目"
                Case Else
                    ' Resetting idx to -1 is what skips the unlisted IDs. Without it, idx would
                    ' keep the previous iteration's value, and the same ID would be added again
                    ' and rejected by the primary key.
                    idx = -1
            End Select
            ' lst, dat and hlp also carry over between iterations, but they are used only when idx
            ' is positive, and every case that sets a positive idx sets all three. iData starts as
            ' an empty string, so reading an untouched row returns "" rather than DBNull.
            If 0 < idx Then
                drwNew = gdsWork.Tables("Cover").NewRow()
                drwNew.Item("ID") = idx
                drwNew.Item("iList") = lst
                drwNew.Item("iData") = dat
                drwNew.Item("iHelp") = hlp
                gdsWork.Tables("Cover").Rows.Add(drwNew)
            End If
        Next
    End Sub
    ''' <summary>
    ''' 作業用データセットテーブルの初期化[設定項目]
    ''' </summary>
    Private Sub InitWorkDataSetSetting()
        Dim dtNew As System.Data.DataTable
        ' Setting has no primary key, so duplicates of Type or Name are allowed and the Find
        ' helpers cannot be used on it. Each entry can carry both a text value and a numeric
        ' value.
        dtNew = New DataTable("Setting")
        With dtNew.Columns
            .Add("Type", Type.GetType("System.Int32"))             ' 項目区分(画面上の定義)
            .Add("Name", Type.GetType("System.String")).MaxLength = 255               ' 項目名称
            .Add("StrValue", Type.GetType("System.String")).MaxLength = 255              ' 項目内容(文字列)
            .Add("NumValue", Type.GetType("System.Decimal"))       ' 項目内容(数値)
        End With
        gdsWork.Tables.Add(dtNew)
    End Sub
    ''' <summary>
    ''' 作業用データセットテーブルの初期化[機械TABLE]
    ''' </summary>
    Private Sub InitWorkDataSetPlantTable()
        Dim dtNew As System.Data.DataTable
        ' PlantTable has no primary key, and its ID is text rather than an integer. The price
        ' columns are named PriceXY, with X from 0 to 6 and Y from 0 to 3, giving 28 Decimal
        ' columns ordered by Y first, then X.
        dtNew = New DataTable("PlantTable")
        With dtNew.Columns
            .Add("ID", Type.GetType("System.String")).MaxLength = 50
            .Add("Code", Type.GetType("System.String")).MaxLength = 255         ' 工事コード(連番)
            .Add("hName", Type.GetType("System.String")).MaxLength = 255
            .Add("hStand", Type.GetType("System.String")).MaxLength = 255
            .Add("hUnit", Type.GetType("System.String")).MaxLength = 255
            .Add("Price00", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price10", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price20", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price30", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price40", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price50", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price60", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price01", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price11", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price21", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price31", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price41", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price51", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price61", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price02", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price12", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price22", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price32", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price42", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price52", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price62", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price03", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price13", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price23", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price33", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price43", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price53", Type.GetType("System.Decimal"))       ' 単価
            .Add("Price63", Type.GetType("System.Decimal"))       ' 単価
            .Add("OutLine1", Type.GetType("System.String")).MaxLength = 255
            .Add("OutLine2", Type.GetType("System.String")).MaxLength = 255
            .Add("OutLine3", Type.GetType("System.String")).MaxLength = 255
            .Add("OutLine4", Type.GetType("System.String")).MaxLength = 255
        End With
        gdsWork.Tables.Add(dtNew)
    End Sub
    ''' <summary>
    ''' 作業用データセットテーブルの初期化[機械TABLE(Work)]
    ''' </summary>
    Private Sub InitWorkDataSetPlantTableW()
        Dim dtNew As System.Data.DataTable
        ' PlantTableW is a plain keyless table with the listed columns. Of these, Col is the only
        ' integer and HC the only decimal.
        dtNew = New DataTable("PlantTableW")
        With dtNew.Columns
            .Add("Kind", Type.GetType("System.String")).MaxLength = 5        ' 機種
            .Add("Col", Type.GetType("System.Int32"))           ' 列
            .Add("HC", Type.GetType("System.Decimal"))           ' 排ガス
            .Add("Code", Type.GetType("System.String")).MaxLength = 255           ' 車両№
            .Add("Disp", Type.GetType("System.String")).MaxLength = 255
            .Add("Number", Type.GetType("System.String")).MaxLength = 255        ' 排出ガス対策型量
            .Add("Zappi", Type.GetType("System.String")).MaxLength = 50           ' 登録番号
        End With
        gdsWork.Tables.Add(dtNew)
    End Sub
    ''' <summary>
    ''' 作業用データセットの指定されたIDのデータ更新
    ''' </summary>
    ''' <param name="sTableName">テーブル名</param>
    ''' <param name="vFindKey">探し出すキー</param>
    ''' <param name="sSetColName">設定する列名</param>
    ''' <param name="vSetData">設定する値</param>
    ''' <param name="sSetColName2">追加設定の設定する列名</param>
    ''' <param name="vSetData2">追加設定の設定する値</param>
    ''' <param name="sSetColName3">追加設定の設定する列名</param>
    ''' <param name="vSetData3">追加設定の設定する値</param>
    ''' <returns>True:OK</returns>
    ''' <remarks>主キーがID(int)の場合のみ</remarks>
    Public Function UpdateWorkDataSetOnFind(ByVal sTableName As String, ByVal vFindKey As Object,
                                           ByVal sSetColName As String, ByVal vSetData As Object,
                                           Optional ByVal sSetColName2 As String = "", Optional ByVal vSetData2 As Object = Nothing,
                                           Optional ByVal sSetColName3 As String = "", Optional ByVal vSetData3 As Object = Nothing) As Boolean
        ' Works only on a table with a primary key, which among the tables built here is Cover.
        ' For example, ("Cover", 25, "iData", "X") finds row 25, writes "X" and returns True,
        ' while ("Cover", 7, ...) finds no row, changes nothing and returns False.
        Dim ret As Boolean = False
        ' 更新対象のレコードを探す
        Dim drwT As DataRow = gdsWork.Tables(sTableName).Rows.Find(vFindKey)
        ' 該当するレコードがあるか
        If drwT Is Nothing = False Then
            ' レコードあり

            ' 更新項目設定
            ' 一項目目
            drwT.Item(sSetColName) = vSetData
            ' 二項目目
            If 0 < sSetColName2.Length Then
                ' The second and third columns are written only when their names are non-empty, so
                ' omitting the optional arguments updates just the first column. The writes happen
                ' in order, so a bad second column name raises after the first column has already
                ' changed.
                drwT.Item(sSetColName2) = vSetData2
            End If
            ' 三項目目
            If 0 < sSetColName3.Length Then
                drwT.Item(sSetColName3) = vSetData3
            End If

            ' True means only that the row was found and the assignments ran. An unknown column
            ' name or an oversized string raises an exception instead of returning False.
            ret = True
        End If
        Return ret
    End Function
    ''' <summary>
    ''' 作業用データセットの指定されたIDのデータ取得
    ''' </summary>
    ''' <param name="sTableName">テーブル名</param>
    ''' <param name="vFindKey">探し出すキー</param>
    ''' <param name="sGetColName">取得する列名</param>
    ''' <returns>取得した値 ※取得できなかった場合はNothing</returns>
    Public Function GetWorkDataSetOnFind(ByVal sTableName As String, ByVal vFindKey As Object,
                                     ByVal sGetColName As String) As Object
        ' Returns Nothing only when no row matches the key. A matching row whose cell is null
        ' returns DBNull.Value instead, so callers can tell the two cases apart. Right after
        ' InitWorkDataSet, Cover ID 25 with "iData" returns "".
        Dim ret As Object = Nothing
        ' 更新対象のレコードを探す
        Dim drwT As DataRow = gdsWork.Tables(sTableName).Rows.Find(vFindKey)
        ' 該当するレコードがあるか
        If drwT Is Nothing = False Then
            ' レコードあり
            ' 値取得
            ret = drwT.Item(sGetColName)
        End If
        Return ret
    End Function
    ''' <summary>
    ''' 作業用データセットの指定されたテーブルの内容をファイルに落とす(タブ区切り)
    ''' </summary>
    ''' <param name="dt">ファイルに落とす対象のテーブル</param>
    ''' <remarks>※上書きされる</remarks>
    Public Sub SaveFileDataTable(ByVal dt As System.Data.DataTable)
        ' 出力ファイル名
        Dim sPath As String
        ' The file always has the same desktop name, so each call replaces the previous dump. Its
        ' contents are tab-separated despite the .csv extension.
        sPath = AddYenMark(System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)) _
            & "dswork.csv"
        ' 出力内容
        Dim sstr As String
        sstr = ""
        Dim c As DataColumn
        For Each c In dt.Columns
            ' カラム
            sstr = sstr & c.Caption & ControlChars.Tab
        Next
        ' Every caption, including the last, is followed by a tab, so the header line and each
        ' data line end with a trailing tab before CrLf.
        sstr = sstr & ControlChars.CrLf
        ' ファイル書き出し
        My.Computer.FileSystem.WriteAllText(sPath, sstr, False)
        For Each dr As DataRow In dt.Rows
            sstr = ""
            Dim aa As Integer
            For aa = 0 To dt.Columns.Count - 1
                ' Each cell has CrLf replaced with a space and commas removed, so one table row
                ' always stays on one line of output. For instance, if ThatsNull returns the cell
                ' text as it is, "a,b" followed by CrLf and "c" is written as "ab c".
                sstr = sstr & Replace(Replace(ThatsNull(dr(aa)), vbCrLf, " "), ",", "") & ControlChars.Tab
            Next
            sstr = sstr & ControlChars.CrLf
            ' ファイル書き出し
            My.Computer.FileSystem.WriteAllText(sPath, sstr, True)
        Next
    End Sub
#End Region

End Module
