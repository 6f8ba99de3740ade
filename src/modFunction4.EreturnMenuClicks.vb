' Opens the GST return preparation form in offline, online-portal or paper mode from menu
' commands, after the block and status checks for each mode. It also builds a marker-tagged string
' of assessee and login details for a command line, removes one column's entry from a delimited
' section of a grid cell, and reports whether a stored e-return status is pending. The online and
' paper handlers first make FRMFBT the active form through frmmain.picNext_Click and stop if the
' switch did not happen. Every routine sends its errors to msglog with the routine's name
' appended.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports System.Threading.Thread
Imports System.Security
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.IO
Imports System.Math
Imports ProgressBar
Partial Module modFunction4

    ''' <summary>
    ''' Offline handler, which does not check the active form. A tag outside the listed returns
    ''' passes through the Select without effect.
    ''' </summary>
    Sub mnuereturnOffline_Click_Event(ByVal MenuTag As String, Optional ByVal ChildwindowIndexRow As Integer = -1)
        On Error GoTo ErrHandler
        Select Case UCase(Trim(MenuTag))
            Case "GSTR1", "GSTR2", "GSTR3", "GSTR4", "GSTR5", "GSTR6", "GSTR7", "GSTR8", "GSTR3B", "GSTR1A", "GSTR9", "GSTR9A", "GSTR9C", "GSTRCMP"
                ' A True result from checkForBlockMonthYearvalidity means the period is blocked,
                ' so nothing opens.
                If checkForBlockMonthYearvalidity(UCase(Trim(MenuTag)), True, False) Then
                    Exit Sub
                End If
                ' This test and the one below compare the raw MenuTag, while the Select uses the
                ' trimmed upper-case value. A lower-case or padded tag therefore passes the Select
                ' but takes the final Else branch.
                If MenuTag = "GSTRCMP" Then
                    ' The global FORMGSTR3B_Ereturn is set only for the duration of this call and
                    ' cleared right after, so formGenCommon sees "GSTRCMP_SAVE" only while this
                    ' form is opened.
                    FORMGSTR3B_Ereturn = "GSTRCMP_SAVE"
                    Call frmfbt.formGenCommon(0, "FORMGSTRCMP", -1, 0, True)
                    FORMGSTR3B_Ereturn = ""
                    Exit Sub
                End If
                ' The first argument 1 selects offline mode. The fourth argument is 0 for these
                ' returns and 1 for all other listed returns.
                If MenuTag = "GSTR3B" Or MenuTag = "GSTR4" Or MenuTag = "GSTR9" Or MenuTag = "GSTR9A" Or MenuTag = "GSTR9C" Or MenuTag = "GSTR7" Or MenuTag = "GSTRCMP" Then
                    'offline mode with 1
                    Call frmfbt.formGenCommon(1, "FORM" & UCase(Trim(MenuTag)), ChildwindowIndexRow, 0, True)
                Else
                    Call frmfbt.formGenCommon(1, "FORM" & UCase(Trim(MenuTag)), ChildwindowIndexRow, 1, True)
                End If
        End Select

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuereturnOffline_Click_Event", False, True)
    End Sub
    Sub mnuGSPereturn_Click_Event(ByVal MenuTag As String, Optional ByVal ChildwindowIndexRow As Integer = -1)
        On Error GoTo ErrHandler
        ' Tries once to move to FRMFBT and aborts if the form still is not active.
        If CurActiveForm <> "FRMFBT" Then
            Call frmmain.picNext_Click(Nothing, New EventArgs)
            If CurActiveForm <> "FRMFBT" Then
                Exit Sub
            End If
        End If
        Select Case UCase(Trim(MenuTag))
            Case "GSTR1", "GSTR2", "GSTR3", "GSTR4", "GSTR5", "GSTR6", "GSTR7", "GSTR8", "GSTR3B", "GSTR1A"
                If checkForBlockMonthYearvalidity(UCase(Trim(MenuTag)), True, False) Then
                    Exit Sub
                End If
                'Offline modeshould be prompted here, ONLY WHEN USER SELECTS ON EREURN MENU AS OFFLINE
                GST_Ereturn_Offline = 0
                ' Before opening, the online mode flag is cleared. A stored FILESTS of "P" stops
                ' the command with message 1692, and a SUBMITSTS of "P" below stops it with
                ' message 1698.
                If UCase(Trim(SetAndGetGST_EreturnStatus("R", UCase(Trim(MenuTag)), "FILESTS", "", -1, "AFTER_SAVE", Nothing, 0, False))) = "P" Then
                    MsgWelrezo("1692", "", "", "")
                    Exit Sub
                End If
                If UCase(Trim(SetAndGetGST_EreturnStatus("R", UCase(Trim(MenuTag)), "SUBMITSTS", "", -1, "AFTER_SAVE", Nothing, 0, False))) = "P" Then
                    MsgWelrezo("1698", "", "", "")
                    Exit Sub
                End If
                Call frmfbt.formGenCommon(1, "FORM" & UCase(Trim(MenuTag)), ChildwindowIndexRow, 0, True)
        End Select
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuGSPereturn_Click_Event", False, True)
    End Sub
    Sub mnuPaperReturn_Click_Event(ByVal MenuTag As String, Optional ByVal FullPaprreturn As Boolean = True, Optional ByVal quarter_index As String = "")
        On Error GoTo ErrHandler
        Dim OnlineReturnBlock As Boolean
        If CurActiveForm <> "FRMFBT" Then
            Call frmmain.picNext_Click(Nothing, New EventArgs)
            If CurActiveForm <> "FRMFBT" Then
                Exit Sub
            End If
        End If
        ' Either feature block can cancel the paper return before any form work starts.
        If ModFilter.BlockFeatures("GSTRPAPERRETURN", MenuTag, True) Then Exit Sub
        If BlockFeature_onQuertrcase(MenuTag, "") Then
            Exit Sub
        End If
        ' For the composition edition, a non-empty quarter_index is pushed into the grid before
        ' the form opens.
        If UCase(Trim(special_sw_name)) = "GSTCOMPOSITION" Then
            If quarter_index <> "" Then
                SetQuarterIndex_grid(quarter_index)
            End If
        End If
        Select Case UCase(Trim(MenuTag))
            Case "GSTR1", "GSTR2", "GSTR3", "GSTR4", "GSTR5", "GSTR6", "GSTR7", "GSTR8", "GSTR3B", "GSTR9", "GSTR9A", "GSTR9C", "GSTRCMP"
                ' CheckMethodtypefromweb is expected to set OnlineReturnBlock. A True value stops
                ' the paper return.
                CheckMethodtypefromweb(OnlineReturnBlock, "PAPR_RTRN_FULL", UCase(Trim(MenuTag)), "WEB")
                If OnlineReturnBlock = True Then
                    Exit Sub

                End If
                ' Mode 0 opens the paper form. The form name here uses MenuTag as passed, not
                ' trimmed or upper-cased.
                Call frmfbt.formGenCommon(0, "FORM" & MenuTag, -1, 0, FullPaprreturn)

        End Select

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnuPaperReturn_Click_Event", False, True)
    End Sub

    ''' <summary>
    ''' Returns "$KEY%value$KEY%" pairs joined together. The ByRef flags only choose which pairs
    ''' carry data or appear.
    ''' </summary>
    Public Function GST_GetBasicDetailsForCmdLine(Optional ByRef AvoidMonthPeriod As Boolean = False, Optional ByRef avoid_finyear As Boolean = False) As String
        On Error GoTo ErrHandler
        Dim AsseeGSTIN As String
        Dim GST_Username As String
        Dim GST_Password As String
        Dim Gst_Assesseename As String
        Dim GST_MONTH As String
        Dim GST_PERIOD As String
        Dim GST_FINYEAR As String
        Dim NeedToCopyPaswordtoStaticControl As Boolean

        GST_Username = ""
        GST_Password = ""
        AsseeGSTIN = ""
        GST_MONTH = ""
        GST_PERIOD = ""
        NeedToCopyPaswordtoStaticControl = False

        Gst_Assesseename = frmmain.txtname(xlFilterNoFill).Text

        ' The GSTIN comes from a grid formula with every space removed.
        AsseeGSTIN = Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", "")

        ' Fills the username and password for this GSTIN and reports whether the password must
        ' also be copied to a static control.
        GetGSTLogin_usernameAndPwd(AsseeGSTIN, GST_Username, GST_Password, "", False, False, NeedToCopyPaswordtoStaticControl)

        ' With AvoidMonthPeriod True, month and period stay empty, but their marker pairs are
        ' still written.
        If AvoidMonthPeriod = False Then
            GST_MONTH = gst_get_monthname_or_annual()
            GST_PERIOD = GST_CurRetFilingPeriod()
        End If

        ' Each value sits between two identical markers; for example, a username U gives
        ' "$GST_Username%U$GST_Username%". The handle of txtname(10) is sent as an integer, and
        ' GSTIN_LEGAL is read from grid cell (7, 24).
        GST_GetBasicDetailsForCmdLine = "$GST_Assesseename%" & Gst_Assesseename & "$GST_Assesseename%$AssesseGSTIN%" & AsseeGSTIN & "$AssesseGSTIN%$GST_Username%" & GST_Username & "$GST_Username%$GST_Password%" & GST_Password & "$GST_Password%$GST_MONTH%" & GST_MONTH & "$GST_MONTH%$SARALTDSTXTHWND%" & frmmain.txtname(10).Handle.ToInt32 & "$SARALTDSTXTHWND%" & "$GSTIN_LEGAL%" & frmmain.msfg1.TextMatrix(7, 24) & "$GSTIN_LEGAL%" & "$GST_PERIOD%" & GST_PERIOD & "$GST_PERIOD%"
        If avoid_finyear = False Then
            ' The financial year is ay_First_part, a hyphen, then the two characters at positions
            ' 8 and 9 of AssYear.
            GST_FINYEAR = ay_First_part & "-" & Mid(AssYear, 8, 2)
            GST_GetBasicDetailsForCmdLine = GST_GetBasicDetailsForCmdLine & "$GST_FINYEAR%" & GST_FINYEAR & "$GST_FINYEAR%"
        End If
        ' The copy flag is added only when the login lookup asked for it.
        If NeedToCopyPaswordtoStaticControl = True Then
            GST_GetBasicDetailsForCmdLine = GST_GetBasicDetailsForCmdLine & "$COPY_PWTOSTATIC%YES$COPY_PWTOSTATIC%"
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GST_GetBasicDetailsForCmdLine", False, True)
    End Function
    Public Sub RemoveSpecialIO_FromValueCol(ByVal msfg_src As AxwingridCAERPV1.Axwingrid, ByVal iRow As Integer, ByVal iCol As Integer)
        'to remove special if any of the IO_FROM_EXPR_COL (iCol) value from value col
        On Error GoTo ErrHandler

        Dim specialstring As String
        Dim specialdeleted_string As String

        Dim detailstring As String

        Dim FUCase As String

        ' Column 20 holds a detail string whose special part lies between two "±I±" markers, with
        ' entries such as "^5|y^" keyed by column number.
        detailstring = Trim(msfg_src.TextMatrix(iRow, 20))
        If InStr(1, detailstring, "±I±") > 0 Then
            ' Worked case: for "abc±I±^3|x^^5|y^±I±def", this step keeps the text from the first
            ' marker on, and the next step takes the text between the markers, "^3|x^^5|y^".
            ' Without a closing marker, the length becomes negative and the error handler runs.
            specialstring = Mid(detailstring, InStr(1, detailstring, "±I±", CompareMethod.Text))
            specialstring = Mid(specialstring, 4, InStr(4, specialstring, "±I±", CompareMethod.Text) - 4)
            FUCase = "^" & CStr(iCol) & "|"
            If InStr(1, specialstring, FUCase) > 0 Then
                specialdeleted_string = Mid(specialstring, InStr(1, specialstring, FUCase, CompareMethod.Text))
                ' With iCol 5, the entry is cut from "^5|" up to its closing "^", giving "^5|y^".
                ' Removing it leaves "^3|x^", and the cell becomes "abc±I±^3|x^±I±def".
                FUCase = Mid(specialdeleted_string, 1, InStr(Len(FUCase) + 1, specialdeleted_string, "^", CompareMethod.Text))
                ' Replace removes every identical copy of that entry, not only the first.
                specialdeleted_string = Replace(specialstring, FUCase, "", , , CompareMethod.Text)

                detailstring = Replace(detailstring, "±I±" & specialstring & "±I±", "±I±" & specialdeleted_string & "±I±")
                msfg_src.TextMatrix(iRow, 20) = detailstring
            End If

        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "RemoveSpecialIO_FromValueCol", False, True)
    End Sub
    Public Function CheckGST_EreturnStatus(ByVal frmname As String, ByVal EreturnStage As String, Optional ByVal fbtRowNo As Integer = -1) As String
        On Error GoTo ErrHandler
        Dim EretBasicId_forStsCheck As Integer
        Dim EretStatusColStr, EreturnHistoryColstring, tempStatusstr As String
        '1. P - pending - It get set when user prepare file at app end
        '2. PE - Pending for EVC only for GSTR_7
        'Other status not set any restriction
        CheckGST_EreturnStatus = ""
        EreturnHistoryColstring = ""
        EretStatusColStr = ""
        ' The "Form_" prefix is removed regardless of case, so either form name style resolves to
        ' the same return.
        frmname = Replace(frmname, "Form_", "", 1, -1, CompareMethod.Text)
        If Trim(frmname) = "" Or Trim(EreturnStage) = "" Then
            Exit Function
        End If
        ' Only the SAVE stage maps to the JSON status column and its history column.
        If UCase(Trim(EreturnStage)) = "SAVE" Then
            EretStatusColStr = "JSONSTATUS"
            EreturnHistoryColstring = "JSONSTATUS_HISTORY"
        End If

        EretBasicId_forStsCheck = 35

        ' The current status is read first. The history column is consulted only when the current
        ' status is neither P nor PE.
        tempStatusstr = UCase(Trim(getSpaceColSpecialStringValues(SetAndGetGST_EreturnStatus("R", frmname, "", "", fbtRowNo, "", Nothing, 0, False), EretStatusColStr, 0)))
        If Trim(tempStatusstr) = "" Or (tempStatusstr <> "P" And tempStatusstr <> "PE") Then
            tempStatusstr = UCase(Trim(getSpaceColSpecialStringValues(SetAndGetGST_EreturnStatus("R", frmname, "", "", fbtRowNo, "", Nothing, 0, False), EreturnHistoryColstring, 0)))
            ' The history is searched only when it contains a semicolon. For "S;P;A", the wrapped
            ' ";S;P;A;" contains ";P;" and yields P, and P is tested before PE.
            If InStr(1, tempStatusstr, ";") > 0 Then
                If InStr(1, ";" & tempStatusstr & ";", ";P;", CompareMethod.Text) > 0 Then
                    'consider as P
                    tempStatusstr = "P"
                ElseIf InStr(1, ";" & tempStatusstr & ";", ";PE;", CompareMethod.Text) > 0 Then
                    'consider as PE
                    tempStatusstr = "PE"
                End If
            End If
        End If
        ' Any result other than P or PE is returned as an empty string.
        If tempStatusstr = "P" Or tempStatusstr = "PE" Then
            CheckGST_EreturnStatus = tempStatusstr
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckGST_EreturnStatus", False, True)
    End Function
End Module
