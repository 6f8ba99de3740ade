' Two grid-and-database routines for GST data. VC_MakeInputFinal runs in two passes: a check pass
' reads a column list from a recordset's Arguments field and blanks columns found in two cells of
' a grid row, then an action pass calls makeinputfinal for each column left. The caller must keep
' StrArgCols between the two calls. add_gst_filed_status loads a delimited filed-status string
' into a hidden grid and maps its columns to table fields using efilingRead.txt. For each row it
' adds or updates a record in a year-specific Efiling table, matched on acknowledgement number
' within the GSTIN, and logs what changed.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Data.OleDb
Imports System.Data.Odbc
Partial Module modFunction3
    ''' <summary>
    ''' StrArguments and StrArgCols are ByRef so the list built when onlyChk is True is the one the
    ''' later False call acts on.
    ''' </summary>
    Public Sub VC_MakeInputFinal(ByVal onlyChk As Boolean, ByVal rsvmc As Recordset, ByRef StrArguments As String, ByRef StrArgCols() As String, ByVal rw As Integer, ByVal frmarr As Integer)
        On Error GoTo err_

        Dim i As Integer, ucls_ As Integer

        If onlyChk Then
            If Not IsDBNull(rsvmc.Fields("Arguments").Value) Then
                StrArguments = Trim(rsvmc.Fields("Arguments").Value)
            Else
                StrArguments = ""
            End If
            ' An empty Arguments value leaves StrArgCols untouched, so the action pass then works
            ' on whatever the caller's array already holds.
            If StrArguments <> "" Then
                StrArguments = getArgColVal("IOCELL", StrArguments)
                StrArgCols = Split(StrArguments, ",")
                ' Split of an empty string still gives one element, so the bound is forced to -1
                ' to skip the loop.
                If StrArguments = "" Then
                    ucls_ = -1
                Else
                    ucls_ = UBound(StrArgCols)
                End If
                For i = LBound(StrArgCols) To ucls_
                    ' Wrapping both the cell and the entry in commas matches whole entries only:
                    ' column "3" is not found in "13,30" (",13,30," has no ",3,"), but is found in
                    ' "3,13". A column is blanked only when both cells list it.
                    If InStr(1, "," & Trim(frmmain.MSFGsw(frmarr).TextMatrix(rw, TokenSessionId)) & ",", "," & Trim(StrArgCols(i)) & ",", vbTextCompare) > 0 Then
                        If InStr(1, "," & Trim(frmmain.MSFGsw(frmarr).TextMatrix(rw, TokenRestrictedSids)) & ",", "," & Trim(StrArgCols(i)) & ",", vbTextCompare) > 0 Then
                            StrArgCols(i) = ""
                        End If
                    End If
                Next i
            End If
        Else
            ' Blank entries are columns removed by the check pass. Val turns each entry into a
            ' number, and non-numeric text gives 0.
            For i = LBound(StrArgCols) To UBound(StrArgCols)
                If StrArgCols(i) <> "" Then
                    makeinputfinal(frmmain.MSFGsw(frmarr), rw, CInt(Val(StrArgCols(i))), "VC_MakeInputFinal")
                End If
            Next i
        End If
        Exit Sub
err_:
        ' i is logged so the failing column can be identified.
        SpecialErrorMsgLog(Err.Description, "VC_MakeInputFinal", "Row:" & rw & ",Col:" & i, Nothing, True, True, False, False, -1)
    End Sub

    Sub add_gst_filed_status(ByVal filedstatus_Str As String, ByVal GSTIN As String, ByVal assessee_name As String, ByVal gst_formname As String, ByVal GST_month As String)
        Dim monChk As Boolean = False
        On Error GoTo err_
        Dim c_ack As String
        Dim sl_rd_clmn() As String, l_fbfld_sl_rd_clmn As Integer, ujbfld_sl_rd_clmn As Integer, fld_nmk As String
        Dim c_retntn As String
        Dim rgrd_msfg As winhidegrid, l_fbfld_n_rd As Integer, ujbfld_n_rd As Integer
        Dim d_of_f As String, ackn As String, s_arr() As String
        Dim ColAckNo_index As Integer, ColRectyp_index As Integer, ColCMonth_index As Integer
        Dim temp_Str As String, d_of_f_add_o_up As Boolean, ADD_UPDATE As String
        Dim Rs_s As New Recordset, WhereCondition As String, TableName As String, Subval_of_mnth As String
        Dim mntPrty As String, formname_g As String, ACRTF_Chk As String
        Dim cntArr4() As String, LoggingArr As Integer
        Dim UpdtCtngmnth As String = "", temp_Str_FldVal As String = ""
        Dim completeString As String

        ' FileReadWrite fills s_arr. Element 2 holds the source column list and element 3 the
        ' target field names, and their positions are paired one to one further down.
        ReDim s_arr(25)
        mntPrty = ""
        ' Empty input returns before any file or database access.
        If Trim(filedstatus_Str) = "" Then
            Exit Sub
        End If
        If Trim(assessee_name) = "" Then
            assessee_name = frmmain.txtname(TokenSessionId).Text
        End If
        ' For an AssYear such as "2023-2024" this gives "Efiling2324": characters 3–4 plus
        ' everything from character 8.
        TableName = "Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8)
        c_retntn = "Original"
        rgrd_msfg = New winhidegrid
        rgrd_msfg.Rows = 0
        rgrd_msfg.Cols = 7
        ' Row 0 of the grid becomes the header row, which getcolnum searches. Data rows start at
        ' 1.
        StringToGrid(rgrd_msfg, Trim(filedstatus_Str), ">", "#", "/", False)
        FileReadWrite(curdir1 & "\miscdb\efilingRead.txt", True, 25, "add_gst_filed_status", "R", s_arr, "", Nothing, "PRYKEY:task", "", False, False, "add_gst_filed_status", False, Nothing)
        sl_rd_clmn = Split(s_arr(2), "|")
        ' An empty list still splits into one element, so the bound is set to -1 to skip the
        ' mapping loops.
        If s_arr(2) = "" Then
            l_fbfld_sl_rd_clmn = -1
        Else
            l_fbfld_sl_rd_clmn = UBound(sl_rd_clmn)
        End If
        cntArr4 = Split(s_arr(3), "|")
        If s_arr(3) = "" Then
            LoggingArr = -1
        Else
            LoggingArr = UBound(cntArr4)
        End If

        If rgrd_msfg.Rows > 0 And Trim(GSTIN) <> "" Then

            Subval_of_mnth = GST_month

            If InStr(1, Subval_of_mnth, "-") > 0 Then
                Subval_of_mnth = Mid(Subval_of_mnth, InStr(1, Subval_of_mnth, "-") + 1)
                Subval_of_mnth = month_in_word(Subval_of_mnth, 1)
            End If

            ' Single quotes are doubled so the GSTIN cannot break the SQL literal.
            WhereCondition = " where GSTIN='" & Replace(GSTIN, "'", "''") & "'"
            Rs_s.Open("select * from " & TableName & WhereCondition, ConCommonMIS, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            ColCMonth_index = getcolnum("Tax Period", rgrd_msfg, 0, "", False)
            ColAckNo_index = getcolnum("Acknowledgement Number", rgrd_msfg, 0, "", False)
            ColRectyp_index = getcolnum("Return Type", rgrd_msfg, 0, "", False)

            If ((Not Rs_s.EOF)) Then
                Rs_s.MoveFirst()
            End If

            ' The GSTR1 monthly/quarterly split is used only when checkbox 9 is ticked,
            ' txtname(18) has text, and ay_First_part is 2020 or earlier. mntPrty comes from that
            ' text from its fifth character on.
            If ((frmmain.ChkArray(9).CheckState = CheckState.Checked) And Not Trim(frmmain.txtname(18).Text) = "" And (ay_First_part <= 2020)) Then
                monChk = True

                completeString = Mid(frmmain.txtname(18).Text, 5)
                mntPrty = month_in_word(completeString, 1)

            End If

            ' Row 0 is the header, so only data rows are processed. Rows with a blank return type
            ' are skipped entirely.
            For ujbfld_n_rd = 1 To rgrd_msfg.Rows - 1
                If Trim(rgrd_msfg.TextMatrix(ujbfld_n_rd, ColRectyp_index)) <> "" Then
                    ' Grid labels are rewritten to short codes before formname_g is read, so
                    ' comparisons and stored values use the short form.
                    If Trim(rgrd_msfg.TextMatrix(ujbfld_n_rd, getcolnum("Return Type", rgrd_msfg, 0, "", False))) = "CMP08" Then

                        rgrd_msfg.TextMatrix(ujbfld_n_rd, getcolnum("Return Type", rgrd_msfg, 0, "", False)) = "GSTRCMP"


                    ElseIf UCase(Trim(rgrd_msfg.TextMatrix(ujbfld_n_rd, getcolnum("Return Type", rgrd_msfg, 0, "", False)))) = "GSTR-4 (ANNUAL)" Then

                        rgrd_msfg.TextMatrix(ujbfld_n_rd, getcolnum("Return Type", rgrd_msfg, 0, "", False)) = "GSTR4"

                    ElseIf UCase(Trim(rgrd_msfg.TextMatrix(ujbfld_n_rd, getcolnum("Return Type", rgrd_msfg, 0, "", False)))) = "GSTR-1/IFF" Then
                        rgrd_msfg.TextMatrix(ujbfld_n_rd, getcolnum("Return Type", rgrd_msfg, 0, "", False)) = "GSTR1"

                    End If

                    formname_g = Trim(rgrd_msfg.TextMatrix(ujbfld_n_rd, ColRectyp_index))

                    fld_nmk = rgrd_msfg.TextMatrix(ujbfld_n_rd, ColCMonth_index)


                    ' A hyphenated period is treated as quarterly. Without a hyphen the period is
                    ' monthly, except for GSTR1 under monChk: there the period is monthly only
                    ' when mntPrty outranks the row's month in Gstgetmonthpriority, and quarterly
                    ' otherwise.
                    If InStr(1, fld_nmk, "-", vbTextCompare) > 0 Then

                        ACRTF_Chk = "Quarterly"
                        fld_nmk = Mid(fld_nmk, InStr(1, fld_nmk, "-") + 1)
                        fld_nmk = month_in_word(fld_nmk, 1)
                    Else
                        If monChk And UCase(Trim(formname_g)) = "GSTR1" Then

                            If Gstgetmonthpriority(mntPrty) > Gstgetmonthpriority(fld_nmk) Then

                                ACRTF_Chk = "Monthly"

                            Else

                                ACRTF_Chk = "Quarterly"

                            End If

                        Else

                            ACRTF_Chk = "Monthly"

                        End If
                    End If

                    ' c_ack and d_of_f are captured only for rows matching both the requested form
                    ' and month. A later matching row overwrites an earlier one.
                    If Not (Trim(gst_formname) = "") And Not (Trim(Subval_of_mnth) = "") Then

                        If (UCase(Trim(formname_g)) = UCase(Trim(gst_formname))) Then

                            If (UCase(Trim(fld_nmk)) = UCase(Trim(Subval_of_mnth))) Then

                                c_ack = Trim(rgrd_msfg.TextMatrix(ujbfld_n_rd, ColAckNo_index))

                                d_of_f = Trim(rgrd_msfg.TextMatrix(ujbfld_n_rd, getcolnum("Date of filing", rgrd_msfg, 0, "", False)))
                            End If

                        End If
                    End If

                    ' Find searches forward from the current record, so the cursor is rewound
                    ' first. The rewind is skipped on an empty recordset, where MoveFirst would
                    ' raise an error.
                    If Not (Rs_s.BOF And Rs_s.EOF) Then Rs_s.MoveFirst()
                    Rs_s.Find("[AckNo]= '" & rgrd_msfg.TextMatrix(ujbfld_n_rd, getcolnum("Acknowledgement Number", rgrd_msfg, 0, "", False)) & "'")

                    ackn = Trim(rgrd_msfg.TextMatrix(ujbfld_n_rd, getcolnum("Acknowledgement Number", rgrd_msfg, 0, "", False))) & "|" & Trim(GSTIN)

                    ' A failed Find leaves the cursor at EOF, which is the signal to append a new
                    ' record.
                    If Rs_s.EOF Then
                        Rs_s.AddNew()
                        ADD_UPDATE = "ADDNEW"
                    Else
                        ADD_UPDATE = "UPDATE"
                    End If

                    '---------------for filling columns other than filed status-------------------------

                    For l_fbfld_n_rd = LBound(sl_rd_clmn) To l_fbfld_sl_rd_clmn
                        ' Entries starting with one of these @ tokens, in any letter case, take
                        ' values from the arguments or the form. Any other entry is looked up as a
                        ' grid header name.
                        If InStr(1, sl_rd_clmn(l_fbfld_n_rd), "@legalname", vbTextCompare) = 1 Then
                            temp_Str_FldVal = temp_Str_FldVal & "|" & assessee_name

                        ElseIf InStr(1, sl_rd_clmn(l_fbfld_n_rd), "@TAxPayerType", vbTextCompare) = 1 Then
                            temp_Str_FldVal = temp_Str_FldVal & "|" & frmmain.Label1(28).Text

                        ElseIf InStr(1, sl_rd_clmn(l_fbfld_n_rd), "@GSTIN", vbTextCompare) = 1 Then
                            temp_Str_FldVal = temp_Str_FldVal & "|" & GSTIN

                        ElseIf InStr(1, sl_rd_clmn(l_fbfld_n_rd), "@Month", vbTextCompare) = 1 Then
                            temp_Str_FldVal = temp_Str_FldVal & "|" & fld_nmk

                        ElseIf InStr(1, sl_rd_clmn(l_fbfld_n_rd), "@returnType", vbTextCompare) = 1 Then
                            temp_Str_FldVal = temp_Str_FldVal & "|" & c_retntn

                        ElseIf InStr(1, sl_rd_clmn(l_fbfld_n_rd), "@ReturnPeriod", vbTextCompare) = 1 Then
                            temp_Str_FldVal = temp_Str_FldVal & "|" & ACRTF_Chk

                        Else
                            temp_Str_FldVal = temp_Str_FldVal & "|" & rgrd_msfg.TextMatrix(ujbfld_n_rd, getcolnum(sl_rd_clmn(l_fbfld_n_rd), rgrd_msfg, 0, "", False))
                        End If

                    Next

                    ' The leading pipe is removed so that position n of s_arr lines up with entry
                    ' n of the source list and the target field list.
                    If InStr(1, temp_Str_FldVal, "|") = 1 Then temp_Str_FldVal = Mid(temp_Str_FldVal, 2)

                    '--------Save the filed status-------------------------------
                    s_arr = Split(temp_Str_FldVal, "|")
                    If temp_Str_FldVal = "" Then
                        ujbfld_sl_rd_clmn = -1
                    Else
                        ujbfld_sl_rd_clmn = UBound(s_arr)
                    End If

                    ' Blank values are skipped, so existing field contents are never cleared. A
                    ' field is written only when it is null or differs. For updates, the changed
                    ' field names are collected for the log.
                    For l_fbfld_n_rd = LBound(cntArr4) To LoggingArr
                        If Trim(s_arr(l_fbfld_n_rd)) <> "" Then
                            If IsDBNull(Rs_s.Fields(cntArr4(l_fbfld_n_rd)).Value) OrElse Rs_s.Fields(cntArr4(l_fbfld_n_rd)).Value <> Trim(s_arr(l_fbfld_n_rd)) Then
                                Rs_s.Fields(cntArr4(l_fbfld_n_rd)).Value = Trim(s_arr(l_fbfld_n_rd))

                                If ADD_UPDATE = "UPDATE" Then

                                    UpdtCtngmnth = UpdtCtngmnth + "|" + cntArr4(l_fbfld_n_rd)

                                End If
                            End If
                        End If

                    Next
                    If InStr(1, UpdtCtngmnth, "|") = 1 Then UpdtCtngmnth = Mid(UpdtCtngmnth, 2)
                    ' A record is saved only when it is new or a field actually changed, so
                    ' unchanged rows keep their old Date_time.
                    If (Not Trim(UpdtCtngmnth) = "" Or ADD_UPDATE = "ADDNEW") Then

                        Rs_s.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")

                        Rs_s.Update()
                        ' The updation log is skipped when bit 1 of DatabaseType is set.
                        If Not ((DatabaseType And 1) = 1) Then
                            SaveMisUpdationINUpdationLog(TableName, ackn, ADD_UPDATE, UpdtCtngmnth, False, False)
                        End If
                    End If
                    ' These values are appended to or carried across iterations, so they are reset
                    ' before the next row.
                    temp_Str_FldVal = ""
                    fld_nmk = ""
                    ACRTF_Chk = ""
                    ackn = ""
                    ADD_UPDATE = ""
                    UpdtCtngmnth = ""
                    formname_g = ""
                    s_arr = Nothing
                End If
            Next ujbfld_n_rd

            Call close_recordsetcommon(Rs_s, 0, 0, True)
        End If
        rgrd_msfg = Nothing
        Exit Sub
err_:
        ' d_of_f_add_o_up makes the table-creation path run at most once. After creating the table
        ' files and reopening ConCommonMIS, Resume re-executes the statement that raised the
        ' error.
        If Err.Number = -2147217865 And Not d_of_f_add_o_up Then
            If InStr(1, Err.Description, "The Microsoft Jet database engine cannot find the input table or query") > 0 Or InStr(1, Err.Description, "Make sure it exists and that its name is spelled correctly.") > 0 Or InStr(1, Err.Description, "Could not find output table") > 0 Or InStr(1, UCase(Err.Description), "INVALID OBJECT NAME", vbTextCompare) > 0 And ((DatabaseType And 1) = 1) Then
                temp_Str = Miscdb_Folder_Path & "\" & ConCommonMIS.ConnectionString
                createFilesForEfilingProcessingStatusCheck(temp_Str, "efilingGST", TableName, AssYear)
                ConCommonMIS.Close()
                ConCommonMIS.Open("", "", "", -1)
                If Not ((DatabaseType And 1) = 1) Then
                    SaveMisUpdationINUpdationLog(TableName, "", "CreateEfilingTable", "", False, False)
                End If
                d_of_f_add_o_up = True
                Resume
            End If
            msglog(Err.Description & Space(TokenStatistics) & "add_gst_filed_status", False, True)
        Else
            msglog(Err.Description & Space(TokenStatistics) & "add_gst_filed_status", False, True)
        End If

        ' The recordset is also closed on the error path, since Exit Sub above skips this line.
        Call close_recordsetcommon(Rs_s, 0, 0, True)

    End Sub
End Module
