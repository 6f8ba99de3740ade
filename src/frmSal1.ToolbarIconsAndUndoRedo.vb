' Runs the toolbar, title-bar and menu actions of this grid form: returning to the XML/JSON view,
' undo and redo, minimising, and attaching and opening an Excel file for the current subwindow.
' Most handlers forward to a shared routine, and each one logs any error through msglog under its
' own name instead of raising it. Undo and redo hold UndoEventInProgress at 1 while they work and
' set it back to 0 on both the normal and the error path. Attaching a file passes the chosen path
' through the clipboard and records the copied file so that mnuopensavedfile_Click can later open
' it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmSal1
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' File dialog owned by the form; the form does not show it here but passes it on to
    ''' ExportExtraDetailsSubtableToExcel.
    ''' </summary>
    Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents mnucpy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnupst As System.Windows.Forms.ToolStripMenuItem

	''' <summary>
	''' xml_err_view is handled as two parts: xml_err_view \ 15 selects the branch, and the
	''' remainder (0 or 3 here) is rewritten while the high part is kept, so 15 * (x \ 15) + 3 turns
	''' 17 into 18 and 5 into 3.
	''' </summary>
	Private Sub Cmdbck2XML_Click_event(ByRef msfgError_warning As Object)
		On Error GoTo ErrHandler
        If frmmain.checkAllErrorsCleared(msfgError_warning) Then
            ' This runs only once checkAllErrorsCleared passes for the given grid; if the high
            ' part is 2 or more, nothing is changed.
            If xml_err_view \ 15 = 0 Then
                XML_clear_grid(frmmain.msfgxml)
                xml_err_view = CByte(15 * (xml_err_view \ 15) + 3)
                Call ReGenerateEReturn()
                ' The remainder is set to 3 again after regenerating, so whatever the call left in
                ' it does not carry over.
                xml_err_view = CByte(15 * (xml_err_view \ 15) + 3)
            ElseIf xml_err_view \ 15 = 1 Then
                ' For XML the warnings are checked first, then the errors in msfgxml, and
                ' regeneration happens only when neither stops it.
                If Form_E_or_Paper = "XML" Then
                    If showWarnings(frmmain.msfgWarning, True, "", False) Then
                        xml_err_view = CByte(15 * (xml_err_view \ 15) + 3)
                    Else
                        If frmmain.checkAllErrorsCleared(frmmain.msfgxml) Then
                            XML_clear_grid(frmmain.msfgxml)
                            xml_err_view = CByte(15 * (xml_err_view \ 15) + 3)
                            Call ReGenerateEReturn()
                            xml_err_view = CByte(15 * (xml_err_view \ 15) + 3)
                        Else
                            ' Errors remain in msfgxml, so the form acts as if error/warning
                            ' button 0 had been clicked instead of regenerating.
                            frmmain.lblErrWarningButton_Click(frmmain.lblErrWarningButton.Item(0), New System.EventArgs())
                        End If
                    End If
                Else
                    ' For a non-XML return the remainder is held at 0 while the paper return is
                    ' rebuilt, then set to 3.
                    xml_err_view = CByte(15 * (xml_err_view \ 15))
                    ReGeneratePaperRetrun()
                    xml_err_view = CByte(15 * (xml_err_view \ 15) + 3)
                End If
                Exit Sub
            End If
        Else
            ' Errors remain: with a high part of 1 a help picture is shown in the grid, and the
            ' remainder is reset to 0, so 18 becomes 15.
            If xml_err_view \ 15 = 1 Then
                ShowHelpPicInWarningWindow(msfgError_warning)
            End If
            xml_err_view = CByte(15 * (xml_err_view \ 15))
        End If
		
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "Cmdbck2XML_Click", False, True)
		
	End Sub
	
	''' <summary>
	''' Undo has two paths: if the edit box is open it puts back OldValue_forUndoSave; if not, it
	''' hands the work to UndoEvent. Both paths finish by committing as if Enter had been pressed.
	''' </summary>
	Private Sub frmSalUndoEvent()
		
		On Error GoTo ErrHandler
		
		Dim XLApp As Object
		Dim xlBook As Object
        Dim xlSheet As Object
		Dim tellevia_obj4 As Object
		Dim i As Integer
		Dim ImgUndoEnabled As Boolean
		
		' The button's state is saved and the button disabled while this runs. Only the edit-box
		' path puts the saved state back.
		ImgUndoEnabled = ImgUndo.Enabled
		ImgUndo.Enabled = False
		ImgUndo.Image = ImageFromFile(curdir1 & "\Icons\Undo_Disabled.ico")
		' Any code that checks UndoEventInProgress sees 1 until the method ends, including when it
		' ends through ErrHandler.
		UndoEventInProgress = 1
		If txtinput.Visible = True Then
			' Setting Text to "" when it is already "" raises no TextChanged in WinForms, so in
			' that case the handler is called directly.
			If txtinput.Text = "" And OldValue_forUndoSave = "" Then
				txtinput_TextChanged(txtinput, New System.EventArgs())
			Else
				' Clearing the text before assigning the old value changes Text even when the box
				' already holds that value, so TextChanged still runs.
				txtinput.Text = ""
				txtinput.Text = OldValue_forUndoSave
			End If
			' Chr(13) acts as an Enter key press and commits the value. previousinputbox then
			' receives the grid cell that is current after the commit.
			txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
			previousinputbox(msfg1, txtinput, msfg1.Row, msfg1.Col)
            ' ImgUndo
            ImgUndo.Enabled = ImgUndoEnabled
            ' The icon file is picked to match the restored Enabled value, so the picture and the
            ' state agree.
            If ImgUndoEnabled = False Then
                ImgUndo.Image = ImageFromFile(curdir1 & "\Icons\Undo_Disabled.ico")
            Else
                ImgUndo.Image = ImageFromFile(curdir1 & "\Icons\Undo_enabled.ico")
            End If
		Else
			' When UndoEvent returns False nothing is committed, and the button stays disabled as
			' set above.
			If UndoEvent(Me, msfg1, txtinput, False, False) Then
				txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
				previousinputbox(msfg1, txtinput, msfg1.Row, msfg1.Col)
			End If
		End If
        UndoEventInProgress = 0
		Exit Sub
ErrHandler: 
		UndoEventInProgress = 0
		Call msglog(Err.Description & Space(10) & "frmSalUndoEvent", False, True)
	End Sub
	
	''' <summary>
	''' Redo follows the same steps as undo, using the ImgRedo button and RedoEvent. When the edit
	''' box is open it also restores OldValue_forUndoSave.
	''' </summary>
	Private Sub frmSalRedoEvent()
		
		On Error GoTo ErrHandler
		
		Dim XLApp As Object
		Dim xlBook As Object
        Dim xlSheet As Object
		Dim tellevia_obj4 As Object
		Dim i As Integer
		Dim ImgRedoEnabled As Boolean
		
		ImgRedoEnabled = ImgRedo.Enabled
		ImgRedo.Enabled = False
        ImgRedo.Image = ImageFromFile(curdir1 & "\Icons\Redo_Disabled.ico")
		UndoEventInProgress = 1
		If txtinput.Visible = True Then
			If txtinput.Text = "" And OldValue_forUndoSave = "" Then
				txtinput_TextChanged(txtinput, New System.EventArgs())
			Else
				txtinput.Text = ""
				txtinput.Text = OldValue_forUndoSave
			End If
			txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
			previousinputbox(msfg1, txtinput, msfg1.Row, msfg1.Col)
			ImgRedo.Enabled = ImgRedoEnabled
			If ImgRedoEnabled = False Then
                ImgRedo.Image = ImageFromFile(curdir1 & "\Icons\Redo_Disabled.ico")
			Else
                ImgRedo.Image = ImageFromFile(curdir1 & "\Icons\Redo_enabled.ico")
			End If
		Else
			' The commit and previousinputbox run only when RedoEvent reports True.
			If RedoEvent(Me, msfg1, txtinput) Then
				txtinput_KeyPress(txtinput, New System.Windows.Forms.KeyPressEventArgs(Chr(13)))
				previousinputbox(msfg1, txtinput, msfg1.Row, msfg1.Col)
			End If
		End If
		UndoEventInProgress = 0
		Exit Sub
ErrHandler: 
		UndoEventInProgress = 0
		Call msglog(Err.Description & Space(10) & "frmSalRedoEvent", False, True)
	End Sub
	
	''' <summary>
	''' The title-bar minimise button does the same as cmdminimize.
	''' </summary>
	Private Sub CmdMinimizeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMinimizebutton.Click
		On Error GoTo ErrHandler
		cmdminimize_Click(cmdminimize, New System.EventArgs())
		
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "cmdMinimizebutton_Click", False, True)
	End Sub
	
	Private Sub msfgxmlerr_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgxmlerr.EnterCell
		On Error GoTo ErrHandler
		Call MSFGXMLerr_EnterCellevent(Me, msfgxmlerr)
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "MSFGXMLerr_EnterCell", False, True)
	End Sub
	
	Private Sub ImgPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImgPrint.Click
		On Error GoTo ErrHandler
		
		Call picprint_Click(picprint, New System.EventArgs())
		
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "ImgPrint_Click", False, True)
	End Sub
	
	Private Sub ImgRedo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImgRedo.Click
		On Error GoTo ErrHandler
		
		Call frmSalRedoEvent()
		
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "ImgRedo_Click", False, True)
	End Sub
	
	Private Sub ImgUndo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImgUndo.Click
		
		On Error GoTo ErrHandler
		
		Call frmSalUndoEvent()
		
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "ImgUndo_Click", False, True)
	End Sub
	''' <summary>
	''' The help icon starts the tooltip routine cmdTooltip_Click.
	''' </summary>
	Private Sub ImgHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImgHelp.Click
		On Error GoTo ErrHandler
		
		Call cmdTooltip_Click()
		
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "ImgHelp_Click", False, True)
	End Sub
	
	Private Sub PicClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicClose.Click
		On Error GoTo ErrHandler
		Call picok_Click(picok, New System.EventArgs())
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "PicClose_Click", False, True)
	End Sub
	
	Private Sub PicMinimize_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicMinimize.Click
		
		On Error GoTo ErrHandler
		Dim i As Integer
		Dim osversion As String
		Dim sMinimizeVariables As String
		' While Firm2ParterImport_SubtblnavgnFlg is 1 the click does nothing.
		If Firm2ParterImport_SubtblnavgnFlg = 1 Then
			Exit Sub
		End If    
        i = 1
        osversion = ""
        ' The match is case-insensitive and searched from position 1, so any OS string that
        ' contains "Windows XP" takes the first branch.
        If InStr(i, get_OS_Version(osversion), "Windows XP", CompareMethod.Text) > 0 Then

            ' The grid position is saved as pipe-separated text in this order: Row, Col, TopRow,
            ' LeftCol, rowselmain, colselmain, for example "3|2|1|0|5|5".
            sMinimizeVariables = msfg1.Row & "|" & msfg1.Col & "|" & msfg1.TopRow & "|" & msfg1.LeftCol & "|" & rowselmain & "|" & colselmain
            ' If backtomainwindow(0) fails, both saved position strings are cleared and the form
            ' stays as it is, not minimised.
            If backtomainwindow(0) = False Then
                sPicMinimizeVariables = ""
                sPicMaximizeVariables = ""
                Exit Sub
            End If
            sPicMinimizeVariables = sMinimizeVariables
            WindowState = FormWindowState.Minimized
        Else
            WindowState = FormWindowState.Minimized
        End If
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "PicMinimize_Click", False, True)
	End Sub
	
	Private Sub msfg1_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfg1.LeaveCell
		On Error GoTo ErrHandler
        ' When the cursor leaves a cell, the row's combo picture is reset through
        ' FlexRowCurCellComboPicSet.
        FlexRowCurCellComboPicSet(msfg1, True)
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "msfg1_LeaveCell", False, True)
	End Sub
	''' <summary>
	''' Copy and paste only write the clicked item's Name into mnuOther.Tag; code that reads that
	''' tag chooses the action.
	''' </summary>
	Public Sub mnucpy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnucpy.Click
		On Error GoTo ErrHandler
		
		mnuOther.Tag = mnucpy.Name
		
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "mnucpy_Click", False, True)
	End Sub
	Public Sub mnupst_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnupst.Click
		On Error GoTo ErrHandler
		
		mnuOther.Tag = mnupst.Name
		
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "mnupst_Click", False, True)
	End Sub
	
	Public Sub mnuexport_largedata_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuexport_largedata.Click
		On Error GoTo ErrHandler
		
		Dim msgtext As String
		Dim msgTitle, msgIcon As String
		Dim sDefaultResponse As String
		Dim currSubwindName As String
		
		' With no text in frmmain.txtname(6), a message is shown and nothing is exported;
		' mnuimportfile_Click uses the same check.
		If Trim(frmmain.txtname(6).Text) = "" Then
			msgtext = CStr(1534)
			msgTitle = ""
			sDefaultResponse = ""
			msgIcon = ""
			MsgWelrezo(msgtext, msgTitle, sDefaultResponse, msgIcon)
			Exit Sub
		End If
		
        ' The export is given the subwindow named by the selected row of frmmain.msfg1.
        ExportExtraDetailsSubtableToExcel(Me, msfg1, txtinput, lstsalaryitems, CommonDialog1Open, PBExportDesign, GetCurrentSubwindowName(frmmain.msfg1, rowselmain))
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "mnuexport_largedata_click", False, True)
	End Sub
	
	Public Sub mnuopensavedfile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuopensavedfile.Click
		On Error GoTo ErrHandler
        Dim FileName As String
        Dim fs As New Scripting.FileSystemObject
        Dim msgtext As String
        Dim msgTitle, msgIcon As String
        Dim sDefaultResponse As String
        Dim currSubwindName As String
        currSubwindName = GetCurrentSubwindowName(frmmain.msfg1, rowselmain)
        ' The saved path is read from the argument column at cell (7, 17) of frmmain.msfg1, using
        ' the current subwindow name.
        FileName = getArgColVal(currSubwindName, frmmain.msfg1.TextMatrix(7, 17))
        ' The placeholder is replaced without regard to case, so "$datapath$\a.xlsx" becomes
        ' data_folder_path & "\a.xlsx".
        FileName = Replace(FileName, "$DataPath$", data_folder_path, 1, -1, CompareMethod.Text)

        If FileName = "" Then
            msgtext = CStr(1531)
            msgTitle = ""
            sDefaultResponse = ""
            msgIcon = ""
            MsgWelrezo(msgtext, msgTitle, sDefaultResponse, msgIcon)
            Exit Sub
        End If

        ' A file that exists is opened with the program Windows associates with it; a missing or
        ' empty path shows the same message.
        If fs.FileExists(FileName) Then
            Call ShellExecute(Me.Handle.ToInt32, "open", FileName, "", "", SW_SHOWNORMAL)
        Else
            msgtext = CStr(1531)
            sDefaultResponse = ""
            msgTitle = ""
            msgIcon = ""
            MsgWelrezo(msgtext, msgTitle, sDefaultResponse, msgIcon)
        End If
        fs = Nothing
        Exit Sub
ErrHandler: 
        Call msglog(Err.Description & Space(10) & "mnuopensavedfile_click", False, True)
    End Sub

    Public Sub mnuimportfile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuimportfile.Click
        On Error GoTo ErrHandler
        Dim copyfromfile As String
        Dim copyfolder As New Scripting.FileSystemObject
        Dim copytofile As String
        Dim TelleviaXlApp As Object
        Dim TelleviaXlBook As Object = Nothing
        Dim TelleviaXlSheet As Object = Nothing
        Dim winxlapplication As Object = Nothing
        Dim clipboard_text, currSubwindName As String
        Dim isAddin As Boolean

        Dim msgtext As String
        Dim msgTitle, msgIcon, sDefaultResponse As String

        If Trim(frmmain.txtname(6).Text) = "" Then
            msgtext = CStr(1534)
            msgTitle = ""
            sDefaultResponse = ""
            msgIcon = ""
            MsgWelrezo(msgtext, msgTitle, sDefaultResponse, msgIcon)
            Exit Sub
        End If

        ' The Tag tells frmExcelImport what kind of import this is. The dialog is modal, so the
        ' steps below run only after it closes.
        frmExcelImport.Tag = "MORE_DETAILS_IMPORT_FILE"
        frmExcelImport.Label1.Text = "select the Excel file to be linked."
        frmExcelImport.Text = "Attach File" 
        frmExcelImport.ShowDialog(MDIItax)

        If IsFormLoaded("frmExcelImport", "") = False Then
            frmExcelImport.Dispose()
        End If
        Call after_frmExcelImport_close_process()
        ' The selected file path comes back through the clipboard; a blank value means no file was
        ' chosen.
        clipboard_text = ClipBoardText("mnuimportfile_click", 0, 0)

        If Trim(clipboard_text) = "" Then
            Exit Sub
        End If
        currSubwindName = GetCurrentSubwindowName(frmmain.msfg1, rowselmain)

        ' The workbook must open and pass ValidateMoreDetails_Excel before anything is copied.
        ' Excel is closed on both results and also in ErrHandler.
        If SetXlObjects(clipboard_text, winxlapplication, TelleviaXlBook, isAddin, False) = False Then
            Exit Sub
        End If
        If ValidateMoreDetails_Excel(winxlapplication, TelleviaXlBook, isAddin, currSubwindName, False, msfg1, 0) Then
            Call CloseExcel(winxlapplication, TelleviaXlBook, TelleviaXlSheet, isAddin)
            ' The marker text "±XLPATH±" is removed so that only the file path is left.
            clipboard_text = Replace(clipboard_text, "±XLPATH±", "", 1, -1, CompareMethod.Text)
            ' This is a string comparison made character by character: "2021" goes to the XML
            ' folder, while "2022" and later go to JSON.
            If ay_First_part < "2022" Then
                copyfromfile = copyfolder.BuildPath(data_folder_path, "\XML\" & frmmain.txtname(2).Text)
            Else
                copyfromfile = copyfolder.BuildPath(data_folder_path, "\JSON\" & frmmain.txtname(2).Text)
            End If
            ' Target is data_folder_path\XML or \JSON, then txtname(2), then a name from
            ' GetXlFileName that uses txtname(6) with its spaces removed.
            copyfromfile = copyfromfile & "\" & GetXlFileName(currSubwindName, Replace(frmmain.txtname(6).Text, " ", ""), False)
            ' The extension is taken from the source file name. For example,
            ' "C:\a\b.xlsx" gives ".xlsx".
            copyfromfile = copyfromfile & System.IO.Path.GetExtension(clipboard_text)
            ' And binds more tightly than Or here, so the copy is skipped only when the paths
            ' match without regard to case, or when both resolve to the same UNC name that is not
            ' blank.
            If Not (Trim(UCase(clipboard_text)) = Trim(UCase(copyfromfile)) Or Trim(UCase(CommonObj.GetGivenPathUNCname_InDll(copyfromfile))) <> "" And Trim(UCase(CommonObj.GetGivenPathUNCname_InDll(clipboard_text))) = Trim(UCase(CommonObj.GetGivenPathUNCname_InDll(copyfromfile)))) Then 'if not same files then move the file to activeclient folder
                If copyfolder.FileExists(copyfromfile) Then
                    msgtext = CStr(1529)
                    sDefaultResponse = "FILEPATH"
                    msgTitle = ""
                    ' A No reply to the overwrite question abandons the attach and clears the
                    ' clipboard.
                    If (MsgWelrezo(msgtext, sDefaultResponse, copyfromfile, msgTitle) = vbNo) Then
                        My.Computer.Clipboard.Clear()
                        Exit Sub
                    End If
                End If
                ' The source is copied into the client folder; the True argument lets it replace a
                ' file the user has just agreed to overwrite.
                CopyFileNew(clipboard_text, copyfromfile, True, "mnuimportfile_click", 0)
            End If

            ' The path of the copied file is saved for the subwindow, and mnuopensavedfile_Click
            ' reads it from there.
            MoreDetSwXlDet_Save2Top10Rows(currSubwindName, copyfromfile, False)

            msgtext = CStr(1533)
            msgTitle = ""
            sDefaultResponse = ""
            msgIcon = ""
            ' A Yes reply opens the attached file straight away.
            If (MsgWelrezo(msgtext, msgTitle, sDefaultResponse, msgIcon) = vbYes) Then
                Me.mnuopensavedfile_Click(Me.mnuopensavedfile, New System.EventArgs())
            End If
        Else
            Call CloseExcel(winxlapplication, TelleviaXlBook, TelleviaXlSheet, isAddin)
        End If

        ' The clipboard is cleared after both validation results, so the path is not used again
        ' later.
        My.Computer.Clipboard.Clear()

        Exit Sub
ErrHandler:
        Call CloseExcel(winxlapplication, TelleviaXlBook, TelleviaXlSheet, isAddin)
        Call msglog(Err.Description & Space(10) & "mnuimportfile_click", False, True)
    End Sub

	''' <summary>
	''' Opens the help template in the Docs folder under curdir1; if the file is missing, the click
	''' does nothing.
	''' </summary>
	Public Sub mnulargedatahelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnulargedatahelp.Click
		On Error GoTo ErrHandler
		
		Dim fs As New Scripting.FileSystemObject
		Dim filename As String
		
		filename = curdir1 & "\Docs\SW_ExtraDetails.xlt"
		If fs.FileExists(filename) Then
			Call ShellExecute(Me.Handle.ToInt32, "open", filename, "", "", SW_SHOWNORMAL)
		End If
		
		
		Exit Sub
ErrHandler: 
		Call msglog(Err.Description & Space(10) & "mnulargedatahelp_click", False, True)
	End Sub
End Class
