' Converts file paths to a stored form, decides whether to use the without-DSC mode from the
' installed Excel version and the registry, builds new tax file names when a file type changes,
' queries the pin code database, and writes settings for the format wizard. pathtosave,
' decidefilepathtsave and show_createnewfilemsg all depend on shared module state such as
' data_folder_path and curfile. show_createnewfilemsg calls decidefilepathtsave and then shows
' frmmisadop. It passes data to the dialog through msgvariables and misdopload and reads the
' chosen name back from Newfile_forfiletypechange. UseWithoutDSCFile caches the result of
' new_DSC_prblm_exist_PC in Flg_UseWithoutDSCFile, so the Excel and registry checks run once while
' that flag stays nonzero. Each routine logs its errors through msglog instead of raising them.
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms

Partial Module modFunction3
    ''' <summary>
    ''' A path that starts with data_folder_path (case-insensitive) has that prefix replaced once by
    ''' $DP$, so data folder C:\Data and path C:\Data\a.tax give $DP$\a.tax. If isNetworkfold
    ''' returns an empty string, the path gets pcname() and "?" prefixed. Any other path is returned
    ''' unchanged. On error the message is logged and the result is Nothing.
    ''' </summary>
    Function pathtosave(ByVal filePath As String) As String
        On Error GoTo ErrHand
        'below condition check is used for the client database path
        If VB.InStr(1, filePath, data_folder_path, VB.CompareMethod.Text) = 1 Then
            Return VB.Replace(filePath, data_folder_path, "$DP$", 1, , VB.CompareMethod.Text)
        End If
        If isNetworkfold(filePath) = "" Then
            Return pcname() & "?" & filePath
        End If
        Return (filePath)
ErrHand:
        msglog(Err.Description & Space(TokenStatistics) & "pathtosave", False, True)
    End Function
    ''' <summary>
    ''' Flg_UseWithoutDSCFile works as a cache with three states: 0 means not yet checked, 1 means
    ''' the check returned True, and 2 means it returned False. Only 0 triggers the check. xlapp is
    ''' passed on so that an Excel instance already running can supply its OS string.
    ''' </summary>
    Function UseWithoutDSCFile(Optional ByRef xlapp As Object = Nothing) As Boolean
        On Error GoTo ErrHand
        If Flg_UseWithoutDSCFile = 0 Then
            If new_DSC_prblm_exist_PC(xlapp) Then
                Flg_UseWithoutDSCFile = 1
            Else
                Flg_UseWithoutDSCFile = 2
            End If
        End If
        If Flg_UseWithoutDSCFile = 1 Then 'DSC exist use withoutDSC exe
            UseWithoutDSCFile = True
        Else
            UseWithoutDSCFile = False
        End If
        Exit Function
ErrHand:
        msglog(Err.Description & Space(TokenStatistics) & "UseWithoutDSCFile", False, True)
    End Function
#Region "To check for the specific previous version DSC issue on this pc"
    ''' <summary>
    ''' Reads the Excel version text and keeps what follows its last space, with "&gt;" treated as a
    ''' space, so "... Microsoft Excel 2010" gives "2010". Versions 1 to 2007 return True at once.
    ''' For 2010, the Excel bitness selects the Uninstall registry view and product code to search
    ''' for, and True is returned if the reg query output lacks that code. Every other case,
    ''' including an error, returns False.
    ''' </summary>
    Function new_DSC_prblm_exist_PC(Optional ByVal xlapp As Object = Nothing) As Boolean
        On Error GoTo ErrHand
        Dim msoffice_version, returnSt, ln_OS, DSC_guid_topass As String
        Dim excel_ver As String = "Excel.Application"
        msoffice_version = Get_MSoffice_version(excel_ver)
        ' Exit Function here leaves the default False as the result.
        If InStr(1, msoffice_version, "Microsoft Excel", VB.CompareMethod.Text) <= 0 Then Exit Function
        If InStr(1, msoffice_version, ">", VB.CompareMethod.Text) > 0 Then
            msoffice_version = VB.Replace(msoffice_version, ">", " ")
        End If
        msoffice_version = Mid(msoffice_version, InStrRev(msoffice_version, " ") + 1)
        ' Val reads only leading digits, so a non-numeric tail gives 0 and the function ends with
        ' False.
        If Val(msoffice_version) > 0 And Val(msoffice_version) <= 2007 Then
            Return True
        End If
        If Val(msoffice_version) = 2010 Then
            If IsNothing(xlapp) Then
                ln_OS = get_excel_os()
            Else
                ln_OS = xlapp.OperatingSystem
            End If
            ' 32-bit Excel is checked under Wow6432Node with /reg:32; otherwise the 64-bit view is
            ' searched.
            If InStr(1, ln_OS, "32-bit", VB.CompareMethod.Text) > 0 Then
                returnSt = "reg query HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\ /f 8B33275E-EA56-45BA-8E22-1581C75A8B90 /k /reg:32"
                DSC_guid_topass = "8B33275E-EA56-45BA-8E22-1581C75A8B90"
            Else
                returnSt = "reg query HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\  /f 57E1F045-A733-4961-975B-11EB4BD62B53 /k /reg:64"
                DSC_guid_topass = "57E1F045-A733-4961-975B-11EB4BD62B53"
            End If
            ' The command output replaces returnSt, so the search below looks at what reg query
            ' printed.
            returnSt = RunBatFile(returnSt, False, True)
            If InStr(1, returnSt, DSC_guid_topass, VB.CompareMethod.Text) = 0 Then 'defective DSC on this PC
                Return True
            End If
        End If
        Exit Function
ErrHand:
        msglog(Err.Description & Space(TokenStatistics) & "new_DSC_prblm_exist_PC", False, True)
    End Function
    ''' <summary>
    ''' Starts a separate Excel instance only to read OperatingSystem and then quits it. On error
    ''' the instance is still quit if it was created, and the result is Nothing.
    ''' </summary>
    Function get_excel_os() As Object
        On Error GoTo ErrHand
        Dim xlapp As Object = Nothing
        CreateExcelappObject(xlapp)
        get_excel_os = xlapp.OperatingSystem
        xlapp.Quit()
        xlapp = Nothing
        Exit Function
ErrHand:
        If Not (xlapp Is Nothing) Then xlapp.Quit()
        xlapp = Nothing
        msglog(Err.Description & Space(TokenStatistics) & Erl() & Space(TokenStatistics) & "get_excel_os", False, True)
    End Function
#End Region
    ''' <summary>
    ''' Builds a new path in curfile's folder from the base name, the text from
    ''' RevisedRetificationfilename and any revision suffix. Example: C:\T\abc_Original_x_2.tax
    ''' gives revision "2" and base "abc", so the path is C:\T\abc_&lt;type&gt;_2.tax. If that file
    ''' exists, the next try is C:\T\abc_&lt;type&gt; 2_2.tax.
    ''' </summary>
    Function decidefilepathtsave(ByVal filetype As String) As String
        On Error GoTo ErrHand
        Dim i As Integer = 0, retnrstring, newname As String
        Dim revisetaxtext As String
        Dim Fso As New Scripting.FileSystemObject
        revisetaxtext = ""
        ' If curfile has no "\", Mid receives a negative length and raises, so the error is logged
        ' and Nothing is returned.
        retnrstring = Mid(curfile, 1, InStrRev(curfile, "\") - 1)
        newname = Mid(curfile, InStrRev(curfile, "\") + 1)
        ' The text after the last "_" is the revision. It is removed first, then up to three
        ' trailing "_" segments are cut. In the example, "abc_Original_x_" becomes
        ' "abc_Original_x", then "abc_Original", then "abc".
        If InStrRev(newname, "_", , CompareMethod.Text) > 0 Then
            revisetaxtext = Mid(newname, InStrRev(newname, "_", , CompareMethod.Text) + 1)
            newname = Replace(newname, revisetaxtext, "", 1, , CompareMethod.Text)
            If InStrRev(newname, "_", , CompareMethod.Text) > 0 Then
                newname = Mid(newname, 1, InStrRev(newname, "_", , CompareMethod.Text) - 1)
            End If
            revisetaxtext = Replace(revisetaxtext, ".tax", "", 1, , CompareMethod.Text)
            If InStrRev(newname, "_", , CompareMethod.Text) > 0 Then
                newname = Mid(newname, 1, InStrRev(newname, "_", , CompareMethod.Text) - 1)
            End If
            If InStrRev(newname, "_", , CompareMethod.Text) > 0 Then
                newname = Mid(newname, 1, InStrRev(newname, "_", , CompareMethod.Text) - 1)
            End If
        Else
            ' A name without "_" only loses ".tax", so "abc.tax" becomes "abc".
            newname = Replace(newname, ".tax", "", 1, , CompareMethod.Text)
        End If
        Dim filetypeadd As String
        filetypeadd = RevisedRetificationfilename(filetype)
        If revisetaxtext <> "" Then
            retnrstring = retnrstring & "\" & newname & "_" & filetypeadd & "_" & revisetaxtext & ".tax"
        Else
            retnrstring = retnrstring & "\" & newname & "_" & filetypeadd & ".tax"
        End If
        ' The counter starts at 1, so the first alternative name carries " 2" after the type text.
        i = 1
        While Fso.FileExists(retnrstring)
            i = i + 1
            If revisetaxtext <> "" Then
                retnrstring = Mid(curfile, 1, InStrRev(curfile, "\") - 1) & "\" & newname & "_" & filetypeadd & " " & i & "_" & revisetaxtext & ".tax"
            Else
                retnrstring = Mid(curfile, 1, InStrRev(curfile, "\") - 1) & "\" & newname & "_" & filetypeadd & " " & i & ".tax"
            End If
            ' The loop stops after building the " 100" name, and that path is returned whether or
            ' not it exists.
            If i = 100 Then Exit While
        End While
        Return retnrstring
ErrHand:
        msglog(Err.Description & Space(TokenStatistics) & "decidefilepathtsave", False, True)
    End Function
    ''' <summary>
    ''' Reads frmmain.msfg1 at row 6 column 9 and row 2 column 4 to set the ByRef flags. The flags
    ''' are only ever set to True here, so a True passed in stays True. Undodefective is checked
    ''' before Undorectify. The result is True unless the matching can_change_filetype check fails,
    ''' in which case message 2535 is shown and False is returned, or an error occurs.
    ''' </summary>
    Function canUndoprocess(ByVal filetype As String, ByRef Undodefective As Boolean, ByRef Undorectify As Boolean) As Boolean
        On Error GoTo ErrHand

        If UCase(Trim(filetype)) = "REVISED" Or UCase(Trim(filetype)) = "RECTIFIED" Then
            If UCase(Trim(frmmain.msfg1.TextMatrix(6, 9))) = "DEFECTIVE" Then
                Undodefective = True
            End If
        End If
        If UCase(Trim(filetype)) = "REVISED" Or UCase(Trim(filetype)) = "DEFECT RECTIFIED" Then
            If UCase(Trim(frmmain.msfg1.TextMatrix(2, 4))) = "RECTIFIED" Then
                Undorectify = True
            End If
        End If
        If Undodefective = True Then
            proc_stack = proc_stack & ">fb"
            If frmmain.can_change_filetype("Defect rectified", False) = False Then
                MsgWelrezo("2535", "", "", "")
                Exit Function
            End If
        ElseIf Undorectify = True Then
            proc_stack = proc_stack & ">fc"
            If frmmain.can_change_filetype("Rectified", False) = False Then
                MsgWelrezo("2535", "", "", "")
                Exit Function
            End If
        End If
        canUndoprocess = True
        Exit Function
ErrHand:
        msglog(Err.Description & Space(TokenStatistics) & "canUndoprocess", False, True)
    End Function
    ''' <summary>
    ''' cond_cols and cond_vals are parallel lists separated by "|". The first value must be the pin
    ''' code; Get_PincodeTbl uses it to pick the table. Distinct values of return_col are joined
    ''' with "|", and no rows or any error gives "".
    ''' </summary>
    Function get_pincodeDtl(ByVal cond_cols As String, ByVal cond_vals As String, ByVal return_col As String) As Object
        On Error GoTo ErrHand
        Dim getcol_condcol_Array() As String
        Dim getcol_condcol_count As Integer
        Dim getval_condcol_Array() As String
        Dim getval_condcol_count As Integer
        Dim sqlcondn As String = ""
        Dim i As Integer
        Dim pincode_array As String
        Dim query_rstSt As String
        Dim str_oth As String = ""
        get_pincodeDtl = ""
        If Trim(cond_cols) = "" Then Exit Function
        If Trim(cond_vals) = "" Then Exit Function
        If Trim(return_col) = "" Then Exit Function
        getcol_condcol_Array = Split(cond_cols, "|")
        If cond_cols = "" Then
            getcol_condcol_count = -1
        Else
            getcol_condcol_count = UBound(getcol_condcol_Array)
        End If
        getval_condcol_Array = Split(cond_vals, "|")
        If cond_vals = "" Then
            getval_condcol_count = -1
        Else
            getval_condcol_count = UBound(getval_condcol_Array)
        End If
        If Trim(getval_condcol_Array(0)) = "" Then Exit Function ' no need to filter query result onpincode for non ro product
        pincode_array = Get_PincodeTbl(getval_condcol_Array(0), True)
        If Trim(pincode_array) = "" Then
            msglog("pin_cd column should be given at first in condition cols Argument" & Space(TokenStatistics) & "get_pincodeDtl", False, True)
            Exit Function
        End If
        ' Spaces are removed only after the table lookup, so "400 001" is used as 400001 in the
        ' condition.
        getval_condcol_Array(0) = Replace(getval_condcol_Array(0), " ", "")
        ' Each pair becomes "[col] = value", joined with " and ". TEXT values are quoted with
        ' apostrophes doubled. So "pin_cd|state_cd" with "400 001|27" gives "[pin_cd] = 400001 and
        ' [state_cd] = 27". Fewer values than columns raises an index error, which returns "".
        For i = LBound(getcol_condcol_Array) To getcol_condcol_count
            If getcol_datatype(getcol_condcol_Array(i)) = "TEXT" Then
                If sqlcondn = "" Then
                    sqlcondn = "[" & getcol_condcol_Array(i) & "] = '" & Replace(getval_condcol_Array(i), "'", "''") & "'"
                Else
                    sqlcondn = sqlcondn & " and [" & getcol_condcol_Array(i) & "] = '" & Replace(getval_condcol_Array(i), "'", "''") & "'"
                End If
            Else
                ' A non-numeric value for a NUMBER column raises error 13, and the handler returns
                ' "".
                If Not IsNumeric(getval_condcol_Array(i)) Then Err.Raise(13)
                If sqlcondn = "" Then
                    sqlcondn = "[" & getcol_condcol_Array(i) & "] = " & getval_condcol_Array(i)
                Else
                    sqlcondn = sqlcondn & " and [" & getcol_condcol_Array(i) & "] = " & getval_condcol_Array(i)
                End If
            End If
        Next
        query_rstSt = "select distinct [" & return_col & "] from [" & pincode_array & "] where " & sqlcondn
        ' A closed connection (State 0) is opened on first use. The database is first recopied to
        ' app data and then opened read-only.
        If conPinCode.State = 0 Then
            RecopyMDB_ToAppdata()
            OpenCon_ReadonlyMdb(conPinCode, PinCodemdbPath, False, False, -1, False, False, 2)
        End If
        Dim rst_tmp As New Recordset
        rst_tmp.Open(query_rstSt, conPinCode)
        While rst_tmp.EOF = False
            str_oth = str_oth & Trim(rst_tmp(0).Value.ToString) & "|"
            rst_tmp.MoveNext()
        End While
        If Trim(str_oth) <> "" Then
            ' Drops the trailing "|" added after the last value.
            str_oth = Mid(str_oth, 1, Len(str_oth) - 1)
            get_pincodeDtl = str_oth
        End If
        If rst_tmp.State = ADODB.ObjectStateEnum.adStateOpen Then rst_tmp.Close()
        rst_tmp = Nothing
        getcol_condcol_Array = Nothing
        getval_condcol_Array = Nothing

        Exit Function
ErrHand:
        get_pincodeDtl = ""
        msglog(Err.Description & Space(TokenStatistics) & "get_pincodeDtl", False, True)
        close_recordsetcommon(rst_tmp, 0, 0, True)
    End Function
    ''' <summary>
    ''' PIN_CD, DISTRICT_CD, STATE_CD, LOCALITY_CD and POST_OFFICE_CD are NUMBER, matched
    ''' case-insensitively. Every other name is TEXT, and so is the result after an error.
    ''' </summary>
    Function getcol_datatype(ByVal col_name) As String
        On Error GoTo ErrHand
        getcol_datatype = "TEXT"
        col_name = UCase(col_name)
        If col_name = "PIN_CD" Or col_name = "DISTRICT_CD" Or col_name = "STATE_CD" Or _
           col_name = "LOCALITY_CD" Or col_name = "POST_OFFICE_CD" Then
            getcol_datatype = "NUMBER"
        End If
        Exit Function
ErrHand:
        msglog(Err.Description & Space(TokenStatistics) & "getcol_datatype", False, True)
    End Function
    ''' <summary>
    ''' Writes the current paths and settings as a single line of "#Key$value|" entries to
    ''' FormatWizardOpt.txt in curdir1.
    ''' </summary>
    Public Sub PrepareTxtFileForFormatOpt()
        On Error GoTo ErrHand
        Dim oldPcName As String = ""
        Dim oldPCSqlpath As String = ""
        Dim oldInstalPcName As String = ""
        Dim bckup_path, mir_Path, str_txt As String
        Dim FreeFileNo As Integer
        Dim Fso As New Scripting.FileSystemObject
        bckup_path = GetBackUpFolderPath() ' bucket backupath
        mir_Path = Fso.BuildPath(get_available_drives(curdir1), "\Welrezo's mir bkup\Tax") ' mir backup path
        str_txt = "#OlDRefPath$" & curdir1 & "\ReF" & "|"
        str_txt = str_txt & "#OldTaxData$" & data_folder_path & "|"
        str_txt = str_txt & "#OldServiceTaxData$" & ServiceTax_data_folder_path & "|"
        str_txt = str_txt & "#OldBucketBackup$" & bckup_path & "|"
        str_txt = str_txt & "#OldMirBackup$" & mir_Path & "|"
        str_txt = str_txt & "#OldRegFilePath$" & CommonObj.get_regFilePath_fromDll & "|"
        str_txt = str_txt & "#OldUnreginfoPath$" & CommonObj.get_UnreginfoPath_fromDll & "|"
        Dim curCopyCr As String
        curCopyCr = UCase(Trim(CommonObj.GetCurCopyChar_fromDll))
        ' An empty copy character is written as "A".
        If curCopyCr = "" Then curCopyCr = "A"
        str_txt = str_txt & "#OldcurCopyChar$" & curCopyCr & "|"
        oldPCSqlpath = getSQLDataPath()
        ' The SQL entries are added only when getSQLDataPath returns a folder that exists.
        If Trim(oldPCSqlpath) <> "" Then
            If Fso.FolderExists(oldPCSqlpath) Then
                ' For a network folder, the PC name taken from the path is compared with this PC.
                ' A local folder counts as present, and oldPcName stays empty, so #SQLPcName$ is
                ' written with no value.
                If isNetworkfold(oldPCSqlpath) = "NETWORK" Then
                    oldPcName = Trim(CommonObj.GetPcName_fromdll(oldPCSqlpath))
                    If UCase(Trim(oldPcName)) = UCase(Trim(pcname)) Then
                        str_txt = str_txt & "#SQLPresentInCurPC$YES|"
                    Else
                        str_txt = str_txt & "#SQLPresentInCurPC$NO|"
                    End If
                Else
                    str_txt = str_txt & "#SQLPresentInCurPC$YES|"
                End If
                str_txt = str_txt & "#SQLPcName$" & oldPcName & "|"
                oldInstalPcName = Trim(CommonObj.GetPcName_fromdll(curdir1))
                str_txt = str_txt & "#InstaledPcName$" & oldInstalPcName & "|"
            End If
        End If
        FreeFileNo = FreeFile()
        ' OpenMode.Output replaces any existing file.
        FileOpen(FreeFileNo, curdir1 & "\FormatWizardOpt.txt", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        PrintLine(FreeFileNo, str_txt)
        FileClose(FreeFileNo)
        Fso = Nothing
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(TokenStatistics) & "PrepareTxtFileForFormatOpt", False, True)
    End Sub
    ''' <summary>
    ''' Before the dialog opens, msgvariables holds the file type and the proposed file name,
    ''' separated by "$%SEP$%", and misdopload is 1. Both are reset afterwards. If the dialog set
    ''' Newfile_forfiletypechange, revisedfilepath becomes that name in curfile's folder; otherwise
    ''' it keeps the value passed in.
    ''' </summary>
    Public Sub show_createnewfilemsg(ByVal filetype As String, ByRef revisedfilepath As String)
        On Error GoTo ErrHand
        Dim definedPath As String
        definedPath = decidefilepathtsave(filetype)
        msgvariables = filetype & "$%SEP$%" & Mid(definedPath, InStrRev(definedPath, "\") + 1)
        misdopload = 1
        frmmisadop.ShowDialog()
        If IsFormLoaded("frmmisadop", "") = False Then frmmisadop.Dispose()
        msgvariables = ""
        misdopload = 0
        If Newfile_forfiletypechange <> "" Then
            revisedfilepath = Mid(curfile, 1, InStrRev(curfile, "\") - 1) & "\" & Newfile_forfiletypechange
        End If
        Newfile_forfiletypechange = "" ' Resetting this value to avoid problem in case of tax to xml process
        Exit Sub
ErrHand:
        ' On error the shared dialog values are cleared and revisedfilepath is set to "".
        msglog(Err.Description & Space(TokenStatistics) & "saveseparatefile", False, True)
        Newfile_forfiletypechange = ""
        msgvariables = ""
        misdopload = 0
        revisedfilepath = ""
    End Sub
End Module
