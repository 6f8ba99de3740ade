' Runs the follow-up work after two dialogs close, and stops a helper process. Each dialog leaves
' an argument string in a module-level variable, frmblankforms_closedfor or
' frmExcelImport_closedfor. The matching after_..._close_process routine reads its 'closedfor'
' code with getArgColVal and branches on it. The branches run JSON imports, menu actions,
' file-list grid processing, browser tasks or an Excel import into one of three forms.
' CheckandKillExe lists instances of an executable in a temporary grid on frmmain and terminates
' one chosen against the current process ID, and each routine logs errors through msglog instead
' of raising them.
Imports System.Data.OleDb
Imports MSXML2
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Module modFunction2

    ''' <summary>
    ''' Runs the action the blank-form dialog asked for. Codes 1, 13 and 14 import a JSON file for
    ''' the current row of frmfbt.msfg1, and 2 and 3 open menu tools. Codes 4 to 6 process file-list
    ''' grids, 7 to 11 start browser tasks tied to a membership number, and 12 shows a message. Any
    ''' other code does nothing.
    ''' </summary>
    Sub after_blankform_close_process()
        Dim assesseecountrycode As Byte
        Dim OBLK As Boolean
        Dim FilePath As String
        Dim objstr1 As String
        Dim JsonFilePath As String
        Dim PAN As String
        Dim ML_SRNO As Integer
        Dim MR As Integer

        Dim B As Byte
        Try
            ' An empty argument string means the dialog closed without a request, so nothing runs.
            If frmblankforms_closedfor = "" Then
                Exit Sub
            End If
            ' The code is converted to a Byte. A value that will not convert raises, and the Catch
            ' below logs it.
            B = getArgColVal("closedfor", frmblankforms_closedfor)
            Dim USERPW As String = ""
            Select Case B
                Case 1, 13, 14
                    JsonFilePath = getArgColVal("Jsonfilepath", frmblankforms_closedfor)
                    If B = 1 Then
                        ' Codes 1 and 14 check the file with isjson_validforbrowseimport before
                        ' importing in 'BrowseAndImport' mode. The group ID comes from the
                        ' JSONGRPID part of what readwrite_GSTcomp reads with "R", the current row
                        ' and 27.
                        If isjson_validforbrowseimport(JsonFilePath, Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", frmfbt.msfg1.Row, 27, "", "", "", 0, Nothing, ""), "JSONGRPID", 2))) = True Then
                            ImportGSTAllSubtable_fromJson(frmfbt.msfg1.Row, Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", frmfbt.msfg1.Row, 27, "", "", "", 0, Nothing, ""), "JSONGRPID", 1)), "", "BrowseAndImport", JsonFilePath, False, 0, False, False, False, False, "", False, False, Nothing)
                        End If
                    ElseIf B = 13 Then
                        ' Code 13 imports without the validity check, in 'BROWSEIMPORT_MSWORD'
                        ' mode, and passes True as the eighth argument.
                        ImportGSTAllSubtable_fromJson(frmfbt.msfg1.Row, Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", frmfbt.msfg1.Row, 27, "", "", "", 0, Nothing, ""), "JSONGRPID", 1)), "", "BROWSEIMPORT_MSWORD", JsonFilePath, False, 0, True, False, False, False, "", False, False, Nothing)
                    ElseIf B = 14 Then
                        If isjson_validforbrowseimport(JsonFilePath, Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", frmfbt.msfg1.Row, 27, "", "", "", 0, Nothing, ""), "JSONGRPID", 1))) = True Then
                            ImportGSTAllSubtable_fromJson(frmfbt.msfg1.Row, Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", frmfbt.msfg1.Row, 27, "", "", "", 0, Nothing, ""), "JSONGRPID", 1)), "", "BrowseAndImport", JsonFilePath, False, 0, False, False, False, False, "", False, False, Nothing)
                        End If
                    End If
                Case 2
                    'Show Options
                    frmmain.mnusubtools_Click_event("OPTIONS")
                Case 3
                    'PeriodicBackup
                    frmmain.mnusubtools_Click_event("PERIODIC_BACKUP")
                Case 4
                    'grdFileList
                    ML_SRNO = Val(getArgColVal("grdFileList", frmblankforms_closedfor))
                    'PYMassImportPath 
                    FilePath = getArgColVal("PYMassImportPath", frmblankforms_closedfor)
                    'filecount 
                    MR = Val(getArgColVal("filecount", frmblankforms_closedfor))
                    ' The grid index comes through Val, so a missing entry gives 0. The grid at
                    ' that index in frmmain.MsfgInter is passed to the import with the folder path
                    ' and file count, and it is unloaded only after the import returns.
                    PYTaxFile_MassImport_1516(frmmain.MsfgInter(ML_SRNO), FilePath, MR)
                    frmmain.MsfgInter.Unload(ML_SRNO)
                Case 5
                    'grdFileList 
                    ML_SRNO = Val(getArgColVal("grdFileList", frmblankforms_closedfor))
                    ' The marker is appended to proc_stack before the grid is prepared, and the
                    ' grid is unloaded afterwards, as in code 4.
                    proc_stack = proc_stack & ">fr"
                    frmmain.PrepareXMLFiles(frmmain.MsfgInter(ML_SRNO))
                    frmmain.MsfgInter.Unload(ML_SRNO)
                Case 6
                    proc_stack = proc_stack & ">fs"
                    importfromxml()
                    ' Code 6 uses the global grdXMLFileList index rather than one taken from the
                    ' argument string.
                    frmmain.MsfgInter.Unload(grdXMLFileList)
                Case 7
                    'Login to Efiling portal.
                    objstr1 = getArgColVal("sMembershipnum", frmblankforms_closedfor)
                    ' BlockOnlineFeatures is checked first, so a blocked feature returns before
                    ' any browser check.
                    If BlockOnlineFeatures("CA_LOGIN", "") Then
                        Exit Sub
                    End If
                    ' OBLK is passed to ChromeVersionValid and tested only when that call returns
                    ' False. The argument string wraps each value between a pair of identical
                    ' tags. For membership number 123 it starts '$CA_MEMNO%123$CA_MEMNO%',
                    ' followed by the data folder path between $DATA_FOLDER_PATH% tags.
                    If ChromeVersionValid(2, False, OBLK, False, "", False, False, False) Then
                        LoginToIT_Chrom("CA_LOGIN", "$CA_MEMNO%" & objstr1 & "$CA_MEMNO%$DATA_FOLDER_PATH%" & data_folder_path & "$DATA_FOLDER_PATH%", True, False, "", False, "", False)
                    Else
                        If OBLK Then
                            Exit Sub
                        End If
                    End If

                Case 8
                    'UserPassword
                    If BlockOnlineFeatures("CHANGE_CA_PW", "") Then
                        Exit Sub
                    End If
                    objstr1 = getArgColVal("sMembershipnum", frmblankforms_closedfor)
                    'sMembershipnum
                    If ChromeVersionValid(1, False, OBLK, False, "", False, False, False) Then
                        LoginToIT_Chrom("CHANGE_CA_PW", "$CA_MEMNO%" & objstr1 & "$CA_MEMNO%$DATA_FOLDER_PATH%" & data_folder_path & "$DATA_FOLDER_PATH%", True, False, "", False, "", False)
                    Else
                        If OBLK Then
                            Exit Sub
                        End If
                    End If
                Case 9
                    objstr1 = getArgColVal("sMembershipnum", frmblankforms_closedfor)
                    frmmain.SetXmlTaskAndShow("CA_eReturn_Submit", objstr1)
                Case 10
                    objstr1 = getArgColVal("sMembershipnum", frmblankforms_closedfor)
                    'PAN_No
                    PAN = getArgColVal("PAN_No", frmblankforms_closedfor)
                    If BlockOnlineFeatures("CA_REGISTER_DSC", "") Then
                        Exit Sub
                    End If
                    ' Code 10 stops unless RunEmudhra returns True. That check sits after the
                    ' block check and before the browser check.
                    If Not RunEmudhra() Then
                        Exit Sub
                    End If
                    If ChromeVersionValid(2, False, OBLK, False, "", False, False, False) Then
                        ' USERPW stays empty when PAN is blank, so the $PW% pair then wraps
                        ' nothing while the PAN still goes in the $UI% pair.
                        If Trim(PAN) <> "" Then
                            USERPW = GetlatestLoginPW(PAN, "", 1, "", True, False, False, False)
                        End If
                        LoginToIT_Chrom("CA_REGISTER_DSC", "$CA_MEMNO%" & objstr1 & "$CA_MEMNO%$DATA_FOLDER_PATH%" & data_folder_path & "$DATA_FOLDER_PATH%$UI%" & PAN & "$UI%$PW%" & USERPW & "$PW%", True, False, "", False, "", False)
                    End If

                Case 11
                    objstr1 = getArgColVal("sMembershipnum", frmblankforms_closedfor)
                    ca_udin_update_chrome(objstr1)
                Case 12
                    MsgWelrezo(1498, "", "", "")
            End Select
        Catch ex As Exception
            ' Any exception is logged as its description, ten spaces and the routine name.
            msglog(Err.Description & Space(10) & "after_blankform_close_process", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the browser argument string with ChromeCmdlineformat instead of concatenating tags by
    ''' hand. It adds the membership number under CA_MEMNO, the data folder path under
    ''' DATA_FOLDER_PATH and the text of frmmain.txtname(6) under PAN, then starts task
    ''' CA_UDIN_UPDATE. Nothing runs if the feature is blocked or ChromeVersionValid returns False.
    ''' </summary>
    Private Sub ca_udin_update_chrome(ByVal sMembershipnum As String)
        On Error GoTo L0
        Dim check As Boolean
        Dim sargs As String
        Dim sUserName As String
        If BlockOnlineFeatures("CA_UDIN_UPDATE", "") Then
            Exit Sub
        End If
        If ChromeVersionValid(1, False, check, False, "", False, False, False) Then
            sargs = ChromeCmdlineformat(sMembershipnum, "CA_MEMNO", "")
            sargs = sargs & ChromeCmdlineformat(data_folder_path, "DATA_FOLDER_PATH", "")
            ' All spaces are removed, not only the outer ones, so 'AB CD 12' becomes 'ABCD12'.
            sUserName = Replace(frmmain.txtname(6).Text, " ", "")
            sargs = sargs & ChromeCmdlineformat(sUserName, "PAN", "")
            LoginToIT_Chrom("CA_UDIN_UPDATE", sargs, True, False, "", False, "", False)
        End If
        ' Exit Sub keeps the normal path from falling into the error handler.
        Exit Sub
L0:
        ' sUserName is reused to hold the log message.
        sUserName = Err.Description & Space(10) & "ca_udin_update_chrome"
        msglog(sUserName, False, True)
    End Sub

    ''' <summary>
    ''' Runs the Excel import requested when frmExcelImport closed, and only code 1 does anything.
    ''' frm_name picks frmSal1, frmforms or frmfbt, matched after Trim and UCase. PrepareForXlImport
    ''' is then called on that form's controls with the Excel path wrapped in ±XLPATH± markers, the
    ''' overwrite flag and the start row.
    ''' </summary>
    Sub after_frmExcelImport_close_process()
        Dim B As Byte
        Dim frm_name As String
        Dim Excel_path As String
        Dim flgOverwrite As Boolean
        Dim sRow As Integer
        Dim sMsfg1 As Short
        Dim str_tmp As String
        Dim str2 As String
        Try
            If frmExcelImport_closedfor = "" Then
                Exit Sub
            End If
            B = getArgColVal("closedfor", frmExcelImport_closedfor)
            Select Case B
                Case 1
                    frm_name = getArgColVal("frm_name", frmExcelImport_closedfor)
                    Excel_path = getArgColVal("ExcelPath", frmExcelImport_closedfor)
                    flgOverwrite = getArgColVal("flgOverwrite", frmExcelImport_closedfor)
                    sRow = getArgColVal("sRow", frmExcelImport_closedfor)
                    sMsfg1 = getArgColVal("TempGrdGSTNArr", frmExcelImport_closedfor)
                    str_tmp = getArgColVal("str_tmp", frmExcelImport_closedfor)
                    If UCase(Trim(frm_name)) = "FRMSAL1" Then
                        PrepareForXlImport(frmSal1, frmSal1.msfg1, frmSal1.txtinput, frmSal1.txtdummy, frmSal1.lstsalaryitems, "±XLPATH±" & Excel_path & "±XLPATH±", "", flgOverwrite, sRow, frmSal1.Prg1, 0, 0, False, Nothing, False, False, Nothing, "", Nothing)
                    ElseIf UCase(Trim(frm_name)) = "FRMFORMS" Then
                        ' str_tmp 'MAIN' selects the main grid and passes True as the thirteenth
                        ' argument. Any other value selects msfg_fbt with False.
                        If str_tmp = "MAIN" Then
                            PrepareForXlImport(frmforms, frmforms.MSFGform1(gridid), frmforms.txtinput, frmforms.txtdummy, frmforms.lstsalaryitems, "±XLPATH±" & Excel_path & "±XLPATH±", "", flgOverwrite, sRow, frmforms.Prg1, 0, 0, True, Nothing, False, False, Nothing, "", Nothing)
                        Else
                            PrepareForXlImport(frmforms, frmforms.msfg_fbt, frmforms.txtinput, frmforms.txtdummy, frmforms.lstsalaryitems, "±XLPATH±" & Excel_path & "±XLPATH±", "", flgOverwrite, sRow, frmforms.Prg1, 0, 0, False, Nothing, False, False, Nothing, "", Nothing)
                        End If
                    ElseIf UCase(Trim(frm_name)) = "FRMFBT" Then
                        ' A new element is loaded into the MsfgInter control array one past its
                        ' current upper bound. It starts with zero rows and four columns and is
                        ' passed to PrepareForXlImport as the eighteenth argument.
                        sMsfg1 = frmmain.MsfgInter.UBound + 1
                        frmmain.MsfgInter.Load(sMsfg1)
                        Try
                        frmmain.MsfgInter.Item(sMsfg1).Name = getArrayGridname(frmmain.MsfgInter.Item(sMsfg1).Name, sMsfg1)
                        frmmain.MsfgInter.Item(sMsfg1).Rows = 0
                        frmmain.MsfgInter.Item(sMsfg1).Cols = 4

                        If str_tmp = "MAIN" Then
                            PrepareForXlImport(frmfbt, frmfbt.msfg1, frmfbt.txtinput, frmfbt.txtdummy, frmfbt.lstsalaryitems, "±XLPATH±" & Excel_path & "±XLPATH±", "", flgOverwrite, sRow, frmfbt.Prg1, 0, 0, True, Nothing, False, False, frmmain.MsfgInter.Item(sMsfg1), "", Nothing)
                        Else
                            PrepareForXlImport(frmfbt, frmfbt.msfg_fbt, frmfbt.txtinput, frmfbt.txtdummy, frmfbt.lstsalaryitems, "±XLPATH±" & Excel_path & "±XLPATH±", "", flgOverwrite, sRow, frmfbt.Prg1, 0, 0, False, Nothing, False, False, frmmain.MsfgInter.Item(sMsfg1), "", Nothing)
                        End If

                        'Supplier Master Implementation.
                        If GST_Software = 1 Then
                            ' With GST_Software = 1 and at least one row returned, the text
                            ' 'CUSTMRLST' in cell (0, 3) passes True as the second argument of
                            ' AddRowsToSupplierListTable. Any other text passes False.
                            If frmmain.MsfgInter(sMsfg1).Rows > 0 Then
                                If frmmain.MsfgInter(sMsfg1).TextMatrix(0, 3) = "CUSTMRLST" Then
                                    AddRowsToSupplierListTable(frmmain.MsfgInter(sMsfg1), True)
                                Else
                                    AddRowsToSupplierListTable(frmmain.MsfgInter(sMsfg1), False)
                                End If
                            End If
                        End If

                        ' The temporary grid is unloaded after the supplier rows have been read
                        ' from it, or when the import stops with an error.
                        Finally
                            frmmain.MsfgInter.Unload(sMsfg1)
                        End Try
                    End If
            End Select
        Catch ex As Exception
            str2 = Err.Description & Space(10) & "after_frmExcelImport_close_process"
            msglog(str2, False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Terminates one process of the named executable, chosen relative to the current process.
    ''' After IsExeRunning reports an instance, Get_Exe_pathWMI fills a temporary seven-column grid.
    ''' The first row whose column 6 equals the current process ID and whose column 4 matches
    ''' exeName, ignoring case, supplies the ID in column 5. With no such row exeIDAr stays 0 and
    ''' nothing is terminated.
    ''' </summary>
    Public Sub CheckandKillExe(ByVal exeName As String, ByVal exePath As String)
        Dim ID_Dot_Net As Integer
        Dim ID_Dot_Net_Proc As Integer
        Dim i As Integer, exeIDAr As Integer, j As Integer
        Dim MSFG1 As AxwingridCAERPV1.Axwingrid
        Try
            ID_Dot_Net = GetCurrentProcessId()
            If IsExeRunning(exeName, exePath, 0, ID_Dot_Net_Proc, True, False) Then
                ' If the temporary grid cannot be added, the routine returns before anything else
                ' is done.
                If Not addGridControl(frmmain, "msfgtemp") Then
                    Exit Sub
                End If
                Try
                MSFG1 = frmmain.Controls("msfgtemp")
                MSFG1.Cols = 7
                If Get_Exe_pathWMI(exeName, ".exe", MSFG1, True, False) Then
                    If MSFG1.Rows > 0 Then
                        If ID_Dot_Net > 0 Then
                            For i = 0 To MSFG1.Rows - 1
                                ' j acts as a flag set to 1 on a match, and the loop stops at the
                                ' first matching row.
                                If check_condition_cdbl(ID_Dot_Net, Trim(MSFG1.TextMatrix(i, 6)), "EQUAL") AndAlso UCase(Trim(MSFG1.TextMatrix(i, 4))) = UCase(Trim(exeName)) Then
                                    j = 1
                                Else
                                    j = 0
                                End If
                                If j Then
                                    ' The column 5 text is converted to Integer. Non-numeric text
                                    ' raises, and the outer Catch logs it after the Finally has
                                    ' removed the grid.
                                    exeIDAr = Trim(MSFG1.TextMatrix(i, 5))
                                    Exit For
                                End If
                            Next
                            If Val(CStr(exeIDAr)) <> 0 Then
                                TerminateProcessUsingID(exeIDAr)
                            End If
                        End If
                    End If
                End If
                ' The temporary grid is removed once the scan finishes or fails, whether or not a
                ' process was terminated.
                Finally
                    frmmain.Controls.Remove(frmmain.Controls("msfgtemp"))
                End Try
            End If
        Catch ex As Exception
            ' Failures are logged as the description, ten spaces and the routine name.
            msglog(Err.Description & Space(10) & "CheckandKillExe", False, True)
        End Try
    End Sub
End Module
