' Handles an incoming DDE argument string for AIS/TIS downloads and keeps small lookups and
' history for the main grid. The download path runs only if the PAN and assessment year in the
' string match the open file and no other form is busy. It then records any reference id, copies
' the downloaded file under a new name, and either decrypts JSON or removes the PDF password and
' opens the PDF. Finally it clears the stored reference id and prepends a history entry. Reference
' ids live in frmmain.msfg1 cell (9,1) and the history in cell (9,5), and each change to these
' cells is followed by setflags_forfile_edit(False).
Imports Microsoft.VisualBasic.Compatibility

Partial Module modFunction4
    Sub loadjsondataDict(ByRef msfgjson As winhidegrid)

        'Desc: to load data to json
        'Date: 02-07-2013

        On Error GoTo err_handler
        Dim I As Integer
        Dim chk_str As String
        With msfgjson

            ' The dictionary is rebuilt from scratch on each call, so stale keys from an earlier
            ' load never survive.
            jsdt = New Dictionary(Of String, Integer)

            ' Keys are the upper-cased, trimmed column 0 text with every "{" removed, mapped to
            ' the row index. A duplicate key makes Add raise, which jumps to the handler and
            ' leaves the rows before it loaded.
            For I = 0 To .Rows - 1
                chk_str = UCase(Trim(.TextMatrix(I, 0)))
                If chk_str <> "" Then
                    chk_str = Replace(chk_str, "{", "")
                    jsdt.Add(chk_str, I)
                End If
            Next
        End With
        Exit Sub
err_handler:
        msglog(Err.Description & Space(10) & "loadjsondatagstDict", False, True)
    End Sub
    Public Function setleftpos(ByVal btncntrl As ToolStrip, ByVal btnnum As Integer) As Integer

        On Error GoTo err_handler
        Dim lpos As Integer
        Dim I As Integer
        ' Sums the widths of the visible items before index btnnum, skipping hidden ones. For
        ' example, widths 30 (visible), 40 (hidden) and 50 (visible) with btnnum 3 give 80, and a
        ' btnnum of 0 or less gives 0.
        For I = btnnum - 1 To 0 Step -1
            If btncntrl.Items.Item(I).Visible Then
                lpos = btncntrl.Items.Item(I).Width + lpos
            End If
        Next
        Return lpos
' Success returns above, so this is reached only on error, such as an index past the item count,
' and the function then returns the Integer default 0.
err_handler:
        msglog(Err.Description & Space(10) & "setleftpos", False, True)

    End Function

    Sub ais_dde_event(ByVal DDEstring As String)

        'Desc: AIS PDF (SOM)
        'Date: 07-09-2013
        Dim FSO As Scripting.FileSystemObject
        Dim PDFname As String, Newpdfname As String, fp As String, FullPDFName As String
        Dim loop_pdf_count As Integer
        Dim latest_json_filepath As String
        Dim decry_cnt As Integer
        Dim decry_yes_as_default As Boolean
        Dim decry_msg_done_before As String
        Try
            loop_pdf_count = 0
            latest_json_filepath = ""
            decry_msg_done_before = ""
            decry_yes_as_default = False
            '21-nov-2014 1st check AIS_PDF flag is YES or not to 
            FSO = New Scripting.FileSystemObjectClass
            ' Nothing happens unless the AIS_PDF argument is YES.
            If UCase(Trim(getArgColVal("AIS_PDF", DDEstring))) = "YES" Then
                'pan no of login and pan sent in downlaod call are same
                If Trim(UCase(getArgColVal("PAN", DDEstring))) = Trim(UCase(Replace(frmmain.txtname.Item(6).Text, " ", ""))) And Trim(UCase(getArgColVal("ASSYEAR", DDEstring))) = AssYear Then
                    ' Aborts with message 3016 if the main window cannot take focus, another form
                    ' is active, or Frmsal1 is open.
                    If Not MDIItax.CanFocus OrElse Trim(CurActiveForm) <> "" OrElse IsFormLoaded("Frmsal1", "") Then
                        MsgWelrezo("3016", "FormID", "AIS", "")
                        Exit Sub
                    End If
                    FullPDFName = getArgColVal("AIS_PDFFILENAME", DDEstring)
                    '19-june-2015 save reference number for AIS and TIS
                    If UCase(Trim(getArgColVal("AIS_SAVEREFERENCEID_SELFASSESMNT_TAX", DDEstring))) = "YES" Then
                        If Trim(UCase(getArgColVal("AIS_OR_TIS", DDEstring))) = "AIS_SELFASSESMNT_TAX" Then
                            ' The stored value is REFERENCEID^AIS_DOWNLOAD_DATETIME, with
                            ' ^REFERENCE_ID_FY appended only when that FY value is non-empty.
                            If Trim(getArgColVal("REFERENCE_ID_FY", DDEstring)) <> "" Then
                                'set reference id and ttl requeset time
                                frmmain.msfg1.set_TextMatrix(9, 1, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(9, 1), "#AIS_SELFASSESMNTTAX_REFID$", "|", "", True, getArgColVal("REFERENCEID", DDEstring) & "^" & getArgColVal("AIS_DOWNLOAD_DATETIME", DDEstring) & "^" & getArgColVal("REFERENCE_ID_FY", DDEstring)))
                            Else
                                'Reference_Id fcv not save
                                frmmain.msfg1.set_TextMatrix(9, 1, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(9, 1), "#AIS_SELFASSESMNTTAX_REFID$", "|", "", True, getArgColVal("REFERENCEID", DDEstring) & "^" & getArgColVal("AIS_DOWNLOAD_DATETIME", DDEstring)))
                            End If
                            setflags_forfile_edit(False)
                        End If
                    End If
                    If Trim(FullPDFName) <> "" Then
                        ' This base name without extension is kept only when no branch below
                        ' renames it, and every branch below does.
                        Newpdfname = FSO.GetBaseName(FullPDFName)
                        '21-nov-2014 2nd rename the paylod file 
                        If UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) = "AISPDF" Then
                            ' Names follow PAN-<ay_First_part>_<AIS|TIS>_<timestamp>. AISPDF gives
                            ' an AIS .pdf, the three JSON kinds give an AIS .json, and any other
                            ' value gives a TIS .pdf.
                            Newpdfname = Trim(UCase(getArgColVal("PAN", DDEstring))) & "-" & ay_First_part & "_AIS_" & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".pdf"
                        Else
                            If UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) <> "AISEXCEL" AndAlso UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) <> "AIS_ADVANCE_TAX" Then
                                If UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) <> "AIS_SELFASSESMNT_TAX" Then
                                    Newpdfname = Trim(UCase(getArgColVal("PAN", DDEstring))) & "-" & ay_First_part & "_TIS_" & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".pdf"
                                Else
                                    Newpdfname = Trim(UCase(getArgColVal("PAN", DDEstring))) & "-" & ay_First_part & "_AIS_" & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".json"
                                End If
                            Else
                                Newpdfname = Trim(UCase(getArgColVal("PAN", DDEstring))) & "-" & ay_First_part & "_AIS_" & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".json"
                            End If
                        End If
                        '21-nov-2014 3rd check Misc path and copy new pdf to misc path
                        If UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) <> "AISEXCEL" AndAlso UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) <> "AIS_ADVANCE_TAX" _
                            AndAlso UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) <> "AIS_SELFASSESMNT_TAX" Then
                            ' PDF kinds go to special folder 0 because they are opened for the
                            ' user, while the JSON kinds go to the misc data folder.
                            fp = fGetSpecialFolder(0, frmmain) & "\" & Newpdfname
                        Else
                            fp = Miscdb_Folder_Path & "\" & Newpdfname
                        End If
                        '01-dec-2014 file copy function with retry
                        If CopyFileNew(FullPDFName, fp, True, "DDEeventexecute", 5) Then
                            If FSO.FileExists(fp) Then
                                '21-nov-2014 4th decrypt
                                PDFname = Trim(LCase(getArgColVal("PAN", DDEstring))) & get_required_format(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("DOBFormula", "")) & ",ddmmyyyy)")
                                If UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) = "AIS_SELFASSESMNT_TAX" Then
                                    If Trim(getArgColVal("AIS_PDFFILENAME_LATESTFY", DDEstring)) <> "" Then
                                        ' The latest-FY file gets its own copy with a _LATESTFY
                                        ' suffix. This path is blanked whenever copying fails,
                                        ' which drops the code back to the single-file decrypt.
                                        latest_json_filepath = Miscdb_Folder_Path & "\" & Trim(UCase(getArgColVal("PAN", DDEstring))) & "-" & ay_First_part & "_AIS_" & VB6.Format(Now, "dd-mmm-yyyy hh.mm.ss AMPM") & "_LATESTFY.json"
                                        If CopyFileNew(Trim(getArgColVal("AIS_PDFFILENAME_LATESTFY", DDEstring)), latest_json_filepath, True, "DDEeventexecute", 5) Then
                                            If FSO.FileExists(latest_json_filepath) = False Then
                                                latest_json_filepath = ""
                                            End If
                                        Else
                                            latest_json_filepath = ""
                                        End If
                                    End If
                                End If
                                If UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) = "AISEXCEL" OrElse UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) = "AIS_ADVANCE_TAX" Then
                                    proc_stack = proc_stack & ">et"
                                    ' The temporary copy is deleted right after decrypting, so
                                    ' only the decrypted output is left behind.
                                    decrypt_ais_json_NEW(FullPDFName, PDFname, fp, False, UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))), 0, False, "")
                                    DeleteFileNew(fp, "DDEeventExcecute", "")
                                ElseIf UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) = "AIS_SELFASSESMNT_TAX" Then
                                    If Trim(latest_json_filepath) = "" Then
                                        decrypt_ais_json_NEW(FullPDFName, PDFname, fp, False, UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))), 0, False, "")
                                        DeleteFileNew(fp, "DDEeventExcecute", "")
                                    Else
                                        ' Two passes are made. Pass 1 uses the original file and
                                        ' its copy, and pass 2 uses the latest-FY source and copy.
                                        ' The pass number and the two decry_ values are handed to
                                        ' each call.
                                        decry_cnt = 2
                                        For loop_pdf_count = 1 To decry_cnt
                                            decrypt_ais_json_NEW(FullPDFName, PDFname, fp, False, UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))), loop_pdf_count, decry_yes_as_default, decry_msg_done_before)
                                            DeleteFileNew(fp, "DDEeventExcecute", "")
                                            ' These reassignments prepare pass 2; after pass 2
                                            ' they have no further use.
                                            fp = latest_json_filepath
                                            FullPDFName = Trim(getArgColVal("AIS_PDFFILENAME_LATESTFY", DDEstring))
                                        Next
                                    End If
                                Else
                                    ' The input and output paths are the same, so the password is
                                    ' removed in place before the PDF is opened. Message 229 is
                                    ' shown for AIS and 230 for TIS.
                                    RemovePdfPW(fp, fp, PDFname, False)
                                    modTB.CheckAndShellExecute(frmmain, "open", fp, "", "", 3, True, 0)
                                    If UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) = "AISPDF" Then
                                        ShowPopUpMsg("#MsgID$229|", False, "Filename", Newpdfname)
                                    Else
                                        ShowPopUpMsg("#MsgID$230|", False, "Filename", Newpdfname)
                                    End If
                                End If
                                ' Once a file has been handled, the reference id stored for its
                                ' kind is set to empty.
                                If UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) = "AISEXCEL" Then
                                    frmmain.msfg1.set_TextMatrix(9, 1, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(9, 1), "#AISXL_REFID$", "|", "", True, ""))
                                    setflags_forfile_edit(False)
                                ElseIf UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) = "AISPDF" Then
                                    frmmain.msfg1.set_TextMatrix(9, 1, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(9, 1), "#AISPDF_REFID$", "|", "", True, ""))
                                    setflags_forfile_edit(False)
                                ElseIf UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) = "AIS_ADVANCE_TAX" Then
                                    frmmain.msfg1.set_TextMatrix(9, 1, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(9, 1), "#AIS_ADVANCETAX_REFID$", "|", "", True, ""))
                                    setflags_forfile_edit(False)
                                ElseIf UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))) = "AIS_SELFASSESMNT_TAX" Then
                                    ' A self-assessment reference saved earlier in this call is
                                    ' kept. It is cleared only when the save flag is not YES.
                                    If UCase(Trim(getArgColVal("AIS_SAVEREFERENCEID_SELFASSESMNT_TAX", DDEstring))) <> "YES" Then
                                        frmmain.msfg1.set_TextMatrix(9, 1, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(9, 1), "#AIS_SELFASSESMNTTAX_REFID$", "|", "", True, ""))
                                        setflags_forfile_edit(False)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    'TOP 10 DOWNLOAD PROCESSES DETAILS IN TRANSACTION GST TAB(FILEID = 9)
                    DownloadMethodSaveInTopTenRows(DDEstring, UCase(Trim(getArgColVal("AIS_OR_TIS", DDEstring))), Date.Today & " " & TimeOfDay & ">" & Trim(getArgColVal("METHODTYPE", DDEstring)))
                End If
                'end of AIS_PDF = yes
            End If
            FSO = Nothing
        Catch ex As Exception
            ' Err is populated inside a Catch block, so the exception text is logged.
            msglog(Err.Description & Space(10) & "ais_dde_event", False, True)
        End Try
    End Sub

    Sub DownloadMethodSaveInTopTenRows(ByVal DDEstring As Object, ByVal workname As String, ByVal details As String)
        'save last download filedetails into master->desktop data folder
        Try
            Dim desktop_new_row As String = ""
            ' History is written only when is_same_taxfile accepts the argument string.
            If is_same_taxfile(DDEstring) Then
                desktop_new_row = frmmain.msfg1.get_TextMatrix(9, 5)
                desktop_new_row = AddDetails(desktop_new_row, workname, details)
                frmmain.msfg1.set_TextMatrix(9, 5, desktop_new_row)
                setflags_forfile_edit(False)
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "DownloadMethodSaveInTopTenRows", False, True)
        End Try
    End Sub
    Function AddDetails(ByVal existing_str As String, ByVal process As String, ByVal extra_str As String) As String
        Dim returnstr As String = existing_str
        Try
            ' Cell text holds one block per process in the form $S$process$M$e1<>e2<>...$E$, with
            ' the newest entry first. The search ignores case.
            If InStr(existing_str, "$S$" & process & "$M$", CompareMethod.Text) > 0 Then
                Dim pos, lm As Integer
                Dim oldstr, newstr As String
                pos = InStr(existing_str, "$S$" & process & "$M$", CompareMethod.Text)
                lm = Len("$S$" & process & "$M$")
                ' The length works out to the position of the first $E$ after the marker, minus
                ' pos, minus lm. For "$S$AISPDF$M$a<>b$E$", pos is 1, lm is 12 and $E$ is at 17,
                ' which gives Mid(s,13,4) = "a<>b".
                oldstr = Mid(existing_str, pos + lm, existing_str.Length - (pos + lm) - (existing_str.Length - InStr(pos, existing_str, "$E$", CompareMethod.Text)))
                Dim oldarr() As String
                oldarr = Split(oldstr, "<>")
                ' With 25 or more old entries, only the first 24 are kept before the new one is
                ' prepended, so a block never grows past 25 entries.
                If oldarr.Length >= 25 Then
                    Array.Resize(oldarr, 24)
                    newstr = extra_str & "<>" & Join(oldarr, "<>")
                Else
                    newstr = extra_str & "<>" & oldstr
                End If
                ' Only the old entry list between $M$ and $E$ is replaced. In the example, adding
                ' x gives "$S$AISPDF$M$x<>a<>b$E$".
                returnstr = Left(existing_str, pos + lm - 1) & newstr & Mid(existing_str, pos + lm + Len(oldstr))
            Else
                ' A process with no block yet gets a new one appended at the end of the cell.
                returnstr = existing_str & "$S$" & process & "$M$" & extra_str & "$E$"
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "AddDetails", False, True)
        End Try
        ' On any error, returnstr still holds the unchanged input, so the cell is written back as
        ' it was.
        Return returnstr
    End Function
End Module
