' Restores carried-over ITR mapping links on the trial-balance grid, picks the ITR form name from
' the selected forms, renumbers the dotted hierarchical indexes held in column 11 of a grid,
' applies extra template details and strips RESNUMBER tags. The link and index routines scan
' MSFgTrialBal from row 8 downward, look up mapping rows in frmTBMap.MSFgTree through
' GetLinkedRow, and hand each match to UpdateTBGrd. rebuildIndexforTB is recursive and returns the
' row where a subtree ends, which callers use to resume their own scan. createIndexForchangedRows
' seeds it with the number of the nearest earlier sibling, so renumbering continues after that
' sibling. Each routine logs its first runtime error through msglog under its own name and then
' stops.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
#Region "Variables"
	
#End Region
	
	' Sets Previous ITR adb links in TB adb links
	Private Sub SetPreviousITRLinks()
		' A row with no current link (column 10 blank) but a stored previous link code in column
		' 23 gets that link re-applied, and every other row may inherit its parent heading's link.
		' Because On Error jumps straight to the end, one failing row also skips all the rows
		' after it.
		On Error GoTo Errhand
        Dim TempRownum As Integer
        Dim strFoundStr As String
		Dim IntFrmNum As Integer
		Dim tempSettingVal As String = ""
		Dim i As Integer
		Dim tempAmt As Integer
		Dim IsPreviousLink As Boolean
		Dim StrOldlinkcode As String
		Dim tmpstring As String 'holds the result
		Dim tempip_linktocode As String
        Dim tempitr_lincode As String
        Dim strFrmNum As String
		' The avoid-mapping formula is evaluated only for assessment year 2019, and a blank result
		' counts as FalseVal, so the AVOID_MAP checks below can blank a link only when the formula
		' yields TrueVal.
		If ay_First_Part = 2019 Then
			tempSettingVal = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Avoid_TB_Mapping_Formula", ""))
			If Trim(tempSettingVal) = "" Then
				tempSettingVal = FalseVal
			End If
		End If
		' CShort raises an error on a non-numeric or out-of-range cell, which sends control to the
		' handler before any row is processed.
		tempAmt = CShort(frmTBMap.MSFgTree.TextMatrix(1, 6))
		For i = 8 To MSFgTrialBal.Rows - 1
			
			IsPreviousLink = False
			' A non-empty column 10 means the row is already linked, so its stored previous link
			' is discarded in the Else branch instead of being re-applied.
			If MSFgTrialBal.TextMatrix(i, 10) = "" Then
				If Trim(MSFgTrialBal.TextMatrix(i, 23)) <> "" Then
					IsPreviousLink = True
					Dim MultiSelect As Boolean = False
					StrOldlinkcode = MSFgTrialBal.TextMatrix(i, 23)
					strFoundStr = MSFgTrialBal.TextMatrix(i, 15)
					' Columns 23, 15, 16 and 17 are cleared before relinking, so a previous link
					' is consumed only once even if the lookup below fails.
					MSFgTrialBal.TextMatrix(i, 23) = ""
					MSFgTrialBal.TextMatrix(i, 15) = ""
					MSFgTrialBal.TextMatrix(i, 16) = ""
					MSFgTrialBal.TextMatrix(i, 17) = ""
                    ' The case-insensitive "#DEFAULT$YES|" tag marks a multi-select link. It is
                    ' stripped so that only the plain link code reaches GetLinkedRow, and it
                    ' changes the flags passed to UpdateTBGrd.
                    If InStr(1, StrOldlinkcode, "#DEFAULT$YES|", CompareMethod.Text) > 0 Then
                        MultiSelect = True
                        StrOldlinkcode = Replace(StrOldlinkcode, "#DEFAULT$YES|", "", , , CompareMethod.Text)
                    End If
                    ' A found string without " | " names a single mapping row. With it, the string
                    ' holds two parts that pair with the two parts of the link code.
                    If InStr(1, strFoundStr, " | ") = 0 Then
                        TempRownum = Me.GetLinkedRow(frmTBMap.MSFgTree, strFoundStr, tempAmt, StrOldlinkcode, frmTBMap.MSFgTree.TextMatrix(1, 7), frmTBMap.MSFgTree.TextMatrix(1, 13))

                        If TempRownum <> -1 Then
                            If ay_First_Part = 2019 Then
                                ' In 2019 a multi-select link is blanked when the setting is
                                ' TrueVal and the matched tree row's column 30 carries AVOID_MAP =
                                ' YES, so the row is still mapped but without a link code.
                                If MultiSelect = True And tempSettingVal = TrueVal And getArgColVal("AVOID_MAP", frmTBMap.MSFgTree.TextMatrix(TempRownum, 30)) = "YES" Then
                                    StrOldlinkcode = ""
                                End If
                            End If

                            If MultiSelect Then
                                UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, i, StrOldlinkcode, TempRownum, False, True, -1, True, False)
                            Else
                                UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, i, StrOldlinkcode, TempRownum, True, False, -1, True, False)
                            End If
                        End If
                    Else

                        ' Both strings are split at their first "|". For example, the link code "X
                        ' | Y" gives tempip_linktocode "X" and tempitr_lincode "Y". The link code
                        ' must contain "|", otherwise Mid receives a negative length and the error
                        ' ends the whole loop.
                        tempip_linktocode = Trim(Mid(StrOldlinkcode, 1, InStr(1, StrOldlinkcode, "|") - 1))
                        tempitr_lincode = Trim(Mid(StrOldlinkcode, InStr(1, StrOldlinkcode, "|") + 1))
                        strFrmNum = Trim(Mid(strFoundStr, 1, InStr(1, strFoundStr, "|") - 1))
                        strFoundStr = Trim(Mid(strFoundStr, InStr(1, strFoundStr, "|") + 1))

                        If MSFgTrialBal.TextMatrix(i, 20) = "A" Or MSFgTrialBal.TextMatrix(i, 20) = "E" Then
                            'for normal entry with resnumber or negative item
                            TempRownum = Me.GetLinkedRow(frmTBMap.MSFgTree, strFrmNum, tempAmt, tempip_linktocode, frmTBMap.MSFgTree.TextMatrix(1, 7), frmTBMap.MSFgTree.TextMatrix(1, 13))
                            If ay_First_Part = 2019 Then
                                If MultiSelect = True And tempSettingVal = TrueVal And getArgColVal("AVOID_MAP", frmTBMap.MSFgTree.TextMatrix(TempRownum, 30)) = "YES" Then
                                    tempip_linktocode = ""
                                End If
                            End If
                            UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, i, tempip_linktocode, TempRownum, True, False, -1, True, False)

                            TempRownum = Me.GetLinkedRow(frmTBMap.MSFgTree, strFoundStr, tempAmt, tempitr_lincode, frmTBMap.MSFgTree.TextMatrix(1, 7), frmTBMap.MSFgTree.TextMatrix(1, 13))
                            ' The companion row is the row whose column 4 equals this row's column
                            ' 4 text with " (Cr)" appended. It is updated only when it lies after
                            ' row 8.
                            IntFrmNum = getrownum(MSFgTrialBal.TextMatrix(i, 4) & " (Cr)", 4, MSFgTrialBal, 1)
                            If IntFrmNum > 8 Then
                                If ay_First_Part = 2019 Then
                                    If MultiSelect = True And tempSettingVal = TrueVal And getArgColVal("AVOID_MAP", frmTBMap.MSFgTree.TextMatrix(TempRownum, 30)) = "YES" Then
                                        tempitr_lincode = ""
                                    End If
                                End If
                                UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, IntFrmNum, tempitr_lincode, TempRownum, True, False, -1, True, False)
                            End If
                        ElseIf MSFgTrialBal.TextMatrix(i, 20) = "L" Or MSFgTrialBal.TextMatrix(i, 20) = "I" Then
                            'for anything received in past
                            TempRownum = Me.GetLinkedRow(frmTBMap.MSFgTree, strFoundStr, tempAmt, tempitr_lincode, frmTBMap.MSFgTree.TextMatrix(1, 7), frmTBMap.MSFgTree.TextMatrix(1, 13))
                            If ay_First_Part = 2019 Then
                                If MultiSelect = True And tempSettingVal = TrueVal And getArgColVal("AVOID_MAP", frmTBMap.MSFgTree.TextMatrix(TempRownum, 30)) = "YES" Then
                                    tempitr_lincode = ""
                                End If
                            End If
                            UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, i, tempitr_lincode, TempRownum, True, False, -1, True, False)
                            TempRownum = Me.GetLinkedRow(frmTBMap.MSFgTree, strFrmNum, tempAmt, tempip_linktocode, frmTBMap.MSFgTree.TextMatrix(1, 7), frmTBMap.MSFgTree.TextMatrix(1, 13))
                            ' This mirrors the A/E case, with the companion found through a "
                            ' (Dr)" suffix.
                            IntFrmNum = getrownum(MSFgTrialBal.TextMatrix(i, 4) & " (Dr)", 4, MSFgTrialBal, 1)
                            If IntFrmNum > 8 Then
                                If ay_First_Part = 2019 Then
                                    If MultiSelect = True And tempSettingVal = TrueVal And getArgColVal("AVOID_MAP", frmTBMap.MSFgTree.TextMatrix(TempRownum, 30)) = "YES" Then
                                        tempip_linktocode = ""
                                    End If
                                End If
                                UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, IntFrmNum, tempip_linktocode, TempRownum, True, False, -1, True, False)
                            End If
                        End If
                    End If
                End If
            Else
                MSFgTrialBal.TextMatrix(i, 23) = ""
            End If
            ' Inheritance also runs for rows that already have a column 10 link and for rows whose
            ' column 23 was blank. Only rows consumed as previous links are excluded.
            If IsPreviousLink = False Then
                'check if parent heading has link
                Dim intParentrow As Integer
                ' Inheritance happens only when GetParentRow finds a heading and that heading
                ' holds a single link. A heading with a paired " | " link is skipped.
                intParentrow = GetParentRow(MSFgTrialBal, i, 8)
                If intParentrow <> -1 Then
                    strFoundStr = MSFgTrialBal.TextMatrix(intParentrow, 15)
                    If InStr(1, strFoundStr, " | ") = 0 Then

                        TempRownum = Me.GetLinkedRow(frmTBMap.MSFgTree, strFoundStr, tempAmt, MSFgTrialBal.TextMatrix(intParentrow, 10), frmTBMap.MSFgTree.TextMatrix(1, 7), frmTBMap.MSFgTree.TextMatrix(1, 13))
                        If TempRownum <> -1 Then
                            tmpstring = MSFgTrialBal.TextMatrix(intParentrow, 10)
                            If ay_First_Part = 2019 Then
                                ' Unlike the previous-link branch, this AVOID_MAP blanking does
                                ' not require a multi-select tag.
                                If tempSettingVal = TrueVal And getArgColVal("AVOID_MAP", frmTBMap.MSFgTree.TextMatrix(TempRownum, 30)) = "YES" Then
                                    tmpstring = ""
                                End If
                            End If
                            UpdateTBGrd(MSFgTrialBal, frmTBMap.MSFgTree, i, tmpstring, TempRownum, False, False, -1, True, False)
                        End If
                    End If
                End If
            End If
        Next

		Exit Sub
Errhand: 
        msglog(Err.Description & Space(10) & "SetPreviousITRLinks", False, True)
	End Sub
	''' <summary>
	''' The choice is made by searching "," &amp; str_forms for ",n,". Only a leading comma is
	''' added, so the last entry matches only if str_forms ends with a comma. For example, "5,3,"
	''' becomes ",5,3,", which matches ",3," and gives Form3 when the year is 2017 or later. Earlier
	''' branches win, and when nothing matches the result is an empty string.
	''' </summary>
	Private Function returnTB_ITRFormname() As String
		returnTB_ITRFormname = ""
		On Error GoTo Errhand
		If InStr(1, "," & str_forms, ",3,") > 0 And ay_First_Part >= 2017 Then
			returnTB_ITRFormname = "Form3"
		ElseIf InStr(1, "," & str_forms, ",4,") > 0 And ay_First_Part < 2017 Then
			returnTB_ITRFormname = "Form4"
		ElseIf InStr(1, "," & str_forms, ",5,") > 0 Then
			returnTB_ITRFormname = "Form5"
		ElseIf InStr(1, "," & str_forms, ",6,") > 0 Then
            returnTB_ITRFormname = "Form6"
        End If
        
		Exit Function
Errhand: 
        msglog(Err.Description & Space(10) & "returnTB_ITRFormname", False, True)
	End Function
	
	''' <summary>
	''' Renumbers the dotted indexes in column 11. An empty parentIndex rebuilds every root. A
	''' StrtRow of -1 first locates the parent row. Otherwise renumbering starts at StrtRow under
	''' parentIndex, continuing from child number ChildIndex. The return value is the first row past
	''' the subtree.
	''' </summary>
	Private Function rebuildIndexforTB(ByVal parentIndex As String, ByVal dotCountCurIndex As Integer, ByVal dontChangeChildIndex As Byte, ByRef msfGrid As AxwingridCAERPV1.Axwingrid, Optional ByRef StrtRow As Integer = -1, Optional ByVal exitIfIndexNotMatch As Boolean = False, Optional ByRef ChildIndex As Integer = 0) As Integer
		On Error GoTo Errhand
        Dim j As Integer
        Dim dotCountParIndex As Integer
        Dim dotLen As Integer
        Dim i As Integer
        Dim ArrTmp1 As String
        Dim dotpos As Integer
        Dim tmpCurIndex As String

        Dim dotCountForNode As Integer
        ' Only rows whose index is exactly "3", "4", "5" or "6" are treated as roots.
        If parentIndex = "" Then
            For j = 8 To msfGrid.Rows - 1
                If Trim(msfGrid.TextMatrix(j, 11)) = "3" Then
                    ' j is set to the returned row minus 1 because Next adds 1, so the scan
                    ' resumes on the first row after the rebuilt subtree.
                    j = rebuildIndexforTB("3", 0, dontChangeChildIndex, msfGrid, j) - 1
                ElseIf Trim(msfGrid.TextMatrix(j, 11)) = "4" Then
                    j = rebuildIndexforTB("4", 0, dontChangeChildIndex, msfGrid, j) - 1
                ElseIf Trim(msfGrid.TextMatrix(j, 11)) = "5" Then
                    j = rebuildIndexforTB("5", 0, dontChangeChildIndex, msfGrid, j) - 1
                ElseIf Trim(msfGrid.TextMatrix(j, 11)) = "6" Then
                    j = rebuildIndexforTB("6", 0, dontChangeChildIndex, msfGrid, j) - 1
                End If
            Next
        Else
            
            ' This branch searches for the first row whose index equals parentIndex and restarts
            ' there with exitIfIndexNotMatch set to True, so renumbering stops at the end of that
            ' subtree.
            If StrtRow = -1 Then
                For j = 8 To msfGrid.Rows - 1
                    If Trim(msfGrid.TextMatrix(j, 11)) = parentIndex Then
                        rebuildIndexforTB(msfGrid.TextMatrix(j, 11), 0, dontChangeChildIndex, msfGrid, j, True)
                        Exit For
                    End If
                Next
            Else
                dotLen = ChildIndex
                i = StrtRow
                ' dotpos is the depth of the parent, counted in dots. For example, "3.2" gives 1.
                dotpos = Len(parentIndex) - Len(Replace(parentIndex, ".", ""))
                For j = i To msfGrid.Rows - 1 Step 1
                    tmpCurIndex = ""
                    If IsNormalIndex(msfGrid.TextMatrix(j, 11)) Then
                        ' dotCountForNode keeps the previous row's depth. On the first row it is
                        ' the depth supplied by the caller.
                        dotCountForNode = dotCountCurIndex
                        dotCountCurIndex = Len(msfGrid.TextMatrix(j, 11)) - Len(Replace(msfGrid.TextMatrix(j, 11), ".", ""))
                        If dotpos < dotCountCurIndex Then
                            If dontChangeChildIndex = 2 Then
                                i = 0
                                dotCountParIndex = 0
                                ' The loop runs dotpos+2 times, so dotCountParIndex ends at the
                                ' (dotpos+2)th dot, or at 0 if the index has fewer dots.
                                Do While i <= dotpos + 1
                                    dotCountParIndex = InStr(dotCountParIndex + 1, msfGrid.TextMatrix(j, 11), ".")
                                    i = i + 1
                                Loop
                                'find the last index
                                If dotCountCurIndex > (dotpos + 1) And dotCountParIndex > 0 Then
                                    ArrTmp1 = Mid(msfGrid.TextMatrix(j, 11), dotCountParIndex)
                                    tmpCurIndex = msfGrid.TextMatrix(j, 11)
                                    msfGrid.TextMatrix(j, 11) = parentIndex & "." & (dotLen) & ArrTmp1
                                Else
                                    dotLen = dotLen + 1
                                    tmpCurIndex = msfGrid.TextMatrix(j, 11)
                                    msfGrid.TextMatrix(j, 11) = parentIndex & "." & (dotLen)
                                End If
                            Else
                                ' In modes 0 and 1, a row at the same depth as the previous row
                                ' counts as a sibling and takes the next child number.
                                If dotCountForNode = dotCountCurIndex Then
                                    dotLen = dotLen + 1
                                    tmpCurIndex = msfGrid.TextMatrix(j, 11)
                                    msfGrid.TextMatrix(j, 11) = parentIndex & "." & (dotLen)
                                Else
                                    If dontChangeChildIndex = 0 Then
                                        ' A change of depth recurses with the previous, already
                                        ' renumbered row as the parent. Mode 1 passes mode 2 down,
                                        ' so deeper levels are rewritten by prefix instead of
                                        ' further recursion.
                                        j = rebuildIndexforTB(msfGrid.TextMatrix(j - 1, 11), dotCountCurIndex, dontChangeChildIndex, msfGrid, j, True) - 1
                                    ElseIf dontChangeChildIndex = 1 Then
                                        j = rebuildIndexforTB(msfGrid.TextMatrix(j - 1, 11), dotCountCurIndex, dontChangeChildIndex + 1, msfGrid, j, True) - 1
                                    End If

                                    ' From here on this call returns at the next row that is not
                                    ' deeper than its parent.
                                    exitIfIndexNotMatch = True
                                End If
                            End If

                        ElseIf dotpos >= dotCountCurIndex Then
                            If (exitIfIndexNotMatch = True) Then
                                Return (j)
                            End If
                        End If
                    
                    Else
                        If (exitIfIndexNotMatch = True) Then
                            Return (j)
                        End If
                    End If
                    ' ShiftIndex is a remembered index. When the row holding it is renumbered,
                    ' ShiftIndex moves to the new value.
                    If Trim(ShiftIndex) = Trim(tmpCurIndex) And Trim(tmpCurIndex) <> "" Then
                        ShiftIndex = msfGrid.TextMatrix(j, 11)
                    End If
                Next
            End If
        End If
		
		Exit Function
Errhand: 
        msglog(Err.Description & Space(10) & "rebuildIndexforTB", False, True)
	End Function
	''' <summary>
	''' Renumbers a row and its later siblings after a change, continuing from the nearest earlier
	''' sibling's number.
	''' </summary>
	Private Sub createIndexForchangedRows(ByVal dontChangeChildIndex As Byte, ByRef msfGrid As AxwingridCAERPV1.Axwingrid, ByVal Rownum As Integer, Optional ByVal tempIndex As String = "")
		On Error GoTo Errhand
        Dim strTmp As String
        Dim dotCountCurIndex As Integer
        Dim j As Integer
        Dim lngTmp As Integer
        Dim dotCountForNode As Integer

        If Trim(tempIndex) = "" Then
            tempIndex = msfGrid.TextMatrix(Rownum, 11)
        End If
        ' The index must contain a dot, otherwise Mid receives a negative length and the error is
        ' only logged.
        strTmp = Mid(tempIndex, 1, InStrRev(tempIndex, ".") - 1)
        dotCountCurIndex = Len(tempIndex) - Len(Replace(tempIndex, ".", ""))

        ' The scan walks upward for the nearest row at the same depth with the same parent prefix,
        ' and stops at a shallower row. For example, row "3.4.7" with an earlier sibling "3.4.2"
        ' gives lngTmp 2, so the changed row becomes "3.4.3".
        For j = Rownum - 1 To 8 Step -1
            dotCountForNode = Len(msfGrid.TextMatrix(j, 11)) - Len(Replace(msfGrid.TextMatrix(j, 11), ".", ""))
            If dotCountCurIndex = dotCountForNode Then
                If InStr(1, msfGrid.TextMatrix(j, 11), strTmp & ".", CompareMethod.Text) = 1 Then
                    lngTmp = CShort(Mid(msfGrid.TextMatrix(j, 11), InStrRev(msfGrid.TextMatrix(j, 11), ".") + 1))
                    Exit For
                End If
            ElseIf dotCountForNode < dotCountCurIndex Then
                Exit For
            End If
        Next

        ' Passing the row's own depth makes its first row a sibling. Setting exitIfIndexNotMatch
        ' stops renumbering at the first row outside parent strTmp.
        rebuildIndexforTB(strTmp, dotCountCurIndex, dontChangeChildIndex, msfGrid, Rownum, True, lngTmp)


		Exit Sub
Errhand: 
        msglog(Err.Description & Space(10) & "createIndexForchangedRows", False, True)
	End Sub
	''' <summary>
	''' Each value sits in template row 0, one column to the right of its header label. The function
	''' always returns an empty string.
	''' </summary>
	Private Function processTemplateExtradetails(ByRef msfgtemp_late As AxwingridCAERPV1.Axwingrid) As String
		Dim tmpString_temp As String
		processTemplateExtradetails = ""
		On Error GoTo Errhand
		' The Batch History value is copied into frmmain.msfg1 at row 5, column 10, and the TB
		' Setting value is applied to MsfgInter(0) through OverrideCurFileSettings.
		tmpString_temp = msfgtemp_late.TextMatrix(0, getcolnum("Batch History", msfgtemp_late, 0, "", False) + 1)
		frmmain.msfg1.TextMatrix(5, 10) = tmpString_temp
		tmpString_temp = msfgtemp_late.TextMatrix(0, getcolnum("TB Setting", msfgtemp_late, 0, "", False) + 1)
		OverrideCurFileSettings(frmmain.MsfgInter(0), tmpString_temp, 1, 0)
		Exit Function
Errhand: 
        msglog(Err.Description & Space(10) & "processTemplateExtradetails", False, True)
	End Function
	
	Private Sub removeResNums()
		On Error GoTo Errhand
        Dim i As Integer
        For i = 8 To MSFgTrialBal.Rows - 1
            ' Tags in column 21 take the form "#NAME$VALUE|". This rebuilds the row's own
            ' RESNUMBER tag from its current value and removes it, leaving the other tags
            ' untouched.
            MSFgTrialBal.TextMatrix(i, 21) = Replace(MSFgTrialBal.TextMatrix(i, 21), "#RESNUMBER$" & getArgColVal("RESNUMBER", MSFgTrialBal.TextMatrix(i, 21)) & "|", "")
        Next
        Exit Sub
Errhand: 
        msglog(Err.Description & Space(10) & "removeResNums", False, True)
	End Sub
End Class
