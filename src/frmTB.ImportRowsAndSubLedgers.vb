' Builds and tidies the trial-balance grid MSFgTrialBal when rows come in from an imported
' spreadsheet grid. It matches imported names to existing groups and ledgers, adds rows under
' headers, sorts rows by their dotted index in column 11, splits ledgers that carry both a column
' 8 and a column 9 amount, and adds or unhides a blank ledger after each header section. Every
' scan starts at row 8, so rows 0 to 7 are never touched. Column 18 holds the row kind ("H", "Y"
' or "N") and column 21 holds "#KEY$VALUE|" argument entries. Each routine logs Err.Description
' with its own name through msglog and returns without rethrowing.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Pairwise sort of rows 8 to the last counted row by the dotted index in column 11, compared
    ''' segment by segment as numbers rather than as text.
    ''' </summary>
    Private Sub SortBasedOnIndx()
        On Error GoTo ErrorHand
        Dim Indx1, Indx2 As String
        Dim Indx1LEN, Indx2LEN As Integer
        Dim i, j, k, m As Integer
        Dim Rowcnt As Integer
        Rowcnt = FindTotalRowInTB(MSFgTrialBal)
        For i = 8 To Rowcnt - 2
            For j = i + 1 To Rowcnt - 1
                Indx1 = MSFgTrialBal.TextMatrix(i, 11)
                Indx2 = MSFgTrialBal.TextMatrix(j, 11)
                ' Strips equal leading segments while both indexes still contain a dot. For
                ' example, "2.10" against "2.9" becomes "10" against "9", so 10 > 9 and row j
                ' moves above row i; a text compare would order them the other way.
                Do While (InStr(1, Indx1, ".") <> 0 And InStr(1, Indx2, ".") <> 0)
                    Indx1LEN = InStr(1, Indx1, ".") - 1
                    Indx2LEN = InStr(1, Indx2, ".") - 1
                    ' A leading dot gives a length of 0, so the whole remaining string is taken as
                    ' the segment instead.
                    If Indx1LEN = 0 Then
                        Indx1LEN = Len(Indx1)
                    End If
                    If Indx2LEN = 0 Then
                        Indx2LEN = Len(Indx2)
                    End If
                    If Val(Mid(Indx1, 1, Indx1LEN)) = Val(Mid(Indx2, 1, Indx2LEN)) Then
                        Indx1 = Mid(Indx1, InStr(Indx1, ".") + 1)
                        Indx2 = Mid(Indx2, InStr(Indx2, ".") + 1)
                    Else
                        Exit Do
                    End If
                Loop
                ' If the loop stopped on differing segments, the remainders still hold dots and
                ' compare as decimals: "3.1" against "2.5" gives 3.1 > 2.5.
                If Val(Indx1) > Val(Indx2) Then
                    MSFgTrialBal.RowPosition(j) = i
                End If
            Next j
        Next i
        Exit Sub
ErrorHand:
        Call msglog(Err.Description & Space(10) & "SortBasedOnIndx")

    End Sub

    ''' <summary>
    ''' Returns True once an imported row matches a trial-balance row by name and kind. grpType and
    ''' LedgerAmt are outputs, and LedgerAmt is only set for ledgers.
    ''' </summary>
    Private Function MtchNameInTmplteGrd(ByRef MSFGXlGrd As AxwingridCAERPV1.Axwingrid, ByVal Rownum As Integer, ByRef grpType As String, ByRef LedgerAmt As Double, ByVal InitialTbrows As Integer) As Object
        On Error GoTo ErrHand
        Dim i, ChildRow As Integer
        Dim TmpIndx, NewIndx As String
        Dim TrTBClBal, TrTbOpBal As Double
        Dim pcTotBal As String
        Dim Arg1, Rowfind As Integer
        MtchNameInTmplteGrd = False
        grpType = "Y"
        ' A blank kind column means the kind is inferred: the row is a group ("Y") if
        ' getChildRowInXlGrd finds a child row for its name, otherwise it is a ledger ("N").
        If MSFGXlGrd.TextMatrix(Rownum, 5) = "" Then
            ChildRow = getChildRowInXlGrd(MSFGXlGrd, UCase(Trim(MSFGXlGrd.TextMatrix(Rownum, 0))))
            If ChildRow = -1 Then
                grpType = "N"
            End If
        Else
            If MSFGXlGrd.TextMatrix(Rownum, 5) = "N" Then
                grpType = "N"
            End If
        End If

        If grpType = "N" Then
            ' Commas are stripped before Val, and both balances are rounded to 2 decimals, so
            ' "1,250.456" becomes 1250.46. The ledger amount is closing minus opening.
            TrTBClBal = Val(Replace(MSFGXlGrd.TextMatrix(Rownum, 2), ",", ""))
            TrTbOpBal = Val(Replace(MSFGXlGrd.TextMatrix(Rownum, 1), ",", ""))
            ConvertDoubleAmt(TrTBClBal)
            ConvertDoubleAmt(TrTbOpBal)
            LedgerAmt = TrTBClBal - TrTbOpBal
        End If
        For Rowfind = 8 To InitialTbrows
            ' A match needs the same trimmed, case-insensitive name in column 4 and the same kind
            ' in column 18. Only rows up to InitialTbrows are searched, so rows added during this
            ' import are skipped.
            If UCase(Trim(MSFgTrialBal.TextMatrix(Rowfind, 4))) = UCase(Trim(MSFGXlGrd.TextMatrix(Rownum, 0))) And MSFgTrialBal.TextMatrix(Rowfind, 18) = grpType Then
                MtchNameInTmplteGrd = True
                ' Marks the imported row as matched and clears its column 7.
                MSFGXlGrd.TextMatrix(Rownum, 6) = 1
                MSFGXlGrd.TextMatrix(Rownum, 7) = ""

                If grpType = "Y" Then
                    TmpIndx = MSFgTrialBal.TextMatrix(Rowfind, 11)
                    ' Gets the next free child index under the matched group's index. Its last
                    ' segment becomes the number passed to AddRowInTb, so "3.2.5" gives 5.
                    NewIndx = GetNewIndex(MSFgTrialBal, TmpIndx & ".", 11, 8, InitialTbrows)
                    Arg1 = CShort(Mid(NewIndx, InStrRev(NewIndx, ".") + 1))
                    Call AddRowInTb(msfgMyTemp, UCase(Trim(MSFGXlGrd.TextMatrix(Rownum, 0))), TmpIndx, Arg1, ChildRow, InitialTbrows)
                ElseIf grpType = "N" Then
                    ' A positive net goes into column 9 and a negative one goes into column 8 as
                    ' its absolute value, so -500 writes 500. A zero net leaves both columns as
                    ' they were.
                    If LedgerAmt > 0 Then
                        MSFgTrialBal.TextMatrix(Rowfind, 9) = LedgerAmt
                    ElseIf LedgerAmt < 0 Then
                        MSFgTrialBal.TextMatrix(Rowfind, 8) = Math.Abs(Val(CStr(LedgerAmt)))
                    End If
                    Call filling_msfgroundoff(MSFgTrialBal.TextMatrix(Rowfind, 8), MSFgTrialBal.TextMatrix(Rowfind, 9), MSFgTrialBal.TextMatrix(Rowfind, 11), True, False)
                End If
                Exit For     '**** EXISTING GROUP FOUND: NOT NEED TO SEARCH IN REST OF GRID
            End If
        Next

        Exit Function
ErrHand:
        Call msglog(Err.Description & Space(10) & "MtchNameInTmplteGrd")
    End Function
    ''' <summary>
    ''' Adds a new row named headername as the next child under HeaderIndx. It numbers the row the
    ''' same way as a matched group, but passes 0 as the child row.
    ''' </summary>
    Private Sub ImportRowUnderHeader(ByRef headername As String, ByRef HeaderIndx As String, ByRef InitialTbrows As Integer)
        On Error GoTo ErrorHand
        Dim NewIndx, Tag As String
        Dim TagValue As Integer
        NewIndx = GetNewIndex(MSFgTrialBal, HeaderIndx & ".", 11, 8, InitialTbrows)
        Tag = Mid(NewIndx, InStrRev(NewIndx, ".") + 1)
        TagValue = CShort(Tag)
        Call AddRowInTb(msfgMyTemp, UCase(Trim(headername)), HeaderIndx, TagValue, 0, InitialTbrows)

        Exit Sub
ErrorHand:
        Call msglog(Err.Description & Space(10) & "ImportRowUnderHeader")
    End Sub
    ''' <summary>
    ''' Rounds in place to 2 decimals, with halves going upward: 12.345 gives 1234.5 + 0.5 = 1235,
    ''' which becomes 12.35. Because Int floors, -1.235 gives -1.23.
    ''' </summary>
    Private Sub ConvertDoubleAmt(ByRef Amount As Double)
        On Error GoTo ErrHand
        Amount = Amount * 100

        Amount = VB.Int(Amount + 0.5)
        Amount = Amount / 100

        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "ConvertDoubleAmt")

    End Sub

    ''' <summary>
    ''' Checks that the form-level ShiftRow still points at a row whose column 11 index equals
    ''' ShiftIndex. When the row is out of range or the index no longer matches, ShiftRow is reset
    ''' to 0.
    ''' </summary>
    Private Function ShiftRowValid() As Boolean
        On Error GoTo ErrHand
        ShiftRowValid = True

        ' For an Integer, comparing with Nothing compares with 0, so a ShiftRow of 0 counts as "no
        ' row" and returns False.
        If ShiftRow <> Nothing Then
            If ShiftRow < MSFgTrialBal.Rows Then
                If ShiftIndex <> MSFgTrialBal.TextMatrix(ShiftRow, 11) Then
                    ShiftRow = 0
                    ShiftRowValid = False
                End If
            Else
                ShiftRowValid = False
                ShiftRow = 0
            End If
        Else
            ShiftRowValid = False
        End If

        Exit Function
ErrHand:
        Call msglog(Err.Description & Space(10) & "ShiftRowValid")
    End Function
    Private Sub hide_DifferenceInTrialBalance_row(ByRef msfg As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim j As Integer

        ' Scans bottom-up and stops at the first hit, so only the lowest row named "DIFFERENCE IN
        ' TRIAL BALANCE" with index "9.4" is hidden.
        For j = msfg.Rows - 1 To 8 Step -1
            If UCase(Trim(msfg.TextMatrix(j, 4))) = "DIFFERENCE IN TRIAL BALANCE" And Trim(msfg.TextMatrix(j, 11)) = "9.4" Then
                Call HideRow(msfg, j)
                Exit For
            End If
        Next
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "hide_DifferenceInTrialBalance_row")

    End Sub
    Private Sub splitSubLedgers()
        '*************************************************************************************************************
        '*  DESCRIPTION          : TO SPLIT SUBLEDGERS HAVING BOTH OUTFLOW AND INFLOW IN TO 2 LEDGERS
        'EX.BANK.PNB - 10,000 10,00000
        '   BANK.PNB - TAKE 1 LEDGER WITH CR EFFECT BT 10,00000 AND 1 LD WITH DR EFFECT BT 10,000
        '*************************************************************************************************************
        On Error GoTo ErrHandler
        Dim OrgnlAmtCR, OrgnlAmtDR, DrSubAmt, CrSubAmt, DrIntAmt, CrIntAmt, CrSubledNm As String
        Dim DrSubledNm, ChngIncr, OrgnlIntAmtCr, OrgnlIntAmtDr, OrgnlLdName, IntAmtCrwithPrnths As String
        Dim DrSubledmask, CrSubledmask As String
        Dim IntCasCodCr, IntCasCodDr, OrgnlLdMask, GrpNature As String
        Dim SubLedgerIndx, DrSubledIndx, CrSubledIndx As String
        Dim r As Integer
        ' Runs bottom-up, so a row inserted below r does not shift the rows still waiting to be
        ' checked above it.
        For r = MSFgTrialBal.Rows - 1 To 8 Step -1
            DrIntAmt = Trim(MSFgTrialBal.TextMatrix(r, 9))
            CrIntAmt = Trim(MSFgTrialBal.TextMatrix(r, 8))
            ' Only ledgers (kind "N") that have a nonzero value in both column 8 and column 9 are
            ' split.
            If Val(DrIntAmt) <> 0 And Val(CrIntAmt) <> 0 And MSFgTrialBal.TextMatrix(r, 18) = "N" Then
                OrgnlLdName = MSFgTrialBal.TextMatrix(r, 4)
                OrgnlLdMask = Trim(MSFgTrialBal.TextMatrix(r, 2))
                IntCasCodCr = Trim(MSFgTrialBal.TextMatrix(r, 1))
                GrpNature = getGrpNature(MSFgTrialBal.TextMatrix(r, 11))
                ' For nature "A" or "E", the original row keeps its column 8 amount and its column
                ' 1 value, and the new "(Cr)" row takes the column 9 amount and the column 2
                ' value. For other natures, the original row keeps column 9 and column 2, and the
                ' new "(Dr)" row takes column 8 and column 1.
                If GrpNature = "A" Or GrpNature = "E" Then
                    OrgnlAmtCR = ""
                    ChngIncr = " (Cr)"
                    DrSubAmt = CrIntAmt
                    CrSubAmt = ""
                    OrgnlIntAmtCr = ""
                    OrgnlIntAmtDr = DrIntAmt
                    DrSubledNm = IntCasCodCr
                    DrSubledmask = ""
                    CrSubledmask = ""
                    CrSubledNm = OrgnlLdMask
                Else
                    OrgnlAmtCR = ""
                    ChngIncr = " (Dr)"
                    DrSubAmt = ""
                    CrSubAmt = DrIntAmt
                    OrgnlIntAmtCr = CrIntAmt
                    OrgnlIntAmtDr = ""
                    DrSubledNm = ""
                    DrSubledmask = OrgnlLdMask
                    CrSubledmask = IntCasCodCr
                    CrSubledNm = ""
                End If
                MSFgTrialBal.TextMatrix(r, 4) = OrgnlLdName & OrgnlAmtCR
                MSFgTrialBal.TextMatrix(r, 8) = DrSubAmt
                MSFgTrialBal.TextMatrix(r, 9) = CrSubAmt
                MSFgTrialBal.TextMatrix(r, 1) = DrSubledNm
                MSFgTrialBal.TextMatrix(r, 2) = DrSubledmask

                ' The nature is recomputed for both halves after their amounts change.
                Call find_nature(MSFgTrialBal.TextMatrix(r, 20), r, MSFgTrialBal)
                MSFgTrialBal.Row = r
                Call ToInsertLedger(MSFgTrialBal, False)
                ' The second ledger is filled on the row directly below r, after the insert.
                MSFgTrialBal.Row = MSFgTrialBal.Row + 1
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 4) = OrgnlLdName & ChngIncr
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 8) = OrgnlIntAmtCr
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 9) = OrgnlIntAmtDr
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 1) = CrSubledmask
                MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 2) = CrSubledNm

                Call find_nature(MSFgTrialBal.TextMatrix(MSFgTrialBal.Row, 20), MSFgTrialBal.Row, MSFgTrialBal)

                ' Tags the new half as a blank-group ledger in column 21. AddOrUnHideBlnkLed reads
                ' that tag to avoid inserting another blank ledger there.
                Call AddToArgCol("BLNKGRPLDGR", "", MSFgTrialBal, MSFgTrialBal.Row, 21, True)
            End If
        Next r

        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "splitSubLedgers")
    End Sub

    Private Sub AddOrUnHideBlnkLed()
        On Error GoTo ErrHand
        Dim i As Integer
        Dim PreHdCode As String
        Dim tmpVal As String

        ' Runs only while the menu item carries the insert-blank-ledger caption.
        If mnuTbEditArray(menu_index(mnuTbEditArray, "AUTOINSRTBLNKLDGR")).Text = InsertBlnkLedg_Cap Then
            i = 8
            PreHdCode = ""
            ' PreHdCode holds the index of the last header ("H") row seen. When a row's first
            ' index character differs from it, that header's section has ended at row i-1. Rows is
            ' re-read on each pass, so inserted rows are scanned too.
            Do While i < MSFgTrialBal.Rows - 1
                If PreHdCode <> "" Then
                    If Mid(Trim(MSFgTrialBal.TextMatrix(i, 11)), 1, 1) <> PreHdCode Then
                        ' The dot count here is the length difference after removing dots. Exactly
                        ' one dot means row i-1 is a ledger directly under the header; it is
                        ' reused only if it already carries the BLNKGRPLDGR tag.
                        If MSFgTrialBal.TextMatrix(i - 1, 18) = "N" And Len(MSFgTrialBal.TextMatrix(i - 1, 11)) - Len(Replace(MSFgTrialBal.TextMatrix(i - 1, 11), ".", "")) = 1 Then
                            tmpVal = "BLNKGRPLDGR"
                            If getArgColVal(tmpVal, MSFgTrialBal.TextMatrix(i - 1, 21)) <> "YES" Then
                                Call InsertLedger(MSFgTrialBal, i - 1, PreHdCode & ".", False)
                            Else
                                tmpVal = "Hide"
                                If UCase(Trim(getArgColVal(tmpVal, MSFgTrialBal.TextMatrix(i - 1, 21)))) = "YES" Then
                                    ' Unhides the tagged blank ledger by removing its "#HIDE$YES|"
                                    ' entry, rather than inserting a duplicate.
                                    MSFgTrialBal.TextMatrix(i - 1, 21) = Replace(MSFgTrialBal.TextMatrix(i - 1, 21), "#HIDE$YES|", "")
                                End If
                            End If
                        Else
                            Call InsertLedger(MSFgTrialBal, i - 1, PreHdCode & ".", False)
                        End If
                        ' Clearing the code means each header section is closed off at most once.
                        PreHdCode = "" ' set to blank for no duplication
                    End If
                End If
                If MSFgTrialBal.TextMatrix(i, 18) = "H" Then
                    PreHdCode = MSFgTrialBal.TextMatrix(i, 11)
                End If
                i = i + 1
            Loop
        End If

        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "AddOrUnHideBlnkLed")
    End Sub
    ''' <summary>
    ''' Copies argument entries for iRow from row SavedRow of the main grid. NARRTEXT and NARROPT
    ''' are appended as "#KEY$VALUE|" whenever they are present in the source.
    ''' </summary>
    Private Sub RestoreArgColFromGrdTrialBalMain(ByRef SavedRow As Integer, ByRef iRow As Integer)
        '*************************************************************************************************************
        '*  DESCRIPTION          : TO RESTORE THE CURRENT ARG COL OF A NEW ROW BASED ON THE VALUES IN GRDTRBALMAIN
        '*************************************************************************************************************
        On Error GoTo ErrHand
        Dim tmpval, ArgValWthSyntax, FormulaText As String
        Dim i As Integer

        tmpval = "NARRTEXT" '     CHECK FOR NARRATION
        ArgValWthSyntax = getArgColVal(tmpval, MDIItax.GrdTrBalMain.Item(0).TextMatrix(SavedRow, 21))
        If ArgValWthSyntax <> "" Then
            ArgValWthSyntax = "#NARRTEXT$" & ArgValWthSyntax & "|"
            MSFgTrialBal.TextMatrix(iRow, 21) = MSFgTrialBal.TextMatrix(iRow, 21) + ArgValWthSyntax
        End If
        tmpval = "NARROPT"
        ArgValWthSyntax = getArgColVal(tmpval, MDIItax.GrdTrBalMain.Item(0).TextMatrix(SavedRow, 21))
        If ArgValWthSyntax <> "" Then
            ArgValWthSyntax = "#NARROPT$" & ArgValWthSyntax & "|"
            MSFgTrialBal.TextMatrix(iRow, 21) = MSFgTrialBal.TextMatrix(iRow, 21) + ArgValWthSyntax
        End If
        ' A custom schedule entry is preferred; SCHCUSTNOPRINT is used only when the source has no
        ' CUSTSCH value.
        tmpval = CUSTSCH
        ArgValWthSyntax = getArgColVal(tmpval, MDIItax.GrdTrBalMain.Item(0).TextMatrix(SavedRow, 21))
        If ArgValWthSyntax <> "" Then
            ArgValWthSyntax = "#CUSTSCH$" & ArgValWthSyntax & "|"
        Else
            tmpval = SCHCUSTNOPRINT
            ArgValWthSyntax = getArgColVal(tmpval, MDIItax.GrdTrBalMain.Item(0).TextMatrix(SavedRow, 21))
            If ArgValWthSyntax <> "" Then
                ArgValWthSyntax = "#SCHCUSTNOPRINT$" & ArgValWthSyntax & "|"
            End If
        End If
        ' Before appending, any existing CUSTSCH and SCHCUSTNOPRINT entries are removed from the
        ' target, matched case-insensitively, so the row ends with a single schedule entry taken
        ' from the source.
        If ArgValWthSyntax <> "" Then
            tmpval = CUSTSCH
            FormulaText = getArgColVal(tmpval, MSFgTrialBal.TextMatrix(iRow, 21))
            If FormulaText <> "" Then
                FormulaText = "#CUSTSCH$" & FormulaText & "|"
                MSFgTrialBal.TextMatrix(iRow, 21) = Replace(MSFgTrialBal.TextMatrix(iRow, 21), FormulaText, "", , , CompareMethod.Text)
            End If
            tmpval = SCHCUSTNOPRINT
            FormulaText = getArgColVal(tmpval, MSFgTrialBal.TextMatrix(iRow, 21))
            If FormulaText <> "" Then
                FormulaText = "#SCHCUSTNOPRINT$" & FormulaText & "|"
                MSFgTrialBal.TextMatrix(iRow, 21) = Replace(MSFgTrialBal.TextMatrix(iRow, 21), FormulaText, "", , , CompareMethod.Text)
            End If
            MSFgTrialBal.TextMatrix(iRow, 21) = MSFgTrialBal.TextMatrix(iRow, 21) + ArgValWthSyntax
        End If
        ' Column 22 is copied only into a blank target from a non-blank source, and the resource
        ' name is then reloaded for that row.
        If Trim(MSFgTrialBal.TextMatrix(iRow, 22)) = "" Then
            If Trim(MDIItax.GrdTrBalMain.Item(0).TextMatrix(SavedRow, 22)) <> "" Then
                MSFgTrialBal.TextMatrix(iRow, 22) = Trim(MDIItax.GrdTrBalMain.Item(0).TextMatrix(SavedRow, 22))
                Call LoadResNameFromNum(iRow)
            End If
        End If
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "RestoreArgColFromGrdTrialBalMain")
    End Sub
End Class
