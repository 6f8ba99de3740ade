' Keeps a registration details file and data-entry grid rows in step with the rest of the program.
' It rewrites named entries in an encoded RegDetails.txt. It checks or clears a row's input
' columns, deletes a selected range of rows and then renumbers and recalculates, and re-evaluates
' per-row formulas that can change a column's data type and clear cells whose new type starts with
' "W0". Several routines share module-level state (rowsel, colsel, frow,
' Processformula_calledproc), setting it before calling processformula or get_result_from_formula
' and clearing or restoring it afterwards. The remaining functions hand their arguments straight
' to CommonObj, and every routine logs errors through msglog with its own name instead of raising
' them.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Data.SqlClient

Partial Module modFunction3
	'Purpose  : To update the details of registration in RegDetails.txt
	Public Sub UpdateRegistration_DetailsToFile()
		On Error GoTo LabelErrHandler
		Dim FileName As String
		Dim strcontent As String
		Dim tmpContent As String
		Dim val As String
		' When BigFirmLic is positive the routine returns at once and the file is neither read nor
		' written.
		If BigFirmLic > 0 Then Exit Sub
		FileName = curdir1 & "\update\RegDetails.txt"
		
		' The content is decoded with AsciiEncrypt mode 1 after reading and encoded with mode 0
		' before writing, so every Add_OR_Remove_Arg call in between works on the decoded text.
		strcontent = readcontentfromfile(FileName)
		
		tmpContent = strcontent
		strcontent = AsciiEncrypt(tmpContent, 1, "UpdateRegistration_DetailsToFile_1")
		val = CommonObj.get_ServerLicCount_InDll()
		' Each call returns the whole updated text, which replaces strcontent, so the entries are
		' applied one after another; if any getter raises an error, control jumps to the handler
		' and the file is not written.
		strcontent = Add_OR_Remove_Arg("TotalLic_cnt", val, strcontent, False)
		' IsRegd stores the opposite of UnRegister as the text "True" or "False".
		val = CStr(IIf(UnRegister, "False", "True"))
		strcontent = Add_OR_Remove_Arg("IsRegd", val, strcontent, False)
		
		val = CStr(getRegisteredAstYr("", False))
		strcontent = Add_OR_Remove_Arg("RegAY", val, strcontent, False)
		
		val = return_CompKey("", "", "", 0, "", "", 0, "")
		strcontent = Add_OR_Remove_Arg("cmpkey", val, strcontent, False)
		
		strcontent = Add_OR_Remove_Arg("Def_AY", "2024-2025", strcontent, False)
		val = modFunction4.RetHD_SlNo(1, 0, "")
		strcontent = Add_OR_Remove_Arg("Hdkey", val, strcontent, False)
		strcontent = Add_OR_Remove_Arg("Datapath", data_folder_path, strcontent, False)
		val = ReadDP_ID()
		strcontent = Add_OR_Remove_Arg("Datapath_Id", val, strcontent, False)
		
		
		Call WriteContentToFile(FileName, AsciiEncrypt(strcontent, 0, "UpdateRegistration_DetailsToFile_2"))
		Exit Sub
LabelErrHandler: 
		' Reached on any error, so WriteContentToFile never runs and the file keeps its previous
		' content.
		Call msglog(Err.Description & Space(TokenStatistics) & "UpdateRegistration_DetailsToFile", False, True)
	End Sub
	' ************************************************************************
	' Purpose: To find whether all the columns of the row are empty or not
	' ************************************************************************
	Function ipcol_empty(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByRef row As Integer = 0, Optional ByVal make_empty As Boolean = False, Optional ByVal fromyrchng As Boolean = False) As Boolean
		'OUTPUT : BOOLEAN FALSE IF ANY VALUE PRESENT IN THE ROW...
		'        TRUE IF ALL THE COLUMNS ARE EMPTY
		On Error GoTo LabelErrHandler
		Dim i As Integer
		Dim clnS As String
		Dim sub_ipclnS() As String
		Dim ub As Integer
		' Starts as True, so a row whose column list is blank or "-" counts as empty, and so does
		' a row where make_empty clears every listed cell.
		ipcol_empty = True
		' This cell holds a comma-separated list of column numbers; for example, "3,5" makes the
		' loop inspect only columns 3 and 5 of the row.
		clnS = msfg1.TextMatrix(row, TokenRestrictedSids)
		If (clnS <> "") And (clnS <> "-") Then
			sub_ipclnS = Split(clnS, ",")
			If clnS = "" Then
				ub = -1
			Else
				ub = UBound(sub_ipclnS)
			End If
			For i = LBound(sub_ipclnS) To ub
				' With make_empty each listed cell is blanked and nothing is tested, so the result
				' stays True.
				If make_empty = True Then
					msfg1.TextMatrix(row, CInt(Val(sub_ipclnS(i)))) = ""
				Else
					If fromyrchng = False Then
						' Returns False at the first listed cell with non-blank text; Trim makes a
						' cell holding only spaces count as empty.
						If Trim(msfg1.TextMatrix(row, CInt(Val(sub_ipclnS(i))))) <> "" Then
							ipcol_empty = False
							Exit Function
						End If
					Else
						' When called for a year change, the value is read through clintreturn
						' instead of straight from the grid text.
						If Trim(clintreturn(CInt(Val(sub_ipclnS(i))), row, msfg1, "")) <> "" Then
							ipcol_empty = False
							Exit Function
						End If
					End If
				End If
			Next 
		End If
		Exit Function
LabelErrHandler: 
		' Every path that sets False exits at once, so after an error the function returns True.
		Call msglog(Err.Description & Space(TokenStatistics) & "ipcol_empty", False, True)
		Exit Function
	End Function
	
	
	
	Sub MultiplerwDelete(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
		Dim firstrow As Integer
		Dim lastrow As Integer
		Dim slno As Integer
		Dim rowselh As Boolean
        Dim RwDeleted As Boolean
		On Error GoTo LabelErrHandler
		'----------------------
		If msfg1.Row > msfg1.RowSel Then
			firstrow = msfg1.RowSel
			lastrow = msfg1.Row
		Else
			firstrow = msfg1.Row
			lastrow = msfg1.RowSel
		End If
		
		' The range is walked from the bottom row upward, and rowsel is set to each row so the
		' called helpers see the row being processed.
		For slno = lastrow To firstrow Step -1
			rowsel = slno
			' Hidden rows (height 0) are skipped.
			If msfg1.RowHeight(slno) > 0 Then
				'6-12-2007 toprevent Blank row deletion before Deleting Highlighted Rows
				
				If msfg1.TextMatrix(rowsel, 9) = "0" Then
					
					' A row is acted on only when column 9 is "0" and the next row has the same
					' column 14 value and also "0" in column 9.
					If msfg1.TextMatrix(rowsel, 14) = msfg1.TextMatrix(rowsel + 1, 14) And msfg1.TextMatrix(rowsel + 1, 9) = "0" Then
                        ' If the check returns False, the row is left untouched and RwDeleted is
                        ' set, which makes the routine show a blocking message after the loop.
                        If CheckDelCopyRCMenuEnabled(msfg1, rowsel, True) = True Then
                            If Trim(msfg1.TextMatrix(rowsel, 9)) = "0" Then
                                ' Only the first entry of column 11 is used, so "3,4" gives column 3 and
                                ' "12,4" gives column 12.
                                colsel = CShort(Split(Trim(msfg1.TextMatrix(rowsel, 11)), ",")(0))
                                ' setflags_forfile_edit(False) runs before the row's input cell is
                                ' cleared.
                                setflags_forfile_edit(False)
                                msfg1.TextMatrix(rowsel, colsel) = ""
                                ' rowselh latches True once: it needs an "F" in column 19 (any
                                ' case), a cleared column 3, and a next row with "0" in column 9;
                                ' it triggers gen_SlNo after the loop.
                                If rowselh = False Then
                                    If InStr(1, UCase(msfg1.TextMatrix(rowsel, 19)), "F") > 0 And colsel = 3 And Trim(msfg1.TextMatrix(rowsel, colsel)) = "" And Trim(msfg1.TextMatrix(rowsel + 1, 9)) = "0" Then
                                        rowselh = True
                                    End If
                                End If
                                ' removeblankrow runs once for each row whose cell was cleared.
                                removeblankrow(msfg1, True, False, 0, True)
                            End If
                        Else
                            RwDeleted = True
                        End If
					End If
				End If
			End If
		Next slno
		' After the loop, rowsel is reset to the grid's current row, rows are renumbered from
		' firstrow, and processformula runs with Processformula_calledproc naming this routine
		' only for that call.
		rowsel = msfg1.Row
		renumber_flex_rows(msfg1, firstrow, False)
		Processformula_calledproc = "MultiplerwDelete"
		Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
		Processformula_calledproc = ""
		
		' Only the FRMFBT form, and only outside a child window, gets its empty-row heights reset.
		If UCase(msfg1.FindForm.Name) = "FRMFBT" And inchildwindow = False Then
			Call SetRowheightofEmptyRowInGrid(msfg1)
		End If
		
		If rowselh Then
			Call gen_SlNo(msfg1, msfg1.TextMatrix(rowsel, TokenSessionReference), 1)
		End If
		
		'11-11-2012
		If RwDeleted Then
            ' Message "2014" gets one of two argument strings: if GetGSTColnum finds a "Delete"
            ' column (a result other than -1), the pair is 'Delete'|'Yes', otherwise it is
            ' 'Action'|'Delete'/ 'Reject'.
            Call delete_blockmsg(msfg1, "2014", "ColName|ColVal", If(GetGSTColnum(msfg1, Trim(msfg1.TextMatrix(rowsel, TokenSessionReference)), "Delete", -1, -1) <> -1, "'Delete'|'Yes'", "'Action'|'Delete'/ 'Reject'"))
		End If
		Exit Sub
LabelErrHandler: 
		Call msglog(Err.Description & Space(TokenStatistics) & "MultiplerwDelete", False, True)
	End Sub
	' *************************************************************************************************************************************
	' PURPOSE: To check whether mulitple rows selected belongs to same category (both the rows selected as b/g-b/b or i/i or r/r) or not
	' *************************************************************************************************************************************
	Function chksamecategoryrowsselected(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal srw As Integer, ByVal erw As Integer) As Boolean
		On Error GoTo LabelErrHandler
		' True only when both rows have "0" in column 9 and equal values in the
		' TokenSessionReference column; if either row has another value in column 9 the result is
		' False, and an error also gives False.
		chksamecategoryrowsselected = False
        If msfg1.TextMatrix(srw, 9) = "0" And msfg1.TextMatrix(erw, 9) = "0" Then
            If msfg1.TextMatrix(srw, TokenSessionReference) = msfg1.TextMatrix(erw, TokenSessionReference) Then
                chksamecategoryrowsselected = True
            End If
		End If
		Exit Function
LabelErrHandler: 
		chksamecategoryrowsselected = False
		Call msglog(Err.Description & Space(TokenStatistics) & "chksamecategoryrowsselected", False, True)
		Exit Function
	End Function
	Sub Inpvaldn_basedonFormula(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, Optional ByVal avoidprocessformula As Boolean = False, Optional ByVal avoidformatcell As Boolean = False, Optional ByVal AvoidMsg As Boolean = False, Optional ByVal colnumtogetdtype As Integer = -1, Optional ByRef returndtype As String = "")
		On Error GoTo LabelErrHandler
		'Changed on 22 nov 2018 to allow other formulae which will chnage dtype value and which needs to be replaced
		
		'OUTPUT : nill
		Dim ignstr As String
		Dim strsplit As String
		Dim mainsplit() As String
		Dim mainslp As Integer
		Dim sbsplit() As String
		Dim IGRTNARR() As String
		Dim chk_dtype As Integer
		Dim fml_sbslp As Integer
		Dim fml_mainslp As Integer
		Dim fmlarr(,) As String
		Dim modifyDataType As Boolean
		Dim i As Integer
		Dim ColumnNos As String
		Dim formula As String
		Dim DataTypes As String
		Dim Formula_Series As String
		Dim NewDataType As String
		Dim Cut_off_Arg() As String
		Dim replaceOdlArg As Boolean
		Dim IG_msg_retstr As String
        Dim fmlSerNo() As String
        Dim fml_serslp As Integer
        Dim oldrow As Integer
        Dim IG_JoinofArgVal, IG_JoinOfIgdict As String
		
		IG_JoinofArgVal = ""
		IG_JoinOfIgdict = ""
		DataTypes = ""
		IG_msg_retstr = ""
		
		' Column 28 holds the row's formula text, which is processed only when it contains
		' "%%IG%%" and a section enclosed in `D` markers.
		ignstr = msfg1.TextMatrix(rw, 28)
		If InStr(1, ignstr, "%%IG%%", CompareMethod.Text) > 0 Then
			If InStr(1, ignstr, "`D`", CompareMethod.Text) > 0 Then
				strsplit = Mid(ignstr, InStr(1, ignstr, "`D`", CompareMethod.Text) + Len("`D`"))
				strsplit = Mid(strsplit, 1, InStr(1, strsplit, "`D`", CompareMethod.Text) - 1)
				' The section between the first two `D` markers is split on `E` into entries, and
				' each entry is split on `C` into a column number, a series text and a formula;
				' "7`C`S1`C`f" gives column 7, series S1 and formula f.
				mainsplit = Split(strsplit, "`E`")
                If strsplit = "" Then
                    mainslp = -1
                Else
                    mainslp = UBound(mainsplit)
                End If
				strsplit = ""
				' Column 11 lists the row's input columns, and column 15 holds their data types in
				' the same order; str_cut splits column 15 using the "," "[" "]" separators, so
				' Cut_off_Arg(i) is the type of column sbsplit(i).
				If (Trim(msfg1.TextMatrix(rw, 11)) <> "") And (Trim(msfg1.TextMatrix(rw, 11)) <> "-") Then
					sbsplit = Split(msfg1.TextMatrix(rw, 11), ",")  'AccDno
                    If msfg1.TextMatrix(rw, 11) = "" Then
                        fml_sbslp = -1
                    Else
                        fml_sbslp = UBound(sbsplit)
                    End If
					fmlarr = form_SepCutArgArr("SepCut", ",", "[", "]")
					
					Cut_off_Arg = str_cut(fmlarr, msfg1.TextMatrix(rw, 15), -1)
					
                    For fml_mainslp = LBound(mainsplit) To mainslp
                        If Trim(mainsplit(fml_mainslp)) <> "" Then
                            fmlSerNo = Split(mainsplit(fml_mainslp), "`C`")
                            If mainsplit(fml_mainslp) = "" Then
                                fml_serslp = -1
                            Else
                                fml_serslp = UBound(fmlSerNo)
                            End If
                            ColumnNos = fmlSerNo(0)
                            Formula_Series = fmlSerNo(1)
                            formula = fmlSerNo(2)
                            ' frow is set to rw only while the formula is evaluated and then put
                            ' back.
                            oldrow = frow
                            frow = rw

                            'CONVERTS I.G.FORMULA TO RESULT USING I.G.FORMULA AND CHANGES FORMULA DEPENDING ON RESULT DATATYPE
                            NewDataType = Trim(get_result_from_formula(msfg1, formula))
                            frow = oldrow
                            If NewDataType <> "" Then
                                For i = 0 To fml_sbslp
                                    ' Columns are matched by numeric value, so " 7" in column 11
                                    ' matches column number 7.
                                    If Val(sbsplit(i)) = CDbl(ColumnNos) Then
                                        ' Only a change is recorded: the column, the new type and
                                        ' the series are appended to three comma lists kept in
                                        ' step, and Exit For stops at the first matching column.
                                        If Trim(Cut_off_Arg(i)) <> NewDataType Then
                                            Cut_off_Arg(i) = NewDataType
                                            IG_JoinOfIgdict = IG_JoinOfIgdict & sbsplit(i) & ","
                                            DataTypes = DataTypes & Cut_off_Arg(i) & ","
                                            IG_msg_retstr = IG_msg_retstr & Formula_Series & ","

                                            If avoidformatcell = False Then
                                                msfg1.Row = rw
                                                FormatSingleCell(msfg1, NewDataType, CShort(ColumnNos), rw, -1)
                                            End If
                                            replaceOdlArg = True
                                            ' returndtype is filled for the requested column
                                            ' whether or not its type changed, but only when the
                                            ' formula gave a non-blank result.
                                            If colnumtogetdtype = CDbl(ColumnNos) Then returndtype = NewDataType
                                            Exit For
                                        Else
                                            If colnumtogetdtype = CDbl(ColumnNos) Then returndtype = NewDataType
                                        End If
                                    End If
                                Next
                            End If
                            ColumnNos = ""
                            formula = ""
                            Formula_Series = ""
                            fmlSerNo = Nothing
                        End If
                    Next fml_mainslp
                    sbsplit = Nothing
                    ' Column 15 is rebuilt from the full Cut_off_Arg, changed and unchanged
                    ' entries alike, joined with commas with the trailing comma removed; types N,
                    ' W0, D become "N,W0,D".
                    If replaceOdlArg Then
                        For i = LBound(Cut_off_Arg) To UBound(Cut_off_Arg)
                            IG_JoinofArgVal = IG_JoinofArgVal & Cut_off_Arg(i) & ","
                        Next i
                        If Trim(IG_JoinofArgVal) <> "" Then
                            If Mid(IG_JoinofArgVal, Len(IG_JoinofArgVal)) = "," Then IG_JoinofArgVal = Mid(IG_JoinofArgVal, 1, Len(IG_JoinofArgVal) - 1)
                            msfg1.TextMatrix(rw, 15) = IG_JoinofArgVal
                        End If

                        If Trim(IG_JoinOfIgdict) <> "" Then
                            If Mid(IG_JoinOfIgdict, Len(IG_JoinOfIgdict)) = "," Then IG_JoinOfIgdict = Mid(IG_JoinOfIgdict, 1, Len(IG_JoinOfIgdict) - 1)
                            sbsplit = Split(IG_JoinOfIgdict, ",")
                            If IG_JoinOfIgdict = "" Then
                                fml_sbslp = -1
                            Else
                                fml_sbslp = UBound(sbsplit)
                            End If
                            ' The three lists were appended together, so after their trailing
                            ' commas are dropped they split into arrays of equal length that index
                            ' in step.
                            DataTypes = Mid(DataTypes, 1, Len(DataTypes) - 1)
                            fmlSerNo = Split(DataTypes, ",")
                            If DataTypes = "" Then
                                fml_serslp = -1
                            Else
                                fml_serslp = UBound(fmlSerNo)
                            End If
                            IG_msg_retstr = Mid(IG_msg_retstr, 1, Len(IG_msg_retstr) - 1)
                            IGRTNARR = Split(IG_msg_retstr, ",")
                            If IG_msg_retstr = "" Then
                                chk_dtype = -1
                            Else
                                chk_dtype = UBound(IGRTNARR)
                            End If
                            For i = LBound(sbsplit) To fml_sbslp
                                ' For each changed column whose new type starts with "W0", a
                                ' non-blank cell is cleared; the series text is shown as a message
                                ' only when importall and ExeRunningInHiddenMode are 0 and
                                ' AvoidMsg is False.
                                If Mid(fmlSerNo(i), 1, 2) = "W0" Then
                                    If Trim(msfg1.TextMatrix(rw, sbsplit(i))) <> "" Then
                                        msfg1.TextMatrix(rw, sbsplit(i)) = ""
                                        modifyDataType = True
                                        If (importall = 0 And ExeRunningInHiddenMode = 0) And AvoidMsg = False Then
                                            If Trim(IGRTNARR(i)) <> "" Then MsgWelrezo(IGRTNARR(i), "", "", "")
                                        End If
                                    End If
                                End If
                            Next i
                            ' Recalculation runs only if a cell was actually cleared, and it uses
                            ' the shared rowsel rather than rw.
                            If modifyDataType Then
                                If avoidprocessformula = False Then
                                    'Processing Formula from avoiding select rows current being operated
                                    Processformula_calledproc = "Inpvaldn_basedonFormula"
                                    Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                                    Processformula_calledproc = ""
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Reached on the normal path whether or not any formula was processed, so the arrays are
        ' reset each time.
        sbsplit = Nothing
        Cut_off_Arg = Nothing
        fmlarr = Nothing
        fmlSerNo = Nothing
        mainsplit = Nothing
        IGRTNARR = Nothing
        Exit Sub
LabelErrHandler:
        Call msglog(Err.Description & Space(TokenStatistics) & "Inpvaldn_basedonFormula", False, True)
        Exit Sub
    End Sub
    ' To autofill when first time official id is saved for particular client
    Function ProfileDetails_Webservice(ByVal slNo As String, ByVal RequestID As String) As String
        On Error GoTo LabelErrHandler
        ' If the DLL call fails, the error is logged and the function returns Nothing.
        ProfileDetails_Webservice = CommonObj.ProfileDetails_Webservice_fromDll(slNo, RequestID)
        Exit Function
LabelErrHandler: 
        Call msglog(Err.Description & Space(TokenStatistics) & "ProfileDetails_Webservice", False, True)
        Exit Function
    End Function
    Public Sub SaveYourInfo(Optional ByRef strSlNum As String = "", Optional ByRef email As String = "")
        On Error GoTo LabelErrHandler
        ' Both arguments are passed ByRef, so any value the DLL call assigns to them reaches the
        ' caller.
        CommonObj.SaveYourInfo_fromDll(strSlNum, email)
        Exit Sub
LabelErrHandler:
        Call msglog(Err.Description & Space(TokenStatistics) & "SaveYourInfo", False, True)
        Exit Sub
    End Sub

    Public Sub ReadtdsInfo(Optional ByRef TdsSlNum As String = "", Optional ByRef GetTdsSlNum As Boolean = False)
        On Error GoTo LabelErrHandler
        ' Both arguments are passed ByRef, so any value the DLL call assigns to them reaches the
        ' caller; errors are only logged.
        CommonObj.ReadtdsInfo_fromDll(TdsSlNum, GetTdsSlNum)
        Exit Sub
LabelErrHandler:
        Call msglog(Err.Description & Space(TokenStatistics) & "ReadtdsInfo", False, True)
        Exit Sub
    End Sub

    Function autoprofile_show(ByVal fromrepreg As Byte) As Boolean
        On Error GoTo LabelErrHandler
        ' An error is logged and the function returns False.
        autoprofile_show = CommonObj.autoprofile_show_fromdll(fromrepreg)
        Exit Function
LabelErrHandler:
        Call msglog(Err.Description & Space(TokenStatistics) & "autoprofile_show", False, True)
        Exit Function
    End Function

End Module
