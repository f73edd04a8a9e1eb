' Helper members of the form that read and evaluate control definitions held in the mcCtr table,
' which is indexed by control number and property. IsExistProperty says which properties apply to
' each control kind. GetFancyToReal resolves an expression token into a value; it uses GetCtrNo
' and GetName2PropID to split "$n.p" references and ProcCoeffi for a cached database coefficient.
' GetNewValCode encodes the current state of controls 1 through mnAlready into a 115-character key
' and then adds a 5-digit suffix looked up in SpeHistory. ProcRoundValue applies a rounding rule
' to numeric text, and several members clear runtime errors and fall back to their default result.
Partial Friend Class FormSpe
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Acts as a lookup table of which properties a control kind carries. The result stays at its
	''' default False unless both the control kind and the property match a listed case, so unknown
	''' kinds and unlisted properties give False.
	''' </summary>
	Private Function IsExistProperty(ByRef eCtrType As ModuleSpe.genmControl, ByRef eProperty As ModuleSpe.genmProperty) As Boolean
		'------------------------------------------------------------------------------
		'* Procedure     :  IsExistProperty
		'* Parameter     :  ByRef eCtrType As ModuleSpe.genmControl
		'                :  ByRef eProperty As ModuleSpe.genmProperty
		'* Return value  :  プロパティーの有無
		'* Function      :  コントロールの持つプロパティーの有無を返す
		'* Date          :  2020/02/21
		'* Update        :
		'------------------------------------------------------------------------------
		On Error Resume Next

		' The outer Select picks the control kind and the inner Select lists that kind's
		' properties; adding a property to a kind means adding it to that kind's Case list.
		Select Case eCtrType
			Case ModuleSpe.genmControl.eForm
				Select Case eProperty
					' "eEdition To eCommandButton" is an inclusive range over the enum's numeric
					' values, so every property whose value lies between those two is accepted as
					' well.
					Case ModuleSpe.genmProperty.eType, ModuleSpe.genmProperty.eCaption, ModuleSpe.genmProperty.eOther, ModuleSpe.genmProperty.eEdition To ModuleSpe.genmProperty.eCommandButton, _
						 ModuleSpe.genmProperty.eWidth, ModuleSpe.genmProperty.eHistory
						IsExistProperty = True
				End Select
			Case ModuleSpe.genmControl.eFrame
				Select Case eProperty
					Case ModuleSpe.genmProperty.eType, ModuleSpe.genmProperty.eEnabled, ModuleSpe.genmProperty.eVisible, ModuleSpe.genmProperty.eTitle, ModuleSpe.genmProperty.eCaption, _
						 ModuleSpe.genmProperty.eLines, ModuleSpe.genmProperty.eOther, ModuleSpe.genmProperty.eEdition To ModuleSpe.genmProperty.eCommandButton, _
						 ModuleSpe.genmProperty.eWidth, ModuleSpe.genmProperty.eHistory
						IsExistProperty = True
				End Select
			Case ModuleSpe.genmControl.eCboList
				Select Case eProperty
					Case ModuleSpe.genmProperty.eType, ModuleSpe.genmProperty.eEnabled, ModuleSpe.genmProperty.eVisible, ModuleSpe.genmProperty.eTitle, ModuleSpe.genmProperty.eTitleBold, _
						 ModuleSpe.genmProperty.eHead, ModuleSpe.genmProperty.eHeadBold, ModuleSpe.genmProperty.eHip, ModuleSpe.genmProperty.eInfo1, ModuleSpe.genmProperty.eInfo2, _
						 ModuleSpe.genmProperty.eEdition To ModuleSpe.genmProperty.eCommandButton, _
						 ModuleSpe.genmProperty.eItem, ModuleSpe.genmProperty.eNo, ModuleSpe.genmProperty.eListIndex, ModuleSpe.genmProperty.eText, ModuleSpe.genmProperty.ePosition, _
						 ModuleSpe.genmProperty.eWidth, ModuleSpe.genmProperty.eHistory
						IsExistProperty = True
				End Select
			Case ModuleSpe.genmControl.eCboText
				Select Case eProperty
					Case ModuleSpe.genmProperty.eType, ModuleSpe.genmProperty.eEnabled, ModuleSpe.genmProperty.eVisible, ModuleSpe.genmProperty.eTitle, ModuleSpe.genmProperty.eTitleBold, _
						 ModuleSpe.genmProperty.eHead, ModuleSpe.genmProperty.eHeadBold, ModuleSpe.genmProperty.eHip, ModuleSpe.genmProperty.eInfo1, ModuleSpe.genmProperty.eInfo2, _
						 ModuleSpe.genmProperty.eEdition To ModuleSpe.genmProperty.eCommandButton, _
						 ModuleSpe.genmProperty.eItem, ModuleSpe.genmProperty.eNo, ModuleSpe.genmProperty.eListIndex, ModuleSpe.genmProperty.eText, ModuleSpe.genmProperty.eMaxBytes, _
						 ModuleSpe.genmProperty.eNumOnly, ModuleSpe.genmProperty.eLocked, ModuleSpe.genmProperty.eRound, ModuleSpe.genmProperty.eLimit, ModuleSpe.genmProperty.ePosition, _
						 ModuleSpe.genmProperty.eWidth, ModuleSpe.genmProperty.eHistory
						IsExistProperty = True
				End Select
			Case ModuleSpe.genmControl.eOptionBox
				Select Case eProperty
					Case ModuleSpe.genmProperty.eType, ModuleSpe.genmProperty.eEnabled, ModuleSpe.genmProperty.eVisible, ModuleSpe.genmProperty.eTitle, ModuleSpe.genmProperty.eTitleBold, _
						 ModuleSpe.genmProperty.eHead, ModuleSpe.genmProperty.eHeadBold, ModuleSpe.genmProperty.eHip, ModuleSpe.genmProperty.eInfo1, ModuleSpe.genmProperty.eInfo2, _
						 ModuleSpe.genmProperty.eEdition To ModuleSpe.genmProperty.eCommandButton, _
						 ModuleSpe.genmProperty.eItem, ModuleSpe.genmProperty.eNo, ModuleSpe.genmProperty.eListIndex, ModuleSpe.genmProperty.eText, ModuleSpe.genmProperty.ePosition, _
						 ModuleSpe.genmProperty.eWidth, ModuleSpe.genmProperty.eHistory
						IsExistProperty = True
				End Select
			Case ModuleSpe.genmControl.eTextBox
				Select Case eProperty
					Case ModuleSpe.genmProperty.eType, ModuleSpe.genmProperty.eEnabled, ModuleSpe.genmProperty.eVisible, ModuleSpe.genmProperty.eTitle, ModuleSpe.genmProperty.eTitleBold, _
						 ModuleSpe.genmProperty.eHead, ModuleSpe.genmProperty.eHeadBold, ModuleSpe.genmProperty.eHip, ModuleSpe.genmProperty.eInfo1, ModuleSpe.genmProperty.eInfo2, _
						 ModuleSpe.genmProperty.eEdition To ModuleSpe.genmProperty.eCommandButton, _
						 ModuleSpe.genmProperty.eText, ModuleSpe.genmProperty.eMaxBytes, ModuleSpe.genmProperty.eNumOnly, ModuleSpe.genmProperty.eLocked, ModuleSpe.genmProperty.eRound, _
						 ModuleSpe.genmProperty.eLimit, ModuleSpe.genmProperty.ePosition, ModuleSpe.genmProperty.eWidth, ModuleSpe.genmProperty.eHistory
						IsExistProperty = True
				End Select
			Case ModuleSpe.genmControl.eLabel
				Select Case eProperty
					Case ModuleSpe.genmProperty.eType, ModuleSpe.genmProperty.eEnabled, ModuleSpe.genmProperty.eVisible, ModuleSpe.genmProperty.eTitle, ModuleSpe.genmProperty.eTitleBold, _
						 ModuleSpe.genmProperty.eHead, ModuleSpe.genmProperty.eHeadBold, ModuleSpe.genmProperty.eHip, ModuleSpe.genmProperty.eInfo1, ModuleSpe.genmProperty.eInfo2, _
						 ModuleSpe.genmProperty.eEdition To ModuleSpe.genmProperty.eCommandButton, _
						 ModuleSpe.genmProperty.eCaption, ModuleSpe.genmProperty.eLines, ModuleSpe.genmProperty.eLimit, ModuleSpe.genmProperty.ePosition, ModuleSpe.genmProperty.eOther, _
						 ModuleSpe.genmProperty.eWidth, ModuleSpe.genmProperty.eHistory
						IsExistProperty = True
				End Select
			Case ModuleSpe.genmControl.eCheckBox
				Select Case eProperty
					Case ModuleSpe.genmProperty.eType, ModuleSpe.genmProperty.eEnabled, ModuleSpe.genmProperty.eVisible, ModuleSpe.genmProperty.eTitle, ModuleSpe.genmProperty.eTitleBold, _
						 ModuleSpe.genmProperty.eHead, ModuleSpe.genmProperty.eHeadBold, ModuleSpe.genmProperty.eHip, ModuleSpe.genmProperty.eInfo1, ModuleSpe.genmProperty.eInfo2, _
						 ModuleSpe.genmProperty.eEdition To ModuleSpe.genmProperty.eCommandButton, _
						 ModuleSpe.genmProperty.eCaption, ModuleSpe.genmProperty.eValue, ModuleSpe.genmProperty.ePosition, ModuleSpe.genmProperty.eWidth, ModuleSpe.genmProperty.eHistory
						IsExistProperty = True
				End Select
			Case ModuleSpe.genmControl.eListBox
				Select Case eProperty
					Case ModuleSpe.genmProperty.eType, ModuleSpe.genmProperty.eEnabled, ModuleSpe.genmProperty.eVisible, ModuleSpe.genmProperty.eTitle, ModuleSpe.genmProperty.eTitleBold, _
						 ModuleSpe.genmProperty.eHead, ModuleSpe.genmProperty.eHeadBold, ModuleSpe.genmProperty.eHip, ModuleSpe.genmProperty.eInfo1, ModuleSpe.genmProperty.eInfo2, _
						 ModuleSpe.genmProperty.eEdition To ModuleSpe.genmProperty.eCommandButton, _
						 ModuleSpe.genmProperty.eItem, ModuleSpe.genmProperty.eNo, ModuleSpe.genmProperty.eListIndex, ModuleSpe.genmProperty.eText, ModuleSpe.genmProperty.eLines, _
						 ModuleSpe.genmProperty.ePosition, ModuleSpe.genmProperty.eWidth, ModuleSpe.genmProperty.eHistory
						IsExistProperty = True
				End Select
			Case ModuleSpe.genmControl.eGrid
				Select Case eProperty
					Case ModuleSpe.genmProperty.eType, ModuleSpe.genmProperty.eEnabled, ModuleSpe.genmProperty.eVisible, ModuleSpe.genmProperty.eTitle, ModuleSpe.genmProperty.eTitleBold, _
						 ModuleSpe.genmProperty.eHead, ModuleSpe.genmProperty.eHeadBold, ModuleSpe.genmProperty.eHip, ModuleSpe.genmProperty.eInfo1, ModuleSpe.genmProperty.eInfo2, _
						 ModuleSpe.genmProperty.eEdition To ModuleSpe.genmProperty.eCommandButton, _
						 ModuleSpe.genmProperty.eGridItem, ModuleSpe.genmProperty.eEditable, ModuleSpe.genmProperty.ePosition, ModuleSpe.genmProperty.ecCode, ModuleSpe.genmProperty.eCName, _
						 ModuleSpe.genmProperty.ecStand, ModuleSpe.genmProperty.eCUnit, ModuleSpe.genmProperty.eCPrice, ModuleSpe.genmProperty.eLines, ModuleSpe.genmProperty.eOther, _
						 ModuleSpe.genmProperty.eWidth, ModuleSpe.genmProperty.eHistory
						IsExistProperty = True
				End Select
			Case ModuleSpe.genmControl.eCommandButton
				Select Case eProperty
					Case ModuleSpe.genmProperty.eType, ModuleSpe.genmProperty.eEnabled, ModuleSpe.genmProperty.eVisible, ModuleSpe.genmProperty.eTitle, ModuleSpe.genmProperty.eTitleBold, _
						 ModuleSpe.genmProperty.eHead, ModuleSpe.genmProperty.eHeadBold, ModuleSpe.genmProperty.eHip, ModuleSpe.genmProperty.eInfo1, ModuleSpe.genmProperty.eInfo2, _
						 ModuleSpe.genmProperty.eEdition To ModuleSpe.genmProperty.eCommandButton, _
						 ModuleSpe.genmProperty.eCaption, ModuleSpe.genmProperty.eLimit, ModuleSpe.genmProperty.eArgv, ModuleSpe.genmProperty.eOther, ModuleSpe.genmProperty.eOther2, _
						 ModuleSpe.genmProperty.ePosition, ModuleSpe.genmProperty.eWidth, ModuleSpe.genmProperty.eHistory
						IsExistProperty = True
				End Select
			' These two kinds only carry the type and the generic eOther slot.
			Case ModuleSpe.genmControl.eValInfo, ModuleSpe.genmControl.eValContent
				Select Case eProperty
					Case ModuleSpe.genmProperty.eType, ModuleSpe.genmProperty.eOther
						IsExistProperty = True
				End Select
		End Select

		' Errors were suppressed by On Error Resume Next; clearing here keeps them from reaching
		' the caller through Err.
		If Err.Number Then Err.Clear()
	End Function
	''' <summary>
	''' Returns a 120-character code: a 115-character key built from the form's current control
	''' states, plus a 5-digit suffix. When SpeHistory already holds a row with the same key and the
	''' same History text, that row's code is reused; otherwise the next unused suffix is issued.
	''' </summary>
	Private Function GetNewValCode(ByRef sHistory As String) As String
		'------------------------------------------------------------------------------
		'* Procedure     :  GetNewValCode
		'* Parameter     :  ByRef sHistory As String
		'* Return value  :  登録値コード（仮定の値で追加、存在していた場合はその値を戻り値）
		'* Function      :  データベースを検索し、新しい値コードを決定する
		'* Date          :  2020/02/22
		'* Update        :
		'------------------------------------------------------------------------------
		Dim sValCode As String
		Dim sNumStr As String
		Dim bFound As Boolean
		Dim sCodeStr As String

		Dim r As Integer

		GetNewValCode = "" ' 登録値コード
		ModuleSpe.gsProcName = "formSpe.GetNewValCode"

		sCodeStr = ""

		' Walks controls 1 through mnAlready in order, so each control's piece sits at a fixed
		' place in the key as long as the control order does not change.
		For r = 1 To mnAlready
			Select Case mcCtr(r, ModuleSpe.genmProperty.eType)(0)
				Case ModuleSpe.genmControl.eCheckBox, ModuleSpe.genmControl.eOptionBox
					sNumStr = CStr(mcCtr(r, ModuleSpe.genmProperty.eValue).TrueValue)
					' Check and option boxes contribute their Value, converted to code text by
					' GetNumToCode.
					sCodeStr = sCodeStr & GetNumToCode((sNumStr))
				Case ModuleSpe.genmControl.eCboList, ModuleSpe.genmControl.eCboText, ModuleSpe.genmControl.eListBox
					sNumStr = CStr(mcCtr(r, ModuleSpe.genmProperty.eListIndex).TrueValue)
					' List-type controls contribute their list index padded to two digits, e.g.
					' index 3 becomes "03".
					sCodeStr = sCodeStr & ModuleSpeProc.FormatPaddingZero((sNumStr), "00")
				Case ModuleSpe.genmControl.eTextBox
					' A text box contributes its text through ThatsNullInt, with 0 as the fallback
					' for a null value.
					sCodeStr = sCodeStr & ModuleSpeProc.ThatsNullInt(mcCtr(r, ModuleSpe.genmProperty.eText).TrueValue, 0)
				Case ModuleSpe.genmControl.eGrid
					sNumStr = CStr(mcCtr(r, ModuleSpe.genmProperty.eOther).TrueValue)
					' A grid's eOther value is left-padded with zeros and then cut to its last 14
					' characters, e.g. "123" becomes "00000000000123".
					sNumStr = New String("0"c, 14) & sNumStr
					sNumStr = Strings.Right(sNumStr, 14)
					sCodeStr = sCodeStr & sNumStr
			End Select
		Next
		' The key starts with the first 17 characters of gsValCode, then gsSpeCode, then the
		' control pieces.
		sCodeStr = Strings.Left(gsValCode, 17) & gsSpeCode & sCodeStr
		' Padding and then cutting to 115 makes the key exactly 115 characters: short keys end in
		' zeros and long keys are truncated.
		sCodeStr = sCodeStr & New String("0"c, 115) '残りを定数１１５の分、ゼロ埋め
		sCodeStr = Strings.Left(sCodeStr, 115) '定数１１５分を開示（ここで残りゼロの部分はカットされる）

		'----------------------------------------------------------
		'　以下は同じ条件に限定して、一意の有姿を求める
		'----------------------------------------------------------

		bFound = False ' 該当なし
		' Finds every stored code with the same 115-character key, in ascending code order; single
		' quotes are doubled so the key can sit inside the SQL literal.
		Using rss = ModuleSpe.gclsDbVal.DataTable($"SELECT Code,History FROM SpeHistory WHERE LEFT([Code],115)='{Replace(sCodeStr, "'", "''")}' ORDER BY Code;")
			If rss IsNot Nothing Then

				'までで、次に該当のコードが見つかれば、サフィックスを参照

				For r = 0 To rss.Rows.Count - 1
					sValCode = CStr(rss.Rows(r)("Code"))
					' A row counts as a match only when its History text equals sHistory; the
					' first such row ends the search.
					If rss.Rows(r)("History") = sHistory Then
						sCodeStr = sValCode
						bFound = True ' 該当あり
						Exit For

					End If
				Next  'r

			End If
		End Using
		If Not bFound Then
			' With no match, sValCode holds the last row read, which is the highest code because
			' of the ORDER BY, or is still empty when no rows came back.
			If Len(sValCode) Then
				' The new suffix is the last five digits of the highest existing code plus one,
				' e.g. "00007" gives "00008".
				sCodeStr = Strings.Left(sCodeStr, 115) & ModuleSpeProc.FormatPaddingZero((CInt(Strings.Right(sValCode, 5)) + 1), "00000")
			Else
				' With no earlier code under this key, numbering starts at "00000".
				sCodeStr = Strings.Left(sCodeStr, 115) & "00000"
			End If
		End If
		GetNewValCode = sCodeStr

	End Function
	''' <summary>
	''' Numeric sValue is rounded as sRound directs; GetInNum gives the decimal digit count and
	''' GetInStr the mode word. Text that is not numeric is returned unchanged.
	''' </summary>
	Private Function ProcRoundValue(ByVal sValue As String, ByVal sRound As String) As String
		On Error Resume Next
		Dim byDec As Integer
		Dim byMode As String
		Dim sResult As Decimal

		If IsNumeric(sValue) Then
			byDec = ModuleSpeProc.GetInNum(sRound)
			byMode = ModuleSpeProc.GetInStr(sRound)
			' "UP" rounds up, "DOWN" rounds down, and any other mode, including an empty one,
			' rounds half up.
			Select Case byMode
				Case "UP" ' 右数で切り上げ
					sResult = ModuleSpeProc.RoundUpCur(CDbl(sValue), byDec)
				Case "DOWN" ' 右数で切り捨て
					sResult = ModuleSpeProc.RoundDownCur(CDec(sValue), byDec)
				Case Else ' 右数で四捨五入
					sResult = ModuleSpeProc.RoundCur(CDbl(sValue), byDec)
			End Select
			' For 1 to 5 decimals the result is formatted with fixed digits, e.g. 2 gives the
			' format "0.00". The tiny added amount nudges the value up before formatting, so it
			' stays on the rounded value instead of slipping below it. Any other digit count
			' returns the plain Decimal text.
			Select Case byDec
				Case 1, 2, 3, 4, 5
					sValue = ModuleSpeProc.FormatNumericDecimal(Convert.ToDouble(sResult) + 0.00000001, "0." & New String("0"c, byDec))
				Case Else
					sValue = CStr(sResult)
			End Select
		End If

		ProcRoundValue = sValue

		If Err.Number Then Err.Clear()
	End Function
	''' <summary>
	''' Returns the number after the first "." cast to the property enum, e.g. "$3.12" gives 12.
	''' Without a dot, or when that text is not an integer, the enum's zero default is returned.
	''' </summary>
	Private Function GetName2PropID(ByRef sCtr As String) As ModuleSpe.genmProperty
		' プロパティー文字列からEnumを求めて戻す
		Dim nPos As Integer

		On Error Resume Next

		nPos = InStr(sCtr, ".")
		If nPos Then
			GetName2PropID = CType(CInt(Strings.Right(sCtr, Len(sCtr) - nPos)), ModuleSpe.genmProperty)
		End If
		If Err.Number Then Err.Clear()
	End Function
	''' <summary>
	''' Returns the integer between "$" and the first "." as text, e.g. "$3.12" gives "3". If either
	''' mark is missing it returns "-1"; when the text between them cannot be parsed, the error is
	''' cleared.
	''' </summary>
	Private Function GetCtrNo(ByRef sCtr As String) As String
		' 有姿文字列からコントロール番号を求めて戻す
		Dim nPos1 As Integer
		Dim nPos2 As Integer

		On Error Resume Next

		nPos1 = InStr(sCtr, "$")
		nPos2 = InStr(sCtr, ".")
		If nPos1 > 0 And nPos2 > 0 Then
			GetCtrNo = CStr(CInt(Mid(sCtr, nPos1 + 1, nPos2 - nPos1 - 1)))
		Else
			GetCtrNo = CStr(-1)
		End If
		If Err.Number Then Err.Clear()
	End Function
	''' <summary>
	''' Turns a token into a value. "$n.p" reads control n's property p from mcCtr, a quoted token
	''' is passed to GetInsideChon, the listed keywords are computed, and any other text is returned
	''' as it is.
	''' </summary>
	Private Function GetFancyToReal(ByVal sFancy As String) As Object
		'------------------------------------------------------------------------------
		'* Procedure     :  GetFancyToReal
		'* Parameter     :  ByVal sFancy As String
		'* Return value  :  処理対象の値
		'* Function      :  表記（Fancy）から有姿(Real)を求める
		'* Date          :  2020/03/02
		'* Update        :
		'------------------------------------------------------------------------------
		Dim nNumber As Integer
		Dim propData As ModuleSpe.genmProperty
		Dim vResult As Object

		ModuleSpe.gsProcName = "formSpe.GetFancyToReal(" & sFancy & ")"

		If Strings.Left(sFancy, 1) = "$" Then
			nNumber = CInt(GetCtrNo(sFancy))
			propData = GetName2PropID(sFancy)
			vResult = mcCtr(nNumber, propData).TrueValue
			' An empty stored value is replaced by a per-property default, so later arithmetic and
			' comparisons see 0, True, 1 or False instead of an empty value.
			If Len(vResult) = 0 Then
				Select Case propData
					Case ModuleSpe.genmProperty.eListIndex, ModuleSpe.genmProperty.eValue, ModuleSpe.genmProperty.eNo, ModuleSpe.genmProperty.eCPrice
						vResult = 0
					Case ModuleSpe.genmProperty.eVisible, ModuleSpe.genmProperty.eEnabled, ModuleSpe.genmProperty.eNumOnly
						vResult = True
					Case ModuleSpe.genmProperty.eLines
						vResult = 1
					Case ModuleSpe.genmProperty.eTitleBold
						vResult = False
					Case ModuleSpe.genmProperty.eOther
						' eOther defaults to 0 only for grid controls; for other kinds it stays
						' empty.
						If mcCtr(nNumber, ModuleSpe.genmProperty.eType)(0) = ModuleSpe.genmControl.eGrid Then
							vResult = 0
						End If
				End Select
			End If
		ElseIf Strings.Left(sFancy, 1) = Chr(34) And Strings.Right(sFancy, 1) = Chr(34) Then
			vResult = GetInsideChon(sFancy)
		Else
			Select Case sFancy
				Case "RANK"
					vResult = ModuleSpe.GetHarborLevel()
				Case "COEFFI"
					vResult = ProcCoeffi()
				' The range is compared as strings, so any token that sorts between "ARGV0" and
				' "ARGV99" matches, e.g. "ARGV5"; GetInNum then gives the index into mvArgv.
				Case "ARGV0" To "ARGV99"
					vResult = mvArgv(ModuleSpeProc.GetInNum(sFancy))
				Case "GETPALL", "GETPOUTLINE", "GETPGCOVER", "GETPSMALL1", "GETPSMALL2", "GETPMEDIUM", "GETPLARGE", "GETPPOLE1", "GETPPOLE2", "GETPDIST"
					vResult = GetAutoCalcCondition(sFancy)
				Case Else
					vResult = sFancy
			End Select
		End If

		GetFancyToReal = vResult
	End Function
	''' <summary>
	''' Reads the coefficient from SpeExe for the current harbor level on first use and caches it in
	''' gsCoeffi. While gsCoeffi is non-empty, no query is run; an empty result leaves the cache
	''' empty, so the next call queries again.
	''' </summary>
	Private Function ProcCoeffi() As String
		ModuleSpe.gsProcName = "formSpe.ProcCoeffi"
		If Len(gsCoeffi) = 0 Then
			gsCoeffi = ModuleSpeProc.ThatsNull(ModuleSpe.gclsDbVal.ExecuteScalarString("SELECT TOP 1 Value FROM SpeExe WHERE [Special]='000000000000'" & " AND [No]=1 AND [Property]=" & ModuleSpe.GetHarborLevel()))
		End If
		ProcCoeffi = gsCoeffi
	End Function
End Class
