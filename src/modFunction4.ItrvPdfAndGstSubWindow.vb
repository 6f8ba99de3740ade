' Runs four jobs for the main window. The first sends a user report through frmAbout unless the
' feature is blocked. The second merges pending tax field values from a text file into
' frmmain.msfg1. The third checks an ITR-V PDF by writing its parameters to DownldMailCmdLn.txt,
' starting ReadPDF.exe, and polling frmmain.FromReadpdf_isInvalidValidPDF for an answer. The
' fourth maps a GST case name to a sub-window form number and opens it through menu_sw_save. They
' share module-level state such as AssYear, curdir1, data_folder_path and the msfg1 grid, and each
' logs its errors through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Net.WebRequestMethods

Imports System.IO
Imports System.ServiceModel



Partial Module modFunction4
	
	
    ''' <summary>
    ''' Runs only when BigFirmLic is 0. A "QM" caller uses the menu variant of the tag. The same tag
    ''' goes to the block check and to the report, and the network path is appended to the caller
    ''' name in the report text.
    ''' </summary>
    Public Sub DoReportToweb(Optional ByVal calledfrom As String = "Registration", Optional ByVal NWpath As String = "")
        On Error GoTo ErrorHandler



        Dim aa As Boolean
        Dim TempStr As String
        Dim aboutLoadedHere As Boolean = False

        If BigFirmLic = 0 Then

            If calledfrom = "QM" Then

                TempStr = "AUTO-othInfoUpdtMenuNew"

            Else

                TempStr = "AUTO-othInfoUpdtNew"

            End If

            ' The report is built only when CheckWebfeatureBlocked_new returns False for this tag.
            If CheckWebfeatureBlocked_new("AVOID_REPORTTOWEB", TempStr, aa, "") = False Then

                ' frmAbout is loaded to build the report; if loaded here, it is closed afterwards.
                If IsFormLoaded("frmAbout", "") = False Then
                    Call frmAbout.form_load_manual()
                    aboutLoadedHere = True
                End If
                frmAbout.PrepareUserReport((True), (True), (False), True, 0, True, calledfrom & "NW path:" & NWpath, "", False, False, TempStr, aa)
                ' Only a frmAbout that this call loaded is closed, so one the user already had
                ' open stays open.
                If aboutLoadedHere AndAlso IsFormLoaded("frmAbout", "") Then
                    If Not frmAbout.IsHandleCreated Then
                        frmAbout.Select()
                    End If
                    frmAbout.Close()
                End If
            End If


        End If
        Exit Sub
ErrorHandler:
        ' Any error is logged with the routine name and then swallowed, so callers never see a
        ' failure here.
        msglog(Err.Description & Space(10) & "DoReportToweb", False, True)

    End Sub

    ''' <summary>
    ''' Reads TAXfileUpdatePending.txt into a temporary grid on frmmain, then applies matching rows
    ''' to msfg1. Row columns are: 0 the key compared with msfg1(6,5), 1 the target row, 2 the
    ''' target column, 3 the value, 4 the append flag, 5 the assessee name and 6 the assessment
    ''' year.
    ''' </summary>
    Public Sub WriteToTAX_FileFromChromeBrowserExe(Optional ByRef isDecesesAssessee As Byte = 0)
        On Error GoTo ErrorHandler
        Dim fso As New Scripting.FileSystemObject
        Dim i As Integer
        Dim msfgTAX As AxwingridCAERPV1.Axwingrid
        Dim strArray(25) As String
        Dim PathofCAPWDFile As String
        PathofCAPWDFile = Miscdb_Folder_Path & "\TAXfileUpdatePending.txt"

        ' With no pending file, or if the temporary grid cannot be added, nothing changes.
        If fso.FileExists(PathofCAPWDFile) = False Then Exit Sub
        If addGridControl(frmmain, "msfgTAX") = False Then Exit Sub
        msfgTAX = frmmain.Controls("msfgTAX")
        msfgTAX.Cols = 26

        Call FileReadWrite(PathofCAPWDFile, True, 25, "", "RA", strArray, "", msfgTAX, "", "", False, False, "WriteToTAX_FileFromChromeBrowserExe", False, Nothing)
        ' The file is deleted straight after reading, so later calls find no file and return at
        ' the first check.
        Call DeleteFileNew(PathofCAPWDFile, "WriteToTAX_FileFromChromeBrowserExe", "")
        If msfgTAX.Rows > 0 Then
            ' A last row whose first column is blank is dropped before matching.
            If Trim(msfgTAX.TextMatrix(msfgTAX.Rows - 1, 0)) = "" Then msfgTAX.Rows = msfgTAX.Rows - 1
        End If
        Dim strAssesseeName As String
        ' For a deceased assessee, the name comes from a formula that picks a different field when
        ' the first four characters of the year value exceed 2015. In both branches spaces are
        ' stripped so names compare without them.
        If isDecesesAssessee = 1 Then
            strAssesseeName = Replace(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[REPLACE([FORM1GETVALF(@6.55.04.00.00.00IN2)]|&| |&|)]:[REPLACE([FORM1GETVALF(@1.00.17.09.00.00IN4)]|&| |&|)]]"), " ", "")
        Else
            strAssesseeName = Replace(frmmain.txtname(6).Text, " ", "")
        End If
        For i = 0 To msfgTAX.Rows - 1
            ' Matches ignore case and spaces in the name, and the year must equal AssYear exactly
            ' after trimming.
            If Trim(UCase(strAssesseeName)) = Trim(UCase(Replace(msfgTAX.TextMatrix(i, 5), " ", ""))) And Trim(msfgTAX.TextMatrix(i, 6)) = AssYear Then
                If Trim(UCase(frmmain.msfg1.TextMatrix(6, 5))) = Trim(UCase(msfgTAX.TextMatrix(i, 0))) Then
                    ' A zero in column 4 overwrites the target cell; any other value appends. For
                    ' example, a row of "K|12|3|ABC|1|…" appends "ABC" to msfg1(12,3).
                    If Val(msfgTAX.TextMatrix(i, 4)) = 0 Then
                        frmmain.msfg1.TextMatrix(Trim(msfgTAX.TextMatrix(i, 1)), Trim(msfgTAX.TextMatrix(i, 2))) = Trim(msfgTAX.TextMatrix(i, 3))
                    Else
                        frmmain.msfg1.TextMatrix(Trim(msfgTAX.TextMatrix(i, 1)), Trim(msfgTAX.TextMatrix(i, 2))) = frmmain.msfg1.TextMatrix(Trim(msfgTAX.TextMatrix(i, 1)), Trim(msfgTAX.TextMatrix(i, 2))) & Trim(msfgTAX.TextMatrix(i, 3))
                    End If
                    setflags_forfile_edit(False)
                End If
            End If
        Next i

        ' Removes the temporary grid so a later call can add it again under the same name.
        Call frmmain.Controls.Remove(frmmain.Controls("msfgTAX"))
        Exit Sub
ErrorHandler:
        Dim lstrLogMsg As String

        lstrLogMsg = Err.Description & Space(10) & "WriteToTAX_FileFromChromeBrowserExe"
        Call msglog(lstrLogMsg, False, True)
    End Sub
    ''' <summary>
    ''' Returns True only when ReadPDF.exe reports "YES". Every early exit returns False: a blank
    ''' PAN, a year missing or below 16, a year mismatch for the open assessee, a failed copy, or a
    ''' password that cannot be removed. All checks work on a copy in a temp folder, and the
    ''' original is touched only when the file is judged invalid.
    ''' </summary>
    Public Function CheckITRV_PDFfile_InValid(ByVal OrgPDFfilePath As String, ByVal TempPwd As String, ByVal panstr As String, ByVal DOBstr As String, ByVal Namestr As String, Optional ByVal AYstr As String = "") As Boolean
        On Error GoTo ErrorHandler

        Dim FromReadpdf_ITRV_Criteria_Paths As String
        Dim fso As New Scripting.FileSystemObject
        Dim OrgPDFfilename As String
        Dim ItrvPDFfolderpath As String
        Dim ErrFilesFolderPath As String
        Dim TempFilePath As String
        Dim FileProtected As Boolean
        Dim tmpstring() As String
        Dim CheckPanCntValue As Integer
        Dim fileExec As String
        Dim DesFilePath As String
        Dim ReterivePanVal As String = ""
        Dim j As Integer

        CheckITRV_PDFfile_InValid = False

        panstr = Replace(panstr, " ", "")


        If Trim(panstr) = "" Then
            Exit Function
        End If

        ' AYstr is a two-digit year, so "15" or an empty value stops the check.
        If Trim(AYstr) = "" Or Val(AYstr) < 16 Then
            Exit Function
        End If

        ' For the open file's assessee, AYstr must equal characters 3–4 of AssYear. For example,
        ' "2024-25" gives "24".
        If UCase(panstr) = UCase(Replace(UCase(frmmain.txtname(6).Text), " ", "")) Then
            If AYstr <> (Mid(AssYear, 3, 2)) Then
                Exit Function
            End If
        End If

        OrgPDFfilename = fso.GetFileName(OrgPDFfilePath)
        ' The work folder is deleted and recreated on each call, so copies left from earlier runs
        ' cannot be picked up.
        ItrvPDFfolderpath = fso.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path & "\pdfs555"
        If fso.FolderExists(ItrvPDFfolderpath) Then
            deleteFolderNew(ItrvPDFfolderpath, "CheckITRV_PDFfile_Valid")
        End If
        fso.CreateFolder(ItrvPDFfolderpath)
        TempFilePath = ItrvPDFfolderpath & "\4987_" & Format(Now, "dd-MMM-yyyy hh-mm tt") & ".pdf"

        CopyFileNew(OrgPDFfilePath, TempFilePath, True, "CheckITRV_PDFfile_Valid", 0)
        If fso.FileExists(TempFilePath) = False Then
            Exit Function
        End If

        FileProtected = IsPdfPwProtected(TempFilePath)

        ' A protected file with no password cannot be read, so the check gives up. With a
        ' password, the protection is removed in place on the copy.
        If Trim(TempPwd) = "" And FileProtected = True Then
            Exit Function
        ElseIf Trim(TempPwd) <> "" And FileProtected = True Then
            RemovePdfPW(TempFilePath, TempFilePath, TempPwd, False)
        End If

        ' This re-test catches a wrong password, since the copy is still protected after
        ' RemovePdfPW.
        FileProtected = IsPdfPwProtected(TempFilePath)

        If FileProtected = True Then
            deleteFolderNew(ItrvPDFfolderpath, "CheckITRV_PDFfile_Valid")
            msglog("IsPdfPwProted " & FileProtected & Space(10) & "CheckITRV_PDFfile_Valid", False, True)
            Exit Function
        End If

        ReDim tmpstring(10)
        ' Only for the open assessee is an expected PAN taken from the return's data. For any
        ' other PAN, ReterivePanVal stays empty.
        If UCase(panstr) = UCase(Replace(UCase(frmmain.txtname(6).Text), " ", "")) Then
            ReterivePanVal = Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[FORM1GETVALF(@6.30.05.00.00.00IN2)]}E#" & "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?" &
                                                          "[IF([INSTR(1,[FORM1GETVALF(@1.03.03.00.00.00IN17)],+)]>0)?" &
                                                          "[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$X:" &
                                                          "[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?" &
                                                          "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?" &
                                                          "[IF([GETSTR(IO,[FORM1GETVALF(@6.30.05.00.00.00IN20)]IN2)]=O)?" &
                                                          "[GETVALF(!@0.01.00.00.00.00IN9)]:$X]:[IF([INSTR(1,[FORM1GETVALF(@6.30.05.00.00.00IN12)],2)]>0)?[GETVALF(!@0.01.00.00.00.00IN9)]:$X]]:$X]]:[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?" &
                                                          "[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$X:[GETVALF(!@0.01.00.00.00.00IN9)]]:]]:[FORM1GETVALF(@1.00.05.02.00.00IN4)]]"))
            ReterivePanVal = Replace(ReterivePanVal, " ", "")
        End If
        ' PANCountChk is 1 when no expected PAN is known, 2 when it differs from panstr and 3 when
        ' it matches.
        If Trim(ReterivePanVal) = "" Then
            CheckPanCntValue = 1
        ElseIf UCase(Trim(ReterivePanVal)) <> UCase(Trim(panstr)) Then
            CheckPanCntValue = 2

        Else
            CheckPanCntValue = 3
        End If

        ' Parameters form one line of "#Key$Value|" segments, which ReadPDF.exe receives through
        ' the command file.
        FromReadpdf_ITRV_Criteria_Paths = "#WorkOF$ITRVPDF|"
        FromReadpdf_ITRV_Criteria_Paths = FromReadpdf_ITRV_Criteria_Paths & "#PDFFilePath$" & TempFilePath & "|"
        FromReadpdf_ITRV_Criteria_Paths = FromReadpdf_ITRV_Criteria_Paths & "#AssesseePan$" & panstr & "|"
        FromReadpdf_ITRV_Criteria_Paths = FromReadpdf_ITRV_Criteria_Paths & "#PANCountChk$" & CheckPanCntValue & "|"

        FromReadpdf_ITRV_Criteria_Paths = FromReadpdf_ITRV_Criteria_Paths & "#SARALTDSTXTHWND$" & frmmain.txtname(10).Handle.ToInt32() & "|"
        FromReadpdf_ITRV_Criteria_Paths = FromReadpdf_ITRV_Criteria_Paths & "#PrdctNameForFAQ$" & CommandForFAQ & "|"
        ' The user data path is sent relative to curdir1; the prefix is removed without regard to
        ' case.
        FromReadpdf_ITRV_Criteria_Paths = FromReadpdf_ITRV_Criteria_Paths & "#userdata$" & Replace(CurUserAPPpath, curdir1, "", , , CompareMethod.Text) & "|"


        fileExec = curdir1 & "\SupportPrg\ReadPDF\ReadPDF.exe"
        tmpstring(1) = FromReadpdf_ITRV_Criteria_Paths
        ' The parameter line is in element 1 of tmpstring and is written in "W" mode, replacing
        ' any earlier command file.
        FileReadWrite(curdir1 & "\DownldMailCmdLn.txt", False, 10, "", "W", tmpstring, "", Nothing, 0, "", False, False, "CheckITRV_PDFfile_InValid", False, Nothing)

        ' Cleared before the launch so an answer left from a previous check is not mistaken for
        ' this one.
        frmmain.FromReadpdf_isInvalidValidPDF = ""
        Call ShellExecute(frmmain.Handle.ToInt32(), "open", fileExec, curdir1 & "\DownldMailCmdLn.txt", "", 1)

        ' Waits at most 100 × 100 ms, about ten seconds. It stops early once an answer appears or
        ' ReadPDF.exe is no longer running. DoEvents keeps frmmain processing messages during the
        ' wait.
        For j = 0 To 99
            Application.DoEvents() 'to avoid crashing
            Call Sleep(100)
            If Trim(frmmain.FromReadpdf_isInvalidValidPDF) <> "" Then Exit For
            If Not IsExeRunning("ReadPDF.exe", curdir1 & "\SupportPrg\ReadPDF", 0, 0, False, False) Then Exit For
        Next
        ' Any other answer, including none after a timeout, leaves the result False.
        If UCase(Trim(frmmain.FromReadpdf_isInvalidValidPDF)) = "YES" Then
            CheckITRV_PDFfile_InValid = True

            ErrFilesFolderPath = data_folder_path & "\FormV\ErrorFiles"
            If fso.FolderExists(ErrFilesFolderPath) = False Then
                fso.CreateFolder(ErrFilesFolderPath)
            End If
            DesFilePath = ErrFilesFolderPath & "\Error_" & Replace(OrgPDFfilename, ".pdf", "", , , CompareMethod.Text) & "_" & Format(Now, "dd-MMM-yyyy hh-mm tt") & ".pdf"
            ' A file already under data_folder_path\FormV is moved into ErrorFiles; a file from
            ' anywhere else is only copied, so the caller's file stays in place.
            If InStr(1, OrgPDFfilePath, data_folder_path & "\FormV\", vbTextCompare) = 1 Then
                MoveFileNew(OrgPDFfilePath, DesFilePath, "CheckITRV_PDFfile_Valid")
            Else
                CopyFileNew(OrgPDFfilePath, DesFilePath, True, "CheckITRV_PDFfile_Valid", 0)
            End If

            ' The PAN, name, DOB and saved path are passed through AsciiEncrypt before they are
            ' logged.
            Call SpecialErrorMsgLog("ITRV PDF file is invalid", "CheckITRV_PDFfile_Valid", AsciiEncrypt("Details = " & panstr & " , " & Namestr & " , " & DOBstr & " , " & DesFilePath, 0, "CheckITRV_PDFfile_InValid"), Nothing, True, True, False, False, -1)
            Call MsgWelrezo("1579", "", "", "")
        End If
        ' On the normal path the answer is reset and the temp folder deleted; the error handler
        ' also deletes the folder.
        frmmain.FromReadpdf_isInvalidValidPDF = ""
        deleteFolderNew(ItrvPDFfolderpath, "CheckITRV_PDFfile_Valid")
        fso = Nothing
        Exit Function
ErrorHandler:
        deleteFolderNew(ItrvPDFfolderpath, "CheckITRV_PDFfile_Valid")
        Dim lstrLogMsg As String
        lstrLogMsg = Err.Description & Space(10) & "CheckITRV_PDFfile_Valid"
        Call msglog(lstrLogMsg, False, True)

        Exit Function
    End Function

    ''' <summary>
    ''' Closes frmfbt if it is active, maps GSTcase to a sub-window form number and opens it with
    ''' menu_sw_save. It returns True on success, when a month is blocked and a message is shown,
    ''' and when the annual return is blocked. It returns False, resetting the sub-window globals,
    ''' when menu_sw_save fails. An unrecognised case passes an empty form number.
    ''' </summary>
    Public Function OpenGST_SubWindow(ByVal GSTcase As String, Optional ByVal WhichMnth As Byte = 0, Optional ByRef FrmNextBtn As Boolean = False) As Boolean
        On Error GoTo ErrorHandler
        Dim tmp_form_no As String
        Dim TmpStr1 As String
        Dim DD As String
        Dim Qtr As String
        Dim QtrEndmonth As String
        Dim BeginOfYear As String
        Dim CurDate As String
        Dim MonthVal As Integer
        Dim mass_web_get_import_temp As Byte

        tmp_form_no = ""
        TmpStr1 = ""
        OpenGST_SubWindow = True

        ' mass_web_get_import is saved before frmfbt is closed and written back afterwards, so
        ' closing the form does not lose it. Avoidformloadforvarref is raised only around these
        ' two accesses.
        Avoidformloadforvarref = 1
        mass_web_get_import_temp = frmfbt.mass_web_get_import
        Avoidformloadforvarref = 0

        If UCase(CurActiveForm) = "FRMFBT" Then
            If IsFormLoaded("frmfbt", "") Then
                If frmfbt.msfg_fbt.Visible Then
                    ' When msfg_fbt is visible, the exit handler runs twice. If CurActiveForm
                    ' still reads FRMFBT afterwards, that is logged.
                    frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                End If
                frmfbt.Picexit_Click(Nothing, New System.EventArgs())
                If UCase(Trim(CurActiveForm)) = "FRMFBT" Then
                    Call SpecialErrorMsgLog("FRMFBT not closed properly", "OpenGST_SubWindow1", "", Nothing, True, False, False, False, -1)
                End If
            End If
        End If

        Avoidformloadforvarref = 1
        frmfbt.mass_web_get_import = mass_web_get_import_temp
        Avoidformloadforvarref = 0

        Select Case UCase(GSTcase)
            Case "GST_MONTH"
                ' The month is padded to two digits; for example, 3 becomes "03".
                If Len(Trim("" & WhichMnth)) = 1 Then
                    Qtr = "0" & Trim("" & WhichMnth)
                Else
                    Qtr = "" & WhichMnth
                End If
                ' Block_GST_Months holds two comma-separated values. The part after the comma is
                ' used for quarterly filers (ApprChk = 1), and the part before it otherwise, or
                ' the whole value when there is no comma.
                QtrEndmonth = GetGlobalConstantValue("Block_GST_Months", "")
                Dim ApprChk As Byte

                If UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_QUATER_IDENTITY", "")))) = "QUATERLY" Then
                    ApprChk = 1

                End If
                ' A checked ChkArray(9) with ay_First_part of 2020 or earlier is also treated as
                ' quarterly.
                If frmmain.ChkArray(9).CheckState = System.Windows.Forms.CheckState.Checked And ay_First_part <= 2020 Then
                    ApprChk = 1
                End If
                If ApprChk = 1 Then


                    If InStr(1, QtrEndmonth, ",") > 0 Then
                        TmpStr1 = Mid(QtrEndmonth, InStr(1, QtrEndmonth, ",") + 1)
                    End If
                Else
                    If InStr(1, QtrEndmonth, ",") > 0 Then
                        TmpStr1 = Mid(QtrEndmonth, 1, InStr(1, QtrEndmonth, ",") - 1)
                    Else
                        TmpStr1 = QtrEndmonth
                    End If
                End If

                If Trim(TmpStr1) <> "" Then
                    BeginOfYear = datevalidity("01/" & TmpStr1, 0, 0)
                    ' Months 1–3 take their year from AssYear starting at character 6; months 4–12
                    ' use ay_First_part.
                    If Qtr < 4 Then
                        CurDate = datevalidity("01" & "/" & Qtr & "/" & Mid(AssYear, 6), 0, 0)
                    Else
                        CurDate = datevalidity("01" & "/" & Qtr & "/" & ay_First_part, 0, 0)
                    End If

                    ' A month on or after the block start is not opened as asked. From the Next
                    ' button, with the block starting on or after 1 April of ay_First_part, it is
                    ' redirected to an earlier month. Otherwise message 1607 (or 1984 from Next)
                    ' is shown and the function returns True without opening anything.
                    If CDate(CurDate) >= CDate(BeginOfYear) Then
                        DD = datevalidity("01/04/" & ay_First_part, 0, 0)
                        If FrmNextBtn = True And CDate(BeginOfYear) >= CDate(DD) Then
                            MonthVal = Month(CDate(BeginOfYear))
                            ' A block starting in April leaves no earlier month in the year to
                            ' move to.
                            If MonthVal = 4 Then

                                Call MsgWelrezo("1984", "", "", "")
                                OpenGST_SubWindow = True
                                Exit Function
                            Else
                                ' Quarterly filers always go to "06". Otherwise month 3 goes to
                                ' "04", and other months go to the month before the block start.
                                ' For example, a block starting 01/08 sends Next to 7, which
                                ' becomes form "9.80.07.00.00.00".
                                If Val(Qtr) = 3 Then
                                    If ApprChk = 1 Then
                                        Qtr = "06"
                                    Else
                                        Qtr = "04"

                                    End If

                                Else
                                    If ApprChk = 1 Then
                                        Qtr = "06"
                                    Else
                                        If MonthVal = 1 Then
                                            Qtr = xlFilterNoFill
                                        Else
                                            Qtr = MonthVal - 1
                                        End If
                                    End If

                                End If

                            End If

                        Else
                            If FrmNextBtn = True Then
                                Call MsgWelrezo("1984", "", "", "")
                            Else
                                Call MsgWelrezo("1607", "", "", "")
                            End If
                            OpenGST_SubWindow = True
                            Exit Function
                        End If
                    End If
                End If

                If Len(Trim(Qtr)) = 1 Then
                    Qtr = "0" & Trim(Qtr)
                End If
                ' Monthly forms are numbered "9.80.MM.00.00.00"; for example, month 5 gives
                ' "9.80.05.00.00.00".
                tmp_form_no = Replace("9.80.$M$.00.00.00", "$M$", Qtr)

            Case "GST_HSN"
                tmp_form_no = "9.90.15.00.00.00"
            Case "GST_CLIENTINFO"
                tmp_form_no = "9.90.10.00.00.00"
            Case "GST_OTHERINFO"
                tmp_form_no = "9.90.20.00.00.00"
            Case "GST_SUPPLIERINFO"
                tmp_form_no = "9.90.25.00.00.00"
            Case "GST_ANNUALRETURN"
                ' A blocked annual return exits with the True set at the start, without opening
                ' the window.
                If Gstr9_Blck_Proc() Then Exit Function
                tmp_form_no = "9.90.35.00.00.00"
            Case "GST_SUPPLIER_TAXABLE"
                tmp_form_no = "9.90.40.00.00.00"
            Case "GST_MAPPING"
                tmp_form_no = "9.90.45.00.00.00"
                ' IsTallyImport tells the mapping windows which import applies (1, 2 or 3). It is
                ' reset to 0 once menu_sw_save returns.
                IsTallyImport = 1
            Case "GST_MAPPING_PURCHASE_2A"
                tmp_form_no = "9.90.50.00.00.00"
                IsTallyImport = 2
            Case "GST_MAPPING_PURCHASE_2B"
                tmp_form_no = "9.90.50.00.00.00"
                IsTallyImport = 3
        End Select

        ' On failure, special_sw_name, totalsubwindowcolumns and specialFBT_flag go back to their
        ' defaults of "", 5 and 0.
        If menu_sw_save(tmp_form_no, Nothing, True, True) = False Then
            special_sw_name = ""
            totalsubwindowcolumns = 5
            specialFBT_flag = 0
            OpenGST_SubWindow = False
        Else
            OpenGST_SubWindow = True
        End If
        IsTallyImport = 0
        Exit Function
ErrorHandler:
        ' After an error the function returns whatever result was already assigned, which is True
        ' unless menu_sw_save had failed.
        qrmp_del_allsubtable = ""
        Dim lstrLogMsg As String
        lstrLogMsg = Err.Description & Space(10) & "OpenGST_SubWindow"
        Call msglog(lstrLogMsg, False, True)
    End Function
End Module
