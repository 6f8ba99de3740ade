' Rebuilds the per-index totals in the mapping grid from the trial balance grid, and sets up the
' trial balance form when it loads. A row of the mapping grid holds an index text in column 8 and
' a value column whose number is stored in row 1. getTotal_ThisIndex clears one index's cell and
' then adds into it, through updateMapGrdValue, every trial balance row mapped to that index.
' setMapValue_thisIndx and setMapValue_All_Indx decide which indexes need that rebuild.
' loadInitialise chooses between a manual import, a previous-year import, the import window or a
' reload from the main form, driven by flag tokens in frmmain.msfg1 row 1, column 23.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    Function getTotal_ThisIndex(ByRef tgtIndx As String, ByRef MapGrid As AxwingridCAERPV1.Axwingrid, ByRef maprw As Integer, ByRef mapGrdValueCol As Byte, ByRef TrialBalGrd As AxwingridCAERPV1.Axwingrid, Optional ByRef deltdIndex As String = "") As Boolean
        Dim index As Integer
        Dim rf As String
        Dim OldDebit_Credit_Index As String
        Dim index_firmat_val As Integer

        Dim retRow As Integer
        On Error GoTo LocalErr
        ' A deleted index equal to the target would be cleared twice and summed twice, so it is
        ' dropped and only the target is rebuilt.
        If tgtIndx = deltdIndex Then deltdIndex = ""

        ' The target cell is blanked before the loop so the loop can add into it from zero instead
        ' of onto an old total.
        If tgtIndx <> "" Then MapGrid.set_TextMatrix(maprw, mapGrdValueCol, "")

        If deltdIndex <> "" Then
            retRow = getIndexRow_frmMapGrd(deltdIndex, MapGrid, 8)
            MapGrid.set_TextMatrix(retRow, mapGrdValueCol, "")
        End If

        ' Trial balance data starts at row 8. A row counts only when column 18 is "N" and
        ' IsNormalIndex accepts its column 11.
        For index = CInt(4 + 4) To TrialBalGrd.Rows - 1
            If UCase(Trim(TrialBalGrd.get_TextMatrix(index, 18))) = "N" Then
                If IsNormalIndex(TrialBalGrd.get_TextMatrix(index, 11)) Then
                    OldDebit_Credit_Index = TrialBalGrd.get_TextMatrix(index, 15)
                    index_firmat_val = InStr(1, OldDebit_Credit_Index, " | ")

                    ' Column 15 can hold two indexes, such as "A | B". The part before the
                    ' separator takes only the debit (mode 1) and the part after takes only the
                    ' credit (mode 2). A single index takes mode 0.
                    If index_firmat_val > 0 Then
                        ''WHN 2 INDEX ARE MAPED
                        rf = Mid(OldDebit_Credit_Index, index_firmat_val + Len(" | "))
                        OldDebit_Credit_Index = Mid(OldDebit_Credit_Index, 1, index_firmat_val - 1)
                        If tgtIndx = OldDebit_Credit_Index And tgtIndx <> "" Then updateMapGrdValue(index, TrialBalGrd, MapGrid, OldDebit_Credit_Index, mapGrdValueCol, maprw, 1)
                        If tgtIndx = rf And tgtIndx <> "" Then updateMapGrdValue(index, TrialBalGrd, MapGrid, rf, mapGrdValueCol, maprw, 2)
                    Else
                        If tgtIndx = OldDebit_Credit_Index And tgtIndx <> "" Then
                            updateMapGrdValue(index, TrialBalGrd, MapGrid, OldDebit_Credit_Index, mapGrdValueCol, maprw, 0)
                        End If
                        ' The deleted index is matched only against rows with a single mapped
                        ' index, never against either part of a two-index mapping.
                        If deltdIndex <> "" Then
                            If deltdIndex = OldDebit_Credit_Index Then
                                updateMapGrdValue(index, TrialBalGrd, MapGrid, OldDebit_Credit_Index, mapGrdValueCol, retRow, 0)
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Exit Function
LocalErr:
        msglog(Err.Description & Space(10) & "getTotal_ThisIndex", False, True)
    End Function
    ''' <summary>
    ''' Adds one trial balance row's amount into the value cell of mapping grid row tRownum. CrDr 0
    ''' takes the credit in column 9 if it is non-zero and otherwise the debit in column 8. CrDr 1
    ''' takes only the debit and CrDr 2 takes only the credit.
    ''' </summary>
    Sub updateMapGrdValue(ByRef rw As Integer, ByRef TrialBalGrd As AxwingridCAERPV1.Axwingrid, ByRef MapGrid As AxwingridCAERPV1.Axwingrid, ByRef mapedindx As String, ByRef mapGrdValueCol As Byte, ByRef tRownum As Integer, Optional ByRef CrDr As Byte = 0)
        Dim value As String
        Dim ledgerCode As Byte
        On Error GoTo LocalErr
        value = ""
        ' Mapping grid row 1, column 15 holds the number of the column that getActualValue
        ' receives for the target row. A value that is not a number from 0 to 255 fails CByte and
        ' goes to the error log.
        ledgerCode = CByte(MapGrid.get_TextMatrix(1, 15))


        If CrDr = 0 Then
            If Val(TrialBalGrd.get_TextMatrix(rw, 9)) <> 0 Then
                value = getActualValue(TrialBalGrd.get_TextMatrix(rw, 9), "C", MapGrid.get_TextMatrix(tRownum, ledgerCode))
            ElseIf Val(TrialBalGrd.get_TextMatrix(rw, 8)) <> 0 Then
                value = getActualValue(TrialBalGrd.get_TextMatrix(rw, 8), "D", MapGrid.get_TextMatrix(tRownum, ledgerCode))
            End If


            ' The sum is cumulative: if GetNegetiveAmt reads the current cell as 100 and value is
            ' "50", the cell becomes currformat(150). When both amounts are zero, value stays ""
            ' and Val gives 0, so the cell is only reformatted.
            MapGrid.set_TextMatrix(tRownum, mapGrdValueCol, currformat(GetNegetiveAmt(MapGrid.get_TextMatrix(tRownum, mapGrdValueCol), True) + Val(value), True, "", False, False))
        Else
            If Val(TrialBalGrd.get_TextMatrix(rw, 9)) <> 0 And CrDr = 2 Then
                value = getActualValue(TrialBalGrd.get_TextMatrix(rw, 9), "C", MapGrid.get_TextMatrix(tRownum, ledgerCode))
            End If
            If Val(TrialBalGrd.get_TextMatrix(rw, 8)) <> 0 And CrDr = 1 Then
                value = getActualValue(TrialBalGrd.get_TextMatrix(rw, 8), "D", MapGrid.get_TextMatrix(tRownum, ledgerCode))
            End If
            ' In modes 1 and 2, a zero amount in the selected column leaves value empty, so the
            ' existing total is kept and rewritten in currency format.
            MapGrid.set_TextMatrix(tRownum, mapGrdValueCol, currformat(GetNegetiveAmt(MapGrid.get_TextMatrix(tRownum, mapGrdValueCol), True) + Val(value), True, "", False, False))
        End If
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "updateMapGrdValue", False, True)
    End Sub
    ''' <summary>
    ''' maprw is a mapping row number, possibly followed by " | " and a second row number. It can
    ''' also be "-1", meaning the row must be found from TempTargetIndex. oldindex holds the index
    ''' text, or two texts, that the trial balance row was mapped to before.
    ''' </summary>
    Sub setMapValue_thisIndx(ByRef mapGrd As AxwingridCAERPV1.Axwingrid, ByRef TrialBalGrd As AxwingridCAERPV1.Axwingrid, ByRef maprw As String, _
                             ByRef oldindex As String, Optional ByRef TempTargetIndex As String = "")


        Dim nxt As Short
        Dim OldAppropriateIndex As String
        Dim newAppropriateIndex As String
        Dim NewDebit_Credit_Index As String
        Dim TotalRows As Integer, prevYrTotalRows As Integer
        Dim index As Byte
        Dim index_firmat_val As Integer
        Dim prevYearindex As String

        prevYearindex = ""
        nxt = InStr(1, oldindex, " | ")
        On Error GoTo LocalErr

        ' With "-1" and no target index there is no row to rebuild, so the sub exits. A maprw that
        ' is not numeric fails CDbl and is logged.
        If InStr(1, maprw, " | ") = 0 AndAlso CDbl(maprw) = -1 Then
            If Trim(TempTargetIndex) <> "" Then
                maprw = getIndexRow_frmMapGrd(TempTargetIndex, frmTBMap.MSFgTree, 8)
            Else
                Exit Sub
            End If
        End If
        index_firmat_val = InStr(1, maprw, " | ")
        newAppropriateIndex = ""

        ' For "12 | 30", maprw becomes "12" and row 30's column 8 index becomes prevYearindex,
        ' which is rebuilt at the end against row 30.
        If index_firmat_val > 0 Then
            newAppropriateIndex = Trim(Mid(maprw, index_firmat_val + Len(" | ")))
            maprw = Trim(Mid(maprw, 1, index_firmat_val - 1))
            If newAppropriateIndex <> "" Then
                prevYearindex = mapGrd.get_TextMatrix(newAppropriateIndex, 8)
            End If
        End If
        ' Mapping grid row 1, column 17 gives the value column that every getTotal_ThisIndex call
        ' below writes to.
        index = CByte(mapGrd.get_TextMatrix(1, 17))
        OldAppropriateIndex = mapGrd.get_TextMatrix(maprw, 8)

        If oldindex = "" Then
            getTotal_ThisIndex(OldAppropriateIndex, mapGrd, Val(maprw), index, TrialBalGrd, "")
        Else
            ' The old index rows are looked up in frmTBMap.MSFgTree rather than in mapGrd. Each
            ' old index is rebuilt so that the amounts moved away from it are dropped from its
            ' total.
            If nxt > 0 Then
                NewDebit_Credit_Index = Trim(Mid(oldindex, nxt + Len(" | ")))
                oldindex = Trim(Mid(oldindex, 1, nxt - 1))
                TotalRows = getIndexRow_frmMapGrd(oldindex, frmTBMap.MSFgTree, 8)
                prevYrTotalRows = getIndexRow_frmMapGrd(NewDebit_Credit_Index, frmTBMap.MSFgTree, 8)

                getTotal_ThisIndex(oldindex, mapGrd, TotalRows, index, TrialBalGrd, "")
                getTotal_ThisIndex(NewDebit_Credit_Index, mapGrd, prevYrTotalRows, index, TrialBalGrd, "")
            Else 'IF FIRST INDEX IS CHANGED 
                TotalRows = getIndexRow_frmMapGrd(oldindex, frmTBMap.MSFgTree, 8)
                getTotal_ThisIndex(oldindex, mapGrd, TotalRows, index, TrialBalGrd, "")
            End If
            ' FOR FIRST INDEX GETTING CHANGED IN MAPPING....


            getTotal_ThisIndex(OldAppropriateIndex, mapGrd, Val(maprw), index, TrialBalGrd, "")
        End If

        If prevYearindex <> "" Then getTotal_ThisIndex(prevYearindex, mapGrd, Val(newAppropriateIndex), index, TrialBalGrd, "")

        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "setMapValue_thisIndx", False, True)
    End Sub
    ''' <summary>
    ''' Returns the raw mapping text from column 15, which may be one index or two joined by " | ".
    ''' </summary>
    Function GetTgtIndex_trialBal(ByRef rw As Integer, ByRef TrialBalGrd As AxwingridCAERPV1.Axwingrid) As String
        On Error GoTo LocalErr
        GetTgtIndex_trialBal = TrialBalGrd.get_TextMatrix(rw, 15)
        Exit Function
LocalErr:
        msglog(Err.Description & Space(10) & "GetTgtIndex_trialBal", False, True)
    End Function

    ''' <summary>
    ''' Rebuilds every index row of the map tree and advances the progress bar by one for each row,
    ''' including rows that are skipped.
    ''' </summary>
    Private Sub setMapValue_All_Indx()
        Dim ind As Integer
        Dim index As Integer
        On Error GoTo LocalErr

        ' Row 1, column 11 of the tree holds the number of the column that flags which rows to
        ' rebuild.
        ind = CShort(frmTBMap.MSFgTree.get_TextMatrix(1, 11))
        For index = 0 To frmTBMap.MSFgTree.Rows - 1
            ' And binds tighter than Or, so a row qualifies when it is flagged "Y" and has text in
            ' column 11, or when its flag starts with "F/".
            If UCase(frmTBMap.MSFgTree.get_TextMatrix(index, ind)) = "Y" And frmTBMap.MSFgTree.get_TextMatrix(index, 11) <> "" Or InStr(1, Trim(frmTBMap.MSFgTree.get_TextMatrix(index, ind)), "F/") = 1 Then
                ' The row number is passed as the maprw text with no previous index, so only the
                ' index currently in that row is rebuilt.
                setMapValue_thisIndx(frmTBMap.MSFgTree, MSFgTrialBal, index, "", "")
            End If
            IncrmtProgressBar(pb1, 1, Nothing)
        Next
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "setMapValue_All_Indx", False, True)
    End Sub
    Private Sub loadInitialise(Optional ByVal ReloadSetting As Boolean = False)

        Dim retStr As String
        Dim pfilepath As String, pfilename As String
        Dim vertical As Boolean

        vertical = False '' 'DEFUALT SETTINGS

        On Error GoTo LocalErr

        retStr = ""
        pfilename = ""
        ' Default settings are applied only for years from 2024 on for companies other than
        ' domestic, and only on a reload or when the main trial balance grid has no rows past row
        ' 7.
        If Not ((ay_First_part < 2024) OrElse (UCase(select_status) = "DOMESTIC COMPANY")) Then
            '' first load TB sample ~ 
            If ReloadSetting OrElse MDIItax.GrdTrBalMain(0).Rows <= 8 Then
                modTB.ApplydefaultsettingforTB(frmmain.MsfgInter.Item(0))
            End If
        End If
        pfilepath = ""
        pfilename = ""


        modTB.GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "TLYPATH", retStr, "", Nothing)
        txtTlyPath.Text = retStr
        LoadTlyLinkGrid()
        ' The manual-import token is removed before the default template is loaded, so this path
        ' runs only once for each setting of the token.
        If InStr(1, Trim(frmmain.msfg1.get_TextMatrix(1, 23)), "#MANUALTB$YES|") > 0 Then
            frmmain.msfg1.set_TextMatrix(1, 23, Replace(frmmain.msfg1.get_TextMatrix(1, 23), "#MANUALTB$YES|", ""))

            LoadTrailBalTemplate(curdir1 & "\trialBal\Defaulttbt.txt", True, False, False, False)
            saveTBImportBatch()
        Else
            If UCase(ModProcessFormula.getArgColVal("PREVYEAR", Trim(frmmain.msfg1.get_TextMatrix(1, 23)))) = "YES" Then
                ' The vertical or horizontal TB format is chosen only for exactly 2024 and
                ' companies other than domestic. vertical still becomes True for any year once
                ' PREVYEAR is YES.
                If Not ((ay_First_part <> 2024) OrElse (UCase(select_status) = "DOMESTIC COMPANY")) Then
                    If UCase(Trim(GetOptionsGridValue("TB_VERTICAL"))) = "YES" Then
                        ModProcessFormula.GetCurSetting(frmmain.MsfgInter(0), "TB_FORMAT", 2, True, "Vertical", False)
                        IsSettingsTemp = False
                    Else
                        ModProcessFormula.GetCurSetting(frmmain.MsfgInter(0), "TB_FORMAT", 2, True, "Horizontal", False)
                        IsSettingsTemp = False
                    End If
                    load_msfgDefaultTbt()
                    LoadMapGrid()
                End If
                vertical = True
            End If
            ' The full previous-year import runs only when PREVYEAR is YES and either column 15
            ' equals the manual token or column 23 carries the PREVONCE token. The steps below run
            ' in a fixed order: template, appropriation, saved mapping, previous-year values,
            ' default mapping, appearance.
            If UCase(ModProcessFormula.getArgColVal("PREVYEAR", Trim(frmmain.msfg1.get_TextMatrix(1, 23)))) = "YES" And (frmmain.msfg1.get_TextMatrix(1, 15) = "#MANUALTB$YES|" Or InStr(1, frmmain.msfg1.get_TextMatrix(1, 23), "#PREVONCE$YES|", CompareMethod.Text) > 0) Then
                frapb.Visible = True
                LoadTrailBalTemplate(curdir1 & "\trialBal\Defaulttbt.txt", True, False, True, False)
                saveTBImportBatch()
                msfgroundoff.Rows = 0
                msfgroundoff.Cols = 2

                IncrmtProgressBar(pb1, 3, Nothing)
                MSFgTrialBal.set_TextMatrix(0, 4, MSFgTrialBal.get_TextMatrix(0, 6))

                HandlePrevYrAppropriation()

                IncrmtProgressBar(pb1, 3, Nothing)
                RestoreSavedMapping(False, False)
                IncrmtProgressBar(pb1, 3, Nothing)
                If prevYrFigExist(MDIItax.GrdTrBalMain.Item(0)) Then GetPrevYearValue()
                IncrmtProgressBar(pb1, 3, Nothing)
                DefaultMaping()
                IncrmtProgressBar(pb1, 3, Nothing)
                trailbal_appearence(0, False)
                IncrmtProgressBar(pb1, 3, Nothing)

                CollapseExpandLevel1(False)
                InsertBlankLedger()
                mnuviewall_Click()

                setFocusToTop()
                frapb.Visible = False
                MSFgTrialBal.Visible = True
                ' Both tokens are removed case-insensitively after the import, so reopening the
                ' form does not repeat it.
                frmmain.msfg1.set_TextMatrix(1, 23, Replace(frmmain.msfg1.get_TextMatrix(1, 23), "#PREVYEAR$YES|", "", 1, -1, CompareMethod.Text))
                frmmain.msfg1.set_TextMatrix(1, 23, Replace(frmmain.msfg1.get_TextMatrix(1, 23), "#PREVONCE$YES|", "", 1, -1, CompareMethod.Text))
                If IsTBvertical() = False AndAlso (ay_First_part >= 2024) Then
                    MsgWelrezo("3161", "", "", "")
                End If


            Else

                ' An empty main grid, or PREVYEAR with no import token, opens the import window.
                ' The import window is not shown when the OS check fails or when the repair frame
                ' is showing.
                If MDIItax.GrdTrBalMain(0).Rows <= 8 Or UCase(ModProcessFormula.getArgColVal("PREVYEAR", Trim(frmmain.msfg1.get_TextMatrix(1, 23)))) = "YES" Then

                    PicUserBtns_Click(PicUserBtns.Item(1), New System.EventArgs())
                    If OSNotCompatible = True Then Exit Sub
                    If FraRepair.Visible = False Then
                        showImportFrame(vertical) ''whether to open vertical or import tb window


                    End If
                Else
                    ' Existing data is reloaded from the main form. pfilepath and pfilename are
                    ' still empty here, so the history calls receive blank paths.
                    LoadFromFrmMain()

                    modTB.BatchEXEHistorySaveToGrid("TB", 2, pfilepath, "")
                    modTB.ImportHistorySaveToGrid("TB", True, pfilename)
                    If MDIItax.GrdTrBalMain(0).Rows > 8 Then
                        versionConversionForTB(pfilepath, pfilename)
                    End If
                    CollapseExpandLevel1(False)
                    If ModProcessFormula.getArgColVal("VIEW", Trim(frmmain.msfg1.get_TextMatrix(1, 27))) = "1" Then
                        mnuTbViewArray_Click_event("TREEVIEW")
                    End If
                    MSFgTrialBal.Visible = True
                    MSFgTrialBal.set_TextMatrix(0, 4, MSFgTrialBal.get_TextMatrix(0, 6))


                    ' For 2019 only, default mapping runs unless column 23 contains the token
                    ' "#Avoid_TB_Mapping$" followed by the formula result in upper case and "|".
                    ' An empty formula result is replaced by FalseVal before the token is built.
                    If ay_First_part = 2019 Then
                        retStr = ModProcessFormula.get_result_from_formula(frmmain.msfg1, ModProcessFormula.GetGlobalConstantValue("Avoid_TB_Mapping_Formula", ""))
                        If Trim(retStr) = "" Then
                            retStr = FalseVal
                        End If
                        If InStr(1, frmmain.msfg1.get_TextMatrix(1, 23), "#Avoid_TB_Mapping$" & UCase(Trim(retStr)) & "|", CompareMethod.Text) = 0 Then
                            DefaultMaping()
                        End If
                    End If
                End If
            End If ' IF OF OPEN MANUAL IMPORT TB 
        End If
        ' The Cr/Dr grid and the previous-year values are loaded on every path that does not exit
        ' early or raise an error.
        loadCrDrGrid()
        GetPrevYearValueVC(False)
        Exit Sub

LocalErr:
        msglog(Err.Description & Space(10) & "loadInitialise", False, True)


    End Sub

End Class
