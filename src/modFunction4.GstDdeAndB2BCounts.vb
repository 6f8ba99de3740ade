' Handles GST requests that arrive as DDE argument strings, acting only when the request names the
' GST file and month that are currently open. It counts the B2B invoice rows in the GST return
' grid as live and deleted rows, and hands both counts with a JSON destination path to the
' JsonToDat converter. It also records or clears an Excel request timestamp on the matching
' company row and starts the download timer. The four gst_b2b_eret_* globals passed to the
' converter launch are zeroed after it returns.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4
	
	Private Sub ReportB2BEretCountMismatchErr(ByVal DDEstring As String)
		
		' Any runtime error jumps to the logger at the end, which skips the reset of the four
		' count globals.
		On Error GoTo ReportB2BEretCountMismatchErr_EH
		
		Dim fso As Scripting.FileSystemObject
		Dim JsonGenDtls As String
		Dim b2b_delrowcnt, b2b_rowcnt As Integer
		Dim b2bcntfilepath As String
		Dim startpos As Integer
		Dim arrFormDtls() As String
		Dim lastindex As Integer
		Dim shellcmdstring As String
		Dim DestKey As String
		Dim FormDtls As String = ""
		Dim formname As String

		fso = New Scripting.FileSystemObject
		JsonGenDtls = GetOrSet_JsonGenDtls("GETVAL", "")
		formname = getArgColVal("GST_FORMNAME", DDEstring)
		' The form's segment in JsonGenDtls lies between "$S$<form>$M$" and the next "$E$" and
		' holds "<>"-separated entries. The last entry is the destination. For example
		' "a<>%DP%\x.json>y" gives data_folder_path & "\x.json".
		If InStr(1, JsonGenDtls, "$S$" & formname & "$M$", CompareMethod.Text) > 0 Then
			startpos = InStr(1, JsonGenDtls, "$S$" & formname & "$M$", CompareMethod.Text)
			FormDtls = Mid(JsonGenDtls, startpos + Len("$S$" & formname & "$M$"))
			' If no "$E$" follows, Mid receives a length of -1 and raises an error, which goes to
			' the handler.
			FormDtls = Mid(FormDtls, 1, InStr(1, FormDtls, "$E$", CompareMethod.Text) - 1)
			arrFormDtls = Split(FormDtls, "<>")
			' Split of an empty string still returns one empty element, so the empty case is
			' tested directly to avoid using it as a key.
			If FormDtls = "" Then
				lastindex = -1
			Else
				lastindex = UBound(arrFormDtls)
			End If
			If Not lastindex = -1 Then
				DestKey = arrFormDtls(lastindex)
				DestKey = Replace(DestKey, "%DP%", data_folder_path, 1, 1, CompareMethod.Text)
				If InStr(1, DestKey, ">") > 0 Then
					DestKey = Mid(DestKey, 1, InStr(1, DestKey, ">") - 1)
				End If
			End If
		End If

		b2b_delrowcnt = 0
		' Fills b2b_delrowcnt by reference with the deleted-row count and returns the live-row
		' count.
		b2b_rowcnt = GetB2BRowCount_GSTReturnGrid(b2b_delrowcnt)
		b2bcntfilepath = Miscdb_Folder_Path & "\jsonB2Bcnt.txt"
		' The converter argument has the form "destination|GSTR1_B2B_INVROWCOUNT|count file path".
		shellcmdstring = DestKey & "|GSTR1_B2B_INVROWCOUNT|" & b2bcntfilepath
		' Removes any earlier jsonB2Bcnt.txt, so none remains at the output path handed to the
		' converter.
		If fso.FileExists(b2bcntfilepath) Then
			DeleteFileNew(b2bcntfilepath, "DDEeventExcecute", "")
		End If
		frmmain.CheckAndShellThreadstart(shellcmdstring, curdir1 & "\SupportPrg\JsonToDat\JsonToDat.exe", b2bcntfilepath, gst_b2b_eret_rec_count_SW_lbl, gst_b2b_eret_rec_count_SW_uplD, b2b_rowcnt, gst_b2b_eret_delrec_count_SW_lbl, gst_b2b_eret_delrec_count_SW_uplD, b2b_delrowcnt)


        ' These four globals are zeroed only after the launch call returns normally.
        gst_b2b_eret_rec_count_SW_lbl = 0
        gst_b2b_eret_rec_count_SW_uplD = 0
        gst_b2b_eret_delrec_count_SW_lbl = 0
        gst_b2b_eret_delrec_count_SW_uplD = 0

        Exit Sub
ReportB2BEretCountMismatchErr_EH:

		msglog(Err.Description & Space(10) & "ReportB2BEretCountMismatchErr_EH")
		
	End Sub
	''' <summary>
	''' Returns True only when GSTIN, financial year and month in the DDE string all match the open
	''' file. GSTIN ignores case and spaces; the year test is case-sensitive against ay_First_part,
	''' "-", and characters 8–9 of AssYear. Any exception is logged and the result stays False.
	''' </summary>
	Private Function is_gst_same_file_and_Month_Open(ByVal DDEstring As String) As Boolean
		
		is_gst_same_file_and_Month_Open = False
		Try
			Dim localGetArgColVal As String
            localGetArgColVal = getArgColVal("GST_GSTIN", DDEstring)
            If UCase(Trim(localGetArgColVal)) = UCase(Trim(Replace(get_result_from_formula(frmmain.msfg1, "[GETVALF(@0.08.00.00.00.00IN22)]"), " ", ""))) Then
                localGetArgColVal = getArgColVal("GST_FINYEAR", DDEstring)
                If (Trim(localGetArgColVal) = ay_First_part & "-" & Mid(AssYear, 8, 2)) Then
                    localGetArgColVal = getArgColVal("GST_MONTH", DDEstring)
                    If (UCase(Trim(localGetArgColVal)) = UCase(Trim(gst_get_monthname_or_annual()))) Then
                        is_gst_same_file_and_Month_Open = True
                    End If
                End If
            End If
		Catch ex As Exception
			msglog(Err.Description & Space(10) & "is_same_gst_file")
		End Try
	End Function
    ''' <summary>
    ''' Acts only when GST_Software is 1, a request or download flag is YES, the file and month
    ''' match, frmfbt is loaded and the form name matches a group row. If both flags are YES, only
    ''' the request branch runs.
    ''' </summary>
    Private Sub gst_dde_event_execute(ByVal DDEstring As String)
        Dim one_alphabet_grpid As String
        Dim comp_row_num As Integer
        Dim refreshgrid As Boolean
        Try
            one_alphabet_grpid = ""
            ' This becomes True only when the stored request time is written or cleared, so GSTSave
            ' runs only after a change.
            refreshgrid = False
            If GST_Software = 1 Then
                If UCase(Trim(getArgColVal("GSTR_EXCEL_REQUEST", DDEstring))) = "YES" OrElse UCase(Trim(getArgColVal("GSTR_EXCEL_DOWNLOAD", DDEstring))) = "YES" Then

                    If is_gst_same_file_and_Month_Open(DDEstring) = True Then
                        If IsFormLoaded("frmfbt", "") = True Then
                            ' -1 marks "no group row found"; any other value is the company row in
                            ' frmfbt.msfg1.
                            comp_row_num = -1
                            comp_row_num = GETRowNum_Group(UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring))), Nothing, "", Nothing)
                            If comp_row_num <> -1 Then

                                one_alphabet_grpid = UCase(Trim(getArgColVal("GST_FORMNAME", DDEstring)))
                                If UCase(Trim(getArgColVal("GSTR_EXCEL_REQUEST", DDEstring))) = "YES" Then

                                    Dim fieldnameGrp1 As String
                                    ' Column 27 of the company row carries the JSON group ids.
                                    ' Together with the form name, they select which part of
                                    ' column 35's WEB_REQ_XL_DT value is read and written.
                                    fieldnameGrp1 = UCase(Trim(getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.get_TextMatrix(comp_row_num, 27)), "JSONGRPID", 3)))
                                    Dim localreadwrite_GSTcomp As String
                                    localreadwrite_GSTcomp = ""
                                    Dim GSTRXLRQSTTimeDT As String
                                    GSTRXLRQSTTimeDT = Trim(getSpaceColSpecialStringValues(readwrite_GSTcomp("R", comp_row_num, 35, "", "", localreadwrite_GSTcomp, 0, Nothing, ""), "WEB_REQ_XL_DT", return_part_value(fieldnameGrp1, one_alphabet_grpid)))
                                    ' An existing timestamp is kept unless the request also sets
                                    ' COMP_UPDT_DT_TM to YES.
                                    If Trim(GSTRXLRQSTTimeDT) = "" OrElse UCase(Trim(getArgColVal("COMP_UPDT_DT_TM", DDEstring))) = "YES" Then
                                        Dim localreadwrite_GSTcomp01 As String
                                        localreadwrite_GSTcomp01 = ""
                                        readwrite_GSTcomp("W", comp_row_num, 35, "WEB_REQ_XL_DT", VB6.Format(Now, "dd-MMM-yyyy hh:mm:ss"), localreadwrite_GSTcomp01, 0, Nothing, one_alphabet_grpid)
                                        dataentered = True
                                        refreshgrid = True
                                        ' The timer tag carries the form name, a zero value and
                                        ' the Excel-timer flag. Enabling the timer starts the
                                        ' download handling.
                                        frmfbt.TmrGSTJsnDwnload.Tag = "#FORMNAME$" & one_alphabet_grpid & "|#VALUE$0|#GSTR_XL_TIMER$YES|"
                                        frmfbt.TmrGSTJsnDwnload.Enabled = True
                                    End If
                                ElseIf UCase(Trim(getArgColVal("GSTR_EXCEL_DOWNLOAD", DDEstring))) = "YES" Then

                                    Dim localreadwrite_GSTcomp02 As String
                                    localreadwrite_GSTcomp02 = ""
                                    ' The download branch clears the stored time but does not set
                                    ' dataentered.
                                    readwrite_GSTcomp("W", comp_row_num, 35, "WEB_REQ_XL_DT", "", localreadwrite_GSTcomp02, 0, Nothing, one_alphabet_grpid)
                                    refreshgrid = True
                                End If
                            End If
                            If refreshgrid = True Then
                                GSTSave()
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

            msglog(Err.Description & Space(10) & "gst_dde_event_execute")
        End Try
    End Sub
	
	''' <summary>
	''' Returns the number of live B2B rows in MDIItax.MSFG_GST and puts the deleted-row count in
	''' DelRecCount. A row qualifies when column 0 contains a return name followed by "+" and column
	''' 14 equals that name's comp id exactly. The "*" in those ids is compared literally. Example:
	''' three qualifying rows whose Delete column holds "YES", "" and "NO" give a result of 2 and
	''' DelRecCount 1.
	''' </summary>
	Public Function GetB2BRowCount_GSTReturnGrid(ByRef DelRecCount As Long) As Long
        Dim gsdtreturnB2Brows() As String = "GSTR1_B2B,GSTR1_Export_NonRecon".Split(",")
        Dim prtB2BinvGSTR() As String = "5.05.01.*.00.00,5.09.06.*.00.00".Split(",")
        Dim ishdfound As Boolean = False
			
        GetB2BRowCount_GSTReturnGrid = 0
        Try
            Dim var_actionstring, B2BReturn, comp_id As String
            Dim row_found_index As Integer = -1, rowtraverse As Integer
            Dim g As Integer
            Dim xy As Integer
            Dim delcolindx As Integer = -1
            var_actionstring = ""
            DelRecCount = 0

            ' The two arrays are parallel, index for index, so both are trimmed in the same loop.
            For xy = LBound(gsdtreturnB2Brows) To UBound(gsdtreturnB2Brows)
                gsdtreturnB2Brows(xy) = gsdtreturnB2Brows(xy).Trim().ToUpper()
                prtB2BinvGSTR(xy) = prtB2BinvGSTR(xy).Trim()
            Next
            With MDIItax.MSFG_GST
                For g = 0 To .Rows - 1
                    B2BReturn = UCase(Trim(.get_TextMatrix(g, 0)))
                    comp_id = Trim(.get_TextMatrix(g, 14))
                    ishdfound = False
                    For xy = LBound(gsdtreturnB2Brows) To UBound(gsdtreturnB2Brows)
                        If B2BReturn.Contains(gsdtreturnB2Brows(xy) & "+") Then
                            If comp_id = prtB2BinvGSTR(xy) Then
                                ishdfound = True
                                Exit For
                            End If
                        End If
                    Next
                    If ishdfound = True Then

                        ' The column lookup runs while row_found_index is -1. A non-qualifying row
                        ' resets it, so each new block of matching rows looks the column up again.
                        If row_found_index = -1 Then
                            rowtraverse = GetGSTColnum(MDIItax.MSFG_GST, comp_id, "Action", row_found_index, -1)
                            delcolindx = GetGSTColnum(MDIItax.MSFG_GST, comp_id, "Delete", row_found_index, -1)
                            If delcolindx <> -1 Then
                                rowtraverse = delcolindx
                            End If
                            ' With a Delete column, "YES" marks a deleted row; otherwise the
                            ' Action column is used and "DELETE" marks one.
                            var_actionstring = IIf(delcolindx <> -1, "YES", "DELETE")
                        End If
                        ' Rows whose column 20 carries the EMPTY marker are counted in neither
                        ' total.
                        If (InStr(1, .get_TextMatrix(g, 20), "±A±EMPTY±A±") = 0) Then
                            If UCase(Trim(.get_TextMatrix(g, rowtraverse))) <> var_actionstring Then
                                GetB2BRowCount_GSTReturnGrid = GetB2BRowCount_GSTReturnGrid + 1
                            Else
                                DelRecCount = DelRecCount + 1
                            End If
                        End If
                    Else
                        If row_found_index <> -1 Then row_found_index = -1
                    End If
                Next
            End With
        Catch
            ' After an error, the result and DelRecCount keep whatever had been counted up to that
            ' row.
            msglog(Err.Description & Space(10) & "GetB2BRowCount_GSTReturnGrid")
        End Try
    End Function
End Module
