Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Module modFunction2
    Private Function GetSrcCol(ByVal Srccol As Integer, ByRef ArrSrcCol() As String, ByRef ArrDestCol() As String, ByVal ArrSrcCol_Ubound As Integer, ByVal ArrDestCol_Ubound As Integer) As Integer
        On Error GoTo ErrHandler

        Dim i As Integer
        ' Defaults to the given column, so a failed match or a conversion error returns Srccol
        ' unchanged.
        GetSrcCol = Srccol
        ' Both arrays are paired by index; the first matching destination entry wins.
        For i = LBound(ArrDestCol) To ArrDestCol_Ubound
            If check_condition_cdbl(Srccol, Trim(ArrDestCol(i)), "EQUAL") Then
                GetSrcCol = CShort(ArrSrcCol(i))
                Exit For
            End If
        Next i

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetSrcCol")

    End Function

    'For checkbox Reset OR Selection, for Xl Imports
    Public Sub SelectChkBoxesForXlImport(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef ChkBoxSetResetInd() As String, Optional ByVal flgSetBack As Boolean = False)

        On Error GoTo ErrHandler

        Dim lngRowSel, ChkBoxseq, InstrPos1, InstrPos2 As Integer
        Dim boolresetbox As Boolean
        Dim strres As String
        Dim strarr() As String
        Dim intarrcount, i As Integer
        Dim checkboxrow As Integer
        Dim boolRedraw As Boolean

        ' processformula is driven through the shared rowsel, so the caller's value is kept here
        ' and restored on both the normal and the error exit.
        lngRowSel = rowsel


        ' Redraw is only suspended for this assessment year range; boolRedraw holds the prior
        ' value so it is put back, also on error.
        If ay_First_part >= 2022 Then
            boolRedraw = msfg1.Redraw 'Redraw false to remove flickering
            msfg1.Redraw = False
        End If

        If flgSetBack = False Then      'Reset to Boxes in Import Excel to normal, otherwise set as they are required for the Ex Designer
            ' intarrcount is 0 here, so the array starts with one empty element, which stays empty
            ' if no box changes; the restore pass skips blank entries for this reason.
            ReDim ChkBoxSetResetInd(intarrcount)
            For i = 0 To (msfg1.Rows - 1)
                If Not msfg1.RowHeight(i) <= 0 Then 'Indexes or GrandTotals or GrandTotalHD
                    If InStr(1, msfg1.TextMatrix(i, 20), "±XLCHK±", CompareMethod.Text) > 0 Then
                        boolresetbox = False        'Mark the Box Unchecked
                        InstrPos1 = InStr(1, msfg1.TextMatrix(i, 20), "±XLCHK±", CompareMethod.Text)       'Position Where Search is Started
                        InstrPos2 = InStr(InstrPos1 + 1, msfg1.TextMatrix(i, 20), "±XLCHK±", CompareMethod.Text)  'Ending Pos where search is completed

                        ' The sequence sits between two "±XLCHK±" markers in column 20, so a row
                        ' needs both. A negative sequence means a box currently "Y" is cleared to
                        ' "N". A positive one means a box currently "N" is set to "Y".
                        ChkBoxseq = CShort(Mid(msfg1.TextMatrix(i, 20), (InstrPos1 + Len("±XLCHK±")), (InstrPos2 - InstrPos1) - (Len("±XLCHK±"))))
                        'Getting the sequence number for the checkbox present in Col 20
                        If ChkBoxseq < 0 Then
                            boolresetbox = True     'Mark the Box Checkd
                            ChkBoxseq = System.Math.Abs(ChkBoxseq)
                        End If
                        strres = GetOrPutStr(msfg1, "CHECKBOX," & CStr(ChkBoxseq) & "," & i, False, False)
                        If UCase(Trim(strres)) = IIf(boolresetbox = True, "Y", "N") Then
                            GetOrPutStr(msfg1, "CHECKBOX," & CStr(ChkBoxseq) & "," & i & "," & IIf(boolresetbox = True, "N", "Y"), True, True)
                            If boolresetbox Then                    'Appending as BOOLEAN if box is marked to be reset, so that the formulas on its ownself will work fine
                                ' The marker must be in column 27 while processformula runs and be
                                ' removed right after; leaving it would let later formula runs
                                ' uncheck the box too.
                                msfg1.TextMatrix(i, 27) = msfg1.TextMatrix(i, 27) & "$%ALLOW_UNCHK$%"
                            End If
                            rowsel = i
                            processformula(msfg1, i, False, False, False, False, False, False)
                            If boolresetbox Then                    'Removing the extra text that was appended to force the checkbox in the interim period to reset
                                msfg1.TextMatrix(i, 27) = Replace(msfg1.TextMatrix(i, 27), "$%ALLOW_UNCHK$%", "", , , CompareMethod.Text)
                            End If
                            ' Only boxes whose state actually changed are recorded, as column 8
                            ' text plus the signed sequence. For example, key "A12" with sequence
                            ' 3 cleared gives "A12,-3".
                            ReDim Preserve ChkBoxSetResetInd(intarrcount)
                            ChkBoxSetResetInd(intarrcount) = Trim(msfg1.TextMatrix(i, 8)) & "," & (ChkBoxseq * IIf(boolresetbox = True, (-1), 1))
                            intarrcount = intarrcount + 1
                        End If

                    End If
                End If
            Next i
        Else            'if set back of checkbox to original required
            For i = 0 To UBound(ChkBoxSetResetInd)
                If Trim(ChkBoxSetResetInd(i)) <> "" Then        'Checks required to avoid blank elements
                    boolresetbox = False
                    strarr = Split(ChkBoxSetResetInd(i), ",")   'intarrcount has Number of subarray in arr
                    If ChkBoxSetResetInd(i) = "" Then   'restoring chkboxval wasnt set eariler, so -1 will ensure that doesnt set it.
                        intarrcount = -1
                    Else
                        intarrcount = UBound(strarr)
                    End If

                    ' The row is found again by its column 8 key, not a stored row index, so rows
                    ' added or removed between the two passes don't redirect the restore.
                    checkboxrow = searchforindex(msfg1, strarr(0), 0, 0)

                    ChkBoxseq = Val(strarr(1))
                    If ChkBoxseq < 0 Then
                        boolresetbox = True
                        ChkBoxseq = System.Math.Abs(ChkBoxseq)
                    End If

                    ' This reverses the first pass: a negative record puts back "Y", a positive
                    ' one puts back "N".
                    GetOrPutStr(msfg1, "CHECKBOX," & CStr(ChkBoxseq) & "," & checkboxrow & "," & IIf(boolresetbox = True, "Y", "N"), True, True)
                    rowsel = checkboxrow
                    processformula(msfg1, checkboxrow, False, False, False, False, False, False)
                End If
            Next
            Erase strarr
        End If
        If ay_First_part >= 2022 Then msfg1.Redraw = boolRedraw
        rowsel = lngRowSel
        Exit Sub
ErrHandler:
        rowsel = lngRowSel

        If ay_First_part >= 2022 Then msfg1.Redraw = boolRedraw
        msglog(Err.Description & Space(10) & "SelectChkBoxesForXlImport", False, True)

    End Sub
    'END- subProcedure Defn SelectChkBoxesForXlImport(For checkbox Reset OR Selection, for Xl Imports)

    'To delete the remaining rows of flex & formulae of cetegory - str_category
    Public Sub DeleteFlexRowsForExcelImport(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef str_category As String, Optional ByVal ForForm26AS As Boolean = False, Optional ByRef DontDeleteOthers As Boolean = False, Optional ByVal GstrForm As String = "")
        On Error GoTo ErrHandler

        Dim x As Integer
        Dim deleterow, delsw As Boolean
        Dim startrow, Upl_Col_Num, chksum_Col_Num As Integer
        Dim rowsel_hold, colsel_hold As Integer

        startrow = 0 : x = -1
        Dim SpDB1 As Object = Nothing
        Dim rsSP As Object = Nothing
        Dim sp As Object = Nothing
        Dim SheetID As String = ""
        Dim failedcnt As Integer
        Dim existfile, avoidclose As Boolean

        If filemodule.GST_Software = 1 Then
            Upl_Col_Num = GetGSTColnum(msfg1, str_category, "Uploaded")
            chksum_Col_Num = GetGSTColnum(msfg1, str_category, "chksum")
        End If
        While startrow <= msfg1.Rows - 1
            deleterow = False
            If Trim(msfg1.TextMatrix(startrow, 14)) = str_category Then
                If Trim(msfg1.TextMatrix(startrow, 9)) = "0" Or InStr(1, msfg1.TextMatrix(startrow, 27), "$%PSEUDOFLEX$%", CompareMethod.Text) > 0 Then  '' relies on the assumption that there would only be empty rows for the category
                    ' A blank row is removed only when the next row is also blank (and, for GST,
                    ' of the same category), so the last blank row before a filled row or another
                    ' category is kept. The grid's final row is never removed.
                    If startrow + 1 <= msfg1.Rows - 1 Then
                        delsw = True
                        If filemodule.GST_Software = 0 Then
                            If Trim(msfg1.TextMatrix(startrow + 1, 9)) <> "0" Then delsw = False '' if blank row next is GH then dont delete
                        Else
                            If Trim(msfg1.TextMatrix(startrow + 1, 9)) <> "0" Then
                                delsw = False
                            ElseIf Trim(msfg1.TextMatrix(startrow + 1, 14)) <> str_category Then
                                delsw = False
                            End If
                        End If
                        If delsw = True Then
                            deleterow = True

                            If filemodule.importall = 11 Then
                                'For Json Import done as Excel Import --- Start
                                If Upl_Col_Num <> -1 And chksum_Col_Num <> -1 Then
                                    If Trim(msfg1.TextMatrix(startrow, Upl_Col_Num)) = "" And Trim(msfg1.TextMatrix(startrow, chksum_Col_Num)) = "" Then
                                        deleterow = False
                                    End If
                                End If
                                If deleterow = False And msfg1.Cols > 35 Then
                                    If InStr(1, msfg1.TextMatrix(startrow, 35), "$%JSONIMPORT$%", CompareMethod.Text) > 0 Then
                                        deleterow = True ''To Store status of Form with DataID in XLT which is used for Download when we have Json import uploaded
                                    End If
                                End If

                                If deleterow = True Then
                                    ' The row is exported before it is removed, while its cells
                                    ' can still be read.
                                    ExprtDelrowsToxlt_Jsonimport(SpDB1, sp, rsSP, existfile, avoidclose, SheetID, failedcnt, msfg1, startrow)
                                End If
                                'End
                            ElseIf filemodule.importall = 12 And GstrForm = "2" Then
                                deleterow = False
                                If DontDeleteOthers = False Then
                                    deleterow = True
                                ElseIf InStr(1, msfg1.TextMatrix(startrow, 35), "$%JSONIMPORT$%", CompareMethod.Text) = 0 Then
                                    'Getting the status of Blank ID
                                    deleterow = True
                                End If
                            ElseIf (special_sw_name = "GST" Or special_sw_name = "GSTANNUAL" Or UCase(Trim(special_sw_name)) = "GSTCOMPOSITION") And filemodule.importall = 0 Then
                                deleterow = False
                                If DontDeleteOthers = False Then
                                    deleterow = True
                                ElseIf InStr(1, msfg1.TextMatrix(startrow, 35), "$%JSONIMPORT$%", CompareMethod.Text) = 0 Then
                                    'Getting the status of Blank ID
                                    deleterow = True
                                End If
                            End If

                            If deleterow = True Then
                                If InStr(1, msfg1.TextMatrix(startrow, 27), "$%PSEUDOFLEX$%", CompareMethod.Text) > 0 Then 'set node
                                    ' rowsel and colsel are pointed at this row for the blanking
                                    ' and formula run, then restored so the caller's selection is
                                    ' unchanged.
                                    rowsel_hold = rowsel
                                    colsel_hold = colsel
                                    rowsel = startrow
                                    If InStr(1, msfg1.TextMatrix(startrow, 19), "F") = 0 Then
                                        colsel = 1
                                    Else
                                        colsel = 3
                                    End If
                                    msfg1.TextMatrix(rowsel, colsel) = ""
                                    removeblankrow(msfg1, False, False, 1)
                                    processformula(msfg1, rowsel)
                                    rowsel = rowsel_hold
                                    colsel = colsel_hold
                                Else
                                    ' After RemoveItem the next row moves into startrow, so the
                                    ' index is not advanced; deleterow stays True to skip the
                                    ' increment at the loop end.
                                    msfg1.RemoveItem(startrow)
                                End If
                                ' x keeps the first removed row, from which the remaining flex
                                ' rows are renumbered. -1 means nothing was removed yet.
                                If x = -1 Then x = startrow    ''First row position of the flex row for the category
                                ' Import mode 5 renumbers after every removal; other modes
                                ' renumber once from x when the run of blank rows ends.
                                If filemodule.importall = 5 Then renumber_flex_rows(msfg1, startrow)  '' to update the column select_bk of the remaining flex rows of the category
                                deleterow = True
                            End If

                            ' Pseudo-flex rows are blanked rather than removed, so the index must
                            ' be moved past them by hand or the loop would revisit the same row.
                            If InStr(1, msfg1.TextMatrix(startrow, 27), "$%PSEUDOFLEX$%", CompareMethod.Text) > 0 Then   ''checking for Pseudo nodes which might have been deleted
                                startrow = startrow + 1
                            End If

                        Else    ''this happens when the arrangement is formula,flex, index and so it is not deleting the flex row and is coming out of the loop.
                            If Not x = -1 Then
                                If Not filemodule.importall = 5 Then renumber_flex_rows(msfg1, x)   '' useful when two or more categories are imported subsequently, to update column select_bk
                            End If

                            rowsel_hold = rowsel
                            rowsel = startrow
                            processformula(msfg1, startrow)
                            rowsel = rowsel_hold
                            ' Scanning stops only after at least one removal, so a category whose
                            ' blank rows come later is still reached. If the grid ends first, no
                            ' renumbering is done.
                            If Not x = -1 Then Exit While
                        End If
                    End If
                End If
            End If
            If Not deleterow Then startrow = startrow + 1
        End While

        ' The template workbook is saved once after the scan, and only when the export step
        ' reported an existing file.
        If filemodule.importall = 11 Then
            If existfile = True Then
                Save_xltfile(SheetID, avoidclose, SpDB1, sp)
                SpDB1 = Nothing : rsSP = Nothing : sp = Nothing
            End If
        End If

        Exit Sub
' An error ends the scan and skips the final template save; it is only logged.
ErrHandler:

        msglog(Err.Description & Space(10) & "DeleteFlexRowsForExcelImport", False, True)

    End Sub

    Public Sub Save_xltfile(ByVal xlFileName As String, ByVal existfile As Boolean, ByRef xlapp As Object, ByRef xlWB As Object, Optional ByVal avoidclose As Boolean = False)
        On Error GoTo ErrHandler
        ''previously with XL12 when we were refering office 12 or before, the save was happening in "xlExcel8" or "xlWorkbookNormal" as per the application
        ''When same code was executed with Office 14 reference then it was leading to Null reference exception
        ''So, the file format is chosen as per the Office version on which the code is running.
        xlapp.EnableEvents = False
        xlapp.ScreenUpdating = False
        'for importing gru file twice
        Dim x As String
        ' The old file is deleted first so SaveAs writes a fresh file instead of meeting the
        ' existing one.
        If existfile = True Then
            x = ""
            DeleteFileNew(xlFileName, "Save_xltfile", x)
        End If
        ' The format code is picked by the running Excel version, 12 or later versus older.
        xlWB.SaveAs(filename:=xlFileName, FileFormat:=IIf(xlapp.version >= 12, CByte(54), CByte(17)), password:="", WriteResPassword:="", ReadOnlyRecommended:=False, CreateBackup:=False)
        ' Close(0) closes without saving again; avoidclose leaves the workbook open for the
        ' caller.
        If avoidclose = False Then xlWB.Close(0) '' for write formulae
        Exit Sub

' Failures are only logged, so the caller gets no signal that the save did not happen.
ErrHandler:
        x = Err.Description & Space(10) & "Save_xltfile"
        msglog(x)
        Exit Sub
    End Sub

End Module
