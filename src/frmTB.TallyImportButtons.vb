' Runs the Tally import panel of the trial balance form: picking a Tally company and starting the
' import, repairing the link, opening Tally, and locating it by folder. Shared state sits in row 1
' of frmmain.msfg1. Column 15 holds the imported company or a manual-TB marker, column 19 the
' inventory flag, column 20 the company details, and columns 23 and 27 argument strings.
' cmdTlyOpen_Click steps through lblRepair.Tag: a CLOSE state does the repair and moves to an OPEN
' state, and the next click shows the import frame. The manual path reads a folder into
' txtTlyPath, and pressing Enter there raises the click of PicUserBtns(4).
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the company from column 0 of the current msfgCompany row. There are three cases: a
    ''' first Tally import onto this TB, a change of company, or the same company again, which
    ''' resets nothing. It then records the company and runs cmd_master_outgrid_Click to do the
    ''' import.
    ''' </summary>
    Private Sub cmdImport_Click()
        On Error GoTo CmdImport_err
        Dim AdjYearMismatchMsg As String
        Dim ThisCom As String
        Dim OLDTallName As String
        Dim response As Byte
        Dim MsgBoxType As Byte
        Dim BoxDefault As Integer

        If Not UnlockWithMsg(Me, 1, False, False) Then Exit Sub

        ThisCom = ""
        ' Row 0 counts as no selection, so ThisCom stays empty.
        If msfgCompany.Row <> 0 Then ThisCom = msfgCompany.get_TextMatrix(msfgCompany.Row, 0)

        If ThisCom = "" Then
            ' The message appears only when there are rows to choose from; with just the header
            ' row the grid only gets focus.
            If msfgCompany.Rows > 1 Then
                MsgWelrezo("406", "", "", "")
            End If
            msfgCompany.Focus()
            Exit Sub
        End If

        ' An empty column 15 or a TB not marked as Tally means this is the first Tally import onto
        ' the current TB.
        If Trim(frmmain.msfg1.get_TextMatrix(1, 15)) = "" Or TallyTB = False Then
            ' A grid of eight rows or fewer is switched to Tally mode without asking; a larger one
            ' needs confirmation first.
            If MSFgTrialBal.Rows <= 8 Then
                frmmain.msfg1.set_TextMatrix(1, 19, "0")                   'so 'WITHOUT INVENTORY' TB will be shown
                mnuTallyImportArray(menu_index(mnuTallyImportArray, "INVENTORY")).Text = "&With Inventory"
                TallyTB = True
                SetTallyManualTBCaption()
            Else
                If MsgWelrezo("407", "", "", "") = vbNo Then
                    Exit Sub
                End If

                If frmmain.msfg1.get_TextMatrix(1, 15) = "#MANUALTB$YES|" Then
                    ' The export always runs while the menu reads HidePYStr. If it does not, the
                    ' menu is toggled before the export and toggled back after, which leaves the
                    ' view as it was.
                    If UCase(mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text) = UCase(HidePYStr) Then
                        mnuexporttoexcel_Click(True)
                    Else
                        ' Display PY figures
                        mnuTbViewArray_Click_event("SHOWHIDEPYFIG")
                        mnuexporttoexcel_Click(True)
                        mnuTbViewArray_Click_event("SHOWHIDEPYFIG")
                    End If
                    ' The manual TB is exported before this delete, so its figures survive in the
                    ' Excel file.
                    delTrialBal(True, False, True)
                End If

                frmmain.msfg1.set_TextMatrix(1, 19, "0") 'so 'WITHOUT INVENTORY' TB will be shown
                mnuTallyImportArray(menu_index(mnuTallyImportArray, "INVENTORY")).Text = "&With Inventory"
                TallyTB = True
                SetTallyManualTBCaption()
            End If
        Else
            ' Only the part before "<SEPG>" is compared, e.g. "ABC LTD<SEPG>X" gives "ABC LTD".
            ' The text was upper-cased first, so the text and binary searches find the same
            ' position.
            OLDTallName = UCase(Trim(frmmain.msfg1.get_TextMatrix(1, 15)))
            If InStr(1, OLDTallName, "<SEPG>", CompareMethod.Text) > 0 Then OLDTallName = Mid(OLDTallName, 1, InStr(1, OLDTallName, "<SEPG>", CompareMethod.Binary) - 1)
            If OLDTallName <> UCase(Trim(ThisCom)) Then
                AdjYearMismatchMsg = "You are trying to import data from tally by changing the company from '" & OLDTallName & "' to '" & ThisCom & "'." & vbNewLine & _
                "Do you want to retain existing adjustment entries, previous year figures, ledgers/groups even after importing data from tally?" & vbNewLine & "Click Yes - to retain " & _
                  vbNewLine & "Click No - to delete" & vbNewLine & "Click Cancel - to abort Tally-import."

                ' Cancel is the default button, so pressing Enter aborts the import.
                MsgBoxType = vbYesNoCancel : BoxDefault = vbDefaultButton3

                ' PREVYEAR=YES in column 23 means keep data without asking. Otherwise the question
                ' is asked only when adjustment entries exist or column 27 has ISEDITED=YES; with
                ' neither, Yes is assumed.
                If UCase(getArgColVal("PREVYEAR", Trim(frmmain.msfg1.get_TextMatrix(1, 23)))) = "YES" Then
                    response = vbYes
                Else
                    If AdjEntryDataExists() Or getArgColVal("ISEDITED", Trim(frmmain.msfg1.get_TextMatrix(1, 27))) = "YES" Then
                        response = MsgBoxvb6(AdjYearMismatchMsg, MsgBoxType + BoxDefault, ProductTitle)
                    Else
                        response = vbYes
                    End If
                End If

                If response = vbCancel Or (MsgBoxType = vbYesNo And response = vbNo) Then
                    Exit Sub
                ElseIf response = vbNo Then
                    ' No wipes the existing TB before import; Yes keeps it and only the inventory
                    ' setting is reset.
                    delTrialBal(True, False, True)
                End If


                frmmain.msfg1.set_TextMatrix(1, 19, "0") 'so 'WITHOUT INVENTORY' TB will be shown
                mnuTallyImportArray(menu_index(mnuTallyImportArray, "INVENTORY")).Text = "&With Inventory"
            End If
        End If

        fraBS_PL.Visible = False
        frasch.Visible = False
        MsfgBS.Visible = False
        MsfgPL.Visible = False
        MsfgSch.Visible = False
        FraTlyImport.Visible = False
        ''*******For importing data from tally for selected company
        frmmain.msfg1.set_TextMatrix(1, 15, ThisCom)
        ' Column 20 becomes company-grid columns 2, 3 and 1 joined by "?".
        frmmain.msfg1.set_TextMatrix(1, 20, msfgCompany.get_TextMatrix(msfgCompany.Row, 2) & "?" & msfgCompany.get_TextMatrix(msfgCompany.Row, 3) & "?" & msfgCompany.get_TextMatrix(msfgCompany.Row, 1))
        IsTallyPrime = False
        IsgrpComp = 0 'initialise
        ' The aggregate flag in column 5 is checked only for Prime companies; otherwise IsgrpComp
        ' stays 0.
        If InStr(1, msfgCompany.get_TextMatrix(msfgCompany.Row, 4), "#IsTallyPrime$YES|", CompareMethod.Text) > 0 Then
            IsTallyPrime = True
            If InStr(1, msfgCompany.get_TextMatrix(msfgCompany.Row, 5), "#ISAGGREGATE$YES|", CompareMethod.Text) > 0 Then IsgrpComp = 1
        End If

        ' The button stays disabled while the import runs to block a second click. Every exit path
        ' below re-enables it, including the error handler.
        PicUserBtns(0).Enabled = False
        cmd_master_outgrid_Click(cmd_master_outgrid, New System.EventArgs())
        ' On entry_REPEAT the routine leaves early, so the tooltip keeps its current visibility.
        If entry_REPEAT = True Then PicUserBtns(0).Enabled = True : Exit Sub
        lblgtooltip.Visible = False
        PicUserBtns(0).Enabled = True

        Exit Sub
CmdImport_err:
        PicUserBtns(0).Enabled = True
        msglog(Err.Description & Space(10) & "cmdimport_Click_frmtly", False, True) 'ERROR Msg
    End Sub
    ''' <summary>
    ''' Reads the per-PC list of used ports, passes it to the repair routine, then saves whatever
    ''' TlyUsedPorts holds afterwards.
    ''' </summary>
    Private Sub cmdRepair_Click()

        On Error GoTo cmdRepair_Err
        Dim TlyUsedPorts As String
        TlyUsedPorts = Getsetting_Value("TelvaNix", "PCWiseSetting", "TLYUSEDPORTS", "", "")
        cmdRepair_Click_Event(Me, msfgTally, pb1, TlyUsedPorts)
        SaveUsedPorts(TlyUsedPorts)
        Exit Sub
cmdRepair_Err:
        msglog(Err.Description & Space(10) & "cmdRepair_Click", False, True) 'ERROR Msg
    End Sub
    Private Sub cmdTlyOpen_Click()
        Dim tallyrow As Integer
        Dim TallyDet As String
        Dim ThisTlyPath As String
        Dim PortNo As String
        Dim tallyver As String

        On Error GoTo cmdTlyOpen_err
        PicUserBtns(5).Enabled = False
        If lblRepair.Tag = "CLOSE" Or lblRepair.Tag = "CLOSEANDSHIFT" Then
            ' TallyArgs is "path#exe#port". For example "P#C:\Tally\Tally.exe#9000" gives
            ' ThisTlyPath "P", tallyver "C:\Tally\Tally.exe" and PortNo "9000". If a "#" is
            ' missing, Mid gets a negative length and control jumps to the error handler.
            TallyDet = TallyArgs
            ThisTlyPath = Mid(TallyDet, 1, InStr(1, TallyDet, "#") - 1)
            TallyDet = Mid(TallyDet, InStr(1, TallyDet, "#") + 1)
            tallyver = Mid(TallyDet, 1, InStr(1, TallyDet, "#") - 1)
            TallyDet = Mid(TallyDet, InStr(1, TallyDet, "#") + 1)
            PortNo = TallyDet
            CmdRefresh_Click_Event(Me, msfgTally, msfgCompany, pb1, "", False)
            ' A negative row means this Tally is not in the refreshed list, so the repair steps
            ' run. If it is found, the click only re-enables the button and the tag stays
            ' unchanged.
            tallyrow = getTallyRow(msfgTally, tallyver, ThisTlyPath)
            If tallyrow < 0 Then
                FraRepair.Visible = False
                If lblRepair.Tag = "CLOSEANDSHIFT" Then
                    ' A True result, meaning the repair output contained "?", switches the user to
                    ' manual browsing and ends the click.
                    If StartTlyLinkRepair(tallyver) = True Then
                        chkBrowse.CheckState = System.Windows.Forms.CheckState.Checked
                        chkBrowse.Text = "Automatic connection to 'Tally', which is running in this PC, could not be done." & vbNewLine & _
                            "To import from the 'Tally' program, click on 'Browse' -> Select the folder in which 'Tally' program is installed in the network PC -> Click 'OK'"
                        showImportFrame(False)
                        PicUserBtns(5).Enabled = True : Exit Sub
                    End If
                End If
                Dim Tlypath As String
                ' Keeps the folder of the exe: "C:\Tally\Tally.exe" gives "C:\Tally".
                Tlypath = Mid(tallyver, 1, InStrRev(tallyver, "\") - 1)

                ' The backup is taken before the optional client/server and port-number changes
                ' below.
                CreateIniBackup(Tlypath)

                If TallyActNone = 1 Then 'if tally act none
                    Tlypath = Mid(tallyver, 1, InStrRev(tallyver, "\") - 1)
                    SetClientServer(Tlypath)
                End If

                If PortNoChange = 1 Then
                    Tlypath = Mid(tallyver, 1, InStrRev(tallyver, "\") - 1)

                    ChangePortNo(Tlypath, PortNo)

                End If
                ' The label shows whatever Z holds after the message call. Setting the tag to OPEN
                ' sends the next click to the branch that shows the import frame.
                FraRepair.Visible = True
                Dim Z As String
                Z = "YES"
                MsgWelrezo("1813", "", "", Z)
                lblRepair.Text = Z
                lblRepair.Tag = "OPEN"
            Else
                PicUserBtns(5).Enabled = True
                Exit Sub
            End If
        ElseIf lblRepair.Tag = "OPEN" Then
            TallyDet = TallyArgs
            ThisTlyPath = Mid(TallyDet, 1, InStr(1, TallyDet, "#") - 1)
            TallyDet = Mid(TallyDet, InStr(1, TallyDet, "#") + 1)
            tallyver = Mid(TallyDet, 1, InStr(1, TallyDet, "#") - 1)
            TallyDet = Mid(TallyDet, InStr(1, TallyDet, "#") + 1)
            PortNo = TallyDet
            CmdRefresh_Click_Event(Me, msfgTally, msfgCompany, pb1, "", False)
            tallyrow = getTallyRow(msfgTally, tallyver, ThisTlyPath)
            ' Only -1 stops here, whereas the first branch stops on any negative row.
            If tallyrow = -1 Then PicUserBtns(5).Enabled = True : Exit Sub
            FraRepair.Visible = False
            showImportFrame(False)
        ElseIf lblRepair.Tag = "CLOSEMANUAL" Or lblRepair.Tag = "CLOSEANDSHIFTMANUAL" Then
            TallyDet = TallyArgs
            ThisTlyPath = Mid(TallyDet, 1, InStr(1, TallyDet, "#") - 1)
            TallyDet = Mid(TallyDet, InStr(1, TallyDet, "#") + 1)
            tallyver = Mid(TallyDet, 1, InStr(1, TallyDet, "#") - 1)
            TallyDet = Mid(TallyDet, InStr(1, TallyDet, "#") + 1)
            PortNo = TallyDet
            FraRepair.Visible = False
            If lblRepair.Tag = "CLOSEANDSHIFTMANUAL" Then
                If StartTlyLinkRepair(tallyver) = True Then
                    chkBrowse.CheckState = System.Windows.Forms.CheckState.Checked
                    chkBrowse.Text = "Automatic connection to 'Tally' located in the path " & tallyver & " could not be done." & vbNewLine & "Please give a different path and try again."
                    showImportFrame(False)
                    PicUserBtns(5).Enabled = True : Exit Sub
                End If
            End If
            Dim Tlypath As String
            Tlypath = Mid(tallyver, 1, InStrRev(tallyver, "\") - 1)

            CreateIniBackup(Tlypath)

            If TallyActNone = 1 Then 'if tally act none
                Tlypath = Mid(tallyver, 1, InStrRev(tallyver, "\") - 1)
                SetClientServer(Tlypath)
            End If

            If PortNoChange = 1 Then
                Tlypath = Mid(tallyver, 1, InStrRev(tallyver, "\") - 1)

                ChangePortNo(Tlypath, PortNo)

            End If
            FraRepair.Visible = True
            Dim Z As String
            Z = "YES"
            MsgWelrezo("1813", "", "", Z)
            lblRepair.Text = Z
            lblRepair.Tag = "OPENMANUAL"
        ElseIf lblRepair.Tag = "OPENMANUAL" Then
            ' The final argument True matches the refresh call made by GetTallyManually on the
            ' manual path.
            CmdRefresh_Click_Event(Me, msfgTally, msfgCompany, pb1, "", True)
            FraRepair.Visible = False
            showImportFrame(False)
        End If

        Dim Z1 As String
        PicUserBtns(5).Enabled = True
        Exit Sub
cmdTlyOpen_err:
        PicUserBtns(5).Enabled = True
        Z1 = Err.Description & Space(10) & "cmdTlyOpen_Click"
        msglog(Z1, False, True)
    End Sub
    ''' <summary>
    ''' The path box and its OK button become visible even if the dialog is cancelled; an empty
    ''' result leaves the previous text in place.
    ''' </summary>
    Private Sub cmdTlyBrowse_Click()
        On Error GoTo cmdTlyBrowse_Err
        Dim fs As New Scripting.FileSystemObject
        Dim Pathname As String
        Pathname = BrowseFolder(fdBrowse, "Browse for 'Tally' program folder", "", "", 0)
        txtTlyPath.Visible = True
        PicUserBtns(4).Visible = True
        If Trim(Pathname) = "" Then Exit Sub
        txtTlyPath.Text = Pathname

        Exit Sub
cmdTlyBrowse_Err:
        Dim Z As String
        Z = Err.Description & Space(10) & "cmdTlyBrowse_Click_FrmTB" 'ERROR Msg
        msglog(Z, False, True)
    End Sub
    Private Sub cmdTlyPathOK_Click()
        On Error GoTo cmdTlyPathOK_E
        ' The extra parentheses pass a copy, so the ByRef parameter cannot change txtTlyPath.Text.
        GetTallyManually((txtTlyPath.Text))
        If OSNotCompatible = True Then
            ' AvoidfrmActivated is 1 only around the Select call and is reset before the form
            ' closes.
            AvoidfrmActivated = 1
            If Me.IsHandleCreated = False Then Me.Select()
            AvoidfrmActivated = 0
            Me.Close()
        ElseIf msfgCompany.Visible = True And FraTlyImport.Visible = True Then
            msfgCompany.Row = 0
            msfgCompany.Col = 0
            msfgCompany.Focus()
        End If
        Exit Sub
cmdTlyPathOK_E:
        Dim Z As String
        Z = Err.Description & Space(10) & "cmdTlyPathOK_Click"
        msglog(Z, False, True)
    End Sub
    Private Sub GetTallyManually(ByRef tallyPath As String)
        On Error GoTo GetTallyManually_Err
        Dim fs As New Scripting.FileSystemObject
        Dim TlyPath As String
        ' An empty path is ignored. A path containing "\" must contain Tally.ini; a path without a
        ' backslash skips that check.
        If Trim(tallyPath) = "" Then Exit Sub
        If InStr(1, tallyPath, "\") > 0 Then
            If fs.FileExists(tallyPath & "\Tally.ini") = False Then
                MsgWelrezo("408", "", "", "")
                Exit Sub
            End If
        End If
        CmdRefresh_Click_Event(Me, msfgTally, msfgCompany, pb1, "", True)
        If OSNotCompatible = True Then Exit Sub
        ' If the company has not been added, the user is offered a repair of the last Tally row
        ' (Rows - 1). The repair uses the stored port list, which is saved again afterwards.
        If checkCompanyAdded(Me, msfgCompany, msfgTally) = False Then
            If MsgWelrezo("409", "", "", "") = vbYes Then 'if user wants repair
                TlyPath = Getsetting_Value("TelvaNix", "PCWiseSetting", "TLYUSEDPORTS", "", "")   'so here call repair with port no of manual tally
                TallyLinkRepairManual(Me, msfgTally.Rows - 1, msfgTally, pb1, TlyPath)
                SaveUsedPorts(TlyPath)
            End If
        End If

        fs = Nothing

        Exit Sub
GetTallyManually_Err:
        Dim Z As String
        Z = Err.Description & Space(10) & "GetTallyManually" 'ERROR Msg
        msglog(Z, False, True)
    End Sub
    ''' <summary>
    ''' Creates the repair object late-bound and runs mode 3 on the exe path. It returns True only
    ''' when the result contains "?"; otherwise, and after any handled error, it returns False.
    ''' </summary>
    Private Function StartTlyLinkRepair(ExePath As String) As Boolean
        On Error GoTo ErrHandler
        Dim TBRepairObj As Object
        Dim Result As String
        Dim CopyRegistered As Integer
        TBRepairObj = CreateObject("TBRepair.TlyPath")
        ' Strips one trailing backslash, so "C:\Tally\" becomes "C:\Tally".
        If VB.Right(Trim(ExePath), 1) = "\" Then ExePath = Mid(ExePath, 1, Len(ExePath) - 1)
        Result = TBRepairObj.RepairStart(3, ExePath) '3 = to avoid tallyact which is always open and to check Is other operating system except user is running towards 'TALLY.EXE' is true
        If InStr(1, Result, "?") > 0 Then StartTlyLinkRepair = True

        TBRepairObj = Nothing
        Exit Function
ErrHandler:
        TBRepairObj = Nothing
        ' Error 429 means the object could not be created. The first time, the DLL is copied and
        ' registered and Resume retries the failing line. CopyRegistered is local, so it survives
        ' that Resume, and a second failure shows message 410 instead of looping.
        If Err.Number = 429 Then
            If CopyRegistered = 1 Then
                MsgWelrezo("410", "", "", "")
            Else
                DllCopyAndRegister(Me, Err.Description, "StartTlyLinkRepair", "TBRepair.dll", False)
                CopyRegistered = 1
                Resume
            End If
        Else
            msglog(Err.Description & Space(10) & "StartTlyLinkRepair", False, True)
        End If

    End Function
    Private Sub txtTlyPath_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtTlyPath.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo ErrHandler
        ' Enter fires the click of PicUserBtns(4), the same button the browse routine makes
        ' visible.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            PicUserBtns_Click(PicUserBtns.Item(4), New System.EventArgs())
        End If
        GoTo EventExitSub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtTlyPath_KeyPress", False, True)
EventExitSub:
        ' KeyAscii is never changed here, so the key passes through; only a value of 0 would mark
        ' it handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
End Class
