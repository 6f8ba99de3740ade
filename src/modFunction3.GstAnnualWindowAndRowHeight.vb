' Fills a quarter id into one grid cell, tests form names against a comma list typed on the main
' form, moves GSTR9/GSTR9A tags and several columns between two rows of an annual sub-window grid,
' and applies a shared row height. VC_GSTAnualWindow relies on VC_getFormnames to pick the tags
' out of a cell before it moves them. row_height_setting clamps the shared rowheight value and
' then calls grid_rowheight, which applies it to the main grid. Every routine traps its own errors
' and logs the error text with its name through msglog.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.IO
Imports System.Data.SqlClient
Partial Module modFunction3
	''' <summary>
	''' Quarters "1" to "4" become the base value from GSTCMPQUARTERVALUE plus 0 to 3, so base "5"
	''' with quarter "3" gives "7". Any other input passes through unchanged, and a non-numeric base
	''' counts as 0 through Val.
	''' </summary>
	Public Sub SetQuarterIndex_grid(ByVal quarter_index As String)
		On Error GoTo ErrHandler
		Dim c1 As String
		Dim Name As String
		Dim temp2 As String
		c1 = "GSTCMPQUARTERVALUE"
		Name = GetGlobalConstantValue(c1, "")
		If quarter_index = "1" Then
			quarter_index = Name
		ElseIf quarter_index = "2" Then 
			quarter_index = CStr(Val(Name) + 1)
		ElseIf quarter_index = "3" Then 
			quarter_index = CStr(Val(Name) + 2)
		ElseIf quarter_index = "4" Then 
			quarter_index = CStr(Val(Name) + 3)
		End If
		
		' The GSTCMPQUARTERID constant acts as a template, and each "*" in it is replaced by the
		' computed quarter before it is written to row 2, column 57.
		frmfbt.msfg1.set_TextMatrix(2, 57, Replace(GetGlobalConstantValue("GSTCMPQUARTERID", ""), "*", quarter_index))

		Exit Sub
ErrHandler: 
		' Errors are logged with the routine name and not raised, so the caller cannot tell that
		' the cell was left unchanged.
		temp2 = Err.Description & Space(TokenStatistics) & "SetQuarterIndex_grid"
		msglog(temp2, False, True)
	End Sub
	Public Function FormIn_FormsTextbox(ByVal formtocheck As String, Optional ByVal getformlist As Boolean = False, Optional ByRef return_formslist As String = "") As Boolean
		On Error GoTo ErrHandler
		
		'return true in multipleFomsin
		'   formtocheck is:form name or groupname with formname
		'       getformlist=True return -false (this out-put is formlistout)
		
		'multipleFomsinstr="EEVV-DUMMY";formtocheck="EEVV",return true
		'multipleFomsinstr="EEVV-DUMMY,21B-DUMMY";formtocheck="EEVV-TARIFABMT",return true
		'multipleFomsinstr="EEVV-DUMMY,21B-DUMMY";formtocheck="EEVV-DUMMY",return false
		Dim multipleFomsinstr As String 'this variable is used for collaction working
		Dim form_name As String
		'method call in NOT NULL DEFAULT value case,multipleFomsin: EEVV,12AA,25B,COMPUTE1,TAX-----:versions-----
		'                 formtoCheck:  12AA or  " " or  version-----
		'Method call in  " " DEFAULT value case    ,multipleFomsin: "" null
		'                  formtoCheck:  " " or ""
		FormIn_FormsTextbox = False
		
		' Only the text before the first dash is used as the form name, so "EEVV-TARIFABMT" gives
		' "EEVV".
		If InStr(1, formtocheck, "-") > 0 Then
			form_name = Mid(formtocheck, 1, InStr(1, formtocheck, "-") - 1)
		Else
			form_name = formtocheck
		End If
		
		multipleFomsinstr = frmMain.txtNAME(17).Text
		' The match is a case-insensitive substring search, so a name that is part of a longer
		' entry also matches.
		If InStr(1, multipleFomsinstr, form_name, CompareMethod.Text) > 0 Then
			Dim formIn As String
			formIn = Mid(multipleFomsinstr, InStr(1, multipleFomsinstr, form_name, CompareMethod.Text) + Len(form_name) + 1)
			If InStr(1, formIn, "-") > 0 Then
				formIn = Mid(formIn, 1, InStr(1, formIn, "-") - 1)
				formIn = Mid(formIn, 1, InStrRev(formIn, ",") - 1)
			End If
			If getformlist = False Then
				' With no dash in formtocheck, InStr returns 0, so the whole string is compared as
				' the version.
				form_name = Mid(formtocheck, InStr(1, formtocheck, "-") + 1)
				' Commas are added on both sides so that only a whole entry matches: version
				' "DUMMY" is found in ",DUMMY,".
				If InStr(1, "," & formIn & ",", "," & form_name & ",", CompareMethod.Text) > 0 Then
					FormIn_FormsTextbox = True
					Exit Function
				End If
			Else
				' In list mode the result is True whenever the form name was found, and the
				' version list comes back through return_formslist.
				FormIn_FormsTextbox = True
				return_formslist = formIn
				Exit Function
			End If
		Else
			FormIn_FormsTextbox = False
		End If
		
		Exit Function
ErrHandler: 
		Dim errs As String
		errs = Err.Description & Space(TokenStatistics) & "FormIn_FormsTextbox"
		msglog(errs, False, True)
		Exit Function
	End Function
	Public Sub VC_GSTAnualWindow(ByRef VersionCon_FileSave As Byte)
		
		On Error GoTo ErrHandler
		Dim frmInstr As String
		Dim Sw1SubwinIdx As Short
		Dim SwBtnMsfgName As AxwingridCAERPV1.Axwingrid
		Dim Sw1Totlrow As Integer
		
		Dim irow1, irow2 As Integer
		Dim irow1pos, irow2pos As Integer
		Dim Row1Item, Row1ItemPos, StrKecil As String
		
		Dim Idx1, Idx2, Idx3 As Integer
		SwBtnMsfgName = Nothing
		Sw1SubwinIdx = -1
		' The scan starts at row 20 and stops at the first row whose column 17 contains GSTANNUAL.
		' The text after "+" is used as the sub-window index only when the part before "+" is
		' exactly GSTANNUAL.
		For Idx1 = 20 To frmMain.msfg1.Rows - 1
			StrKecil = UCase(Trim(frmMain.msfg1.get_TextMatrix(Idx1, 17)))
			If InStr(1, StrKecil, "GSTANNUAL", CompareMethod.Text) > 0 Then
				If InStr(1, StrKecil, "+") > 0 Then
					If "GSTANNUAL" = Mid(StrKecil, 1, InStr(1, StrKecil, "+") - 1) Then
						Sw1SubwinIdx = CShort(Trim(Mid(StrKecil, InStr(1, StrKecil, "+") + 1)))
						GoTo Lay1Loop1End
					End If
				End If
				GoTo Lay1Loop1End
			End If
		Next 
Lay1Loop1End: 
		' When no sub-window is found, the routine returns without touching VersionCon_FileSave.
		If Sw1SubwinIdx = -1 Then Exit Sub
		
		irow1 = -1
		irow2 = -1
		SwBtnMsfgName = frmMain.MSFGsw(Sw1SubwinIdx)
		With SwBtnMsfgName
			If .Rows > 0 Then
				' Both rows must carry their expected codes in column 8, or nothing is moved.
				If .get_TextMatrix(2, 8) = "2.35.01.01.00.00" Then irow1 = 2
				If .get_TextMatrix(5, 8) = "2.35.01.05.00.00" Then irow2 = 5
				If irow1 = -1 Or irow2 = -1 Then Exit Sub
				
				Row1Item = .get_TextMatrix(irow2, 1)
				If Row1Item <> "" Then
					' Tags in row 5 move to row 2 with a leading "|" and are stripped from row 5.
					' For example "GSTR9|GSTR9A|X" gives "|GSTR9|GSTR9A|" in row 2 and "X" in row
					' 5.
					frmInstr = VC_getFormnames(Row1Item)
					If frmInstr <> "" Then
						.set_TextMatrix(irow1, 1, "|" & frmInstr)
						.set_TextMatrix(irow2, 1, Replace(Replace(Row1Item, "GSTR9A|", "", 1, -1, CompareMethod.Text), "GSTR9|", "", 1, -1, CompareMethod.Text))
						' The flag is only ever set to 1 here and never cleared, so the caller
						' must reset it before the call.
						VersionCon_FileSave = 1
					End If
				End If
				
				frmInstr = ""
				Row1Item = ""
				Row1Item = .get_TextMatrix(irow2, 3)
				If Row1Item <> "" Then
					frmInstr = VC_getFormnames(Row1Item)
					If frmInstr <> "" Then
						.set_TextMatrix(irow1, 3, "|" & frmInstr)
						.set_TextMatrix(irow2, 3, Replace(Replace(Row1Item, "GSTR9A|", "", 1, -1, CompareMethod.Text), "GSTR9|", "", 1, -1, CompareMethod.Text))
						VersionCon_FileSave = 1
					End If
				End If
				
				' Each of columns 40, 41, 43, 44, 54 and 55 moves from row 5 to row 2 only when it
				' is non-empty, overwriting whatever row 2 held there.
				If .get_TextMatrix(irow2, 40) <> "" Then
					.set_TextMatrix(irow1, 40, .get_TextMatrix(irow2, 40))
					.set_TextMatrix(irow2, 40, "")
					VersionCon_FileSave = 1
				End If
				If .get_TextMatrix(irow2, 41) <> "" Then
					.set_TextMatrix(irow1, 41, .get_TextMatrix(irow2, 41))
					.set_TextMatrix(irow2, 41, "")
					VersionCon_FileSave = 1
				End If
				If .get_TextMatrix(irow2, 43) <> "" Then
					.set_TextMatrix(irow1, 43, .get_TextMatrix(irow2, 43))
					.set_TextMatrix(irow2, 43, "")
					VersionCon_FileSave = 1
				End If
				If .get_TextMatrix(irow2, 44) <> "" Then
					.set_TextMatrix(irow1, 44, .get_TextMatrix(irow2, 44))
					.set_TextMatrix(irow2, 44, "")
					VersionCon_FileSave = 1
				End If
				If .get_TextMatrix(irow2, 54) <> "" Then
					.set_TextMatrix(irow1, 54, .get_TextMatrix(irow2, 54))
					.set_TextMatrix(irow2, 54, "")
					VersionCon_FileSave = 1
				End If
				If .get_TextMatrix(irow2, 55) <> "" Then
					.set_TextMatrix(irow1, 55, .get_TextMatrix(irow2, 55))
					.set_TextMatrix(irow2, 55, "")
					VersionCon_FileSave = 1
				End If
			End If
		End With
		Exit Sub
ErrHandler: 
		Dim errs As String
		errs = Err.Description & Space(TokenStatistics) & "VC_GSTAnualWindow"
		Call msglog(errs, False, True)
	End Sub
	''' <summary>
	''' The result is "GSTR9|", "GSTR9A|", "GSTR9|GSTR9A|" or "". A cell with only "GSTR9A|" does
	''' not trigger the GSTR9 test, because it never contains "GSTR9|".
	''' </summary>
	Public Function VC_getFormnames(ByVal OldRwValstr As String) As String
		On Error GoTo ErrHandler
		Dim FrmList As String
		FrmList = ""
		If InStr(1, OldRwValstr, "GSTR9|", CompareMethod.Text) > 0 Then FrmList = "GSTR9|"
		If InStr(1, OldRwValstr, "GSTR9A|", CompareMethod.Text) > 0 Then
			VC_getFormnames = FrmList & "GSTR9A|"
			Exit Function
		Else
			VC_getFormnames = FrmList
		End If
		Exit Function
ErrHandler: 
		VC_getFormnames = ""
		Dim errs As String
		errs = Err.Description & Space(TokenStatistics) & "VC_getFormnames"
		Call msglog(errs, False, True)
	End Function
	Public Sub grid_rowheight()
		'When Report type changed, it wl update & will effect to all the model.
		'E col be hided in  Customer File  in Global approach & customer level approach
		'Even this grid size will enlarged when open grid again.
		On Error GoTo ErrHandler
		Dim i As Integer
		For i = 20 To frmMain.msfg1.Rows - 1
			' Rows with zero height stay hidden; only rows from 20 that are already visible get
			' the new height.
			If frmMain.msfg1.get_RowHeight(i) <> 0 Then
				frmMain.msfg1.set_RowHeight(i, rowheight)
			End If
		Next 
		showrowswhilefromulaprocess(frmMain.msfg1, 20, frmMain.msfg1.Rows - 1, False, False, False)
		Exit Sub
ErrHandler: 
		Dim errs As String
		errs = Err.Description & Space(TokenStatistics) & "grid_rowheight"
		Call msglog(errs, False, True)
	End Sub
	Public Sub row_height_setting(ByVal set_row_height As Integer)
		On Error GoTo ErrHandler
		' A value of 0 selects the default of 340. Any other value below 300, including a negative
		' one, becomes 300, so 250 gives 300 and 420 stays 420.
		If set_row_height <> 0 Then
			If set_row_height < 300 Then
				set_row_height = 300
			End If
			If rowheight <> set_row_height Then
				rowheight = set_row_height
			End If
		Else
			rowheight = 340
		End If
		' The grid is refreshed even when rowheight did not change.
		Call grid_rowheight()
		Exit Sub
ErrHandler: 
		Dim errs As String
		errs = Err.Description & Space(TokenStatistics) & "row_height_setting"
		Call msglog(errs, False, True)
	End Sub
End Module
