' Walks the pending year-change messages stored in the yearchange table and asks the user, one
' distinct message at a time, whether the changes tied to that message should be kept. Candidate
' messages are read with a Status and GST filter, optionally evaluated as formulas, and shown only
' when a fixed gating formula evaluated against MDIItax.MSFGYRCH returns YES. For each message
' that is shown, a second recordset holds the matching rows that still carry values but are not
' yet updated, and answering No nulls their values and PrevIpIdentity. During mass import,
' importall decides whether the message aborts the file in the import grid or is shown over a
' temporarily hidden import frame.
Option Strict Off
Option Explicit On
Imports AxwingridCAERPV1.Axwingrid
Partial Module ModYrch

    Private Sub messages_yrch(ByRef ConnYrCh As ADODB.Connection, ByRef yrcharrindexposition() As Integer)
        ' Any runtime error jumps to ErrHandler, which logs it and closes both recordsets instead
        ' of raising it to the caller.
        On Error GoTo ErrHandler
        Dim rsyrch As ADODB.Recordset
        Dim rstempp As ADODB.Recordset
        Dim valueofformula As String
        Dim formulaofwinname As String
        Dim msgsrchformsg As String
        Dim chk_msg_regular As Boolean '27/07/2009
        ' Holds each message text already processed; comparison is exact, so texts differing only
        ' in case or surrounding spaces count as different messages.
        Dim seenmsgs As New System.Collections.Generic.List(Of String)
        rsyrch = New ADODB.Recordset
        msgsrchformsg = ""
        valueofformula = ""
        ' The three queries share the Status rule (rows whose Status lacks CurStatus_Char, or is
        ' null) and differ only in GST: GST_Software 1 keeps only GST YES rows, from year 2018 on
        ' other setups exclude them, and before 2018 there is no GST filter.
        If GST_Software <> 1 Then
            If ay_First_part < 2018 Then
                rsyrch.Open("select msg from yearchange where (instr(1,yearchange.Status,'" & CurStatus_Char & "')<=0  or isnull(yearchange.status) = true) and trim(msg)<>'' and isnull(msg)=false", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Else
                rsyrch.Open("select msg from yearchange where (instr(1,yearchange.Status,'" & CurStatus_Char & "')<=0  or isnull(yearchange.status) = true) and trim(msg)<>'' and isnull(msg)=false and (ucase(trim(yearchange.GST))<>'YES' or isnull(yearchange.GST) = true)", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            End If
        Else
            rsyrch.Open("select msg from yearchange where (instr(1,yearchange.Status,'" & CurStatus_Char & "')<=0  or isnull(yearchange.status) = true) and trim(msg)<>'' and isnull(msg)=false and ucase(trim(yearchange.GST))='YES'", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        End If
        rstempp = New ADODB.Recordset
        ' Both EOF and BOF true means an empty result, so the loop is skipped and the method just
        ' closes rsyrch.
        If rsyrch.EOF = False And rsyrch.BOF = False Then
            Do While rsyrch.EOF = False
                If IsDBNull(rsyrch.Fields("msg").Value) = False Then
                    ' A message already handled on an earlier row is skipped, wherever it
                    ' occurs in the unordered result.
                    If seenmsgs.Contains(CStr(rsyrch.Fields("msg").Value)) = False Then
                        msgsrchformsg = rsyrch.Fields("msg").Value
                        seenmsgs.Add(msgsrchformsg)
                        valueofformula = ""
                        ' From year 2024 a message containing a square bracket is treated as a
                        ' formula and its evaluated text is shown; earlier years show any message
                        ' as written, brackets included, so a 2023 message with a bracket is
                        ' displayed raw.
                        If ay_First_part >= 2024 Then
                            If InStr(Trim(msgsrchformsg), "[", CompareMethod.Text) > 0 Then
                                valueofformula = Trim(get_result_from_formula(MDIItax.MSFGYRCH, Trim(msgsrchformsg)))
                            Else
                                valueofformula = Trim(msgsrchformsg)
                            End If
                        Else
                            valueofformula = Trim(msgsrchformsg)
                        End If
                        ' A message whose evaluated text is blank is never shown and its rows are
                        ' left untouched.
                        If Trim(valueofformula) <> "" Then
                            chk_msg_regular = False
                            ' The fixed formula is evaluated once for every distinct non-blank
                            ' message; only a trimmed, case-insensitive YES lets the message
                            ' through, and any other result skips it.
                            formulaofwinname = get_result_from_formula(MDIItax.MSFGYRCH, "S#$X={[FORM1GETVALFYRCH(@1.05.03.00.00.00IN6)]},$Y={[IF([GETVALFYRCH(@0.18.00.00.00.00IN16)]=31-Oct-2018)?[IF([FORM1GETVALFYRCH(@6.25.07.00.00.00IN2)]=Kerala)?[IF([DTDIF(01-Mar-2019,[IF($X=)?[GETVALFYRCH(@0.01.00.00.00.00IN13)]:$X])]>0)?HIDE:]:]:]},$Z={[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]=2019)?[IF([FORM1GETVALFYRCH(@4.81.03.00.00.00IN2)]=Yes)?:[IF($Y=HIDE)?:[IF([GETVALFYRCH(@9.17.10.02.00.00IN7)]>0)?YES:]]]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2019)?[IF([IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2023)?[IF([FORM1GETVALFYRCH(@1.04.01.00.00.00IN2)]=u/s 119(2)(b))?1:]:[IF([FORM1GETVALFYRCH(@4.81.03.00.00.00IN2)]=Yes)?1:]]=1)?:[IF([IF([GETVALFYRCH(@0.18.00.00.00.00IN16)]=10-Jan-2021)?[IF([GETVALFYRCH(@0.01.00.00.00.00IN13)]=11-Jan-2021)?[IF([SUMMSYRCH(234F_Fee,@1.10.32.00.00.00IN4)]>0)?[IF([GETVALFYRCH(@9.01.05.00.00.00IN4)]>0)?:1]:]:]:[IF([GETVALFYRCH(@0.18.00.00.00.00IN16)]=31-Jul-2022)?[IF([IF([FORM1GETVALFYRCH(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?[IF([FORM1GETVALFYRCH(@7.34.02.00.00.00IN2)]=Yes)?[FORM1GETVALFYRCH(@1.04.08.00.00.00IN6)]:[GETVALFYRCH(@0.01.00.00.00.00IN13)]]:[IF([FORM1GETVALFYRCH(@1.04.04.00.00.00IN2)]=Revised)?[FORM1GETVALFYRCH(@1.04.08.00.00.00IN2)]:[IF([GETVALFYRCH(@0.03.00.00.00.00IN4)]=Rectified)?[FORM1GETVALFYRCH(@1.04.08.00.00.00IN6)]:[IF([FORM1GETVALFYRCH(@1.04.08.00.00.00IN6)]=)?[GETVALFYRCH(@0.01.00.00.00.00IN13)]:[FORM1GETVALFYRCH(@1.04.08.00.00.00IN6)]]]]]=01-Aug-2022)?[IF([SUMMSYRCH(234F_Fee,@1.10.32.00.00.00IN4)]>0)?[IF([GETVALFYRCH(@9.01.05.00.00.00IN4)]>0)?:1]:]:]:]]>0)?:[IF([GETVALFYRCH(@9.17.10.02.00.00IN7)]>0)?YES:]]]:[IF([GETVALFYRCH(@9.17.10.02.00.00IN7)]>0)?YES:]]]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?$Z:[IF([GETVALFYRCH(@9.17.10.02.00.00IN4)]=Yes)?[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2016)?[IF([DTDIF([IF([GETSTR(ARGVAL,Original,[GETVALFYRCH(@0.06.00.00.00.00IN25)])]=)?[IF([GETVALFYRCH(@0.03.00.00.00.00IN3)]=Revised)?[GETVALFYRCH(@0.03.00.00.00.00IN11)]:[GETVALFYRCH(@0.01.00.00.00.00IN13)]]:[GETSTR(ARGVAL,Original,[GETVALFYRCH(@0.06.00.00.00.00IN25)])]],[GETVALFYRCH(@0.18.00.00.00.00IN16)])]<>0)?YES:]:$Z]:]]")
                            If UCase(Trim(formulaofwinname)) = "YES" Then
                                chk_msg_regular = True
                            End If
                            If chk_msg_regular = True Then
                                ' Same Status and GST rules as the first query, narrowed to
                                ' not-yet-updated rows that carry values for this exact message;
                                ' single quotes in the message are doubled, so Don't becomes
                                ' Don''t in the SQL text.
                                If GST_Software <> 1 Then
                                    If ay_First_part < 2018 Then
                                        rstempp.Open("select * from yearchange where (instr(1,yearchange.Status,'" & CurStatus_Char & "')<=0  or isnull(yearchange.status) = true) and isnull(Updated)=true and isnull(values)=false and msg='" & Replace(msgsrchformsg, "'", "''") & "' order by newwindowname", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                                    Else
                                        rstempp.Open("select * from yearchange where (instr(1,yearchange.Status,'" & CurStatus_Char & "')<=0  or isnull(yearchange.status) = true) and isnull(Updated)=true and isnull(values)=false and msg='" & Replace(msgsrchformsg, "'", "''") & "' and (ucase(trim(yearchange.GST))<>'YES' or isnull(yearchange.GST) = true) order by newwindowname", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                                    End If
                                Else
                                    rstempp.Open("select * from yearchange where (instr(1,yearchange.Status,'" & CurStatus_Char & "')<=0  or isnull(yearchange.status) = true) and isnull(Updated)=true and isnull(values)=false and msg='" & Replace(msgsrchformsg, "'", "''") & "' and ucase(trim(yearchange.GST))='YES' order by newwindowname", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                                End If
                                If rstempp.EOF = False And rstempp.BOF = False Then
                                    ' In mode 2 the first message that would be shown stops the
                                    ' whole method: the current grid row gets the abort text and
                                    ' status 2, both recordsets are closed, and later messages are
                                    ' not processed.
                                    If importall = 2 Then
                                        With CType(frmmain.Controls("PyMassImprtGrd"), AxwingridCAERPV1.Axwingrid)
                                            .TextMatrix(.Row, 1) = "Loss related messages are to be given while importing. Importing has been aborted by User."
                                            .TextMatrix(.Row, 2) = "2" 'this means that the file was not imported. value "yes" means file imported
                                        End With
                                        close_recordsetcommon(rsyrch, 0, 0, True)
                                        close_recordsetcommon(rstempp, 0, 0, True)
                                        Exit Sub
                                    End If
                                    ' In mode 3 the import frame is hidden only while the message
                                    ' box is open and is brought back at the top afterwards.
                                    If importall = 3 Then
                                        frmmain.FraMassImport.Visible = False
                                    End If
                                    ' Answering No walks every matching row and clears both values
                                    ' and PrevIpIdentity; Yes leaves the rows as they are.
                                    If MsgBoxvb6(valueofformula, MsgBoxStyle.YesNo, ProductTitle) = vbNo Then
                                        Do While rstempp.EOF = False
                                            rstempp.Update("values", System.DBNull.Value)
                                            rstempp.Update("PrevIpIdentity", System.DBNull.Value)
                                            rstempp.MoveNext()
                                        Loop
                                    End If

                                    If importall = 3 Then
                                        frmmain.FraMassImport.Top = 0
                                        frmmain.FraMassImport.Visible = True
                                        frmmain.Refresh()
                                    End If
                                End If
                                ' rstempp is reused for each shown message, so it must be closed
                                ' before the next Open on it.
                                rstempp.Close()
                            End If
                        End If
                    End If
                End If
                ' Advancing here, outside every condition, keeps skipped, blank and duplicate rows
                ' from stalling the loop.
                rsyrch.MoveNext()
            Loop
        End If
        ' Normal exit; rstempp was already closed inside the loop whenever it was opened.
        rsyrch.Close()
        rsyrch = Nothing
        rstempp = Nothing
        Exit Sub
ErrHandler:
        ' The method name is appended to the logged error text so the source of the error can be
        ' found in the log.
        msglog(Err.Description & Space(10) & "messages_yrch", False, True)
        close_recordsetcommon(rsyrch, 0, 0, True)
        close_recordsetcommon(rstempp, 0, 0, True)
    End Sub


End Module
