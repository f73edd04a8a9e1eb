' Shared helpers for splitting and trimming text tokens, reading numbers out of text, decoding
' "/#" code groups, measuring and cutting Shift_JIS text, and 3x3 Decimal transform matrices.
' Several array routines share one convention: an array carries one unused slot after its last
' real element. SplitSp and ArraysToArray leave that slot, and ArraysToArray and CheckArray ignore
' it. Matrices are laid out by SetMatrix with the translation in the third row. MulMatrixXy
' applies such a matrix to a point, and MulMatrix composes two of them, rounding each product to 4
' decimals. Many routines use On Error Resume Next and clear Err, so callers see no exception.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Module ModulePdfProc
	
	''' <summary>
	''' 配列の内容を消去する
	''' </summary>
	''' <param name="vArrays">多次元配列</param>
	''' <remarks></remarks>
	Friend Sub EraseArrays(ByRef vArrays As Object)
		' Errors raised while walking the array are swallowed and cleared at the end, so callers
		' never see an error from here.
		On Error Resume Next
		If IsArray(vArrays) Then
			Dim i As Integer
			' Nested arrays are visited depth-first before the outer reference is set to Nothing.
			For i = 0 To UBound(vArrays)
				If IsArray(vArrays(i)) Then
					EraseArrays(vArrays(i))
				End If
			Next 
			vArrays = Nothing
		End If
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' ArraysをArrayに追加する
	''' </summary>
	''' <param name="vArrays">Arrays データ</param>
	''' <param name="vArray">Array データ</param>
	''' <param name="lIndex">vArray登録番号</param>
	''' <remarks>配列にArrayを追加.</remarks>
	Friend Sub ArraysToArray(ByRef vArrays As Object, ByRef vArray As Object, ByRef lIndex As Integer)
		' A non-array value is stored at lIndex, and the array is grown to lIndex + 1, which
		' always leaves one spare slot; lIndex is ByRef, so every recursive call shares the same
		' write cursor.
		If IsArray(vArrays) = False Then
			ReDim Preserve vArray(lIndex + 1)
			vArray(lIndex) = vArrays
			lIndex = lIndex + 1
		Else
			Dim i As Integer
			' The last element of each level is not visited, which matches the trailing spare
			' slot. For example, {"a", {"b","c",spare}, spare} fills slots 0..2 with a, b, c, ends
			' with lIndex = 3 and upper bound 3.
			For i = 0 To UBound(vArrays) - 1
				Call ArraysToArray(vArrays(i), vArray, lIndex)
			Next 
		End If
	End Sub
	
	''' <summary>
	''' 文字列をカットする（左より)
	''' </summary>
	''' <param name="sValue">文字列</param>
	''' <param name="lLen">サイズ</param>
	''' <returns>文字列</returns>
	''' <remarks></remarks>
	Friend Function CutLeftStr(ByVal sValue As String, ByRef lLen As Integer) As String
		' Keeps the rightmost Len - lLen characters, for example ("abcdef", 2) gives "cdef". lLen
		' must not exceed the length, or the negative length makes Right throw.
		CutLeftStr = VB.Right(sValue, VB.Len(sValue) - lLen)
	End Function
	
	''' <summary>
	''' 文字列をカットする（右より)
	''' </summary>
	''' <param name="sValue">文字列</param>
	''' <param name="lLen">サイズ</param>
	''' <returns>文字列</returns>
	''' <remarks></remarks>
	Friend Function CutRightStr(ByRef sValue As String, ByRef lLen As Integer) As String
		' Keeps the leftmost Len - lLen characters, for example ("abcdef", 2) gives "abcd".
		CutRightStr = VB.Left(sValue, VB.Len(sValue) - lLen)
	End Function
	
	''' <summary>
	''' 文字列の左の/を１つ取り除く
	''' </summary>
	''' <param name="sValue">文字列</param>
	''' <returns>文字列</returns>
	''' <remarks></remarks>
	Friend Function CutLeftBar(ByVal sValue As String) As String
		' Only one leading slash is removed, so "//x" becomes "/x"; an empty string comes back
		' empty.
		If VB.Left(sValue, 1) = "/" Then
			sValue = VB.Right(sValue, VB.Len(sValue) - 1)
		End If
		
		CutLeftBar = sValue
	End Function
	
	''' <summary>
	''' テキストから数字文字列を抽出して数値化する
	''' </summary>
	''' <param name="sText">数字を含む文字列</param>
	''' <returns>文字列中の数字部分に準拠した数値、数字が無い場合は0</returns>
	''' <remarks>
	''' Dim dcMm As Decimal = GetNumInText("23.9mm") → 23.9
	''' </remarks>
	Friend Function GetNumInText(ByRef sText As String) As Decimal
		
		Dim i As Integer
		Dim sNum As String
		Dim sItem As String
		Dim bNum As Boolean
		Dim bPoint As Boolean
		Dim bMinus As Boolean
		
		' Characters before the first digit are skipped, and a hyphen anywhere before it sets the
		' sign. Digits are collected until the first other character after them. For example,
		' "W-１，２34.5mm" collects "1234.5" with bMinus set, and stops at "m".
		sNum = ""
		For i = 1 To Len(sText)
			sItem = Mid(sText, i, 1)
			' Select Case
			Select Case sItem
				Case "0" To "9"
					sNum = sNum & sItem
					bNum = True
				' Full-width digits are narrowed so the collected string holds only half-width
				' digits.
				Case "０" To "９"
					sNum = sNum & VB.StrConv(sItem, VbStrConv.Narrow)
					bNum = True
				Case ".", "．"
					If bNum Then
						If bPoint Then
							Exit For
						Else
							sNum = sNum & sItem
							bPoint = True
						End If
					Else
						' A point before any digit gets a "0" prefix, so ".5" is collected as
						' "0.5".
						sNum = sNum & "0" & sItem
						bNum = True
						bPoint = True
					End If
				Case "-"
					' A hyphen after digits ends the number, and a second hyphen before any digit
					' ends the scan with nothing collected.
					If bNum Then
						Exit For
					Else
						If bMinus Then
							Exit For
						Else
							bMinus = True
						End If
					End If
				Case ",", "，"
				Case Else
					If bNum Then Exit For
			End Select
		Next 
		
		' When nothing was collected, the return value is never assigned and stays 0.
		If Len(sNum) Then
			GetNumInText = ThatsNullNum(sNum, 0) * IIf(bMinus, -1, 1)
		End If
	End Function
	
	''' <summary>
	''' 文字列中の先頭にある数字を取り除いた文字列を返す
	''' </summary>
	''' <param name="sText">取得したい文字列、先頭に数字が有れば除く。混在している数字は除かない</param>
	''' <returns>先頭の数字を取り除いた文字列</returns>
	''' <remarks></remarks>
	Friend Function DeleteLeftNum(ByVal sText As String) As String
		
		On Error Resume Next
		
		Dim i As Integer
		Dim sWork As String
		Dim sItem As String
		Dim bNum As Boolean
		Dim bPoint As Boolean
		Dim bMinus As Boolean
		
		' Unlike GetNumInText, any non-numeric character ends the scan at once, so only a number
		' at the very start is removed.
		sText = sText.TrimStart
		
		sWork = ""
		For i = 1 To Len(sText)
			sItem = Mid(sText, i, 1)
			' Select Case
			Select Case sItem
				Case "0" To "9"
					sWork = sWork & sItem
					bNum = True
				Case "０" To "９"
					sWork = sWork & VB.StrConv(sItem, VbStrConv.Narrow)
					bNum = True
				Case "."
					If bNum Then
						If bPoint = False Then
							sWork = sWork & sItem
							bPoint = True
						Else
							Exit For
						End If
					Else
						sWork = sWork & "0" & sItem
						bNum = True
						bPoint = True
					End If
				Case "-"
					If bNum Then
						Exit For
					Else
						If bMinus Then
							Exit For
						Else
							bMinus = True
						End If
					End If
				Case ","
				Case Else
					Exit For
			End Select
		Next i
		
		' i is where the scan stopped: past the end means the whole text was numeric, giving "".
		' Otherwise the text from that character on is kept, for example "12.5mm" stops at i = 5
		' and returns "mm". Text starting with a letter stops at i = 1 and is returned whole.
		If i > sText.Length Then
			sWork = ""
		ElseIf i > 0 Then
			sWork = sText.Substring(i - 1)
		End If
		
		If Err.Number Then Err.Clear()
		
		DeleteLeftNum = sWork
	End Function
	
	''' <summary>
	''' Splits on space, CR, LF and tab, but whitespace right after a "/" is absorbed, so "a /b  c"
	''' gives "a", "/b", "c" and "/ x" gives "/x". The result has upper bound tokens + 1 and holds
	''' one empty slot at the end. Empty input gives a single empty slot.
	''' </summary>
	Friend Function SplitSp(ByRef sValue As String) As String()
		
		On Error Resume Next
		Dim i As Integer
		Dim j As Integer
		Dim sItem As String
		Dim bSp As Boolean
		
		Dim bGyaku As Boolean
		
		j = -1
		ReDim SplitSp(10)
		' Starts in the "after separator" state, so the first non-whitespace character opens token
		' 0.
		bSp = 1
		bGyaku = False
		For i = 1 To Len(sValue)
			sItem = Mid(sValue, i, 1)
			If sItem = " " Or sItem = vbCr Or sItem = vbLf Or sItem = vbTab Then
				If bGyaku = False Then
					bSp = True
				End If
			Else
				If sItem = "/" Then
					bGyaku = True
				Else
					bGyaku = False
				End If
				
				If bSp Then
					j = j + 1
					
					' Grows the result in steps of 10 slots to limit reallocations.
					If j > UBound(SplitSp) Then ReDim Preserve SplitSp(j + 10)
					
					bSp = False
				End If
				' The first character added to a slot concatenates onto Nothing, which yields just
				' that character.
				SplitSp.SetValue(SplitSp.GetValue(j) & sItem, j)
			End If
		Next 
		
		' Trims to the last token plus one spare slot, the layout CheckArray and ArraysToArray
		' expect.
		ReDim Preserve SplitSp(j + 1)
		
		' An error is passed to ShowError and cleared, so the caller still receives the array.
		If Err.Number Then Call ShowError()
		If Err.Number Then Err.Clear()
	End Function
	
	
	''' <summary>
	''' 行列の乗算を行う
	''' </summary>
	''' <param name="matSourceA">乗数</param>
	''' <param name="matSourceB">被乗数</param>
	''' <param name="matDist">積</param>
	''' <remarks></remarks>
	Friend Sub MulMatrix(ByRef matSourceA(,) As Decimal, ByRef matSourceB(,) As Decimal, ByRef matDist(,) As Decimal)
		
		On Error Resume Next
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim dSum As Decimal
		Dim matInv(2, 2) As Decimal
		
		' Row-by-column 3x3 product, with each term rounded to 4 decimals before it is summed.
		For i = 0 To 2
			For j = 0 To 2
				dSum = 0
				For k = 0 To 2
					dSum = dSum + System.Math.Round(matSourceA(i, k) * matSourceB(k, j), 4)
				Next 
				matInv(i, j) = dSum
			Next 
		Next 
		
		' The product is built in matInv and copied last, so matDist may be the same array as
		' either source without corrupting inputs mid-calculation.
		For i = 0 To 2
			For j = 0 To 2
				matDist(i, j) = matInv(i, j)
			Next 
		Next 
		
	End Sub
	
	''' <summary>
	''' 行列と座標の掛け算を行う
	''' </summary>
	''' <param name="cX">X座標(積→X座標)</param>
	''' <param name="cY">Y座標(積→Y座標)</param>
	''' <param name="matA">行列</param>
	''' <remarks></remarks>
	Friend Sub MulMatrixXy(ByRef cX As Decimal, ByRef cY As Decimal, ByRef matA(,) As Decimal)
		
		On Error Resume Next
		
		' The original X is kept because cX is overwritten before cY is computed. For a matrix
		' from SetMatrix(2,0,0,2,10,5), the point (3,4) becomes (16,13).
		Dim cOrgX As Decimal = cX
		cX = System.Math.Round(cX * matA(0, 0), 4) + System.Math.Round(cY * matA(1, 0), 4) + matA(2, 0)
		cY = System.Math.Round(cOrgX * matA(0, 1), 4) + System.Math.Round(cY * matA(1, 1), 4) + matA(2, 1)
		
		If Err.Number Then Call ShowError()
		If Err.Number Then Err.Clear()
		
	End Sub
	
	''' <summary>
	''' 値を補正して行列にセットする
	''' </summary>
	''' <param name="matA">行列</param>
	''' <param name="a">a</param>
	''' <param name="b">b</param>
	''' <param name="c">c</param>
	''' <param name="d">d</param>
	''' <param name="X">X</param>
	''' <param name="Y">Y</param>
	''' <remarks></remarks>
	Friend Sub SetMatrix(ByRef matA(,) As Decimal, ByRef a As Decimal, ByRef b As Decimal, ByRef c As Decimal, ByRef d As Decimal, ByRef X As Decimal, ByRef Y As Decimal)
		
		' Layout is [a b 0; c d 0; X Y 1], with the translation in row 2. The fixed third column
		' keeps products from MulMatrix in the same form.
		matA(0, 0) = System.Math.Round(a, 4)
		matA(0, 1) = System.Math.Round(b, 4)
		matA(0, 2) = 0
		
		matA(1, 0) = System.Math.Round(c, 4)
		matA(1, 1) = System.Math.Round(d, 4)
		matA(1, 2) = 0
		
		matA(2, 0) = System.Math.Round(X, 4)
		matA(2, 1) = System.Math.Round(Y, 4)
		matA(2, 2) = 1
	End Sub
	
	''' <summary>
	''' 行列をコピーする
	''' </summary>
	''' <param name="matA">行列</param>
	''' <param name="matB">(コピー元→コピー先)行列</param>
	''' <remarks></remarks>
	Friend Sub CopyMatrix(ByRef matA(,) As Decimal, ByRef matB(,) As Decimal)
		Dim i As Integer
		Dim j As Integer
		
		' Copies matA into matB, only the 3x3 part.
		For i = 0 To 2
			For j = 0 To 2
				matB(i, j) = matA(i, j)
			Next 
		Next 
	End Sub
	
	''' <summary>
	'''  配列の個数を確認する
	''' </summary>
	''' <param name="sItem">配列</param>
	''' <param name="lCount">個数</param>
	''' <param name="bAllNum">True:すべてNumericであること</param>
	''' <returns>True:一致(該当データが無い場合も)</returns>
	''' <remarks></remarks>
	Friend Function CheckArray(ByRef sItem() As String, ByRef lCount As Integer, ByRef bAllNum As Boolean) As Boolean
		Dim i As Integer
		Dim bRes As Boolean
		
		' The expected count is compared against Length - 1, because split arrays carry a trailing
		' spare slot. SplitSp("1 2 3") has 4 slots and matches lCount = 3.
		If sItem.Length - 1 <> lCount Then
			bRes = False
		Else
			If bAllNum Then
				
				' The spare last slot is excluded from the numeric check.
				For i = 0 To sItem.Length - 1 - 1
					If IsNumeric(sItem(i)) = False Then
						bRes = False
						Exit Function
					End If
				Next 
			End If
			bRes = True
		End If
		
		CheckArray = bRes
	End Function
	
	''' <summary>
	''' \#XX#XX##XXXX　を　漢字　などに変換する
	'''     XX　はSHIFT-JIS\#12#34#　34=>1234=>0x1234
	'''     XXXX　は　UNICODE           #00#00#　#12#34#　0x1234
	''' </summary>
	''' <param name="sValue">変換前文字列</param>
	''' <returns>変換後文字列</returns>
	''' <remarks></remarks>
	Friend Function SharpCodeToMoji(ByRef sValue As String) As String
		Dim bUni As Boolean
		Dim i As Integer
		Dim c As String
		Dim sMoji As String
		Dim sCode As String
		
		sMoji = ""
		sCode = ""
		' Only values starting with "/#" are decoded; anything else is returned unchanged.
		If VB.Left(sValue, 2) = "/#" Then
			' A "#" is appended so the last group is flushed by the loop.
			For i = 3 To VB.Len(sValue & "#")
				c = Mid(sValue & "#", i, 1)
				If c = "#" Then
					' A group of 1 or 2 characters is neither used nor cleared, so its characters
					' are carried into the next group.
					If VB.Len(sMoji) = 3 Then
						' A 3-character group uses its first two characters as the high hex byte
						' and the code of the third character as the low byte. For example, "82A"
						' gives &h8241, which is passed to Chr.
						sCode = sCode & VB.Chr(CInt("&h" & VB.Left(sMoji, 2) & VB.Hex(VB.Asc(VB.Right(sMoji, 1)))))
						sMoji = ""
					ElseIf Len(sMoji) >= 4 Then
						' A group of 4 or more characters is read entirely as hex, for example
						' "3042" gives Chr(&h3042).
						sCode = sCode & VB.Chr(CInt("&h" & sMoji))
						sMoji = ""
					End If
				Else
					sMoji = sMoji & c
				End If
			Next 
			SharpCodeToMoji = "/" & sCode
		Else
			SharpCodeToMoji = sValue
		End If
	End Function
	
	''' <summary>
	''' 文字列から半角スペース、改行、タブを除く
	''' </summary>
	''' <param name="sValue">文字列</param>
	''' <returns>文字列</returns>
	''' <remarks></remarks>
	Friend Function TrimSpCrLf(ByRef sValue As String) As String
		Dim s As String
		Dim i As Integer
		Dim j As Integer
		Dim e As Integer
		Dim c As String
		
		s = ""
		' 開始
		For i = 1 To VB.Len(sValue)
			c = Mid(sValue, i, 1)
			If c <> " " And c <> vbCr And c <> vbLf And c <> vbTab Then
				j = i
				Exit For
			End If
		Next 
		
		' 終了
		For i = VB.Len(sValue) To 1 Step -1
			c = Mid(sValue, i, 1)
			If c <> " " And c <> vbCr And c <> vbLf And c <> vbTab Then
				e = i
				Exit For
			End If
		Next 
		
		If j > 0 And e > 0 Then
			s = Mid(sValue, j, e - j + 1)
		End If
		
		TrimSpCrLf = s
	End Function
	
	''' <summary>
	''' 括弧を除く
	''' </summary>
	''' <param name="sValue">文字列</param>
	''' <param name="sKakko1">左括弧</param>
	''' <param name="sKakko2">右括弧</param>
	''' <returns>文字列</returns>
	''' <remarks></remarks>
	Friend Function TrimKakko(ByRef sValue As String, ByRef sKakko1 As String, ByRef sKakko2 As String) As String
		Dim sResult As String
		Dim sWork As String
		Dim l1 As Integer
		Dim l2 As Integer
		Dim s As Integer
		Dim e As Integer
		
		l1 = VB.Len(sKakko1)
		l2 = VB.Len(sKakko2)
		
		sWork = TrimSpCrLf(sValue)
		
		' Brackets are removed only when both are present at the ends after trimming, and the
		' inside is trimmed again: " ( x ) " gives "x".
		If VB.Left(sWork, l1) = sKakko1 And VB.Right(sWork, l2) = sKakko2 Then
			s = l1 + 1
			e = VB.Len(sWork) - l2
			' Happens when the brackets touch, or when one character serves as both brackets, as
			' with a lone quote; the result is "".
			If s > e Then
				sWork = ""
			Else
				sWork = Mid(sWork, s, e - s + 1)
				sWork = TrimSpCrLf(sWork)
			End If
		End If
		
		TrimKakko = sWork
	End Function
	
	''' <summary>
	''' バイト配列の前後から半角スペース、改行、タブを除く
	''' </summary>
	''' <param name="bValue">バイト配列</param>
	''' <returns>バイト配列</returns>
	''' <remarks></remarks>
	Friend Function TrimSpCrLfB(ByRef bValue() As Byte) As Byte()
		Dim i, s, e As Integer
		
		' s and e are 0-based bounds of the non-whitespace span. They are passed to MidB with a
		' 1-based start, and the result is encoded as UTF-16.
		For i = 0 To UBound(bValue)
			Select Case bValue(i)
				Case 32, 13, 10, 9
					
				Case Else
					s = i
					Exit For
			End Select
		Next 
		For i = UBound(bValue) To 0 Step -1
			Select Case bValue(i)
				Case 32, 13, 10, 9
					
				Case Else
					e = i
					Exit For
			End Select
		Next 
		
		TrimSpCrLfB = System.Text.Encoding.Unicode.GetBytes(MidB(bValue, s + 1, e - s + 1))
		
	End Function
	
	''' <summary>
	''' クォーテーションを除く  "ABC"  →  ABC
	''' </summary>
	''' <param name="bValue">バイト配列</param>
	''' <returns>バイト配列</returns>
	''' <remarks></remarks>
	Friend Function TrimKakkoB(ByRef bValue() As Byte, ByRef sKakko1B As String, ByRef sKakko2B As String) As Byte()
		Dim i As Integer
		Dim s As Integer
		Dim e As Integer
		Dim l1 As Integer
		Dim l2 As Integer
		
		' A one-byte array is returned as is.
		If bValue.GetUpperBound(0) = 0 Then
			TrimKakkoB = bValue
		Else
			
			l1 = LenB(sKakko1B)
			l2 = LenB(sKakko2B)
			
			For i = 0 To UBound(bValue)
				' Select Case
				Select Case bValue(i)
					Case 32, 13, 10, 9
						
					Case Else
						s = i
						Exit For
				End Select
			Next 
			
			' After leading whitespace, the left bracket bytes are skipped if present, then
			' whitespace is skipped again from there.
			If MidB(bValue, s + 1, l1) = sKakko1B Then s = s + l1
			
			For i = s To bValue.GetUpperBound(0)
				' Select Case
				Select Case bValue(i)
					Case 32, 13, 10, 9
						
					Case Else
						s = i
						Exit For
				End Select
			Next 
			
			For i = UBound(bValue) To 0 Step -1
				' Select Case
				Select Case bValue(i)
					Case 32, 13, 10, 9
						
					Case Else
						e = i
						Exit For
				End Select
			Next 
			
			' e - l2 + 2 is the 1-based start of the last l2 bytes ending at index e; for example,
			' e = 5 and l2 = 1 check byte index 5.
			If MidB(bValue, e - l2 + 2, l2) = sKakko2B Then e = e - l2
			
			For i = e To 0 Step -1
				' Select Case
				Select Case bValue(i)
					Case 32, 13, 10, 9
						
					Case Else
						e = i
						Exit For
				End Select
			Next 
			
			' The inclusive span s..e is returned encoded as Shift_JIS.
			TrimKakkoB = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(MidB(bValue, s + 1, e - s + 1))
			
		End If
	End Function
	
	''' <summary>
	''' バイナリ値をトリムする
	''' </summary>
	''' <param name="bValue">バイト配列</param>
	''' <param name="sKakko1B">左括弧のバイト文字列</param>
	''' <param name="sKakko2B">右括弧のバイト文字列</param>
	''' <returns>クォーテーションを除く  "ABC"  →  ABC</returns>
	''' <remarks></remarks>
	Friend Function TrimKakkoByteTJ(ByRef bValue() As Byte, ByVal sKakko1B As String, ByVal sKakko2B As String) As Byte()
		Dim s, e As Integer
		Dim i As Integer
		
		' Unlike TrimKakkoB, this searches for the first byte equal to the open character
		' anywhere, and for the last byte equal to the close character, so anything outside them
		' is dropped. For "x(AB)y", s = 2 and e = 3, giving "AB". If a bracket is not found, its
		' bound stays 0.
		For i = 0 To bValue.GetUpperBound(0)
			If bValue(i) = CByte(Asc(sKakko1B)) Then
				s = i + 1
				Exit For
			End If
		Next 
		For i = s To bValue.GetUpperBound(0)
			Select Case bValue(i)
				Case 32, 13, 10, 9
					
				Case Else
					s = i
					Exit For
			End Select
		Next 
		
		For i = bValue.GetUpperBound(0) To 0 Step -1
			If bValue(i) = CByte(Asc(sKakko2B)) Then
				e = i - 1
				Exit For
			End If
		Next 
		For i = e To 0 Step -1
			Select Case bValue(i)
				Case 32, 13, 10, 9
					
				Case Else
					e = i
					Exit For
			End Select
		Next 
		
		TrimKakkoByteTJ = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(MidB(bValue, s + 1, e - s + 1))
	End Function
	
	''' <summary>
	''' 小数点NKETAまで
	'''   RounUp(0.12341 ,1) =>  0.2
	'''   RounUp(-0.12341 ,1) =>  -0.1
	''' </summary>
	''' <param name="X">対象数値</param>
	''' <param name="n">桁数</param>
	''' <returns>切り上げた数値</returns>
	''' <remarks></remarks>
	Friend Function RoundUp(ByVal X As Decimal, ByVal n As Integer) As Decimal
		Dim Dekadic As Double
		Dim Unit As Decimal
		
		On Error Resume Next
		
		' Fix truncates toward zero: an exact value is returned as is, a negative value is
		' truncated, and a positive value gets one more unit. For example, 0.12341 with n = 1
		' becomes 0.2, and -0.12341 becomes -0.1.
		Dekadic = 10 ^ n
		Unit = 0.1 ^ n
		If Fix(X * Dekadic) * Unit = X Then
			RoundUp = X
		ElseIf X < 0 Then 
			RoundUp = Fix(X * Dekadic) * Unit
		Else
			RoundUp = (Fix(X * Dekadic) + 1) * Unit
		End If
		
		If Err.Number Then Err.Clear()
	End Function
	
	''' <summary>
	''' Shift-JIS文字列でlByteバイト目まで取得する
	''' </summary>
	''' <param name="sText">文字列</param>
	''' <param name="lByte">バイト</param>
	''' <returns>切り出した文字列</returns>
	''' <remarks></remarks>
	Friend Function CarefulLeftB(ByVal sText As String, ByVal lByte As Integer) As String
		Dim i As Integer
		Dim lKeta As Integer
		Dim lByteLast As Integer
		
		On Error Resume Next
		
		' Each character is counted as at most two bytes, so when even that bound fits, the whole
		' string is returned without measuring.
		If Len(sText) * 2 < lByte Then
			CarefulLeftB = sText
			Exit Function
		End If
		
		' Byte counts are added per character, and the loop stops before the character that would
		' exceed lByte, so a two-byte character is never split. For example, ("aあb", 2) returns
		' "a".
		For i = 1 To Len(sText)
			lKeta = GetLenB(Mid(sText, i, 1))
			If lByteLast + lKeta <= lByte Then
				lByteLast = lByteLast + lKeta
			Else
				Exit For
			End If
		Next 
		
		CarefulLeftB = Left(sText, i - 1)
		
		If Err.Number Then Err.Clear()
	End Function
	
	''' <summary>
	''' 文字列がShift-JISで何バイトになるかを返す
	''' </summary>
	''' <param name="sValue">文字列</param>
	''' <returns>Shift-JISでのバイト数</returns>
	''' <remarks></remarks>
	Friend Function GetLenB(ByRef sValue As String) As Integer
		
		Dim b As Integer
		
		On Error Resume Next
		
		' If encoding fails, b stays 0.
		b = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(sValue).Length
		
		If Err.Number Then Err.Clear()
		
		GetLenB = b
	End Function
	
	''' <summary>
	''' 指定桁数になるまで文字列の頭に0を付ける
	''' </summary>
	''' <param name="sNum">数字文字列</param>
	''' <param name="lKeta">6桁にしたい場合lKeta=6</param>
	''' <returns>処理後文字列</returns>
	''' <remarks></remarks>
	Friend Function KetaSoroe(ByRef sNum As String, ByRef lKeta As Integer) As String
		Dim sRes As String
		Dim i As Integer
		
		sRes = ""
		' Pads with zeros up to lKeta, for example ("42", 6) gives "000042". A string longer than
		' lKeta returns "".
		i = lKeta - VB.Len(sNum)
		If i = 0 Then
			sRes = sNum
		ElseIf i > 0 Then 
			sRes = New String("0"c, i) & sNum
		End If
		KetaSoroe = sRes
	End Function
	
End Module
