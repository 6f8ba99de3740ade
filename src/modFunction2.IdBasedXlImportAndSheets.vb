' Keeps a workbook's monthly purchases sheet and the grid-driven Excel import settings in step,
' and clears sub-table rows in the main grid. One routine swaps a named worksheet in as
' "Purchases" and repoints the SHDATA sheets at it. Another reads the column ID, include and skip
' lists from column 27 of a grid row into arrays sized to the grid. The other routines retry a
' sheet visibility change once, clear the flagged sub-table rows and recalculate them, read the
' last-used version details from a text file, and close the PDF import form. Every routine logs
' errors through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Runtime.InteropServices
Partial Module modFunction2
    ''' <summary>
    ''' Excel rejects two sheets with the same name, so the current purchases sheet is first renamed
    ''' to the placeholder "&lt;&amp;Purchases&amp;&gt;", which frees "Purchases" for the matched
    ''' sheet. Excel rewrites formula references on rename, so formulas that pointed at the old
    ''' sheet now read "&lt;&amp;Purchases&amp;&gt;". The second loop turns that text back into
    ''' "Purchases", which now means the swapped-in sheet.
    ''' </summary>
    Public Sub decide_PurchasesShBasedOnMonth(ByVal NewPurchases_SheetName As String, ByVal xlWB As Object, ByRef xlshPurchases As Object)
        On Error GoTo ErrHandler
        Dim xlsh As Object
        Dim str_PurchasesShCodeName As String = ""
        Dim defdisp_alert_state As Boolean

        ' Alerts are turned off while renaming and replacing so Excel raises no prompts; the saved
        ' state is restored on both the normal and the error exit.
        defdisp_alert_state = xlWB.Application.DisplayAlerts
        If defdisp_alert_state = True Then
            xlWB.Application.DisplayAlerts = False
        End If
        For Each xlsh In xlWB.Worksheets
            ' Names are trimmed and upper-cased, so " jan purchases" matches "JAN PURCHASES"; only
            ' the first match is used.
            If UCase(Trim(xlsh.Name)) = UCase(Trim(NewPurchases_SheetName)) Then
                xlshPurchases.Name = "<&Purchases&>"
                xlsh.Name = "Purchases"
                str_PurchasesShCodeName = xlsh.codename
                ' The A1 value moves from the outgoing sheet to the incoming one, then A1 is
                ' cleared on the outgoing sheet.
                xlsh.Cells(1, 1) = xlshPurchases.Cells(1, 1).value
                xlshPurchases.Cells(1, 1) = ""
                ' The value 2 is Excel's very-hidden state and -1 is visible, so the old sheet
                ' drops out of the sheet tabs.
                SetXlSheetVisibility(xlshPurchases, 2)
                SetXlSheetVisibility(xlsh, -1)
                ' The ByRef argument is rebound so the caller gets the new sheet; Excel's name
                ' lookup ignores case, so "PURCHASES" finds it.
                xlshPurchases = xlWB.Worksheets("PURCHASES")
                Exit For
            End If
        Next

        Dim intvisibility As Integer
        Dim cellstr As String
        For Each xlsh In xlWB.Worksheets
            ' A return of 1 means the code name begins with "SHDATA"; sheets with a blank A1 are
            ' skipped.
            If InStr(1, xlsh.codename, "SHDATA", vbTextCompare) = 1 Then
                If Trim(xlsh.Cells(1, 1).value) <> "" Then
                    ' The sheet is shown for the replace and its prior visibility is put back at
                    ' the end of the block.
                    intvisibility = xlsh.Visible
                    If (intvisibility <> -1) Then
                        SetXlSheetVisibility(xlsh, -1)
                    End If
                    ' The value 2 is a part-of-cell match and 1 is a row-by-row search, so the
                    ' placeholder is replaced wherever it occurs inside a cell's text.
                    xlsh.Cells.Replace(What:="<&Purchases&>", Replacement:="Purchases",
                                       LookAt:=CByte(2), SearchOrder:=CByte(1), MatchCase:=False, SearchFormat:=True,
                                       ReplaceFormat:=True)
                    cellstr = Trim(xlsh.Cells(1, 11).value)
                    If cellstr <> "" Then
                        ' This strips two characters from each end; for example "$#SHPURCHASE$#"
                        ' (14 characters) becomes Mid(3, 10) = "SHPURCHASE".
                        cellstr = Mid(Trim(xlsh.Cells(1, 11).value), 3, Len(Trim(xlsh.Cells(1, 11).value)) - 4)
                        If UCase(cellstr) = "SHPURCHASE" Then
                            ' K1 is rewritten with the swapped-in sheet's code name, in the same
                            ' "$#...$#" wrapping.
                            xlsh.Cells(1, 11) = "$#" & str_PurchasesShCodeName & "$#"
                        End If
                    End If
                    SetXlSheetVisibility(xlsh, intvisibility)
                End If
            End If
        Next
        xlWB.Application.DisplayAlerts = defdisp_alert_state
        Exit Sub

ErrHandler:
        xlWB.Application.DisplayAlerts = defdisp_alert_state
        msglog(Err().Description & Space(10) & "decide_PurchasesShBasedOnMonth", False, True)
    End Sub
    ''' <summary>
    ''' The result is True only when the column 27 config holds a $%COLID$% entry and the year
    ''' checks pass; otherwise it is False. In either case, the four ByRef arrays come back
    ''' re-created with one slot per grid column.
    ''' </summary>
    Public Function prepare_for_id_based_xlimport(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef id_info_row As Integer, ByRef col_id() As String,
                                                  ByRef col_incl() As Boolean, ByRef col_skp() As Boolean, ByRef col_width() As Integer) As Boolean
        On Error GoTo ErrHandler
        Dim colindex, id_info, col_id_end As Integer
        Dim id_str As String
        Dim id_str_arr() As String

        ' ReDim without Preserve discards the caller's old contents, so every column starts
        ' unnamed, excluded, not skipped and at width 0.
        ReDim col_id(msfg.Cols - 1)
        ReDim col_incl(msfg.Cols - 1)
        ReDim col_skp(msfg.Cols - 1)
        ReDim col_width(msfg.Cols - 1)

        'IF you don't specify XL_INCL_SKP_COLS for column mentioned in sheetcell then include the column if it is not
        'included in optional field params of formula or any other formula require this column. 
        If GST_Software = 0 Or ay_First_part >= 2022 Then
            ' Together with the line above, the year must be at least 2021, and from 2022 any
            ' GST_Software value passes. For example, a year of 2021 passes only when GST_Software
            ' is 0.
            If ay_First_part >= 2021 Then
                If InStr(1, msfg.TextMatrix(id_info_row, 27), "$%COLID$%", vbTextCompare) > 0 Then
                    prepare_for_id_based_xlimport = True

                    id_str = getSpaceColSpecialStringValues(msfg.TextMatrix(id_info_row, 27), Replace("$%COLID$%", "$%", ""), 0) 'for KPO id based xlsh import coding started on 23-may-2016
                    id_str_arr = Split(id_str, ",")

                    ' Split of an empty string still yields one empty element, so an end index of
                    ' -1 is used to skip the loop.
                    If id_str = "" Then
                        col_id_end = -1
                    Else
                        col_id_end = UBound(id_str_arr)
                    End If
                    For id_info = LBound(id_str_arr) To col_id_end
                        ' Each entry is "column|ID". For example, "7|purchases_GSTR2A(2)" stores
                        ' "PURCHASES_GSTR2A(2)" at col_id(7); an index beyond the grid's columns
                        ' goes to the error handler.
                        col_id(Val(Split(id_str_arr(id_info), "|")(0))) = UCase(Trim(Split(id_str_arr(id_info), "|")(1))) 'e.g split like ->7|purchases_GSTR2A_no_GSTIN_BN(2), 27|purchases_GSTR2A_no_GSTIN(2), 36|purchases_GSTR2A(2)
                    Next
                    'New include and skip column coding for config based xl import on 6-Dec-2016
                    If InStr(1, msfg.TextMatrix(id_info_row, 27), "$%XL_INCL_SKP_COLS$%", vbTextCompare) > 0 Then
                        'eg   1) look at onboard_EXPORT_FORMAT_MIS_ADOP.dat file
                        '25  $-LOOKUP_TAB_EXPORT(INV_DATE^DROP_DOWN_VALUES=4/4/2016|5/5/2017(SEL=1),VALID_GL_ENT_CODES,GLE_COLS) 
                        '26  $%XL_INCL_SKP_COLS$%30,19/25~The Gross amount is computed as Total Minus TAX total,|35,12~Taxable is not fetched as Gross amount includes tax on this print
                        'OR
                        'eg   2) look at mis_transform.dat file
                        '7	ID	$%XLIMPORT_COLID$%1|purchases_GSTR2A_no_GSTIN_BN(2),7|PURCHASES_MAJOR_EXPENSE,8|PURCHASES_OTHER_EXPENSE,9|transform1,10|transform2,11|transform3       $%XLIMPORT_COLID$%1|B2B_GSTR2A(2),7|B2B_MAJOR_EXPENSE,8|B2B_OTHER_EXPENSE,9|transform1,10|transform2,11|transform3
                        '10	Purchase invoice no.	transform1={"formula":"$-IGNORE_DUP_HEADERS("%FILE_COL_VALUE%",SRC)","onblank":"REW","columns": [3]}        transform1={"formula":"FIND_REPLACE($-IGNORE_DUP_HEADERS("%FILE_COL_VALUE%",SRC),/./-)" }
                        id_str = getSpaceColSpecialStringValues(msfg.TextMatrix(id_info_row, 27), Replace("$%XL_INCL_SKP_COLS$%", "$%", ""), 0)
                        'Note: %VALUE% will used as cell contains LOOKUP_TAB_EXPORT formula to retrieve correct incl/skipped list. 
                        'This works only if dropdown cell value matches any of the sub-table cell value's first column's 1st unique information 
                        '%VALUE% could be avoided if LOOKUP_TAB_EXPORT is configured with only one start row item for sub-table
                        If InStr(1, id_str, "|", vbTextCompare) = 0 Then
                            '%ROWVAL% condition works if you configure colxx to be mapped for optional field param value like, 30,%ROWVAL% and include,skip list will be fetched from msfg.textmatrix(current row,30) value
                            'here 30 is col num for firm code ay_period drop down in onboard sheet by default.
                            colindex = searchforindex(msfg, Split(id_str, ",")(0), 0, 0, False, 1, "")

                            ' Without a "|", the value is taken as "rowkey,column". The row found
                            ' by searchforindex supplies the real list from that column, and no
                            ' row found leaves the list empty.
                            If colindex <> -1 Then id_str = msfg.TextMatrix(colindex, CInt(Split(id_str, ",")(1))) Else id_str = ""
                        End If

                        If id_str <> "" Then
                            ' The list has the form "include list|skip list", and each include
                            ' item is "ID" or "ID/width". The text must contain "|", because
                            ' otherwise the length passed to Mid is negative and control goes to
                            ' the handler.
                            id_str_arr = Split(Mid(id_str, 1, InStr(1, id_str, "|") - 1), ",")
                            If Mid(id_str, 1, InStr(1, id_str, "|") - 1) = "" Then
                                col_id_end = -1
                            Else
                                col_id_end = UBound(id_str_arr)
                            End If
                            For id_info = LBound(id_str_arr) To col_id_end
                                For colindex = LBound(col_id) To UBound(col_id)
                                    If col_id(colindex) <> "" Then
                                        If col_id(colindex) = UCase(Trim(Split(id_str_arr(id_info), "/")(0))) Then
                                            col_incl(colindex) = True
                                            ' Only columns hidden with zero width are widened. For
                                            ' example, "PURCHASES_X/2000" sets width 2000, and a
                                            ' bare "PURCHASES_X" gets 1150.
                                            If msfg.ColWidth(colindex) = 0 Then
                                                If InStr(1, id_str_arr(id_info), "/") > 0 Then col_width(colindex) = CInt(Val(Split(id_str_arr(id_info), "/")(1))) Else col_width(colindex) = 1150
                                                msfg.ColWidth(colindex) = col_width(colindex)
                                            End If
                                            ' The search stops at the first column carrying the
                                            ' ID, so a duplicated ID flags only the leftmost
                                            ' column.
                                            Exit For
                                        End If
                                    End If
                                Next
                            Next
                            ' The text after the first "|" lists IDs to skip, which are matched
                            ' the same way but with no width part.
                            id_str_arr = Split(Mid(id_str, InStr(1, id_str, "|") + 1), ",")
                            If Mid(id_str, InStr(1, id_str, "|") + 1) = "" Then
                                col_id_end = -1
                            Else
                                col_id_end = UBound(id_str_arr)
                            End If
                            For id_info = LBound(id_str_arr) To col_id_end
                                For colindex = LBound(col_id) To UBound(col_id)
                                    If col_id(colindex) <> "" Then
                                        If col_id(colindex) = UCase(Trim(id_str_arr(id_info))) Then
                                            col_skp(colindex) = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    End If
                End If
            End If
        End If
        Exit Function
ErrHandler:
        msglog(Err().Description & Space(10) & "prepare_for_id_based_xlimport", False, True)
    End Function
    ''' <summary>
    ''' A failed assignment waits 500 ms and Resume re-runs the same line once. The first_try flag,
    ''' which is reset on each call, keeps this to a single retry before the error is logged.
    ''' </summary>
    Public Sub SetXlSheetVisibility(ByRef xlSH As Object, ByRef xlshvisibility As Integer)
        On Error GoTo ErrHandler
        Dim first_try As Byte = 1
        xlSH.Visible = xlshvisibility
        Exit Sub
ErrHandler:
        If first_try = 1 Then
            first_try = 0
            Sleep(500)
            Resume
        End If
        msglog(Err().Description & Space(10) & "SetXlSheetVisibility", False, True)
    End Sub
    ''' <summary>
    ''' Column 17 of current_row holds an ID with a "+n" suffix, for example "SUB1+3". No "+" or a
    ''' zero count makes it return at once, and the whole trimmed text, suffix included, is matched
    ''' against column 0.
    ''' </summary>
    Public Sub delete_specified_subtable_rows(ByRef current_row As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim found As Boolean = False
        Dim subtable_torow As Integer
        Dim i_id_index As String = ""
        If InStr(1, msfg.TextMatrix(current_row, 17), "+") = 0 Then Exit Sub
        ' CShort raises an error on a non-numeric suffix, and control then goes to the handler.
        subtable_torow = CShort(Mid(Trim(msfg.TextMatrix(current_row, 17)), InStr(1, Trim(msfg.TextMatrix(current_row, 17)), "+") + 1))
        If subtable_torow = 0 Then Exit Sub
        Dim subtable_id As String
        Dim i_index As Integer
        Dim prev_col As Integer
        subtable_id = Trim(msfg.TextMatrix(current_row, 17))
        Dim instbl As Boolean
        ' The scan runs bottom-up and stops at the first non-matching row after a match, so only
        ' the lowest contiguous block of matching rows is visited.
        For i_index = msfg.Rows - 1 To 1 Step -1
            If msfg.TextMatrix(i_index, 0) = subtable_id Then
                instbl = False
                ' Only rows whose column 27 holds $%DELROWVAL$% are cleared; other matching rows
                ' are skipped but still count as part of the block.
                If InStr(1, msfg.TextMatrix(i_index, 27), "$%DELROWVAL$%", vbTextCompare) > 0 Then
                    instbl = True
                End If
                If instbl Then
                    rowsel = i_index
                    Dim i_cols_str As String
                    ' The commas are padded around the list so that column 3 matches ",3," and not
                    ' ",13,".
                    i_cols_str = "," & getSpaceColSpecialStringValues(msfg.TextMatrix(i_index, 27), "OUT_TO_I_COLS", 0) & ","
                    For prev_col = 0 To msfg.Cols - 1
                        If checkwhetherinputexists(msfg, i_index, prev_col) = -1 Then
                            If IsIOCell(msfg, i_index, prev_col, i_id_index, "", "", "", "", "") = True Then
                                ' Output-type ("O" or blank) IO cells are cleared only when listed
                                ' in OUT_TO_I_COLS. They are converted to input first, with
                                ' AvoidIOProcessFormula forced to 1 for that call and then
                                ' restored.
                                If i_id_index = "O" Or i_id_index = "" Then
                                    If InStr(1, i_cols_str, "," & prev_col & ",") > 0 Then 'this code added to support special out to I column based on sheetcell values on 19-Aug-2013
                                        Dim tempioption As Byte = AvoidIOProcessFormula
                                        AvoidIOProcessFormula = 1
                                        convert_IO_Click_event(msfg, i_index, prev_col, "I", False, "")
                                        AvoidIOProcessFormula = tempioption
                                        msfg.TextMatrix(i_index, prev_col) = ""
                                        colsel = prev_col
                                    End If
                                Else
                                    msfg.TextMatrix(i_index, prev_col) = ""
                                    colsel = prev_col
                                End If
                            End If
                        Else
                            msfg.TextMatrix(i_index, prev_col) = ""
                            colsel = prev_col
                        End If
                    Next
                    ' The row is recalculated once after all its columns are cleared; rowsel and
                    ' colsel are shared state set during the loop.
                    processformula(msfg, rowsel, False, False, False, False, False, False, "", 0)
                End If
                found = True
            Else
                If found Then Exit For
            End If
        Next
        ' Failures during recolouring are ignored, so rowsel and the edit flags are still reset.
        ' Redraw is suspended during the recolour and then restored.
        On Error Resume Next
        Dim oldredraw As Boolean
        oldredraw = msfg.Redraw
        msfg.Redraw = False
        inputcells_color_set_or_remove(msfg, current_row, "REMOVE", True, False)
        msfg.Redraw = oldredraw
        On Error GoTo ErrHandler
        rowsel = current_row
        setflags_forfile_edit(False)
        Exit Sub
ErrHandler:
        msglog(Err().Description & Space(10) & "delete_specified_subtable_rows", False, True)
    End Sub
    ''' <summary>
    ''' The result is "" when the file is blank or an error occurs. The driver name is written back
    ''' only when the file has content, with both values parsed by getArgColVal.
    ''' </summary>
    Public Function get_lastused_chromeversion(Optional ByRef lastused_drivername As String = "") As String
        get_lastused_chromeversion = ""
        On Error GoTo ErrHandler
        Dim filestr As String = ""
        getvalfromfile(CurUserAPPpath & "\lastchromeversion.txt", filestr)
        If Trim(filestr) <> "" Then
            lastused_drivername = getArgColVal("drivername", filestr)
            Return getArgColVal("chrome_ver", filestr)
        End If
        Exit Function
ErrHandler:
        msglog(Err().Description & Space(10) & "get_lastused_chromeversion", False, True)
    End Function
    ''' <summary>
    ''' The form is closed only if loaded. AvoidfrmActivated is raised around Select and lowered
    ''' before Close, and the grid cell, frame, import grid reference and misdopload flag are reset
    ''' first.
    ''' </summary>
    Private Sub importpdf_exit()
        On Error GoTo ErrHandler
        frmmain.msfg1.TextMatrix(8, 29) = ""
        frmmain.FraMassImport.Visible = False
        frmmisadop.MsfgPdfImport = Nothing
        misdopload = 0
        If IsFormLoaded("frmmisadop", "") Then
            AvoidfrmActivated = 1
            If frmmisadop.IsHandleCreated = False Then frmmisadop.Select()
            AvoidfrmActivated = 0
            frmmisadop.Close()
        End If
        Exit Sub
ErrHandler:
        msglog(Err().Description & Space(10) & "importpdf_exit", False, True)
    End Sub
End Module
