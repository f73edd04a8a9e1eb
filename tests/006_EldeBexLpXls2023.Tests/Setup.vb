<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Work databases built from the shipped File/LpWork.sql, small .xls workbooks made with NPOI, and a run of
''' ClassXls as the host does it, in a temporary folder.
''' </summary>
Friend Module Setup

    ''' <summary>The shipped settings file copied into dir.</summary>
    Friend Function Settings(dir As String) As String
        File.Copy(Path.Combine(RepoRoot, "LandSetting.xml"), dir & "LandSetting.xml")
        Return dir & "LandSetting.xml"
    End Function

    ''' <summary>A work database LpWork.mdb in dir, from the shipped script.</summary>
    Friend Function WorkDb(dir As String) As String
        Dim mdb As String = dir & "LpWork.mdb"
        Exec(mdb, File.ReadAllText(Path.Combine(RepoRoot, "File", "LpWork.sql")))
        Return mdb
    End Function

    ''' <summary>A .xls workbook; each cell is "Sheet!row,col=text" (0-based; sheets in order of first use).</summary>
    Friend Function Book(file As String, ParamArray cells() As String) As String
        Dim wb As New HSSFWorkbook
        For Each c As String In cells
            Dim sheetName As String = c.Substring(0, c.IndexOf("!"))
            Dim rc() As String = c.Substring(sheetName.Length + 1, c.IndexOf("=") - sheetName.Length - 1).Split(","c)
            Dim sh = If(wb.GetSheet(sheetName), wb.CreateSheet(sheetName))
            Dim r = If(sh.GetRow(CInt(rc(0))), sh.CreateRow(CInt(rc(0))))
            r.CreateCell(CInt(rc(1))).SetCellValue(c.Substring(c.IndexOf("=") + 1).Replace("|", vbLf))
        Next
        Using fs As New FileStream(file, FileMode.Create)
            wb.Write(fs)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Converts file as the host does (the example program LpXlsExample.exe: New ClassXls, XlsToMdb/CsvToMdb with the
    ''' definition ID and flags) into a fresh work database, and returns the rows written.
    ''' </summary>
    Friend Function Convert(file As String, defId As String, Optional flags As Integer = 0, Optional result As Integer = 0) As DataTable
        Dim mdb As String = WorkDb(Path.GetDirectoryName(file) & "/")
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LpXlsExample.exe")
        Using p As Process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" ""{2}"" {3} {4}", exe, file, mdb, defId, flags)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(60000) Then p.Kill() : p.WaitForExit()
            Assert.Equal(result And &HFF, p.ExitCode)
        End Using
        Return Rows(mdb)
    End Function

    ''' <summary>
    ''' Converts file in this process as the example does (New ClassXls, XlsToMdb over a parent form, so its dialogs
    ''' run modally for the harness to answer) into a fresh work database LpWork.mdb beside it. Message boxes are
    ''' answered OK and added to said: here LandSetting.xml is not beside the program (the test host), as they tell.
    ''' </summary>
    Friend Function ConvertHere(file As String, defPath As String, Optional said As List(Of String) = Nothing) As ClassXls
        Dim xls As New ClassXls With {.MLAppPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"}
        Using ui As New Ui, frmParent As New Form
            xls.XlsToMdb(file, WorkDb(Path.GetDirectoryName(file) & "/"), defPath, 0, frmParent)
            said?.AddRange(ui.Messages)
        End Using
        StopWaiting()
        Return xls
    End Function

    ''' <summary>
    ''' Runs act on the definition dialog once its Load has ended. In this process its Load says LandSetting.xml is
    ''' missing, and while that message is up the dialog already shows but its buttons do not click.
    ''' </summary>
    Friend Sub WhenDefOpenReady(act As Action(Of FormDefOpen))
        WhenShown(Of FormDefOpen)(Sub(frm)
                                      If Application.OpenForms.Cast(Of Form)().Any(Function(m) m.GetType().Name = "MessageBoxForm") Then WhenDefOpenReady(act) Else act(frm)
                                  End Sub)
    End Sub

    Friend Function Rows(mdb As String) As DataTable
        Dim dt As New DataTable
        Using con As New SqliteConnection("Data Source=" & mdb), da As New SqliteDataAdapter("SELECT * FROM PdfStreamHead ORDER BY rowid", con)
            da.Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>The rows as "ReportId ReportNo LineNo PageNo|name|stand|unit|qty|code|type" lines.</summary>
    Friend Function Lines(dt As DataTable) As String()
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", {r("ReportId") & " " & r("ReportNo") & " " & r("LineNo") & " " & r("PageNo"),
            r("HNAME").ToString, r("HSTAND").ToString, r("HUNIT").ToString, r("QUANTITY1").ToString, r("USERCODE").ToString, r("USERCODETYPE").ToString})).ToArray()
    End Function
End Module
