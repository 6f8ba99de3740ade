' Helpers for the main form: sorting an Excel sheet through a late-bound object, showing or hiding
' the GST month and quarter menus, working out the current filing-period caption, locking input
' columns in a grid row, and reading the cell above a category row. ShowMonthMenu_BasedonPeriod
' chooses between CheckVisibility_MonthlyMenus and CheckVisibility_QrtrlyMenus. It uses the same
' formula result on frmmain.msfg1 that GST_CurRetFilingPeriod tests before it either calls
' CaptionFor_Quartrperiod or reads the monthly formula. Each routine logs errors through msglog
' with its own name and does not raise them again.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4
    ''' <summary>
    ''' Sorts SortRange on the 1-based sheet columns listed in xlSortCols, in list order, so "3,1"
    ''' sorts by column 3 and then by column 1; flgDesc sets one direction for every key.
    ''' </summary>
    Public Sub ExcelSort(ByVal xlSH As Object, ByRef xlSortCols As String, ByVal SortRange As Object, Optional ByVal flgDesc As Boolean = False)
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim SortCols() As String
        Dim UbSortCols As Integer

        ' Split on an empty string still gives a one-element array, so the upper bound is forced
        ' to -1 and no sort keys are added.
        SortCols = Split(xlSortCols, ",")
        If xlSortCols = "" Then
            UbSortCols = -1
        Else
            UbSortCols = UBound(SortCols)
        End If

        ' Clearing first keeps keys from an earlier sort on this sheet out of this one.
        xlSH.Sort.SortFields.Clear()
        For i = 0 To UbSortCols
            ' Tokens whose Val is not positive, such as "0", "" or "B", are skipped without
            ' raising an error.
            If Val(SortCols(i)) > 0 Then
                xlSH.Sort.SortFields.add(key:=xlSH.columns(Val(SortCols(i))), SortOn:=0, Order:=IIf(flgDesc = True, 2, 1), DataOption:=1)
            End If
        Next
        With xlSH.Sort
            .SetRange(SortRange)
            .Header = 0
            .MatchCase = False
            .Orientation = 1
            .sortmethod = 1
            .apply()
        End With

        Exit Sub
' A failure part-way through leaves whatever sort fields were already added, and the caller is not
' told.
ErrHandler:

        msglog(Err.Description & Space(10) & "ExcelSort")
    End Sub


    Public Sub ShowMonthMenu_BasedonPeriod()

        On Error GoTo ErrHandler

        ' When the CMP-08 check succeeds, the whole GSTFORMMONTH menu is hidden and the month and
        ' quarter items are left as they were.
        If FormIn_FormsTextbox("CMP-08") = True Then
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTFORMMONTH")).Visible = False
            Exit Sub
        Else
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTFORMMONTH")).Visible = True
        End If
        ' A "QUATERLY" formula result shows the quarterly items and hides the monthly ones; any
        ' other value, including an empty one, does the opposite.
        If UCase(Trim(result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_QUATER_IDENTITY")))) = "QUATERLY" Then
            CheckVisibility_QrtrlyMenus(False)
            CheckVisibility_MonthlyMenus(True)
        Else
            CheckVisibility_MonthlyMenus(False)
            CheckVisibility_QrtrlyMenus(True)
        End If
        Exit Sub
ErrHandler:

        msglog(Err.Description & Space(10) & "ShowMonthMenu_BasedonPeriod")
    End Sub

    ''' <summary>
    ''' Hide = True hides all twelve month items; False shows them.
    ''' </summary>
    Public Sub CheckVisibility_MonthlyMenus(ByVal Hide As Boolean)
        On Error GoTo ErrHandler

        If Hide = True Then
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_APR")).Visible = False
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_MAY")).Visible = False
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_JUN")).Visible = False
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_JULY")).Visible = False
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_AUG")).Visible = False
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_SEP")).Visible = False
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_OCT")).Visible = False
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_NOV")).Visible = False
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_DEC")).Visible = False
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_JAN")).Visible = False
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_FEB")).Visible = False
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_MAR")).Visible = False
        Else
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_APR")).Visible = True
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_MAY")).Visible = True
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_JUN")).Visible = True
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_JULY")).Visible = True
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_AUG")).Visible = True
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_SEP")).Visible = True
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_OCT")).Visible = True
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_NOV")).Visible = True
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_DEC")).Visible = True
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_JAN")).Visible = True
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_FEB")).Visible = True
            frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_MAR")).Visible = True
            ' When ay_First_part is 2017, APR, MAY and JUN are hidden again right after being
            ' shown.
            If ay_First_part = 2017 Then
                frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_APR")).Visible = False
                frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_MAY")).Visible = False
                frmmain.mnuGSTmonth(menu_index(frmmain.mnuGSTmonth, "GST_JUN")).Visible = False
            End If
        End If

        Exit Sub
ErrHandler:

        msglog(Err.Description & Space(10) & "CheckVisibility_MonthlyMenus")

    End Sub

    ''' <summary>
    ''' Same pattern as the monthly routine, applied to the four quarter items; True hides them.
    ''' </summary>
    Public Sub CheckVisibility_QrtrlyMenus(ByVal Hide As Boolean)

        On Error GoTo ErrHandler

        If Hide = True Then
            frmmain.mnuQutrGSTmonth(menu_index(frmmain.mnuQutrGSTmonth, "QTR_JULSEP")).Visible = False
            frmmain.mnuQutrGSTmonth(menu_index(frmmain.mnuQutrGSTmonth, "QTR_OCTDEC")).Visible = False
            frmmain.mnuQutrGSTmonth(menu_index(frmmain.mnuQutrGSTmonth, "QTR_JANMAR")).Visible = False
            frmmain.mnuQutrGSTmonth(menu_index(frmmain.mnuQutrGSTmonth, "QTR_APRJUN")).Visible = False
        Else
            frmmain.mnuQutrGSTmonth(menu_index(frmmain.mnuQutrGSTmonth, "QTR_JULSEP")).Visible = True
            frmmain.mnuQutrGSTmonth(menu_index(frmmain.mnuQutrGSTmonth, "QTR_OCTDEC")).Visible = True
            frmmain.mnuQutrGSTmonth(menu_index(frmmain.mnuQutrGSTmonth, "QTR_JANMAR")).Visible = True
            frmmain.mnuQutrGSTmonth(menu_index(frmmain.mnuQutrGSTmonth, "QTR_APRJUN")).Visible = True
            ' When ay_First_part is 2017, only APRJUN is hidden again after being shown.
            If ay_First_part = 2017 Then
                frmmain.mnuQutrGSTmonth(menu_index(frmmain.mnuQutrGSTmonth, "QTR_APRJUN")).Visible = False

            End If
        End If

        Exit Sub
ErrHandler:

        msglog(Err.Description & Space(10) & "CheckVisibility_QrtrlyMenus")
    End Sub

    '''''''''''''''''''''''''''''''''''''''''GSTR-3B Quarterly account period Jan-Mar''''''''''''''''''''''''''''''''
    Public Function CaptionFor_Quartrperiod() As String

        On Error GoTo ErrHandler
        Dim Period As String
        Dim Pos_email As String
        Dim str1 As String
        Dim months As String

        CaptionFor_Quartrperiod = ""
        ' The period text is read from the selected row's column 8 while frmfbt is open, and
        ' otherwise from fixed cell (7, 29).
        If IsFormLoaded("frmfbt") Then
            Period = Trim(frmmain.msfg1.get_TextMatrix(rowselmain, 8))
        Else
            Period = Trim(frmmain.msfg1.get_TextMatrix(7, 29))
        End If
        ' InStr finds "$M$" at position 6 of the pattern, so the month is the number from
        ' character 6 of Period up to the next "."; for example, text "05.2021" starting at
        ' character 6 gives 5 and the caption "Apr-Jun".
        Pos_email = InStr(1, "9.80.$M$.00.00.00", "$M$", 1)
        str1 = Mid(Period, Pos_email)
        ' If no "." follows, the Mid length becomes -1, which raises an error; the handler then
        ' returns "".
        months = Val(Mid(str1, 1, InStr(1, str1, ".", 0) - 1))
        ' A non-numeric month makes Val return 0, which gives "Jan-Mar"; a month above 12 matches
        ' no branch and returns the initial "".
        If Val(months) <= 3 Then
            Return "Jan-Mar"
        ElseIf Val(months) <= 6 Then
            Return "Apr-Jun"
        ElseIf Val(months) <= 9 Then
            Return "Jul-Sep"
        ElseIf Val(months) <= 12 Then
            Return "Oct-Dec"
        End If

        Exit Function
ErrHandler:
        CaptionFor_Quartrperiod = ""
        msglog(Err.Description & Space(10) & "CaptionFor_Quartrperiod")
        Exit Function
    End Function

    '''''''''''''''''''''''''''''''''''''''''GST Quarterly/Monthly Filing Period month/Quartile name''''''''''''
    Public Function GST_CurRetFilingPeriod() As String

        On Error GoTo ErrHandler

        GST_CurRetFilingPeriod = ""


        If UCase(Trim(result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_QUATER_IDENTITY")))) = "QUATERLY" Then
            ' GSTCOMPOSITION takes its quarter from returnQuarter, called with empty date and
            ' month strings; other software names use the caption taken from the grid period.
            If UCase(Trim(special_sw_name)) = "GSTCOMPOSITION" Then
                Dim dt1 As String
                Dim months1 As String
                dt1 = ""
                months1 = ""
                GST_CurRetFilingPeriod = returnQuarter(dt1, months1)
            Else
                GST_CurRetFilingPeriod = CaptionFor_Quartrperiod()
            End If

        Else
            GST_CurRetFilingPeriod = result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth"))
        End If
        Exit Function
ErrHandler:

        GST_CurRetFilingPeriod = ""
        msglog(Err.Description & Space(10) & "CaptionFor_Quartrperiod")
        Exit Function
    End Function

    Public Function Get_GSTIN_List() As String
        Dim rstR As ADODB.Recordset
        Get_GSTIN_List = ""
        On Error GoTo ErrHandler

        Exit Function
ErrHandler:
        Get_GSTIN_List = ""
        msglog(Err.Description & Space(10) & "Get_GSTIN_List")
        close_recordsetcommon(rstR)
    End Function

    ''''''''''''Function to lock input columns at time of loading form''''''''
    Public Sub LockInputColumns(msfg As AxwingridCAERPV1.Axwingrid, LockColsStr As String, Rownum As Integer)

        On Error GoTo ErrHandler
        Dim i As Integer
        Dim org_status As String = ""

        Dim arrCols() As String
        Dim UbCols As Integer

        arrCols = Split(LockColsStr, ",")
        If LockColsStr = "" Then
            UbCols = -1
        Else
            UbCols = UBound(arrCols)
        End If

        'Remove Special IO from value field
        For i = LBound(arrCols) To UbCols

            If Trim(arrCols(i)) <> "" Then
                ' Rows whose column 13 starts with "%G%" go through the IO-cell path; other rows
                ' have special IO removed from the column, are locked and are made final.
                If Mid(Trim(msfg.get_TextMatrix(Rownum, 13)), 1, 3) = "%G%" Then
                    If IsIOCell(msfg, Rownum, Val(arrCols(i)), org_status) = True Then
                        If org_status <> "I" Then
                            Dim AvoidProcFormulas As Integer
                            ' The current AvoidIOProcessFormula value is saved and then restored
                            ' after the conversion to "I", so the caller's setting is kept rather
                            ' than reset.
                            AvoidProcFormulas = AvoidIOProcessFormula
                            AvoidIOProcessFormula = 1
                            convert_IO_Click_event(msfg, Rownum, Val(arrCols(i)), "I")
                            AvoidIOProcessFormula = AvoidProcFormulas
                        End If
                        ' IO cells get the extended lock call whether or not they needed
                        ' converting first.
                        chnageInputtoLocked(msfg, Rownum, Val(arrCols(i)), False, "", True)
                    Else
                        chnageInputtoLocked(msfg, Rownum, Val(arrCols(i)))
                    End If
                Else
                    RemoveSpecialIO_FromValueCol(msfg, Rownum, Val(arrCols(i)))
                    chnageInputtoLocked(msfg, Rownum, Val(arrCols(i)))
                    makeinputfinal(msfg, Rownum, Val(arrCols(i)), "LockInputColumns")
                End If
            End If
        Next
        arrCols = Nothing
        Exit Sub
ErrHandler:

        msglog(Err.Description & Space(10) & "LockInputColumns")

    End Sub
    '''''''''''get any cell value depend on its categary based formula''''''''''''''''
    Public Function GetColName(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal categorystr As String, ByVal colnum As Integer, Optional ByRef StartRow As Integer = -1) As String
        GetColName = ""
        Dim postionrow As Integer
        On Error GoTo ErrHandler
        If StartRow <> -1 Then
            postionrow = searchforcategory(msfg, categorystr, StartRow, 0)
        Else
            postionrow = searchforcategory(msfg, categorystr, 0, 0)
        End If
        GetColName = msfg.get_TextMatrix(postionrow - 1, colnum)
        Exit Function
ErrHandler:
        ' On error the initial "" is returned.
        msglog(Err.Description & Space(10) & "GetColName")
    End Function


End Module
