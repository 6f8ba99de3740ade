' Maintains per-window field definitions held in mainwindow and subwindow rows, whose text fields
' are stored in the form produced by Encrypt(...,0). convert_to_input_set_back takes one column
' out of a row's input list and moves the pieces of its value field into the rowhide, output and
' formula fields. settings_update_to_db writes a setting for pairs of index and column, and splits
' a row that is shared by several statuses so that only the given status gets the new value. It
' can also mirror those writes into a second MDB. CheckFieldvalid checks a year against a range
' read from the formula table, and textbox_to_label_alignment_convertion maps TextBox alignment to
' Label alignment.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D

Partial Module modFunction3
	
	''' <summary>
	''' Returns True only after the matched row is updated. It stays False when no row matches, when
	''' inpcol is not in the row's input list, or when an error occurs. inpcol is ByRef, so the
	''' caller's variable is left holding its encoded form.
	''' </summary>
	Public Function convert_to_input_set_back(ByRef wind_name As String, ByRef indexval As String, ByRef inpcol As String, ByRef strstatuschr As String, ByRef conconvert As ADODB.Connection) As Boolean
		On Error GoTo ErrHand
		Dim RecConvert As ADODB.Recordset
		RecConvert = New ADODB.Recordset
		Dim i As Integer
		Dim arr_inp As String()

		Dim delimit, inpcol_val, convertfield, dlimit_inpcol, strvalidtemp As String
		Dim strvalid_arr(,) As String
		Dim arr_val As String
        Dim arr_valid As String()

        Dim upperlimit As Integer

        ' From here on, inpcol is compared against the stored, encoded entries, so it must be
        ' encoded before the lookup and the loop.
        inpcol = Encrypt(inpcol, 0)


        If wind_name = "MAIN" Then
            ' The status test uses InStr, so any row whose encoded status list contains the
            ' encoded status character matches. Only the first such row is changed.
            RecConvert.Open("select * from mainwindow where index='" & Replace(Encrypt(indexval, 0), "'", "''") & "' and Instr(1,status,'" & Replace(Encrypt(strstatuschr, 0), "'", "''") & "')>0", conconvert, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Else
            RecConvert.Open("select * from subwindow where trim(fieldname)='" & Replace(wind_name, "'", "''") & "' and trim(index)='" & Replace(Encrypt(indexval, 0), "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(strstatuschr, 0), "'", "''") & "')>0", conconvert, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        End If
        If RecConvert.BOF = False And RecConvert.EOF = False Then
            RecConvert.MoveFirst()
            arr_val = RecConvert.Fields("input").Value

            arr_val = Trim(arr_val)

            ' The exact list membership is checked here, before anything is rewritten. This keeps
            ' a partial match on a longer entry from causing any change.
            If Array.IndexOf(Split(arr_val, Encrypt(",", 0)), inpcol) < 0 Then
                RecConvert.Close()

                RecConvert = Nothing
                Exit Function
            End If

            delimit = ","
            delimit = Encrypt(delimit, 0)

            ' Builds the separator spec for str_cut, with the encoded brackets passed along. The
            ' code then treats the cut inputvalidation entries as aligned index-for-index with the
            ' input entries.
            strvalid_arr = form_SepCutArgArr("Sepcut", delimit, Encrypt("[", 0), Encrypt("]", 0))

            dlimit_inpcol = "-"

            dlimit_inpcol = Encrypt(dlimit_inpcol, 0)
            arr_inp = Split(arr_val, delimit)
            ' Split("") yields one empty element, so upperlimit is set to -1 to make the loop
            ' below do nothing for an empty input field.
            If arr_val = "" Then
                upperlimit = -1
            Else
                upperlimit = UBound(arr_inp)
            End If

            arr_val = Trim(RecConvert.Fields("inputvalidation").Value)
            arr_valid = str_cut(strvalid_arr, arr_val, -1)

            Dim incx As Integer
            Dim removedidx As Integer = -1
            ' Each entry equal to inpcol is replaced by the encoded "-" placeholder, in both
            ' lists. removedidx keeps the last match.
            For incx = 0 To upperlimit
                If inpcol = arr_inp(incx) Then
                    arr_inp(incx) = dlimit_inpcol
                    arr_valid(incx) = dlimit_inpcol
                    removedidx = incx
                End If
            Next incx

            convertfield = Join(arr_inp, delimit)

            ' Drops the placeholder together with one neighbouring delimiter. In plain form,
            ' "A,B,C" without B becomes "A,-,C" and then "A,C". "A,B" without B becomes "A,-" and
            ' falls to the ElseIf, giving "A". A lone "B" leaves just "-".
            If InStr(1, convertfield, dlimit_inpcol & delimit) > 0 Then
                convertfield = Replace(convertfield, dlimit_inpcol & delimit, "")
            ElseIf InStr(1, convertfield, delimit & dlimit_inpcol) > 0 Then
                convertfield = Replace(convertfield, delimit & dlimit_inpcol, "")
            End If
            RecConvert.Fields("input").Value = convertfield

            strvalidtemp = Join(arr_valid, delimit)
            ' When the validation list has a single entry, it is kept as the placeholder rather
            ' than emptied. Otherwise the matched entry is removed by position.
            If removedidx >= 0 And UBound(arr_valid) > 0 Then
                Dim lstvalid As New System.Collections.Generic.List(Of String)(arr_valid)
                lstvalid.RemoveAt(removedidx)
                strvalidtemp = Join(lstvalid.ToArray(), delimit)
            End If
            RecConvert.Fields("inputvalidation").Value = strvalidtemp

            arr_val = Trim(RecConvert.Fields("value").Value)
            strvalidtemp = ""
            convertfield = ""

            delimit = "#"
            delimit = Encrypt(delimit, 0)
            ' Parses value as base#formula&rowhide, using encoded separators. In plain form,
            ' "X#F&R" gives base "X", strvalidtemp "F" and convertfield "R". "X#F" gives "X" and
            ' "F". A value without "#" stays whole. A blank value or "-" becomes the placeholder.
            If arr_val <> "" And arr_val <> Encrypt("-", 0) Then
                If InStr(1, arr_val, delimit) > 0 Then
                    If InStr(1, arr_val, Encrypt("&", 0)) > 0 Then
                        strvalidtemp = Mid(arr_val, InStr(1, arr_val, delimit) + 1, InStr(1, arr_val, Encrypt("&", 0)) - (InStr(1, arr_val, delimit) + 1))
                        convertfield = Mid(arr_val, InStr(1, arr_val, Encrypt("&", 0)) + 1)
                        arr_val = Mid(arr_val, 1, InStr(1, arr_val, delimit) - 1)
                    Else
                        strvalidtemp = Mid(arr_val, InStr(1, arr_val, delimit) + 1)
                        arr_val = Mid(arr_val, 1, InStr(1, arr_val, delimit) - 1)
                    End If
                End If
            Else
                arr_val = Encrypt("-", 0)
            End If
            Dim str_row As String
            str_row = ""

            ' The old rowhide, unless it is blank, null or the placeholder, is appended to the
            ' base after an encoded "|". For example, value "X#F&R" with rowhide "H" ends as value
            ' "X|H" and rowhide "R".
            If Not IsDBNull(RecConvert.Fields("rowhide").Value) AndAlso Trim(RecConvert.Fields("rowhide").Value) <> "" Then
                If Not Trim(RecConvert.Fields("rowhide").Value) = Encrypt("-", 0) Then
                    str_row = Encrypt("|", 0) & RecConvert.Fields("rowhide").Value
                End If
            Else
                str_row = ""
            End If
            If Trim(convertfield) = "" Then
                convertfield = Encrypt("-", 0)
            End If

            RecConvert.Fields("rowhide").Value = convertfield

            arr_val = arr_val & str_row

            If Trim(arr_val) <> "" Then
                RecConvert.Fields("value").Value = arr_val
            Else
                RecConvert.Fields("value").Value = Encrypt("-", 0)
            End If

            ' The removed column is appended to the output list, or starts that list when the list
            ' is null or the placeholder.
            If IsDBNull(RecConvert.Fields("output").Value) = True OrElse Trim(RecConvert.Fields("output").Value) = Encrypt("-", 0) Then
                RecConvert.Fields("output").Value = inpcol
            Else
                RecConvert.Fields("output").Value = RecConvert.Fields("output").Value & Encrypt(",", 0) & inpcol
            End If

            ' An existing formula always gets an encoded "\" separator, even when strvalidtemp is
            ' empty. An empty formula gets the extracted part, or the placeholder if there is
            ' none.
            If IsDBNull(RecConvert.Fields("formula").Value) = True OrElse Trim(RecConvert.Fields("formula").Value) = Encrypt("-", 0) Then
                If strvalidtemp = "" Then
                    RecConvert.Fields("formula").Value = Encrypt("-", 0)
                Else
                    RecConvert.Fields("formula").Value = strvalidtemp
                End If
            Else
                RecConvert.Fields("formula").Value = RecConvert.Fields("formula").Value & Encrypt("\", 0) & strvalidtemp
            End If
            RecConvert.Update()
            convert_to_input_set_back = True
        End If
        RecConvert.Close()

        RecConvert = Nothing
		Exit Function
' Logs the error with the routine's name and closes the recordset. The function then returns
' whatever value it held at that point.
ErrHand: 
        msglog(Err.Description & Space(TokenStatistics) & "convert_to_input_set_back", False, True)
        close_recordsetcommon(RecConvert, 0, 0, True)
 End Function
    ''' <summary>
    ''' indx and colnam are parallel comma-separated lists, processed pair by pair and stopping when
    ''' either list runs out. The result is True if any pair caused a write.
    ''' </summary>
    Public Function settings_update_to_db(ByRef cur_con As ADODB.Connection, wind_name As String, indx As String, _
                                            colnam As String, str_status As String, strvalue As String, Optional ByVal FromOTP As Boolean = False) As Boolean
        On Error GoTo ErrHand
        Dim RsStatus As ADODB.Recordset
        Dim RsStatus_formula As ADODB.Recordset
        Dim recwind As ADODB.Recordset
        Dim RsStatus_Read As ADODB.Recordset
        RsStatus = New ADODB.Recordset
        RsStatus_formula = New ADODB.Recordset
        recwind = New ADODB.Recordset
        RsStatus_Read = New ADODB.Recordset
        Dim convertfield, retstr_status, retstr_val, str_stat_convertfield, arrstrn As String
        Dim Conn_formula As ADODB.Connection
        Conn_formula = New ADODB.Connection
        Dim openyearhigher As Boolean
        Dim MainIn_dbmaininAppData_dbmainInLocalAppdata As Boolean
        Dim incx As Integer
        ' With several indexes, rows whose current decoded value is blank or "-" are skipped.
        ' Those columns are left untouched.
        If InStr(1, indx, ",") > 0 Then
            openyearhigher = True
        End If
        wind_name = UCase(Trim(wind_name))
        Dim indexarr As String
        Dim colnamarr As String
        Dim str_status_fornand As String
        Dim Dbpath_main As String
        indexarr = Trim(indx) & ","
        colnamarr = UCase(Trim(colnam)) & ","
        str_status = UCase(Trim(str_status))

        ' The mirror MDB is opened only for MAIN, when dbmainInLocalAppdata is set and the call is
        ' not FromOTP, and when ay_First_part is at least the range's start year minus two. Its
        ' path is built from curdir1 and parts of AssYear.
        If dbmainInLocalAppdata = True And FromOTP = False Then

            If wind_name = "MAIN" Then
                str_status_fornand = "2024-2025"
                If ay_First_part >= Val(Mid(str_status_fornand, 1, 4)) - 2 Then
                    Dbpath_main = curdir1 + "\dbmain\main" & Mid(AssYear, 3, 2) & Mid(AssYear, 8) & ".mdb"
                    OpenCon_ReadonlyMdb(Conn_formula, Dbpath_main, True, False, -1, False, False, 0)
                    MainIn_dbmaininAppData_dbmainInLocalAppdata = True
                End If
            End If
        End If

        ' Trailing commas were added to both lists, so every item, including the last, is found by
        ' the same InStr/Mid scan.
        While InStr(1, indexarr, ",") > 0 And InStr(1, colnamarr, ",") > 0

            indx = Mid(indexarr, 1, InStr(1, indexarr, ",") - 1)
            colnam = Mid(colnamarr, 1, InStr(1, colnamarr, ",") - 1)


            If wind_name = "MAIN" Then

                recwind.Open("select * from mainwindow where trim(index)='" & Replace(Encrypt(indx, 0), "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(str_status, 0), "'", "''") & "')>0", cur_con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                If MainIn_dbmaininAppData_dbmainInLocalAppdata = True Then
                    ' Opens the matching row in the mirror database, so that every write below can
                    ' be repeated there.
                    RsStatus.Open("select * from mainwindow where trim(index)='" & Replace(Encrypt(indx, 0), "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(str_status, 0), "'", "''") & "')>0", Conn_formula, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                End If
            Else
                recwind.Open("select * from subwindow where trim(fieldname)='" & Replace(wind_name, "'", "''") & "' and trim(index)='" & Replace(Encrypt(indx, 0), "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(str_status, 0), "'", "''") & "')>0", cur_con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            End If
            If recwind.EOF = False And recwind.BOF = False Then
                retstr_status = recwind.Fields("Status").Value
                retstr_status = Encrypt(retstr_status, 1)

                retstr_val = recwind.Fields(colnam).Value
                retstr_val = Encrypt(retstr_val, 1)

                ' This branch is empty on purpose, so that the row is left unchanged.
                If openyearhigher = True And (Trim(retstr_val) = "" Or Trim(retstr_val) = "-") Then

                Else
                    ' A row whose status list is exactly this status is updated in place.
                    ' Otherwise, this status is taken out of the row's list and gets its own row.
                    If UCase(Trim(retstr_status)) = str_status Then
                        recwind.Fields(colnam).Value = Encrypt(strvalue, 0)
                        recwind.Update()
                        If MainIn_dbmaininAppData_dbmainInLocalAppdata = True Then
                            RsStatus.Fields(colnam).Value = Encrypt(strvalue, 0)
                            RsStatus.Update()
                        End If
                        settings_update_to_db = True
                    Else
                        retstr_status = retstr_status & ","

                        str_stat_convertfield = ""
                        ' Rebuilds the status list without str_status. For example, "A,B" with
                        ' status "B" leaves "A" on this row, and a copy with status "B" carries
                        ' the new value. If nothing remains, for example "B,B", no write happens.
                        While InStr(1, retstr_status, ",") > 0

                            arrstrn = UCase(Trim(Mid(retstr_status, 1, InStr(1, retstr_status, ",") - 1)))
                            If arrstrn <> str_status Then
                                str_stat_convertfield = str_stat_convertfield & arrstrn & ","
                            End If
                            retstr_status = Mid(retstr_status, InStr(1, retstr_status, ",") + 1)
                        End While
                        If str_stat_convertfield <> "" Then
                            str_stat_convertfield = Mid(str_stat_convertfield, 1, Len(str_stat_convertfield) - 1)
                            recwind.Fields("Status").Value = Encrypt(str_stat_convertfield, 0)
                            recwind.Update()
                            If MainIn_dbmaininAppData_dbmainInLocalAppdata = True Then
                                RsStatus.Fields("Status").Value = Encrypt(str_stat_convertfield, 0)
                                RsStatus.Update()
                            End If
                            If wind_name = "MAIN" Then
                                RsStatus_formula.Open("select * from mainwindow", cur_con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                                If MainIn_dbmaininAppData_dbmainInLocalAppdata = True Then
                                    RsStatus_Read.Open("select * from mainwindow", Conn_formula, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                                End If
                            Else
                                RsStatus_formula.Open("select * from subwindow", cur_con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                            End If

                            ' Copies the fields by position, so the target table's column order
                            ' must match recwind's. The copy then gets its own status and the new
                            ' value.
                            RsStatus_formula.AddNew()

                            For incx = 0 To recwind.Fields.Count - 1
                                RsStatus_formula.Fields(incx).Value = recwind.Fields(incx).Value
                            Next incx
                            RsStatus_formula.Fields("status").Value = Encrypt(str_status, 0)
                            RsStatus_formula.Fields(colnam).Value = Encrypt(strvalue, 0)
                            RsStatus_formula.Update()
                            RsStatus_formula.Close()

                            If MainIn_dbmaininAppData_dbmainInLocalAppdata = True Then

                                ' Repeats the same insert in the mirror database, also copying
                                ' from recwind's fields.
                                RsStatus_Read.AddNew()

                                For incx = 0 To recwind.Fields.Count - 1
                                    RsStatus_Read.Fields(incx).Value = recwind.Fields(incx).Value
                                Next incx
                                RsStatus_Read.Fields("status").Value = Encrypt(str_status, 0)
                                RsStatus_Read.Fields(colnam).Value = Encrypt(strvalue, 0)
                                RsStatus_Read.Update()
                                RsStatus_Read.Close()

                            End If
                            settings_update_to_db = True
                        End If
                    End If
                End If
            End If
            ' Both per-pair recordsets are closed, so they can be reopened with the next index in
            ' the next pass.
            recwind.Close()
            If RsStatus.State = 1 Then RsStatus.Close()

            indexarr = Mid(indexarr, InStr(1, indexarr, ",") + 1)
            colnamarr = Mid(colnamarr, InStr(1, colnamarr, ",") + 1)
        End While
        If recwind.State = 1 Then recwind.Close()

        recwind = Nothing
        If RsStatus_formula.State = 1 Then RsStatus_formula.Close()

        RsStatus_formula = Nothing

        If MainIn_dbmaininAppData_dbmainInLocalAppdata = True Then
            If RsStatus.State = 1 Then RsStatus.Close()

            RsStatus = Nothing
            If RsStatus_Read.State = 1 Then RsStatus_Read.Close()

            RsStatus_Read = Nothing
        End If

        close_adodbconnection_common(Conn_formula, True)

        Exit Function
' Closes every recordset and the mirror connection. If pairs were processed before the error,
' their writes stay in place.
ErrHand:
        msglog(Err.Description & Space(TokenStatistics) & "settings_update_to_db", False, True)
        close_recordsetcommon(recwind, 0, 0, True)
        close_recordsetcommon(RsStatus_formula, 0, 0, True)
        close_recordsetcommon(RsStatus, 0, 0, True)
        close_recordsetcommon(RsStatus_Read, 0, 0, True)
        close_adodbconnection_common(Conn_formula, True)
    End Function
''' <summary>
''' Returns True when the field's stored year range is empty, or when the year taken from the first
''' four characters of ay falls in that range. It returns False otherwise, and also on any error,
''' including when the ZeroReplace row is missing.
''' </summary>
Public Function CheckFieldvalid(ByRef ay As String, ByRef fieldname As String) As Boolean
		On Error GoTo ErrHand
		Dim RecCheck As ADODB.Recordset
		Dim strvalue As String
		strvalue = ""
		RecCheck = New ADODB.Recordset
		CheckFieldvalid = False

		' fieldname is used directly as the column name, and the range is read from the single row
		' keyed ZeroReplace.
		RecCheck.Open("select " & fieldname & " from " & Formula_Tbl & " where AssesseeKey='ZeroReplace'", conothers, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        If IsDBNull(RecCheck.Fields("" & fieldname & "").Value) = False Then
            strvalue = RecCheck.Fields("" & fieldname & "").Value
        End If

        RecCheck.Close()

        ' An empty or null range means the field applies to every year.
        If Trim(strvalue) = "" Then
            CheckFieldvalid = True
        Else
            ' Val turns non-numeric leading text into 0, and that 0 is then passed to
            ' YearRangeValied.
            If YearRangeValied(Val(Mid(ay, 1, 4)), strvalue) = True Then
                CheckFieldvalid = True
            End If
        End If
        Exit Function
ErrHand:
        msglog(Err.Description & Space(TokenStatistics) & "CheckFieldvalid", False, True)
        close_recordsetcommon(RecCheck, 0, 0, False)
    End Function

    ''' <summary>
    ''' Maps the three HorizontalAlignment values to the top row of ContentAlignment. If an error
    ''' occurs, the function returns the enum's default value.
    ''' </summary>
    Public Function textbox_to_label_alignment_convertion(ByVal txt1 As System.Windows.Forms.TextBox) As System.Drawing.ContentAlignment
        On Error GoTo ErrHand

        Select Case txt1.TextAlign
            Case Windows.Forms.HorizontalAlignment.Center
                Return Drawing.ContentAlignment.TopCenter
            Case Windows.Forms.HorizontalAlignment.Left
                Return Drawing.ContentAlignment.TopLeft
            Case Windows.Forms.HorizontalAlignment.Right
                Return Drawing.ContentAlignment.TopRight
        End Select

        Exit Function
ErrHand:
        msglog(Err.Description & Space(TokenStatistics) & "textbox_to_label_alignment_convertion", False, True)

    End Function

End Module
