' Fills a grid with one tab-separated row per record of a recordset sorted on its index field. A
' display value of "*" marks a record as a heading row. Every field is read through Encrypt, and
' formula-like fields are rewritten on the way in. Blank or "-" text fields keep "-" as their
' placeholder. Rows are inserted at a running position and each is styled with formatgrid; after
' the loop getheadstartrows runs once and the recordset is closed. On error the sub logs, tries to
' reconnect, and retries the failing statement if the reconnect succeeds.
Imports Microsoft.VisualBasic.Compatibility

Partial Module modFunction


    ''' <summary>
    ''' Win32 message identifier for closing a window; showhead does not reference it.
    ''' </summary>
    Public Const WM_CLOSE As Integer = &H10


    ''' <summary>
    ''' rowcount is the grid position for the first inserted row; since it is ByVal, the increments
    ''' made here don't reach the caller. chkhead only decides whether an empty recordset gets
    ''' logged.
    ''' </summary>
    Public Sub showhead(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal rowcount As Integer, ByVal rs1 As ADODB.Recordset, Optional ByVal chkhead As String = "")
        On Error GoTo err_1
        LockWindowUpdate(-1)
        ' Rewinds a recordset positioned before its first record; an empty one, with EOF and BOF
        ' both true, is left alone.
        If rs1.EOF = False And rs1.BOF = True Then rs1.MoveFirst()
        ' Logs only when ay_First_part is 2024 or more, chkhead isn't "CHKOTHERSOURCE" in any
        ' letter case, and the recordset is empty; the sub then carries on and adds no rows.
        If ay_First_part < 2024 OrElse UCase(chkhead) = "CHKOTHERSOURCE" OrElse Not (rs1.EOF = True And rs1.BOF = True) Then
        Else
            SpecialErrorMsgLog("showhed If Not rs1.EOF = True And rs1.BOF = True Then Else", "Showhed2", "", Nothing, True, False, False, False, -1)
        End If
        Dim ay_str_temp As String
        ' Each insert goes at the next rowcount, so grid rows follow index order.
        rs1.Sort = "index asc"

        Dim category, formula, rowhide, reportrowhide, showout, display, reportrowcolumnorder, underline, headingtext As String

        Dim category1 As String
        ' category1 holds the previous record's display value; seeding it with "*" guarantees the
        ' first record gets a row.
        category1 = "*"
        Dim formulatext, formulaflowtext As String
        Dim variabletext, rowhidetext As String
        Dim displaytext As String
        Dim reportrowhidetext As String

        Dim underlinetext As String
        Dim ay_str_model As String
        While rs1.EOF = False
            ay_str_temp = ""
            ' samecolwidth is module-level and reset for every record, so after the loop it
            ' reflects only the last record.
            samecolwidth = False
            ' Each placeholder is reset to "-" so a blank field doesn't inherit the previous
            ' record's text.
            formulatext = "-"
            formulaflowtext = "-"
            variabletext = "-"
            reportrowhidetext = "-"
            rowhidetext = "-"
            displaytext = "-"
            underlinetext = "-"

            category = Encrypt(rs1.Fields("formula").Value)
            formula = Encrypt(rs1.Fields("formulaflow").Value)
            rowhide = Encrypt(rs1.Fields("rowhide").Value)
            reportrowhide = Encrypt(rs1.Fields("reportrowhide").Value)
            showout = Encrypt(rs1.Fields("showoutput").Value)
            display = Encrypt(rs1.Fields("display").Value)
            reportrowcolumnorder = Encrypt(rs1.Fields("reportcolumnorder").Value)
            underline = Encrypt(rs1.Fields("underline").Value)
            ay_str_model = Encrypt(rs1.Fields("Index").Value)

            ' Blank or "-" values keep the placeholder; otherwise every "@F" becomes "@", e.g.
            ' "@F3+@F4" gives "@3+@4".
            If Trim(category) = "" OrElse Trim(category) = "-" Then
            Else
                formulatext = Replace(category, "@F", "@")
            End If
            If Trim(formula) = "" Or Trim(formula) = "-" Then
            Else
                formulaflowtext = Replace(formula, "@F", "@")
            End If
            If Trim(rowhide) = "" Or Trim(rowhide) = "-" Then
            Else
                rowhidetext = Replace(rowhide, "@F", "@")
            End If
            If Trim(reportrowhide) = "" Or Trim(reportrowhide) = "-" Then
            Else
                reportrowhidetext = Replace(reportrowhide, "@F", "@")
            End If
            ' Below 2023 the column order and underline values are copied unchanged, so a blank
            ' stays blank instead of becoming "-".
            If ay_First_part >= 2023 Then
                If Trim(reportrowcolumnorder) = "" OrElse Trim(reportrowcolumnorder) = "-" Then
                Else
                    variabletext = Replace(reportrowcolumnorder, "@F", "@")
                End If
            Else
                variabletext = reportrowcolumnorder
            End If

            If ay_First_part >= 2023 Then
                If Trim(underline) = "" Or Trim(underline) = "-" Then
                Else
                    underlinetext = Replace(underline, "@F", "@")
                End If
            Else
                underlinetext = underline
            End If


            If Trim(showout) = "" Or Trim(showout) = "-" Then
            Else
                ' Output markers are stripped entirely: both "@F5" and "@5" become "5".
                displaytext = Replace(showout, "@F", "")
                displaytext = Replace(displaytext, "@", "")
            End If

            ' Only an exact "*" after trimming makes a heading row, with the field name in column
            ' 1 and a fold marker in column 0.
            If Trim(display) = "*" Then
                headingtext = Encrypt(rs1.Fields("fieldname").Value)
                ' A "#" sends the heading through columnheadings and follows it with two blank
                ' fillers instead of six, so the later columns line up only through the
                ' tab-separated fields that call returns.
                If InStr(1, headingtext, "#") > 0 Then
                    samecolwidth = True
                    ay_str_temp = columnheadings(Trim(headingtext)) & vbTab & " " & vbTab & " " & vbTab & Encrypt(rs1.Fields("Index").Value) & vbTab & display & vbTab & Encrypt(rs1.Fields("fieldtype").Value) & vbTab & Encrypt(rs1.Fields("Input").Value) & vbTab & Encrypt(rs1.Fields("output").Value) & vbTab & formulatext & vbTab & Encrypt(rs1.Fields("category").Value) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value) & vbTab & Encrypt(rs1.Fields("outputvalidation").Value) & vbTab & Encrypt(rs1.Fields("subwindow").Value) & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value) & vbTab & Encrypt(rs1.Fields("value").Value) & vbTab & formulaflowtext & vbTab & rowhidetext & vbTab & displaytext & vbTab & Encrypt(rs1.Fields("messages").Value) & vbTab & variabletext & vbTab & underlinetext & vbTab & Encrypt(rs1.Fields("Space").Value) & vbTab & Encrypt(rs1.Fields("changedtext").Value) & vbTab & Encrypt(rs1.Fields("subinmain").Value) & vbTab & reportrowhidetext & vbTab & Encrypt(rs1.Fields("Summary").Value)
                Else
                    ay_str_temp = ay_str_temp & headingtext & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & Encrypt(rs1.Fields("Index").Value) & vbTab & display & vbTab & Encrypt(rs1.Fields("fieldtype").Value) & vbTab & Encrypt(rs1.Fields("Input").Value) & vbTab & Encrypt(rs1.Fields("output").Value) & vbTab & formulatext & vbTab & Encrypt(rs1.Fields("category").Value) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value) & vbTab & Encrypt(rs1.Fields("outputvalidation").Value) & vbTab & Encrypt(rs1.Fields("subwindow").Value) & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value) & vbTab & Encrypt(rs1.Fields("value").Value) & vbTab & formulaflowtext & vbTab & rowhidetext & vbTab & displaytext & vbTab & Encrypt(rs1.Fields("messages").Value) & vbTab & variabletext & vbTab & underlinetext & vbTab & Encrypt(rs1.Fields("Space").Value) & vbTab & Encrypt(rs1.Fields("changedtext").Value) & vbTab & Encrypt(rs1.Fields("subinmain").Value) & vbTab & reportrowhidetext & vbTab & Encrypt(rs1.Fields("Summary").Value)
                End If
                ' foldflag "1" puts "-" in the first column; otherwise that column stays empty.
                If Trim(Encrypt(rs1.Fields("foldflag").Value)) = "1" Then
                    ay_str_temp = "-" & vbTab & ay_str_temp
                Else
                    ay_str_temp = vbTab & ay_str_temp
                End If
            Else
                ' Non-heading rows leave columns 0 and 1 empty and write "-" in place of the
                ' subwindow field.
                ay_str_temp = ay_str_temp & vbTab & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & " " & vbTab & Encrypt(rs1.Fields("Index").Value) & vbTab & display & vbTab & Encrypt(rs1.Fields("fieldtype").Value) & vbTab & Encrypt(rs1.Fields("Input").Value) & vbTab & Encrypt(rs1.Fields("output").Value) & vbTab & formulatext & vbTab & Encrypt(rs1.Fields("category").Value) & vbTab & Encrypt(rs1.Fields("inputvalidation").Value) & vbTab & Encrypt(rs1.Fields("outputvalidation").Value) & vbTab & "-" & vbTab & "0" & vbTab & Encrypt(rs1.Fields("condition").Value) & vbTab & Encrypt(rs1.Fields("value").Value) & vbTab & formulaflowtext & vbTab & rowhidetext & vbTab & displaytext & vbTab & Encrypt(rs1.Fields("messages").Value) & vbTab & variabletext & vbTab & underlinetext & vbTab & Encrypt(rs1.Fields("Space").Value) & vbTab & Encrypt(rs1.Fields("changedtext").Value) & vbTab & Encrypt(rs1.Fields("subinmain").Value) & vbTab & reportrowhidetext & vbTab & Encrypt(rs1.Fields("Summary").Value)
            End If
            ' A row is added when it or the record before it is a heading; e.g. displays "*", "x",
            ' "y" add rows for "*" and "x" but not "y". Unlike the heading test above, this check
            ' doesn't trim.
            If category1 = "*" Or Encrypt(rs1.Fields("display").Value) = "*" Then
                'Add heading row
                msfg1.AddItem(ay_str_temp, rowcount)
                ' The row is held at zero height while formatgrid styles it, then set to the
                ' module-level rowheight.
                msfg1.RowHeight(rowcount) = 0
                formatgrid(msfg1, rowcount, "MAIN")
                msfg1.RowHeight(rowcount) = rowheight
                rowcount = rowcount + 1
            End If
            category1 = display
            rs1.MoveNext()
        End While
        ' Acts on the main form's grid, whichever grid was passed in.
        getheadstartrows(frmmain.msfg1)
        ' Closed here, so the caller gets back a recordset it can't read further.
        rs1.Close()

        LockWindowUpdate(-1)


        Exit Sub
err_1:
        Dim ay_str_description As String
        Dim ay_byte_status As Byte
        ay_str_description = Err.Description

        ' The logged context is the current rowcount, the last index read, and
        ' main_already_activated.
        SpecialErrorMsgLog(ay_str_description, "showhead", "Row=" & rowcount & ",index=" & ay_str_model & ",Active=" & main_already_activated, msfg1, True, False, False, False, -1)
        ' Resume repeats the failing statement after a reconnect. Otherwise the sub ends with the
        ' grid partly filled and rs1 closed.
        If close_and_open_con_again("showhead", ay_str_description, 0, ay_byte_status, Nothing, False, False, True, "") = True Then Resume
        ' Reached only when the reconnect fails; rows already added stay in the grid.
        close_recordsetcommon(rs1, 0, 0, False)
        LockWindowUpdate(-1)

    End Sub

End Module
