' Imports one block of rows from a details grid into the main grid of a form. The block starts at
' the details grid's current row and ends at the first row whose key column differs from the first
' row's key. The key column is the category column when GST_Software is 1 and the source column
' otherwise. Each row names its target in the OP column. A name without "*" is a single field,
' which is found with searchforindex, written through checkAndInputData or GetOrPutStr, and then
' recalculated with processformula. A name with "*" is a sub-table: existing rows may be cleared
' first, then the row's "^"-separated values are joined into tab/CRLF text for PasteExcel_Click.
' Shared flags such as flgExcelImport, useoRsGlob and no_rwcl_chg are raised only around the calls
' that need them and are reset again, also in the error handler.
Option Strict Off
Option Explicit On

Partial Module modFunction2


    ''' <summary>
    ''' Most arguments are ByRef. deleted_subtable_list comes back with "|" plus the block key
    ''' appended for each sub-table cleared. msfg_importedswdetails, when given, records in this run
    ''' what has already been cleared: column 0 holds a category and column 1 holds a sub-table
    ''' name, or "" for the whole category. frm must be a form with the controls read below, because
    ''' every branch reads its members.
    ''' </summary>
    Public Sub ImportSalFromxml(Optional ByRef WindowType As String = "MAIN_SW", Optional ByRef DesignDatastartcol As Integer = 0, Optional ByRef msfg_detailsgrid As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByRef msfg_importedswdetails As winhidegrid = Nothing, Optional ByRef PEimport As Boolean = False, Optional ByRef AlreaySubEntered As Boolean = False, Optional ByRef TempGrdGSTN As Object = Nothing, Optional ByRef gstrform As String = "", Optional ByRef deleted_subtable_list As String = "", Optional ByVal frm As Object = Nothing, Optional ByVal flagP As Boolean = False)

        '23-MAR-2015
        'Code Revised

        On Error GoTo err1
        ' Starts True only when importall is not 13, and is set False when the tracking grid
        ' already holds this category with an empty column 1. When importall is 13 it is not reset
        ' and keeps its value from an earlier row, which is False at first.
        Dim DetailRowsAlreadyImported As Boolean
        Dim NotYetImported As Boolean
        Dim DoDeleteRows As Boolean
        ' Although named as a column, this holds the details-grid row index of the outer loop. The
        ' sub-table branch moves it forward to the last row it consumed.
        Dim DummyDBColumnNo As Integer
        Dim moderr As Byte
        ' These are the default details-grid column positions for the MAIN_SW, ITR_SW and 3CD_SW
        ' layouts. The GST_SW branch recomputes them from DesignDatastartcol.
        Dim CategoryNameColNo As Integer = 2
        Dim Category2ID As Integer = 3 'Category2ID, AMTCOL
        Dim ColNo As Integer = 4
        Dim MappedColNo As Integer = 5
        Dim SourceColNo As Integer = 6
        Dim OPColNo As Integer = 7
        Dim SubtableseqColNo As Integer = 8
        Dim DataColNo As Integer = 9
        Dim NoOfValues As Integer = 10
        Dim OutPutColNo As Integer = 13
        Dim GridDatacolno As Integer = 14  'GridDatacolno, PROC
        ' This is the main-grid column that receives the import marker string. It is 27 by default
        ' and 35 when importall is 11 or 12.
        Dim JSOnStatusNo As Integer
        Dim Window_sw_name As String
        Dim i1 As Integer
        Dim UniqueCat As String
        Dim tmp_ok As Integer
        Dim tempText, tmp_str As String
        Dim tmpColStr As String
        Dim tmp_strset As String
        Dim curr_payment_cat As String
        Dim MainGridName As AxwingridCAERPV1.Axwingrid
        Dim DetailsGrid As AxwingridCAERPV1.Axwingrid
        Dim form As Object
        Dim InputTextBox As System.Windows.Forms.TextBox
        Dim DummyTextBox As System.Windows.Forms.TextBox
        Dim SalaryItemsList As WinListBox
        Dim commoncolno_as_col1() As String
        Dim tmpcolcount, tmpLV, tmpj As Integer
        Dim Others_flg As System.Windows.Forms.ProgressBar
        Dim o_rs As ADODB.Recordset
        Dim dup_resp As Boolean
        Dim SR_Incr_Cols As Integer
        Dim tmpSNo As Integer
        Dim ExcelIncrCol1, ExcelIncrCol2 As Integer
        Dim row1, subRow As Integer
        Dim ArrPerg() As String
        Dim ExcelColIndex As Integer
        Dim Matchcolval As String
        Dim tmplen As Integer
        Dim sbExcelUpload As System.Text.StringBuilder
        Dim ImportdetailsDictnairy As Dictionary(Of Integer, String())
        Dim ImportdetailsDictnairylen As Dictionary(Of Integer, Integer)
        Dim PKChksumCols As Collection
        Dim PKexists As Boolean
        Dim DummyTmpGrdGSTN As String

        PKChksumCols = Nothing
        o_rs = New ADODB.Recordset
        ' -1 means no_rwcl_chg has not yet been saved, so the error handler restores it only after
        ' a real save.
        SR_Incr_Cols = -1
        JSOnStatusNo = 27


        ' Each branch chooses the main grid, the text boxes, the list box, the progress bar and
        ' the details grid that every later step works on.
        If WindowType = "3CD_SW" Then
            MainGridName = frm.msfg_fbt
            form = frm
            InputTextBox = frm.txtinput
            DummyTextBox = frm.txtdummy
            SalaryItemsList = frm.lstsalaryitems
            Others_flg = frm.Prg1

            DetailsGrid = frmmain.Controls("Msfg3cdDet")
        ElseIf WindowType = "ITR_SW" Then
            MainGridName = frm.msfg_fbt
            form = frm
            InputTextBox = frm.txtinput
            DummyTextBox = frm.txtdummy
            SalaryItemsList = frm.lstsalaryitems
            Others_flg = frm.Prg1

            ' Avoidformloadforvarref is 1 only while the frmblankforms grid is fetched and goes
            ' back to 0 straight after. The error handler also clears it, so a failure here does
            ' not leave it at 1.
            Avoidformloadforvarref = 1
            DetailsGrid = frmblankforms.msfgDet
            Avoidformloadforvarref = 0
        ElseIf WindowType = "GST_SW" Then
            MainGridName = frm.msfg_fbt
            form = frm
            InputTextBox = frm.txtinput
            DummyTextBox = frm.txtdummy
            SalaryItemsList = frm.lstsalaryitems
            Others_flg = frm.Progressbar_import

            DetailsGrid = msfg_detailsgrid
            ' With DesignDatastartcol = 10 the columns become: category 11, Category2ID 12, mapped
            ' 14, source 15, OP 16, sequence 17, data 18, values 19. OutPutColNo = -1 turns off
            ' the OutputImport check, and field values are read from column 3.
            CategoryNameColNo = DesignDatastartcol + 1
            Category2ID = DesignDatastartcol + 2
            MappedColNo = DesignDatastartcol + 4
            SourceColNo = DesignDatastartcol + 5
            OPColNo = DesignDatastartcol + 6
            SubtableseqColNo = DesignDatastartcol + 7
            DataColNo = DesignDatastartcol + 8
            NoOfValues = DesignDatastartcol + 9
            OutPutColNo = -1
            GridDatacolno = 3
        Else
            MainGridName = frm.msfg1
            form = frm
            InputTextBox = frm.txtinput
            DummyTextBox = frm.txtdummy
            SalaryItemsList = frm.lstsalaryitems
            Others_flg = frm.Prg1

            Avoidformloadforvarref = 1
            DetailsGrid = frmblankforms.MsfgComputationDet
            Avoidformloadforvarref = 0

        End If
        ' The block to import begins at whichever details row is current when this is called.
        row1 = DetailsGrid.Row

        If GST_Software = 1 Then
            UniqueCat = Trim(UCase(DetailsGrid.TextMatrix(row1, CategoryNameColNo)))
        Else
            UniqueCat = Trim(UCase(DetailsGrid.TextMatrix(row1, SourceColNo)))
        End If


        ' The marker passed to checkAndInputData and PasteExcel_Click, and appended to the status
        ' column, depends on importall. Any value not listed keeps the first marker.
        DummyTmpGrdGSTN = "$%TDSXMLIMPORT$%"
        If importall = 6 Then
            DummyTmpGrdGSTN = "$%PYConvertor$%"
        ElseIf importall = 7 Then
            DummyTmpGrdGSTN = "$%OYConvertor$%"
        ElseIf importall = 1 Then
            DummyTmpGrdGSTN = "$%CYConvertor$%"
        ElseIf importall = 11 Then
            DummyTmpGrdGSTN = "$%JSONIMPORT$%" ' this is for Ay2016-17 and old years
            JSOnStatusNo = 35
        ElseIf importall = 15 Then
            DummyTmpGrdGSTN = "$%CY3CDConvertor$%"
        ElseIf importall = 12 Then
            DummyTmpGrdGSTN = "$%BROWSEANDIMPORT$%" ' this is for Browse & Import previous ITR template
            JSOnStatusNo = 35 ' this is for curr ITR
        ElseIf importall = 13 Then
            DummyTmpGrdGSTN = "$%ImpForm16$%"
        End If


        ' The loop stops at the first row with a different key, so only one contiguous block is
        ' handled. Because the sub-table branch moves DummyDBColumnNo forward, rows it consumed
        ' are not visited again.
        For DummyDBColumnNo = row1 To DetailsGrid.Rows - 1
            If GST_Software = 1 Then
                If UniqueCat <> Trim(UCase(DetailsGrid.TextMatrix(DummyDBColumnNo, CategoryNameColNo))) Then
                    Exit For
                End If
            Else
                If UniqueCat <> Trim(UCase(DetailsGrid.TextMatrix(DummyDBColumnNo, SourceColNo))) Then
                    Exit For
                End If
            End If

            moderr = 0
            tempText = ""
            tmp_str = ""
            ' Rows with a blank OP name are passed over with no effect.
            Window_sw_name = Trim(UCase(DetailsGrid.TextMatrix(DummyDBColumnNo, OPColNo)))
            If Trim(Window_sw_name) <> "" Then
                ' dup_resp is always False for ITR_SW, 3CD_SW and GST_SW. Otherwise it is True
                ' only for categories starting with "1", "2", "5.01.01" or "5.06.01" when
                ' importall is 6, 7, 1 or 15. When True, only the text before the first "|" of the
                ' data column is used, so "100^200|x" gives "100^200"; the value is expected to
                ' contain "|".
                If WindowType = "ITR_SW" Or WindowType = "3CD_SW" Or WindowType = "GST_SW" Then
                    dup_resp = False
                Else
                    ' changed for duplicate item starts here as there may be duplicate categories based on Category2ID and AMTCOL
                    If (Mid(DetailsGrid.TextMatrix(DummyDBColumnNo, CategoryNameColNo), 1, 1) = "2" Or Mid(DetailsGrid.TextMatrix(DummyDBColumnNo, CategoryNameColNo), 1, 1) = "1" Or Mid(DetailsGrid.TextMatrix(DummyDBColumnNo, CategoryNameColNo), 1, 7) = "5.01.01" Or Mid(DetailsGrid.TextMatrix(DummyDBColumnNo, CategoryNameColNo), 1, 7) = "5.06.01") And (importall = 6 Or importall = 7 Or importall = 1 Or importall = 15) Then
                        dup_resp = True
                    Else
                        dup_resp = False
                    End If
                End If
                ExcelColIndex = -1
                ' A name without "*" is a single field in the main grid, and a name with "*" is a
                ' sub-table that is filled by pasting.
                If InStr(1, Window_sw_name, "*") = 0 Then
                    If flagP Then
                        modFunction.msglog("Fixed subtable case occurred for 'P*' case." & Space(10) & "ImportSalFromxml", False, True)
                    End If


                    ' -1 means the field is not in the main grid, and the whole row is then
                    ' skipped.
                    tmp_ok = modFunction.searchforindex(MainGridName, Window_sw_name, 0, 0, False, 1, "")

                    If tmp_ok <> -1 Then

                        If importall <> 11 And importall <> 12 Then
                            If dup_resp = True Then
                                tempText = Mid(DetailsGrid.TextMatrix(DummyDBColumnNo, GridDatacolno), 1, InStr(1, DetailsGrid.TextMatrix(DummyDBColumnNo, GridDatacolno), "|", CompareMethod.Binary) - 1)
                            Else
                                tempText = DetailsGrid.TextMatrix(DummyDBColumnNo, GridDatacolno)
                            End If

                        Else

                            'to multiple columns for input data
                            tmpColStr = Trim(DetailsGrid.TextMatrix(DummyDBColumnNo, 2))
                            If Mid(tmpColStr, 1, 1) = "," Then
                                tmpColStr = Mid(tmpColStr, 2)
                                ' A single entry such as ",5" has no further comma, so tmpColStr
                                ' stays "5" and is used as it is.
                                If InStr(1, tmpColStr, ",") > 0 Then
                                    commoncolno_as_col1 = Split(tmpColStr, ",")
                                    If tmpColStr = "" Then
                                        tmpcolcount = -1
                                    Else
                                        tmpcolcount = UBound(commoncolno_as_col1)
                                    End If
                                    tmp_strset = ""
                                    For tmpj = LBound(commoncolno_as_col1) To tmpcolcount
                                        If Trim(commoncolno_as_col1(tmpj)) <> "" Then
                                            For tmpLV = row1 To DetailsGrid.Rows - 1
                                                If Trim(DetailsGrid.TextMatrix(tmpLV, Val(Trim(commoncolno_as_col1(tmpj))))) <> "" Then


                                                    If Trim(UCase(DetailsGrid.TextMatrix(tmpLV, OPColNo))) = Window_sw_name Then


                                                        tmp_strset = Trim(commoncolno_as_col1(tmpj))
                                                        Exit For
                                                    End If

                                                End If

                                            Next
                                            If Trim(tmp_strset) <> "" Then
                                                tmpColStr = tmp_strset
                                                Exit For
                                            End If
                                        End If
                                    Next


                                    If Trim(tmp_strset) = "" Then

                                        tmpColStr = Mid(tmpColStr, 1, InStr(1, tmpColStr, ",") - 1)

                                    End If
                                End If
                            Else
                                ' Without a leading comma the usual data column is read.
                                tmpColStr = GridDatacolno
                            End If

                            ' tmpColStr is a string and is turned into a column index implicitly,
                            ' which Option Strict Off allows.
                            tempText = DetailsGrid.TextMatrix(DummyDBColumnNo, tmpColStr)

                            DoDeleteRows = False

                            ' importall 13 skips the tracking check and the clearing that follows.
                            If importall <> 13 Then

                                DetailRowsAlreadyImported = True

                                If Not msfg_importedswdetails Is Nothing Then


                                    For i1 = 0 To msfg_importedswdetails.Rows - 1

                                        If UCase(Trim(msfg_importedswdetails.TextMatrix(i1, 0))) = UCase(Trim(DetailsGrid.TextMatrix(DummyDBColumnNo, CategoryNameColNo))) And Trim(msfg_importedswdetails.TextMatrix(i1, 1)) = "" Then


                                            DetailRowsAlreadyImported = False

                                            Exit For

                                        End If


                                    Next


                                End If

                            End If

                            ' The first time a category is met in a run, its earlier sub-window
                            ' data is cleared and the category is recorded. Later rows with the
                            ' same category then find the record and skip this step. PEimport and
                            ' flagP runs never clear and never record.
                            If DetailRowsAlreadyImported = True Then
                                If Not (PEimport = True Or flagP = True) Then

                                    deleted_subtable_list = deleted_subtable_list & "|" & UniqueCat

                                    ' When a sub-window is already open, frmfbt is driven as if by
                                    ' the user: the OK handler runs with called_from_code = 1, the
                                    ' child rows of rowselsub are deleted, the row and column are
                                    ' restored, and key code 122 is sent to the grid.
                                    If AlreaySubEntered = True Then
                                        called_from_code = 1

                                        Call frmfbt.picok_Click(Nothing, New System.EventArgs())

                                        colsel = 1

                                        rowsel = frmfbt.msfg1.Row
                                        tmpSNo = frmfbt.msfg1.Row


                                        If gstrform = "3BCASH" Then 'for fast deletion in excel gstr1
                                            delete_specified_subtable_rows(rowselsub, frmfbt.msfg1)
                                        Else
                                            modFunction.deletechildsubwindow(rowselsub, frmfbt.msfg1)
                                        End If


                                        frmfbt.msfg1.Row = tmpSNo
                                        frmfbt.msfg1.Col = 1
                                        colsel = 1
                                        rowsel = frmfbt.msfg1.Row


                                        proc_stack = proc_stack & ">fd"
                                        Call modFunction.grid_keydown_event(122, 0, frmfbt, frmfbt.msfg1, frmfbt.txtinput)
                                        ' After the sub-window is rebuilt the main grid is taken
                                        ' from frmfbt again and the field row is searched anew,
                                        ' because the earlier tmp_ok referred to the grid as it
                                        ' was before.
                                        MainGridName = frmfbt.msfg_fbt

                                        tmp_ok = modFunction.searchforindex(MainGridName, Window_sw_name, 0, 0, False, 1, "")
                                    End If
                                    If Not msfg_importedswdetails Is Nothing Then


                                        ' The added row has an empty column 1, which is exactly
                                        ' what the check above looks for, so later rows of this
                                        ' category skip the clearing.
                                        msfg_importedswdetails.Rows = msfg_importedswdetails.Rows + 1
                                        msfg_importedswdetails.TextMatrix(msfg_importedswdetails.Rows - 1, 0) = Trim(DetailsGrid.TextMatrix(DummyDBColumnNo, CategoryNameColNo))
                                        msfg_importedswdetails.TextMatrix(msfg_importedswdetails.Rows - 1, 1) = "" 'this is taken "" as in Excel import it should populate data even if data is there in DB
                                    End If
                                End If
                            End If

                        End If

                        ' An empty value skips both the write and the formula recalculation for
                        ' this row.
                        If tempText <> "" Then

                            ' moderr is reset to 0 for each row and becomes 1 only when the output
                            ' column's OutputImport argument is "YES". It is then passed on to
                            ' checkAndInputData.
                            If OutPutColNo <> -1 Then
                                If InStr(1, DetailsGrid.TextMatrix(DummyDBColumnNo, OutPutColNo), "OutputImport", CompareMethod.Text) > 0 Then
                                    If UCase(Trim(ModProcessFormula.getArgColVal("OutputImport", DetailsGrid.TextMatrix(DummyDBColumnNo, OutPutColNo)))) = "YES" Then
                                        moderr = 1
                                    End If
                                End If
                            End If
                            ' When the data column is filled, the row is written twice: first the
                            ' data-column value at the sequence given in the sequence column, then
                            ' the usual data-column value at the position given in the values
                            ' column.
                            If DetailsGrid.TextMatrix(DummyDBColumnNo, DataColNo) <> "" Then
                                tmp_str = DetailsGrid.TextMatrix(DummyDBColumnNo, SubtableseqColNo)
                                tempText = DetailsGrid.TextMatrix(DummyDBColumnNo, DataColNo)

                                ' In a PEimport run no value is written. Instead, the JSONSTATUS
                                ' entry in column 35 of rowselsub is set to "ER", and that row's
                                ' column-8 name is removed from the ";"-separated list in row 2,
                                ' column 44.
                                If PEimport = True Then


                                    frmfbt.msfg1.TextMatrix(rowselsub, 35) = SetSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(rowselsub, 35), "JSONSTATUS", "ER", 0)


                                    ' Takes the text before the first "+" of column 17, so the
                                    ' column is expected to contain a "+".
                                    curr_payment_cat = Mid(frmfbt.msfg1.TextMatrix(rowselsub, 17), 1, InStr(1, frmfbt.msfg1.TextMatrix(rowselsub, 17), "+") - 1)
                                    ' The removal is case-insensitive and takes out only whole
                                    ' entries, so removing "B" turns "A;B;BA" into "A;BA". The
                                    ' next line collapses any double ";" left in the list.
                                    frmfbt.msfg1.TextMatrix(2, 44) = Replace(";" & frmfbt.msfg1.TextMatrix(2, 44) & ";", ";" & frmfbt.msfg1.TextMatrix(rowselsub, 8) & ";", ";", 1, -1, CompareMethod.Text).Trim(";"c)
                                    frmfbt.msfg1.TextMatrix(2, 44) = Replace(frmfbt.msfg1.TextMatrix(2, 44), ";;", ";", 1, -1, CompareMethod.Binary)

                                Else

                                    ' flgExcelImport is 3 only for the duration of this call, and
                                    ' only when importall is 11 or 12. It is set back to 0
                                    ' straight afterwards.
                                    If importall = 11 Or importall = 12 Then
                                        flgExcelImport = 3
                                    End If

                                    ' Val reads the leading number and CInt converts it, so "3abc"
                                    ' gives sequence 3 and a blank or non-numeric sequence gives
                                    ' 0.
                                    checkAndInputData(MainGridName, tempText, tmp_ok, CInt(Val(tmp_str)), InputTextBox, False, WindowType, DummyTmpGrdGSTN, moderr, 0, True, -1, False, "")

                                    flgExcelImport = 0

                                    tmp_str = DetailsGrid.TextMatrix(DummyDBColumnNo, NoOfValues)
                                    tempText = DetailsGrid.TextMatrix(DummyDBColumnNo, GridDatacolno)

                                    ' A values entry like "CHK(4)" becomes "4)" after Mid from
                                    ' position 5, and Val reads it as 4. The value is then stored
                                    ' as checkbox 4 of row tmp_ok through GetOrPutStr, not through
                                    ' checkAndInputData.
                                    If InStr(1, tmp_str, "CHK(") > 0 Then
                                        ModProcessFormula.GetOrPutStr(MainGridName, "CHECKBOX," & Val(Mid(tmp_str, 5)) & "," & tmp_ok & "," & tempText, True, False)
                                        ' The marker is appended only if it is absent, using a
                                        ' case-insensitive search, so importing the same field
                                        ' again does not repeat it.
                                        If InStr(1, MainGridName.TextMatrix(tmp_ok, JSOnStatusNo), DummyTmpGrdGSTN, CompareMethod.Text) = 0 Then
                                            MainGridName.TextMatrix(tmp_ok, JSOnStatusNo) = MainGridName.TextMatrix(tmp_ok, JSOnStatusNo) & DummyTmpGrdGSTN
                                        End If
                                    Else
                                        If importall = 11 Or importall = 12 Then
                                            flgExcelImport = 3
                                        End If

                                        checkAndInputData(MainGridName, tempText, tmp_ok, CInt(Val(tmp_str)), InputTextBox, False, WindowType, DummyTmpGrdGSTN, moderr, 0, True, -1, False, "")

                                        flgExcelImport = 0

                                    End If

                                End If
                            Else
                                ' Without a data column, the sequence column both chooses the
                                ' checkbox case and gives the sequence for the single write.
                                tmp_str = DetailsGrid.TextMatrix(DummyDBColumnNo, SubtableseqColNo)
                                If PEimport = True Then


                                    frmfbt.msfg1.TextMatrix(rowselsub, 35) = SetSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(rowselsub, 35), "JSONSTATUS", "ER", 0)


                                    curr_payment_cat = Mid(frmfbt.msfg1.TextMatrix(rowselsub, 17), 1, InStr(1, frmfbt.msfg1.TextMatrix(rowselsub, 17), "+") - 1)
                                    frmfbt.msfg1.TextMatrix(2, 44) = Replace(";" & frmfbt.msfg1.TextMatrix(2, 44) & ";", ";" & frmfbt.msfg1.TextMatrix(rowselsub, 8) & ";", ";", 1, -1, CompareMethod.Text).Trim(";"c)
                                    frmfbt.msfg1.TextMatrix(2, 44) = Replace(frmfbt.msfg1.TextMatrix(2, 44), ";;", ";", 1, -1, CompareMethod.Binary)
                                Else
                                    If InStr(1, tmp_str, "CHK(") > 0 Then
                                        ModProcessFormula.GetOrPutStr(MainGridName, "CHECKBOX," & Val(Mid(tmp_str, 5)) & "," & tmp_ok & "," & tempText, True, False)
                                        If InStr(1, MainGridName.TextMatrix(tmp_ok, JSOnStatusNo), DummyTmpGrdGSTN, CompareMethod.Text) = 0 Then
                                            MainGridName.TextMatrix(tmp_ok, JSOnStatusNo) = MainGridName.TextMatrix(tmp_ok, JSOnStatusNo) & DummyTmpGrdGSTN
                                        End If
                                    Else
                                        If importall = 11 Or importall = 12 Then
                                            flgExcelImport = 3
                                        End If

                                        checkAndInputData(MainGridName, tempText, tmp_ok, CInt(Val(tmp_str)), InputTextBox, False, WindowType, DummyTmpGrdGSTN, moderr, 0, True, -1, False, "")

                                        flgExcelImport = 0

                                    End If

                                End If
                            End If
                            ' Formulas are recalculated for the field's row after every non-empty
                            ' value, and this includes the PEimport branch, which wrote nothing.
                            Call modFunction.processformula(MainGridName, tmp_ok, False, True, False, False, False, False, "", 0)

                        End If
                    End If
                Else

                    ' Before a sub-table is filled, its old rows may be cleared. This step is
                    ' skipped for importall 13, and for importall 12 unless gstrform is "2".
                    If (Not (importall = 12) And Not (importall = 13)) Or (importall = 12 AndAlso gstrform = "2") Then


                        If importall = 11 Or (importall = 12 AndAlso gstrform = "2") Then
                            DoDeleteRows = False

                            NotYetImported = True

                            If Not msfg_importedswdetails Is Nothing Then


                                For i1 = 0 To msfg_importedswdetails.Rows - 1

                                    ' Matching on both the category and the sub-table name means
                                    ' each pair is cleared at most once per run.
                                    If UCase(Trim(msfg_importedswdetails.TextMatrix(i1, 0))) = UCase(Trim(DetailsGrid.TextMatrix(DummyDBColumnNo, CategoryNameColNo))) And Trim(msfg_importedswdetails.TextMatrix(i1, 1)) = Trim(Window_sw_name) Then


                                        NotYetImported = False

                                        Exit For

                                    End If


                                Next


                            End If

                            If NotYetImported = True Then

                                ' The flag handed to DeleteFlexRowsForExcelImport depends only on
                                ' whether the header cell in row 0, column 27 of frmfbt.msfg_fbt
                                ' holds this marker.
                                If InStr(1, frmfbt.msfg_fbt.TextMatrix(0, 27), "$%DONT_DEL_OTHERS$%", CompareMethod.Text) > 0 Then
                                    DoDeleteRows = True
                                End If

                                ' PEimport and flagP runs neither delete nor record, so their
                                ' sub-table rows are appended to what is already there.
                                If Not PEimport And Not flagP Then

                                    'For excel import when two time import is clicked and we go into sub table window after clicking no at the dialog itself for both time we clicked no
                                    'so refresh not happens in that case for DB table we will delete the rows but for list objects it will not happen to solve this issue we will add the tablename to deletedsubtablelist.
                                    deleted_subtable_list = deleted_subtable_list & "|" & UniqueCat

                                    DeleteFlexRowsForExcelImport(MainGridName, Window_sw_name, False, DoDeleteRows, gstrform)
                                    If Not msfg_importedswdetails Is Nothing Then

                                        msfg_importedswdetails.Rows = msfg_importedswdetails.Rows + 1
                                        msfg_importedswdetails.TextMatrix(msfg_importedswdetails.Rows - 1, 0) = Trim(DetailsGrid.TextMatrix(DummyDBColumnNo, CategoryNameColNo))
                                        msfg_importedswdetails.TextMatrix(msfg_importedswdetails.Rows - 1, 1) = Window_sw_name
                                    End If

                                End If
                            End If
                        Else
                            ' For other import modes, clearing happens only when the
                            ' DeleteAndImport table has a GRID row for this sub-table and key.
                            ' Single quotes are doubled so that names containing an apostrophe
                            ' stay inside the SQL literal.
                            If IsConvertorImport() = False Then

                                o_rs.Open("Select * from DeleteAndImport where category='" & Replace(Trim(Window_sw_name), "'", "''") & "' and ucase(del_type)='GRID' and ucase([Window_SW Name])='" & Replace(UCase(UniqueCat), "'", "''") & "'", filemodule.ConConvrtFormula, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                                If Not o_rs.EOF Then
                                    DeleteFlexRowsForExcelImport(MainGridName, Window_sw_name, False, False, "")
                                End If
                                ' The recordset is closed after each query so the same o_rs can be
                                ' opened again for the next row.
                                o_rs.Close()
                            End If
                        End If

                    End If

                    'insert into flex grid with data available in excel
                    tmp_ok = modFunction.searchforcategory(MainGridName, Window_sw_name, 0, 0, "")
                    ' searchforcategory signals "not found" with 0, not the -1 used by
                    ' searchforindex; in that case no paste happens.
                    If tmp_ok <> 0 Then
                        If DetailsGrid.TextMatrix(DummyDBColumnNo, DataColNo) <> "" Then

                            ' When the data column is filled, building the paste text and the
                            ' sequence list is left to import_listWithcols.
                            import_listWithcols(DummyDBColumnNo, DetailsGrid, Window_sw_name, UniqueCat, dup_resp, tempText, tmp_str)


                        Else

                            ' ExcelIncrCol1 marks the first row of the sub-table block; the
                            ' following matching rows supply the extra columns.
                            ExcelIncrCol1 = DummyDBColumnNo
                            tempText = ""

                            If importall = 11 Or importall = 12 Then
                                ' importall 11 and 12 build the paste text in
                                ' Json_ImportExcelFormatdata from details column 3, with the
                                ' design offset reduced by one.
                                Json_ImportExcelFormatdata(ExcelIncrCol1, tempText, tmp_str, ExcelColIndex, DummyDBColumnNo, UniqueCat, DetailsGrid, 3, DesignDatastartcol - 1, SubtableseqColNo, OPColNo, Window_sw_name, CategoryNameColNo, gstrform)
                            Else
                                sbExcelUpload = New System.Text.StringBuilder

                                ' ArrPerg holds the first row's values split on "^". For "A^B^C"
                                ' tmplen is 2, and for an empty cell tmplen is -1, so both loops
                                ' below do nothing.
                                If dup_resp = True Then
                                    ArrPerg = Split(Mid(DetailsGrid.TextMatrix(DummyDBColumnNo, GridDatacolno), 1, InStr(1, DetailsGrid.TextMatrix(DummyDBColumnNo, GridDatacolno), "|") - 1), "^")
                                    If Mid(DetailsGrid.TextMatrix(DummyDBColumnNo, GridDatacolno), 1, InStr(1, DetailsGrid.TextMatrix(DummyDBColumnNo, GridDatacolno), "|") - 1) = "" Then
                                        tmplen = -1
                                    Else
                                        tmplen = UBound(ArrPerg)
                                    End If
                                Else
                                    ArrPerg = Split(DetailsGrid.TextMatrix(DummyDBColumnNo, GridDatacolno), "^")
                                    If DetailsGrid.TextMatrix(DummyDBColumnNo, GridDatacolno) = "" Then
                                        tmplen = -1
                                    Else
                                        tmplen = UBound(ArrPerg)
                                    End If
                                End If

                                ' Both dictionaries are keyed by details row: one holds that row's
                                ' split values, the other holds their upper bound, or -1 for an
                                ' empty cell.
                                ImportdetailsDictnairy = New Dictionary(Of Integer, String())
                                ImportdetailsDictnairylen = New Dictionary(Of Integer, Integer)

                                ' This defaults to the grid's row count, so when every later row
                                ' matches, the block runs to the last row.
                                ExcelIncrCol2 = DetailsGrid.Rows

                                ' This loop does real work only once. At the first non-empty value
                                ' it gathers the block of following rows and then exits. A
                                ' following row belongs to the block while its OP column, trimmed
                                ' and uppercased, equals the sub-table name and its key column,
                                ' uppercased, equals UniqueCat. tmp_str collects the block's
                                ' sequence values joined by "^", for example "1" then "1^2^3".
                                For i1 = LBound(ArrPerg) To tmplen

                                    If ArrPerg(i1) <> "" Then
                                        tmp_str = DetailsGrid.TextMatrix(ExcelIncrCol1, SubtableseqColNo)
                                        'For Multiple subentries we need to append each subentry one by one and when next sub entry comes we will trim so change added here
                                        For subRow = ExcelIncrCol1 + 1 To DetailsGrid.Rows - 1

                                            PKexists = False

                                            If GST_Software = 1 Then
                                                If UCase(Trim(DetailsGrid.TextMatrix(subRow, OPColNo))) = Window_sw_name AndAlso UCase(Trim(DetailsGrid.TextMatrix(subRow, CategoryNameColNo))) = UniqueCat Then
                                                    PKexists = True
                                                End If
                                            Else
                                                If UCase(Trim(DetailsGrid.TextMatrix(subRow, OPColNo))) = Window_sw_name AndAlso UCase(Trim(DetailsGrid.TextMatrix(subRow, SourceColNo))) = UniqueCat Then
                                                    PKexists = True
                                                End If
                                            End If

                                            If PKexists = True Then
                                                If dup_resp = True Then

                                                    Matchcolval = DetailsGrid.TextMatrix(subRow, GridDatacolno)
                                                    ImportdetailsDictnairy(subRow) = Split(Mid(Matchcolval, 1, InStr(1, Matchcolval, "|") - 1), "^")
                                                    If Mid(Matchcolval, 1, InStr(1, Matchcolval, "|") - 1) = "" Then
                                                        ImportdetailsDictnairylen(subRow) = -1
                                                    Else
                                                        ImportdetailsDictnairylen(subRow) = UBound(ImportdetailsDictnairy(subRow))
                                                    End If
                                                Else

                                                    ImportdetailsDictnairy(subRow) = Split(DetailsGrid.TextMatrix(subRow, GridDatacolno), "^")

                                                    If DetailsGrid.TextMatrix(subRow, GridDatacolno) = "" Then
                                                        ImportdetailsDictnairylen(subRow) = -1
                                                    Else
                                                        ImportdetailsDictnairylen(subRow) = UBound(ImportdetailsDictnairy(subRow))
                                                    End If
                                                End If
                                            Else
                                                ExcelIncrCol2 = subRow
                                                Exit For
                                            End If

                                            tmp_str = tmp_str & "^" & DetailsGrid.TextMatrix(subRow, SubtableseqColNo)

                                        Next
                                        Exit For
                                    End If

                                Next

                                ' Each non-empty first-row value starts a line: the value, a tab,
                                ' then the value at the same index from each following row, each
                                ' followed by a tab. Lines are joined by CRLF. With first row
                                ' "A^B" and next row "1^2" this gives "A\t1\t" CRLF "B\t2\t".
                                ' Following rows need at least as many values as the first row.
                                For i1 = LBound(ArrPerg) To tmplen

                                    If ArrPerg(i1) <> "" Then

                                        ' No line break is added before the first line, so the
                                        ' text does not start with an empty line.
                                        If sbExcelUpload.ToString = "" Then
                                            sbExcelUpload.Append(ArrPerg(i1) & vbTab)
                                        Else
                                            sbExcelUpload.Append(vbCrLf & ArrPerg(i1) & vbTab)
                                        End If

                                        For subRow = ExcelIncrCol1 + 1 To ExcelIncrCol2 - 1

                                            ' A following row with an empty cell still adds a tab,
                                            ' so its column keeps its place.
                                            If ImportdetailsDictnairylen(subRow) = -1 Then
                                                sbExcelUpload.Append(vbTab)
                                            Else
                                                sbExcelUpload.Append(ImportdetailsDictnairy(subRow)(i1) & vbTab)
                                            End If

                                            ' The outer loop resumes after the block. This happens
                                            ' only when at least one first-row value was
                                            ' non-empty; otherwise the following rows are visited
                                            ' again one by one.
                                            DummyDBColumnNo = subRow
                                        Next
                                    End If
                                Next

                                tempText = sbExcelUpload.ToString

                            End If

                        End If
                        rowsel = tmp_ok
                        colsel = 1
                        ' no_rwcl_chg is saved, held at 1 while the grid column is set, and then
                        ' restored. The saved copy also lets the error handler restore it.
                        SR_Incr_Cols = no_rwcl_chg
                        no_rwcl_chg = 1
                        MainGridName.Col = colsel
                        no_rwcl_chg = SR_Incr_Cols

                        If GST_Software = 1 Then

                            ' For GST PEimport or flagP runs, the key columns are fetched once and
                            ' kept across rows. They are fetched again only when item 2 of the
                            ' collection no longer equals column 14 of the target row.
                            If PEimport = True Or flagP = True Then
                                If PKChksumCols Is Nothing Then
                                    PKChksumCols = New Collection
                                End If

                                If PKChksumCols.Count = 0 Then
                                    Get_PKChksumCols(MainGridName, PKChksumCols, MainGridName.TextMatrix(rowsel, 14), DetailsGrid, PEimport, flagP)
                                Else
                                    If PKChksumCols(2) <> MainGridName.TextMatrix(rowsel, 14) Then
                                        PKChksumCols = Nothing
                                        PKChksumCols = New Collection
                                        Get_PKChksumCols(MainGridName, PKChksumCols, MainGridName.TextMatrix(rowsel, 14), DetailsGrid, PEimport, flagP)
                                    End If
                                End If
                            End If
                        End If


                        If importall = 11 Or importall = 12 Then
                            flgExcelImport = 3
                        End If
                        ' useoRsGlob is 1 only during the paste. oRsGlob is closed afterwards when
                        ' its State is 1, meaning open.
                        useoRsGlob = 1

                        ' A CRLF is added so the last line of the text also ends with a line
                        ' break.
                        Call PasteExcel_Click(tempText & vbCrLf, DummyTmpGrdGSTN, form, MainGridName, InputTextBox, DummyTextBox, SalaryItemsList, Others_flg, Nothing, tmp_str, "", False, ExcelColIndex, PEimport, PKChksumCols, 0, False, TempGrdGSTN, -1, Nothing, "", -1, flagP, gstrform)
                        useoRsGlob = 0
                        If oRsGlob.State = 1 Then
                            oRsGlob.Close()
                        End If
                        flgExcelImport = 0

                    End If
                End If
            End If

        Next
        ' The local recordset and key collection are released when the whole block has been
        ' imported.
        o_rs = Nothing
        PKChksumCols = Nothing

        Exit Sub
' Any error ends the import at the current row, and values already written stay. The handler
' resets the shared flags, restores no_rwcl_chg if it was saved, logs the message, and closes
' o_rs. Then the method returns normally.
err1:
        flgExcelImport = 0
        useoRsGlob = 0

        If SR_Incr_Cols <> -1 Then
            no_rwcl_chg = SR_Incr_Cols
        End If
        modFunction.msglog(Err.Description & Space(10) & "ImportSalFromxml", False, True)
        Avoidformloadforvarref = 0

        close_recordsetcommon(o_rs, 0, 0, True)

    End Sub


End Module
