' Holds several parts of the main form's behaviour. A lookup list filled from a database table
' drops down under one of the detail text boxes. Required-field and default-value checks run
' before the form is used further. A lock toggle updates the toolbar, the menu and the form's
' editability. Report generation hands its settings to frmReport and shows it modally. A floating
' text box edits cells of the last column of msfgxml in place, writing each change straight into
' the grid.
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports TelvaNix.modFunction4
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Floating editor that PlaceXMLTxtInput lays over the current cell of msfgxml's last column;
    ''' it is hidden again on Enter or when it loses focus.
    ''' </summary>
    Public WithEvents txtXmlInput As System.Windows.Forms.TextBox
    ''' <summary>
    ''' common_click makes this visible when the XML warning file for the assessment year cannot be
    ''' found or copied.
    ''' </summary>
    Public WithEvents Label4 As System.Windows.Forms.Label

	''' <summary>
	''' Fills lstsalaryitems with the "list" values of the given table that start with searchText,
	''' then shows it under the text box whose index is txtBox and records that index in curlst.
	''' searchText is ByRef, so apostrophes stripped from it reach the caller's variable.
	''' </summary>
	Private Sub listload(ByRef table As String, ByRef searchText As String, ByRef keyf4 As Boolean, ByRef txtBox As Integer)
		On Error GoTo listload_Error
		
		Dim data_RCVD_ As ADODB.Recordset
		data_RCVD_ = New ADODB.Recordset
		lstsalaryitems.Visible = False
		lstsalaryitems.Items.Clear()
		lstsalaryitems.ResetText()
        ' Client-side cursor, opened forward-only and read-only, since the rows are read once, top
        ' to bottom.
        data_RCVD_.CursorLocation = ADODB.CursorLocationEnum.adUseClient
		
		searchText = Replace(searchText, "'", "")
		data_RCVD_.Open("select * from " & table & " where list like '" & Replace(Trim(searchText), "'", "''") & "%'", condue, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
		
		If data_RCVD_.BOF = False And data_RCVD_.EOF = False Then
			data_RCVD_.MoveFirst()
		End If
        ' A blank search lists every row of the table, but only when keyf4 is True; otherwise a
        ' blank search leaves the list empty and hidden.
        If Trim(searchText) <> "" Then
            Do While data_RCVD_.EOF = False
                lstsalaryitems.Items.Add(data_RCVD_.Fields("list").Value)
                data_RCVD_.MoveNext()
            Loop
        Else
            If keyf4 = True Then
                Do While data_RCVD_.EOF = False
                    lstsalaryitems.Items.Add(data_RCVD_.Fields("list").Value)
                    data_RCVD_.MoveNext()
                Loop
            End If
        End If

        If lstsalaryitems.Items.Count > 0 Then
            ' Only text boxes 5, 7 and 8 move the list. Any other index keeps whatever position,
            ' width and font the list had from its last placement.
            Select Case txtBox

                Case 5 'txtname(5)
                    ' Adds the offsets of fradetail, Frame3 and the text box, working in twips,
                    ' and converts back to pixels. The list lands just below the text box, with
                    ' the same width and font.
                    lstsalaryitems.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradetail.Left) + VB6.PixelsToTwipsX(Frame3.Left) + VB6.PixelsToTwipsX(txtname(5).Left)))
                    lstsalaryitems.Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradetail.Top) + VB6.PixelsToTwipsY(Frame3.Top) + VB6.PixelsToTwipsY(txtname(5).Top) + VB6.PixelsToTwipsY(txtname(5).Height)))
                    lstsalaryitems.Width = txtname(5).Width

                    CType(lstsalaryitems, ListBox).Font = VB6.FontChangeName(CType(lstsalaryitems, ListBox).Font, txtname(5).Font.Name)
                    CType(lstsalaryitems, ListBox).Font = VB6.FontChangeSize(CType(lstsalaryitems, ListBox).Font, txtname(5).Font.SizeInPoints)

                Case 8 'TXTNAME(8)
                    lstsalaryitems.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradetail.Left) + VB6.PixelsToTwipsX(Frame3.Left) + VB6.PixelsToTwipsX(txtname(8).Left)))
                    lstsalaryitems.Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradetail.Top) + VB6.PixelsToTwipsY(Frame3.Top) + VB6.PixelsToTwipsY(txtname(8).Top) + VB6.PixelsToTwipsY(txtname(8).Height)))
                    lstsalaryitems.Width = txtname(8).Width

                    CType(lstsalaryitems, ListBox).Font = VB6.FontChangeName(CType(lstsalaryitems, ListBox).Font, txtname(8).Font.Name)
                    CType(lstsalaryitems, ListBox).Font = VB6.FontChangeSize(CType(lstsalaryitems, ListBox).Font, txtname(8).Font.SizeInPoints)
                Case 7 'TXTNAME(7)
                    lstsalaryitems.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradetail.Left) + VB6.PixelsToTwipsX(Frame3.Left) + VB6.PixelsToTwipsX(txtname(7).Left)))
                    lstsalaryitems.Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fradetail.Top) + VB6.PixelsToTwipsY(Frame3.Top) + VB6.PixelsToTwipsY(txtname(7).Top) + VB6.PixelsToTwipsY(txtname(7).Height)))
                    lstsalaryitems.Width = txtname(7).Width

                    CType(lstsalaryitems, ListBox).Font = VB6.FontChangeName(CType(lstsalaryitems, ListBox).Font, txtname(7).Font.Name)
                    CType(lstsalaryitems, ListBox).Font = VB6.FontChangeSize(CType(lstsalaryitems, ListBox).Font, txtname(7).Font.SizeInPoints)

            End Select

            lstsalaryitems.Visible = True
            lstsalaryitems.BringToFront()
            ' The first item is preselected so a selection always exists once the list is shown.
            lstsalaryitems.SetSelected(0, True)

            lstsalaryitems.TabIndex = txtname(txtBox).TabIndex + 1

            curlst = txtBox

            ' Heights are in twips at 350 per item. One item (350, under 500) gets 700. Two to
            ' five items get count × 350, for example 3 gives 1050. Six items (2100) fall to the
            ' next test and get 6 × 300 = 1800. Seven or more are capped at 2000.
            If (lstsalaryitems.Items.Count * 350) < 500 Then
                lstsalaryitems.Height = CInt(VB6.TwipsToPixelsY(700))
            ElseIf (lstsalaryitems.Items.Count * 350) < 2000 Then
                lstsalaryitems.Height = CInt(lstsalaryitems.Items.Count * VB6.TwipsToPixelsY(350))

            ElseIf lstsalaryitems.Items.Count = 6 Then
                lstsalaryitems.Height = CInt(lstsalaryitems.Items.Count * VB6.TwipsToPixelsY(300))
            Else
                lstsalaryitems.Height = CInt(VB6.TwipsToPixelsY(2000))

            End If

        End If
        ' State 1 is adStateOpen. The recordset is closed only if the query actually opened it.
        If data_RCVD_.State = 1 Then data_RCVD_.Close()

		Exit Sub
listload_Error: 
		Dim Ent As String
		Ent = Err.Description & Space(10) & "listload"
		msglog(Ent, False, True)
		' On any error the routine name is logged and the recordset is handed to
		' close_recordsetcommon.
		close_recordsetcommon(data_RCVD_, 0, 0, False)
	End Sub
	
	
	
	''' <summary>
	''' Returns 1 when the required field is filled and 0 (False converted to Byte) when it is
	''' blank. GST_Software picks the field: txtname(0) when it is 0 and txtname(12) when it is 1.
	''' The blank field gets focus after its message is shown.
	''' </summary>
	Private Function compulsory() As Byte
		On Error GoTo err_compulsory
		Dim ret As Byte
		ret = 1
		Dim tempvar, ch, head, fnstring As String
		
		If Trim(txtname(0).Text) = "" And GST_Software = 0 Then
			tempvar = "1027"
			ch = ""
			head = ""
			fnstring = ""
            MsgWelrezo(tempvar, ch, head, fnstring)
			txtname(0).Focus()
			
			compulsory = False
			Exit Function
		End If
		
		If Trim(txtname(12).Text) = "" And GST_Software = 1 Then
			fnstring = "1647"
			head = ""
			ch = ""
			tempvar = ""
            MsgWelrezo(fnstring, head, ch, tempvar)
			txtname(12).Focus()
			
			compulsory = False
			Exit Function
		End If
		
		compulsory = ret
		Exit Function
		
err_compulsory: 
		fnstring = Err.Description & Space(10) & "cumpolsory"
		msglog(fnstring, False, True)
		' An unexpected error returns 1, so the check counts as passed.
		compulsory = ret
		
	End Function
	
	''' <summary>
	''' ul True locks the file and False unlocks it. islocked drives the toolbar icon and tooltip,
	''' the menu check mark and lockform, which sets the form's editability to match.
	''' </summary>
	Sub locking_file(ByRef ul As Boolean)
		On Error GoTo err_locking_file
		
		setflags_forfile_edit(False)
        If ul = False Then
            islocked = False
            Me.Toolbar(1).Items.Item(toolbar_index(Toolbar(1), "LOCK")).Image = ImageFromFile((curdir1 & "\Icons\" & "unlock.ico"))
            Me.Toolbar(1).Items.Item(toolbar_index(Toolbar(1), "LOCK")).ToolTipText = "Lock and 'finalise' the current file"
        Else
            islocked = True
            Me.Toolbar(1).Items.Item(toolbar_index(Toolbar(1), "LOCK")).Image = ImageFromFile((curdir1 & "\Icons\" & "lock.ico"))
            Me.Toolbar(1).Items.Item(toolbar_index(Toolbar(1), "LOCK")).ToolTipText = "Unlock the 'finalised' file"
        End If
        If LockedFile = False Then
            ' When LockedFile is False and the grid has rows, the lock state is stored as text
            ' ("True"/"False") in cell (0, 30) of msfg1, so it travels with the grid data.
            If msfg1.Rows > 0 Then msfg1.set_TextMatrix(0, 30, CStr(islocked))
        End If
        setflags_forfile_edit(False)
        MDIItax.mnusubtools.Item(menu_index(MDIItax.mnusubtools, "LOCK")).Checked = islocked

        lockform(Me, islocked)
        Exit Sub
err_locking_file: 
        Dim Ent As String
        Ent = Err.Description & Space(10) & "locking_file"
        msglog(Ent, False, True)
    End Sub
	
	''' <summary>
	''' Copies every argument except json onto frmReport, then either shows frmReport modally or
	''' calls its common_FormGen directly. Modal display happens when form1flag is 0 with a filename
	''' other than FORM_BILL and ExportDataToTDS 0, or when form1flag is non-zero with
	''' ITRMISRecreation False. ShowPBar_PaperEret is 1 while generation runs and is reset to 0 on
	''' the normal and early exits.
	''' </summary>
	Sub common_click(ByRef filename As String, ByRef forms_medium As String, Optional ByRef form1flag As Byte = 0, Optional ByRef Specialxmlflag As Byte = 0, Optional ByRef ServicesSelected As Integer = -1, Optional ByRef advrecreate As Boolean = False, Optional ByRef AssNamPAN As String = "", Optional ByRef ImprtMultShtArryMthd As Boolean = False, Optional ByRef json As Byte = 0)
		On Error GoTo err_common_click
		
		Dim fs As New Scripting.FileSystemObject
		frmReport.filename=filename
		frmReport.forms_medium=forms_medium
		frmReport.form1flag=form1flag
		frmReport.Specialxmlflag=Specialxmlflag
		frmReport.ServicesSelected=ServicesSelected
		frmReport.advrecreate=advrecreate
		frmReport.AssNamPAN=AssNamPAN
		frmReport.ImprtMultShtArryMthd=ImprtMultShtArryMthd
		If UCase(Trim(forms_medium)) = "DOC" Then
			' For DOC output the status text names Form 29B or 29C when the filename contains
			' either code, compared case-insensitively.
			If InStr(1, filename, "29B", CompareMethod.Text) > 0 Then
				frmReport.Label6.Text = "Form 29B is being generated. Please wait"
			ElseIf InStr(1, filename, "29C", CompareMethod.Text) > 0 Then 
				frmReport.Label6.Text = "Form 29C is being generated. Please wait"
			End If
		End If
        ShowPBar_PaperEret = 0
        If form1flag = 0 Then
            If UCase(filename) <> "FORM_BILL" And ExportDataToTDS = 0 Then
                If json = 1 Then
                    ' GSTuploadDetails is cleared before the dialog, so a non-empty value
                    ' afterwards can only have been set while frmReport ran; that triggers
                    ' GST_UploadProcess.
                    GSTuploadDetails = ""
                    ' Avoidformloadforvarref is 1 only while json is assigned on frmReport. The
                    ' error handler also resets it so it cannot stay set.
                    Avoidformloadforvarref = 1
                    frmReport.json = 1
                    Avoidformloadforvarref = 0
                End If
                ShowPBar_PaperEret = 1
                If forms_medium = "XML" Then
                    If ay_First_part >= 2018 Then
                        ' XML output from assessment year 2018 needs miscdb\Warning_<yy><yy>.txt.
                        ' Characters 3–4 and 8–9 of AssYear form the name, so "2018-2019" gives
                        ' Warning_1819.txt. If the file is missing and CopyFileFromRef cannot
                        ' supply it, a message is shown, can_pro is cleared (unless exporting to
                        ' TDS) and frmReport is closed without being shown.
                        If Not fs.FileExists(curdir1 & "\miscdb\Warning_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".txt") Then
                            If CopyFileFromRef(curdir1 & "\miscdb\Warning_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".txt", "") = False Then
                                MsgWelrezo("1893", "", "", "")
                                Me.Cursor = Windows.Forms.Cursors.Default
                                Label4.Visible = True
                                If ExportDataToTDS = 0 Then
                                    can_pro = False
                                End If
                                frmReport.Visible = False

                                MDIItax.Select()
                                ShowPBar_PaperEret = 0
                                If IsFormLoaded("frmReport", "") = True Then
                                    AvoidfrmActivated = 1
                                    If frmReport.IsHandleCreated = False Then frmReport.Select()
                                    AvoidfrmActivated = 0
                                    frmReport.Close()
                                End If

                                fs = Nothing
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                frmReport.ShowDialog()
                If IsFormLoaded("frmReport", "") = False Then
                    ' After the modal dialog returns, frmReport is disposed if it is no longer
                    ' loaded; if it is still loaded, the block at the end of this method closes
                    ' it.
                    Disposeforms(frmReport)
                End If
                If json = 1 Then
                    If Trim(GSTuploadDetails) <> "" Then
                        GST_UploadProcess()
                    End If
                End If

            Else
                frmReport.common_FormGen()
            End If
        Else
            ShowPBar_PaperEret = 1
            If ITRMISRecreation = False Then
                If forms_medium = "XML" Then
                    If ay_First_part >= 2018 Then
                        If Not fs.FileExists(curdir1 & "\miscdb\Warning_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".txt") Then
                            If CopyFileFromRef(curdir1 & "\miscdb\Warning_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) & ".txt", "") = False Then
                                MsgWelrezo("1893", "", "", "")
                                Me.Cursor = Windows.Forms.Cursors.Default
                                Label4.Visible = True
                                If ExportDataToTDS = 0 Then
                                    can_pro = False
                                End If
                                frmReport.Visible = False

                                MDIItax.Select()
                                ShowPBar_PaperEret = 0
                                If IsFormLoaded("frmReport", "") = True Then
                                    AvoidfrmActivated = 1
                                    If frmReport.IsHandleCreated = False Then frmReport.Select()
                                    AvoidfrmActivated = 0
                                    frmReport.Close()
                                End If

                                fs = Nothing
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                frmReport.ShowDialog()
                If IsFormLoaded("frmReport", "") = False Then
                    Disposeforms(frmReport)
                End If
            Else
                frmReport.common_FormGen()
            End If
        End If

        ShowPBar_PaperEret = 0

        If IsFormLoaded("frmReport", "") = True Then
            ' AvoidfrmActivated is 1 only around Select, so frmReport's activation logic can tell
            ' this call apart from a user activation before the form is closed.
            AvoidfrmActivated = 1
            If frmReport.IsHandleCreated = False Then frmReport.Select()
            AvoidfrmActivated = 0
            frmReport.Close()
        End If

        fs = Nothing
        Exit Sub

err_common_click: 
        Avoidformloadforvarref = 0
        Dim fnstring As String
        fnstring = Err.Description & Space(10) & "common_click"
        msglog(fnstring, False, True)
        Exit Sub
    End Sub
	
	''' <summary>
	''' Fills in defaults the user skipped and asks for confirmation. It returns True only when the
	''' user declines, so the caller can stop.
	''' </summary>
	Private Function popupmsg() As Boolean
		On Error GoTo errpopup
		Dim fnstring, txtmsg As String
		txtmsg = ""
        fnstring = ""
        ' Up to assessment year 2019, an individual with neither gender option ticked is set to
        ' Male.
        If ay_First_part <= 2019 Then
            If UCase(select_status) = "INDIVIDUAL" Then
                If optmale.Checked = False And optfemale.Checked = False Then
                    optmale.Checked = True
                    txtmsg = "As you have not selected gender, 'Male' has been automatically selected."
                End If
            End If
        End If
		
		If lstDuedate.Text = "" Then
			' A blank due date takes the first entry of lstDuedate, if it has any; the message
			' quotes the value actually chosen.
			If lstDuedate.Items.Count > 0 Then lstDuedate.Text = lstDuedate.Items(0)
            fnstring = "As you have not selected the Due date,`$`bold=true`$`'" & lstDuedate.Text & "'`$``$` has been automatically selected."
		End If
		
		' Copies the form's values into msfg1 so any defaults set above are in the grid before the
		' prompt.
		formtogrid(Me, msfg1, -1, -1)
		
		' Imports of type 5 or 9, or from a converter, get no prompt.
		If importall = 5 Or IsConvertorImport() Or importall = 9 Then
			txtmsg = ""
            fnstring = ""
		End If
		
		txtmsg = ""

		
		If txtmsg <> "" Or fnstring <> "" Then
			setflags_forfile_edit(False)
            ' Returns True only when MsgWelrezo returns 7. Every other path, including errors,
            ' returns False.
            If MsgWelrezo("593", "msgmale | msgdt", txtmsg & "|" & fnstring, "") = MsgBoxResult.No Then
                popupmsg = True
                Exit Function
            End If
        End If
        Exit Function
		
errpopup: 
		fnstring = Err.Description & Space(10) & "popupmsg"
		msglog(fnstring, False, True)
	End Function
	
	Sub GetGrids(ByRef frm As Object, ByRef lst As WinListBox, Optional ByRef Remove As Boolean = True)
    End Sub
    Public Sub ExportGridToExcel(ByRef frm As Object, ByRef GRidName As String, Optional ByRef g1 As Object = Nothing, Optional ByRef FileSavePath As String = "")
        Dim ua As Object
    End Sub
	
    Private Sub txtname_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtname.MouseDown
        ' MouseButtons values are bit flags, so dividing by &H100000 gives 1 for Left and 2 for
        ' Right (&H200000). Only a right click opens the text box popup menu.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        Dim Index As Integer = txtname.GetIndex(eventSender)
        On Error GoTo err_popup

            If Button = 2 Then
                ShowPopUpMnu_TxtBoxRytClk(Me, Nothing, txtname(Index), 0, 0, False, True, False)
            End If
            Exit Sub
err_popup:
        Dim fnstring As String
        fnstring = Err.Description & Space(10) & "txtname_MouseDown"
        msglog(fnstring, False, True)
    End Sub

    Private Sub txtXmlInput_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtXmlInput.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Modifier flags sit above bit 16 of KeyData (Shift &H10000, Control &H20000, Alt
        ' &H40000), so Shift is 0 only for an unmodified key.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        Dim Rw As Integer
        On Error GoTo err_KeyDown
        ' Plain Enter hides the editor and moves msfgxml to the next row whose height is above
        ' zero, skipping hidden rows. If only hidden rows remain down to the last one, the row
        ' returns to where it started. On the last row nothing moves and the grid is not focused.
        If KeyCode = System.Windows.Forms.Keys.Enter And Shift = 0 Then
            txtXmlInput.Visible = False
            If msfgxml.Row <> msfgxml.Rows - 1 Then
                Rw = msfgxml.Row
                If msfgxml.Row <> msfgxml.Rows - 1 Then msfgxml.Row = msfgxml.Row + 1
                Do While msfgxml.get_RowHeight(msfgxml.Row) <= 0
                    If msfgxml.Row = msfgxml.Rows - 1 Then
                        msfgxml.Row = Rw
                        Exit Do
                    Else
                        msfgxml.Row = msfgxml.Row + 1
                    End If

                Loop
                msfgxml.Focus()
            End If
        End If
        ' A key code of 0 is swallowed so it does not reach the text box as a key press.
        If KeyCode = 0 Then
            eventArgs.SuppressKeyPress = True
        End If
        Exit Sub
err_KeyDown:
        Dim fnstring As String
        fnstring = Err.Description & Space(10) & "txtxmlInput_Keydown"
        msglog(fnstring, False, True)
    End Sub

    ''' <summary>
    ''' Hiding is enough on leaving, because TextChanged has already written every edit into the
    ''' grid cell.
    ''' </summary>
    Private Sub txtXmlInput_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXmlInput.Leave
        On Error GoTo err_LostFocus
        txtXmlInput.Visible = False
        Exit Sub
err_LostFocus:
        Dim Ent As String
        Ent = Err.Description & Space(10) & "txtXmlInput_LostFocus"
        msglog(Ent, False, True)
    End Sub

    ''' <summary>
    ''' Mirrors the editor's text into the current msfgxml cell on every change. The IsInitializing
    ''' guard stops this from writing to the grid while the form is still being set up.
    ''' </summary>
    Private Sub txtXmlInput_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXmlInput.TextChanged
        On Error GoTo err_change
        If IsInitializing Then
            Exit Sub
        Else

            msfgxml.set_TextMatrix(msfgxml.Row, msfgxml.Col, txtXmlInput.Text)
        End If
        Exit Sub
err_change:
        Dim fnstring As String
        fnstring = Err.Description & Space(10) & "txtXMLInput_Change"
        msglog(fnstring, False, True)
    End Sub
    ''' <summary>
    ''' Opens the in-place editor only when the current cell is in the last column and its row is
    ''' visible (CellHeight above 0).
    ''' </summary>
    Private Sub PlaceXMLTxtInput()
        On Error GoTo PlaceXMLTxtInput_EH
        If msfgxml.Col <> msfgxml.Cols - 1 Then Exit Sub
        If msfgxml.CellHeight > 0 Then

            ' Cell positions are twips relative to the grid, so the grid's own Left/Top is
            ' converted to twips, added, and the sum converted back to pixels. At 15 twips per
            ' pixel, a grid at Left 10 with CellLeft 300 gives 150 + 300 = 450 twips, so Left 30.
            txtXmlInput.Left = CInt(VB6.TwipsToPixelsX(msfgxml.CellLeft + VB6.PixelsToTwipsX(msfgxml.Left)))
            txtXmlInput.Width = CInt(VB6.TwipsToPixelsX(msfgxml.CellWidth))
            txtXmlInput.Top = CInt(VB6.TwipsToPixelsY(msfgxml.CellTop + VB6.PixelsToTwipsY(msfgxml.Top)))
            txtXmlInput.Height = CInt(VB6.TwipsToPixelsY(msfgxml.CellHeight))
            ' Loading the cell text fires TextChanged, which writes the same value back into that
            ' cell.
            txtXmlInput.Text = msfgxml.get_TextMatrix(msfgxml.Row, msfgxml.Col)
            txtXmlInput.Visible = True
            txtXmlInput.Focus()
            txtXmlInput.SelectionLength = 0
        End If
        Exit Sub
PlaceXMLTxtInput_EH:
        Dim fnstring As String
        fnstring = Err.Description & Space(10) & "PlaceXMLTxtInput_EH"
        msglog(fnstring, False, True)
    End Sub

End Class
