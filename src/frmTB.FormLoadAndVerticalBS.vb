' These routines maintain the trial-balance form and its grids. They map Tally Prime section names
' to shared keys, regroup trade payables under current liabilities, and draw separator columns in
' the balance-sheet and P&L grids. They also rebuild previous-year round-off data for certain
' imports and run one-time manual loading of the form. Every routine uses On Error GoTo to send
' Err.Description, followed by ten spaces and the routine name, to msglog, so failures are logged
' and the routine ends. The routines share form-level flags and grids, such as IsfrmTBLoad,
' ShiftRow, ShiftIndex and MSFgTrialBal.
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When IsTallyPrime is set, group and ledger variants collapse to one key: "MASTERGROUP" and
    ''' "MASTERLEDGER" give "MASTER", and "MASTERINVENTORYLEDGER" gives "MASTERINVENTORY". Every
    ''' other name, and every name when IsTallyPrime is off, comes back unchanged.
    ''' </summary>
    Public Function set_commonStrname(ByVal str_name As String) As String
        On Error GoTo 1
        ' The input is assigned first, so the function returns at least the original name on any
        ' path.
        set_commonStrname = str_name
        If IsTallyPrime Then
            If str_name = "MASTERGROUP" Or str_name = "MASTERLEDGER" Then
                set_commonStrname = "MASTER"
            ElseIf str_name = "MASTERINVENTORYGROUP" Or str_name = "MASTERINVENTORYLEDGER" Then
                set_commonStrname = "MASTERINVENTORY"
            Else
                set_commonStrname = str_name
            End If
        Else
            set_commonStrname = str_name
        End If
        Exit Function
1:
        Dim errstr As String, errno As Boolean, lownerr As Boolean
        errstr = Err.Description & Space(10) & "set_commonStrname"
        errno = False
        lownerr = True
        Call msglog(errstr, errno, lownerr)
        ' An error also returns the name unchanged, so callers always get a usable string.
        set_commonStrname = str_name
    End Function

    ''' <summary>
    ''' Sundry Creditors is relabelled as Other Payables, and a new Trade Payables subgroup is
    ''' created under Current Liabilities. If the subgroup shares a parent with Short Term
    ''' Borrowings, it is moved just below that group's block. The Sundry Creditors row is then
    ''' pasted under Trade Payables, and a micro and small enterprises subgroup is added beneath it.
    ''' </summary>
    Public Sub MoveTradePayables_ToOtherPayables(ByRef msfgTB As AxwingridCAERPV1.Axwingrid, ByVal Avoid_msg As Boolean, Optional ByVal PrevYearImportAY As String = "")
        On Error GoTo 1
        Dim TradePayables As Integer
        Dim SundryCreditorsRow As Integer, CurLiabRow As Integer, OtherPayablesRow As Integer
        Dim ActCode As String
        Dim ndx As Integer

        SundryCreditorsRow = GetAcountRow(msfgTB, sSundryCreditorsResName, "L,A", "", False, False)
        CurLiabRow = GetAcountRow(msfgTB, sCurrLiabResName, "L,A", "", False, False)
        msfgTB.set_TextMatrix(SundryCreditorsRow, 4, sOtherPayablesName)
        ' Column 6 is rebuilt as column 3 followed by the new column 4 name, so it stays in step
        ' with the relabel.
        msfgTB.set_TextMatrix(SundryCreditorsRow, 6, msfgTB.get_TextMatrix(SundryCreditorsRow, 3) & msfgTB.get_TextMatrix(SundryCreditorsRow, 4))
        Call InsertNewSubGrp(msfgTB, CurLiabRow, sTradePayablesName, "")
        TradePayables = GetAcountRow(msfgTB, sTradePayablesName, "L,A", "", False, False)
        ndx = GetAcountRow(msfgTB, sShortTermBorrowingsName, "L,A", "", False, False)
        If ndx <> -1 Then
            ' Column 8 holds the parent link. The move happens only when both groups sit under the
            ' same parent.
            If GetParentRow(msfgTB, TradePayables, 8) = GetParentRow(msfgTB, ndx, 8) Then
                ActCode = Trim(msfgTB.get_TextMatrix(ndx, 11))
                ' This loop skips every row whose column-11 code starts with the borrowings code
                ' plus a dot, which are its descendants. For code "2.3", rows "2.3.1" and "2.3.2"
                ' are skipped and the loop stops at "2.4". If no row breaks the loop, ndx ends at
                ' Rows, which is past the last row.
                For ndx = ndx + 1 To msfgTB.Rows - 1
                    If Mid(Trim(msfgTB.get_TextMatrix(ndx, 11)), 1, Len(ActCode & ".")) <> ActCode & "." Then
                        Exit For
                    End If
                Next
                Call MoveToGivenRow(msfgTB, TradePayables, "", "", False, ndx)
            End If
        End If
        ' Rows are looked up again because the insert and the move shift row indices, so the
        ' earlier values are no longer valid.
        TradePayables = GetAcountRow(msfgTB, sTradePayablesName, "L,A", "", False, False)
        SundryCreditorsRow = GetAcountRow(msfgTB, sSundryCreditorsResName, "L,A", "", False, False)
        ' ShiftRow and ShiftIndex are set to the Sundry Creditors row and its code, and the
        ' current row is set to Trade Payables, just before PasteRowTB is called. Keep this order.
        ShiftRow = SundryCreditorsRow
        ShiftIndex = msfgTB.get_TextMatrix(SundryCreditorsRow, 11)

        msfgTB.Row = TradePayables
        PasteRowTB(True, False, False, 0, False, msfgTB)
        ' The new subgroup is inserted under the Trade Payables row as it stands after the paste.
        Call InsertNewSubGrp(msfgTB, TradePayables, sDuesOfMicroAndSmallEnterprisesName, "")

        Exit Sub
1:
        Dim errstr As String, errno As Boolean, lownerr As Boolean
        errstr = Err.Description & Space(10) & "MoveTradePayables_ToOtherPayables"
        errno = False
        lownerr = True
        Call msglog(errstr, errno, lownerr)
    End Sub

    ''' <summary>
    ''' Both grids get the same treatment. The separator column is narrowed to 30 and given a fixed
    ''' OLE background colour from row 3 to the last row.
    ''' </summary>
    Public Sub SetVerticalLineSeperatorAppearance()
        On Error GoTo Err_frm

        Dim BSVerticalSeperatorCol As Integer, PLVerticalSeperatorCol As Integer

        BSVerticalSeperatorCol = Me.BSVerticalSeperatorCol
        MsfgBS.set_ColWidth(BSVerticalSeperatorCol, 30)
        ' With flexFillRepeat, CellBackColor applies to the whole range from Row/Col to
        ' RowSel/ColSel, not just one cell. So the range must be set before the colour.
        MsfgBS.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
        MsfgBS.Row = 3
        MsfgBS.Col = BSVerticalSeperatorCol
        MsfgBS.RowSel = MsfgBS.Rows - 1
        MsfgBS.ColSel = BSVerticalSeperatorCol
        MsfgBS.CellBackColor = System.Drawing.ColorTranslator.FromOle(&H80000008)

        PLVerticalSeperatorCol = Me.PLVerticalSeperatorCol
        MsfgPL.set_ColWidth(PLVerticalSeperatorCol, 30)
        MsfgPL.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
        MsfgPL.Row = 3
        MsfgPL.Col = PLVerticalSeperatorCol
        MsfgPL.RowSel = MsfgPL.Rows - 1
        MsfgPL.ColSel = PLVerticalSeperatorCol
        MsfgPL.CellBackColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        Exit Sub

Err_frm:
        Dim errstr As String, errno As Boolean, lownerr As Boolean
        errstr = Err.Description & Space(10) & "SetVerticalLineSeperatorAppearance"
        errno = False
        lownerr = True
        Call msglog(errstr, errno, lownerr)
    End Sub

    ''' <summary>
    ''' When from_GetPrevYearValue is True, both gates are skipped and the round-off grid is rebuilt
    ''' at once. Otherwise the rebuild needs two checks to pass: the last TB import history entry
    ''' and the vertical-TB state, then the import value stored in the main grid.
    ''' </summary>
    Private Sub GetPrevYearValueVC(from_GetPrevYearValue As Boolean)
        On Error GoTo lastsub

        Dim ImportedLastEntryAy As String
        Dim flgImportedLastDate382 As Byte
        Dim TempImportAy As String
        Dim strarr() As String, upper As Integer
        Dim I As Integer
        Dim K As String
        Dim valCurYAppro, ay_TempFirst As String
        Dim LastImportedDate As String, ImportedLastEntryAy_YEAR As String
        ImportedLastEntryAy = ""
        LastImportedDate = ""

        If from_GetPrevYearValue = False Then
            ' The previous assessment year is derived from the current first part, so 2022 gives
            ' 2021.
            ay_TempFirst = ay_First_part - 1

            ImportHistorySaveToGrid("TB", True, ImportedLastEntryAy)
            If Trim(ImportedLastEntryAy) <> "" Then
                ' This keeps the text between the first and second "/". For "A/1100/B" the result
                ' is "1100".
                ImportedLastEntryAy = Mid(ImportedLastEntryAy, InStr(1, ImportedLastEntryAy, "/") + 1)
                If InStr(1, ImportedLastEntryAy, "/") > 0 Then
                    ImportedLastEntryAy = Mid(ImportedLastEntryAy, 1, InStr(1, ImportedLastEntryAy, "/") - 1)
                End If

                ' The first gate passes when the prior year is 2020, or when it is 2021 and the
                ' extracted value is below 1165, provided the TB is vertical.
                If (ay_TempFirst = 2021 And Val(ImportedLastEntryAy) < 1165) Or ay_TempFirst = 2020 Then
                    If IsTBvertical() Then flgImportedLastDate382 = 1
                End If
            End If

            If flgImportedLastDate382 = 0 Then
                Exit Sub
            End If
            flgImportedLastDate382 = 0
            ' The second gate reads the last "/"-separated segment of cell (5,31). For "x/y/1200"
            ' the value is 1200, which lies strictly between 0 and 1316 and passes. An empty cell
            ' leaves LastImportedDate empty, Val gives 0, and the routine exits.
            TempImportAy = frmmain.msfg1.get_TextMatrix(5, 31)
            If TempImportAy <> "" Then
                strarr = Split(TempImportAy, "/")
                If TempImportAy = "" Then
                    upper = -1
                Else
                    upper = UBound(strarr)
                End If
                LastImportedDate = strarr(upper)
            End If
            If Val(LastImportedDate) < 1316 And Val(LastImportedDate) > 0 Then flgImportedLastDate382 = 1
            If flgImportedLastDate382 = 0 Then
                Exit Sub
            End If
        End If

        ' The round-off grid is cleared to two columns and no rows before it is refilled. Without
        ' this, old entries would build up.
        msfgroundoff.Cols = 2
        msfgroundoff.Rows = 0
        ' Data starts at row 8, so header rows are skipped. Only rows with text in column 1 or 2
        ' that are not profit-and-loss rows are fed in, using columns 1, 2 and 11.
        For I = 8 To MSFgTrialBal.Rows - 1
            If (Trim(MSFgTrialBal.get_TextMatrix(I, 1)) <> "") Or (Trim(MSFgTrialBal.get_TextMatrix(I, 2)) <> "") Then
                If IsProfitLossRow(MSFgTrialBal, MSFgTrialBal.get_TextMatrix(I, 11), I, True) = False Then
                    filling_msfgroundoff(MSFgTrialBal.get_TextMatrix(I, 1), MSFgTrialBal.get_TextMatrix(I, 2), MSFgTrialBal.get_TextMatrix(I, 11), True, False)
                End If
            End If
        Next
        ' Round-off is calculated only after every qualifying row has been added. Old-year totals
        ' are then refreshed from the trial balance.
        trial_msfgroundoff(MSFgTrialBal, RoundOffToRs, True)

        OldTotalYRCH(MSFgTrialBal)
        Exit Sub
lastsub:
        Dim errstr As String, errno As Boolean, Lownerr As Boolean

        errstr = Err.Description & Space(10) & "GetPrevYearValueVC"
        errno = False
        Lownerr = True
        Call msglog(errstr, errno, Lownerr)
    End Sub

    ''' <summary>
    ''' This exposes the designer's component collection to outside callers.
    ''' </summary>
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function

    Public Sub form_load_manual()
        On Error GoTo Err_frm
        ' The form is added to the loaded-forms list before the guard, so this also happens on
        ' repeated calls.
        Call set_loadedformslist(Me.Name)
        ' IsfrmTBLoad makes the rest run only once per load. It is set before the permission
        ' check, so a denied load also makes later calls return early.
        If IsfrmTBLoad = 1 Then
            Exit Sub
        End If
        IsfrmTBLoad = 1
        txtinput.AutoSize = False
        txtcompany.AutoSize = False
        txtTlyPath.AutoSize = False
        txtBSPL.AutoSize = False
        txtAdjentry.AutoSize = False
        IsSettingsTemp = True
        imgclose(0).Image = ImageFromFile(curdir1 & "\Icons\X.bmp")
        imgclose(1).Image = ImageFromFile(curdir1 & "\Icons\X.bmp")
        imgclose(2).Image = ImageFromFile(curdir1 & "\Icons\X.bmp")
        imgclose(3).Image = ImageFromFile(curdir1 & "\Icons\X.bmp")
        imgclose(4).Image = ImageFromFile(curdir1 & "\Icons\X.bmp")
        imgclose(5).Image = ImageFromFile(curdir1 & "\Icons\X.bmp")
        picTallyHelp(0).Image = ImageFromFile(curdir1 & "\Icons\cellHelp.ico")
        picTallyHelp(1).Image = ImageFromFile(curdir1 & "\Icons\cellHelp.ico")
        cbPic.Image = ImageFromFile(curdir1 & "\Icons\cmb3.ico")
        PicBack.Image = ImageFromFile(curdir1 & "\Icons\assinfo.bmp")
        frmTbloaded = True
        timeruserbtns.Enabled = True
        Dim picImage As Image
        Dim xmlReadData(25) As String
        frmTBactivated = 0
        MainCaption = MDIItax.Text
        ' From assessment year 2017 on, form code 3, 5 or 6 in str_forms allows the trial balance;
        ' earlier years need 4, 5 or 6. A leading comma is added so the first entry can match, but
        ' an entry still matches only when a comma follows it in str_forms. When denied, message
        ' 310 is shown and frmTbUnload is set.
        If ay_First_part >= 2017 Then
            If InStr(1, "," & str_forms, ",3,") = 0 And InStr(1, "," & str_forms, ",5,") = 0 And InStr(1, "," & str_forms, ",6,") = 0 Then
                Call MsgWelrezo("310", "caption", (frmmain.lblchangestatus.Text), "")
                frmTbUnload = True
                Exit Sub
            End If
        Else
            If InStr(1, "," & str_forms, ",4,") = 0 And InStr(1, "," & str_forms, ",5,") = 0 And InStr(1, "," & str_forms, ",6,") = 0 Then
                Call MsgWelrezo("310", "caption", (frmmain.lblchangestatus.Text), "")
                frmTbUnload = True
                Exit Sub
            End If
        End If
        MSFgTrialBal.RowHeightMin = rowheight
        ' The form treats the TB as a Tally import unless cell (1,15) holds exactly the manual
        ' marker.
        If frmmain.msfg1.get_TextMatrix(1, 15) = "#MANUALTB$YES|" Then
            TallyTB = False
        Else
            TallyTB = True
        End If
        ' Default vertical-TB settings apply only to a domestic company. The trigger is a manual
        ' marker in column 23, a main TB grid with no rows past the 8 header rows, or a PREVYEAR
        ' argument of YES. In any of these cases IsSettingsTemp, set True earlier, is cleared.
        If InStr(1, Trim(frmmain.msfg1.get_TextMatrix(1, 23)), "#MANUALTB$YES|") > 0 Or MDIItax.GrdTrBalMain(0).Rows <= 8 Or UCase(getArgColVal("PREVYEAR", Trim(frmmain.msfg1.get_TextMatrix(1, 23)))) = "YES" Then
            If UCase(select_status) = "DOMESTIC COMPANY" Then
                DefaultSettingsForVerticalTB()
            End If
            IsSettingsTemp = False
        End If
        load_msfgDefaultTbt()
        SetTallyManualTBCaption()
        ExitRowColChange = True
        Toolbar1.Items(toolbar_index(Toolbar1, "SAVE")).Image = ImageFromFile(curdir1 & "\Icons\SAVE.ico")
        Toolbar1.Items(toolbar_index(Toolbar1, "PRINTPREV")).Image = ImageFromFile(curdir1 & "\Icons\PRINT.ico")
        Toolbar1.Items(toolbar_index(Toolbar1, "EXPORTEXCEL")).Image = ImageFromFile(curdir1 & "\Icons\Excel.ico")
        Toolbar1.Items(toolbar_index(Toolbar1, "TALLYRE")).Image = ImageFromFile(curdir1 & "\Icons\tally.ico")
        Toolbar1.Items(toolbar_index(Toolbar1, "EXPORTITR")).Image = ImageFromFile(curdir1 & "\Icons\Edetail.ICO")
        Toolbar1.Items(toolbar_index(Toolbar1, "NORMAL")).Image = ImageFromFile(curdir1 & "\Icons\Refresh.ico")
        Toolbar1.Items(toolbar_index(Toolbar1, "HOME")).Image = ImageFromFile(curdir1 & "\Icons\Home.ico")
        Toolbar1.Items(toolbar_index(Toolbar1, "CALLMANAGER")).Image = ImageFromFile(curdir1 & "\Icons\callback.ico")
        Toolbar1.Items(toolbar_index(Toolbar1, "HELPFAQ")).Image = ImageFromFile(curdir1 & "\Icons\Help_New.ico")
        Toolbar2.Items(0).Image = ImageFromFile(curdir1 & "\Icons\File.ico")
        Toolbar2.Items(1).Image = ImageFromFile(curdir1 & "\Icons\edit.ico")
        Toolbar2.Items(2).Image = ImageFromFile(curdir1 & "\Icons\View.ico")
        Toolbar2.Items(3).Image = ImageFromFile(curdir1 & "\Icons\Tools.ico")
        Toolbar2.Items(4).Image = ImageFromFile(curdir1 & "\Icons\Helpnew.ico")
        Toolbar3.Items(toolbar_index(Toolbar3, "IT")).Image = ImageFromFile(curdir1 & "\Icons\It.ico")
        Toolbar3.Items(toolbar_index(Toolbar3, "ITR")).Image = ImageFromFile(curdir1 & "\Icons\itr.ico")
        ' The 3CD button icon depends on the ITRwithout3CD setting; only "YES" in any case selects
        ' the alternate icon.
        If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "ITRwithout3CD", 0, False, "", False))) = "YES" Then
            Toolbar3.Items(toolbar_index(Toolbar3, "3CD")).Image = ImageFromFile(curdir1 & "\Icons\OI.ico")
        Else
            Toolbar3.Items(toolbar_index(Toolbar3, "3CD")).Image = ImageFromFile(curdir1 & "\Icons\3cd.ico")
        End If
        Toolbar3.Items(toolbar_index(Toolbar3, "TB")).Image = ImageFromFile(curdir1 & "\Icons\TB.ico")
        Toolbar3.Items(toolbar_index(Toolbar3, "PL")).Image = ImageFromFile(curdir1 & "\Icons\PL.ico")
        Toolbar3.Items(toolbar_index(Toolbar3, "BS")).Image = ImageFromFile(curdir1 & "\Icons\BS.ico")
        Toolbar3.Items(toolbar_index(Toolbar3, "TB")).Enabled = False
        PicBSvideo.Image = ImageFromFile(curdir1 & "\icons\BSTooltip.ico")
        Toolbar1.BringToFront()
        picImage = Nothing
        MSFgTrialBal.BackColorBkg = System.Drawing.ColorTranslator.FromOle(RGB(166, 166, 166))
        Call FileReadWrite(curdir1 & "\trialBal\XmlRead.txt", True, 25, "", "RA", xmlReadData, "", MsfgXmlRead, "", "", False, False, "frmTb_Form_Load", False, Nothing)
        LoadMapGrid()
        Call AdjustEntryAppearnce(MsfgClosingEntry, 0, False, "")
        ' The colours are compared as OLE values, so the selection colours are reassigned only
        ' when they differ from the fixed values.
        If System.Drawing.ColorTranslator.ToOle(MSFgTrialBal.BackColorSel) <> 16769505 Then
            MSFgTrialBal.BackColorSel = System.Drawing.ColorTranslator.FromOle(16769505)
        End If
        If System.Drawing.ColorTranslator.ToOle(MSFgTrialBal.ForeColorSel) <> 225 Then
            MSFgTrialBal.ForeColorSel = System.Drawing.ColorTranslator.FromOle(225)
        End If
        ' When cell (1,19) is 1, the inventory import menu item is relabelled as Without
        ' Inventory.
        If Val(frmmain.msfg1.get_TextMatrix(1, 19)) = 1 Then
            mnuTallyImportArray(menu_index(mnuTallyImportArray, "INVENTORY")).Text = "&Without Inventory"
        End If
        mnuTbViewArray(menu_index(mnuTbViewArray, "SHOWHIDEPYFIG")).Text = ShowPYStr
        FinalAccountsLinks = True
        MakeNAMnuInvisible()
        Exit Sub

Err_frm:
        Dim errstr As String, errno As Boolean, lownerr As Boolean
        errstr = Err.Description & Space(10) & "frmTB_form_load_manual"
        errno = False
        lownerr = True
        Call msglog(errstr, errno, lownerr)
    End Sub
End Class
