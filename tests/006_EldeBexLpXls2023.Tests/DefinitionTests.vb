''' <summary>
''' Each definition converts a small workbook in its layout into PdfStreamHead through the host (ClassXls.XlsToMdb with
''' the definition ID): the row named is written under its ReportId (2 cover, 4 breakdown).
''' </summary>
Public Class DefinitionTests

    <Theory>
    <InlineData("9020009", 4, "舗装工", "工事数量総括表!3,0=舗装工|||ﾚﾍﾞﾙ 4", "工事数量総括表!3,1=10", "工事数量総括表!3,2=m2")>
    <InlineData("9082191", 4, "舗装工", "本工事費内訳書!4,0=舗装工", "本工事費内訳書!5,1=10", "本工事費内訳書!5,2=m2", "本工事費内訳書!7,0=直接工事費計")>
    <InlineData("9170001", 4, "道路改良工事", "内訳表!3,0= 道路改良工事", "内訳表!3,1=1", "内訳表!3,2=式", "内訳表!5,0=   直接工事費計")>
    <InlineData("9400001", 4, "道路改良工事", "内訳表!3,0= 道路改良工事", "内訳表!3,1=1", "内訳表!3,2=式", "内訳表!5,0=   直接工事費計")>
    <InlineData("9210001", 2, "県道改良工事", "設計書鏡!1,4=県道改良工事")>
    <InlineData("9270008", 4, "舗装工", "積算書（金抜）!5,1=府道改良工事", "積算書（金抜）!92,0=6", "積算書（金抜）!92,6=舗装工", "積算書（金抜）!95,28=m2")>
    <InlineData("9270009", 4, "舗装工", "金抜設計書!92,1=舗装工", "金抜設計書!95,28=m2", "金抜設計書!95,22=10")>
    <InlineData("9271401", 4, "直接工事費", "経費計算!3,2=直接工事費", "経費計算!4,4=式", "経費計算!4,6=1")>
    <InlineData("9271402", 4, "直接工事費", "費目!2,1=直接工事費", "費目!3,3=式", "費目!3,5=1", "費目!9,0=x")>
    <InlineData("9271403", 4, "舗装工", "本工事!5,2=舗装工", "本工事!5,5=m2", "本工事!5,4=10", "本工事!9,0=x")>
    <InlineData("9271404", 4, "舗装工", "本工事!5,2=舗装工", "本工事!5,5=m2", "本工事!5,4=10", "本工事!9,0=x")>
    <InlineData("9271405", 4, "舗装工", "金抜設計書!2,1=＊＊本工事費＊＊", "金抜設計書!6,0=6", "金抜設計書!6,6=舗装工", "金抜設計書!9,28=m2")>
    <InlineData("9320009", 2, "県道改良工事", "総括情報表!17,29=県道改良工事")>
    <InlineData("9330002", 2, "県道 改良工事", "見積参考資料!8,12=県道", "見積参考資料!13,12=改良工事")>
    <InlineData("9440001", 4, "舗装工", "ESTIMA!0,0=費目・工種・施工名称など", "ESTIMA!1,6=舗装工", "ESTIMA!1,7=10", "ESTIMA!1,8=m2", "ESTIMA!2,0=直接工事費")>
    <InlineData("9440001", 4, "舗装工", "ESTIMA!0,0=費目・工種・施工名称など", "ESTIMA!1,6=舗装工", "ESTIMA!1,7=10", "ESTIMA!1,8=m2")>
    <InlineData("9440002", 4, "舗装工", "内訳書!0,1=工事区分・工種・種別", "内訳書!1,1=　　　　　　　　舗装工", "内訳書!1,3=10", "内訳書!1,4=m2", "内訳書!3,1=x")>
    <InlineData("9990001", 4, "舗装工", "本工事費表!2,2=        舗装工", "本工事費表!2,4=10", "本工事費表!2,5=m2", "本工事費表!4,2=直接工事費計")>
    Sub ConvertsTheDefinitionsLayout(defId As String, reportId As Integer, name As String, ParamArray cells() As String)
        Dim dt = Convert(Book(TempDir() & "a.xls", cells), defId)
        Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) CInt(r("ReportId")) = reportId AndAlso CInt(r("LineNo")) > -1 AndAlso r("HNAME").ToString = name)
    End Sub

    ''' <summary>Okayama pattern 1 opens the sibling books named by its suffixes: the given name need not exist.</summary>
    <Fact>
    Sub ReadsTheSiblingBooks()
        Dim d As String = TempDir()
        Book(d & "工事(設計図書).xls", "工事内訳表!3,8=舗装工", "工事内訳表!5,19=m2", "工事内訳表!5,18=10", "工事内訳表!7,0=直接工事費")
        Dim got = Lines(Convert(d & "工事(見積参考資料).xls", "9330001"))
        Assert.Contains("4 1 1 1|舗装工||m2|10|0|0", got)
    End Sub

    ''' <summary>
    ''' Sakai pattern 2 (joined by its XlsToMdb entry): a 内訳書 sheet gives a table head (ReportId 6, LineNo 0) and a line
    ''' whose 代価表 reference "第1-00-UOP-001号代価表" is encoded per segment (1,000,120,001, type 7); the head takes name,
    ''' spec and unit from the 費目 line that refers to it (第3号内訳書, UPDATE … INNER JOIN in SetMdbStreamHeadUpperStand).
    ''' A 費目 line's 代価表 reference is encoded the same way, and a 代価表 sheet's closing 諸雑費 is one of its lines.
    ''' </summary>
    <Fact>
    Sub EncodesTheAnalysisReference()
        Dim got = Lines(Convert(Book(TempDir() & "a.xls", "費目!2,1=舗装工", "費目!2,2=車道部", "費目!3,3=式", "費目!3,5=1", "費目!3,12=第3号内訳書参照", "費目!9,0=x",
            "内訳書!1,9=内訳書", "内訳書!1,2=3", "内訳書!3,4=舗装", "内訳書!4,21=1", "内訳書!4,22=m2",
            "内訳書!7,4=表層", "内訳書!8,11=m2", "内訳書!7,13=120", "内訳書!8,20=第1-00-UOP-001号代価表参照", "内訳書!12,0=x",
            "費目!4,1=表層工", "費目!5,3=m2", "費目!5,5=100", "費目!5,12=第1-00-UOP-001号代価表参照",
            "代価表!1,9=代価表", "代価表!1,2=1-00-UOP-001", "代価表!2,4=表層工", "代価表!8,4=型枠", "代価表!10,4=諸雑費", "代価表!10,11=式", "代価表!9,13=1"), "9271402"))
        Assert.Contains("6 1 0 2|舗装工|車道部|式|1|3|6", got)
        Assert.Contains("6 1 1 2|表層||m2|120|1000120001|7", got)
        Assert.Contains("4 1 2 1|表層工||m2|100|1000120001|7", got)
        Assert.Contains("7 1 2 2|諸雑費||式|1|0|0", got)
    End Sub

    ''' <summary>9210001: the cover (設計書鏡) is one 式 of the work named in its cell (1,4).</summary>
    <Fact>
    Sub SavesTheCoverAsOneLumpSum()
        Assert.Contains("2 1 0 0|県道改良工事||式|1|0|0", Lines(Convert(Book(TempDir() & "a.xls", "設計書鏡!1,4=県道改良工事"), "9210001")))
    End Sub

    ''' <summary>9400001's 明細書: the first table is page 1, and the blank rows of its page are no lines.</summary>
    <Fact>
    Sub ReadsTheDetailSheet()
        Dim got = Lines(Convert(Book(TempDir() & "a.xls", "明細書!0,0=明細　第1号", "明細書!0,2=擁壁工 10 m当り", "明細書!3,0=         型枠", "明細書!3,1=5", "明細書!3,2=m2", "明細書!6,9=x"), "9400001"))
        Assert.Equal({"5 1 0 1|擁壁工||m|10|1|5", "5 1 1 1|型枠||m2|5|0|0"}, got.Where(Function(l) l.StartsWith("5 1 ")))
    End Sub

    ''' <summary>
    ''' 9271401's 経費計算 in 32-row pages (3 header rows, two-row entries, one blank row below): the second page's
    ''' entry is page 2 and its header rows are no lines.
    ''' </summary>
    <Fact>
    Sub ReadsTheOverheadSheetsSecondPage()
        Dim got = Lines(Convert(Book(TempDir() & "a.xls", "経費計算!0,2=経費計算書", "経費計算!2,2=名称", "経費計算!3,2=直接工事費", "経費計算!4,4=式", "経費計算!4,6=1",
            "経費計算!32,2=経費計算書", "経費計算!34,2=名称", "経費計算!35,2=現場管理費", "経費計算!36,4=式", "経費計算!36,6=1"), "9271401"))
        Assert.Equal({"4 1 1 1|直接工事費||式|1|0|0", "4 1 15 2|現場管理費||式|1|0|0"}, got.Where(Function(l) l.StartsWith("4 1 ")))
    End Sub

    <Fact>
    Sub ConvertsTheCsv()
        Dim f As String = TempDir() & "a.csv"
        IO.File.WriteAllText(f, "工事区分・工種・種別・細別,,,,,," & vbCrLf & "道路改良,,,,,," & vbCrLf & ",,,,,," & vbCrLf & ",,,,,," & vbCrLf &
            "   舗装工,,,,,," & vbCrLf & ",,,,,," & vbCrLf & ",,m2,,10,," & vbCrLf & "直接工事費,,,,,," & vbCrLf, Text.Encoding.GetEncoding("shift_jis"))
        Dim got = Lines(Convert(f, "1010013"))
        Assert.Contains("4 1 3 1|舗装工||m2|10|1|6", got)
    End Sub
End Class
