''' <summary>
''' 特殊代価ライブラリ(007)の使用例：親アプリの役をして ClassSpecialB.ShowForm を呼び、作成された積算コードを表示する。
''' 使い方: LpSpeExample.exe 特殊コード [積算コード] [自動計算条件] [上書き前の積算コード] [帳票用自動計算条件] [STAFF] [DEFAULT]
''' データベースは実行ファイルの横の File\2023年度\LpVal.mdb・LpCri.mdb、File\LpSet.mdb・LpWork.mdb。
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("使い方: LpSpeExample.exe 特殊コード [積算コード] [自動計算条件] [上書き前の積算コード] [帳票用自動計算条件] [STAFF] [DEFAULT]")
            Return 1
        End If
        ' Optional positional arguments default to empty text when they are absent.
        Dim sSpeCode As String = args(0)
        Dim sValCode As String = If(args.Length > 1, args(1), "")
        Dim sAutoCalc As String = If(args.Length > 2, args(2), "")
        Dim sBeforeVal As String = If(args.Length > 3, args(3), "")
        Dim sBookAutoCalc As String = If(args.Length > 4, args(4), "")

        Dim sFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "File")
        Dim sYear As String = IO.Path.Combine(sFile, "2023年度")

        ' This calls the module's own CreateObject below, which searches the DLLs next to the
        ' executable. Because spe is Object, the property sets and calls on it are late-bound.
        Dim spe As Object = CreateObject("clsSpe_NET.clsSpe")
        spe.LpValPath = IO.Path.Combine(sYear, "LpVal.mdb")
        spe.LpCriPath = IO.Path.Combine(sYear, "LpCri.mdb")
        spe.LpSetPath = IO.Path.Combine(sFile, "LpSet.mdb")
        spe.LpWorkPath = IO.Path.Combine(sFile, "LpWork.mdb")
        ' This is true only when the sixth argument is exactly "STAFF".
        spe.StaffMode = (args.Length > 5 AndAlso args(5) = "STAFF")
        If args.Length > 6 AndAlso args(6) = "DEFAULT" Then   ' 閉じる前、開いている画面の既定の履歴を作る
            ' The handler casts spe to ClassSpecialB, so that cast fails unless the created object
            ' is of that type. The handler captures sSpeCode and sValCode and calls
            ' MakeDefaultHistory when Progress reports the closing text.
            AddHandler CType(spe, EldeBex.LpSpe2023b.ClassSpecialB).Progress, Sub(sender, e) If e.Progress = "終了しています..." Then spe.MakeDefaultHistory(sSpeCode, sValCode)
        End If
        ' Every column is typed Object, so Fill can store values of any type in it.
        spe.DataTableUsedCri = NewTable("Code,cName,cStand,cUnit,UsedPrice1,UsedPrice2,UsedPrice3,UsedPrice4,EntPrice1,EntPrice2,CriKind," &
            "FactChk,FUsedPrice1,FUsedPrice2,FUsedPrice3,FUsedPrice4,ProvideChk,SUsedPrice1,SUsedPrice2,SUsedPrice3,SUsedPrice4," &
            "ZandoChk,ZUsedPrice1,ZUsedPrice2,ZUsedPrice3,ZUsedPrice4")
        spe.DataTableValCode = NewTable("Code,vName,vStand,vStand2,vQuite,vUnit")
        spe.DataTableValSave = NewTable("ValCode,Code,ID,Quantity1")
        If sBeforeVal <> "" Then   ' 上書き前の代価表：LpVal の Val###・Val###s の行と、その行が使う単価（LpCri の Cri）・代価（Val###）
            Dim db As Object = CreateObject("EldeBex.LpSpe2023b.ClassHandleDatabase")
            Dim dbCri As Object = CreateObject("EldeBex.LpSpe2023b.ClassHandleDatabase")
            db.ConnectionPath = IO.Path.Combine(sYear, "LpVal.mdb")
            dbCri.ConnectionPath = IO.Path.Combine(sYear, "LpCri.mdb")
            ' The table name is "Val" plus the first three characters of the code. For a code
            ' starting with "123", rows come from Val123 here and from Val123s on the next line.
            SelectRows(db, spe.DataTableValCode, "SELECT Code,vName,vStand,vStand2,vQuite,vUnit FROM Val" & Left(sBeforeVal, 3) & " WHERE Code=?", sBeforeVal)
            SelectRows(db, spe.DataTableValSave, "SELECT ValCode,Code,ID,Quantity AS Quantity1 FROM Val" & Left(sBeforeVal, 3) & "s WHERE ValCode=?", sBeforeVal)
            ' Each saved row is routed by the length of its Code. A code shorter than 16
            ' characters is looked up in Cri, and a longer one in the Val table named by its first
            ' three characters.
            For Each dr As DataRow In spe.DataTableValSave.Rows
                Dim sCode As String = dr("Code").ToString
                If sCode.Length < 16 Then
                    ' Only Price1 is read, as UsedPrice1. The other price columns stay null.
                    SelectRows(dbCri, spe.DataTableUsedCri, "SELECT Code,cName,cStand,cUnit,Price1 AS UsedPrice1 FROM Cri WHERE Code=?", sCode)
                Else
                    SelectRows(db, spe.DataTableValCode, "SELECT Code,vName,vStand,vStand2,vQuite,vUnit FROM Val" & Left(sCode, 3) & " WHERE Code=?", sCode)
                End If
            Next
            dbCri.ConnectionDispose()
            db.ConnectionDispose()
        End If

        Application.EnableVisualStyles()
        Using frmParent As New Form
            frmParent.Show()   ' 親アプリの主画面の代わり（表示して渡す）
            Dim sNewCode As String = spe.ShowForm(sSpeCode, sValCode, frmParent, sAutoCalc, "", 0, sBeforeVal, sBookAutoCalc)
            Console.WriteLine(sNewCode)
            Dim dtUsed As DataTable = spe.DataTableUsedCri
            For Each dr As DataRow In dtUsed.Rows
                Console.WriteLine(vbTab & dr("Code").ToString & vbTab & dr("cName").ToString & vbTab & dr("UsedPrice1").ToString)
            Next
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' COM の無い所での CreateObject：実行ファイルの横の DLL から ProgId 属性（または完全名）が合うクラスを作る
    ''' </summary>
    Private Function CreateObject(ByVal sProgId As String) As Object
        ' The first exported type whose ProgId, or full name, equals sProgId is created. If
        ' several DLLs contain a match, the one found first depends on the order GetFiles returns.
        For Each sDll As String In IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll")
            Dim asm As Reflection.Assembly
            Try
                ' The Try/Catch surrounds the load, the type scan and the instance creation. An
                ' exception from any of them skips the rest of that DLL, and the search goes on
                ' with the next one.
                asm = Reflection.Assembly.LoadFrom(sDll)
                For Each t As Type In asm.GetExportedTypes()
                    Dim attr = CType(Attribute.GetCustomAttribute(t, GetType(Runtime.InteropServices.ProgIdAttribute)), Runtime.InteropServices.ProgIdAttribute)
                    If (attr IsNot Nothing AndAlso attr.Value = sProgId) OrElse t.FullName = sProgId Then Return Activator.CreateInstance(t)
                Next
            Catch ex As Exception
            End Try
        Next
        ' This is reached only when no DLL produced an instance.
        Throw New Exception("クラスが見つかりません: " & sProgId)
    End Function

    ''' <summary>親アプリが渡すメモリー上の表（列は ClassSpecialB が読み書きするもの）</summary>
    Private Function NewTable(ByVal sColumns As String) As DataTable
        Dim dt As New DataTable
        ' The list is split on commas only, so "Code, cName" would create a column named " cName"
        ' with a leading space.
        For Each sCol As String In sColumns.Split(","c)
            dt.Columns.Add(sCol, GetType(Object))
        Next
        Return dt
    End Function

    ''' <summary>SQL（値はパラメータ）の行を表 dt に足す</summary>
    Private Sub SelectRows(ByVal db As Object, ByVal dt As DataTable, ByVal sSql As String, ByVal sValue As String)
        Dim con As Object = Nothing
        Dim da As Object = db.DataAdapter(sSql, con)
        da.SelectCommand.Parameters.AddWithValue("Code", sValue)
        ' Fill adds the rows that match sValue to any rows already in dt, so repeated calls keep
        ' adding to the same table.
        da.Fill(dt)
    End Sub

End Module
