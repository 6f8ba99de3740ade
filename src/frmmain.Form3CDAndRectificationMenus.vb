' Handles the 3CD form menus, the GST response grid load, the GSTR-2B quarterly menu visibility, a
' one-time Excel version notice, a Chrome version check, and the Rectified and Defective status of
' the open file. The two rectification menu handlers ask can_change_filetype first, then call
' RectificationReturn or RectificationDefectivereturn. Those procedures keep the status in msfg1
' cells (2,4) and (6,9), clear cell (2,19), call DeleteFinaliseIdentity, flag the file as edited,
' and finally refresh the icons and label. When ay_First_part is below 2015 the user is prompted
' first. On Yes, the open handle is closed and the file is saved through saveselect with curfile
' emptied; if no new name results, the old status and name are put back.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.ServiceModel
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Disables its own menu item while ShowITRForms runs in "XML" mode with option 3, so a second
	''' click cannot start it again. The item is re-enabled on both the normal path and the error
	''' path.
	''' </summary>
	Public Sub mnuform3CDeR_Click_Event(Optional ByVal from3cddataentry As Boolean = False, Optional ByRef RefTblName As String = "", Optional ByRef frm3cdunloaddone As Byte = 0, Optional ByRef AvoidDepreciationPF As Byte = 0)
		On Error GoTo ErrHandler
		
		' Returns before any state changes when CheckReadOnlyFile is true, so the menu item is
		' left enabled.
		If CheckReadOnlyFile Then Exit Sub
		FrmXML.Visible = False
		mnuform3CDeR.Enabled = False
		' ref_table_name is cleared on every call; a caller's table name reaches ShowITRForms only
		' through RefTblName.
		ref_table_name = ""
		ShowITRForms("Form3CD", True, 1, "XML", 3, from3cddataentry, RefTblName, frm3cdunloaddone, AvoidDepreciationPF)
        mnuform3CDeR.Enabled = True
		Exit Sub
ErrHandler: 
        msglog(Err.Description & Space(10) & "mnuform3CDeR_Click_Event", False, True)
        mnuform3CDeR.Enabled = True
	End Sub
	
	''' <summary>
	''' Follows the same flow as mnuform3CDeR_Click_Event, but uses "DOC" mode with option 0. It has
	''' no read-only check and does not hide FrmXML.
	''' </summary>
	Public Sub mnuform3CDshow_Click_Event(Optional ByVal from3cddataentry As Boolean = False, Optional ByRef RefTblName As String = "", Optional ByRef frm3cdunloaddone As Byte = 0, Optional ByRef AvoidDepreciationPF As Byte = 0)
		On Error GoTo ErrHandler
		mnuform3CDshow.Enabled = False
		ref_table_name = ""
		ShowITRForms("Form3CD", True, 1, "DOC", 0, from3cddataentry, RefTblName, frm3cdunloaddone, AvoidDepreciationPF)
		mnuform3CDshow.Enabled = True
		Exit Sub
ErrHandler: 
        msglog(Err.Description & Space(10) & "mnuform3CDshow_Click_Event", False, True)
        mnuform3CDshow.Enabled = True
	End Sub
	
	Public Sub GSP_response_txt_load()
		On Error GoTo ErrHandler
		' Each call replaces MDIItax.msfgGSP_Response with a new grid. FileReadWrite then fills it
		' from Miscdb\GSPResponse.txt under curdir1, using file number 25, which is closed right
		' after.
		MDIItax.msfgGSP_Response = New winhidegrid
		Dim gsp_response_Array(25) As String
		FileReadWrite((curdir1 & "\Miscdb\GSPResponse.txt"), True, 25, "", "RA", gsp_response_Array, "", MDIItax.msfgGSP_Response, "", "", False, False, "frmmmain_Form_Load1", True, GSPR_response)
		FileClose(25)
		Exit Sub
ErrHandler: 
        msglog(Err.Description & Space(10) & "GSP_response_txt_load", False, True)
	End Sub
	
	''' <summary>
	''' Only makes the quarterly GSTR-2B menu items visible and never hides them, so items shown by
	''' an earlier call stay shown. The frmfbt item is changed only when frmfbtflag is true.
	''' </summary>
	Public Sub Setgstr2b_Qrtrmenu(Optional ByRef frmfbtflag As Boolean = False)
		Dim i As Integer
		Dim qrtr As String
		
		On Error GoTo ErrHandler
		If ChkArray(10).CheckState = System.Windows.Forms.CheckState.Checked Then
            qrtr = UCase(Trim(get_result_from_formula(msfg1, GetGlobalConstantValue("GetGSTCurMonth"))))
			
			For i = 0 To lst_qrmp.Items.Count - 1
				If lst_qrmp.GetItemChecked(i) Then
					' A quarter matches when its list text, upper-cased, names the quarter ending
					' in the current GST month. For example, current month "June" gives qrtr
					' "JUNE", which matches a checked "April - June". The loop stops at the first
					' match.
					If (UCase(lst_qrmp.Items(i)) = "APRIL - JUNE" And qrtr = "JUNE") Or (UCase(lst_qrmp.Items(i)) = "JULY - SEPTEMBER" And qrtr = "SEPTEMBER") Or (UCase(lst_qrmp.Items(i)) = "OCTOBER - DECEMBER" And qrtr = "DECEMBER") Or (UCase(lst_qrmp.Items(i)) = "JANUARY - MARCH" And qrtr = "MARCH") Then
						mnuGSTR2ereturnArr(menu_index(mnuGSTR2ereturnArr, "DOWNLOAD_GSTR2B_QRTR_EXCEL")).Visible = True
						mnuGSTR2ereturnArr(menu_index(mnuGSTR2ereturnArr, "2BQRTR_GETDATAGSTN")).Visible = True
						If frmfbtflag Then frmfbt.mnusubGSTJson(menu_index(frmfbt.mnusubGSTJson, "2BQRTR_GETDATAGSTN")).Visible = True
						Exit For
					End If
				End If
			Next 
		End If
		Exit Sub
ErrHandler: 
        msglog(Err.Description & Space(10) & "Setgstr2b_Qrtrmenu")
	End Sub
	
	' This Function Is written to Show the Message to the User If Excel Version Is
	' Less Than Or Equal To 2007.
	Private Sub call_upgradeExcelMsg()
		Dim MSOfficeVer As String
		Dim ExcelVer As String
		Dim checkCompInfoRData As String = ""
		
		On Error GoTo ErrHandler
		
		' The notice is considered only when every nested condition holds and the
		' "ExcelUpgradeMsgShown" flag in the user-info grid is still 0.
		If BigFirmLic = 0 Then
			If ExeRunningInHiddenMode = 0 And Not RecreateMISAutoContinue Then
				If OneTimeProc = 2 Then
					If IsFirtsCopyOpen = 1 Then
						Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "ExcelUpgradeMsgShown", checkCompInfoRData, "")
						
						If Val(checkCompInfoRData) = 0 Then
							MSOfficeVer = Get_MSoffice_version("Excel.Application")
							If InStr(1, MSOfficeVer, "Microsoft Excel", CompareMethod.Text) > 0 Then
								If InStr(1, MSOfficeVer, ">") > 0 Then MSOfficeVer = Replace(MSOfficeVer, ">", " ")
								
								' The version is the text after the last space, after any ">" has
								' been turned into a space. For example, "Microsoft Excel 2007"
								' gives 2007, which is shown the notice, while 2010 is not. A
								' trailing space gives an empty string, Val 0, and no notice.
								ExcelVer = VB.Mid(MSOfficeVer, InStrRev(MSOfficeVer, " ") + 1)
								If Val(ExcelVer) > 0 And Val(ExcelVer) <= 2007 Then
									' impcon is set before the modal frmblankforms opens and is
									' reset to 0 once it closes.
									impcon = 49
									frmblankforms.ShowDialog()
									If Not IsFormLoaded("frmblankforms") Then Disposeforms(frmblankforms)
									impcon = 0
									' Saving "1" makes Val(checkCompInfoRData) nonzero on later
									' calls, so the notice appears at most once per saved grid.
									Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "ExcelUpgradeMsgShown", "1", "")
								End If
							End If
						End If
					End If
				End If
			End If
		End If
		
		Exit Sub
		
ErrHandler: 
        msglog(Err.Description & Space(10) & "call_upgradeExcelMsg")
	End Sub
	
	Private Sub Export_gstr2a_invoices()
		On Error GoTo ErrHandler
		Dim charts_row_count As String = ""
		frmfbt.ExportFormatToExcel_GST(True, "3.80.*.00.00.00", True, "", False, False, charts_row_count, 1)
		Exit Sub
ErrHandler: 
        msglog(Err.Description & Space(10) & "Export_gstr2a_invoices")
	End Sub
	
	Public Sub checkchromeversion()
		Dim chromeversion, lastusedchromever As String
		Dim lastusedchromefilename As String = ""
		On Error GoTo ErrHandler
		' When InstalledSetupOption is 2, the check runs only if the "OTHERS" feature is
		' available.
		If InstalledSetupOption = 2 Then
			If Not ChkFeatureAvailable(Me, "OTHERS", True, False) Then
				Exit Sub
			End If
		End If
		lastusedchromever = get_lastused_chromeversion(lastusedchromefilename)
        chromeversion = GetChromeVersion()
		' Val reads only the leading number, so "121.0.6167.85" counts as 121. A readable version
		' below 99 ends the check. A version of 0 (unreadable) goes on to the comparison.
		If Val(chromeversion) <> 0 And Val(chromeversion) < 99 Then
			Exit Sub
		End If
		' Runs the driver check when the version or the stored driver file name differs. For
		' example, last used 120 with "chromedriver_120.exe" against current 121 triggers it; 121
		' with "chromedriver_121.exe" does not.
		If Val(lastusedchromever) <> Val(chromeversion) Or lastusedchromefilename <> "chromedriver_" & Val(chromeversion) & ".exe" Then
            LoginToIT_Chrom("OTPCHROMEDRIVERCHK")
		End If
		Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "checkchromeversion")
    End Sub

    Public Sub mnuRectificationReturn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRectificationReturn.Click
        'CMMID:A187 org.code.Adding event handler
        Dim selectrectified As Boolean

        On Error GoTo ErrHandler

        Newfileonmenuclick = 0
        ' Appends a path marker to proc_stack: ">cn" here and ">co" for the defective handler.
        proc_stack = proc_stack + ">cn"


        ' selectrectified comes back from can_change_filetype and, when true, forces
        ' RectificationReturn to set the status.
        If Not can_change_filetype("Rectified", selectrectified) Then Exit Sub


        RectificationReturn(selectrectified)

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnuRectificationReturn_Click")
    End Sub

    Public Sub mnuRectificationDefective_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRectificationDefective.Click
        'CMMID:A187 org.code.Adding event handler
        Dim selectdefectrectified As Boolean

        On Error GoTo ErrHandler


        Newfileonmenuclick = 0
        proc_stack = proc_stack + ">co"


        If Not can_change_filetype("Defect rectified", selectdefectrectified) Then Exit Sub


        RectificationDefectivereturn(selectdefectrectified)

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "mnuRectificationDefective_Click")
    End Sub

    Public Sub RectificationReturn(Optional ByVal selectrectified As Boolean = False)
        Dim defectd As Boolean
        Dim t As Byte
        Dim fnum(0) As Integer
        Dim fname As String
        On Error GoTo ErrHandler

        ' Sets Rectified when a file is open and the form is either not Rectified yet or Rectified
        ' and Defective, or when forced. Otherwise the else branch may clear the status.
        If (Not msfg1.get_TextMatrix(2, 4) = "Rectified" And Not curfile = "") Or (msfg1.get_TextMatrix(2, 4) = "Rectified" And msfg1.get_TextMatrix(6, 9) = "Defective" And Not curfile = "") Or selectrectified = True Then


            ' From 2015 on, no prompt is shown. ForRectifiedReturn is set to 1 and the Defective
            ' mark is dropped, which turns a defective rectification into a plain one.
            If (Val(ay_First_part) >= 2015) Then
                ForRectifiedReturn = 1
                msfg1.set_TextMatrix(2, 4, "Rectified")
                msfg1.set_TextMatrix(6, 9, "")
                ' Exclude Form3CEB If The Form Is Rectified Or Revised/Rectified
                DeleteFinaliseIdentity(True)

                msfg1.set_TextMatrix(2, 19, "")
                ' A default filing date is applied only when the checkbox is unchecked, cell
                ' (5,19) is blank and defaultfillingdate is true. formtogrid then copies the form
                ' into msfg1.
                If chkfillingdate.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    If Trim(msfg1.get_TextMatrix(5, 19)) = "" Then
                        If defaultfillingdate Then
                            chkfillingdate.CheckState = System.Windows.Forms.CheckState.Checked
                            formtogrid(Me, msfg1)
                        End If
                    End If
                End If
                setflags_forfile_edit(False)
            Else
                t = MsgWelrezo(msgId:="630", MsgBox2:="Since the form for A.Y. 2014-15 is filed on the basis of old return, you cannot rectify the form manually.")
                ' Cancel exits before any cell is written, so the grid is left exactly as it was.
                If t = MsgBoxResult.Cancel Then Exit Sub
                msfg1.set_TextMatrix(2, 4, "Rectified")
                If msfg1.get_TextMatrix(6, 9) = "Defective" Then
                    defectd = True
                    msfg1.set_TextMatrix(6, 9, "")
                End If

                DeleteFinaliseIdentity() 'CMMID: Form3CEB-A30
                msfg1.set_TextMatrix(2, 19, "")
                setflags_forfile_edit(False)
                If t = MsgBoxResult.Yes Then
                    ' -120 is the value this code gives openfnumber once its handle is closed, so
                    ' an already closed file is not closed twice.
                    If Not openfnumber = -120 Then
                        fnum(0) = openfnumber
                        FileClose(fnum)
                        openfnumber = -120
                    End If
                    fname = curfile
                    curfile = ""
                    setflags_forfile_edit(False)
                    saveselect(False, "", "", False)
                    ' curfile still empty after saveselect means no file name was set. Then a
                    ' former Defective mark is restored (Rectified stays set), or Rectified is
                    ' cleared, and the old name comes back.
                    If curfile = "" Then
                        If defectd Then
                            msfg1.set_TextMatrix(6, 9, "Defective")
                        Else
                            msfg1.set_TextMatrix(2, 4, "")
                        End If
                        curfile = fname
                    End If
                Else
                    If t = MsgBoxResult.No Then
                        setflags_forfile_edit(False)
                    End If
                End If
            End If
            ' Reque: Want To Hide These Icons In Tiny + ITR 6 Soft File mode. And reason is that
            ' These are not required in TINY can show ITR 6 Icons and concept of rectified and revised return
            ' not applicable for tiny.
            ' So Hide the Icons at File load.
            ereturnsatge_icons_hide()
            RevisedRetificationLabel()
        Else
            If curfile = "" Then
                msgWelreZo(msgId:="631")
            Else
                ' Turning the status off applies only to a plain rectification; a Rectified and
                ' Defective form is left unchanged here.
                If msfg1.get_TextMatrix(2, 4) = "Rectified" And Not Trim(msfg1.get_TextMatrix(6, 9)) = "Defective" Then
                    msfg1.set_TextMatrix(2, 4, "")
                    RevisedRetificationLabel()
                    setflags_forfile_edit(False)
                End If
            End If
        End If

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "RectificationReturn")
    End Sub
		
	Public Sub RectificationDefectivereturn(Optional ByVal selectdefectrectified As Boolean = False)
		Dim rctfed As Boolean
		Dim t As Byte
		Dim fnum(0) As Integer
		Dim fname As String
        On Error GoTo ErrHandler

        ' And binds tighter than Or, so this reads as (not Defective and a file is open) or
        ' forced.
        If msfg1.get_TextMatrix(6, 9) <> "Defective" And Not curfile = "" Or selectdefectrectified = True Then
            If (Val(ay_First_part) >= 2015) Then
                ' ForRectifiedReturn 2 marks the defective case. Cell (6,9) becomes Defective and
                ' (2,4) becomes Rectified, because a defective return is always also rectified.
                ForRectifiedReturn = 2
                msfg1.set_TextMatrix(6, 9, "Defective")

                msfg1.set_TextMatrix(2, 4, "Rectified")
                ' Exclude Form3CEB If The Form Is Rectified Or Revised/Rectified
                DeleteFinaliseIdentity(True)
                msfg1.set_TextMatrix(2, 19, "")
                If chkfillingdate.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    If Trim(msfg1.get_TextMatrix(5, 19)) = "" Then
                        If defaultfillingdate Then
                            chkfillingdate.CheckState = System.Windows.Forms.CheckState.Checked
                            formtogrid(Me, msfg1)
                        End If
                    End If
                End If
                setflags_forfile_edit(False)
            Else
                t = MsgWelrezo(msgId:="1068", MsgBox2:="Since the form for A.Y. 2014-15 is filed on the basis of old return, you cannot rectify the form manually.")
                If t = MsgBoxResult.Cancel Then Exit Sub
                msfg1.set_TextMatrix(6, 9, "Defective")
                ' rctfed records whether Rectified was already set, so a failed save below clears
                ' (2,4) only if this call added it.
                If msfg1.get_TextMatrix(2, 4) = "Rectified" Then
                    rctfed = True
                End If
                msfg1.set_TextMatrix(2, 4, "Rectified")
                DeleteFinaliseIdentity() 'CMMID: Form3CEB-A30
                msfg1.set_TextMatrix(2, 19, "")
                If t = MsgBoxResult.Yes Then
                    If Not openfnumber = -120 Then
                        fnum(0) = openfnumber
                        FileClose(fnum)
                        openfnumber = -120
                    End If
                    fname = curfile
                    curfile = ""
                    setflags_forfile_edit(False)
                    saveselect(False, "", "", False)
                    ' If saveselect left curfile empty, the Defective mark is removed, Rectified
                    ' is cleared only if it was new, and the previous file name is restored.
                    If curfile = "" Then
                        msfg1.set_TextMatrix(6, 9, "")
                        If Not rctfed Then
                            msfg1.set_TextMatrix(2, 4, "")
                        End If
                        curfile = fname
                    End If
                Else
                    If t = MsgBoxResult.No Then
                        setflags_forfile_edit(False)
                    End If
                End If
            End If
            ' Reque: Want To Hide These Icons In Tiny + ITR 6 Soft File mode. And reason is that
            ' These are not required in TINY can show ITR 6 Icons and concept of rectified and revised return
            ' not applicable for tiny.
            ' So Hide the Icons at File load.
            ereturnsatge_icons_hide()
            RevisedRetificationLabel()
        Else
            If curfile = "" Then
                msgWelreZo(msgId:="1066")
            Else
                ' Turning off a defective status clears both cells, so the form goes back to not
                ' rectified rather than plain Rectified.
                If msfg1.get_TextMatrix(6, 9) = "Defective" Then
                    msfg1.set_TextMatrix(6, 9, "")
                    msfg1.set_TextMatrix(2, 4, "")
                    RevisedRetificationLabel()
                    setflags_forfile_edit(False)
                End If
            End If
        End If

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "RectificationDefectivereturn")
    End Sub
		
    Public Sub saveparentfile()
        On Error GoTo ErrHandler
        ' Does nothing when GST_Software is 1.
        If GST_Software = 1 Then
            Exit Sub
        End If
        ' strchildcellval is written into cell (8,21) and the file is marked edited before
        ' saveselect, so the save includes that value. endProg runs only after the save.
        msfg1.set_TextMatrix(8, 21, strchildcellval)
        setflags_forfile_edit(False)

        Call saveselect(False, "", "", False)
        endProg("saveparentfile")
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "saveparentfile")
    End Sub
	
End Class
