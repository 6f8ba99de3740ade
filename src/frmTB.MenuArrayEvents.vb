' Turns tagged menu selections on the trial-balance form into calls to the matching handlers, and
' adds helpers that copy the sign-details heading into the report grids and find rows by name.
' Each dispatcher compares the tag string against fixed cases; some tags require UnlockWithMsg to
' succeed first. Several routines read menu captions and column widths of MSFgTrialBal as view
' state: a positive width for column 4 marks the parent view, and positive widths for columns 26
' and 27 mark the links view. Every routine traps runtime errors and passes them to msglog with
' its own name appended.
#Region "Imports"
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Data.OleDb
Imports TelvaNix.twodimen
Imports Microsoft.VisualBasic.Compatibility.VB6

#End Region

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

#Region " Variable Declarations"

    'equal to 0 if only tb is open
    'equal to 1 if bs is open
    'equal to 2 if pl is open
    'equal to 3 if sch is open

#End Region
#Region "UpgradeSupport"
#Region "Module Procedure"
    ''' <summary>
    ''' The tag picks the action. DELETEPYFIG is refused before anything else runs if UnlockWithMsg
    ''' returns False.
    ''' </summary>
    Private Sub mnuTbViewArray_Click_event(ByRef strtag As String)
        On Error GoTo label
        If strtag = "DELETEPYFIG" Then
            If UnlockWithMsg(Me, 1, False, False) = False Then
                Exit Sub
            End If
        End If

        ' The auto-insert menu item's caption serves as its on/off state. When it reads
        ' RemoveBlnkGrp_Cap, blank groups are re-inserted before any view change, except for
        ' VIEWACCOUNTS.
        If (mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = RemoveBlnkGrp_Cap) And (strtag <> "VIEWACCOUNTS") Then
            InsertBlankGroup()
        End If
        Select Case strtag
            Case "NORMALVIEW" : ViewNormalTb()
            Case "SHOWHIDEPYFIG"
                ' The resource-name mapping runs first whenever FinalAccountsLinks is False.
                If FinalAccountsLinks = False Then
                    mnuMapResName_Click()
                End If
                mnuShowhideOldCol_Click()
                ' After the toggle, this reopens PARENTLINK only when column 4 is visible and the
                ' caption reads ShowPYStr again, so the parent-link view follows the prior-year
                ' toggle.
                If MSFgTrialBal.get_ColWidth(4) > 0 And (UCase(mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text) = UCase(ShowPYStr)) Then
                    mnuTbEditArray_Click(mnuTbEditArray(menu_index(mnuTbEditArray, "PARENTLINK")), New System.EventArgs())
                End If
            Case "DELETEPYFIG" : mnudelPrevVal_Click()
            Case "CUSTOMISE" : mnuSettings_click()
            Case "SIGNDET" : mnuSignDet_Click()
            Case "ADJENTRY" : mnuAdjtEntry_Click()
            Case "BS" : mnuBalSheet_Click()
            Case "PL" : mnuProfitandLoss_Click()
            ' Only sets ShowSubWindow to 2 and calls no handler, the same way mnuSignDet_Click
            ' uses the value 1.
            Case "FIXDASSETSCH" : ShowSubWindow = 2
            Case "ASSETS" : mnuAssets_Click()
            Case "LIABILITIES" : mnuLiabilities_click()
            Case "INCOMES" : mnuincome_Click()
            Case "EXPENSES" : mnuExpense_Click()
            Case "DEBITS" : mnuDr_Click()
            Case "CREDITS" : mnuCr_Click()
            Case "GROUPS" : mnuGrp_Click()
            Case "LEDGERS" : mnuLdgr_Click()
            Case "TREEVIEW" : ShowTreeViewClick()


            Case "VIEWALL" : mnuviewall_Click()

        End Select
        ' Keeps the normal path from falling into the error label.
        Exit Sub
' The error text and the routine name are joined with ten spaces for the log entry.
label:
        msglog(Err.Description + Space(10) + "mnuTbViewArray_Click_event", False, True)
    End Sub
    Private Sub mnuLevels_Click_event(ByRef strtag As String)
        On Error GoTo label

        If mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = RemoveBlnkGrp_Cap Then
            InsertBlankGroup()
        End If

        ' Level views are refused while column 4 is visible. Message "443" is shown with the
        ' TREEVIEW caption after its "&" accelerator marker is stripped.
        If MSFgTrialBal.get_ColWidth(4) > 0 Then
            Call MsgWelrezo("443", "Replace1", Replace(mnuTbViewArray(menu_index(mnuTbViewArray, "TREEVIEW")).Text, "&", ""), "")
            Exit Sub
        End If

        Select Case strtag
            Case "LEVEL1" : mnuLevel1_Click()
            Case "LEVEL2" : mnuLevel2_Click()
            Case "LEVEL3" : mnuLevel3_Click()
        End Select
        Exit Sub
label:
        msglog(Err.Description + Space(10) + "mnuLevels_Click_event", False, True)
    End Sub
    Private Sub mnuTbToolsArray_Click_event(ByRef strtag As String)
        On Error GoTo label
        Select Case strtag
            Case "SETDEFAULTITRLINKS"
                ' If column 27 is showing, the ITRLINKS toggle runs before the default links are
                ' inserted.
                If MSFgTrialBal.get_ColWidth(27) > 0 Then
                    mnuTbEditArray_Click_event("ITRLINKS")
                End If
                mnuInsertDefLink_Click()
            Case "SETDEFAULTFINALACCLINKS" : mnuInsertDefMapAccounts_Click()
            Case "DELETEALLITRLINKS" : mnuDeleteAllLink_Click()
            Case "EXPORTTOITR" : mnutoITR_Click()
            Case "DELETEPYFIG" : mnudelPrevVal_Click()
            Case "CUSTOMISE" : mnuSettings_click()
            Case "SIGNDET" : mnuSignDet_Click()

        End Select
        Exit Sub
label:
        msglog(Err.Description + Space(10) + "mnuTbToolsArray_Click_event", False, True)
    End Sub
    ''' <summary>
    ''' Brings the sheet back to its plain layout by undoing each active view in turn, then shows
    ''' all rows. Each step checks the current state first, so calling it on an already plain sheet
    ''' changes nothing before VIEWALL.
    ''' </summary>
    Private Sub ViewNormalTb()
        On Error GoTo label
        If MSFgTrialBal.get_ColWidth(4) > 0 Then
            Call BackFrmParentView()
        End If
        If (mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = RemoveBlnkLedg_Cap) Then
            Call InsertBlankLedger()
        End If

        ' A HidePYStr caption means the prior-year column is currently shown, so toggling here
        ' hides it.
        If (UCase(mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text) = UCase(HidePYStr)) Then
            Call mnuShowhideOldCol_Click()
        End If

        If MSFgTrialBal.get_ColWidth(27) > 0 Then
            mnuITRLinksArray_Click(mnuITRLinksArray(menu_index(mnuITRLinksArray, "VIEWITRLINKS")), New System.EventArgs())
        End If
        ' This check runs after the first toggle call, so the handler is called a second time only
        ' if column 26 is still visible.
        If MSFgTrialBal.get_ColWidth(26) > 0 Then
            mnuITRLinksArray_Click(mnuITRLinksArray(menu_index(mnuITRLinksArray, "VIEWITRLINKS")), New System.EventArgs())
        End If
        mnuviewall_Click() ' "VIEWALL"
        Exit Sub
label:
        msglog(Err.Description + Space(10) + "ViewNormalTb", False, True)
    End Sub
    Private Sub mnuTallyImportArray_Click_event(ByRef strtag As String)
        On Error GoTo label
        ' Every import action needs the sheet unlocked first.
        If UnlockWithMsg(Me, 1, False, False) = False Then
            Exit Sub
        End If
        Select Case strtag
            Case "REIMPORTFROMTALLY"
                mnureimport_Click()
                If entry_REPEAT Then
                    Exit Sub
                End If
            Case "DIFFERENTCOMPANY"
                mnuchngcmpny_Click(True)
            Case "INVENTORY"
                mnuInventory_Click()
                If entry_REPEAT Then
                    Exit Sub
                End If
        End Select
        Exit Sub
label:
        msglog(Err.Description + Space(10) + "mnuTallyImportArray_Click_event", False, True)
    End Sub
    ''' <summary>
    ''' The tag is compared as text. DEFAULT passes 0 and BROWSE passes 1 to the template opener,
    ''' and any other value does nothing.
    ''' </summary>
    Private Sub MnuTemplateOpen_Click_event(ByRef strtag As Object)
        On Error GoTo label
        Select Case strtag
            Case "DEFAULT"
                mnuOpenTemplete_Click(0)
            Case "BROWSE"
                mnuOpenTemplete_Click(1)
        End Select
        Exit Sub
label:
        msglog(Err.Description + Space(10) + "MnuTemplateOpen_Click_event", False, True)
    End Sub

    Private Sub mnuSignDet_Click()
        On Error GoTo label
        ShowSubWindow = 1
        Exit Sub
label:
        msglog(Err.Description + Space(10) + "mnuSignDet_Click", False, True)
    End Sub
    ''' <summary>
    ''' Saves the sign details through menu_sw_save with SignSWindex. Then, only when IdentifySheet
    ''' is 1 or 2, writes the getHeadingValue text into the heading row of the balance-sheet,
    ''' P&amp;L and schedule grids.
    ''' </summary>
    Private Sub mnuSignDet_Click_event()
        On Error GoTo label
        Call menu_sw_save(SignSWindex, Me, False, False)
        Dim fixdAssetsrowTB, i, fixdAssetsrowBS, fixdAssetsrowPL, j As Integer

        Dim fixdAssets As String
        If IdentifySheet = 2 Or IdentifySheet = 1 Then
            fixdAssets = getHeadingValue()
            ' The heading sits three rows above the "header" row for vertical sheets from
            ' ay_First_part "2022" onward for a domestic company, and two rows above otherwise.
            ' For example, a header at row 10 gives row 7 or row 8. The year test is a string
            ' comparison, which orders four-digit years correctly.
            If IsTBvertical() And ay_First_part >= "2022" And UCase(select_status) = "DOMESTIC COMPANY" Then
                fixdAssetsrowBS = getrownum("header", 0, MsfgBS, 1) - 3
            Else
                fixdAssetsrowBS = getrownum("header", 0, MsfgBS, 1) - 2
            End If
            ' A negative row is skipped. The text is written only into merged rows, so the
            ' repeated text in every column displays as one cell.
            If fixdAssetsrowBS >= 0 Then
                If MsfgBS.get_MergeRow(fixdAssetsrowBS) Then
                    For i = 0 To MsfgBS.Cols - 1
                        MsfgBS.set_TextMatrix(fixdAssetsrowBS, i, fixdAssets)
                    Next
                End If
            End If

            If IsTBvertical() And ay_First_part >= "2022" And UCase(select_status) = "DOMESTIC COMPANY" Then
                fixdAssetsrowPL = getrownum("header", 0, MsfgPL, 1) - 3
            Else
                fixdAssetsrowPL = getrownum("header", 0, MsfgPL, 1) - 2
            End If
            If fixdAssetsrowPL >= 0 Then
                If MsfgPL.get_MergeRow(fixdAssetsrowPL) Then
                    For i = 0 To MsfgPL.Cols - 1
                        MsfgPL.set_TextMatrix(fixdAssetsrowPL, i, fixdAssets)
                    Next
                End If
            End If

            ' The schedule grid always takes the heading in row 0, with no merge check.
            fixdAssetsrowTB = 0
            For j = 0 To MsfgSch.Cols - 1
                MsfgSch.set_TextMatrix(fixdAssetsrowTB, j, fixdAssets)
            Next

        End If
        Exit Sub
label:
        msglog(Err.Description + Space(10) + "mnuSignDet_Click_event", False, True)
    End Sub
    ''' <summary>
    ''' Scans msfg1 from the bottom up for rows whose column 8 equals SignSWindex. It returns 1 at
    ''' the first such row whose column 17 contains "+", and returns -1 otherwise, including after
    ''' an error.
    ''' </summary>
    Function chk_signDetailsFilled() As Integer
        On Error GoTo label
        Dim i As Integer
        chk_signDetailsFilled = -1
        For i = frmmain.msfg1.Rows - 1 To 0 Step -1
            If (Trim(frmmain.msfg1.get_TextMatrix(i, 8))) = SignSWindex Then
                If InStr(1, frmmain.msfg1.get_TextMatrix(i, 17), "+") > 0 Then
                    chk_signDetailsFilled = 1
                    Exit Function
                End If
            End If
        Next i
        Exit Function
label:
        msglog(Err.Description + Space(10) + "chk_signDetailsFilled", False, True)
    End Function

    ''' <summary>
    ''' Returns the first row from row 8 down whose column (19 by default) matches ResName, ignoring
    ''' case and surrounding spaces, or -1 if no row matches. With chk_dr_amt, the search stops at
    ''' the first match, and if that row's column 8 value is zero it returns -1 without trying later
    ''' matches.
    ''' </summary>
    Private Function GetRowWithReservename(ByRef ResName As String, Optional ByRef ColNumber As Integer = -1, Optional chk_dr_amt As Boolean = False) As Integer
        On Error GoTo label
        Dim getrow, sw_row As Integer
        getrow = -1
        ' Because ColNumber is ByRef, a caller that passes a variable holding -1 gets it back set
        ' to 19.
        If ColNumber = -1 Then ColNumber = 19
        With MSFgTrialBal
            For sw_row = 8 To .Rows - 1
                If UCase(Trim(.get_TextMatrix(sw_row, ColNumber))) = UCase(Trim(ResName)) Then
                    If chk_dr_amt = True Then
                        ' Val returns 0 for blank or non-numeric text, so such a row counts as a
                        ' zero amount.
                        If Val(Trim(.get_TextMatrix(sw_row, 8))) = 0 Then
                            Exit For
                        End If
                    End If
                    getrow = sw_row
                    Exit For
                End If
            Next
        End With
        GetRowWithReservename = getrow
        Exit Function
label:
        msglog(Err.Description + Space(10) + "GetRowWithReservename", False, True)
    End Function

#End Region 'Module Procedure

#End Region 'UpgradeSupport

#Region "Command Button and Misc Clicks"


#End Region
End Class
