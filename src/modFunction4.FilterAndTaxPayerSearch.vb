' Provides the tax-return grid helpers: a GSTIN check-digit test that defers to a shared library
' object, removal of column filters from a category block of a grid with row order restored
' afterwards, e-return setup writes for each GST switch grid, and filling of a supplier or
' customer list grid from a key/value search result. RemoveFilter rebuilds the condition grid on
' frmfbt and then either reapplies the remaining conditions or re-sorts the block.
' FilltoSearchTaxPayerGrid updates or appends one list row per GSTIN and recalculates each row's
' formulas. It then hands the grid state to the name-blank procedure.
Partial Module modFunction4
    Public Function Validate_CheckDigit(ByVal NonEcomGstin As String)    'Changed On 21012017 
        On Error GoTo errhead

        Return CommonObj.Validate_CheckDigit_fromDll(NonEcomGstin)

errhead:
        ' Any error in the library call makes the function report True, so a failed check never
        ' rejects the input; the error is still logged.
        Validate_CheckDigit = True    'Changed On 25052017 
        msglog(Err.Description & Space(10) & "Validate_CheckDigit", False, True)
    End Function


    ''' <summary>
    ''' Restores the category block's hidden rows and drops filter conditions from frmfbt.MsfgCond.
    ''' It then either reapplies the remaining conditions to the block or, when none remain,
    ''' re-sorts the block by its reconcile or primary-key settings.
    ''' </summary>
    Public Sub RemoveFilter(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal RemoveAll As Boolean = False, Optional ByVal RemovePredefined As Boolean = False)
        On Error GoTo errhead
        Dim catgval As String
        Dim idx1 As Integer
        Dim idx2 As Integer
        Dim arrsortcolumn() As String
        Dim intLastdtlID As Integer
        Dim reApplyFilter As Boolean = False
        Dim sortcolname As String
        Dim splstartrw As Integer
        Dim redrawmsfg As Boolean

        redrawmsfg = msfg.Redraw

        'changes on 25072014 give a check that if any formula or detail not processed then not allow to remove filter
        If ShowFilter(msfg) = False Then
            Exit Sub
        End If
        'find the category of the filter
        catgval = GetFlexRowCategories(msfg, 0, msfg.Rows - 1, "")
            ' An empty result means no category was found, and a ";" means the grid's rows span
            ' several categories; both cases leave without changing anything.
            If catgval = "" Or InStr(1, catgval, ";") > 0 Then
            Exit Sub
        End If

            If Not frmfbt.sinputvalidations(msfg) Then
            Exit Sub
        End If
        frmfbt.makeinvisible()
        ' Redraw is switched off only after all early exits, so the normal end and the error
        ' handler are the only places that must restore it.
        msfg.Redraw = False
        splstartrw = searchforcategory(msfg, catgval, 0, 1, "")

        'find from-index
        idx1 = splstartrw
        ' Walks down from the first row of the category and unhides each zero-height row until
        ' column 14 changes. For example, if rows 5 to 9 belong to the category and row 10 does
        ' not, idx1 ends at 10 and idx2 becomes 9.
        For idx1 = splstartrw To msfg.Rows - 1
            If Trim(msfg.get_TextMatrix(idx1, 14)) <> catgval Then
                Exit For
            End If
            If msfg.get_RowHeight(idx1) = 0 Then
                msfg.set_RowHeight(idx1, rowheight)
            End If
        Next idx1
        idx2 = idx1 - 1

        'changes on 25072014 if the last row is invisible change the flg_balrw to the second last row that will be from-row
        If idx2 > splstartrw Then
            ' When the block has more than one row and its last row has no input, that row is left
            ' out of the range that is refiltered or re-sorted.
            If Flex_row_hasInput(msfg, idx2, False) = False Then
                idx2 = idx2 - 1
            End If
        End If
        If RemovePredefined Then
            frmfbt.MsfgCond.Rows = 0
        Else
            If RemoveAll Then
                'remove all
                For idx1 = frmfbt.MsfgCond.Rows - 1 To 1 Step -1
                    If frmfbt.MsfgCond.get_TextMatrix(idx1, 7) = "1" Then
                        frmfbt.MsfgCond.RemoveItem(idx1)
                    End If
                Next idx1
            Else
                'remove filter on the selected column only
                For idx1 = frmfbt.MsfgCond.Rows - 1 To 1 Step -1
                    ' Column 4 holds the grid column that a condition applies to. It is compared
                    ' numerically with the grid's current column.
                    If Val(frmfbt.MsfgCond.get_TextMatrix(idx1, 4)) = msfg.Col And frmfbt.MsfgCond.get_TextMatrix(idx1, 7) = "1" Then
                        frmfbt.MsfgCond.RemoveItem(idx1)
                    End If
                Next idx1
            End If

            ' If the last remaining row is an unflagged row that is not ")", a ")" row is appended
            ' so the condition list still ends with a closing parenthesis.
            If frmfbt.MsfgCond.Rows > 1 Then
                If frmfbt.MsfgCond.get_TextMatrix(frmfbt.MsfgCond.Rows - 1, 7) = "" Then
                    If frmfbt.MsfgCond.get_TextMatrix(frmfbt.MsfgCond.Rows - 1, 0) <> ")" Then
                        frmfbt.MsfgCond.AddItem("")
                        frmfbt.MsfgCond.set_TextMatrix(frmfbt.MsfgCond.Rows - 1, 0, ")")
                    End If
                End If
            End If
        End If

        'bring back the rows to model
        If frmfbt.MsfgCond.Rows > 1 Then
            ' Any row beyond row 0 means conditions remain, and these are reapplied over
            ' splstartrw to idx2.
            Call ApplyFilter_VisibleRws(idx2, splstartrw, 1, msfg, frmfbt.MsfgCond, Nothing, Nothing, False)
        Else
            ' With no conditions left, rows are put back in order. Reconcile tables that have a
            ' reconcile button sort on column 6 followed by the TABLESORTCOLS setting, for example
            ' "6,colA".
            If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg.get_TextMatrix(0, 27)), "RECONCILE_TBL", 0))) = "YES" And UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg.get_TextMatrix(0, 27)), "RECONCILE_BTN", 0))) = "YES" Then    'changes on 15102013
                sortcolname = (getSpaceColSpecialStringValues(msfg.get_TextMatrix(0, 27), "TABLESORTCOLS", 0))   'shifted here on 12092013
                ' Columns 11 and 15 are read from the row just after the block, which is why idx2
                ' must point at the block's last row.
                Call GST_Reconcile_SortRows(msfg, splstartrw, idx2, CStr(6) & "," & sortcolname, 7, Trim(msfg.get_TextMatrix(idx2 + 1, 11)), Trim(msfg.get_TextMatrix(idx2 + 1, 15)), False, False, 0, False, Nothing, 0, Nothing, "", False)
                reApplyFilter = True
            ElseIf InStr(1, msfg.get_TextMatrix(0, 27), "$%PRIMARYKEY$%", CompareMethod.Text) > 0 Then
                ' For a primary key setting such as "!3;5", the "!" marks are removed and only the
                ' first ";" entry, "3", is used as the sort column.
                sortcolname = getSpaceColSpecialStringValues(Trim(msfg.get_TextMatrix(0, 27)), "PRIMARYKEY", 0)
                If InStr(1, sortcolname, "!") > 0 Then
                    sortcolname = Replace(sortcolname, "!", "")
                End If
                arrsortcolumn = Split(sortcolname, ";")
                If sortcolname = "" Then
                    intLastdtlID = -1
                Else
                    intLastdtlID = UBound(arrsortcolumn)
                End If
                sortcolname = ""
                sortcolname = arrsortcolumn(LBound(arrsortcolumn))
                Call GST_Reconcile_SortRows(msfg, splstartrw, idx2, sortcolname, 7, Trim(msfg.get_TextMatrix(idx2 + 1, 11)), Trim(msfg.get_TextMatrix(idx2 + 1, 15)), False, False, 0, False, Nothing, 0, Nothing, "", False)
                reApplyFilter = True
            End If
        End If
        ' Renumbering, expanding and moving the input box happen only after a re-sort. The reapply
        ' path does not run them.
        If reApplyFilter = True Then
            Call renumber_flex_rows(msfg, splstartrw, False)
            Call ExpandAllShrinkedRowsCols(msfg)
            Call nextinputbox(msfg, frmfbt.txtinput, 0, 0, False, False, False)
        End If
        Erase arrsortcolumn
        msfg.Redraw = redrawmsfg
        Exit Sub
errhead:
        msfg.Redraw = redrawmsfg
        msglog(Err.Description & Space(10) & "RemoveFilter", False, True)
    End Sub
    ''' <summary>
    ''' Calls onchange late-bound on whatever object is passed. Any error is swallowed without
    ''' logging.
    ''' </summary>
    Public Sub On_ChangeEvent(ByVal mydocumet As Object)
        On Error GoTo ers
        mydocumet.onchange()
        Exit Sub
ers:
    End Sub
    ''' <summary>
    ''' Scans msfg1 from row 20 for column 17 values of the form "GST+n". For each one it writes
    ''' both the GSTR1 and GSTR3B setup using switch grid MSFGsw(n).
    ''' </summary>
    Public Sub VC_EreturnStp_BasdOnStats()
        On Error GoTo ers
        Dim idx As Integer
        Dim vrtn As Integer
        Dim cellsval As String
        For idx = 20 To frmmain.msfg1.Rows - 1
            cellsval = frmmain.msfg1.get_TextMatrix(idx, 17)
            If InStr(1, cellsval, "+") > 0 Then
                If UCase(Trim(Mid(cellsval, 1, InStr(1, cellsval, "+") - 1))) = "GST" Then
                    ' For "GST+3", vrtn is 3. A non-numeric suffix raises an error, which ends the
                    ' whole scan at ers.
                    vrtn = CShort(Mid(cellsval, InStr(1, cellsval, "+") + 1))
                    Call WRITEEreturnStp_BasdOnStats("GSTR1", frmmain.MSFGsw(vrtn), vrtn)
                    Call WRITEEreturnStp_BasdOnStats("GSTR3B", frmmain.MSFGsw(vrtn), vrtn)
                End If
            End If
        Next
        Exit Sub
ers:
        msglog(Err.Description & Space(10) & "VC_EreturnStp_BasdOnStats", False, True)
    End Sub
    ''' <summary>
    ''' TaxPayerList is a key/value string read through getArgColVal. GSTN_LIST names the GSTINs,
    ''' and each GSTIN is itself a key whose value is the trade name, optionally followed by
    ''' "&lt;%SEP%&gt;" and a legal name.
    ''' </summary>
    Public Sub FilltoSearchTaxPayerGrid(ByVal TaxPayerList As String, Optional ByVal customerlist As Boolean = False)
        On Error GoTo Err_part
        Dim arr() As String
        Dim ucnt As Integer
        Dim flag As Boolean
        Dim vfldnamestr As String
        Dim Pos1 As String
        Dim vsetvalue As String
        Dim idx As Integer
        Dim ubnd As Integer
        Dim currow As Integer
        Dim align As Boolean
        Dim GstinOld As String
        Dim GstinOldPosLocal As Integer
        Dim arrGstinOld() As String
        Dim LegalName As String
        Dim LegalNamePosLocal As Integer
        Dim TradeName As String
        Dim TradeNamePosLocal As Integer
        Dim UbndGstinOld As Integer
        Dim startlegal As Integer
        Dim startcustomer As Integer    'added for retrn stat
        Dim flgsoloInvalid As Boolean
        Dim actrowsel As Integer
        Dim IsMass_updation As Boolean
        Dim reupdate_case As Boolean
        Dim vsupList As Object
        Dim vrwidx As Integer
        Dim startrow As Integer
        Dim GstinColIdxinGrid As Integer
        Dim prvrowsel As Integer
        Dim prvflgExcelImport As Byte

        vfldnamestr = "GRIDARRIND"
        Pos1 = getArgColVal(vfldnamestr, TaxPayerList)
        If IsFormLoaded("frmfbt", "") Then
            If frmfbt.fragetimport.Visible = True Then
                frmfbt.fragetimport.Visible = False
            End If
        End If

        vsupList = Nothing
        ' Returns the list grid and its column and row positions by reference. Nothing is changed
        ' when no grid is returned.
        Call ReturnSuplierListGrid(vsupList, actrowsel, currow, TradeNamePosLocal, GstinColIdxinGrid, customerlist, False, startlegal, startcustomer)
        ' The starting row reported by the lookup is kept as the first row to search for an
        ' existing GSTIN. actrowsel is then reused as the insertion point for new rows.
        startrow = actrowsel

        If IsNothing(vsupList) = False Then
            actrowsel = currow

            ' Message boxes are suppressed while rows are filled. The previous flag value is
            ' restored on both normal exits from this block.
            prvflgExcelImport = flgExcelImport
            flgExcelImport = 0  'suppressing msgbozes

            vfldnamestr = "GSTN_LIST"
            Pos1 = getArgColVal(vfldnamestr, TaxPayerList)
            If Trim(Pos1) = "" Then
                flgExcelImport = prvflgExcelImport
                Exit Sub
            End If

            vfldnamestr = "ISMASS"
            If UCase(getArgColVal(vfldnamestr, TaxPayerList)) = "YES" Then
                IsMass_updation = True
            End If


            vfldnamestr = "IS_REUPDATE_CASE"    'changes on 18022016
            If UCase(getArgColVal(vfldnamestr, TaxPayerList)) = "YES" Then
                reupdate_case = True
            End If

            arr = Split(Pos1, ",")
            If Pos1 = "" Then
                ucnt = -1
            Else
                ucnt = UBound(arr)   'taking no.of gstin numbers in selection
            End If

            vfldnamestr = "CUR_ROW"
            ' CUR_ROW from the search result replaces the row reported by the lookup and is passed
            ' on to the name-blank procedure.
            currow = Val(getArgColVal(vfldnamestr, TaxPayerList))

            prvrowsel = filemodule.rowsel
            For idx = LBound(arr) To ucnt

                vsetvalue = ""
                GstinOld = ""

                'changes done on 17072013
                vsetvalue = getArgColVal(arr(idx), TaxPayerList)

                ' The first part becomes the trade name and the second is written to the legal
                ' name column. Because a separator was found, index 1 exists.
                If InStr(1, vsetvalue, "<%SEP%>", CompareMethod.Text) > 0 Then
                    arrGstinOld = Split(vsetvalue, "<%SEP%>")
                    If vsetvalue = "" Then
                        UbndGstinOld = -1
                    Else
                        UbndGstinOld = UBound(arrGstinOld)   'taking no.of gstin numbers in selection
                    End If

                    vsetvalue = arrGstinOld(0)
                    GstinOld = arrGstinOld(1)

                End If
                '============================================

                If vsetvalue <> "" And UCase(Trim(vsetvalue)) <> "INVALID GSTIN/UIN" Then
                    align = True
                    For vrwidx = startrow To vsupList.rows - 1
                        ' GSTINs are matched in upper case with all spaces removed, so "27ab cd"
                        ' matches "27ABCD".
                        If Replace(UCase(Trim(vsupList.get_TextMatrix(vrwidx, GstinColIdxinGrid))), " ", "") = Replace(UCase(Trim(arr(idx))), " ", "") Then
                            vsupList.set_TextMatrix(vrwidx, TradeNamePosLocal, replaceHTMLtoNormal(vsetvalue))
                            If customerlist = True Then

                                ' A value of -1 means the list has no such column.
                                If startlegal <> -1 Then 'added if condition as for blank fields it is not set as nothing, which is true for -1 value too
                                    vsupList.set_TextMatrix(vrwidx, startlegal, replaceHTMLtoNormal(GstinOld))    'on 22072013
                                End If

                                If startcustomer <> -1 Then 'added if condition as for blank fields it is not set as nothing, which is true for -1 value too
                                    vsupList.set_TextMatrix(vrwidx, startcustomer, arr(idx))
                                End If
                            End If
                            filemodule.rowsel = vrwidx
                            Call processformula(vsupList, vrwidx, True, False, False, False, False, False, "", 0)
                            align = False
                            Exit For
                        End If
                    Next
                    ' When no existing row matches, a row is added at actrowsel. actrowsel is then
                    ' advanced so the next new GSTIN lands below it.
                    If align = True Then
                        filemodule.rowsel = actrowsel
                        Call addrow(vsupList, 0, False, False, False)
                        filemodule.rowsel = filemodule.rowsel + 1
                        vsupList.set_TextMatrix(actrowsel, GstinColIdxinGrid, arr(idx))
                        vsupList.set_TextMatrix(actrowsel, TradeNamePosLocal, replaceHTMLtoNormal(vsetvalue))
                        If customerlist = True Then
                            If startlegal <> -1 Then 'added if condition as for blank fields it is not set as nothing, which is true for -1 value too
                                vsupList.set_TextMatrix(actrowsel, startlegal, replaceHTMLtoNormal(GstinOld))
                            End If
                            If startcustomer <> -1 Then
                                vsupList.set_TextMatrix(actrowsel, startcustomer, arr(idx))
                            End If
                        End If
                        filemodule.rowsel = actrowsel
                        Call processformula(vsupList, actrowsel, True, False, False, False, False, False, "", 0) 'added on 17072013
                        actrowsel = actrowsel + 1
                    End If

                ElseIf UCase(Trim(vsetvalue)) = "INVALID GSTIN/UIN" Then
                    flgsoloInvalid = True
                End If

            Next

            ' The shared row selection, moved for each processformula call, is put back to where
            ' it was before the loop.
            filemodule.rowsel = prvrowsel
            flgExcelImport = prvflgExcelImport
            ' Only in a child window, and depending on the GETFRMSUPLST and GETCUSTMRLST settings
            ' in the header row of msfg_fbt, the supplier and/or customer name-blank procedure is
            ' run with the collected flags.
            If inchildwindow = True Then
                If UCase(Trim(getSpaceColSpecialStringValues(Trim(frmfbt.msfg_fbt.get_TextMatrix(0, 27)), "GETFRMSUPLST", 0))) = "YES" Then
                    Call ExecuteFormulaProceForNameBlank(frmfbt.msfg_fbt, False, False, currow, flgsoloInvalid, False, IsMass_updation, reupdate_case)
                End If

                If UCase(Trim(getSpaceColSpecialStringValues(Trim(frmfbt.msfg_fbt.get_TextMatrix(0, 27)), "GETCUSTMRLST", 0))) = "YES" Then
                    Call ExecuteFormulaProceForNameBlank(frmfbt.msfg_fbt, False, True, currow, flgsoloInvalid, False, IsMass_updation, reupdate_case)
                End If
            End If
        End If
        Exit Sub
Err_part:
        Call msglog(Err.Description & Space(10) & "FilltoSearchTaxPayerGrid", False, True)
    End Sub
End Module
