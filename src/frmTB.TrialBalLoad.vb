Imports System.Windows.Forms
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    'to disable the row column change events


    'Function to check if it is primary group
    Private Function ISPrimaryGroup(ByRef RowNo As Integer, ByRef Grp_col As Integer, ByRef parentcol As Integer) As Boolean
        On Error GoTo ERR1

        ' A group is primary when its parent cell is blank or starts with character code 4.
        ' Otherwise, and on error, the result is False.
        If Trim(msfgmainsdf.TextMatrix(RowNo, parentcol)) = "" Then

            ISPrimaryGroup = True
            Exit Function
            'indicates that the grp is a subgrp
        ElseIf Asc(Strings.Left(Trim(msfgmainsdf.TextMatrix(RowNo, parentcol)), 1)) = 4 Then

            ISPrimaryGroup = True
            Exit Function

        End If
        Exit Function
ERR1:
        Call msglog(Err.Description & Space(10) & "ISPrimaryGroup_frmTB", False, True)
    End Function


    'Function to check if it is a subgroup or not
    Private Function ISSubGroup(ByRef RowNo As Integer, ByRef Grp_col As Integer, ByRef parentcol As Integer) As Boolean
        On Error GoTo ERR1

        ' This needs both "GRP" in the group column and a non-blank parent.
        If UCase(Trim(msfgmainsdf.TextMatrix(RowNo, Grp_col))) = "GRP" Then
            If Trim(msfgmainsdf.TextMatrix(RowNo, parentcol)) <> "" Then
                ISSubGroup = True

            End If
        End If
        Exit Function
ERR1:
        Call msglog(Err.Description & Space(10) & "ISSubGroup_frmTB", False, True)
    End Function

    Public Sub LoadMSFgTrialBal(ByRef MSFgLoadTrialBal As AxwingridCAERPV1.Axwingrid, _
    Optional ByRef ResetGrid As Boolean = False, Optional ByRef ProcessHide As Boolean = True)
        On Error GoTo ERR1

        Dim tempColNo As Integer
        Dim tempRow As Integer
        Dim tempstr() As String
        ReDim tempstr(25)

        Call FileReadWrite(curdir1 & "\trialBal\TLYDesign.txt", True, 25, "", "RA", tempstr, "", _
        msfgtemp, "", "", False, False, "LoadMSFgTrialBal", False, Nothing)
        'tempstr the variable containing the number of columns title for the logtb that to be read or write


        If ResetGrid = True Then MSFgLoadTrialBal.Rows = 8

        ' The design file is transposed. Rows 1 to Rows-2 of msfgtemp become columns, and their
        ' fields 0-7 become header rows 0-7. For example, 30 design rows give 28 columns.
        MSFgLoadTrialBal.Cols = msfgtemp.Rows - 2
        For tempColNo = 1 To msfgtemp.Rows - 2
            For tempRow = 0 To 7
                MSFgLoadTrialBal.TextMatrix(tempRow, tempColNo - 1) = msfgtemp.TextMatrix(tempColNo, tempRow)
            Next
        Next

        'If the call is called by menu progressBar etc shoudln't be unhided.
        If ProcessHide = True Then
            Call ProcessHideFormula(MSFgLoadTrialBal)
        End If

        ' This is read after ProcessHideFormula, so it is the width column 6 has after formatting.
        MaxColWidth = (MSFgLoadTrialBal.ColWidth(6))
        Mincolwidth = MaxColWidth


        Call SetTallyManualTBCaption()
        ' This is set only when loading finishes without an error.
        FinalAccountsLinks = True
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "LoadMSFgTrialBal_frmTB", False, True)
    End Sub

    Private Sub LoadFromFrmMain()
        On Error GoTo ERR1


        Dim AutoinsertValue As String
        Dim row, col As Integer
        Dim RetainStatusbarMessage As String
        ' Settings are refreshed before the trial balance is copied.
        If SettingsChanged(frmmain.MsfgInter(0), "TB") Then
            MnuSettings_Click_Event(-1, "TB", False, 0)
        End If

        IsSettingsTemp = False

        'Record the Existing statusBar message, if any
        RetainStatusbarMessage = lblpb.Text

        lblpb.Text = "Please Wait while Trial balance is being loaded.."
        lblpb.Visible = True
        lblpb.Refresh()
        pb1.Value = 0

        frapb.Visible = True
        frapb.Refresh()
        lblpb.Visible = True
        pb1.Visible = True

        IncrmtProgressBar(pb1, 3, Nothing)
        ' The grid is emptied first and grown one AddItem per source row, so it ends with exactly
        ' the source row count.
        MSFgTrialBal.Rows = 0
        MSFgTrialBal.Cols = MDIItax.GrdTrBalMain(0).Cols

        For row = 0 To MDIItax.GrdTrBalMain(0).Rows - 1
            MSFgTrialBal.AddItem("")
            For col = 0 To MDIItax.GrdTrBalMain(0).Cols - 1
                MSFgTrialBal.TextMatrix(row, col) = MDIItax.GrdTrBalMain(0).TextMatrix(row, col)
            Next
        Next

        IncrmtProgressBar(pb1, 3, Nothing)

        'always determine the edited flag in the Trial Balance
        If getArgColVal("ISEDITED", Trim(frmmain.msfg1.TextMatrix(1, 27))) <> "YES" Then

            Call updateArgumentCol(False)
        End If

        ' ProcessHideFormula makes the grid visible, so hiding it must come after that call. The
        ' error handler shows the grid again.
        Call ProcessHideFormula(MSFgTrialBal)
        MSFgTrialBal.Visible = False
        IncrmtProgressBar(pb1, 2, Nothing)
        Call colorUnlinked_event("", True)

        IncrmtProgressBar(pb1, 2, Nothing)


        Call trailbal_appearence(0, False)
        '0 directs that does not to run format trailbalac for calling the traibal_appearence proc from format trailbalac proc


        IncrmtProgressBar(pb1, 2, Nothing)

        Call CollapseExpandLevel1(False)

        setFocusToGrid = True 'DISABLES THE SETFOCUS FUNCTION OF MSFGTRBAL
        IncrmtProgressBar(pb1, 2, Nothing)


        MSFgTrialBal.Col = 10

        Call setMapValue_All_Indx()

        IncrmtProgressBar(pb1, 2, Nothing)

        'Loading Closing entries
        If MDIItax.GrdTrBalMain(1).Rows > 0 Then
            MsfgClosingEntry.Rows = 0
            MsfgClosingEntry.Rows = MDIItax.GrdTrBalMain(1).Rows
            MsfgClosingEntry.Cols = MDIItax.GrdTrBalMain(1).Cols
            For row = 0 To MDIItax.GrdTrBalMain(1).Rows - 1
                For col = 0 To MDIItax.GrdTrBalMain(1).Cols - 1
                    MsfgClosingEntry.TextMatrix(row, col) = MDIItax.GrdTrBalMain(1).TextMatrix(row, col)
                Next
            Next
        End If
        IncrmtProgressBar(pb1, 2, Nothing)
        'Folder/country cluster report name
        Call LoadResNameFromNum(-1)


        ' The increments add up to 18. The bar is filled to Maximum here whatever they reached.
        pb1.Value = pb1.Maximum
        frapb.Visible = False

        'Revert back with the existing statusbar message, if any
        'If there is no Existing statusBar message no additional blank space will be passed
        lblpb.Text = RetainStatusbarMessage

        'indicates that there is are records present with the hide from trial balance as 'yes'.
        hide_DifferenceInTrialBalance_row(MSFgTrialBal)

        AutoinsertValue = UCase(Trim(getArgColVal("AUTOINSERT", frmmain.msfg1.TextMatrix(1, 27))))
        ' The caption changes only for LEDGER or GROUP. Any other value leaves both menu captions
        ' as they are.
        If AutoinsertValue = "LEDGER" Then
            mnuTbEditArray.Item(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = RemoveBlnkLedg_Cap
        ElseIf AutoinsertValue = "GROUP" Then
            mnuTbEditArray.Item(menu_index(mnuTbEditArray, "AUTOINSRTBLNKGRPS")).Text = RemoveBlnkGrp_Cap
        End If
        Exit Sub
ERR1:
        'If any error comes then make the screen visible
        MSFgTrialBal.Visible = True
        Call msglog(Err.Description & Space(10) & "LoadFromFrmMain_frmTB", False, True) 'write error in text file.
    End Sub

    Public Sub ProcessHideFormula(ByRef MSFgLoadTrialBal As AxwingridCAERPV1.Axwingrid)
        '---- getting the col width from row 2 (argument row of the transfer txt file)---
        On Error GoTo ERR1
        Dim tempstr As String
        Dim tempcol As Integer

        For tempcol = 0 To MSFgLoadTrialBal.Cols - 1

            ' Row 2 sets the column width. "HIDE" gives 0. "x=n" takes n after the "=". A bare
            ' number divides the grid width in twips: 9000 with "6" gives 1500. A blank cell keeps
            ' the current width.
            tempstr = UCase(Trim$(MSFgLoadTrialBal.TextMatrix(2, tempcol)))

            If tempstr = "HIDE" Then
                MSFgLoadTrialBal.ColWidth(tempcol) = 0
            ElseIf InStr(1, tempstr, "=") > 0 Then
                MSFgLoadTrialBal.ColWidth(tempcol) = Val(Mid(tempstr, InStr(1, tempstr, "=") + 1))
            ElseIf tempstr <> "" Then
                MSFgLoadTrialBal.ColWidth(tempcol) = VB6.PixelsToTwipsX(MSFgLoadTrialBal.Width) / Val(tempstr)
            End If

        Next

        ' Column 11 is hidden whatever row 2 says for it.
        MSFgLoadTrialBal.ColWidth(11) = 0
        'to hide the level number column
        For tempcol = 0 To 7
            ' Rows 0-7 hold the design arguments and are collapsed. Row 0 is then given back the
            ' header height.
            MSFgLoadTrialBal.RowHeight(tempcol) = 0
        Next

        MSFgLoadTrialBal.RowHeight(0) = rowheight


        For tempcol = 0 To MSFgLoadTrialBal.Cols - 1
            '.ColAlignment = Index of justification text in row 8 (Number of title args - 1).
            MSFgLoadTrialBal.ColAlignment(tempcol) = Val(MSFgLoadTrialBal.TextMatrix(7, tempcol))
        Next

        ' Only row 0 is fixed. Rows 1-7 stay zero-height.
        MSFgLoadTrialBal.FixedRows = 1
        MSFgLoadTrialBal.BackColorFixed = MSFgLoadTrialBal.CtlBackColor
        MSFgLoadTrialBal.GridLinesFixed = MSFgLoadTrialBal.GridLines

        MSFgLoadTrialBal.GridColorFixed = System.Drawing.ColorTranslator.FromOle(&HC0C0C0)

        MSFgLoadTrialBal.Visible = True

        'This procedure sets the image for the plus minus icons for the 
        'tree grid feature. If the user has changed the image in the LOG file
        'this procedure will update the value.
        Call Update_treecols(MSFgLoadTrialBal)


        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "ProcessHideFormula_frmTB", False, True)
    End Sub

    Private Sub frmTB_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo ERR1


        IsfrmTBLoad = 0
        Call Unset_loadedformslist(Me.Name)

        plflag = 0
        Me.Dispose()
        Exit Sub
ERR1:
        frmmain.Timer1.Enabled = True
        Call msglog(Err.Description & Space(10) & "Form_Unload_frmTB", False, True)
    End Sub

    Private Sub cbPic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbPic.Click

        On Error GoTo ERR1
        ChangedgrpNature = ""
        Dim CrDrColValue, CrDrGridCol As String

        ' This check runs before any cell action. ChangedgrpNature is cleared even when it exits
        ' here.
        If UnlockWithMsg(Me, 1, False, False) = False Then Exit Sub

        ' Only rows with a normal index in column 11 react. Columns other than 10, 26 and 27 do
        ' nothing.
        If IsNormalIndex(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 11)) Then
            If MSFgTrialBal.Col = 10 Then
                If BlockFeatures("ITRDATAENTRY", returnTB_ITRFormname(), True) = True Then Exit Sub

                ' The Cr/Dr picker opens only when column 18 is "N" and both columns 8 and 9 are
                ' positive. Otherwise the picker cells are cleared and frmTBMap is shown.
                If (MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 18) = "N" And Val(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 9)) > 0 And _
                Val(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 8)) > 0) Then
                    CrDrSelRow = MSFgTrialBal.Row
                    CrDrColValue = MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 10)
                    CrDrGridCol = MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 15)
                    Call RestoreCrDrgrid(CrDrColValue, CrDrGridCol)
                    Call placeCrDrgrid()
                Else
                    MsfgCrDr.TextMatrix(0, 1) = ""
                    MsfgCrDr.TextMatrix(1, 1) = ""
                    MsfgCrDr.TextMatrix(0, 2) = ""
                    MsfgCrDr.TextMatrix(1, 2) = ""

                    frmTBMap.Visible = True
                    frmTBMap.Activate()
                End If
            ElseIf MSFgTrialBal.Col = 27 Then

                ' When column 19 is filled, a message is shown instead of the mapping grid.
                If Trim(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 19)) <> "" Then
                    MsgWelrezo("313", "delete", "change", "")
                Else
                    ShowMapGrid()
                End If
            ElseIf MSFgTrialBal.Col = 26 Then
                Call OpenParentGrd()
            End If
        End If
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "cbPic_Click_frmTB", False, True)
    End Sub

    Private Sub MSFgTrialBal_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MSFgTrialBal.Scroll
        On Error GoTo ERR1
        ' The floating picker, text box and button are hidden on every scroll. This handler never
        ' shows them again.
        MsfgCrDr.Visible = False
        txtinput.Visible = False
        cbPic.Visible = False
        SetPicturesToCol(MSFgTrialBal, picL, picT, picB, picR)
        Exit Sub
ERR1:
        Call msglog(Err.Description & Space(10) & "MSFgTrialBal_Scroll", False, True)
    End Sub

    'Function to find the sum of the height or width of the rows and the columns 
    Private Function sumheight(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal uptorow As Integer, Optional ByRef colflag As Boolean = False) As Integer
        On Error GoTo ERR1
        Dim col As Integer
        If colflag = False Then
            For col = 0 To uptorow
                ' The sum covers index 0 through uptorow inclusive. For example, heights 240, 0
                ' and 300 with uptorow 2 give 540. On error the partial sum is returned.
                sumheight = sumheight + msfg1.RowHeight(col)
            Next
            Exit Function
        ElseIf colflag Then
            For col = 0 To uptorow
                sumheight = sumheight + msfg1.ColWidth(col)
            Next
        End If
        Exit Function
ERR1:
        Call msglog(Err.Description & Space(10) & "sumheight", False, True)
    End Function

    'This function checks if the string is available in the grid
    Public Function chkExist(ByRef strText As String, ByRef tempGrid As AxwingridCAERPV1.Axwingrid, ByRef colnum As Integer) As Integer
        On Error GoTo ERR1
        Dim NotFound As Integer
        Dim kntrow As Integer

        NotFound = -1
        For kntrow = 0 To tempGrid.Rows - 1
            ' Both sides are trimmed, and the first matching row is returned. -1 means not found
            ' or an error.
            If Trim(strText) = Trim(tempGrid.TextMatrix(kntrow, colnum)) Then
                chkExist = kntrow
                Exit Function
            End If
        Next

        chkExist = NotFound
        Exit Function
ERR1:
        Call msglog(Err.Description & Space(10) & "chkExist", False, True)
        chkExist = -1
    End Function

    Private Sub DefaultMaping()
        'Purpose : Mapping the TbGroup with the corresponding Itr Heads from the tally converttion table
        On Error GoTo ERR1

        Dim writable, changingRowColset As Boolean
        Dim tempRow, tempCol As Integer
        Dim NONMAPPED_VAL As String = ""
        'Default Linking should be disabled if Trbal Updation function is running

        If BlockFeatures("ITRDATAENTRY", returnTB_ITRFormname(), False) = True Then Exit Sub

        ' Redraw and ExitRowColChange are saved here and restored on both the normal and the error
        ' exit. Row and column change events are suppressed while mapping.
        writable = MSFgTrialBal.Redraw
        changingRowColset = ExitRowColChange
        MSFgTrialBal.Redraw = False
        ExitRowColChange = True

        If Trim(frmmain.msfg1.TextMatrix(5, 9)) = "" Then
            SetPreviousITRLinks()
        End If
        tempCol = Val(MSFgTrialBal.TextMatrix(1, 10))
        setPLRowNums(-1)

        If ay_First_part = 2019 Then
            NONMAPPED_VAL = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Avoid_TB_Mapping_Formula", ""))
            'Avoid TB Mapping Formula Will return Numeric Values 1,0 or blank value.. If 1, It should not Default Mapping Entry to those Grp Ledger.
        End If

        ' A blank formula result, or any year other than 2019, is treated as "FALSE".
        If Trim(NONMAPPED_VAL) = "" Then NONMAPPED_VAL = FalseVal

        ' Data starts at row 8. Rows 0-7 are the design argument rows.
        For tempRow = 8 To MSFgTrialBal.Rows - 1
            If IsNormalIndex(MSFgTrialBal.TextMatrix(tempRow, 11)) = True Then
                Dim indx As String
                indx = MSFgTrialBal.TextMatrix(tempRow, 11)
                indx = RemoveEmptyIndexVal(indx, tempCol)
                ' InStr returns a position, so comparing it with False tests for 0: only top-level
                ' indexes with no "." and a non-zero value are mapped together with their
                ' children.
                If InStr(1, indx, ".") = False And (Val(indx) <> 0) Then
                    Call GetLastChild(tempRow, NONMAPPED_VAL)

                    Call DefaultValueToGrid(Trim(MSFgTrialBal.TextMatrix(tempRow, 4)), tempRow, False, NONMAPPED_VAL)
                End If
            Else
                ' Rows whose index starts with "9." are mapped directly, without a child scan.
                If Mid(MSFgTrialBal.TextMatrix(tempRow, 11), 1, Len("9" & ".")) = "9" & "." Then
                    Dim indx As String
                    indx = Trim(MSFgTrialBal.TextMatrix(tempRow, 4))
                    Call DefaultValueToGrid(indx, tempRow, False, NONMAPPED_VAL)
                End If
            End If
        Next
        'below line added to avoid two rows getting mapped to the same itr head
        PLGroupRow = -1
        MSFgTrialBal.Redraw = writable
        ExitRowColChange = changingRowColset
        'purpose: shows a comment that this grp has already been verified:
        'like itr txt done: To avoid auto linking again when user clicks again on defaultlink
        frmmain.msfg1.TextMatrix(5, 9) = "DONE"

        If ay_First_part = 2019 Then
            ' Any earlier TRUE or FALSE tag is removed, case-insensitively, before the current
            ' value is appended.
            frmmain.msfg1.TextMatrix(1, 23) = Replace(frmmain.msfg1.TextMatrix(1, 23), "#Avoid_TB_Mapping$TRUE|", "", 1, -1, CompareMethod.Text)
            frmmain.msfg1.TextMatrix(1, 23) = Replace(frmmain.msfg1.TextMatrix(1, 23), "#Avoid_TB_Mapping$FALSE|", "", 1, -1, CompareMethod.Text)
            frmmain.msfg1.TextMatrix(1, 23) = frmmain.msfg1.TextMatrix(1, 23) & "#Avoid_TB_Mapping$" & UCase(Trim(NONMAPPED_VAL)) & "|"
        End If
        Exit Sub

ERR1:
        MSFgTrialBal.Redraw = writable
        ExitRowColChange = changingRowColset
        Call msglog(Err.Description & Space(10) & "DefaultMaping", False, True)
    End Sub

    Private Function GetLastChild(ByVal parentRow As Integer, Optional ByVal avoid_map_str As String = "") As Boolean
        On Error GoTo ERR1
        Dim indx, parentIndx As String
        Dim kntLoop As Integer
        Dim kIndx As String

        parentIndx = Trim(MSFgTrialBal.TextMatrix(parentRow, 11))

        ' Rows are scanned while their index starts with the parent index. The first row outside
        ' that prefix ends the subtree and returns True. If the scan reaches the end of the grid,
        ' the result stays False.
        For kntLoop = parentRow + 1 To MSFgTrialBal.Rows - 1
            indx = MSFgTrialBal.TextMatrix(kntLoop, 11)
            If Mid(indx, 1, Len(parentIndx)) = parentIndx Then
                If Mid(indx, 1, InStrRev(indx, ".") - 1) = parentIndx Then
                    kIndx = Trim(MSFgTrialBal.TextMatrix(kntLoop, 4))
                    ' A child is mapped only after its own subtree scan returns True, so deeper
                    ' rows are mapped before their parents.
                    If GetLastChild(kntLoop, avoid_map_str) = True Then
                        DefaultValueToGrid(kIndx, kntLoop, False, avoid_map_str)
                    End If
                End If
            Else
                GetLastChild = True
                Exit Function
            End If
        Next
        Exit Function
ERR1:
        Call msglog(Err.Description & Space(10) & "DefaultMaping", False, True)
    End Function

    Private Function CheckforDebCer(ByRef parentRow As Integer) As String
        On Error GoTo ERR1
        Dim ValueDeb_Cer As Double

        CheckforDebCer = ""
        ' Column 9 minus column 8. For example, 500 - 200 = 300 gives "CR". A negative result
        ' gives "DR". Equal values, or an error, give "".
        ValueDeb_Cer = (Val(MSFgTrialBal.TextMatrix(parentRow, 9)) - Val(MSFgTrialBal.TextMatrix(parentRow, 8)))
        If ValueDeb_Cer > 0 Then  'CREDIT
            CheckforDebCer = "CR"
            Exit Function
        ElseIf ValueDeb_Cer < 0 Then 'DEBIT
            CheckforDebCer = "DR"
            Exit Function
        End If
        Exit Function
ERR1:
        Call msglog(Err.Description & Space(10) & "CheckforDebCer", False, True)
    End Function
End Class
