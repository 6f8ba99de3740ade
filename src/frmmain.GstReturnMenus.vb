' Routes clicks on the main form's menus to return generation, reopening a previous file, GST
' online-portal actions and GST month and return windows. Each click handler reads the clicked
' item's Tag, upper-cased, and dispatches through Select Case, so a tag with no matching case does
' nothing. Several handlers disable the clicked item while the work runs and enable it again
' afterwards. Errors jump to an On Error label and are passed to msglog with the routine's name
' appended. GotoSplSWAndGenRet_4VC sets the shared SplSWGenRetFromMainWndw_4VC code before opening
' a separate window, and puts it back to 0 when opening fails.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.IO
Imports Microsoft.Win32.Registry
Imports Scripting
Imports System.IO.Path
Imports TelvaNix.ModFilter
Imports ADODB


Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form
#Region ""

    Public Sub mnuformBA_Wtx_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuformBA_Wtx.Click
        ' GetIndex turns the sending menu item into its position in the control array, which then
        ' selects the Tag.
        Dim Index As Integer = mnuformBA_Wtx.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' For both tags, GotoSplSWAndGenRet_4VC is asked first. When it returns True, the separate
        ' window has taken over and the normal paper or e-return routine is skipped.
        Select Case UCase(mnuformBA_Wtx(Index).Tag)
            Case "PAPERRET"
                If GotoSplSWAndGenRet_4VC("WTX", "PAPERRET") Then Exit Sub
                mnuformBA_Paperret_Click("", 0)
            Case "ERETURN"
                ' The e-return path also stops when CheckReadOnlyFile returns True. The
                ' paper-return path has no such check.
                If CheckReadOnlyFile() Then Exit Sub
                If GotoSplSWAndGenRet_4VC("WTX", "ERETURN") Then Exit Sub
                mnuformBA_ereturn("", 0)
        End Select
        Exit Sub
ErrHandler:
        msglog(VB.Err.Description & Space(10) & "mnuformBA_Wtx_Click", False, True)
    End Sub

    ''' <summary>
    ''' Returns True only when the separate window opened. The function value defaults to False, so
    ''' every early exit and the error path tell the caller to continue with its own routine. The
    ''' codes it sets are 1 and 2 for WTX paper and e-return, and 3 and 4 for 92E 3CEB paper and
    ''' e-return.
    ''' </summary>
    Private Function GotoSplSWAndGenRet_4VC(ByVal SW_ID As String, ByVal RetID As String) As Boolean
        Dim bNotApplicable As Boolean
        On Error GoTo ErrHandler
        ' Normalises the arguments so the comparisons below ignore case and surrounding spaces.
        ' For example, " wtx " becomes "WTX".
        SW_ID = UCase(Trim(SW_ID))
        RetID = UCase(Trim(RetID))

        If SW_ID = "WTX" Then
            ' An empty grid cell (6,26) means there is nothing to redirect, so the function
            ' returns False.
            If msfg1.get_TextMatrix(6, 26) = "" Then Exit Function
            ' When the feature is not applicable, the branch is skipped and the function falls
            ' through to clear fbtflag and return False.
            If Not ThisFeatureApplicable(SW_ID, False, "") Then
                bNotApplicable = True
            End If
            If Not bNotApplicable Then
                fbt()
                ' Only an fbtflag of 3 after fbt leads to the redirect. Any other value leaves the
                ' shared code unchanged.
                If fbtflag = 3 Then
                    If RetID = "PAPERRET" Then
                        ' A RetID other than these two leaves the code as it was, but
                        ' OpenWealthTax is still attempted.
                        SplSWGenRetFromMainWndw_4VC = 1
                    ElseIf RetID = "ERETURN" Then
                        SplSWGenRetFromMainWndw_4VC = 2
                    End If
                    ' When OpenWealthTax fails, the code is cleared to 0 so no pending request is
                    ' left for the other window to read.
                    If OpenWealthTax() Then
                        GotoSplSWAndGenRet_4VC = True
                    Else
                        SplSWGenRetFromMainWndw_4VC = 0
                    End If
                End If
            End If
        ElseIf SW_ID = "92E" Then
            ' The 92E branch checks grid cell (7,2) and does no ThisFeatureApplicable check. Its
            ' RetID values carry the "3CEB_" prefix, so plain "PAPERRET" or "ERETURN" sets no code
            ' here.
            If msfg1.get_TextMatrix(7, 2) = "" Then Exit Function
            fbt()
            If fbtflag = 3 Then
                If RetID = "3CEB_PAPERRET" Then
                    SplSWGenRetFromMainWndw_4VC = 3
                ElseIf RetID = "3CEB_ERETURN" Then
                    SplSWGenRetFromMainWndw_4VC = 4
                End If
                If Open3CEB() Then
                    GotoSplSWAndGenRet_4VC = True
                Else
                    SplSWGenRetFromMainWndw_4VC = 0
                End If
            End If
        End If
        ' fbtflag is cleared on the normal path once fbt's result has been used.
        fbtflag = 0
        Exit Function
ErrHandler:
        ' On error the shared code is cleared and the function returns False.
        SplSWGenRetFromMainWndw_4VC = 0
        msglog(VB.Err.Description & Space(10) & "GotoSplSWAndGenRet_4VC", False, True)
    End Function

    ''' <summary>
    ''' Only the tax-audit data-entry tag is handled. Any other tag on this menu array is ignored.
    ''' </summary>
    Public Sub mnuformlineITR_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuformlineITR.Click
        Dim Index As Integer = mnuformlineITR.GetIndex(eventSender)
        On Error GoTo ErrHandler
        Select Case UCase(mnuformlineITR(Index).Tag)
            Case "TAXAUDITDATAENTRY"
                Form3CDToolBarMenuClick()
        End Select
        Exit Sub
ErrHandler:
        msglog(VB.Err.Description & Space(10) & "mnuformlineITR_Click", False, True)
    End Sub

	''' <summary>
	''' The sTag value is compared as given, without upper-casing. ANOTHER_CAERP starts a new
	''' instance of the program. LASTAY_FILE finds the first file that still exists in the
	''' pipe-separated list in grid cell (6,3) and starts the program's own exe with that path
	''' appended to "SELF*#".
	''' </summary>
	Private Sub MnuPYCurrFileOpen_Click(ByRef sTag As String)
		On Error GoTo ErrHandler
		Dim elem(), res, val As String
		Dim n As Integer
		Dim flag As Byte
		Dim i As Integer
        Dim array_position_no As Integer

		val = ""
		Dim myFileSys As Scripting.FileSystemObject
		myFileSys = New Scripting.FileSystemObject

        Select Case sTag
            Case "ANOTHER_CAERP"
                write_featurecount_inuserdata("ANOTHER_CAERP/GST")
                ' When GST_Software = 1, telvanix.exe is started with the GST type in its arguments.
                ' Otherwise this assembly's own exe is started with the bare "SELF*#" argument.
                If GST_Software = 1 Then
                    ShellExecute(Me.Handle.ToInt32, "Open", curdir1 & "\telvanix.exe", "SELF*##Type$GST|", "", SW_SHOWNORMAL)
                Else
                    ShellExecute(Me.Handle.ToInt32, "Open", curdir1 & "\" & My.Application.Info.AssemblyName & ".exe", "SELF*#", "", SW_SHOWNORMAL)
                End If
            Case "LASTAY_FILE"
                write_featurecount_inuserdata("LASTAY_FILE")
                ' With a blank list, the message depends on whether a file is open: 1224 when
                ' curfile is set, otherwise 1223. The code then leaves through EXITHERE, which
                ' releases the FileSystemObject.
                If Trim(msfg1.get_TextMatrix(6, 3)) = "" Then
                    If curfile <> "" Then
                        MsgWelrezo("1224")
                    Else
                        MsgWelrezo("1223")
                    End If
                    GoTo EXITHERE
                End If
                elem = Split(msfg1.get_TextMatrix(6, 3), "|")
                If msfg1.get_TextMatrix(6, 3) = "" Then
                    n = -1
                Else
                    n = UBound(elem)
                End If
                For i = LBound(elem) To n
                    val = elem(i)
                    If Trim(val) <> "" Then
                        array_position_no = InStr(1, val, "?")
                        If array_position_no > 0 Then
                            ' The machine part is compared with pcname() without regard to case.
                            If UCase(pcname()) = UCase(Mid(val, 1, array_position_no - 1)) Then
                                val = Mid(val, array_position_no + 1)
                            Else
                                ' An entry from another machine is kept only when its path
                                ' contains $DataPath$, so that it resolves against the local data
                                ' folder. Otherwise it is dropped.
                                If InStr(1, val, "$DataPath$", CompareMethod.Text) > 0 Then
                                    val = Mid(val, array_position_no + 1)
                                Else
                                    val = ""
                                End If
                            End If
                        End If

                        If val <> "" Then
                            ' The placeholder is replaced case-insensitively with
                            ' data_folder_path.
                            val = Replace(val, "$DataPath$", data_folder_path, Compare:=CompareMethod.Text)
                            ' The first entry whose file exists wins. The loop stops with val
                            ' holding that path, and flag marks the success.
                            If myFileSys.FileExists(val) Then
                                flag = 1
                                Exit For
                            End If
                        End If
                    End If
                Next i

                ' When no entry exists, val may still hold the last path that was tried, but only
                ' the message is shown.
                If flag = 1 Then
                    ShellExecute(Me.Handle.ToInt32, "Open", curdir1 & "\" & My.Application.Info.AssemblyName & ".exe", "SELF*#" & val, "", SW_SHOWNORMAL)
                Else
                    MsgWelrezo("1225") 'Last Accessed File Not Exist
                End If
        End Select
        myFileSys = Nothing
        Erase elem
        Exit Sub
EXITHERE:
        myFileSys = Nothing
        Exit Sub
ErrHandler:
        msglog(VB.Err.Description & Space(10) & "MnuPYCurrFileOpen_Click")
    End Sub

    ''' <summary>
    ''' The Tag is read from MDIItax's menu array, not from this form's. The cash ledger uses the
    ''' default optional arguments, and the other two pass True and False.
    ''' </summary>
    Public Sub mnuGSTLedgers_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler
        Dim sweblink As String
        sweblink = UCase(Trim(CStr(MDIItax.mnuGSTLedgers(Index).Tag)))

        Select Case sweblink
            Case "CASH_LDGR"
                GST_OnlineMenuloginBasedonId("GST_E_CASH_LEDGE")
            Case "CREDIT_LDGR"
                GST_OnlineMenuloginBasedonId("GST_E_CREDIT_LEDGE", , True, False)
            Case "LIABILITY_REG"
                GST_OnlineMenuloginBasedonId("GST_E_LIABILITY_REG", , True, False)
        End Select

        Exit Sub
ErrHandler:
        msglog(VB.Err.Description & Space(10) & "mnuGSTLedgers_Click")
    End Sub
    Public Sub mnuGSTmonth_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTmonth.Click
        Dim Index As Integer = mnuGSTmonth.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' A blank txtname(12) blocks every month, and focus is moved there.
        If Trim(txtname(12).Text) = "" Then
            MsgWelrezo("1670")
            txtname(12).Focus()
            Exit Sub
        End If

        ' For years up to 2020 only, a checked ChkArray(9) with a blank txtname(18) blocks the
        ' month window.
        If ChkArray(9).CheckState = CheckState.Checked And Trim(txtname(18).Text) = "" And ay_First_part <= 2020 Then
            MsgWelrezo("1802")
            txtname(18).Focus()
            txtname(18).SelectionLength = 0
            Exit Sub
        End If

        ' Each tag maps to its calendar month number, not to its menu position. For example,
        ' GST_JULY passes 7 and GST_JAN passes 1.
        Select Case UCase(Trim(CStr(mnuGSTmonth(Index).Tag)))
            Case "GST_JULY"
                OpenGST_SubWindow("GST_MONTH", 7)
            Case "GST_AUG"
                OpenGST_SubWindow("GST_MONTH", 8)
            Case "GST_SEP"
                OpenGST_SubWindow("GST_MONTH", 9)
            Case "GST_OCT"
                OpenGST_SubWindow("GST_MONTH", 10)
            Case "GST_NOV"
                OpenGST_SubWindow("GST_MONTH", 11)
            Case "GST_DEC"
                OpenGST_SubWindow("GST_MONTH", 12)
            Case "GST_JAN"
                OpenGST_SubWindow("GST_MONTH", 1)
            Case "GST_FEB"
                OpenGST_SubWindow("GST_MONTH", 2)
            Case "GST_MAR"
                OpenGST_SubWindow("GST_MONTH", 3)
            Case "GST_APR"
                OpenGST_SubWindow("GST_MONTH", 4)
            Case "GST_MAY"
                OpenGST_SubWindow("GST_MONTH", 5)
            Case "GST_JUN"
                OpenGST_SubWindow("GST_MONTH", 6)
        End Select

        Exit Sub
ErrHandler:
        msglog(VB.Err.Description & Space(10) & "mnuGSTmonth_Click")
    End Sub

    Public Sub mnuGSTotherreg_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler
        ' Same pattern as the ledgers menu. The first option uses the defaults, and the other two
        ' pass True and False.
        Select Case UCase(Trim(CStr(MDIItax.mnuGSTotherreg(Index).Tag)))
            Case "APP_FILL_CLARFCTN"
                GST_OnlineMenuloginBasedonId("GST_APP_FILL_CLARFCTN")
            Case "APP_OPT_COMP"
                GST_OnlineMenuloginBasedonId("GST_APP_OPT_COMP", , True, False)
            Case "TRACK_APP_STATUS"
                GST_OnlineMenuloginBasedonId("GST_TRACK_APP_STATUS", , True, False)
        End Select

        Exit Sub
ErrHandler:
        msglog(VB.Err.Description & Space(10) & "mnuGSTotherreg_Click")
    End Sub

    Public Sub mnuGSTpayment_Click(ByRef Index As Integer)
        On Error GoTo ErrHandler
        ' The Tag is read from MDIItax. Challan creation uses the defaults, and history and saved
        ' challans pass True and False.
        Select Case UCase(Trim(CStr(MDIItax.mnuGSTpayment(Index).Tag)))
            Case "CREATECHALLAN"
                GST_OnlineMenuloginBasedonId("GST_CREATECHALLAN")
            Case "CHALLAN_HISTORY"
                GST_OnlineMenuloginBasedonId("GST_CHALLAN_HISTORY", , True, False)
            Case "SAVED_CHALLAN"
                GST_OnlineMenuloginBasedonId("GST_SAVED_CHALLAN", , True, False)
        End Select

        Exit Sub
ErrHandler:
        msglog(VB.Err.Description & Space(10) & "mnuGSTpayment_Click")
    End Sub

    Public Sub mnuGSTR_1A_ereturnArr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTR_1A_ereturnArr.Click
        Dim Index As Integer = mnuGSTR_1A_ereturnArr.GetIndex(eventSender)
        On Error GoTo ErrHandler
        Dim sweblink As String
        sweblink = UCase(Trim(CStr(Me.mnuGSTR_1A_ereturnArr(Index).Tag)))
        ' The item is disabled while the shared GSTR handler runs, so it can't be clicked again
        ' until the call returns.
        mnuGSTR_1A_ereturnArr(Index).Enabled = False
        mnuGSTRereturnArr_Click_Event("GSTR1A", sweblink)
        mnuGSTR_1A_ereturnArr(Index).Enabled = True
        Exit Sub
ErrHandler:
        msglog(VB.Err.Description & Space(10) & "mnuGSTR_1A_ereturnArr_Click")
    End Sub
    Public Sub mnuGSTR2ereturnArr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTR2ereturnArr.Click
        Dim Index As Integer = mnuGSTR2ereturnArr.GetIndex(eventSender)
        On Error GoTo ErrHandler
        Dim sweblink As String
        sweblink = UCase(Trim(CStr(Me.mnuGSTR2ereturnArr(Index).Tag)))
        mnuGSTR2ereturnArr(Index).Enabled = False
        ' "GSTR2" selects the return type in the shared handler.
        mnuGSTRereturnArr_Click_Event("GSTR2", sweblink)
        mnuGSTR2ereturnArr(Index).Enabled = True
        Exit Sub
ErrHandler:
        msglog(VB.Err.Description & Space(10) & "mnuGSTR2ereturnArr_Click")
    End Sub

    Public Sub mnuGSTR3ereturnArr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTR3ereturnArr.Click
        Dim Index As Integer = mnuGSTR3ereturnArr.GetIndex(eventSender)
        On Error GoTo ErrHandler
        Dim sweblink As String
        ' When CheckDotnetFrameworkVersion returns 0, the full .NET Framework download is offered
        ' and the handler stops before the item is disabled.
        If CheckDotnetFrameworkVersion = 0 Then
            CheckAndDownloadOtherfeature(Me, "DOTNET4Full", False, False)
            Exit Sub
        End If

        sweblink = UCase(Trim(CStr(Me.mnuGSTR3ereturnArr(Index).Tag)))
        mnuGSTR3ereturnArr(Index).Enabled = False
        ' LIA, SETOFF and REF open the FORMGSTR3 window with 3, 4 or 5 as the last argument. Any
        ' other tag goes to the shared handler.
        Select Case sweblink
            Case "LIA"
                frmfbt.formGenCommon(1, "FORMGSTR3", -1, 3)
            Case "SETOFF"
                frmfbt.formGenCommon(1, "FORMGSTR3", -1, 4)
            Case "REF"
                frmfbt.formGenCommon(1, "FORMGSTR3", -1, 5)
            Case "GETDATA"
                Dim rowid As Integer
                ' GETRowNum_Group returns -1 when no GSTR3 row is found, and then nothing is
                ' imported.
                rowid = GETRowNum_Group("GSTR3")
                If rowid <> -1 Then
                    JSONREQ_ImportVAldtn(rowid)
                    frmfbt.msfg1.Focus()
                End If

            Case Else
                mnuGSTRereturnArr_Click_Event("GSTR3", sweblink)
        End Select

        Me.mnuGSTR3ereturnArr(Index).Enabled = True
        Exit Sub
ErrHandler:
        msglog(VB.Err.Description & Space(10) & "mnuGSTR3ereturnArr_Click")
        ' Unlike the other return handlers, this one re-enables the item on the error path too.
        Me.mnuGSTR3ereturnArr(Index).Enabled = True
    End Sub
    Public Sub mnuGSTR4ereturnArr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTR4ereturnArr.Click
        Dim Index As Integer = mnuGSTR4ereturnArr.GetIndex(eventSender)
        On Error GoTo ErrHandler
        Dim sweblink As String
        sweblink = UCase(Trim(CStr(Me.mnuGSTR4ereturnArr(Index).Tag)))
        mnuGSTR4ereturnArr(Index).Enabled = False
        ' "GSTR4" selects the return type in the shared handler. The item is disabled only for the
        ' length of the call.
        mnuGSTRereturnArr_Click_Event("GSTR4", sweblink)
        mnuGSTR4ereturnArr(Index).Enabled = True
        Exit Sub
ErrHandler:
        msglog(VB.Err.Description & Space(10) & "mnuGSTR4ereturnArr_Click")
    End Sub

    Public Sub mnuGSTR5ereturnArr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGSTR5ereturnArr.Click
        Dim Index As Integer = mnuGSTR5ereturnArr.GetIndex(eventSender)
        On Error GoTo ErrHandler
        Dim sweblink As String
        sweblink = UCase(Trim(CStr(Me.mnuGSTR5ereturnArr(Index).Tag)))
        mnuGSTR5ereturnArr(Index).Enabled = False
        ' "GSTR5" is passed to the same shared handler as the other return menus.
        mnuGSTRereturnArr_Click_Event("GSTR5", sweblink)
        mnuGSTR5ereturnArr(Index).Enabled = True
        Exit Sub
ErrHandler:
        msglog(VB.Err.Description & Space(10) & "mnuGSTR5ereturnArr_Click")
    End Sub
#End Region

End Class
