' Strips repeated head rows from the main grid msfg1 during version conversion. It works on two
' groups of rows, found by the head code in column 8: codes starting "3." (checkboxes 3, 4 and 5)
' and codes starting "5." (checkboxes 6 and 7). Each scan starts at row 20 and stops at the first
' "7." row. When a group's checkboxes are ticked, only later copies of the listed heads are
' removed. Before a business row is removed, its linked sub grid is exported to one shared Excel
' workbook through ExportToExcelForVC and ExportDataEntrySWToExcelNew. When no box in a group is
' ticked, every row of that group is removed. If anything was removed, formulas are reprocessed, a
' message id is chosen and the flags are logged.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction
    Public Sub Head_selectDeselect_versionconversion(ByRef VersionCon_FileSave As Byte) 'Version conv
        On Error GoTo ErrHand
        Dim flaghead As Boolean
        flaghead = False
        'version conv start
        Dim ReqHeads() As String
        Dim ReqHeadsCG() As String
        ' ReDim with upper bound 10 gives eleven slots, 0 through 10, one for each business head
        ' code below.
        ReDim ReqHeads(10)
        ReqHeads(0) = "3.00.00.00.00.00"
        ReqHeads(1) = "3.04.00.00.00.00"
        ReqHeads(2) = "3.04.05.00.00.00"
        ReqHeads(3) = "3.04.05.01.00.00"
        ReqHeads(4) = "3.04.05.02.01.00"
        ReqHeads(5) = "3.04.05.10.00.00"
        ReqHeads(6) = "3.09.00.00.01.00"
        ReqHeads(7) = "3.09.00.00.05.00"
        ReqHeads(8) = "3.07.00.00.01.00"
        ReqHeads(9) = "3.07.00.00.02.00"
        ReqHeads(10) = "3.07.00.00.03.00"

        ReDim ReqHeadsCG(2)
        ReqHeadsCG(0) = "5.00.00.00.00.00"
        ReqHeadsCG(1) = "5.00.00.50.00.00"
        ReqHeadsCG(2) = "5.09.00.00.01.00"

        Dim Buss_VCDone As Boolean
        Dim CG_VCDone As Boolean
        Dim CG_HeadSelectd As Boolean
        Dim MsgDoRevisedReturn As Boolean
        Dim BusSWExported As Boolean
        Dim index As Integer
        Dim k As Integer
        Dim headvalu As String
        Dim i As Integer
        Dim SwName As String
        Dim Num As Integer
        Dim VCtextmatxHeadvaluepos() As String
        Dim versioncon_rowno As Integer
        Dim versioncon_headvalue As String

        Dim Count1, YearNo As Integer
        Dim textmatxHeadvaluepos() As String

        Dim textmatxHeadvaluepos1 As String
        Dim TrdVC_headvalue As String
        Dim xlapp = Nothing
        Dim xlWB = Nothing
        'end

        TrdVC_headvalue = Trim(frmmain.msfg1.TextMatrix(1, 30))

        ' Slashes are added on both sides so "4.8.8" only matches as a whole slash-separated
        ' token: "4.8.1/4.8.8" becomes "/4.8.1/4.8.8/" and matches, while "4.8.88" does not.
        If InStr(1, "/" & TrdVC_headvalue & "/", "/4.8.8/") = 0 Then Exit Sub

        ' flaghead records that a business box is ticked, which picks selective removal here
        ' instead of removing the whole group below, and later feeds the message choice.
        If frmmain.ChkArray.Item(4).CheckState = CheckState.Checked Or frmmain.ChkArray.Item(3).CheckState = CheckState.Checked Or frmmain.ChkArray.Item(5).CheckState = CheckState.Checked Then
            flaghead = True

            For Count1 = LBound(ReqHeads) To UBound(ReqHeads)
                headvalu = ReqHeads(Count1)
                For index = 20 To frmmain.msfg1.Rows - 1
                    If Trim(frmmain.msfg1.TextMatrix(index, 8)) = headvalu Then
                        ' The scan starts one row after the first match, so the first occurrence
                        ' of the head is kept and only later copies are removed.
                        versioncon_rowno = index + 1
                        Do While versioncon_rowno <= frmmain.msfg1.Rows - 1
                            If Trim(frmmain.msfg1.TextMatrix(versioncon_rowno, 8)) = headvalu Then
                                Buss_VCDone = True
                                If InStr(1, Trim(frmmain.msfg1.TextMatrix(versioncon_rowno, 17)), "+") > 0 Then
                                    ' Takes the number after "+" in column 17: "Name+12" gives
                                    ' Val("12") = 12. Val stops at the first non-numeric
                                    ' character, and text with no digits gives 0.
                                    Num = CInt(Val(Mid$(Trim(frmmain.msfg1.TextMatrix(versioncon_rowno, 17)), InStr(1, Trim(frmmain.msfg1.TextMatrix(versioncon_rowno, 17)), "+") + 1)))
                                    ' The export must run before UNLOAD_SUBGRID, because it copies
                                    ' from MSFGsw(Num). BusSWExported is False on the first call,
                                    ' so the workbook is created then; later calls add sheets to
                                    ' it.
                                    Call ExportToExcelForVC(xlapp, xlWB, BusSWExported, Num, frmmain.msfg1.TextMatrix(versioncon_rowno, 17))
                                    BusSWExported = True
                                    Call UNLOAD_SUBGRID(Num) 'To Unload Sub Grid
                                    ' RemoveItem shifts the following rows up, so versioncon_rowno
                                    ' is not advanced after a removal; the next row now sits at
                                    ' the same index.
                                    frmmain.msfg1.RemoveItem(versioncon_rowno)
                                Else
                                    frmmain.msfg1.RemoveItem(versioncon_rowno)
                                End If
                            Else
                                ' Rows inside the "3." block that do not match are stepped over.
                                ' The first row outside the block ends the search for this head.
                                If Trim(Mid(Trim(frmmain.msfg1.TextMatrix(versioncon_rowno, 8)), 1, 2)) = "3." Then
                                    versioncon_rowno = versioncon_rowno + 1
                                Else
                                    Exit Do
                                End If
                            End If
                        Loop
                        ' Once the first occurrence has been handled, no more rows are scanned for
                        ' this head. If a "7." row comes first, the head is absent and the search
                        ' also ends.
                        Exit For
                    ElseIf Trim(Mid(Trim(frmmain.msfg1.TextMatrix(index, 8)), 1, 2)) = "7." Then
                        Exit For
                    End If
                Next
            Next
        End If

        ' With no business box ticked, every "3." row from row 20 up to the first "7." row is
        ' removed. index only advances when a row is kept, because removal shifts the next row
        ' into place.
        If flaghead = False Then
            index = 20
            Do While index <= frmmain.msfg1.Rows - 1
                If Trim(Mid(Trim(frmmain.msfg1.TextMatrix(index, 8)), 1, 2)) = "3." Then
                    If InStr(1, Trim(frmmain.msfg1.TextMatrix(index, 17)), "+") > 0 Then
                        Num = CInt(Val(Mid$(Trim(frmmain.msfg1.TextMatrix(index, 17)), InStr(1, Trim(frmmain.msfg1.TextMatrix(index, 17)), "+") + 1)))
                        Call UNLOAD_SUBGRID(Num) 'To Unload Sub Grid
                    End If
                    frmmain.msfg1.RemoveItem(index)
                    Buss_VCDone = True
                ElseIf Trim(Mid(Trim(frmmain.msfg1.TextMatrix(index, 8)), 1, 2)) = "7." Then
                    Exit Do
                Else
                    index = index + 1
                End If
            Loop

        End If

        '########################################################
        'VC for CG
        If frmmain.ChkArray.Item(6).CheckState = CheckState.Checked Or frmmain.ChkArray.Item(7).CheckState = CheckState.Checked Then
            ' The CG pass repeats the business logic with "5." heads, but sub grids are only
            ' unloaded, never exported.
            CG_HeadSelectd = True
            For Count1 = LBound(ReqHeadsCG) To UBound(ReqHeadsCG)
                headvalu = ReqHeadsCG(Count1)
                For index = 20 To frmmain.msfg1.Rows - 1
                    If Trim(frmmain.msfg1.TextMatrix(index, 8)) = headvalu Then
                        versioncon_rowno = index + 1
                        Do While versioncon_rowno <= frmmain.msfg1.Rows - 1
                            If Trim(frmmain.msfg1.TextMatrix(versioncon_rowno, 8)) = headvalu Then
                                CG_VCDone = True
                                If InStr(1, Trim(frmmain.msfg1.TextMatrix(versioncon_rowno, 17)), "+") > 0 Then
                                    Num = CInt(Val(Mid$(Trim(frmmain.msfg1.TextMatrix(versioncon_rowno, 17)), InStr(1, Trim(frmmain.msfg1.TextMatrix(versioncon_rowno, 17)), "+") + 1)))
                                    Call UNLOAD_SUBGRID(Num) 'To Unload Sub Grid
                                    frmmain.msfg1.RemoveItem(versioncon_rowno)
                                Else
                                    frmmain.msfg1.RemoveItem(versioncon_rowno)
                                End If
                            Else
                                If Trim(Mid(Trim(frmmain.msfg1.TextMatrix(versioncon_rowno, 8)), 1, 2)) = "5." Then
                                    versioncon_rowno = versioncon_rowno + 1
                                Else
                                    Exit Do
                                End If
                            End If
                        Loop
                        Exit For
                    ElseIf Trim(Mid(Trim(frmmain.msfg1.TextMatrix(index, 8)), 1, 2)) = "7." Then
                        Exit For
                    End If
                Next
            Next
        End If

        ' With no CG box ticked, every "5." row before the first "7." row is removed, in the same
        ' way as the business pass.
        If CG_HeadSelectd = False Then
            index = 20
            Do While index <= frmmain.msfg1.Rows - 1
                If Trim(Mid(Trim(frmmain.msfg1.TextMatrix(index, 8)), 1, 2)) = "5." Then
                    If InStr(1, Trim(frmmain.msfg1.TextMatrix(index, 17)), "+") > 0 Then
                        Num = CInt(Val(Mid$(Trim(frmmain.msfg1.TextMatrix(index, 17)), InStr(1, Trim(frmmain.msfg1.TextMatrix(index, 17)), "+") + 1)))
                        Call UNLOAD_SUBGRID(Num) 'To Unload Sub Grid
                    End If
                    frmmain.msfg1.RemoveItem(index)
                    CG_VCDone = True
                ElseIf Trim(Mid(Trim(frmmain.msfg1.TextMatrix(index, 8)), 1, 2)) = "7." Then
                    Exit Do
                Else
                    index = index + 1
                End If
            Loop
        End If
        '###########################################################

        If CG_VCDone = True Or Buss_VCDone = True Then
            ' This block runs only if at least one row was removed. VersionCon_FileSave is ByRef,
            ' so the value 1 reaches the caller.
            getheadstartrows(frmmain.msfg1, False)
            VersionCon_FileSave = 1
            ' versionopenflag stays True only while the VChead_Prcoessformula calls run, and is
            ' reset to False right after them.
            versionopenflag = True

            If Buss_VCDone And flaghead Then
                VChead_Prcoessformula("3.")
            End If

            'process health status CG
            If CG_VCDone And CG_HeadSelectd Then VChead_Prcoessformula("5.")

            'task remove for After Revised return MsgBox
            versionopenflag = False
            '***************************start task****************************************
            'Added in 4.4.2
            'The following Task is to not allow user to Process Tax Audit Revised Return Msg.

            If Buss_VCDone = True Then
                ' searchforindex returning 0 is treated as "head not found", so processformula is
                ' skipped.
                index = searchforindex(frmmain.msfg1, "5.06.02.03.00.00", 0, 0, False, 0, "")
                If Not index = 0 Then
                    rowsel = index
                    ' Processformula_calledproc is set before each processformula call and cleared
                    ' after the second one.
                    Processformula_calledproc = "Head_selectDeselect_versionconversion1"
                    processformula(frmmain.msfg1, index, False, False, False, False, False, False, "", 0)
                End If
            End If

            'end
            '***************************end task****************************************

            rowsel = 20
            '*****************************************************************************
            'Calling Procedure for processing CRS
            Processformula_calledproc = "Head_selectDeselect_versionconversion2"
            processformula(frmmain.msfg1, 20, False, False, False, False, False, False, "", 0)
            Processformula_calledproc = ""
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            TrdVC_headvalue = Trim(frmmain.msfg1.TextMatrix(5, 25))
            ' Row 5, column 25 holds entries separated by "%E%". The text after "%M%" in an entry
            ' is read as a date.
            VCtextmatxHeadvaluepos = Split(TrdVC_headvalue, "%E%")
            ' For an empty value, YearNo = -1 so the loop runs zero times.
            If TrdVC_headvalue = "" Then
                YearNo = -1
            Else
                YearNo = UBound(VCtextmatxHeadvaluepos)
            End If
            For Count1 = LBound(VCtextmatxHeadvaluepos) To YearNo
                textmatxHeadvaluepos1 = VCtextmatxHeadvaluepos(Count1)
                If InStr(1, textmatxHeadvaluepos1, "%M%", vbTextCompare) > 0 Then
                    textmatxHeadvaluepos1 = Mid(textmatxHeadvaluepos1, InStr(1, textmatxHeadvaluepos1, "%M%", vbTextCompare) + 3)
                    ' The flag is set when the entry's date is on or after the cutoff literal: a
                    ' date three days past it gives DateDiff -3, which is not > 0. Text that CDate
                    ' cannot parse raises an error and jumps to ErrHand.
                    If Not DateDiff(DateInterval.Day, CDate(textmatxHeadvaluepos1), CDate("01-Jul-2017")) > 0 Then
                        MsgDoRevisedReturn = True
                        Exit For
                    End If
                End If
            Next

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Close Excel
            If BusSWExported Then
                ' The workbook is left open and shown to the user; only the references are dropped
                ' here.
                xlapp.Visible = True
                xlapp = Nothing
                xlWB = Nothing
            End If

            'Return return left problem for efiling
            If CG_HeadSelectd = False And flaghead = False Then
                If MsgDoRevisedReturn = True Then
                    VCmsgID = "1623"
                Else
                    VCmsgID = "1624"
                End If
            Else
                If BusSWExported = True Then
                    If MsgDoRevisedReturn = True Then
                        VCmsgID = "1627"
                    Else
                        VCmsgID = "1628"
                    End If
                Else
                    If MsgDoRevisedReturn = True Then
                        VCmsgID = "1629"
                    Else
                        VCmsgID = "1630"
                    End If
                End If
            End If

            ' The flag summary is written to row 7, column 25 of the grid and also sent to the
            ' error log.
            SwName = "BusSWExported:" & BusSWExported & " Buss_VCDone:" & Buss_VCDone & " Buss_HeadSelectd:" & flaghead
            SwName = SwName & " CG_VCDone:" & CG_VCDone & " CG_HeadSelectd:" & CG_HeadSelectd
            SwName = SwName & " MsgDoRevisedReturn:" & MsgDoRevisedReturn
            frmmain.msfg1.TextMatrix(7, 25) = SwName

            SpecialErrorMsgLog("Head Select error", "Head_selectDeselect_versionconversion", SwName, Nothing, True, False, False, False, -1)
        End If


        Exit Sub
' Any error ends the sub here. Rows removed before the error stay removed, and the later steps are
' skipped.
ErrHand:
        msglog(Err.Description & Space(10) & "Head_selectDeselect_versionconversion", False, True)
    End Sub
    ''' <summary>
    ''' Copies sub grid MSFGsw(num) into a temporary MsfgInter element and exports it as one
    ''' worksheet. xlapp and xlWB are ByRef so the objects created on the first call (exported
    ''' False) return to the caller for reuse.
    ''' </summary>
    Public Sub ExportToExcelForVC(ByRef xlapp As Object, ByRef xlWB As Object, ByVal exported As Boolean, ByVal num As Integer, ByVal SwName As String)
        On Error GoTo ErrHand
        Dim sheetscount As Integer ' To set numer of sheets in new excel workbook
        Dim Ubound As Integer
        If exported = False Then
            CreateExcelappObject(xlapp)
            ' The user's default sheet count for new workbooks is saved, set to 1 so the new
            ' workbook has one sheet, then restored.
            sheetscount = CInt(xlapp.SheetsInNewWorkbook) 'Current sheet count in any new workbook
            xlapp.SheetsInNewWorkbook = 1
            xlWB = xlapp.Workbooks.add

            xlapp.SheetsInNewWorkbook = sheetscount
        End If
        ' A new control-array element one past the current UBound is loaded as a scratch grid and
        ' emptied to 0 rows and 0 columns before the copy.
        Ubound = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(Ubound)
        frmmain.MsfgInter.Item(Ubound).Name = getArrayGridname(frmmain.MsfgInter.Item(Ubound).Name, Ubound)
        frmmain.MsfgInter.Item(Ubound).Rows = 0
        frmmain.MsfgInter.Item(Ubound).Cols = 0

        GridToGrid(frmmain.MSFGsw.Item(num), frmmain.MsfgInter.Item(Ubound), 0, False)
        ExportDataEntrySWToExcelNew(frmmain.MsfgInter.Item(Ubound), SwName, xlWB, exported)
        ' The scratch grid is unloaded once exported, so MsfgInter's size is back to what it was
        ' before the call.
        frmmain.MsfgInter.Unload(Ubound)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "ExportToExcelForVC", False, True)
        If Ubound > 0 AndAlso Ubound <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(Ubound)
    End Sub

    Public Sub ExportDataEntrySWToExcelNew(ByRef MsfgInter As AxwingridCAERPV1.Axwingrid, ByRef subwindowname As String, ByRef xlWB As Object, ByVal exported As Boolean)
        On Error GoTo ErrHand
        Dim ExcelRange$
        Dim xlapp

        ' Only the part before "+" becomes the sheet name: "Sales Details+3" gives "Sales
        ' Details".
        If InStr(1, subwindowname, "+") > 0 Then subwindowname = Trim$(Mid$(subwindowname, 1, InStr(1, subwindowname, "+") - 1))

        SetColWidth(MsfgInter, 0, "", False)
        Call showrowswhilefromulaprocess(MsfgInter, 0, MsfgInter.Rows - 1, False, False, False)
        Dim xl As Object

        Dim profws
        Dim rowct As Integer, colct As Short
        Dim ralph As String, chcol As Short, chrow As Integer
        Dim t As Object
        Dim i As Object
        Dim SheetName As String
        ' The first export reuses sheet 1 of the new workbook; later exports append a sheet after
        ' the last one.
        If exported = False Then
            profws = xlWB.Worksheets(1)
        Else
            profws = xlWB.Worksheets.add(After:=xlWB.Worksheets(xlWB.Worksheets.count))
        End If

        SheetName = subwindowname
        ' Characters from the listed set are passed to findall_and_replace to be replaced with
        ' nothing. A conflict check follows because Excel rejects duplicate sheet names within a
        ' workbook.
        SheetName = findall_and_replace(SheetName, "/\:?*""<>|", "")
        CheckForSheetNameConflict(profws, profws.Parent, SheetName)
        profws.name = SheetName

        '*******************************************************************************
        Dim ExporttoExcelManualInputAmount As Boolean
        ' The grid values are written into the worksheet. ExporttoExcelManualInputAmount is passed
        ' with its default value False.
        ExportDataEntryValuesToExcel(MsfgInter, profws, ExporttoExcelManualInputAmount, Nothing, True, "", -1, "", "", False, False, "", "", "", "", False, False, 0, "")
        '*******************************************************************************
        profws = Nothing
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "ExportDataEntrySWToExcelNew", False, True)
    End Sub

End Module
