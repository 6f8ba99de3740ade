' Builds an Excel workbook that copies the visible layout of a grid as a data-entry template, then
' adds in-cell pick lists to some of its columns. The first pass walks the grid once. It writes
' heading rows as shaded cells and gives each input group a block of no_of_instructions rows. A
' closing shaded row and the user instructions follow. When the form caption starts with "TDS:" or
' "Depreciation as per IT Act", multiselect columns get their pick-list values written in hidden
' rows below the instructions. Each list range is stored in a collection keyed by group number and
' column, and a second walk of the grid attaches list validation pointing at those ranges.
' Gridfocus and no_rwcl_chg are set for the duration and reset on both the normal and the error
' exit.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class frmSal1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows of zero height and columns of zero width count as hidden and are skipped everywhere, so
    ''' the worksheet column Y counts only visible grid columns, starting at 1 for the first visible
    ''' one after column 0.
    ''' </summary>
    Public Sub ExportGridDesign(ByRef msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ERR1
        Dim a, i, w, col, erow, Y, srow, rows, rwend As Integer
        Dim myfrm As Object
        Dim rwstart As Integer
        Dim x As Object
        Dim lblObj As System.Windows.Forms.Label
        Dim Wksheets, Wkbk As Object
        Dim fno As Integer
        Dim gridsel As String
        Dim ssel As Boolean
        Dim lstref As New Microsoft.VisualBasic.Collection
        Dim lstkey As String
        ' The caption checked later is read from the form that holds msfg1, which may differ from
        ' the grid passed in.
        myfrm = msfg1.FindForm
        ' The current Gridfocus is kept so the error handler can put it back.
        ssel = Gridfocus
        gridsel = ""

        modFunction2.CreateExcelappObject(x)

        x.Workbooks.add()
        Wkbk = x.Workbooks(1)
        Wksheets = Wkbk.Worksheets(1)
        ' Both flags stay raised while the grid's Row and Col are moved below, and are cleared
        ' again on either exit.
        no_rwcl_chg = 1
        Gridfocus = True
        erow = 0

        msfg.Redraw = False 'VAL7-D4 - changes done on 7 Feb 2013 for screen flickering when exporting to excel
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' srow is the last worksheet row written; it starts at 0, so the first row written is row
        ' 1.
        Do While Not erow > msfg.Rows - 1
            If msfg.get_RowHeight(erow) > 0 Then

                ' A row marked "-" in both the format and category property rows is a heading and
                ' is copied with its text.
                If msfg.get_TextMatrix(erow, FormatsRowProp) = "-" And msfg.get_TextMatrix(erow, catRowProp) = "-" Then
                    srow = srow + 1
                    Y = 1
                    For a = 1 To msfg.Cols - 1
                        If msfg.get_ColWidth(a) > 0 Then
                            msfg.Row = erow
                            msfg.Col = a
                            Wksheets.Cells(srow, Y).interior.colorindex = 15
                            Wksheets.Cells(srow, Y).value = msfg.get_TextMatrix(erow, a)
                            ' Grid widths are in twips, so a 3000-twip column becomes 28.43
                            ' character widths.
                            Wksheets.Cells(srow, Y).columnwidth = msfg.get_ColWidth(a) * 28.43 / 3000  'convert twips to no of chars
                            ' CellAlignment refers to the current cell, which is why Row and Col
                            ' are set first; values 0 to 2 map to Excel left, 3 to 5 to centre,
                            ' and anything else to right.
                            If msfg.CellAlignment >= 0 And msfg.CellAlignment <= 2 Then
                                Wksheets.Cells(srow, Y).HorizontalAlignment = -4131
                            ElseIf msfg.CellAlignment >= 3 And msfg.CellAlignment <= 5 Then
                                Wksheets.Cells(srow, Y).HorizontalAlignment = -4108
                            Else
                                Wksheets.Cells(srow, Y).HorizontalAlignment = -4152
                            End If
                            Y = Y + 1
                        End If
                    Next
                ElseIf msfg.get_TextMatrix(erow, fieldtypeRowProp) = "0" Then
                    srow = srow + 1

                    ' Finds the group's last row. For example, if rows 5 to 7 share a group and
                    ' row 8 differs, w stops at 7. Once erow is set to 7, the increment at the
                    ' loop foot resumes at 8, so each group is emitted once. If the group runs to
                    ' the end, w ends at Rows - 1.
                    For w = erow To msfg.Rows - 2
                        If msfg.get_TextMatrix(w, groupnoRowProp) <> msfg.get_TextMatrix(w + 1, groupnoRowProp) Then
                            Exit For
                        End If
                    Next
                    erow = w
                    Y = 1
                    For a = 1 To msfg.Cols - 1
                        If msfg.get_ColWidth(a) > 0 Then
                            msfg.Row = erow
                            msfg.Col = a
                            ' Only cells for which checkwhetherinputexists returns -1 are shaded
                            ' grey.
                            If (checkwhetherinputexists(msfg, erow, a) = -1) Then
                                Wksheets.Cells(srow, Y).interior.colorindex = 15
                            End If
                            If msfg.CellAlignment >= 0 And msfg.CellAlignment <= 2 Then
                                Wksheets.Cells(srow, Y).HorizontalAlignment = -4131
                            ElseIf msfg.CellAlignment >= 3 And msfg.CellAlignment <= 5 Then
                                Wksheets.Cells(srow, Y).HorizontalAlignment = -4108
                            Else
                                Wksheets.Cells(srow, Y).HorizontalAlignment = -4152
                            End If
                            Y = Y + 1
                        End If
                    Next
                    ' The group's formatted row is then given zero height.
                    Wksheets.Range("A" & srow).rowheight = 0

                    ' Inserts no_of_instructions - 1 further rows, so with 3 instructions srow
                    ' advances by 2 more; with 1 or fewer, nothing is inserted.
                    For fno = 1 To no_of_instructions - 1
                        srow = srow + 1
                        Wksheets.Range("A" & srow).Select()
                        Wksheets.Range("A" & srow).EntireRow.Insert()
                    Next

                End If
            End If
            erow = erow + 1
        Loop
        ' A shaded row across all visible columns closes the table.
        srow = srow + 1
        Y = 1
        For a = 1 To msfg.Cols - 1
            If msfg.get_ColWidth(a) > 0 Then
                Wksheets.Cells(srow, Y).interior.colorindex = 15
                Y = Y + 1
            End If
        Next
        'below code for instructions to User
        srow = srow + 1 : Y = 1
        ' The instruction text goes down column A, one line per row.
        Wksheets.Cells(srow, Y).value = "INSTRUCTIONS"
        Wksheets.Cells(srow, Y).Font.Bold = True

        srow = srow + 1
        Wksheets.Cells(srow, Y).value = "This design of the table will enable you to enter data in this excel sheet. You may then copy the data from the excel sheet and paste the same in the respective table of 'Welrezo CA-ERP'."
        srow = srow + 1
        Wksheets.Cells(srow, Y).value = "The following instructions may be followed while using this utility of the software:"
        srow = srow + 1
        Wksheets.Cells(srow, Y).value = "1.  While entering the data in excel, you should see that it is entered in the same format as in 'Welrezo CA-ERP'. Insertion of any additional columns or disturbing the column order will cause errors while transferring the data to 'Welrezo CA-ERP' Software."
        srow = srow + 1
        Wksheets.Cells(srow, Y).value = "2.   In excel, the user is free to create any number of rows, drag the data to the next rows or use any other utilities of excel."
        srow = srow + 1
        Wksheets.Cells(srow, Y).value = "3.  On completion of data entry in excel, copy all the rows that have data (except the row having the headings of the table and other grey coloured rows)."
        srow = srow + 1
        Wksheets.Cells(srow, Y).value = "4.  Now go to 'Welrezo CA-ERP'  - > Open the required sub-table -> Paste the rows by right clicking on the last blank row."
        'code ends
        srow = srow + 1
        Y = 1
        ' Pick lists start three rows below the instructions; rwstart keeps that row so the
        ' validation pass can tell whether any list was written.
        srow = srow + 3
        rwstart = srow
        lblObj = myfrm.lblCaption
        ' Only the first visible row of each group is examined, which is the row whose group
        ' number differs from the row above.
        For w = 1 To msfg.Rows - 1
            If msfg.get_RowHeight(w) > 0 And msfg.get_TextMatrix(w, groupnoRowProp) <> msfg.get_TextMatrix(w - 1, groupnoRowProp) Then
                For col = 1 To msfg.Cols - 1
                    If msfg.get_ColWidth(col) > 0 Then
                        msfg.Row = w
                        msfg.Col = col
                        colsel = col
                        ' Only columns whose property text contains "\P" can hold a list.
                        If InStr(1, msfg.get_TextMatrix(w, COLPROPERTIES), "\P") > 0 Then
                            If UCase(Mid(Trim(lblObj.Text), 1, 4)) = "TDS:" Or UCase(Mid(Trim(lblObj.Text), 1, 26)) = "DEPRECIATION AS PER IT ACT" Then
                                'since it is a multiselect grid
                                gridsel = Replace(Trim(Mid(Trim(msfg1.get_TextMatrix(w, COLPROPERTIES)), InStr(1, Trim(msfg1.get_TextMatrix(w, COLPROPERTIES)), "\"))), "\", ",")
                                ' gridsel becomes a comma-bounded list of column numbers. For
                                ' example, "x\P3\P5" is cut from its first backslash to "\P3\P5",
                                ' then turned into ",P3,P5", then ",3,5", and finally ",3,5,". The
                                ' search for ",3," then matches column 3 but not 13.
                                gridsel = Replace(gridsel, "P", "") & ","

                                If InStr(1, gridsel, "," & col & ",") > 0 Then
                                    i = w
                                    rows = 1
                                    ' Walks upward toward row 1 and copies this column's text from
                                    ' the nearest two heading rows into the two rows above srow.
                                    ' Those rows are hidden, and the rows <= 2 test stops after
                                    ' two.
                                    Do While i <> 0
                                        If msfg.get_TextMatrix(i, FormatsRowProp) = "-" And msfg.get_TextMatrix(i, catRowProp) = "-" And rows <= 2 Then
                                            Wksheets.Cells(srow - rows, Y).value = msfg.get_TextMatrix(i, col)
                                            Wksheets.Cells(srow - rows, Y).rowheight = 0
                                            rows = rows + 1
                                        End If
                                        i = i - 1
                                    Loop

                                    ' selectfromlist fills lstsalaryitems for this cell; each item
                                    ' is written down column Y from srow in a hidden, left-aligned
                                    ' row.
                                    modTB.selectfromlist(msfg1, "", lstsalaryitems, rssublist, w, col, False, False, False, False)
                                    rwstart = srow
                                    For i = 0 To lstsalaryitems.Items.Count - 1
                                        Wksheets.Cells(srow, Y).value = lstsalaryitems.Items(i)  'values selected
                                        Wksheets.Cells(srow, Y).HorizontalAlignment = -4131
                                        Wksheets.Cells(srow, Y).rowheight = 0
                                        srow = srow + 1
                                    Next
                                    ' rwend is the row after the last item, and the stored range
                                    ' runs from rwstart to rwend in column Y.
                                    rwend = srow
                                    lstkey = msfg.get_TextMatrix(w, groupnoRowProp) & "|" & col
                                    ' A later group with the same number and column replaces the
                                    ' earlier entry instead of raising a duplicate-key error.
                                    If lstref.Contains(lstkey) Then lstref.Remove(lstkey)
                                    lstref.Add("=$" & Excelcol(Y) & "$" & rwstart & ":$" & Excelcol(Y) & "$" & rwend, lstkey)
                                    ' Each list takes its own worksheet column, and srow returns
                                    ' to rwstart so the next list starts on the same row.
                                    Y = Y + 1

                                    srow = rwstart
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        Next
        'code for data validation in cells

        srow = 2
        ' Runs only if a list was written. srow restarts at 2, gains one per heading row and
        ' advances per group, so validation is placed on each group's block of rows.
        If rwstart > 0 And rwend >= rwstart Then
            For w = 1 To msfg.Rows - 1
                If msfg.get_RowHeight(w) > 0 Then
                    If msfg.get_TextMatrix(w, FormatsRowProp) = "-" And msfg.get_TextMatrix(w, catRowProp) = "-" Then
                        srow = srow + 1
                        Y = 1
                    ElseIf msfg.get_TextMatrix(w, fieldtypeRowProp) = "0" Then
                        ' The same group-end search as the first pass, so w jumps to the group's
                        ' last row.
                        For erow = w To msfg.Rows - 2
                            If msfg.get_TextMatrix(erow, groupnoRowProp) <> msfg.get_TextMatrix(erow + 1, groupnoRowProp) Then
                                Exit For
                            End If
                        Next
                        w = erow
                        Y = 1

                        For col = 1 To msfg.Cols - 1
                            If msfg.get_ColWidth(col) > 0 Then
                                msfg.Row = w
                                msfg.Col = col
                                colsel = col

                                If InStr(1, msfg.get_TextMatrix(w, COLPROPERTIES), "\P") > 0 Then
                                    If UCase(Mid(Trim(lblObj.Text), 1, 4)) = "TDS:" Or UCase(Mid(Trim(lblObj.Text), 1, 26)) = "DEPRECIATION AS PER IT ACT" Then
                                        gridsel = Replace(Trim(Mid(Trim(msfg1.get_TextMatrix(w, COLPROPERTIES)), InStr(1, Trim(msfg1.get_TextMatrix(w, COLPROPERTIES)), "\"))), "\", ",")
                                        gridsel = Replace(gridsel, "P", "") & ","
                                        If InStr(1, gridsel, "," & col & ",") > 0 Then

                                            lstkey = msfg.get_TextMatrix(w, groupnoRowProp) & "|" & col
                                            ' Validation covers no_of_instructions rows from srow
                                            ' in this column; with zero or fewer instructions,
                                            ' nothing is added.
                                            For i = 0 To no_of_instructions - 1
                                                With Wksheets.Range(Excelcol(Y) & (srow + i)).validation
                                                    ' Existing validation is deleted first, since Excel
                                                    ' will not add validation to a cell that already has
                                                    ' it.
                                                    .delete()
                                                    ' Type 3 is an Excel list with a stop alert. Its
                                                    ' source is the range stored for this group and
                                                    ' column, or column A from rwstart to rwend when no
                                                    ' range was stored.
                                                    .add(Type:=3, AlertStyle:=1, Operator:=1, Formula1:=If(lstref.Contains(lstkey), lstref(lstkey), "=$A$" & rwstart & ":$A$" & rwend & ""))
                                                    .IgnoreBlank = True
                                                    .InCellDropdown = True
                                                    .InputTitle = ""
                                                    .ErrorTitle = ""
                                                    .InputMessage = ""
                                                    .ErrorMessage = "Select from list."
                                                    .ShowInput = True
                                                    .ShowError = True
                                                End With
                                            Next i

                                        End If
                                    End If
                                End If
                                Y = Y + 1
                            End If
                        Next col
                        ' srow always moves by at least one row per group, even when
                        ' no_of_instructions is 0 or 1.
                        srow = srow + IIf(no_of_instructions > 1, no_of_instructions, 1)
                    End If
                End If
            Next w
        End If
        msfg.Redraw = True
        System.Windows.Forms.Cursor.Current = Cursors.Arrow
        no_rwcl_chg = 0
        Gridfocus = False

        ' The workbook is left open and visible for the user rather than saved.
        x.Visible = True



        Wkbk = Nothing
        x = Nothing
        Exit Sub
' Restores the redraw, the saved Gridfocus, the row/column change flag and the cursor, and shows
' any Excel instance that was created.
ERR1:
        msfg.Redraw = True
        Gridfocus = ssel
        no_rwcl_chg = 0
        If Not x Is Nothing Then x.Visible = True
        System.Windows.Forms.Cursor.Current = Cursors.Arrow
        ' The error text is logged with the procedure name appended after ten spaces.
        msglog(Err.Description & Space(10) & "ExportGridDesign", False, True)

    End Sub
End Class
