' Support routines for GST e-filing and online income-tax forms. Some build a "$TAG%value$TAG%"
' command string and hand it to LoginToIT_Chrom to run a browser session. The GST summary download
' first checks for a PDF already on disk before starting that session. After a return is filed,
' Add_To_GST_Efiling_Mis records it in a per-year MIS table, creating the table on first use.
' Other helpers clean up the software-open lock, search the GST grid, and map setting names to
' GST-specific variants.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Imaging
Imports System.Security.Permissions
Imports Microsoft.VisualBasic.PowerPacks
Imports wingridCAERPV1
Imports System.Net.Mail
Imports Scripting

Partial Module modFunction4

    ''' <summary>
    ''' Opens an existing summary PDF for the given return tag, or starts a browser download of it.
    ''' The file path is the data folder, then "E-returns", the year box text, "downloaded", the
    ''' GSTIN, the month or annual label, the tag, and finally "Summary\&lt;TAG&gt;_SUMMARY.pdf".
    ''' </summary>
    Sub gst_summary_download_spl(ByVal GSTRtag As String)
        On Error GoTo EXITPROC
        Dim cmdstr As String
        Dim fs As New Scripting.FileSystemObject
        Dim fullpath, gstin As String
        ' When grid cell (7,24) reads GSTIN, the GSTIN is evaluated from a grid formula and its
        ' spaces are removed. Otherwise the name box indexed by xlFilterNoFill supplies it.
        If UCase(Trim(frmmain.msfg1.TextMatrix(7, 24))) = ("GSTIN") Then
            gstin = Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", "")
        Else
            gstin = frmmain.txtname(xlFilterNoFill).Text
        End If
        fullpath = Trim(GSTdata_folder_path) & "\E-returns\" + Trim(frmmain.txtname(2).Text) & "\downloaded\" & gstin & "\" & gst_get_monthname_or_annual() & "\" & UCase(Trim(GSTRtag)) & "\Summary\" & UCase(Trim(GSTRtag)) & "_SUMMARY.pdf"
        Dim achoice As Byte
        If fs.FileExists(fullpath) Then
            ' Yes opens the file already on disk and Cancel exits. Any other answer falls through
            ' and downloads the PDF again, replacing the local copy.
            achoice = MsgWelrezo("2057", "FORM", Replace(UCase(Trim(GSTRtag)), "GSTR", ""), "")
            If achoice = vbYes Then
                CheckAndShellExecute(frmmain, "Open", fullpath, "", "", 1, True, 0)
                fs = Nothing
                Exit Sub
            ElseIf achoice = vbCancel Then
                fs = Nothing
                Exit Sub
            End If
        End If
        ' Each value is wrapped in a matching pair of $NAME% markers so the receiving process can
        ' find it. The basic details from GST_GetBasicDetailsForCmdLine are appended at the end.
        cmdstr = "$GSTFORMNAME%" & UCase(Trim(GSTRtag)) & "$GSTFORMNAME%$GSTDP%" & GSTdata_folder_path & "$GSTDP%$Fyear%" & frmmain.txtname(2).Text & "$Fyear%" & GST_GetBasicDetailsForCmdLine(False, False) & ""
        Call LoginToIT_Chrom(UCase(Trim(GSTRtag)) & "_SUMMARY", cmdstr, True, False, "", False, "", False)
        fs = Nothing
        Exit Sub
EXITPROC:
        Dim tempmsg As String
        tempmsg = Err.Description & Space(10) & "gst_summary_download_spl"
        msglog(tempmsg, False, True)
    End Sub

    ''' <summary>
    ''' Inserts one filing record per GSTIN, form and month into the MIS table for the current year.
    ''' If a matching row already exists, it adds nothing.
    ''' </summary>
    Sub Add_To_GST_Efiling_Mis(ByVal Form As String, ByVal returnType As String, ByVal acknumber As String, ByVal upload_method As String)
        On Error GoTo Errorhandler
        Dim fields, values, Query As String
        Dim rs1 As New Recordset
        Dim GSTIN As String
        Dim mstr, legalname As String
        Dim Return_month, return_period As String
        Dim skiperror As Boolean
        Dim tablename As String
        ' The table name uses characters 3-4 of AssYear and everything from character 8 onward.
        ' For example, "2030-2031" gives "Efiling3031".
        tablename = "Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8)
        legalname = frmmain.txtname(xlFilterNoFill).Text
        mstr = frmmain.Label1(28).Text
        GSTIN = frmmain.txtname(11).Text

        Return_month = gst_get_monthname_or_annual()
        ' For period labels that contain a dash, only the text after the first dash is kept. That
        ' text is converted with month_in_word, so the stored month matches the lookup key.
        If InStr(1, Return_month, "-", CompareMethod.Binary) > 0 Then
            Return_month = Mid(Return_month, InStr(1, Return_month, "-", CompareMethod.Binary) + 1)
            Return_month = month_in_word(Return_month, 1)
        End If

        ' The key is GSTIN, form and month. Every value is quoted with its single quotes doubled,
        ' which keeps embedded apostrophes inside the SQL literal.
        Query = " where GSTIN='" + Replace(GSTIN, "'", "''") + "'" + " and form_name='" + Replace(Form, "'", "''") + "'" + " and month='" + Replace(Return_month, "'", "''") + "'"
        If UCase(Trim(Form)) = "GSTR3B" Then
            return_period = "Monthly"
        ElseIf UCase(Trim(Form)) = "GSTR1" Then
            return_period = get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("GST_RET_PERIODICITY", ""))
        Else
            return_period = get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("GST_RET_PERIOD_OTHERS", ""))
        End If

        rs1.Open("select * from " + tablename + Query, ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        If rs1.EOF Then
            ' From ay_First_part 2022 onward, the table also has a FilingMethod column. Earlier
            ' years insert the same values without upload_method.
            If ay_First_part >= 2022 Then
                fields = "[legalname],[taxpayer_type],[GSTIN],[month],[form_name],[returnType],[ReturnPeriod],[filingDate],[ackNo],[Date_time],[FilingMethod]"
                values = "'" + Replace(legalname, "'", "''") + "','" + Replace(mstr, "'", "''") + "','" + Replace(GSTIN, "'", "''") + "','" + Replace(Return_month, "'", "''") + "','" + Replace(Form, "'", "''") + "','" & Replace(returnType, "'", "''") & "','" & Replace(return_period, "'", "''") & "','" & Format(Today, FullDateFormat) & "','" & Replace(acknumber, "'", "''") & "','" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "','" & Replace(upload_method, "'", "''") & "'"

            Else
                fields = "[legalname],[taxpayer_type],[GSTIN],[month],[form_name],[returnType],[ReturnPeriod],[filingDate],[ackNo],[Date_time]"
                values = "'" + Replace(legalname, "'", "''") + "','" + Replace(mstr, "'", "''") + "','" + Replace(GSTIN, "'", "''") + "','" + Replace(Return_month, "'", "''") + "','" + Replace(Form, "'", "''") + "','" & Replace(returnType, "'", "''") & "','" & Replace(return_period, "'", "''") & "','" & Format(Today, FullDateFormat) & "','" & Replace(acknumber, "'", "''") & "','" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "'"

            End If

            ConCommonMIS.Execute("INSERT INTO [" + tablename + "](" + fields + ")" + "values(" + values + ")")
            ' The update log is written only when bit 1 of DatabaseType is clear. The same
            ' condition applies after the table is created.
            If ((DatabaseType And 1) = 1) = False Then
                Call SaveMisUpdationINUpdationLog(tablename, Trim(acknumber) & "|" & Trim(GSTIN), "ADDNEW", "", False, False)
            End If
        End If
        close_recordsetcommon(rs1, 0, 0, True)
        Exit Sub
Errorhandler:
        Dim tempstr As String
        ' This branch handles only the listed error number, and only on the first attempt. The
        ' description must also match one of the missing-table messages; the "INVALID OBJECT NAME"
        ' text counts only when bit 1 of DatabaseType is set.
        If Err.Number = -2147217865 And skiperror = False Then
            If (InStr(1, Err.Description, "The Microsoft Jet database engine cannot find the input table or query") > 0) Or (InStr(1, Err.Description, "Make sure it exists and that its name is spelled correctly.") > 0) Or (InStr(1, Err.Description, "Could not find output table") > 0) Or (InStr(1, UCase(Err.Description), "INVALID OBJECT NAME", CompareMethod.Text) > 0 And ((DatabaseType And 1) = 1) = True) Then
                ' The table is created, then the connection is closed and reopened so it can see
                ' the new table. Resume then re-runs the statement that failed.
                Call createFilesForEfilingProcessingStatusCheck(Miscdb_Folder_Path & "\" & ConCommonMIS.ConnectionString, "efilingGST", tablename, AssYear)
                ConCommonMIS.Close()
                ConCommonMIS.Open()
                If ((DatabaseType And 1) = 1) = False Then
                    Call SaveMisUpdationINUpdationLog(tablename, "", "CreateEfilingTable", "", False, False)
                End If
                ' The flag stops a second missing-table error from looping back into table
                ' creation. A second error is logged instead.
                skiperror = True
                Resume
            Else
                tempstr = Err.Description & Space(10) & "Add_To_GST_Efiling_Mis"
                msglog(tempstr, False, True)
            End If
        Else
            tempstr = Err.Description & Space(10) & "Add_To_GST_Efiling_Mis"
            msglog(tempstr, False, True)
        End If
        close_recordsetcommon(rs1, 0, 0, True)

    End Sub

    ''' <summary>
    ''' Scans upward from subwindowrow toward row 0. At the first row whose stopidcolnum cell
    ''' contains stopidentification, it returns whether that row's colnum cell contains
    ''' identification. Both matches ignore case.
    ''' </summary>
    Function findidentification_fromgstgrouprow(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal subwindowrow As Integer, ByVal identification As String, Optional ByVal colnum As Integer = 27, Optional ByVal stopidentification As String = "$%DATFILE$%", Optional ByVal stopidcolnum As Integer = 27) As Boolean
        On Error GoTo Errorhandler
        Dim i As Integer = 0
        For i = subwindowrow To 0 Step -1
            If InStr(1, msfg.TextMatrix(i, stopidcolnum), stopidentification, CompareMethod.Text) > 0 Then
                If InStr(1, msfg.TextMatrix(i, colnum), identification, CompareMethod.Text) > 0 Then
                    Return True
                Else
                    ' Only the nearest marker row is tested, and a mismatch there ends the search.
                    ' The function returns False when no marker row is found or when an error
                    ' occurs.
                    Exit For
                End If
            End If
        Next
        Exit Function
Errorhandler:
        Dim tempmsg As String
        tempmsg = Err.Description & Space(10) & "findidentification_fromgstgrouprow"
        msglog(tempmsg, False, True)
    End Function
    ''' <summary>
    ''' Releases the software-open lock file and deletes the open-count folder for this session.
    ''' Resetting the handle to zero makes later calls return at once.
    ''' </summary>
    Sub CloseSoftwareOpenCount()
        On Error GoTo EXITPROC
        Dim foldername, taxpayer_id, cntrowfolder As String
        Dim fs As New Scripting.FileSystemObject
        If ifreeSWOPENLockfile = 0 Then Exit Sub
        FileClose(ifreeSWOPENLockfile)
        ifreeSWOPENLockfile = 0
        foldername = GetFolderName(Miscdb_Folder_Path)
        ' Any "_#" suffix is removed from the MIS folder name before the session id is appended.
        ' The result is the same folder name for every variant of that folder.
        If InStr(1, foldername, "_#", CompareMethod.Binary) > 0 Then foldername = Mid(foldername, 1, InStr(1, foldername, "_#", CompareMethod.Binary) - 1)
        taxpayer_id = TerminalServerSessionId(False)
        foldername = foldername & "_" & taxpayer_id
        cntrowfolder = curdir1 + "\SWopenCount\" & (foldername) & ""
        'now delete the taxpayer folder
        On Error Resume Next
        fs.DeleteFolder(cntrowfolder, True)
        On Error GoTo EXITPROC
        Exit Sub
EXITPROC:
        Dim tempmsg As String
        tempmsg = Err.Description & Space(10) & "CloseSoftwareOpenCount"
        msglog(tempmsg, False, True)
    End Sub
    Sub form10eonline()
        On Error GoTo EXITPROC
        Dim cmdstr As String = ""
        Call PrepareCmndlneFormsLable(cmdstr)
        ' The AY token joins the first five characters of AssYear with characters 8-9. For
        ' example, "2030-2031" becomes "2030-31".
        Call LoginToIT_Chrom("ONLINE_OTHER_FORMS_10E", cmdstr & "$AY%" & Mid(AssYear, 1, 5) & Mid(AssYear, 8, 2) & "$AY%", False, False, "", False, "", False)
        FORMGSTR3B_Ereturn = ""
        Exit Sub
EXITPROC:
        Dim tempmsg As String
        tempmsg = Err.Description & Space(10) & "form10eonline"
        msglog(tempmsg, False, True)
    End Sub

    Sub form67online()
        On Error GoTo EXITPROC
        Dim cmdstr As String = ""
        ' The command string is prepared only from ay_First_part 2021 onward. For earlier years,
        ' only the AY token is sent.
        If ay_First_part >= 2021 Then
            Call PrepareCmndlneFormsLable(cmdstr)
            ' When the formula evaluates to YES, a message is shown and the browser session is not
            ' started.
            If UCase(Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(CHK,[MSGETVALF(Relief90Ato91,@1.08.00.00.00.00IN20)]IN3)]=Y)?[IF([MSGETVALF(Relief90Ato91,@1.03.00.00.00.00IN35)]>0)?YES:]:YES]"))) = "YES" Then
                MsgWelrezo("2234", "", "", "")
                Exit Sub
            End If
        End If
        ' The browser session starts only when ChromeVersionValid passes. FORMGSTR3B_Ereturn is
        ' cleared in both cases.
        If ChromeVersionValid(1, False, False, False, "", False, False, False) Then
            Call LoginToIT_Chrom("ONLINE_OTHER_FORMS_67", cmdstr & "$AY%" & Mid(AssYear, 1, 5) & Mid(AssYear, 8, 2) & "$AY%", False, False, "", False, "", False)
        End If
        FORMGSTR3B_Ereturn = ""
        Exit Sub
EXITPROC:
        Dim tempmsg As String
        tempmsg = Err.Description & Space(10) & "form67online"
        msglog(tempmsg, False, True)
    End Sub
    ''' <summary>
    ''' Maps a setting name to a file path or name, appending "GST" when GST_Software is 1. Names
    ''' that match no branch return an empty string.
    ''' </summary>
    Function GST_dorlavan_Variables(ByVal argument As String) As String  '' for Reading Variables From OtherData file
        GST_dorlavan_Variables = ""
        On Error GoTo EXITPROC
        If argument = "SQLRecreation" Or argument = "dpBatch" Or argument = "ConRecMisLock" Then
            If GST_Software = 1 Then
                argument = argument + "GST"
            End If
            ' SQLRecreation, dpBatch and ConRecMisLock map to a text file under the OtherData
            ' folder. For example, dpBatch maps to "\OtherData\dpBatchGST.txt" when GST_Software
            ' is 1.
            Return "\OtherData\" + argument + ".txt"


        ElseIf argument = "RecreateMISList" Then

            If GST_Software = 1 Then
                argument = argument + "GST"
            End If
            Return "\" + argument + ".txt"


        ElseIf argument = "SQL_DBNAME" Or UCase(Trim(argument)) = "EFILING" Then

            If GST_Software = 1 Then
                argument = argument + "GST"
            End If
            Return argument

        End If
        Exit Function
EXITPROC:
        GST_dorlavan_Variables = ""
        Dim tempmsg As String
        tempmsg = Err.Description & Space(10) & "GST_dorlavan_Variables"
        msglog(tempmsg, False, True)
        Exit Function

    End Function

    Function defeault_ay_current_product() As String
        On Error GoTo EXITPROC

        ' Because Option Strict is off, False compares as 0 here. GST_Software 0 therefore selects
        ' the first year string, and any other value selects the second.
        If GST_Software = False Then
            defeault_ay_current_product = "2024-2025"
        Else
            defeault_ay_current_product = "2023-2024"
        End If
        Exit Function
EXITPROC:
        Dim tempmsg As String
        tempmsg = Err.Description & Space(10) & "defeault_ay_current_product"
        msglog(tempmsg, False, True)

    End Function


End Module
