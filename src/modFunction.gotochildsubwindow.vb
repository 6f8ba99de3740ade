' Opens the child grid for the selected cell of a sub grid by one of two paths, chosen by the
' switch text in column 17. When that text holds "+", the child rows already sit at the bottom of
' the sub grid; they are copied into the child grid and removed from the sub grid. Otherwise a new
' child is built from the subwindow table through subformdetails, and column 17 gets a "+N" suffix
' from a counter kept in MSFG_sub.Tag. Both paths reopen the shared rssublist for the child table,
' and they coordinate through globals such as rowsel, colsel, swLoading and inchildwindow.
' Failures go to a handler that can reconnect and retry.
Imports System.Runtime.InteropServices
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32

Partial Module modFunction

    ''' <summary>
    ''' Works on the globally selected cell (rowsel, colsel) of MSFG_sub. The forms of both grids
    ''' are reached late-bound through FindForm, so members such as txtinput, lblchild, imghelp,
    ''' cmdTooltip, child_grid_load and form_activate_event must exist on those forms at run time.
    ''' </summary>
    Public Sub gotochildsubwindow(ByVal MSFG_sub As AxwingridCAERPV1.Axwingrid, ByRef MSFG_child As AxwingridCAERPV1.Axwingrid)
10:
        ' The numeric labels throughout feed Erl() in the handler, so the logged entry shows which
        ' step failed.
        On Error GoTo ErrHandler
20:
30:
        Dim childtable As String
        Dim pindex As Integer
        Dim counter As Integer
        Dim b As Boolean
        Dim picsub As PictureBox
        Dim lblsub As Label
        Dim txtShow As TextBox
        Dim SubDetl As TextBox
        Dim RowsDeletedSub As Boolean
        Dim crow As Integer
        Dim crowchild As Integer
        Dim rs_subw As ADODB.Recordset
        Dim is_value As Boolean
        Dim errstr As String
        Dim retry As Byte
        Dim schar As String
        Dim ay_Sby As Byte
        Dim rowCategory As String
        ' Typed as Object so that the form-specific members used below resolve by late binding.
        Dim mainFormObj As Object = MSFG_sub.FindForm
40:
        Dim chdFormObj As Object
50:
        chdFormObj = MSFG_child.FindForm
60:
70:
80:
90:
100:
110:
120:
130:
140:
150:
160:
170:
180:
190:
200:
210:
220:
230:
240:
250:
260:
270:
280:
290:
300:
310:
320:
        Dim searchrow As Integer
        Dim start_pos As Integer
        Dim cSatus As Byte
        Dim i As Integer
        Dim ChildSw As String
        Dim tmp_tb_imp_char As String
        Dim tmp_diff_num As String
        Dim prefix_with_sq_bracket As String = ""
        Dim svalue As String
330:
        ' Makes rowsel/colsel the grid's current cell; the CellBackColor assignment further down
        ' colours whichever cell is current.
        MSFG_sub.Row = rowsel
340:
        MSFG_sub.Col = colsel
350:
        ' Column 17 is the child switch: "" or "-" means the row has no child, plain text names a
        ' child table not yet opened, and text containing "+" marks a child whose rows are already
        ' stored in this grid.
        ChildSw = Trim(MSFG_sub.TextMatrix(rowsel, 17))
360:
        ' Column 11 is a comma list whose last entry is the column that opens the child. For
        ' "3,5,7", InStrRev finds the comma at position 4 and Mid from 5 yields "7", so column 7
        ' is the trigger.
        tmp_tb_imp_char = MSFG_sub.TextMatrix(rowsel, 11)
370:
        ' A click in column 0 always leaves. A click in column 1 on a row that has a child is
        ' redirected to the trigger column, so the rest of the routine sees the trigger column.
        If colsel < 2 Then
380:
            If colsel = 1 And (ChildSw <> "" And ChildSw <> "-") Then
390:
                colsel = CShort(Mid(tmp_tb_imp_char, InStrRev(tmp_tb_imp_char, ",") + 1))
400:
            Else
410:
                Exit Sub
420:
            End If
430:
        End If
440:
        ' On form FRMFBT with special_sw_name "FBR", any column of a row that has a child opens
        ' it; on every other form only the trigger column from column 11 does.
        If UCase(MSFG_sub.FindForm.Name) = "FRMFBT" And special_sw_name = "FBR" Then
450:
            If ChildSw = "-" Or ChildSw = "" Then
460:
                Exit Sub
470:
            End If
480:
        Else
490:
            If ChildSw = "-" Or ChildSw = "" Or _
                colsel <> CShort(Mid(tmp_tb_imp_char, InStrRev(tmp_tb_imp_char, ",") + 1)) Then
500:
                Exit Sub
510:
            End If
520:
        End If
530:
        ' Records the event and the Excel-import flag in the recent-events log.
        AddToLast100EventsGrid("G2CSW~" & flgExcelImport)
540:
        ' The confirmation prompts run only when the sub form unlocks, the child is new (no "+"),
        ' and the row already holds input.
        If UnlockWithMsg(MSFG_sub.FindForm, 0, True, False) = True Then
550:
            If InStr(ChildSw, "+") = 0 Then
560:
                If isRowhasinput(MSFG_sub, rowsel) = True Then
570:
                    is_value = True
580:
                    tmp_tb_imp_char = MSFG_sub.TextMatrix(rowsel, 11)
590:
                    ' Both sides are wrapped in commas so that only whole entries match; colsel 7
                    ' finds ",7," but not a "17" entry. Prompting is skipped (is_value False) when
                    ' the trigger column is in both the column 11 and column 12 lists and either
                    ' the validity result has no "?" or the column's setting in column 20 is "O"
                    ' or empty.
                    If InStr(1, "," & Trim(tmp_tb_imp_char) & ",", "," & colsel & ",") > 0 Then
600:
                        If InStr(1, "," & Trim(MSFG_sub.TextMatrix(rowsel, 12)) & ",", "," & colsel & ",") > 0 Then
610:
                            svalue = checkfordatavalidity(Trim(tmp_tb_imp_char), Trim(MSFG_sub.TextMatrix(rowsel, 15)), -1)
620:
                            If Find_SplChar(svalue, "?") = True Then
630:
                                schar = UCase(MSFG_sub.TextMatrix(rowsel, 20))
                                ' Column 20 holds per-column settings keyed as "^col|"; only the
                                ' entry for colsel is read.
                                schar = UCase(Trim(GetOrSetArgValue(schar, "^" & colsel & "|", "^", "±I±", False, "")))
640:
                                If schar = "O" Or schar = "" Then
650:
                                    is_value = False
660:
                                End If
670:
                            Else
680:
                                is_value = False
690:
                            End If
700:
                        End If
710:
                    End If
720:
                    ' is_value is reused here. It is cleared and set again only if the user
                    ' accepts the trial-balance import warning, and it then decides whether the
                    ' formula cleanup runs after the second prompt.
                    If is_value = True Then
730:
                        is_value = False
740:
                        If TBimportedVal(MSFG_sub, MSFG_sub.FindForm) = True Then
750:
                            tmp_diff_num = MSFG_sub.TextMatrix(rowsel, 27)
760:
                            ' Column 27 carries marker strings. NO_TB_IMP suppresses the first
                            ' prompt, and TB_IMP_ADDL selects the other message id.
                            If InStr(1, tmp_diff_num, "$%NO_TB_IMP$%", CompareMethod.Text) = 0 Then
770:
                                If InStr(1, tmp_diff_num, "$%TB_IMP_ADDL$%", CompareMethod.Text) > 0 Then
780:
                                    pindex = 1159
790:
                                Else
800:
                                    pindex = 678
810:
                                End If
820:
                                ' Answering No to either prompt leaves without touching the child
                                ' grid or the sub row.
                                If MsgWelrezo(CStr(pindex), "", "", "") = vbNo Then
830:
                                    Exit Sub
840:
                                Else
850:
                                    is_value = True
860:
                                End If
870:
                            End If
880:
                        End If
890:
                        If MsgWelrezo(724, "", "", "") = vbNo Then
900:
                            ' Focus returns to the sub grid only when the form's input box is
                            ' hidden, so a visible editor keeps focus.
                            txtShow = mainFormObj.txtinput
910:
                            If txtShow.Visible = False Then
                                MSFG_sub.Focus()
                            End If
920:
                            Exit Sub
930:
                        Else
                            ' Runs only when the import warning was accepted: it clears cell
                            ' (1,16) of the main grid and re-checks the cell's formula.
                            If is_value = True Then
940:
                                frmmain.msfg1.TextMatrix(1, 16) = ""
950:
                                ChkIfCellFormulaPrsnt("", MSFG_sub, rowsel, colsel, True)
960:
                            End If
                        End If
970:
                    End If
980:
                End If
990:
            End If
1000:
        End If
1010:
        ' Re-reads column 17; childtable is the text before "+", so "TAX+3" gives "TAX", and a
        ' value without "+" is used whole.
        ChildSw = Trim(MSFG_sub.TextMatrix(rowsel, 17))
1020:
        start_pos = InStr(1, ChildSw, "+")
1030:
        If start_pos > 0 Then
1040:
            childtable = Trim(Mid(ChildSw, 1, start_pos - 1))
1050:
        Else
1060:
            childtable = ChildSw
1070:
        End If
1080:
        ' Clears the sub form's undo history before rows move between the grids.
        ClearUndoGrid(MSFG_sub.FindForm, False, Nothing)
1090:
        ' Stores the origin cell; rowselsub is read again by the NOEDIT check near the end.
        rowselsub = rowsel
1100:
        colselsub = colsel
1110:
        ' The edited flag is reset only when ay_First_part is 2020 or more.
        If ay_First_part >= 2020 Then is_subtable_edited = 0
1120:
1130:
        lblsub = mainFormObj.lblchild
        AddToLast100EventsGrid("G2CSW2~" & flgExcelImport)
1140:
        ' Existing-child path: the child's rows are already stored in the sub grid.
        If start_pos > 0 Then
1150:
            ' Keeps the previous source text of rssublist before the recordset is reopened for
            ' this child table.
            strOpenSublist = rssublist.Source
1160:
            If rssublist.State = ADODB.ObjectStateEnum.adStateOpen Then
                rssublist.Close()
            End If
1170:
            ' Both queries union listitemssub with ulistitemsub from UserList.mdb. They keep user
            ' rows whose status contains the current status character(s) or is "-", and whose year
            ' range covers ay_First_part. A zero, empty or null bound counts as open, so From_Year
            ' 0 with To_Year 2019 is dropped once ay_First_part is 2020.
            If CurStatus_List_Char <> "" Then
1180:
                'UserList database
                openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(childtable), "'", "''") & "' UNION ALL " & _
                             "Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub where ucase(trim(mainfieldname))='" & Replace(UCase(childtable), "'", "''") & "' and " & _
                             "(instr(1,status,'" & Replace(CurStatus_List_Char, "'", "''") & "')>0 or " & _
                             "instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0 or " & _
                             "trim(status)='-')" & _
                             " and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True)" & _
                             " and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
1190:
            Else
1200:
                openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(childtable), "'", "''") & "' UNION ALL " & _
                             "Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub where ucase(trim(mainfieldname))='" & Replace(UCase(childtable), "'", "''") & "' and " & _
                             "(instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0 or " & _
                             "trim(status)='-')" & _
                             " and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True)" & _
                             " and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
1210:
            End If
1220:
            ' cSatus is 1 only while Open runs, so the handler logs RSopen=1 and passes it to the
            ' reconnect routine when the open fails.
            cSatus = 1
1230:
            rssublist.Open(openstring, con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
1240:
            cSatus = 0
1250:
            i = 0
1260:
            ' Scans upward from the last row. Stored child rows sit at the bottom with "+" in
            ' column 0, so the first row without "+" ends the scan. crow ends at the topmost
            ' matching row and i counts the matches. Example: rows 13–14 hold "VAT+2" and rows
            ' 10–12 hold "TAX+1"; for "TAX+1", rows 14 and 13 are skipped, rows 12–10 match
            ' (crow=10, i=3), and row 9 stops the scan.
            For searchrow = MSFG_sub.Rows - 1 To 1 Step -1
1270:
                prefix_with_sq_bracket = MSFG_sub.TextMatrix(searchrow, 0)
1280:
                If InStr(1, prefix_with_sq_bracket, "+") = 0 Then
                    Exit For
                End If
1290:
                If Trim(prefix_with_sq_bracket) = ChildSw Then
1300:
                    crow = searchrow
1310:
                    i = i + 1
1320:
                Else
                    If i > 0 Then
1330:
                        ' When ay_First_part is 2018 or more, the scan also stops at the first
                        ' non-matching row after a match, so only one contiguous block is counted.
                        If ay_First_part >= 2018 Then
                            Exit For
                        End If
1340:
                    End If
                End If
1350:
            Next searchrow
1360:
            ' The child table name goes to the help image's Tag on FRMSAL1 and to the main form's
            ' tooltip button on other forms.
            If UCase(Trim(MSFG_child.FindForm.Name)) = "FRMSAL1" Then
1370:
                picsub = chdFormObj.imghelp
1380:
                picsub.Tag = Trim(childtable)
1390:
            Else
1400:
                mainFormObj.cmdTooltip.tag = Trim(childtable)
1410:
            End If
1420:
            ' The child grid's Tag holds the same column 17 text that identifies its rows in
            ' column 0.
            MSFG_child.Tag = MSFG_sub.TextMatrix(rowsel, 17)
1430:
            ' Column 31 of the first stored row begins with the column count before a backslash;
            ' "12\..." gives 12.
            totalsubwindowcolumns = Val(Trim(Mid(Trim(MSFG_sub.TextMatrix(crow, 31)), 1, InStr(1, Trim(MSFG_sub.TextMatrix(crow, 31)), "\") - 1)))
1440:
            ' Setting Rows to 0 and then 1 empties the grid and leaves one blank row before the
            ' form's loader runs with swLoading set to 1.
            MSFG_child.Rows = 0
1450:
            MSFG_child.Rows = 1
1460:
            ' During Excel import the current swLoading is saved in ay_Sby and restored after
            ' loading.
            If flgExcelImport > 0 Then
                ay_Sby = swLoading
            End If
1470:
            swLoading = 1
1480:
            chdFormObj.child_grid_load(MSFG_child)
1490:
            crowchild = 0
1500:
            b = MSFG_child.Redraw
1510:
            MSFG_child.Redraw = False
1520:
            ' The expression reduces to i, yet the loop copies i-1 rows. With crow=10 and i=3, the
            ' child gets 3 rows and sub rows 10 and 11 fill child rows 0 and 1.
            MSFG_child.Rows = crow + i - 2 - (crow - 2)
1530:
            For searchrow = crow To crow + i - 2
1540:
                samecolwidth = False
1550:
                ' Copies columns 1 onward; column 0, which holds the switch key, is not copied.
                For counter = 1 To MSFG_child.Cols - 1
1560:
                    MSFG_child.TextMatrix(crowchild, counter) = MSFG_sub.TextMatrix(searchrow, counter)
1570:
                Next counter
1580:
                ' samecolwidth is set for each row from a "$" in column 10 before formatgrid
                ' formats that row.
                If InStr(1, MSFG_child.TextMatrix(crowchild, 10), "$") > 0 Then
                    samecolwidth = True
                End If
1590:
                formatgrid(MSFG_child, crowchild, "SUB", -1)
1600:
                MSFG_child.RowHeight(crowchild) = rowheight
1610:
                crowchild = crowchild + 1
1620:
            Next searchrow
1630:
            ' Redraw is switched off during the bulk changes and then restored to the value it had
            ' before.
            MSFG_child.Redraw = b
1640:
            b = MSFG_sub.Redraw
1650:
            MSFG_sub.Redraw = False
1660:
            ' Each RemoveItem shifts the later rows up, so removing at crow i times deletes the
            ' whole block; RowsDeletedSub reports this in the error log.
            For crowchild = 1 To i
1670:
                MSFG_sub.RemoveItem(crow)
1680:
            Next
            RowsDeletedSub = True
1690:
            MSFG_sub.Redraw = b
1700:
            swLoading = 0
1710:
            If flgExcelImport > 0 Then
                swLoading = ay_Sby
            End If
1720:
            ' From here the child is live: it is shown, the sub grid is disabled so that input
            ' goes to the child, and the label shows the row's caption from column 1.
            inchildwindow = True
1730:
            MSFG_child.Visible = True
1740:
            MSFG_sub.Enabled = False
1750:
            lblsub.Text = Trim(MSFG_sub.TextMatrix(rowsel, 1))
1760:
            ' "&" is doubled so that the label shows it literally instead of treating it as a
            ' mnemonic marker.
            If InStr(1, lblsub.Text, "&") > 0 Then
1770:
                lblsub.Text = Replace(lblsub.Text, "&", "&&")
1780:
            End If
1790:
            ' When importall is 11 or 12, the child grid is not brought to the front.
            If importall <> 11 And importall <> 12 Then
1800:
                MSFG_child.BringToFront()
1810:
            End If
1820:
            dataenteredinchildgrid = True
1830:
            chdFormObj.form_activate_event(MSFG_child, True)
1840:
            ' swLoading stays 1 through form_activate_event. It is cleared afterwards only when
            ' ay_First_part is 2015 or more, and the saved value returns during Excel import.
            If ay_First_part >= 2015 Then
                swLoading = 0
            End If
1850:
            If flgExcelImport > 0 Then
                swLoading = ay_Sby
            End If
1860:
            Subwindow_SaveBatchNumber(MSFG_child, True, False)
1870:
        Else
1880:
            ' New-child path. It runs only if the sub form unlocks; otherwise the child form gets
            ' UnlockWithMsg with mode 3.
            If UnlockWithMsg(MSFG_sub.FindForm, 0, True, False) = True Then
1890:
                rs_subw = New ADODB.RecordsetClass
1900:
                ' A client-side cursor is used for this recordset.
                rs_subw.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Dim tmp_mnth As String
                Dim currow As String
1910:
                ' For GST software, a month marker in column 27 of the main grid's selected row
                ' adds a filter. The Month field must contain the encoded ",m," of the month from
                ' GetGSTRmonthFromIndex, or be empty, null or the encoded "-". Status and month
                ' are compared in their Encrypt form.
                If GST_Software = 1 Then
1920:
                    '' modified to decide the filter on month
                    currow = frmmain.msfg1.TextMatrix(rowselmain, 27)
1930:
                    If InStr(1, currow, "$%GST_MNTH$%", 1) > 0 Or InStr(1, currow, "$%GST_MNTH_ANNUAL$%", 1) > 0 Then
1940:
                        tmp_mnth = GetGSTRmonthFromIndex(frmmain.msfg1.TextMatrix(rowselmain, 8), currow)
1950:
                        cSatus = 1
1960:
                        rs_subw.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(childtable, "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(CurStatus_Char, 0), "'", "''") & "')>0 and (instr(1, Month,'" & Replace(Encrypt("," & tmp_mnth & ",", 0), "'", "''") & "')>0 or ucase(trim(Month))='' or isnull(Month)=True or ucase(trim(Month))='" & Replace(Encrypt("-", 0), "'", "''") & "' )", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
1970:
                        cSatus = 0
1980:
                    Else
1990:
                        cSatus = 1
2000:
                        rs_subw.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(childtable, "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(CurStatus_Char, 0), "'", "''") & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
2010:
                        cSatus = 0
2020:
                    End If
2030:
                Else
2040:
                    cSatus = 1
2050:
                    rs_subw.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(childtable, "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(CurStatus_Char, 0), "'", "''") & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
2060:
                    cSatus = 0
2070:
                End If
2080:
                retry = 0
2090:
                ' No subwindow rows: nothing opens. From 2024 the case is logged, and during any
                ' import the connection is recycled. The recordset is closed before leaving, and
                ' no grid state has been changed yet.
                If rs_subw.EOF = True And rs_subw.BOF = True Then
2093:
                    If ay_First_part >= 2024 Then
2091:
                        SpecialErrorMsgLog("gotochildsubwindw  If rssub.EOF = True And rssub.BOF = True Then  ",
                                    "gotochildsubwindw2", "fieldnm=" & childtable & ",CurStatus_Char=" & _
                                    CurStatus_Char & ",rwspval=" & currow, Nothing, True, False, False, False, -1)
2092:
                        If importall > 0 Then
                            close_and_open_con_again("gotochildsubwindow", "rssub.EOF = True And rssub.BOF = True", 0, 4, Nothing, False, False, True, "")
                        End If
2094:
                    End If
2100:
                    rs_subw.Close()
2110:
                    rs_subw = Nothing
2120:
                    Exit Sub
2130:
                End If
2140:
                MSFG_child.Rows = 0
2150:
                MSFG_child.Rows = 1
2160:
                inchildwindow = True
2170:
                If flgExcelImport > 0 Then
                    ay_Sby = swLoading
                End If
2180:
                swLoading = 1
2190:
                If UCase(Trim(MSFG_child.FindForm.Name)) = "FRMSAL1" Then
2200:
                    picsub = chdFormObj.imghelp
2210:
                    picsub.Tag = Trim(childtable)
2220:
                Else
2230:
                    mainFormObj.cmdTooltip.tag = Trim(childtable)
2240:
                End If
2250:
                ' The Tag counter gives the next suffix; with Tag "3", switch "TAX" becomes
                ' "TAX+4" below.
                MSFG_sub.Tag = Val(MSFG_sub.Tag) + 1
2260:
                b = MSFG_child.Redraw
2270:
                MSFG_child.Redraw = False
2280:
                ' subformdetails fills the child grid from the subwindow rows, with redraw
                ' suspended.
                subformdetails(MSFG_child, rs_subw, 0, False, False, False, False)
2290:
                MSFG_child.Redraw = b
2300:
                '' modified on 09032016 to set the batchnumber
                Subwindow_SaveBatchNumber(MSFG_child, False, False)
                ' From 2024, when importall is 6 or 7, the child's imported flag is saved as "Y".
                If ay_First_part >= 2024 Then
                    If importall = 6 Or importall = 7 Then
                        Call subwindow_save_imported_char(MSFG_child, "Y")
                    End If
                End If
2310:
                ChildSw = MSFG_sub.TextMatrix(rowsel, 17)
2311:
                write_sw_name_in_grid(MSFG_child, ChildSw)
2320:
                ' If the switch already holds "+", it is only logged and left unchanged; otherwise
                ' the suffix is written to column 17.
                If (InStr(1, ChildSw, "+") > 0) Then
2330:
                    msglog("Old value = " & ChildSw & "   New value = " & ChildSw & "+" & MSFG_sub.Tag & "  rowsel = " & rowsel & vbTab & MSFG_child.TextMatrix(1, 1) & vbTab & "gotochildsubwindow", False, True)
2340:
                Else
2350:
                    MSFG_sub.TextMatrix(rowsel, 17) = ChildSw & "+" & MSFG_sub.Tag
2360:
                End If
2370:
                lblsub.Text = Trim(MSFG_sub.TextMatrix(rowsel, 1))
2380:
                If InStr(1, lblsub.Text, "&") > 0 Then
2390:
                    lblsub.Text = Replace(lblsub.Text, "&", "&&")
2400:
                End If
2410:
                strOpenSublist = rssublist.Source
2420:
                If rssublist.State = ADODB.ObjectStateEnum.adStateOpen Then
                    rssublist.Close()
                End If
2430:
                If CurStatus_List_Char <> "" Then
2440:
                    openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(childtable), "'", "''") & "' UNION ALL " & _
                                 "Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub where ucase(trim(mainfieldname))='" & Replace(UCase(childtable), "'", "''") & "' and " & _
                                 "(instr(1,status,'" & Replace(CurStatus_List_Char, "'", "''") & "')>0 or " & _
                                 "instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0 or " & _
                                 "trim(status)='-')" & _
                                 " and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True)" & _
                                 " and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
2450:
                Else
2460:
                    openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(childtable), "'", "''") & "' UNION ALL " & _
                                 "Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub where ucase(trim(mainfieldname))='" & Replace(UCase(childtable), "'", "''") & "' and " & _
                                 "(instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0 or " & _
                                 "trim(status)='-')" & _
                                 " and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True)" & _
                                 " and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
2470:
                End If
2480:
                cSatus = 1
2490:
                rssublist.Open(openstring, con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
2500:
                cSatus = 0
2510:
                ' The child's Tag takes the updated switch text, which is the same key the
                ' existing-child path matches in column 0.
                MSFG_child.Tag = MSFG_sub.TextMatrix(rowsel, 17)
2520:
                ' Restores rowsel/colsel as the current cell so the colour below lands on the
                ' trigger cell.
                MSFG_sub.Row = rowsel
2530:
                MSFG_sub.Col = colsel
2540:
                swLoading = 0
2550:
                If flgExcelImport > 0 Then
                    swLoading = ay_Sby
                End If
2560:
                ' Errors while colouring are ignored so that cosmetic failures do not reach the
                ' handler; normal handling resumes afterwards.
                On Error Resume Next
2570:
                is_value = MSFG_sub.Redraw
2580:
                MSFG_sub.Redraw = False
2590:
                ' On FRMFBT with "FBR", the row's input cells are coloured; elsewhere only the
                ' current cell gets the "child created" colour.
                If UCase(MSFG_sub.FindForm.Name) = "FRMFBT" And special_sw_name = "FBR" Then
2600:
                    inputcells_color_set_or_remove(MSFG_sub, rowsel, "SET", False, False)
2610:
                Else
2620:
                    MSFG_sub.CellBackColor = System.Drawing.ColorTranslator.FromOle(subwindowcreatdedindication)
2630:
                End If
2640:
                MSFG_sub.Redraw = is_value
2650:
                On Error GoTo ErrHandler
2660:
                ' The child form's input box gets the same colour.
                SubDetl = chdFormObj.txtinput
2670:
                SubDetl.BackColor = System.Drawing.ColorTranslator.FromOle(subwindowcreatdedindication)
2680:
                ' A new child starts with dataenteredinchildgrid False, unlike the existing-child
                ' path.
                dataenteredinchildgrid = False
2690:
                MSFG_child.Visible = True
2700:
                MSFG_sub.Enabled = False
2710:
                If importall <> 11 And importall <> 12 Then
2720:
                    MSFG_child.BringToFront()
2730:
                End If
2740:
                chdFormObj.form_activate_event(MSFG_child, True)
2750:
                If ay_First_part >= 2015 Then
                    swLoading = 0
                End If
2760:
                If flgExcelImport > 0 Then
                    swLoading = ay_Sby
                End If
2770:
                ' The subwindow recordset is closed once the child grid has been filled.
                If rs_subw.State = ADODB.ObjectStateEnum.adStateOpen Then
                    rs_subw.Close()
                End If
2780:
            Else
2790:
                UnlockWithMsg(MSFG_child.FindForm, 3, False, False)
2800:
            End If
2810:
        End If
2820:
        ' check for the not meant for edit sub table
        If GST_Software = 1 Then
2830:
            ' When the origin row is marked NOEDIT, the scan from the bottom hides, by setting its
            ' height to 0, the first child row that has the categories' value in column 14 and no
            ' user input. At most one row is hidden.
            If (InStr(1, MSFG_sub.TextMatrix(rowselsub, 27), "$%NOEDIT$%", CompareMethod.Text) > 0) Then
2840:
                ' get the categories
                rowCategory = GetFlexRowCategories(MSFG_child, 0, MSFG_child.Rows - 1, "")
2850:
                For crowchild = MSFG_child.Rows - 1 To 0 Step -1
2860:
                    If MSFG_child.TextMatrix(crowchild, 14) = rowCategory Then
2870:
                        ' check if the there is any userentry
                        If Flex_row_hasInput(MSFG_child, crowchild, False) = False Then
2880:
                            MSFG_child.RowHeight(crowchild) = 0
2890:
                            Exit For
2900:
                        End If
2910:
                    End If
2920:
                Next crowchild
2930:
            End If
2940:
        End If
2950:
        ' The child form's undo history is cleared only when a child is actually open.
        If inchildwindow = True Then
            ClearUndoGrid(MSFG_child.FindForm, False, Nothing)
        End If
2960:
        Exit Sub
' Logs the error with the child table, start_pos, the open flag and Erl(). If
' close_and_open_con_again reports success, Resume retries the failing statement on the new
' connection. Otherwise the loading and child-open flags are reset and rs_subw is closed.
ErrHandler:
2970:
        errstr = Err.Description
2980:
        SpecialErrorMsgLog(errstr, "gotochildsubwindow", "childtable=" & childtable & _
                ",pindex=" & start_pos & ",RSopen=" & cSatus & ",Retry=" & retry & _
                ",ExcelImport=" & flgExcelImport & ",inchildwindow=" & inchildwindow & ",Erl=" & Erl() & ",ChildRowsDelInSub=" & RowsDeletedSub, MSFG_sub, True, False, False, False, -1)
2990:
        If close_and_open_con_again("gotochildsubwindow", errstr, cSatus, retry, con, False, True, True, "") Then
3000:
            Resume
3010:
        End If
3020:
        ' Clears the globals so that a failed open does not leave the application in a loading or
        ' child-window state.
        swLoading = 0
3030:
        inchildwindow = False
3040:
        close_recordsetcommon(rs_subw, 0, 0, True)
    End Sub
End Module
