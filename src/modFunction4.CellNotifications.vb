' Builds notification text for grid cells and keeps per-row notification icons and e-return status
' cells in step with the data. Column 27 of each grid row holds that row's spaces string, and row
' 0 of column 27 holds header-level arguments such as the NBL check list. The message builder and
' the stage/browser writer act only when filemodule.ay_First_part is 2020 or later; the
' stage/browser writer stores into cells (8,9) and (8,13) of frmmain.msfg1 and then calls
' setflags_forfile_edit. The NBL checks, the icon setter and the click handler all parse the same
' comma-separated entries, so the icon setter and the click handler must agree on field positions.
' Every routine traps its own errors and logs them through msglog instead of raising them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Partial Module modFunction4
    ''' <summary>
    ''' Returns the tooltip text from ReturnToolTipText_Spacescolumn with year and date placeholders
    ''' filled in, optionally showing it as message 1683; returns an empty string for years before
    ''' 2020 or on any error.
    ''' </summary>
    Public Function GetMsg_SpacesCol(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal ShowMsg As Boolean = True, Optional ByVal mindate As String = "", Optional ByVal maxdate As String = "") As String
        On Error GoTo ErrHandler
        GetMsg_SpacesCol = ""
        Dim str_year As String
        Dim col_no As Integer
        Dim rowno As Integer
        If filemodule.ay_First_part >= 2020 Then
            rowno = -1
            col_no = -1
            GetMsg_SpacesCol = ReturnToolTipText_Spacescolumn(msfg1, rowno, col_no)
            If Trim(GetMsg_SpacesCol) <> "" Then
                ' Takes the first four characters of frmmain.txtname(2) as the current year; with
                ' "2021" the tokens become #CY#=2021, #PY#=2020, #NY#=2022, matched without regard
                ' to case. A non-numeric prefix gives Val of 0, so #PY# becomes -1 and #NY#
                ' becomes 1.
                str_year = Mid(frmmain.txtname(2).Text, 1, 4)
                GetMsg_SpacesCol = Replace(GetMsg_SpacesCol, "#CY#", str_year, , , CompareMethod.Text)
                GetMsg_SpacesCol = Replace(GetMsg_SpacesCol, "#PY#", CStr(Val(str_year) - 1), , , CompareMethod.Text)
                GetMsg_SpacesCol = Replace(GetMsg_SpacesCol, "#NY#", CStr(Val(str_year) + 1), , , CompareMethod.Text)

                ' Date tokens are replaced with the caller's strings as given, so an omitted
                ' mindate or maxdate turns the token into empty text.
                If InStr(1, GetMsg_SpacesCol, "#MINDATE#", CompareMethod.Text) > 0 Then
                    GetMsg_SpacesCol = Replace(GetMsg_SpacesCol, "#MINDATE#", mindate, , , CompareMethod.Text)
                End If
                If InStr(1, GetMsg_SpacesCol, "#MAXDATE#", CompareMethod.Text) > 0 Then
                    GetMsg_SpacesCol = Replace(GetMsg_SpacesCol, "#MAXDATE#", maxdate, , , CompareMethod.Text)
                End If
                ' The substituted text is returned whether or not the message box is shown.
                If ShowMsg Then
                    MsgWelrezo("1683", "Msg", GetMsg_SpacesCol, "")
                End If
            End If
        End If
        Exit Function
ErrHandler:
        GetMsg_SpacesCol = ""
        modFunction.msglog(Err.Description & Space(10) & "GetMsg_SpacesCol", False, True)
    End Function
    ''' <summary>
    ''' Stores the e-return stage in cell (8,9) and the browser in cell (8,13) of the main grid.
    ''' Normal calls overwrite the stage, or append it after "/" when appendstage is set; calls from
    ''' the browser-close event change it only under the rules below.
    ''' </summary>
    Public Sub save_ereturn_stage_and_browser(ByVal stage As String, Optional ByVal browser As String = "", Optional ByRef fromchromecloseevent As Boolean = False, Optional ByRef appendstage As Boolean = False)
        On Error GoTo ErrHandler
        Dim sng_savedstage As String = ""
        Dim stage_only As String = ""
        Dim stage_temp As String
        Dim s_saved As String
        ''18.4.5 code changes for Unable to set ereturn stage in frmmain account file while inserting stage
        If filemodule.ay_First_part >= 2020 Then
            If Trim(stage) <> "" Then
                If fromchromecloseevent Then
                    ' Close-event path: the saved stage is compared with the new one, and an
                    ' identical value exits at once without touching the browser cell or the edit
                    ' flags.
                    s_saved = frmmain.msfg1.TextMatrix(8, 9)
                    If s_saved <> Trim(stage) Then
                        ' When the saved stage carries neither acknowledgement marker, it is
                        ' replaced only by a stage that carries one; any other new stage is
                        ' ignored here.
                        If InStr(1, s_saved, "/ACK_FOUND_SUCCPAGE", CompareMethod.Text) = 0 And InStr(1, s_saved, "/ACK_FOUND_ITRVPAGE", CompareMethod.Text) = 0 Then
                            If InStr(1, stage, "/ACK_FOUND_SUCCPAGE", CompareMethod.Text) > 0 Or InStr(1, stage, "/ACK_FOUND_ITRVPAGE", CompareMethod.Text) > 0 Then
                                frmmain.msfg1.TextMatrix(8, 9) = Trim(stage)
                                setflags_forfile_edit(False)
                                'write error if mismatch is found
                                If InStr(1, s_saved, "/SUCC_STR_FOUND", CompareMethod.Text) > 0 Then
                                    SpecialErrorMsgLog("Ereturn upload stage mismatch", "save_ereturn_stage_and_browser", "stagesaved= " & s_saved & ", final stage= " & stage, Nothing, True, False, False, False, -1)
                                End If
                            End If
                        Else
                            ' Saved stage already acknowledged: the text between the first "&" and
                            ' the next "#" is compared. For "x&S3#y" stage_temp is "S3#y" and the
                            ' extracted part is "S3". Without a "#" the length passed to Mid is
                            ' negative, which raises an error and goes to the handler.
                            If InStr(1, s_saved, "&", CompareMethod.Binary) > 0 Then
                                stage_temp = Mid(s_saved, InStr(1, s_saved, "&", CompareMethod.Binary) + 1)
                                sng_savedstage = Mid(stage_temp, 1, InStr(1, stage_temp, "#", CompareMethod.Binary) - 1)
                            End If

                            If InStr(1, stage, "&", CompareMethod.Binary) > 0 Then
                                stage_temp = Mid(stage, InStr(1, stage, "&", CompareMethod.Binary) + 1)
                                stage_only = Mid(stage_temp, 1, InStr(1, stage_temp, "#", CompareMethod.Binary) - 1)
                            End If

                            ' When neither string contains "&", both parts stay empty and the cell
                            ' is left unchanged.
                            If Trim(sng_savedstage) <> Trim(stage_only) Then
                                frmmain.msfg1.TextMatrix(8, 9) = Trim(stage)
                                setflags_forfile_edit(False)
                            End If
                        End If
                    Else
                        Exit Sub
                    End If
                Else
                    If Not appendstage Then
                        frmmain.msfg1.TextMatrix(8, 9) = Trim(stage)
                    Else
                        ' Append mode joins with a slash, so a saved "LOGIN" plus stage "UPLOAD"
                        ' becomes "LOGIN/UPLOAD".
                        frmmain.msfg1.TextMatrix(8, 9) = frmmain.msfg1.TextMatrix(8, 9) & "/" & Trim(stage)
                    End If
                End If
            End If
            ' An empty browser argument always records "INTERNET EXPLORER", even when only the
            ' stage was being updated.
            If Trim(browser) <> "" Then
                frmmain.msfg1.TextMatrix(8, 13) = Trim(browser)
            Else
                frmmain.msfg1.TextMatrix(8, 13) = "INTERNET EXPLORER"
            End If
            setflags_forfile_edit(False)
        End If
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "save_ereturn_upload_browser", False, True)

    End Sub
    ''' <summary>
    ''' Declared without a return type, so it returns Object; the result is True only when the
    ''' current grid cell is an "L"-flagged NBL column, and False otherwise or on error.
    ''' </summary>
    Public Function is_editallowed_NBLcell(msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row_no As Integer, ByVal col_no As Integer)
        Dim i As Integer
        Dim salaryArr() As String
        Dim spcsalary_cnt As Integer
        Dim Xmlarr() As String
        Dim xml_cntt As Integer
        Dim z As Integer
        Dim NBL_Str As String
        Dim spaceArray() As String
        Dim cntt As Integer
        On Error GoTo EH
        is_editallowed_NBLcell = False
        ''18.8.1 changes for L in spaces in grid preview
        If row_no = msfg1.Row Then

            Exit Function
        End If
        ' The header list is split on "^" into entries of the form code,column; for example
        ' "A1,5^B2,7" yields the entries "A1,5" and "B2,7".
        NBL_Str = getArgColVal("NBL_CheckCell", msfg1.TextMatrix(0, 27))
        If Trim(NBL_Str) <> "" Then
            spaceArray = Split(NBL_Str, "^", , CompareMethod.Binary)
            cntt = UBound(spaceArray)
            For i = LBound(spaceArray) To cntt
                Xmlarr = Split(spaceArray(i), ",", , CompareMethod.Binary)
                xml_cntt = UBound(Xmlarr)
                ' An entry matches when its code equals column 8 of row_no and its column equals
                ' col_no; with Option Strict Off the text-to-integer comparison is done by
                ' conversion.
                If (Xmlarr(0) = msfg1.TextMatrix(row_no, 8) And Xmlarr(1) = col_no) Then
                    If InStr(1, Trim(msfg1.TextMatrix(msfg1.Row, 27)), "$%NBL$%", CompareMethod.Text) > 0 Then
                        ' Columns 11 and 15 of the current row are read as parallel comma lists:
                        ' position z of column 15 is a flag and position z of column 11 is a grid
                        ' column. If column 11 has fewer items, the index raises an error and the
                        ' handler returns False.
                        salaryArr = Split(msfg1.TextMatrix(msfg1.Row, 11), ",", , CompareMethod.Binary)
                        spcsalary_cnt = UBound(salaryArr)
                        Xmlarr = Split(msfg1.TextMatrix(msfg1.Row, 15), ",", , CompareMethod.Binary)
                        xml_cntt = UBound(Xmlarr)
                        For z = LBound(Xmlarr) To xml_cntt
                            If UCase(Trim(Xmlarr(z))) = "L" Then
                                If msfg1.Col = salaryArr(z) Then
                                    Return True

                                End If
                            End If
                        Next
                        ' Only the first matching header entry is examined, whether or not it
                        ' yielded True.
                        Exit For
                    End If

                    Exit For
                End If
            Next
        End If
        Exit Function
EH:
        msglog(Err.Description & Space(1) & "is_editallowed_NBLcell", False, True)
    End Function
    ''' <summary>
    ''' Scans the header NBL list for the first visible, NBL-marked row whose listed cell is empty.
    ''' It selects that cell with its pick list, shows message 1403 unless AvoidMsg is set, and
    ''' returns True; otherwise it returns False.
    ''' </summary>
    Public Function compulsory_NBL_cells_notfilled(msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As TextBox, ByRef lstsalaryitems As WinListBox, ByRef rslistitems As Recordset, Optional AvoidMsg As Boolean = False) As Boolean
        Dim z As Integer
        Dim Arr() As String
        Dim xml_cntt As Integer
        Dim NBL_Str As String
        Dim Paz As Integer
        Dim Pi As Integer
        Dim spaceArray() As String
        Dim cntt As Integer
        On Error GoTo EH
        NBL_Str = getArgColVal("NBL_CheckCell", msfg1.TextMatrix(0, 27))
        If Trim(NBL_Str) <> "" Then
            spaceArray = Split(NBL_Str, "^", , CompareMethod.Binary)
            cntt = UBound(spaceArray)
            For Pi = LBound(spaceArray) To cntt
                Arr = Split(spaceArray(Pi), ",", , CompareMethod.Binary)
                xml_cntt = UBound(Arr)
                ' The row is located by the entry's code; -1 is treated as not found and the entry
                ' is skipped.
                z = searchforindex(msfg1, Arr(0), 0, 0, False, 1, "")
                ' A non-numeric column field raises here, and the handler logs it and leaves the
                ' function returning its default False.
                Paz = CShort(Arr(1))
                If z <> -1 Then
                    ' Rows hidden with zero height are never reported, even when their cell is
                    ' empty.
                    If msfg1.RowHeight(z) > 0 Then
                        If msfg1.TextMatrix(z, Paz) = "" And InStr(1, Trim(msfg1.TextMatrix(z, 27)), "$%NBL$%", CompareMethod.Text) > 0 Then
                            select_cell_and_showlist(msfg1, z, Paz, txtinput, lstsalaryitems, rslistitems, False)
                            If Not AvoidMsg Then
                                MsgWelrezo("1403", "", "", "")
                            End If
                            Return True
                        End If
                    End If
                End If
            Next
        End If
        Return False
EH:
        msglog(Err.Description & Space(1) & "compulsory_NBL_cells_notfilled", False, True)
    End Function
    ''' <summary>
    ''' Moves the grid cursor to the given cell, hides the editor and list, and, if the grid is
    ''' visible, positions the textbox, fills and displays the list. listitemshown is set to True
    ''' only when the list ends up visible and is never reset to False here.
    ''' </summary>
    Public Sub select_cell_and_showlist(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef row_no As Integer, ByRef col_no As Integer, ByRef txtinput As TextBox, ByRef lstsalaryitems As System.Windows.Forms.ListBox, ByRef rslistitems As Recordset, Optional ByRef listitemshown As Boolean = False)
        On Error GoTo EH
        Dim tp As PictureBox
        Dim frm As Object
        frm = txtinput.FindForm()
        msfg1.Row = row_no
        msfg1.Col = col_no
        txtinput.Visible = False
        lstsalaryitems.Visible = False
        If msfg1.Visible Then
            msfg1.Focus()
            placetxtinput(msfg1, txtinput, row_no, col_no)
            selectfromlist(msfg1, "", lstsalaryitems, rslistitems, row_no, col_no, False, False, False, False)
            ' frm is late-bound, so the form that owns txtinput must expose a pictooltip member,
            ' or this raises and is logged.
            tp = frm.pictooltip
            displaylistbox_common(msfg1, lstsalaryitems, txtinput, tp, 0, Nothing)
            lstsalaryitems.BringToFront()
            If lstsalaryitems.Visible Then
                listitemshown = True
                lstsalaryitems.BringToFront()
                lstsalaryitems.Focus()
            End If
        End If
        Exit Sub
EH:
        msglog(Err.Description & Space(1) & "select_cell_and_showlist", False, True)
    End Sub
    ''' <summary>
    ''' Sets or clears the notification icon on each cell named in the row's spaces entry for
    ''' spaces_id. Fields per entry: 0 column, 1 alignment L/R/C, 2 help key, 3 "~"-list of status
    ''' characters to skip, 4 "~"-list of form tags to skip, 6 a formula name that must evaluate to
    ''' "Y".
    ''' </summary>
    Public Sub set_unset_notifyicon_forcell(ByRef msfg As AxwingridCAERPV1.Axwingrid, row_no As Integer, Optional Toset_ico As Boolean = True, Optional spaces_id As String = "NI", Optional SpacesColVal As String = "")
        Dim NI_Str As String
        Dim spaceArray() As String
        Dim cntt As Integer
        Dim NI_Arr() As String
        Dim xml_cntt As Integer
        Dim z As Integer
        Dim tmpstr As String
        Dim AvoidIcon As Boolean
        Dim frm_tag As String
        Dim n_f As String
        Dim col_no As Integer
        Dim row_save As Integer
        On Error GoTo EH
        col_no = -1
        row_save = -1
        If SpacesColVal = "" Then
            SpacesColVal = msfg.TextMatrix(row_no, 27)
        End If

        NI_Str = getSpaceColSpecialStringValues(SpacesColVal, spaces_id, 0)
        If Trim(NI_Str) <> "" Then
            ' CellPicture applies to the current cell, so the cursor is saved here and restored
            ' after the loop or in the handler.
            col_no = msfg.Col
            row_save = msfg.Row
            spaceArray = Split(NI_Str, "|", , CompareMethod.Binary)
            cntt = UBound(spaceArray)
            For z = LBound(spaceArray) To cntt
                AvoidIcon = False
                If Trim(spaceArray(z)) <> "" Then
                    NI_Arr = Split(Trim(spaceArray(z)), ",", , CompareMethod.Binary)
                    xml_cntt = UBound(NI_Arr)
                    msfg.Col = CInt(NI_Arr(0))
                    msfg.Row = row_no
                    If Toset_ico Then
                        If xml_cntt >= 3 Then
                            If Trim(NI_Arr(3)) <> "" Then
                                ' Wrapping both sides in "~" forces whole-token matching: "~A~B~"
                                ' contains "~B~" but not a part of a longer token. The list status
                                ' is tested only when it is non-blank.
                                If Trim(filemodule.CurStatus_List_Char) <> "" AndAlso InStr(1, "~" & NI_Arr(3) & "~", "~" & filemodule.CurStatus_List_Char & "~", CompareMethod.Text) > 0 Then
                                    AvoidIcon = True
                                End If
                                If Not AvoidIcon Then
                                    If InStr(1, "~" & NI_Arr(3) & "~", "~" & filemodule.CurStatus_Char & "~", CompareMethod.Text) > 0 Then
                                        AvoidIcon = True
                                    End If
                                End If
                            End If
                        End If
                        If Not AvoidIcon Then
                            If xml_cntt >= 4 Then
                                If Trim(NI_Arr(4)) <> "" Then
                                    ' The form tag is the form name with "Form" removed
                                    ' case-sensitively, so "SalaryForm" is compared as "Salary".
                                    frm_tag = Replace(filemodule.frmforms_form_name, "Form", "", , , CompareMethod.Binary)
                                    If InStr(1, "~" & NI_Arr(4) & "~", "~" & frm_tag & "~", CompareMethod.Text) > 0 Then
                                        AvoidIcon = True
                                    End If
                                End If
                            End If
                        End If

                        If Not AvoidIcon Then
                            ' More than five separators means field 6 exists; its "^F^" markers
                            ' are stripped before the constant is looked up and evaluated for this
                            ' grid.
                            If xml_cntt > 5 Then
                                n_f = Replace(NI_Arr(6), "^F^", "", , , CompareMethod.Binary)
                                If UCase(Trim(get_result_from_formula(msfg, GetGlobalConstantValue(n_f, "")))) <> "Y" Then
                                    AvoidIcon = True
                                End If
                            End If
                        End If

                        If Not AvoidIcon Then
                            ' The icon file depends on spaces_id: WI uses warning.ico, FRM16 uses
                            ' frm16dwnld.ico, and any other id uses notify.ico.
                            If spaces_id = "WI" Then   '17.4.1
                                msfg.CellPicture = WingridCellPicture(filemodule.curdir1 & "\Icons\warning.ico", 0, 0, 0, 0)
                            ElseIf spaces_id = "FRM16" Then
                                msfg.CellPicture = WingridCellPicture(filemodule.curdir1 & "\Icons\frm16dwnld.ico", 0, 0, 0, 0)
                            Else
                                msfg.CellPicture = WingridCellPicture(filemodule.curdir1 & "\Icons\notify.ico", 0, 0, 0, 0)    '17.4.1  changes
                            End If

                            ' An alignment other than L, R or C leaves the cell's existing picture
                            ' alignment as it was.
                            tmpstr = UCase(NI_Arr(1))
                            If tmpstr = "L" Then
                                msfg.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignLeftCenter
                            ElseIf tmpstr = "R" Then
                                msfg.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter
                            ElseIf tmpstr = "C" Then
                                msfg.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignCenterCenter
                            End If
                        Else
                            If msfg.CellPicture <> "" Then
                                msfg.CellPicture = ""
                            End If
                        End If
                    Else
                        ' With Toset_ico False, every listed cell is cleared without checking the
                        ' skip rules.
                        msfg.CellPicture = ""
                    End If
                End If
            Next
            msfg.Col = col_no
            msfg.Row = row_save
        End If
        Erase spaceArray
        Erase NI_Arr
        Exit Sub
EH:
        ' The -1 sentinels show whether the cursor had been saved before the error, so it is
        ' restored only in that case.
        If col_no <> -1 Then
            msfg.Col = col_no
        End If
        If row_save <> -1 Then
            msfg.Row = row_save
        End If
        msglog(Err.Description & Space(10) & "set_unset_notifyicon_forcell", False, True)
    End Sub
    ''' <summary>
    ''' Acts only when the click lands on the cell's picture; it finds the spaces entry for col_no
    ''' and either starts the Form 16 PDF import or opens help for the entry's key.
    ''' </summary>
    Public Sub show_notification_help(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal row_no As Integer, ByVal col_no As Integer, ByVal X_pos As Single, ByVal Y_Pos As Single, ByVal frm As Object, Optional ByVal spacescol_id As String = "NI")
        Dim bln_is_picture_click As Boolean
        Dim spacesarry() As String
        Dim spacesarry1() As String
        Dim j As Integer
        Dim sng_uniqeid As String
        Dim key As String = ""

        On Error GoTo EH
        If is_picture_click(msfg, X_pos, Y_Pos) Then
            bln_is_picture_click = True
        End If
        If bln_is_picture_click Then
            sng_uniqeid = getSpaceColSpecialStringValues(msfg.TextMatrix(row_no, 27), spacescol_id, 0)
            ' Prefixing "|" lets the first entry match as well; the test requires some entry to
            ' begin with the clicked column followed by a comma.
            If InStr(1, "|" & sng_uniqeid, "|" & col_no & ",", CompareMethod.Binary) > 0 Then
                spacesarry = Split(sng_uniqeid, "|", , CompareMethod.Binary)

                For j = LBound(spacesarry) To UBound(spacesarry)
                    ' The loop matches the column as any comma-delimited field of an entry and
                    ' stops at the first such entry; field 2 supplies the key, and a blank key
                    ' does nothing.
                    If InStr(1, "," & spacesarry(j) & ",", "," & col_no & ",", CompareMethod.Binary) > 0 Then
                        spacesarry1 = Split(spacesarry(j), ",", , CompareMethod.Binary)
                        If UBound(spacesarry1) >= 2 Then
                            key = spacesarry1(2)
                        End If
                        If Trim(key) <> "" Then
                            If Trim(UCase(key)) = "FORM16PDF" Then
                                form16_pdfimport()
                            Else
                                Show_help(frm, "", "", "", key)
                            End If
                        End If
                        Exit For
                    End If
                Next
            End If
        End If
        Erase spacesarry1
        Erase spacesarry
        Exit Sub
EH:
        msglog(Err.Description & Space(10) & "show_notification_help", False, True)
    End Sub
End Module
