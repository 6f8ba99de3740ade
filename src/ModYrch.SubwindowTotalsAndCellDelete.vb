' Applies year-change rules from the yearchange and yearchdel tables to the main grid
' frmmain.msfg1. subwindow_proces_formula_yrch finds main-grid rows tied to each sub-window
' column, copies that sub-window's values into the row through subwindowtomain, then recalculates
' the row with processformula. del_cel_yrch blanks the grid cells listed as 'celldel'. Both choose
' their records the same way, from GST_Software and ay_First_part.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Module ModYrch
    ''' <summary>
    ''' Ends each column id inside arindexposition. For example, "3#$@$#7#$@$#" yields column 3 and
    ''' then column 7.
    ''' </summary>
    Private Const sColSep As String = "#$@$#"
    Private Sub subwindow_proces_formula_yrch(ByRef ConnYrCh As ADODB.Connection)
        On Error GoTo Err_Handler
        Dim columnid As Short
        Dim s As String
        Dim ay As String
        Dim rs As New ADODB.Recordset
        Dim veryroww As Integer
        Dim oldnewwindow As String
        Dim Oldasessmentyear As String
        Dim arin As String
        Dim olonlypro As Boolean
        Dim retstr As String
        oldnewwindow = ""
        Oldasessmentyear = ""
        olonlypro = False
        ' Runs before any row scan. Each record's start row is read through arrindexposition,
        ' indexed by that record's headstartrow.
        getheadstartrows(frmmain.msfg1, olonlypro)
        ay = Mid(Trim(frmmain.txtname(2).Text), 3, 2) & Mid(Trim(frmmain.txtname(2).Text), 8, 2)
        ' Non-GST builds before 2018 take every matching row, and non-GST builds from 2018 drop
        ' rows whose GST is 'YES'. GST builds take only rows whose GST is 'YES'. All three skip
        ' rows whose Status contains CurStatus_Char, and single quotes are doubled so the value
        ' stays a valid SQL literal.
        If GST_Software <> 1 Then
            If ay_First_part < 2018 Then
                rs.Open("select newwindowname,arindexposition,headstartrow from yearchange where (instr(1,yearchange.Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0  or isnull(yearchange.status) = true) and newwindowname<>'MAIN' and isnull(arindexposition)=false order by newwindowname", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Else
                rs.Open("select newwindowname,arindexposition,headstartrow from yearchange where (instr(1,yearchange.Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0  or isnull(yearchange.status) = true) and newwindowname<>'MAIN' and isnull(arindexposition)=false and (ucase(trim(yearchange.GST))<>'YES' or isnull(yearchange.GST) = true) order by newwindowname", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            End If
        Else
            rs.Open("select newwindowname,arindexposition,headstartrow from yearchange where (instr(1,yearchange.Status,'" & Replace(CurStatus_Char, "'", "''") & "')<=0  or isnull(yearchange.status) = true) and newwindowname<>'MAIN' and isnull(arindexposition)=false and ucase(trim(yearchange.GST))='YES' order by newwindowname", ConnYrCh, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        End If
        If rs.EOF = False And rs.BOF = False Then
            rs.MoveFirst()
            Do While rs.EOF = False
                ' Rows are sorted by window name, so a record is processed only when its window
                ' name or its position string differs from the record before it.
                If (IsDBNull(rs.Fields("newwindowname").Value) = False AndAlso rs.Fields("newwindowname").Value <> oldnewwindow) OrElse (IsDBNull(rs.Fields("arindexposition").Value) = False AndAlso Oldasessmentyear <> rs.Fields("arindexposition").Value) Then
                    Oldasessmentyear = rs.Fields("arindexposition").Value
                    s = rs.Fields("arindexposition").Value
                    oldnewwindow = rs.Fields("newwindowname").Value
                    ' Each pass takes the text before the first separator as the column id, then
                    ' cuts through that separator, until nothing is left.
                    Do While s <> ""
                        columnid = Mid(s, 1, InStr(1, s, sColSep) - 1)
                        For veryroww = arrindexposition(rs.Fields("headstartrow").Value) To frmmain.msfg1.Rows - 1
                            ' Column 17 links a row to a sub-window column through the text after
                            ' "+". For example, "A+7" matches column id 7.
                            If InStr(1, frmmain.msfg1.get_TextMatrix(veryroww, 17), "+") > 0 Then
                                If check_condition_cdbl(columnid, Trim(Mid(frmmain.msfg1.get_TextMatrix(veryroww, 17), InStr(1, frmmain.msfg1.get_TextMatrix(veryroww, 17), "+") + 1)), "EQUAL") Then
                                    arin = frmmain.msfg1.get_TextMatrix(veryroww, 11)
                                    ' The target column is the last comma-separated entry of
                                    ' column 11, so "2,4,9" gives 9. A value with no comma is used
                                    ' whole.
                                    colsel = Mid(arin, InStrRev(arin, ",") + 1)
                                    rowsel = veryroww
                                    olonlypro = False
                                    retstr = subwindowtomain(frmmain.msfg1, frmmain.MSFGsw(columnid), rowsel, colsel, olonlypro, 0)
                                    ' Set only around the processformula call and cleared right
                                    ' after, so processformula can tell which routine called it.
                                    Processformula_calledproc = "subwindow_proces_formula_yrch"
                                    olonlypro = False
                                    processformula(frmmain.msfg1, rowsel, olonlypro, False, False, False, False, False, "", 0)
                                    Processformula_calledproc = ""
                                End If
                            End If
                        Next veryroww
                        s = Mid(s, InStr(1, s, sColSep) + Len(sColSep))
                    Loop
                End If
                rs.MoveNext()
            Loop
        End If
        If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()

        Exit Sub
Err_Handler:
        ' Any runtime error ends the whole pass. It is shown and logged, versionopenflag is
        ' cleared and the recordset is released.
        MsgBox(Err.Description & Space(10) & "subwindow_proces_formula_yrch")
        msglog(Err.Description & Space(10) & "subwindow_proces_formula_yrch", False, True)
        versionopenflag = False
        close_recordsetcommon(rs, 0, 0, True)
    End Sub
    Private Sub del_cel_yrch()
        On Error GoTo GenEx
        Dim rs As New ADODB.Recordset

        If GST_Software <> 1 Then
            If ay_First_part < 2018 Then
                rs.Open("select * from yearchdel where action='celldel'", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Else
                rs.Open("select * from yearchdel where action='celldel' and (ucase(trim(GST))<>'YES' or isnull(GST) = true)", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            End If
        Else
            rs.Open("select * from yearchdel where action='celldel' and ucase(trim(GST))='YES'", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        End If
        If rs.EOF = False And rs.BOF = False Then
            rs.MoveFirst()
            Do While rs.EOF = False
                ' listtext holds the row index and category holds the column index of the cell to
                ' blank.
                frmmain.msfg1.set_TextMatrix(rs.Fields("listtext").Value, rs.Fields("category").Value, "")
                rs.MoveNext()
            Loop
        End If

        close_recordsetcommon(rs, 0, 0, True)
        Exit Sub
GenEx:
        MsgBox(Err.Description & Space(10) & "del_cel_yrch")
        msglog(Err.Description & Space(10) & "del_cel_yrch", False, True)
        close_recordsetcommon(rs, 0, 0, True)
    End Sub

End Module
