''' <summary>
''' 見積書Excel読込ライブラリ(006)の使用例：親アプリの役をして ClassXls.XlsToMdb（.csv なら CsvToMdb）を呼び、
''' 作業DB の PdfStreamHead に書かれた行を表示する。
''' 使い方: LpXlsExample.exe 設計書.xls 作業DB.mdb [書式ID(例 9170001、省略で書式ファイルの選択)] [1=XMLの自動選択を使う]
''' 作業DB は File\LpWork.mdb（PdfStreamHead/PdfStreamTj を持つ）の写しを渡す。
''' </summary>
Module Program

    ''' <summary>
    ''' WithEvents lets mclsXls_Progress receive the Progress events that the converter raises while
    ''' XlsToMdb or CsvToMdb is running.
    ''' </summary>
    Private WithEvents mclsXls As EldeBex.LpXls2023.ClassXls

    <STAThread>
    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("使い方: LpXlsExample.exe 設計書.xls 作業DB.mdb [書式ID] [1]")
            Return 1
        End If
        Dim sAppPath As String = AppDomain.CurrentDomain.BaseDirectory
        ' Adds a trailing separator to the base directory before it is passed to MLAppPath, unless
        ' it already ends in a backslash or slash.
        If Not sAppPath.EndsWith("\") AndAlso Not sAppPath.EndsWith("/") Then sAppPath &= "\"
        Dim sFile As String = IO.Path.GetFullPath(args(0))
        Dim sDb As String = IO.Path.GetFullPath(args(1))
        Dim sDefId As String = If(args.Length > 2, args(2), "")
        ' Val reads the leading number, so "1" gives 1 and "x" gives 0. A missing fourth argument
        ' also gives 0.
        Dim lFlg As Integer = If(args.Length > 3, CInt(Val(args(3))), 0)
        Dim lRet As Integer

        Application.EnableVisualStyles()
        mclsXls = New EldeBex.LpXls2023.ClassXls
        mclsXls.MLAppPath = sAppPath
        Using frmParent As New Form
            ' 親アプリの主画面の代わり（ダイアログは親の中央に出る）。
            frmParent.Bounds = Screen.PrimaryScreen.WorkingArea
            ' The extension check ignores case, so both "a.CSV" and "a.csv" go to CsvToMdb. Every
            ' other name goes to XlsToMdb.
            If sFile.EndsWith(".csv", StringComparison.OrdinalIgnoreCase) Then
                lRet = mclsXls.CsvToMdb(sFile, sDb, sDefId, lFlg, frmParent)
            Else
                lRet = mclsXls.XlsToMdb(sFile, sDb, sDefId, lFlg, frmParent)
            End If
        End Using
        Console.Error.WriteLine("戻り値 " & lRet & " Cancel=" & mclsXls.Cancel & " ConvertPackageName=" & mclsXls.ConvertPackageName & " ConvertSpecialName=" & mclsXls.ConvertSpecialName)
        ' The exit codes are 1 for a usage error and 2 for a cancel, in which case PdfStreamHead
        ' is not read. Otherwise the converter's own return value is used.
        If mclsXls.Cancel Then Return 2

        ' 親アプリは変換後に作業DB の PdfStreamHead を読む。
        Using con As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sDb)
            con.Open()
            Using cmd = con.CreateCommand()
                cmd.CommandText = "SELECT ReportId, ReportNo, LineNo, PageNo, LEVEL0, LEVEL1, LEVEL2, LEVEL3, HNAME, HSTAND, HUNIT, QUANTITY1, USERCODE, USERCODETYPE FROM PdfStreamHead ORDER BY rowid"
                Using rd = cmd.ExecuteReader()
                    While rd.Read()
                        Dim aValues(rd.FieldCount - 1) As Object
                        rd.GetValues(aValues)
                        ' Null values print as empty text, and line feeds become "/", so each
                        ' record stays on one tab-separated line.
                        Console.WriteLine(String.Join(vbTab, aValues.Select(Function(o) If(o Is Nothing OrElse IsDBNull(o), "", Replace(o.ToString(), vbLf, "/")))))
                    End While
                End Using
            End Using
        End Using
        Return lRet
    End Function

    ''' <summary>
    ''' Progress goes to standard error, so standard output holds only the PdfStreamHead rows.
    ''' </summary>
    Private Sub mclsXls_Progress(ByVal sender As Object, ByVal e As EldeBex.LpXls2023.ClassXls.ProgressEventArgs) Handles mclsXls.Progress
        Console.Error.WriteLine(e.ProcName & " " & e.Message & " " & e.Percent & "%")
    End Sub

End Module
