' Reads the membership number and signatory from the main grid for the XML form named in
' frmmain.FrmXML.Tag, and looks up per-year key settings in global constants. get_CAmembershipNo
' branches on the form tag and passes that form's own formula strings to get_result_from_formula
' against frmmain.msfg1. It returns the number and fills the signatory through its ByRef argument.
' getSecret_Key maps a four-digit year to a pair of constant names, and a second lookup overrides
' that pair when the CompanyName constant is "PVT". Both routines log errors through msglog rather
' than raising them.
Imports ADODB
Imports System.ServiceModel
Imports System.Data.SqlClient

Partial Module ModXML

    ''' <summary>
    ''' Returns the membership number and writes the signatory into the ByRef argument; a tag other
    ''' than the six matched below leaves the result empty and signatory untouched.
    ''' </summary>
    Public Function get_CAmembershipNo(ByRef signatory As String) As String
        ' Assigned before the handler is armed, so a failing formula still yields an empty string,
        ' or whatever value was assigned before the failure.
        get_CAmembershipNo = ""
        On Error GoTo ErrHandler

        If UCase(frmmain.FrmXML.Tag) = "FORM3CD" Then
            ' The formula pads a five-character value with a leading zero, so 12345 becomes
            ' 012345, while a six-character value passes through unchanged; Trim then strips
            ' surrounding spaces.
            get_CAmembershipNo = Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[3CDVAL(@4.01.05.25.00.00IN2)])]=5)?[CONCATSTR(0,[3CDVAL(@4.01.05.25.00.00IN2)])]:[3CDVAL(@4.01.05.25.00.00IN2)]]"))
            ' The result and signatory come from separate formula calls, so an error here leaves
            ' the result already assigned.
            signatory = Trim(get_result_from_formula(frmmain.msfg1, "[3CDVAL(@4.01.05.20.00.00IN2)]"))

        ElseIf UCase(frmmain.FrmXML.Tag) = "FORM29B" Then
            get_CAmembershipNo = Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[MSGETVALF(mat,@6.01.05.25.00.00IN3)])]=5)?[CONCATSTR(0,[MSGETVALF(mat,@6.01.05.25.00.00IN3)])]:[MSGETVALF(mat,@6.01.05.25.00.00IN3)]]"))
            ' When INSTR finds a plus sign in the checked field, the value comes from the mat
            ' source; otherwise the 3CD value is used, and if that is empty, a PINFOVAL field is
            ' chosen by whether another PINFOVAL field is empty.
            signatory = Trim(get_result_from_formula(frmmain.msfg1, "[IF([INSTR(1,[GETVALF(@8.09.10.00.00.00IN17)],+)]>0)?[MSGETVALF(mat,@6.01.05.20.00.00IN3)]:[IF([3CDVAL(@4.01.05.20.00.00IN2)]=)?[IF([PINFOVAL(@1.01.02.00.00.00IN1)]=)?[PINFOVAL(@1.01.01.00.00.00IN1)]:]:[3CDVAL(@4.01.05.20.00.00IN2)]]]"))
        ElseIf UCase(frmmain.FrmXML.Tag) = "FORM10B" Then
            ' The value fetched between the braces is bound to $X, which the padding test and both
            ' branches then reuse.
            get_CAmembershipNo = Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[FORM1GETVALF(@4.97.09.05.00.00IN2)]}E#[IF([GETSTR(LEN,$X)]=5)?[CONCATSTR(0,$X)]:$X]"))
            signatory = Trim(get_result_from_formula(frmmain.msfg1, "[FORM1GETVALF(@4.97.09.03.00.00IN2)]"))
        ElseIf UCase(frmmain.FrmXML.Tag) = "FORM10BB" Then
            get_CAmembershipNo = Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[FORM1GETVALF(@6.05.03.00.00.00IN2)]}E#[IF([GETSTR(LEN,$X)]=5)?[CONCATSTR(0,$X)]:$X]"))
            signatory = Trim(get_result_from_formula(frmmain.msfg1, "[FORM1GETVALF(@6.05.01.00.00.00IN2)]"))
        ElseIf UCase(frmmain.FrmXML.Tag) = "FORM3CEB" Then
            get_CAmembershipNo = Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[MSGETVALF(92E,@4.01.05.25.00.00IN2)])]=5)?[CONCATSTR(0,[MSGETVALF(92E,@4.01.05.25.00.00IN2)])]:[MSGETVALF(92E,@4.01.05.25.00.00IN2)]]"))
            signatory = Trim(get_result_from_formula(frmmain.msfg1, "[MSGETVALF(92E,@4.01.05.20.00.00IN2)]"))
        ElseIf UCase(frmmain.FrmXML.Tag) = "FORM29C" Then
            ' Compares the first four characters of a value with 2016. Above it, the AMT source is
            ' padded as in the other forms. Otherwise the 3CD value is used, falling back to
            ' PINFOVAL fields when it is empty, and no padding is applied.
            get_CAmembershipNo = Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([GETSTR(LEN,[MSGETVALF(AMT,@6.01.05.25.00.00IN3)])]=5)?[CONCATSTR(0,[MSGETVALF(AMT,@6.01.05.25.00.00IN3)])]:[MSGETVALF(AMT,@6.01.05.25.00.00IN3)]]:[IF([3CDVAL(@4.01.05.25.00.00IN2)]=)?[IF([PINFOVAL(@1.01.02.00.00.00IN1)]=)?[PINFOVAL(@1.01.01.00.00.00IN3)]:]:[3CDVAL(@4.01.05.25.00.00IN2)]]]"))
            ' Uses the same year test as the result. The later branch repeats the FORM29B
            ' signatory rule with the AMT source, and the earlier branch skips the plus-sign
            ' check.
            signatory = Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([INSTR(1,[GETVALF(@8.09.10.00.00.00IN17)],+)]>0)?[MSGETVALF(AMT,@6.01.05.20.00.00IN3)]:[IF([3CDVAL(@4.01.05.20.00.00IN2)]=)?[IF([PINFOVAL(@1.01.02.00.00.00IN1)]=)?[PINFOVAL(@1.01.01.00.00.00IN1)]:]:[3CDVAL(@4.01.05.20.00.00IN2)]]]:[IF([3CDVAL(@4.01.05.20.00.00IN2)]=)?[IF([PINFOVAL(@1.01.02.00.00.00IN1)]=)?[PINFOVAL(@1.01.01.00.00.00IN1)]:]:[3CDVAL(@4.01.05.20.00.00IN2)]]]"))
        End If
        Exit Function
ErrHandler:
        ' The routine name is appended after ten spaces; the caller gets whatever value was held
        ' when the error occurred.
        msglog(Err.Description & Space(10) & "get_CAmembershipNo", False, True)
    End Function

    ''' <summary>
    ''' Both outputs are ByRef and assigned only for listed years, so any other year leaves the
    ''' caller's existing values in place.
    ''' </summary>
    Private Sub getSecret_Key(ByVal year_Renamed As String, ByRef GC_Secret_Key As String, ByRef GC_iterations As Integer)
        On Error GoTo err_Renamed
        ' Each year selects constants named for that year and the next, so 2019 reads
        ' GC_Secret_Key1920 and GC_iterations1920.
        Select Case Trim(year_Renamed)
            Case "2015"
                GC_Secret_Key = GetGlobalConstantValue("GC_Secret_Key1516", "")
                ' CInt raises if the constant is not numeric, including when it is empty, which
                ' jumps to the handler after the key on the line above has already been set.
                GC_iterations = CInt(GetGlobalConstantValue("GC_iterations1516", ""))
            Case "2016"
                GC_Secret_Key = GetGlobalConstantValue("GC_Secret_Key1617", "")
                GC_iterations = CInt(GetGlobalConstantValue("GC_iterations1617", ""))
            Case "2017"
                GC_Secret_Key = GetGlobalConstantValue("GC_Secret_Key1718", "")
                GC_iterations = CInt(GetGlobalConstantValue("GC_iterations1718", ""))
            Case "2018"
                GC_Secret_Key = GetGlobalConstantValue("GC_Secret_Key1819", "")
                GC_iterations = CInt(GetGlobalConstantValue("GC_iterations1819", ""))
            Case "2019"
                GC_Secret_Key = GetGlobalConstantValue("GC_Secret_Key1920", "")
                GC_iterations = CInt(GetGlobalConstantValue("GC_iterations1920", ""))
            Case "2020"
                GC_Secret_Key = GetGlobalConstantValue("GC_Secret_Key2021", "")
                GC_iterations = CInt(GetGlobalConstantValue("GC_iterations2021", ""))
            Case "2021"
                GC_Secret_Key = GetGlobalConstantValue("GC_Secret_Key2122", "")
                GC_iterations = CInt(GetGlobalConstantValue("GC_iterations2122", ""))
            Case "2022"
                GC_Secret_Key = GetGlobalConstantValue("GC_Secret_Key2223", "")
                GC_iterations = CInt(GetGlobalConstantValue("GC_iterations2223", ""))
            Case "2023"
                GC_Secret_Key = GetGlobalConstantValue("GC_Secret_Key2324", "")
                GC_iterations = CInt(GetGlobalConstantValue("GC_iterations2324", ""))
            Case "2024"
                GC_Secret_Key = GetGlobalConstantValue("GC_Secret_Key2425", "")
                GC_iterations = CInt(GetGlobalConstantValue("GC_iterations2425", ""))
        End Select

        ' Runs after the first Select, so for "PVT" the years 2017 to 2024 replace the values just
        ' loaded with GC_Office_ constants, while 2015 and 2016 keep the ones from above.
        If UCase(Trim(GetGlobalConstantValue("CompanyName", ""))) = "PVT" Then
            Select Case Trim(year_Renamed)
                Case "2017"
                    GC_Secret_Key = GetGlobalConstantValue("GC_Office_Secret_Key1718", "")
                    GC_iterations = CInt(GetGlobalConstantValue("GC_Office_iterations1718", ""))
                Case "2018"
                    GC_Secret_Key = GetGlobalConstantValue("GC_Office_Secret_Key1819", "")
                    GC_iterations = CInt(GetGlobalConstantValue("GC_Office_iterations1819", ""))
                Case "2019"
                    GC_Secret_Key = GetGlobalConstantValue("GC_Office_Secret_Key1920", "")
                    GC_iterations = CInt(GetGlobalConstantValue("GC_Office_iterations1920", ""))
                Case "2020"
                    GC_Secret_Key = GetGlobalConstantValue("GC_Office_Secret_Key2021", "")
                    GC_iterations = CInt(GetGlobalConstantValue("GC_Office_iterations2021", ""))
                Case "2021"
                    GC_Secret_Key = GetGlobalConstantValue("GC_Office_Secret_Key2122", "")
                    GC_iterations = CInt(GetGlobalConstantValue("GC_Office_iterations2122", ""))
                Case "2022"
                    GC_Secret_Key = GetGlobalConstantValue("GC_Office_Secret_Key2223", "")
                    GC_iterations = CInt(GetGlobalConstantValue("GC_Office_iterations2223", ""))
                Case "2023"
                    GC_Secret_Key = GetGlobalConstantValue("GC_Office_Secret_Key2324", "")
                    GC_iterations = CInt(GetGlobalConstantValue("GC_Office_iterations2324", ""))
                Case "2024"
                    GC_Secret_Key = GetGlobalConstantValue("GC_Office_Secret_Key2425", "")
                    GC_iterations = CInt(GetGlobalConstantValue("GC_Office_iterations2425", ""))
            End Select
        End If

        Exit Sub
err_Renamed:
        ' The error is logged and not rethrown, so callers can only tell a failed lookup from an
        ' unlisted year by checking the values they passed in.
        msglog(Err.Description & Space(10) & "getSecret_Key", False, True)
    End Sub

End Module
