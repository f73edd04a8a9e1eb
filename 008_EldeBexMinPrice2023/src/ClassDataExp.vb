' Keeps an in-memory list of records, each keyed by four integers (Big, Mdl, Sml, Kind) and
' carrying three decimal and six string values, read and written through properties that act on
' the record under a cursor. Add, FindFirst and FindNext match on any subset of the keys, where
' -999999 means "any value", and they move the cursor and set the NoMatch flag. MoveFirst,
' MoveNext and Eof walk the list. A lazy sort orders records by the four keys before a scan from
' the start, and it resets the cursor, so a position taken before a sort is not kept. LoadWorkDB
' and SaveWorkDB move the whole list to and from a database table through classHandleDatabase.
Option Explicit On
Public Class ClassDataExp

    ''' <summary>
    ''' One record. The four integer keys are the only fields FindFirst and Sort compare; the other
    ''' fields are just carried along and copied.
    ''' </summary>
    Private Structure TypeExp
        Dim Big As Integer
        Dim Mdl As Integer
        Dim Sml As Integer
        Dim Kind As Integer
        Dim Result As Decimal
        Dim Total As Decimal
        Dim Move As Decimal
        Dim LclStr1 As String
        Dim LclStr2 As String
        Dim LclStr3 As String
        Dim LclStr4 As String
        Dim LclStr5 As String
        Dim LclStr6 As String
        ''' <summary>
        ''' Resets a slot to zeros and empty strings so a newly grown or placeholder slot reads as
        ''' "" rather than Nothing.
        ''' </summary>
        Friend Sub Init()
            Big = 0
            Mdl = 0
            Sml = 0
            Kind = 0
            Result = 0
            Total = 0
            Move = 0
            LclStr1 = ""
            LclStr2 = ""
            LclStr3 = ""
            LclStr4 = ""
            LclStr5 = ""
            LclStr6 = ""
        End Sub
    End Structure
    ''' <summary>
    ''' Always holds at least one element: Clear and Delete keep a single initialised placeholder
    ''' when empty, so mlExpCount, not the array length, is the record count.
    ''' </summary>
    Private mtExp() As TypeExp
    Private mlExpCount As Integer
    ''' <summary>
    ''' Index of the current record used by every value property. It can sit past the end after
    ''' MoveNext, which is why each accessor checks CheckCurrentPosition.
    ''' </summary>
    Private mlCurrentPos As Integer
    ''' <summary>
    ''' A single bookmark slot written by RemainPos and read by ResumePos. Clear and Sort reset it
    ''' to 0.
    ''' </summary>
    Private mlRemainPos As Integer
    Private mbNoMatch As Boolean = True
    ''' <summary>
    ''' Set by Add. Cleared by Clear, by Sort, and by the Big, Mdl and Sml setters whenever a
    ''' current record exists. The Kind setter and the value setters leave it alone.
    ''' </summary>
    Private bNeedSort As Boolean

    ''' <summary>
    ''' Clear builds the one-element placeholder array, so the counters start in the empty state.
    ''' </summary>
    Friend Sub New()
        On Error Resume Next

        Clear()

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns True when a record already matches the supplied keys; the cursor is then left on
    ''' that record and nothing is appended. Otherwise it appends a record holding the supplied keys
    ''' (omitted keys become 0), moves the cursor to it and returns False. Example: with (1,2,7,0)
    ''' stored, Add(1,2) returns True because Sml and Kind act as wildcards.
    ''' </summary>
    Public Function Add(Optional ByVal nBig As Integer = -999999, Optional nMdl As Integer = -999999, _
                        Optional ByVal nSml As Integer = -999999, Optional nKind As Integer = -999999) As Boolean

        On Error Resume Next

        Dim blnExist As Boolean
        ' With no keys given no search runs, so a bare Add() always appends; LoadWorkDB relies on
        ' this.
        If nBig <> -999999 Or nMdl <> -999999 Or nSml <> -999999 Or nKind <> -999999 Then
            blnExist = FindFirst(nBig, nMdl, nSml, nKind)
        Else
            blnExist = False
        End If
        If blnExist = False Then
            mlExpCount = mlExpCount + 1
            ' Grows the array by one slot per append, copying the existing elements each time.
            ReDim Preserve mtExp(mlExpCount - 1)
            mtExp(mlExpCount - 1).Init()
            If nBig <> -999999 Then mtExp(mlExpCount - 1).Big = nBig
            If nMdl <> -999999 Then mtExp(mlExpCount - 1).Mdl = nMdl
            If nSml <> -999999 Then mtExp(mlExpCount - 1).Sml = nSml
            If nKind <> -999999 Then mtExp(mlExpCount - 1).Kind = nKind
            mlCurrentPos = mlExpCount - 1
        End If
        ' NoMatch reads True right after an append and False when an existing record was reused.
        mbNoMatch = Not blnExist
        bNeedSort = True
        Return blnExist

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Removes every record matching the supplied keys. Omitting all four matches everything and
    ''' empties the list. Each pass restarts the search from position 0 because Delete shifts later
    ''' records down.
    ''' </summary>
    Friend Sub DeleteRange(Optional ByVal nBig As Integer = -999999, Optional nMdl As Integer = -999999, _
                      Optional ByVal nSml As Integer = -999999, Optional nKind As Integer = -999999)
        On Error Resume Next

        Dim lSavedCurrentPos As Integer = mlCurrentPos
        FindFirst(nBig, nMdl, nSml, nKind)
        While NoMatch = False
            Delete()
            FindFirst(nBig, nMdl, nSml, nKind)
        End While
        ' The saved index is restored as a plain number, so after removals it can refer to a later
        ' record or lie past the last one.
        mlCurrentPos = lSavedCurrentPos

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Does nothing when the cursor is not on a record. After removal the cursor index is
    ''' unchanged, so it points at the record that followed, or past the end.
    ''' </summary>
    Friend Sub Delete()
        On Error Resume Next

        If CheckCurrentPosition = False Then Exit Sub
        Delete(mlCurrentPos)

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Shifts every later record down one slot, then shrinks the array. Example: with 3 records,
    ''' deleting 1 copies slot 2 into slot 1, and the count drops to 2.
    ''' </summary>
    Friend Sub Delete(ByVal lDeletePos As Integer)
        On Error Resume Next
        Dim i As Integer

        For i = lDeletePos + 1 To mlExpCount - 1
            mtExp(i - 1).Big = mtExp(i).Big
            mtExp(i - 1).Mdl = mtExp(i).Mdl
            mtExp(i - 1).Sml = mtExp(i).Sml
            mtExp(i - 1).Kind = mtExp(i).Kind
            mtExp(i - 1).Result = mtExp(i).Result
            mtExp(i - 1).Total = mtExp(i).Total
            mtExp(i - 1).Move = mtExp(i).Move
            mtExp(i - 1).LclStr1 = mtExp(i).LclStr1
            mtExp(i - 1).LclStr2 = mtExp(i).LclStr2
            mtExp(i - 1).LclStr3 = mtExp(i).LclStr3
            mtExp(i - 1).LclStr4 = mtExp(i).LclStr4
            mtExp(i - 1).LclStr5 = mtExp(i).LclStr5
            mtExp(i - 1).LclStr6 = mtExp(i).LclStr6
        Next

        ' A position at or beyond the count leaves the count untouched.
        If lDeletePos < mlExpCount Then
            mlExpCount = mlExpCount - 1
            If mlExpCount > 0 Then
                ReDim Preserve mtExp(mlExpCount - 1)
            Else
                ' The last record is gone, so the array returns to the single placeholder that
                ' Clear creates.
                mlExpCount = 0
                ReDim mtExp(0)
                mtExp(0).Init()
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Sorts first if records were added since the last sort, then points at the first record. The
    ''' usual walk is MoveFirst, then loop Until Eof with MoveNext.
    ''' </summary>
    Friend Sub MoveFirst()
        On Error Resume Next

        If bNeedSort = True Then Sort()
        mlCurrentPos = 0

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' No bound check here; Eof reports when the cursor has passed the last record.
    ''' </summary>
    Friend Sub MoveNext()
        On Error Resume Next

        mlCurrentPos = mlCurrentPos + 1

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Linear scan from nStartPosition for the first record equal to every supplied key, each
    ''' -999999 acting as a wildcard. That also means -999999 itself cannot be searched for. On
    ''' success the cursor moves to the match; on failure the cursor stays put and NoMatch becomes
    ''' True.
    ''' </summary>
    Public Function FindFirst(Optional ByVal nBig As Integer = -999999, Optional nMdl As Integer = -999999, _
                        Optional ByVal nSml As Integer = -999999, Optional nKind As Integer = -999999, _
                        Optional ByVal nStartPosition As Integer = 0) As Boolean
        On Error Resume Next

        ' Sorting resets the cursor to 0, so it runs only for a fresh search from the start.
        ' FindNext passes a later start position and so never reorders the records mid-scan.
        If bNeedSort = True AndAlso nStartPosition = 0 Then Sort()

        Dim blnExist As Boolean
        Dim bRet As Boolean
        ' Each key check runs only if the earlier ones passed; bRet carries the running result
        ' through the four tests.
        For i As Integer = nStartPosition To mlExpCount - 1
            bRet = False
            If nBig <> -999999 Then
                If mtExp(i).Big = nBig Then bRet = True
            Else
                bRet = True
            End If
            If bRet = True Then
                bRet = False
                If nMdl <> -999999 Then
                    If mtExp(i).Mdl = nMdl Then bRet = True
                Else
                    bRet = True
                End If
            End If
            If bRet = True Then
                bRet = False
                If nSml <> -999999 Then
                    If mtExp(i).Sml = nSml Then bRet = True
                Else
                    bRet = True
                End If
            End If
            If bRet = True Then
                bRet = False
                If nKind <> -999999 Then
                    If mtExp(i).Kind = nKind Then bRet = True
                Else
                    bRet = True
                End If
            End If

            If bRet = True Then
                mlCurrentPos = i
                blnExist = True
                Exit For
            End If
        Next
        mbNoMatch = Not blnExist

        Return blnExist
        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Continues the search from the record after the cursor. Example: with sorted keys
    ''' (1,1),(1,2),(2,1), FindFirst(1) lands on 0 and FindNext(1) on 1. A further FindNext(1) sets
    ''' NoMatch and leaves the cursor on 1.
    ''' </summary>
    Public Function FindNext(Optional ByVal Big As Integer = -999999, Optional ByVal Mdl As Integer = -999999, _
                        Optional ByVal Sml As Integer = -999999, Optional Kind As Integer = -999999) As Boolean
        On Error Resume Next

        FindNext = FindFirst(Big, Mdl, Sml, Kind, mlCurrentPos + 1)

        If Err.Number <> 0 Then Err.Clear()
    End Function

    ''' <summary>
    ''' Resets to the empty state: a one-element placeholder array, count 0, cursor and bookmark 0,
    ''' and NoMatch True.
    ''' </summary>
    Friend Sub Clear()
        On Error Resume Next

        ReDim mtExp(0)
        mtExp(0).Init()
        mlExpCount = 0
        mlCurrentPos = 0
        mlRemainPos = 0
        mbNoMatch = True
        bNeedSort = False

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' True only when the list is non-empty and the cursor lies in 0 to count-1. Every property
    ''' accessor gates on this.
    ''' </summary>
    Private Function CheckCurrentPosition() As Boolean
        Dim bRet As Boolean = True
        If mlExpCount = 0 Then
            bRet = False
        ElseIf mlCurrentPos < 0 Or mlCurrentPos >= mlExpCount Then
            bRet = False
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Reads 0 when the cursor is off the list; writes are then ignored. A successful write also
    ''' clears bNeedSort, as the Mdl and Sml setters do.
    ''' </summary>
    Public Property Big As Integer
        Get
            On Error Resume Next
            Dim nBig As Integer = 0
            If CheckCurrentPosition() Then nBig = mtExp(mlCurrentPos).Big
            Return nBig
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal lValue As Integer)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mtExp(mlCurrentPos).Big = lValue
                bNeedSort = False
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Public Property Mdl As Integer
        Get
            On Error Resume Next
            Dim nMdl As Integer = 0
            If CheckCurrentPosition() Then nMdl = mtExp(mlCurrentPos).Mdl
            Return nMdl
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal lValue As Integer)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mtExp(mlCurrentPos).Mdl = lValue
                bNeedSort = False
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Public Property Sml As Integer
        Get
            On Error Resume Next
            Dim nSml As Integer = 0
            If CheckCurrentPosition() Then nSml = mtExp(mlCurrentPos).Sml
            Return nSml
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal lValue As Integer)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mtExp(mlCurrentPos).Sml = lValue
                bNeedSort = False
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Big, but a write here does not change bNeedSort.
    ''' </summary>
    Public Property Kind As Integer
        Get
            On Error Resume Next
            Dim nKind As Integer = 0
            If CheckCurrentPosition() Then
                nKind = mtExp(mlCurrentPos).Kind
            End If
            Return nKind
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal lValue As Integer)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mtExp(mlCurrentPos).Kind = lValue
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    ''' <summary>
    ''' Result, Total and Move read 0 and drop writes when the cursor is off the list.
    ''' </summary>
    Public Property Result As Decimal
        Get
            On Error Resume Next
            Dim nResult As Decimal = 0
            If CheckCurrentPosition() Then nResult = mtExp(mlCurrentPos).Result
            Return nResult
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal lValue As Decimal)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mtExp(mlCurrentPos).Result = lValue
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Public Property Total As Decimal
        Get
            On Error Resume Next
            Dim nTotal As Decimal = 0
            If CheckCurrentPosition() Then nTotal = mtExp(mlCurrentPos).Total
            Return nTotal
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal lValue As Decimal)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mtExp(mlCurrentPos).Total = lValue
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Public Property Move As Decimal
        Get
            On Error Resume Next
            Dim nMove As Decimal = 0
            If CheckCurrentPosition() Then nMove = mtExp(mlCurrentPos).Move
            Return nMove
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal lValue As Decimal)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mtExp(mlCurrentPos).Move = lValue
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    ''' <summary>
    ''' The six string properties read "" and drop writes when the cursor is off the list.
    ''' </summary>
    Public Property LclStr1 As String
        Get
            On Error Resume Next
            Dim nLclStr1 As String = ""
            If CheckCurrentPosition() Then nLclStr1 = mtExp(mlCurrentPos).LclStr1
            Return nLclStr1
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal lValue As String)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mtExp(mlCurrentPos).LclStr1 = lValue
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Public Property LclStr2 As String
        Get
            On Error Resume Next
            Dim nLclStr2 As String = ""
            If CheckCurrentPosition() Then nLclStr2 = mtExp(mlCurrentPos).LclStr2
            Return nLclStr2
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal lValue As String)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mtExp(mlCurrentPos).LclStr2 = lValue
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Public Property LclStr3 As String
        Get
            On Error Resume Next
            Dim nLclStr3 As String = ""
            If CheckCurrentPosition() Then nLclStr3 = mtExp(mlCurrentPos).LclStr3
            Return nLclStr3
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal lValue As String)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mtExp(mlCurrentPos).LclStr3 = lValue
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Public Property LclStr4 As String
        Get
            On Error Resume Next
            Dim nLclStr4 As String = ""
            If CheckCurrentPosition() Then nLclStr4 = mtExp(mlCurrentPos).LclStr4
            Return nLclStr4
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal lValue As String)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mtExp(mlCurrentPos).LclStr4 = lValue
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Public Property LclStr5 As String
        Get
            On Error Resume Next
            Dim nLclStr5 As String = ""
            If CheckCurrentPosition() Then nLclStr5 = mtExp(mlCurrentPos).LclStr5
            Return nLclStr5
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal lValue As String)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mtExp(mlCurrentPos).LclStr5 = lValue
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Public Property LclStr6 As String
        Get
            On Error Resume Next
            Dim nLclStr6 As String = ""
            If CheckCurrentPosition() Then nLclStr6 = mtExp(mlCurrentPos).LclStr6
            Return nLclStr6
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal lValue As String)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mtExp(mlCurrentPos).LclStr6 = lValue
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    ''' <summary>
    ''' Saves the current index so ResumePos can return to it. The slot holds one position, and a
    ''' sort or Clear in between resets it to 0.
    ''' </summary>
    Friend Sub RemainPos()
        On Error Resume Next

        mlRemainPos = mlCurrentPos

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Friend Sub ResumePos()
        On Error Resume Next

        mlCurrentPos = mlRemainPos

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds clsReplicaExp as a copy of this list, adding each record by its four keys and then
    ''' setting its values through the target's cursor.
    ''' </summary>
    Friend Sub Replica(ByVal clsReplicaExp As ClassDataExp)
        On Error Resume Next

        clsReplicaExp.Clear()
        For i As Integer = 0 To mlExpCount - 1
            ' Add in the target searches on all four keys. A repeated key set therefore reuses the
            ' earlier copy, and its values are overwritten by the later record.
            clsReplicaExp.Add(mtExp(i).Big, mtExp(i).Mdl, mtExp(i).Sml, mtExp(i).Kind)
            clsReplicaExp.Result = mtExp(i).Result
            clsReplicaExp.Total = mtExp(i).Total
            clsReplicaExp.Move = mtExp(i).Move
            clsReplicaExp.LclStr1 = mtExp(i).LclStr1
            clsReplicaExp.LclStr2 = mtExp(i).LclStr2
            clsReplicaExp.LclStr3 = mtExp(i).LclStr3
            clsReplicaExp.LclStr4 = mtExp(i).LclStr4
            clsReplicaExp.LclStr5 = mtExp(i).LclStr5
            clsReplicaExp.LclStr6 = mtExp(i).LclStr6
        Next

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Bubble sort ascending by Big, then Mdl, Sml and Kind. Records are swapped only on a strict
    ''' "less than", so equal keys keep their order. Example: (2,0),(1,5),(1,3) becomes
    ''' (1,3),(1,5),(2,0).
    ''' </summary>
    Friend Sub Sort()

        On Error Resume Next

        For i As Integer = 0 To mlExpCount - 1
            ' Pass i has already carried the i largest records to the end, so the inner loop stops
            ' before them.
            For j As Integer = 1 To mlExpCount - 1 - i
                If mtExp(j).Big < mtExp(j - 1).Big Then
                    SortSwap(j, j - 1)
                ElseIf mtExp(j).Big = mtExp(j - 1).Big Then
                    If mtExp(j).Mdl < mtExp(j - 1).Mdl Then
                        SortSwap(j, j - 1)
                    ElseIf mtExp(j).Mdl = mtExp(j - 1).Mdl Then
                        If mtExp(j).Sml < mtExp(j - 1).Sml Then
                            SortSwap(j, j - 1)
                        ElseIf mtExp(j).Sml = mtExp(j - 1).Sml Then
                            If mtExp(j).Kind < mtExp(j - 1).Kind Then
                                SortSwap(j, j - 1)
                            End If
                        End If
                    End If
                End If
            Next
        Next

        ' Record positions have changed, so the cursor, bookmark and NoMatch go back to their
        ' start values.
        mlCurrentPos = 0
        mlRemainPos = 0
        mbNoMatch = True
        bNeedSort = False

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Swaps whole structures, so all fields of both records move together.
    ''' </summary>
    Private Sub SortSwap(ByVal lSwapPos1 As Integer, ByVal lSwapPos2 As Integer)
        Dim tTemp As TypeExp = mtExp(lSwapPos1)
        mtExp(lSwapPos1) = mtExp(lSwapPos2)
        mtExp(lSwapPos2) = tTemp

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            On Error Resume Next
            Return mlExpCount

            If Err.Number <> 0 Then Err.Clear()
        End Get
    End Property

    ''' <summary>
    ''' True when the cursor is past the last record. With an empty list the cursor is 0 and the
    ''' count is 0, so it is True at once.
    ''' </summary>
    Public ReadOnly Property Eof() As Boolean
        Get
            On Error Resume Next
            Return (mlCurrentPos > mlExpCount - 1)

            If Err.Number <> 0 Then Err.Clear()
        End Get
    End Property

    Public ReadOnly Property NoMatch() As Boolean
        Get
            On Error Resume Next
            Return mbNoMatch

            If Err.Number <> 0 Then Err.Clear()
        End Get
    End Property

    ''' <summary>
    ''' A write is accepted only while the current cursor is on a record. The new value itself is
    ''' not range-checked, and on an empty list every write is ignored.
    ''' </summary>
    Public Property CurrentPos() As Integer
        Get
            On Error Resume Next
            Return mlCurrentPos

            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(value As Integer)
            On Error Resume Next
            If CheckCurrentPosition() Then
                mlCurrentPos = value
            End If
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property
    ''' <summary>
    ''' Replaces the list with the table's rows and then empties the table. Each row is appended
    ''' with a bare Add and filled through the properties, with nulls mapped by the mdlProc helpers.
    ''' </summary>
    Friend Sub LoadWorkDB(clsDb As classHandleDatabase, sTableName As String)

        Clear()

        Using dt As DataTable = clsDb.DataTable("SELECT * FROM " & sTableName)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    Add()
                    ' Setting Big clears the bNeedSort flag raised by Add, so the loaded records
                    ' keep the row order of the query until Sort is called.
                    Big = mdlProc.ThatsNullNum(dt.Rows(i).Item("Big"), 0)
                    Mdl = mdlProc.ThatsNullNum(dt.Rows(i).Item("Mdl"), 0)
                    Sml = mdlProc.ThatsNullNum(dt.Rows(i).Item("Sml"), 0)
                    Kind = mdlProc.ThatsNullNum(dt.Rows(i).Item("Kind"), 0)
                    Result = mdlProc.ThatsNullNum(dt.Rows(i).Item("Result"), 0)
                    Total = mdlProc.ThatsNullNum(dt.Rows(i).Item("Total"), 0)
                    Move = mdlProc.ThatsNullNum(dt.Rows(i).Item("Move"), 0)
                    LclStr1 = mdlProc.ThatsNull(dt.Rows(i).Item("LclStr1"))
                    LclStr2 = mdlProc.ThatsNull(dt.Rows(i).Item("LclStr2"))
                    LclStr3 = mdlProc.ThatsNull(dt.Rows(i).Item("LclStr3"))
                    LclStr4 = mdlProc.ThatsNull(dt.Rows(i).Item("LclStr4"))
                    LclStr5 = mdlProc.ThatsNull(dt.Rows(i).Item("LclStr5"))
                    LclStr6 = mdlProc.ThatsNull(dt.Rows(i).Item("LclStr6"))
                Next
            End If
        End Using

        ' The table is emptied after reading, so the rows now live only in this list until
        ' SaveWorkDB writes them back.
        clsDb.Execute("DELETE FROM " & sTableName & " WHERE 1")

    End Sub

    ''' <summary>
    ''' Overwrites the table with the current list, using the same column names LoadWorkDB reads.
    ''' Rows go out in array order, which is key order only if a sort ran after the last Add.
    ''' </summary>
    Friend Sub SaveWorkDB(ByVal clsDb As classHandleDatabase, ByVal sTableName As String)

        clsDb.Execute("DELETE FROM " & sTableName & " WHERE 1")
        ' AddLoopBegin must come before the row loop and AddLoopEnd after it. Each row is AddNew,
        ' then one AddData per column, then AddUpdate.
        clsDb.AddLoopBegin(sTableName)

        Dim n As Integer
        For n = 0 To mlExpCount - 1
            clsDb.AddNew(sTableName)
            clsDb.AddData("Big", mtExp(n).Big)
            clsDb.AddData("Mdl", mtExp(n).Mdl)
            clsDb.AddData("Sml", mtExp(n).Sml)
            clsDb.AddData("Kind", mtExp(n).Kind)
            clsDb.AddData("Result", mtExp(n).Result)
            clsDb.AddData("Total", mtExp(n).Total)
            clsDb.AddData("Move", mtExp(n).Move)
            clsDb.AddData("LclStr1", mtExp(n).LclStr1)
            clsDb.AddData("LclStr2", mtExp(n).LclStr2)
            clsDb.AddData("LclStr3", mtExp(n).LclStr3)
            clsDb.AddData("LclStr4", mtExp(n).LclStr4)
            clsDb.AddData("LclStr5", mtExp(n).LclStr5)
            clsDb.AddData("LclStr6", mtExp(n).LclStr6)
            clsDb.AddUpdate()
        Next

        clsDb.AddLoopEnd()

    End Sub
End Class
