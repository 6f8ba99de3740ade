' Lets the user pick an assessment or financial year and rebuild MIS data for it from the files in
' the data folder, and can export the differences to Excel. Loading runs form_load_manual, which
' sets the captions for the ITR, GST or plain MIS mode and fills the year combo. The Restore click
' checks the year folder, takes the MIS lock or asks for confirmation, and hides the form. It then
' runs the FormClosed cleanup by hand, calls the recreation routine and releases the lock file
' before closing. total_files fills the msfg_files grid by walking folders recursively, and
' exporttoxl writes up to three comparison sheets. The flag ismisrestorefrmclosed_forcefully makes
' sure the FormClosed cleanup runs only once per restore.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Scripting
Partial Friend Class frmmisrestore
	Inherits System.Windows.Forms.Form
	
	Public Path_CurFile As String
	''' <summary>
	''' Guard for the FormClosed cleanup: 0 lets it run, and the first run sets it to 1.
	''' cmdrestore_Click resets it to 0 just before calling the handler directly, so the later
	''' Close-triggered FormClosed returns at once.
	''' </summary>
	Dim ismisrestorefrmclosed_forcefully As Byte
    Private Sub cmdclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdclose.Click

        On Error GoTo cmdclose_Click_Error

        If Me.IsHandleCreated = False Then Me.Select()
        Me.Close()
        Exit Sub
cmdclose_Click_Error: 
		
		' Errors are only logged with the routine name appended, and the form stays open.
		msglog(Err.Description & Space(10) & "cmdclose_Click", False, True)
	End Sub
	
    ''' <summary>
    ''' Recursively walks folder sor and adds one grid row for each file whose extension matches
    ''' File_Extnsn, ignoring case and spaces. Writing starts at the grid's current Row. Rows grows
    ''' by one after each hit, so the grid always ends with an empty row, which is where the next
    ''' file is written.
    ''' </summary>
    Function total_files(ByRef sor As String, Optional ByVal ReplaceDP As Boolean = False) As Integer
        On Error GoTo total_files_Error
        Dim fso As New FileSystemObject
        Dim obj_folder, obj_files As Object
        Dim file_obj, file_obj_folders, folder_obj As Object
        obj_folder = fso.GetFolder(sor)
        obj_files = obj_folder.Files
        For Each file_obj In obj_files
            If UCase(Trim(fso.GetExtensionName(file_obj.path))) = UCase(Trim(File_Extnsn)) Then
                If ReplaceDP = True Then
                    ' The Replace uses text comparison, so it ignores case and removes every
                    ' occurrence. Example: data_folder_path "D:\Data" and file "D:\Data\2024\a.x"
                    ' give "\2024\a.x".
                    msfg_files.set_TextMatrix(msfg_files.Row, 0, Replace(file_obj.path, data_folder_path, "", 1, - 1, CompareMethod.Text))
                Else
                    msfg_files.set_TextMatrix(msfg_files.Row, 0, file_obj.path)
                End If
                msfg_files.set_TextMatrix(msfg_files.Row, 1, file_obj.Name)
                msfg_files.Rows = msfg_files.Rows + 1
                msfg_files.Row = msfg_files.Row + 1
            End If
        Next
        file_obj_folders = obj_folder.SubFolders
        For Each folder_obj In file_obj_folders


            ' Subfolders named TEMPLATE or SAMPLE, in any case, are skipped with all their
            ' contents. Every other subfolder is searched with the same ReplaceDP.
            If UCase(folder_obj.Name) <> "TEMPLATE" And UCase(folder_obj.Name) <> "SAMPLE" Then
                total_files(folder_obj.path, ReplaceDP)
            End If
        Next
        file_obj = Nothing
        obj_folder = Nothing
        obj_files = Nothing
        file_obj_folders = Nothing
        folder_obj = Nothing
        fso = Nothing
        Exit Function
' An error in a nested call is handled at that level, so the parent loop goes on with the next
' sibling folder. Rows already written stay in the grid.
total_files_Error:
        file_obj = Nothing
        obj_folder = Nothing
        obj_files = Nothing
        file_obj_folders = Nothing
        folder_obj = Nothing
        fso = Nothing
		msglog(Err.Description & Space(10) & "total_files", False, True)
	End Function
	''' <summary>
	''' The restore button is disabled at once to prevent a second click, and every early exit below
	''' enables it again.
	''' </summary>
	Private Sub cmdrestore_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdrestore.Click
        On Error GoTo cmdrestore_Click_Error
        Dim fso As New FileSystemObject
        Dim is_variableref As Boolean
        Dim isTheiAS As Byte
        Dim RecreateAY As String
        Dim ballowdelrec As Boolean
        Dim errflag As Byte
        cmdrestore.Enabled = False

        Dim stSqlRecreate, stConRecreateMisLock As String
        ' GST_Software 0 looks for the year folder under data_folder_path, and any other value
        ' looks under GSTdata_folder_path. A missing folder shows message 42 and stops.
        If GST_Software = 0 Then
            If Not fso.FolderExists(data_folder_path & "\" & cmbRecreateAY.Text) Then
                MsgWelrezo("42", "AY", "AY '" & cmbRecreateAY.Text & "'", "")
                cmdrestore.Enabled = True
                Exit Sub
            End If
        Else
            If Not fso.FolderExists(GSTdata_folder_path & "\" & cmbRecreateAY.Text) Then
                MsgWelrezo("42", "AY", "FY '" & cmbRecreateAY.Text & "'", "")
                cmdrestore.Enabled = True
                Exit Sub
            End If
        End If
        ' Only the first four characters are read. "2012-2013" gives 2012, so isTheiAS is 1.
        ' "2011-2012" leaves it 0, which skips every lock and confirmation step below.
        If Val(Mid(cmbRecreateAY.Text, 1, 4)) >= 2012 Then
            isTheiAS = 1
        End If
        Dim str_mis As String
        If ITRMISRecreation = True Then
            str_mis = "ITR MIS"
        Else
            str_mis = "MIS"
        End If
        ' These names are appended to data_folder_path to form the paths of the recreation marker
        ' file and the MIS lock file used below.
        stSqlRecreate = GST_saral_Variables("SQLRecreation")
        stConRecreateMisLock = GST_saral_Variables("ConRecMisLock")
        If isTheiAS = 1 Then
            If ITRMISRecreation = False Then
                ' In non-ITR mode with isTempDP set, the user must accept message 27, and the data
                ' path is saved before going on. Refusing aborts.
                If isTempDP = 1 Then
                    If MsgWelrezo("27", "MIS", str_mis, "") = vbYes Then
                        save_Data_Path(False, False)
                    Else
                        cmdrestore.Enabled = True
                        Exit Sub
                    End If
                End If
            End If
            ' When bit 0 of DatabaseType is clear, the common MIS must not be busy, and marking it
            ' busy must succeed; either failure shows message 5. When the bit is set,
            ' is_variableref is set instead, which later skips the lock-file check and cleanup.
            If (DatabaseType And 1) <> 1 Then
                If Not ISCommonMISBusy(data_folder_path, False) Then
                    If Not (MakeCommonMISBusy(data_folder_path, 1, 0)) Then
                        MsgWelrezo(5, "", "", "")
                        cmdrestore.Enabled = True
                        fso = Nothing
                        Exit Sub
                    End If
                Else
                    MsgWelrezo(5, "", "", "")
                    cmdrestore.Enabled = True
                    fso = Nothing
                    Exit Sub
                End If
            Else
                is_variableref = True
                If frmmain.BillInfoOpenedByOtherUser(False, "", False, False, True, 0) = True Then
                    cmdrestore.Enabled = True
                    fso = Nothing
                    Exit Sub
                Else
                    ' Declining message 1172 deletes the recreation marker file:
                    ' ITRMISRecreation.txt in ITR mode, otherwise the stSqlRecreate path.
                    If MsgWelrezo("1172", "MIS", str_mis, "") = vbNo Then
                        cmdrestore.Enabled = True
                        fso = Nothing
                        If ITRMISRecreation = True Then
                            DeleteFileNew(data_folder_path & "\OtherData\ITRMISRecreation.txt", "cmdrestore_Click", "")
                        Else
                            DeleteFileNew(data_folder_path & stSqlRecreate, "cmdrestore_Click", "")
                        End If
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' The year and the delete option are read before the form is hidden and its closing
        ' cleanup runs.
        RecreateAY = cmbRecreateAY.Text
        ballowdelrec = CBool(chkdelete.CheckState)
        fso = Nothing
        ' Resetting the flag lets the direct handler call below clear IsfrmmisrestoreLoad and the
        ' loaded-forms entry now. From errflag = 1 onward, an error closes the form instead of
        ' re-enabling the button.
        ismisrestorefrmclosed_forcefully = 0
        Me.Visible = False
        Me.Select()
        errflag = 1
        frmmisrestore_FormClosed(Nothing, Nothing)
        If is_variableref = False Then
            ' If lock 4 is reported as held, the form closes without recreating anything.
            If CheckFileLock(4, False, False, "") = True Then
                If Me.IsHandleCreated = False Then Me.Select()
                Me.Close()
                errflag = 0
                Exit Sub
            End If
        End If
        ' A marker is appended to proc_stack before each recreation branch.
        If ITRMISRecreation = True Then
            proc_stack = proc_stack & ">gh"
            Recreate_ITRMIS(RecreateAY, ballowdelrec)
        Else
            proc_stack = proc_stack & ">gi"
            Recreate_MIS(RecreateAY, isTheiAS)
        End If

        ' Only the lock-taking path closes the lock file handle, when one is open, and deletes the
        ' lock file.
        If is_variableref = False Then
            If ifreeLockfile(4) <> Nothing Then
                FileClose((ifreeLockfile(4)))
            End If
            DeleteFileNew(data_folder_path & stConRecreateMisLock, "cmdrestore_Click", "")
        End If

        If Me.IsHandleCreated = False Then Me.Select()
        Me.Close()
        errflag = 0
        Exit Sub
cmdrestore_Click_Error:
        msglog(Err.Description & Space(10) & "cmdrestore_Click", False, True)
        ' After the form has been hidden (errflag 1) an error closes it; before that, the button
        ' is simply enabled again.
        If errflag = 1 Then
            If Me.IsHandleCreated = False Then Me.Select()
            Me.Close()
        Else
            cmdrestore.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds an Excel workbook comparing the current MIS table with the backup at BackUp_Path.
    ''' Sheets are New (rows only in current MIS), Deleted (rows only in the backup) and Files Not
    ''' Updated (from MSFG_dele_Rows). The exported columns come from Formula_Tbl: rows keyed Frame,
    ''' ZeroReplace and XLColumnwidth hold, for each field, its inclusion flag, year range and
    ''' width.
    ''' </summary>
    Public Sub exporttoxl(ByRef BackUp_Path As String, ByRef ConRecreateMIS As ADODB.Connection, ByRef RecreateAy As String)

        On Error GoTo exporttoxl_Error
        Dim col_no, mm, nn As Integer
        Dim arr_field_width() As String
        Dim arr_ubound As Integer
        Dim objXL As Object
        Dim _objWb As System.Object
        Dim i, j, k, I1 As Integer
        Dim _objSheet As System.Object
        Dim curobjOLEDB As New ADODB.Connection
        Dim mis_path As String = ""
        Dim field_names, field_width As String
        Dim RECORDST As New ADODB.Recordset
        Dim col_names As String
        _objSheet = Nothing
        field_width = ""
        field_names = ""
        Dim wr_postbln As Boolean
        Dim is_sheetdata As Boolean
        Dim is_datawritten As Boolean
        Dim str1, str2, str3 As String
        ' The Jet connection to the backup is opened only when bit 0 of DatabaseType is clear or
        ' the year is 2011 or earlier. The same test later picks the Jet-style SQL with bracketed
        ' file paths.
        If (DatabaseType And 1) <> 1 Or Val(Mid(RecreateAy, 1, 4)) <= 2011 Then
            curobjOLEDB.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & BackUp_Path & ";Jet oledb:database password =" & db_password & ";", "admin", "")
        End If
        ' mis_path stays empty for years from 2012 when bit 0 is set; that case takes the other k
        ' = 2 query, which does not use it.
        If Val(Mid(RecreateAy, 1, 4)) <= 2011 Then
            mis_path = Miscdb_Folder_Path & "\MIS.mdb"
        Else
            If (DatabaseType And 1) <> 1 Then
                mis_path = data_folder_path & "\otherdata\" & TempMISMDBname
            End If
        End If

        Call CreateExcelappObject(objXL)
        objXL.Workbooks.add()
        _objWb = objXL.Workbooks(1)
        ' Makes sure a new workbook has at least three sheets, one for each possible result set.
        If objXL.Worksheets.count = 1 Then _
            objXL.Worksheets.add(count:=2)
        pb1.Visible = True
        pb1.Value = 0
        I1 = 1

        Dim rst_form As New ADODB.Recordset
        rst_form.CursorLocation = CursorLocationEnum.adUseClient
        rst_form.Open("Select * from " & Formula_Tbl, conothers, ADODB.CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        rst_form.MoveFirst()
        rst_form.Find("AssesseeKey='Frame'")
        ' Field 0 is skipped. Because the same field index i is read from different rows, the
        ' cursor hops with MoveFirst plus Find and returns to the Frame row at the end of each
        ' pass.
        For i = 1 To rst_form.Fields.Count - 1
            If Not (IsDBNull(rst_form.Fields(i).Value)) Then
                If rst_form.Fields(i).Value = "1" Then
                    rst_form.MoveFirst()
                    rst_form.Find("AssesseeKey='ZeroReplace'")

                    wr_postbln = True
                    Dim file_Year As Short

                    ' A field with a non-empty ZeroReplace value is exported only if
                    ' YearRangeValied accepts the year. Val("2023-2024") gives 2023, since Val
                    ' stops at the dash.
                    If (IsDBNull(rst_form.Fields(i).Value) = False AndAlso Trim(rst_form.Fields(i).Value) <> "") Then
                        file_Year = Val(RecreateAy)
                        If YearRangeValied(file_Year, rst_form.Fields(i).Value) = False Then wr_postbln = False
                    End If

                    If wr_postbln = True Then
                        col_names = col_names & rst_form.Fields(i).Name & ","
                        rst_form.MoveFirst()
                        rst_form.Find("AssesseeKey='XLColumnwidth'")
                        str3 = "17"

                        If (IsDBNull(rst_form.Fields(i).Value) = False AndAlso Trim(rst_form.Fields(i).Value) <> "") Then
                            str3 = rst_form.Fields(i).Value
                        End If
                        field_width = field_width & str3 & ","
                    End If
                    rst_form.MoveFirst()
                    rst_form.Find("AssesseeKey='Frame'")
                End If
            End If
        Next

        rst_form.Close()
        If col_names <> "" Then
            ' AssesseeKey becomes recordset field 0. The leading comma leaves arr_field_width(0)
            ' empty, so arr_field_width(j) matches field j. Example: "20,17," becomes ",20,17",
            ' which splits to "", "20", "17".
            col_names = "AssesseeKey" & "," & Mid(col_names, 1, Len(col_names) - 1)
        Else
            col_names = "AssesseeKey"
        End If
        If field_width <> "" Then field_width = "," & Mid(field_width, 1, Len(field_width) - 1)
        arr_field_width = Split(field_width, ",")
        If field_width = "" Then
            arr_ubound = -1
        Else
            arr_ubound = UBound(arr_field_width)
        End If
        For k = 1 To 3

            ' The sheet index moves on only after a sheet has received data, so filled sheets come
            ' in order with no empty sheet between them.
            If is_sheetdata = True Then
                I1 = I1 + 1
                is_sheetdata = False
            End If
            mm = 3

            str1 = "MIS"

            ' The table suffix is built from characters 4 and 9 of the year text. Example:
            ' "2024-2025" gives "45", so the table is MIS45.
            str2 = Mid(RecreateAy, 4, 1) & Mid(RecreateAy, 9, 1)
            If k = 1 Then

                If (DatabaseType And 1) <> 1 Or Val(Mid(RecreateAy, 1, 4)) <= 2011 Then
                    ' k = 1 selects the rows of the current MIS table whose AssesseeKey is absent
                    ' from the backup table.
                    RECORDST.Open("SELECT " & col_names & " From " & str1 & str2 & " WHERE AssesseeKey not in( Select AssesseeKey from " & "[" & BackUp_Path & ";PWD=" & db_password & "]." & str1 & str2 & ")", ConRecreateMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                Else
                    RECORDST.Open("SELECT " & col_names & " From " & str1 & str2 & " WHERE AssesseeKey not in( Select AssesseeKey from [" & BackUp_Path & "])", ConRecreateMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                End If
            ElseIf k = 2 Then
                If (DatabaseType And 1) <> 1 Or Val(Mid(RecreateAy, 1, 4)) <= 2011 Then
                    ' k = 2 selects the backup rows whose AssesseeKey is missing from the current
                    ' MIS table or file.
                    RECORDST.Open("SELECT " & col_names & " From " & str1 & str2 & " WHERE AssesseeKey not in( Select AssesseeKey from [" & mis_path & ";PWD=" & db_password & "]." & str1 & str2 & ")", curobjOLEDB, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                Else
                    RECORDST.Open("SELECT " & col_names & " From " & BackUp_Path & " WHERE AssesseeKey not in( Select AssesseeKey from " & str1 & str2 & ")", ConRecreateMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                End If
            End If
            If k = 1 Or k = 2 Then
                If Not (RECORDST.EOF) Then
                    is_sheetdata = True
                End If
            ElseIf k = 3 And MSFG_dele_Rows.Rows > 1 Then
                is_sheetdata = True
            End If
            If is_sheetdata = True Then
                _objSheet = _objWb.Worksheets(I1)
                If k = 1 Then
                    _objSheet.Name = "New"
                    _objSheet.Cells(1, 7).value = "New rows created as the data of these files were not existing in MIS"
                ElseIf k = 2 Then
                    _objSheet.Name = "Deleted"
                    If GST_Software = 1 Then
                        _objSheet.Cells(1, 7).value = "Deleted rows as the file correspoding to the row is not found or it is duplicate GSTIN"
                    Else
                        _objSheet.Cells(1, 7).value = "Deleted rows as the file correspoding to the row is not found or it is duplicate PAN"
                    End If
                ElseIf k = 3 Then
                    _objSheet.Name = "Files Not Updated"
                    _objSheet.Cells(1, 1).value = "Files which were not updated"

                End If
                If k = 3 Then
                    _objSheet.Cells(1, 1).Font.Bold = True
                    _objSheet.Cells(1, 1).Font.Size = 15
                Else
                    _objSheet.Cells(1, 7).Font.Bold = True
                    _objSheet.Cells(1, 7).Font.Size = 15
                End If
                ' Headers go in row 2 and data starts at row 3 (mm). Field 0, AssesseeKey, is not
                ' written, so sheet column j holds field j.
                If k = 1 Or k = 2 Then
                    RECORDST.MoveFirst()
                    For j = 1 To RECORDST.Fields.Count - 1
                        _objSheet.Cells(2, j).value = RECORDST.Fields(j).Name
                        _objSheet.Cells(2, j).Font.Bold = True
                        _objSheet.Cells(2, j).columnwidth = arr_field_width(j)
                    Next
                    Do While Not (RECORDST.EOF)
                        For col_no = 1 To RECORDST.Fields.Count - 1
                            If Not (IsDBNull(RECORDST.Fields(col_no).Value)) Then
                                _objSheet.Cells(mm, col_no).value = RECORDST.Fields(col_no).Value
                            End If
                        Next
                        mm = mm + 1
                        ' The progress bar wraps to 0 on reaching its maximum and serves only as
                        ' an activity indicator.
                        If pb1.Value = pb1.Maximum Then
                            pb1.Value = 0
                        Else
                            pb1.Value = pb1.Value + 1
                        End If
                        RECORDST.MoveNext()
                        is_datawritten = True
                    Loop
                ElseIf k = 3 And MSFG_dele_Rows.Rows > 1 Then
                    For j = 1 To MSFG_dele_Rows.Cols
                        _objSheet.Cells(2, j).value = MSFG_dele_Rows.get_TextMatrix(0, j - 1)
                        _objSheet.Cells(2, j).Font.Bold = True
                    Next
                    For nn = 1 To MSFG_dele_Rows.Rows - 1
                        For col_no = 1 To MSFG_dele_Rows.Cols
                            _objSheet.Cells(mm, col_no).value = MSFG_dele_Rows.get_TextMatrix(nn, col_no - 1)
                        Next
                        mm = mm + 1
                        If pb1.Value = pb1.Maximum Then
                            pb1.Value = 0
                        Else
                            pb1.Value = pb1.Value + 1
                        End If
                        is_datawritten = True
                    Next
                End If
            End If
            ' Only k = 1 and k = 2 opened RECORDST, so only they close it.
            If Not (k = 3) Then
                RECORDST.Close()
            End If
        Next
        ' If anything was written, message 980 is shown and Excel is made visible, with wrapping
        ' turned off on the last filled sheet. Otherwise the workbook is closed without saving.
        If is_datawritten = True Then
            MsgWelrezo("980", "MIS", "MIS", "")
            _objSheet.Cells.WrapText = False
            objXL.Application.Visible = True
        Else
            Call ExcelWorkBookClose(_objWb, False)
        End If
        _objSheet = Nothing
        _objWb = Nothing
        objXL = Nothing
        rst_form = Nothing
        Call close_recordsetcommon(RECORDST, 0, 0, True)
        RECORDST = Nothing
        If curobjOLEDB.State = 1 Then
            curobjOLEDB.Close()
        End If
        curobjOLEDB = Nothing
        arr_field_width = Nothing
        Exit Sub
' The error path closes the workbook without saving, then the connection and both recordsets.
exporttoxl_Error:
        msglog(Err.Description & Space(10) & "exporttoxl", False, True)
        If Not _objWb Is Nothing Then Call ExcelWorkBookClose(_objWb, False)
        Call close_adodbconnection_common(curobjOLEDB, True)
        Call close_recordsetcommon(RECORDST, 0, 0, True)
        Call close_recordsetcommon(rst_form, 0, 0, True)

    End Sub
    ''' <summary>
    ''' Runs its cleanup once per restore, guarded by the flag, and marks the form as unloaded in
    ''' the shared globals.
    ''' </summary>
    Private Sub frmmisrestore_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error GoTo Form_FormClosed_Error
        If ismisrestorefrmclosed_forcefully = 1 Then Exit Sub
        ismisrestorefrmclosed_forcefully = 1
        IsfrmmisrestoreLoad = 0
        Unset_loadedformslist(Me.Name)
        Exit Sub
Form_FormClosed_Error: 
		
		msglog(Err.Description & Space(10) & "frmmisrestore_Unload", False, True)
	End Sub
	Public Sub frmmisrestore_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo Form_Load_Error
        Call form_load_manual()
        Exit Sub
Form_Load_Error: 
		
		msglog(Err.Description & Space(10) & "Form_Load", False, True)
	End Sub
	
	Public Function FormComponents() As System.ComponentModel.ComponentCollection
		Return components.Components
	End Function
    ''' <summary>
    ''' The form is recorded in the loaded-forms list on every call. The rest runs only while
    ''' IsfrmmisrestoreLoad is not already 1, so repeated calls do not rebuild the captions and
    ''' combo.
    ''' </summary>
    Public Sub form_load_manual()

        On Error GoTo form_load_manual_Error

        set_loadedformslist(Me.Name)
        If IsfrmmisrestoreLoad = 1 Then Exit Sub
        IsfrmmisrestoreLoad = 1
        Dim RecreateAY, defaultCurAY As String
        RecreateAY = ""
        defaultCurAY = ""
        Label2.Text = "Use this option to cleanup your MIS database. This option should be used whenever you frequently change the files in data folder. Click Recreate button to start the process. This process will recreate MIS data from all tax files in the data folder. However, all old information will be deleted. But the details entered through 'MIS Enter Details' will be retained, if the corresponding file exists in data folder."
        Dim LastDayforRevRecreate As String
        If ITRMISRecreation = True Then
            chkdelete.Visible = True
            Me.Text = "ITR MIS data Recreation"
            RecreateAY = "2016"
            If CByte(GetGlobalConstantValue("ITR_MISRecreateBlock", "")) = 1 Then
                ' With ITR_MISRecreateBlock equal to 1 the default becomes "2023"; otherwise it is
                ' "2024", both taken from the fixed "2024-2025" text.
                defaultCurAY = CStr(Val(Mid("2024-2025", 1, 4)) - 1)
            Else
                defaultCurAY = Mid("2024-2025", 1, 4)
            End If
            Label2.Text = "Use this option to cleanup ITR MIS details of selected Assessment Year. This option could be used if CA-ERP files have been pasted to the data folder." & vbCrLf & vbCrLf & "Select the Assessment Year and click 'Recreate' button to start the process. This process will recreate ITR MIS data from all CA-ERP files in the data-path."
        Else
            chkdelete.Visible = False
            Me.Text = "MIS data Recreation"
            If GST_Software = 0 Then
                lblRecreateAY.Top = 65
                cmbRecreateAY.Top = lblRecreateAY.Top
                ' recreateMISFast 1 switches to Update mode: the note label is placed below the
                ' button, sized for word wrap, and the form height is fitted to it. Value 2
                ' changes only the description.
                If recreateMISFast = 1 Then
                    cmdrestore.Text = "Update"
                    Label2.Text = "Use this option to update your MIS details from files in your data-path only if any files are deleted or new files are pasted in the data-path directly."
                    lbl_note_mis.Visible = True
                    lbl_note_mis.Width = Me.Width - 20
                    lbl_note_mis.Text = "Note: If a file in the data-path is replaced after editing in other location, details of such file will not be updated in MIS. In such cases, go to 'Tools' menu -> Others -> 'Recreate MIS data'. Else, open and save such file once before updating MIS data." & vbCrLf & vbCrLf & "Also, to update MIS data of AY 2021-22 or below, use ‘Recreate MIS data’ option."
                    lbl_note_mis.Top = cmdrestore.Top + cmdrestore.Height + 20
                    SetlblHeight_Wordwrap(lbl_note_mis)

                    lbl_note_mis.Left = Label2.Left
                    Me.Height = lbl_note_mis.Top + lbl_note_mis.Height + 5
                ElseIf recreateMISFast = 2 Then
                    Label2.Text = "Use this option to recreate your MIS details if any files in the data-path have been replaced after editing in other location. Else, use 'Update MIS data' option, as this may take more time."
                End If
            Else
                Label2.Text = "Use this option to cleanup your MIS details of selected financial year. This option should be used if you have pasted the GST files to the data folder directly." & vbCrLf & vbCrLf & "Select the financial year and click 'Recreate' button to start the process. This process will recreate MIS data from all GST files in the specified FY folder in data path."
                lblRecreateAY.Text = "Financial Year"
            End If
        End If
        ' In Update mode "2022" is passed to load_asst_yr_combo, replacing any value set above.
        If recreateMISFast = 1 Then RecreateAY = "2022"
        Call load_asst_yr_combo(cmbRecreateAY, False, RecreateAY, defaultCurAY)
        ' The combo is set to AssYear only when recreateMISFast is 0 and ExeRunningInHiddenMode is
        ' not 5.
        If ExeRunningInHiddenMode <> 5 Then
            If recreateMISFast = 0 Then cmbRecreateAY.Text = AssYear ' displayed current assessment year as default, no need to recreate last assessment year since most of the files updated is current year
        End If
        Call CenterToScreen()
        Exit Sub

form_load_manual_Error:
        ' The error message is built in LastDayforRevRecreate and then logged.
        LastDayforRevRecreate = (Err.Description & Space(10) & "frmmisrestore_form_load_manual")
        Call msglog(LastDayforRevRecreate, False, True)
    End Sub
    Private Sub cmbRecreateAY_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbRecreateAY.MouseWheel
        ' Wheel handling goes to the shared cmb_mousewheel_event, and any exception is only
        ' logged.
        Try : Call cmb_mousewheel_event(cmbRecreateAY, sender, e) : Catch ex As Exception : msglog(Err.Description & Space(10) & "cmbRecreateAY_MouseWheel", False, True) : End Try
    End Sub
End Class
