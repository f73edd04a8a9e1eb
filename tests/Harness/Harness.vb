''' <summary>
''' Installs built from the shipped SQL scripts, and timers that answer a program's message boxes and
''' dialogs from the message loop the dialog itself runs, the way a user would.
''' </summary>
Public Module Harness
    ''' <summary>The repository's top folder (where EldeBex.sln stands).</summary>
    Public ReadOnly RepoRoot As String = FindRoot()
    Private ReadOnly mTimers As New List(Of Timer)
    Private ReadOnly mSwept As New HashSet(Of String)

    Private Function FindRoot() As String
        Dim d As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(d, "EldeBex.sln")) : d = Path.GetDirectoryName(d.TrimEnd("/"c)) : Loop
        Return d
    End Function

    ''' <summary>An empty temporary folder named after the calling test project; ends with /. The project's first
    ''' call removes those an earlier run left behind.</summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function TempDir() As String
        Dim prefix As String = Assembly.GetCallingAssembly().GetName().Name & "-"
        If mSwept.Add(prefix) Then
            For Each old As String In Directory.GetDirectories(Path.GetTempPath(), prefix & "*")
                Directory.Delete(old, True)
            Next
        End If
        Dim d As String = Path.Combine(Path.GetTempPath(), prefix & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>Copies the folder src to dst, each .sql script built into its .mdb; rename changes each relative path.</summary>
    Public Sub Install(src As String, dst As String, Optional rename As Func(Of String, String) = Nothing)
        For Each f As String In Directory.GetFiles(src, "*", SearchOption.AllDirectories)
            Dim rel As String = f.Substring(src.TrimEnd("/"c).Length + 1)
            Dim target As String = Path.Combine(dst, If(rename Is Nothing, rel, rename(rel)))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            If f.EndsWith(".sql") Then Exec(Path.ChangeExtension(target, ".mdb"), File.ReadAllText(f)) Else File.Copy(f, target, True)
        Next
    End Sub

    ''' <summary>Runs sql on the database mdb (made when missing).</summary>
    Public Sub Exec(mdb As String, sql As String)
        Using con As New SqliteConnection("Data Source=" & mdb), cmd As SqliteCommand = con.CreateCommand()
            con.Open()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>One value read with a connection of its own (what is really in the file).</summary>
    Public Function Scalar(mdb As String, sql As String) As Object
        Using con As New SqliteConnection("Data Source=" & mdb), cmd As SqliteCommand = con.CreateCommand()
            con.Open()
            cmd.CommandText = sql
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Works the real pointer (xdotool) and keys, as a user's hand does, and lets the program take its events.</summary>
    Public Sub Xdo(args As String)
        Diagnostics.Process.Start("xdotool", args).WaitForExit()
        Dim t = Date.Now.AddSeconds(0.5)
        Do While Date.Now < t : Application.DoEvents() : Loop
    End Sub

    ''' <summary>The text of a printed PDF (pdftotext).</summary>
    Public Function PdfText(pdf As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & pdf & """ -") With {.RedirectStandardOutput = True, .UseShellExecute = False})
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    ''' <summary>The job that the CUPS PDF printer (the printer stand-in) has written to ~/PDF since the time given, whose
    ''' text holds text, once it is there; Nothing after 30 s.</summary>
    Public Function PrintedPdf(since As Date, text As String) As String
        Dim dir As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        For i = 1 To 60
            Dim found As String = If(Directory.Exists(dir), Directory.GetFiles(dir, "*.pdf").FirstOrDefault(Function(pdf) File.GetLastWriteTime(pdf) >= since AndAlso PdfText(pdf).Contains(text)), Nothing)
            If found IsNot Nothing Then Return found
            Threading.Thread.Sleep(500)
        Next
        Return Nothing
    End Function

    ''' <summary>True once the printer has written such a job (PrintedPdf); False after 30 s.</summary>
    Public Function Printed(since As Date, text As String) As Boolean
        Return PrintedPdf(since, text) IsNot Nothing
    End Function

    Public Function Ctl(Of T As Control)(parent As Control, name As String) As T
        Return DirectCast(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Runs act on the form of type T (a modal dialog) as soon as it shows.</summary>
    Public Sub WhenShown(Of T As Form)(act As Action(Of T))
        Watch(Function()
                  Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                  If f IsNot Nothing Then act(f)
                  Return f IsNot Nothing
              End Function)
    End Sub

    ''' <summary>Presses OK in the next common dialog (the printer dialog, ...) as soon as it shows.</summary>
    Public Sub AcceptDialog()
        Watch(Function()
                  Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = "DialogForm" AndAlso x.Visible)
                  If f IsNot Nothing Then DirectCast(f.AcceptButton, Button).PerformClick()
                  Return f IsNot Nothing
              End Function)
    End Sub

    ''' <summary>Answers the next file dialog with this file (typed as its name, then its OK), until it closes.</summary>
    Public Sub AnswerFileDialog(file As String)
        Dim shown As Form = Nothing, ticks As Integer
        Watch(Function()
                  Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = "DialogForm" AndAlso x.Visible)
                  If f Is Nothing Then Return shown IsNot Nothing
                  shown = f
                  ticks += 1
                  ' Answered again every half second while it stays open: Mono's dialog may still fill its name box
                  ' itself as the folder loads, after the first answer.
                  If ticks Mod 10 = 1 Then f.BeginInvoke(Sub()
                                                             AllControls(f).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                                                             DirectCast(f.AcceptButton, Button).PerformClick()
                                                         End Sub)
                  Return False
              End Function)
    End Sub

    ''' <summary>Answers the next message boxes in turn with the given results; returns their texts.</summary>
    Public Function Answer(ParamArray r As DialogResult()) As List(Of String)
        Dim said As New List(Of String)
        Dim seen As New List(Of Form)
        Watch(Function()
                  Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm" AndAlso x.Visible AndAlso Not seen.Contains(x))
                  If f Is Nothing Then Return False
                  seen.Add(f)
                  said.Add(MessageText(f))
                  f.DialogResult = r(said.Count - 1)
                  Return said.Count = r.Length
              End Function)
        Return said
    End Function

    ''' <summary>Raises a control's own mouse, key or click event (name without "On"), as a user's action does.</summary>
    Public Sub Raise(c As Control, name As String, e As EventArgs)
        GetType(Control).GetMethod("On" & name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>The text of a message box form.</summary>
    Public Function MessageText(f As Form) As String
        Return CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
    End Function

    Public Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>Stops the answers set up for windows that never came.</summary>
    Public Sub StopWaiting()
        For Each tm As Timer In mTimers : tm.Dispose() : Next
        mTimers.Clear()
    End Sub

    ''' <summary>Calls done every 50 ms from the message loop until it returns True.</summary>
    Private Sub Watch(done As Func(Of Boolean))
        Dim tm As New Timer With {.Interval = 50}
        mTimers.Add(tm)
        AddHandler tm.Tick, Sub()
                                tm.Stop()
                                If Not done() Then
                                    If mTimers.Contains(tm) Then tm.Start()
                                ElseIf mTimers.Remove(tm) Then
                                    tm.Dispose()
                                End If
                            End Sub
        tm.Start()
    End Sub
End Module

''' <summary>
''' Answers message boxes (in order, OK when none is queued) and the next input box, and runs an
''' action on a dialog of a given type once it shows, all from the message loop the dialog itself runs.
''' </summary>
Public Class Ui
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)
    Private ReadOnly mActs As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly mSeen As New HashSet(Of Form)
    Private WithEvents mTimer As New Timer With {.Interval = 50, .Enabled = True}
    Private mInput As String

    ''' <summary>The next input box is answered with this text.</summary>
    Public Sub OnInputBox(text As String)
        mInput = text
    End Sub

    Public Sub OnDialog(Of T As Form)(act As Action(Of T))
        mActs.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) act(DirectCast(f, T))))
    End Sub

    Private Sub mTimer_Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not f.Visible OrElse mSeen.Contains(f) Then Continue For
            If f.GetType() Is GetType(Form) AndAlso mInput IsNot Nothing Then
                mSeen.Add(f)
                f.Controls.OfType(Of TextBox)().First().Text = mInput
                mInput = Nothing
                DirectCast(f.AcceptButton, Button).PerformClick()
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                mSeen.Add(f)
                Messages.Add(MessageText(f))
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

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub
End Class
