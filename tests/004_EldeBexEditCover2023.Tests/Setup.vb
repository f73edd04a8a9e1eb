<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh install beside the program (mdlMain.Main takes its folder for Cover\ and File\), built
''' from the shipped SQL scripts, and the program started the way My.Application starts it.
''' </summary>
Friend Module Setup
    Friend ReadOnly AppDir As String = Path.GetDirectoryName(GetType(DialogSplash).Assembly.Location)
    Friend ReadOnly CoverMdb As String = Path.Combine(AppDir, "Cover", "LpCover.mdb")

    Friend Sub MakeData()
        Dim root As String = AppDir
        Do Until File.Exists(Path.Combine(root, "EldeBex.sln")) : root = Path.GetDirectoryName(root) : Loop
        For Each d In {"Cover", "File", "Backup"}
            If Directory.Exists(Path.Combine(AppDir, d)) Then Directory.Delete(Path.Combine(AppDir, d), True)
        Next
        For Each script In {"Cover/LpCover.sql", "Cover/LpCoverUser.sql", "File/LpSet.sql", "File/LpWork.sql"}
            Dim mdb As String = Path.Combine(AppDir, Path.ChangeExtension(script, ".mdb"))
            Directory.CreateDirectory(Path.GetDirectoryName(mdb))
            Using con As New SqliteConnection("Data Source=" & mdb), cmd As SqliteCommand = con.CreateCommand()
                con.Open()
                cmd.CommandText = File.ReadAllText(Path.Combine(root, script))
                cmd.ExecuteNonQuery()
            End Using
        Next
        File.Copy(Path.Combine(root, "LandSetting.xml"), Path.Combine(AppDir, "LandSetting.xml"), True)
    End Sub

    ''' <summary>Builds the data and shows the splash; its Load runs Main and the style dialog (OK on row).</summary>
    Friend Sub Start(ui As Ui, Optional row As Integer = 1, Optional tate As Boolean = False, Optional before As Action(Of DialogStyle) = Nothing)
        MakeData()
        frmBar = Nothing : frmProp = Nothing : frmTool = Nothing : frmTop = Nothing
        frmPrint = Nothing : frmMain = Nothing : dlgOption = Nothing : dlgStyle = Nothing
        ui.OnDialog(Of DialogStyle)(Sub(d)
                                        If before IsNot Nothing Then before(d)
                                        PickStyle(d, row, tate)
                                    End Sub)
        Dim s As New DialogSplash
        s.Show()
        Application.DoEvents()
    End Sub

    Friend Sub PickStyle(d As DialogStyle, row As Integer, tate As Boolean)
        Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(d, "grid").Select(row, 1)
        Ctl(Of RadioButton)(d, If(tate, "optMukiTate", "optMukiYoko")).Checked = True
        Ctl(Of Button)(d, "cmdOK").PerformClick()
    End Sub

    Friend Function Ctl(Of T As Control)(parent As Control, name As String) As T
        Return DirectCast(parent.Controls.Find(name, True)(0), T)
    End Function

    Friend Sub Quit()
        glNeedSave0 = 0 : glNeedSave1 = 0
        frmMain.Close()
        Application.DoEvents()
    End Sub

    ''' <summary>The items on the page (uCovers(0) is a placeholder).</summary>
    Friend Function Items() As UserCover()
        Return frmTop.uCovers.Skip(1).ToArray()
    End Function

    Friend Function Item(kind As Integer, Optional flg As Integer = -1) As UserCover
        Return Items().First(Function(u) u.Kind = kind AndAlso (flg < 0 OrElse u.Flg = flg))
    End Function

    ''' <summary>Raises a control's own mouse or key event, as a user's action does.</summary>
    Friend Sub Raise(c As Control, name As String, e As EventArgs)
        GetType(Control).GetMethod("On" & name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Friend Sub Mouse(c As Control, name As String, x As Integer, y As Integer)
        Raise(c, "Mouse" & name, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    ''' <summary>Selects an item by clicking it with the pointer tool.</summary>
    Friend Sub Click(u As UserCover)
        Mouse(u, "Down", 2, 2)
        Mouse(u, "Up", 2, 2)
    End Sub

    Friend Function Scalar(mdb As String, sql As String) As Object
        Using con As New SqliteConnection("Data Source=" & mdb), cmd As SqliteCommand = con.CreateCommand()
            con.Open()
            cmd.CommandText = sql
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Types into a cell the way a user does: select, edit, Enter.</summary>
    Friend Function EditCell(g As C1.Win.C1FlexGrid.C1FlexGrid, row As Integer, col As Integer, text As String) As Boolean
        g.Select(row, col)
        If Not g.StartEditing(row, col) Then Return False
        g.Editor.Text = text
        Return g.FinishEditing(False)
    End Function

    ''' <summary>Drags the pointer over a control from one point to another.</summary>
    Friend Sub Drag(c As Control, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Mouse(c, "Down", x1, y1)
        Mouse(c, "Move", x2, y2)
        Mouse(c, "Up", x2, y2)
    End Sub

    Friend Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    Friend Sub ClickButton(d As Form, caption As String)
        AllControls(d).OfType(Of Button)().First(Function(b) b.Text.StartsWith(caption)).PerformClick()
    End Sub
End Module

''' <summary>
''' Answers message boxes (in order, OK when none is queued) and runs an action on a dialog of a
''' given type once it shows. Both happen from the message loop the dialog itself runs.
''' </summary>
Friend NotInheritable Class Ui
    Implements IDisposable
    Friend ReadOnly Messages As New List(Of String)
    Friend ReadOnly Answers As New Queue(Of DialogResult)
    Private ReadOnly mActs As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly mSeen As New HashSet(Of Form)
    Private WithEvents mTimer As New Timer With {.Interval = 50, .Enabled = True}

    Private mFile As String
    Private mInput As String

    ''' <summary>The next file dialog is answered with this file.</summary>
    Friend Sub OnFileDialog(file As String)
        mFile = file
    End Sub

    ''' <summary>The next input box is answered with this text.</summary>
    Friend Sub OnInputBox(text As String)
        mInput = text
    End Sub

    Friend Sub OnDialog(Of T As Form)(act As Action(Of T))
        mActs.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) act(DirectCast(f, T))))
    End Sub

    Private Sub mTimer_Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not f.Visible OrElse mSeen.Contains(f) Then Continue For
            If f.GetType().Name = "DialogForm" AndAlso mFile IsNot Nothing Then
                mSeen.Add(f)
                Dim name As String = mFile
                mFile = Nothing
                f.BeginInvoke(Sub()
                                  AllControls(f).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = name
                                  DirectCast(f.AcceptButton, Button).PerformClick()
                              End Sub)
            ElseIf f.GetType() Is GetType(Form) AndAlso mInput IsNot Nothing Then
                mSeen.Add(f)
                f.Controls.OfType(Of TextBox)().First().Text = mInput
                mInput = Nothing
                DirectCast(f.AcceptButton, Button).PerformClick()
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                mSeen.Add(f)
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            Else
                Dim i As Integer = mActs.FindIndex(Function(a) a.Key Is f.GetType())
                If i < 0 Then Continue For
                mSeen.Add(f)
                Dim act As Action(Of Form) = mActs(i).Value
                mActs.RemoveAt(i)
                f.BeginInvoke(Sub() act(f))
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub
End Class
