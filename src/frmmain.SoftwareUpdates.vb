' Checks whether the system's regional and character settings let special characters come back
' unchanged, and shows the software-update status icon on the main form.
' ChkForSpecialCharacters_Error reads reference characters and their expected codes from the
' SplChars table, passes them through a temporary grid cell and compares them; a mismatch logs the
' problem, shows a repair and ends the program. SetUpdateStatus splits a "<SEP>"-delimited status
' string, may first call ReloadFilesForMinorUpdate, then picks a tooltip and icon from the status
' and from whether this machine and install path match the reported ones. Clicking the icon passes
' control to mnuUpDate_click.
Imports Microsoft.Win32.Registry
Imports Microsoft.Win32
Imports ADODB
Imports System.EventArgs
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports System.ComponentModel

Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The caller's open connection is used for one query and is closed here on the
	''' unreadable-character path before endProg runs. The method runs three checks in order:
	''' language name, character round-trip, then decimal symbol.
	''' </summary>
	Private Sub ChkForSpecialCharacters_Error(ByRef ConOthersMain As ADODB.Connection)
		
        Dim RsTmp As New ADODB.Recordset
        Dim tmpstr, tmpstr1() As String
        Dim tmp As Integer
        Dim tmpchar As String
        Dim tmpasc As Integer
        Dim tmpmsg As String
        Dim tmp_ascval As String
        Dim itr As Integer
        Dim Diffasc_charstr As String
        Dim tmpstr_diffasc As String
        Dim msfgtmp As AxwingridCAERPV1.Axwingrid
        Dim RegionalSettingVal As Double
        Dim tmpbol As Boolean
        Dim strmessage As String
		
		Try
            tmp_ascval = ""
            tmpmsg = ""
            tmpstr_diffasc = ""
            Diffasc_charstr = ""
            tmpbol = True
            ' Any settings string without "ENGLISH" (case-insensitive) sets
            ' AdvanceTab_SettingsError to 1. In hidden mode the program ends at once; otherwise
            ' the flag only changes the later message.
            tmpstr = getRegionalSettingsString(tmpbol)
			If InStr(1, tmpstr, "ENGLISH", CompareMethod.Text) = 0 Then
				AdvanceTab_SettingsError = 1
				
				If ExeRunningInHiddenMode > 0 Then
                    strmessage = "Advance tab settings is other than 'English' and exe running in hidden mode: " & ExeRunningInHiddenMode & Space(10) & "ChkForSpecialCharacters_Error"
					tmpbol = False
                    msglog(strmessage, tmpbol)
                    endProg("ChkForSpecialCharacters_Error1")
				End If
			End If
			
			' Only the first row is read. If the table is empty, tmp_ascval stays "" and the whole
			' grid check is skipped.
			RsTmp.Open("select * from SplChars", ConOthersMain, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
			If Not RsTmp.EOF Then
				tmp_ascval = RsTmp.Fields("SplCharacters").Value
				Diffasc_charstr = RsTmp.Fields("AsciValuesOfSplChar").Value
			End If
			
			If RsTmp.State = 1 Then
				RsTmp.Close()
			End If
			RsTmp = Nothing
			
			If tmp_ascval <> "" Then
                If addGridControl(Me, "MsfgConvertedMdb") = False Then Exit Sub

                ' The grid is added by name and removed again at the end of the With block on the
                ' passing path.
                msfgtmp = CType(Me.Controls.Item("MsfgConvertedMdb"), AxwingridCAERPV1.Axwingrid)

				
				With msfgtmp
					.Cols = 1
					.Rows = 1
					' The text is written into the cell and read back, so the checks below test
					' what the control returns, not what the database returned.
					.set_TextMatrix(0, 0, tmp_ascval)
					
					tmp_ascval = ""
					tmp_ascval = .get_TextMatrix(0, 0)

                    ' Collects into tmpmsg every read-back character that is missing from the
                    ' fixed reference list. A non-empty tmpmsg means at least one character did
                    ' not come back as expected.
                    Do While Len(tmp_ascval) > 0
                        tmpchar = Mid(tmp_ascval, 1, 1)
                        If InStr(1, "ÿû¿êæ§±¥¢á!ß£÷µ«»¬ÇÉ¡lô•úâäèîì·ò", tmpchar, CompareMethod.Text) = 0 Then
                            tmpmsg = tmpmsg & tmpchar
                        End If
                        tmp_ascval = Mid(tmp_ascval, 2)
                    Loop
					
					tmp_ascval = .get_TextMatrix(0, 0)

                    tmp = 0

                    ' AsciValuesOfSplChar holds one comma-separated code per character position.
                    ' Example: text "ab" with list "97,99" gives 97 = 97 for "a", but 98 <> 99 for
                    ' "b", so tmpstr_diffasc becomes "99,".
                    tmpstr1 = Split(Diffasc_charstr, ",")
                    ' An empty code list gives itr = -1, so the loop exits on the first character
                    ' and nothing is compared.
                    If Diffasc_charstr = "" Then
                        itr = -1
                    Else
                        itr = UBound(tmpstr1)
                    End If
                    Do While Len(tmp_ascval) > 0
                        tmpchar = Mid(tmp_ascval, 1, 1)
                        Try
                            ' A character that Asc cannot convert counts as code 0, which differs
                            ' from any nonzero expected code.
                            tmpasc = Asc(tmpchar)
                        Catch ex1 As Exception
                            tmpasc = 0
                        End Try

                        ' Comparison stops when either the text or the code list runs out. Extra
                        ' characters or extra codes are never checked.
                        If tmp > itr Then Exit Do
                        If tmpasc <> CDbl(tmpstr1(tmp)) Then tmpstr_diffasc = tmpstr_diffasc & tmpstr1(tmp) & ","
                        tmp = tmp + 1
                        tmp_ascval = Mid(tmp_ascval, 2)
                    Loop

                    If tmpstr_diffasc <> "" Then tmpstr_diffasc = "Asc chk failed " & tmpstr_diffasc
                    ' A code mismatch takes priority over the unreadable-character check. The log
                    ' records whether tmpmsg was blank, then a repair is shown and the program
                    ' ends.
                    If tmpstr_diffasc <> "" Then
                        If tmpmsg <> "" Then
                            SpecialErrorMsgLog("ASC CHK FAILED", "ChkForSpecialCharacters_Error2", "msgStr=NONBLANKASC:" & tmpstr_diffasc)

                        Else
                            SpecialErrorMsgLog("ASC CHK FAILED", "ChkForSpecialCharacters_Error2", "msgStr=BLANKASC:" & tmpstr_diffasc)
                        End If
                        saral_repair(65, Me, "Regional Settings error:- Untick Beta", "SHOW")
                        endProg("ChkForSpecialCharacters_Error2")
                        Exit Sub
                    End If
					
					' Unreadable characters end the program. The message depends on the earlier
					' language flag, and a dialog is shown only when running visibly and
					' RecreateMISAutoContinue is False. Both connections are closed first.
					If tmpmsg <> "" Then
                        If AdvanceTab_SettingsError = 1 Then
                            msglog("Following special characters could not be read '" & tmpmsg & "'. And also regional setting not proper" & Space(10) & "ChkForSpecialCharacters_Error")
                            saral_repair(40, Me, "Regional Settings error (Language-" & tmpstr & ")", "SHOW")
                        Else
                            msglog("Following special characters could not be read '" & tmpmsg & "'" & Space(10) & "ChkForSpecialCharacters_Error")
                            If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then
                                MsgBoxvb6("There is a serious error in the operating system settings which may lead to wrong tax calculation. Hence, 'Welrezo CA-ERP' will close now. Contact Welrezo's Customer Care for further assistance.", MsgBoxStyle.Critical, "Welrezo CA-ERP")
                            End If
                        End If
						If condue.State = 1 Then
							condue.Close()
						End If
						If ConOthersMain.State = 1 Then
							ConOthersMain.Close()
						End If
						endProg("ChkForSpecialCharacters_Error")
					End If
					
                    Me.Controls.Remove(Me.Controls.Item("MsfgConvertedMdb"))
				End With
			End If
			
            ' Converting the Double to text uses the current culture. With a comma decimal symbol
            ' it reads "-25,22", which does not equal "-25.22", so AutoRepair.exe is started with
            ' "52#NO$Change Decimal Symbol".
            RegionalSettingVal = -25.22
			If Not Trim(RegionalSettingVal) = "-25.22" Then
				CheckAndShell(curdir1 & "\AutoRepair.exe", "" & "52" & "#" & "NO" & "$" & "Change Decimal Symbol")
                SpecialErrorMsgLog("Regional Settings for Decimal Symbol was Improper", "ChkForSpecialCharacters_Error", "i = " & RegionalSettingVal)
			End If
			
		Catch ex As Exception
            msglog(Err.Description & Space(10) & "ChkForSpecialCharacters_Error")
            close_recordsetcommon(RsTmp)
		End Try
	End Sub
	
	''' <summary>
	''' Closes the browser pop-up and e-return forms if they are loaded. A form whose handle is not
	''' yet created is selected before Close.
	''' </summary>
	Sub ChkAndUnload_frmEreturnSubmitform()
		On Error GoTo ErrHandler
		
		If IsFormLoaded("frmVbBrowserPopUp") Then
			If frmVbBrowserPopUp.IsHandleCreated = False Then
				frmVbBrowserPopUp.Select()
			End If
			frmVbBrowserPopUp.Close()
		End If
		
		If IsFormLoaded("frmEreturnSubmit") Then
			' The page-error timer is disabled before the form is closed, and loading is checked
			' again afterwards.
			frmEreturnSubmit.tmr_webPage_error.Enabled = False
			If IsFormLoaded("frmEreturnSubmit") Then
				' AvoidfrmActivated is 1 only while Select runs and is reset before Close.
				AvoidfrmActivated = 1
				If frmEreturnSubmit.IsHandleCreated = False Then
					frmEreturnSubmit.Select()
				End If
				AvoidfrmActivated = 0
				frmEreturnSubmit.Close()
			End If
		End If
		Exit Sub
ErrHandler: 
		msglog(Err.Description & Space(10) & "ChkAndUnload_frmEreturnSubmitform")
	End Sub
	
	''' <summary>
	''' strStatus is expected as status&lt;SEP&gt;computer name&lt;SEP&gt;application path. When
	''' InstalledSetupOption is 2, nothing is shown or changed.
	''' </summary>
	Public Sub SetUpdateStatus(ByVal strStatus As String)
		Dim SetUpdate_Here As Boolean = False
		Dim strText1, strText As String
		Dim arrStaus() As String
		Dim arrParts() As String
		Dim i1 As Integer
		Dim fileObj As Scripting.FileSystemObject
		Dim chk, AppPath As String
        Dim globalconstname As String
		
		On Error GoTo ErrHandler
		If InstalledSetupOption = 2 Then Exit Sub
		chk = ""
		ReDim arrStaus(7)
		strText = ""
		fileObj = New Scripting.FileSystemObject
		
		' The UpdInfo.txt section that is read depends on GST_Software.
		If GST_Software = 1 Then
			globalconstname = "UPDATE OPTIONS_GST"
		Else
			globalconstname = "UPDATE OPTIONS"
		End If
		
		' The menu caption is reset on every call and becomes "Install Update" only for
		' downloaded-but-not-installed states.
		MDIItax.mnuHelpArray(CShort(menu_index(MDIItax.mnuHelpArray, "DOWNUPDATE"))).Text = "Download update"
		' If ChkInst.txt exists, the status string is not parsed at all, and Tag receives it
		' unchanged.
		If fileObj.FileExists(curdir1 & "\ChkInst.txt") = True Then
			chk = "Update downloaded - click to install"
			strText = CurDir1 & "\icons\danger.bmp"
			MDIItax.mnuHelpArray(CShort(menu_index(MDIItax.mnuHelpArray, "DOWNUPDATE"))).Text = "Install Update"
		Else
			' The parts are read by fixed index, so the input needs at least two separators. With
			' fewer, ErrHandler catches the error and only logs it.
			arrParts = Split(strStatus, "<SEP>", -1, CompareMethod.Text)
			
			If strStatus = "" Then
				i1 = -1
			Else
				i1 = UBound(arrParts)
			End If
			
			strStatus = arrParts(0)
			strText1 = arrParts(1)
            AppPath = arrParts(2)
			
			' A leading "$%MINORRELOAD$%" triggers the reload and is then stripped. For example,
			' "$%MINORRELOAD$%YES" leaves "YES".
			If VB.Left(strStatus, Len("$%MINORRELOAD$%")) = "$%MINORRELOAD$%" Then
				ReloadFilesForMinorUpdate()
				strStatus = Mid(strStatus, Len("$%MINORRELOAD$%") + 1)
			End If
			
			' "Here" means the computer name matches and the path equals the long form of curdir1,
			' then "?", then the long form of its UNC name, compared trimmed and
			' case-insensitively.
			If UCase(Trim(strText1)) = UCase(Trim(GetAppPCName())) And UCase(Trim(AppPath)) = UCase(Trim(ConvertToLongPath(curdir1) & "?" & ConvertToLongPath(CommonObj.GetGivenPathUNCname_InDll(curdir1)))) Then
				SetUpdate_Here = True
			End If
			
			If SetUpdate_Here Then
				'-- now we are inside the server where the install folder is the same
				
				If UCase(Trim(strStatus)) = "NO" Then
					chk = "An update is available for the software - click to start the update process"
					strText = CurDir1 & "\icons\danger.bmp"
					
				ElseIf UCase(Trim(strStatus)) = "ON" Then 
					chk = "Software update is in progress"
					strText = CurDir1 & "\icons\Tick.bmp"
					
				ElseIf UCase(Trim(strStatus)) = "YES" Then 
					chk = "Software is up-to-date"
					strText = CurDir1 & "\icons\Tick.bmp"
					
				ElseIf UCase(Trim(strStatus)) = "PENDING" Then 
					
					chk = "Update is incomplete - click to resume"
					strText = CurDir1 & "\icons\danger.bmp"
				ElseIf UCase(Trim(strStatus)) = "INSTALL" Then 
					
					chk = "Update downloaded - click to install"
					strText = CurDir1 & "\icons\danger.bmp"
					MDIItax.mnuHelpArray(CShort(menu_index(MDIItax.mnuHelpArray, "DOWNUPDATE"))).Text = "Install Update"
					
				ElseIf UCase(Trim(strStatus)) = "NONET" Then 
					chk = "Internet is not available to check for updates"
                    ' When field 2 of the section equals 4, "1" is appended, so the status stored
                    ' in Tag becomes "NONET1".
                    If FileReadWrite(curdir1 & "\UpdInfo.txt", 0, 7, globalconstname, "R", arrStaus, "", Nothing, 0, "", False, False, "SetUpdateStatus", False, Nothing) Then
						If arrStaus(2) = 4 Then
							strStatus = strStatus & "1"
						End If
					End If
					strText = CurDir1 & "\icons\danger.bmp"
					
				End If
			Else
				' On other machines "NONET" and any unknown status leave chk empty, which hides
				' the icon below.
				If UCase(Trim(strStatus)) = "NO" Then
					chk = "An update is available for the software - click to start the update process"
					strText = CurDir1 & "\icons\danger.bmp"
					
				ElseIf UCase(Trim(strStatus)) = "ON" Then 
					chk = "Download of update is in progress in computer '" & strText1 & "'. Click on the picture for more details."
					strText = CurDir1 & "\icons\Tick.bmp"
					
				ElseIf UCase(Trim(strStatus)) = "YES" Then 
					chk = "Software update is in progress. Click on the picture for more details."
					strText = CurDir1 & "\icons\Tick.bmp"
					
				ElseIf UCase(Trim(strStatus)) = "PENDING" Then 
					
					chk = "Download of update is stopped in computer '" & strText1 & "'. Click on the picture for more details."
					strText = CurDir1 & "\icons\danger.bmp"
				ElseIf UCase(Trim(strStatus)) = "INSTALL" Then 
					
					chk = "Update installation pending in computer '" & strText1 & "'. Click on the picture for more details."
					strText = CurDir1 & "\icons\danger.bmp"
					MDIItax.mnuHelpArray(CShort(menu_index(MDIItax.mnuHelpArray, "DOWNUPDATE"))).Text = "Install Update"
				End If
			End If
			
		End If
		
		If Not chk = "" Then
            ' Field 3 holds the last check time. A period is added if chk lacks one, then the time
            ' is appended as dd-MMM-yy and hh:mm tt.
            If FileReadWrite(curdir1 & "\UpdInfo.txt", 0, 7, globalconstname, "R", arrStaus, "", Nothing, 0, "", False, False, "SetUpdateStatus1", False, Nothing) Then
                If Trim(arrStaus(3)) <> "" Then
                    If VB.Right(RTrim(chk), 1) <> "." Then
                        chk = RTrim(chk) & "."
                    End If
                    chk = chk & " Last checked on: " & Format(CDate(Trim(arrStaus(3))), "dd-MMM-yy") & ", at: " & Format(CDate(Trim(arrStaus(3))), "hh:mm tt")
                End If
            End If
			
			ToolTip1.SetToolTip(PicDownloadUpdate, Trim(chk))
			' Tag keeps the final status, including any stripped prefix or appended "1".
			PicDownloadUpdate.Tag = strStatus
			PicDownloadUpdate.Image = ImageFromFile(strText)
			PicDownloadUpdate.Visible = True
			
            ' Works in twips: it right-aligns the icon with the right edge of cmbArray(0) inside
            ' Frame2, 30 twips in, and centres it vertically on shpassessborder.
            PicDownloadUpdate.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Frame2.Left) + VB6.PixelsToTwipsX(cmbArray(0).Left) + VB6.PixelsToTwipsX(cmbArray(0).Width) - VB6.PixelsToTwipsX(PicDownloadUpdate.Width) - 30)
            PicDownloadUpdate.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(shpassessborder.Top) + (VB6.PixelsToTwipsY(shpassessborder.Height) / 2 - VB6.PixelsToTwipsY(PicDownloadUpdate.Height) / 2))
			
		Else
			PicDownloadUpdate.Visible = False
		End If
		
		Exit Sub
		
ErrHandler: 
		msglog(Err.Description & Space(10) & "SetUpdateStatus")
		
	End Sub
	
	''' <summary>
	''' Reopens OthersMain.mdb read-only, reloads messages into the grid, re-reads the constants and
	''' rule files (plus GSP responses for GST), then records the minor batch number. If the
	''' database will not open, it returns without reloading.
	''' </summary>
	Private Sub ReloadFilesForMinorUpdate()
		Dim hline(25) As String
		Dim OthersMain As ADODB.Connection
		
		On Error GoTo ErrHandler
		
		OthersMain = New ADODB.Connection
        ChkAndReplace_SKTSANfile(curdir1 & "\miscdb\OthersMain.mdb")
		If OpenCon_ReadonlyMdb(OthersMain, curdir1 & "\miscdb\OthersMain.mdb", False, False) = False Then Exit Sub
        mDbMsgsToGrid(OthersMain, "ReloadFilesForMinorUpdate")
		
        FileReadWrite(curdir1 & "\Miscdb\GlobalConstant.txt", True, 25, "", "RA", hline, "", MDIItax.msfgGlobalConstants, "", "", False, False, "ReloadFilesForMinorUpdate", True, globconst_Dicnry)
        FileReadWrite(curdir1 & "\Miscdb\ITR_Messages_Rules.txt", True, 25, "", "RA", hline, "", MDIItax.msfg_ITRmsgs, "", "", False, False, "ReloadFilesForMinorUpdate1", False, Nothing)
		
		If GST_Software = 1 Then
            FileReadWrite(curdir1 & "\Miscdb\GSPResponse.txt", True, 25, "", "RA", hline, "", MDIItax.msfgGSP_Response, "", "", False, False, "ReloadFilesForMinorUpdate1", True, GSPR_response)
		End If
		
        CheckAndAddMinorBatchNumber()

        If OthersMain.State = 1 Then OthersMain.Close()
        OthersMain = Nothing
		' hline is one buffer reused by every read above and is cleared once at the end.
		Array.Clear(hline, 0, hline.Length)
		Exit Sub
		
ErrHandler: 
		msglog(Err.Description & Space(10) & "ReloadFilesForMinorUpdate")
		' On any error the connection is closed through the shared helper, whatever state it
		' reached.
		close_adodbconnection_common(OthersMain, True)
	End Sub
	
    ''' <summary>
    ''' All handling is delegated to the menu's update routine; errors are only logged.
    ''' </summary>
    Private Sub PicDownloadUpdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicDownloadUpdate.Click
        On Error GoTo ErrHandler

        mnuUpDate_click()

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "PicDownloadUpdate_Click")
    End Sub

End Class
