<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program reads File\ beside its exe; the tests build it there, fresh for each test, from the shipped scripts,
''' start the main form as the program does, and answer its dialogs the way a user would.
''' </summary>
Friend Module Setup
    Friend ReadOnly AppDir As String = Path.GetDirectoryName(New Uri(GetType(FormHead).Assembly.CodeBase).LocalPath) & "/"

    ''' <summary>File\ with the settings, the empty work database and one year folder 2023年度 (LpExp, LpCri).</summary>
    Friend Sub MakeFiles()
        If Directory.Exists(AppDir & "File") Then Directory.Delete(AppDir & "File", True)
        Directory.CreateDirectory(AppDir & "File/2023年度")
        ' Mono's file dialog falls back to the desktop when the folder it last used is gone; its Save fails without one.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        For Each n As String In {"LpSetMinPrice", "LpEmptyMinPrice", "2023年度/LpExp", "2023年度/LpCri"}
            Exec(AppDir & "File/" & n & ".mdb", File.ReadAllText(Path.Combine(RepoRoot, "File", n & ".sql")))
        Next
    End Sub

    ''' <summary>Starts the main form (the default instance the rest of the code reads) on fresh data.</summary>
    Friend Function Start() As FormHead
        MakeFiles()
        Dim f As FormHead = Global.EldeBex.MinPrice2023.My.MyProject.Forms.FormHead
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Closes the main form (Yes to its question, if it asks), so the next test starts anew.</summary>
    Friend Sub Finish(f As FormHead)
        Answer(DialogResult.Yes)
        f.Close()
        StopWaiting()
        f.Dispose()
        Global.EldeBex.MinPrice2023.My.MyProject.Forms.FormHead = Nothing
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks the button (by name) of form f, as the user would.</summary>
    Friend Sub Click(f As Control, name As String)
        Dim b As Button = Ctl(Of Button)(f, name)
        ' A button on a tab page is reached by showing its page first.
        Dim p As Control = b.Parent
        Do Until p Is Nothing
            If TypeOf p Is TabPage Then DirectCast(p.Parent, TabControl).SelectedTab = DirectCast(p, TabPage)
            p = p.Parent
        Loop
        b.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>①工事情報: enters order, name and planned price (tax excluded) and presses OK.</summary>
    Friend Sub ConstInfo(f As FormHead, price As String)
        WhenShown(Of DialogInfo)(Sub(d)
                                     Ctl(Of TextBox)(d, "txtName").Text = "試験工事"
                                     Ctl(Of TextBox)(d, "txtPrice").Text = price
                                     Ctl(Of RadioButton)(d, "_optMethod_1").Checked = True
                                     Click(d, "cmdOK")
                                 End Sub)
        Click(f, "ButtonConstInfo")
    End Sub

    ''' <summary>The amount column of the breakdown line whose row code is sRecode (GridHead1, row*2-1).</summary>
    Friend Function LineTotal(f As FormHead, sRecode As String) As Decimal
        Dim r As Integer = f.GridHead0.FindRow(sRecode, 0, 2, True, True, False)
        If r < 0 Then Return -1
        Return CDec(Val(Replace(CStr(f.GridHead1(r * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, 0))), ",", "")))
    End Function
End Module

Friend Module Jobs
    ''' <summary>②経費条件: takes the standard the list starts on (the first, 国土交通省) and presses OK in the conditions form.</summary>
    Friend Sub ExpMain(f As FormHead, Optional inForm As Action(Of FormExpCalc) = Nothing)
        WhenShown(Of DialogExpRateSelect)(Sub(d)
                                              WhenShown(Of FormExpCalc)(Sub(x)
                                                                            If inForm IsNot Nothing Then inForm(x)
                                                                            Click(x, "ButtonOK")
                                                                        End Sub)
                                              Click(d, "cmdOK")
                                          End Sub)
        Click(f, "ButtonExpMain")
    End Sub

    ''' <summary>⑤制限価格: chooses the standard on row r of the list and presses OK (act runs first, in the list).</summary>
    Friend Sub MinPrice(f As FormHead, r As Integer, Optional act As Action(Of DialogExpMinPriceList) = Nothing)
        WhenShown(Of DialogExpMinPriceList)(Sub(d)
                                                If act IsNot Nothing Then act(d)
                                                Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(d, "grid").Row = r
                                                Click(d, "cmdOK")
                                            End Sub)
        Click(f, "ButtonMinPrice")
    End Sub

    ''' <summary>補正: puts amount into estimate 1's 共通仮設費 correction (row 80,4) and presses OK.</summary>
    Friend Sub Correct(d As DialogExpOther, amount As Decimal)
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(d, "gridExp")
        g(g.FindRow("80,4", 0, g.Cols("Key").Index, True, True, False), "Mit1") = amount
        Click(d, "cmdOK")
    End Sub

    ''' <summary>A job with a planned price of 10,000,000 (tax excluded) and its expenses worked out.</summary>
    Friend Function StartWithJob() As FormHead
        Dim f As FormHead = Start()
        ConstInfo(f, "10000000")
        ExpMain(f)
        Return f
    End Function

    ''' <summary>Whether button b draws its caption (Mono draws no line of text that does not fit whole).</summary>
    Friend Function Captioned(b As Button) As Boolean
        Dim bmp As New Drawing.Bitmap(b.Width, b.Height)
        b.DrawToBitmap(bmp, New Drawing.Rectangle(Drawing.Point.Empty, b.Size))
        Return Enumerable.Range(4, b.Width - 8).Any(Function(px) Enumerable.Range(4, b.Height - 8).Any(Function(py) bmp.GetPixel(px, py).GetBrightness() < 0.3))
    End Function

    Friend Function ExplainText(f As FormHead) As String
        Dim sb As New Text.StringBuilder
        For r As Integer = 0 To f.GridExplain.Rows.Count - 1
            For c As Integer = 0 To f.GridExplain.Cols.Count - 1
                sb.Append(CStr(f.GridExplain(r, c))).Append(vbTab)
            Next
            sb.Append(vbLf)
        Next
        Return sb.ToString()
    End Function
End Module

Friend Module Mouse
    ''' <summary>A click on the current cell of grid g, as the user makes it.</summary>
    Friend Sub ClickCell(g As C1.Win.C1FlexGrid.C1FlexGrid, r As Integer)
        g.Row = r
        Raise(g, "Click", EventArgs.Empty)
        Application.DoEvents()
    End Sub
End Module
