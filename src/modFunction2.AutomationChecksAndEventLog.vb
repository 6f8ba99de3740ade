' Chooses how automation runs, restores state after an Excel export, and keeps a rolling log of
' recent grid events that is attached to error reports. GetMethodForAutomation calls
' checkSystemCompatiblityForAPI to choose between "API" and "WEB"; on Windows 7 with an older .NET
' this may start Autorepair.exe and block automation. AddToLast100EventsGrid pushes entries onto
' MDIItax.msfgLast100Events, and CheckAndReportSubToMainError reads that grid into its report and
' then empties it. Both event routines read the shared selection globals (rowsel, colsel,
' rowselsub, colselsub, gridid) and skip work outside FRMFORMS.
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Partial Module modFunction2


    ''' <summary>
    ''' Returns True unless the OS is Windows 7 with a .NET version below 4.5 and no repair has run
    ''' yet. An empty version string skips every check.
    ''' </summary>
    Public Function checkSystemCompatiblityForAPI(Optional ByVal featurename As String = "", Optional ByVal repaircompleted As Boolean = False, Optional ByRef avoidautomatin As Boolean = False) As Boolean
        checkSystemCompatiblityForAPI = True
        Try

            Dim ostype As String = "", Osvalue As String = ModProcessFormula.get_OS_Version(ostype)
            Dim dotnetversion As String = ""
            If InStr(1, Osvalue, "Windows 7", vbTextCompare) > 0 Then
                dotnetversion = Getdotnetversion()
                If Trim(dotnetversion) <> "" Then
                    ' Val reads only the leading number: "4.6.1" gives 4.6, which passes, and
                    ' "4.0" gives 4, which fails. "NOTINSTALLED" gives 0, so it has to be excluded
                    ' by name or it would also fail.
                    If (Val(Trim(dotnetversion)) < 4.5) AndAlso Not (UCase(Trim(dotnetversion)) = "NOTINSTALLED") Then
                        ' After a repair that still left an old .NET, the failure is logged and
                        ' the feature setting is updated, but Exit Function keeps the default True
                        ' result.
                        If repaircompleted = True Then
                            SpecialErrorMsgLog("Dot Net Not Installed through Repair",
                                                    "checkSystemCompatiblityForAPI", "", Nothing, True, False, False, False, -1)
                            If Trim(featurename) <> "" Then
                                GetCurSetting(frmmain.MsfgInter(0), featurename, 3, True, "Visible Method", False)
                                SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "API_DotNetInstallErr", "1", "", Nothing, False, False, False)
                                ShowPopUpMsg("#MsgID$350|", False, "", "")
                            Else
                                ShowPopUpMsg("#MsgID$356|", False, "", "")
                            End If
                            Exit Function
                        Else
                            ' Launches the repair tool only if no copy is running. The arguments
                            ' pass the version, the handle of txtname(10) and the feature name as
                            ' tagged fields.
                            If Not IsExeRunning("Autorepair.exe", "", 0, 0, False, False) Then
                                CheckAndShell(filemodule.curdir1 & "\Autorepair.exe", "?INSTALLDOTNET?#DOTNETVER_SARAL$" & dotnetversion & "|#FRMMAINTXTHWND$" & frmmain.txtname(10).Handle.ToInt32 & "|#FEATURE_NAME$" & featurename & "|#DOTNETVER_SARAL$" & dotnetversion & "|", False, AppWinStyle.NormalFocus, -1, "")
                                Dim ver As String
                                ' An OS string without "Service pack" yields "4.5.2" for the
                                ' message; with it, "4.7".
                                If InStr(1, Osvalue, "Service pack", vbTextCompare) = 0 Then
                                    ver = "4.5.2"
                                Else
                                    ver = "4.7"
                                End If
                                MsgWelrezo("3122", "Dotnet_ver", ver, "")
                            Else
                                MsgWelrezo("3123", "", "", "")
                            End If
                            ' Tells the caller to return False instead of falling back to web
                            ' automation.
                            avoidautomatin = True
                            Return False
                        End If
                    Else
                        If repaircompleted = True Then
                            ShowPopUpMsg("#MsgID$349|", False, "", "")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "checkSystemCompatiblityForAPI", False, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns True with methodtype "WEB" unless the conditions below switch it to "API". It
    ''' returns False when the .NET check blocks automation, when txtname(6) is blank on the API
    ''' path, or when the Chrome check fails for WEB.
    ''' </summary>
    Public Function GetMethodForAutomation(ByRef methodtype As String, FeatureName As String, Optional avoidpancheck As Boolean = False) As Boolean
        GetMethodForAutomation = True

        Try
            Dim avoidautomatin As Boolean = False
            methodtype = "WEB"
            If ay_First_part >= 2022 Then
                ' The API path is considered only for ay_First_part of 2022 or later and when the
                ' feature's setting is "HIDDEN METHOD".
                If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), FeatureName, 0, False, "", False))) = "HIDDEN METHOD" Then

                    If checkSystemCompatiblityForAPI(FeatureName, , avoidautomatin) Then
                        ' If the formula result is "Y", methodtype stays "WEB".
                        If Trim(UCase(get_result_from_formula(frmmain.msfg1,
                                          "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?Y:N]:[GETSTR(CHECKBOX,4,[FORM1GETVALF(@1.00.17.12.00.00IN20)])]]"))) <> "Y" Then


                            ' Returns before methodtype is set, so the caller sees "WEB" with
                            ' False.
                            If Not avoidpancheck AndAlso Trim(frmmain.txtname(6).Text) = "" Then
                                MsgWelrezo("1378", "", "", "")
                                Return False
                            End If
                            methodtype = "API"

                        End If
                    Else
                        ' The result becomes False, but execution continues, so methodtype "WEB"
                        ' still goes through the Chrome check.
                        If avoidautomatin Then
                            GetMethodForAutomation = False
                        End If
                    End If
                End If
            End If
            If methodtype = "WEB" Then
                If Not ChromeVersionValid(1, False, False, False, "", False, False, False) Then

                    GoTo SetFalse

                End If

            End If
            ' If 0 is always false, so this block runs only when the GoTo above jumps to SetFalse.
            If 0 Then
SetFalse:
                GetMethodForAutomation = False

            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GetMethodForAutomation", False, True)
        End Try
    End Function


    ''' <summary>
    ''' Adds a pipe-delimited record of the event and current selection to the top of the events
    ''' grid. Identical consecutive events share one row with a counter.
    ''' </summary>
    Public Sub AddToLast100EventsGrid(ByVal EventName As String)
        Try
            If ay_First_part >= 2023 AndAlso GST_Software = 1 Then Exit Sub
            If ref_table_name <> "" AndAlso frmforms_form_name <> "" Then Exit Sub 'This Event should only run if in Form 1 6and 6A not refernce
            If UCase(Trim(CurActiveForm)) <> "FRMFORMS" Then Exit Sub

            Dim cellTextChange As String = "", temp__ As String = ""
            Try
                ' An index error from a stale gridid or row sets a placeholder text instead of
                ' aborting the log entry.
                temp__ = frmforms.MSFGform1(gridid).TextMatrix(rowselsub, colselsub)
                cellTextChange = frmforms.MSFGform1(gridid).TextMatrix(rowselsub, 17)
            Catch ex As Exception
                temp__ = "gridid does not match with rowselsub"
            End Try
            ' Commas are removed from the cell text. The report in CheckAndReportSubToMainError
            ' joins its fields with commas.
            EventName = EventName & "|" & rowsel & "|" & colsel & "|" & IIf(inchildwindow = True, 1, 0) & "|" & rowselsub & "|" & colselsub & "|" & _
              gridid & "|" & Replace(temp__, ",", "") & "|" & cellTextChange & "|"
            With MDIItax.msfgLast100Events
                ' A new top row is inserted only when the event differs from the latest one. Three
                ' identical events in a row leave one row with count 3; a new row's blank count
                ' gives Val("") = 0, so it becomes 1.
                If .Rows = 0 OrElse .TextMatrix(0, 0) <> EventName Then .AddItem("", 0)
                .TextMatrix(0, 0) = EventName
                .TextMatrix(0, 1) = Val(.TextMatrix(0, 1)) + 1
                ' "hh" is the 12-hour clock, so the time has no AM/PM marker.
                .TextMatrix(0, 2) = Now.ToString("hhmmss")
                ' Keeps at most 100 rows by dropping the bottom, oldest one.
                If .Rows > 100 Then
                    .Rows = .Rows - 1
                End If
            End With
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "AddToLast100EventsGrid", False, True)
        End Try
    End Sub


    ''' <summary>
    ''' Re-runs the formula of the nearest row marked $%SWDIFF$% above the selection, compares the
    ''' affected cells before and after, and logs any change along with the event history.
    ''' </summary>
    Public Sub CheckAndReportSubToMainError(ByVal celltextchangestack As String)
        Dim temp_sws As String = ""
        Dim flderr As Boolean
        Dim cellTextChange As String = ""

        ' rowsel is saved because the scan changes it before processformula runs. The Finally
        ' block puts it back.
        Dim tempcl As Int32 = rowsel, Last100EventsGrid As String = ""

        Dim rwsel As Integer
        Dim Tempdata() As String, tempdata1() As String, cntr As Integer
        Dim str As String = ""
        Try

            If ay_First_part >= 2023 AndAlso GST_Software = 1 Then Exit Sub
            If ref_table_name <> "" AndAlso frmforms_form_name <> "" Then Exit Sub 'This Event should only run if in Form 1 6and 6A not refernce
            If UCase(Trim(CurActiveForm)) <> "FRMFORMS" Then Exit Sub

            With frmforms.MSFGform1(gridid)
UpperCursor:
                For rwsel = rowsel To 0 Step -1

                    If InStr(.TextMatrix(rwsel, 27), "$%SWDIFF$%", CompareMethod.Text) > 0 Then
                        ' Column 12 holds a comma list of column numbers. Their values are
                        ' snapshot so they can be compared after recalculation.
                        Tempdata = Split(.TextMatrix(rwsel, 12), ",")
                        ReDim tempdata1(UBound(Tempdata))
                        For cntr = 0 To UBound(Tempdata)
                            tempdata1(cntr) = .TextMatrix(rwsel, Val(Tempdata(cntr)))
                        Next
                        rowsel = rwsel
                        processformula(frmforms.MSFGform1(gridid), rowsel, True, False, False, False, False, False, "", 0)
                        For cntr = 0 To UBound(Tempdata)
                            If Not tempdata1(cntr) = .TextMatrix(rwsel, Val(Tempdata(cntr))) Then
                                If .TextMatrix(rwsel, Val(Tempdata(cntr))) <> "" Then
                                    temp_sws = temp_sws & .TextMatrix(rwsel, Val(Tempdata(cntr))) & "," 'This is done so that cellerror msg does not comes again
                                    cellTextChange = .TextMatrix(rwsel, Val(Tempdata(cntr)))
                                Else 'If no error
                                    ' A cell that recalculates to empty is reported with its old
                                    ' value marked "(Solved)".
                                    temp_sws = temp_sws & tempdata1(cntr) & "(Solved),"
                                End If
                            End If
                        Next
                        ' Only the first marked row found going upward is processed.
                        Exit For
                    End If
                Next
            End With
            If Not temp_sws = "" Then
                ' Drops the trailing comma added after each entry.
                temp_sws = Mid(temp_sws, 1, Len(temp_sws) - 1)
                With MDIItax.msfgLast100Events
                    If .Rows > 0 Then
                        For rwsel = 0 To .Rows - 1
                            ' Each event is rendered as name(count\time) on its own line.
                            Last100EventsGrid = Last100EventsGrid & _
                            .TextMatrix(rwsel, 0) & "(" & .TextMatrix(rwsel, 1) & "\" & .TextMatrix(rwsel, 2) & ")" & vbLf
                        Next
                    End If
                    Dim strForAmount As String = GetWebConfigValue("SUBTOMAIN_AMTDIFF_REPORT")
                    ' The web-config value "IMMEDIATE" sets flderr, which selects the prefixed
                    ' message codes and is passed on to SpecialErrorMsgLog.
                    If strForAmount.Trim().ToUpper = "IMMEDIATE" Then
                        flderr = True
                    End If
                    str = "ErrSws=" & temp_sws & ",Last100Events=" & Last100EventsGrid & ",rowsel=" & rowsel & _
                        ",colsel=" & colsel & ",rowselmain=" & rowselmain & _
                        ",colselmain=" & colselmain & ",rowselsub=" & rowselsub & _
                        ",colselsub=" & colselsub & ",gridid=" & gridid

                    Update_To_SW2MW_Diff_Log(str)
                    If flderr Then
                        SpecialErrorMsgLog("WINCAERP2005 : SW2MnED", "CheckAndReportSubToMainError", str, Nothing, True, True, False, flderr, 2)
                    Else
                        SpecialErrorMsgLog("SW2MnED", "CheckAndReportSubToMainError", str, Nothing, True, True, False, flderr, 2)
                    End If
                    ' When the selected sub-row's column 1 equals the last changed non-empty
                    ' value, the calling stack is also logged. If the caller passed none, the
                    ' current stack trace is used.
                    If UCase(Trim(frmforms.MSFGform1(gridid).TextMatrix(rowselsub, 1))) = UCase(Trim(cellTextChange)) Then 'If SW2MW Diff difference hsa been found

                        If celltextchangestack = "" Then celltextchangestack = "direct " & Get_Procedure_Fromstacktrace(Environment.StackTrace)
                        If flderr Then
                            SpecialErrorMsgLog("WINCAERP2006 : SW2MnRpt", "CheckAndReportSubToMainError1", celltextchangestack, Nothing, True, True, False, flderr, -1)
                        Else
                            SpecialErrorMsgLog("SW2MnRpt", "CheckAndReportSubToMainError1", celltextchangestack, Nothing, True, True, False, flderr, -1)
                        End If
                    End If
                    ' Clearing the grid means the next report lists only events recorded after
                    ' this one.
                    .Rows = 0
                End With
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "CheckAndReportSubToMainError", False, True)
        Finally
            rowsel = tempcl
        End Try

    End Sub


    ''' <summary>
    ''' Undoes the temporary settings of an export in one place: Excel screen updating, grid redraw,
    ''' cursor, selection globals, progress bar and grid focus.
    ''' </summary>
    Public Sub ExportGridDesign_new_Final(ByVal xlapp As Object, ByVal xlSH As Object, ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal xl_ScreenUpdate_prev As Boolean, ByVal no_rwcl_chg_prev As Byte, ByVal tmpcolsel As String, ByVal temprowsel As Integer, ByRef PBExportDesign As System.Windows.Forms.ProgressBar, ByVal prev_grid_focus As Boolean, Optional ByVal avoidPBExportDesignVisible As Boolean = False)

        Try
            xlapp.ScreenUpdating = xl_ScreenUpdate_prev
            msfg.Redraw = True
            Cursor.Current = Cursors.Arrow
            no_rwcl_chg = no_rwcl_chg_prev 'always after this Statement
            colsel = tmpcolsel
            rowsel = temprowsel
            ' Callers that still need the progress bar can keep it visible.
            If Not avoidPBExportDesignVisible Then PBExportDesign.Visible = False
            xlSH = Nothing
            Gridfocus = prev_grid_focus
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "ExportGridDesign_new_Final", False, True)
        End Try

    End Sub

    ''' <summary>
    ''' Both arguments are untyped, so Excel is called late-bound.
    ''' </summary>
    Public Sub ExcelCellMerge(ByVal xlapp, ByVal xlRange)
        Dim prev_display_mode As Boolean = xlapp.DisplayAlerts
        Try
            ' Excel otherwise prompts before merging cells that hold more than one value, which
            ' would stall an automated export.
            xlapp.DisplayAlerts = False
            xlRange.merge()
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "ExcelCellMerge", False, True)
        Finally
            ' Restored in Finally so a failed merge still leaves the user's alert setting as it
            ' was.
            xlapp.DisplayAlerts = prev_display_mode
        End Try
    End Sub

End Module
