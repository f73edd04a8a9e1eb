''' <summary>The definition dialog (書式ファイルの選択) and the choice of books (解析する設計書の選択).</summary>
Public Class DialogTests

    ''' <summary>From the host without a definition ID: OK converts the definition chosen in the dialog; Cancel (or Esc) cancels.</summary>
    <Fact>
    Sub ChoosesADefinition()
        Dim f As String = Book(TempDir() & "a.xls", "内訳表!3,0= 道路改良工事", "内訳表!3,1=1", "内訳表!3,2=式", "内訳表!5,0=   直接工事費計")
        WhenDefOpenReady(Sub(frm) Choose(frm, "917", "0001"))
        Assert.False(ConvertHere(f, "").Cancel)
        Assert.Contains(Rows(Path.GetDirectoryName(f) & "/LpWork.mdb").Rows.Cast(Of DataRow), Function(r) r("HNAME").ToString = "道路改良工事")
        WhenDefOpenReady(Sub(frm) Ctl(Of Button)(frm, "cmdCancel").PerformClick())
        Assert.True(ConvertHere(TempDir() & "b.xls", "").Cancel)
        Dim said As New List(Of String)
        WhenDefOpenReady(Sub(frm)
                             GetType(Form).GetMethod("ProcessDialogKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {Keys.Escape})
                             If frm.DialogResult = DialogResult.None Then Ctl(Of Button)(frm, "cmdCancel").PerformClick()
                         End Sub)
        Assert.True(ConvertHere(TempDir() & "c.xls", "", said).Cancel)
        Assert.DoesNotContain("ヘルプファイル(BookDef.chm)が見つかりません。", said)
    End Sub

    ''' <summary>
    ''' With LandSetting.xml beside the program, the dialog (shown modally as ClassXls shows it) lists 9990001 when
    ''' XlsEtcLoad names it, OK saves the choice and the next dialog opens on it.
    ''' </summary>
    <Fact>
    Sub RemembersTheChosenDefinition()
        gsAppPath = TempDir()
        Dim reopened As String = Nothing
        PutXmlSetting(Settings(gsAppPath), "XlsDefOption", "XlsEtcLoad", "9990001")
        InitDefList()
        WhenShown(Of FormDefOpen)(Sub(frm) Choose(frm, "999", "0001"))
        Using frm As New FormDefOpen
            frm.ShowDialog()
        End Using
        WhenShown(Of FormDefOpen)(Sub(frm)
                                      Dim folder = Ctl(Of C1FlexGrid)(frm, "gridFolder"), file = Ctl(Of C1FlexGrid)(frm, "gridFile")
                                      reopened = CStr(folder.Item(folder.Row, "FolderId")) & CStr(file.Item(file.Row, "FileId"))
                                      Ctl(Of Button)(frm, "cmdCancel").PerformClick()
                                  End Sub)
        Using frm As New FormDefOpen
            frm.ShowDialog()
        End Using
        Assert.Equal("9990001", reopened)
    End Sub

    ''' <summary>Its help button tells that the help file is missing and leaves the dialog open.</summary>
    <Fact>
    Sub StaysOpenAfterItsHelp()
        Dim said As New List(Of String), stayed As Boolean
        WhenDefOpenReady(Sub(frm)
                             Ctl(Of Button)(frm, "cmdHelp").PerformClick()
                             WhenDefOpenReady(Sub(again)
                                                  stayed = True
                                                  Ctl(Of Button)(again, "cmdCancel").PerformClick()
                                              End Sub)
                         End Sub)
        ConvertHere(TempDir() & "a.xls", "", said)
        Assert.Contains("ヘルプファイル(BookDef.chm)が見つかりません。", said)
        Assert.True(stayed)
    End Sub

    ''' <summary>
    ''' Two books of 内訳表 in one workbook (a 直接工事費計 … 工事費計 gap between them), the first using 明細 第1号: the
    ''' book ticked in the dialog is taken in with the 明細 it uses, the other book is left out.
    ''' </summary>
    <Fact>
    Sub TakesTheTickedBook()
        Dim f As String = Book(TempDir() & "a.xls", "内訳表!3,0= 道路改良工事", "内訳表!3,1=1", "内訳表!3,2=式", "内訳表!3,5=|明細　第1号表", "内訳表!4,0=   直接工事費計",
            "内訳表!5,0=   工事費計", "内訳表!6,0= 舗装工事", "内訳表!6,1=1", "内訳表!6,2=式",
            "明細書!0,0=明細　第1号", "明細書!0,2=擁壁工 10 m当り", "明細書!3,0=         型枠", "明細書!3,1=5", "明細書!3,2=m2")
        WhenShown(Of FormCheckMultipleBook)(Sub(frm)
                                                Dim head = Ctl(Of C1FlexGrid)(frm, "gridHead")
                                                head.SetCellCheck(head.FindRow("内訳表 - 1つ目", 1, 2, True, True, False), 0, CheckEnum.Checked)
                                                Ctl(Of Button)(frm, "cmdOK").PerformClick()
                                            End Sub)
        ConvertHere(f, "9170001")
        Dim names = Rows(Path.GetDirectoryName(f) & "/LpWork.mdb").Rows.Cast(Of DataRow).Where(Function(r) CInt(r("LineNo")) > -1).Select(Function(r) r("HNAME").ToString)
        Assert.Equal({"道路改良工事", "擁壁工", "型枠"}, names)
    End Sub

    ''' <summary>
    ''' Two books in one file with automatic selection (flag 1): the .ini beside the file becomes the .xml, AutoStart skips
    ''' the dialog and the ticked book is taken in; the other's rows are deleted.
    ''' </summary>
    <Fact>
    Sub HandlesTheTickedBook()
        Dim d As String = TempDir()
        IO.File.WriteAllText(d & "a.ini", "[MultiBook]" & vbCrLf & "AutoStart=TRUE" & vbCrLf & "Checked=""内訳表 - 1つ目""" & vbCrLf, Text.Encoding.GetEncoding("shift_jis"))
        Dim f As String = Book(d & "a.xls", "内訳表!3,0= 道路改良工事", "内訳表!3,1=1", "内訳表!3,2=式", "内訳表!4,0=   直接工事費計",
            "内訳表!5,0=   工事費計", "内訳表!6,0= 舗装工事", "内訳表!6,1=1", "内訳表!6,2=式")
        Dim names = Convert(f, "9170001", 1).Rows.Cast(Of DataRow).Where(Function(r) CInt(r("ReportId")) = 4).Select(Function(r) r("HNAME").ToString)
        Assert.Equal({"道路改良工事"}, names)
        Assert.Equal("内訳表 - 1つ目", GetXmlSettingStr(d & "a.xml", "MultiBook", "Checked"))
    End Sub

    ''' <summary>Two books without automatic selection: the choice of books shows over the host's window, and its OK
    ''' gives that window back.</summary>
    <Fact>
    Sub ChoiceOfBooksGivesTheHostItsWindowBack()
        Dim d As String = TempDir()
        Dim f As String = Book(d & "a.xls", "内訳表!3,0= 道路改良工事", "内訳表!3,1=1", "内訳表!3,2=式", "内訳表!4,0=   直接工事費計",
            "内訳表!5,0=   工事費計", "内訳表!6,0= 舗装工事", "内訳表!6,1=1", "内訳表!6,2=式")
        Dim shown As Boolean
        WhenShown(Of FormCheckMultipleBook)(Sub(frm)
                                                 shown = True
                                                 Dim g = Ctl(Of C1FlexGrid)(frm, "gridHead")
                                                 g.SetCellCheck(g.Rows.Fixed, 0, CheckEnum.Checked)
                                                 Ctl(Of Button)(frm, "cmdOK").PerformClick()
                                             End Sub)
        ' My.Application describes the library's folder (where LandSetting.xml is), not the test host's.
        GetType(ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Global.EldeBex.LpXls2023.My.MyProject.Application, New ApplicationServices.AssemblyInfo(GetType(ClassXls).Assembly))
        Using host As New Form
            host.Show()
            Dim xls As New ClassXls With {.MLAppPath = AppDomain.CurrentDomain.BaseDirectory}
            xls.XlsToMdb(f, WorkDb(d), "9170001", 0, host)
            Assert.True(shown)
            Assert.True(host.Enabled)
        End Using
    End Sub

    ''' <summary>An unknown definition ID returns 999 and leaves the work tables emptied.</summary>
    <Fact>
    Sub RejectsAnUnknownDefinition()
        Assert.Equal(0, Convert(Book(TempDir() & "a.xls", "内訳表!3,0= 道路改良工事"), "9999999", 0, 999).Rows.Count)
    End Sub

    ''' <summary>Picks folder and file in the definition dialog and presses OK.</summary>
    Private Sub Choose(frm As FormDefOpen, folderId As String, fileId As String)
        Dim folder = Ctl(Of C1FlexGrid)(frm, "gridFolder"), file = Ctl(Of C1FlexGrid)(frm, "gridFile")
        folder.Row = folder.FindRow(folderId, 1, 0, True, True, False)
        file.Row = file.FindRow(fileId, 1, 0, True, True, False)
        Ctl(Of Button)(frm, "cmdOK").PerformClick()
    End Sub
End Class
