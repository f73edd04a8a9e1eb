' Copies header records between an in-memory table, another classDataHead instance and a database
' work table, and keeps a stack of saved cursor positions. ReplicaCurrent reads the dtHead row at
' mlCurrentPos and writes each of its columns into a target instance's properties. LoadWorkDB goes
' the other way: it rebuilds this instance from every row of a work table and then empties that
' table. RemainPos and ResumePos share mlRemainPos and mlRemainPosCount as a last-in, first-out
' stack of mlCurrentPos values, so a caller can save the position, move elsewhere, and restore it
' with matched calls. Both copy methods handle the same column set, so a column added to one needs
' adding to the other.
Partial Public Class classDataHead

    ''' <summary>
    ''' Precondition: mlCurrentPos must index an existing row of dtHead; otherwise the first Rows
    ''' lookup throws before any property is copied, though the Add below may already have run.
    ''' Values reach the target's setters exactly as read from the DataRow, without the ThatsNull or
    ''' ThatsNullNum handling that LoadWorkDB applies, so a DBNull column arrives at the setter
    ''' unchanged.
    ''' </summary>
    Public Sub ReplicaCurrent(ByVal clsReplicaHead As classDataHead)

        ' Add runs only when the target has no entries, so a target that already holds entries is
        ' not grown and repeated calls never add more than one entry.
        If clsReplicaHead.Count = 0 Then
            clsReplicaHead.Add()
        End If

        ' Every value is read from the same row index and mlCurrentPos is never changed here, so
        ' all of the target's fields come from one dtHead record.
        clsReplicaHead.HeadNo = dtHead.Rows(mlCurrentPos)("HeadNo")
        clsReplicaHead.ID = dtHead.Rows(mlCurrentPos)("ID")
        clsReplicaHead.Code = dtHead.Rows(mlCurrentPos)("Code")
        clsReplicaHead.ReCode = dtHead.Rows(mlCurrentPos)("ReCode")
        clsReplicaHead.NowCode = dtHead.Rows(mlCurrentPos)("NowCode")
        clsReplicaHead.Level0 = dtHead.Rows(mlCurrentPos)("Level0")
        clsReplicaHead.Level1 = dtHead.Rows(mlCurrentPos)("Level1")
        clsReplicaHead.Level2 = dtHead.Rows(mlCurrentPos)("Level2")
        clsReplicaHead.Level3 = dtHead.Rows(mlCurrentPos)("Level3")
        clsReplicaHead.hName = dtHead.Rows(mlCurrentPos)("hName")
        clsReplicaHead.hStand = dtHead.Rows(mlCurrentPos)("hStand")
        clsReplicaHead.hUnit = dtHead.Rows(mlCurrentPos)("hUnit")
        clsReplicaHead.Quantity1 = dtHead.Rows(mlCurrentPos)("Quantity1")
        clsReplicaHead.Price1 = dtHead.Rows(mlCurrentPos)("Price1")
        clsReplicaHead.Total1 = dtHead.Rows(mlCurrentPos)("Total1")
        clsReplicaHead.Quantity2 = dtHead.Rows(mlCurrentPos)("Quantity2")
        clsReplicaHead.Price2 = dtHead.Rows(mlCurrentPos)("Price2")
        clsReplicaHead.Total2 = dtHead.Rows(mlCurrentPos)("Total2")
        clsReplicaHead.Quantity3 = dtHead.Rows(mlCurrentPos)("Quantity3")
        clsReplicaHead.Price3 = dtHead.Rows(mlCurrentPos)("Price3")
        clsReplicaHead.Total3 = dtHead.Rows(mlCurrentPos)("Total3")
        clsReplicaHead.Quantity4 = dtHead.Rows(mlCurrentPos)("Quantity4")
        clsReplicaHead.Price4 = dtHead.Rows(mlCurrentPos)("Price4")
        clsReplicaHead.Total4 = dtHead.Rows(mlCurrentPos)("Total4")
        clsReplicaHead.FPrice1 = dtHead.Rows(mlCurrentPos)("FPrice1")
        clsReplicaHead.FTotal1 = dtHead.Rows(mlCurrentPos)("FTotal1")
        clsReplicaHead.FPrice2 = dtHead.Rows(mlCurrentPos)("FPrice2")
        clsReplicaHead.FTotal2 = dtHead.Rows(mlCurrentPos)("FTotal2")
        clsReplicaHead.FPrice3 = dtHead.Rows(mlCurrentPos)("FPrice3")
        clsReplicaHead.FTotal3 = dtHead.Rows(mlCurrentPos)("FTotal3")
        clsReplicaHead.FPrice4 = dtHead.Rows(mlCurrentPos)("FPrice4")
        clsReplicaHead.FTotal4 = dtHead.Rows(mlCurrentPos)("FTotal4")
        clsReplicaHead.SPrice1 = dtHead.Rows(mlCurrentPos)("SPrice1")
        clsReplicaHead.STotal1 = dtHead.Rows(mlCurrentPos)("STotal1")
        clsReplicaHead.SPrice2 = dtHead.Rows(mlCurrentPos)("SPrice2")
        clsReplicaHead.STotal2 = dtHead.Rows(mlCurrentPos)("STotal2")
        clsReplicaHead.SPrice3 = dtHead.Rows(mlCurrentPos)("SPrice3")
        clsReplicaHead.STotal3 = dtHead.Rows(mlCurrentPos)("STotal3")
        clsReplicaHead.SPrice4 = dtHead.Rows(mlCurrentPos)("SPrice4")
        clsReplicaHead.STotal4 = dtHead.Rows(mlCurrentPos)("STotal4")
        clsReplicaHead.ZPrice1 = dtHead.Rows(mlCurrentPos)("ZPrice1")
        clsReplicaHead.ZTotal1 = dtHead.Rows(mlCurrentPos)("ZTotal1")
        clsReplicaHead.ZPrice2 = dtHead.Rows(mlCurrentPos)("ZPrice2")
        clsReplicaHead.ZTotal2 = dtHead.Rows(mlCurrentPos)("ZTotal2")
        clsReplicaHead.ZPrice3 = dtHead.Rows(mlCurrentPos)("ZPrice3")
        clsReplicaHead.ZTotal3 = dtHead.Rows(mlCurrentPos)("ZTotal3")
        clsReplicaHead.ZPrice4 = dtHead.Rows(mlCurrentPos)("ZPrice4")
        clsReplicaHead.ZTotal4 = dtHead.Rows(mlCurrentPos)("ZTotal4")
        clsReplicaHead.Outline1 = dtHead.Rows(mlCurrentPos)("Outline1")
        clsReplicaHead.Outline2 = dtHead.Rows(mlCurrentPos)("Outline2")
        clsReplicaHead.Outline3 = dtHead.Rows(mlCurrentPos)("Outline3")
        clsReplicaHead.Outline4 = dtHead.Rows(mlCurrentPos)("Outline4")
        clsReplicaHead.Outline5 = dtHead.Rows(mlCurrentPos)("Outline5")
        clsReplicaHead.Outline6 = dtHead.Rows(mlCurrentPos)("Outline6")
        clsReplicaHead.Outline7 = dtHead.Rows(mlCurrentPos)("Outline7")
        clsReplicaHead.Outline8 = dtHead.Rows(mlCurrentPos)("Outline8")
        clsReplicaHead.hStand1 = dtHead.Rows(mlCurrentPos)("hStand1")
        clsReplicaHead.hStand2 = dtHead.Rows(mlCurrentPos)("hStand2")

        clsReplicaHead.UserCode = dtHead.Rows(mlCurrentPos)("UserCode")
        clsReplicaHead.Reference = dtHead.Rows(mlCurrentPos)("Reference")
        clsReplicaHead.Makeday = dtHead.Rows(mlCurrentPos)("Makeday")
        '記号追加

        clsReplicaHead.NewReCode = dtHead.Rows(mlCurrentPos)("NewReCode")
        clsReplicaHead.NewNowCode = dtHead.Rows(mlCurrentPos)("NewNowCode")
        clsReplicaHead.ChangeFlg = dtHead.Rows(mlCurrentPos)("ChangeFlg")

        clsReplicaHead.表示 = dtHead.Rows(mlCurrentPos)("表示")

        ' The UK and UG prices come in four pairs with no matching Total columns, unlike the
        ' Price/Total groups above and below.
        clsReplicaHead.UKPrice1 = dtHead.Rows(mlCurrentPos)("UKPrice1")
        clsReplicaHead.UGPrice1 = dtHead.Rows(mlCurrentPos)("UGPrice1")
        clsReplicaHead.UKPrice2 = dtHead.Rows(mlCurrentPos)("UKPrice2")
        clsReplicaHead.UGPrice2 = dtHead.Rows(mlCurrentPos)("UGPrice2")
        clsReplicaHead.UKPrice3 = dtHead.Rows(mlCurrentPos)("UKPrice3")
        clsReplicaHead.UGPrice3 = dtHead.Rows(mlCurrentPos)("UGPrice3")
        clsReplicaHead.UKPrice4 = dtHead.Rows(mlCurrentPos)("UKPrice4")
        clsReplicaHead.UGPrice4 = dtHead.Rows(mlCurrentPos)("UGPrice4")

        '(単内登録価格)
        clsReplicaHead.KPrice1 = dtHead.Rows(mlCurrentPos)("KPrice1")
        clsReplicaHead.KTotal1 = dtHead.Rows(mlCurrentPos)("KTotal1")
        clsReplicaHead.KPrice2 = dtHead.Rows(mlCurrentPos)("KPrice2")
        clsReplicaHead.KTotal2 = dtHead.Rows(mlCurrentPos)("KTotal2")
        clsReplicaHead.KPrice3 = dtHead.Rows(mlCurrentPos)("KPrice3")
        clsReplicaHead.KTotal3 = dtHead.Rows(mlCurrentPos)("KTotal3")
        clsReplicaHead.KPrice4 = dtHead.Rows(mlCurrentPos)("KPrice4")
        clsReplicaHead.KTotal4 = dtHead.Rows(mlCurrentPos)("KTotal4")

    End Sub

    ''' <summary>
    ''' Pushes mlCurrentPos onto the saved-position stack. The count is raised first and the array
    ''' is then resized with count - 1 as its upper bound, so it always has exactly mlRemainPosCount
    ''' slots. For example, with two positions saved, a third call makes the count 3, resizes to
    ''' bounds 0..2 and stores the position at index 2.
    ''' </summary>
    Public Sub RemainPos()

        mlRemainPosCount = mlRemainPosCount + 1

        ' ReDim Preserve allocates a new array and copies the existing entries on every push,
        ' keeping earlier saved positions intact.
        ReDim Preserve mlRemainPos(mlRemainPosCount - 1)

        mlRemainPos(mlRemainPosCount - 1) = mlCurrentPos

    End Sub

    ''' <summary>
    ''' Pops the most recently saved position back into mlCurrentPos, so nested RemainPos/ResumePos
    ''' pairs unwind in reverse order. With an empty stack the call does nothing and mlCurrentPos
    ''' keeps its current value.
    ''' </summary>
    Public Sub ResumePos()

        If mlRemainPosCount > 0 Then

            ' The top entry is read before the count drops, because after the decrement index
            ' count - 1 points one slot lower.
            mlCurrentPos = mlRemainPos(mlRemainPosCount - 1)

            mlRemainPosCount = mlRemainPosCount - 1

            ' When the last entry is popped the count becomes 0, and the upper bound of -1 leaves
            ' a zero-length array, which RemainPos then grows from again.
            ReDim Preserve mlRemainPos(mlRemainPosCount - 1)

        End If

    End Sub

    ''' <summary>
    ''' Replaces this header's rows with every row of the work table sTableName, then empties that
    ''' table. Both the read and the delete run through clsDb.
    ''' </summary>
    Friend Sub LoadWorkDB(ByVal clsDb As classHandleDatabase, ByVal sTableName As String)

        ' Clear runs before the query, so this instance's old rows are dropped even when the work
        ' table is empty or the query returns Nothing.
        Clear()

        ' The Using block disposes dtClipboard at End Using, after every value has been copied out
        ' of it.
        Using dtClipboard As DataTable = clsDb.DataTable("SELECT * FROM " & sTableName)

            ' A result of Nothing and a result with zero rows both skip the copy loop, leaving
            ' this instance empty after the Clear above.
            If Not dtClipboard Is Nothing AndAlso dtClipboard.Rows.Count > 0 Then

                Dim i As Integer

                For i = 0 To dtClipboard.Rows.Count - 1

                    ' One Add per source row, made before that row's fields are assigned, so the
                    ' header ends with one Add for each work-table row, in the order the query
                    ' returned them.
                    Add()

                    ' HeadNo, ID, ChangeFlg and 表示 go through ThatsNullNum with 0 as the fallback;
                    ' every other column goes through ThatsNull.
                    HeadNo = ThatsNullNum(dtClipboard.Rows(i)("HeadNo"), 0)
                    ID = ThatsNullNum(dtClipboard.Rows(i)("ID"), 0)
                    Code = ThatsNull(dtClipboard.Rows(i)("Code"))
                    ReCode = ThatsNull(dtClipboard.Rows(i)("ReCode"))
                    NowCode = ThatsNull(dtClipboard.Rows(i)("NowCode"))
                    Level0 = ThatsNull(dtClipboard.Rows(i)("Level0"))
                    Level1 = ThatsNull(dtClipboard.Rows(i)("Level1"))
                    Level2 = ThatsNull(dtClipboard.Rows(i)("Level2"))
                    Level3 = ThatsNull(dtClipboard.Rows(i)("Level3"))
                    hName = ThatsNull(dtClipboard.Rows(i)("hName"))
                    hStand = ThatsNull(dtClipboard.Rows(i)("hStand"))
                    hUnit = ThatsNull(dtClipboard.Rows(i)("hUnit"))
                    Quantity1 = ThatsNull(dtClipboard.Rows(i)("Quantity1"))
                    Price1 = ThatsNull(dtClipboard.Rows(i)("Price1"))
                    Total1 = ThatsNull(dtClipboard.Rows(i)("Total1"))
                    Quantity2 = ThatsNull(dtClipboard.Rows(i)("Quantity2"))
                    Price2 = ThatsNull(dtClipboard.Rows(i)("Price2"))
                    Total2 = ThatsNull(dtClipboard.Rows(i)("Total2"))
                    Quantity3 = ThatsNull(dtClipboard.Rows(i)("Quantity3"))
                    Price3 = ThatsNull(dtClipboard.Rows(i)("Price3"))
                    Total3 = ThatsNull(dtClipboard.Rows(i)("Total3"))
                    Quantity4 = ThatsNull(dtClipboard.Rows(i)("Quantity4"))
                    Price4 = ThatsNull(dtClipboard.Rows(i)("Price4"))
                    Total4 = ThatsNull(dtClipboard.Rows(i)("Total4"))
                    FPrice1 = ThatsNull(dtClipboard.Rows(i)("FPrice1"))
                    FTotal1 = ThatsNull(dtClipboard.Rows(i)("FTotal1"))
                    FPrice2 = ThatsNull(dtClipboard.Rows(i)("FPrice2"))
                    FTotal2 = ThatsNull(dtClipboard.Rows(i)("FTotal2"))
                    FPrice3 = ThatsNull(dtClipboard.Rows(i)("FPrice3"))
                    FTotal3 = ThatsNull(dtClipboard.Rows(i)("FTotal3"))
                    FPrice4 = ThatsNull(dtClipboard.Rows(i)("FPrice4"))
                    FTotal4 = ThatsNull(dtClipboard.Rows(i)("FTotal4"))
                    SPrice1 = ThatsNull(dtClipboard.Rows(i)("SPrice1"))
                    STotal1 = ThatsNull(dtClipboard.Rows(i)("STotal1"))
                    SPrice2 = ThatsNull(dtClipboard.Rows(i)("SPrice2"))
                    STotal2 = ThatsNull(dtClipboard.Rows(i)("STotal2"))
                    SPrice3 = ThatsNull(dtClipboard.Rows(i)("SPrice3"))
                    STotal3 = ThatsNull(dtClipboard.Rows(i)("STotal3"))
                    SPrice4 = ThatsNull(dtClipboard.Rows(i)("SPrice4"))
                    STotal4 = ThatsNull(dtClipboard.Rows(i)("STotal4"))
                    ZPrice1 = ThatsNull(dtClipboard.Rows(i)("ZPrice1"))
                    ZTotal1 = ThatsNull(dtClipboard.Rows(i)("ZTotal1"))
                    ZPrice2 = ThatsNull(dtClipboard.Rows(i)("ZPrice2"))
                    ZTotal2 = ThatsNull(dtClipboard.Rows(i)("ZTotal2"))
                    ZPrice3 = ThatsNull(dtClipboard.Rows(i)("ZPrice3"))
                    ZTotal3 = ThatsNull(dtClipboard.Rows(i)("ZTotal3"))
                    ZPrice4 = ThatsNull(dtClipboard.Rows(i)("ZPrice4"))
                    ZTotal4 = ThatsNull(dtClipboard.Rows(i)("ZTotal4"))
                    Outline1 = ThatsNull(dtClipboard.Rows(i)("Outline1"))
                    Outline2 = ThatsNull(dtClipboard.Rows(i)("Outline2"))
                    Outline3 = ThatsNull(dtClipboard.Rows(i)("Outline3"))
                    Outline4 = ThatsNull(dtClipboard.Rows(i)("Outline4"))
                    Outline5 = ThatsNull(dtClipboard.Rows(i)("Outline5"))
                    Outline6 = ThatsNull(dtClipboard.Rows(i)("Outline6"))
                    Outline7 = ThatsNull(dtClipboard.Rows(i)("Outline7"))
                    Outline8 = ThatsNull(dtClipboard.Rows(i)("Outline8"))
                    hStand1 = ThatsNull(dtClipboard.Rows(i)("hStand1"))
                    hStand2 = ThatsNull(dtClipboard.Rows(i)("hStand2"))

                    UserCode = ThatsNull(dtClipboard.Rows(i)("UserCode"))

                    Reference = ThatsNull(dtClipboard.Rows(i)("Reference"))
                    Makeday = ThatsNull(dtClipboard.Rows(i)("Makeday"))

                    NewReCode = ThatsNull(dtClipboard.Rows(i)("NewReCode"))
                    NewNowCode = ThatsNull(dtClipboard.Rows(i)("NewNowCode"))
                    ChangeFlg = ThatsNullNum(dtClipboard.Rows(i)("ChangeFlg"), 0)

                    表示 = ThatsNullNum(dtClipboard.Rows(i)("表示"), 0)

                    UKPrice1 = ThatsNull(dtClipboard.Rows(i)("UKPrice1"))
                    UGPrice1 = ThatsNull(dtClipboard.Rows(i)("UGPrice1"))
                    UKPrice2 = ThatsNull(dtClipboard.Rows(i)("UKPrice2"))
                    UGPrice2 = ThatsNull(dtClipboard.Rows(i)("UGPrice2"))
                    UKPrice3 = ThatsNull(dtClipboard.Rows(i)("UKPrice3"))
                    UGPrice3 = ThatsNull(dtClipboard.Rows(i)("UGPrice3"))
                    UKPrice4 = ThatsNull(dtClipboard.Rows(i)("UKPrice4"))
                    UGPrice4 = ThatsNull(dtClipboard.Rows(i)("UGPrice4"))

                    KPrice1 = ThatsNull(dtClipboard.Rows(i)("KPrice1"))
                    KTotal1 = ThatsNull(dtClipboard.Rows(i)("KTotal1"))
                    KPrice2 = ThatsNull(dtClipboard.Rows(i)("KPrice2"))
                    KTotal2 = ThatsNull(dtClipboard.Rows(i)("KTotal2"))
                    KPrice3 = ThatsNull(dtClipboard.Rows(i)("KPrice3"))
                    KTotal3 = ThatsNull(dtClipboard.Rows(i)("KTotal3"))
                    KPrice4 = ThatsNull(dtClipboard.Rows(i)("KPrice4"))
                    KTotal4 = ThatsNull(dtClipboard.Rows(i)("KTotal4"))

                Next

            End If

        End Using

        ' The delete runs after the Using block whether or not any rows were read, so the work
        ' table is emptied even when the query returned Nothing or no rows.
        clsDb.Execute("DELETE FROM " & sTableName & " WHERE 1")

    End Sub

End Class
