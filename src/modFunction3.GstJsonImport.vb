' Moves GST return data between the application's grids, the online portal and downloaded JSON
' files. compare_labels sorts the first grid on column 5 and copies its column 6 labels into the
' "~" placeholder cells of the second grid. getgstr3b_taxpaid_clckevnt builds a marker-delimited
' parameter string of months, column names and the data folder and passes it to the online login
' routine. gst_import_downloaded_json_files reads the per-period status list kept in cell (7,31)
' of frmmain.msfg1 and imports each DOWNLOADED period's JSON after checking its period and GSTIN.
' It then marks the period IMPORTED and reports periods still pending. Each routine sends runtime
' errors to msglog with its own name instead of raising them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Module modFunction3
	
    ''' <summary>
    ''' Copies labels from one consecutive block of msfggrid1 rows into msfggrid2, filling the "~"
    ''' cells in row-major order (row by row, left to right).
    ''' </summary>
    Public Sub compare_labels(ByVal msfggrid1 As AxwingridCAERPV1.Axwingrid, ByVal msfggrid2 As AxwingridCAERPV1.Axwingrid, ByVal SheetName As String)
        On Error GoTo err_handler
        Dim i, x, j As Integer
        Dim ROW2validation As Integer
        ROW2validation = 0
        ' Col 5 with Row 1 to RowSel Rows-1 is the range the Sort assignment acts on, so row 0
        ' keeps its place.
        msfggrid1.Col = 5
        msfggrid1.Row = 1
        msfggrid1.RowSel = msfggrid1.Rows - 1
        msfggrid1.Sort = wingridCAERPV1.FlexSortConstants.flexSortNumericAscending
        Dim subtraction_flag As Integer
        ' The summary sheet drops its GSTR1 HSN group row from year 2022 onward, so that row never
        ' receives a "~" cell.
        If UCase(Trim(SheetName)) = "GSTR9SUMMARY" And filemodule.ay_First_part >= 2022 Then
            subtraction_flag = 1
        Else
            subtraction_flag = 0
        End If
        If subtraction_flag Then
            For i = 0 To msfggrid1.Rows - 1
                If Trim(msfggrid1.TextMatrix(i, 6)) = "`G`GSTR1_HSN_GRP`G`" Then
                    ' Exit For is needed after RemoveItem because the loop bound was fixed before
                    ' the grid shrank, and only the first matching row is removed.
                    msfggrid1.RemoveItem(i)
                    Exit For
                End If
            Next
        End If
        For i = 0 To msfggrid1.Rows - 1
            ' After the ascending sort, the first row whose column 5 value is 1 starts the block
            ' to copy.
            If (Val(msfggrid1.TextMatrix(i, 5)) = 1) Then
                ROW2validation = i
                For x = 0 To msfggrid2.Rows - 1
                    For j = 0 To msfggrid2.Cols - 1
                        If (InStr(1, msfggrid2.TextMatrix(x, j), "~") > 0) Then
                            msfggrid2.TextMatrix(x, j) = msfggrid1.TextMatrix(i, 6)
                            ' i moves on for each "~" cell found, so the rows after the first one
                            ' are taken in order whatever their column 5 value. Example: if the
                            ' block starts at row 4 and msfggrid2 holds three "~" cells, they
                            ' receive the labels of rows 4, 5 and 6.
                            i = i + 1
                        End If
                    Next j
                Next x
                ' Only the first block is copied; the outer loop ends here.
                Exit For
            End If
        Next i
        Exit Sub
err_handler:
        ' Errors are logged, not raised, so callers carry on with whatever the grids hold at that
        ' point.
        Call msglog((Err.Description & Space(TokenStatistics) & "compare_labels"), False, True)
    End Sub
    ''' <summary>
    ''' Only the GETDATAGSTR3B tag does any work; any other tag returns silently.
    ''' </summary>
    Public Sub getgstr3b_taxpaid_clckevnt(ByVal MenuTag As String)
        On Error GoTo err_handler
        Dim ResponseMsg As String
        Dim goalRequest As String
        Dim constructed_url As String = ""
        Dim GetValueresults As String
        Dim fy_month_str As String
        Dim constructed_os_name_url As String

        Select Case UCase(Trim(MenuTag))
            Case "GETDATAGSTR3B"
                ResponseMsg = "1906"
                Call MsgWelrezo(ResponseMsg, "", "", "")
                goalRequest = "COLNAMESWEBFORGSTR3BGET_TAXPAID"
                GetValueresults = GetGlobalConstantValue(goalRequest, "")
                ' When the first year is 2017 the month list starts at July; any other year lists
                ' all twelve months from April to March.
                If (filemodule.ay_First_part <> 2017) Then
                    fy_month_str = "April" & "|" & "May" & "|" & "June" & "|" & "July" & "|" & "August" & "|" & "September" & "|" & "October" & "|" & "November" & "|" & "December" & "|" & "January" & "|" & "February" & "|" & "March"
                Else
                    fy_month_str = "July" & "|" & "August" & "|" & "September" & "|" & "October" & "|" & "November" & "|" & "December" & "|" & "January" & "|" & "February" & "|" & "March"
                End If
                constructed_os_name_url = ""
                ' Each value sits between a matching pair of markers, such as
                ' $GST_PERIOD_ALL%April|May|...$GST_PERIOD_ALL%, followed by the column names and
                ' GSTdata_folder_path in the same style.
                constructed_os_name_url = constructed_os_name_url & "$GST_PERIOD_ALL%" & fy_month_str & "$GST_PERIOD_ALL%$COLNAMESFROMSW%" & GetValueresults & "$COLNAMESFROMSW%$GSTDP%" & GSTdata_folder_path & "$GSTDP%"
                constructed_url = constructed_os_name_url
                Call display_chrome_automation_frame(False, "")
                ' The frame is shown with False before the login routine receives the built string
                ' under the GSTR3B_GETTAXPAID key.
                Call GST_OnlineMenuloginBasedonId("GSTR3B_GETTAXPAID", constructed_url, True, False)

        End Select
        Exit Sub
err_handler:
        Call msglog((Err.Description & Space(TokenStatistics) & "getgstr3b_taxpaid_clckevnt"), False, True)
    End Sub
    ''' <summary>
    ''' Imports every period marked DOWNLOADED for the form named by FormName and records the result
    ''' back into the status list. It then shows a summary message and, if any period is still
    ''' REQUESTED, arms frmmain.timerLinkWindow. FormName is only read.
    ''' </summary>
    Public Sub gst_import_downloaded_json_files(ByRef FormName As String)
        On Error GoTo err_handler
        Dim gstno_flder As String
        Dim column_data_arr() As String
        Dim i As Integer
        Dim is_web_requested_avlbl As Boolean = False
        Dim FSO As New Scripting.FileSystemObject
        Dim row As Integer
        Dim backup_done As Boolean
        Dim ScriptData As String = ""
        Dim url_actual_DATA As String = ""
        Dim year_substr As String = ""
        Dim file_path As String
        Dim f1 As Integer
        Dim opened_file_no As Integer
        Dim ScriptData_arr() As String
        Dim xi As Integer
        Dim json_selected_FY_mismatch As Boolean
        Dim json_gstin As String = ""
        Dim j As Integer
        Dim MonNumber As Integer
        Dim fpDate As String
        Dim QuarterlyMatch As Boolean = False
        Dim GSTRMonth_str As String
        Dim i_new As Integer
        Dim row_new_int As Integer
        Dim GSTIN_val_Code_str As String
        Dim Web_and_Activity As String = ""
        Dim NOTAVAILABLE_mon_list_gstr1 As String = ""
        Dim Formname_gstno As String = ""
        Dim gstr3b_present As Boolean = False
        Dim GSTR_value As String
        Dim MsgWelrezo_temp_str As String
        Dim response_num As String
        Dim GSTR_Month_no As Integer
        Dim Month_name_str() As String
        Dim month_parts_arr() As String
        Dim import_flg As Boolean
        Dim subvals As String

        Dim goalRequest As String
        Dim constructed_os_name_url As String
        Dim GetValueresults As String

        goalRequest = "GST_BLOCKFORMSMENU"
        GetValueresults = GetGlobalConstantValue(goalRequest, "")
        constructed_os_name_url = Trim(FormName)
        ' The first two characters of this form's entry in GST_BLOCKFORMSMENU are read as a month
        ' number. For GSTR1 that month is the cutoff for listing unavailable periods; a
        ' non-numeric value raises and ends the routine through err_handler.
        subvals = getArgColVal(constructed_os_name_url, GetValueresults)
        MonNumber = CShort(Mid(subvals, 1, 2))

        ' The status list holds "|"-separated entries shaped like "#period$STATUS,...,filepath";
        ' the status is item 0 and the JSON path is item 2.
        gstno_flder = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(FormName)) & "GETALL", 0)
        If UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_QUATER_IDENTITY", "")))) = "QUATERLY" Then
            QuarterlyMatch = True
        End If
        ' The GSTIN comes from the grid formula with spaces removed, and each JSON file's gstin
        ' must match it.
        GSTIN_val_Code_str = Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", "")
        If Trim(gstno_flder) <> "" Then
            column_data_arr = Split(gstno_flder, "|", -1)
            If (gstno_flder = "") Then
                j = -1
            Else
                j = UBound(column_data_arr)
            End If
            ' VB evaluates the bound j once when the loop starts, so the later reuse of j inside
            ' the loop does not change the number of entries visited.
            For i = LBound(column_data_arr) To j
                If Trim(column_data_arr(i)) <> "" Then
                    row_new_int = InStr(1, column_data_arr(i), "#") + 1
                    i_new = InStr(1, column_data_arr(i), "$")
                    ' The period label lies between "#" and "$". If an entry has no "$", the
                    ' length is negative, and the error ends the whole routine.
                    GSTRMonth_str = Mid(column_data_arr(i), row_new_int, i_new - row_new_int)
                    If Trim(GSTRMonth_str) <> "" Then
                        GSTR_value = Trim(GetOrSetArgValue(column_data_arr(i) & "|", "#" & GSTRMonth_str & "$", "|", "", False, ""))
                        Month_name_str = Split(GSTR_value, ",", -1)
                        If (GSTR_value = "") Then
                            j = -1
                        Else
                            j = UBound(Month_name_str)
                        End If
                        If Month_name_str(0) = "DOWNLOADED" Then
                            ' The backup runs once, before the first DOWNLOADED period, and only
                            ' if such a period exists.
                            If Not backup_done Then
                                backup_file_before_import()
                                backup_done = True
                            End If
                            GSTR_Month_no = -1
                            ' In quarterly mode the part after the first hyphen of the period
                            ' label is turned into a month number; otherwise RetrunMonthNumber
                            ' converts the whole label.
                            If QuarterlyMatch Then
                                month_parts_arr = Split(GSTRMonth_str, "-")
                                If GSTRMonth_str = "" Then
                                    j = -1
                                Else
                                    j = UBound(month_parts_arr)
                                End If
                                GSTR_Month_no = CShort(month_in_word(month_parts_arr(1), 2))
                            Else
                                GSTR_Month_no = CShort(RetrunMonthNumber(GSTRMonth_str))
                            End If
                            file_path = Trim(Month_name_str(2))
                            ' A missing file sets GSTR_Month_no to -1, which skips the import and
                            ' leaves the status as DOWNLOADED.
                            If FSO.FileExists(file_path) Then
                                f1 = FreeFile()
                                FileOpen(f1, file_path, OpenMode.Input, , OpenShare.Shared)
                                opened_file_no = f1
                                ' The whole file is read into one string; FileClose runs before
                                ' any parsing so the handle is released early.
                                If Not EOF(f1) Then ScriptData = InputString(f1, CInt(FileLen(file_path)))
                                FileClose(f1)
                                opened_file_no = 0
                                If Trim(ScriptData) <> "" Then
                                    fpDate = ""
                                    json_selected_FY_mismatch = False
                                    json_gstin = ""
                                    ' Keeps the text after the "resp": key plus one more
                                    ' character, since InStr gives the key's first position and
                                    ' the key is 7 characters long.
                                    ScriptData = Mid(ScriptData, InStr(1, ScriptData, """resp"":", CompareMethod.Text) + 8)
                                    ' The JSON is split on commas rather than parsed. A gstin
                                    ' piece must have "gstin":" after its first character, while
                                    ' an fp piece must start with "fp":". The scan stops at fp, so
                                    ' a gstin that appears after fp is never read.
                                    ScriptData_arr = Split(ScriptData, ",", -1)
                                    If (ScriptData = "") Then
                                        j = -1
                                    Else
                                        j = UBound(ScriptData_arr)
                                    End If
                                    For xi = LBound(ScriptData_arr) To j
                                        If InStr(1, ScriptData_arr(xi), """gstin"":""", CompareMethod.Text) > 1 Then
                                            ' For the piece {"gstin":"ABC", skipping past the
                                            ' first colon and the opening quote leaves ABC", and
                                            ' the next line removes the closing quote.
                                            json_gstin = Mid(ScriptData_arr(xi), InStr(ScriptData_arr(xi), ":") + 2)
                                            json_gstin = Mid(json_gstin, 1, Len(json_gstin) - 1)
                                        ElseIf InStr(1, ScriptData_arr(xi), """fp"":""", CompareMethod.Text) = 1 Then
                                            fpDate = Mid(ScriptData_arr(xi), InStr(ScriptData_arr(xi), ":") + 2)
                                            fpDate = Mid(fpDate, 1, Len(fpDate) - 1)
                                            Exit For
                                        End If
                                    Next
                                    ' fp holds the month in its first two characters and the year
                                    ' after them. For fp 022024, month 2 must equal the expected
                                    ' period number, and because it lies in January to March,
                                    ' "2024" must equal the four characters of AssYear from
                                    ' position 6. Months 4 to 12 are checked against ay_First_part
                                    ' instead.
                                    If Trim(fpDate) <> "" Then
                                        url_actual_DATA = Mid(fpDate, 1, 2)
                                        year_substr = Mid(fpDate, 3, Len(fpDate) - 2)
                                        If Val(url_actual_DATA) <> GSTR_Month_no Then
                                            json_selected_FY_mismatch = True
                                        ElseIf Val(url_actual_DATA) = 1 Or Val(url_actual_DATA) = 2 Or Val(url_actual_DATA) = 3 Then
                                            If year_substr <> Mid(AssYear, 6, 4) Then
                                                json_selected_FY_mismatch = True
                                            End If
                                        Else
                                            If year_substr <> ay_First_part Then
                                                json_selected_FY_mismatch = True
                                            End If
                                        End If
                                        If json_selected_FY_mismatch Then
                                            Call msglog("month year mismatch - json mass download & import." & "  json_month: " & url_actual_DATA & " json_year: " & year_substr & " Month_DB: " & GSTR_Month_no & " Fyear_DB: " & AssYear & Space(TokenStatistics) & "GST_UnzipDwnlodedJsonFile", False, True)
                                        End If
                                    End If
                                    ' This check runs even when no fp was found; a file with no
                                    ' gstin gives an empty value and therefore counts as a
                                    ' mismatch.
                                    If Trim(UCase(json_gstin)) <> Trim(UCase(GSTIN_val_Code_str)) Then
                                        json_selected_FY_mismatch = True
                                        Call msglog("GSTIN year mismatch - json mass download & import." & "  json_GSTIN: " & json_gstin & " GSTIN_DB: " & GSTIN_val_Code_str & "json_month: " & url_actual_DATA & " json_year: " & year_substr & " Month_DB: " & GSTR_Month_no & " Fyear_DB: " & AssYear & Space(TokenStatistics) & "gst_import_downloaded_json_files", False, True)
                                    End If
                                    ' Any mismatch cancels the import for this period only, and
                                    ' its status stays DOWNLOADED.
                                    If json_selected_FY_mismatch Then GSTR_Month_no = -1
                                End If
                            Else
                                GSTR_Month_no = -1
                            End If
                            If GSTR_Month_no <> -1 Then
                                ' Each change to frmfbt.mass_web_get_import is wrapped in
                                ' Avoidformloadforvarref = 1 and 0. The flag is 1 while the month
                                ' window opens and set back to 0 once it has opened.
                                Avoidformloadforvarref = 1
                                frmfbt.mass_web_get_import = 1
                                Avoidformloadforvarref = 0
                                If OpenGST_SubWindow("GST_MONTH", CByte(GSTR_Month_no), False) Then
                                    Avoidformloadforvarref = 1
                                    frmfbt.mass_web_get_import = 0
                                    Avoidformloadforvarref = 0
                                    If Not import_flg Then import_flg = True
                                    row = -1
                                    ' The form's group row in the main grid is the target of the
                                    ' import; -1 skips it.
                                    row = GETRowNum_Group(UCase(Trim(FormName)), Nothing, "", Nothing)
                                    If Not row = -1 Then
                                        ImportGSTAllSubtable_fromJson(row, UCase(Trim(FormName)), "", "WebDownAndImport", Trim(Month_name_str(2)), False, 0, False, False, True, False, "", False, False, Nothing)
                                        ' The status list is read again from the cell, this period
                                        ' is rewritten as "IMPORTED,<timestamp>" and the list is
                                        ' stored back. GSTSave then runs after every imported
                                        ' period, not once at the end.
                                        Web_and_Activity = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(FormName)) & "GETALL", 0)
                                        Web_and_Activity = GetOrSetArgValue(Web_and_Activity, "#" & GSTRMonth_str & "$", "|", "", True, "IMPORTED," & Format(Now(), "dd-MMM-yyyy hh:mm:ss"))
                                        frmmain.msfg1.TextMatrix(7, 31) = SetSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), UCase(Trim(FormName)) & "GETALL", Web_and_Activity, 0)
                                        Call GSTSave()
                                    End If
                                End If
                            End If
                        Else
                            ' REQUESTED sets is_web_requested_avlbl and NOTREQUESTED sets
                            ' gstr3b_present; both add the period to the comma-separated
                            ' Formname_gstno list.
                            If UCase(Trim(Month_name_str(0))) = "REQUESTED" Or UCase(Trim(Month_name_str(0))) = "NOTREQUESTED" Then

                                If UCase(Trim(Month_name_str(0))) = "REQUESTED" Then is_web_requested_avlbl = True Else gstr3b_present = True

                                If Trim(Formname_gstno) = "" Then
                                    Formname_gstno = GSTRMonth_str
                                Else
                                    Formname_gstno = Formname_gstno & ", " & GSTRMonth_str
                                End If
                            ElseIf UCase(Trim(Month_name_str(0))) = "NOTAVAILABLE" Then
                                Dim is_month_greater_FY As Boolean
                                If UCase(Trim(FormName)) = "GSTR1" Then
                                    is_month_greater_FY = False
                                    ' For GSTR1 an unavailable period is listed only if its
                                    ' priority is at or before that of the GST_BLOCKFORMSMENU
                                    ' month. For example, MonNumber 9 compares against
                                    ' MonthName(9), which is "September". Other forms list every
                                    ' unavailable period.
                                    If Gstgetmonthpriority(GSTRMonth_str) <= Gstgetmonthpriority(MonthName(MonNumber)) Then
                                        is_month_greater_FY = True
                                    End If
                                Else
                                    is_month_greater_FY = True
                                End If
                                If is_month_greater_FY Then
                                    If Trim(NOTAVAILABLE_mon_list_gstr1) = "" Then
                                        NOTAVAILABLE_mon_list_gstr1 = GSTRMonth_str
                                    Else
                                        NOTAVAILABLE_mon_list_gstr1 = NOTAVAILABLE_mon_list_gstr1 & ", " & GSTRMonth_str
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' The annual-return window is opened, and the summary messages shown, only when at least
        ' one period was imported in this run.
        If import_flg Then
            Avoidformloadforvarref = 1
            frmfbt.mass_web_get_import = 1
            Avoidformloadforvarref = 0
            Call OpenGST_SubWindow("GST_ANNUALRETURN", 0, False)
            Avoidformloadforvarref = 1
            frmfbt.mass_web_get_import = 0
            Avoidformloadforvarref = 0
            ' Here no period was REQUESTED or NOTREQUESTED, so message 1899 reports that nothing
            ' is pending, or 1953 names the unavailable periods.
            If Not is_web_requested_avlbl And Not gstr3b_present Then
                If Trim(NOTAVAILABLE_mon_list_gstr1) = "" And Trim(Formname_gstno) = "" Then
                    response_num = "1899"
                    Call MsgWelrezo(response_num, "", "", "")
                Else
                    If Trim(Formname_gstno) <> "" Then
                        MsgWelrezo_temp_str = "GST_RET|MONTHS"
                        ' FormName "GSTR1" becomes "GSTR-1" for the message text.
                        GSTR_value = "GSTR-" & Trim(Replace(Trim(FormName), "GSTR", "", 1, -1, CompareMethod.Text))
                        GSTR_value = GSTR_value & "|" & Formname_gstno
                        response_num = "1979"
                        Call MsgWelrezo(response_num, MsgWelrezo_temp_str, GSTR_value, "")
                    Else
                        If (Trim(NOTAVAILABLE_mon_list_gstr1) <> "") Then
                            MsgWelrezo_temp_str = "GST_RET|MONTHS"
                            GSTR_value = "GSTR-" & Trim(Replace(Trim(FormName), "GSTR", "", 1, -1, CompareMethod.Text))
                            GSTR_value = GSTR_value & "|" & NOTAVAILABLE_mon_list_gstr1
                            response_num = "1953"
                            Call MsgWelrezo(response_num, MsgWelrezo_temp_str, GSTR_value, "")
                        End If
                    End If
                End If
            End If
        End If
        If is_web_requested_avlbl Then
            frmmain.timerLinkWindow.Tag = ""
            ' The tag is rebuilt in "#KEY$value|" form. FINYEAR joins ay_First_part, a hyphen and
            ' the two characters of AssYear from position 8. The interval of 60000 ms makes the
            ' timer fire every minute.
            frmmain.timerLinkWindow.Tag = frmmain.timerLinkWindow.Tag & "#FORMNAME$" & FormName & "|"
            frmmain.timerLinkWindow.Tag = frmmain.timerLinkWindow.Tag & "#VALUE$" & "0" & "|"
            frmmain.timerLinkWindow.Tag = frmmain.timerLinkWindow.Tag & "#GSTIN$" & UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) & "|"
            frmmain.timerLinkWindow.Tag = frmmain.timerLinkWindow.Tag & "#FINYEAR$" & ay_First_part & "-" & Mid(AssYear, 8, 2) & "|"
            frmmain.timerLinkWindow.Interval = "60000"
            frmmain.timerLinkWindow.Enabled = True
        End If
        If gstr3b_present Or is_web_requested_avlbl Then
            ' Message 2041 speaks of quarters for GSTR4 and of months for every other form;
            ' "GSTR3B" appears in it as "3B".
            If UCase(Trim(FormName)) = "GSTR4" Then
                MsgWelrezo_temp_str = "FORM|PERIODICITY"
                GSTR_value = Replace(FormName, "GSTR", "") & "|" & "quarters"
                response_num = "2041"
                Call MsgWelrezo(response_num, MsgWelrezo_temp_str, GSTR_value, "")
            Else
                MsgWelrezo_temp_str = "FORM|PERIODICITY"
                GSTR_value = Replace(FormName, "GSTR", "") & "|" & "months"
                response_num = "2041"
                Call MsgWelrezo(response_num, MsgWelrezo_temp_str, GSTR_value, "")
            End If
        End If
        FSO = Nothing
        Exit Sub
err_handler:
        FSO = Nothing
        ' opened_file_no is nonzero only between FileOpen and FileClose, so the handler closes a
        ' file only when a read failed partway.
        If opened_file_no <> 0 Then
            FileClose(opened_file_no)
        End If
        Call msglog((Err.Description & Space(TokenStatistics) & "gst_import_downloaded_json_files"), False, True)
    End Sub
End Module
