' Imports values from a fixed-layout Excel sheet into the grid. The sheet name comes from a marker
' in grid cell (0,27), and each sheet row is matched to a grid row by its column-1 key. For each
' mapped column, the sheet value is validated and written through checkAndInputData, then the
' row's formulas are recalculated once. Columns are mapped either by the numbers in sheet row 2
' or, when a COLID list applies, through a key-to-column collection. When GST_Software is 1, the
' data is first pasted into the same-named sheet of obj_tempErrorWB, failing cells are marked
' there with comments and colour, and the workbook is saved. The global flags and grid Redraw
' changed here are restored at each exit, including ErrHandler.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Partial Module modFunction2
	
    Public Sub ImportFromExcel_Fxd(ByRef xlapp As Object, ByRef xlWB As Object, ByRef Form1 As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox, ByRef txtdummy As System.Windows.Forms.TextBox, ByRef lstsalaryitems As WinListBox, ByRef WindowType As String, Optional ByRef CopiedSheet As String = "", Optional ByRef ErrOcc As Boolean = False, Optional ByVal NoMsgOnErr As Boolean = False, Optional ByRef obj_tempErrorWB As Object = Nothing)

        ' Any runtime error, such as an Excel COM error or a collection error, jumps to
        ' ErrHandler, which restores the globals and sets ErrOcc.
        On Error GoTo ErrHandler
        Dim retval, retstr, colstr, errstr As String
        Dim mat_restrict As String(,)
        Dim arrMsg() As String
        Dim coll As Collection
        Dim XlSh As Object
        Dim obj_tempErrorWB_Sh As Object
        Dim xlRange As Object
        Dim int_tempVarHdr_row, int_tempVarHdr_col As Integer
        Dim counter, ChkCtr As Integer
        Dim strQuery, strTest, strQueryTest As String
        Dim int_errRow, int_errCol, int_errColNo As Integer
        Dim bln_errOccurred As Boolean
        Dim blnDoComareColId As Boolean
        Dim err_desc As String
        Dim int_matCtr As Integer
        Dim ErrOccSht As Byte
        Dim i_SaveVisibility As Boolean
        Dim int_SaveVisibility As Integer
        Dim int_foundRow As Integer
        Dim bln_processRow As Boolean
        Dim str_xlData As String
        Dim var_matVal As Object
        Dim arr_tempsplit() As String
        Dim int_uboutstr As Integer
        Dim int_outstr As Integer
        Dim int_Tempcol As Integer
        Dim int_Temprow As Integer

        XlSh = Nothing
        arrMsg = Nothing
        obj_tempErrorWB_Sh = Nothing
        mat_restrict = Nothing
        err_desc = ""
        ' The caller's Redraw value is kept so every exit path can put it back after it is
        ' switched off below.
        i_SaveVisibility = msfg1.Redraw
        ' Only grids whose header cell (0,27) carries the XLFXD marker are handled; others return
        ' here before any global is changed, so nothing needs restoring.
        If InStr(1, msfg1.get_TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) = 0 Then Exit Sub
        strQuery = ""
        coll = Nothing
        ' The old no_rwcl_chg value is kept in ErrOccSht and written back at each exit; during the
        ' import it is held at 1.
        ErrOccSht = no_rwcl_chg
        no_rwcl_chg = 1
        bDontDisplayListBox = 1
        msfg1.Redraw = False
        txtinput.Visible = False
        flg_avoid_list = True
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' arrMsg is filled by this call and handed back with True after the loop; ErrHandler does
        ' that only when arrMsg was set.
        Call SelectChkBoxesForXlImport(msfg1, arrMsg, False)
        int_foundRow = -1

        Dim str_sheetName As String = getSpaceColSpecialStringValues(msfg1.get_TextMatrix(0, 27), "XLFXD", 0)
        Dim int_formatChkCol As Integer

        ' An empty CopiedSheet imports whichever sheet the marker names; otherwise the import runs
        ' only when CopiedSheet names that same sheet, compared without case.
        If Trim(CopiedSheet) = "" Or UCase(Trim(CopiedSheet)) = UCase(Trim(str_sheetName)) Then
            If FindNSetXlSheet(str_sheetName, xlWB, XlSh, 1, 2, False) = True Then

                ' Cell (1,3) holds the first data row, and data columns start at column 6; row 2
                ' carries the column headers.
                int_tempVarHdr_row = Val(Trim(XlSh.Cells(1, 3).value))
                int_formatChkCol = 6

                If GST_Software = 1 Then
                    ' Slot 0 of the second dimension is never filled; errors are stored from index
                    ' 1, because int_errCol is incremented before use.
                    mat_restrict = New String(1, 0) {}
                    If Not obj_tempErrorWB Is Nothing AndAlso FindNSetXlSheet(str_sheetName, obj_tempErrorWB, obj_tempErrorWB_Sh, 1, 2, False) = True Then
                        ' The block from the first data row and column to the last used cell has
                        ' its newlines removed and is copied into the error workbook's sheet, so
                        ' error marks land on that copy rather than on the source.
                        xlRange = XlSh.Range(XlSh.Cells(int_tempVarHdr_row, int_formatChkCol), XlSh.Cells(get_TextUsedRangeRowCol(XlSh, False, False, True, False), get_TextUsedRangeRowCol(XlSh, False, False, False, True)))
                        RemoveNewLineChars_XlImport(xlRange)
                        xlRange.Copy()

                        With obj_tempErrorWB_Sh
                            ' The first data row is re-read from the target sheet and used for the
                            ' paste and for the row loop below.
                            int_tempVarHdr_row = Val(Trim(.Cells(1, 3).value))
                            int_SaveVisibility = .Visible
                            ' The target sheet is made visible for the select and paste, and its
                            ' saved visibility is restored once the paste succeeds.
                            If Not int_SaveVisibility = -1 Then SetXlSheetVisibility(obj_tempErrorWB_Sh, -1)
                            .Select()
                            .Activate()
                            .Cells(int_tempVarHdr_row, int_formatChkCol).Select()

                            ' If the paste fails, the state is restored and the sub returns
                            ' without importing and without setting ErrOcc.
                            If PasteSpecial_Retry(obj_tempErrorWB_Sh, .Cells(int_tempVarHdr_row, int_formatChkCol), Nothing, -4163, -4122, "") = False Then
                                obj_tempErrorWB_Sh = Nothing
                                flg_avoid_list = False
                                msfg1.Redraw = i_SaveVisibility
                                bDontDisplayListBox = 0
                                no_rwcl_chg = ErrOccSht
                                Cursor.Current = System.Windows.Forms.Cursors.Default
                                Exit Sub
                            End If

                            SetXlSheetVisibility(obj_tempErrorWB_Sh, int_SaveVisibility)
                        End With

                        ' From here on, the row loop reads from and marks the pasted copy.
                        XlSh = obj_tempErrorWB_Sh
                        obj_tempErrorWB_Sh = Nothing
                        xlRange = Nothing
                    End If
                End If
                ' The COLID mapping is used only when GST_Software is 0 or the year part is at
                ' least 2022. The year part must also be at least 2021, INTER cell (1,7) must be
                ' at least 1, and the header must carry a COLID list.
                If GST_Software = 0 Or ay_First_part >= 2022 Then
                    If ay_First_part >= 2021 Then
                        If Val(xlWB.Worksheets("INTER").Cells(1, 7).value) >= 1 Then
                            If InStr(1, msfg1.get_TextMatrix(0, 27), "$%COLID$%", CompareMethod.Text) > 0 Then

                                blnDoComareColId = True
                                coll = New Collection
                                retval = getSpaceColSpecialStringValues(msfg1.get_TextMatrix(0, 27), Replace("$%COLID$%", "$%", ""), 0)

                                ' For example, a list "5|AMT,7|TAX" stores "5" under key "AMT" and
                                ' "7" under key "TAX".
                                arr_tempsplit = Split(retval, ",")

                                ' Split of an empty string still yields one empty element, so the
                                ' upper bound is forced to -1 to skip the loop.
                                If retval = "" Then
                                    int_uboutstr = -1

                                Else
                                    int_uboutstr = UBound(arr_tempsplit)
                                End If

                                For int_outstr = LBound(arr_tempsplit) To int_uboutstr
                                    ' Each entry "column|key" stores its column under its key; a
                                    ' duplicate key or an entry without "|" raises an error and
                                    ' goes to ErrHandler.
                                    coll.Add(Split(arr_tempsplit(int_outstr), "|")(0), Split(arr_tempsplit(int_outstr), "|")(1))
                                Next
                            End If
                        End If
                    End If
                End If

                ' Rows run from the first data row to the last used row. The loop stops at a
                ' LASTROW marker in column 1 and skips rows whose key is blank or not found by
                ' searchforindex.
                For counter = int_tempVarHdr_row To get_TextUsedRangeRowCol(XlSh, False, False, True, False)
                    If UCase(Trim(XlSh.Cells(counter, 1).value)) = "LASTROW" Then Exit For
                    If Trim(XlSh.Cells(counter, 1).value) = "" Then GoTo nextprocedure
                    int_foundRow = searchforindex(msfg1, Trim(XlSh.Cells(counter, 1).value), 0, 0, False, 0, "")
                    If int_foundRow = -1 Then GoTo nextprocedure
                    ' The globals rowsel and colsel point at the cell being filled, for the grid
                    ' routines that read them.
                    rowsel = int_foundRow
                    bln_processRow = False

                    str_xlData = ""
                    ' Columns run from 6 to the last used column. A LASTCOL header ends the scan,
                    ' and a blank header skips that column.
                    For ChkCtr = int_formatChkCol To get_TextUsedRangeRowCol(XlSh, False, False, False, True)
                        If UCase(Trim(XlSh.Cells(2, ChkCtr).value)) = "LASTCOL" Then Exit For
                        If Trim(XlSh.Cells(2, ChkCtr).value) = "" Then GoTo nextchk
                        If GST_Software = 1 Then
                            ' In GST mode, old colour and comments are cleared, so only this run's
                            ' errors remain marked.
                            XlSh.Cells(counter, ChkCtr).Interior.color = -4142
                            XlSh.Cells(counter, ChkCtr).ClearComments()
                        End If
                        If blnDoComareColId = True Then
                            ' With the example list above, header "AMT" maps to grid column 5; an
                            ' unknown key gives -1, and the column is skipped.
                            If GetValGivenKey_Collection(coll, Trim(XlSh.Cells(2, ChkCtr).value), strQuery) Then
                                int_Tempcol = Val(strQuery)
                            Else
                                int_Tempcol = -1
                            End If

                        Else
                            ' Val of a non-numeric header gives 0, which the test below also
                            ' skips.
                            int_Tempcol = Val(XlSh.Cells(2, ChkCtr).value)
                        End If

                        If int_Tempcol > 0 Then
                            If Not checkwhetherinputexists(msfg1, int_foundRow, int_Tempcol) = -1 Then

                                colsel = int_Tempcol

                                ' The old value is kept and the cell is cleared, so an empty Excel
                                ' value leaves the cell blank, and the change test below can see
                                ' the difference.
                                str_xlData = Trim(msfg1.get_TextMatrix(rowsel, colsel))
                                msfg1.set_TextMatrix(rowsel, colsel, "")

                                colstr = Trim(XlSh.Cells(counter, ChkCtr).value)
                                If colstr <> "" Then

                                    ' On a validation failure, the cell is coloured and ErrOcc is
                                    ' set. In GST mode, its sheet position "row,col" and message
                                    ' are also recorded, with "Invalid Data!" used when no message
                                    ' came back.
                                    If checkAndInputData(msfg1, colstr, int_foundRow, int_Tempcol, txtinput, False, WindowType, "±B±EXCEL±B±", 0, 0, True, 20, IIf(GST_Software = 1, True, False), err_desc) = False Then
                                        msfg1.Row = rowsel : msfg1.Col = colsel
                                        msfg1.CellBackColor = System.Drawing.ColorTranslator.FromOle(15000063)
                                        txtinput.Text = ""
                                        If GST_Software = 1 Then
                                            If Trim(err_desc) = "" Then err_desc = "Invalid Data!"
                                            bln_errOccurred = True

                                            int_errCol += 1
                                            ReDim Preserve mat_restrict(1, int_errCol)
                                            mat_restrict(0, int_errCol) = CStr(counter) & "," & CStr(ChkCtr)
                                            mat_restrict(1, int_errCol) = err_desc
                                            err_desc = ""
                                        End If
                                        ErrOcc = True
                                    Else
                                        bln_processRow = True
                                    End If
                                End If
                                ' A row with no accepted input is still recalculated when the
                                ' cell's value differs from before, for example after being
                                ' cleared by an empty Excel value.
                                If bln_processRow = False Then
                                    If Trim(str_xlData) <> Trim(msfg1.get_TextMatrix(int_foundRow, int_Tempcol)) Then
                                        bln_processRow = True
                                    End If
                                End If
                            End If
                        End If

nextchk:
                    Next ChkCtr

                    If bln_processRow = True Then
                        ' Formulas run once per matched row, after all of its columns have been
                        ' handled.
                        processformula(msfg1, int_foundRow, False, False, False, False, False, False, "", 0)
                    End If
nextprocedure:
                Next counter
            End If

        End If
        Call SelectChkBoxesForXlImport(msfg1, arrMsg, True)
        arrMsg = Nothing
        If GST_Software = 1 Then
            If bln_errOccurred = True Then
                errorFound_inXL = True

                With XlSh
                    ' Each recorded error gets a comment with its message and a fill colour on the
                    ' sheet the loop read. Slot 0 is skipped as the unused placeholder.
                    For int_matCtr = LBound(mat_restrict, 2) + 1 To UBound(mat_restrict, 2)
                        int_errRow = CShort(Split(mat_restrict(0, int_matCtr), ",")(0))
                        int_errColNo = CShort(Split(mat_restrict(0, int_matCtr), ",")(1))
                        retstr = mat_restrict(1, int_matCtr)

                        .Cells(int_errRow, int_errColNo).AddComment(text:=Trim(retstr))
                        .Cells(int_errRow, int_errColNo).Interior.color = 15773696
                    Next int_matCtr
                    mat_restrict = Nothing
                    ' The sheet is left visible so the marked cells can be seen.
                    If .Visible <> -1 Then SetXlSheetVisibility(XlSh, -1)
                End With

            End If
        End If


        msfg1.Redraw = i_SaveVisibility
        ' The message is skipped when NoMsgOnErr is True. Before the save, events are turned off
        ' so workbook event handlers do not run, then turned back on.
        If NoMsgOnErr = False AndAlso ErrOcc = True Then
            If GST_Software = 1 And IsTallyImport = 0 Then
                If errorFound_inXL = True Then
                    If xlWB.Application.EnableEvents <> False Then xlWB.Application.EnableEvents = False
                    xlWB.save()
                    xlWB.Application.EnableEvents = True
                End If
            End If
            MsgWelrezo("190", "", "", "")
        End If

        XlSh = Nothing
        flg_avoid_list = False
        bDontDisplayListBox = 0
        no_rwcl_chg = ErrOccSht
        Cursor.Current = System.Windows.Forms.Cursors.Default
        placetxtflag = True
        txtinput.Text = ""
        placetxtflag = False
        txtinput.Visible = False
        lstsalaryitems.Visible = False
        ' The selection is reset to (0,0), and nextinputbox places the input box starting from
        ' there.
        rowsel = 0
        colsel = 0
        nextinputbox(msfg1, txtinput, rowsel, colsel, False, False, False)
        Exit Sub
' The same globals and Redraw are restored here as on the normal path, ErrOcc is set, and the
' error is logged with this sub's name.
ErrHandler:
        obj_tempErrorWB_Sh = Nothing
        flg_avoid_list = False
        msfg1.Redraw = i_SaveVisibility
        bDontDisplayListBox = 0
        no_rwcl_chg = ErrOccSht
        Cursor.Current = System.Windows.Forms.Cursors.Default
        ErrOcc = True
        msglog(Err.Description & Space(10) & "ImportFromExcel_Fxd", False, True)
        If Not arrMsg Is Nothing Then Call SelectChkBoxesForXlImport(msfg1, arrMsg, True)
    End Sub
    
End Module
