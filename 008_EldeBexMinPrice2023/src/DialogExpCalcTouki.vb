''' <summary>
''' Computes two correction values for a cost calculation from the Expenses table and the form's
''' inputs. The winter value is a rate times a factor, each rounded to two decimals: the rate is the
''' share of days in the picked date range that fall in a season window read for the selected
''' ComboWinterTiku entry, and the factor is read for the selected ComboWinterKubun entry. The
''' summer value scales a factor read from the database by the ratio of two typed day counts. Big
''' must be set before Load, because every query filters on it. Load builds the screen through
''' DispInit and then calls dlgExpCalc.Get_施工時期補正(Me), OK calls dlgExpCalc.Set施工時期補正(Me), and the
''' combo, picker and text events recompute whichever value their input affects.
''' </summary>
Friend Class DialogExpCalcTouki
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Initialised with the form on Load and used by RadioMethod_CheckedChanged to enable or
	''' disable the controls inside each group box.
	''' </summary>
	Private clsObjectEnebled As New ClassHandleObjectEnabledColor
	
	''' <summary>
	''' Upper bound 3 gives four handlers, bound in Load to TextWinterHosei and TextSummerHosei with
	''' argument 2, and to TextSummerM and TextSummerK with argument 0.
	''' </summary>
	Private clsTextBoxNumeric(3) As ClassHandleTextBoxNumeric
	
	''' <summary>
	''' Concatenated into every SQL string as the [Big] filter, and also chooses which radio
	''' captions get a suffix in DispInit.
	''' </summary>
	Friend Big As mdlMe.GEnumExpCalcMode
	
	''' <summary>
	''' Designer captions cached by DispInit so each refresh can append the current number to the
	''' original text instead of to the previous result.
	''' </summary>
	Private msLabelWinterFormula As String
	Private msLabelWinterKeisu As String
	Private msLabelSummerFormula As String
	Private msLabelSummerKeisu As String
	
	Private mcWinterRate As Decimal
	Private mcWinterFactor As Decimal
	''' <summary>
	''' Always Round(mcWinterRate * mcWinterFactor, 2), recomputed by CalcWinterHosei.
	''' </summary>
	Private mcWinterHosei As Decimal
	
	Private mcSummerRate As Decimal
	Private mcSummerFactor As Decimal
	''' <summary>
	''' Set by CalcSummerHosei from mcSummerFactor and the two day-count boxes.
	''' </summary>
	Private mcSummerHosei As Decimal
	
	''' <summary>
	''' The factor must be refreshed before CalcWinterHosei, which multiplies the stored fields.
	''' </summary>
	Private Sub ComboWinterKubun_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboWinterKubun.SelectedIndexChanged
		On Error Resume Next
		
		Call GetWinterFactor()
		Call CalcWinterHosei()
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub GetWinterFactor()
		
		On Error GoTo ErrorHandler
		
		Dim idx As Integer
		Dim sqlSTR As String
		
		With Me.ComboWinterKubun
			' ItemData holds the Sml value stored by DispInit. With no selection the indexer
			' raises, and the handler below sets the factor to 0.
			idx = .Items.Item(.SelectedIndex).ItemData
		End With
		' Mdl 9 rows are the ones DispInit loaded into this combo, so this query fetches back the
		' row behind the selected item. If there are duplicates, the lowest ID wins.
		sqlSTR = "SELECT * FROM Expenses WHERE [Big] = " & Me.Big & " And [Mdl] = 9 And [Sml] = " & idx & " ORDER BY [ID];"
		Using tdb1 As System.Data.DataTable = MdlDatabase.gclsDbExp.DataTable(sqlSTR)
			If Not tdb1 Is Nothing AndAlso tdb1.Rows.Count > 0 Then
				mcWinterFactor = mdlProc.ThatsNullNum(tdb1.Rows(0).Item("Field1"))
			Else
				mcWinterFactor = 0
			End If
		End Using
		
' Reached both by falling through on success and by an error jump. Only an error resets the
' factor, and the label is refreshed in either case.
ErrorHandler: 
		If Err.Number Then
			mcWinterFactor = 0
			Err.Clear()
		End If
		LabelWinterKeisu.Text = msLabelWinterKeisu & " " & mcWinterFactor
	End Sub
	
	Private Sub ComboWinterTiku_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboWinterTiku.SelectedIndexChanged
		On Error Resume Next
		
		Call GetWinterRate()
		Call CalcWinterHosei()
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub CalcWinterHosei()
		On Error Resume Next
		
		' For example, rate 0.25 and factor 1.2 give 0.30.
		mcWinterHosei = mdlProc.Round(mcWinterRate * mcWinterFactor, 2)
		
		Me.TextWinterHosei.Text = mcWinterHosei
		
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Friend, so it can be called from outside the form as well as from the event handlers here.
	''' </summary>
	Friend Sub GetWinterRate()
		
		On Error GoTo ErrorHandler
		
		Dim idx As Integer
		Dim sqlSTR As String
		
		Dim cntKikanDay As Integer
		Dim cntWinterDay As Integer
		
		Dim i As Double
		
		
		' 冬季期間　開始終了日４
		Dim ws1(1) As String
		
		Dim tYear As String = ""
		
		With Me.ComboWinterTiku
			idx = .Items.Item(.SelectedIndex).ItemData
		End With
		' Field2 and Field3 of the matching Mdl 26 row give the season start and end, formatted as
		' MM/dd strings.
		sqlSTR = "SELECT * FROM Expenses WHERE [Big] = " & Me.Big & " And [Mdl] = 26 And [Sml] = " & idx & " ORDER BY [ID];"
		Using tdb1 As System.Data.DataTable = MdlDatabase.gclsDbExp.DataTable(sqlSTR)
			If Not tdb1 Is Nothing AndAlso tdb1.Rows.Count > 0 Then
				'開始-終了 設定された月の開始日、終了日を取得(文字列"MM/dd"型式)
				ws1(0) = mdlProc.FormatDate(mdlProc.ThatsNull(tdb1.Rows(0).Item("Field2")), "MM/dd")
				ws1(1) = mdlProc.FormatDate(mdlProc.ThatsNull(tdb1.Rows(0).Item("Field3")), "MM/dd")
			Else
				' No row is not an error, so the handler shows no message and only refreshes the
				' label with the rate already held. The Using block still disposes the table on
				' the jump.
				GoTo ErrorHandler
			End If
		End Using
		
		' Inclusive count, so A and B on the same date give 1. A count below 1 skips the
		' calculation the same way a missing row does.
		cntKikanDay = DateDiff(DateInterval.Day, Me.DataPickWinterKikanA.Value, _
			Me.DataPickWinterKikanB.Value) + 1
		If cntKikanDay < 1 Then GoTo ErrorHandler
		
		cntWinterDay = 0
		With Me
			' Steps one day at a time through OLE Automation date numbers from A to B.
			For i = .DataPickWinterKikanA.Value.ToOADate() To .DataPickWinterKikanB.Value.ToOADate()

				If mdlProc.ThatsNullNum(tYear) <> Year(Date.FromOADate(i)) Then
					tYear = Year(Date.FromOADate(i))
				End If

				' 1月～12月、開始日～終了日 を比較
				If (ws1(0) <= mdlProc.FormatDate(Date.FromOADate(i), "MM/dd")) And _
					(mdlProc.FormatDate(Date.FromOADate(i), "MM/dd") <= "12/31") Then
					' Zero-padded MM/dd strings compare in calendar order, so the test treats the
					' window as wrapping over the new year, with the start day included and the
					' end day excluded. With start 12/01 and end 03/01, 12/15 and 02/10 count,
					' while 03/01 and 06/10 do not.
					cntWinterDay = cntWinterDay + 1
					
				ElseIf ("01/01" <= mdlProc.FormatDate(Date.FromOADate(i), "MM/dd")) And _
					(mdlProc.FormatDate(Date.FromOADate(i), "MM/dd") < ws1(1)) Then
					cntWinterDay = cntWinterDay + 1
				End If
			Next i
		End With
		
		'小数点第二位迄
		mcWinterRate = mdlProc.Round(cntWinterDay / cntKikanDay, 2)
		
' On success the rate is winter days over total days rounded to two places; for example 15 of 31
' gives 0.48. A raised error shows a message and resets the rate to 0.
ErrorHandler: 
		If Err.Number Then
			Call MsgBox("冬季率の取得に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
			Err.Clear()
			
			mcWinterRate = 0
		End If
		LabelWinterRate.Text = msLabelWinterFormula & " " & mcWinterRate
	End Sub
	
	Private Sub GetSummerFactor()
		
		On Error GoTo ErrorHandler
		
		Dim sqlSTR As String
		
		' A single fixed row, Mdl 48 with Sml 1, supplies the summer factor. There is no ORDER BY,
		' so the first row returned is used.
		sqlSTR = "SELECT * FROM Expenses WHERE [Big] = " & Me.Big & " And [Mdl] = 48 And [Sml] = 1;"
		Using tdb1 As System.Data.DataTable = MdlDatabase.gclsDbExp.DataTable(sqlSTR)
			If Not tdb1 Is Nothing AndAlso tdb1.Rows.Count > 0 Then
				mcSummerFactor = mdlProc.ThatsNullNum(tdb1.Rows(0).Item("Field1"))
			Else
				mcSummerFactor = 0
			End If
		End Using
		
ErrorHandler: 
		If Err.Number Then
			mcSummerFactor = 0
			Err.Clear()
		End If
		
		Me.LabelSummerKeisu.Text = msLabelSummerKeisu & " " & mcSummerFactor
	End Sub
	
	'補正値=夏期率×補正係数
	Private Sub CalcSummerHosei()
		On Error Resume Next
		
		Dim cntDayM As Integer
		Dim cntDayK As Integer
		
		cntDayM = mdlProc.ThatsNullInt(Me.TextSummerM.Text)
		cntDayK = mdlProc.ThatsNullInt(Me.TextSummerK.Text)
		' Both counts must be positive, otherwise the value is 0. M is capped at K so the ratio
		' never exceeds 1: factor 0.5 with M 40 and K 100 gives 0.2, while M 120 and K 100 give
		' 0.5.
		If cntDayM > 0 AndAlso cntDayK > 0 Then
			If cntDayM > cntDayK Then
				cntDayM = cntDayK
			End If
			mcSummerHosei = mdlProc.Round(mcSummerFactor * cntDayM / cntDayK, 2)
		Else
			mcSummerHosei = 0
		End If
		
		Me.TextSummerHosei.Text = mcSummerHosei
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub ButtonCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButtonCancel.Click
		On Error Resume Next
		
		' Setting DialogResult on a modal form closes it.
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub ButtonOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButtonOK.Click
		On Error Resume Next
		
		' Called before DialogResult is set, and under Resume Next, so the dialog still returns OK
		' if this call fails.
		Call dlgExpCalc.Set施工時期補正(Me)
		
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		If Err.Number Then Err.Clear()
	End Sub
	
	''' <summary>
	''' Keeps B on or after A by moving the other picker's limit, then recomputes the winter rate
	''' and value.
	''' </summary>
	Private Sub DataPickWinterKikan_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataPickWinterKikanA.ValueChanged, DataPickWinterKikanB.ValueChanged
		On Error Resume Next
		
		If sender Is Me.DataPickWinterKikanA Then
			Me.DataPickWinterKikanB.MinDate = Me.DataPickWinterKikanA.Value
		Else
			Me.DataPickWinterKikanA.MaxDate = Me.DataPickWinterKikanB.Value
		End If
		Call GetWinterRate()
		Call CalcWinterHosei()
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub DialogExpCalcTouki_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		
		'************************************************************
		' ヘルプファイルの設定
		'************************************************************
		Me.HelpProv.HelpNamespace = gsAppPath & "Help\MinPrice.chm"
		Me.HelpProv.SetHelpNavigator(Me, HelpNavigator.TopicId)
		' Points F1 help at topic id 21 of the application's help file.
		Me.HelpProv.SetHelpKeyword(Me, CStr(21))
		
		Call clsObjectEnebled.Init(Me)
		
		Me.clsTextBoxNumeric(0) = New ClassHandleTextBoxNumeric
		Me.clsTextBoxNumeric(1) = New ClassHandleTextBoxNumeric
		Me.clsTextBoxNumeric(2) = New ClassHandleTextBoxNumeric
		Me.clsTextBoxNumeric(3) = New ClassHandleTextBoxNumeric
		
		Call Me.clsTextBoxNumeric(0).InitTextBox(Me.TextWinterHosei, 2)
		Call Me.clsTextBoxNumeric(1).InitTextBox(Me.TextSummerHosei, 2)
		
		Call Me.clsTextBoxNumeric(2).InitTextBox(Me.TextSummerM, 0)
		Call Me.clsTextBoxNumeric(3).InitTextBox(Me.TextSummerK, 0)
		
		' Runs before dlgExpCalc.Get_施工時期補正(Me), so the combos, labels and summer factor are
		' already in place when that call runs.
		Call DispInit()
		
		'***********************************************
		'ﾀﾞｲｱﾛｸﾞ初期値セット
		'***********************************************
		Call dlgExpCalc.Get_施工時期補正(Me)
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub DialogExpCalcTouki_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		On Error Resume Next
		
		clsObjectEnebled = Nothing
		Me.clsTextBoxNumeric(0) = Nothing
		Me.clsTextBoxNumeric(1) = Nothing
		Me.clsTextBoxNumeric(2) = Nothing
		Me.clsTextBoxNumeric(3) = Nothing
		
		If Err.Number Then Err.Clear()
	End Sub
	
	Private Sub DispInit()
		
		On Error GoTo ErrorHandler
		
		Dim sqlSTR As String
		
		
		' Must come before the combos are selected below, because the selection events run
		' GetWinterFactor and GetWinterRate, which append to these cached captions.
		msLabelWinterFormula = Me.LabelWinterRate.Text
		msLabelWinterKeisu = Me.LabelWinterKeisu.Text
		msLabelSummerFormula = Me.LabelSummerRate.Text
		msLabelSummerKeisu = Me.LabelSummerKeisu.Text
		
		Me.GroupWinter.Visible = True
		Me.GroupSummer.Visible = False
		
		Select Case Me.Big
			Case mdlMe.GEnumExpCalcMode.eTotikairyo
				Me.RadioWinter.Text = Me.RadioWinter.Text & "（国土交通省土木工事による参考値）"
		End Select
		Select Case Me.Big
			Case mdlMe.GEnumExpCalcMode.eTotikairyo, mdlMe.GEnumExpCalcMode.eSuidou
				Me.RadioEmergency.Text = Me.RadioEmergency.Text & "（国土交通省土木工事による参考値）"
		End Select
		
		Me.ComboWinterKubun.Items.Clear()
		Me.ComboWinterTiku.Items.Clear()
		
		' One query loads both lists in ID order.
		sqlSTR = "SELECT * FROM Expenses WHERE [Big] = " & Me.Big & " And ([Mdl] = 9 OR [Mdl] = 26) ORDER BY [ID], [Mdl];"
		Using tdb1 As System.Data.DataTable = MdlDatabase.gclsDbExp.DataTable(sqlSTR)
			If Not tdb1 Is Nothing AndAlso tdb1.Rows.Count > 0 Then
				With tdb1
					Dim i As Integer
					For i = 0 To .Rows.Count - 1
						Select Case .Rows(i).Item("Sml")
							' Only rows with Sml from 0 to 99 are listed. Mdl 9 rows fill
							' ComboWinterKubun with 経費Name as text, Mdl 26 rows fill
							' ComboWinterTiku with Field1, and Sml becomes each item's ItemData.
							Case 0 To 99
								Select Case .Rows(i).Item("Mdl")
									Case 9
										Me.ComboWinterKubun.Items.Add( _
												New ClassComboBoxItem(mdlProc.ThatsNull(.Rows(i).Item("経費Name")), _
												CInt(mdlProc.ThatsNullNum(.Rows(i).Item("Sml"))) _
												))
									Case Else
										Me.ComboWinterTiku.Items.Add( _
												New ClassComboBoxItem(mdlProc.ThatsNull(.Rows(i).Item("Field1")), _
												CInt(mdlProc.ThatsNullNum(.Rows(i).Item("Sml"))) _
												))
								End Select
							Case Else
						End Select
					Next 
				End With
			End If
		End Using
		' Selecting index 0 fires SelectedIndexChanged, which computes the factor and rate for the
		' first entries.
		If Me.ComboWinterKubun.Items.Count > 0 Then
			Me.ComboWinterKubun.SelectedIndex = 0
		End If
		If Me.ComboWinterTiku.Items.Count > 0 Then
			Me.ComboWinterTiku.SelectedIndex = 0
		End If
		' Starts with a one-day period of today. A changed value fires the picker handler and
		' recomputes the rate.
		Me.DataPickWinterKikanA.Value = Today
		Me.DataPickWinterKikanB.Value = Today
		
		' Right-aligns each caption label against the control it describes.
		Me.LabelWinterTiku.Left = Me.ComboWinterTiku.Left - Me.LabelWinterTiku.Width
		Me.LabelWinterKikan.Left = Me.DataPickWinterKikanA.Left - Me.LabelWinterKikan.Width
		Me.LabelWinterKubun.Left = Me.ComboWinterKubun.Left - Me.LabelWinterKubun.Width
		
		Call GetSummerFactor()
		
		' The summer option is offered only when a nonzero summer factor was found.
		RadioSummer.Enabled = mcSummerFactor <> 0
		
ErrorHandler: 
		If Err.Number Then
			Call MsgBox("冬季補正の画面の作成に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "エラーメッセージ")
			Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Unchecking also raises CheckedChanged, so only the newly checked button acts. None and
	''' Emergency disable both groups and leave visibility as it was, while Winter or Summer shows
	''' and enables only its own group.
	''' </summary>
	Private Sub RadioMethod_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioNone.CheckedChanged, RadioWinter.CheckedChanged, RadioEmergency.CheckedChanged, RadioSummer.CheckedChanged
		On Error Resume Next
		
		'UPgrade_WARNING: オブジェクト sender.Checked の既定のプロパティ に対する要求によってルーチンが実行されました。詳細については、「ヘルプ」をクリックしてください。
		If sender.Checked Then
			On Error Resume Next
			
			Dim objWinter As Boolean
			Dim objSummer As Boolean
			If sender Is Me.RadioNone Then
				objWinter = False
				objSummer = False
			ElseIf sender Is Me.RadioWinter Then 
				objWinter = True
				objSummer = False
			ElseIf sender Is Me.RadioEmergency Then 
				objWinter = False
				objSummer = False
			Else
				objWinter = False
				objSummer = True
			End If
			If objWinter Then
				Me.GroupWinter.Visible = True
				Me.GroupSummer.Visible = False
			End If
			If objSummer Then
				Me.GroupWinter.Visible = False
				Me.GroupSummer.Visible = True
			End If
			
			Call Me.clsObjectEnebled.SetEnabledChild(Me, Me.GroupWinter, objWinter)
			Call Me.clsObjectEnebled.SetEnabledChild(Me, Me.GroupSummer, objSummer)
			
			If Err.Number Then Err.Clear()
		End If
	End Sub
	
	''' <summary>
	''' Either day-count box changing recomputes the summer value.
	''' </summary>
	Private Sub TextSummer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextSummerM.TextChanged, TextSummerK.TextChanged
		On Error Resume Next
		
		Call CalcSummerHosei()
		
		If Err.Number Then Err.Clear()
	End Sub
End Class
