' Adds a requested number of new source entries (such as employers, properties, businesses or
' capital-gain items) under the head picked in a combo box, and includes a private helper that
' checks for a token in a separated list. changetoemp walks the grid from the module-level row
' cursor ax to find where the chosen section ends, loads the matching template rows from the
' mainwindow table, works out the next two-digit source number and passes everything to
' addemployer. For business or profession entries in later years, it then calls Spcl_inputRemove
' for two fixed item codes. Database errors go to a reconnect-and-resume handler.
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modFunction
    ''' <summary>
    ''' Grid row cursor shared across loop passes in changetoemp. It is reset to 20 on each call
    ''' and, after the section scan, points at the first row past the chosen section.
    ''' </summary>
    Private ax As Integer

    ''' <summary>
    ''' Returns True when any strseperator-delimited token of strMain, trimmed and uppercased,
    ''' equals strFind, for example "a, B ,c" with "b" and ",". It returns False otherwise,
    ''' including when the error handler runs.
    ''' </summary>
    Private Function Is_str_Existing(ByVal strMain As String, ByVal strFind As String, ByVal strseperator As String) As Boolean
        On Error GoTo ErrHandler
        Dim intpos As Integer

        ' A trailing separator makes the last token end in a separator too, so the loop handles it
        ' like every other token.
        strMain = strMain & strseperator
        strFind = UCase(Trim(strFind))

        Do While InStr(1, strMain, strseperator) > 0
            intpos = InStr(1, strMain, strseperator)
            If UCase(Trim(Mid$(strMain, 1, InStr(1, strMain, strseperator) - 1))) = strFind Then
                Is_str_Existing = True
                Exit Function
            End If
            ' Drops the token just tested and the first character after it. The loop ends once no
            ' separator is left.
            strMain = Mid$(strMain, InStr(1, strMain, strseperator) + 1)
        Loop

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "Is_str_Existing", False, True)
    End Function

    Public Sub changetoemp(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal oldval As Integer, ByVal newval As Integer, ByVal hindex As String, ByVal cmbHead As ComboBox)
        On Error GoTo ErrHandler
        Dim rs As New ADODB.Recordset, counter As Integer, cnt_tbl As Integer, errmsg As String
        Dim i As Integer, j As Integer, retry As Byte, query1 As String = "", k As Integer, ErrNo As Integer
        Dim solve1 As Byte
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ax = 20

        ' counter tracks the entry number being added and stays equal to k. The limit message uses
        ' it to report how many entries were actually created.
        counter = oldval + 1

        For k = oldval + 1 To newval
            If UCase(comboselected) = "SELFOCCUPIED" And ay_First_part >= 2020 Then
                ' For self-occupied property, the insertion point is the first row after the
                ' "2.01" rows whose column 19 holds a backslash. If no such row is found, ax and
                ' query1 keep their earlier values.
                For j = ax To msfg1.Rows - 1
                    If Trim(Mid(Trim(msfg1.TextMatrix(j, 8)), 1, 4)) = "2.01" Then
                        If InStr(1, msfg1.TextMatrix(j, 19), "\") > 0 Then
                            For i = j To msfg1.Rows - 1
                                If InStr(1, msfg1.TextMatrix(i, 19), "\") = 0 Then
                                    query1 = "2.01.01%"
                                    cntSelfOccupiedcombo = cntSelfOccupiedcombo + 1
                                    ax = i

                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    End If
                Next
            Else
                ' Each pass that finds no match advances ax with j, so on Exit For ax equals the
                ' first row whose code sorts after the section. The test is a string comparison,
                ' so "1.02" > "1.01" holds.
                For j = ax To msfg1.Rows - 1
                    If UCase(comboselected) = "SALARY" Then
                        If Trim(Mid(Trim(msfg1.TextMatrix(j, 8)), 1, 4)) > "1.01" Then
                            query1 = "1.01.01%"
                            cntSalarycombo = cntSalarycombo + 1
                            Exit For
                        End If
                    ElseIf UCase(comboselected) = "LETOUTPROPERTY" Then
                        If Trim(Mid(Trim(msfg1.TextMatrix(j, 8)), 1, 4)) > "2.02" Then
                            query1 = "2.02.01%"
                            cntLetoutcombo = cntLetoutcombo + 1
                            Exit For
                        End If
                    ElseIf UCase(comboselected) = "BUSINESS" Then
                        If Trim(Mid(Trim(msfg1.TextMatrix(j, 8)), 1, 4)) > "3.01" Then
                            query1 = "3.01.01%"
                            cntBusinesscombo = cntBusinesscombo + 1
                            Exit For
                        End If
                    ElseIf UCase(comboselected) = "PROFESSION" Then
                        If Trim(Mid(Trim(msfg1.TextMatrix(j, 8)), 1, 4)) > "3.02" Then
                            query1 = "3.02.01%"
                            cntProfessioncombo = cntProfessioncombo + 1
                            Exit For
                        End If
                    ElseIf UCase(comboselected) = "LONGTERM" Then
                        If Trim(Mid(Trim(msfg1.TextMatrix(j, 8)), 1, 7)) > "5.01.01" Then
                            query1 = "5.01.01.01%"
                            cntLongtermcombo = cntLongtermcombo + 1
                            Exit For
                        End If
                    ElseIf UCase(comboselected) = "SHORTTERM" Then
                        If Trim(Mid(Trim(msfg1.TextMatrix(j, 8)), 1, 7)) > "5.06.01" Then
                            query1 = "5.06.01.01%"
                            cntShorttermcombo = cntShorttermcombo + 1
                            Exit For
                        End If
                    End If
                    ax += 1
                Next
            End If
            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()

            solve1 = 1
            ' Only the query template is encrypted. The encrypted "%" is swapped back to a literal
            ' "%" so LIKE still treats it as a wildcard. solve1 is 1 only while this Open runs,
            ' and the error handler receives it.
            rs.Open("select * from mainwindow where (index like '" & Replace(Encrypt(query1, 0), Encrypt("%", 0), "%") & "') and  instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)

            solve1 = 0
            rs.Sort = "Index asc"
            Select Case hindex
                Case salaryhead.Value
                    ErrNo = Val(Mid(Trim(msfg1.TextMatrix(ax - 1, 8)), 6, 2) & "") + 1
                    cnt_tbl = 6
                Case househead.Value
                    ErrNo = Val(Mid(Trim(msfg1.TextMatrix(ax - 1, 8)), 6, 2) & "") + 1
                    cnt_tbl = 6
                Case businesshead.Value
                    ErrNo = Val(Mid(Trim(msfg1.TextMatrix(ax - 1, 8)), 6, 2) & "") + 1
                    cnt_tbl = 6
                Case capitalgainhead.Value
                    ErrNo = Val(Mid(Trim(msfg1.TextMatrix(ax - 1, 8)), 9, 2) & "") + 1
                    cnt_tbl = 9
            End Select
            rs.Sort = "index asc"
            ' The source field holds only two digits, so at 100 the loop stops, shows the limit
            ' message and sets the combo to the number of entries added so far.
            If ErrNo >= 100 Then msgWelrezo("1127", "SourceNo", CStr(Val(counter) - 1), "") : cmbHead.Text = Val(counter) - 1 : Exit For
            Call addemployer(msfg1, ax, rs, ErrNo, counter, cnt_tbl, False)
            If ay_First_part >= 2017 Then
                If Not UCase(select_status) = "TRUST" Then
                    If UCase(comboselected) = "BUSINESS" Or UCase(comboselected) = "PROFESSION" Then
                        Dim N_52a_acc_Cd_itm As String()
                        Dim flg_actv_itm As String()
                        Dim p As Integer
                        Dim s As Integer
                        Dim X1 As Integer
                        If UCase(comboselected) = "BUSINESS" Then

                            N_52a_acc_Cd_itm = Split("3.01.01.01.00.00|3.01.01.02.01.00", "|")
                            X1 = UBound(N_52a_acc_Cd_itm)
                            flg_actv_itm = Split("4|3", "|")
                            s = UBound(flg_actv_itm)
                        Else

                            N_52a_acc_Cd_itm = Split("3.02.01.01.00.00|3.02.01.02.01.00", "|")
                            X1 = UBound(N_52a_acc_Cd_itm)
                            flg_actv_itm = Split("4|3", "|")
                            s = UBound(flg_actv_itm)
                        End If
                        ' The first entry (counter = 1) is left out. Each item code is paired by
                        ' index with its flag: 4 for the first and 3 for the second.
                        If counter > 1 Then
                            For p = LBound(N_52a_acc_Cd_itm) To X1
                                If Trim(N_52a_acc_Cd_itm(p)) <> "" Then Call Spcl_inputRemove(msfg1, N_52a_acc_Cd_itm(p), ErrNo, cnt_tbl, Val(flg_actv_itm(p)))
                            Next
                        End If
                    End If
                End If
            End If

            counter += 1
        Next
        If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()

        Exit Sub
ErrHandler:
        errmsg = Err.Description
        SpecialErrorMsgLog(errmsg, "changetoemp", "oldval=" & CStr(oldval) & ",newval=" & CStr(newval) & ",hindex=" & hindex & ",Active=" & CStr(main_already_activated) & ",Retry=" & CStr(retry), msfg1, True, False, False, False, -1)
        ' If reconnecting succeeds, Resume re-runs the statement that failed, and retry is passed
        ' in for that attempt. Otherwise the recordset is closed and the sub ends.
        If close_and_open_con_again("changetoemp", errmsg, solve1, retry, con, False, False, True, "") Then Resume
        close_recordsetcommon(rs, 0, 0, True)
    End Sub
End Module
