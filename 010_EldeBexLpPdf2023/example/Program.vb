''' <summary>
''' 設計書PDF読込ライブラリ(010)の使用例：親アプリの役をして ClassPdf.PdfToMdb を呼び、DataHead の行を表示する。
''' 使い方: LpPdfExample.exe 設計書.pdf 書式.def [1=XMLの自動応答を使う]
''' CMap は実行ファイルの横の Utility\Cmap\ から読む（MLAppPath）。
''' </summary>
Module Program

    ''' <summary>
    ''' WithEvents lets mclsPdf_Progress below receive the Progress events that the library raises
    ''' while PdfToMdb runs.
    ''' </summary>
    Private WithEvents mclsPdf As EldeBex.LpPdf2023.ClassPdf

    <STAThread>
    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("使い方: LpPdfExample.exe 設計書.pdf 書式.def [1]")
            Return 1
        End If
        Dim sAppPath As String = AppDomain.CurrentDomain.BaseDirectory
        ' BaseDirectory is checked for a trailing separator before it is handed on as MLAppPath.
        If Not sAppPath.EndsWith("\") AndAlso Not sAppPath.EndsWith("/") Then sAppPath &= "\"

        Application.EnableVisualStyles()
        mclsPdf = New EldeBex.LpPdf2023.ClassPdf
        mclsPdf.ProcInitialize()
        mclsPdf.MLAppPath = sAppPath
        Using frmParent As New Form
            ' 親アプリの主画面の代わり（ダイアログは親の中央に出る）。
            frmParent.Bounds = Screen.PrimaryScreen.WorkingArea
            frmParent.Show()
            ' Both paths are made absolute and Val turns the optional third argument into a
            ' number, so "1" gives 1 while a missing or non-numeric argument such as "yes" gives
            ' 0.
            mclsPdf.PdfToMdb(IO.Path.GetFullPath(args(0)), IO.Path.GetFullPath(args(1)), IO.Path.GetTempPath(), If(args.Length > 2, CInt(Val(args(2))), 0), frmParent)
        End Using
        ' DataHead is read after the parent form has been disposed, so its rows come from the
        ' library object, not the form.
        For Each dr As DataRow In mclsPdf.DataHead.Rows
            ' ToString turns a DBNull cell into an empty string, so a row with null columns still
            ' prints one tab-separated line.
            Console.WriteLine(String.Join(vbTab, {dr("ReportId"), dr("ReportNo"), dr("LineNo"), dr("PageNo"), dr("hName"), dr("hStand"), dr("Quantity1"), dr("hUnit")}.Select(Function(o) o.ToString())))
        Next
        mclsPdf.ProcTerminate()
        Return 0
    End Function

    Private Sub mclsPdf_Progress(ByVal sender As Object, ByVal e As EldeBex.LpPdf2023.ClassPdf.ProgressEventArgs) Handles mclsPdf.Progress
        Console.Error.WriteLine(e.ProcName & " " & e.Message & " " & e.Per & "%")
    End Sub

End Module
