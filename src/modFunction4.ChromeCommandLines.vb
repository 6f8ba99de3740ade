' Builds a single tagged string of registration fields from the main form's controls and grid
' formulas, with every field wrapped by ChromeCmdlineformat. It also decides whether a GST feature
' must be blocked for quarterly filing cases, showing a message when it does. Finally, it moves a
' downloaded XML or PDF into a special folder and records its name. Shared state comes from
' frmmain's controls and grid and the globals CurStatus_Char and ay_First_part. Every routine logs
' errors through msglog instead of raising them.
Partial Module modFunction4
    '############################# START CHRAM CODE #############################
    Public Function CmdlineForNewUserRegChrome() As String

        ' On any runtime error the handler logs it, and the caller receives whatever part of the
        ' string was built before the failure.
        On Error GoTo ErrHandler
        Dim locality, fullname, emailid, AltEmailid, Mob_contactnum As String
        Dim splitAdd2, splitAdd1, splitAdd0 As String
        Dim FlatNo As String
        Dim addressstring As String

        splitAdd0 = ""
        splitAdd1 = ""
        splitAdd2 = ""
        FlatNo = ""
        emailid = ""
        ' The result starts empty, so a blank PAN box makes the function return "" with no fields
        ' at all.
        CmdlineForNewUserRegChrome = ""

        If Trim(frmmain.txtname(6).Text) <> "" Then
            ' The PAN is normalised by removing every space and uppercasing, e.g. "ab c1" becomes
            ' "ABC1". The same form is passed to Set_DOB_usernameOfCurPAN below.
            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=UCase(Replace(frmmain.txtname(6).Text, " ", "")), key:="PAN")

            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=frmmain.lblchangestatus.Text, key:="STATUS") 'Status detail

            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=frmEreturnSubmit.Set_DOB_usernameOfCurPAN(UCase(Replace(frmmain.txtname(6).Text, " ", ""))), key:="DATEFIELD") ' dob of CurPAN
            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=UCase(Trim(CurStatus_Char)), key:="CURSTATUS_CHAR") ' CurStatus Char
            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:="Trust (ITR 7)", key:="GC_Trust_Aliasname")
            ' The status character picks the name fields. "I" reads names from grid row 3. "H"
            ' sends only the full name. Any other status sends the full name plus a designation,
            ' and a CIN when the status label reads DOMESTIC COMPANY.
            If UCase(Trim(CurStatus_Char)) = "I" Then
                CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=get_result_from_formula(frmmain.msfg1, "[IF([GETVALF(@0.01.00.00.00.00IN15)]=Not Ordinarily Resident)?Resident:[GETVALF(@0.01.00.00.00.00IN15)]]"), key:="RESIDENTIALSTS")
                ' Grid row 3 holds the name parts: column 23 surname, 22 middle name, 21 first
                ' name.
                CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=frmmain.msfg1.TextMatrix(3, 23), key:="SURNAME")
                CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=frmmain.msfg1.TextMatrix(3, 22), key:="MIDDLENAME")
                CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=frmmain.msfg1.TextMatrix(3, 21), key:="FIRSTNAME")
            ElseIf UCase(Trim(CurStatus_Char)) = "H" Then
                fullname = frmmain.txtname(0).Text
                CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=Trim(fullname), key:="FULLNAME")
            Else
                fullname = frmmain.txtname(0).Text
                CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=Trim(fullname), key:="FULLNAME")
                ' This test uses the status label text, not CurStatus_Char.
                If UCase(Trim(frmmain.lblchangestatus.Text)) = "DOMESTIC COMPANY" Then
                    CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=get_result_from_formula(frmmain.msfg1, "[IF([GETVALF(@0.01.00.00.00.00IN20)]=Domestic Company)?[FORM1GETVALF(@6.25.21.00.00.00IN2)]:]"), key:="CIN_LLPIN")
                End If
                ' for designation field
                CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Designation"))), key:="DESIGNATION")
            End If

            ' The SURNAME, MIDDLENAME and FIRSTNAME keys are emitted at most once per call,
            ' because this block and the "I" branch above exclude each other.
            If UCase(Trim(CurStatus_Char)) <> "I" Then
                ' Nooftimes from tagname changed after rename from nooftimes to verifier
                CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[FORM1GETVALF(@6.30.05.00.00.00IN2)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([INSTR(1,[FORM1GETVALF(@1.03.03.00.00.00IN17)],+)]>0)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$X:[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[IF([GETSTR(IO,[FORM1GETVALF(@6.30.05.00.00.00IN20)]IN2)]=O)?[GETVALF(!@0.01.00.00.00.00IN9)]:$X]:[IF([INSTR(1,[FORM1GETVALF(@6.30.05.00.00.00IN12)],2)]>0)?[GETVALF(!@0.01.00.00.00.00IN9)]:$X]]:$X]]:[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$X:[GETVALF(!@0.01.00.00.00.00IN9)]]:]]:[FORM1GETVALF(@1.00.05.02.00.00IN4)]]")), key:="VERFIERPAN")

                Dim strVerifierName, FirstName, MidName, SurName As String
                strVerifierName = Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("VerifierName_Formula")))
                ' get_name_part is asked for parts 1, 2 and 3 of the verifier name, giving first,
                ' middle and surname.
                FirstName = Trim(get_name_part("", strVerifierName, 1, 0, True))
                MidName = Trim(get_name_part("", strVerifierName, 2, 0, True))
                SurName = Trim(get_name_part("", strVerifierName, 3, 0, True))
                ' When parsing yields no surname, the first part becomes the surname and the first
                ' name is sent empty. E.g. first "X" with surname "" becomes surname "X" and first
                ' "".
                If Trim(SurName) = "" Then
                    SurName = FirstName
                    FirstName = ""
                End If

                CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=Trim(SurName), key:="SURNAME")
                CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=Trim(MidName), key:="MIDDLENAME")
                CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=Trim(FirstName), key:="FIRSTNAME")

            End If

            ' The raw address comes from a grid formula and is split into three parts, plus a flat
            ' number for the older splitter. Which splitter runs depends on ay_First_part.
            addressstring = get_result_from_formula(frmmain.msfg1, "[GETVALF(!@0.01.00.00.00.00IN5)]")
            If ay_First_part >= "2024" Then
                Call Newusr_AddressSplit(addressstring, splitAdd0, splitAdd1, splitAdd2, bForSeparateWindow:=0)
            Else
                Call Newusr_AddressSplit_Upto2324(addressstring, splitAdd0, splitAdd1, splitAdd2, FlatNo, bForSeparateWindow:=0)
            End If


            ' Parts 0 and 1 are joined with ", " only when part 1 is non-blank: "A" and "B" give
            ' "A, B", while "A" and "" give "A".
            If Trim(splitAdd1) <> "" Then
                locality = Trim(splitAdd0) & ", " & Trim(splitAdd1)
            Else
                locality = Trim(splitAdd0)
            End If

            ' From 2024 on, the flat number comes from grid row 3 column 28. If that is empty, it
            ' falls back to splitAdd2, else splitAdd1. The part used is blanked so splitAdd2 is
            ' not sent again as ROADSTREET.
            If ay_First_part >= "2024" Then
                FlatNo = frmmain.msfg1.TextMatrix(3, 28)
                If FlatNo = "" Then
                    If (splitAdd2) <> "" Then
                        FlatNo = splitAdd2
                        splitAdd2 = ""
                    ElseIf (splitAdd1) <> "" Then
                        FlatNo = (splitAdd1)
                        splitAdd1 = ""
                    End If
                End If
            End If

            ' emailid is filled from the application info grid under key SEC_EMAILID_REG. When it
            ' is blank, neither ALTEMAILID nor ALTMOBILENO is sent.
            Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "SEC_EMAILID_REG", emailid)
            If Trim(emailid) <> "" Then
                ' One stored value carries both an Email and a Mobile argument. The marker
                ' ITREMAIL pulls both from return data via formulas. BLANKEMAIL sends both empty.
                ' Any other value is sent as read.
                AltEmailid = getArgColVal("Email", emailid)
                Mob_contactnum = getArgColVal("Mobile", emailid)
                If UCase(Trim(AltEmailid)) = "ITREMAIL" Then
                    AltEmailid = get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2019)?[IF([GETSTR(OPTION,AutofillPermInfo)]=No)?[IF([GETSTR(IO,[FORM1GETVALF(@6.25.13.00.00.00IN20)]IN2)]=I)?[FORM1GETVALF(@6.25.13.00.00.00IN2)]:]:[FORM1GETVALF(@6.25.13.00.00.00IN2)]]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.13.00.00.00IN2)]:[FORM1GETVALF(@1.00.04.00.00.00IN2)]]]")
                    Mob_contactnum = get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2019)?[IF([GETSTR(OPTION,AutofillPermInfo)]=No)?[IF([GETSTR(IO,[FORM1GETVALF(@6.25.11.00.00.00IN20)]IN2)]=I)?[FORM1GETVALF(@6.25.11.00.00.00IN2)]:]:[FORM1GETVALF(@6.25.11.00.00.00IN2)]]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.11.00.00.00IN2)]:[FORM1GETVALF(@1.00.02.00.00.00IN2)]]]")
                ElseIf UCase(Trim(AltEmailid)) = "BLANKEMAIL" Then
                    AltEmailid = ""
                    Mob_contactnum = ""

                End If
                CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=AltEmailid, key:="ALTEMAILID")
                CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=Mob_contactnum, key:="ALTMOBILENO")
            End If
            ' The phone formula computes two grid-derived parts and joins them with CONCATSTR. A
            ' code part that evaluates to 0 contributes nothing.
            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=get_result_from_formula(frmmain.msfg1, "S#$X={[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([MULT([FORM1GETVALF(@6.25.01.00.00.00IN2)],1)]=0)?:[MULT([FORM1GETVALF(@6.25.01.00.00.00IN2)],1)]]:[IF([MULT([FORM1GETVALF(@1.00.02.00.00.00IN4)],1)]=0)?:[MULT([FORM1GETVALF(@1.00.02.00.00.00IN4)],1)]]]},$Y={[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.03.00.00.00IN2)]:[FORM1GETVALF(@1.00.01.00.00.00IN4)]]}E#[CONCATSTR($X,$Y)]"), key:="PHONENUMBER")

            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[FORM1GETVALF(@1.00.04.00.00.00IN2)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.05.00.00.00IN2)]:[FORM1GETVALF(@1.00.03.05.00.00IN2)]]]"), key:="EMAILID")

            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Mob_ContactNum")), key:="CONTACTMOBNO")

            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=get_result_from_formula(frmmain.msfg1, "S#$X={[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[GETVALF(@0.01.00.00.00.00IN10)]:[FORM1GETVALF(@6.25.07.00.00.00IN2)]]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF($X=State outside India)?[FORM1GETVALF(!@6.25.09.00.00.00IN2)]:India]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2014)?[IF([FORM1GETVALF(!@1.00.04.00.00.00IN4)]=State outside India)?[FORM1GETVALF(@1.00.04.07.00.00IN4)]:India]:]]"), key:="CUR_COUNTRY")


            ' The address parts are sent under these keys as written: locality (parts 0 and 1)
            ' under DOORNUMBER, and FlatNo under LOCALITY.
            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=locality, key:="DOORNUMBER")
            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=FlatNo, key:="LOCALITY")

            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2021)?[IF([GETVALF(@0.01.00.00.00.00IN10)]=State outside India)?[IF([FORM1GETVALF(@6.25.10.00.00.00IN2)]=Yes)?[FORM1GETVALF(@6.25.10.05.00.00IN2)]:XXXXXX]:[REPLACE([GETVALF(!@0.01.00.00.00.00IN21)]|&| |&|)]]:[REPLACE([GETVALF(!@0.01.00.00.00.00IN21)]|&| |&|)]]"), key:="PINCODE")

            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2023)?[IF([FORM1GETVALF(@6.25.07.09.00.00IN2)]=)?[GETVALF(!@0.01.00.00.00.00IN7)]:[FORM1GETVALF(!@6.25.07.09.00.00IN2)]]:[GETVALF(!@0.01.00.00.00.00IN7)]]"), key:="CITY")

            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=get_result_from_formula(frmmain.msfg1, "S#$X={[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[GETVALF(@0.01.00.00.00.00IN10)]:[FORM1GETVALF(@6.25.07.00.00.00IN2)]]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF($X=Chhattisgarh)?Chhatisgarh:$X]:[IF([FORM1GETVALF(@1.00.04.00.00.00IN4)]=Chhattisgarh)?Chhatisgarh:[FORM1GETVALF(@1.00.04.00.00.00IN4)]]]"), key:="STATEDESC")

            ' ROADSTREET is sent last and is empty when splitAdd2 was moved into FlatNo above.
            CmdlineForNewUserRegChrome = CmdlineForNewUserRegChrome & ChromeCmdlineformat(value:=splitAdd2, key:="ROADSTREET")

        End If
        Exit Function
ErrHandler:
        ' The function name is appended after ten spaces, so the log shows which builder failed.
        Call msglog(Err.Description & Space(10) & "CmdlineForNewUserRegChrome")

    End Function
    ''' <summary>
    ''' Wraps a value between two identical markers built from the key. Key "pan" with value "X"
    ''' gives "$PAN%X$PAN%". The key is trimmed and uppercased; the value is inserted unchanged,
    ''' with no trimming or escaping.
    ''' </summary>
    Public Function ChromeCmdlineformat(ByRef value As String, ByRef key As String, Optional ByRef schema_error As String = "") As String

        On Error GoTo ErrHandler

        ChromeCmdlineformat = "$" & UCase(Trim(key)) & "%" & value & "$" & UCase(Trim(key)) & "%"

        Exit Function

ErrHandler:
        ' schema_error is ByRef, so the caller sees the appended error text. The function itself
        ' then returns "".
        schema_error &= Space(10) & "$%$ Proc: ChromeCmdlineformat   Error :" & Err.Description & " $%$"
        Call msglog(Err.Description & Space(10) & "ChromeCmdlineformat")
    End Function
    '############################# END CHRAM CODE #############################

    Public Function BlockFeature_onQuertrcase(ByVal GSTRtag As String, Optional ByVal Menu_tag As String = "") As Boolean

        ' Errors are logged, and the function returns False, which does not block.
        On Error GoTo ErrHandler
        Dim msgbox_flag As Boolean
        Dim CurMonth As String
        Dim rowno As Integer
        Dim refnumbers As String

        'Block the following, as now user is allowedto enter notices before filing
        If UCase(GSTRtag) <> "GSTR3B" Then
            ' Every tag except GSTR3B is looked up in the GST grid. A row number of -1 means the
            ' tag was not found, and the quarterly check is skipped.
            rowno = GETRowNum_Group(GSTRtag)
            If rowno <> -1 Then
                ' Column 35 of that row holds reference text. The presence of the quarterly
                ' marker, matched case-insensitively, blocks the feature after message 1794.
                refnumbers = readwrite_GSTcomp("R", rowno, 35, "", "", "")
                If InStr(1, refnumbers, "$%QRT$%Quarterly$%QRT$%", CompareMethod.Text) > 0 Then
                    BlockFeature_onQuertrcase = True
                    MsgWelrezo("1794", "", "", "")
                    Exit Function
                End If
            End If
        End If
        ' The second check applies only to GSTR1 when ay_First_part is 2020 or later.
        If ay_First_part >= 2020 And UCase(GSTRtag) = "GSTR1" Then
            CurMonth = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth"))))

            ' If the current month is selected for QRMP but the IFF invoice upload is not, the
            ' feature is blocked unless the exception below applies.
            If is_currmonth_selectd_forQRMP(CurMonth, False) = True Then
                If isGST_UploadinvoiceIFF_selected(True) = False Then
                    msgbox_flag = True
                    ' Calls from the two get-data menus are exempt when the upload method is not
                    ' GSP and the year is 2021 or later, or 2020 with January to March. For
                    ' example, 2020 with APRIL still blocks.
                    If UCase(Menu_tag) = "GETDATAGSTR1" Or UCase(Menu_tag) = "GETDATAGSTN" Then
                        If UCase(Trim(GST_EretrunUploadMethod("", False))) <> "GSP" Then
                            'Status message removed here; handled through settings_updateGSTformdata()
                            If ay_First_part >= 2021 Or (ay_First_part = 2020 And (CurMonth = "JANUARY" Or CurMonth = "FEBRUARY" Or CurMonth = "MARCH")) Then
                                'Shortcirtcuit function stops working for fillingstatus msg, since this function is called from multiple menus
                                msgbox_flag = False
                            End If
                        End If
                    End If
                    If msgbox_flag = True Then
                        BlockFeature_onQuertrcase = True
                        ' The form number comes from the tag with "GSTR" removed, so "GSTR1" gives
                        ' "1".
                        MsgWelrezo("2144", "formno", Replace(GSTRtag, "GSTR", ""), "")
                    End If
                End If
            End If
        End If
        ' Reaching here without setting the result returns False, which does not block.
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "BlockFeature_onQuertrcase")
    End Function
    ''' <summary>
    ''' Copies the file into special folder 0 of frmmain and adds its bare name to
    ''' DownloadXML_PDF_FileName. It then deletes the source, and for a PDF it passes the copy to
    ''' MovePDFtoOrgProtectedFolder.
    ''' </summary>
    Public Sub MoveFileToOrgPath_XMLorPDF(ByRef filename As String, Optional ByVal TempPwd As String = "", Optional ByRef DownloadXML_PDF_FileName As String = "")
        On Error GoTo ErrHandler
        Dim fs As New Scripting.FileSystemObject
        Dim new_path, file_name As String

        new_path = fGetSpecialFolder(0, frmmain)
        new_path &= "\"
        ' The copy overwrites any existing file and runs before the delete. If it fails, the
        ' handler is reached and the source file remains.
        Call fs.CopyFile(filename, new_path, True)

        ' The name is the text after the last backslash: "C:\t\a.pdf" gives "a.pdf". A path with
        ' no backslash is kept whole, because InStrRev returns 0.
        file_name = Mid(filename, InStrRev(filename, "\") + 1)
        If Trim(DownloadXML_PDF_FileName) = "" Then
            DownloadXML_PDF_FileName = file_name
        Else
            ' Names accumulate one per line, e.g. "x.xml" followed by "a.pdf" gives "x.xml", a
            ' newline, then "a.pdf".
            DownloadXML_PDF_FileName = DownloadXML_PDF_FileName & vbNewLine & file_name
        End If

        Call DeleteFileNew(filename, "MoveFileToOrgPath_XMLorPDF")

        ' The extension comparison ignores case because of UCase, so ".Pdf" also counts as a PDF.
        If UCase(fs.GetExtensionName(file_name)) = "PDF" Then
            Call MovePDFtoOrgProtectedFolder(new_path & file_name, True)
        End If

        fs = Nothing
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "FrmEret_MoveFileToOrgPath_XMLorPDF")
    End Sub
End Module
