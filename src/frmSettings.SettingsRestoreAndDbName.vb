' Part of the settings form that works on the options grid and on the SQL databases that hold the
' MIS data. It hands a database conversion to an external executable by first writing an encrypted
' connection string to a temp file and then launching the program with arguments. It swaps current
' and backup values on a grid row, mirrors them into frmmain.MsfgInter(0), saves the settings, and
' then makes the backup equal to the current value. It also finds a database name by probing
' numbered names until one is free or carries a matching extended property. Every routine logs its
' errors through msglog with its own name, then exits.
Partial Friend Class frmSettings
	Inherits System.Windows.Forms.Form
	Private Sub CallExetoApplyDBtypesetting(ByVal strProcessIndexes As String, ByVal MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid)
		On Error GoTo PROC_ERR
        Dim WhereStr(25) As String
        Dim ConStr As String
        ConStr = ""
        ' GST_Software 1 selects "CA-ERP_MIS" and 0 selects "GST_MIS". Any other value leaves
        ' ConStr empty, and it is still encrypted and written.
        If filemodule.GST_Software = 1 Then
            ConStr = GetSQLConstrFrmSettingValues("CA-ERP_MIS", True, MsfgOptionsGrid, False)
        ElseIf filemodule.GST_Software = 0 Then
            ConStr = GetSQLConstrFrmSettingValues("GST_MIS", True, MsfgOptionsGrid, False)
        End If
        ' The encrypted file is written before the executable is launched, so it is in place when
        ' the process starts.
        WriteContentToFile(filemodule.curdir1 & "\miscdb\TempDbConvert.txt", Encrypt(ConStr, 0))
        If filemodule.GST_Software = 1 Then
            ' Any GST_Software value other than 1 takes the Else branch, which adds the
            ' "#Type$GST" segment to the same argument string.
            Call CheckAndShell(filemodule.curdir1 & "\telvanix.exe", "SELF*##dbconvert$YES|#strProcessIndexes$" & strProcessIndexes & "|", False, AppWinStyle.NormalFocus, -1, "")
        Else
            Call CheckAndShell(filemodule.curdir1 & "\telvanix.exe", "SELF*##dbconvert$YES|#strProcessIndexes$" & strProcessIndexes & "|#Type$" & "GST" & "|", False, AppWinStyle.NormalFocus, -1, "")
        End If


PROC_EXIT:
        Exit Sub

PROC_ERR:
        msglog(Err.Description & Space(10) & "CallExetoApplyDBtypesetting", False, True)
        GoTo PROC_EXIT
	End Sub
	
	'to invalidat backsetting on clicking old settings
	Public Sub SetBackSetting(ByVal rw As Integer)
		Dim RowBkCol, ColBkCol, FBkCellCol, PBkCellCol, XcelBkCellCol, SXBkCellCol As Integer
		Dim strFor As String
		
		On Error GoTo PROC_ERR
		
		'column definition on the grid
        RowBkCol = 15

        ColBkCol = 8
        FBkCellCol = 3
		XcelBkCellCol = 4
		SXBkCellCol = 6
		PBkCellCol = 5
		
        Dim iFForNum As Integer

		'Steps to change backsetting
		'1. Copy Cell value of current setting to backup
        iFForNum = getrownum(UCase(Trim(MsfgOptionsGrid.TextMatrix(rw, RowBkCol))), RowBkCol, frmmain.MsfgInter(0), 1)

		
        ' Column 8 picks the pair to swap: "F" swaps 4 and 6, "P" swaps 3 and 5, and blank swaps
        ' both pairs. Any other value swaps nothing but still saves. Example: F with column 4 =
        ' "A" and column 6 = "B" gives 4 = "B" and 6 = "A", and both columns in MsfgInter become
        ' "B".
        If UCase(Trim(MsfgOptionsGrid.TextMatrix(rw, ColBkCol))) = "F" Then
            strFor = MsfgOptionsGrid.TextMatrix(rw, XcelBkCellCol)
            MsfgOptionsGrid.TextMatrix(rw, XcelBkCellCol) = MsfgOptionsGrid.TextMatrix(rw, SXBkCellCol)
            MsfgOptionsGrid.TextMatrix(rw, SXBkCellCol) = strFor
            frmmain.MsfgInter(0).TextMatrix(iFForNum, XcelBkCellCol) = MsfgOptionsGrid.TextMatrix(rw, XcelBkCellCol)
            frmmain.MsfgInter(0).TextMatrix(iFForNum, SXBkCellCol) = frmmain.MsfgInter(0).TextMatrix(iFForNum, XcelBkCellCol)
        ElseIf UCase(Trim(MsfgOptionsGrid.TextMatrix(rw, ColBkCol))) = "P" Then
            strFor = MsfgOptionsGrid.TextMatrix(rw, FBkCellCol)
            MsfgOptionsGrid.TextMatrix(rw, FBkCellCol) = MsfgOptionsGrid.TextMatrix(rw, PBkCellCol)
            MsfgOptionsGrid.TextMatrix(rw, PBkCellCol) = strFor
            frmmain.MsfgInter(0).TextMatrix(iFForNum, FBkCellCol) = MsfgOptionsGrid.TextMatrix(rw, FBkCellCol)
            frmmain.MsfgInter(0).TextMatrix(iFForNum, PBkCellCol) = frmmain.MsfgInter(0).TextMatrix(iFForNum, FBkCellCol)

        ElseIf Trim(MsfgOptionsGrid.TextMatrix(rw, ColBkCol)) = "" Then
            strFor = MsfgOptionsGrid.TextMatrix(rw, XcelBkCellCol)
            MsfgOptionsGrid.TextMatrix(rw, XcelBkCellCol) = MsfgOptionsGrid.TextMatrix(rw, SXBkCellCol)
            MsfgOptionsGrid.TextMatrix(rw, SXBkCellCol) = strFor
            frmmain.MsfgInter(0).TextMatrix(iFForNum, XcelBkCellCol) = MsfgOptionsGrid.TextMatrix(rw, XcelBkCellCol)
            frmmain.MsfgInter(0).TextMatrix(iFForNum, SXBkCellCol) = frmmain.MsfgInter(0).TextMatrix(iFForNum, XcelBkCellCol)

            strFor = MsfgOptionsGrid.TextMatrix(rw, FBkCellCol)
            MsfgOptionsGrid.TextMatrix(rw, FBkCellCol) = MsfgOptionsGrid.TextMatrix(rw, PBkCellCol)
            MsfgOptionsGrid.TextMatrix(rw, PBkCellCol) = strFor
            frmmain.MsfgInter(0).TextMatrix(iFForNum, FBkCellCol) = MsfgOptionsGrid.TextMatrix(rw, FBkCellCol)
            frmmain.MsfgInter(0).TextMatrix(iFForNum, PBkCellCol) = frmmain.MsfgInter(0).TextMatrix(iFForNum, FBkCellCol)
        End If
        ' Both saves run while the swapped values are in place, so the restored value is what gets
        ' stored.
        SaveAllFileSettings(MsfgOptionsGrid)
        SaveCurFileSettings(MsfgOptionsGrid, "")

        ' After saving, the backup column is overwritten with the current value. In the example
        ' above, column 6 becomes "B" again, so both columns agree.
        If UCase(Trim(MsfgOptionsGrid.TextMatrix(rw, ColBkCol))) = "F" Then
            MsfgOptionsGrid.TextMatrix(rw, SXBkCellCol) = MsfgOptionsGrid.TextMatrix(rw, XcelBkCellCol)

        ElseIf UCase(Trim(MsfgOptionsGrid.TextMatrix(rw, ColBkCol))) = "P" Then
            MsfgOptionsGrid.TextMatrix(rw, PBkCellCol) = MsfgOptionsGrid.TextMatrix(rw, FBkCellCol)

        ElseIf Trim(MsfgOptionsGrid.TextMatrix(rw, ColBkCol)) = "" Then
            MsfgOptionsGrid.TextMatrix(rw, SXBkCellCol) = MsfgOptionsGrid.TextMatrix(rw, XcelBkCellCol)

            MsfgOptionsGrid.TextMatrix(rw, PBkCellCol) = MsfgOptionsGrid.TextMatrix(rw, FBkCellCol)
        End If

PROC_EXIT:
		Exit Sub
		
PROC_ERR:
		msglog(Err.Description & Space(10) & "SetBackSetting", False, True)
		GoTo PROC_EXIT
	End Sub
	
	Private Sub frmSettings_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		' Integer division by &H10000 moves the modifier bits down, so Shift, Ctrl and Alt become
		' 1, 2 and 4.
		Dim Shift As Integer = eventArgs.KeyData \ &H10000
		On Error GoTo PROC_ERR
		Me.FormKeyDownEvent(KeyCode, Shift)
		' The key is marked handled only when KeyCode is 0 after FormKeyDownEvent returns.
		If KeyCode = 0 Then
			eventArgs.Handled = True
		End If
		
PROC_EXIT:
		Exit Sub
		
PROC_ERR: 
		msglog(Err.Description & Space(10) & "frmSettings_KeyDown", False, True)
		GoTo PROC_EXIT
	End Sub
	
	Sub copyOldSettings()
		Dim rw, OldCol, MemoCol, igateCol, BlankRowsCol, PutinclosingcolNo As Integer
		
		On Error GoTo PROC_ERR

        ' The "saved" column is found by its header caption instead of a fixed index, unlike the
        ' other columns here.
        OldCol = getcolnum("Saved in the file", Me.MsfgOptionsGrid, 2, "", False)
        MemoCol = 4  'Copy Col frm 'Current Col
        igateCol = 10
        BlankRowsCol = 3
        PutinclosingcolNo = 20
		
		' Rows 0 to 2 are skipped, and so are hidden rows (height 0). A row is copied only when
		' column 10 is "Y" and column 20 is "M", compared trimmed and case-insensitively.
		For rw = 3 To MsfgOptionsGrid.Rows - 1
			If MsfgOptionsGrid.RowHeight(rw) > 0 Then
				If UCase(Trim(MsfgOptionsGrid.TextMatrix(rw, igateCol))) = "Y" Then
					If UCase(Trim(MsfgOptionsGrid.TextMatrix(rw, PutinclosingcolNo))) = "M" Then
						MsfgOptionsGrid.TextMatrix(rw, MemoCol) = MsfgOptionsGrid.TextMatrix(rw, OldCol)
					End If
				End If
			End If
		Next 
        

PROC_EXIT:
		Exit Sub
		
PROC_ERR:
		msglog(Err.Description & Space(10) & "copyOldSettings", False, True)
		GoTo PROC_EXIT
	End Sub
	
	Private Sub MsfgOptionsGrid_MouseMoveEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_MouseMoveEvent) Handles MsfgOptionsGrid.MouseMoveEvent
		On Error GoTo PROC_ERR
		
		'Here Tooltip Code Begins........
		
		If Trim(MsfgOptionsGrid.TextMatrix(MsfgOptionsGrid.MouseRow, MsfgOptionsGrid.MouseCol)) <> "" Then
			' While the list or the input box is open, the tooltip is hidden only over the cell
			' OptOldRow/OptOldCol. Mouse coordinates are made relative to the form by subtracting
			' Me.Left and Me.Top.
			If CanshowTooltip(CInt(Val(eventSender.MousePosition.X)), CInt(Val(eventSender.MousePosition.y)), MsfgOptionsGrid, Me) Then
				If lstOpts.Visible = False And txtoptInput.Visible = False Then
                    Call showtooltip_new(Me.lbltooltip, MsfgOptionsGrid, MsfgOptionsGrid.TextMatrix(MsfgOptionsGrid.MouseRow, MsfgOptionsGrid.MouseCol), MsfgOptionsGrid.MouseRow, CSng(Val(eventSender.MousePosition.X) - Me.Left), CSng(Val(eventSender.MousePosition.y) - Me.Top))
				ElseIf MsfgOptionsGrid.MouseRow = OptOldRow And MsfgOptionsGrid.MouseCol = OptOldCol Then 
					lbltooltip.Visible = False
				Else
                    Call showtooltip_new(Me.lbltooltip, MsfgOptionsGrid, MsfgOptionsGrid.TextMatrix(MsfgOptionsGrid.MouseRow, MsfgOptionsGrid.MouseCol), MsfgOptionsGrid.MouseRow, CSng(Val(eventSender.MousePosition.X) - Me.Left), CSng(Val(eventSender.MousePosition.y) - Me.Top))
				End If
			Else
				lbltooltip.Visible = False
			End If
		Else
			lbltooltip.Visible = False
		End If
		
PROC_EXIT:
		Exit Sub
		
PROC_ERR:
		msglog(Err.Description & Space(10) & "MsfgOptionsGrid_MouseMove", False, True)
		GoTo PROC_EXIT
	End Sub
	
	''' <summary>
	''' Sums rows 0 through uptorow inclusive, or columns when colflag is True. Example: heights
	''' 300, 300 and 240 with uptorow 2 give 840. A negative uptorow, or an error, returns 0.
	''' </summary>
	Private Function sumheight(ByVal uptorow As Integer, Optional ByRef colflag As Boolean = False) As Integer
		Dim z As Integer
		Dim sum As Integer
		
		On Error GoTo PROC_ERR
		If colflag = False Then
			For z = 0 To uptorow
				sum = sum + MsfgOptionsGrid.RowHeight(z)
			Next 
            sumheight = sum
		Else
			For z = 0 To uptorow
				sum = sum + MsfgOptionsGrid.ColWidth(z)
			Next 
            sumheight = sum
		End If
		
PROC_EXIT:
		Exit Function
		
PROC_ERR: 
		msglog(Err.Description & Space(10) & "sumheight", False, True)
		GoTo PROC_EXIT
	End Function
	
	Private Function UpdateSettingsList(ByRef grpTypeDisplayed As Integer, ByRef lstOpts As WinListBox, ByVal FormulaID As String) As Boolean
		Dim rowNum As Integer
		Dim ReferenceGrid As AxwingridCAERPV1.Axwingrid
		
		On Error GoTo PROC_ERR
		' Only "PLBS_ACNT" adds anything. grpTypeDisplayed -1 reads MDIItax.GrdTrBalMain(0), 1
		' reads frmTB.MSFgTrialBal, and any other value leaves the list untouched.
		Select Case UCase(Trim(FormulaID))
			Case "PLBS_ACNT"
				If grpTypeDisplayed = - 1 Then
					ReferenceGrid = MDIItax.GrdTrBalMain(0)
				ElseIf grpTypeDisplayed = 1 Then 
					ReferenceGrid = frmTB.MSFgTrialBal
				Else
					Exit Function
				End If
                ' The scan starts at row 8 and stops at the first row whose column 11 fails
                ' IsNormalIndex. Rows that pass are added only when column 20 is "L" or "A" and
                ' column 18 is "Y".
                For rowNum = 8 To ReferenceGrid.Rows - 1
                    If IsNormalIndex(Trim(ReferenceGrid.TextMatrix(rowNum, 11))) Then
                        If Trim(ReferenceGrid.TextMatrix(rowNum, 20)) = "L" Or Trim(ReferenceGrid.TextMatrix(rowNum, 20)) = "A" Then
                            If Trim(ReferenceGrid.TextMatrix(rowNum, 18)) = "Y" Then
                                ' The item is column 3 from its third character on, plus trimmed
                                ' column 4, with every "+" and "-" removed. Example: "+-Capital"
                                ' and " 01" give "Capital01".
                                lstOpts.Items.Add((Replace(Replace(Mid(ReferenceGrid.TextMatrix(rowNum, 3), 3) & Trim(ReferenceGrid.TextMatrix(rowNum, 4)), "+", ""), "-", "")))
                            End If
                        End If
                    Else
                        Exit For
                    End If
                Next
        End Select
PROC_EXIT:
		
		Exit Function
PROC_ERR:
		
		msglog(Err.Description & Space(10) & "UpdateSettingsList", False, True)
		GoTo PROC_EXIT
	End Function
	
	''' <summary>
	''' Starts at MIS_SQLDbName_Default and tries Default1, Default2 and so on. It returns the first
	''' name that does not exist on Conmaster, or the first existing one whose "dpIDENTTY" property
	''' equals caption, in which case isExistingdb is set True.
	''' </summary>
	Function Get_sqlDBNAME(ByVal Conmaster As ADODB.Connection, ByRef isExistingdb As Boolean) As String
		Dim colNo As Integer
		On Error GoTo PROC_ERR
		Dim caption As String
        caption = ""
        Dim SearchCaption As String
		Dim tmpstr As String
		Dim rsTemp As ADODB.Recordset
		Dim condb As String
		Dim tmpdbname As String
		
		Dim Con1 As ADODB.Connection
		Con1 = New ADODB.Connection
		'find whether sqldb detail is filled already(common)
		
		isExistingdb = False
		SearchCaption = "dpIDENTTY"
        tmpdbname = MIS_SQLDbName_Default
        ' caption is compared below exactly as this call leaves it.
        Call Merge_DP_Detail_FIles(caption, "")
        rsTemp = New ADODB.Recordset
		Do While CheckDbExist(tmpdbname, Conmaster)
			colNo = colNo + 1
			' Iteration k sets the candidate name to Default & k. When colNo reaches 100 the loop
			' exits and returns Default99 without opening that database.
			If colNo = 100 Then
				Exit Do
			End If
            condb = GetSQLConstrFrmSettingValues(tmpdbname, False, Nothing, False)

			' If the connection cannot be opened, this name is skipped and the next number is
			' tried.
			If frmmain.openSqlConnection(condb, Con1, "Get_sqlDBNAME", False) Then
                ' fn_listextendedproperty with all default arguments lists database-level extended
                ' properties, filtered here to the one named in SearchCaption.
                tmpstr = "SELECT cast(value as varchar) " & "FROM fn_listextendedproperty" & "(default, default, default, default, default," & " default, default) where name='" & SearchCaption & "'"
				rsTemp = New ADODB.Recordset
				rsTemp.Open(tmpstr, Con1, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				If Not rsTemp.EOF Then
                    ' A NULL or differing value leaves isExistingdb False. Only trimmed, exact
                    ' equality marks the database as the existing one.
                    If IsDBNull(rsTemp.Fields(0).Value) OrElse Trim(rsTemp.Fields(0).Value) <> Trim(caption) Then
                    Else
                            isExistingdb = True
                        End If
				End If
				rsTemp.Close()
				Con1.Close()
			End If
			If isExistingdb Then
				Exit Do
			End If
			tmpdbname = MIS_SQLDbName_Default & colNo
		Loop 
		Get_sqlDBNAME = tmpdbname
		
PROC_EXIT: 
		Con1 = Nothing
        Exit Function
		
' On an error before the name is assigned, the function returns Nothing. Con1 and rsTemp are
' closed here because the normal path does not reach them.
PROC_ERR: 
		msglog(Err.Description & Space(10) & "Get_sqlDBNAME", False, True)
		close_adodbconnection_common(Con1, True)
		close_recordsetcommon(rsTemp, 0, 0, True)
		GoTo PROC_EXIT
	End Function

End Class
