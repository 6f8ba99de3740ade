' Imports delimited values into consecutive rows of one grid column, matching each value against
' the cell's pick list before falling back to typing it as validated free text. checkAndInputData
' splits the input, decides row by row whether to write, and for each written row calls
' CheckAndSelectFromList. That function fills the list control for the current window type, finds
' an item whose key equals the value's key and commits it. Both functions share module-level
' state: rowsel and colsel must name the target cell before CheckAndSelectFromList runs, and
' placetxtflag, dataentered and dataenteredinchildgrid are set during the write. Rows that were
' written get the import marker appended to an ID column.
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Security


Partial Module modFunction2


    ''' <summary>
    ''' Returns True when the last row it processed was committed, either from the list or as
    ''' validated text. Skipped rows leave the flag unchanged, so an empty ValueStr or a run where
    ''' every row is skipped returns False.
    ''' </summary>
    Function checkAndInputData(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef ValueStr As String, ByRef ImportRw As Integer, _
   ByRef ImportCol As Integer, ByRef txtinput As TextBox, ByRef IsflexibleRow As Boolean, Optional ByRef WindowType As String = "MAIN", _
   Optional ByRef identificationstr As String = "$%TDSXMLIMPORT$%", Optional ByRef importOutPutCell As Byte = 0, Optional ByRef IssubwindowList As Byte = 0, Optional ByRef InputTextIfListNotSelected As Boolean = True, _
      Optional ByRef ImportIDcol As Integer = -1, Optional IgnoreFirstColBlank As Boolean = False, Optional ByRef err_desc As String = "") As Boolean
        On Error GoTo ErrHandler

        Dim i, kk As Integer
        Dim valueArr() As String
        Dim ComplusorlyIfSingleListFound, ValidateFurther, ValidationstrProperly As Boolean
        Dim ValidStr, checkpreviousitemstr As String
        Dim IsKsymbolInvalue As Byte
        Dim tempvaluearr() As String
        Dim tempvaluestr As String
        Dim importrowcurr As Integer

        ' The ID column defaults to 35 for the JSON and browse-and-import markers and to 27 for
        ' every other marker; a column supplied by the caller is kept.
        If ImportIDcol = -1 Then
            If identificationstr = "$%JSONIMPORT$%" Or identificationstr = "$%BROWSEANDIMPORT$%" Then
                ImportIDcol = 35
            Else
                ImportIDcol = 27
            End If
        End If
        ' Normal rows take one value per line feed, flexible rows one value per '^'. An empty
        ' ValueStr gives kk = -1, so neither loop runs. For example "A^B^C" with IsflexibleRow
        ' gives kk = 2 and fills rows ImportRw to ImportRw+2.
        If Not IsflexibleRow Then
            valueArr = Split(ValueStr, vbLf)
            If ValueStr = "" Then 'after removing of the line feed
                kk = -1
            Else
                kk = UBound(valueArr)
            End If
        Else
            valueArr = Split(ValueStr, "^")
            If ValueStr = "" Then 'after removing of the line feed
                kk = -1
            Else
                kk = UBound(valueArr)
            End If

        End If
        ' Only the first target row is tested for existing input. An empty cell, or
        ' importOutPutCell = 1 in years up to 2020, goes through list matching and validation. A
        ' filled cell with importOutPutCell = 1 from 2021 on is overwritten directly in the Else
        ' branch, and any other filled cell is left alone.
        If (Not (checkwhetherinputexists(msfg1, ImportRw, ImportCol) = True)) Or (importOutPutCell = 1 And ay_First_part <= 2020) Then 'only cell which are empty .. to maintain data updation in database
            IsKsymbolInvalue = 0
            ' When column 10 carries a \P control that applies to this column, or the caller flags
            ' a subwindow list, the value must come from the list. CheckAndSelectFromList then
            ' reports success without a match, so no free text is typed.
            If InStr(1, msfg1.get_TextMatrix(ImportRw, 10), "\P", CompareMethod.Binary) > 0 Then
                If ThisColHasControl(msfg1.get_TextMatrix(ImportRw, 10), "P", ImportCol) = True Then
                    IsKsymbolInvalue = 1
                End If
            End If
            If IssubwindowList = 1 Then
                IsKsymbolInvalue = 1
            End If
            importrowcurr = 0
            For i = LBound(valueArr) To kk
                ComplusorlyIfSingleListFound = False
                ' A row is written when column 27 has the FirstcolNR marker, when first-column
                ' blanks are ignored, in GST mode, when the target is column 1 itself, or when
                ' column 1 of that row already has text. Otherwise the value is skipped, but the
                ' row offset still advances so later values keep their rows.
                If ay_First_part >= 2019 And InStr(1, msfg1.get_TextMatrix(ImportRw + importrowcurr, 27), "$%FirstcolNR$%", CompareMethod.Text) > 0 Then
                    ComplusorlyIfSingleListFound = True
                Else
                    If IgnoreFirstColBlank Then
                        ComplusorlyIfSingleListFound = True
                    Else
                        If GST_Software = 1 Then
                            ComplusorlyIfSingleListFound = True
                        Else
                            If (ImportCol <> 1 And Trim(msfg1.get_TextMatrix(ImportRw + importrowcurr, 1)) = "") = False Then
                                ComplusorlyIfSingleListFound = True
                            End If
                        End If
                    End If
                End If
                ' rowsel, colsel and the grid cursor must point at the target cell before the list
                ' and validation routines run, since CheckAndSelectFromList reads rowsel.
                If ComplusorlyIfSingleListFound Then
                    rowsel = ImportRw + importrowcurr
                    colsel = ImportCol
                    msfg1.Col = colsel
                    msfg1.Row = rowsel
                    ValidStr = checkfordatavalidity(Trim(msfg1.get_TextMatrix(rowsel, 11)), msfg1.get_TextMatrix(rowsel, 15))
                    ' A validity code starting with K gets its commas stripped, so "1,25,000"
                    ' becomes "125000" before matching and validation.
                    If Mid(ValidStr, 1, 1) = "K" Then
                        valueArr(i) = Replace(valueArr(i), ",", "")
                    End If
                    valueArr(i) = removeAccents(Trim(valueArr(i)))
                    placetxtflag = True
                    ' MaxLength 0 removes any length limit on the text box, so a long value is not
                    ' cut when placed in it.
                    txtinput.MaxLength = 0
                    If valueArr(i) <> "" Then
                        txtinput.Text = ""
                    Else
                        txtinput.Text = " " 'Do not delete it is temprary can be delete after testing 
                    End If
                    placetxtflag = False


                    ValidateFurther = False
                    ' Free text is used only when no list item matched and the list was not
                    ' compulsory. It is cleared if cell validation returns an error, or if the
                    ' text formatted by FormatForPANTAN fails CheckMaxLength. Only a non-blank
                    ' value that passes both goes to the validation routine for the window type
                    ' and counts as imported.
                    If CheckAndSelectFromList(msfg1, IsKsymbolInvalue, valueArr(i), rowsel, colsel, txtinput, ValidateFurther, WindowType) = False Then
                        If InputTextIfListNotSelected = True Then
                            txtinput.Text = valueArr(i)
                            If check_current_cell_validation(msfg1, txtinput, ValidStr, 0, False, False, False, False, False, False, err_desc) <> "" Then
                                txtinput.Text = ""
                            Else
                                If Trim(txtinput.Text) <> "" Then
                                    tempvaluestr = txtinput.Text
                                    tempvaluestr = FormatForPANTAN(ValidStr, tempvaluestr, "")
                                    If CheckMaxLength(ValidStr, tempvaluestr) <> "" Then
                                        txtinput.Text = ""
                                    Else
                                        txtinput.Text = tempvaluestr
                                        If WindowType = "MAIN_SW" Then
                                            frmSal1.CheckValidation_Subwindow()
                                        ElseIf WindowType = "3CD_SW" Or WindowType = "ITR_SW" Or WindowType = "FBT_SW" Then
                                            common_checkValidation_Subwindow(msfg1)
                                        Else
                                            frmmain.checkforValidation()
                                        End If
                                        ValidateFurther = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                    If txtinput.Visible = True Then
                        txtinput.Visible = False
                    End If

                    ' The cursor and globals are set again so the marking steps below act on the
                    ' import row whatever the calls above left in them.
                    rowsel = ImportRw + importrowcurr
                    colsel = ImportCol
                    msfg1.Col = colsel
                    msfg1.Row = rowsel

                    If ValidateFurther = True Then
                        If (IsflexibleRow = True And (colsel = 1 Or (ay_First_part >= 2019 And InStr(1, msfg1.get_TextMatrix(ImportRw + importrowcurr, 27), "$%FirstcolNR$%", CompareMethod.Text) > 0))) Then
                            checkforaddrow(msfg1)
                        End If
                        ' The marker is appended at most once, so importing into the same row
                        ' again does not repeat it.
                        If InStr(1, msfg1.get_TextMatrix(ImportRw + importrowcurr, ImportIDcol), identificationstr, CompareMethod.Text) = 0 Then
                            msfg1.set_TextMatrix(ImportRw + importrowcurr, ImportIDcol, msfg1.get_TextMatrix(ImportRw + importrowcurr, ImportIDcol) & identificationstr)
                        End If
                    End If
                End If
                importrowcurr = importrowcurr + 1
            Next i
        Else
            ' This path writes the raw trimmed value straight into the cell with no list matching,
            ' validation or comma stripping, using the same row-selection rule as above. Nothing
            ' is written when InputTextIfListNotSelected is False.
            If importOutPutCell = 1 And ay_First_part >= 2021 Then
                importrowcurr = 0
                For i = LBound(valueArr) To kk
                    ComplusorlyIfSingleListFound = False
                    If ay_First_part >= 2019 And InStr(1, msfg1.get_TextMatrix(ImportRw + importrowcurr, 27), "$%FirstcolNR$%", CompareMethod.Text) > 0 Then
                        ComplusorlyIfSingleListFound = True
                    Else
                        If IgnoreFirstColBlank Then
                            ComplusorlyIfSingleListFound = True
                        Else
                            If GST_Software = 1 Then
                                ComplusorlyIfSingleListFound = True
                            Else
                                If (ImportCol <> 1 And Trim(msfg1.get_TextMatrix(ImportRw + importrowcurr, 1)) = "") = False Then
                                    ComplusorlyIfSingleListFound = True
                                End If
                            End If
                        End If
                    End If
                    If ComplusorlyIfSingleListFound Then
                        rowsel = ImportRw + importrowcurr
                        colsel = ImportCol
                        msfg1.Col = colsel
                        msfg1.Row = rowsel
                        valueArr(i) = removeAccents(Trim(valueArr(i)))
                        ValidateFurther = False
                        If InputTextIfListNotSelected = True Then
                            msfg1.set_TextMatrix(rowsel, colsel, valueArr(i))
                            ValidateFurther = True
                        End If
                        rowsel = ImportRw + importrowcurr
                        colsel = ImportCol
                        msfg1.Col = colsel
                        msfg1.Row = rowsel

                        If ValidateFurther = True Then
                            If (IsflexibleRow = True And (colsel = 1 Or (ay_First_part >= 2019 And InStr(1, msfg1.get_TextMatrix(ImportRw + importrowcurr, 27), "$%FirstcolNR$%", CompareMethod.Text) > 0))) Then
                                checkforaddrow(msfg1)
                            End If
                            If InStr(1, msfg1.get_TextMatrix(ImportRw + importrowcurr, ImportIDcol), identificationstr, CompareMethod.Text) = 0 Then
                                msfg1.set_TextMatrix(ImportRw + importrowcurr, ImportIDcol, msfg1.get_TextMatrix(ImportRw + importrowcurr, ImportIDcol) & identificationstr)
                            End If
                        End If
                    End If
                    importrowcurr = importrowcurr + 1
                Next i
            End If
        End If
        Return ValidateFurther
' Errors are logged with the routine name; control then reaches End Function without setting a
' result, so the function returns False.
ErrHandler:
        msglog(Err.Description & Space(10) & "checkAndInputData")
    End Function
    ''' <summary>
    ''' Returns True when a list item matched, or when ComplusorlyList is 1 even without a match;
    ''' ItemImported is True only on an actual match. It reads the global rowsel, which the caller
    ''' must already have set to importrow.
    ''' </summary>
    Private Function CheckAndSelectFromList(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal ComplusorlyList As Byte, ByVal sListText As String, ByVal importrow As Integer, _
    ByVal ImportCol As Integer, ByVal txtinput As TextBox, ByRef ItemImported As Boolean, ByVal WindowType As String) As Boolean
        On Error GoTo ErrHandler
        Dim listvar As WinListBox
        Dim i, mindex, kk As Integer
        Dim lblvar As Label
        Dim Sbstr As Byte
        Dim ItemFound As Boolean
        Dim packStr As String = ""
        Dim frm As Object

        frm = msfg1.FindForm
        ItemImported = False
        ' The value is split into a key and a trailing part at the first colon, or else at the
        ' first double space. "TDS: 10%" gives key "TDS" and packStr "10%"; a value that starts
        ' with a colon keeps ":" as its key. Keys are compared upper-cased.
        If InStr(1, sListText, ":") > 0 Then
            packStr = Trim(Mid(sListText, InStr(1, sListText, ":") + 1))
            sListText = Trim(Mid(sListText, 1, InStr(1, sListText, ":") - 1))
            If sListText = "" Then
                sListText = ":"
            End If
        Else
            If InStr(1, sListText, Space(2)) > 0 Then
                packStr = Trim(Mid(sListText, InStr(1, sListText, Space(2)) + 2))
                sListText = Trim(Mid(sListText, 1, InStr(1, sListText, Space(2)) - 1))
            End If
        End If
        sListText = UCase(sListText)

        ' The first character of column 8 picks the record set used for the main window; a blank
        ' or non-numeric cell gives index 0.
        mindex = Val(Mid(Trim(msfg1.get_TextMatrix(rowsel, 8)), 1, 1))
        ' Subwindows fill their form's own list from the form's msfg_fbt grid, or from msfg1 for
        ' MAIN_SW, with rssublist. Every other window type uses the main form's list with the
        ' record set chosen above.
        If WindowType = "3CD_SW" Or WindowType = "ITR_SW" Then
            selectfromlist(CType(frm, Object).msfg_fbt, "", CType(frm, Object).lstsalaryitems, rssublist, rowsel, colsel)
            listvar = CType(frm, Object).lstsalaryitems
        ElseIf WindowType = "FBT_SW" Or WindowType = "GST_SW" Then
            selectfromlist(CType(frm, Object).msfg_fbt, "", CType(frm, Object).lstsalaryitems, rssublist, rowsel, colsel)
            listvar = CType(frm, Object).lstsalaryitems
        ElseIf WindowType = "MAIN_SW" Then
            selectfromlist(msfg1, "", CType(frm, Object).lstsalaryitems, rssublist, rowsel, colsel)
            listvar = CType(frm, Object).lstsalaryitems
        Else
            selectfromlist(msfg1, "", frmmain.lstsalaryitems, rssalaryitems(mindex), rowsel, colsel)
            listvar = frmmain.lstsalaryitems
        End If
        kk = 2
        If listvar.Items.Count > 0 Then
            ' List items are cut to a key the same way as the value, so text after the colon or
            ' double space and letter case are ignored; the first equal key wins.
            For i = 0 To listvar.Items.Count - 1
                Dim opi As String
                opi = Trim(CStr(listvar.Items.Item(i)))
                If InStr(1, opi, ":") > 0 Then
                    opi = Trim(Mid(opi, 1, InStr(1, opi, ":") - 1))
                    If opi = "" Then
                        opi = ":"
                    End If
                Else
                    If InStr(1, opi, Space(2)) > 0 Then
                        opi = Trim(Mid(opi, 1, InStr(1, opi, Space(2)) - 1))
                    End If
                End If
                opi = UCase(opi)

                If sListText = opi Then
                    listvar.Text = CStr(listvar.Items.Item(i))
                    placetxtflag = True
                    rowsel = importrow
                    ' From 2018 on, the cell is passed to ImportedCellMakeInputFinal before
                    ' subformname commits the chosen item.
                    If ay_First_part >= 2018 Then
                        ImportedCellMakeInputFinal(msfg1, colsel, rowsel, False)
                    End If
                    If WindowType = "MAIN_SW" Then
                        lblvar = frm.lblCaption
                        ' In MAIN_SW, Sbstr becomes 1 unless the caption starts with TDS: or
                        ' DEPRECIATION AS PER IT ACT, or the list is compulsory. Other subwindows
                        ' set it only when the cell has no picture.
                        If UCase(Mid(Trim(lblvar.Text), 1, 4)) <> "TDS:" And UCase(Mid(Trim(lblvar.Text), 1, 26)) <> "DEPRECIATION AS PER IT ACT" And ComplusorlyList = 0 Then
                            Sbstr = 1
                        End If

                        subformname(msfg1, rssalaryitems(7), Trim(listvar.Text), txtinput, listvar, True, Sbstr, rssublist)

                    ElseIf WindowType = "3CD_SW" Or WindowType = "ITR_SW" Or WindowType = "FBT_SW" Or WindowType = "GST_SW" Then
                        If msfg1.CellPicture = "" Then
                            Sbstr = 1
                        End If

                        subformname(msfg1, rssalaryitems(7), Trim(listvar.Text), txtinput, listvar, True, Sbstr, rssublist)

                    Else
                        subformname(msfg1, rssalaryitems(mindex), Trim(listvar.Text), txtinput, listvar, True)
                    End If
                    ' The committed cell text is read back and cut to its key, keeping the colon,
                    ' and kk counts the spaces after the colon so that spacing is kept. If the
                    ' cell holds "ABC:  Rate" and packStr is "5%", then kk = 2 and the cell
                    ' becomes "ABC:  5%". Without a colon kk stays 2.
                    sListText = msfg1.get_TextMatrix(rowsel, colsel)
                    If InStr(1, sListText, ":") > 0 Then
                        kk = Len(Mid(sListText, InStr(1, sListText, ":") + 1)) - Len(LTrim(Mid(sListText, InStr(1, sListText, ":") + 1)))
                        sListText = Mid(sListText, 1, InStr(1, sListText, ":"))
                    Else
                        If InStr(1, sListText, Space(2)) > 0 Then
                            sListText = Mid(sListText, 1, InStr(1, sListText, Space(2)) - 1)
                        End If
                    End If
                    ' Column 1 is rewritten even when there is no trailing part, leaving only the
                    ' key and its spacing.
                    If packStr <> "" Or colsel = 1 Then
                        msfg1.set_TextMatrix(rowsel, ImportCol, sListText & Space(kk) & packStr)
                    End If
                    rowsel = importrow
                    ItemImported = True
                    If inchildwindow = False Then
                        dataentered = True
                    Else
                        dataenteredinchildgrid = True
                    End If
                    ItemFound = True
                    Exit For
                End If
            Next i
        End If
        ' The list is hidden whether or not a match was found.
        If listvar.Visible = True Then
            listvar.Visible = False
        End If
        If ItemFound = False Then
            If ComplusorlyList = 1 Then
                ItemFound = True
            End If
        End If
        Return ItemFound
' On error the result falls back to ComplusorlyList, so a compulsory list still keeps the caller
' from typing free text.
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckAndSelectFromList")
        Return ComplusorlyList = 1
    End Function


End Module
