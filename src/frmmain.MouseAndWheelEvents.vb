' Keeps transient UI state tidy and routes frmmain's user input through shared handlers. Mouse
' moves over the form, toolbar, toolbar buttons and picdummy hide lblgtooltip; grid and form
' key/mouse events pass an avoiduser_action guard and append a marker to proc_stack before
' delegating to their *_proc handlers; combo-box wheel events go to cmb_mousewheel_event. It also
' loads the Msg table into a hidden grid over OLE DB, falling back to the ADODB loader
' mDbMsgsToGrid, and builds command files for helper executables. A resume file lets an
' interrupted e-filing status check be offered again. Almost every routine logs its own errors
' with its name and does not rethrow them.
Imports System.Data.OleDb
Imports AxwingridCAERPV1
Imports ADODB
Imports Scripting
Imports System.Text

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any mouse move over the bare form hides lblgtooltip, so a tooltip shown for another control
    ''' does not stay up once the pointer leaves it.
    ''' </summary>
    Private Sub frmmain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            lblgtooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "frmmain_MouseMove", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Skipped entirely when CurPathIsNetwork reports curdir1 as a network path.
    ''' </summary>
    Sub RetHdSLNOcall()
        Try
            If CurPathIsNetwork(curdir1) = True Then Exit Sub
            Dim t As Threading.Thread
            ' RetriveHarddiskSLNo runs on its own named thread that is started but never joined,
            ' so callers return at once and must not assume its work has finished.
            t = New Threading.Thread(AddressOf RetriveHarddiskSLNo)
            t.Name = "Ret HD_SlNo Thread"
            t.Start()
        Catch ex As Exception
            msglog(Err.Description & Space(10) & " RetHdSLNOcall", False, True)
        End Try
    End Sub
    Sub ChkAnShllHideline()
        Try
            ' Launches HideLines.exe from curdir1 in a hidden window, passing CurUserAPPpath
            ' followed by "?" as its argument.
            CheckAndShell(curdir1 & "\HideLines.exe", CurUserAPPpath & "?", False, AppWinStyle.Hide, -1, "")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "ChkAnShllHideline", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fills MDIItax.MsfgMsg from the Msg table of OthersMain.mdb through OLE DB, and switches to
    ''' mDbMsgsToGrid with the caller's ADODB connection whenever that path fails or leaves the grid
    ''' empty. A fresh winhidegrid replaces the existing MsfgMsg before loading, so earlier contents
    ''' are gone even when the fallback runs.
    ''' </summary>
    Private Sub mDbMsgsToGridOledb(Optional ByRef CallingProc As String = "", Optional ByRef ConOthersMain2 As ADODB.Connection = Nothing)
        On Error GoTo L0
        MDIItax.MsfgMsg = New winhidegrid
        ' The database file lives under curdir1\miscdb, and the password comes from db_password.
        Dim con As OleDbConnection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & curdir1 & "\miscdb\OthersMain.mdb;" _
                                                         & "Jet oledb:database password =" & db_password & ";")

        Dim b As Boolean
        con.Open()

        b = OledbmdbmsgtoGrid(MDIItax.MsfgMsg, con)
        con.Close()
        ' The fallback runs when the grid has zero rows or the loader returned False. For example,
        ' an empty Msg table gives Rows = 0, which is logged as "old method called" before the
        ' ADODB loader is tried.
        If MDIItax.MsfgMsg.Rows <> 0 And b <> False Then
        Else
            SpecialErrorMsgLog("old method called", "mDbMsgsToGridOledb2", "Calling Proc:" & CallingProc & ", Total Messages:" & MDIItax.MsfgMsg.Rows, Nothing, True, True, False, False, -1)
            mDbMsgsToGrid(ConOthersMain2, "mDbMsgsToGridOledb")
        End If
        Exit Sub
' A runtime error anywhere above, including failure to open the connection, lands here and is
' logged with the calling proc and the current row count. The same ADODB fallback then runs.
L0:
        SpecialErrorMsgLog(Err.Description, "mDbMsgsToGridOledb", "Calling Proc:" & CallingProc & ", Total Messages:" & MDIItax.MsfgMsg.Rows, Nothing, True, True, False, False, -1)
        mDbMsgsToGrid(ConOthersMain2, "mDbMsgsToGridOledb")
    End Sub
    ''' <summary>
    ''' Copies every Msg row, ordered by Id, into msfg as text, with one grid column per field. It
    ''' returns True on success and False after logging any error, and mDbMsgsToGridOledb uses that
    ''' result to pick its fallback.
    ''' </summary>
    Public Function OledbmdbmsgtoGrid(ByRef msfg As winhidegrid, ByRef ConOthersMainole As OleDbConnection) As Boolean
        On Error GoTo L0
        OledbmdbmsgtoGrid = True
        Dim r As OleDbDataReader, intMsgsCtr As Integer, q As OleDbCommand
        Dim i As Integer, Flag As Byte
        msfg.Rows = 0
        ' Flag is 1 only while the reader is open, so the error handler closes the reader only
        ' when one was actually created.
        Flag = 0
        q = New OleDbCommand("select * from Msg order by [Id]", ConOthersMainole)
        r = q.ExecuteReader
        Flag = 1
        With msfg
            .Rows = 0
            .Cols = r.FieldCount
            .Rows = 10000
            While (r.Read)
                For i = 0 To .Cols - 1
                    ' Null fields are skipped and their cells left unwritten; other values are
                    ' stored through ToString.
                    If Not IsDBNull(r.Item(i)) Then .set_TextMatrix(intMsgsCtr, i, r.Item(i).ToString())
                Next
                intMsgsCtr = intMsgsCtr + 1
            End While
            .Rows = intMsgsCtr
        End With
        r.Close()
        Flag = 0
        r = Nothing
        Exit Function
' Returning False here is what makes mDbMsgsToGridOledb take the ADODB fallback.
L0:         OledbmdbmsgtoGrid = False
        If Flag = 1 Then
            r.Close()
        End If
        r = Nothing
        msglog(Err.Description & Space(10) & "OledbmdbmsgtoGrid", False, True)
        Exit Function
    End Function

#Region "lbltooltip"
    ''' <summary>
    ''' When the tooltip label loses focus it is hidden, and lstsalaryitems_position is called with
    ''' 0 and the label.
    ''' </summary>
    Private Sub lbltooltip_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbltooltip.Leave
        On Error GoTo L0
        lbltooltip.Visible = False
        lstsalaryitems_position(0, lbltooltip)
        Exit Sub
L0:
        msglog(Err.Description & Space(10) & "lbltooltip_Leave", False, True)
    End Sub
#End Region

#Region "Toolbar"
    ''' <summary>
    ''' Same rule as the form's MouseMove: moving over the toolbar hides the shared tooltip label.
    ''' </summary>
    Private Sub Toolbar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Toolbar.MouseMove
        Try
            lblgtooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "frmmain_Toolbar_MouseMove", False, True)
        End Try
    End Sub
#End Region

#Region "picdummy_MouseMove"
    ''' <summary>
    ''' Moving over picdummy also hides lblgtooltip.
    ''' </summary>
    Private Sub picdummy_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picdummy.MouseMove
        Try
            lblgtooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "frmmain_picdummy_MouseMove", False, True)
        End Try
    End Sub
#End Region

#Region "Toolbar.Button_MouseMove"
    ''' <summary>
    ''' One handler covers all the listed toolbar buttons, so a button added to a toolbar needs its
    ''' MouseMove added to this Handles list, or the tooltip stays visible over it.
    ''' </summary>
    Private Sub ToolbarButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles __Toolbar_0_Button1.MouseMove, __Toolbar_0_Button2.MouseMove, __Toolbar_0_Button3.MouseMove, __Toolbar_1_Button1.MouseMove, __Toolbar_1_Button2.MouseMove, __Toolbar_1_Button3.MouseMove, __Toolbar_1_Button4.MouseMove, __Toolbar_1_Button5.MouseMove, __Toolbar_1_Button6.MouseMove, __Toolbar_1_Button7.MouseMove, __Toolbar_1_Button8.MouseMove, __Toolbar_1_Button9.MouseMove, __Toolbar_1_Button10.MouseMove, __Toolbar_1_Button11.MouseMove, __Toolbar_1_Button12.MouseMove, __Toolbar_1_Button13.MouseMove, __Toolbar_1_Button14.MouseMove, __Toolbar_1_Button15.MouseMove, __Toolbar_1_Button16.MouseMove, __Toolbar_1_Button17.MouseMove, __Toolbar_1_Button18.MouseMove, __Toolbar_2_Button1.MouseMove, __Toolbar_2_Button2.MouseMove, __Toolbar_2_Button3.MouseMove, __Toolbar_2_Button4.MouseMove, __Toolbar_2_Button5.MouseMove, __Toolbar_2_Button6.MouseMove, __Toolbar_2_Button7.MouseMove, __Toolbar_3_Button1.MouseMove, __Toolbar_4_Button1.MouseMove, __Toolbar_4_Button2.MouseMove, __Toolbar_4_Button3.MouseMove, __Toolbar_4_Button4.MouseMove, __Toolbar_4_Button5.MouseMove, __Toolbar_4_Button6.MouseMove, __Toolbar_4_Button7.MouseMove, __Toolbar_4_Button8.MouseMove, __Toolbar_4_Button9.MouseMove, __Toolbar_4_Button10.MouseMove, __Toolbar_5_Button1.MouseMove
        Try
            lblgtooltip.Visible = False
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "frmmain_ToolbarButton_MouseMove", False, True)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Writes a view flag to IntimationReturnReport.txt, builds a command string of "#KEY$value|"
    ''' pairs, writes it to DownldMailCmdLn.txt, then starts ReadPDF.exe maximized with that file's
    ''' path as its only argument. Both files must be written before the shell call, since the
    ''' launched program is handed only the file path.
    ''' </summary>
    Private Sub ShowInitimationProcessingReport()
        Dim Command As String
        Dim ShellReturnValue As Integer
        Try
            Command = ""
            Dim p(10), intimationrepfile(25) As String
            Dim hostfilepath As String
            hostfilepath = ""
            hostfilepath = CurUserAPPpath & "\IntimationReturnReport.txt"
            ' The final False argument means the host file is overwritten rather than appended to.
            My.Computer.FileSystem.WriteAllText(hostfilepath, "#VIEWREPORT$YES|", False)
            Command = "#WorkOF$VIEW_INTIMATIONREPORT|"
            ' The PAN is taken from txtname(6), upper-cased and stripped of spaces, so "ab cd"
            ' becomes "ABCD".
            Command = Command & "#PAN$" & UCase(Replace(Me.txtname(6).Text, " ", "")) & "|"
            ' Pipes inside the EFILING constant are turned into commas, because "|" ends each pair
            ' in this format.
            Command = Command & "#EFILING_PK$" & Replace(GetGlobalConstantValue("EFILING", ""), "|", ",") & "|"
            Command = Command & "#AY$" & AssYear & "|"
            Command = Command & "#BATCH$" & batchno & "|"
            Command = Command & "#MISCPATH$" & CurUserAPPpath & "|"
            Command = Command & "#userdata$" & Replace(CurUserAPPpath, curdir1, "", , , vbTextCompare) & "|"
            Command = Command & "#DATAPATH$" & data_folder_path & "|"
            Command = Command & "#HIGHEST_AY$2024-2025|"
            Command = Command & "#View_Report$Yes|"
            ' ISSQL is added only when bit 0 of DatabaseType is set and
            ' GetSQLConstrFrmSettingValues returns a non-empty string.
            If (DatabaseType And 1) = 1 Then
                If GetSQLConstrFrmSettingValues("", False, Nothing, False) <> "" Then
                    Command = Command & "#ISSQL$YES|"
                End If
            End If
            ' The text box's window handle is passed as an integer, so the launched program can
            ' address txtname(10) directly.
            Command = Command & "#SARALTDSTXTHWND$" & Me.txtname(10).Handle.ToInt32 & "|"
            Command = Command & "#PrdctNameForFAQ$" & CommandForFAQ & "|"
            ' The whole command goes into p(1); no other element of p is filled before
            ' FileReadWrite writes the file in "W" mode.
            p(1) = Command
            FileReadWrite(curdir1 & "\DownldMailCmdLn.txt", False, 10, "", "W", p, "", Nothing, "0", "", False, False, "cmdContinue_Click", False, Nothing)
            ShellReturnValue = CheckAndShell(curdir1 & "\SupportPrg\ReadPDF\ReadPDF.exe", curdir1 & "\DownldMailCmdLn.txt", False, AppWinStyle.MaximizedFocus, -1, "")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "ShowInitimationProcessingReport", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the process's explicit AppUserModelID, which the Windows shell uses to group taskbar
    ''' windows. It picks one of two IDs depending on whether GST_Software equals 1.
    ''' </summary>
    Private Sub App_User_Model_Id()
        Dim str_app_user_model_id As String
        Try
            str_app_user_model_id = ""
            If GST_Software = 1 Then
                str_app_user_model_id = "Welrezo.GST"
            Else
                str_app_user_model_id = "Welrezo.CAERP"
            End If
            SetCurrentProcessExplicitAppUserModelID(str_app_user_model_id)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "App_User_Model_Id", False, True)
        End Try
    End Sub

    Private Sub mnusubGstForms_26_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubGstForms_26.Click
        Try
            ' The menu item only forwards a fixed key to mnuHelpArray_Click_event.
            mnuHelpArray_Click_event("GSTR_CREDIT_STATEMENT")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "frmmain_mnusubGstForms_26_Click", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Offers to resume an interrupted e-filing status run recorded in ProStatusResume.txt. It acts
    ''' only if that file belongs to this PC user, compares the distinct PANs in the year's efiling
    ''' table against those already checked, and asks the user before deleting the file and
    ''' optionally rerunning mass_Efiling_Check_chrome.
    ''' </summary>
    Private Sub efilingstatusresume()
        Dim lsthdStr$, ProcessedPAN%, TableRecCount%
        Try
            Dim q1 As String = ""
            Dim returner As String = ""
            Dim CurUser_Name As String = ""
            Dim AssesmentYear As String = ""
            Dim rsMIS As New ADODB.Recordset
            Dim LastCheckedDate As String = ""
            Dim refreshpage As Boolean = False
            Dim hostfilepath As String = ""
            Dim prowhereconditn As String = ""
            Dim objfile As New Scripting.FileSystemObject
            hostfilepath = data_folder_path & "\OtherData\ProStatusResume.txt"
            If objfile.FileExists(hostfilepath) Then
                q1 = My.Computer.FileSystem.ReadAllText(hostfilepath)
                CurUser_Name = getArgColVal("PC_USERNAME", q1)
                AssesmentYear = getArgColVal("ASSESMENTYEAR", q1)
                ' The table suffix is characters 3–4 of AssesmentYear plus everything from
                ' character 8 on. "2023-2024" gives "23" and "24", so the table is efiling2324.
                ' Any non-digit suffix exits early, so only digits are ever spliced into the SQL
                ' table name.
                If Not System.Text.RegularExpressions.Regex.IsMatch(Mid(AssesmentYear, 3, 2) & Mid(AssesmentYear, 8), "^[0-9]+$") Then Exit Sub
                ' Unless REDOWNLOADALL is YES, both counts consider only rows whose RowClosed is
                ' empty or null.
                If UCase(getArgColVal("REDOWNLOADALL", q1)) <> "YES" Then prowhereconditn = " and (RowClosed='' or RowClosed is null)"
                ' A file written for another PC_USERNAME is ignored and left in place; the
                ' expected value is PC_UserName, an underscore, then pcname().
                If CurUser_Name = PC_UserName & "_" & pcname() Then
                    If CheckFileLock(6, True, True, "Efiling Processing Status") = False AndAlso CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "EFILINGSTATUSALL", False, "") = False Then
                        ' A client-side cursor is set so that RecordCount returns the real row
                        ' count for the two counting queries.
                        rsMIS.CursorLocation = CursorLocationEnum.adUseClient
                        rsMIS.Open("select distinct [PAN] from efiling" _
                                           & Mid(AssesmentYear, 3, 2) & Mid(AssesmentYear, 8) _
                                           & " where PAN<>'' and PAN is not null" & prowhereconditn _
                                   , filemodule.ConCommonMIS)
                        TableRecCount = rsMIS.RecordCount
                        rsMIS.Close()
                        If TableRecCount > 0 Then
                            rsMIS.Open("select distinct [PAN] from efiling" _
                                           & Mid(AssesmentYear, 3, 2) & Mid(AssesmentYear, 8) _
                                           & " where (efilingStatus_checked<>'' and efilingStatus_checked is not null)" & prowhereconditn _
                                   , filemodule.ConCommonMIS)
                            ProcessedPAN = rsMIS.RecordCount
                            rsMIS.Close()
                            ' The prompt appears only when some, but not all, PANs are processed.
                            ' For example, 40 processed of 100 shows 60 remaining. With none or
                            ' all processed, the file is deleted without asking and nothing
                            ' reruns.
                            If 0 < ProcessedPAN AndAlso ProcessedPAN <> TableRecCount Then
                                ' Last_Checked is sorted as a date, using cast syntax when bit 0
                                ' of DatabaseType is set and cdate otherwise.
                                If (DatabaseType And 1) = 1 Then
                                    lsthdStr = "cast([Last_Checked] as smalldatetime)"
                                Else
                                    lsthdStr = "cdate([Last_Checked])"
                                End If
                                rsMIS.Open("select * from efiling" _
                                   & Mid(AssesmentYear, 3, 2) & Mid(AssesmentYear, 8) _
                                   & " where [Last_Checked] is not null and [Last_Checked] <>'' order by " & lsthdStr & " desc" _
                                   , filemodule.ConCommonMIS)
                                ' Takes the most recent Last_Checked value, or leaves the date
                                ' empty when no row has one.
                                If rsMIS.EOF = False Then
                                    LastCheckedDate = rsMIS.Fields("Last_Checked").Value
                                End If
                                rsMIS.Close()
                                returner = MsgWelrezo("3056", "LAST_AY|alreadyDone|distPANcount|lastUpdatedDate|RemainingPan" _
                                                      , AssesmentYear & "|" & ProcessedPAN & "|" & TableRecCount & "|" & LastCheckedDate & "|" & (TableRecCount - ProcessedPAN), "")
                                ' A reply of 19 or 0 exits before the delete, so the resume file
                                ' survives for the next run. Reply 18 requests the rerun; any
                                ' other reply deletes the file without rerunning.
                                If returner = 19 OrElse returner = 0 Then
                                    Exit Sub
                                End If
                                If returner = 18 Then refreshpage = True
                            End If
                        End If
                        ' The resume file is removed before the rerun starts.
                        DeleteFileNew(hostfilepath, "efilingstatusresume", "")
                        If refreshpage = True Then
                            mass_Efiling_Check_chrome(False, True, AssesmentYear, False)
                        End If
                    End If
                End If
            End If
            objfile = Nothing
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "efilingstatusresume", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Stops if BlockOnlineFeatures blocks this form; otherwise it logs in only when
    ''' ChromeVersionValid returns True.
    ''' </summary>
    Private Sub _mnuOtherFormsOnline_6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnuOtherFormsOnline_6.Click
        Try
            Dim errReason As String = ""
            If BlockOnlineFeatures("ONLINE_OTHER_FORMS_10BA", errReason) Then Exit Sub

            If ChromeVersionValid(1, False, False, False, "", False, False, False) = True Then
                ' The year token is the first five characters of AssYear plus characters 8–9,
                ' wrapped in "$AY%" markers, so "2024-2025" becomes "$AY%2024-25$AY%".
                LoginToIT_Chrom("ONLINE_OTHER_FORMS_10BA", "$AY%" & Mid(AssYear, 1, 5) & Mid(AssYear, 8, 2) & "$AY%", False, False, "", False, "", False)
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "_mnuOtherFormsOnline_6_Click", False, True)
        End Try
    End Sub

#Region "msfg1_KeyDownEvent Codes"
    ''' <summary>
    ''' Input is dropped when avoiduser_action says so. Otherwise a marker is appended to proc_stack
    ''' before delegating, which records the order in which handlers were entered.
    ''' </summary>
    Public Sub MSFG1_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfg1.KeyDownEvent
        Try
            If avoiduser_action("MSFG1_KeyDownEvent") = True Then Exit Sub
            proc_stack &= ">gk"
            MSFG1_KeyDownEvent_proc(eventSender, eventArgs)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "MSFG1_KeyDownEvent", False, True)
        End Try
    End Sub
#End Region


    Private Sub msfg1_MouseDownEvent(ByVal sender As System.Object, ByVal e As AxwingridCAERPV1.__wingrid_MouseDownEvent) Handles msfg1.MouseDownEvent
        Try
            ' Same guard-and-marker sequence as the key handler, with its own marker, before
            ' MSFg1_MouseDownEvent_proc runs.
            If avoiduser_action("msfg1_MouseDownEvent") = True Then Exit Sub
            proc_stack &= ">cu"
            MSFg1_MouseDownEvent_proc(sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "msfg1_MouseDownEvent", False, True)
        End Try
    End Sub

#Region "Keydown event of frmmain"
    Private Sub frmmain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Here a blocked key is also marked Handled, so the form's key event stops at this
            ' point instead of going on to frmmain_KeyDown_proc.
            If avoiduser_action("frmmain_KeyDown") = True Then e.Handled = True : Exit Sub
            proc_stack &= ">cv"
            frmmain_KeyDown_proc(sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "msfg1_MouseDownEvent", False, True)
        End Try
    End Sub
#End Region

    Private Sub _mnuGSTR1ereturnArr_16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnuGSTR1ereturnArr_16.Click
        Try
            ' Both GSTR9 menu items share GSTR9Annualreturn and differ only in the key they pass.
            GSTR9Annualreturn("GSTR9EXCSUMRET")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "_mnuGSTR1ereturnArr_16_Click", False, True)
        End Try
    End Sub

    Private Sub _mnuGST3B_Web_19_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _mnuGST3B_Web_19.Click
        Try
            GSTR9Annualreturn("GSTR9SUM3B")
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "_mnuGST3B_Web_19_Click", False, True)
        End Try
    End Sub
#Region "fields combobox mouse wheel scrolling disallow"

    ''' <summary>
    ''' Each combo in _cmbArray 0 to 5 passes itself, the sender and the wheel event to
    ''' cmb_mousewheel_event, which decides what the wheel does. A new combo in this set needs a
    ''' handler like these.
    ''' </summary>
    Private Sub _cmbArray_0_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _cmbArray_0.MouseWheel
        Try
            cmb_mousewheel_event(_cmbArray_0, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "_cmbArray_0_MouseWheel", False, True)
        End Try
    End Sub

    Private Sub _cmbArray_1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _cmbArray_1.MouseWheel
        Try
            cmb_mousewheel_event(_cmbArray_1, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "_cmbArray_1_MouseWheel", False, True)
        End Try
    End Sub

    Private Sub _cmbArray_2_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _cmbArray_2.MouseWheel
        Try
            cmb_mousewheel_event(_cmbArray_2, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "_cmbArray_2_MouseWheel", False, True)
        End Try
    End Sub

    Private Sub _cmbArray_3_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _cmbArray_3.MouseWheel
        Try
            cmb_mousewheel_event(_cmbArray_3, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "_cmbArray_3_MouseWheel", False, True)
        End Try
    End Sub

    Private Sub _cmbArray_4_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _cmbArray_4.MouseWheel
        Try
            cmb_mousewheel_event(_cmbArray_4, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "_cmbArray_4_MouseWheel", False, True)
        End Try
    End Sub

    Private Sub _cmbArray_5_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _cmbArray_5.MouseWheel
        Try
            cmb_mousewheel_event(_cmbArray_5, sender, e)
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "_cmbArray_5_MouseWheel", False, True)
        End Try
    End Sub

#End Region

End Class
