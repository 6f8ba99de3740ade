' Builds and maintains grids of imported JSON rows for a form, and checks a generated return
' document against a second one. getjsonimportGrid keeps two parallel comma lists: keys
' "parentIndex-BaseValue" in addedsw and control-array indices in addedgridnum. Each key therefore
' maps to one loaded frmmain.MsfgInter grid, and sort_jsonimportDataGrid walks the same lists to
' sort every registered grid. LoadSwdetails_To_import writes one record's values into consecutive
' columns; when asked to reuse rows, it relies on GetRowTodetails_To_import to find or append a
' matching row, with cell (0,0) holding the comma list of row numbers. SearchRecordsetRlabel looks
' up a label in an ADODB recordset, and GeneratepaperReturn_Summary drives document generation and
' comparison through the shared PaperReturn_Auto state.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.ServiceModel
Imports System.Security.Cryptography
Partial Module modFunction4
    ''' <summary>
    ''' Returns True when a row's label2d equals Rlableval, or when its text before a `LR` marker
    ''' equals it ignoring case; otherwise returns False. An empty recordset makes MoveFirst raise
    ''' an error, which is logged and also yields False.
    ''' </summary>
    Private Function SearchRecordsetRlabel(ByVal Rlableval As String, ByRef Rs_formgst As Recordset) As Boolean
        On Error GoTo LocalError

        ' Find searches forward from the current record, so rewinding first makes the search cover
        ' every row.
        Rs_formgst.MoveFirst()

        ' Single quotes are doubled so a label containing an apostrophe still forms a valid Find
        ' criterion.
        Rs_formgst.Find("label2d='" & Replace(Rlableval, "'", "''") & "'")
        If Rs_formgst.EOF Then
            ' Fallback scan when Find fails: for example, a stored label "Gross`LR`2" is cut to
            ' "GROSS" and matches a Rlableval of "gross".
            Rs_formgst.MoveFirst()
            Dim tmpstring As String
            While Not Rs_formgst.EOF
                tmpstring = UCase(Trim(Rs_formgst.Fields("label2d").Value))

                If InStr(1, tmpstring, "`LR`", CompareMethod.Text) > 0 Then

                    tmpstring = Mid(tmpstring, 1, InStr(1, tmpstring, "`LR`", CompareMethod.Text) - 1)

                    ' Only the part before the first `LR` is compared; labels without the marker
                    ' are passed over in this loop.
                    If tmpstring = UCase(Rlableval) Then
                        Return True
                    End If

                End If

                Rs_formgst.MoveNext()
            End While
        Else
            Return True
        End If
        ' Reaching here means the scan hit EOF without a match, so the function returns its
        ' default False.
        Exit Function
LocalError:
        Dim mstrModName As String
        ' The error text plus the routine name goes to msglog; every routine in this module ends
        ' with the same pattern.
        mstrModName = Err.Description & Space(10) & "SearchRecordsetRlabel"
        msglog(mstrModName, False, True)
    End Function

    ''' <summary>
    ''' Finds or creates the MsfgInter grid for the key parentIndex-BaseValue and returns it through
    ''' linkedgrid. addedsw and addedgridnum are updated in place and must stay in step, so entry n
    ''' of one pairs with entry n of the other. gridtempRwdn is set False only when a new grid is
    ''' created.
    ''' </summary>
    Private Sub getjsonimportGrid(ByRef linkedgrid As AxwingridCAERPV1.Axwingrid, ByRef addedsw As String, ByRef addedgridnum As String, ByVal parentIndex As String, ByVal msfgjsondatarows As winhidegrid, ByVal BaseValue As String,
                               ByRef gridtempRwdn As Boolean)
        On Error GoTo LocalError

        ' InStr of "," within "," is 1, so txtlen starts the search below at the first character.
        Dim txtlen = InStr(1, ",", ",")
        ' Wrapping the list in commas matches the key only as a whole entry: with addedsw ",A-12",
        ' the text ",,A-12," does not contain ",A-1,", so key A-1 is not mistaken for A-12.
        Dim tempstring As String = "," & addedsw & ","
        Dim Addedgrid_Ubound As Integer
        Dim addsw_Ary() As String
        Dim Addedsw_Ubound As Integer
        Dim addedgridnum_Ary() As String
        Dim Addedgridnum_Ubound As Integer
        Dim k As Integer
        txtlen = InStr(txtlen, tempstring, "," & parentIndex & "-" & BaseValue & ",", CompareMethod.Text)
        If txtlen = 0 Then

            ' The new control-array element is loaded one past the current upper bound, so its
            ' index is also the number recorded in addedgridnum.
            Addedgrid_Ubound = frmmain.MsfgInter.UBound() + 1
            Call frmmain.MsfgInter.Load(Addedgrid_Ubound)
            frmmain.MsfgInter(Addedgrid_Ubound).Name = getArrayGridname(frmmain.MsfgInter(Addedgrid_Ubound).Name, Addedgrid_Ubound)
            With frmmain.MsfgInter(Addedgrid_Ubound)
                .Rows = 0
                .Cols = 2
            End With

            ' Both lists gain an entry at the same time, each prefixed with a comma, so they begin
            ' with an empty entry and their positions line up.
            addedsw = addedsw & "," & parentIndex & "-" & BaseValue
            addedgridnum = addedgridnum & "," & Addedgrid_Ubound
            linkedgrid = frmmain.MsfgInter(Addedgrid_Ubound)

            With linkedgrid
                ' The new grid takes the column count of msfgjsondatarows and keeps one cleared
                ' row.
                .Cols = msfgjsondatarows.Cols
                .Rows = 1
                .Clear()
            End With
            gridtempRwdn = False
        Else
            ' Splitting both lists by comma gives arrays in which index k pairs a key with its
            ' grid number.
            addsw_Ary = Split(addedsw, ",")
            If addedsw = "" Then
                Addedsw_Ubound = -1
            Else
                Addedsw_Ubound = UBound(addsw_Ary)
            End If
            addedgridnum_Ary = Split(addedgridnum, ",")
            If addedgridnum = "" Then
                Addedgridnum_Ubound = -1
            Else
                Addedgridnum_Ubound = UBound(addedgridnum_Ary)
            End If

            For k = LBound(addsw_Ary) To Addedsw_Ubound
                If Not addsw_Ary(k) = "" Then
                    ' The comparison ignores case, as the Text-mode InStr check above does. If no
                    ' entry matches, linkedgrid is left as the caller passed it.
                    If UCase(Trim(addsw_Ary(k))) = UCase(Trim(parentIndex) & "-" & BaseValue) Then
                        Addedgrid_Ubound = CShort(addedgridnum_Ary(k))
                        linkedgrid = frmmain.MsfgInter(Addedgrid_Ubound)
                        Exit For
                    End If
                End If
            Next
        End If
        GoTo Proc_Exit
LocalError:
        Dim mstrModName As String
        mstrModName = Err.Description & Space(10) & "getjsonimportGrid"
        msglog(mstrModName, False, True)
Proc_Exit:

    End Sub

    ''' <summary>
    ''' Writes parentIndex and Rsvalarray(1) to Rsvalarray(8) into columns WindowImportstartcol+1 to
    ''' +9 of row Rownum. Rsvalarray(0) is not read, so the array needs at least nine entries.
    ''' Values containing "[" are replaced by the result of get_result_from_formula on
    ''' frmmain.msfg1.
    ''' </summary>
    Private Sub LoadSwdetails_To_import(ByRef msfgjsondatarows As AxwingridCAERPV1.Axwingrid, ByVal WindowImportstartcol As Integer, ByRef Rownum As Integer, ByVal Rsvalarray() As String, ByVal parentIndex As String, Optional ByRef CheckAddedrow As Boolean = False,
                              Optional ByRef ValuStartcol As Integer = -1, Optional ByRef baseval As String = "")
        On Error GoTo LocalError
        Dim tempval_ty As String
        Dim tempRow() As String
        Dim rownum_ary_Ubound As Integer
        ' In reuse mode, cell (0,0) holds the comma list of rows already used for this record, and
        ' work begins at the first row listed.
        If CheckAddedrow = True Then
            tempRow = Split(msfgjsondatarows.get_TextMatrix(0, 0), ",")
            If msfgjsondatarows.get_TextMatrix(0, 0) = "" Then
                rownum_ary_Ubound = -1
            Else
                rownum_ary_Ubound = UBound(tempRow)
            End If
            Rownum = CShort(tempRow(0))
        End If

        tempval_ty = parentIndex
        ' When a cell already differs, GetRowTodetails_To_import either switches Rownum to a
        ' matching listed row or appends a new one. CheckAddedrow is passed as its ByRef
        ' IsexistRow, so appending sets it False; every later column is then written straight into
        ' the new row instead of being searched again.
        If CheckAddedrow = True Then
            If msfgjsondatarows.get_TextMatrix(Rownum, (WindowImportstartcol + 1)) <> tempval_ty Then
                ' Only this first column passes baseval, so only here must a candidate row also
                ' have a column 0 that starts with baseval.
                Call GetRowTodetails_To_import(CheckAddedrow, tempRow, Rownum, msfgjsondatarows, WindowImportstartcol, WindowImportstartcol + 1, tempval_ty, ValuStartcol, rownum_ary_Ubound, baseval)
            End If
        Else
            msfgjsondatarows.set_TextMatrix(Rownum, (WindowImportstartcol + 1), tempval_ty)
        End If

        ' Comparing a String with Nothing is True for an empty string too, so empty values leave
        ' their column untouched.
        If Not Rsvalarray(1) = Nothing Then
            tempval_ty = Rsvalarray(1)

            ' A value with no "[" is written as it stands; any value containing one goes through
            ' the formula evaluator first.
            If InStr(1, tempval_ty, "[") > 0 Then
                tempval_ty = get_result_from_formula(frmmain.msfg1, tempval_ty)
            End If
            If CheckAddedrow = True Then
                ' Same rule as the parentIndex column: an equal value keeps the current row, and a
                ' different one lets GetRowTodetails_To_import pick or create the row for it.
                If msfgjsondatarows.get_TextMatrix(Rownum, (WindowImportstartcol + 2)) <> tempval_ty Then
                    Call GetRowTodetails_To_import(CheckAddedrow, tempRow, Rownum, msfgjsondatarows, WindowImportstartcol, WindowImportstartcol + 2, tempval_ty, ValuStartcol, rownum_ary_Ubound)
                End If
            Else
                msfgjsondatarows.set_TextMatrix(Rownum, (WindowImportstartcol + 2), tempval_ty)
            End If

        End If
        If Not Rsvalarray(2) = Nothing Then
            tempval_ty = Rsvalarray(2)

            If InStr(1, tempval_ty, "[") > 0 Then
                tempval_ty = get_result_from_formula(frmmain.msfg1, tempval_ty)
            End If
            If CheckAddedrow = True Then
                If msfgjsondatarows.get_TextMatrix(Rownum, (WindowImportstartcol + 3)) <> tempval_ty Then
                    Call GetRowTodetails_To_import(CheckAddedrow, tempRow, Rownum, msfgjsondatarows, WindowImportstartcol, WindowImportstartcol + 3, tempval_ty, ValuStartcol, rownum_ary_Ubound)
                End If
            Else
                msfgjsondatarows.set_TextMatrix(Rownum, (WindowImportstartcol + 3), tempval_ty)
            End If

        End If

        If Not Rsvalarray(3) = Nothing Then
            tempval_ty = Rsvalarray(3)

            If InStr(1, tempval_ty, "[") > 0 Then
                tempval_ty = get_result_from_formula(frmmain.msfg1, tempval_ty)
            End If
            If CheckAddedrow = True Then
                If msfgjsondatarows.get_TextMatrix(Rownum, (WindowImportstartcol + 4)) <> tempval_ty Then
                    Call GetRowTodetails_To_import(CheckAddedrow, tempRow, Rownum, msfgjsondatarows, WindowImportstartcol, WindowImportstartcol + 4, tempval_ty, ValuStartcol, rownum_ary_Ubound)
                End If
            Else
                msfgjsondatarows.set_TextMatrix(Rownum, (WindowImportstartcol + 4), tempval_ty)
            End If

        End If
        If Not Rsvalarray(4) = Nothing Then
            tempval_ty = Rsvalarray(4)

            If InStr(1, tempval_ty, "[") > 0 Then
                tempval_ty = get_result_from_formula(frmmain.msfg1, tempval_ty)
            End If
            If CheckAddedrow = True Then
                If msfgjsondatarows.get_TextMatrix(Rownum, (WindowImportstartcol + 5)) <> tempval_ty Then
                    Call GetRowTodetails_To_import(CheckAddedrow, tempRow, Rownum, msfgjsondatarows, WindowImportstartcol, WindowImportstartcol + 5, tempval_ty, ValuStartcol, rownum_ary_Ubound)
                End If
            Else
                msfgjsondatarows.set_TextMatrix(Rownum, (WindowImportstartcol + 5), tempval_ty)
            End If

        End If
        If Not Rsvalarray(5) = Nothing Then
            tempval_ty = Rsvalarray(5)

            If InStr(1, tempval_ty, "[") > 0 Then
                tempval_ty = get_result_from_formula(frmmain.msfg1, tempval_ty)
            End If
            If CheckAddedrow = True Then
                If msfgjsondatarows.get_TextMatrix(Rownum, (WindowImportstartcol + 6)) <> tempval_ty Then
                    Call GetRowTodetails_To_import(CheckAddedrow, tempRow, Rownum, msfgjsondatarows, WindowImportstartcol, WindowImportstartcol + 6, tempval_ty, ValuStartcol, rownum_ary_Ubound)
                End If
            Else
                msfgjsondatarows.set_TextMatrix(Rownum, (WindowImportstartcol + 6), tempval_ty)
            End If

        End If
        If Not Rsvalarray(6) = Nothing Then
            tempval_ty = Rsvalarray(6)

            If InStr(1, tempval_ty, "[") > 0 Then
                tempval_ty = get_result_from_formula(frmmain.msfg1, tempval_ty)
            End If
            If CheckAddedrow = True Then
                If msfgjsondatarows.get_TextMatrix(Rownum, (WindowImportstartcol + 7)) <> tempval_ty Then
                    Call GetRowTodetails_To_import(CheckAddedrow, tempRow, Rownum, msfgjsondatarows, WindowImportstartcol, WindowImportstartcol + 7, tempval_ty, ValuStartcol, rownum_ary_Ubound)
                End If
            Else
                msfgjsondatarows.set_TextMatrix(Rownum, (WindowImportstartcol + 7), tempval_ty)
            End If

        End If
        If Not Rsvalarray(7) = Nothing Then
            tempval_ty = Rsvalarray(7)

            If InStr(1, tempval_ty, "[") > 0 Then
                tempval_ty = get_result_from_formula(frmmain.msfg1, tempval_ty)
            End If
            If CheckAddedrow = True Then
                If msfgjsondatarows.get_TextMatrix(Rownum, (WindowImportstartcol + 8)) <> tempval_ty Then
                    Call GetRowTodetails_To_import(CheckAddedrow, tempRow, Rownum, msfgjsondatarows, WindowImportstartcol, WindowImportstartcol + 8, tempval_ty, ValuStartcol, rownum_ary_Ubound)
                End If
            Else
                msfgjsondatarows.set_TextMatrix(Rownum, (WindowImportstartcol + 8), tempval_ty)
            End If

        End If

        If Not Rsvalarray(8) = Nothing Then
            tempval_ty = Rsvalarray(8)

            If InStr(1, tempval_ty, "[") > 0 Then
                tempval_ty = get_result_from_formula(frmmain.msfg1, tempval_ty)
            End If
            If CheckAddedrow = True Then
                If msfgjsondatarows.get_TextMatrix(Rownum, (WindowImportstartcol + 9)) <> tempval_ty Then
                    Call GetRowTodetails_To_import(CheckAddedrow, tempRow, Rownum, msfgjsondatarows, WindowImportstartcol, WindowImportstartcol + 9, tempval_ty, ValuStartcol, rownum_ary_Ubound)
                End If
            Else
                ' This is the last value column; GetRowTodetails_To_import copies columns from
                ' WindowImportstartcol+10 onward unchanged into any row it appends.
                msfgjsondatarows.set_TextMatrix(Rownum, WindowImportstartcol + 9, tempval_ty)
            End If

        End If

        GoTo Proc_Exit
LocalError:
        Dim mstrModName As String
        mstrModName = Err.Description & Space(10) & "LoadSwdetails_To_import"
        msglog(mstrModName, False, True)
Proc_Exit:

    End Sub

    ''' <summary>
    ''' Sorts msfg_cursw and then each grid registered in addedsw/addedgridnum, always over rows 1
    ''' to Rows-1, so row 0 stays in place. When msfg_cursw is Nothing it is skipped, but the
    ''' registered grids are still sorted.
    ''' </summary>
    Private Sub sort_jsonimportDataGrid(ByRef msfg_cursw As AxwingridCAERPV1.Axwingrid, ByRef addedsw As String,
                                        ByRef addedgridnum As String, ByVal sortstr As String, ByVal sortstart As String)
        On Error GoTo LocalError
        Dim BaseIndex As Integer
        Dim addsw_Ary() As String
        Dim Addedsw_Ubound As Integer
        Dim addedgridnum_Ary() As String
        Dim Addedgridnum_Ubound As Integer
        Dim sort_frm As Integer
        Dim sort_singlecol_gridname As AxwingridCAERPV1.Axwingrid
        Dim sortstart_col As String

        If Not msfg_cursw Is Nothing Then
            sortstart_col = sortstart

            Call Sort_GridData(msfg_cursw, 1, 1, msfg_cursw.Rows - 1, sortstr, sortstart_col)
        End If
        ' An empty list means no extra grids were created, so nothing more is sorted.
        If addedsw = "" Then
        Else
            addsw_Ary = Split(addedsw, ",")
            If addedsw = "" Then
                Addedsw_Ubound = -1
            Else
                Addedsw_Ubound = UBound(addsw_Ary)
            End If
            addedgridnum_Ary = Split(addedgridnum, ",")
            If addedgridnum = "" Then
                Addedgridnum_Ubound = -1
            Else
                Addedgridnum_Ubound = UBound(addedgridnum_Ary)
            End If
            For sort_frm = LBound(addsw_Ary) To Addedsw_Ubound
                ' The empty entry left by the leading comma is skipped; each real entry's position
                ' picks the MsfgInter index from addedgridnum.
                If Not addsw_Ary(sort_frm) = "" Then
                    BaseIndex = CShort(addedgridnum_Ary(sort_frm))
                    ' sortstart_col is reassigned from sortstart before each call, so every grid
                    ' is sorted with the caller's starting value.
                    sortstart_col = sortstart
                    sort_singlecol_gridname = frmmain.MsfgInter(BaseIndex)
                    Call Sort_GridData(sort_singlecol_gridname, 1, 1, frmmain.MsfgInter(BaseIndex).Rows - 1, sortstr, sortstart_col)
                End If
            Next
        End If
        GoTo Proc_Exit
LocalError:
        Dim mstrModName As String
        mstrModName = Err.Description & Space(10) & "sort_jsonimportDataGrid"
        msglog(mstrModName, False, True)
Proc_Exit:

    End Sub

    ''' <summary>
    ''' Picks the row that should receive tempVal in column tempvalcol. A listed row other than
    ''' Rownum is reused when three things hold: its tempvalcol cell equals tempVal; if baseval is
    ''' given, its column 0 starts with baseval ignoring case; and its columns
    ''' WindowImportstartcol+1 to tempvalcol-1 equal those of Rownum. Otherwise a new row is
    ''' appended. Rownum and IsexistRow report the outcome.
    ''' </summary>
    Private Sub GetRowTodetails_To_import(ByRef IsexistRow As Boolean, ByRef rownum_ary() As String, ByRef Rownum As Integer, ByRef msfgjsondatarows As AxwingridCAERPV1.Axwingrid,
                                   WindowImportstartcol As Integer, tempvalcol As Integer, tempVal As String, ValuStartcol As Integer, rownum_ary_Ubound As Integer,
                                   Optional ByVal baseval As String = "")
        Dim retgrid_Index As Integer
        Dim flag_Increset As Boolean
        Dim foundist As Boolean
        Dim chkcol As Integer
        On Error GoTo LocalError
        IsexistRow = False

        ' With rownum_ary_Ubound at -1 the loop does not run, and a new row is always appended.
        For retgrid_Index = LBound(rownum_ary) To rownum_ary_Ubound

            If Not Rownum = CDbl(rownum_ary(retgrid_Index)) Then
                foundist = False

                If Not Trim(baseval) = "" Then
                    If msfgjsondatarows.get_TextMatrix(rownum_ary(retgrid_Index), tempvalcol) = tempVal And InStr(1, msfgjsondatarows.get_TextMatrix(rownum_ary(retgrid_Index), 0), baseval, CompareMethod.Text) = 1 Then
                        foundist = True
                    End If
                Else
                    If msfgjsondatarows.get_TextMatrix(rownum_ary(retgrid_Index), tempvalcol) = tempVal Then
                        foundist = True
                    End If
                End If

                ' Example: cell (0,0) is "1,4", Rownum is 1 and tempVal "Y" is for column +2. Row
                ' 4 is reused only if its column +2 is "Y" and its column +1 equals row 1's column
                ' +1.
                If foundist Then
                    flag_Increset = True
                    For chkcol = WindowImportstartcol + 1 To tempvalcol - 1
                        If Not msfgjsondatarows.get_TextMatrix(rownum_ary(retgrid_Index), chkcol) = msfgjsondatarows.get_TextMatrix(Rownum, chkcol) Then
                            flag_Increset = False
                            Exit For
                        End If
                    Next chkcol
                End If
                ' flag_Increset is still False for candidates that fail foundist, because a True
                ' value ends the loop at once.
                If flag_Increset Then
                    Rownum = CShort(rownum_ary(retgrid_Index))
                    IsexistRow = True
                    Exit For
                End If
            End If

        Next retgrid_Index


        ' The new row copies columns 0 to ValuStartcol-1, columns WindowImportstartcol+10 to the
        ' last column, and the earlier value columns from Rownum. tempvalcol gets tempVal, and the
        ' remaining value columns stay empty for the caller to fill.
        If Not IsexistRow Then
            msfgjsondatarows.Rows = msfgjsondatarows.Rows + 1
            For retgrid_Index = 0 To ValuStartcol - 1
                msfgjsondatarows.set_TextMatrix(msfgjsondatarows.Rows - 1, retgrid_Index, msfgjsondatarows.get_TextMatrix(Rownum, retgrid_Index))
            Next

            For retgrid_Index = (WindowImportstartcol + 10) To (msfgjsondatarows.Cols - 1)
                msfgjsondatarows.set_TextMatrix(msfgjsondatarows.Rows - 1, retgrid_Index, msfgjsondatarows.get_TextMatrix(Rownum, retgrid_Index))
            Next

            For retgrid_Index = WindowImportstartcol + 1 To tempvalcol - 1
                msfgjsondatarows.set_TextMatrix(msfgjsondatarows.Rows - 1, retgrid_Index, msfgjsondatarows.get_TextMatrix(Rownum, retgrid_Index))
            Next retgrid_Index

            msfgjsondatarows.set_TextMatrix(msfgjsondatarows.Rows - 1, tempvalcol, tempVal)
            Rownum = msfgjsondatarows.Rows - 1
            IsexistRow = False
            ' The new row number is appended to the list in cell (0,0) so later searches can reuse
            ' it; with "1,4" and a new row 5, the cell becomes "1,4,5".
            msfgjsondatarows.set_TextMatrix(0, 0, msfgjsondatarows.get_TextMatrix(0, 0) & "," & CStr(Rownum))
            ' Column 2 of the new row is blanked, even if one of the copy loops filled it.
            msfgjsondatarows.set_TextMatrix(msfgjsondatarows.Rows - 1, 2, "")
        End If

        GoTo Proc_Exit
LocalError:
        Dim mstrModName As String
        mstrModName = Err.Description & Space(10) & "GetRowTodetails_To_import"
        msglog(mstrModName, False, True)
Proc_Exit:

    End Sub

    ''' <summary>
    ''' Produces one document from JsonData_file via GeneratePaperRetrunForJSON and a second through
    ''' frmfbt.formGenCommon, then stores both in a fresh report folder. Returns True only when
    ''' FileComparison_MSWord finds the two equal. PaperReturn_Auto and PaperReturn_AutoFileName are
    ''' shared with the generation code and are reset on the normal exits.
    ''' </summary>
    Public Function GeneratepaperReturn_Summary(gstrform As String, JsonData_file As String, Optional ByVal cmdLine As String = "") As Boolean
        On Error GoTo LocalError
        Dim objfso As Scripting.FileSystemObject
        Dim d3_filepath As String
        Dim PaperReturn_filename As String
        Dim FormKitPath As String
        PaperReturn_filename = miscDB_Folder_Path & "\" & "FORJSON.RTF"
        d3_filepath = miscDB_Folder_Path & "\" & "FORFile.RTF"
        Dim ps_rtf As String
        Dim ps_false As String
        Dim password As String
        Dim ps_xml As String


        ps_rtf = "Form" & gstrform & "summary"
        ps_false = JsonData_file
        ' The third argument is a .DAT name built from gstrform and characters 3-4 and 8-9 of
        ' AssYear.
        password = "Form_" & gstrform & "summary_" & VB.Mid(AssYear, 3, 2) & VB.Mid(AssYear, 8, 2) & ".DAT"
        ps_xml = PaperReturn_filename

        ' A False result ends the routine with False before formGenCommon runs.
        If GeneratePaperRetrunForJSON(ps_rtf, ps_false, password, ps_xml, "", False, False, "", "", "", False) = False Then
            PaperReturn_AutoFileName = False
            GeneratepaperReturn_Summary = False
            Exit Function
        End If
        ' PaperReturn_Auto and PaperReturn_AutoFileName are set before formGenCommon runs with
        ' them in place. Deleting any existing d3_filepath first means the file compared later is
        ' not left over from an earlier run.
        PaperReturn_Auto = 1
        PaperReturn_AutoFileName = d3_filepath
        objfso = New Scripting.FileSystemObject
        If objfso.FileExists(PaperReturn_AutoFileName) Then
            DeleteFileNew(PaperReturn_AutoFileName, "GeneratepaperReturn_forReqJsonfile", "")
        End If
        Call frmfbt.formGenCommon(0, "Form" & gstrform & "summary", -1, 0, True)

        ' A value of 3 after formGenCommon is treated as failure: the shared state is cleared and
        ' False is returned.
        If PaperReturn_Auto = 3 Then
            PaperReturn_Auto = 0
            objfso = Nothing
            PaperReturn_AutoFileName = ""
            GeneratepaperReturn_Summary = False
            Exit Function
        End If


        Dim tempgstnnum As String
        ' The identifier used in the folder path comes from txtname(11) with spaces removed when
        ' msfg1 cell (7,24) reads GSTIN, and otherwise from another txtname box.
        If UCase(Trim(frmmain.msfg1.get_TextMatrix(7, 24))) = "GSTIN" Then
            tempgstnnum = Replace(frmmain.txtname(11).Text, " ", "")
        Else
            tempgstnnum = frmmain.txtname(xlFilterNoFill).Text
        End If

        FormKitPath = GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & tempgstnnum & "\" & gst_get_monthname_or_annual() & "\" & gstrform & "\Summary\Report"
        ' The report folder is emptied by deleting and recreating it, so it holds only this run's
        ' two copies.
        If Not objfso.FolderExists(FormKitPath) Then
            CreateFolderRecursive(FormKitPath)

        Else
            Call deleteFolderNew(FormKitPath, "GeneratepaperReturn_Summary")
            CreateFolderRecursive(FormKitPath)
        End If

        ' Both files are copied with a timestamp in their names and then compared. When they
        ' differ, the folder is opened with ShellExecute so the two copies can be inspected, and
        ' False is returned.
        CopyFileNew(d3_filepath, FormKitPath & "\GSTN_FromWelrezo_" & Format(Now, "dd-MMM-yy hh.mm.ss") & ".doc", True, "GeneratepaperReturn_Summary", 0)
        CopyFileNew(PaperReturn_filename, FormKitPath & "\GSTN_FROMWEB_" & Format(Now, "dd-MMM-yy hh.mm.ss") & ".doc", True, "GeneratepaperReturn_Summary", 0)

        If FileComparison_MSWord(d3_filepath, PaperReturn_filename) = False Then
            Call ShellExecute(frmmain.Handle.ToInt32, "Open", FormKitPath, "", "", 1)
            GeneratepaperReturn_Summary = False

        Else
            GeneratepaperReturn_Summary = True
        End If

        PaperReturn_AutoFileName = ""
        PaperReturn_Auto = 0
        objfso = Nothing
        Exit Function
LocalError:
        Dim mstrModName As String
        mstrModName = Err.Description & Space(10) & "GeneratepaperReturn_Summary"
        msglog(mstrModName, False, True)
    End Function
End Module
