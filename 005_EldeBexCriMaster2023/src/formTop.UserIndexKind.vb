' Assigns a user-chosen kind to the Cri_Ind entries behind the selected row of one of three group
' grids, and shows the kind's label in gridGroup3. The selected row's ID sets an ID range by grid
' level. Each Cri_Ind row in that range with both codes set gets a Cri_Memo entry "KIND" plus the
' index, keyed by its StrtCode. The label text comes from GetGridUserIndexKindWord.
Imports C1.Win.C1FlexGrid

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    '=========================================================================
    ' 機能：ユーザー指定の種別を設定する
    '=========================================================================
    Friend Sub EditCriUserIndexKind(nGridIndex As Integer, nKindIndex As Integer)
        ' Any failing query or grid access falls through to the next statement; Err is cleared at
        ' the end, so callers never see the error.
        On Error Resume Next
        Dim g As C1FlexGrid
        ' Any grid index other than 1 or 2 takes its selection from gridGroup3.
        Select Case (nGridIndex)
            Case 1
                g = Me.gridGroup1
            Case 2
                g = Me.gridGroup2
            Case Else
                g = Me.gridGroup3
        End Select
        With g
            ' 選択されていなければ終わり
            If (.Row < .Rows.Fixed) Then Exit Sub

            ' 選択行ＩＤ(上２桁が労務か機械か材料かを表す)
            Dim nId As Integer = mdlProc.ThatsNullInt(.Item(.Row, 0))
            Dim nStrtId As Integer
            Dim nEndId As Integer
            Dim nGridStrtRow As Integer
            Dim nGridEndRow As Integer
            Select Case (nGridIndex)
                Case 1
                    ' Grid 1 covers a whole block of 10000 IDs: if ThatsNullInt gives 12 here, the
                    ' range is 120001 to 129999.
                    nStrtId = mdlProc.ThatsNullInt(nId * 0.0001) * 10000 + 1
                    nEndId = nStrtId + 9999 - 1
                    nGridStrtRow = Me.gridGroup3.Rows.Fixed
                    nGridEndRow = Me.gridGroup3.Rows.Count - 1
                Case 2
                    ' Grid 2 covers a block of 100 IDs: if ThatsNullInt gives 1201 here, the range
                    ' is 120101 to 120199.
                    nStrtId = mdlProc.ThatsNullInt(nId * 0.01) * 100 + 1
                    nEndId = nStrtId + 99 - 1
                    nGridStrtRow = Me.gridGroup3.Rows.Fixed
                    nGridEndRow = Me.gridGroup3.Rows.Count - 1
                Case 3
                    ' Grid 3 targets only the selected ID, and only the selected row of gridGroup3
                    ' is relabelled.
                    nStrtId = nId
                    nEndId = nId
                    nGridStrtRow = Me.gridGroup3.Row
                    nGridEndRow = Me.gridGroup3.Row
            End Select
            Using dt As DataTable = gclsDbCri.DataTable("SELECT StrtCode,EndCode FROM Cri_Ind WHERE [ID] BETWEEN " & nStrtId & " AND " & nEndId & ";")
                If (Not dt Is Nothing) Then
                    If (dt.Rows.Count > 0) Then
                        Dim k As Integer
                        For k = 0 To dt.Rows.Count - 1
                            Dim strStrtCode As String
                            strStrtCode = mdlProc.ThatsNull(dt.Rows(k)("StrtCode"))
                            Dim strEndCode As String
                            strEndCode = mdlProc.ThatsNull(dt.Rows(k)("EndCode"))
                            If (strStrtCode.Length > 0) Then
                                If (strEndCode.Length > 0) Then
                                    ' Single quotes are doubled so the code stays one SQL string
                                    ' literal.
                                    Dim strSqlCode As String = strStrtCode.Replace("'", "''")
                                    Dim strMemoLand As String
                                    ' A new memo is inserted only when no KIND-prefixed memo
                                    ' exists for the code; otherwise every such memo is
                                    ' overwritten.
                                    strMemoLand = gclsDbCri.ExecuteScalarStr("SELECT Code FROM Cri_Memo WHERE Code='" & strSqlCode & "' AND LEFT(MemoLand,4)='KIND'")
                                    If (mdlProc.ThatsNull(strMemoLand).Length > 0) Then
                                        gclsDbCri.Execute("UPDATE Cri_Memo SET MemoLand='KIND" & nKindIndex.ToString() & "' WHERE Code='" & strSqlCode & "' AND LEFT(MemoLand,4)='KIND'")
                                    Else
                                        gclsDbCri.Execute("INSERT INTO Cri_Memo(Code,MemoLand) VALUES ('" & strSqlCode & "','KIND" & nKindIndex.ToString() & "');")
                                    End If
                                    ' Marks the data as changed so a later save step knows to
                                    ' write it.
                                    gbNeedSave = True
                                End If
                            End If
                        Next
                    End If
                End If
            End Using

            '項目名
            Dim strKind As String = GetGridUserIndexKindWord(nKindIndex)
            ' For grids 1 and 2, column 4 is rewritten on every data row of gridGroup3, not just
            ' rows inside the ID range.
            For i As Integer = nGridStrtRow To nGridEndRow
                Me.gridGroup3.Item(i, 4) = strKind
            Next

        End With

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    '=========================================================================
    ' 機能：種別変換
    '=========================================================================
    Private Function GetGridUserIndexKindWord(nKindIndex As Integer) As String
        ' Unlisted indices such as 6 to 8 yield an empty label, though the memo still stores KIND
        ' with that number.
        Dim strKind As String = ""
        Select Case (nKindIndex)
            Case 0  '労務
                strKind = "労務"
            Case 1  '機械
                strKind = "機械"
            Case 2  '資材
                strKind = "資材"
            Case 3
                strKind = "樹木"
            Case 4
                strKind = "肥料･改良材"
            Case 5
                strKind = "市場単価"
            Case 9
                strKind = "土木工事標準単価"
        End Select
        Return strKind
    End Function

End Class
