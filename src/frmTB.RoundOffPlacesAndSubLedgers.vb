' Adjusts how the trial balance is presented: it toggles a per-row "behave like sub-ledger" flag,
' collapses flagged groups, restores narration tags, picks a rounding scale and divides grid
' amounts by it. Column 21 of the trial balance grids holds "#KEY$VALUE|" tags that are appended,
' and sometimes removed, by plain string concatenation and Replace. The rounding routines share
' the RoundOffToNearestPlaces value. DecideRoundOffToNearestPlace_BasedOnSettings sets it, and
' getScaleFactorString, getRoundOffPlaceDigit and ApplyNearValueRoundOffToFA read it, so it must
' be decided before the fixed-asset grid is scaled. Every routine catches its own errors, logs
' them through msglog and returns without raising.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows PicBSvideo only when the stored icon-click date is blank or earlier than today and the
    ''' two import counters meet both thresholds.
    ''' </summary>
    Public Sub ShowBSToolTipIcon()
        On Error GoTo errhandle
        Dim TB_Import_Date As String = ""
        GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "BS_Icon_click", TB_Import_Date)
        If TB_Import_Date <> "" Then
            ' DateDiff is zero or negative when the stored date is today or later, so the icon
            ' stays hidden for that day.
            If DateDiff(DateInterval.Day, CDate(TB_Import_Date), CDate(Format(Today, "dd-MMM-yyyy"))) <= 0 Then
                Exit Sub
            End If
        End If

        Dim Tally_BS_ImportCount As String
        Dim BS_ImportCount As String

        Tally_BS_ImportCount = GetTally_BS_ImportCount("Tally Import")
        BS_ImportCount = GetTally_BS_ImportCount("Balance Sheet")

        ' With Option Strict Off the string counters are converted to numbers here. Counts of "6"
        ' and "3" show the icon, while "5" and "3" do not, because both comparisons are strict.
        If Tally_BS_ImportCount > 5 And BS_ImportCount < 5 Then
            PicBSvideo.Visible = True
        End If
        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "ShowBSToolTipIcon")
    End Sub

    ''' <summary>
    ''' Handles the menu toggle for the clicked row of a BS or PL grid. The row's index and argument
    ''' are read from the left or right column pair, that row is found in MSFgTrialBal, its flag tag
    ''' is flipped, and then the statement is rebuilt.
    ''' </summary>
    Public Sub mnuBehavelikesubLedger_click(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByRef is_BS As Boolean = False)
        On Error GoTo errHandle
        Dim index, indx As String
        Dim fromrowBS As String
        Dim indx1 As String
        ' Rows above the header row plus two are heading rows, so a click there does nothing.
        fromrowBS = (getrownum("header", 0, msfg1, 1) + 2)
        If msfg1.Row < fromrowBS Then
            Exit Sub
        End If
        If is_BS = True Then
            ' A column before the second description column means the left half of the two-sided
            ' grid was clicked, so the first index/argument pair is used.
            If msfg1.Col < BSDespCol2 Then
                index = UCase(Trim(msfg1.get_TextMatrix(msfg1.Row, BSTBIndexCol1)))
                indx = UCase(Trim(msfg1.get_TextMatrix(msfg1.Row, BSArgCol1)))
            Else
                index = UCase(Trim(msfg1.get_TextMatrix(msfg1.Row, BSTBIndexCol2)))
                indx = UCase(Trim(msfg1.get_TextMatrix(msfg1.Row, BSArgCol2)))
            End If
        Else
            If msfg1.Col < PLDespCol2 Then
                index = UCase(Trim(msfg1.get_TextMatrix(msfg1.Row, PLTBIndexCol1)))
                indx = UCase(Trim(msfg1.get_TextMatrix(msfg1.Row, PLArgCol1)))
            Else
                index = UCase(Trim(msfg1.get_TextMatrix(msfg1.Row, PLTBIndexCol2)))
                indx = UCase(Trim(msfg1.get_TextMatrix(msfg1.Row, PLArgCol2)))
            End If
        End If

        ' Moves MSFgTrialBal's current row to the matching entry, and all the tag edits below
        ' target that row.
        MSFgTrialBal.Row = FindIndexInTB(MSFgTrialBal, index, indx)

        ' The menu item's checked state serves as the current flag value. When it is unchecked,
        ' any opposite NO tag is stripped before YES is appended, so the row keeps only one of the
        ' two tags, and the check mark is then flipped to match.
        If mnuEditBsPlArray(menu_index(mnuEditBsPlArray, GRPBEHAVELIKESUBLEDGER)).Checked = False Then
            indx1 = "#" & GRPBEHAVELIKESUBLEDGER & "$YES|"
            MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Row, 21, Replace(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21), "#" & GRPBEHAVELIKESUBLEDGER & "$NO" & "|", ""))
            MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Row, 21, MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21) & indx1)
            mnuEditBsPlArray(menu_index(mnuEditBsPlArray, GRPBEHAVELIKESUBLEDGER)).Checked = True
        Else
            indx1 = "#" & GRPBEHAVELIKESUBLEDGER & "$NO|"
            MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Row, 21, Replace(MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21), "#" & GRPBEHAVELIKESUBLEDGER & "$YES" & "|", ""))
            MSFgTrialBal.set_TextMatrix(MSFgTrialBal.Row, 21, MSFgTrialBal.get_TextMatrix(MSFgTrialBal.Row, 21) & indx1)
            mnuEditBsPlArray(menu_index(mnuEditBsPlArray, GRPBEHAVELIKESUBLEDGER)).Checked = False
        End If

        ' The grid is hidden before PrepareBS/PreparePL rebuild it from the updated trial balance.
        msfg1.Visible = False

        If is_BS = True Then
            PrepareBS()
        Else
            PreparePL()
        End If

        Exit Sub

errHandle:
        msglog(Err.Description & Space(10) & "mnuBehavelikesubLedger_click")

    End Sub
    ''' <summary>
    ''' Collapses every group in MSFgTrialBalAdj whose column 21 holds the literal YES tag. Each
    ''' such group's debit/credit pairs are netted, column 18 is set to "N", and the group's
    ''' descendant rows are deleted so the group reads like a single ledger.
    ''' </summary>
    Public Sub BSgroupBehaveLikeSubL()
        On Error GoTo errhandle
        Dim indexToRemove As String = ""
        Dim TempDr, TempCr As String
        Dim i As Integer
        ' Totalrow is the last row before the total row. It is decremented on every deletion so
        ' the loop bound keeps pointing at the same data.
        Dim Totalrow As Integer = FindTotalRowInTB(MSFgTrialBalAdj) - 1

        i = 0
        Do Until i > Totalrow
            If InStr(MSFgTrialBalAdj.get_TextMatrix(i, 21), "#GRPBEHAVELIKESUBLEDGER$YES|") > 0 Then
                If InStr(MSFgTrialBalAdj.get_TextMatrix(i, 11), indexToRemove & ".") <> 1 Then
                    MSFgTrialBalAdj.set_TextMatrix(i, 18, "N") 'handle level 1 grp beh like subl care, so dont consider their total in level 2 grp in preparebs
                    'change dr cr here
                    TempDr = val_clear_coma(MSFgTrialBalAdj.get_TextMatrix(i, 1))
                    TempCr = val_clear_coma(MSFgTrialBalAdj.get_TextMatrix(i, 2))
                    ' Netting leaves only the larger side. For example, Dr 500 and Cr 200 become
                    ' Dr 300 and Cr 0, equal sides fall to the credit branch and give 0/0, and a
                    ' pair that is already 0/0 is left untouched.
                    If Not (Val(TempDr) = 0 And Val(TempCr) = 0) Then
                        If Val(TempDr) > Val(TempCr) Then
                            MSFgTrialBalAdj.set_TextMatrix(i, 1, Val(TempDr) - Val(TempCr))
                            MSFgTrialBalAdj.set_TextMatrix(i, 2, 0)
                        Else
                            MSFgTrialBalAdj.set_TextMatrix(i, 2, Val(TempCr) - Val(TempDr))
                            MSFgTrialBalAdj.set_TextMatrix(i, 1, 0)
                        End If
                    End If
                    ' Columns 8 and 9 are netted the same way as columns 1 and 2.
                    TempDr = val_clear_coma(MSFgTrialBalAdj.get_TextMatrix(i, 8))
                    TempCr = val_clear_coma(MSFgTrialBalAdj.get_TextMatrix(i, 9))
                    If Not (Val(TempDr) = 0 And Val(TempCr) = 0) Then
                        If Val(TempDr) > Val(TempCr) Then
                            MSFgTrialBalAdj.set_TextMatrix(i, 8, Val(TempDr) - Val(TempCr))
                            MSFgTrialBalAdj.set_TextMatrix(i, 9, 0)
                        Else
                            MSFgTrialBalAdj.set_TextMatrix(i, 9, Val(TempCr) - Val(TempDr))
                            MSFgTrialBalAdj.set_TextMatrix(i, 8, 0)
                        End If
                    End If

                    ' Remembers this group's index so that its children can be removed just below.
                    indexToRemove = Trim(MSFgTrialBalAdj.get_TextMatrix(i, 11))
                End If
            End If
            If indexToRemove <> "" Then
                ' Deleting row i+1 shifts the next row up, so the same position is tested again.
                ' Group "3" removes "3.1" and "3.1.2" and stops at "4". "30" is never removed,
                ' because the match requires "3." at position 1.
                While InStr(MSFgTrialBalAdj.get_TextMatrix(i + 1, 11), indexToRemove & ".") = 1
                    MSFgTrialBalAdj.RemoveItem(i + 1)
                    Totalrow = Totalrow - 1
                End While
                ' Cleared on each pass, so only rows directly following a flagged group are
                ' deleted.
                indexToRemove = ""
            End If
            i = i + 1
        Loop

        Exit Sub

errhandle:
        msglog(Err.Description & Space(10) & "BSgroupBehaveLikeSubL")
    End Sub
    ''' <summary>
    ''' Copies NARRTEXT and NARROPT tags from the first main trial balance grid into MSFgTrialBal
    ''' for rows whose index is not a normal index. Rows are paired by equal text in column 4.
    ''' </summary>
    Public Sub RestoreNarrationForNonNormalIndex()
        On Error GoTo errhandle
        'tb corp/comp narration restore if index not in normal index berer narration replaced with fs/tb index
        Dim i As Integer
        Dim j As Integer
        Dim tbNarrText, tbNarrOpt As String
        Dim indArray() As String
        ' The scan runs bottom-up and stops at the first total-index row it meets, so only rows
        ' below that total row are visited.
        For i = MSFgTrialBal.Rows - 1 To 8 Step -1
            If Trim(MSFgTrialBal.get_TextMatrix(i, 11)) = CStr(DescTitle.TotalIndex) Then
                Exit Sub
            Else
                If IsNormalIndex(MSFgTrialBal.get_TextMatrix(i, 11)) = False Then
                    ' The source grid is scanned bottom-up in the same way and stops at its own
                    ' total row.
                    For j = MDIItax.GrdTrBalMain(0).Rows - 1 To 8 Step -1
                        If Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(j, 11)) = CStr(DescTitle.TotalIndex) Then
                            Exit For
                        Else
                            If IsNormalIndex(MDIItax.GrdTrBalMain(0).get_TextMatrix(j, 11)) = False Then
                                If MSFgTrialBal.get_TextMatrix(i, 4) = MDIItax.GrdTrBalMain(0).get_TextMatrix(j, 4) Then
                                    tbNarrText = ""
                                    tbNarrOpt = ""
                                    tbNarrText = getArgColVal("NARRTEXT", Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(j, 21)))
                                    tbNarrOpt = getArgColVal("NARROPT", Trim(MDIItax.GrdTrBalMain(0).get_TextMatrix(j, 21)))
                                    ' Tags are appended only when both values are non-blank.
                                    If Not (Trim(tbNarrText) = "") And Not (Trim(tbNarrOpt) = "") Then
                                        MSFgTrialBal.set_TextMatrix(i, 21, MSFgTrialBal.get_TextMatrix(i, 21) & "#NARRTEXT$" & tbNarrText & "|" & "#NARROPT$" & tbNarrOpt & "|")
                                    End If
                                    ' The first matching description ends the search, even if its
                                    ' tags were blank and nothing was copied.
                                    Exit For
                                End If
                            End If
                        End If

                    Next
                End If
            End If
        Next i
        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "RestoreNarrationForNonNormalIndex")
    End Sub
    ''' <summary>
    ''' Runs only for a vertical TB, ay_First_part of 2022 or later and a domestic company. It sums
    ''' credit-minus-debit income and may override the configured rounding unit before storing it in
    ''' RoundOffToNearestPlaces.
    ''' </summary>
    Public Sub DecideRoundOffToNearestPlace_BasedOnSettings()
        On Error GoTo errhandle
        If Not (IsTBvertical() = True And ay_First_part >= 2022 And UCase(select_status) = "DOMESTIC COMPANY") Then Exit Sub

        Dim BsRow, col, PanCurrRow As Integer
        Dim stext As String
        Dim DecideroundoffSetVal As String = UCase(GetOptionsGridValue(OptGrdTBRoundOff))

        Dim TotalIncomeCurrYr As Double = 0
        ' Pass 1 locates the revenue-from-operations group and pass 2 the other-income group. A
        ' group that is not found (row -1) adds nothing.
        For col = 1 To 2 'revenue from operation total in 1st column, other income- total rows - in 2nd column
            PanCurrRow = -1
            If col = 1 Then
                PanCurrRow = GetAcountRow(MSFgTrialBalAdj, sRevenueFromOperationsName, "I", 1)
            ElseIf col = 2 Then
                PanCurrRow = GetAcountRow(MSFgTrialBalAdj, sOtherIncomeName, "I", 1)
            End If

            If PanCurrRow <> -1 Then
                stext = MSFgTrialBalAdj.get_TextMatrix(PanCurrRow, 11)
                For BsRow = PanCurrRow + 1 To MSFgTrialBalAdj.Rows - 1
                    Dim id As String
                    id = MSFgTrialBalAdj.get_TextMatrix(BsRow, 11)
                    ' Children are the consecutive rows after the group whose index starts with
                    ' the group index plus "."; the first row that does not match ends that
                    ' group's scan.
                    If InStr(1, id, stext & ".") = 1 Then
                        ' Only rows marked "N" are added, which follows the convention that
                        ' BSgroupBehaveLikeSubL marks collapsed groups this way.
                        If UCase(MSFgTrialBalAdj.get_TextMatrix(BsRow, 18)) = "N" Then ' not to add total in total when grp beh like subl = yes
                            ' Commas are stripped before Val, because Val stops at the first comma
                            ' and would otherwise read "1,250" as 1.
                            TotalIncomeCurrYr = TotalIncomeCurrYr + Val(Replace(MSFgTrialBalAdj.get_TextMatrix(BsRow, 8), ",", "")) - Val(Replace(MSFgTrialBalAdj.get_TextMatrix(BsRow, 9), ",", ""))
                        End If
                    Else
                        Exit For
                    End If
                Next BsRow
            End If
        Next col

        ' The sign is dropped so that the threshold tests magnitude only.
        TotalIncomeCurrYr = Math.Abs(TotalIncomeCurrYr)
        ' 1,000,000,000 is 100 crore. At or above it, HUNDRED or THOUSAND is raised to LAKH; below
        ' it, CRORE is lowered to MILLION. A total of 2,500,000,000 set to THOUSAND therefore
        ' becomes LAKH.
        If TotalIncomeCurrYr >= 1000000000 Then
            If DecideroundoffSetVal = "HUNDRED" Or DecideroundoffSetVal = "THOUSAND" Then
                DecideroundoffSetVal = "LAKH"
            End If
        ElseIf TotalIncomeCurrYr < 1000000000 Then
            If DecideroundoffSetVal = "CRORE" Then
                DecideroundoffSetVal = "MILLION"
            End If
        End If
        RoundOffToNearestPlaces = DecideroundoffSetVal ' this variable will be used to decide roundoff in FA and cfs
        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "DecideRoundOffToNearestPlace_BasedOnSettings")
    End Sub
    ''' <summary>
    ''' Divides the amounts in MSFgTrialBalAdj from row 8 down. Columns 8 and 9 use Roundoff_Places
    ''' and columns 1 and 2 use PrevYrRoundoff_Places; "1" or blank means no scaling for that side.
    ''' </summary>
    Public Sub DevideByRounoffPlaces(ByVal Roundoff_Places As String, ByVal PrevYrRoundoff_Places As String)
        On Error GoTo errhandle
        If (Trim(Roundoff_Places) = "1" Or Trim(Roundoff_Places) = "") And (Trim(PrevYrRoundoff_Places) = "1" Or Trim(PrevYrRoundoff_Places) = "") Then
            Exit Sub
        End If
        ' Blank divisors are normalised to "1" so that the per-column test below treats them as
        ' unscaled.
        If Trim(Roundoff_Places) = "" Then
            Roundoff_Places = "1"
        End If
        If Trim(PrevYrRoundoff_Places) = "" Then
            PrevYrRoundoff_Places = "1"
        End If

        Dim l_amount As String
        Dim row As Integer
        Dim col As Integer
        Dim T_places As String
        Dim t_roundoff_places As String
        For row = 8 To MSFgTrialBalAdj.Rows - 1
            For col = 0 To MSFgTrialBalAdj.Cols - 1
                T_places = ""
                If (col = 8 Or col = 9) And Roundoff_Places <> "1" Then
                    T_places = Roundoff_Places
                ElseIf (col = 1 Or col = 2) And PrevYrRoundoff_Places <> "1" Then
                    T_places = PrevYrRoundoff_Places
                End If

                If Not T_places = "" Then
                    l_amount = MSFgTrialBalAdj.get_TextMatrix(row, col)
                    If Trim(l_amount) <> "" Then
                        ' Each amount goes through GetNegetiveAmt with True before Val and back
                        ' through it with False after currformat, so the value is written back in
                        ' the same form it was read.
                        l_amount = GetNegetiveAmt(l_amount, True)
                    End If
                    ' Zero or blank cells are skipped and keep their original text.
                    If Val(l_amount) = 0 Then
                        GoTo ContinueCol
                    Else
                        t_roundoff_places = ""
                        ' With divisor "100000", an amount of 2500000 becomes 25, which is then
                        ' passed through currformat.
                        t_roundoff_places = Val(l_amount) / Val(T_places)
                        t_roundoff_places = currformat(t_roundoff_places)
                        t_roundoff_places = GetNegetiveAmt(t_roundoff_places, False)
                        MSFgTrialBalAdj.set_TextMatrix(row, col, t_roundoff_places)
                    End If

                End If
ContinueCol:
            Next col
        Next row
        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "DevideByRounoffPlaces")
    End Sub
    ''' <summary>
    ''' Returns the caption for the current rounding unit, or an empty string for any other value,
    ''' including an undecided one.
    ''' </summary>
    Public Function getScaleFactorString() As String
        getScaleFactorString = ""
        On Error GoTo errhandle
        Select Case RoundOffToNearestPlaces '(if HUNDRED"  then need to  DEVIDE amounts (if in klh or PL mstrw' by 100 to get RS in hunders and vice versa that other cases in select case)
            Case "HUNDRED"
                getScaleFactorString = "Rs. in hundreds"
            Case "THOUSAND"
                getScaleFactorString = "Rs. in thousands"
            Case "LAKH"
                getScaleFactorString = "Rs. in lakhs"
            Case "MILLION"
                getScaleFactorString = "Rs. in millions"
            Case "CRORE"
                getScaleFactorString = "Rs. in crores"
        End Select
        Exit Function
errhandle:
        msglog(Err.Description & Space(10) & "getScaleFactorString")
    End Function
    ''' <summary>
    ''' Returns the divisor for the current unit. An unknown or blank unit gives an empty string,
    ''' which DevideByRounoffPlaces_FAGrid treats as no scaling.
    ''' </summary>
    Public Function getRoundOffPlaceDigit() As String
        getRoundOffPlaceDigit = ""
        On Error GoTo errhandle
        Select Case (RoundOffToNearestPlaces)
            Case "HUNDRED"
                getRoundOffPlaceDigit = "100"
            Case "THOUSAND"
                getRoundOffPlaceDigit = "1000"
            Case "LAKH"
                getRoundOffPlaceDigit = "100000"
            Case "MILLION"
                getRoundOffPlaceDigit = "1000000"
            Case "CRORE"
                getRoundOffPlaceDigit = "10000000"
        End Select
        Exit Function
errhandle:
        msglog(Err.Description & Space(10) & "getRoundOffPlaceDigit")
    End Function
    ''' <summary>
    ''' For each row from 8 up to, but not including, the total row, appends an ACTUALINDEX tag
    ''' holding the trimmed column 11 index. Blank indexes are skipped, and every call appends
    ''' another tag.
    ''' </summary>
    Public Sub SaveIndexInArgCol(ByRef MSFgTrialBalAdj As AxwingridCAERPV1.Axwingrid)
        On Error GoTo errhandle
        Dim Row As Integer
        For Row = 8 To MSFgTrialBalAdj.Rows - 1
            If Trim(MSFgTrialBalAdj.get_TextMatrix(Row, 11)) = CStr(DescTitle.TotalIndex) Then
                Exit For
            End If
            If Trim(MSFgTrialBalAdj.get_TextMatrix(Row, 11)) <> "" Then
                MSFgTrialBalAdj.set_TextMatrix(Row, 21, MSFgTrialBalAdj.get_TextMatrix(Row, 21) & "#ACTUALINDEX$" & Trim(MSFgTrialBalAdj.get_TextMatrix(Row, 11)) & "|")
            End If
        Next Row
        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "SaveIndexInArgCol")
    End Sub
    Public Sub ApplyNearValueRoundOffToFA(MsfgFAGrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo errhandle
        ' Uses the same gate as DecideRoundOffToNearestPlace_BasedOnSettings.
        If Not (IsTBvertical() = True And ay_First_part >= 2022 And UCase(select_status) = "DOMESTIC COMPANY") Then
            Exit Sub
        End If
        Dim AddNearoption As Boolean
        Dim RoundOFplce As String
        If getTBDecimal_SettingVal() <> "YES" Then
            AddNearoption = True
        Else
            AddNearoption = False
        End If

        ' The divisor comes from the shared RoundOffToNearestPlaces, so that value must already be
        ' decided or no scaling happens.
        RoundOFplce = getRoundOffPlaceDigit()

        DevideByRounoffPlaces_FAGrid(RoundOFplce, MsfgFAGrid)

        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "ApplyNearValueRoundOffToFA")
    End Sub
    ''' <summary>
    ''' Scales the fixed-asset grid from row 6 down and then writes the scale caption into its
    ''' heading cell.
    ''' </summary>
    Public Sub DevideByRounoffPlaces_FAGrid(ByVal Roundoff_Places As String, ByVal MsfgFAGrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo errhandle
        If Trim(Roundoff_Places) = "1" Or Trim(Roundoff_Places) = "" Then
            Exit Sub
        End If

        Dim l_amount As String
        Dim row As Integer
        Dim col1 As Integer
        Dim col As Integer
        Dim t_roundoff_places As String
        For row = 6 To MsfgFAGrid.Rows - 1
            ' Loop positions 1 to 10 map to columns 1 to 10, and positions from 11 shift up by 5,
            ' so columns 11 to 15 are never scaled. With 30 columns, columns 1 to 10 and 16 to 29
            ' are processed.
            For col1 = 1 To MsfgFAGrid.Cols - 6
                If col1 >= 11 Then
                    col = col1 + 5
                Else
                    col = col1
                End If
                l_amount = MsfgFAGrid.get_TextMatrix(row, col)
                If Trim(l_amount) <> "" Then
                    l_amount = GetNegetiveAmt(l_amount, True)
                End If
                ' Zero or blank cells are left as they are, as in DevideByRounoffPlaces.
                If Val(l_amount) = 0 Then
                    GoTo ContinueCol
                Else
                    t_roundoff_places = ""
                    t_roundoff_places = Val(l_amount) / Val(Roundoff_Places)
                    t_roundoff_places = currformat(t_roundoff_places)
                    t_roundoff_places = GetNegetiveAmt(t_roundoff_places, False)
                    MsfgFAGrid.set_TextMatrix(row, col, t_roundoff_places)
                End If
ContinueCol:
            Next col1
        Next row
        ' Cell (2,10) receives the caption in brackets, for example "(Rs. in lakhs)".
        MsfgFAGrid.set_TextMatrix(2, 10, "(" & getScaleFactorString() & ")")
        Exit Sub
errhandle:
        msglog(Err.Description & Space(10) & "DevideByRounoffPlaces_FAGrid")
    End Sub
End Class
