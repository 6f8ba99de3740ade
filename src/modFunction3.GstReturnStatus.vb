' Routes GST annual-return menu actions, warns about periods whose status is still pending, and
' reads or resets a return's completion state in the form grids. GSTR9Annualreturn first makes
' sure FRMFBT is the active form, then reads a status string from cell (7,31) of frmmain.msfg1. It
' passes that string to show_pending_period_message and then dispatches on the menu tag.
' is_gst_return_completed and is_gstr3b_setoff_or_filedone read column 4 of the row that
' GETRowNum_Group finds in frmfbt.msfg1, while gst_delete_all_subtables walks all rows of a
' return's category. Shared globals such as frow, AvoidIOProcessFormula and the grid's Row are
' changed only briefly and then restored, and errors are logged through msglog with the routine
' name instead of being raised.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports stdole
Imports ADODB
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Partial Module modFunction3
	


    ''' <summary>
    ''' The status key and form label are set only when the caption formula gives "GSTR-9/9C" or
    ''' "GSTR-9A". Otherwise both stay empty, so the pending-period check has nothing to report and
    ''' the summary-export case does nothing.
    ''' </summary>
    Public Sub GSTR9Annualreturn(ByVal MenuTag As String)
        On Error GoTo ErrHandler
        Dim Gstin As String = ""
        Dim gstr_form As String = ""
        ' One simulated Next click is tried. If FRMFBT is still not active after it, the routine
        ' quits without any message.
        If CurActiveForm <> "FRMFBT" Then 'if next is not working for financial year's default click
            frmmain.picNext_Click(Nothing, New System.EventArgs())
            If CurActiveForm <> "FRMFBT" Then Exit Sub
        End If
        Dim GSTR9_form As String = ""
        If get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION")) = "GSTR-9/9C" Then
            GSTR9_form = "GSTR-9/9C"
            Gstin = getSpaceColSpecialStringValues(frmmain.msfg1.get_TextMatrix(7, 31), "GSTR1GETALL")
            gstr_form = "GSTR-1"
        ElseIf get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION")) = "GSTR-9A" Then
            GSTR9_form = "GSTR-9A"
            Gstin = getSpaceColSpecialStringValues(frmmain.msfg1.get_TextMatrix(7, 31), "GSTR4GETALL")
            gstr_form = "GSTR-4"
        End If
        ' This test trims and upper-cases the tag, but Select Case compares MenuTag exactly. So a
        ' tag like " gstr9sum3b" skips the warning and then matches no case.
        If UCase(Trim(MenuTag)) <> "GSTR9SUM3B" Then
            show_pending_period_message(Gstin, gstr_form)
        End If
        Select Case MenuTag
            Case "GSTR9EXCALLDATA" 'Export All GSTRs to Excel
                ' Exporting all months happens only when checkWhetherSWCorrupted returns False.
                If checkWhetherSWCorrupted() = False Then
                    export_gst_allmonths(False)
                End If
            Case "GSTR9EXCSUMRET" 'Export Summary Return & Ledger Details' 
                If UCase(GSTR9_form) = "GSTR-9/9C" Then
                    frmfbt.formGenCommon(2, "FormGSTR9summary")
                ElseIf UCase(GSTR9_form) = "GSTR-9A" Then
                    frmfbt.formGenCommon(2, "FormGSTR9Asummary")
                End If
            Case "GSTR9SUM3B"
                mnuGSTRereturnArr_Click_Event("GSTR9", MenuTag)
        End Select
        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "GSTR9Annualreturn")
    End Sub

    ''' <summary>
    ''' cell_value_str is a "|"-separated list of entries, each holding "#period$" followed by
    ''' comma-separated statuses. A period is collected when its first status is NOTREQUESTED,
    ''' REQUESTED, DOWNLOADED or NOTAVAILABLE. For example, "#Apr$REQUESTED|#May$NOTAVAILABLE"
    ''' yields "Apr, May".
    ''' </summary>
    Public Sub show_pending_period_message(ByRef cell_value_str As String, ByRef gstr_form As String)
        On Error GoTo ErrHandler
        Dim periodic_month_str As String = ""
        If Trim(cell_value_str) <> "" Then
            Dim mntharr() As String = Split(cell_value_str, "|")
            Dim ub As Integer
            If cell_value_str = "" Then
                ub = -1
            Else
                ub = UBound(mntharr)
            End If
            Dim i As Integer
            For i = LBound(mntharr) To ub
                If Trim(mntharr(i)) <> "" Then
                    ' For "#Apr$REQUESTED", k1 is 2 and K2 is 5, so Mid takes 3 characters, "Apr".
                    ' An entry missing "#" or "$" gives a negative length, so Mid raises an error
                    ' that jumps to the handler, and no message is shown.
                    Dim k1 As Integer = InStr(1, mntharr(i), "#") + 1
                    Dim K2 As Integer = InStr(1, mntharr(i), "$")
                    Dim period As String = Mid(mntharr(i), k1, K2 - k1)
                    ' The "|" is appended so that GetOrSetArgValue has a terminator after the last
                    ' status of the entry.
                    Dim status_New As String = Trim(GetOrSetArgValue(mntharr(i) & "|", "#" & period & "$", "|"))
                    Dim statusarr() As String = Split(status_New, ",")
                    Dim ub1 As Integer

                    ' Split of an empty string returns one empty element. So statusarr(0) can
                    ' still be read, and it simply fails the four-status test.
                    If status_New = "" Then
                        ub1 = -1
                    Else
                        ub1 = UBound(statusarr)
                    End If

                    If UCase(Trim(statusarr(0))) = "NOTREQUESTED" Or UCase(Trim(statusarr(0))) = "REQUESTED" Or UCase(Trim(statusarr(0))) = "DOWNLOADED" Or UCase(Trim(statusarr(0))) = "NOTAVAILABLE" Then
                        If Trim(period) <> "" Then
                            If Trim(periodic_month_str) = "" Then
                                periodic_month_str = period
                            Else
                                periodic_month_str = periodic_month_str & ", " & period
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If periodic_month_str <> "" Then
            ' GSTR-4 periods are worded as quarters and all other forms as months. Message 1952
            ' receives three "|"-separated values in the order GST_RET, MONTHS, PERIODICITY.
            If UCase(Trim(gstr_form)) = "GSTR-4" Then
                MsgWelrezo("1952", "GST_RET|MONTHS|PERIODICITY", gstr_form & "|" & periodic_month_str & "|quarters")
            Else
                MsgWelrezo("1952", "GST_RET|MONTHS|PERIODICITY", gstr_form & "|" & periodic_month_str & "|months")
            End If
        End If
        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "show_pending_period_message")
    End Sub

    ''' <summary>
    ''' The result is True only when splitting on "&lt;/option&gt;" (case-insensitive) leaves
    ''' exactly one non-blank piece and Returnindex finds "Select" in the content. For example,
    ''' "&lt;option&gt;Select&lt;/option&gt;" splits into "&lt;option&gt;Select" and "", which
    ''' counts as 1. Empty content counts as 0 and gives False.
    ''' </summary>
    Public Function add_uploadxml_list_reqd(ByRef innerContent As String) As Boolean
        On Error GoTo ErrHandler
        add_uploadxml_list_reqd = False
        Dim i As Integer
        Dim conunt_int As Integer
        Dim optiontextarr() As String = Split(innerContent, "</option>", , CompareMethod.Text)
        Dim ub As Integer
        If innerContent = "" Then
            ub = -1
        Else
            ub = UBound(optiontextarr)
        End If
        For i = LBound(optiontextarr) To UBound(optiontextarr)
            If Trim(optiontextarr(i)) <> "" Then
                conunt_int = conunt_int + 1
            End If
        Next

        If conunt_int = 1 Then
            If Returnindex(innerContent, "Select") > -1 Then
                add_uploadxml_list_reqd = True
            End If
        End If
        Erase optiontextarr
        Exit Function

ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "add_uploadxml_list_reqd")
    End Function

    ''' <summary>
    ''' The result is True whenever val1 starts with "%%FR%%", even for columns 8 to 34 where
    ''' nothing is evaluated. For other columns, the text after the six-character marker is
    ''' evaluated as a formula and written into the cell, and then check_and_make_input runs.
    ''' </summary>
    Public Function if_formula_get_result(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, _
                                      ByVal sRow As Integer, _
                                      ByVal colnum As String, _
                                      ByVal val1 As String, _
                                      ByVal argument_col_str As String) As Boolean
        On Error GoTo ErrHandler
        if_formula_get_result = False
        If Mid(val1, 1, 6) = "%%FR%%" Then 'for getting rid of excel formula set issue
            if_formula_get_result = True
            ' colnum is a String compared with numbers under Option Strict Off, so it is converted
            ' numerically. For example, "5" is evaluated and "20" is skipped.
            If colnum < 8 Or colnum > 34 Then
                Dim str2 As String = Mid(val1, 7)
                ' The global frow is pointed at sRow only while the formula is evaluated, then
                ' restored, so the caller's frow is unchanged.
                Dim save_frow As Integer = frow
                frow = sRow
                str2 = get_result_from_formula(msfg1, str2)
                frow = save_frow
                msfg1.set_TextMatrix(sRow, CInt(colnum), str2)
                check_and_make_input(msfg1, argument_col_str, sRow, CInt(Val(colnum)))
            End If
        End If
        Exit Function

ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "if_formula_get_result")
    End Function

    ''' <summary>
    ''' The routine acts only when the MAKE_INPUT argument is YES and the column lies outside 8 to
    ''' 34. An existing IO cell whose type is not "I" is converted to input, and any other cell goes
    ''' through makeinputfinal.
    ''' </summary>
    Public Sub check_and_make_input(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, _
                                    ByVal arg_str As String, _
                                    ByRef sRow As Integer, _
                                    ByRef colnum As Integer)
        On Error GoTo ErrHandler
        Dim io As String = ""
        If UCase(Trim(getArgColVal("MAKE_INPUT", arg_str))) = "YES" Then
            If colnum < 8 Or colnum > 34 Then
                If IsIOCell(msfg1, sRow, colnum, io, "", "", "", "", "") = True Then
                    If io <> "I" Then
                        ' AvoidIOProcessFormula is forced to 1 only for the duration of the
                        ' conversion, and its previous value is put back afterwards.
                        Dim save_AvoidIOProcessFormula As Integer = AvoidIOProcessFormula
                        AvoidIOProcessFormula = 1
                        convert_IO_Click_event(msfg1, sRow, colnum, "I")
                        AvoidIOProcessFormula = save_AvoidIOProcessFormula
                    End If
                Else
                    makeinputfinal(msfg1, sRow, colnum, "check_and_make_input")
                End If
            End If
        End If
        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "check_and_make_input")
    End Sub

    ''' <summary>
    ''' sInd comes from column 0 of row rw. For the three GST sub-window names, when forced_VC is
    ''' False, rows are scanned from the top for the first one whose column 17 equals sInd.
    ''' flgContinue is only ever set to False here, so callers must initialise it.
    ''' </summary>
    Public Sub vc_gst_check_return_filed_Submitted(ByVal rw As Integer, ByVal frmarr As Integer, _
											ByRef sInd As String, ByVal subwinname As String, _
											ByVal forced_VC As Boolean, ByRef NxtInd As Integer, _
											ByRef flgContinue As Boolean)
        On Error GoTo ErrHandler
        sInd = frmmain.MSFGsw(frmarr).get_TextMatrix(rw, 0)
        If UCase(Trim(subwinname)) = "GST" Or UCase(Trim(subwinname)) = "GSTANNUAL" Or UCase(Trim(subwinname)) = "GSTCOMPOSITION" Then
            If forced_VC = False Then
                For NxtInd = 0 To frmmain.MSFGsw(frmarr).Rows - 1

                    ' The scan ends at the first row whose column 0 contains "+", before that
                    ' row's column 17 is checked. NxtInd is ByRef, so the caller sees where the
                    ' scan stopped, or Rows if nothing matched.
                    If InStr(1, frmmain.MSFGsw(frmarr).get_TextMatrix(NxtInd, 0), "+") > 0 Then
                        Exit Sub
                    End If

                    If frmmain.MSFGsw(frmarr).get_TextMatrix(NxtInd, 17) = sInd Then
                        ' "GST" blocks on either a submitted or a filed return. GSTANNUAL and
                        ' GSTCOMPOSITION block only on a filed one.
                        If UCase(Trim(subwinname)) = "GST" Then
                            If IsGStSubmittedOrFiled(frmmain.MSFGsw(frmarr), "", frmmain.MSFGsw(frmarr).get_TextMatrix(NxtInd, TokenSessionReference), NxtInd, "SUBMITTED_OR_FILED", True) = True Then
                                flgContinue = False
                            End If
                        Else
                            If IsGStSubmittedOrFiled(frmmain.MSFGsw(frmarr), "", frmmain.MSFGsw(frmarr).get_TextMatrix(NxtInd, TokenSessionReference), NxtInd, "FILED", True) = True Then
                                flgContinue = False
                            End If
                        End If
                        Exit For
                    End If
                Next
            End If
        End If
        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "vc_gst_check_return_filed_Submitted")
    End Sub

    ''' <summary>
    ''' The result is True only for a non-Nothing reference. The error handler also returns False.
    ''' </summary>
    Public Function is_object_available(ByRef obj1 As Object) As Boolean
        is_object_available = False
        On Error GoTo ErrHandler
        If obj1 Is Nothing = False Then
            is_object_available = True
        End If
        Exit Function

ErrHandler:
        is_object_available = False
    End Function

    ''' <summary>
    ''' An empty form name, or GST_Software other than 1, returns False. A name without "GSTR"
    ''' (case-insensitive) gets that prefix, so "3B" becomes "GSTR3B". The return counts as
    ''' completed when column 4 reads exactly "Completed", case-sensitively.
    ''' </summary>
    Public Function is_gst_return_completed(ByVal gst_form_name As String, ByVal is_import_case As Boolean) As Boolean
        Dim sRow As Integer
        is_gst_return_completed = False
        On Error GoTo ErrHandler
        If Trim(gst_form_name) = "" Then Exit Function
        If GST_Software <> 1 Then Exit Function

        If IsFormLoaded("frmfbt") Then
            If InStr(1, gst_form_name, "GSTR", CompareMethod.Text) = 0 Then gst_form_name = "GSTR" & gst_form_name
            sRow = -1
            sRow = GETRowNum_Group(gst_form_name)
            If sRow >= 0 Then
                If Trim(frmfbt.msfg1.get_TextMatrix(sRow, 4)) = "Completed" Then
                    is_gst_return_completed = True
                End If
            End If
        End If

        ' In the import case, the fallback is the "<FORM>_RETURN_STATUSES" string in frmmain.msfg1
        ' cell (7,31). If the entry for the current month or annual token is "COMPLETED", the row
        ' is marked Completed and the file status, method and time are stored and saved. True is
        ' returned even when frmfbt is not loaded and nothing was written.
        If is_import_case = True Then
            If is_gst_return_completed = False Then
                Dim GSTR_Filing_3B_STATUS As String = getSpaceColSpecialStringValues(frmmain.msfg1.get_TextMatrix(7, 31), UCase(Trim(gst_form_name)) & "_RETURN_STATUSES")
                If GetOrSetArgValue(GSTR_Filing_3B_STATUS, "#" & UCase(Trim(gst_get_monthname_or_annual())) & "$", "|") = "COMPLETED" Then
                    If IsFormLoaded("frmfbt") Then
                        If sRow >= 0 Then frmfbt.msfg1.set_TextMatrix(sRow, 4, "Completed")
                        SetAndGetGST_EreturnStatus("W", gst_form_name, "FILESTS", "P")
                        SetAndGetGST_EreturnStatus("W", gst_form_name, "METHOD", "WEB")
                        SetAndGetGST_EreturnStatus("W", gst_form_name, "F_DT_TM", Format(Now, "dd-MMM-yyyy HH:mm:ss"))
                        GSTSave()
                    End If
                    Return True
                End If
            End If
        End If

        Exit Function

ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "is_gst_return_completed")
    End Function

    ''' <summary>
    ''' Column 4 is compared case-insensitively here, and "File" is accepted as well as "Completed",
    ''' unlike in is_gst_return_completed.
    ''' </summary>
    Public Function is_gstr3b_setoff_or_filedone() As Boolean
        On Error GoTo ErrHandler
        is_gstr3b_setoff_or_filedone = False
        If GST_Software <> 1 Then Exit Function
        If IsFormLoaded("frmfbt") Then
            Dim sRow As Integer = -1
            sRow = GETRowNum_Group("GSTR3B")
            If sRow >= 0 Then
                If UCase(Trim(frmfbt.msfg1.get_TextMatrix(sRow, 4))) = UCase("Completed") Or UCase(Trim(frmfbt.msfg1.get_TextMatrix(sRow, 4))) = UCase("File") Then
                    Return True
                End If
            End If
        End If
        Exit Function

ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "is_gstr3b_setoff_or_filedone")
    End Function

    ''' <summary>
    ''' The routine finds the return's group row, takes the Category from the DATFILE entry in
    ''' column 27, and locates that category's first row. It then processes consecutive rows while
    ''' their TokenSessionReference column still equals the category, and any blank or missing
    ''' lookup ends the routine early.
    ''' </summary>
    Public Sub gst_delete_all_subtables(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal gst_form_name As String, _
                                        Optional ByVal before_file_stage As Boolean = False, _
                                        Optional ByVal avoid_excelexport As Boolean = False)
        Dim xlexport_outData_done As Boolean
        On Error GoTo ErrHandler
        If Trim(gst_form_name) = "" Then Exit Sub
        If GST_Software <> 1 Then Exit Sub
        If IsFormLoaded("frmfbt") = False Then Exit Sub
        If InStr(1, gst_form_name, "GSTR", CompareMethod.Text) = 0 Then gst_form_name = "GSTR" & gst_form_name
        Dim sRow As Integer = -1

        sRow = GETRowNum_Group(gst_form_name)
        If sRow < 0 Then Exit Sub
        Dim datfile_str As String = getArgColVal("Category", getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(sRow, 27)), "DATFILE"))
        If Trim(datfile_str) = "" Then Exit Sub
        Dim cat_row As Integer = -1
        cat_row = searchforcategory(msfg1, datfile_str, sRow, 0)
        If cat_row < 0 Then Exit Sub
        Dim rowno As Integer
        Dim save_row As Integer = frmfbt.msfg1.Row
        For rowno = cat_row To msfg1.Rows - 1
            If msfg1.get_TextMatrix(rowno, TokenSessionReference) <> datfile_str Then
                Exit For
            End If

            msfg1.set_TextMatrix(rowno, 7, 0)

            ' Outside the before-file stage, LOCKTIME is cleared. PermLOCK is stamped only if it
            ' is absent, so the first permanent-lock time is kept.
            If before_file_stage = False Then
                Dim date_time_str As String
                Dim permlockstring As String
                date_time_str = Trim(getSpaceColSpecialStringValues(msfg1.get_TextMatrix(rowno, 35), "LOCKTIME"))
                If Trim(date_time_str) <> "" Then
                    msfg1.set_TextMatrix(rowno, 35, SetSpaceColSpecialStringValues(msfg1.get_TextMatrix(rowno, 35), "LOCKTIME", ""))
                End If

                permlockstring = Trim(getSpaceColSpecialStringValues(msfg1.get_TextMatrix(rowno, 35), "PermLOCK"))
                If Trim(permlockstring) = "" Then
                    msfg1.set_TextMatrix(rowno, 35, SetSpaceColSpecialStringValues(msfg1.get_TextMatrix(rowno, 35), "PermLOCK", Format(Now, "dd-MMM-yyyy hh:mm:ss tt")))
                End If
            End If

            ' Rows with "+" in column 17 have child subtables. In the before-file stage, unless
            ' avoid_excelexport is set, the deleted rows are exported to Excel at most once per
            ' call. A row marked "$%SW$%" in column 20 qualifies only if
            ' CheckAutocreatedChildSubtbls_dataEntered returns True.
            If InStr(1, msfg1.get_TextMatrix(rowno, 17), "+") > 0 Then
                If avoid_excelexport = False Then
                    If before_file_stage Then
                        If xlexport_outData_done = False Then
                            Dim export_outdata_todone_allowed As Boolean = False
                            If InStr(1, msfg1.get_TextMatrix(rowno, 20), "$%SW$%", CompareMethod.Binary) > 0 Then
                                If CheckAutocreatedChildSubtbls_dataEntered(msfg1, rowno) = True Then
                                    export_outdata_todone_allowed = True
                                End If
                            Else
                                export_outdata_todone_allowed = True
                            End If

                            If export_outdata_todone_allowed Then
                                export_delrows_toexcel(gst_form_name, sRow)
                                xlexport_outData_done = True
                            End If
                        End If
                    End If
                End If

                ' common_del_child reads the globals rowselsub and colselsub, so they are set
                ' first. colselsub is the text after the last comma, so "3,12" gives "12", and a
                ' value with no comma is used whole.
                rowselsub = rowno
                colselsub = Mid(msfg1.get_TextMatrix(rowno, TokenRestrictedSids), InStrRev(msfg1.get_TextMatrix(rowno, TokenRestrictedSids), ",") + 1)
                frmfbt.common_del_child(True)
                ' The grid stays hidden during the deletions and is shown again after the loop or
                ' in the error handler.
                msfg1.Visible = False
            Else
                ' Non-parent rows whose restricted-sids value is neither blank nor "-" have their
                ' input-cell colouring removed.
                If Trim(msfg1.get_TextMatrix(rowno, TokenRestrictedSids)) <> "" And Trim(msfg1.get_TextMatrix(rowno, TokenRestrictedSids)) <> "-" Then
                    inputcells_color_set_or_remove(msfg1, rowno, "REMOVE", True)
                End If
            End If

            If before_file_stage = False Then 'this case is used for getting the scenario whether the fy is downloaded or not
                ' JSONSTATUS is reset to "P" only where that key already appears in column 35.
                If InStr(1, msfg1.get_TextMatrix(rowno, 35), "JSONSTATUS", CompareMethod.Text) > 0 Then
                    msfg1.set_TextMatrix(rowno, 35, SetSpaceColSpecialStringValues(msfg1.get_TextMatrix(rowno, 35), "JSONSTATUS", "P"))
                End If
            End If
            setflags_forfile_edit()
        Next
        msfg1.Visible = True
        ' The grid row selected before the loop is restored, since deleting children may move it.
        If save_row <> frmfbt.msfg1.Row Then frmfbt.msfg1.Row = save_row
        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "gst_delete_all_subtables")
        ' Visibility and the row are restored only if the error left the grid hidden.
        If msfg1.Visible = False Then
            msfg1.Visible = True
            If save_row <> frmfbt.msfg1.Row Then frmfbt.msfg1.Row = save_row
        End If
    End Sub


End Module
