' Greys out WinForms controls and C1FlexGrid grids when their Enabled state is switched off, and
' restores their normal colors when it is switched back on. Init walks a container's control tree
' once and records colors in two parallel arrays, keyed by a dotted name string. SetEnabledChild
' then scans the form for the direct children of a given parent. Each child goes, by the kind
' GetObjectType gives it, to SetEnabledControl, to SetEnabledGrid or to a recursive search. Init
' should run while controls still show their normal colors, because SaveColorProperty stores
' whatever colors are current. Option Strict Off lets the Object-typed variables use late-bound
' members such as Enabled, Parent and Controls.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid

'
'作成日付：　1999/7/30
'内容　　：　オブジェクトの Enabled プロパティの変更、色を変える

Friend Class classHandleObjectEnabledColor
	
	'色プロパティ
	Private Enum menumObjectColorProperty
		''' <summary>
		''' Row index into the first dimension of mcolorObjectColorProperty. eEnd is only a count:
		''' with thirteen members before it, the rows run from 0 to eEnd - 1 = 12. Ordinary controls
		''' use only the eBackColor and eForeColor rows.
		''' </summary>
		eBackColor
		eBackColorBkg
		eBackColorFixed
		eBackColorSel
		eBackColorAlternate
		eBackColorFrozen
		eForeColor
		eForeColorFixed
		eForeColorSel
		eGridColor
		eGridColorFixed
		eTextStyle
		eTextStyleFixed
		eEnd
	End Enum
	
	'オブジェクトの種類
	Private Enum menumObjectType
		''' <summary>
		''' Kinds returned by GetObjectType. eDoNothing controls are never recolored or switched
		''' here, but SetEnabledChild still searches their children.
		''' </summary>
		eCheckBox
		eCombo
		eFrame
		eLabel
		eText
		eGrid
		eImageList
		eCommandButton
		eOption
		eDTPicker
		eUpDown
		eTreeView
		eLabelA
		eListBox
		eNumericUpDown
		eDoNothing
	End Enum
	
	''' <summary>
	''' Lookup keys, one per saved control. Ordinary controls use the parent name and control name;
	''' grids use the form name and grid name. Slot i here matches column i of
	''' mcolorObjectColorProperty.
	''' </summary>
	Private msObjectName() As String
	''' <summary>
	''' Saved values, indexed as (property row, control slot). The slot is the last dimension
	''' because ReDim Preserve can grow only the last dimension. Elements are Object so that both
	''' Color values and TextEffect enum values fit.
	''' </summary>
	Private mcolorObjectColorProperty(,) As Object 'System.Drawing.Color オブジェクトの色
	
	'オブジェクトの enabled プロパティを変更する
	'引数：   frmTarget... フォーム
	'         ctrParent... 変更をしたいオブジェクトの親
	'         bEnabled ... オブジェクトの Enabled プロパティ
	Friend Sub SetEnabledChild(ByVal frmTarget As Form, ByVal ctrParent As Object, ByVal bEnabled As Boolean)
		'UPGRADE_NOTE: オブジェクト c に対するオブジェクト変数 Set を解決できませんでした。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
		Dim c As Object 'ControlCollection.Item
	    Dim bFind As Boolean
		
		' A late-bound member missing on some control raises an error. Resume Next skips that
		' statement instead of aborting the whole scan.
		On Error Resume Next
		
		'UPGRADE_WARNING: オブジェクト frmTarget のコントロールを列挙する際にガベージ コレクションをブロックできるようにする Dispose () を実行してください。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
		For	Each c In frmTarget.Controls
               ' Reset for each control; bFind decides whether this control's own children must
               ' still be searched.
               bFind = False
			'オブジェクト型がなしならば無視
               If GetObjectType(c) <> menumObjectType.eDoNothing Then
                   ' The parent itself is skipped here. Because bFind stays False, its Controls
                   ' are searched below, which is how children of a top-level parent are reached.
                   If c Is ctrParent = False Then
                       '親ならば無視
                       '対象オブジェクトの親オブジェクトを取得
                       If c.Parent Is ctrParent Then
                           '親と子を見つけた
                           Select Case GetObjectType(c)
                               ' A group box is a parent itself. The recursive call rescans the
                               ' form, reaches the box's children through the search below, and
                               ' then the box itself is switched.
                               Case menumObjectType.eFrame
                                   SetEnabledChild(frmTarget, c, bEnabled)
                                   c.Enabled = bEnabled
                                   bFind = True
                               ' These kinds get their colors swapped by SetEnabledControl as well
                               ' as their Enabled state.
                               Case menumObjectType.eCombo, menumObjectType.eText, menumObjectType.eOption, menumObjectType.eListBox, menumObjectType.eNumericUpDown
                                   SetEnabledControl(c, bEnabled)
                                   c.Enabled = bEnabled
                                   bFind = True
                               ' These keep their own look; only Enabled changes.
                               Case menumObjectType.eCheckBox, menumObjectType.eCommandButton, menumObjectType.eDTPicker, menumObjectType.eUpDown, menumObjectType.eTreeView
                                   c.Enabled = bEnabled
                                   bFind = True
                               Case menumObjectType.eLabel
                                   ' Only Flat or Standard labels are recolored, and
                                   ' SetEnabledControl sets their Enabled too. Popup or System
                                   ' labels are left as they are, with bFind still False.
                                   If CType(c, Label).FlatStyle = FlatStyle.Flat Or _
                                       CType(c, Label).FlatStyle = FlatStyle.Standard Then
                                       SetEnabledControl(c, bEnabled)
                                       bFind = True
                                   End If
                               ' A grid's look lives in its Styles, so SetEnabledGrid repaints
                               ' those as well as switching Enabled.
                               Case menumObjectType.eGrid
                                   SetEnabledGrid(c, bEnabled)
                                   c.Enabled = bEnabled
                                   bFind = True
                           End Select
                       End If
                   End If
               End If
               '親または子が見つからなかった時
               '再帰処理

               '------------------------------------
               'こんなの動けばいい
               '柔軟さえあれば
               'でも読みづらくなっている
               '計算速度がほしい
               '抽象化する。展開形がある
               '------------------------------------

               If Not bFind And c.Controls.Count > 0 Then
                   ' A control that was not handled gets searched for children of ctrParent: an
                   ' eDoNothing container, a non-child, or the parent itself. Example: ctrParent
                   ' is a GroupBox inside a Panel. The Panel is eDoNothing, so its Controls are
                   ' searched. There the GroupBox is skipped as the parent, and its own Controls
                   ' are then searched, where the children are found.
                   SetEnabledChildFindControls(c, ctrParent, bEnabled)
               End If
		Next c
		
		' Clears any error left behind by Resume Next before returning.
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	
	'親が見つからない場合
	'オブジェクトの親をもつコントロールの enabled プロパティを変更する
	'引数：   objTarget... 検索するオブジェクト
	'         ctrParent... 変更をしたいオブジェクトの親
	'         bEnabled ... オブジェクトの Enabled プロパティ
	Private Sub SetEnabledChildFindControls(ByRef objTarget As Object, ByRef ctrParent As Object, ByVal bEnabled As Boolean)
		' Uses the same dispatch as SetEnabledChild, but over objTarget.Controls instead of the
		' form's. It has no handler of its own, so an error raised here or deeper returns to
		' SetEnabledChild's Resume Next, which carries on after the call.
		Dim c As Object 'ControlCollection.Item
	    Dim bFind As Boolean
		
		'オブジェクト型がなしならば無視
           'UPGRADE_WARNING: オブジェクト objTarget のコントロールを列挙する際にガベージ コレクションをブロックできるようにする Dispose () を実行してください。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
           For Each c In objTarget.Controls
               bFind = False
               '対象オブジェクトの親オブジェクトを取得
               If GetObjectType(c) <> menumObjectType.eDoNothing Then
                   If c Is ctrParent = False Then
                       '親ならば無視
                       If c.Parent Is ctrParent Then
                           '親と子を見つけた
                           Select Case GetObjectType(c)
                               Case menumObjectType.eFrame
                                   ' Unlike SetEnabledChild, this searches the group box's own
                                   ' Controls directly, with the box as both container and parent.
                                   SetEnabledChildFindControls(c, c, bEnabled)
                                   c.Enabled = bEnabled
                                   bFind = True
                               Case menumObjectType.eCombo, menumObjectType.eText, menumObjectType.eOption, menumObjectType.eListBox, menumObjectType.eNumericUpDown
                                   SetEnabledControl(c, bEnabled)
                                   c.Enabled = bEnabled
                                   bFind = True
                               Case menumObjectType.eCheckBox, menumObjectType.eCommandButton, menumObjectType.eDTPicker, menumObjectType.eUpDown, menumObjectType.eTreeView
                                   c.Enabled = bEnabled
                                   bFind = True
                               Case menumObjectType.eLabel
                                   If CType(c, Label).FlatStyle = FlatStyle.Flat Or _
                                       CType(c, Label).FlatStyle = FlatStyle.Standard Then
                                       SetEnabledControl(c, bEnabled)
                                       bFind = True
                                   End If
                               Case menumObjectType.eGrid
                                   SetEnabledGrid(c, bEnabled)
                                   c.Enabled = bEnabled
                                   bFind = True
                           End Select
                       End If
                   End If
               End If
               '再帰
               If Not bFind And c.Controls.Count > 0 Then
                   ' Descends looking for children of ctrParent deeper in the tree. Controls
                   ' already handled are not descended into.
                   SetEnabledChildFindControls(c, ctrParent, bEnabled)
               End If
           Next c
	End Sub
	
	
	'オブジェクト　コントロールの enabled と color プロパティを変更する
	'引数：   objTarget... 変更をしたいオブジェクト
	'         bEnabled ... オブジェクトの enabled プロパティ
	Friend Sub SetEnabledControl(ByVal objTarget As Object, ByVal bEnabled As Boolean)
		' With Resume Next, a control lacking BackColor or ForeColor still gets its Enabled set.
		On Error Resume Next
		
		Dim bLoad As Boolean
		Dim objTmp As Object
		objTmp = objTarget
		If bEnabled Then
			' Only kinds that Init2 saves try a restore. LoadColorProperty returns True when it
			' wrote saved colors, so bLoad True means use defaults. Example: an eText control
			' saved by Init gets its own colors back; an eCheckBox, or a text box Init never saw,
			' gets Control/ControlText.
			Select Case GetObjectType(objTarget)
				Case menumObjectType.eLabel
					bLoad = Not LoadColorProperty(objTarget)
				Case menumObjectType.eText
					bLoad = Not LoadColorProperty(objTarget)
				Case menumObjectType.eCombo
					bLoad = Not LoadColorProperty(objTarget)
				Case menumObjectType.eOption
					bLoad = Not LoadColorProperty(objTarget)
				Case menumObjectType.eLabelA
					bLoad = Not LoadColorProperty(objTarget)
				Case menumObjectType.eListBox
					bLoad = Not LoadColorProperty(objTarget)
				Case menumObjectType.eNumericUpDown
					bLoad = Not LoadColorProperty(objTarget)
				Case Else
					bLoad = True
			End Select
			If bLoad Then
				' Fallback when no colors were saved for this control.
				objTmp.BackColor = System.Drawing.SystemColors.Control
				objTmp.ForeColor = System.Drawing.SystemColors.ControlText
			End If
			objTmp.Enabled = True
		Else
			' Disabled look: gray text on the Control background. The saved colors are left
			' untouched for the next enable.
			objTmp.BackColor = System.Drawing.SystemColors.Control
			objTmp.ForeColor = System.Drawing.SystemColors.GrayText
			objTmp.Enabled = False
		End If
		objTmp = Nothing
           If Err.Number <> 0 Then
               Err.Clear()
           End If
	End Sub
	
	'C1FlexGrid の enabled と color を変更する
	'引数：   gridTarget... 変更したい C1FlexGrid
	'         bEnabled ... オブジェクトの enabled プロパティ
	Friend Sub SetEnabledGrid(ByRef gridTarget As C1FlexGrid, ByVal bEnabled As Boolean)
		' Errors are swallowed, so a partly failed style update still reaches EndUpdate.
		On Error Resume Next
		
		'アップデート汚染
		Dim objTmp As C1FlexGrid
		objTmp = gridTarget
		
		' Suspends redrawing while many style properties change; EndUpdate below ends it, so the
		' grid repaints once.
		objTmp.BeginUpdate()
		
		If bEnabled Then
			' Restores the snapshot from Init when one exists for this grid's key. Otherwise it
			' applies defaults: Window backgrounds, Control fixed cells, Highlight selection and
			' flat text.
			If Not LoadGridColorProperty(gridTarget) Then
				objTmp.Styles.Normal.BackColor = System.Drawing.SystemColors.Window
				objTmp.Styles.EmptyArea.BackColor = System.Drawing.SystemColors.Window
				
				objTmp.Styles.Fixed.BackColor = System.Drawing.SystemColors.Control
				
				objTmp.Styles.Highlight.BackColor = System.Drawing.SystemColors.Highlight
				
				objTmp.Styles.Alternate.BackColor = System.Drawing.SystemColors.Window
				objTmp.Styles.Frozen.BackColor = System.Drawing.SystemColors.Window
				
				objTmp.Styles.Normal.ForeColor = System.Drawing.SystemColors.WindowText
				objTmp.Styles.Fixed.ForeColor = System.Drawing.SystemColors.WindowText
				objTmp.Styles.Highlight.ForeColor = System.Drawing.SystemColors.HighlightText
				
				objTmp.Styles.Normal.Border.Color = System.Drawing.SystemColors.Control
				objTmp.Styles.Fixed.Border.Color = System.Drawing.SystemColors.Window
				
				objTmp.Styles.Normal.TextEffect = TextEffectEnum.Flat
				objTmp.Styles.Fixed.TextEffect = TextEffectEnum.Flat
			End If
			objTmp.Enabled = True
		Else
			' Disabled look: every background becomes Control, every foreground GrayText, and text
			' is drawn inset. The saved snapshot is not changed.
			objTmp.Styles.Normal.BackColor = System.Drawing.SystemColors.Control
			objTmp.Styles.EmptyArea.BackColor = System.Drawing.SystemColors.Control
			
			objTmp.Styles.Fixed.BackColor = System.Drawing.SystemColors.Control
			
			objTmp.Styles.Highlight.BackColor = System.Drawing.SystemColors.Control
			
			objTmp.Styles.Alternate.BackColor = System.Drawing.SystemColors.Control
			objTmp.Styles.Frozen.BackColor = System.Drawing.SystemColors.Control
			
			objTmp.Styles.Normal.ForeColor = System.Drawing.SystemColors.GrayText
			objTmp.Styles.Fixed.ForeColor = System.Drawing.SystemColors.GrayText
			objTmp.Styles.Highlight.ForeColor = System.Drawing.SystemColors.GrayText
			
			objTmp.Styles.Normal.Border.Color = System.Drawing.SystemColors.Control
			objTmp.Styles.Fixed.Border.Color = System.Drawing.SystemColors.Control
			
			objTmp.Styles.Normal.TextEffect = TextEffectEnum.Inset
			objTmp.Styles.Fixed.TextEffect = TextEffectEnum.Inset
			
			objTmp.Enabled = False
		End If
		
		' Pairs with BeginUpdate above, so all the new styles appear in one redraw.
		objTmp.EndUpdate()
		
		objTmp = Nothing
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	
	'C1FlexGrid　の色プロパティを保存する
	'引数：   gridTarget... C1FlexGrid オブジェクト
	'変更点)
	'1999.9.24)C1GridはC1FlexGrid、おもいっきりC1FlexGrid汚染
	Private Sub SaveGridColorProperty(ByRef gridTarget As C1FlexGrid)
		On Error Resume Next
		
		' Called from Init2 for each C1FlexGrid found. A grid that is already disabled is skipped,
		' so its gray look is never stored as its normal colors.
		If Not gridTarget.Enabled Then
			Exit Sub
		End If
		
		'オブジェクトから文字列を作成
		Dim strObjectName As String
		' The key is the form name plus the grid name, found through FindForm, so a grid inside a
		' group box is still keyed by its form. Example: grid Grid1 on Form1 gives "Form1.Grid1".
		' LoadGridColorProperty builds the same key.
		strObjectName = gridTarget.FindForm.Name & "." & gridTarget.Name
		
		'オブジェクト情報を検索
		Dim i As Integer
		' Linear search. Exit For leaves i at the matching slot; with no match, the loop ends with
		' i at UBound + 1.
		For i = 0 To UBound(msObjectName)
			If msObjectName(i) = strObjectName Then
				Exit For
			End If
		Next 
		
		'オブジェクト情報がない？
		If i > UBound(msObjectName) Then
			' New key: both arrays grow by one slot at index i and keep earlier entries. The rows
			' stay 0 to eEnd - 1.
			ReDim Preserve msObjectName(i)
			ReDim Preserve mcolorObjectColorProperty(menumObjectColorProperty.eEnd - 1, i)
			msObjectName(i) = strObjectName
		End If

           ' A repeated key reuses its slot, so later values replace earlier ones. All thirteen
           ' rows are filled for a grid, the TextEffect values included.
           With gridTarget
               mcolorObjectColorProperty(menumObjectColorProperty.eBackColor, i) = .Styles.Normal.BackColor
               mcolorObjectColorProperty(menumObjectColorProperty.eBackColorBkg, i) = .Styles.EmptyArea.BackColor
               mcolorObjectColorProperty(menumObjectColorProperty.eBackColorFixed, i) = .Styles.Fixed.BackColor
               mcolorObjectColorProperty(menumObjectColorProperty.eBackColorSel, i) = .Styles.Highlight.BackColor
               mcolorObjectColorProperty(menumObjectColorProperty.eBackColorAlternate, i) = .Styles.Alternate.BackColor
               mcolorObjectColorProperty(menumObjectColorProperty.eBackColorFrozen, i) = .Styles.Frozen.BackColor

               mcolorObjectColorProperty(menumObjectColorProperty.eForeColor, i) = .Styles.Normal.ForeColor
               mcolorObjectColorProperty(menumObjectColorProperty.eForeColorFixed, i) = .Styles.Fixed.ForeColor
               mcolorObjectColorProperty(menumObjectColorProperty.eForeColorSel, i) = .Styles.Highlight.ForeColor

               mcolorObjectColorProperty(menumObjectColorProperty.eGridColor, i) = .Styles.Normal.Border.Color
               mcolorObjectColorProperty(menumObjectColorProperty.eGridColorFixed, i) = .Styles.Fixed.Border.Color
               mcolorObjectColorProperty(menumObjectColorProperty.eTextStyle, i) = .Styles.Normal.TextEffect
               mcolorObjectColorProperty(menumObjectColorProperty.eTextStyleFixed, i) = .Styles.Fixed.TextEffect
           End With

           If Err.Number <> 0 Then
               Err.Clear()
           End If
	End Sub
	
	'C1FlexGrid の色プロパティを読み込む
	'引数：   gridTarget... C1FlexGrid オブジェクト
	Private Function LoadGridColorProperty(ByRef gridTarget As C1FlexGrid) As Boolean
		' Returns False when no slot matches the grid's key, which tells SetEnabledGrid to use its
		' default colors.
		On Error Resume Next
		
		'オブジェクトから文字列を作成
		Dim strObjectName As String
		Dim i As Integer
		strObjectName = gridTarget.FindForm.Name & "." & gridTarget.Name
		
		'オブジェクト情報を検索
		For i = 0 To UBound(msObjectName)
			If msObjectName(i) = strObjectName Then
				Exit For
			End If
		Next 
		
		'オブジェクト情報があった場合
		'UPGRADE_NOTE: if 式 に対する Else 節 が上に移動しました。詳細については、ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm をクリックしてください。
		If i <= UBound(msObjectName) Then
			With gridTarget
				.Styles.Normal.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColor, i)
				.Styles.EmptyArea.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColorBkg, i)
				.Styles.Fixed.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColorFixed, i)
				.Styles.Highlight.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColorSel, i)
				.Styles.Alternate.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColorAlternate, i)
				.Styles.Frozen.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColorFrozen, i)
				
				.Styles.Normal.ForeColor = mcolorObjectColorProperty(menumObjectColorProperty.eForeColor, i)
				.Styles.Fixed.ForeColor = mcolorObjectColorProperty(menumObjectColorProperty.eForeColorFixed, i)
				.Styles.Highlight.ForeColor = mcolorObjectColorProperty(menumObjectColorProperty.eForeColorSel, i)
				
				.Styles.Normal.Border.Color = mcolorObjectColorProperty(menumObjectColorProperty.eGridColor, i)
				.Styles.Fixed.Border.Color = mcolorObjectColorProperty(menumObjectColorProperty.eGridColorFixed, i)
				' TextEffect was stored as Object. CInt turns it back into a number, which Option
				' Strict Off lets convert implicitly to TextEffectEnum.
				.Styles.Normal.TextEffect = CInt(mcolorObjectColorProperty(menumObjectColorProperty.eTextStyle, i))
				.Styles.Fixed.TextEffect = CInt(mcolorObjectColorProperty(menumObjectColorProperty.eTextStyleFixed, i))
			End With
			LoadGridColorProperty = True
		Else
			LoadGridColorProperty = False
		End If

           If Err.Number <> 0 Then
               Err.Clear()
           End If
	End Function
	
	'オブジェクトコントロールの color の状態を保存する
	'引数：   objTarget... 操作をしたいオブジェクト
	Private Sub SaveColorProperty(ByRef objTarget As Object)
		
		'サクラのJ(>_<)L
		'UPGRADE_WARNING: オブジェクト objTarget の既定のプロパティを解決できませんでした。ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm をクリックしてください。
		On Error Resume Next
		
		'オブジェクトから文字列を作成
		Dim strObjectName As String
		Dim i As Integer
		' The key is the immediate parent's name plus the control's name. Example: TextBox Text1
		' inside GroupBox Frame1 gives "Frame1.Text1". Unlike the grid save, there is no Enabled
		' check, so whatever colors are current get stored.
		strObjectName = objTarget.Parent.Name & "." & objTarget.Name
		If IsArray(objTarget) Then
			strObjectName = strObjectName & "." & objTarget.Index
		End If
		
		'オブジェクト情報を検索
		For i = 0 To UBound(msObjectName)
			If msObjectName(i) = strObjectName Then
				Exit For
			End If
		Next 
		
		'オブジェクト情報がない？
		If i > UBound(msObjectName) Then
			ReDim Preserve msObjectName(i)
			ReDim Preserve mcolorObjectColorProperty(menumObjectColorProperty.eEnd - 1, i)
			msObjectName(i) = strObjectName
		End If
		
		'色の保存
		mcolorObjectColorProperty(menumObjectColorProperty.eBackColor, i) = objTarget.BackColor
		mcolorObjectColorProperty(menumObjectColorProperty.eForeColor, i) = objTarget.ForeColor
		
           If Err.Number <> 0 Then
               Err.Clear()
           End If
	End Sub
	
	'オブジェクトの色を読み込む
	'引数：   objTarget... color オブジェクト
	'
	'戻り値：  True... 色が読み込まれた
	'          False... 色が読み込まれなかった
	Private Function LoadColorProperty(ByRef objTarget As Object) As Boolean
		On Error Resume Next
		
		' A control whose name has zero length after ThatsNull cannot be keyed. The function
		' leaves with its default False, so the caller applies default colors.
		If ThatsNull(objTarget.Name).Length = 0 Then Exit Function
		
		'オブジェクトから文字列を作成
		Dim strObjectName As String
		Dim i As Integer
		' Must build the key exactly as SaveColorProperty does, or saved colors are never found.
		strObjectName = objTarget.Parent.Name & "." & objTarget.Name
		If IsArray(objTarget) Then
			strObjectName = strObjectName & "." & objTarget.Index
		End If
		
		'オブジェクト情報を検索
		For i = 0 To UBound(msObjectName)
			If msObjectName(i) = strObjectName Then
				Exit For
			End If
		Next 
		
		'オブジェクト情報があった場合
		'UPGRADE_NOTE: if 式 に対する Else 節 が上に移動しました。詳細については、ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm をクリックしてください。
		If i <= UBound(msObjectName) Then

               With objTarget
                   ' Restores only the two saved colors; returning True makes SetEnabledControl
                   ' skip its defaults.
                   .BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColor, i)
                   .ForeColor = mcolorObjectColorProperty(menumObjectColorProperty.eForeColor, i)
               End With
               LoadColorProperty = True
           Else
               LoadColorProperty = False
		End If

           If Err.Number <> 0 Then
               Err.Clear()
           End If
	End Function
	
	'オブジェクトを検索し、それに繋がるオブジェクトを作成する
	'関数：非常に退屈なコード (>_<)L
	'引数：   objParent... 親オブジェクト
	Friend Sub Init(ByRef objParent As Object)
		' Takes a fresh snapshot: earlier keys and colors are discarded, then every control under
		' objParent is visited through Init2.
		Dim objTarget As Object
		
		On Error Resume Next
		
		'繋がれたオブジェクトの作成
		ReDim msObjectName(0)
		' Resets both arrays to a single slot before the walk, so new keys are appended after it.
		ReDim mcolorObjectColorProperty(menumObjectColorProperty.eEnd - 1, 0)
		
	'UPGRADE_WARNING: オブジェクト objParent のコントロールを列挙する際にガベージ コレクションをブロックできるようにする Dispose () を実行してください。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
		For	Each objTarget In objParent.Controls
		    ' Init2 has no handler of its own. An error while saving one subtree returns here, and
		    ' Resume Next continues with the next top-level control.
		    Init2(objTarget)
		Next objTarget
		
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	
	'オブジェクトを検索し、それに繋がるオブジェクトを作成する
	'関数：非常に退屈なコード (>_<)L
	'引数：   objTarget... 対象オブジェクト
	Private Sub Init2(ByRef objTarget As System.Object)
		'対象オブジェクトの親オブジェクトを取得
		
		Select Case GetObjectType(objTarget)
			' Only kinds that SetEnabledControl or SetEnabledGrid later restore are saved. Frames
			' and image lists record nothing, and labels are saved whatever their FlatStyle.
			Case menumObjectType.eLabel
				SaveColorProperty(objTarget)
			Case menumObjectType.eText
				SaveColorProperty(objTarget)
			Case menumObjectType.eCombo
				SaveColorProperty(objTarget)
			Case menumObjectType.eOption
				SaveColorProperty(objTarget)
			Case menumObjectType.eFrame
			Case menumObjectType.eGrid
				SaveGridColorProperty(objTarget)
			Case menumObjectType.eImageList
			Case menumObjectType.eLabelA
				SaveColorProperty(objTarget)
			Case menumObjectType.eListBox
				SaveColorProperty(objTarget)
			Case menumObjectType.eNumericUpDown
				SaveColorProperty(objTarget)
		End Select
		
		' Children are walked whatever the parent's kind, so controls inside panels and group
		' boxes are saved too.
		If objTarget.Controls.Count > 0 Then
		    Dim cCtrl As System.Object
			For Each cCtrl In objTarget.Controls
				Init2(cCtrl)
			Next cCtrl
		End If
	End Sub
	
	'コンストラクタ
	Friend Sub New()
		' Gives both arrays one slot, so the UBound calls in the save and load routines have an
		' array to measure even before Init runs.
		ReDim msObjectName(0)
		ReDim mcolorObjectColorProperty(menumObjectColorProperty.eEnd - 1, 0)
	End Sub
	
	'対象オブジェクトの型と名前をみて
	'オブジェクトタイプを決める
	'引数：   objTarget... 対象オブジェクト
	'戻り値：オブジェクト型
	'
	'変更点)
	'1999.9.24)TypeOf で Label の上位互換（そんな言葉あったかしらん？）LabelA に変更
	'1999.9.24)C1GridはC1FlexGrid、おもいっきりC1FlexGrid汚染
	Private Function GetObjectType(ByRef objTarget As Object) As menumObjectType
		'UPGRADE_NOTE: strTmp は、アップグレード時にシャドウクローンを付加してアップグレードされました。"具体的なシナリオに関連するシャドウクローンの詳細を確認できます"をクリックしてください。'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
		Dim strTmp As String
		
		' Errors, such as a target without a Name, are skipped rather than raised to the caller.
		On Error Resume Next
		
		' Lower-casing makes the prefix tests below match regardless of case. Example: "LblTotal"
		' becomes "lbltotal", whose prefix "lbl" gives eLabelA.
		strTmp = LCase(objTarget.Name)
		' TypeOf tests come first and are checked in order, and subclasses match their base type.
		' So a LinkLabel is eLabel, a CheckedListBox is eListBox, and a TabPage or
		' FlowLayoutPanel, both derived from Panel, is eDoNothing.
		If TypeOf objTarget Is System.Windows.Forms.GroupBox Then
			GetObjectType = menumObjectType.eFrame
		ElseIf TypeOf objTarget Is System.Windows.Forms.Label Then
			GetObjectType = menumObjectType.eLabel
		ElseIf TypeOf objTarget Is System.Windows.Forms.TextBox Then 
			GetObjectType = menumObjectType.eText
		ElseIf TypeOf objTarget Is System.Windows.Forms.ComboBox Then 
			GetObjectType = menumObjectType.eCombo
		ElseIf TypeOf objTarget Is System.Windows.Forms.CheckBox Then 
			GetObjectType = menumObjectType.eCheckBox
		ElseIf TypeOf objTarget Is System.Windows.Forms.Button Then 
			GetObjectType = menumObjectType.eCommandButton
		ElseIf TypeOf objTarget Is System.Windows.Forms.RadioButton Then 
			GetObjectType = menumObjectType.eOption
		ElseIf TypeOf objTarget Is System.Windows.Forms.Panel Then 
			GetObjectType = menumObjectType.eDoNothing
		ElseIf TypeOf objTarget Is System.Windows.Forms.PictureBox Then 
			GetObjectType = menumObjectType.eDoNothing
		ElseIf TypeOf objTarget Is System.Windows.Forms.TreeView Then 
			GetObjectType = menumObjectType.eTreeView
		ElseIf TypeOf objTarget Is System.Windows.Forms.ListBox Then 
			GetObjectType = menumObjectType.eListBox
		ElseIf TypeOf objTarget Is System.Windows.Forms.NumericUpDown Then 
			GetObjectType = menumObjectType.eNumericUpDown
		ElseIf TypeOf objTarget Is System.Windows.Forms.ImageList Then 
			GetObjectType = menumObjectType.eDoNothing
		ElseIf TypeOf objTarget Is System.Windows.Forms.DateTimePicker Then 
			GetObjectType = menumObjectType.eDTPicker
		ElseIf TypeOf objTarget Is C1FlexGrid Then 
			GetObjectType = menumObjectType.eGrid
		ElseIf Left(strTmp, 3) = "dlg" Then 
			GetObjectType = menumObjectType.eDoNothing
		ElseIf Left(strTmp, 3) = "vst" Then 
			GetObjectType = menumObjectType.eDoNothing
		ElseIf Left(strTmp, 3) = "vsi" Then 
			GetObjectType = menumObjectType.eDoNothing
		ElseIf Left(strTmp, 3) = "web" Then 
			GetObjectType = menumObjectType.eDoNothing
		ElseIf Left(strTmp, 3) = "lin" Then 
			GetObjectType = menumObjectType.eDoNothing
		ElseIf Left(strTmp, 3) = "tre" Then 
			GetObjectType = menumObjectType.eDoNothing
		ElseIf Left(strTmp, 3) = "lbl" Then 
			GetObjectType = menumObjectType.eLabelA
		ElseIf Left(strTmp, 3) = "mnu" Then 
			GetObjectType = menumObjectType.eDoNothing
		ElseIf Left(strTmp, 3) = "opt" Then 
			GetObjectType = menumObjectType.eOption
		Else
			GetObjectType = menumObjectType.eDoNothing
		End If

           ' Clears the swallowed error before returning.
           If Err.Number <> 0 Then
               Err.Clear()
           End If
	End Function
End Class
