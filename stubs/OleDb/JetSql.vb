' Part of the stand-in for the Jet OLE DB provider (see OleDbConnection.vb): the one place where the Jet SQL the code
' sends becomes SQLite's. Only the forms the parts send are rewritten; everything SQLite reads alike is left as it is:
'   "..." text -> '...'; #MM/dd/yyyy# -> 'yyyy-MM-dd'; True/False -> -1/0 (Jet's True); a & b -> Jet's null-blind
'   concatenation; a MOD b -> %; a ^ b -> POWER(a,b); LEFT(/RIGHT(/ISNULL( -> JETLEFT(/JETRIGHT(/JETISNULL( (the other
'   Jet functions are SQLite functions of their own name, JetFunctions.vb); DELETE * FROM / DELETE T.* FROM T [JOIN ..];
'   SELECT TOP n -> LIMIT n; UPDATE a INNER JOIN b ON .. SET .. -> UPDATE a SET .. FROM b WHERE ..;
'   ORDER BY T.col after UNION -> col; [path;PWD=..].Table -> the ATTACHed database's table (JetLinks.vb).
Imports System.Globalization
Imports System.Text
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetSql

        Friend Enum TK
            Space
            Word
            Bracket
            Str
            Num
            DateLit
            Param
            Op
        End Enum

        Friend Class Tok
            Friend Kind As TK
            Friend Text As String
            Friend Sub New(kind As TK, text As String)
                Me.Kind = kind
                Me.Text = text
            End Sub
            Friend ReadOnly Property U As String
                Get
                    Return If(Kind = TK.Word, Text.ToUpperInvariant(), "")
                End Get
            End Property
            Friend Function IsWord(ParamArray w As String()) As Boolean
                If Kind <> TK.Word Then Return False
                Dim s As String = Text.ToUpperInvariant()
                For Each x As String In w
                    If s = x Then Return True
                Next
                Return False
            End Function
            Friend Function IsOp(o As String) As Boolean
                Return Kind = TK.Op AndAlso Text = o
            End Function
        End Class

        Friend Shared Function LooksLikeStatement(s As String) As Boolean
            Dim t As String = s.TrimStart().ToUpperInvariant()
            For Each w As String In New String() {"SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER", "TRANSFORM", "PARAMETERS", "("}
                If t.StartsWith(w) Then Return True
            Next
            Return False
        End Function

        Friend Shared Function Tokenize(s As String) As List(Of Tok)
            Dim r As New List(Of Tok)
            Dim i As Integer = 0
            Dim n As Integer = s.Length
            While i < n
                Dim c As Char = s(i)
                Dim j As Integer
                If Char.IsWhiteSpace(c) Then
                    j = i
                    While j < n AndAlso Char.IsWhiteSpace(s(j))
                        j += 1
                    End While
                    r.Add(New Tok(TK.Space, " "))
                    i = j
                ElseIf c = "'"c OrElse c = """"c Then
                    Dim sb As New StringBuilder()
                    j = i + 1
                    While j < n
                        If s(j) = c Then
                            If j + 1 < n AndAlso s(j + 1) = c Then
                                sb.Append(c) : j += 2 : Continue While
                            End If
                            Exit While
                        End If
                        sb.Append(s(j))
                        j += 1
                    End While
                    r.Add(New Tok(TK.Str, "'" & sb.ToString().Replace("'", "''") & "'"))
                    i = Math.Min(j + 1, n)
                ElseIf c = "["c Then
                    j = s.IndexOf("]"c, i)
                    If j < 0 Then j = n - 1
                    r.Add(New Tok(TK.Bracket, s.Substring(i, j - i + 1)))
                    i = j + 1
                ElseIf c = "#"c AndAlso s.IndexOf("#"c, i + 1) > i Then
                    j = s.IndexOf("#"c, i + 1)
                    r.Add(New Tok(TK.DateLit, s.Substring(i, j - i + 1)))
                    i = j + 1
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(s(i + 1))) Then
                    j = i
                    While j < n AndAlso (Char.IsDigit(s(j)) OrElse s(j) = "."c)
                        j += 1
                    End While
                    If j < n AndAlso (s(j) = "e"c OrElse s(j) = "E"c) AndAlso j + 1 < n AndAlso (Char.IsDigit(s(j + 1)) OrElse ((s(j + 1) = "-"c OrElse s(j + 1) = "+"c) AndAlso j + 2 < n AndAlso Char.IsDigit(s(j + 2)))) Then
                        j += 2
                        While j < n AndAlso Char.IsDigit(s(j))
                            j += 1
                        End While
                    End If
                    If j < n AndAlso IsWordChar(s(j)) Then
                        ' A name that begins with digits (190SetData).
                        While j < n AndAlso IsWordChar(s(j))
                            j += 1
                        End While
                        r.Add(New Tok(TK.Word, s.Substring(i, j - i)))
                    Else
                        r.Add(New Tok(TK.Num, s.Substring(i, j - i)))
                    End If
                    i = j
                ElseIf IsWordChar(c) Then
                    j = i
                    While j < n AndAlso IsWordChar(s(j))
                        j += 1
                    End While
                    r.Add(New Tok(TK.Word, s.Substring(i, j - i)))
                    i = j
                ElseIf c = "?"c Then
                    r.Add(New Tok(TK.Param, "?"))
                    i += 1
                ElseIf c = "@"c AndAlso i + 1 < n AndAlso IsWordChar(s(i + 1)) Then
                    j = i + 1
                    While j < n AndAlso IsWordChar(s(j))
                        j += 1
                    End While
                    r.Add(New Tok(TK.Param, "?"))
                    i = j
                Else
                    Dim two As String = If(i + 1 < n, s.Substring(i, 2), "")
                    If two = "<>" OrElse two = "<=" OrElse two = ">=" OrElse two = "!=" OrElse two = "||" Then
                        r.Add(New Tok(TK.Op, two))
                        i += 2
                    Else
                        r.Add(New Tok(TK.Op, c.ToString()))
                        i += 1
                    End If
                End If
            End While
            Return r
        End Function

        Private Shared Function IsWordChar(c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse AscW(c) > 127 AndAlso Not Char.IsWhiteSpace(c) AndAlso c <> "　"c
        End Function

        Friend Shared Function Join(t As List(Of Tok)) As String
            Dim sb As New StringBuilder()
            For Each x As Tok In t
                sb.Append(x.Text)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Jet SQL to SQLite SQL.</summary>
        Friend Shared Function ToSqlite(sql As String, con As OleDbConnection) As String
            Dim t As List(Of Tok) = Tokenize(sql)
            Literals(t)
            External(t, con)
            t = Operators(t)
            t = Statements(t, con)
            LinkForms(t, con)
            Return Join(t)
        End Function

        ''' <summary>Writes to a linked table go to the source table; a view over links is a temporary view.</summary>
        Private Shared Sub LinkForms(t As List(Of Tok), con As OleDbConnection)
            If con Is Nothing Then Return
            Dim f As Integer = NextSolid(t, -1)
            If f < 0 Then Return
            Dim at As Integer = -1
            Dim withAlias As Boolean = False
            If t(f).IsWord("INSERT") Then
                Dim i As Integer = NextSolid(t, f)
                If i >= 0 AndAlso t(i).IsWord("INTO") Then at = NextSolid(t, i)
            ElseIf t(f).IsWord("UPDATE") Then
                at = NextSolid(t, f)
                withAlias = True
            ElseIf t(f).IsWord("DELETE") Then
                Dim i As Integer = NextSolid(t, f)
                If i >= 0 AndAlso t(i).IsWord("FROM") Then at = NextSolid(t, i)
                withAlias = True
            ElseIf t(f).IsWord("CREATE") Then
                Dim i As Integer = NextSolid(t, f)
                If i >= 0 AndAlso t(i).IsWord("VIEW") Then
                    For Each x As Tok In t
                        If (x.Kind = TK.Word OrElse x.Kind = TK.Bracket) AndAlso JetLinks.NamesLink(con, x.Text) IsNot Nothing Then
                            t(f).Text = "CREATE TEMP"
                            Exit For
                        End If
                    Next
                End If
                Return
            End If
            If at < 0 OrElse Not (t(at).Kind = TK.Word OrElse t(at).Kind = TK.Bracket) Then Return
            Dim nx As Integer = NextSolid(t, at)
            If nx >= 0 AndAlso t(nx).IsOp(".") Then Return
            Dim l As String() = JetLinks.NamesLink(con, t(at).Text)
            If l Is Nothing Then Return
            Dim schema As String = JetLinks.Attach(con, l(1))
            Dim hasAlias As Boolean = nx >= 0 AndAlso (t(nx).IsWord("AS") OrElse (t(nx).Kind = TK.Word AndAlso Not IsKeyword(t(nx)) AndAlso Not t(nx).IsWord("SET", "WHERE")))
            t(at).Text = schema & ".[" & l(2) & "]" & If(withAlias AndAlso Not hasAlias, " AS [" & l(0) & "]", "")
        End Sub

        ''' <summary>Dates, True/False, renamed functions.</summary>
        Private Shared Sub Literals(t As List(Of Tok))
            For i As Integer = 0 To t.Count - 1
                Dim x As Tok = t(i)
                Select Case x.Kind
                    Case TK.DateLit
                        Dim d As DateTime
                        Dim s As String = x.Text.Trim("#"c).Trim()
                        If DateTime.TryParse(s, CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, d) Then
                            x.Kind = TK.Str
                            x.Text = "'" & JetValue.DateText(d) & "'"
                        End If
                    Case TK.Word
                        Dim prevDot As Boolean = PrevSolid(t, i) >= 0 AndAlso t(PrevSolid(t, i)).IsOp(".")
                        Dim nx As Integer = NextSolid(t, i)
                        Dim nextParen As Boolean = nx >= 0 AndAlso t(nx).IsOp("(")
                        Dim nextDot As Boolean = nx >= 0 AndAlso t(nx).IsOp(".")
                        If x.U = "INDEX" Then
                            ' Jet takes Index as a bare column name; SQLite only in brackets.
                            Dim pv As Integer = PrevSolid(t, i)
                            If Not (pv >= 0 AndAlso t(pv).IsWord("CREATE", "UNIQUE", "DROP", "INDEXED")) Then x.Kind = TK.Bracket : x.Text = "[" & x.Text & "]"
                            Continue For
                        End If
                        If prevDot OrElse nextDot Then Continue For
                        Select Case x.U
                            Case "TRUE"
                                If Not nextParen Then x.Kind = TK.Num : x.Text = "-1"
                            Case "FALSE"
                                If Not nextParen Then x.Kind = TK.Num : x.Text = "0"
                            Case "LEFT", "RIGHT", "ISNULL"
                                If nextParen Then x.Text = "JET" & x.U
                        End Select
                End Select
            Next
        End Sub

        ''' <summary>[path;PWD=..].Table and [path].[Table]: the table of another database file.</summary>
        Private Shared Sub External(t As List(Of Tok), con As OleDbConnection)
            For i As Integer = 0 To t.Count - 3
                If t(i).Kind <> TK.Bracket OrElse Not t(i + 1).IsOp(".") Then Continue For
                Dim inner As String = t(i).Text.Substring(1, t(i).Text.Length - 2)
                Dim p As String = inner.Split(";"c)(0).Trim()
                If Not (p.ToUpperInvariant().EndsWith(".MDB") OrElse p.Contains("\") OrElse p.Contains("/")) Then Continue For
                Dim tableTok As Tok = t(i + 2)
                Dim tableName As String = tableTok.Text.Trim("["c, "]"c)
                Dim schema As String = JetLinks.External(con, p, tableName)
                t(i).Kind = TK.Word
                t(i).Text = schema
            Next
        End Sub

        ''' <summary>&amp;, MOD, ^ between operands; Jet's BETWEEN takes its bounds in either order.</summary>
        Private Shared Function Operators(t As List(Of Tok)) As List(Of Tok)
            Dim i As Integer = 0
            While i < t.Count
                If t(i).IsWord("BETWEEN") Then
                    Dim a As Integer = NextSolid(t, i)
                    Dim depth As Integer = 0
                    Dim andAt As Integer = -1
                    For k As Integer = a To t.Count - 1
                        If t(k).IsOp("(") Then depth += 1
                        If t(k).IsOp(")") Then depth -= 1
                        If depth < 0 Then Exit For
                        If depth = 0 AndAlso t(k).IsWord("AND") Then andAt = k : Exit For
                    Next
                    Dim b As Integer = If(andAt > 0, OperandEnd(t, andAt), -1)
                    If a > 0 AndAlso andAt > a AndAlso b > andAt Then
                        Dim lo As String = Join(t.GetRange(a, andAt - a)).Trim()
                        Dim nb As Integer = NextSolid(t, andAt)
                        Dim hi As String = Join(t.GetRange(nb, b - nb + 1)).Trim()
                        t.RemoveRange(a, b - a + 1)
                        t.Insert(a, New Tok(TK.Word, "min(" & lo & "," & hi & ") AND max(" & lo & "," & hi & ")"))
                    End If
                End If
                i += 1
            End While
            ' By Jet's precedence: ^, then MOD, then & (whose operands take in the arithmetic around them).
            For Each op As String In New String() {"^", "MOD", "&"}
                t = Tokenize(Join(t))
                i = 0
                While i < t.Count
                    Dim x As Tok = t(i)
                    If (op = "MOD" AndAlso x.IsWord("MOD")) OrElse x.IsOp(op) Then
                        Dim a As Integer = OperandStart(t, i)
                        Dim b As Integer = OperandEnd(t, i)
                        If op = "&" Then
                            While a >= 0
                                Dim p As Integer = PrevSolid(t, a)
                                If p < 0 OrElse Not IsArith(t(p)) Then Exit While
                                Dim a2 As Integer = OperandStart(t, p)
                                If a2 < 0 Then Exit While
                                a = a2
                            End While
                            While b >= 0
                                Dim n As Integer = NextSolid(t, b)
                                If n < 0 OrElse Not IsArith(t(n)) Then Exit While
                                Dim b2 As Integer = OperandEnd(t, n)
                                If b2 < 0 Then Exit While
                                b = b2
                            End While
                        End If
                        If a >= 0 AndAlso b >= 0 Then
                            Dim left As String = Join(t.GetRange(a, PrevSolid(t, i) - a + 1))
                            Dim ns As Integer = NextSolid(t, i)
                            Dim right As String = Join(t.GetRange(ns, b - ns + 1))
                            Dim fn As String = If(op = "&", "JETCAT(", If(op = "^", "POWER(", "JETMOD("))
                            t.RemoveRange(a, b - a + 1)
                            t.Insert(a, New Tok(TK.Word, fn & left & "," & right & ")"))
                            i = a
                        End If
                    End If
                    i += 1
                End While
            Next
            Return Tokenize(Join(t))
        End Function

        Private Shared Function IsArith(x As Tok) As Boolean
            Return x.IsOp("+") OrElse x.IsOp("-") OrElse x.IsOp("*") OrElse x.IsOp("/") OrElse x.IsOp("\")
        End Function

        Private Shared Function PrevSolid(t As List(Of Tok), i As Integer) As Integer
            Dim j As Integer = i - 1
            While j >= 0 AndAlso t(j).Kind = TK.Space
                j -= 1
            End While
            Return j
        End Function

        Private Shared Function NextSolid(t As List(Of Tok), i As Integer) As Integer
            Dim j As Integer = i + 1
            While j < t.Count AndAlso t(j).Kind = TK.Space
                j += 1
            End While
            Return If(j < t.Count, j, -1)
        End Function

        ''' <summary>First token of the primary before the operator at i (name, [name], T.[c], literal, f(..), (..)).</summary>
        Private Shared Function OperandStart(t As List(Of Tok), i As Integer) As Integer
            Dim j As Integer = PrevSolid(t, i)
            If j < 0 Then Return -1
            Dim start As Integer
            If t(j).IsOp(")") Then
                Dim depth As Integer = 0
                Dim k As Integer = j
                While k >= 0
                    If t(k).IsOp(")") Then depth += 1
                    If t(k).IsOp("(") Then
                        depth -= 1
                        If depth = 0 Then Exit While
                    End If
                    k -= 1
                End While
                If k < 0 Then Return -1
                start = k
                Dim f As Integer = PrevSolid(t, k)
                If f >= 0 AndAlso t(f).Kind = TK.Word AndAlso Not IsKeyword(t(f)) Then start = f
            ElseIf t(j).Kind = TK.Word OrElse t(j).Kind = TK.Bracket OrElse t(j).Kind = TK.Str OrElse t(j).Kind = TK.Num OrElse t(j).Kind = TK.Param Then
                If t(j).Kind = TK.Word AndAlso IsKeyword(t(j)) Then Return -1
                start = j
                ' qualified names: T.[c]
                While True
                    Dim d As Integer = PrevSolid(t, start)
                    If d >= 1 AndAlso t(d).IsOp(".") Then
                        Dim q As Integer = PrevSolid(t, d)
                        If q >= 0 AndAlso (t(q).Kind = TK.Word OrElse t(q).Kind = TK.Bracket) Then start = q : Continue While
                    End If
                    Exit While
                End While
                ' A unary minus before a number.
                Dim m As Integer = PrevSolid(t, start)
                If m >= 0 AndAlso t(m).IsOp("-") AndAlso t(start).Kind = TK.Num Then
                    Dim mm As Integer = PrevSolid(t, m)
                    If mm < 0 OrElse t(mm).Kind = TK.Op AndAlso Not t(mm).IsOp(")") Then start = m
                End If
            Else
                Return -1
            End If
            Return start
        End Function

        ''' <summary>Last token of the primary after the operator at i.</summary>
        Private Shared Function OperandEnd(t As List(Of Tok), i As Integer) As Integer
            Dim j As Integer = NextSolid(t, i)
            If j < 0 Then Return -1
            If t(j).IsOp("-") OrElse t(j).IsOp("+") Then
                Return OperandEnd(t, j)
            End If
            If t(j).IsOp("(") Then Return MatchParen(t, j)
            If t(j).Kind = TK.Word AndAlso IsKeyword(t(j)) Then Return -1
            If t(j).Kind = TK.Word OrElse t(j).Kind = TK.Bracket OrElse t(j).Kind = TK.Str OrElse t(j).Kind = TK.Num OrElse t(j).Kind = TK.Param Then
                Dim e As Integer = j
                While True
                    Dim d As Integer = NextSolid(t, e)
                    If d >= 0 AndAlso t(d).IsOp(".") Then
                        Dim q As Integer = NextSolid(t, d)
                        If q >= 0 AndAlso (t(q).Kind = TK.Word OrElse t(q).Kind = TK.Bracket OrElse t(q).IsOp("*")) Then e = q : Continue While
                    End If
                    If d >= 0 AndAlso t(d).IsOp("(") AndAlso t(e).Kind = TK.Word Then
                        e = MatchParen(t, d)
                        If e < 0 Then Return -1
                    End If
                    Exit While
                End While
                Return e
            End If
            Return -1
        End Function

        Private Shared Function MatchParen(t As List(Of Tok), j As Integer) As Integer
            Dim depth As Integer = 0
            For k As Integer = j To t.Count - 1
                If t(k).IsOp("(") Then depth += 1
                If t(k).IsOp(")") Then
                    depth -= 1
                    If depth = 0 Then Return k
                End If
            Next
            Return -1
        End Function

        Private Shared ReadOnly Keywords As New HashSet(Of String)(New String() {"SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "SET", "ON", "AS", "IN", "IS", "BY", "ORDER", "GROUP", "HAVING", "JOIN", "INNER", "OUTER", "UNION", "VALUES", "INTO", "LIKE", "BETWEEN", "CASE", "WHEN", "THEN", "ELSE", "END", "MOD", "DISTINCT", "TOP", "NULL"})

        Private Shared Function IsKeyword(x As Tok) As Boolean
            Return x.Kind = TK.Word AndAlso Keywords.Contains(x.U) AndAlso x.U <> "NULL"
        End Function

        ''' <summary>Statement forms: DELETE, UPDATE .. JOIN, TOP, ORDER BY after UNION.</summary>
        Private Shared Function Statements(t As List(Of Tok), con As OleDbConnection) As List(Of Tok)
            Dim f As Integer = NextSolid(t, -1)
            If f < 0 Then Return t
            If t(f).IsWord("DELETE") Then
                t = DeleteForm(t, f, con)
            ElseIf t(f).IsWord("UPDATE") Then
                t = UpdateForm(t, f)
            End If
            Top(t)
            UnionOrder(t)
            t = AliasRefs(t)
            Return t
        End Function

        Private Shared Function DeleteForm(t As List(Of Tok), f As Integer, con As OleDbConnection) As List(Of Tok)
            Dim fromAt As Integer = -1
            For k As Integer = f + 1 To t.Count - 1
                If t(k).IsWord("FROM") Then fromAt = k : Exit For
            Next
            If fromAt < 0 Then Return t
            Dim between As String = Join(t.GetRange(f + 1, fromAt - f - 1)).Trim()
            Dim rest As List(Of Tok) = t.GetRange(fromAt + 1, t.Count - fromAt - 1)
            Dim hasJoin As Boolean = rest.Exists(Function(x) x.IsWord("JOIN"))
            If Not hasJoin Then
                ' DELETE * FROM T / DELETE T.* FROM T WHERE ..
                Return Tokenize("DELETE FROM " & Join(rest))
            End If
            ' DELETE T.* FROM T INNER JOIN L ON .. WHERE ..
            Dim target As String = between
            If target.EndsWith(".*") Then target = target.Substring(0, target.Length - 2).Trim()
            If target = "*" OrElse target = "" Then
                Dim ft As Integer = NextSolid(rest, -1)
                target = rest(ft).Text
            End If
            ' The rows by their key (a table WITHOUT ROWID has no rowid).
            Dim keys As List(Of String) = KeyColumns(con.Sqlite, Unq(target))
            If keys.Count = 0 Then keys.Add("rowid")
            Return Tokenize("DELETE FROM " & target & " WHERE (" & String.Join(",", keys) & ") IN (SELECT " & target & "." & String.Join("," & target & ".", keys) & " FROM " & Join(rest).TrimEnd().TrimEnd(";"c) & ")")
        End Function

        ''' <summary>The primary key's columns of a table of the main database, bracketed, in key order.</summary>
        Friend Shared Function KeyColumns(con As SqliteConnection, table As String) As List(Of String)
            Dim keys As New SortedList(Of Long, String)
            Using cmd As SqliteCommand = con.CreateCommand()
                cmd.CommandText = "PRAGMA main.table_info([" & table & "])"
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        If r.GetInt64(5) > 0 Then keys.Add(r.GetInt64(5), "[" & r.GetString(1) & "]")
                    End While
                End Using
            End Using
            Return keys.Values.ToList()
        End Function

        ''' <summary>
        ''' A SELECT from one table read with key info whose list leaves out that table's key: Jet hands the key columns on
        ''' after the list's own, so the rows read can be written back through them.
        ''' </summary>
        Friend Shared Sub AddKeys(cmd As SqliteCommand)
            Dim t As List(Of Tok) = Tokenize(cmd.CommandText)
            If NextSolid(t, -1) < 0 OrElse Not t(NextSolid(t, -1)).IsWord("SELECT") Then Return
            ' The FROM of this SELECT: one table, no join or union.
            Dim depth As Integer = 0, f As Integer = -1
            For k As Integer = 0 To t.Count - 1
                If t(k).IsOp("(") Then depth += 1
                If t(k).IsOp(")") Then depth -= 1
                If depth <> 0 Then Continue For
                If f < 0 AndAlso t(k).IsWord("FROM") Then f = k
                If f >= 0 AndAlso (t(k).IsWord("JOIN", "UNION") OrElse t(k).IsOp(",")) Then Return
            Next
            If f < 0 OrElse NextSolid(t, f) < 0 Then Return
            Dim have As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Using r As SqliteDataReader = cmd.ExecuteReader(CommandBehavior.SchemaOnly)
                For Each row As DataRow In r.GetSchemaTable().Rows
                    have.Add("[" & row("BaseColumnName").ToString() & "]")
                Next
            End Using
            Dim keys As List(Of String) = KeyColumns(cmd.Connection, Unq(t(NextSolid(t, f)).Text)).FindAll(Function(k) Not have.Contains(k))
            If keys.Count = 0 Then Return
            t.Insert(f, New Tok(TK.Word, ", " & String.Join(", ", keys) & " "))
            cmd.CommandText = Join(t)
        End Sub

        ''' <summary>UPDATE a [AS x] INNER JOIN b [AS y] ON c SET x.f=.., .. WHERE w  ->  UPDATE a AS x SET f=.. FROM b AS y WHERE (c) AND (w)</summary>
        Private Shared Function UpdateForm(t As List(Of Tok), f As Integer) As List(Of Tok)
            Dim setAt As Integer = -1
            Dim depth As Integer = 0
            For k As Integer = f + 1 To t.Count - 1
                If t(k).IsOp("(") Then depth += 1
                If t(k).IsOp(")") Then depth -= 1
                If depth = 0 AndAlso t(k).IsWord("SET") Then setAt = k : Exit For
            Next
            If setAt < 0 Then Return t
            Dim head As List(Of Tok) = t.GetRange(f + 1, setAt - f - 1).FindAll(Function(x) Not (x.IsOp("(") OrElse x.IsOp(")")))
            If Not head.Exists(Function(x) x.IsWord("JOIN")) Then Return t
            ' Parens only group the joins; the ON conditions keep theirs in the text of the conditions below.
            Dim headAll As List(Of Tok) = t.GetRange(f + 1, setAt - f - 1)
            ' Tables: name [AS alias], separated by JOIN; conditions after ON up to the next JOIN keyword group.
            Dim tables As New List(Of String())   ' {name, alias}
            Dim conds As New List(Of String)
            Dim mode As Integer = 0 ' 0 table, 1 condition
            depth = 0
            Dim tblToks As New List(Of Tok)
            Dim condToks As New List(Of Tok)
            Dim flushTable = Sub()
                                 Dim sol As List(Of Tok) = tblToks.FindAll(Function(x) x.Kind <> TK.Space AndAlso Not x.IsOp("(") AndAlso Not x.IsOp(")"))
                                 If sol.Count = 0 Then Return
                                 Dim nm As String = sol(0).Text
                                 Dim idx As Integer = 1
                                 ' schema.table
                                 If sol.Count >= 3 AndAlso sol(1).IsOp(".") Then nm = nm & "." & sol(2).Text : idx = 3
                                 Dim al As String = ""
                                 If idx < sol.Count AndAlso sol(idx).IsWord("AS") Then idx += 1
                                 If idx < sol.Count Then al = sol(idx).Text
                                 tables.Add(New String() {nm, al})
                                 tblToks.Clear()
                             End Sub
            Dim flushCond = Sub()
                                ' strip unbalanced parens at the ends that belonged to the join grouping
                                Dim s As String = Join(condToks).Trim()
                                condToks.Clear()
                                If s = "" Then Return
                                conds.Add(Balance(s))
                            End Sub
            For Each x As Tok In headAll
                If x.IsWord("INNER", "LEFT", "RIGHT", "OUTER", "JOIN") Then
                    If mode = 0 Then flushTable() Else flushCond()
                    mode = 0
                    Continue For
                End If
                If x.IsWord("ON") AndAlso mode = 0 Then
                    flushTable()
                    mode = 1
                    Continue For
                End If
                If mode = 0 Then tblToks.Add(x) Else condToks.Add(x)
            Next
            If mode = 0 Then flushTable() Else flushCond()
            ' SET list and WHERE
            Dim tail As List(Of Tok) = t.GetRange(setAt + 1, t.Count - setAt - 1)
            While tail.Count > 0 AndAlso (tail(tail.Count - 1).Kind = TK.Space OrElse tail(tail.Count - 1).IsOp(";"))
                tail.RemoveAt(tail.Count - 1)
            End While
            Dim whereAt As Integer = -1
            depth = 0
            For k As Integer = 0 To tail.Count - 1
                If tail(k).IsOp("(") Then depth += 1
                If tail(k).IsOp(")") Then depth -= 1
                If depth = 0 AndAlso tail(k).IsWord("WHERE") Then whereAt = k : Exit For
            Next
            Dim setToks As List(Of Tok) = If(whereAt >= 0, tail.GetRange(0, whereAt), tail)
            Dim whereText As String = If(whereAt >= 0, Join(tail.GetRange(whereAt + 1, tail.Count - whereAt - 1)).Trim().TrimEnd(";"c), "")
            ' Target: the qualifier of the first assignment.
            Dim q As String = ""
            Dim s0 As Integer = NextSolid(setToks, -1)
            If s0 >= 0 Then
                Dim d As Integer = NextSolid(setToks, s0)
                If d >= 0 AndAlso setToks(d).IsOp(".") Then q = Unq(setToks(s0).Text)
            End If
            Dim ti As Integer = 0
            For k As Integer = 0 To tables.Count - 1
                If String.Equals(Unq(If(tables(k)(1) <> "", tables(k)(1), tables(k)(0))), q, StringComparison.OrdinalIgnoreCase) OrElse
                   tables(k)(1) = "" AndAlso String.Equals(Unq(tables(k)(0)), q, StringComparison.OrdinalIgnoreCase) Then ti = k : Exit For
            Next
            ' Assignments: strip the target's qualifier from the left-hand names.
            Dim assigns As New StringBuilder()
            depth = 0
            Dim atLeft As Boolean = True
            Dim sk As Integer = 0
            While sk < setToks.Count
                Dim x As Tok = setToks(sk)
                If x.IsOp("(") Then depth += 1
                If x.IsOp(")") Then depth -= 1
                If atLeft AndAlso (x.Kind = TK.Word OrElse x.Kind = TK.Bracket) Then
                    Dim d As Integer = NextSolid(setToks, sk)
                    If d >= 0 AndAlso setToks(d).IsOp(".") Then
                        sk = NextSolid(setToks, d)
                        x = setToks(sk)
                    End If
                    assigns.Append(x.Text)
                    atLeft = False
                    sk += 1
                    Continue While
                End If
                If depth = 0 AndAlso x.IsOp(",") Then atLeft = True
                assigns.Append(x.Text)
                sk += 1
            End While
            Dim sb As New StringBuilder()
            sb.Append("UPDATE ").Append(tables(ti)(0))
            If tables(ti)(1) <> "" Then sb.Append(" AS ").Append(tables(ti)(1))
            sb.Append(" SET ").Append(assigns.ToString().Trim())
            Dim others As New List(Of String)
            For k As Integer = 0 To tables.Count - 1
                If k = ti Then Continue For
                others.Add(tables(k)(0) & If(tables(k)(1) <> "", " AS " & tables(k)(1), ""))
            Next
            sb.Append(" FROM ").Append(String.Join(", ", others))
            Dim w As New List(Of String)
            For Each c As String In conds
                w.Add("(" & c & ")")
            Next
            If whereText <> "" Then w.Add("(" & whereText & ")")
            If w.Count > 0 Then sb.Append(" WHERE ").Append(String.Join(" AND ", w))
            Return Tokenize(sb.ToString())
        End Function

        Private Shared Function Unq(s As String) As String
            Return s.Trim().Trim("["c, "]"c)
        End Function

        ''' <summary>Drops parens left unmatched at either end (they grouped the joins).</summary>
        Private Shared Function Balance(s As String) As String
            Dim t As List(Of Tok) = Tokenize(s)
            Dim depth As Integer = 0
            Dim keep As New List(Of Tok)
            For Each x As Tok In t
                If x.IsOp("(") Then depth += 1
                If x.IsOp(")") Then
                    If depth = 0 Then Continue For
                    depth -= 1
                End If
                keep.Add(x)
            Next
            ' Surplus "(" at the start.
            While depth > 0
                Dim f As Integer = keep.FindIndex(Function(x) x.IsOp("("))
                If f < 0 Then Exit While
                keep.RemoveAt(f)
                depth -= 1
            End While
            Return Join(keep).Trim()
        End Function

        ''' <summary>Jet lets a select list name an alias given earlier in it (.. AS Price1, Price1): the expression itself.</summary>
        Private Shared Function AliasRefs(t As List(Of Tok)) As List(Of Tok)
            For i As Integer = 0 To t.Count - 1
                If Not t(i).IsWord("SELECT") Then Continue For
                ' The select list: up to FROM at this level.
                Dim items As New List(Of List(Of Tok))
                Dim cur As New List(Of Tok)
                Dim depth As Integer = 0
                Dim e As Integer = -1
                For k As Integer = i + 1 To t.Count - 1
                    If t(k).IsOp("(") Then depth += 1
                    If t(k).IsOp(")") Then
                        If depth = 0 Then Exit For
                        depth -= 1
                    End If
                    If depth = 0 AndAlso (t(k).IsWord("FROM") OrElse t(k).IsWord("UNION") OrElse t(k).IsOp(";")) Then e = k : Exit For
                    If depth = 0 AndAlso t(k).IsOp(",") Then
                        items.Add(cur) : cur = New List(Of Tok)
                    Else
                        cur.Add(t(k))
                    End If
                Next
                If e < 0 Then Continue For
                items.Add(cur)
                Dim aliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Dim changed As Boolean = False
                Dim texts As New List(Of String)
                For Each it As List(Of Tok) In items
                    Dim sol As List(Of Tok) = it.FindAll(Function(x) x.Kind <> TK.Space)
                    Dim text As String = Join(it)
                    If sol.Count = 1 AndAlso (sol(0).Kind = TK.Word OrElse sol(0).Kind = TK.Bracket) AndAlso aliases.ContainsKey(Unq(sol(0).Text)) Then
                        text = " (" & aliases(Unq(sol(0).Text)) & ") AS [" & Unq(sol(0).Text) & "]"
                        changed = True
                    ElseIf sol.Count >= 3 AndAlso sol(sol.Count - 2).IsWord("AS") Then
                        Dim nm As String = Unq(sol(sol.Count - 1).Text)
                        Dim asAt As Integer = it.LastIndexOf(sol(sol.Count - 2))
                        If Not aliases.ContainsKey(nm) Then aliases(nm) = Join(it.GetRange(0, asAt)).Trim()
                    End If
                    texts.Add(text)
                Next
                If Not changed Then Continue For
                Dim r As New List(Of Tok)(t.GetRange(0, i + 1))
                r.AddRange(Tokenize(String.Join(",", texts) & " "))
                r.AddRange(t.GetRange(e, t.Count - e))
                Return AliasRefs(r)
            Next
            Return t
        End Function

        ''' <summary>SELECT [DISTINCT] TOP n .. -> SELECT [DISTINCT] .. LIMIT n at the end of that SELECT.</summary>
        Private Shared Sub Top(t As List(Of Tok))
            Dim i As Integer = 0
            While i < t.Count
                If t(i).IsWord("TOP") Then
                    Dim p As Integer = PrevSolid(t, i)
                    Dim nn As Integer = NextSolid(t, i)
                    If p >= 0 AndAlso (t(p).IsWord("SELECT") OrElse t(p).IsWord("DISTINCT") OrElse t(p).IsWord("DISTINCTROW") OrElse t(p).IsWord("ALL")) AndAlso nn >= 0 AndAlso t(nn).Kind = TK.Num Then
                        Dim n As String = t(nn).Text
                        Dim last As Integer = nn
                        Dim pc As Integer = NextSolid(t, nn)
                        If pc >= 0 AndAlso t(pc).IsWord("PERCENT") Then last = pc
                        ' End of this SELECT: the ")" closing its level, a UNION at its level, ";" or the end.
                        Dim depth As Integer = 0
                        Dim e As Integer = t.Count
                        For k As Integer = last + 1 To t.Count - 1
                            If t(k).IsOp("(") Then depth += 1
                            If t(k).IsOp(")") Then
                                If depth = 0 Then e = k : Exit For
                                depth -= 1
                            End If
                            If depth = 0 AndAlso (t(k).IsOp(";") OrElse t(k).IsWord("UNION")) Then e = k : Exit For
                        Next
                        ' Any PERCENT after the number is dropped here, so TOP 10 PERCENT gives 10
                        ' rows, where Jet gives ten percent of the rows. LIMIT also cuts rows that
                        ' tie on the last ORDER BY value, which Jet's TOP returns in full.
                        t.Insert(e, New Tok(TK.Word, " LIMIT " & n & " "))
                        t.RemoveRange(i, last - i + 1)
                        Continue While
                    End If
                End If
                i += 1
            End While
        End Sub

        ''' <summary>After UNION, SQLite's ORDER BY names result columns: T.[c] -> [c].</summary>
        Private Shared Sub UnionOrder(t As List(Of Tok))
            Dim depth As Integer = 0
            Dim lastUnion As Integer = -1
            For k As Integer = 0 To t.Count - 1
                If t(k).IsOp("(") Then depth += 1
                If t(k).IsOp(")") Then depth -= 1
                If depth = 0 AndAlso t(k).IsWord("UNION") Then lastUnion = k
            Next
            If lastUnion < 0 Then Return
            depth = 0
            Dim orderAt As Integer = -1
            For k As Integer = lastUnion To t.Count - 1
                If t(k).IsOp("(") Then depth += 1
                If t(k).IsOp(")") Then depth -= 1
                If depth = 0 AndAlso t(k).IsWord("ORDER") Then orderAt = k
            Next
            If orderAt < 0 Then Return
            Dim k2 As Integer = orderAt
            While k2 < t.Count - 1
                If (t(k2).Kind = TK.Word OrElse t(k2).Kind = TK.Bracket) AndAlso t(k2 + 1).IsOp(".") Then
                    t.RemoveRange(k2, 2)
                    Continue While
                End If
                k2 += 1
            End While
        End Sub
    End Class
End Namespace
