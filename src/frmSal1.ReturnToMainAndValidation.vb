' Handles closing a sub-table grid window and sending its rows back to the main window, along with
' cell-input checks, layout and right-click and paste handling. backtomainwindow has three exits:
' a Tally import closed from Exit, an untouched grid dismissed without copying, and the full path.
' The full path hides editors, cleans the grid, may save bill details, copies to frmmain.msfg1 and
' closes or hides the form. Every exit that leaves restores rowsel/colsel from
' rowselmain/colselmain, rolls frmArrayIndex back from prev_frmArrayIndex and sets
' cur_frmArrayIndex to -1.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmSal1
	Inherits System.Windows.Forms.Form

    Private Sub txtinput_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtinput.MouseDown
        ' Integer division maps WinForms flags to VB6 codes, e.g. Right (&H200000) \ &H100000 = 2
        ' = RightButton; the modifier line likewise gives Shift=1, Control=2, Alt=4.
        Dim button As Integer = eventArgs.Button \ &H100000
        Dim shiftMask As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim x As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        On Error GoTo ErrHandler
        ' Clicks are ignored while the selected row lies beyond the grid's row count.
        If rowsel > msfg1.Rows Then Exit Sub
        ' Any tooltip is hidden and repositioned before the popup menu can appear.
        pictooltip.Visible = False
        lbltooltip.Visible = False
        lstsalaryitems_position(0, lbltooltip)
        Select Case button
            Case VB6.MouseButtonConstants.RightButton
                ShowPopUpMnu_TxtBoxRytClk(Me, msfg1, txtinput, rowsel, colsel)
        End Select
        Exit Sub
ErrHandler: 
        ' The textbox is re-enabled so a failed click cannot leave it locked.
        txtinput.Enabled = True
        msglog(Err.Description & Space(10) & "txtinput_MouseDown")
    End Sub
	''' <summary>
	''' Returns True once the window has been dismissed, and False (the default) when validation
	''' keeps it open or an error is logged.
	''' </summary>
	Public Function backtomainwindow(Optional ByRef FromExit As Byte = 0) As Boolean
        Dim sValidationMsg As String
		
		On Error GoTo errHandler
        is_print_ok_back = True
        sPicMinimizeVariables = ""
        sPicMaximizeVariables = ""
        Match_SubTableName_FrmArrayIndex((msfg1), False)
		
		' Any of the three Tally import modes closed from Exit skips validation and copying
		' entirely.
		If (IsTallyImport = 1 Or IsTallyImport = 2 Or IsTallyImport = 3) And FromExit = 1 Then
			backtomainwindow = True
			
			rowsel = rowselmain
			colsel = colselmain
            dataentered = False
            AvoidfrmActivated = 1
            ' AvoidfrmActivated is 1 only while Select runs, and Select is called only when no
            ' window handle exists yet.
            If Me.IsHandleCreated = False Then Me.Select()
            AvoidfrmActivated = 0
			Me.Close()
            If Not prev_frmArrayIndex = -1 Then frmArrayIndex = prev_frmArrayIndex 'roll back to original
            cur_frmArrayIndex = -1
            ' This rounds xml_err_view down to a multiple of 15, e.g. 37 \ 15 = 2, giving 30.
            xml_err_view = 15 * Int(xml_err_view \ 15)
			Exit Function
		End If
		
		Dim blnlstsalaryitems As Boolean
        ' Visibility is captured here because makeinvisible hides the list further down, before
        ' subtomainisok receives this flag.
        If lstsalaryitems.Visible = True Then
            blnlstsalaryitems = True
        Else
            blnlstsalaryitems = False
        End If
		
		If dataentered = False Then
            ' With nothing entered and no "$%DS$%" marker in header cell 27, the window is
            ' dismissed without copying; otherwise dataentered is forced True so saving and
            ' copying run.
            If InStr(1, Trim(msfg1.get_TextMatrix(0, 27)), "$%DS$%") = 0 Then
                backtomainwindow = True
                If IsBilling = 1 Then Me.Visible = False Else Me.Hide()
                AvoidfrmActivated = 1
                If Me.IsHandleCreated = False Then Me.Select()
                AvoidfrmActivated = 0
                ' The sub-window entry is deleted only when a previous index was saved.
                If Not prev_frmArrayIndex = -1 Then Call deletesubwindow(frmArrayIndex, Me)

                If DontUnloadSalSW = False Then
                    frmmain.MSFGsw.Unload(CShort(frmArrayIndex))
                    AvoidfrmActivated = 1
                    If Me.IsHandleCreated = False Then Me.Select()
                    AvoidfrmActivated = 0
                    Me.Close()
                Else
                    If IsBilling = 1 Then Me.Visible = False Else Me.Hide()
                End If

                If Not prev_frmArrayIndex = -1 Then frmArrayIndex = prev_frmArrayIndex 'roll back to original
                cur_frmArrayIndex = -1
                xml_err_view = 15 * Int(xml_err_view \ 15)
                Exit Function
            End If
            dataentered = True
        End If
		
	    ' Imported-character marking covers years from 2020, except 2024 onward with importall 6
	    ' or 7; e.g. 2023 with importall 6 is still marked.
	    If (ay_First_part >= 2020) Then
            If (((ay_First_part >= 2024) AndAlso (importall = 6 OrElse importall = 7))) = False Then
                If is_subtable_edited = 1 Then
                    ' An edited sub-table is marked "E" and its edit flag cleared; an unedited one
                    ' is marked "O".
                    Call subwindow_change_imported_char(msfg1, "E")
                    is_subtable_edited = 0
                Else
                    Call subwindow_change_imported_char(msfg1, "O")
                End If
            End If
	    End If
		
		' A failed check leaves the form open and returns False.
		If subtomainisok(msfg1, txtinput, Me, blnlstsalaryitems) = False Then
            Exit Function
        End If
		
		makeinvisible()
		   
		' Blank rows are removed and formulas recomputed before the grid is copied, so the main
		' window receives final values.
		Call removeblankrow(msfg1, , , 0)
		Call processformula(msfg1, rowsel)
		
        If IsBilling = 1 Then
            ' BillFlag 2 skips saving bill details.
            If BillFlag = 2 Then GoTo Continue_1
            If dataentered = True Then
                ' With BillFlag nonzero or a call from Exit, saving waits for Yes to message
                ' "187"; otherwise it saves without asking.
                If BillFlag <> 0 Or FromExit = 1 Then
                    If MsgWelrezo("187") = MsgBoxResult.Yes Then
                        SaveBillDetailsToDB()
                    End If
                Else
                    SaveBillDetailsToDB()
                End If
            End If
        End If
Continue_1: 
		rowsel = rowselmain
		colsel = colselmain
		' subwindowtomain returns a validation message, and an empty string means nothing to
		' report.
		sValidationMsg = subwindowtomain(frmmain.msfg1, (msfg1), rowsel, colsel)
		
		' --------------------------------------------------------------------------
		' To re-set the selected sub-table index again in 
		' main form for more than one case e.g. if all cases of subwindow has been selected with large data ( > 65535 chars.)
		' -------------------------------------------------------------------------------
        Match_SubTableName_FrmArrayIndex((msfg1), True)
        If sValidationMsg <> "" Then
            ' A nonzero importall dismisses the window whatever the answer; otherwise only "YES"
            ' does.
            If displaymessage(sValidationMsg) = "YES" Or (importall <> 0) Then
                backtomainwindow = True
                If DontUnloadSalSW = False Then
                    ' The grid is copied into its MSFGsw slot before closing; with DontUnloadSalSW
                    ' set, the form is only hidden and no copy is made here.
                    SalGrid_to_ArrayGrid(msfg1, frmmain.MSFGsw(CInt(frmArrayIndex)))
                    AvoidfrmActivated = 1
                    If Me.IsHandleCreated = False Then Me.Select()
                    AvoidfrmActivated = 0
                    Me.Close()
                Else
                    If IsBilling = 1 Then Me.Visible = False Else Me.Hide()
                End If
                If Not prev_frmArrayIndex = -1 Then frmArrayIndex = prev_frmArrayIndex 'roll back to original
                cur_frmArrayIndex = -1
                xml_err_view = 15 * Int(xml_err_view \ 15)
            Else
                ' Staying open resets the row, refocuses the grid and blocks printing on return.
                rowsel = 0
                msfg1.Focus()
                is_print_ok_back = False
            End If
        Else
            backtomainwindow = True
            If DontUnloadSalSW = False Then
                SalGrid_to_ArrayGrid(msfg1, frmmain.MSFGsw(CInt(frmArrayIndex)))
                AvoidfrmActivated = 1
                If Me.IsHandleCreated = False Then Me.Select()
                AvoidfrmActivated = 0
                Me.Close()
            Else
                If IsBilling = 1 Then Me.Visible = False Else Me.Hide()
            End If
            If Not prev_frmArrayIndex = -1 Then frmArrayIndex = prev_frmArrayIndex 'roll back to original
            cur_frmArrayIndex = -1
            xml_err_view = 15 * Int(xml_err_view \ 15)
        End If
		
		Exit Function
errHandler: 
        ' Errors are logged and the function returns False.
        msglog(Err.Description & Space(10) & "backtomainwindow")
		
	End Function
	Public Sub CheckValidation_Subwindow()
		On Error GoTo errHandler
		Call common_checkValidation_Subwindow(msfg1)
		Exit Sub
errHandler: 
		msglog(Err.Description & Space(10) & "CheckValidation_Subwindow")
		
	End Sub
	Public Sub Resolution1024()
		On Error GoTo errHandler
		' The form is half the main form's height plus 250 twips, and the grid is that less 1300;
		' e.g. a 9000-twip main form gives 4750 and 3450.
		Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.Height) / 2 + 250)
		msfg1.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((Me.Height)) - 1300)
		msfg1.Left = VB6.TwipsToPixelsX(250)
		msfg1.Top = VB6.TwipsToPixelsY(390)
		msfg1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX((Me.Width)) - 590)
		picFormedgeleft.Height = VB6.TwipsToPixelsY(435)
		picFormedgeleft.Left = 0
		picFormedgeleft.Width = VB6.TwipsToPixelsX(465)
		picFormedgeright.Height = picFormedgeleft.Height
		picFormedgeright.Width = picFormedgeleft.Width
        ' OK is centred horizontally and placed 150 twips below the grid.
        picok.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX((Me.Width)) / 2) - (VB6.PixelsToTwipsX((picok.Width)) / 2))
		picok.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((msfg1.Top)) + VB6.PixelsToTwipsY((msfg1.Height)) + 150)
        lblerrlist.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picprint.Top) + 100)
        ' The error label sits 300 twips left of the Excel import picture and 100 twips below the
        ' print picture's top.
        lblerrlist.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picExcelImport.Left) - VB6.PixelsToTwipsX(lblerrlist.Width) - 300)

		Exit Sub
errHandler: 
		msglog(Err.Description & Space(10) & "Resolution1024")		
	End Sub
	Public Sub makeinvisible()
        On Error GoTo errHandler
        ' Every inline editor is hidden so no editor stays over the grid after leaving.
        txtinput.Visible = False
        lstsalaryitems.Visible = False
        Lstfbt.Visible = False
        Fralstfbt.Visible = False
        Exit Sub
errHandler:
        msglog(Err.Description & Space(10) & "makeinvisible")
	End Sub
    ''' <summary>
    ''' Returns True when the textbox is hidden or its cell passes; on failure it shows the message,
    ''' selects the text for retyping and returns False.
    ''' </summary>
    Public Function sinputvalidations() As Boolean
        Dim TmpStr1 As String

        On Error GoTo errHandler

        If txtinput.Visible = True Then
            TmpStr1 = check_current_cell_validation(msfg1, txtinput)
            If TmpStr1 <> "" Then
                MsgBoxvb6(TmpStr1, MsgBoxStyle.Information, "Welrezo")
                txtinput.Focus()
                txtinput.SelectionStart = 0
                txtinput.SelectionLength = Len(txtinput.Text)
                Exit Function
            End If
        End If
        Return True
        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "sinputvalidations")
    End Function
    Public Sub mnuPasteExcel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPasteExcel.Click
		Dim cancelIt As Boolean
		On Error GoTo ERR_Handler
		
		' An empty or whitespace-only clipboard shows message "189" and skips pasting.
		If Trim(ClipBoardText("mnuPasteExcel_Click")) = "" Then ' If ClipBoard is Empty
			MsgWelrezo("189")
			GoTo nxt_Validation
		End If
		
		PasteExcel_Click(ClipBoardText("mnuPasteExcel_Click"), "±B±EXCEL±B±", Me, msfg1, txtinput, txtdummy, lstsalaryitems, Prg1, , , , cancelIt)
		' If cancelIt is True after the paste call, message "190" is shown.
		If cancelIt Then MsgWelrezo("190")
		
nxt_Validation: 
		Exit Sub
		
ERR_Handler: 
        msglog(Err.Description & Space(10) & "mnuPasteExcel_Click")
	End Sub

End Class
