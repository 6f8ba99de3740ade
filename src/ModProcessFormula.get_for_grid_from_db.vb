' Builds one tab-delimited grid row from the current record of an ADODB recordset that describes a
' form field, passing each column value through Encrypt with mode 1 before joining them. sw_flag
' picks the layout: 0 for main-window fields, 1 for sub-window fields, whose names may hold
' several parts split by '#' or '%k%' and spread over the leading columns. Shared state is read
' and written along the way: ay_First_part and GST_Software choose year- and window-specific
' handling, and samecolwidth is set to True when a multi-part name is met. Failures go to msglog,
' or, when from_vc is True, are retried and then reported through ErrWhileMinorVerConv and
' SpecialErrorMsgLog.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB

Partial Module ModProcessFormula

    ''' <summary>
    ''' Only the current row of rs1 is read; the recordset is never moved. The result is a String
    ''' held in an Object, and any sw_flag other than 0 or 1 leaves it unassigned, so Nothing is
    ''' returned.
    ''' </summary>
    Function get_for_grid_from_db(ByRef rs1 As ADODB.Recordset, Optional ByRef sw_flag As Byte = 0, Optional ByRef winname As String = "", Optional ByRef ErrWhileMinorVerConv As Byte = 0, Optional ByRef from_vc As Boolean = False) As Object

        On Error GoTo ErrHandler
        Dim fieldname As String = ""
        Dim fml As String = ""
        Dim fmlflow As String = ""
        Dim rowh As String = ""
        Dim isub As String = ""
        Dim rw As String = ""
        Dim tmp As String = ""
        Dim rrwh As String = ""
        Dim i, j, k As Integer
        Dim p As Integer
        Dim y As String
        ' Retry counter for the error handler; it starts at 0 on each call and keeps its value
        ' across Resume because that stays inside the same call.
        Dim x As Byte
        Dim scflag As String = ""
        Dim S_array_size, start_pos, find_new_pos, sub_len As Integer
        Dim found_string As String
        ' Holds the split parts of a sub-window name, filled from index 1; slot 0 is not used.
        Dim temp() As String = New String(60) {}
        Dim add_sub As String = ""

        Dim fml1c As String
        Dim fml1_flow As String
        Dim rwh As String
        Dim rrwh1 As String
        Dim outsubg As String
        Dim P_offset As Integer
        ' Number of name parts placed in the leading columns before the record fields; any further
        ' parts go to the end of the row.
        S_array_size = 5
        If sw_flag = 0 Then
            ' Each of these four text fields stays blank when it is empty or just '-'; otherwise
            ' every '@F' becomes '@'. Trim only drives the test, so the stored text keeps its
            ' spaces.
            If Trim(Encrypt(rs1.Fields("formula").Value, 1)) <> "" And Trim(Encrypt(rs1.Fields("formula").Value, 1)) <> "-" Then
                fml = Replace(Encrypt(rs1.Fields("formula").Value, 1), "@F", "@")
            End If
            If Trim(Encrypt(rs1.Fields("formulaflow").Value, 1)) <> "" And Trim(Encrypt(rs1.Fields("formulaflow").Value, 1)) <> "-" Then
                fmlflow = Replace(Encrypt(rs1.Fields("formulaflow").Value, 1), "@F", "@")
            End If
            If Trim(Encrypt(rs1.Fields("rowhide").Value, 1)) <> "" And Trim(Encrypt(rs1.Fields("rowhide").Value, 1)) <> "-" Then
                rowh = Replace(Encrypt(rs1.Fields("rowhide").Value, 1), "@F", "@")
            End If
            If Trim(Encrypt(rs1.Fields("reportrowhide").Value, 1)) <> "" And Trim(Encrypt(rs1.Fields("reportrowhide").Value, 1)) <> "-" Then
                rrwh = Replace(Encrypt(rs1.Fields("reportrowhide").Value, 1), "@F", "@")
            End If
            ' reportcolumnorder is always copied, even when it is '-', and gets the '@F' rewrite
            ' only from 2023 on.
            rw = Encrypt(rs1.Fields("reportcolumnorder").Value, 1)

            If ay_First_part >= 2023 Then
                If Trim(rw) = "" OrElse Trim(rw) = "-" Then
                Else
                    rw = Replace(rw, "@F", "@")
                End If
            End If

            ' underline follows the same rule as reportcolumnorder.
            tmp = Encrypt(rs1.Fields("underline").Value, 1)

            If ay_First_part >= 2023 Then
                If Trim(tmp) = "" OrElse Trim(tmp) = "-" Then
                Else
                    tmp = Replace(tmp, "@F", "@")
                End If
            End If

            ' Both markers are removed here rather than shortened, e.g. '@F12@3' becomes '12@3'
            ' and then '123'.
            If Trim(Encrypt(rs1.Fields("showoutput").Value, 1)) <> "" And Trim(Encrypt(rs1.Fields("showoutput").Value, 1)) <> "-" Then
                isub = Replace(Encrypt(rs1.Fields("showoutput").Value, 1), "@F", "")
                'added on 5.2.2002
                isub = Replace(isub, "@", "")
            End If
            ' A display value of '*' marks a shown field, which gets a heading and a fold column;
            ' other rows start with empty columns.
            Dim tmp_display As String = Encrypt(rs1.Fields("display").Value, 1)
            If Trim(tmp_display) = "*" Then
                p = 1

                ' A '#' in the name marks a multi-part heading. The trimmed name goes to
                ' columnheadings and its result leads the row, followed by two blank slots instead
                ' of the six used for a plain name.
                If InStr(p, Encrypt(rs1.Fields("fieldname").Value, 1), "#") > 0 Then
                    samecolwidth = True

                    fieldname = columnheadings(Trim(Encrypt(rs1.Fields("fieldname").Value, 1)))
                    fieldname = fieldname & vbTab & " " & vbTab & " " & vbTab & Encrypt(rs1.Fields("Index").Value, 1) & vbTab & Encrypt(rs1.Fields("display").Value, 1) & vbTab & Encrypt(rs1.Fields("fieldtype").Value, 1) & vbTab & Encrypt(rs1.Fields("input").Value, 1) & vbTab & Encrypt(rs1.Fields("output").Value, 1) & vbTab & fml & "" & vbTab & Encrypt(rs1.Fields("category").Value, 1) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value, 1) & vbTab & Encrypt(rs1.Fields("outputvalidation").Value, 1) & vbTab & Encrypt(rs1.Fields("subwindow").Value, 1) & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value, 1) & vbTab & Encrypt(rs1.Fields("value").Value, 1) & vbTab & fmlflow & vbTab & rowh & vbTab & isub & vbTab & Encrypt(rs1.Fields("messages").Value, 1) & vbTab & rw & vbTab & tmp & vbTab & Encrypt(rs1.Fields("Space").Value, 1) & vbTab & Encrypt(rs1.Fields("changedtext").Value, 1) & vbTab & Encrypt(rs1.Fields("subinmain").Value, 1) & vbTab & rrwh & vbTab & Encrypt(rs1.Fields("Summary").Value, 1)
                Else
                    fieldname = fieldname & Encrypt(rs1.Fields("fieldname").Value, 1) & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & Encrypt(rs1.Fields("Index").Value, 1) & vbTab & Encrypt(rs1.Fields("display").Value, 1) & vbTab & Encrypt(rs1.Fields("fieldtype").Value, 1) & vbTab & Encrypt(rs1.Fields("input").Value, 1) & vbTab & Encrypt(rs1.Fields("output").Value, 1) & vbTab & fml & (vbTab) & Encrypt(rs1.Fields("category").Value, 1) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value, 1) & vbTab & Encrypt(rs1.Fields("outputvalidation").Value, 1) & vbTab & Encrypt(rs1.Fields("subwindow").Value, 1) & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value, 1) & vbTab & Encrypt(rs1.Fields("value").Value, 1) & vbTab & fmlflow & vbTab & rowh & vbTab & isub & vbTab & Encrypt(rs1.Fields("messages").Value, 1) & vbTab & rw & vbTab & tmp & vbTab & Encrypt(rs1.Fields("Space").Value, 1) & vbTab & Encrypt(rs1.Fields("changedtext").Value, 1) & vbTab & Encrypt(rs1.Fields("subinmain").Value, 1) & vbTab & rrwh & vbTab & Encrypt(rs1.Fields("Summary").Value, 1)
                End If
                ' Every shown row gets a leading column, '-' when foldflag is '1' and empty
                ' otherwise, so shown rows line up with one another.
                If Trim(Encrypt(rs1.Fields("foldflag").Value, 1)) = "1" Then
                    get_for_grid_from_db = "-" & vbTab & fieldname
                Else
                    get_for_grid_from_db = vbTab & fieldname
                End If
            Else
                ' fieldname is still empty here, so the row opens with an empty column, and the
                ' subwindow column is forced to '-'.
                get_for_grid_from_db = fieldname & vbTab & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & Encrypt(rs1.Fields("Index").Value, 1) & vbTab & Encrypt(rs1.Fields("display").Value, 1) & vbTab & Encrypt(rs1.Fields("fieldtype").Value, 1) & vbTab & Encrypt(rs1.Fields("input").Value, 1) & vbTab & Encrypt(rs1.Fields("output").Value, 1) & vbTab & fml & vbTab & Encrypt(rs1.Fields("category").Value, 1) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value, 1) & vbTab & Encrypt(rs1.Fields("outputvalidation").Value, 1) & vbTab & "-" & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value, 1) & vbTab & Encrypt(rs1.Fields("value").Value, 1) & vbTab & fmlflow & vbTab & rowh & vbTab & isub & vbTab & Encrypt(rs1.Fields("messages").Value, 1) & vbTab & rw & vbTab & tmp & vbTab & Encrypt(rs1.Fields("Space").Value, 1) & vbTab & Encrypt(rs1.Fields("changedtext").Value, 1) & vbTab & Encrypt(rs1.Fields("subinmain").Value, 1) & vbTab & rrwh & vbTab & Encrypt(rs1.Fields("Summary").Value, 1)
            End If
        ElseIf sw_flag = 1 Then
            ' Sub-window layout: subwindowformulaflow, the '$' suffix and the messages prefix take
            ' the columns that the main layout uses for outputvalidation, subwindow and messages.
            If Trim(Encrypt(rs1.Fields("display").Value, 1)) = "*" Then
                tmp = Encrypt(rs1.Fields("subfieldname").Value, 1)
                fml1c = ""
                add_sub = RTrim(tmp)
                ' When both delimiters appear, '%k%' wins, because each pass checks for it first.
                If InStr(1, add_sub, "#") > 0 Or InStr(1, add_sub, "%k%") > 0 Then
                    start_pos = 1
                    i = 1
                    samecolwidth = True
                    sub_len = Len(add_sub) + 1

                    ' Worked example with 'A#B#C': sub_len is 6; pass one cuts 'A' and sets j to
                    ' 3, Next moves it to 4; pass two cuts 'B' and j ends at 6; pass three finds
                    ' no '#', takes 'C' to the end, and j goes past 6, so p becomes 3.
                    For j = start_pos To sub_len
                        find_new_pos = start_pos
                        If InStr(1, add_sub, "%k%") > 0 Then

                            k = InStr(find_new_pos, add_sub, "%k%")
                            ' With no delimiter left, k is pushed past the end so Mid takes the
                            ' rest of the text.
                            If k = 0 Then k = sub_len + Len("%k%")
                        Else
                            k = InStr(find_new_pos, add_sub, "#")
                            If k = 0 Then k = sub_len + 1
                        End If

                        temp(i) = Mid(add_sub, find_new_pos, k - find_new_pos)
                        If k = 0 Then
                            Exit For
                        End If
                        If InStr(1, add_sub, "%k%") > 0 Then
                            start_pos = k + Len("%k%")
                        Else
                            start_pos = k + 1
                        End If

                        ' Moving j to the next start lets the For loop stop once the cut position
                        ' passes the end of the text.
                        j = start_pos
                        i = i + 1

                    Next j
                    p = i - 1

                    fieldname = ""
                    add_sub = ""
                    add_sub = Encrypt(rs1.Fields("messages").Value, 1)
                    fml1c = add_sub

                    ' The '$' split applies only to the GST windows when GST_Software is 1, or to
                    ' window 92E from 2020 when GST_Software is 0; otherwise scflag stays empty.
                    If (GST_Software = 1 And (UCase(Trim(winname)) = "GST" Or UCase(Trim(winname)) = "GSTANNUAL" Or UCase(Trim(winname)) = "GSTCOMPOSITION")) Or (GST_Software = 0 And UCase(Trim(winname)) = "92E" And ay_First_part >= 2020) Then
                        ' Example: for 'abc$xy', '$' is at 4, so P_offset is 5; found_string
                        ' becomes 'abc' and scflag becomes Mid(s, 5, 1), which is 'x'.
                        P_offset = InStr(1, fml1c, "$") + 1

                        If P_offset > 1 Then
                            scflag = Mid(fml1c, P_offset, Len(fml1c) - P_offset)
                            found_string = Mid(fml1c, 1, P_offset - 2)
                        Else
                            found_string = fml1c
                            scflag = ""
                        End If
                    Else
                        found_string = fml1c
                    End If


                    ' Unlike the sw_flag 0 path, these formula fields are used as read, without
                    ' the '@F' rewrite or the blank and '-' check.
                    add_sub = Encrypt(rs1.Fields("formula").Value, 1)
                    fml1c = add_sub

                    add_sub = Encrypt(rs1.Fields("formulaflow").Value, 1)
                    fml1_flow = add_sub

                    add_sub = Encrypt(rs1.Fields("rowhide").Value, 1)
                    rwh = add_sub

                    add_sub = Encrypt(rs1.Fields("reportrowhide").Value, 1)
                    rrwh1 = add_sub

                    add_sub = Encrypt(rs1.Fields("showoutput").Value, 1)
                    outsubg = add_sub
                    ' The leading section always takes five slots. For p = 3, three parts are
                    ' written and the j = 3 To 4 loop adds two empty columns; for p = 5 that loop
                    ' adds none.
                    If p <= 5 Then
                        For j = 1 To p
                            fieldname = fieldname & vbTab & temp(j)
                        Next j
                        For j = p To 4
                            fieldname = fieldname & vbTab
                        Next j

                        get_for_grid_from_db = fieldname & vbTab & " " & vbTab & " " & vbTab & Encrypt(rs1.Fields("Index").Value, 1) & vbTab & Encrypt(rs1.Fields("display").Value, 1) & vbTab & Encrypt(rs1.Fields("fieldtype").Value, 1) & vbTab & Encrypt(rs1.Fields("input").Value, 1) & vbTab & Encrypt(rs1.Fields("output").Value, 1) & vbTab & fml1c & vbTab & Encrypt(rs1.Fields("category").Value, 1) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value, 1) & vbTab & Encrypt(rs1.Fields("subwindowformulaflow").Value, 1) & vbTab & scflag & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value, 1) & vbTab & Encrypt(rs1.Fields("value").Value, 1) & vbTab & fml1_flow & vbTab & rwh & vbTab & outsubg & vbTab & found_string & vbTab & Encrypt(rs1.Fields("reportcolumnorder").Value, 1) & vbTab & Encrypt(rs1.Fields("underline").Value, 1) & vbTab & Encrypt(rs1.Fields("Space").Value, 1) & vbTab & Encrypt(rs1.Fields("changedtext").Value, 1) & vbTab & vbTab & rrwh1 & vbTab & Encrypt(rs1.Fields("subtomain").Value, 1)
                    Else
                        ' With more than five parts, only the first five go at the front; the rest
                        ' are placed after the record fields.
                        For j = 1 To S_array_size
                            fieldname = fieldname & vbTab & temp(j)
                        Next j
                        ' From 2015 on, two extra empty columns come before the record fields,
                        ' which shifts every later column for those years.
                        If ay_First_part >= 2015 Then
                            For j = 1 To 2
                                fieldname = fieldname & vbTab
                            Next j
                        End If

                        fieldname = fieldname & vbTab & Encrypt(rs1.Fields("Index").Value, 1) & vbTab & Encrypt(rs1.Fields("display").Value, 1) & vbTab & Encrypt(rs1.Fields("fieldtype").Value, 1) & vbTab & Encrypt(rs1.Fields("input").Value, 1) & vbTab & Encrypt(rs1.Fields("output").Value, 1) & vbTab & fml1c & vbTab & Encrypt(rs1.Fields("category").Value, 1) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value, 1) & vbTab & Encrypt(rs1.Fields("subwindowformulaflow").Value, 1) & vbTab & scflag & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value, 1) & vbTab & Encrypt(rs1.Fields("value").Value, 1) & vbTab & fml1_flow & vbTab & rwh & vbTab & outsubg & vbTab & found_string & vbTab & Encrypt(rs1.Fields("reportcolumnorder").Value, 1) & vbTab & Encrypt(rs1.Fields("underline").Value, 1) & vbTab & Encrypt(rs1.Fields("Space").Value, 1) & vbTab & Encrypt(rs1.Fields("changedtext").Value, 1) & vbTab & vbTab & rrwh1 & vbTab & Encrypt(rs1.Fields("subtomain").Value, 1)
                        ' These four empty columns go between the record fields and the extra name
                        ' parts, so temp(6) onward sits after them.
                        For j = 1 To 4 'This loop is added here because for the subwindow fields so many columns are missing while opning the folded window, extra blanks are added here. they can be removed after calling the value with number of columns correspounds to the fieldtype and the content is in the array variable temp(j).
                            fieldname = fieldname & vbTab
                        Next j

                        For j = S_array_size + 1 To p
                            fieldname = fieldname & vbTab & temp(j)
                        Next j

                        get_for_grid_from_db = fieldname
                    End If

                Else

                    ' A single-part sub-window name goes whole into the second column, with the
                    ' same '$' handling as the multi-part path.
                    add_sub = ""
                    add_sub = Encrypt(rs1.Fields("messages").Value, 1)
                    fml1c = add_sub

                    If (GST_Software = 1 And (UCase(Trim(winname)) = "GST" Or UCase(Trim(winname)) = "GSTANNUAL" Or UCase(Trim(winname)) = "GSTCOMPOSITION")) Or (GST_Software = 0 And UCase(Trim(winname)) = "92E" And ay_First_part >= 2020) Then
                        P_offset = InStr(1, fml1c, "$") + 1

                        If P_offset > 1 Then
                            scflag = Mid(fml1c, P_offset, Len(fml1c) - P_offset)
                            found_string = Mid(fml1c, 1, P_offset - 2)
                        Else
                            found_string = fml1c
                            scflag = ""
                        End If
                    Else
                        found_string = fml1c
                    End If


                    add_sub = Encrypt(rs1.Fields("formula").Value, 1)
                    fml1c = add_sub

                    add_sub = Encrypt(rs1.Fields("formulaflow").Value, 1)

                    fml1_flow = add_sub

                    add_sub = Encrypt(rs1.Fields("rowhide").Value, 1)
                    rwh = add_sub

                    add_sub = Encrypt(rs1.Fields("reportrowhide").Value, 1)
                    rrwh1 = add_sub

                    add_sub = Encrypt(rs1.Fields("showoutput").Value, 1)
                    outsubg = add_sub

                    get_for_grid_from_db = vbTab & Encrypt(rs1.Fields("subfieldname").Value, 1) & vbTab & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & Encrypt(rs1.Fields("Index").Value, 1) & vbTab & Encrypt(rs1.Fields("display").Value, 1) & vbTab & Encrypt(rs1.Fields("fieldtype").Value, 1) & vbTab & Encrypt(rs1.Fields("input").Value, 1) & vbTab & Encrypt(rs1.Fields("output").Value, 1) & vbTab & fml1c & vbTab & Encrypt(rs1.Fields("category").Value, 1) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value, 1) & vbTab & Encrypt(rs1.Fields("subwindowformulaflow").Value, 1) & vbTab & scflag & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value, 1) & vbTab & Encrypt(rs1.Fields("value").Value, 1) & vbTab & fml1_flow & vbTab & rwh & vbTab & outsubg & vbTab & found_string & vbTab & Encrypt(rs1.Fields("reportcolumnorder").Value, 1) & vbTab & Encrypt(rs1.Fields("underline").Value, 1) & vbTab & Encrypt(rs1.Fields("Space").Value, 1) & vbTab & Encrypt(rs1.Fields("changedtext").Value, 1) & vbTab & vbTab & rrwh1 & vbTab & Encrypt(rs1.Fields("subtomain").Value, 1)

                End If
            Else
                ' For a sub-window field that is not shown, every field is passed through raw,
                ' messages is not split, and the scflag column is left empty.
                get_for_grid_from_db = "" & vbTab & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & Encrypt(rs1.Fields("Index").Value, 1) & vbTab & Encrypt(rs1.Fields("display").Value, 1) & vbTab & Encrypt(rs1.Fields("fieldtype").Value, 1) & vbTab & Encrypt(rs1.Fields("input").Value, 1) & vbTab & Encrypt(rs1.Fields("output").Value, 1) & vbTab & Encrypt(rs1.Fields("formula").Value, 1) & vbTab & Encrypt(rs1.Fields("category").Value, 1) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value, 1) & vbTab & Encrypt(rs1.Fields("subwindowformulaflow").Value, 1) & vbTab & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value, 1) & vbTab & Encrypt(rs1.Fields("value").Value, 1) & vbTab & Encrypt(rs1.Fields("formulaflow").Value, 1) & vbTab & Encrypt(rs1.Fields("rowhide").Value, 1) & vbTab & Encrypt(rs1.Fields("showoutput").Value, 1) & vbTab & Encrypt(rs1.Fields("messages").Value, 1) & vbTab & Encrypt(rs1.Fields("reportcolumnorder").Value, 1) & vbTab & Encrypt(rs1.Fields("underline").Value, 1) & vbTab & Encrypt(rs1.Fields("Space").Value, 1) & vbTab & Encrypt(rs1.Fields("changedtext").Value, 1) & vbTab & vbTab & Encrypt(rs1.Fields("reportrowhide").Value, 1) & vbTab & Encrypt(rs1.Fields("subtomain").Value, 1)
            End If

        End If
        ' Clears the parts array on the normal exit path only; the error path returns without
        ' reaching this line.
        Array.Clear(temp, 0, temp.Length)

        Exit Function

ErrHandler:
        ' Normal callers get a single log entry: the error text, ten spaces, and the function
        ' name.
        If from_vc = False Then
            msglog(Err.Description + Space(10) & "get_for_grid_from_db", False, True)
        Else
            ' Resume runs the failing statement again after a one-second pause; because x counts
            ' 0, 1 and 2, at most three retries happen before the failure is reported.
            If x < 3 Then
                x = x + 1 'MSGBOX KEEP WAITING NOT USED DUE TO SEVERL MSGBOX APP AND CONTINUED AFTER THE TIME WITHOUT OPTION.
                Sleep(1000)
                Resume
            End If
            ' Tells the caller that this row failed. The logged formula strings are filled only on
            ' the sw_flag 0 path, so they are empty when the failure happened before them or under
            ' sw_flag 1.
            ErrWhileMinorVerConv = 1
            y = Err.Description
            SpecialErrorMsgLog(y, "get_for_grid_from_db", "formula:" & fml & ",formulaflow:" & fmlflow & ",rwhide:" & rowh & ",reportrwhide:" & rrwh, Nothing, True, True, False, False, -1)
        End If

    End Function
End Module
