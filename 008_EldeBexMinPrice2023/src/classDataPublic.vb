''' <summary>
''' Keeps an in-memory list of records, each holding an integer Id, a Decimal Result and ten
''' strings, behind a single cursor: Id, Result and the LclStr properties read and write the record
''' at mlCurrentPos. Add and the Find methods move that cursor, while MoveFirst, MoveNext and EOF
''' step it through the list. Any Add marks the list unsorted, and MoveFirst or a FindFirst from
''' position 0 then sorts by Id before starting. Sort resets the cursor and the saved position to 0,
''' so an index taken before a sort does not survive it. The list can be copied into another
''' instance, moved to and from a database table through classHandleDatabase, or dumped to a CSV
''' file.
''' </summary>
Public Class classDataPublic

    ''' <summary>
    ''' One record. Init fills both the fresh slots that Add appends and the placeholder slot that
    ''' Clear keeps.
    ''' </summary>
    Private Structure mtypePublic
        Dim Id As Integer
        Dim Result As Decimal
        Dim LclStr1 As String
        Dim LclStr2 As String
        Dim LclStr3 As String
        Dim LclStr4 As String
        Dim LclStr5 As String
        Dim LclStr6 As String
        Dim LclStr7 As String
        Dim LclStr8 As String
        Dim LclStr9 As String
        Dim LclStr10 As String

        Friend Sub Init()
            Id = 0
            Result = 0
            LclStr1 = ""
            LclStr2 = ""
            LclStr3 = ""
            LclStr4 = ""
            LclStr5 = ""
            LclStr6 = ""
            LclStr7 = ""
            LclStr8 = ""
            LclStr9 = ""
            LclStr10 = ""
        End Sub
    End Structure
    ''' <summary>
    ''' The array can be one slot longer than mlPublicCount, because Clear and deleting the last
    ''' record keep a spare slot. Loops must therefore stop at mlPublicCount, not at the array
    ''' length.
    ''' </summary>
    Private mtPublic() As mtypePublic
    Private mlPublicCount As Integer
    ''' <summary>
    ''' May point past the last record or into an empty list. CheckCurrentPosition catches both
    ''' cases before any field access.
    ''' </summary>
    Private mlCurrentPos As Integer
    ''' <summary>
    ''' Bookmark used by RemainPos and ResumePos; Sort resets it to 0.
    ''' </summary>
    Private mlRemainPos As Integer
    Private mbNoMatch As Boolean
    Private mbEOF As Boolean
    ''' <summary>
    ''' Set by every Add and cleared by Sort; MoveFirst and a FindFirst from position 0 sort first
    ''' when it is set.
    ''' </summary>
    Private bNeedSort As Boolean

    Public Sub New()

        mlPublicCount = 0
        mlCurrentPos = 0
        mlRemainPos = 0
        mbNoMatch = True
        mbEOF = True
        bNeedSort = False
        Clear()
    End Sub

    ''' <summary>
    ''' Acts as an upsert keyed on Id, where -999999 in any parameter means not supplied. With an
    ''' Id, FindFirst looks for a matching record and may sort first, which resets the cursor. A
    ''' match is updated in place and True is returned; otherwise a fresh record is appended, made
    ''' current and False is returned. Only Result and LclStr1 to LclStr5 can be set here. Example:
    ''' with a record of Id 4, Add(4, 10) sets that record's Result to 10 and returns True, and
    ''' Add(9) appends a new record.
    ''' </summary>
    Public Function Add(Optional nID As Integer = -999999,
                     Optional cResult As Decimal = -999999,
                     Optional sLclStr1 As String = "-999999",
                     Optional sLclStr2 As String = "-999999",
                     Optional sLclStr3 As String = "-999999",
                     Optional sLclStr4 As String = "-999999",
                     Optional sLclStr5 As String = "-999999") As Boolean

        Add = False

        If nID <> -999999 Then
            Add = FindFirst(nID)
        Else
            Add = False
        End If

        ' Empty branch: on a match the cursor already sits on the existing record, so only the
        ' field writes below apply.
        If Add = True Then
        Else
            mlPublicCount = mlPublicCount + 1
            ReDim Preserve mtPublic(mlPublicCount - 1)
            mtPublic(mlPublicCount - 1).Init()

            ' Without an Id the appended record keeps the 0 that Init gave it.
            If nID <> -999999 Then mtPublic(mlPublicCount - 1).Id = nID
            mlCurrentPos = mlPublicCount - 1

        End If

        ' Writes go to whichever record is current after the lookup or append.
        If cResult <> -999999 Then mtPublic(mlCurrentPos).Result = cResult
        If sLclStr1 <> "-999999" Then mtPublic(mlCurrentPos).LclStr1 = sLclStr1
        If sLclStr2 <> "-999999" Then mtPublic(mlCurrentPos).LclStr2 = sLclStr2
        If sLclStr3 <> "-999999" Then mtPublic(mlCurrentPos).LclStr3 = sLclStr3
        If sLclStr4 <> "-999999" Then mtPublic(mlCurrentPos).LclStr4 = sLclStr4
        If sLclStr5 <> "-999999" Then mtPublic(mlCurrentPos).LclStr5 = sLclStr5

        mbNoMatch = Not Add
        ' Set even when an existing record was updated in place.
        bNeedSort = True

    End Function

    ''' <summary>
    ''' Removes every record whose Id lies in nIDBegin..nIDEnd inclusive, or only nIDBegin when no
    ''' end is given. The cursor index is not adjusted.
    ''' </summary>
    Public Sub DeleteRange(nIDBegin As Integer,
                            Optional nIDEnd As Integer = -999999)
        Dim lngI As Integer


        If nIDEnd = -999999 Then nIDEnd = nIDBegin

        ' Walking from the end means the shifting done by Delete never skips a candidate. Example:
        ' Ids 2, 3, 3, 5 with range 3 remove index 2 and then index 1, leaving 2, 5.
        For lngI = mlPublicCount - 1 To 0 Step -1
            If mtPublic(lngI).Id >= nIDBegin And mtPublic(lngI).Id <= nIDEnd Then
                Delete(lngI)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Removes every record whose Id equals any of the given values.
    ''' </summary>
    Public Sub DeleteTarget(ParamArray nIDs() As Integer)

        Dim lngI As Integer
        Dim lngJ As Integer
        Dim lngTmpCurrentPos As Long

        ' The cursor is restored as an index, so if earlier records were removed it now points at
        ' a record further down the list.
        lngTmpCurrentPos = mlCurrentPos

        For lngI = mlPublicCount - 1 To 0 Step -1
            For lngJ = 0 To nIDs.Length - 1
                If mtPublic(lngI).Id = nIDs(lngJ) Then
                    Delete(lngI)
                    ' After a deletion, slot lngI holds a record that was already checked, so
                    ' comparing the remaining values is stopped.
                    Exit For
                End If
            Next
        Next

        mlCurrentPos = lngTmpCurrentPos

    End Sub

    ''' <summary>
    ''' Removes the record at lDeletePos, or at the cursor when that is omitted or negative, by
    ''' shifting each later record down one slot field by field and then shrinking the array. The
    ''' cursor index is unchanged, so after deleting the current record it points at the record that
    ''' followed, or past the end. A position at or beyond Count shifts nothing and leaves the count
    ''' alone.
    ''' </summary>
    Public Sub Delete(Optional lDeletePos As Integer = -1)

        Dim n As Integer


        If lDeletePos < 0 Then
            lDeletePos = mlCurrentPos
        End If

        For n = lDeletePos + 1 To mlPublicCount - 1
            mtPublic(n - 1).Id = mtPublic(n).Id
            mtPublic(n - 1).Result = mtPublic(n).Result
            mtPublic(n - 1).LclStr1 = mtPublic(n).LclStr1
            mtPublic(n - 1).LclStr2 = mtPublic(n).LclStr2
            mtPublic(n - 1).LclStr3 = mtPublic(n).LclStr3
            mtPublic(n - 1).LclStr4 = mtPublic(n).LclStr4
            mtPublic(n - 1).LclStr5 = mtPublic(n).LclStr5
            mtPublic(n - 1).LclStr6 = mtPublic(n).LclStr6
            mtPublic(n - 1).LclStr7 = mtPublic(n).LclStr7
            mtPublic(n - 1).LclStr8 = mtPublic(n).LclStr8
            mtPublic(n - 1).LclStr9 = mtPublic(n).LclStr9
            mtPublic(n - 1).LclStr10 = mtPublic(n).LclStr10
        Next n

        If lDeletePos < mlPublicCount Then
            mlPublicCount = mlPublicCount - 1
            If mlPublicCount > 0 Then
                ReDim Preserve mtPublic(mlPublicCount - 1)
            Else
                mlPublicCount = 0
                ReDim mtPublic(0)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Sorting any pending adds first makes a MoveFirst/MoveNext loop visit the records in
    ''' ascending Id order.
    ''' </summary>
    Public Sub MoveFirst()
        If bNeedSort Then Sort()
        mlCurrentPos = 0
    End Sub

    ''' <summary>
    ''' No bounds check here; callers test EOF after each step.
    ''' </summary>
    Public Sub MoveNext()
        mlCurrentPos = mlCurrentPos + 1
    End Sub

    ''' <summary>
    ''' Scans linearly from lStartPos for the first record whose Id lies in nIDBegin..nIDEnd
    ''' inclusive. It sorts only for a search from 0, so a FindNext continuation keeps the order the
    ''' first search saw. A hit moves the cursor and a miss leaves it as it was, except that a
    ''' preceding sort has already set it to 0. Example: Ids 3, 5, 5, 8 give FindFirst(5) at index
    ''' 1, FindNext(5) at 2, and a further FindNext(5) returns False with the cursor still at 2.
    ''' </summary>
    Public Function FindFirst(nIDBegin As Integer,
                                    Optional nIDEnd As Integer = -999999,
                                    Optional lStartPos As Integer = 0) As Boolean
        Dim lngI As Integer

        FindFirst = False

        If bNeedSort = True AndAlso lStartPos = 0 Then Sort()

        If nIDEnd = -999999 Then nIDEnd = nIDBegin

        For lngI = lStartPos To mlPublicCount - 1
            If mtPublic(lngI).Id >= nIDBegin And mtPublic(lngI).Id <= nIDEnd Then
                mlCurrentPos = lngI
                FindFirst = True
                Exit For
            End If
        Next

        mbNoMatch = Not FindFirst

    End Function

    Public Function FindNext(nIDBegin As Integer,
                                Optional nIDEnd As Integer = -999999) As Boolean

        ' Continues from whatever the cursor holds now, so any cursor move made between the calls
        ' changes where the search resumes.
        FindNext = FindFirst(nIDBegin, nIDEnd, mlCurrentPos + 1)

    End Function

    ''' <summary>
    ''' Leaves one initialized array slot but a count of 0, so Count is 0 and EOF is true.
    ''' </summary>
    Public Sub Clear()
        ReDim mtPublic(0)
        mtPublic(0).Init()
        mlPublicCount = 0
        mlCurrentPos = 0
        mlRemainPos = 0
        mbNoMatch = True
        mbEOF = True
        bNeedSort = False

    End Sub

    ''' <summary>
    ''' When this is false the getters return 0 or an empty string and the setters do nothing. That
    ''' covers an empty list and a cursor moved past the end.
    ''' </summary>
    Private Function CheckCurrentPosition() As Boolean

        CheckCurrentPosition = True

        If mlPublicCount = 0 Then
            CheckCurrentPosition = False
        ElseIf mlCurrentPos < 0 Or mlCurrentPos >= mlPublicCount Then
            CheckCurrentPosition = False
        End If

    End Function

    Public Property Id() As Integer
        Get
            Id = 0

            If CheckCurrentPosition() Then
                Id = mtPublic(mlCurrentPos).Id
            End If
        End Get
        Set(value As Integer)
            If CheckCurrentPosition() Then
                mtPublic(mlCurrentPos).Id = value
                bNeedSort = False
            End If
        End Set
    End Property

    Public Property Result() As Decimal
        Get
            Result = 0

            If CheckCurrentPosition() Then
                Result = mtPublic(mlCurrentPos).Result
            End If
        End Get
        Set(value As Decimal)
            If CheckCurrentPosition() Then
                mtPublic(mlCurrentPos).Result = value
            End If
        End Set
    End Property

    Public Property LclStr1() As String
        Get
            LclStr1 = ""

            If CheckCurrentPosition() Then
                LclStr1 = mtPublic(mlCurrentPos).LclStr1
            End If
        End Get
        Set(value As String)
            If CheckCurrentPosition() Then
                mtPublic(mlCurrentPos).LclStr1 = value
            End If
        End Set
    End Property

    Public Property LclStr2() As String
        Get
            LclStr2 = ""

            If CheckCurrentPosition() Then
                LclStr2 = mtPublic(mlCurrentPos).LclStr2
            End If
        End Get
        Set(value As String)
            If CheckCurrentPosition() Then
                mtPublic(mlCurrentPos).LclStr2 = value
            End If
        End Set
    End Property

    Public Property LclStr3() As String
        Get
            LclStr3 = ""

            If CheckCurrentPosition() Then
                LclStr3 = mtPublic(mlCurrentPos).LclStr3
            End If
        End Get
        Set(value As String)
            If CheckCurrentPosition() Then
                mtPublic(mlCurrentPos).LclStr3 = value
            End If
        End Set
    End Property

    Public Property LclStr4() As String
        Get
            LclStr4 = ""

            If CheckCurrentPosition() Then
                LclStr4 = mtPublic(mlCurrentPos).LclStr4
            End If
        End Get
        Set(value As String)
            If CheckCurrentPosition() Then
                mtPublic(mlCurrentPos).LclStr4 = value
            End If
        End Set
    End Property

    Public Property LclStr5() As String
        Get
            LclStr5 = ""

            If CheckCurrentPosition() Then
                LclStr5 = mtPublic(mlCurrentPos).LclStr5
            End If
        End Get
        Set(value As String)
            If CheckCurrentPosition() Then
                mtPublic(mlCurrentPos).LclStr5 = value
            End If
        End Set
    End Property

    Public Property LclStr6() As String
        Get
            LclStr6 = ""

            If CheckCurrentPosition() Then
                LclStr6 = mtPublic(mlCurrentPos).LclStr6
            End If
        End Get
        Set(value As String)
            If CheckCurrentPosition() Then
                mtPublic(mlCurrentPos).LclStr6 = value
            End If
        End Set
    End Property

    Public Property LclStr7() As String
        Get
            LclStr7 = ""

            If CheckCurrentPosition() Then
                LclStr7 = mtPublic(mlCurrentPos).LclStr7
            End If
        End Get
        Set(value As String)
            If CheckCurrentPosition() Then
                mtPublic(mlCurrentPos).LclStr7 = value
            End If
        End Set
    End Property

    Public Property LclStr8() As String
        Get
            LclStr8 = ""

            If CheckCurrentPosition() Then
                LclStr8 = mtPublic(mlCurrentPos).LclStr8
            End If
        End Get
        Set(value As String)
            If CheckCurrentPosition() Then
                mtPublic(mlCurrentPos).LclStr8 = value
            End If
        End Set
    End Property

    Public Property LclStr9() As String
        Get
            LclStr9 = ""

            If CheckCurrentPosition() Then
                LclStr9 = mtPublic(mlCurrentPos).LclStr9
            End If
        End Get
        Set(value As String)
            If CheckCurrentPosition() Then
                mtPublic(mlCurrentPos).LclStr9 = value
            End If
        End Set
    End Property

    Public Property LclStr10() As String
        Get
            LclStr10 = ""

            If CheckCurrentPosition() Then
                LclStr10 = mtPublic(mlCurrentPos).LclStr10
            End If
        End Get
        Set(value As String)
            If CheckCurrentPosition() Then
                mtPublic(mlCurrentPos).LclStr10 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' RemainPos saves the cursor and ResumePos restores it. A Sort, including one started by
    ''' MoveFirst or FindFirst after an Add, in between resets the saved value to 0.
    ''' </summary>
    Public Sub RemainPos()

        mlRemainPos = mlCurrentPos

    End Sub

    Public Sub ResumePos()

        mlCurrentPos = mlRemainPos

    End Sub

    ''' <summary>
    ''' Rebuilds clsReplicaPublic from this list: each record enters through Add with its Id, and
    ''' its fields are then written at the replica's cursor. Because Add looks the Id up first,
    ''' records sharing an Id collapse into one replica record that holds the values of the last one
    ''' copied. The final sort leaves the replica's cursor at 0.
    ''' </summary>
    Public Sub Replica(clsReplicaPublic As classDataPublic)
        Dim n As Integer


        clsReplicaPublic.Clear()

        For n = 0 To mlPublicCount - 1
            clsReplicaPublic.Add(mtPublic(n).Id)
            clsReplicaPublic.Result = mtPublic(n).Result
            clsReplicaPublic.LclStr1 = mtPublic(n).LclStr1
            clsReplicaPublic.LclStr2 = mtPublic(n).LclStr2
            clsReplicaPublic.LclStr3 = mtPublic(n).LclStr3
            clsReplicaPublic.LclStr4 = mtPublic(n).LclStr4
            clsReplicaPublic.LclStr5 = mtPublic(n).LclStr5
            clsReplicaPublic.LclStr6 = mtPublic(n).LclStr6
            clsReplicaPublic.LclStr7 = mtPublic(n).LclStr7
            clsReplicaPublic.LclStr8 = mtPublic(n).LclStr8
            clsReplicaPublic.LclStr9 = mtPublic(n).LclStr9
            clsReplicaPublic.LclStr10 = mtPublic(n).LclStr10
        Next

        clsReplicaPublic.Sort()

    End Sub

    ''' <summary>
    ''' Sorts ascending by Id with mlPublicCount passes of adjacent swaps, swapping only on a
    ''' strictly smaller Id, so equal Ids keep their relative order. Example: Ids 5, 2, 4 become 2,
    ''' 5, 4 and then 2, 4, 5 in the first pass.
    ''' </summary>
    Public Sub Sort()

        Dim lngI As Integer
        Dim lngJ As Integer

        For lngI = 0 To mlPublicCount - 1
            For lngJ = 1 To mlPublicCount - 1
                If mtPublic(lngJ).Id < mtPublic(lngJ - 1).Id Then
                    SortSwap(lngJ, lngJ - 1)
                End If
            Next
        Next

        ' Cursor, bookmark and NoMatch are reset, so positions and match results from before the
        ' sort are no longer valid.
        mlCurrentPos = 0
        mlRemainPos = 0
        mbNoMatch = True
        bNeedSort = False
    End Sub

    Private Sub SortSwap(lSwapPos1 As Integer, lSwapPos2 As Integer)
        Dim mtypTmp As mtypePublic

        ' The whole structure is swapped by value, keeping all twelve fields of each record
        ' together.
        mtypTmp = mtPublic(lSwapPos1)
        mtPublic(lSwapPos1) = mtPublic(lSwapPos2)
        mtPublic(lSwapPos2) = mtypTmp

    End Sub

    Public ReadOnly Property Count() As Long
        Get
            Count = mlPublicCount
        End Get
    End Property

    ''' <summary>
    ''' Derived from the cursor alone: true once it passes the last record, and true at once for an
    ''' empty list, where cursor and count are both 0.
    ''' </summary>
    Public ReadOnly Property EOF() As Boolean
        Get
            EOF = False
            If mlCurrentPos > mlPublicCount - 1 Then
                EOF = True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reflects the last Add, Find or Sort; after Add, True means a new record was appended.
    ''' </summary>
    Public ReadOnly Property NoMatch() As Boolean
        Get
            NoMatch = mbNoMatch
        End Get
    End Property

    Public Property CurrentPos() As Integer
        Get
            CurrentPos = mlCurrentPos
        End Get
        Set(value As Integer)
            ' The new value is accepted only while the existing cursor is on a record, and it is
            ' stored as given.
            If CheckCurrentPosition() Then
                mlCurrentPos = value
            End If
        End Set
    End Property

    ' 製作中
    Friend Sub LoadWorkDB(clsDb As classHandleDatabase,
                        sTableName As String)
        Dim n As Integer
        Dim sSql As String


        ' Replaces this list with every row of sTableName and then empties that table, so the data
        ' moves from the table into memory. If the query gives Nothing or no rows, the list stays
        ' empty and the DELETE still runs.
        Clear()

        sSql = "SELECT * FROM " &
                    sTableName

        Using dt As DataTable = clsDb.DataTable(sSql)

            If Not (dt Is Nothing) Then
                If dt.Rows.Count > 0 Then
                    For n = 0 To dt.Rows.Count - 1
                        ' Add with no arguments appends a blank record and makes it current, so
                        ' the property writes that follow land on that record.
                        Add()
                        Id = ThatsNullNum(dt.Rows(n).Item("Id"))
                        Result = ThatsNullNum(dt.Rows(n).Item("Result"))
                        LclStr1 = ThatsNull(dt.Rows(n).Item("LclStr1"))
                        LclStr2 = ThatsNull(dt.Rows(n).Item("LclStr2"))
                        LclStr3 = ThatsNull(dt.Rows(n).Item("LclStr3"))
                        LclStr4 = ThatsNull(dt.Rows(n).Item("LclStr4"))
                        LclStr5 = ThatsNull(dt.Rows(n).Item("LclStr5"))
                        LclStr6 = ThatsNull(dt.Rows(n).Item("LclStr6"))
                        LclStr7 = ThatsNull(dt.Rows(n).Item("LclStr7"))
                        LclStr8 = ThatsNull(dt.Rows(n).Item("LclStr8"))
                        LclStr9 = ThatsNull(dt.Rows(n).Item("LclStr9"))
                        LclStr10 = ThatsNull(dt.Rows(n).Item("LclStr10"))
                    Next
                End If
            End If

        End Using

        ' The condition WHERE 1 holds for every row, so the whole table is emptied.
        sSql = "DELETE FROM " &
                    sTableName & " WHERE 1"

        clsDb.Execute(sSql)

    End Sub


    ' 製作中
    Friend Sub SaveWorkDB(clsDb As classHandleDatabase,
                            sTableName As String)
        Dim n As Integer
        Dim sSql As String

        ' Overwrites sTableName with this list: every row is deleted first, then each record is
        ' written in array order, without a sort here. Each record goes through one AddNew,
        ' AddData and AddUpdate sequence between AddLoopBegin and AddLoopEnd.
        sSql = "DELETE FROM " &
                    sTableName & " WHERE 1"

        clsDb.Execute(sSql)

        clsDb.AddLoopBegin(sTableName)

        For n = 0 To mlPublicCount - 1
            clsDb.AddNew(sTableName)
            clsDb.AddData("Id", mtPublic(n).Id)
            clsDb.AddData("Result", mtPublic(n).Result)
            clsDb.AddData("LclStr1", mtPublic(n).LclStr1)
            clsDb.AddData("LclStr2", mtPublic(n).LclStr2)
            clsDb.AddData("LclStr3", mtPublic(n).LclStr3)
            clsDb.AddData("LclStr4", mtPublic(n).LclStr4)
            clsDb.AddData("LclStr5", mtPublic(n).LclStr5)
            clsDb.AddData("LclStr6", mtPublic(n).LclStr6)
            clsDb.AddData("LclStr7", mtPublic(n).LclStr7)
            clsDb.AddData("LclStr8", mtPublic(n).LclStr8)
            clsDb.AddData("LclStr9", mtPublic(n).LclStr9)
            clsDb.AddData("LclStr10", mtPublic(n).LclStr10)
            clsDb.AddUpdate()
        Next
        clsDb.AddLoopEnd()
    End Sub

    ' 製作中
    Public Sub SaveFile()
        Dim sPath As String
        Dim sData As String
        Dim n As Integer


        ' Writes clsPublic.csv to the user's desktop. The header line is written with append off,
        ' replacing any existing file, and one line per record is then appended in array order.
        sPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        sPath = AddYenMark(sPath) & "clsPublic.csv"
        sData = ""
        sData = ""
        ' Every line, the header included, ends with a comma before the CRLF.
        sData &= "Id" & ","
        sData &= "Result" & ","
        sData &= "LclStr1" & ","
        sData &= "LclStr2" & ","
        sData &= "LclStr3" & ","
        sData &= "LclStr4" & ","
        sData &= "LclStr5" & ","
        sData &= "LclStr6" & ","
        sData &= "LclStr7" & ","
        sData &= "LclStr8" & ","
        sData &= "LclStr9" & ","
        sData &= "LclStr10" & ","
        sData &= vbCrLf

        My.Computer.FileSystem.WriteAllText(sPath, sData, False)

        For n = 0 To mlPublicCount - 1
            sData = ""
            ' Id and Result are written with default string conversion, and only the ten text
            ' fields go through CsvField.
            sData &= mtPublic(n).Id & ","
            sData &= mtPublic(n).Result & ","
            sData &= CsvField(mtPublic(n).LclStr1) & ","
            sData &= CsvField(mtPublic(n).LclStr2) & ","
            sData &= CsvField(mtPublic(n).LclStr3) & ","
            sData &= CsvField(mtPublic(n).LclStr4) & ","
            sData &= CsvField(mtPublic(n).LclStr5) & ","
            sData &= CsvField(mtPublic(n).LclStr6) & ","
            sData &= CsvField(mtPublic(n).LclStr7) & ","
            sData &= CsvField(mtPublic(n).LclStr8) & ","
            sData &= CsvField(mtPublic(n).LclStr9) & ","
            sData &= CsvField(mtPublic(n).LclStr10) & ","
            sData &= vbCrLf

            ' The file is opened in append mode once for each record.
            My.Computer.FileSystem.WriteAllText(sPath, sData, True)
        Next

    End Sub

End Class
' clsPublic
