' Evaluates per-sub minimum-price check formulas for one Big index and compares each result with a
' head price total. Setting BigIndex loads names, formulas, inputs and comparison settings from
' the MinPrice table. The caller then fills head rows with SetHeadData, runs HoseiHeadPrice to
' build correction totals, sets both MitIndex slots and calls Calc. Calc sends each formula
' through a pipeline: tokenize it, bracket the function arguments, strip any assignment target,
' substitute head prices, inputs and earlier variables, convert to postfix and evaluate, storing
' the result under the target or 答え. GetData and SetData then read and write the per-sub results
' and settings.
Option Strict Off
Option Explicit On

''' <summary>
''' Every method and property except ClearHeadData uses On Error Resume Next, so a failing step
''' leaves its target unchanged and execution carries on instead of raising to the caller.
''' </summary>
Friend Class ClassMinPrice
    ''' <summary>
    ''' Big key used in both MinPrice queries; -1 until BigIndex is assigned.
    ''' </summary>
    Private mlBigIndex As Integer
    ''' <summary>
    ''' Set from the MinPrice row with Mdl 0 and Sml 0, or through SetData.
    ''' </summary>
    Private msMainName As String
    ''' <summary>
    ''' One check item, stored at index Mdl-1 for MinPrice rows whose Mdl is 1 or more.
    ''' </summary>
    Private Structure udtSub
        Dim sSubName As String
        ''' <summary>
        ''' VBFixedArray(10) declares upper bound 10, giving eleven formula slots 0 to 10, which
        ''' match Sml 100 to 110 and the 0-to-10 loop in Calc; sFormulaString and sFormulaResult
        ''' hold the substituted text and the value for the same slot.
        ''' </summary>
        <VBFixedArray(10)> Dim sFormula() As String
        <VBFixedArray(10)> Dim sFormulaString() As String
        <VBFixedArray(10)> Dim sFormulaResult() As Decimal
        ''' <summary>
        ''' Upper bound 3 gives four slots, but formulas and display strings only use slots 0 to 2,
        ''' as 入力1 to 入力3.
        ''' </summary>
        <VBFixedArray(3)> Dim sInputName() As String
        <VBFixedArray(3)> Dim sInputData() As String
        <VBFixedArray(3)> Dim sInputExplain() As String
        ''' <summary>
        ''' Head name the check compares against; LoadData passes it through CheckStandardWord so
        ''' the short forms match GetHeadName2Recode.
        ''' </summary>
        Dim sCompareIndex As String
        Dim sCompareFormula As String
        Dim sCompareAnswer As String
        ''' <summary>
        ''' Filled by Calc: cCheckPrice is the head price of the compare target, cCalcPrice the
        ''' value of 答え after all formulas of the sub ran.
        ''' </summary>
        Dim cCheckPrice As Decimal
        Dim cCalcPrice As Decimal
        ''' <summary>
        ''' Filled by Calc only for targets 4000 and 5000: the name of the other tax side and
        ''' cCalcPrice converted to it.
        ''' </summary>
        Dim sCompareIndex2 As String
        Dim cCalcPrice2 As Decimal
        ''' <summary>
        ''' Gets sCompareAnswer when the comparison holds, otherwise an empty string.
        ''' </summary>
        Dim sAnswer As String

        ''' <summary>
        ''' Structure arrays start as Nothing, so every new element must be initialized before its
        ''' slots are written; New, LoadData and SetHeadData do this.
        ''' </summary>
        Public Sub Initialize()
            ReDim sFormula(10)
            ReDim sFormulaString(10)
            ReDim sFormulaResult(10)
            ReDim sInputName(3)
            ReDim sInputData(3)
            ReDim sInputExplain(3)
        End Sub
    End Structure
    Private muSub() As udtSub

    ''' <summary>
    ''' Corrections built by HoseiHeadPrice and applied in GetHeadData, each array indexed by the
    ''' mit index 0 to 3; the two Boolean switches come from MinPrice rows with Mdl -1.
    ''' </summary>
    Private mbHoseiIppanBelowTumiage As Boolean
    Private mcHoseiIppanBelowTumiageT(3) As Decimal
    Private mcHoseiIppanBelowTumiageI(3) As Decimal
    Private mbHoseiKikiSeparate As Boolean
    Private mcHoseiKikiPrice(3) As Decimal
    Private mcHoseiFukuriPrice(3) As Decimal

    ''' <summary>
    ''' One head row: a record code key, a code, and four prices, one per mit index.
    ''' </summary>
    Private Structure udtHeadData
        Dim sRecode As String
        Dim sCode As String
        <VBFixedArray(3)> Dim cPrice() As Decimal

        Public Sub Initialize()
            ReDim cPrice(3)
        End Sub
    End Structure
    ''' <summary>
    ''' Kept apart from the array because the array always has at least one slot; a count of 0 means
    ''' slot 0 is unused.
    ''' </summary>
    Private mlHeadDataCount As Integer
    Private muHeadData() As udtHeadData

    ''' <summary>
    ''' Named formula result. Calc resets the list per sub to the single entry 答え, so names do not
    ''' carry from one sub to the next.
    ''' </summary>
    Private Structure udtVariable
        Dim sName As String
        Dim cAnswer As Decimal
    End Structure
    Private mlVariableCount As Integer
    Private muVariable() As udtVariable

    ''' <summary>
    ''' Slot 0 picks the price column used inside formulas, slot 1 the column used for the check
    ''' price.
    ''' </summary>
    Private mnMitIndex(1) As Integer

    ''' <summary>
    ''' Set by CalcFormula on unbalanced brackets and by CalcRPN on an unknown token; reset at the
    ''' start of each formula.
    ''' </summary>
    Private mbErrorFormula As Boolean

    ''' <summary>
    ''' Starts with one empty sub, one unused head row and an empty variable list, so SubCount is 1
    ''' before any load.
    ''' </summary>
    Public Sub New()
        On Error Resume Next

        mlBigIndex = -1
        ReDim muSub(0)
        muSub(0).Initialize()
        mlHeadDataCount = 0
        ReDim muHeadData(0)
        muHeadData(0).Initialize()
        mlVariableCount = 0
        ReDim muVariable(0)

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Public Property BigIndex() As Integer
        Get
            On Error Resume Next

            BigIndex = mlBigIndex
        End Get
        Set(ByVal Value As Integer)
            On Error Resume Next

            mlBigIndex = Value
            ' Every assignment reloads from the database, even when the value is unchanged.
            LoadData()
        End Set
    End Property

    Public ReadOnly Property SubCount() As Integer
        Get
            On Error Resume Next

            ' Counts array slots, so it is 1 when nothing was loaded.
            SubCount = UBound(muSub) + 1
        End Get
    End Property

    ''' <summary>
    ''' Default property: obj(i, j) = v stores v as input data. Both indexes are zero-based, unlike
    ''' the sub index of GetData; out-of-range indexes are silently ignored.
    ''' </summary>
    Default Public WriteOnly Property InputValue(ByVal nSubIndex As Integer, ByVal nInputIndex As Integer) As String
        Set(ByVal Value As String)
            On Error Resume Next

            muSub(nSubIndex).sInputData(nInputIndex) = Value
        End Set
    End Property

    Public WriteOnly Property MitIndex(ByVal nIndex As Integer) As Integer
        Set(ByVal Value As Integer)
            On Error Resume Next

            mnMitIndex(nIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Puts the head list back to one unused slot with a count of 0, the same state New sets up.
    ''' </summary>
    Public Sub ClearHeadData()

        ReDim muHeadData(0)
        muHeadData(0).Initialize()
        mlHeadDataCount = 0

    End Sub

    ''' <summary>
    ''' Upserts by record code: an existing row keeps its position and gets the new code and prices,
    ''' while a new record code is appended. With a count of 0 the spare slot 0 is reused, since
    ''' ReDim Preserve to upper bound 0 keeps the one slot. Row order matters to HoseiHeadPrice.
    ''' </summary>
    Public Sub SetHeadData(ByVal sRecode As String, ByVal sCode As String, ByVal cPrice1 As Decimal, ByVal cPrice2 As Decimal, ByVal cPrice3 As Decimal, ByVal cPrice4 As Decimal)
        On Error Resume Next
        Dim CC As Integer

        For CC = 0 To mlHeadDataCount - 1
            If muHeadData(CC).sRecode = sRecode Then Exit For
        Next CC
        ' The search loop leaves CC equal to the count when no row matched.
        If CC > mlHeadDataCount - 1 Then
            mlHeadDataCount = mlHeadDataCount + 1
            ReDim Preserve muHeadData(mlHeadDataCount - 1)
            CC = muHeadData.GetUpperBound(0)
            muHeadData(CC).Initialize()
            muHeadData(CC).sRecode = sRecode
        End If
        muHeadData(CC).sCode = ThatsNull(sCode)
        muHeadData(CC).cPrice(0) = cPrice1
        muHeadData(CC).cPrice(1) = cPrice2
        muHeadData(CC).cPrice(2) = cPrice3
        muHeadData(CC).cPrice(3) = cPrice4

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds the sub array and the correction switches from MinPrice. Mdl picks the target (-1
    ''' for switches, 0 for the main name, n for sub n-1) and Sml the field within it.
    ''' </summary>
    Private Sub LoadData()
        On Error Resume Next

        Dim Index As Integer
        Dim SmlIndex As Integer
        Dim sSQL As String

        ' The highest Mdl sets the number of subs; below 1 the method returns without touching any
        ' state, so earlier data stays.
        Index = gclsDbExp.ExecuteScalarInteger("SELECT MAX(Mdl) FROM MinPrice WHERE Big=" & CStr(mlBigIndex))
        If Index < 1 Then
            Exit Sub
        End If
        ReDim muSub(Index - 1)
        For Index = 0 To muSub.GetUpperBound(0)
            muSub(Index).Initialize()
        Next Index
        ' Cleared before reading so the switches reflect only the Mdl -1 rows of this Big index.
        mbHoseiIppanBelowTumiage = False
        mbHoseiKikiSeparate = False

        sSQL = "SELECT * FROM MinPrice WHERE Big=" & CStr(mlBigIndex)
        Using DT = gclsDbExp.DataTable(sSQL)
            If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                For I = 0 To DT.Rows.Count - 1
                    Index = ThatsNullInt(DT.Rows(I)("Mdl"))
                    SmlIndex = ThatsNullInt(DT.Rows(I)("Sml"))
                    ' Sml 1 sets mbHoseiIppanBelowTumiage and Sml 2 sets mbHoseiKikiSeparate, each
                    ' turned on when Text1 is nonzero.
                    If Index = -1 Then
                        Select Case SmlIndex
                            Case 1
                                mbHoseiIppanBelowTumiage = (ThatsNullNum(DT.Rows(I)("Text1"), 0) <> 0)
                            Case 2
                                mbHoseiKikiSeparate = (ThatsNullNum(DT.Rows(I)("Text1"), 0) <> 0)
                        End Select
                    ElseIf Index = 0 Then
                        Select Case SmlIndex
                            Case 0      '名称
                                msMainName = ThatsNull(DT.Rows(I)("Text1"))
                        End Select
                    Else
                        With muSub(Index - 1)
                            Select Case SmlIndex
                                Case 0      '名称
                                    .sSubName = ThatsNull(DT.Rows(I)("Text1"))
                                ' Sml 1 to 99 land here and are ignored.
                                Case Is < 100   '未使用
                                Case Is < 200   '計算式
                                    ' Sml 100 to 110 fill formula slots 0 to 10; higher values in
                                    ' the 100s are dropped.
                                    If SmlIndex - 100 <= UBound(.sFormula) Then .sFormula(SmlIndex - 100) = ThatsNull(DT.Rows(I)("Text1"))
                                Case Is < 300   '入力項目
                                    ' The tens digit picks the input slot and the units digit the
                                    ' field: Sml 212 gives Int(12*0.1) = 1 and 212 Mod 10 = 2, the
                                    ' data of slot 1.
                                    If Int((SmlIndex - 200) * 0.1) <= UBound(.sInputName) Then
                                        Select Case SmlIndex Mod 10
                                            Case 1  '項目 
                                                .sInputName(ThatsNullInt(Int(SmlIndex - 200) * 0.1)) = ThatsNull(DT.Rows(I)("Text1"))
                                            Case 2  '数量
                                                .sInputData(ThatsNullInt(Int(SmlIndex - 200) * 0.1)) = ThatsNull(DT.Rows(I)("Text1"))
                                            Case 3  '説明
                                                .sInputExplain(ThatsNullInt(Int(SmlIndex - 200) * 0.1)) = ThatsNull(DT.Rows(I)("Text1"))
                                        End Select
                                    End If
                                ' Sml 300, 301 and 302 hold the compare target, the operator and
                                ' the answer text.
                                Case 300   '比較項目
                                    .sCompareIndex = CheckStandardWord(ThatsNull(DT.Rows(I)("Text1")))
                                Case 301   '計算式
                                    .sCompareFormula = ThatsNull(DT.Rows(I)("Text1"))
                                Case 302   '結果
                                    .sCompareAnswer = ThatsNull(DT.Rows(I)("Text1"))
                            End Select
                        End With
                    End If
                Next I
            End If
        End Using

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Splits a formula into tokens: numbers, operators, commas and names. lPrevStatus holds the
    ''' class of the last token (0 start, 1 number, 2 operator, 3 name) and decides whether a minus
    ''' is a sign or a subtraction. Example: A=-5+3 gives A, =, -5, +, 3, while 7-2 gives 7, -, 2.
    ''' </summary>
    Private Sub GetInfixArray(ByVal sIn As String, ByRef sOut() As String)
        On Error Resume Next

        Dim sTemp As String
        Dim lIndex As Integer
        Dim lPrevStatus As Integer
        Dim sTempWork As String
        Dim CC As Integer
        Dim lOut As Integer

        lOut = 0
        ReDim sOut(0)

        lPrevStatus = 0

        For lIndex = 1 To Len(sIn)
            sTemp = Mid(sIn, lIndex, 1)
            Select Case sTemp
                Case "1", "2", "3", "4", "5", "6", "7", "0", "8", "9", "."    '数値
                    lPrevStatus = 1
                Case "=", ")", "+", "-", "*", "/", "(", "<", ">", "^"         '演算子
                    ' A minus starts a signed number at the start or after an operator, open
                    ' bracket or comma, and subtracts after a number, a name or a closing bracket.
                    If sTemp = "-" Then
                        Select Case lPrevStatus
                            Case 0      '通常
                                lPrevStatus = 1
                            Case 1
                                lPrevStatus = 2
                            Case 2
                                If lOut > 0 Then
                                    Select Case Left(sOut(lOut - 1), 1)
                                        Case "=", "+", "-", "*", "/", "(", ",", "<", ">", "^"     '演算子
                                            lPrevStatus = 1
                                        Case Else
                                            lPrevStatus = 2
                                    End Select
                                Else
                                    lPrevStatus = 1
                                End If
                            Case 3
                                lPrevStatus = 2
                        End Select
                    Else
                        lPrevStatus = 2
                    End If
                Case ","      '演算子
                    lPrevStatus = 2
                Case Else
                    lPrevStatus = 3
            End Select
            Select Case lPrevStatus
                Case 1              'これまでの数値に連結
                    sTempWork = sTemp
                    For CC = lIndex + 1 To Len(sIn)
                        sTemp = Mid(sIn, CC, 1)
                        Select Case sTemp
                            Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0", "."
                                sTempWork = sTempWork & sTemp
                            Case Else
                                Exit For
                        End Select
                    Next CC
                    lOut = lOut + 1
                    ReDim Preserve sOut(lOut - 1)
                    ' A minus with no digits after it, as before a bracket or a name, is stored as
                    ' an operator token.
                    If sTempWork = "-" Then
                        sOut(lOut - 1) = sTempWork
                        lPrevStatus = 2
                    Else
                        sOut(lOut - 1) = ThatsNullNum(sTempWork, 0)
                    End If
                    ' Moves to the last consumed character; the For step then lands on the first
                    ' unread one.
                    lIndex = CC - 1
                Case 2                                 '固定値
                    sTempWork = sTemp
                    ' A < or > is joined with a following =, > or < into one token such as <= or
                    ' <>.
                    If sTemp = "<" Or sTemp = ">" Then
                        If lIndex < Len(sIn) Then
                            Select Case Mid(sIn, lIndex + 1, 1)
                                Case "=", ">", "<"
                                    sTempWork = sTempWork & Mid(sIn, lIndex + 1, 1)
                                    lIndex = lIndex + 1
                            End Select
                        End If
                    End If
                    lOut = lOut + 1
                    ReDim Preserve sOut(lOut - 1)
                    sOut(lOut - 1) = sTempWork
                ' Names run until an operator or comma, so digits stay inside them: 入力1 is a
                ' single token.
                Case 3                                 'これまでの文字に連結
                    sTempWork = sTemp
                    For CC = lIndex + 1 To Len(sIn)
                        sTemp = Mid(sIn, CC, 1)
                        Select Case sTemp
                            Case "<", ">", "=", ")", "+", "-", "*", "/", "(", ",", "^"         '演算子
                                Exit For
                        End Select
                        sTempWork = sTempWork & sTemp
                    Next CC
                    lOut = lOut + 1
                    ReDim Preserve sOut(lOut - 1)
                    sOut(lOut - 1) = sTempWork
                    lIndex = CC - 1
            End Select
        Next lIndex

        ' Restores the two names CalcFormula shortened before narrowing; their full-width brackets
        ' would otherwise turn into ( and ) and be split off as operators.
        For lIndex = 0 To UBound(sOut, 1)
            sOut(lIndex) = CheckStandardWord(sOut(lIndex))
        Next lIndex
    End Sub

    ''' <summary>
    ''' Precedence for ConvertInfix2RP, where higher binds tighter. Operands and unknown tokens get
    ''' 99, so any incoming token pops them off the stack.
    ''' </summary>
    Private Function GetRBPriority(ByVal s As String) As Integer
        On Error Resume Next

        Select Case UCase(Trim(s))
            Case "=" : GetRBPriority = 0
            Case ")" : GetRBPriority = 10

            Case "OR" : GetRBPriority = 11
            Case "AND" : GetRBPriority = 14

            Case "<>" : GetRBPriority = 15
            Case "<" : GetRBPriority = 16
            Case ">" : GetRBPriority = 16
            Case ">=" : GetRBPriority = 16
            Case "<=" : GetRBPriority = 16

            Case "+" : GetRBPriority = 20
            Case "-" : GetRBPriority = 20

            Case "*" : GetRBPriority = 30
            Case "/" : GetRBPriority = 30

            Case "^" : GetRBPriority = 32

            Case "(" : GetRBPriority = 40

            Case "INT" : GetRBPriority = 50
            Case "ROUNDDOWN" : GetRBPriority = 50
            Case "ROUNDUP" : GetRBPriority = 50
            Case "ROUND" : GetRBPriority = 50
            Case "IF" : GetRBPriority = 50
            Case Else : GetRBPriority = 99
        End Select
    End Function

    ''' <summary>
    ''' Converts infix tokens to postfix. Operands are pushed onto the operator stack too and leave
    ''' it when the next token arrives. Function names go to sProcStack with a bracket depth and are
    ''' emitted when their closing bracket brings the depth back to 0. Example: INT ( 5 / 2 ) gives
    ''' 5, 2, /, INT.
    ''' </summary>
    Private Sub ConvertInfix2RP(ByRef sIn() As String, ByRef sOut() As String)
        On Error Resume Next

        Dim lOP As Integer
        Dim sStack() As String
        Dim lIndex As Integer
        Dim sTemp As String
        Dim lTemp As Integer
        Dim lStack As Integer
        Dim lProc As Integer
        Dim sProcStack(,) As String
        Dim lPrior As Integer
        Dim lPriorStack As Integer

        lOP = 0
        ReDim sOut(0)
        lStack = 0
        ReDim sStack(0)
        lProc = 0
        ReDim sProcStack(1, 0)

        For lIndex = 0 To UBound(sIn)
            sTemp = Trim(sIn(lIndex))
            If Len(sTemp) > 0 Then
                If lStack > 0 Then
                    lPriorStack = GetRBPriority(sTemp)
                    lPrior = GetRBPriority(sStack(lStack - 1))
                    ' Pops while the top binds at least as tightly as the new token, stopping at
                    ' an open bracket; equal priorities pop, so 2-3-4 gives 2 3 - 4 -.
                    Do While sStack(lStack - 1) <> "(" And lPriorStack <= lPrior
                        If sStack(lStack - 1) <> "(" And sStack(lStack - 1) <> ")" Then
                            lOP = lOP + 1
                            ReDim Preserve sOut(lOP - 1)
                            sOut(lOP - 1) = sStack(lStack - 1)
                        End If
                        lStack = lStack - 1
                        If lStack <= 0 Then Exit Do
                        ReDim Preserve sStack(lStack - 1)
                        lPrior = GetRBPriority(sStack(lStack - 1))
                    Loop
                End If
                ' Runs after the pop loop, so a function lands after the operators of its last
                ' argument. The depth is kept as a string and counted through implicit conversion
                ' under Option Strict Off.
                For lTemp = 0 To lProc - 1
                    If Len(sProcStack(0, lTemp)) > 0 Then
                        Select Case sTemp
                            Case "("
                                sProcStack(1, lTemp) = sProcStack(1, lTemp) + 1
                            Case ")"
                                sProcStack(1, lTemp) = sProcStack(1, lTemp) - 1
                        End Select
                        If sProcStack(1, lTemp) <= 0 Then
                            lOP = lOP + 1
                            ReDim Preserve sOut(lOP - 1)
                            sOut(lOP - 1) = sProcStack(0, lTemp)
                            sProcStack(0, lTemp) = ""
                        End If
                    End If
                Next lTemp
                Select Case UCase(sTemp)
                    Case "INT", "ROUNDDOWN", "ROUNDUP", "ROUND", "IF"
                        lProc = lProc + 1
                        ReDim Preserve sProcStack(1, lProc - 1)
                        sProcStack(0, lProc - 1) = sTemp
                        sProcStack(1, lProc - 1) = "0"
                    ' A closing bracket is never pushed; it removes the open bracket at which the
                    ' pop loop stopped.
                    Case ")"
                        lStack = lStack - 1
                        If lStack > 0 Then
                            ReDim Preserve sStack(lStack - 1)
                        End If
                    Case Else
                        lStack = lStack + 1
                        ReDim Preserve sStack(lStack - 1)
                        sStack(lStack - 1) = sTemp
                End Select
            End If
        Next lIndex

        ' Drains the remaining stack to the output, skipping brackets.
        Do While lStack <> 0
            If sStack(lStack - 1) <> "(" And sStack(lStack - 1) <> ")" Then
                lOP = lOP + 1
                ReDim Preserve sOut(lOP)
                sOut(lOP - 1) = sStack(lStack - 1)
            End If
            lStack = lStack - 1
            If lStack < 1 Then Exit Sub
            ReDim Preserve sStack(lStack - 1)
        Loop
    End Sub

    ''' <summary>
    ''' Evaluates postfix tokens on a string stack. Each binary operator replaces the top two items
    ''' with its result; comparisons yield -1 for true and 0 for false; IF takes a condition, a
    ''' then-value and an else-value. Division by zero and 0 raised to a negative power both yield
    ''' 0.
    ''' </summary>
    Private Function CalcRPN(ByRef sT() As String) As Decimal
        On Error Resume Next

        Dim lStack As Integer
        Dim sStack() As String
        Dim CC As Integer

        lStack = 0
        ReDim sStack(0)
        For CC = 0 To UBound(sT)
            If Len(sT(CC)) > 0 Then
                If IsNumeric(sT(CC)) Then
                    lStack = lStack + 1
                    ReDim Preserve sStack(lStack - 1)
                    sStack(lStack - 1) = sT(CC)
                Else
                    Select Case UCase(Trim(sT(CC)))
                        Case "/"
                            ' Too few operands ends the loop early; CC then stays within range,
                            ' the result line is skipped and the function returns 0.
                            If lStack - 2 < 0 Then Exit For
                            If ThatsNullNum(sStack(lStack - 1), 0) <> 0 Then
                                sStack(lStack - 2) = ThatsNullNum(sStack(lStack - 2), 0) / ThatsNullNum(sStack(lStack - 1), 0)
                            Else
                                sStack(lStack - 2) = "0"
                            End If
                            lStack = lStack - 1
                        Case "*"
                            If lStack - 2 < 0 Then Exit For
                            sStack(lStack - 2) = ThatsNullNum(sStack(lStack - 2), 0) * ThatsNullNum(sStack(lStack - 1), 0)
                            lStack = lStack - 1
                        Case "-"
                            If lStack - 2 < 0 Then Exit For
                            sStack(lStack - 2) = ThatsNullNum(sStack(lStack - 2), 0) - ThatsNullNum(sStack(lStack - 1), 0)
                            lStack = lStack - 1
                        Case "+"
                            If lStack - 2 < 0 Then Exit For
                            sStack(lStack - 2) = ThatsNullNum(sStack(lStack - 2), 0) + ThatsNullNum(sStack(lStack - 1), 0)
                            lStack = lStack - 1
                        Case "^"
                            If lStack - 2 < 0 Then Exit For
                            If ThatsNullNum(sStack(lStack - 2), 0) <> 0 Or (ThatsNullNum(sStack(lStack - 2), 0) = 0 And ThatsNullNum(sStack(lStack - 1), 0) >= 0) Then
                                sStack(lStack - 2) = System.Math.Pow(ThatsNullNum(sStack(lStack - 2), 0), ThatsNullNum(sStack(lStack - 1), 0))
                            Else
                                sStack(lStack - 2) = "0"
                            End If
                            lStack = lStack - 1
                        Case "="
                            If lStack - 2 < 0 Then Exit For
                            If ThatsNullNum(sStack(lStack - 2), 0) = ThatsNullNum(sStack(lStack - 1), 0) Then
                                sStack(lStack - 2) = "-1"
                            Else
                                sStack(lStack - 2) = "0"
                            End If
                            lStack = lStack - 1
                        Case "<"
                            If lStack - 2 < 0 Then Exit For
                            If ThatsNullNum(sStack(lStack - 2), 0) < ThatsNullNum(sStack(lStack - 1), 0) Then
                                sStack(lStack - 2) = "-1"
                            Else
                                sStack(lStack - 2) = "0"
                            End If
                            lStack = lStack - 1
                        Case "<="
                            If lStack - 2 < 0 Then Exit For
                            If ThatsNullNum(sStack(lStack - 2), 0) <= ThatsNullNum(sStack(lStack - 1), 0) Then
                                sStack(lStack - 2) = "-1"
                            Else
                                sStack(lStack - 2) = "0"
                            End If
                            lStack = lStack - 1
                        Case ">"
                            If lStack - 2 < 0 Then Exit For
                            If ThatsNullNum(sStack(lStack - 2), 0) > ThatsNullNum(sStack(lStack - 1), 0) Then
                                sStack(lStack - 2) = "-1"
                            Else
                                sStack(lStack - 2) = "0"
                            End If
                            lStack = lStack - 1
                        Case ">="
                            If lStack - 2 < 0 Then Exit For
                            If ThatsNullNum(sStack(lStack - 2), 0) >= ThatsNullNum(sStack(lStack - 1), 0) Then
                                sStack(lStack - 2) = "-1"
                            Else
                                sStack(lStack - 2) = "0"
                            End If
                            lStack = lStack - 1

                        Case "INT"
                            If lStack - 1 < 0 Then Exit For
                            sStack(lStack - 1) = Int(ThatsNullNum(sStack(lStack - 1), 0))
                        Case "ROUND"
                            If lStack - 2 < 0 Then Exit For
                            sStack(lStack - 2) = Round(ThatsNullNum(sStack(lStack - 2), 0), ThatsNullInt(sStack(lStack - 1)))
                            lStack = lStack - 1
                        Case "ROUNDDOWN"
                            If lStack - 2 < 0 Then Exit For
                            sStack(lStack - 2) = GW_RoundDown(ThatsNullNum(sStack(lStack - 2), 0), ThatsNullInt(sStack(lStack - 1)))
                            lStack = lStack - 1
                        Case "ROUNDUP"
                            If lStack - 2 < 0 Then Exit For
                            sStack(lStack - 2) = RoundUp(ThatsNullNum(sStack(lStack - 2), 0), ThatsNullInt(sStack(lStack - 1)))
                            lStack = lStack - 1
                        Case "IF"
                            ' IF keeps the then-value when the condition is nonzero: 1 5 7 IF
                            ' leaves 5.
                            If lStack - 3 < 0 Then Exit For
                            If ThatsNullNum(sStack(lStack - 3), 0) <> 0 Then
                                sStack(lStack - 3) = ThatsNull(sStack(lStack - 2))
                            Else
                                sStack(lStack - 3) = ThatsNull(sStack(lStack - 1))
                            End If
                            lStack = lStack - 2
                        ' A token that is neither numeric nor known, such as a name no
                        ' substitution replaced, flags the formula and makes the function return
                        ' 0.
                        Case Else
                            mbErrorFormula = True
                            Exit For
                    End Select
                End If
            End If
        Next CC
        ' Only a loop that ran to the end yields the top of the stack; any extra items below it
        ' are ignored.
        If CC > UBound(sT) Then
            CalcRPN = ThatsNullNum(sStack(lStack - 1), 0)
        End If
    End Function

    ''' <summary>
    ''' Runs every formula of each sub in slot order, so a formula can use variables set by earlier
    ''' slots of the same sub, then computes the check. Returns a list like ,式2,式5 naming the slots
    ''' CalcFormula reported as failed, or an empty string when none failed.
    ''' </summary>
    Public Function Calc() As String
        On Error Resume Next

        Dim lIndex As Integer
        Dim CC As Integer
        Dim sAns As String

        Calc = ""

        For lIndex = 0 To UBound(muSub)
            With muSub(lIndex)
                ' Reset per sub; slot 0 is 答え, where formulas without an assignment store their
                ' result.
                mlVariableCount = 1
                ReDim muVariable(0)
                muVariable(0).sName = "答え"

                For CC = 0 To 10
                    If Len(.sFormula(CC)) > 0 Then
                        If CalcFormula(.sFormula(CC), mnMitIndex(0), lIndex, .sFormulaString(CC), .sFormulaResult(CC)) = True Then
                            Calc = Calc & ",式" & CStr(CC)
                        End If
                    End If
                Next CC

                ' The check price uses mit index slot 1, while the formulas used slot 0. Code 2999
                ' also adds 2010, as ConvertConstValue does for 現場管理費計.
                sAns = GetHeadName2Recode(.sCompareIndex)
                .cCheckPrice = GetHeadData(sAns, "", mnMitIndex(1))
                If sAns = "2999" Then
                    .cCheckPrice = .cCheckPrice + GetHeadData("2010", "", mnMitIndex(1))
                End If
                .cCalcPrice = GetVariableData("答え")

                Dim bRet As Boolean = False
                ' The stored operator reads as check price OP formula result; any other text
                ' leaves bRet False and the answer empty.
                Select Case .sCompareFormula
                    Case ">="
                        bRet = (.cCheckPrice >= .cCalcPrice)
                    Case ">"
                        bRet = (.cCheckPrice > .cCalcPrice)
                    Case "<="
                        bRet = (.cCheckPrice <= .cCalcPrice)
                    Case "<"
                        bRet = (.cCheckPrice < .cCalcPrice)
                End Select
                If bRet = True Then
                    .sAnswer = .sCompareAnswer
                Else
                    .sAnswer = ""
                End If

                ' Tax factor from the percent rate: a rate of 10 gives 1.10.
                Dim cZeiHosei As Decimal = 1 + (gcSyouhizei * 0.01D)
                Select Case GetHeadName2Recode(.sCompareIndex)
                    ' Pre-tax target: the counterpart is the tax-included amount, truncated, so
                    ' 1,000 at 1.10 gives 1,100.
                    Case "4000"
                        .sCompareIndex2 = GetHeadRecode2Name("5000")
                        .cCalcPrice2 = Int(.cCalcPrice * cZeiHosei)
                    ' Tax-included target: start from the truncated quotient and step up until
                    ' adding tax truncates back to the target. For 1,105, 1,105/1.10 = 1,004.5
                    ' gives 1,004, and 1,004*1.10 = 1,104.4 truncates to 1,104, so it steps to
                    ' 1,005, whose 1,105.5 truncates to 1,105. With no match within 105 steps, the
                    ' last value tried stays.
                    Case "5000"
                        .sCompareIndex2 = GetHeadRecode2Name("4000")
                        .cCalcPrice2 = Int(.cCalcPrice / cZeiHosei)
                        If Int(.cCalcPrice2 * cZeiHosei) < .cCalcPrice Then
                            For CC = 1 To 105
                                .cCalcPrice2 = .cCalcPrice2 + 1
                                If Int(.cCalcPrice2 * cZeiHosei) = .cCalcPrice Then
                                    Exit For
                                End If
                            Next CC
                        End If
                End Select
            End With
        Next lIndex
    End Function

    ''' <summary>
    ''' Evaluates one formula and returns True on failure (a raised error or mbErrorFormula) and
    ''' False otherwise. sFormula is ByRef, so the normalized text replaces the stored formula;
    ''' sFomulaCalced and cFomulaResult receive the substituted display text and the value.
    ''' </summary>
    Private Function CalcFormula(ByRef sFormula As String, ByVal nMitIndex As Integer, ByVal lSubIndex As Integer, ByRef sFomulaCalced As String, ByRef cFomulaResult As Decimal) As Boolean
        On Error Resume Next

        Dim sTempGetInfix() As String
        Dim sTempInfix2RP() As String
        Dim sAnswerVariableName As String

        mbErrorFormula = False
        ' Full-width operators become ASCII, and the two names with bracketed suffixes are
        ' shortened before narrowing so their brackets cannot be tokenized; GetInfixArray expands
        ' them again.
        sFormula = Replace(sFormula, "×", "*")
        sFormula = Replace(sFormula, "÷", "/")
        sFormula = Replace(sFormula, "工事価格（税抜）", "工事価格")
        sFormula = Replace(sFormula, "工事費計（税込）", "工事費計")
        ' Uppercase and narrow conversion run before spaces are removed, so full-width spaces
        ' become narrow and are removed too.
        sFormula = Replace(StrConv(sFormula, VbStrConv.Uppercase + VbStrConv.Narrow), " ", "")
        ' Equal lengths after removing each bracket kind mean equal counts: (A+(B) loses 2
        ' characters to one removal and 1 to the other, so it is flagged. Evaluation still
        ' continues.
        If Len(Replace(sFormula, "(", "")) <> Len(Replace(sFormula, ")", "")) Then
            mbErrorFormula = True
        End If
        GetInfixArray(sFormula, sTempGetInfix)

        AddProcBracket(sTempGetInfix)

        ' Must run before ConvertConstValue, or the target name would be replaced by its current
        ' value.
        sAnswerVariableName = MakeVariable(sTempGetInfix)

        ConvertConstValue(sTempGetInfix, nMitIndex, lSubIndex)

        ' Works on the normalized text, not the tokens, and needs the target that MakeVariable
        ' registered to keep the left side.
        ConvertConstFomulaString(sFomulaCalced, sFormula, nMitIndex, lSubIndex)

        ConvertInfix2RP(sTempGetInfix, sTempInfix2RP)

        cFomulaResult = CalcRPN(sTempInfix2RP)

        SetVariable(sAnswerVariableName, cFomulaResult)

        If Err.Number <> 0 OrElse mbErrorFormula = True Then
            CalcFormula = True
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Makes each argument of ROUND, ROUNDDOWN, ROUNDUP and IF a bracketed group, so
    ''' ConvertInfix2RP needs no comma handling: ROUND ( A , 2 ) becomes ROUND ( ( A ) ( 2 ) ). INT
    ''' takes one argument and is left as it is. The loop re-reads the bound on each pass, so it
    ''' reaches nested calls after insertions.
    ''' </summary>
    Private Sub AddProcBracket(ByRef sIn() As String)
        On Error Resume Next

        Dim CC As Integer

        CC = 0
        Do Until CC > UBound(sIn, 1)
            Select Case sIn(CC)
                Case "ROUND", "ROUNDDOWN", "ROUNDUP", "IF"
                    Call AddProcBracket2(sIn, CC + 1)
            End Select
            CC = CC + 1
        Loop
    End Sub

    ''' <summary>
    ''' Inserts an open bracket right after the function name, then scans from the function's own
    ''' bracket, tracking depth in lNum. At depth 1 a comma becomes ) (, and when depth drops to 0 a
    ''' closing bracket is added after it and the scan stops. Commas at deeper levels belong to
    ''' nested calls and are left for their own pass.
    ''' </summary>
    Private Sub AddProcBracket2(ByRef sIn() As String, ByVal lStartCount As Integer)
        On Error Resume Next

        Dim CC As Integer
        Dim nC As Integer
        Dim lNum As Integer

        ReDim Preserve sIn(UBound(sIn, 1) + 1)

        For CC = UBound(sIn, 1) - 1 To lStartCount Step -1
            sIn(CC + 1) = sIn(CC)
        Next CC
        sIn(lStartCount) = "("
        lStartCount = lStartCount + 1

        CC = lStartCount
        Do While CC <= UBound(sIn, 1)
            Select Case sIn(CC)
                Case ","
                    If lNum = 1 Then
                        ReDim Preserve sIn(UBound(sIn, 1) + 1)
                        For nC = UBound(sIn, 1) - 1 To CC Step -1
                            sIn(nC + 1) = sIn(nC)
                        Next nC
                        ' The shift moved the comma to CC+1, where the open bracket overwrites it.
                        sIn(CC) = ")"
                        sIn(CC + 1) = "("
                        CC = CC + 1
                    End If
                Case "("
                    lNum = lNum + 1
                Case ")"
                    lNum = lNum - 1
                    If lNum = 0 Then
                        ReDim Preserve sIn(UBound(sIn, 1) + 1)
                        For nC = UBound(sIn, 1) - 1 To CC Step -1
                            sIn(nC + 1) = sIn(nC)
                        Next nC
                        sIn(CC + 1) = ")"
                        CC = CC + 1
                    End If
            End Select
            If lNum < 1 Then Exit Do
            CC = CC + 1
        Loop
    End Sub

    ''' <summary>
    ''' Stores a result under an existing name; MakeVariable or the reset in Calc must have created
    ''' it, or the value is dropped.
    ''' </summary>
    Private Sub SetVariable(ByRef sAnswerVariableName As String, ByVal cAnswer As Decimal)
        On Error Resume Next

        Dim CC As Integer

        For CC = 0 To mlVariableCount - 1
            If muVariable(CC).sName = sAnswerVariableName Then
                muVariable(CC).cAnswer = cAnswer
                Exit For
            End If
        Next CC
    End Sub

    ''' <summary>
    ''' Detects an assignment NAME = ..., which needs at least three tokens, a non-numeric first
    ''' token and = as the second. It registers the name with value 0 if new, removes the two tokens
    ''' and returns the name; otherwise it returns 答え. X=A+1 leaves A, +, 1 and returns X.
    ''' </summary>
    Private Function MakeVariable(ByRef sIn() As String) As String
        On Error Resume Next

        Dim CC As Integer

        MakeVariable = "答え"
        If UBound(sIn, 1) > 1 Then
            If IsNumeric(sIn(0)) = False And sIn(1) = "=" Then
                MakeVariable = sIn(0)
                For CC = 0 To mlVariableCount - 1
                    If muVariable(CC).sName = sIn(0) Then
                        Exit For
                    End If
                Next CC
                If CC > mlVariableCount - 1 Then
                    mlVariableCount = mlVariableCount + 1
                    ReDim Preserve muVariable(mlVariableCount - 1)
                    muVariable(mlVariableCount - 1).sName = sIn(0)
                End If
                For CC = 0 To UBound(sIn, 1) - 2
                    sIn(CC) = sIn(CC + 2)
                Next CC
                ReDim Preserve sIn(UBound(sIn, 1) - 2)
            End If
        End If
    End Function

    ''' <summary>
    ''' Replaces name tokens with values in three passes: the fixed head names, resolved through
    ''' GetHeadData with this mit index; then 入力1 to 入力3 and the sub's own input names; then the
    ''' variables set so far. A token replaced in an earlier pass no longer matches later names.
    ''' Names must match the narrowed form the tokens have, except the two bracketed names
    ''' CheckStandardWord restores.
    ''' </summary>
    Private Sub ConvertConstValue(ByRef sIn() As String, ByVal nMitIndex As Integer, ByVal lSubIndex As Integer)
        On Error Resume Next

        Dim sName As String
        Dim sRecode As String
        Dim sRecode2 As String
        Dim CC As Integer
        Dim C2 As Integer

        For CC = 0 To 19
            Select Case CC
                Case 0
                    sName = "直接工事費計"
                    sRecode = "1000"
                    sRecode2 = ""
                Case 1
                    sName = "共通仮設費"
                    sRecode = "1999"
                    sRecode2 = ""
                Case 2
                    sName = "共通仮設費積上分"
                    sRecode = "1003"
                    sRecode2 = ""
                Case 3
                    sName = "共通仮設費率分"
                    sRecode = "1001"
                    sRecode2 = ""
                Case 4
                    sName = "ｲﾒｰｼﾞｱｯﾌﾟ経費"
                    sRecode = "1002"
                    sRecode2 = ""
                ' Two names share record code 1002.
                Case 5
                    sName = "現場環境改善費"
                    sRecode = "1002"
                    sRecode2 = ""
                Case 6
                    sName = "純工事費"
                    sRecode = "2000"
                    sRecode2 = ""
                ' The price under sRecode2 is added to that of sRecode, so 現場管理費計 is 2999 plus
                ' 2010.
                Case 7
                    sName = "現場管理費計"
                    sRecode = "2999"
                    sRecode2 = "2010"
                Case 8
                    sName = "現場管理費積上分"
                    sRecode = "2003"
                    sRecode2 = ""
                Case 9
                    sName = "現場管理費"
                    sRecode = "2001"
                    sRecode2 = ""
                Case 10
                    sName = "工事原価"
                    sRecode = "3000"
                    sRecode2 = ""
                Case 11
                    sName = "一般管理費等計"
                    sRecode = "3999"
                    sRecode2 = ""
                Case 12
                    sName = "一般管理費等積上分"
                    sRecode = "3003"
                    sRecode2 = ""
                Case 13
                    sName = "一般管理費等"
                    sRecode = "3001"
                    sRecode2 = ""
                Case 14
                    sName = "工事価格（税抜）"
                    sRecode = "4000"
                    sRecode2 = ""
                Case 15
                    sName = "消費税等相当額"
                    sRecode = "4001"
                    sRecode2 = ""
                Case 16
                    sName = "工事費計（税込）"
                    sRecode = "5000"
                    sRecode2 = ""
                ' These two pseudo codes are handled directly by GetHeadData instead of by a head
                ' row lookup.
                Case 17
                    sName = "消費税係数"
                    sRecode = "消費税係数"
                    sRecode2 = ""
                Case 18
                    sName = "機器単体費"
                    sRecode = "機器単体費"
                    sRecode2 = ""
                Case 19
                    sName = "法定福利費"
                    sRecode = "3011"
                    sRecode2 = ""
            End Select
            For C2 = 0 To UBound(sIn, 1)
                If sIn(C2) = sName Then
                    sIn(C2) = ThatsNull(GetHeadData(sRecode, sRecode2, nMitIndex))
                End If
            Next C2
        Next CC

        For CC = 0 To 2
            sName = "入力" & CStr(CC + 1)
            For C2 = 0 To UBound(sIn, 1)
                If sIn(C2) = sName Then
                    sIn(C2) = ThatsNullNum(muSub(lSubIndex).sInputData(CC), 0)
                End If
                ' The sub's own input name, narrowed like the formula, works as an alias for the
                ' same input data.
                If sIn(C2) = StrConv(muSub(lSubIndex).sInputName(CC), VbStrConv.Narrow) Then
                    sIn(C2) = ThatsNullNum(muSub(lSubIndex).sInputData(CC), 0)
                End If
            Next C2
        Next CC

        For CC = 0 To mlVariableCount - 1
            For C2 = 0 To UBound(sIn, 1)
                If sIn(C2) = muVariable(CC).sName Then
                    sIn(C2) = muVariable(CC).cAnswer
                End If
            Next C2
        Next CC
    End Sub

    ''' <summary>
    ''' Builds a readable copy of the formula, with names replaced by their values through plain
    ''' text replacement. The table holds the head names (including the short forms the formula now
    ''' uses), all variables, 入力1 to 入力3 and the sub's input names, all narrowed. Longer names are
    ''' replaced first, so 共通仮設費積上分 is replaced whole before 共通仮設費 can match inside it.
    ''' </summary>
    Private Sub ConvertConstFomulaString(ByRef sFomulaCalced As String, ByVal sFomula As String, ByVal nMitIndex As Integer, ByVal lSubIndex As Integer)
        On Error Resume Next

        Dim sName As String
        Dim sRecode As String
        Dim sRecode2 As String
        Dim CC As Integer
        Dim C2 As Integer

        Dim sVar(1) As String
        Dim sTempString As String
        Dim sTempValue(,) As String
        Dim lMaxLen As Integer

        sFomulaCalced = sFomula
        If Len(sFomulaCalced) > 0 Then

            ReDim sTempValue(1, 21)
            For CC = 0 To 21
                Select Case CC
                    Case 0
                        sName = "直接工事費計"
                        sRecode = "1000"
                        sRecode2 = ""
                    Case 1
                        sName = "共通仮設費積上分"
                        sRecode = "1003"
                        sRecode2 = ""
                    Case 2
                        sName = "共通仮設費率分"
                        sRecode = "1001"
                        sRecode2 = ""
                    Case 3
                        sName = "共通仮設費"
                        sRecode = "1999"
                        sRecode2 = ""
                    Case 4
                        sName = "ｲﾒｰｼﾞｱｯﾌﾟ経費"
                        sRecode = "1002"
                        sRecode2 = ""
                    Case 5
                        sName = "現場環境改善費"
                        sRecode = "1002"
                        sRecode2 = ""
                    Case 6
                        sName = "純工事費"
                        sRecode = "2000"
                        sRecode2 = ""
                    Case 7
                        sName = "現場管理費計"
                        sRecode = "2999"
                        sRecode2 = "2010"
                    Case 8
                        sName = "現場管理費積上分"
                        sRecode = "2003"
                        sRecode2 = ""
                    Case 9
                        sName = "現場管理費"
                        sRecode = "2001"
                        sRecode2 = ""
                    Case 10
                        sName = "工事原価"
                        sRecode = "3000"
                        sRecode2 = ""
                    Case 11
                        sName = "一般管理費等計"
                        sRecode = "3999"
                        sRecode2 = ""
                    Case 12
                        sName = "一般管理費等積上分"
                        sRecode = "3003"
                        sRecode2 = ""
                    Case 13
                        sName = "一般管理費等"
                        sRecode = "3001"
                        sRecode2 = ""
                    Case 14
                        sName = "工事価格（税抜）"
                        sRecode = "4000"
                        sRecode2 = ""
                    Case 15
                        sName = "消費税等相当額"
                        sRecode = "4001"
                        sRecode2 = ""
                    Case 16
                        sName = "工事費計（税込）"
                        sRecode = "5000"
                        sRecode2 = ""
                    Case 17
                        sName = "工事価格"
                        sRecode = "4000"
                        sRecode2 = ""
                    Case 18
                        sName = "工事費計"
                        sRecode = "5000"
                        sRecode2 = ""
                    Case 19
                        sName = "消費税係数"
                        sRecode = "消費税係数"
                        sRecode2 = ""
                    Case 20
                        sName = "機器単体費"
                        sRecode = "機器単体費"
                        sRecode2 = ""
                    Case 21
                        sName = "法定福利費"
                        sRecode = "3011"
                        sRecode2 = ""
                End Select
                sTempValue(0, CC) = sName
                sTempValue(1, CC) = ThatsNull(GetHeadData(sRecode, sRecode2, nMitIndex))
            Next CC

            For CC = 0 To UBound(muVariable)
                ReDim Preserve sTempValue(1, UBound(sTempValue, 2) + 1)
                sTempValue(0, UBound(sTempValue, 2)) = muVariable(CC).sName
                sTempValue(1, UBound(sTempValue, 2)) = CStr(muVariable(CC).cAnswer)
            Next CC

            For CC = 0 To 2
                sName = "入力" & CStr(CC + 1)
                ReDim Preserve sTempValue(1, UBound(sTempValue, 2) + 1)
                sTempValue(0, UBound(sTempValue, 2)) = sName
                sTempValue(1, UBound(sTempValue, 2)) = ThatsNullNum(muSub(lSubIndex).sInputData(CC), 0)
                If Len(muSub(lSubIndex).sInputName(CC)) > 0 Then
                    ReDim Preserve sTempValue(1, UBound(sTempValue, 2) + 1)
                    sTempValue(0, UBound(sTempValue, 2)) = muSub(lSubIndex).sInputName(CC)
                    sTempValue(1, UBound(sTempValue, 2)) = ThatsNullNum(muSub(lSubIndex).sInputData(CC), 0)
                End If
            Next CC

            For CC = 0 To UBound(sTempValue, 2)
                sTempValue(0, CC) = StrConv(sTempValue(0, CC), VbStrConv.Narrow)
            Next CC

            lMaxLen = 0
            For CC = 0 To UBound(sTempValue, 2)
                If lMaxLen < Len(sTempValue(0, CC)) Then
                    lMaxLen = Len(sTempValue(0, CC))
                End If
            Next CC
            If lMaxLen > 0 Then
                ' A left side that is a known name is kept and shown as NAME = ...; otherwise the
                ' whole text is substituted.
                If InStr(sFomulaCalced, "=") > 0 Then
                    sTempString = Split(sFomulaCalced, "=")(0)
                    For CC = 0 To UBound(sTempValue, 2)
                        If sTempValue(0, CC) = sTempString Then
                            Exit For
                        End If
                    Next CC
                    If CC > UBound(sTempValue, 2) Then
                        sVar(0) = ""
                        sVar(1) = sFomulaCalced
                    Else
                        sVar(0) = sTempString
                        sVar(1) = Mid(sFomulaCalced, InStr(sFomulaCalced, "=") + 1)
                    End If
                Else
                    sVar(0) = ""
                    sVar(1) = sFomulaCalced
                End If
                ' Counts down from the longest name length to 1.
                For C2 = lMaxLen To 1 Step -1
                    For CC = 0 To UBound(sTempValue, 2)
                        If Len(sTempValue(0, CC)) = C2 Then
                            sVar(1) = Replace(sVar(1), sTempValue(0, CC), sTempValue(1, CC))
                        End If
                    Next CC
                Next C2
                If Len(sVar(0)) Then
                    sFomulaCalced = sVar(0) & " = " & sVar(1)
                Else
                    sFomulaCalced = sVar(1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a head name to its record code, returning an empty string for unknown names. Some codes
    ''' have two names, so GetHeadRecode2Name does not always return the name given here.
    ''' </summary>
    Private Function GetHeadName2Recode(ByVal s As String) As String
        On Error Resume Next

        GetHeadName2Recode = ""
        Select Case s
            Case "直接工事費計" : GetHeadName2Recode = "1000"
            Case "共通仮設費" : GetHeadName2Recode = "1999"
            Case "共通仮設費積上分" : GetHeadName2Recode = "1003"
            Case "共通仮設費率分" : GetHeadName2Recode = "1001"
            Case "ｲﾒｰｼﾞｱｯﾌﾟ経費" : GetHeadName2Recode = "1002"
            Case "現場環境改善費" : GetHeadName2Recode = "1002"
            Case "純工事費" : GetHeadName2Recode = "2000"
            Case "現場管理費計" : GetHeadName2Recode = "2999"
            Case "現場管理費積上分" : GetHeadName2Recode = "2003"
            Case "現場管理費" : GetHeadName2Recode = "2001"
            Case "工事原価" : GetHeadName2Recode = "3000"
            Case "一般管理費等計" : GetHeadName2Recode = "3999"
            Case "一般管理費等積上分" : GetHeadName2Recode = "3003"
            Case "一般管理費等" : GetHeadName2Recode = "3001"
            Case "工事価格（税抜）" : GetHeadName2Recode = "4000"
            Case "消費税等相当額" : GetHeadName2Recode = "4001"
            Case "消費税相当額" : GetHeadName2Recode = "4001"
            Case "工事費計（税込）" : GetHeadName2Recode = "5000"
        End Select
    End Function

    ''' <summary>
    ''' Reverse map used for the tax counterparts and for SetData TargetRecode; 1002 maps back only
    ''' to ｲﾒｰｼﾞｱｯﾌﾟ経費, and unknown codes give an empty string.
    ''' </summary>
    Private Function GetHeadRecode2Name(ByVal sRecode As String) As String
        On Error Resume Next

        GetHeadRecode2Name = ""
        Select Case sRecode
            Case "1000" : GetHeadRecode2Name = "直接工事費計"
            Case "1999" : GetHeadRecode2Name = "共通仮設費"
            Case "1003" : GetHeadRecode2Name = "共通仮設費積上分"
            Case "1001" : GetHeadRecode2Name = "共通仮設費率分"
            Case "1002" : GetHeadRecode2Name = "ｲﾒｰｼﾞｱｯﾌﾟ経費"
            Case "2000" : GetHeadRecode2Name = "純工事費"
            Case "2999" : GetHeadRecode2Name = "現場管理費計"
            Case "2003" : GetHeadRecode2Name = "現場管理費積上分"
            Case "2001" : GetHeadRecode2Name = "現場管理費"
            Case "3000" : GetHeadRecode2Name = "工事原価"
            Case "3999" : GetHeadRecode2Name = "一般管理費等計"
            Case "3003" : GetHeadRecode2Name = "一般管理費等積上分"
            Case "3001" : GetHeadRecode2Name = "一般管理費等"
            Case "4000" : GetHeadRecode2Name = "工事価格（税抜）"
            Case "4001" : GetHeadRecode2Name = "消費税等相当額"
            Case "5000" : GetHeadRecode2Name = "工事費計（税込）"
        End Select
    End Function

    ''' <summary>
    ''' Returns a head price for one mit index. 消費税係数 returns 1 plus the percent rate at once.
    ''' Otherwise the first row with sRecode is read, the first row with sRecode2 is added, missing
    ''' tax values are derived, and the corrections from HoseiHeadPrice are applied.
    ''' </summary>
    Private Function GetHeadData(ByVal sRecode As String, ByVal sRecode2 As String, ByVal nMitIndex As Integer) As Decimal
        On Error Resume Next

        If sRecode = "消費税係数" Then
            Return 1 + (gcSyouhizei / 100)
        ElseIf sRecode = "機器単体費" Then
            GetHeadData = mcHoseiKikiPrice(nMitIndex)
        End If
        Dim C2 As Integer
        For C2 = 0 To mlHeadDataCount - 1
            If muHeadData(C2).sRecode = sRecode Then
                GetHeadData = muHeadData(C2).cPrice(nMitIndex)
                Exit For
            End If
        Next C2
        If Len(sRecode2) > 0 Then
            For C2 = 0 To mlHeadDataCount - 1
                If muHeadData(C2).sRecode = sRecode2 Then
                    GetHeadData = GetHeadData + muHeadData(C2).cPrice(nMitIndex)
                    Exit For
                End If
            Next C2
        End If

        ' When 4001 or 5000 comes out as 0, it is derived from the 4000 price through
        ' CalcSyouhizei.
        If GetHeadData = 0 And (sRecode = "4001" Or sRecode = "5000") Then
            Dim cTemp As Decimal = Me.GetHeadData("4000", "", nMitIndex)
            If cTemp <> 0 Then
                Select Case sRecode
                    Case "4001" : GetHeadData = CalcSyouhizei(cTemp, False)
                    Case "5000" : GetHeadData = CalcSyouhizei(cTemp, True)
                End Select
            End If
        End If

        ' 3999 always includes the 3011 total that HoseiHeadPrice collects.
        Select Case sRecode
            Case "3999"
                GetHeadData = GetHeadData + mcHoseiFukuriPrice(nMitIndex)
        End Select

        ' The 31xx totals move into 1000 and out of 3999 and 3003: a 3101 row of 500 adds 500 to
        ' 1000 and takes 500 from each of the other two.
        If mbHoseiIppanBelowTumiage = True Then
            Select Case sRecode
                Case "1000"
                    GetHeadData = GetHeadData + mcHoseiIppanBelowTumiageT(nMitIndex)
                Case "3999", "3003"
                    GetHeadData = GetHeadData + mcHoseiIppanBelowTumiageI(nMitIndex)
            End Select
        End If

        ' The equipment price is taken out of 1000 when the separate switch is on.
        If mbHoseiKikiSeparate = True Then
            Select Case sRecode
                Case "1000"
                    GetHeadData = GetHeadData - mcHoseiKikiPrice(nMitIndex)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Returns 0 when no variable has the name.
    ''' </summary>
    Private Function GetVariableData(ByRef sName As String) As Decimal
        On Error Resume Next

        Dim CC As Integer
        For CC = 0 To mlVariableCount - 1
            If muVariable(CC).sName = sName Then
                Return muVariable(CC).cAnswer
            End If
        Next CC
    End Function

    ''' <summary>
    ''' Reads a value by code name, case-insensitively. lSubIndex is one-based here, so 1 reads
    ''' muSub(0). Unknown codes and bad indexes give an empty string. lVariableIndex is the formula
    ''' slot for FormulaCalc and FormulaResult.
    ''' </summary>
    Public Function GetData(ByRef sCode As String, Optional ByVal lSubIndex As Integer = 0, Optional ByVal lVariableIndex As Integer = 0) As String
        On Error Resume Next

        GetData = ""

        lSubIndex = lSubIndex - 1
        Select Case UCase(sCode)
            Case UCase("MainName") : GetData = msMainName
            Case UCase("SubName") : GetData = muSub(lSubIndex).sSubName
            Case UCase("CompareTarget") : GetData = muSub(lSubIndex).sCompareIndex
            Case UCase("CompareAnswer") : GetData = muSub(lSubIndex).sCompareAnswer
            Case UCase("CompareFormula") : GetData = muSub(lSubIndex).sCompareFormula
            ' For 2999 the result lists both codes summed into the check price, as 2999,2010.
            Case UCase("CompareTargetRecode")
                GetData = GetHeadName2Recode(muSub(lSubIndex).sCompareIndex)
                If GetData = "2999" Then
                    GetData = GetData & ",2010"
                End If
            Case UCase("FormulaCalc") : GetData = muSub(lSubIndex).sFormulaString(lVariableIndex)
            Case UCase("FormulaResult") : GetData = ThatsNull(muSub(lSubIndex).sFormulaResult(lVariableIndex))
            Case UCase("InputValue1") : GetData = muSub(lSubIndex).sInputName(0) & vbTab & muSub(lSubIndex).sInputData(0) & vbTab & muSub(lSubIndex).sInputExplain(0)
            Case UCase("InputValue2") : GetData = muSub(lSubIndex).sInputName(1) & vbTab & muSub(lSubIndex).sInputData(1) & vbTab & muSub(lSubIndex).sInputExplain(1)
            Case UCase("InputValue3") : GetData = muSub(lSubIndex).sInputName(2) & vbTab & muSub(lSubIndex).sInputData(2) & vbTab & muSub(lSubIndex).sInputExplain(2)
            Case UCase("TargetPrice") : GetData = muSub(lSubIndex).cCheckPrice
            Case UCase("CalcPrice") : GetData = muSub(lSubIndex).cCalcPrice
            Case UCase("Answer") : GetData = muSub(lSubIndex).sAnswer
            Case UCase("CompareTarget2") : GetData = muSub(lSubIndex).sCompareIndex2
            Case UCase("CalcPrice2") : GetData = muSub(lSubIndex).cCalcPrice2
            Case UCase("HoseiIppanBelowTumiage") : GetData = CStr(ThatsNullNum(mbHoseiIppanBelowTumiage, 0))
        End Select
    End Function

    ''' <summary>
    ''' Writes settings by code name. lSubIndex is zero-based here, unlike in GetData. TargetIndex
    ''' stores a name as given, while TargetRecode converts a code to its name.
    ''' </summary>
    Public Sub SetData(ByVal sCode As String, ByVal lSubIndex As Integer, ByVal sValue As String, Optional ByVal lFormulaIndex As Integer = 0)
        On Error Resume Next

        Select Case UCase(sCode)
            Case UCase("MainName") : msMainName = sValue
            Case UCase("SubName") : muSub(lSubIndex).sSubName = sValue
            Case UCase("Formula") : muSub(lSubIndex).sFormula(lFormulaIndex) = sValue
            Case UCase("TargetIndex") : muSub(lSubIndex).sCompareIndex = sValue
            Case UCase("CompareAnswer") : muSub(lSubIndex).sCompareAnswer = sValue
            Case UCase("CompareFormula") : muSub(lSubIndex).sCompareFormula = sValue
            Case UCase("TargetRecode") : muSub(lSubIndex).sCompareIndex = GetHeadRecode2Name(sValue)
            Case UCase("InputValue1")
                ' Tab-separated name, data and explanation; ReDim Preserve pads or trims to three
                ' fields, so a missing field becomes Nothing instead of raising.
                Dim sStr() As String = Split(sValue, vbTab)
                ReDim Preserve sStr(2)
                muSub(lSubIndex).sInputName(0) = sStr(0)
                muSub(lSubIndex).sInputData(0) = sStr(1)
                muSub(lSubIndex).sInputExplain(0) = sStr(2)
            Case UCase("InputValue2")
                Dim sStr() As String = Split(sValue, vbTab)
                ReDim Preserve sStr(2)
                muSub(lSubIndex).sInputName(1) = sStr(0)
                muSub(lSubIndex).sInputData(1) = sStr(1)
                muSub(lSubIndex).sInputExplain(1) = sStr(2)
            Case UCase("InputValue3")
                Dim sStr() As String = Split(sValue, vbTab)
                ReDim Preserve sStr(2)
                muSub(lSubIndex).sInputName(2) = sStr(0)
                muSub(lSubIndex).sInputData(2) = sStr(1)
                muSub(lSubIndex).sInputExplain(2) = sStr(2)
            Case UCase("TargetPrice") : muSub(lSubIndex).cCheckPrice = ThatsNullNum(sValue, 0)
            Case UCase("CalcPrice") : muSub(lSubIndex).cCalcPrice = ThatsNullNum(sValue, 0)
            Case UCase("Answer") : muSub(lSubIndex).sAnswer = sValue
            Case UCase("HoseiIppanBelowTumiage") : mbHoseiIppanBelowTumiage = ThatsNullBln(sValue, False)
        End Select
    End Sub

    ''' <summary>
    ''' Expands 工事価格 and 工事費計 to the full names that GetHeadName2Recode and ConvertConstValue
    ''' expect; any other text returns unchanged.
    ''' </summary>
    Private Function CheckStandardWord(ByVal s As String) As String
        On Error Resume Next

        Select Case s
            Case "工事価格" : s = "工事価格（税抜）"
            Case "工事費計" : s = "工事費計（税込）"
        End Select

        If Err.Number <> 0 Then Err.Clear()
        Return s
    End Function

    ''' <summary>
    ''' Builds the correction totals GetHeadData uses, so it must run after the head rows are set
    ''' and before Calc. It scans the rows in insertion order: 3011 prices build up in
    ''' mcHoseiFukuriPrice, a 3001 row turns on collection for later rows whose code starts with 31,
    ''' and a 4000 row ends the scan.
    ''' </summary>
    Friend Sub HoseiHeadPrice()

        Dim bHoseiIppanBelowTumiageMOD As Boolean

        On Error Resume Next

        ' ReDim clears the three totals so repeated calls do not add up; the equipment prices are
        ' reset one by one below.
        ReDim mcHoseiIppanBelowTumiageT(3)
        ReDim mcHoseiIppanBelowTumiageI(3)
        ReDim mcHoseiFukuriPrice(3)

        For lCount = 0 To CInt(muHeadData.Length) - 1
            Select Case muHeadData(lCount).sRecode
                Case "3001"
                    bHoseiIppanBelowTumiageMOD = True
                Case "3011"
                    For lIndex = 0 To 3
                        mcHoseiFukuriPrice(lIndex) = mcHoseiFukuriPrice(lIndex) + muHeadData(lCount).cPrice(lIndex)
                    Next
                Case "4000"
                    Exit For
                Case Else
                    If bHoseiIppanBelowTumiageMOD = True Then
                        If muHeadData(lCount).sRecode.StartsWith("31") Then
                            For lIndex = 0 To 3
                                mcHoseiIppanBelowTumiageT(lIndex) = mcHoseiIppanBelowTumiageT(lIndex) + muHeadData(lCount).cPrice(lIndex)
                                mcHoseiIppanBelowTumiageI(lIndex) = mcHoseiIppanBelowTumiageI(lIndex) - muHeadData(lCount).cPrice(lIndex)
                            Next lIndex
                        End If
                    End If
            End Select
        Next lCount

        ' Equipment price for each mit index from gclsDataExp; it stays 0 when NoMatch is True and
        ' is otherwise taken from Total.
        For lIndex = 0 To 3
            mcHoseiKikiPrice(lIndex) = 0
            Call gclsDataExp.FindFirst(-1, 80, 7, lIndex, 0)
            If gclsDataExp.NoMatch = True Then
            Else
                mcHoseiKikiPrice(lIndex) = ThatsNullNum(gclsDataExp.Total, 0)
            End If
        Next lIndex

        If Err.Number <> 0 Then Err.Clear()
    End Sub
End Class
