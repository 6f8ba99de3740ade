' Pastes one imported text value into a cell of the grid row at rowsel, using the import column
' definition oObj(l) to choose the target column, the text box that carries the value and the
' input type that decides how it is cleaned and checked. On the first cell of a record it may add
' a backend row and tag the row with the strID marker. The text is then normalized (accents, case,
' date formatting, PAN/TAN formatting, exponent removal, rounding) and either validated through
' the text box and written to the grid, or put into a checkbox column through GetOrPutStr. A
' rejected value paints the cell or fills err_desc and sets ErrOcc; if the rejected cell is the
' row's start column, the function returns False so the caller stops filling that row. A formula
' recalculation follows when the row's flag columns name the pasted column.
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports System.Data.OleDb
Imports TelvaNix.modFunction
Imports TelvaNix.modFunction3
Imports TelvaNix.modGlobals
Imports TelvaNix.ModProcessFormula
Imports TelvaNix.CustomModel.CustomModel


Partial Module modFunction2


    ''' <summary>
    ''' Returns flgProceed. strtemp1 comes back holding the normalized text. ErrOcc and NoAddRow are
    ''' only ever set to True here and err_desc is only filled while it is empty, so a caller has to
    ''' reset them between records.
    ''' </summary>
    Private Function PasteStrToGrdCell(ByRef strtemp1 As String, ByRef oObj() As ExcelImport, ByRef l As Integer, ByRef strID As String, ByRef ErrOcc As Boolean, ByRef NoAddRow As Boolean, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As TextBox, ByRef txtdummy As TextBox, ByRef lstsalaryitems As WinListBox, Optional ByVal first_non_empty As Boolean = False, Optional ByRef startCol As Integer = -1, Optional ByRef err_desc As String = "") As Boolean

        ' Any runtime error jumps to err_label, which logs it and returns flgProceed as it stood
        ' at that moment, so a value already written to the grid or text box stays there.
        On Error GoTo err_label
        Dim tmp As String
        Dim Inpstring As String
        Dim txtctrl As TextBox
        Dim colnum As Integer
        Dim startcolnum As Integer
        Dim tstr As String
        Dim tstritem As String
        Dim strformulaorinputtype As String
        Dim lbl As Label
        Dim tstr1 As String
        Dim frm_obj As Object
        ' p and q are local flags that start at 0: p = 1 keeps the value out of the VB6 Format
        ' step, and q is passed to subformname as 1 only when the column definition is unlocked.
        Dim p As Byte
        Dim q As Byte

        ' Set to True when an Excel amount has been rounded, and passed to CheckMaxLength with the
        ' value.
        Dim excel_num As Boolean = False

        frm_obj = msfg1.FindForm()
        tstr1 = ""
        Dim tstr2 As String
        tstr2 = ""
        strformulaorinputtype = ""

        ' colnum is the grid column that collects import markers: 27 by default, 35 for the JSON
        ' import ID or importall 12. The checkbox branch also appends strID to this column.
        colnum = 27
        If (strID = "$%JSONIMPORT$%" Or importall = 12) Then
            colnum = 35
        End If

        Dim flgProceed As Boolean = True

        ' Without an explicit startCol, the row's first data column comes from column 19: 3 if it
        ' contains "F", else 1. For example, "FR" in column 19 gives 3.
        If startCol = -1 Then
            If InStr(1, msfg1.TextMatrix(rowsel, 19), "F") = 0 Then
                startcolnum = 1
            Else
                startcolnum = 3
            End If
        Else
            startcolnum = startCol
        End If

        ' Only non-blank text for a definition that is not skipped gets pasted; blank or skipped
        ' values take the Else branch further down, which can still stop the row.
        If Not Trim(strtemp1) = "" And Not oObj(l).Skip Then
            ' colsel is a shared global that other routines read for the current cell. InputCol
            ' wins and edits through txtinput; otherwise outputcol is used through txtdummy, and a
            ' "CHK(n" form is read with Val from the fifth character on, so "CHK(7)" gives
            ' Val("7)") = 7.
            If Not oObj(l).InputCol = "" Then
                colsel = CShort(oObj(l).InputCol)
                txtctrl = txtinput
            Else
                If InStr(1, oObj(l).outputcol, "CHK(", 1) = 0 Then
                    colsel = CShort(oObj(l).outputcol)
                Else
                    colsel = Val(Mid(oObj(l).outputcol, 5))
                End If
                txtctrl = txtdummy
            End If
            ' A dtype that starts with "[" means the type is worked out from the row's formula by
            ' Inpvaldn_basedonFormula; the later type tests read the first letters of whatever
            ' that call leaves in strformulaorinputtype.
            If InStr(1, oObj(l).dtype, "[") = 1 Then
                Inpvaldn_basedonFormula(msfg1, rowsel, True, False, True, colsel, strformulaorinputtype)
            Else
                strformulaorinputtype = oObj(l).dtype
            End If
            ' Row setup runs for the start column, for the first definition (l = 0), or when the
            ' caller forces it with first_non_empty.
            If colsel = startcolnum Or l = 0 Or first_non_empty = True Then

                ' Because And binds tighter than Or, no backend row is added when either condition
                ' holds: an Excel import with GST_Software 1, or an Excel import with GST_Software
                ' 0 and special_sw_name "92E". Rows whose column 27 holds "$%PSEUDOFLEX$%" are
                ' also left as they are.
                If Not (GST_Software = 1 And flgExcelImport > 0 Or (flgExcelImport > 0 And GST_Software = 0 And special_sw_name = "92E")) Then
                    'for pseudo flex rows add the backend row for paste in the import given in the JSON
                    If InStr(1, msfg1.TextMatrix(rowsel, 27), "$%PSEUDOFLEX$%", 1) = 0 Then
                        modTB.addrow(msfg1, 0, False, False, False)
                    End If
                End If


                ' strID is appended to the marker column at most once; the comparison ignores case
                ' (compare mode 1). These import modes use colnum and all other modes use column
                ' 20.
                If importall = 5 Or importall = 11 Or importall = 12 Or IsConvertorImport() Or importall = 13 Then
                    tmp = msfg1.TextMatrix(rowsel, colnum)
                    If InStr(1, tmp, strID, 1) = 0 Then
                        msfg1.TextMatrix(rowsel, colnum) = tmp & strID
                    End If
                Else
                    tstr = msfg1.TextMatrix(rowsel, 20)
                    If InStr(1, tstr, strID, 1) = 0 Then
                        msfg1.TextMatrix(rowsel, 20) = tstr & strID
                    End If
                End If

            End If
            ' Non-checkbox path. The control is emptied, with MaxLength 0 meaning no length limit,
            ' while placetxtflag is True, and the flag is lowered before any new text goes in.
            If InStr(1, oObj(l).outputcol, "CHK(", 1) = 0 Then
                placetxtflag = True
                txtctrl.MaxLength = 0
                txtctrl.Text = ""
                placetxtflag = False
                ' tstr holds the trimmed, accent-stripped text. Only the P, A and X type cases
                ' below replace strtemp1 with it; values of other types keep their original
                ' spacing at this point.
                tstr = removeAccents(Trim(strtemp1))

                Select Case Mid(Trim(strformulaorinputtype), 1, 1)
                    Case "P", "A"
                        ' A length change means removeAccents altered the character count. The
                        ' cell is flagged, but the stripped text is still carried forward and
                        ' pasted.
                        If Not Len(Trim(strtemp1)) = Len(tstr) Then
                            If GST_Software = 0 Then
                                msfg1.Row = rowsel
                                msfg1.Col = colsel
                                ' With GST_Software 0 the error is shown by painting the cell with
                                ' this OLE color. With 1 it is reported only through err_desc; the
                                ' same pattern repeats in every error block below.
                                msfg1.CellBackColor = ColorTranslator.FromOle(15000063)
                            End If
                            ErrOcc = True
                            If GST_Software = 1 And err_desc = "" Then
                                err_desc = "Invalid Data!"
                            End If
                            ' In every error block, a failure in the start column sets NoAddRow
                            ' and makes the function return False.
                            If colsel = startcolnum Then
                                NoAddRow = True
                                flgProceed = False
                            End If
                        End If
                        ' "AU" types are uppercased, other A and P types keep their case. "XR"
                        ' keeps its case, while every other X type is uppercased.
                        If Mid(Trim(strformulaorinputtype), 1, 2) = "AU" Then
                            strtemp1 = UCase(tstr)
                        Else
                            strtemp1 = tstr
                        End If
                    Case "X"
                        If Mid(Trim(strformulaorinputtype), 1, 2) = "XR" Then
                            strtemp1 = tstr
                        Else
                            strtemp1 = UCase(tstr)
                        End If
                End Select

                ' Start-column values skip this reformatting. Other values go through VB6 Format
                ' only when they are non-empty, not already a date by is_date_fromDLL, not KT, not
                ' A, and, under GST_Software 1, not X or H either.
                If colsel <> startcolnum Then

                    If CommonObj.is_date_fromDLL(datevalidity(Trim(strtemp1))) = False And Len(Trim(strtemp1)) <> 0 Then
                        If Not Mid(Trim(strformulaorinputtype), 1, 2) = "KT" Then
                            If (Mid(strformulaorinputtype, 1, 1) <> "A") Then
                                If GST_Software = 0 Or ((Not Mid(strformulaorinputtype, 1, 1) = "X") And (Not Mid(strformulaorinputtype, 1, 1) = "H")) Then
                                    If GST_Software = 0 Then
                                        If Mid(Trim(strformulaorinputtype), 1, 1) = "X" Then
                                            ' Under GST_Software 0, an X-type value whose row
                                            ' pattern from columns 11 and 27 equals this
                                            ' seven-character pattern sets p and keeps its text
                                            ' unformatted.
                                            If GetPatternString(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 27))) = "[0-9][0-9][0-9][0-9A-Z][0-9A-Z][0-9A-Z][0-9A-Z]" Then 'modified to support the month value having more than two alphanumeric characters
                                                p = 1
                                            End If
                                        End If
                                    End If
                                    If Not p = 1 Then
                                        tstr = Trim(strtemp1)
                                        ' The formatted result is kept only when it is not a date
                                        ' and not a list-type (L) value in a column whose control
                                        ' list in column 10 has "P"; in those cases the trimmed
                                        ' original text is restored.
                                        strtemp1 = Microsoft.VisualBasic.Compatibility.VB6.Format(Trim(strtemp1))
                                        If CommonObj.is_date_fromDLL(strtemp1) = True Then
                                            strtemp1 = tstr
                                        Else
                                            If (UCase(Mid(Trim(strformulaorinputtype), 1, 1)) = "L" And ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel) = True) Then
                                                strtemp1 = tstr
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If


                End If
                ' Every non-checkbox value passes through FormatForPANTAN, whatever happened
                ' above; it receives the type and strID.
                strtemp1 = FormatForPANTAN(strformulaorinputtype, strtemp1, strID)

                'Conversion of exponential value while pasting the data.
                If GST_Software = 1 Then
                    ' Under GST_Software 1, values of type M, N, J, B or K (except KT) that
                    ' contain "E" in either case go through removeExponent, which covers
                    ' spreadsheet values such as "1.5E+3".
                    If (Mid(Trim(strformulaorinputtype), 1, 1) = "M" Or Mid(Trim(strformulaorinputtype), 1, 1) = "N" Or Mid(Trim(strformulaorinputtype), 1, 1) = "J" Or Mid(Trim(strformulaorinputtype), 1, 1) = "B" Or (Mid(Trim(strformulaorinputtype), 1, 1) = "K" And Mid(Trim(strformulaorinputtype), 1, 2) <> "KT")) Then
                        If InStr(1, strtemp1, "E", 1) > 0 Then
                            strtemp1 = removeExponent(strtemp1)
                        End If
                    End If
                End If

                'IT amounts getting decimal values while pasting
                If ay_First_part >= 2020 And UCase(Trim(strID)) = "±B±EXCEL±B±" Then
                    If (Mid(Trim(strformulaorinputtype), 1, 1) = "N" Or Mid(Trim(strformulaorinputtype), 1, 1) = "M" Or Mid(Trim(strformulaorinputtype), 1, 1) = "J" Or Mid(Trim(strformulaorinputtype), 1, 1) = "B") Then
                        If IsNumeric(strtemp1) Then
                            If InStr(1, strtemp1, ".") > 0 Then
                                If strtemp1.Contains(",") Then
                                    strtemp1 = round_off(frmmain.msfg1, "(" & strtemp1.Replace(",", "") & ",0)", True)
                                Else
                                    strtemp1 = round_off(frmmain.msfg1, "(" & strtemp1 & ",0)", True)
                                End If

                                excel_num = True
                            End If
                        End If
                    End If
                End If

                ' Without SplProcess, the value goes into the control now. With SplProcess, only L
                ' types are handled, and other types leave the control empty and unvalidated.
                If Not oObj(l).SplProcess Then
                    txtctrl.Text = strtemp1
                End If

                If oObj(l).SplProcess Then
                    If Mid(Trim(strformulaorinputtype), 1, 1) = "L" Then


                        ' lst_items holds items separated by "?!". A whole-item match needs "?!"
                        ' on both sides of the value and ignores case.
                        If InStr(1, UCase(oObj(l).lst_items), "?!" & UCase(Trim(strtemp1)) & "?!", 1) > 0 Then
                            modTB.SeparateValueFromFieldname(msfg1, colsel, strtemp1, True)
                            txtctrl.Text = strtemp1
                        Else
                            If GST_Software = 0 Then
                                msfg1.Row = rowsel
                                msfg1.Col = colsel
                                msfg1.CellBackColor = ColorTranslator.FromOle(15000063)
                            End If
                            txtctrl.Text = ""
                            ErrOcc = True
                            If GST_Software = 1 And err_desc = "" Then
                                err_desc = "Invalid Data!"
                            End If
                            If colsel = startcolnum Then
                                NoAddRow = True
                                flgProceed = False
                            End If
                        End If
                    End If
                Else

                    ' A non-empty return from check_current_cell_validation is an error message.
                    ' The eighth argument is False for the converter import and importall 5 or 13,
                    ' and True otherwise.
                    tstr = check_current_cell_validation(msfg1, txtctrl, strformulaorinputtype, 0, False, False, False, IIf(IsConvertorImport() = True Or importall = 5 Or importall = 13, False, True), True, True, err_desc)
                    If tstr <> "" Then
                        If GST_Software = 0 Then
                            msfg1.Row = rowsel
                            msfg1.Col = colsel
                            msfg1.CellBackColor = ColorTranslator.FromOle(15000063)
                        End If
                        txtctrl.Text = ""
                        ErrOcc = True
                        If GST_Software = 1 And err_desc = "" Then
                            err_desc = "Invalid Data!"
                        End If
                        If colsel = startcolnum Then
                            NoAddRow = True
                            flgProceed = False
                        End If
                    Else

                        Inpstring = txtctrl.Text

                        ' Values in "code:text" form are split: for "A:Alpha", tstr1 is "A:" (the
                        ' colon is kept) and is matched as an item prefix, and tstr2 "Alpha" is
                        ' put back into the control at the end.
                        If InStr(1, Inpstring, ":") > 0 Then
                            tstr1 = Mid(Inpstring, 1, InStr(1, Inpstring, ":"))
                            tstr2 = Mid(Inpstring, InStr(1, Inpstring, ":") + 1)
                        End If

                        ' A non-empty result from CheckMaxLength rejects the value. tstr2 is
                        ' cleared as well so that the text part is not restored later.
                        If CheckMaxLength(strformulaorinputtype, Inpstring, excel_num) <> "" Then
                            If GST_Software = 0 Then
                                msfg1.Row = rowsel
                                msfg1.Col = colsel
                                msfg1.CellBackColor = ColorTranslator.FromOle(15000063)
                            End If
                            txtctrl.Text = ""
                            tstr2 = ""
                            ErrOcc = True
                            If GST_Software = 1 And err_desc = "" Then
                                err_desc = "Invalid Data!"
                            End If
                            If colsel = startcolnum Then
                                NoAddRow = True
                                flgProceed = False
                            End If
                        Else
                            ' And binds tighter than Or. A list value is rejected when it has no
                            ' colon and matches no whole item, or when it has a colon and no item
                            ' begins with tstr1. A rejected colon value also clears the grid cell.
                            If (Mid(Trim(strformulaorinputtype), 1, 1) = "L") And InStr(1, UCase(oObj(l).lst_items), "?!" & UCase(Trim(Inpstring)) & "?!", 1) = 0 And InStr(1, Inpstring, ":") = 0 Or (Mid(Trim(strformulaorinputtype), 1, 1) = "L") And InStr(1, UCase(oObj(l).lst_items), "?!" & UCase(Trim(tstr1)), 1) = 0 And InStr(1, Inpstring, ":") > 0 Then
                                If GST_Software = 0 Then
                                    msfg1.Row = rowsel
                                    msfg1.Col = colsel
                                    msfg1.CellBackColor = ColorTranslator.FromOle(15000063)
                                End If
                                txtctrl.Text = ""
                                If InStr(1, Inpstring, ":") > 0 Then
                                    tstr2 = ""
                                    msfg1.TextMatrix(rowsel, colsel) = ""
                                End If
                                ErrOcc = True
                                If GST_Software = 1 And err_desc = "" Then
                                    err_desc = "Please select item from the list!"
                                End If
                                If colsel = startcolnum Then
                                    NoAddRow = True
                                    flgProceed = False
                                End If

                            Else
                                ' With an outputcol, the control text is written straight to the
                                ' grid. Otherwise the list's own spelling is looked up.
                                If oObj(l).outputcol <> "" Then
                                    msfg1.TextMatrix(rowsel, colsel) = txtctrl.Text
                                Else
                                    If InStr(1, UCase(oObj(l).lst_items), "?!" & UCase(Trim(Inpstring)) & "?!", 1) > 0 And InStr(1, Inpstring, ":") = 0 Or InStr(1, UCase(oObj(l).lst_items), "?!" & UCase(Trim(tstr1)), 1) > 0 And InStr(1, Inpstring, ":") > 0 Then
                                        'take the list item with its own case so the default value is applied
                                        tstr = oObj(l).lst_items
                                        ' The loop walks the items by cutting the text after each
                                        ' "?!". With a list "?!Yes?!No?!" and input "yes", the
                                        ' first item is "" and does not match, then "Yes" matches,
                                        ' so the cell is cleared and Inpstring becomes "Yes". For
                                        ' a colon value, the first item that starts with tstr1 is
                                        ' taken.
                                        Do While InStr(1, tstr, "?!") > 0
                                            tstritem = Mid(tstr, 1, InStr(1, tstr, "?!") - 1)
                                            If UCase(tstritem) = UCase(Trim(Inpstring)) And InStr(1, Inpstring, ":") = 0 Then
                                                If Inpstring <> tstritem Then
                                                    txtctrl.Text = ""
                                                    msfg1.TextMatrix(rowsel, colsel) = ""
                                                    Inpstring = tstritem
                                                End If
                                                Exit Do
                                            ElseIf InStr(1, UCase(tstritem), UCase(Trim(tstr1)), 1) = 1 And InStr(1, Inpstring, ":") > 0 Then
                                                txtctrl.Text = ""
                                                msfg1.TextMatrix(rowsel, colsel) = ""
                                                Inpstring = tstritem
                                                Exit Do
                                            End If
                                            tstr = Mid(tstr, InStr(1, tstr, "?!") + 2)
                                        Loop
                                    End If
                                    ' For the converter import, the sub-window validation then
                                    ' runs: frmSal1's own method on that form, the common routine
                                    ' on any other form.
                                    txtctrl.Text = Inpstring

                                    If IsConvertorImport() = True Then
                                        If UCase(Trim(msfg1.FindForm().Name)) = "FRMSAL1" Then
                                            frmSal1.CheckValidation_Subwindow()

                                        Else
                                            common_checkValidation_Subwindow(msfg1)
                                        End If

                                    End If
                                End If
                            End If
                        End If

                        ' For importall 5, 13 and the converter import, subformname runs when the
                        ' cell value matches a list item, either as a whole item or as a prefix if
                        ' it contains a colon.
                        If importall = 5 Or IsConvertorImport() Or importall = 13 Then
                            Dim cellvalue As String
                            cellvalue = msfg1.TextMatrix(rowsel, colsel)
                            If (InStr(1, UCase(oObj(l).lst_items), "?!" & UCase(Trim(cellvalue)) & "?!", 1) > 0 And InStr(1, cellvalue, ":") = 0) Or (InStr(1, UCase(oObj(l).lst_items), "?!" & UCase(Trim(cellvalue)), 1) > 0 And InStr(1, cellvalue, ":") > 0) Then
                                If UCase(Trim(msfg1.FindForm().Name)) = "FRMSAL1" Then
                                    lbl = frm_obj.lblCaption
                                    ' q becomes 1 only for an unlocked definition whose text does
                                    ' not start with "TDS:" or "DEPRECIATION AS PER IT ACT". On
                                    ' FRMSAL1 the caption label is tested, and on other forms the
                                    ' form name is tested.
                                    If Not UCase(Mid(Trim(lbl.Text), 1, 4)) = "TDS:" And Not UCase(Mid(Trim(lbl.Text), 1, 26)) = "DEPRECIATION AS PER IT ACT" Then
                                        If Not oObj(l).Locked Then
                                            q = 1
                                        End If
                                    End If
                                Else
                                    If Not UCase(Mid(Trim(msfg1.FindForm().Name), 1, 4)) = "TDS:" And Not UCase(Mid(Trim(msfg1.FindForm().Name), 1, 26)) = "DEPRECIATION AS PER IT ACT" Then
                                        If Not oObj(l).Locked Then
                                            q = 1
                                        End If
                                    End If
                                End If
                                ' For a colon value in an unlocked column, subformname gets an
                                ' empty string instead of the cell text.
                                If InStr(1, Trim(msfg1.TextMatrix(rowsel, colsel)), ":") > 0 And Not oObj(l).Locked Then
                                    subformname(msfg1, rssalaryitems(7), "", txtinput, lstsalaryitems, True, q, rssublist, , , , , False)
                                Else
                                    subformname(msfg1, rssalaryitems(7), Trim(msfg1.TextMatrix(rowsel, colsel)), txtinput, lstsalaryitems, True, q, rssublist, , , , , False)
                                End If
                            End If
                        End If

                        'For Txt in Drop Down Case
                        If Trim(tstr2) <> "" Then
                            txtctrl.Text = tstr2
                        End If
                    End If
                End If

                ' NoAddRow is set after every non-checkbox paste, whether the value was accepted
                ' or rejected.
                NoAddRow = True
            Else
                ' Only a column whose control list in column 10 contains "C" at colsel is filled,
                ' through a command such as "CHECKBOX,7,4,1" (column, row, value). Other checkbox
                ' definitions change nothing.
                If ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "C", colsel) = True Then
                    GetOrPutStr(msfg1, "CHECKBOX," & CStr(colsel) & "," & CStr(rowsel) & "," & strtemp1, True)
                    tstr = msfg1.TextMatrix(rowsel, colnum)
                    If InStr(1, tstr, strID, 1) = 0 Then
                        msfg1.TextMatrix(rowsel, colnum) = tstr & strID
                    End If
                    NoAddRow = True
                End If

            End If

            ' Recalculation needs column 19, with "USER" removed, to have a single digit equal to
            ' colsel just before its first "R", and colsel to appear in column 12's comma list.
            ' For example, "F3R" with "2,3" and colsel 3 runs processformula; only single-digit
            ' columns can match.
            If IsConvertorImport() = False Then

                tstr = msfg1.TextMatrix(rowsel, 19)
                If InStr(1, Replace(tstr, "USER", ""), "R") > 0 Then
                    tmp = Replace(tstr, "USER", "")
                    If InStr(1, tmp, "R") > 1 AndAlso Val(Mid(tmp, InStr(1, tmp, "R") - 1, 1)) = colsel Then
                        If InStr(1, "," & msfg1.TextMatrix(rowsel, 12) & ",", "," & CStr(colsel) & ",") > 0 Then
                            processformula(msfg1, rowsel, True)
                        End If
                    End If
                End If
            End If
        Else

            ' An empty start-column value stops the row: without "F" in column 19 this applies to
            ' definition 0, and with "F" it applies to a definition whose InputCol is 3, which
            ' matches the start column chosen above.
            tstr = msfg1.TextMatrix(rowsel, 19)
            If InStr(1, tstr, "F") = 0 Then
                If l = 0 Then
                    flgProceed = False
                End If
            Else
                If Val(oObj(l).InputCol) = 3 Then
                    flgProceed = False
                End If
            End If

            If IsConvertorImport() = False Then

                If InStr(1, Replace(tstr, "USER", ""), "R") > 0 Then
                    tmp = Replace(tstr, "USER", "")
                    ' colsel is worked out again here the same way as above, because the paste
                    ' branch that normally sets it was skipped.
                    If Not oObj(l).InputCol = "" Then
                        colsel = CShort(oObj(l).InputCol)
                    Else
                        If InStr(1, oObj(l).outputcol, "CHK(", 1) = 0 Then
                            colsel = CShort(oObj(l).outputcol)
                        Else
                            colsel = Val(Mid(oObj(l).outputcol, 5))
                        End If
                    End If
                    If InStr(1, tmp, "R") > 1 AndAlso Val(Mid(tmp, InStr(1, tmp, "R") - 1, 1)) = colsel Then
                        If InStr(1, "," & msfg1.TextMatrix(rowsel, 12) & ",", "," & CStr(colsel) & ",") > 0 Then
                            processformula(msfg1, rowsel, True)
                        End If
                    End If
                End If
            End If

            ' Formula-typed definitions re-run Inpvaldn_basedonFormula for the row even when
            ' nothing was pasted, passing column -1.
            If InStr(1, oObj(l).dtype, "[") = 1 Then
                Inpvaldn_basedonFormula(msfg1, rowsel, True, False, True, -1)
            End If
        End If

        PasteStrToGrdCell = flgProceed

        Exit Function
err_label:
        ' The function name and Space(10) are appended to the error text so the log shows where
        ' the error came from.
        msglog(Err.Description & Space(10) & "PasteStrToGrdCell", False, True)
        PasteStrToGrdCell = flgProceed

    End Function


End Module
