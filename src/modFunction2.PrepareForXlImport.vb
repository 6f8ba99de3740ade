Option Strict Off
Option Explicit On


Partial Module modFunction2

    Public Sub PrepareForXlImport( _
                                ByRef Form1 As Object, _
                                ByRef msfg1 As AxwingridCAERPV1.Axwingrid, _
                                ByRef txtinput As TextBox, _
                                ByRef txtdummy As TextBox, _
                                ByRef lstsalaryitems As WinListBox, _
                                ByVal ExcelFilePath As String, _
                                ByRef xlSheet As String, _
                                ByRef OverWrite As Boolean, _
                                ByVal sRow As Integer, _
                                ByRef Prg1 As System.Windows.Forms.ProgressBar, _
                                Optional ByRef xlrw_start As Integer = 0, _
                                Optional ByRef xlrw_end As Integer = 0, _
                                Optional ByRef fromDataEntryMain As Boolean = False, _
                                Optional ByVal xlWBtemp As Object = Nothing, _
                                Optional ByVal AllChildTablesImport As Boolean = False, _
                                Optional ByRef ErrOcc As Boolean = False, _
                                Optional ByRef TempGrdGSTN As Object = Nothing, _
                                Optional ByRef shformulaRange_reset As String = "", _
                                Optional ByRef obj_tempErrorWB As Object = Nothing)

        'Form1 = name of the form which calls this sub
        'ExcelFilePath = name of the Excel file from where data has to be imported

        On Error GoTo Errproc

        Dim shFXD As String
        Dim strSwName, shSwname, shSwNameraw, shWorkSheet As String
        Dim shColid As String

        ' if there are multiple categories, then GST sheet has to be imported.
        Dim shMultipleCategories As Boolean

        Dim shcurrentTy As String
        Dim rw As Integer

        Dim currentTy As String
        Dim shRangetyp As String

        Dim xlSwName As String
        Dim shXlColid As String
        Dim shcolid8 As String
        Dim shSwitchrow As Integer
        Dim idx As Integer

        Dim xlWB As Object 'Excel.Workbook
        Dim xlAp As Object 'Excel.Application
        Dim xlWS1 As Object 'Excel.Worksheet
        Dim xlSheetFound As Boolean

        Dim min As Boolean = False

        xlAp = Nothing
        xlWB = Nothing
        xlWS1 = Nothing

        shSwNameraw = ""
        shXlColid = ""
        shcolid8 = ""
        xlSwName = ""
        currentTy = ""
        shcurrentTy = ""
        shRangetyp = ""
        shColid = ""
        shFXD = ""

        shMultipleCategories = xlImport_MultipleCategoriesPresent(msfg1, False, "±X±")

        'as per the 1.20.07 design, only the gridid+rowselsub refer to this subwindow
        'if we want to refer to others in the same childform, then,     'have to be treated

        If Form1 Is frmSal1 Then
            'all rows would be main subwindowrows
            shSwNameraw = GetCurrentSubwindowName(frmmain.msfg1, rowselmain)
            shFXD = "MAIN_SW"
        ElseIf Form1 Is frmforms Then
            'all rows would be child subwindowrows

            If fromDataEntryMain Then
                ' From data-entry main, the subwindow name is read from row 1 of the KEY_NOTIFY
                ' column. shFXD then stays "".
                shSwNameraw = Trim(msfg1.get_TextMatrix(1, KEY_NOTIFY))
            Else
                shSwNameraw = GetCurrentSubwindowName(frmforms.MSFGform1(gridid), rowselsub)
                If UCase(Trim(frmforms_form_name)) = "FORM3CD" Then
                    shFXD = "3CD_SW"
                Else
                    shFXD = "ITR_SW"
                End If
            End If


        ElseIf Form1 Is frmfbt Then
            If fromDataEntryMain Then
                shSwNameraw = Trim(msfg1.get_TextMatrix(1, KEY_NOTIFY))
            Else
                shSwNameraw = GetCurrentSubwindowName(frmfbt.msfg1, rowselsub)
                shFXD = "FBT_SW"
            End If
        End If

        ' Grids opened from data-entry main keep their switch data on row 1, the others on row 0.
        If fromDataEntryMain = True Then
            shSwitchrow = 1
        Else
            shSwitchrow = 0
        End If

        If InStr(1, msfg1.get_TextMatrix(shSwitchrow, 27), "$%V$%", CompareMethod.Text) > 0 Then
            currentTy = msfg1.get_TextMatrix(shSwitchrow, 27)
            Dim pos As Integer = InStr(1, currentTy, "$%V$%", CompareMethod.Text)

            currentTy = Mid(currentTy, pos + Len("$%V$%"))
            ' The type is the text between the first and last "$%V$%" markers in column 27. For
            ' example, "a$%V$%1252$%V$%b" gives "1252". Without the marker, currentTy stays "" and
            ' Val gives 0.
            currentTy = Mid(currentTy, 1, InStrRev(currentTy, "$%V$%", -1, CompareMethod.Text) - 1)

        End If

        ' Before 2021, shRangetyp stays "", which Val reads as 0.
        If ay_First_part >= 2021 Then
            shRangetyp = "1"
        End If

        ' A workbook passed in by the caller is reused. When opening fails, the sub exits without
        ' a message of its own.
        If Not xlWBtemp Is Nothing Then
            xlWB = xlWBtemp
            xlAp = xlWB.Application
        Else

            'getting the workbook object from the excel file

            If SetXlObjects(ExcelFilePath, xlAp, xlWB, False, False) = False Then Exit Sub

        End If


        'first 2 controls in imporng from excel are opening of sheet and swName

        shWorkSheet = "INTER" 'SHEET NAME

        ' Cell A1 of INTER holds the import marker, F1 the type argument, G1 the colid, and J1 the
        ' GST error marker.
        If XlSheetExists(xlWS1, xlWB, shWorkSheet, True) Then

            shSwname = Trim(xlWS1.Cells(1, 1).value)
            shcurrentTy = getArgColVal(shSwNameraw, Trim(xlWS1.Cells(1, 6).value))
            shColid = Trim(xlWS1.Cells(1, 7).value)

            If GST_Software = 1 Then
                ' A fixed-format grid or an all-child import never enables the GST error-workbook
                ' handling.
                If AllChildTablesImport = False And InStr(1, msfg1.get_TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) = 0 Then
                    If Trim(xlWS1.Cells(1, 10).value) = "$%GSTERROREXCEL$%" Then
                        min = True
                    End If
                End If
            End If
        Else
            ' With no INTER sheet, shSwname is empty, so the marker check below fails with message
            ' 195.
            shSwname = ""          'for old import performance & for code not giving error. It will give err message subsequently 
        End If


        If Form1 Is frmSal1 Then
            strSwName = Form1.sSubtableCaption
        Else
            If InStr(1, msfg1.get_TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) > 0 Then
                strSwName = getSpaceColSpecialStringValues(msfg1.get_TextMatrix(0, 27), "XLFXD", 0)
            Else

                If fromDataEntryMain Then
                    strSwName = remove_imported_sw_identity(msfg1.get_TextMatrix(1, 20)) 'rowsep is 0 for single-entry forms
                Else
                    'rowsep is rowselsub for multiple-entry forms
                    strSwName = remove_imported_sw_identity(msfg1.get_TextMatrix(0, 20))
                End If

                ' Keeps only the text between the first two "±E±" markers. For example,
                ' "x±E±Salary±E±y" gives "Salary".
                strSwName = Mid(strSwName, InStr(1, strSwName, "±E±", CompareMethod.Text) + Len("±E±"))
                strSwName = Mid(strSwName, 1, InStr(1, strSwName, "±E±", CompareMethod.Text) - 1)


            End If

        End If

        ' Anything from the first colon on is dropped, so "Salary:Main" gives "Salary".
        If InStr(1, strSwName, ":", vbBinaryCompare) > 0 Then
            strSwName = Mid(strSwName, 1, InStr(1, strSwName, ":") - 1)
        End If

        ' For all-child-table imports in GST or 92E, the marker and year checks are skipped.
        If GST_Software = 1 And AllChildTablesImport Then
        ElseIf GST_Software = 0 And special_sw_name = "92E" And AllChildTablesImport Then
        Else
            If shSwname = "$WiNsArAlXlImPoRt$" Or shSwname = "$WiNsArAlXlImPoRt2$" Or shSwname = "$WiNsArAlXlImPoRtTALLY$" Or shSwname = "$WiNsArAlXlImPoRtTALLY2A$" Or shSwname = "$WiNsArAlXlImPoRtTALLY2B$" Then

            Else

                MsgWelrezo("195", "", "", "")
                xlAp = Nothing
                xlWB = Nothing
                xlWS1 = Nothing

                Exit Sub

            End If

            ' The first four characters of INTER D1 must equal ay_First_part. For example,
            ' "2021-22" gives 2021.
            If Val(Mid(Trim(xlWS1.Cells(1, 4).value), 1, 4)) <> ay_First_part Then

                Dim msgtype, msgsub As String

                If GST_Software = 1 Then
                    msgtype = "FY"
                    msgsub = "Welrezo GST"
                Else
                    msgtype = "AY"
                    msgsub = "Welrezo CA-ERP"
                End If

                ' An AssYear such as "2022-2023" is shown as "22-23".
                MsgWelrezo("1180", "dest_ay|assfin|software", Mid(AssYear, 3, 2) & "-" & Mid(AssYear, 8, 2) & "|" & msgtype & "|" & msgsub, "")
                xlAp = Nothing
                xlWB = Nothing
                xlWS1 = Nothing
                Exit Sub

            End If
        End If

        ' Val("") is 0, so a missing type or colid on either side counts as 0. A destination below
        ' the source stops with 1407. A destination above it stops with 1408 unless one of the
        ' cases below clears bshowmsg.
        If Val(currentTy) < Val(shcurrentTy) Or Val(shRangetyp) < Val(shColid) Then
            'Source Range lies outside interval as Source range less than Dest Range-sub-subtable is not in source

            MsgWelrezo("1407", "", "", "")
            xlAp = Nothing
            xlWB = Nothing
            xlWS1 = Nothing
            Exit Sub

        ElseIf Val(currentTy) > Val(shcurrentTy) Or Val(shRangetyp) > Val(shColid) Then
            'Source Range lies outside interval as Source range greater than Dest Range-sub-subtable is not in destination
            Dim bshowmsg As Boolean = True

            ' This applies only when the colid difference is the sole mismatch. The first grid row
            ' carrying "±X±" in column 20 decides it. If that row has no "$%COLID$%" in column 27,
            ' the difference is accepted.
            If Not (Val(currentTy) > Val(shcurrentTy)) Then
                If ay_First_part = 2021 Then 'AY 22-23 
                    If Val(shColid) = 0 Then
                        For rw = 0 To msfg1.Rows - 1
                            If InStr(1, msfg1.get_TextMatrix(rw, 20), "±X±", CompareMethod.Text) > 0 Then
                                If InStr(1, msfg1.get_TextMatrix(rw, 27), "$%COLID$%", CompareMethod.Text) = 0 Then
                                    bshowmsg = False
                                End If
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

            If ay_First_part = 2021 Then 'AY 22-23 
                If GST_Software = 1 Then
                    ' For annual GST returns, only these type pairings are let through despite the
                    ' difference.
                    If (Val(currentTy) = 1252 Or Val(currentTy) = 1253) And (Val(shcurrentTy) = 0 Or Val(shcurrentTy) = 1252) Then
                        If UCase(gst_get_monthname_or_annual()) = "ANNUAL" Then
                            bshowmsg = False
                        End If
                    End If
                End If

            End If

            If bshowmsg Then
                ' Tally imports of kinds 2 and 3 are let through when the sheet type is 0 or 1246.
                If ay_First_part = 2021 And (IsTallyImport = 2 Or IsTallyImport = 3) Then 'AY 22-23 
                    If (Val(shcurrentTy) = 0 Or Val(shcurrentTy) = 1246) Then 'IF GREATER THAN FY 20-21 CHECKS AND DIFFERENCE CHECKS DON'T HOLD IMPORT
                        bshowmsg = False
                    End If
                End If
            End If

            If bshowmsg Then
                MsgWelrezo("1408", "", "", "")
                xlAp = Nothing
                xlWB = Nothing
                xlWS1 = Nothing
                Exit Sub
            End If
        Else
            ' min is set only for a GST error workbook that is neither an all-child import nor a
            ' fixed-format grid. If the user answers 6 (vbYes), the import continues with
            ' OverWrite turned off. Any other answer stops it.
            If min = True Then
                If OverWrite Then
                    If MsgWelrezo("2051", "", "", "") = vbYes Then
                        OverWrite = False
                    Else
                        xlAp = Nothing
                        xlWB = Nothing
                        xlWS1 = Nothing
                        Exit Sub
                    End If
                End If
            End If
        End If

        shWorkSheet = ""

        ' Column D of a named sheet carries its colid, unless it holds the fixed-format marker.
        If Trim(xlSheet) <> "" Then

            xlWS1 = xlWB.Worksheets(xlSheet)

            xlSwName = Trim(xlWS1.Cells(1, 1).value)
            shWorkSheet = Trim(xlWS1.Cells(1, 2).value)
            If UCase(Trim(xlWS1.Cells(1, 4).value)) <> "$%XLFXD$%" Then
                shXlColid = Trim(xlWS1.Cells(1, 4).value)
            End If

            If UCase(Trim(xlWS1.Cells(1, 3).value)) = UCase("No Import Allowed") Then
                'this test marks the beginning of the code to prevent excel import in
                'cases where its not possible, viz. 1) swname mismatch 2) data previously there etc

                'shworksheet string, error msg 196, strMsg = "No Import allowed!"
                MsgWelrezo("196", "xlSheetName", shWorkSheet, "")
                xlAp = Nothing
                xlWB = Nothing
                xlWS1 = Nothing
                Exit Sub

            End If

        Else

            ' When no category row is given or there is only one category, the sheet is looked up
            ' by "±X±", then "±AIS±". "±X26AS±" is tried last, and only after 2023.
            If sRow = -1 Or shMultipleCategories = False Then
                If InStr(1, msfg1.get_TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) > 0 Then
                    shWorkSheet = getSpaceColSpecialStringValues(msfg1.get_TextMatrix(0, 27), "XLFXD", 0)
                Else
                    'shworksheetstring, main swrow 11E
                    shWorkSheet = GetXlShName_FirstOrTheOnlyCatInSw(msfg1, "±X±")

                End If

                If shWorkSheet <> "" Then
                    If FindNSetXlSheet(shWorkSheet, xlWB, xlWS1, 1, 2, False) Then
                        xlSwName = Trim(xlWS1.Cells(1, 1).value)
                        'found the swname and coltype excel worksheet,
                        'so premature exit from this function AND generalize while removing else part of this code
                        xlSheetFound = True

                    End If
                End If

                'Inspite of there being multiple categories, a workshet is not present
                'GET FIRST AVAILABLE STRING
                If xlSheetFound = False Then 'any sh category
                    'shworksheetstring, main swrow AIS
                    shWorkSheet = GetXlShName_FirstOrTheOnlyCatInSw(msfg1, "±AIS±")


                    'to find swname-biggest numbered sheet
                    If shWorkSheet <> "" Then
                        If FindNSetXlSheet(shWorkSheet, xlWB, xlWS1, 1, 2, False) Then
                            xlSwName = Trim(xlWS1.Cells(1, 1).value)
                            'found the swname and coltype excel worksheet,
                            'so premature exit from this function AND generalize while removing else part of this code
                            xlSheetFound = True

                        End If
                    End If
                End If

                If xlSheetFound = False Then
                    If ay_First_part > 2023 Then
                        'shworksheetstring, main swrow 26AS
                        shWorkSheet = GetXlShName_FirstOrTheOnlyCatInSw(msfg1, "±X26AS±")
                        'to find swname-biggest numbered sheet
                        If shWorkSheet <> "" Then
                            If FindNSetXlSheet(shWorkSheet, xlWB, xlWS1, 1, 2, False) Then
                                xlSwName = Trim(xlWS1.Cells(1, 1).value)
                                'found the swname and coltype excel worksheet,
                                'so premature exit from this function AND generalize while removing else part of this code
                            End If
                        End If

                    End If
                End If

            Else

                ' With a category row and several categories, the same search order is used for
                ' that row alone.
                shWorkSheet = GetXlShName_GivenCat(msfg1, sRow, "±X±")
                If shWorkSheet <> "" Then
                    If FindNSetXlSheet(shWorkSheet, xlWB, xlWS1, 1, 2, False) Then
                        xlSwName = Trim(xlWS1.Cells(1, 1).value)
                        'found the swname and coltype excel worksheet,
                        'so premature exit from this function AND generalize while removing else part of this code
                        xlSheetFound = True

                    End If
                End If

                If xlSheetFound = False Then

                    shWorkSheet = GetXlShName_GivenCat(msfg1, sRow, "±AIS±")
                    If shWorkSheet <> "" Then
                        If FindNSetXlSheet(shWorkSheet, xlWB, xlWS1, 1, 2, False) Then

                            xlSwName = Trim(xlWS1.Cells(1, 1).value)

                            'found the swname and coltype excel worksheet,
                            'so premature exit from this function AND generalize while removing else part of this code
                            xlSheetFound = True

                        End If
                    End If


                End If

                If xlSheetFound = False Then
                    If ay_First_part > 2023 Then
                        shWorkSheet = GetXlShName_GivenCat(msfg1, sRow, "±X26AS±")
                        If shWorkSheet <> "" Then
                            If FindNSetXlSheet(shWorkSheet, xlWB, xlWS1, 1, 2, False) Then
                                xlSwName = Trim(xlWS1.Cells(1, 1).value)
                            End If
                        End If

                    End If
                End If

            End If
        End If

        'will generally never occur because we have already removed above errors.
        If UCase(Trim(xlSwName)) <> UCase(Trim(shSwNameraw)) Then
            MsgWelrezo("197", "SwNameForMsg", strSwName, "")
            xlAp = Nothing
            xlWB = Nothing
            xlWS1 = Nothing
            Exit Sub
        End If


        If (GST_Software = 1 Or (GST_Software = 0 And (special_sw_name = "92E"))) And AllChildTablesImport = True Then
        Else


            ' sRow = -1 means no category row, so shcolid8 stays "" and the colid check below is
            ' skipped.
            If sRow <> -1 Then
                shcolid8 = Trim(msfg1.get_TextMatrix(sRow, 14))
            End If

            ' The check runs only when both the sheet and the grid row give a colid.
            If Trim(shXlColid) <> "" And Trim(shcolid8) <> "" Then
                If Trim(shcolid8) <> Trim(shXlColid) Then
                    MsgWelrezo("198", "", "", "")
                    xlAp = Nothing
                    xlWB = Nothing
                    xlWS1 = Nothing
                    Exit Sub
                End If
            End If


            If OverWrite Then

                ' The overwrite prompt appears only when the current grid already holds entered
                ' data. An answer of 7 (vbNo) cancels.
                If (inchildwindow = False And dataentered = True) Or (inchildwindow = True And dataenteredinchildgrid = True) Then
                    If MsgWelrezo("199", "xlSheetName", shWorkSheet, "") = vbNo Then
                        xlAp = Nothing
                        xlWB = Nothing
                        xlWS1 = Nothing
                        Exit Sub
                    End If
                End If


            End If

        End If

        ' useoRsGlob is raised only for the import call and is cleared after it and on the error
        ' path.
        useoRsGlob = 1


        ' The flag is set here only when it was clear, and cleared after the import and in
        ' Errproc. This way a frmfbt import never leaves it set.
        If flgExcelImport = 0 And Form1 Is frmfbt Then
            flgExcelImport = 1
        End If

        ' Grids marked "$%XLFXD$%" in row 0 use the fixed-format importer, which takes shFXD and
        ' no progress bar or row range.
        If InStr(1, msfg1.get_TextMatrix(0, 27), "$%XLFXD$%", CompareMethod.Text) > 0 Then
            ImportFromExcel_Fxd(xlAp, xlWB, Form1, msfg1, txtinput, txtdummy, lstsalaryitems, shFXD, shWorkSheet, ErrOcc, fromDataEntryMain Or AllChildTablesImport, obj_tempErrorWB)
        Else
            ImportFromExcel(xlAp, xlWB, Form1, msfg1, Prg1, txtinput, txtdummy, lstsalaryitems, OverWrite, shWorkSheet, xlrw_start, xlrw_end, -1, 0, AllChildTablesImport, ErrOcc, fromDataEntryMain Or AllChildTablesImport, TempGrdGSTN, shformulaRange_reset, obj_tempErrorWB)
        End If


        useoRsGlob = 0
        ' State 1 is adStateOpen, so only an open recordset is closed.
        If oRsGlob.State = 1 Then
            oRsGlob.Close()

        End If
        If flgExcelImport = 1 And Form1 Is frmfbt Then
            flgExcelImport = 0
        End If

        If GST_Software = 1 Then
            If AllChildTablesImport = False Then
                If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(0, 27)), "RECONCILE_TBL", 0))) = "YES" And UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(0, 27)), "RECONCILE_BTN", 0))) = "YES" Then
                    ' Clearing the selection first makes the following assignment a real change of
                    ' index. Choosing "ALL BOOKS" then takes effect even when it was already
                    ' selected.
                    For idx = 0 To frmfbt.cmbreconcile.Items.Count - 1
                        If UCase(Trim(frmfbt.cmbreconcile.Items.Item(idx))) = "ALL BOOKS" Then
                            frmfbt.cmbreconcile.Enabled = False
                            frmfbt.cmbreconcile.SelectedIndex = -1
                            frmfbt.cmbreconcile.Enabled = True
                            frmfbt.cmbreconcile.SelectedIndex = idx
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        ' Every exit releases the three Excel references.
        xlAp = Nothing
        xlWB = Nothing
        xlWS1 = Nothing

        Exit Sub

Errproc:

        useoRsGlob = 0
        If flgExcelImport = 1 And Form1 Is frmfbt Then
            flgExcelImport = 0
        End If

        ' The error is only logged here, with the routine name. ErrOcc is not set on this path.
        modFunction.msglog(Err.Description & Space(10) & "PrepareForXlImport", False, True)

    End Sub

End Module
