' Reconfigures the form for a newly chosen genumCriKind through three Select blocks on eKind that
' run in order. The first enables, clears and colors the three group grids and sets which gridList
' columns show and what their price headers say. The middle part enables frmMain menu items and
' toolbar buttons, and the last Select sets which group grids can be edited. The kind is written
' to geCriKind only after all of this. Errors from any step are absorbed and reported at the end,
' and only in staff mode.
Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    Private Sub ChangeKind(ByRef eKind As genumCriKind)
        ' When errors are resumed, a failing statement, such as a grid column name that does not
        ' resolve, is skipped and every later step still runs. Err holds the most recent error for
        ' the check at the end.
        On Error Resume Next
        Dim g As Integer

        Select Case eKind
            ' eWood and eWoodKensetu share this layout and differ only in which menu and toolbar
            ' items are enabled afterwards.
            Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                ' 伐出歩掛
                chkFilter3Ken.CheckState = Windows.Forms.CheckState.Unchecked
                gridGroup1.Enabled = True
                gridGroup1.Styles.EmptyArea.BackColor = SystemColors.Window
                ' Setting Rows.Count to Rows.Fixed drops every data row and keeps only the fixed
                ' header rows, so an emptied group grid shows no entries left from the previous
                ' kind.
                gridGroup2.Rows.Count = gridGroup2.Rows.Fixed
                gridGroup2.Enabled = True
                gridGroup2.Styles.EmptyArea.BackColor = SystemColors.Window
                gridGroup3.Rows.Count = gridGroup3.Rows.Fixed
                gridGroup3.Enabled = False
                gridGroup3.Styles.EmptyArea.BackColor = SystemColors.Control

                ' Price columns 1 to 10 are shown and any above 10 are hidden; with
                ' glPriceFieldMax at 12, Price1 to Price10 show and Price11 and Price12 hide.
                For g = 1 To glPriceFieldMax
                    gridList.Cols("Price" & g).Visible = (g <= 10)
                Next g

                'グリッドフィールドヘッダー名称の書き込み
                For g = 1 To 10
                    ' gsPriceName is read zero-based, so header Price1 takes gsPriceName(0) and
                    ' Price10 takes gsPriceName(9).
                    gridList.Item(0, ("Price" & g)) = gsPriceName(g - 1)
                Next g

                gridList.Cols("cName").Width = mlColWidthNameNormal
                gridList.Cols("Index").Visible = False
                gridList.Cols("IndexUser").Visible = False
                ' HC, Extra1, Extra2 and PriceDay follow gbStaffMode, while HCDisplay is shown
                ' regardless of it.
                gridList.Cols("HC").Visible = gbStaffMode
                gridList.Cols("HCDisplay").Visible = True
                gridList.Cols("cStand").Visible = True
                gridList.Cols("県Code").Visible = False
                gridList.Cols("Extra1").Visible = gbStaffMode
                gridList.Cols("Extra2").Visible = gbStaffMode
                gridList.Cols("ChangeCode").Visible = False
                gridList.Cols("PriceDay").Visible = gbStaffMode

            Case genumCriKind.eWoodStand
                ' 伐出歩掛・機械規格
                chkFilter3Ken.CheckState = Windows.Forms.CheckState.Unchecked
                gridGroup1.Enabled = True
                gridGroup1.Styles.EmptyArea.BackColor = SystemColors.Window
                gridGroup2.Rows.Count = gridGroup2.Rows.Fixed
                ' Only group 1 stays enabled for this kind; groups 2 and 3 are emptied, disabled
                ' and painted with the Control color.
                gridGroup2.Enabled = False
                gridGroup2.Styles.EmptyArea.BackColor = SystemColors.Control
                gridGroup3.Rows.Count = gridGroup3.Rows.Fixed
                gridGroup3.Enabled = False
                gridGroup3.Styles.EmptyArea.BackColor = SystemColors.Control

                gridList.Cols("cName").Width = mlColWidthNameNormal

                ' Every price column is hidden for this kind, so no header text is written here.
                For g = 1 To glPriceFieldMax
                    gridList.Cols("Price" & g).Visible = False
                Next g

                gridList.Cols("Index").Visible = False
                gridList.Cols("IndexUser").Visible = False
                gridList.Cols("HC").Visible = gbStaffMode
                gridList.Cols("HCDisplay").Visible = True
                gridList.Cols("cStand").Visible = True
                gridList.Cols("県Code").Visible = False
                gridList.Cols("Extra1").Visible = False
                gridList.Cols("Extra2").Visible = False
                gridList.Cols("ChangeCode").Visible = False
                gridList.Cols("PriceDay").Visible = gbStaffMode


            Case genumCriKind.ePref
                ' 県
                chkFilter3Ken.CheckState = Windows.Forms.CheckState.Checked
                gridGroup1.Enabled = True
                gridGroup1.Styles.EmptyArea.BackColor = SystemColors.Window
                ' Unlike the branches above, this one enables all three grids and leaves the rows
                ' of groups 2 and 3 in place.
                gridGroup2.Enabled = True
                gridGroup2.Styles.EmptyArea.BackColor = SystemColors.Window
                gridGroup3.Enabled = True
                gridGroup3.Styles.EmptyArea.BackColor = SystemColors.Window

                gridList.Cols("cName").Width = mlColWidthNameNormal
                gridList.Cols("Index").Visible = False
                gridList.Cols("IndexUser").Visible = False
                gridList.Cols("HC").Visible = False
                gridList.Cols("HCDisplay").Visible = False
                gridList.Cols("cStand").Visible = True
                gridList.Cols("県Code").Visible = True
                gridList.Cols("Extra1").Visible = False
                gridList.Cols("Extra2").Visible = False
                gridList.Cols("ChangeCode").Visible = False
                gridList.Cols("PriceDay").Visible = False

            Case genumCriKind.ePack
                ' 複合単価
                chkFilter3Ken.CheckState = Windows.Forms.CheckState.Unchecked
                gridGroup1.Enabled = True
                gridGroup1.Styles.EmptyArea.BackColor = SystemColors.Window
                gridGroup2.Rows.Count = gridGroup2.Rows.Fixed
                gridGroup2.Enabled = False
                gridGroup2.Styles.EmptyArea.BackColor = SystemColors.Control
                gridGroup3.Rows.Count = gridGroup3.Rows.Fixed
                gridGroup3.Enabled = False
                gridGroup3.Styles.EmptyArea.BackColor = SystemColors.Control

                ' The name column uses the separate mlColWidthNamePack width, and only three price
                ' columns remain, with fixed header text instead of gsPriceName entries.
                gridList.Cols("cName").Width = mlColWidthNamePack
                For g = 1 To 3
                    gridList.Cols("Price" & g).Visible = True
                Next g
                For g = 4 To glPriceFieldMax
                    gridList.Cols("Price" & g).Visible = False
                Next g

                'グリッドフィールドヘッダー名称の書き込み
                gridList.Item(0, "Price1") = "基準単価"
                gridList.Item(0, "Price2") = "建設物価(参考)"
                gridList.Item(0, "Price3") = "積算資料(参考)"

                gridList.Cols("Index").Visible = False
                gridList.Cols("IndexUser").Visible = False
                gridList.Cols("HC").Visible = False
                gridList.Cols("HCDisplay").Visible = False
                ' Of the columns this method controls, only cName and Price1 to Price3 stay
                ' visible for this kind.
                gridList.Cols("cStand").Visible = False
                gridList.Cols("県Code").Visible = False
                gridList.Cols("Extra1").Visible = False
                gridList.Cols("Extra2").Visible = False
                gridList.Cols("ChangeCode").Visible = False
                gridList.Cols("PriceDay").Visible = False

            ' Kinds without their own branch keep all three group grids enabled and do not have
            ' their rows cleared.
            Case Else
                chkFilter3Ken.CheckState = Windows.Forms.CheckState.Unchecked
                gridGroup1.Enabled = True
                gridGroup1.Styles.EmptyArea.BackColor = SystemColors.Window
                gridGroup2.Enabled = True
                gridGroup2.Styles.EmptyArea.BackColor = SystemColors.Window
                gridGroup3.Enabled = True

                ' Group 3 stays enabled for every kind that reaches this point, but its empty area
                ' is painted Window only for the listed kinds and Control for the rest.
                Select Case eKind
                    Case genumCriKind.eSizaiSekisan, genumCriKind.eExt, genumCriKind.eUser, genumCriKind.ePref, genumCriKind.eSizaiKensetu, genumCriKind.eKikai, genumCriKind.eOther
                        gridGroup3.Styles.EmptyArea.BackColor = SystemColors.Window
                    Case Else
                        gridGroup3.Styles.EmptyArea.BackColor = SystemColors.Control
                End Select

                For g = 1 To glPriceFieldMax
                    gridList.Cols("Price" & g).Visible = (g <= 10)
                Next g

                'グリッドフィールドヘッダー名称の書き込み
                For g = 1 To 10
                    gridList.Item(0, "Price" & g) = gsPriceName(g - 1)
                Next g

                gridList.Cols("cName").Width = mlColWidthNameNormal
                ' In staff mode only IndexUser shows. Otherwise eSizaiKensetu hides both columns,
                ' eSizaiSekisan shows only Index, and any other kind, such as eUser, shows only
                ' IndexUser.
                If gbStaffMode = True Then
                    gridList.Cols("Index").Visible = False
                    gridList.Cols("IndexUser").Visible = True
                Else
                    If eKind = genumCriKind.eSizaiKensetu Then
                        gridList.Cols("Index").Visible = False
                        gridList.Cols("IndexUser").Visible = False
                    Else
                        gridList.Cols("Index").Visible = (eKind = genumCriKind.eSizaiSekisan)
                        gridList.Cols("IndexUser").Visible = (eKind <> genumCriKind.eSizaiSekisan)
                    End If
                End If
                gridList.Cols("HC").Visible = False
                gridList.Cols("HCDisplay").Visible = False
                gridList.Cols("cStand").Visible = True
                gridList.Cols("県Code").Visible = False
                gridList.Cols("Extra1").Visible = False
                gridList.Cols("Extra2").Visible = False
                gridList.Cols("ChangeCode").Visible = gbStaffMode
                gridList.Cols("PriceDay").Visible = gbStaffMode

        End Select

        ' The same four kinds, ePref, ePack, eSizaiKensetu and eWoodKensetu, disable adding,
        ' deleting, copying, cutting and pasting lines.
        frmMain.mnuEditLineAdd.Enabled = Not (eKind = genumCriKind.ePref Or eKind = genumCriKind.ePack Or eKind = genumCriKind.eSizaiKensetu Or eKind = genumCriKind.eWoodKensetu)
        frmMain.mnuEditLineDel.Enabled = Not (eKind = genumCriKind.ePref Or eKind = genumCriKind.ePack Or eKind = genumCriKind.eSizaiKensetu Or eKind = genumCriKind.eWoodKensetu)
        frmMain.mnuEditLineCopy.Enabled = Not (eKind = genumCriKind.ePref Or eKind = genumCriKind.ePack Or eKind = genumCriKind.eSizaiKensetu Or eKind = genumCriKind.eWoodKensetu)
        frmMain.mnuEditLineCut.Enabled = Not (eKind = genumCriKind.ePref Or eKind = genumCriKind.ePack Or eKind = genumCriKind.eSizaiKensetu Or eKind = genumCriKind.eWoodKensetu)
        ' Not binds tighter than And, so paste needs both an allowed kind and a True result from
        ' IsEnabledLinePut. Because And does not short-circuit, IsEnabledLinePut is called for
        ' every kind.
        frmMain.mnuEditLinePut.Enabled = Not (eKind = genumCriKind.ePref Or eKind = genumCriKind.ePack Or eKind = genumCriKind.eSizaiKensetu Or eKind = genumCriKind.eWoodKensetu) And frmMain.IsEnabledLinePut()
        frmMain.mnuEditFind.Enabled = Not (eKind = genumCriKind.ePack)
        ' Copying and moving to another index are also disabled for eWoodStand, and row numbering
        ' is disabled for eWood as well.
        frmMain.mnuEditCopyOtherIndex.Enabled = Not (eKind = genumCriKind.eWoodStand Or eKind = genumCriKind.ePref Or eKind = genumCriKind.ePack Or eKind = genumCriKind.eSizaiKensetu Or eKind = genumCriKind.eWoodKensetu)
        frmMain.mnuEditMoveOtherIndex.Enabled = Not (eKind = genumCriKind.eWoodStand Or eKind = genumCriKind.ePref Or eKind = genumCriKind.ePack Or eKind = genumCriKind.eSizaiKensetu Or eKind = genumCriKind.eWoodKensetu)
        frmMain.mnuEditRowNumber.Enabled = Not (eKind = genumCriKind.eWood Or eKind = genumCriKind.eWoodKensetu Or eKind = genumCriKind.eWoodStand Or eKind = genumCriKind.ePref Or eKind = genumCriKind.ePack Or eKind = genumCriKind.eSizaiKensetu Or eKind = genumCriKind.eWoodKensetu)
        frmMain.mnuEditUniform.Enabled = Not (eKind = genumCriKind.eWoodStand Or eKind = genumCriKind.ePref Or eKind = genumCriKind.ePack)
        frmMain.mnuEditPriceName.Enabled = Not (eKind = genumCriKind.ePref Or eKind = genumCriKind.ePack)
        ' Find and import are disabled only for ePack, on both the menu and the toolbar.
        frmMain.mnuEditImport.Enabled = Not (eKind = genumCriKind.ePack)

        ' Toolbar Add and Del follow the same four-kind test as the line-editing menu items.
        frmMain.tlb.Items("tlbButtonAdd").Enabled = Not (eKind = genumCriKind.ePref Or eKind = genumCriKind.ePack Or eKind = genumCriKind.eSizaiKensetu Or eKind = genumCriKind.eWoodKensetu)
        frmMain.tlb.Items("tlbButtonDel").Enabled = Not (eKind = genumCriKind.ePref Or eKind = genumCriKind.ePack Or eKind = genumCriKind.eSizaiKensetu Or eKind = genumCriKind.eWoodKensetu)
        ' This button is disabled for eWoodStand and ePref only, while the Uniform menu item is
        ' also disabled for ePack.
        frmMain.tlb.Items("tlbButtonUniform").Enabled = Not (eKind = genumCriKind.eWoodStand Or eKind = genumCriKind.ePref)
        frmMain.tlb.Items("tlbButtonFind").Enabled = Not (eKind = genumCriKind.ePack)
        frmMain.tlb.Items("tlbButtonImport").Enabled = Not (eKind = genumCriKind.ePack)

        ' Every branch gives alternate rows the Window color, so they look the same as ordinary
        ' rows.
        Select Case eKind
            Case genumCriKind.eUser
                gridGroup1.Styles.Alternate.BackColor = SystemColors.Window
                gridGroup2.Styles.Alternate.BackColor = SystemColors.Window
                gridGroup3.Styles.Alternate.BackColor = SystemColors.Window
                gridGroup1.Styles.Editor.BackColor = System.Drawing.SystemColors.Window
                gridGroup2.Styles.Editor.BackColor = System.Drawing.SystemColors.Window
                gridGroup3.Styles.Editor.BackColor = System.Drawing.SystemColors.Window
                gridGroup1.Styles.Editor.ForeColor = System.Drawing.SystemColors.WindowText
                gridGroup2.Styles.Editor.ForeColor = System.Drawing.SystemColors.WindowText
                gridGroup3.Styles.Editor.ForeColor = System.Drawing.SystemColors.WindowText

                ' eUser is the only kind that makes all three group grids editable, and this
                ' branch leaves ImeMode as it was before the call.
                gridGroup1.AllowEditing = True
                gridGroup2.AllowEditing = True
                gridGroup3.AllowEditing = True

            Case genumCriKind.ePref
                gridGroup1.Styles.Alternate.BackColor = SystemColors.Window
                gridGroup2.Styles.Alternate.BackColor = SystemColors.Window
                gridGroup3.Styles.Alternate.BackColor = SystemColors.Window

                gridGroup1.AllowEditing = False
                gridGroup2.AllowEditing = False
                ' For ePref only group 3 can be edited, and only when its ComboList is exactly
                ' "...".
                If gridGroup3.ComboList = "..." Then
                    gridGroup3.AllowEditing = True
                Else
                    gridGroup3.AllowEditing = False
                End If
                gridGroup1.ImeMode = Windows.Forms.ImeMode.Off
                gridGroup2.ImeMode = Windows.Forms.ImeMode.Off
                gridGroup3.ImeMode = Windows.Forms.ImeMode.Off

            Case Else
                gridGroup1.Styles.Alternate.BackColor = SystemColors.Window
                gridGroup2.Styles.Alternate.BackColor = SystemColors.Window
                gridGroup3.Styles.Alternate.BackColor = SystemColors.Window

                ' All remaining kinds make the group grids read-only and turn IME input off.
                gridGroup1.AllowEditing = False
                gridGroup2.AllowEditing = False
                gridGroup3.AllowEditing = False
                gridGroup1.ImeMode = Windows.Forms.ImeMode.Off
                gridGroup2.ImeMode = Windows.Forms.ImeMode.Off
                gridGroup3.ImeMode = Windows.Forms.ImeMode.Off

        End Select

        ' The kind is stored only after the form has been reconfigured, and it is stored even when
        ' some step failed.
        geCriKind = eKind
        ' Errors are shown only in staff mode; in either case Err is cleared, so the next call
        ' starts with no pending error.
        If Err.Number <> 0 Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "ChangeKind")
            End If
            Err.Clear()
        End If
    End Sub

End Class
