' Loads a form's field definitions from a database table into a grid, and finds where subwindow
' rows sit in that grid. loadform1_yrch picks field names in index order and fetches each name's
' rows. subformdetails_form1_yrch then fills the shared scratch grid MDIItax.MSFGforms with them,
' and dummyGridToMainGrid_frm1YRCH copies that grid into the destination grid and clears it.
' GetDestSWindpos_YRCH and CreateChildwindowIfnot_Frm1YRCHnew read grid column 14 (category text),
' 16 (field key), 17 (subwindow name, possibly followed by "+" and a number) and 19
' (backslash-separated numbers). Every routine logs its errors through msglog instead of raising
' them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module ModYrch
	
	
	
	''' <summary>
	''' Returns the number after "+" in column 17 of the destination row, or 0 when no destination
	''' is found or an error occurs. dest_catrow is set whenever a destination row is matched in
	''' msfgMain. The source row is the first MAIN row of MSFGYRCH whose column 17 equals SrcSW.
	''' catlist holds comma-separated "category^target" pairs, and the target of the first pair
	''' whose category matches that row's column 14 becomes the lookup key.
	''' </summary>
	Private Function GetDestSWindpos_YRCH(ByRef MSFGYRCH As AxwingridCAERPV1.Axwingrid, ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByVal SrcSW As String, ByVal DestSW As String, ByVal catlist As String, ByRef dest_catrow As Integer) As Integer
        On Error GoTo ErrPart
        Dim listArr() As String
        Dim issasyi As String = ""
        Dim mainlen As Integer
        Dim Codelen As String = ""
        Dim srcind, endind As Integer
        Dim mainrow As Integer
        Dim tindx As Short
        Dim cat_element As String
        GetDestSWindpos_YRCH = 0
        '*** The First Param as well as Dest Param is a subwindow
        mainrow = 0
        ' The grid must contain a MAIN row before its end; otherwise TextMatrix raises, ErrPart
        ' logs it and 0 is returned.
        Do While UCase(Trim(MSFGYRCH.TextMatrix(mainrow, 0))) <> "MAIN"
            mainrow = mainrow + 1
        Loop
        ' Only the contiguous block of MAIN rows starting here is searched for SrcSW.
        Do While UCase(Trim(MSFGYRCH.TextMatrix(mainrow, 0))) = "MAIN"
            If MSFGYRCH.TextMatrix(mainrow, 17) = SrcSW Then
                ' mainlen is the number after the last backslash of column 19, and it marks where
                ' a two-character code sits inside the category. For example "X\5\12" gives
                ' mainlen 12 and, below, Codelen 5. A missing or zero value falls back to 15.
                mainlen = Val(Mid(Trim(MSFGYRCH.TextMatrix(mainrow, 19)), InStrRev(Trim(MSFGYRCH.TextMatrix(mainrow, 19)), Chr(92)) + 1))
                If mainlen = 0 Then
                    mainlen = 15
                End If
                Codelen = 0
                ' Codelen is the text between the first and second backslash; with fewer than two
                ' backslashes it stays "0".
                If InStr(1, MSFGYRCH.TextMatrix(mainrow, 19), Chr(92)) > 0 Then
                    srcind = InStr(1, Trim(MSFGYRCH.TextMatrix(mainrow, 19)), Chr(92)) + 1
                    endind = InStr(srcind, Trim(MSFGYRCH.TextMatrix(mainrow, 19)), Chr(92))
                    If endind > 0 Then Codelen = Val(Trim(Mid(Trim(MSFGYRCH.TextMatrix(mainrow, 19)), srcind, endind - srcind)))
                End If
                '** For the categories in the dest subwindow
                catlist = catlist & ","
                ' The comma appended above lets the last element be consumed too; each pass strips
                ' one element from the front.
                Do While InStr(1, catlist, ",") > 0
                    cat_element = Mid(catlist, 1, InStr(1, catlist, ",") - 1)
                    ' Compares the category before "^" with column 14 while ignoring the
                    ' characters at positions mainlen and mainlen+1. Categories that differ only
                    ' in that code therefore match: with mainlen 12, characters 1 to 11 and 14
                    ' onward are compared. Each element must contain "^".
                    If Trim(Mid(Trim(MSFGYRCH.TextMatrix(mainrow, 14)), 1, mainlen - 1)) = Trim(Mid(Trim(Mid(cat_element, 1, InStr(1, cat_element, Chr(94)) - 1)), 1, mainlen - 1)) And Trim(Mid(Trim(MSFGYRCH.TextMatrix(mainrow, 14)), mainlen + 2)) = Trim(Mid(Trim(Mid(cat_element, 1, InStr(1, cat_element, Chr(94)) - 1)), mainlen + 2)) Then
                        issasyi = Trim(Mid(cat_element, InStr(1, cat_element, Chr(94)) + 1))
                        Exit Do
                    End If
                    catlist = Mid(catlist, InStr(1, catlist, ",") + 1)
                Loop
                ' Stops after the first row matching SrcSW, whether or not any category matched.
                Exit Do
            End If
            mainrow = mainrow + 1
        Loop
        If issasyi <> "" Then
            ' A "*" in the target means it is resolved through searchforcategory; otherwise it is
            ' an exact key looked up with searchforindex.
            If InStr(1, issasyi, "*") > 0 Then
                mainrow = modFunction.searchforcategory(msfgMain, issasyi, 0, 0, "")
                ' When a code was given, or ay_First_part is below 2019, the code in the found
                ' row's category is replaced with Codelen padded to two digits, and the search is
                ' repeated. For example, mainlen 12 and Codelen "5" turn "ABCDEFGHIJK99NOP" into
                ' "ABCDEFGHIJK05NOP". mainlen is re-read from msfgMain's row here, with no
                ' fallback to 15.
                If Val(Codelen) <> 0 Or ay_First_part < 2019 Then
                    mainlen = Val(Mid(Trim(msfgMain.TextMatrix(mainrow, 19)), InStrRev(Trim(msfgMain.TextMatrix(mainrow, 19)), Chr(92)) + 1))
                    cat_element = Trim(msfgMain.TextMatrix(mainrow, 14))
                    If Len(Trim(Codelen)) < 2 Then Codelen = "0" & Codelen
                    issasyi = Mid(cat_element, 1, mainlen - 1) & Codelen & Mid(cat_element, mainlen + 2)
                    mainrow = modFunction.searchforcategory(msfgMain, issasyi, 0, 0, "")
                End If
                ' Walks the consecutive rows carrying exactly this category and stops at the first
                ' row with a different one.
                Do Until mainrow > msfgMain.Rows - 1
                    If Trim(msfgMain.TextMatrix(mainrow, 14)) = issasyi Then
                        dest_catrow = mainrow
                        ' A name already written as "SW+n" means the subwindow exists, so n is
                        ' returned directly.
                        If InStr(1, msfgMain.TextMatrix(mainrow, 17), "+") > 0 Then
                            If UCase(Trim(Mid(msfgMain.TextMatrix(mainrow, 17), 1, InStr(1, msfgMain.TextMatrix(mainrow, 17), "+") - 1))) = UCase(Trim(DestSW)) Then
                                '** For the case where there is a SW1+subwindow in the scripts
                                GetDestSWindpos_YRCH = CShort(Mid(msfgMain.TextMatrix(mainrow, 17), InStr(1, msfgMain.TextMatrix(mainrow, 17), "+") + 1))
                                Exit Function
                            End If
                        Else
                            If UCase(Trim(msfgMain.TextMatrix(mainrow, 17))) = UCase(Trim(DestSW)) Then
                                ' A bare name means the subwindow is not yet created. After
                                ' create_subwindow_yrch, if column 17 holds "+n" then n is
                                ' returned; otherwise the walk ends and 0 is returned.
                                create_subwindow_yrch(msfgMain, UCase(Trim(DestSW)), mainrow, False, 0, False)
                                If InStr(1, msfgMain.TextMatrix(mainrow, 17), "+") > 0 Then
                                    '** For the case where there is a SW1+subwindow in the scripts
                                    GetDestSWindpos_YRCH = CShort(Mid(msfgMain.TextMatrix(mainrow, 17), InStr(1, msfgMain.TextMatrix(mainrow, 17), "+") + 1))
                                    Exit Function
                                End If
                                Exit Do
                            End If
                        End If
                    Else
                        Exit Do
                    End If
                    mainrow = mainrow + 1
                Loop
            Else
                ' A result of 0 from searchforindex is treated as no match, so row 0 is never used
                ' as a destination on this path.
                mainrow = modFunction.searchforindex(msfgMain, issasyi, 0, 0, False, 0, "")
                If mainrow <> 0 Then
                    dest_catrow = mainrow
                    If InStr(1, msfgMain.TextMatrix(mainrow, 17), "+") > 0 Then
                        If UCase(Trim(Mid(msfgMain.TextMatrix(mainrow, 17), 1, InStr(1, msfgMain.TextMatrix(mainrow, 17), "+") - 1))) = UCase(Trim(DestSW)) Then
                            '** For the case where there is a SW1+subwindow in the scripts
                            GetDestSWindpos_YRCH = CShort(Mid(msfgMain.TextMatrix(mainrow, 17), InStr(1, msfgMain.TextMatrix(mainrow, 17), "+") + 1))
                            Exit Function
                        End If
                    Else
                        If UCase(Trim(msfgMain.TextMatrix(mainrow, 17))) = UCase(Trim(DestSW)) Then
                            create_subwindow_yrch(msfgMain, UCase(Trim(DestSW)), mainrow, False, 0, False)
                            If InStr(1, msfgMain.TextMatrix(mainrow, 17), "+") > 0 Then
                                '** For the case where there is a SW1+subwindow in the scripts
                                GetDestSWindpos_YRCH = CShort(Mid(msfgMain.TextMatrix(mainrow, 17), InStr(1, msfgMain.TextMatrix(mainrow, 17), "+") + 1))
                                Exit Function
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Exit Function
ErrPart:
        ' On error the return value stays as last set, which is 0 unless a CShort above had
        ' already succeeded.
        msglog(Err.Description & Space(10) & "GetDestSWindpos_YRCH", False, True)
        Exit Function
    End Function
	
    ''' <summary>
    ''' Appends every matching field of the current form to msfgDest, one field name at a time, in
    ''' index order. Nothing is added when the first query returns no rows.
    ''' </summary>
    Public Sub loadform1_yrch(ByRef msfgDest As AxwingridCAERPV1.Axwingrid)
        Dim synterms_okay As Boolean
        On Error GoTo ErrPart
        Dim rs1, rs2 As New ADODB.Recordset
        Dim synterms As String
		Dim val1, t_r_table_name As String

        val1 = ""
        synterms = ""
        ' frmforms_table_get supplies the table name and reports through synterms_okay whether the
        ' status filter applies.
        t_r_table_name = frmforms_table_get("DATA", synterms_okay)
        rs1.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        If ref_table_name = "" Then
            If synterms_okay Then
                ' Keeps rows whose status, wrapped in encrypted commas, contains the encrypted
                ' ",CurStatus_Char," token, plus rows whose status equals the encrypted "-", is
                ' blank or is null.
                synterms = "(instr(1,'" & Encrypt(",", 0) & "'+status+'" & Encrypt(",", 0) & "','" & Encrypt("," & CurStatus_Char & ",", 0) & "',1)>0 or trim(status)='" & Encrypt("-", 0) & "' or trim(status)='' or isnull(status)=true)"
                rs1.Open("select fieldname from " & t_r_table_name & " where " & synterms & " order by index", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Else
                rs1.Open("select fieldname from " & t_r_table_name & " order by index", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            End If
        Else
            ' With ref_table_name set, rows are chosen instead by their forms column containing
            ' the encrypted form name, taken from its fifth character on and wrapped in commas.
            rs1.Open("select fieldname from " & t_r_table_name & " where instr(1,forms,'" & Encrypt("," & Mid(frmforms_form_name, 5) & ",", 0) & "')>0 order by index", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        End If
        ' An empty result is logged only when ay_First_part is 2024 or more; both recordsets are
        ' then released.
        If (rs1.EOF) Or (rs1.BOF) Then
            If ay_First_part >= 2024 Then
                SpecialErrorMsgLog("loadform1_yrch1 If rsdis.EOF = True Or rsdis.BOF = True Then", "loadform1_yrch1", "tabl_name=" & t_r_table_name & ",frmforms_form_name=" & frmforms_form_name & ",ref_table_name=" & ref_table_name & ",CurStatus_Char=" & CurStatus_Char, Nothing, True, False, False, False, -1)
            End If
            rs1.Close()
            rs1 = Nothing
            rs2 = Nothing
            Exit Sub
        End If
        rs1.MoveFirst()
        rs2.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Do While (rs1.EOF = False)
            If IsDBNull(rs1.Fields("fieldname").Value) = False Then
                If Trim(rs1.Fields("fieldname").Value) <> "" Then
                    If IsDBNull(rs1.Fields("fieldname").Value) = False Then
                        ' val1 holds the previous name, so a name repeated on consecutive rows is
                        ' loaded once. Because rows are ordered by index, a name that reappears
                        ' later is loaded again.
                        If val1 <> Trim(rs1.Fields("fieldname").Value) Then
                            val1 = Trim(rs1.Fields("fieldname").Value)
                            If ref_table_name = "" Then
                                If synterms_okay Then
                                    ' Each branch repeats the first query's filter so that only
                                    ' rows that passed it are fetched. Quotes in the name are
                                    ' doubled for the SQL literal.
                                    rs2.Open("select * from " & t_r_table_name & " where fieldname='" & Replace(val1, "'", "''") & "' and " & synterms, ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                                Else
                                    rs2.Open("select * from " & t_r_table_name & " where fieldname='" & Replace(val1, "'", "''") & "'", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                                End If
                            Else
                                rs2.Open("select * from " & t_r_table_name & " where fieldname='" & Replace(val1, "'", "''") & "' and instr(1,forms,'" & Encrypt("," & Mid(frmforms_form_name, 5) & ",", 0) & "')>0", ConOtherAY, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                            End If
                            If rs2.EOF = False Then
                                ' Sorted client-side by index, so the grid rows for this field
                                ' follow index order.
                                rs2.Sort = "index asc"
                                rs2.MoveFirst()
                                subformdetails_form1_yrch(msfgDest, rs2, val1)
                            Else
                                If ay_First_part >= 2024 Then
                                    SpecialErrorMsgLog("loadform1_yrch2  If rsnew.EOF = False Then", "loadform1_yrch", "tabl_name=" & t_r_table_name & ",keyval=" & val1 & ",frmforms_form_name=" & frmforms_form_name & ",ref_table_name=" & ref_table_name, Nothing, True, False, False, False, -1)
                                End If
                            End If
                            ' Closed on every pass so that rs2 can be reopened for the next name.
                            rs2.Close()
                        End If
                    End If
                End If

            End If
            rs1.MoveNext()

        Loop
        If rs2.State = ADODB.ObjectStateEnum.adStateOpen Then rs2.Close()
        rs2 = Nothing
        rs1.Close()
        rs1 = Nothing
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "loadform1_yrch", False, True)
        ' On error, both recordsets are closed through close_recordsetcommon.
        close_recordsetcommon(rs2, 0, 0, True)
        close_recordsetcommon(rs1, 0, 0, True)
        Exit Sub
    End Sub
	
    ''' <summary>
    ''' Fills the shared MDIItax.MSFGforms grid from the recordset, stamps keyval into row 0 column
    ''' 16, and appends the rows to MSFGYRCH. The copy step clears MSFGforms afterwards, leaving it
    ''' empty for the next field.
    ''' </summary>
    Private Sub subformdetails_form1_yrch(ByRef MSFGYRCH As AxwingridCAERPV1.Axwingrid, ByVal rs1 As ADODB.Recordset, ByRef keyval As String)
        On Error GoTo ErrPart
        subformdetails(MDIItax.MSFGforms, rs1, 1, True, False, False, False)
        MDIItax.MSFGforms.TextMatrix(0, 16) = keyval
        dummyGridToMainGrid_frm1YRCH(MSFGYRCH, MDIItax.MSFGforms)
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & " subformdetails_form1_yrch", False, True)
        Exit Sub
    End Sub
	
    ''' <summary>
    ''' Copies every dummy row into msfgMain. Without strFirstColValue, rows are appended at the
    ''' end. With it, column 0 of each row is set to that value, and the rows are inserted after the
    ''' last main row whose column 16 equals the dummy's row 0 column 16, or at row 0 when no row
    ''' matches.
    ''' </summary>
    Private Sub dummyGridToMainGrid_frm1YRCH(ByRef msfgMain As AxwingridCAERPV1.Axwingrid, ByRef MSFGdummy As AxwingridCAERPV1.Axwingrid, Optional ByRef strFirstColValue As String = "")
        'transfers from dummy grid ton main MSFG
        On Error GoTo ErrPart
        Dim mainrw, i, mainEndrw As Integer
        '** since mainrw has the position to get the last row
        If strFirstColValue <> "" Then
            mainrw = msfgMain.Rows - 1
            Do While mainrw >= 0
                If UCase(Trim(msfgMain.TextMatrix(mainrw, 16))) = UCase(Trim(MSFGdummy.TextMatrix(0, 16))) Then
                    mainEndrw = mainrw + 1
                    Exit Do
                End If
                mainrw = mainrw - 1
            Loop
        End If

        Dim cath_no As Integer
        Dim cols_no As Integer
        Dim cath_no_str As Integer
        cols_no = msfgMain.Cols

        For i = 0 To MSFGdummy.Rows - 1
            If strFirstColValue <> "" Then
                MSFGdummy.TextMatrix(i, 0) = strFirstColValue
            End If
            If strFirstColValue = "" Then
                msfgMain.Rows = msfgMain.Rows + 1
                mainrw = msfgMain.Rows - 1
            Else
                msfgMain.AddItem("", mainEndrw + i)
                mainrw = mainEndrw + i
            End If

            ' Each copy loop stops at the main grid's column count, so a narrower grid receives
            ' only its leading columns.
            For cath_no = 0 To 15
                If cols_no <= cath_no Then Exit For
                msfgMain.TextMatrix(mainrw, cath_no) = MSFGdummy.TextMatrix(i, cath_no)
            Next cath_no

            ' Column 16 always takes the key from dummy row 0, not from row i.
            If cols_no > 16 Then msfgMain.TextMatrix(mainrw, 16) = MSFGdummy.TextMatrix(0, 16)
            For cath_no = 17 To 21
                If cols_no <= cath_no Then Exit For
                msfgMain.TextMatrix(mainrw, cath_no) = MSFGdummy.TextMatrix(i, cath_no)
            Next cath_no
            ' Columns 22 to 34 are filled from dummy columns 36 to 48, but only when dummy column
            ' 11 or 12 contains that source column number as text; otherwise they are blanked. For
            ' example, column 22 receives column 36 when column 11 contains "36". InStr matches
            ' substrings, so "136" also selects column 36.
            For cath_no = 22 To 34

                If cols_no <= cath_no Then Exit For
                cath_no_str = CShort(CStr(cath_no + 14))
                If InStr(1, MSFGdummy.TextMatrix(i, 11), CStr(cath_no_str)) > 0 Or InStr(1, MSFGdummy.TextMatrix(i, 12), CStr(cath_no_str)) > 0 Then
                    msfgMain.TextMatrix(mainrw, cath_no) = MSFGdummy.TextMatrix(i, cath_no + 14)
                Else
                    msfgMain.TextMatrix(mainrw, cath_no) = ""
                End If

            Next cath_no
        Next i
        ' Clearing leaves the scratch grid empty for its next use.
        MSFGdummy.Clear()
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "dummyGridToMainGrid_frm1YRCH", False, True)
    End Sub
	
	''' <summary>
	''' Searches rows newStartrow to newEndrow for the first row whose column 17 names newWindName,
	''' loads that subwindow's record into MDIItax.MSFGforms, and returns True. On success, mainrw
	''' is set to that row and newArrindx is incremented. Returns False when no row matches or no
	''' active record exists, and in those cases the ByRef arguments are left unchanged.
	''' </summary>
	Private Function CreateChildwindowIfnot_Frm1YRCHnew(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef newWindName As String, ByRef mainrw As Integer, ByRef newArrindx As Integer, ByRef newStartrow As Integer, ByRef newEndrow As Integer) As Boolean

		On Error GoTo ErrPart
		Dim rsNew As ADODB.Recordset
		Dim rowctr As Integer
		For rowctr = newStartrow To newEndrow
            If UCase(Trim(msfg1.TextMatrix(rowctr, 17))) = UCase(Trim(newWindName)) Then
                rsNew = New ADODB.Recordset
                rsNew.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' The record's fieldname, after ucase and trim, is compared with newWindName
                ' exactly as passed, and its status must contain the encrypted CurStatus_Char.
                ' This query runs on con, not on ConOtherAY.
                rsNew.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(newWindName, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                If rsNew.EOF And rsNew.BOF Then
                    rsNew.Close()
                    rsNew = Nothing
                    Exit Function
                End If
                newArrindx = newArrindx + 1
                ' The loaded rows are tagged with a saved batch number, the imported flag "Y", the
                ' subwindow name, and column 16 copied from the matching row. They stay in
                ' MSFGforms; nothing is copied into msfg1 here.
                subformdetails(MDIItax.MSFGforms, rsNew, 1, True, False, False, False)
                Subwindow_SaveBatchNumber(MDIItax.MSFGforms, False, False)
                subwindow_save_imported_char(MDIItax.MSFGforms, "Y")
                write_sw_name_in_grid(MDIItax.MSFGforms, newWindName)
                MDIItax.MSFGforms.TextMatrix(0, 16) = msfg1.TextMatrix(rowctr, 16)
                CreateChildwindowIfnot_Frm1YRCHnew = True
                mainrw = rowctr
                close_recordsetcommon(rsNew, 0, 0, True)
                ' Only the first matching row is handled.
                Exit For
            End If
        Next rowctr
        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "CreateChildwindowIfnot_Frm1YRCH", False, True)
        close_recordsetcommon(rsNew, 0, 0, True)
    End Function

End Module
