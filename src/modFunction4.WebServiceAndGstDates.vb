' Handles three jobs: the visibility of the recent-files menu, reporting each form once to an
' upload-count web service, and two GST date checks for grid entry. SendDetailsToWebService keeps
' a pipe-delimited record of forms already reported. It calls UpdateInWebservice only for a form
' missing from that record, and adds the form only when the call returns "SUCESS". The two
' validators read the period month from the main grid's selected row and work out a period end,
' plus a start for some types, from the return periodicity. They return an empty string when the
' date passes, or the message to show. Every routine logs its errors through msglog instead of
' raising them.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop.Excel
Imports wingrid
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports AxwingridCAERPV1
Imports wingridCAERPV1
Imports System.Web

Partial Module modFunction4
    ''' <summary>
    ''' The loop starts at index 1 and stops at Count - 1, so the item at index 0 keeps its current
    ''' visibility; any error is logged, not raised.
    ''' </summary>
    Public Sub Recentmenuvisibility(ByVal Visible As Boolean)
        Dim iCtr, lastrow As Integer
        On Error GoTo ErrHandler
        For iCtr = 1 To frmmain.mnuRecentList.Count - 1
            frmmain.mnuRecentList.Item(iCtr).Visible = Visible
        Next
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Recentmenuvisibility", False, True)
    End Sub
    ''' <summary>
    ''' Always returns ""; its effect is the report sent and the updated record of reported forms.
    ''' With GST_Software = 1 the record lives in the store read and written by readwrite_GSTcomp;
    ''' otherwise it lives in main grid cell (7,4).
    ''' </summary>
    Public Function SendDetailsToWebService(ByVal sFormname As String) As String
        Dim strDetails As String
        Dim strRet As String
        SendDetailsToWebService = ""
        Dim monthno As String
        On Error GoTo ErrHandler
        If Trim(sFormname) = "" Then Exit Function
        If GST_Software = 1 Then
            strDetails = Trim(readwrite_GSTcomp("R", 2, 1, "", "", "", 0, Nothing, ""))
        Else
            strDetails = Trim(frmmain.msfg1.TextMatrix(7, 4))
            ' ay_First_part is compared here as text against "2020" and "2023".
            If ay_First_part >= "2020" And ay_First_part <= "2023" Then
                If InStr(1, sFormname, "ITR", CompareMethod.Text) > 0 Then
                    Dim sOrstatus As String
                    ' For ITR forms in these years, the formula yields the return status. An
                    ' "Updated Return" status gets a "U" suffix, so it is reported and recorded
                    ' apart from the original form of the same name.
                    sOrstatus = get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]")
                    If UCase(Trim(sOrstatus)) = "UPDATED RETURN" Then
                        sFormname = sFormname & "U"
                    End If
                End If
            End If
        End If
        ' Wrapping the name in pipes makes the test match whole entries only, so with a record of
        ' "|ITR12|" a call for "ITR1" is still sent.
        If InStr(1, strDetails, "|" & sFormname & "|", CompareMethod.Text) = 0 Then
            Dim sForm As String
            ' GST sends the name plus the month from RetrunMonthNumber and "_Save", but the record
            ' stores only the bare name, so once a form is recorded no later month of it is sent.
            If GST_Software = 1 Then
                monthno = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
                monthno = RetrunMonthNumber(monthno)
                sForm = sFormname & "_" & monthno & "_Save"
            Else
                sForm = sFormname
            End If
            strRet = UpdateInWebservice(sForm, False, "")
            If strRet = "SUCESS" Then
                ' An empty record starts as "|", so the first entry becomes "|GSTR1|" and keeps
                ' the leading and trailing pipes that the check above relies on.
                If strDetails = "" Then strDetails = "|"
                strDetails = strDetails & sFormname & "|"
                If GST_Software = 1 Then
                    readwrite_GSTcomp("W", 2, 1, "", strDetails, "", 0, Nothing, "")
                Else
                    frmmain.msfg1.TextMatrix(7, 4) = strDetails
                End If
            End If
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "FrmEret_SendDetailsToWebService", False, True)
    End Function
    ''' <summary>
    ''' Returns the service's RETURNVAL, "SUCESS" from the local text path, or "" when nothing is
    ''' sent or any step throws.
    ''' </summary>
    Public Function UpdateInWebservice(ByVal sFormname As String, Optional ByVal from_txt As Boolean = False, _
                                       Optional ByVal txt_content As String = "") As String
        Dim objWeb As winInSecondary.ReturnUploadCountSoapClient
        Dim StrWebUrl As String
        Dim strupload As String
        Dim objDetails As winInSecondary.ReqResult
        UpdateInWebservice = ""
        Try
            objWeb = New winInSecondary.ReturnUploadCountSoapClient
            Dim strRet As String = ""
            Dim t1 As TimeSpan
            'this upload cnt is only for fback
            If Val(frmmain.Label1(13).Text) <> 0 AndAlso BigFirmLic <= 0 Then
                'Febrary - 2022 - avoid calling webservice if attempt limit exceeded
                If CheckWebfeatureBlocked_new("AVOID_RETURNUPLOADCOUNT", "UPLOADCOUNT", False, "") = False Then
                    ' Reached only when Label1(13) holds a nonzero value, BigFirmLic <= 0 and the
                    ' feature check reports not blocked. Each key=value pair is preceded by "$s$",
                    ' so the payload begins with the separator:
                    ' "$s$SL_NO=<serial>$s$FORM=<form>$s$AY=<year>".
                    strRet = strRet & "$s$" & "SL_NO=" & frmmain.Label1(13).Text
                    strRet = strRet & "$s$" & "FORM=" & sFormname
                    strRet = strRet & "$s$" & "AY=" & AssYear
                    ' A call made from text adds a flag and the previous upload text to the
                    ' payload.
                    If from_txt Then
                        strRet = strRet & "$s$From_txt=TRUE"
                        strRet = strRet & "$s$old_uploaddata=" & txt_content
                    End If
                    'New return validation count--Febrary-2022
                    strupload = getURL(False, False, True, 5000, "")
                    ' The default client made at the start is closed before it is replaced. The
                    ' address is the getURL result plus "/ReturnUploadCount.asmx", and the default
                    ' endpoint is used when that URL is empty or building the client throws.
                    CloseServiceClient(objWeb)
                    If Trim(strupload) <> "" Then
                        Try
                            StrWebUrl = strupload & "/" & "ReturnUploadCount.asmx"
                            objWeb = New winInSecondary.ReturnUploadCountSoapClient("ReturnUploadCountSoap", New System.ServiceModel.EndpointAddress(StrWebUrl))
                        Catch ex As Exception
                            objWeb = New winInSecondary.ReturnUploadCountSoapClient
                        End Try
                    Else
                        objWeb = New winInSecondary.ReturnUploadCountSoapClient
                    End If
                    ' With a 5-second operation timeout, a slow service makes the call throw; the
                    ' outer Catch logs it and the function returns "".
                    t1 = New System.TimeSpan(0, 0, 5)
                    objWeb.InnerChannel.OperationTimeout = t1
                    ' The payload is encrypted with AsciiEncrypt, and the service's RETURNVAL
                    ' passes through unchanged; only "SUCESS", spelled that way, makes the caller
                    ' record the form.
                    objDetails = objWeb.EretrunUpCnt(AsciiEncrypt(strRet, 0, "UpdateInWebservice"), "ERETURNUPLOAD")
                    UpdateInWebservice = objDetails.RETURNVAL
                Else
                    ' When the feature is blocked, a normal call writes the upload to the local
                    ' record "Upload_" & AssYear and reports success so the caller still records
                    ' the form; a from_txt call returns "".
                    If from_txt = False Then
                        update_uploadcount_totxt("Upload_" & AssYear, sFormname)
                        UpdateInWebservice = "SUCESS"
                    End If
                End If
            End If

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "UpdateInWebservice", False, True)
        Finally
            ' Runs on every path, so whichever client is current at that point is closed,
            ' including after an exception.
            CloseServiceClient(objWeb)
        End Try

    End Function
    ''' <summary>
    ''' Returns "" when the date passes, when GST_Software is not 1, or when dtype starts with
    ''' neither "DG" nor "DH". DG needs the date between a start and the period end; DH needs it on
    ''' or before the period end.
    ''' </summary>
    Public Function GST_Date_DG_DH_Validation(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal dtype As String, ByVal strTxt As String) As String
        On Error GoTo ErrHandler
        Dim bal As String
        Dim iRetval As Integer
        Dim arrlen As Integer
        Dim GSTPeriod_temp As String
        Dim GSTPeriod As String = ""
        Dim construct_mnth As String
        Dim construct_yr As Short
        Dim month_int As Integer
        bal = ""
        GST_Date_DG_DH_Validation = ""
        If GST_Software <> 1 Then
            Exit Function
        End If
        If special_sw_name <> "GSTANNUAL" Then
            Dim strParGroupId As String
            Dim Gstrtn As String
            ' The source of periodicity depends on the parent group id in column 27 of the
            ' selected sub-grid row: GSTR1 reads GST_RET_PERIODICITY, any other reads
            ' GST_RET_PERIOD_OTHERS. Only "QUARTERLY" switches to the quarter logic.
            strParGroupId = UCase(Trim(getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(rowselsub, 27), "PARENTGRPID", 3)))
            If strParGroupId = "GSTR1" Then
                Gstrtn = get_result_from_formula(msfg1, GetGlobalConstantValue("GST_RET_PERIODICITY", ""))
            Else
                Gstrtn = get_result_from_formula(msfg1, GetGlobalConstantValue("GST_RET_PERIOD_OTHERS", ""))
            End If

            If UCase(Trim(Gstrtn)) = "QUARTERLY" Then iRetval = 1

            GSTPeriod_temp = Trim(frmmain.msfg1.TextMatrix(rowselmain, 8))
            GSTPeriod_temp = Mid(GSTPeriod_temp, InStr(1, GSTPeriod_temp, ".") + 1)
            GSTPeriod_temp = Mid(GSTPeriod_temp, InStr(1, GSTPeriod_temp, ".") + 1)
            construct_yr = Mid(GSTPeriod_temp, 1, InStr(1, GSTPeriod_temp, ".") - 1)
            ' Months 1–3 fall in the next calendar year, so arrlen becomes ay_First_part + 1 for
            ' them: with 2021, month 3 gives 2022 and month 6 gives 2021.
            arrlen = ay_First_part
            If construct_yr < 4 Then
                arrlen = arrlen + 1
            End If
            ' datevalidity gives "" for input it cannot accept, which ends the check with the
            ' generic message.
            strTxt = datevalidity(strTxt, 0, 0)
            If strTxt = "" Then
                GST_Date_DG_DH_Validation = "Please Enter Valid Date."
                Exit Function
            End If

            month_int = Month(strTxt)
            ' Under quarterly returns, only quarter-end months 3, 6, 9 and 12 give a range, from
            ' the quarter's first day to the day from totaldays. For month 6 in 2021 that is
            ' 01-Apr-2021 to <days>-Jun-2021.
            If iRetval = 1 Then
                Select Case construct_yr
                    Case 3
                        construct_mnth = totaldays(3, Mid(AssYear, 3, 2))
                        bal = construct_mnth & "-Mar-" & arrlen
                        GSTPeriod = "01-Jan-" & arrlen
                    Case 6
                        construct_mnth = totaldays(6, Mid(AssYear, 3, 2))
                        bal = construct_mnth & "-Jun-" & arrlen
                        GSTPeriod = "01-Apr-" & arrlen
                    Case 9
                        construct_mnth = totaldays(9, Mid(AssYear, 3, 2))
                        bal = construct_mnth & "-Sep-" & arrlen
                        GSTPeriod = "01-Jul-" & arrlen
                    Case 12
                        construct_mnth = totaldays(12, Mid(AssYear, 3, 2))
                        bal = construct_mnth & "-Dec-" & arrlen
                        GSTPeriod = "01-Oct-" & arrlen
                    Case Else
                        ' Under quarterly returns, other months get a range only from 2020 on and
                        ' only when main grid cell (7,19) is "REGULAR SUPPLIER". Otherwise bal
                        ' stays "". The range uses a numeric month, as in "01-5-2021" to
                        ' "<days>-5-2021".
                        If ay_First_part >= 2020 Then
                            'New GST Return Reporting LOGIC AS PER CA structure
                            If UCase(Trim(frmmain.msfg1.TextMatrix(7, 19))) = "REGULAR SUPPLIER" Then
                                If construct_yr < 4 Then
                                    construct_mnth = totaldays(construct_yr, Mid(AssYear, 8))
                                Else
                                    construct_mnth = totaldays(construct_yr, Mid(AssYear, 3, 2))
                                End If
                                bal = construct_mnth & "-" & construct_yr & "-" & arrlen
                                GSTPeriod = "01-" & construct_yr & "-" & arrlen
                            End If
                        End If

                End Select
            Else
                ' For non-quarterly returns the range is the selected month itself. The year
                ' suffix passed to totaldays comes from a different part of AssYear for months 1–3
                ' than for the rest.
                If construct_yr < 4 Then
                    construct_mnth = totaldays(construct_yr, Mid(AssYear, 8))
                Else
                    construct_mnth = totaldays(construct_yr, Mid(AssYear, 3, 2))
                End If
                bal = construct_mnth & "-" & construct_yr & "-" & arrlen
                GSTPeriod = "01-" & construct_yr & "-" & arrlen
            End If
            ' Both bounds are normalised by datevalidity before CDate compares them with the
            ' entered date.
            bal = datevalidity(bal, 0, 0)
            GSTPeriod = datevalidity(GSTPeriod, 0, 0)
            ' DG ignores the computed period start: the lower bound is fixed at 01-Jul-2017, so
            ' any date from then up to the period end passes. DH checks only the upper bound.
            If Mid(Trim(dtype), 1, 2) = "DG" Then
                'GST Actuals has been starting 01-Jul-2017
                GSTPeriod = "01-Jul-2017"
                If CDate(strTxt) < CDate(GSTPeriod) Or CDate(strTxt) > CDate(bal) Then
                    GST_Date_DG_DH_Validation = "Date should be between " & GSTPeriod & " and " & bal & "."
                    ' A non-empty message from GetMsg_SpacesCol for this column replaces the
                    ' default text.
                    Dim strTooltipText As String = GetMsg_SpacesCol(msfg1, False, GSTPeriod, bal)
                    If strTooltipText <> "" Then
                        GST_Date_DG_DH_Validation = strTooltipText
                    End If
                    Exit Function
                End If
            ElseIf Mid(Trim(dtype), 1, 2) = "DH" Then
                If CDate(strTxt) > CDate(bal) Then
                    GST_Date_DG_DH_Validation = "Date should be on or before " & bal & "."
                    Dim strTooltipText As String = GetMsg_SpacesCol(msfg1, False, "", bal)
                    If strTooltipText <> "" Then
                        GST_Date_DG_DH_Validation = strTooltipText
                    End If
                    Exit Function
                End If
            End If
        Else
            strTxt = datevalidity(strTxt, 0, 0)
            If strTxt = "" Then
                GST_Date_DG_DH_Validation = "Please Enter Valid Date."
                Exit Function
            End If
            ' For GSTANNUAL the end is 31 March of the year at characters 6–9 of AssYear, whatever
            ' row is selected.
            bal = "31-mar-" & Mid(AssYear, 6, 4)
            bal = datevalidity(bal, 0, 0)
            If Mid(Trim(dtype), 1, 2) = "DG" Then
                GSTPeriod = "01-Jul-2017"
                GSTPeriod = datevalidity(GSTPeriod, 0, 0)
                If CDate(strTxt) < CDate(GSTPeriod) Or CDate(strTxt) > CDate(bal) Then
                    GST_Date_DG_DH_Validation = "Date should be between " & GSTPeriod & " and " & bal & "."
                    Dim strTooltipText As String = GetMsg_SpacesCol(msfg1, False, GSTPeriod, bal)
                    If strTooltipText <> "" Then
                        GST_Date_DG_DH_Validation = strTooltipText
                    End If
                    Exit Function
                End If
            ElseIf Mid(Trim(dtype), 1, 2) = "DH" Then
                If CDate(strTxt) > CDate(bal) Then
                    GST_Date_DG_DH_Validation = "Date should be on or before " & bal & "."
                    Dim strTooltipText As String = GetMsg_SpacesCol(msfg1, False, "", bal)
                    If strTooltipText <> "" Then
                        GST_Date_DG_DH_Validation = strTooltipText
                    End If
                    Exit Function
                End If
            End If
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GST_Date_DG_DH_Validation", False, True)
    End Function
    ''' <summary>
    ''' The allowed range runs from 01-Jul-2017 to the end of the period before the selected one:
    ''' the previous quarter for quarterly returns, otherwise the previous month. "" means the date
    ''' passes.
    ''' </summary>
    Public Function GST_Date_DJ_Validation(ByVal msfg1 As Object, ByVal dtype As String, ByVal strTxt As String) As String
        On Error GoTo err_gst_date
        Dim gstr_ret As String = ""
        Dim month_int, construct_yr As Integer
        Dim construct_mnth As String
        Dim arrlen As Integer
        Dim GSTPeriod As String
        Dim GSTPeriod_temp As String
        Dim strMonthPos As String
        Dim iRetval As Integer
        Dim bal As String
        Dim prev_month As Integer
        Dim TempYear As Integer
        bal = ""
        GST_Date_DJ_Validation = ""
        If GST_Software <> 1 Then Exit Function
        Dim strParGroupId As String
        strParGroupId = UCase(Trim(getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(rowselsub, 27), "PARENTGRPID", 3)))
        GSTPeriod_temp = Trim(frmmain.msfg1.TextMatrix(rowselmain, 8))
        ' The month's position comes from locating "$M$" in the template "9.80.$M$.00.00.00",
        ' which is 6. Mid therefore starts at the third segment, and "9.80.06.00.00.00" yields 6
        ' through Val.
        strMonthPos = InStr(1, "9.80.$M$.00.00.00", "$M$", CompareMethod.Text)
        GSTPeriod_temp = Mid(GSTPeriod_temp, CInt(strMonthPos))
        construct_yr = Val(Mid(GSTPeriod_temp, 1, InStr(1, GSTPeriod_temp, ".") - 1))
        ' For GSTR1, periodicity is read only before 2020 or from month 4 on in 2020; otherwise
        ' gstr_ret stays empty and the month-by-month path applies.
        If strParGroupId = "GSTR1" Then
            If ay_First_part < 2020 Or (ay_First_part = 2020 And construct_yr >= 4) Then
                gstr_ret = get_result_from_formula(msfg1, GetGlobalConstantValue("GST_RET_PERIODICITY", ""))
            End If
        Else
            gstr_ret = get_result_from_formula(msfg1, GetGlobalConstantValue("GST_RET_PERIOD_OTHERS", ""))
        End If
        If UCase(Trim(gstr_ret)) = "QUARTERLY" Then iRetval = 1
        ' Unlike the DG/DH check, arrlen is not moved forward for months 1–3.
        arrlen = ay_First_part
        strTxt = datevalidity(strTxt, 0, 0)
        If strTxt = "" Then
            GST_Date_DJ_Validation = "Please Enter Valid Date."
            Exit Function
        End If
        'GST Actuals has been starting 01-Jul-2017
        GSTPeriod = "01-Jul-2017"
        ' Under quarterly returns, bal is the last day of the previous quarter: month 3 gives
        ' December, 6 gives March, 9 gives June, 12 gives September, all in year arrlen. Month 9
        ' in 2021 gives <days>-Jun-2021.
        If iRetval = 1 Then
            Select Case construct_yr
                Case 3
                    construct_mnth = totaldays(12, Mid(CStr(arrlen), 3, 2))
                    bal = construct_mnth & "-Dec-" & arrlen
                Case 6
                    construct_mnth = totaldays(3, Mid(CStr(arrlen), 3, 2))
                    bal = construct_mnth & "-Mar-" & arrlen
                Case 9
                    construct_mnth = totaldays(6, Mid(CStr(arrlen), 3, 2))
                    bal = construct_mnth & "-Jun-" & arrlen
                Case 12
                    construct_mnth = totaldays(9, Mid(CStr(arrlen), 3, 2))
                    bal = construct_mnth & "-Sep-" & arrlen
                Case Else
                    If ay_First_part >= 2020 Then
                        'New GST Return Reporting LOGIC AS PER CA structure
                        If UCase(Trim(frmmain.msfg1.TextMatrix(7, 19))) = "REGULAR SUPPLIER" Then
                            ' Same previous-month rule as the non-quarterly path, used here only
                            ' from 2020 on for a "REGULAR SUPPLIER".
                            If construct_yr = 1 Then
                                prev_month = 12
                            Else
                                prev_month = construct_yr - 1
                            End If
                            If prev_month < 3 Then
                                TempYear = Val(Mid(AssYear, 6))
                            Else
                                TempYear = arrlen
                            End If
                            construct_mnth = totaldays(prev_month, Mid(CStr(TempYear), 3, 2))
                            bal = construct_mnth & "-" & prev_month & "-" & TempYear
                        End If
                    End If
            End Select
        Else
            ' The previous month wraps from 1 to 12. Previous months 1 and 2 take their year from
            ' Val(Mid(AssYear, 6)), others from arrlen: month 3 gives month 2 with the AssYear
            ' year, and month 1 gives month 12 in arrlen.
            If construct_yr = 1 Then
                prev_month = 12
            Else
                prev_month = construct_yr - 1
            End If
            If prev_month < 3 Then
                TempYear = Val(Mid(AssYear, 6))
            Else
                TempYear = arrlen
            End If
            construct_mnth = totaldays(prev_month, Mid(CStr(TempYear), 3, 2))
            bal = construct_mnth & "-" & prev_month & "-" & TempYear
        End If
        ' Only bal goes through datevalidity; the 01-Jul-2017 lower bound is given to CDate as the
        ' literal text.
        bal = datevalidity(bal, 0, 0)
        'GST Actuals has been starting 01-Jul-2017
        If CDate(strTxt) < CDate(GSTPeriod) Or CDate(strTxt) > CDate(bal) Then
            GST_Date_DJ_Validation = "Date should be between " & GSTPeriod & " and " & bal & "."
            ' The message from GetMsg_SpacesCol replaces the default only when it is not blank
            ' after trimming.
            Dim strTooltipText As String = GetMsg_SpacesCol(msfg1, False, GSTPeriod, bal)
            If Trim(strTooltipText) <> "" Then
                GST_Date_DJ_Validation = strTooltipText
            End If
            Exit Function
        End If
        Exit Function
err_gst_date:
        msglog(Err.Description & Space(10) & "GST_Date_DJ_Validation", False, True)
    End Function
End Module
