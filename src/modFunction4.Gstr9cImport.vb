' Handles the GSTR-9C part of the annual GST return. It moves a subwindow's imported-stage marker
' forward and reads it back, and it resets a "Completed" GSTR-9C row to "e-Return Upload" when its
' filing date falls on or after a fixed cutoff and no acknowledgement number is stored. It imports
' GSTR-9C data from the newest JSON file in the uploaded-returns folder, but only if the file's
' GSTIN and period match the open return. gstr9c_tick_import_msg starts that import when a box is
' ticked, and the menu starts it with called_from "MENU". setmnuvisibility_basedonYear sets
' whether a menu entry is shown, and its tag, from a row of the menu list grid.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module modFunction4

    ''' <summary>
    ''' Runs only when ay_First_part is 2020 or later. The marker in the header row's Stage cell
    ''' only moves forward: "O" replaces a "Y", and "E" replaces a "Y" or an "O". Any other current
    ''' value, or any other new_stage_str, leaves the cell as it is.
    ''' </summary>
    Public Sub subwindow_change_imported_char(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal new_stage_str As String)
        On Error GoTo ErrHandler

        Dim str1, new_str As String
        If ay_First_part >= 2020 Then
            ' Calling GetOrSetArgValue with False reads the current marker from between the "±P±"
            ' delimiters. Calling it with True and a value, as below, returns updated text that is
            ' written back into the cell.
            str1 = GetOrSetArgValue(msfg1.TextMatrix(0, GridSWcolid.Stage), "±P±", "±P±", "", False, "")
            If new_stage_str = "O" Then
                If UCase(Trim(str1)) = "Y" Then
                    msfg1.TextMatrix(0, GridSWcolid.Stage) = GetOrSetArgValue(msfg1.TextMatrix(0, GridSWcolid.Stage), "±P±", "±P±", "", True, "O")

                End If
            ElseIf new_stage_str = "E" Then
                ' A marker that is already "E" is left alone, so repeated calls with "E" are
                ' harmless.
                If UCase(Trim(str1)) = "Y" Or UCase(Trim(str1)) = "O" Then
                    msfg1.TextMatrix(0, GridSWcolid.Stage) = GetOrSetArgValue(msfg1.TextMatrix(0, GridSWcolid.Stage), "±P±", "±P±", "", True, "E")
                End If
            End If

        End If
        Exit Sub
ErrHandler:
        ' Errors are logged with the routine's name and are not raised again, so callers keep
        ' running.
        new_str = Err.Description & Space(10) & "subwindow_change_imported_char"
        Call msglog(new_str, False, True)
    End Sub

    ''' <summary>
    ''' Scans from row rw to the last row for the first row whose Name cell matches subwindowname,
    ''' ignoring case and spaces, and returns its "±P±" stage marker through existing_stage_str. If
    ''' no row matches, or the year is before 2020, the caller's value is left unchanged.
    ''' </summary>
    Public Sub update_imported_to_1strow_reqd(ByVal rw As Integer, ByVal subwindowname As String, ByVal msfgtemp As AxwingridCAERPV1.Axwingrid, ByRef existing_stage_str As String)
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim new_str As String

        If ay_First_part >= 2020 Then
            For i = rw To msfgtemp.Rows - 1
                If UCase(Trim(msfgtemp.TextMatrix(i, GridSWcolid.Name))) = UCase(subwindowname) Then
                    existing_stage_str = GetOrSetArgValue(msfgtemp.TextMatrix(i, GridSWcolid.Stage), "±P±", "±P±", "", False, "")
                    Exit For
                End If
            Next
        End If
        Exit Sub

ErrHandler:
        new_str = Err.Description & Space(10) & "update_imported_to_1strow_reqd"
        Call msglog(new_str, False, True)
    End Sub

    ''' <summary>
    ''' Finds the annual subwindow grid, then checks its GSTR9C row. If the row says "Completed",
    ''' the stored filing date is on or after a fixed cutoff, and the stored acknowledgement number
    ''' is blank, the method releases the file lock and writes empty FILESTS, METHOD and F_DT_TM
    ''' values. It then sets the row's status text to "e-Return Upload".
    ''' </summary>
    Public Sub vc_gstr9c_Completed_ec()
        On Error GoTo errlbl
        Dim sw_index As Integer
        Dim i As Integer
        Dim str1 As String
        sw_index = -1
        ' Searches the main grid from row 20 onward for a rate cell of the form "GSTANNUAL+n". For
        ' example, "GSTANNUAL+3" gives sw_index 3, which selects MSFGsw(3).
        For i = 20 To frmmain.msfg1.Rows - 1
            str1 = UCase(Trim(frmmain.msfg1.TextMatrix(i, GridSWcolid.rate)))
            If InStr(1, str1, "GSTANNUAL", CompareMethod.Text) > 0 Then
                If InStr(1, str1, "+", CompareMethod.Binary) > 0 Then
                    If Mid(str1, 1, InStr(1, str1, "+", CompareMethod.Binary) - 1) = "GSTANNUAL" Then
                        ' If the text after "+" is not numeric, CShort raises an error, and the
                        ' error is logged at errlbl.
                        sw_index = CShort(Trim(Mid(str1, InStr(1, str1, "+", CompareMethod.Binary) + 1)))
                        Exit For
                    End If
                End If
                Exit For
            End If

        Next

        If sw_index <> -1 Then
            Dim msfgtemp As AxwingridCAERPV1.Axwingrid
            msfgtemp = frmmain.MSFGsw(sw_index)

            If msfgtemp.Rows > 0 Then
                Dim ackno As String
                Dim rw3 As Integer

                ' The lookup is by group name "GSTR9C" inside the chosen subwindow grid.
                rw3 = GETRowNum_Group("GSTR9C", msfgtemp, "", Nothing)
                If UCase(Trim(msfgtemp.TextMatrix(rw3, GridSWcolid.fd_tm))) = UCase(Trim("Completed")) Then
                    ' An empty stored filing date skips the whole reset.
                    str1 = SetAndGetGST_EreturnStatus("R", "GSTR9C", "F_DT_TM", "", -1, "AFTER_SAVE", msfgtemp, 0, False)
                    If Trim(str1) <> "" Then
                        str1 = VB6.Format(str1, "dd-mmm-yyyy")
                        ' DateDiff counts days from the cutoff to the filing date, so a date on
                        ' the cutoff day gives 0 and still qualifies.
                        If DateDiff(DateInterval.Day, CDate(VB6.Format("27-Feb-2020", "dd-mmm-yyyy")), CDate(str1)) >= 0 Then
                            ackno = SetAndGetGST_EreturnStatus("R", "GSTR9C", "FILEACKNO", "", -1, "AFTER_SAVE", msfgtemp, 0, False)
                            ' Only rows without an acknowledgement number are reset. A row that
                            ' already has one stays "Completed".
                            If Trim(ackno) = "" Then
                                Call UpdateAndRemoveFileLockIdentity(msfgtemp, "GSTR9C", "", True, True, False)
                                Call SetAndGetGST_EreturnStatus("W", "GSTR9C", "FILESTS", "", -1, "AFTER_SAVE", msfgtemp, 0, False)
                                Call SetAndGetGST_EreturnStatus("W", "GSTR9C", "METHOD", "", -1, "AFTER_SAVE", msfgtemp, 0, False)
                                Call SetAndGetGST_EreturnStatus("W", "GSTR9C", "F_DT_TM", "", -1, "AFTER_SAVE", msfgtemp, 0, False)
                                msfgtemp.TextMatrix(rw3, GridSWcolid.fd_tm) = "e-Return Upload"

                            End If
                        End If
                    End If
                End If

            End If
        End If
        Exit Sub
errlbl:
        Dim new_str As String
        new_str = Err.Description & Space(10) & "vc_gstr9c_Completed_ec"
        Call msglog(new_str, False, True)

    End Sub

    ''' <summary>
    ''' The folder is built from the assessment year and the return's name. The newest .json file in
    ''' it is loaded and scanned for "gstin" and "fp" without a JSON parser. The data is imported
    ''' into the GSTR9C group only when the GSTIN equals the GSTIN text box with its spaces removed
    ''' and the year in fp equals ay_First_part. From the menu the user is asked to confirm first.
    ''' From other callers, years from 2020 on never import, and earlier years ask a different
    ''' question.
    ''' </summary>
    Public Sub import_gstr9c_data_from_py_jsonfile(Optional ByRef called_from As String = "")
        On Error GoTo errlbl
        Dim file_fullpath As String = ""

        Dim files As Object
        Dim sendfromfolder As String
        Dim tempstr As String
        Dim total_rates, total_rates_1 As Integer
        Dim resp_req As String
        Dim resp_arr() As String
        Dim rowno As Integer
        Dim tempstr2, year1 As String
        Dim flg10 As Object
        Dim handle_json_file_not_exists As Byte
        Dim import_confirmed As Boolean
        Dim filenum As Integer
        Dim opened_filenum As Integer
        Dim jsonfso As New Scripting.FileSystemObjectClass
        Dim jsonfso_compare As New Scripting.FileSystemObject
        Dim json_tmpstr As String = ""
        Dim name_modify As String

        resp_req = ""
        tempstr2 = ""
        ' The folder name uses the GSTIN without spaces when main grid cell (7,24) reads "GSTIN",
        ' and another text box otherwise.
        If UCase(Trim(frmmain.msfg1.TextMatrix(7, 24))) = "GSTIN" Then
            name_modify = Replace(frmmain.txtname(SameGstintxName.GSTin_Nm).Text, " ", "")
        Else
            name_modify = frmmain.txtname(xlFilterNoFill).Text
        End If

        If ay_First_part >= 2018 Then
            ' For ay_First_part 2020, the year part of the path is "2019-2020".
            sendfromfolder = GSTdata_folder_path & "\E-returns\" & ay_First_part - 1 & "-" & Mid(CStr(ay_First_part), 1, 4) & "\uploaded\" & name_modify & "\Annual\GSTR9C\"

            If jsonfso.FolderExists(sendfromfolder) Then

                files = jsonfso.GetFolder(sendfromfolder).Files

                ' Keeps the .json file with the latest DateLastModified. Ties keep the file met
                ' first, and files with other extensions are ignored.
                For Each flg10 In files
                    If UCase(Trim(jsonfso.GetExtensionName(flg10.path))) = "JSON" Then
                        If Trim(file_fullpath) = "" Then
                            file_fullpath = flg10.path
                        Else

                            If DateTime.Compare(jsonfso_compare.GetFile(flg10.path).DateLastModified, jsonfso_compare.GetFile(file_fullpath).DateLastModified) > 0 Then
                                file_fullpath = flg10.path
                            End If
                        End If
                    End If
                Next

                If Trim(file_fullpath) <> "" Then
                    ' Only menu calls check the option row whose property key is also checked in
                    ' gstr9c_tick_import_msg. If that row is missing, or its "^3|" value is 0, the
                    ' method stops before reading the file, and the objects are released before
                    ' each early exit.
                    If UCase(Trim(called_from)) = "MENU" Then
                        Const str1 As String = "3.50.06.00.00.00"
                        Const msfmpos As Byte = 1
                        rowno = -1
                        rowno = searchforindex(frmfbt.msfg1, str1, 0, msfmpos, False, 255, "")
                        If rowno <> -1 Then
                            Dim prtstr1 As String
                            prtstr1 = UCase(frmfbt.msfg1.TextMatrix(rowno, GridSWcolid.Stage))
                            handle_json_file_not_exists = CByte(Val(GetOrSetArgValue(prtstr1, "^3|", "^", "±C±", False, "")))
                            If handle_json_file_not_exists = 0 Then
                                tempstr2 = "2086"
                                Call MsgWelrezo(tempstr2, "", "", "")
                                jsonfso = Nothing
                                files = Nothing
                                flg10 = Nothing
                                jsonfso_compare = Nothing
                                Exit Sub
                            End If
                        Else
                            jsonfso = Nothing
                            files = Nothing
                            flg10 = Nothing
                            jsonfso_compare = Nothing
                            Exit Sub
                        End If
                    End If

                    filenum = FreeFile
                    ' opened_filenum records the open handle so the error handler can close the
                    ' file if the read fails.
                    FileOpen(filenum, file_fullpath, OpenMode.Input, OpenAccess.Default, OpenShare.Shared, -1)
                    opened_filenum = filenum

                    If Not EOF(filenum) Then
                        ' Reads the whole file as one string. An empty file leaves json_tmpstr
                        ' blank, and then no fields are found.
                        json_tmpstr = InputString(filenum, FileLen(file_fullpath))
                    End If

                    FileClose(filenum)
                    opened_filenum = 0

                    If Trim(json_tmpstr) <> "" Then
                        tempstr2 = ""
                        resp_req = ""
                        ' Skips the seven characters of "resp": and one more. So
                        ' {"resp":{"gstin":... continues from "gstin".
                        json_tmpstr = Mid(json_tmpstr, InStr(1, json_tmpstr, """resp"":", CompareMethod.Text) + (Len("""resp"":") + 1))
                        ' The text is split on commas. Each element then holds one "key":"value"
                        ' pair, and the value is cut out between the colon and the closing quote.
                        resp_arr = Split(json_tmpstr, ",")

                        If json_tmpstr = "" Then
                            total_rates = -1
                        Else
                            total_rates = UBound(resp_arr)
                        End If

                        For total_rates_1 = LBound(resp_arr) To total_rates
                            ' The gstin pair is accepted only when its key starts after the first
                            ' character of the element. The fp pair must start at the very first
                            ' character.
                            If InStr(1, resp_arr(total_rates_1), """gstin"":""", CompareMethod.Text) > 1 Then
                                resp_req = Mid(resp_arr(total_rates_1), InStrRev(resp_arr(total_rates_1), ":") + 2)
                                resp_req = Mid(resp_req, 1, Len(resp_req) - 1)
                            ElseIf InStr(1, resp_arr(total_rates_1), """fp"":""", CompareMethod.Text) = 1 Then
                                tempstr2 = Mid(resp_arr(total_rates_1), InStr(resp_arr(total_rates_1), ":") + 2)
                                tempstr2 = Mid(tempstr2, 1, Len(tempstr2) - 1)

                                ' Scanning stops at fp, so a gstin that appears after fp is never
                                ' captured.
                                Exit For
                            End If
                        Next
                    End If
                    ' The GSTIN must be 15 characters long and fp must be 6 characters long. Any
                    ' other length sends the method to the "not found" message for menu calls.
                    If Len(resp_req) = 15 And Len(tempstr2) = 6 Then
                        ' The year is taken from characters 3 to 6 of fp. For example, fp "032020"
                        ' gives 2020, which must equal ay_First_part.
                        If Replace(frmmain.txtname(SameGstintxName.GSTin_Nm).Text, " ", "") = resp_req And ay_First_part = CDbl(Mid(tempstr2, 3, 4)) Then
                            rowno = -1

                            rowno = GETRowNum_Group("GSTR9C", Nothing, "", Nothing)
                            If rowno <> -1 Then
                                If UCase(Trim(called_from)) = "MENU" Then
                                    tempstr2 = "2088"
                                    tempstr = "JSONYEAR"

                                    ' Builds the year label shown in the confirmation prompt from
                                    ' two-digit parts of AssYear, each reduced by one. For
                                    ' example, "2021-2022" gives "20-21".
                                    year1 = CStr(Val(Mid(AssYear, 3, 2)) - 1) & "-" & CStr(Val(Mid(AssYear, 8, 2)) - 1)

                                    resp_req = ""
                                    If (MsgWelrezo(tempstr2, tempstr, year1, resp_req) = MsgBoxResult.Yes) Then
                                        import_confirmed = True
                                    End If
                                Else
                                    ' Calls that do not come from the menu, such as
                                    ' gstr9c_tick_import_msg, never import for years from 2020 on.
                                    If ay_First_part >= 2020 Then
                                        import_confirmed = False
                                    Else
                                        tempstr2 = "2084"
                                        If (MsgWelrezo(tempstr2, "", "", "") = MsgBoxResult.Yes) Then
                                            import_confirmed = True
                                        End If
                                    End If

                                End If
                                If import_confirmed Then

                                    ImportGSTAllSubtable_fromJson(rowno, "GSTR9C", "", "IMPORT_GSTR9C_DATA_FROM_PY_JSON", file_fullpath, False, 0, False, False, False, False, "", False, False, Nothing)
                                    ' After the import, the time of import is stored under
                                    ' PY_9C_IMP_DT and the return is saved.
                                    readwrite_GSTcomp("W", rowno, GridSWcolid.doc_no, "PY_9C_IMP_DT", Format(Now, "dd-MMM-yyyy HH:mm:ss"), "", 0, Nothing, "GSTR9C")
                                    GSTSave()
                                End If

                            End If
                        Else
                            ' Clearing the path here sends a menu caller to the "not found"
                            ' message below. If the GSTR9C row is missing, the path is kept, so no
                            ' message is shown.
                            file_fullpath = ""
                        End If
                    Else
                        file_fullpath = ""
                    End If

                End If
            End If
            If Trim(file_fullpath) = "" Then
                If UCase(Trim(called_from)) = "MENU" Then
                    tempstr2 = "2085"
                    Call MsgWelrezo(tempstr2, "", "", "")
                End If
            End If

        End If

        jsonfso = Nothing
        files = Nothing
        flg10 = Nothing
        jsonfso_compare = Nothing

        Exit Sub
errlbl:
        Dim err_str As String
        err_str = Err.Description & Space(10) & "import_gstr9c_data_from_py_jsonfile"
        Call msglog(err_str, False, True)
        ' Closes a file left open when an error is raised between FileOpen and FileClose.
        If opened_filenum <> 0 Then
            FileClose(opened_filenum)
        End If

    End Sub
    ''' <summary>
    ''' Starts the JSON import only when all of these hold: it is the GST software, the year is 2018
    ''' or later, importall is not in bulk mode, the annual subwindow is active with caption
    ''' "GSTR-9/9C", and the Description cell of the option row has been ticked. The box must go
    ''' from 0 to a stage value of 1.
    ''' </summary>
    Public Sub gstr9c_tick_import_msg(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByVal col As Integer, ByVal oldvalue As Byte)
        On Error GoTo errlbl
        Dim gstr9c_stage As Byte

        If GST_Software = 1 Then
            If ay_First_part >= 2018 Then

                If importall <> 11 And importall <> xlFilterNoFill Then
                    If special_sw_name = "GSTANNUAL" Then
                        If get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9/9C" Then
                            If msfg1.TextMatrix(row, GridSWcolid.tr_prprty) = "3.50.06.00.00.00" And col = GridSWcolid.Description Then

                                gstr9c_stage = CByte(Val(GetOrSetArgValue(UCase(msfg1.TextMatrix(row, GridSWcolid.Stage)), "^" & col & "|", "^", "±C±", False, "")))
                                If oldvalue = 0 Then
                                    If gstr9c_stage = 1 Then
                                        ' Called without "MENU", so the import runs through the
                                        ' non-menu path, which shows no "not found" message.
                                        import_gstr9c_data_from_py_jsonfile()
                                    End If
                                End If

                            End If

                        End If
                    End If
                End If

            End If
        End If
        Exit Sub
errlbl:
        Call msglog(Err.Description & Space(10) & "gstr9c_tick_import_msg", False, True)
    End Sub
    ''' <summary>
    ''' Returns False when the file is absent, and also when the check raises an error, which is
    ''' logged.
    ''' </summary>
    Public Function is_file_exists_proc(ByVal filePath As String) As Boolean
        Dim objFSO As Scripting.FileSystemObject
        On Error GoTo ErrHandler

        objFSO = New Scripting.FileSystemObject

        If objFSO.FileExists(filePath) Then
            is_file_exists_proc = True
        End If
        objFSO = Nothing

        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "is_file_exists_proc", False, True)
    End Function

    ''' <summary>
    ''' Reads one row of the menu list grid. Column 4 and column 5 hold the year values, column 8
    ''' the month, column 3 a HIDE flag, column 0 the menu name, and column 2 the upload type. Both
    ''' the year and the month must match, or nothing changes and Settag keeps its old value.
    ''' </summary>
    Public Sub setmnuvisibility_basedonYear(ByVal form_name As String, ByVal menulistrow_no As Integer, ByRef Settag As String)
        On Error GoTo ErrHandler

        Dim inst_mth, Financial_year, inst_yr As String
        Dim year_matching, month_matching As Boolean
        Dim doc_typ As String = ""
        inst_mth = Trim(MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 8))
        Financial_year = Trim(MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 4))
        inst_yr = Trim(MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 5))
        year_matching = isYearmatching_inmenulist(Financial_year, inst_yr)

        If year_matching Then
            month_matching = isMonthmatching_inmenulist(inst_mth)
            If month_matching = False Then
                year_matching = False
            End If
        End If
        If year_matching Then
            ' A matching row not flagged HIDE is made visible. A HIDE row is hidden, and its tag
            ' is cleared.
            If UCase(Trim(MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 3))) <> "HIDE" Then

                MenuTbl_Basd_Vsblty_SetTag(form_name, MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 0), MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 6), True, "", MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 7))

                If UCase(Trim(MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 2))) = "GSP" Then
                    Settag = "+GSPOnly+"
                Else
                    If UCase(Trim(MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 2))) = "WEB" Then
                        Settag = "+WEB+"
                    Else
                        If UCase(Trim(MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 2))) = "SETTING" Then
                            form_name = UCase(Trim(form_name))
                            ' Only the 3B form's SAVE and FILE entries pass "GSTR3B" to the
                            ' upload-method lookup. All other SETTING entries pass an empty
                            ' document type.
                            If form_name = "3B" And (MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 0) = "SAVE" Or MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 0) = "FILE") Then
                                doc_typ = "GSTR3B"
                            End If
                            ' For SETTING rows, the tag follows the configured upload method:
                            ' "GSP" gives "+GSP+", and anything else gives "+WEB+". Any upload
                            ' type other than GSP, WEB or SETTING leaves Settag unchanged.
                            If UCase(Trim(GST_EretrunUploadMethod(doc_typ, False))) = "GSP" Then
                                Settag = "+GSP+"
                            Else
                                Settag = "+WEB+"
                            End If
                        End If
                    End If
                End If

            Else
                Settag = ""

                MenuTbl_Basd_Vsblty_SetTag(form_name, MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 0), MDIItax.msfg_menulist.TextMatrix(menulistrow_no, 6), False, "", "")

            End If
        End If

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "setmnuvisibility_basedonYear", False, True)

    End Sub

End Module
