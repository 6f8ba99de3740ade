' Converts an older saved return to the current layout during a minor version upgrade.
' frm1_versionminorconversion reads the applicable FRM rules from ver_mc and rebuilds the
' MDIItax.MSFGYRCH grid from frmmain.msfgfocus. processformula_ForVersionConvertion recalculates
' two rows of a WTX subwindow grid when the upgrade history ends in 359. create_dummy_sw builds
' hidden frmSal1 subwindow forms in a caller-owned array and carries the source subwindow's batch
' data over to them. dummy_sub_created_chk finds an existing dummy form in that array by its
' caption, so a caller can reuse one instead of creating another.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Runtime.InteropServices
Partial Module modFunction

    ''' <summary>
    ''' Runs only when the last "/"-separated token in cell (1,31) is "359". It scans the grid
    ''' upward from the last row to row 20. The first row whose column 17 holds a WTX "name+index"
    ''' entry gets two of its rows recalculated, and then the scan stops. Errors, such as a
    ''' non-numeric index after "+", are logged rather than raised.
    ''' </summary>
    Private Sub processformula_ForVersionConvertion()
        On Error GoTo ErrHand

        Dim ProcessImp_Formula As String
        Dim strvalue() As String
        Dim u As Integer
        Dim retval As Integer
        Dim indexno As Integer

        If Trim(frmmain.msfg1.TextMatrix(1, 31)) <> "" Then
            strvalue = Split(Trim(frmmain.msfg1.TextMatrix(1, 31)), "/")
            If Trim(frmmain.msfg1.TextMatrix(1, 31)) = "" Then
                u = -1
            Else
                u = UBound(strvalue)
            End If

            ' With "12/200/359", u is 2 and strvalue(2) is "359".
            If strvalue(u) = "359" Then 'new row added
                For retval = frmmain.msfg1.Rows - 1 To 20 Step -1
                    If InStr(1, frmmain.msfg1.TextMatrix(retval, 17), "+", CompareMethod.Binary) > 0 Then
                        ' Text before the first "+" is the formula name. For "WTX+3", that is
                        ' "WTX", and the index on the next line is 3, so frmmain.MSFGsw(3) is
                        ' used.
                        ProcessImp_Formula = Mid$(frmmain.msfg1.TextMatrix(retval, 17), 1, InStr(1, frmmain.msfg1.TextMatrix(retval, 17), "+", CompareMethod.Binary) - 1)
                        indexno = CShort(Mid$(frmmain.msfg1.TextMatrix(retval, 17), InStr(1, frmmain.msfg1.TextMatrix(retval, 17), "+") + 1))
                        If UCase(Trim(ProcessImp_Formula)) = "WTX" Then
                            ' Each row is found by its code in the subwindow grid and passed to
                            ' processformula. The row for 1.05.00.00.00.00 is recalculated before
                            ' the row for 1.16.01.15.00.00.
                            Dim i As Integer = searchforindex(frmmain.MSFGsw(indexno), "1.05.00.00.00.00", 0, 0, False, 0, "")
                            processformula(frmmain.MSFGsw(indexno), i, False, False, False, False, False, False, "", 0)
                            i = searchforindex(frmmain.MSFGsw(indexno), "1.16.01.15.00.00", 0, 0, False, 0, "")
                            processformula(frmmain.MSFGsw(indexno), i, False, False, False, False, False, False, "", 0)
                            Exit Sub
                        End If
                    End If
                Next
            End If
        End If

        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "processformula_ForVersionConvertion", False, True)
    End Sub
    ''' <summary>
    ''' Fills MDIItax.MSFGYRCH from frmmain.msfgfocus. If no rule applies, the grid becomes a plain
    ''' copy. Otherwise the FRM1 rules may first write converted rows, and the full source grid is
    ''' then appended after them. versionopenflag stays True for the whole run and is cleared on
    ''' every exit path, including errors.
    ''' </summary>
    Public Sub frm1_versionminorconversion(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal fversion As String)
        Dim i, k, l As Integer
        On Error GoTo ErrHand
        Dim deletecolflag As Boolean
        Dim currow As Integer
        Dim sqlwindow, winname As String
        Dim jj As Integer
        Dim sqlstr As String
        Dim RR1 As New ADODB.Recordset
        Dim s As Integer

        ' The comparison is a string comparison, so versions are ordered character by character,
        ' not numerically.
        If fversion < "3.0.4" Then
            chk_form1_ver_and_add_requirements(frmmain.msfgfocus, "")
        End If

        sqlwindow = Mid$(frmmain.txtname(2).Text, 3, 2) & Mid$(frmmain.txtname(2).Text, 8, 2)

        With RR1
            ' Selects the FRM windows whose rules apply to this file version. A rule applies when
            ' its fileversion is at or above fversion or is "-", when its status does not contain
            ' the current status character, and when its exeversion is blank, "-" or no higher
            ' than fversion. Quotes in fversion are doubled before it goes into the SQL.
            .Open("select distinct windowname from ver_mc where " & _
                            "(fileversion>='" & Replace(fversion, "'", "''") & "' or fileversion='-') and " & _
                            "(instr(1,ucase(status),'" & CurStatus_Char & "')=0 or isnull(status)=true) and " & _
                            "mid(ucase(trim(windowname)),1,3)='FRM' and " & _
                            "(isnull(exeversion)=true or trim(exeversion)='' or trim(exeversion)='-' or " & _
                            "(isnull(exeversion)=false and trim(exeversion)<>'' and trim(exeversion)<>'-' and " & _
                            "trim(exeversion)<='" & Replace(fversion, "'", "''") & "'))", ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, -1)
            versionopenflag = True
            ' The selection is saved here and restored just before the normal exit.
            currow = rowsel
            i = colsel
            If .EOF = True Or .BOF = True Then
                ' Rows are set to 0 first so that no old content survives before the grid is
                ' resized to match msfgfocus.
                MDIItax.MSFGYRCH.Rows = 0
                MDIItax.MSFGYRCH.Cols = frmmain.msfgfocus.Cols
                MDIItax.MSFGYRCH.Rows = frmmain.msfgfocus.Rows
                For currow = 0 To frmmain.msfgfocus.Rows - 1
                    For i = 0 To frmmain.msfgfocus.Cols - 1
                        MDIItax.MSFGYRCH.TextMatrix(currow, i) = frmmain.msfgfocus.TextMatrix(currow, i)
                    Next
                Next
                versionopenflag = False
                close_recordsetcommon(RR1, 0, 0, True)
                Exit Sub
            End If
            ' These seven names are passed, together with the query, to form1_type_forms_yrch.
            Dim cl As New Collection
            cl.Add("windowname")
            cl.Add("row")
            cl.Add("column")
            cl.Add("newwindow")
            cl.Add("newrow")
            cl.Add("newcol")
            cl.Add("listtext")
                While .EOF = False
                    deletecolflag = False
                winname = UCase(Trim(.Fields("windowname").Value))
                Select Case winname
                    Case "FRM1"
                        ' FRM1 rules are applied only when str_forms, with a leading comma added,
                        ' contains ",6,". For example, "6,7" becomes ",6,7", which matches.
                        If InStr(1, "," & str_forms, ",6,") > 0 Then
                            deletecolflag = True
                        End If
                End Select
                If deletecolflag = True Then
                    ' Sets the module-level frmforms_form_name before the helper call, so "FRM1"
                    ' becomes "FORM1".
                    frmforms_form_name = Replace(winname, "FRM", "FORM")
                    ' Fetches the rule rows for this one window under the same version and status
                    ' filters as above, ordered by ordercol.
                    sqlstr = "select * from ver_mc where ucase(trim(windowname))='" & Replace(winname, "'", "''") & _
                             "' and (fileversion>='" & Replace(fversion, "'", "''") & "' or fileversion='-') and " & _
                             "(instr(1,ucase(status),'" & CurStatus_Char & "')=0 or isnull(status)=true) and " & _
                             "(isnull(exeversion)=true or trim(exeversion)='' or trim(exeversion)='-' or " & _
                              "(isnull(exeversion)=false and trim(exeversion)<>'' and trim(exeversion)<>'-' and " & _
                              "trim(exeversion)<='" & Replace(fversion, "'", "''") & "'))" & _
                             "order by ordercol"
                    form1_type_forms_yrch(winname, l, k, sqlstr, cl, frmmain.msfgfocus, MDIItax.MSFGYRCH, False, True)
                    End If
                .MoveNext()
                End While
            cl = Nothing
            .Close()
        End With
        RR1 = Nothing

        ' l is reset to the current row count here, so any value the helper left in it is not
        ' used. The source rows are then appended below the converted ones.
        l = MDIItax.MSFGYRCH.Rows
        MDIItax.MSFGYRCH.Rows = MDIItax.MSFGYRCH.Rows + frmmain.msfgfocus.Rows
        For jj = 0 To frmmain.msfgfocus.Rows - 1
            For s = 0 To frmmain.msfgfocus.Cols - 1
                MDIItax.MSFGYRCH.TextMatrix(l, s) = frmmain.msfgfocus.TextMatrix(jj, s)
            Next
            l = l + 1
        Next
        versionopenflag = False
        rowsel = currow
        colsel = i
        Exit Sub
ErrHand:
        versionopenflag = False
        msglog(Err.Description & Space(10) & "frm1_versionminorconversion", False, True)
        close_recordsetcommon(RR1, 0, 0, True)
    End Sub
    ''' <summary>
    ''' Returns True only after a new frmSal1 has been added at dummyarrynum, which is incremented
    ''' first and then used to grow the array. If no matching subwindow definition is found, it
    ''' returns False and the array is left unchanged.
    ''' </summary>
    Private Function create_dummy_sw(ByVal strSubname As String, ByRef dummyfrm() As Object, ByRef dummyarrynum As Integer, ByRef SubArrayNo As Integer, ByRef oldSubIdentity As String) As Boolean
        On Error GoTo ErrHand_sw
        Dim strErr, batchheader, batchdetail As String
        Dim retry, RSopen As Byte
        Dim RSSW As New ADODB.Recordset
        batchheader = ""

        ' A client-side cursor is required for the Sort on "index asc" below.
        RSSW.CursorLocation = CursorLocationEnum.adUseClient
        RSopen = 1
        RSSW.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(strSubname, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, 1)
        ' RSopen is 1 only while the Open call runs. This tells the reconnect helper whether the
        ' failure happened during the open.
        RSopen = 0

        If RSSW.EOF = True And RSSW.BOF = True Then
            SpecialErrorMsgLog("Recordset is empty", "create_dummy_sw", "SUB:" & strSubname & ",SubArrNo:" & SubArrayNo & ",oldId:" & oldSubIdentity & ",dArrNum=" & dummyarrynum & ",BatchH:" & batchheader, Nothing, True, True, False, False, -1)
            RSSW.Close()
            RSSW = Nothing

            Exit Function
        End If

        If Not (RSSW.EOF = True Or RSSW.BOF = True) Then
            RSSW.Sort = "index asc"
            RSSW.MoveFirst()
        End If

        ' Takes the number before the first "\" in the decrypted subtomain field. For "12\...",
        ' totalsubwindowcolumns becomes 12.
        totalsubwindowcolumns = CInt(Val(Trim(Mid$(Trim(Encrypt(RSSW.Fields("subtomain").Value, 1)), 1, InStr(1, Trim(Encrypt(RSSW.Fields("subtomain").Value, 1)), "\") - 1))))

        dummyarrynum = dummyarrynum + 1
        ReDim Preserve dummyfrm(0 To dummyarrynum)
        IsFrmSalLoad = 0
        dummyfrm(dummyarrynum) = New frmSal1

        subformdetails(dummyfrm(dummyarrynum).msfg1, RSSW, 0, False, False, False, False)
        ' Copies the text held between the ±N± markers in the source subwindow's cell (0,20). It
        ' is re-wrapped in the same markers so the dummy grid stores it in the same form.
        batchheader = GetOrSetArgValue(frmmain.MSFGsw(SubArrayNo).TextMatrix(0, 20), "±N±", "±N±", "", False, "") '19 bytes for subwindow
        If batchheader <> "" Then
            dummyfrm(dummyarrynum).msfg1.TextMatrix(0, 20) = dummyfrm(dummyarrynum).msfg1.TextMatrix(0, 20) & "±N±" & batchheader & "±N±"
        End If

        Subwindow_SaveBatchNumber(dummyfrm(dummyarrynum).msfg1, True, True)
        write_sw_name_in_grid(dummyfrm(dummyarrynum).msfg1, strSubname)

        ' Imported characters, held between the ±P± markers, are copied only when they contain
        ' non-blank text.
        batchdetail = GetOrSetArgValue(frmmain.MSFGsw(SubArrayNo).TextMatrix(0, 20), "±P±", "±P±", "", False, "")
        If Trim(batchdetail) <> "" Then
            subwindow_save_imported_char(dummyfrm(dummyarrynum).msfg1, Trim(batchdetail))
        End If

        ' The caption is the key that dummy_sub_created_chk matches on.
        dummyfrm(dummyarrynum).lblCaption.text = (UCase(Trim(oldSubIdentity)))
        create_dummy_sw = True
        If RSSW.State = ObjectStateEnum.adStateOpen Then
            RSSW.Close()
        End If
        RSSW = Nothing
        Exit Function
ErrHand_sw:
        strErr = Err.Description
        SpecialErrorMsgLog(strErr, "create_dummy_sw", "SUB:" & strSubname & ",SubArrNo:" & SubArrayNo & ",oldId:" & oldSubIdentity & ",dArrNum=" & dummyarrynum & ",BatchH:" & batchheader & ",RSopen=" & RSopen & ",Retry=" & retry, Nothing, True, True, False, False, -1)
        ' If the connection can be reopened, Resume runs the failing statement again. The retry
        ' counter is passed by reference to the reconnect helper.
        If close_and_open_con_again("create_dummy_sw", strErr, RSopen, retry, con, True, True, True, "") Then
            Resume
        End If
        close_recordsetcommon(RSSW, 0, 0, True)
    End Function
    ''' <summary>
    ''' Returns the array slot, starting at 1, of the dummy form whose caption matches strSubname,
    ''' ignoring case and surrounding spaces. It returns 0 when there is no match or the array is
    ''' empty. strSubname is passed by reference and is itself trimmed and upper-cased. On an error,
    ''' ErrWhileMinorVerConv is set to 1 so the caller can detect that the conversion failed.
    ''' </summary>
    Private Function dummy_sub_created_chk(ByRef strSubname As String, ByRef dummyfrm() As Object, ByRef dummyarrynum As Integer, Optional ByRef ErrWhileMinorVerConv As Byte = 0) As Integer
        On Error GoTo ErrHand_SubCreated
        Dim retval, i As Integer
        If dummyarrynum > 0 Then
            strSubname = UCase(Trim(strSubname))
            For i = 1 To dummyarrynum
                If UCase(Trim(dummyfrm(i).lblCaption.text)) = strSubname Then
                    dummy_sub_created_chk = i
                    Exit Function
                End If
            Next
        End If
        Exit Function
ErrHand_SubCreated:
        ErrWhileMinorVerConv = 1
        SpecialErrorMsgLog(Err.Description, "dummy_sub_created_chk", "", Nothing, True, True, False, False, -1)
    End Function

End Module
