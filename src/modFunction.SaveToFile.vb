' Writes the open client's data to disk as a sequence of fixed-length records. SaveToFile first
' decides whether saving is allowed and how quietly errors are reported, then updates history,
' track-change and MIS details and the USN counter. It writes everything to a temporary file: a
' header, a "head" record of check-box and combo settings, the main grid, its sub-window grids,
' the before-year-change grids, the two form grids and the trial balance grids, then an ENDOFFILE
' marker. Finally it swaps the temporary file in for the target and, for normal saves, reopens it
' with a write lock held in openfnumber. OnErrorHandle retries selected file errors with Resume
' before reporting through SaveToFileErrHandle.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.ServiceModel
Imports SARALsupport.SaralAppException
Imports System.IO
Imports System.Security.Cryptography

Partial Module modFunction
	
	''' <summary>
	''' tflag is ByRef, and True clears the screen and skips every grid after the main one. SaveMIS
	''' gates the MIS and USN updates. FromVersionConversion switches track changes to a new row and
	''' suppresses the modified-by formula. AvoidSaveErrMsg is passed on to SaveToFileErrHandle when
	''' a save fails.
	''' </summary>
	Sub SaveToFile(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal filename As String, ByRef tflag As Boolean, Optional ByRef SaveMIS As Boolean = True, Optional ByRef FromVersionConversion As Boolean = False, Optional ByVal AvoidSaveErrMsg As Boolean = False)
		
        ' Every unhandled error from here on lands in OnErrorHandle, which can Resume the failing
        ' statement for a few known file errors.
        On Error GoTo OnErrorHandle
        ' One record buffer is reused for every record written; each section sets the fields it
        ' needs before each FilePut.
        Dim filedata As client_info = New client_info()
        Dim selectfile, y, a0, c, FrmIndx, C1, m, RetryCount, x As Integer
        Dim flag1 As Byte
        Dim tmp1 As String
        Dim Diff1, Diff2, RetryAttribError As Byte
        ' The FileSystemObject is used for existence checks, attribute changes, file names and the
        ' fallback move.
        Dim fs As Scripting.FileSystemObject = New Scripting.FileSystemObjectClass
        Dim tmpvar As String = ""
        Dim filevariable, soft_version, fold_v As String
        Dim curfoldername As String = ""
        ' AttribRetryCount and RetryAttribError are set to 1 only around the delete and move of
        ' the real file. That range is the only place where OnErrorHandle's timed retries apply;
        ' elsewhere they stay 0.
        Dim AttribRetryCount As Integer
        ' Lets the handler close the lock handle and retry a permission error once before falling
        ' back to counted retries.
        Dim AttribErrShownOnce As Boolean
        Dim TagObj As AxwingridCAERPV1.Axwingrid

        AttribErrShownOnce = False
        ' Import mode 8 and the TDS export flag both leave without touching the file.
        If importall = 8 Then Exit Sub
        If ExportDataToTDS = 1 Then
            Exit Sub
        End If
        If Not (GST_Software = 1) And Not Allow_All_Features() Then
            ' Demo builds stop here once more than 15 demo days remain for an unregistered copy
            ' and the saving quota is absent or used up. For example, with a limit of 10 and a
            ' count of 10 the save is skipped and the demo label is refreshed. Saves to the
            ' autorecover file name are still allowed.
            If (demoremaindate > 15 And UnRegister) And (CommonObj.DemoExtentSavingLimit_fromDll <= 0 Or CommonObj.DemoExtentSavingCount_fromDll >= CommonObj.DemoExtentSavingLimit_fromDll) And Not (UCase(Mid(filename, InStrRev(filename, "\") + 1)) = UCase(AutorecoverStr)) Then
                frmmain.refreshdemolbl(0, "")
                Exit Sub
            End If
        End If
        ' AvoidSaveErrMsg is ByVal, so forcing it True only affects the error report of this call.
        ' Conversions, autorecover saves and the listed import modes fail without the usual
        ' message.
        If ((FromVersionConversion = True) Or InStr(1, UCase(filename), UCase(AutorecoverStr)) > 0 Or importall = 2 Or importall = 3 Or IsConvertorImport() = True Or importall = 5 Or importall = 8 Or importall = 9) Then
            AvoidSaveErrMsg = True
        End If

        If (ay_First_part > 2015) Then

            ' For a normal save (no conversion, not autorecover, not a winnquert file, tflag
            ' False), the embedded formula is evaluated against the main grid. It yields a
            ' return-type label, which is recorded as the modifier's file type and later passed to
            ' UpdateFileTypeHistory.
            If ((FromVersionConversion = False) And InStr(1, UCase(filename), UCase(AutorecoverStr)) = 0 And InStr(1, filename, "winnquert", CompareMethod.Text) = 0 And (tflag = False) = True And importall <> 8) Then
                tmpvar = ModProcessFormula.get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@" & "0.03.00.00.00.00" & "IN3)]},$Y={[GETVALF(@" & "0.03.00.00.00.00" & "IN4)]},$Z={[GETVALF(@" & "0.07.00.00.00.00" & "IN9)]}E#[IF([MID([GETVALF(@" & "0.01.00.00.00.00" & "IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]")
                Call modFunction4.UpdateFileModifiedBy(tmpvar, 0)
            Else
                ' Other non-tflag saves still record the modifier, but with an empty type and mode
                ' 1.
                If ((tflag = False) = True And InStr(1, filename, "winnquert", CompareMethod.Text) = 0) Then
                    Call modFunction4.UpdateFileModifiedBy(tmpvar, 1)
                End If
            End If

        End If

        Call BatchEXEHistorySaveToGrid("SARAL", 0, "", "")

        If GST_Software = 1 Then
            ' GST clients save assessee-info edits into the grid before it is serialised.
            Call modFunction4.Save_GSTAssesseeInfo_Changes(frmmain, msfg1)
        End If


        ' tmpvar is empty here unless the formula above ran, so the history entry only carries a
        ' type for normal saves.
        If (InStr(1, filename, "winnquert", CompareMethod.Text) = 0 And InStr(1, UCase(filename), UCase(AutorecoverStr)) = 0) Then UpdateFileTypeHistory(tmpvar)

        If InStr(1, filename, "winnquert", CompareMethod.Text) = 0 Then

            ' Track changes are only maintained when cell (5,19) holds something. A version
            ' conversion starts a new row instead of updating the current one.
            If (Trim(msfg1.get_TextMatrix(5, 19))) <> "" Then
                If tflag = False Then
                    If FromVersionConversion = False Then
                        Call frmmain.UpdateExistingTrackChangesRow()
                    Else
                        Call frmmain.CreateNewTrackChangesRow(True)
                    End If
                End If
            End If

        End If

        ' The default extension is appended unless the name already ends with it or with ".TTM",
        ' or contains the autosave file name. The check takes the last Len(File_Extnsn)+1
        ' characters. For "C:\a\client" with a three-letter extension, Mid from position 8 gives
        ' "ient", which does not match, so "." and the extension are added.
        If InStr(1, filename, autosavefile) = 0 Or autosavefile = "" Then
            If (UCase(Mid(filename, Len(filename) - Len(File_Extnsn))) = "." & UCase(File_Extnsn)) = False Then
                If (UCase(Mid(filename, Len(filename) - Len(File_Extnsn))) = ".TTM") = False Then
                    filename = filename & "." & File_Extnsn
                End If
            End If
        End If

        ' On a network path the temporary file is built in a local AppData folder. If that folder
        ' cannot be created, the failure is logged and the temporary file goes beside the target
        ' instead.
        If CurPathIsNetwork(filename) = True Then
            curfoldername = createfolderIn_appdataForSave()
            If curfoldername = "" Then
                SpecialErrorMsgLog("AppData Folder Not avilable ", "SaveToFile", "main_filename : " & filename, Nothing, False, True, False, False, -1)
            End If
        End If
        ' Timer1 stays off while the file is being written. It is switched back on only when
        ' importall is 0, both at the end and in the handler.
        frmmain.Timer1.Enabled = False
        ' -120 marks "no handle held". The write-locked handle kept from the last save must be
        ' closed before the file can be replaced; autorecover saves go to a different file and
        ' leave it open.
        If InStr(1, UCase(filename), UCase(AutorecoverStr)) = 0 Then
            If openfnumber <> -120 Then
                FileClose(openfnumber)
                openfnumber = -120
            End If
        End If

        If curfoldername = "" Then
            ' Data is always written to "<target>.tmp" first and moved over the target only after
            ' the whole file is written. A failure part-way therefore leaves the previous file
            ' intact.
            filevariable = filename & ".tmp"
        Else
            filevariable = curfoldername & fs.GetFileName(filename) & ".tmp"
        End If

        RetryCount = 0
        If fs.FileExists(filevariable) Then
            ' Years before 2015 mark saved files read-only, so the attribute is cleared before
            ' deleting a leftover temporary file.
            If ay_First_part < 2015 Then fs.GetFile(filevariable).attributes = 0
            On Error Resume Next
            Kill(filevariable)
KillErrHand: RetryCount = RetryCount + 1
            ' If the old temporary file is locked (error 55 or 75), numbered names are tried:
            ' "<target>_1.tmp", "_2.tmp" and so on. The loop stops at the first name that does not
            ' exist or could be deleted. A failed delete jumps back to KillErrHand to count the
            ' attempt, so at most 49 alternatives are tried.
            If Err.Number = 55 Or Err.Number = 75 Then
                While RetryCount < 50
                    filevariable = filename & "_" & RetryCount & ".tmp"
                    If fs.FileExists(filevariable) Then
                        If ay_First_part < 2015 Then fs.GetFile(filevariable).attributes = 0
                        On Error Resume Next
                        Kill(filevariable)
                        If Err.Number <> 0 Then GoTo KillErrHand
                        Exit While
                    Else
                        Exit While
                    End If
                End While
            ElseIf Err.Number <> 0 Then
                ' Any other delete failure is only logged; the save carries on with the same
                ' temporary name.
                msglog("" & Err.Description & Space(10) & "Proc:Savetofile_Kill ErrNo:" & Err.Number & " Line:" & Erl() & " File:" & filevariable, False, True)
            End If
            On Error GoTo OnErrorHandle
        End If

        ' MIS and USN updates are best-effort: an error there must not stop the file from being
        ' written.
        On Error Resume Next

        If SaveMIS = True Then
            If InStr(1, UCase(filename), UCase(AutorecoverStr)) = 0 And (tflag = False) = True Then
                ' MIS details are saved whenever cell (1,4) is blank. Otherwise they are saved
                ' only if the SAVE_MIS setting in MsfgInter(0) reads YES.
                If Trim(frmmain.msfg1.get_TextMatrix(1, 4)) = "" Then
                    Call Save_Details_for_MIS(frmmain.msfg1)
                Else
                    If UCase(Trim(ModProcessFormula.GetCurSetting(frmmain.MsfgInter(0), "SAVE_MIS", 0, False, "", False))) = "YES" Then
                        Call Save_Details_for_MIS(frmmain.msfg1)
                    End If
                End If
                ' The number in cell (6,4) goes up by one once, then USN_Incrmnt blocks further
                ' increments while it stays 1. For example "12" becomes 13, and a blank cell
                ' becomes 1 because Val returns 0.
                If (USN_Incrmnt = 0) Then
                    msfg1.set_TextMatrix(6, 4, (Val(msfg1.get_TextMatrix(6, 4)) + 1))
                    USN_Incrmnt = 1
                End If
            End If
        End If
        On Error GoTo OnErrorHandle
        ' With tflag True the client is cleared before any record is built. The main-grid rows
        ' written below are therefore taken after eraseinputs has run, and curfile is emptied.
        If tflag = True Then
            frmmain.DeleteFinaliseIdentity(False, True)
            frmmain.eraseassesseeinfo()
            eraseinputs(msfg1, True)
            curfile = ""
            ReadOnlyFile = ""
            ereturnsatge_icons_hide()
        End If

        ' as we are not moving gst data to version control system from 2019 , there is no need of MSFG(0)(0)
        If GST_Software = 1 Then
            If ay_First_part <= 2019 Then
                ' For GST years up to 2019, cell (0,0) must read MAIN; any other value is logged
                ' and overwritten before writing.
                If frmmain.msfg1.get_TextMatrix(0, 0) <> "MAIN" Then
                    msglog("GST SaveToFile Fatal Error: " & frmmain.msfg1.get_TextMatrix(0, 0) & Space(2) & "VC=" & CStr(FromVersionConversion), False, True)
                    frmmain.msfg1.set_TextMatrix(0, 0, "MAIN")
                End If
            End If
        End If

        selectfile = FreeFile()
        ' Binary mode with a record length of Len(filedata). Each FilePut with record number -1
        ' appends at the current position, so records land in the order they are written.
        FileOpen(selectfile, filevariable, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared, Len(filedata))
        flag1 = 1
        ' The first record's windowname takes one of two prefixes, depending on whether cell (1,4)
        ' is blank, followed by select_status.
        If Trim(frmmain.msfg1.get_TextMatrix(1, 4)) = "" Then
            filedata.windowname = "CLIENT-" & select_status
        Else
            filedata.windowname = "WELREZO-" & select_status
        End If

        If GST_Software = 1 Then
            filedata.formula = Trim(frmmain.txtname(12).Text)
            filedata.value = Trim(frmmain.txtname(11).Text)
            filedata.formulaflow = Trim(frmmain.txtname(2).Text)
            filedata.reportcolumnorder = "Version-" & Fileversion_Info
            filedata.changedtext = batchno
            filedata.inputvalidation = Trim(frmmain.Label1(28).Text)
            ' The first four characters of txtname(2) are read as a year; only 2017 stores
            ' txtname(15) and txtname(16). For "2017-18", Val gives 2017.
            If Val(Mid(frmmain.txtname(2).Text, 1, 4)) = 2017 Then
                filedata.subwindow = Trim(frmmain.txtname(15).Text)
                filedata.condition = Trim(frmmain.txtname(16).Text)
            End If
            filedata.spaces = Trim(frmmain.txtname(17).Text)
            filedata.subtomain = Trim(frmmain.txtname(14).Text)

            filedata.messages = Trim(select_status)
            ' The change-status label is stored for 2015 onward, and in earlier years only when it
            ' differs from select_status.
            If ay_First_part >= 2015 Or frmmain.lblchangestatus.Text <> select_status Then
                filedata.subinmain = frmmain.lblchangestatus.Text
            End If

            filedata.col3 = msfg1.get_TextMatrix(0, 34)
            filedata.col4 = msfg1.get_TextMatrix(6, 4)

            filedata.col5 = msfg1.get_TextMatrix(6, 5)
            filedata.subwindowvalue1 = frmmain.msfg1.get_TextMatrix(5, 1)
            filedata.subwindowvalue2 = frmmain.msfg1.get_TextMatrix(5, 2)
            ' GST years up to 2020 keep txtname(18) and check box 9. From 2021 the selected
            ' quarters go into output instead.
            If ay_First_part <= 2020 Then
                filedata.rowhide = frmmain.txtname(18).Text

                filedata.col2 = frmmain.ChkArray(9).CheckState()
            End If

            filedata.category = frmmain.ChkArray(10).CheckState()
            If ay_First_part >= 2021 Then filedata.output = get_selected_quarters()
        Else
            filedata.formula = Trim(frmmain.txtname(0).Text)
            filedata.value = Trim(frmmain.txtname(1).Text)
            filedata.formulaflow = Trim(frmmain.txtname(2).Text)
            filedata.inputvalidation = Trim(frmmain.txtname(3).Text)
            filedata.condition = Trim(frmmain.txtname(4).Text)
            filedata.category = get_chkSenior_val_forsave(frmmain)
            filedata.in_dex = Trim(frmmain.txtname(5).Text)
            filedata.col2 = Trim(frmmain.txtname(8).Text)
            filedata.in_put = Trim(frmmain.txtname(6).Text)
            ' The output field's source text box moves from index 7 to index 19 from 2019 onward.
            ' From 2024, txtname(22) is added, and txtname(21) is added only from 2050.
            If ay_First_part >= 2019 Then
                filedata.output = Trim(frmmain.txtname(19).Text)
            Else
                filedata.output = Trim(frmmain.txtname(7).Text)
            End If
            If ay_First_part >= 2024 Then
                filedata.reportrowhide = Trim(frmmain.txtname(22).Text)
                If ay_First_part >= 2050 Then filedata.showoutput = Trim(frmmain.txtname(21).Text)
            End If
            filedata.subtomain = Trim(frmmain.txtname(9).Text)
            filedata.underline = Trim(frmmain.Label1(32).Text)
            ' The gender choice is stored as "1" in display for optmale or in mergeflag for
            ' optfemale. Neither field is set if both are unchecked.
            If frmmain.optmale.Checked = True Then
                filedata.display = "1"
            ElseIf frmmain.optfemale.Checked = True Then
                filedata.mergeflag = "1"
            End If

            filedata.messages = Trim(select_status)
            If ay_First_part >= 2015 Or frmmain.lblchangestatus.Text <> select_status Then
                filedata.subinmain = frmmain.lblchangestatus.Text
            End If

            filedata.fieldtype = Trim(frmmain.cmbResStatus.Text)
            filedata.subwindow = Trim(frmmain.txtfildate.Text)
            filedata.spaces = frmmain.chkfillingdate.CheckState()
            filedata.reportcolumnorder = "Version-" & Fileversion_Info
            filedata.changedtext = batchno
            filedata.col3 = msfg1.get_TextMatrix(0, 34)
            filedata.col4 = msfg1.get_TextMatrix(6, 4)
            filedata.col5 = msfg1.get_TextMatrix(6, 5)
            filedata.subwindowvalue1 = frmmain.msfg1.get_TextMatrix(5, 1)
            filedata.subwindowvalue2 = frmmain.msfg1.get_TextMatrix(5, 2)
            filedata.rowhide = frmmain.msfg1.get_TextMatrix(5, 26)
        End If
        ' The header record goes through fileencrypt like every data record except the final
        ' terminator.
        FilePut(selectfile, fileencrypt(filedata, 0), -1)

        soft_version = ""
        fold_v = ""

        ' Nine check boxes are encoded as "1-" or "0-" in the fixed order 0, 1, 2, 4, 5, 3, 6, 7,
        ' 8. For example, with only boxes 0 and 3 checked the string is "1-0-0-0-0-1-0-0-0-". The
        ' order matters to whatever reads it back.
        If frmmain.ChkArray(0).CheckState = System.Windows.Forms.CheckState.Checked Then
            soft_version = soft_version & "1-"
        Else
            soft_version = soft_version & "0-"
        End If
        If frmmain.ChkArray(1).CheckState = System.Windows.Forms.CheckState.Checked Then
            soft_version = soft_version & "1-"
        Else
            soft_version = soft_version & "0-"
        End If
        If frmmain.ChkArray(2).CheckState = System.Windows.Forms.CheckState.Checked Then
            soft_version = soft_version & "1-"
        Else
            soft_version = soft_version & "0-"
        End If
        If frmmain.ChkArray(4).CheckState = System.Windows.Forms.CheckState.Checked Then
            soft_version = soft_version & "1-"
        Else
            soft_version = soft_version & "0-"
        End If
        If frmmain.ChkArray(5).CheckState = System.Windows.Forms.CheckState.Checked Then
            soft_version = soft_version & "1-"
        Else
            soft_version = soft_version & "0-"
        End If
        If frmmain.ChkArray(3).CheckState = System.Windows.Forms.CheckState.Checked Then
            soft_version = soft_version & "1-"
        Else
            soft_version = soft_version & "0-"
        End If
        If frmmain.ChkArray(6).CheckState = System.Windows.Forms.CheckState.Checked Then
            soft_version = soft_version & "1-"
        Else
            soft_version = soft_version & "0-"
        End If
        If frmmain.ChkArray(7).CheckState = System.Windows.Forms.CheckState.Checked Then
            soft_version = soft_version & "1-"
        Else
            soft_version = soft_version & "0-"
        End If
        If frmmain.ChkArray(8).CheckState = System.Windows.Forms.CheckState.Checked Then
            soft_version = soft_version & "1-"
        Else
            soft_version = soft_version & "0-"
        End If

        ' The combo texts are joined with "-" in order 0, 1 to 5. From 2020, combo 6 is inserted
        ' right after combo 0, which shifts every later position by one.
        fold_v = fold_v & Trim(frmmain.cmbArray(0).Text) & "-"
        If ay_First_part >= 2020 Then fold_v = fold_v & Trim(frmmain.cmbArray(6).Text) & "-"
        fold_v = fold_v & Trim(frmmain.cmbArray(1).Text) & "-"
        fold_v = fold_v & Trim(frmmain.cmbArray(2).Text) & "-"
        fold_v = fold_v & Trim(frmmain.cmbArray(3).Text) & "-"
        fold_v = fold_v & Trim(frmmain.cmbArray(4).Text) & "-"
        fold_v = fold_v & Trim(frmmain.cmbArray(5).Text) & "-"

        ' The "head" record reuses the buffer, so header values are blanked to keep them out of
        ' this record.
        filedata.windowname = "head"
        filedata.in_dex = soft_version
        filedata.category = fold_v
        filedata.formula = ""
        filedata.value = ""
        filedata.formulaflow = ""
        filedata.inputvalidation = ""
        filedata.condition = ""
        filedata.col2 = ""
        filedata.col3 = ""
        filedata.col4 = ""
        filedata.col5 = ""
        filedata.subinmain = ""
        filedata.changedtext = ""
        filedata.in_put = ""
        filedata.output = ""
        filedata.subwindowvalue1 = ""
        filedata.subwindowvalue2 = ""
        filedata.display = ""
        filedata.rowhide = ""
        filedata.mergeflag = ""
        filedata.messages = ""
        filedata.fieldtype = ""
        filedata.subwindow = ""
        filedata.spaces = ""
        filedata.reportcolumnorder = ""
        filedata.subtomain = ""
        ' reportrowhide and showoutput were only filled for non-GST saves from 2024 and 2050, so
        ' they are blanked under the same conditions.
        If ay_First_part >= 2024 And GST_Software = 0 Then
            filedata.reportrowhide = ""
            If ay_First_part >= 2050 Then filedata.showoutput = ""
        End If
        FilePut(selectfile, fileencrypt(filedata, 0), -1)

        ' Every main grid row becomes one MAIN record, mapping cells 0-34 to fixed fields. Column
        ' 18 and columns 32, 33 and 35-37 are only stored for row 4.
        For y = 0 To msfg1.Rows - 1

            filedata.windowname = "MAIN"
            filedata.foldsign = msfg1.get_TextMatrix(y, 0)
            filedata.fieldname = msfg1.get_TextMatrix(y, 1)
            filedata.col2 = msfg1.get_TextMatrix(y, 2)
            filedata.col3 = msfg1.get_TextMatrix(y, 3)
            filedata.col4 = msfg1.get_TextMatrix(y, 4)
            filedata.col5 = msfg1.get_TextMatrix(y, 5)
            filedata.subwindowvalue1 = msfg1.get_TextMatrix(y, 6)
            filedata.subwindowvalue2 = msfg1.get_TextMatrix(y, 7)
            filedata.in_dex = msfg1.get_TextMatrix(y, 8)
            filedata.display = msfg1.get_TextMatrix(y, 9)
            filedata.fieldtype = msfg1.get_TextMatrix(y, 10)
            filedata.in_put = msfg1.get_TextMatrix(y, 11)
            filedata.output = msfg1.get_TextMatrix(y, 12)
            filedata.formula = msfg1.get_TextMatrix(y, 13)
            filedata.category = msfg1.get_TextMatrix(y, 14)
            filedata.inputvalidation = msfg1.get_TextMatrix(y, 15)
            filedata.subwindowformulaflow = msfg1.get_TextMatrix(y, 16)
            filedata.condition = msfg1.get_TextMatrix(y, 19)
            filedata.value = msfg1.get_TextMatrix(y, 20)
            filedata.formulaflow = msfg1.get_TextMatrix(y, 21)
            filedata.rowhide = msfg1.get_TextMatrix(y, 22)
            filedata.showoutput = msfg1.get_TextMatrix(y, 23)
            filedata.messages = msfg1.get_TextMatrix(y, 24)
            filedata.reportcolumnorder = msfg1.get_TextMatrix(y, 25)
            filedata.underline = msfg1.get_TextMatrix(y, 26)
            filedata.spaces = msfg1.get_TextMatrix(y, 27)
            filedata.changedtext = msfg1.get_TextMatrix(y, 28)
            filedata.subinmain = msfg1.get_TextMatrix(y, 29)
            filedata.reportrowhide = msfg1.get_TextMatrix(y, 30)

            ' Store the from and to account values for the changes done in AY 2017
            If y = 4 And ay_First_part <= 2017 Then
                filedata.subwindow = msfg1.get_TextMatrix(y, 17) & "?" & msfg1.get_TextMatrix(y, 18)
                filedata.subtomain = msfg1.get_TextMatrix(y, 31) & "?" & msfg1.get_TextMatrix(y, 32) & "??" & msfg1.get_TextMatrix(y, 33)
                filedata.priority = msfg1.get_TextMatrix(y, 34) & "?" & msfg1.get_TextMatrix(y, 35) & "??" & msfg1.get_TextMatrix(y, 36) & "???" & msfg1.get_TextMatrix(y, 37)
            Else
                filedata.subwindow = msfg1.get_TextMatrix(y, 17)
                filedata.subtomain = msfg1.get_TextMatrix(y, 31)
                filedata.priority = msfg1.get_TextMatrix(y, 34)
            End If
            FilePut(selectfile, fileencrypt(filedata, 0), -1)
        Next y

        a0 = 20

        ' Only rows from 20 onward are scanned for sub-window links.
        For y = a0 To msfg1.Rows - 1
            ' A "+" in column 17 marks a sub-window. The number after it is the MSFGsw index, so
            ' "X+3" selects MSFGsw(3), and the whole cell text becomes each record's windowname.
            x = InStr(1, Trim(msfg1.get_TextMatrix(y, 17)), "+")
            If x > 0 And y <> 2 Then
                FrmIndx = Val(Mid$(Trim(msfg1.get_TextMatrix(y, 17)), (x + 1)))
                ' m is the number before the first "\" in cell (0,31) of that sub-window; for
                ' example, "8\..." gives 8. The cell must contain a backslash, since without one
                ' Mid gets a length of -1 and raises an error into OnErrorHandle.
                m = Val(Trim(Mid(Trim(frmmain.MSFGsw(FrmIndx).get_TextMatrix(0, 31)), 1, InStr(1, Trim(frmmain.MSFGsw(FrmIndx).get_TextMatrix(0, 31)), "\") - 1)))
                For c = 0 To frmmain.MSFGsw(FrmIndx).Rows - 1
                    filedata.windowname = msfg1.get_TextMatrix(y, 17)
                    filedata.foldsign = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 0)
                    filedata.fieldname = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 1)
                    filedata.col2 = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 2)
                    filedata.col3 = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 3)
                    filedata.col4 = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 4)
                    filedata.col5 = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 5)
                    filedata.subwindowvalue1 = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 6)
                    filedata.subwindowvalue2 = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 7)
                    filedata.in_dex = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 8)
                    filedata.display = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 9)
                    filedata.fieldtype = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 10)
                    filedata.in_put = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 11)
                    filedata.output = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 12)
                    filedata.formula = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 13)
                    filedata.category = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 14)
                    filedata.inputvalidation = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 15)
                    filedata.subwindowformulaflow = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 16)
                    filedata.subwindow = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 17)
                    filedata.condition = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 19)
                    filedata.value = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 20)
                    filedata.formulaflow = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 21)
                    filedata.rowhide = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 22)
                    filedata.showoutput = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 23)
                    filedata.messages = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 24)
                    filedata.reportcolumnorder = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 25)
                    filedata.underline = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 26)
                    filedata.spaces = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 27)
                    filedata.changedtext = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 28)
                    filedata.subinmain = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 29)
                    filedata.reportrowhide = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 30)
                    filedata.subtomain = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 31)
                    filedata.priority = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 34)

                    filedata.morecolumns = ""
                    filedata.mergeflag = ""
                    ' Columns beyond the fixed set exist only when m is at least 6. For m = 8,
                    ' columns 36 to 38 are appended as "\a\b\c", with any "\" inside a cell
                    ' changed to "/" so the separator stays unambiguous. From 2015, column 35 is
                    ' stored in mergeflag.
                    If m - 5 >= 1 Then
                        If ay_First_part >= 2015 Then
                            filedata.mergeflag = frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 35)
                        End If
                        For C1 = 1 To m - 5
                            filedata.morecolumns = filedata.morecolumns & "\" & Replace(frmmain.MSFGsw(FrmIndx).get_TextMatrix(c, 35 + C1), "\", "/")
                        Next
                    End If
                    FilePut(selectfile, fileencrypt(filedata, 0), -1)
                Next c
            End If
        Next y

        ' The before-year-change grids are skipped when tflag is True. Only grids with a non-empty
        ' Tag are written, each using that Tag as the windowname of its records.
        If tflag = False Then

            For FrmIndx = 1 To MDIItax.MSFGSWB4YRCH.UBound

                If MDIItax.MSFGSWB4YRCH(FrmIndx).Tag <> "" Then
                    ' m is derived exactly as for the sub-windows above, with the same need for a
                    ' backslash in cell (0,31).
                    m = Val(Trim(Mid(Trim(MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(0, 31)), 1, InStr(1, Trim(MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(0, 31)), "\") - 1)))
                    For c = 0 To MDIItax.MSFGSWB4YRCH(FrmIndx).Rows - 1
                        filedata.windowname = MDIItax.MSFGSWB4YRCH(FrmIndx).Tag
                        filedata.foldsign = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 0)
                        filedata.fieldname = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 1)
                        filedata.col2 = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 2)
                        filedata.col3 = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 3)
                        filedata.col4 = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 4)
                        filedata.col5 = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 5)
                        filedata.subwindowvalue1 = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 6)
                        filedata.subwindowvalue2 = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 7)
                        filedata.in_dex = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 8)
                        filedata.display = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 9)
                        filedata.fieldtype = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 10)
                        filedata.in_put = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 11)
                        filedata.output = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 12)
                        filedata.formula = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 13)
                        filedata.category = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 14)
                        filedata.inputvalidation = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 15)
                        filedata.subwindowformulaflow = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 16)
                        filedata.subwindow = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 17)
                        filedata.condition = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 19)
                        filedata.value = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 20)
                        filedata.formulaflow = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 21)
                        filedata.rowhide = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 22)
                        filedata.showoutput = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 23)
                        filedata.messages = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 24)
                        filedata.reportcolumnorder = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 25)
                        filedata.underline = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 26)
                        filedata.spaces = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 27)
                        filedata.changedtext = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 28)
                        filedata.subinmain = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 29)
                        filedata.reportrowhide = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 30)
                        filedata.subtomain = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 31)
                        filedata.priority = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 34)

                        filedata.morecolumns = ""
                        filedata.mergeflag = ""
                        If m - 5 >= 1 Then
                            If ay_First_part >= 2015 Then
                                filedata.mergeflag = MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 35)
                            End If
                            For C1 = 1 To m - 5
                                filedata.morecolumns = filedata.morecolumns & "\" & Replace(MDIItax.MSFGSWB4YRCH(FrmIndx).get_TextMatrix(c, 35 + C1), "\", "/")
                            Next
                        End If
                        FilePut(selectfile, fileencrypt(filedata, 0), -1)
                    Next c

                End If
            Next FrmIndx

        End If
        If tflag = False Then
            ' Pass 1 writes FRMITR and pass 2 writes FRM3CD. If the before-year-change copy of the
            ' form grid has a Tag, that copy is written and "YRCH" is appended to the window name;
            ' otherwise the live MSFGFRM1 grid is used.
            For y = 1 To 2
                If y = 1 Then
                    tmp1 = "FRMITR"
                Else
                    tmp1 = "FRM3CD"
                End If
                If MDIItax.MSFGFRM1B4YRCH(y).Tag <> "" Then
                    TagObj = MDIItax.MSFGFRM1B4YRCH(y)

                    tmp1 = tmp1 & "YRCH"
                Else
                    TagObj = MDIItax.MSFGFRM1(y)
                End If

                ' A cleared marker record carrying the grid's Tag in fieldname precedes each form
                ' grid's rows.
                Call ClearClient1Array(filedata)
                filedata.windowname = tmp1
                filedata.fieldname = TagObj.Tag
                FilePut(selectfile, fileencrypt(filedata, 0), -1)

                ' Form grid rows store columns 32 and 33 directly in morecolumns and mergeflag,
                ' unlike the sub-window encoding.
                For x = 0 To TagObj.Rows - 1
                    filedata.windowname = tmp1
                    filedata.foldsign = TagObj.get_TextMatrix(x, 0)
                    filedata.fieldname = TagObj.get_TextMatrix(x, 1)
                    filedata.col2 = TagObj.get_TextMatrix(x, 2)
                    filedata.col3 = TagObj.get_TextMatrix(x, 3)
                    filedata.col4 = TagObj.get_TextMatrix(x, 4)
                    filedata.col5 = TagObj.get_TextMatrix(x, 5)
                    filedata.subwindowvalue1 = TagObj.get_TextMatrix(x, 6)
                    filedata.subwindowvalue2 = TagObj.get_TextMatrix(x, 7)
                    filedata.in_dex = TagObj.get_TextMatrix(x, 8)
                    filedata.display = TagObj.get_TextMatrix(x, 9)
                    filedata.fieldtype = TagObj.get_TextMatrix(x, 10)
                    filedata.in_put = TagObj.get_TextMatrix(x, 11)
                    filedata.output = TagObj.get_TextMatrix(x, 12)
                    filedata.formula = TagObj.get_TextMatrix(x, 13)
                    filedata.category = TagObj.get_TextMatrix(x, 14)
                    filedata.inputvalidation = TagObj.get_TextMatrix(x, 15)
                    filedata.subwindowformulaflow = TagObj.get_TextMatrix(x, 16)
                    filedata.subwindow = TagObj.get_TextMatrix(x, 17)
                    filedata.condition = TagObj.get_TextMatrix(x, 19)
                    filedata.value = TagObj.get_TextMatrix(x, 20)
                    filedata.formulaflow = TagObj.get_TextMatrix(x, 21)
                    filedata.rowhide = TagObj.get_TextMatrix(x, 22)
                    filedata.showoutput = TagObj.get_TextMatrix(x, 23)
                    filedata.messages = TagObj.get_TextMatrix(x, 24)
                    filedata.reportcolumnorder = TagObj.get_TextMatrix(x, 25)
                    filedata.underline = TagObj.get_TextMatrix(x, 26)
                    filedata.spaces = TagObj.get_TextMatrix(x, 27)
                    filedata.changedtext = TagObj.get_TextMatrix(x, 28)
                    filedata.subinmain = TagObj.get_TextMatrix(x, 29)
                    filedata.reportrowhide = TagObj.get_TextMatrix(x, 30)
                    filedata.subtomain = TagObj.get_TextMatrix(x, 31)
                    filedata.morecolumns = TagObj.get_TextMatrix(x, 32)
                    filedata.mergeflag = TagObj.get_TextMatrix(x, 33)
                    filedata.priority = TagObj.get_TextMatrix(x, 34)
                    FilePut(selectfile, fileencrypt(filedata, 0), -1)
                Next x
            Next y
        End If
        If InStr(1, UCase(filename), UCase(AutorecoverStr)) > 0 Then
            ' During an autorecover save with the trial balance form active, that form first
            ' pushes its data into the trial balance grids so the records below are current.
            If CurActiveForm = "FRMTB" Then Call frmTB.SaveTrialBal(0)
        End If
        If tflag = False Then

            ' Adjustment entries keep only columns 0-12. Every other field is blanked because the
            ' buffer still holds the previous record's values.
            For y = 0 To MDIItax.GrdTrBalMain(1).Rows - 1
                filedata.windowname = "ADJENRTY"
                filedata.foldsign = MDIItax.GrdTrBalMain(1).get_TextMatrix(y, 0)
                filedata.fieldname = MDIItax.GrdTrBalMain(1).get_TextMatrix(y, 1)
                filedata.col2 = MDIItax.GrdTrBalMain(1).get_TextMatrix(y, 2)
                filedata.col3 = MDIItax.GrdTrBalMain(1).get_TextMatrix(y, 3)
                filedata.col4 = MDIItax.GrdTrBalMain(1).get_TextMatrix(y, 4)
                filedata.col5 = MDIItax.GrdTrBalMain(1).get_TextMatrix(y, 5)
                filedata.subwindowvalue1 = MDIItax.GrdTrBalMain(1).get_TextMatrix(y, 6)
                filedata.subwindowvalue2 = MDIItax.GrdTrBalMain(1).get_TextMatrix(y, 7)
                filedata.in_dex = MDIItax.GrdTrBalMain(1).get_TextMatrix(y, 8)
                filedata.display = MDIItax.GrdTrBalMain(1).get_TextMatrix(y, 9)
                filedata.fieldtype = MDIItax.GrdTrBalMain(1).get_TextMatrix(y, 10)
                filedata.in_put = MDIItax.GrdTrBalMain(1).get_TextMatrix(y, 11)
                filedata.output = MDIItax.GrdTrBalMain(1).get_TextMatrix(y, 12)
                filedata.formula = ""
                filedata.category = ""
                filedata.inputvalidation = ""
                filedata.subwindowformulaflow = ""
                filedata.subwindow = ""
                filedata.condition = ""
                filedata.value = ""
                filedata.formulaflow = ""
                filedata.rowhide = ""
                filedata.showoutput = ""
                filedata.messages = ""
                filedata.reportcolumnorder = ""
                filedata.underline = ""
                filedata.spaces = ""
                filedata.changedtext = ""
                filedata.subinmain = ""
                filedata.reportrowhide = ""
                filedata.subtomain = ""
                filedata.morecolumns = ""
                filedata.mergeflag = ""
                filedata.priority = ""
                FilePut(selectfile, fileencrypt(filedata, 0), -1)
            Next y
        End If
        If tflag = False Then
            ' Trial balance rows map column 18 to condition and shift later columns down by one
            ' compared with the other grids.
            For y = 0 To MDIItax.GrdTrBalMain(0).Rows - 1
                filedata.windowname = "TRLBAL"
                filedata.foldsign = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 0)
                filedata.fieldname = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 1)
                filedata.col2 = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 2)
                filedata.col3 = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 3)
                filedata.col4 = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 4)
                filedata.col5 = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 5)
                filedata.subwindowvalue1 = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 6)
                filedata.subwindowvalue2 = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 7)
                filedata.in_dex = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 8)
                filedata.display = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 9)
                filedata.fieldtype = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 10)
                filedata.in_put = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 11)
                filedata.output = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 12)
                filedata.formula = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 13)
                filedata.category = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 14)
                filedata.inputvalidation = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 15)
                filedata.subwindowformulaflow = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 16)
                filedata.subwindow = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 17)
                filedata.condition = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 18)
                filedata.value = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 19)
                filedata.formulaflow = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 20)
                filedata.rowhide = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 21)
                filedata.showoutput = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 22)
                filedata.messages = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 23)
                filedata.reportcolumnorder = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 24)
                filedata.underline = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 25)
                filedata.spaces = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 26)
                filedata.changedtext = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 27)
                filedata.subinmain = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 28)
                filedata.reportrowhide = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 29)
                filedata.subtomain = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 30)
                filedata.morecolumns = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 31)
                filedata.mergeflag = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 32)
                filedata.priority = MDIItax.GrdTrBalMain(0).get_TextMatrix(y, 33)
                FilePut(selectfile, fileencrypt(filedata, 0), -1)
            Next y
        End If
        ' The ENDOFFILE record closes the record sequence; it is the only record written without
        ' fileencrypt.
        filedata.fieldname = "ENDOFFILE"
        filedata.windowname = ""
        filedata.foldsign = ""
        filedata.col2 = ""
        filedata.col3 = ""
        filedata.col4 = ""
        filedata.col5 = ""
        filedata.subwindowvalue1 = ""
        filedata.subwindowvalue2 = ""
        filedata.in_dex = ""
        filedata.display = ""
        filedata.fieldtype = ""
        filedata.in_put = ""
        filedata.output = ""
        filedata.formula = ""
        filedata.category = ""
        filedata.inputvalidation = ""
        filedata.subwindowformulaflow = ""
        filedata.subwindow = ""
        filedata.condition = ""
        filedata.value = ""
        filedata.formulaflow = ""
        filedata.rowhide = ""
        filedata.showoutput = ""
        filedata.messages = ""
        filedata.reportcolumnorder = ""
        filedata.underline = ""
        filedata.spaces = ""
        filedata.changedtext = ""
        filedata.subinmain = ""
        filedata.reportrowhide = ""
        filedata.subtomain = ""
        filedata.morecolumns = ""
        filedata.mergeflag = ""
        filedata.priority = ""
        FilePut(selectfile, filedata, -1)
        FileClose(selectfile)

        ' flag1 tells OnErrorHandle whether the temporary file is still open and must be closed.
        flag1 = 0

        ' Only normal saves update the title, replace the target under lock and reopen it.
        ' Autorecover and winnquert files take the plain replace branch further down.
        If InStr(1, UCase(filename), UCase(AutorecoverStr)) = 0 And InStr(1, filename, "winnquert", CompareMethod.Text) = 0 Then
            If tflag = True Then
                ' After a tflag save the title shows either the year and assessee, or the home
                ' page when not in full mode.
                If fullmode = True Then
                    If GST_Software = 1 Then
                        MDIItax.Text = "Welrezo GST - " & Space(10) & "F.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                    Else
                        MDIItax.Text = "Welrezo - Tax Computation - " & Space(10) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                    End If
                Else
                    If GST_Software = 1 Then
                        MDIItax.Text = "Welrezo GST - Home Page"
                    Else
                        MDIItax.Text = "Welrezo - Tax Computation - Home Page"
                    End If
                End If
            ElseIf tflag = False And importall = 0 Then
                ' The title's file name is replaced only if the saved name is not already in it.
                ' The text after the first extension, or after the first "-", is kept. For
                ' example, "old.<ext>  rest" becomes "<new name>  rest".
                If InStr(1, MDIItax.Text, Mid(filename, InStrRev(filename, "\") + 1), CompareMethod.Text) = 0 Then
                    If InStr(1, MDIItax.Text, "." & File_Extnsn, CompareMethod.Text) > 0 Then
                        MDIItax.Text = Mid(filename, InStrRev(filename, "\") + 1) & Space(2) & Trim(Mid(MDIItax.Text, InStr(1, MDIItax.Text, "." & File_Extnsn, CompareMethod.Text) + Len("." & File_Extnsn)))
                    ElseIf InStr(1, MDIItax.Text, ".ttm", CompareMethod.Text) > 0 Then
                        MDIItax.Text = Mid(filename, InStrRev(filename, "\") + 1) & Space(2) & Trim(Mid(MDIItax.Text, InStr(1, MDIItax.Text, ".ttm", CompareMethod.Text) + Len(".ttm")))
                    Else
                        MDIItax.Text = Mid(filename, InStrRev(filename, "\") + 1) & Space(2) & Mid(MDIItax.Text, InStr(1, MDIItax.Text, "-"))
                    End If
                End If
            End If
            If fs.FileExists((filename)) Then
                If openfnumber <> -120 Then
                    FileClose(openfnumber)
                    openfnumber = -120
                End If
                ' Pre-2015 files are read-only, so the attribute is cleared before deleting.
                ' AttribRetryCount = 1 lets the handler retry the delete on permission errors.
                If ay_First_part < 2015 Then
                    AttribRetryCount = 1
                    fs.GetFile((filename)).attributes = 0
                    AttribRetryCount = 0
                End If
                RetryAttribError = 1
                AttribRetryCount = 1
                Kill(filename)
                AttribRetryCount = 0
                RetryAttribError = 0
            End If

            RetryAttribError = 1
            AttribRetryCount = 1
            ' Moving the temp file to the original file now
            Diff1 = 0
            ' Diff1 = 0 arms one "File already exists" recovery in the handler. Diff2 = 1 marks
            ' that the fallback fs.MoveFile is running, which is the only point where that
            ' recovery applies.
            If ModFilter.MoveFileNew(filevariable, filename, "SaveToFile") = False Then
                Diff2 = 1
                fs.MoveFile((filevariable), (filename))
                Diff2 = 0
                AttribRetryCount = 0
                RetryAttribError = 0
            End If

            ' The backup copy is taken from the final file, after the move has completed.
            Call backup_information_stored_to_bkup_file(filename)

            ' The file is reopened with LockWrite and its handle is kept in openfnumber, which
            ' holds the lock until the next save or close. When bJavaErrWebPageOpen is set, no
            ' lock is taken and curfile is recorded in TaxFileClosedForFileLockError instead.
            If bJavaErrWebPageOpen = 0 Then
                selectfile = FreeFile()
                FileOpen(selectfile, filename, OpenMode.Binary, OpenAccess.Default, OpenShare.LockWrite, Len(filedata))
                openfnumber = selectfile
            Else
                TaxFileClosedForFileLockError = curfile
            End If
            ' After a successful save the autosave copy is deleted and its name is cleared.
            If fs.FileExists(autosavefile) Then fs.DeleteFile(autosavefile, True)
            autosavefile = ""
        Else
            ' Autorecover and winnquert saves replace the target the same way but take no lock.
            If fs.FileExists(filename) Then
                If ay_First_part < 2015 Then fs.GetFile((filename)).attributes = 0
                Kill(filename)
            End If

            Diff1 = 0
            If ModFilter.MoveFileNew(filevariable, filename, "SaveToFile2") = False Then
                Diff2 = 1
                fs.MoveFile((filevariable), (filename))
                Diff2 = 0
            End If
            ' First move the temp file to the actual file, then set the attributes on the actual file

        End If

        ' For years before 2015 the saved file is marked read-only (attribute 1), except winnquert
        ' files. A failure here is only logged.
        If ay_First_part < 2015 Then
            On Error Resume Next

            If InStr(1, filename, "winnquert", CompareMethod.Text) = 0 Then fs.GetFile((filename)).attributes = 1

            If Err.Number <> 0 Then msglog("" & Err.Description & " ,filename = " & filename & Space(10) & "savetofile  cant set readOnly", False, True)

            On Error GoTo OnErrorHandle

        End If
        If importall = 0 Then frmmain.Timer1.Enabled = True
        ' Reaching this point means the save succeeded: edit flags are reset and the
        ' failure-message counter is set back to 0.
        Call setflags_forfile_edit(True)
        FileSaveFailureMsg = 0
        fs = Nothing
        Exit Sub

OnErrorHandle:

        ' Permission errors (70, 5 or "Permission denied") first close the held lock handle and
        ' Resume the failing statement once. After that, retries happen only while
        ' AttribRetryCount is between 1 and 5. Starting from 1, that allows five more tries, 500
        ' ms apart, about 2.5 s in total.
        If Err.Number = 70 OrElse InStr(1, Err.Description, "Permission denied", CompareMethod.Text) > 0 OrElse Err.Number = 5 Then
            If AttribErrShownOnce = False Then
                If openfnumber <> -120 Then
                    FileClose(openfnumber)
                    openfnumber = -120
                End If
                AttribErrShownOnce = True
                Resume
            End If
            If AttribRetryCount > 0 And AttribRetryCount < 6 Then
                AttribRetryCount = AttribRetryCount + 1
                msglog("" & Err.Description & Space(10) & "savetofile, errorCount:" & AttribRetryCount & ", Filename:" & filename, False, True)
                Sleep(500)
                Resume
            End If
        ElseIf (Err.Number = 75 Or InStr(1, Err.Description, "Path/File access error", CompareMethod.Text) > 0 Or Err.Number = 53 Or InStr(1, Err.Description, "File not found", CompareMethod.Text) > 0) And ay_First_part >= 2015 Then
            If RetryAttribError > 0 And RetryAttribError < 2 Then
                msglog("" & Err.Description & Space(10) & "savetofile, RetryAttribErr:" & RetryAttribError & ", Filename:" & filename, False, True)
                SetAttributesNew(filename, 0, "SaveToFile")
                RetryAttribError = RetryAttribError + 1

                Sleep(500)

                Resume
            End If
        ElseIf InStr(1, Err.Description, "File already exists", CompareMethod.Text) > 0 And Diff2 = 1 And Diff1 = 0 Then
            If fs.FileExists(filename) And fs.FileExists(filevariable) Then
                If (fs.GetFile(filename).Size = 0) And (fs.GetFile(filevariable).Size > 0) Then
                    Diff1 = 1
                    Call ModFilter.DeleteFileNew(filename, "SaveToFile", "")
                    Sleep(1000)
                    Resume
                End If
            End If
        End If

        ' Import modes 1, 2, 3, 5, 6 and 7 are switched to 4 after an unrecovered save error.
        If importall = 5 Or importall = 2 Or importall = 3 Or importall = 1 Or importall = 6 Or importall = 7 Then
            importall = 4
        End If

        Call SaveToFileErrHandle(Err.Description, Erl, Err.Number, filename, tflag, AvoidSaveErrMsg)

        If importall = 0 Then frmmain.Timer1.Enabled = True
        ' The temporary file is closed only if it was still open. The target is not replaced here,
        ' so the previous file stays as it was.
        If flag1 = 1 Then
            FileClose((selectfile))
        End If

    End Sub
	
End Module
