Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
    ' variable to store BS and PL heading from registry
    ' variable to store whether user wants to view prev year amount or not
    Private Function BS_preparation(ByRef Sch_num As Integer, ByRef NegAmount As Boolean) As Boolean
        On Error GoTo L0
        Dim trownum As Integer 'rowno to which TB value shall get assigned
        Dim BSFSFileAddr As String 'above name will save by addinf foldr name conf request name
        Dim t_search As String 'variable to store desc of rows to be searched
        Dim t_col As Integer 'variable to store description col no according to requirement.
        Dim ttlamount As String 'variable to store total of the items if agg or value id given
        Dim LastRowTotalBSDetails As String
        Dim section_wise_total_start_row As Integer 'varibale to store start row number of every part of BS like assets ,liability
        Dim section_wise_total_end_row As Integer 'variable to store last row number of every part of BS like assets,liability
        Dim rowDescNum, Colwid, Headernum, SRow, tol_wid, header_col, i, NetCurYrTot, NetPrevYrTot, blankcolno, BsHeadCndColNum As Integer
        Dim Form1, FormNm As String
        Dim Formls, Formlprev, bs_heading, temp_string, HeadAmt, strAuto As String
        Dim NetCurYrAmount, NetPrevYrAmount As Double
        Dim flag1, blnDomestic As Boolean
        Dim BlankCol As Integer
        Dim DesColmn, tacc As Integer
        Dim PrevTotalR2, PrevTotalR1, CurTotalR1, CurTotalR2 As Double
        Dim CellPictAlign As Integer
        Dim DrSectionStarted As Boolean


        BS_preparation = False
        flag1 = False

        LastRowTotalBSDetails = "" 'added on 31 aug 2009 to avoid error
        Form1 = ""
        HeadAmt = ""

        t_search = ""
        trownum = 0

        SRow = 0
        tol_wid = 0
        BSFSFileAddr = ""
        temp_string = ""
        ttlamount = ""
        FormNm = ""
        i = 0
        strAuto = ""
        section_wise_total_start_row = 0
        section_wise_total_end_row = 0
        bs_heading = ""

        Dim TempSchNum As Integer
        ' Sch_num is ByRef, so the caller always gets 0 back; only the saved copy in TempSchNum is
        ' passed on to BS_search_TB.
        TempSchNum = Sch_num
        Sch_num = 0
        'In case there is change in profit treatment in BS ,then PL file needs to be recreated
        flag1 = PLBalanceTreatmentInBS()
        ' When PLBalanceTreatmentInBS returns False, the function returns False before touching
        ' the grid.
        If flag1 = False Then
            'Profit is crated in BS
            BS_preparation = False ' it will mean that balancnce of TB need not be passed to BS
            Exit Function
        End If
        UpdateTreeView(MSFgTrialBalAdj, 8, 0, False)
        blnDomestic = IsTBvertical()

        'auto BS is made in case of domestic company with either balance as provision (in coloumn 2 )or provision and current portion with
        'both balance and provision as up to 27 march of current year ,90 claues is there ,more than 2 main cols
        If blnDomestic = True Then
            MsfgBS.set_ColAlignment(BSDespCol1, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)
            MsfgBS.set_ColAlignment(BSDespCol1, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)
            ' headernum and Headernum are the same variable, because VB names ignore case.
            ' getrownum returns -1 when the "Header" text is not found in column 0.
            headernum = getrownum("Header", 0, MsfgBS, 1)
            Colwid = getrownum("Colwidth", 0, MsfgBS, 1)
            blankcolno = headernum + 2
            ' pointing to extra col for BS heading 
            MsfgBS.Row = headernum
            MsfgBS.Col = BSAmtCol1
            MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            MsfgBS.Col = BSMainamtCol1
            MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            set_col_width(MsfgBS, headernum, Colwid)

            rowDescNum = getrownum("rowDesc", 0, MsfgBS, 1)
            SRow = headernum + 1
            BsHeadCndColNum = getcolnum("Formula", MsfgBS, rowDescNum, "", False)

            ' Rows added inside the loop go to the end of the grid, below headernum, so the loop
            ' range over the template rows is not shifted.
            For i = rowDescNum + 1 To headernum - 1
                'if a header row is encountered change header column no (header col no is col no , where check for note, Cr ,Dr are kept)
                If MsfgBS.get_TextMatrix(i, 2) = "Cr" Then
                    header_col = BSDespCol1
                ElseIf MsfgBS.get_TextMatrix(i, 2) = "Dr" Then
                    header_col = BSDespCol1
                End If
                'Report will be displaying details in the same form in which it is displayed in Trial balance, variable returned indicates -
                'till which row search string result is to be found
                If Trim(MsfgBS.get_TextMatrix(i, 5)) = "H" Then
                    'if search encounters header in TB then add header in BS also
                    'add item in Bs meanwhile
                    MsfgBS.FillStyle = wingridCAERPV1.FlexFillStyleConstants.flexFillRepeat
                    MsfgBS.AddItem("")
                    MsfgBS.set_TextMatrix(MsfgBS.Rows - 1, header_col, MsfgBS.get_TextMatrix(i, 1)) 'footing it extracted

                    MsfgBS.Row = MsfgBS.Rows - 1
                    MsfgBS.Col = 0
                    MsfgBS.RowSel = MsfgBS.Rows - 1
                    MsfgBS.ColSel = MsfgBS.Cols - 1

                    MsfgBS.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)
                    MsfgBS.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                    MsfgBS.CellFontBold = True

                Else
                    ' An empty formula cell means a detail row. A non-empty cell means a section
                    ' total row built from the formula.
                    If Trim(MsfgBS.get_TextMatrix(i, BsHeadCndColNum)) = "" Then
                        'result of sum function is put to find result case only this is done as through col name total formula comes ,else there can be 
                        'other formula too which gives total but we need a named column only
                        'getting argument of the footing - purpose is to find what is total column in case of formula used first is total of column1 using formula in 2nd
                        t_search = Trim(MsfgBS.get_TextMatrix(i, 1)) ' extracting columns which have a head which can be added like 'changes in inventory'
                        temp_string = MsfgBS.get_TextMatrix(i, getcolnum("Arguments", MsfgBS, rowDescNum, "", False)) 'temp string will store arguments of the row
                        BS_search_TB(TempSchNum, t_search, header_col, MsfgBS.get_TextMatrix(i, 2), headernum, NegAmount)
                        ' The template row stays in the grid but gets height 0, so it is hidden
                        ' from view.
                        MsfgBS.set_RowHeight(i, 0)  'hidng row already covered while printing head

                        If MsfgBS.get_TextMatrix(i, 2) = "Cr" Then
                            ' SRow is headernum + 1, so the Cr section starts two rows below the
                            ' header row. With the header at row 10, the Cr section starts at row
                            ' 12. The end is whatever row was last appended by BS_search_TB.
                            section_wise_total_start_row = SRow + 1
                            DrSectionStarted = False
                            'as all balances which are displayed in B/s are filled in same grid
                            section_wise_total_end_row = MsfgBS.Rows - 1
                        ElseIf MsfgBS.get_TextMatrix(i, 2) = "Dr" Then
                            ' Skips one row past the Cr section's last row. If Cr rows run 12 to
                            ' 20, the Dr section is taken to start at row 22.
                            If Not DrSectionStarted Then
                                section_wise_total_start_row = section_wise_total_end_row + 2
                                DrSectionStarted = True
                            End If
                            section_wise_total_end_row = MsfgBS.Rows - 1
                        End If

                    Else
                        'All type of footings if added as exlicit ,like never give formula tot,toin e.t.c ,1kl 1kl signs then this code will work
                        LastRowTotalBSDetails = "0" 'uptil current sch ,there is no cr amount
                        Formls = "0" 'uptil current sch ,there is no dr amount
                        BS_total(section_wise_total_start_row, section_wise_total_end_row, LastRowTotalBSDetails, Formls)
                        DrSectionStarted = False

                        'In case there is a total(total if reqd , is created by user by formulas) call to function which does arithmatic operations on cells
                        'For CreditTotal In case there is a total call to function which does arithmatic operations on cells

                        Formlprev = Mid(Trim(MsfgBS.get_TextMatrix(i, BsHeadCndColNum)), 1, InStr(1, Trim(MsfgBS.get_TextMatrix(i, BsHeadCndColNum)), "\") - 1)
                        FormNm = Mid(Trim(MsfgBS.get_TextMatrix(i, BsHeadCndColNum)), InStr(1, Trim(MsfgBS.get_TextMatrix(i, BsHeadCndColNum)), "\") + 1) 'formnm will denote which total is to be added if user 
                        'has given formula like tot1+1[sumtotal] like that kind pf formula

                        Formlprev = Replace(Formlprev, "TOT()", LastRowTotalBSDetails)
                        Formlprev = Replace(Formlprev, "TOTN()", -Val(LastRowTotalBSDetails)) 'function named TOTN returs -total (total into -1 )

                        'only when a formula comes pf TOT then actual total amount is found out
                        If InStr(1, Formlprev, "[") Then ' formula comes as 1tot+1[sumtot]
                            Formlprev = get_result_from_formula(MsfgPL, Formlprev)
                        End If

                        FormNm = Replace(FormNm, "TOT()", Formls) 'formNm has total of dr side of that sch
                        FormNm = Replace(FormNm, "TOTN()", -1 * Formls)

                        If InStr(1, FormNm, "[") Then '[ denotes formula has two reference ,eg 1(col no)tot+1(row no)[sumtot] [agg tot] 
                            FormNm = get_result_from_formula(MsfgPL, FormNm)
                        End If

                        'in case of 5(b) and (d) are agg together and 6(b) and (d) are also agg together

                        'additing of value of argument both cr and dr is done here
                        MsfgBS.AddItem("")
                        MsfgBS.set_TextMatrix(MsfgBS.Rows - 1, BSMainamtCol1, Formlprev)
                        ' "*T" in the TB index column marks this as a total row.
                        MsfgBS.set_TextMatrix(MsfgBS.Rows - 1, BSTBIndexCol1, "*T")
                        MsfgBS.set_TextMatrix(MsfgBS.Rows - 1, BSPrevAmtCol1, FormNm)
                        'Above BSTbIndex col remains hidden user can see as in TB total button comes ,the user can from TB can get a linkage that it will match with BS as from B/s
                        MsfgBS.Col = BSMainamtCol1
                        MsfgBS.Row = MsfgBS.Rows - 1
                        MsfgBS.CellFontBold = True
                        MsfgBS.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                        MsfgBS.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                        ' The underline picture is drawn on the total cell and on the cell
                        ' directly above it.
                        MsfgBS.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                        MsfgBS.Row = MsfgBS.Rows - 2
                        MsfgBS.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                        MsfgBS.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)

                        ' Appends total tags to the argument cell. With BSMainamtCol1 = 5, this
                        ' adds "#TOTAL$END|#TOTALCOLUMN$5|".
                        MsfgBS.set_TextMatrix(MsfgBS.Rows - 1, BSArgCol1, MsfgBS.get_TextMatrix(MsfgBS.Rows - 1, BSArgCol1) & "#TOTAL$" & "END|" & "#TOTALCOLUMN$" & BSMainamtCol1 & "|")

                        Form1 = OptGrdPrevYrView
                        ' The option value is trimmed and compared case-insensitively with "YES".
                        If UCase(Trim(GetOptionsGridValue(Form1))) = "YES" Then
                            'To see what is BS Amoount value of index is to be taken,check from code of TB function making total and accordingly print
                            'after PL total of the current year coloumn to get profit balance which is then added for the total of Both amount show TB total of both columns
                            MsfgBS.Col = BSPrevAmtCol1
                            MsfgBS.Row = MsfgBS.Rows - 1
                            MsfgBS.CellFontBold = True
                            MsfgBS.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                            MsfgBS.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                            MsfgBS.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                            MsfgBS.Row = MsfgBS.Rows - 2
                            MsfgBS.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                            MsfgBS.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)
                        End If


                        MsfgBS.Row = MsfgBS.Rows - 1
                        MsfgBS.RowSel = MsfgBS.Rows - 1
                        MsfgBS.Col = 0
                        MsfgBS.ColSel = MsfgBS.Cols - 1

                        MsfgBS.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)
                        MsfgBS.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)

                    End If
                End If
            Next i

            'moving row of fixed assets schedule to correct place
            shiftFixedAssetSch()

        Else
            'here type checking is uncessary as if not domestic then the code which is skipped due to 90 clause ,is different amount coloumns
            'so if it goes on adding any branch like colum 3 or 4 it will not be printed in BS,PL and Schedules
            MsfgBS.set_ColAlignment(BSDespCol1, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)
            MsfgBS.set_ColAlignment(BSDespCol2, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)

            rowDescNum = getrownum("rowDesc", 0, MsfgBS, 1)
            Headernum = getrownum("header", 0, MsfgBS, 1) 'headernum = Rowof  header
            Colwid = getrownum("Colwidth", 0, MsfgBS, 1)

            MsfgBS.Row = Headernum
            MsfgBS.Col = BSAmtCol1 'trial balance of curr yr=4

            MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            MsfgBS.Col = BSAmtCol2
            MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            MsfgBS.Col = BSMainamtCol1
            MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
            MsfgBS.Col = BSMainamtCol2
            MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter

            blankcolno = Headernum + 2
            set_col_width(MsfgBS, Headernum, Colwid)

            For i = rowDescNum + 1 To Headernum - 1
                'if a header row is encountered change header column no (header col no is col no , where check for note, Cr ,Dr are kept)
                If MsfgBS.get_TextMatrix(i, 2) = "Cr" Then
                    header_col = BSDespCol1
                ElseIf MsfgBS.get_TextMatrix(i, 2) = "Dr" Then
                    ' In the two-sided layout, Cr items go to the left description column and Dr
                    ' items go to the right one.
                    header_col = BSDespCol2
                End If
                'Report will be displaying details in the same form in which it is displayed in Trial balance, variable returned indicates -
                'till which row search string result is to be found
                t_search = Trim(MsfgBS.get_TextMatrix(i, 1))

                'passing the main research string and blank row , which will hel submodule store its index in the array tb_index() and its description in
                'the array tb_index()
                'headernum is rownumber where header is 

                BS_search_TB(TempSchNum, t_search, header_col, MsfgBS.get_TextMatrix(i, 2), Headernum, NegAmount)
                MsfgBS.set_RowHeight(i, 0)  'hidng row already covered while printing head
            Next i

            'Here verticle total is totalled of both coloumns with both prevous and current year heads for arguments
            'Showing total of balance in 2nd column in case of non domestic company ,as loss carried forward by a company cannot be transferred
            'to partner capital
            If MsfgBS.Rows - 1 > Headernum + 2 Then 'in case of ESI co ,grid shall get blank as there is no data
                For i = Headernum + 2 To MsfgBS.Rows - 1
                    ' Main-column sums ignore the LESS flag, while the previous-amount columns
                    ' subtract rows whose argument has LESS = YES. Val turns blank or text cells
                    ' into 0, so heading rows add nothing.
                    NetCurYrAmount = NetCurYrAmount + Val(MsfgBS.get_TextMatrix(i, BSMainamtCol1))
                    NetPrevYrAmount = NetPrevYrAmount + Val(MsfgBS.get_TextMatrix(i, BSMainamtCol2))
                    If UCase(Trim(getArgColVal("LESS", MsfgBS.get_TextMatrix(i, BSArgCol1)))) = "YES" Then ' if declared as less
                        CurTotalR1 = CurTotalR1 - Val(MsfgBS.get_TextMatrix(i, BSPrevAmtCol1))
                    Else
                        CurTotalR1 = CurTotalR1 + Val(MsfgBS.get_TextMatrix(i, BSPrevAmtCol1))
                    End If

                    If UCase(Trim(getArgColVal("LESS", MsfgBS.get_TextMatrix(i, BSArgCol2)))) = "YES" Then
                        CurTotalR2 = CurTotalR2 - Val(MsfgBS.get_TextMatrix(i, BSPrevAmtCol2))
                    Else
                        CurTotalR2 = CurTotalR2 + Val(MsfgBS.get_TextMatrix(i, BSPrevAmtCol2))
                    End If
                Next

                MsfgBS.AddItem("")
                ' Accumulated Double values are written to the grid as text.
                MsfgBS.set_TextMatrix(MsfgBS.Rows - 1, BSMainamtCol1, NetCurYrAmount)
                MsfgBS.set_TextMatrix(MsfgBS.Rows - 1, BSMainamtCol2, NetPrevYrAmount)
                MsfgBS.set_TextMatrix(MsfgBS.Rows - 1, BSPrevAmtCol1, CurTotalR1)
                MsfgBS.set_TextMatrix(MsfgBS.Rows - 1, BSPrevAmtCol2, CurTotalR2)
                MsfgBS.set_TextMatrix(MsfgBS.Rows - 1, BSArgCol1, MsfgBS.get_TextMatrix(MsfgBS.Rows - 1, BSArgCol1) & "#TOTAL$" & "END|" & "#TOTALCOLUMN$" & BSMainamtCol1 & "|")
                MsfgBS.set_TextMatrix(MsfgBS.Rows - 1, BSArgCol2, MsfgBS.get_TextMatrix(MsfgBS.Rows - 1, BSArgCol2) & "#TOTAL$" & "END|" & "#TOTALCOLUMN$" & BSMainamtCol2 & "|")

                MsfgBS.Row = MsfgBS.Rows - 1
                MsfgBS.RowSel = MsfgBS.Rows - 1
                MsfgBS.Col = 0
                MsfgBS.ColSel = MsfgBS.Cols - 1

                MsfgBS.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HF0F0F0)
                MsfgBS.CellForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)

                MsfgBS.Col = BSMainamtCol1
                MsfgBS.CellFontBold = True
                MsfgBS.Col = BSMainamtCol2
                MsfgBS.CellFontBold = True
                MsfgBS.Col = BSPrevAmtCol1
                MsfgBS.CellFontBold = True
                MsfgBS.Col = BSPrevAmtCol2
                MsfgBS.CellFontBold = True

                MsfgBS.Col = BSMainamtCol1
                MsfgBS.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom

                MsfgBS.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)

                MsfgBS.Row = MsfgBS.Rows - 2
                MsfgBS.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom

                MsfgBS.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)

                MsfgBS.Row = MsfgBS.Rows - 1
                MsfgBS.Col = BSMainamtCol2
                MsfgBS.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom

                MsfgBS.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)

                MsfgBS.Row = MsfgBS.Rows - 2
                MsfgBS.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom

                MsfgBS.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)

                Form1 = OptGrdPrevYrView
                If UCase(Trim(GetOptionsGridValue(Form1))) = "YES" Then
                    'To see what is BS Amoount value of index is to be taken,check from code of TB function making total and accordingly print
                    'after PL total of the current year coloumn to get profit balance which is then added for the total of Both amount show TB total of both columns
                    MsfgBS.Col = BSPrevAmtCol1
                    MsfgBS.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                    MsfgBS.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)

                    MsfgBS.Row = MsfgBS.Rows - 2
                    MsfgBS.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                    MsfgBS.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)

                    MsfgBS.Row = MsfgBS.Rows - 1
                    MsfgBS.Col = BSPrevAmtCol2
                    MsfgBS.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                    MsfgBS.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)

                    MsfgBS.Row = MsfgBS.Rows - 2
                    MsfgBS.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexPicAlignLeftBottom
                    MsfgBS.CellPicture = WingridCellPicture(curdir1 & "\Icons\UndLine.BMP", 0, 0, 0, 0)

                    ' Both description columns are narrowed by 1.1 to make room for the
                    ' previous-year columns. A width of 3300 becomes 3000.
                    MsfgBS.set_ColWidth(BSDespCol1, MsfgBS.get_ColWidth(BSDespCol1) / 1.1)
                    MsfgBS.set_ColWidth(BSDespCol2, MsfgBS.get_ColWidth(BSDespCol2) / 1.1)
                End If
            End If

        End If

        'Show heading address of balance sheet and p/l
        bs_heading = ""

        bs_heading = GetOptionsGridValue(OptGrdBSHeading)

        ' An empty stored heading falls back to the fixed "Balance Sheet" text. The year part
        ' always comes from ay_First_part.
        If bs_heading = "" Then
            bs_heading = "Balance Sheet as at 31st March " & ay_First_part
        Else
            bs_heading = bs_heading & " as at 31st March " & ay_First_part
        End If

        'for adding customer name and address in 1st row
        'headernum is pointing row no where text has to be filled
        MsfgBS.AddItem("", Headernum)
        For i = 0 To MsfgBS.Cols - 1
            ' Every cell gets the same heading text so that set_MergeRow can join them into one
            ' cell.
            MsfgBS.set_TextMatrix(Headernum, i, getHeadingValue())

            If Trim(MsfgBS.get_TextMatrix(Headernum, i)) = "" Then
                MsfgBS.set_TextMatrix(Headernum, i, Space(1))
            End If

            MsfgBS.Row = Headernum
            MsfgBS.Col = i
            MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        Next
        MsfgBS.set_MergeRow(Headernum, True)
        MsfgBS.Row = Headernum
        MsfgBS.Col = 0
        MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        MsfgBS.set_RowHeight(Headernum, 400)

        'row for balance sheet heading
        Headernum = Headernum + 1
        MsfgBS.AddItem("", Headernum)
        For i = 0 To MsfgBS.Cols - 1
            MsfgBS.set_TextMatrix(Headernum, i, bs_heading)
            MsfgBS.Row = Headernum
            MsfgBS.Col = i
            MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        Next
        MsfgBS.set_MergeRow(Headernum, True)
        MsfgBS.Row = Headernum
        MsfgBS.Col = 0
        MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignCenterCenter
        MsfgBS.set_RowHeight(Headernum, 400)

        ' Headernum now points to the heading row, while blankcolno was computed from the header
        ' row position before the two insertions.
        SetAppearenceBsPL(MsfgBS, Headernum, "B/S", blankcolno, blnDomestic)

        If blnDomestic = True Then

            ' The scale-factor row is added only in the vertical layout, for a domestic company
            ' with ay_First_part of 2022 or later.
            If ay_First_part >= CDbl("2022") And UCase(select_status) = "DOMESTIC COMPANY" Then
                'adding a row for  scale facor , if the rules permits
                Headernum = Headernum + 1
                MsfgBS.AddItem("", Headernum)
                For i = 0 To MsfgBS.Cols - 1
                    MsfgBS.set_TextMatrix(Headernum, i, "(" & getScaleFactorString() & ")")
                    MsfgBS.Row = Headernum
                    MsfgBS.Col = i
                    MsfgBS.CellFontBold = True
                    MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                Next
                MsfgBS.set_MergeRow(Headernum, True)
                MsfgBS.Row = Headernum
                MsfgBS.Col = 0
                MsfgBS.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightCenter
                MsfgBS.set_RowHeight(Headernum, 400)

            End If
        End If

        MsfgBS.Row = Headernum
        ' Leaves the current cell at the last inserted top row, column 3.
        MsfgBS.Col = 3
        BS_preparation = True
        Exit Function
L0:
        ' The error is logged and the function returns False, the value set at the start.
        Call msglog(Err.Description & Space(10) & "BS_preparation", False, True)
    End Function
    ''' <summary>
    ''' Finds the row in col_num whose trimmed cell matches search_str, ignoring case. search_str
    ''' itself is not trimmed. With RepeatCount = 2, the second match is returned. Returns -1 when
    ''' there is no match or an error occurs.
    ''' </summary>
    Private Function getrownum(ByRef search_str As String, ByRef col_num As Integer, ByRef MsfgCurr As AxwingridCAERPV1.Axwingrid, Optional ByRef RepeatCount As Integer = 1) As Integer
        'this function seaches the given Search_String in the given Col_num of the given MsfgCurr and returns the rownum in which it is found
        ' suppose RepeatCount is given then the Search_String is searched for the RepeatCount no of time in the Col_num of the MsfgCurr and the rownum of the RepeatCount occurance is returned

        On Error GoTo L0
        Dim cnt As Integer, i As Integer
        Dim ErrReturnVal As Integer
        cnt = 0
        ErrReturnVal = -1

        For i = 0 To MsfgCurr.Rows - 1
            If UCase(Trim(MsfgCurr.get_TextMatrix(i, col_num))) = UCase(search_str) Then

                cnt = cnt + 1
                If cnt = RepeatCount Then
                    getrownum = i
                    Exit Function
                End If
            End If
        Next
        getrownum = ErrReturnVal
        Exit Function
L0:
        Call msglog(Err.Description & Space(10) & "getrownum", False, True)
        getrownum = ErrReturnVal
    End Function
End Class
