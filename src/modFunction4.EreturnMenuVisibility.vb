' Decides which GST return menus and toolbar buttons are visible on frmmain, MDIItax and an
' optional caller form. The choice rests on the applicable-forms list, the assessment year in
' ay_First_part, the supplier type in grid cell (7,19) of frmmain.msfg1, the current GST month,
' special_sw_name and fullmode. GST_E_retrnnPaprRetrnVisblty is the entry point: with a non-empty
' list it calls WEB_EreturnMenus to reset and reshow the web-return items, then adds year- and
' supplier-specific items; with an empty list it hides them. Both procedures stop at the first
' runtime error and log it through msglog.
#Region "Imports"
Imports VB = Microsoft.VisualBasic
Imports System
Imports ADODB
Imports System.ServiceModel
Imports Wisdom.OracleHelper
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web.Mail
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

#End Region
Partial Module modFunction4

    ''' <summary>
    ''' frm is only touched when Fromfbt is True or CurActiveForm is FRMFBT, and it must then expose
    ''' a Toolbar1 with ERETURN and PAPER items.
    ''' </summary>
    Sub GST_E_retrnnPaprRetrnVisblty(Optional ByVal Fromfbt As Boolean = False, Optional ByVal frm As Object = Nothing)
        On Error GoTo ErrHandler
        Dim Applicableforms As String
        Dim s As Integer
        Dim monthpriority As Integer = -1

        ' An empty result takes the Else branch, which hides every web-return menu and return
        ' toolbar button instead of showing any.
        Applicableforms = GetAplcbleFormsList()
        If Not Applicableforms = "" Then

            WEB_EreturnMenus(Applicableforms)
            set_menusfor_quaterlypaymnt(frm)
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "GSTR_CREDIT_STATEMENT")).Visible = True
            frmmain._mnusubGstForms_21.Visible = True
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "APPLICATION_REFUND")).Visible = True
            ' Forced hidden here so that the month check below is the only path that can show the
            ' GSTR-2B Excel download.
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "DOWNLOAD_GSTR2B_EXCEL")).Visible = False

            ' Supplier type is read from row 7, column 19 of the main grid and compared after
            ' trimming and upper-casing.
            If UCase(Trim(frmmain.msfg1.TextMatrix(7, 19))) = "REGULAR SUPPLIER" Then
                If ay_First_part = 2020 Then
                    If special_sw_name <> "GSTANNUAL" Then
                        Dim mnth As String = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth"))))
                        If Trim(mnth) <> "" Then
                            If UCase(Trim(mnth)) <> "SELECT MONTH" Then


                                ' A priority of -1 is treated as no usable month, so the download
                                ' item stays hidden.
                                monthpriority = Gstgetmonthpriority(mnth)


                                If Not Val(CStr(monthpriority)) = -1 Then
                                    ' The item shows only when the priority is 4 or more; for
                                    ' example, a month with priority 3 leaves it hidden and one
                                    ' with priority 4 shows it.
                                    If Not monthpriority < 4 Then
                                        frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "DOWNLOAD_GSTR2B_EXCEL")).Visible = True
                                    End If
                                End If
                            End If
                        End If
                    End If

                ElseIf ay_First_part >= 2021 Then
                    ' From 2021 on, regular suppliers get the TDS/TCS credit file item; the
                    ' empty-list branch hides it again.
                    frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "TDS_TCS_CREDITFILE")).Visible = True
                End If


            End If

            If ay_First_part >= 2022 Then
                ' The ITC online item applies to any of the three supplier types named here, from
                ' 2022 onward.
                If UCase(Trim(frmmain.msfg1.TextMatrix(7, 19))) = "REGULAR SUPPLIER" Or UCase(Trim(frmmain.msfg1.TextMatrix(7, 19))) = "COMPOSITION SUPPLIER" Or UCase(Trim(frmmain.msfg1.TextMatrix(7, 19))) = "SUPPLIER TAXABLE AT 6%" Then
                    frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "ITC_FILEONLINE")).Visible = True
                End If
            End If


            If Not special_sw_name = "GSTANNUAL" And UCase(Trim(frmmain.msfg1.TextMatrix(7, 19))) = "REGULAR SUPPLIER" Then

                Dim actvmonth As Integer
                ' Val turns a non-numeric month result into 0, and 0 counts as below 4 in the
                ' check that follows.
                actvmonth = CInt(Val(RetrunMonthNumber(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth")))))
                ' In 2023 the item shows only for months 8 to 12 or 1 to 3, so month 5 hides it
                ' and month 8 shows it; from 2024 it shows for every month.
                If (ay_First_part >= 2023 And (actvmonth > 7 Or actvmonth < 4)) Or ay_First_part >= 2024 Then
                    frmmain._mnusubGstForms_27.Visible = True
                End If
            End If

            ' The flags are read after the icon-menu calls. The four toolbar buttons are first
            ' hidden and then shown again only where the matching flag is True.
            Dim _axrtn, _apaprrtn As Boolean
            If UCase(Trim(CurActiveForm)) = "FRMFBT" Or Fromfbt Then
                _axrtn = True
                _apaprrtn = True
                ' The quarterly-payment menus are set again after GSTR_mnuVISIBLITY, so that call
                ' cannot leave them in another state.
                GSTR_mnuVISIBLITY(False, frm)
                set_menusfor_quaterlypaymnt(frm)
                E_RTN_Icon_Mnus(_axrtn)
                PAPER_RTN_Icon_Mnus(_apaprrtn)
                frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "ERETURN")).Visible = False
                frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "PAPER")).Visible = False
                frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "ERETURN")).Visible = False
                frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "PAPERRETURN")).Visible = False

                If _axrtn Then
                    frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "ERETURN")).Visible = True
                End If

                If _apaprrtn Then
                    frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "PAPER")).Visible = True
                End If

                If _axrtn Then
                    frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "ERETURN")).Visible = True
                End If

                If _apaprrtn Then
                    frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "PAPERRETURN")).Visible = True
                End If

            End If

        Else
            If UCase(Trim(CurActiveForm)) = "FRMFBT" Or Fromfbt Then
                frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "ERETURN")).Visible = False
                frm.Toolbar1.Items.Item(toolbar_index(frm.Toolbar1, "PAPER")).Visible = False
            End If
            frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "ERETURN")).Visible = False
            frmmain.Toolbar(1).Items(toolbar_index(frmmain.Toolbar(1), "PAPERRETURN")).Visible = False
            ' The loop covers GSTR1_ERET_WEB through GSTR7_ERET_WEB; the next loop covers GSTRCMP1
            ' through GSTRCMP4.
            For s = 1 To 7
                frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR" & s & "_ERET_WEB")).Visible = False
            Next
            For s = 1 To 4
                frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTRCMP" & s & "_ERET_WEB")).Visible = False
            Next
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR3B_PREPAREONLINE")).Visible = False
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "TDS_TCS_CREDITFILE")).Visible = False

            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR1A_ERET_WEB")).Visible = False
            frmmain._mnusubGstForms_21.Visible = False
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR1E_ERET_WEB")).Visible = False
            MDIItax.mnuOnlineArray(menu_index(MDIItax.mnuOnlineArray, "APPLICATION_REFUND")).Visible = False

            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "DOWNLOAD_GSTR2B_EXCEL")).Visible = False
            frmmain.mnuGSTR2ereturnArr(menu_index(frmmain.mnuGSTR2ereturnArr, "DOWNLOAD_GSTR2B_QRTR_EXCEL")).Visible = False
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "ITC_FILEONLINE")).Visible = False

        End If


        ' Only an exact match of grid cell (7,29) with this string passes control to
        ' GSTR9_visible; any other value hides the four annual and invoice items directly.
        If frmmain.msfg1.TextMatrix(7, 29) = "9.90.35.00.00.00" Then
            GSTR9_visible(False, False, frm)
        Else
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR9")).Visible = False
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR9C")).Visible = False
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR2A_INVOICE")).Visible = False
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR4ANNUAL")).Visible = False

        End If

        ' Both items are hidden first, so they show only when every condition below holds: year
        ' 2023 or later, fullmode, regular supplier, and not GSTANNUAL.
        frmmain._mnusubGstForms_28.Visible = False
        frmmain._mnusubGstForms_29.Visible = False
        If ay_First_part >= 2023 Then
            If fullmode Then
                If UCase(Trim(frmmain.msfg1.TextMatrix(7, 19))) = "REGULAR SUPPLIER" And Not special_sw_name = "GSTANNUAL" Then
                    frmmain._mnusubGstForms_28.Visible = True
                    frmmain._mnusubGstForms_29.Visible = True
                End If
            End If
            ' The DRC-03 caption changes with the year: from 2023 it reads "DRC -03", before that
            ' "GST DRC-03".
            frmmain._mnusubGstForms_25.Text = "DRC -03"
        Else
            frmmain._mnusubGstForms_25.Text = "GST DRC-03"
        End If
        Exit Sub
' Builds the message from the error text plus the procedure name. Passes maillog as False, so the
' error is logged without the mail option.
ErrHandler:
        Dim errstr As String
        Dim maillog As Boolean
        errstr = Err.Description & Space(10) & "GST_E_retrnnPaprRetrnVisblty"
        maillog = False
        Call msglog(errstr, maillog, True)
    End Sub

    ''' <summary>
    ''' Hides a fixed set of web-return menus, then shows those named in the comma-separated list.
    ''' Menus not in the list stay hidden, so the list must hold form codes such as 1 or 3B rather
    ''' than full tags.
    ''' </summary>
    Sub WEB_EreturnMenus(ByVal Applicableforms As String)
        On Error GoTo ErrHandler
        Dim s As Integer
        Dim sArray() As String
        Dim sArrTrailing As Integer
        For s = 1 To 7
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR" & s & "_ERET_WEB")).Visible = False
        Next
        For s = 1 To 4
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTRCMP" & s & "_ERET_WEB")).Visible = False
        Next
        frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR3B_PREPAREONLINE")).Visible = False
        frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR1A_ERET_WEB")).Visible = False
        frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR1E_ERET_WEB")).Visible = False
        frmmain.mnuGSTR2ereturnArr(menu_index(frmmain.mnuGSTR2ereturnArr, "DOWNLOAD_GSTR2B_QRTR_EXCEL")).Visible = False
        frmmain.mnuGSTR2ereturnArr(menu_index(frmmain.mnuGSTR2ereturnArr, "2BQRTR_GETDATAGSTN")).Visible = False

        If ay_First_part >= 2021 Then
            ' The GSTR-2 item caption follows the year, and the quarterly 2B menu is switched off
            ' from 2021.
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR2_ERET_WEB")).Text = "GSTR 2A/2B"
            frmmain.Setgstr2b_Qrtrmenu(False)
        Else
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR2_ERET_WEB")).Text = "GSTR-2/2A"

        End If

        ' A single code with no comma gets one appended, so "3B" becomes "3B," and splits into
        ' "3B" plus an empty element; that element yields the tag GSTR_ERET_WEB in the loop.
        If InStr(1, Applicableforms, ",") = 0 Then
            Applicableforms = Applicableforms & ","
        End If
        sArray = Split(Applicableforms, ",")

        If Applicableforms = "" Then
            sArrTrailing = -1
        Else
            sArrTrailing = UBound(sArray)
        End If
        ' For "1,3B" the loop shows GSTR1_ERET_WEB, GSTR1_PREPAREONLINE, GSTR3B_ERET_WEB and
        ' GSTR3B_PREPAREONLINE, each matched by tag.
        For s = LBound(sArray) To sArrTrailing
            Menuvisibltybasedontag(frmmain.mnusubGstForms, "GSTR" & sArray(s) & "_ERET_WEB", True)
            Menuvisibltybasedontag(frmmain.mnusubGstForms, "GSTR" & sArray(s) & "_PREPAREONLINE", True)

        Next
        ' This runs after the loop, so the year overrides the list for the GSTR-2 item: it is
        ' hidden only when the year is exactly 2024 and shown for every other year, 2025 included.
        If ay_First_part = 2024 Then
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR2_ERET_WEB")).Visible = False
        Else
            frmmain.mnusubGstForms(menu_index(frmmain.mnusubGstForms, "GSTR2_ERET_WEB")).Visible = True
        End If
        Exit Sub
' Logs the error text and procedure name, and leaves any menus not yet processed in whatever state
' the error left them.
ErrHandler:
        Dim errstr As String
        Dim maillog As Boolean
        errstr = Err.Description & Space(10) & "WEB_EreturnMenus"
        maillog = False
        Call msglog(errstr, maillog, True)
    End Sub


End Module
