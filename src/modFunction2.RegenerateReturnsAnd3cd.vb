' Regenerates the electronic or paper return for whichever form is loaded in the XML view. It
' dispatches on the view's Tag to a form-specific handler, or falls back to a toolbar button, and
' then may return the user to data entry. It also resolves the Internet Explorer major version
' from a cached global or the registry, and decides when a service-tax backup reminder is due. The
' rest moves inventory rows and tax-audit subtables between the ITR grid and the 3CD grid during
' version conversion. The routines share global flags such as BackTo_DataEntry,
' GST_Ereturn_Offline, b3CDOpenForVersionConv and itr_alreadyentered, and each one logs its own
' errors through msglog.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports Microsoft.Win32
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Module modFunction2

    Public Sub ReGenerateEReturn()

        On Error GoTo L0

        ' The entry value of BackTo_DataEntry is kept so that it, not whatever the called handler
        ' leaves behind, decides the return to data entry after regeneration.
        Dim BackTo_DataEntry_LocalCount As Byte

        BackTo_DataEntry_LocalCount = BackTo_DataEntry

        ' Tags are compared trimmed and uppercased, so " form3cd " matches. Each form branch
        ' clears the offline flag and runs its handler only when ProcessBeforeToolBarClick(2)
        ' returns True. Otherwise it exits without restoring BackTo_DataEntry.
        If UCase(Trim(frmmain.FrmXML.Tag)) = "FORM3CD" Then
            GST_Ereturn_Offline = 0
            If frmmain.ProcessBeforeToolBarClick(2) = True Then
                ' fbtflag is reset to 0 before every form-specific handler runs.
                frmmain.fbtflag = 0
                frmmain.mnuform3CDeR_Click(Nothing, New EventArgs)
            Else
                Exit Sub
            End If
        ElseIf UCase(Trim(frmmain.FrmXML.Tag)) = "FORM29B" Or UCase(Trim(frmmain.FrmXML.Tag)) = "FORM29C" Then
            GST_Ereturn_Offline = 0
            If frmmain.ProcessBeforeToolBarClick(2) = True Then
                frmmain.fbtflag = 0
                frmmain.mnuform29bcereturn_Click(Nothing, New EventArgs)
            Else
                Exit Sub
            End If
        ElseIf UCase(Trim(frmmain.FrmXML.Tag)) = "FORM10B" Then
            GST_Ereturn_Offline = 0
            If frmmain.ProcessBeforeToolBarClick(2) = True Then
                frmmain.fbtflag = 0
                frmmain.mnuform10beReturn_Click(Nothing, New EventArgs)
            Else
                Exit Sub
            End If
        ElseIf UCase(Trim(frmmain.FrmXML.Tag)) = "FORM10BB" Then
            GST_Ereturn_Offline = 0
            If frmmain.ProcessBeforeToolBarClick(2) = True Then
                frmmain.fbtflag = 0
                frmmain.mnuform10bbeReturn_Click(Nothing, New EventArgs)
            Else
                Exit Sub
            End If
        ElseIf UCase(Trim(frmmain.FrmXML.Tag)) = "FORM3CEB" Then
            GST_Ereturn_Offline = 0
            If frmmain.ProcessBeforeToolBarClick(2) = True Then
                frmmain.fbtflag = 0
                frmmain.mnuForm3CEB_eReturn()
            Else
                Exit Sub
            End If
        ElseIf UCase(Trim(frmmain.FrmXML.Tag)) = "FORMBB" Then
            GST_Ereturn_Offline = 0
            If frmmain.ProcessBeforeToolBarClick(2) = True Then
                frmmain.fbtflag = 0
                ' FORMBB goes through the BA e-return routine with an empty string and 0 as
                ' arguments.
                frmmain.mnuFormBA_ereturn("", 0)
            Else
                Exit Sub
            End If
        ElseIf GST_Software = 1 Then
            If InStr(1, frmmain.FrmXML.Tag, "FORMGSTR", vbTextCompare) > 0 Then
                Call frmfbt.formGenCommon(1, UCase(Trim(frmmain.FrmXML.Tag)), -1, GST_Ereturn_Offline, True)
            End If
        Else
            ' Any other form presses the toolbar item keyed "ERETURN", located by toolbar_index.
            frmmain.Toolbar1_ButtonClick(frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "ERETURN")))
        End If

        BackTo_DataEntry = BackTo_DataEntry_LocalCount
        ' The return to data entry happens only when the XML view has been hidden and the saved
        ' value is nonzero.
        If frmmain.FrmXML.Visible = False Then
            GST_Ereturn_Offline = 0
            If BackTo_DataEntry <> 0 Then
                BackToRespectiveDataEntry()
            End If
        End If

        Exit Sub
L0:
        ' On error the saved BackTo_DataEntry is not written back and no return to data entry
        ' happens.
        msglog(Err.Description & Space(10) & "ReGenerateEReturn")

    End Sub
    ''' <summary>
    ''' Mirrors ReGenerateEReturn for paper returns, but never touches GST_Ereturn_Offline.
    ''' </summary>
    Public Sub ReGeneratePaperRetrun()
        On Error GoTo L0

        Dim BackTo_DataEntry_LocalCount As Byte
        BackTo_DataEntry_LocalCount = BackTo_DataEntry

        If UCase(Trim(frmmain.FrmXML.Tag)) = "FORM10B" Then
            If frmmain.ProcessBeforeToolBarClick(2) = True Then
                frmmain.fbtflag = 0
                frmmain.mnuform10bPaperReturn_Click(Nothing, New EventArgs)
            Else
                Exit Sub
            End If
        ElseIf UCase(Trim(frmmain.FrmXML.Tag)) = "FORM10BB" Then
            If frmmain.ProcessBeforeToolBarClick(2) = True Then
                frmmain.fbtflag = 0
                frmmain.mnuform10bbPaperReturn_Click(Nothing, New EventArgs)
            Else
                Exit Sub
            End If
        ElseIf UCase(Trim(frmmain.FrmXML.Tag)) = "FORM29B" Or UCase(Trim(frmmain.FrmXML.Tag)) = "FORM29C" Then
            If frmmain.ProcessBeforeToolBarClick(2) = True Then
                frmmain.fbtflag = 0
                frmmain.mnuform29bcpaper_Click(Nothing, New EventArgs)
            Else
                Exit Sub
            End If
        ElseIf UCase(Trim(frmmain.FrmXML.Tag)) = "FORM3CD" Then
            If frmmain.ProcessBeforeToolBarClick(2) = True Then
                frmmain.fbtflag = 0
                frmmain.mnuform3CDshow_Click(Nothing, New EventArgs)
            Else
                Exit Sub
            End If
        ElseIf UCase(Trim(frmmain.FrmXML.Tag)) = "FORM3CEB" Then
            If frmmain.ProcessBeforeToolBarClick(2) = True Then
                frmmain.fbtflag = 0
                ' The 3CEB handler receives the menu item keyed "3CEB_PAPERRET" as its sender,
                ' which selects the paper-return action.
                frmmain.mnuForm3CEB_Click(frmmain.mnuForm3CEB(menu_index(frmmain.mnuForm3CEB, "3CEB_PAPERRET")), New EventArgs)
            Else
                Exit Sub
            End If
        ElseIf UCase(Trim(frmmain.FrmXML.Tag)) = "FORMBA" Or UCase(Trim(frmmain.FrmXML.Tag)) = "FORMBB" Or (GST_Software = 1 And InStr(1, frmmain.FrmXML.Tag, "FORMGSTR", vbTextCompare) > 0) Then
            If frmmain.ProcessBeforeToolBarClick(2) = True Then
                frmmain.fbtflag = 0
                If GST_Software = 1 And InStr(1, frmmain.FrmXML.Tag, "FORMGSTR", vbTextCompare) > 0 Then
                    ' The first argument is 0 here and 1 in the e-return path, and the offline
                    ' argument is fixed at 0.
                    Call frmfbt.formGenCommon(0, UCase(Trim(frmmain.FrmXML.Tag)), -1, 0, True)
                Else
                    frmmain.mnuFormBA_Paperret_Click(UCase(Trim(frmmain.FrmXML.Tag)), 0)
                End If
            Else
                Exit Sub
            End If
        Else
            ' Any other form presses the toolbar item keyed "PAPERRETURN".
            frmmain.Toolbar1_ButtonClick(frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "PAPERRETURN")))
        End If

        BackTo_DataEntry = BackTo_DataEntry_LocalCount
        If frmmain.FrmXML.Visible = False Then
            If BackTo_DataEntry <> 0 Then
                BackToRespectiveDataEntry()
            End If
        End If

        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "ReGeneratePaperRetrun")

    End Sub

    ''' <summary>
    ''' Returns the major version as an integer and caches it in ieversion_global. A cached value
    ''' prefixed "$T" is resolved through get_ieversion_fromtxt. A cached value that gives 0 or less
    ''' falls through to the registry lookup.
    ''' </summary>
    Public Function GetIEVersion() As Integer
        On Error GoTo L0
        Dim arrBrowser(10) As String
        Dim ieversion_local As String
        Dim reg_version As String
        Dim strVersion As Integer
        If Trim(ieversion_global) <> "" Then
            If UCase(Mid(Trim(ieversion_global), 1, 2)) = "$T" Then
                ieversion_local = Trim(Replace(ieversion_global, "$T", "", 1, -1, vbTextCompare))
                ieversion_global = get_ieversion_fromtxt(ieversion_local)
                If Val(ieversion_global) > 0 Then
                    GetIEVersion = Val(ieversion_global)
                    Exit Function
                End If
            Else
                If IsNumeric(Val(ieversion_global)) Then
                    If Val(ieversion_global) > 0 Then
                        GetIEVersion = Val(ieversion_global)
                        Exit Function
                    End If
                End If
            End If

        End If
        ' The svcVersion value is read first, and the Version value only when svcVersion is blank.
        reg_version = RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Internet Explorer", "svcVersion")
        If Trim(reg_version) = "" Then
            reg_version = RegGetValue2(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Internet Explorer", "Version")
        End If
        ' Find the version number of Internet Explorer
        reg_version = Mid(reg_version, 1, InStr(1, reg_version, ".", vbBinaryCompare) - 1)
        strVersion = CShort(reg_version)
        ieversion_global = strVersion
        GetIEVersion = strVersion
        Exit Function
L0:
        GetIEVersion = strVersion
    End Function

    ''' <summary>
    ''' Returns True when a service-tax backup reminder is due and then stamps today's date. It
    ''' returns False when the data folder does not exist or an error occurs.
    ''' </summary>
    Public Function ChkServiceTaxBackup() As Boolean
        On Error GoTo L0

        Dim backup_date As String, data_drv As String

        Dim objFSO As New Scripting.FileSystemObject

        backup_date = ""
        data_drv = ""

        If objFSO.FolderExists(ServiceTax_data_folder_path) = False Then
            Exit Function
        End If

        ' The last reminder date is read from the application-info grid under the key
        ' ST_BACKUPDATE.
        GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "ST_BACKUPDATE", backup_date, data_drv)

        If Trim(backup_date) <> "" Then
            ' A gap of 29 days returns False, while 30 or more days returns True and stores today
            ' in dd-MMM-yyyy form.
            If DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(backup_date), CDate(VB6.Format(Today, "dd-MMM-yyyy"))) >= 30 Then
                ChkServiceTaxBackup = True
                SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "ST_BACKUPDATE", VB6.Format(Today, "dd-MMM-yyyy"), "")
            End If
        Else
            ' A missing stored date counts as due, so the first check always returns True and
            ' starts the 30-day cycle.
            ChkServiceTaxBackup = True
            SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "ST_BACKUPDATE", VB6.Format(Today, "dd-MMM-yyyy"), "")
        End If

        Exit Function
L0:
        ChkServiceTaxBackup = False
        msglog(Err.Description & Space(10) & "ChkServiceTaxBackup")
    End Function

    ''' <summary>
    ''' Removes only the contiguous block of inventory rows at the bottom of the 3CD grid, going by
    ''' the heading in column 7. For example, with rows X, Raw Materials, Traded Goods, both of the
    ''' last two are removed and X stops the scan.
    ''' </summary>
    Public Sub Delete3cdRows()

        On Error GoTo L0

        Dim f1 As Integer, strDesc As String

        For f1 = MDIItax.MSFGFRM1(2).Rows - 1 To 0 Step -1
            strDesc = Trim(UCase(MDIItax.MSFGFRM1(2).get_TextMatrix(f1, 7)))
            If strDesc = "TRADED GOODS" Or strDesc = "RAW MATERIALS" Or strDesc = "FINISHEDPRODUCTS" Then
                MDIItax.MSFGFRM1(2).RemoveItem(f1)
            Else
                Exit For
            End If
        Next

        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "Delete3cdRows")

    End Sub

    ''' <summary>
    ''' Scans the grid bottom-up and returns True on the first match. A match is an inventory row
    ''' whose column 9 is "0" and whose column 1 is non-blank, or, when the entered ITR is FORM4, a
    ''' TAXAUDIT row with "+" in column 0. Any other heading, or a TAXAUDIT row under another ITR,
    ''' ends the scan with False.
    ''' </summary>
    Public Function ChkValueExistinITR(ByRef msfg As AxwingridCAERPV1.Axwingrid) As Boolean
        On Error GoTo L0

        ChkValueExistinITR = False

        Dim i As Integer, strDesc As String

        For i = msfg.Rows - 1 To 0 Step -1
            strDesc = Trim(UCase(msfg.get_TextMatrix(i, 7)))
            If strDesc = "TRADED GOODS" Or strDesc = "RAW MATERIALS" Or strDesc = "FINISHEDPRODUCTS" Then
                If msfg.get_TextMatrix(i, 9) = "0" Then
                    If Trim(msfg.get_TextMatrix(i, 1)) <> "" Then
                        ChkValueExistinITR = True
                        Exit Function
                    End If
                End If
            ElseIf strDesc = "TAXAUDIT" Then
                If Trim(UCase(itr_alreadyentered)) = "FORM4" Then
                    If InStr(1, msfg.get_TextMatrix(i, 0), "+") > 0 Then
                        ChkValueExistinITR = True
                        Exit Function
                    End If
                Else
                    Exit Function
                End If
            Else
                Exit Function
            End If

        Next

        Exit Function
L0:
        msglog(Err.Description & Space(10) & "ChkValueExistinITR")

    End Function
    ''' <summary>
    ''' Option 1 runs the year-change load of the ITR and 3CD grids, option 2 loads only the 3CD
    ''' grid and tags it, and option 3 opens the 3CD screen through the toolbar path. Every path
    ''' then trims the trailing inventory rows.
    ''' </summary>
    Public Sub open3cdForVersionConversion(ByVal bOpen3cdOption As Byte)

        On Error GoTo L0

        '1-->IT Form from portal
        '2-->Form3Cd
        '3-->Form 3CD from tool bar
        Dim MSFGITR As AxwingridCAERPV1.Axwingrid
        Dim msfg3cd As AxwingridCAERPV1.Axwingrid
        If bOpen3cdOption = 1 Or bOpen3cdOption = 2 Then
            frmforms_form_name = "FORM3CD"
            ref_table_name = ""
            If bOpen3cdOption = 1 Then
                With MDIItax
                    MSFGITR = .MSFGFRM1B4YRCH(2)
                    msfg3cd = .MSFGFRM1(2)
                End With
                frmmain.Form1And3CDYearChangeEvent(MSFGITR, msfg3cd)
            Else
                msfg3cd = MDIItax.MSFGFRM1(2)
                loadform1_yrch(msfg3cd)
                MDIItax.MSFGFRM1(2).Tag = "#FORM$" & frmforms_form_name & "|"
            End If
            ' The current batchno is written under the #3CDBATCH$ key of cell (1,7) of msfg1.
            ' Other "|"-separated arguments in that cell are kept.
            frmmain.msfg1.set_TextMatrix(1, 7, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(1, 7), "#3CDBATCH$", "|", "", True, batchno))
        ElseIf bOpen3cdOption = 3 Then
            b3CDOpenForVersionConv = 1
            Show3cdDetails()

            ' The loop pumps messages until other code sets the flag back to 0. Until then this
            ' call does not return.
            Do While b3CDOpenForVersionConv = 1
                Application.DoEvents()
            Loop
            b3CDOpenForVersionConv = 0
        End If

        Delete3cdRows()

        Exit Sub
L0:
        ' The flag is cleared on error so a stuck wait state is not left behind.
        b3CDOpenForVersionConv = 0
        msglog(Err.Description & Space(10) & "open3cdForVersionConversion")
    End Sub
    ''' <summary>
    ''' Moves inventory rows from the ITR grid to the end of the 3CD grid, copying every ITR column
    ''' and then deleting the source row. It also cuts FORM4 tax-audit subtables marked with "+" in
    ''' column 17. VersionCon_FileSave is set to 1 whenever anything moves, and is otherwise left as
    ''' it was.
    ''' </summary>
    Private Sub ShiftFromItrTo3cd(ByRef msfg3cdgrd As AxwingridCAERPV1.Axwingrid, ByRef msfgitrGrd As AxwingridCAERPV1.Axwingrid, ByRef VersionCon_FileSave As Byte)

        On Error GoTo L0

        Dim f1 As Integer, f2 As Integer, f3 As Integer, strTempHead As String

        For f3 = 0 To msfgitrGrd.Rows - 1
            strTempHead = Trim(msfgitrGrd.get_TextMatrix(f3, 7))
            If UCase(strTempHead) = UCase("Taxaudit") Then
                If Trim(UCase(itr_alreadyentered)) = "FORM4" Then
                    If InStr(1, msfgitrGrd.get_TextMatrix(f3, 17), "+") > 0 Then
                        VersionCon_FileSave = 1
                        f2 = 0
                        msfgitrGrd.Row = f3
                        CutAndPaste_TaxAuditSubtable(msfg3cdgrd, msfgitrGrd, msfgitrGrd.get_TextMatrix(f3, 17), f2, -1)
                    End If
                End If
            ElseIf UCase(strTempHead) = UCase("Traded Goods") Or UCase(strTempHead) = UCase("Raw Materials") Or UCase(strTempHead) = UCase("finishedproducts") Then
                msfg3cdgrd.Rows = msfg3cdgrd.Rows + 1

                For f1 = 0 To msfgitrGrd.Cols - 1
                    msfg3cdgrd.set_TextMatrix(msfg3cdgrd.Rows - 1, f1, msfgitrGrd.get_TextMatrix(f3, f1))
                Next f1

                msfgitrGrd.RemoveItem(f3)

                ' Stepping back one index makes the next pass re-examine the row that slid up into
                ' the deleted row's place.
                f3 = f3 - 1

                VersionCon_FileSave = 1

            End If

            ' The For limit is fixed when the loop starts, so this check ends the loop against the
            ' shrinking row count. For example, with 3 rows, removing row 2 leaves f3 at 1 and
            ' Rows at 2, and the loop exits.
            If Not f3 < msfgitrGrd.Rows - 1 Then
                Exit Sub
            End If
        Next

        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "ShiftFromItrTo3cd")
    End Sub

End Module
