' Works out which ITR form fits the return's data and fetches the matching form message, runs undo
' and redo through the grid's input box, and prepares the common and static MIS databases in the
' data folder. The form check fills tokens in a configured formula template with data-presence
' flags, evaluates it against msfg1, and then looks the result up in MDIItax.msfg_ITRmsgs. The MIS
' setup sets the shared ConCommonMIS and ConStaticMIS connections, copies database files between
' the Miscdb and data folders, and leaves both connections open for later code. Every routine logs
' errors through msglog and returns its default value instead of raising.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the evaluated form name. It fills message and ret_msg_type only when a msfg_ITRmsgs
    ''' row matches that name, lists form_name in its column 1, and carries the current year code in
    ''' column 2. If no row matches, both ByRef values are left as the caller passed them.
    ''' </summary>
    Function itr_form_validation_new(ByVal form_name As String, ByRef message As String, Optional ByRef ret_msg_type As String = "") As String
        Dim msg_frm As String = ""
        Dim vGetMessage As String
        Dim int_i As Integer
        Dim strayyear As String
        Dim addn1 As String
        Dim addn2 As String
        Dim iHidePBus As Integer
        Dim k As Integer
        Dim check_form_name As String

        On Error GoTo Err_Handler
        ' Partnership firms with an assessment year before 2016 skip the check entirely and get an
        ' empty result.
        If UCase(Trim(lblchangestatus.Text)) = "PARTNERSHIP FIRM" And ay_First_part < 2016 Then
            Return msg_frm
        End If
        ' Only individual, HUF and partnership-firm statuses are evaluated. Any other status
        ' returns the empty string.
        If UCase(select_status) = "INDIVIDUAL" Or UCase(select_status) = "HUF" Or UCase(Trim(lblchangestatus.Text)) = "PARTNERSHIP FIRM" Then
            addn1 = Trim(GetGlobalConstantValue("AvoidCols_IsDatapresentInSource", ""))
            ' Builds a four-digit year code from two slices of AssYear. For example, "2015-2016"
            ' gives Mid(…,3,2)="15" and Mid(…,8,2)="16", so the code is "1516".
            strayyear = Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)

            If UCase(Trim(lblchangestatus.Text)) = "PARTNERSHIP FIRM" Then
                vGetMessage = GetGlobalConstantValue("VALID_ITR_FORM_" & strayyear & "_PFIRM", "")
            Else
                ' Year codes of 1415 and above read a year-specific template key such as
                ' VALID_ITR_FORM_1516. A lower code such as "1314" falls back to the generic
                ' VALID_ITR_FORM key.
                If Val(strayyear) >= 1415 Then
                    vGetMessage = GetGlobalConstantValue("VALID_ITR_FORM_" & strayyear, "")
                Else
                    vGetMessage = GetGlobalConstantValue("VALID_ITR_FORM", "")
                End If
            End If
            ' Each token is replaced with the presence flag that is_datapresent_in_source returns
            ' for a source code, with addn1 passed unchanged to each call. Only some of these
            ' Replace calls use vbTextCompare, so the other tokens must match the template's
            ' letter case exactly.
            vGetMessage = Replace(vGetMessage, "[CGEXISTS]", is_datapresent_in_source("5", addn1), 1, -1, vbTextCompare)
            ' The house-property count is inserted only when source "2" has data. Otherwise the
            ' token becomes "0", so the formula still sees a number.
            If is_datapresent_in_source("2", addn1) = 1 Then
                vGetMessage = Replace(vGetMessage, "[HPCOUNT]", GetTotalHouseProperty(), 1, -1, vbTextCompare)
            Else
                vGetMessage = Replace(vGetMessage, "[HPCOUNT]", "0")
            End If
            vGetMessage = Replace(vGetMessage, "[OIEXISTS]", is_datapresent_in_source("6", addn1))
            vGetMessage = Replace(vGetMessage, "[PGBUSEXISTS]", is_datapresent_in_source("3", addn1))
            vGetMessage = Replace(vGetMessage, "[PROEXIST]", is_datapresent_in_source("3.02", addn1))

            ' iHidePBus becomes 1 only when "3" and "3.00.02" have data and neither "3.01" nor
            ' "3.02" does. The same value fills both the SPLBUSONLY and SPBUSONLY tokens.
            iHidePBus = 0
            If is_datapresent_in_source("3", addn1) = 1 Then
                If is_datapresent_in_source("3.00.02", addn1) = 1 Then
                    If is_datapresent_in_source("3.01", addn1) = 0 And is_datapresent_in_source("3.02", addn1) = 0 Then
                        iHidePBus = 1
                    End If
                End If
            End If
            vGetMessage = Replace(vGetMessage, "[SPLBUSONLY]", iHidePBus, 1, -1, vbTextCompare)
            vGetMessage = Replace(vGetMessage, "[SPBUSONLY]", iHidePBus, 1, -1, vbTextCompare)

            ' frow is set to 0 only while the formula is evaluated, then restored from k, so the
            ' caller's row position survives the evaluation.
            k = frow
            frow = 0
            check_form_name = UCase(Trim(get_result_from_formula(msfg1, vGetMessage)))
            frow = k

            ' form_name is ByVal, so normalising it here does not change the caller's variable.
            form_name = UCase(Trim(form_name))

            ' Row 0 is skipped as the header. The first row that passes all three tests wins,
            ' because of the Exit For.
            For int_i = 1 To MDIItax.msfg_ITRmsgs.Rows - 1
                If check_form_name = UCase(Trim(MDIItax.msfg_ITRmsgs.get_TextMatrix(int_i, 0))) Then
                    ' Both the list and the name are wrapped in commas so only whole entries
                    ' match. For example, searching ",ITR2," in ",ITR1,ITR2A," finds nothing,
                    ' while searching it in ",ITR1,ITR2," succeeds.
                    If InStr(1, "," & Trim(MDIItax.msfg_ITRmsgs.get_TextMatrix(int_i, 1)) & ",", "," & form_name & ",", vbTextCompare) > 0 Then
                        If Trim(MDIItax.msfg_ITRmsgs.get_TextMatrix(int_i, 2)) = strayyear Then
                            message = Replace(MDIItax.msfg_ITRmsgs.get_TextMatrix(int_i, 3), "[CURITR()]", form_name, 1, -1, vbTextCompare)
                            ' From assessment year 2021, a message that starts with "[" or "S#" is
                            ' itself evaluated as a formula. Any other message only has its
                            ' [VBCRLF] tokens turned into line breaks; evaluated messages do not
                            ' get that replacement.
                            If ay_First_part >= 2021 And (InStr(1, message, "[") = 1 Or InStr(1, message, "S#", vbTextCompare) = 1) Then
                                message = get_result_from_formula(msfg1, message)
                            Else
                                message = Replace(message, "[VBCRLF]", vbCrLf, 1, -1, vbTextCompare)
                            End If
                            ret_msg_type = MDIItax.msfg_ITRmsgs.get_TextMatrix(int_i, 4)
                            Exit For
                        End If
                    End If
                End If
            Next
            ' The computed form name is returned whether or not a message row was found.
            Return check_form_name
        Else
            Return msg_frm
        End If
Err_Handler:
        msglog(Err.Description & Space(10) & "itr_form_validation_new", False, True)
        Return msg_frm

    End Function

#Region "Frmmain Menu Events"
    ''' <summary>
    ''' From_ToolBarClick = 0 (the default) runs makeinvisible first; a nonzero value skips it. The
    ''' pending edit is committed through txtinput_Leave before the undo so it is not lost. If
    ''' UndoEvent succeeds, a simulated Enter key processes the restored value, and previousinputbox
    ''' puts the input box back on the current cell.
    ''' </summary>
    Private Sub FrmMainUndoEvent(Optional ByRef From_ToolBarClick As Byte = 0)
        On Error GoTo Err_Handler

        If From_ToolBarClick = 0 Then
            Call makeinvisible()
        End If
        Call txtinput_Leave(txtinput, New System.EventArgs())

        ' UndoEventInProgress stays 1 for the duration of the operation. It is reset to 0 on both
        ' the normal path and the error path.
        UndoEventInProgress = 1

        If UndoEvent(Me, msfg1, txtinput, False, False) Then
            ' ChrW(13) is the Enter key, so the restored cell goes through the same handling as a
            ' typed entry.
            Call txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Microsoft.VisualBasic.ChrW(13).ToString))
            Call previousinputbox(msfg1, txtinput, msfg1.Row, msfg1.Col)
        End If

        UndoEventInProgress = 0
        Exit Sub
Err_Handler:
        UndoEventInProgress = 0
        msglog(Err.Description & Space(10) & "FrmMainUndoEvent", False, True)

    End Sub
    ''' <summary>
    ''' Redo follows the same order as undo: optionally hide, commit the pending input, raise the
    ''' in-progress flag, apply, replay Enter, and reposition. The only difference is that RedoEvent
    ''' takes no extra flags.
    ''' </summary>
    Private Sub FrmMainRedoEvent(Optional ByRef From_ToolBarClick As Byte = 0)

        On Error GoTo Err_Handler

        If From_ToolBarClick = 0 Then
            Call makeinvisible()
        End If
        Call txtinput_Leave(txtinput, New System.EventArgs())

        UndoEventInProgress = 1

        If RedoEvent(Me, msfg1, txtinput) Then
            Call txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Microsoft.VisualBasic.ChrW(13).ToString))
            Call previousinputbox(msfg1, txtinput, msfg1.Row, msfg1.Col)
        End If

        UndoEventInProgress = 0
        Exit Sub
Err_Handler:
        UndoEventInProgress = 0
        msglog(Err.Description & Space(10) & "FrmMainRedoEvent", False, True)

    End Sub
    ''' <summary>
    ''' The serial comes from CommonObj. On error it is logged and the function returns its default
    ''' value, Nothing.
    ''' </summary>
    Function GetCustomerSerialNum() As String
        On Error GoTo ErrHand
        GetCustomerSerialNum = CommonObj.GetCustomerSerialNum_fromDll
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "GetCustomerSerialNum", False, True)
    End Function


#Region "PathSetup"


    ''' <summary>
    ''' Prepares the common MIS database (MISMDBname) and StaticMIS.mdb. For each one it locates a
    ''' source, recreates it from a template when needed, adds tables and fields, resolves pending
    ''' updates, and copies the file between the Miscdb folder and the data folder's otherdata
    ''' subfolder. It then clears update logs and reopens the shared connections.
    ''' </summary>
    Function CopyMISToUserpath(Optional ByVal ibatch As String = "", Optional ByVal DoGST_EC_OTP As Boolean = False) As Byte
        On Error GoTo Err_Handler

        Dim ConnectionNo As Byte
        Dim iflgStaticMISConNo As Byte
        Dim CommonMISLogClear As Byte
        Dim StaticMISLogClear As Byte
        Dim CommonMISFieldAdd As Byte
        Dim StaticMISFieldAdd As Byte
        Dim flagForStatic As Boolean
        Dim ConCommon As ADODB.Connection
        Dim OpenErrorCommon As Boolean
        Dim AddNewField, CommonMIS_CanBeUpdated As Boolean
        Dim CommonMIS_UpdtCheck As Byte
        Dim flagForCommonMIS_UpdtChk As Boolean
        Dim flagForStaticMIS_UpdtChk As Boolean
        Dim CommonMISDataForStatic As Boolean

        Dim ConCommon_FsoFrom_Ushared_com As Scripting.FileSystemObject

        Dim SourcePathCommon As String = ""
        Dim SourcePathStatic As String = ""

        ' ConCommonMIS and ConStaticMIS are shared form-level connections. Fresh objects replace
        ' any earlier ones each time this runs.
        ConCommon_FsoFrom_Ushared_com = New Scripting.FileSystemObject
        ConCommonMIS = New ADODB.Connection
        ConStaticMIS = New ADODB.Connection

        Dim DestinationPath_common As String
        Dim SourcePath_common_FromEquality As String
        Dim DestinationPath_static As String
        Dim SourcePath_static_FromEquality As String

        DestinationPath_common = data_folder_path & "\otherdata\" & MISMDBname
        SourcePath_common_FromEquality = Miscdb_Folder_Path & "\" & MISMDBname

        DestinationPath_static = data_folder_path & "\otherdata\" & "StaticMIS.mdb"
        SourcePath_static_FromEquality = Miscdb_Folder_Path & "\" & "StaticMIS.mdb"

        flagForStatic = True
        Dim CompletreOtherDataCopy As Boolean = True
        Dim updateCommonDatapath_Data As Boolean
        Dim updateStaticDatapath_Data As Boolean

        ' The busy checks run only when isTempDP = 0. Otherwise both update flags stay False when
        ' they are passed to SetMdbPath.
        If isTempDP = 0 Then
            updateCommonDatapath_Data = ISCommonMISBusy(data_folder_path, False)
            updateStaticDatapath_Data = ISCommonMISBusy(data_folder_path, True)
        End If

        ' Nothing else in this method sets ConnectionNo, the log-clear and field-add bytes,
        ' AddNewField or flagForStatic before they are read below. Their values therefore come
        ' from whatever these calls leave in them, or stay at 0/False. AddNewField is shared by
        ' both calls, and it drives the 'AddFields' log row in both databases.
        Call SetMdbPath(SourcePathCommon, DestinationPath_common, SourcePath_common_FromEquality, MISMDBname, ConnectionNo, _
                        CommonMISLogClear, AddNewField, updateCommonDatapath_Data, CommonMISFieldAdd, flagForCommonMIS_UpdtChk, _
                        flagForStatic)

        Call SetMdbPath(SourcePathStatic, DestinationPath_static, SourcePath_static_FromEquality, "StaticMIS.mdb", _
                        iflgStaticMISConNo, StaticMISLogClear, AddNewField, updateStaticDatapath_Data, StaticMISFieldAdd, flagForStaticMIS_UpdtChk, _
                        CompletreOtherDataCopy)

        ' If the other-data copy is incomplete, flagForStatic decides the scope: when it is True
        ' only StaticMIS is recreated, otherwise both databases are. When the copy is complete but
        ' flagForStatic is False, only the common database is recreated.
        If Not CompletreOtherDataCopy Then
            If flagForStatic = True Then
                'Check if running in Hidden mode for GST EC, EC and DB Operations
                If ((Not GST_Software = 1 And Not bAppOTPRunning_saral = 1) Or (GST_Software = 1 And Not bAppOTPRunning_gst = 1)) And Not ExeRunningInHiddenMode = 4 And Not ExeRunningInHiddenMode = 8 Then
                    If MsgWelrezo(6, "CommonMispath|CommonMisFolder", data_folder_path & "\otherdata\StaticMIS.mdb|" & data_folder_path & "\otherdata\", "") = MsgBoxResult.No Then
                        endProg("CopyMISToUserpath", False, False)
                    End If
                End If
                CreateDBByCopyingTemplateDB(DestinationPath_static, "")
            Else
                'Check if running in Hidden mode for GST EC, EC and DB Operations
                If ((Not GST_Software = 1 And Not bAppOTPRunning_saral = 1) Or (GST_Software = 1 And Not bAppOTPRunning_gst = 1)) And Not ExeRunningInHiddenMode = 4 And Not ExeRunningInHiddenMode = 8 Then
                    If MsgWelrezo(6, "CommonMispath|CommonMisFolder", DestinationPath_static & ", " & DestinationPath_common & "|" & data_folder_path & "\otherdata\", "") = MsgBoxResult.No Then
                        endProg("CopyMISToUserpath", False, False)
                    End If
                End If
                CreateDBByCopyingTemplateDB(DestinationPath_common, "")
                CreateDBByCopyingTemplateDB(DestinationPath_static, "")
            End If
        Else
            If Not flagForStatic Then
                'Check if running in Hidden mode for GST EC, EC and DB Operations
                If ((Not GST_Software = 1 And Not bAppOTPRunning_saral = 1) Or (GST_Software = 1 And Not bAppOTPRunning_gst = 1)) And Not ExeRunningInHiddenMode = 4 And Not ExeRunningInHiddenMode = 8 Then
                    If MsgWelrezo(6, "CommonMispath|CommonMisFolder", data_folder_path & "\otherdata\" & MISMDBname & "|" & data_folder_path & "\otherdata\", "") = MsgBoxResult.No Then
                        endProg("CopyMISToUserpath", False, False)
                    End If
                End If

                CreateDBByCopyingTemplateDB(DestinationPath_common, "")
            End If
        End If
        ' Tables and fields are created on a one-time data-path run, or when SetMdbPath reported
        ' fields to add.
        If DP_onetimeproc <> 0 Or CommonMISFieldAdd > 0 Then
            Call Create_Tables_Fields_MIS(SourcePathCommon, ibatch, DoGST_EC_OTP)
        End If
        If DP_onetimeproc <> 0 Or StaticMISFieldAdd > 0 Then
            Call Create_Tables_Fields_StaticMIS(SourcePathStatic, ibatch, DoGST_EC_OTP)
        End If

        ' A ConnectionNo of 1 resolves an update status for the Miscdb copy. A value of 2 only
        ' empties its MISUpdationLog. In both cases the connection is closed before the file copy.
        If ConnectionNo > 0 Then
            If OpenMdbConnection(ConCommonMIS, SourcePath_common_FromEquality, False, False, OpenErrorCommon) Then
                If ConnectionNo = 1 Then
                    CommonMIS_UpdtCheck = CommonMIS_CanBe_Updated(ConCommonMIS, CommonMIS_CanBeUpdated, False)
                    'CommonMIS_CanBeUpdated will return true if 0 record found
                    'Also, if CommonMIS_UpdtCheck will give correct value then return true also.
                    'For DP with change in MIS we can not avoid CommonMIS_CanBeUpdated for value 0
                    If CommonMIS_UpdtCheck = 0 Then
                        ' A status of 0 on a one-time run is forced to 1 (update) or 2 (no update)
                        ' depending on CommonMIS_CanBeUpdated. Outside a one-time run it stays 0.
                        If DP_onetimeproc <> 0 Then
                            If CommonMIS_CanBeUpdated Then
                                CommonMIS_UpdtCheck = 1
                            Else
                                CommonMIS_UpdtCheck = 2
                            End If
                        End If
                    End If
                    ' shouldupdatetostatic forces status 1 and marks the common data as also bound
                    ' for static, whatever the check returned.
                    If shouldupdatetostatic() Then
                        CommonMISDataForStatic = True
                        CommonMIS_UpdtCheck = 1
                    End If
                    ' Status 1 updates the data-path MIS data. Status 0 sets the flag that skips
                    ' the file copy below. Status 2 does neither, so the copy still happens.
                    If CommonMIS_UpdtCheck = 1 Then
                        'updatecommonmis data first
                        UpdateDatapathMisData(False, False, False, CommonMISDataForStatic)
                    Else
                        If CommonMIS_UpdtCheck = 0 Then
                            flagForCommonMIS_UpdtChk = True
                        End If
                    End If
                ElseIf ConnectionNo = 2 Then
                    ConCommonMIS.Execute("Delete * from MISUpdationLog")
                End If
                ConCommonMIS.Close()
            Else
                ' A failed open that does not report an open error also skips the copy. A reported
                ' open error leaves the copy enabled.
                If Not OpenErrorCommon Then
                    flagForCommonMIS_UpdtChk = True
                End If
            End If
        End If

        If iflgStaticMISConNo > 0 Then
            ' The flag is reset so an open error on the common database does not carry over to the
            ' static decision.
            OpenErrorCommon = False

            If OpenMdbConnection(ConStaticMIS, SourcePath_static_FromEquality, False, False, OpenErrorCommon) Then

                If iflgStaticMISConNo = 1 Then
                    CommonMIS_UpdtCheck = CommonMIS_CanBe_Updated(ConStaticMIS, CommonMIS_CanBeUpdated, True)
                    'CommonMIS_CanBeUpdated will return true if 0 record found
                    'Also, if CommonMIS_UpdtCheck will give correct value then return true also.
                    'For DP with change in MIS we can not avoid CommonMIS_CanBeUpdated for value 0
                    If CommonMIS_UpdtCheck = 0 Then
                        If DP_onetimeproc <> 0 Then
                            If CommonMIS_CanBeUpdated Then
                                CommonMIS_UpdtCheck = 1
                            Else
                                CommonMIS_UpdtCheck = 2
                            End If
                        End If
                    End If
                    If CommonMIS_UpdtCheck = 1 Then
                        UpdateDatapathMisData(False, False, True, False)
                    Else
                        If CommonMIS_UpdtCheck = 0 Then
                            flagForStaticMIS_UpdtChk = True
                        End If
                    End If
                ElseIf iflgStaticMISConNo = 2 Then

                    ConStaticMIS.Execute("Delete * from MISUpdationLog")

                End If

                ConStaticMIS.Close()

            Else
                If Not OpenErrorCommon Then
                    flagForStaticMIS_UpdtChk = True
                End If
            End If

        End If

        ' File attributes are set to 0 on both ends, clearing read-only and similar bits so the
        ' overwrite is not refused. When SetMdbPath chose the data-folder file as the source, it
        ' is copied to the Miscdb location; otherwise the Miscdb file is copied into the data
        ' folder.
        If Not flagForCommonMIS_UpdtChk Then
            If ConCommon_FsoFrom_Ushared_com.FileExists(DestinationPath_common) Then
                ConCommon_FsoFrom_Ushared_com.GetFile(DestinationPath_common).Attributes = 0
            End If

            If ConCommon_FsoFrom_Ushared_com.FileExists(SourcePath_common_FromEquality) Then
                ConCommon_FsoFrom_Ushared_com.GetFile(SourcePath_common_FromEquality).Attributes = 0
            End If
            ' Copy failures are logged and execution continues, instead of jumping to Err_Handler
            ' and abandoning the static database steps.
            On Error Resume Next
            If SourcePathCommon = DestinationPath_common Then
                CopyFileNew(DestinationPath_common, SourcePath_common_FromEquality, True, "CopyMISToUserpath", 5)

            Else
                CopyFileNew(SourcePath_common_FromEquality, DestinationPath_common, True, "CopyMISToUserpath", 5)

            End If
            If Err.Number Then
                msglog(Err.Description & Space(10) & "CopyMISToUserpath", False, True)
            End If
            On Error GoTo Err_Handler
        End If

        ' The log is cleared on the data-folder copy through a temporary connection, which is
        ' released right afterwards.
        If CommonMISLogClear = 1 Then
            ConCommon = New ADODB.Connection

            If OpenMdbConnection(ConCommon, DestinationPath_common, False, False, False) Then
                ConCommon.Execute("Delete * from MISUpdationLog")
                ConCommon.Close()
            End If
            ConCommon = Nothing
        End If

        ' ConCommonMIS is reopened on the Miscdb file and left open when the function exits. The
        ' AddFields row below is written through it, so it must be open first.
        OpenMdbConnection(ConCommonMIS, SourcePath_common_FromEquality, False, False, False)

        If AddNewField Then
            ConCommonMIS.Execute("Insert into MISUpdationLog(TblName,Operation) values('MIS','AddFields')")

        End If
        If Not flagForStaticMIS_UpdtChk Then
            If ConCommon_FsoFrom_Ushared_com.FileExists(DestinationPath_static) Then
                ConCommon_FsoFrom_Ushared_com.GetFile(DestinationPath_static).Attributes = 0
            End If

            If ConCommon_FsoFrom_Ushared_com.FileExists(SourcePath_static_FromEquality) Then
                ConCommon_FsoFrom_Ushared_com.GetFile(SourcePath_static_FromEquality).Attributes = 0
            End If

            On Error Resume Next
            ' Uses the same direction rule as the common database: a data-folder source copies
            ' back to Miscdb, otherwise Miscdb copies into the data folder.
            If SourcePathStatic = DestinationPath_static Then
                CopyFileNew(DestinationPath_static, SourcePath_static_FromEquality, True, "CopyMISToUserpath", 5)
            Else
                CopyFileNew(SourcePath_static_FromEquality, DestinationPath_static, True, "CopyMISToUserpath", 5)
            End If
            If Err.Number Then
                msglog(Err.Description & Space(10) & "CopyMISToUserpath", False, True)
            End If
            On Error GoTo Err_Handler
        End If

        If StaticMISLogClear = 1 Then
            ConCommon = New ADODB.Connection

            If OpenMdbConnection(ConCommon, DestinationPath_static, False, False, False) Then
                ConCommon.Execute("Delete * from MISUpdationLog")
                ConCommon.Close()
            End If

            ConCommon = Nothing
        End If

        ' ConStaticMIS is likewise left open on the Miscdb static file after the function returns.
        OpenMdbConnection(ConStaticMIS, SourcePath_static_FromEquality, False, False, False)

        If AddNewField Then
            ConStaticMIS.Execute("Insert into MISUpdationLog(TblName,Operation) values('MIS','AddFields')")
        End If

        ConCommon_FsoFrom_Ushared_com = Nothing

        Exit Function
Err_Handler:
        ' Errors are logged, and the temporary log-clearing connection is closed. The shared
        ' connections are left as they are.
        msglog(Err.Description & Space(10) & "CopyMISToUserpath", False, True)
        close_adodbconnection_common(ConCommon, True)

    End Function
#End Region

    Private Sub CreatePriceCalTxt()
        On Error GoTo Err_Handler
        ' PriceCalExe is set before RunPriceCalculator is called.
        PriceCalExe = 7
        RunPriceCalculator(True, False)

        Exit Sub
Err_Handler:
        msglog(Err.Description & Space(10) & "CreatePriceCalTxt", False, True)
    End Sub

    ''' <summary>
    ''' Appends full paths of a fixed set of .mdb names to column 0 of the grid, one new row per
    ''' file, after any existing rows. Value 1 adds four paths, 2 adds three and 3 adds one. Any
    ''' other value adds nothing. File existence is not checked, and PathForListingMDB is not
    ''' modified.
    ''' </summary>
    Private Sub GetMDBFileCount(ByVal FolderPath As String, ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef PathForListingMDB As Byte)
        On Error GoTo Err_Handler
        If PathForListingMDB = 1 Then
            msfg.Rows = msfg.Rows + 1
            msfg.set_TextMatrix(msfg.Rows - 1, 0, FolderPath & "\CommonMIS.mdb")

            msfg.Rows = msfg.Rows + 1
            msfg.set_TextMatrix(msfg.Rows - 1, 0, FolderPath & "\Employee.mdb")

            msfg.Rows = msfg.Rows + 1
            msfg.set_TextMatrix(msfg.Rows - 1, 0, FolderPath & "\MIS.mdb")

            msfg.Rows = msfg.Rows + 1
            msfg.set_TextMatrix(msfg.Rows - 1, 0, FolderPath & "\UserList.mdb")

        ElseIf PathForListingMDB = 2 Then
            msfg.Rows = msfg.Rows + 1
            msfg.set_TextMatrix(msfg.Rows - 1, 0, FolderPath & "\Billinfo.mdb")

            msfg.Rows = msfg.Rows + 1
            msfg.set_TextMatrix(msfg.Rows - 1, 0, FolderPath & "\ITR.mdb")

            msfg.Rows = msfg.Rows + 1
            msfg.set_TextMatrix(msfg.Rows - 1, 0, FolderPath & "\CommonMIS.mdb")

        ElseIf PathForListingMDB = 3 Then
            msfg.Rows = msfg.Rows + 1
            msfg.set_TextMatrix(msfg.Rows - 1, 0, FolderPath & "\ST_MIS.mdb")
        End If
        Exit Sub

Err_Handler:
        msglog(Err.Description & Space(10) & "GetMDBFileCount", False, True)

    End Sub
#End Region
End Class
