' Builds and shows a modal dialog of calculation conditions for one planting item from PlantTable
' rows, then turns the user's choices into one condition string. The caller sets ValCode and
' SpeCode and then calls ShowForm. ShowForm derives a size from ValCode, titles the form, snaps
' the size down to a size listed in the table, and walks the condition rows to fill up to nine
' check boxes and five label/combo rows. It then sizes the form and shows it. ButtonOK_Click reads
' the same control lists that ShowForm filled, joins the chosen values into msAutoCalcCondition,
' and the caller reads it through AutoCalcCondition after OK.
Imports VB = Microsoft.VisualBasic
Friend Class FormPlantCalc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read by ShowForm in two ways: six characters from position 7 scaled by 0.01 give the size,
    ''' and five characters from position 8, unscaled, choose a tooltip.
    ''' </summary>
    Private msValCode As String
    ''' <summary>
    ''' Only the last four characters serve as the PlantTable Kind key; the whole value is compared
    ''' when choosing tooltips for the extra quantity row.
    ''' </summary>
    Private msSpeCode As String
    ''' <summary>
    ''' Written only by ButtonOK_Click, so after Cancel it keeps whatever it held before ShowDialog.
    ''' </summary>
    Private msAutoCalcCondition As String

    ''' <summary>
    ''' Index i of ComboConditionA, ComboConditionB, LabelConditionA and LabelConditionB together
    ''' form one condition row, so these four lists must stay the same length and in the same order.
    ''' </summary>
    Private ComboConditionA As New List(Of ComboBox)
    Private ComboConditionB As New List(Of ComboBox)
    ''' <summary>
    ''' Filled from index 0 upward, one box per check-box condition; lChk counts how many are used.
    ''' </summary>
    Private CheckCondition As New List(Of CheckBox)
    Private LabelConditionA As New List(Of Label)
    Private LabelConditionB As New List(Of Label)

    ''' <summary>
    ''' 検索対象データの設定
    ''' </summary>
    Public Property ValCode() As String
        Get
            Return msValCode
        End Get
        Set(ByVal Value As String)
            msValCode = Value
        End Set
    End Property

    ''' <summary>
    ''' 検索対象コードの設定
    ''' </summary>
    Public Property SpeCode() As String
        Get
            Return msSpeCode
        End Get
        Set(ByVal Value As String)
            msSpeCode = Value
        End Set
    End Property

    ''' <summary>
    ''' 検索結果の取得
    ''' </summary>
    Public Property AutoCalcCondition() As String
        Get
            Return msAutoCalcCondition
        End Get
        Set(ByVal Value As String)
            msAutoCalcCondition = Value
        End Set
    End Property

    ''' <summary>
    ''' 植栽データ抽出画面表示
    ''' </summary>
    ''' <param name="frmParent">親フォーム</param>
    ''' <returns>植栽データ</returns>
    ''' <remarks></remarks>
    Public Function ShowForm(ByVal frmParent As System.Windows.Forms.Form) As String
        ' Any runtime error jumps to the label at the end and leaves at once, returning "-2" as on
        ' Cancel. Returns are "-1" when no size
        ' matches, "" when there are no conditions, "-2" on Cancel, and Nothing after OK, when the
        ' caller reads AutoCalcCondition.
        On Error GoTo ErrorHandler

        ' Starts as the size derived from ValCode and is replaced by the nearest table HC at or
        ' below it; every later query and comparison uses that snapped value.
        Dim cur1 As Decimal
        ' lCboA is both the count of condition rows used so far and the index of the next free
        ' row; lChk plays the same role for check boxes.
        Dim lCboA As Integer
        Dim lCboB As Integer
        Dim lChk As Integer
        Dim sAutoCalcCode As String
        Dim sAutoCalcText As String
        Dim sAutoCalcNumber As String
        Dim sSQL As String
        Dim sSpeCode As String
        Dim sFindString As String = ""
        ' Holds the Disp of the row just before the current one, so the extra quantity branch can
        ' take its label from the text before "[" in that row.
        Dim sPreviousData As String = ""
        Dim sStr As String
        Dim lIx1 As Integer

        Dim dMoveLeft As Single
        Dim dMovetop As Single
        Dim dCheckBottom As Single
        Dim dComboBottom As Single

        ' The order of these Add calls fixes each control's index, which must match across the row
        ' lists.
        ComboConditionA.Add(ComboConditionA0)
        ComboConditionA.Add(ComboConditionA1)
        ComboConditionA.Add(ComboConditionA2)
        ComboConditionA.Add(ComboConditionA3)
        ComboConditionA.Add(ComboConditionA4)

        ComboConditionB.Add(ComboConditionB0)
        ComboConditionB.Add(ComboConditionB1)
        ComboConditionB.Add(ComboConditionB2)
        ComboConditionB.Add(ComboConditionB3)
        ComboConditionB.Add(ComboConditionB4)

        CheckCondition.Add(CheckCondition0)
        CheckCondition.Add(CheckCondition1)
        CheckCondition.Add(CheckCondition2)
        CheckCondition.Add(CheckCondition3)
        CheckCondition.Add(CheckCondition4)
        CheckCondition.Add(CheckCondition5)
        CheckCondition.Add(CheckCondition6)
        CheckCondition.Add(CheckCondition7)
        CheckCondition.Add(CheckCondition8)

        LabelConditionA.Add(LabelConditionA0)
        LabelConditionA.Add(LabelConditionA1)
        LabelConditionA.Add(LabelConditionA2)
        LabelConditionA.Add(LabelConditionA3)
        LabelConditionA.Add(LabelConditionA4)

        LabelConditionB.Add(LabelConditionB0)
        LabelConditionB.Add(LabelConditionB1)
        LabelConditionB.Add(LabelConditionB2)
        LabelConditionB.Add(LabelConditionB3)
        LabelConditionB.Add(LabelConditionB4)

        ' For example, if the six characters read as 150, cur1 becomes 1.5; 0 is passed as the
        ' fallback value for both conversions.
        cur1 = ThatsNullCur(ThatsNullCur(Mid(ValCode, 7, 6), 0) * 0.01, 0)

        ' The first two characters of this key choose the title prefix and the last character
        ' chooses the work suffix.
        sSpeCode = VB.Right(SpeCode, 4)

        Select Case VB.Left(sSpeCode, 2)
            Case "01"
                Me.Text = "公園植栽(歩掛)－"
            Case "02"
                Me.Text = "公園植栽(市場単価)－"
            Case "03"
                Me.Text = "道路植栽(歩掛)－"
            Case "04"
                Me.Text = "道路植栽(市場単価)－"
            Case "05"
                Me.Text = "ＴＯ型 公園植栽(歩掛)－"
            Case "06"
                Me.Text = "都市再生機構 植栽(歩掛)－"
            Case "07"
                Me.Text = "道路公団植栽(歩掛)－"
            Case "08"
                Me.Text = "ＴＯ型 道路植栽(歩掛)－"
            Case Else
                Me.Text = ""
        End Select

        ' Only the suffixes 0, 1, 2 and 7 add text; for 0 the size separates sizes 0.01 to 0.04
        ' from tree planting, and any other suffix leaves just the prefix.
        Select Case VB.Right(sSpeCode, 1)
            Case "0"
                Select Case cur1
                    Case 0.01D
                        Me.Text = Me.Text & "張芝"
                    Case 0.02D, 0.03D
                        Me.Text = Me.Text & "地被類植付"
                    Case 0.04D
                        Me.Text = Me.Text & "草花植付"
                    Case Else
                        Me.Text = Me.Text & "植樹"
                End Select
            Case "1"
                Me.Text = Me.Text & "掘取"
            Case "2"
                Me.Text = Me.Text & "移植"
            Case "7"
                Me.Text = Me.Text & "運搬"
        End Select
        ' These run after the composed title and replace all of it for kinds starting 02, 03 or 04
        ' that end in 0 when the size is 0.01.
        If sSpeCode.StartsWith("02") AndAlso sSpeCode.EndsWith("0") AndAlso cur1 = 0.01 Then Me.Text = "公園植栽(歩掛)－張芝工"
        If sSpeCode.StartsWith("04") AndAlso sSpeCode.EndsWith("0") AndAlso cur1 = 0.01 Then Me.Text = "公園植栽(歩掛)－張芝工"
        If sSpeCode.StartsWith("03") AndAlso sSpeCode.EndsWith("0") AndAlso cur1 = 0.01 Then Me.Text = "公園植栽(歩掛)－張芝工"


        ' 植物サイズをチェックする
        sSQL = "SELECT HC FROM Planttable " &
            "WHERE Kind = '" & Replace(sSpeCode, "'", "''") & "' AND Col=0 AND HC <= " & cur1 & " " &
            "ORDER BY HC DESC;"
        ' Returns the largest Col=0 HC not above cur1, so the size snaps down: with HCs 1.0, 1.5
        ' and 2.0 and cur1 1.8, cur1 becomes 1.5. A size below every HC returns "-1" before the
        ' dialog is built.
        Using dtTemp As DataTable = gclsDbVal.DataTable(sSQL)
            If dtTemp IsNot Nothing AndAlso dtTemp.Rows.Count > 0 Then
                cur1 = ThatsNullNum(dtTemp.Rows(0).Item("HC"), 0)
            Else
                Return "-1"
            End If
        End Using

        ' 初期化
        For ldChk As Integer = 0 To 4
            ' Every row and box is hidden and emptied first, because the layout below and
            ' ButtonOK_Click decide what to use from Visible alone.
            LabelConditionA(ldChk).Visible = False
            LabelConditionA(ldChk).Text = ""
            LabelConditionB(ldChk).Visible = False
            LabelConditionB(ldChk).Text = ""
            ComboConditionA(ldChk).Visible = False
            ComboConditionA(ldChk).Items.Clear()
            ComboConditionA(ldChk).Text = ""
            ComboConditionB(ldChk).Visible = False
            ComboConditionB(ldChk).Items.Clear()
        Next
        For ldChk As Integer = 0 To 8
            CheckCondition(ldChk).Visible = False
            CheckCondition(ldChk).CheckState = System.Windows.Forms.CheckState.Unchecked
        Next

        ' An empty sAutoCalcCode means no header row is waiting to be turned into a control.
        lChk = 0
        lCboA = 0
        sAutoCalcCode = ""
        sAutoCalcText = ""
        sAutoCalcNumber = ""

        sSQL = "SELECT * FROM PlantTable " &
            "WHERE Kind = '" & Replace(sSpeCode, "'", "''") & "' AND COL > 49 AND (HC = 0 OR HC = " & cur1 & ") ORDER BY Kind ,COL , HC;"
        ' Rows above COL 49 come back sorted by COL and then HC, so each header row (HC 0) comes
        ' just before its row for the snapped size. The query limits every other row to HC equal
        ' to cur1.
        Using dtTemp As DataTable = gclsDbVal.DataTable(sSQL)
            If dtTemp IsNot Nothing AndAlso dtTemp.Rows.Count > 0 Then
                For lIx As Integer = 0 To dtTemp.Rows.Count - 1
                    ' A header row only records its Code, Disp and Number as the pending item; the
                    ' next non-header row turns that pending item into a control.
                    If ThatsNull(dtTemp.Rows(lIx).Item("HC")) = "0" Then
                        ' A header with a positive ChooseData item 1 in Number becomes pending
                        ' unless its Disp equals the text of one of the first six check boxes, or
                        ' its Disp item 1 equals one of the first four A labels. This keeps a
                        ' condition from appearing twice. An "S1" header becomes pending
                        ' regardless, and any other header clears the pending item.
                        If ChooseData(ThatsNull(dtTemp.Rows(lIx).Item("Number")), 1) > 0 Then
                            Dim bSet As Boolean = True
                            For chk1 As Integer = 0 To 5
                                If CheckCondition(chk1).Text = ThatsNull(dtTemp.Rows(lIx).Item("Disp")) Then
                                    bSet = False
                                End If
                            Next
                            For lbl1 As Integer = 0 To 3
                                If LabelConditionA(lbl1).Text = ThatsNull(ChooseData(ThatsNull(dtTemp.Rows(lIx).Item("Disp")), 1)) Then
                                    bSet = False
                                End If
                            Next
                            If bSet = True Then
                                sAutoCalcCode = ThatsNull(dtTemp.Rows(lIx).Item("Code"))
                                sAutoCalcText = ThatsNull(dtTemp.Rows(lIx).Item("Disp"))
                                sAutoCalcNumber = ThatsNull(dtTemp.Rows(lIx).Item("Number"))
                            Else
                                sAutoCalcCode = ""
                            End If
                        ElseIf ThatsNull(dtTemp.Rows(lIx).Item("Code")) = "S1" Then
                            sAutoCalcCode = ThatsNull(dtTemp.Rows(lIx).Item("Code"))
                            sAutoCalcText = ThatsNull(dtTemp.Rows(lIx).Item("Disp"))
                            sAutoCalcNumber = ThatsNull(dtTemp.Rows(lIx).Item("Number"))
                        Else
                            sAutoCalcCode = ""
                        End If
                    ElseIf sAutoCalcCode <> "" Then
                        '自動計算を表示
                        If cur1 <= ThatsNullCur(dtTemp.Rows(lIx).Item("HC"), 0) Then
                            If ThatsNull(dtTemp.Rows(lIx).Item("Code")) = "" Then
                                sAutoCalcCode = ""
                            Else
                                Select Case ChooseData(ThatsNull(sAutoCalcNumber), 1)
                                    Case "1"
                                        ' The box shows Disp item 1 and keeps the header Code in
                                        ' Tag, which ButtonOK_Click writes out when the box is
                                        ' ticked.
                                        CheckCondition(lChk).Text = ChooseData(sAutoCalcText, 1)
                                        CheckCondition(lChk).Tag = sAutoCalcCode
                                        CheckCondition(lChk).Visible = True
                                        If InStr(sFindString, ThatsNull(CheckCondition(lChk).Tag)) > 0 Then
                                            CheckCondition(lChk).CheckState = System.Windows.Forms.CheckState.Checked
                                        Else
                                            CheckCondition(lChk).CheckState = System.Windows.Forms.CheckState.Unchecked
                                        End If
                                        ' The first two characters of the caption choose one of
                                        ' two explanatory tooltips; other captions get none.
                                        sStr = VB.Left(ChooseData(sAutoCalcText, 1), 2)
                                        Select Case sStr
                                            Case "時間"
                                                ToolTip1.SetToolTip(CheckCondition(lChk), "通常勤務すべき1日の作業時間(所定労働時間)を7時間以下4時間以上に制限する場合")
                                            Case "夜間"
                                                ToolTip1.SetToolTip(CheckCondition(lChk), "通常勤務すべき時間(所定労働時間)帯を変更して作業時間が夜間(20時~6時)にかかる場合")
                                        End Select
                                        ' Moving to the next box and clearing the pending code
                                        ' ends this item, so a later header starts fresh.
                                        lChk = lChk + 1
                                        sAutoCalcCode = ""
                                    Case "2"
                                        ' Label A takes Disp item 1 and label B takes Disp item 2.
                                        ' The list takes Number items 2 to 40 and stops at the
                                        ' first empty one.
                                        LabelConditionA(lCboA).Text = ChooseData(sAutoCalcText, 1)
                                        LabelConditionB(lCboA).Text = ChooseData(sAutoCalcText, 2)
                                        For cix1 As Integer = 2 To 40
                                            If ChooseData(sAutoCalcNumber, cix1) = "" Then Exit For
                                            ComboConditionA(lCboA).Items.Add(ChooseData(sAutoCalcNumber, cix1))
                                        Next
                                        ' The tag joins Code items 1 and 2 and Disp item 4 with
                                        ' semicolons.
                                        ComboConditionA(lCboA).Tag = ChooseData(sAutoCalcCode, 1) & ";" & ChooseData(sAutoCalcCode, 2) & ";" & ChooseData(sAutoCalcText, 4)
                                        LabelConditionA(lCboA).Visible = True
                                        LabelConditionB(lCboA).Visible = True
                                        ComboConditionA(lCboA).Visible = True
                                        If InStr(sFindString, ChooseData(sAutoCalcCode, 1)) = 0 Then
                                            ' Disp item 3 supplies the default text shown in the
                                            ' editable combo.
                                            ComboConditionA(lCboA).Text = ChooseData(sAutoCalcText, 3)
                                        Else
                                            ComboConditionA(lCboA).Text = Mid(sFindString, InStr(sFindString, ChooseData(sAutoCalcCode, 1)) + 2, InStr(sFindString, ChooseData(sAutoCalcCode, 2)) - InStr(sFindString, ChooseData(sAutoCalcCode, 1)) - 2)
                                        End If
                                        ' A Disp item 4 of "NUM", in any case, turns the input
                                        ' method off so digits can be typed directly; otherwise
                                        ' input mode is left to the system.
                                        If UCase(ChooseData(sAutoCalcText, 4)) = "NUM" Then
                                            ComboConditionA(lCboA).ImeMode = System.Windows.Forms.ImeMode.Off
                                        Else
                                            ComboConditionA(lCboA).ImeMode = System.Windows.Forms.ImeMode.NoControl
                                        End If
                                        lCboA = lCboA + 1
                                        sAutoCalcCode = ""
                                    Case "3"
                                        LabelConditionA(lCboA).Text = ChooseData(sAutoCalcText, 1)
                                        LabelConditionB(lCboA).Text = ChooseData(sAutoCalcText, 2)
                                        For cix1 As Integer = 2 To 40
                                            If ChooseData(sAutoCalcNumber, cix1) = "" Then Exit For
                                            ComboConditionB(lCboA).Items.Add(ChooseData(sAutoCalcNumber, cix1))
                                        Next
                                        ' Index 0 needs at least one list item. A Number with
                                        ' nothing in item 2 raises an error here, which ends
                                        ' ShowForm with "-2".
                                        ComboConditionB(lCboA).SelectedIndex = 0
                                        For cix1 As Integer = 0 To ComboConditionB(lCboA).Items.Count - 1
                                            If InStr(sFindString, ThatsNull(ComboConditionB(lCboA).Items.Item(cix1))) > 0 Then
                                                ComboConditionB(lCboA).SelectedIndex = cix1
                                                Exit For
                                            End If
                                        Next
                                        LabelConditionA(lCboA).Visible = True
                                        LabelConditionB(lCboA).Visible = True
                                        ComboConditionB(lCboA).Visible = True
                                        lCboA = lCboA + 1
                                        sAutoCalcCode = ""
                                End Select
                                ' This is reached only when no case above matched, because every
                                ' case clears sAutoCalcCode.
                                If sAutoCalcCode = "S1" Then
                                    ' The search looks for an existing row whose A label equals
                                    ' the previous row's text before "["; when none matches, the
                                    ' loop leaves lIx1 at 5.
                                    For lIx1 = 0 To 4
                                        If LabelConditionA(lIx1).Text = VB.Left(sPreviousData, InStr(sPreviousData, "[") - 1) Then Exit For
                                    Next lIx1
                                    ' With no match, a new row is built with two ClassComboBoxItem
                                    ' entries. The first is Number item 5 followed by 鉢 or 本,
                                    ' chosen by whether Disp contains 鉢, and then 以上, with data
                                    ' 9999. The second is the text between "[" and "]" in Disp, so
                                    ' "X[ab]" gives "ab", with data from Number item 4.
                                    If lIx1 = 5 Then
                                        LabelConditionA(lCboA).Text = VB.Left(sPreviousData, InStr(sPreviousData, "[") - 1)
                                        ComboConditionB(lCboA).Items.Add(New ClassComboBoxItem(ChooseData(ThatsNull(dtTemp.Rows(lIx).Item("Number")), 5) _
                                             & ThatsNull(IIf(InStr(ThatsNull(dtTemp.Rows(lIx).Item("Disp")), "鉢") > 0, "鉢", "本")) & "以上", 9999))
                                        ComboConditionB(lCboA).Items.Add(New ClassComboBoxItem(Mid(ThatsNull(dtTemp.Rows(lIx).Item("Disp")), InStr(ThatsNull(dtTemp.Rows(lIx).Item("Disp")), "[") + 1, InStr(ThatsNull(dtTemp.Rows(lIx).Item("Disp")), "]") - InStr(ThatsNull(dtTemp.Rows(lIx).Item("Disp")), "[") - 1), ThatsNullInt(ChooseData(ThatsNull(dtTemp.Rows(lIx).Item("Number")), 4), 0)))
                                        ComboConditionB(lCboA).SelectedIndex = 0
                                        LabelConditionA(lCboA).Visible = True
                                        ComboConditionB(lCboA).Visible = True

                                        ' The tooltip depends on the kind code and on the unscaled
                                        ' number in ValCode characters 8 to 12. For example, 30
                                        ' under 90410 falls in the second band, below 60.
                                        Select Case SpeCode
                                            Case 90210
                                                ' 1工事における地被類数量
                                                ' 1工事における低木数量
                                                ' 1工事における中木数量
                                                If ThatsNullCur(Mid(ValCode, 8, 5), 0) < 5 Then
                                                    ToolTip1.SetToolTip(LabelConditionA(lCboA), "1工事における地被類数量")
                                                    ToolTip1.SetToolTip(ComboConditionB(lCboA), "1工事における地被類数量")
                                                ElseIf ThatsNullCur(Mid(ValCode, 8, 5), 0) < 50 Then
                                                    ToolTip1.SetToolTip(LabelConditionA(lCboA), "1工事における低木数量")
                                                    ToolTip1.SetToolTip(ComboConditionB(lCboA), "1工事における低木数量")
                                                Else
                                                    ToolTip1.SetToolTip(LabelConditionA(lCboA), "1工事における中木数量")
                                                    ToolTip1.SetToolTip(ComboConditionB(lCboA), "1工事における中木数量")
                                                End If
                                            Case 90410
                                                ' 1工事における地被類数量
                                                ' 1工事における低木数量(補植の数量も含める)
                                                ' 1工事における中木及び高木の合計数量(補植の数量も含める)
                                                If ThatsNullCur(Mid(ValCode, 8, 5), 0) < 5 Then
                                                    ToolTip1.SetToolTip(LabelConditionA(lCboA), "1工事における地被類数量")
                                                    ToolTip1.SetToolTip(ComboConditionB(lCboA), "1工事における地被類数量")
                                                ElseIf ThatsNullCur(Mid(ValCode, 8, 5), 0) < 60 Then
                                                    ToolTip1.SetToolTip(LabelConditionA(lCboA), "1工事における低木数量(補植の数量も含める)")
                                                    ToolTip1.SetToolTip(ComboConditionB(lCboA), "1工事における低木数量(補植の数量も含める)")
                                                Else
                                                    ToolTip1.SetToolTip(LabelConditionA(lCboA), "1工事における中木及び高木の合計数量(補植の数量も含める)")
                                                    ToolTip1.SetToolTip(ComboConditionB(lCboA), "1工事における中木及び高木の合計数量(補植の数量も含める)")
                                                End If
                                            Case 90411
                                                ' 1工事における地被類数量
                                                ' 1工事における低木及び中木の合計数量
                                                ' 1工事における高木数量
                                                If ThatsNullCur(Mid(ValCode, 8, 5), 0) < 5 Then
                                                    ToolTip1.SetToolTip(LabelConditionA(lCboA), "1工事における地被類数量")
                                                    ToolTip1.SetToolTip(ComboConditionB(lCboA), "1工事における地被類数量")
                                                ElseIf ThatsNullCur(Mid(ValCode, 8, 5), 0) < 300 Then
                                                    ToolTip1.SetToolTip(LabelConditionA(lCboA), "1工事における低木及び中木の合計数量")
                                                    ToolTip1.SetToolTip(ComboConditionB(lCboA), "1工事における低木及び中木の合計数量")
                                                Else
                                                    ToolTip1.SetToolTip(LabelConditionA(lCboA), "1工事における高木数量")
                                                    ToolTip1.SetToolTip(ComboConditionB(lCboA), "1工事における高木数量")
                                                End If
                                        End Select

                                        ' Only a newly built row uses up a slot; a matching row
                                        ' gets extra items without moving lCboA.
                                        lCboA = lCboA + 1
                                    Else
                                        ' Appends another bracketed choice to the row found by the
                                        ' search, so consecutive S1 headers with the same label
                                        ' prefix share one drop-down.
                                        ComboConditionB(lIx1).Items.Add(New ClassComboBoxItem(Mid(ThatsNull(dtTemp.Rows(lIx).Item("Disp")), InStr(ThatsNull(dtTemp.Rows(lIx).Item("Disp")), "[") + 1, InStr(ThatsNull(dtTemp.Rows(lIx).Item("Disp")), "]") - InStr(ThatsNull(dtTemp.Rows(lIx).Item("Disp")), "[") - 1), ThatsNullInt(ChooseData(ThatsNull(dtTemp.Rows(lIx).Item("Number")), 4), 0)))
                                    End If
                                    sAutoCalcCode = ""
                                End If
                            End If
                        End If
                    End If
                    ' Every row's Disp is recorded, header or not, because the S1 branch reads the
                    ' row just before its matching row.
                    sPreviousData = ThatsNull(dtTemp.Rows(lIx).Item("Disp"))
                Next
            End If
        End Using


        ' The form is moved two working-area heights down and its window created (shown and hidden under Mono would
        ' leave it disabled in ShowDialog), so the sizes below can be read without a flash.
        Me.Top = Me.Top + Screen.GetWorkingArea(Me).Bottom * 2
        Me.CreateControl()
        Me.Hide()

        dMoveLeft = 0

        ' There are three layouts: check boxes only, combo rows only, or both. With both, the
        ' designer positions are kept and only the bottoms are measured; with nothing to show,
        ' ShowForm returns "" below without showing the form.
        If lCboA + lChk = 0 Then
            Me.Hide()
            dMovetop = 0
            dCheckBottom = 0
            dComboBottom = 0
        ElseIf lCboA = 0 Then
            ' 時間的な制約のチェックボックスの場合
            ButtonOK.Left = CheckCondition(0).Left + CheckCondition(0).Width
            ButtonCancel.Left = ButtonOK.Left
            ButtonTekiyo.Left = ButtonOK.Left
            Me.Width = ButtonOK.Left + ButtonOK.Width + 13 + (Me.Width - Me.ClientRectangle.Width)
            dMovetop = ButtonCancel.Height + ButtonCancel.Top
            ' lChk is at least 1 in this case because lCboA is 0 and the total is above 0.
            dCheckBottom = CheckCondition(lChk - 1).Height + CheckCondition(lChk - 1).Top
            dComboBottom = 0
        ElseIf lChk = 0 Then
            For lCboB = 0 To 4
                ComboConditionA(lCboB).Left = CheckCondition(1).Left + 6
                ComboConditionB(lCboB).Left = CheckCondition(1).Left + 6
                LabelConditionA(lCboB).Left = CheckCondition(1).Left
                LabelConditionB(lCboB).Left = ComboConditionA(lCboB).Left + ComboConditionA(lCboB).Width + 6
                If ComboConditionA(lCboB).Visible = True Then
                    ' Selecting the first list entry replaces the default text that was set from
                    ' Disp item 3.
                    ComboConditionA(lCboB).SelectedIndex = 0
                End If
                If dMoveLeft < LabelConditionB(lCboB).Left + LabelConditionB(lCboB).Width Then
                    dMoveLeft = LabelConditionB(lCboB).Left + LabelConditionB(lCboB).Width
                End If
            Next
            ' Row 1's B label is the fallback if no right edge above 0 was found.
            If dMoveLeft = 0 Then dMoveLeft = LabelConditionB(1).Left + LabelConditionB(1).Width
            ' Buttons sit 13 pixels right of the widest row. The width adds the frame thickness,
            ' the outer width minus the client width, so the client area fits the buttons plus the
            ' same 13-pixel margin.
            ButtonOK.Left = CInt(dMoveLeft) + 13
            ButtonCancel.Left = ButtonOK.Left
            ButtonTekiyo.Left = ButtonOK.Left
            Me.Width = ButtonOK.Left + ButtonOK.Width + 13 + (Me.Width - Me.ClientRectangle.Width)
            dMovetop = ButtonCancel.Height + ButtonCancel.Top
            dCheckBottom = 0
            ' lCboA - 1 is the last row used; its combo A position measures the bottom even when
            ' that row shows combo B.
            dComboBottom = ComboConditionA(lCboA - 1).Height + ComboConditionA(lCboA - 1).Top
        Else
            dMovetop = ButtonCancel.Height + ButtonCancel.Top
            dCheckBottom = CheckCondition(lChk - 1).Height + CheckCondition(lChk - 1).Top
            dComboBottom = ComboConditionA(lCboA - 1).Height + ComboConditionA(lCboA - 1).Top
        End If
        ButtonTekiyo.Visible = False

        If lCboA + lChk = 0 Then
            Return ""
        End If

        ' The height is the largest of the button bottom, the last check box bottom and the last
        ' combo bottom, plus the frame height, a top margin equal to the first check box's Top,
        ' and 10. For bottoms of 120, 90 and 150, the base is 150.
        Me.Height = CInt(IIf(dMovetop > dCheckBottom, IIf(dMovetop > dComboBottom, dMovetop, dComboBottom), IIf(dCheckBottom > dComboBottom, dCheckBottom, dComboBottom))) + (Me.Height - ClientSize.Height) + CheckCondition(0).Top + 10
        ShowDialog(frmParent)
        ' Closing the dialog with the window's close button also leaves DialogResult as Cancel, so
        ' it returns "-2" as well.
        If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            ShowForm = "-2"
        End If

ErrorHandler:
        ' Err.Number is 0 when control falls through normally, so the result set above is kept.
        If Err.Number <> 0 Then ShowForm = "-2"
        Exit Function

    End Function

    ''' <summary>
    ''' The result starts with the Tag of each visible, ticked box followed by a space. Each visible
    ''' row then adds its part: a 施工規模 row adds a fixed block of semicolon-separated codes, and any
    ''' other row adds its chosen text.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ButtonOK.Click
        Dim sAutoCalcCodePrg As String
        Dim lCboA As Integer

        sAutoCalcCodePrg = ""
        For lCboA = 0 To 8
            If CheckCondition(lCboA).Visible And CheckCondition(lCboA).CheckState = System.Windows.Forms.CheckState.Checked Then
                sAutoCalcCodePrg = sAutoCalcCodePrg & ThatsNull(CheckCondition(lCboA).Tag) & " "
            End If
        Next

        For lCboA = 0 To 4
            If ComboConditionA(lCboA).Visible Then
                If LabelConditionA(lCboA).Text = "施工規模" Then
                    Dim wk1 As String
                    ' Combo A holds plain strings and can be typed in, so the scale is the number in its text.
                    wk1 = FormatPaddingZero(ThatsNullNum(ComboConditionA(lCboA).Text, 0D) * 100, "000000")
                    ' This block matches the combo B version except that LA1 is fixed at zeros
                    ' here and uses wk1 there.
                    sAutoCalcCodePrg = sAutoCalcCodePrg & ";S1;GC1" & wk1 & ";SM1" & wk1 & ";SM2000000;ME1" & wk1 & ";LA1000000;PO1" & wk1 & ";PO2" & wk1 & ";"
                Else
                    ' A value left at the first list entry counts as no condition and adds
                    ' nothing; otherwise the label, the value and the unit label are joined after
                    ' a space.
                    If ComboConditionA(lCboA).Text <> ThatsNull(ComboConditionA(lCboA).Items.Item(0)) Then
                        sAutoCalcCodePrg = sAutoCalcCodePrg & " " & LabelConditionA(lCboA).Text & ComboConditionA(lCboA).Text & LabelConditionB(lCboA).Text
                    End If
                End If
            End If
            If ComboConditionB(lCboA).Visible Then
                If LabelConditionA(lCboA).Text = "施工規模" Then
                    Dim wk1 As String
                    ' This cast expects the row to hold ClassComboBoxItem entries and to have a
                    ' selection. Only the S1 branch in ShowForm builds such rows, and its first
                    ' entry's data 9999 becomes 999900.
                    wk1 = FormatPaddingZero(CType(ComboConditionB(lCboA).Items.Item(ComboConditionB(lCboA).SelectedIndex), ClassComboBoxItem).ItemData * 100, "000000")
                    sAutoCalcCodePrg = sAutoCalcCodePrg & ";S1;GC1" & wk1 & ";SM1" & wk1 & ";SM2000000;ME1" & wk1 & ";LA1" & wk1 & ";PO1" & wk1 & ";PO2" & wk1 & ";"
                ElseIf ComboConditionB(lCboA).SelectedIndex > -1 Then
                    ' Drop-down text is appended with no separator, unlike the combo A text above,
                    ' which is preceded by a space.
                    sAutoCalcCodePrg = sAutoCalcCodePrg & ComboConditionB(lCboA).Text
                End If
            End If
        Next
        ' The string is stored before DialogResult is set, because setting DialogResult closes the
        ' modal dialog and lets ShowForm return to its caller.
        msAutoCalcCondition = sAutoCalcCodePrg
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ButtonCancel_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ButtonCancel.Click
        ' ShowForm turns this into "-2" and leaves msAutoCalcCondition as it was.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
