' Holds helpers for the GST screens: exporting stored portal credentials to a new spreadsheet,
' triggering the full .NET download, setting menu visibility and tags, and reading the menu-list
' and return grids. Get_MethdTypeFrmMnuTbl and GETRowNum_Group scan grid rows for tokens packed
' into delimited strings, and the first matching row wins. AddRowsToSupplierListTable first gets
' the supplier or customer grid range from ReturnSuplierListGrid, then hands it to Update_SupGrid.
' Update_SupGrid merges new GSTINs into that grid, temporarily changing the shared globals rowsel
' and flgExcelImport and restoring them afterwards.
Imports AxwingridCAERPV1

Partial Module modFunction4

    ''' <summary>
    ''' Exactly one credential set is fetched: the e-way flag takes precedence if both flags are
    ''' True. Nothing is written unless a legal name, GSTN ID and username are all present.
    ''' </summary>
    Public Sub GST_PassworExportToXl(Optional ByVal is_e_way_password As Boolean = False, Optional is_einvoice_password As Boolean = False)
        On Error GoTo Herr
        Dim objexcel As Object
        Dim xlWb As Object
        Dim xlWs As Object
        Dim GSTNID As String = ""
        Dim username As String = ""
        Dim Password As String = ""
        Dim LegalName As String = ""
        ' Every space is removed, not just the ends, before the value is used as the lookup key.
        ' When it is empty, the user is sent back to text box 11 with no export.
        LegalName = Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", "")
        If Trim(LegalName) = "" Then
            MsgWelrezo("1678", "", "", "")
            frmmain.txtname(11).Focus()
            frmmain.txtname(11).SelectionLength = 0
            Exit Sub
        End If
        If is_e_way_password = True Then
            GetGSTLogin_usernameAndPwd(LegalName, GSTNID, username, Password, True, False, False)
            ' Only the e-way and e-invoice branches fall back to the text box when no stored
            ' password is found.
            If Trim(Password) = "" Then Password = Trim(frmmain.txtname(xlFilterNoFill).Text)
        ElseIf is_einvoice_password = True Then
            GetGSTLogin_usernameAndPwd(LegalName, GSTNID, username, Password, False, True, False)
            If Trim(Password) = "" Then Password = Trim(frmmain.txtname(xlFilterNoFill).Text)
        Else
            GetGSTLogin_usernameAndPwd(LegalName, GSTNID, username, Password, False, False, False)
        End If

        ' Both checks run before any spreadsheet object exists, so an early exit leaves nothing
        ' open.
        If Trim(GSTNID) = "" Or Trim(username) = "" Then
            If is_einvoice_password = True Then
                MsgWelrezo("2564", "", "", "")
            Else
                MsgWelrezo("1789", "", "", "")
            End If
            Exit Sub
        End If
        ' The data goes to the first worksheet of a freshly added workbook.
        CreateExcelappObject(objexcel)
        objexcel.Workbooks.add
        xlWb = objexcel.Workbooks(1)
        xlWs = xlWb.Worksheets(1)
        ' getting to record and writting the data into EXCEL
        xlWs.Cells(1, 1).columnwidth = 15
        xlWs.Cells(1, 2).columnwidth = 18

        xlWs.Cells(1, 1).value = "Legal name"
        xlWs.Cells(1, 1).Font.Bold = True
        xlWs.Cells(1, 2).value = Password

        xlWs.Cells(2, 1).value = "Username"
        xlWs.Cells(2, 1).Font.Bold = True
        xlWs.Cells(2, 2).value = GSTNID

        xlWs.Cells(3, 1).value = "Password"
        xlWs.Cells(3, 1).Font.Bold = True
        ' The leading apostrophe makes the spreadsheet store the value as text, so digit-only
        ' values keep leading zeros and are not shown in number format.
        xlWs.Cells(3, 2).value = "'" & username


        ' The workbook is left visible and unsaved for the user; only the references are dropped
        ' here. The export is logged only after this succeeds.
        objexcel.Visible = True
        objexcel = Nothing
        xlWs = Nothing
        xlWb = Nothing
        frmmain.UpdatePW_Export_Log("")
        Exit Sub
Herr:
        msglog(Err.Description & Space(10) & "GST_PassworExportToXl", False, True)
    End Sub
    Public Sub CheckandinstallDotnetFull()
        On Error GoTo Herr
        Dim is_dotnet_installed As Boolean = False
        Dim ret As Byte = CheckDotnetFrameworkVersion(True, is_dotnet_installed)
        ' The download is skipped only when the framework flag is False and the check returned
        ' exactly 2.
        If is_dotnet_installed = True Or (ret <> 2) Then
            CheckAndDownloadOtherfeature(frmmain, "DOTNET4Full", True, True, True)
        End If
        Exit Sub
Herr:
        msglog(Err.Description & Space(10) & "CheckandinstallDotnetFull", False, True)
    End Sub
    Public Sub MenuTbl_Basd_Vsblty_SetTag(ByVal FormName As String, ByVal MenuTag As String, ByVal menuname As String, Optional ByVal Flgvisible As Boolean = False, Optional Settag As String = "", Optional menucaption As String = "")
        On Error GoTo Herr
        Dim menu_control As Object = Nothing
        ' With no menu name, the menu is resolved from the form name. A named control not found on
        ' frmmain falls back to get_arr_control.
        If menuname = "" Then
            Call Returnmenuname(FormName, menu_control)
        Else
            menu_control = frmmain.Controls(menuname)
            If menu_control Is Nothing Then
                menu_control = get_arr_control(menuname)
            End If
        End If
        ' The tag passed on is MenuTag with Settag appended.
        Call Menuvisibltybasedontag(menu_control, MenuTag, Flgvisible, MenuTag & Settag, menucaption)
        menu_control = Nothing
        Exit Sub
Herr:
        msglog(Err.Description & Space(10) & "MenuTbl_Basd_Vsblty_SetTag", False, True)
    End Sub
    Public Function Get_MethdTypeFrmMnuTbl(FormName As String, MenuTag As String) As String
        On Error GoTo herr
        Dim i As Integer, rowcount As Integer
        Dim method_colnum As String
        Dim FromNam_colnum As Integer
        Dim tagstieng_colnum As Integer
        Dim Returnstr As String = ""
        ' "GSTR" is removed case-insensitively, so "GSTR3B" is matched as "3B".
        FormName = Replace(FormName, "GSTR", "", , , vbTextCompare)
        method_colnum = 2
        FromNam_colnum = 1
        tagstieng_colnum = 9
        ' Row 0 is skipped. Column 1 holds a comma list of form names, and column 9 holds a
        ' plus-separated tag string.
        For i = 1 To MDIItax.msfg_menulist.Rows - 1
            If InStr(1, MDIItax.msfg_menulist.get_TextMatrix(i, tagstieng_colnum), "+") > 0 Then
                ' Wrapping both sides in commas makes this a whole-token match, so "3B" does not
                ' match "3BX".
                If InStr(1, "," & MDIItax.msfg_menulist.get_TextMatrix(i, FromNam_colnum) & ",", "," & FormName & ",", vbTextCompare) > 0 Then
                    If InStr(1, "+" & MDIItax.msfg_menulist.get_TextMatrix(i, tagstieng_colnum) & "+", "+" & MenuTag & "+", vbTextCompare) > 0 Then
                        ' The result is the text between the first and second "+". For example,
                        ' with a column-9 value of "SAVE+EXCEL+X" and MenuTag "SAVE", the result
                        ' is "EXCEL".
                        Returnstr = Mid(MDIItax.msfg_menulist.get_TextMatrix(i, tagstieng_colnum), InStr(1, MDIItax.msfg_menulist.get_TextMatrix(i, tagstieng_colnum), "+") + 1)
                        If InStr(1, Returnstr, "+") > 0 Then
                            Returnstr = Mid(Returnstr, 1, InStr(1, Returnstr, "+") - 1)
                        End If
                        Exit For
                    End If
                End If
            End If
        Next
        ' "WEB" is returned when no row matches and also when the matched segment is empty, as in
        ' "SAVE++X".
        If Returnstr = "" Then Returnstr = "WEB"
        Return Returnstr
' On an error the handler logs it and the function ends without a return, giving Nothing.
herr:
        msglog(Err.Description & Space(10) & "Get_MethdTypeFrmMnuTbl", False, True)
    End Function

    ''' <summary>
    ''' Returns the first row whose DATFILE "File" argument, minus "Form_", equals the group ID, or
    ''' -1. The matching row's Category goes back through GSTRCategory.
    ''' </summary>
    Public Function GETRowNum_Group(GStrGrpID As String, Optional ByRef msfg As Axwingrid = Nothing, Optional ByRef GSTRCategory As String = "", Optional ByVal frm As Object = Nothing) As Integer
        On Error GoTo Herr
        Dim returnValue As Integer = -1
        Dim Filename As String, str As String
        Dim flgvalid As Boolean
        Dim specialstring As String = ""
        Dim return_part As Byte
        Dim temp_Form_name As String = "", temp_GSTR_Cat As String
        Dim quarter_str As String

        ' Because msfg is ByRef, the caller's variable is set to the resolved grid (frm.msfg1,
        ' with frm defaulting to frmfbt).
        If msfg Is Nothing Then
            If frm Is Nothing Then frm = frmfbt
            msfg = frm.msfg1
        End If
        returnValue = -1
        ' A plain "GSTRCMP" request becomes the quarter-specific ID before matching.
        If GStrGrpID = "GSTRCMP" Then
            quarter_str = ""
            Call returnQuarter(quarter_str, "")
            GStrGrpID = "GSTRCMP" & quarter_str
        End If
        For i As Integer = 0 To msfg.Rows - 1
            ' Column 27 holds the space-column special string. Its JSONGRPID value is a
            ' slash-separated ID list, matched here as whole tokens.
            specialstring = UCase(Trim$(getSpaceColSpecialStringValues(Trim$(msfg.get_TextMatrix(i, 27)), "JSONGRPID", 3)))
            If specialstring <> "" Then
                If (InStr(1, "/" & specialstring & "/", "/" & GStrGrpID & "/", vbTextCompare)) <> 0 Then
                    flgvalid = False
                    ' For composition software, a row is accepted only if column 27 contains
                    ' "#File$Form_GSTRCMP<quarter>|". The quarter is computed once and cached in
                    ' temp_Form_name.
                    If UCase(Trim(special_sw_name)) = "GSTCOMPOSITION" Then
                        If temp_Form_name = "" Then
                            quarter_str = ""
                            Call returnQuarter(quarter_str, "")
                            temp_Form_name = "GSTRCMP" & quarter_str
                        End If
                        Filename = UCase(Trim$(getSpaceColSpecialStringValues(Trim$(msfg.get_TextMatrix(i, 27)), "DATFILE", 3)))
                        If InStr(1, msfg.get_TextMatrix(i, 27), "#File$Form_" & temp_Form_name & "|", vbTextCompare) > 0 Then
                            flgvalid = True
                        End If
                        Filename = ""
                    Else
                        flgvalid = True
                    End If

                    If flgvalid Then
                        ' return_part_value picks which DATFILE part corresponds to this group ID
                        ' within the JSONGRPID list.
                        return_part = return_part_value(specialstring, GStrGrpID)
                        Filename = getSpaceColSpecialStringValues(Trim$(msfg.get_TextMatrix(i, 27)), "DATFILE", return_part)
                        str = getArgColVal("File", Filename)
                        If UCase(Trim(Replace(str, "Form_", "", , , vbTextCompare))) = UCase(GStrGrpID) Then
                            returnValue = i
                            GSTRCategory = Trim(getArgColVal("Category", Filename))
                            Exit For
                        End If
                    Else
                        Continue For
                    End If
                Else
                    ' When a row lists other group IDs, only GSTRCMP-prefixed IDs may still match,
                    ' through DATFILE part 0.
                    If InStr(1, GStrGrpID, "GSTRCMP", vbTextCompare) = 1 Then
                        Filename = getSpaceColSpecialStringValues(Trim(msfg.get_TextMatrix(i, 27)), "DATFILE", 0)
                        str = getArgColVal("File", Filename)
                        If UCase(Trim$(Replace(str, "Form_", "", , , vbTextCompare))) = UCase(GStrGrpID) Then
                            returnValue = i
                            GSTRCategory = Trim(getArgColVal("Category", Filename))
                            Exit For
                        End If
                    End If
                End If
            Else
                ' Rows without JSONGRPID are compared using DATFILE part 0.
                Filename = getSpaceColSpecialStringValues(Trim$(msfg.get_TextMatrix(i, 27)), "DATFILE", 0)
                str = getArgColVal("File", Filename)

                If UCase(Trim$(Replace(str, "Form_", "", , , vbTextCompare))) = UCase(GStrGrpID) Then
                    returnValue = i
                    GSTRCategory = Trim(getArgColVal("Category", Filename))
                    Exit For
                End If

            End If
        Next
        Return returnValue
Herr:
        msglog(Err.Description & Space(10) & "GETRowNum_Group", False, True)
        Return returnValue
    End Function
    Public Function IsRightclickmenuApplicable(frm As Object, row As Integer) As Boolean
        'This function is used to check that right click menu is applicable or not
        On Error GoTo Herr
        Dim objectliststr As String
        ' The result is True only on frmfbt when GST_Software is 1 and no child window is open.
        ' The row must also have a non-empty File argument, and the grid's current column must be
        ' 4; every other path returns the default False.
        If GST_Software = 1 And UCase(Trim(frm.name)) = "FRMFBT" Then
            If Not inchildwindow Then
                objectliststr = "File"
                If Trim(Replace(getArgColVal(objectliststr, getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.get_TextMatrix(row, 27)), "DATFILE", 0)), "Form_", "", , , vbTextCompare)) = "" Then Exit Function
                If frmfbt.msfg1.Col = 4 Then Return True
            End If
        End If
        Exit Function
Herr:
        msglog(Err.Description & Space(10) & "IsRightclickmenuApplicable", False, True)
    End Function
    Public Sub AddRowsToSupplierListTable(TempGrdGSTN As Object, Optional customerlist As Boolean = False)
        On Error GoTo Herr
        Dim strsel As Object = Nothing
        Dim Blankrow As Boolean
        Dim row_end As Integer, row_start As Integer
        Dim name_colnum As Integer, GSTIN_colnum As Integer

        ' ReturnSuplierListGrid supplies the grid, its row range and the name and GSTIN column
        ' numbers. customerlist selects the customer list instead of the supplier list.
        Call ReturnSuplierListGrid(strsel, row_start, row_end, name_colnum, GSTIN_colnum, customerlist, False, 0, 0)
        If strsel IsNot Nothing Then
            ' For a multi-row range, the last row is excluded from copying. A one-row range is
            ' kept, and Blankrow tells Update_SupGrid to insert at that row rather than after it.
            If row_start <> row_end Then
                row_end = row_end - 1
                Blankrow = False
            Else
                Blankrow = True
            End If

            Call Update_SupGrid(TempGrdGSTN, strsel, row_start, row_end, name_colnum, GSTIN_colnum, Blankrow)
        End If
        Exit Sub
Herr:
        msglog(Err.Description & Space(10) & "AddRowsToSupplierListTable", False, True)
    End Sub
    ''' <summary>
    ''' Result_grid uses column 0 for names, column 1 for GSTINs and column 2 for a marker. Rows
    ''' marked "2" that are not duplicates are inserted into SupList_grid.
    ''' </summary>
    Public Sub Update_SupGrid(Result_grid As Axwingrid, ByRef SupList_grid As Axwingrid, Sup_srow As Integer, Sup_erow As Integer, name_colnum As Integer, GSTIN_colnum As Integer, Blankrow As Boolean)
        On Error GoTo Herr
        Dim rowsel_temp As Integer, iCount As Integer, flgsucces As Byte, irow As Integer, str As String, diialogstingstoretemp As String, Row_start As Integer
        ' rowsel is global and is consumed by addrow and processformula, so it is saved here and
        ' restored at the end.
        rowsel_temp = rowsel
        SupList_grid.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
        SupList_grid.Col = GSTIN_colnum
        SupList_grid.Row = Sup_srow
        SupList_grid.RowSel = Sup_erow
        SupList_grid.ColSel = GSTIN_colnum
        ' Clip returns the selected cells as delimited text. Assigning it to a selection of the
        ' same height pastes one value per row.
        str = SupList_grid.Clip
        Row_start = Result_grid.Rows
        ' Result_grid grows by the range height, and the existing supplier GSTINs and names are
        ' appended below its current rows.
        iCount = Sup_erow - Sup_srow + 1
        Result_grid.Rows = Result_grid.Rows + iCount
        Result_grid.Col = 1
        Result_grid.Row = Row_start
        Result_grid.RowSel = Result_grid.Rows - 1
        Result_grid.Clip = str

        SupList_grid.Col = name_colnum
        SupList_grid.Row = Sup_srow
        SupList_grid.RowSel = Sup_erow
        SupList_grid.ColSel = name_colnum
        str = SupList_grid.Clip

        Result_grid.Col = 0
        Result_grid.Row = Row_start
        Result_grid.RowSel = Result_grid.Rows - 1
        Result_grid.Clip = str

        ' The sort is keyed on columns 1 to 2, so equal GSTINs become adjacent. A blank marker
        ' sorts before "2".
        Result_grid.Col = 1
        Result_grid.Row = 0
        Result_grid.RowSel = Result_grid.Rows - 1
        Result_grid.ColSel = 2
        Result_grid.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringAscending
        For irow = 1 To Result_grid.Rows - 1
            ' Any row repeating the GSTIN above it gets marker "0". For example, if supplier row
            ' "27AAA" (blank marker) is followed by an incoming "27AAA" marked "2", the incoming
            ' row becomes "0" and is not added.
            If Trim$(Result_grid.get_TextMatrix(irow - 1, 1)) = Trim$(Result_grid.get_TextMatrix(irow, 1)) Then
                Result_grid.set_TextMatrix(irow, 2, "0")
            End If
        Next
        ' A descending sort on column 2 moves the remaining "2" rows to the top, which the
        ' insertion loop depends on.
        Result_grid.Col = 2
        Result_grid.Row = 0
        Result_grid.RowSel = Result_grid.Rows - 1
        Result_grid.ColSel = 2
        Result_grid.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringDescending
        If Blankrow Then
            irow = Sup_erow
        Else
            irow = Sup_erow + 1
        End If
        ' flgExcelImport is forced to 0 while rows are added and formulas run, then restored to
        ' its previous value.
        flgsucces = flgExcelImport
        flgExcelImport = 0
        ' Rows are added in order from irow, and the loop stops at the first row not marked "2".
        For iCount = 0 To Result_grid.Rows - 1
            If Trim$(Result_grid.get_TextMatrix(iCount, 2)) = "2" Then
                rowsel = irow
                Call addrow(SupList_grid, 0, False, False, False)
                SupList_grid.set_TextMatrix(irow, GSTIN_colnum, Result_grid.get_TextMatrix(iCount, 1))
                SupList_grid.set_TextMatrix(irow, name_colnum, Result_grid.get_TextMatrix(iCount, 0))

                rowsel = irow
                ' Formulas are recalculated for each new row immediately after its GSTIN and name
                ' are written.
                Call processformula(SupList_grid, irow, True, False, False, False, False, False, "", 0)
                irow = irow + 1
            Else
                Exit For
            End If
        Next
        flgExcelImport = flgsucces

        rowsel = rowsel_temp
        Exit Sub
Herr:
        msglog(Err.Description & Space(10) & "Update_SupGrid", False, True)
    End Sub
End Module
