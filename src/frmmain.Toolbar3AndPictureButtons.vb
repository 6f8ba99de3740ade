' Handlers for the main form's third toolbar and several picture buttons, plus helpers that open
' special sub-windows and the details form. OpenWealthTax and Open3CEB set the shared
' specialFBT_flag and special_sw_name before calling menu_sw_save, and restore them if it fails.
' toolbar_enterdetailsclick uses fbtflag and the msfg1 grid to decide whether to open frmforms,
' and resets shared state on every path. The other handlers open help, dialogs, a state list, an
' e-filing status message read from a per-year table, or record a suppressed warning in a grid
' cell. Runtime errors inside the bodies are logged through msglog instead of being raised.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns True unless menu_sw_save reports failure, in which case the shared flags are cleared
    ''' and totalsubwindowcolumns goes back to 5. An error raised after the first line is logged,
    ''' and the function still returns True.
    ''' </summary>
    Function OpenWealthTax() As Boolean
        On Error GoTo ErrHandler
        OpenWealthTax = True
        ' The flags must be set before menu_sw_save runs, because they mark the sub-window it
        ' opens as the special "WTX" one.
        specialFBT_flag = 1
        special_sw_name = "WTX"
        If Not menu_sw_save("9.14.00.00.00.00", Nothing, False, False) Then
            special_sw_name = ""
            totalsubwindowcolumns = 5
            specialFBT_flag = 0
            OpenWealthTax = False
            Exit Function
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "OpenWealthTax", False, True)
    End Function
    ''' <summary>
    ''' Same pattern as OpenWealthTax, with the name "92E" and its own menu code.
    ''' </summary>
    Function Open3CEB() As Boolean
        On Error GoTo ErrHandler
        Open3CEB = True
        specialFBT_flag = 1
        special_sw_name = "92E"
        If Not menu_sw_save("9.15.00.00.00.00", Nothing, False, False) Then
            special_sw_name = ""
            totalsubwindowcolumns = 5
            specialFBT_flag = 0
            Open3CEB = False
            Exit Function
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "Open3CEB", False, True)
    End Function
    ''' <summary>
    ''' Opens frmforms only when fbtflag is 11, and reports this through the ByRef ITROpened. Any
    ''' other value clears the converter state instead.
    ''' </summary>
    Public Sub toolbar_enterdetailsclick(Optional ByRef FromAdv_recreate As Boolean = False, Optional ByRef ITROpened As Boolean = False, Optional ByRef AssNamPAN As String = "")
        On Error GoTo ErrHandler
        If fbtflag = 11 Then
            cleargrid(My.Forms.MDIItax.MSFG_TMP_Forms)
            My.Forms.MDIItax.MSFG_TMP_Forms.Tag = ""
            Old_Is_Original = False
            ' The return counts as original when cell (2,3) is neither "Revised" nor "Updated
            ' Return", or when filetypechanged is set. For example, "Revised" with filetypechanged
            ' False gives False, and "Original" gives True.
            If Not msfg1.TextMatrix(2, 3) = "Revised" And Not msfg1.TextMatrix(2, 3) = "Updated Return" Then
                Old_Is_Original = True
            End If
            If filetypechanged Then
                Old_Is_Original = True
            End If
            ' The flags are cleared before the form is shown, so a later call does not reopen it.
            filetypechanged = False
            fbtflag = 0
            specialFBT_flag = 2
            frmformsCloseFor = 0
            ITROpened = True
            My.Forms.frmforms.Show()
            ' During a converter run, the form goes behind and the mass-import frame stays visible
            ' on top.
            If converterToITR > 0 Then
                My.Forms.frmforms.SendToBack()
                FraMassImport.BringToFront()
                FraMassImport.Refresh()
            End If
            My.Forms.frmforms.New_Form_Activate(FromAdv_recreate, AssNamPAN)
            ' swLoading is cleared only when ay_First_part is 2015 or later.
            If Not ay_First_part < 2015 Then
                swLoading = 0
            End If
        Else
            converterToITR = 0
            ref_table_name = ""
            frmforms_form_name = ""
            b3CDOpenForVersionConv = 0
        End If
        Exit Sub
' Resets all four shared flags so that the next open starts from a clean state.
ErrHandler:
        specialFBT_flag = 0
        special_sw_name = ""
        fbtflag = 0
        frmformsCloseFor = 0
        msglog(Err.Description & Space(10) & "toolbar_enterdetailsclick", False, True)
    End Sub
    ''' <summary>
    ''' Sets fbtflag to 3 only when compulsory() returns 1 and popupmsg() returns False.
    ''' </summary>
    Public Sub fbt()
        On Error GoTo ErrHandler
        If compulsory() = 1 Then
            If popupmsg() Then
                Exit Sub
            End If
            fbtflag = 3
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & "fbt", False, True)
    End Sub
    ''' <summary>
    ''' Returns True when searchforindex finds Index in msfg1; a found row of 0 counts as not found.
    ''' getheadstartrows runs first so the search starts from the current header rows. The error
    ''' path returns the default False.
    ''' </summary>
    Private Function advnextyear(ByRef Index As String) As Boolean
        On Error GoTo ErrHandler
        Dim FoundRow As Integer
        getheadstartrows(msfg1, False)
        FoundRow = searchforindex(msfg1, Index, msfg1.Rows - 1, 10, False, 0, "")
        If FoundRow = 0 Then
            advnextyear = False
            Exit Function
        End If
        advnextyear = True
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "advnextyear", False, True)
    End Function
    Private Sub Toolbar3_ButtonClick(ByVal Button As System.Windows.Forms.ToolStripButton)
        On Error GoTo ErrHandler
        ' Stops here if the pre-click check for toolbar 3 rejects the click.
        If Not Me.ProcessBeforeToolBarClick(3) Then
            Exit Sub
        End If
        ' The button is identified by its position on the strip. Only position 0 is handled, and
        ' it is forwarded to the first picNext handler.
        Select Case Button.Owner.Items.IndexOf(Button)
            Case 0 'next
                picNext_Click(picNext.Item(0), New System.EventArgs())

        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Toolbar3_ButtonClick", False, True)
    End Sub
    Private Sub picQuarterHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picQuarterHelp.Click
        On Error GoTo ErrHandler
        ' Starts WinHelp.exe from the "ST Help" folder under curdir1, passing a topic taken from
        ' the global constants.
        Call CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", GetGlobalConstantValue("QuaterOption_Help", ""), False, AppWinStyle.NormalFocus, -1, "")
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "picQuarterHelp_Click", False, True)
    End Sub
    ''' <summary>
    ''' The button's Tag picks the dialog: NAME sets impcon to 22 and ADDRESS sets it to 23; any
    ''' other tag does nothing. bAvoid_Name_Address stays at 2 only while the modal dialog is open.
    ''' </summary>
    Public Sub PicSeparateWindow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicSeparateWindow.Click
        Dim Index As Integer = PicSeparateWindow.GetIndex(eventSender)
        On Error GoTo ErrHandler
        Dim WindowType As String
        WindowType = UCase(Trim(CStr(PicSeparateWindow(Index).Tag)))
        If WindowType = "NAME" Then
            impcon = 22
            bAvoid_Name_Address = 2
            My.Forms.frmblankforms.ShowDialog()
            ' If the dialog has unloaded itself, its instance is disposed so the next ShowDialog
            ' starts fresh.
            If Not IsFormLoaded("frmblankforms", "") Then
                Disposeforms(My.Forms.frmblankforms)
            End If
            bAvoid_Name_Address = 0
        ElseIf WindowType = "ADDRESS" Then
            impcon = 23
            bAvoid_Name_Address = 2
            My.Forms.frmblankforms.ShowDialog()
            If Not IsFormLoaded("frmblankforms", "") Then
                Disposeforms(My.Forms.frmblankforms)
            End If
            bAvoid_Name_Address = 0
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "PicSeparateWindow_Click", False, True)
    End Sub
    ''' <summary>
    ''' Builds a status message for the return and shows it. The acknowledgement number comes from
    ''' cell (1,26), or from cell (7,9) when that cell is blank.
    ''' </summary>
    Private Sub PicUpload_Click()
        On Error GoTo ErrHandler
        Dim AckNo As String
        Dim msgstr As String = ""
        Dim Ret_Filetype As String = ""
        If Trim(msfg1.TextMatrix(2, 3)) <> "" Then
            Ret_Filetype = Trim(msfg1.TextMatrix(2, 3))
        End If
        If Trim(msfg1.TextMatrix(1, 26)) <> "" Then
            AckNo = Trim(msfg1.TextMatrix(1, 26))
        Else
            AckNo = Trim(msfg1.TextMatrix(7, 9))
        End If
        Dim rsEfiling As ADODB.Recordset
        If AckNo <> "" Then
            msgstr = msgstr & vbCrLf & vbCrLf & "Ack no.: " & Trim(AckNo)
            ' The table name is "Efiling" followed by characters 3-4 of AssYear and then
            ' everything from character 8 onward. The query runs only if that table exists.
            If CheckTableExist(ConCommonMIS, "Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8), 0) Then
                rsEfiling = New ADODB.Recordset
                Dim cmdEfiling As New ADODB.Command
                cmdEfiling.ActiveConnection = ConCommonMIS
                ' PAN (from txtname(6)) and the ack number are passed as parameters. Only the
                ' first matching row is read.
                cmdEfiling.CommandText = "select * from [Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & "] where [PAN]=? and [AckNo] = ?"
                cmdEfiling.Parameters.Append(cmdEfiling.CreateParameter("PAN", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Trim(txtname(6).Text)))
                cmdEfiling.Parameters.Append(cmdEfiling.CreateParameter("AckNo", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Trim(AckNo)))
                rsEfiling.Open(cmdEfiling, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                If Not rsEfiling.EOF Then
                    ' Each of the three fields is added only when it is neither null nor blank, so
                    ' a missing status leaves no empty line.
                    If Not IsDBNull(rsEfiling.Fields("Status").Value) AndAlso Trim(CStr(rsEfiling.Fields("Status").Value)) <> "" Then
                        msgstr = msgstr & vbCrLf & vbCrLf & "Processing status: " & Trim(CStr(rsEfiling.Fields("Status").Value))
                    End If
                    If Not IsDBNull(rsEfiling.Fields("RecievedDateAtIT_dept").Value) AndAlso Trim(CStr(rsEfiling.Fields("RecievedDateAtIT_dept").Value)) <> "" Then
                        msgstr = msgstr & vbCrLf & vbCrLf & "Date of ITRV reciept: " & VB6.Format(Trim(CStr(rsEfiling.Fields("RecievedDateAtIT_dept").Value)), "dd-mmm-yyyy")
                    End If
                    If Not IsDBNull(rsEfiling.Fields("RecptNo").Value) AndAlso Trim(CStr(rsEfiling.Fields("RecptNo").Value)) <> "" Then
                        msgstr = msgstr & vbCrLf & vbCrLf & "ITRV reciept no.: " & Trim(CStr(rsEfiling.Fields("RecptNo").Value))
                    End If
                End If
                rsEfiling.Close()
                rsEfiling = Nothing
            End If
        End If
        ' Message "1327" receives pipe-separated names and values: the date from cell (5,26), the
        ' built text, and the return type.
        MsgWelrezo("1327", "sDate|msgstr|Ret_Filetype", Trim(msfg1.TextMatrix(5, 26)) & "|" & msgstr & "|" & Ret_Filetype, "")
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "PicUpload_Click", False, True)
        ' Closes the recordset if the error happened after it was opened.
        close_recordsetcommon(rsEfiling, 0, 0, False)
    End Sub
    Private Sub PicState_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicState.Click
        On Error GoTo ErrHandler
        ' curtxt 19 makes the state field the target of the list selection; the list is then
        ' brought forward and focused.
        curtxt = 19
        listloadstate("XML_converter", "", True, 19, False)
        lstsalaryitems.BringToFront()
        lstsalaryitems.Focus()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "PicState_Click", False, True)
    End Sub
    Private Sub PicTraining_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicTraining.Click
        On Error GoTo ErrHandler
        mnuHelpArray_Click_event("TRAININGVIDEO")
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "PicTraining_Click", False, True)
    End Sub
    ''' <summary>
    ''' Adds the selected warning's code (column 25) to a comma-separated list kept for this form
    ''' inside msfg1 cell (5,17), between the markers %S%FORM%M% and %E%. For example, an existing
    ''' "A1" plus a row code "B2" gives "A1,B2", and an empty list gives "B2".
    ''' </summary>
    Private Sub Delete_Warning()
        On Error GoTo ErrHandler
        Dim FormName_ForWarningDeletion As String
        Dim Replace_Code As String
        FormName_ForWarningDeletion = get_FormName_ForWarningDeletion(FrmXML.Tag)
        Replace_Code = UCase(msfg1.TextMatrix(5, 17))
        Dim GetErrForms As String
        GetErrForms = GetOrSetArgValue(Replace_Code, "%S%" & UCase(FormName_ForWarningDeletion) & "%M%", "%E%", "", False, "")
        If GetErrForms = "" Then
            GetErrForms = msfgWarning.TextMatrix(msfgWarning.Row, 25)
        Else
            GetErrForms = GetErrForms & "," & msfgWarning.TextMatrix(msfgWarning.Row, 25)
        End If
        msfg1.TextMatrix(5, 17) = GetOrSetArgValue(Replace_Code, "%S%" & UCase(FormName_ForWarningDeletion) & "%M%", "%E%", "", True, GetErrForms)
        ' The row is hidden by setting its height to zero rather than removed. The show-all box is
        ' then unchecked and the warning counts are recomputed.
        msfgWarning.RowHeight(msfgWarning.Row) = 0
        chkShowAll.Item(2).CheckState = System.Windows.Forms.CheckState.Unchecked
        TxtTooltip.Visible = False
        SetErrandWarningCount()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Delete_Warning", False, True)
    End Sub
End Class
