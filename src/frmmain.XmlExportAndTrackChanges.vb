' Exports the open tax file to XML, handles the tooltip and senior-citizen check boxes, and drives
' locking, unlocking and finalisation of the open file. Most shared state lives in cells of the
' msfg1 grid: row 5 column 19 holds the finalisation value, column 20 a '$'-separated list of
' '#'-joined track-change records, and column 21 a snapshot taken at first finalisation.
' MnuLockClickEvent branches on islocked: it either unlocks after a confirmation chosen by return
' type and year, or finalises and locks. On unlock it calls CreateNewTrackChangesRow before
' locking_file. DeleteFinaliseIdentity clears those cells and reruns post-unlock processing, and
' each routine logs trapped errors through msglog.
Option Strict Off
Option Explicit On
Imports AxwingridCAERPV1.Axwingrid
Imports Microsoft.VisualBasic.Compatibility
Imports System.ComponentModel
Imports System.IO
Imports Scripting
Imports System.Math
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens taxFilePath without showing the open window and returns an empty string on success.
    ''' Otherwise it returns a message: the text from openselect if opening fails, the result of the
    ''' TdsExportFormula global formula if that is non-empty, or a fixed error text when the form
    ''' data cannot be prepared.
    ''' </summary>
    Private Function ExportDataToXML(ByRef taxFilePath As String, ByRef CurAY As String, ByRef ShowPasswordWindow As Byte) As String
        ExportDataToXML = ""
        On Error GoTo ErrGentn
        Dim retValOfOpenFile As String = ""

        proc_stack += ">ad"

        ' passing window opening flag as false
        Me.openselect(False, False, taxFilePath, ShowPasswordWindow, retValOfOpenFile, 0)
        ' openselect reports failure through retValOfOpenFile, and a non-empty value is returned
        ' at once, before any flag reset or file close below.
        If retValOfOpenFile <> "" Then
            Return retValOfOpenFile
        End If
        makeinvisible()
        Dim ExportFormula As String
        Dim ValFromFormula As String
        ' The export formula works as a gate. Any non-empty result is treated as a blocking
        ' message and returned instead of exporting.
        ExportFormula = GetGlobalConstantValue("TdsExportFormula", "")
        ValFromFormula = get_result_from_formula(msfg1, ExportFormula)
        If ValFromFormula = "" Then
            frmReport.Label6.Text = "Preparing for data export"
            frmReport.lblpercent.Text = " 0%"
            ' The form name is built from AssYear. For example, "2023-2024" gives Mid(3,2) = "23"
            ' and Mid(8,2) = "24", so the form is "WinTDS_2324".
            If dataforforms_30(MDIItax.MSFGforms, "WinTDS_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2), conothers, "", False) = True Then
                common_click("WinTDS_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2), "XML", 0, 1, -1, False, "", False, 0)
            Else
                ExportDataToXML = "Technical error occurred. Please contact Welrezo Customer Care."
            End If
        Else
            ExportDataToXML = ValFromFormula
        End If
        ' Edit flags are reset and the file is closed on both the export path and the
        ' formula-message path, so every call that got past opening leaves no file open.
        setflags_forfile_edit(True)

        imgclosefile_ClickEvent()

        Exit Function
ErrGentn:
        ' After an error is logged, the function returns an error message, and edit flags are
        ' reset and the file is closed.
        msglog(Err.Description & Space(10) & "ExportDataToXML", False, True)
        ExportDataToXML = "Technical error occurred. Please contact Welrezo Customer Care."
        ' On Error GoTo -1 clears the active error so that Resume Next can take effect. Without
        ' it, an error raised during the cleanup below would not be trapped.
        On Error GoTo -1
        On Error Resume Next
        setflags_forfile_edit(True)
        imgclosefile_ClickEvent()

    End Function
    Private Sub TxtTooltip_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtTooltip.Click
        On Error GoTo ErrGentn

        TxtTooltip.Visible = False

        Exit Sub
ErrGentn:
        msglog(Err.Description & Space(10) & "TxtTooltip_Click", False, True)

    End Sub

    ''' <summary>
    ''' Escape hides the tooltip. KeyAscii is never set to 0 here, so the key is always passed back
    ''' unchanged and never marked handled.
    ''' </summary>
    Private Sub TxtTooltip_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtTooltip.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrGentn
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            TxtTooltip.Visible = False
        End If
        GoTo EventExitSub
ErrGentn:
        msglog(Err.Description & Space(10) & "TxtTooltip_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub TxtTooltip_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtTooltip.Leave
        On Error GoTo ErrGentn

        TxtTooltip.Visible = False

        Exit Sub
ErrGentn:
        msglog(Err.Description & Space(10) & "TxtTooltip_LostFocus", False, True)

    End Sub

    ''' <summary>
    ''' Returns at once while the form is initialising. sen_flag is cleared around the programmatic
    ''' CheckState change below, so the CheckStateChanged event raised by that change does nothing
    ''' and is not treated as a user click.
    ''' </summary>
    Private Sub chkSenior_new_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSenior_new.CheckStateChanged
        Dim Index As Integer = chkSenior_new.GetIndex(eventSender)
        On Error GoTo ErrGen

        If IsInitializing = True Then Exit Sub
        If sen_flag = True Then
            ' When a date of birth is filled in (txtname 3), the boxes are set again from it as of
            ' 31 March of the year in the first four characters of txtname 2. For example, text
            ' starting "2023" gives 31 March 2023. A tooltip then explains the override.
            If txtname.Item(3).Text <> "" Then
                select_chkSenior_basedon_DOB(Me, DateSerial(Val(Mid(Trim(txtname.Item(2).Text), 1, 4)), 3, 31), datevalidity(Trim(txtname.Item(3).Text), 0, 0), "", "", False)
                If Index = 1 Then
                    lbltooltip.Text = "This check box is selected automatically based on the date of birth."
                Else
                    lbltooltip.Text = " You can click here only if you have not given date of birth...! "
                End If
                lbltooltip.AutoSize = True
                ' Sizes pass through twips, so the tooltip gets 100 twips of width and 50 twips of
                ' height around the label. It is placed at the left of the clicked box and at the
                ' combined top of Frame3 and fraSenior.
                pictooltip.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lbltooltip.Width) + 100)
                pictooltip.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lbltooltip.Height) + 50)
                pictooltip.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fraSenior.Left) + VB6.PixelsToTwipsX(chkSenior_new.Item(Index).Left))
                pictooltip.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Frame3.Top) + VB6.PixelsToTwipsY(fraSenior.Top))
                lbltooltip.Top = pictooltip.Top
                lbltooltip.Left = pictooltip.Left
                pictooltip.BackColor = lbltooltip.BackColor
                lbltooltip.Visible = True
                lbltooltip.BringToFront()
                lbltooltip.Focus()
            Else
                ' Without a date of birth, box 1 cannot be ticked by hand: it is reset to
                ' unchecked and a message is shown. Any other box runs the senior-citizen formula
                ' processing instead.
                sen_flag = False
                If Index = 1 Then
                    chkSenior_new.Item(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
                    MsgWelrezo("652", "", "", "")
                Else
                    SeniorCitizendAutoclick__Formulaprocess()
                End If
                sen_flag = True
            End If
        End If


        Exit Sub
ErrGen:
        msglog(Err.Description & Space(10) & "chkSenior_new_Click", False, True)
    End Sub

    Private Sub chkSenior_new_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles chkSenior_new.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = chkSenior_new.GetIndex(eventSender)
        On Error GoTo ErrGentn

        ' Enter is turned into a Tab keystroke, so focus moves to the next control.
        If KeyAscii = System.Windows.Forms.Keys.Return Then SendKeysNew("{tab}", False)

        GoTo EventExitSub
ErrGentn:
        msglog(Err.Description & Space(10) & "chkSenior_new_KeyPress", False, True)
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Launches AutoRepair.exe from curdir1. By default it passes no arguments; when OTP2 is True
    ''' it passes the fixed argument string.
    ''' </summary>
    Private Sub OTP_Repair(Optional ByRef OTP2 As Boolean = False)
        'to initialise different arguments for different conditions
        On Error GoTo ErrGentn
        Dim Args As String = ""
        If OTP2 = False Then
        Else
            Args = "33#NO$Enable Excel Macros.`AR`"
        End If
        Call CheckAndShell(curdir1 & "\AutoRepair.exe", Args, False, AppWinStyle.NormalFocus, -1, "")
        Exit Sub
ErrGentn:
        msglog(Err.Description & Space(10) & "OTP_Repair", False, True)
    End Sub

    ''' <summary>
    ''' Toggles the open file's lock. A locked file is unlocked after the applicable checks and
    ''' confirmation. An unlocked file is finalised: FinalizeIdentity is stored as the finalisation
    ''' value and the file is locked and saved. Autolock skips the finalise question, and
    ''' bManualUnlock skips the return-type check before unlocking.
    ''' </summary>
    Public Sub MnuLockClickEvent(ByRef FinalizeIdentity As Double, Optional ByRef UnlockMsg As String = "", Optional ByRef Autolock As Boolean = False, Optional ByRef bManualUnlock As Boolean = False)
        On Error GoTo ErrGen
        Dim VCYn As String
        Dim createfilename As String = ""
        Dim bChildCreated As Boolean = False
        Dim bAutoUnlockToApplyCorrection As Boolean
        Dim bUnlockConfirmed As Boolean
        Dim MsgNo As String
        Dim ansno As Byte
        Dim FinalizeInitialValue As Double
        Dim bSetVCYn As Boolean
        If islocked = True Then
            ' FileLockedByError = 1 blocks unlocking completely.
            If FileLockedByError = 1 Then
                MsgWelrezo(VC_errmsgid, "action", "unlock", "")
                Exit Sub
            End If
            ' LockedFile is captured before ThisFeatureApplicable, because the call may clear it.
            ' If it went from True to False and cell (0,30) is not TRUE, the file is simply
            ' unlocked with no prompt.
            Dim LockedFilePrevalue As Boolean = LockedFile
            If ThisFeatureApplicable("EDIT", False, "") = False Then Exit Sub
            If LockedFilePrevalue = True And LockedFile = False And UCase(Trim(msfg1.TextMatrix(0, 30))) <> "TRUE" Then
                locking_file(Not islocked)
            Else
                ' When GST_Software = 1, a single confirmation is asked. Otherwise checks run only
                ' if the finalisation value in (5,19) is non-zero; with 0 nothing happens.
                If GST_Software <> 1 Then
                    If Val(Trim(msfg1.TextMatrix(5, 19))) <> 0 Then
                        If UnlockMsg = "" Then
                            UnlockMsg = " "
                        End If
                        Dim bIsOriginalRet As Boolean
                        If (GST_Software = 0) Then
                            ' From year 2020, a finalised file ((1,26) filled) already marked
                            ' "Updated Return" is flagged for correction. After unlocking it is
                            ' backed up and its upload history and updated-return details are
                            ' cleared.
                            If (ay_First_part >= 2020) AndAlso Trim(msfg1.TextMatrix(1, 26)) <> "" AndAlso Trim(msfg1.TextMatrix(2, 3)) = "Updated Return" Then
                                bAutoUnlockToApplyCorrection = True
                                bIsOriginalRet = True
                            Else
                                ' From 2022, checkdoubticonpresent decides first, and unlocking
                                ' stops if it reports a non-original return. Otherwise, with
                                ' (1,26) filled, an existing child file is opened in a new
                                ' instance and this call stops. From 2023, a value of exactly 0.5
                                ' continues as a child-created original, and any other case shows
                                ' a message and stops.
                                If (ay_First_part >= 2022) Then
                                    If checkdoubticonpresent(bIsOriginalRet) Then
                                        If bIsOriginalRet = False Then
                                            Exit Sub
                                        End If
                                    Else
                                        If Trim(msfg1.TextMatrix(1, 26)) <> "" Then
                                            If check_childfile_created(2, msfg1.TextMatrix(8, 21), createfilename, "", "") = True Then
                                                If createfilename <> "" Then
                                                    ' The new instance of this program receives "SELF*#"
                                                    ' followed by the child file name as its argument.
                                                    Call ShellExecute(Me.Handle.ToInt32, "Open", curdir1 + "\" + My.Application.Info.AssemblyName + ".exe", "SELF*#" & createfilename, "", 1)
                                                End If
                                                Exit Sub
                                            ElseIf (ay_First_part >= 2023) AndAlso (CDbl(msfg1.TextMatrix(5, 19)) = 0.5) Then
                                                'revenue values are present for ITRU
                                                bIsOriginalRet = True
                                                bChildCreated = True
                                            Else
                                                MsgWelrezo("2508", "", "", "")
                                                Exit Sub
                                            End If
                                        End If
                                    End If
                                Else
                                    ' if finalised file is already opened then restriction to open it
                                    If Trim(msfg1.TextMatrix(1, 26)) <> "" Then
                                        ' Before 2022, a finalised file marked "Updated Return"
                                        ' cannot be unlocked.
                                        If Trim(msfg1.TextMatrix(2, 3)) = "Updated Return" Then
                                            MsgWelrezo("2549", "", "", "")
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If

                        End If
                        ' Any value other than 0.5 uses message 11 with UnlockMsg. For 0.5 the
                        ' message depends on the case: original with a child created gives 3057,
                        ' original flagged for correction gives 3129, other originals give 2514,
                        ' and non-original returns give 1093.
                        If (CDbl(msfg1.TextMatrix(5, 19)) <> 50 / 100) Then
                            If MsgWelrezo("11", "ACTION", UnlockMsg, "") = vbYes Then bUnlockConfirmed = True
                        Else
                            If bIsOriginalRet = True Then
                                If bChildCreated Then
                                    MsgNo = "3057"
                                Else
                                    If bAutoUnlockToApplyCorrection = True Then
                                        MsgNo = "3129"
                                    Else
                                        MsgNo = "2514"
                                    End If
                                End If
                            Else
                                MsgNo = "1093"
                            End If
                            If MsgWelrezo(MsgNo, "", "", "") = vbYes Then bUnlockConfirmed = True
                        End If
                        If bUnlockConfirmed Then
                            ' Unless this is a manual unlock and (0,24) is filled, a formula
                            ' classifies the return as Original, Revised, Rectified, Defective,
                            ' Updated Return or a Revised combination. For years whose first four
                            ' characters are below 2013, it gives 0 to 3 instead. Unlocking is
                            ' refused unless the result is Original and an entry for it is already
                            ' found in (5,25).
                            If bManualUnlock = False Then
                                If Trim(msfg1.TextMatrix(0, 24)) <> "" Then
                                    bSetVCYn = True
                                    VCYn = Trim(get_result_from_formula(msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]"))
                                    If UCase(VCYn) = "ORIGINAL" Then
                                        If GetOrSetArgValue(msfg1.TextMatrix(5, 25), "%S%" & VCYn & "%M%", "%E%", "", False, "") <> "" Then bSetVCYn = False
                                    End If
                                End If
                                If bSetVCYn = True Then
                                    MsgWelrezo("1193", "", "", "")
                                    bUnlockConfirmed = False
                                End If
                            End If
                        End If
                        If bUnlockConfirmed Then
                            ' For a child-created file, (9,4) is set to TRUE, which also skips the
                            ' filing-date prompt below. When (5,26) holds an e-filing date, the
                            ' upload button's tooltip reports it, and curfile is then backed up.
                            If bChildCreated = True Then
                                msfg1.TextMatrix(9, 4) = "TRUE"
                                Dim bIsEfiled As String = Trim(msfg1.TextMatrix(5, 26))
                                If bIsEfiled <> "" Then
                                    Toolbar.Item(0).Items(toolbar_index(Toolbar.Item(0), "ERETUPLOAD")).ToolTipText = "e-Filed on : " & bIsEfiled & " and later edited. To view Summary of changes, go to 'View' menu --> Changes summary."
                                End If
                                copy_and_backup(curfile)
                            End If

                            If bAutoUnlockToApplyCorrection = True Then
                                copy_and_backup(curfile)
                            End If

                            ' UnlockedTheForm becomes 1, or 2 if defaultfillingdate is set outside
                            ' FRMFORMS and the user answers Yes to message 12. Inside FRMFORMS
                            ' only CurrentDateTickMsg is set.
                            UnlockedTheForm = 1
                            If msfg1.TextMatrix(9, 4) <> "TRUE" Then
                                If defaultfillingdate = True Then
                                    If CurActiveForm = "FRMFORMS" Then
                                        CurrentDateTickMsg = True
                                    Else
                                        If MsgWelrezo("12", "", "", "") = vbYes Then
                                            UnlockedTheForm = 2
                                        End If
                                    End If
                                End If
                            End If
                            ' The track-change row is added while islocked is still True.
                            ' locking_file(Not islocked) then performs the unlock.
                            CreateNewTrackChangesRow(False)
                            locking_file(Not islocked)
                            If bAutoUnlockToApplyCorrection = True Then
                                Uploaded_det_historycell_update()
                                delete_ITR_updated_details()
                                ereturnsatge_icons_hide()
                            End If
                        End If
                    End If
                Else
                    If MsgWelrezo("1667", "Action", UnlockMsg, "") = vbYes Then locking_file(Not islocked)
                End If
            End If
        Else
            If GST_Software <> 1 Then
                ' Autolock answers Yes without asking. Otherwise one of four messages is chosen by
                ' whether changes are saved and whether FinalizeIdentity is 3.
                If Autolock = True Then
                    ansno = vbYes
                Else
                    If changes_saved = False Then
                        If FinalizeIdentity <> 3 Then
                            ansno = MsgWelrezo("7", "", "", "")
                        Else
                            ansno = MsgWelrezo("8", "", "", "")
                        End If
                    Else
                        If FinalizeIdentity <> 3 Then
                            ansno = MsgWelrezo("9", "", "", "")
                        Else
                            ansno = MsgWelrezo("10", "", "", "")
                        End If
                    End If
                End If
                If ansno = MsgBoxResult.Yes Then
                    ' An unnamed file is first offered a save. If it still has no name, finalising
                    ' is abandoned.
                    If Trim(curfile) = "" Then
                        saveselect(False, "", "", False)
                    End If
                    If Trim(curfile) = "" Then Exit Sub
                    FinalizeInitialValue = Val(Trim(msfg1.TextMatrix(5, 19)))
                    ' The stored value only moves down. For example, stored 3 with
                    ' FinalizeIdentity 1 writes 1, while stored 1 with identity 3 keeps 1. A
                    ' stored 0 or blank takes the new value and also records in (5,21), joined
                    ' with '#': machine name, date, time, gross total income, net tax and net tax
                    ' payable.
                    If FinalizeInitialValue > FinalizeIdentity Or FinalizeInitialValue = 0 Then
                        msfg1.TextMatrix(5, 19) = FinalizeIdentity
                        If FinalizeInitialValue = 0 Then
                            msfg1.TextMatrix(5, 21) = pcname() & "#" & Format(Now, "dd-MMM-yyyy") & "#" & Format(Now, "hh:mm:ss tt") & "#" & get_result_from_formula(msfg1, GetGlobalConstantValue("Gross Total Income", "")) & "#" & get_result_from_formula(msfg1, GetGlobalConstantValue("Net Tax", "")) & "#" & get_result_from_formula(msfg1, GetGlobalConstantValue("Net tax payable", ""))
                        End If
                    End If
                    chkfillingdate.CheckState = System.Windows.Forms.CheckState.Unchecked
                    locking_file(Not islocked)
                    ChkandCallProcessIndexes("FINALIZEFILE", False, "", False)
                    ' The file is saved last, so the new finalisation value, the lock state and
                    ' the FINALIZEFILE processing results are all written together.
                    saveselect(False, "", "", False)
                End If
            End If
        End If
        Exit Sub
ErrGen:
        msglog(Err.Description & Space(10) & "MnuLockClickEvent", False, True)
    End Sub
    ''' <summary>
    ''' Refreshes the current track-change record in (5,20), which is the text after the last '$'.
    ''' Its '#' fields 0 to 2 are kept, while fields 3 to 7 are overwritten with the time, gross
    ''' total income, net tax, net tax payable and batchno.
    ''' </summary>
    Public Sub UpdateExistingTrackChangesRow()
        Dim TrackChangeValuesArray() As String
        Dim UB As Integer
        Dim strTrackChges As String
        On Error GoTo ErrGen
        If Trim(msfg1.TextMatrix(5, 20)) = "" Then Exit Sub
        ' For example, "A#..$B#.." splits into the kept prefix "A#..$" and the current record
        ' "B#..". Without any '$', the whole cell is the current record and the cell is emptied
        ' before the record is appended back.
        If InStr(1, msfg1.TextMatrix(5, 20), "$") > 0 Then
            strTrackChges = Mid(msfg1.TextMatrix(5, 20), InStrRev(msfg1.TextMatrix(5, 20), "$") + 1)
            msfg1.TextMatrix(5, 20) = Mid(msfg1.TextMatrix(5, 20), 1, InStrRev(msfg1.TextMatrix(5, 20), "$"))
        Else
            strTrackChges = msfg1.TextMatrix(5, 20)
            msfg1.TextMatrix(5, 20) = ""
        End If

        TrackChangeValuesArray = Split(strTrackChges, "#")
        ' An empty record becomes eight empty fields. A shorter record is extended to indexes 0 to
        ' 7 with Preserve, so its existing fields survive, and a longer record keeps its extra
        ' fields.
        If strTrackChges = "" Then
            UB = -1
        Else
            UB = UBound(TrackChangeValuesArray)
        End If
        If UB < 7 Then
            ReDim Preserve TrackChangeValuesArray(7)
            UB = UBound(TrackChangeValuesArray)
        End If
        TrackChangeValuesArray(3) = Format(Now, "hh:mm:ss tt")
        TrackChangeValuesArray(4) = get_result_from_formula(msfg1, GetGlobalConstantValue("Gross Total Income", ""))  ' GROSSTOT
        TrackChangeValuesArray(5) = get_result_from_formula(msfg1, GetGlobalConstantValue("Net Tax", ""))   'NETTAX
        TrackChangeValuesArray(6) = get_result_from_formula(msfg1, GetGlobalConstantValue("Net tax payable", ""))   'NETPAYTAX
        TrackChangeValuesArray(7) = batchno
        strTrackChges = Join(TrackChangeValuesArray, "#")
        ' The rebuilt record is appended after the kept prefix, leaving earlier records untouched.
        msfg1.TextMatrix(5, 20) = msfg1.TextMatrix(5, 20) & strTrackChges
        Exit Sub
ErrGen:
        msglog(Err.Description & Space(10) & "UpdateExistingTrackChangesRow", False, True)
    End Sub
    Public Sub DeleteFinaliseIdentity(Optional ByVal bFromRevisedMenu As Boolean = False, Optional ByVal bFromSaveToFile As Boolean = False)
        'This function will delete finalisation identity, unlocking the file first if it is locked
        Dim bProcessAfterUnlock As Boolean
        Dim sFinalSerialNumber As String
        Dim sFormName As String
        On Error GoTo ErrGen
        ' Acts only when a finalisation value exists. A locked file is unlocked first, and when
        ' called from the revised menu with defaultfillingdate set, UnlockedTheForm becomes 2.
        If Val(Trim(msfg1.TextMatrix(5, 19))) > 0 Then
            If islocked = True Then
                locking_file(Not islocked)
                If bFromRevisedMenu Then
                    If defaultfillingdate = True Then
                        UnlockedTheForm = 2
                    End If
                End If
                bProcessAfterUnlock = True
            End If
            ' Before clearing, the old finalisation value is stored in (6,22) under a key made
            ' from the form name, which is the text after the last comma of (5,1). For example,
            ' "12,itr2" gives the key "%S%ITR2%M%". This step is skipped when called from saving
            ' to a file.
            If Not bFromSaveToFile Then
                sFinalSerialNumber = msfg1.TextMatrix(5, 1)
                sFormName = Trim(UCase(Mid(sFinalSerialNumber, InStrRev(sFinalSerialNumber, ",") + 1)))
                msfg1.TextMatrix(6, 22) = GetOrSetArgValue(msfg1.TextMatrix(6, 22), "%S%" & sFormName & "%M%", "%E%", "", True, msfg1.TextMatrix(5, 19))
            End If
            ' Clearing columns 19, 20 and 21 together removes the finalisation value, the
            ' track-change records and the first-finalisation snapshot.
            msfg1.TextMatrix(5, 19) = ""
            msfg1.TextMatrix(5, 20) = ""
            msfg1.TextMatrix(5, 21) = ""
            ChkAndCallPendingVC(bFromRevisedMenu)
            ' ProcessAfterUnlocking runs only when this call did the unlocking itself.
            If (bProcessAfterUnlock = True) Then
                ProcessAfterUnlocking(False)
            End If
        End If

        Exit Sub
ErrGen:
        msglog(Err.Description & Space(10) & "DeleteFinaliseIdentity", False, True)
    End Sub
End Class
