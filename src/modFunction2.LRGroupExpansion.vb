' Expands one group of linked rows in a formula grid by reading values out of a data grid. The
' group starts at row rw and runs while each next row's column 1 carries the same `LR` reference.
' LRGST first works out which data grid to read, either a stored grid or a temporary grid merged
' from up to three monthly grids. It then parses each group row into one row of the work grid
' MSFgLRGST, walks the matching data rows to build up text in columns 0 and 17, and writes the
' results back to MSFGforms. Columns 4, 5, 14, 18, 19 and 20 of the work grid carry the
' parent/child flags that these passes share, so the passes must run in this order.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction2
    ''' <summary>
    ''' On return rw points at the last row of the group, so the caller's next step lands on the
    ''' first row after it. The work grid is rebuilt on each call. Each error goes to L3, which logs
    ''' it and unloads any temporary grid.
    ''' </summary>
    Private Sub LRGST(ByRef rw As Integer, ByVal MSFGforms As AxwingridCAERPV1.Axwingrid, ByVal MSFgLRGST As AxwingridCAERPV1.Axwingrid)
        On Error GoTo L3

        Dim LRIndex, da3, da4 As Integer
        Dim da, da1, da2, LRComp, LRRef As String
        Dim MWINGrid As AxwingridCAERPV1.Axwingrid = Nothing
        Dim rownew, j As Integer
        Dim Msd As String = ""
        Dim YSMcolumn As String
        Dim col1Arr() As String
        Dim formre As String = ""
        Dim indexval As String = ""
        ' rw1 stays -1 unless a temporary MsfgInter element is loaded. Both exit paths unload that
        ' element only when rw1 has been set.
        Dim rw1 As Integer = -1
        Dim LRExpr As String
        Dim employeval As String = ""
        Dim CornerHarvester As String = ""
        Dim CornerHarvesterVal As String = ""
        Dim rns, dnpos As Integer
        Dim gridname As String = ""
        Dim selecolindx As Integer
        Dim msdwingrid1Index As Integer
        Dim ISSM As String = ""
        Dim MS1FV As Boolean = False
        Dim MS1SM As Boolean = False
        Dim Sort_cols As String = ""
        Dim j1 As Integer
        Dim Temprw, Temprw1, Temprw2 As Integer
        Dim begindex As Integer
        Dim Sort_cols_arr() As String
        Dim c_c, Noofsort_cols As Integer
        Dim arr, premsd As String
        Dim Comparename, Comparename1, formtext, formcheck1 As String
        Dim retainzerocolumn As Boolean, retainzerocolumn1 As Byte
        Dim rn As Integer
        Dim ysm1, leaderstring, formulavalue, strfind, startstring, formulavalue1 As String
        Dim gridvalueInput As String = ""
        Dim compnname As String
        Dim tempvalue As String
        Dim arr1() As String
        Dim varUBound1 As Integer
        Dim k As Integer
        Dim gridarrfind As Integer
        Dim gridval() As String
        Dim exist As Boolean
        Dim Intrnm, Intrnm1, Intrnm2, Intrnm3, recc1, recc, record As Integer
        Dim Intrnmfound, recc1found, reccfound As Boolean
        Dim gridresultgst As String
        Dim Totr As String = ""
        Dim recrdarr As String = ""
        Dim recrdarr2 As String = ""
        Dim rowfound As Integer = -1
        Dim gstronly As Boolean
        Dim DS_loop As Integer
        Dim defaultLR, dm_thelast As Boolean
        Dim CopyDS, CopyDM As String
        Dim formreplace As String

        ' rw is left untouched until the end, because every write-back uses rw + rn. Only the copy
        ' rownew advances through the group.
        rownew = rw

        rn = -1
        ' Column 2 holds the row's formula text. Column 4 holds the expression that getArgColVal
        ' searches for the QTRLY argument.
        YSMcolumn = Trim(MSFGforms.get_TextMatrix(rownew, 2))
        LRExpr = Trim(MSFGforms.get_TextMatrix(rownew, 4))
        ' A row with no formula text is not a group head, so nothing is parsed and rw does not
        ' change.
        If Trim(YSMcolumn) = "" Then
            Exit Sub
        End If

        ' Grid selection only happens when the formula has a comma. Without one, MWINGrid stays
        ' Nothing and rn stays -1, so the group is only stripped of its `LR` markers further down.
        If InStr(1, YSMcolumn, ",") > 0 Then
            If InStr(1, YSMcolumn, "%%CH%%", vbTextCompare) > 0 Then
                CornerHarvester = Mid(YSMcolumn, InStrRev(YSMcolumn, ",") + 1)
                ' Takes the text between %%CH%% and the next ")" after the last comma. For
                ' example, ",%%CH%%X1)" gives start 7 and length 9 - 6 - 1 = 2, which is "X1".
                CornerHarvester = Mid(CornerHarvester, InStr(1, CornerHarvester, "%%CH%%", vbTextCompare) + Len("%%CH%%"), InStr(1, CornerHarvester, ")", vbTextCompare) - Len("%%CH%%") - 1)
                CornerHarvesterVal = CornerHarvester
                ' Removes the comma, marker and value from the formula text but keeps the ")".
                ' This keeps the later "@" … "DN" search clear of the extra argument.
                YSMcolumn = Replace(YSMcolumn, ",%%CH%%" & CornerHarvester, "", 1, -1, vbTextCompare)
            End If
            If InStr(1, YSMcolumn, "[MWIND()]", vbTextCompare) > 0 Then

                ' The [MWIND()] result is the key of a msfg1 row. It is used without the "@" so it
                ' can be passed to searchforindex and GetGSTRmonthFromIndex.
                Msd = get_result_from_formula(frmmain.msfg1, "[MWIND()]")
                Msd = Replace(Msd, "@", "")

                gstronly = False

                ' gstronly is set only when all three checks pass: first year part of at least
                ' 2020, QTRLY set to YES in column 4, and the nested formula evaluating to
                ' QUARTERLY. In that case the data comes from the merged monthly grids further
                ' down, not from a single grid.
                If filemodule.ay_First_part >= 2020 Then
                    If UCase(Trim(ModProcessFormula.getArgColVal("QTRLY", LRExpr))) = "YES" Then
                        If UCase(Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETVALF(@0.01.00.00.00.00IN3)]=2020-2021)?[IF([GETVALF(@0.09.00.00.00.00IN23)]=1)?[IF([MID([MWIND()],7,2)]=3)?Quarterly:]:]:[IF([MSGETVALF([MWIND()],@1.01.10.00.00.00IN40)]=1)?[IF([MSGETVALF([MWIND()],@1.01.10.00.00.00IN41)]>0)?Quarterly:]:]]"))) = "QUARTERLY" Then
                            gstronly = True
                        End If
                    End If
                End If
                If Not gstronly Then

                    ' Column 17 of the found msfg1 row has the form "name+index". The part before
                    ' "+" names the grid and the number after it is its index in MSFGsw.
                    LRIndex = modFunction.searchforindex(frmmain.msfg1, Msd, 0, 0, False, 0, "")

                    ' When column 17 has no "+", gridname stays "" and selecolindx stays 0, so the
                    ' Else branch below uses MSFGsw(0).
                    If InStr(1, frmmain.msfg1.get_TextMatrix(LRIndex, 17), "+") > 0 Then
                        selecolindx = Val(Mid(frmmain.msfg1.get_TextMatrix(LRIndex, 17), InStr(1, frmmain.msfg1.get_TextMatrix(LRIndex, 17), "+") + 1))
                        gridname = Mid(frmmain.msfg1.get_TextMatrix(LRIndex, 17), 1, InStr(1, frmmain.msfg1.get_TextMatrix(LRIndex, 17), "+") - 1)
                    End If

                    ' The shared GST grid is used only when it is loaded, the name is one of the
                    ' three GST names, and the formula does not contain `OGRID`. Otherwise the
                    ' indexed MSFGsw grid is used.
                    If filemodule.GSTRreturnGridLoaded = 1 And (UCase(Trim(gridname)) = "GST" Or UCase(Trim(gridname)) = "GSTANNUAL" Or UCase(Trim(gridname)) = "GSTCOMPOSITION") And InStr(1, YSMcolumn, "`OGRID`", vbTextCompare) = 0 Then
                        MWINGrid = MDIItax.MSFG_GST
                    Else
                        MWINGrid = frmmain.MSFGsw(selecolindx)
                    End If
                End If
            End If
            ' rns and dnpos bound the text between the first "@" and the following "DN". Trimmed,
            ' that text becomes gridvalueInput, the value matched against column 14 of the data
            ' grid. For example, "x,@A1DN5" gives "A1".
            rns = InStr(1, YSMcolumn, "@") + 1

            dnpos = InStr(rns, YSMcolumn, "DN", vbTextCompare)
415:            gridvalueInput = Trim(Mid(YSMcolumn, rns, dnpos - rns))

            If gstronly Then

                gridresultgst = GetGSTRmonthFromIndex(Msd, "")

                Select Case gridresultgst

                    Case "03", "06", "09", "12"
                        ' Only quarter-end months build keys. For month "06", Totr becomes
                        ' "9.80.04.00.00.00", recrdarr becomes "9.80.05.00.00.00" and recrdarr2 is
                        ' the current key. Any other month leaves all three empty, so no grid is
                        ' found and rn stays -1.
                        Totr = Replace("9.80.$M$.00.00.00", "$M$", VB6.Format(CDbl(gridresultgst) - 2, "00"))

                        recrdarr = Replace("9.80.$M$.00.00.00", "$M$", VB6.Format(CDbl(gridresultgst) - 1, "00"))
                        recrdarr2 = Msd

                End Select

                ' Each of the three blocks below resolves a key to an MSFGsw grid through the
                ' "+index" in column 17. A block sets its flag only if that grid has a row whose
                ' column 8 equals CornerHarvesterVal and whose column 17 also holds a "+". Only
                ' the first row matching column 8 is checked.
                If Trim(Totr) <> "" Then
                    Intrnm1 = modFunction.searchforindex(frmmain.msfg1, Totr, 0, 0, False, 1, "")
                    If Intrnm1 > -1 Then
                        If InStr(1, frmmain.msfg1.get_TextMatrix(Intrnm1, 17), "+") > 0 Then

                            Intrnm = Val(Mid(frmmain.msfg1.get_TextMatrix(Intrnm1, 17), InStr(1, frmmain.msfg1.get_TextMatrix(Intrnm1, 17), "+") + 1))

                            If frmmain.MSFGsw(Intrnm) Is Nothing = False Then
                                For record = 0 To frmmain.MSFGsw(Intrnm).Rows - 1
                                    If StrComp(Trim(frmmain.MSFGsw(Intrnm).get_TextMatrix(record, 8)), Trim(CornerHarvesterVal), vbTextCompare) = 0 Then
                                        If InStr(1, frmmain.MSFGsw(Intrnm).get_TextMatrix(record, 17), "+") > 0 Then
                                            Intrnmfound = True
                                        End If
                                        Exit For
                                    End If
                                Next record
                            End If
                        End If
                    End If
                End If

                If Trim(recrdarr) <> "" Then
                    Intrnm2 = modFunction.searchforindex(frmmain.msfg1, recrdarr, 0, 0, False, 1, "")
                    If Intrnm2 > -1 Then
                        If InStr(1, frmmain.msfg1.get_TextMatrix(Intrnm2, 17), "+") > 0 Then

                            recc1 = Val(Mid(frmmain.msfg1.get_TextMatrix(Intrnm2, 17), InStr(1, frmmain.msfg1.get_TextMatrix(Intrnm2, 17), "+") + 1))

                            If frmmain.MSFGsw(recc1) Is Nothing = False Then
                                For record = 0 To frmmain.MSFGsw(recc1).Rows - 1

                                    If StrComp(Trim(frmmain.MSFGsw(recc1).get_TextMatrix(record, 8)), Trim(CornerHarvesterVal), vbTextCompare) = 0 Then
                                        If InStr(1, frmmain.MSFGsw(recc1).get_TextMatrix(record, 17), "+") > 0 Then
                                            recc1found = True
                                        End If
                                        Exit For
                                    End If
                                Next record

                            End If
                        End If
                    End If


                End If

                If Trim(recrdarr2) <> "" Then
                    Intrnm3 = modFunction.searchforindex(frmmain.msfg1, recrdarr2, 0, 0, False, 1, "")
                    If Intrnm3 > -1 Then
                        If InStr(1, frmmain.msfg1.get_TextMatrix(Intrnm3, 17), "+") > 0 Then

                            recc = Val(Mid(frmmain.msfg1.get_TextMatrix(Intrnm3, 17), InStr(1, frmmain.msfg1.get_TextMatrix(Intrnm3, 17), "+") + 1))

                            If frmmain.MSFGsw(recc) Is Nothing = False Then
                                For record = 0 To frmmain.MSFGsw(recc).Rows - 1

                                    If StrComp(Trim(frmmain.MSFGsw(recc).get_TextMatrix(record, 8)), Trim(CornerHarvesterVal), vbTextCompare) = 0 Then
                                        If InStr(1, frmmain.MSFGsw(recc).get_TextMatrix(record, 17), "+") > 0 Then
                                            reccfound = True
                                        End If
                                        Exit For
                                    End If
                                Next record

                            End If
                        End If
                    End If
                End If


                ' A new element is appended to the MsfgInter control array so the source grids are
                ' never changed. The sort below and add_few_rows_to_main_grid then work only on
                ' this copy.
                If Intrnmfound Or recc1found Or reccfound Then
                    rw1 = frmmain.MsfgInter.UBound + 1
                    frmmain.MsfgInter.Load(rw1)
                    frmmain.MsfgInter(rw1).Name = getArrayGridname(frmmain.MsfgInter(rw1).Name, rw1)
                    frmmain.MsfgInter(rw1).Rows = 0
                    frmmain.MsfgInter(rw1).Cols = 0
                    MWINGrid = frmmain.MsfgInter(rw1)
                    MWINGrid.Redraw = False
                    MWINGrid.Visible = False

                    ' The copy takes the first grid found in the order two months back, one month
                    ' back, then the current month. The other found grids are merged into it
                    ' further down.
                    If Intrnmfound Then
                        MWINGrid.Cols = frmmain.MSFGsw(Intrnm).Cols
                        MWINGrid.Rows = frmmain.MSFGsw(Intrnm).Rows

                        For Temprw1 = 0 To frmmain.MSFGsw(Intrnm).Rows - 1
                            For Temprw2 = 0 To MWINGrid.Cols - 1
                                MWINGrid.set_TextMatrix(Temprw1, Temprw2, frmmain.MSFGsw(Intrnm).get_TextMatrix(Temprw1, Temprw2))
                            Next Temprw2
                        Next Temprw1

                    ElseIf recc1found Then

                        MWINGrid.Cols = frmmain.MSFGsw(recc1).Cols
                        MWINGrid.Rows = frmmain.MSFGsw(recc1).Rows

                        For Temprw1 = 0 To frmmain.MSFGsw(recc1).Rows - 1
                            For Temprw2 = 0 To MWINGrid.Cols - 1
                                MWINGrid.set_TextMatrix(Temprw1, Temprw2, frmmain.MSFGsw(recc1).get_TextMatrix(Temprw1, Temprw2))
                            Next Temprw2
                        Next Temprw1

                    ElseIf reccfound Then

                        MWINGrid.Cols = frmmain.MSFGsw(recc).Cols
                        MWINGrid.Rows = frmmain.MSFGsw(recc).Rows

                        For Temprw1 = 0 To frmmain.MSFGsw(recc).Rows - 1
                            For Temprw2 = 0 To MWINGrid.Cols - 1
                                MWINGrid.set_TextMatrix(Temprw1, Temprw2, frmmain.MSFGsw(recc).get_TextMatrix(Temprw1, Temprw2))
                            Next Temprw2
                        Next Temprw1

                    End If

                    ' Finds the row whose column 8 equals CornerHarvesterVal and reads the key in
                    ' its column 17. It then finds the first later row whose column 0 equals that
                    ' key. Within the run of rows sharing that column-0 key, rn becomes the first
                    ' row whose column 14 equals gridvalueInput. Only the first column-8 match is
                    ' tried.
                    For record = 0 To MWINGrid.Rows - 1
                        If StrComp(Trim(MWINGrid.get_TextMatrix(record, 8)), Trim(CornerHarvesterVal), vbTextCompare) = 0 Then
                            If InStr(1, MWINGrid.get_TextMatrix(record, 17), "+") > 0 Then
NOT_ROW_CHECK_GRID2_VS_GRID1:
                                For begindex = record + 1 To MWINGrid.Rows - 1

                                    If StrComp(Trim(MWINGrid.get_TextMatrix(begindex, 0)), Trim(MWINGrid.get_TextMatrix(record, 17)), vbTextCompare) = 0 Then

                                        ' This inner scan stops at the first row whose column 0
                                        ' differs, so it only searches the contiguous block of
                                        ' that key.
                                        For Temprw = begindex To MWINGrid.Rows - 1
                                            If StrComp(Trim(MWINGrid.get_TextMatrix(Temprw, 0)), Trim(MWINGrid.get_TextMatrix(record, 17)), vbTextCompare) = 0 Then


                                                If StrComp(Trim(MWINGrid.get_TextMatrix(Temprw, 14)), Trim(gridvalueInput), vbTextCompare) = 0 Then

                                                    rn = Temprw
                                                    Exit For

                                                End If
                                            Else
                                                Exit For
                                            End If

                                        Next Temprw

                                        Exit For
                                    End If
                                Next begindex


                            End If
                            Exit For
                        End If
                    Next record

                    ' rowfound starts at rn, the first matching row, and is moved down by the scan
                    ' below.
                    If rn <> -1 Then
                        rowfound = rn
                    End If

                    ' Starts from where the search left Temprw and walks the contiguous run of
                    ' rows whose column 14 equals gridvalueInput. rowfound ends on the last of
                    ' those rows whose column 20 lacks the ±A±EMPTY±A± marker. This row is then
                    ' passed to add_few_rows_to_main_grid.
                    For Temprw1 = Temprw To MWINGrid.Rows - 1
                        If StrComp(Trim(MWINGrid.get_TextMatrix(Temprw1, 14)), Trim(gridvalueInput), vbTextCompare) = 0 Then

                            If InStr(1, Trim(MWINGrid.get_TextMatrix(Temprw1, 20)), "±A±EMPTY±A±", vbTextCompare) = 0 Then
                                rowfound = Temprw1
                            End If
                        Else
                            Exit For
                        End If
                    Next Temprw1


                    ' The grid already copied is never merged again. Every other found grid is
                    ' merged once, in month order, at rowfound.
                    If Intrnmfound Then

                        If recc1found Then
                            add_few_rows_to_main_grid(MWINGrid, frmmain.MSFGsw(recc1), Trim(CornerHarvesterVal), Trim(gridvalueInput), rowfound)
                        End If

                        If reccfound Then
                            add_few_rows_to_main_grid(MWINGrid, frmmain.MSFGsw(recc), Trim(CornerHarvesterVal), Trim(gridvalueInput), rowfound)
                        End If

                    ElseIf recc1found Then

                        If reccfound Then
                            add_few_rows_to_main_grid(MWINGrid, frmmain.MSFGsw(recc), Trim(CornerHarvesterVal), Trim(gridvalueInput), rowfound)
                        End If

                    End If

                    'sorting of 'Amount Debited in Your Account'

                    If InStr(1, MWINGrid.get_TextMatrix(begindex, 27), "$%LRSortCols$%", vbTextCompare) > 0 Then

                        If Temprw <> rowfound Then

                            ' The LRSortCols value in column 27 is a ";"-separated list of column
                            ' numbers. An empty value gives Noofsort_cols = -1, which skips every
                            ' loop below.
                            Sort_cols = getSpaceColSpecialStringValues(Trim(MWINGrid.get_TextMatrix(begindex, 27)), "LRSortCols", 0)
                            Sort_cols_arr = Split(Sort_cols, ";")

                            If Sort_cols = "" Then
                                Noofsort_cols = -1
                            Else
                                Noofsort_cols = UBound(Sort_cols_arr)
                            End If

                            ' Blank cells in the sort columns are filled with a placeholder string
                            ' for the sort, so they do not sort ahead of every filled value. They
                            ' are blanked again after the sort.
                            For record = Temprw To rowfound
                                For c_c = LBound(Sort_cols_arr) To Noofsort_cols
                                    If Trim(MWINGrid.get_TextMatrix(record, Sort_cols_arr(c_c))) = "" Then
                                        MWINGrid.set_TextMatrix(record, Sort_cols_arr(c_c), "ZZZBLANKVALUE")
                                    End If
                                Next c_c
                            Next record

                            ' Moves each listed column to the front in list order, so the sort
                            ' keys sit at positions 0 to Noofsort_cols. LRSortColSource gives each
                            ' column's current position after the earlier moves.
                            For c_c = LBound(Sort_cols_arr) To Noofsort_cols
                                MWINGrid.set_ColPosition(LRSortColSource(Sort_cols_arr, c_c), c_c)
                            Next c_c

                            ' Col through ColSel span the moved key columns, and Row through
                            ' RowSel limit the sort to rows Temprw to rowfound. Rows outside that
                            ' range keep their order.
                            MWINGrid.Col = LBound(Sort_cols_arr)

                            MWINGrid.ColSel = Noofsort_cols

                            MWINGrid.Row = Temprw
                            MWINGrid.RowSel = rowfound
                            MWINGrid.Sort = wingridCAERPV1.FlexSortConstants.flexSortStringAscending

                            ' Moves the columns back in reverse list order so each one returns to
                            ' its original position. This undoes the moves made before the sort.
                            For c_c = Noofsort_cols To LBound(Sort_cols_arr) Step -1
                                MWINGrid.set_ColPosition(c_c, LRSortColSource(Sort_cols_arr, c_c))
                            Next c_c

                            For record = Temprw To rowfound
                                For c_c = LBound(Sort_cols_arr) To Noofsort_cols
                                    If Trim(MWINGrid.get_TextMatrix(record, Sort_cols_arr(c_c))) = "ZZZBLANKVALUE" Then
                                        MWINGrid.set_TextMatrix(record, Sort_cols_arr(c_c), "")
                                    End If
                                Next c_c
                            Next record

                        End If

                    End If

                End If

            ElseIf MWINGrid IsNot Nothing Then
                ' Same search as in the merged-grid path, run directly on the chosen stored grid.
                ' Here rowfound is not needed because nothing is merged or sorted.
                For record = 0 To MWINGrid.Rows - 1
                    If StrComp(Trim(MWINGrid.get_TextMatrix(record, 8)), Trim(CornerHarvesterVal), vbTextCompare) = 0 Then
                        If InStr(1, MWINGrid.get_TextMatrix(record, 17), "+") > 0 Then
NOTROWCHECK_GRID2_VS_GRID1:
                            For begindex = record + 1 To MWINGrid.Rows - 1

                                If StrComp(Trim(MWINGrid.get_TextMatrix(begindex, 0)), Trim(MWINGrid.get_TextMatrix(record, 17)), vbTextCompare) = 0 Then

                                    For Temprw = begindex To MWINGrid.Rows - 1
                                        If StrComp(Trim(MWINGrid.get_TextMatrix(Temprw, 0)), Trim(MWINGrid.get_TextMatrix(record, 17)), vbTextCompare) = 0 Then


                                            If StrComp(Trim(MWINGrid.get_TextMatrix(Temprw, 14)), Trim(gridvalueInput), vbTextCompare) = 0 Then

                                                rn = Temprw
                                                Exit For

                                            End If
                                        Else
                                            Exit For
                                        End If

                                    Next Temprw

                                    Exit For
                                End If
                            Next begindex

                        End If
                        Exit For
                    End If
                Next record

            End If

        End If

        ' The work grid gets 22 columns and one row per group row. Work row n always describes
        ' MSFGforms row rw + n.
        MSFgLRGST.Cols = 22
        MSFgLRGST.Rows = 0
        MSFgLRGST.Clear()
        da = MSFGforms.get_TextMatrix(rownew, 1)

        ' LRRef is the first token between `LR` markers, wrapped in its markers again. The loop
        ' continues while each next row's column 1 contains this exact text, compared
        ' case-sensitively.
        LRRef = Mid(da, InStr(1, da, "`LR`", vbTextCompare) + Len("`LR`"))
        LRRef = Mid(LRRef, 1, InStr(1, LRRef, "`LR`", vbTextCompare) - 1)
        LRRef = "`LR`" & LRRef & "`LR`"

        Do

            da1 = ""
            da2 = ""
            MSFgLRGST.Rows = MSFgLRGST.Rows + 1
            LRIndex = MSFgLRGST.Rows - 1

            da1 = Mid(da, 1, InStr(1, da, "`LR`", vbTextCompare) - 1)
            LRComp = Mid(da, InStr(1, da, "`LR`", vbTextCompare))

            ' Walks every `LR`-delimited token after the row's own prefix da1. The first token
            ' goes to column 4 and every later one overwrites column 5, so column 5 ends with the
            ' last token. A token equal to da1 is skipped.
            j = 4
            While InStr(1, LRComp, "`LR`", vbTextCompare) > 0
                da2 = Mid(LRComp, InStr(1, LRComp, "`LR`", vbTextCompare) + Len("`LR`"))
                da2 = Mid(da2, 1, InStr(1, da2, "`LR`", vbTextCompare) - 1)
                LRComp = Mid(LRComp, InStr(1, LRComp, da2, vbTextCompare) + Len(da2) + Len("`LR`"))

                If StrComp(Trim(da1), Trim(da2), vbTextCompare) <> 0 Then
                    MSFgLRGST.set_TextMatrix(LRIndex, j, da2)
                End If
                j = 5
            End While

            ' A row with neither token becomes a top row: flag "1" in column 14 and "^" in column
            ' 6. A row with both tokens gets an empty flag. A row with only one token keeps
            ' whatever column 14 held, which is empty in a freshly cleared grid.
            If StrComp(Trim(MSFgLRGST.get_TextMatrix(LRIndex, 4)), "", vbBinaryCompare) = 0 And StrComp(Trim(MSFgLRGST.get_TextMatrix(LRIndex, 5)), "", vbBinaryCompare) = 0 Then
                MSFgLRGST.set_TextMatrix(LRIndex, 14, "1")
                MSFgLRGST.set_TextMatrix(LRIndex, 6, "^")
            ElseIf StrComp(Trim(MSFgLRGST.get_TextMatrix(LRIndex, 4)), "", vbBinaryCompare) <> 0 And StrComp(Trim(MSFgLRGST.get_TextMatrix(LRIndex, 5)), "", vbBinaryCompare) <> 0 Then

                MSFgLRGST.set_TextMatrix(LRIndex, 14, "")
            Else

            End If

            ' Columns 1 to 3 keep the original text, the formula and the source row number. Column
            ' 1 is later matched by prefix against column 5 of child rows.
            MSFgLRGST.set_TextMatrix(LRIndex, 1, MSFGforms.get_TextMatrix(rownew, 1))
            MSFgLRGST.set_TextMatrix(LRIndex, 2, MSFGforms.get_TextMatrix(rownew, 2))
            formre = MSFGforms.get_TextMatrix(rownew, 2)
            MSFgLRGST.set_TextMatrix(LRIndex, 3, rownew)

            da = MSFGforms.get_TextMatrix(rownew, 1)

            If InStr(1, UCase(formre), "DN", vbTextCompare) > 0 Then

                da4 = InStr(1, formre, "@")
                ' employeval is the text from "@" up to the next comma. formulavalue is everything
                ' after that comma up to the last ")".
                employeval = Trim(Mid(formre, da4, InStr(da4, formre, ",") - da4))
                formulavalue = ""
                formulavalue = Trim(Mid(formre, InStr(da4, formre, ",") + 1, InStrRev(formre, ")") - InStr(da4, formre, ",") - 1))
                If formulavalue <> "" Then

                    ' A leading « is turned into » so that Split sees it as a separator.
                    If Mid(formulavalue, 1, 1) = "«" Then formulavalue = "»" & Mid(formulavalue, 2)
                    col1Arr = Split(formulavalue, "»")

                    If formulavalue = "" Then
                        varUBound1 = -1
                    Else
                        varUBound1 = UBound(col1Arr)
                    End If

                    ' More than four parts are needed for any filter pair. Pairs start at part 4,
                    ' or at part 6 when part 4 already contains `LR`.
                    If varUBound1 > 3 Then
                        If InStr(1, col1Arr(4), "`LR`", vbTextCompare) = 0 Then
                            da3 = 4
                        Else
                            da3 = 6
                        End If
                        ' Each pair adds a column number (the earlier part) to column 11 and an
                        ' expected value (the later part) to column 12, each followed by ». The
                        ' last value is cut at its first comma. For example, parts 3 = "8" and 4 =
                        ' "A" give "8»" and "A»".
                        For j1 = da3 To varUBound1 Step 2
                            MSFgLRGST.set_TextMatrix(LRIndex, 11, MSFgLRGST.get_TextMatrix(LRIndex, 11) & col1Arr(j1 - 1) & "»")

                            If j1 = varUBound1 Then
                                MSFgLRGST.set_TextMatrix(LRIndex, 12, MSFgLRGST.get_TextMatrix(LRIndex, 12) & Mid(col1Arr(j1), 1, InStr(1, col1Arr(j1), ",", vbTextCompare) - 1) & "»")
                            Else
                                MSFgLRGST.set_TextMatrix(LRIndex, 12, MSFgLRGST.get_TextMatrix(LRIndex, 12) & col1Arr(j1) & "»")
                            End If

                        Next j1
                    End If

                End If
            End If

            ' Column 9 is either a fixed value marked FX in column 7, or the data-grid column to
            ' read. For FX, text with "[" is evaluated as a formula first.
            If InStr(1, formre, "`FX`", vbTextCompare) > 0 Then
                MSFgLRGST.set_TextMatrix(LRIndex, 7, "FX")
                indexval = Mid(formre, InStr(1, formre, "`FX`", vbTextCompare) + Len("`FX`"))
                indexval = Mid(indexval, 1, InStr(1, indexval, "`FX`", vbTextCompare) - 1)
                If InStr(1, indexval, "[") > 0 Then
                    MSFgLRGST.set_TextMatrix(LRIndex, 9, get_result_from_formula(frmmain.msfg1, indexval))
                Else
                    MSFgLRGST.set_TextMatrix(LRIndex, 9, indexval)
                End If

            ElseIf InStr(1, formre, "%C%", vbTextCompare) > 0 Then
                MSFgLRGST.set_TextMatrix(LRIndex, 9, midstr("MIDSTR(" & formre & ",,%C%,,%C%,,0)"))
            Else
                If InStr(1, UCase(employeval), "DN") > 0 Then

                    ' Val reads the number after the first "N" of employeval. For example, "@DN12"
                    ' gives 12, and that becomes the data column to read.
                    MSFgLRGST.set_TextMatrix(LRIndex, 9, Val(Trim(Mid(employeval, InStr(1, employeval, "N") + 1))))
                End If
            End If


            If InStr(1, formre, "`JS`", vbTextCompare) > 0 Then
                leaderstring = 1
                formcheck1 = Mid(formre, InStr(1, formre, "`JS`", vbTextCompare) + Len("`JS`"))
                formcheck1 = Mid(formcheck1, 1, InStr(1, formcheck1, "`JS`", vbTextCompare) - 1)
                MSFgLRGST.set_TextMatrix(LRIndex, 6, formcheck1)
            End If


            ' Column 10 holds at most one mode. UV is checked first, then FV, then SM.
            If InStr(1, formre, "`UV`", vbTextCompare) > 0 Then
                MS1FV = True
                MSFgLRGST.set_TextMatrix(LRIndex, 10, "UV")
            ElseIf InStr(1, formre, "`FV`", vbTextCompare) > 0 Then
                MS1SM = True
                MSFgLRGST.set_TextMatrix(LRIndex, 10, "FV")
            ElseIf InStr(1, formre, "`SM`", vbTextCompare) > 0 Then
                MSFgLRGST.set_TextMatrix(LRIndex, 10, "SM")
            End If

            ' Column 13 keeps a format string that is later passed to get_required_format together
            ' with the value.
            If InStr(1, formre, "`DF`", vbTextCompare) > 0 Then
                formtext = Mid(formre, InStr(1, formre, "`DF`", vbTextCompare) + Len("`DF`"))
                formtext = Mid(formtext, 1, InStr(1, formtext, "`DF`", vbTextCompare) - 1)
                retainzerocolumn = True
                MSFgLRGST.set_TextMatrix(LRIndex, 13, formtext)
            End If

            ' RC marks a row whose values have their commas removed before being stored.
            If InStr(1, formre, "`RC`", vbTextCompare) > 0 Then
                retainzerocolumn1 = 1
                MSFgLRGST.set_TextMatrix(LRIndex, KEY_NOTIFY, "RC")
            End If

            rownew = rownew + 1
            ' Past the last row of MSFGforms, da becomes "", so InStr returns 0 and the loop ends.
            da = If(rownew < MSFGforms.Rows, MSFGforms.get_TextMatrix(rownew, 1), "")
        Loop While InStr(1, da, LRRef, vbBinaryCompare)

        premsd = ""

        ' rn is the first matching data-grid row, or -1 when no grid or no row was found. If it is
        ' -1, the group is only stripped of its `LR` text.
        If rn <> -1 Then

            For j = 0 To MSFgLRGST.Rows - 1

                If Trim(MSFgLRGST.get_TextMatrix(j, 5)) <> "" Then

                    arr = Trim(MSFgLRGST.get_TextMatrix(j, 5))

                    If Trim(arr) = "" Then GoTo CONTPROC
                    ' Each distinct parent key in column 5 is handled once, as long as rows with
                    ' the same key are adjacent. The search for the parent row goes upward from
                    ' the current row.
                    If StrComp(premsd, arr) <> 0 Then
                        For DS_loop = j - 1 To 0 Step -1
                            If InStr(1, MSFgLRGST.get_TextMatrix(DS_loop, 1), arr, vbTextCompare) = 1 Then


                                ' A parent row is marked once: "2" in column 14 and "1" in column
                                ' 18. Every later row that names it in column 5 gets its column 6
                                ' text in column 20, which is added to them when a top row
                                ' changes.
                                If StrComp(MSFgLRGST.get_TextMatrix(DS_loop, 14), "2", vbBinaryCompare) <> 0 Then

                                    MSFgLRGST.set_TextMatrix(DS_loop, 14, "2")
                                    MSFgLRGST.set_TextMatrix(DS_loop, 18, "1")

                                    For msdwingrid1Index = DS_loop + 1 To MSFgLRGST.Rows - 1
                                        If StrComp(MSFgLRGST.get_TextMatrix(msdwingrid1Index, 5), arr, vbTextCompare) = 0 Then
                                            MSFgLRGST.set_TextMatrix(msdwingrid1Index, 20, Trim(MSFgLRGST.get_TextMatrix(DS_loop, 6)))
                                        End If
Nextmsdwingrid1Index:
                                    Next msdwingrid1Index

                                End If

                                Exit For

                            End If
Nextsearchds:
                        Next DS_loop

                        ' DS_loop is -1 only when the loop ran to the end without Exit For,
                        ' meaning no earlier row starts with this key.
                        If DS_loop = -1 Then
                            modFunction.msglog(Err.Description & Space(10) & "LR2 not found", False, True)
                        End If
                        premsd = arr

                    End If
                End If

CONTPROC:
            Next j

            Temprw = rn
            defaultLR = True

            ' Walks each data row from rn while column 14 still equals gridvalueInput. For each
            ' data row, every work row is applied in turn.
            While Temprw < MWINGrid.Rows AndAlso StrComp(Trim(MWINGrid.get_TextMatrix(Temprw, 14)), Trim(gridvalueInput), vbTextCompare) = 0

                ' Rows marked ±A±EMPTY±A± in column 20 are skipped completely, so dm_thelast is
                ' not reset for them.
                If InStr(1, MWINGrid.get_TextMatrix(Temprw, 20), "±A±EMPTY±A±", vbTextCompare) = 0 Then

                    For rn = 0 To MSFgLRGST.Rows - 1
                        exist = True
                        If StrComp(Trim(MSFgLRGST.get_TextMatrix(rn, 11)), "", vbBinaryCompare) <> 0 Then

                            compnname = MSFgLRGST.get_TextMatrix(rn, 11)
                            tempvalue = MSFgLRGST.get_TextMatrix(rn, 12)
                            arr1 = Split(compnname, "»")
                            If compnname = "" Then
                                varUBound1 = -1
                            Else
                                varUBound1 = UBound(arr1)
                            End If

                            gridval = Split(tempvalue, "»")
                            If tempvalue = "" Then
                                k = -1
                            Else
                                k = UBound(gridval)
                            End If
                            ' The filter compares each stored value in column 12 with the
                            ' data-grid cell in the column named in column 11. The last split
                            ' element is empty because of the trailing », which is why the loop
                            ' stops one short.
                            For gridarrfind = LBound(arr1) To varUBound1 - 1
                                If StrComp(Trim(gridval(gridarrfind)), Trim(MWINGrid.get_TextMatrix(Temprw, arr1(gridarrfind))), vbTextCompare) <> 0 Then
                                    exist = False
                                    If rn = 0 Then
                                        Exit For
                                    End If
                                End If
                            Next gridarrfind
                            ' When work row 0 fails its filter, no other work row is applied to
                            ' this data row.
                            If Not exist And rn = 0 Then Exit For

                        End If

                        If exist Then

                            ' gridresultgst is the value for this work row. It is either the fixed
                            ' FX value or the data-grid cell in the column number held in column
                            ' 9.
                            If MSFgLRGST.get_TextMatrix(rn, 7) = "FX" Then
                                gridresultgst = MSFgLRGST.get_TextMatrix(rn, 9)
                            Else

                                gridresultgst = MWINGrid.get_TextMatrix(Temprw, MSFgLRGST.get_TextMatrix(rn, 9))
                            End If

                            ' CopyDS is the data row's column-8 text and CopyDM is the work row's
                            ' column-6 text. Both are added to the output text below.
                            CopyDS = MWINGrid.get_TextMatrix(Temprw, 8)
                            CopyDM = MSFgLRGST.get_TextMatrix(rn, 6)

                            ' Column 15 holds the value last stored for this work row. A new value
                            ' counts as a change, which decides whether separators are added to
                            ' later rows.
                            If StrComp(Trim(gridresultgst), Trim(MSFgLRGST.get_TextMatrix(rn, 15)), vbTextCompare) <> 0 Then

                                If StrComp(Trim(MSFgLRGST.get_TextMatrix(rn, 14)), "1", vbBinaryCompare) = 0 Then

                                    dm_thelast = True
                                    ' The first change of a top row only clears defaultLR. Each
                                    ' later change adds the row's column-6 text to columns 0 and
                                    ' 17 of every later work row, and clears their columns 15 and
                                    ' 8 so their next value counts as new.
                                    If Not defaultLR Then
                                        'LRentry holder
                                        Comparename = MSFgLRGST.get_TextMatrix(rn, 6)
                                        If Not StrComp(Comparename, "") = 0 Then
                                            For msdwingrid1Index = rn + 1 To MSFgLRGST.Rows - 1
                                                If StrComp(Trim(MSFgLRGST.get_TextMatrix(msdwingrid1Index, 14)), "2", vbBinaryCompare) = 0 Then
                                                    MSFgLRGST.set_TextMatrix(msdwingrid1Index, 18, "1")
                                                End If

                                                'for copying LR to all 2 corresponding rows
                                                arr = ""
                                                ' Column 6 is added only when it differs from column
                                                ' 8, the last text written after a value. This
                                                ' avoids repeating the same text twice.
                                                If Not StrComp(MSFgLRGST.get_TextMatrix(msdwingrid1Index, 6), MSFgLRGST.get_TextMatrix(msdwingrid1Index, 8)) = 0 Then
                                                    arr = MSFgLRGST.get_TextMatrix(msdwingrid1Index, 6)
                                                End If

                                                arr = arr & MSFgLRGST.get_TextMatrix(msdwingrid1Index, 20)
                                                arr = arr & Comparename
                                                MSFgLRGST.set_TextMatrix(msdwingrid1Index, 0, MSFgLRGST.get_TextMatrix(msdwingrid1Index, 0) & arr)
                                                MSFgLRGST.set_TextMatrix(msdwingrid1Index, 17, MSFgLRGST.get_TextMatrix(msdwingrid1Index, 17) & arr)
                                                MSFgLRGST.set_TextMatrix(msdwingrid1Index, 15, "")
                                                MSFgLRGST.set_TextMatrix(msdwingrid1Index, 8, "")
                                            Next msdwingrid1Index


                                        End If
                                    Else
                                        defaultLR = False
                                    End If
                                ElseIf StrComp(Trim(MSFgLRGST.get_TextMatrix(rn, 14)), "2", vbBinaryCompare) = 0 Then

                                    premsd = MSFgLRGST.get_TextMatrix(rn, 1)

                                    If StrComp(MSFgLRGST.get_TextMatrix(rn, 18), "0") = 0 Then

                                        Comparename1 = MSFgLRGST.get_TextMatrix(rn, 6)
                                        If Not StrComp(Comparename1, "") = 0 Then
                                            For msdwingrid1Index = rn + 1 To MSFgLRGST.Rows - 1

                                                If InStr(1, premsd, MSFgLRGST.get_TextMatrix(msdwingrid1Index, 5), vbTextCompare) = 1 Then

                                                    MSFgLRGST.set_TextMatrix(msdwingrid1Index, 19, "1")

                                                    'for copying LR to all 2 corresponding rows
                                                    arr = ""
                                                    If Not StrComp(MSFgLRGST.get_TextMatrix(msdwingrid1Index, 6), MSFgLRGST.get_TextMatrix(msdwingrid1Index, 8)) = 0 Then
                                                        arr = MSFgLRGST.get_TextMatrix(msdwingrid1Index, 6)
                                                    End If
                                                    arr = arr & Comparename1
                                                    MSFgLRGST.set_TextMatrix(msdwingrid1Index, 0, MSFgLRGST.get_TextMatrix(msdwingrid1Index, 0) & arr)
                                                    MSFgLRGST.set_TextMatrix(msdwingrid1Index, 17, MSFgLRGST.get_TextMatrix(msdwingrid1Index, 17) & arr)
                                                    MSFgLRGST.set_TextMatrix(msdwingrid1Index, 15, "")
                                                    MSFgLRGST.set_TextMatrix(msdwingrid1Index, 8, "")


                                                End If


                                            Next msdwingrid1Index



                                        Else

                                            For msdwingrid1Index = rn + 1 To MSFgLRGST.Rows - 1

                                                If InStr(1, premsd, MSFgLRGST.get_TextMatrix(msdwingrid1Index, 5), vbTextCompare) = 1 Then

                                                    MSFgLRGST.set_TextMatrix(msdwingrid1Index, 19, "1")

                                                End If
                                            Next msdwingrid1Index

                                        End If

                                    Else
                                        ' A parent's first change only moves column 18 to "0" and
                                        ' flags its children. Its column-6 text is added only from
                                        ' the next change onward.
                                        MSFgLRGST.set_TextMatrix(rn, 18, "0")
                                        For msdwingrid1Index = rn + 1 To MSFgLRGST.Rows - 1
                                            If InStr(1, premsd, MSFgLRGST.get_TextMatrix(msdwingrid1Index, 5), vbTextCompare) = 1 Then

                                                MSFgLRGST.set_TextMatrix(msdwingrid1Index, 19, "1")

                                            End If

                                        Next msdwingrid1Index

                                    End If

                                End If

                            Else
                                ' An unchanged value is still written unless the row is UV, so UV
                                ' rows appear only when their value changes.
                                If StrComp(Trim(MSFgLRGST.get_TextMatrix(rn, 10)), "UV", vbTextCompare) <> 0 Then
                                    exist = True
                                Else
                                    exist = False
                                End If

                            End If
                            'Amount valued filled on same grid

                            If exist Then

                                ' FV rows are written only right after their parent changed
                                ' (column 19 = "1"). Rows with no parent are written only after a
                                ' top row changed on this data row.
                                If StrComp(Trim(MSFgLRGST.get_TextMatrix(rn, 10)), "FV", vbTextCompare) <> 0 Then
                                Else
                                    If StrComp(MSFgLRGST.get_TextMatrix(rn, 5), "", vbBinaryCompare) <> 0 Then

                                        If StrComp(MSFgLRGST.get_TextMatrix(rn, 19), "1", vbBinaryCompare) <> 0 Then
                                            exist = False
                                        End If

                                    Else
                                        If Not dm_thelast Then
                                            exist = False
                                        End If
                                    End If
                                End If

                                If exist Then

                                    If StrComp(Trim(MSFgLRGST.get_TextMatrix(rn, 10)), "SM", vbTextCompare) <> 0 Then
                                    Else

                                        ' SM rows add up instead of appending, and are excluded
                                        ' from the append step below. Everything after the last
                                        ' "^" in column 0 is added to the new value. For example,
                                        ' "^100" plus 50 gives ysm1 = "^" and ISSM = "100", so the
                                        ' result is "^150".
                                        exist = False
                                        If StrComp(Trim(MSFgLRGST.get_TextMatrix(rn, KEY_NOTIFY)), "RC", vbTextCompare) = 0 Then
                                            gridresultgst = Replace(gridresultgst, ",", "")
                                        End If

                                        ysm1 = "" 'variable used to store amount in 0(d)


                                        If InStr(1, MSFgLRGST.get_TextMatrix(rn, 0), "^") > 0 Then

                                            ysm1 = Mid(MSFgLRGST.get_TextMatrix(rn, 0), 1, InStrRev(MSFgLRGST.get_TextMatrix(rn, 0), "^"))
                                            ISSM = Mid(MSFgLRGST.get_TextMatrix(rn, 0), InStrRev(MSFgLRGST.get_TextMatrix(rn, 0), "^") + 1)
                                            gridresultgst = Val(Replace(ISSM, ",", "")) + Val(gridresultgst)

                                        Else
                                            ISSM = MSFgLRGST.get_TextMatrix(rn, 0)
                                            gridresultgst = Val(Replace(ISSM, ",", "")) + Val(gridresultgst)


                                        End If

                                        If StrComp(Trim(MSFgLRGST.get_TextMatrix(rn, 13)), "", vbBinaryCompare) <> 0 Then
                                            startstring = MSFgLRGST.get_TextMatrix(rn, 13)
                                            gridresultgst = get_required_format(gridresultgst & "," & startstring & ")")
                                        End If

                                        If Trim(ysm1) <> "" Then
                                            gridresultgst = ysm1 & Val(Replace(gridresultgst, ",", ""))

                                        End If

                                        ' For SM rows, column 0 is replaced with the running total
                                        ' rather than added to. Column 17 still grows by CopyDS
                                        ' and CopyDM.
                                        MSFgLRGST.set_TextMatrix(rn, 15, gridresultgst)
                                        MSFgLRGST.set_TextMatrix(rn, 8, CopyDM)

                                        strfind = gridresultgst
                                        formulavalue1 = CopyDS & CopyDM
                                        MSFgLRGST.set_TextMatrix(rn, 0, strfind)
                                        MSFgLRGST.set_TextMatrix(rn, 17, MSFgLRGST.get_TextMatrix(rn, 17) & formulavalue1)

                                    End If

                                End If
                                ' Appending rows add the formatted value and CopyDM to column 0,
                                ' and CopyDS and CopyDM to column 17. Column 15 records the value
                                ' so that the next data row can detect a change.
                                If exist Then

                                    If StrComp(Trim(MSFgLRGST.get_TextMatrix(rn, 13)), "", vbBinaryCompare) <> 0 Then
                                        startstring = MSFgLRGST.get_TextMatrix(rn, 13)
                                        gridresultgst = get_required_format(gridresultgst & "," & startstring & ")")
                                    End If

                                    If StrComp(Trim(MSFgLRGST.get_TextMatrix(rn, KEY_NOTIFY)), "RC", vbTextCompare) = 0 Then
                                        gridresultgst = Replace(gridresultgst, ",", "")
                                    End If
                                    MSFgLRGST.set_TextMatrix(rn, 15, gridresultgst)
                                    MSFgLRGST.set_TextMatrix(rn, 8, CopyDM)

                                    strfind = gridresultgst & CopyDM
                                    formulavalue1 = CopyDS & CopyDM
                                    MSFgLRGST.set_TextMatrix(rn, 0, MSFgLRGST.get_TextMatrix(rn, 0) & strfind)
                                    MSFgLRGST.set_TextMatrix(rn, 17, MSFgLRGST.get_TextMatrix(rn, 17) & formulavalue1)
                                End If

                                strfind = ""
                                formulavalue1 = ""

                            End If

                            ' Column 19 is cleared after each use, so a parent change affects its
                            ' FV children on one data row only.
                            MSFgLRGST.set_TextMatrix(rn, 19, "0")

                        End If

                    Next rn

                    ' dm_thelast covers only the data row just processed.
                    dm_thelast = False

                End If

                Temprw = Temprw + 1
            End While

            premsd = ""
            CopyDS = ""
            CopyDM = ""
            strfind = ""

            ' Last pass: every work row gets closing text. CopyDS and CopyDM carry the column-6
            ' text of the latest top row and the latest parent row seen so far.
            For rn = 0 To MSFgLRGST.Rows - 1

                strfind = MSFgLRGST.get_TextMatrix(rn, 0)
                formulavalue1 = MSFgLRGST.get_TextMatrix(rn, 17)
                premsd = ""


                ' premsd is the row's own column-6 text. It is used when nothing was written, or
                ' when it differs from the text last appended after a value.
                If StrComp(strfind, "", vbBinaryCompare) = 0 Then
                    premsd = MSFgLRGST.get_TextMatrix(rn, 6)
                Else
                    If Not StrComp(MSFgLRGST.get_TextMatrix(rn, 6), MSFgLRGST.get_TextMatrix(rn, 8)) = 0 Then
                        premsd = MSFgLRGST.get_TextMatrix(rn, 6)
                    End If
                End If

                If StrComp(MSFgLRGST.get_TextMatrix(rn, 14), "1", vbBinaryCompare) = 0 Then
                    CopyDS = MSFgLRGST.get_TextMatrix(rn, 6)
                End If

                If StrComp(MSFgLRGST.get_TextMatrix(rn, 14), "2", vbBinaryCompare) = 0 Then
                    CopyDM = MSFgLRGST.get_TextMatrix(rn, 6)
                End If

                ' Rows with a first token get the latest top row's text. Rows that also have a
                ' parent get the parent's text before it. Top rows get only their own text.
                If StrComp(MSFgLRGST.get_TextMatrix(rn, 4), "", vbBinaryCompare) <> 0 Then


                    If StrComp(MSFgLRGST.get_TextMatrix(rn, 5), "", vbBinaryCompare) <> 0 Then
                        strfind = strfind & premsd & CopyDM & CopyDS
                        formulavalue1 = formulavalue1 & premsd & CopyDM & CopyDS
                    Else
                        strfind = strfind & premsd & CopyDS
                        formulavalue1 = formulavalue1 & premsd & CopyDS
                    End If

                Else
                    strfind = strfind & premsd
                    formulavalue1 = formulavalue1 & premsd


                End If

                ' Column 6 of MSFGforms takes the value text and column 0 takes the column-17
                ' text. Column 1 is cut at its first `LR`, so the group markers are gone before
                ' the row is registered under its plain name.
                MSFGforms.set_TextMatrix(rw + rn, 6, strfind)
                MSFGforms.set_TextMatrix(rw + rn, 0, formulavalue1)
                formreplace = MSFGforms.get_TextMatrix(rw + rn, 1)

                MSFGforms.set_TextMatrix(rw + rn, 1, Mid(formreplace, 1, InStr(1, formreplace, "`LR`", vbTextCompare) - 1))
                AddmsfgformsToDictnry(MSFGforms, MSFGforms.get_TextMatrix(rw + rn, 1), rw + rn)

            Next rn

        Else

            ' With no matching data row, each group row is only stripped of its `LR` suffix and
            ' registered, which leaves columns 0 and 6 unchanged.
            For rn = 0 To MSFgLRGST.Rows - 1
                formreplace = MSFGforms.get_TextMatrix(rw + rn, 1)
                MSFGforms.set_TextMatrix(rw + rn, 1, Mid(formreplace, 1, InStr(1, formreplace, "`LR`", vbTextCompare) - 1))
                AddmsfgformsToDictnry(MSFGforms, MSFGforms.get_TextMatrix(rw + rn, 1), rw + rn)
            Next rn

        End If

        ' For a group of 3 rows starting at row 10, rw becomes 12.
        rw = rw + MSFgLRGST.Rows - 1
        col1Arr = Nothing

        If Not rw1 = -1 Then
            frmmain.MsfgInter.Unload(rw1)
        End If

        Exit Sub
L3:
        ' This handler also runs on errors raised inside the called helpers. The temporary grid is
        ' unloaded here too, so control-array elements are not left behind.
        modFunction.msglog(Err.Description & Space(10) & "LRGST", False, True)
        If Not rw1 = -1 Then
            frmmain.MsfgInter.Unload(rw1)
        End If


    End Sub

    ' Current position of sort column c_c after the earlier list entries were moved to the front.
    Private Function LRSortColSource(ByVal Sort_cols_arr() As String, ByVal c_c As Integer) As Integer
        Dim i As Integer
        ' Starts from the listed column number. Each earlier entry moved to the front from a
        ' higher column shifts this column one place right. For example, with "5;2", entry 1
        ' starts at 2, and since 5 > 2 it becomes 3, which is where column 2 sits after column 5
        ' is moved to position 0.
        LRSortColSource = CInt(Val(Sort_cols_arr(c_c)))
        For i = LBound(Sort_cols_arr) To c_c - 1
            If Val(Sort_cols_arr(i)) > Val(Sort_cols_arr(c_c)) Then LRSortColSource = LRSortColSource + 1
        Next i
    End Function


End Module
