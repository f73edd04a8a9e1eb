' Builds per-column build-up amounts (m積上) for three expense categories, either by summing
' qualifying grid rows or by loading stored settings. It also snapshots correction values, gathers
' quantities and unit prices for two code lists through a cursor-based counter, and picks a
' place-correction type from the expense table. Per-column arrays all have bounds 0..3, one
' element per column indexed by nMit. The constructor must run first: it loads dtExp, which
' ExecuteScalarStringExpenses filters in memory, and seeds both counters, which Sum_Exp_機器間接費Init
' then fills. Most methods use On Error Resume Next, so a failing statement is skipped and Err is
' cleared before returning.
Imports System.ComponentModel
Imports EldeBex.MinPrice2023.MdlExpCalc

Partial Friend Class ClassExpKokudo

    ' 集計のフラグ

    ' 場所損料の率を出す時に補正係数に依存するようにした連動用フラグ

    Private mtExpPrice(3) As TypeExpPrice ' 単価

    ' 合算用
    Private m合算(3) As TypeExpGassan

    ''' <summary>
    ''' Declared with upper bound 3, like the other per-column arrays here, giving four elements
    ''' indexed 0..3.
    ''' </summary>
    Private mtTargetPriceGassan(3) As TypeExpTargetPrice

    Private mtTargetPrice(3) As TypeExpTargetPrice

    ''' <summary>
    ''' Sum_Exp_機器間接費Init writes 機器間接費.機器管理補正 into all four elements at once.
    ''' </summary>
    Private mtExpPer(3) As TypeExpPer ' 率

    Private mtExpCalcMode(3) As TypeExpCalcMode ' 計算方法

    ''' <summary>
    ''' GoExpCalc2_金額訂正の補正の一時保存 copies one element of this array into the single m補正_Before
    ''' snapshot.
    ''' </summary>
    Private m補正(3) As TypeExpHosei

    ''' <summary>
    ''' Holds the 共通仮設費, 現場管理費 and 一般管理費 build-up totals per column. Get_積上金額 fills them by adding
    ''' row totals or by assigning stored values.
    ''' </summary>
    Private m積上(3) As TypeExpTumiage

    Private mn式(3) As TypeExpFormula

    Private mn金額訂正の方法(3) As TypeMethodChangePrice

    ''' <summary>
    ''' Fills m積上 according to meSumFlg. For eMit and eTemp, it routes each GridHead0 row by its
    ''' column-2 code and then runs Exp_工種の計算 for each range that had rows. For eMultiple, it reads
    ''' the twelve values from settings. Any other flag leaves m積上 untouched.
    ''' </summary>
    Public Sub Get_積上金額()
        On Error Resume Next

        Select Case meSumFlg
            ' 工事費内訳書（官積算）
            Case MdlExpCalc.GEnumExpSumFlg.eMit, MdlExpCalc.GEnumExpSumFlg.eTemp
                ' One flag per category records whether any row fell into its range, so Exp_工種の計算
                ' runs only for ranges that actually had rows.
                Dim bUse(2) As Boolean

                With FormHead.GridHead0
                    Array.Clear(bUse, 0, bUse.Length)

                    Dim nRow As Integer
                    For nRow = .Rows.Fixed To .Rows.Count - 1
                        ' Example: a row whose code is 2150 goes to category 1 and adds to 現場管理費.
                        ' Codes such as 1050, 1999 or 4000 match no range and are skipped.
                        Select Case ThatsNullNum(.Item(nRow, 2))
                            Case 1101 To 1998
                                ' Passing 0 as nPtn makes the detail routine recompute the row's
                                ' total cells before adding them.
                                Get_積上金額_Detail(0, nRow, 0)
                                bUse(0) = True

                            Case 2101 To 2998
                                Get_積上金額_Detail(1, nRow, 0)
                                bUse(1) = True

                            Case 3101 To 3998
                                Get_積上金額_Detail(2, nRow, 0)
                                bUse(2) = True

                        End Select
                    Next

                    ' The same range bounds used for routing are passed along with the four column
                    ' totals of the matching category.
                    If bUse(0) Then
                        Exp_工種の計算(1101, 1998, m積上(0).共通仮設費, m積上(1).共通仮設費, m積上(2).共通仮設費, m積上(3).共通仮設費, False)
                    End If
                    If bUse(1) Then
                        Exp_工種の計算(2101, 2998, m積上(0).現場管理費, m積上(1).現場管理費, m積上(2).現場管理費, m積上(3).現場管理費, False)
                    End If
                    If bUse(2) Then
                        Exp_工種の計算(3101, 3998, m積上(0).一般管理費, m積上(1).一般管理費, m積上(2).一般管理費, m積上(3).一般管理費, False)
                    End If
                End With

                ' 工事費内訳書（直積算）
            Case GEnumExpSumFlg.eMultiple
                ' Keys are "合算.積上" followed by one digit for the category and one for the column.
                ' Example: nExp=1, nMit=2 gives "合算.積上12", which is stored in m積上(2).現場管理費.
                Dim nExp As Integer
                For nExp = 0 To 2
                    Dim nMit As Integer
                    For nMit = 0 To 3
                        Dim nVal As Decimal
                        nVal = GetDBSettingNumValue(2, "合算.積上" & nExp & nMit) ' テーブル固定
                        Select Case nExp
                            Case 0
                                m積上(nMit).共通仮設費 = nVal

                            Case 1
                                m積上(nMit).現場管理費 = nVal

                            Case 2
                                m積上(nMit).一般管理費 = nVal

                        End Select
                    Next
                Next
        End Select

        If Err.Number Then Err.Clear()
    End Sub

    ' 各工種ごとの拾い出し
    Private Sub Get_積上金額_Detail(ByVal nMode As Integer, ByVal nRow As Integer, ByRef nPtn As Integer)
        ' Reads the row code from GridHead0 column 1 and proceeds only for codes of nine or more
        ' characters, or six-character codes starting "99". Example: "991234" qualifies and
        ' "123456" does not. For each of the four columns it optionally recomputes the total cell,
        ' then adds that cell to the category chosen by nMode. nPtn is never changed here.
        On Error Resume Next

        Dim nPrice(3) As Decimal
        Dim nQuant(3) As Decimal

        Dim sCode As String = ThatsNull(FormHead.GridHead0(nRow, 1))
        If Len(sCode) >= 9 Or (Len(sCode) = 6 And Left(sCode, 2) = "99") Then
            With FormHead.GridHead1
                Dim nMit As Integer
                For nMit = 0 To 3
                    If nPtn = 0 Then
                        ' Each GridHead0 row maps to GridHead1 row nRow*2-1. Example: head row 3
                        ' reads GridHead1 row 5.
                        nPrice(nMit) = ThatsNullNum(.Item(nRow * 2 - 1, GetColHead1(GEnumColHead1Index.ePrice1, nMit)))
                        ' The quantity is first cut with RoundDown using gMoveWay(0), then passed
                        ' through RoundQuantity, converting between text and number at each step.
                        nQuant(nMit) = ThatsNullNum(RoundQuantity(ThatsNull(RoundDown(ThatsNullNum(.Item(nRow * 2 - 1, GetColHead1(GEnumColHead1Index.eQuant1, nMit))), gMoveWay(0)))))
                        ' Int floors the product. Example: quantity 2.5 times price 1001 gives
                        ' 2502.5, which is stored as 2502.
                        .Item(nRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, nMit)) = Int(nQuant(nMit) * nPrice(nMit))
                    End If

                    ' nMode = 0: 共通仮設費の積み上げ   1: 現場管理費  2: 一般管理費
                    Select Case nMode
                        Case 0
                            ' The total is read back from the cell, so when nPtn is not 0 the
                            ' existing cell value is added unchanged.
                            m積上(nMit).共通仮設費 += ThatsNullNum(.Item(nRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, nMit)))
                        Case 1
                            m積上(nMit).現場管理費 += ThatsNullNum(.Item(nRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, nMit)))
                        Case 2
                            m積上(nMit).一般管理費 += ThatsNullNum(.Item(nRow * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, nMit)))
                    End Select

                Next
            End With
        End If

        If Err.Number Then Err.Clear()
    End Sub

    ' 2020/12：一旦廃止 内訳の記載のON/off
    ' 2023/01：内訳記載のON/OFF用に復活
    Public Sub Write_経費内訳記載()
        ' Calls ExpDispRtrn only when the 内訳記載 display flag is set; otherwise it does nothing.
        On Error Resume Next

        ' 経費計算アイテム内訳記載
        If mDisp.内訳記載.Value Then
            ExpDispRtrn()
        End If

        If Err.Number Then Err.Clear()

    End Sub

    ' 一時保存
    Public Sub GoExpCalc2_金額訂正の補正の一時保存(ByVal nMit As Integer)
        ' Copies the listed correction fields of column nMit into m補正_Before. Fields not listed
        ' keep their previous snapshot values. Each call replaces the values from the previous
        ' call. If nMit is outside 0..3, every copy statement errors and is skipped.
        On Error Resume Next

        With m補正(nMit).共通仮設費
            m補正_Before.共通仮設費.支給品 = .支給品
            m補正_Before.共通仮設費.桁等購入 = .桁等購入
            m補正_Before.共通仮設費.事業損失防止費 = .事業損失防止費
            m補正_Before.共通仮設費.補正額 = .補正額
            m補正_Before.共通仮設費.機器単体費 = .機器単体費
        End With

        With m補正(nMit).現場管理費
            m補正_Before.現場管理費.支給品 = .支給品
            m補正_Before.現場管理費.補正額 = .補正額
            m補正_Before.現場管理費.機器単体費 = .機器単体費
        End With

        With m補正(nMit).一般管理費
            m補正_Before.一般管理費.補正額 = .補正額
            m補正_Before.一般管理費.機器単体費 = .機器単体費
        End With

        ' 処分費
        With m補正(nMit).処分費
            m補正_Before.処分費.共仮内処分費 = .共仮内処分費
            m補正_Before.処分費.直工内処分費 = .直工内処分費
        End With
        If Err.Number Then Err.Clear()

    End Sub

    ' 工種が変わったのでリセット
    Public Sub Sum_Exp_機器間接費Init()
        ' Runs only when 機器間接費 is in use. It reads the 機器管理補正 rate, then collects two code lists
        ' from Mdl 35 rows. For each code, a hidden DialogExpCalcKiki supplies quantities.
        ' Finally, each counter entry gets its four column prices. There is no On Error handler,
        ' so exceptions reach the caller.
        Dim sSearchCode1() As String
        Dim sSearchCodeSI() As String
        Dim nIndex As Integer
        ' GetNumGijyutusya fills this array. Indexes 0..7 are read below, so it must hold at least
        ' eight elements when returned.
        Dim nDummy() As Decimal
        ' Receive the two codes whose quantities are nDummy(0..3) and nDummy(4..7) respectively.
        Dim strDummy As String = ""
        Dim strDummy2 As String = ""

        If mnExp.機器間接費.機器間接費.Used Then
            ' from Expsのダイアログは存在しないフラグに対して、Global2023の画面にて制御を行う

            '--------------
            ' 経費データの取得
            gclsDataExp.FindFirst(geExp, 37, -2, -1, 0)
            Dim classOwn As classDataUsedCri
            ' The rate is taken only when the Mdl 37, Sml -2 row exists and the correction mode
            ' value is 4. It is then copied into all four columns.
            If gclsDataExp.NoMatch = False Then
                ' 機器管理費データ
                If mnExp.機器間接費.機器管理補正.Value = 4 Then
                    Dim nMit As Integer
                    For nMit = 0 To 3
                        mtExpPer(nMit).機器間接費.機器管理補正 = _
                            ThatsNullNum(gclsDataExp.Result)
                    Next
                End If
            End If

            ' 機器間接費を集計
            ReDim sSearchCode1(0)
            ' Both lists start with one empty entry, so the Len check below is zero when no rows
            ' fill them.
            sSearchCode1(0) = ""
            ReDim sSearchCodeSI(0)
            sSearchCodeSI(0) = ""

            gclsDataExp.FindFirst(geExp, 35, -999999 _
                    , -1, 0)

            ' Rows are routed by Sml. Sml -2000 resizes list 1 to an upper bound of Result. Sml
            ' -1999..-1001 write list 1 at Sml+1999 (-1999 gives 0). Sml -1000 resizes list SI.
            ' Sml -999..-2 write list SI at Sml+999. Other Sml values are ignored. Entries past
            ' index 0 need their sizing row to be read first.
            Do Until gclsDataExp.NoMatch
                Select Case gclsDataExp.Sml
                    Case Is < -2000
                    Case -2000
                        ReDim Preserve sSearchCode1(ThatsNullInt(gclsDataExp.Result))
                    Case Is < -1000
                        sSearchCode1(gclsDataExp.Sml + 1999) = gclsDataExp.LclStr1
                    Case -1000
                        ReDim Preserve sSearchCodeSI(ThatsNullInt(gclsDataExp.Result))
                    Case Is < -1
                        sSearchCodeSI(gclsDataExp.Sml + 999) = gclsDataExp.LclStr1
                End Select

                gclsDataExp.FindNext(geExp, 35, -999999 _
                    , -1)
            Loop

            ' The dialog is created only when at least one list has a non-empty first code.
            If Len(ThatsNull(sSearchCode1(0))) + Len(ThatsNull(sSearchCodeSI(0))) > 0 Then
                Using dlgExp As New DialogExpCalcKiki
                    dlgExp.NotReadSetting = False
                    dlgExp.HideMode = True
                    ' The "INIT" call precedes the per-code calls.
                    dlgExp.GetNumGijyutusya("INIT", _
                        Nothing, "", "")
                    For nIndex = 0 To UBound(sSearchCode1)
                        ' ClearQuant zeroes every entry's quantities. AddCode then positions the
                        ' cursor on strDummy2, adding it if new, and adds nDummy(4..7) to it. The
                        ' same is done for strDummy with nDummy(0..3).
                        dlgExp.GetNumGijyutusya(sSearchCode1(nIndex), nDummy _
                            , strDummy, strDummy2)
                        Call mclsGijyutusya.ClearQuant()
                        Call mclsGijyutusya.AddCode(strDummy2)
                        Dim nMit As Integer
                        For nMit = 0 To 3
                            mclsGijyutusya.Quant(nMit) += nDummy(nMit + 4)
                        Next

                        Call mclsGijyutusya.AddCode(strDummy)
                        For nMit = 0 To 3
                            mclsGijyutusya.Quant(nMit) += nDummy(nMit)
                        Next

                    Next

                    ' Same steps as above, applied to the SI list and its own counter.
                    For nIndex = 0 To UBound(sSearchCodeSI)
                        dlgExp.GetNumGijyutusya(sSearchCodeSI(nIndex), nDummy _
                            , strDummy, strDummy2)

                        Call mclsGijyutusyaSI.ClearQuant()
                        Call mclsGijyutusyaSI.AddCode(strDummy2)
                        Dim nMit As Integer
                        For nMit = 0 To 3
                            mclsGijyutusyaSI.Quant(nMit) += nDummy(nMit + 4)
                        Next

                        Call mclsGijyutusyaSI.AddCode(strDummy)
                        For nMit = 0 To 3
                            mclsGijyutusyaSI.Quant(nMit) += nDummy(nMit)
                        Next

                    Next
                    dlgExp.Close()
                    dlgExp.Dispose()
                End Using
            End If

            '+----------------+
            '| 機器管理費取得 |
            '+----------------+
            mclsGijyutusya.MoveFirst()
            ' For each counter entry, prices come from the gclsDataUsedCris record when one
            ' exists. Otherwise they come from the first Cri row with that code. With no Cri row,
            ' the prices keep their earlier values.
            Do Until mclsGijyutusya.EOF

                classOwn = gclsDataUsedCris.IsExist(mclsGijyutusya.Code)
                If classOwn Is Nothing Then ' 見つからない

                    ' Single quotes in the code are doubled so the value stays inside the SQL
                    ' string literal.
                    Using dt1 As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri WHERE Code='" & Replace(mclsGijyutusya.Code, "'", "''") & "'")
                        If dt1 IsNot Nothing AndAlso dt1.Rows.Count > 0 Then
                            If dt1.Rows.Count > 0 Then
                                Dim nMit As Integer
                                For nMit = 0 To 3
                                    ' Column 1 uses the Price column named by gnUseCriNo(0, 1);
                                    ' columns 0, 2 and 3 all use gnUseCriNo(0, 0).
                                    mclsGijyutusya.Price(nMit) = ThatsNullNum(dt1.Rows(0)("Price" & gnUseCriNo(0, ThatsNullInt(IIf(nMit = 1, 1, 0)))))
                                Next
                            End If
                        End If
                    End Using

                Else
                    Dim nMit As Integer
                    For nMit = 0 To 3
                        ' + binds tighter than &, so nMit 0 reads "UsedPrice1" and nMit 3 reads
                        ' "UsedPrice4".
                        mclsGijyutusya.Price(nMit) = _
                                ThatsNullNum(classOwn.GetData("UsedPrice" & nMit + 1))
                    Next
                End If
                mclsGijyutusya.MoveNext()
            Loop

            '+------------------+
            '| 機器 施工費取得 |
            '+------------------+
            mclsGijyutusyaSI.MoveFirst()
            ' Same price lookup as above, applied to the SI counter.
            Do Until mclsGijyutusyaSI.EOF

                classOwn = gclsDataUsedCris.IsExist(mclsGijyutusyaSI.Code)
                If classOwn Is Nothing Then ' 見つからない

                    Using dt1 As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri WHERE Code='" & Replace(mclsGijyutusyaSI.Code, "'", "''") & "'")
                        If dt1 IsNot Nothing AndAlso dt1.Rows.Count > 0 Then
                            If dt1.Rows.Count > 0 Then
                                Dim nMit As Integer
                                For nMit = 0 To 3
                                    mclsGijyutusyaSI.Price(nMit) = ThatsNullNum(dt1.Rows(0)("Price" & gnUseCriNo(0, ThatsNullInt(IIf(nMit = 1, 1, 0)))))
                                Next
                            End If
                        End If
                    End Using

                Else
                    Dim nMit As Integer
                    For nMit = 0 To 3
                        mclsGijyutusyaSI.Price(nMit) = _
                            ThatsNullNum(classOwn.GetData("UsedPrice" & nMit + 1))
                    Next
                End If
                mclsGijyutusyaSI.MoveNext()
            Loop

            classOwn = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Initializes mDisp and seeds both counters with the same two codes, so entries 0 and 1 exist
    ''' before any other code is added. It then loads every Expenses row whose Big equals geExp into
    ''' dtExp.
    ''' </summary>
    Public Sub New()
        On Error Resume Next

        mDisp.Initialize()

        mclsGijyutusya = New ClassExpGijyutusyaCounter()
        Call mclsGijyutusya.Init()
        Call mclsGijyutusya.AddCode("8103050010")
        Call mclsGijyutusya.AddCode("8103050020")

        mclsGijyutusyaSI = New ClassExpGijyutusyaCounter()
        Call mclsGijyutusyaSI.Init()
        Call mclsGijyutusyaSI.AddCode("8103050010")
        Call mclsGijyutusyaSI.AddCode("8103050020")

        dtExp = gclsDbExp.DataTable("SELECT * FROM Expenses WHERE [Big] = " & geExp)

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns field GetField of the first dtExp row matching sWhere (DataTable.Select filter
    ''' syntax). Returns "" when nothing matches or when any step errors, for example a missing
    ''' column.
    ''' </summary>
    Private Function ExecuteScalarStringExpenses(ByVal GetField As String, ByVal sWhere As String) As String
        On Error Resume Next

        Dim sResult As String = ""

        Dim dr() As DataRow = dtExp.Select(sWhere)
        If dr IsNot Nothing AndAlso dr.Length > 0 Then
            sResult = ThatsNull(dr(0)(GetField))
        End If

        If Err.Number Then Err.Clear()
        Return sResult
    End Function

    ''' <summary>
    ''' Checks in order and the first match wins: a geExp row with Mdl 1004 sets 2020; otherwise
    ''' Field1 equal to "補正係数" on the Mdl 5, Sml -1 row sets 2017; otherwise 0. A failed lookup
    ''' yields "", which falls through to the next check.
    ''' </summary>
    Friend Sub GetPlaceHoseiType()
        On Error Resume Next

        If ExecuteScalarStringExpenses("Mdl", "Big=" & ThatsNullNum(geExp, 0).ToString & " AND Mdl=1004") = "1004" Then
            mnPlaceHoseiType = 2020
        ElseIf ExecuteScalarStringExpenses("Field1", "Big=" & ThatsNullNum(geExp, 0).ToString & " AND Mdl=5 AND Sml=-1") = "補正係数" Then
            mnPlaceHoseiType = 2017
        Else
            mnPlaceHoseiType = 0
        End If

        If Err.Number Then Err.Clear()
    End Sub

    Private Structure TypeDispDetailRound
        Public Pos() As Integer
        Public Kind() As Integer
        Public Name1 As String
        Public Name2 As String

        ''' <summary>
        ''' Arrays in a structure start as Nothing, so Initialize must run before Pos or Kind is
        ''' indexed.
        ''' </summary>
        Public Sub Initialize()
            ReDim Pos(3)
            ReDim Kind(3)
        End Sub
    End Structure

    Private Structure TypeExpDisp
        Public 直接工事費の切捨 As TypeDispDetailRound
        Public 共通仮設費の切捨 As TypeDispDetailRound
        Public 現場管理費の切捨 As TypeDispDetailRound
        Public 一般管理費の切捨 As TypeDispDetailRound
        Public 工事価格の切捨 As TypeDispDetailRound
        Public ImageUp As TypemDispDetail
        Public 内訳記載 As TypemDispDetail
        Public 消費税表示 As TypemDispDetail
        Public 消費税前値引き() As TypeDispDetailNebiki
        Public 機器間接費 As TypemDispDetail
        Public 法定福利費 As TypemDispDetail
        Public bTotalRoundAdd() As Boolean

        ''' <summary>
        ''' Sizes the arrays to four columns. It sets the rounding Pos of the three expense
        ''' categories to 3 in every column and bTotalRoundAdd to True. 直接工事費 and 工事価格 Pos stay 0,
        ''' and every 消費税前値引き element keeps default values.
        ''' </summary>
        Friend Sub Initialize()
            直接工事費の切捨.Initialize()
            共通仮設費の切捨.Initialize()
            現場管理費の切捨.Initialize()
            一般管理費の切捨.Initialize()
            工事価格の切捨.Initialize()
            ReDim 消費税前値引き(3)
            ReDim bTotalRoundAdd(3)
            Dim nMit As Integer
            For nMit = 0 To 3
                共通仮設費の切捨.Pos(nMit) = 3
                現場管理費の切捨.Pos(nMit) = 3
                一般管理費の切捨.Pos(nMit) = 3
                bTotalRoundAdd(nMit) = True
            Next
        End Sub
    End Structure

    ''' <summary>
    ''' Growable list of codes, each with four quantities and four prices, plus one cursor nIndex.
    ''' Code, Price and Quant act on the entry under the cursor. AddCode and FindCode move the
    ''' cursor, so a write right after AddCode lands on that code. A cursor of -1 makes getters
    ''' return "" or 0 and setters do nothing.
    ''' </summary>
    Private Class ClassExpGijyutusyaCounter
        Private tGijyutusya() As TypeGijyutusya
        Private nCount As Integer
        Private nIndex As Integer

        ''' <summary>
        ''' Keeps one preallocated slot while the count is 0; the first AddCode resizes to that same
        ''' single slot and reuses it.
        ''' </summary>
        Friend Sub Init()
            ReDim tGijyutusya(0)
            tGijyutusya(0).Init()
            nCount = 0
            nIndex = -1
        End Sub

        ''' <summary>
        ''' Example: after Init, AddCode "A" puts A at index 0 and AddCode "B" puts B at index 1.
        ''' AddCode "A" again only moves the cursor back to 0. An empty code is never found, so
        ''' AddCode("") appends a new entry every time.
        ''' </summary>
        Friend Sub AddCode(ByVal sCode As String)
            FindCode(sCode)
            If nIndex = -1 Then
                nCount += 1
                ReDim Preserve tGijyutusya(nCount - 1)
                tGijyutusya(nCount - 1).Init()
                tGijyutusya(nCount - 1).Code = sCode
                nIndex = nCount - 1
            End If
        End Sub

        ''' <summary>
        ''' Linear search over the first nCount entries; an empty code always leaves the cursor at
        ''' -1.
        ''' </summary>
        Friend Sub FindCode(ByVal sCode As String)
            nIndex = -1
            If sCode <> "" Then
                Dim nLoop As Integer
                For nLoop = 0 To nCount - 1
                    If tGijyutusya(nLoop).Code = sCode Then
                        nIndex = nLoop
                        Exit For
                    End If
                Next
            End If
        End Sub

        Friend Sub MoveFirst()
            If nCount = 0 Then
                nIndex = -1
            Else
                nIndex = 0
            End If
        End Sub

        ''' <summary>
        ''' Stepping past the last entry sets the cursor to -1, which EOF reports as the end.
        ''' </summary>
        Friend Sub MoveNext()
            If nCount = 0 Then
                nIndex = -1
            ElseIf nIndex + 1 > nCount - 1 Then
                nIndex = -1
            Else
                nIndex += 1
            End If
        End Sub

        Friend ReadOnly Property Count() As Integer
            Get
                Return nCount
            End Get
        End Property

        Friend ReadOnly Property EOF() As Boolean
            Get
                ' True for an empty list, a cursor of -1, or a cursor beyond the count. Example:
                ' with two entries, MoveFirst gives 0, MoveNext gives 1, and the next MoveNext
                ' gives -1, so EOF is True.
                If Not (nCount <> 0 AndAlso nIndex <> -1) OrElse nIndex > nCount - 1 Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        Friend ReadOnly Property Code() As String
            Get
                Dim sCode As String = ""
                If nIndex >= 0 AndAlso nIndex < tGijyutusya.Length Then sCode = tGijyutusya(nIndex).Code
                Return sCode
            End Get
        End Property

        ''' <summary>
        ''' Column indexes outside 0..3 read as 0 and writes to them are ignored.
        ''' </summary>
        Default Friend Property Price(ByVal nMitIndex As Integer) As Decimal
            Get
                Dim nPrice As Decimal
                If nIndex >= 0 AndAlso nIndex < tGijyutusya.Length Then
                    Select Case nMitIndex
                        Case 0
                            nPrice = tGijyutusya(nIndex).Price1
                        Case 1
                            nPrice = tGijyutusya(nIndex).Price2
                        Case 2
                            nPrice = tGijyutusya(nIndex).Price3
                        Case 3
                            nPrice = tGijyutusya(nIndex).Price4
                    End Select
                End If
                Return nPrice
            End Get
            Set(ByVal value As Decimal)
                If nIndex >= 0 AndAlso nIndex < tGijyutusya.Length Then
                    Select Case nMitIndex
                        Case 0
                            tGijyutusya(nIndex).Price1 = value
                        Case 1
                            tGijyutusya(nIndex).Price2 = value
                        Case 2
                            tGijyutusya(nIndex).Price3 = value
                        Case 3
                            tGijyutusya(nIndex).Price4 = value
                    End Select
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same cursor and column-index rules as Price.
        ''' </summary>
        Friend Property Quant(ByVal nMitIndex As Integer) As Decimal
            Get
                Dim nQuant As Decimal
                If nIndex >= 0 AndAlso nIndex < tGijyutusya.Length Then
                    Select Case nMitIndex
                        Case 0
                            nQuant = tGijyutusya(nIndex).Quant1
                        Case 1
                            nQuant = tGijyutusya(nIndex).Quant2
                        Case 2
                            nQuant = tGijyutusya(nIndex).Quant3
                        Case 3
                            nQuant = tGijyutusya(nIndex).Quant4
                    End Select
                End If
                Return nQuant
            End Get
            Set(ByVal Value As Decimal)
                If nIndex >= 0 AndAlso nIndex < tGijyutusya.Length Then
                    Select Case nMitIndex
                        Case 0
                            tGijyutusya(nIndex).Quant1 = Value
                        Case 1
                            tGijyutusya(nIndex).Quant2 = Value
                        Case 2
                            tGijyutusya(nIndex).Quant3 = Value
                        Case 3
                            tGijyutusya(nIndex).Quant4 = Value
                    End Select
                End If
            End Set
        End Property

        ''' <summary>
        ''' Clears every allocated slot, including the preallocated one when the count is 0; prices
        ''' are not touched.
        ''' </summary>
        Friend Sub ClearQuant()
            On Error Resume Next

            Dim nLoop As Integer
            For nLoop = 0 To tGijyutusya.Length - 1
                tGijyutusya(nLoop).Quant1 = 0
                tGijyutusya(nLoop).Quant2 = 0
                tGijyutusya(nLoop).Quant3 = 0
                tGijyutusya(nLoop).Quant4 = 0
            Next

            If Err.Number Then Err.Clear()
        End Sub

        ''' <summary>
        ''' One list entry: a code plus one quantity and one price for each of the four columns.
        ''' </summary>
        Private Structure TypeGijyutusya
            Public Code As String
            Public Quant1 As Decimal
            Public Quant2 As Decimal
            Public Quant3 As Decimal
            Public Quant4 As Decimal
            Public Price1 As Decimal
            Public Price2 As Decimal
            Public Price3 As Decimal
            Public Price4 As Decimal

            Friend Sub Init()
                Code = ""
                Quant1 = 0
                Quant2 = 0
                Quant3 = 0
                Quant4 = 0
                Price1 = 0
                Price2 = 0
                Price3 = 0
                Price4 = 0
            End Sub
        End Structure
    End Class

    ''' <summary>
    ''' Element type of the four-element 消費税前値引き array in TypeExpDisp, one element per column.
    ''' </summary>
    Private Structure TypeDispDetailNebiki
        Public IsUsed As Boolean
        Public AllowCur As Decimal
        Public sStr As String
        Public Per As Decimal
        Public Total As Decimal
        Public Method As MdlExpCalc.GEnumExpDiscountMode
    End Structure

    Private Structure TypeExp
        Public 共通仮設費 As TypeExpKyoutu
        Public 現場管理費 As TypeExpGenba
        Public 一般管理費 As TypeExpIppan
        Public ImageUp As TypeExpImageUp
        Public 機器間接費 As TypeExpKikiKansetu
        Public 法定福利費 As TypeExpHouteiFukuri
    End Structure

    Private Structure TypeExpCalcMode
        Public 共通仮設費 As MdlExpCalc.GEnumExpCalcFixedMode
        Public ImageUp As MdlExpCalc.GEnumExpCalcFixedMode
        Public 現場管理費 As MdlExpCalc.GEnumExpCalcFixedMode
        Public 一般管理費 As MdlExpCalc.GEnumExpCalcFixedMode
        Public 契約保証費 As MdlExpCalc.GEnumExpCalcFixedMode
        Public 技術者間接費 As MdlExpCalc.GEnumExpCalcFixedMode
        Public 機器管理費 As MdlExpCalc.GEnumExpCalcFixedMode
        Public 法定福利費 As MdlExpCalc.GEnumExpCalcFixedMode
    End Structure

    ''' <summary>
    ''' Flag, integer setting and name for one option.
    ''' </summary>
    Private Structure TypeExpDetail
        Public Used As Boolean
        Public Value As Integer
        Public Name As String
    End Structure

    Private Structure TypeExpFormula
        Public 共通仮設費 As TypeExpFormulaDetail
        Public ImageUp As TypeExpFormulaDetail
        Public 現場管理費 As TypeExpFormulaDetail
        Public 一般管理費 As TypeExpFormulaDetail
        Public 技術者間接費 As TypeExpFormulaDetail
        Public 機器管理費 As TypeExpFormulaDetail
        Public 契約保証費 As TypeExpFormulaDetail
        Public 法定福利費 As TypeExpFormulaDetail
    End Structure

    Private Structure TypeExpFormulaDetail
        Public 計算式 As String
        Public 説明 As String
    End Structure
End Class
