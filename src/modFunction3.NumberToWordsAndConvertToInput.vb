' Turns a whole number into English words in two layouts, and moves a column from a window's
' output list into its input list in a database table. NumToWord splits the number's digits into
' crore, lakh, thousand, hundred and unit groups and passes each to gettwo, which names a value
' below one hundred and adds the group label. convert instead writes one line per digit group,
' lowest group first. convert_to_input reads and rewrites rows of mainwindow or subwindow through
' ADODB, keeping stored strings in the form Encrypt gives with mode 0.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module modFunction3
	
    ''' <summary>
    ''' Builds the listing by taking groups off the low end: the first three passes take one digit
    ''' each, later passes take two, and each group's words are followed by vbCrLf. For 1234 the
    ''' passes yield 4, 3, 2 and then 1, so the lines read Four, Three, Two, One. A zero group still
    ''' produces a Zero line.
    ''' </summary>
    Public Function convert(ByVal num As Double) As String
        On Error GoTo ErrHandler
        Dim tens_name(19), strgroups() As String

        Dim no As Integer
        Dim digit As Integer
        ' Nos. in word
        strgroups = New String(7) {}
        tens_name(0) = "Zero" : tens_name(1) = "One" : tens_name(2) = "Two" : tens_name(3) = "Three" : tens_name(4) = "Four" : tens_name(5) = "Five" : tens_name(6) = "Six" : tens_name(7) = "Seven" : tens_name(8) = "Eight" : tens_name(9) = "Nine" : tens_name(TokenStatistics) = "Ten" : tens_name(TokenRestrictedSids) = "Eleven" : tens_name(TokenSessionId) = "Twelve" : tens_name(TokenGroupsAndPrivileges) = "Thirteen" : tens_name(TokenSessionReference) = "Fourteen" : tens_name(TokenSandBoxInert) = "Fifteen" : tens_name(16) = "Sixteen" : tens_name(17) = "Seventeen" : tens_name(18) = "Eighteen" : tens_name(19) = "Nineteen"
        strgroups(0) = "Twenty" : strgroups(1) = "Thirty" : strgroups(2) = "Forty" : strgroups(3) = "Fifty" : strgroups(4) = "Sixty" : strgroups(5) = "Seventy" : strgroups(6) = "Eighty" : strgroups(7) = "Ninety"
        no = 0
        convert = ""
        ' Fractions are dropped; zero or a negative number skips the loop, so the result is just
        ' the two closing Zero lines.
        num = Int(num)
        Do While num > 0
            If no < 3 Then
                digit = num Mod 10
                num = Int(num / 10)
            Else
                digit = num Mod 100
                num = Int(num / 100)
            End If
            If digit < 20 Then
                convert = convert & tens_name(digit)
            Else
                If Len(CStr(digit)) = 2 Then
                    If digit Mod TokenStatistics = 0 Then
                        convert = convert & strgroups(digit / 10 - 2)
                    Else
                        convert = convert & strgroups(Int(digit / 10) - 2) & "-" & tens_name(digit Mod TokenStatistics)
                    End If
                End If
            End If
            no = no + 1
            convert = convert & vbCrLf
        Loop
        ' Two Zero lines always close the listing, after whatever group lines the loop produced.
        convert = convert & tens_name(0) & vbCrLf & tens_name(0) & vbCrLf
        ' clearing the array value
        no = 0
        Do While no <= 19
            tens_name(no) = ""
            no = no + 1
        Loop
        no = 0
        Do While no <= 7
            strgroups(no) = ""
            no = no + 1
        Loop
        Array.Clear(tens_name, 0, tens_name.Length)
        Array.Clear(strgroups, 0, strgroups.Length)
        Exit Function
ErrHandler:
        ' On an error the message is logged and the function returns whatever text it had built so
        ' far.
        msglog(Err.Description & Space(TokenStatistics) & "convert", False, True)
    End Function
    ''' <summary>
    ''' Uses crore and lakh grouping and ends in "only", e.g. 100005 splits into 1 (Lakh), 00, 0 and
    ''' 05; the zero groups give no words, so the result is "One Lakh Five only".
    ''' </summary>
    Function NumToWord(ByVal num As Double) As String
        On Error GoTo ErrHandler
        Dim valueLen As Integer
        num = Int(num)
        ' The branch is chosen by digit count, so a length outside every branch returns an empty
        ' string.
        valueLen = Len(CStr(num))
        NumToWord = ""
        If valueLen > 0 And valueLen < 3 Then
            NumToWord = gettwo(num, -1)
        ElseIf valueLen = 3 Then
            ' Mid is applied to the number itself, relying on Option Strict Off to treat it as its
            ' digit string; each slice goes back through Val to gettwo with its label index (3
            ' Hundred, 2 Thousand, 1 Lakh, 0 Crore, -1 none).
            NumToWord = gettwo(Val(Mid(num, 1, 1)), 3)
            NumToWord = NumToWord + gettwo(Val(Mid(num, valueLen - 1)), -1)
        ElseIf valueLen > 3 And valueLen < 6 Then
            NumToWord = gettwo(Val(Mid(num, 1, valueLen - 3)), 2)
            NumToWord = NumToWord + gettwo(Val(Mid(num, valueLen - 2, 1)), 3)
            NumToWord = NumToWord + gettwo(Val(Mid(num, valueLen - 1)), -1)
        ElseIf valueLen > 5 And valueLen < 8 Then
            ' For 1234567 this reads 12 as lakh, 34 as thousand, 5 as hundred and 67 as the
            ' closing two digits.
            NumToWord = gettwo(Val(Mid(num, 1, valueLen - 5)), 1)
            NumToWord = NumToWord + gettwo(Val(Mid(num, valueLen - 4, 2)), 2)
            NumToWord = NumToWord + gettwo(Val(Mid(num, valueLen - 2, 1)), 3)
            NumToWord = NumToWord + gettwo(Val(Mid(num, valueLen - 1)), -1)
        ElseIf valueLen > 7 And valueLen < TokenStatistics Then
            Dim aryWords(4) As String
            ' Everything left of the last seven digits becomes the crore group; the other slices
            ' match the seven-digit case.
            aryWords(0) = gettwo(Val(Mid(num, 1, valueLen - 7)), 0)
            aryWords(1) = gettwo(Val(Mid(num, valueLen - 6, 2)), 1)
            aryWords(2) = gettwo(Val(Mid(num, valueLen - 4, 2)), 2)
            aryWords(3) = gettwo(Val(Mid(num, valueLen - 2, 1)), 3)
            aryWords(4) = gettwo(Val(Mid(num, valueLen - 1)), -1)
            NumToWord = Join(aryWords, "")
        End If
        If NumToWord <> "" Then
            ' gettwo ends every group with a space, so "only" follows one; only the first letter
            ' is forced to upper case.
            NumToWord = UCase(Mid(NumToWord, 1, 1)) & Mid(NumToWord, 2) & "only"
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "NumToWord", False, True)
    End Function
    ''' <summary>
    ''' Names a value from 0 to 99 and, when r is 0 to 3, appends Crore, Lakh, Thousand or Hundred
    ''' from t2_name; r = -1 adds no label. A value of 0 or less gives an empty string and so no
    ''' label, which is how NumToWord skips empty groups. For two-digit values the first character
    ''' of n picks the tens word from strgroups, whose slots 2 to 9 hold Twenty to Ninety, and the
    ''' second picks the unit word.
    ''' </summary>
    Function gettwo(ByVal n As Integer, ByRef r As Integer) As String
        '   gettwo
        '*******************************************************
        '*   Function converts the value given into words      *
        '*******************************************************
        On Error GoTo ErrHandler
        Dim t2_name(4), tens_name(19), strgroups(9) As String
        gettwo = ""
        t2_name(0) = "Crore" : t2_name(1) = "Lakh" : t2_name(2) = "Thousand" : t2_name(3) = "Hundred"
        tens_name(0) = "Zero" : tens_name(1) = "One" : tens_name(2) = "Two" : tens_name(3) = "Three" : tens_name(4) = "Four" : tens_name(5) = "Five" : tens_name(6) = "Six" : tens_name(7) = "Seven" : tens_name(8) = "Eight" : tens_name(9) = "Nine" : tens_name(TokenStatistics) = "Ten" : tens_name(TokenRestrictedSids) = "Eleven" : tens_name(TokenSessionId) = "Twelve" : tens_name(TokenGroupsAndPrivileges) = "Thirteen" : tens_name(TokenSessionReference) = "Fourteen" : tens_name(TokenSandBoxInert) = "Fifteen" : tens_name(16) = "Sixteen" : tens_name(17) = "Seventeen" : tens_name(18) = "Eighteen" : tens_name(19) = "Nineteen"
        strgroups(2) = "Twenty" : strgroups(3) = "Thirty" : strgroups(4) = "Forty" : strgroups(5) = "Fifty" : strgroups(6) = "Sixty" : strgroups(7) = "Seventy" : strgroups(8) = "Eighty" : strgroups(9) = "Ninety"
        If n > 0 Then
            If n < 20 Then
                gettwo = tens_name(n) & " "
            Else
                If n Mod TokenStatistics = 0 Then
                    gettwo = strgroups(Val(Mid(n, 1, 1))) & " "
                Else
                    gettwo = strgroups(Val(Mid(n, 1, 1))) & "-" & tens_name(Val(Mid(n, 2, 1))) & " "
                End If
            End If
        End If

        If r <> -1 And gettwo <> "" Then
            gettwo = gettwo & t2_name(r) & " "
        End If

        Array.Clear(tens_name, 0, tens_name.Length)
        Array.Clear(strgroups, 0, strgroups.Length)
        Array.Clear(t2_name, 0, t2_name.Length)
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "gettwo", False, True)
    End Function
    ''' <summary>
    ''' Moves outputcol out of the output list of the row matching indexval and strstatuschr and
    ''' into its input list, returning True only when that row is rewritten. If the row's status
    ''' holds other entries too, this status is removed from it and a copy of the row with only this
    ''' status is added and edited instead. Returns False when no row matches, the column is not in
    ''' the output text, or no copy is made.
    ''' </summary>
    Function convert_to_input(ByVal wind_name As String, ByVal indexval As String, ByVal outputcol As String, ByVal strstatuschr As String, ByRef conconvert As ADODB.Connection) As Boolean
        On Error GoTo err_rtn
        Dim rssub, rsconvert As New ADODB.Recordset
        Dim outfromdb, t, fieldindb, cond, s_str, chkcond, exchgcond, formulacond As String
        Dim n As Byte
        Dim i As Integer
        exchgcond = ""
        formulacond = ""
        fieldindb = ""
        Dim arg_outputcol As String = outputcol
        ' Stored lists hold encrypted names, so the column is encrypted once here and every later
        ' comparison and append uses this form.
        outputcol = Encrypt(arg_outputcol, 0)
        convert_to_input = False
        If wind_name = "MAIN" Then
            ' The filter compares the encrypted index and looks for the encrypted status text
            ' anywhere in the status field; single quotes are doubled to keep each value inside
            ' its SQL literal.
            rssub.Open("select * from mainwindow where index='" & Replace(Encrypt(indexval, 0), "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(strstatuschr, 0), "'", "''") & "')>0", conconvert, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Else
            ' Any window name other than MAIN selects from subwindow by trimmed fieldname, matched
            ' unencrypted.
            rssub.Open("select * from subwindow where trim(fieldname)='" & Replace(wind_name, "'", "''") & "' and trim(index)='" & Replace(Encrypt(indexval, 0), "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(strstatuschr, 0), "'", "''") & "')>0", conconvert, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        End If
        If rssub.EOF = False And rssub.BOF = False Then
            rssub.MoveFirst()
            outfromdb = Trim(rssub.Fields("output").Value)
            ' This is only a substring test on the whole output text; the exact per-entry match
            ' comes later.
            If InStr(1, outfromdb, outputcol) = 0 Then
                rssub.Close()
                rssub = Nothing : rsconvert = Nothing
                convert_to_input = False
                Exit Function
            End If
            ' Status goes through Encrypt with mode 1 so it can be compared with the plain status
            ' character.
            cond = Encrypt(CStr(rssub.Fields("Status").Value), 1)

            If UCase(Trim(cond)) = UCase(Trim(strstatuschr)) Then
                ' When the row carries just this status, the same query is reopened and that row
                ' is edited in place.
                rsconvert.Open(rssub.Source, conconvert, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Else
                ' The added comma lets the loop split every entry, the last included; entries
                ' equal to strstatuschr, ignoring case and spaces, are dropped and the rest
                ' rebuilt into chkcond.
                cond = cond & ","
                chkcond = ""
                Do While InStr(1, cond, ",") > 0
                    t = Mid(cond, 1, InStr(1, cond, ",") - 1)
                    If UCase(Trim(t)) <> UCase(Trim(strstatuschr)) Then
                        chkcond = chkcond & t & ","
                    End If
                    cond = Mid(cond, InStr(1, cond, ",") + 1)
                Loop

                ' If nothing remains, e.g. every entry repeats this status, no copy is made,
                ' rsconvert stays closed and the function returns False below.
                If chkcond <> "" Then
                    chkcond = Mid(chkcond, 1, Len(chkcond) - 1)
                    ' The original row keeps the other statuses, e.g. status A,B converted for B
                    ' leaves A here.
                    rssub.Fields("Status").Value = Encrypt(chkcond, 0)
                    rssub.Update()

                    If wind_name = "MAIN" Then
                        rsconvert.Open("select * from mainwindow", conconvert, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    Else
                        rsconvert.Open("select * from subwindow", conconvert, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                    End If

                    ' The new record copies every field by position, then takes only this status;
                    ' after Update it stays current, so the edits below land on the copy.
                    rsconvert.AddNew()
                    For i = 0 To rssub.Fields.Count - 1
                        rsconvert.Fields(i).Value = rssub.Fields(i).Value
                    Next i
                    rsconvert.Fields("status").Value = Encrypt(strstatuschr, 0)
                    rsconvert.Update()
                End If
            End If

            rssub.Close()
            If rsconvert.State = 0 Then
                rssub = Nothing : rsconvert = Nothing
                convert_to_input = False
                Exit Function
            End If

            outfromdb = Trim(rsconvert.Fields("output").Value)
            If InStr(1, outfromdb, outputcol) = 0 Then
                rsconvert.Close()
                rsconvert = Nothing : rssub = Nothing
                convert_to_input = False
                Exit Function
            End If
            ' Splits the output list on the encrypted comma; once outputcol is found n stops at
            ' its 1-based position, and exchgcond gathers every other entry, e.g. a, b, c with b
            ' matching gives n = 2 and a, c.
            s_str = Encrypt(",", 0)
            outfromdb = outfromdb & s_str
            Dim colfound As Boolean
            n = 0
            Do While InStr(1, outfromdb, s_str) > 0
                If colfound = False Then
                    n = n + 1
                End If
                If outputcol <> Mid(outfromdb, 1, InStr(1, outfromdb, s_str) - 1) Then
                    exchgcond = exchgcond & Mid(outfromdb, 1, InStr(1, outfromdb, s_str))
                Else
                    colfound = True
                End If
                outfromdb = Mid(outfromdb, InStr(1, outfromdb, s_str) + 1)
            Loop
            If exchgcond <> "" Then
                ' The trailing separator is cut off; an empty list is stored as the encrypted "-"
                ' placeholder, which the later reads also treat as empty.
                exchgcond = Mid(exchgcond, 1, InStrRev(exchgcond, s_str) - 1)
            Else
                exchgcond = Encrypt("-", 0)
            End If
            rsconvert.Fields("output").Value = exchgcond
            s_str = Encrypt("\", 0)
            ' The formula list is split on the encrypted backslash: the nth formula is lifted into
            ' fieldindb and the rest stay, e.g. f1, f2, f3 with n = 2 lifts f2 and keeps f1, f3.
            outfromdb = Trim(rsconvert.Fields("formula").Value) & s_str
            Dim formulapos As Byte = 0
            Do While InStr(1, outfromdb, s_str) > 0
                formulapos = formulapos + 1
                If formulapos = n Then
                    fieldindb = Mid(outfromdb, 1, InStr(1, outfromdb, s_str) - 1)
                Else
                    formulacond = formulacond & Mid(outfromdb, 1, InStr(1, outfromdb, s_str))
                End If
                outfromdb = Mid(outfromdb, InStr(1, outfromdb, s_str) + 1)
            Loop
            If formulacond <> "" Then
                formulacond = Mid(formulacond, 1, InStrRev(formulacond, s_str) - 1)
            Else
                formulacond = Encrypt("-", 0)
            End If
            rsconvert.Fields("formula").Value = formulacond

            ' A null or placeholder rowhide counts as empty; its text is kept in t and the field
            ' is reset to the placeholder.
            If Not IsDBNull(rsconvert.Fields("rowhide").Value) Then
                t = Trim(rsconvert.Fields("rowhide").Value)
                If t = Encrypt("-", 0) Then
                    t = ""
                End If
            Else
                t = ""
            End If
            rsconvert.Fields("rowhide").Value = Encrypt("-", 0)
            s_str = Encrypt("&", 0)
            t = s_str & t
            exchgcond = ""
            formulacond = ""

            If Not IsDBNull(rsconvert.Fields("value").Value) Then
                cond = Trim(rsconvert.Fields("value").Value)
                If cond = Encrypt("-", 0) Then
                    cond = ""
                End If
            Else
                cond = ""
            End If

            ' The value field gains an entry of encrypted "#", the lifted formula, the encrypted
            ' ampersand and the old rowhide; when an existing value holds an encrypted "|", only
            ' the part before it is kept in front and the part after it becomes the new rowhide.
            If cond = "" Then
                rsconvert.Fields("value").Value = Encrypt("#", 0) & fieldindb & t
            Else
                If InStr(1, rsconvert.Fields("value").Value, Encrypt("|", 0)) > 0 Then
                    formulacond = Mid(rsconvert.Fields("value").Value, InStr(1, rsconvert.Fields("value").Value, Encrypt("|", 0)) + 1)
                    exchgcond = Mid(rsconvert.Fields("value").Value, 1, InStr(1, rsconvert.Fields("value").Value, Encrypt("|", 0)) - 1)
                Else
                    exchgcond = rsconvert.Fields("value").Value
                End If
                rsconvert.Fields("value").Value = exchgcond & Encrypt("#", 0) & fieldindb & t
            End If

            If formulacond <> "" Then
                rsconvert.Fields("rowhide").Value = formulacond
            End If

            If Not IsDBNull(rsconvert.Fields("input").Value) Then
                cond = Trim(rsconvert.Fields("input").Value)
                If cond = Encrypt("-", 0) Then
                    cond = ""
                End If
            Else
                cond = ""
            End If

            ' The column is appended with an encrypted comma, or becomes the whole list when input
            ' was null or the placeholder.
            If cond = "" Then
                rsconvert.Fields("input").Value = outputcol
            Else
                rsconvert.Fields("input").Value = rsconvert.Fields("input").Value & Encrypt(",", 0) & outputcol
            End If

            If Not IsDBNull(rsconvert.Fields("inputvalidation").Value) Then
                cond = Trim(rsconvert.Fields("inputvalidation").Value)
                If cond = Encrypt("-", 0) Then
                    cond = ""
                End If
            Else
                cond = ""
            End If

            ' Each moved column adds an N entry to inputvalidation in the same way as the input
            ' list.
            If cond = "" Then
                rsconvert.Fields("inputvalidation").Value = Encrypt("N", 0)
            Else
                rsconvert.Fields("inputvalidation").Value = rsconvert.Fields("inputvalidation").Value & Encrypt(",N", 0)
            End If


            ' One Update writes the output, formula, rowhide, value, input and inputvalidation
            ' changes together.
            rsconvert.Update()
            convert_to_input = True
        End If

        ' State 1 is adStateOpen, so only recordsets still open are closed.
        If rssub.State = 1 Then
            rssub.Close()
        End If
        rssub = Nothing

        If rsconvert.State = 1 Then
            rsconvert.Close()
        End If
        rsconvert = Nothing
        Exit Function
' After logging, both recordsets are handed to close_recordsetcommon whatever state they are in.
err_rtn:
        msglog(Err.Description & Space(TokenStatistics) & "convert_to_input", False, True)
        close_recordsetcommon(rsconvert, 0, 0, True)
        close_recordsetcommon(rssub, 0, 0, True)
    End Function

End Module
