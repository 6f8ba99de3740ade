' Loads a client file from an earlier year into the main grid and the main form, then runs the
' year-change pipeline over it. The procedure first clears the form, its counters, the head check
' boxes and the yearchange table. It then reads fixed-length client_info records from the binary
' file in order: a client record goes into the name text boxes, ten index records become grid
' rows, and the record at position 2 sets the head check boxes and combos. After the file is
' closed, it appends head rows from mainwindow and runs the yrch helpers on con1 and
' MDIItax.MSFGYRCH. After that come version conversion, trial-balance copying and locking. Global
' flags such as Gridfocus, headalreadyselected, fResStatus, swLoading and PrevYearImporting are
' raised around steps and reset on every exit, and errors go to file_err_yrch.
Partial Module ModYrch
    ''' <summary>
    ''' fversion is the version text of the file being read; several gates below compare it as text
    ''' with version literals, so it must have the same dotted form as those literals.
    ''' </summary>
    Public Sub getfromoldfileyrch(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal filename As String, ByVal fversion As String)

        Dim rs As ADODB.Recordset
        Dim open1 As Integer
        Dim tick1, pos As Integer
        Dim lfpos As Integer
        Dim headcode1 As String
        Dim address1 As String
        Dim address2 As String
        Dim address3 As String
        Dim pan As String
        Dim subindex As String
        Dim i As filemodule.client_info
        Dim j As filemodule.client_info
        Dim counter As Integer
        Dim columntwo As String
        Dim columnthree As String
        Dim columnfour As String
        Dim columnfive As String
        Dim con1 As ADODB.Connection
        Dim oldformslist As Collection
        Dim countrygridrow As Integer
        Dim oldvalue1 As Integer
        Dim checkflag As Boolean
        Dim currentrecord As Integer
        Dim recordindex As Integer
        Dim countgridrows As Integer
        Dim tmpFullImportCtl As AxwingridCAERPV1.Axwingrid = Nothing
        Dim count_grid_row As Integer
        Dim fldReadWithYN_end As Boolean
        Dim grid_Save_int_from_to As Integer
        Dim convTo_int As Integer
        Dim tmpTrBalGrid_int As Integer
        Dim tmp_result As String
        Dim over_yr_change As Boolean

        Dim tmp_prev_filetype As Byte
        Dim prev_filetype_conv As Byte


        ' From here, errors jump to the single handler at the end. The only exception is the
        ' unload loop, which switches to Resume Next and then restores this handler.
        On Error GoTo file_err_yrch

        i = Nothing 'ADDED ON 20060310 FOR q for a new open after client_info was not showing in goto dialog box
        Dim qms As Boolean
        ' Eleven slots (0 to 10), filled by set_array_yrch. The same array goes to DueDateYrch,
        ' getinputsfromfileyrch, getformula_processed_yrch and messages_yrch, and is erased once
        ' formula processing is done.
        Dim fldRead_for_imp_indx3(10) As Integer
        fldReadWithYN_end = False
        ' Stays 1 for the whole import; the mass-import early exit, the normal end and the error
        ' handler each set it back to 0.
        PrevYearImporting = 1

        ' qms keeps the incoming Gridfocus so the error handler can put it back.
        qms = Gridfocus
        address1 = ""
        address2 = ""
        address3 = ""
        pan = ""

        DeleteBlankFlexRowsYRCH(MDIItax.MSFGYRCH)

        ' Must run before any helper that receives fldRead_for_imp_indx3, because they all read
        ' the slots filled here.
        Call set_array_yrch(fldRead_for_imp_indx3)

        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' Empties the forms grid down to its header row.
        cleargrid(MDIItax.MSFGforms)
        MDIItax.MSFGforms.Rows = 1
        MDIItax.MSFGforms.set_TextMatrix(0, 0, "") ' fix for msflexgrid default display issue
        columntwo = (Mid(Trim(frmmain.txtname(2).Text), 3, 2) & Mid(Trim(frmmain.txtname(2).Text), 8, 2))
        con1 = Nothing
        ' con1 is an alias of conRpt; every yrch helper below receives con1, while the head query
        ' after closefile uses con.
        con1 = conRpt

        ' Nulls the per-import columns of every yearchange row, so values left by an earlier
        ' import cannot mix with the ones this import writes.
        con1.Execute("UPDATE yearchange SET [values] = Null, Updated = Null, arindexposition = Null, PrevIpIdentity = Null")

        columntwo = ""
        ' Unloads the runtime-loaded elements 1 to UBound of the MSFGsw control array, keeping
        ' element 0. When UBound is 0, the loop body does not run.
        recordindex = frmmain.MSFGsw.UBound
        For countgridrows = 1 To recordindex
            On Error Resume Next 'IF no record incurrent grid.recordcount fails.so avoiding error box with this code
            frmmain.MSFGsw.Unload(countgridrows)
        Next countgridrows
        On Error GoTo 0 'resume to normal error handling procedure
        On Error GoTo file_err_yrch

        ' checkflag is set True here and is not changed anywhere in this procedure, so every read
        ' guarded by it takes place.
        filetypechanged = False
        Newfileonmenuclick = 0
        Upload_sts_msgshown = 0
        checkflag = True

        frmArrayIndex = 0 'reset to 0 for every new file imp.can contain 5 latest opened files.
        rowsel = 20
        rowselmain = 0
        colselmain = 0 ' reset the value for each new file opened
        colsel = 0 ' reset the value for each new file opened
        totalrowsinmaingrid = 0 'reset the value for each new file opened
        frmmain.lstDuedate.Items.Clear() 'reset the listbox each new file opened
        fResStatus = True 'for duedate initialization for every file
        frmmain.lstDuedate.ResetText()
        fResStatus = False
        frmmain.lstDuedate.Text = "" 'reset the duedate text box for a new file  opened
        msfg1.Clear() 'reset the main grid for a new file  opened
        msfg1.Rows = 0 'reset the main grid for a new file  opened
        msfg1.Refresh() 'reset the main grid for a new file  opened

        ' Head counters and combo counters start from zero. The head record read later sets the
        ' combo counters again from the file.
        headsselected = 0

        cntSalary = 0
        cntHouse = 0
        cntBusiness = 0
        cntCapitalgain = 0
        cntSalarycombo = 0
        cntSelfOccupiedcombo = 0
        cntLetoutcombo = 0
        cntBusinesscombo = 0
        cntProfessioncombo = 0
        cntLongtermcombo = 0
        cntShorttermcombo = 0

        'reset the combo box values for a newfile opened
        frmmain.cmbArray(0).Text = "1" 'salary  combo reset value
        frmmain.cmbArray(6).Text = "1"
        frmmain.cmbArray(1).Text = "1" 'house  combo reset value
        frmmain.cmbArray(2).Text = "1" 'letout combo reset value
        frmmain.cmbArray(3).Text = "1" 'business combo reset value
        frmmain.cmbArray(4).Text = "1" 'profession combo reset value
        frmmain.cmbArray(5).Text = "1" 'capital gain combo reset value
        frmmain.frarevised.Visible = False

        headalreadyselected = True
        ' Each box is cleared with headalreadyselected raised, so any code that reads the flag
        ' while CheckState changes sees it set. Box 9 is not cleared here, and box 10 is cleared
        ' only in the GST branch.
        frmmain.ChkArray(0).CheckState = System.Windows.Forms.CheckState.Unchecked 'to uncheck the check box since already all are deselected
        headalreadyselected = False 'since all are deselected

        headalreadyselected = True
        frmmain.ChkArray(1).CheckState = System.Windows.Forms.CheckState.Unchecked
        headalreadyselected = False

        headalreadyselected = True
        frmmain.ChkArray(2).CheckState = System.Windows.Forms.CheckState.Unchecked
        headalreadyselected = False

        headalreadyselected = True
        frmmain.ChkArray(3).CheckState = System.Windows.Forms.CheckState.Unchecked
        headalreadyselected = False

        headalreadyselected = True
        frmmain.ChkArray(4).CheckState = System.Windows.Forms.CheckState.Unchecked
        headalreadyselected = False

        headalreadyselected = True
        frmmain.ChkArray(5).CheckState = System.Windows.Forms.CheckState.Unchecked
        headalreadyselected = False

        headalreadyselected = True
        frmmain.ChkArray(6).CheckState = System.Windows.Forms.CheckState.Unchecked
        headalreadyselected = False

        headalreadyselected = True
        frmmain.ChkArray(7).CheckState = System.Windows.Forms.CheckState.Unchecked
        headalreadyselected = False

        headalreadyselected = True
        frmmain.ChkArray(8).CheckState = System.Windows.Forms.CheckState.Unchecked
        headalreadyselected = False

        ' In the GST build, Gridfocus is forced True while box 10 is cleared and the QRMP list
        ' emptied, and the saved value is then put back.
        If GST_Software = 1 Then
            qms = Gridfocus
            Gridfocus = True
            frmmain.ChkArray(10).CheckState = System.Windows.Forms.CheckState.Unchecked
            Call set_QRMPlist("")
            Gridfocus = qms
        End If
        ' Every head combo starts disabled. The head record read from the file enables only the
        ' combos whose check box it ticks.
        frmmain.cmbArray(0).Enabled = False
        frmmain.cmbArray(6).Enabled = False
        frmmain.cmbArray(1).Enabled = False
        frmmain.cmbArray(2).Enabled = False
        frmmain.cmbArray(3).Enabled = False
        frmmain.cmbArray(4).Enabled = False
        frmmain.cmbArray(5).Enabled = False

        'http://support.microsoft.com/kb/q194549 for record length property in open stmt.
        open1 = FreeFile()
        ' The record length equals Len(i), so each FileGet fills one whole client_info record. The
        ' file number is copied to grid_Save_int_from_to so the handler closes the file only while
        ' it is still open.
        FileOpen(open1, filename, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, Len(i))
        grid_Save_int_from_to = open1
        If 0 < 1 Then
            'Old files(prev,5th all version,4thAY and lowerversions) reading part
            '8th & #th ay 4th 5th 6th 7th ay old version files

            If checkflag = True Then FileGet(open1, i)

            ' If the first record is the ENDOFFILE marker, an AUTORECOVER path (tested
            ' case-insensitively) goes straight to closefile and skips all form filling. Any other
            ' path reads the next record in its place, or goes to closefile at end of file.
            If Trim(i.fieldname) = "ENDOFFILE" Then
                If InStr(1, UCase(filename), "AUTORECOVER", vbBinaryCompare) > 0 Then
                    GoTo closefile
                Else
                    If EOF(open1) = False Then

                        FileGet(open1, i)

                    Else
                        GoTo closefile
                    End If


                End If

            End If

            '20031018 following line reads encrypted/new  records
            If checkflag = True Then i = fileencrypt(i, 1)

            ' A record counts as the client record when its windowname contains CLIENT or the
            ' second marker, ignoring case. If it contains neither, the form fields are left as
            ' they were reset.
            If InStr(1, UCase(Trim(i.windowname)), "CLIENT") > 0 Or InStr(1, UCase(Trim(i.windowname)), "WELREZO") > 0 Then
                If GST_Software = 1 Then
                    frmmain.txtname(12).Text = Trim(i.formula)

                    Gridfocus = True
                    frmmain.txtname(11).Text = Trim(i.value)
                    ' Keeps the loaded GSTIN behind a "$%$" prefix for later comparison after
                    ' edits.
                    GSTINStrBeforeEdit = "$%$" + frmmain.txtname(11).Text
                    ' From AY 2024, the single inputvalidation text "SUPPLIER TAXABLE AT 6%" is
                    ' shown under another label. Every other value, and every earlier year, shows
                    ' the trimmed stored text.
                    If (ay_First_part >= 2024) AndAlso (UCase(Trim(i.inputvalidation)) = "SUPPLIER TAXABLE AT 6%") Then
                        frmmain.Label1(28).Text = "Composition Supplier"
                    Else
                        frmmain.Label1(28).Text = Trim(i.inputvalidation)
                    End If
                    ' For AY 2020 and earlier, a non-blank col2 is read as the numeric state of
                    ' box 9. Text that CShort cannot convert raises an error and lands in
                    ' file_err_yrch.
                    If Not Trim(i.col2) = "" And ay_First_part <= 2020 Then
                        frmmain.ChkArray(9).CheckState = CShort(Trim(i.col2))
                    Else
                        frmmain.ChkArray(9).CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If

                    If frmmain.ChkArray(9).CheckState = System.Windows.Forms.CheckState.Checked Then
                        frmmain.txtname(18).Text = "Apr-Jun"
                    End If


                    ' over_yr_change stays False unless category equals 1. It then becomes True
                    ' for AY 2021 in every case, and for AY 2022 and later only when output holds
                    ' 03 as a whole comma-separated item.
                    If check_condition_cdbl(1, Trim(i.category), "EQUAL") Then 'On Error Change From Yes = 1
                        If ay_First_part = 2021 Then
                            over_yr_change = True
                        Else
                            ' The list is wrapped in commas so that only a whole item matches:
                            ' output "06,09,03" becomes ",06,09,03," and contains ",03,", while
                            ' "030" does not.
                            If ay_First_part >= 2022 And (InStr(1, "," & i.output & ",", ",03,", vbBinaryCompare) > 0) Then
                                over_yr_change = True
                            End If
                        End If
                        If over_yr_change = True Then
                            Call set_QRMPlist("06,09,12,03")
                            frmmain.ChkArray(10).CheckState = System.Windows.Forms.CheckState.Checked
                        Else
                            Call set_QRMPlist("")
                            frmmain.ChkArray(10).CheckState = System.Windows.Forms.CheckState.Unchecked
                        End If
                    Else
                        frmmain.ChkArray(10).CheckState = System.Windows.Forms.CheckState.Unchecked
                        ' When category is not 1, box 10 is cleared in every case, but the QRMP
                        ' list is emptied only from AY 2021 on.
                        If ay_First_part >= 2021 Then Call set_QRMPlist("")
                    End If
                    frmmain.Quarter_chkboxVsblty()
                    Call hide_unhide_customer_goods_list()
                    Call set_qrmp_controls_visibility()
                    Gridfocus = False

                    frmmain.txtname(14).Text = Trim(i.subtomain)

                    ' A blank status is replaced before the status check below, so that check
                    ' compares against "Local Authority" rather than an empty text.
                    If Trim(i.messages) = "" Then
                        i.messages = "Local Authority" 'reset the status to required
                    End If
                Else
                    ' In the non-GST build, the same record fields go to a different set of text
                    ' boxes than in the GST build, and Gridfocus is raised only around the date of
                    ' birth, col2 and the AY-specific fields.
                    frmmain.txtname(0).Text = Trim(i.formula)
                    frmmain.txtname(1).Text = Trim(i.value)
                    Gridfocus = True
                    frmmain.txtname(3).Text = Trim(i.inputvalidation)
                    Gridfocus = False
                    frmmain.txtname(4).Text = Trim(i.condition) 'b_condition filled in name window i.condition.
                    frmmain.txtname(5).Text = Trim(i.in_dex)

                    ' A stored "0" in col2 is shown as an empty box instead of the digit.
                    If Not Trim(i.col2) = "0" Then
                        Gridfocus = True
                        frmmain.txtname(8).Text = Trim(i.col2)
                        Gridfocus = False
                    Else
                        frmmain.txtname(8).Text = ""
                    End If

                    Gridfocus = True

                    ' For AY 2024, box 22 is filled from the GC_Fill_Area_Locality formula, and
                    ' the address in box 4 is split into three parts and written back one part per
                    ' line. From AY 2025 on, box 22 comes from reportrowhide. Earlier years leave
                    ' box 22 unchanged.
                    If ay_First_part = "2024" Then
                        frmmain.txtname(22).Text = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_Fill_Area_Locality", ""))

                        Newusr_AddressSplit_Upto2324(frmmain.txtname(4).Text, address1, address2, address3, pan, 1)

                        frmmain.txtname(4).Text = address1 & vbNewLine & address2 & vbNewLine & address3
                    ElseIf ay_First_part > "2024" Then
                        frmmain.txtname(22).Text = i.reportrowhide
                    End If

                    frmmain.txtname(6).Text = Trim(i.in_put)
                    Gridfocus = False
                    ' The output field goes to box 7 up to AY 2019 and to box 19 from AY 2020. The
                    ' chkState tick is applied only when the year also reaches 2050.
                    If ay_First_part <= 2019 Then
                        frmmain.txtname(7).Text = Trim(i.output)
                    Else
                        frmmain.txtname(19).Text = Trim(i.output)
                        If ay_First_part >= "2050" Then
                            If UCase(Trim(frmmain.txtname(19).Text)) = "STATE OUTSIDE INDIA" Then
                                Gridfocus = True
                                frmmain.chkState.CheckState = System.Windows.Forms.CheckState.Checked
                                frmmain.chkState.ForeColor = System.Drawing.Color.Black
                                Gridfocus = False
                            End If
                        End If
                    End If
                    frmmain.txtname(9).Text = Trim(i.subtomain)

                    ' fResStatus is raised while both options are cleared and then set from
                    ' display and mergeflag, each stored as "1" when chosen.
                    fResStatus = True
                    frmmain.optmale.Checked = False
                    frmmain.optfemale.Checked = False

                    If Trim(i.display) = "1" Then frmmain.optmale.Checked = True
                    If Trim(i.mergeflag) = "1" Then frmmain.optfemale.Checked = True

                    fResStatus = False

                End If
                ' select_status is updated first, and then forstatuschange runs. If the status
                ' already matches, the call happens only when the label differs from subinmain, or
                ' from messages when subinmain is blank. For example, with select_status
                ' "Individual", messages "Individual", subinmain "" and label "HUF", the call is
                ' made with an empty last argument.
                If select_status <> Trim(i.messages) Then
                    select_status = Trim(i.messages)

                    Call forstatuschange(select_status, True, False, i.subinmain)
                Else
                    If Trim(i.subinmain) <> "" Then
                        If frmmain.lblchangestatus.Text <> Trim(i.subinmain) Then
                            Call forstatuschange(select_status, True, False, i.subinmain)
                        End If
                    Else
                        If frmmain.lblchangestatus.Text <> Trim(i.messages) Then
                            Call forstatuschange(select_status, True, False, "")
                        End If
                    End If
                End If

                If GST_Software = 0 Then
                    If Not Trim(frmmain.txtname(3).Text) = "" Then
                        ' Builds 31 March of the year taken from the first four characters of box
                        ' 2 (text starting "2024" gives 31/03/2024) and passes it with the date of
                        ' birth from box 3. This runs only when box 3 is not blank.
                        Call select_chkSenior_basedon_DOB(frmmain, CStr(DateSerial(Val(Mid(Trim(frmmain.txtname(2).Text), 1, 4)), 3, 31)), CStr(CDate(datevalidity(Trim(frmmain.txtname(3).Text)))), "", "", False)
                    End If

                    'Added for resident status change in file open for salary AY 06-07 on 20060629 : Start
                    If Not (Val(Mid(frmmain.txtname(2).Text, 1, 4)) > 2005 And (UCase(select_status) = "INDIVIDUAL" Or UCase(Trim(frmmain.lblchangestatus.Text)) = "FOREIGN COMPANY")) Then

                        If Not (UCase(select_status) = "AOP" Or UCase(select_status) = "BOI" Or UCase(select_status) = "PDT" Or UCase(select_status) = "AOP-MMR" Or UCase(select_status) = "BOI-MMR" Or UCase(select_status) = "PDT-MMR" Or UCase(select_status) = "PARTNERSHIP FIRM" Or UCase(select_status) = "HUF" Or UCase(select_status) = "TRUST" Or UCase(select_status) = "ARTIFICIAL JURIDICAL PERSON") Then
                            If UCase(Trim(i.fieldtype)) = "02-NON RESIDENT" Then
                                frmmain.cmbResStatus.Items.Insert(1, "02-Non Resident")
                            End If
                        End If
                    End If
                    'Added for resident status change in file open for salary AY 06-07 on 20060629 : End
                    fResStatus = True
                    ' A blank fieldtype leaves the combo as it is and sets tmp_prev_filetype. The
                    ' status is then matched later from grid row 0 column 15, after the index rows
                    ' are loaded.
                    If Not Trim(i.fieldtype) = "" Then
                        ' cmbResVal collects a timestamped trace of the combo text before and
                        ' after each assignment in this procedure.
                        cmbResVal = cmbResVal & " getfromoldfileyrch_bfr1: " & frmmain.cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
                        frmmain.cmbResStatus.Text = Trim(i.fieldtype)
                        cmbResVal = cmbResVal & " getfromoldfileyrch_aftr1: " & frmmain.cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
                    Else
                        tmp_prev_filetype = 1
                    End If
                    fResStatus = False

                    Call set_dof()
                End If

            End If

        End If

        ' This read moves past one more record, so the ten index rows start at the record after
        ' it.
        FileGet(open1, i)
        countgridrows = 1
        'Till 10th row in index is stored in mainwindow table.
        'do while counter<no of rows in mainwindow.
        Do While countgridrows <= 10
            If checkflag = True Then
                FileGet(open1, i)

                i = fileencrypt(i, 1)

                columntwo = Trim(i.col2)
                columnthree = Trim(i.col3)
                columnfour = Trim(i.col4)
                columnfive = Trim(i.col5)
                subindex = CStr(countgridrows)
                ' The counter is zero-padded to two digits: row 3 gives "0.03.00.00.00.00" and row
                ' 10 gives "0.10.00.00.00.00".
                If Len(Trim(subindex)) < 2 Then subindex = "0" & subindex
                subindex = "0." & subindex & ".00.00.00.00"
                j = i

                With msfg1
                    'adding all the gridrows  column by column to the main grid...
                    .Rows = .Rows + 1
                    ' The new row index is Rows - 1 because rows count from 0.
                    countrygridrow = .Rows - 1 'msflexgrid row index starts with 0
                    .set_TextMatrix(countrygridrow, 0, Trim(i.foldsign))
                    .set_TextMatrix(countrygridrow, 1, Trim(i.fieldname))
                    .set_TextMatrix(countrygridrow, 2, columntwo)
                    .set_TextMatrix(countrygridrow, 3, columnthree)
                    .set_TextMatrix(countrygridrow, 4, columnfour)
                    .set_TextMatrix(countrygridrow, 5, columnfive)
                    .set_TextMatrix(countrygridrow, 6, Trim(i.subwindowvalue1))
                    .set_TextMatrix(countrygridrow, 7, Trim(i.subwindowvalue2))
                    .set_TextMatrix(countrygridrow, 8, Trim(subindex))
                    .set_TextMatrix(countrygridrow, 9, Trim(i.display))
                    .set_TextMatrix(countrygridrow, 10, Trim(i.fieldtype))
                    .set_TextMatrix(countrygridrow, 11, Trim(i.in_put))
                    .set_TextMatrix(countrygridrow, 12, Trim(i.output))
                    .set_TextMatrix(countrygridrow, 13, Trim(i.formula))
                    .set_TextMatrix(countrygridrow, 14, Trim(i.category))
                    .set_TextMatrix(countrygridrow, 15, Trim(i.inputvalidation))
                    .set_TextMatrix(countrygridrow, 16, Trim(i.subwindowformulaflow))
                    .set_TextMatrix(countrygridrow, 17, Trim(i.subwindow))
                    .set_TextMatrix(countrygridrow, 18, "0")
                    .set_TextMatrix(countrygridrow, 19, Trim(i.condition))
                    .set_TextMatrix(countrygridrow, 20, Trim(i.value))
                    .set_TextMatrix(countrygridrow, 21, Trim(i.formulaflow))
                    .set_TextMatrix(countrygridrow, 22, Trim(i.rowhide))
                    .set_TextMatrix(countrygridrow, 23, Trim(i.showoutput))
                    .set_TextMatrix(countrygridrow, 24, Trim(i.messages))
                    .set_TextMatrix(countrygridrow, 25, Trim(i.reportcolumnorder))
                    .set_TextMatrix(countrygridrow, 26, Trim(i.underline))
                    .set_TextMatrix(countrygridrow, 27, Trim(i.spaces))
                    .set_TextMatrix(countrygridrow, 28, Trim(i.changedtext))
                    .set_TextMatrix(countrygridrow, 29, Trim(i.subinmain))
                    .set_TextMatrix(countrygridrow, 30, Trim(i.reportrowhide))
                    .set_TextMatrix(countrygridrow, 31, Trim(i.subtomain))
                    .set_TextMatrix(countrygridrow, 32, "")
                    .set_TextMatrix(countrygridrow, 33, "")
                    .set_TextMatrix(countrygridrow, 34, Trim(i.priority))
                    countrygridrow = 0
                End With

            End If
            countgridrows = countgridrows + 1
        Loop
        'this code is to remove 17,31,34 columns of data added from  versions 2.0.6 to 2.2.0 in main grid
        'as columns 32 and 33 were added in the latest version,but the user is importing 5/5.2 series of ay 2008-2009
        'means columns added in the latest version were not present in that grid so we are clearing
        'columns 17,31,34 in 5.2 file ay 08-09 .we found this column values added by older version since
        'it is common for all versions version look into the matter ......
        ' And binds first: AY 2018 always, AY 2019 only for files older than "5.2.4", as the
        ' row-4 layout check in modFunction.getfromfile (AY 2017 and earlier always, 2018 below "5.2.4").
        If Val(Mid(frmmain.txtname(2).Text, 1, 4)) = 2018 Or Val(Mid(frmmain.txtname(2).Text, 1, 4)) = 2019 And fversion < "5.2.4" Then
            msfg1.set_TextMatrix(4, 17, "")
            msfg1.set_TextMatrix(4, 31, "")
            msfg1.set_TextMatrix(4, 34, "")
        End If
        ' For non-GST AY 2024 files, a non-blank box 22 (the locality filled above) is passed to
        ' Save_PincodeDetails.
        If GST_Software = 0 AndAlso ay_First_part = CDbl("2024") Then
            If Trim(frmmain.txtname(22).Text) <> "" Then
                Call Save_PincodeDetails(22)
            End If
        End If
        If GST_Software = 0 Then
            ' This runs only when the client record had a blank fieldtype. It picks the combo item
            ' whose text after the first "-" equals grid row 0 column 15, ignoring case. The first
            ' match wins.
            If tmp_prev_filetype = 1 Then
                tmp_prev_filetype = 0
                If Trim(msfg1.get_TextMatrix(0, 15)) <> "" Then
                    For counter = 0 To frmmain.cmbResStatus.Items.Count - 1
                        ' For the item "02-Non Resident", InStr finds the dash at position 3, Mid
                        ' takes "Non Resident" from position 4, and that is compared with "NON
                        ' RESIDENT" in upper case.
                        If UCase(Trim(Mid(frmmain.cmbResStatus.Items(counter), InStr(1, frmmain.cmbResStatus.Items(counter), "-", vbBinaryCompare) + 1))) = UCase(Trim(msfg1.get_TextMatrix(0, 15))) Then
                            fResStatus = True
                            cmbResVal = cmbResVal & " getfromoldfileyrch_bfr2: " & frmmain.cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
                            frmmain.cmbResStatus.Text = frmmain.cmbResStatus.Items(counter)
                            cmbResVal = cmbResVal & " getfromoldfileyrch_aftr2: " & frmmain.cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
                            fResStatus = False
                            Exit For

                        End If
                    Next counter
                Else

                    ' If the grid holds no status to match either, the import is abandoned through
                    ' the handler, which closes the file, logs the error and reports the file as
                    ' damaged.
                    GoTo file_err_yrch
                End If
            End If
        End If
        'imports latest tb if any present in imported client, also tbbchk is made 1 here
        Call ImportHistorySaveToGrid("SARAL", False)
        frmmain.zeroindextogrid()

        If checkflag = True Then
            ' Reading record 1 by number sets the position there, so the following FileGet always
            ' takes record 2 as the head record, however many records were read before.
            FileGet(open1, i, 1)
            FileGet(open1, i)
            i = fileencrypt(i, 1)
        End If

        'if current record is a head record then read this record and place the values of tick boxes
        If UCase(Trim(i.windowname)) = "HEAD" Then
            lfpos = 1
            pos = InStr(lfpos, Trim(i.in_dex), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.in_dex), lfpos, pos - 1))
            frmmain.ChkArray(0).CheckState = tick1
            If tick1 = 1 Then
                frmmain.cmbArray(0).Enabled = True
            End If
            lfpos = pos + 1
            pos = InStr(lfpos, Trim(i.in_dex), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.in_dex), lfpos, pos - 1))
            frmmain.ChkArray(1).CheckState = tick1

            ' The second flag drives box 1 in every year, but its combo (6) is enabled only from
            ' AY 2021.
            If tick1 = 1 And ay_First_part >= 2021 Then
                frmmain.cmbArray(6).Enabled = True
            End If
            lfpos = pos + 1
            pos = InStr(lfpos, Trim(i.in_dex), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.in_dex), lfpos, pos - 1))

            frmmain.ChkArray(2).CheckState = tick1
            If tick1 = 1 Then
                frmmain.cmbArray(1).Enabled = True
            End If
            lfpos = pos + 1
            pos = InStr(lfpos, Trim(i.in_dex), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.in_dex), lfpos, pos - 1))
            ' The fourth flag goes to box 4 and the fifth to box 5, each enabling its combo. The
            ' sixth goes to box 3, which has no combo to enable.
            frmmain.ChkArray(4).CheckState = tick1
            If tick1 = 1 Then
                frmmain.cmbArray(2).Enabled = True
            End If
            'business = 4,profession = 5th tick box.
            lfpos = pos + 1
            pos = InStr(lfpos, Trim(i.in_dex), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.in_dex), lfpos, pos - 1))
            frmmain.ChkArray(5).CheckState = tick1
            If tick1 = 1 Then
                frmmain.cmbArray(3).Enabled = True
            End If
            lfpos = pos + 1
            pos = InStr(lfpos, Trim(i.in_dex), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.in_dex), lfpos, pos - 1))
            frmmain.ChkArray(3).CheckState = tick1
            ''7th box 8th box 9th box unused so pos manipulated only here and made every val as 1

            lfpos = pos + 1
            ' The seventh and eighth flags are read only to move lfpos forward. The ninth is left
            ' in tick1 for box 8.
            pos = InStr(lfpos, Trim(i.in_dex), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.in_dex), lfpos, pos - 1))

            lfpos = pos + 1
            pos = InStr(lfpos, Trim(i.in_dex), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.in_dex), lfpos, pos - 1))

            lfpos = pos + 1
            pos = InStr(lfpos, Trim(i.in_dex), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.in_dex), lfpos, pos - 1))

            ' Box 8 is cleared with the flag raised before it takes the ninth flag, so it leaves
            ' this block with exactly the stored state.
            headalreadyselected = True
            frmmain.ChkArray(8).CheckState = System.Windows.Forms.CheckState.Unchecked 'to uncheck the check box since already all are deselected
            headalreadyselected = False 'since all are deselected

            frmmain.ChkArray(8).CheckState = tick1

            'following statements select the combo values for all the heads.
            lfpos = 1
            ' category uses the same dash layout and gives each head its combo count. comboclick
            ' runs only for heads whose box is ticked, and the old-value variable is then updated
            ' to the loaded count.
            pos = InStr(lfpos, Trim(i.category), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.category), lfpos, pos - 1))
            ' The prior value passed to comboclick is 1, the same value cmbArray(0) was reset to
            ' above.
            oldvalueSalary = 1
            frmmain.cmbArray(0).Text = tick1
            If frmmain.ChkArray(0).CheckState = System.Windows.Forms.CheckState.Checked Then
                comboselected = "SALARY"
                Call comboclick(msfg1, frmmain.cmbArray(0), oldvalueSalary, salaryhead.Value)
            End If
            oldvalueSalary = tick1 'fix to show if status changed after file is opened
            cntSalarycombo = tick1

            ' Files for AY 2021 and later store an extra self-occupied count as the second piece.
            ' In earlier files the let-out count is second, so the later pieces move up by one
            ' place.
            If ay_First_part >= 2021 Then
                lfpos = pos + 1
                pos = InStr(lfpos, Trim(i.category), "-", vbBinaryCompare)
                tick1 = Val(Mid(Trim(i.category), lfpos, pos - 1))
                frmmain.cmbArray(6).Text = tick1
                If frmmain.ChkArray(1).CheckState = System.Windows.Forms.CheckState.Checked Then
                    comboselected = "SELFOCCUPIED"
                    Call comboclick(msfg1, frmmain.cmbArray(6), oldvalueSelfOccupied, househead.Value)
                End If
                oldvalueSelfOccupied = tick1 'fix to show if status changed after file is opened
                cntSelfOccupiedcombo = tick1
            End If

            lfpos = pos + 1
            pos = InStr(lfpos, Trim(i.category), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.category), lfpos, pos - 1))
            frmmain.cmbArray(1).Text = tick1
            If frmmain.ChkArray(2).CheckState = System.Windows.Forms.CheckState.Checked Then
                comboselected = "LETOUTPROPERTY"
                Call comboclick(msfg1, frmmain.cmbArray(1), oldvalueLetout, househead.Value)
            End If
            oldvalueLetout = tick1 'fix to show if status changed after file is opened
            cntLetoutcombo = tick1
            lfpos = pos + 1
            pos = InStr(lfpos, Trim(i.category), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.category), lfpos, pos - 1))
            frmmain.cmbArray(2).Text = tick1
            If frmmain.ChkArray(4).CheckState = System.Windows.Forms.CheckState.Checked Then
                comboselected = "BUSINESS"
                Call comboclick(msfg1, frmmain.cmbArray(2), oldvalueBusiness, businesshead.Value)
            End If
            oldvalueBusiness = tick1 'fix to show if status changed after file is opened
            cntBusinesscombo = tick1
            lfpos = pos + 1
            pos = InStr(lfpos, Trim(i.category), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.category), lfpos, pos - 1))
            frmmain.cmbArray(3).Text = tick1
            If frmmain.ChkArray(5).CheckState = System.Windows.Forms.CheckState.Checked Then
                comboselected = "PROFESSION"
                Call comboclick(msfg1, frmmain.cmbArray(3), oldvalueProfession, businesshead.Value)
            End If
            oldvalueProfession = tick1 'fix to show if status changed after file is opened
            cntProfessioncombo = tick1
            ' The last two pieces are read but not applied to any control.
            lfpos = pos + 1
            pos = InStr(lfpos, Trim(i.category), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.category), lfpos, pos - 1))
            lfpos = pos + 1
            pos = InStr(lfpos, Trim(i.category), "-", vbBinaryCompare)
            tick1 = Val(Mid(Trim(i.category), lfpos, pos - 1))
        End If
' Reached after the head record is read, or straight from the ENDOFFILE checks; from here on the
' file is no longer read.
closefile:

        FileClose(open1)
        ' Set to zero so that the handler does not close the same file number a second time.
        grid_Save_int_from_to = 0
        If rs.State = 1 Then rs.Close()

        ' Selects mainwindow rows whose encrypted index starts with encrypted 7, 8 or 9 and whose
        ' status contains the current status character. showhead appends them after the rows
        ' loaded so far.
        rs.Open("select * from mainwindow where (index like '" & Encrypt("7", 0) & "%' or index like '" & Encrypt("8", 0) & "%' or index like '" & Encrypt("9", 0) & "%') and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdText)
        Call showhead(msfg1, msfg1.Rows, rs, "")


        ' Leaves one empty row after the appended head rows.
        msfg1.Rows = msfg1.Rows + 1
        close_recordsetcommon(rs)

        swLoading = 1
        msfg1.set_TextMatrix(0, 0, "MAIN")  '20040202

        Call OverrideCurFileSettings(frmmain.MsfgInter(0), "")
        ' Current file settings are overridden for every year but saved back only from AY 2015.
        If ay_First_part >= 2015 Then
            Call SaveCurFileSettings(frmmain.MsfgInter(0))
        End If

        If GST_Software = 0 Then
            ' Due dates are listed only in the non-GST build, and only when DueDateYrch returns
            ' True for the slots filled by set_array_yrch.
            If DueDateYrch(fldRead_for_imp_indx3) = True Then
                Call duedatestolist(msfg1, False, False, True)
            End If
        End If

        If GST_Software <> 1 Then
            Call GetPYFileDetails()
        End If

        Call del_cel_yrch()


        ' For AY 2019, and for AY 2020 files older than "5.8.9" in text order, the state is
        ' recomputed from the year-change grid. It is written to box 19 and to grid cell (0,10),
        ' and box 7 is emptied.
        If ay_First_part = 2019 Or (fversion < "5.8.9" And ay_First_part = 2020) Then
            tmp_result = get_result_from_formula(MDIItax.MSFGYRCH, GetGlobalConstantValue("StateFrmITRDataentry", ""))
            frmmain.txtname(19).Text = tmp_result
            frmmain.lstsalaryitems.Visible = False
            frmmain.txtname(7).Text = ""
            frmmain.msfg1.set_TextMatrix(0, 10, tmp_result)
        End If
        frmmain.msfg1.set_TextMatrix(9, 9, "")


        ' For AY 2016, every $OLDVAL$ in the formula text is replaced by the current content of
        ' box 5, ignoring case. The formula is then evaluated on the main grid, and its trimmed
        ' result replaces box 5.
        If Val(Mid(frmmain.txtname(2).Text, 1, 4)) = 2016 Then
            frmmain.txtname(5).Text = Trim(get_result_from_formula(frmmain.msfg1, Replace("S#$X={[CODECON(CityNames,$OLDVAL$)]},$Y={[IF([MID([GETVALF(@0.01.00.00.00.00IN21)],1,2)]>49)?[IF([MID([GETVALF(@0.01.00.00.00.00IN21)],1,2)]<54)?1:[IF([MID([GETVALF(@0.01.00.00.00.00IN21)],1,2)]>55)?[IF([MID([GETVALF(@0.01.00.00.00.00IN21)],1,2)]<60)?2:]:]]:]}E#[IF($OLDVAL$=Pondicherry)?Puducherry:[IF($Y=1)?[IF($OLDVAL$=cuddapah)?Kadapa:$OLDVAL$]:[IF($Y=2)?[IF($X=)?$OLDVAL$:$X]:$OLDVAL$]]]", "$OLDVAL$", frmmain.txtname(5).Text, 1, -1, CompareMethod.Text)))
        End If
        Call SavePYImportedFileDetails(filename)

        ' Pushes the form fields filled above back into the main grid before the GST-only grid
        ' cells and the yrch helpers run.
        Call formtogrid(frmmain, frmmain.msfg1, -1, -1)

        If GST_Software = 1 Then
            frmmain.txtname(17).Text = Set_Forms_BasedOnTaxPayerType()
            frmmain.txtname(23).Text = FormsToDispayinHomewindw()
            ' The GST build writes the computed forms list to cell (7,27) and the label "GSTIN" to
            ' cell (7,24).
            msfg1.set_TextMatrix(7, 27, frmmain.txtname(17).Text)
            frmmain.msfg1.set_TextMatrix(7, 24, "GSTIN")
            Call ShowMonthMenu_BasedonPeriod()
            Call GST_E_retrnnPaprRetrnVisblty(False)
            Call toolbarvisible()
        End If
        ' Inputs are read first, then formulas are processed on MSFGYRCH, then messages are shown.
        ' Each step uses the results of the one before it and the same slot array.
        getinputsfromfileyrch(con1, msfg1, filename, 20, "MAIN", fldRead_for_imp_indx3)

        getformula_processed_yrch(con1, MDIItax.MSFGYRCH, fldRead_for_imp_indx3)

        'show messages proc is called here so that the imported tax updated in ref data appears in messages.
        If GST_Software = 0 Then messages_yrch(con1, fldRead_for_imp_indx3) '20071004

        ' In mass-import mode, when the current row of PyMassImprtGrd has "2" in column 2, the
        ' flags are reset and the procedure ends here. The head and subwindow passes, conversions,
        ' trial-balance copy and locking below are skipped; the file is already closed at this
        ' point.
        If importall = 2 Then
            tmpFullImportCtl = CType(frmmain.Controls.Item("PyMassImprtGrd"), AxwingridCAERPV1.Axwingrid)
            If tmpFullImportCtl.get_TextMatrix(tmpFullImportCtl.Row, 2) = "2" Then
                headalreadyselected = False
                totalsubwindowcolumns = 5
                swLoading = 0
                PrevYearImporting = 0
                Exit Sub
            End If

        End If
        getheadstartrows(frmmain.msfg1)   ''20070131'from datafetchfromrst
        ' versionopenflag is True only while the yearchange rows, both flexrow passes and the
        ' subwindow formulas are processed.
        versionopenflag = True
        yrchdbtogrid(con1)
        ' The flexrows are imported twice, first with True and then with False.
        flexrows_import_yrch(con1, MDIItax.MSFGYRCH, True)
        flexrows_import_yrch(con1, MDIItax.MSFGYRCH, False)
        subwindow_proces_formula_yrch(con1)
        versionopenflag = False
        createAutoSubtables()
        If GST_Software = 0 Then
            ' For AY 2017, ticking business or profession forces box 3 on, but only when that box
            ' is enabled and still clear.
            If (Val(Mid(frmmain.txtname(2).Text, 1, 4)) = 2017) Then
                If frmmain.ChkArray(4).CheckState = System.Windows.Forms.CheckState.Checked Or frmmain.ChkArray(5).CheckState = System.Windows.Forms.CheckState.Checked Then
                    If frmmain.ChkArray(3).Enabled = True And frmmain.ChkArray(3).CheckState = System.Windows.Forms.CheckState.Unchecked Then
                        frmmain.ChkArray(3).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                End If
            End If
        End If

        ' From AY 2019, versionminorconversion runs with flgExcelImport set to 4 and useoRsGlob
        ' set to 1. Both are restored afterwards, and oRsGlob is closed if it was left open.
        If Val(Mid(frmmain.txtname(2).Text, 1, 4)) >= 2019 Then
            Dim tmpexcelImport As Byte
            Dim tmpuseoRsGlob As Byte

            tmpexcelImport = flgExcelImport
            tmpuseoRsGlob = useoRsGlob

            flgExcelImport = 4
            useoRsGlob = 1

            versionminorconversion(msfg1, fversion, prev_filetype_conv)

            flgExcelImport = tmpexcelImport
            useoRsGlob = tmpuseoRsGlob

            If oRsGlob.State = ADODB.ObjectStateEnum.adStateOpen Then oRsGlob.Close()
        End If
        ' Processformula_calledproc names this procedure only for the duration of the
        ' processformula call.
        Processformula_calledproc = "getfromoldfileyrch"
        processformula(frmmain.msfg1, 20)
        Processformula_calledproc = ""

        Erase fldRead_for_imp_indx3

        ' The year-change grid goes back to 2 rows by 35 columns, and the trial-balance grid to 34
        ' columns with no rows, ready for the copy below.
        cleargrid(MDIItax.MSFGYRCH)
        MDIItax.MSFGYRCH.Clear()
        MDIItax.MSFGYRCH.Rows = 2
        MDIItax.MSFGYRCH.Cols = 35
        MDIItax.GrdTrBalMain(0).Clear()
        MDIItax.GrdTrBalMain(0).Cols = 34
        MDIItax.GrdTrBalMain(0).Rows = 0
        MDIItax.GrdTrBalMain(0).Refresh()

        'in below code CHANGE From 3 to NEW TLY for VERSION CONV
        'import tbtotb custom
        count_grid_row = -1

        ' Finds the first focus-grid row tagged TRLBAL; count_grid_row stays -1 in the GST build
        ' or when no such row exists, and the whole trial-balance block is then skipped.
        If GST_Software = 0 Then
            For countgridrows = 0 To frmmain.msfgfocus.Rows - 1
                If UCase(Trim(frmmain.msfgfocus.get_TextMatrix(countgridrows, 0))) = "TRLBAL" Then
                    count_grid_row = countgridrows
                    Exit For
                End If
            Next
        End If

        If Not count_grid_row = -1 Then
            ' Files with a non-blank version up to "3.3.2" in text order use the 23-column layout;
            ' all other files go to the Else branch.
            If fversion <= "3.3.2" And (Not fversion = "") Then
                MDIItax.GrdTrBalMain(0).Cols = 23
                ' Only the unbroken run of TRLBAL rows starting at the first one is copied; the
                ' first untagged row stops the copy.
                For countgridrows = count_grid_row To frmmain.msfgfocus.Rows - 1
                    If UCase(Trim(frmmain.msfgfocus.get_TextMatrix(countgridrows, 0))) = "TRLBAL" Then
                        MDIItax.GrdTrBalMain(0).Rows = MDIItax.GrdTrBalMain(0).Rows + 1
                        tmpTrBalGrid_int = MDIItax.GrdTrBalMain(0).Rows - 1
                        ' Each target column takes the next focus column: target 0 reads focus
                        ' column 1, and target 22 reads focus column 23.
                        For convTo_int = 0 To MDIItax.GrdTrBalMain(0).Cols - 1
                            MDIItax.GrdTrBalMain(0).set_TextMatrix(tmpTrBalGrid_int, convTo_int, Trim(frmmain.msfgfocus.get_TextMatrix(countgridrows, convTo_int + 1)))
                        Next
                    Else
                        Exit For
                    End If
                Next countgridrows
                'if fversion <= "3.3.2" added for AY 16-17 issue

                VersionConvNewTlyDesign()
                ' After the design change, each row from index 8 onward moves its column 8 value
                ' into column 1 and its column 9 value into column 2, then clears the two source
                ' cells.
                For countgridrows = 8 To MDIItax.GrdTrBalMain(0).Rows - 1
                    MDIItax.GrdTrBalMain(0).set_TextMatrix(countgridrows, 1, MDIItax.GrdTrBalMain(0).get_TextMatrix(countgridrows, 8))
                    MDIItax.GrdTrBalMain(0).set_TextMatrix(countgridrows, 8, "")
                    MDIItax.GrdTrBalMain(0).set_TextMatrix(countgridrows, 2, MDIItax.GrdTrBalMain(0).get_TextMatrix(countgridrows, 9))
                    MDIItax.GrdTrBalMain(0).set_TextMatrix(countgridrows, 9, "")
                Next
                'VERSION CONVERSION FOR TB Custom tlyfor 5.4.3 series and higher versions USING 10 columns grid MDIItax.GrdTrBal(0)
            Else

                ' The newer layout copies all 34 columns the same way, except for the special
                ' cases handled in the Select.
                For countgridrows = count_grid_row To frmmain.msfgfocus.Rows - 1
                    If UCase(Trim(frmmain.msfgfocus.get_TextMatrix(countgridrows, 0))) = "TRLBAL" Then

                        MDIItax.GrdTrBalMain(0).Rows = MDIItax.GrdTrBalMain(0).Rows + 1
                        countrygridrow = MDIItax.GrdTrBalMain(0).Rows - 1
                        'adding all the gridrows  column by column to the main grid...

                        For convTo_int = 0 To MDIItax.GrdTrBalMain(0).Cols - 1
                            ' Target columns 1 and 2 come from focus columns 9 and 10, columns 8
                            ' and 9 are blanked, and every other column c comes from focus column
                            ' c+1: column 5 takes focus column 6.
                            If (Not convTo_int = 8) And (Not convTo_int = 9) Then
                                Select Case convTo_int
                                    Case 1
                                        MDIItax.GrdTrBalMain(0).set_TextMatrix(countrygridrow, convTo_int, Trim(frmmain.msfgfocus.get_TextMatrix(countgridrows, 9)))

                                    Case 2
                                        MDIItax.GrdTrBalMain(0).set_TextMatrix(countrygridrow, convTo_int, Trim(frmmain.msfgfocus.get_TextMatrix(countgridrows, 10)))
                                    Case Else
                                        MDIItax.GrdTrBalMain(0).set_TextMatrix(countrygridrow, convTo_int, Trim(frmmain.msfgfocus.get_TextMatrix(countgridrows, convTo_int + 1)))
                                End Select
                            Else
                                MDIItax.GrdTrBalMain(0).set_TextMatrix(countrygridrow, convTo_int, "")
                            End If
                        Next
                    Else
                        Exit For
                    End If
                Next countgridrows
                ' The design is loaded, and the previous-year flag string is written to cell
                ' (1,23), only when the copy produced more than 8 rows.
                If MDIItax.GrdTrBalMain(0).Rows > 8 Then

                    LoadTBDesign(MDIItax.GrdTrBalMain(0))
                End If
            End If
            If MDIItax.GrdTrBalMain(0).Rows > 8 Then
                frmmain.msfg1.set_TextMatrix(1, 23, "#PREVYEAR$YES|#PREVVALUES$YES|")
            End If

            ' Narration import, index loading for blank ITR indexes and the TB history save run
            ' whenever a TRLBAL row was found, whatever the row count.
            Call TBImportNarration()


            '''For All blank Index
            Call LoadNewITRIndexForTBVersionConv(fversion)

            'saves TB History if previous year TB is imported.
            Call ImportHistorySaveToGrid("TB", False)
        End If

        currentrecord = 1
        oldvalue1 = 1

        oldformslist = New Collection
        oldformslist.Add("oldwindowname")
        oldformslist.Add("oldindex")
        oldformslist.Add("oldcolumn")
        oldformslist.Add("newwindowname")
        oldformslist.Add("newindex")
        oldformslist.Add("newcolumn")
        oldformslist.Add("listtext")
        'this code is to convert prev yr vals changed coloumn and index windows



        'convert the older Total ITR index to available Total ITR Index for AY 200506 onwards
        headcode1 = (Mid(Trim(frmmain.txtname(2).Text), 3, 2) & Mid(Trim(frmmain.txtname(2).Text), 8, 2))
        frmforms_form_name = ""
        ref_table_name = ""
        ' The forms name and ref table are reset and the focus grid cleared before the ITR
        ' data-entry check.
        Call cleargrid(frmmain.msfgfocus)
        CheckFor_ITRData_Entered_new()

        oldformslist = Nothing


        Call SaveImportedInfo("IMPORTED")

        If GST_Software = 0 Then
            If ay_First_part = 2015 Then
                Call VC_PanValidationReplaceHtml()
            End If
        End If
        LockedFile = False ' variable LockedFile reset
        ' Locking depends on the text in cell (0,30). Unless it reads TRUE, ignoring case and
        ' spaces, the file is locked exactly when the EDIT feature does not apply and unlocked
        ' otherwise.
        If UCase(Trim(msfg1.get_TextMatrix(0, 30))) <> "TRUE" Then
            If Not ThisFeatureApplicable("EDIT") Then ''different messaging and lock only with out conditions 20081008
                LockedFile = True

                Call frmmain.locking_file(True) 'DISABLED THE CONTROLS
            Else
                Call frmmain.locking_file(False)
            End If
        Else
            If Not ThisFeatureApplicable("EDIT") Then
                LockedFile = True
            End If


            ' In this branch the cell text itself is handed to locking_file; the test above has
            ' shown it reads TRUE, so it converts to True whether EDIT applies or not.
            Call frmmain.locking_file(msfg1.get_TextMatrix(0, 30))
        End If

        msfg1.Refresh() 'refresh the main grid for a new file opened
        MDIItax.Text = "Welrezo - Tax Computation - Home Page"
        ' These resets mirror the ones in the handler and the mass-import exit, so the flags are
        ' clear whichever way the procedure leaves.
        headalreadyselected = False
        totalsubwindowcolumns = 5
        rowselmain = 0 ' temp change
        colselmain = 0 'temp change
        swLoading = 0
        PrevYearImporting = 0 'PrevYearImport Import check set off.

        If GST_Software = 0 Then  ''This code is not required to execute for GST
            'Cannot open a file saved at workplace having business/Profession option from home
            If importall = 0 Then Call ImportDataFrom_FirmFile("", 0) 'selects and imports data from CLient DOL or DOB (added line on 20070818),if not 2001-2002 AY and brief details was empty

            ' Name-window cleanup depends on the year: ClearNameWindowcells for AY 2015 and 2016,
            ' the HUF variant for AY 2017.
            If ay_First_part = 2015 Or ay_First_part = 2016 Then
                Call ClearNameWindowcells()
            ElseIf ay_First_part = 2017 Then
                Call VersionConv_ClearNameWindowForHUF()
            End If


            If fversion < "5.6.0" Then
                'this used to encrypt password again since due to space in place of sign many double quotes seperation problems in
                'file seperation cursor on the existing encrypted password.
                Call encrypt_pw_in_file()
            End If

            'Below code added for version conversion
            If fversion < "7.0.7" And ay_First_part = 2022 Then
                ' For AY 2022 files older than "7.0.7" in text order, empty fetched IT names are
                ' removed; prev_filetype_conv is passed as it stands here.
                Call VC_remove_null_fetchedITname(prev_filetype_conv)
            End If

            If fversion < "6.9.8" And ay_First_part = 2022 Then
                ' For AY 2022 files older than "6.9.8", the pincode error cell is removed.
                Call VC_RemovePincodetoptenerrorcell()
            End If
            ''Below Code added for my reports in version 4.1.5
            If ay_First_part <= 2019 Then
                ' Holder names are cleared for every file up to AY 2019.
                Call VC_Clear_panholdername_xx()
            End If
            ' Runs for every non-GST import, after the version conversions.
            Call ChangePaperReturnIcon(frmmain.Toolbar(1), "paper.ico", "PaperComp.ico", "PAPERRETURN", False)
        End If


        ' Keeps the normal path out of the handler code below.
        Exit Sub
' Every error after the first On Error lands here, including a blank residential status and bad
' pieces in the head record.
file_err_yrch:
        PrevYearImporting = 0  ' variable Import check set off.

        swLoading = 0
        Call msglog(Err.Description & Space(10) & " getfromoldfileyrch ")
        ' The file number is non-zero only between FileOpen and closefile, so the file is closed
        ' here only if the error came while it was still open.
        If grid_Save_int_from_to <> 0 Then
            FileClose(grid_Save_int_from_to)
        End If
        ' In mass-import modes 2 and 3 the error is written into the current row of
        ' PyMassImprtGrd, with "1" in column 2, instead of showing a message box; the control is
        ' looked up if it was not fetched before.
        If importall = 2 Or importall = 3 Then
            If tmpFullImportCtl Is Nothing Then tmpFullImportCtl = CType(frmmain.Controls.Item("PyMassImprtGrd"), AxwingridCAERPV1.Axwingrid)
            If tmpFullImportCtl IsNot Nothing Then
                tmpFullImportCtl.set_TextMatrix(tmpFullImportCtl.Row, 1, "File has been corrupted!")
                tmpFullImportCtl.set_TextMatrix(tmpFullImportCtl.Row, 2, "1")
            End If
        Else
            Call MsgWelrezo("666", "")
        End If
        ' File-edit flags are set and the status returns to Individual, so the form is left in a
        ' usable state after a failed import.
        Call setflags_forfile_edit(True)
        Call forstatuschange("Individual", False, True) ''added on 20060217 to show individual if DB issue found in open stmt

        ' Restores the Gridfocus value saved at entry and releases the recordset.
        Gridfocus = qms
        close_recordsetcommon(rs)
    End Sub

End Module
