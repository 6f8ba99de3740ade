' Decides which pages to drop from a generated PDF by reading marker counts from a grid, loads a
' form's row definitions from a database table into a grid, and rewrites "@" references inside
' formula strings. DeletePdfPage calls ChkForDeletePdfPage once per candidate page, gathers the
' approved page numbers into a comma-delimited list and passes that list to CutPdfPage.
' dataforforms_30 reads module-level state (ref_table_name, Form_E_or_Paper, frmforms_form_name,
' PaperReturn_Auto) to choose between reading a whole table and running a filtered query. In the
' query case it also fills MDIItax.MSFG_report. setdatafornextsource_form1 works only on its
' arguments.
Partial Module modFunction2

    ''' <summary>
    ''' Only forms "1" and "4S" are handled; any other form name leaves the list empty, so nothing
    ''' is cut. Pages are checked from the highest number downwards.
    ''' </summary>
    Public Sub DeletePdfPage(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal form_name As String, ByRef filePath As String, ByVal WinTmppath As String, ByRef pageObj As String)
        On Error GoTo ErrHandler
        Dim pageNo As Integer
        Dim pg_Str As String
        ' The leading comma makes every page number appear as ",n,". For example, form "1" from
        ' 2015 onward with both checks true gives ",6,5,".
        pg_Str = ","
        form_name = UCase(Trim(form_name))
        ' Before 2015 the "~3933R~" check takes a page of its own, so the later checks move one
        ' page number higher than in the 2015-onward layout.
        If ay_First_part < 2015 Then
            If form_name = "1" Then
                pageNo = 6
                If ChkForDeletePdfPage(msfg, "~3933R~", 5) Then pg_Str = pg_Str & pageNo & ","
                pageNo = pageNo - 1
                If ChkForDeletePdfPage(msfg, "~6349UR~", 4) Then pg_Str = pg_Str & pageNo & ","
                pageNo = pageNo - 1
                If ChkForDeletePdfPage(msfg, "~3581UR~", 3) Then pg_Str = pg_Str & pageNo & ","
            ElseIf form_name = "4S" Then
                pageNo = 8
                If ChkForDeletePdfPage(msfg, "~6450UR~", 3) Then pg_Str = pg_Str & pageNo & ","
                pageNo = pageNo - 1
                If ChkForDeletePdfPage(msfg, "~3933R~", 5) Then pg_Str = pg_Str & pageNo & ","
                pageNo = pageNo - 1
                If ChkForDeletePdfPage(msfg, "~6349UR~", 4) Then pg_Str = pg_Str & pageNo & ","
                pageNo = pageNo - 1
                If ChkForDeletePdfPage(msfg, "~3581UR~", 3) Then pg_Str = pg_Str & pageNo & ","
            End If
        Else
            If form_name = "1" Then
                pageNo = 6
                If ChkForDeletePdfPage(msfg, "~6349UR~", 4) Then pg_Str = pg_Str & pageNo & ","
                pageNo = pageNo - 1
                If ChkForDeletePdfPage(msfg, "~3581UR~", 3) Then pg_Str = pg_Str & pageNo & ","
            ElseIf form_name = "4S" Then
                pageNo = 8
                If ChkForDeletePdfPage(msfg, "~6450UR~", 3) Then pg_Str = pg_Str & pageNo & ","
                pageNo = pageNo - 1
                If ChkForDeletePdfPage(msfg, "~6349UR~", 4) Then pg_Str = pg_Str & pageNo & ","
                pageNo = pageNo - 1
                If ChkForDeletePdfPage(msfg, "~3581UR~", 3) Then pg_Str = pg_Str & pageNo & ","
            End If
        End If
        ' A length of 1 means only the seed comma is present, so no page qualified and the PDF is
        ' left untouched.
        If Len(pg_Str) > 1 Then
            CutPdfPage(filePath, pg_Str, WinTmppath, pageObj)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "DeletePdfPage", False, True)
    End Sub
    ''' <summary>
    ''' Returns True when the row found by label lbl holds, in column 7, no more than ValueRange "^"
    ''' characters. An error is logged and the result stays False.
    ''' </summary>
    Public Function ChkForDeletePdfPage(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal lbl As String, ByVal ValueRange As Integer) As Boolean
        On Error GoTo ErrHandler
        Dim schfrm As String
        Dim dotCnt As Integer
        ChkForDeletePdfPage = False
        schfrm = Trim(msfg.TextMatrix(getrownum(lbl, 1, msfg, 1), 7))
        ' Counts "^" characters as the length lost when they are removed. For example, "a^b^c" has
        ' length 5 and "abc" has length 3, so the count is 2.
        dotCnt = Len(schfrm) - Len(Replace(schfrm, "^", ""))
        If dotCnt <= ValueRange Then
            ChkForDeletePdfPage = True
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "ChkForDeletePdfPage", False, True)
    End Function
    ''' <summary>
    ''' Clears the grid, then fills columns 1 to 5 with label, formula (or the GetPR column),
    ''' replaceforzero, coma and the sort value, one row per record, starting at row 1 and ordered
    ''' by slno. Returns True on success; on failure the return value is never set to True.
    ''' </summary>
    Public Function dataforforms_30(ByVal MSFGforms As AxwingridCAERPV1.Axwingrid, ByRef tablnam As String, ByRef CurConOthers As ADODB.Connection, Optional ByRef OthertthanItr_XMLSortColName As String = "", Optional ByVal GetPR As Boolean = False)
        On Error GoTo ErrHandler
        Dim RSopen As Byte
        Dim Err_Description As String
        Dim rs_w As ADODB.Recordset
        Dim RetryCount As Byte
        Dim rowno As Integer
        Dim sortname As String
        'clear the grid
        cleargrid(MSFGforms)
        'get data from a corresponding table for a particular form
        rs_w = New ADODB.Recordset
        ' A client-side cursor is needed for the later use of RecordCount and Sort on a
        ' forward-only, read-only open.
        rs_w.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' With no reference table, the whole table is read and the sort column comes from the
        ' caller, defaulting to "sortcol".
        If ref_table_name = "" Then
            RSopen = 1
            rs_w.Open(tablnam, CurConOthers, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdTable)
            RSopen = 0
            sortname = OthertthanItr_XMLSortColName
            If Trim(sortname) = "" Then sortname = "sortcol"
        Else
            ' The sort column is picked by mode: "ITR_" or "XML_" followed by the form name from
            ' its fifth character onward.
            If Form_E_or_Paper <> "XML" Then
                sortname = "ITR_" & Mid(frmforms_form_name, 5)
            Else
                sortname = "XML_" & Mid(frmforms_form_name, 5)
            End If
            RSopen = 1
            ' Only rows whose forms list contains the form code wrapped in commas are kept, so
            ' ",4S," does not match a form code of "4".
            rs_w.Open("select Label2d,formula2d,replaceforzero,coma,slno,Schedules,Flex_table," & sortname & " from " & tablnam & " where instr(1,forms,'," & Mid(frmforms_form_name, 5) & ",')>0", CurConOthers, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)
            RSopen = 0
        End If
        If rs_w.BOF = False And rs_w.EOF = False Then
            rs_w.Sort = "slno asc"
            rs_w.MoveFirst()
        End If
        Dim ls_str As String
        ' Row 0 is left for the header, so the grid needs one row more than there are records.
        MSFGforms.Rows = rs_w.RecordCount + 1
        rowno = 1  'increment for added rows in grid
        If ref_table_name = "" Then
            MSFGforms.Cols = rs_w.Fields.Count + 1
            Do While rs_w.EOF = False
                ' In this mode the label is cut at the first "`LR`" marker, so only the text
                ' before it is shown.
                If PaperReturn_Auto = 2 Then
                    ls_str = rs_w.Fields("label2d").Value
                    If InStr(1, ls_str, "`LR`", 1) > 0 Then
                        ls_str = Mid(ls_str, 1, InStr(1, ls_str, "`LR`", 1) - 1)
                    End If
                    ' When GetPR is set, column 2 takes the GetPR field in place of formula2d; the
                    ' other columns are filled the same way.
                    If GetPR = False Then
                        MSFGforms.TextMatrix(rowno, 1) = ls_str
                        If IsDBNull(rs_w.Fields("formula2d").Value) = False Then MSFGforms.TextMatrix(rowno, 2) = rs_w.Fields("formula2d").Value
                        If IsDBNull(rs_w.Fields("replaceforzero").Value) = False Then MSFGforms.TextMatrix(rowno, 3) = rs_w.Fields("replaceforzero").Value
                        If IsDBNull(rs_w.Fields("coma").Value) = False Then MSFGforms.TextMatrix(rowno, 4) = rs_w.Fields("coma").Value
                        If IsDBNull(rs_w.Fields(sortname).Value) = False Then MSFGforms.TextMatrix(rowno, 5) = rs_w.Fields(sortname).Value
                    Else
                        MSFGforms.TextMatrix(rowno, 1) = ls_str
                        If IsDBNull(rs_w.Fields("GetPR").Value) = False Then MSFGforms.TextMatrix(rowno, 2) = rs_w.Fields("GetPR").Value
                        If IsDBNull(rs_w.Fields("replaceforzero").Value) = False Then MSFGforms.TextMatrix(rowno, 3) = rs_w.Fields("replaceforzero").Value
                        If IsDBNull(rs_w.Fields("coma").Value) = False Then MSFGforms.TextMatrix(rowno, 4) = rs_w.Fields("coma").Value
                        If IsDBNull(rs_w.Fields(sortname).Value) = False Then MSFGforms.TextMatrix(rowno, 5) = rs_w.Fields(sortname).Value
                    End If
                Else
                    If IsDBNull(rs_w.Fields("label2d").Value) = False Then MSFGforms.TextMatrix(rowno, 1) = rs_w.Fields("label2d").Value
                    If IsDBNull(rs_w.Fields("formula2d").Value) = False Then MSFGforms.TextMatrix(rowno, 2) = rs_w.Fields("formula2d").Value
                    If IsDBNull(rs_w.Fields("replaceforzero").Value) = False Then MSFGforms.TextMatrix(rowno, 3) = rs_w.Fields("replaceforzero").Value
                    If IsDBNull(rs_w.Fields("coma").Value) = False Then MSFGforms.TextMatrix(rowno, 4) = rs_w.Fields("coma").Value
                    If IsDBNull(rs_w.Fields(sortname).Value) = False Then MSFGforms.TextMatrix(rowno, 5) = rs_w.Fields(sortname).Value
                End If
                rowno = rowno + 1
                rs_w.MoveNext()
            Loop
        Else
            ' The report grid has no header row: record n goes to report row n-1, with Schedules
            ' in column 0 and Flex_table in column 1.
            MDIItax.MSFG_report.Rows = rs_w.RecordCount
            MDIItax.MSFG_report.Cols = 2
            ' The query selects eight fields, so this gives six columns, indices 0 to 5, matching
            ' the five data columns filled below.
            MSFGforms.Cols = rs_w.Fields.Count - 2
            Do While rs_w.EOF = False
                If IsDBNull(rs_w.Fields("label2d").Value) = False Then MSFGforms.TextMatrix(rowno, 1) = rs_w.Fields("label2d").Value
                If IsDBNull(rs_w.Fields("formula2d").Value) = False Then MSFGforms.TextMatrix(rowno, 2) = rs_w.Fields("formula2d").Value
                If IsDBNull(rs_w.Fields("replaceforzero").Value) = False Then MSFGforms.TextMatrix(rowno, 3) = rs_w.Fields("replaceforzero").Value
                If IsDBNull(rs_w.Fields("coma").Value) = False Then MSFGforms.TextMatrix(rowno, 4) = rs_w.Fields("coma").Value
                If IsDBNull(rs_w.Fields(sortname).Value) = False Then MSFGforms.TextMatrix(rowno, 5) = rs_w.Fields(sortname).Value
                MDIItax.MSFG_report.TextMatrix(rowno - 1, 0) = rs_w.Fields("Schedules").Value.ToString
                MDIItax.MSFG_report.TextMatrix(rowno - 1, 1) = rs_w.Fields("Flex_table").Value.ToString
                rowno = rowno + 1
                rs_w.MoveNext()
            Loop
        End If
        rs_w.Close()    'close recordset
        ' The filled grid is registered only after the recordset is closed; the error path never
        ' reaches this call.
        Call AddmsfgformsToDictnry(MSFGforms, "", -1)
        dataforforms_30 = True
        Exit Function
ErrHandler:
        Err_Description = Err.Description
        ' RSopen is 1 only while a recordset Open is running, so the log shows whether the failure
        ' came from opening the recordset or from reading rows.
        SpecialErrorMsgLog(Err_Description, "dataforforms_30", "tablnam=" & tablnam & ",ref_table_name=" & ref_table_name & ",sortname=" & sortname & ",GetPR=" & CStr(GetPR) & ",exprt2tds=" & CStr(ExportDataToTDS) & ",HiddenMode=" & CStr(ExeRunningInHiddenMode) & ",importall=" & CStr(importall) & ",ITRMIS=" & CStr(ITRMISRecreation) & ",RSopen=" & RSopen & ",RetryCount=" & RetryCount, MSFGforms, True, False, False, False, -1)
        ' If the connection is reopened, Resume runs the failing statement again; RetryCount is
        ' passed along with it.
        If close_and_open_con_again("dataforforms_30", Err_Description, RSopen, RetryCount, CurConOthers, False, True, False, "") Then Resume
        ' The message box is shown only in interactive runs, not during export, hidden, import-all
        ' or ITR MIS runs.
        If ExportDataToTDS = 0 And ExeRunningInHiddenMode = 0 And importall = 0 And ITRMISRecreation = False Then MsgWelrezo("40", "", "", "")
        close_recordsetcommon(rs_w, 0, 0, True)
    End Function
    ''' <summary>
    ''' For each "@" reference, takes the text up to the next "IN", "UP" or "DN" (or the string end)
    ''' and overwrites two characters at empchangepos with in_dex. References containing "F" instead
    ''' have their "F" letters stripped.
    ''' </summary>
    Public Function setdatafornextsource_form1(ByVal strFormula As String, ByVal empchangepos As String, ByVal in_dex As String) As String
        On Error GoTo ErrHandler
        Dim frontstring As String
        Dim counter As Integer
        Dim endstring As String
        Dim inpos, wich_part, uppos, dnpos As Integer
        Dim er As Integer = 1
        Dim len_str As Integer
        Dim temp_t As String
        len_str = Len(strFormula)
        inpos = 1
        For counter = er To len_str
            inpos = InStr(inpos, strFormula, "@")
            If inpos = 0 Then Exit For
            ' The reference ends at the nearest of "IN", "UP" and "DN" found after the "@"; the
            ' code below keeps the smallest non-zero position.
            wich_part = InStr(inpos + 1, UCase(strFormula), "IN", 0)
            uppos = InStr(inpos + 1, UCase(strFormula), "UP", 0)

            If uppos > 0 Then
                If wich_part = 0 Then
                    wich_part = uppos
                Else
                    If uppos < wich_part Then wich_part = uppos
                End If
            End If
            If wich_part = 0 Then wich_part = uppos
            dnpos = InStr(inpos + 1, UCase(strFormula), "DN", 0)
            If dnpos > 0 Then
                If dnpos < wich_part Then wich_part = dnpos
            End If
            If wich_part = 0 Then wich_part = dnpos
            ' With no terminator, the reference runs to the end of the string.
            If wich_part = 0 Then wich_part = len_str + 1
            temp_t = Trim(Mid(strFormula, inpos + 1, wich_part - (inpos + 1)))
            ' InStr gives 0 when there is no "*", so a reference is rewritten only if it has no
            ' "F" and its first "*" is not at empchangepos.
            If InStr(1, UCase(temp_t), "F") = 0 And InStr(1, temp_t, "*") <> empchangepos Then
                frontstring = Trim(Mid(strFormula, 1, inpos))
                endstring = Trim(Mid(strFormula, wich_part))
                ' A reference whose "@" comes three characters after a "!!" is rebuilt without
                ' changing its index, for example "x!!a@...".
                If Len(frontstring) < 4 OrElse (Mid(frontstring, Len(frontstring) - 3, 2) <> "!!") Then
                    If (InStr(1, UCase(temp_t), "~") > 0 Or InStr(1, UCase(temp_t), "L") > 0) Then
                        ' With "~" or "L" one more leading character is kept. For example,
                        ' "~A0307" with empchangepos 2 and in_dex "12" gives "~A1207".
                        temp_t = Mid(temp_t, 1, empchangepos) & in_dex & Mid(temp_t, empchangepos + 3)
                    Else
                        ' For example, "A0307" with empchangepos 2 and in_dex "12" keeps "A",
                        ' inserts "12" and resumes at "07", giving "A1207".
                        temp_t = Mid(temp_t, 1, empchangepos - 1) & in_dex & Mid(temp_t, empchangepos + 2)
                    End If
                End If
                strFormula = frontstring & temp_t & endstring
            Else
                frontstring = Trim(Mid(strFormula, 1, inpos))
                endstring = Trim(Mid(strFormula, wich_part))
                ' Replace compares case-sensitively here, so only uppercase "F" is removed, even
                ' though the check above uses UCase.
                strFormula = frontstring & Replace(temp_t, "F", "") & endstring
            End If
            ' Moving counter and inpos to the terminator's position makes the next InStr search
            ' start after the reference just handled.
            er = wich_part - 1
            counter = er
            inpos = counter + 1
        Next counter
        setdatafornextsource_form1 = strFormula
        Exit Function
ErrHandler:
        ' On error the log is written and the function returns without setting a result, so the
        ' caller gets Nothing.
        msglog(Err.Description & " setdatafornextsource_form1 ", False, True)
    End Function


End Module
