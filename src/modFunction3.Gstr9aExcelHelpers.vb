' Support routines for the main grid (frmmain.msfg1), Excel worksheets and GST period captions:
' reading an output flag from a grid header cell, warning about an office-edited grid, locating
' the first or last used row and column of a worksheet, saving a workbook around a locked file,
' and choosing the caption for the return period. They read shared module globals such as
' GST_Software, importall and special_sw_name rather than parameters. Each routine catches its own
' errors and logs them through msglog with its own name, instead of raising them to the caller.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic

Partial Module modFunction3

    ''' <summary>
    ''' Returns True only when GST_Software is 1, importall is 11, header cell (0,27) holds the
    ''' $%IO_TO_OUT$% marker, and that marker's value reads YES in any case; every other path,
    ''' including an error, leaves False.
    ''' </summary>
    Public Function is_convert_to_output(ByRef msfg1 As AxwingridCAERPV1.Axwingrid) As Boolean
        On Error GoTo ErrHandler
        is_convert_to_output = False
        If GST_Software = 1 Then
            If importall = 11 Then
                ' The cheap InStr test runs before the value parse, so
                ' getSpaceColSpecialStringValues is called only when the marker is present;
                ' CompareMethod.Text makes the match ignore case.
                If InStr(1, msfg1.TextMatrix(0, 27), "$%IO_TO_OUT$%", CompareMethod.Text) > 0 Then
                    If UCase(getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(0, 27)), "IO_TO_OUT", 0)) = "YES" Then
                        is_convert_to_output = True
                        Exit Function
                    End If
                End If
            End If
        End If
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "is_convert_to_output", False, True)
        Exit Function
    End Function

    Public Sub check_edited_in_ofc()
        On Error GoTo ErrHandler
        '---------------------------------------------------------
        'Purpose    :   Check the Stauts of grid if Edited in Office Copy then 
        '               then call this sub
        '---------------------------------------------------------
        If UCase(Trim(frmmain.msfg1.TextMatrix(1, 34))) = "EDITEDINOFFICECOPY" Then
            ' Shows frabetaedit when cell (1,34) holds EDITEDINOFFICECOPY in any case; if Fraoffer
            ' is visible it is brought to the front so it stays above that frame.
            frmmain.frabetaedit.Visible = True
            If frmmain.Fraoffer.Visible Then frmmain.Fraoffer.BringToFront()
            MsgWelrezo("1942", "", "", "")
        End If
        Exit Sub
ErrHandler:
        Call msglog(Err.Description & Space(10) & "check_edited_in_ofc", False, True)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Each flag that is set overwrites the result, so if several are passed, the last in the order
    ''' FirstRow, FirstCol, lastrow, lastcol wins. A search that finds nothing gives 1, and a call
    ''' with no flags gives 0.
    ''' </summary>
    Function get_TextUsedRangeRowCol(ByVal xlSH As Object, Optional ByVal FirstRow As Boolean = False, Optional ByVal FirstCol As Boolean = False, Optional ByVal lastrow As Boolean = False, Optional ByVal lastcol As Boolean = False) As Integer
        On Error GoTo ErrHandler
        'Returns the value of Row/Col Occurence of 1st/last Txt [*] Available in used Range
        Dim xlRg, xlActiveCelll, xlCell, xlActiveCell
        If FirstRow Then
            ' Searching forward from the sheet's last cell (SpecialCells type 11) wraps to the
            ' top, so the first hit is the topmost row with content. If SpecialCells raises, the
            ' bottom-right cell of UsedRange serves as the start point instead.
            On Error Resume Next
            'Get Range of First Row of Active Sheet having Value
            xlCell = xlSH.Cells.find(What:="*", After:=xlSH.Cells.SpecialCells(Type:=11), LookAt:=[xlPart], LookIn:=[xlFormulas], SearchOrder:=[xlByRows], SearchDirection:=[xlNext], MatchCase:=False)

            If Err.Number <> 0 Then
                On Error GoTo ErrHandler
                '--- Middle-Right
                xlCell = xlSH.Cells.find(What:="*", After:=xlSH.Cells(xlSH.UsedRange.row + xlSH.UsedRange.rows.count - 1, xlSH.UsedRange.Column + xlSH.UsedRange.columns.count - 1), LookAt:=[xlPart], LookIn:=[xlFormulas], SearchOrder:=[xlByRows], SearchDirection:=[xlNext], MatchCase:=False)
            Else
                On Error GoTo ErrHandler
            End If

            If xlCell Is Nothing Then
                get_TextUsedRangeRowCol = 1
            Else
                'Get Row No. of Msfg 
                get_TextUsedRangeRowCol = xlCell.row
            End If
            xlCell = Nothing
        End If
        If FirstCol Then
            ' Same wrap-around search as FirstRow, but walking by columns, so the hit is in the
            ' leftmost used column.
            On Error Resume Next
            'Get Range of First Column of Active Sheet having Value.
            xlActiveCelll = xlSH.Cells.find(What:="*", After:=xlSH.Cells.SpecialCells(Type:=11), LookAt:=[xlPart], LookIn:=[xlFormulas], SearchOrder:=[xlByColumns], SearchDirection:=[xlNext], MatchCase:=False)

            If Err.Number <> 0 Then
                On Error GoTo ErrHandler
                '--- Middle-Right
                xlActiveCelll = xlSH.Cells.find(What:="*", After:=xlSH.Cells(xlSH.UsedRange.row + xlSH.UsedRange.rows.count - 1, xlSH.UsedRange.Column + xlSH.UsedRange.columns.count - 1), LookAt:=[xlPart], LookIn:=[xlFormulas], SearchOrder:=[xlByColumns], SearchDirection:=[xlNext], MatchCase:=False)
            Else
                On Error GoTo ErrHandler
            End If

            If xlActiveCelll Is Nothing Then
                get_TextUsedRangeRowCol = 1
            Else
                'Get the col. no of this Msfg Cell.
                get_TextUsedRangeRowCol = xlActiveCelll.Column
            End If
            xlActiveCelll = Nothing
        End If
        Dim xlCurCell As String
        If lastrow Then
            'Get the Range of the Last Row of active Sheet containing some valve
            xlCurCell = "A1"
            ' Searching backwards from A1 wraps to the end of the sheet, so the first hit by rows
            ' is the lowest row holding anything.
            xlActiveCell = xlSH.Cells.find(What:="*", After:=xlSH.Range(xlCurCell), LookAt:=[xlPart], LookIn:=[xlFormulas], SearchOrder:=[xlByRows], SearchDirection:=[xlPrevious], MatchCase:=False)
            'If found some value assign row no in MSFG 
            If Not xlActiveCell Is Nothing Then
                get_TextUsedRangeRowCol = xlActiveCell.row
            Else
                get_TextUsedRangeRowCol = 1
            End If
            xlActiveCell = Nothing
        End If
        If lastcol Then
            'Get the Range of the Last Column of Active Sheet containing some value
            xlCurCell = "A1"
            ' The same backwards wrap done by columns yields the rightmost used column.
            xlRg = xlSH.Cells.find(What:="*", After:=xlSH.Range(xlCurCell), LookAt:=[xlPart], LookIn:=[xlFormulas], SearchOrder:=[xlByColumns], SearchDirection:=[xlPrevious], MatchCase:=False)
            'Give the Col. No. of this MSfG Cell.
            If Not xlRg Is Nothing Then
                get_TextUsedRangeRowCol = xlRg.Column
            Else
                get_TextUsedRangeRowCol = 1
            End If
            xlRg = Nothing
        End If
        'WorkAround to Release OutOFMemory Problem Faced 
        xlSH.rows(1).find(What:="", SearchOrder:=[xlByRows], SearchDirection:=[xlNext])
        Exit Function
ErrHandler:
        ' Drops every late-bound Excel reference before logging, whichever branch failed.
        xlCell = Nothing
        xlActiveCelll = Nothing
        xlActiveCell = Nothing
        xlRg = Nothing
        xlCurCell = Err.Description & Space(10) & "get_TextUsedRangeRowCol"
        Call msglog(xlCurCell, False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' filePath comes without extension. If filePath.xlsm exists but cannot be deleted, the first
    ''' free name from _1.xlsm to _25.xlsm is used, e.g. report.xlsm locked and report_1.xlsm
    ''' present gives report_2.xlsm. If all 25 exist, filePath stays unchanged.
    ''' </summary>
    Public Sub set_gstr9a_excelpath(ByVal filePath As String, ByRef xlWB As Object, ByVal file_format As Byte)
        On Error GoTo ErrHandler
        Dim objFSo As New Scripting.FileSystemObject
        Dim j As Integer
        If objFSo.FileExists(filePath & ".xlsm") Then
            On Error Resume Next
            objFSo.DeleteFile(filePath & ".xlsm", True)
            If Err.Number <> 0 Then
                On Error GoTo ErrHandler
                For j = 1 To 25
                    If objFSo.FileExists(filePath & "_" & CStr(j) & ".xlsm") = False Then
                        filePath = filePath & "_" & CStr(j) & ".xlsm"
                        Exit For
                    End If
                Next
            End If
        End If
        ' Any failure in SaveAs goes to the handler, which logs it, so the caller gets no sign
        ' that nothing was saved.
        xlWB.SaveAs(filename:=filePath, FileFormat:=file_format, CreateBackup:=False)
        objFSo = Nothing
        Exit Sub
ErrHandler:
        objFSo = Nothing
        Call msglog(Err.Description & Space(10) & "set_gstr9a_excelpath", False, True)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Starts from the GetGSTCurMonth formula result. "Select Month" becomes "Annual" only for the
    ''' GSTR-9/9C, GSTR-9A or GSTR-4 captions and is otherwise returned as is. A chosen month goes
    ''' through returnQuarter for GSTCOMPOSITION, or is replaced by CaptionFor_Quartrperiod when the
    ''' quarter identity reads QUATERLY.
    ''' </summary>
    Public Function gst_get_monthname_or_annual() As String
        On Error GoTo ErrHandler
        gst_get_monthname_or_annual = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
        If UCase(Trim(gst_get_monthname_or_annual)) = "SELECT MONTH" Then
            Dim st_gsc As String
            st_gsc = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", ""))
            ' These caption comparisons are exact and case-sensitive, unlike the trimmed,
            ' upper-cased checks around them.
            If st_gsc = "GSTR-9/9C" Or st_gsc = "GSTR-9A" Or st_gsc = "GSTR-4" Then
                gst_get_monthname_or_annual = "Annual"
                Exit Function
            End If
        Else
            If UCase(Trim(special_sw_name)) = "GSTCOMPOSITION" Then
                returnQuarter("", gst_get_monthname_or_annual)
                Exit Function
            Else
                If UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_QUATER_IDENTITY", "")))) = "QUATERLY" Then
                    Return CaptionFor_Quartrperiod()
                End If
            End If
        End If
        Exit Function
ErrHandler:
        Call msglog(Err.Description & Space(10) & "gst_get_monthname_or_annual", False, True)

    End Function

End Module
