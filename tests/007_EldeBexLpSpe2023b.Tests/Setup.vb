''' <summary>
''' テスト用のデータベース（出荷する SQL から一時フォルダに作る）と、親アプリの役をする ClassSpecialB
''' </summary>
Friend Module Setup

    Friend ReadOnly Property RepoRoot As String
        Get
            Dim d As String = AppDomain.CurrentDomain.BaseDirectory
            ' Starts at the test binaries' folder and steps up one parent at a time until a folder
            ' contains File/LpSet.sql. That folder is the repository root.
            Do Until IO.File.Exists(IO.Path.Combine(d, "File", "LpSet.sql"))
                d = IO.Path.GetDirectoryName(d)
            Loop
            Return d
        End Get
    End Property

    ''' <summary>File\… の SQL から作ったデータベースのフォルダ（File と同じ並び）</summary>
    Friend Function MakeDatabases(Optional ByVal sDir As String = Nothing) As String
        ' By default each call gets a new folder with a GUID in its name, so tests never share or
        ' reuse databases.
        If sDir Is Nothing Then sDir = IO.Path.Combine(IO.Path.GetTempPath(), "lpspe-" & Guid.NewGuid.ToString("N"))
        ' Names with a slash place LpVal and LpCri in the year subfolder. CreateDirectory makes
        ' that subfolder before sqlite3 writes to it.
        For Each sName As String In {"LpSet", "LpWork", "2023年度/LpVal", "2023年度/LpCri"}
            Dim sMdb As String = IO.Path.Combine(sDir, sName & ".mdb")
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sMdb))
            ' sqlite3 receives the quoted .mdb path and reads the SQL script from its standard
            ' input. Closing the input ends the script, and WaitForExit makes sure the file is
            ' complete before it is used.
            Dim psi As New ProcessStartInfo("sqlite3", """" & sMdb & """") With {.UseShellExecute = False, .RedirectStandardInput = True}
            Using p As Process = Process.Start(psi)
                p.StandardInput.Write(IO.File.ReadAllText(IO.Path.Combine(RepoRoot, "File", sName & ".sql")))
                p.StandardInput.Close()
                p.WaitForExit()
            End Using
        Next
        Return sDir
    End Function

    Friend Function NewSpe(ByVal sDir As String) As ClassSpecialB
        Dim spe As New ClassSpecialB
        ' Setting all four paths into one folder lets ShowForm open its own connections there.
        ' SpecialTests overrides this by handing in connections.
        spe.LpValPath = IO.Path.Combine(sDir, "2023年度", "LpVal.mdb")
        spe.LpCriPath = IO.Path.Combine(sDir, "2023年度", "LpCri.mdb")
        spe.LpSetPath = IO.Path.Combine(sDir, "LpSet.mdb")
        spe.LpWorkPath = IO.Path.Combine(sDir, "LpWork.mdb")
        spe.StaffMode = False   ' a module setting: each test starts outside staff mode
        ' The three host tables start empty, with Object-typed columns in the listed order. Tests
        ' add the rows that the sheet looks up.
        spe.DataTableUsedCri = NewTable("Code,cName,cStand,cUnit,UsedPrice1,UsedPrice2,UsedPrice3,UsedPrice4,EntPrice1,EntPrice2,CriKind,FactChk,FUsedPrice1,FUsedPrice2,FUsedPrice3,FUsedPrice4,ProvideChk,SUsedPrice1,SUsedPrice2,SUsedPrice3,SUsedPrice4,ZandoChk,ZUsedPrice1,ZUsedPrice2,ZUsedPrice3,ZUsedPrice4")
        spe.DataTableValCode = NewTable("Code,vName,vStand,vStand2,vQuite,vUnit")
        spe.DataTableValSave = NewTable("ValCode,Code,ID,Quantity1")
        Return spe
    End Function

    Private Function NewTable(ByVal sColumns As String) As DataTable
        Dim dt As New DataTable
        For Each s As String In sColumns.Split(","c)
            dt.Columns.Add(s, GetType(Object))
        Next
        Return dt
    End Function

    ''' <summary>SQL の結果（1 列目を文字列で）</summary>
    Friend Function Query(ByVal sMdb As String, ByVal sSql As String) As List(Of String)
        Dim db As New ClassHandleDatabase With {.ConnectionPath = sMdb}
        Dim l As New List(Of String)
        ' A new connection is opened for each query and disposed afterwards. Column 0 of every row
        ' is returned as text, and a DBNull value becomes "".
        Using dt As DataTable = db.DataTable(sSql)
            For Each r As DataRow In dt.Rows
                l.Add(r(0).ToString)
            Next
        End Using
        db.ConnectionDispose()
        Return l
    End Function

    ''' <summary>次に開くモーダル画面 T を見つけたら act を行う（モーダルループの中で動くタイマー）</summary>
    Friend Sub OnForm(Of T As Form)(ByVal act As Action(Of T), Optional ByVal notThis As Form = Nothing)
        ' A Forms timer's Tick is dispatched by whatever message loop is running, including the
        ' modal loop inside ShowForm. That is why a watcher armed before the call can reach the
        ' dialog.
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                ' The first visible form of type T is taken. notThis lets a nested
                                ' watcher skip the form that is already open and catch the next
                                ' one.
                                Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso x IsNot notThis)
                                If f IsNot Nothing Then
                                    ' The timer is stopped and disposed before act runs, so
                                    ' dialogs that act opens, or watchers it arms, are not caught
                                    ' by this tick again.
                                    tm.Stop()
                                    tm.Dispose()
                                    act(f)
                                End If
                            End Sub
        tm.Start()
    End Sub

    Friend Function Ctl(Of T As Control)(ByVal f As Form, ByVal sName As String) As T
        ' Searches all descendants by name and requires exactly one match of type T. A missing or
        ' duplicate control makes Single throw.
        Return f.Controls.Find(sName, True).OfType(Of T)().Single()
    End Function

    Friend Function FindAll(Of T As Control)(ByVal c As Control) As IEnumerable(Of T)
        ' Returns the direct children of type T first, then recurses through every child, so the
        ' search covers the whole control tree.
        Return c.Controls.OfType(Of T)().Concat(c.Controls.Cast(Of Control).SelectMany(Function(x) FindAll(Of T)(x)))
    End Function

    Friend Sub Click(ByVal f As Form, ByVal sButton As String)
        CType(f.Controls.Find(sButton, True).Single(), Button).PerformClick()
    End Sub

    ''' <summary>コントロール自身の On… メソッド（マウス・キー・クリック）を呼ぶ：利用者の操作と同じ</summary>
    Friend Sub Invoke(ByVal c As Control, ByVal sMethod As String, ByVal e As EventArgs)
        ' The method is looked up on Control, and Invoke still dispatches to the control's
        ' override. A grid's own OnKeyDown therefore runs, just as it does for a real key press.
        GetType(Control).GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

End Module
