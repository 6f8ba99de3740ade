' Routes the form's Excel import/export menu clicks to shared routines, and flattens Balance Sheet
' and Profit and Loss sheets into a delimited string. Each grid handler uses the child-window grid
' msfg_fbt when inchildwindow is True and that grid is visible, and otherwise uses the main grid
' MSFGform1(gridid). The import handlers differ only in the overwrite flag and the row argument.
' Every handler sends any runtime error to msglog with its own name and does not rethrow it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmforms
  Inherits System.Windows.Forms.Form
  ''' <summary>
  ''' The child grid takes its subwindow name from GetCurrentSubwindowName on the selected row. The
  ''' main grid takes its name from cell (1, 16) and passes True as the ninth argument instead of
  ''' False.
  ''' </summary>
  Public Sub mnuExportWithoutData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExportWithoutData.Click
    On Error GoTo vbErrHandler
    ' VB's And does not short-circuit, so msfg_fbt.Visible is read even when inchildwindow is
    ' False.
    If inchildwindow = True And msfg_fbt.Visible = True Then
      ExportSubWindowFormatToExcel(Me, msfg_fbt, txtinput, lstsalaryitems, CommonDialog1Save, PBExportDesign, GetCurrentSubwindowName(MSFGform1(gridid), rowselsub), False, False, 0, True)
    Else
      ExportSubWindowFormatToExcel(Me, MSFGform1(gridid), txtinput, lstsalaryitems, CommonDialog1Save, PBExportDesign, MSFGform1(gridid).TextMatrix(1, 16), False, True, 0, True)
    End If
    Exit Sub
vbErrHandler:
    msglog(Err.Description & Space(10) & "mnuExportWithoutData_Click", False, True)
  End Sub
  ''' <summary>
  ''' Appends without overwriting (False) and passes -1 as the row instead of rowsel. The last
  ''' argument tells the routine whether the main grid is the target.
  ''' </summary>
  Public Sub mnuImportAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportAdd.Click
    On Error GoTo vbErrHandler
    If inchildwindow = True And msfg_fbt.Visible = True Then
      ImportFromXl_mnuClick(Me, msfg_fbt, txtinput, txtdummy, lstsalaryitems, Prg1, False, -1, False)
    Else
      ImportFromXl_mnuClick(Me, MSFGform1(gridid), txtinput, txtdummy, lstsalaryitems, Prg1, False, -1, True)
    End If
    Exit Sub
vbErrHandler:
    msglog(Err.Description & Space(10) & "mnuImportAdd_Click", False, True)
  End Sub
  ''' <summary>
  ''' Same as mnuImportAdd_Click, except the current rowsel is passed as the row.
  ''' </summary>
  Public Sub mnuImportAddRC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportAddRC.Click
    On Error GoTo vbErrHandler
    If inchildwindow = True And msfg_fbt.Visible = True Then
      ImportFromXl_mnuClick(Me, msfg_fbt, txtinput, txtdummy, lstsalaryitems, Prg1, False, rowsel, False)
    Else
      ImportFromXl_mnuClick(Me, MSFGform1(gridid), txtinput, txtdummy, lstsalaryitems, Prg1, False, rowsel, True)
    End If
    Exit Sub
vbErrHandler:
    msglog(Err.Description & Space(10) & "mnuImportAddRC_Click", False, True)
  End Sub
  ''' <summary>
  ''' Behaves exactly like mnuImportAddRC_Click, so two menu items give the same result.
  ''' </summary>
  Public Sub mnuImportAddRC1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportAddRC1.Click
    On Error GoTo vbErrHandler
    If inchildwindow = True And msfg_fbt.Visible = True Then
      ImportFromXl_mnuClick(Me, msfg_fbt, txtinput, txtdummy, lstsalaryitems, Prg1, False, rowsel, False)
    Else
      ImportFromXl_mnuClick(Me, MSFGform1(gridid), txtinput, txtdummy, lstsalaryitems, Prg1, False, rowsel, True)
    End If
    Exit Sub
vbErrHandler:
    msglog(Err.Description & Space(10) & "mnuImportAddRC1_Click", False, True)
  End Sub
  ''' <summary>
  ''' Passes True for overwrite and -1 for the row.
  ''' </summary>
  Public Sub mnuImportOverwrite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportOverwrite.Click
    On Error GoTo vbErrHandler
    If inchildwindow = True And msfg_fbt.Visible = True Then
      ImportFromXl_mnuClick(Me, msfg_fbt, txtinput, txtdummy, lstsalaryitems, Prg1, True, -1, False)
    Else
      ImportFromXl_mnuClick(Me, MSFGform1(gridid), txtinput, txtdummy, lstsalaryitems, Prg1, True, -1, True)
    End If
    Exit Sub
vbErrHandler:
    msglog(Err.Description & Space(10) & "mnuImportOverwrite_Click", False, True)
  End Sub
  ''' <summary>
  ''' Overwrite import at rowsel.
  ''' </summary>
  Public Sub mnuImportOverwriteRC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportOverwriteRC.Click
    On Error GoTo vbErrHandler
    If inchildwindow = True And msfg_fbt.Visible = True Then
      ImportFromXl_mnuClick(Me, msfg_fbt, txtinput, txtdummy, lstsalaryitems, Prg1, True, rowsel, False)
    Else
      ImportFromXl_mnuClick(Me, MSFGform1(gridid), txtinput, txtdummy, lstsalaryitems, Prg1, True, rowsel, True)
    End If
    Exit Sub
vbErrHandler:
    msglog(Err.Description & Space(10) & "mnuImportOverwriteRC_Click", False, True)
  End Sub
  ''' <summary>
  ''' Behaves exactly like mnuImportOverwriteRC_Click.
  ''' </summary>
  Public Sub mnuImportOverwriteRC1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImportOverwriteRC1.Click
    On Error GoTo vbErrHandler
    If inchildwindow = True And msfg_fbt.Visible = True Then
      ImportFromXl_mnuClick(Me, msfg_fbt, txtinput, txtdummy, lstsalaryitems, Prg1, True, rowsel, False)
    Else
      ImportFromXl_mnuClick(Me, MSFGform1(gridid), txtinput, txtdummy, lstsalaryitems, Prg1, True, rowsel, True)
    End If
    Exit Sub
vbErrHandler:
    msglog(Err.Description & Space(10) & "mnuImportOverwriteRC1_Click", False, True)
  End Sub
  ''' <summary>
  ''' The popup sits just below the picture box. For example, with fradummy.Top 10,
  ''' picExcelImport.Top 5, picExcelImport.Height 20 and Toolbar1.Height 30, the menu's y is 65.
  ''' </summary>
  Private Sub picExcelImport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picExcelImport.Click
    On Error GoTo vbErrHandler
    ShowPopupMenu(fradummy.Left + picExcelImport.Left, Toolbar1.Height + fradummy.Top + picExcelImport.Top + picExcelImport.Height, Me, mnuSwXlImport, False)
    Exit Sub
vbErrHandler:
    msglog(Err.Description & Space(10) & "picExcelImport_Click", False, True)
  End Sub

  ''' <summary>
  ''' Only records the chosen item's name in mnuOther.Tag, replacing any earlier choice.
  ''' </summary>
  Public Sub mnucpy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnucpy.Click
    On Error GoTo vbErrHandler
    mnuOther.Tag = mnucpy.Name
    Exit Sub
vbErrHandler:
    msglog(Err.Description & Space(10) & "mnucpy_Click", False, True)
  End Sub
  Public Sub mnupst_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnupst.Click
    On Error GoTo vbErrHandler
    mnuOther.Tag = mnupst.Name
    Exit Sub
vbErrHandler:
    msglog(Err.Description & Space(10) & "mnupst_Click", False, True)
  End Sub
  ''' <summary>
  ''' The form-name test ignores case because it uses UCase.
  ''' </summary>
  Private Sub Show_ITR_3CD_Help()
    On Error GoTo vbErrHandler
    If UCase(frmforms_form_name) = "FORM3CD" Then
      Show_help(Me, "", "", "", GetGlobalConstantValue("3CD_Help", ""))
    Else
      Show_help(Me, "", "", "", GetGlobalConstantValue("ITR_Help", ""))
    End If
    Exit Sub
vbErrHandler:
    msglog(Err.Description & Space(10) & "Show_ITR_3CD_Help", False, True)
  End Sub
	''' <summary>
	''' Returns True when import_data has been filled or set to "CANCEL". Returns False when the
	''' workbook cannot be opened, when no sheet qualifies, or when an error occurs before any sheet
	''' matched.
	''' </summary>
	Public Function ITRExcelImportNew_Init(ByRef xlapp As Object, ByRef xlWB As Object, ByRef import_data As String) As Boolean
		On Error GoTo vbErrHandler
		Dim Resp As String
		Dim clipstr As String = "", xlsheetname As String = ""
		Dim kolcounter As Integer
		Dim tempvar As Object
		Dim xldata As String
		' Starts as False so that early exits and errors report failure.
		ITRExcelImportNew_Init = False
		Dim importclick As Boolean = False

		Dim lastrow As Integer = 0, lastcolumn As Integer = 0
		' Fills clipstr, lastrow, lastcolumn and xlsheetname by reference. An empty result means
		' no usable copy was found.
		Resp = Trim(ValidateExcelCopyForImport(clipstr, lastrow, lastcolumn, xlsheetname))
    ' The import dialog is shown only when there is no usable copy and the clipboard does not
    ' already start with the "»" prefix that this function writes.
    If Resp = "" And Mid(ClipBoardText("ITRExcelImportNew_Init", 0, 0), 1, 1) <> "»" Then
      frmExcelImport.Tag = "ITR_BSPL_XLIMPORT"
      If ClipBoardText("ITRExcelImportNew_Init", 0, 0) = "??" Then MsgWelrezo("1337", "", "", "")
      frmExcelImport.ShowDialog(MDIITax)
      ' Disposes the dialog if it is no longer loaded after it closes.
      If Not IsFormLoaded("frmExcelImport", "") Then frmExcelImport.Dispose()
      after_frmExcelImport_close_process()
      Resp = Trim(ValidateExcelCopyForImport(clipstr, 0, 0, xlsheetname))
      ' Clears the clipboard when it holds the ±XLPATH± marker, so a stale path is not picked up
      ' again.
      If InStr(1, ClipBoardText("ITRExcelImportNew_Init", 0, 0), "±XLPATH±", CompareMethod.Text) > 0 Then My.Computer.Clipboard.Clear()
      ' An empty result after the dialog counts as a cancel: the function returns True with
      ' import_data set to "CANCEL".
      If Resp = "" Then
        import_data = "CANCEL"
        ITRExcelImportNew_Init = True
        Exit Function
      End If
      importclick = True
    End If
    If Resp <> "" Then
			' Resp is wrapped in ±XLPATH± markers before the workbook is opened.
			If SetXlObjects("±XLPATH±" & Resp & "±XLPATH±", xlapp, xlWB, False, False) = False Then
				Exit Function
			End If
			' A failed validation is also reported as a cancel, not as an error.
			If ValidateITRDataEntry_Xl(xlapp, xlWB, "D", importclick) = False Then
				import_data = "CANCEL"
				ITRExcelImportNew_Init = True
				Exit Function
			End If
			For Each tempvar In xlWB.Worksheets
				' A sheet qualifies when its codename equals clipstr, or when xlsheetname is
				' "YES". Its A1 must also exactly equal one of the two names, ignoring case. The
				' commas on both sides stop partial matches: an A1 of "Balance" becomes
				' ",Balance,", which is not found.
				If (UCase(Trim(tempvar.codename)) = UCase(Trim(clipstr)) Or UCase(Trim(xlsheetname)) = "YES") And InStr(1, "," & Trim("BalanceSheet,ProfitAndLossAccount") & ",", "," & Trim(tempvar.Cells(1, 1).value) & ",", CompareMethod.Text) > 0 Then
					xldata = ""
					' Runs from row 8 to the last used row minus the first used row plus one. For
					' example, used rows 3 to 50 give rows 8 to 48. Rows with a blank B cell are
					' skipped, and each kept row adds B¥D¬C followed by a tab.
					For kolcounter = 8 To TextUsedRangeRowCol(tempvar, False, False, True, False) - TextUsedRangeRowCol(tempvar, True, False, False, False) + 1
						If Trim(tempvar.Range("B" & kolcounter).Value) <> "" Then xldata = xldata & tempvar.Range("B" & kolcounter).Value & "¥" & tempvar.Range("D" & kolcounter).Value & "¬" & tempvar.Range("C" & kolcounter).Value & vbTab
					Next
					' Puts the header in front as »C1«B1âA1à and then the rows.
					xldata = "»" & tempvar.Range("C1").Value & "«" & tempvar.Range("B1").Value & "â" & tempvar.Range("A1").Value & "à" & xldata
					' Appends to import_data, so text from several matching sheets is concatenated
					' in worksheet order.
					import_data = import_data & xldata
					ITRExcelImportNew_Init = True
				End If
			Next
		End If
		Exit Function
vbErrHandler:
		msglog(Err.Description & Space(10) & "ITRExcelImportNew_Init", False, True)
	End Function
End Class
