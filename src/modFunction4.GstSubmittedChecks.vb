' Validates dates, checks GST return status and launches the GSTR-3B e-return, all driven by rows
' of the main or sub grids. CheckDateWithinMaxlimit compares a date with a limit read from the
' grid. The limit is either a single upper bound or a "max&min" pair, and the result goes back
' through a message, a reason string and the Boolean. IsGStSubmittedOrFiled finds the grid row
' whose column 27 carries a DATFILE entry for the wanted form or category, then reads that
' return's status string and tests its SUBMITSTS or FILESTS flag for "P".
' FormGSTR3B_EreturnToChrome joins basic details with tagged values and passes them to
' LoginToIT_Chrom. Each routine logs errors through msglog with its own name.
Imports DotNetRuntime = System.Runtime
Imports ADODB
Imports stdole
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks
Imports System.ServiceModel
Imports System.IO
Imports Microsoft.VisualBasic.CompilerServices
Imports Microsoft.VisualBasic


Partial Module modFunction4

    ''' <summary>
    ''' Returns True when no limit is set, when the limit does not parse as a date, or when isdt is
    ''' within range. On failure Procreturnvalue holds the reason, and a message box is shown unless
    ''' AvoidMsg is set. Exiting early leaves the function's default False, which matches retval.
    ''' </summary>
    Public Function CheckDateWithinMaxlimit(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal dtype As String, ByVal isdt As String, Optional ByRef Procreturnvalue As String = "", Optional ByVal AvoidMsg As Boolean = False) As Boolean
        On Error GoTo Err_Handler
        Dim retval As Boolean
        retval = True
        Dim maxlimit As String
        maxlimit = get_maxlimit(msfg1, dtype)
        If Trim(maxlimit) <> "" Then
            ' With no "&", the limit is only an upper bound. If isdt is five days after maxlimit,
            ' DateDiff(isdt, maxlimit) is -5, so the check fails.
            If InStr(1, maxlimit, "&") = 0 Then
                maxlimit = datevalidity(Trim(maxlimit), 0, 0)
                If CommonObj.is_date_fromDLL(maxlimit) = True Then
                    If DateDiff(DateInterval.Day, CDate(isdt), CDate(maxlimit)) < 0 Then
                        ' A non-blank text from GetMsg_SpacesCol replaces both the standard
                        ' message and the default reason text.
                        Procreturnvalue = GetMsg_SpacesCol(msfg1, Not AvoidMsg, "", maxlimit)
                        If Trim(Procreturnvalue) = "" Then
                            If Not AvoidMsg Then
                                MsgWelrezo("1669", "Maxlimit", maxlimit, "")
                            End If
                            Procreturnvalue = "Date should be on or before " & maxlimit & "."
                        End If
                        retval = False
                        Exit Function
                    End If
                End If
            Else
                Dim Minlimit As String
                ' Text after "&" is the minimum and text before it is the maximum. Both must parse
                ' as dates or neither bound is checked.
                Minlimit = datevalidity(Trim(Mid(maxlimit, InStr(1, maxlimit, "&") + 1)), 0, 0)
                maxlimit = datevalidity(Trim(Mid(maxlimit, 1, InStr(1, maxlimit, "&") - 1)), 0, 0)
                If CommonObj.is_date_fromDLL(maxlimit) = True And CommonObj.is_date_fromDLL(Minlimit) = True Then
                    If DateDiff(DateInterval.Day, CDate(isdt), CDate(maxlimit)) < 0 Then
                        Procreturnvalue = GetMsg_SpacesCol(msfg1, Not AvoidMsg, Minlimit, maxlimit)
                        If Trim(Procreturnvalue) = "" Then
                            If Not AvoidMsg Then
                                MsgWelrezo(1690, "Minlimit|Maxlimit", Minlimit & "|" & maxlimit, "")
                            End If
                            Procreturnvalue = "Date should be between " & Minlimit & " and " & maxlimit & "."
                        End If
                        retval = False
                        Exit Function
                    End If
                    ' A positive DateDiff means Minlimit falls after isdt, so the date is too
                    ' early.
                    If DateDiff(DateInterval.Day, CDate(isdt), CDate(Minlimit)) > 0 Then
                        Procreturnvalue = GetMsg_SpacesCol(msfg1, Not AvoidMsg, Minlimit, maxlimit)
                        If Trim(Procreturnvalue) = "" Then
                            If Not AvoidMsg Then
                                MsgWelrezo(1690, "Minlimit|Maxlimit", Minlimit & "|" & maxlimit, "")
                            End If
                            Procreturnvalue = "Date should be between " & Minlimit & " and " & maxlimit & "."
                        End If
                        retval = False
                        Exit Function
                    End If
                End If

            End If
        End If
        CheckDateWithinMaxlimit = retval
        Exit Function
' After an error the function returns retval as it stood, which is True unless a failure had
' already been set.
Err_Handler:
        msglog(Err.Description & Space(10) & "CheckDateWithinMaxlimit", False, True)
        CheckDateWithinMaxlimit = retval
    End Function

    ''' <summary>
    ''' Returns True only when a matching row is found and the chosen status flag is "P". Every
    ''' other path, including errors, returns the default False. GSTRGroupID loses its "Form_"
    ''' prefix, matched case-insensitively, so it can be compared with the File names.
    ''' </summary>
    Public Function IsGStSubmittedOrFiled(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal GSTRGroupID As String, Optional ByVal GSTRGroupCategory As String = "", Optional ByVal subwindowindexrow As Integer = -1, Optional ByVal CheckCriteria As String = "FILED", Optional ByVal fromVC As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        If GSTRGroupID <> "" Then
            ' for GSTR where Form name is saved as GSTR2A, GSTR32 to GSTR3, GSTR4S to GSTR4B, and GSTR4S_2A- GSTR4S_LATEFEE
            GSTRGroupID = Replace(GSTRGroupID, "Form_", "", 1, , CompareMethod.Text)
        End If
        Dim i As Integer, gstreturnfilstatus As String, filename As String, categoryname As String, subrowindex As Integer = -1
        If subwindowindexrow = -1 Then
            'For GSTR actions
            If GSTRGroupID <> "" Then
                ' Top-level rows are scanned only until the first row whose column 0 contains "+".
                For i = 0 To msfg.Rows - 1
                    If InStr(1, msfg.TextMatrix(i, 0), "+") > 0 Then
                        Exit For ' row is under +GSTR, so SpaceCol not exists.
                    End If
                    If InStr(1, msfg.TextMatrix(i, 27), "$%DATFILE$%", CompareMethod.Text) > 0 Then
                        categoryname = getSpaceColSpecialStringValues(Trim(msfg.TextMatrix(i, 27)), "DATFILE", 0)
                        ' The file name is wrapped in backslashes so only a whole name matches.
                        ' "\GSTR3\" is not found inside "\GSTR3B\".
                        filename = "\" & Trim(Replace(getArgColVal("File", categoryname), "FORM_", "", 1, , CompareMethod.Text)) & "\"
                        If InStr(1, filename, "\" & GSTRGroupID & "\", CompareMethod.Text) > 0 Then
                            subrowindex = i
                            Exit For
                        End If
                    End If
                Next
            Else
                'For GSTR2+GSTR2A+GSTR31 actions
                If GSTRGroupCategory <> "" Then
                    For i = 0 To msfg.Rows - 1
                        If InStr(1, msfg.TextMatrix(i, 0), "+") > 0 Then
                            Exit For ' row is under +GSTR, so SpaceCol not exists.
                        End If
                        If InStr(1, msfg.TextMatrix(i, 27), "$%DATFILE$%", CompareMethod.Text) > 0 Then
                            categoryname = getSpaceColSpecialStringValues(Trim(msfg.TextMatrix(i, 27)), "DATFILE", 0)
                            ' The category comparison is exact and case-sensitive after trimming.
                            ' When no group ID was given, it is taken from the matching row's File
                            ' value.
                            If Trim(getArgColVal("Category", categoryname)) = GSTRGroupCategory Then
                                filename = getArgColVal("File", categoryname)
                                If GSTRGroupID = "" Then
                                    GSTRGroupID = UCase(Trim(Replace(filename, "Form_", "", 1, , CompareMethod.Text)))
                                End If
                                subrowindex = i
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        Else
            'For subwindow actions (ITC_02, ITC_02R, GSTR3)
            If GSTRGroupCategory = "" Then
                ' With no category given, the subwindow row's column 14 supplies it.
                GSTRGroupCategory = msfg.TextMatrix(subwindowindexrow, 14)
            End If
            ' The scan walks upward from the subwindow row and stops at the nearest row with a
            ' matching DATFILE category.
            For i = subwindowindexrow To 0 Step -1
                If InStr(1, msfg.TextMatrix(i, 27), "$%DATFILE$%", CompareMethod.Text) > 0 Then
                    categoryname = getSpaceColSpecialStringValues(Trim(msfg.TextMatrix(i, 27)), "DATFILE", 0)
                    If Trim(getArgColVal("Category", categoryname)) = GSTRGroupCategory Then
                        filename = getArgColVal("File", categoryname)
                        If GSTRGroupID = "" Then
                            GSTRGroupID = UCase(Trim(Replace(filename, "Form_", "", 1, , CompareMethod.Text)))
                        End If
                        subrowindex = i
                        Exit For
                    End If
                End If
            Next
        End If
        If subrowindex <> -1 Then
            ' The status string is fetched with the "R" and "AFTER_SAVE" arguments. Its SUBMITSTS
            ' and FILESTS values are then read out by getSpaceColSpecialStringValues.
            gstreturnfilstatus = SetAndGetGST_EreturnStatus("R", GSTRGroupID, "", "", -1, "AFTER_SAVE", msfg, 0, fromVC)
            ' CheckCriteria is compared case-sensitively. "SUBMITTED" tests SUBMITSTS,
            ' "SUBMITTED_OR_FILED" accepts either flag, and any other value tests FILESTS only.
            If CheckCriteria = "SUBMITTED" Then
                If UCase(Trim(getSpaceColSpecialStringValues(gstreturnfilstatus, "SUBMITSTS", 0))) = "P" Then
                    Return True
                End If
            Else
                If CheckCriteria = "SUBMITTED_OR_FILED" Then
                    If UCase(Trim(getSpaceColSpecialStringValues(gstreturnfilstatus, "SUBMITSTS", 0))) = "P" Then
                        Return True
                    End If
                    If UCase(Trim(getSpaceColSpecialStringValues(gstreturnfilstatus, "FILESTS", 0))) = "P" Then
                        Return True
                    End If
                Else ' else for check criteria=FILED
                    If UCase(Trim(getSpaceColSpecialStringValues(gstreturnfilstatus, "FILESTS", 0))) = "P" Then
                        Return True
                    End If
                End If
            End If
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "IsGStSubmittedOrFiled", False, True)
    End Function

    ''' <summary>
    ''' The command-line string starts with the labels from PrepareCmndlneFormsLable, which fills
    ''' returnstring by reference.
    ''' </summary>
    Public Sub FormGSTR3B_EreturnToChrome()
        On Error GoTo Err_Handler
        Dim basicdetails As String
        Dim returnstring As String = ""
        PrepareCmndlneFormsLable(returnstring)
        Dim rowindex
        Dim AxwingridobjCAER As AxwingridCAERPV1.Axwingrid
        basicdetails = GST_GetBasicDetailsForCmdLine(False, False)
        If IsFormLoaded("frmfbt", "") Then
            AxwingridobjCAER = frmfbt.msfg1
        Else
            Dim rowkey, pos
            Dim subgridindex As Integer
            ' The key stored in row 7, column 29 of the main grid is searched for in column 10 to
            ' find the owning row.
            rowkey = Trim(frmmain.msfg1.TextMatrix(7, 29))
            rowindex = searchforindex(frmmain.msfg1, rowkey, frmmain.msfg1.Rows - 1, 10, False, 0, "")
            pos = InStr(1, Trim(frmmain.msfg1.TextMatrix(rowindex, 17)), "+")
            ' Column 17 holds text of the form "...+n". The number after the first "+" picks the
            ' subgrid, so "X+3" selects MSFGsw(3).
            subgridindex = Val(Mid(Trim(frmmain.msfg1.TextMatrix(rowindex, 17)), pos + 1))
            AxwingridobjCAER = frmmain.MSFGsw(subgridindex)
        End If
        ' The question answers and the tagged folder, year and offset-check values are added only
        ' for GSTR3B_OFFSET. Each value sits between two identical "$Tag%" markers.
        If UCase(Trim(FORMGSTR3B_Ereturn)) = "GSTR3B_OFFSET" Then
            returnstring = returnstring & GSTR3B_Questions()
            returnstring = returnstring & "$GSTDP%" & GSTdata_folder_path & "$GSTDP%" & "$Fyear%" & frmmain.txtname(2).Text & "$Fyear%" & _
                          "$GSTR3B_NILLreturnOffset_Check%" & get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GSTR3B_NILLreturnOffset_Check", "")) & "$GSTR3B_NILLreturnOffset_Check%"
        End If
        ' The basic details go in front of the accumulated string, and FORMGSTR3B_Ereturn names
        ' the target form.
        LoginToIT_Chrom(FORMGSTR3B_Ereturn, basicdetails & returnstring, True, False, "", False, "", False)
        Exit Sub
Err_Handler:
        msglog(Err.Description & Space(10) & "FormGSTR3B_EreturnToChrome", False, True)
    End Sub
End Module
