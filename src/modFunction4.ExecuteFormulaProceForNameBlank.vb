' Fills blank customer or supplier names in a GST grid from their GSTIN, and gathers GSTINs for
' SendDetailsToSearchTaxPayer when names are to come from the web GSP path. The procedure finds
' the category block that holds the current row and locates the GSTIN, name and GSTIN Status
' columns by their headings. In mass mode, or when no web lookup is wanted, it scans every row of
' the block against the list grid from ReturnSuplierListGrid; otherwise it works one row through
' processformula. Two temporary grids added to frmmain.MsfgInter collect GSTINs, filemodule.rowsel
' is moved to each row being worked and then put back, and the outcome is reported through
' modTB.MsgWelrezo messages.
Option Strict Off
Option Explicit On

Partial Module modFunction4

    ''' <summary>
    ''' An icur_row of 0 means no row was given, so filemodule.rowsel is used instead. When isGSP is
    ''' False and is_reupdate_case is True, the mass scan rewrites names that are already filled as
    ''' well as blank ones.
    ''' </summary>
    Public Sub ExecuteFormulaProceForNameBlank(ByVal MsfgSub As Object, _
                                  ByVal get_name_from_webgsp As Boolean, _
                                  Optional ByVal customerlist As Boolean = False, _
                                  Optional ByVal icur_row As Integer = 0, _
                                  Optional ByVal is_invalid_gstin As Boolean = False, _
                                  Optional ByRef isGSP As Boolean = False, _
                                  Optional ByRef ismass As Boolean = False, _
                                  Optional ByRef is_reupdate_case As Boolean = False)
        'This function will find out Tax payer details for Blank names
        On Error GoTo ErrHandler
        ' cr holds the category key from column 14. Consecutive rows sharing it form the block
        ' that is processed.
        Dim cr As String
        cr = ""
        Dim supplier_grid As Object
        ' supplier_grid is handed to ReturnSuplierListGrid, and its Rows and cells are read only
        ' inside that same branch.
        supplier_grid = ""
        ' Keeps the caller's filemodule.rowsel so it can be restored once every row has been
        ' visited.
        Dim irow_General_ledger_VB As Integer
        'Main variables
        Dim irow_no As Integer
        Dim istart_row As Integer
        Dim icol_gstin_no As Integer
        'function specific variables
        Dim icol_name As Integer
        Dim isearchrow As Integer
        Dim ciname As Integer
        Dim cipan As Integer
        Dim isearchstring As String
        ' Despite its name, this becomes True when at least one row with a blank name and a
        ' non-blank GSTIN was worked, whether or not a name was found for it.
        Dim flag_no_row_found As Boolean
        Dim blank_gstin_flag As Boolean
        Dim imsgwinman As Integer
        Dim MsgWinmanstring As String
        Dim customer_supplier As Integer
        Dim customer_supplier_colnum As Integer
        ' Limits processformula to the first customer row whose copied status is non-blank.
        Dim blank_fill_flag As Boolean
        ' Set only when the single selected row lies outside the category block. It is passed on
        ' to SendDetailsToSearchTaxPayer.
        Dim id_comparing As Boolean
        Dim cliname_new As Integer
        Dim cirefno_new As Integer
        Dim synchgrid As Object
        Dim synchgridColname As Object

        Dim index As Integer
        ' Each temporary grid is a new control-array element appended at UBound + 1, so existing
        ' elements are untouched. Both elements are unloaded on the early exit and at the normal
        ' end.
        index = frmmain.MsfgInter.UBound + 1
        Call frmmain.MsfgInter.Load(index)
        frmmain.MsfgInter(index).Name = getArrayGridname(frmmain.MsfgInter(index).Name, index)
        frmmain.MsfgInter(index).Rows = 0
        frmmain.MsfgInter(index).Cols = 4
        ' synchgridColname receives, in column 0, the GSTIN of each row whose name is still blank
        ' after the lookup.
        synchgridColname = frmmain.MsfgInter(index)

        Dim index1 As Integer
        index1 = frmmain.MsfgInter.UBound + 1
        Call frmmain.MsfgInter.Load(index1)
        frmmain.MsfgInter(index1).Name = getArrayGridname(frmmain.MsfgInter(index1).Name, index1)
        frmmain.MsfgInter(index1).Rows = 0
        frmmain.MsfgInter(index1).Cols = 4
        ' synchgrid receives, in column 0, every non-blank GSTIN in the block during a mass scan,
        ' whether or not that row's name was blank.
        synchgrid = frmmain.MsfgInter(index1)

        ' If the current row is a data row, its category is used and searchforcategory gives the
        ' block start. Otherwise the first data row in the grid sets both values; if there is
        ' none, cr stays "" and istart_row stays 0.
        If MsfgSub.get_TextMatrix(MsfgSub.Row, 9) = "0" Then
            cr = MsfgSub.get_TextMatrix(MsfgSub.Row, 14)
            istart_row = searchforcategory(MsfgSub, cr, 0, 0, "")
        Else
            'Find the first non heading row
            For irow_no = 0 To MsfgSub.Rows - 1
                If MsfgSub.get_TextMatrix(irow_no, 9) = "0" Then
                    cr = MsfgSub.get_TextMatrix(irow_no, 14)
                    istart_row = irow_no
                    Exit For
                End If
            Next irow_no
        End If


        ' GetGSTColnum returns -1 for a missing heading. The name heading depends on customerlist,
        ' and the GSTIN Status column is optional.
        icol_gstin_no = GetGSTColnum(MsfgSub, cr, "GSTIN", -1, istart_row)
        If customerlist Then
            icol_name = GetGSTColnum(MsfgSub, cr, "Customer Name", -1, istart_row)
        Else
            icol_name = GetGSTColnum(MsfgSub, cr, "Supplier Name", -1, istart_row)
        End If
        customer_supplier_colnum = GetGSTColnum(MsfgSub, cr, "GSTIN Status", -1, istart_row)


        If icol_gstin_no = -1 Or icol_name = -1 Then
            'Dont proceed because colname were not found  so exit
            Call frmmain.MsfgInter.Unload(index)
            Call frmmain.MsfgInter.Unload(index1)
            Exit Sub
        End If
        irow_General_ledger_VB = filemodule.rowsel
        ' Mass mode always takes the list-grid scan, and so does a non-mass call with
        ' get_name_from_webgsp False. Inside this branch, web queuing therefore happens only in
        ' mass mode.
        If ismass Or Not get_name_from_webgsp Then
            ReturnSuplierListGrid(supplier_grid, cliname_new, cirefno_new, cipan, ciname, customerlist, False, customer_supplier, 0)
            ' The scan starts at the block start, and the first row of another category ends it
            ' through the Exit For below.
            For irow_no = istart_row To MsfgSub.Rows - 1
                If Trim(MsfgSub.get_TextMatrix(irow_no, 14)) = cr Then
                    ' A row qualifies when its name is blank, or for any name when isGSP is False
                    ' and is_reupdate_case is True.
                    If Trim(MsfgSub.get_TextMatrix(irow_no, icol_name)) = "" Or (isGSP = False And is_reupdate_case = True) Then
                        If Trim(MsfgSub.get_TextMatrix(irow_no, icol_gstin_no)) <> "" Then                        ' Should not send on blank gstin
                            filemodule.rowsel = irow_no
                            If supplier_grid.Rows > 0 Then
                                ' Both sides are upper-cased with spaces removed, so " ab 12 cd "
                                ' and "AB12CD" match.
                                isearchstring = UCase(Trim(Replace(MsfgSub.get_TextMatrix(irow_no, icol_gstin_no), " ", "")))
                                ' Only list rows cliname_new through cirefno_new are searched, and
                                ' the first match wins. The list value in column cipan becomes the
                                ' name.
                                For isearchrow = cliname_new To cirefno_new
                                    If isearchstring = UCase(Trim(Replace(supplier_grid.get_TextMatrix(isearchrow, ciname), " ", ""))) Then
                                        MsfgSub.set_TextMatrix(irow_no, icol_name, supplier_grid.get_TextMatrix(isearchrow, cipan))
                                        If customerlist Then
                                            If customer_supplier_colnum <> -1 Then
                                                If customer_supplier <> -1 Then
                                                    ' The status is copied only when the status column
                                                    ' exists in MsfgSub and customer_supplier points at
                                                    ' a list column.
                                                    MsfgSub.set_TextMatrix(irow_no, customer_supplier_colnum, supplier_grid.get_TextMatrix(isearchrow, customer_supplier))
                                                    If Not blank_fill_flag Then
                                                        If Trim(MsfgSub.get_TextMatrix(irow_no, customer_supplier_colnum)) <> "" Then
                                                            ' processformula runs at most once per call, for the
                                                            ' first row whose copied status is non-blank.
                                                            processformula(MsfgSub, irow_no, False, False, False, False, False, False, "", 0)
                                                            blank_fill_flag = True
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                        Exit For
                                    End If
                                Next isearchrow
                            End If
                            ' This is set even when the list had no match for the GSTIN.
                            flag_no_row_found = True
                            If get_name_from_webgsp Then
                                If Trim(MsfgSub.get_TextMatrix(irow_no, icol_name)) = "" Then
                                    ' A name that is still blank after the lookup queues its GSTIN
                                    ' for the web search.
                                    synchgridColname.AddItem("")
                                    synchgridColname.set_TextMatrix(synchgridColname.Rows - 1, 0, Trim(MsfgSub.get_TextMatrix(irow_no, icol_gstin_no)))
                                End If
                            End If
                        Else
                            ' Rows with a blank GSTIN are skipped and only noted, which later
                            ' selects the blank-GSTIN messages.
                            blank_gstin_flag = True
                        End If
                    End If
                    ' This runs for every row in the block, including rows that did not qualify
                    ' above.
                    If get_name_from_webgsp Then
                        If Trim(MsfgSub.get_TextMatrix(irow_no, icol_gstin_no)) <> "" Then
                            synchgrid.AddItem("")
                            synchgrid.set_TextMatrix(synchgrid.Rows - 1, 0, Trim(MsfgSub.get_TextMatrix(irow_no, icol_gstin_no)))
                        End If
                    End If
                Else
                    Exit For
                End If

                'For loop end here
            Next irow_no
        Else
            ' Because 0 stands for "not given", row 0 can never be chosen explicitly through
            ' icur_row.
            If icur_row > 0 Then
                irow_no = icur_row
            Else
                irow_no = filemodule.rowsel
            End If
            If Trim(MsfgSub.get_TextMatrix(irow_no, 14)) = cr Then
                If Trim(MsfgSub.get_TextMatrix(irow_no, icol_name)) = "" Then
                    If Trim(MsfgSub.get_TextMatrix(irow_no, icol_gstin_no)) <> "" Then                        ' Should not send on blank gstin
                        filemodule.rowsel = irow_no
                        ' Here processformula tries to fill the name instead of a list lookup. If
                        ' the name is still blank afterwards, the GSTIN is queued.
                        processformula(MsfgSub, irow_no, False, False, False, False, False, False, "", 0)
                        flag_no_row_found = True
                        If Trim(MsfgSub.get_TextMatrix(irow_no, icol_name)) = "" Then
                            synchgridColname.AddItem("")
                            synchgridColname.set_TextMatrix(synchgridColname.Rows - 1, 0, Trim(MsfgSub.get_TextMatrix(irow_no, icol_gstin_no)))
                        End If
                    Else
                        blank_gstin_flag = True
                    End If
                End If
            Else
                ' A row outside the block is queued whatever its name holds, and id_comparing
                ' records that case.
                If get_name_from_webgsp = True Then
                    If Trim(MsfgSub.get_TextMatrix(irow_no, icol_gstin_no)) <> "" Then
                        id_comparing = True
                        synchgridColname.AddItem("")
                        synchgridColname.set_TextMatrix(synchgridColname.Rows - 1, 0, Trim(MsfgSub.get_TextMatrix(irow_no, icol_gstin_no)))
                    Else
                        blank_gstin_flag = True
                    End If
                End If
            End If
        End If
        ' Restores the selection saved before the scan, since the loop moved filemodule.rowsel to
        ' each worked row.
        filemodule.rowsel = irow_General_ledger_VB
        If get_name_from_webgsp Then
            ' At least one GSTIN still lacks a name.
            If (synchgridColname.Rows > 0) Then
                If ismass Then
                    If customerlist Then
                        MsgWinmanstring = "Customer Name|Customer List"
                    Else
                        MsgWinmanstring = "Supplier Name|Supplier List"
                    End If
                    ' Yes sends every GSTIN of the block (synchgrid) with True, and No sends only
                    ' the blank-name GSTINs with False. Any other answer sends nothing.
                    imsgwinman = modTB.MsgWelrezo("2208", "varname|varlist", MsgWinmanstring, "")
                    If imsgwinman = MsgBoxResult.Yes Then
                        Call SendDetailsToSearchTaxPayer(synchgrid, customerlist, isGSP, ismass, True)
                    ElseIf imsgwinman = MsgBoxResult.No Then
                        Call SendDetailsToSearchTaxPayer(synchgridColname, customerlist, isGSP, ismass, False)
                    End If

                Else
                    ' For a single row, only the queued GSTIN is sent, with id_comparing telling
                    ' whether it came from outside the block.
                    Call SendDetailsToSearchTaxPayer(synchgridColname, customerlist, isGSP, ismass, id_comparing)
                End If
            Else
                ' Rows were worked and none was left blank, so only a confirmation message is
                ' shown.
                If flag_no_row_found Then
                    If ismass Then
                        If customerlist Then
                            modTB.MsgWelrezo("1950", "", "", "") 'Message number for pre filed grid  name field for Customer
                        Else
                            modTB.MsgWelrezo("1951", "", "", "") 'Message number for pre filed grid  name field for Supplier
                        End If
                    Else
                        If customerlist Then
                            MsgWinmanstring = "Customer name|Customer List"
                        Else
                            MsgWinmanstring = "Supplier name|Supplier List"
                        End If
                        modTB.MsgWelrezo("1949", "varname|varlist", MsgWinmanstring, "")
                    End If
                Else
                    ' No row qualified, and some row was skipped for a blank GSTIN.
                    If blank_gstin_flag Then
                        If ismass Then
                            If customerlist Then
                                ' In mass mode with no GSTIN in the block, only message 2210 is
                                ' shown. Otherwise a Yes answer sends every GSTIN of the block.
                                If synchgrid.Rows = 0 Then
                                    modTB.MsgWelrezo("2210", "", "", "")
                                Else
                                    If modTB.MsgWelrezo("2209", "varname", "Customer name", "") = vbYes Then
                                        Call SendDetailsToSearchTaxPayer(synchgrid, customerlist, isGSP, ismass, True)
                                    End If
                                End If
                            Else
                                If synchgrid.Rows = 0 Then
                                    modTB.MsgWelrezo("2210", "", "", "")
                                Else
                                    If modTB.MsgWelrezo("2209", "varname", "Supplier name", "") = vbYes Then
                                        Call SendDetailsToSearchTaxPayer(synchgrid, customerlist, isGSP, ismass, True)
                                    End If
                                End If
                            End If
                        Else
                            modTB.MsgWelrezo("1932", "", "", "")
                        End If
                    Else
                        ' No row needed work and no GSTIN was blank.
                        If ismass Then
                            If customerlist Then
                                modTB.MsgWelrezo("1947", "", "", "")
                            Else
                                modTB.MsgWelrezo("1948", "", "", "")
                            End If
                        Else
                            If customerlist Then
                                MsgWinmanstring = "Customer name"
                            Else
                                MsgWinmanstring = "Supplier name"
                            End If
                            modTB.MsgWelrezo("1781", "varname", MsgWinmanstring, "")
                        End If
                    End If
                End If


            End If
        Else
            'get_name_from_webgsp = False then do not call GSP prefil data only show messages
            If Not ismass Then
                ' Without a web lookup only messages are shown, and the is_invalid_gstin flag
                ' chooses which one.
                If is_invalid_gstin = True Then
                    modTB.MsgWelrezo("1933", "", "", "")
                Else
                    If customerlist Then
                        MsgWinmanstring = "Customer name|Customer List"
                    Else
                        MsgWinmanstring = "Supplier name|Supplier List"
                    End If
                    modTB.MsgWelrezo("1782", "varname|varlist", MsgWinmanstring, "")
                End If
            Else
                ' MsgWinmanstring is reused here to hold a message number, which is shown once
                ' after the choice.
                If is_invalid_gstin Then
                    If customerlist Then
                        MsgWinmanstring = "1937"
                    Else
                        MsgWinmanstring = "1938"
                    End If
                Else
                    If customerlist Then
                        MsgWinmanstring = "1945"
                    Else
                        MsgWinmanstring = "1944" ' message no for blank entry if do not call gsp
                    End If
                End If
                modTB.MsgWelrezo(MsgWinmanstring, "", "", "")

            End If
        End If

        '' Set synchroniz grid after processing
        Call frmmain.MsfgInter.Unload(index)
        synchgridColname = Nothing
        Call frmmain.MsfgInter.Unload(index1)
        synchgrid = Nothing
        Exit Sub
ErrHandler:
        ' Any runtime error ends the procedure here, logging the error description followed by ten
        ' spaces and the procedure name.
        msglog(Err.Description + Space(10) + "ExecuteFormulaProceForNameBlank", False, True)

    End Sub
End Module
