' Handles year-change work on the main grid frmmain.msfg1: checking row-delete permission in the
' yearchdel table, deciding whether a list-driven row's value can be copied, writing prior-year
' file details into grid cells, auto-creating subwindows for marked rows, and building a tagged
' details string in row 6. The yearchdel queries share one GST rule: GST software reads only rows
' with GST='YES', other software from 2018 on excludes them, and earlier years apply no GST
' filter. Shared globals such as rowsel, colsel, frow and totalsubwindowcolumns are saved at entry
' and put back before the normal exit.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ApplicationServices

Partial Module ModYrch
    ''' <summary>
    ''' Returns True when yearchdel holds at least one 'rowdel_sub' row for this window name with an
    ''' empty or null category. The name is trimmed and upper-cased on both sides, and single quotes
    ''' are doubled so they stay inside the SQL literal.
    ''' </summary>
    Private Function ChkRowDelForsw(ByRef windowname As String) As Boolean '(Check for Row Delete permission for the primary window)
        On Error GoTo errHandler
        ChkRowDelForsw = False
        Dim selrs As New ADODB.Recordset
        ' The three queries differ only in the GST filter, chosen by GST_Software and the
        ' assessment year's first part.
        If GST_Software <> 1 Then
            If ay_First_part < 2018 Then
                selrs.Open("select * from yearchdel where action='rowdel_sub' and UCase(Trim(listtext))='" & Replace(UCase(Trim(windowname)), "'", "''") & "' and (isnull(category)=true or trim(category)='')", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Else
                selrs.Open("select * from yearchdel where action='rowdel_sub' and UCase(Trim(listtext))='" & Replace(UCase(Trim(windowname)), "'", "''") & "' and (isnull(category)=true or trim(category)='') and (UCase(Trim(GST))<>'YES' or isnull(GST) = true)", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            End If
        Else
            'GST
            selrs.Open("select * from yearchdel where action='rowdel_sub' and UCase(Trim(listtext))='" & Replace(UCase(Trim(windowname)), "'", "''") & "' and (isnull(category)=true or trim(category)='') and UCase(Trim(GST))='YES'", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        End If

        ' One matching record is enough to grant the permission.
        If (Not selrs.EOF) And (Not selrs.BOF) Then
            ChkRowDelForsw = True
        End If
        selrs.Close()
        selrs = Nothing
        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "ChkRowDelForsw", False, True)
        ' The result was set to False on entry, so any failure reports that row delete is not
        ' allowed.
        close_recordsetcommon(selrs, 0, 0, True)
    End Function
    ''' <summary>
    ''' Rows that are not list-driven (column 23 holds "LIST" or column 20 holds "±DL±") are always
    ''' copyable. For a list row, the label in the chosen column must match an entry of the list
    ''' that selectfromlist builds; otherwise the result is False.
    ''' </summary>
    Public Function CanCopyCurrowItems(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef currow As Integer) As Boolean
        On Error GoTo errpart
        Dim fmedit As Object
        Dim coli As Integer, colsel1 As Integer, vald As String
        Dim listval As String, label As String
        Dim lstsalaryitems As WinListBox
        Dim i As Integer, j As Integer, samppanjiri As WinListBox
        Dim placetxtflag1 As Boolean
        CanCopyCurrowItems = False
        fmedit = msfg1.FindForm()
        ' selectfromlist is run with colsel set to the chosen column, so colsel and placetxtflag
        ' are saved here and put back once it returns.
        placetxtflag1 = placetxtflag
        colsel1 = colsel
        If InStr(1, msfg1.TextMatrix(currow, 23), "LIST") > 0 Or InStr(1, msfg1.TextMatrix(currow, 20), "±DL±", vbTextCompare) > 0 Then
            coli = -1
            ' Column 11 picks the cell to test: "1" selects column 1, and when header cell (0,19)
            ' holds "F", a "3" selects column 3 and overrides it. With neither, coli stays -1 and
            ' the result stays False.
            If InStr(1, msfg1.TextMatrix(currow, 11), "1") > 0 Then coli = 1
            If InStr(1, msfg1.TextMatrix(0, 19), "F") > 0 Then
                If InStr(1, msfg1.TextMatrix(currow, 11), "3") > 0 Then coli = 3
            End If
            If coli <> -1 Then
                If UCase(Trim(DefaultListCheck(msfg1, currow, coli, 0))) = "LIST" Then
                    lstsalaryitems = fmedit.lstsalaryitems
                    samppanjiri = lstsalaryitems
                    ' The form's list box is hidden and used only as a buffer for the items
                    ' selectfromlist loads.
                    samppanjiri.Visible = False
                    label = msfg1.TextMatrix(currow, coli)
                    ' The label is the trimmed text before the first colon, or before the first
                    ' double space when there is no colon. "HRA : House rent" gives "HRA", "BASIC
                    ' Pay" gives "BASIC", and ": x" gives ":" so that an empty prefix still
                    ' compares.
                    If InStr(1, label, ":") > 0 Then
                        label = Trim(Mid(label, 1, InStr(1, label, ":") - 1))
                        If label = "" Then
                            label = ":"
                        End If
                    Else
                        If InStr(1, label, Space(2)) > 0 Then
                            label = Trim(Mid(label, 1, InStr(1, label, Space(2)) - 1))
                        End If
                    End If
                    label = UCase(label)
                    vald = UCase(Trim(msfg1.TextMatrix(0, 0)))
                    colsel = coli
                    ' Header cell (0,0) chooses the source: "MAIN" uses rssalaryitems indexed by
                    ' the first character of column 8 (column 8 "3A" gives j = 3); any other value
                    ' uses rssublist.
                    If vald = "MAIN" Then
                        j = CInt(Val(Mid(Trim(msfg1.TextMatrix(currow, 8)), 1, 1)))
                        Call selectfromlist(msfg1, "", samppanjiri, rssalaryitems(j), currow, coli, False, False, False, False)
                    Else
                        Call selectfromlist(msfg1, "", samppanjiri, rssublist, currow, coli, False, False, False, False)
                    End If
                    colsel = colsel1
                    If samppanjiri.Items.Count > 0 Then
                        ' Each item is cut down by the same rule as the label, so both sides
                        ' compare in the same form; the first equal item ends the search. An empty
                        ' list leaves the result False.
                        For i = 0 To samppanjiri.Items.Count - 1
                            listval = Trim(samppanjiri.Items.Item(i))
                            If InStr(1, listval, ":") > 0 Then
                                listval = Trim(Mid(listval, 1, InStr(1, listval, ":") - 1))
                                If listval = "" Then
                                    listval = ":"
                                End If
                            Else
                                If InStr(1, listval, Space(2)) > 0 Then
                                    listval = Trim(Mid(listval, 1, InStr(1, listval, Space(2)) - 1))
                                End If
                            End If
                            listval = UCase(listval)
                            If label = listval Then
                                CanCopyCurrowItems = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        Else
            CanCopyCurrowItems = True
        End If
        placetxtflag = placetxtflag1
        Exit Function
errpart:
        ' The error path puts colsel back and leaves the result False.
        colsel = colsel1
        msglog(Err.Description & Space(10) & "CanCopyCurrowItems", False, True)
        Exit Function
    End Function
    ''' <summary>
    ''' For each 'PYFileDetails' row in yearchdel, writes into frmmain.msfg1 at row listtext and
    ''' column category. When Miscellaneous holds GETUNCNAME the value is the path GetPathsForFile
    ''' returns for PYFilePath; otherwise Miscellaneous is evaluated as a formula and the trimmed
    ''' result is stored.
    ''' </summary>
    Private Sub SavePYImportedFileDetails(ByVal PYFilePath As String)
        On Error GoTo errHandler
        Dim tempSelrs As New ADODB.Recordset
        ' frow is zeroed before each formula evaluation, so its current value is kept here and
        ' restored after the loop and on error.
        Dim filerow1 As Integer = frow
        If GST_Software <> 1 Then
            If ay_First_part < 2018 Then
                tempSelrs.Open("select * from yearchdel where action='PYFileDetails'", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Else
                tempSelrs.Open("select * from yearchdel where action='PYFileDetails' and (ucase(trim(GST))<>'YES' or isnull(GST) = true)", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            End If
        Else
            tempSelrs.Open("select * from yearchdel where action='PYFileDetails' and ucase(trim(GST))='YES'", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        End If
        If Not (tempSelrs.EOF And tempSelrs.BOF) Then

            tempSelrs.MoveFirst()
            Do While (Not tempSelrs.EOF)
                Dim funcSTR As String = "GETUNCNAME"
                If IsDBNull(tempSelrs.Fields("Miscellaneous").Value) OrElse UCase(Trim(CStr(tempSelrs.Fields("Miscellaneous").Value))) <> funcSTR Then
                    frow = 0
                    frmmain.msfg1.TextMatrix(CInt(tempSelrs.Fields("listtext").Value), CInt(tempSelrs.Fields("category").Value)) = Trim(get_result_from_formula(frmmain.msfg1, CStr(tempSelrs.Fields("Miscellaneous").Value)))
                Else
                    ' Every case-insensitive occurrence of data_folder_path in the path is
                    ' replaced by the "$DataPath$" token; a path outside that folder is stored
                    ' unchanged.
                    frmmain.msfg1.TextMatrix(CInt(tempSelrs.Fields("listtext").Value), CInt(tempSelrs.Fields("category").Value)) = Replace(GetPathsForFile(PYFilePath), data_folder_path, "$DataPath$", 1, -1, vbTextCompare)
                End If
                tempSelrs.MoveNext()
            Loop
            frow = filerow1
        End If
        tempSelrs.Close()
        Exit Sub
errHandler:
        frow = filerow1
        msglog(Err.Description & Space(10) & "SavePYImportedFileDetails", False, True)
        close_recordsetcommon(tempSelrs, 0, 0, True)
    End Sub
    ''' <summary>
    ''' Works in one of three modes. With no head_index and no list it scans from row 20 to the end
    ''' for marked rows. With a list it creates only the named subwindows and reports which
    ''' succeeded. With head_index it processes only the contiguous rows of that head. Only the
    ''' first two modes run processformula, and only they can set VersionCon_FileSave to 1.
    ''' </summary>
    Public Sub createAutoSubtables(Optional ByRef forErrCor As Byte = 0, Optional ByRef VersionCon_FileSave As Byte = 0, Optional ByVal head_index As String = "", Optional ByRef Autocreate_subwindowstr As String = "", Optional ByRef subwindow_err As Boolean = False)
        On Error GoTo L1
        Dim line_rowsel As Integer, SWCount As Integer, processed_rowlimt As Integer
        Dim indexrowsel As Integer, MainProcessLoop_start As Integer
        Dim winame As String
        Dim Autocreate_SWArr() As String
        Dim edited_head As String
        line_rowsel = rowsel
        processed_rowlimt = totalsubwindowcolumns
        ' SW_AutoCreate_Processing stays 1 for the whole run and is reset to 0 on every exit,
        ' including the early failure exit and the error handler.
        SW_AutoCreate_Processing = 1
        If head_index = "" Then
            If Trim(Autocreate_subwindowstr) = "" Then
                For SWCount = 20 To frmmain.msfg1.Rows - 1
                    ' A row is a candidate when column 20 carries $%SW$%, or $%SWGST$% under GST
                    ' software. A "+" in column 17 marks a row whose subwindow already exists, so
                    ' such rows are skipped.
                    If (GST_Software <> 1 And InStr(1, frmmain.msfg1.TextMatrix(SWCount, 20), "$%SW$%") > 0) Or (GST_Software = 1 And InStr(1, frmmain.msfg1.TextMatrix(SWCount, 20), "$%SWGST$%") > 0) Then
                        If InStr(1, frmmain.msfg1.TextMatrix(SWCount, 17), "+") = 0 Then
                            create_subwindow_yrch((frmmain.msfg1), (frmmain.msfg1.TextMatrix(SWCount, 17)), SWCount, True, 0, False)
                            If forErrCor = 1 Then
                                Processformula_calledproc = "createAutoSubtables"
                                processformula(frmmain.msfg1, SWCount, False, False, False, False, False, False, "", 0)
                                Processformula_calledproc = ""
                                VersionCon_FileSave = 1
                            End If
                        End If
                    End If
                Next
            Else
                ' Entries are "name,row" separated by "|". For "Salary,45|Rent,60" the first entry
                ' gives winame "Salary" and indexrowsel 45. The list parameter is cleared and
                ' rebuilt with each name that was created, giving "Salary,Rent," when both
                ' succeed.
                Autocreate_SWArr = Split(Autocreate_subwindowstr, "|")
                Autocreate_subwindowstr = ""
                For MainProcessLoop_start = LBound(Autocreate_SWArr) To UBound(Autocreate_SWArr)
                    If Trim(Autocreate_SWArr(MainProcessLoop_start)) <> "" Then
                        If InStr(1, Autocreate_SWArr(MainProcessLoop_start), ",", vbTextCompare) > 0 Then
                            indexrowsel = -1
                            indexrowsel = CInt(Val(Mid(Autocreate_SWArr(MainProcessLoop_start), (InStr(Autocreate_SWArr(MainProcessLoop_start), ",")) + 1)))
                            winame = Mid(Autocreate_SWArr(MainProcessLoop_start), 1, InStr(Autocreate_SWArr(MainProcessLoop_start), ",") - 1)
                            ' Column 17 text before any "+" must equal the name, ignoring case. If
                            ' it differs, the row number is stale and the name is searched for in
                            ' column 17; a result of -1 skips the entry.
                            If InStr(frmmain.msfg1.TextMatrix(indexrowsel, 17), "+") > 0 Then
                                edited_head = Mid(frmmain.msfg1.TextMatrix(indexrowsel, 17), 1, InStr(frmmain.msfg1.TextMatrix(indexrowsel, 17), "+") - 1)
                            Else
                                edited_head = frmmain.msfg1.TextMatrix(indexrowsel, 17)
                            End If
                            If UCase(Trim(winame)) <> UCase(Trim(edited_head)) Then
                                indexrowsel = searchforsubwindow(frmmain.msfg1, 17, winame, -1, -1, False)
                            End If
                            If indexrowsel <> -1 Then
                                If InStr(1, frmmain.msfg1.TextMatrix(indexrowsel, 17), "+") = 0 Then
                                    If (GST_Software <> 1 And InStr(1, frmmain.msfg1.TextMatrix(indexrowsel, 20), "$%SW$%") > 0) Or (GST_Software = 1 And InStr(1, frmmain.msfg1.TextMatrix(indexrowsel, 20), "$%SWGST$%") > 0) Then
                                        create_subwindow_yrch((frmmain.msfg1), (frmmain.msfg1.TextMatrix(indexrowsel, 17)), indexrowsel, True, 0, True)
                                        ' After creation, a missing "+" in column 17 means it
                                        ' failed. subwindow_err is set and the shared state is
                                        ' restored, then the routine exits. Later entries are left
                                        ' unprocessed and the list parameter holds only the
                                        ' earlier successes.
                                        If InStr(1, frmmain.msfg1.TextMatrix(indexrowsel, 17), "+") = 0 Then
                                            subwindow_err = True
                                            totalsubwindowcolumns = processed_rowlimt
                                            SW_AutoCreate_Processing = 0
                                            rowsel = line_rowsel
                                            Exit Sub
                                        Else
                                            Processformula_calledproc = "createAutoSubtables"
                                            processformula(frmmain.msfg1, indexrowsel, False, False, False, False, False, False, "", 0)
                                            Processformula_calledproc = ""
                                            VersionCon_FileSave = 1
                                            Autocreate_subwindowstr = Autocreate_subwindowstr & winame & ","
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Else
            ' The first character of head_index is read as a number to index arrindexposition; a
            ' non-digit gives index 0. A result of -1 means the head's start row is unknown and is
            ' logged.
            SWCount = arrindexposition(CInt(Val(Left(head_index, 1))))
            If SWCount <> -1 Then
                For SWCount = SWCount To frmmain.msfg1.Rows - 1
                    ' The head's rows are assumed contiguous: the loop ends at the first row whose
                    ' column 8 first non-blank character differs from head_index's first
                    ' character.
                    If Left(LTrim(frmmain.msfg1.TextMatrix(SWCount, 8)), 1) = Left(head_index, 1) Then
                        If (GST_Software <> 1 And InStr(1, frmmain.msfg1.TextMatrix(SWCount, 20), "$%SW$%") > 0) Or (GST_Software = 1 And InStr(1, frmmain.msfg1.TextMatrix(SWCount, 20), "$%SWGST$%") > 0) Then
                            If InStr(1, frmmain.msfg1.TextMatrix(SWCount, 17), "+") = 0 Then
                                create_subwindow_yrch((frmmain.msfg1), (frmmain.msfg1.TextMatrix(SWCount, 17)), SWCount, True, 0, False)
                            End If
                        End If
                    Else
                        Exit For
                    End If
                Next
            Else
                SpecialErrorMsgLog("Head index not found, inform tax manager" & Space(10) & " createAutoSubtables ", "createAutoSubtables", "head index =" & head_index, Nothing, True, False, False, False, -1)
            End If
        End If
        totalsubwindowcolumns = processed_rowlimt
        SW_AutoCreate_Processing = 0
        rowsel = line_rowsel
        Exit Sub
L1:
        SW_AutoCreate_Processing = 0
        totalsubwindowcolumns = processed_rowlimt
        rowsel = line_rowsel
        ' The log carries the last subtable name and row reached, which are empty or 0 when the
        ' failure came outside the list mode.
        SpecialErrorMsgLog(Err.Description & Space(10) & " createAutoSubtables ", "createAutoSubtables", "subtable name =" & winame & ", row no =" & indexrowsel, Nothing, True, False, False, False, -1)
    End Sub
    ''' <summary>
    ''' Builds a tagged details string from grid cells and stores it in (6,20), moving the previous
    ''' value to (6,21). Some pieces are set as segments between "%S%&lt;key&gt;%M%" and "%E%"
    ''' through GetOrSetArgValue. Others, such as the contents of cells (5,25), (5,13) and (6,14),
    ''' are appended as they stand.
    ''' </summary>
    Public Sub GetPYFileDetails()
        On Error GoTo errHandler
        Dim FilePath As String, pyNPDET, KEY, strFileName As String
        FilePath = ""
        KEY = "ITR_TYPE"
        strFileName = "FORM3CD_ORG_UPL_DATE"
        Dim strFileLockType As String = "FILE_LOCK_TYPE"
        Dim strCrDrTotRowKey As String = "TB_TOTAL_CR"
        Dim strDrtotTotRowKey As String = "TB_TOTAL_DR"
        Dim generalfilepath As String = ModProcessFormula.getArgColVal(("FORM"), CStr(MDIItax.MSFGFRM1B4YRCH(1).Tag))
        pyNPDET = frmmain.msfg1.TextMatrix(5, 25)
        Dim npfilename As String = frmmain.msfg1.TextMatrix(6, 6)
        Dim npLockType As String = frmmain.msfg1.TextMatrix(5, 13)
        Dim TBrevKey As String = frmmain.msfg1.TextMatrix(6, 14)
        ' Renames the key in the tagged text: "%S%TB%M%5%E%" becomes "%S%TB_REV%M%5%E%", matching
        ' case-insensitively.
        If Trim(TBrevKey) <> "" Then TBrevKey = Replace(TBrevKey, "%M%", "_REV%M%", 1, -1, vbTextCompare)
        Dim npCrDrTot As String = frmmain.msfg1.TextMatrix(5, 19)
        Dim SearchIndex As Integer
        Dim pynpDrTot As String = ""
        ' Searches msfgfocus from the last row upward for the first row whose column 12 equals 8.
        ' Column 9 is taken only when it is a positive number, and the search stops at that first
        ' row either way.
        For SearchIndex = frmmain.msfgfocus.Rows - 1 To 0 Step -1
            If Val(Trim(frmmain.msfgfocus.TextMatrix(SearchIndex, 12))) = 8 Then
                If Val(Trim(frmmain.msfgfocus.TextMatrix(SearchIndex, 9))) > 0 Then
                    pynpDrTot = frmmain.msfgfocus.TextMatrix(SearchIndex, 9)
                End If
                Exit For
            End If
        Next
        If Trim(generalfilepath) <> "" Then FilePath = ModProcessFormula.GetOrSetArgValue(FilePath, "%S%" & KEY & "%M%", "%E%", "", True, generalfilepath)
        If Trim(pyNPDET) <> "" Then FilePath = FilePath & pyNPDET
        If Trim(npfilename) <> "" Then FilePath = ModProcessFormula.GetOrSetArgValue(FilePath, "%S%" & strFileName & "%M%", "%E%", "", True, npfilename)
        If Trim(npLockType) <> "" Then FilePath = FilePath & npLockType
        If Trim(TBrevKey) <> "" Then FilePath = FilePath & TBrevKey
        If Trim(npCrDrTot) <> "" Then FilePath = ModProcessFormula.GetOrSetArgValue(FilePath, "%S%" & strCrDrTotRowKey & "%M%", "%E%", "", True, npCrDrTot)
        If Trim(pynpDrTot) <> "" Then FilePath = ModProcessFormula.GetOrSetArgValue(FilePath, "%S%" & strDrtotTotRowKey & "%M%", "%E%", "", True, pynpDrTot)
        ' The old (6,20) value is kept in (6,21) before it is replaced or cleared. A blank old
        ' value sets (6,21) to "", so (6,21) never keeps a value from an earlier call.
        If FilePath <> "" Then
            If Trim(frmmain.msfg1.TextMatrix(6, 20)) <> "" Then
                frmmain.msfg1.TextMatrix(6, 21) = frmmain.msfg1.TextMatrix(6, 20)
            Else
                frmmain.msfg1.TextMatrix(6, 21) = ""
            End If
            frmmain.msfg1.TextMatrix(6, 20) = FilePath
        Else
            If Trim(frmmain.msfg1.TextMatrix(6, 20)) <> "" Then
                frmmain.msfg1.TextMatrix(6, 21) = frmmain.msfg1.TextMatrix(6, 20)
                frmmain.msfg1.TextMatrix(6, 20) = ""
            Else
                frmmain.msfg1.TextMatrix(6, 21) = ""
            End If
        End If
        Exit Sub
errHandler:
        ' Errors are only logged; cells already written before the failure keep their new values.
        msglog(Err.Description & Space(10) & "GetPYFileDetails", False, True)
    End Sub
End Module
