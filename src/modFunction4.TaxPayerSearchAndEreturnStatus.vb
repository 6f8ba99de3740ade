' Builds taxpayer-search requests from a grid of GSTN numbers, and works out e-return workflow
' steps from status strings stored in grid cells. SendDetailsToSearchTaxPayer sorts the grid's
' first column and joins the distinct values with "|". It wraps them in $NAME% markers and passes
' them either to a response reader or to a Chrome automation login. WRITEEreturnStp_BasdOnStats
' writes a step label into column 4 of a group's row, using VC_CheckGST_EreturnStatus and
' VC_SetAndGetGST_EreturnStatus. Those two read the column 35 status of the category row that
' matches the group and the customer details.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction4

    Public Sub SendDetailsToSearchTaxPayer(ByVal msfgtemp As Object, ByVal customerlist As Boolean, ByVal isGSP As Boolean, ByVal ismass As Boolean, Optional ByVal is_reupdate_case As Boolean = False)
        'Setting the selected gstn number
        On Error GoTo ErrHand
        Dim arg_parammeter As String
        Dim arrLen As String
        Dim folderstr As String
        Dim cnt As Integer
        ' Selecting the whole first column from row 0 and sorting it ascending puts equal GSTNs
        ' next to each other, so the loop below only compares neighbours to drop duplicates. For
        ' example, sorted "A","A","B" gives "A|B".
        msfgtemp.Col = 0
        msfgtemp.Row = 0
        msfgtemp.RowSel = msfgtemp.Rows - 1
        msfgtemp.ColSel = 0
        msfgtemp.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringAscending
        folderstr = msfgtemp.TextMatrix(0, 0)
        For cnt = 1 To msfgtemp.Rows - 1
            Dim tempstr1, tempstr2 As String
            tempstr1 = Trim(msfgtemp.TextMatrix(cnt - 1, 0))
            tempstr2 = Trim(msfgtemp.TextMatrix(cnt, 0))
            ' The comparison trims both values, but the value appended below is untrimmed.
            If (tempstr1 = tempstr2) Then
            Else
                folderstr = folderstr & "|" & msfgtemp.TextMatrix(cnt, 0)
            End If
        Next
        Dim ismass_param As String
        If (ismass = True) Then
            ismass_param = "YES"
        Else
            ismass_param = "NO"
        End If
        ' Each value sits between a matching pair of $NAME% markers. rowsel is not declared in
        ' this method.
        arg_parammeter = "$GSTN_LIST%" + folderstr + "$GSTN_LIST%" + "$ISMASS%" + ismass_param + "$ISMASS%" + "$CUR_ROW%" & rowsel & "$CUR_ROW%"
        If customerlist Then
            arg_parammeter = arg_parammeter + "$CUSTOMERLIST%YES$CUSTOMERLIST%"
        End If

        ' The GSP path sends the parameters straight to ReadGST_Response. The re-update flag is
        ' only appended on the Chrome path, after any customer-list marker.
        If (isGSP = True) Then
            Call ReadGST_Response("TAXPAYER_DETAILS", "", "", "", "", "", 0, arg_parammeter)
        Else
            display_chrome_automation_frame(False, "")
            If (is_reupdate_case = True) Then
                arg_parammeter = arg_parammeter + ChromeCmdlineformat("YES", "IS_REUPDATE_CASE", "")
            End If
            ' A mass search logs in by id with the mass search key. A single search goes through
            ' LoginToIT_Chrom with the GST_MASS_SEARCHTAXPAYER key.
            If (ismass = True) Then
                ''''mass prrojects
                Call GST_OnlineMenuloginBasedonId("GST_LOGIN_MASS_SEARCHTAXPAYER", arg_parammeter, True, True)
            Else
                Call LoginToIT_Chrom("GST_MASS_SEARCHTAXPAYER", arg_parammeter, True, False, "", False, "", False)
            End If
        End If
        Exit Sub
ErrHand:
        ' Errors are logged and not raised again, so any steps after the failing line are skipped.
        Call msglog(Err.Description & Space(10) & "SendDetailsToSearchTaxPayer", False, True)
    End Sub

    Public Sub WRITEEreturnStp_BasdOnStats(ByVal GrpID As String, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal Arrayindex As Integer)
        On Error GoTo ErrHand

        Dim rowno As Integer
        Dim tmp_str As String
        Dim new_summary_value As String
        Dim extract_arr() As String
        ' A negative row means the group is not in the grid, so nothing is written.
        rowno = GETRowNum_Group(GrpID, msfg1, "", Nothing)
        If rowno >= 0 Then
            If (UCase(Trim(GrpID)) = "GSTR1") Then
                ' For GSTR1 the status comes from the AFTER_SAVE lookup. The checks run in order:
                ' FILESTS "P" gives Completed, then SUBMITSTS "P" gives File, and otherwise the
                ' JSON status picks the upload label.
                new_summary_value = VC_SetAndGetGST_EreturnStatus(GrpID, Arrayindex, "AFTER_SAVE")
                If UCase(Trim(getSpaceColSpecialStringValues(new_summary_value, "FILESTS", 0))) = "P" Then
                    msfg1.TextMatrix(rowno, 4) = "Completed"
                ElseIf UCase(Trim(getSpaceColSpecialStringValues(new_summary_value, "SUBMITSTS", 0))) = "P" Then
                    msfg1.TextMatrix(rowno, 4) = "File"
                Else

                    ' Only "P" adds the Submit step. "PE" or empty falls through to plain upload.
                    If VC_CheckGST_EreturnStatus(GrpID, Arrayindex) = "P" Then
                        msfg1.TextMatrix(rowno, 4) = "e-Return Upload/Submit"
                    Else
                        msfg1.TextMatrix(rowno, 4) = "e-Return Upload"
                    End If

                End If
            Else
                ' Other groups read their summary from the fixed cell at row 2, column 39 instead
                ' of the status lookup.
                new_summary_value = msfg1.TextMatrix(2, 39)
                If UCase(Trim(getSpaceColSpecialStringValues(new_summary_value, "FILESTS", 0))) = "P" Then
                    msfg1.TextMatrix(rowno, 4) = "Completed"
                ElseIf UCase(Trim(getSpaceColSpecialStringValues(new_summary_value, "SUBMITSTS", 0))) = "P" And UCase(Trim(getSpaceColSpecialStringValues(new_summary_value, "OFFSETSTS", 0))) <> "P" Then
                    If get_result_from_formula(msfg1, GetGlobalConstantValue("GSTR3B_OFFSET_APPLICABLE", "")) = "Y" Then
                        msfg1.TextMatrix(rowno, 4) = "e-Payment/Set-off Liability"
                    Else
                        msfg1.TextMatrix(rowno, 4) = "File"
                    End If
                ElseIf UCase(Trim(getSpaceColSpecialStringValues(new_summary_value, "OFFSETSTS", 0))) = "P" Then
                    msfg1.TextMatrix(rowno, 4) = "File"
                Else
                    If (UCase(Trim(GrpID)) = "GSTR3B") Then
                        If (rowno >= 0) Then
                            msfg1.TextMatrix(rowno, 4) = "Save/ e-Pay/ Set-off/ File"
                        End If
                    Else
                        msfg1.TextMatrix(rowno, 4) = "e-Return Upload/Submit"
                    End If
                End If
            End If
        End If


        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "WRITEEreturnStp_BasdOnStats", False, True)
    End Sub

    ''' <summary>
    ''' Returns "P", "PE" or an empty string. Any other status collapses to empty.
    ''' </summary>
    Public Function VC_CheckGST_EreturnStatus(ByVal frmname As String, ByVal Arrayindex As Integer) As String
        VC_CheckGST_EreturnStatus = ""
        On Error GoTo ErrHand
        Dim GrpID As String
        Dim eretStatus As String
        Dim eRetStatus_Key As String
        Dim eRetStatus_AllKey As String

        ' Strips a "Form_" prefix, ignoring case, so that both form names and bare group IDs can
        ' be passed in.
        GrpID = Replace(frmname, "Form_", "", 1, -1, vbTextCompare)
        If Trim(GrpID) = "" Then
            Exit Function
        End If
        eRetStatus_Key = "JSONSTATUS"
        eRetStatus_AllKey = "JSONSTATUS_HISTORY"
        eretStatus = UCase(Trim(getSpaceColSpecialStringValues(VC_SetAndGetGST_EreturnStatus(GrpID, Arrayindex, ""), eRetStatus_Key, 0)))
        ' When the current JSONSTATUS is not P or PE, the semicolon-separated history is searched
        ' instead. For example, "X;PE;P" is wrapped to ";X;PE;P;", which contains ";P;", so P wins
        ' over PE. A history with no ";" is kept as it is and still passes below only if it equals
        ' P or PE.
        If Trim(eretStatus) = "" Or (eretStatus <> "P" And eretStatus <> "PE") Then
            eretStatus = UCase(Trim(getSpaceColSpecialStringValues(VC_SetAndGetGST_EreturnStatus(GrpID, Arrayindex, ""), eRetStatus_AllKey, 0)))
            If InStr(1, eretStatus, ";") > 0 Then
                If (InStr(1, ";" + eretStatus + ";", ";P;", vbTextCompare) > 0) Then
                    eretStatus = "P"
                ElseIf (InStr(1, ";" + eretStatus + ";", ";PE;", vbTextCompare) > 0) Then
                    eretStatus = "PE"
                End If
            End If
        End If
        If eretStatus = "P" Or eretStatus = "PE" Then
            VC_CheckGST_EreturnStatus = eretStatus
        End If
        Exit Function
ErrHand:
        Call msglog(Err.Description & Space(10) & "VC_CheckGST_EreturnStatus", False, True)

    End Function

    ''' <summary>
    ''' Returns vbNullString when the group does not match cell (2,43), when no category is found,
    ''' or when no customer entry matches.
    ''' </summary>
    Public Function VC_SetAndGetGST_EreturnStatus(ByVal GSTR_Group_ID As String, ByVal findex As Integer, Optional ByVal EreturnStage As String = "")
        On Error GoTo EndPart
        VC_SetAndGetGST_EreturnStatus = vbNullString
        Dim frmfbt_msfg As AxwingridCAERPV1.Axwingrid
        Dim folder_name, folder_path As String
        Dim row_index, cat_row_index, cnt, cnt1 As Integer
        Dim cust_details As String
        Dim cust_details_arr() As String
        Dim ubound_val As Integer
        Dim SliceStatus As String
        folder_name = ""
        GSTR_Group_ID = Replace(GSTR_Group_ID, "Form_", "", 1, -1, vbTextCompare)
        If Trim(GSTR_Group_ID) = "" Then
            Exit Function
        End If
        ' Reads frmfbt's grid when that form is loaded, otherwise the main form's grid at findex.
        If IsFormLoaded("frmfbt", "") Then
            frmfbt_msfg = frmfbt.msfg1
        Else
            frmfbt_msfg = frmmain.MSFGsw(findex)
        End If
        ' Cell (2,43) holds the active group ID, and cell (2,44) holds a semicolon list of
        ' customer details.
        If (UCase(Trim(frmfbt_msfg.TextMatrix(2, 43))) = UCase(GSTR_Group_ID)) Then
            cust_details = Trim(frmfbt_msfg.TextMatrix(2, 44))
            If (Trim(cust_details) <> "") Then
                cust_details_arr = Split(cust_details, ";")
            End If
            If (cust_details = "") Then
                ubound_val = -1
            Else
                ubound_val = UBound(cust_details_arr)
            End If
            ' The scan stops at the first row whose column 0 contains "+", or at the first row
            ' whose DAT file folder contains \group\. For example, a File value of "FORM_GSTR1"
            ' becomes "\GSTR1\", which matches GSTR1.
            For cnt = 0 To frmfbt_msfg.Rows - 1
                If (InStr(1, frmfbt_msfg.TextMatrix(cnt, 0), "+") > 0) Then
                    Exit For
                End If

                If (InStr(1, frmfbt_msfg.TextMatrix(cnt, 27), "$%DATFILE$%", vbTextCompare) > 0) Then
                    Dim DatFilename As String
                    DatFilename = getSpaceColSpecialStringValues(Trim(frmfbt_msfg.TextMatrix(cnt, 27)), "DATFILE", 0)
                    folder_path = "\" + Trim(Replace(getArgColVal("File", DatFilename), "FORM_", "", 1, -1, vbTextCompare)) + "\"

                    If (InStr(1, folder_path, "\" + GSTR_Group_ID + "\", vbTextCompare) > 0) Then
                        folder_name = Trim(getArgColVal("Category", DatFilename))
                        Exit For
                    End If
                End If
            Next

            'Getting the status form Summary Files Mapping  column
            SliceStatus = UCase(Trim(EreturnStage))
            ' AFTER_SAVE returns column 35 of the row where the scan above stopped, and the
            ' category search is skipped.
            If (SliceStatus = "AFTER_SAVE") Then
                'Same row then return the status
                VC_SetAndGetGST_EreturnStatus = Trim((frmfbt_msfg.TextMatrix(cnt, 35)))
                Exit Function
            End If
            If (Trim(folder_name) <> "") Then
                ' searchforcategory finds the category row from cnt onward. The loop then walks
                ' the rows whose column 14 equals the category and stops at the first row where it
                ' differs.
                cnt = searchforcategory(frmfbt_msfg, folder_name, cnt, 0, "")
                For row_index = cnt To frmfbt_msfg.Rows - 1

                    If (Trim((frmfbt_msfg.TextMatrix(row_index, 14))) = Trim(folder_name)) Then
                        If (Trim(cust_details) <> "") Then
                            For cnt1 = LBound(cust_details_arr) To ubound_val
                                'Work sheet present then return the status
                                If ((InStr(1, frmfbt_msfg.TextMatrix(row_index, 17), Trim(cust_details_arr(cnt1)) + "+")) > 0) Then
                                    VC_SetAndGetGST_EreturnStatus = frmfbt_msfg.TextMatrix(row_index, 35)
                                    Exit Function
                                End If
                            Next
                        Else
                            ' With no customer details, the first category row returns an empty
                            ' result.
                            Exit Function
                        End If
                    Else
                        Exit For
                    End If
                Next
            End If
        End If
        Exit Function
EndPart:
        ' The error is only logged, so the result stays vbNullString unless a status was already
        ' assigned.
        Call msglog(Err.Description & Space(10) & "VC_SetAndGetGST_EreturnStatus", False, True)
    End Function

End Module
