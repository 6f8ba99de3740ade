' Fills, restores and saves a secondary email choice for the form, shows a value paired with that
' email, checks a digital signature's PAN through an external signer program, and lists values
' that were not imported. LoadSecondary_EmailIds fills cmbEmailid and stores in its Tag a
' "#index$value|" string whose keys match combo positions. MobNo_ChkBox_Disply reads that Tag by
' SelectedIndex, so it depends on the load having run first. save_SecondaryDetails writes the
' checkbox state and email, or a marker, to the SEC_EMAILID_REG entry, and LoadSecondary_EmailIds
' reads that entry back to choose the selection. Each routine logs errors through msglog instead
' of raising them.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports VB = Microsoft.VisualBasic
Imports System.Xml
Imports VB6 = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports ADODB
Imports System.Runtime.InteropServices
Imports MSXML2


Partial Friend Class frmblankforms
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Rebuilds cmbEmailid with a blank item at index 0, then the formula email at index 1 under
	''' PANREGISTRATION, then each distinct listed email. emailarray counts added items, so Tag keys
	''' equal combo indexes. With a formula email present, that email is key 1 and the first listed
	''' email is key 2. Without it, the first listed email is key 1.
	''' </summary>
	Private Sub LoadSecondary_EmailIds()
		On Error GoTo LoadSecondary_EmailIds_Error
		Dim tot_perminfo_arry() As String
		Dim tot_sec_perminfo_arry As String
		Dim tot_emaillist As String
		Dim issecondaryarry() As String
		Dim Is_blnk_entry_present As Boolean
		Dim totperminfo_ubound As Integer
		Dim bank_temp_totperminfo_lbound As Integer
		Dim bank_temp_totperminfo_ubound As Integer
		Dim bank_totperminfo_ubound As Integer
		Dim bank_temp_totperminfo_arry() As String
		Dim bank_totperminfo_arry() As String
		Dim secondary_email_arry As String
		Dim primary_email_arry As String
		Dim tot_miss_emailid(), MirorEmail As String
		Dim itremailid() As String
		Dim loop_cnt As Integer
		Dim itrmailid_tag As String
		Dim temp_itremailid As String
		Dim emailarray As Integer
		Dim binfo, pri_email, sec_email(), xmlval_emailformula, chkbox_value, emailvalue As String
		
		Dim loopcnt As Integer
		Dim ichk As Integer
		Dim pos As Integer
        
        ' The blank item keeps index 0 valid, so pos can fall back to 0 and Items(pos) at the end
        ' always exists.
        cmbEmailid.Items.Clear()
        cmbEmailid.ResetText()
        cmbEmailid.Items.Add("")
        itrmailid_tag = ""
        If xml_submit_cur_task = "PANREGISTRATION" Then
            ' The result is also used in the loop below, so the same email is not listed twice and
            ' the restore logic knows whether index 1 holds it.
            temp_itremailid = get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2019)?[IF([GETSTR(OPTION,AutofillPermInfo)]=No)?[IF([GETSTR(IO,[FORM1GETVALF(@6.25.13.00.00.00IN20)]IN2)]=I)?[FORM1GETVALF(@6.25.13.00.00.00IN2)]:]:[FORM1GETVALF(@6.25.13.00.00.00IN2)]]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.13.00.00.00IN2)]:[FORM1GETVALF(@1.00.04.00.00.00IN2)]]]")
            If Trim(temp_itremailid) <> "" Then
                cmbEmailid.Items.Add(Trim(temp_itremailid))
                emailarray = 1
                ' The value paired with the formula email comes from a second formula and is
                ' stored under key 1.
                itrmailid_tag = "#" & CStr(emailarray) & "$" & get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2019)?[IF([GETSTR(OPTION,AutofillPermInfo)]=No)?[IF([GETSTR(IO,[FORM1GETVALF(@6.25.11.00.00.00IN20)]IN2)]=I)?[FORM1GETVALF(@6.25.11.00.00.00IN2)]:]:[FORM1GETVALF(@6.25.11.00.00.00IN2)]]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.11.00.00.00IN2)]:[FORM1GETVALF(@1.00.02.00.00.00IN2)]]]") & "|"

            End If
        End If
        ' The second argument is read afterwards as a list separated by "^" that runs parallel to
        ' the returned email list, one paired value per email.
        tot_emaillist = Get_PermInfo_EmailList(True, tot_sec_perminfo_arry)
        tot_perminfo_arry = Split(Trim(tot_emaillist), "^")
        ' Split of an empty string still yields one empty element, so the bound is forced to -1
        ' and the loop below runs zero times.
        If Trim(tot_emaillist) = "" Then
            totperminfo_ubound = -1
        Else
            totperminfo_ubound = UBound(tot_perminfo_arry)
        End If
        If Trim(tot_sec_perminfo_arry) <> "" Then
            sec_email = Split(Trim(tot_sec_perminfo_arry), "^")
            If Trim(tot_sec_perminfo_arry) = "" Then
                bank_totperminfo_ubound = -1
            Else
                bank_totperminfo_ubound = UBound(sec_email)
            End If
        Else
            ' With no paired list, sec_email is sized to match the email list so
            ' sec_email(loop_cnt) stays in range. Its empty entries then give blank paired values.
            If Trim(tot_emaillist) <> "" Then
                ReDim sec_email(totperminfo_ubound)
                bank_totperminfo_ubound = UBound(sec_email)
            End If
        End If
        ' Both tracking arrays start with one empty slot, and the first accepted email overwrites
        ' slot 0.
        loopcnt = 0
        ReDim tot_miss_emailid(loopcnt)
        ReDim itremailid(loopcnt)
        For loop_cnt = LBound(tot_perminfo_arry) To totperminfo_ubound
            Is_blnk_entry_present = False
            ' Blank entries are skipped, and so is the formula email, compared without regard to
            ' case.
            If (UCase(Trim(temp_itremailid)) <> UCase(Trim(tot_perminfo_arry(loop_cnt)))) And (Trim(tot_perminfo_arry(loop_cnt)) <> "") Then
                ' An entry counts as a repeat only when both the email and its paired value match
                ' an earlier one. So a@x with 111 and a@x with 222 are both added.
                For ichk = LBound(tot_miss_emailid) To UBound(tot_miss_emailid)
                    If UCase(Trim(tot_miss_emailid(ichk))) = UCase(Trim(tot_perminfo_arry(loop_cnt))) Then
                        If Trim(itremailid(ichk)) = Trim(sec_email(loop_cnt)) Then
                            Is_blnk_entry_present = True
                            Exit For
                        End If
                    End If
                Next ichk
                If Is_blnk_entry_present = False Then
                    cmbEmailid.Items.Add(tot_perminfo_arry(loop_cnt))
                    ' The tracking arrays grow by one and keep their contents. Index loopcnt lines
                    ' the two arrays up entry for entry.
                    ReDim Preserve tot_miss_emailid(loopcnt)
                    ReDim Preserve itremailid(loopcnt)
                    tot_miss_emailid(loopcnt) = tot_perminfo_arry(loop_cnt)
                    itremailid(loopcnt) = sec_email(loop_cnt)
                    loopcnt = loopcnt + 1
                    emailarray = emailarray + 1
                    itrmailid_tag = itrmailid_tag & "#" & CStr(emailarray) & "$" & sec_email(loop_cnt) & "|"
                End If
            End If
        Next
        cmbEmailid.Tag = itrmailid_tag
        ' Reads back the string that save_SecondaryDetails writes under the same key.
        Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "SEC_EMAILID_REG", binfo, "", Nothing)
        emailvalue = getArgColVal("Email", binfo)
        chkbox_value = getArgColVal("chkBox", binfo)
        ' The checkbox is only ever set here, never cleared, so a box already checked stays
        ' checked.
        If UCase(Trim(chkbox_value)) = "TRUE" Then
            chkSecinfo.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        ' Outside PANREGISTRATION, only a saved real email is searched for. The markers, an empty
        ' value or a failed match leave pos at 0, the blank item.
        If xml_submit_cur_task <> "PANREGISTRATION" Then
            If (UCase(Trim(emailvalue)) <> "BLANKEMAIL") And (Trim(emailvalue) <> "") And (UCase(Trim(emailvalue)) <> "ITREMAIL") Then
                For loop_cnt = 0 To cmbEmailid.Items.Count - 1
                    If UCase(Trim(emailvalue)) = UCase(Trim(cmbEmailid.Items(loop_cnt))) Then
                        pos = loop_cnt
                        Exit For
                    End If
                Next loop_cnt
            End If
        Else
            ' Order of precedence: BlankEmail gives 0. A list of exactly blank plus one item gives
            ' 1 whatever was saved. ITREmail with a formula email gives 1. A saved email is
            ' searched for. An empty saved value with a formula email gives 1.
            If UCase(Trim(emailvalue)) = "BLANKEMAIL" Then
                pos = 0  'Blnk
            Else
                If cmbEmailid.Items.Count = 2 Then
                    pos = 1
                Else
                    If (UCase(Trim(emailvalue)) = "ITREMAIL") And (Trim(temp_itremailid) <> "") Then
                        pos = 1
                    Else
                        If Trim(emailvalue) <> "" Then
                            For loop_cnt = 0 To cmbEmailid.Items.Count - 1
                                If UCase(Trim(emailvalue)) = UCase(Trim(cmbEmailid.Items(loop_cnt))) Then
                                    pos = loop_cnt
                                    Exit For
                                End If
                            Next loop_cnt
                        Else
                            If Trim(temp_itremailid) <> "" Then
                                pos = 1
                            End If

                        End If
                    End If

                End If
            End If
        End If

        ' Setting SelectedIndex as well as Text keeps the index that MobNo_ChkBox_Disply uses as
        ' the Tag key in step with the shown text.
        cmbEmailid.Text = cmbEmailid.Items(pos).ToString
        cmbEmailid.SelectedIndex = pos
        cmbEmailid.Focus()
        Exit Sub
LoadSecondary_EmailIds_Error:
        Call msglog(Err.Description & Space(10) & "LoadSecondary_EmailIds", False, True)
    End Sub

	''' <summary>
	''' Builds a "#ChkBox$..|#Email$..|" string. The real email and the mobile label are saved only
	''' when the combo text matches a listed email, ignoring case. Other non-empty text is saved as
	''' ITREmail, and empty text as BlankEmail; LoadSecondary_EmailIds turns these markers back into
	''' index 1 or 0.
	''' </summary>
	Private Sub save_SecondaryDetails()
		On Error GoTo save_SecondaryDetails_Error
		Dim tot_emaillist As String
		Dim tot_perminfo_arry() As String
		Dim totperminfo_ubound As Integer
		Dim loop_cnt As Integer
		Dim bInfo, Chkbox_val As String
        Dim emailfound As Boolean
        If chkSecinfo.CheckState = System.Windows.Forms.CheckState.Checked Then
            Chkbox_val = "#ChkBox$TRUE|"
        Else
            Chkbox_val = "#ChkBox$FALSE|"
        End If
        ' Only the email list is needed here, so no paired list is requested.
        tot_emaillist = Get_PermInfo_EmailList(False, "")
        tot_perminfo_arry = Split(Trim(tot_emaillist), "^")
        If Trim(tot_emaillist) = "" Then
            totperminfo_ubound = -1
        Else
            totperminfo_ubound = UBound(tot_perminfo_arry)
        End If
        For loop_cnt = LBound(tot_perminfo_arry) To totperminfo_ubound
            If (UCase(Trim(cmbEmailid.Text)) = UCase(Trim(tot_perminfo_arry(loop_cnt)))) And (Trim(tot_perminfo_arry(loop_cnt)) <> "") Then
                emailfound = True
                Exit For
            End If
        Next
        If emailfound = True Then
            Chkbox_val = Chkbox_val & "#Email$" & Trim(cmbEmailid.Text) & "|"
            Chkbox_val = Chkbox_val & "#Mobile$" & Trim(lblMobileValue.Text) & "|"
        Else
            If Trim(cmbEmailid.Text) <> "" Then
                Chkbox_val = Chkbox_val & "#Email$" & "ITREmail" + "|"
            Else ' #Chkin_18A_3A10 of 8.3.18
                Chkbox_val = Chkbox_val & "#Email$" & "BlankEmail" + "|"
            End If

        End If


        If Trim(Chkbox_val) <> "" Then
            Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "SEC_EMAILID_REG", Chkbox_val, "", Nothing, False, False, False)
        End If

        Exit Sub
save_SecondaryDetails_Error:
        Call msglog(Err.Description & Space(10) & "save_SecondaryDetails", False, True)
    End Sub

	''' <summary>
	''' Resets the checkbox and mobile labels, then checks the current combo text. If the text is
	''' not in the email list, the checkbox is hidden and unchecked. The paired value is looked up
	''' in the Tag by position: SelectedIndex 2 becomes key "2", which reads the value stored after
	''' "#2$".
	''' </summary>
	Private Sub MobNo_ChkBox_Disply()
		On Error GoTo MobNo_ChkBox_Disply_Error
		Dim tot_emaillist As String
		Dim tot_perminfo_arry() As String
		Dim totperminfo_ubound As Integer
		Dim loop_cnt As Integer
		Dim chkbox_val, Mob_str As String
        Dim emailfound As Boolean
        chkSecinfo.Visible = True
        lblMobileValue.Text = ""
        lblMobNo.Visible = False
        lblMobileValue.Visible = False
        ' An empty selection leaves the checkbox visible and both mobile labels hidden and blank.
        If Trim(cmbEmailid.Text) <> "" Then
            tot_emaillist = Get_PermInfo_EmailList(False, "")
            tot_perminfo_arry = Split(Trim(tot_emaillist), "^")
            If Trim(tot_emaillist) = "" Then
                totperminfo_ubound = -1
            Else
                totperminfo_ubound = UBound(tot_perminfo_arry)
            End If
            For loop_cnt = LBound(tot_perminfo_arry) To totperminfo_ubound
                If (UCase(Trim(cmbEmailid.Text)) = UCase(Trim(tot_perminfo_arry(loop_cnt)))) Then
                    emailfound = True
                    Exit For
                End If
            Next
            If emailfound = False Then
                chkSecinfo.Visible = False
                chkSecinfo.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            lblMobileValue.Text = Trim(getArgColVal(Trim(cmbEmailid.SelectedIndex), Trim(cmbEmailid.Tag)))
            ' The labels are shown only when a paired value exists, as for entries that had a
            ' blank value in the parallel list.
            If (Trim(lblMobileValue.Text) <> "") Then
                lblMobNo.Visible = True
                lblMobileValue.Visible = True
            End If
        End If
        Exit Sub
MobNo_ChkBox_Disply_Error:
        Call msglog(Err.Description & Space(10) & "MobNo_ChkBox_Disply", False, True)
    End Sub
    ''' <summary>
    ''' Returns True only when the signer's result file contains "invalid" and the user answers No
    ''' to the prompt. Every other path returns the default False, including a missing file and any
    ''' error. A dsc_type of 0 sends a USB token name; any other value sends the pfx path and
    ''' password from txtpfx and txtpw.
    ''' </summary>
    Function MatchDSC_PAN(ByVal dsc_type As Byte, Optional ByVal selectedtokenname As String = "") As Boolean
        On Error GoTo errhand
        Dim DSC_COMMANDSTR As String
        Dim pempath As String
        Dim fil_no As Integer
        Dim wbsch As Double
        Dim Wbproperty As Integer
        Dim dscresult As String
        Dim fso As New Scripting.FileSystemObject
        Dim msgtext, buttontext, title, imagetyp As String
        pempath = curdir1 & "\SupportPrg\Mails\"
        ' A result file left from an earlier run is deleted first, so a stale result is never read
        ' as this run's answer.
        If fso.FileExists(pempath & "DSCPANvalidResult.txt") Then
            Call DeleteFileNew(pempath & "DSCPANvalidResult.txt", "USBtoken_invalidPAN", "")
        End If
        If dsc_type = 0 Then
            ' The command uses the same #key$value| layout. The second PAN comes from evaluating a
            ' formula against frmmain.msfg1.
            DSC_COMMANDSTR = "#FRM_DSC$YES|" & "#DSC_TYPE$USB|" & "#SELECTEDTOKEN$" & Trim(selectedtokenname) & "|#ASSEPAN$" & Trim(frmmain.txtname(6).Text) & "|#VERFIERPAN$" & Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[FORM1GETVALF(@6.30.05.00.00.00IN2)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([INSTR(1,[FORM1GETVALF(@1.03.03.00.00.00IN17)],+)]>0)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$X:[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[IF([GETSTR(IO,[FORM1GETVALF(@6.30.05.00.00.00IN20)]IN2)]=O)?[GETVALF(!@0.01.00.00.00.00IN9)]:$X]:[IF([INSTR(1,[FORM1GETVALF(@6.30.05.00.00.00IN12)],2)]>0)?[GETVALF(!@0.01.00.00.00.00IN9)]:$X]]:$X]]:[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$X:[GETVALF(!@0.01.00.00.00.00IN9)]]:]]:[FORM1GETVALF(@1.00.05.02.00.00IN4)]]")) & "|"
        Else
            DSC_COMMANDSTR = "#FRM_DSC$YES|" & "#DSC_TYPE$PFX|" & "#pfxpath$" & Trim(txtpfx.Text) & "|#pfxpassword$" & Trim(txtpw.Text) & "|#ASSEPAN$" & Trim(frmmain.txtname(6).Text) & "|#VERFIERPAN$" & Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[FORM1GETVALF(@6.30.05.00.00.00IN2)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([INSTR(1,[FORM1GETVALF(@1.03.03.00.00.00IN17)],+)]>0)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$X:[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[IF([GETSTR(IO,[FORM1GETVALF(@6.30.05.00.00.00IN20)]IN2)]=O)?[GETVALF(!@0.01.00.00.00.00IN9)]:$X]:[IF([INSTR(1,[FORM1GETVALF(@6.30.05.00.00.00IN12)],2)]>0)?[GETVALF(!@0.01.00.00.00.00IN9)]:$X]]:$X]]:[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$X:[GETVALF(!@0.01.00.00.00.00IN9)]]:]]:[FORM1GETVALF(@1.00.05.02.00.00IN4)]]")) & "|"
        End If
        ' Starts the signer hidden. The returned value is then used as the process id to wait on.
        wbsch = CheckAndShell(pempath & "XML Digital Signer.exe", DSC_COMMANDSTR, False, AppWinStyle.Hide, True, "")
        ' Waits up to 60000 ms, one minute, for the signer to exit. After a timeout the code goes
        ' on and reads whatever file exists.
        Wbproperty = OpenProcess(&H100000, True, wbsch)
        WaitForSingleObject(Wbproperty, 60000)
        CloseHandle(Wbproperty)
        ' A short pause after the wait, before the result file is read.
        Sleep(100)
        ' If the file is absent, dscresult stays unset. Trim then gives an empty string, InStr
        ' returns 0, and no prompt is shown.
        If fso.FileExists(pempath & "DSCPANvalidResult.txt") Then
            fil_no = FreeFile
            FileOpen(fil_no, pempath & "DSCPANvalidResult.txt", OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            dscresult = InputString(fil_no, FileLen(pempath & "DSCPANvalidResult.txt"))
            FileClose(fil_no)
        End If
        If dsc_type = 0 Then
            ' "invalid" is searched for anywhere in the file text, without regard to case.
            If InStr(1, Trim(dscresult), "invalid", vbTextCompare) > 0 Then
                msgtext = "1426"
                buttontext = ""
                title = ""
                imagetyp = ""
                If MsgWelrezo(msgtext, buttontext, title, imagetyp) = MsgBoxResult.No Then
                    MatchDSC_PAN = True
                End If
            End If
        Else
            If InStr(1, Trim(dscresult), "invalid", vbTextCompare) > 0 Then
                imagetyp = "1428"
                title = ""
                buttontext = ""
                msgtext = ""
                ' In this branch the message code sits in imagetyp, but it is still passed first,
                ' the same position msgtext has in the USB branch.
                If MsgWelrezo(imagetyp, title, buttontext, msgtext) = MsgBoxResult.No Then
                    MatchDSC_PAN = True
                End If
            End If
        End If
        fso = Nothing
        Exit Function
' After logging, the function exits with its default False.
errhand:
        Call msglog(Err.Description & Space(10) & "MatchDSC_PAN", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Reads every Not_Imported row for the given ID and adds one grid row per qualifying field. A
    ''' field qualifies when it is non-empty, passes the NOTEQUAL check against 0 through
    ''' check_condition_cdbl, is neither Xml_filename nor ID, and getNotImportReason returns True
    ''' for it with Conditionstr. That call also fills the field's caption and reason.
    ''' </summary>
    Sub ExportNotImportedvaluesToGrid(ByVal id As String, Conditionstr As String)
        On Error GoTo ErrHand
        Dim reqstr, fldname, ecaption_reason, Field_reason As String
        Dim Rst As ADODB.Recordset
        Dim Cmd As ADODB.Command
        Dim i As Integer
        Dim strSql, fldcaption, FieldVal As String
        Dim rowcnt As Integer
        Dim DictPanName As String
        Rst = New ADODB.Recordset
        Rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        strSql = "Select * from Not_Imported where ID=?"
        Cmd = New ADODB.Command
        Cmd.ActiveConnection = impc
        Cmd.CommandText = strSql
        ' The ID is bound as a double parameter. A non-numeric id fails in CDbl and goes to
        ' ErrHand.
        Cmd.Parameters.Append(Cmd.CreateParameter("ID", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, CDbl(id)))
        Rst.Open(Cmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        If Rst.EOF = False Then
            Rst.MoveFirst()
            Do While Not Rst.EOF
                For i = 0 To Rst.Fields.Count - 1
                    FieldVal = ""
                    fldcaption = ""
                    ecaption_reason = ""
                    If Not IsDBNull(Rst.Fields(i).Value) Then
                        FieldVal = Rst.Fields(i).Value
                    End If
                    If (Trim(FieldVal) <> "") And check_condition_cdbl(0, Trim(FieldVal), "NOTEQUAL") And (UCase(Trim(Rst.Fields(i).Name)) <> "XML_FILENAME") And (UCase(Trim(Rst.Fields(i).Name)) <> "ID") Then
                        If getNotImportReason(Rst.Fields(i).Name, ecaption_reason, fldcaption, Conditionstr) Then
                            msfgNotImport.AddItem("")
                            rowcnt = msfgNotImport.Rows - 1
                            ' When Is_3cdjsonImport is 0, each row has six columns: file name,
                            ' name, txtname(6) (the same text MatchDSC_PAN sends as ASSEPAN),
                            ' caption, value and reason. Otherwise each row has three columns:
                            ' caption, value and reason.
                            If Is_3cdjsonImport = 0 Then
                                msfgNotImport.set_TextMatrix(rowcnt, 0, Rst.Fields("Xml_filename").Value)
                                ' The name comes from the PANNAME key in cell (5,4) of
                                ' frmmain.msfg1.
                                DictPanName = Trim(getArgColVal("PANNAME", frmmain.msfg1.get_TextMatrix(5, 4)))
                                If DictPanName = "" Or InStr(1, Replace(DictPanName, Space(1), ""), "xx", CompareMethod.Text) > 0 Then ' If empty name take from main screen, Also If entry is in XX format
                                    msfgNotImport.set_TextMatrix(rowcnt, 1, frmmain.txtname.Item(0).Text)
                                Else
                                    msfgNotImport.set_TextMatrix(rowcnt, 1, DictPanName)
                                End If
                                msfgNotImport.set_TextMatrix(rowcnt, 2, frmmain.txtname.Item(6).Text)
                                msfgNotImport.set_TextMatrix(rowcnt, 4, Rst.Fields(i).Value)
                                msfgNotImport.set_TextMatrix(rowcnt, 3, fldcaption)
                                msfgNotImport.set_TextMatrix(rowcnt, 5, ecaption_reason)
                            Else
                                msfgNotImport.set_TextMatrix(rowcnt, 0, fldcaption)
                                msfgNotImport.set_TextMatrix(rowcnt, 1, Rst.Fields(i).Value)
                                msfgNotImport.set_TextMatrix(rowcnt, 2, ecaption_reason)
                            End If
                        End If
                    End If
                Next
                Rst.MoveNext()
            Loop
        End If
        Rst.Close()
        Rst = Nothing
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "ExportNotImportedvaluesToGrid", False, True)
        ' On failure the recordset is released through close_recordsetcommon; the normal path
        ' closes it directly above.
        Call close_recordsetcommon(Rst, 0, 0, False)
    End Sub
End Class
