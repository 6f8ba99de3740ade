' Exports the Aadhaar-PAN link report and handles the Form 61 menu and the GST launcher for the
' main form. ExportAadhaarReportToXl works in one of two modes. In the first, it writes the rows
' of the static_MIS table into a new Excel workbook through late-bound COM. In the second, it
' decides from the files under OtherData whether to show an existing status workbook, report a
' lock, or shell WelrezoLic.exe with a pipe-delimited command string. The Form 61 handler
' dispatches on each menu item's Tag, and each routine logs errors through msglog with its own
' name appended.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The mode is chosen by Getconfigvalue_viewAdhaarPanLinkReport. When Excel is started it is
	''' left open and visible for the user and is never saved. On success xlApp, xlWb and xlWS are
	''' only released, not closed.
	''' </summary>
	Private Sub ExportAadhaarReportToXl()
		On Error GoTo ErrorHandler
		Dim oRs As ADODB.Recordset 
		oRs = New ADODB.Recordset
		Dim fs As Scripting.FileSystemObject
		fs = New Scripting.FileSystemObject
        Dim PrinterCommand As String = ""
        Dim xlsOpened As Boolean = False
		Dim sqlConstr As String = ""
		Dim sqlcondt As String = ""
		Dim LocalWelrezoPath As String
		Dim i As Integer
		Dim xlApp As Object
		Dim xlWb As Object
		Dim xlWS As Object
		
		' In this mode static_MIS is opened forward-only and read-only, because the rows are read
		' once, in order.
		If Getconfigvalue_viewAdhaarPanLinkReport() = False Then
            oRs.Open("select * from static_MIS", ConStaticMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
            If oRs.EOF = False Then
                oRs.MoveFirst()
                ' Row 1 holds the headers, so data starts at row 2. With three records the data
                ' fills rows 2 to 4 and i ends at 5.
                i = 1
                modFunction2.CreateExcelappObject(xlApp)
                ' Events and screen updating stay off while the cells are written and are turned
                ' back on before the window is shown. The error handler also turns them back on.
                xlApp.EnableEvents = False
                xlApp.ScreenUpdating = False
                xlApp.Workbooks.add
                xlWb = xlApp.Workbooks(1)
                xlWS = xlWb.Worksheets(1)
                xlWS.Cells.Font.Name = "Arial"
                xlWS.Cells.Font.Size = 10
                xlWS.Cells(i, 1).columnwidth = 25
                xlWS.Cells(i, 2).columnwidth = 13
                xlWS.Cells(i, 3).columnwidth = 13
                xlWS.Cells(i, 1).value = "Assessee Name"
                xlWS.Cells(i, 2).value = "PAN"
                xlWS.Cells(i, 3).value = "Linked to Aadhaar?"

                xlWS.Range(xlWS.Cells(1, 1), xlWS.Cells(1, 3)).Font.Bold = True
                xlWS.Name = "Link Aadhaar report"

                i = i + 1
                Do While oRs.EOF = False
                    xlWS.Cells(i, 1).value = oRs.Fields("Name").Value
                    xlWS.Cells(i, 2).value = oRs.Fields("PAN").Value
                    xlWS.Cells(i, 3).value = oRs.Fields("LINK_AADHAAR").Value

                    oRs.MoveNext()
                    i = i + 1
                Loop

                xlWS.Activate()
                xlApp.EnableEvents = True
                xlApp.ScreenUpdating = True
                xlApp.Visible = True
                xlApp.WindowState = -4137 'xlMaximized
            Else
                ' An empty table produces no workbook, only message 1576.
                Call MsgWelrezo("1576", "", "", "")
            End If

            oRs.Close()
            oRs = Nothing
            xlApp = Nothing
            xlWS = Nothing
            xlWb = Nothing
        Else
            ' If the lock file is present, message 3066 is shown instead of any check.
            If fs.FileExists(data_folder_path & "\OtherData\AADHAAR_LINK_TO_PAN_CHECK_Lock.txt") = False Then
                ' An existing status workbook (.xlsx or .xls) is shown only when every gate
                ' passes: .NET 4.5 check, GST_Software not 1, DP_onetimeproc not 1, BigFirmLic 0
                ' and internet available. If any gate fails, nothing happens and no message
                ' appears.
                If fs.FileExists(data_folder_path & "\OtherData\AADHAAR_LINK_TO_PAN_STATUS.xlsx") OrElse fs.FileExists(data_folder_path & "\OtherData\AADHAAR_LINK_TO_PAN_STATUS.xls") Then
                    If check_dotnetver_4point5() Then
                        If GST_Software <> 1 AndAlso DP_onetimeproc <> 1 Then
                            If BigFirmLic = 0 Then
                                If IsInternetAvailable(True) = True Then
                                    show_adhaar_link_pan_reportToCust(True)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' This branch is reached only when neither status workbook exists. If the
                    ' Final marker file is present, the external tool is asked for the Excel
                    ' output only (#ONLYXL$YES).
                    If (fs.FileExists(data_folder_path & "\OtherData\AADHAAR_LINK_TO_PAN_STATUS.xlsx") = False AndAlso fs.FileExists(data_folder_path & "\OtherData\AADHAAR_LINK_TO_PAN_STATUS.xls") = False) AndAlso fs.FileExists(data_folder_path & "\OtherData\AADHAAR_LINK_TO_PAN_Final.txt") Then
                        Call MsgWelrezo("3065", "", "", "")
                        If UCase(Trim(GetGlobalConstantValue("SpecialReportToWeb_TaxErr", ""))) = "YES" Then
                            ' The command is a series of #KEY$VALUE| pairs. With data_folder_path
                            ' "D:\Data" and isTempDP 0 it starts
                            ' "#TAX_ERR$YES|#DPBATCH$|#DP$D:\Data|#IS_TEMP_DP$0|". The launch
                            ' happens only when SpecialReportToWeb_TaxErr, trimmed and
                            ' upper-cased, equals "YES"; otherwise only message 3065 appears.
                            PrinterCommand = "#TAX_ERR$YES|#DPBATCH$|#DP$" & data_folder_path & "|#IS_TEMP_DP$" & CStr(isTempDP) & "|"
                            If isTempDP = 1 Then Temp_data_folder_path = data_folder_path
                            PrinterCommand = PrinterCommand & "#CUST_SLNO$" & Me.Label1(13).Text & "|"
                            PrinterCommand = PrinterCommand & "#BATCH_NO$" & batchno & "|"
                            PrinterCommand = PrinterCommand & "#FIXED_ID_EXECUTE$AADHAAR_LINK_TO_PAN_CHECK|"
                            PrinterCommand = PrinterCommand & "#ONLYXL$YES|"
                            PrinterCommand = PrinterCommand & "#MENU_CLICK$YES|"
                            Call CheckAndShell(curdir1 & "\WelrezoLic.exe", PrinterCommand, False, AppWinStyle.NormalNoFocus, -1, "")
                            xlsOpened = True
                        End If
                    Else
                        ' With no status workbook and no Final marker, the full check is
                        ' requested, without the #ONLYXL flag.
                        If fs.FileExists(data_folder_path & "\OtherData\AADHAAR_LINK_TO_PAN_STATUS.xlsx") = False AndAlso fs.FileExists(data_folder_path & "\OtherData\AADHAAR_LINK_TO_PAN_STATUS.xls") = False AndAlso fs.FileExists(data_folder_path & "\OtherData\AADHAAR_LINK_TO_PAN_Final.txt") = False Then
                            Call MsgWelrezo("3065", "", "", "")
                            If UCase(Trim(GetGlobalConstantValue("SpecialReportToWeb_TaxErr", ""))) = "YES" Then
                                PrinterCommand = "#TAX_ERR$YES|#DPBATCH$|#DP$" & data_folder_path & "|#IS_TEMP_DP$" & CStr(isTempDP) & "|"
                                If isTempDP = 1 Then Temp_data_folder_path = data_folder_path
                                ' Bit 1 of DatabaseType marks an SQL setup; for example,
                                ' DatabaseType 3 gives 3 And 1 = 1. In that case the SQL
                                ' connection strings are saved before the external process is
                                ' launched.
                                If (DatabaseType And 1) = 1 Then
                                    PrinterCommand = PrinterCommand & "#IS_SQL$YES|"
                                    Call save_connectionstr_sql(sqlConstr, False)
                                    sqlcondt = GetSQLConstrFrmSettingValues("", False, Nothing, True)
                                    Call save_connectionstr_sql(sqlcondt, True)
                                End If
                                PrinterCommand = PrinterCommand & "#CUST_SLNO$" & Me.Label1(13).Text & "|"
                                PrinterCommand = PrinterCommand & "#BATCH_NO$" & batchno & "|"
                                PrinterCommand = PrinterCommand & "#FIXED_ID_EXECUTE$AADHAAR_LINK_TO_PAN_CHECK|"
                                PrinterCommand = PrinterCommand & "#MENU_CLICK$YES|"
                                Call CheckAndShell(curdir1 & "\WelrezoLic.exe", PrinterCommand, False, AppWinStyle.NormalNoFocus, -1, "")
                                xlsOpened = True
                            End If
                        End If
                    End If
                End If
            Else
                Call MsgWelrezo("3066", "", "", "")
            End If
        End If

        Exit Sub
ErrorHandler:
        Call msglog(Err.Description & Space(10) & "ExportAadhaarReportToXl", False, True)
        Call close_recordsetcommon(oRs, 0, 0, False)
        ' On Error GoTo -1 clears the active error so the following Resume Next takes effect
        ' inside the handler. Without it, a second fault during cleanup would not be suppressed.
        On Error GoTo -1
        On Error Resume Next
        If Not xlApp Is Nothing Then
            xlApp.EnableEvents = True
            xlApp.ScreenUpdating = True
            ' If Excel is still hidden, the failure happened mid-build, so the half-written
            ' workbook is discarded unsaved and Excel quits. A visible instance is left to the
            ' user.
            If xlApp.Visible = False Then
                xlApp.DisplayAlerts = False
                If Not xlWb Is Nothing Then xlWb.Close(False)
                xlApp.Quit()
            End If
        End If
        xlApp = Nothing
        xlWb = Nothing
        xlWS = Nothing

    End Sub
	''' <summary>
	''' The menu items form a control array, and the item's Tag, not its index, selects the action.
	''' </summary>
	Sub mnu_form61_array_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_form61_array.Click
		Dim IsExit As Boolean
		Dim index As Integer = mnu_form61_array.GetIndex(eventSender)
		
		On Error GoTo ErrorHandler
		
		Select Case mnu_form61_array(index).Tag
			Case "LOGIN"
				If BlockOnlineFeatures("FORM61", "") = True Then Exit Sub
				
				' LOGIN goes online only when the DEFAULT_BROWSER setting is CHROME and the
				' version check passes. Any other case ends without action or message.
				If UCase(Trim(GetCurSetting(MsfgInter(0), "DEFAULT_BROWSER", 0, False, "", False))) = "CHROME" Then
					If ChromeVersionValid(1, False, IsExit, False, "", False, False, False) = True Then
						LoginToIT_Chrom("FORM61", "", False, False, "", False, "", False)
						Exit Sub
					End If
				End If
			Case "REGISTER"
				If BlockOnlineFeatures("FORM61_REGISTER", "") = True Then Exit Sub
				
                ' Unlike LOGIN, REGISTER runs the Chrome version check whatever the default
                ' browser setting is.
                If ChromeVersionValid(1, False, IsExit, False, "", False, False, False) = True Then
                    LoginToIT_Chrom("FORM61_REGISTER", "", False, False, "", False, "", False)
                    Exit Sub
                End If
                If IsExit Then Exit Sub
			Case "HELP"
                ' The help address is GetHTTPpart("") followed by the FORM61_HELP_URL constant,
                ' opened through ShellExecute with the "Open" verb.
                Call ShellExecute(Me.Handle.ToInt32, "Open", GetHTTPpart("") & GetGlobalConstantValue("FORM61_HELP_URL", ""), "", "", SW_SHOWNORMAL)
		End Select
		
		Exit Sub
ErrorHandler: 
		msglog((Err.Description & Space(10) & "mnu_form61_array_Click"), False, True)
	End Sub
    ''' <summary>
    ''' Starts the executable named after this assembly from curdir1, passing the argument
    ''' "SELF*##Type$GST|", which uses the same #KEY$VALUE| layout as the WelrezoLic.exe commands.
    ''' </summary>
    Private Sub OpenGST_EXE()
        On Error GoTo ErrorHandler
        Call ShellExecute(Me.Handle.ToInt32, "Open", curdir1 & "\" & My.Application.Info.AssemblyName & ".exe", "SELF*##Type$GST|", "", SW_SHOWNORMAL)

        Exit Sub
ErrorHandler:
        Call msglog((Err.Description & Space(10) & "OpenGST_EXE"), False, True)
    End Sub
End Class
