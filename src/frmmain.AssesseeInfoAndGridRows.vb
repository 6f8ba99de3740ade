' Handles part of the assessee details screen: key and selection events on its controls, formula
' processing on the main grid msfg1, and resetting the assessee fields. It also loads backup
' records from backup.dat into a backup grid and adds missing columns to Access tables.
' eraseassesseeinfo clears text boxes and grid cells and copies the form into msfg1 with
' formtogrid. It then fills a scratch MsfgInter grid from a template file, and each template row
' drives deleteGivenRows or moveRows. Both helpers find a target row by matching column 8 within
' msfg1 rows 0 to 19. The handlers share form-level flags such as fResStatus, Gridfocus and
' bAvoid_Name_Address, and these flags suppress reprocessing while values are reset.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Does nothing but set the shared fbtflag to 3. Any error is logged with the routine name
    ''' appended.
    ''' </summary>
    Private Sub mnuFBTCalc_Click()
        On Error GoTo ERR1

        fbtflag = 3

        Exit Sub
ERR1:
        Dim xstring As String
        xstring = Err.Description & "mnuFBTCalc"
        msglog(xstring, False, True)
    End Sub
    Private Sub lstDuedate_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstDuedate.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error GoTo ERR1
        ' The Delete key is swallowed by marking the event handled, so the list box never acts on
        ' it.
        If KeyCode = System.Windows.Forms.Keys.Delete Then
            KeyCode = 0
            eventArgs.Handled = True
        End If
        Exit Sub
ERR1:
        Dim xstring As String
        xstring = Err.Description & Space(10) & "lstDuedate_KeyDown"
        msglog(xstring, False, True)
    End Sub

    ''' <summary>
    ''' Reads fixed-length backup_file_info records from backup.dat and appends one grid row per
    ''' record, with the path in column 0 and the modification date in column 1. The first record
    ''' read is always skipped, because skipfirstblank starts False. Later records with a blank path
    ''' are also skipped. When flgCloseFile is False the file stays open and its number is kept in
    ''' FILNUM_BKPDAT, so closing it falls to later code.
    ''' </summary>
    Private Sub bkup_file_to_bkup_grid(Optional ByRef flgCloseFile As Boolean = False)
        On Error GoTo ERR1

        Dim fso As New Scripting.FileSystemObject
        Dim fbackup As backup_file_info
        Dim FileNum As Integer
        Dim skipfirstblank As Boolean
        Dim nextfreeindex As Integer

        MDIItax.msfg_bkup.AddItem("")

        Dim strfilename As String
        Dim i As Integer

        strfilename = GetFileOriginalPath("backup.dat", True)

        If fso.FileExists(strfilename) Then
            FileNum = VB.FreeFile
            ' The record length is Len(fbackup), so each FileGet reads exactly one record.
            ' LockWrite lets other readers in but blocks writers while the file is open.
            FileOpen(FileNum, strfilename, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite, Len(fbackup))
            ' nextfreeindex holds the open file number so the error handler can close it if reading
            ' fails.
            nextfreeindex = FileNum

            Do While Not EOF(FileNum)
                FileGet(FileNum, fbackup)
                ' Example: records A, B (blank path) and C give a single grid row for C. A is
                ' consumed as the first record, and B fails the non-blank test.
                If skipfirstblank = True And Not fbackup.bkup_filepath = "" Then
                    MDIItax.msfg_bkup.AddItem("")
                    MDIItax.msfg_bkup.set_TextMatrix(MDIItax.msfg_bkup.Rows - 1, 0, fbackup.bkup_filepath)
                    MDIItax.msfg_bkup.set_TextMatrix(MDIItax.msfg_bkup.Rows - 1, 1, fbackup.bkup_file_modidate)
                Else
                    skipfirstblank = True
                End If
            Loop
            If flgCloseFile = True Then
                FileClose(FileNum)
                nextfreeindex = 0
            Else
                FILNUM_BKPDAT = FileNum

            End If
        End If
        fso = Nothing
        Exit Sub
ERR1:
        Dim xstring As String
        xstring = Err.Description & VB.Space(10) & "bkup_file_to_bkup_grid"
        msglog(xstring, False, True)
        ' A zero here means no file was opened or it was already closed, so there is nothing to
        ' release.
        If nextfreeindex <> 0 Then
            FileClose(nextfreeindex)
        End If
    End Sub

    ''' <summary>
    ''' Probes the detail table in Employee.mdb by selecting bsr_code. If that query fails with
    ''' error number -2147217904, the handler adds bsr_code and chq_no as memo columns and makes
    ''' grid_date and grid_bank nullable. Any other error is only logged. Either way, the error path
    ''' ends by closing the recordset and the connection.
    ''' </summary>
    Private Sub coladd()
        On Error GoTo ERR1

        Dim concoladd As ADODB.Connection
        Dim rstempadd As ADODB.Recordset
        concoladd = New ADODB.Connection
        rstempadd = New ADODB.Recordset
        ' If the connection can't be opened, the routine leaves without touching the table.
        If OpenDBConnection_Common(concoladd, Miscdb_Folder_Path & "\Employee.mdb", False, False, -1, True, 0, False, False, "coladd") = False Then
            Exit Sub
        End If
        ' The recordset exists only to test the column, so it is closed straight away without
        ' reading rows.
        rstempadd.Open("select bsr_code from detail order by id", concoladd, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        rstempadd.Close()
        concoladd.Close()

        rstempadd = Nothing
        concoladd = Nothing
        Exit Sub

ERR1:
        If Err.Number = -2147217904 Then
            concoladd.Execute("alter table detail add bsr_code memo,chq_no memo")
            concoladd.Execute("alter table detail alter grid_date memo NULL")
            concoladd.Execute("alter table detail alter grid_bank memo NULL")
        Else

            Dim xstring As String
            xstring = Err.Number & VB.Space(10) & "coladd"
            msglog(xstring, False, True)
        End If
        close_recordsetcommon(rstempadd, 0, 0, False)
        close_adodbconnection_common(concoladd, True)

        rstempadd = Nothing

    End Sub

    ''' <summary>
    ''' Compares a fixed list of required column names with the fields of ulistitemsub. It then adds
    ''' every absent column in one ALTER TABLE statement, each as text(255). Names are compared
    ''' case-insensitively after trimming the field name. conTemp belongs to the caller and stays
    ''' open.
    ''' </summary>
    Private Sub create_sublist_extracolumn(ByRef conTemp As ADODB.Connection)

        On Error GoTo ERR1

        Dim sqlstring As String
        Dim vl_colname As String
        Dim flg As Byte
        Dim nj As String
        Dim i As Integer

        Dim rstempadd As ADODB.Recordset
        rstempadd = New ADODB.Recordset
        rstempadd.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        flg = 0
        ' The recordset is used only for its Fields collection.
        rstempadd.Open("select * from ulistitemsub", conTemp, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        sqlstring = ""
        ' The trailing comma matters: the loop stops once no comma remains, so without it the last
        ' name would never be checked.
        vl_colname = "textname,subwindow,value,aliasname,subinmain,"

        ' Each pass takes the text before the first comma as nj, then drops it and that comma from
        ' vl_colname.
        Do While InStr(1, vl_colname, ",") > 0
            nj = Mid(vl_colname, 1, InStr(1, vl_colname, ",") - 1)
            flg = 0
            For i = 0 To rstempadd.Fields.Count - 1
                If UCase(Trim(rstempadd.Fields(i).Name)) = UCase(nj) Then
                    flg = 1
                    Exit For
                End If
            Next i
            If flg = 0 Then
                sqlstring = sqlstring & "[" & nj & "] text(255),"
            End If
            vl_colname = Mid(vl_colname, InStr(1, vl_colname, ",") + 1)
        Loop
        ' An empty string means every column is present, so no ALTER is issued.
        If sqlstring = "" Then
        Else
            sqlstring = Mid(sqlstring, 1, Len(sqlstring) - 1)
            conTemp.Execute("alter table ulistitemsub add " & sqlstring)
        End If
        rstempadd.Close()
        rstempadd = Nothing
        Exit Sub
ERR1:
        Dim xstring As String
        xstring = Err.Description & VB.Space(10) & "create_sublist_extracolumn"
        msglog(xstring, False, True)
        close_recordsetcommon(rstempadd, 0, 0, True)
    End Sub
    ''' <summary>
    ''' Returns 1 after processformula runs. It returns the Byte default 0 when inputvalidations
    ''' fails or an error occurs. formtogrid runs first so msfg1 holds the current form values
    ''' before processing.
    ''' </summary>
    Function valid_formula_proces() As Byte

        On Error GoTo ERR1
        Dim ret As Boolean
        If inputvalidations() = False Then Exit Function

        formtogrid(Me, msfg1, -1, -1)
        ' For assessment years from 2015 outside fullmode, 20 is always passed. Otherwise rowsel
        ' is passed, but values below 20 are raised to 20. For example, rowsel 12 sends 20 and
        ' rowsel 35 sends 35.
        If ay_First_part >= 2015 And fullmode = False Then
            ' Processformula_calledproc records which branch called processformula. It is cleared
            ' again after a successful call.
            Processformula_calledproc = "valid_formula_proces1"
            processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
        Else
            If rowsel < 20 Then
                Processformula_calledproc = "valid_formula_proces2"
                processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
            Else
                Processformula_calledproc = "valid_formula_proces3"
                processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
            End If
        End If
        Processformula_calledproc = ""
        valid_formula_proces = 1

        Exit Function
ERR1:
        Dim xstring As String
        xstring = Err.Description & VB.Space(10) & "valid_formula_proces"
        msglog(xstring, False, True)
    End Function

    ''' <summary>
    ''' Reruns dependent processing when the residential status changes, unless fResStatus is set,
    ''' which eraseassesseeinfo does while it resets the combo. cmbResSelectedIndex_val captures the
    ''' status text with timestamps before and after that processing, and is included in the
    ''' blank-status report.
    ''' </summary>
    Private Sub cmbResStatus_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbResStatus.SelectedIndexChanged
        On Error GoTo ERR1
        Dim checknewresstat As String

        Dim gridcolumnname As String
        SendKeysNew("{HOME}", False)
        setflags_forfile_edit(False)
        cmbResSelectedIndex_val = ""
        cmbResSelectedIndex_val = "Start:" & cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
        If fResStatus = False Then
            ' Years after 2016 go through ChkandCallProcessIndexes. Earlier years read an index
            ' name from msfg1 row 10, column 15, and process only when it is neither blank nor
            ' "-".
            If ay_First_part > 2016 Then
                ChkandCallProcessIndexes("RESSTATUS", True, "", False)
            Else
                checknewresstat = Trim(msfg1.get_TextMatrix(10, 15))
                If Not checknewresstat = "" And Not checknewresstat = "-" Then
                    formtogrid(Me, msfg1, -1, -1)
                    CALL_processIndexes(checknewresstat, msfg1, False)
                End If
            End If
        End If
        cmbResSelectedIndex_val = cmbResSelectedIndex_val & "|End:" & cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
        ' A blank status is reported only when Avoid_ResBlankChk is False and a file is open,
        ' meaning curfile is not blank.
        If Trim(cmbResStatus.Text) = "" AndAlso Avoid_ResBlankChk = False AndAlso Not curfile = "" Then
            ErrorCheckingReport("Residential status is Blank", curfile, "cmbResStatus_SelectedIndexChanged", True, True, msfg1, msfg1.get_TextMatrix(0, 15) & ",cmbResSelectedIndex_val=" & cmbResSelectedIndex_val & ",DDEstring_var=" & DDEstring_var & ",CurActiveForm=" & CurActiveForm & ",frmforms_name=" & frmforms_form_name & ",fullmode=" & fullmode & ", cmbResVal=" & cmbResVal, True, "Res_B", False, True)
        End If
        Exit Sub
ERR1:
        Dim xstring As String
        xstring = Err.Description & VB.Space(10) & "cmbResStatus_Click"
        msglog(xstring, False, True)
    End Sub
    ''' <summary>
    ''' Enter moves focus to the next control by sending a Tab key.
    ''' </summary>
    Private Sub ChkBusiness_KeyPress(ByRef KeyAscii As Integer)
        On Error GoTo ERR1
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}", False)
        End If
        Exit Sub
ERR1:
        Dim xstring As String
        xstring = Err.Description & Space(10) & "ChkBusiness_KeyPress"
        msglog(xstring, False, True)
    End Sub

    ''' <summary>
    ''' Ignored during form initialisation and while fResStatus is set. s is the text of txtname(2)
    ''' before its first hyphen (Chr(45)), so "2019-20" gives "2019". Text without a hyphen makes
    ''' the Mid length -1, which raises an error that the handler logs.
    ''' </summary>
    Private Sub chkfillingdate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkfillingdate.CheckStateChanged
        On Error GoTo ERR1
        Dim s As String
        If IsInitializing = True Then Exit Sub
        If fResStatus = True Then Exit Sub

        s = Mid(txtname(2).Text, 1, InStr(1, txtname(2).Text, VB.Chr(45), vbBinaryCompare) - 1)
        setflags_forfile_edit(False)
        If chkfillingdate.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' Under Option Strict Off, "1-Apr-" & s converts to a date for the comparison. Before
            ' 1 April of that year, the filing date becomes that 1 April. Otherwise it becomes
            ' today, but only when it differs.
            If Today < "1-Apr-" & s Then
                txtfildate.Text = VB6.Format("1-Apr-" & s, "dd-mmm-yyyy")
                ChkandCallProcessIndexes("FILING_DATE", True, "", False)
            Else
                ' Any non-zero day difference, earlier or later, counts as True and resets the
                ' date to today.
                If DateDiff(DateInterval.Day, CDate(VB6.Format(CDate(txtfildate.Text), "dd-mmm-yyyy")), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) Then
                    txtfildate.Text = VB6.Format(Today, "dd-mmm-yyyy")
                    ChkandCallProcessIndexes("FILING_DATE", True, "", False)
                End If
            End If
        End If
        Exit Sub
ERR1:
        Dim xstring As String
        xstring = Err.Description & VB.Space(10) & "chkfillingdate_Click"
        msglog(xstring, False, True)
    End Sub

    ''' <summary>
    ''' Resets the assessee fields and their msfg1 cells, then applies the DELETE and MOVE rules
    ''' from TemplateDel.txt to msfg1.
    ''' </summary>
    Public Sub eraseassesseeinfo()
        On Error GoTo ERR1
        Dim gridfocuschk As Boolean
        Dim i As Integer
        Dim filerowindex As String
        Dim filecolross As String
        Dim j As Integer
        Dim tempstr(25) As String
        Dim rowind As Integer
        Dim colindx As Integer
        Dim cindex As String
        Dim criteria As String
        Dim t_row As String
        Dim kstring As String
        Dim rowindexcol As Integer
        Dim operationcol As Integer
        Dim gridloaded As Boolean

        rowind = 1
        ' bAvoid_Name_Address is raised to 1 while fields are cleared and returned to 0
        ' afterwards. A value of 2 is left untouched throughout.
        If Not bAvoid_Name_Address = 2 Then
            bAvoid_Name_Address = 1
        End If
        txtname.Item(0).Text = ""
        Me.msfg1.set_TextMatrix(3, 24, "")
        Me.msfg1.set_TextMatrix(3, 21, "")
        Me.msfg1.set_TextMatrix(3, 22, "")
        Me.msfg1.set_TextMatrix(3, 23, "")
        txtname.Item(1).Text = ""
        gridfocuschk = Gridfocus
        ' Gridfocus is held True while these boxes are cleared, then set to False. The saved value
        ' is put back only in the error handler.
        Gridfocus = True
        txtname.Item(6).Text = ""
        Gridfocus = True
        txtname.Item(3).Text = ""
        Gridfocus = True
        txtname.Item(9).Text = ""
        txtname.Item(22).Text = ""
        txtname.Item(21).Text = ""
        Gridfocus = False
        Me.msfg1.set_TextMatrix(2, 3, "Original")
        frarevised.Visible = False
        ' The first four characters of tempsetting each decide whether a field is kept: a 0 clears
        ' it. Character 1 also clears msfg1 row 3, columns 25 to 29. Character 4 clears txtname(7)
        ' before 2019 and txtname(19) from 2019.
        If CDbl(VB.Mid(tempsetting, 1, 1)) = 0 Then
            txtname.Item(4).Text = ""
        End If
        If CDbl(VB.Mid(tempsetting, 2, 1)) = 0 Then
            txtname.Item(5).Text = ""
        End If
        If CDbl(VB.Mid(tempsetting, 3, 1)) = 0 Then
            txtname.Item(8).Text = ""
        End If
        If ay_First_part < 2019 Then
            If check_condition_cdbl(0, VB.Mid(tempsetting, 4, 1), "EQUAL") = True Then txtname.Item(7).Text = ""
        Else
            If check_condition_cdbl(0, VB.Mid(tempsetting, 4, 1), "EQUAL") = True Then txtname.Item(19).Text = ""
        End If
        If Not bAvoid_Name_Address = 2 Then
            bAvoid_Name_Address = 0
        End If
        If check_condition_cdbl(0, VB.Mid(tempsetting, 1, 1), "EQUAL") = True Then
            Me.msfg1.set_TextMatrix(3, 25, "")
            Me.msfg1.set_TextMatrix(3, 26, "")
            Me.msfg1.set_TextMatrix(3, 27, "")
            Me.msfg1.set_TextMatrix(3, 28, "")
            Me.msfg1.set_TextMatrix(3, 29, "")
        End If
        chkSenior_new.Item(0).CheckState = System.Windows.Forms.CheckState.Unchecked
        chkSenior_new.Item(1).CheckState = System.Windows.Forms.CheckState.Unchecked
        ' fResStatus is True while the combo is reset, so cmbResStatus_SelectedIndexChanged and
        ' the filing-date handler skip their processing.
        fResStatus = True
        optmale.Checked = False
        optfemale.Checked = False
        ' cmbResVal collects the status text with timestamps before and after the reset. It
        ' appears in the blank-status error report.
        cmbResVal = cmbResVal & " eraseassesseeinfo_bfr: " & cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
        cmbResStatus.Text = cmbResStatus.Items(0).ToString
        cmbResVal = cmbResVal & " eraseassesseeinfo_aftr: " & cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
        cmbResStatus.SelectedIndex = 0
        fResStatus = False
        Call set_dof()
        formtogrid(Me, msfg1, -1, -1)
        ' A new MsfgInter control-array element at the next free index serves as a scratch grid.
        ' gridloaded tells the error handler to unload it.
        rowind = MsfgInter.UBound + 1
        MsfgInter.Load(rowind)
        gridloaded = True

        MsfgInter.Item(rowind).Name = getArrayGridname(MsfgInter.Item(rowind).Name, rowind)

        ' Fills the scratch grid from TemplateDel.txt. The rowIndex, colmn and operation columns
        ' are then found by name.
        FileReadWrite(curdir1 & "\miscdb\TemplateDel.txt", True, 25, "", "RA", tempstr, "", MsfgInter.Item(rowind), "", "", False, False, "eraseassesseeinfo", False, Nothing)
        rowindexcol = getcolnum("rowIndex", MsfgInter.Item(rowind), 0, "", False)
        colindx = getcolnum("colmn", MsfgInter.Item(rowind), 0, "", False)
        operationcol = getcolnum("operation", MsfgInter.Item(rowind), 0, "", False)
        For i = 1 To MsfgInter.Item(rowind).Rows - 1
            filerowindex = Me.MsfgInter.Item(rowind).get_TextMatrix(i, rowindexcol)
            filecolross = MsfgInter.Item(rowind).get_TextMatrix(i, colindx)
            kstring = UCase(Trim(MsfgInter.Item(rowind).get_TextMatrix(i, operationcol)))
            ' For DELETE, rowIndex is a key matched against msfg1 column 8 and colmn is a comma
            ' list of columns to blank. For MOVE, rowIndex is "from|to" and colmn holds
            ' "source|destination" column pairs. Example: rowIndex "A|B" with colmn "3|5" moves
            ' row A column 3 into row B column 5.
            If kstring = "DELETE" Then
                deleteGivenRows(msfg1, filerowindex, filecolross)
            ElseIf kstring = "MOVE" Then
                ' A MOVE rowIndex without "|" gives Mid a length of -1 and raises an error, which
                ' ends the loop through the handler.
                cindex = Mid(filerowindex, 1, InStr(1, filerowindex, "|", vbBinaryCompare) - 1)
                t_row = Mid(filerowindex, InStr(1, filerowindex, "|", vbBinaryCompare) + 1)
                moveRows(msfg1, cindex, t_row, filecolross)
            End If
        Next i
        MsfgInter.Unload(rowind)
        Exit Sub
ERR1:
        Gridfocus = gridfocuschk
        If gridloaded = True Then
            MsfgInter.Unload(rowind)
        End If
        Dim xstring As String
        xstring = Err.Description & VB.Space(10) & "eraseassesseeinfo"
        msglog(xstring, False, True)
    End Sub
    ''' <summary>
    ''' Blanks the listed columns in the first row among 0 to 19 whose trimmed column 8 equals
    ''' rowindex. If no row matches, nothing changes. Under Option Strict Off, the column strings
    ''' convert to numbers implicitly.
    ''' </summary>
    Private Sub deleteGivenRows(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef rowindex As String, ByRef colms As String)
        On Error GoTo ERR1
        Dim colarray() As String
        Dim x As Integer
        Dim loopcount As Integer
        Dim j As Integer
        Dim i As Integer
        i = 0
        Do While i <= 19
            If Trim(rowindex) = Trim(msfg.get_TextMatrix(i, 8)) Then
                colarray = Split(colms, ",")
                ' Split("") yields one empty element, so x = -1 keeps the loop from using it as a
                ' column.
                If colms = "" Then
                    x = -1
                Else
                    x = UBound((colarray))
                End If
                For j = 0 To x
                    msfg.set_TextMatrix(i, colarray(j), "")
                Next j
                Exit Do
            End If
            i = i + 1
        Loop
        colarray = Nothing

        Exit Sub
ERR1:
        Dim xstring As String
        xstring = Err.Description & VB.Space(10) & "deleteGivenRows"
        msglog(xstring, False, True)
    End Sub

    ''' <summary>
    ''' Both rows must be found among rows 0 to 19 by column 8; otherwise nothing moves. Each
    ''' "source|destination" pair copies one cell, then blanks the source.
    ''' </summary>
    Private Sub moveRows(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef FromRowIndx As String, ByRef ToRowIndx As String, ByRef colms As String)
        On Error GoTo ERR1
        Dim colarray() As String
        Dim x As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim ColumnNo1 As String
        Dim ColumnNo2 As String
        Dim formrowIndex As Integer
        Dim toformrowIndex As Integer
        formrowIndex = -1
        For i = 0 To 19
            If Trim(FromRowIndx) = Trim(msfg.get_TextMatrix(i, 8)) Then
                formrowIndex = i
                Exit For
            End If
        Next i
        If formrowIndex = -1 Then
            Exit Sub
        End If

        toformrowIndex = -1
        For i = 0 To 19
            If Trim(ToRowIndx) = Trim(msfg.get_TextMatrix(i, 8)) Then
                toformrowIndex = i
                Exit For
            End If
        Next i
        If toformrowIndex = -1 Then
            Exit Sub
        End If

        colarray = Split(colms, ",")
        If colms = "" Then
            x = -1
        Else
            x = UBound((colarray))
        End If
        ' Pairs run in order. If both keys match the same row and the destination equals the
        ' source, the copy is immediately blanked. A later pair that reads a column cleared by an
        ' earlier pair gets an empty value.
        For k = 0 To x
            ColumnNo1 = Mid(colarray(k), 1, InStr(1, colarray(k), "|", vbBinaryCompare) - 1)
            ColumnNo2 = Mid(colarray(k), InStr(1, colarray(k), "|", vbBinaryCompare) + 1)
            msfg.set_TextMatrix(toformrowIndex, CInt(ColumnNo2), msfg.get_TextMatrix(formrowIndex, CInt(ColumnNo1)))
            msfg.set_TextMatrix(formrowIndex, CInt(ColumnNo1), "")
        Next k
        colarray = Nothing
        Exit Sub
ERR1:
        Dim xstring As String
        xstring = Err.Description & VB.Space(10) & "moveRows"
        msglog(xstring, False, True)
    End Sub
    ''' <summary>
    ''' Enter sends a Tab key to move focus.
    ''' </summary>
    Private Sub chkfillingdate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles chkfillingdate.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ERR1
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}", False)
        End If
        GoTo EventExitSub
ERR1:
        Dim xstring As String
        xstring = Err.Description & VB.Space(10) & "chkfillingdate_KeyPress"
        msglog(xstring, False, True)
EventExitSub:
        ' KeyAscii is written back to KeyChar, and a value of 0 marks the key handled. Nothing
        ' here changes KeyAscii, so the typed character passes through.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves focus to the next control by sending a Tab key.
    ''' </summary>
    Private Sub ChkLetout_KeyPress(ByRef KeyAscii As Integer)
        On Error GoTo ERR1
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            SendKeysNew("{tab}", False)
        End If
        Exit Sub
ERR1:
        Dim xstring As String
        xstring = Err.Description & VB.Space(10) & "ChkLetout_KeyPress"
        msglog(xstring, False, True)
    End Sub

End Class
