' Opens a sub-window for the main grid row that is currently selected and fills it from an import
' file. It also decides whether a sub-window row passes its stored condition. The loader reads the
' sub-window layout from the subwindow table and builds it on a hidden form, frmSal1 or frmfbt. It
' copies that form's grid into a newly loaded MSFGsw control-array element, closes the form, and
' then loads file inputs into the copy and writes the results back to the main row. It depends on
' shared globals (rowsel, colsel, frmArrayIndex, specialFBT_flag, frow), so the calls must run in
' this order on the UI thread.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Data
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Resources.ResourceManager
Imports System.Reflection

Partial Module ModYrch

    ''' <summary>
    ''' Works on row rowsel of msfg1. Column 17 holds the sub-window field name, column 1 the
    ''' caption, and columns 8 and 27 the GST month data. The con connection is used for the layout
    ''' and list queries, and ConnYrCh is passed only to getinputsfromfileyrch. If a reconnect
    ''' fails, errproc_exit is set to True so the caller can stop.
    ''' </summary>
    Public Sub gotosubwindowwhileopen(ByRef ConnYrCh As ADODB.Connection, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal filename As String, ByVal strsubwindowname As String, ByRef yrcharrindexposition() As Integer, Optional ByRef aychange As Boolean = False, Optional ByRef errproc_exit As Boolean = False)
        Dim close_the_con_rcnt As Byte
        Dim close_the_con_flag As Byte
        On Error GoTo errproc
        Dim c As Integer
        Dim msg As String
        Dim curfieldname As String
        Dim obj As Object
        Dim VarGSTR_mnth As String
        Dim specialFBT_flag_old As Byte
        ' The old flag is kept so that both the normal exit and errproc can restore it after the
        ' frmfbt branch sets it to 1.
        specialFBT_flag_old = specialFBT_flag
        Dim RsSubFieldName As New ADODB.Recordset

        RsSubFieldName.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' curfieldname is read before column 17 gets the "+index" suffix, so the list-item query
        ' below still matches on the bare field name.
        curfieldname = Trim(Mid(Trim(msfg1.TextMatrix(rowsel, 17)), 1))
        ' rowselmain and colselmain keep the current main-grid position for the code that runs
        ' later.
        rowselmain = rowsel
        colselmain = colsel
        Dim r As Integer
        Dim curfieldnametmp As String
        curfieldnametmp = Trim(msfg1.TextMatrix(rowsel, 17))

        If RsSubFieldName.State = ADODB.ObjectStateEnum.adStateOpen Then
            RsSubFieldName.Close()
        End If
        'FILL THE SUBWINDOW


        If GST_Software = 1 Then
            ' The month filter is applied only when the row's column 27 carries one of the GST
            ' month tokens. Otherwise the query matches on field name and status alone.
            If InStr(1, frmmain.msfg1.TextMatrix(rowselmain, 27), "$%GST_MNTH$%", vbTextCompare) > 0 Or _
                InStr(1, frmmain.msfg1.TextMatrix(rowselmain, 27), "$%GST_MNTH_ANNUAL$%", vbTextCompare) > 0 Then
                ' The matching month is wrapped in commas before encryption. This lets InStr find
                ' a whole month entry inside the stored comma list rather than a partial match.
                VarGSTR_mnth = GetGSTRmonthFromIndex(frmmain.msfg1.TextMatrix(rowselmain, 8), frmmain.msfg1.TextMatrix(rowselmain, 27))

                ' Each Open is bracketed by set_var_forcon_reopen(True/False). If the query fails
                ' in between, errproc finds close_the_con_flag = 1 and can reconnect and retry.
                set_var_forcon_reopen(True, close_the_con_flag, close_the_con_rcnt, 0, 0)

                ' A stored Month that is blank, Null or the encrypted "-" applies to every month.
                RsSubFieldName.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(curfieldnametmp, "'", "''") & "' and instr(1,status," & "'" & Encrypt(CurStatus_Char, 0) & "')>0 " & " and (instr(1, Month," & "'" & Encrypt("," & VarGSTR_mnth & ",", 0) & "')>0 or trim(Month)=" & "''" & " or isnull(Month)=True or " & "trim(Month)='" & Encrypt("-", 0) & "' )", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)

                set_var_forcon_reopen(False, close_the_con_flag, close_the_con_rcnt, 0, 0)
            Else
                set_var_forcon_reopen(True, close_the_con_flag, close_the_con_rcnt, 0, 0)

                RsSubFieldName.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(curfieldnametmp, "'", "''") & "' and instr(1,status," & "'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)

                set_var_forcon_reopen(False, close_the_con_flag, close_the_con_rcnt, 0, 0)
            End If
        Else
            set_var_forcon_reopen(True, close_the_con_flag, close_the_con_rcnt, 0, 0)

            RsSubFieldName.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(curfieldnametmp, "'", "''") & "' and instr(1,status," & "'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)

            set_var_forcon_reopen(False, close_the_con_flag, close_the_con_rcnt, 0, 0)
        End If

        ' With no layout rows, nothing is loaded, the failure is logged with the field and file
        ' details, and the sub ends before frmArrayIndex is touched.
        If (RsSubFieldName.EOF = True) And (RsSubFieldName.BOF = True) Then
            msg = "Recordset is empty"
            SpecialErrorMsgLog(msg, "gotosubwindowwhileopen2", "SUB:" & curfieldnametmp & ",filename:" & filename & ",sub window name=" & strsubwindowname & ",AY Change=" & aychange, Nothing, True, True, False, False, -1)
            PYImport_shwmsg()
            RsSubFieldName.Close()

            Exit Sub
        End If

        ' The next control-array slot is tried first. If Load fails because that index is already
        ' taken, the element goes one past the current UBound instead.
        frmArrayIndex = frmArrayIndex + 1
        On Error Resume Next
        frmmain.MSFGsw.Load(frmArrayIndex)
        frmmain.MSFGsw(frmArrayIndex).Name = getArrayGridname(frmmain.MSFGsw(frmArrayIndex).Name, frmArrayIndex)
        If Err.Number <> 0 Then
            On Error GoTo errproc
            frmArrayIndex = frmmain.MSFGsw.UBound + 1
            frmmain.MSFGsw.Load(frmArrayIndex)
            frmmain.MSFGsw(frmArrayIndex).Name = getArrayGridname(frmmain.MSFGsw(frmArrayIndex).Name, frmArrayIndex)
        Else
            On Error GoTo errproc
        End If
        frmmain.MSFGsw(frmArrayIndex).Redraw = False
        If (RsSubFieldName.EOF = True) Or (RsSubFieldName.BOF = True) Then
            GoTo SkipSort
        End If

        ' Sorting on the index column puts the layout rows in display order before subformdetails
        ' reads them.
        RsSubFieldName.Sort = "index asc"
        RsSubFieldName.MoveFirst()
SkipSort:
        ' The column count is the decrypted subtomain text before its first backslash. For
        ' example, "6\..." gives totalsubwindowcolumns = 6.
        totalsubwindowcolumns = Val(Trim(Mid(Trim(Encrypt(RsSubFieldName.Fields("subtomain").Value, 1)), 1, InStr(1, Trim(Encrypt(RsSubFieldName.Fields("subtomain").Value, 1)), "\") - 1)))
        ' The FBR, WTX, 92E and GST sub-windows are built on frmfbt with specialFBT_flag = 1. All
        ' other field names use frmSal1.
        If Not (curfieldnametmp = "FBR") And Not (curfieldnametmp = "WTX") And Not (curfieldnametmp = "92E") And Not (curfieldnametmp = "GST") Then
            obj = frmSal1
        Else
            specialFBT_flag = 1
            special_sw_name = curfieldnametmp
            obj = frmfbt
        End If
        ' The form's grid is built and stamped with batch number, imported marker "Y" and the
        ' sub-window name. Only its cell text is copied into MSFGsw below.
        subformdetails(obj.msfg1, RsSubFieldName, 0, False, False, False, False)
        Subwindow_SaveBatchNumber(obj.msfg1, False, False)
        subwindow_save_imported_char(obj.msfg1, "Y")
        write_sw_name_in_grid(obj.msfg1, curfieldnametmp)
        ' The main cell now records which array element belongs to it. Str adds a leading space,
        ' so index 3 turns "ABC" into "ABC+ 3".
        msfg1.TextMatrix(rowsel, 17) = msfg1.TextMatrix(rowsel, 17) & "+" & Str(frmArrayIndex)  'subwindow frmarray index
        If UCase(Trim(obj.Name)) = "FRMSAL1" Then
            obj.lblCaption.Text = Trim(msfg1.TextMatrix(rowsel, 1))
        Else
            obj.Text = Trim(msfg1.TextMatrix(rowsel, 1))
        End If

        If (rssublist.State = ADODB.ObjectStateEnum.adStateOpen) Then
            rssublist.Close()
        End If
        ' When a list status character is set, list items tagged with either status qualify. Both
        ' branches also accept "-", and they restrict UserList rows to a From_Year/To_Year range
        ' around ay_First_part where 0, blank or Null means open-ended.
        If Not CurStatus_List_Char = "" Then
            openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(curfieldname), "'", "''") & "' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub where ucase(trim(mainfieldname))='" & Replace(UCase(curfieldname), "'", "''") & "' and (instr(1,status," & "'" & CurStatus_List_Char & "')>0" & " or " & "instr(1,status," & "'" & CurStatus_Char & "')>0" & " or trim(status)='-') " & _
                         "and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and " & _
                             "(To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
        Else
            openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" & Replace(UCase(curfieldname), "'", "''") & "' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub where ucase(trim(mainfieldname))='" & Replace(UCase(curfieldname), "'", "''") & "' and (instr(1,status," & "'" & CurStatus_Char & "')>0" & " or trim(status)='-') " & _
                     "and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and " & _
                         "(To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
        End If

        set_var_forcon_reopen(True, close_the_con_flag, close_the_con_rcnt, 0, 0)

        rssublist.Open(openstring, con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)

        set_var_forcon_reopen(False, close_the_con_flag, close_the_con_rcnt, 0, 0)

        msfg1.Row = rowsel
        msfg1.Col = colsel
        ' The cell and the input box are coloured to show that a sub-window now exists for this
        ' row.
        msfg1.CellBackColor = System.Drawing.ColorTranslator.FromOle(subwindowcreatdedindication)
        frmmain.txtinput.BackColor = System.Drawing.ColorTranslator.FromOle(subwindowcreatdedindication)

        ' The array element is sized to the built grid and then filled cell by cell, because the
        ' form is closed right after.
        frmmain.MSFGsw(frmArrayIndex).Rows = obj.msfg1.Rows
        frmmain.MSFGsw(frmArrayIndex).Cols = obj.msfg1.Cols
        For r = 0 To obj.msfg1.rows - 1
            For c = 0 To obj.msfg1.cols - 1
                frmmain.MSFGsw(frmArrayIndex).TextMatrix(r, c) = obj.msfg1.get_TextMatrix(r, c)
            Next
        Next
        ' AvoidfrmActivated is 1 only while the form is selected, which marks the activation as a
        ' load rather than user navigation.
        AvoidfrmActivated = 1

        If obj.IsHandleCreated = False Then
            obj.select()
        End If

        AvoidfrmActivated = 0
        obj.Close()

        obj = Nothing

        ' The suffixed column 17 text is passed so the file inputs are tied to this array element.
        getinputsfromfileyrch(ConnYrCh, frmmain.MSFGsw(frmArrayIndex), filename, 0, strsubwindowname, yrcharrindexposition, msfg1.TextMatrix(rowsel, 17), False)

        ' msfg1.Row was set to rowsel above, so the totals go back to the originating row.
        subwindowtomain(msfg1, frmmain.MSFGsw(frmArrayIndex), msfg1.Row, colsel, False, 0)
        setSWColWidths(frmmain.MSFGsw(frmArrayIndex))
        If RsSubFieldName.State = ADODB.ObjectStateEnum.adStateOpen Then
            RsSubFieldName.Close()
        End If

        If rssublist.State = ADODB.ObjectStateEnum.adStateOpen Then
            rssublist.Close()
        End If

        special_sw_name = ""
        ' special_sw_name is cleared and the flag restored so later sub-windows are not treated as
        ' frmfbt ones.
        specialFBT_flag = specialFBT_flag_old

        Exit Sub
errproc:
        specialFBT_flag = specialFBT_flag_old
        msg = Err.Description
        If close_the_con_flag = 1 Then
            If close_and_open_con_again("gotosubwindowwhileopen", msg, close_the_con_flag, close_the_con_rcnt, con, False, True, True, "") Then
                ' Resume re-runs the statement that failed, usually the Open, once the connection
                ' has been reopened.
                Resume
            End If
            PYImport_shwmsg()
            errproc_exit = True
        End If

        msglog(msg & " gotosubwindowwhileopen ", False, True)

        ' Both recordsets and any open form are released so a failed call leaves no hidden form or
        ' open cursor behind.
        close_recordsetcommon(RsSubFieldName, 0, 0, True)
        If rssublist.State = ADODB.ObjectStateEnum.adStateOpen Then
            rssublist.Close()
        End If
        If Not obj Is Nothing Then
            obj.Close()
            obj = Nothing
        End If
    End Sub


    ''' <summary>
    ''' A blank, Null or "-" condition passes. Any other condition is evaluated as a formula, and
    ''' the row passes only if the result is "TRUE" in any case. Because the result starts as False,
    ''' an error during evaluation rejects the row.
    ''' </summary>
    Private Function IsConditionColumnAcceptable(ByRef MSFGYRCH As AxwingridCAERPV1.Axwingrid, ByRef rsyrch As ADODB.Recordset, ByRef currow As Integer, ByRef currSubWindowIndex As Integer) As Boolean
        On Error GoTo errproc
        Dim conditionFormula As String
        Dim oldrow As Integer
        ' frow is the shared row pointer the formula evaluator reads. It is saved here and
        ' restored on both exits so callers keep their position.
        oldrow = frow
        IsConditionColumnAcceptable = False
        If (IsDBNull(rsyrch.Fields("condition").Value) = True) Then
            IsConditionColumnAcceptable = True
        ElseIf (Trim(rsyrch.Fields("condition").Value) = "") Or (Trim(rsyrch.Fields("condition").Value) = "-") Then  'no condition
            IsConditionColumnAcceptable = True
        Else
            frow = currow
            conditionFormula = rsyrch.Fields("condition").Value
            ' The sub-window index is substituted as text. For example, "[CURSWINDX()]>1" with
            ' index 2 becomes "2>1", which evaluates to TRUE.
            conditionFormula = Replace(conditionFormula, "[CURSWINDX()]", currSubWindowIndex)
            If UCase(Trim(ModProcessFormula.get_result_from_formula(MSFGYRCH, conditionFormula))) = "TRUE" Then
                IsConditionColumnAcceptable = True
            End If
        End If
        frow = oldrow
        Exit Function
' frow is restored here too, because an evaluator failure jumps past the normal restore.
errproc:
        msglog(Err.Description & Space(10) & "IsConditionColumnAcceptable", False, True)
        frow = oldrow

    End Function

End Module
