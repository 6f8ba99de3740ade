Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic
Imports System
Partial Module ModProcessFormula
    Public Function get_format_value(ByRef rw As Integer, ByRef valu As String, ByRef label As String, Optional ByRef source_flag As Boolean = False, Optional ByVal flg_genpdf As Boolean = False, Optional ByVal forms_medium As Byte = 0, Optional ByVal Specialxmlflag As Byte = 0, Optional ByVal advrecreate As Boolean = False) As String
        'FUNCTION   :   get_format_value
        'ARGUMENTS  :   rw           - Row number to be evaluated
        'ARGUMENTS  :   valu         - Value to be formatted
        'ARGUMENTS  :   label        - Label containg formatting details
        'ARGUMENTS  :   source_flag - Flag to check if function is called from get_value of ModProcessFormula
        'USAGE      :   Takes the value and processes it depending on the label containg the formatting
        'RETURNS    :   Value to be placed in the output
        'DATE       :   10-nov-2001
        'Changed for displaying in words and conversion to crores and Lakhs on May 8, 2008
        'Changed to add a conditon to handle "V" label for buyer and seller subsection
        'Added for not displaying ",,," Review points 871, 903
        'Changed for adding comma in address section on 22-Jul-2010
        'VERSION    :   1.0
        On Error GoTo ErrHandler
        Dim c, b, s As String
        Dim i As Integer
        Dim out_str As String
        Dim j As Integer
        Dim time1 As String
        Dim flg_nil As Boolean
        Dim nil_val As String
        'Added for adv recreation
        If advrecreate = False Then

            'Added for processing without the "0" from XML and adding from form value
            If Trim(valu) <> "" Then
                ' Each conversion works on the result of the one before, in the order W, C, L, U.
                If InStr(1, label, "W") > 0 Then    'Convert to Word
                    valu = NumToWord(Val(valu))
                End If

                If InStr(1, label, "C") > 0 Then 'Convert to Crores and Lakhs format
                    valu = convert(Val(valu))
                End If

                If InStr(1, label, "L") > 0 Then    'Convert to Incometax format - indian Locale 
                    valu = splitvalu(valu, label)
                End If

                ' Only the U test ignores case; W, C, L and FI must be upper case in the label.
                If InStr(1, UCase(label), "U") > 0 Then 'Convert to uppercase
                    valu = UCase(valu)
                End If

                'Added code to make the input date field of FI modeule editable only for Individual
                If InStr(1, label, "FI") > 0 Then
                    ' For non-Individual status the value is cleared here, so it then falls
                    ' through to the default lookup below.
                    If UCase(Trim(frmmain.msfg1.TextMatrix(0, 14))) <> "INDIVIDUAL" Then
                        valu = ""
                    End If
                End If
            End If 'end if valu != ""
            If (Trim(valu) = "") Then

                valu = ""
                'Added to avoid processing when the software medium is FORMS and special xml flag is either 3 or 4.
                'Because in that case the Forms data is saved in xml tags formatted with seperator ^ and then processed.
                'If there are no tags for the value then the value is fetched from MSFGforms.
                'Here in this case even though MSFGforms is blank, the value should not be pulled from MSFGforms.
                If forms_medium = 2 And (Specialxmlflag = 3 Or Specialxmlflag = 4) Then
                    'Do Nothing
                Else
                    ' Column 3 holds the row's default text, and anything from "#" on is ignored.
                    ' A default of "S" followed by a number is read as a space count, so "S5" gives five
                    ' spaces.
                    s = Trim(MDIItax.MSFGforms.TextMatrix(rw, 3))
                    If InStr(s, "#") > 0 Then
                        s = Mid(s, 1, InStr(s, "#") - 1)
                    End If

                    If Left(s, 1) = "S" AndAlso IsNumeric(Mid(s, 2)) Then    'Generate the required # of spaces
                        j = CShort(Mid(s, 2))
                        valu = Space(j)
                    Else
                        'Modified the condition below for applying Nill label value
                        If Trim(valu) = "" Or Trim(valu) = "0" Then
                            If Trim(s) <> "" Then
                                ' In PDF generation a "NIL" default is printed as "0". The "0"
                                ' check below then skips NIL in PDF mode, so the value stays "0".
                                If flg_genpdf = True And UCase(s) = "NIL" Then
                                    valu = "0"
                                Else
                                    valu = s
                                End If
                            End If
                        Else
                            'Do Nothing
                        End If
                    End If
                End If
            End If
            ' A zero value is replaced by the row's default when one exists. This also covers a
            ' zero that came from the default step above.
            If Trim(valu) = "0" Then
                If forms_medium = 2 And (Specialxmlflag = 3 Or Specialxmlflag = 4) Then
                    'Do Nothing
                Else
                    s = Trim(MDIItax.MSFGforms.TextMatrix(rw, 3))
                    If InStr(s, "#") > 0 Then
                        s = Mid(s, 1, InStr(s, "#") - 1)
                    End If
                    If flg_genpdf = True And UCase(s) = "NIL" Then
                        'Do Nothing
                    Else
                        If s = "" Then
                            'Do nothing
                        Else
                            valu = s
                        End If
                    End If

                End If
            Else
                Dim flg_chngiom As Byte

                ' Years are compared as text, which orders correctly only for four-digit years.
                ' "0.00" gets the same default treatment as "0" from AY 2023, or from AY 2022 when
                ' GST_Software is 1.
                If ay_First_part >= "2023" Then
                    flg_chngiom = 1
                ElseIf ay_First_part >= "2022" And GST_Software = 1 Then
                    flg_chngiom = 1
                Else
                    flg_chngiom = 0
                End If

                If flg_chngiom = 1 Then
                    If Trim(valu) = "0.00" Then
                        If forms_medium = 2 And (Specialxmlflag = 3 Or Specialxmlflag = 4) Then
                            'Do Nothing
                        Else
                            s = Trim(MDIItax.MSFGforms.TextMatrix(rw, 3))
                            If InStr(s, "#") > 0 Then
                                s = Mid(s, 1, InStr(s, "#") - 1)
                            End If
                            If flg_genpdf = True And UCase(s) = "NIL" Then
                                'Do Nothing
                            Else
                                If s = "" Then
                                    'Do nothing
                                Else
                                    valu = s
                                End If
                            End If

                        End If
                    End If
                End If
            End If

            ' A single space stands in for an empty result, so only the V step below can return an
            ' empty string.
            If valu = "" Then valu = " "
            If IsNumeric(valu) Then
                'IsNumeric is used because some values contain some data
                c = UCase(MDIItax.MSFGforms.TextMatrix(rw, 4))

                ' Rounds half up: 1234.5 becomes 1235.
                If InStr(1, c, "Y") > 0 Then 'Round off last two digits
                    valu = Int(Val(valu) + 0.5)
                End If

                If InStr(1, c, "C") > 0 Then
                    'Strip off decimal part only during processing while preview
                    If forms_medium = 2 And (Specialxmlflag = 3 Or Specialxmlflag = 4) Then
                        'Do Nothing as decimal will be stripped off later when the xml is processed for FORMS
                    Else
                        If flg_genpdf = False Then
                            'For round off, int function is applied
                            valu = currformat(valu, True, "", False, False)
                        End If
                    End If
                End If
            End If
        End If 'End if process is for advanced recreation then no processing will happen

        ' This step and the A and M steps below also run when advrecreate is True; everything
        ' above is skipped then.
        If InStr(label, "V") > 0 Then
            ' When A is also set, line breaks are kept so address_split receives the lines as
            ' entered.
            If InStr(1, label, "A") = 0 Then
                valu = Replace(valu, vbCrLf, ", ")
            End If
            ' Replace does not rescan its own output, so each pattern is applied more than once.
            ' Two passes reduce up to four commas in a row to one: ",,,," becomes ",," and then
            ' ",".
            valu = Replace(valu, ",,", ",")
            valu = Replace(valu, ",,", ",")
            valu = Replace(valu, ", , ", ", ")
            valu = Replace(valu, ", , ", ", ")
            valu = Replace(valu, ", , ", ", ")
            If Len(Trim(valu)) <> 0 Then
                ' Only one trailing comma is removed, and the value comes back trimmed.
                If Mid(Trim(valu), Len(Trim(valu)), 1) = "," Then
                    valu = Mid(Trim(valu), 1, Len(Trim(valu)) - 1)
                End If
            End If

            ' A value made only of commas and spaces is cleared.
            If Trim(Replace(valu, ",", "")) = "" Then
                valu = ""
            End If
        End If

        If InStr(1, label, "A") > 0 Then
            valu = address_split(MDIItax.MSFGforms, rw, valu, label, True)
        End If

        If InStr(1, label, "M") > 0 Then
            valu = get_name_part(label, valu, 0, 0, False)
        End If
        Return valu
' On error the message is logged and the caller gets Nothing.
ErrHandler:
        time1 = Err.Description + Space(10) + "get_format_value"
        Call msglog(time1, False, True)
    End Function

    Private Function get_grammatical_word(ByRef strWords As String) As String
        'FUNCTION   :   get_grammatical_word
        'ARGUMENTS  :   strWords           - String Containg the words
        'USAGE      :   Takes the value and processes the words formats into format one, two, three etc
        'RETURNS    :   Grammatical Word
        'DATE       :   20-nov-2001
        'VERSION    :   1.0
        On Error GoTo ErrHandler
        Dim s As String
        Dim word As String
        Dim tpstr As String
        Dim rest As String
        word = ""
        tpstr = Trim(strWords)


        ' Only the last word is made ordinal: "Twenty One" gives "Twenty First" and "Twelve" gives
        ' "Twelfth". The input must hold at least one character.
        If InStr(1, strWords, " ") > 0 Then
            tpstr = Trim(Mid(tpstr, InStrRev(tpstr, " ") + 1))
            rest = Mid(strWords, 1, InStrRev(strWords, " "))
        End If

        s = UCase(tpstr)

        If s = "ONE" Then
            word = "First"
        ElseIf s = "TWO" Then
            word = "Second"
        ElseIf s = "THREE" Then
            word = "Third"
        Else
            If UCase(Mid(tpstr, Len(tpstr), 1)) = "T" Then
                word = tpstr + "h"
            ElseIf UCase(Mid(tpstr, Len(tpstr) - 1)) = "VE" Then
                word = Mid(tpstr, 1, Len(tpstr) - 2) + "fth"
            ElseIf UCase(Right(tpstr, 4)) = "NINE" Then
                word = Mid(tpstr, 1, Len(tpstr) - 1) + "th"
            ElseIf UCase(Right(tpstr, 1)) = "Y" Then
                word = Mid(tpstr, 1, Len(tpstr) - 1) + "ieth"
            Else
                word = tpstr + "th"
            End If
        End If

        get_grammatical_word = rest + word
        Exit Function

ErrHandler:
        Dim time1 As String
        time1 = Err.Description + Space(10) + "get_grammatical_word"
        Call msglog(time1, False, True)
    End Function


    Private Function get_label_value(ByRef code As String, Optional ByRef sumlb As Boolean = False) As String

        ''DATE       :   7-Dec-2010
        ''Added for TelvaNix 2011 Changes to enhance Speed

        'FUNCTION   :   get_label_value
        'ARGUMENTS  :   code         - String containg the code of the label
        'ARGUMENTS  :   sumlb        - Flag denoting for which this function has been called
        'USAGE      :   Takes the value of the label code from the MSFGforms grid
        'RETURNS    :   Returns the sum of the label values if sumlb flag is true else returns the label value
        'DATE       :   20-nov-2001
        'VERSION    :   1.0
        Dim i, j As Integer
        Dim k As Integer
        Dim sumloop_row As Integer
        Dim j_row As Integer
        Dim yesflag, clmflag As Byte
        Dim fl As Boolean
        Dim newlb, colStr As String
        Dim sum As Double
        Dim obj As String
        get_label_value = ""
        On Error GoTo ErrHandler
        ' code is expected as "column|label)" with a single "|": "5|ab1)" reads column 5 of the
        ' row labelled AB1. code is ByRef, so the caller's variable is left holding only the
        ' upper-cased label.
        k = CShort(UCase(Mid(code, 1, InStrRev(code, "|") - 1)))
        code = Mid(code, 1, InStr(code, ")") - 1)
        code = UCase(Mid(code, InStrRev(code, "|") + 1))

        '--For looking for label with ! formatting
        If InStr(1, code, "!") > 0 Then
            ' A "!" label means one cell holds several values separated by "^", and those are what
            ' get summed.
            clmflag = 1
            code = Replace(code, "!", "")
        End If

        ' The dictionary is tried first. The grid scan on column 1 is only a fallback, and a label
        ' found by neither gives "".
        If readmsfgformsDictnry(code, sumloop_row, "get_label_value") Then
            yesflag = 1
        Else
            For sumloop_row = 0 To MDIItax.MSFGforms.Rows - 1
                If UCase(Trim(MDIItax.MSFGforms.TextMatrix(sumloop_row, 1))) = code Then
                    yesflag = 1
                    Exit For
                End If
            Next sumloop_row
        End If

        If yesflag = 1 Then

            If sumlb = False Then
                'If the flag is false normal processing is done
                get_label_value = MDIItax.MSFGforms.TextMatrix(sumloop_row, k)
            Else
                newlb = ""
                'sum and check for formula does not match results in error
                'Poulited value error is added here on 24-10-2008
                'Changed to add numeric check for columns on Nov 11, 2009
                If clmflag = 1 Then
                    newlb = MDIItax.MSFGforms.TextMatrix(sumloop_row, k)
                    ' The trailing "^" lets the loop read the last piece: "1,000^250" sums to
                    ' 1250.
                    newlb = newlb + "^"
                    Do While InStr(1, newlb, "^") > 0
                        sum = sum + Val(val_clear_coma(Mid(newlb, 1, InStr(1, newlb, "^") - 1)))
                        newlb = Mid(newlb, InStr(1, newlb, "^") + 1)
                    Loop
                Else
                    ' Sums columns 7 through the column number held in column 6. A count of 9 adds
                    ' columns 7, 8 and 9, and a count below 7 gives "0".
                    For j_row = 7 To Val(MDIItax.MSFGforms.TextMatrix(sumloop_row, 6))
                        sum = sum + Val(val_clear_coma(MDIItax.MSFGforms.TextMatrix(sumloop_row, j_row)))
                    Next j_row
                End If
                get_label_value = CStr(sum)
                sum = 0
            End If

            If IsNumeric(get_label_value) Then
                If InStr(UCase(Trim(MDIItax.MSFGforms.TextMatrix(sumloop_row, 4))), "C") > 0 Then
                    Return val_clear_coma(get_label_value)
                End If
            End If

        End If
        Exit Function

ErrHandler:
        obj = Err.Description + Space(10) + "get_label_value"
        Call msglog(obj, False, True)
    End Function

    Public Function get_length_of_string(ByRef strText As String) As Single
        'FUNCTION   :   get_length_of_string
        'ARGUMENTS  :   strText    - String whose length is to be calculated
        'USAGE      :   Takes a string and returns a interpretted length of the string having some formatting
        'RETURNS    :   Length of string after translating condensed and normal printing area
        'DATE       :   16-nov-2001
        'VERSION    :   1.0
        On Error GoTo ErrHandler
        Dim s As String
        Dim i, pos As Integer
        Dim nextpos As Integer
        Dim Condensed, exp As String
        Dim Tr_Length As Single
        Dim Condensedcount As Integer

        s = strText

        'For filtering of unwanted printer formatting codes.

        s = Replace(s, Chr(27) & "-1", "")
        ' These printer codes and "|" take no print width, so they are removed before measuring.
        s = Replace(s, Chr(27) & "-0", "")
        s = Replace(s, Chr(27) & "M", "")
        s = Replace(s, Chr(27) & "P", "")
        s = Replace(s, Chr(27) & "G", "")
        s = Replace(s, Chr(27) & "H", "")
        s = Replace(s, "|", "")

        pos = 0

        Tr_Length = 0
        ' Chr(15) opens condensed print and the next Chr(18) closes it. Condensed characters count
        ' as 0.6 of a normal one, so "AB" & Chr(15) & "12345" & Chr(18) & "CD" measures 2 + 3 + 2
        ' = 7. Every Chr(15) needs a Chr(18) after it; otherwise Mid gets a negative length, the
        ' error is logged and 0 is returned.
        Do While InStr(1, s, Chr(15)) > 0
            pos = InStr(1, s, Chr(15))
            nextpos = InStr(1, s, Chr(18))
            Condensed = Mid(s, 1, pos - 1)
            exp = Mid(s, pos + 1, nextpos - pos - 1)
            Tr_Length = Tr_Length + Len(Condensed) + Len(exp) * 0.6
            s = Mid(s, nextpos + 1)
        Loop

        Tr_Length = Tr_Length + Len(s)
        get_length_of_string = Tr_Length
        Exit Function

ErrHandler:
        Dim time1 As String
        time1 = Err.Description + Space(10) + "get_length_of_string"
        Call msglog(time1, False, True)
    End Function

    '*******************************************************************************
    '***Modifying the function to avoid getting middlename
    '***in larger names from spliting string at two spaces.
    Public Function get_name_part(ByVal label As String, ByVal Name As String, Optional ByRef NewUsrReg_lbl As Byte = 0, Optional ByVal bFromFormula As Byte = 0, Optional ByVal avoid_status_chk As Boolean = False) As String
        'Changed for ITR Forms for status other than Individual on March 14, 2015
        'Added a new parameter bFromFormula to identify if the function call is a formula call
        Dim fname As String
        Dim mdlname, tplabel As String
        Dim midname As String
        Dim lnname As String
        Dim pos1, pos2 As Integer
        Dim i As Integer
        Dim nl, j As String

        'This code is added to take the label from the label in the form collection
        'So that even if the labels in the txt file and the labels in the array changes
        'still the label codes (A,M,N etc are the parameters on which the form of
        'the name is decided)

        get_name_part = ""
        On Error GoTo ErrHandler
        fname = ""
        midname = ""
        lnname = ""
        If NewUsrReg_lbl <> 0 Then
            nl = CStr(NewUsrReg_lbl)

        Else
            tplabel = Trim(label)
            tplabel = Mid(tplabel, InStrRev(tplabel, "M") + 1)
            ' The part wanted is the text between the last "M" and the next "~": "1" is first
            ' name, "2" middle, "3" last. Any other value returns an empty string.
            nl = Trim(Mid(tplabel, 1, InStr(1, tplabel, "~") - 1))
        End If
        mdlname = Trim(Name)
        'If IT return status is other than Individual then return the full name for the labels A and M 27-Feb-2015
        If bFromFormula = 0 Then
            If avoid_status_chk = False Then
                ' For any status other than Individual, the whole name goes to the last-name part
                ' and the other parts are empty.
                If UCase(select_status) <> "INDIVIDUAL" Then
                    If nl = "3" Then
                        Return mdlname
                    Else
                        Return ""
                    End If
                End If
            End If
        End If

        'Moved the name split logic up should apply to any forms with 2015 and above AY 27-Feb-2015
        pos1 = InStr(1, mdlname, " ")

        If ay_First_part >= "2015" Then
            If mdlname <> "" Then
                If Mid(mdlname, Len(mdlname), 1) = "." Then
                    mdlname = Mid(mdlname, 1, Len(mdlname) - 1)
                End If
                If Mid(mdlname, 1, 1) = "." Then
                    mdlname = Mid(mdlname, 2)
                End If
                'So that full name will be added crossing all lengths and spaces 
                pos2 = InStr(1, mdlname, ".")
            End If
        End If

        ' A one-word name is returned as the first name on ordinary calls, but as the last name
        ' when called from a formula.
        If (ay_First_part >= "2015" And pos1 = 0 And pos2 = 0) Or (ay_First_part < "2015" And pos1 = 0) Then
            If bFromFormula = 0 Then
                fname = mdlname
                midname = ""
                lnname = ""
                'Condition modified for taking complete name for single word assessee who filed ITR forms on or Newer
                'If Not modified the full name goes to first name
                If nl = "1" Then
                    Return fname
                Else
                    Return ""
                End If
            Else
                fname = ""
                midname = ""
                lnname = mdlname
                If nl = "3" Then
                    Return mdlname
                Else
                    Return ""
                End If
            End If
        End If

        'End of change 23-Mar-2015
        '****Beginning of code added to get only one space but first names along with another space will be considered
        If ay_First_part >= "2015" Then
            Dim k As Integer
            ' From AY 2015 both a dot and a space separate parts. The first name ends at the first
            ' separator and the last name starts after the last one. The middle keeps its inner
            ' separators but loses leading and trailing ones, so "A. K. Sharma" gives "A", "K" and
            ' "Sharma".
            For i = 1 To Len(mdlname)

                If InStr(Mid(mdlname, i, 1), ".") <> 0 Or InStr(Mid(mdlname, i, 1), " ") <> 0 Then
                    fname = Mid(mdlname, 1, i - 1)
                    mdlname = Mid(mdlname, i + 1)
                    Exit For
                End If
            Next
            If InStr(1, mdlname, " ") > 0 Or InStr(1, mdlname, ".") > 0 Then
                'run this code only if there is any space
                'Check for the last space in the name
                For i = Len(mdlname) To 1 Step -1

                    If InStr(Mid(mdlname, i, 1), ".") <> 0 Or InStr(Mid(mdlname, i, 1), " ") <> 0 Then
                        midname = Mid(mdlname, 1, i - 1)

                        If (midname <> "") Then
                            While (InStr(Mid(midname, 1, 1), ".") <> 0) Or (InStr(Mid(midname, 1, 1), " ") <> 0)
                                midname = Mid(midname, 2)
                            End While
                        End If

                        If (midname <> "") Then
                            While (InStr(Mid(midname, Len(midname), 1), ".") <> 0 Or InStr(Mid(midname, Len(midname), 1), " ") <> 0)
                                midname = Mid(midname, 1, Len(midname) - 1)
                            End While
                        End If

                        lnname = Mid(mdlname, i + 1)
                        Exit For
                    End If
                Next

            Else
                midname = ""
                lnname = mdlname
            End If
        Else
            ' Before AY 2015 only spaces split the name. Everything between the first and last
            ' space stays together as the middle name.
            fname = Mid(mdlname, 1, pos1 - 1)
            mdlname = Mid(mdlname, pos1)

            mdlname = RTrim(mdlname)

            pos1 = InStrRev(mdlname, " ")

            If pos1 = 1 Then
                ' no middle name
                midname = ""
                lnname = Mid(mdlname, 2)
            Else
                midname = Mid(mdlname, 2, pos1 - 2)
                lnname = Mid(mdlname, pos1 + 1)
            End If
        End If
        If nl = "1" Then
            Return fname
        ElseIf nl = "2" Then
            Return midname
        ElseIf nl = "3" Then
            Return lnname
        End If
        Return ""

ErrHandler:
        Dim time1 As String
        time1 = Err.Description + Space(10) + "get_name_part"
        Call msglog(time1, False, True)
    End Function

    Private Function get_replaceString(ByVal givenstr As String) As String
        'This function uses a delimiter to seperate strings..delimiter is |&|..it is kept in a variable
        On Error GoTo ErrHandler
        Dim delim As String
        Dim delimln As Integer
        Dim tostr As String
        Dim fromstr As String

        ' The format is "text|&|from|&|to" plus one closing character, which is dropped:
        ' "a-b|&|-|&|+)" gives "a+b". Parsing runs from the right, so the text may contain "|&|"
        ' but from and to may not.
        givenstr = Mid(givenstr, 1, Len(givenstr) - 1)

        delim = "|&|"
        delimln = Len(delim)
        tostr = Mid(givenstr, InStrRev(givenstr, delim) + delimln)
        givenstr = Mid(givenstr, 1, InStrRev(givenstr, delim) - 1)
        fromstr = Mid(givenstr, InStrRev(givenstr, delim) + delimln)
        givenstr = Mid(givenstr, 1, InStrRev(givenstr, delim) - 1)

        ' "VBCRLF" as the from part stands for a line break.
        If fromstr = "VBCRLF" Then
            get_replaceString = Replace(givenstr, vbCrLf, tostr)
        Else
            get_replaceString = Replace(givenstr, fromstr, tostr)

        End If
        Exit Function

ErrHandler:
        Dim time1 As String
        time1 = Err.Description + Space(10) + "get_replaceString"
        Call msglog(time1, False, True)
    End Function

End Module
