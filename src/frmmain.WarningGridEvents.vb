' Generates a form report or return, and routes the warning grid's events for the main form.
' showClick_event resolves the form name and display text and picks the data table, swapping GSTR1
' for GSTR1IFF when IFF invoice upload is selected. It then loads the grid and validates the data
' with dataforforms_30, skipping validation when PaperReturn_Auto is 2. Next it calls common_click
' with a template name chosen from FormType, Normal_Show and Specialxmlflag, and finally resets
' shared state. The msfgWarning handlers append tags to proc_stack, run form-level key handling
' first, then delegate to shared error/warning grid routines; cell, row/column and scroll events
' do nothing while no_rwcl_chg is 1.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Xml
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    Private Sub showClick_event(ByRef other_type_form As Boolean, ByRef FormType As String, ByRef Normal_Show As Byte, ByRef fromWarningWindow As Boolean, Optional ByRef Specialxmlflag As Byte = 0, Optional ByRef advrecreate As Boolean = False, Optional ByRef AssNamPAN As String = "")
        On Error GoTo ErrHandler
        Dim sqLstr As String
        Dim allcorect As Boolean
        Dim full_table As String
        Dim c_str As String
        Dim strCompanyGST As String = ""
        Dim intLocalfrow As Integer
        Dim blnIsIFF_FiledinbulkU As Boolean

        blnIsIFF_FiledinbulkU = False

        If fromWarningWindow Then
            ' The button tag fills frmforms_form_name only when no name is already set, and it is
            ' cleared after each run. ref_table_name is set only for warning-window calls and is
            ' emptied again near the end.
            If Trim(lblErrWarningButton(1).Tag) <> "" And frmforms_form_name = "" Then
                frmforms_form_name = lblErrWarningButton(1).Tag
            End If
            ref_table_name = get_ref_table_name("")
        End If

        If Specialxmlflag = 3 Then
            ' The shared row index frow is saved and set to 0 while the 3CD formula is evaluated,
            ' then restored, so later code sees the same frow as before.
            intLocalfrow = frow
            frow = 0
            c_str = GetGlobalConstantValue("3CDEnteredForm", "")
            c_str = get_result_from_formula(msfg1, c_str)
            frow = intLocalfrow
        Else
            ' The replacement ignores case, so "FORM1" and "Form1" both become "ITR 1".
            c_str = Replace(frmforms_form_name, "FORM", "ITR ", 1, -1, CompareMethod.Text)
        End If

        ''PDF print message for Form 1 and Form 4S
        If other_type_form = False Then
            If UCase(Trim(FormType)) = "DOC" Then
                xml_err_view = 0

                ' The colour-print notice applies only to FORM1 and FORM4S, and only when the
                ' assessment year's first part is 2015 or earlier.
                If (UCase(Trim(frmforms_form_name)) = "FORM1" Or UCase(Trim(frmforms_form_name)) = "FORM4S") And (ay_First_part <= 2015) Then

                    If UCase(Trim(frmforms_form_name)) = "FORM1" Then
                        sqLstr = "PDF_PRINT_FORM1"
                    Else
                        sqLstr = "PDF_PRINT_FORM4S"
                    End If

                    ' CanShowMessage decides per message key whether the notice is shown.
                    If CanShowMessage(sqLstr, 0, 0) Then
                        ShowMsgBox(c_str & " will be generated in 'pdf'. The instruction of IT department as posted in their website is as follows:" & vbCrLf & vbCrLf _
                                   & """No Black and White forms will be accepted and only standard forms with appropriate colors prescribed, fonts used, paper size, paper quality, Bar Code Values will be accepted by the department.""" & vbCrLf & vbCrLf & _
                                   "Therefore, while printing the same, please follow the instructions given below." & vbCrLf & vbCrLf & _
                                   "   1. Print in a colour printer." & vbCrLf & _
                                   "   2. Go to 'File' menu --> Print --> Page handling --> select 'Page scaling' as" & vbCrLf & _
                                    "       'NONE'" & vbCrLf & _
                                   "   3. Go to 'File' menu --> Print --> Page setup --> select paper size as 'A4'" & vbCrLf & _
                                    "       or Go to 'File' menu --> Print setup --> select paper size as 'A4'" & vbCrLf & _
                                    "   4. Use A4 size paper of good quality for printing", sqLstr, 0, 0, "Welrezo CA-ERP", "", 0, "", 0, 0, "")


                    End If
                End If
            End If
        End If

        ''show the records which is stored in table
        full_table = frmforms_table_get("LBLTABLE", False)
        ' For GSTR1 and its summary with IFF upload selected, the table name is redirected and the
        ' flag is kept so the template name is redirected the same way later.
        If (UCase(frmforms_form_name) = "FORMGSTR1" Or UCase(frmforms_form_name) = "FORMGSTR1SUMMARY") Then
            If isGST_UploadinvoiceIFF_selected(False, Nothing) Then
                full_table = Replace(full_table, "GSTR1", "GSTR1IFF")
                blnIsIFF_FiledinbulkU = True
            End If
        End If

        If other_type_form = False Then
            ' Here "Form" is replaced with no trailing space, so "Form2" reads "ITR2".
            frmReport.Label6.Text = Replace(frmforms_form_name, "Form", "ITR", 1, -1, CompareMethod.Text) & " is being generated. Please wait"
        Else
            frmReport.Label6.Text = frmforms_form_name & " is being generated. Please wait"
        End If

        formtogrid(Me, msfg1, -1, -1)
        ' Row 1, column 3 is set to the first four characters of the header text in row 0, column
        ' 3.
        msfg1.set_TextMatrix(1, 3, Mid(msfg1.get_TextMatrix(0, 3), 1, 4))

        ' Starts as True, so when PaperReturn_Auto is 2 validation is skipped and generation goes
        ' ahead.
        allcorect = True

        'When Print Report by paper is done, do not show any error for incorrect record
        If Not PaperReturn_Auto = 2 Then

            If UCase(Trim(FormType)) = "DOC" Then

                '' Form BA will be directly handled from here,as default form validation must be bypassed in form BA.
                If UCase(frmforms_form_name) <> "FORMBA" And UCase(frmforms_form_name) <> "FORM3CEB" Then
                    allcorect = dataforforms_30(MDIItax.MSFGforms, full_table, filemodule.ConOtherAY, "", False)
                Else

                    If UCase(frmforms_form_name) = "FORM3CEB" Then
                        If ay_First_part > 2015 Then
                            allcorect = dataforforms_30(MDIItax.MSFGforms, full_table, filemodule.ConOtherAY, "", False)
                        Else
                            allcorect = dataforforms_30(MDIItax.MSFGforms, full_table & "_1516", conothers, "", False)
                        End If

                    Else
                        allcorect = dataforforms_30(MDIItax.MSFGforms, full_table, conothers, "", False)
                    End If

                End If
            Else
                ' For a non-DOC type with Specialxmlflag 3, the computed form name is passed with
                ' an "XML_" prefix; otherwise an empty string is passed.
                If Specialxmlflag = 3 Then strCompanyGST = "XML_" + c_str

                allcorect = dataforforms_30(MDIItax.MSFGforms, full_table, filemodule.ConOtherAY, strCompanyGST, False)
            End If


        End If
        ' If validation fails, nothing is generated, but the resets after this block still run.
        If allcorect = True Then
            ' Normal_Show 0 calls common_click with 1 as the third argument; any other value takes
            ' the branch below with 0.
            If Normal_Show = 0 Then
                If FormType = "XML" Then

                    ' Recreation uses its own message and hides Label2(3); AssNamPAN is passed on
                    ' only in this XML branch.
                    If advrecreate = True Then
                        frmReport.Label6.Text = "Reports are getting recreated.Please wait."
                        frmReport.Label2(3).Visible = False
                    Else
                        frmReport.Label6.Text = Replace(frmforms_form_name, "Form", "ITR", 1, -1, CompareMethod.Text) & " - E Return is being generated. Please wait"
                    End If

                    common_click(frmforms_table_get("DOTFILE", False), FormType, 1, 0, -1, advrecreate, AssNamPAN, False, 0)
                Else
                    frmReport.Label6.Text = Replace(frmforms_form_name, "Form", "ITR", 1, -1, CompareMethod.Text) & " - Paper Return is being generated. Please wait"

                    common_click(frmforms_table_get("DOTFILE", False), FormType, 1, 0, -1, False, "", False, 0)
                End If
            Else
                full_table = frmforms_table_get("DOTFILE", False)

                If Specialxmlflag = 3 Then
                    ' With Specialxmlflag 3, "3CD" in the template name is replaced by the
                    ' evaluated form name.
                    full_table = Replace(full_table, "3CD", c_str, 1, -1, CompareMethod.Text)
                Else

                    If blnIsIFF_FiledinbulkU Then
                        full_table = Replace(full_table, "GSTR1", "GSTR1IFF")
                    End If

                End If

                If UCase(frmforms_form_name) = "FORM3CEB" Then
                    If ay_First_part > 2015 Then
                        ' The suffix is built from AssYear characters 3–4 and 8–9; for "2016-2017"
                        ' it is "16" and "17", giving "_1617".
                        common_click(full_table & "_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2), "DOC", 0, 0, -1, False, "", False, 0)
                    Else
                        common_click(full_table & "_1516", "DOC", 0, 0, -1, False, "", False, 0)
                    End If
                Else
                    common_click(full_table, FormType, 0, Specialxmlflag, -1, False, "", False, 0)
                End If

            End If
        End If

        ''show the records which is stored in table ends

        If fromWarningWindow Then
            ref_table_name = ""
        End If
        lblErrWarningButton(1).Tag = ""
        ' can_pro is left as it is during advanced recreation, so an ongoing recreate run can
        ' continue.
        If advrecreate = False Then
            can_pro = False
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' The report grid is cut back to one row and 13 columns for the next use.
        MDIItax.MSFG_report.Rows = 1
        MDIItax.MSFG_report.Cols = 13
        Exit Sub
' An error jumps here past the resets above, so ref_table_name, the button tag and can_pro keep
' whatever values they had.
ErrHandler:
        sqLstr = Err.Description & Space(10) & "showClick_event"
        msglog(sqLstr, False, True)
    End Sub
    Private Sub msfgWarning_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgWarning.DblClick
        On Error GoTo ErrHandler


        ' A double-click clears the third show-all option, records feature use, and sets
        ' xml_err_view to 15 before the shared handler runs.
        chkShowAll(2).CheckState = System.Windows.Forms.CheckState.Unchecked
        StoreUsedFeatureInFile("Warning Msgs", False)

        xml_err_view = 15
        proc_stack = proc_stack & ">cj"

        MsfgError_warning_DblClick_event(msfgWarning)

        Exit Sub
ErrHandler:
        msglog((Err.Description & Space(10) & "msfgWarning_DblClick"), False, True)
    End Sub
    Private Sub msfgWarning_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgWarning.EnterCell
        On Error GoTo ErrHandler
        ' While no_rwcl_chg is 1, cell-entry events are ignored.
        If no_rwcl_chg = 1 Then Exit Sub
        msfgError_warning_EnterCell_event(msfgWarning)

        Exit Sub
ErrHandler:
        msglog((Err.Description & Space(10) & "msfgWarning_EnterCell"), False, True)
    End Sub
    Private Sub msfgWarning_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfgWarning.KeyDownEvent
        On Error GoTo ErrHandler

        proc_stack = proc_stack & ">ck"
        ' Form-level key handling runs first; a key code of 0 afterwards stops processing, so the
        ' grid handler does not receive that key.
        FormKeyDownEvent(eventArgs.keyCode, eventArgs.shift)
        If eventArgs.keyCode = 0 Then Exit Sub

        msfgError_warning_KeyDown_event(msfgWarning, eventArgs.keyCode, eventArgs.shift)
        Exit Sub
ErrHandler:
        msglog((Err.Description & Space(10) & "msfgWarning_KeyDown"), False, True)
    End Sub
    Private Sub msfgWarning_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfgWarning.KeyPressEvent
        On Error GoTo ErrHandler
        proc_stack = proc_stack & ">cl"

        ' Unlike key-down, key-press always reaches the grid handler after form-level handling.
        FormKeyPressEvent(eventArgs.keyAscii)

        msfgError_warning_KeyPress_event(msfgWarning, eventArgs.keyAscii)
        Exit Sub
ErrHandler:
        msglog((Err.Description & Space(10) & "msfgWarning_KeyPress"), False, True)
    End Sub
    Private Sub msfgWarning_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgWarning.RowColChange
        On Error GoTo ErrHandler
        ' Same guard as EnterCell, so programmatic moves made while the flag is 1 do not trigger
        ' row/column logic.
        If no_rwcl_chg = 1 Then Exit Sub

        msfgError_Warning_RowColChange_event(msfgWarning)

        Exit Sub
ErrHandler:
        msglog((Err.Description & Space(10) & "msfgWarning_RowColChange"), False, True)
    End Sub
    Private Sub msfgWarning_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgWarning.Scroll
        On Error GoTo ErrHandler
        If no_rwcl_chg = 1 Then Exit Sub

        ' The scroll routine takes no grid argument, unlike the other delegated handlers.
        msfgError_Warning_Scroll()


        Exit Sub
ErrHandler:
        msglog((Err.Description & Space(10) & "msfgWarning_Scroll"), False, True)
    End Sub
End Class
