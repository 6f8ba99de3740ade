' Helpers for a grid-based data-entry screen and its licence checks, all logging failures through
' msglog and falling back to a default result instead of raising. The grid routines read row
' metadata from fixed columns (11, 13, 8, 9, 20, 27) to decide whether a cell can be undone, which
' columns are flagged by an IOCOLORNR marker, and how a %G% formula resolves to another row's
' cell. A separate routine runs an external helper process and exchanges results with it through a
' text file matched by a random ID. The remaining functions turn registration values from
' CommonObj into renewal and product flags, check a dated upload-permission file, and add extra
' print columns from an amendment list.
Imports System.ServiceModel
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports Scripting
Imports System.Runtime.InteropServices
Imports System.Security

Partial Module modFunction3

    Public Function oldvalue_for_escapepress(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal txtinput As System.Windows.Forms.TextBox, ByVal lstsalaryitems As WinListBox, ByVal iRow As Integer, ByVal iCol As Integer) As Boolean
        'This function is called on  keydown as well as keypress
        'if key press this function does not do much of the undo stuff as the last char of the old str itself gets removed automatically
        'if keydown this function does the undo and also restores old cell value

        On Error GoTo errigno1

        ' Undo applies only to the cell recorded in UndoEvent_RowSel/UndoEvent_ColSel; any other
        ' cell leaves the function returning False.
        If iRow = UndoEvent_RowSel And iCol = UndoEvent_ColSel Then
            ' Column 11 holds a comma list of the row's editable columns; wrapping both sides in
            ' commas keeps column 1 from matching inside ",11,".
            If InStr(1, "," & Trim(msfg1.get_TextMatrix(iRow, 11)) & ",", "," & CStr(iCol) & ",") > 0 Then
                ' Rows carrying the $%NBL$% marker are restored only when there is a non-blank old
                ' value, so a blank value is never written back into them.
                If InStr(1, msfg1.get_TextMatrix(iRow, 27), "$%NBL$%", vbTextCompare) = 0 _
                Or (InStr(1, msfg1.get_TextMatrix(iRow, 27), "$%NBL$%", vbTextCompare) > 0 And Trim(OldValue_forUndoCheck) <> "") Then

                    'restoring the value
                    placetxtflag = True
                    ' placetxtflag is True only while the textbox text is assigned, so any code
                    ' that reads this shared flag can tell that the change came from here.
                    txtinput.Text = OldValue_forUndoCheck
                    placetxtflag = False
                    ' The grid cell gets the same old value as the textbox, so both show the
                    ' restored text.
                    msfg1.set_TextMatrix(iRow, iCol, OldValue_forUndoCheck)
                    'to gothrough isiocolor functions if required
                    txtinput.Visible = False
                    ' Hiding the editor and list lets the caller's colour-check step run on the
                    ' restored cell.
                    lstsalaryitems.Visible = False
                    oldvalue_for_escapepress = True
                Else
                    Exit Function
                End If
            Else
                Exit Function
            End If
        Else
            Exit Function
        End If


        Exit Function
errigno1:
        ' On error the result stays False, so the caller does not treat the cell as restored.
        msglog(Err.Description & Space(10) & "oldvalue_for_escapepress", False, True)

    End Function

    Sub lstsalaryitems_position(ByVal set_pos As Byte, ByVal lbltooltip As System.Windows.Forms.Label)

        On Error GoTo errigno1
        ' The list box is reached late-bound through the label's form, so any form passed here
        ' must expose a member named lstsalaryitems.
        With CType(CObj(lbltooltip.FindForm()).lstsalaryitems, WinListBox)
            If set_pos = 1 Then 'checking whether the top part of the old lstsalaryitems which appears below the msfg coincides with the top of the label
                ' With set_pos = 1, a visible list whose top equals the label's top is moved down
                ' to the label's bottom edge so the tooltip does not hide it.
                If .Visible And VB6.PixelsToTwipsY(.Top) = VB6.PixelsToTwipsY(lbltooltip.Top) Then
                    .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lbltooltip.Top) + VB6.PixelsToTwipsY(lbltooltip.Height))
                End If
            Else
                'checking whether the lstsalaryitems which appears below the label(below position set_pos =1 case ) 
                'above position (after code execution) set_pos=0  
                If .Visible = True Then
                    ' This reverses the set_pos = 1 move: a list sitting exactly at the label's
                    ' bottom edge goes back to the label's top. A list at any other position is
                    ' left alone.
                    If VB6.PixelsToTwipsY(.Top) = (VB6.PixelsToTwipsY(lbltooltip.Top) + VB6.PixelsToTwipsY(lbltooltip.Height)) Then
                        .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lbltooltip.Top))
                    End If
                End If

            End If
        End With
        Exit Sub
errigno1:
        msglog(Err.Description & Space(10) & "lstsalaryitems_position", False, True)
    End Sub

    Function webservice_dotnet(ByVal cmd_lines As String, Optional ByRef schema_error As String = "") As String
        Dim counter_to_waitforsingleobject, return_value, file_no As Integer
        Dim objFso As Scripting.FileSystemObject
        Dim my_file_no, cntr2, ENDLINE, retval As Integer
        Dim k As Integer
        Dim random_id, line_inp, webservice_outp_Path As String
        'file_nos
        Dim dir_file_no, dir_file_no_end, dir_file_fn, dir_file_nm_end As Integer  'dir file nos
        webservice_dotnet = ""
        On Error GoTo LABEL_PROC_END
        objFso = New Scripting.FileSystemObject
        ' Results come back through this fixed file, so any copy left by an earlier call is
        ' deleted first; an old file would otherwise end the wait below too early.
        webservice_outp_Path = Miscdb_Folder_Path & "\Webservicerslt.txt"
        If objFso.FileExists(webservice_outp_Path) Then
            DeleteFileNew(webservice_outp_Path, "webservice_dotnet", schema_error)
        End If
        ' The random ID goes to the helper and must come back on the result line. This keeps a
        ' result written for a different request from being accepted.
        random_id = key_gen(schema_error)
        cmd_lines = cmd_lines & ChromeCmdlineformat("YES", "WEBSERVICE", schema_error) & ChromeCmdlineformat(random_id, "ID", schema_error) & ChromeCmdlineformat(Miscdb_Folder_Path, "URD", schema_error)
        ' retval is treated as the launched process ID; zero skips the wait and leaves only the
        ' short file check below.
        retval = CheckAndShell(curdir1 & "\SupportPrg\Blackbox\blackbox.exe", cmd_lines, False, vbHide, -1, schema_error)

        If retval <> 0 Then
            ' &H100000 is the Win32 SYNCHRONIZE right, which is all WaitForSingleObject needs.
            dir_file_fn = OpenProcess(&H100000, -1, retval)
            dir_file_no = WaitForSingleObject(dir_file_fn, 100)
            ' 258 is WAIT_TIMEOUT, so the loop runs while the process is still alive. It stops
            ' when the result file appears or after 250 polls of about 100 ms each, about 25
            ' seconds.
            Do While dir_file_no = 258
                counter_to_waitforsingleobject = counter_to_waitforsingleobject + 1
                dir_file_no = WaitForSingleObject(dir_file_fn, 100)
                If objFso.FileExists(webservice_outp_Path) Then
                    Exit Do
                ElseIf counter_to_waitforsingleobject = 250 Then 'App stopped running
                    Exit Do
                End If
            Loop
            CloseHandle(dir_file_fn)
        End If
        ' Up to three more 100 ms checks give the file time to appear after the process exits or
        ' after the wait gives up.
        For k = 0 To 2
            Sleep(100)
            If objFso.FileExists(webservice_outp_Path) Then
                Exit For
            End If
        Next
        If objFso.FileExists(webservice_outp_Path) Then
            file_no = FreeFile()
            FileOpen(file_no, webservice_outp_Path, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            ' ENDLINE holds the open file number so the error handler can close it; it is reset to
            ' zero once the file is closed.
            ENDLINE = file_no
            line_inp = LineInput(file_no)
            FileClose(file_no)
            ENDLINE = Nothing
            ' Only the first line is read. If its $ID% value differs from random_id, the result
            ' stays "" and schema_error is left unchanged, but the file is still deleted.
            If random_id = GetSplArgVal(line_inp, "$ID%", schema_error) Then
                webservice_dotnet = GetSplArgVal(line_inp, "$RSLT%", schema_error)
                schema_error = schema_error & GetSplArgVal(line_inp, "$SC_ERRPOR%", schema_error)
            End If
            DeleteFileNew(webservice_outp_Path, "webservice_dotnet", schema_error)
        End If
        objFso = Nothing
        On Error GoTo 0
        Exit Function
LABEL_PROC_END:
        If ENDLINE Then FileClose(ENDLINE)
        ' Errors are added to schema_error wrapped in $%$ markers, so callers see them in the same
        ' text that collects the helper's $SC_ERRPOR% errors.
        schema_error = schema_error & Space(10) & "$%$ Proc: webservice_dotnet   Error :" & Err.Description & " $%$"
        msglog(Err.Description & Space(10) & "webservice_dotnet", False, True)

    End Function
    'function modified for non blocking buttons
    'here if a row is found at location rowsl, colsl a value complying with special strings 
    ' $%IOCOLORNR$%  etc then it returns vbtrue otherwise it returns nothing
    ' (non of the action will be taken place afterwards therefore it make sense)
    Function isiocolornrcell(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rowsl As Integer, _
    ByRef colsl As Integer, Optional ByRef rwvaluval As String = "", Optional ByRef rwspval As String = "") As Object
        Dim b_cols As String
        Dim mystrT, mystrT1 As String
        Dim retval As Object
        retval = Nothing
        On Error GoTo errorhandler

        mystrT = ""

        ' The IOCOLORNR check applies only when ay_First_part is 2019 or later or GST_Software is
        ' 1; otherwise the result is Nothing.
        If ay_First_part >= 2019 Or GST_Software = 1 Then
            If rwvaluval = "" Then
                ' Callers may pass in the row's column 20 and 27 texts to avoid reading them
                ' again. Column 27 is read only when column 20 lacks the marker, and column 20
                ' wins when both have it.
                rwvaluval = msfg1.get_TextMatrix(rowsl, 20)
            End If
            If rwspval = "" And InStr(1, rwvaluval, "$%IOCOLORNR$%", vbTextCompare) = 0 Then
                rwspval = msfg1.get_TextMatrix(rowsl, 27)
            End If
            If InStr(1, rwvaluval, "$%IOCOLORNR$%", vbTextCompare) > 0 Then
                mystrT = Trim(rwvaluval)
            ElseIf InStr(1, rwspval, "$%IOCOLORNR$%", vbTextCompare) > 0 Then
                mystrT = Trim(rwspval)
            End If
            If Trim(mystrT) <> "" Then
                mystrT1 = getSpaceColSpecialStringValues(mystrT, "IOCOLORNR", 0)
                b_cols = Trim(mystrT1)

                ' An empty column list marks every column of the row. For example, a list of "3,5"
                ' matches colsl 5 through ",3,5," containing ",5,", but does not match colsl 15.
                If b_cols = "" Or InStr(1, "," & Trim(b_cols) & ",", "," & CStr(colsl) & ",") > 0 Then
                    ' The result is returned as an Object: True when the cell is flagged,
                    ' otherwise Nothing.
                    isiocolornrcell = True
                End If
            End If
        End If
        Exit Function

errorhandler:
        msglog(Err.Description & Space(10) & "isiocolornrcell", False, True)
        Exit Function

    End Function


    ''' <summary>
    ''' Returns 0 when no registered year is known, 1 when the highest registered year is earlier
    ''' than the start year in the literal range, and 2 otherwise.
    ''' </summary>
    Public Function IsRenewal_applicable(Optional ByVal CurProductOnly As Boolean = False, Optional ByRef saralbasic As Boolean = False) As Byte
        Dim strandarer As String
        Dim ichr As Integer

        On Error GoTo LABEL_PROC_END
        IsRenewal_applicable = 0
        ' When CurProductOnly is False but the all-products year is 0, control falls to the
        ' current-product branch, so that year is used instead.
        If Not CurProductOnly And CommonObj.get_HighestRegYear_fromDll > 0 Then
            ' Val(Mid(...,1,4)) takes the first four characters of the year-range literal as its
            ' start year.
            If Val(Mid("2024-2025", 1, 4)) > CommonObj.get_HighestRegYear_fromDll Then
                IsRenewal_applicable = 1
            Else
                IsRenewal_applicable = 2
            End If
        Else
            If CommonObj.get_HighestRegYear_curProduct_fromDll > 0 Then
                If Val(Mid("2024-2025", 1, 4)) > CommonObj.get_HighestRegYear_curProduct_fromDll Then
                    IsRenewal_applicable = 1
                Else
                    IsRenewal_applicable = 2
                End If
            End If

        End If
        ' saralbasic is only ever set to True here, never to False, so the caller's value is kept
        ' in every other case.
        If GST_Software = 0 And CommonObj.get_reg_option_fromDll = 4 Then
            saralbasic = True
        End If

        Exit Function

LABEL_PROC_END:
        msglog(Err.Description & Space(10) & "IsRenewal_applicable", False, True)
        Exit Function
    End Function


    Public Function isSaralOnlyreg() As Boolean
        'related nri corrections

        On Error GoTo LABEL_PROC_END
        ' True when the current or previous year's registration option is 2 or 3 and neither the
        ' current nor the previous GST registration option is 1.
        If (CommonObj.get_reg_option_fromDll = 2 Or CommonObj.get_reg_option_fromDll = 3 _
               Or CommonObj.get_PrevYearReg_Option_fromDll = 2 _
               Or CommonObj.get_PrevYearReg_Option_fromDll = 3) _
               And CommonObj.get_GST_reg_option_fromDll <> 1 And CommonObj.get_PrevYearGST_reg_option_fromDll <> 1 Then
            isSaralOnlyreg = True
            Exit Function
        Else
            isSaralOnlyreg = False
            Exit Function
        End If

LABEL_PROC_END:
        ' On error the result is left False.
        msglog(Err.Description & Space(10) & "isSaralOnlyreg", False, True)
        Exit Function

    End Function

    Function get_formula(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, Optional ByRef sw_start_rw As Integer = 0) As String
        Dim colval As Integer
        Dim resp_Row As String
        Dim incase_not_found_sp_row As Integer
        Dim rw_cntr As Integer
        Dim indexstr As String
        Dim shortformula As String
        Dim rw_str As String()
        Dim rw_msgstr As String
        Dim rw_var As String
        Dim rw_detail As String
        Dim rw_bln_1, rw_bln_2, rw_bln_3 As Boolean
        On Error GoTo LABEL_PROC_END
        ' Column 13 holds the short formula; it is returned unchanged unless column 9 is "0" and
        ' the formula starts with %G%.
        shortformula = Trim(msfg1.get_TextMatrix(row, 13))
        If Trim(msfg1.get_TextMatrix(row, 9)) = "0" Then

            If Mid(shortformula, 1, 3) = "%G%" Then
                ' The part after %G% is "column,rowindex". For example, "%G%5,A12" gives colval 5
                ' and resp_Row "A12".
                indexstr = Mid(shortformula, 4)
                resp_Row = Trim(Mid(indexstr, InStr(1, indexstr, ",", vbBinaryCompare) + 1))
                colval = Val(Mid(indexstr, 1, InStr(1, indexstr, ",", vbBinaryCompare) - 1))
                ' Column 8 holds each row's index key. The two rows just after sw_start_rw are
                ' checked first, then rows are searched upward from the row above this one to row
                ' 0.
                If Trim(msfg1.get_TextMatrix(1 + sw_start_rw, 8)) = resp_Row Then
                    incase_not_found_sp_row = 1 + sw_start_rw
                ElseIf Trim(msfg1.get_TextMatrix(2 + sw_start_rw, 8)) = resp_Row Then
                    incase_not_found_sp_row = 2 + sw_start_rw
                Else
                    incase_not_found_sp_row = -1
                    For rw_cntr = row - 1 To 0 Step -1
                        If Trim(msfg1.get_TextMatrix(rw_cntr, 8)) = resp_Row Then
                            incase_not_found_sp_row = rw_cntr
                            Exit For
                        End If
                    Next
                    ' When no row has the key, the failure is logged, the corruption handler is
                    ' called, and the raw formula is returned.
                    If incase_not_found_sp_row = -1 Then
                        rw_msgstr = "Index not found for %G% formula"
                        rw_var = "get_formula-1"
                        ReDim rw_str(7)
                        rw_str(0) = "row="
                        rw_str(1) = CStr(row)
                        rw_str(2) = ",startrw="
                        rw_str(3) = CStr(sw_start_rw)
                        rw_str(4) = ",formula="
                        rw_str(5) = shortformula
                        rw_str(6) = ",index="
                        rw_str(7) = resp_Row
                        rw_detail = String.Concat(rw_str)
                        rw_bln_1 = True
                        rw_bln_2 = True
                        SpecialErrorMsgLog(rw_msgstr, rw_var, rw_detail, msfg1, rw_bln_1, rw_bln_2, False, False, -1)
                        rw_detail = "341881"
                        rw_bln_1 = True
                        rw_bln_2 = True
                        rw_bln_3 = False
                        corrupr_handler(rw_detail, rw_bln_1, rw_bln_2, rw_bln_3)

                        get_formula = shortformula
                        Exit Function

                    End If
                End If

                ' A colval of 0, for example when no comma is present, falls through and returns
                ' the raw formula.
                If colval > 0 Then
                    get_formula = Trim(msfg1.get_TextMatrix(incase_not_found_sp_row, colval))
                    Exit Function
                End If

            End If

        End If
        get_formula = shortformula


        Exit Function

LABEL_PROC_END:
        ' Any runtime error is logged with the same row, start-row, formula and index details, and
        ' the raw formula is returned.
        rw_msgstr = "Error in %G% formula"
        rw_var = "get_formula-2"
        ReDim rw_str(7)
        rw_str(0) = "row="
        rw_str(1) = CStr(row)
        rw_str(2) = ",startrw="
        rw_str(3) = CStr(sw_start_rw)
        rw_str(4) = ",formula="
        rw_str(5) = shortformula
        rw_str(6) = ",index="
        rw_str(7) = resp_Row
        rw_detail = String.Concat(rw_str)
        rw_bln_3 = True
        rw_bln_2 = True
        SpecialErrorMsgLog(rw_msgstr, rw_var, rw_detail, msfg1, rw_bln_3, rw_bln_2, False, False, -1)
        get_formula = shortformula
    End Function


    Function searchrelastest() As Boolean
        ' Returns False in every path.
        searchrelastest = False
        On Error GoTo LABEL_PROC_END
        Dim objFSO As New Scripting.FileSystemObject
        objFSO = Nothing
        Exit Function

LABEL_PROC_END:
        msglog(Err.Description & Space(10) & "searchrelastest", False, True)
    End Function
    Function checkerettxt(Optional ByVal confirm_msg_avoid As Object = False) As Boolean
        'confirm_msg_avoid passed true as input in case of translator only
        ' confirm_msg_avoid if passed false then message is shown if allowupload.txt is there and eret allowed else eret is loacked
        Dim objFSO As Scripting.FileSystemObject
        Dim fnim As Integer
        Dim file_inpt As String
        Dim enline As Integer
        Dim mymsg2 As String
        On Error GoTo LABEL_PROC_END
        checkerettxt = False
        objFSO = New Scripting.FileSystemObject
        file_inpt = ""
        If objFSO.FileExists(curdir1 & "\AllowUpload.txt") Then
            fnim = FreeFile()
            FileOpen(fnim, curdir1 & "\AllowUpload.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            enline = fnim
            If Not EOF(fnim) Then
                file_inpt = LineInput(fnim)
            End If
            FileClose(fnim)
            enline = Nothing
            ' Upload is allowed only if the file's first line contains "#DATE$" plus today's date
            ' as dd-mmm-yyyy plus "|". A missing file, an empty file or another date gives False.
            If InStr(1, file_inpt, "#DATE$" & VB6.Format(Now, "dd-mmm-yyyy") & "|", vbTextCompare) > 0 Then
                ' With confirm_msg_avoid True the function returns True without asking; otherwise
                ' the user must answer Yes.
                If confirm_msg_avoid = True Then
                    checkerettxt = True
                    Exit Function
                Else
                    If GST_Software = 1 Then
                        mymsg2 = "You are trying to upload the E-return to original GSP. Do you want to continue Upload?"
                    Else
                        mymsg2 = "You are trying to upload the E-return to original IT site. Do you want to continue Upload?"
                    End If


                    If MsgBoxvb6(mymsg2, MsgBoxStyle.Information + MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
                        checkerettxt = True
                    End If
                End If
            End If
        End If
        objFSO = Nothing

        Exit Function
LABEL_PROC_END:
        msglog(Err.Description & Space(10) & "checkerettxt", False, True)
        'to avoid a situation in which filehandle is left open
        If enline Then FileClose(enline)
    End Function

    'this procedure is used for un-hide /Unhide command for dynamically uncollapsing simplygrid cols
    Public Sub checkandunhidecols(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByVal subwindowname As String, ByRef TotalCol As Integer, ByRef print_cols() As Integer)
        Dim assyr_str As Integer
        Dim colstr As String
        Dim i, a As Integer
        On Error GoTo LABEL_PROC_END
        Dim repLine(25) As String
        colstr = ""
        Dim secondArray() As String
        Dim icntr1, icntr2, liob As Integer
        Dim Msfggrid1 As AxwingridCAERPV1.Axwingrid
        ' A temporary grid is loaded as a new element of frmmain.MsfgInter to hold the rows of
        ' amendcols.txt; it is unloaded on both the normal path and the error path.
        i = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(i)
        frmmain.MsfgInter(i).Name = getArrayGridname(frmmain.MsfgInter(i).Name, i)
        Msfggrid1 = frmmain.MsfgInter(i)
        Call FileReadWrite(curdir1 & "\Miscdb\amendcols.txt", True, 25, "", "RA", repLine, "", Msfggrid1, "", "", False, False, "checkandunhidecols", False, Nothing)
        ' The assessment year's start is the part of AssYear before "-"; an AssYear without "-"
        ' raises an error and goes to the handler.
        assyr_str = CShort(Mid(AssYear, 1, InStr(1, AssYear, "-") - 1))
        For a = 0 To Msfggrid1.Rows - 1

            ' The first row found wins. It needs "UNHIDE" in column 3, a year range in columns 0
            ' and 1 that covers the start year, and the given sub-window name in column 2. Column
            ' 5 holds its comma list of columns.
            If UCase(Trim(Msfggrid1.get_TextMatrix(a, 3))) = "UNHIDE" Then
                'Find Val(assyrstart) <= ASSYR_STR and ASSYREND >= ASSYR_STR and SUBWINDOWNAME=SUBWINDOWNAME
                If Val(Msfggrid1.get_TextMatrix(a, 0)) <= assyr_str And Val(Msfggrid1.get_TextMatrix(a, 1)) >= assyr_str Then
                    If Msfggrid1.get_TextMatrix(a, 2) = subwindowname Then
                        colstr = Msfggrid1.get_TextMatrix(a, 5)
                        Exit For
                    End If
                End If

            End If
        Next
        secondArray = Split(colstr, ",")
        If colstr = "" Then
            icntr1 = -1
        Else
            icntr1 = UBound(secondArray)
        End If
        icntr2 = TotalCol
        colstr = ""
        ' print_cols is used from index 1, so index 0 is ignored here and left unset after the
        ' ReDim below.
        For a = 1 To UBound(print_cols)
            colstr = colstr & "," & Val(CStr(print_cols(a)))
        Next
        ' Each listed column not already printed is appended, counted into TotalCol and widened to
        ' 2000 so it shows in msfgMain.
        For a = LBound(secondArray) To icntr1
            If (Trim((secondArray(a))) <> "") Then
                If InStr(1, "," & colstr & ",", "," & Trim((secondArray(a))) & ",") = 0 Then
                    colstr = colstr & "," & Trim((secondArray(a)))
                    TotalCol = TotalCol + 1
                    msfgMain.set_ColWidth(Val(secondArray(a)), 2000)
                End If
            End If
        Next
        ' The array is rebuilt only when something was added. For example, print_cols 2,4 with the
        ' list "4,7" gives "2,4,7" after sorting, TotalCol grows by one, and print_cols(1..3)
        ' becomes 2,4,7.
        If TotalCol > icntr2 Then
            colstr = Mid(colstr, 2)
            ReDim print_cols(TotalCol)
            colstr = BubbleSort(colstr, 1, ",")
            secondArray = Split(colstr, ",")
            If colstr = "" Then
                icntr1 = -1
            Else
                icntr1 = UBound(secondArray)
            End If
            For a = LBound(secondArray) To icntr1
                print_cols(a + 1) = CShort(secondArray(a))
            Next
        End If
        Array.Clear(repLine, 0, repLine.Length)
        secondArray = Nothing
        frmmain.MsfgInter.Unload(GetGridIndex(Msfggrid1, "", ""))
        Msfggrid1 = Nothing
        Exit Sub
LABEL_PROC_END:
        frmmain.MsfgInter.Unload(i)
        Dim mymsg8 As String
        mymsg8 = Err.Description & Space(10) & "checkandunhidecols"
        msglog(mymsg8, False, True)
    End Sub

End Module
