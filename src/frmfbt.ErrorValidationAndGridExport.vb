' Handles the error and warning screens shown after a GST return is validated, and exports the
' return's table blocks through temporary grids. The two click handlers send the user back to a
' child window or, through cmdBack2XML_subEvent, to the main window. The shared xml_err_view value
' picks the view by its quotient by 15 (0 for msfgxml, 1 for msfgWarning), while its remainder is
' reset to 0 or 3. Once all errors are cleared, the e-return or paper return is regenerated.
' XportGSTreturnGrid copies msfg1 to MSFG_GSTOrg, finds the rows of the requested return's
' category, and passes each "+" table block to XportGST2A_To_2 using two MsfgInter grids it loads
' and unloads itself.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Focus goes back to the grid that matches the current window mode before the error frame is
    ''' hidden. In a child window, a failed backtosubwindow stops everything before the XML grid is
    ''' cleared.
    ''' </summary>
    Private Sub CmderrValid_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmderrValid.Click
        On Error GoTo L0
        If inchildwindow = True Then
            ModFilter.SetBackFocus(msfg_fbt)
        Else
            ModFilter.SetBackFocus(msfg1)
        End If
        Fraerr.Visible = False
        If inchildwindow Then
            If backtosubwindow(False, True) = False Then Exit Sub
        End If
        XML_clear_grid(frmmain.msfgxml)
        ' Keeps the view group (the quotient by 15) and sets the remainder to 3. For example, 17
        ' becomes 15*1+3 = 18, so a warning view stays a warning view.
        xml_err_view = 15 * (xml_err_view \ 15) + 3
        formGenCommon(1, UCase(Trim(frmmain.FrmXML.Tag)), -1, GST_Ereturn_Offline, True)

        Exit Sub
L0:
        Call msglog(Err.Description & Space(10) & "CmderrValid_Click", False, True)

    End Sub
    ''' <summary>
    ''' A child window closes through picok_Click. Otherwise the quotient of xml_err_view picks the
    ''' grid that is checked. A quotient other than 0 or 1 does nothing.
    ''' </summary>
    Private Sub Cmdbck2XML_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmdbck2XML.Click
        On Error GoTo L0
        If inchildwindow Then
            picok_Click(picok, New System.EventArgs())
        Else
            If xml_err_view \ 15 = 0 Then
                Me.cmdBack2XML_subEvent(frmmain.msfgxml)
            ElseIf xml_err_view \ 15 = 1 Then
                cmdBack2XML_subEvent(frmmain.msfgWarning)
            End If
        End If

        Exit Sub
L0:
        Call msglog(Err.Description & Space(10) & "Cmdbck2XML_Click", False, True)

    End Sub
    ''' <summary>
    ''' The parameter is untyped and late-bound under Option Strict Off. It is the error grid or the
    ''' warning grid, passed on to checkAllErrorsCleared and ShowHelpPicInWarningWindow.
    ''' </summary>
    Private Sub cmdBack2XML_subEvent(ByRef msfgError_warning)
        On Error GoTo L0

        If Me.backtomainwindow(False) Then
            AfterClosingProcess()

        Else
            ' When returning to the main window fails, only the remainder is reset to 0 and the
            ' XML frame is hidden. AfterClosingProcess and the error check are skipped.
            xml_err_view = 15 * (xml_err_view \ 15)
            frmmain.FrmXML.Visible = False
            Exit Sub
        End If

        ' With every entry cleared, the grid is emptied, the frame is hidden and picNext_Click
        ' moves on before the return is regenerated. The error view always regenerates the
        ' e-return.
        If frmmain.checkAllErrorsCleared(msfgError_warning) Then
            If xml_err_view \ 15 = 0 Then
                XML_clear_grid(frmmain.msfgxml)
                xml_err_view = 15 * (xml_err_view \ 15) + 3
                frmmain.FrmXML.Visible = False
                frmmain.picNext_Click(Nothing, New System.EventArgs())
                ModFunction2.ReGenerateEReturn()

            ElseIf xml_err_view \ 15 = 1 Then
                ' From the warning view, only an XML return is regenerated as an e-return with
                ' remainder 3. A paper return resets the remainder to 0 and regenerates the paper
                ' return instead.
                If Form_E_or_Paper = "XML" Then
                    XML_clear_grid(frmmain.msfgxml)
                    xml_err_view = 15 * (xml_err_view \ 15) + 3
                    frmmain.FrmXML.Visible = False
                    frmmain.picNext_Click(Nothing, New System.EventArgs())
                    ReGenerateEReturn()
                Else
                    xml_err_view = 15 * (xml_err_view \ 15)
                    frmmain.FrmXML.Visible = False
                    frmmain.picNext_Click(Nothing, New System.EventArgs())
                    ReGeneratePaperRetrun()
                End If
            End If

        Else
            ' Entries remain, so the warning view shows its help picture. The remainder is then
            ' reset and the error and warning counts are refreshed.
            If xml_err_view \ 15 = 1 Then
                ShowHelpPicInWarningWindow(msfgError_warning)

            End If

            xml_err_view = 15 * (xml_err_view \ 15)
            SetErrandWarningCount()

        End If


        Exit Sub
L0:
        Call msglog(Err.Description & Space(10) & "cmdBack2XML_subEvent_eh", False, True)

    End Sub
    ''' <summary>
    ''' Appends rows to msfgDest in three parts: the source rows before the category, the temp-grid
    ''' rows of the category, and the source rows after it. Column 14 holds the category name
    ''' throughout. Columns are copied only up to the smaller of the destination's and the source's
    ''' column counts.
    ''' </summary>
    Private Sub CreateSubwindowFromGrid(ByVal msfgSrc As AxwingridCAERPV1.Axwingrid, ByVal msfgtemp As AxwingridCAERPV1.Axwingrid, ByVal msfgDest As AxwingridCAERPV1.Axwingrid, ByVal subwindowindexrow As Integer, _
                                        ByVal TempGridcategory As String, ByVal SubwindowStartRow As Integer, ByVal subwindowendrow As Integer, ByVal CategoryStartRow As Integer, ByVal CategoryEndRow As Integer, _
                                        ByVal CreateNewSubwindow As Boolean, Optional ByVal NextCategory As String = "", Optional ByRef new_start_row As Integer = -1, Optional ByRef new_end_row As Integer = -1)
        On Error GoTo L0

        Dim r_itax, r_inter_grid, c_common, rowNo, colCount, colcount_inter, colcount_msfgsrc As Integer

        colcount_msfgsrc = msfgSrc.Cols
        ' An empty temp grid returns before anything is appended, so even the leading source rows
        ' are not copied.
        If msfgtemp.Rows = 0 Then Exit Sub


        ' Leading rows SubwindowStartRow to CategoryStartRow-1 are copied only when a new
        ' subwindow is built.
        If CreateNewSubwindow Then
            For r_itax = SubwindowStartRow To CategoryStartRow - 1
                msfgDest.Rows = msfgDest.Rows + 1
                rowNo = msfgDest.Rows - 1
                For c_common = 0 To msfgDest.Cols - 1
                    If c_common >= colcount_msfgsrc Then Exit For
                    msfgDest.set_TextMatrix(rowNo, c_common, msfgSrc.get_TextMatrix(r_itax, c_common))

                Next c_common
            Next r_itax
        End If

        colcount_inter = msfgtemp.Cols

        For r_inter_grid = 0 To msfgtemp.Rows - 1
            If (Trim(msfgtemp.get_TextMatrix(r_inter_grid, 14)) = TempGridcategory) Then
                ' new_start_row is set only if the caller passed -1. It records the destination
                ' index of the first appended category row.
                If new_start_row = -1 Then new_start_row = msfgDest.Rows
                msfgDest.Rows = msfgDest.Rows + 1
                rowNo = msfgDest.Rows - 1
                For c_common = 0 To msfgDest.Cols - 1
                    If c_common >= colcount_inter Then Exit For
                    msfgDest.set_TextMatrix(rowNo, c_common, msfgtemp.get_TextMatrix(r_inter_grid, c_common))
                Next c_common
            End If
        Next r_inter_grid

        ' Trailing rows CategoryEndRow+1 to subwindowendrow are appended. When this range is
        ' empty, new_end_row stays -1.
        For r_itax = CategoryEndRow + 1 To subwindowendrow
            ' Runs at the top of the first trailing pass, before anything more is appended, so it
            ' captures the last category row. For example, 8 destination rows give new_end_row =
            ' 7.
            If new_end_row = -1 And new_start_row <> -1 Then new_end_row = msfgDest.Rows - 1

            ' When NextCategory is given, copying stops at the first source row whose trimmed
            ' column 14 equals it.
            If NextCategory <> "" Then
                If Trim(msfgSrc.get_TextMatrix(r_itax, 14)) <> NextCategory Then
                    msfgDest.Rows = msfgDest.Rows + 1
                    rowNo = msfgDest.Rows - 1
                    For c_common = 0 To msfgDest.Cols - 1
                        If c_common >= colcount_msfgsrc Then Exit For
                        msfgDest.set_TextMatrix(rowNo, c_common, msfgSrc.get_TextMatrix(r_itax, c_common))
                    Next c_common
                Else
                    Exit For
                End If
            Else
                msfgDest.Rows = msfgDest.Rows + 1
                rowNo = msfgDest.Rows - 1
                For c_common = 0 To msfgDest.Cols - 1
                    If c_common >= colcount_msfgsrc Then Exit For
                    msfgDest.set_TextMatrix(rowNo, c_common, msfgSrc.get_TextMatrix(r_itax, c_common))
                Next c_common
            End If

        Next r_itax
        Exit Sub
L0:
        Call msglog(Err.Description & Space(10) & "CreateSubwindowFromGrid", False, True)
    End Sub
    ''' <summary>
    ''' Returns True only when no XportGST2A_To_2 call failed. On any failure, msfgInter_1 is
    ''' exported to Excel and the result stays False. IsNilReturn is cleared when a "+" table row is
    ''' found, but for GSTR1 only while ay_First_part is below 2018.
    ''' </summary>
    Public Function XportGSTreturnGrid(ByVal GSTRGroupID As String, ByRef IsNilReturn As Byte, Optional ByVal ChildwindowIndexRow As Integer = -1, Optional ByVal Ereturnmode As Byte = 0, Optional ByVal FullPaprreturn As Boolean = True) As Boolean
        On Error GoTo L0

        Dim tempList, grpid, tempstring, TempGrid As String
        Dim temp_str_arry() As String
        Dim temp_gstr4 As Boolean
        Dim tmp_str_arry As String
        Dim tmp_row, c, r_end, r_start As Integer
        Dim r1, c1, tmp_col, counter, UB, targetgridindex, targetgridindex2 As Integer
        Dim trec_count, trow, TempRowCount, lastindex, imstable_start_row As Integer
        Dim lastindexParam As Integer
        Dim TempStartRowParam As String = ""
        Dim ImsTableEndRow As Integer = 0
        Dim msfgInter_1, msfgInter_2 As AxwingridCAERPV1.Axwingrid
        Dim tempMSFG_GST As String = ""
        Dim AddARNRec As Boolean
        Dim Created_GSTR2A_Grid As Boolean

        Dim ImsTableEndRowParam As String = ""
        tempList = ""
        imstable_start_row = -1
        ImsTableEndRow = -1

        '********* Copy msfg1 to the MSFG_GSTOrg
        MDIItax.MSFG_GSTOrg.Clear()
        ' The working copy MSFG_GSTOrg is taken from msfg1, so the scans below never read msfg1
        ' directly, apart from searchforcategory.
        GridToGrid(msfg1, MDIItax.MSFG_GSTOrg, 0, False)
        '********* End

        targetgridindex = frmmain.MsfgInter.UBound() + 1
        ' Each temporary grid is loaded at the current upper bound plus one. Both are unloaded
        ' again at the end or in the error handler.
        frmmain.MsfgInter.Load(targetgridindex)
        frmmain.MsfgInter(targetgridindex).Name = getArrayGridname(frmmain.MsfgInter(targetgridindex).Name, targetgridindex)
        msfgInter_1 = frmmain.MsfgInter(targetgridindex)
        With msfgInter_1
            .Cols = 1
            .Rows = 0

            .Redraw = False
        End With

        targetgridindex2 = frmmain.MsfgInter.UBound() + 1
        frmmain.MsfgInter.Load(targetgridindex2)
        frmmain.MsfgInter(targetgridindex2).Name = getArrayGridname(frmmain.MsfgInter(targetgridindex2).Name, targetgridindex2)
        msfgInter_2 = frmmain.MsfgInter(targetgridindex2)
        With msfgInter_2
            .Redraw = False
        End With


        '********* Load the correct out put starting row of the category into 'TempStartRowParam' variable. and return the target table name based on the GSTR azx_code

        With MDIItax.MSFG_GST
            .Clear()
            gst_b2b_eret_rec_count_sw_lbl = 0 '-- Record count software label receiver's side. counted in the Report.
            gst_b2b_eret_rec_count_sw_upld = 0
            gst_b2b_eret_delrec_count_sw_lbl = 0 '-- Deleted Record count software label receiver's side. counted in the Report. for the last year deleted records.
            gst_b2b_eret_delrec_count_sw_upld = 0

            ' MSFG_GST is rebuilt from the rows above the first row whose column 0 contains "+".
            ' Each copied row gets height 0.
            .Rows = 0
            .Cols = MDIItax.MSFG_GSTOrg.Cols

            Dim colcount_Orig As Integer
            colcount_Orig = .Cols
            For r1 = 0 To MDIItax.MSFG_GSTOrg.Rows - 1
                If InStr(1, MDIItax.MSFG_GSTOrg.get_TextMatrix(r1, 0), "+") > 0 Then
                    Exit For
                End If
                .Rows = .Rows + 1
                tmp_row = .Rows - 1
                For tmp_col = 0 To colcount_Orig - 1
                    .set_TextMatrix(tmp_row, tmp_col, MDIItax.MSFG_GSTOrg.get_TextMatrix(r1, tmp_col))
                Next

                .set_RowHeight(tmp_row, 0)
                ' Outside child mode, the first row whose column 27 carries a DATFILE marker
                ' naming this return fixes the category. The "Form_" prefix is stripped and the
                ' comparison ignores case. temp_gstr4 is also set for GSTR4 files.
                If TempStartRowParam = "" And ChildwindowIndexRow = -1 Then
                    If InStr(1, MDIItax.MSFG_GSTOrg.get_TextMatrix(r1, 27), "$%DATFILE$%", CompareMethod.Text) > 0 Then
                        tmp_str_arry = getSpaceColSpecialStringValues(Trim(MDIItax.MSFG_GSTOrg.get_TextMatrix(r1, 27)), "DATFILE", 0)
                        tempstring = getArgColVal("File", tmp_str_arry)

                        If UCase(Trim(Replace(tempstring, "Form_", "", , , CompareMethod.Text))) = UCase(GSTRGroupID) Then
                            TempStartRowParam = getArgColVal("Category", tmp_str_arry)

                            lastindexParam = searchforcategory(msfg1, TempStartRowParam, r1, 0, "")

                            If InStr(1, tempstring, "Form_GSTR4", CompareMethod.Text) > 0 Then
                                temp_gstr4 = True
                            End If

                        End If

                    End If
                End If

            Next r1

        End With

        ' In child mode, the given row replaces the DATFILE lookup, and its column 14 supplies the
        ' category.
        If ChildwindowIndexRow <> -1 Then
            lastindexParam = ChildwindowIndexRow
            TempStartRowParam = MDIItax.MSFG_GSTOrg.get_TextMatrix(lastindexParam, 14)
            GSTReturnForSubwindow = 1
        Else
            GSTReturnForSubwindow = 0

        End If

        ' Walks the contiguous rows of the category. Each row whose column 17 contains "+" adds
        ' that table name to tempList and an entry "#name$row|" to ImsTableEndRowParam. Child mode
        ' keeps only the first such row.
        For r_end = lastindexParam To MDIItax.MSFG_GSTOrg.Rows - 1
            If MDIItax.MSFG_GSTOrg.get_TextMatrix(r_end, 14) = TempStartRowParam Then
                If InStr(1, MDIItax.MSFG_GSTOrg.get_TextMatrix(r_end, 17), "+") > 0 Then
                    tempList = tempList & "," & MDIItax.MSFG_GSTOrg.get_TextMatrix(r_end, 17)
                    ImsTableEndRowParam = ImsTableEndRowParam & "#" & MDIItax.MSFG_GSTOrg.get_TextMatrix(r_end, 17) & "$" & r_end & "|"
                    If ChildwindowIndexRow <> -1 Then
                        Exit For
                    End If

                End If
            Else
                Exit For
            End If

        Next

        ' UB counts the commas, which equals the number of collected table names. For example,
        ' ",A+,B+" gives 2.
        If tempList <> "," Then UB = Len(tempList) - Len(Replace(tempList, ",", ""))

        If Mid(tempList, 1, 1) = "," Then tempList = Mid(tempList, 2)
        tempstring = ""
        ' Resumes from the row where the category scan stopped. It exits once UB blocks have been
        ' closed, so UB = 0 exits on the first pass.
        For r_end = r_end To MDIItax.MSFG_GSTOrg.Rows - 1
            If counter = UB Then Exit For
            If InStr(1, MDIItax.MSFG_GSTOrg.get_TextMatrix(r_end, 0), "+") > 0 Then
                If UCase(Trim(GSTRGroupID)) = "GSTR1" Then

                    If ay_First_part < 2018 Then
                        IsNilReturn = 0
                    End If

                Else
                    IsNilReturn = 0
                End If

                ' A repeated header row with the current table name is skipped. A table opens only
                ' on a name listed in tempList.
                If Trim(MDIItax.MSFG_GSTOrg.get_TextMatrix(r_end, 0)) = tempstring Then
                ElseIf imstable_start_row = -1 Then
                    If InStr(1, "," & tempList & ",", "," & MDIItax.MSFG_GSTOrg.get_TextMatrix(r_end, 0) & ",", CompareMethod.Text) > 0 Then

                        tempstring = Trim(MDIItax.MSFG_GSTOrg.get_TextMatrix(r_end, 0))
                        imstable_start_row = r_end
                    End If

                ElseIf imstable_start_row <> -1 Then
                    ' Any other "+" row closes the open block at the row above it. r is the row
                    ' recorded for that table name in ImsTableEndRowParam.
                    counter = counter + 1
                    ImsTableEndRow = r_end - 1
                    Dim r As Integer = CInt(Val(getArgColVal(tempstring, ImsTableEndRowParam)))

                    ' Stepping back one row makes the closing header row be checked again on the
                    ' next pass, so it can open the next block.
                    r_end = r_end - 1
                    ' A failed export sets AddARNRec, which later switches the result to the Excel
                    ' error export.
                    If Not XportGST2A_To_2(imstable_start_row, ImsTableEndRow, r, AddARNRec, msfgInter_2, msfgInter_1, tempMSFG_GST, MDIItax.MSFG_GSTOrg, False, GSTRGroupID, Ereturnmode, True, False, temp_gstr4) Then AddARNRec = True
                    Created_GSTR2A_Grid = True

                    imstable_start_row = -1
                    ImsTableEndRow = -1
                    If ChildwindowIndexRow <> -1 Then
                        If Created_GSTR2A_Grid Then Exit For
                    End If
                End If

            End If
        Next r_end


        ' Last grid create
        If imstable_start_row <> -1 And ImsTableEndRow = -1 Then
            ' A block still open when the scan ends closes at r_end-1. If the loop ran out of
            ' rows, this is the grid's last row.
            ImsTableEndRow = r_end - 1
            Dim r As Integer = CInt(Val(getArgColVal(tempstring, ImsTableEndRowParam)))
            If Not XportGST2A_To_2(imstable_start_row, ImsTableEndRow, r, AddARNRec, msfgInter_2, msfgInter_1, tempMSFG_GST, MDIItax.MSFG_GSTOrg, False, GSTRGroupID, Ereturnmode, True, False, temp_gstr4) Then AddARNRec = True
        End If

        ' tempMSFG_GST is a comma list of MsfgInter indexes used by the exported blocks. A leading
        ' comma is dropped, so a lone "," leaves lastindex at -1 and nothing is unloaded.
        If Trim(tempMSFG_GST) <> "" Then
            If Mid(tempMSFG_GST, 1, 1) = "," Then tempMSFG_GST = Mid(tempMSFG_GST, 2)

            temp_str_arry = Split(tempMSFG_GST, ",")

            If tempMSFG_GST = "" Then
                lastindex = -1
            Else
                lastindex = UBound(temp_str_arry)

            End If
        End If

        MDIItax.MSFG_GSTOrg.Clear()

        If AddARNRec = True Then
            ExportErrorsToExcel(msfgInter_1)

        Else
            XportGSTreturnGrid = True
        End If


        '********************************************************

        frmmain.MsfgInter.Unload(GetGridIndex(msfgInter_2, "", ""))

        ' Only non-empty entries are unloaded, so empty items in the list are ignored.
        If Trim(tempMSFG_GST) <> "" Then
            For c1 = LBound(temp_str_arry) To lastindex
                If temp_str_arry(c1) <> "" Then
                    frmmain.MsfgInter.Unload((temp_str_arry(c1)))
                End If
            Next
            Erase temp_str_arry
        End If
        frmmain.MsfgInter.Unload(GetGridIndex(msfgInter_1, "", ""))

        Exit Function

L0:

        ' The error path unloads the listed grids and both temporary grids. targetgridindex2 is
        ' skipped while it is still 0, and the result stays False.
        If Trim(tempMSFG_GST) <> "" Then
            UnloadInterGrids(tempMSFG_GST)
        End If
        UnloadInterGrids(targetgridindex)
        If targetgridindex2 <> 0 Then UnloadInterGrids(targetgridindex2)
        Call msglog(Err.Description & Space(10) & "XportGSTreturnGrid", False, True)
    End Function
End Class
