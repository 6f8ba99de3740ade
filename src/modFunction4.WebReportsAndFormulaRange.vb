' Holds unrelated helper routines: logging and reporting a .NET download, checking a GST
' submit-error request, launching online tasks in Chrome, picking a free temp file name, updating
' the e-filing table, showing the demo caption and moving the end row of formula ranges in an
' Excel workbook. Two routines read values from the main grid frmmain.msfg1 through
' get_result_from_formula. Two others drive frmmain's demo labels or frmAbout. Every routine traps
' its own errors and passes the message, followed by ten spaces and the routine name, to msglog.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Module modFunction4
    ''' <summary>
    ''' Works only when BigFirmLic is 0. It logs the framework string, then sends a report through
    ''' frmAbout if a non-empty ErrReport.log exists under CurUserAPPpath and AVOID_REPORTTOWEB is
    ''' not blocked. freshdownload only changes the Yes/No text in the log line.
    ''' </summary>
    Public Sub Dotnetdownloadreporttoweb(Optional ByVal freshdownload As Boolean = True)

        Dim fs As New Scripting.FileSystemObject
        Dim CurrentDotnetStr As String
        Dim SplErrorReport As Boolean
        Dim ChckStatus As Boolean


        On Error GoTo ErrHandler
22:     If BigFirmLic = 0 Then
23:         SplErrorReport = False
24:         CurrentDotnetStr = GetDotnetFrameworkVersion(SplErrorReport)

            ' CompareMethod.Text makes the "4 - Reduced" match ignore case.
            If InStr(1, CurrentDotnetStr, "4 - Reduced", CompareMethod.Text) > 0 Then
                Call SpecialErrorMsgLog("Dotnet 4.0 Full download started. Dotnet Reduced setup installed = True; Fresh download = " & IIf(freshdownload = True, "Yes", "No") & "; Dotnet string = " & CurrentDotnetStr, "Dotnetdownloadreporttoweb", "")
            Else
                Call SpecialErrorMsgLog("Dotnet 4.0 Full download started. Dotnet Reduced setup installed = False; Fresh download = " & IIf(freshdownload = True, "Yes", "No") & "; Dotnet string = " & CurrentDotnetStr, "Dotnetdownloadreporttoweb", "")
            End If

            If fs.FileExists(CurUserAPPpath & "\ErrReport.log") = True Then
                ' The block check runs before the size check, and the ChckStatus it fills is
                ' handed on to PrepareUserReport.
                If CheckWebfeatureBlocked_new("AVOID_REPORTTOWEB", "AUTO-SeriousNew", ChckStatus, "") = True Then GoTo LabelExit
                If fs.GetFile(CurUserAPPpath & "\ErrReport.log").Size > 0 Then
70:                 frmAbout.ForSplErrReport = 1
                    ' ForSplErrReport stays 1 only while this report is prepared. The form is
                    ' loaded manually if needed and closed afterwards.
                    If IsFormLoaded("frmAbout") = False Then frmAbout.form_load_manual()
71:                 frmAbout.imgicon_DblClick_Event(False)
43:                 frmAbout.PrepareUserReport(True, True, True, False, 0, False, "Registration", "", False, False, "AUTO-Serious", ChckStatus)
44:                frmAbout.ForSplErrReport = 0
45:                If IsFormLoaded("frmAbout") = True Then
49:                    If frmAbout.IsHandleCreated = False Then frmAbout.Select()
50:                    frmAbout.Close()
52:                End If
                End If
            End If
        End If
LabelExit:
        fs = Nothing
        Exit Sub
ErrHandler:
98:     Call msglog(Err.Description & Space(10) & "Dotnetdownloadreporttoweb")

    End Sub
    ''' <summary>
    ''' Acts only when DDEstring targets the return open in the grid, meaning GSTIN, financial year
    ''' and month all match. Otherwise it returns silently.
    ''' </summary>
    Public Sub gst_submit_error(ByVal DDEstring As String)
        On Error GoTo gst_submit_error_Error

        ' Both sides are trimmed and upper-cased, but spaces are removed from the grid value only.
        If UCase(Trim(getArgColVal("GST_GSTIN", DDEstring))) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
            ' The expected year is ay_First_part, a dash and characters 8-9 of AssYear. The month
            ' comes from the formula named by the GetGSTCurMonth constant.
            If Trim(getArgColVal("GST_FINYEAR", DDEstring)) = ay_First_part & "-" & Mid$(AssYear, 8, 2) And UCase(Trim(getArgColVal("GST_MONTH", DDEstring))) = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth")))) Then
                JSONREQ_ImportVAldtn(, , 0, 3, UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))), , , "SUBMIT_ERROR", , True, , 0, , , , , , , , , )
            End If
        End If

        Exit Sub

gst_submit_error_Error:
110:     Call msglog(Err.Description & Space(10) & "gst_submit_error")


    End Sub
    ''' <summary>
    ''' Returns True only after LoginToIT_Chrom completes. A blocked task, a failed
    ''' ChromeVersionValid(2) check or any error leaves the default False.
    ''' </summary>
    Public Function online_feature_in_chrome(ByVal task As String) As Boolean
        Dim commandline As String
        commandline = ""
        ' Task names are compared trimmed and upper-cased. The 3CD group calls
        ' prepare_commandline_3cd without a flag and the "others" group with True. Any other task
        ' keeps the empty command line.
        On Error GoTo ErrorHandler
5:      If BlockOnlineFeatures(task) = True Then Exit Function
6:      If ChromeVersionValid(2) = True Then
8:          If UCase(Trim(task)) = ("DIS_ENGAGE_CA_3CD") Or UCase(Trim(task)) = ("3CD_ERETURN_UPLOAD") Or UCase(Trim(task)) = ("ADDCA_3CA_3CB") Or UCase(Trim(task)) = ("MNU_WORKLIST") Then
9:              Call prepare_commandline_3cd(commandline)
            ElseIf UCase(Trim(task)) = ("DIS_ENGAGE_CA_OTHERS") Or UCase(Trim(task)) = ("OTHERS_ERETURN_UPLOAD") Or UCase(Trim(task)) = ("ADDCA_OTHERS") Then
11:             Call prepare_commandline_3cd(commandline, True)
            End If
12:         Call LoginToIT_Chrom(task, commandline)
16:         online_feature_in_chrome = True
18:
        End If

        Exit Function

ErrorHandler:
21:     Call msglog(Err.Description & Space(10) & "online_feature_in_chrome")

    End Function
    ''' <summary>
    ''' Returns only a file name, never the path. It tries the prefixes Temp1 to Temp10 in
    ''' FolderPath and takes the first that is absent. Example: with Temp1a.xml present and
    ''' Temp2a.xml absent, "Temp2a.xml" is returned. If all ten exist, or on error, the result is
    ''' empty.
    ''' </summary>
    Function getTempFilename(ByVal FolderPath As String, ByVal filename As String) As String
        Dim FSO As New Scripting.FileSystemObject
        Dim I As Integer
        getTempFilename = ""
        On Error GoTo ErrHandler
4:      For I = 1 To 10
5:          If FSO.FileExists(FolderPath & "\Temp" & I & filename) = False Then getTempFilename = "Temp" & I & filename : Exit For
8:      Next
Label_getTempFilename_Exit:
11:     FSO = Nothing
12:     Exit Function
ErrHandler:
14:     FSO = Nothing
15:     getTempFilename = ""
16:     Call msglog(Err.Description & Space(10) & "getTempFilename")
17:     GoTo Label_getTempFilename_Exit
    End Function
    ''' <summary>
    ''' A blank or all-space PAN ends the routine at once. Otherwise PAN is stripped of spaces and
    ''' passed with AssYear to UpdateEfiling_Table.
    ''' </summary>
    Public Sub InsertEfiling_Table(ByVal msfg As Object, ByVal PAN As String)

        Dim sqlkey As String
        Dim sql As String
        Dim sqlcon As String
        Dim dbtype As Byte

        On Error GoTo ErrHandler
        If Trim(PAN) = "" Then Exit Sub
5:      sql = "$EFILING%" & GetGlobalConstantValue("EFILING") & "$EFILING%"
6:      sql = sql & "$STATIC_MIS%" & GetGlobalConstantValue("STATIC_MIS") & "$STATIC_MIS%"
7:      sqlkey = "$GC_OthersEfilingTblPrimary_Key%" & Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2014)?AssesseePAN|FormName:AssesseePAN|FormName|File_type]")) & "$GC_OthersEfilingTblPrimary_Key%"
        ' Access is tested as a bit, so the check holds when DatabaseType combines Access with
        ' other flags.
        If (DatabaseType And VbDBMS.Access) = VbDBMS.Access Then
66:         dbtype = VbDBMS.Access
67:         sqlcon = GetSQLConstrFrmSettingValues()
        End If
74:     PAN = Replace(PAN, " ", "")
77:     Call UpdateEfiling_Table(msfg, AssYear, PAN)
Label_Exit:
79:     Exit Sub
ErrHandler:
81:     Call msglog(Err.Description & Space(10) & "InsertEfiling_Table")
82:     GoTo Label_Exit
    End Sub

    ''' <summary>
    ''' Shows or hides the caption from CommonObj.Get_StrCaption_fromDll. With forhelp the caption
    ''' goes to frm.lbldemo, so frm must be given. Otherwise it goes to frmmain.lbldemo, or in GST
    ''' mode to lblgstdemocount with pbdemohelp. Returns True only when a non-empty caption was
    ''' shown. With forMsg nothing changes on screen and the result stays False.
    ''' </summary>
    Public Function Setdemotempcounttolbl(Optional ByVal forMsg As Boolean = False, Optional ByVal forhelp As Boolean = False, Optional ByRef msgStr As String = "", Optional ByRef frm As Object = Nothing) As Boolean

        Dim returnstr As String

        On Error GoTo ErrHandler

        If forhelp = False Then
            If GST_Software = 1 Then
                frmmain.lblgstdemocount.Font = VB6.FontChangeBold(frmmain.lblgstdemocount.Font, True)
                frmmain.lblgstdemocount.BringToFront()
                frmmain.lblgstdemocount.Width = VB6.TwipsToPixelsX(7000)
                ' Centers the label, the help picture and a 200-twip gap on the primary screen.
                ' Example: a 19200-twip screen and a 500-twip picture give a left of 9600 -
                ' (7000+500+200)/2 = 5750. The next line then puts the picture at 5750+7000+200 =
                ' 12950.
                frmmain.lblgstdemocount.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) / 2) - ((VB6.PixelsToTwipsX(frmmain.lblgstdemocount.Width) + VB6.PixelsToTwipsX(frmmain.pbdemohelp.Width) + 200) / 2))
                frmmain.pbdemohelp.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frmmain.lblgstdemocount.Left) + VB6.PixelsToTwipsX(frmmain.lblgstdemocount.Width) + 200)
                frmmain.lblgstdemocount.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.picNext(1).Top) + 40)
                frmmain.pbdemohelp.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.picNext(1).Top) + 30)
            End If
        End If

        returnstr = CommonObj.Get_StrCaption_fromDll(forMsg, forhelp, msgStr)
        If returnstr <> "" And forMsg = False Then
            If forhelp = False Then
                If GST_Software <> 1 Then
                    frmmain.lbldemo.Text = returnstr
                    frmmain.lbldemo.Visible = True
                Else
                    frmmain.lblgstdemocount.Text = returnstr
                    frmmain.lblgstdemocount.Visible = True
                    frmmain.pbdemohelp.Visible = True
                End If
            Else
                ' A caption containing a line break gets a taller label, and one longer than 50
                ' characters is shifted left.
                frm.lbldemo.Text = returnstr
114:            If InStr(1, frm.lbldemo.Text, vbNewLine) > 0 Then frm.lbldemo.Height = VB6.ToPixelsUserHeight(350, 3116.33, 301)
117:            If Len(returnstr) > 50 Then frm.lbldemo.Left = VB6.ToPixelsUserX(-300, 0, 7071.06, 502)
118:            frm.lbldemo.Visible = True
            End If
            Return True
        End If

        ' An empty caption clears and hides the same controls it would have filled, including
        ' pbdemohelp in GST mode.
        If forMsg = False Then
            If forhelp = False Then
                If GST_Software <> 1 Then
59:                 frmmain.lbldemo.Text = ""
60:                 frmmain.lbldemo.Visible = False
                Else
62:                 frmmain.lblgstdemocount.Text = ""
63:                 frmmain.lblgstdemocount.Visible = False
64:                 frmmain.pbdemohelp.Visible = False
                End If
            Else
122:            frm.lbldemo.Text = ""
123:            frm.lbldemo.Visible = False
            End If
        End If
Label_Exit:
129:    Exit Function

ErrHandler:
131:    Call msglog(Err.Description & Space(10) & "Setdemotempcounttolbl")
132:    GoTo Label_Exit
    End Function
    ''' <summary>
    ''' Moves the end row of references in formulas on three sheets to dataEntry_lastrow, then
    ''' recalculates. It finds the first formula containing the marker built from SalesSH C1, cuts
    ''' out the end-row token and replaces that token throughout the range.
    ''' </summary>
    Public Sub modifyRange_inFormula(ByVal wkbook As Object, ByVal SalesSH As Object, ByVal dataEntry_lastrow As Integer)

        Dim count As Integer
        Dim refval As Object
        Dim Fstr As String
        Dim Refstr As String
        Dim conclstr As String
        Dim Rng As Object
        Dim outshRng As Object
        On Error GoTo ErrHandler
7:      Fstr = "" : Refstr = "" : conclstr = "" : Rng = Nothing

        ' The first sheet's references must have ":$" after the marker, the other two ":".
        For count = 1 To 3
            Select Case count
                Case 1
10:                 Refstr = "Exempt, Non taxable"
11:                 conclstr = ":$"
                Case 2
13:                 Refstr = "B2CS others"
14:                 conclstr = ":"
                Case 3
16:                 Refstr = "B2CS e-com"
17:                 conclstr = ":"
            End Select
            If XlSheetExists(outshRng, wkbook, Refstr, True) Then
                With outshRng
                    Select Case count
                        ' SpecialCells(-4123) selects formula cells, Excel's xlCellTypeFormulas.
                        ' The first sheet is searched whole; the others only in the row one above
                        ' the number in their C1. With no formula cells Excel raises an error,
                        ' which ends the whole loop.
                        Case 1
26:                         Rng = .Cells.SpecialCells(-4123)
                        Case 2, 3
28:                         Rng = .rows(Val(.Cells(1, 3).value) - 1).SpecialCells(-4123)
                    End Select
                    If Not Rng Is Nothing Then
                        For Each refval In Rng    ' Loops thru cells in the range
32:                         Fstr = refval.formula
                            ' Example: with C1 = "5", ":" and "=SUM(A$5:A$200,B1)", the text after
                            ' "$5:" is "A$200,B1)". From the first "$" that becomes "$200,B1)",
                            ' cut to "$200,". With dataEntry_lastrow 350 the result is
                            ' "A$5:A$350,B1)".
                            If InStr(1, Fstr, "$" & Trim(SalesSH.Cells(1, 3).value) & conclstr) > 0 Then
                                Fstr = Mid$(Fstr, InStr(Fstr, "$" & SalesSH.Cells(1, 3).value & conclstr) + Len("$" & SalesSH.Cells(1, 3).value & conclstr))
                                Fstr = Mid$(Fstr, InStr(1, Fstr, "$"))
                                Fstr = Mid$(Fstr, 1, InStr(1, Fstr, ","))
                                Exit For
                            End If
                            ' Fstr stays non-empty only when a match left the loop early.
                            Fstr = ""
                        Next
                        ' The token from the first match is replaced in every cell of Rng, not
                        ' only that cell.
                        If Fstr <> "" Then
39:                         Rng.Replace(Fstr, "$" & dataEntry_lastrow & ",")
40:                         .Application.Calculate()
                        End If
                    End If
                    outshRng = Nothing
                End With
            End If
        Next
        refval = Nothing
Label_Exit:
46:     Exit Sub

' An error stops the loop, so later sheets stay unchanged.
ErrHandler:
48:     outshRng = Nothing : refval = Nothing
49:     Call msglog(Err.Description & Space(10) & "modifyRange_inFormula")
50:     GoTo Label_Exit
    End Sub

End Module
