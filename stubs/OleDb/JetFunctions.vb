' Part of the stand-in for the Jet OLE DB provider (see OleDbConnection.vb): the Jet functions the code's SQL calls, as
' SQLite functions (Mono.Data.Sqlite.SqliteFunction), with Jet's results: True = -1, Null-blind &, banker's Round,
' Val reading the leading number of a text. LEFT/RIGHT/ISNULL (SQLite keywords) and &, MOD are renamed by JetSql.vb.
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetFunctions
        Private Shared mbRegistered As Boolean

        Friend Shared Sub Register()
            If mbRegistered Then Return
            mbRegistered = True
            For Each t As Type In GetType(JetFunctions).GetNestedTypes(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
                If t.IsSubclassOf(GetType(SqliteFunction)) Then SqliteFunction.RegisterFunction(t)
            Next
        End Sub

        Private Shared Function IsNull(v As Object) As Boolean
            Return v Is Nothing OrElse TypeOf v Is DBNull
        End Function

        Private Shared Function Txt(v As Object) As String
            If IsNull(v) Then Return Nothing
            If TypeOf v Is Double Then Return CDbl(v).ToString("R", CultureInfo.InvariantCulture)
            If TypeOf v Is Byte() Then Return Text.Encoding.UTF8.GetString(CType(v, Byte()))
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Num(v As Object) As Double
            If IsNull(v) Then Return 0
            If TypeOf v Is String Then
                Dim d As Double
                If Double.TryParse(CStr(v).Trim(), NumberStyles.Any, CultureInfo.InvariantCulture, d) Then Return d
                Throw JetError.Make(3464, "抽出条件でデータ型が一致しません。")
            End If
            Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A whole number as SQLite's integer, else the double.</summary>
        Private Shared Function Back(d As Double) As Object
            If d = Math.Floor(d) AndAlso Math.Abs(d) < 9.0E+15 Then Return CLng(d)
            Return d
        End Function

        <SqliteFunction(Name:="JETLEFT", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Friend Class FLeft
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                Dim s As String = Txt(args(0))
                If s Is Nothing Then Return DBNull.Value
                Dim n As Integer = CInt(Num(args(1)))
                ' A negative length gives an empty string here, whereas Left in Jet raises an
                ' invalid procedure call error.
                Return If(n >= s.Length, s, s.Substring(0, Math.Max(0, n)))
            End Function
        End Class

        <SqliteFunction(Name:="JETRIGHT", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Friend Class FRight
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                Dim s As String = Txt(args(0))
                If s Is Nothing Then Return DBNull.Value
                Dim n As Integer = CInt(Num(args(1)))
                ' A negative length gives an empty string here, whereas Right in Jet raises an
                ' invalid procedure call error.
                Return If(n >= s.Length, s, s.Substring(s.Length - Math.Max(0, n)))
            End Function
        End Class

        <SqliteFunction(Name:="MID", Arguments:=-1, FuncType:=FunctionType.Scalar)>
        Friend Class FMid
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                Dim s As String = Txt(args(0))
                If s Is Nothing Then Return DBNull.Value
                Dim st As Integer = CInt(Num(args(1))) - 1
                If st >= s.Length Then Return ""
                If args.Length < 3 OrElse IsNull(args(2)) Then Return s.Substring(st)
                Dim n As Integer = CInt(Num(args(2)))
                Return s.Substring(st, Math.Min(n, s.Length - st))
            End Function
        End Class

        <SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FLen
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                Dim s As String = Txt(args(0))
                If s Is Nothing Then Return DBNull.Value
                Return CLng(s.Length)
            End Function
        End Class

        <SqliteFunction(Name:="INSTR", Arguments:=-1, FuncType:=FunctionType.Scalar)>
        Friend Class FInStr
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                Dim st As Integer = 1
                Dim a As Object = args(0), b As Object = If(args.Length > 1, args(1), Nothing)
                If args.Length >= 3 Then
                    st = CInt(Num(args(0)))
                    a = args(1)
                    b = args(2)
                End If
                If IsNull(a) OrElse IsNull(b) Then Return DBNull.Value
                Dim s As String = Txt(a), f As String = Txt(b)
                If st > s.Length Then Return 0L
                Return CLng(s.IndexOf(f, st - 1, StringComparison.OrdinalIgnoreCase) + 1)
            End Function
        End Class

        <SqliteFunction(Name:="JETISNULL", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FIsNull
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                Return If(IsNull(args(0)), -1L, 0L)
            End Function
        End Class

        <SqliteFunction(Name:="IIF", Arguments:=3, FuncType:=FunctionType.Scalar)>
        Friend Class FIIf
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                Dim c As Boolean = Not IsNull(args(0)) AndAlso Num(args(0)) <> 0
                Return If(c, args(1), args(2))
            End Function
        End Class

        <SqliteFunction(Name:="JETCAT", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Friend Class FCat
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                If IsNull(args(0)) AndAlso IsNull(args(1)) Then Return DBNull.Value
                Return Txt(args(0)) & Txt(args(1))
            End Function
        End Class

        <SqliteFunction(Name:="JETMOD", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Friend Class FMod
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                If IsNull(args(0)) OrElse IsNull(args(1)) Then Return DBNull.Value
                Dim a As Long = CLng(Math.Round(Num(args(0)), MidpointRounding.ToEven))
                Dim b As Long = CLng(Math.Round(Num(args(1)), MidpointRounding.ToEven))
                If b = 0 Then Throw JetError.Make(11, "0 で除算しました。")
                Return a Mod b
            End Function
        End Class

        <SqliteFunction(Name:="POWER", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Friend Class FPower
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                If IsNull(args(0)) OrElse IsNull(args(1)) Then Return DBNull.Value
                Return Math.Pow(Num(args(0)), Num(args(1)))
            End Function
        End Class

        <SqliteFunction(Name:="VAL", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FVal
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                If IsNull(args(0)) Then Return DBNull.Value
                If Not TypeOf args(0) Is String Then Return Back(Num(args(0)))
                Return Back(Conversion.Val(CStr(args(0))))
            End Function
        End Class

        <SqliteFunction(Name:="CCUR", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FCCur
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                If IsNull(args(0)) Then Return DBNull.Value
                ' The value is rounded to four places as Jet's CCur does, but it comes back as a
                ' Double, whereas Jet's CCur yields a Currency value.
                Return CDbl(Math.Round(CDec(Num(args(0))), 4, MidpointRounding.ToEven))
            End Function
        End Class

        <SqliteFunction(Name:="INT", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Friend Class FInt
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                If IsNull(args(0)) Then Return DBNull.Value
                Return Back(Math.Floor(Num(args(0))))
            End Function
        End Class

        <SqliteFunction(Name:="ROUND", Arguments:=-1, FuncType:=FunctionType.Scalar)>
        Friend Class FRound
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                If IsNull(args(0)) Then Return DBNull.Value
                Dim n As Integer = If(args.Length > 1 AndAlso Not IsNull(args(1)), CInt(Num(args(1))), 0)
                Return CDbl(Math.Round(CDec(Num(args(0))), n, MidpointRounding.ToEven))
            End Function
        End Class
    End Class
End Namespace
