' Builds GST and related returns from the grid on frmfbt, and exports the grid's format to Excel.
' formGenCommon runs the GST pre-checks and commits edits and formulas. It copies the grid into
' the main form's array grid and runs GST reconciliation and export. It then hands off to
' frmmain's paper, e-return or PDF generator. Every early exit after the indices change restores
' frmArrayIndex and cur_frmArrayIndex from the saved copies, and most also clear
' GST_Ereturn_Offline. ExportFormatToExcel_GST commits any open cell edit before calling
' mnuexport_Click_Event, then restores the cursor and handles a cancelled export.
Imports Microsoft.VisualBasic.Compatibility

Imports system.io
Imports AxwingridCAERPV1
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form
    'PURPOSE OF STATUS BAR HIDE BETWEEN END CALC & FORM SHOW IS FOR AVOIDING ROW POSITION IN FORM GENERATION
    ''' <summary>
    ''' Ereturnmode 0 makes a paper return, 1 an e-return and 2 a PDF.
    ''' </summary>
    Public Sub formGenCommon(Optional ByRef Ereturnmode As Byte = 0, Optional ByVal GSTRtag As String = "", Optional ByVal ChildwindowIndexRow As Integer = -1, Optional ByVal offline As Byte = 0, Optional ByVal FullPaprreturn As Boolean = True)
        ' Any runtime error jumps to the handler, which logs it through msglog instead of raising
        ' it to the caller.
        On Error GoTo errorhandler
        Dim OldStatusare As String = ""
        If GST_Software = 1 Then
            ' In GST mode, an empty curfile stops generation with message 1694 before any state is
            ' touched.
            If curfile = "" Then
                Call MsgWelrezo(1694, "")
                Exit Sub
            End If
        End If

        If GST_Software = 1 And Ereturnmode = 1 Then
            ' Replace here is case-sensitive, so "FORMGSTR1" becomes "GSTR1" before the status
            ' check; a True result skips the e-return.
            If GST_CheckStatusToAvoidEreturn(Replace(GSTRtag, "FORM", ""), False) Then
                Exit Sub
            End If

        End If
        If Ereturnmode = 1 Then

            ' Only e-returns are refused for a read-only file; paper and PDF output go ahead.
            If CheckReadOnlyFile() Then Exit Sub
        End If

        If GST_Software = 1 Then ''dynamic business logic code for e return file validation 
            ' This file-count or feature check runs for every Ereturnmode, not only e-returns. The
            ' GSTIN comes from frmmain.txtname(11) with its spaces removed.
            If (CommonObj.get_GST_reg_option_fromDll() = 0 And CommonObj.get_PrevYearGST_reg_option_fromDll() = 0) Then
                Dim Gstin As String = Replace(frmmain.txtname(11).Text, " ", "")
                Dim month_is As String = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth"))

                Dim TotalAmountError As Integer = -1
                Dim minfirstpartAmount As Integer = -1
                Dim minsecpartAmount As Integer = -1
                Dim DiffAmount As Integer = -1
                If ValidateGSTFileCount(Gstin, month_is, False, False, True, TotalAmountError, minfirstpartAmount, minsecpartAmount, DiffAmount) = False Then

                    Call MsgWelrezo("1825", "")
                    GST_Ereturn_Offline = 0
                    Exit Sub
                End If
            Else
                If Not ThisFeatureApplicable("ERETLIMIT") Then
                    GST_Ereturn_Offline = 0
                    Exit Sub
                End If
            End If

        End If
        Dim AvoidValidation As Boolean
        If GST_Software = 1 Then
            ' Pipe-delimited membership test, case-insensitive. "FormGSTR1" becomes "|GSTR1|" and
            ' is searched in "|list|", so "GSTR1A" in the list does not match GSTR1.
            If InStr(1, "|" & GetGlobalConstantValue("Avoid_DataValidation") & "|", "|" & Replace(GSTRtag, "Form", "", 1, -1, vbTextCompare) & "|", vbTextCompare) > 0 Then
                AvoidValidation = True
            End If
        End If
        Dim tmpComarr As Integer
        Dim tmpcurarr As Integer
        Dim indexSaved As Boolean
        tmpComarr = frmArrayIndex
        tmpcurarr = cur_frmArrayIndex
        ' indexSaved and redrawSaved tell the error handler which saved values are real, since an
        ' error can occur before they are set.
        indexSaved = True
        ' Pending rows are checked and committed, editors are hidden and blank rows are dropped
        ' before formulas run on the final set of rows.
        checkforaddrow(msfg1)
        If Not subtomainisok(msfg1, txtinput, Me) Then Exit Sub
        makeinvisible()
        removeblankrow(msfg1)
        Dim tmpBool As Boolean
        Dim redrawSaved As Boolean
        tmpBool = msfg1.Redraw
        redrawSaved = True
        ' Repainting is suspended while formulas recalculate, and the previous Redraw value is put
        ' back afterwards.
        msfg1.Redraw = False
        processformula(msfg1, rowsel)
        msfg1.Redraw = tmpBool
        ' Copies this form's grid into its slot frmmain.MSFGsw(frmArrayIndex) before frmArrayIndex
        ' may be switched below.
        SalGrid_to_ArrayGrid(msfg1, frmmain.MSFGsw(frmArrayIndex))
        If GST_Software = 1 Then
            ' Appends "+" and the index to column 17 only once, guarded by the "+" test. Str gives
            ' index 3 as " 3", so the text becomes "+ 3". In GST mode this happens whether or not
            ' dataentered is set.
            If (InStr(1, frmmain.msfg1.TextMatrix(rowselmain, 17), "+") > 0) = False Then
                frmmain.msfg1.TextMatrix(rowselmain, 17) = frmmain.msfg1.TextMatrix(rowselmain, 17) & "+" & Str(frmArrayIndex)
            End If
        Else
            If dataentered And (InStr(1, frmmain.msfg1.TextMatrix(rowselmain, 17), "+") > 0) = False Then
                frmmain.msfg1.TextMatrix(rowselmain, 17) = frmmain.msfg1.TextMatrix(rowselmain, 17) & "+" & Str(frmArrayIndex)
            End If
        End If


        ' A prev_frmArrayIndex of -1 means no previous form, so frmArrayIndex is left as is.
        If prev_frmArrayIndex <> -1 Then
            frmArrayIndex = prev_frmArrayIndex
        End If
        cur_frmArrayIndex = -1
        If (GST_Software = 1 And Not AvoidValidation) Then

            GSTRreturnGridLoaded = 0
            ' Mid(GSTRtag, 5) drops the four-character prefix, so "FORMGSTR1" gives "GSTR1".
            If Block_ReconcilePending(msfg1, UCase(Mid(GSTRtag, 5)), Ereturnmode, ChildwindowIndexRow) Then
                frmArrayIndex = tmpComarr
                cur_frmArrayIndex = tmpcurarr
                GST_Ereturn_Offline = 0
                Exit Sub
            End If
            Dim UploadApplicable_withoutmodifiedrows As Boolean
            If GST_Software = 1 And ay_First_part >= 2019 Then
                If InStr(1, "|" & GetGlobalConstantValue("UploadApplicable_withoutmodifiedrows") & "|", "|" & Replace(GSTRtag, "Form", "", 1, -1, vbTextCompare) & "|", vbTextCompare) > 0 Then
                    UploadApplicable_withoutmodifiedrows = True
                End If
            End If

            GSTReturnForSubwindow = 0
            Dim CheckSummaryRecordForNilReturns As Byte
            ' The flag is 0 only for FORMGSTR1 from year 2018 on when IS_GSTR1_NIL_RETURN does not
            ' evaluate to "YES"; in every other case it is 1.
            If UCase(Trim(GSTRtag)) = "FORMGSTR1" Then
                If ay_First_part >= 2018 Then
                    If UCase(Trim(get_result_from_formula(msfg1, GetGlobalConstantValue("IS_GSTR1_NIL_RETURN")))) = "YES" Then
                        CheckSummaryRecordForNilReturns = 1
                    Else
                        CheckSummaryRecordForNilReturns = 0
                    End If
                Else
                    CheckSummaryRecordForNilReturns = 1
                End If
            Else
                CheckSummaryRecordForNilReturns = 1
            End If
            ' Mid(GSTRtag, 9) passes the text after "FORMGSTR", for example "1". Forms in the
            ' comma list SubmitAvoidForms get message 2000 instead of 1687.
            If XportGSTreturnGrid(UCase(Mid$(GSTRtag, 5)), CheckSummaryRecordForNilReturns, ChildwindowIndexRow, Ereturnmode, FullPaprreturn) Then
                If (Ereturnmode = 1 And CheckSummaryRecordForNilReturns = 1) And Not UploadApplicable_withoutmodifiedrows Then
                    If InStr(1, "," & GetGlobalConstantValue("SubmitAvoidForms") & ",", "," & UCase(Trim(Mid$(GSTRtag, 5))) & ",", vbTextCompare) = 0 Then
                        MsgWelrezo("1687", "Form", Mid(GSTRtag, 9))
                    Else
                        MsgWelrezo("2000", "Form", Mid(GSTRtag, 9))
                    End If
                    frmArrayIndex = tmpComarr
                    cur_frmArrayIndex = tmpcurarr
                    GST_Ereturn_Offline = 0
                    Exit Sub
                End If


                GSTRreturnGridLoaded = 1
                If Ereturnmode = 0 Then
                    ' Only paper mode keeps row 2, columns 43 and 44 of MDIItax.MSFG_GST as
                    ' "form|status", so they can be written back after generation.
                    OldStatusare = Trim(MDIItax.MSFG_GST.TextMatrix(2, 43)) & "|" & Trim(MDIItax.MSFG_GST.TextMatrix(2, 44))
                End If
                If CheckSummaryRecordForNilReturns = 0 Then
                    Call Update_GST_eReturnGenTbls(UCase(Mid$(GSTRtag, 5)), False)
                End If
                ' For a non-nil e-return, if column 43 names this form but column 44 is blank,
                ' generation stops with message 1722.
                If (Ereturnmode = 1 And CheckSummaryRecordForNilReturns = 0) And Not UploadApplicable_withoutmodifiedrows Then
                    If Trim(MDIItax.MSFG_GST.TextMatrix(2, 43)) = UCase(Mid$(GSTRtag, 5)) Then
                        If Trim(MDIItax.MSFG_GST.TextMatrix(2, 44)) = "" Then
                            Call MsgWelrezo("1722", "")
                            frmArrayIndex = tmpComarr
                            cur_frmArrayIndex = tmpcurarr
                            GST_Ereturn_Offline = 0
                            GSTRreturnGridLoaded = 0
                            Exit Sub
                        End If
                    End If
                End If
            Else
                GSTRreturnGridLoaded = 0
                Call MsgWelrezo("1589", "")
                frmArrayIndex = tmpComarr
                cur_frmArrayIndex = tmpcurarr
                GST_Ereturn_Offline = 0
                Exit Sub

            End If

        End If
        If special_sw_name = "92E" Then
            If Ereturnmode = 1 Then
                frmmain.mnuForm3CEB_eReturn()
            Else
                frmmain.mnuForm3CEB_Paperreturn()
            End If
        Else
            ' UCase makes this test case-insensitive. The GSTR3B e-return text survives only for
            ' GSTR3B and GSTRCMP.
            If UCase(GSTRtag) <> "FORMGSTR3B" And UCase(GSTRtag) <> "FORMGSTRCMP" Then
                FORMGSTR3B_Ereturn = ""
            End If
            If Ereturnmode = 1 Then
                frmmain.mnuformBA_ereturn(GSTRtag, offline)
            Else
                If Ereturnmode = 2 Then
                    frmmain.mnuformBA_Paperret_Click(GSTRtag, 2) 'pdf return
                Else
                    frmmain.mnuformBA_Paperret_Click(GSTRtag)
                End If
            End If
        End If
        GSTRreturnGridLoaded = 0
        If (GST_Software = 1 And (Ereturnmode = 0 And Not AvoidValidation)) Then
            ' OldStatusare is filled only on the paper-mode path that also reaches this call, so
            ' the split always finds the "|". For example, "GSTR1|X" gives "GSTR1" and "X".
            Call Update_GST_eReturnGenTbls(Mid(OldStatusare, 1, InStr(1, OldStatusare, "|") - 1), True, Mid(OldStatusare, InStr(1, OldStatusare, "|") + 1))
        End If
        ' When FrmXML is showing, BackTo_DataEntry is 1 for 92E and 2 for the GST variants, and
        ' the form closes. The indices are restored only when FrmXML is hidden.
        If frmmain.FrmXML.Visible Then
            If special_sw_name = "92E" Then
                BackTo_DataEntry = 1
            End If
            If special_sw_name = "GST" Or special_sw_name = "GSTANNUAL" Or UCase(Trim(special_sw_name)) = "GSTCOMPOSITION" Then
                BackTo_DataEntry = 2
            End If
            FormHide = True
            AfterClosingProcess()
        Else
            frmArrayIndex = tmpComarr
            cur_frmArrayIndex = tmpcurarr
            GST_Ereturn_Offline = 0
        End If

        Exit Sub
' The grid flag is reset here, and the saved Redraw value and array indices are put back once they
' were saved. GST_Ereturn_Offline keeps whatever value it had when the error was raised.
errorhandler:
        GSTRreturnGridLoaded = 0
        If redrawSaved Then msfg1.Redraw = tmpBool
        If indexSaved Then
            frmArrayIndex = tmpComarr
            cur_frmArrayIndex = tmpcurarr
        End If
        msglog(Err.Description & Space(10) & "formGenCommon")
    End Sub
    ''' <summary>
    ''' With ShowMsg True the interactive export receives gstr2a_inv_case. Otherwise it passes
    ''' grp_id, from9aimport and File_Path with a literal 0 for the case, and the local
    ''' gstr2a_inv_case keeps its value.
    ''' </summary>
    Public Sub ExportFormatToExcel_GST(Optional ByVal WithValues As Boolean = False, Optional ByVal GSTExportExcelcategory As String = "", Optional ByVal ShowMsg As Object = True, Optional ByRef grp_id As String = "", Optional ByVal from9aimport As Boolean = False, Optional ByVal for_3ceb As Boolean = False, Optional ByRef File_Path As String = "", Optional ByRef gstr2a_inv_case As Byte = 0)
        On Error GoTo errorhandler
        Dim ExcelCancelled As Boolean
        Dim ex_errmsgbool As Boolean
        Dim objExcel As Object = Nothing
        Dim tmprow As Integer
        Dim tmpcol As Integer
        Dim tmpdata As String
        ' While FileLockedByError is 1, export is refused with the VC_errmsgid message.
        If FileLockedByError = 1 Then
            Call MsgWelrezo(VC_errmsgid, "action", "export formats")
            Exit Sub
        End If
        tmprow = rowsel
        tmpcol = colsel
        ' The validity string from columns 11 and 15 is read before the editor closes. A leading
        ' "L" or "W" on a column with control "P" means the list box must be hidden as well.
        tmpdata = checkfordatavalidity(Trim(Me.msfg1.TextMatrix(rowsel, 11)), Trim(Me.msfg1.TextMatrix(rowsel, 15)))

        If txtinput.Visible Then
            If (Mid$(Trim(tmpdata), 1, 1) = "L" Or Mid$(Trim(tmpdata), 1, 1) = "W") And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel) Then
                lstsalaryitems.Visible = False
            End If
            ' Calling txtinput_Leave directly commits the typed value to the grid before the
            ' export reads it.
            txtinput_Leave(txtinput, New System.EventArgs())
            txtinput.Visible = False
        End If
        If ShowMsg = True Then
            Call mnuexport_Click_Event(objExcel, ExcelCancelled, WithValues, GSTExportExcelcategory, ex_errmsgbool, , False, for_3ceb, False, , , gstr2a_inv_case)
        Else
            Call mnuexport_Click_Event(objExcel, ExcelCancelled, WithValues, GSTExportExcelcategory, ex_errmsgbool, grp_id, from9aimport, for_3ceb, False, , File_Path, 0)

        End If
        ' Export may move the grid cursor, so the saved row and column are put back and focus
        ' returns to the grid.
        rowsel = tmprow
        colsel = tmpcol
        msfg1.Row = rowsel
        msfg1.Col = colsel
        SetBackFocus(msfg1)
        If ExcelCancelled Then
            If ShowMsg = True Then
                ' A cancelled export shows 1876 on an export error. Otherwise it shows 2448 for
                ' case 1, nothing for case 2 and 288 for anything else, and only when ShowMsg is
                ' True.
                If ex_errmsgbool Then
                    Call MsgWelrezo("1876", "")
                Else
                    If gstr2a_inv_case = 2 Then
                    ElseIf gstr2a_inv_case = 1 Then
                        Call MsgWelrezo("2448", "")
                    Else
                        Call MsgWelrezo("288", "")
                    End If

                End If

            End If
            ' In case 1 Excel is quit only if no workbook is open. Any other case leaves Excel
            ' visible for the user.
            If gstr2a_inv_case = 1 Then
                If objExcel.Workbooks.count = 0 Then
                    objExcel.Quit()
                End If
            Else
                objExcel.Application.Visible = True
            End If
        End If
        ' Drops the Excel reference on both normal and error exit; the handler logs without
        ' showing a message.
        objExcel = Nothing

        Exit Sub
errorhandler:
        objExcel = Nothing
        msglog(Err.Description & Space(10) & "ExportFormatToExcel_GST")
    End Sub
End Class
