' Builds a subwindow grid for the selected row of a main grid, using the subwindow name stored in
' column 17 of that row. It queries the subwindow table for that name and the current status,
' filtered by GST month when the row is tagged for it, then loads a new element of the
' frmmain.MSFGsw control array. From 2018 on the new grid is filled directly. Before that,
' frmSal1.msfg1 is filled, a list-items recordset is opened and the cells are copied across. Both
' paths append the new array index to column 17 and recolour the selected cell. Errors go to L1,
' which logs, reconnects and may retry.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Data.SqlClient
Imports System.Data
Partial Module ModYrch

    Public Sub create_subwindow_yrch(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal strsubwindowname As String, ByRef row As Integer, Optional ByRef autoCreateSW As Boolean = False, Optional ByRef ErrWhileMinorVerConv As Byte = 0, Optional ByRef from_vc As Boolean = False)
        On Error GoTo L1
        Dim i As Byte
        Dim err_desc, header_str As String
        Dim cdate_str As String
        Dim rs_nativeSW As ADODB.Recordset
        Dim j As Byte
        Dim assessmentmonth As String
        Dim ErrorMessage As String = ""
        Dim errMsg As String
        rs_nativeSW = New ADODB.Recordset
        rs_nativeSW.CursorLocation = ADODB.CursorLocationEnum.adUseClient


        ' Holds the SQL expression used to match the subwindow name. For 2018 through 2021 it
        ' compares the uppercased, trimmed fieldname. From 2022 it compares the raw column. The
        ' branch for years below 2018 writes the uppercased form into its queries directly.
        Dim subwindowfieldname As String
        If ay_First_part >= 2018 And ay_First_part < 2022 Then
            subwindowfieldname = "ucase(trim(fieldname))"
        ElseIf ay_First_part >= 2022 Then
            subwindowfieldname = "fieldname"
        End If
        If ay_First_part >= 2018 Then

            ' Copies the row into the shared rowsel and rowselmain fields, which the later grid
            ' and colour steps read.
            rowsel = row
            rowselmain = rowsel
            ' The column number is the text after the last comma in column 11. For "A,B,5",
            ' InStrRev gives 4 and Len gives 5, so Right keeps 1 character and colsel is 5. With
            ' no comma, InStrRev is 0 and the whole text is converted.
            colsel = CShort(VB.Right(msfg1.get_TextMatrix(row, 11), Len(msfg1.get_TextMatrix(row, 11)) - InStrRev(msfg1.get_TextMatrix(row, 11), ",")))
            colselmain = colsel
            assessmentmonth = Trim(msfg1.get_TextMatrix(rowsel, 17))
            If GST_Software = 1 Then
                ' GST rows tagged with either month marker in column 27 also filter on Month. A
                ' record matches when its Month holds the encrypted ",month," text, or is blank,
                ' null or the encrypted "-".
                If InStr(1, frmmain.msfg1.get_TextMatrix(rowselmain, 27), "$%GST_MNTH$%", CompareMethod.Text) > 0 Or InStr(1, frmmain.msfg1.get_TextMatrix(rowselmain, 27), "$%GST_MNTH_ANNUAL$%", CompareMethod.Text) > 0 Then
                    Dim montname As String = Nothing
                    montname = GetGSTRmonthFromIndex(frmmain.msfg1.get_TextMatrix(rowselmain, 8), frmmain.msfg1.get_TextMatrix(rowselmain, 27))

                    ' j is 1 only while the recordset is opening and goes back to 0 after. The L1
                    ' handler and close_and_open_con_again therefore receive 1 only when the
                    ' failure happened during the query.
                    j = 1
                    ' Single quotes in the subwindow name are doubled, so a name like O'Neil still
                    ' forms a valid literal.
                    rs_nativeSW.Open("select * from subwindow where " & subwindowfieldname & "='" & Replace(assessmentmonth, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0  and (instr(1, Month,'" & Encrypt("," & montname & ",", 0) & "')>0 or trim(Month)='' or isnull(Month)=True or trim(Month)='" & Encrypt("-", 0) & "' )", con, ADODB.CursorTypeEnum.adOpenDynamic, 3, 1)
                    j = 0
                Else
                    j = 1
                    rs_nativeSW.Open("select * from subwindow where " & subwindowfieldname & "='" & Replace(assessmentmonth, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, 3, 1)
                    j = 0
                End If
            Else

                j = 1
                rs_nativeSW.Open("select * from subwindow where " & subwindowfieldname & "='" & Replace(assessmentmonth, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, 3, 1)
                j = 0
            End If
            ' EOF and BOF both true means the query returned no records.
            If rs_nativeSW.EOF And rs_nativeSW.BOF Then

                ' From 2019 on, the empty result is logged with the row, name and flags before the
                ' connection is reset.
                If ay_First_part >= 2019 Then
                    errMsg = "EOF TRUE"
                    err_desc = "create_subwindow_yrch"
                    ErrorMessage = "Row=" & row & ",subName=" & assessmentmonth & ",auto=" & autoCreateSW & ",main_already_activated=" & main_already_activated
                    SpecialErrorMsgLog(errMsg, err_desc, ErrorMessage, msfg1, True, False, False, False, -1)
                End If

                rs_nativeSW.Close()
                ' When the call is automatic, the connection is reset only from 2023 on. Manual
                ' calls always reset it.
                If autoCreateSW = True Then
                    If ay_First_part >= 2023 Then
                        close_and_open_con_again("create_subwindow_yrch1", "subwindow not found. Subwindow_name= " & strsubwindowname, j, 4, con, from_vc, False, True, "")
                    End If
                Else
                    close_and_open_con_again("create_subwindow_yrch1", "subwindow not found. Subwindow_name= " & strsubwindowname, j, 4, con, from_vc, False, True, "")
                End If

                Exit Sub
            Else
                ' The next array index is tried first. If loading it or renaming it raises an
                ' error, the index becomes one past the array's upper bound and loading is retried
                ' under normal error handling.
                frmArrayIndex = frmArrayIndex + 1

                On Error Resume Next
                frmmain.MSFGsw.Load(CShort(frmArrayIndex))
                frmmain.MSFGsw(frmArrayIndex).Name = getArrayGridname(frmmain.MSFGsw(frmArrayIndex).Name, frmArrayIndex)
                If Err.Number <> 0 Then
                    On Error GoTo L1
                    frmArrayIndex = frmmain.MSFGsw.UBound + 1
                    frmmain.MSFGsw.Load(CShort(frmArrayIndex))
                    frmmain.MSFGsw(frmArrayIndex).Name = getArrayGridname(frmmain.MSFGsw(frmArrayIndex).Name, frmArrayIndex)

                Else
                    On Error GoTo L1
                End If
                ' Redraw is switched off before subformdetails fills the grid.
                frmmain.MSFGsw(frmArrayIndex).Redraw = False
                subformdetails(frmmain.MSFGsw(frmArrayIndex), rs_nativeSW, 0, False, False, autoCreateSW, True)


                Subwindow_SaveBatchNumber(frmmain.MSFGsw(frmArrayIndex), False, False)
                ' Only manual creation records the imported flag "Y" on the new grid.
                If autoCreateSW = False Then subwindow_save_imported_char(frmmain.MSFGsw(frmArrayIndex), "Y")
                write_sw_name_in_grid(frmmain.MSFGsw(frmArrayIndex), assessmentmonth)
                ' Appends the new index to column 17. Str puts a leading space before positive
                ' numbers, so index 3 turns "Sales" into "Sales+ 3".
                msfg1.set_TextMatrix(rowselmain, 17, msfg1.get_TextMatrix(rowselmain, 17) & "+" & Str(frmArrayIndex))
                ' The Row and Col setters choose the cell that CellBackColor paints. The same OLE
                ' colour is also applied to the input box.
                msfg1.Row = rowselmain
                msfg1.Col = colselmain
                msfg1.CellBackColor = ColorTranslator.FromOle(subwindowcreatdedindication)
                frmmain.txtinput.BackColor = ColorTranslator.FromOle(subwindowcreatdedindication)
                If (rs_nativeSW.State = ADODB.ObjectStateEnum.adStateOpen) Then rs_nativeSW.Close()
            End If
        Else
            rowsel = row
            rowselmain = rowsel
            ' colselmain takes the value colsel held before it is recomputed below.
            colselmain = colsel

            ' Trimmed column 17 text. It is uppercased later to match mainfieldname in the list
            ' query.
            cdate_str = Trim(VB.Mid(Trim(msfg1.get_TextMatrix(rowsel, 17)), 1))
            header_str = msfg1.get_TextMatrix(row, 11)
            colsel = CShort(VB.Right(header_str, Len(header_str) - InStrRev(header_str, ",")))
            assessmentmonth = Trim(msfg1.get_TextMatrix(rowsel, 17))
            ' A recordset is only opened once it is closed, so any leftover open state is cleared
            ' first.
            If (rs_nativeSW.State = ADODB.ObjectStateEnum.adStateOpen) Then rs_nativeSW.Close()
            If GST_Software = 1 Then
                If InStr(1, frmmain.msfg1.get_TextMatrix(rowselmain, 27), "$%GST_MNTH$%", CompareMethod.Text) > 0 Or InStr(1, frmmain.msfg1.get_TextMatrix(rowselmain, 27), "$%GST_MNTH_ANNUAL$%", CompareMethod.Text) > 0 Then
                    Dim montname As String = Nothing
                    montname = GetGSTRmonthFromIndex(frmmain.msfg1.get_TextMatrix(rowselmain, 8), frmmain.msfg1.get_TextMatrix(rowselmain, 27))
                    j = 1
                    rs_nativeSW.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(assessmentmonth, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0  and (instr(1, Month,'" & Encrypt("," & montname & ",", 0) & "')>0 or trim(Month)='' or isnull(Month)=True or trim(Month)='" & Encrypt("-", 0) & "' )", con, ADODB.CursorTypeEnum.adOpenDynamic, 3, 1)
                    j = 0
                Else
                    j = 1
                    rs_nativeSW.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(assessmentmonth, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, 3, 1)
                    j = 0
                End If
            Else
                j = 1
                rs_nativeSW.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(assessmentmonth, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, 3, 1)
                j = 0
            End If
            If rs_nativeSW.EOF And rs_nativeSW.BOF Then
                rs_nativeSW.Close()
                If autoCreateSW = True Then
                    If ay_First_part >= 2023 Then
                        close_and_open_con_again("create_subwindow_yrch2", "subwindow not found", j, 4, con, from_vc, False, True, "")
                    End If
                Else
                    close_and_open_con_again("create_subwindow_yrch2", "subwindow not found", j, 4, con, from_vc, False, True, "")
                End If
                Exit Sub
            Else
                frmArrayIndex = frmArrayIndex + 1

                On Error Resume Next
                frmmain.MSFGsw.Load(CShort(frmArrayIndex))
                frmmain.MSFGsw(frmArrayIndex).Name = getArrayGridname(frmmain.MSFGsw(frmArrayIndex).Name, frmArrayIndex)
                If Err.Number <> 0 Then
                    On Error GoTo L1
                    frmArrayIndex = frmmain.MSFGsw.UBound + 1
                    frmmain.MSFGsw.Load(CShort(frmArrayIndex))
                    frmmain.MSFGsw(frmArrayIndex).Name = getArrayGridname(frmmain.MSFGsw(frmArrayIndex).Name, frmArrayIndex)

                Else
                    On Error GoTo L1
                End If
                frmmain.MSFGsw(frmArrayIndex).Redraw = False
                ' The records are sorted by index and the cursor is rewound, so the first record
                ' is read first.
                If rs_nativeSW.EOF = False And rs_nativeSW.BOF = False Then
                    rs_nativeSW.Sort = "index asc"

                    rs_nativeSW.MoveFirst()
                End If
                ' The column count is the number before the first backslash in the decrypted
                ' subtomain value. For "12\..." it is 12. A value with no backslash makes the Mid
                ' length -1, which raises an error and goes to L1.
                totalsubwindowcolumns = Val(Trim(Mid(Trim(Encrypt(rs_nativeSW.Fields("subtomain").Value, 1)), 1, InStr(1, Trim(Encrypt(rs_nativeSW.Fields("subtomain").Value, 1)), "\") - 1)))


                ' On this path, subformdetails fills frmSal1.msfg1 rather than the new array grid.
                ' The cells are copied over below.
                subformdetails(frmSal1.msfg1, rs_nativeSW, 0, False, False, autoCreateSW, False)

                Subwindow_SaveBatchNumber(frmSal1.msfg1, False, False)


                msfg1.set_TextMatrix(rowsel, 17, msfg1.get_TextMatrix(rowsel, 17) & "+" & Str(frmArrayIndex))

                frmSal1.lblCaption.Text = Trim(msfg1.get_TextMatrix(rowsel, 1))


                If (rssublist.State = ADODB.ObjectStateEnum.adStateOpen) Then rssublist.Close()
                ' Merges listitemssub with ulistitemsub from UserList.mdb. User rows must match
                ' the status characters or "-", and their year range must cover ay_First_part. A
                ' From_Year or To_Year that is 0, blank or null leaves that side open, so
                ' From_Year 2010 with To_Year 0 includes 2015.
                If CurStatus_List_Char <> "" Then
                    openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(cdate_str), "'", "''") & "' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "" & "].ulistitemsub where ucase(trim(mainfieldname))='" & Replace(UCase(cdate_str), "'", "''") & "' and (instr(1,status,'" & CurStatus_List_Char & "')>0 or instr(1,status,'" & CurStatus_Char & "')>0 or trim(status)='-') and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
                Else
                    openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(cdate_str), "'", "''") & "' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "" & "].ulistitemsub where ucase(trim(mainfieldname))='" & Replace(UCase(cdate_str), "'", "''") & "' and (instr(1,status,'" & CurStatus_Char & "')>0 or trim(status)='-') and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
                End If
                rssublist.Open(openstring, con, ADODB.CursorTypeEnum.adOpenDynamic, 3, 1)
                msfg1.Row = rowsel
                msfg1.Col = colsel
                msfg1.CellBackColor = ColorTranslator.FromOle(subwindowcreatdedindication)
                frmmain.txtinput.BackColor = ColorTranslator.FromOle(subwindowcreatdedindication)
                ' The target grid is sized to the source before the cell-by-cell copy, so every
                ' TextMatrix index exists.
                frmmain.MSFGsw(frmArrayIndex).Rows = frmSal1.msfg1.Rows
                frmmain.MSFGsw(frmArrayIndex).Cols = frmSal1.msfg1.Cols
                Dim i1, j1 As Integer
                For i1 = 0 To frmSal1.msfg1.Rows - 1

                    For j1 = 0 To frmSal1.msfg1.Cols - 1
                        frmmain.MSFGsw(frmArrayIndex).set_TextMatrix(i1, j1, frmSal1.msfg1.get_TextMatrix(i1, j1))
                    Next
                Next

                ' AvoidfrmActivated is 1 only around Select and returns to 0 before frmSal1 is
                ' closed.
                If IsFormLoaded("frmSal1", "") = True Then
                    AvoidfrmActivated = 1
                    If frmSal1.IsHandleCreated = False Then
                        frmSal1.Select()
                    End If
                    AvoidfrmActivated = 0
                    frmSal1.Close()
                End If
                ' Column widths are set after the copy, once the grid holds its final Rows and
                ' Cols.
                setSWColWidths(frmmain.MSFGsw(frmArrayIndex))
                If (rs_nativeSW.State = ADODB.ObjectStateEnum.adStateOpen) Then rs_nativeSW.Close()
                If (rssublist.State = ADODB.ObjectStateEnum.adStateOpen) Then rssublist.Close()
            End If
        End If

        Exit Sub
' Logs the error with the row, name and flags. When close_and_open_con_again returns True, Resume
' re-runs the failing statement. Otherwise, calls from version conversion set ErrWhileMinorVerConv
' to 1, and the native recordset is closed.
L1:
        Dim errdesc As String
        err_desc = Err.Description
        errdesc = err_desc
        errMsg = "create_subwindow_yrch"
        ErrorMessage = "Row=" & row & ",subName=" & assessmentmonth & ",auto=" & autoCreateSW & ",Active=" & main_already_activated & ",Retry=" & i
        SpecialErrorMsgLog(errdesc, errMsg, ErrorMessage, msfg1, True, False, False, False, -1)
        If close_and_open_con_again("create_subwindow_yrch", err_desc, j, i, con, from_vc, False, True, "") = True Then Resume
        If from_vc = True Then ErrWhileMinorVerConv = 1
        close_recordsetcommon(rs_nativeSW, 0, 0, True)
    End Sub
End Module
