''' <summary>
''' 花時期・花の色の選択。フラグ文字列（'0'/'1'、時期8桁・色10桁）を受け取り、選んだ結果を返す。
''' 名前は dlgEditWood と同じく LpSet Environ 1601-1608 / 1701-1710 から読む。キャンセルは ""。
''' </summary>
Friend Class dlgEditWoodFlower

	Friend Function ShowFlowerSeason(ByVal sFlag As String) As String
		Return ShowFlag("花時期", "SELECT SetName FROM Environ WHERE [ID] BETWEEN 1601 AND 1608 ORDER BY [ID];", 8, sFlag)
	End Function

	Friend Function ShowFlowerColor(ByVal sFlag As String) As String
		Return ShowFlag("花の色", "SELECT SetName FROM Environ WHERE [ID] BETWEEN 1701 AND 1710 ORDER BY [ID];", 10, sFlag)
	End Function

	Private Function ShowFlag(ByVal sTitle As String, ByVal sSql As String, ByVal nCount As Integer, ByVal sFlag As String) As String
		Dim i As Integer
		Dim sRet As String = ""

		Me.Text = sTitle
		Using tbl As DataTable = gclsDbSet.DataTable(sSql)
			For i = 0 To nCount - 1
				' Short flags leave the remaining items unchecked, and items with no SetName row
				' are shown blank. For example, "101" checks only the first and third items,
				' because Mid returns "" past the end.
				lstFlag.Items.Add(If(i < tbl.Rows.Count, ThatsNull(tbl.Rows(i).Item("SetName")), ""), Mid(sFlag, i + 1, 1) = "1")
			Next
		End Using
		If ShowDialog() <> DialogResult.OK Then Return ""
		' The result always has nCount characters, whatever the length of sFlag, so 8 for season
		' and 10 for color.
		For i = 0 To nCount - 1
			sRet &= If(lstFlag.GetItemChecked(i), "1", "0")
		Next
		Return sRet
	End Function
End Class
