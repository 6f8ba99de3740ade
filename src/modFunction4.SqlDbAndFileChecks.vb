' Helpers for a desktop tax application: they set up its SQL Server database, check files, folders
' and dates, adjust grid behaviour and dialogs, update e-filing records, and end a process by its
' ID. createSQL_db runs in a fixed order. It connects to master, settles the database name and
' file paths, and closes that connection. It then creates the database and its base table if they
' are not already attached, connects to the new database to stamp extended properties, and builds
' the MIS tables. Most routines share module-level state (ConCommonMIS, MIS_SQLDbName,
' BackTo_DataEntry, frow) and trap errors with On Error, logging them through msglog instead of
' raising them, so a failed Boolean function returns its default False.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.IO
Imports AxwingridCAERPV1
Imports System.Data.SqlClient

Partial Module modFunction4

    ''' <summary>
    ''' Returns True only when every step succeeds. Any early Exit Function or trapped error leaves
    ''' it False.
    ''' </summary>
    Public Function createSQL_db() As Boolean

        On Error GoTo ErrorHandler

        Dim sqltempcon As ADODB.Connection = Nothing
        Dim db_isAttached As Boolean = False
        Dim masterDBssqlcon As String

        Dim sqlMDFPath, sqlLDFPath, sqlLDFRecoveryModel As String
        Dim fylDBCreationStr As String

        masterDBssqlcon = GetConStr("master")

        ' If master cannot be opened, nothing else runs. The message is suppressed when
        ' ExeRunningInHiddenMode is 7.
        If frmmain.openSqlConnection(masterDBssqlcon, sqltempcon, "createSQL_db") = False Then
            If ExeRunningInHiddenMode = 7 Then
            Else

                MsgWelrezo("1705")
            End If
            Exit Function
        End If

        sqlMDFPath = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQL_MDF"))
        sqlLDFPath = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQL_LDF"))
        ' With no separate log path, the log file goes beside the data file and SIMPLE recovery is
        ' used. Giving a log path switches to FULL recovery.
        If sqlLDFPath = "" Then
            sqlLDFPath = sqlMDFPath
            sqlLDFRecoveryModel = "SIMPLE"
        Else
            sqlLDFRecoveryModel = "FULL"
        End If


        ' The flag is raised only around the name lookup and is also cleared in the error handler,
        ' so a failure inside Get_sqlDBNAME does not leave it set.
        Avoidformloadforvarref = 1
        MIS_SQLDbName = frmSettings.Get_sqlDBNAME(sqltempcon, db_isAttached)
        Avoidformloadforvarref = 0
        ' Writes the resolved name back into the settings grid. The temporary database name is
        ' then derived from it, for example "Acme" becomes "TempAcme".
        Call GetCurSetting(frmmain.MsfgInter(0), GST_saral_Variables("SQL_DBNAME"), 1, True, MIS_SQLDbName)
        TempMIS_SQLDbName = "Temp" + MIS_SQLDbName

        ' The master connection is released before the new database is created or opened.
        sqltempcon.Close()
        sqltempcon = Nothing


        fylDBCreationStr = GetSQLConstrFrmSettingValues("")

        ' When the database is already attached, creation is skipped and the code goes straight to
        ' connecting and stamping properties.
        If db_isAttached = False Then

            If createNewDb(MIS_SQLDbName, sqlMDFPath, sqlLDFPath, sqlLDFRecoveryModel) = True Then
                If createTblMisc(fylDBCreationStr) = False Then
                    ' If the database was created but its base table was not, the new database is
                    ' removed again and the function returns False.
                    Delete_SQLSBAfterconversion()
                    Exit Function
                End If
            Else
                Exit Function

            End If
        End If

        Dim sqlCon As New ADODB.Connection
        ' The Boolean result of this open is not checked. A failure here surfaces only through
        ' errors raised by the later calls.
        frmmain.openSqlConnection(fylDBCreationStr, sqlCon, "createSQL_db", False)


        SaveSQLExtendedProperty(sqlCon)


        sqlCon.Close()

        If ExeRunningInHiddenMode = 7 Then
        Else

            Create_Tables_Fields_MIS("")
            Create_Tables_Fields_StaticMIS("")
        End If


        createSQL_db = True
        Exit Function


ErrorHandler:
        Avoidformloadforvarref = 0
        Call msglog(Err.Description & Space(10) & "createSQL_db")

        ' Both connections are passed to the common close helper. sqlCon is still Nothing if the
        ' error happened before it was created.
        close_adodbconnection_common(sqltempcon, True)
        close_adodbconnection_common(sqlCon, True)
    End Function

    ''' <summary>
    ''' Depending on IsStatic, this fills either the shared ConCommonMIS or the shared ConStaticMIS
    ''' with a fresh connection. It returns True only when openSqlConnection reports success.
    ''' </summary>
    Private Function OpenOldConsommonmisforSql(ByVal sqlconstr As String, Optional ByVal IsStatic As Boolean = False) As Boolean
        On Error GoTo ErrorHandler
        If IsStatic = False Then
            ConCommonMIS = New ADODB.Connection
            If frmmain.openSqlConnection(sqlconstr, ConCommonMIS, "OpenOldConsommonmisforSql") Then
                OpenOldConsommonmisforSql = True
            End If
            Exit Function
        Else
            ConStaticMIS = New ADODB.Connection
            If frmmain.openSqlConnection(sqlconstr, ConStaticMIS, "OpenOldConsommonmisforSql") Then
                OpenOldConsommonmisforSql = True
            End If
            Exit Function
        End If

ErrorHandler:
        Call msglog(Err.Description & Space(10) & "OpenOldConsommonmisforSql")

    End Function


    ''' <summary>
    ''' Returns False both when the folder is absent and when the file system check raises an error.
    ''' </summary>
    Public Function IsFolderExist(ByVal FolderPath As String) As Boolean
        'if folder exists return true
        On Error GoTo ErrorHandler
        Dim fsoobj As Scripting.FileSystemObject
        fsoobj = New Scripting.FileSystemObject

        If fsoobj.FolderExists(FolderPath) = True Then
            IsFolderExist = True
        End If
        fsoobj = Nothing
        Exit Function
ErrorHandler:
        fsoobj = Nothing
        Call msglog(Err.Description & Space(10) & "IsFolderExist " & FolderPath)
    End Function


    ''' <summary>
    ''' chk_date is passed ByRef. It is replaced by the normalized date only when every check
    ''' passes, so on failure the caller keeps the trimmed input.
    ''' </summary>
    Public Function txtrfildate_check(ByRef chk_date As String, Optional ByRef msg As Boolean = False, Optional ByRef bForRectifiedDate As Byte = 0) As Boolean
        On Error GoTo ErrorHandler

        Dim chk_year As String
        Dim valid_date As String
        chk_date = Trim(chk_date)
        If chk_date = "" Then
            MsgWelrezo("103")
            Exit Function
        End If

        valid_date = datevalidity(chk_date)
        If CommonObj.is_date_fromDLL(valid_date) = False Then
            MsgWelrezo("104")
            Exit Function
        End If

        ' The lower year bound comes from the text before the first "-" in txtname(2), minus one.
        ' For example, "2016-17" gives 2016 - 1 = 2015, so the earliest date allowed is
        ' 1-Apr-2015. If the text has no "-", Mid gets a negative length and the error handler
        ' returns False.
        chk_year = ((Val(Mid(frmmain.txtname(2).Text, 1, InStr(1, frmmain.txtname(2).Text, "-", CompareMethod.Binary) - 1))) - 1)

        If CDate(valid_date) < CDate("1-Apr-" & chk_year) Then
            MsgWelrezo("105", "year1", chk_year)
            Exit Function
        End If
        ' A date later than the filing date in txtfildate is rejected. bForRectifiedDate selects
        ' the wording: 1 and 2 pick the two return types, and any other value shows the generic
        ' message.
        If (CDate(datevalidity(chk_date)) > CDate(datevalidity(frmmain.txtfildate.Text))) Then
            If bForRectifiedDate = 1 Then
                MsgWelrezo("1351", "RetType", "rectified return")
            ElseIf bForRectifiedDate = 2 Then
                MsgWelrezo("1351", "RetType", "'Return u/s 139(9)'")
            Else
                MsgWelrezo("106")
            End If

            Exit Function
        End If

        chk_date = valid_date
        txtrfildate_check = True

        Exit Function
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "txtrfildate_check")
    End Function

    ''' <summary>
    ''' Returns True only when the edited name differs from the name grid and the edit dialog was
    ''' shown. Otherwise it returns False.
    ''' </summary>
    Public Function ValidateOnAssesseeNameEdit() As Boolean
        On Error GoTo ErrorHandler

        ''impcon = 22 denotes block Id while edit assesee name
        ''for editing assessee for AY2016-17
        If UCase(select_status) = "INDIVIDUAL" Or UCase(select_status) = "HUF" And (ay_First_part <= 2016) Then ''individual cases
            ' NameStrBeforeEdit holds the earlier name behind a three-character "$%$" prefix,
            ' which Mid(..., 4) strips before comparing case-insensitively.
            If NameStrBeforeEdit = vbNullString Then Exit Function

            If UCase(Trim(Mid(NameStrBeforeEdit, 4))) = UCase(Trim(frmmain.txtname(0).Text)) Then Exit Function

            '''if any change in assessee name
            NameStrBeforeEdit = "$%$" & frmmain.txtname(0).Text

            If frmmain.msfg1.TextMatrix(3, 24) = "1" Then ''this means 'change of name so set flag as it is 
                Dim strNewNameEdited As String
                strNewNameEdited = Trim(frmmain.msfg1.TextMatrix(3, 21)) & Space(1) & Trim(frmmain.msfg1.TextMatrix(3, 22)) & Space(1) & Trim(frmmain.msfg1.TextMatrix(3, 23))
                ' The two names are compared after double spaces become single spaces. For
                ' example, "A  B" and "A B" count as equal and do not open the dialog.
                If Trim(Replace(strNewNameEdited, Space(2), Space(1))) <> Trim(Replace((frmmain.txtname(0).Text), Space(2), Space(1))) Then
                    ' These globals are set only while frmblankforms is shown modally and are
                    ' reset once it closes.
                    impcon = 22
                    bAvoid_Name_Address = 2
                    EditnameWindow = True
                    frmblankforms.ShowDialog()
                    If IsFormLoaded("frmblankforms") = False Then
                        Disposeforms(frmblankforms)
                    End If
                    EditnameWindow = False
                    bAvoid_Name_Address = 0
                    ValidateOnAssesseeNameEdit = True
                    Exit Function
                End If

            End If
        End If

        Exit Function
ErrorHandler:
        ValidateOnAssesseeNameEdit = False
        Call msglog(Err.Description & Space(10) & "ValidateOnAssesseeNameEdit")
    End Function

    ''' <summary>
    ''' Only acts when the last row is visible. It then stretches the first row from TopRow whose
    ''' column 8 is blank, so the grid has no gap below the rows.
    ''' </summary>
    Public Sub SetRowheightofEmptyRowInGrid(ByRef msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrorHandler

        Dim actual_rowspace As Integer, cnt2 As Integer, NoOfNonvisibleRow As Integer
        If msfg.RowIsVisible(msfg.Rows - 1) Then
            For cnt2 = msfg.TopRow To msfg.Rows - 1
                If Trim(msfg.TextMatrix(cnt2, 8)) = "" Then
                    Exit For
                End If
            Next cnt2
            If msfg.RowIsVisible(cnt2) And (msfg.RowPos(cnt2) + msfg.RowHeight(cnt2)) < PixelsToTwipsY(msfg.Height) Then
                ' The gap is the grid height in twips minus that row's bottom edge. For example,
                ' with a grid of 4500 twips, a row at 3000 and a height of 300, the gap is 1200
                ' and the row grows to 1500.
                actual_rowspace = PixelsToTwipsY(msfg.Height) - (msfg.RowPos(cnt2) + msfg.RowHeight(cnt2))
                msfg.RowHeight(cnt2) = msfg.RowHeight(cnt2) + actual_rowspace
            End If
        End If
        Exit Sub
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "SetRowheightofEmptyRowInGrid ")

    End Sub

    Public Function LockedListFocusIfEmpty( _
    ByRef msfg1 As AxwingridCAERPV1.Axwingrid, _
    ByRef txtinput As System.Windows.Forms.TextBox, _
    ByRef lstsalaryitems As Object, _
    ByRef row As Integer, _
    ByRef col As Integer, _
    ByRef rslistitems As ADODB.Recordset, _
    Optional ByVal return_msg As Boolean = False, _
    Optional ByRef msg As String = "", _
    Optional ByRef listitemshown As Boolean = False) As Boolean

        ''put focus in listitem if locked list cell is enpty
        On Error GoTo ErrorHandler

        ' Only rows whose column 27 contains the "$%NBL$%" marker are handled. The match ignores
        ' case because CompareMethod.Text is used.
        If InStr(1, Trim(msfg1.TextMatrix(row, 27)), "$%NBL$%", CompareMethod.Text) > 0 Then

            If is_editallowed_NBLcell(msfg1, row, col) = False Then

                ''this conditions checks, list on locked  that can be edited or not

                If msfg1.TextMatrix(row, col) = vbNullString Then ' if cell is empty then load the list
                    ' For a locked, empty cell, the picklist opens on that cell and the function
                    ' returns True, so the caller can stop its normal edit handling.
                    select_cell_and_showlist(msfg1, row, col, txtinput, lstsalaryitems, rslistitems, listitemshown)
                    If return_msg = True Then
                        msg = "YES"
                        MsgWelrezo("2060", , , msg)
                    Else
                        MsgWelrezo("1403") ''If cell is not editable in current locking mode
                    End If
                    LockedListFocusIfEmpty = True
                    Exit Function
                End If
            Else
                ' When is_editallowed_NBLcell allows editing, the text box is hidden and the
                ' function returns False.
                txtinput.Visible = False

            End If
        End If
        Exit Function
ErrorHandler:
        no_rwcl_chg = 0
        Call msglog(Err.Description & Space(10) & "LockedListFocusIfEmpty")
    End Function

    ''' <summary>
    ''' This sub moves no files. It only redirects ServiceTax_data_folder_path and sets
    ''' ShiftST_pending to 1 when a ServiceTaxData folder sits beside data_folder_path and the
    ''' current service tax path does not exist.
    ''' </summary>
    Public Sub MoveServiceTaxDataInsideDP(ByRef ShiftST_pending As Byte)
        '
        'Purpose            :   Feature to seggregate  ServiceTax data from GST Data
        '
        On Error GoTo ErrorHandler
        Dim fso As Scripting.FileSystemObject
        Dim strPath As String
        fso = New Scripting.FileSystemObject
        If fso.FolderExists(data_folder_path) Then


            strPath = fso.GetParentFolderName(data_folder_path) & "\ServiceTaxData"
            If fso.FolderExists((strPath)) = True _
            And fso.FolderExists(ServiceTax_data_folder_path) = False Then
                ServiceTax_data_folder_path = fso.GetParentFolderName(data_folder_path)
                ServiceTax_data_folder_path = fso.BuildPath(ServiceTax_data_folder_path, "ServiceTaxData")
                ShiftST_pending = 1
            End If
        End If

        fso = Nothing
        Exit Sub
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "MoveServiceTaxDataInsideDP")
    End Sub

    Public Function Get_PermInfo_EmailList(Optional ByVal MobReq As Boolean = False, Optional ByRef Mobile_Perminfo As String = "") As String
        ''extract email specific to ay from permanent info sheet
        On Error GoTo ErrorHandler

        Dim tmprow As Integer

        ' The permanent-info sheet is loaded before the formulas read it. The shared frow is
        ' zeroed during evaluation and restored afterwards.
        get_Permanent_info(MDIItax.MSFG_Pinfo)
        tmprow = frow
        frow = 0
        Get_PermInfo_EmailList = get_result_from_formula(MDIItax.MSFG_Pinfo, "S#$X={[MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]},$Y={[IF($X<2024)?[GETSUMCS(`JS`^`JS`@1.01.*.00.00.00DN41,«14»1.01.*.00.00.00)]:[GETSUMCS(`JS`^`JS`@1.01.*.00.00.00DN47,«14»1.01.*.00.00.00)]]}E#[IF($X<2016)?[PINFOVAL(!@4.03.01.00.00.00IN4)]:[IF([REPLACE($Y|&|^|&|)]=)?:$Y]]")

        ' The mobile value is computed and written to Mobile_Perminfo only when MobReq is True.
        ' Otherwise that argument is left unchanged.
        If MobReq = True Then
            Mobile_Perminfo = get_result_from_formula(MDIItax.MSFG_Pinfo, "S#$X={[MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]},$Y={[IF($X<2024)?[GETSUMCS(`JS`^`JS`@1.01.*.00.00.00DN42,«14»1.01.*.00.00.00)]:[GETSUMCS(`JS`^`JS`@1.01.*.00.00.00DN48,«14»1.01.*.00.00.00)]]}E#[IF($X<2016)?[MID([PINFOVAL(@4.09.01.01.00.00IN1)],[ADD([INSTR(1,[PINFOVAL(@4.09.01.01.00.00IN1)],:)],1)])]:[IF([REPLACE($Y|&|^|&|)]=)?:$Y]]")
        End If
        frow = tmprow

        Exit Function
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "Get_PermInfo_EmailList ")

    End Function


    ''' <summary>
    ''' Returns True when ReadOnlyFile is not empty, meaning the message was shown. It returns False
    ''' when ReadOnlyFile is empty.
    ''' </summary>
    Public Function CheckReadOnlyFile() As Boolean
        ''this function will give msg if file is in read only mode and can not be saved

        On Error GoTo ErrorHandler
        If Not ReadOnlyFile = "" Then
            MsgWelrezo("1413")
            CheckReadOnlyFile = True
            Exit Function
        End If
        Exit Function
ErrorHandler:
        CheckReadOnlyFile = False
        Call msglog(Err.Description & Space(10) & "CheckReadonlyFile")
    End Function

    Public Sub VC_update_Digitalsign_efiling()
        On Error GoTo ErrorHandler
        Dim sql As String, rs_efil As ADODB.Recordset, bdigsign As String
        Dim ackno As String, PAN As String, SerialNumber As String
        bdigsign = ""
        rs_efil = New ADODB.Recordset
        SerialNumber = "Efiling1516"
        ' Opens the whole Efiling1516 table as an updatable recordset on the shared ConCommonMIS
        ' connection, which must already be open.
        rs_efil.Open("select * from " + SerialNumber, ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        If Not rs_efil.EOF = True And Not rs_efil.BOF = True Then
            rs_efil.MoveFirst()
            Do While rs_efil.EOF = False
                ackno = Trim(rs_efil.Fields("AckNo").Value)
                PAN = Trim(rs_efil.Fields("PAN").Value)
                If Trim(ackno) = "" Then
                    rs_efil.MoveNext()
                    Continue Do
                End If
                ' Only 15-character acknowledgement numbers are updated. Their 9th character, the
                ' first of the last seven, decides the value: "1" gives Yes and "0" gives No. For
                ' example, in "123456781000000" the 9th character is "1", so the row gets Yes. Any
                ' other character skips the row.
                If Len(ackno) = 15 Then
                    If Mid(Right(ackno, 7), 1, 1) = "1" Then
                        bdigsign = "Yes"
                    ElseIf Mid(Right(ackno, 7), 1, 1) = "0" Then
                        bdigsign = "No"
                    Else
                        rs_efil.MoveNext()
                        Continue Do
                    End If
                    rs_efil.Fields("DigitalSignature").Value = bdigsign
                    rs_efil.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
                    rs_efil.Update()
                    ' The update log is written only when bit 1 of DatabaseType is clear.
                    If Not (DatabaseType And 1) = 1 Then
                        SaveMisUpdationINUpdationLog(SerialNumber, ackno & "|" & PAN, "UPDATE", "DigitalSignature", False, False)
                    End If

                End If

                rs_efil.MoveNext()
            Loop
        End If
        If rs_efil.State = ADODB.ObjectStateEnum.adStateOpen Then rs_efil.Close()
        rs_efil = Nothing
        Exit Sub
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "VC_update_Digitalsign_efiling")
        close_recordsetcommon(rs_efil, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Terminates at most one process, the first WMI match. The IsNumeric guard means only numeric
    ''' text is placed into the WQL query.
    ''' </summary>
    Public Sub TerminateProcessUsingID(ByVal ProcessId As String)
        On Error GoTo ErrorHandler

        Dim objWMI As Object
        Dim isrunning As Object
        Dim objProc As Object

        If Not IsNumeric(ProcessId) Then Exit Sub

        objWMI = GetObject("winmgmts:")

        For Each objProc In objWMI.ExecQuery("Select ProcessId from Win32_Process Where ProcessId = '" & ProcessId & "'")

            objProc.Terminate

            Exit For

        Next

        Exit Sub


ErrorHandler:

        Call msglog(Err.Description & Space(10) & "TerminateProcessUsingID")

    End Sub

    ''' <summary>
    ''' BackTo_DataEntry is consumed by this call. It is reset to 0 on every path, including errors,
    ''' so the redirect happens once.
    ''' </summary>
    Public Sub BackToRespectiveDataEntry()
        On Error GoTo ErrorHandler
        If BackTo_DataEntry = 1 Then
            BackTo_DataEntry = 0
            frmmain.mnuForm3CEB_Click(frmmain.mnuForm3CEB.Item(0), New System.EventArgs())
            frmmain.Open3CEB()
        ElseIf BackTo_DataEntry = 2 Then ' redirect to fbt dataentry 
            BackTo_DataEntry = 0
            ' Saving through menu_sw_save is skipped when the active form is already frmFBT.
            If UCase(CurActiveForm) <> UCase("frmFBT") Then
                Call menu_sw_save(frmmain.msfg1.TextMatrix(7, 29))
            End If
            ' The annual-import flag is cleared first. The progress frame and label are shown only
            ' for GSTANNUAL when frmfbt is loaded.
            If gstrannualsave = True Then ' raise flag of annual imports
                gstrannualsave = False
                If special_sw_name = "GSTANNUAL" And IsFormLoaded("frmfbt") = True Then
                    display_chrome_automation_frame()
                    frmFBT.lbl_gstgetImport.Text = "Data upload process is in progress. Please wait......"
                End If
            End If
        End If
        BackTo_DataEntry = 0
        Exit Sub
ErrorHandler:
        BackTo_DataEntry = 0

        Call msglog(Err.Description & Space(10) & "BackToRespectiveDataEntry")
    End Sub

    ''' <summary>
    ''' Records database-level extended properties on a connection that must already point at the
    ''' application database.
    ''' </summary>
    Public Sub SaveSQLExtendedProperty(ByVal sqlcon As ADODB.Connection)

        On Error GoTo ErrorHandler

        Dim strSIDs As String = ""
        Dim strDPAcc As String = ""

        Dim rstDP As ADODB.Recordset
        Dim sqlstr As String

        ''1. get The DPIDENTTY 
        Merge_DP_Detail_FIles(strSIDs, strDPAcc)

        ''2. Save This DPIDENTTY as extended property at DB level
        rstDP = New ADODB.Recordset
        sqlstr = "SELECT cast(value as varchar) FROM fn_listextendedproperty(default, default, default, default, default, default, default) where name='dpIDENTTY'"
        rstDP.Open(sqlstr, sqlcon, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        ' The first time, both dpIDENTTY and LastAccesseddate are added, and single quotes in the
        ' identity are doubled for the SQL literal. Later calls only refresh LastAccesseddate and
        ' leave the stored identity unchanged.
        If rstDP.EOF = True Then
            ''insert new entry of corresponding exe path
            sqlstr = "EXEC sp_addextendedproperty @name = 'dpIDENTTY',@value = '" & Replace(strSIDs, "'", "''") & "'"
            sqlcon.Execute(sqlstr)
            sqlstr = "EXEC sp_addextendedproperty @name = 'LastAccesseddate',@value = '" & VB.Format(Now, "dd-MM-yy hh.mm.ss") & "'"
            sqlcon.Execute(sqlstr)

        Else
            ''''update last accessed date and time info into property of extendend property of database
            sqlstr = "EXEC sp_updateextendedproperty 'LastAccesseddate','" & VB.Format(Now, "dd-MM-yy hh.mm.ss") & "'"
            sqlcon.Execute(sqlstr)

        End If
        rstDP.Close()
        rstDP = Nothing

        Exit Sub


ErrorHandler:
        Call msglog(Err.Description & Space(10) & "SaveSQLExtendedProperty")
        close_recordsetcommon(rstDP)
    End Sub
End Module
