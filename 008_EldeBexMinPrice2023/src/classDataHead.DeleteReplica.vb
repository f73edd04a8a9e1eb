' Removes rows from the dtHead table by cursor position, by HeadNo, or by HeadNo range, and copies
' every row into another classDataHead. It also exposes the record cursor mlCurrentPos through
' BOF, EOF and CurrentPos, and exposes the mbNoMatch flag through NoMatch. Each removal goes
' through DataRow.Delete, so whether a row leaves Rows at once depends on its RowState: rows added
' since the last AcceptChanges are removed immediately, and others are only marked Deleted.
' Replica rebuilds the target from scratch with Clear, then one Add per source row, then
' MoveFirst, so the target starts with its cursor at the beginning.
Partial Public Class classDataHead

    Public Sub Delete(Optional lDeletePos As Long = -1)
        ' A negative position, including the default of -1, means the row under the cursor, so
        ' Delete() with no argument removes the current record.
        If lDeletePos < 0 Then lDeletePos = mlCurrentPos
        dtHead.Rows(lDeletePos).Delete()
    End Sub

    Public Sub DeleteHeadNo(nHeadNo As Integer, Optional nID As Integer = -999999)
        Dim i As Integer, gc As Boolean

        ' The loop runs from the last index down to 0, so a row that Delete removes outright
        ' cannot shift the indexes of rows still waiting to be checked.
        For i = dtHead.Rows.Count - 1 To 0 Step -1
            gc = dtHead.Rows(i).Item("HeadNo") = nHeadNo
            If gc Then
                ' -999999 is the "no ID given" sentinel. In that case every row with the HeadNo is
                ' deleted; otherwise both must match, so nHeadNo=3, nID=7 removes only rows with
                ' HeadNo 3 and ID 7.
                If Not nID = -999999 Then
                    gc = dtHead.Rows(i).Item("ID") = nID
                Else
                    gc = True
                End If
            End If

            If gc Then
                dtHead.Rows(i).Delete()
            End If
        Next

    End Sub
    ''' <summary>
    ''' Deletes rows whose HeadNo is strictly greater than nHeadNo. With nHeadNo=5, rows 6 and 7 go
    ''' and row 5 stays. An empty sCode means no Code filter; sCode must not be Nothing, because its
    ''' Length is read.
    ''' </summary>
    Public Sub DeleteHeadNoMoreThan(nHeadNo As Integer, Optional sCode As String = "")
        Dim i As Integer, gc As Boolean

        For i = dtHead.Rows.Count - 1 To 0 Step -1
            gc = dtHead.Rows(i).Item("HeadNo") > nHeadNo
            ' The Code test only narrows rows that already passed the HeadNo test, so a matching
            ' Code never adds a row to the deletion.
            If gc And sCode.Length > 0 Then gc = dtHead.Rows(i).Item("Code") = sCode

            If gc Then
                dtHead.Rows(i).Delete()
            End If
        Next

    End Sub
    ''' <summary>
    ''' Mirror of DeleteHeadNoMoreThan with a strict less-than. With nHeadNo=5, rows 3 and 4 go and
    ''' row 5 stays; the same empty-sCode rule applies.
    ''' </summary>
    Public Sub DeleteHeadNoLessThan(nHeadNo As Integer, Optional sCode As String = "")
        Dim i As Integer, gc As Boolean

        For i = dtHead.Rows.Count - 1 To 0 Step -1
            gc = dtHead.Rows(i).Item("HeadNo") < nHeadNo
            If gc And sCode.Length > 0 Then gc = dtHead.Rows(i).Item("Code") = sCode

            If gc Then
                dtHead.Rows(i).Delete()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies every row of this table, field by field, into clsReplicaHead, replacing whatever it
    ''' held before.
    ''' </summary>
    Public Sub Replica(clsReplicaHead As classDataHead)
        Dim i As Long

        ' Clearing first makes the target end with exactly as many entries as this table has rows,
        ' rather than appending to old content.
        clsReplicaHead.Clear()

        For i = 0 To dtHead.Rows.Count - 1
            ' Add is called once per source row, before any of that row's values are assigned.
            clsReplicaHead.Add()

            ' HeadNo and ID, like ChangeFlg and 表示 further down, are copied raw without ThatsNull,
            ' so a DBNull in these columns reaches the property unchanged.
            clsReplicaHead.HeadNo = dtHead.Rows(i).Item("HeadNo")
            clsReplicaHead.ID = dtHead.Rows(i).Item("ID")
            ' All text, price, total and outline columns pass through ThatsNull before assignment.
            clsReplicaHead.Code = ThatsNull(dtHead.Rows(i).Item("Code"))
            clsReplicaHead.ReCode = ThatsNull(dtHead.Rows(i).Item("ReCode"))
            clsReplicaHead.NowCode = ThatsNull(dtHead.Rows(i).Item("NowCode"))
            clsReplicaHead.Level0 = ThatsNull(dtHead.Rows(i).Item("Level0"))
            clsReplicaHead.Level1 = ThatsNull(dtHead.Rows(i).Item("Level1"))
            clsReplicaHead.Level2 = ThatsNull(dtHead.Rows(i).Item("Level2"))
            clsReplicaHead.Level3 = ThatsNull(dtHead.Rows(i).Item("Level3"))
            clsReplicaHead.hName = ThatsNull(dtHead.Rows(i).Item("hName"))
            clsReplicaHead.hStand = ThatsNull(dtHead.Rows(i).Item("hStand"))
            clsReplicaHead.hUnit = ThatsNull(dtHead.Rows(i).Item("hUnit"))
            clsReplicaHead.Quantity1 = ThatsNull(dtHead.Rows(i).Item("Quantity1"))
            clsReplicaHead.Price1 = ThatsNull(dtHead.Rows(i).Item("Price1"))
            clsReplicaHead.Total1 = ThatsNull(dtHead.Rows(i).Item("Total1"))
            clsReplicaHead.Quantity2 = ThatsNull(dtHead.Rows(i).Item("Quantity2"))
            clsReplicaHead.Price2 = ThatsNull(dtHead.Rows(i).Item("Price2"))
            clsReplicaHead.Total2 = ThatsNull(dtHead.Rows(i).Item("Total2"))
            clsReplicaHead.Quantity3 = ThatsNull(dtHead.Rows(i).Item("Quantity3"))
            clsReplicaHead.Price3 = ThatsNull(dtHead.Rows(i).Item("Price3"))
            clsReplicaHead.Total3 = ThatsNull(dtHead.Rows(i).Item("Total3"))
            clsReplicaHead.Quantity4 = ThatsNull(dtHead.Rows(i).Item("Quantity4"))
            clsReplicaHead.Price4 = ThatsNull(dtHead.Rows(i).Item("Price4"))
            clsReplicaHead.Total4 = ThatsNull(dtHead.Rows(i).Item("Total4"))
            clsReplicaHead.FPrice1 = ThatsNull(dtHead.Rows(i).Item("FPrice1"))
            clsReplicaHead.FTotal1 = ThatsNull(dtHead.Rows(i).Item("FTotal1"))
            clsReplicaHead.FPrice2 = ThatsNull(dtHead.Rows(i).Item("FPrice2"))
            clsReplicaHead.FTotal2 = ThatsNull(dtHead.Rows(i).Item("FTotal2"))
            clsReplicaHead.FPrice3 = ThatsNull(dtHead.Rows(i).Item("FPrice3"))
            clsReplicaHead.FTotal3 = ThatsNull(dtHead.Rows(i).Item("FTotal3"))
            clsReplicaHead.FPrice4 = ThatsNull(dtHead.Rows(i).Item("FPrice4"))
            clsReplicaHead.FTotal4 = ThatsNull(dtHead.Rows(i).Item("FTotal4"))
            clsReplicaHead.SPrice1 = ThatsNull(dtHead.Rows(i).Item("SPrice1"))
            clsReplicaHead.STotal1 = ThatsNull(dtHead.Rows(i).Item("STotal1"))
            clsReplicaHead.SPrice2 = ThatsNull(dtHead.Rows(i).Item("SPrice2"))
            clsReplicaHead.STotal2 = ThatsNull(dtHead.Rows(i).Item("STotal2"))
            clsReplicaHead.SPrice3 = ThatsNull(dtHead.Rows(i).Item("SPrice3"))
            clsReplicaHead.STotal3 = ThatsNull(dtHead.Rows(i).Item("STotal3"))
            clsReplicaHead.SPrice4 = ThatsNull(dtHead.Rows(i).Item("SPrice4"))
            clsReplicaHead.STotal4 = ThatsNull(dtHead.Rows(i).Item("STotal4"))
            clsReplicaHead.ZPrice1 = ThatsNull(dtHead.Rows(i).Item("ZPrice1"))
            clsReplicaHead.ZTotal1 = ThatsNull(dtHead.Rows(i).Item("ZTotal1"))
            clsReplicaHead.ZPrice2 = ThatsNull(dtHead.Rows(i).Item("ZPrice2"))
            clsReplicaHead.ZTotal2 = ThatsNull(dtHead.Rows(i).Item("ZTotal2"))
            clsReplicaHead.ZPrice3 = ThatsNull(dtHead.Rows(i).Item("ZPrice3"))
            clsReplicaHead.ZTotal3 = ThatsNull(dtHead.Rows(i).Item("ZTotal3"))
            clsReplicaHead.ZPrice4 = ThatsNull(dtHead.Rows(i).Item("ZPrice4"))
            clsReplicaHead.ZTotal4 = ThatsNull(dtHead.Rows(i).Item("ZTotal4"))
            clsReplicaHead.Outline1 = ThatsNull(dtHead.Rows(i).Item("Outline1"))
            clsReplicaHead.Outline2 = ThatsNull(dtHead.Rows(i).Item("Outline2"))
            clsReplicaHead.Outline3 = ThatsNull(dtHead.Rows(i).Item("Outline3"))
            clsReplicaHead.Outline4 = ThatsNull(dtHead.Rows(i).Item("Outline4"))
            clsReplicaHead.Outline5 = ThatsNull(dtHead.Rows(i).Item("Outline5"))
            clsReplicaHead.Outline6 = ThatsNull(dtHead.Rows(i).Item("Outline6"))
            clsReplicaHead.Outline7 = ThatsNull(dtHead.Rows(i).Item("Outline7"))
            clsReplicaHead.Outline8 = ThatsNull(dtHead.Rows(i).Item("Outline8"))
            clsReplicaHead.hStand1 = ThatsNull(dtHead.Rows(i).Item("hStand1"))
            clsReplicaHead.hStand2 = ThatsNull(dtHead.Rows(i).Item("hStand2"))
            clsReplicaHead.UserCode = ThatsNull(dtHead.Rows(i).Item("UserCode"))
            clsReplicaHead.Reference = ThatsNull(dtHead.Rows(i).Item("Reference"))
            clsReplicaHead.Makeday = ThatsNull(dtHead.Rows(i).Item("Makeday"))
            clsReplicaHead.NewReCode = ThatsNull(dtHead.Rows(i).Item("NewReCode"))
            clsReplicaHead.NewNowCode = ThatsNull(dtHead.Rows(i).Item("NewNowCode"))
            clsReplicaHead.ChangeFlg = dtHead.Rows(i).Item("ChangeFlg")
            clsReplicaHead.表示 = dtHead.Rows(i).Item("表示")
            clsReplicaHead.UKPrice1 = ThatsNull(dtHead.Rows(i).Item("UKPrice1"))
            clsReplicaHead.UGPrice1 = ThatsNull(dtHead.Rows(i).Item("UGPrice1"))
            clsReplicaHead.UKPrice2 = ThatsNull(dtHead.Rows(i).Item("UKPrice2"))
            clsReplicaHead.UGPrice2 = ThatsNull(dtHead.Rows(i).Item("UGPrice2"))
            clsReplicaHead.UKPrice3 = ThatsNull(dtHead.Rows(i).Item("UKPrice3"))
            clsReplicaHead.UGPrice3 = ThatsNull(dtHead.Rows(i).Item("UGPrice3"))
            clsReplicaHead.UKPrice4 = ThatsNull(dtHead.Rows(i).Item("UKPrice4"))
            clsReplicaHead.UGPrice4 = ThatsNull(dtHead.Rows(i).Item("UGPrice4"))
            clsReplicaHead.KPrice1 = ThatsNull(dtHead.Rows(i).Item("KPrice1"))
            clsReplicaHead.KTotal1 = ThatsNull(dtHead.Rows(i).Item("KTotal1"))
            clsReplicaHead.KPrice2 = ThatsNull(dtHead.Rows(i).Item("KPrice2"))
            clsReplicaHead.KTotal2 = ThatsNull(dtHead.Rows(i).Item("KTotal2"))
            clsReplicaHead.KPrice3 = ThatsNull(dtHead.Rows(i).Item("KPrice3"))
            clsReplicaHead.KTotal3 = ThatsNull(dtHead.Rows(i).Item("KTotal3"))
            clsReplicaHead.KPrice4 = ThatsNull(dtHead.Rows(i).Item("KPrice4"))
            clsReplicaHead.KTotal4 = ThatsNull(dtHead.Rows(i).Item("KTotal4"))
        Next

        ' The loop leaves the target's cursor on its last added entry; MoveFirst returns it to the
        ' beginning.
        clsReplicaHead.MoveFirst()

    End Sub

    ''' <summary>
    ''' The Boolean result is widened to Long, so VB gives -1 when the cursor is before the first
    ''' row and 0 otherwise.
    ''' </summary>
    Public ReadOnly Property BOF As Long
        Get
            Return (mlCurrentPos < 0)
        End Get
    End Property

    ''' <summary>
    ''' True once the cursor passes the last row. With 3 rows, position 3 gives EOF. With an empty
    ''' table, Count-1 is -1, so even position 0 is EOF.
    ''' </summary>
    Public ReadOnly Property EOF As Long
        Get
            Return (mlCurrentPos > dtHead.Rows.Count - 1)
        End Get
    End Property

    ''' <summary>
    ''' Returns the mbNoMatch flag as stored; nothing here sets or clears it.
    ''' </summary>
    Public ReadOnly Property NoMatch As Boolean
        Get
            Return (mbNoMatch)
        End Get
    End Property

    ''' <summary>
    ''' Reading returns mlCurrentPos as is. Writing goes through a check before the value is stored.
    ''' </summary>
    Public Property CurrentPos As Long
        Get
            Return (mlCurrentPos)
        End Get
        Set(value As Long)
            Dim bf As Boolean

            ' CheckCurrentPosition takes no argument and runs before the assignment. If it returns
            ' False, the new value is dropped silently and the cursor stays where it was.
            bf = CheckCurrentPosition()
            If bf Then
                mlCurrentPos = value
            End If
        End Set
    End Property

End Class
