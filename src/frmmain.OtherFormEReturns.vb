' Builds XML e-returns for several tax forms and GST returns, and handles two main-form events: a
' menu dispatcher for the CA's online services and clicks on an indexed picture-control array that
' open dropdown lists. For a return, the form name selects a data table, a connection, an XML name
' and an output name. dataforforms_30 then gathers the data into MDIItax.MSFGforms, and
' common_click writes the file only if that call succeeds. FrmXML.Tag, GST_Ereturn_Offline,
' Form_E_or_Paper and ref_table_name are shared state that must be set before common_click runs.
Imports Microsoft.Win32
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    Private aj As Boolean

    ''' <summary>
    ''' Form names are compared without regard to case. offline affects only the GST-style branch: 0
    ''' gives plain naming, 2 OFFSET, 3 LIA, 4 SETOFF, 5 REF, and any other value "_OF". Any runtime
    ''' error jumps to ER and is written to msglog.
    ''' </summary>
    Sub OtherFormEReturnGeneration(ByRef OtherFromName As String, Optional ByVal offline As Byte = 0)
        Dim IncludeChildClient As Byte = 0
        On Error GoTo ER
        Dim retval As Boolean : Dim Str1 As String = "" : Dim XmlName As String = ""
        ' The test is true when the year's first part is 2020 or earlier, and these five forms are
        ' then refused. The message gets the name without "FORM", so "FORM29B" is shown as "29B".
        If ay_First_part > 2020 = False Then
            If UCase(OtherFromName) = "FORM29B" Or UCase(OtherFromName) = "FORM29C" Or UCase(OtherFromName) = "FORM10B" Or UCase(OtherFromName) = "FORM10BB" Or UCase(OtherFromName) = "FORM3CEB" Then
                MsgWelrezo("2451", "formname", Replace(OtherFromName, "FORM", "", 1, -1, CompareMethod.Text), "")
                Exit Sub
            End If
        End If

        ' Each of these guards ends generation early and creates no file.
        If compulsory() = 0 Then Exit Sub
        If FileLockedByError = 1 Then MsgWelrezo(VC_errmsgid, "action", "generate return for this file", "") : Exit Sub

        If ThisFeatureApplicable("ERET", False, "") = False Then Exit Sub

        ref_table_name = ""
        retval = True
        ' The form is pushed into msfg1 before any return data is collected.
        formtogrid(Me, msfg1, -1, -1)

        FrmXML.Visible = False

        If UCase(OtherFromName) = "FORM29B" Then
            GST_Ereturn_Offline = 0
            FrmXML.Tag = "FORM29B"
            ' The output name takes characters 3–4 and 8–9 of AssYear. If AssYear were
            ' "2016-2017", Str1 would be "FORM_29B_1617".
            Str1 = "FORM_29B_" & VB.Mid(AssYear, 3, 2) & VB.Mid(AssYear, 8, 2)
            ' Only year 2015 uses the _1516 table on conothers; every other year uses Form29B on
            ' ConOtherAY. Form10B and Form3CEB test "> 2015" instead, so years before 2015 also go
            ' to their _1516 tables.
            If (ay_First_part = 2015) Then
                retval = CBool(dataforforms_30(MDIItax.MSFGforms, "Form29B_1516", conothers, "XML_29B", False))
            Else
                retval = CBool(dataforforms_30(MDIItax.MSFGforms, "Form29B", ConOtherAY, "XML_29B", False))
            End If
        ElseIf UCase(OtherFromName) = "FORM10B" Then
            ' Non-GST branches reset the offline flag to 0, so a value left over from an earlier
            ' GST run is not reused.
            GST_Ereturn_Offline = 0
            FrmXML.Tag = "FORM10B"
            Str1 = "FORM_10B_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)
            If (ay_First_part > 2015) Then
                retval = CBool(dataforforms_30(MDIItax.MSFGforms, "Form10B", ConOtherAY, "XML_10B", False))
            Else
                retval = CBool(dataforforms_30(MDIItax.MSFGforms, "Form10B_1516", conothers, "XML_10B", False))
            End If
        ElseIf UCase(OtherFromName) = "FORM3CEB" Then
            GST_Ereturn_Offline = 0
            FrmXML.Tag = "FORM3CEB"
            Str1 = "FORM_3CEB_" & VB.Mid(AssYear, 3, 2) & VB.Mid(AssYear, 8, 2)
            If (ay_First_part > 2015) Then
                retval = CBool(dataforforms_30(MDIItax.MSFGforms, "Form3CEB", ConOtherAY, "XML_F3CEB", False))
            Else
                retval = CBool(dataforforms_30(MDIItax.MSFGforms, "Form3CEB_1516", conothers, "XML_F3CEB", False))
            End If
        ElseIf UCase(OtherFromName) = "FORMBB" Then
            GST_Ereturn_Offline = 0
            FrmXML.Tag = "FORMBB"
            Str1 = "FORM_BB_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)
            retval = CBool(dataforforms_30(MDIItax.MSFGforms, "FormBB", ConOtherAY, "XML_BB", False))
        ElseIf InStr(1, "|FORM10BB|FORMGSTR1|FORMGSTR2|FORMGSTR3|FORMGSTR3B|FORMGSTR4|FORMGSTR5|FORMGSTR6|FORMGSTR7|FORMGSTR8|FORM29C|FORMGSTR1A|FORMGSTR9|FORMGSTR9A|FORMGSTR9C|FORMGSTRCMP|", "|" & Trim(OtherFromName) & "|", CompareMethod.Text) > 0 Then
            ' Child clients are included only when the software runs in GST mode and the name
            ' contains FORMGSTR. The flag is passed on to common_click.
            If GST_Software = 1 And InStr(1, OtherFromName, "FORMGSTR", CompareMethod.Text) > 0 Then IncludeChildClient = 1
            FrmXML.Tag = UCase(Trim(OtherFromName))

            ' FORMGSTR1A always takes plain naming, even when offline is non-zero.
            If offline = 0 Or UCase(Trim(OtherFromName)) = "FORMGSTR1A" Then
                ' Mid(…, 5) drops the "FORM" prefix. "FORMGSTR3B" becomes XmlName "XML_GSTR3B"
                ' and, for the year example above, Str1 "FORM_GSTR3B_1617".
                XmlName = "XML_" & Microsoft.VisualBasic.Mid(OtherFromName, 5)
                Str1 = "FORM_" & Microsoft.VisualBasic.Mid(OtherFromName, 5) & "_" & Microsoft.VisualBasic.Mid(AssYear, 3, 2) & Microsoft.VisualBasic.Mid(AssYear, 8, 2)
            ElseIf offline = 2 Then
                ' Mode 2 uses one fixed XML name whatever the form. It is also the only mode that
                ' adds a suffix to FrmXML.Tag.
                XmlName = "XML_GSTR3B_OFFSET"
                Str1 = "FORM_" & Microsoft.VisualBasic.Mid(OtherFromName, 5) & "_OFFSET_" & Microsoft.VisualBasic.Mid(AssYear, 3, 2) & Microsoft.VisualBasic.Mid(AssYear, 8, 2)
                FrmXML.Tag = UCase(Trim(OtherFromName)) & "_OFFSET"
            ElseIf offline = 3 Then
                Str1 = "FORM_" & Microsoft.VisualBasic.Mid(OtherFromName, 5) & "_LIA_" & Microsoft.VisualBasic.Mid(AssYear, 3, 2) & Microsoft.VisualBasic.Mid(AssYear, 8, 2)
                XmlName = "XML_" & Microsoft.VisualBasic.Mid(OtherFromName, 5) & "_LIA"
            ElseIf offline = 4 Then
                Str1 = "FORM_" & Microsoft.VisualBasic.Mid(OtherFromName, 5) & "_SETOFF_" & Microsoft.VisualBasic.Mid(AssYear, 3, 2) & Microsoft.VisualBasic.Mid(AssYear, 8, 2)
                XmlName = "XML_" & Microsoft.VisualBasic.Mid(OtherFromName, 5) & "_SETOFF"
            ElseIf offline = 5 Then
                Str1 = "FORM_" & Microsoft.VisualBasic.Mid(OtherFromName, 5) & "_REF_" & Microsoft.VisualBasic.Mid(AssYear, 3, 2) & Microsoft.VisualBasic.Mid(AssYear, 8, 2)
                XmlName = "XML_" & Microsoft.VisualBasic.Mid(OtherFromName, 5) & "_REF"
            Else
                Str1 = "FORM_" & Microsoft.VisualBasic.Mid(OtherFromName, 5) & "_OF_" & Microsoft.VisualBasic.Mid(AssYear, 3, 2) & Microsoft.VisualBasic.Mid(AssYear, 8, 2)
                XmlName = "XML_" & Microsoft.VisualBasic.Mid(OtherFromName, 5) & "_OF"
            End If

            ' The chosen mode is kept in shared state for code run later by common_click.
            GST_Ereturn_Offline = offline
            ' Only FORM10BB in year 2015 reads its _1516 table over conothers.
            If ay_First_part = 2015 And Trim(UCase(OtherFromName)) = "FORM10BB" Then
                retval = CBool(dataforforms_30(MDIItax.MSFGforms, OtherFromName & "_1516", conothers, XmlName, False))
            Else
                retval = CBool(dataforforms_30(MDIItax.MSFGforms, OtherFromName, ConOtherAY, XmlName, False))
            End If
        End If

        ' The output type and the progress label are set even when data gathering failed.
        Form_E_or_Paper = "XML"
        frmReport.Label6.Text = OtherFromName & " is being generated. Please wait"

        ' A False result from dataforforms_30 skips generation without a message here.
        If retval = True Then common_click(Str1, "XML", 0, 4, -1, False, "", False, IncludeChildClient)

        Exit Sub
ER:
        msglog(Err.Description & Space(10) & "OtherFormEReturnGeneration", False, True)
    End Sub

    ''' <summary>
    ''' The menu item's Tag, in upper case, picks the action. Each CA_LoginToIncomeTax call first
    ''' appends its own short marker to proc_stack, and the number passed selects the operation.
    ''' Tags that match no case do nothing.
    ''' </summary>
    Sub mnuOnlineArray_CA_Click(ByRef Index As Integer)
        Dim ChromeResult As Boolean
        On Error GoTo ErrHand
        Select Case UCase(MDIItax.mnuOnlineArray_CA(Index).Tag)
            Case "CA_REGISTRATION"
                If BlockOnlineFeatures("CA_REGISTRATION", "") Then Exit Sub
                ' Registration goes ahead only when ChromeVersionValid returns True.
                If ChromeVersionValid(2, False, ChromeResult, False, "", False, False, False) = True Then LoginToIT_Chrom("CA_REGISTRATION", "", True, False, "", False, "", False)

            Case "MNU_WORKLIST" : If online_feature_in_chrome("MNU_WORKLIST") = True Then Exit Sub

            Case "CA_LOGIN" : proc_stack &= ">af" : CA_LoginToIncomeTax(17)

            Case "CHANGE_CA_LOGIN_PW" : proc_stack &= ">ag" : CA_LoginToIncomeTax(18)
            Case "CA_ERETURN_SUB"
                ' Answering No to message 1126 cancels submission before any login starts.
                If MsgWelrezo("1126", "", "", "") = MsgBoxResult.No Then Exit Sub
                proc_stack &= ">ah" : CA_LoginToIncomeTax(19)
            Case "CA_DSC" : proc_stack &= ">ai" : CA_LoginToIncomeTax(24)
            Case "EXPORTCAPWD" : ExportCAPassword()
            Case "DELETE_CA_LOGIN_PW" : proc_stack &= ">aj" : CA_LoginToIncomeTax(42)

        End Select
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "mnuOnlineArray_CA_Click", False, True)
    End Sub

    Private Sub Picasstyear1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Picasstyear1.Click
        ' Index is this control's position in the Picasstyear1 array and decides every branch
        ' below.
        Dim Index As Integer = Picasstyear1.GetIndex(eventSender)
        On Error GoTo ErrHand
        If Index = 0 Then
            ' The focus flag records which control was clicked: 1 for index 0 and 2 for any other
            ' index.
            FocusF6Flag = 1
        Else
            FocusF6Flag = 2
        End If

        ' In non-GST mode every index, and index 0 in either mode, closes the current view and
        ' opens the assessment-year screen.
        If GST_Software = 0 Or Index = 0 Then
            cmdclose_Click_Event(False)
            mnusubtools_Click_event("STATUS_ASSTYEAR")
        ElseIf Index = 1 And GST_Software = 1 Then
            LSTGridVisibility(True)
            lstGrids.Top = VB6.TwipsToPixelsY(1195)
            ' Positions are worked out in twips and converted to pixels. The list starts 200 twips
            ' to the right of Label1(28) and ends 150 twips past the right edge of
            ' Picasstyear1(1).
            lstGrids.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Label1(28).Left) + 200)
            lstGrids.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Picasstyear1(1).Left) + VB6.PixelsToTwipsX(Picasstyear1(1).Width) + 150 - VB6.PixelsToTwipsX(lstGrids.Left))
            ' From 2019 the taxpayer-type list is 1200 twips tall; earlier years use 745.
            If ay_First_part >= 2019 Then lstGrids.Height = VB6.TwipsToPixelsY(1200) Else lstGrids.Height = VB6.TwipsToPixelsY(745)
            ' The Tag tells later code which choices lstGrids is showing.
            lstGrids.Tag = "TAXPAYERTYPE"
            load_taxPayer_combo(lstGrids, False)

        ElseIf Index = 2 And GST_Software = 1 Then
            ' For 2020 and earlier the quarter/month choice uses the shared lstGrids. Later years
            ' use the separate lst_qrmp list.
            If ay_First_part <= 2020 Then
                LSTGridVisibility(True)
                lstGrids.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fraGSTdetail.Left) + VB6.PixelsToTwipsX(ShpGSTTXTBorder.Item(18).Left))
                lstGrids.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Picasstyear1(2).Left) + VB6.PixelsToTwipsX(Picasstyear1(2).Width) - VB6.PixelsToTwipsX(ShpGSTTXTBorder.Item(18).Left))
                lstGrids.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraGSTdetail.Top) + VB6.PixelsToTwipsY(txtname.Item(18).Top) + VB6.PixelsToTwipsY(txtname.Item(18).Height))
                ' Year 2020 gets 750 twips of height; every earlier year gets 1000.
                If ay_First_part = 2020 Then lstGrids.Height = VB6.TwipsToPixelsY(750) Else lstGrids.Height = VB6.TwipsToPixelsY(1000)
                lstGrids.Tag = "QUARTERMONTH"
                load_Quartermonth_combo(lstGrids)
            Else

                ' Each click on index 2 toggles lst_qrmp, so a second click hides the open list.
                ' Its Left copies the border shape's pixel value as it is.
                If Not lst_qrmp.Visible = True Then
                    lst_qrmp.Visible = True
                    lst_qrmp.Height = VB6.TwipsToPixelsY(1103)
                    lst_qrmp.Left = ShpGSTTXTBorder.Item(20).Left
                    lst_qrmp.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Picasstyear1(2).Left) + VB6.PixelsToTwipsX(Picasstyear1(2).Width) - VB6.PixelsToTwipsX(ShpGSTTXTBorder.Item(20).Left))
                    lst_qrmp.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(txtname.Item(20).Top) + VB6.PixelsToTwipsY(txtname.Item(20).Height))

                Else
                    lst_qrmp.Visible = False
                End If
            End If
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "Picasstyear1_Click", False, True)
    End Sub
End Class
