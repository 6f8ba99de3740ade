' Moves one grid column into and out of a row's input/output conversion rule, and selects blocks
' of rows that share a key. mnuinputconv_click and mnuconoutput_click are near inverses on the row
' and column held in oldrwsel and oldcolsel, editing the delimited lists in columns 11, 12, 13,
' 15, 20 and 22. The input conversion takes the column's entry out of the comma list in 12 and the
' backslash list in 13, then writes it into rule column 20 as "#dest&inout". The output conversion
' splits that back out. Both mark the data as edited, reformat the row through formatgrid and log
' any error through msglog.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports System.Linq
Imports ADODB

Partial Module modFunction
	
	
	Public Sub mnuinputconv_click(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef windowname As String)
		
		On Error GoTo 10
		
		Dim RC As Integer
		Dim RR As Integer
		Dim oldon As String = ""
		Dim newon As String = ""
		Dim pos As Byte
		Dim Totpart As Integer
		
		Dim incolno, incolnoNum As String
		Dim newon1 As String = ""
		
		' The row and column come from the globals oldrwsel and oldcolsel, not from msfg1's
		' current cursor.
		RC = oldcolsel
		RR = oldrwsel
		setflags_forfile_edit(False)
		dataentered = True
		
		''input
		Dim newOn2 As String = ""
		Dim newoninput As String = msfg1.TextMatrix(RR, 12) & ","
		Totpart = 0
		' A comma is appended so every entry, including the last, ends in one, and the loop strips
		' one entry per pass. Entries failing the "NOTEQUAL" check are dropped. Example: column 12
		' holding "3,5,7" with the 5 dropped gives "3,7".
		Do While InStr(1, newoninput, ",") > 0
			
			' pos latches at 1 on the first dropped entry, so Totpart is that entry's 1-based
			' position (2 for "3,5,7" dropping 5), or the total count when nothing is dropped.
			If pos = 0 Then
				Totpart = Totpart + 1
			End If
			
			If check_condition_cdbl(RC, Mid(newoninput, 1, InStr(1, newoninput, ",") - 1), "NOTEQUAL") = True Then
				newOn2 = newOn2 & Mid(newoninput, 1, InStr(1, newoninput, ","))
			Else
				pos = 1
			End If
			
			newoninput = Mid(newoninput, InStr(1, newoninput, ",") + 1)
		Loop 
		If newOn2 <> "" Then
			newOn2 = Mid(newOn2, 1, InStrRev(newOn2, ",") - 1)
		Else
			newOn2 = "-"
		End If
		msfg1.TextMatrix(RR, 12) = newOn2
		
		'''dest
		
		oldon = Trim(msfg1.TextMatrix(RR, 13)) & "\"
		pos = 0
		' The segment of column 13 at the same position as the dropped entry is taken out as
		' incolno. Example: "a\b\c" with Totpart 2 gives incolno "b" and leaves "a\c".
		Do While InStr(1, oldon, "\") > 0
			
			pos = pos + 1
			If pos = Totpart Then
				incolno = Mid(oldon, 1, InStr(1, oldon, "\") - 1)
			Else
				newon = newon & Mid(oldon, 1, InStr(1, oldon, "\"))
			End If
			
			oldon = Mid(oldon, InStr(1, oldon, "\") + 1)
		Loop 
		If newon <> "" Then
			newon = Mid(newon, 1, InStrRev(newon, "\") - 1)
		Else
			newon = "-"
		End If
		msfg1.TextMatrix(RR, 13) = newon
		
		
		''''''In-Out
		If Trim(msfg1.TextMatrix(RR, 22)) = "" Or Trim(msfg1.TextMatrix(RR, 22)) = "-" Then
			incolnoNum = ""
		Else
			incolnoNum = Trim(msfg1.TextMatrix(RR, 22))
		End If
		msfg1.TextMatrix(RR, 22) = "-"
		' The old column 22 text is always carried after "&", even when empty, so the output
		' conversion can find the split point.
		incolnoNum = "&" & incolnoNum
		
		
		newon = ""
		newon1 = ""
		If Trim(msfg1.TextMatrix(RR, 20)) = "" Or Trim(msfg1.TextMatrix(RR, 20)) = "-" Then
			msfg1.TextMatrix(RR, 20) = "#" & incolno & incolnoNum
		Else
			Dim Rule As String = msfg1.TextMatrix(RR, 20)
			
			' Anything from "±" onward is held aside in PRule and re-appended unchanged after the
			' new "#" part.
			Dim Ptr As Integer = InStr(Rule, "±")
			Dim PRule As String
			If Ptr = 0 Then
				Ptr = Len(Rule)
				PRule = ""
			Else
				PRule = Mid(Rule, Ptr)
				Rule = Mid(Rule, 1, (Ptr - 1))
			End If
			
			' Text after "|" is moved into column 22 below, so only the part before "|" stays in
			' front of "#".
			If InStr(1, Rule, "|") > 0 Then
				newon1 = Mid(Rule, InStr(1, Rule, "|") + 1)
				newon = Mid(Rule, 1, InStr(1, Rule, "|") - 1)
			Else
				newon = Rule
			End If
			
			' Example: rule "X|Y±P" with incolno "b" and column 22 "Z" becomes "X#b&Z±P", and
			' column 22 becomes "Y".
			msfg1.TextMatrix(RR, 20) = newon & "#" & incolno & incolnoNum & PRule
		End If
		If newon1 <> "" Then
			msfg1.TextMatrix(RR, 22) = newon1
		End If
		
		
		'''''hierarchy
		If Trim(msfg1.TextMatrix(RR, 11)) = "" Or Trim(msfg1.TextMatrix(RR, 11)) = "-" Then
			' Columns 11 and 15 grow in step, one entry each per conversion, so their entries stay
			' aligned by index for mnuconoutput_click.
			msfg1.TextMatrix(RR, 11) = RC
		Else
			msfg1.TextMatrix(RR, 11) = msfg1.TextMatrix(RR,11) & "," & RC
		End If
		
		
		
		'''''halfmask
		If Trim(msfg1.TextMatrix(RR, 15)) = "" Or Trim(msfg1.TextMatrix(RR, 15)) = "-" Then
			msfg1.TextMatrix(RR, 15) = "N"
		Else
			msfg1.TextMatrix(RR, 15) = msfg1.TextMatrix(RR,15) & "," & "N"
		End If
		' The grid is hidden while formatgrid reformats the row and shown again afterwards.
		msfg1.Visible = False
		
		
		formatgrid(msfg1, RR, windowname, -1)
		msfg1.Visible = True

		
		exit sub
10:      msglog(Err.Description & VB.Space(10) & "mnuinputconv_click", False, True)
	End Sub
	
	
	
	Public Sub mnuconoutput_click(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef windowname As String)
		On Error GoTo 10
		
		Dim RR As Integer
		Dim RC As Integer
		Dim Rule As String
		RR = oldrwsel
		dataentered = True
		setflags_forfile_edit(False)
		
		RC = oldcolsel
		
		''' hierarchy
		Dim hierarchy As String = Trim(msfg1.TextMatrix(RR, 11))
		' The row is left untouched when column 11 has no entry equal to RC.
		If InStr(1, "," & hierarchy & ",", "," & CStr(RC) & ",") = 0 Then
			exit sub
		End If
		
		Dim Loc_strArr(,) As String
		Loc_strArr = form_SepCutArgArr("Sepcut",",","[", "]")
		
		Dim hierarchyarr() As String = Strings.Split(hierarchy, ",",-1, CompareMethod.Binary)
		
		Dim hier_up As Integer
		
		If hierarchy = "" Then
			hier_up = -1
		Else
			hier_up = UBound(hierarchyarr)
		End If
		
		
		
		hierarchy = msfg1.TextMatrix(RR, 15)
		Dim hier_up_str() As String = str_cut(Loc_strArr, hierarchy, -1)
		
		
		
		Dim loc As Integer
		Dim RuleDest,RuleLOF As String
		
		' Matching entries are marked "-" at the same index in both arrays, which relies on
		' columns 11 and 15 being aligned.
		For loc = 0 To hier_up
			If RC = CDbl(hierarchyarr(loc)) Then
				hierarchyarr(loc) = "-"
				hier_up_str(loc) = "-"
			End If
		Next 
		
		'''''hierarchy      11
		
		RuleLOF = Strings.Join(hierarchyarr, ",")
		' Only one marker pattern is removed per column. Example: "4,-,9" gives "4,9" and "4,-"
		' gives "4", but a lone "-" stays as it is.
		If InStr(1, RuleLOF, "-,") > 0 Then
			RuleLOF = Replace(RuleLOF, "-,", "")
		ElseIf InStr(1, RuleLOF, ",-") > 0 Then 
			RuleLOF = Replace(RuleLOF, ",-", "")
		End If
		msfg1.TextMatrix(RR, 11) = RuleLOF
		
		'''halfmask  15
		RuleDest = Strings.Join(hier_up_str, ",")
		If InStr(1, RuleDest, "-,") > 0 Then
			RuleDest = Replace(RuleDest, "-,", "")
		ElseIf InStr(1, RuleDest, ",-") > 0 Then 
			RuleDest = Replace(RuleDest, ",-", "")
		End If
		msfg1.TextMatrix(RR, 15) = RuleDest
		
		Rule = Trim(msfg1.TextMatrix(RR, 20)) ''''split on condition
		
		' The "±" suffix is kept in Rule and re-appended after the rebuilt prefix.
		If InStr(Rule, "±") > 0 Then
			hierarchy = Mid(Rule, 1, (InStr(Rule, "±") - 1))
			Rule = Mid(Rule, InStr(Rule, "±")) 'added to carry priorities
		Else
			hierarchy = Rule
			Rule = ""
		End If
		
		
		RuleDest = "" 'Output
		Dim RuleLOFIn As String = "" 'input
		
		If (hierarchy <> "" And hierarchy <> "-") Then
			' Example: "X#b&Z" gives the destination "b", the in-out value "Z" and the prefix "X".
			' Without "&", everything after "#" is the destination.
			If InStr(1, hierarchy, "#") > 0 Then 'contains inout
				
				If InStr(1, hierarchy, "&") > 0 Then
					RuleDest = Mid(hierarchy, InStr(1, hierarchy, "#") + 1, InStr(1, hierarchy, "&") - (InStr(1, hierarchy, "#") + 1)) 'contains both input and output ports
					RuleLOFIn = Mid(hierarchy, InStr(1, hierarchy, "&") + 1)
					hierarchy = Mid(hierarchy, 1, InStr(1, hierarchy, "#") - 1)
				Else
					RuleDest = Mid(hierarchy, InStr(1, hierarchy, "#") + 1)
					hierarchy = Mid(hierarchy, 1, InStr(1, hierarchy, "#") - 1)
				End If
				
			End If
		Else
			hierarchy = "-"
		End If
		
		
		Dim Remainprort As String = ""
		' Existing column 22 text goes back behind "|". With the example above, column 20 is
		' rebuilt as "X|Y±P" and column 22 as "Z".
		If (Trim(msfg1.TextMatrix(RR, 22)) <> "" And Trim(msfg1.TextMatrix(RR, 22)) <> "-") Then 'contains inout
			Remainprort = "|" & msfg1.TextMatrix(RR, 22)
		End If
		
		If Trim(RuleLOFIn) = "" Then
			RuleLOFIn = "-"
		End If
		
		msfg1.TextMatrix(RR, 22) = RuleLOFIn
		
		hierarchy = hierarchy & Remainprort & Rule ''''merger into  20 sep with sepchar
		If Trim(hierarchy) <> "" Then
			msfg1.TextMatrix(RR, 20) = hierarchy
		Else
			msfg1.TextMatrix(RR, 20) = "-"
		End If
		
		'''hierarchy 12 ''''add exluded col
		If Trim(msfg1.TextMatrix(RR, 12)) = "" Or Trim(msfg1.TextMatrix(RR, 12)) = "-" Then
			msfg1.TextMatrix(RR, 12) = RC
		Else
			msfg1.TextMatrix(RR, 12) = msfg1.TextMatrix(RR,12) & "," & RC
		End If
		
		
		'''destination 13  split RuleDest add with hierarchssssssss
		If Trim(msfg1.TextMatrix(RR, 13)) = "" Or Trim(msfg1.TextMatrix(RR, 13)) = "-" Then
			If RuleDest = "" Then
				msfg1.TextMatrix(RR, 13) = "-"
			Else
				msfg1.TextMatrix(RR, 13) = RuleDest
			End If
		Else
			' The restored destination is appended at the end of column 13, not at its former
			' position.
			msfg1.TextMatrix(RR, 13) = msfg1.TextMatrix(RR,13) & "\" & RuleDest
		End If
		
		
		' Redraw is suspended during the reformat and the formula pass, then set back to its prior
		' value.
		Dim Temp_redraw As Boolean = msfg1.Redraw
		msfg1.Redraw = false
		
		formatgrid(msfg1, RR, windowname, -1)
		' Processformula_calledproc names this caller only for the duration of the processformula
		' call and is cleared afterwards.
		Processformula_calledproc = "mnuconoutput_click" ''''hfg1994
		processformula(msfg1,20,False,False,False,False,False,False,"",0)
		Processformula_calledproc = ""
		msfg1.Redraw = Temp_redraw
		exit sub
10:     msglog(Err.Description & VB.Space(10) & "mnuconoutput_click",False,True)
	End Sub
	
	
	Public Sub source_all_rowsandcols_selection(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef row As Integer)
		
		On Error GoTo 10
		
		
		Dim loc As Integer
		Dim i As Integer
		Dim rowvalue As String = ""
		Dim temp_gridfocus As Boolean = gridfocus
		msfg1.Row = row
				
		' The key is the column 19 text after its first "\". With no "\", InStr returns 0 and the
		' whole text is used.
		rowvalue = MID(msfg1.TextMatrix(msfg1.Row,19),inStr(1,msfg1.TextMatrix(msfg1.Row,19),"\")+1)
		' Only consecutive following rows with the same key are counted, so the selection stops at
		' the first row with a different key.
		For i=msfg1.Row+1 to msfg1.Rows-1
			if MID(msfg1.TextMatrix(i,19),inStr(1,msfg1.TextMatrix(i,19),"\")+1)=rowvalue then
				loc=loc+1
			else
				EXIT FOR
			end if
		Next

		' gridfocus is forced True while the selection is set and restored on both the normal and
		' the error path.
		gridfocus = True
		msfg1.Col = 0
		msfg1.ColSel = msfg1.Cols - 1
		msfg1.RowSel = msfg1.Row + loc ''''hfg2464
		gridfocus = temp_gridfocus
		
		exit sub
10:     gridfocus = temp_gridfocus
		msglog(Err.Description & VB.Space(10) & "source_all_rowsandcols_selection",False,True)
	End Sub
	
	
	Private Sub CheckValidation_Subwindow(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
		On Error GoTo 10

		' The check runs through common_checkValidation_Subwindow with two empty string arguments,
		' and any error is logged under this name.
		common_checkValidation_Subwindow(msfg1,"","")
		exit sub
10:         msglog(Err.Description & VB.Space(10) & "CheckValidation_Subwindow",False,True)
	End Sub
	
End Module
