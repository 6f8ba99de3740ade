' Runs the main form's startup once and filters its command keys. Loading follows a fixed order.
' It loads icons and text-file constants into hidden grids and takes the database password from
' those constants. It then checks registration and the count of open copies, which decides whether
' the others and pincode databases come from a local application-data folder or the install
' folder. After setting up the main grid, backups and autorecover, it either runs a hidden-mode
' task and ends the program or finishes captions, the offer frame and web updates, then forces
' layout through the resize and activate handlers.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports Microsoft.Win32
Imports TelvaNix.modFunction3
Imports TelvaNix.modTB
Imports System.IO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6


Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Close button for the error window; its icon is set from the icons folder during manual load.
    ''' </summary>
    Public WithEvents _cmdErrorWindow_1 As System.Windows.Forms.Button
    ''' <summary>
    ''' Minimize button for the error window; its icon is also loaded from file during manual load.
    ''' </summary>
    Public WithEvents _cmdErrorWindow_0 As System.Windows.Forms.Button
	
	''' <summary>
	''' Call this only after the form's controls exist. Every call registers the form name, but
	''' everything after the IsFrmMainLoad guard runs only once. Any runtime error jumps to the
	''' handler at the end, which restores caniE, closes an open file and logs the error.
	''' </summary>
	Public Sub form_Load_manual()
        On Error GoTo Error_Renamed
        set_loadedformslist(Me.Name)
        ' The flag is set straight after the check, so a second call returns here before touching
        ' grids, databases or the program's exit path.
        If IsFrmMainLoad = 1 Then Exit Sub
        IsFrmMainLoad = 1
        Dim objFSO As New Scripting.FileSystemObject
        Dim intFile As Integer
        Dim closefile As Integer
        Dim arr(25) As String
        Dim arr_undogrid As New Collection
        Const sMod As String = "frmmmain_Form_Load"
        Dim builtdate As String
        Dim strDbName As String = ""
        Dim sname As String = ""
        Dim cango As Boolean
        Dim gstFileCount As Integer

        txtinput.AutoSize = False

        ' Passing an empty string fetches version details for the running executable.
        Fileversion_Info = getFileversionInfo("")

        ' Captured so the error handler can put caniE back to its value on entry.
        cango = caniE
        _cmdErrorWindow_1.BackgroundImage = ImageFromFile(curdir1 & "\icons\x.ico")
        _cmdErrorWindow_0.BackgroundImage = ImageFromFile(curdir1 & "\icons\minimize.ico")
        picSplBusinessHelp(0).Image = ImageFromFile(curdir1 & "\Icons\cellHelp.ico")
        picSplBusinessHelp(1).Image = ImageFromFile(curdir1 & "\Icons\cellHelp.ico")
        picSplBusinessHelp(2).Image = ImageFromFile(curdir1 & "\Icons\cellHelp.ico")
        pbdemohelp.Image = ImageFromFile(curdir1 & "\Icons\cellHelp.ico")
        cmdErrorWindow(2).Image = ImageFromFile(curdir1 & "\Icons\assinfo2.bmp")

        ' The window icon differs between the two software variants: 0 uses the tax icon and 1
        ' uses the GST icon.
        If GST_Software = 0 Then
            Icon = New System.Drawing.Icon(curdir1 & "\Icons\Tax.ico")
        Else
            Icon = New System.Drawing.Icon(curdir1 & "\Icons\GST_win.ico")
        End If

        globvar_dicnty_set()

        ' These hidden grids must exist before FileReadWrite fills them and before any
        ' GetGlobalConstantValue lookup. The events grid starts empty with three columns.
        MDIItax.msfgGlobalConstants = New winhidegrid()
        MDIItax.msfgGSP_Response = New winhidegrid()
        MDIItax.msfgLast100Events = New winhidegrid()
        MDIItax.msfgLast100Events.Rows = 0
        MDIItax.msfgLast100Events.Cols = 3

        ' GlobalConstant.txt must be loaded here because the db_password lookup just below reads
        ' from it.
        FileReadWrite(curdir1 & "\Miscdb\GlobalConstant.txt", True, 25, "", "RA", arr, "", MDIItax.msfgGlobalConstants, "", "", False, False, sMod, True, globconst_Dicnry)
        FileReadWrite(curdir1 & "\Miscdb\ITR_Messages_Rules.txt", True, 25, "", "RA", arr, "", MDIItax.msfg_ITRmsgs, "", "", False, False, sMod & "1", False, Nothing)

        db_password = GetGlobalConstantValue("GC_db_password", "")

        If GST_Software = 1 Then
            GSP_response_txt_load()
        End If


        RetHdSLNOcall()

        Dim conObj As New ADODB.Connection
        ' The connection is used only to check for special characters and move database messages
        ' into a grid. It is then closed and released.
        OpenCon_ReadonlyMdb(conObj, curdir1 & "\miscdb\OthersMain.mdb", False, True, -1, False, False, 0)
        ChkForSpecialCharacters_Error(conObj)
        mDbMsgsToGridOledb("frmmain_Load", conObj)
        If conObj.State = 1 Then conObj.Close()
        conObj = Nothing

        cur_frmArrayIndex = -1 'no current form index

        LockedFile = False

        SetOTPFlag()

        If OneTimeProc = 1 Then

            DeletewebsiteBlockmsgtxt()
        End If
        
        Miscdb_Folder_Path = CurUserAPPpath


        'to trans misc db only at first startup after install software
        If (GST_Software = 1 And OneTimeProc_gst = 1 Or GST_Software = 0 And OneTimeProc_saral = 1 Or newUserdataCreated > 0) Then
            Trans_MiscDb(curdir1 & "\miscdb", True, True)
            DoOneTimeProcess = True
        End If

        is_registered(Me, True, sname, False)

        ' An unregistered copy skips the copy-limit and dbmain location checks and goes straight
        ' to opening the databases.
        If UnRegister = True Then GoTo L1
        Dim PCNamecount As String = ""
        ' sname comes from is_registered and PCNamecount comes back filled for the message. With a
        ' server licence the user may export the list of PCs; otherwise the one PC is named. A
        ' hidden or automatic run gets no message and carries on.
        If CheckMultipleCopyOpenLimit(sname, PCNamecount) = True Then
            If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then
                If IsServerLic > 0 Then
                    If MsgBoxvb6("Sorry! Software is currently running in maximum no. of permitted PCs. Therefore, another copy of the software cannot be opened now. Do you want the list of user PCs in which software is opened?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Welrezo") = MsgBoxResult.Yes Then
                        Export_SoftwareOpenedPCNameList(PCNamecount)
                    End If
                Else
                    MsgBoxvb6("Sorry! Software is currently running in other PC i.e., opened by " & PCNamecount & ". Therefore, another copy of the software cannot be opened now.", MsgBoxStyle.Exclamation, "Welrezo")
                End If
                endProg("frmMain_Form_Load3", False, False)
            End If
        End If

        ' Counted only after the copy-limit check, so a copy ended above is never added.
        AddSoftwareOpenCount()

        'When User data strted creating in local(system) instead of webserver, to protect dbmain struction from webserver free read write access by VB6 or external application.
        If InstalledSetupOption <> 2 And ExeRunningInHiddenMode <> 4 And ExeRunningInHiddenMode <> 8 Then
            ' Only for network or server-licence runs, and not for setup option 2 or hidden modes
            ' 4 and 8. If the dbmain copy fails, a licence count of 50 or more ends the program;
            ' smaller counts log strDbName and keep the original path.
            If STaxRunInNW Or IsServerLic > 0 Then
                If Checkwhthr_CopyDBmainToAppdata(strDbName) = True Then
                    dbmainInLocalAppdata = True
                Else
                    If CommonObj.ServerLicCount_InDll >= 50 Then
                        endProg("Frmmain_Load_AppdatadbmainCopy", False, False)
                        GoTo L1
                    Else
                        SpecialErrorMsgLog("dbmain related mdb's used from original path.", "Frmmain_Load_AppdatadbmainCopy", "ErrorDescription:" & strDbName & "|ServerLicCount:" & CommonObj.ServerLicCount_InDll, msfg1, True, True, False, False, -1)
                    End If
                End If
            End If
        End If

' Both paths must set conothers and PinCodemdbPath here, because later code relies on whichever
' location was chosen above.
L1:
        ' * User dta based others.mdb and Pincodes.mdb entranslator--started

        If dbmainInLocalAppdata = True Then
            OpenCon_ReadonlyMdb(conothers, LocalAppdataFolderPath & "\others.mdb", False, True, -1, False, False, 2)
            ' open dbmain based pincodes.mdb
            PinCodemdbPath = LocalAppdataFolderPath & "\Pincodes.mdb"
            ' Pincodes.mdb is copied from the install folder only when the local copy is missing,
            ' so an existing local copy is never replaced.
            If objFSO.FileExists(PinCodemdbPath) = False Then
                CopyFileNew(curdir1 & "\miscdb\Pincodes.mdb", PinCodemdbPath, True, "form_Load_manual", 0)
            End If
            objFSO = Nothing
        Else
            OpenCon_ReadonlyMdb(conothers, curdir1 & "\miscdb\others.mdb", False, True, -1, False, False, 0)
            ' open data based Pincodes.mdb 
            PinCodemdbPath = curdir1 & "\miscdb\Pincodes.mdb"
        End If


        ' * User data based others.mdb and Pincodes.mdb entranslator--finished
        If GST_Software = 0 Then
            If Val(Mid(AssYear, 1, 4)) >= "2050" Then copyPincode_ToUserdata()
        End If

        loadInitialize()
        FILNUM_BKPDAT = 0

        If ExeRunningInHiddenMode = 0 And RecreateMISAutoContinue = False Then
            ' When BackupFilesMain returns False, the backup grid is emptied and rebuilt from the
            ' backup file. Hidden or automatic runs skip this step.
            If Not BackupFilesMain() Then
                MDIItax.msfg_bkup.Rows = 0
                bkup_file_to_bkup_grid(False)
            End If
        End If


        ' With 42 columns the loop below sets columns 6 to 41 to width 0, so 36 columns are hidden
        ' and only the first six stay visible.
        msfg1.Cols = 42


        ' Colours are compared as OLE values and assigned only when they differ.
        If ColorTranslator.ToOle(msfg1.BackColorSel) <> 16769505 Then msfg1.BackColorSel = ColorTranslator.FromOle(16769505)
        If ColorTranslator.ToOle(msfg1.ForeColorSel) <> 225 Then msfg1.ForeColorSel = ColorTranslator.FromOle(225)

        For intFile = 6 To msfg1.Cols - 1
            msfg1.ColWidth(intFile) = 0
        Next intFile

        msfg1.ScrollBars = wingridCAERPV1.ScrollBarsSettings.flexScrollBarVertical

        setflags_forfile_edit(True)
        proc_stack = proc_stack & ">an"

        ' When an autorecover file opens, due dates are listed into msfg1. The form view tab is
        ' shown unless auto_bool is set.
        flagautorecover = openautorecover()
        If flagautorecover = True Then
            duedatestolist(msfg1, False, True, False, False, False)
            If auto_bool = False Then setflags_forfile_edit(False) 'to show formview1 tab
        End If

        ' On a stand-alone run, the UNC name of the install folder is encrypted and written as one
        ' line to a file in the help folder. closefile holds the handle while it is open so the
        ' error handler can close it.
        If STaxRunInNW = False Then

            Dim uncname As String
            Dim ptst, line1, text1 As String

            Dim writefle As Integer

            ptst = curdir1 & "\ST Help\pageU1.jpg"

            uncname = CommonObj.GetGivenPathUNCname_InDll(curdir1)

            text1 = uncname

            line1 = Encrypt(text1, 0)
            writefle = FreeFile()
            FileOpen(writefle, ptst, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
            closefile = writefle
            PrintLine(writefle, line1)
            FileClose(writefle)
            closefile = 0
        End If

        ' The setting is trimmed and upper-cased, so "yes" and " Yes " both start the background
        ' thread. Loading continues without waiting for it.
        If UCase(Trim(GetCurSetting(MsfgInter(0), "HIDELINE_REQD", 0, False, "", False))) = "YES" Then

            Dim ctThread_AnShSlLnHide As New System.Threading.Thread(AddressOf ChkAnShllHideline)

            ctThread_AnShSlLnHide.Name = "ChkAnShellHideLines Thread"
            ctThread_AnShSlLnHide.Start()
        End If

        ClearUndoGrid(Me, False, Nothing)


        'In Hidden Mode the below if condition will be called .
        If ExeRunningInHiddenMode = 2 Then


            'ExeRunningInHiddenMode = 2 is for Auto Registration
            AutoRegUsingKeyFromQM(Command())
            endProg("frmMain_Form_Load2", True, False)

        ElseIf ExeRunningInHiddenMode = 5 Then 'Recreate MIS
            ITRMISRecreation = True
            proc_stack = proc_stack & ">ao"
            Recreate_ITRMIS("", False)
            endProg("frmMain_Form_Load2", True, False)

        ElseIf ExeRunningInHiddenMode = 6 Then
            DoReportToweb("QM", "")
            endProg("frmMain_Form_Load2", True, False)

        ElseIf ExeRunningInHiddenMode = 7 Then 'Settings pch
            SettingsChanges_hidden()
            endProg("frmMain_Form_Load_dbtypeConversion", True, False)

        ElseIf ExeRunningInHiddenMode = 10 Then
            Surrender_reg()
            endProg("frmMain_Form_Load_Surrender", True, False)
        ElseIf ExeRunningInHiddenMode = 11 Then
            eproceeding_rightclickmenu(Command())
            endProg("frmMain_Form_Load_Eproceeding", True, False)
        End If

        get_Permanent_info(MDIItax.MSFG_Pinfo)

        If GST_Software = 1 Then
            builtdate = GetGlobalConstantValue("NewFeatureCaption_GST", "")
        Else
            builtdate = GetGlobalConstantValue("NewFeatureCaption", "")
        End If

        ' A blank caption constant leaves the label's current text unchanged.
        If Trim(builtdate) <> "" Then
            lblxmlhelp.Text = builtdate
        End If

        If UnRegister = False And IsFirtsCopyOpen = 1 Then
            UpdateDPLogFile()
        End If

        If OneTimeProc_saral > 1 Or OneTimeProc_gst > 1 Then
            Tax_Error_ReportToWeb(False)
        End If
        Timer1.Enabled = True

        Dim bk_expiredate As String = ""

        ' On the first run of the non-GST software the offer frame is shown. Today's date is
        ' stored the first time as the start of the offer. Within five days of that date the frame
        ' is hidden only when at least two GST files are counted; from day five on it is always
        ' hidden. For example, a date stored three days ago gives 3, so the file count decides.
        If GST_Software <> 1 Then
            If IsFirtsCopyOpen_saral = 1 Then
                Fraoffer.Visible = True

                GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "GST_OFFER_SHOWN", bk_expiredate, "", Nothing)

                If bk_expiredate = "" Then
                    bk_expiredate = VB6.Format(Today, "dd-mmm-yyyy")
                    SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "GST_OFFER_SHOWN", bk_expiredate, "", Nothing, False, False, False)
                End If

                If DateDiff(DateInterval.Day, CDate(bk_expiredate), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) < 5 Then

                    GetgstFileCount(data_folder_path & "\GstData\2023-2024", gstFileCount, "WGST")

                    If gstFileCount >= 2 Then Fraoffer.Visible = False
                Else
                    Fraoffer.Visible = False
                End If
            End If
        End If
        getcurpcmacaddress(True)

        update_pendinguploadcount_toweb()

        update_pendingDigestlog_toweb()

        MDIItax.MDIItax_Resize(MDIItax, New System.EventArgs())

        ' The loaded flag is set first, and allowfrmmainresize is 1 only for the direct resize
        ' call, so that one call is treated apart from other resizes.
        Frmmain_Loaded = True

        allowfrmmainresize = 1

        frmmain_Resize(Me, New System.EventArgs())

        allowfrmmainresize = 0

        MDIItax.MDIItax_Activated(MDIItax, New System.EventArgs())

        Exit Sub
Error_Renamed:
        ' caniE goes back to its value on entry, and the output file is closed only if the error
        ' struck while it was open.
        caniE = cango
        If closefile <> 0 Then FileClose(closefile)

        ' Error 429 (cannot create object) and 91 (object variable not set) run the repair routine
        ' and end the program. An error during the e-proceeding hidden mode also ends it.
        If Err.Number = 429 Or Err.Number = 91 Then
            saral_repair(2, Me, Err.Description & Space(10) & "frmmain_Load", "SHOW", False, False, False)
            endProg("frmMain_Form_Load4", False, False)
        ElseIf ExeRunningInHiddenMode = 11 Then
            endProg("frmMain_Form_Load_Eproceeding", True, False)
        End If

        msglog(Err.Description & Space(10) & "frmmain_form_load_manual", False, True)
        ' conObj may already be Nothing here if the error came after it was released.
        close_adodbconnection_common(conObj, True)

    End Sub
	
	''' <summary>
	''' Ctrl+Tab returns False explicitly. Every other key reaches End Function and also returns the
	''' Boolean default False, without calling the base implementation.
	''' </summary>
	Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
		
		Try
			If keyData = (Keys.Control + Keys.Tab) Then
				' Control + Tab Pressed 
				Return False
			End If
		Catch ex As Exception
			msglog(Err.Description & Space(10) & "Challan_ProcessCmdKey", False, True)
		End Try
		
	End Function
End Class
