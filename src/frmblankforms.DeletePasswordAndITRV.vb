' Handles two panels of the shared blank form: a grid for clearing saved website login passwords,
' and a prompt that takes a PAN and date of birth to open an ITRV PDF. For passwords, the grid
' click and key handlers toggle a "1" flag in each row's last column, and cmdDeletePassword_Click
' later collects the flagged rows, blanks their password columns and logs each key. The resize
' handler sizes the form to fit the password frame and centres it. The ITRV open handler validates
' the inputs, builds the password string and opens the file. Afterwards it records filing and MIS
' data and always closes the form itself.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
#If Not OLD_VB Then
Imports Microsoft.VisualBasic.Compatibility
#End If
Imports ADODB
Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears saved passwords for every flagged grid row in one UPDATE per connection, then writes
    ''' one log entry per key and connection. Rows are read bottom to top so that RemoveItem never
    ''' shifts a row that is still to be visited.
    ''' </summary>
    Private Sub cmdDeletePassword_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeletePassword.Click
        On Error GoTo UpperLevelErrorHandler
        Dim int_i As Integer
        Dim atoz As Byte
        Dim PANstr As String
        Dim Records_Identify As String
        Dim atleast1row_passworddelet As Boolean

        Dim ADOWithPass As Boolean
        Dim admin_passwrd_flag As Boolean

        atleast1row_passworddelet = False

        PANstr = ""

        ' Bit 0 of DatabaseType picks the atoz value passed to CheckTableExist; the same bit also
        ' turns off every SaveMisUpdationINUpdationLog call further down.
        If (DatabaseType And 1) = 1 Then
            atoz = 1
        Else
            atoz = 0
        End If
        For int_i = msfgDeletePassword.Rows - 1 To 1 Step -1

            If msfgDeletePassword.get_TextMatrix(int_i, msfgDeletePassword.Cols - 1) = "1" Then

                ' Column 2 holds the key (GSTIN or PAN); spaces are stripped and single quotes
                ' doubled, so rows A1 and B2 build the list 'A1','B2', with a trailing comma.
                PANstr = PANstr & "'" & Replace(Replace(msfgDeletePassword.get_TextMatrix(int_i, 2), " ", ""), "'", "''") & "',"

                If impcon = 50 Then
                    Records_Identify = "3010"
                Else
                    Records_Identify = "227"
                End If

                ' The confirmation is asked only once, because the flag is raised after the first
                ' row is removed; a reply of 7 (the value of MsgBoxResult.No) leaves before any
                ' row or table is changed.
                If Not admin_passwrd_flag Then
                    If msgwinman(Records_Identify, "", "", "") = 7 Then
                        Exit Sub
                    End If
                End If

                ' Once only the header and one data row remain, the last row is not removed;
                ' instead the grid, its caption and the button are hidden or disabled, and the
                ' message reflects which site's passwords were cleared.
                If msfgDeletePassword.Rows > 2 Then
                    msfgDeletePassword.RemoveItem(int_i)
                    admin_passwrd_flag = True
                Else
                    msfgDeletePassword.Visible = False
                    lblDeleteEfilingPassword(1).Visible = False
                    cmdDeletePassword.Enabled = False
                    If GST_Software = 1 Then
                        If impcon = 40 Then
                            lblDeleteEfilingPassword(0).Text = "All the Login Passwords for e-Way bill website, which were saved, have been deleted."
                        Else
                            If impcon = 50 Then
                                lblDeleteEfilingPassword(0).Text = "All the Login Passwords for GST e-Invoice website, which were saved, have been deleted."
                            Else
                                lblDeleteEfilingPassword(0).Text = "All the Login Passwords for GST website, which were saved, have been deleted."
                            End If
                        End If

                    Else
                        lblDeleteEfilingPassword(0).Text = "All the Login Passwords for e-filing website, which were saved, have been deleted."
                    End If
                End If
                atleast1row_passworddelet = True
            End If
        Next

        If atleast1row_passworddelet Then
            ' Drops the trailing comma so the list can sit inside an SQL IN clause.
            PANstr = Mid(PANstr, 1, Len(PANstr) - 1)

            ' GST mode updates LoginDetails by GSTIN, and the column depends on impcon: 40 clears
            ' eway_password, 50 clears einvoice_password, any other value clears Password and
            ' password_enc. Otherwise static_MIS is updated by PAN. Each update also sets
            ' Date_time to the current time.
            If GST_Software = 1 Then
                If impcon = 40 Then
                    ConStaticMIS.Execute("update [LoginDetails] set [eway_password]='',[Date_time]='" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "' where [GSTIN] in (" & PANstr & ")")
                    ' The common database is updated only if it has the table; ADOWithPass records
                    ' that, so the loop below logs a second entry for it.
                    If CheckTableExist(ConCommonMIS, "LoginDetails", atoz) = True Then
                        ConCommonMIS.Execute("update [LoginDetails] set [eway_password]='',[Date_time]='" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "' where [GSTIN] in (" & PANstr & ")")
                        ADOWithPass = True
                    End If
                Else
                    If impcon = 50 Then
                        ConStaticMIS.Execute("update [LoginDetails] set [einvoice_password]='',[Date_time]='" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "' where [GSTIN] in (" & PANstr & ")")
                        If CheckTableExist(ConCommonMIS, "LoginDetails", atoz) = True Then
                            ConCommonMIS.Execute("update [LoginDetails] set [einvoice_password]='',[Date_time]='" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "' where [GSTIN] in (" & PANstr & ")")
                            ADOWithPass = True
                        End If
                    Else
                        ConStaticMIS.Execute("update [LoginDetails] set [Password]='',[password_enc]='',[Date_time]='" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "' where [GSTIN] in (" & PANstr & ")")
                        If CheckTableExist(ConCommonMIS, "LoginDetails", atoz) = True Then
                            ConCommonMIS.Execute("update [LoginDetails] set [Password]='',[password_enc]='',[Date_time]='" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "' where [GSTIN] in (" & PANstr & ")")
                            ADOWithPass = True
                        End If
                    End If
                End If
            Else
                ConStaticMIS.Execute("update [static_MIS] set [pass_word]='',[password_enc]='',[Date_Time]='" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "' where [PAN] in (" & PANstr & ")")

                If CheckTableExist(ConCommonMIS, "static_MIS", atoz) = True Then
                    ConCommonMIS.Execute("update [static_MIS] set [pass_word]='',[password_enc]='',[Date_Time]='" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "' where [PAN] in (" & PANstr & ")")
                    ADOWithPass = True

                End If
            End If


            ' Restores one trailing comma so every item, the last included, ends in a comma for
            ' the split loop.
            PANstr = PANstr & ","

            ' Splits the list back into bare keys. With 'A1','B2', the first pass takes Mid from
            ' position 2 ("A1','B2',"), whose first comma is at 4, and keeps 4-2=2 characters,
            ' giving A1; PANstr then becomes 'B2', and the next pass yields B2 and leaves it
            ' empty.
            While PANstr <> ""
                Records_Identify = Mid(PANstr, 2)
                Records_Identify = Mid(Records_Identify, 1, InStr(1, Records_Identify, ",") - 2)
                PANstr = Mid(PANstr, InStr(1, PANstr, ",") + 1)

                If GST_Software = 1 Then
                    If impcon = 40 Then
                        If Not ((DatabaseType And 1) = 1) Then
                            ' The False call logs the change against the static connection; the
                            ' matching True call below logs it against the common one.
                            SaveMisUpdationINUpdationLog("LoginDetails", Records_Identify, "Update", "eway_password", False, False)
                        End If
                        If ADOWithPass = True Then
                            If Not ((DatabaseType And 1) = 1) Then
                                SaveMisUpdationINUpdationLog("LoginDetails", Records_Identify, "Update", "eway_password", True, False)
                            End If
                        End If
                    Else

                        If impcon = 50 Then
                            If Not ((DatabaseType And 1) = 1) Then
                                SaveMisUpdationINUpdationLog("LoginDetails", Records_Identify, "Update", "einvoice_password", False, False)
                            End If

                            If ADOWithPass = True Then
                                If Not ((DatabaseType And 1) = 1) Then
                                    SaveMisUpdationINUpdationLog("LoginDetails", Records_Identify, "Update", "einvoice_password", True, False)
                                End If

                            End If

                        Else
                            If Not ((DatabaseType And 1) = 1) Then
                                SaveMisUpdationINUpdationLog("LoginDetails", Records_Identify, "Update", "password|password_enc", False, False)
                            End If

                            If ADOWithPass = True Then
                                If Not ((DatabaseType And 1) = 1) Then
                                    SaveMisUpdationINUpdationLog("LoginDetails", Records_Identify, "Update", "password|password_enc", True, False)
                                End If
                            End If
                        End If
                    End If

                Else
                    If Not ((DatabaseType And 1) = 1) Then
                        SaveMisUpdationINUpdationLog("static_MIS", Records_Identify, "Update", "pass_word|password_enc", False, False)
                    End If
                    If ADOWithPass = True Then
                        If Not ((DatabaseType And 1) = 1) Then
                            SaveMisUpdationINUpdationLog("static_MIS", Records_Identify, "Update", "pass_word|password_enc", True, False)
                        End If
                    End If

                End If
            End While
        Else
            ' Nothing was flagged, so a message is shown and focus returns to the grid.
            If GST_Software = 1 Then
                Records_Identify = "1791"
            Else
                Records_Identify = "228"

            End If

            msgwinman(Records_Identify, "", "", "")
            msfgDeletePassword.Focus()

        End If
        Exit Sub
UpperLevelErrorHandler:
        msglog(Err.Description & Space(10) & "cmdDeletePassword_Click", False, True)
    End Sub
    ''' <summary>
    ''' Sets the form's size and position from the password frame when impcon is 11, 40 or 50.
    ''' </summary>
    Private Sub frmblankforms_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error GoTo UpperLevelErrorHandler
        Static AlreadyGoing As Boolean
        Dim showsPasswordPanel As Integer
        If IsFrmBlankFormsLoad = 0 Then Exit Sub
        If IsInitializing = True Then Exit Sub
        ' The static AlreadyGoing flag blocks re-entry, since setting Height, Width, Top and Left
        ' raises Resize again.
        If AlreadyGoing = True Then Exit Sub
        AlreadyGoing = True

        Select Case impcon

            Case 11, 40, 50
                showsPasswordPanel = 1
            Case Else
                showsPasswordPanel = 0
        End Select
        If showsPasswordPanel <> 0 Then
            fraDeleteEfilingPassword.Visible = True
            fraDeleteEfilingPassword.Left = 0
            fraDeleteEfilingPassword.Top = 0
            ' Outer size equals frame size plus the border and title chrome, found as the outer
            ' size minus the client size. For example, a 300-unit frame on a form whose outer and
            ' client heights are 340 and 300 gives a height of 340.
            Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraDeleteEfilingPassword.Height) + (VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(Me.ClientRectangle.Height)))
            Me.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fraDeleteEfilingPassword.Width) + (VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Me.ClientRectangle.Width)))
            ' Centres the form on the primary screen by halving the space left beside it on each
            ' axis.
            Me.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - (VB6.PixelsToTwipsY(Me.Height))) / 2)
            Me.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - (VB6.PixelsToTwipsX(Me.Width))) / 2)
        End If
        AlreadyGoing = False
        Exit Sub
UpperLevelErrorHandler:
        ' Lowers the flag on error as well, or later resizes would stay blocked.
        AlreadyGoing = False
        msglog(Err.Description & Space(10) & "Form_Resize", False, True)
    End Sub

    ''' <summary>
    ''' Mouse clicks and the Space key share one toggle routine, so both mark rows the same way.
    ''' </summary>
    Private Sub msfgDeletePassword_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgDeletePassword.ClickEvent
        On Error GoTo UpperLevelErrorHandler
        msfgDeletePassword_Click_event()
        Exit Sub
UpperLevelErrorHandler:
        msglog(Err.Description & Space(10) & "msfgDeletePassword_Click", False, True)
    End Sub
    Private Sub msfgDeletePassword_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfgDeletePassword.KeyPressEvent
        On Error GoTo UpperLevelErrorHandler
        ' Every key first goes to the form-wide key handler; only Space also toggles the current
        ' row.
        FormKeyPressEvent(eventArgs.keyAscii)
        If eventArgs.keyAscii = Keys.Space Then
            msfgDeletePassword_Click_event()
        End If
        Exit Sub
UpperLevelErrorHandler:
        msglog(Err.Description & Space(10) & "msfgDeletePassword_KeyPress", False, True)
    End Sub

    ''' <summary>
    ''' Toggles a row's delete flag when the current cell is in column 0 below the header. The
    ''' hidden last column stores "1" or "", which is all cmdDeletePassword_Click reads, and the
    ''' check1 or check0 icon shows the state.
    ''' </summary>
    Private Sub msfgDeletePassword_Click_event()
        On Error GoTo UpperLevelErrorHandler
        If msfgDeletePassword.Col = 0 And msfgDeletePassword.Row > 0 Then
            If msfgDeletePassword.get_TextMatrix(msfgDeletePassword.Row, msfgDeletePassword.Cols - 1) <> "1" Then
                msfgDeletePassword.CellPicture = WingridCellPicture(curdir1 & "\Icons\check1.ico", 0, 0, 0, 0)
                msfgDeletePassword.set_TextMatrix(msfgDeletePassword.Row, msfgDeletePassword.Cols - 1, "1")
            Else
                msfgDeletePassword.CellPicture = WingridCellPicture(curdir1 & "\Icons\check0.ico", 0, 0, 0, 0)
                msfgDeletePassword.set_TextMatrix(msfgDeletePassword.Row, msfgDeletePassword.Cols - 1, "")
            End If
        End If
        Exit Sub
UpperLevelErrorHandler:
        msglog(Err.Description & Space(10) & "msfgDeletePassword_Click_event", False, True)
    End Sub

    ''' <summary>
    ''' Adds row heights 0 through uptorow inclusive, or column widths when colflag is True; uptorow
    ''' 2 sums three entries. On error the result stays 0, because it is assigned only after the
    ''' loop.
    ''' </summary>
    Private Function sumheight(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal uptorow As Integer, Optional ByRef colflag As Boolean = False) As Integer
        On Error GoTo UpperLevelErrorHandler
        Dim loopsrow As Integer
        Dim sum As Integer
        If colflag = False Then
            For loopsrow = 0 To uptorow
                sum = sum + msfg.get_RowHeight(loopsrow)
            Next
        Else
            For loopsrow = 0 To uptorow
                sum = sum + msfg.get_ColWidth(loopsrow)
            Next
        End If
        sumheight = sum
        Exit Function
UpperLevelErrorHandler:
        msglog(Err.Description & Space(10) & "sumheight", False, True)
    End Function

    ''' <summary>
    ''' show_msgbox turns False only after Close returns. If Close raises an error, the handler
    ''' therefore lowers form_closed_in_code again, so the form is not left marked as closed by
    ''' code.
    ''' </summary>
    Private Sub cmdITRVCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdITRVCancel.Click
        On Error GoTo err_cmditrvcancel
        Dim show_msgbox As Boolean
        show_msgbox = True
        form_closed_in_code = True

        If Not Me.IsHandleCreated Then Me.Select()
        Me.Close()
        show_msgbox = False
        Exit Sub
err_cmditrvcancel:
        msglog(Err.Description & Space(10) & "cmdITRVCancel_Click", False, True)

        If show_msgbox Then form_closed_in_code = False
    End Sub
    Private Sub cmdITRVopen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdITRVOpen.Click
        On Error GoTo err_cmditrvopen
        ' when open ITRV, cal MIS to stoer MIS, only when valid basic parameters require (pass, dob, ay)
        Dim Date_of_filing As String
        Dim Ayselect As String
        Dim ACK_No As String
        Dim Pan_Tin As String
        Dim pdf_file_name As String
        Dim msg3 As String
        Dim close_within_open_itrv As Boolean
        Dim required_str As String
        ' If the date-of-birth or PAN box still has focus, its lost-focus validation is run here
        ' first. When validation fails, focus stays on that box and nothing is opened.
        If CheckISActiveControl(Me, "TextBox", txtDOB.Name, -1) Then
            If Not txtDOB_LostFocus_event(txtDOB) Then
                txtDOB.Focus()
                txtDOB.SelectionLength = 0
                Exit Sub
            End If
        ElseIf CheckISActiveControl(Me, "TextBox", txtpan.Name, -1) Then
            If Not txtPAN_LostFocus_event(txtpan) Then
                txtpan.Focus()
                txtpan.SelectionLength = 0
                Exit Sub
            End If
        End If
        ' An empty PAN offers to open the file without filling a password; on Yes the file is
        ' opened and the form closes.
        If Trim(txtpan.Text) = "" Then
            msg3 = "229"
            If msgwinman(msg3, "", "", "") = MsgBoxResult.Yes Then
                CheckAndShellExecute(Me, "open", getArgColVal("ITRVfileName", argumentStr_ITRv), "", "", 3, True, 0)
                close_within_open_itrv = True
                form_closed_in_code = True

                If Not Me.IsHandleCreated Then Me.Select()
                Me.Close()
                close_within_open_itrv = False
            Else
                txtpan.Focus()
                txtpan.SelectionLength = 0
            End If
            Exit Sub
        End If
        ' The date counts as missing when it is empty or equals txtDOB.Tag, compared ignoring case
        ' and surrounding spaces.
        If Trim(txtDOB.Text) = "" Or UCase(Trim(txtDOB.Text)) = UCase(Trim(txtDOB.Tag)) Then
            msg3 = "230"
            If msgwinman(msg3, "", "", "") = MsgBoxResult.Yes Then
                CheckAndShellExecute(Me, "open", getArgColVal("ITRVfileName", argumentStr_ITRv), "", "", 3, True, 0)
                close_within_open_itrv = True
                form_closed_in_code = True

                If Not Me.IsHandleCreated Then Me.Select()
                Me.Close()
                close_within_open_itrv = False
            Else
                txtDOB.Text = ""
                txtDOB.Focus()
                txtDOB.SelectionLength = 0
            End If
            Exit Sub
        End If

        ' Password string: the lower-cased PAN without spaces, followed by the date of birth
        ' converted by get_required_format with a ddmmyyyy format.
        required_str = LCase(Trim(Replace(txtpan.Text, " ", ""))) & get_required_format(txtDOB.Text & ",ddmmyyyy)")

        ' The button stays disabled, since every path from here without an error ends by closing
        ' the form.
        cmdITRVOpen.Enabled = False

        pdf_file_name = getArgColVal("ITRVfileName", argumentStr_ITRv)
        ' InStr returning 1 means the path begins with the FormV data folder, compared
        ' case-insensitively. Only such files are checked against the PAN, the date and characters
        ' 3-4 of the AY argument, and the form closes unopened if the check reports them invalid.
        If InStr(1, pdf_file_name, data_folder_path & "\FormV\", CompareMethod.Text) = 1 Then
            Ayselect = getArgColVal("AY", argumentStr_ITRv)
            If CheckITRV_PDFfile_InValid(getArgColVal("ITRVfileName", argumentStr_ITRv), required_str, txtpan.Text, txtDOB.Text, "", Mid(Ayselect, 3, 2)) Then
                close_within_open_itrv = True
                form_closed_in_code = True

                If Not Me.IsHandleCreated Then Me.Select()
                Me.Close()
                close_within_open_itrv = False
                Exit Sub
            End If
        End If
        If shellExecute_fillPassword_ITRv(Me, getArgColVal("ITRVfileName", argumentStr_ITRv), required_str, True, False) Then


            ACK_No = getArgColVal("ACKno", argumentStr_ITRv)
            Pan_Tin = getArgColVal("PAN", argumentStr_ITRv)
            pdf_file_name = getArgColVal("ITRVfileName", argumentStr_ITRv)
            If InStr(1, pdf_file_name, data_folder_path & "\FormV\", CompareMethod.Text) = 1 Then
                ' For FormV files whose arguments carry an acknowledgement number but no PAN, the
                ' typed PAN is used and the filing record is updated with the filing date and AY.
                If Trim(Pan_Tin) = "" And Not Trim(ACK_No) = "" Then
                    Pan_Tin = txtpan.Text
                    Date_of_filing = getArgColVal("FILINGDATE", argumentStr_ITRv)
                    Ayselect = getArgColVal("AY", argumentStr_ITRv)
                    updateEfilingTable(ACK_No, Pan_Tin, pdf_file_name, Date_of_filing, Ayselect, False, Nothing, False)
                End If
            End If
            ' Runs only when the file was opened with the filled password, passing the PAN (from
            ' the arguments or typed) and the date returned by datevalidity.
            Call get_set_MIS_Data(Pan_Tin, getArgColVal("AY", argumentStr_ITRv), True, datevalidity(txtDOB.Text, 0, 0), "")
        End If
        close_within_open_itrv = True
        form_closed_in_code = True

        If Not Me.IsHandleCreated Then Me.Select()
        Me.Close()
        close_within_open_itrv = False
        Exit Sub
err_cmditrvopen:
        msglog(Err.Description & Space(10) & "cmdITRVopen_Click", False, True)

        ' Same recovery as the cancel button: the closed-in-code flag is lowered only if the error
        ' came while Close was running.
        If close_within_open_itrv Then form_closed_in_code = False
    End Sub
End Class
