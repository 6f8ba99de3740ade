' Recovers a failed ADODB connection by counting retries and then reopening it, and runs the
' year-change steps over the MSFGYRCH grid and frmmain.msfg1. close_and_open_con_again is meant
' for error handlers: it keeps a retry counter owned by the caller and returns True while another
' attempt should be made. form1_type_forms_yrch wraps one form's loaded rows between START and END
' marker rows, then reads that form's inputs. getformula_processed_yrch works out yearchange
' formulas and writes the results back; it takes a section-row array of the shape set_array_yrch
' fills. flex_formul_proce_yrch walks two parallel lists of columns and rows and runs the
' sub-window formula for each pair.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports AxwingridCAERPV1

Partial Module ModYrch
    ''' <summary>
    ''' The function returns True when the caller should retry. It returns False, its default, after
    ''' the failure path or an error. If the caller reuses one retrycnt starting at 0, calls 1 to 3
    ''' return True with the count at 1, 2 and 3. Call 4 with RSopen=1 sets the count to 4 and tries
    ''' a real reopen. A fifth call, with the count at 4, goes straight to the failure path.
    ''' </summary>
    Public Function close_and_open_con_again(ByVal Proc_name As String, ByVal ErrDesc As String, ByVal RSopen As Byte, Optional ByRef retrycnt As Byte = 0, Optional ByRef conTemp As ADODB.Connection = Nothing, Optional ByVal from_vc As Boolean = False, Optional ByRef AvoidPrgrm_End As Boolean = False, Optional ByRef Main_AYmdb As Boolean = True, Optional ByRef rssublist_reopenstring As String = "") As Boolean
        On Error GoTo ErrHandler
        Dim conn_str As String
        Dim sublistSource As String
        Dim fs As New Scripting.FileSystemObject
        Dim ErrorPart, ErrorPart_with_err, sqlstr As String
        Dim chnge_yrs As Boolean
        sublistSource = ""
        ' The first three calls only wait one second and touch no connection, so the caller's own
        ' retry does the work.
        If retrycnt <= 2 Then
            retrycnt = retrycnt + 1
            close_and_open_con_again = True
            Sleep(1000)
            Exit Function
        ElseIf retrycnt = 3 Then
            ' When the count is 3 and RSopen is not 1, the count is not raised. Each later call
            ' then lands on the failure path.
            If RSopen = 1 Then
                retrycnt = retrycnt + 1
                On Error Resume Next

                conn_str = conTemp.ConnectionString
                ' The check looks for an Others_ database built from parts of AssYear. For
                ' example, if AssYear were "2019-2020", the name would be "Others_1920.mdb". For
                ' that database, oRsGlob is closed and the open rssublist query is saved so it can
                ' be reopened on the new connection.
                If InStr(1, conn_str, "Others_" & Mid(filemodule.AssYear, 3, 2) & Mid(filemodule.AssYear, 8) & ".mdb", CompareMethod.Text) > 0 Then
                    If oRsGlob.State = 1 Then oRsGlob.Close()
                    chnge_yrs = True
                    If rssublist.State = 1 Then
                        sublistSource = rssublist.Source
                    End If
                End If

                On Error Resume Next
                If conTemp.State = 1 Then conTemp.Close()
                ' The reopen is tried only if the close raised no error, and True is returned only
                ' if the open and the reload that follows it also succeeded.
                If Err.Number = 0 Then

                    conTemp.Open()
                    If Err.Number = 0 Then
                        ' For the main database, the list is reloaded and rssublist is reopened
                        ' only if the caller passed a query. Otherwise rssublist is reopened only
                        ' for the Others_ database, and only when its saved query mentions
                        ' listitemsfrm.
                        If Main_AYmdb Then
                            selectlistrecords()
                            If rssublist_reopenstring <> "" Then
                                If rssublist.State = 1 Then rssublist.Close()
                                rssublist.Open(rssublist_reopenstring, conTemp, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                            End If
                        Else
                            If chnge_yrs Then
                                If Trim(sublistSource) <> "" Then
                                    If InStr(1, sublistSource, "listitemsfrm", CompareMethod.Text) > 0 Then
                                        If rssublist.State = 1 Then rssublist.Close()
                                        rssublist.Open(sublistSource, conTemp, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                                    End If
                                End If
                            End If
                        End If
                        ' Under Resume Next, an error in the reload or the sublist reopen leaves
                        ' Err set. That sends control to the failure path instead of returning
                        ' True.
                        If Err.Number = 0 Then
                            close_and_open_con_again = True
                            Sleep(1000)
                            Exit Function
                        End If
                    End If
                End If
                ' This is reached only when the close, open or reload failed. Control then falls
                ' into the failure block below.
                On Error GoTo ErrHandler
            End If
        End If


open_con_again_failed:


        SpecialErrorMsgLog("open_con_again failed", "close_and_open_con_again", "retrycnt=" & retrycnt & ",RSopen=" & RSopen & ",called Proc=" & Proc_name & ",HiddenMode=" & ExeRunningInHiddenMode & ",VC=" & from_vc & ",AvoidPrgrm_End=" & AvoidPrgrm_End & ",Main_AYmdb=" & Main_AYmdb, Nothing, True, False, False, False, -1)
        ' In hidden mode, for calls flagged from_vc, or when AvoidPrgrm_End is set, the failure is
        ' only logged. False is returned, and the program keeps running with no message.
        If ExeRunningInHiddenMode <> 0 Or from_vc Or AvoidPrgrm_End Then Exit Function

        ' The message depends on two things. One is whether the error text names a network-style
        ' failure while STaxRunInNW is set. The other is NWERR_reopen.
        If (InStr(1, ErrDesc, "Disk or network error", CompareMethod.Text) > 0 Or InStr(1, ErrDesc, "Data provider or other service returned an E_FAIL status", CompareMethod.Text) > 0) And STaxRunInNW Then ' time being & should remain

            If Not NWERR_reopen Then
                MsgWelrezo("1795", "", "", "")
            Else
                MsgWelrezo("1956", "", "", "")
            End If
        Else
            If Not NWERR_reopen Then
                MsgWelrezo("1954", "", "", "")
            Else
                MsgWelrezo("1955", "", "", "")
            End If
        End If

        ' The third argument passed to endProg follows NWERR_reopen. The program is ended in both
        ' branches.
        If Not NWERR_reopen Then
            endProg("close_and_open_con_again-" & Proc_name, False, True)
        Else
            endProg("close_and_open_con_again-" & Proc_name, False, False)
        End If

        fs = Nothing
        Exit Function
' An unexpected error is only logged and the function returns False. Unlike the failure path, it
' does not end the program.
ErrHandler:
        msglog(Err.Description & Space(10) & "close_and_open_con_again - " & Proc_name, False, True)


    End Function


    ''' <summary>
    ''' In grid mode, START and END rows are added to MSFGYRCH around the rows that loadform1_yrch
    ''' produces. Those two row numbers go back through iStartRow and iEndrow. The same rows are
    ''' passed to form1_getinputsfromfile_yrch, which reads inputs only for this block.
    ''' </summary>
    Public Sub form1_type_forms_yrch(ByRef strwindowname As String, ByRef iStartRow As Integer, ByRef iEndrow As Integer, ByRef querystr As String, ByRef db_cols As VB.Collection, ByRef MsfgSource As Axwingrid, ByRef msfgDest As Axwingrid, Optional ByRef FRM1GridIsArray As Boolean = False, Optional ByRef ver_conv As Boolean = False)
        On Error GoTo ErrHandler
        Dim reftb As String
        ' The marker rows use ref_table_name. When it is empty, they fall back to the form name.
        If ref_table_name = "" Then
            reftb = frmforms_form_name
        Else
            reftb = ref_table_name
        End If
        If FRM1GridIsArray Then
            msfgDest.Tag = "#FORM$" & frmforms_form_name & "|"
            ' In array mode no marker rows are written. The range runs from the destination grid's
            ' last row before loading to its last row after loading.
            iStartRow = msfgDest.Rows - 1
        Else
            MDIItax.MSFGYRCH.AddItem("")
            iStartRow = MDIItax.MSFGYRCH.Rows - 1
            MDIItax.MSFGYRCH.set_TextMatrix(iStartRow, 0, "START " & UCase(reftb))
            MDIItax.MSFGYRCH.set_TextMatrix(iStartRow, 1, UCase(frmforms_form_name))
            If Not ver_conv Then
                MDIItax.MSFGYRCH.set_TextMatrix(iStartRow, 2, "IMPORTED")
            End If

        End If

        loadform1_yrch(msfgDest)
        If FRM1GridIsArray Then
            iEndrow = msfgDest.Rows - 1
        Else
            MDIItax.MSFGYRCH.AddItem("")
            iEndrow = MDIItax.MSFGYRCH.Rows - 1
            MDIItax.MSFGYRCH.set_TextMatrix(MDIItax.MSFGYRCH.Rows - 1, 0, "END " & UCase(reftb))
        End If

        form1_getinputsfromfile_yrch(msfgDest, strwindowname, iStartRow, iEndrow, querystr, db_cols, MsfgSource, FRM1GridIsArray)

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "form1_type_forms_yrch", False, True)
    End Sub
    ''' <summary>
    ''' Each element from 1 up is set to the MSFGYRCH row of a MAIN section numbered 1 to 9, or left
    ''' at -1. Element 10 gets the first non-MAIN row after section 9. Element 0 is never set. An
    ''' array bound below 10 raises an error, which is logged.
    ''' </summary>
    Private Sub set_array_yrch(ByRef yrcharrindexposition() As Integer)
        On Error GoTo ErrHandler
        Dim i As Integer

        For i = 1 To UBound(yrcharrindexposition)
            yrcharrindexposition(i) = -1
        Next

        ' The scan starts at row 3. Section rows are matched by their outline number in column 8,
        ' such as "4.00.00.00.00.00" for section 4.
        For i = 3 To MDIItax.MSFGYRCH.Rows - 1
            If UCase(Trim(MDIItax.MSFGYRCH.get_TextMatrix(i, 0))) = "MAIN" Then
                Select Case Trim(MDIItax.MSFGYRCH.get_TextMatrix(i, 8))
                    Case "1.00.00.00.00.00"
                        yrcharrindexposition(1) = i
                    Case "2.00.00.00.00.00"
                        yrcharrindexposition(2) = i
                    Case "3.00.00.00.00.00"
                        yrcharrindexposition(3) = i
                    Case "4.00.00.00.00.00"
                        yrcharrindexposition(4) = i
                    Case "5.00.00.00.00.00"
                        yrcharrindexposition(5) = i
                    Case "6.00.00.00.00.00"
                        yrcharrindexposition(6) = i
                    Case "7.00.00.00.00.00"
                        yrcharrindexposition(7) = i
                    Case "8.00.00.00.00.00"
                        yrcharrindexposition(8) = i
                    Case "9.00.00.00.00.00"
                        yrcharrindexposition(9) = i
                        Exit For
                End Select
            End If
        Next
        ' The loop reuses i. After the Exit For on section 9, i holds that section's row. If
        ' section 9 is never found, i equals Rows, so this loop does not run and element 10 stays
        ' -1.
        For i = i To MDIItax.MSFGYRCH.Rows - 1
            If UCase(Trim(MDIItax.MSFGYRCH.get_TextMatrix(i, 0))) <> "MAIN" Then
                yrcharrindexposition(10) = i
                Exit For
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "set_array_yrch", False, True)

    End Sub
    Private Sub getformula_processed_yrch(ByRef ConnYrCh As ADODB.Connection, ByVal msfg1 As Axwingrid, ByRef yrcharrindexposition() As Integer)
        On Error GoTo ErrHandler
        Dim rs_tmp As New ADODB.Recordset
        Dim fieldname, temp_tablename As String
        Dim val_of_formula As Double
        fieldname = Mid(Trim(frmmain.txtname(2).Text), 3, 2) & Mid(Trim(frmmain.txtname(2).Text), 8, 2)

        ' Only yearchange rows with no value yet are picked, and only when their Status is null or
        ' lacks CurStatus_Char. Outside GST software, from ay_First_part 2018 on, rows marked GST
        ' YES are left out. GST software takes only those rows. Quotes in CurStatus_Char are
        ' doubled so the SQL literal stays valid.
        If GST_Software <> 1 Then
            If ay_First_part < 2018 Then
                rs_tmp.Open("select * from yearchange where (instr(1,yearchange.Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0  or isnull(yearchange.status) = true) and isnull(values)=true order by oldwindowname", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            Else
                rs_tmp.Open("select * from yearchange where (instr(1,yearchange.Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0  or isnull(yearchange.status) = true) and isnull(values)=true  and (ucase(trim(yearchange.GST))<>'YES' or isnull(yearchange.GST) = true) order by oldwindowname", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            End If
        Else
            rs_tmp.Open("select * from yearchange where (instr(1,yearchange.Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0  or isnull(yearchange.status) = true) and isnull(values)=true  and ucase(trim(yearchange.GST))='YES' order by oldwindowname", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

        End If
        If Not rs_tmp.EOF And Not rs_tmp.BOF Then
            rs_tmp.MoveFirst()
            Do While Not rs_tmp.EOF
                ' Only an oldindex that contains "[" counts as a formula. Null or bracket-free
                ' rows are skipped unchanged.
                If Not IsDBNull(rs_tmp.Fields("oldindex").Value) Then
                    If InStr(1, CStr(rs_tmp.Fields("oldindex").Value), "[") > 0 Then
                        'ok
                    Else
                        GoTo move_next
                    End If

                Else
                    GoTo move_next
                End If
                ' The evaluator is chosen by the text: GETSUMCS, GETVALF, a "$#" prefix for text
                ' results, and otherwise a numeric formula.
                If InStr(1, UCase(rs_tmp.Fields("oldindex").Value), "GETSUMCS(") > 0 Then
                    val_of_formula = Val(get_sumcs_yrch(msfg1, rs_tmp.Fields("oldindex").Value, rs_tmp.Fields("oldwindowname").Value))
                Else
                    If InStr(1, UCase(rs_tmp.Fields("oldindex").Value), "GETVALF(") > 0 Then
                        val_of_formula = Val(get_val_at_index_yrch(msfg1, rs_tmp.Fields("oldindex").Value, rs_tmp.Fields("oldwindowname").Value, yrcharrindexposition))
                    Else
                        ' A "$#" formula stores its text result as it is, even when empty. The
                        ' number is set to 0 so the numeric write below does not overwrite it.
                        If Mid(UCase(rs_tmp.Fields("oldindex").Value), 1, 2) = "$#" Then
                            val_of_formula = 0

                            rs_tmp.Fields("values").Value = get_result_from_formula(msfg1, Mid(CStr(rs_tmp.Fields("oldindex").Value), 3)) & "%#$#%#$@$#"
                            rs_tmp.Fields("PrevIpIdentity").Value = "I%#$#%#$@$#"
                            rs_tmp.Update()
                        Else
                            val_of_formula = Val(get_result_from_formula(msfg1, rs_tmp.Fields("oldindex").Value))
                        End If
                    End If
                End If

                ' A zero result is not written, so that row's values stay null. A result of 1500
                ' is stored as currformat's text with the marker suffix. PrevIpIdentity then gets
                ' "I" with the same suffix.
                If val_of_formula <> 0 Then

                    rs_tmp.Fields("values").Value = currformat(CStr(val_of_formula), True, "", False, False) & "%#$#%#$@$#"
                    rs_tmp.Fields("PrevIpIdentity").Value = "I%#$#%#$@$#"
                    rs_tmp.Update()

                End If
move_next:
                rs_tmp.MoveNext()
            Loop
        End If
        If rs_tmp.State = 1 Then rs_tmp.Close()
        Exit Sub
' After an error, the remaining rows are not processed, and the recordset is released through
' close_recordsetcommon.
ErrHandler:
        msglog(Err.Description & Space(10) & "getformula_processed_yrch", False, True)
        close_recordsetcommon(rs_tmp, 0, 0, True)
    End Sub
    ''' <summary>
    ''' StrArrInd holds column numbers and strrow holds row numbers, each separated by backslashes,
    ''' and they are consumed in step. For example, "5\7" with "20\22" processes column 5 at row 20,
    ''' then column 7 at row 22.
    ''' </summary>
    Private Sub flex_formul_proce_yrch(ByRef StrArrInd As String, ByRef strrow As String)
        On Error GoTo ErrHandler
        Dim index, indexm, endindexp, endindexm As Integer
        Dim cellarray As String
        Dim endrow As Short
        Dim endcolumn As Short
        Dim row As Integer
        Dim column As Integer
        Dim curguitype As Integer
        Dim columnmax As Short
        Dim assigncellconstarr As Boolean
        Dim varrow, i As Integer
        Dim tempstr, tempstrf, tempstrr As String
        Dim finalform, columnform, rowform As String
        Dim mandatory As Boolean

        tempstrf = StrArrInd
        tempstrr = strrow

        If Trim(tempstrf) = "" Or Trim(tempstrr) = "" Then Exit Sub '"single-doller-sigh condition

        While Len(tempstrf) > 0

            index = InStr(tempstrf, "\")
            indexm = InStr(tempstrr, "\")
            ' The last item has no trailing backslash, so its end is taken as the string length
            ' plus one.
            If index = 0 Then index = Len(tempstrf) + 1
            If indexm = 0 Then indexm = Len(tempstrr) + 1

            ' A piece that is not numeric makes the conversion raise an error. The error is logged
            ' and the remaining pairs are skipped.
            column = CShort(Mid(tempstrf, 1, index - 1))
            row = CShort(Mid(tempstrr, 1, indexm - 1))


            With frmmain.msfg1
                mandatory = False

                ' Column 17 of a row may hold "+" followed by a column number. If the given row
                ' has no "+", or names another column, the first row from 20 on that names this
                ' column is used. If none matches, the given row is kept.
                If InStr(1, .get_TextMatrix(row, 17), "+") = 0 Then
                    mandatory = True
                Else
                    If column <> Val(Trim(Mid(.get_TextMatrix(row, 17), InStr(1, .get_TextMatrix(row, 17), "+") + 1))) Then
                        mandatory = True
                    End If
                End If

                If mandatory Then
                    For varrow = 20 To .Rows - 1
                        If InStr(1, .get_TextMatrix(varrow, 17), "+") > 0 Then
                            If column = Val(Mid(.get_TextMatrix(varrow, 17), InStr(1, .get_TextMatrix(varrow, 17), "+") + 1)) Then
                                row = varrow
                                Exit For
                            End If
                        End If
                    Next varrow
                End If
            End With
            ' The GUI type is the number after the last comma in column 11 of the chosen row. It
            ' is 0 when that text is not numeric.
            curguitype = CInt(Val(Mid(frmmain.msfg1.get_TextMatrix(row, 11), InStrRev(frmmain.msfg1.get_TextMatrix(row, 11), ",", -1, vbBinaryCompare) + 1)))
            subwindow_formula_process(column, row, curguitype)


            ' The loop stops as soon as either list has no separator left, so the shorter list
            ' decides how many pairs run. For example, "5\7" with "20" processes only column 5 at
            ' row 20.
            If InStr(tempstrf, "\") = 0 Or InStr(tempstrr, "\") = 0 Then Exit Sub

            tempstrf = Mid(tempstrf, index + 1)
            tempstrr = Mid(tempstrr, indexm + 1)


        End While
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "flex_formul_proce_yrch", False, True)
    End Sub

End Module
