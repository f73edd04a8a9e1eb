<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs ClassPdf.PdfToMdb as the host does, on PDFs the tests write, with the shipped definition
''' file (Pdf\Utiwake.def) or a variant of it. Dialogs are answered by a timer that looks at
''' the open forms while the library's modal loop runs.
''' </summary>
Public Class PdfTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test gets its own folder. Finalize
    ''' removes it.
    ''' </summary>
    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "lppdf" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The timer in Convert adds message box texts and the names of unanswered forms here. The list
    ''' is never cleared, so it spans every Convert call in one test.
    ''' </summary>
    Private ReadOnly mMessages As New List(Of String)
    ''' <summary>
    ''' Each row holds a name, a standard, a quantity, a unit and a fifth value. FormSpecial spreads
    ''' its price by the fifth value: 100 and 80.
    ''' </summary>
    Private Shared ReadOnly RowsA()() As String = {New String() {"コンクリート", "18-8-40", "12.5", "m3", "100"}, New String() {"型枠", "普通", "30", "m2", "80"}}

    ''' <summary>
    ''' Writes doc.pdf and doc.def into mDir, with the definition changed by defEdit when one is
    ''' given. Passing cls reuses that instance, as a host reading a second document would.
    ''' PdfToMdb's modal loop keeps pumping messages, so the WinForms timer's ticks run on the UI
    ''' thread and answer dialogs while the call is still running.
    ''' </summary>
    Private Function Convert(pdf() As Byte, Optional defEdit As Func(Of String, String) = Nothing, Optional flag As Integer = 0,
                             Optional answer As Action(Of Form) = Nothing, Optional setup As Action(Of ClassPdf) = Nothing,
                             Optional host As Form = Nothing, Optional cls As ClassPdf = Nothing) As ClassPdf
        Directory.CreateDirectory(mDir)
        Dim sPdf As String = Path.Combine(mDir, "doc.pdf"), sDef As String = Path.Combine(mDir, "doc.def")
        File.WriteAllBytes(sPdf, pdf)
        Dim sRule As String = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "Pdf", "Utiwake.def"))
        File.WriteAllText(sDef, If(defEdit Is Nothing, sRule, defEdit(sRule)))
        ' In a single-line If, every statement after the colon belongs to Then, so ProcInitialize
        ' runs only for a new instance.
        If cls Is Nothing Then cls = New ClassPdf : cls.ProcInitialize()
        ' MLAppPath is the test output folder ending in a slash, where the shipped Pdf folder
        ' lies.
        cls.MLAppPath = AppContext.BaseDirectory.TrimEnd("/"c) & "/"
        If setup IsNot Nothing Then setup(cls)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   ' OpenForms is copied first, because answering a form can close
                                   ' it and change the collection during the loop.
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       ' Hidden forms and the host are skipped, so each tick deals
                                       ' only with dialogs that are showing.
                                       If Not f.Visible OrElse f Is host Then Continue For
                                       If f.GetType().Name = "MessageBoxForm" Then
                                           ' The private field msgbox_text holds the message text
                                           ' when it exists; otherwise the form's caption is
                                           ' recorded.
                                           Dim fi As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                           mMessages.Add(If(fi Is Nothing, f.Text, CStr(fi.GetValue(f))))
                                           ' The click is posted with BeginInvoke, so it runs
                                           ' after this handler returns, not inside the loop.
                                           f.BeginInvoke(Sub() f.Controls.OfType(Of Button)().First().PerformClick())
                                       ElseIf answer IsNot Nothing Then
                                           answer(f)
                                       Else
                                           ' A dialog with no answer is recorded and hidden. The
                                           ' test then fails on mMessages instead of waiting on
                                           ' the modal dialog.
                                           mMessages.Add("unexpected " & f.Name)
                                           f.Hide()
                                       End If
                                   Next
                               End Sub
            t.Start()
            cls.PdfToMdb(sPdf, sDef, mDir, flag, host)
        End Using
        Return cls
    End Function

    Private Shared Function Col(cls As ClassPdf, name As String) As String()
        ' Only rows with LineNo above 0 are table lines. They are ordered by page, report and
        ' line.
        Return cls.DataHead.Select("LineNo>0", "PageNo,ReportNo,LineNo").Select(Function(r) CStr(r(name))).ToArray()
    End Function

    ''' <summary>Variant of the rules that asks the page range and reads a report only on the pages asked.</summary>
    Private Shared Function AskPage(s As String) As String
        ' Replace changes every occurrence. ASKANALYZEPAGE is added to the ROUNDTJY=2 line, and
        ' each PROC_INSTR is followed by PROC_ISANALYZEPAGE and PROC_AND. Each such condition then
        ' also needs the page to lie in the range asked.
        Return s.Replace("ROUNDTJY=2", "ROUNDTJY=2" & vbTab & "ASKANALYZEPAGE").Replace("PROC_INSTR", "PROC_INSTR" & vbLf & vbTab & vbTab & vbTab & vbTab & "PROC_ISANALYZEPAGE" & vbLf & vbTab & vbTab & vbTab & vbTab & "PROC_AND")
    End Function

    ''' <summary>Variant of the rules that splits the pages into books at each heading with 工事.</summary>
    Private Shared Function Books(s As String) As String
        ' Adds a BODYDELIMITER block at the end of the rules. Its condition is text containing 工事,
        ' and its value is CONST_BODYDELIMITER_HEADTOP.
        Return s & vbTab & vbTab & "BODYDELIMITER" & vbLf & vbTab & vbTab & vbTab & "JOKEN" & vbLf & vbTab & vbTab & vbTab & vbTab & "VALUE_TEXT" & vbLf &
               vbTab & vbTab & vbTab & vbTab & "STR_'工事'" & vbLf & vbTab & vbTab & vbTab & vbTab & "PROC_INSTR" & vbLf & vbTab & vbTab & vbTab & "VALUE" & vbLf &
               vbTab & vbTab & vbTab & vbTab & "CONST_BODYDELIMITER_HEADTOP" & vbLf
    End Function

    ''' <summary>Variant of the rules that asks special prices (FormSpecial), with the unit column read as TEMP1.</summary>
    Private Shared Function Special(s As String) As String
        ' Puts a SPECIAL block before BODYINFO. It then appends a copy of the rules from the first
        ' HUNIT on, with HUNIT renamed TEMP1 and the text 410,500 changed to 500,560.
        Return s.Replace(vbTab & "BODYINFO", vbTab & vbTab & "SPECIAL" & vbLf & vbTab & vbTab & vbTab & "VALUE" & vbLf & vbTab & vbTab & vbTab & vbTab & "CONST_SPECIAL_KokudokoutuusyouT" & vbLf & vbTab & "BODYINFO") &
               s.Substring(s.IndexOf(vbTab & vbTab & "HUNIT")).Replace("HUNIT", "TEMP1").Replace("410,500", "500,560")
    End Function

    Private Shared Function TwoPages() As Byte()
        ' Each page has a heading row (a 工事 name, quantity 1, unit 式) and one table row, so each
        ' page forms one book.
        Return TestPdf.Build({TestPdf.UtiwakePage({"A工事", "", "1", "式"}, RowsA(0)), TestPdf.UtiwakePage({"B工事", "", "1", "式"}, RowsA(1))})
    End Function

    <Theory>
    <InlineData("")>
    <InlineData("flate")>
    <InlineData("rc4")>
    <InlineData("aes")>
    <InlineData("tounicode")>
    <InlineData("differences")>
    <InlineData("rc4 literal id")>
    Public Sub PdfToMdb_ReadsTheTableRowsByTheRules(kind As String)
        ' Positionally, the second argument is compression, used for flate. The third is the
        ' cipher, which rc4 literal id also uses. Whatever the encoding, the same two rows must be
        ' read with no message.
        Dim cls = Convert(TestPdf.Build({TestPdf.UtiwakePage(RowsA)}, kind = "flate", If(kind = "rc4" Or kind = "aes", kind, If(kind = "rc4 literal id", "rc4", "")), toUnicode:=kind = "tounicode",
                                        differences:=kind = "differences", idLiteral:=kind = "rc4 literal id"))
        Assert.Equal({"コンクリート", "型枠"}, Col(cls, "hName"))
        Assert.Equal({"18-8-40", "普通"}, Col(cls, "hStand"))
        Assert.Equal({12.5D, 30D}, cls.DataHead.Select("LineNo>0", "LineNo").Select(Function(r) CDec(r("Quantity1"))).ToArray())
        Assert.Equal({"m3", "m2"}, Col(cls, "hUnit"))
        Assert.Empty(mMessages)
    End Sub

    <Fact>
    Public Sub PdfToMdb_ReadsALastPageWithoutTheTotalLineToItsEnd()
        Dim page2 = TestPdf.UtiwakePage(RowsA(1))
        ' Removing the page's last item drops the 合計 line. The row above it must still be read, up
        ' to the end of the page.
        page2.RemoveAt(page2.Count - 1)   ' no 合計 on the last page
        Dim cls = Convert(TestPdf.Build({TestPdf.UtiwakePage(RowsA(0)), page2}))
        Assert.Equal({"コンクリート", "型枠"}, Col(cls, "hName"))
    End Sub

    <Fact>
    Public Sub AskAnalyzePage_RefusesABeginPageBelowOneThenReadsOnlyTheRangeAsked()
        ' n counts the openings of the dialog. The first gives begin page 0 and is refused with
        ' one message; the second gives 2 to 2.
        Dim n As Integer = 0
        Dim okShown As Boolean
        Dim cls = Convert(TwoPages(), AddressOf AskPage, answer:=Sub(f)
                                                                    Dim a = DirectCast(f, FormAskAnalyzePage)
                                                                    n += 1
                                                                    ' The OK button must lie inside the client area, so
                                                                    ' the dialog is large enough to show it.
                                                                    okShown = a.ClientRectangle.Contains(a.cmdOK.Bounds)
                                                                    a.txtBegin.Text = If(n = 1, "0", "2")
                                                                    a.txtEnd.Text = "2"
                                                                    f.BeginInvoke(Sub() a.cmdOK.PerformClick())
                                                                End Sub)
        Assert.True(okShown)
        Assert.Equal({"開始ページにマイナスの値は設定できません"}, mMessages)
        ' Only page 2 is read: its heading B工事 and the row 型枠.
        Assert.Equal({"B工事", "型枠"}, Col(cls, "hName"))
    End Sub

    <Theory>
    <InlineData("FormAskAnalyzePage")>
    <InlineData("FormCheckMultipleBook")>
    <InlineData("FormSpecial")>
    <InlineData("FormSpecial", True)>
    Public Sub Dialog_GivesTheHostItsWindowBack(dialog As String, Optional closeBox As Boolean = False)
        ' The host is shown and passed to PdfToMdb. Whichever dialog runs, and however it closes,
        ' the host must be enabled afterwards.
        Using host As New Form
            host.Show()
            Dim pdf As Byte() = If(dialog = "FormSpecial", TestPdf.Build({TestPdf.UtiwakePage(RowsA)}), TwoPages())
            Dim rules As New Dictionary(Of String, Func(Of String, String)) From {{"FormAskAnalyzePage", AddressOf AskPage}, {"FormCheckMultipleBook", AddressOf Books}, {"FormSpecial", AddressOf Special}}
            Dim shown As New List(Of String)
            Dim cls = Convert(pdf, rules(dialog), answer:=Sub(f)
                                            shown.Add(f.GetType().Name)
                                            Dim book = TryCast(f, FormCheckMultipleBook)
                                            ' The last book is checked before OK; otherwise the
                                            ' book dialog refuses OK, as the next test shows.
                                            If book IsNot Nothing Then book.vsgHead.Select(book.vsgHead.Rows.Count - 1, 0) : book.vsgHead.StartEditing()
                                            Dim ok As Button = CType(f.Controls.Find("cmdOK", True).Single(), Button)
                                            ' Price1 is set to 5000 and the dialog is closed by
                                            ' its close box. Both prices must come out 0, so
                                            ' closing that way discards the entry.
                                            If closeBox Then DirectCast(f, FormSpecial).GridList.Rows(1)("Price1") = "5000"   ' the close box clears it
                                            f.BeginInvoke(Sub() If closeBox Then f.Close() Else ok.PerformClick())
                                        End Sub, host:=host)
            ' Distinct is used because one dialog may be seen on several ticks before its posted
            ' click runs.
            Assert.Equal({dialog}, shown.Distinct())
            If closeBox Then Assert.Equal({"0", "0"}, Col(cls, "Price1"))
            Assert.True(host.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CheckMultipleBook_WantsOneBookCheckedAndDropsTheUncheckedOne()
        Dim n As Integer = 0, busy As Boolean
        Dim okShown As Boolean
        Dim cls = Convert(TwoPages(), AddressOf Books,
                          answer:=Sub(f)
                                      Dim m = DirectCast(f, FormCheckMultipleBook)
                                      ' busy skips ticks that come before the posted click has
                                      ' run. Each opening is counted once.
                                      If busy Then Return   ' the last click (and its message box) not yet done
                                      busy = True
                                      n += 1
                                      okShown = m.ClientRectangle.Contains(m.cmdOK.Bounds)
                                      ' The first OK, with no book checked, gives the refusal
                                      ' message. The second opening checks the last book, and any
                                      ' later opening is only hidden.
                                      If n = 2 Then m.vsgHead.Select(m.vsgHead.Rows.Count - 1, 0) : m.vsgHead.StartEditing()   ' a check box cell toggles
                                      f.BeginInvoke(Sub()
                                                        If n > 2 Then m.Hide() Else m.cmdOK.PerformClick()
                                                        busy = False
                                                    End Sub)
                                  End Sub)
        Assert.True(okShown)
        Assert.Equal({"取り込む内訳書を上表から選択してください"}, mMessages)
        Assert.Equal({"B工事", "型枠"}, Col(cls, "hName"))
    End Sub

    <Fact>
    Public Sub CheckMultipleBook_AHeadEndNextRowEndsTheBookWithItsPage()
        ' With HEADENDNEXT, only 型枠 is left. The book now ends with its page, and the marked
        ' heading rows are dropped too.
        Dim cls = Convert(TwoPages(), Function(s) Books(s).Replace("HEADTOP", "HEADENDNEXT"),
                          answer:=Sub(f)
                                      Dim m = DirectCast(f, FormCheckMultipleBook)
                                      m.vsgHead.Select(m.vsgHead.Rows.Count - 1, 0) : m.vsgHead.StartEditing()
                                      f.BeginInvoke(Sub() m.cmdOK.PerformClick())
                                  End Sub)
        Assert.Equal({"型枠"}, Col(cls, "hName"))   ' the marked rows themselves go
    End Sub

    <Fact>
    Public Sub FormSpecial_TakesNumbersOnlyAndSpreadsThePriceByRatio()
        Dim bRefused As Boolean
        Dim cls = Convert(TestPdf.Build({TestPdf.UtiwakePage(RowsA)}),
                          AddressOf Special,
                          answer:=Sub(f)
                                      Dim sp = DirectCast(f, FormSpecial)
                                      ' Typing abc must make FinishEditing return False. 5000 is
                                      ' then accepted.
                                      sp.cmdShowStand.PerformClick()
                                      sp.GridList.StartEditing()
                                      sp.GridList.Editor.Text = "abc"
                                      bRefused = Not sp.GridList.FinishEditing()
                                      sp.GridList.Editor.Text = "5000"
                                      sp.GridList.FinishEditing()
                                      f.BeginInvoke(Sub() sp.cmdOK.PerformClick())
                                  End Sub)
        Assert.True(bRefused)
        ' The second price follows the ratio of the fifth values: 5000 × 80 / 100 = 4000.
        Assert.Equal({5000D, 4000D}, cls.DataHead.Select("LineNo>0", "LineNo").Select(Function(r) CDec(r("Price1"))).ToArray())
    End Sub

    <Fact>
    Public Sub XmlAutoAnswer_FromTheIniBesideThePdfSkipsTheDialog()
        Directory.CreateDirectory(mDir)
        ' Convert gets no answer here, so any dialog would show up in mMessages as unexpected. The
        ' ini beside the PDF, with flag 1, gives page 2 to 2 without asking, and doc.xml is
        ' written.
        File.WriteAllLines(Path.Combine(mDir, "doc.ini"), {"[AnalyzePage]", "AutoStart=True", "AnalyzePageBegin=2", "AnalyzePageEnd=2"})
        Dim cls = Convert(TwoPages(), AddressOf AskPage, flag:=1)
        Assert.Empty(mMessages)
        Assert.True(File.Exists(Path.Combine(mDir, "doc.xml")))
        Assert.Equal({"B工事", "型枠"}, Col(cls, "hName"))
    End Sub

    <Fact>
    Public Sub OutputStreamAndOutputLine_DumpTheContentAndKeepTheLines()
        ' The second Build argument turns on compression. OutputStream writes Stream.txt under
        ' AppPath, and OutputLine keeps the stroked lines in DataTj.
        Dim cls = Convert(TestPdf.Build({TestPdf.UtiwakePage(RowsA)}, True), setup:=Sub(c)
                                                                                  c.OutputStream = True
                                                                                  c.OutputLine = True
                                                                              End Sub)
        Dim sDump As String = File.ReadAllText(Path.Combine(cls.AppPath.TrimEnd("\"c), "Stream.txt"))
        Assert.Contains("P.1", sDump)
        Assert.Contains("/F1 10 Tf", sDump)
        Dim line = cls.DataTj.Select("Operator='S'").Single()
        ' The table's rule line is stroked from (50,105) to (500,105).
        Assert.Equal({50D, 105D, 500D, 105D}, {line("X1"), line("Y1"), line("X2"), line("Y2")}.Select(Function(v) CDec(v)).ToArray())
    End Sub

    <Fact>
    Public Sub ContentEndingRightAfterItsLastOperator_KeepsThatOperator()
        Dim s As String = Encoding.GetEncoding(28591).GetString(TestPdf.Build({TestPdf.UtiwakePage(RowsA)}))
        ' Code page 28591 maps each byte to one character and back, so the PDF bytes round-trip.
        ' One space is added and one line feed removed, keeping the length and offsets. The
        ' content then ends right at S.
        s = s.Replace("l S" & vbLf & vbLf & "endstream", "l  S" & vbLf & "endstream")   ' the same length, nothing after S
        Dim cls = Convert(Encoding.GetEncoding(28591).GetBytes(s), setup:=Sub(c) c.OutputLine = True)
        Assert.Single(cls.DataTj.Select("Operator='S'"))
    End Sub

    <Fact>
    Public Sub OutputLine_TurnsALineDrawnUnderARotatedMatrix()
        ' the page turned a quarter: user (700,545)-(700,95) is page (50,700)-(500,700)
        Dim cls = Convert(TestPdf.Build({TestPdf.UtiwakePage(RowsA)}, lines:="q 0 1 -1 0 595 0 cm 700 545 m 700 95 l S Q" & vbLf),
                          setup:=Sub(c) c.OutputLine = True)
        ' Y1<>105 leaves out the table's own rule line, which the dump test shows at Y 105.
        Dim line = cls.DataTj.Select("Operator='S' AND Y1<>105").Single()
        Assert.Equal({50D, 142D, 500D, 142D}, {line("X1"), line("Y1"), line("X2"), line("Y2")}.Select(Function(v) CDec(v)).ToArray())
    End Sub

    <Fact>
    Public Sub EncryptedWithAUserPassword_IsRefusedWithAMessage()
        ' With a user password the document must be refused with one message and no operators
        ' read.
        Dim cls = Convert(TestPdf.Build({TestPdf.UtiwakePage(RowsA)}, crypt:="rc4", userPass:="pw"))
        Assert.Equal({"このPDF文書は暗号化されているため解析できません。"}, mMessages)
        Assert.Equal(0, cls.DataTj.Rows.Count)
    End Sub

    <Fact>
    Public Sub DocumentTheRulesDoNotKnow_GivesTheMismatchMessage()
        ' Renaming '内訳書' in the rules means the test PDF no longer matches the definition.
        Dim cls = Convert(TestPdf.Build({TestPdf.UtiwakePage(RowsA)}), Function(s) s.Replace("'内訳書'", "'明細書'"))
        Assert.Equal({"書式ファイルで定義されている情報と一致しなかったため、" & vbNewLine & "変換できませんでした。"}, mMessages)
        Assert.Equal(0, cls.DataHead.Select("LineNo>0").Length)
        ' mMessages is not cleared. Single proves the second, matching document added no message
        ' of its own.
        Convert(TestPdf.Build({TestPdf.UtiwakePage(RowsA)}), cls:=cls)   ' the host's next document, read well, shows no message
        Assert.Single(mMessages)
        Assert.Equal({"コンクリート", "型枠"}, Col(cls, "hName"))
    End Sub

    Protected Overrides Sub Finalize()
        Try
            ' Errors are ignored, for example when the folder was never made.
            Directory.Delete(mDir, True)
        Catch
        End Try
    End Sub
End Class
