' Runs the GSP e-sign menu action for a GST return form. It checks the form tag and rejects
' stopped months. It then reads the saved e-return status keys to tell whether an earlier upload
' is still pending. Finally it starts GST_UploadProcess in finalise or save mode, passing the mode
' through the shared globals GSTuploadFinalise and GSTuploadDetails, which must be set before that
' call. Two helpers support month checks: one compares a return month with a per-form update date,
' the other pulls a month from a dotted index string.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4
	
	''' <summary>
	''' Tags outside the listed GSTR forms fall through the Select and do nothing.
	''' </summary>
	Public Sub mnuGSPEsign_Click_Event(ByVal GSTRtag As String, Optional ByVal menuType As String = "")
		On Error GoTo ErrHandler
		Dim errorMsg As String
        ' Stays Nothing unless a pending case sets it True; with Option Strict Off, Nothing
        ' evaluates as False at the If below.
        Dim GSThavexist As Object
		Dim resulstr As String

        Select Case UCase(Trim(GSTRtag))
            Case "GSTR1", "GSTR2", "GSTR3", "GSTR4", "GSTR5", "GSTR6", "GSTR7", "GSTR8", "GSTR3B", "GSTR1A"

                GSTRtag = UCase(Trim(GSTRtag))

                ' check whether the return month is stopped or not
                If checkForBlockMonthYearvalidity(GSTRtag, False, False) Then Exit Sub

                ' An earlier upload counts as pending if it is in progress with a reference id, or
                ' if it has a request key and id but no reference id or status.
                If UCase(SetAndGetGST_EreturnStatus("R", GSTRtag, "JSONSTATUS", "")) = "IP" And SetAndGetGST_EreturnStatus("R", GSTRtag, "JSONREFID", "") <> "" Then
                    GSThavexist = True
                Else
                    If Trim(SetAndGetGST_EreturnStatus("R", GSTRtag, "JSONREQUNQKEY", "")) <> "" And Trim(SetAndGetGST_EreturnStatus("R", GSTRtag, "JSONREQID", "")) <> "" Then
                        If Trim(SetAndGetGST_EreturnStatus("R", GSTRtag, "JSONREFID", "")) = "" Or Trim(SetAndGetGST_EreturnStatus("R", GSTRtag, "JSONSTATUS", "")) = "" Then GSThavexist = True
                    End If
                End If
                If GSThavexist Then
                    errorMsg = "1663"
                    'here writing this msg because resulting is coming in gstr1 at the time for run so 
                    If MsgWelrezo(errorMsg) = vbYes Then
                        GSTuploadFinalise = 1
                        ' For GSTR3B this gives "#isSaveType$1|#FormName$GSTR3B|".
                        GSTuploadDetails = "#isSaveType$" & "1" & "|" & "#FormName$" & GSTRtag & "|"
                        GST_UploadProcess()
                    End If
                Else
                    ' The web due-date block is checked only when no submit status has been saved.
                    If UCase(Trim(SetAndGetGST_EreturnStatus("R", GSTRtag, "SUBMITSTS", "", -1, "AFTER_SAVE"))) = "" Then
                        If Not Blck_Ertn_BasdOnWeb_Duedate(GSTRtag) Then Exit Sub
                    End If
                    If UCase(Trim(GSTRtag)) = "GSTR1" Then
                        If menuType = "FILE" Then
                            isgstr1_nireturn = 0
                            ' The nil-return flag becomes 1 only when both formulas return YES;
                            ' otherwise it stays 0.
                            resulstr = Trim(get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("ISGSP_GSTR1_NILRETRNUPLD_ENABLE_VER3.1")))
                            If UCase(resulstr) = "YES" Then
                                resulstr = get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("IS_GSTR1_NIL_RETURN"))
                                If UCase(Trim(resulstr)) = "YES" Then
                                    isgstr1_nireturn = 1
                                Else
                                    isgstr1_nireturn = 0
                                End If
                            End If
                            ' GSTR1 e-return
                            If UCase(SetAndGetGST_EreturnStatus("R", "GSTR1", "PROCDFILE_STATUS", "", -1, "AFTER_SAVE")) <> "IP" Then
                                ' The upload marker is written unless a processed-file run is in
                                ' progress and already has a reference id.
                                SetAndGetGST_EreturnStatus("W", "GSTR1", "JSONUPLOAD", "", -1, "AFTER_SAVE")
                            ElseIf SetAndGetGST_EreturnStatus("R", "GSTR1", "PROCDFILE_REFID", "", -1, "AFTER_SAVE") = "" Then
                                SetAndGetGST_EreturnStatus("W", "GSTR1", "JSONUPLOAD", "", -1, "AFTER_SAVE")
                            End If
                        End If
                    End If
                    ' Fresh uploads use save type 3 with the finalise flag cleared.
                    GSTuploadFinalise = 0
                    GSTuploadDetails = "#isSaveType$" & "3" & "|" & "#FormName$" & GSTRtag & "|"
                    GST_UploadProcess()
                End If
        End Select

		Exit Sub
ErrHandler: 
        Dim msgstr As String = Err.Description & Space(10) & "mnuGSPEsign_Click_Event"
        msglog(msgstr)
	End Sub


	'function to check GST return month update status
    Function Checkvaliddate(GSTRtag As String, sMonthYear As String, GC_ID As String, Optional ByRef GCvalue As String = "") As Boolean
        '------------------------------------------------------------------------
        ' PURPOSE: function to check GST return month update status
        ' GC_ID will have Nill returnnupdate Enable updated 
        '------------------------------------------------------------------------

        On Error GoTo Check
        Dim passStr As String
        Dim hidval As Boolean
        ' GCvalue is ByRef, so a caller can pass the fetched constant back in and avoid a repeat
        ' lookup.
        If Trim(GCvalue) = "" Then GCvalue = GetGlobalConstantValue(GC_ID)

        ''global constant GSTR_NILRETONOUPDATE tells updated on date, and if it is null then this check is false.
        passStr = getArgColVal(GSTRtag, GCvalue)
        hidval = True
        If Trim(passStr) <> "" And Trim(sMonthYear) <> "" Then
            ' If the update date is Mar-2021 and the return month is May-2021, DateDiff gives 2,
            ' which is above 0, so the result is False. The same month or an earlier one gives
            ' True.
            If DateAndTime.DateDiff(DateInterval.Month, CDate(VB6.Format(passStr, "mmm-yyyy")), CDate(VB6.Format(sMonthYear, "mmm-yyyy"))) > 0 Then
                'if it pass gst return month later than update date than not allow to edit.
                Checkvaliddate = False
                Exit Function
            End If
        End If
        Checkvaliddate = hidval
        Exit Function
' An error raised after hidval is set returns True; one raised earlier returns False, the Boolean
' default.
Check:
        passStr = Err.Description & Space(10) & "Checkvaliddate"
        msglog(passStr)
        Checkvaliddate = hidval
    End Function
     Function GetGSTRmonthFromIndex(ByVal sindex As String, ByVal SpacesVal As String) As String
        '------------------------------------------------------------------------
        ' PURPOSE: function to check GST return month index
        '------------------------------------------------------------------------
        On Error GoTo Check
        Dim s As String
        Dim myIndx As String
        Dim sh As String
        myIndx = CStr(InStr(1, "9.80.$M$.00.00.00", "$M$", vbTextCompare))
        s = Mid(sindex, CInt(myIndx))
        ' If no dot follows, Mid gets length -1 and errors, so the handler returns an empty sh.
        sh = Mid(s, 1, InStr(1, s, ".") - 1)

        ' From the 2021 year on, an annual-month token in SpacesVal overrides the month taken from
        ' the index.
        If filemodule.ay_First_part >= 2021 Then
            If Trim(SpacesVal) <> "" Then
                If InStr(1, SpacesVal, "$%GST_MNTH_ANNUAL$%", vbTextCompare) > 0 Then
                    Return getSpaceColSpecialStringValues(SpacesVal, Replace("$%GST_MNTH_ANNUAL$%", "$%", ""), 0)
                End If
            End If
        End If
        Return sh
Check:
        s = Err.Description & Space(10) & "GetGSTRmonthFromIndex"
        msglog(s)
        GetGSTRmonthFromIndex = sh
    End Function

End Module
