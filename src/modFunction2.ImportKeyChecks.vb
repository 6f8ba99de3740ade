Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Partial Module modFunction2
	
	''' <summary>
	''' Returns True only when every row with any non-blank cell has all key columns filled and, if
	''' DupChk is set, no two rows share the same key values. Key entries in primary_key are used
	''' directly as column indexes of import_data.
	''' </summary>
	Private Function Primarykey_check(ByRef import_data As Object, ByRef primary_key As String, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal DupChk As Boolean) As Boolean
		On Error GoTo ErrHandler
		Dim arr_pk() As String
		Dim i_pkcount As Integer
		Dim i_k As Integer
		Dim i_j As Integer
		Dim i_arrpk As Integer
		Dim b_res As Byte
		Dim sMsgKey As String
		Dim errMsg As String
		Primarykey_check = False
		arr_pk = Split(primary_key, ",")
		' Split of an empty string still yields one element, so -1 is needed to skip the key loops
		' entirely.
		If primary_key = "" Then
			i_pkcount = -1
		Else
			i_pkcount = UBound(arr_pk)
		End If
		For i_k = LBound(import_data, 1) To UBound(import_data, 1)
			For i_arrpk = LBound(arr_pk) To i_pkcount
				If import_data(i_k, arr_pk(i_arrpk)) = "" Then
					' A row whose cells are all blank is ignored, so trailing empty rows do not
					' fail the check.
					b_res = 0
					For i_j = LBound(import_data, 2) To UBound(import_data, 2)
						If Trim(import_data(i_k, i_j)) <> "" Then
							b_res = 1
							Exit For
						End If
					Next 
					If b_res = 1 Then
						' Message IDs are read from the settings text in cell (0, 27) of the grid;
						' a blank ID means the check fails with no message shown.
						sMsgKey = Trim(modFunction4.getSpaceColSpecialStringValues(msfg1.get_TextMatrix(0, 27), "PKNULL_MSGID", 0))
						If Trim(sMsgKey) <> "" Then MsgWelrezo(sMsgKey, "", "", "")
						Exit Function
					End If
				End If
			Next 
		Next 
		If DupChk Then
			'get Unique value import_data
			If UBound(import_data, 1) = 1 Then
				Primarykey_check = True
				Exit Function
			End If
			' Compares every pair of rows, so the cost grows with the square of the row count.
			For i_k = LBound(import_data, 1) To UBound(import_data, 1) - 1
				For i_j = i_k + 1 To UBound(import_data, 1)
					For i_arrpk = LBound(arr_pk) To i_pkcount
						If import_data(i_k, arr_pk(i_arrpk)) <> import_data(i_j, arr_pk(i_arrpk)) Then Exit For
						' Reaching the last key column means all key columns matched, which is a
						' duplicate.
						If i_arrpk = i_pkcount Then
							sMsgKey = Trim(modFunction4.getSpaceColSpecialStringValues(msfg1.get_TextMatrix(0, 27), "PKDUP_MSGID", 0))
							If Trim(sMsgKey) <> "" Then MsgWelrezo(sMsgKey, "", "", "")
							Exit Function
						End If
					Next 
				Next 
			Next 
		End If
		Primarykey_check = True
		Exit Function
' The result stays False after an error is logged.
ErrHandler: 
		errMsg = Err.Description & Space(10) & "primarykey_check"
		Call msglog(errMsg, False, True)
	End Function
	''-----------------------------------------------------------------------------
	''    Procedure: grdcol_arr (String function)
	''    Input    : Single array of input files as "oObj" and String as "ColNos"  which holds the Code Column Names
	''    ByRef    : None
	''    ByVal    : None
	''    Output   : String
	''    Called by:
	''    Calls    : None
	''    Example  :
	''                   modFunction2.grdcol_arr(msfg2,"COLUMN0,COLUMN6")
	''                   returns 1,6
	''                   "where  COLUMN0 find ColpriNumber
	''                   which is the column position of code if present
	''    Recursive: No
	''-----------------------------------------------------------------------------
	Public Function grdcol_arr(ByRef oObj() As ExcelImport, ByVal ColNos As String) As String
		On Error GoTo ErrHandler
		Dim arr_grdCol() As String
		Dim i_colcount, i_count, i_arrcol As Integer
		Dim errMsg As String
		grdcol_arr = ""
		arr_grdCol = Split(ColNos, ",")
		If ColNos = "" Then
			i_colcount = -1
		Else
			i_colcount = UBound(arr_grdCol)
		End If
		For i_arrcol = LBound(arr_grdCol) To i_colcount
			For i_count = LBound(oObj) To UBound(oObj)
				If oObj(i_count).InputCol = arr_grdCol(i_arrcol) Then
					If grdcol_arr <> "" Then
						grdcol_arr = grdcol_arr & "," & CStr(i_count + 1)
					Else
						grdcol_arr = CStr(i_count + 1)
					End If
					Exit For
				End If
			Next 
		Next 
		Exit Function
ErrHandler: 
		errMsg = Err.Description & Space(10) & "grdcol_arr"
		Call msglog(errMsg, False, True)
	End Function
	''-----------------------------------------------------------------------------
	''    Procedure: repeat_values (Sub function)
	''    Input    : access file value as "import_data" and String as "repeat_col, key_value" which holds the devided Code Column Names
	''    ByRef    : None
	''    ByVal    : None
	''    Output   : None
	''    Called by: modfunctions5
	''    Calls    : None
	''    Example  :1   _ _ _
	''                   modFunction2.repeat_values(msfg2_data_arr,"CODE,CODE1" , "JOB")
	''                   repeat values get while the key_value "CODE,CODE1" is null
	''                       CODE   CODE1    JOB        CODE CODE1  JOB
	''                       ABC              a     get   ABC  KMG   a
	''                             KMG        b     get   ABC  KMG   b
	''                             KMG        c           ABC  KMG   c
	''                       XYZ              d     get   XYZ  KDS   d
	''                             KDS        e     get   XYZ  KDS   e
	''
	''                   modFunction2.repeat_values(msfg2_data_arr,"CODE" , "JOB,POST_CODE")
	''                   StrID   StrName   post_code    StrID   StrName   post_code
	''                   ABC     DUBAI          111      ABC    DUBAI          111
	''                           SHARJAH        222      ABC    SHARJAH        222
	''                   XYZ     SHARJAH        333      XYZ    SHARJAH        333
	''                           DEIRA          444      XYZ    DEIRA          444
	''
	''    Recursive:
	''-----------------------------------------------------------------------------
	Private Sub repeat_values(ByRef import_data As Object, ByRef key_value As String, ByRef repeat_col As String)
		On Error GoTo ErrHandler
		Dim i_mainRow As Integer
		Dim i_arrkey, i_arrrepeat, i_rowcount, i_colcount, i_row As Integer
		Dim arr_grdkeyCol(), arr_grdrepeatCol() As String
		Dim errMsg As String
		' The group's first row; rows are assumed to start at index 1.
		i_mainRow = 1
		If UBound(import_data, 1) = 1 Then Exit Sub
		arr_grdkeyCol = Split(key_value, ",")
		If key_value = "" Then
			i_rowcount = -1
		Else
			i_rowcount = UBound(arr_grdkeyCol)
		End If
		arr_grdrepeatCol = Split(repeat_col, ",")
		If repeat_col = "" Then
			i_colcount = -1
		Else
			i_colcount = UBound(arr_grdrepeatCol)
		End If
		' Rows belong to one group only while they are consecutive, so input should be ordered by
		' key.
		For i_row = LBound(import_data, 1) + 1 To UBound(import_data, 1)
			For i_arrkey = LBound(arr_grdkeyCol) To i_rowcount
				If import_data(i_row, arr_grdkeyCol(i_arrkey)) <> import_data(i_mainRow, arr_grdkeyCol(i_arrkey)) Then
					' A changed key starts a new group, and that row keeps its own values.
					i_mainRow = i_row
					Exit For
				End If
				' All key columns matched, so the repeat columns are copied from the group's first
				' row.
				If i_arrkey = i_rowcount Then
					For i_arrrepeat = LBound(arr_grdrepeatCol) To i_colcount
						import_data(i_row, arr_grdrepeatCol(i_arrrepeat)) = import_data(i_mainRow, arr_grdrepeatCol(i_arrrepeat))
					Next 
				End If
			Next 
		Next 
		Exit Sub
ErrHandler: 
		errMsg = Err.Description & Space(10) & "repeat_values"
		Call msglog(errMsg, False, True)
	End Sub
	
End Module
