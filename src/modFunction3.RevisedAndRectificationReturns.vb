' Decides whether the open return may switch to a revised, rectified, defect-rectified or updated
' return, and when a target path is supplied it turns a copy of the current file into that child
' file. Allow_return asks check_childfile_created whether the child path recorded in grid cell
' (8,21) already exists. If it exists, that child may be opened in place of the current file.
' Otherwise show_createnewfilemsg may supply a target path, and the current file is saved, copied
' and relinked as its child. The routines share module state (curfile, Newfileonmenuclick,
' proc_stack, openfnumber) and the frmmain.msfg1 grid. The remaining routines archive upload
' details into a history cell, launch a recheck of the filing stage, and map a file type to a
' file-name label.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction3
	Public Function Allow_return(ByVal filetype As String, Optional ByRef reqoptionselected As Boolean = False) As Boolean
		On Error GoTo ErrHand
		Dim filename As String
		Dim exchange As String
		Dim msgstr As String
		Dim newdoeso As String

        ' Each of these four checks returns True without touching any file: GST_Software = 1, a
        ' call made while Newfileonmenuclick is still set, a year before 2022, or no open file.
        If GST_Software = 1 Then
            Allow_return = True
            Exit Function
        End If
		' Newfileonmenuclick is set to 1 or 2 further down, and only the failure paths clear it,
		' so any later call made while it is set returns True here.
		If Newfileonmenuclick > 0 Then
			Allow_return = True
			Exit Function
		End If

        If ay_First_part < 2022 Then
            Allow_return = True
            Exit Function
        End If

		If curfile = "" Then
			Allow_return = True
			Exit Function
		End If


		exchange = ""
		msgstr = ""
        Allow_return = True
        ' Flag 3 makes check_childfile_created compare the stored child type with filetype. A True
        ' result always blocks the switch. If exchange received a path, the current file is closed
        ' and that child is opened instead; if exchange is empty, the function simply returns
        ' False.
        If check_childfile_created(3, frmmain.msfg1.get_TextMatrix(8, 21), exchange,, filetype) Then
			If exchange <> "" Then
				' A return of 1 from the close handler stops here, so the current file stays open
				' and the child is not opened.
				If frmmain.imgclosefile_ClickEvent() = 1 Then
					Allow_return = False
					Exit Function
				End If
				' Each branch appends its own marker (">ey", ">ez", ">fa") to proc_stack, leaving
				' a trail of the path taken.
				proc_stack = proc_stack & ">ey"
				frmmain.openselect(False, False, exchange, 0, "", 0)
			End If
            Allow_return = False
            Exit Function
        Else
            ' msgstr is used below as the new file's path; if it stays empty, control goes to the
            ' Else branch, which creates no file.
            show_createnewfilemsg(filetype, msgstr)
        End If

		If msgstr <> "" Then
			Newfileonmenuclick = 1
			proc_stack = proc_stack & ">ez"
            Dim b_modded_digitally_flag As Boolean
            Dim b_revsion_allowed_del_ytransactions As Boolean

            ' canUndoprocess fills the two flags that later choose between the defective and the
            ' ordinary rectification routine; a False result abandons the switch and clears the
            ' re-entry flag.
            If canUndoprocess(filetype, b_modded_digitally_flag, b_revsion_allowed_del_ytransactions) = False Then
                Allow_return = False
                Newfileonmenuclick = 0
                Exit Function
            End If

            newdoeso = ""
            filename = key_gen(newdoeso)
            ' The old (8,21) value is kept so it can be restored if the save fails.
            exchange = frmmain.msfg1.get_TextMatrix(8, 21)
			' The cell takes the layout "path|name|type", which check_childfile_created splits on
			' the first and last "|". For example, "D:\r\a|K1|Revised" yields path "D:\r\a" and
			' type "Revised".
			frmmain.msfg1.set_TextMatrix(8, 21, pathtosave(msgstr) & "|" & filename & "|" & filetype)
			Call setflags_forfile_edit(False)
            ' The current file is saved with (8,21) already pointing at the future child; if
            ' changes_saved is False, the link is rolled back and nothing is copied.
            frmmain.saveselect(False, "", "", False)
            If changes_saved = False Then
                Allow_return = False
                Newfileonmenuclick = 0

                frmmain.msfg1.set_TextMatrix(8, 21, exchange)
                Exit Function
            End If
            ' After each close, openfnumber is reset to -120, the value tested here, so an open
            ' handle is released before CopyFileNew reads curfile.
            If openfnumber <> -120 Then
                FileClose(openfnumber)
                openfnumber = -120
            End If

            ' The saved parent is copied to the new path; everything after this edits the grid in
            ' memory, which becomes the child once curfile is switched.
            Call CopyFileNew(curfile, msgstr, True, "Allowunlock", 0)

            ' When both flags are set, only the defective routine runs.
            If b_modded_digitally_flag Then
                frmmain.RectificationDefectivereturn(False)
            Else
                If b_revsion_allowed_del_ytransactions Then
                    frmmain.RectificationReturn(False)
                End If
            End If

            ' (8,34) records the parent as "path|name". It must read (6,5) before that cell is
            ' overwritten with the new key below.
            frmmain.msfg1.set_TextMatrix(8, 34, pathtosave(curfile) & "|" & Trim(frmmain.msfg1.get_TextMatrix(6, 5)))

            curfile = msgstr
            frmmain.msfg1.set_TextMatrix(6, 5, filename)
            ' Blanking (8,21) leaves the child with no child link of its own.
            frmmain.msfg1.set_TextMatrix(8, 21, "")
            ' For Revised, reqoptionselected is set even when (2,3) already said Revised, whereas
            ' for Updated Return it is set only when the type cell actually changed.
            If UCase(Trim(filetype)) = "REVISED" Then
                If UCase(Trim(frmmain.msfg1.get_TextMatrix(2, 3))) <> "REVISED" Then
                    frmmain.msfg1.set_TextMatrix(2, 3, "Revised")
                    filetypechanged = True
                End If
                reqoptionselected = True
            End If
            If UCase(Trim(filetype)) = "UPDATED RETURN" Then
                If UCase(Trim(frmmain.msfg1.get_TextMatrix(2, 3))) <> "UPDATED RETURN" Then
                    frmmain.msfg1.set_TextMatrix(2, 3, "Updated Return")
                    filetypechanged = True
                    reqoptionselected = True
                End If
            End If


            If UCase(Trim(filetype)) = "RECTIFIED" Then
                ' This test and the one on (6,9) compare exact text, unlike the case-insensitive
                ' (2,3) tests, so a value such as "RECTIFIED" is rewritten as "Rectified".
                If frmmain.msfg1.get_TextMatrix(2, 4) <> "Rectified" Then
                    frmmain.msfg1.set_TextMatrix(2, 4, "Rectified")
                End If
                reqoptionselected = True
            End If
            'Add on 02-11-2013
            If UCase(Trim(filetype)) = "DEFECT RECTIFIED" Then
                If frmmain.msfg1.get_TextMatrix(6, 9) <> "Defective" Then
                    frmmain.msfg1.set_TextMatrix(6, 9, "Defective")
                End If
                reqoptionselected = True
            End If
            'End
            Call setflags_forfile_edit(False)
            ' The second save writes the grid, now carrying the new type and parent link, to the
            ' new curfile.
            frmmain.saveselect(False, "", "", False)
        Else
            ' Without a target path, a non-empty (1,26) blocks the switch. Otherwise the
            ' rectification routine chosen by canUndoprocess runs on the current file, and no
            ' child is created.
            If Trim(frmmain.msfg1.get_TextMatrix(1, 26)) <> "" Then
                Allow_return = False
                Exit Function
            Else
                Newfileonmenuclick = 2
                proc_stack = proc_stack & ">fa"

                Dim b_modded_digitally_flag As Boolean
                Dim b_revsion_allowed_del_ytransactions As Boolean

                If canUndoprocess(filetype, b_modded_digitally_flag, b_revsion_allowed_del_ytransactions) = True Then
                    If b_modded_digitally_flag Then
                        frmmain.RectificationDefectivereturn(False)
                    Else
                        If b_revsion_allowed_del_ytransactions Then
                            frmmain.RectificationReturn(False)
                        End If
                    End If
                End If
            End If
        End If

        Exit Function
ErrHand:
        ' Any runtime error returns False and clears the re-entry flag, so a later call runs the
        ' full checks again.
        Allow_return = False
        Newfileonmenuclick = 0

        Dim ell As String
        Dim cmplogic As Boolean
        Dim cbl_F_BottomTop As Boolean
        ' Every error handler in this module builds the same log line: the error text,
        ' Space(TokenStatistics) padding, then the routine's name.
        ell = Err.Description & Space(TokenStatistics) & "Allow_return"
        cmplogic = False
        cbl_F_BottomTop = True
        Call msglog(ell, cmplogic, cbl_F_BottomTop)
	End Function
	''' <summary>
	''' flagprocess selects the prompt: 1 and 2 only report an existing or missing child, while 3
	''' (used by Allow_return) can return True to block the switch. childcellval has the form
	''' "path|...|type"; the result stays False unless a branch below sets it.
	''' </summary>
	Function check_childfile_created(ByVal flagprocess As Byte, ByVal childcellval As String, Optional ByRef childfilepath As String = "", Optional ByRef MsgString As String = "", Optional ByRef clickedfiletype As String = "") As Boolean
		On Error GoTo ErrHand
		
		Dim returnfile As String
		Dim revisedfile As String
		Dim fso As New Scripting.FileSystemObject
		Dim filetype As String
		Dim msgval As Integer
		Dim filetoken As String
		Dim pcn As String
		Dim welrezoCpy As String
		Dim cbl_F_Command As String
		Dim msgstr As String
		
		filetype = ""
		msgval = 0
		pcn = ""
		
		If childcellval = "" Then
			check_childfile_created = False
			Exit Function
		End If
		
		' A cell without "|" gives Mid a length of -1, which raises an error, so the handler logs
		' it and the function returns False.
		returnfile = Mid(childcellval, 1, InStr(1, childcellval, "|", CompareMethod.Binary) - 1)
		
		' "$DP$" in the path is replaced by data_folder_path. A "pc?path" prefix is stripped only
		' when pc matches pcname, so "PC1?D:\r\a" becomes "D:\r\a" on PC1. On any other machine
		' the prefix stays, FileExists fails, and pcn selects the 2518 message.
		If InStr(1, returnfile, "$DP$", CompareMethod.Text) > 0 Then
			returnfile = Replace(returnfile, "$DP$", data_folder_path, 1, -1, CompareMethod.Text)
		ElseIf InStr(1, returnfile, "?", CompareMethod.Text) > 0 Then 
			pcn = Mid(returnfile, 1, InStr(returnfile, "?", CompareMethod.Binary) - 1)
			If UCase(Trim(pcname)) = UCase(Trim(pcn)) Then
				returnfile = Mid(returnfile, InStr(returnfile, "?", CompareMethod.Binary) + 1)
			End If
		End If
		
		
		' The child type is the text after the last "|"; for "a|K|Revised" it is "Revised".
		revisedfile = Mid(childcellval, InStrRev(childcellval, "|", - 1, CompareMethod.Text) + 1)
		
		'outward filing of defective rectified (only DRF can be created; RRF cannot be created)
		If ay_First_part >= 2022 Then
			' In export mode only the file's existence matters: True with a message and the path,
			' or False, and no prompt is shown.
			If ExportDataToTDS = 1 Then
				If fso.FileExists(returnfile) Then
					MsgString = revisedfile & " file has been already created for this Assessee. Therefore, File is not exported."
					childfilepath = returnfile
					check_childfile_created = True
					Exit Function
				Else
					check_childfile_created = False
					Exit Function
				End If
			End If
		End If
		' Each prompt passes type, file name and folder split at the last "\", so "D:\r\a.dat"
		' gives "a.dat" and "D:\r"; flags 1 and 3 both show 2510, and flag 2 shows 2525.
		If fso.FileExists(returnfile) Then
			If flagprocess = 1 Then
				filetoken = "2510"
				welrezoCpy = "filetype|filename|filepath"
				msgstr = revisedfile & "|" & Mid(returnfile, InStrRev(returnfile, "\", - 1, CompareMethod.Binary) + 1) & "|" & Mid(returnfile, 1, InStrRev(returnfile, "\", - 1, CompareMethod.Binary) - 1)
				cbl_F_Command = ""
				msgval = MsgWelrezo(filetoken, welrezoCpy, msgstr, cbl_F_Command)
			ElseIf flagprocess = 2 Then 
				cbl_F_Command = "2525"
				welrezoCpy = "filetype|filename|filepath"
				msgstr = revisedfile & "|" & Mid(returnfile, InStrRev(returnfile, "\", - 1, CompareMethod.Binary) + 1) & "|" & Mid(returnfile, 1, InStrRev(returnfile, "\", - 1, CompareMethod.Binary) - 1)
				filetoken = ""
				msgval = MsgWelrezo(cbl_F_Command, welrezoCpy, msgstr, filetoken)
			Else
				cbl_F_Command = "2510"
				welrezoCpy = "filetype|filename|filepath"
				msgstr = revisedfile & "|" & Mid(returnfile, InStrRev(returnfile, "\", - 1, CompareMethod.Binary) + 1) & "|" & Mid(returnfile, 1, InStrRev(returnfile, "\", - 1, CompareMethod.Binary) - 1)
				filetoken = ""
				msgval = MsgWelrezo(cbl_F_Command, welrezoCpy, msgstr, filetoken)
			End If
			' childfilepath is filled only on Yes; True is still returned for any answer, except
			' No under flag 3.
			If msgval = vbYes Then
				childfilepath = returnfile
			End If
			check_childfile_created = True
			
			If flagprocess = 3 Then
				If msgval = vbNo Then
					check_childfile_created = False
					Exit Function
				End If
			End If
		Else
			' For a missing child, flag 1 only reports, using a readable type label. Flag 3
			' prompts only when the clicked type matches the stored one, and a No answer returns
			' True to block the switch.
			If flagprocess = 1 Then
				If UCase(Trim(revisedfile)) = "REVISED" Then
					filetype = "Revised return"
				ElseIf UCase(Trim(revisedfile)) = "RECTIFIED" Then 
					filetype = "Rectification Return"
				ElseIf UCase(Trim(revisedfile)) = "DEFECT RECTIFIED" Then 
					filetype = "Return u/s 139(9)"
				ElseIf UCase(Trim(revisedfile)) = "UPDATED RETURN" Then 
					filetype = "Updated return u/s 139(8A)"
				End If
				If pcn <> "" Then
					cbl_F_Command = "2518"
					welrezoCpy = "filename|filepath|filetype|Pcname"
					msgstr = Mid(returnfile, InStrRev(returnfile, "\", - 1, CompareMethod.Binary) + 1) & "|" & Mid(returnfile, 1, InStrRev(returnfile, "\", - 1, CompareMethod.Binary) - 1) & "|" & filetype & "|" & pcn
					filetoken = ""
					Call MsgWelrezo(cbl_F_Command, welrezoCpy, msgstr, filetoken)
				Else
					cbl_F_Command = "2517"
					welrezoCpy = "filename|filepath|filetype"
					msgstr = Mid(returnfile, InStrRev(returnfile, "\", - 1, CompareMethod.Binary) + 1) & "|" & Mid(returnfile, 1, InStrRev(returnfile, "\", - 1, CompareMethod.Binary) - 1) & "|" & filetype
					filetoken = ""
					Call MsgWelrezo(cbl_F_Command, welrezoCpy, msgstr, filetoken)
				End If
			ElseIf flagprocess = 3 Then 
				If UCase(Trim(clickedfiletype)) = UCase(Trim(revisedfile)) Then
					cbl_F_Command = "2516"
					welrezoCpy = "filename|filepath"
					msgstr = Mid(returnfile, InStrRev(returnfile, "\", - 1, CompareMethod.Binary) + 1) & "|" & Mid(returnfile, 1, InStrRev(returnfile, "\", - 1, CompareMethod.Binary) - 1)
					filetoken = ""
					msgval = MsgWelrezo(cbl_F_Command, welrezoCpy, msgstr, filetoken)
					If msgval = vbNo Then
						check_childfile_created = True
						Exit Function
					End If
				End If
			End If
		End If
		Exit Function
ErrHand: 
        Dim ell As String
        Dim cmplogic As Boolean
        Dim cbl_F_BottomTop As Boolean
        ell = Err.Description & Space(TokenStatistics) & "check_childfile_created"
        cmplogic = False
        cbl_F_BottomTop = True
        Call msglog(ell, cmplogic, cbl_F_BottomTop)
	End Function
	''' <summary>
	''' Returns True only when the RETURNRECHECK toolbar item is visible, leaving allow_unlock
	''' untouched otherwise. allow_unlock is set when the stage in (8,9) contains
	''' New_returnstatuschecked_unmatchedcase. Otherwise the user is asked, and a Yes answer starts
	''' return_recheck.
	''' </summary>
	Function checkdoubticonpresent(ByRef allow_unlock As Boolean) As Boolean
		On Error GoTo ErrHand
        If frmmain.Toolbar(0).Items.Item(toolbar_index(frmmain.Toolbar(0), "RETURNRECHECK")).Visible = True Then
            If InStr(1, Trim(frmmain.msfg1.get_TextMatrix(8, 9)), New_returnstatuschecked_unmatchedcase, CompareMethod.Text) > 0 Then
                allow_unlock = True
            Else
                Dim msgtoken As String
                msgtoken = "2512"
                Dim msgkeys As String
                msgkeys = ""
                Dim msgvals As String
                msgvals = ""
                Dim msgcmd As String
                msgcmd = ""
                Dim Msg_Answer As Short
                Msg_Answer = modTB.MsgWelrezo(msgtoken, msgkeys, msgvals, msgcmd)
                If Msg_Answer = vbYes Then
                    return_recheck()
                End If
            End If

            checkdoubticonpresent = True
        End If

        Exit Function
ErrHand:
		Dim ell As String
		Dim cmplogic As Boolean
		Dim cbl_F_BottomTop As Boolean
		ell = Err.Description & Space(TokenStatistics) & "checkdoubticonpresent"
		cmplogic = False
		cbl_F_BottomTop = True
		Call msglog(ell, cmplogic, cbl_F_BottomTop)
	End Function
	''' <summary>
	''' Builds a command line by concatenating ChromeCmdlineformat(value, key, "") pairs from grid
	''' and constant values, then starts the RECHECK_RETURN_STAGE login with it.
	''' </summary>
	Public Sub return_recheck()

        On Error GoTo ErrHand


        Dim cmdline As String

        cmdline = ""
        Dim assessee_pan As String

        assessee_pan = Trim(frmmain.msfg1.get_TextMatrix(8, TokenSessionId))
        cmdline = cmdline & ChromeCmdlineformat(AssYear, "AY", "")
        cmdline = cmdline & ChromeCmdlineformat(assessee_pan, "DIGEST_STR", "")
        cmdline = cmdline & ChromeCmdlineformat(GetGlobalConstantValue("ITRV_DWNLD_ID3", ""), "ITRV_DOWNLDSRCHSTR3", "")
        cmdline = cmdline & ChromeCmdlineformat("ITR-", "GC_ITRROWIDENTITYINWEB", "")
        cmdline = cmdline & ChromeCmdlineformat("Filing Date", "FilingDateColName", "")
        cmdline = cmdline & ChromeCmdlineformat("Filing Type", "FilingTypeColName", "")
        cmdline = cmdline & ChromeCmdlineformat(Trim(frmmain.msfg1.get_TextMatrix(8, 9)), "STAGE", "")
        ' The extra flag is added only when this grid formula evaluates to "Y" after trimming and
        ' uppercasing.
        If Trim(UCase(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?Y:N]:[GETSTR(CHECKBOX,4,[FORM1GETVALF(@1.00.17.12.00.00IN20)])]]"))) = "Y" Then
            cmdline = cmdline & ChromeCmdlineformat("YES", "DECESASEDASSESSE", "")
        End If
        cmdline = cmdline & ChromeCmdlineformat("XML", "Downloadtype", "")
        cmdline = cmdline & ChromeCmdlineformat(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Ereturn_FilingType", ""))), "FILINGTYPE", "")


        ' Nothing is launched unless ChromeVersionValid returns True.
        If ChromeVersionValid(1, False, False, False, "", False, False, False) = True Then
            LoginToIT_Chrom("RECHECK_RETURN_STAGE", cmdline, False, False, "", False, "", False)
        End If
        Exit Sub
ErrHand:
        Dim ell As String
        Dim cmplogic As Boolean
        Dim cbl_F_BottomTop As Boolean
        ell = Err.Description & Space(TokenStatistics) & "return_recheck"
        cmplogic = False
        cbl_F_BottomTop = True
        Call msglog(ell, cmplogic, cbl_F_BottomTop)

	End Sub


    ''' <summary>
    ''' Appends a snapshot of eleven upload cells to the history cell (7,TokenStatistics) and then
    ''' clears them. Records are joined by "$%$". Fields are joined by "$@$" from 2024 onward and by
    ''' "/" before that, so history H with fields A and B becomes "H$%$A$@$B".
    ''' </summary>
    Public Function Uploaded_det_historycell_update()
        Dim cellval As String
        On Error GoTo ErrHand

        cellval = frmmain.msfg1.get_TextMatrix(7, TokenStatistics)
        If cellval <> "" Then
            cellval = cellval & "$%$"
        End If
        If ay_First_part >= 2024 Then
            cellval = cellval & frmmain.msfg1.get_TextMatrix(5, 26) & "$@$"
            cellval = cellval & frmmain.msfg1.get_TextMatrix(1, 26) & "$@$"
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, TokenSessionId) & "$@$"
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, TokenGroupsAndPrivileges) & "$@$"
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, 9) & "$@$"
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, 28) & "$@$"
            'addition of col=30 on 29-11-2018
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, 30) & "$@$"
            'End additon
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, 27) & "$@$"
            ' Addition of col=31 on 22.01.2022
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, 31) & "$@$"
            ' End Addition of col=31
            cellval = cellval & frmmain.msfg1.get_TextMatrix(9, 6) & "$@$"
            cellval = cellval & frmmain.msfg1.get_TextMatrix(9, 4)
            'End of addition on 09-11-2015
        Else
            cellval = cellval & frmmain.msfg1.get_TextMatrix(5, 26) & "/"
            cellval = cellval & frmmain.msfg1.get_TextMatrix(1, 26) & "/"
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, TokenSessionId) & "/"
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, TokenGroupsAndPrivileges) & "/"
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, 9) & "/"
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, 28) & "/"
            'addition of col=30 on 29-11-2018
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, 30) & "/"
            'End additon
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, 27) & "/"
            'Addition of col=31
            cellval = cellval & frmmain.msfg1.get_TextMatrix(8, 31) & "/"
            'End of addition of col=31
            cellval = cellval & frmmain.msfg1.get_TextMatrix(9, 6) & "/"
            cellval = cellval & frmmain.msfg1.get_TextMatrix(9, 4)
            'End of addition on 09-11-2015
        End If

        ' Before clearing, the stage in (8,9) is appended to (8,30) after a "|"; (8,30) is itself
        ' never cleared, so it keeps a growing list.
        If Trim(frmmain.msfg1.get_TextMatrix(8, 9)) <> "" Then
            frmmain.msfg1.set_TextMatrix(8, 30, frmmain.msfg1.get_TextMatrix(8, 30) & "|" & frmmain.msfg1.get_TextMatrix(8, 9))
        End If

        ' The snapshot is fully built before any clearing, so this order must hold. (9,2) is
        ' cleared even though it is not recorded.
        frmmain.msfg1.set_TextMatrix(7, TokenStatistics, cellval)
        frmmain.msfg1.set_TextMatrix(5, 26, "") 'Parital Intrevied Flag
        frmmain.msfg1.set_TextMatrix(1, 26, "")
        frmmain.msfg1.set_TextMatrix(8, TokenSessionId, "")
        frmmain.msfg1.set_TextMatrix(8, TokenGroupsAndPrivileges, "")
        frmmain.msfg1.set_TextMatrix(8, 9, "")
        frmmain.msfg1.set_TextMatrix(8, 28, "")
        frmmain.msfg1.set_TextMatrix(8, 27, "")
        'addition of col=31 on 28-01-2022
        frmmain.msfg1.set_TextMatrix(8, 31, "")
        'end
        frmmain.msfg1.set_TextMatrix(9, 2, "")
        frmmain.msfg1.set_TextMatrix(9, 6, "")
        frmmain.msfg1.set_TextMatrix(9, 4, "")
        Exit Function
ErrHand:
        Dim ell As String
        Dim cmplogic As Boolean
        Dim cbl_F_BottomTop As Boolean
        ell = Err.Description & Space(TokenStatistics) & "Uploaded_det_historycell_update"
        cmplogic = False
        cbl_F_BottomTop = True
        Call msglog(ell, cmplogic, cbl_F_BottomTop)
    End Function



    ''' <summary>
    ''' Maps a child type to its file-name label, returning "" for any other type. Rectified and
    ''' defect-rectified labels gain a "Revised_" prefix when (2,3) reads Revised, so " rectified"
    ''' with (2,3) = "revised" gives "Revised_Rectified".
    ''' </summary>
    Public Function RevisedRetificationfilename(ByVal scurfiletype As String) As String
        On Error GoTo ErrHand

        RevisedRetificationfilename = ""

        If UCase(Trim(scurfiletype)) = "REVISED" Then
            RevisedRetificationfilename = "Revised"
        ElseIf UCase(Trim(scurfiletype)) = "RECTIFIED" Then
            If UCase(Trim(frmmain.msfg1.get_TextMatrix(2, 3))) = "REVISED" Then
                RevisedRetificationfilename = "Revised_Rectified"
            Else
                RevisedRetificationfilename = "Rectified"
            End If

        ElseIf UCase(Trim(scurfiletype)) = "DEFECT RECTIFIED" Then
            If UCase(Trim(frmmain.msfg1.get_TextMatrix(2, 3))) = "REVISED" Then
                RevisedRetificationfilename = "Revised_Defect rectified"
            Else
                RevisedRetificationfilename = "Defect rectified"
            End If
        ElseIf UCase(Trim(scurfiletype)) = "UPDATED RETURN" Then
            RevisedRetificationfilename = "Updated Return"
        End If
        Exit Function
ErrHand:
        Dim ell As String
        Dim cmplogic As Boolean
        Dim cbl_F_BottomTop As Boolean
        ell = Err.Description & Space(TokenStatistics) & "RevisedRetificationfilename"
        cmplogic = False
        cbl_F_BottomTop = True
        Call msglog(ell, cmplogic, cbl_F_BottomTop)
    End Function
End Module
