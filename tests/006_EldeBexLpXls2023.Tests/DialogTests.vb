''' <summary>The definition dialog (書式ファイルの選択) and the choice of books (解析する設計書の選択).</summary>
Public Class DialogTests

    ''' <summary>OK returns folder + file ID and saves them in LandSetting.xml; the next dialog opens on them; Cancel cancels.</summary>
    <Fact>
    Sub ChoosesADefinitionAndRemembersIt()
        Dim d As String = TempDir()
        Dim xml As String = Settings(d)
        PutXmlSetting(xml, "XlsDefOption", "XlsEtcLoad", "9990001")
        gsAppPath = d
        InitDefList()
        Using frm As New FormDefOpen
            frm.Show()
            Dim folder = CType(frm.Controls("gridFolder"), C1FlexGrid), file = CType(frm.Controls("gridFile"), C1FlexGrid)
            Assert.True(folder.FindRow("999", 1, 0, True, True, False) > 0)
            folder.Row = folder.FindRow("927", 1, 0, True, True, False)
            file.Row = file.FindRow("1402", 1, 0, True, True, False)
            CType(frm.Controls("cmdOK"), Button).PerformClick()
            Assert.Equal("9271402", frm.DefId)
            Assert.False(frm.Cancel)
        End Using
        Assert.Equal("1402", GetXmlSettingStr(xml, "XlsDefOption", "XlsDefFile"))
        Using frm As New FormDefOpen
            frm.Show()
            Dim file = CType(frm.Controls("gridFile"), C1FlexGrid)
            Assert.Equal("堺市 土木関連", file.Item(file.Row, "FileName"))
            CType(frm.Controls("cmdCancel"), Button).PerformClick()
            Assert.True(frm.Cancel)
            Assert.Equal("", frm.DefId)
        End Using
    End Sub

    ''' <summary>
    ''' Two books in one file with automatic selection (flag 1): the .ini beside the file becomes the .xml, AutoStart skips
    ''' the dialog and the ticked book is handled as the code does (its rows are deleted); the other stays.
    ''' </summary>
    <Fact>
    Sub HandlesTheTickedBook()
        Dim d As String = TempDir()
        IO.File.WriteAllText(d & "a.ini", "[MultiBook]" & vbCrLf & "AutoStart=TRUE" & vbCrLf & "Checked=""内訳表 - 1つ目""" & vbCrLf, Text.Encoding.GetEncoding("shift_jis"))
        Dim f As String = Book(d & "a.xls", "内訳表!3,0= 道路改良工事", "内訳表!3,1=1", "内訳表!3,2=式", "内訳表!4,0=   直接工事費計",
            "内訳表!5,0=   工事費計", "内訳表!6,0= 舗装工事", "内訳表!6,1=1", "内訳表!6,2=式")
        Dim names = Convert(f, "9170001", 1).Rows.Cast(Of DataRow).Where(Function(r) CInt(r("ReportId")) = 4).Select(Function(r) r("HNAME").ToString)
        Assert.Equal({"舗装工事"}, names)
        Assert.Equal("内訳表 - 1つ目", GetXmlSettingStr(d & "a.xml", "MultiBook", "Checked"))
    End Sub

    ''' <summary>An unknown definition ID returns 999 and leaves the work tables emptied.</summary>
    <Fact>
    Sub RejectsAnUnknownDefinition()
        Assert.Equal(0, Convert(Book(TempDir() & "a.xls", "内訳表!3,0= 道路改良工事"), "9999999", 0, 999).Rows.Count)
    End Sub
End Class
