' Loads a saved record file into the main grid passed as msfg1, the form controls of frmmain, the
' MDIItax grids and sub-window grids loaded on demand. The first record is read alone so that its
' version text can be checked; a version mismatch goes through getfromfile_version, and a
' year-change load is handed whole to getfromfile_aychangeTrue. Otherwise the file is closed, the
' forms are reset and the file is reopened, and a loop sends each record by its windowname to the
' client header, the HEAD helper, MAIN rows or a sub-window grid. Post-processing then runs
' formulas, captions, locking and the recent-file list. Every stage updates Errpart, and errors go
' to Err_ and getfromfileErrhndlr.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports Scripting
Partial Module modFunction
#Region "Filing merged code"
    ''' <summary>
    ''' Result starts as True. The result variable itself is passed to each helper and to
    ''' getfromfileErrhndlr, so the value returned is whatever they leave in it. aychange sends the
    ''' whole load down the year-change path. tflag skips filling the YRCH, FRM, trial-balance and
    ''' sub-window grids and skips reopening the file at the end. Some later steps read
    ''' frmmain.msfg1 directly rather than the msfg1 argument, so the two must refer to the same
    ''' grid for those steps to see the rows loaded here.
    ''' </summary>
    Public Function getfromfile(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal filename As String, _
                                Optional ByRef aychange As Boolean = False, Optional ByRef tflag As Boolean = False, Optional ByRef MsgString As String = "") As Boolean
        Dim bfrm1_yrchityped As Boolean
        Dim yearChangeFunctionCalled As Boolean
        ' Set to 1 when the client record carries a blank residence status; after the read loop,
        ' this triggers a lookup of the status from row 0, column 15 of the grid.
        Dim blankResStatus As Byte
        Dim jj As Integer
        Dim ss As Integer
        Dim ErrDuringAuto_subtable_creation As Boolean
        Dim usnIncrement As Byte
        Dim filedata_changeddatatype As Boolean
        Dim yrch_yrch_chnge_flg As Boolean
        Dim my_arr_indx_YRCH As Integer
        Dim totsubwin As Integer
        Dim finishflag As Boolean
        ' First main-grid row searched when matching a sub-window record to its parent MAIN row.
        ' After each match it moves up to the matched row, so later searches never rescan earlier
        ' rows.
        Dim OldSWGrdRwCnt As Integer
        Dim toflag As Integer
        ' Tells the loop whether to read and convert a fresh record at its top. The sub-window
        ' inner loop clears it after reading one record ahead, so that the record is dispatched on
        ' the next pass without being overwritten or converted twice.
        Dim newflag As Boolean
        ' Counts MAIN records as they are appended, starting from whatever
        ' getfromfile_initializeGrid leaves in it. It is used as the row index for row heights and
        ' formatting, and it is compared with 4 and 20 to choose how a row is split and shown.
        Dim sw_grid_incase_of As Integer
        Dim specialFBT_subtable As Boolean
        Dim headIndex As Integer
        Dim SectionType As Byte
        ' Passed to getfromfile_version and read later. When set, FRM1 entries go to
        ' frmmain.msfgfocus instead of MDIItax.MSFGYRCH, and post-processing runs through
        ' getfromfile_versionminorTrue instead of the automatic subtable step.
        Dim filedataex As Boolean
        ' Any runtime error from here on jumps to Err_. That block resets the loading flags,
        ' closes the read handle when importflag is 1 and reports the stage held in Errpart.
        On Error GoTo Err_
        Dim app_onen_frm_err_msg As String
        ' Holds the current fixed-length client_info record; Len(any) gives the record length used
        ' when the file is opened. anyYrch keeps a copy of the last record that was filed into a
        ' grid.
        Dim any As client_info
        Dim anyYrch As client_info
        Dim intCounter As Integer
        Dim Recnt As Integer
        ' Stage code passed to the error handler and to every helper. It grows in steps of five
        ' (5, 10, 15 … 95) as loading moves on, and is set to 0 once post-processing has reached
        ' the batch history step.
        Dim Errpart As Byte
        Dim fld_sign As String
        Dim filename_wot_path As String
        Dim ModifiedFileName As String
        Dim savefnumber As Integer
        ' Set to 1 only while savefnumber is open for reading, and back to 0 after each FileClose,
        ' so that Err_ closes the handle only when it is really open.
        Dim importflag As Byte
        Dim FullFileName As String
        Dim any_stting_file_attr As FileSystemObject
        Dim fileVersion As String
        Dim UB_val As Integer
        Dim rowcnt As Integer
        Dim nextrecord As Integer
        Dim totsubwindowcolumns1 As Integer
        Dim GV25 As Integer
        Dim reportcolumnorder As String
        Dim rptcolorder_text As String
        Dim cst_text As String
        Dim foldersign_text As String
        Dim ponditem_text As String
        Dim maxlinelength As Integer
        Dim strTemp1 As String
        Dim fileGrdCurrntChngdVrsn As String
        Dim currstart As Integer
        Dim currend As Integer
        Dim SW_blank_clmns_msg As String
        Dim strTemp As String
        Dim FrmWindName As String
        Dim Gridfocus_cst As Boolean
        ' Passed to getfromfile_version when the stored version differs from the current one.
        Dim fileversionbfrformatchng As String = ""
        FrmWindName = ""
        filename_wot_path = ""
        reportcolumnorder = ""
        Dim strForAllSWS As String
        Dim cntrcols As Integer
        Dim SectionTypeActual As String = ""
        ' Default result. Every failure path relies on getfromfileErrhndlr or a helper receiving
        ' this variable and changing it; the missing-year reset path returns with it still True.
        getfromfile = True
        Errpart = 5
        app_onen_frm_err_msg = ""
        SW_blank_clmns_msg = ""
        ' Snapshot of Gridfocus, taken before any control writes, so that Err_ can put it back if
        ' loading fails part-way.
        Gridfocus_cst = Gridfocus
        ' Clears module-level state left from the previously loaded file before any record is
        ' read, so that messages, edit snapshots and flags from that file cannot carry over into
        ' this one.
        itr_alreadyentered = ""
        frmmain.XlClxn_SwMoreDet = Nothing
        msg_alreadygivenfor = ""
        LockIdentityUpdated = 0
        DataEntry_ScrollPos = ""
        FileSaveFailureMsg = 0
        CaseElseExecute_Error = 0
        specialFBT_flag = 0
        USN_Incrmnt = 0
        ' Set to 1 for the duration of the load. It is put back to 0 on the success exit, on the
        ' error exit and on the failure exits handled in this method; exits taken when a helper
        ' returns False leave it as that helper set it.
        UndoEventAvoidMassProcess = 1
        samecolwidth = False
        Allow_PAN_Edit = 0
        NameStrBeforeEdit = ""
        EditnameWindow = False
        GSTINStrBeforeEdit = ""
        VCmsgID = ""
        filetypechanged = False
        Newfileonmenuclick = 0
        Upload_sts_msgshown = 0
        Dim SW_AutoCreate_Processing_bfr As Byte
        ' openfnumber equal to -120 means no file is being held open. Otherwise the handle kept
        ' open by the previous load (see the end of this method) is closed first, releasing its
        ' write lock.
        If Not openfnumber = -120 Then
            FileClose(openfnumber)
            openfnumber = -120
        End If
        ' Runs while curfile still names the previously loaded file; curfile is reassigned to the
        ' new filename only after the read loop finishes.
        FileClosed_Event(curfile)
        PrepareSubtableNameDict()
        ' The mismatch-details dictionary is built only for the year-change path, which is the
        ' only path that goes on with aychange set.
        If aychange Then
            PrepareSubtableMismatchDetailsDict()
        End If
        savefnumber = FreeFile()
        ' Binary read with LockWrite, so no other process can write the file while it is being
        ' read; each FileGet with record -1 reads the next Len(any) bytes at the current position.
        FileOpen(savefnumber, filename, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite, Len(any))
        importflag = 1
        ' Reads only the first record, which carries the version and year information, before any
        ' form is reset.
        FileGet(savefnumber, any, -1)
        ' Each record is passed through fileencrypt with mode 1 before any of its fields are read;
        ' this applies to every record in the loop below as well.
        any = fileencrypt(any, 1)
        fileGrdCurrntChngdVrsn = Fileversion_Info
        ' Keeps the text after the first "-" of reportcolumnorder as the file's version. For
        ' example "X-5.2.4" becomes "5.2.4". With no "-", InStr returns 0 and the whole trimmed
        ' text is kept.
        any.reportcolumnorder = Mid(Trim(any.reportcolumnorder), InStr(1, Trim(any.reportcolumnorder), "-") + 1)
        fileVersion = any.reportcolumnorder
        ' Only a file whose version differs from Fileversion_Info goes through
        ' getfromfile_version; a False return ends the load with the result that helper left.
        If Trim(fileVersion) <> fileGrdCurrntChngdVrsn Then
            If Not getfromfile_version(fileversionbfrformatchng, any, filedataex, importflag, savefnumber, filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString) Then
                Exit Function
            End If
        End If
        YearChangePro = 0
        ' Year-change loads never reach the normal read loop. SW_AutoCreate_Processing is forced
        ' to 1 only for the duration of getfromfile_aychangeTrue, then put back, and the method
        ' returns.
        If aychange Then
            SW_AutoCreate_Processing_bfr = SW_AutoCreate_Processing
            SW_AutoCreate_Processing = 1  '--- to ensure QM entries to be added
            getfromfile_aychangeTrue(msfg1, filedataex, fileVersion _
                                     , reportcolumnorder, filename_wot_path, SectionTypeActual, any, filedata_changeddatatype _
                                     , importflag, savefnumber, filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString)
            SW_AutoCreate_Processing = SW_AutoCreate_Processing_bfr
            Exit Function
        End If
        YearChangePro = 0
        ' The year folder or database is checked using fields of the first record only; if it is
        ' missing, the file is closed and the method jumps to the reset block without loading any
        ' rows.
        Dim formulaflow As String = Trim(any.formulaflow)
        Dim messages_check As String = Trim(any.messages)
        If Not chk_ayear_folder_db_exist(formulaflow, messages_check) Then
            curfile = ""
            ReadOnlyFile = ""
            FileClose(savefnumber)  'Close the file 
            importflag = 0
            FileLockedByError = 0
            vc_reopned_err = False
            GoTo ResetOnMissingYear
        End If
        ' The handle is closed before the forms are unloaded and is reopened below, so that the
        ' read loop starts again from the first record, including the header record read here.
        FileClose(savefnumber)  'Close the file 
        importflag = 0
        Errpart = 10            'error message if error while filing
        Unload_Forms_forNewFile()
        ' Unloads every loaded MSFGsw element from index 1 up to UBound, keeping element 0. Resume
        ' Next lets indexes that are not loaded fail quietly; the next line restores the normal
        ' error handler.
        UB_val = frmmain.MSFGsw.UBound
        For rowcnt = 1 To UB_val
            On Error Resume Next
            frmmain.MSFGsw.Unload(rowcnt)
        Next
        On Error GoTo Err_
        ' Prepares msfg1 before rows are appended. The read loop depends on the starting values of
        ' finishflag, sw_grid_incase_of, OldSWGrdRwCnt, newflag and rowcnt as this call leaves
        ' them; a False return ends the load.
        If Not getfromfile_initializeGrid(finishflag, sw_grid_incase_of, OldSWGrdRwCnt, newflag, msfg1, rowcnt _
                                          , fileVersion, filedataex, importflag, savefnumber, filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString) Then
            Exit Function
        End If
        'GST change : list should get populated only when first time file filing happens Or software Is already GST software And ITAX file Is being opened 
        If GST_Software = 1 Then
            ' Gridfocus is held True only while ChkArray(10) is unchecked and the QRMP list is
            ' cleared, then it is set back to its earlier value.
            Gridfocus_cst = Gridfocus
            Gridfocus = True
            frmmain.ChkArray(10).CheckState = CheckState.Unchecked
            set_QRMPlist("")
            Gridfocus = Gridfocus_cst
        End If
        Errpart = 15 'errormessage if error while filing

        savefnumber = FreeFile()
        ' Second open of the same file. The loop below reads every record from the start, so the
        ' first record is dispatched here like any other.
        FileOpen(savefnumber, filename, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite, Len(any))
        importflag = 1
        Do While Not EOF(savefnumber)
            ' rows in sub window(s) full details only once
            If newflag Then
                FileGet(savefnumber, any, -1)
            End If

            ' ENDOFFILE marks the end of the data. finishflag is set so that the check after the
            ' loop passes. Autorecover files (the name contains AutorecoverStr) stop at the first
            ' marker; other files read the record after the marker and continue, or stop if none
            ' is left.
            If Trim(any.fieldname) = "ENDOFFILE" Then
                finishflag = True
                If InStr(1, UCase(filename), UCase(AutorecoverStr)) > 0 Then
                    Exit Do
                Else
                    If Not EOF(savefnumber) Then
                        FileGet(savefnumber, any, -1)
                    Else
                        Exit Do
                    End If
                End If
            End If
            ' Converts only records read in this pass; a record carried over from the sub-window
            ' inner loop has already been converted there.
            If newflag Then any = fileencrypt(any, 1)
            newflag = True
            'For further proc in do-loop. Modify the identifiers in case of new changes.
            If InStr(1, UCase(Trim(any.windowname)), "CLIENT") > 0 Or InStr(1, UCase(Trim(any.windowname)), "WELREZO") > 0 Then
                Errpart = 20 'cleint details or Welrezo identifier
                ' GST layout: formula goes to txtname(12), value to txtname(11), inputvalidation
                ' to Label1(28) and category to ChkArray(10); the output list is applied only when
                ' that box ends up checked.
                If GST_Software = 1 Then
                    '------ filing data for the GRID
                    frmmain.txtname(12).Text = Trim(any.formula)
                    Gridfocus = True
                    frmmain.txtname(11).Text = Trim(any.value)
                    '-------  code for case 11,305,C --
                    GSTINStrBeforeEdit = "$%$" & frmmain.txtname(11).Text
                    frmmain.Label1(28).Text = Trim(any.inputvalidation)
                    Gridfocus_cst = Gridfocus        'Save file 
                    Gridfocus = True
                    If Not Trim(any.category) = "" Then
                        ' category must hold a number CShort can convert; any other non-blank text
                        ' raises an error that goes to Err_.
                        frmmain.ChkArray(10).CheckState = CShort(Trim(any.category))
                    Else
                        frmmain.ChkArray(10).CheckState = CheckState.Unchecked
                    End If
                    If frmmain.ChkArray(10).CheckState = CheckState.Checked Then
                        If Not Trim(any.output) = "" Then
                            set_QRMPlist(any.output)
                        End If
                    End If
                    Gridfocus = Gridfocus_cst        'Restore file 
                    Gridfocus = False
                    '------ filing data for the grid
                    frmmain.txtname(2).Text = Trim(any.formulaflow)
                    ' The year is the number in the first four characters of txtname(2). For
                    ' example "2019-20" gives 2019, so rowhide is filled into txtname(18) only for
                    ' years up to 2020.
                    If Val(Mid(frmmain.txtname(2).Text, 1, 4)) <= 2020 Then
                        frmmain.txtname(18).Text = Trim(any.rowhide)
                    End If
                    '-------  code for case 11,305,C --
                    Gridfocus = True 'filing
                    ' ay_First_part is tested here before set_assyear_var runs for this record
                    ' further down, so it holds the value set before this record was read.
                    If Not (Trim(any.col2) = "") And ay_First_part <= 2020 Then
                        frmmain.ChkArray(9).CheckState = CShort(Trim(any.col2))
                    Else
                        frmmain.ChkArray(9).CheckState = CheckState.Unchecked
                    End If
                    '-------  code for case 11,305,C --'filing 
                    Gridfocus = False        'restore
                    ' Visibility refresh comes after the year text and ChkArray(9) are set, since
                    ' these calls follow from those controls.
                    Call frmmain.Quarter_chkboxVsblty()
                    hide_unhide_customer_goods_list()
                    Call set_qrmp_controls_visibility()
                    If Val(Mid(frmmain.txtname(2).Text, 1, 4)) = 2017 Then
                        frmmain.txtname(15).Text = Trim(any.subwindow)
                        frmmain.txtname(16).Text = Trim(any.condition)
                    End If
                    frmmain.txtname(17).Text = Trim(any.spaces)
                    frmmain.txtname(14).Text = Trim(any.subtomain)
                    ' case 10,305,C
                    If Trim(any.messages) = "" Then any.messages = "Local Authority"        '-------  code for case 10,305,C -- '---- if type of payer is null -- local autority (earlier version)
                Else
                    ' Non-GST layout: formula, value, formulaflow, inputvalidation and condition
                    ' go to txtname(0) through txtname(4).
                    frmmain.txtname(0).Text = Trim(any.formula)
                    frmmain.txtname(1).Text = Trim(any.value)
                    frmmain.txtname(2).Text = Trim(any.formulaflow)
                    '-------  code for case 11,305,C --
                    Gridfocus = True 'filing
                    frmmain.txtname(3).Text = Trim(any.inputvalidation)
                    '-------  code for case 11,305,C --'filling
                    Gridfocus = False        'restore
                    frmmain.txtname(4).Text = Trim(any.condition)
                    ' When a date is present in txtname(3), the senior box is derived from it and
                    ' from 31 March of the year in txtname(2); for "2020-21" that date is
                    ' DateSerial(2020, 3, 31). Without a date, the saved category value is used.
                    If frmmain.txtname(3).Text <> "" Then
                        select_chkSenior_basedon_DOB(frmmain _
                                                    , DateSerial(Val(Mid(Trim(frmmain.txtname(2).Text), 1, 4)), 3, 31) _
                                                    , datevalidity(Trim(frmmain.txtname(3).Text), 0, 0) _
                                                    , Trim(any.messages) _
                                                    , Trim(any.formulaflow) _
                                                    , False)
                    Else
                        select_chkSenior_basedon_savedval(frmmain, Trim(any.category))
                    End If
                    frmmain.txtname(5).Text = Trim(any.in_dex)
                    ' A stored "0" in col2 is shown as blank in txtname(8). From year 2024 the
                    ' same write is wrapped in Gridfocus True and False.
                    If Val(Mid(frmmain.txtname(2).Text, 1, 4)) < "2024" Then
                        If Trim(any.col2) <> "0" Then
                            frmmain.txtname(8).Text = Trim(any.col2)
                        Else
                            frmmain.txtname(8).Text = ""
                        End If
                    Else
                        If Trim(any.col2) <> "0" Then
                            Gridfocus = True
                            frmmain.txtname(8).Text = Trim(any.col2)
                            Gridfocus = False
                        Else
                            Gridfocus = True
                            frmmain.txtname(8).Text = ""
                            Gridfocus = False
                        End If
                    End If
                    ' reportrowhide is filed into txtname(22) only from year 2024, and showoutput
                    ' into txtname(21) only from year 2050.
                    If Val(Mid(frmmain.txtname(2).Text, 1, 4)) >= "2024" Then
                        Gridfocus = True
                        frmmain.txtname(22).Text = (any.reportrowhide)
                        If Val(Mid(frmmain.txtname(2).Text, 1, 4)) >= "2050" Then
                            frmmain.txtname(21).Text = (any.showoutput)
                        End If
                        Gridfocus = False
                    End If
                    Gridfocus = True
                    frmmain.txtname(6).Text = Trim(any.in_put)
                    Gridfocus = False
                    frmmain.txtname(9).Text = any.subtomain
                    ' fResStatus is held True while both option buttons are cleared and then set
                    ' from display and mergeflag ("1" checks optmale and optfemale respectively).
                    ' Clearing first ensures neither stays checked from the previous file.
                    fResStatus = True
                    frmmain.optmale.Checked = False
                    frmmain.optfemale.Checked = False
                    If Trim(any.display) = "1" Then
                        frmmain.optmale.Checked = True
                    End If
                    If Trim(any.mergeflag) = "1" Then
                        frmmain.optfemale.Checked = True
                    End If
                    fResStatus = False
                End If
                ' When the year text differs from AssYear, the year variables and database are
                ' switched first, and the status from messages is applied with the year already in
                ' place.
                If AssYear <> frmmain.txtname(2).Text Then
                    set_assyear_var(frmmain.txtname(2).Text)
                    'modify to merge code for assessment year----- begin
                    asstyeardbchange()
                    'modify to merge code for assessment year----- end
                    select_status = Trim(any.messages)
                    forstatuschange(select_status, True, False, Trim(any.subinmain))
                End If
                ' Status is reapplied when it differs from messages. When it matches, the label is
                ' refreshed with subinmain if that is non-blank and differs from the label, or
                ' otherwise only if the label differs from messages. If all of these already
                ' agree, forstatuschange is not called again.
                If Not select_status = Trim(any.messages) Then
                    select_status = Trim(any.messages)
                    forstatuschange(select_status, True, False, Trim(any.subinmain))
                Else
                    If Not Trim(any.subinmain) = "" Then
                        If Not frmmain.lblchangestatus.Text = Trim(any.subinmain) Then
                            forstatuschange(select_status, True, False, Trim(any.subinmain))
                        End If
                    Else
                        If Not frmmain.lblchangestatus.Text = Trim(any.messages) Then
                            forstatuschange(select_status, True, False, "")
                        End If
                    End If
                End If
                If GST_Software = 0 Then
                    ' From year 2019 the output field goes to txtname(19) and txtname(7) is
                    ' cleared, with chkState unchecked and recoloured. Before 2019 output goes to
                    ' txtname(7) and txtname(19) is cleared.
                    If Not ay_First_part < 2019 Then
                        Gridfocus = True
                        frmmain.txtname(19).Text = Trim(any.output)
                        Gridfocus = False
                        frmmain.txtname(7).Text = ""
                        Gridfocus = True
                        frmmain.chkState.CheckState = CheckState.Unchecked
                        frmmain.chkState.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000011)
                        Gridfocus = False

                        ' From year 2050 only, chkState is checked and shown in black when
                        ' txtname(19) equals STATE_OUTSIDE_INDIA in upper case.
                        If ay_First_part >= 2050 Then
                            If UCase(Trim(frmmain.txtname(19).Text)) = STATE_OUTSIDE_INDIA Then
                                Gridfocus = True
                                frmmain.chkState.CheckState = CheckState.Checked
                                frmmain.chkState.ForeColor = Color.Black
                                Gridfocus = False
                            End If
                        End If
                    Else
                        frmmain.txtname(7).Text = Trim(any.output)
                        Gridfocus = True
                        frmmain.txtname(19).Text = ""
                        Gridfocus = False
                    End If
                End If

                If GST_Software <> 1 Then
                    ' "02-Non Resident" is inserted at index 1 of the status list only when the
                    ' record's fieldtype asks for it, the status is not one of the listed group
                    ' types, and it is not the case that the year is after 2005 with an INDIVIDUAL
                    ' or FOREIGN COMPANY status.
                    If Not (Val(Mid(frmmain.txtname(2).Text, 1, 4)) > 2005 And (UCase(select_status) = "INDIVIDUAL" Or UCase(Trim(frmmain.lblchangestatus.Text)) = "FOREIGN COMPANY")) Then
                        If Not (UCase(select_status) = "AOP" Or UCase(select_status) = "BOI" Or UCase(select_status) = "PDT" Or UCase(select_status) = "AOP-MMR" Or UCase(select_status) = "BOI-MMR" Or UCase(select_status) = "PDT-MMR" Or UCase(select_status) = "PARTNERSHIP FIRM" Or UCase(select_status) = "HUF" Or UCase(select_status) = "TRUST" Or UCase(select_status) = "ARTIFICIAL JURIDICAL PERSON") Then
                            If UCase(Trim(any.fieldtype)) = "02-NON RESIDENT" Then
                                frmmain.cmbResStatus.Items.Insert(1, "02-Non Resident")
                            End If
                        End If
                    End If

                    fResStatus = True
                    ' A non-blank status is set directly, and the text before and after is logged
                    ' with timestamps in ModXML.cmbResVal. A blank status is deferred to the
                    ' header-row lookup after the loop.
                    If Trim(any.fieldtype) <> "" Then
                        ModXML.cmbResVal = ModXML.cmbResVal & " getfromfile_bfr1: " & frmmain.cmbResStatus.Text & "," & Format(Now(), "dd-MMM-yyyy hh:mm:ss tt")
                        frmmain.cmbResStatus.Text = Trim(any.fieldtype)
                        ModXML.cmbResVal = ModXML.cmbResVal & " getfromfile_aftr1: " & frmmain.cmbResStatus.Text & "," & Format(Now(), "dd-MMM-yyyy hh:mm:ss tt")
                    Else
                        blankResStatus = 1
                    End If
                    ' The filing-date text comes from subwindow, and the checkbox state from
                    ' Val(spaces), so a non-numeric value gives 0 (unchecked).
                    frmmain.txtfildate.Text = Trim(any.subwindow)
                    frmmain.chkfillingdate.CheckState = Val(any.spaces)
                End If
                fResStatus = False
                frmmain.lstsalaryitems.Visible = False
                Errpart = 25 'If Error occurs load the MSFGsw array
                ' Marks that the header record has been processed; the flag is passed on to every
                ' helper and to the error handler.
                yearChangeFunctionCalled = True
            ElseIf UCase(Trim(any.windowname)) = "HEAD" Then
                ' HEAD records are handled entirely by getfromfile_windownameHead; a False return
                ' ends the load.
                If Not getfromfile_windownameHead(ss, jj, any, headIndex, importflag, savefnumber, filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString) Then
                    Exit Function
                End If
            ElseIf UCase(Trim(any.windowname)) = "MAIN" Then
                Errpart = 40 'filing main window data
                '-------  code for 11,305,C --
                rptcolorder_text = any.col2
                cst_text = any.col3
                foldersign_text = any.col4
                ponditem_text = any.col5
                If ay_First_part < 2015 Then
                    rptcolorder_text = Trim(rptcolorder_text)
                    cst_text = Trim(cst_text)
                    foldersign_text = Trim(foldersign_text)
                    ponditem_text = Trim(ponditem_text)
                End If
                '-------  code for 11,305,C --
                If Not (Trim(any.foldsign) = "") And sw_grid_incase_of >= 20 Then
                    fld_sign = "-"
                Else
                    If ay_First_part < 2015 Then
                        fld_sign = Trim(any.foldsign)
                    Else
                        fld_sign = (any.foldsign)
                    End If
                End If
                msfg1.Rows = msfg1.Rows + 1
                If ay_First_part < 2015 Then
                    ' Before 2015, the row with counter 4 whose subwindow contains "?" is split
                    ' into parts. For subtomain "A?B??C" columns 31 to 33 get "A", "B" and "C".
                    ' For priority "P?Q??R???S" columns 34 to 37 get "P", "Q", "R" and "S". If a
                    ' separator is missing, Mid receives a negative length and raises an error,
                    ' which goes to Err_.
                    If sw_grid_incase_of = 4 And InStr(any.subwindow, "?") > 0 Then
                        With msfg1
                            nextrecord = .Rows - 1
                            .set_TextMatrix(nextrecord, 0, fld_sign)
                            .set_TextMatrix(nextrecord, 1, Trim(any.fieldname))
                            .set_TextMatrix(nextrecord, 2, rptcolorder_text)
                            .set_TextMatrix(nextrecord, 3, cst_text)
                            .set_TextMatrix(nextrecord, 4, foldersign_text)
                            .set_TextMatrix(nextrecord, 5, ponditem_text)
                            .set_TextMatrix(nextrecord, 6, Trim(any.subwindowvalue1))
                            .set_TextMatrix(nextrecord, 7, Trim(any.subwindowvalue2))
                            .set_TextMatrix(nextrecord, 8, Trim(any.in_dex))
                            .set_TextMatrix(nextrecord, 9, Trim(any.display))
                            .set_TextMatrix(nextrecord, 10, Trim(any.fieldtype))
                            .set_TextMatrix(nextrecord, 11, Trim(any.in_put))
                            .set_TextMatrix(nextrecord, 12, Trim(any.output))
                            .set_TextMatrix(nextrecord, 13, Trim(any.formula)) 'formula
                            .set_TextMatrix(nextrecord, 14, Trim(any.category))
                            .set_TextMatrix(nextrecord, 15, Trim(any.inputvalidation)) 'inputvalidation
                            .set_TextMatrix(nextrecord, 16, Trim(any.subwindowformulaflow)) 'formulaflow subwindow
                            .set_TextMatrix(nextrecord, 17, Mid(Trim(any.subwindow), 1, InStr(Trim(any.subwindow), "?") - 1)) 'subwindow
                            .set_TextMatrix(nextrecord, 18, Mid(Trim(any.subwindow), InStr(Trim(any.subwindow), "?") + 1)) 'subwindowno
                            .set_TextMatrix(nextrecord, 19, Trim(any.condition)) 'conditio
                            .set_TextMatrix(nextrecord, 20, Trim(any.value)) 'value
                            .set_TextMatrix(nextrecord, 21, Trim(any.formulaflow)) 'formulaflow
                            .set_TextMatrix(nextrecord, 22, Trim(any.rowhide))
                            .set_TextMatrix(nextrecord, 23, Trim(any.showoutput))
                            .set_TextMatrix(nextrecord, 24, Trim(any.messages))
                            .set_TextMatrix(nextrecord, 25, Trim(any.reportcolumnorder))
                            .set_TextMatrix(nextrecord, 26, Trim(any.underline))
                            .set_TextMatrix(nextrecord, 27, Trim(any.spaces))
                            .set_TextMatrix(nextrecord, 28, Trim(any.changedtext))
                            .set_TextMatrix(nextrecord, 29, Trim(any.subinmain))
                            .set_TextMatrix(nextrecord, 30, Trim(any.reportrowhide))
                            .set_TextMatrix(nextrecord, 31, Mid(Trim((any.subtomain)), 1, InStr(Trim((any.subtomain)), "?") - 1))
                            .set_TextMatrix(nextrecord, 32, Mid(Trim((any.subtomain)), InStr(Trim(any.subtomain), "?") + 1, InStr((InStr(Trim((any.subtomain)), "?") + 1), Trim((any.subtomain)), "??") - (InStr(Trim((any.subtomain)), "?") + 1)))
                            .set_TextMatrix(nextrecord, 33, Mid(Trim((any.subtomain)), (InStr((InStr(Trim((any.subtomain)), "?") + 1), Trim((any.subtomain)), "??") + 2)))
                            .set_TextMatrix(nextrecord, 34, Mid(Trim((any.priority)), 1, InStr(Trim((any.priority)), "?") - 1))
                            .set_TextMatrix(nextrecord, 35, Mid(Trim((any.priority)), (InStr(Trim(any.priority), "?") + 1), (InStr((InStr(Trim((any.priority)), "?") + 1), Trim((any.priority)), "??") - (InStr(Trim((any.priority)), "?") + 1))))
                            .set_TextMatrix(nextrecord, 36, Mid(Trim((any.priority)), (InStr((InStr(Trim((any.priority)), "?") + 1), Trim((any.priority)), "??") + 2), (InStr(InStr((InStr(Trim((any.priority)), "?") + 1), Trim((any.priority)), "??") + 2, Trim((any.priority)), "???") - (InStr((InStr(Trim((any.priority)), "?") + 1), Trim((any.priority)), "??") + 2))))
                            .set_TextMatrix(nextrecord, 37, Mid(Trim((any.priority)), ((InStr(InStr((InStr(Trim((any.priority)), "?") + 1), Trim((any.priority)), "??") + 2, Trim((any.priority)), "???")) + 3)))
                            nextrecord = 0
                        End With
                    Else
                        ' Standard pre-2015 row: trimmed fields, subwindow kept whole, column 18
                        ' set to "0", columns 32 and 33 blank, and the whole priority text in
                        ' column 34.
                        With msfg1
                            nextrecord = .Rows - 1
                            .set_TextMatrix(nextrecord, 0, fld_sign)
                            .set_TextMatrix(nextrecord, 1, Trim(any.fieldname))
                            .set_TextMatrix(nextrecord, 2, rptcolorder_text)
                            .set_TextMatrix(nextrecord, 3, cst_text)
                            .set_TextMatrix(nextrecord, 4, foldersign_text)
                            .set_TextMatrix(nextrecord, 5, ponditem_text)
                            .set_TextMatrix(nextrecord, 6, Trim(any.subwindowvalue1))
                            .set_TextMatrix(nextrecord, 7, Trim(any.subwindowvalue2))
                            .set_TextMatrix(nextrecord, 8, Trim(any.in_dex))
                            .set_TextMatrix(nextrecord, 9, Trim(any.display))
                            .set_TextMatrix(nextrecord, 10, Trim(any.fieldtype))
                            .set_TextMatrix(nextrecord, 11, Trim(any.in_put))
                            .set_TextMatrix(nextrecord, 12, Trim(any.output))
                            .set_TextMatrix(nextrecord, 13, Trim(any.formula)) 'formula
                            .set_TextMatrix(nextrecord, 14, Trim(any.category))
                            .set_TextMatrix(nextrecord, 15, Trim(any.inputvalidation)) 'inputvalidation
                            .set_TextMatrix(nextrecord, 16, Trim(any.subwindowformulaflow)) 'formulaflow subwindow
                            .set_TextMatrix(nextrecord, 17, Trim(any.subwindow)) 'trim was added
                            .set_TextMatrix(nextrecord, 18, "0")
                            .set_TextMatrix(nextrecord, 19, Trim(any.condition)) 'conditio
                            .set_TextMatrix(nextrecord, 20, Trim(any.value)) 'value
                            .set_TextMatrix(nextrecord, 21, Trim(any.formulaflow)) 'formulaflow
                            .set_TextMatrix(nextrecord, 22, Trim(any.rowhide))
                            .set_TextMatrix(nextrecord, 23, Trim(any.showoutput))
                            .set_TextMatrix(nextrecord, 24, Trim(any.messages))
                            .set_TextMatrix(nextrecord, 25, Trim(any.reportcolumnorder))
                            .set_TextMatrix(nextrecord, 26, Trim(any.underline))
                            .set_TextMatrix(nextrecord, 27, Trim(any.spaces))
                            .set_TextMatrix(nextrecord, 28, Trim(any.changedtext))
                            .set_TextMatrix(nextrecord, 29, Trim(any.subinmain))
                            .set_TextMatrix(nextrecord, 30, Trim(any.reportrowhide))
                            .set_TextMatrix(nextrecord, 31, Trim(any.subtomain))
                            .set_TextMatrix(nextrecord, 32, "")
                            .set_TextMatrix(nextrecord, 33, "")
                            .set_TextMatrix(nextrecord, 34, Trim(any.priority))
                            nextrecord = 0
                        End With
                    End If
                Else
                    ' From 2015 the same split into columns 17 and 18 and 31 to 37 applies only to
                    ' years up to 2017, or to 2018 with a file version that compares below "5.2.4"
                    ' as text. All other rows keep their fields untrimmed.
                    If sw_grid_incase_of = 4 And InStr(any.subwindow, "?") > 0 And (ay_First_part <= 2017 Or (ay_First_part = 2018 And fileVersion < "5.2.4")) Then
                        'above line only works for inbetween ays software contains col34num col35den col36calc prototype - i.e 2015-17
                        'above line added as in 2018 col34num col35den col36calc prototype was added but it got removed in further change
                        With msfg1
                            nextrecord = .Rows - 1
                            .set_TextMatrix(nextrecord, 0, fld_sign)
                            .set_TextMatrix(nextrecord, 1, any.fieldname)
                            .set_TextMatrix(nextrecord, 2, rptcolorder_text)
                            .set_TextMatrix(nextrecord, 3, cst_text)
                            .set_TextMatrix(nextrecord, 4, foldersign_text)
                            .set_TextMatrix(nextrecord, 5, ponditem_text)
                            .set_TextMatrix(nextrecord, 6, any.subwindowvalue1)
                            .set_TextMatrix(nextrecord, 7, any.subwindowvalue2)
                            .set_TextMatrix(nextrecord, 8, any.in_dex)
                            .set_TextMatrix(nextrecord, 9, any.display)
                            .set_TextMatrix(nextrecord, 10, any.fieldtype)
                            .set_TextMatrix(nextrecord, 11, any.in_put)
                            .set_TextMatrix(nextrecord, 12, any.output)
                            .set_TextMatrix(nextrecord, 13, any.formula) 'formula
                            .set_TextMatrix(nextrecord, 14, any.category)
                            .set_TextMatrix(nextrecord, 15, any.inputvalidation) 'inputvalidation
                            .set_TextMatrix(nextrecord, 16, any.subwindowformulaflow) 'formulaflow subwindow
                            .set_TextMatrix(nextrecord, 17, Mid(any.subwindow, 1, InStr(any.subwindow, "?") - 1)) 'subwindow
                            .set_TextMatrix(nextrecord, 18, Mid(any.subwindow, InStr(any.subwindow, "?") + 1)) 'subwindowno
                            .set_TextMatrix(nextrecord, 19, any.condition) 'conditio
                            .set_TextMatrix(nextrecord, 20, any.value) 'value
                            .set_TextMatrix(nextrecord, 21, any.formulaflow) 'formulaflow
                            .set_TextMatrix(nextrecord, 22, any.rowhide)
                            .set_TextMatrix(nextrecord, 23, any.showoutput)
                            .set_TextMatrix(nextrecord, 24, any.messages)
                            .set_TextMatrix(nextrecord, 25, any.reportcolumnorder)
                            .set_TextMatrix(nextrecord, 26, any.underline)
                            .set_TextMatrix(nextrecord, 27, any.spaces)
                            .set_TextMatrix(nextrecord, 28, any.changedtext)
                            .set_TextMatrix(nextrecord, 29, any.subinmain)
                            .set_TextMatrix(nextrecord, 30, any.reportrowhide)
                            .set_TextMatrix(nextrecord, 31, Mid((any.subtomain), 1, InStr((any.subtomain), "?") - 1))
                            .set_TextMatrix(nextrecord, 32, Mid((any.subtomain), InStr((any.subtomain), "?") + 1, InStr((InStr((any.subtomain), "?") + 1), (any.subtomain), "??") - (InStr((any.subtomain), "?") + 1)))
                            .set_TextMatrix(nextrecord, 33, Mid((any.subtomain), (InStr((InStr((any.subtomain), "?") + 1), (any.subtomain), "??") + 2)))
                            .set_TextMatrix(nextrecord, 34, Mid((any.priority), 1, InStr((any.priority), "?") - 1))
                            .set_TextMatrix(nextrecord, 35, Mid((any.priority), (InStr((any.priority), "?") + 1), (InStr((InStr((any.priority), "?") + 1), (any.priority), "??") - (InStr((any.priority), "?") + 1))))
                            .set_TextMatrix(nextrecord, 36, Mid((any.priority), (InStr((InStr((any.priority), "?") + 1), (any.priority), "??") + 2), (InStr(InStr((InStr((any.priority), "?") + 1), (any.priority), "??") + 2, (any.priority), "???") - (InStr((InStr((any.priority), "?") + 1), (any.priority), "??") + 2))))
                            .set_TextMatrix(nextrecord, 37, Mid((any.priority), ((InStr(InStr((InStr((any.priority), "?") + 1), (any.priority), "??") + 2, (any.priority), "???")) + 3)))
                            nextrecord = 0
                        End With
                    Else
                        With msfg1
                            nextrecord = .Rows - 1
                            .set_TextMatrix(nextrecord, 0, fld_sign)
                            .set_TextMatrix(nextrecord, 1, any.fieldname)
                            .set_TextMatrix(nextrecord, 2, rptcolorder_text)
                            .set_TextMatrix(nextrecord, 3, cst_text)
                            .set_TextMatrix(nextrecord, 4, foldersign_text)
                            .set_TextMatrix(nextrecord, 5, ponditem_text)
                            .set_TextMatrix(nextrecord, 6, any.subwindowvalue1)
                            .set_TextMatrix(nextrecord, 7, any.subwindowvalue2)
                            .set_TextMatrix(nextrecord, 8, any.in_dex)
                            .set_TextMatrix(nextrecord, 9, any.display)
                            .set_TextMatrix(nextrecord, 10, any.fieldtype)
                            .set_TextMatrix(nextrecord, 11, any.in_put)
                            .set_TextMatrix(nextrecord, 12, any.output)
                            .set_TextMatrix(nextrecord, 13, any.formula) 'formula
                            .set_TextMatrix(nextrecord, 14, any.category)
                            .set_TextMatrix(nextrecord, 15, any.inputvalidation) 'inputvalidation
                            .set_TextMatrix(nextrecord, 16, any.subwindowformulaflow) 'formulaflow subwindow
                            .set_TextMatrix(nextrecord, 17, any.subwindow)
                            .set_TextMatrix(nextrecord, 18, "0")
                            .set_TextMatrix(nextrecord, 19, any.condition) 'conditio
                            .set_TextMatrix(nextrecord, 20, any.value) 'value
                            .set_TextMatrix(nextrecord, 21, any.formulaflow) 'formulaflow
                            .set_TextMatrix(nextrecord, 22, any.rowhide)
                            .set_TextMatrix(nextrecord, 23, any.showoutput)
                            .set_TextMatrix(nextrecord, 24, any.messages)
                            .set_TextMatrix(nextrecord, 25, any.reportcolumnorder)
                            .set_TextMatrix(nextrecord, 26, any.underline)
                            .set_TextMatrix(nextrecord, 27, any.spaces)
                            .set_TextMatrix(nextrecord, 28, any.changedtext)
                            .set_TextMatrix(nextrecord, 29, any.subinmain)
                            .set_TextMatrix(nextrecord, 30, any.reportrowhide)
                            .set_TextMatrix(nextrecord, 31, any.subtomain)
                            .set_TextMatrix(nextrecord, 32, "")
                            .set_TextMatrix(nextrecord, 33, "")
                            .set_TextMatrix(nextrecord, 34, any.priority)
                            nextrecord = 0
                        End With
                    End If
                End If
                ' anyYrch always ends up holding the last record filed into a grid.
                anyYrch = any
                ' A MAIN row whose value contains the sub-window marker text (compared ignoring
                ' case, with the marker chosen by GST_Software) and whose subwindow has no "+" is
                ' listed as "subwindow,counter|". For example subwindow "FRMX" at counter 12 adds
                ' "FRMX,12|". This list is used later for automatic subtable creation.
                If GST_Software = 0 Then
                    If InStr(1, any.value, "$%SW$%", CompareMethod.Text) > 0 AndAlso InStr(any.subwindow, "+") = 0 Then
                        app_onen_frm_err_msg = app_onen_frm_err_msg & any.subwindow & "," & sw_grid_incase_of & "|"
                    End If
                Else
                    If InStr(1, any.value, "$%SWGST$%", CompareMethod.Text) > 0 AndAlso InStr(any.subwindow, "+") = 0 Then
                        app_onen_frm_err_msg = app_onen_frm_err_msg & any.subwindow & "," & sw_grid_incase_of & "|"
                    End If
                End If
                ' Rows from counter 20 onward are formatted and given the standard rowheight;
                ' earlier rows get height 0, hiding them.
                If Not sw_grid_incase_of < 20 Then
                    formatgrid(msfg1, sw_grid_incase_of, "MAIN", -1)
                    msfg1.set_RowHeight(sw_grid_incase_of, rowheight)
                Else
                    msfg1.set_RowHeight(sw_grid_incase_of, 0)
                End If
                sw_grid_incase_of = sw_grid_incase_of + 1
            Else
                If UCase(Trim(any.windowname)) <> "MAIN" Then
                    '<Logic for formscombo (employer,investor,sports club) index starts here>
                    For GV25 = OldSWGrdRwCnt To msfg1.Rows - 1
                        If (UCase(Trim(msfg1.get_TextMatrix(GV25, 17))) = UCase(Trim(any.windowname))) Then
                            toflag = InStr(1, Trim(msfg1.get_TextMatrix(GV25, 17)), "+")
                            If toflag > 0 Then
                                totsubwin = Val(Mid(Trim(msfg1.get_TextMatrix(GV25, 17)), (toflag + 1)))
                                msfg1.Row = GV25
                                msfg1.Col = Val(Mid(Trim(msfg1.get_TextMatrix(GV25, 11)), InStrRev(Trim(msfg1.get_TextMatrix(GV25, 11)), ",") + 1))
                                msfg1.CellBackColor = System.Drawing.ColorTranslator.FromOle(subwindowcreatdedindication)
                                Exit For
                            End If
                        End If
                    Next GV25
                    '<Logic for formscombo (employer,investor,sports club) index ends here>
                    '<Logic for YRCH formscombo (employer,investor,sports club) index starts here>
                    If UCase(Trim(any.windowname)) = "FRM1" And Not tflag Then
                        If bfrm1_yrchityped = False Then
                            Errpart = 45 'form1-form1b3
                            anyYrch = any
                            ' The FRM1 target depends on filedataex: MDIItax.MSFGYRCH normally, or
                            ' frmmain.msfgfocus for data files.
                            If Not filedataex Then
                                If Not getfromfile_entries(MDIItax.MSFGYRCH, any, importflag, savefnumber, filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString) Then
                                    Exit Function
                                End If
                            Else
                                If Not getfromfile_entries(frmmain.msfgfocus, any, importflag, savefnumber, filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString) Then
                                    Exit Function
                                End If
                            End If
                        End If
                    ElseIf UCase(Trim(any.windowname)) = "FRM1YRCH" And Not tflag Then
                        If bfrm1_yrchityped = False Then
                            Errpart = 50
                            If Not getfromfile_entries(frmmain.msfgfocus, any, importflag, savefnumber, filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString) Then
                                Exit Function
                            End If
                            anyYrch = any
                            yrch_yrch_chnge_flg = True
                        End If
                        'newly added code YRCH begin
                    ElseIf UCase(Trim(any.windowname)) = "FRMITR" And Not tflag Then
                        Errpart = 55
                        ' While MSFGFRM1(1).Tag is blank, the record's fieldname is stored in the
                        ' Tag and no entries are read. Once the Tag is set, records for this
                        ' window are filed through getfromfile_entries. The three windows below
                        ' follow the same pattern.
                        If Not MDIItax.MSFGFRM1(1).Tag = "" Then
                            If Not getfromfile_entries(MDIItax.MSFGFRM1(1), any, importflag, savefnumber, filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString) Then
                                Exit Function
                            End If
                            anyYrch = any
                        Else
                            MDIItax.MSFGFRM1(1).Tag = any.fieldname  '----- assigned in the loading of the tb1yrch
                            'newly added code YRCH end
                        End If
                    ElseIf UCase(Trim(any.windowname)) = "FRM3CD" And Not tflag Then
                        Errpart = 60
                        If Not MDIItax.MSFGFRM1(2).Tag = "" Then
                            If Not getfromfile_entries(MDIItax.MSFGFRM1(2), any, importflag, savefnumber, filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString) Then
                                Exit Function
                            End If
                            anyYrch = any
                        Else
                            MDIItax.MSFGFRM1(2).Tag = any.fieldname   '----- assigned in the loading of the tb3cdyrch
                        End If
                        'newly added code YRCH begin
                    ElseIf UCase(Trim(any.windowname)) = "FRMITRYRCH" And Not tflag Then
                        Errpart = 65
                        If Not MDIItax.MSFGFRM1B4YRCH(1).Tag = "" Then
                            If Not getfromfile_entries(MDIItax.MSFGFRM1B4YRCH(1), any, importflag, savefnumber, filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString) Then
                                Exit Function
                            End If
                            anyYrch = any
                        Else
                            MDIItax.MSFGFRM1B4YRCH(1).Tag = any.fieldname   '----- assigned in the loading of the tb4yrch
                        End If
                    ElseIf UCase(Trim(any.windowname)) = "FRM3CDYRCH" And Not tflag Then
                        Errpart = 70
                        If Not MDIItax.MSFGFRM1B4YRCH(2).Tag = "" Then
                            If Not getfromfile_entries(MDIItax.MSFGFRM1B4YRCH(2), any, importflag, savefnumber, filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString) Then
                                Exit Function
                            End If
                            anyYrch = any
                        Else
                            MDIItax.MSFGFRM1B4YRCH(2).Tag = any.fieldname   '----- assigned in the loading of the tb4yrch
                        End If
                        'newly added code YRCH end
                    ElseIf Not tflag And Get_FRM1GrdIndx_GivenWindowYRCH(any.windowname, my_arr_indx_YRCH, True, "") Then
                        Errpart = 75                'cases for sw rows

                        ' A blank Tag means this is the grid's first record, so the grid is sized
                        ' here. The column count is read from the text of subtomain before its
                        ' first "\". From 2015, 5 or fewer gives 35 columns and 8 gives 39; before
                        ' 2015, 8 gives 40. A subtomain without "\" makes Mid raise an error,
                        ' which goes to Err_.
                        If MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).Tag = "" Then
                            MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).Tag = any.windowname
                            totalsubwindowcolumns = Val(Trim(Mid(Trim((any.subtomain)), 1, InStr(1, Trim((any.subtomain)), "\") - 1)))
                            MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).Rows = 0
                            If Not ay_First_part < 2015 Then
                                If Not totalsubwindowcolumns > 5 Then
                                    MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).Cols = 35
                                Else
                                    MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).Cols = 36 + totalsubwindowcolumns - 5
                                End If
                            Else
                                MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).Cols = 35 + totalsubwindowcolumns - 3
                            End If
                        End If

                        rptcolorder_text = any.col2
                        cst_text = any.col3
                        foldersign_text = any.col4
                        ponditem_text = any.col5
                        If ay_First_part < 2015 Then
                            rptcolorder_text = Trim(rptcolorder_text)
                            cst_text = Trim(cst_text)
                            foldersign_text = Trim(foldersign_text)
                            ponditem_text = Trim(ponditem_text)
                        End If

                        '########   change format   ########
                        totsubwindowcolumns1 = 1
                        ' morecolumns holds the extra column values, each preceded by "\". It is
                        ' trimmed only for years before 2015, and its length bounds the parse loop
                        ' below.
                        If ay_First_part < 2015 Then
                            strTemp1 = Trim(any.morecolumns)
                        Else
                            strTemp1 = any.morecolumns
                        End If
                        maxlinelength = Len(strTemp1)
                        MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).Rows = MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).Rows + 1
                        Recnt = 0
                        ' Recnt records the last fixed column written: 35 when column 35
                        ' (mergeflag) is filled, otherwise 34. For pre-2015 grids wider than 35
                        ' columns it is also set to 35, but column 35 is left empty.
                        If ay_First_part >= 2015 And MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).Cols > 35 Then
                            With MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH)
                                nextrecord = .Rows - 1
                                .set_TextMatrix(nextrecord, 0, any.foldsign)
                                .set_TextMatrix(nextrecord, 1, any.fieldname)
                                .set_TextMatrix(nextrecord, 2, rptcolorder_text)
                                .set_TextMatrix(nextrecord, 3, cst_text)
                                .set_TextMatrix(nextrecord, 4, foldersign_text)
                                .set_TextMatrix(nextrecord, 5, ponditem_text)
                                .set_TextMatrix(nextrecord, 6, any.subwindowvalue1)
                                .set_TextMatrix(nextrecord, 7, any.subwindowvalue2)
                                .set_TextMatrix(nextrecord, 8, any.in_dex)
                                .set_TextMatrix(nextrecord, 9, any.display)
                                .set_TextMatrix(nextrecord, 10, any.fieldtype)
                                .set_TextMatrix(nextrecord, 11, any.in_put)
                                .set_TextMatrix(nextrecord, 12, any.output)
                                .set_TextMatrix(nextrecord, 13, any.formula)
                                .set_TextMatrix(nextrecord, 14, any.category)
                                .set_TextMatrix(nextrecord, 15, any.inputvalidation)
                                .set_TextMatrix(nextrecord, 16, any.subwindowformulaflow)
                                .set_TextMatrix(nextrecord, 17, any.subwindow)
                                .set_TextMatrix(nextrecord, 18, "0")
                                .set_TextMatrix(nextrecord, 19, any.condition)
                                .set_TextMatrix(nextrecord, 20, any.value)
                                .set_TextMatrix(nextrecord, 21, any.formulaflow)
                                .set_TextMatrix(nextrecord, 22, any.rowhide)
                                .set_TextMatrix(nextrecord, 23, any.showoutput)
                                .set_TextMatrix(nextrecord, 24, any.messages)
                                .set_TextMatrix(nextrecord, 25, any.reportcolumnorder)
                                .set_TextMatrix(nextrecord, 26, any.underline)
                                .set_TextMatrix(nextrecord, 27, any.spaces)
                                .set_TextMatrix(nextrecord, 28, any.changedtext)
                                .set_TextMatrix(nextrecord, 29, any.subinmain)
                                .set_TextMatrix(nextrecord, 30, any.reportrowhide)
                                .set_TextMatrix(nextrecord, 31, any.subtomain)
                                .set_TextMatrix(nextrecord, 32, "")
                                .set_TextMatrix(nextrecord, 33, "")
                                .set_TextMatrix(nextrecord, 34, any.priority)
                                .set_TextMatrix(nextrecord, 35, (any.mergeflag))
                                Recnt = 35
                                nextrecord = 0
                            End With
                        Else
                            If ay_First_part < 2015 Then
                                With MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH)
                                    nextrecord = .Rows - 1
                                    .set_TextMatrix(nextrecord, 0, Trim(any.foldsign))
                                    .set_TextMatrix(nextrecord, 1, Trim(any.fieldname))
                                    .set_TextMatrix(nextrecord, 2, rptcolorder_text)
                                    .set_TextMatrix(nextrecord, 3, cst_text)
                                    .set_TextMatrix(nextrecord, 4, foldersign_text)
                                    .set_TextMatrix(nextrecord, 5, ponditem_text)
                                    .set_TextMatrix(nextrecord, 6, Trim(any.subwindowvalue1))
                                    .set_TextMatrix(nextrecord, 7, Trim(any.subwindowvalue2))
                                    .set_TextMatrix(nextrecord, 8, Trim(any.in_dex))
                                    .set_TextMatrix(nextrecord, 9, Trim(any.display))
                                    .set_TextMatrix(nextrecord, 10, Trim(any.fieldtype))
                                    .set_TextMatrix(nextrecord, 11, Trim(any.in_put))
                                    .set_TextMatrix(nextrecord, 12, Trim(any.output))
                                    .set_TextMatrix(nextrecord, 13, Trim(any.formula))
                                    .set_TextMatrix(nextrecord, 14, Trim(any.category))
                                    .set_TextMatrix(nextrecord, 15, Trim(any.inputvalidation))
                                    .set_TextMatrix(nextrecord, 16, Trim(any.subwindowformulaflow))
                                    .set_TextMatrix(nextrecord, 17, Trim(any.subwindow))
                                    .set_TextMatrix(nextrecord, 18, "0")
                                    .set_TextMatrix(nextrecord, 19, Trim(any.condition))
                                    .set_TextMatrix(nextrecord, 20, Trim(any.value))
                                    .set_TextMatrix(nextrecord, 21, Trim(any.formulaflow))
                                    .set_TextMatrix(nextrecord, 22, Trim(any.rowhide))
                                    .set_TextMatrix(nextrecord, 23, Trim(any.showoutput))
                                    .set_TextMatrix(nextrecord, 24, Trim(any.messages))
                                    .set_TextMatrix(nextrecord, 25, Trim(any.reportcolumnorder))
                                    .set_TextMatrix(nextrecord, 26, Trim(any.underline))
                                    .set_TextMatrix(nextrecord, 27, Trim(any.spaces))
                                    .set_TextMatrix(nextrecord, 28, Trim(any.changedtext))
                                    .set_TextMatrix(nextrecord, 29, Trim(any.subinmain))
                                    .set_TextMatrix(nextrecord, 30, Trim(any.reportrowhide))
                                    .set_TextMatrix(nextrecord, 31, Trim(any.subtomain))
                                    .set_TextMatrix(nextrecord, 32, "")
                                    .set_TextMatrix(nextrecord, 33, "")
                                    .set_TextMatrix(nextrecord, 34, Trim(any.priority))
                                    Recnt = 34
                                    If .Cols > 35 Then Recnt = 35
                                    nextrecord = 0
                                End With
                            Else
                                With MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH)
                                    nextrecord = .Rows - 1
                                    .set_TextMatrix(nextrecord, 0, any.foldsign)
                                    .set_TextMatrix(nextrecord, 1, any.fieldname)
                                    .set_TextMatrix(nextrecord, 2, rptcolorder_text)
                                    .set_TextMatrix(nextrecord, 3, cst_text)
                                    .set_TextMatrix(nextrecord, 4, foldersign_text)
                                    .set_TextMatrix(nextrecord, 5, ponditem_text)
                                    .set_TextMatrix(nextrecord, 6, any.subwindowvalue1)
                                    .set_TextMatrix(nextrecord, 7, any.subwindowvalue2)
                                    .set_TextMatrix(nextrecord, 8, any.in_dex)
                                    .set_TextMatrix(nextrecord, 9, any.display)
                                    .set_TextMatrix(nextrecord, 10, any.fieldtype)
                                    .set_TextMatrix(nextrecord, 11, any.in_put)
                                    .set_TextMatrix(nextrecord, 12, any.output)
                                    .set_TextMatrix(nextrecord, 13, any.formula)
                                    .set_TextMatrix(nextrecord, 14, any.category)
                                    .set_TextMatrix(nextrecord, 15, any.inputvalidation)
                                    .set_TextMatrix(nextrecord, 16, any.subwindowformulaflow)
                                    .set_TextMatrix(nextrecord, 17, any.subwindow)
                                    .set_TextMatrix(nextrecord, 18, "0")
                                    .set_TextMatrix(nextrecord, 19, any.condition)
                                    .set_TextMatrix(nextrecord, 20, any.value)
                                    .set_TextMatrix(nextrecord, 21, any.formulaflow)
                                    .set_TextMatrix(nextrecord, 22, any.rowhide)
                                    .set_TextMatrix(nextrecord, 23, any.showoutput)
                                    .set_TextMatrix(nextrecord, 24, any.messages)
                                    .set_TextMatrix(nextrecord, 25, any.reportcolumnorder)
                                    .set_TextMatrix(nextrecord, 26, any.underline)
                                    .set_TextMatrix(nextrecord, 27, any.spaces)
                                    .set_TextMatrix(nextrecord, 28, any.changedtext)
                                    .set_TextMatrix(nextrecord, 29, any.subinmain)
                                    .set_TextMatrix(nextrecord, 30, any.reportrowhide)
                                    .set_TextMatrix(nextrecord, 31, any.subtomain)
                                    .set_TextMatrix(nextrecord, 32, "")
                                    .set_TextMatrix(nextrecord, 33, "")
                                    .set_TextMatrix(nextrecord, 34, any.priority)
                                    Recnt = 34
                                    nextrecord = 0
                                End With
                            End If
                        End If
                        ' Each pass takes the text between one "\" and the next into the next
                        ' column. Then rowcnt is set just before that next "\", so the following
                        ' pass starts on it. For "\a\bc" after column 35 this writes "a" to column
                        ' 36 and "bc" to column 37. Text before the first "\" is never written,
                        ' writing stops once Recnt reaches Cols, and an empty string writes
                        ' nothing.
                        For rowcnt = totsubwindowcolumns1 To maxlinelength
                            ': Detect a string parameter
                            currstart = InStr(rowcnt, strTemp1, "\") + 1
                            currend = InStr(currstart, strTemp1, "\")
                            If currend = 0 Then currend = maxlinelength + 1
                            Recnt = Recnt + 1
                            If Not MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).Cols > Recnt Then
                                Exit For
                            End If
                            If Not ay_First_part < 2015 Then
                                MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).set_TextMatrix(MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).Rows - 1, Recnt, Mid(strTemp1, currstart, currend - currstart))
                            Else
                                MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).set_TextMatrix(MDIItax.MSFGSWB4YRCH(my_arr_indx_YRCH).Rows - 1, Recnt, Trim(Mid(strTemp1, currstart, currend - currstart)))
                            End If
                            If currend = 0 Then Exit For
                            totsubwindowcolumns1 = currend - 1
                            rowcnt = totsubwindowcolumns1
                            ': Next record if applicable
                        Next
                        anyYrch = any
                        '######## end   ########
                    ElseIf UCase(Trim(any.windowname)) = "TRLBAL" And Not tflag Then 'trail balance sub window grid but here only one grid is there
                        Errpart = 80
                        With MDIItax.GrdTrBalMain(0)
                            .Rows = .Rows + 1
                            nextrecord = .Rows - 1
                            .set_TextMatrix(nextrecord, 0, any.foldsign)
                            .set_TextMatrix(nextrecord, 1, any.fieldname)
                            .set_TextMatrix(nextrecord, 2, any.col2)
                            .set_TextMatrix(nextrecord, 3, any.col3)
                            .set_TextMatrix(nextrecord, 4, any.col4)
                            .set_TextMatrix(nextrecord, 5, any.col5)
                            .set_TextMatrix(nextrecord, 6, any.subwindowvalue1)
                            .set_TextMatrix(nextrecord, 7, any.subwindowvalue2)
                            .set_TextMatrix(nextrecord, 8, any.in_dex)
                            .set_TextMatrix(nextrecord, 9, any.display)
                            .set_TextMatrix(nextrecord, 10, any.fieldtype)
                            .set_TextMatrix(nextrecord, 11, any.in_put)
                            .set_TextMatrix(nextrecord, 12, any.output)
                            .set_TextMatrix(nextrecord, 13, any.formula)
                            .set_TextMatrix(nextrecord, 14, any.category)
                            .set_TextMatrix(nextrecord, 15, any.inputvalidation)
                            .set_TextMatrix(nextrecord, 16, any.subwindowformulaflow)
                            .set_TextMatrix(nextrecord, 17, any.subwindow)
                            .set_TextMatrix(nextrecord, 18, any.condition)
                            .set_TextMatrix(nextrecord, 19, any.value)
                            .set_TextMatrix(nextrecord, 20, any.formulaflow)
                            .set_TextMatrix(nextrecord, 21, any.rowhide)
                            .set_TextMatrix(nextrecord, 22, any.showoutput)
                            If .Cols > 23 Then
                                .set_TextMatrix(nextrecord, 23, any.messages)
                                .set_TextMatrix(nextrecord, 24, any.reportcolumnorder)
                                .set_TextMatrix(nextrecord, 25, any.underline)
                                .set_TextMatrix(nextrecord, 26, any.spaces)
                                .set_TextMatrix(nextrecord, 27, any.changedtext)
                                .set_TextMatrix(nextrecord, 28, any.subinmain)
                                .set_TextMatrix(nextrecord, 29, any.reportrowhide)
                                .set_TextMatrix(nextrecord, 30, any.subtomain)
                                .set_TextMatrix(nextrecord, 31, any.morecolumns)
                                .set_TextMatrix(nextrecord, 32, any.mergeflag)
                                .set_TextMatrix(nextrecord, 33, any.priority)
                            End If
                            nextrecord = 0
                        End With
                        anyYrch = any
                    ElseIf UCase(Trim(any.windowname)) = "ADJENRTY" And Not tflag Then 'must be of 12 character length when ever new grid added
                        Errpart = 85
                        'adjustment entry grid
                        With MDIItax.GrdTrBalMain(1)
                            .Rows = .Rows + 1
                            nextrecord = .Rows - 1
                            .set_TextMatrix(nextrecord, 0, any.foldsign)
                            .set_TextMatrix(nextrecord, 1, any.fieldname)
                            .set_TextMatrix(nextrecord, 2, any.col2)
                            .set_TextMatrix(nextrecord, 3, any.col3)
                            .set_TextMatrix(nextrecord, 4, any.col4)
                            .set_TextMatrix(nextrecord, 5, any.col5)
                            .set_TextMatrix(nextrecord, 6, any.subwindowvalue1)
                            .set_TextMatrix(nextrecord, 7, any.subwindowvalue2)
                            .set_TextMatrix(nextrecord, 8, any.in_dex)
                            .set_TextMatrix(nextrecord, 9, any.display)
                            .set_TextMatrix(nextrecord, 10, any.fieldtype)
                            .set_TextMatrix(nextrecord, 11, any.in_put)
                            .set_TextMatrix(nextrecord, 12, any.output)
                            nextrecord = 0
                        End With
                        anyYrch = any
                    End If
                    ' Runs only when the column 17 search found a parent row with "+". The next
                    ' search starts from that row, frmArrayIndex is raised to this index if it is
                    ' lower, and MSFGsw element totsubwin is loaded, renamed and kept from
                    ' redrawing while rows are added.
                    If Not GV25 > msfg1.Rows - 1 Then
                        Errpart = 90
                        'cases for sw form(s)
                        OldSWGrdRwCnt = GV25
                        If Not totsubwin < frmArrayIndex Then frmArrayIndex = totsubwin
                        frmmain.MSFGsw.Load(totsubwin)
                        frmmain.MSFGsw(totsubwin).Name = getArrayGridname(frmmain.MSFGsw(totsubwin).Name, totsubwin) 'changing name of grid based on index
                        frmmain.MSFGsw(totsubwin).Redraw = False
                        ' The window name before "+" is taken using toflag from the search above,
                        ' which is non-zero whenever this block runs.
                        strTemp = Trim(Mid(any.windowname, 1, toflag - 1))
                        FrmWindName = Trim(any.windowname)
                        If strTemp = "FBR" Or strTemp = "WTX" Or strTemp = "92E" Then
                            special_sw_name = strTemp
                        End If
                        ' The sub-window is sized with the same formula as the YRCH grids, from
                        ' the count before the first "\" in subtomain.
                        totalsubwindowcolumns = Val(Trim(Mid(Trim((any.subtomain)), 1, InStr(1, Trim((any.subtomain)), "\") - 1)))
                        frmmain.MSFGsw(totsubwin).Rows = 0
                        If Not ay_First_part < 2015 Then
                            If Not totalsubwindowcolumns > 5 Then
                                frmmain.MSFGsw(totsubwin).Cols = 35
                            Else
                                frmmain.MSFGsw(totsubwin).Cols = 36 + totalsubwindowcolumns - 5
                            End If
                        Else
                            frmmain.MSFGsw(totsubwin).Cols = 35 + totalsubwindowcolumns - 3
                        End If
                        special_sw_name = ""
                        ' Files consecutive records into this sub-window for as long as their
                        ' windowname equals the parent row's column 17 text (compared
                        ' case-sensitively after Trim), reading each next record at the end of a
                        ' pass.
                        Do While (Not EOF(savefnumber) And Trim(any.windowname) = Trim(msfg1.get_TextMatrix(GV25, 17)))
                            samecolwidth = False
                            rptcolorder_text = any.col2
                            cst_text = any.col3
                            foldersign_text = any.col4
                            ponditem_text = any.col5
                            If ay_First_part < 2015 Then
                                rptcolorder_text = Trim(rptcolorder_text)
                                cst_text = Trim(cst_text)
                                foldersign_text = Trim(foldersign_text)
                                ponditem_text = Trim(ponditem_text)
                            End If
                            '########   change format   ########
                            totsubwindowcolumns1 = 1
                            strTemp1 = any.morecolumns
                            If ay_First_part < 2015 Then
                                strTemp1 = Trim(strTemp1)
                            End If
                            maxlinelength = Len(strTemp1)
                            frmmain.MSFGsw(totsubwin).Rows = frmmain.MSFGsw(totsubwin).Rows + 1
                            Recnt = 0
                            ' The layout is chosen by the count from subtomain rather than by
                            ' Cols: column 35 holds mergeflag only from year 2015 with more than
                            ' five columns, and pre-2015 rows are trimmed.
                            If ay_First_part >= 2015 And totalsubwindowcolumns > 5 Then
                                With frmmain.MSFGsw(totsubwin)
                                    nextrecord = .Rows - 1
                                    .set_TextMatrix(nextrecord, 0, any.foldsign)
                                    .set_TextMatrix(nextrecord, 1, any.fieldname)
                                    .set_TextMatrix(nextrecord, 2, rptcolorder_text)
                                    .set_TextMatrix(nextrecord, 3, cst_text)
                                    .set_TextMatrix(nextrecord, 4, foldersign_text)
                                    .set_TextMatrix(nextrecord, 5, ponditem_text)
                                    .set_TextMatrix(nextrecord, 6, any.subwindowvalue1)
                                    .set_TextMatrix(nextrecord, 7, any.subwindowvalue2)
                                    .set_TextMatrix(nextrecord, 8, any.in_dex)
                                    .set_TextMatrix(nextrecord, 9, any.display)
                                    .set_TextMatrix(nextrecord, 10, any.fieldtype)
                                    .set_TextMatrix(nextrecord, 11, any.in_put)
                                    .set_TextMatrix(nextrecord, 12, any.output)
                                    .set_TextMatrix(nextrecord, 13, any.formula)
                                    .set_TextMatrix(nextrecord, 14, any.category)
                                    .set_TextMatrix(nextrecord, 15, any.inputvalidation)
                                    .set_TextMatrix(nextrecord, 16, any.subwindowformulaflow)
                                    .set_TextMatrix(nextrecord, 17, any.subwindow)
                                    .set_TextMatrix(nextrecord, 18, "0")
                                    .set_TextMatrix(nextrecord, 19, any.condition)
                                    .set_TextMatrix(nextrecord, 20, any.value)
                                    .set_TextMatrix(nextrecord, 21, any.formulaflow)
                                    .set_TextMatrix(nextrecord, 22, any.rowhide)
                                    .set_TextMatrix(nextrecord, 23, any.showoutput)
                                    .set_TextMatrix(nextrecord, 24, any.messages)
                                    .set_TextMatrix(nextrecord, 25, any.reportcolumnorder)
                                    .set_TextMatrix(nextrecord, 26, any.underline)
                                    .set_TextMatrix(nextrecord, 27, any.spaces)
                                    .set_TextMatrix(nextrecord, 28, any.changedtext)
                                    .set_TextMatrix(nextrecord, 29, any.subinmain)
                                    .set_TextMatrix(nextrecord, 30, any.reportrowhide)
                                    .set_TextMatrix(nextrecord, 31, any.subtomain)
                                    .set_TextMatrix(nextrecord, 32, "")
                                    .set_TextMatrix(nextrecord, 33, "")
                                    .set_TextMatrix(nextrecord, 34, any.priority)
                                    .set_TextMatrix(nextrecord, 35, (any.mergeflag))
                                    Recnt = 35
                                    nextrecord = 0
                                End With
                            ElseIf Not ay_First_part < 2015 Then
                                With frmmain.MSFGsw(totsubwin)
                                    nextrecord = .Rows - 1
                                    .set_TextMatrix(nextrecord, 0, any.foldsign)
                                    .set_TextMatrix(nextrecord, 1, any.fieldname)
                                    .set_TextMatrix(nextrecord, 2, rptcolorder_text)
                                    .set_TextMatrix(nextrecord, 3, cst_text)
                                    .set_TextMatrix(nextrecord, 4, foldersign_text)
                                    .set_TextMatrix(nextrecord, 5, ponditem_text)
                                    .set_TextMatrix(nextrecord, 6, any.subwindowvalue1)
                                    .set_TextMatrix(nextrecord, 7, any.subwindowvalue2)
                                    .set_TextMatrix(nextrecord, 8, any.in_dex)
                                    .set_TextMatrix(nextrecord, 9, any.display)
                                    .set_TextMatrix(nextrecord, 10, any.fieldtype)
                                    .set_TextMatrix(nextrecord, 11, any.in_put)
                                    .set_TextMatrix(nextrecord, 12, any.output)
                                    .set_TextMatrix(nextrecord, 13, any.formula)
                                    .set_TextMatrix(nextrecord, 14, any.category)
                                    .set_TextMatrix(nextrecord, 15, any.inputvalidation)
                                    .set_TextMatrix(nextrecord, 16, any.subwindowformulaflow)
                                    .set_TextMatrix(nextrecord, 17, any.subwindow)
                                    .set_TextMatrix(nextrecord, 18, "0")
                                    .set_TextMatrix(nextrecord, 19, any.condition)
                                    .set_TextMatrix(nextrecord, 20, any.value)
                                    .set_TextMatrix(nextrecord, 21, any.formulaflow)
                                    .set_TextMatrix(nextrecord, 22, any.rowhide)
                                    .set_TextMatrix(nextrecord, 23, any.showoutput)
                                    .set_TextMatrix(nextrecord, 24, any.messages)
                                    .set_TextMatrix(nextrecord, 25, any.reportcolumnorder)
                                    .set_TextMatrix(nextrecord, 26, any.underline)
                                    .set_TextMatrix(nextrecord, 27, any.spaces)
                                    .set_TextMatrix(nextrecord, 28, any.changedtext)
                                    .set_TextMatrix(nextrecord, 29, any.subinmain)
                                    .set_TextMatrix(nextrecord, 30, any.reportrowhide)
                                    .set_TextMatrix(nextrecord, 31, any.subtomain)
                                    .set_TextMatrix(nextrecord, 32, "")
                                    .set_TextMatrix(nextrecord, 33, "")
                                    .set_TextMatrix(nextrecord, 34, any.priority)
                                    Recnt = 34
                                    nextrecord = 0
                                End With
                            Else
                                With frmmain.MSFGsw(totsubwin)
                                    nextrecord = .Rows - 1
                                    .set_TextMatrix(nextrecord, 0, Trim(any.foldsign))
                                    .set_TextMatrix(nextrecord, 1, Trim(any.fieldname))
                                    .set_TextMatrix(nextrecord, 2, rptcolorder_text)
                                    .set_TextMatrix(nextrecord, 3, cst_text)
                                    .set_TextMatrix(nextrecord, 4, foldersign_text)
                                    .set_TextMatrix(nextrecord, 5, ponditem_text)
                                    .set_TextMatrix(nextrecord, 6, Trim(any.subwindowvalue1))
                                    .set_TextMatrix(nextrecord, 7, Trim(any.subwindowvalue2))
                                    .set_TextMatrix(nextrecord, 8, Trim(any.in_dex))
                                    .set_TextMatrix(nextrecord, 9, Trim(any.display))
                                    .set_TextMatrix(nextrecord, 10, Trim(any.fieldtype))
                                    .set_TextMatrix(nextrecord, 11, Trim(any.in_put))
                                    .set_TextMatrix(nextrecord, 12, Trim(any.output))
                                    .set_TextMatrix(nextrecord, 13, Trim(any.formula))
                                    .set_TextMatrix(nextrecord, 14, Trim(any.category))
                                    .set_TextMatrix(nextrecord, 15, Trim(any.inputvalidation))
                                    .set_TextMatrix(nextrecord, 16, Trim(any.subwindowformulaflow))
                                    .set_TextMatrix(nextrecord, 17, Trim(any.subwindow))
                                    .set_TextMatrix(nextrecord, 18, "0")
                                    .set_TextMatrix(nextrecord, 19, Trim(any.condition))
                                    .set_TextMatrix(nextrecord, 20, Trim(any.value))
                                    .set_TextMatrix(nextrecord, 21, Trim(any.formulaflow))
                                    .set_TextMatrix(nextrecord, 22, Trim(any.rowhide))
                                    .set_TextMatrix(nextrecord, 23, Trim(any.showoutput))
                                    .set_TextMatrix(nextrecord, 24, Trim(any.messages))
                                    .set_TextMatrix(nextrecord, 25, Trim(any.reportcolumnorder))
                                    .set_TextMatrix(nextrecord, 26, Trim(any.underline))
                                    .set_TextMatrix(nextrecord, 27, Trim(any.spaces))
                                    .set_TextMatrix(nextrecord, 28, Trim(any.changedtext))
                                    .set_TextMatrix(nextrecord, 29, Trim(any.subinmain))
                                    .set_TextMatrix(nextrecord, 30, Trim(any.reportrowhide))
                                    .set_TextMatrix(nextrecord, 31, Trim(any.subtomain))
                                    .set_TextMatrix(nextrecord, 32, "")
                                    .set_TextMatrix(nextrecord, 33, "")
                                    .set_TextMatrix(nextrecord, 34, Trim(any.priority))
                                    Recnt = 34
                                    If .Cols > 35 Then Recnt = 35
                                    nextrecord = 0
                                End With
                            End If
                            ' The extra "\"-separated values are parsed in the same way as for the
                            ' YRCH grids, bounded by the column count captured in cntrcols.
                            nextrecord = frmmain.MSFGsw(totsubwin).Rows - 1
                            cntrcols = frmmain.MSFGsw(totsubwin).Cols
                            For rowcnt = totsubwindowcolumns1 To maxlinelength
                                ': Detect a string parameter
                                currstart = InStr(rowcnt, strTemp1, "\") + 1
                                currend = InStr(currstart, strTemp1, "\")
                                If currend = 0 Then currend = maxlinelength + 1
                                ': Create columns for each terminal param
                                Recnt = Recnt + 1
                                If Not cntrcols > Recnt Then
                                    Exit For
                                End If
                                If Not ay_First_part < 2015 Then
                                    frmmain.MSFGsw(totsubwin).set_TextMatrix(nextrecord, Recnt, Mid(strTemp1, currstart, currend - currstart))
                                Else
                                    frmmain.MSFGsw(totsubwin).set_TextMatrix(nextrecord, Recnt, Trim(Mid(strTemp1, currstart, currend - currstart)))
                                End If
                                If currend = 0 Then Exit For
                                totsubwindowcolumns1 = currend - 1
                                rowcnt = totsubwindowcolumns1
                                ': Next record if applicable
                            Next
                            nextrecord = 0
                            cntrcols = 0
                            anyYrch = any
                            '######## end   ########
                            FileGet(savefnumber, any, -1)
                            ' An ENDOFFILE met here is logged as unexpected and still counts as
                            ' the end. Autorecover files and a marker at the end of the file
                            ' finish at once after the column widths are set. Otherwise the next
                            ' record is read, and a second consecutive marker is skipped the same
                            ' way.
                            If Trim(any.fieldname) = "ENDOFFILE" Then
                                SpecialErrorMsgLog("'ENDOFFILE' in between" & Space(10) & "Proc:getfromfile, filename =" & filename & ",ErrPart = " & Errpart, "getfromfile", "", Nothing, False, True, False, False, -1)
                                finishflag = True
                                If InStr(1, UCase(filename), UCase(AutorecoverStr)) > 0 Then
                                    setSWColWidths(frmmain.MSFGsw(totsubwin))
                                    GoTo EndOfRead
                                ElseIf Not EOF(savefnumber) Then
                                    FileGet(savefnumber, any, -1)
                                    If Trim(any.fieldname) = "ENDOFFILE" Then
                                        If Not EOF(savefnumber) Then
                                            FileGet(savefnumber, any, -1)
                                        Else
                                            setSWColWidths(frmmain.MSFGsw(totsubwin))
                                            GoTo EndOfRead
                                        End If
                                    End If
                                Else
                                    setSWColWidths(frmmain.MSFGsw(totsubwin))
                                    GoTo EndOfRead
                                End If
                            End If
                            ' The record read ahead is converted here, and newflag is cleared so
                            ' that the outer loop neither reads over it nor converts it again.
                            any = fileencrypt(any, 1)
                            newflag = False
                        Loop
                        setSWColWidths(frmmain.MSFGsw(totsubwin))
                    End If
                End If
            End If
        Loop
' Reached after the loop, or by a jump from the sub-window loop when the data ended. The handle is
' closed on both paths.
EndOfRead:
        'Update the data from the file file sub
        Errpart = 95
        FileClose(savefnumber)
        importflag = 0
        ' A file without any ENDOFFILE marker is rejected even if all its rows were read.
        If Not finishflag Then
            getfromfileErrhndlr("EOF missing", "", filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString, False)
            UndoEventAvoidMassProcess = 0
            Exit Function
        End If
        'code to select the residence status based on header row in grid
        If blankResStatus = 1 Then
            blankResStatus = 0
            If Trim(msfg1.get_TextMatrix(0, 15)) = "" Then
                getfromfileErrhndlr("Residence status blank in grid and header row.", "", filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString, False)
                UndoEventAvoidMassProcess = 0
                Exit Function
            End If
            For intCounter = 0 To frmmain.cmbResStatus.Items.Count - 1
                If UCase(Trim(Mid(frmmain.cmbResStatus.Items(intCounter), (InStr(1, frmmain.cmbResStatus.Items(intCounter), "-") + 1)))) = UCase(Trim(msfg1.get_TextMatrix(0, 15))) Then
                    fResStatus = True
                    ModXML.cmbResVal = ModXML.cmbResVal & " getfromfile_bfr2: " & frmmain.cmbResStatus.Text & "," & Format(Now(), "dd-MMM-yyyy hh:mm:ss tt")
                    frmmain.cmbResStatus.Text = frmmain.cmbResStatus.Items(intCounter)
                    ModXML.cmbResVal = ModXML.cmbResVal & " getfromfile_aftr2: " & frmmain.cmbResStatus.Text & "," & Format(Now(), "dd-MMM-yyyy hh:mm:ss tt")
                    fResStatus = False
                    Exit For
                End If
            Next
        End If

        OverrideCurFileSettings(frmmain.MsfgInter(0), "", 0, 0)

        ' When the filing-date box is checked, the date becomes 1 April of the year before "-" in
        ' txtname(2) if today is earlier than that date, otherwise today. For "2024-25", any date
        ' before 1-Apr-2024 shows "01-Apr-2024".
        If frmmain.chkfillingdate.CheckState = CheckState.Checked Then
            If (Today < CDate("1-Apr-" & Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1))) Then
                frmmain.txtfildate.Text = VB6.Format("1-Apr-" & Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-") - 1), "dd-mmm-yyyy")
            Else
                frmmain.txtfildate.Text = VB6.Format(Today, "dd-mmm-yyyy")
            End If
        End If
        ' Set to 1 for the post-load steps and cleared once they finish, or in the reset and error
        ' blocks.
        swLoading = 1
        ' For GST files, the folder text computed into txtname(17) is also written into row 7,
        ' column 27 of the grid before the folder identification and menus are set.
        If GST_Software = 1 Then
            frmmain.txtname(17).Text = Set_Forms_BasedOnTaxPayerType() '02-Status Section Folder(It depends on Taxpayer type)
            frmmain.txtname(23).Text = FormsToDispayinHomewindw() '02-Tax (This folder has to be shown in the home window)
            msfg1.set_TextMatrix(7, 27, frmmain.txtname(17).Text)
            SetGSTINOrLegalWiseFolderIdentification(msfg1)
            Call ShowMonthMenu_BasedonPeriod()
            Call GST_E_retrnnPaprRetrnVisblty(False, Nothing)
            Call toolbarvisible()
        End If

        ' curfile is set only now, after the data has been read and checked.
        curfile = filename
        ' A grid marked CORRUPTED in row 8, column 7 is rejected with that cell's text as the
        ' message.
        If InStr(1, frmmain.msfg1.get_TextMatrix(8, 7), "CORRUPTED", CompareMethod.Text) > 0 Then
            getfromfileErrhndlr(Trim(frmmain.msfg1.get_TextMatrix(8, 7)), "", filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString, False)
            UndoEventAvoidMassProcess = 0
            Exit Function
        End If
        ' Before 2021, formulas run here. From 2021 only the head start rows are set now, and
        ' formulas run after subtable creation below.
        If ay_First_part < 2021 Then
            Processformula_calledproc = "getfromfile1"
            processformula(frmmain.msfg1, 20, False, False, False, False, False, False, "", 0)
            Processformula_calledproc = ""
        Else
            getheadstartrows(frmmain.msfg1, False)
        End If
        msfg1.Refresh()
        If Not getfromfile_MDIItax_CaptionSet(importflag, savefnumber, filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString) Then
            Exit Function
        End If
        '### sequences of the calls in the below two procedures matters
        ChangeMDIcaption()
        ' For non-GST files from 2018, labels 32 and 33 are shown only when row 7, column 5 has
        ' text.
        If GST_Software = 0 And ay_First_part >= 2018 Then
            If frmmain.msfg1.get_TextMatrix(7, 5) <> "" Then
                frmmain.Label1(32).Visible = True
                frmmain.Label1(33).Visible = True
                frmmain.Label1(32).Text = (frmmain.msfg1.get_TextMatrix(7, 5))
            End If
        End If
        'From the previous form
        headalreadyselected = False
        'Reinitilaize the variable
        totalsubwindowcolumns = 5
        rowselmain = 0
        colselmain = 0
        rptcolorder_text = ""
        cst_text = ""
        foldersign_text = ""  '-------  code for 11,305,C -- 'reInitialisation added
        ponditem_text = ""
        fld_sign = ""
        strTemp1 = ""
        fileGrdCurrntChngdVrsn = ""
        ' A blank index in row 1, column 8 is treated as a damaged file.
        If Trim(frmmain.msfg1.get_TextMatrix(1, 8)) = "" Then
            getfromfileErrhndlr("2nd row Index missing", "", filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString, False)
            UndoEventAvoidMassProcess = 0
            Exit Function
        End If
        ' Data files are finished through getfromfile_versionminorTrue with the collected
        ' sub-window list. Other files go through automatic subtable creation only when not batch
        ' importing, not exporting to TDS, not a sample, not tflag and not an autorecover file.
        If filedataex Then
            If Not getfromfile_versionminorTrue(specialFBT_subtable, msfg1, fileVersion, SectionType, yrch_yrch_chnge_flg, usnIncrement, rowcnt, importflag, savefnumber, filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString, app_onen_frm_err_msg) Then
                Exit Function
            End If
        Else
            If importall = 0 And ExportDataToTDS = 0 And Not frmmain.sampleclick And Not tflag _
                And InStr(1, UCase(filename), UCase(AutorecoverStr)) = 0 Then
                ' From year 2023 subtables are created for the windows collected from MAIN rows;
                ' any error there rejects the file.
                If Not ay_First_part < 2023 Then
                    Call Auto_subtable_creation_forErrcase(app_onen_frm_err_msg, SectionType, ErrDuringAuto_subtable_creation)
                    If ErrDuringAuto_subtable_creation Then
                        getfromfileErrhndlr("Auto subtable creation error", "", filename _
                                            , Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString, False)
                        UndoEventAvoidMassProcess = 0   '--null change
                        Exit Function
                    End If
                End If
                ' When firm-file import returns 1 or SectionType is 1, the file is saved at once
                ' unless it is read-only, and any held handle is released.
                If ImportDataFrom_FirmFile("", True) = 1 OrElse SectionType = 1 Then
                    If ReadOnlyFile = "" Then SaveToFile(msfg1, filename, False, True, True, False)
                    If Not openfnumber = -120 Then
                        FileClose(openfnumber)
                        openfnumber = -120
                    End If
                End If
            End If
        End If
        Processformula_calledproc = "getfromfile2"
        If Not ay_First_part < 2021 Then
            processformula(frmmain.msfg1, 20, False, False, False, False, False, False, "", 0)
        End If
        Processformula_calledproc = ""
        CheckFor_ITRData_Entered_new() 'itr data has been not filled to show data in grid colour
        ' In batch mode 5, the text after the first "/" of row 1, column 31 is appended to row 5,
        ' column 22 with a batch prefix. For example "abc/def" with batchno 7 appends "/E 7|def".
        If importall = 5 Then
            strForAllSWS = frmmain.msfg1.get_TextMatrix(1, 31)
            If InStr(1, strForAllSWS, "/") > 0 Then
                strForAllSWS = Mid(strForAllSWS, InStr(1, strForAllSWS, "/") + 1)
            End If
            strForAllSWS = "/E " & batchno & "|" & strForAllSWS
            frmmain.msfg1.set_TextMatrix(5, 22, frmmain.msfg1.get_TextMatrix(5, 22) & strForAllSWS)
        End If
        'file opening end
        If InStr(1, curfile, ".tax.wb", vbTextCompare) > 0 Then
            curfile = ""
        End If
        If InStr(1, curfile, ".wgst.wb", vbTextCompare) > 0 Then
            curfile = ""
        End If
        BatchEXEHistorySaveToGrid("SARAL", 0, "", "")
        Errpart = 0
        ' FileSystemObject is used here for the file attributes and, further down, for the
        ' extension test.
        any_stting_file_attr = New FileSystemObjectClass
        If Not InStr(1, UCase(filename), UCase(AutorecoverStr)) > 0 Then
            If Not tflag Then
                ' For years before 2015 the file's attributes are cleared (0) before opening, and
                ' set to 1 afterwards; failures there are ignored.
                If ay_First_part < 2015 Then
                    On Error Resume Next
                    any_stting_file_attr.GetFile(filename).Attributes = 0
                    On Error GoTo Err_
                End If
                ' The handle opened here stays open in openfnumber after the method returns, so
                ' its write lock holds until the next load closes it.
                If bJavaErrWebPageOpen = 0 Then '-- if we are not opening file coz of file lock error and java error then only open file
                    savefnumber = FreeFile()        'Declaration of the free file number
                    FileOpen(savefnumber, filename, OpenMode.Binary, , OpenShare.LockWrite, Len(any))
                    openfnumber = savefnumber
                Else
                    TaxFileClosedForFileLockError = curfile
                End If
                If ay_First_part < 2015 Then
                    On Error Resume Next
                    any_stting_file_attr.GetFile(filename).Attributes = 1
                    On Error GoTo Err_
                End If
            End If
        End If

        Dim strOut As String = ""
        RevisedRetificationLabel(strOut, False)
        LockedFile = False
        ' When row 0, column 30 is not "TRUE", the file is locked only if EDIT is not applicable,
        ' and a track-changes row is added when row 5, column 19 is numeric and non-zero.
        ' Otherwise the cell text itself decides the lock.
        If UCase(Trim(msfg1.get_TextMatrix(0, 30))) <> "TRUE" Then
            If Not ThisFeatureApplicable("EDIT", True, "") Then
                LockedFile = True
                frmmain.locking_file(True)
            End If
            If Not Val(Trim(msfg1.get_TextMatrix(5, 19))) = 0 Then
                frmmain.CreateNewTrackChangesRow(False)
            End If
        Else
            If Not ThisFeatureApplicable("EDIT", True, "") Then LockedFile = True
            frmmain.locking_file(msfg1.get_TextMatrix(0, 30))
        End If
        ' From year 2017, column 6 is cleared on the row indexed "9.55.00.00.00.00" when that row
        ' is found beyond row 0.
        If ay_First_part >= 2017 Then
            Dim rwno As Integer
            rwno = searchforindex(msfg1, "9.55.00.00.00.00", 0, 0, False, 0, "")
            If rwno > 0 Then msfg1.set_TextMatrix(rwno, 6, "")
        End If
        swLoading = 0
        ' The recent-file entry is the file name without folder or extension. For example
        ' "dir\abc.ext" with File_Extnsn "ext" gives "abc". Read-only files, samples and other
        ' extensions are not added.
        If ReadOnlyFile = "" Then
            If Not frmmain.sampleclick And UCase(any_stting_file_attr.GetExtensionName(filename)) = UCase(Trim(File_Extnsn)) Then
                FullFileName = filename
                ModifiedFileName = Mid(filename, InStrRev(filename, "\") + 1)
                ModifiedFileName = Mid(ModifiedFileName, 1, InStrRev(ModifiedFileName, "." & File_Extnsn, , vbTextCompare) - 1) 'renamed from shortfilename to modifiedfilename
                Call frmmain.SaveToRecentGrid(ModifiedFileName, FullFileName, MDIItax.MsfgRecent)
            End If
        End If

        UndoEventAvoidMassProcess = 0
        show_ereturnupload_stage_icon()
        Call ChangePaperReturnIcon(frmmain.Toolbar(1), "paper.ico", "PaperComp.ico", "PAPERRETURN", False)
        'VC reopen coz of file lock start
        If Not vc_reopned_file = "" Then
            If UCase(Trim(vc_reopned_file)) = UCase(Trim(filename)) Then
                SpecialErrorMsgLog("VC REOPEN SOLVED" & Space(10) & "Proc:getfromfile, filename =" & filename & ",ErrPart = " & Errpart, "getfromfile", "", Nothing, False, True, False, False, -1)
            End If
            vc_reopned_file = ""
        End If
        'VC reopen coz of file lock end
        If importall = 0 And ExportDataToTDS = 0 And Not frmmain.sampleclick And Not tflag Then
            Call check_edited_in_ofc()
        End If
        Exit Function
' Reached only when the year folder or database is missing. It resets to an editable Individual
' status and returns with the result still True.
ResetOnMissingYear:
        swLoading = 0
        Call setflags_forfile_edit(True)
        Call forstatuschange("Individual", False, True, "")
        UndoEventAvoidMassProcess = 0
        Exit Function
' Resets the loading flags, puts back the Gridfocus snapshot and closes the read handle only if it
' is open. It then reports Err.Description, Err.Number and the stage to getfromfileErrhndlr, which
' receives the result variable.
Err_:
        VCChangePro = 0
        YearChangePro = 0
        UndoEventAvoidMassProcess = 0
        swLoading = 0
        PYfileVersion = ""
        Gridfocus = Gridfocus_cst
        If importflag = 1 Then FileClose(savefnumber)
        getfromfileErrhndlr(Err.Description, CStr(Err.Number), filename, Errpart, aychange, getfromfile, yearChangeFunctionCalled, tflag, MsgString, False)
    End Function
#End Region
End Module
