' Imports a pasted worksheet range into the frmTB trial balance. ImportFromxl fills the scratch
' grid msfgMyTemp from the clipboard, flags repeated names and marks single names "Y" or "N" in
' column 5. It then clears the trial balance, reloads the default template and passes each top
' heading to ImportRowUnderHeader. CheckImprtRules treats column 6 of msfgMyTemp as a handled
' marker and column 7 as a message column, where each message is text, "$" and a number, and it
' decides whether the import stands. If the import is rejected, saved copies of the earlier grids
' and settings are put back. AddRowInTb adds rows above the total row and recurses into children,
' giving each one a dotted index.
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Returns True only when the success branch runs. An empty paste, a rejected import or an
    ''' error before that branch leaves the Boolean default of False.
    ''' </summary>
    Public Function ImportFromxl(ByRef xlSH As Object, Optional ByRef xlCopyStartRow As Integer = 1, Optional ByRef XlCopyStartCol As Integer = 1) As Boolean
        On Error GoTo errHandler

        ' Eight columns are used: 0 name, 1 and 2 figures, 3 parent name, 4 the key used to
        ' restore row order, 5 "Y"/"N", 6 handled marker and 7 message.
        msfgMyTemp.Cols = 8

        Dim j As Integer, i As Integer, RowDel As Boolean, trgrid1row As Integer, trgrid2row As Integer
        Dim Vbimportrules As Boolean
        Dim backupTallyTB As Boolean, backupch1F As String, backupch2F As String, backupch15F As String
        Dim InitialTbrows As Integer

        msfgMyTemp.Rows = 0
        ' The clipboard is cleared right after the copy, so a failed import cannot reuse the same
        ' paste.
        CopyFrmClipboardToGrd(ClipBoardText("ImportFromxl", 0, 0), msfgMyTemp, xlSH, 4, xlCopyStartRow, XlCopyStartCol, False)
        My.Computer.Clipboard.Clear()
        ' With no rows there is nothing to check, and the later TextMatrix(0, 6) read would have
        ' no row to read.
        If msfgMyTemp.Rows < 1 Then Exit Function
        msfgMyTemp.Col = 0
        msfgMyTemp.Row = 0
        ' Sorting by name without regard to case puts equal names next to each other, so the scan
        ' below only has to compare neighbouring rows.
        msfgMyTemp.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringNoCaseAscending
        i = 0
        ' This stops at Rows - 2 because each step compares row i with row i + 1.
        While (i <= msfgMyTemp.Rows - 2)
            If msfgMyTemp.get_TextMatrix(i, 0) <> "" Then
                If UCase(Trim(msfgMyTemp.get_TextMatrix(i, 0))) = UCase(Trim(msfgMyTemp.get_TextMatrix(i + 1, 0))) Then
                    RowDel = False
                    ' This looks for a third or later copy of the same name. For a run in rows 4
                    ' to 6, the range 4..6 is recorded and i jumps to the end of the run, so the
                    ' whole run is flagged at once.
                    For j = i + 2 To msfgMyTemp.Rows - 1
                        If UCase(Trim(msfgMyTemp.get_TextMatrix(i + 1, 0))) = UCase(Trim(msfgMyTemp.get_TextMatrix(j, 0))) Then
                            trgrid1row = i
                            trgrid2row = j
                            RowDel = True
                            Vbimportrules = True
                        Else
                            If RowDel Then
                                i = j - 1
                            End If
                            Exit For
                        End If
                    Next
                    If RowDel = False Then
                        ' VB And binds tighter than Or, so this reads as "both rows have no
                        ' figures in columns 1 and 2" Or "both rows have some figure". Either case
                        ' counts as a real duplicate.
                        If (Trim(msfgMyTemp.get_TextMatrix(i, 1)) = "" And Trim(msfgMyTemp.get_TextMatrix(i, 2)) = "" And Trim(msfgMyTemp.get_TextMatrix(i + 1, 1)) = "" And Trim(msfgMyTemp.get_TextMatrix(i + 1, 2)) = "") Or (Trim(msfgMyTemp.get_TextMatrix(i, 1)) <> "" Or Trim(msfgMyTemp.get_TextMatrix(i, 2)) <> "") And (Trim(msfgMyTemp.get_TextMatrix(i + 1, 1)) <> "" Or Trim(msfgMyTemp.get_TextMatrix(i + 1, 2)) <> "") Then
                            msfgMyTemp.set_TextMatrix(i, 7, "Duplicate ledger/group" & Chr(36) & 0)
                            msfgMyTemp.set_TextMatrix(i, 6, 2)
                            msfgMyTemp.set_TextMatrix(i + 1, 7, "Duplicate ledger/group" & Chr(36) & 0)
                            msfgMyTemp.set_TextMatrix(i + 1, 6, 2)
                            Vbimportrules = True
                        Else
                            ' Exactly one row of the pair has figures. For "Cash" with blank
                            ' figures and "Cash" with 500, the blank one gets "Y" and the other
                            ' gets "N". The extra i + 1 skips past the pair.
                            If (msfgMyTemp.get_TextMatrix(i, 1) = "" And msfgMyTemp.get_TextMatrix(i, 2) = "") Then
                                msfgMyTemp.set_TextMatrix(i, 5, "Y")
                                msfgMyTemp.set_TextMatrix(i + 1, 5, "N")
                                i = i + 1
                            Else
                                msfgMyTemp.set_TextMatrix(i, 5, "N")
                                msfgMyTemp.set_TextMatrix(i + 1, 5, "Y")
                                i = i + 1
                            End If
                        End If
                    Else
                        For j = trgrid1row To trgrid2row
                            msfgMyTemp.set_TextMatrix(j, 7, "Duplicate ledger/group" & Chr(36) & 0)
                            msfgMyTemp.set_TextMatrix(j, 6, 2)
                        Next
                    End If
                End If
            End If
            i = i + 1
        End While
        ' Names that appear only once and are not yet flagged get their "Y"/"N" mark only when
        ' searchInGrid finds them in msfgDefaultTbt, that is, when it returns something other than
        ' -1.
        For i = 0 To msfgMyTemp.Rows - 1
            If Trim(msfgMyTemp.get_TextMatrix(i, 6)) = "" And Trim(msfgMyTemp.get_TextMatrix(i, 5)) = "" Then
                j = searchInGrid(msfgDefaultTbt, msfgMyTemp.get_TextMatrix(i, 0), 27, "Y", False, 8, -1, "")
                If j <> -1 Then
                    If (Trim(msfgMyTemp.get_TextMatrix(i, 1)) = "" And Trim(msfgMyTemp.get_TextMatrix(i, 2)) = "") Then
                        msfgMyTemp.set_TextMatrix(i, 5, "Y")
                    Else
                        msfgMyTemp.set_TextMatrix(i, 5, "N")
                    End If
                End If
            End If
        Next
        ' Puts the rows back into the numeric order of column 4, undoing the sort by name.
        msfgMyTemp.Col = 4
        msfgMyTemp.Row = 0
        msfgMyTemp.RowSel = msfgMyTemp.Rows - 1
        msfgMyTemp.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending

        ' The current trial balance is saved, and these cells of frmmain.msfg1 are kept, before
        ' anything is deleted, so a rejected import can restore them.
        SaveTrialBal(0)

        backupTallyTB = TallyTB
        backupch1F = frmmain.msfg1.get_TextMatrix(1, 15)
        backupch2F = frmmain.msfg1.get_TextMatrix(1, 19)
        backupch15F = frmmain.msfg1.get_TextMatrix(1, 20)

        Dim ch27F As String
        ch27F = frmmain.msfg1.get_TextMatrix(1, 27)

        ' From here on the trial balance is rebuilt from the template, so every exit must either
        ' finish the import or restore the saved state.
        delTrialBal(True, False, False)

        msfgroundoff.Rows = 0
        msfgroundoff.Cols = 2
        ShiftRow = 0
        ShiftIndex = ""
        Dim strAutoInsrGrp As String, strAutoInsrLdgr As String
        ' The captions of the auto-insert menus are captured now. On rejection they decide how the
        ' view is restored.
        strAutoInsrGrp = mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text
        strAutoInsrLdgr = mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text

        LoadTrailBalTemplate(curdir1 & "\trialBal\Defaulttbt.txt", True, True, False, False)
        ' The template rows end one above its total row. This bound limits the parent search in
        ' CheckImprtRules and is passed to every import call.
        InitialTbrows = FindTotalRowInTB(MSFgTrialBal) - 1
        ' The heading text depends on the layout, while the heading indexes 3 to 6 stay the same
        ' in both layouts.
        If Not IsTBvertical() Then
            ImportRowUnderHeader("ASSETS", 3, InitialTbrows)
            ImportRowUnderHeader("LIABILITIES", 4, InitialTbrows)
        Else
            ImportRowUnderHeader("Assets", 3, InitialTbrows)
            ImportRowUnderHeader("Equity and Liabilities", 4, InitialTbrows)
        End If
        ImportRowUnderHeader("INCOME", 5, InitialTbrows)
        ImportRowUnderHeader("EXPENSES", 6, InitialTbrows)

        ' VB Or does not short-circuit, so CheckImprtRules always runs and writes its messages,
        ' even when duplicates were already found.
        If CheckImprtRules(msfgMyTemp, InitialTbrows) = False Or Vbimportrules = True Then

            TallyTB = backupTallyTB
            frmmain.msfg1.set_TextMatrix(1, 15, backupch1F)
            frmmain.msfg1.set_TextMatrix(1, 19, backupch2F)
            frmmain.msfg1.set_TextMatrix(1, 20, backupch15F)

            frmmain.msfg1.set_TextMatrix(1, 27, ch27F)

            SetTallyManualTBCaption()
            ' Grid 0 of GrdTrBalMain holds the saved trial balance and grid 1 holds the closing
            ' entries. Each is copied back cell by cell, but only when it has rows.
            If MDIItax.GrdTrBalMain(0).Rows <> 0 Then
                MSFgTrialBal.Rows = 0
                MSFgTrialBal.Rows = MDIItax.GrdTrBalMain(0).Rows
                For j = 0 To MDIItax.GrdTrBalMain(0).Rows - 1
                    For i = 0 To MDIItax.GrdTrBalMain(0).Cols - 1
                        MSFgTrialBal.set_TextMatrix(j, i, MDIItax.GrdTrBalMain(0).get_TextMatrix(j, i))
                    Next
                Next
            End If
            If MDIItax.GrdTrBalMain(1).Rows <> 0 Then
                MsfgClosingEntry.Rows = MDIItax.GrdTrBalMain(1).Rows
                MsfgClosingEntry.Cols = MDIItax.GrdTrBalMain(1).Cols
                For i = 0 To MDIItax.GrdTrBalMain(1).Rows - 1
                    For j = 0 To MDIItax.GrdTrBalMain(1).Cols - 1
                        MsfgClosingEntry.set_TextMatrix(i, j, MDIItax.GrdTrBalMain(1).get_TextMatrix(i, j))
                    Next
                Next
            End If
            ' The view is restored to match the captured auto-insert mode: blank groups, blank
            ' ledgers or a plain view of all rows.
            If strAutoInsrGrp = RemoveBlnkGrp_Cap Then
                mnuGrp_Click()
                mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = RemoveBlnkGrp_Cap
            ElseIf strAutoInsrLdgr = RemoveBlnkLedg_Cap Then
                mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = RemoveBlnkLedg_Cap
                mnuviewall_Click()
            Else
                mnuviewall_Click()
            End If
            ImportFromxl = False
        Else
            ' The success path re-sorts by index, then rebuilds the tree, the mappings, the
            ' round-off and the totals in that order, because the totals come last and are based
            ' on the rounded figures.
            SortBasedOnIndx()

            UpdateTreeView(MSFgTrialBal, 8, 0, False)
            RestoreSavedMapping(False, True)
            DefaultMaping()
            trial_msfgroundoff(MSFgTrialBal, RoundOffToRs, False)
            trailbal_total(MSFgTrialBal, False)

            ' The result is set before the menu handler runs. An error after this point still
            ' returns True.
            ImportFromxl = True
            mnuviewall_Click()
            mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = InsertBlnkGrp_Cap
            mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = InsertBlnkLedg_Cap
        End If

        ' Both branches share this tail, so the view settings and colouring are reset whether or
        ' not the import was accepted.
        ProcessHideFormula(MSFgTrialBal)

        ' reset hide tree-view to future test
        mnuTbViewArray(menu_index(mnuTbViewArray, "TREEVIEW")).Text = "Hide &Tree View"
        mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text = ShowPYStr
        colorUnlinked_event("", True)
        trailbal_appearence(0, False)
        MSFgTrialBal.Col = 10
        setMapValue_All_Indx()
        Exit Function
' Errors are logged with the routine name and the function returns whatever result had been set.
errHandler:
        msglog(Err.Description & Space(10) & "ImportFromxl", False, True)
        Exit Function

    End Function
    ''' <summary>
    ''' Returns True unless some row of the grid is still unhandled after all parent lookups. A row
    ''' counts as handled when column 6 reads "1".
    ''' </summary>
    Private Function CheckImprtRules(ByRef MSFGXlGrd As AxwingridCAERPV1.Axwingrid, ByRef InitialTbrows As Integer) As Boolean
        On Error GoTo Errhandler
        CheckImprtRules = True
        Dim i As Integer, j As Integer, searchName As String, searchRatio As Double

        ' Rows that already have a column 6 value, such as the duplicates flagged 2 by the caller,
        ' are skipped here.
        For i = 0 To MSFGXlGrd.Rows - 1
            If MSFGXlGrd.get_TextMatrix(i, 6) = "" Then
                ' A blank row, or a "TOTAL" row with no parent, is marked handled and ignored.
                If (MSFGXlGrd.get_TextMatrix(i, 0) = "" And MSFGXlGrd.get_TextMatrix(i, 3) = "") Then
                    MSFGXlGrd.set_TextMatrix(i, 6, 1)
                    GoTo nextRecord
                ElseIf (Trim(UCase(MSFGXlGrd.get_TextMatrix(i, 0))) = "TOTAL" And MSFGXlGrd.get_TextMatrix(i, 3) = "") Then
                    MSFGXlGrd.set_TextMatrix(i, 6, 1)
                    GoTo nextRecord
                End If
                If MSFGXlGrd.get_TextMatrix(i, 0) <> "" Then
                    '''Selection of Parent Column values in oredr of Template
                    searchName = ""
                    searchRatio = 0
                    ' When MtchNameInTmplteGrd returns False, the row's parent name in column 3 is
                    ' searched among the template rows. Only rows with "Y" in column 18 can act as
                    ' parents.
                    If MtchNameInTmplteGrd(MSFGXlGrd, i, searchName, searchRatio, InitialTbrows) = False Then
                        If MSFGXlGrd.get_TextMatrix(i, 3) <> "" Then
                            For j = 8 To InitialTbrows
                                ' A template row that carries an "#ALTNAME$" argument in column 21
                                ' is matched on that alternate name rather than on its column 4
                                ' name.
                                If InStr(1, Trim(MSFgTrialBal.get_TextMatrix(j, 21)), "#ALTNAME$", vbTextCompare) > 0 Then
                                    searchName = "ALTNAME"
                                    If UCase(Trim(getArgColVal(searchName, Trim(MSFgTrialBal.get_TextMatrix(j, 21))))) = UCase(Trim(MSFGXlGrd.get_TextMatrix(i, 3))) And MSFgTrialBal.get_TextMatrix(j, 18) = "Y" Then
                                        ImportRowUnderHeader(MSFgTrialBal.get_TextMatrix(j, 4), MSFgTrialBal.get_TextMatrix(j, 11), InitialTbrows)
                                        Exit For
                                    End If
                                ElseIf UCase(Trim(MSFgTrialBal.get_TextMatrix(j, 4))) = UCase(Trim(MSFGXlGrd.get_TextMatrix(i, 3))) And MSFgTrialBal.get_TextMatrix(j, 18) = "Y" Then
                                    ImportRowUnderHeader(MSFgTrialBal.get_TextMatrix(j, 4), MSFgTrialBal.get_TextMatrix(j, 11), InitialTbrows)
                                    Exit For
                                End If
                            Next
                            ' If column 6 is still blank after the scan, no parent heading took
                            ' the row, so a message with code 3 is stored.
                            If MSFGXlGrd.get_TextMatrix(i, 6) = "" Then
                                MSFGXlGrd.set_TextMatrix(i, 7, "Parent group is not found in the Trial Balance" & Chr(36) & 3)
                            End If
                        Else
                            MSFGXlGrd.set_TextMatrix(i, 7, "Parent column is blank " & Chr(36) & 3)
                        End If
                    End If
                ElseIf MSFGXlGrd.get_TextMatrix(i, 3) <> "" Then
                    MSFGXlGrd.set_TextMatrix(i, 7, "Name column is empty" & Chr(36) & 0)
                End If
            End If
nextRecord:
        Next

        ' After an ascending numeric sort on column 6, row 0 holds the lowest value. If it is not
        ' "1", some row is unhandled. Rows marked 2 sort after 1, so they never fail this test.
        msfgMyTemp.Col = 6
        msfgMyTemp.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
        If MSFGXlGrd.get_TextMatrix(0, 6) <> "1" Then
            CheckImprtRules = False
        End If
        ' Restores the column 4 order for the caller's later steps.
        msfgMyTemp.Col = 4
        msfgMyTemp.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending

        Exit Function
Errhandler:
        msglog(Err.Description & Space(10) & "CheckImprtRules", False, True)
    End Function
    Private Sub AddRowInTb(ByRef MSFGXlGrd As AxwingridCAERPV1.Axwingrid, ByVal parentname As String, ByVal ParentIndx As String, ByVal cnt As Integer, ByRef StrtRow As Integer, InitialTbrows As Integer)
        On Error GoTo errHandler
        Dim i As Integer, j As Integer, traverse As String, AcctNatureCode As String
        Dim ratio As Double = 0, AddTbrow2 As Integer
        traverse = ""
        AcctNatureCode = ""
        For i = StrtRow To MSFGXlGrd.Rows - 1
            ' The row is taken only if its parent matches, it is not yet handled and it has a
            ' name.
            If UCase(Trim(MSFGXlGrd.get_TextMatrix(i, 3))) = parentname And Trim(MSFGXlGrd.get_TextMatrix(i, 6)) = "" And Trim(MSFGXlGrd.get_TextMatrix(i, 0)) <> "" Then
                ' Only names for which MtchNameInTmplteGrd returns False are inserted. Column 6 is
                ' set first so the recursion below cannot insert this row again.
                If MtchNameInTmplteGrd(MSFGXlGrd, i, traverse, ratio, InitialTbrows) = False Then
                    MSFGXlGrd.set_TextMatrix(i, 6, 1)
                    MSFGXlGrd.set_TextMatrix(i, 7, "")
                    AddTbrow2 = FindTotalRowInTB(MSFgTrialBal)

                    ' Each new row goes in at the current total row, so rows are added in order
                    ' just above the total.
                    MSFgTrialBal.AddItem("", AddTbrow2)
                    j = AddTbrow2
                    MSFgTrialBal.set_TextMatrix(j, 4, MSFGXlGrd.get_TextMatrix(i, 0))
                    MSFgTrialBal.set_TextMatrix(j, 18, traverse)
                    MSFgTrialBal.set_TextMatrix(j, 11, ParentIndx & "." & cnt)
                    ' A "Y" row is inserted as a possible parent, and its own children are then
                    ' added from row 0 of msfgMyTemp.
                    If traverse = "Y" Then
                        AddRowInTb(msfgMyTemp, UCase(Trim(MSFGXlGrd.get_TextMatrix(i, 0))), ParentIndx & "." & cnt, 1, 0, InitialTbrows)
                    Else
                        If traverse = "N" Then
                            ' A positive ratio is written to column 9. A negative ratio is written
                            ' to column 8 as its absolute value, so -250 becomes 250. Zero writes
                            ' neither column.
                            If ratio > 0 Then
                                MSFgTrialBal.set_TextMatrix(j, 9, ratio)
                            ElseIf ratio < 0 Then
                                MSFgTrialBal.set_TextMatrix(j, 8, Math.Abs(Val(CStr(ratio))))
                            End If
                            filling_msfgroundoff(MSFgTrialBal.get_TextMatrix(j, 8), MSFgTrialBal.get_TextMatrix(j, 9), MSFgTrialBal.get_TextMatrix(j, 11), True, False)
                        End If
                    End If


                    If check_condition_cdbl(3, Mid(Trim(ParentIndx), 1, 1), "EQUAL") Then
                        AcctNatureCode = "A"
                    ElseIf check_condition_cdbl(4, Mid(Trim(ParentIndx), 1, 1), "EQUAL") Then
                        AcctNatureCode = "L"
                    ElseIf check_condition_cdbl(6, Mid(Trim(ParentIndx), 1, 1), "EQUAL") Then
                        AcctNatureCode = "E"
                    ElseIf check_condition_cdbl(5, Mid(Trim(ParentIndx), 1, 1), "EQUAL") Then
                        AcctNatureCode = "I"
                    End If
                    find_nature(AcctNatureCode, j, MSFgTrialBal)
                    ' The number only advances when a row is actually inserted, so sibling numbers
                    ' stay continuous.
                    cnt = cnt + 1
                End If
            End If
        Next
        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "AddRowInTb", False, True)
    End Sub
    ''' <summary>
    ''' Returns the first row whose parent column matches parentname without regard to case, or -1
    ''' when none matches. The return type is not declared, so it is Object.
    ''' </summary>
    Private Function getChildRowInXlGrd(ByRef MSFGXlGrd As AxwingridCAERPV1.Axwingrid, ByRef parentname As String)
        On Error GoTo errHandler
        getChildRowInXlGrd = -1
        Dim i As Integer
        For i = 0 To MSFGXlGrd.Rows - 1
            If UCase(Trim(MSFGXlGrd.get_TextMatrix(i, 3))) = UCase(Trim(parentname)) Then
                getChildRowInXlGrd = i
                Exit Function
            End If
        Next
        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "getChildRowInXlGrd", False, True)
    End Function
End Class
