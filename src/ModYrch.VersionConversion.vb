Option Strict Off
Option Explicit On

Imports ADODB

' The minor version conversion of a client file's grids by the ver_mc rules of the year, and the
' two trial balance steps of a previous-year import.
Partial Module ModYrch

    ''' <summary>
    ''' Runs the ver_mc rules (Others_yyyy.mdb, ConOtherAY) that apply to a file of version fversion:
    ''' fileversion at least fversion or '-', status without the current status character, exeversion
    ''' blank, '-' or not above fversion, in ordercol order, the FRM windows left to
    ''' frm1_versionminorconversion; QryVersionRange (SQL from the caller) narrows the versions further.
    ''' A rule names a window (MAIN or a sub-window name), a row key (index; "*" a category of flex rows;
    ''' "E"n source-wise rows whose characters n and n+1 differ), a column and a value. With a column the
    ''' cell is set (newvalue replaces the value only where the cell holds it); without one "#D" deletes
    ''' the rows and anything else adds the missing fixed or source-wise rows and recalculates them.
    ''' NewRow/newcol copy a main cell to another place. The formulas of the changed rows run at the end.
    ''' A file that may not be changed now (CheckVcCanBeDone) keeps its version in (0,24) and is
    ''' converted when it is unlocked (ChkAndCallPendingVC passes bDoPendingVc); a conversion that ran
    ''' from (0,24) clears it. VersionCon_FileSave becomes 1 when the file changed; ErrWhileMinorVerConv
    ''' 1 when a step failed. NotUsed: no caller sets it and nothing in the code tells its use.
    ''' </summary>
    Public Sub versionminorconversion(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal fversion As String, ByRef VersionCon_FileSave As Byte, Optional ByVal bDoPendingVc As Boolean = False, Optional ByRef ErrWhileMinorVerConv As Byte = 0, Optional ByVal bVCErrCorrection As Boolean = False, Optional ByVal QryVersionRange As String = "", Optional ByVal NotUsed As Boolean = False)
        Dim rsvmc As New ADODB.Recordset
        Dim rstsecondary As New ADODB.Recordset
        Dim cmd As ADODB.Command
        Dim RSopen, retrycount As Byte
        Dim PF_Pending_MAIN As String = "", PF_Pending_SUB As String = "", s92E_pending As String = "", gstAnnual_pending As String = ""
        Dim GST_pending(99) As String
        Dim winname, Rowind, extraarg As String
        Dim pendingVer As String
        Dim runsPending As Boolean
        Dim savedrow, savedcol, i As Integer
        extraarg = ""
        On Error GoTo ErrHand

        pendingVer = Trim(msfg1.get_TextMatrix(0, 24))
        runsPending = bDoPendingVc
        If Not bDoPendingVc And Not bVCErrCorrection And PrevYearImporting = 0 Then
            If Trim(fversion) <> "" And Not CheckVcCanBeDone() Then
                If pendingVer = "" Or fversion < pendingVer Then
                    msfg1.set_TextMatrix(0, 24, fversion)
                    VersionCon_FileSave = 1
                End If
                Exit Sub
            End If
            If pendingVer <> "" Then
                runsPending = True
                If pendingVer < fversion Then fversion = pendingVer
            End If
        End If

        cmd = New ADODB.Command
        cmd.ActiveConnection = ConOtherAY
        cmd.CommandText = "select * from ver_mc where (fileversion>=? or fileversion='-') and " &
                          "(instr(1,ucase(status),?)=0 or isnull(status)=true) and mid(ucase(trim(windowname)),1,3)<>'FRM' and " &
                          "(isnull(exeversion)=true or trim(exeversion)='' or trim(exeversion)='-' or trim(exeversion)<=?)" &
                          QryVersionRange & " order by ordercol"
        cmd.Parameters.Append(cmd.CreateParameter("fv", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 255, fversion))
        cmd.Parameters.Append(cmd.CreateParameter("st", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 255, CurStatus_Char))
        cmd.Parameters.Append(cmd.CreateParameter("ev", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 255, fversion))
        rsvmc.CursorLocation = CursorLocationEnum.adUseClient
        RSopen = 1
        rsvmc.Open(cmd, , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        RSopen = 0

        versionopenflag = True
        savedrow = rowsel
        savedcol = colsel
        Do While Not rsvmc.EOF
            winname = UCase(Trim(VCField(rsvmc, "windowname")))
            Rowind = Trim(VCField(rsvmc, "row"))
            extraarg = "VARS:" & fversion & "," & winname & "," & Rowind & "," & VCField(rsvmc, "column") & ",PVC=" & CStr(bDoPendingVc) & ",QVR=" & QryVersionRange
            If Rowind <> "" Then
                If winname = "MAIN" Then
                    VC_MainWindowRule(msfg1, rsvmc, rstsecondary, Rowind, PF_Pending_MAIN, VersionCon_FileSave, ErrWhileMinorVerConv, extraarg)
                ElseIf winname <> "" And InStr(1, winname, "#") = 0 Then
                    VC_SubWindowRule(msfg1, rsvmc, winname, Rowind, fversion, bDoPendingVc, QryVersionRange, GST_pending, s92E_pending, gstAnnual_pending, PF_Pending_SUB, PF_Pending_MAIN, VersionCon_FileSave, ErrWhileMinorVerConv)
                End If
            End If
            If ErrWhileMinorVerConv = 1 Then Exit Do
            rsvmc.MoveNext()
        Loop
        If Not rsvmc Is Nothing Then close_recordsetcommon(rsvmc, 0, 0, True)
        If Not rstsecondary Is Nothing Then close_recordsetcommon(rstsecondary, 0, 0, True)

        If ErrWhileMinorVerConv = 0 Then
            For i = 0 To UBound(GST_pending)
                s92E_pending = s92E_pending & GST_pending(i)
            Next
            VC_NamedListToSub(msfg1, s92E_pending & gstAnnual_pending, PF_Pending_SUB)
            VC_ProcessPendingFormula(msfg1, PF_Pending_SUB, PF_Pending_MAIN)
            If runsPending And Trim(msfg1.get_TextMatrix(0, 24)) <> "" Then
                msfg1.set_TextMatrix(0, 24, "")
                VersionCon_FileSave = 1
            End If
        End If
        rowsel = savedrow
        colsel = savedcol
        versionopenflag = False
        Exit Sub
ErrHand:
        If RSopen = 1 Then
            If do_recordset_error_VC(Err.Description, 1, RSopen, retrycount, ErrWhileMinorVerConv, extraarg) Then Resume
        End If
        ErrWhileMinorVerConv = 1
        versionopenflag = False
        SpecialErrorMsgLog(Err.Description, "versionminorconversion", extraarg & ",RSopen=" & RSopen, Nothing, True, True, False, False, -1)
        If Not rsvmc Is Nothing Then close_recordsetcommon(rsvmc, 0, 0, True)
    End Sub

    ''' <summary>Text of a ver_mc field, "" for a null.</summary>
    Private Function VCField(ByVal rs As ADODB.Recordset, ByVal FieldName As String) As String
        Dim v As Object = rs.Fields(FieldName).Value
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        Return CStr(v)
    End Function

    ''' <summary>Adds key once to a "|"-joined pending list, as the VC_ helpers do.</summary>
    Private Sub VC_AddPending(ByRef PendingList As String, ByVal key As String)
        If Trim(key) = "" Then Exit Sub
        If InStr(1, "|" & PendingList & "|", "|" & key & "|", CompareMethod.Text) = 0 Then PendingList = PendingList & "|" & key
    End Sub

    ''' <summary>
    ''' One MAIN rule, handed to the VC_ helper for its kind of row key (see versionminorconversion).
    ''' </summary>
    Private Sub VC_MainWindowRule(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rsvmc As ADODB.Recordset, ByRef rstsecondary As ADODB.Recordset, ByVal Rowind As String, ByRef PF_Pending_MAIN As String, ByRef VersionCon_FileSave As Byte, ByRef ErrWhileMinorVerConv As Byte, ByVal extraarg As String)
        Dim colnum, val1, newvalue, args, newrow, newcol, mainind, strtemp As String
        Dim ePos, startRw, emppos, src, dst As Integer
        Dim isFlex As Boolean
        colnum = Trim(VCField(rsvmc, "column"))
        val1 = VCField(rsvmc, "value")
        newvalue = VCField(rsvmc, "newvalue")
        args = VCField(rsvmc, "Arguments")
        newrow = Trim(VCField(rsvmc, "NewRow"))
        newcol = Trim(VCField(rsvmc, "newcol"))
        ePos = InStr(1, UCase(Rowind), "E")
        isFlex = InStr(1, Rowind, "*") > 0
        strtemp = ""

        If newrow <> "" Then
            ' A main cell carried to another row/column of the main window.
            If (UCase(Trim(VCField(rsvmc, "NewWindow"))) = "" Or UCase(Trim(VCField(rsvmc, "NewWindow"))) = "MAIN") And colnum <> "" And ePos = 0 And Not isFlex Then
                If newcol = "" Then newcol = colnum
                src = searchforindex(msfg1, Rowind, 0, 1)
                dst = searchforindex(msfg1, newrow, 0, 1)
                If src > 0 And dst > 0 Then
                    msfg1.set_TextMatrix(dst, CInt(newcol), msfg1.get_TextMatrix(src, CInt(colnum)))
                    VersionCon_FileSave = 1
                    If UCase(Trim(VCField(rsvmc, "PFAfterVC"))) <> "NO" Then VC_AddPending(PF_Pending_MAIN, msfg1.get_TextMatrix(dst, 8))
                End If
            End If
        ElseIf colnum = "" Then
            If UCase(Trim(val1)) = "#D" Then
                If ePos = 0 And isFlex Then
                    VC_Del_Flexrows__NotSrcwse_Mainwind(msfg1, ErrWhileMinorVerConv, VersionCon_FileSave, PF_Pending_MAIN, rstsecondary, rsvmc, extraarg)
                ElseIf ePos = 0 Then
                    VC_DeleteFixedRow_Mainwind(rsvmc, VersionCon_FileSave, msfg1, PF_Pending_MAIN, ErrWhileMinorVerConv)
                End If
            Else
                If ePos > 0 Then
                    If Not InsertRowMWsourcewiseVC(msfg1, Rowind, VersionCon_FileSave, True, PF_Pending_MAIN) Then ErrWhileMinorVerConv = 1
                ElseIf Not isFlex Then
                    VC_AddFixedRow_Mainwind(msfg1, Rowind, 0, rstsecondary, VersionCon_FileSave, "MAIN", rsvmc, PF_Pending_MAIN, ErrWhileMinorVerConv, extraarg)
                End If
                If ErrWhileMinorVerConv = 0 Then VC_QueueRuleRows(msfg1, rsvmc, Rowind, PF_Pending_MAIN)
            End If
        Else
            If UCase(Trim(val1)) = "#D" Then val1 = ""
            If ePos > 0 And isFlex Then
                VC_flexrw_src_main(Rowind, startRw, val1, colnum, ErrWhileMinorVerConv, newvalue, strtemp, VersionCon_FileSave, args, PF_Pending_MAIN, rsvmc)
            ElseIf ePos > 0 Then
                mainind = Mid(Rowind, 1, ePos - 1)
                emppos = CInt(Val(Mid(Rowind, ePos + 1)))
                startRw = arrindexposition(CInt(Val(Mid(mainind, 1, InStr(1, mainind, ".") - 1))))
                If startRw <> -1 Then VC_ModifyFixedRow_sourcewise_Mainwind(startRw, startRw, mainind, emppos, colnum, val1, ErrWhileMinorVerConv, VersionCon_FileSave, PF_Pending_MAIN, rstsecondary, rsvmc, extraarg, PrevYearImporting = 1, newvalue)
            ElseIf isFlex Then
                VC_flexrw_Othrthn_src_main(VersionCon_FileSave, colnum, Rowind, rsvmc, val1, PF_Pending_MAIN, ErrWhileMinorVerConv, newvalue, args)
            Else
                VC_ModifyFixedRow_Mainwind(VersionCon_FileSave, colnum, Rowind, rsvmc, 0, val1, PF_Pending_MAIN, rstsecondary, ErrWhileMinorVerConv, extraarg, newvalue, PrevYearImporting = 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Queues the main rows a rule without a column names for recalculation, unless PFAfterVC is NO:
    ''' the index row, the first row of a category, or for an "E"n key every row of the head whose
    ''' index (category with "*") differs from the key only at characters n and n+1.
    ''' </summary>
    Private Sub VC_QueueRuleRows(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rsvmc As ADODB.Recordset, ByVal Rowind As String, ByRef PF_Pending_MAIN As String)
        Dim ePos, n, r, keycol As Integer
        Dim key, cell As String
        If UCase(Trim(VCField(rsvmc, "PFAfterVC"))) = "NO" Then Exit Sub
        ePos = InStr(1, UCase(Rowind), "E")
        keycol = IIf(InStr(1, Rowind, "*") > 0, 14, 8)
        If ePos = 0 Then
            If keycol = 14 Then r = searchforcategory(msfg1, Rowind, 0, 1) Else r = searchforindex(msfg1, Rowind, 0, 1)
            If r > 0 Then VC_AddPending(PF_Pending_MAIN, msfg1.get_TextMatrix(r, keycol))
            Exit Sub
        End If
        key = Mid(Rowind, 1, ePos - 1)
        n = CInt(Val(Mid(Rowind, ePos + 1)))
        If n < 1 Or InStr(1, key, ".") = 0 Then Exit Sub
        r = arrindexposition(CInt(Val(Mid(key, 1, InStr(1, key, ".") - 1))))
        If r = -1 Then Exit Sub
        Do While r <= msfg1.Rows - 1
            If Val(Left(Trim(msfg1.get_TextMatrix(r, 8)), 1)) <> Val(Left(key, 1)) Then Exit Do
            cell = msfg1.get_TextMatrix(r, keycol)
            If Mid(cell, 1, n - 1) = Mid(key, 1, n - 1) And Mid(cell, n + 2) = Mid(key, n + 2) Then
                VC_AddPending(PF_Pending_MAIN, msfg1.get_TextMatrix(r, 8))
            End If
            r = r + 1
        Loop
    End Sub

    ''' <summary>
    ''' One rule of a sub-window: in every sub-window of that name linked from the main grid (column
    ''' 17 "name+n"), the index row (each row of a "*" category) gets the value in the column, its
    ''' IOCELL columns made inputs, and is queued (existing_Fixed_row_cellmodified_PFreqd_case) with
    ''' its main row. A rule without a column, or with NewWindow/NewRow, only queues the rows.
    ''' </summary>
    Private Sub VC_SubWindowRule(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef rsvmc As ADODB.Recordset, ByVal winname As String, ByVal Rowind As String, ByVal fversion As String, ByVal bDoPendingVc As Boolean, ByVal QryVersionRange As String, ByRef GST_pending() As String, ByRef s92E_pending As String, ByRef gstAnnual_pending As String, ByRef PF_Pending_SUB As String, ByRef PF_Pending_MAIN As String, ByRef VersionCon_FileSave As Byte, ByRef ErrWhileMinorVerConv As Byte)
        Dim colnum, val1, newvalue, args, iocells, pfreqd, cell, swname, key As String
        Dim iocols() As String = Nothing
        Dim r, p, frmarr, clmain, rw As Integer
        Dim sw As AxwingridCAERPV1.Axwingrid
        Dim isFlex As Boolean
        colnum = Trim(VCField(rsvmc, "column"))
        val1 = VCField(rsvmc, "value")
        newvalue = VCField(rsvmc, "newvalue")
        args = VCField(rsvmc, "Arguments")
        pfreqd = ""
        swname = winname
        key = Rowind
        If Trim(VCField(rsvmc, "NewRow")) <> "" And Trim(VCField(rsvmc, "NewWindow")) <> "" Then
            swname = UCase(Trim(VCField(rsvmc, "NewWindow")))
            key = Trim(VCField(rsvmc, "NewRow"))
            colnum = ""
        End If
        If UCase(Trim(val1)) = "#D" Then val1 = ""
        isFlex = InStr(1, key, "*") > 0
        For r = 20 To msfg1.Rows - 1
            cell = Trim(msfg1.get_TextMatrix(r, 17))
            p = InStr(1, cell, "+")
            If p > 0 AndAlso UCase(Trim(Mid(cell, 1, p - 1))) = swname Then
                frmarr = CInt(Val(Mid(cell, p + 1)))
                clmain = CInt(Val(Mid(msfg1.get_TextMatrix(r, 11), InStrRev(msfg1.get_TextMatrix(r, 11), ",") + 1)))
                sw = frmmain.MSFGsw(frmarr)
                If isFlex Then rw = searchforcategory(sw, key, 0, 0) Else rw = searchforindex(sw, key, 0, 0)
                Do While rw > 0
                    If colnum = "" Then
                        If UCase(Trim(VCField(rsvmc, "PFAfterVC"))) <> "NO" Then
                            VC_AddPending(PF_Pending_SUB, sw.get_TextMatrix(rw, 8) & "$" & frmarr & "$" & msfg1.get_TextMatrix(r, 8) & "$" & swname & "$" & clmain)
                            VC_AddPending(PF_Pending_MAIN, msfg1.get_TextMatrix(r, 8))
                        End If
                    Else
                        iocells = ""
                        VC_MakeInputFinal(True, rsvmc, iocells, iocols, rw, frmarr)
                        rowsel = rw
                        colsel = CInt(colnum)
                        If Not replace_newvalue_ver_mc_yrch(sw, val1, newvalue, colnum, rw, args) Then
                            If Not if_formula_get_result(sw, rw, colnum, val1, args) Then
                                sw.set_TextMatrix(rw, CInt(colnum), val1)
                                check_and_make_input(sw, args, rw, CInt(colnum))
                            End If
                        End If
                        If iocells <> "" Then VC_MakeInputFinal(False, rsvmc, iocells, iocols, rw, frmarr)
                        VersionCon_FileSave = 1
                        existing_Fixed_row_cellmodified_PFreqd_case(rsvmc, pfreqd, swname, r, GST_pending, msfg1, "", rw, frmarr, colnum, s92E_pending, gstAnnual_pending, PF_Pending_SUB, PF_Pending_MAIN, swname, clmain, ErrWhileMinorVerConv, fversion, Rowind, 0, bDoPendingVc, QryVersionRange, True)
                        If ErrWhileMinorVerConv = 1 Then Exit Sub
                    End If
                    If Not isFlex Then Exit Do
                    rw = rw + 1
                    If rw > sw.Rows - 1 OrElse Trim(sw.get_TextMatrix(rw, 14)) <> key Then Exit Do
                Loop
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns "name,key|" entries (the GST, 92E and GST annual lists) into PF_Pending_SUB entries
    ''' "key$n$mainindex$name$column" for every sub-window of that name linked from the main grid.
    ''' </summary>
    Private Sub VC_NamedListToSub(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal NamedList As String, ByRef PF_Pending_SUB As String)
        Dim entry, cell As String
        Dim r, p As Integer
        For Each entry In Split(NamedList, "|")
            If InStr(1, entry, ",") > 1 Then
                For r = 20 To msfg1.Rows - 1
                    cell = Trim(msfg1.get_TextMatrix(r, 17))
                    p = InStr(1, cell, "+")
                    If p > 0 AndAlso UCase(Trim(Mid(cell, 1, p - 1))) = UCase(Trim(Mid(entry, 1, InStr(1, entry, ",") - 1))) Then
                        VC_AddPending(PF_Pending_SUB, Mid(entry, InStr(1, entry, ",") + 1) & "$" & CInt(Val(Mid(cell, p + 1))) & "$" & msfg1.get_TextMatrix(r, 8) & "$" & Mid(cell, 1, p - 1) & "$" & CInt(Val(Mid(msfg1.get_TextMatrix(r, 11), InStrRev(msfg1.get_TextMatrix(r, 11), ",") + 1))))
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' The pending formula processing: each PF_Pending_SUB row ("key$n$mainindex$window$column") is
    ''' recalculated in sub-window n with its main row selected, each such sub-window is carried to its
    ''' main row (subwindowtomain), then each PF_Pending_MAIN entry (an index, or a "*" category) is
    ''' recalculated in the main grid.
    ''' </summary>
    Private Sub VC_ProcessPendingFormula(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal PF_Pending_SUB As String, ByVal PF_Pending_MAIN As String)
        Dim entry, done As String
        Dim part() As String
        Dim frmarr, mainrow, cl, rw, oldrowmain, oldcolmain As Integer
        done = ""
        Processformula_calledproc = "versionminorconversion"
        For Each entry In Split(PF_Pending_SUB, "|")
            part = Split(entry, "$")
            If UBound(part) >= 4 Then
                frmarr = CInt(Val(part(1)))
                mainrow = searchforindex(msfg1, part(2), 0, 1)
                cl = CInt(Val(part(4)))
                If InStr(1, part(0), "*") > 0 Then rw = searchforcategory(frmmain.MSFGsw(frmarr), part(0), 0, 0) Else rw = searchforindex(frmmain.MSFGsw(frmarr), part(0), 0, 0)
                If rw > 0 And mainrow > 0 Then
                    oldrowmain = rowselmain
                    oldcolmain = colselmain
                    rowselmain = mainrow
                    colselmain = cl
                    rowsel = rw
                    processformula(frmmain.MSFGsw(frmarr), rw)
                    rowselmain = oldrowmain
                    colselmain = oldcolmain
                    VC_AddPending(done, frmarr & "," & mainrow & "," & cl)
                End If
            End If
        Next
        For Each entry In Split(done, "|")
            part = Split(entry, ",")
            If UBound(part) = 2 Then
                rowsel = CInt(part(1))
                colsel = CInt(part(2))
                subwindowtomain(msfg1, frmmain.MSFGsw(CInt(part(0))), CInt(part(1)), CInt(part(2)), False, 0)
            End If
        Next
        For Each entry In Split(PF_Pending_MAIN, "|")
            If Trim(entry) <> "" Then
                If InStr(1, entry, "*") > 0 Then rw = searchforcategory(msfg1, entry, 0, 1) Else rw = searchforindex(msfg1, entry, 0, 1)
                If rw > 0 Then
                    rowsel = rw
                    processformula(msfg1, rw)
                End If
            End If
        Next
        Processformula_calledproc = ""
    End Sub

    ''' <summary>
    ''' Carries the narration of each row of the imported previous-year trial balance (the #NARRTEXT$
    ''' and #NARROPT$ tokens of its TRLBAL row in msfgfocus, file column 22) into column 21 of the
    ''' same row of GrdTrBalMain(0), from row 8, where RestoreArgColFromGrdTrialBalMain and
    ''' RestoreNarrationForNonNormalIndex take it when this year's trial balance is imported. The rows
    ''' were copied in order from the first TRLBAL row.
    ''' </summary>
    Public Sub TBImportNarration()
        Dim SrcRow, r As Integer
        Dim NarrText, NarrOpt, ArgStr As String
        On Error GoTo ErrHand
        For SrcRow = 0 To frmmain.msfgfocus.Rows - 1
            If UCase(Trim(frmmain.msfgfocus.get_TextMatrix(SrcRow, 0))) = "TRLBAL" Then Exit For
        Next
        If frmmain.msfgfocus.Cols < 23 Or MDIItax.GrdTrBalMain(0).Cols < 22 Then Exit Sub
        For r = 8 To MDIItax.GrdTrBalMain(0).Rows - 1
            If SrcRow + r > frmmain.msfgfocus.Rows - 1 Then Exit For
            If UCase(Trim(frmmain.msfgfocus.get_TextMatrix(SrcRow + r, 0))) <> "TRLBAL" Then Exit For
            NarrText = getArgColVal(NARRTEXT, frmmain.msfgfocus.get_TextMatrix(SrcRow + r, 22))
            NarrOpt = getArgColVal(NARROPT, frmmain.msfgfocus.get_TextMatrix(SrcRow + r, 22))
            If Trim(NarrText) <> "" Then
                ArgStr = MDIItax.GrdTrBalMain(0).get_TextMatrix(r, 21)
                ArgStr = Replace(ArgStr, "#NARRTEXT$" & getArgColVal(NARRTEXT, ArgStr) & "|", "", 1, -1, CompareMethod.Text)
                ArgStr = Replace(ArgStr, "#NARROPT$" & getArgColVal(NARROPT, ArgStr) & "|", "", 1, -1, CompareMethod.Text)
                ArgStr = ArgStr & "#NARRTEXT$" & NarrText & "|"
                If Trim(NarrOpt) <> "" Then ArgStr = ArgStr & "#NARROPT$" & NarrOpt & "|"
                MDIItax.GrdTrBalMain(0).set_TextMatrix(r, 21, ArgStr)
            End If
        Next
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "TBImportNarration", False, True)
    End Sub

    ''' <summary>
    ''' Gives the ledgers of the imported previous-year trial balance (GrdTrBalMain(0), from row 8)
    ''' this year's ITR index: each side of a row's link ("Dr | Cr" pair in column 10 with its indexes
    ''' in column 15, as UpdateTBGrd writes them) whose index is blank, or no longer belongs to a
    ''' linkable row of this year's map tree with that description, takes the index of the tree row
    ''' that carries the description. Sides found nowhere stay as they are (the default mapping maps
    ''' blank ones when the trial balance is opened). The tree is frmTBMap's, loaded for this call
    ''' when the trial balance has not loaded it. fversion is not needed: the tree is the same for
    ''' every file version.
    ''' </summary>
    Public Sub LoadNewITRIndexForTBVersionConv(ByVal fversion As String)
        Dim tree As AxwingridCAERPV1.Axwingrid
        Dim LoadedHere As Boolean
        Dim r, side, t, codeCol, descCol, mapDescCol, flagCol As Integer
        Dim descs(), codes() As String
        Dim desc As String
        Dim found As Integer
        Dim isPair As Boolean
        On Error GoTo ErrHand
        If MDIItax.GrdTrBalMain(0).Rows <= 8 Then Exit Sub
        If IsfrmTBMapLoad = 0 Then
            frmTBMap.form_load_manual()
            LoadedHere = True
        End If
        tree = frmTBMap.MSFgTree
        If tree.Rows > 2 Then
            codeCol = CInt(Val(tree.get_TextMatrix(1, 6)))
            descCol = CInt(Val(tree.get_TextMatrix(1, 7)))
            mapDescCol = CInt(Val(tree.get_TextMatrix(1, 13)))
            flagCol = CInt(Val(tree.get_TextMatrix(1, 11)))
            With MDIItax.GrdTrBalMain(0)
                For r = 8 To .Rows - 1
                    If Trim(.get_TextMatrix(r, 10)) <> "" Then
                        isPair = InStr(1, .get_TextMatrix(r, 10), " | ") > 0
                        descs = Split(.get_TextMatrix(r, 10), " | ")
                        codes = Split(.get_TextMatrix(r, 15), " | ")
                        ReDim Preserve descs(1)
                        ReDim Preserve codes(1)
                        For side = 0 To 1
                            desc = UCase(Trim(descs(side)))
                            If desc <> "" Then
                                found = -1
                                For t = 2 To tree.Rows - 1
                                    If (UCase(Trim(tree.get_TextMatrix(t, descCol))) = desc Or UCase(Trim(tree.get_TextMatrix(t, mapDescCol))) = desc) And
                                       (Trim(tree.get_TextMatrix(t, 11)) <> "" And Trim(tree.get_TextMatrix(t, 11)) <> "-" And Trim(tree.get_TextMatrix(t, flagCol)) = "Y" Or InStr(1, Trim(tree.get_TextMatrix(t, flagCol)), "F/") = 1) Then
                                        If found = -1 Then found = t
                                        If Trim(tree.get_TextMatrix(t, codeCol)) = Trim(codes(side)) Then found = t : Exit For
                                    End If
                                Next
                                If found <> -1 Then codes(side) = Trim(tree.get_TextMatrix(found, codeCol))
                            End If
                        Next
                        If isPair Then .set_TextMatrix(r, 15, codes(0) & " | " & codes(1)) Else .set_TextMatrix(r, 15, codes(0))
                    End If
                Next
            End With
        End If
        If LoadedHere Then
            IsfrmTBMapLoad = 0
            Unset_loadedformslist(frmTBMap.Name)
            frmTBMap.Dispose()
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "LoadNewITRIndexForTBVersionConv", False, True)
    End Sub

End Module
