' Reads a read-only pincode Access database through the shared conPinCode connection to fill the
' post office and locality pick lists on frmmain, return codes for a chosen locality, and validate
' pincodes. Each lookup first gets the pincode's table from Get_PincodeTbl, opens conPinCode if it
' is closed, strips spaces from the pincode and matches it numerically against pin_cd. Query
' errors are logged by SpecialErrorMsgLog and passed to close_and_open_con_again, and a True
' result resumes the failed statement. copyPincode_ToUserdata sets PinCodemdbPath, the path the
' lookups open. Save_AutoSelectIdentification records auto-filled values in cell (8,17) of msfg1,
' and most routines exit or return a fixed result when ay_First_part is below a threshold.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Imports System.Data.OleDb
Partial Module modFunction3

	'Note:
	'   If we adding aNy New function,Must check FORMATION oF AutomatiC LOcAL MAPPIng
	
	'Updating Postofc & Locality ListBox according to typed Pincode in form Trsorce.
	Public Sub Select_postOfc_Locality(ByVal pincodestr As String, ByVal listindex As Integer, ByVal txtindex As Integer, ByVal fieldname1 As String, Optional ByVal fieldname2 As String = "")

		'Condition in If & ELSE is maintained above (please dont change in both place)
		'Updating Postofc & Locality ListBox ACCORDING TO Typing Pincode in form Trsorce.

		Dim PincodeTable As String = "" 'Table Name For Pincode Extraction


		On Error GoTo chkerror

		Dim rst As ADODB.Recordset = Nothing
		Dim Firstpartstr As String
        'For error catching
        Dim errcnt As Byte
        Dim ConstrequiredState As Byte
        Dim Pin_LstFocus As Boolean
		' Keeps the caller's Gridfocus so the error path can put it back after the flag was raised
		' around a programmatic write.
		Pin_LstFocus = Gridfocus
        'For discarding the wrong pincode insertion
        If ay_First_part < "2050" Then GoTo exit_err
        ' An empty table name means no table was found for this pincode, and the routine then ends
        ' without clearing the list.
        PincodeTable = Get_PincodeTbl(pincodestr, False)
		If Trim(PincodeTable) <> "" Then

            ' The list is hidden and emptied before the query, so items from an earlier pincode
            ' never remain, even when this query finds nothing.
            frmmain.lstPin(listindex).Visible = False
            frmmain.lstPin(listindex).Items.Clear()
            frmmain.lstPin(listindex).ResetText()

            If conPinCode.State = ADODB.ObjectStateEnum.adStateClosed Then OpenCon_ReadonlyMdb(conPinCode, PinCodemdbPath, False, False, -1, False, False, 2)
            rst = New ADODB.Recordset
            ' Spaces are removed before Val, so "110 001" becomes 110001; Val stops at the first
            ' non-digit, so "1100A1" gives 1100 and an empty string gives 0.
            pincodestr = Replace(pincodestr, " ", "")

            'Ofc Fixing

            If Trim(frmmain.txtname(txtindex).Text) <> "" Then

                ' Without fieldname2, every distinct fieldname1 value for the pincode is listed.
                ' With it, rows are narrowed to those whose fieldname2 equals the text box, and
                ' quotes are doubled so an apostrophe stays inside the literal.
                If Trim(fieldname2) = "" Then
                    ' ConstrequiredState is 1 only while the query runs, so the error handler can
                    ' tell close_and_open_con_again whether the failure came from rst.Open.
                    constrequiredState = 1
                    rst.Open("select distinct(" & fieldname1 & ") from [" & PincodeTable & "] where trim(pin_cd) = " & Val(pincodestr), conPinCode, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    constrequiredState = 0
                Else
                    constrequiredState = 1
                    rst.Open("select distinct(" & fieldname1 & ") from [" & PincodeTable & "] where trim(pin_cd) = " & Val(pincodestr) & " and " & fieldname2 & " = '" & Replace(frmmain.txtname(txtindex).Text, "'", "''") & "'", conPinCode, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                    constrequiredState = 0
                End If

                If rst.EOF = False Then
                    rst.MoveFirst()
                    Do While Not rst.EOF
                        ' Values are trimmed on the way in, which is what lets Check_ItemInList
                        ' compare them with trimmed text.
                        frmmain.lstPin(listindex).Items.Add(Trim(rst.Fields(0).Value))
                        rst.MoveNext()
                    Loop
                    If frmmain.lstPin(listindex).Items.Count > 0 Then
                        ' With exactly one match the partner box is filled. Typing in the locality
                        ' box 22 fills the post office box 21, typing in 21 fills 22, and the
                        ' value is then marked as auto-selected.
                        If frmmain.lstPin(listindex).Items.Count = 1 Then
                            ' Gridfocus is True only for the duration of the write into the text
                            ' box and is lowered straight after.
                            Gridfocus = True 'if vale is there then dont fill else fill
                            If txtindex = 22 Then 'Locality

                                frmmain.txtname(21).Text = Trim(frmmain.lstPin(listindex).Items.Item(0))
                                Save_AutoSelectIdentification(21, "YES")
                            ElseIf txtindex = 21 Then  'PstofTxt
                                frmmain.txtname(22).Text = Trim(frmmain.lstPin(listindex).Items.Item(0))
                                Save_AutoSelectIdentification(22, "YES")
                            End If
                            Gridfocus = False
                        Else
                            '----- Do Ofc Fillaing -----
                            If txtindex = 22 Then 'Locality
                                ' With several matches, a post office already in box 21 is kept
                                ' only if it is one of the listed values. Otherwise it is cleared
                                ' and its auto-select mark is reset to an empty value.
                                If Trim(frmmain.txtname(21).Text) <> "" Then
                                    If Not Check_ItemInList(listindex, 21) Then
                                        Gridfocus = True 'if vale is there then dont fill else fill
                                        frmmain.txtname(21).Text = ""
                                        Gridfocus = False
                                        Save_AutoSelectIdentification(21, "")
                                    End If
                                End If
                            End If
                        End If
                    End If

                Else
                    ' No row for this pincode and text shows message 2189, and the list stays
                    ' empty and hidden.
                    MsgWelrezo("2189", "", "", "")
                End If

            End If
        End If


        ' The normal path closes the recordset here, and Exit Sub keeps it out of the error
        ' handler.
        close_recordsetcommon(rst, 0, 0, False)
        rst = Nothing
        Exit Sub
chkerror:
        Firstpartstr = Err.Description
        SpecialErrorMsgLog(Firstpartstr, "Select_postOfc_Locality", "PinocodeTable =" & PincodeTable & ",PinocodeTable =" & pincodestr & ",Retry=" & CStr(errcnt), Nothing, True, False, False, False, -1)
        ' When the helper reports that the connection was reopened, Resume runs the failing
        ' statement again; errcnt is passed along with it.
        If close_and_open_con_again("Select_postOfc_Locality", Firstpartstr, constrequiredState, errcnt, conPinCode, False, True, False, "") = True Then
            Resume
        End If
        ' When no retry is made, Gridfocus goes back to its value on entry, because a failure may
        ' have happened while it was raised.
        Gridfocus = Pin_LstFocus
        close_recordsetcommon(rst, 0, 0, False)
exit_err:
    End Sub

	''' <summary>
	''' Compares the trimmed, upper-cased text of txtname(txtindex) with each item of
	''' lstPin(lstindex) and returns True on the first match, so "main road" matches "MAIN ROAD ".
	''' An empty list gives False.
	''' </summary>
	Public Function Check_ItemInList(ByVal lstindex As Integer, ByVal txtindex As Integer) As Boolean
		'Included For determining the Ofc in Fixing range foR situation where we used to Close,
		'open the recordset because if a perret ofc is selecting which is already filled then return it as false
		On Error GoTo chkerror

        ' This routine uses a lower threshold than Select_postOfc_Locality; below it the result is
        ' False.
        If ay_First_part < "2024" Then GoTo exit_err
        Dim j As Integer
        For j = 0 To frmmain.lstPin.Item(lstindex).Items.Count - 1
            If UCase(Trim(frmmain.txtname(txtindex).Text)) = UCase(Trim(CStr(frmmain.lstPin.Item(lstindex).Items.Item(j)))) Then Return True
        Next j

exit_err:
        Return False
' An error is logged and then falls through exit_err, so the caller always gets False.
chkerror:
        Check_ItemInList = False
        msglog(Err.Description & Space(TokenStatistics) & "Check_ItemInList", False, True)
        GoTo exit_err
    End Function

	''' <summary>
	''' Returns "" when nothing matches. The locality name and post office name must match the
	''' trimmed database columns exactly, apart from the quote doubling below.
	''' </summary>
	Public Function Get_Pincodedetails(ByVal pincodestr As String, ByVal locality_name As String, Optional ByVal Postofc_name As String = "", Optional ByRef districtstr As String = "", Optional ByRef districtcode As String = "") As String
		Get_Pincodedetails = ""

		'Earlier used in index based for fetching distcd state nm dist nm based on locality.
		'In future this will be changed.Now ONLY cmdOk_Click_Proccess_PostSUggStore is calling this.

		On Error GoTo chkerror
		Dim PincodeTable As String = "" 'Table Name For Pincode Extraction
		Dim rst As ADODB.Recordset
		Dim Firstpartstr As String
		Dim locality_namecd As String = ""
		Dim errcnt As Byte

		Dim ConstrequiredState As Byte
		Dim outstr As String = ""

		If ay_First_part < "2024" Then GoTo exit_err
		' RecopyMDB_ToAppdata runs before the reopen, so a closed connection is reopened after the
		' database copy is refreshed.
		If conPinCode.State = ADODB.ObjectStateEnum.adStateClosed Then
			RecopyMDB_ToAppdata()
			OpenCon_ReadonlyMdb(conPinCode, PinCodemdbPath, False, False, -1, False, False, 2)
		End If

		rst = New ADODB.Recordset
		pincodestr = Replace(pincodestr, " ", "")
		PincodeTable = Get_PincodeTbl(pincodestr, False)

        If Trim(PincodeTable) <> "" Then
            'Below If Else Added foR determining the distict from pincode in older versions & newer Versions
            If ay_First_part >= "2024" AndAlso ay_First_part < "2050" Then
                ConstrequiredState = 1
                ' When locality names repeat for a pincode, only the first row's code is returned.
                rst.Open("select locality_cd from [" & PincodeTable & "] where trim(pin_cd) = " & Val(pincodestr) & " and trim([Locality name]) = '" & Replace(locality_name, "'", "''") & "'", conPinCode, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                ConstrequiredState = 0
                If rst.EOF = False Then
                    rst.MoveFirst()
                    locality_namecd = rst.Fields(0).Value.ToString
                End If

                If Trim(locality_namecd) <> "" Then
                    Get_Pincodedetails = locality_namecd
                End If
            Else
                ConstrequiredState = 1
                ' ConstrequiredState brackets only this Open, as in the other lookups, for the
                ' error handler.
                rst.Open("select district_cd,state_cd,locality_cd,post_office_cd,[state name],district_name from [" & PincodeTable & "] where trim(pin_cd) = " & Val(pincodestr) & " and trim([Locality name]) = '" & Replace(locality_name, "'", "''") & "' and trim([Post Office name])= '" & Replace(Postofc_name, "'", "''") & "'", conPinCode, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
                ConstrequiredState = 0

                If rst.EOF = False Then
                    rst.MoveFirst()
                    ' The first row gives district_cd|state_cd|locality_cd|post_office_cd|state
                    ' name|district_name|, with a trailing bar. For example, 5, 9, L1, P1, S and D
                    ' give "5|9|L1|P1|S|D|".
                    outstr = rst.Fields(0).Value.ToString + "|" + rst.Fields(1).Value.ToString + "|" + rst.Fields(2).Value.ToString + "|" + rst.Fields(3).Value.ToString + "|" + rst.Fields(4).Value.ToString + "|" + rst.Fields(5).Value.ToString + "|"

                    ' Every matching row, the first included, appends its district name and code
                    ' to the ByRef arguments. Anything the caller passed in stays in front.
                    Do While Not rst.EOF
                        'one default index Also reserved for district, hence concatenation for distcd and code in two diff variable shuld be done here
                        districtstr = districtstr & rst.Fields(5).Value.ToString + "ß"
                        districtcode = districtcode & rst.Fields(0).Value.ToString + "ß"
                        rst.MoveNext()
                    Loop
                End If

                'Below To remove Terminating in Cross (ß)
                If Trim(districtstr) <> "" Then
                    ' Only the last ß is removed, so two rows with districts A and B leave "AßB"
                    ' rather than "AßBß".
                    If Mid(districtstr, Len(districtstr), 1) = "ß" Then
                        districtstr = Mid(districtstr, 1, Len(districtstr) - 1)
                    End If
                End If
                If Trim(districtcode) <> "" Then
                    If Mid(districtcode, Len(districtcode), 1) = "ß" Then
                        districtcode = Mid(districtcode, 1, Len(districtcode) - 1)
                    End If
                End If
                ' outstr is set only when a row was found, so no match returns "" while the
                ' district arguments stay as passed in.
                If Trim(outstr) <> "" Then Get_Pincodedetails = outstr
            End If
        End If

        If rst.State = ADODB.ObjectStateEnum.adStateOpen Then rst.Close()
		rst = Nothing
		Exit Function

chkerror:
		Firstpartstr = Err.Description

        'For discarding the wrong pincode insertion
        SpecialErrorMsgLog(Firstpartstr, "Get_Pincodedetails", "PinocodeTable =" & PincodeTable & ",PinocodeTable =" & pincodestr & ",Retry=" & CStr(errcnt), Nothing, True, False, False, False, -1)
        ' As in the other lookups, a True result retries the failed statement through Resume;
        ' otherwise the recordset is closed and "" is returned.
        If close_and_open_con_again("Get_Pincodedetails", Firstpartstr, ConstrequiredState, errcnt, conPinCode, False, True, False, "") = True Then
            Resume
        End If

        close_recordsetcommon(rst, 0, 0, False)
        Exit Function
exit_err:
    End Function

	''' <summary>
	''' tblstr goes into the query in brackets, so it must be a table name, normally from
	''' Get_PincodeTbl. Any matching row makes the pincode valid. A year below the threshold, where
	''' pincodes are not checked, gives True; an empty table name or an error gives False.
	''' </summary>
	Public Function chk_ValidPincode(ByVal tblstr As String, ByVal pincodestr As String) As Boolean
		'Included For determining the Pincode is in pincode master

        On Error GoTo chkerror
        Dim FirstPartstr As String
        Dim errcnt As Byte

        Dim ConstrequiredState As Byte

        ' The early True comes before the table name is checked, so below the threshold even an
        ' empty table name passes.
        If ay_First_part < "2050" Then Return True
        chk_ValidPincode = False
        If Trim(tblstr) = "" Then Exit Function
        If conPinCode.State = ADODB.ObjectStateEnum.adStateClosed Then
            RecopyMDB_ToAppdata()
            OpenCon_ReadonlyMdb(conPinCode, PinCodemdbPath, False, False, -1, False, False, 2)
        End If
        ' Get PinCode from table
        Dim rst As New ADODB.Recordset
        pincodestr = Replace(pincodestr, " ", "")
        ConstrequiredState = 1
        ' Only the presence of a row matters. The pincode is compared numerically, so leading
        ' zeros or spaces in the input do not change the result.
        rst.Open("select * from [" & tblstr & "] where trim(pin_cd) = " & Val(pincodestr), conPinCode, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly)
        ConstrequiredState = 0
        If rst.EOF = False Then
            chk_ValidPincode = True
        End If

        If rst.State = ADODB.ObjectStateEnum.adStateOpen Then rst.Close()
        rst = Nothing
        Exit Function

chkerror:
        chk_ValidPincode = False
        Firstpartstr = Err.Description

        'For discarding the wrong pincode insertion
        SpecialErrorMsgLog(Firstpartstr, "chk_ValidPincode", "PinocodeTable =" & tblstr & ",PinocodeTable =" & pincodestr & ",Retry=" & CStr(errcnt), Nothing, True, False, False, False, -1)
        ' If no retry is made, the result stays False as set at the top of the handler.
        If close_and_open_con_again("chk_ValidPincode", Firstpartstr, ConstrequiredState, errcnt, conPinCode, False, True, False, "") = True Then
            Resume
        End If
        close_recordsetcommon(rst, 0, 0, False)
        Exit Function
    End Function
    Public Sub copyPincode_ToUserdata()
        On Error GoTo chkerror
        'Copies the pincode database from the installation folder to the user data folder
        Dim FSO As New Scripting.FileSystemObject
        Dim PathName As String

        ' Everything from the last "_#" onward is dropped, so "X\Y_#1" gives the folder "X\Y"; a
        ' path without the marker is used as is.
        If InStrRev(CurUserAPPpath, "_#") > 0 Then
            PathName = Mid(CurUserAPPpath, 1, InStrRev(CurUserAPPpath, "_#") - 1)
        Else
            PathName = CurUserAPPpath
        End If

        ' PinCodemdbPath is set before the GST_Software check, so the lookups use this path even
        ' when no copy is made.
        PinCodemdbPath = PathName & "\Pincodes.mdb"
        If GST_Software = 0 Then
            'Copying from a non-existing file creates a blank file, so the file is first taken from reference
            If OneTimeProc_saral = 1 And (IsFirtsCopyOpen = 1) Then
                ' If the first copy fails, CopyFileFromRef is asked for the source file and the
                ' copy is tried once more. If CopyFileFromRef fails, the routine ends with no
                ' further copy attempt.
                If Not CopyFileNew(curdir1 & "\miscdb\Pincodes.mdb", PinCodemdbPath, True, "copyPincode_ToUserdata1", 5) Then
                    If CopyFileFromRef(curdir1 & "\miscdb\Pincodes.mdb", "") Then
                        If Not CopyFileNew(curdir1 & "\miscdb\Pincodes.mdb", PinCodemdbPath, True, "copyPincode_ToUserdata2", 5) Then
                        Else
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            Else
                If Not FSO.FileExists(PinCodemdbPath) Then
                    If Not CopyFileNew(curdir1 & "\miscdb\Pincodes.mdb", PinCodemdbPath, True, "copyPincode_ToUserdata3", 5) Then
                        If CopyFileFromRef(curdir1 & "\miscdb\Pincodes.mdb", "") Then
                            If Not CopyFileNew(curdir1 & "\miscdb\Pincodes.mdb", PinCodemdbPath, True, "copyPincode_ToUserdata4", 5) Then
                            Else
                                Exit Sub
                            End If
                        Else
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If


        Exit Sub
chkerror:
        FSO = Nothing
        msglog(Err.Description & Space(TokenStatistics) & "copyPincode_ToUserdata", False, True)
    End Sub


    'Updating auto selection sts in autoloc & accud sheet in AY 2024-2025 while typing pincode and selecting postOfc & Locality
    Public Sub Save_AutoSelectIdentification(ByVal txtindex As Integer, ByVal ValueStr As String)
        On Error GoTo chkerror
        ' This test uses a numeric literal, unlike the string comparisons in the other routines.
        ' Below 2050 no mark is written.
        If ay_First_part < 2050 Then Exit Sub
        ' Index 22 is the locality box and 21 the post office box; any other index changes
        ' nothing.
        Select Case txtindex
            Case 22
                ' GetOrSetArgValue writes ValueStr into the AUTO_LOCALITY tag of the text held in
                ' cell (8,17). "" clears the mark after a manual change, and "YES" marks it as
                ' auto-filled.
                frmmain.msfg1.set_TextMatrix(8, 17, (GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 17), "%S%AUTO_LOCALITY%M%", "%E%", "", True, ValueStr)))
                ' Only an auto-filled value also stores the box text in the LOCALITY tag. A
                ' cleared mark leaves the previously stored name in place.
                If ValueStr = "YES" Then
                    frmmain.msfg1.set_TextMatrix(8, 17, (GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 17), "%S%LOCALITY%M%", "%E%", "", True, CType(frmmain.txtname(txtindex).Text, String))))
                End If
            Case 21
                frmmain.msfg1.set_TextMatrix(8, 17, (GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 17), "%S%AUTO_POSTOFC%M%", "%E%", "", True, ValueStr)))
                If ValueStr = "YES" Then
                    frmmain.msfg1.set_TextMatrix(8, 17, (GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(8, 17), "%S%POSTOFC%M%", "%E%", "", True, (frmmain.txtname(txtindex).Text))))
                End If
        End Select
        Exit Sub
chkerror:
        msglog(Err.Description & Space(TokenStatistics) & "Save_AutoSelectIdentification", False, True)
    End Sub

    ''' <summary>
    ''' Removes every saved pinlist entry whose pincode has no table or, from the threshold year on,
    ''' no row in that table.
    ''' </summary>
    Public Sub DeleteInvalid_PincodesInUserlist()
        'delete invalid pincodes from userlist.mdb pinlist
        On Error GoTo chkerror
        Dim conUserList As New ADODB.Connection
        Dim rstpin As ADODB.Recordset
        Dim curpin As String

        Dim UserListmdbPath As String
        UserListmdbPath = (data_folder_path & "\OtherData\UserList.mdb")

        If Not OpenDBConnection_Common(conUserList, UserListmdbPath, False, True, -1, False, 0, False, False, "DeleteInvalid_PincodesInUserlist") Then Exit Sub

        rstpin = New ADODB.Recordset
        ' The dynamic, optimistic cursor lets the loop keep reading while Execute deletes rows
        ' through the same connection.
        rstpin.Open("select * from pinlist", conUserList, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        If rstpin.EOF = False Then
            rstpin.MoveFirst()
            Do While Not rstpin.EOF
                ' An entry with no table is deleted at once. One with a table is kept whenever
                ' chk_ValidPincode returns True, which is always the case below its threshold.
                curpin = Get_PincodeTbl(rstpin.Fields("List").Value, False)
                If Trim(curpin) <> "" Then
                    If chk_ValidPincode(curpin, rstpin.Fields("List").Value) = False Then
                        ' The delete matches on the List value, so every duplicate of an invalid
                        ' pincode goes at the same time.
                        conUserList.Execute("delete from pinlist where list='" & Replace(rstpin.Fields("List").Value.ToString, "'", "''") & "'")
                    End If
                Else
                    conUserList.Execute("delete from pinlist where list='" & Replace(rstpin.Fields("List").Value.ToString, "'", "''") & "'")
                End If
                rstpin.MoveNext()
            Loop
        End If

        If rstpin.State = ADODB.ObjectStateEnum.adStateOpen Then rstpin.Close()
        If conUserList.State = ADODB.ObjectStateEnum.adStateOpen Then conUserList.Close()
        conUserList = Nothing
        Exit Sub
chkerror:
        UserListmdbPath = (Err.Description & Space(TokenStatistics) & "DeleteInvalid_PincodesInUserlist")
        msglog(UserListmdbPath, False, True)
        close_recordsetcommon(rstpin, 0, 0, False)
        close_adodbconnection_common(conUserList, True)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns True only when GST_Software is 0, the URL contains the fixed host text and today is
    ''' not before the cut-off date in the code. Every other case, errors included, returns False.
    ''' </summary>
    Public Function CheckIncometaxwebsiteBlocked(ByVal URL As String) As Boolean
        'Income tax website blocked in offline utility
        On Error GoTo chkerror

        If GST_Software = 0 Then
            ' vbTextCompare makes the host match ignore case.
            If (InStr(1, URL, "incometaxindiaefiling.gov", vbTextCompare) > 0) Then
                ' Both dates are formatted and parsed back before DateDiff counts whole days, so
                ' the cut-off day itself already counts as blocked.
                If DateDiff(DateInterval.Day, CDate(VB6.Format("01-06-2021", "dd-mmm-yyyy")), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) >= 0 Then
                    ' The message is shown only when CheckWebfeatureBlocked returns False, but the
                    ' URL is reported as blocked either way.
                    If Not CheckWebfeatureBlocked("incometaxindiaefiling.gov", "") Then
                        MsgWelrezo("2195", "", "", "")
                    End If
                    Return True
                End If
            End If
        End If

        Exit Function
chkerror:
        CheckIncometaxwebsiteBlocked = False
        msglog(Err.Description & Space(TokenStatistics) & "CheckIncometaxwebsiteBlocked", False, True)
    End Function


End Module
