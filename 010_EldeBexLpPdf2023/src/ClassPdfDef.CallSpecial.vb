Option Strict Off
Option Explicit On

Partial Friend Class ClassPdfDef

    ''' <summary>
    ''' Evaluates the rule of one report, section and column: JOKEN decides and VALUE gives the
    ''' result, then JOKEN2/VALUE2 and JOKEN3/VALUE3 are tried in turn. A pair with no JOKEN
    ''' entries counts as met. Returns Nothing when no pair is met or none is defined. The area
    ''' an INAREA step records is kept from the condition unless the value records its own.
    ''' </summary>
    Private Function CalcStack(ByRef tJoken(,,,) As Object, ByVal eReport As EnumReport, ByVal eSection As EnumSection, ByVal eCol As EnumCol,
                               Optional ByRef sConText As String = "", Optional ByRef vConValue As Object = Nothing,
                               Optional ByRef cXMin As Decimal = 0, Optional ByRef cYMin As Decimal = 0,
                               Optional ByRef cX1S As Decimal = 0, Optional ByRef cY1S As Decimal = 0,
                               Optional ByRef sText As String = "", Optional ByRef cX1 As Decimal = 0, Optional ByRef cY1 As Decimal = 0,
                               Optional ByRef cTfs As Decimal = 0, Optional ByRef sInArea As String = "",
                               Optional ByRef cRowHeight As Decimal = -1, Optional ByRef cBaseY1 As Decimal = 0,
                               Optional ByRef sConTextLine As String = "", Optional ByRef cConTextLineY As Decimal = -999,
                               Optional ByRef lCurrentPage As Integer = 0, Optional ByRef clsMatrix As ClassAnalyzeAsGrid = Nothing,
                               Optional ByRef sConTextLineWithY As String = "") As Object
        Dim ePair() As EnumStackType = {EnumStackType.esttJoken, EnumStackType.esttJoken2, EnumStackType.esttJoken3}
        Dim i As Integer
        Dim vJoken As Object
        Dim vValue As Object
        Dim vResult As Object
        Dim sArea As String

        On Error Resume Next

        CalcStack = Nothing
        sInArea = ""
        For i = 0 To ePair.Length - 1
            vJoken = tJoken(eReport, eSection, eCol, ePair(i))
            vValue = tJoken(eReport, eSection, eCol, ePair(i) + 1)
            If StackCount(vJoken) = 0 AndAlso StackCount(vValue) = 0 Then Continue For

            If StackCount(vJoken) > 0 Then
                sArea = ""
                vResult = CalcStackSub(vJoken, sConText, vConValue, cXMin, cYMin, cX1S, cY1S, sText, cX1, cY1, cTfs, sArea, cRowHeight, cBaseY1, sConTextLine, cConTextLineY, lCurrentPage, clsMatrix, sConTextLineWithY)
                If sArea <> "" Then sInArea = sArea
                If Not IsTrue(vResult) Then Continue For
                ' A met condition without a value gives the condition's own result.
                If StackCount(vValue) = 0 Then
                    CalcStack = vResult
                    Exit Function
                End If
            End If

            sArea = ""
            vResult = CalcStackSub(vValue, sConText, vConValue, cXMin, cYMin, cX1S, cY1S, sText, cX1, cY1, cTfs, sArea, cRowHeight, cBaseY1, sConTextLine, cConTextLineY, lCurrentPage, clsMatrix, sConTextLineWithY)
            If sArea <> "" Then sInArea = sArea
            CalcStack = vResult
            Exit Function
        Next

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>Entries of a stack (the array keeps one empty slot at its end).</summary>
    Private Function StackCount(ByVal vStack As Object) As Integer
        If Not IsArray(vStack) Then Return 0
        Return UBound(vStack, 2)
    End Function

    Private Function IsTrue(ByVal v As Object) As Boolean
        If v Is Nothing Then Return False
        If TypeOf v Is Boolean Then Return CBool(v)
        If IsNumeric(v) Then Return CDbl(v) <> 0
        Return Len(CStr(v)) > 0
    End Function

    ''' <summary>
    ''' Runs the special routines the SPECIAL rule of each report names. The value is a list of
    ''' names separated by ",", each the routine's name after "SetMdbStreamHeadSpecial" (case does
    ''' not matter), with its further arguments after ":" (for example
    ''' "Kokudokoutuusyou:True,DeleteNullLine"). A routine whose first parameter is a report gets
    ''' the report the rule belongs to.
    ''' </summary>
    Private Sub SetMdbStreamHeadSpecial()
        Dim eRep As EnumReport
        Dim v As Object
        Dim sNames() As String

        On Error Resume Next

        For eRep = EnumReport.erepInfo To EnumReport.erepDaicho
            v = CalcStack(mtJokenValue, eRep, EnumSection.esecReport, EnumCol.ecolSpecial)
            If IsNothing(v) Then Continue For
            If TypeOf v Is Boolean Then Continue For
            sNames = Split(ThatsNull(v), ",")
            For Each sName As String In sNames
                If Trim(sName) <> "" Then CallSpecial(eRep, Trim(sName))
            Next
        Next eRep

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub CallSpecial(ByVal eRep As EnumReport, ByVal sSpecial As String)
        Dim sArgs() As String = Split(sSpecial, ":")
        Dim sMethod As String = "SetMdbStreamHeadSpecial" & Trim(sArgs(0))
        Dim lArgs As Integer = sArgs.Length - 1
        For Each m As Reflection.MethodInfo In Me.GetType().GetMethods(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
            If String.Compare(m.Name, sMethod, StringComparison.OrdinalIgnoreCase) <> 0 Then Continue For
            Dim p() As Reflection.ParameterInfo = m.GetParameters()
            Dim lFirst As Integer = If(p.Length > 0 AndAlso p(0).ParameterType Is GetType(EnumReport), 1, 0)
            If p.Length - lFirst <> lArgs Then Continue For
            Dim vArgs(p.Length - 1) As Object
            If lFirst = 1 Then vArgs(0) = eRep
            For k As Integer = lFirst To p.Length - 1
                Dim t As Type = p(k).ParameterType
                If t.IsByRef Then t = t.GetElementType()
                vArgs(k) = CTypeDynamic(Trim(sArgs(k - lFirst + 1)), t)
            Next
            m.Invoke(Me, vArgs)
            Exit Sub
        Next
        ' An unknown name is reported and skipped.
        Trace.WriteLine("EldeBexLpPdf2023: SPECIAL " & sSpecial & " is not known")
    End Sub

#Region "列挙型 (追加)"
    ''' <summary>Indexes of mcoToId, by line level of the definition file.</summary>
    Private Enum EnumIndex
        eiReport = 0
        eiSection = 1
        eiCol = 2
        eiStacks = 3
    End Enum

    Private Enum EnumMstCol
        ColName = EnumIndex.eiCol
    End Enum

    ''' <summary>MUSI flags; they are Or-ed (same values as mlMUSI_*).</summary>
    Private Enum EnumMusi
        emusiNone = 0
        emusiOnThis = 1
        emusiOnUnder = 2
        emusiOffThis = 4
        emusiOffUnder = 8
    End Enum

    ''' <summary>BODYDELIMITER values: 1 and 3 start a book, 2 ends one, 4 ends it before the next.</summary>
    Private Enum EnumBodyDelimiter
        eBODYDELIMITER_HEADTOP = 1
        eBODYDELIMITER_HEADEND = 2
        eBODYDELIMITER_HEADTOPTHIS = 3
        eBODYDELIMITER_HEADENDNEXT = 4
    End Enum

    ''' <summary>UserCodeType values hold the report id of the price table a code points to.</summary>
    Private Enum EnumUserCodeType
        EUTUserCode6 = EnumReport.erepDaika1
    End Enum

    Private Enum EnumHeadUserType
        任意選択 = EnumReport.erepEnd + 1
    End Enum
#End Region

End Class
