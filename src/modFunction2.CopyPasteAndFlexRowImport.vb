' Handles clipboard copy and paste keys for grid cells and an input textbox, imports spreadsheet
' rows into the repeating section of a grid subwindow, loads one subwindow's field rows from the
' database into a grid, creates a fresh temporary folder for unzipping, and runs an SQL statement
' with optional retries. The import walks grid rows through the shared filemodule.rowsel and
' filemodule.colsel and puts the caller's values back when it finishes. The paste path positions
' the input textbox over the cell and sends it F4 before TextBoxPaste runs. Errors are caught per
' routine and logged through msglog or SpecialErrorMsgLog instead of being raised to the caller.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Module modFunction2
    ''' <summary>
    ''' KeyAscii 3 and 22 are the control codes sent by Ctrl+C and Ctrl+V. When one of them is
    ''' handled, KeyAscii is set to 0 and True is returned. Any other key returns False and leaves
    ''' KeyAscii unchanged. A failed clipboard write also returns False with the key untouched.
    ''' </summary>
    Public Function KeyPress_Copypaste(ByRef KeyAscii As Integer, ByRef frm As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox, Optional ByRef FromTxtBox As Boolean = False, Optional ByRef trow As Integer = -1, Optional ByRef tCol As Integer = -1) As Boolean

        ' On an error the message is logged and the function keeps whatever result was set before
        ' it, which is False unless a branch had already finished.
        On Error GoTo ErrHandler
        Dim i As Integer
        KeyPress_Copypaste = False
        If KeyAscii = 3 Then 'Ctrl + C
            If FromTxtBox Then
                'Copy into clipboard
                If txtinput.SelectionLength > 0 Then
                    If CommonObj.SetClipboardText(txtinput.SelectedText) = False Then
                        Exit Function
                    End If
                End If
            Else
                ' The grid branch reads the cell at trow,tCol, so the -1 defaults are not usable
                ' cell indexes here. A blank cell copies nothing, but the key is still consumed.
                If Trim(msfg1.TextMatrix(trow, tCol)) <> "" Then
                    If CommonObj.SetClipboardText(Trim(msfg1.TextMatrix(trow, tCol))) = False Then
                        Exit Function
                    End If
                End If
            End If

            KeyAscii = 0
            KeyPress_Copypaste = True
        ElseIf KeyAscii = 22 Then 'ctrl + V
            If FromTxtBox Then
                TextBoxPaste(frm, msfg1, txtinput, frm.pictooltip, frm.lbltooltip, False, False)
            Else
                ' Column 11 of the row lists its input column numbers, and this is a plain
                ' substring test on tCol's digits. For example, with "2,5,7" a tCol of 5 passes.
                If InStr(1, Trim(msfg1.TextMatrix(trow, 11)), CStr(tCol)) > 0 Then 'Get actual column number
                    ' A result equal to tCol is taken to mean the position is not locked. Any
                    ' other value skips the paste.
                    i = checkwhetherinputposition(msfg1, trow, tCol)
                    If i = tCol Then 'Not locked paste required
                        If UnlockWithMsg(frm, 1, False, False) Then
                            ' With And rather than AndAlso, getGridname is evaluated even when
                            ' GST_Software is not 1. Multi-cell paste applies only when the
                            ' selection spans more than one row.
                            If GST_Software = 1 And UCase(Trim(getGridname(msfg1))) = "MSFG_FBT" And msfg1.Row <> msfg1.RowSel Then
                                System.Windows.Forms.Application.DoEvents()
                                MultiplecellPaste(frm, msfg1, txtinput, frm.pictooltip, frm.lbltooltip, True)
                            Else
                                ' The textbox is placed over the target cell first, so the F4
                                ' handling and TextBoxPaste below act on that cell.
                                placetxtinput(msfg1, txtinput, trow, tCol)
                                If frm Is My.Forms.m_frmmain Then
                                    frmmain.txtinput_KeyDown(Nothing, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.F4)) 'To disable updatation of tds section in main work window
                                ElseIf frm Is My.Forms.m_frmSal1 Then
                                    frmSal1.txtinput_KeyDown(Nothing, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.F4)) 'f4
                                Else
                                    Call textbox_KeyDown_event(115, 0, frm, msfg1, txtinput) 'f4
                                End If
                                System.Windows.Forms.Application.DoEvents() 'Added on 03-Jan-2014 for when pressing ctrl+v in Msfg_Arr of winform,then flexform is reloading
                                TextBoxPaste(frm, msfg1, txtinput, frm.pictooltip, frm.lbltooltip, True, False) 'put information in Box
                            End If
                        End If
                    End If
                End If
            End If
            ' The key is consumed even when no paste happened because the column was not listed,
            ' was locked, or unlocking was refused.
            KeyAscii = 0
            KeyPress_Copypaste = True
        End If
        Exit Function
        '********************************************************************************************************************************
ErrHandler:
        Call msglog(Err.Description & Space(10) & "KeyPress_Copypaste", False, True)
    End Function

    ''' <summary>
    ''' Imports spreadsheet rows into the repeating grid section of one subwindow. The sheet name
    ''' sits in column 20 between two "±X±" markers, for example "±X±Loans±X±" gives "Loans". Cell
    ''' C1 of that sheet gives the first data row. Only the first matching sheet is imported,
    ''' because the outer loop exits after it. The caller's rowsel and colsel are put back at the
    ''' end, and also after a runtime error, which sets ErrOcc.
    ''' </summary>
    Public Sub ITRImportFlexRows(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef subwindow_name As String, ByRef xlWB As Object, ByRef pb As System.Windows.Forms.ProgressBar, ByRef txtTextbox As System.Windows.Forms.TextBox, ByRef ErrOcc As Boolean, Optional ByVal flex_cat As String = "")

10:     Dim xlWS As Object, i, I1, extraRows As Integer
20:     On Error GoTo ErrHandler
        ' Holds column 11 of the flex row split on commas. The n-th non-blank entry is the grid
        ' column filled from spreadsheet column n, because extraRows advances only for non-blank
        ' entries. For example, "1,,3" fills grid column 1 from sheet column 1 and grid column 3
        ' from sheet column 2, and filemodule.colsel is set to each entry before Fill_ITR_Value is
        ' called.
        Dim Flex_ColNumber() As String
        ' This is -1 when column 11 is empty, so the inner loop fills nothing. In the
        ' non-FirstcolNR path the grid row still advances once per sheet row, because
        ' InputPositionOK stays True.
        Dim TmaxColNo As Integer
        ' InputPositionOK turns False when the key column of a sheet row is blank: column 1, or
        ' column 3 when column 19 contains "F". A later non-blank cell in that row then sets
        ' ErrOcc and stops filling the row. sheet_Arr is the 1-based block from Range.Value, so
        ' ark_row 1 is sheet row Flex_startrow. For 2019+ rows marked $%FirstcolNR$%, the grid row
        ' advances only when allBlank was set by at least one filled cell.
        Dim InputPositionOK As Boolean, sheet_Arr(,) As Object, ark_row As Integer
30:     Dim tTrow As Integer, actualRow As Integer
40:     Dim tmpExcelSheetname As String = ""
50:     Dim sel_row As Integer, tmprow As Integer
60:     Dim subwin_row As Integer
70:     Dim parent_col As Integer
80:     Dim Xfirst, XSecond As Integer
90:     Dim Flex_startrow As Integer
100:    Dim allBlank As Boolean
110:
120:
130:
140:    xlWS = Nothing
150:    'Firstly These indexes are used for Fill_ITR_Value
160:    '1)'frm_index
170:    '2)'formarray(),subwin_Array,SalArray() are 2d array containing subwindow_name, position of last row of form/subwindow/salary,current cell row-col of
180:    'current formloaded/subwindow/salary
190:
200:    'Now the below index is being added now only used in Fill_ITR_Value
210:    '1)'frmsubwindow_index, this is the index by which subwindow_name is present in subwin_Array
220:
230:    'returns the row index which is already stored in the subwin_Array for the subwindow provided as parameter
240:    subwin_row = frmforms.ChkSubWindowRow(subwindow_name, False)
250:    AddToLast100EventsGrid("ItrIFRw")
260:    sel_row = filemodule.rowsel
270:    tmprow = filemodule.colsel ' * Don't disturb the original selected row and column
280:    For I1 = msfg1.Rows - 1 To 1 Step -1 'check all row till 0 but not below 0
290:        If InStr(1, msfg1.TextMatrix(I1, 0), "+") = 0 Then Exit For '* Exit if no more row level present
300:        If msfg1.TextMatrix(I1, 0) = Trim(msfg1.TextMatrix(subwin_row, 17)) Then
310:            tTrow = I1
320:        End If
330:    Next
340:    actualRow = tTrow
350:    While tTrow <= msfg1.Rows - 1
360:        If InStr(1, msfg1.TextMatrix(tTrow, 20), "±X±", vbTextCompare) > 0 Then
370:            Xfirst = InStr(1, msfg1.TextMatrix(tTrow, 20), "±X±")
380:            If Xfirst > 0 Then
390:                XSecond = InStr(Xfirst + 1, msfg1.TextMatrix(tTrow, 20), Trim("±X±"))
400:                tmpExcelSheetname = Mid(msfg1.TextMatrix(tTrow, 20), Xfirst + Len("±X±"), XSecond - Xfirst - Len("±X±"))
410:            End If
420:            While Not (msfg1.TextMatrix(tTrow, 9) = "0" Or InStr(1, msfg1.TextMatrix(tTrow, 27), "$%PSEUDOFLEX$%", vbTextCompare) > 0)
430:                tTrow = tTrow + 1
440:            End While
450:            If flex_cat = "" Or msfg1.TextMatrix(tTrow, 14) = flex_cat Then
460:                filemodule.rowsel = tTrow
470:                If ModFilter.FindNSetXlSheet(tmpExcelSheetname, xlWB, xlWS, 1, 2, False) Then
480:                    Flex_startrow = Val(Trim(xlWS.Cells(1, 3).value))
490:                    If get_TextUsedRangeRowCol(xlWS, False, False, True, False) >= Flex_startrow Then
500:                        sheet_Arr = xlWS.Range(xlWS.Cells(Flex_startrow, 1), xlWS.Cells(get_TextUsedRangeRowCol(xlWS, False, False, True, False), get_TextUsedRangeRowCol(xlWS, False, False, False, True))).value
510:                        Flex_ColNumber = Split(msfg1.TextMatrix(filemodule.rowsel, 11), ",") ' get col no for field in excel
520:                        If msfg1.TextMatrix(filemodule.rowsel, 11) = "" Then TmaxColNo = -1 Else TmaxColNo = UBound(Flex_ColNumber)
530:                        For ark_row = 1 To UBound(sheet_Arr)
540:                            extraRows = 1 ' need to be increased acc to text in excel
550:                            InputPositionOK = True
560:                            allBlank = False
570:                            For I = 0 To TmaxColNo
580:                                If Trim(Flex_ColNumber(I)) <> "" Then
590:                                    filemodule.colsel = Val(Flex_ColNumber(I))
600:                                    If Trim(sheet_Arr(ark_row, extraRows)) <> "" Then
610:                                        If InputPositionOK = False Then
620:                                            ErrOcc = True
630:                                            Exit For
640:                                        End If
650:                                        allBlank = True
660:                                        Call ModFilter.Fill_ITR_Value(msfg1, sheet_Arr(ark_row, extraRows), subwindow_name, subwin_row, txtTextbox, ErrOcc, True, True, True)
670:                                    Else ' skip irrespective of text in any column except the first column for OLD Excel AND 3rd column for 2019 Excel
680:                                        If Not (ay_First_part >= 2019 And InStr(1, msfg1.TextMatrix(filemodule.rowsel, 27), "$%FirstcolNR$%", vbTextCompare) > 0) Then
690:                                            If (filemodule.colsel = 1 And InStr(1, msfg1.TextMatrix(filemodule.rowsel, 19), "F") = 0) Or _
                                               (filemodule.colsel = 3 And InStr(1, msfg1.TextMatrix(filemodule.rowsel, 19), "F") > 0) Then
700:                                                InputPositionOK = False
710:                                            End If
720:                                        End If
730:                                    End If
740:                                    extraRows = extraRows + 1
750:                                End If
760:                            Next
770:                            If ay_First_part >= 2019 And InStr(1, msfg1.TextMatrix(filemodule.rowsel, 27), "$%FirstcolNR$%", vbTextCompare) > 0 Then
780:                                If allBlank Then
790:                                    filemodule.rowsel = filemodule.rowsel + 1
800:                                End If
810:                            Else
820:                                If InputPositionOK Then filemodule.rowsel = filemodule.rowsel + 1
830:                            End If
840:                        Next
850:                        parent_col = Val(msfg1.TextMatrix(subwin_row, 11))
860:                        subwindowtomain(msfg1, msfg1, subwin_row, parent_col, False, actualRow)
870:                        filemodule.rowsel = subwin_row
880:                        processformula(msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)
890:                    End If
900:                    Exit While
910:                End If
920:            End If
930:        End If
940:        tTrow = tTrow + 1
950:        If pb.Value < pb.Maximum Then pb.Value = pb.Value + 1 Else pb.Value = 0
960:        pb.Refresh()
970:    End While
980:    filemodule.rowsel = sel_row
990:    filemodule.colsel = tmprow 'reset original selected row and column
1000:   Exit Sub
        '*************************************************************************************
ErrHandler:
1010:   SpecialErrorMsgLog(Err.Description, "ITRImportFlexRows", "ColNumber=" & filemodule.colsel & " rowsel=" & filemodule.rowsel & " subwindow_name=" & subwindow_name & _
      " ErrOcc=" & ErrOcc & " flex_cat=" & flex_cat & ",Erl=" & Erl(), msfg1, True, False, False, False, -1)
1020:   ErrOcc = True
1030:   filemodule.rowsel = sel_row
1040:   filemodule.colsel = tmprow
    End Sub

    ''' <summary>
    ''' Reads the subwindow table rows whose trimmed, upper-cased fieldname equals subwindowname and
    ''' whose status contains the encoded CurStatus_Char. It then sizes msfg's columns from the
    ''' subtomain value and hands the index-sorted records to subformdetails to fill the grid.
    ''' </summary>
    Public Sub LoadSubtableTogrid(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef subwindowname As String)
        On Error GoTo ErrHandler

        Dim err_str As String
        Dim subfrmcol As Integer
        ' Both variables are Byte. set_var_forcon_reopen is called on them with True just before
        ' the query and with False just after it. The handler takes its reconnect-and-retry path
        ' only when retry_count is 1.
        Dim retry_count, Retry_from_no As Byte
        Dim rssub As New ADODB.Recordset
        rssub.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        If rssub.State = ADODB.ObjectStateEnum.adStateOpen Then rssub.Close()

        set_var_forcon_reopen(True, retry_count, Retry_from_no, 0, 0)
        ' Single quotes in the name and the encoded status are doubled, so a name like Loan's is
        ' sent as 'Loan''s' inside the SQL literal.
        rssub.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(subwindowname, "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(CurStatus_Char, 0), "'", "''") & "')>0", con, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)
        set_var_forcon_reopen(False, retry_count, Retry_from_no, 0, 0)
        If Not (rssub.EOF = True Or rssub.BOF = True) Then
            rssub.Sort = "index asc" 'ADDED SO AS TO ENSURE SINGLE INDEX AND NO SIGN NEGATIVE INDEX PREVAILS
            rssub.MoveFirst()
        Else
            ' An empty result is logged only for assessment years from 2024 on, and execution
            ' continues to the field reads below either way.
            If ay_First_part >= 2024 Then

                Call SpecialErrorMsgLog("LoadSubtableTogrid3  If Not (rssub.EOF = True Or rssub.BOF = True) Then Else", "LoadSubtableTogrid3", "subwindowname=" & subwindowname & ",CurStatus_Char=" & CurStatus_Char, Nothing, True, False, False, False, -1)

            End If
        End If
        ' The column count is the text before the first backslash of the decoded subtomain value.
        ' For example, "7\…" gives 7.
        subfrmcol = Val(Trim(Mid(Trim(Encrypt(rssub.Fields("subtomain").Value, 1)), 1, InStr(1, Trim(Encrypt(rssub.Fields("subtomain").Value, 1)), "\") - 1)))
        'dims added on 18.08.2014 as subform dimension changed to 5 from 3
        If ay_First_part >= 2015 Then
            ' From 2015 on, up to five subform columns keep 35 grid columns and each extra one
            ' adds a column: 8 gives 36+3=39. Before 2015 the base is three, so 5 gives 37.
            If subfrmcol <= 5 Then
                msfg.Cols = 35
            Else
                msfg.Cols = 36 + subfrmcol - 5
            End If
        Else
            msfg.Cols = 35 + subfrmcol - 3
        End If
        ' Drops any earlier rows, leaving only row 0 before subformdetails fills the fields.
        msfg.Rows = 1

        ' Repositions to the first sorted record before the recordset is handed to subformdetails.
        rssub.MoveFirst()
        'fill every filed of subwindow in msfg grid
        subformdetails(msfg, rssub, 1, False, False, False, False)

        close_recordsetcommon(rssub, 0, 0, False)

        Exit Sub
        '*************************************************************************************
ErrHandler:
        'error code
        err_str = Err.Description
        If retry_count = 1 Then
            Call SpecialErrorMsgLog(err_str, "LoadSubtableTogrid1", "RSopen=" & retry_count & ",RetryCount=" & Retry_from_no, msfg, True, False, False, False, -1)
            ' Resume re-executes the statement that failed, so a reopened connection reruns the
            ' query. If reconnecting fails, the code falls through and closes the recordset.
            If Close_and_open_con_again("LoadSubtableTogrid", err_str, retry_count, Retry_from_no, con, False, True, True, "") = True Then Resume
        Else
            ' Any error outside the retried window is both written to the special log and shown
            ' through msglog.
            Call SpecialErrorMsgLog(err_str & Space(10), "LoadSubtableTogrid2", "subwindowname=" & subwindowname & ",CurStatus_Char=" & CurStatus_Char, Nothing, True, False, False, False, -1)
            Call msglog(err_str & Space(10) & "LoadSubtableTogrid", False, True)
        End If
        close_recordsetcommon(rssub, 0, 0, False)

    End Sub

    Public Function CreateTempPath_ForZipExtraction() As String
        'Purpose: Create a temp folder in local Drive for unzipping files
        'to avoid error in recursive zip searching
        On Error GoTo ErrHandler

        Dim fso As New Scripting.FileSystemObject
        Dim i As Integer, root_name As String
        Dim path_name As String
        Dim flg As Byte
        ' All candidate folders live under the per-user TempZip folder, which is created first
        ' when missing.
        path_name = CurUserAPPpath & "\TempZip"
        If fso.FolderExists(path_name) = False Then
            CreateFolderNew(path_name, "CreateTempPath_ForZipExtraction")
        End If
        ' The suffix starts at 0, giving TempZip\26ASZIP0 on the first pass.
        root_name = path_name & "\26ASZIP" & i
        While flg = 0
            If fso.FolderExists(root_name) Then
                ' Running this On Error statement on every pass resets Err, so the check below
                ' sees only this pass's delete result.
                On Error Resume Next
                ' An existing folder is reused by emptying it. If it cannot be deleted, for
                ' example because it is locked, the next numbered name is tried. Example: 26ASZIP0
                ' is locked and 26ASZIP1 is absent, so 26ASZIP1 is returned.
                fso.DeleteFolder(root_name, False)
                If Err.Number = 0 Then
                    flg = 1
                Else
                    i = i + 1
                    root_name = path_name & "\26ASZIP" & i
                End If
            Else
                ' A name that does not exist ends the search at once and is created below.
                GoTo LastLine
            End If
        End While
LastLine:
        ' Restores normal error handling, which also clears any delete error left from the loop.
        On Error GoTo ErrHandler
        'Create path
        CreateTempPath_ForZipExtraction = root_name
        CreateFolderNew(root_name, "CreateTempPath_ForZipExtraction")
        Exit Function
        '*************************************************************************************
ErrHandler:
        ' After a logged error the function returns Nothing unless the path had already been
        ' assigned.
        Call msglog(Err.Description & Space(10) & "CreateTempPath_ForZipExtraction", False, True)
    End Function

    ''' <summary>
    ''' Runs one statement on con. The default count of -1 allows no retry, because 0 &lt; -1 is
    ''' false. count = 3 allows up to four attempts, with Sleep(500) before each retry. Returns True
    ''' on success, and False after logging once the retries are used up.
    ''' </summary>
    Public Function Sqlretry(ByVal qrystr As String, ByVal con As ADODB.Connection, ByVal Proc_name As String, Optional ByVal prgbar As System.Windows.Forms.ProgressBar = Nothing, Optional ByRef count As Integer = -1) As Boolean
        On Error GoTo ERR_Sqlretry
        Dim i As Integer
        If prgbar IsNot Nothing Then
            ' The progress bar is bumped by 10 on the first attempt and again before each retry.
            IncrmtProgressBar(prgbar, 10, Nothing)
        End If
        ' Options -1 is ADO's adOptionUnspecified, leaving command type detection to the provider.
        con.Execute(qrystr, Options:=-1)
        Sqlretry = True
        Exit Function
ERR_Sqlretry:
        If i < count Then
            If prgbar IsNot Nothing Then
                IncrmtProgressBar(prgbar, 10, Nothing)
            End If
            i = i + 1
            Sleep(500)
            ' Resume re-executes the failed Execute statement, not the start of the function.
            Resume
        End If
        ' Reached only after the last allowed attempt fails, so the caller sees False with the
        ' error logged under Proc_name.
        Call msglog(Err.Description & Space(10) & "Called ProcName:" & Proc_name & " Proc:Sqlretry", False, True)
        Exit Function
    End Function

End Module
