Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic

' Members of modFunction that the forms and modules call: the column-control,
' input/output and date checks on grid cells, the record cipher of the tax files, the section
' starts of the main grid and the small helpers around them.
Partial Module modFunction

    ' Columns of the GST grids read by save_deleted_sw_name and Enable_Einvoice: the taxpayer type
    ' in row 7 of the main grid (formtogrid writes Label1(28) there), a row's index and name, and
    ' the special strings that carry the JSON import marks.
    Private Const GSTNO_ColNO As Integer = 19
    Private Const Part_Range_ColNO As Integer = 8
    Private Const Name_Col_No As Integer = 1
    Private Const JSONIMP_ColNo As Integer = 35

    ''' <summary>
    ''' Column 10 of a row ends in its control path: after the first "\" come "\"-separated
    ''' entries, each a control letter and the columns it sits in ("x\P3,5\C4" is a pick list in
    ''' columns 3 and 5 and a check box in 4); an entry without a letter belongs to the letter
    ''' before it. A control named by a marker (Tally_Pic_Char, column 27) lists its columns between
    ''' its first and last occurrence, as "$%IO_SKIP$%" does. ColList receives the columns that
    ''' carry CtrlType; AnyCol asks whether any column carries it instead of column col.
    ''' </summary>
    Public Function ThisColHasControl(ByVal ControlPath As String, ByVal CtrlType As String, ByVal col As Integer, Optional ByRef ColList As String = "", Optional ByVal AnyCol As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim entry As String, letter As String = "", spec As String, c As String
        Dim p, q, k As Integer
        ColList = ""
        CtrlType = UCase(Trim(CtrlType))
        If Len(CtrlType) > 1 Then
            p = InStr(1, ControlPath, CtrlType, CompareMethod.Text)
            If p = 0 Then Exit Function
            p = p + Len(CtrlType)
            q = InStrRev(ControlPath, CtrlType, -1, CompareMethod.Text)
            If q < p Then q = InStr(p, ControlPath, "$%")
            If q = 0 Then q = Len(ControlPath) + 1
            spec = Mid(ControlPath, p, q - p)
        Else
            p = InStr(1, ControlPath, "\")
            If p = 0 Then Exit Function
            spec = ""
            For Each entry In Split(UCase(Mid(ControlPath, p + 1)), "\")
                entry = Trim(entry)
                k = 1
                Do While k <= Len(entry) AndAlso Not IsNumeric(Mid(entry, k, 1)) AndAlso Mid(entry, k, 1) <> ","
                    k = k + 1
                Loop
                If k > 1 Then letter = Left(entry, k - 1)
                If letter = CtrlType Then spec = spec & "," & Mid(entry, k)
            Next
        End If
        For Each c In Split(spec, ",")
            If Trim(c) <> "" AndAlso IsNumeric(Trim(c)) Then ColList = ColList & "," & CStr(CInt(Val(c)))
        Next
        If ColList <> "" Then ColList = Mid(ColList, 2)
        If AnyCol Then Return ColList <> ""
        Return InStr(1, "," & ColList & ",", "," & col & ",") > 0
ErrHandler:
        msglog(Err.Description & Space(10) & "ThisColHasControl", False, True)
    End Function

    ''' <summary>
    ''' A cell of the row's input/output group: its column is listed both among the input columns
    ''' (column 11) and the output columns (column 12). IOType receives the state kept for it in
    ''' column 20 ("±I±^col|I^±I±"): "I", "O", or "" while it was never turned. The text arguments,
    ''' when given, stand for the row's columns 20, 27, 11, 12 and 15 that the caller has read.
    ''' </summary>
    Public Function IsIOCell(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal col As Integer, Optional ByRef IOType As String = "", Optional ByRef IOText As String = "", Optional ByRef SpacesText As String = "", Optional ByRef InputCols As String = "", Optional ByRef OutputCols As String = "", Optional ByRef Validity As String = "") As Boolean
        On Error GoTo ErrHandler
        If Trim(InputCols) = "" Then InputCols = Trim(msfg1.TextMatrix(rw, 11))
        If Trim(OutputCols) = "" Then OutputCols = Trim(msfg1.TextMatrix(rw, 12))
        If InStr(1, "," & Replace(InputCols, " ", "") & ",", "," & col & ",") = 0 Then Exit Function
        If InStr(1, "," & Replace(OutputCols, " ", "") & ",", "," & col & ",") = 0 Then Exit Function
        If IOText = "" Then IOText = msfg1.TextMatrix(rw, 20)
        IOType = UCase(Trim(GetOrSetArgValue(IOText, "^" & col & "|", "^", IOtypeSep, False, "")))
        IsIOCell = True
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "IsIOCell", False, True)
    End Function

    ''' <summary>
    ''' The first visible cell right of col in row rw that belongs to the row's input/output group,
    ''' where focus rests when no input cell follows; -1 when the row has none.
    ''' </summary>
    Public Function CheckForOPCell(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal col As Integer) As Integer
        On Error GoTo ErrHandler
        Dim i As Integer
        CheckForOPCell = -1
        For i = col + 1 To msfg1.Cols - 1
            If msfg1.ColWidth(i) > 0 AndAlso IsIOCell(msfg1, rw, i) Then Return i
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckForOPCell", False, True)
    End Function

    ''' <summary>
    ''' Checks the text being entered in the current cell (rowsel, colsel) against its validity code
    ''' (ValidType, or the one columns 11 and 15 give the cell). Returns "" when it passes, else the
    ''' message, which the callers show. CheckLimits adds the maximum/minimum date a "D" code's
    ''' formula allows; SetReturnValue writes a normalised date back into the box; FromImport also
    ''' hands the message to ErrDesc.
    ''' </summary>
    Public Function check_current_cell_validation(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal txtinput As System.Windows.Forms.TextBox, Optional ByVal ValidType As String = "", Optional ByVal SpaceRemove As Byte = 0, Optional ByVal FromTextBox As Boolean = False, Optional ByVal AvoidToolTipMsg As Boolean = False, Optional ByVal FromSubWindow As Boolean = False, Optional ByVal CheckLimits As Boolean = False, Optional ByVal SetReturnValue As Boolean = False, Optional ByVal FromImport As Boolean = False, Optional ByRef ErrDesc As String = "") As String
        On Error GoTo ErrHandler
        Dim msg As String, retval As String = ""
        check_current_cell_validation = ""
        If Trim(ValidType) = "" Then ValidType = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), colsel)
        msg = special_lostfocus_validations(msfg1, txtinput.Text, ValidType, FromTextBox, Not FromSubWindow, retval, SpaceRemove, AvoidToolTipMsg)
        If msg = "" And CheckLimits And UCase(Left(Trim(ValidType), 1)) = "D" And Trim(txtinput.Text) <> "" Then
            CheckDateWithinMaxlimit(msfg1, UCase(Trim(ValidType)), IIf(retval <> "", retval, Trim(txtinput.Text)), msg, True)
        End If
        If msg = "" And SetReturnValue And retval <> "" Then txtinput.Text = retval
        If FromImport Then ErrDesc = msg
        check_current_cell_validation = msg
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "check_current_cell_validation", False, True)
    End Function

    ''' <summary>
    ''' A "DA" date must keep within the limits its formula in the cell's validity code gives for
    ''' this file. Shows the message and returns it when the date is outside, else "".
    ''' </summary>
    Public Function DA_validtaion(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal DateStr As String) As String
        On Error GoTo ErrHandler
        Dim dtype As String, msg As String = ""
        DA_validtaion = ""
        dtype = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), colsel)
        If CheckDateWithinMaxlimit(msfg1, dtype, DateStr, msg, False) = False Then DA_validtaion = IIf(msg = "", "Invalid Date!", msg)
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "DA_validtaion", False, True)
    End Function

    ''' <summary>
    ''' Whether a click at X (twips, as the grid's mouse events give it) lands on the current cell's
    ''' picture, widened by Margin on each side. The picture sits left, centre or right as its
    ''' alignment says.
    ''' </summary>
    Public Function clickOnImage(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal X As Single, ByVal Margin As Single) As Boolean
        On Error GoTo ErrHandler
        Dim w, l As Single
        If msfg1.CellPicture = "" Then Exit Function
        w = msfg1.CellPictureWidth * VB6.TwipsPerPixelX()
        Select Case msfg1.CellPictureAlignment \ 3
            Case 0
                l = msfg1.CellLeft
            Case 1
                l = msfg1.CellLeft + (msfg1.CellWidth - w) / 2
            Case Else
                l = msfg1.CellLeft + msfg1.CellWidth - w
        End Select
        clickOnImage = X >= l - Margin And X <= l + w + Margin
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "clickOnImage", False, True)
    End Function

    ''' <summary>
    ''' Draws a row's column controls: the check box of each "C" column of column 10, ticked as
    ''' column 20 keeps it, or the import icon of each column that Tally_Pic_Char lists in column 27.
    ''' </summary>
    Public Sub SetControl_Cols(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal CtrlType As String, ByVal rw As Integer)
        On Error GoTo ErrHandler
        Dim cols As String = "", c As String
        Dim oldRow, oldCol As Integer
        oldRow = msfg1.Row : oldCol = msfg1.Col
        If UCase(CtrlType) = "C" Then
            If Not ThisColHasControl(msfg1.TextMatrix(rw, 10), "C", 0, cols, True) Then Exit Sub
            For Each c In Split(cols, ",")
                SwtchChkBox(msfg1, rw, CInt(c), IIf(Val(GetOrSetArgValue(UCase(msfg1.TextMatrix(rw, 20)), "^" & c & "|", "^", ChkBxTypeSep, False, "")) = 1, 1, 0), False)
            Next
        Else
            If Not ThisColHasControl(msfg1.TextMatrix(rw, 27), CtrlType, 0, cols, True) Then Exit Sub
            For Each c In Split(cols, ",")
                msfg1.Row = rw : msfg1.Col = CInt(c)
                msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\TB.ico", 0, 0, 0, 0)
            Next
        End If
        msfg1.Row = oldRow : msfg1.Col = oldCol
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SetControl_Cols", False, True)
    End Sub

    ''' <summary>
    ''' Puts the help icon on (Unset False) or takes it off each column the row's help entries name:
    ''' "$%HLP$%" in column 27 ("3,...^5,..." gives columns 3 and 5), or before 2022 the "±M±" part of
    ''' column 20 ("3¡x^5¡y").
    ''' </summary>
    Public Sub SetUnsetHelpPic(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal Unset As Boolean, Optional ByVal SpacesColVal As String = "")
        On Error GoTo ErrHandler
        Dim hlp As String, entry As String
        Dim oldRow, oldCol As Integer
        If ay_First_part < 2022 And InStr(1, msfg1.TextMatrix(rw, 20), "±M±") > 0 Then
            hlp = GetOrSetArgValue(msfg1.TextMatrix(rw, 20), "±M±", "±M±", "", False, "")
        Else
            If SpacesColVal = "" Then SpacesColVal = msfg1.TextMatrix(rw, 27)
            hlp = getSpaceColSpecialStringValues(SpacesColVal, "HLP", 0)
        End If
        If Trim(hlp) = "" Then Exit Sub
        oldRow = msfg1.Row : oldCol = msfg1.Col
        For Each entry In Split(hlp, "^")
            If Trim(entry) <> "" AndAlso Val(entry) < msfg1.Cols Then
                msfg1.Row = rw : msfg1.Col = CInt(Val(entry))
                If Unset Then
                    msfg1.CellPicture = ""
                Else
                    msfg1.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                    msfg1.CellPicture = WingridCellPicture(curdir1 & "\Icons\cellHelp.ico", 0, 0, 0, 0)
                End If
            End If
        Next
        msfg1.Row = oldRow : msfg1.Col = oldCol
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SetUnsetHelpPic", False, True)
    End Sub

    ''' <summary>
    ''' Passes every text field of a tax-file record through Encrypt: ed 0 before the record is
    ''' written, 1 after it is read.
    ''' </summary>
    Public Function fileencrypt(ByVal rec As client_info, ByVal ed As Integer) As client_info
        On Error GoTo ErrHandler
        Dim boxed As ValueType = rec
        For Each f As Reflection.FieldInfo In GetType(client_info).GetFields()
            If f.FieldType Is GetType(String) Then f.SetValue(boxed, Encrypt(CStr(f.GetValue(boxed)), ed))
        Next
        Return CType(boxed, client_info)
ErrHandler:
        msglog(Err.Description & Space(10) & "fileencrypt", False, True)
        Return rec
    End Function

    ''' <summary>
    ''' Fills arrindexposition for a grid whose (0,0) reads "MAIN": slot N gets the first row whose
    ''' index (column 8) starts with the digit N, -1 when the section is absent.
    ''' </summary>
    Public Sub getheadstartrows(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByRef from_vc As Boolean = False)
        On Error GoTo ErrHandler
        Dim i, k As Integer
        Dim idx As String
        For i = 0 To UBound(arrindexposition)
            arrindexposition(i) = -1
        Next
        For i = 0 To msfg1.Rows - 1
            idx = Trim(msfg1.TextMatrix(i, 8))
            If idx Like "#.*" Then
                k = CInt(Val(Left(idx, 1)))
                If arrindexposition(k) = -1 Then arrindexposition(k) = i
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "getheadstartrows", False, Not from_vc)
    End Sub

    ''' <summary>
    ''' Records in cell (0,20) of a sub-window grid, between "±N±" markers, the batch the window was
    ''' made with. A stored window (DataEntered) or KeepExisting keeps a number it already has.
    ''' </summary>
    Public Sub Subwindow_SaveBatchNumber(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal DataEntered As Boolean, ByVal KeepExisting As Boolean)
        On Error GoTo ErrHandler
        If Trim(GetOrSetArgValue(msfg.TextMatrix(0, 20), "±N±", "±N±", "", False, "")) <> "" And (DataEntered Or KeepExisting) Then Exit Sub
        msfg.TextMatrix(0, 20) = GetOrSetArgValue(msfg.TextMatrix(0, 20), "±N±", "±N±", "", True, batchno)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Subwindow_SaveBatchNumber", False, True)
    End Sub

    ''' <summary>
    ''' Whether the figures of this window came from the trial balance: the main grid marks a
    ''' transfer with "YES" in (1,16), and it fills the BalanceSheet and ProfitAndLossAccount forms
    ''' (named in their grid's (1,16)).
    ''' </summary>
    Public Function TBimportedVal(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal frm As Object) As Boolean
        On Error GoTo ErrHandler
        If UCase(Trim(frmmain.msfg1.TextMatrix(1, 16))) <> "YES" Then Exit Function
        TBimportedVal = InStr(1, ",BALANCESHEET,PROFITANDLOSSACCOUNT,", "," & UCase(Trim(msfg1.TextMatrix(1, 16))) & ",") > 0
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "TBimportedVal", False, True)
    End Function

    ''' <summary>
    ''' Ticks the senior-citizen boxes from the category saved in the file (main grid (0,6)), the
    ''' reverse of formtogrid: 1 box 0, 2 box 1, anything else neither.
    ''' </summary>
    Public Sub select_chkSenior_basedon_savedval(ByVal thisform As Object, ByVal SavedVal As String)
        On Error GoTo ErrHandler
        Dim oldflag As Boolean = thisform.sen_flag
        thisform.sen_flag = False
        thisform.chkSenior_new(0).CheckState = IIf(Val(SavedVal) = 1, CheckState.Checked, CheckState.Unchecked)
        thisform.chkSenior_new(1).CheckState = IIf(Val(SavedVal) = 2, CheckState.Checked, CheckState.Unchecked)
        thisform.sen_flag = oldflag
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "select_chkSenior_basedon_savedval", False, True)
    End Sub

    ''' <summary>
    ''' Ticks the senior-citizen boxes from the date of birth as at RefDate (31 March of the
    ''' assessment year's first year) for the status given (select_status when blank). With
    ''' RunFormulas a changed category reruns the senior-citizen formulas.
    ''' </summary>
    Public Sub select_chkSenior_basedon_DOB(ByVal thisform As Object, ByVal RefDate As String, ByVal DOB As String, Optional ByVal Status As String = "", Optional ByVal AYText As String = "", Optional ByVal RunFormulas As Boolean = False)
        On Error GoTo ErrHandler
        Dim before, after As Integer
        before = IIf(thisform.chkSenior_new(1).CheckState = CheckState.Checked, 2, IIf(thisform.chkSenior_new(0).CheckState = CheckState.Checked, 1, 0))
        after = Val(get_citizen_saveval_basedon_DOB(thisform, RefDate, DOB, IIf(Trim(Status) = "", select_status, Status)))
        select_chkSenior_basedon_savedval(thisform, CStr(after))
        If RunFormulas And before <> after Then thisform.SeniorCitizendAutoclick__Formulaprocess()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "select_chkSenior_basedon_DOB", False, True)
    End Sub

    ''' <summary>
    ''' The year-change grid (MDIItax.MSFGSWB4YRCH) of a sub-window carried from the earlier year:
    ''' the windows GC_PYImportYRCH_Windows lists have grids 1, 2, 3 in the list's order. WithSuffix
    ''' tells that WindowName already ends in "_YRCH"; GridName receives the name the grid is kept
    ''' under.
    ''' </summary>
    Public Function Get_FRM1GrdIndx_GivenWindowYRCH(ByVal WindowName As String, ByRef GridIndex As Integer, ByVal WithSuffix As Boolean, ByRef GridName As String) As Boolean
        On Error GoTo ErrHandler
        Dim names() As String, nm As String, i As Integer
        nm = UCase(Trim(WindowName))
        If Not WithSuffix Then nm = nm & "_YRCH"
        names = Split(UCase(GC_PYImportYRCH_Windows), ",")
        For i = 0 To UBound(names)
            If Trim(names(i)) = nm And i + 1 <= MDIItax.MSFGSWB4YRCH.UBound Then
                GridIndex = i + 1
                GridName = nm
                Return True
            End If
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "Get_FRM1GrdIndx_GivenWindowYRCH", False, True)
    End Function

    ''' <summary>
    ''' The frmforms/frmfbt counterpart of frmmain.textitemchange for a row that opens child rows
    ''' ("+count" in column 17): typing over its name (column 1) or its last input column parts it
    ''' from them, so the user is asked first. Yes deletes the child rows; No cancels the key.
    ''' </summary>
    Public Sub textitemchange_forsubwindow(ByRef key As Integer, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal txtinput As System.Windows.Forms.TextBox)
        On Error GoTo ErrHandler
        Dim link As String = Trim(msfg1.TextMatrix(rowsel, 17))
        If InStr(1, link, "+") = 0 OrElse Val(Mid(link, InStr(1, link, "+") + 1)) = 0 Then Exit Sub
        If colsel <> 1 And colsel <> Val(Right(Trim(msfg1.TextMatrix(rowsel, 11)), 1)) Then Exit Sub
        If key < 32 And key <> 8 And key <> 22 Then Exit Sub
        If SwRowNumLoopIndx = 0 And importall <> 5 And importall <> 13 Then
            If MsgBoxvb6("Do you want to delete the subtable?" & vbCrLf & "If you delete you will lose the data entered in subtable", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Subwindow") = vbNo Then
                key = 0
                Exit Sub
            End If
        End If
        deletechildsubwindow(rowsel, msfg1)
        setflags_forfile_edit(False)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "textitemchange_forsubwindow", False, True)
    End Sub

    ''' <summary>
    ''' Marks the cell as filled from its list (DefaultListCheck) when listtext is an item of the
    ''' list recordset, and unmarks it otherwise.
    ''' </summary>
    Public Sub setlistinshowoutput_common(ByVal listtext As String, ByVal rw As Integer, ByVal cl As Integer, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rs As ADODB.Recordset)
        On Error GoTo ErrHandler
        Dim found As Boolean
        If Trim(listtext) <> "" AndAlso Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then
            If Not (rs.EOF And rs.BOF) Then rs.MoveFirst()
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields("fieldname").Value) AndAlso UCase(Trim(rs.Fields("fieldname").Value)) = UCase(Trim(listtext)) Then
                    found = True
                    Exit Do
                End If
                rs.MoveNext()
            Loop
        End If
        DefaultListCheck(msfg1, rw, cl, IIf(found, 1, 2))
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "setlistinshowoutput_common", False, True)
    End Sub

    ''' <summary>
    ''' Shows on a GST return's group row (column 4) that the return of the current period is filed,
    ''' once the main grid's "_RETURN_STATUSES" list in (7,31) marks that period COMPLETED.
    ''' </summary>
    Public Sub Fill_ReturnFilllingstage(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal jsoninfo As String)
        On Error GoTo ErrHandler
        Dim grp, statuses As String
        grp = UCase(Trim(getSpaceColSpecialStringValues(jsoninfo, "JSONGRPID", 3)))
        If InStr(1, grp, "/") > 0 Then grp = Left(grp, InStr(1, grp, "/") - 1)
        If grp = "" Then Exit Sub
        statuses = getSpaceColSpecialStringValues(frmmain.msfg1.TextMatrix(7, 31), grp & "_RETURN_STATUSES", 0)
        If GetOrSetArgValue(statuses, "#" & UCase(Trim(gst_get_monthname_or_annual())) & "$", "|") = "COMPLETED" Then msfg1.TextMatrix(rw, 4) = "Completed"
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Fill_ReturnFilllingstage", False, True)
    End Sub

    ''' <summary>
    ''' From 2019 the state is typed in txtname(19), which takes the place of txtname(7) (its spot,
    ''' its turn after the PAN and, with Label1(34), its label); earlier years keep txtname(7).
    ''' The foreign-address box comes with the state box from 2050.
    ''' </summary>
    Public Sub StateTextboxVisible()
        On Error GoTo ErrHandler
        With frmmain
            .txtname(19).SetBounds(.txtname(7).Left, .txtname(7).Top, .txtname(7).Width, .txtname(7).Height)
            .txtname(19).TabIndex = .txtname(7).TabIndex
            .Label1(34).Location = .Label1(7).Location
            .txtname(19).Visible = ay_First_part >= 2019
            .Label1(34).Visible = ay_First_part >= 2019
            .txtname(7).Visible = ay_First_part < 2019
            .Label1(7).Visible = ay_First_part < 2019
            .chkState.Visible = ay_First_part >= 2050
        End With
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "StateTextboxVisible", False, True)
    End Sub

    ''' <summary>
    ''' Clears what was typed into the main grid: the input columns (column 11) of the rows from 20
    ''' on, except input/output cells that stand as output. With Subwindows the sub-windows the rows
    ''' open ("+n" in column 17) are cleared as well.
    ''' </summary>
    Public Sub eraseinputs(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal Subwindows As Boolean = False)
        On Error GoTo ErrHandler
        Dim r, cl, p As Integer
        Dim c As String, io As String = ""
        For r = 20 To msfg1.Rows - 1
            For Each c In Split(msfg1.TextMatrix(r, 11), ",")
                cl = CInt(Val(c))
                If cl > 0 And cl < msfg1.Cols Then
                    If Not IsIOCell(msfg1, r, cl, io) OrElse io = "I" Then msfg1.TextMatrix(r, cl) = ""
                End If
            Next
            p = InStr(1, msfg1.TextMatrix(r, 17), "+")
            If Subwindows And p > 0 AndAlso Val(Mid(msfg1.TextMatrix(r, 17), p + 1)) > 0 Then
                erasesubwindowinputs(frmmain.MSFGsw(CInt(Val(Mid(msfg1.TextMatrix(r, 17), p + 1)))), False)
            End If
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "eraseinputs", False, True)
    End Sub

    ''' <summary>
    ''' Sets a file's attributes (0 normal) before it is written again; ProcName names the caller in
    ''' the log.
    ''' </summary>
    Public Sub SetAttributesNew(ByVal FileName As String, ByVal Attributes As Integer, ByVal ProcName As String)
        On Error GoTo ErrHandler
        Dim fso As New Scripting.FileSystemObject
        If fso.FileExists(FileName) Then fso.GetFile(FileName).Attributes = Attributes
        Exit Sub
ErrHandler:
        msglog(Err.Description & ", " & ProcName & Space(10) & "SetAttributesNew", False, True)
    End Sub

    ''' <summary>
    ''' Frees a window shown as a dialog once it is no longer loaded, as callers do with "If
    ''' IsFormLoaded(x) = False Then Disposeforms(x)", for a window named by text.
    ''' </summary>
    Public Sub remove_ncform(ByVal FormName As String)
        On Error GoTo ErrHandler
        Dim fld As Reflection.FieldInfo
        fld = My.Forms.GetType().GetField("m_" & FormName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.IgnoreCase)
        If fld Is Nothing OrElse fld.GetValue(My.Forms) Is Nothing Then Exit Sub
        If IsFormLoaded(FormName, "") = False Then Disposeforms(fld.GetValue(My.Forms))
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "remove_ncform", False, True)
    End Sub

End Module
