' Maps imported JSON data rows onto import grids using a mapping table read from the database
' table named by tablenamestr. Each row of msfgjsondatarows holds a path in column 0, a label in
' column 1, a count of value columns in column 2 and values from column 3 on. A row is matched to
' msfgxml by path, or taken directly on the GST3BIMPORTTABLEFROMWEB path, and the label finds a
' mapping record whose GR value picks the target grid. Each target and base value pair gets one
' grid row per matched xml row, and the values are written into it, converted through any code
' formula. In PE import mode, AT rows are first copied beside their PK row, and PK counts are
' checked per error-report group, setting PK_Error on a mismatch.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Module modFunction4

    ''' <summary>
    ''' Results come back through the ByRef arguments: msfg_cursw may be created here, and PK_Error
    ''' and ErrorInImport report failures. msfgjsondatarows gains rows and columns in place.
    ''' </summary>
    Private Sub load_importData_From_FormGST(ByVal WindowImportstartcol As Integer, ByRef msfgjsondatarows As winhidegrid, ByRef msfgxml As AxwingridCAERPV1.Axwingrid, ByVal parentIndex As String, ByVal tablenamestr As String, Optional ByRef linkedImport_sw As String = "", Optional ByRef linkedImport_swArry As String = "", Optional ByRef msfg_cursw As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByVal PEimport As Boolean = False, Optional ByRef PK_Error As Boolean = False, Optional ByVal calledfrom As String = "", Optional ByVal dat_filename As String = "", Optional ByRef ErrorInImport As Boolean = False, Optional ByVal flagP As Boolean = False)

        ' Any runtime error jumps to ErrPart, which logs it and sets ErrorInImport. The early Exit
        ' Sub paths do their own cleanup and skip ErrPart.
        On Error GoTo ErrPart
        Dim filter, labelcol, pathcol, ConFormula, refcol, Itemc1, StaticCol As Integer
        Dim pathval, labelstr, labelvalue, refval, RowReltPath, SWindowName, curpath As String
        Dim Formulaval As String = ""
        Dim Rowseq, col, tempind, IndexNext, lastcol, slnocol1, swindex1, k, sw_colno1, Column As Integer
        Dim Found, sw, swExist, newsw, newrowfound, Fv20, SWIndexfound, New_logic_Swexist As Boolean
        Dim A, source, TagPath, TagPath1, qry, sw_listname, BaselastRowSW, delim, pkpath As String
        Dim sw_row, sw_col, InternalBaseRow1, InternalBaseRow1Li, SwTotalRows, k1, filterrow As Integer

        Dim newsw1 As AxwingridCAERPV1.Axwingrid = Nothing
        Dim RowSW_tot_list_items As String = ""
        Dim new_lbl As String = ""
        Dim RowRefval, existing_pk_path, parentPath As String
        Dim RsCod As ADODB.Recordset
        Dim Loopcnt, acol, tot_loopcnt As Integer
        ' Being Bytes, these counts raise an overflow past 255, which ends in ErrPart.
        Dim pkcount, pk_loopcnt As Byte
        Dim C1, C2, s_str1 As String
        Dim conCod As New Connection
        Dim PE_Item_AllowedVal As String

        Dim inter1, inter2, Swindexcol, listitemcol, subwincol, col_Row, slnocol2, ColSWInv As Integer
        Dim BaseSWIndex As Integer
        Dim BaseSW1, BaseSW2 As AxwingridCAERPV1.Axwingrid
        Dim BaseRowSW As winhidegrid = Nothing
        ' Last base value, used to skip set_baseval_fromtxt while paths keep the same prefix.
        Dim prevRowrefval As String = ""
        Dim BaseSWIndexExist, BaseSWGridExist, BaseColExist, check_formcode, DisableDelimAdd As Boolean

        ' Collects paths, separated by "|", that set_baseval_fromtxt could not resolve. They are
        ' logged once at the end.
        Dim tmp_str As String = ""

        Dim rsflatfile As ADODB.Recordset

        Dim i, j, temp As Integer
        Dim temp_sw1, temp_sw2, baserow1, k2 As Integer
        Dim temp_chkval, sw_pathval, flatfile_pathval, labelcodesw As String
        Dim NotFound_temp_sw, RsflatfileEmpty, baseval_found As Boolean

        ' RowSW keeps the target row index across value columns, so later columns of the same pair
        ' write into the row that was added first.
        Dim Rownum, RowSW As Integer
        Dim pencode As String
        Dim newsw_unique As Boolean
        Dim gr_str, gc_str As String
        Dim slnostartcol, slnoendcol As Integer
        Dim dict As Dictionary(Of String, Object)
        Dim pkvalue As String
        Dim cnt_pk, RowSW_tot_list_items1 As Integer

        ' jsdt is cleared on the normal exit, on the final PK-count failure and in ErrPart.
        loadjsondataDict(msfgjsondatarows)
        Dim RsImportTable As ADODB.Recordset
        Dim flgDelimAdd As Boolean

        ' On the web path these columns stay 0 and msfgxml is not scanned. Each later msfgxml read
        ' on that path sits behind a calledfrom or PEimport check.
        If calledfrom <> "GST3BIMPORTTABLEFROMWEB" Then

            pathcol = getcolnum("PATH", msfgxml, 0, "", False)
            labelcol = getcolnum("labels", msfgxml, 0, "", False)
            ConFormula = getcolnum("ConFormula", msfgxml, 0, "", False)
            refcol = getcolnum("Ref", msfgxml, 0, "", False)
            Itemc1 = getcolnum("Item", msfgxml, 0, "", False)
            StaticCol = getcolnum("Static", msfgxml, 0, "", False)
        End If
        ' Only mapping records with a non-empty gr are loaded, since GR picks the target grid for
        ' every value.
        qry = "Select * from [" & tablenamestr & "]"
        qry = qry & " where (gr Is Not Null AND gr <> '') "
        RsImportTable = New Recordset

        ' Here the table is read from an Others_ database in dbmain instead of ConOtherAY. Its
        ' name joins the parts of AssYear at position 3 (two characters) and position 8 onward,
        ' each reduced by one. The delim variable only holds that path.
        If UCase(Trim(calledfrom)) = "IMPORT_GSTR9C_DATA_FROM_PY_JSON" Then
            delim = curdir1 & "\dbmain\Others_" & CStr(CDbl(Mid(AssYear, 3, 2)) - 1) & CStr(CDbl(Mid(AssYear, 8)) - 1) & ".mdb"
            OpenCon_ReadonlyMdb(conCod, delim, False, True, -1, False, False, 0)
            RsImportTable.Open(qry, conCod, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
        Else
            RsImportTable.Open(qry, ConOtherAY, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
        End If

        ' An empty mapping table empties the data grid and returns without setting ErrorInImport.
        ' The callers then see zero rows.
        If RsImportTable.EOF = True Then
            If ay_First_part >= 2024 Then
                SpecialErrorMsgLog("load_importData_From_FormGST  If Rs_formgst.EOF = True Then  ", "load_importData_From_FormGST2", "calledfrom=" & calledfrom & ",tablenamestr=" & tablenamestr, Nothing, True, False, False, False, -1)
            End If
            RsImportTable.Close()
            msfgjsondatarows.Rows = 0
            RsImportTable = Nothing
            If conCod.State = 1 Then conCod.Close()
            conCod = Nothing
            Exit Sub
        End If

        ' This PE pre-pass uses Itemc1 as the msfgxml Item column before it is reassigned to a
        ' target-grid column below.
        If PEimport = True Then
            For Loopcnt = 0 To msfgxml.Rows - 1
                labelvalue = msfgxml.TextMatrix(Loopcnt, Itemc1)
                pkpath = ""
                If VB.InStr(1, Trim(msfgxml.TextMatrix(Loopcnt, refcol)), "/AT/", 1) > 0 Then
                    parentPath = msfgxml.TextMatrix(Loopcnt, pathcol)
                    RowRefval = msfgxml.TextMatrix(Loopcnt, StaticCol)
                    ' Keeps the path up to and including its last "\<{>\". For "X\<{>\Y", InStrRev
                    ' gives 2, plus 4 is 6, so the result is "X\<{>\". With no marker, InStrRev is
                    ' 0 and the first four characters are kept.
                    existing_pk_path = VB.Mid(parentPath, 1, VB.InStrRev(parentPath, "\<{>\") + (Len("\<{>\") - 1))
                    ' The search goes back, then forward, for a PK row sharing that prefix. Each
                    ' direction stops at the first row outside the prefix, so it assumes rows of
                    ' one group are adjacent.
                    For Rownum = Loopcnt - 1 To 0 Step -1
                        source = VB.Trim(msfgxml.TextMatrix(Rownum, pathcol))
                        If VB.InStr(1, source, existing_pk_path, 1) > 0 Then
                            If VB.InStr(1, Trim(msfgxml.TextMatrix(Rownum, refcol)), "/PK/", 1) > 0 Then
                                pkpath = source
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                    If Trim(pkpath) = "" Then
                        For Rownum = Loopcnt + 1 To msfgxml.Rows - 1
                            source = VB.Trim(msfgxml.TextMatrix(Rownum, pathcol))
                            If VB.InStr(1, source, existing_pk_path, 1) > 0 Then
                                If VB.InStr(1, Trim(msfgxml.TextMatrix(Rownum, refcol)), "/PK/", 1) > 0 Then
                                    pkpath = source
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If
                        Next
                    End If
                    If Trim(pkpath) <> "" Then
                        ' Only the first data row with the PK path gets a copy inserted directly
                        ' below it. The copy takes the AT path and item, the same column count,
                        ' and the Static value wherever the PK row has a value.
                        For i = 0 To msfgjsondatarows.Rows - 1
                            If UCase(Trim(msfgjsondatarows.TextMatrix(i, 0))) = UCase(Trim(pkpath)) Then
                                msfgjsondatarows.AddItem("", i + 1)
                                msfgjsondatarows.TextMatrix(i + 1, 0) = parentPath
                                msfgjsondatarows.TextMatrix(i + 1, 1) = labelvalue
                                msfgjsondatarows.TextMatrix(i + 1, 2) = msfgjsondatarows.TextMatrix(i, 2)
                                For acol = 3 To msfgjsondatarows.Cols - 1
                                    If Trim(msfgjsondatarows.TextMatrix(i, acol)) <> "" Then
                                        msfgjsondatarows.TextMatrix(i + 1, acol) = RowRefval
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        End If

        ' Adds twelve spare columns. The last three are the item, label and conversion-formula
        ' columns, set up just below relative to WindowImportstartcol.
        msfgjsondatarows.Cols = msfgjsondatarows.Cols + 10
        msfgjsondatarows.Cols = msfgjsondatarows.Cols + 2

        Itemc1 = WindowImportstartcol + 10
        ColSWInv = WindowImportstartcol + 11
        Column = WindowImportstartcol + 12
        ' check_formcode and BaseRowSW get values only through this call. Otherwise they stay
        ' False and Nothing. A True result is treated as a form mismatch.
        If ay_First_part >= 2022 Then
            If PEimport = False Then
                If decide_New_or_Old_Logic_for_Import(dat_filename, BaseRowSW, check_formcode) = True Then
                    ' Takes the form code between "GSTR" and the next underscore. For
                    ' "XGSTR3B_a.dat", k1 is 6 and "_" is at 8, so k is 2 and the message gets
                    ' "3B".
                    k1 = VB.InStr(1, dat_filename, "GSTR", 1) + 4
                    k = VB.InStr(k1, dat_filename, "_", 0) - k1
                    MsgWelrezo("2554", "Form", VB.Mid(dat_filename, k1, k), "")
                    ErrorInImport = True
                    Call close_adodbconnection_common(conCod, True)
                    Call close_recordsetcommon(RsImportTable, 0, 0, True)
                    Exit Sub
                End If
            End If
        End If

        i = 0
        Do Until i > msfgjsondatarows.Rows - 1

            IncrmtProgressBar(frmfbt.Progressbar_import, 1, Nothing)

            ' In PE mode, rows under <{>\<ERROR_REPORT>\ are grouped by base value. When the value
            ' changes, the PK rows counted for the old group must equal the PK count from msfgxml,
            ' or the import stops with PK_Error. pencode holds the previous group's value.
            If PEimport Then
                curpath = UCase(Trim(msfgjsondatarows.TextMatrix(i, 0)))
                If VB.InStr(1, curpath, "<{>\<ERROR_REPORT>\", 1) = 1 Then
                    pencode = new_lbl
                    new_lbl = getBaseValOfGstTagPath(curpath)
                    If Trim(new_lbl) <> "" Then
                        ' When the previous value is empty, as for the first group, pkcount is
                        ' loaded with no comparison and pk_loopcnt is not reset.
                        If Trim(pencode) <> "" Then
                            If new_lbl <> pencode Then
                                If pkcount <> pk_loopcnt Then
                                    PK_Error = True
                                    RsImportTable.Close()
                                    RsImportTable = Nothing
                                    If conCod.State = 1 Then conCod.Close()
                                    conCod = Nothing
                                    Exit Sub
                                Else
                                    pkcount = GetPKcountfromxmlxlsx(new_lbl, msfgxml, refcol, pathcol)
                                    pk_loopcnt = 0
                                End If
                            End If
                        Else
                            pkcount = GetPKcountfromxmlxlsx(new_lbl, msfgxml, refcol, pathcol)
                        End If
                    End If
                End If

            End If
            ' Rows with an empty label column carry no value and are skipped. Rows inserted by the
            ' pre-pass have it filled.
            If msfgjsondatarows.TextMatrix(i, 1) <> "" Then
                curpath = Trim(UCase(msfgjsondatarows.TextMatrix(i, 0)))
                sw = False
                New_logic_Swexist = False
                RowRefval = ""
                ' The web path runs the inner loop once with the match forced. Otherwise every
                ' msfgxml row from 1 on is compared by path.
                If calledfrom = "GST3BIMPORTTABLEFROMWEB" Then
                    filterrow = 1
                Else
                    filterrow = msfgxml.Rows - 1
                End If
                For Loopcnt = 1 To filterrow
                    swExist = False
                    If calledfrom = "GST3BIMPORTTABLEFROMWEB" Then
                        swExist = True
                    Else
                        If curpath = Trim(UCase(msfgxml.TextMatrix(Loopcnt, pathcol))) Then
                            swExist = True
                        End If
                    End If

                    If swExist Then
                        Found = False
                        sw = True
                        ' When the path starts with the previous base value, that value is reused.
                        ' Otherwise set_baseval_fromtxt is tried first, and on failure the path is
                        ' recorded and the base value comes from the path itself.
                        If check_formcode Then
                            If prevRowrefval = "" Or Not VB.InStr(1, curpath, prevRowrefval, 1) = 1 Then
                                If set_baseval_fromtxt(BaseRowSW, curpath, prevRowrefval, RowRefval) = False Then
                                    tmp_str = tmp_str & curpath & "|"
                                    RowRefval = getBaseValOfGstTagPath(curpath)
                                End If
                            Else
                                RowRefval = prevRowrefval
                            End If
                        Else
                            RowRefval = getBaseValOfGstTagPath(curpath)
                        End If

                        ' The msfgxml label is the key searched in the mapping table. A blank
                        ' label matches the path but leads to no lookup.
                        If calledfrom <> "GST3BIMPORTTABLEFROMWEB" Then
                            New_logic_Swexist = True
                            Formulaval = msfgxml.TextMatrix(Loopcnt, labelcol)
                            If Trim(Formulaval) = "" Then
                                sw = False
                            End If
                        End If
                        If sw Then
                            If calledfrom = "GST3BIMPORTTABLEFROMWEB" Then
                                ' The web lookup starts at the first record and matches
                                ' Web_col_row against the path. Its label2d supplies the label
                                ' written into the target row.
                                RsImportTable.MoveFirst()
                                RsImportTable.Find("Web_col_row='" & curpath & "'")
                                If RsImportTable.EOF = False Then
                                    Formulaval = RsImportTable.Fields("label2d").Value
                                    Found = True
                                End If
                            Else
                                Found = SearchRecordsetRlabel(Formulaval, RsImportTable)
                            End If
                            If Found Then
                                If IsDBNull(RsImportTable.Fields("GR").Value) = False Then

                                    gr_str = ""
                                    ' Last value column. A count of 4 in column 2 gives 3 + 4 - 1
                                    ' = 6, so columns 3 to 6 are handled.
                                    inter2 = 3 + CDbl(msfgjsondatarows.TextMatrix(i, 2)) - 1
                                    ' Counts PK paths actually mapped in the current error-report
                                    ' group, for the group-change and final checks.
                                    If PEimport Then
                                        If VB.InStr(1, Trim(UCase(curpath)), "<{>\<ERROR_REPORT>\", 1) = 1 Then
                                            If InStr(1, Trim(msfgxml.TextMatrix(Loopcnt, refcol)), "/PK/", 1) > 0 Then
                                                pk_loopcnt = pk_loopcnt + 1
                                            End If
                                        End If
                                    End If

                                    ' The slot order is what LoadSwdetails_To_import receives.
                                    ' Null fields stay Nothing.
                                    Dim confColList(10) As String

                                    confColList(0) = Nothing
                                    confColList(1) = Nothing
                                    confColList(2) = Nothing
                                    confColList(3) = Nothing
                                    confColList(4) = Nothing
                                    confColList(5) = Nothing
                                    confColList(6) = Nothing
                                    confColList(7) = Nothing
                                    confColList(8) = Nothing
                                    confColList(9) = Nothing

                                    If IsDBNull(RsImportTable.Fields("GR").Value) = False Then : confColList(0) = RsImportTable.Fields("GR").Value : End If
                                    If IsDBNull(RsImportTable.Fields("GC").Value) = False Then : confColList(1) = RsImportTable.Fields("GC").Value : End If
                                    If IsDBNull(RsImportTable.Fields("windowname").Value) = False Then : confColList(2) = RsImportTable.Fields("windowname").Value : End If
                                    If IsDBNull(RsImportTable.Fields("ListItem").Value) = False Then : confColList(3) = RsImportTable.Fields("ListItem").Value : End If
                                    If IsDBNull(RsImportTable.Fields("subwindow").Value) = False Then : confColList(4) = RsImportTable.Fields("subwindow").Value : End If
                                    If IsDBNull(RsImportTable.Fields("Sw_Index").Value) = False Then : confColList(5) = RsImportTable.Fields("Sw_Index").Value : End If
                                    If IsDBNull(RsImportTable.Fields("Sw_Col").Value) = False Then : confColList(6) = RsImportTable.Fields("Sw_Col").Value : End If
                                    If IsDBNull(RsImportTable.Fields("SW_List").Value) = False Then : confColList(7) = RsImportTable.Fields("SW_List").Value : End If
                                    If IsDBNull(RsImportTable.Fields("col").Value) = False Then : confColList(8) = RsImportTable.Fields("col").Value : End If
                                    If IsDBNull(RsImportTable.Fields("slNo").Value) = False Then : confColList(9) = RsImportTable.Fields("slNo").Value : End If
                                    For col = 3 To inter2
                                        msfgjsondatarows.Col = col
                                        ' GR names the target for this value. A GR containing "["
                                        ' is first evaluated as a formula against frmmain.msfg1.
                                        PE_Item_AllowedVal = confColList(0)

                                        If InStr(1, PE_Item_AllowedVal, "[") > 0 Then
                                            PE_Item_AllowedVal = get_result_from_formula(frmmain.msfg1, PE_Item_AllowedVal)
                                        End If
                                        If PE_Item_AllowedVal <> "" Then
                                            ' The parentIndex target goes to msfg_cursw, created
                                            ' from the frmmain.MSHFlexInter control array when
                                            ' still Nothing. RowSW_tot_list_items ties that grid
                                            ' to the first base value it received, so any other
                                            ' base value or target is resolved by
                                            ' getjsonimportGrid.
                                            If UCase(Trim(parentIndex)) = UCase(Trim(PE_Item_AllowedVal)) And (Trim(RowSW_tot_list_items) = "" Or Trim(RowSW_tot_list_items) = RowRefval) Then
                                                If msfg_cursw Is Nothing Then
                                                    RowSW_tot_list_items = RowRefval
                                                    tempind = frmmain.MSHFlexInter.UBound + 1
                                                    frmmain.MSHFlexInter.Load(tempind)
                                                    msfg_cursw = frmmain.MSHFlexInter(tempind)
                                                    msfg_cursw.Cols = msfgjsondatarows.Cols
                                                    msfg_cursw.Rows = 1
                                                    msfg_cursw.Clear()
                                                    newsw_unique = False

                                                End If
                                                newsw1 = msfg_cursw
                                            Else
                                                getjsonimportGrid(newsw1, linkedImport_sw, linkedImport_swArry, PE_Item_AllowedVal, msfgjsondatarows, RowRefval, newsw_unique)
                                            End If

                                            ' A grid that still has only its first row gets that
                                            ' row numbered with the value-column indexes, once per
                                            ' grid, as tracked by newsw_unique.
                                            If Not (newsw_unique OrElse newsw1.Rows <> 1) Then
                                                newsw_unique = True
                                                For temp = 3 To inter2
                                                    newsw1.TextMatrix(0, temp) = temp
                                                Next
                                            End If

                                            ' gr_str is reset for each matched xml row, so each
                                            ' target and base value pair adds one row per xml row.
                                            ' Later columns for the same pair take the other
                                            ' branch and reuse RowSW.
                                            If InStr(1, "," & gr_str & ",", PE_Item_AllowedVal & "-" & RowRefval, 1) = 0 Then
                                                ' A new row takes slNo, the label and the xml
                                                ' ConFormula into the three added columns, and
                                                ' copies path and label from the data row. Row 0,
                                                ' column 0 stores the latest row index.
                                                newsw1.Rows = newsw1.Rows + 1
                                                newsw1.TextMatrix(newsw1.Rows - 1, Itemc1) = confColList(9)
                                                newsw1.TextMatrix(newsw1.Rows - 1, ColSWInv) = Formulaval
                                                If calledfrom <> "GST3BIMPORTTABLEFROMWEB" Then
                                                    newsw1.TextMatrix(newsw1.Rows - 1, Column) = msfgxml.TextMatrix(Loopcnt, ConFormula)
                                                End If
                                                For Rownum = 0 To 2
                                                    newsw1.TextMatrix(newsw1.Rows - 1, Rownum) = msfgjsondatarows.TextMatrix(i, Rownum)
                                                Next
                                                newsw1.TextMatrix(newsw1.Rows - 1, 2) = ""
                                                RowSW = newsw1.Rows - 1
                                                newsw1.TextMatrix(0, 0) = RowSW

                                                LoadSwdetails_To_import(newsw1, WindowImportstartcol, RowSW, confColList, PE_Item_AllowedVal, False, -1, RowRefval)
                                                gr_str = gr_str & "," & PE_Item_AllowedVal & "-" & RowRefval

                                            Else
                                                LoadSwdetails_To_import(newsw1, WindowImportstartcol, RowSW, confColList, PE_Item_AllowedVal, True, 3, RowRefval)
                                            End If
                                            ' The cell gets the raw value first. Then the row's
                                            ' formula column, unless empty or "-", converts it:
                                            ' "[CODECON(" formulas are used directly, other "["
                                            ' formulas are evaluated first, and an empty
                                            ' evaluation keeps the raw value.
                                            PE_Item_AllowedVal = msfgjsondatarows.TextMatrix(i, col)

                                            If Trim(PE_Item_AllowedVal) <> "" Then
                                                newsw1.TextMatrix(RowSW, col) = PE_Item_AllowedVal
                                                RowReltPath = newsw1.TextMatrix(RowSW, Column)
                                                If RowReltPath <> "" And RowReltPath <> "-" Then
                                                    If InStr(1, RowReltPath, "[CODECON(", 1) > 0 Then
                                                        newsw1.TextMatrix(RowSW, col) = Return_CodeConval(RowReltPath, PE_Item_AllowedVal)
                                                    Else
                                                        If InStr(1, RowReltPath, "[") > 0 Then
                                                            refval = get_result_from_formula(frmmain.msfg1, RowReltPath)
                                                            If Trim(refval) <> "" Then
                                                                newsw1.TextMatrix(RowSW, col) = Return_CodeConval(refval, PE_Item_AllowedVal)
                                                            End If
                                                        Else
                                                            newsw1.TextMatrix(RowSW, col) = Return_CodeConval(RowReltPath, PE_Item_AllowedVal)
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                ' In PE mode an empty value on a PK path of an error
                                                ' report aborts the whole import with PK_Error.
                                                If PEimport = True Then
                                                    If VB.InStr(1, Trim(UCase(curpath)), "<{>\<ERROR_REPORT>\", 1) = 1 Then
                                                        If InStr(1, Trim(msfgxml.TextMatrix(Loopcnt, refcol)), "/PK/", 1) > 0 Then
                                                            PK_Error = True
                                                            RsImportTable.Close()
                                                            RsImportTable = Nothing
                                                            If conCod.State = 1 Then conCod.Close()
                                                            conCod = Nothing
                                                            Exit Sub
                                                        End If
                                                    End If
                                                End If
                                            End If
                                            ' Column 2 collects the handled columns as a comma
                                            ' list, such as ",3,4" after columns 3 and 4, whether
                                            ' or not a value was present.
                                            newsw1.TextMatrix(RowSW, 2) = newsw1.TextMatrix(RowSW, 2) & "," & CStr(col)
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Else
                        ' Once a match has set a base value, the scan stops at the first xml row
                        ' that is neither "-" nor under that base value. This relies on msfgxml
                        ' keeping each group's rows together, and applies only off the web path.
                        If New_logic_Swexist AndAlso RowRefval <> "" Then
                            If Trim(msfgxml.TextMatrix(Loopcnt, pathcol)) <> "-" And VB.InStr(1, Trim(UCase(msfgxml.TextMatrix(Loopcnt, pathcol))), RowRefval, 1) <> 1 Then
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
            i = i + 1
        Loop

        RsImportTable.Close()
        RsImportTable = Nothing
        If conCod.State = 1 Then conCod.Close()
        conCod = Nothing

        ' Closes the last error-report group, which the group-change check never reaches.
        If PEimport = True Then
            If pkcount <> pk_loopcnt Then
                PK_Error = True
                jsdt.Clear()
                Exit Sub
            End If
        End If
        If Trim(tmp_str) <> "" Then
            msglog(" DAT filename :- " & dat_filename & ". The following paths were not found in txt file :- " & tmp_str & Space(10) & "load_importData_From_FormGST", False, False)
        End If
        ' Builds two sort keys with WindowImportstartcol 20, "26#7,27#3", and passes the first key
        ' separately as well.
        s_str1 = CStr(WindowImportstartcol + 6) & "#" & 7 & ","
        s_str1 = s_str1 & CStr(WindowImportstartcol + 7) & "#" & 3

        sort_jsonimportDataGrid(msfg_cursw, linkedImport_sw, linkedImport_swArry, s_str1, CStr(WindowImportstartcol + 6) & "#" & 7)
        jsdt.Clear()
        Exit Sub

' Partial changes made to msfgjsondatarows and the target grids stay in place. PK_Error is left as
' it was.
ErrPart:
        msglog(Err.Description & Space(10) & "load_importData_From_FormGST", False, True)
        ErrorInImport = True
        Call close_recordsetcommon(RsImportTable, 0, 0, True)
        If Not jsdt Is Nothing Then jsdt.Clear()
        close_adodbconnection_common(conCod, True)
    End Sub

End Module
