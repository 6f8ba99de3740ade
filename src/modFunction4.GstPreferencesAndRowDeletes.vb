' Records and checks GST return-filing frequency preferences, exports deleted rows to a
' spreadsheet, and clears sub-table data across the months of a quarter. Preferences live as
' "#<year>_<quarter>_FREQUENCY$" entries in the main grid cell at row 8, column 24.
' GST_PREFERENCE_SAVE writes those entries and preference_checkreq looks for the current quarter's
' entry. delete_QRMP_3months_allsubtable sets frmfbt.mass_web_get_import to 1 and opens each
' month's sub-window. It then waits on the shared qrmp_del_allsubtable string before restoring the
' flag.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports TelvaNix.AxwingridCAERPV1
Partial Module modFunction4

    Public Sub GST_PREFERENCE_SAVE(ByVal DDEstring As String)
        On Error GoTo ErrHandler
        Dim prefstr As String = ""
        Dim argcolvalue As String
        argcolvalue = UCase(Trim(getArgColVal("GST_GSTIN", DDEstring)))
        ' Saves only when the incoming GSTIN matches the grid's GSTIN, compared case-insensitively
        ' with spaces removed from the grid value.
        If argcolvalue = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
            ' The financial year must equal ay_First_part, a dash and the two characters of
            ' AssYear starting at position 8.
            If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = ay_First_part & "-" & Mid(AssYear, 8, 2) Then
                If ay_First_part >= 2021 Then
                    If UCase(Trim(getArgColVal("FREQUENCY_STR", DDEstring))) = "Q" Then
                        prefstr = "QUARTERLY"
                    ElseIf UCase(Trim(getArgColVal("FREQUENCY_STR", DDEstring))) = "M" Then
                        prefstr = "MONTHLY"
                    End If
                    ' A frequency other than "Q" or "M" leaves prefstr empty, so nothing is
                    ' written.
                    If Trim(prefstr) <> "" Then
                        ' The key joins the year and QUARTER_STR, giving for example
                        ' "#<year>_Q2_FREQUENCY$", with "|" passed as the separator.
                        frmmain.msfg1.set_TextMatrix(8, 24, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 24), "#" & ay_First_part & "_" & UCase(Trim(getArgColVal("QUARTER_STR", DDEstring))) & "_FREQUENCY$", "|", "", True, prefstr))
                    End If
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "GST_PREFERENCE_SAVE", False, True)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Returns True when the quarter's e-return is not marked "YES" or the current quarter has no
    ''' stored preference key. It returns False when the key exists or an error occurs.
    ''' </summary>
    Public Function preference_checkreq() As Boolean
        On Error GoTo ErrHandler
        Dim prefchk As String = ""
        Dim curmonthstr As String
        If UCase(Trim(get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("ereturnuploaded_quarter", "")))) <> "YES" Then
            preference_checkreq = True
            Exit Function
        End If
        curmonthstr = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))))
        ' Quarters start in April, so JULY gives Q2. An unrecognised month leaves prefchk empty,
        ' and the key searched becomes "#<year>__FREQUENCY$".
        Select Case UCase(Trim(curmonthstr))
            Case "APRIL", "MAY", "JUNE"
                prefchk = "Q1"
            Case "JULY", "AUGUST", "SEPTEMBER"
                prefchk = "Q2"
            Case "OCTOBER", "NOVEMBER", "DECEMBER"
                prefchk = "Q3"
            Case "JANUARY", "FEBRUARY", "MARCH"
                prefchk = "Q4"
        End Select
        ' Only the key's presence is tested, not whether it holds QUARTERLY or MONTHLY.
        If Not (InStr(1, frmmain.msfg1.get_TextMatrix(8, 24), "#" & ay_First_part & "_" & prefchk & "_FREQUENCY$") <> 0) Then
            preference_checkreq = True
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "preference_checkreq", False, True)
        Exit Function
    End Function
    Public Sub export_delrows_toexcel(ByVal gstrform As String, ByVal GroupRow As Integer)
        On Error GoTo Errtrap
        Dim ret_parameter As String
        Dim sSheetTitle As String
        Dim gstbpath As String
        Dim gstbusinessname As String

        If UCase(Trim(frmmain.msfg1.get_TextMatrix(7, 24))) = "GSTIN" Then
            gstbusinessname = Replace(frmmain.txtname(11).Text, " ", "")
        Else
            gstbusinessname = frmmain.txtname(12).Text
        End If
        sSheetTitle = gst_get_monthname_or_annual()
        gstbpath = filemodule.GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & gstbusinessname & "\" & sSheetTitle & "\Deleted Data\"
        ' Doubled backslashes are collapsed from the second character on, and the first character
        ' is kept. A leading "\\server" prefix therefore survives while later "\\" pairs become
        ' "\".
        gstbpath = Mid(gstbpath, 1, 1) & Replace(gstbpath, "\\", "\", 2)
        CreateFolderRecursive(gstbpath)
        ' The time uses dots rather than colons so it can appear in a file name.
        gstbpath = gstbpath & "GSTR" & gstrform & "_" & Format(Now, "dd-MMM-yy HH.mm.ss")
        ret_parameter = getSpaceColSpecialStringValues(frmfbt.msfg1.get_TextMatrix(GroupRow, 27), "SHOWXLXPORT", 0)
        frmfbt.ExportFormatToExcel_GST(True, ret_parameter, False, "", False, False, gstbpath, 0)

        Exit Sub
Errtrap:
        msglog(Err.Description & VB.Space(10) & "export_delrows_toexcel", False, True)
    End Sub
    Public Sub delete_QRMP_3months_allsubtable(ByVal gst_form_name As String, ByVal after_file_stage As Boolean)
        On Error GoTo Errtrap
        Dim monindex, i As Integer
        Dim foundrow As Integer
        Dim monstr As String
        Dim monno As String
        Dim monvar As Integer
        Dim oldmass_web_import_flag As Byte
        ' Each read or write of frmfbt.mass_web_get_import is bracketed by setting
        ' Avoidformloadforvarref to 1 and then 0, on both exit paths.
        Avoidformloadforvarref = 1
        oldmass_web_import_flag = frmfbt.mass_web_get_import
        Avoidformloadforvarref = 0
        frmfbt.mass_web_get_import = 1
        monvar = CInt(Val(RetrunMonthNumber(UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", "")))))))
        ' Runs only when the current month closes a quarter: 3, 6, 9 or 12.
        If (monvar = 6 Or monvar = 9 Or monvar = 12 Or monvar = 3) Then
            ' Visits the quarter's months oldest first, so monvar 9 gives 7, 8, 9. The closing
            ' month is always processed; earlier months only when their column 17 contains "+".
            For monindex = 2 To 0 Step -1
                monno = monvar - monindex
                If monno = 6 Or monno = 9 Or monno = 12 Or monno = 3 Then
                    i = 1
                Else
                    ' Pads single digits, so month 7 gives the index "9.80.07.00.00.00".
                    If Len(Trim(monno)) = 1 Then
                        monno = "0" & Trim(monno)
                    End If
                    monstr = Replace("9.80.$M$.00.00.00", "$M$", monno)
                    PrevMainRow = frmmain.msfg1.Row
                    PrevMode = fullmode
                    getheadstartrows(frmmain.msfg1, False)
                    i = 0
                    foundrow = searchforindex(frmmain.msfg1, monstr, frmmain.msfg1.Rows - 1, 10, False, 1, "")
                    ' A result of -1 means no row was found, leaving i at 0, so that month is
                    ' skipped.
                    If foundrow <> -1 Then
                        'cell not empty
                        i = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(foundrow, 17)), "+")
                    End If
                End If
                If i > 0 Then
                    ' Parameters reach the sub-window through the shared string, with the Boolean
                    ' rendered as text.
                    qrmp_del_allsubtable = "#GSTFORM$" & gst_form_name & "|" & "#AFTERFILE$" & after_file_stage & "|"
                    OpenGST_SubWindow("GST_MONTH", CByte(monvar - monindex), False)
                    'wait for processing.
                    Do While UCase(qrmp_del_allsubtable) <> "DEL_DONE" And Trim(qrmp_del_allsubtable) <> ""
                    Loop
                    qrmp_del_allsubtable = ""
                End If
            Next monindex
        End If
        Avoidformloadforvarref = 1
        frmfbt.mass_web_get_import = oldmass_web_import_flag
        Avoidformloadforvarref = 0
        Exit Sub
Errtrap:
        ' Clears the shared string and restores the import flag just as the normal path does.
        qrmp_del_allsubtable = ""
        Avoidformloadforvarref = 1
        frmfbt.mass_web_get_import = oldmass_web_import_flag
        Avoidformloadforvarref = 0
        msglog(Err.Description & VB.Space(10) & "delete_QRMP_3months_allsubtable", False, True)
        Exit Sub
    End Sub
End Module
