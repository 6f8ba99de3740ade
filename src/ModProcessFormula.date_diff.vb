' Counts the whole months between two dates written in a formula code such as "(start,end)" and
' returns the count as text. Marker characters in the code are stripped first and act as switches,
' "@" parameters and the FILEDATE token are expanded, and then the dates are split at the commas
' and checked through datevalidity. A partial month is rounded up unless a switch turns that off,
' and the three-date "^" form may take one month back off the count.
Imports VB = Microsoft.VisualBasic
Partial Module ModProcessFormula
    Private Function date_diff(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        Dim start_date As Date
        Dim last_date As Date
        Dim templast_date As Date
        On Error GoTo ErrHandler
        Dim sw_useto As Boolean
        Dim stpay As String
        Dim endpay As String
        Dim userto As String

        Dim sw_upto_date_flag As Boolean
        sw_upto_date_flag = False

        ' Each marker is removed before parsing so that it cannot end up inside a date; "^"
        ' selects the three-date form (start, end, upto).
        If InStr(1, code, "^", ) > 0 Then
            code = Replace(code, "^", "")
            sw_upto_date_flag = True
        End If
        Dim sw_add_less As Boolean
        sw_add_less = False
        ' "!" and "~" have the same effect: each one only suppresses the partial-month round-up
        ' further down.
        If InStr(1, code, "!", ) > 0 Then
            code = Replace(code, "!", "")
            sw_add_less = True
        End If
        sw_useto = False
        If InStr(1, code, "~", ) > 0 Then
            code = Replace(code, "~", "")
            sw_useto = True
        End If

        Dim str_fst As String
        Dim str_snd As String
        Dim lindex As Integer
        If InStr(1, code, "@", ) > 0 Then
            code = process_index_parameter(msfg1, code, False)
        End If
        ' FILEDATE is swapped for the file date typed on the main form, so that this date is also
        ' parsed as a literal.
        If InStr(1, code, "FILEDATE", ) > 0 Then
            str_fst = Trim(Mid(code, 1, InStr(1, code, "FILEDATE") - 1))
            str_snd = Trim(Mid(code, InStr(1, code, "FILEDATE") + 8))
            code = str_fst & Trim(frmmain.txtfildate.Text) & str_snd
        End If
        ' The first character (the opening bracket) is skipped. A code with no comma makes the
        ' length negative, which raises an error that goes to ErrHandler.
        stpay = Trim(Mid(code, 2, InStr(1, code, ",") - 2))

        If stpay <> "" Then
            stpay = datevalidity(stpay, 0, 0)
            If stpay <> "" Then
                start_date = CDate(stpay)
            End If
        End If
        If sw_upto_date_flag = False Then
            endpay = Trim(Mid(code, InStr(1, code, ",") + 1, InStr(1, code, ")") - InStr(1, code, ",") - 1))
            If endpay <> "" Then
                endpay = datevalidity(endpay, 0, 0)
                If endpay <> "" Then
                    last_date = CDate(endpay)
                End If

            End If

        Else
            ' The code is cut after the first comma so that the next comma now separates the end
            ' date from the upto date.
            code = Mid(code, InStr(1, code, ",") + 1)
            endpay = Trim(Mid(code, 1, InStr(1, code, ",") - 1))
            If endpay <> "" Then
                endpay = datevalidity(endpay, 0, 0)
                If endpay <> "" Then
                    last_date = CDate(endpay)
                End If
            End If
            userto = Trim(Mid(code, InStr(1, code, ",") + 1, InStr(1, code, ")") - InStr(1, code, ",") - 1))
            If userto <> "" Then
                userto = datevalidity(userto, 0, 0)
                If userto <> "" Then
                    templast_date = CDate(userto)
                End If
            End If
        End If
        Dim lStrDatePart_mon As Integer
        Dim lStrDatePart_year As Integer
        ' If either date is blank, or is blanked by datevalidity, the result is "0".
        If stpay <> "" And endpay <> "" Then

            ' The count is start minus end in calendar months. For example, a start of 20 May and
            ' an end of 10 Feb give 3, and the round-up below makes it 4.
            lindex = CInt(DateDiff(DateInterval.Month, last_date, start_date))

            Dim lStrDatePart_date As Integer

            lStrDatePart_date = VB.Day(last_date)
            lStrDatePart_mon = Month(last_date)
            lStrDatePart_year = Year(last_date)

            ' An end date on the last day of its month never gets the round-up.
            If lStrDatePart_date = totaldays(lStrDatePart_mon, lStrDatePart_year) Then
            Else

                If VB.Day(start_date) - VB.Day(last_date) > 0 And sw_useto = False And sw_add_less = False Then
                    lindex = lindex + 1
                End If
            End If
            If sw_upto_date_flag = True Then
                ' These checks compare only the day-of-month values of the three dates, and at
                ' most one branch subtracts a month.
                If VB.Day(start_date) > VB.Day(templast_date) And VB.Day(templast_date) < VB.Day(last_date) And VB.Day(last_date) < VB.Day(start_date) Then

                    lindex = lindex - 1

                ElseIf VB.Day(start_date) < VB.Day(templast_date) And (VB.Day(templast_date) < VB.Day(last_date) Or VB.Day(last_date) < VB.Day(start_date)) Then
                    lindex = lindex - 1
                ElseIf VB.Day(start_date) = VB.Day(templast_date) And VB.Day(start_date) <> VB.Day(last_date) Then
                    lindex = lindex - 1
                End If
            End If
            ' A start date before the end date would give a negative count, so it is clamped to 0.
            If lindex < 0 Then
                lindex = 0
            End If
            Return CStr(lindex)
        End If
        Return "0"

' After the error is logged, the function returns Nothing, not "0".
ErrHandler:
        msglog(Err.Description & " date_diff ", False, True)
        Exit Function

    End Function

End Module
