' Copies trial-balance mapping values from the frmTBMap tree grid into matching rows of the
' MSFGform1 entry grids, after old BalanceSheet and ProfitAndLossAccount values are cleared.
' FillTrialBalToEnterDetails walks each mapping row, resolves a named sub-window through
' ChkSubWindowRow, and passes each value to ModFilter.Fill_ITR_Value with the shared rowsel,
' colsel and gridId pointing at the target cell. ChkSubWindowRow asks CheckAndCreateSubWindow on
' each grid, or on frmfbt.msfg1 when specialFBT_flag is 1, and keeps the first positive result.
' create_form1_subwindow_TLY loads a sub-window definition from the subwindow table into a child
' grid and appends its rows, hidden, to a parent grid.
Option Explicit On

Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True after a full pass and False when the user declines to overwrite; on error it
    ''' logs and falls off the end, so it also returns False.
    ''' </summary>
    Public Function FillTrialBalToEnterDetails() As Boolean
        On Error GoTo err1
        Dim FileExists As Byte
        Dim ColIndexTB As Integer
        Dim FrmIndex As Integer, col As Integer
        Dim ChildWindowName As String
        Dim SubWinRcdIndex As Integer
        Dim Arr1() As String
        Dim colword As Integer, Flag As Boolean
        Dim row As Integer, Arr() As String, arr2() As String
        Dim col3 As Integer, Rowendlines As Integer, colEndLine As Integer, rowcommalines As Integer, colcommalines As Integer
        Dim txttoUpdate As String
        Dim colUpdateIndex As Byte, textTitle As String
        Dim IsColList As Byte

        ' Row 1 of the mapping tree holds settings: column 11 names the column carrying each row's
        ' marker and column 17 the column carrying its value text. A column 17 value above 255
        ' fails CByte and ends in err1.
        ColIndexTB = CShort(frmTBMap.MSFgTree.TextMatrix(1, 11))
        colUpdateIndex = CByte(frmTBMap.MSFgTree.TextMatrix(1, 17))
        AddToLast100EventsGrid("TB2ITR~" & colUpdateIndex)

        Dim rowselIn As Integer, colselIn As Integer, grididIn As Integer
        ' Column 16 of main row 1 records that a fill has run. On the first run existing values
        ' need the user's consent (message 296), and declining returns False with nothing deleted;
        ' after that they are deleted without asking.
        If Trim(frmmain.msfg1.TextMatrix(1, 16)) <> "YES" Then
            If anyValueExist("BalanceSheet,ProfitAndLossAccount", False, "", True, False, False) = True Then
                If MsgWelrezo("296", "", "", "") = MsgBoxResult.Yes Then
                    deleteOldValues("BalanceSheet,ProfitAndLossAccount", pb1, 0, True, False)
                Else : Return False
                End If
            Else
                deleteOldValues("BalanceSheet,ProfitAndLossAccount", pb1, 1, False, False)
            End If
        Else
            deleteOldValues("BalanceSheet,ProfitAndLossAccount", pb1, 0, True, False)
        End If
        frmmain.msfg1.TextMatrix(5, 12) = ""


        ' Fill_ITR_Value works on the shared rowsel, colsel and gridId, so the caller's values are
        ' saved here and restored once the loop finishes.
        rowselIn = rowsel : colselIn = colsel : grididIn = gridId

        frmmain.msfg1.TextMatrix(1, 16) = "YES"

        For col3 = 0 To frmTBMap.MSFgTree.Rows - 1
            FileExists = 0 : IsColList = 0
            ' A row is mapped in one of two ways: marker "Y" (any case) with a non-blank column 11
            ' writes one cell whose column is Val of column 11; a marker starting "F/" lists
            ' columns, so "F/3,5" gives Arr1 {"3","5"} and colword 1.
            If UCase(frmTBMap.MSFgTree.TextMatrix(col3, ColIndexTB)) = "Y" And frmTBMap.MSFgTree.TextMatrix(col3, 11) <> "" Then
                FileExists = 1
            ElseIf InStr(1, frmTBMap.MSFgTree.TextMatrix(col3, ColIndexTB), "F/", CompareMethod.Text) = 1 Then
                FileExists = 1
                IsColList = 1
            End If
            If FileExists = 1 Then
                Flag = False
                textTitle = Trim(frmTBMap.MSFgTree.TextMatrix(col3, 0))
                If textTitle <> "" And textTitle <> "SUB" Then
                    SubWinRcdIndex = 0
                    SubWinRcdIndex = ChkSubWindowRow(textTitle, False)
                    ' A missing sub-window is only logged; the row is still filled, passing index
                    ' 0.
                    If SubWinRcdIndex = 0 Then
                        SpecialErrorMsgLog("Subwindow row not found in maingrid.", "FillTrialBalToEnterDetails", "SubwindowName=" & textTitle, Nothing, True, False, False, False, -1)
                    End If
                End If
                If IsColList = 1 Then
                    Arr1 = Split(Mid(frmTBMap.MSFgTree.TextMatrix(col3, ColIndexTB), 3), ",")
                    ' Split of an empty string still yields one element, so colword is forced to
                    ' -1 to make the column loop run zero times.
                    If Mid(frmTBMap.MSFgTree.TextMatrix(col3, ColIndexTB), 3) = "" Then
                        colword = -1
                    Else
                        colword = UBound(Arr1)
                    End If
                    txttoUpdate = frmTBMap.MSFgTree.TextMatrix(col3, colUpdateIndex)
                    ChildWindowName = frmTBMap.MSFgTree.TextMatrix(col3, 8)
                Else
                    ChildWindowName = frmTBMap.MSFgTree.TextMatrix(col3, 8)
                    col = Val(frmTBMap.MSFgTree.TextMatrix(col3, 11))
                    txttoUpdate = frmTBMap.MSFgTree.TextMatrix(col3, colUpdateIndex)
                End If
                If txttoUpdate <> "" Then
                    ' Each grid is searched for the first row whose trimmed column 8 equals the
                    ' child window name; Flag stops the grid loop after the first grid that
                    ' matched.
                    For FrmIndex = 0 To MSFGform1.Count - 1
                        If IsColList = 1 Then
                            For row = 0 To MSFGform1(FrmIndex).Rows - 1
                                If Trim(MSFGform1(FrmIndex).TextMatrix(row, 8)) <> "" And Trim(ChildWindowName) = Trim(MSFGform1(FrmIndex).TextMatrix(row, 8)) Then
                                    ' In list mode the values start on the row after the matching
                                    ' header. The text is lines split by "||", each split by "^^"
                                    ' into cells. Header at row 4, text "10^^20||30^^40" and
                                    ' columns {3,5} write (5,3)=10, (5,5)=20, (6,3)=30, (6,5)=40.
                                    row += 1 : Flag = True
                                    Arr = Split(txttoUpdate, "||")
                                    If txttoUpdate = "" Then
                                        rowcommalines = -1
                                    Else
                                        rowcommalines = UBound(Arr)
                                    End If
                                    gridId = FrmIndex
                                    For Rowendlines = LBound(Arr) To rowcommalines
                                        arr2 = Split(Arr(Rowendlines), "^^")
                                        If Arr(Rowendlines) = "" Then
                                            colEndLine = -1
                                        Else
                                            colEndLine = UBound(arr2)
                                        End If
                                        rowsel = row + Rowendlines
                                        ' Cells are taken by position, so a line with fewer "^^"
                                        ' cells than listed columns raises an index error and the
                                        ' whole fill ends in err1.
                                        For colcommalines = LBound(Arr1) To colword
                                            colsel = CShort(Arr1(colcommalines))
                                            ' Only the very last cell of the last line is passed
                                            ' with the eighth argument False; every earlier cell
                                            ' passes True.
                                            If Rowendlines = rowcommalines And colcommalines = colword Then
                                                ModFilter.Fill_ITR_Value(MSFGform1(FrmIndex), arr2(colcommalines), textTitle, SubWinRcdIndex, txtinput, False, False, False, True)
                                            Else
                                                ModFilter.Fill_ITR_Value(MSFGform1(FrmIndex), arr2(colcommalines), textTitle, SubWinRcdIndex, txtinput, False, False, True, True)
                                            End If
                                        Next
                                    Next
                                    ' Clearing Arr1 means the column list serves only this first
                                    ' matching row; Exit For and then Flag end both loops.
                                    Arr1 = Nothing : Arr = Nothing : Exit For
                                End If
                            Next
                        Else
                            For row = 0 To MSFGform1(FrmIndex).Rows - 1
                                If Trim(MSFGform1(FrmIndex).TextMatrix(row, 8)) <> "" And Trim(ChildWindowName) = Trim(MSFGform1(FrmIndex).TextMatrix(row, 8)) Then
                                    rowsel = row : colsel = col : gridId = FrmIndex
                                    ModFilter.Fill_ITR_Value(MSFGform1(FrmIndex), txttoUpdate, textTitle, SubWinRcdIndex, txtinput, False, False, False, False)
                                    Flag = True : Exit For
                                End If
                            Next
                        End If
                        If Flag = True Then Exit For
                    Next
                End If
            End If
            ' The progress bar wraps to 0 at its maximum instead of exceeding it.
            If pb1.Value < pb1.Maximum Then
                pb1.Value = pb1.Value + 1
            Else
                pb1.Value = 0
            End If
        Next
        rowsel = rowselIn : colsel = colselIn : gridId = grididIn
        Return True
' The error path does not restore rowsel, colsel and gridId.
err1:       msglog(Err.Description & Space(10) & "FillTrialBalToEnterDetails", False, True)
    End Function

    ''' <summary>
    ''' Returns the first positive index from CheckAndCreateSubWindow, or 0 when none is found or an
    ''' error occurs; the selection globals are saved and put back so the caller's selection is the
    ''' same on return.
    ''' </summary>
    Public Function ChkSubWindowRow(ByVal MySubWindowName As String, Optional ByVal called_from_import_from_excel As Boolean = False) As Integer
        On Error GoTo err1
        Dim FrmIndex As Integer, Ret As Integer
        Dim RowIn As Integer, ColIn As Integer, gridIn As Integer
        RowIn = rowsel : ColIn = colsel : gridIn = gridId
        If specialFBT_flag = 1 Then
            Ret = CheckAndCreateSubWindow(frmfbt.msfg1, MySubWindowName, called_from_import_from_excel)
            If Ret > 0 Then ChkSubWindowRow = Ret
        Else
            For FrmIndex = 0 To MSFGform1.Count - 1
                Ret = CheckAndCreateSubWindow(MSFGform1(FrmIndex), MySubWindowName, called_from_import_from_excel)
                If Ret > 0 Then ChkSubWindowRow = Ret : Exit For
            Next
        End If
        rowsel = RowIn : colsel = ColIn : gridId = gridIn
        Exit Function
err1:       msglog(Err.Description & Space(10) & "ChkSubWindowRow", False, True)
    End Function
    'this sub fills small window value
    Public Sub create_form1_subwindow_TLY(ByRef strsubwinname As String, ByRef MSFG_sub As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByRef MSFG_child As AxwingridCAERPV1.Axwingrid, Optional ByVal called_from_import_from_excel As Boolean = False)
        On Error GoTo err1
        Dim chariocause_err As Byte, char_pri_or_fo As Byte
        Dim strerr As String, row As Integer, col As Integer, strfieldname As String = ""
        Dim rs As ADODB.Recordset
        Dim lstrOpenSublist As String
        Dim strwinname As String
        ' The name has the form "name+number": "Cash+3" gives the table key "Cash" here and the
        ' suffix 3 at the Tag update below. A name without "+" makes the Mid length -1 and goes to
        ' err1.
        strwinname = Trim(Mid(strsubwinname, 1, InStr(1, strsubwinname, "+") - 1))
        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' When GST_Software is 1 and column 27 of the current main row carries a month token, rows
        ' must also match that month: Month holds the encrypted ",month," or is blank, null or the
        ' encrypted "-". Every query filters status by the encrypted CurStatus_Char and doubles
        ' single quotes.
        If GST_Software = 1 Then
            If InStr(1, frmmain.msfg1.TextMatrix(rowselmain, 27), "$%GST_MNTH$%", CompareMethod.Text) > 0 Or InStr(1, frmmain.msfg1.TextMatrix(rowselmain, 27), "$%GST_MNTH_ANNUAL$%", CompareMethod.Text) > 0 Then
                strfieldname = GetGSTRmonthFromIndex(frmmain.msfg1.TextMatrix(rowselmain, 8), frmmain.msfg1.TextMatrix(rowselmain, 27))

                ' Each query is bracketed by set_var_forcon_reopen; the char_pri_or_fo it sets is
                ' what err1 checks before reconnecting.
                set_var_forcon_reopen(True, char_pri_or_fo, chariocause_err, 0, 0)
                rs.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(strwinname, "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(CurStatus_Char, 0), "'", "''") & "')>0 and (instr(1, Month,'" & Replace(Encrypt("," & strfieldname & ",", 0), "'", "''") & "')>0 or trim(Month)='' or isnull(Month)=True or trim(Month)='" & Replace(Encrypt("-", 0), "'", "''") & "' )", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                set_var_forcon_reopen(False, char_pri_or_fo, chariocause_err, 0, 0)
            Else
                set_var_forcon_reopen(True, char_pri_or_fo, chariocause_err, 0, 0)
                rs.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(strwinname, "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(CurStatus_Char, 0), "'", "''") & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                set_var_forcon_reopen(False, char_pri_or_fo, chariocause_err, 0, 0)
            End If
        Else
            set_var_forcon_reopen(True, char_pri_or_fo, chariocause_err, 0, 0)
            rs.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(strwinname, "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(CurStatus_Char, 0), "'", "''") & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
            set_var_forcon_reopen(False, char_pri_or_fo, chariocause_err, 0, 0)
        End If
        ' With no matching definition the failure is logged and both grids are left untouched.
        If rs.EOF And rs.BOF Then
            rs.Close()
            SpecialErrorMsgLog(Err.Description, "create_form1_subwindow_TLY", "windowname =" & strwinname & ", CurStatus_Char=" & CurStatus_Char & " ,monthval=" & strfieldname, MSFG_sub, True, False, False, False, -1)
            rs = Nothing
            Exit Sub
        End If
        ' The child grid is reset to one row before subformdetails fills it from the recordset,
        ' with inchildwindow True only for that fill.
        MSFG_child.Rows = 0
        MSFG_child.Rows = 1
        inchildwindow = True
        Call subformdetails(MSFG_child, rs, 0, False, False, False, False)
        Call write_sw_name_in_grid(MSFG_child, strwinname)
        MSFG_child.Tag = strsubwinname
        If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        inchildwindow = False
        Dim tmprowcount As Integer, tmpcolcount As Integer
        ' tmprowcount holds the parent's column count and tmpcolcount the child's. Each child row
        ' becomes a new parent row of zero height: column 0 gets the full "name+number" tag, and
        ' columns 1 onward copy up to the smaller column count.
        tmprowcount = MSFG_sub.Cols
        tmpcolcount = MSFG_child.Cols
        Dim C2 As Integer
        For row = 0 To MSFG_child.Rows - 1
            MSFG_sub.Rows = MSFG_sub.Rows + 1
            C2 = MSFG_sub.Rows - 1
            If tmprowcount > 0 Then MSFG_sub.TextMatrix(C2, 0) = MSFG_child.Tag
            For col = 1 To tmprowcount - 1
                If col >= tmpcolcount Then Exit For
                MSFG_sub.TextMatrix(C2, col) = MSFG_child.TextMatrix(row, col)
            Next
            MSFG_sub.RowHeight(C2) = 0
        Next
        inputcells_color_set_or_remove(MSFG_sub, rw, "SET", False, True)
        ' The parent's Tag keeps the largest suffix seen: a Tag of 2 and "Cash+3" make it 3, while
        ' "Cash+1" leaves it at 2.
        row = Val(Mid(strsubwinname, InStr(1, strsubwinname, "+") + 1))
        If row > Val(MSFG_sub.Tag) Then
            MSFG_sub.Tag = row
        End If
        rs = Nothing
        Exit Sub
' If the connection was bracketed and close_and_open_con_again succeeds, Resume retries the failed
' statement; otherwise the recordset is closed and the sub exits. An Excel import passes
' strOpenSublist along for the reconnect.
err1:       inchildwindow = False
        strerr = Err.Description
        msglog(strerr & Space(10) & "create_form1_subwindow", False, True)
        If char_pri_or_fo = 1 Then
            If called_from_import_from_excel = True Then
                lstrOpenSublist = strOpenSublist
            End If
            If close_and_open_con_again("create_form1_subwindow_TLY", strerr, char_pri_or_fo, chariocause_err, con, False, False, True, lstrOpenSublist) = True Then
                Resume
            End If
        End If
        close_recordsetcommon(rs, 0, 0, True)
    End Sub

End Class
