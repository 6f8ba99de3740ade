' Lets the user pick an entry from a CA details file, writes the choice into
' frmblankforms_closedfor and then closes the form. loadCALogin reads the file into the grid
' MSF_CADestailsFromFile and counts rows whose column 3 is filled. With one such row it shows a
' fixed label, with several a combo list, and with none it closes at once. The option handlers and
' the combo handler only change what is visible. CmdCALogin_Click finds the chosen row by its
' column 5 text and builds a closed-for string whose code depends on the shared value impcon.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form
	
	
	Private Sub cmbCAName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbCAName.SelectedIndexChanged
		Dim i, j As Integer
		Dim caloginarr(25) As String
		
		Dim fs As New Scripting.FileSystemObject
		On Error GoTo LblErr1
        ' Puts the combo back into the colour that loadCALogin uses for a real entry, not the
        ' placeholder colour set alongside "Select CA Name".
        cmbCAName.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        optdiffCA.Checked = False
		lblmemno.Visible = True
		LblCAmemnum.Visible = True
		
		' The match on column 5 ignores case and outer spaces, and the first match wins. If no row
		' matches, LblCAmemnum keeps its previous text.
		For i = 0 To MSF_CADestailsFromFile.Rows - 1
			If Trim(UCase(MSF_CADestailsFromFile.TextMatrix(i, 5))) = Trim(UCase(cmbCAName.Text)) Then
				LblCAmemnum.Text = Trim(MSF_CADestailsFromFile.TextMatrix(i, 0))
				Exit For
			End If
		Next 
		Exit Sub
LblErr1: 
		msglog(Err.Description & Space(10) & "cmbCAName_Click", False, True)
	End Sub
	
	Private Sub CmdCALogin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCALogin.Click
		Dim j1, i, j As Integer
		
		Dim fs As New Scripting.FileSystemObject
		Dim infoarr(25) As String
        Dim mainmsg, obencoutecheadr, obencoutputstr, exeout_str, temp_pan As String
		Dim temp_updateca_name As String
		Dim MemNum_col, Name_col, Pan_col As Integer
        Dim Temp_CA_Error As Boolean
		Dim msgind As MsgBoxResult
		temp_updateca_name = ""
		temp_pan = ""
		mainmsg = ""
		' The names do not match their use. Column 0 becomes #sMembershipnum$, column 2 becomes
		' #PAN_No$, and column 5 is only compared with the displayed name.
		MemNum_col = 2
		Name_col = 0
		Pan_col = 5
		
		On Error GoTo LblErr1
		
		
        ' Leaves the form open while the combo still shows its placeholder, unless "different CA"
        ' is chosen.
        If cmbCAName.Visible = True And Trim(UCase(cmbCAName.Text)) = "SELECT CA NAME" And Not optdiffCA.Checked = True Then
            Call MsgWelrezo("1125", "", "", "")
            Exit Sub
        End If
		
		' Emptying the grid means no row is found below, so the membership and PAN values stay ""
		' in the closed-for string.
		If optdiffCA.Checked = True Then
			MSF_CADestailsFromFile.Rows = 0
		End If
		
		' With exactly one row, that row is used as it is, whatever the displayed text says.
		If MSF_CADestailsFromFile.Rows = 1 Then
			temp_updateca_name = Trim(MSF_CADestailsFromFile.TextMatrix(0, Name_col))
			temp_pan = Trim(MSF_CADestailsFromFile.TextMatrix(0, MemNum_col))
		ElseIf MSF_CADestailsFromFile.Rows > 1 Then
			For j1 = 0 To MSF_CADestailsFromFile.Rows - 1
				' Compares against the combo when it is shown, otherwise against lblCA. For
				' example, combo text " abc" matches a column 5 value of "ABC ".
				If Trim(UCase(MSF_CADestailsFromFile.TextMatrix(j1, Pan_col))) = Trim(UCase(IIf(cmbCAName.Visible, cmbCAName.Text, lblCA.Text))) Then
					temp_updateca_name = Trim(MSF_CADestailsFromFile.TextMatrix(j1, Name_col))
					temp_pan = Trim(MSF_CADestailsFromFile.TextMatrix(j1, MemNum_col))
					Exit For
				End If
			Next 
		End If
		' In mode 42 the chosen column 0 value is passed for deletion, and no closed-for string is
		' set in this method.
		If impcon = 42 Then
			DeleteCAPassword(temp_updateca_name)
		End If
		
		' Maps 17, 18, 19, 24 and 46 to codes 7 to 11, and only code 10 carries the PAN. Any other
		' impcon leaves frmblankforms_closedfor unchanged.
		If impcon = 17 Then
			frmblankforms_closedfor = "#Closedfor$7|#sMembershipnum$" & temp_updateca_name & "|"
		ElseIf impcon = 18 Then 
			frmblankforms_closedfor = "#Closedfor$8|#sMembershipnum$" & temp_updateca_name & "|"
		ElseIf impcon = 19 Then 
			frmblankforms_closedfor = "#Closedfor$9|#sMembershipnum$" & temp_updateca_name & "|"
		ElseIf impcon = 24 Then 
			frmblankforms_closedfor = "#Closedfor$10|#sMembershipnum$" & temp_updateca_name & "|#PAN_No$" & temp_pan & "|"
		ElseIf impcon = 46 Then 
			frmblankforms_closedfor = "#Closedfor$11|#sMembershipnum$" & temp_updateca_name & "|"
		End If
		
		' With Option Strict Off, True converts to -1, so this selects the form only when its
		' handle does not exist yet.
		If Me.IsHandleCreated = 0 Then Me.Select()
		
		Me.Close()
        Exit Sub
        
LblErr1: 
        Call msglog(Err.Description & Space(10) & "CmdCALogin_Click", False, True)
        If Temp_CA_Error Then
            form_closed_in_code = False
        End If
    End Sub
    ''' <summary>
    ''' Raises both flags before Close so that closing handlers can see the close came from code.
    ''' Afterwards it clears only the ByRef flag and frmneedto_close, and form_closed_in_code stays
    ''' True. If Close throws, those two are left as they were.
    ''' </summary>
    Private Sub close_frm(ByRef temp_form_closed_in_code As Boolean, ByRef frmneedto_close As Byte)
        Try
            temp_form_closed_in_code = True
            form_closed_in_code = True
            If Me.IsHandleCreated = 0 Then Me.Select()
            Me.Close()
            temp_form_closed_in_code = False
            frmneedto_close = 0
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "close_frm", False, True)
        End Try
    End Sub

    Private Sub optdiffCA_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optdiffCA.CheckedChanged
        ' Only the button that becomes checked acts, so the event raised by its partner being
        ' unchecked is ignored. The same holds while the form is still initializing.
        If eventSender.Checked Then
            On Error GoTo LblErr1
            If IsInitializing Then Exit Sub
            ' Resets the combo to its placeholder. The member number is hidden only when the combo
            ' is the control in use.
            cmbCAName.SelectedText = ""
            cmbCAName.Text = "Select CA Name"
            cmbCAName.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000010)
            If cmbCAName.Visible = True Then
                lblmemno.Visible = False
                LblCAmemnum.Visible = False
            End If
            Exit Sub
LblErr1: 
            msglog(Err.Description & Space(10) & "optdiffCA_Click", False, True)
        End If
    End Sub
    Private Sub optexistCA_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optexistCA.CheckedChanged
        If eventSender.Checked Then
            On Error GoTo LblErr1
            If IsInitializing Then Exit Sub
            ' Shows the member number again unless the placeholder is still selected.
            If cmbCAName.Visible = True And Trim(UCase(cmbCAName.Text)) = "SELECT CA NAME" Then
                lblmemno.Visible = False
                LblCAmemnum.Visible = False
            Else
                lblmemno.Visible = True
                LblCAmemnum.Visible = True
            End If
            Exit Sub
LblErr1: 
            msglog(Err.Description & Space(10) & "optexistCA_Click", False, True)
        End If
    End Sub
    ''' <summary>
    ''' Prepares the form from the CA details file and, depending on how many usable entries it
    ''' finds, shows a label, shows a combo, or closes with a closed-for string.
    ''' </summary>
    Private Sub loadCALogin()
        Dim j As Integer
        Dim file_name, id, id_type As String
        Dim file_to_read As String
        Dim retention As Integer
        Dim tempdiff(25) As String
        Dim tempstring As String
        Dim RastarAc As String
        Dim main_RA_file_to_read, rastar_memnum As String
        Dim caloginarr(25) As String
        Dim fs As New Scripting.FileSystemObject
        Dim cnt As Integer
        Dim temp_CA_ERR As Boolean

        On Error GoTo LblErr1
        retention = -1
        id = ""
        Me.Text = "e-Return filing"

        ' After the read and the validation, a trailing row with a blank column 0 is dropped. A
        ' missing or empty file leaves 26 columns and no rows, so every loop below is skipped and
        ' cnt stays 0.
        If fs.FileExists(data_folder_path & "\OtherData\CALogin_details.txt") Then
            Call FileReadWrite(data_folder_path & "\OtherData\CALogin_details.txt", True, 25, "", "RA", caloginarr, "", MSF_CADestailsFromFile, "", "", False, False, "loadCALogin", False, Nothing)

            Call ValidateCALoginFile(MSF_CADestailsFromFile)
            If MSF_CADestailsFromFile.Rows > 0 Then
                If Trim(MSF_CADestailsFromFile.TextMatrix(MSF_CADestailsFromFile.Rows - 1, 0)) = "" Then
                    MSF_CADestailsFromFile.Rows = MSF_CADestailsFromFile.Rows - 1
                End If
            Else
                MSF_CADestailsFromFile.Cols = 26
                MSF_CADestailsFromFile.Rows = 0
            End If
        Else
            MSF_CADestailsFromFile.Cols = 26
            MSF_CADestailsFromFile.Rows = 0

        End If

        ' Only rows with a filled column 3 are counted and offered. For example, three rows with
        ' one blank column 3 give cnt = 2, which selects the combo path.
        For j = 0 To MSF_CADestailsFromFile.Rows - 1
            If Trim(MSF_CADestailsFromFile.TextMatrix(j, 3)) <> "" Then
                cnt = cnt + 1
            End If
        Next

        ' With a single entry, its column 5 name goes in lblCA and its column 0 goes in
        ' LblCAmemnum. Mode 42 turns the form into a delete screen with no option buttons.
        If cnt = 1 Then
            lblCA.Visible = True
            lblCaName.Visible = True
            For j = 0 To MSF_CADestailsFromFile.Rows - 1
                If Trim(MSF_CADestailsFromFile.TextMatrix(j, 3)) <> "" Then
                    lblCA.Text = Trim(MSF_CADestailsFromFile.TextMatrix(j, 5))
                    If impcon = 42 Then '42=DeleteCAPasswordForAll
                        Me.Text = "Delete CA login password"
                        optexistCA.Visible = False
                        optdiffCA.Checked = False
                        optdiffCA.Visible = False
                        Label4.Text = "          Delete CA login password"
                        Lbllogintxt.Visible = False
                        CmdCALogin.Text = "Delete"
                    Else
                        optexistCA.Visible = True
                        optexistCA.Checked = True
                    End If
                    lblCA.Visible = True
                    lblCaName.Visible = True
                    cmbCAName.Visible = False
                    lblmemno.Visible = True
                    LblCAmemnum.Visible = True
                    LblCAmemnum.Text = Trim(MSF_CADestailsFromFile.TextMatrix(j, 0))
                    Exit For
                End If
            Next

        ElseIf cnt > 1 Then
            ' Mode 42 relabels the form for deletion, but the combo below is still filled so that
            ' an entry can be chosen.
            If impcon = 42 Then '42=DeleteCAPasswordForAll
                Me.Text = "Delete CA login password"
                optexistCA.Visible = False
                optdiffCA.Visible = False
                optdiffCA.Checked = False
                Label4.Text = "          Delete CA login password"
                Lbllogintxt.Visible = False
                CmdCALogin.Text = "Delete"
            Else
                lblCA.Visible = False
                optexistCA.Visible = True
                optexistCA.Checked = True
            End If

            ' Puts the placeholder text in the placeholder colour, which
            ' cmbCAName_SelectedIndexChanged later replaces once an entry is picked.
            cmbCAName.Visible = True
            lblCaName.Visible = True
            cmbCAName.Text = "Select CA Name"
            cmbCAName.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000010)
            For j = 0 To MSF_CADestailsFromFile.Rows - 1
                If Trim(MSF_CADestailsFromFile.TextMatrix(j, 3)) <> "" Then
                    cmbCAName.Items.Add(Trim(MSF_CADestailsFromFile.TextMatrix(j, 5)))
                End If
            Next

            ' Evaluates a formula on the main grid. When the result is not empty and
            ' DetailsForCALoginExport returns a name for it, that name is preselected and the
            ' result is shown as the member number.
            RastarAc = get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[3CDVAL(@4.01.05.25.00.00IN2)])]=5)?[CONCATSTR(0,[3CDVAL(@4.01.05.25.00.00IN2)])]:[3CDVAL(@4.01.05.25.00.00IN2)]]")

            If RastarAc <> "" Then
                tempstring = DetailsForCALoginExport(RastarAc, False)

                If tempstring <> "" Then
                    cmbCAName.Text = tempstring
                    cmbCAName.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
                    LblCAmemnum.Text = RastarAc
                End If
              
                lblCA.Visible = False
                If impcon <> 42 Then
                    optexistCA.Visible = True
                    optexistCA.Checked = True
                End If
            End If
        ElseIf cnt = 0 Then
            ' With no usable entry, the form closes at once. id is still "", so the membership and
            ' PAN fields go out empty, and mode 42 gets its own code, 12.
            If impcon = 42 Then '42=DeleteCAPasswordForAll
                frmblankforms_closedfor = "#Closedfor$12|"
            ElseIf impcon = 17 Then
                frmblankforms_closedfor = "#Closedfor$7|#sMembershipnum$" & id & "|"
            ElseIf impcon = 18 Then
                frmblankforms_closedfor = "#Closedfor$8|#sMembershipnum$" & id & "|"
            ElseIf impcon = 19 Then
                frmblankforms_closedfor = "#Closedfor$9|#sMembershipnum$" & id & "|"
            ElseIf impcon = 24 Then
                frmblankforms_closedfor = "#Closedfor$10|#sMembershipnum$" & id & "|#PAN_No$|"
            ElseIf impcon = 46 Then
                frmblankforms_closedfor = "#Closedfor$11|#sMembershipnum$" & id & "|"
            End If
            If Me.IsHandleCreated = 0 Then Me.Select()
            Me.Close()
        End If

        Exit Sub
LblErr1:
        ' Errors are logged with the method name and the form stays open.
        Call msglog(Err.Description & Space(10) & "loadCALogin", False, True)
        If temp_CA_ERR Then
            form_closed_in_code = False
        End If
    End Sub

End Class
