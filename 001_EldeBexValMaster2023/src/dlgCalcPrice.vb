' Recomputes the composite unit prices stored in the ValPrice1 column of each price table, and can
' also clear them. The calculate handler gets the table list from GetTableNames, blanks every
' ValPrice1 and then runs passes. In each pass, an unfinished table's rows and its component rows,
' with prices joined in, go to CalcTable, which calls the recursive CalcVal once per row. CalcVal
' prices a row from its components, writes the result to the database and caches it in msValSum. A
' component priced in another unfinished table is counted in mlReCalcCnt, so its table is retried
' in a later pass, and passes repeat until the unresolved total stops changing.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Friend Class dlgCalcPrice
	Inherits System.Windows.Forms.Form
  '自動計算機能修正 2016/12/01 start
  Private msRecalcCode(,) As String       '代価コード表関係の計算情報
  '自動計算機能修正 2016/12/01 end
	Private msNoPriceCode() As String       '単価未登録コード
  ''' <summary>
  ''' Table names, in the same order as msTableNameS, mlReCalcCnt and mlReCalcCntBak; the code
  ''' addresses table i as grid row i + 1.
  ''' </summary>
  Private msTableName() As String   　　　'代価表 管理用テーブル名
	Private msTableNameS() As String        '代価表 管理用テーブル名（文字表記）
	'自動計算機能修正 2016/12/01 start
	Private mlReCalcCntTotal As Integer     '再計算総数
	''' <summary>
	''' Unresolved total of the previous pass; cmdCalc_Click stops looping when a pass ends with the
	''' same total.
	''' </summary>
	Private mlReCalcCntTotalBak As Integer  '再計算総数（バックアップ）
	''' <summary>
	''' Per-table state: -1 before the first pass, -2 once the table is finished and skipped,
	''' otherwise the unresolved count from its last pass.
	''' </summary>
	Private mlReCalcCntBak() As Integer     '再計算総数（１つ前のバックアップ）
	Private msReCalcValCode() As String     '再計算代価コード
  ''' <summary>
  ''' Per-table count of components that waited on another unfinished table during the current pass;
  ''' reset to 0 before each table's pass.
  ''' </summary>
  Private mlReCalcCnt() As Integer        '再計算数
  ''' <summary>
  ''' Pipe-separated three-character prefixes of the tables this table waits on, each prefix added
  ''' once.
  ''' </summary>
  Private msReCalcTargetVal() As String   '再計算対象代価表
  ''' <summary>
  ''' Comma-separated display names matching msReCalcTargetVal, shown in grid column 2.
  ''' </summary>
  Private msReCalcTargetValS() As String  '再計算対象代価表(文字列表示用)
	'自動計算機能修正 2016/12/01 end

  Private msValSum(,) As String           '代価集計項目（コードシリアル＝複合単価）
  ''' <summary>
  ''' Nesting depth of the current CalcVal call; CalcTable resets it for each top-level row.
  ''' </summary>
  Private mlValLevel As Integer           '現在の複合単価までのリンクレベル
  '************************************************************************************************
	'* 機能      : 単価 再計算 処理
	'************************************************************************************************
  Private Sub cmdCalc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalc.Click
    On Error Resume Next

    '自動計算機能修正 2016/11/28 start
    '単価作成 ここから ・・・
    Dim sTable As String
    Dim sSql            As String
    Dim asSql(7)        As String   '必要な複合単価抽出用SQL
    Dim sDbName         As String   '物件情報 データベース名称
    Dim lcriI As Integer
    Dim i As Integer
    Dim lOneRoop As Integer
    Dim sCheckTable As String
    Dim bCalcFlg As Boolean
    Dim bPriceExcpFlg As Boolean

      '2018/03/26 DB位置変更
    '物件情報 データベース名称編集
    sDbName = gsAppPath & "File\" & gsMdbDir & "\"
    '物件情報 データベース保存先確認
    'データベースの有無を確認
    If System.IO.File.Exists(sDbName & "LpCri.mdb") = False Then
      '保存されていない場合メッセージを表示し、処理を中止
      Select Case (geOyaType)
        ' The missing-database message differs only by geOyaType: the example folder gets a
        ' trailing D for geDob.
        Case genmOyaType.geMit
          MsgBox("データベースが見つかりません。" & vbCrLf & vbCrLf &
                  "見積ランドをインストールしたフォルダにコピーして実行してください。" & vbCrLf &
                  "例）「C:\VelmeMex\Land" & gnOyaYear & "\」にコピーして実行します。", , "確認メッセージ")
        Case genmOyaType.geDob
          MsgBox("データベースが見つかりません。" & vbCrLf & vbCrLf &
                 "ランド" & gnOyaYear & "をインストールしたフォルダにコピーして実行してください。" & vbCrLf &
                 "例）「C:\VelmeMex\Land" & gnOyaYear & "D\」にコピーして実行します。", , "確認メッセージ")
      End Select

      ' Nothing has been cleared or disabled before this exit, so the dialog stays usable.
      Exit Sub
    End If

    ' Buttons stay disabled for the whole run, so the DoEvents calls in CalcTable cannot start a
    ' second calculation or a delete.
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    cmdCalc.Enabled = False
    cmdDel.Enabled = False
    cmdClose.Enabled = False
    '管理用テーブル名取得
    GetTableNames()
    ' All per-table arrays are sized from msTableName, so GetTableNames must run first.
    ReDim mlReCalcCnt(UBound(msTableName))
    ReDim mlReCalcCntBak(UBound(msTableName))
    ReDim msReCalcTargetVal(UBound(msTableName))
    ReDim msReCalcTargetValS(UBound(msTableName))
    ReDim msReCalcValCode(0)

    Dim MaxRows(UBound(msTableName)) As Object
    For lcriI = 0 To UBound(msTableName)
      ' -1 marks a table as not finished; the pass loop only visits tables above -2.
      mlReCalcCntBak(lcriI) = -1  '再計算状況
    Next
    sTable = ""
    bCalcFlg = True
    With GRIDVAL
      .Rows.Count = .Rows.Fixed
      For lcriI = 0 To UBound(msTableName)
        ' One grid row per table in msTableName order; the ValPrice1 reset below makes every
        ' composite get computed again from its components.
        .AddItem(msTableNameS(lcriI))
        '数量単価計算処理開始前に　複合単価をクリアする
        gclsDbVal.Execute("UPDATE " & msTableName(lcriI) & " SET ValPrice1 = Null WHERE 1;")
      Next
      If .Rows.Count > 1 Then .Row = .Rows.Fixed
    End With

    '抽出用SQL文発行
    lOneRoop = 0
    mlReCalcCntTotalBak = 0
    ' Each iteration is one pass over all unfinished tables; a table waiting on another table's
    ' prices is retried after that table has written more ValPrice1 values.
    Do While bCalcFlg = True
      For lcriI = 0 To UBound(msTableName)
        'テーブル名を取得
        sTable = msTableName(lcriI)
        '計算状況フラグをチェックする
        If mlReCalcCntBak(lcriI) > -2 Then
          '計算数を初期フラグ強制初期化
          mlReCalcCnt(lcriI) = 0
          '計算表の選択行を移動(非表示対策)
          GridVal.ShowCell(lcriI + 1, 1)
          '一覧表の計算状況を更新
          GridVal.Item(lcriI + 1, 1) = "計算準備中..."
          ' Refresh repaints the grid and label at once, since the UI thread stays busy until the
          ' pass ends.
          GridVal.Refresh()
          '計算中の物件名を表示
          Label1.Text = sTable
          Label1.Refresh()
          'SQL文作成（基本形）
          '2018/12/02 不具合対応
          '管理用マスタに「PackageStandardPrice」カラムがない場合は０を設定して読み込む。
          If gclsDbVal.IsExistDbField(sTable, "PackageStandardPrice") = True Then
            ' Rows are ordered by Code because the jump search in CalcVal depends on that order.
            sSql = "SELECT Special, Code, vName, vStand, vQuite, Zappi, ValPrice1, ReCode, PackageStandardPrice FROM " & sTable & " AS Val ORDER BY Code;"
          Else
            ' Tables without a PackageStandardPrice column get a constant 0, which CalcVal treats
            ' as an ordinary row.
            sSql = "SELECT Special, Code, vName, vStand, vQuite, Zappi, ValPrice1, ReCode, 0 AS PackageStandardPrice FROM " & sTable & " AS Val ORDER BY Code;"
          End If
          '数量単価管理用テーブルより全レコード抽出
          Dim dtVal As DataTable = gclsDbVal.DataTable(sSql)
          '代価管理用テーブル（代価内容）参照用SQL文
          sSql = "SELECT LEFT(Code,3) AS CodeA FROM " & sTable & "s WHERE Len(Code) > 15 GROUP BY LEFT(Code,3);"
          ' Distinct three-character prefixes of component codes longer than 15 characters, read
          ' from the component table whose name is the table name plus s.
          Dim dtCodeList As DataTable = gclsDbVal.DataTable(sSql)

          If Not dtCodeList Is Nothing Then
            'まだ計算していない複合単価を抽出するＳＱＬ文を作成
            If dtCodeList.Rows.Count = 0 Then
              'データがない場合
              bPriceExcpFlg = True
              '数量抽出SQL
              sSql = "SELECT Vals.ValCode, Vals.Zappi, Vals.ID, Vals.Code, Vals.Quantity, IIf(IsNull(Cri.Price1)=0,Cri.Price1,Woody.Price1) AS Price1 "
              ' Without linked tables, prices come from Cri, then Woody; rows with neither stay
              ' without a price.
              sSql = sSql & "FROM ((" & sTable & "s AS Vals LEFT JOIN [" & gsAppPath & "File\" & gsMdbDir & "\LpCri.mdb;PWD=" & GetShortP() & "].Cri AS Cri ON Vals.Code = Cri.Code) LEFT JOIN [" & gsAppPath & "File\" & gsMdbDir & "\LpCri.mdb;PWD=" & GetShortP() & "].Woody AS Woody ON Vals.Code = Woody.Code) "
              sSql = sSql & "ORDER BY Vals.ValCode,Vals.ID"
              ' With no cross-table components one query covers everything, and bPriceExcpFlg
              ' makes the table finished after this single pass.
              dtCodeList = gclsDbVal.DataTable(sSql)
            Else
              bPriceExcpFlg = False
              '全ての計算済み複合単価を抽出するＳＱＬ文
              asSql(0) = "SELECT " & sTable & "s.ValCode, " & sTable & "s.Zappi, " & sTable & "s.ID, " & sTable & "s.Code, " & sTable & "s.Quantity"
              asSql(1) = ""
              asSql(2) = ",NULL"
              asSql(3) = " AS Price1, " & sTable & "s.Quantity,Price1 FROM " & sTable & " AS ValParent RIGHT JOIN ("
              asSql(4) = " " & sTable & "s "
              ' RIGHT JOIN keeps every component row, and the WHERE keeps only components of
              ' composites whose ValPrice1 is still Null, so composites priced in earlier passes
              ' drop out.
              asSql(5) = " ) ON ValParent.Code = " & sTable & "s.ValCode WHERE ISNULL(ValParent.ValPrice1) GROUP BY " & sTable & "s.ValCode, " & sTable & "s.Zappi, " & sTable & "s.ID, " & sTable & "s.Code, " & sTable & "s.Quantity"
              asSql(6) = ""
              asSql(7) = " ORDER BY " & sTable & "s.ValCode, " & sTable & "s.ID;"
              'サブクエリに抽出されている代価表を全てリンケージする
              For i = 0 To dtCodeList.Rows.Count - 1
                ' Val plus the prefix names the price table a component refers to; prefixes
                ' without such a table are left out of the chain.
                sCheckTable = "Val" & ThatsNull(dtCodeList.Rows(i)("CodeA"))
                If gclsDbVal.IsExistTable(sCheckTable) Then
                  ' For prefixes 150 and 190 the result is
                  ' IIf(IsNull(Val150.ValPrice1)=0,Val150.ValPrice1,IIf(IsNull(Val190.ValPrice1)=0,Val190.ValPrice1,IIf(...Cri...,IIf(...Woody...,NULL)))),
                  ' so the first non-null price in that order wins.
                  asSql(1) = asSql(1) & ", IIf(IsNull(" & sCheckTable & ".ValPrice1)=0," & sCheckTable & ".ValPrice1"
                  asSql(3) = ")" & asSql(3)
                  ' Jet SQL needs each further join wrapped in parentheses, hence one opening
                  ' bracket prepended per table.
                  asSql(4) = "(" & asSql(4) & " LEFT JOIN " & sCheckTable & " ON " & sTable & "s.Code = " & sCheckTable & ".Code)"
                  asSql(6) = asSql(6) & "," & sCheckTable & ".ValPrice1"
                End If
              Next
              ' Cri and then Woody from LpCri.mdb come after the linked tables, so a price found
              ' in a linked table takes precedence.
              asSql(1) = asSql(1) & ", IIf(IsNull(Cri.Price1)=0,Cri.Price1"
              asSql(3) = ")" & asSql(3)
              asSql(4) = "(" & asSql(4) & " LEFT JOIN [" & gsAppPath & "File\" & gsMdbDir & "\LpCri.mdb;PWD=" & GetShortP() & "].Cri ON " & sTable & "s.Code = Cri.Code)"
              asSql(6) = asSql(6) & ",Cri.Price1"
              '２０２３の複合単価にも対応
              asSql(1) = asSql(1) & ", IIf(IsNull(Woody.Price1)=0,Woody.Price1"
              asSql(3) = ")" & asSql(3)
              asSql(4) = "(" & asSql(4) & " LEFT JOIN [" & gsAppPath & "File\" & gsMdbDir & "\LpCri.mdb;PWD=" & GetShortP() & "].Woody ON " & sTable & "s.Code = Woody.Code)"
              asSql(6) = asSql(6) & ",Woody.Price1"
              '２０２３の複合単価にも対応　ここまで
              sSql = asSql(0) & asSql(1) & asSql(2) & asSql(3) & asSql(4) & asSql(5) & asSql(6) & asSql(7)

              '数量抽出SQL
              dtCodeList = gclsDbVal.DataTable(sSql)
            End If
          End If

          '自動計算機能修正 2016/12/01 end

          If Not dtVal Is Nothing And Not dtCodeList Is Nothing Then
            'DB存在チェック完了後計算を行う
            CalcTable(dtVal, dtCodeList, lcriI, sTable)
            dtVal.Dispose()
            dtCodeList.Dispose()

            dtVal = Nothing
            dtCodeList = Nothing
          End If

          ' A table is finished when no component waited on another table this pass, or when it
          ' had no cross-table components at all.
          If mlReCalcCnt(lcriI) = 0 Or bPriceExcpFlg = True Then
            '計算終了の時、データベースに保存
            mlReCalcCntBak(lcriI) = -2
            '一覧表の計算状況を更新
            GridVal.Item(lcriI + 1, 1) = "計算終了"
            '一覧表の背景色を設定（終了時 緑）
            SetGridBackColor(GridVal, lcriI + 1, 1, Color.Lime)
          Else
            '同一再計算状態を記録
            mlReCalcCntBak(lcriI) = mlReCalcCnt(lcriI)
            '一覧表の計算状況を更新
            GridVal.Item(lcriI + 1, 1) = "再計算"
          End If
          ' Column 3 shows the waiting count, or 0 once the table is finished.
          If mlReCalcCntBak(lcriI) > -2 Then
            '一覧表の未算出数を更新
            GridVal.Item(lcriI + 1, 3) = mlReCalcCntBak(lcriI)
          Else
            GridVal.Item(lcriI + 1, 3) = "0"
          End If
        End If
      Next lcriI

      'パス内のテーブル数を設定
      bCalcFlg = True
      ' Only unfinished tables add to the total; a table that just finished was already set to -2
      ' above.
      mlReCalcCntTotal = 0
      With GRIDVAL
        For lcriI = 0 To UBound(mlReCalcCntBak)
          '未計算再計算総数をカウント
          If mlReCalcCntBak(lcriI) > -2 Then
            mlReCalcCntTotal = mlReCalcCntTotal + mlReCalcCnt(lcriI)
          End If
        Next
        If .Rows.Count > 1 Then .Row = .Rows.Fixed
      End With
      '再計算すべき物がない場合計算を終了する
      If mlReCalcCntTotal = mlReCalcCntTotalBak Then
        ' Passes stop when the unresolved total equals the previous pass's total, including when
        ' both are 0. mlReCalcCntTotalBak is reset to 0 before the first pass.
        bCalcFlg = False
      Else
        mlReCalcCntTotalBak = mlReCalcCntTotal
      End If

      lOneRoop = lOneRoop + 1
    Loop

    '全て計算終了ステータスに変更
    With GRIDVAL
      ' Every row is shown finished after the loop, including tables that still had waiting
      ' components when the total stopped changing.
      For i = .Rows.Fixed To .Rows.Count - 1
        .Item(i, 1) = "計算終了"
        '一覧表の背景色を設定（終了時 緑）
        SetGridBackColor(GridVal, i, 1, Color.Lime)
      Next
    End With

    '2020/03/23 桁数増加の為終了後再読み込み▼ ここから
    frmMain.RefreshValList()
    '2020/03/23 桁数増加の為終了後再読み込み▲ ここまで
    gbNeedSave = True '変更有りフラグON
    MsgBox("複合単価の計算が終了しました", , "確認メッセージ")
    cmdCalc.Enabled = True
    cmdDel.Enabled = True
    cmdClose.Enabled = True
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
  End Sub
  '************************************************************************************************
  '* 機能      : 管理用テーブル名 取得処理
  '************************************************************************************************
  Private Sub GetTableNames()
    On Error Resume Next

    Dim lCnt As Integer

    '管理用テーブル名を列挙
    ReDim msTableName(3)
    ' The four fixed tables always come first, so their indexes 0 to 3 do not depend on what the
    ' database holds.
    msTableName(0) = "Val150"
    msTableName(1) = "Val190"
    msTableName(2) = "Val810"
    msTableName(3) = "Val800"
    lCnt = 4
    '2019/05/20 複合単価計算バグ修正 ここから
    Dim aTableNames() As String = gclsDbVal.GetDbTableNames() 'テーブル名の一覧を取得する。

    ' Other tables are appended in the order GetDbTableNames returns them; Like VAL### matches VAL
    ' followed by exactly three digits in upper case, and tables with no Code rows are skipped.
    For i As Integer = 0 To aTableNames.Length - 1
      Select Case aTableNames(i).ToUpper
        ' Names already listed above fall into this empty case so they are not added twice.
        Case "VAL150", "VAL190", "VAL810", "VAL800"
        Case Else
          If aTableNames(i).ToUpper Like "VAL###" Then
            If gclsDbVal.ExecuteScalarNum("SELECT COUNT([Code]) AS ValCount FROM " & aTableNames(i) & ";") <= 0 Then
              '何もしない（レコードがない場合次の処理へ）
            Else
              ' Grows the array one slot at a time; lCnt is the next free index.
              If UBound(msTableName) < lCnt Then ReDim Preserve msTableName(lCnt)
              msTableName(lCnt) = aTableNames(i)
              lCnt = lCnt + 1
            End If
          End If
      End Select

    Next
    '2019/05/20 複合単価計算バグ修正 ここまで

    '並び替え情報取得
    ReDim msTableNameS(UBound(msTableName))
    Dim sTable As String
    ' Display names come from Val_Ind or Val_IndD depending on geOyaType and are matched on the
    ' last three characters of each table name, e.g. Val810 looks up Code '810'.
    If geOyaType = genmOyaType.geMit Then
      sTable = "Val_Ind"
    Else
      sTable = "Val_IndD"
    End If


    Using dt As DataTable = gclsDbVal.DataTable("SELECT Code,Index FROM " & sTable)
      ' If the index table is empty or unreadable, msTableNameS keeps the empty strings from the
      ' ReDim.
      If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
        For lCnt = 0 To UBound(msTableName)
          Dim r() As DataRow = dt.Select("Code = '" & Strings.Right(msTableName(lCnt), 3) & "'")
          If Not r Is Nothing AndAlso r.Length > 0 Then
            msTableNameS(lCnt) = ThatsNull(r(0)("Index"))
          Else
            ' Tables without a matching index entry get the fixed label.
            msTableNameS(lCnt) = "基礎情報"
          End If
        Next
      End If
    End Using

    Exit Sub
  End Sub
  '************************************************************************************************
  '* 機能      : 指定された代価管理用テーブルの複合単価を計算し登録する
  '************************************************************************************************
  Private Function CalcTable(ByRef dtVal As DataTable, ByRef dtVals As DataTable, ByRef lTableCnt As Integer, sTableName As String) As Boolean
    On Error Resume Next

    ReDim msRecalcCode(2, 0)
    ReDim msNoPriceCode(0)
    ' The caches are reset per table, so msValSum only holds codes of the table being calculated.
    ReDim msValSum(1, 0)

    Dim i As Integer, k As Integer
    Dim lMaxVals As Integer
    Dim lNowPrgs As Integer, lPaerPrgs As Integer

    ' lMaxVals of 1 keeps the percentage division away from zero for an empty table.
    If dtVal.Rows.Count = 0 Then
      lMaxVals = 1
    Else
      lMaxVals = dtVal.Rows.Count
    End If

    k = 0
    lNowPrgs = 1

    '再計算進捗状況表示ルーチン 2013/12/05 start
    For i = 0 To dtVal.Rows.Count - 1
      ' Percentage of rows reached: with 250 rows the 3rd row gives Int(3 / 250 * 100) = 1, and
      ' the grid is redrawn only when this value changes.
      lPaerPrgs = Int(lNowPrgs / lMaxVals * 100)
      If k <> lPaerPrgs Then
        GridVal.Item(lTableCnt + 1, 1) = CStr(lPaerPrgs) & "%"
        GridVal.Refresh()
        ' Lets the window repaint and process messages during the long loop.
        System.Windows.Forms.Application.DoEvents()
        k = lPaerPrgs
      End If
      ' Each top-level row starts at depth 0; the return value is not used here because CalcVal
      ' writes ValPrice1 itself.
      mlValLevel = 0
      CalcVal(dtVal, dtVals, lTableCnt, "", ThatsNull(dtVal.Rows(i)("Code")), sTableName)
      lNowPrgs = lNowPrgs + 1
    Next
    '再計算進捗状況表示ルーチン 2013/12/05 end

    Exit Function
  End Function
  '************************************************************************************************
  '* 機能      : 指定された代価で構成される[複合単価]を計算し返す
  '************************************************************************************************
  Private Function CalcVal(ByRef dtVal As DataTable, ByRef dtVals As DataTable, ByRef lTableCnt As Integer, ByRef sParentCode As String, ByRef sTargetCode As String, sTableName As String) As Decimal
    On Error Resume Next

    ' Holds up to 41 components of one composite, at indexes 0 to 40.
    Dim typeValsLst(40) As typeVals
    ' layerOffsetsL maps a layer slot to the index of the component that receives that slot's
    ' computed amount; the Zappi arrays hold per-slot coefficients and, from slot 10, the
    ' component code bound to a slot.
    Dim layerOffsetsL(20) As Integer
    Dim layerOffsetQuantitiesD(20) As Decimal
    Dim layerOffsetCalcZappiD(20) As Decimal
    Dim layerOffsetCalcWarimasiD(20) As String

    Dim packageStandardPriceSum As Decimal '代価内パッケージ単価の集計用

    Dim i As Integer, h As Integer, l As Integer, j As Integer, k As Integer
    Dim csvDatas() As String
    Dim lValCodeN As Integer, m As Integer, lLayerTblMaxN As Integer
    Dim lWariCodeTmp As String = ""
    Dim s() As String
    Dim bFlg As Boolean
    ' Mode -1 (price already set) and modes 3 and 4 neither write nor cache anything, and the
    ' function returns 0 for them.
    Dim lExcMode As Integer  '0 = 計算できる 2 = 計算ループ終了 3 = 再計算 4 = いずれかの代価に単価が設定されていない
    ' Index 0 is the running total of the current auto-calculation round, index 1 the total of the
    ' previous round.
    Dim packageStandardSum(1) As Decimal
    Dim vQuite As Decimal
    Dim lv As Integer

    '複合単価用
    If Len(sParentCode) > 0 Then
      ' mlValLevel counts the nesting depth below the top-level row and is decremented when a
      ' nested call returns. Past 32 the row is handled like a special row (mode 2), which also ends cycles
      ' between composites.
      mlValLevel += 1 '複合単価を参照された場合カウントアップ
    Else
      mlValLevel = 0
    End If
    If Len(sTargetCode) > 0 Then
      CalcVal = 0
      '2017/06/26 再計算遅延解消 2017 start
      'スタートコードから目的のコードを探す

      For lv = 0 To dtVal.Rows.Count - 1 Step CInt(Math.Pow(dtVal.Rows.Count, 0.5))
        If ThatsNull(dtVal.Rows(lv)("Code")) > sTargetCode Then
          '開始場所決定
          If lv > 0 Then lv = lv - CInt(Math.Pow(dtVal.Rows.Count, 0.5))
          Exit For
        End If
      Next
      ' If no probe passed the target, the counter ends one step past the last probe (100 in the
      ' example) and is pulled back to the last block (90).
      If lv >= dtVal.Rows.Count - 1 Then
        lv = lv - CInt(Math.Pow(dtVal.Rows.Count, 0.5))
      End If

      ' Linear scan from the block start; lv is left on the matching row.
      For lv = lv To dtVal.Rows.Count - 1
        'コードがあった場合その代価を再計算の対象とする
        If ThatsNull(dtVal.Rows(lv)("Code")) = sTargetCode Then Exit For
        'TargetCodeまでループ
      Next
      If lv > dtVal.Rows.Count - 1 Then
        ' Falls back to a full scan when the block scan misses, and returns 0 when the code does
        ' not exist.
        For lv = 0 To dtVal.Rows.Count - 1
          'コードがあった場合その代価を再計算の対象とする
          If ThatsNull(dtVal.Rows(lv)("Code")) = sTargetCode Then Exit For
          'TargetCodeまでループ
        Next
        If lv > dtVal.Rows.Count - 1 Then '必要な複合単価がなた場合は抜ける
          Exit Function
        End If
      End If
      '2017/06/26 再計算遅延解消 2017 end
    End If

    '自動計算機能修正 2016/11/29 end
    If Len(ThatsNull(dtVal.Rows(lv)("Special"))) > 0 Then
      '特殊の場合処理無し
      lExcMode = 2
    ElseIf ThatsNullNum(dtVal.Rows(lv)("PackageStandardPrice"), 0) <> 0 Then
      ' ラインナップの場合は試算値を使うので処理をパス
      lExcMode = 2
      '自動計算機能修正 2016/11/28 end
    ElseIf mlValLevel > 32 Then
      '自動計算機能修正 2016/11/29 start
      lExcMode = 2
      '自動計算機能修正 2016/11/29 end
    ElseIf ThatsNullNum(dtVal.Rows(lv)("ValPrice1"), 0) <> 0 Then
      '既に複合単価が計算されている場合はその単価を返す
      lExcMode = -1
    Else
      '複合単価を構成する代価を抽出
      If Len(ThatsNull(dtVal.Rows(lv)("ReCode"))) = 0 Then
        ' Components are read from the row named by ReCode when it is set, otherwise from the
        ' row's own code.
        lWariCodeTmp = ThatsNull(dtVal.Rows(lv)("Code"))
      Else
        lWariCodeTmp = ThatsNull(dtVal.Rows(lv)("ReCode"))
      End If
      '全代価の自動計算係数を取り出し、合計してシーケンシャルの複合単価を求める
      ReDim layerOffsetCalcZappiD(20)
      'layerOffsetCalcZappiDはdtVal(コード表)より計算式を取得します
      s = Split(ThatsNull(dtVal.Rows(lv)("Zappi")), ",")
      ' Zappi is a comma list: the first ten entries are plain coefficients for slots 0 to 9, and
      ' each later entry is coefficient;code, so an 11th entry 8;0000002500 puts 8 in slot 10 and
      ' binds that slot to component 0000002500.
      For h = 0 To UBound(s)
        If h < 10 Then
          layerOffsetCalcZappiD(h) = ThatsNullNum(s(h), 0)
          layerOffsetCalcWarimasiD(h) = Format(h + 3, New String("0"c, 10)) '割増単価が存在しないことを知らせるために高い数値を設定
          ' lLayerTblMaxN ends as the last slot index read, which bounds the later slot loops.
          lLayerTblMaxN = h
        Else
          csvDatas = Split(s(h), ";")
          ' Entries without exactly one semicolon leave the slot's coefficient at 0 and its code
          ' empty.
          If UBound(csvDatas) = 1 Then
            layerOffsetCalcZappiD(h) = ThatsNullNum(csvDatas(0), 0)
            layerOffsetCalcWarimasiD(h) = csvDatas(1) '2代の単価
          End If
          lLayerTblMaxN = h
        End If
      Next

      '代価内SEQに当てはまる代価コードを模索10以降は任意指定とする
      Dim ivn As Integer
      '2017/06/26 再計算遅延解消 ▼ここから
      For ivn = 0 To dtVals.Rows.Count - 1 Step CInt(Math.Pow(dtVals.Rows.Count, 0.5))
        ' Same jump search over dtVals, ordered by ValCode then ID, but it stops at the first code
        ' not less than the target so the scan can land on the composite's first component row.
        If ThatsNull(dtVals.Rows(ivn)("ValCode")) >= lWariCodeTmp Then
          '開始場所決定
          If ivn > 0 Then ivn = ivn - CInt(Math.Pow(dtVals.Rows.Count, 0.5))
          Exit For
        End If
      Next

      If ivn >= dtVals.Rows.Count - 1 Then
        ivn = ivn - CInt(Math.Pow(dtVals.Rows.Count, 0.5))
      End If
      For ivn = ivn To dtVals.Rows.Count - 1
        If ThatsNull(dtVals.Rows(ivn)("ValCode")) = lWariCodeTmp Then Exit For
      Next
      lValCodeN = 0

      '代価HITする物が抽出される
      ReDim typeValsLst(40) 'バッファを一旦クリア
      ' Components are the consecutive rows sharing ValCode, and the first different ValCode ends
      ' the list; if the code was not found, ivn is past the end and nothing is collected.
      For l = ivn To dtVals.Rows.Count - 1 '2017/06/26 再計算遅延解消
        If ThatsNull(dtVals.Rows(l)("ValCode")) = lWariCodeTmp Then
          typeValsLst(lValCodeN).sCode = ThatsNull(dtVals.Rows(l)("Code")) '代価内代価コード
          typeValsLst(lValCodeN).sZappi = ThatsNull(dtVals.Rows(l)("Zappi"))
          typeValsLst(lValCodeN).cuQuantity = ThatsNullNum(dtVals.Rows(l)("Quantity"), 0)
          typeValsLst(lValCodeN).cuPrice = ThatsNullNum(dtVals.Rows(l)("Price1"), 0)
          ' Line amounts are truncated: quantity 0.3 at price 1234 gives Int(370.2) = 370.
          typeValsLst(lValCodeN).cuSum = Int(typeValsLst(lValCodeN).cuQuantity * typeValsLst(lValCodeN).cuPrice)
          typeValsLst(lValCodeN).lRecalcFlg = 0
          lValCodeN = lValCodeN + 1
        Else
          Exit For
        End If
      Next

      '計算できる
      bFlg = False   '自動計算用フラグ
      lExcMode = 0
      packageStandardPriceSum = 0
      '2017/06/26 再計算遅延解消 ▲ここまで

      packageStandardSum(0) = 0
      packageStandardSum(1) = 0
      ReDim layerOffsetsL(20)
      '代価中の複合単価のリンクフラグを取得
      For i = 0 To lValCodeN - 1
        ' Components with no amount yet that point into the same table are priced here, by
        ' recursion or from msValSum, before the scan below picks the mode.
        If typeValsLst(i).cuSum = 0 AndAlso typeValsLst(i).sCode > "0000002000" AndAlso Len(typeValsLst(i).sCode) > 15 Then
          If Strings.Left(typeValsLst(i).sCode, 3) = Strings.Right(msTableName(lTableCnt), 3) Then
            For k = 0 To UBound(msValSum, 2)
              ' k past the end of msValSum means the code has not been handled yet in this table.
              If msValSum(0, k) = typeValsLst(i).sCode Then Exit For
            Next
            '自動複合単価計算
            vQuite = 0
            If k > UBound(msValSum, 2) Then
              '所定の複合単価が計算されていない場合は、計算実施
              ' 循環して複合単価を再計算 2022/04/06 ここから
              vQuite = CalcVal(dtVal, dtVals, lTableCnt, ThatsNull(dtVal.Rows(lv)("Code")), typeValsLst(i).sCode, sTableName)
              mlValLevel -= 1
              ' 循環して複合単価を再計算 2022/04/06 ここまで
            Else
              ' An empty cached price marks a composite CalcVal gave up on, so this component
              ' stays at 0 and leads to mode 2 below.
              If Len(msValSum(1, k)) > 0 Then
                '既に複合単価が計算されている場合
                vQuite = ThatsNullNum(msValSum(1, k), 0)
              Else
                vQuite = 0
              End If
            End If
            'それぞれの金額を代入
            If vQuite > 0 Then
              ' Only a positive result replaces the price taken from the query.
              typeValsLst(i).cuPrice = vQuite
              typeValsLst(i).cuSum = Int(typeValsLst(i).cuQuantity * typeValsLst(i).cuPrice)
            End If
          End If
        End If
      Next i

      '代価中の複合単価のリンクフラグを取得
      For i = 0 To lValCodeN - 1
        ' The first component still without a price or quantity ends the scan: the same table gives mode 2, another table
        ' mode 3, and a code of 15 characters or fewer mode 4. Components after it are not
        ' examined.
        If (typeValsLst(i).cuPrice = 0 OrElse typeValsLst(i).cuQuantity = 0) AndAlso typeValsLst(i).sCode > "0000002000" Then
          If Len(typeValsLst(i).sCode) > 15 Then
            If Strings.Left(typeValsLst(i).sCode, 3) = Strings.Right(msTableName(lTableCnt), 3) Then
              lExcMode = 2
            Else
              lExcMode = 3
              'ルックアップテーブルに追加
              k = GetTableNum(typeValsLst(i).sCode)
              If k > -1 Then
                ' Only tables not yet finished count, since a finished table writes no further
                ' prices in later passes.
                If mlReCalcCntBak(k) <> -2 Then
                  mlReCalcCnt(lTableCnt) = mlReCalcCnt(lTableCnt) + 1
                  '2017/06/10 再計算の際二重にリンクされる事例を改善
                  If InStr(UCase(msReCalcTargetVal(lTableCnt)), Strings.Left(typeValsLst(i).sCode, 3)) = 0 Then
                    msReCalcTargetVal(lTableCnt) = msReCalcTargetVal(lTableCnt) & Strings.Left(typeValsLst(i).sCode, 3) & "|"
                    msReCalcTargetValS(lTableCnt) = msReCalcTargetValS(lTableCnt) & msTableNameS(GetTableNum(typeValsLst(i).sCode)) & ","
                    GridVal.Item(lTableCnt + 1, 2) = msReCalcTargetValS(lTableCnt)
                  End If
                End If
              End If

            End If
          Else
            '単価が設定されていない場合
            lExcMode = 4
          End If
          Exit For
        End If

        ' 代価の単価を取得する
        Select Case typeValsLst(i).sCode
          ' Codes up to 0000000002 are skipped; 0000000003 to 0000000011 occupy layer slots 0 to
          ' 8, e.g. 0000000005 goes to slot 2.
          Case Is <= "0000000002"
          Case Is <= "0000000011"
            layerOffsetsL(ThatsNullInt(typeValsLst(i).sCode) - 3) = i
            '自動計算用フラグを立てる
            If Len(typeValsLst(i).sZappi) > 0 Then
              bFlg = True
            End If
          Case Else
            ' A code bound to a slot by Zappi entry 10 or later is routed to that slot.
            For m = 10 To lLayerTblMaxN
              If typeValsLst(i).sCode = layerOffsetCalcWarimasiD(m) Then
                layerOffsetsL(m) = i '単価階層が存在する場合は優先的にその単価を採用する
                Exit For
              End If
            Next
            '自動計算係数が存在しない場合は単純に加算する
            If m > lLayerTblMaxN Then
              packageStandardPriceSum = packageStandardPriceSum + typeValsLst(i).cuSum
            End If
            '自動計算用フラグを立てる
            If Len(typeValsLst(i).sZappi) > 0 Then
              bFlg = True
            End If
        End Select
      Next

      '上記ループでは自動計算フラグが立っているがまだ計算していない動的代価を
      'ベースとなる単価要素に対しリンクしている場合。
      If bFlg = True AndAlso lExcMode = 0 Then
        '同じ物を求める数分ループ
        For i = 0 To lLayerTblMaxN
          ReDim layerOffsetQuantitiesD(20)
          'まず、ベースの単価の係数を抽出
          ' 代価内の単価要素の追加と、自動計算式も数量と計算する
          For j = 0 To 40
            ' Components are filled from index 0, so the first empty code marks the end of the
            ' list.
            If Len(typeValsLst(j).sCode) = 0 Then Exit For

            '自動計算係数列に値がある場合はそれを加算する
            If Len(typeValsLst(j).sZappi) > 0 Then
              csvDatas = Split(typeValsLst(j).sZappi, ",")
              For l = 0 To UBound(csvDatas)
                ' Zappi slot numbers are 1-based: an amount of 10000 with Zappi 1,3 and
                ' coefficients 5 and 10 in slots 0 and 2 adds 500 to slot 0 and 1000 to slot 2.
                m = CInt(csvDatas(l)) - 1
                layerOffsetQuantitiesD(m) = layerOffsetQuantitiesD(m) + typeValsLst(j).cuSum * layerOffsetCalcZappiD(m) * 0.01D
              Next
            End If
          Next
          '単価要素の自動計算式に数量をかけて各々の単価の計算式を求める
          For m = 0 To lLayerTblMaxN
            ' A slot is only written when its target component sits at an index above 0.
            If layerOffsetsL(m) > 0 Then
              typeValsLst(layerOffsetsL(m)).cuSum = layerOffsetQuantitiesD(m)
              packageStandardSum(0) = packageStandardSum(0) + layerOffsetQuantitiesD(m)
            End If
          Next
          ' Stops when a round's total equals the previous one; packageStandardSum(1) then holds
          ' the settled total.
          If packageStandardSum(0) = packageStandardSum(1) Then Exit For '変動がなければ抜ける
          packageStandardSum(1) = packageStandardSum(0)
          packageStandardSum(0) = 0
        Next i
        ' The 0.001 absorbs decimal residue before truncation, e.g. 1234.9995 becomes 1235.
        packageStandardSum(0) = Int(packageStandardSum(1) + 0.001D)
      End If
    End If
    If lExcMode = 0 AndAlso ThatsNullNum(dtVal.Rows(lv)("vQuite"), 0) <> 0 Then
      ' Price per unit is the truncated combined sum over vQuite: 15000 + 3000 over vQuite 7 gives
      ' Int(2571.43) = 2571.
      Dim cuValPrice As Decimal = Int((packageStandardPriceSum + packageStandardSum(0)) / ThatsNullNum(dtVal.Rows(lv)("vQuite"), 0) + 0.0001D)
      ' The price is written at once, so the component query of a later pass can read it through
      ' its linked-table join.
      gclsDbVal.Execute("UPDATE " & sTableName & " SET ValPrice1=" & cuValPrice & " WHERE Code='" & Replace(ThatsNull(dtVal.Rows(lv)("Code")), "'", "''") & "'")
      ' The cache grows by one column per handled code, which lets the recursion avoid computing a
      ' composite twice.
      ReDim Preserve msValSum(1, UBound(msValSum, 2) + 1)
      '2018/12/01 計算された物はここに返ってくる
      msValSum(0, UBound(msValSum, 2)) = ThatsNull(dtVal.Rows(lv)("Code"))
      msValSum(1, UBound(msValSum, 2)) = ThatsNull(cuValPrice)
      CalcVal = msValSum(1, UBound(msValSum, 2))
    ElseIf lExcMode = 2 Then
      ReDim Preserve msValSum(1, UBound(msValSum, 2) + 1)
      ' Codes CalcVal gave up on are cached with an empty price, so a later reference neither
      ' recurses again nor counts as priced.
      msValSum(0, UBound(msValSum, 2)) = sTargetCode
      msValSum(1, UBound(msValSum, 2)) = ""
      CalcVal = 0
    End If

    Exit Function
  End Function

  '************************************************************************************************
  '* 機能      : 閉じる ボタン クリック時処理
  '************************************************************************************************
  Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
    On Error Resume Next

    ' Setting DialogResult closes the dialog when it was shown modally.
    DialogResult = System.Windows.Forms.DialogResult.Cancel
  End Sub

  '************************************************************************************************
  '* 機能      : 複合単価 削除 処理
  '************************************************************************************************
  Private Sub cmdDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDel.Click
    On Error Resume Next

    Dim lcriI As Integer

    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    cmdCalc.Enabled = False
    cmdDel.Enabled = False
    cmdClose.Enabled = False
    ' The table list is read again, so every table GetTableNames finds is cleared.
    GetTableNames()

    With GridVal
      .Rows.Count = .Rows.Fixed
      For lcriI = 0 To UBound(msTableName)
        ' Each row is added marked as in progress and set to done right after its UPDATE.
        .AddItem(msTableNameS(lcriI) & vbTab & "削除中...")
        gclsDbVal.Execute("UPDATE " & msTableName(lcriI) & " SET ValPrice1 = Null WHERE 1;")
        .Item(lcriI + .Rows.Fixed, 1) = "削除終了"
      Next
      If .Rows.Count > 1 Then .Row = .Rows.Fixed
    End With

    ' The main window's list is reloaded so it no longer shows the cleared prices.
    frmMain.RefreshValList()
    gbNeedSave = True '変更有りフラグON
    MsgBox("複合単価の削除が終了しました", , "確認メッセージ")
    cmdCalc.Enabled = True
    cmdDel.Enabled = True
    cmdClose.Enabled = True
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
  End Sub

  '************************************************************************************************
  '* 機能      : 単価作成 フォーム ロード時処理
  '************************************************************************************************
  Private Sub dlgCalcPrice_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    On Error Resume Next

    With gridVal
      .Item(0, 0) = "計算項目"
      .Item(0, 1) = "計算状況"
      .Item(0, 2) = "リンク先"
      .Item(0, 3) = "未計算数"
      .Cols(0).TextAlignFixed = TextAlignEnum.CenterCenter
      .Cols(1).TextAlignFixed = TextAlignEnum.CenterCenter
      .Cols(2).TextAlignFixed = TextAlignEnum.CenterCenter
      .Cols(3).TextAlignFixed = TextAlignEnum.CenterCenter
      .Cols(1).TextAlign = TextAlignEnum.CenterCenter

      ' Columns 0 and 2 take two sixths of the grid width and column 1 one sixth; column 3 is only
      ' 2 units wide, so the count written there is barely visible.
      .Cols(0).Width = CInt(.Width / 6) * 2
      .Cols(1).Width = CInt(.Width / 6)
      .Cols(2).Width = CInt(.Width / 6) * 2
      .Cols(3).Width = 2
    End With

    Exit Sub
  End Sub

  '************************************************************************************************
  '* 機能      : 散在代価の件数分ループし複合単価計算
  '************************************************************************************************
  Private Function GetTableNum(ByVal sValCode As String) As Integer
    On Error Resume Next

    Dim i As Integer

    GetTableNum = -1
    ' A value that is not six characters is turned into a table name from its first three
    ' characters, e.g. a component code starting 190 gives VAL190; six-character values are
    ' compared as given.
    If Len(sValCode) <> 6 Then sValCode = "VAL" & Strings.Left(sValCode, 3)
    For i = 0 To UBound(msTableName)
      ' Table names are upper-cased before comparing because their case varies; the result stays
      ' -1 when none matches.
      If msTableName(i).ToString().ToUpper = sValCode Then '20200121 断面詳細の際大文字小文字が混在するため、小文字にて判定できなかった。
        GetTableNum = i
        Exit For
      End If
    Next
    Exit Function

  End Function
End Class
