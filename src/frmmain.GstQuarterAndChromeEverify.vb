' Shows or hides the turnover fields on the GST panel, checks quarterly GST month data against the
' tick box ChkArray(9), and starts Chrome automation runs for ITR XML/PDF download and
' e-verification. HideTurnoverInGST rebuilds the layout from txtname(17) downward.
' chkQuarterMonthvalEnterd reads each GST grid that a "GST+n" formula in msfg1 links to, and uses
' GetNextMonthOfQurter for the month list. The two Chrome routines build an argument string from
' ChromeCmdlineformat pieces and pass it to LoginToIT_Chrom. They exit without launching when a
' Chrome, feature-block or condition check fails.
Imports System.Math
Imports AxwingridCAERPV1.Axwingrid
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Xml
Imports System.Xml.Schema
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With visibility False the turnover row is hidden and the controls below move up into its
    ''' place. With True it is shown and they move back down. Every later control is placed relative
    ''' to txtname(17), so the order of the steps matters.
    ''' </summary>
    Sub HideTurnoverInGST(Optional ByVal visibility As Boolean = False)
        On Error GoTo err_

        Label1(29).Visible = visibility

        Label1(22).Visible = visibility
        Label1(23).Visible = visibility
        txtname(15).Visible = visibility
        txtname(16).Visible = visibility
        ShpGSTTXTBorder(15).Visible = visibility
        ShpGSTTXTBorder(16).Visible = visibility

        ' txtname(17) takes the row of txtname(11) when hidden or of txtname(14) when shown, and
        ' everything after follows from this position.
        If visibility = False Then
            txtname(17).Top = txtname(11).Top
        Else
            txtname(17).Top = txtname(14).Top
        End If

        Label1(24).Top = txtname(17).Top
        Dim width As Integer
        ' This is the border width in twips. For example, a 1-pixel border at 15 twips per pixel
        ' gives 15.
        width = shpTxtBorder(0).BorderWidth * VB6.TwipsPerPixelX

        ' The border shape starts one border width left of and above the text box, and grows by
        ' the same amount. Its right and bottom edges therefore line up with the box.
        ShpGSTTXTBorder(17).SetBounds(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(CDbl(txtname(17).Left)) - width), VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CDbl(txtname(17).Top)) - width), VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(CDbl(txtname(17).Width)) + width), VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CDbl(txtname(17).Height)) + width))
        ' Each button sits 270 twips below the bottom of the control above it, and its label is
        ' aligned to the same top. Values go from pixels to twips and back so the gap is added in
        ' twips.
        Command1(0).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CDbl(txtname(17).Top)) + VB6.PixelsToTwipsY(CDbl(txtname(17).Height)) + 270)
        Label1(25).Top = Command1(0).Top

        Command1(1).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CDbl(Command1(0).Top)) + VB6.PixelsToTwipsY(CDbl(Command1(0).Height)) + 270)
        Label1(26).Top = Command1(1).Top

        Command1(2).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CDbl(Command1(1).Top)) + VB6.PixelsToTwipsY(CDbl(Command1(1).Height)) + 270)
        Label1(27).Top = Command1(2).Top

        Command1(3).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CDbl(Command1(2).Top)) + VB6.PixelsToTwipsY(CDbl(Command1(2).Height)) + 270)
        Label1(30).Top = Command1(3).Top
        txtname(23).Top = txtname(17).Top
        ShpGSTTXTBorder(23).SetBounds(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(CDbl(txtname(23).Left)) - width), VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CDbl(txtname(23).Top)) - width), VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(CDbl(txtname(23).Width)) + width), VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CDbl(txtname(23).Height)) + width))

        Exit Sub
err_:
        msglog(Err.Description & Space(10) & "HideTurnoverInGST")
    End Sub

    ''' <summary>
    ''' Returns True only when it has shown a message and set ChkArray(9) itself. It returns False
    ''' when nothing is wrong, for assessment years after 2020, or after an error. The Gridfocus
    ''' flag is saved here and put back at the normal end and in the error handler.
    ''' </summary>
    Private Function chkQuarterMonthvalEnterd() As Boolean
        On Error GoTo err_
        Dim i As Integer, linkcolnum As Integer, MonthVal As String = ""
        Dim formula As String, filingsts As String
        Dim emptycomps1 As String, emptycomps2 As String, emptycomps3 As String, emplocomp11 As String, emplocomp22 As String, returnemptycomps As String
        Dim file_sts As Boolean, row_found As Boolean
        Dim i1 As Integer, returnid As String = ""
        Dim row_ As Integer
        Dim gridfocus_org As Boolean
        gridfocus_org = gridfocus

        If ay_First_part > 2020 Then Exit Function

        ' Unchecked box with txtname(18) filled: look for a quarter-end month grid that already
        ' has a pending status, and if found, tick the box.
        If ChkArray(9).CheckState = CheckState.Unchecked Then
            If Trim(txtname(18).Text) <> "" Then
                ' Rows from 20 onward may carry a formula in column 17 like "GST+3". The number
                ' after "+" picks the MSFGsw grid to check.
                For i = 20 To msfg1.Rows - 1
                    formula = msfg1.get_TextMatrix(i, 17)

                    If InStr(1, formula, "+") > 0 Then
                        If UCase(Trim(Mid(formula, 1, InStr(1, formula, "+") - 1))) = "GST" Then
                            i1 = CShort(Mid(formula, InStr(1, formula, "+") + 1))
                            linkcolnum = GETRowNum_Group("GSTR1", MSFGsw(i1), returnid)
                            ' And binds tighter than Or, so MARCH counts only when ay_First_part
                            ' is not 2020. SEPTEMBER, JUNE and DECEMBER count in every year.
                            If UCase(Trim(MSFGsw(i1).get_TextMatrix(0, 3))) = "SEPTEMBER" Or UCase(Trim(MSFGsw(i1).get_TextMatrix(0, 3))) = "MARCH" And ay_First_part <> 2020 Or UCase(Trim(MSFGsw(i1).get_TextMatrix(0, 3))) = "JUNE" Or UCase(Trim(MSFGsw(i1).get_TextMatrix(0, 3))) = "DECEMBER" Then
                                returnemptycomps = MSFGsw(i1).get_TextMatrix(linkcolnum, 35)
                                file_sts = False
                                ' Column 35 of the GSTR1 row holds tagged values read through
                                ' getSpaceColSpecialStringValues. A "P" in FILESTS or SUBMITSTS is
                                ' enough on its own.
                                If UCase(Trim(getSpaceColSpecialStringValues(returnemptycomps, "FILESTS"))) = "P" Or UCase(Trim(getSpaceColSpecialStringValues(returnemptycomps, "SUBMITSTS"))) = "P" Then
                                    file_sts = True
                                Else
                                    ' Otherwise scan the block of rows whose column 14 equals
                                    ' returnid. The scan stops at the first non-matching row after
                                    ' the block has begun, and looks for a JSONSTATUS of "P" on a
                                    ' formula row.
                                    For row_ = linkcolnum To MSFGsw(i1).Rows - 1
                                        If Trim(returnid) = Trim(MSFGsw(i1).get_TextMatrix(row_, 14)) Then
                                            row_found = True
                                            formula = MSFGsw(i1).get_TextMatrix(row_, 17)
                                            If InStr(1, formula, "+") > 0 Then
                                                If UCase(Trim(getSpaceColSpecialStringValues(MSFGsw(i1).get_TextMatrix(row_, 35), "JSONSTATUS"))) = "P" Then
                                                    file_sts = True
                                                    Exit For
                                                End If
                                            End If
                                        Else
                                            If row_found Then Exit For


                                        End If
                                    Next row_
                                End If

                                ' Gridfocus is held True only while the check state is changed by
                                ' code. Message 1799 is then shown and the grid scan ends.
                                If file_sts = True Then
                                    Gridfocus = True
                                    ChkArray(9).CheckState = CheckState.Checked
                                    Gridfocus = False

                                    MsgWelrezo("1799")
                                    chkQuarterMonthvalEnterd = True
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next i

            End If
        Else

            ' Checked box: a month listed in GetNextMonthOfQurter must not have a pending status.
            ' The list is comma-wrapped and searched with ",MONTH,", so a month name only matches
            ' a whole entry.
            If Trim(GetNextMonthOfQurter()) <> "" Then
                MonthVal = ""
                For i = 20 To msfg1.Rows - 1
                    formula = msfg1.get_TextMatrix(i, 17)

                    If InStr(1, formula, "+") > 0 Then
                        If UCase(Trim(Mid(formula, 1, InStr(1, formula, "+") - 1))) = "GST" Then

                            i1 = CShort(Mid(formula, InStr(1, formula, "+") + 1))

                            If InStr(1, GetNextMonthOfQurter(), "," & UCase(Trim(MSFGsw(i1).get_TextMatrix(0, 3))) & ",", CompareMethod.Text) > 0 Then
                                linkcolnum = GETRowNum_Group("GSTR1", MSFGsw(i1), returnid)
                                row_found = False
                                For row_ = linkcolnum To MSFGsw(i1).Rows - 1
                                    If Trim(returnid) = Trim(MSFGsw(i1).get_TextMatrix(row_, 14)) Then
                                        row_found = True
                                        formula = MSFGsw(i1).get_TextMatrix(row_, 17)
                                        If InStr(1, formula, "+") > 0 Then
                                            returnemptycomps = MSFGsw(i1).get_TextMatrix(linkcolnum, 35)
                                            ' Any pending FILESTS, SUBMITSTS or row JSONSTATUS
                                            ' stops the check at once. It shows message 1800 with
                                            ' that month, unticks the box and returns True.
                                            If UCase(Trim(getSpaceColSpecialStringValues(returnemptycomps, "FILESTS"))) = "P" Or UCase(Trim(getSpaceColSpecialStringValues(returnemptycomps, "SUBMITSTS"))) = "P" Or UCase(Trim(getSpaceColSpecialStringValues(MSFGsw(i1).get_TextMatrix(row_, 35), "JSONSTATUS"))) = "P" Then

                                                returnemptycomps = "1800"
                                                emptycomps2 = "Monthname"
                                                emptycomps1 = MSFGsw(i1).get_TextMatrix(0, 3)
                                                emptycomps3 = ""
                                                MsgWelrezo(returnemptycomps, emptycomps2, emptycomps1, emptycomps3)
                                                chkQuarterMonthvalEnterd = True
                                                Gridfocus = True
                                                ChkArray(9).CheckState = CheckState.Unchecked
                                                Gridfocus = False

                                                Exit Function
                                            Else
                                                ' Months without a pending status are collected once
                                                ' each as quoted names. For example, JULY then
                                                ' AUGUST builds ",'JULY','AUGUST'".
                                                If InStr(1, MonthVal, MSFGsw(i1).get_TextMatrix(0, 3), CompareMethod.Text) = 0 Then
                                                    MonthVal = MonthVal & ",'" & MSFGsw(i1).get_TextMatrix(0, 3) & "'"
                                                End If
                                            End If


                                        End If
                                    Else
                                        If row_found Then
                                            Exit For

                                        End If

                                    End If
                                Next row_

                            End If
                        End If
                    End If
                Next i
            End If
        End If



        ' MonthVal is only filled in the checked branch. The leading comma is dropped, so the
        ' example becomes "'JULY','AUGUST'", which goes into message 1801, and the box is
        ' unticked.
        If Trim(MonthVal) <> "" Then
            MonthVal = Mid(MonthVal, 2)
            returnemptycomps = "1801"
            emptycomps2 = "MonthName"
            emptycomps1 = ""

            MsgWelrezo(returnemptycomps, emptycomps2, MonthVal, emptycomps1)
            chkQuarterMonthvalEnterd = True
            Gridfocus = True
            ChkArray(9).CheckState = CheckState.Unchecked
            Gridfocus = False
        End If
        Gridfocus = gridfocus_org
        Exit Function
err_:
        Gridfocus = gridfocus_org
        returnemptycomps = Err.Description & "chkQuarterMonthvalEnterd"
        msglog(returnemptycomps)
    End Function

    ''' <summary>
    ''' Returns the comma-wrapped upper-case month names checked against the grid header month. 2017
    ''' starts from AUGUST, 2020 leaves out JANUARY and FEBRUARY, and other years list all eight
    ''' months.
    ''' </summary>
    Function GetNextMonthOfQurter()
        'GetNextMonthOfQurter ",APRIL,MAY,JULY,AUGUST,OCTOBER,NOVEMBER,JANUARY,FEBRUARY,"

        On Error GoTo err_
        If ay_First_part = 2017 Then
            GetNextMonthOfQurter = ",AUGUST,OCTOBER,NOVEMBER,JANUARY,FEBRUARY,"
        ElseIf ay_First_part = 2020 Then
            GetNextMonthOfQurter = ",APRIL,MAY,JULY,AUGUST,OCTOBER,NOVEMBER,"
        Else
            GetNextMonthOfQurter = ",APRIL,MAY,JULY,AUGUST,OCTOBER,NOVEMBER,JANUARY,FEBRUARY,"
        End If
        Exit Function
err_:
        msglog(Err.Description & "GetNextMonthOfQurter")
    End Function
    ''' <summary>
    ''' Returns True only after LoginToIT_Chrom has been called. Every check that fails, and any
    ''' error, leaves it False. cur_task is ByRef, so a blank value comes back to the caller as
    ''' ITR_XML_PDF_DOWNLOAD.
    ''' </summary>
    Function itr_xml_pdf_download_chrome(ByRef DownloadType As String, Optional ByRef cur_task As String = "", Optional ByVal diffpan_import As Boolean = False) As Boolean

        On Error GoTo err_
        Dim args As String = "", automationMainMethodName As String
        automationMainMethodName = ""
        args = args + ChromeCmdlineformat(UCase(Trim(DownloadType)), "Downloadtype")
        args = args + ChromeCmdlineformat(GetGlobalConstantValue("ITRV_DWNLD_ID3"), "ITRV_DOWNLDSRCHSTR3")
        args = args + ChromeCmdlineformat("ITR-", "GC_ITRROWIDENTITYINWEB")
        args = args + ChromeCmdlineformat("Filing Date", "FilingDateColName")
        args = args + ChromeCmdlineformat("Filing Type", "FilingTypeColName")
        If Trim(cur_task) = "" Then cur_task = "ITR_XML_PDF_DOWNLOAD"
        ' The import tasks take their download and import years from xmldwnldimport_ay rather than
        ' AssYear, and they open the automation frame before launching. The mass task also names a
        ' status text file.
        If UCase(Trim(cur_task)) = "XMLDOWNLOAD_IMPORT_SINGLE" Or UCase(Trim(cur_task)) = "XMLDOWNLOAD_IMPORT_MASS" Then
            args = args + ChromeCmdlineformat(getArgColVal("DOWNLOADAY", xmldwnldimport_ay), "AY")
            args = args + ChromeCmdlineformat(getArgColVal("IMPORTAY", xmldwnldimport_ay), "IMPORTAY")
            args = args + ChromeCmdlineformat("2024-2025", "Highest_asst_year")
            If UCase(Trim(cur_task)) = "XMLDOWNLOAD_IMPORT_MASS" Then
                args = args + ChromeCmdlineformat("\MassXMLdownldStatus.txt", "LOGINDETAILS_MASS")
            End If
            display_chrome_automation_frame(False, cur_task)
        Else
            args = args + ChromeCmdlineformat(AssYear, "AY")
        End If

        ' The automation method decides how Chrome is checked. A plain XML download and import
        ' years of 2022 or later look up a configured method. For example, a DOWNLOADAY of
        ' "2023-24" gives Val("2023") = 2023. All other cases only need ChromeVersionValid(1).
        If cur_task = "ITR_XML_PDF_DOWNLOAD" AndAlso DownloadType = "XML" Then
            If Not GetMethodForAutomation(automationMainMethodName, "DEFAULT_AUTOMATION_METHOD_GENERAL") Then Exit Function
        Else

            If cur_task = "XMLDOWNLOAD_IMPORT_SINGLE" AndAlso Val(Mid(getArgColVal("DOWNLOADAY", xmldwnldimport_ay), 1, 4)) >= 2022 AndAlso Not diffpan_import Then
                If Not GetMethodForAutomation(automationMainMethodName, "DEFAULT_ITR_XMLJSON_IMPORT") Then Exit Function
            ElseIf cur_task = "XMLDOWNLOAD_IMPORT_MASS" AndAlso Val(Mid(getArgColVal("DOWNLOADAY", xmldwnldimport_ay), 1, 4)) >= 2022 Then
                If Not GetMethodForAutomation(automationMainMethodName, "DEFAULT_ITR_XMLJSON_IMPORT", True) Then Exit Function
            ElseIf Not ChromeVersionValid(1) Then
                Exit Function
            End If
        End If


        ' The block check gets the chosen method name, so it runs after that method has been
        ' resolved.
        If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", cur_task, , automationMainMethodName) Then Exit Function

        Dim zippath As String
        zippath = CreatePathForChrom26asDown()
        args = args + ChromeCmdlineformat(zippath, "ZIPPATH")

        ' The zip path and method name are added last, and then the full string goes to
        ' LoginToIT_Chrom.
        args = args + ChromeCmdlineformat(automationMainMethodName, "AUTOMATION_METHOD")

        LoginToIT_Chrom(cur_task, args, False)

        Return True
        Exit Function
err_:
        msglog(Err.Description & Space(10) & "itr_xml_pdf_download_chrome")
    End Function
    ''' <summary>
    ''' The EVC_WITHOUT_LOGIN branch never sets the return value, so it returns False even when
    ''' Chrome is launched. The other branch returns True once ChromeVersionValid(1) passes.
    ''' </summary>
    Private Function everify_in_chrome(ByRef task As String) As Boolean
        On Error GoTo err_
        Dim celcoor As String = ""
        If UCase(Trim(task)) = "EVC_WITHOUT_LOGIN" Then
            Dim ackNo As String
            Dim chrome_update_needed As Boolean

            ' The condition formula named by a global constant is evaluated on msfg1. Any result
            ' other than "TRUE" shows message 2071 and nothing is launched.
            If UCase(Trim(Get_Result_From_Formula(msfg1, GetGlobalConstantValue("VERIFY_WITHOUT_LOGIN_CONDTION")))) = "TRUE" Then
                ' The version is checked without acting on it. The only output used is
                ' chrome_update_needed, and when it is set the routine exits.
                ChromeVersionValid(1, False, chrome_update_needed, False, "", False, False, False)
                If chrome_update_needed Then
                    ' UPDATE CONDTION
                    Exit Function
                End If
                ' This shortens the year. For example, "2024-2025" gives "2024-" plus "25", which
                ' is "2024-25".
                celcoor = celcoor + ChromeCmdlineformat(Mid(AssYear, 1, 5) + Mid(AssYear, 8, 2), "AY")
                ' The acknowledgement number comes from cell (1,26) when that cell is filled, and
                ' from cell (7,9) otherwise.
                If Trim(msfg1.get_TextMatrix(1, 26)) <> "" Then
                    ackNo = Trim(msfg1.get_TextMatrix(1, 26))
                Else
                    ackNo = Trim(msfg1.get_TextMatrix(7, 9))
                End If

                celcoor = celcoor + ChromeCmdlineformat(ackNo, "ACK_NO")
                ' The PAN is passed with all spaces removed.
                celcoor = celcoor + ChromeCmdlineformat(Replace(txtname(6).Text, " ", ""), "PAN")
                celcoor = celcoor + ChromeCmdlineformat(UCase(Trim(Get_Result_From_Formula(msfg1, GetGlobalConstantValue("EVERIFY_AFTER_30DAYS_WITHOUT_LOGIN")))), "EVERIFY_IN_CHROME")


                LoginToIT_Chrom("EVC_WITHOUT_LOGIN", celcoor, True)

                Exit Function
            Else
                MsgWelrezo("2071")
                Exit Function

            End If
        Else

            If ChromeVersionValid(1) Then
                everify_in_chrome = True
                Dim ChromeModeever As String

                ChromeModeever = UCase(Trim(GetCurSetting(MsfgInter(0), "AUTO_ITRV_DOWNLOAD")))
                ' The AUTO_ITRV_DOWNLOAD setting goes through ChromeCmdlineformat. The year is
                ' appended directly, between two "$AY%" markers, instead of through that
                ' formatter.
                LoginToIT_Chrom(UCase(Trim(task)), ChromeCmdlineformat(ChromeModeever, "ITRV_DWND") & "$AY%" & AssYear & "$AY%")
            End If
            Exit Function

        End If
err_:
        msglog(Err.Description & "everify_in_chrome")

    End Function

End Class
