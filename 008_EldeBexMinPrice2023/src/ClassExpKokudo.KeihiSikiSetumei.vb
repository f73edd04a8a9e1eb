' Fills in the display names of the expense formulas and refreshes the consumption tax figures,
' using state the class already holds (mnExp, dtExp, mtExpPrice, mDisp), which must be loaded
' before either method is called. Get_経費の式の説明の取得 goes through each adjustment item in the common
' temporary cost, image-up, site management, general administration and machinery indirect groups.
' For each item whose Used flag is True, it reads the 式Name of the first dtExp row with that
' item's Mdl code and Sml = -1. Set_消費税の表示 copies the four 工事価格 values into a buffer and hands
' them, with the tax display setting, to ExpWriteKousyuTax, then writes price, tax and cost back.
' The first method reports errors in a message box, while the second drops them silently.
Imports EldeBex.MinPrice2023.MdlProc
Imports EldeBex.MinPrice2023.MdlExpCalc
Partial Friend Class ClassExpKokudo

    '経費計算の式の説明の取得
    Private Sub Get_経費の式の説明の取得()
        ' Any runtime error jumps straight to Err_ and skips every lookup after it, so names set
        ' before the error stay and later items keep whatever Name they already had.
        On Error GoTo Err_

        '一定率を用いる方法１
        With mnExp.共通仮設費
        ' Only items marked Used are looked up, and an unused item's Name is left untouched.
        If .工種区分.Used = True Then

            '工種区分式Name
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 2 And [Sml] = -1 ")
            ' DataTable.Select returns an empty array rather than Nothing when no row matches, so
            ' the Length test is the check that matters; with no match, Name keeps its previous
            ' value.
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .工種区分.Name = ThatsNull(dr(0).Item("式Name"))
                End If
            End If
        End If
        End With

        ' The same property name gets a different Mdl code in each group: 工事場所区分 is 5 here, 6
        ' under ImageUp and 4 under 現場管理費. Copying a block to another group without changing the
        ' code would read the wrong row.
        With mnExp.共通仮設費
        If .工事場所区分.Used = True Then

            '工事場所区分
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 5 And [Sml] = -1 ")

            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .工事場所区分.Name = ThatsNull(dr(0).Item("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.共通仮設費
        If .海上輸送.Used = True Then
            '海上輸送
            '北海道、離島輸送 11
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 11 And [Sml] = -1 ")
            ' This block follows the same pattern as the one above, using Mdl code 11.
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .海上輸送.Name = ThatsNull(dr(0).Item("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.共通仮設費
        If .維持補正.Used = True Then
            '維持補正
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 14 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .維持補正.Name = ThatsNull(dr(0).Item("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.共通仮設費
        If .大都市補正.Used = True Then
            '大都市補正 27
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 27 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .大都市補正.Name = ThatsNull(dr(0).Item("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.共通仮設費
        If .被災地労働.Used = True Then
            '被災地労働 34
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 34 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .被災地労働.Name = ThatsNull(dr(0).Item("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.共通仮設費
        If .市街地特別.Used = True Then
            '市街地特別 38
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 38 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .市街地特別.Name = ThatsNull(dr(0).Item("式Name"))
                End If
            End If

            ' This runs after the lookup, so it covers both no matching row and a row whose 式Name
            ' is empty. Only the two 市街地特別 items have a fixed fallback label, and every other item
            ' stays as it was.
            If ThatsNull(.市街地特別.Name).Length = 0 Then
                .市街地特別.Name = "大都市以外の市街地補正"
            End If
        End If
        End With

        With mnExp.共通仮設費
        If .週休２日.Used = True Then
            '週休２日 47
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 47 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .週休２日.Name = ThatsNull(dr(0).Item("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.共通仮設費
        If .ICT.Used = True Then
            ' ICT uses Mdl 32 in this group but 31 under 現場管理費.
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 32 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .ICT.Name = ThatsNull(dr(0).Item("式Name"))
                End If
            End If
        End If
        End With

        ' The ImageUp group reads Mdl 8 for 基本率 and 6 for 工事場所区分, with no fallback name.
        With mnExp.ImageUp
        If .基本率.Used = True Then
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 8 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .基本率.Name = ThatsNull(dr(0).Item("式Name"))

                End If
            End If
        End If
        End With

        With mnExp.ImageUp
        If .工事場所区分.Used = True Then
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 6 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .工事場所区分.Name = ThatsNull(dr(0).Item("式Name"))

                End If
            End If
        End If
        End With

        With mnExp.現場管理費
        If .工種区分.Used = True Then
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 1 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    ' dr(0)("式Name") goes through the DataRow default Item property, so it reads
                    ' the same value as the dr(0).Item("式Name") form used above.
                    .工種区分.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.現場管理費
        If .工事場所区分.Used = True Then
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 4 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .工事場所区分.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.現場管理費
        If .砂防補正.Used = True Then
            '砂防構造物の補正 13
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 13 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .砂防補正.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.現場管理費
        If .大都市補正.Used = True Then
            '大都市補正 28
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 28 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .大都市補正.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.現場管理費
        If .時期補正.Used = True Then
            '時期・場所補正 21
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 21 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .時期補正.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.現場管理費
        If .被災地労働.Used = True Then
            '激甚被災地による労働者確保が極めて困難な場合の補正 33
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 33 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .被災地労働.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.現場管理費
        If .市街地特別.Used = True Then

            '市街地特別 39
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 39 And [Sml] = -1 ")

            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .市街地特別.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If

            ' This is the site management copy of the fallback, tied to Mdl 39 rather than 38.
            If ThatsNull(.市街地特別.Name).Length = 0 Then
                .市街地特別.Name = "大都市以外の市街地補正"
            End If
        End If
        End With

        With mnExp.現場管理費
        If .週休２日.Used = True Then
            '週休２日 46
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 46 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .週休２日.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.現場管理費
        If .ICT.Used = True Then
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 31 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .ICT.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.現場管理費
        If .週休２日種別.Used = True Then
            ' The 週休２日種別 code 1101 lies well outside the range of the other codes, which run from
            ' 1 to 47. It still needs the same Sml = -1 row.
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 1101 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .週休２日種別.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        '------------------------------------------------------------------

        '一般管理費等

        With mnExp.一般管理費
        ' The general administration group covers 基本率 (3), 前払金 (7) and 契約保証 (10).
        If .基本率.Used = True Then
            '基本率法による一般管理費 3
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 3 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .基本率.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.一般管理費
        If .前払金.Used = True Then
            '前払金 7
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 7 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .前払金.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.一般管理費
        If .契約保証.Used = True Then
            '契約保証 10
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 10 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .契約保証.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        '機械経費間接費
        With mnExp.機器間接費
        ' The machinery indirect group covers Mdl 29, 35, 36 and 37.
        If .機器間接費.Used = True Then
            '機器間接費 29
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 29 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .機器間接費.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.機器間接費
        If .技術者間接費.Used = True Then
            '技術者間接費 35
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 35 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .技術者間接費.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.機器間接費
        If .機器管理費.Used = True Then
            '機械等管理費
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 36 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .機器管理費.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

        With mnExp.機器間接費
        If .機器管理補正.Used = True Then
            '機械等管理費の補正 37
            Dim dr() As DataRow = dtExp.Select("[Mdl] = 37 And [Sml] = -1 ")
            If Not dr Is Nothing Then
                If dr.Length > 0 Then
                    .機器管理補正.Name = ThatsNull(dr(0)("式Name"))
                End If
            End If
        End If
        End With

' Err_ is reached both by normal fall-through after the last block and by a jump on error. This is
' why the Err.Number test is needed: without it, every successful call would show the message.
Err_:

        If Err.Number <> 0 Then
            ' The message includes the error number and description, so the failing step can be
            ' identified.
            MsgBox("経費の式の説明の取得に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, ,
            "エラーメッセージ")
            ' Clearing the error keeps it from lingering in Err after the method returns.
            Err.Clear()
        End If

    End Sub

    Public Sub Set_消費税の表示()
        ' Resume Next moves on past any failing statement. For example, if mtExpPrice had fewer
        ' than four entries, the out-of-range reads and writes would be skipped without stopping
        ' the loop.
        On Error Resume Next

        ' A bound of 3 gives four elements, indexes 0 to 3, which matches both loops.
        Dim dblKeihiaExp(3) As Decimal
        Dim dblKeihiaKouji(3) As Decimal
        Dim dblKeihiaTax(3) As Decimal

        ' These lines explicitly zero the two output buffers before ExpWriteKousyuTax receives
        ' them. dblKeihiaExp is not cleared, because the loop below overwrites all four of its
        ' entries.
        Array.Clear(dblKeihiaTax, 0, dblKeihiaTax.Length)
        Array.Clear(dblKeihiaKouji, 0, dblKeihiaKouji.Length)
        Dim i As Integer = 0
        ' Do...Loop While runs the body before testing, so i takes the values 0, 1, 2 and 3 and
        ' the loop runs exactly four times.
        Do
            dblKeihiaExp(i) = mtExpPrice(i).工事価格
            i = i + 1
        Loop While i <= 3

        ' Arrays are reference types, so the called method can write into all three. Their
        ' contents are read back afterwards.
        ExpWriteKousyuTax(mDisp.消費税表示.Value, dblKeihiaExp,
                          dblKeihiaKouji, dblKeihiaTax)

        i = 0
        Do
            ' 工事価格 is written back too, so any change the call made to dblKeihiaExp reaches
            ' mtExpPrice. The tax goes into 消費税 and the cost into 工事費, index by index.
            mtExpPrice(i).工事価格 = dblKeihiaExp(i)
            mtExpPrice(i).消費税 = dblKeihiaTax(i)
            mtExpPrice(i).工事費 = dblKeihiaKouji(i)
            i = i + 1
        Loop While i <= 3


        '-----------------------------------------
        If Err.Number <> 0 Then
            ' The error is cleared without any message, so a failure here leaves the figures
            ' partly updated and nothing is shown to the user.
            Err.Clear()
        End If

    End Sub

End Class
