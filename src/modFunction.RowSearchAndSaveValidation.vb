' Parses and normalises typed dates, finds rows in a wing grid by an index code or a category
' code, and decides whether a changed file is saved before it is closed. The two search functions
' share a layout. Column 8 holds the index and column 14 the category. Column 0 either tags rows
' with a subwindow name or reads "MAIN" in row 0 for the main grid. On the main grid, rows are
' grouped by the first digit of their index, and arrindexposition gives the first row of each
' group. save_validate recalculates formulas first, then asks or decides whether to save, and
' finally pushes grid data to the MIS database through module-level flags such as importall,
' efillingSave and FileSaveFailureMsg.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports Scripting
Imports System.IO
Partial Module modFunction


    ''' <summary>
    ''' Returns the date as "dd-mmm-yyyy", or "" when it cannot be read. With both flags 0 the input
    ''' is read as day-month-year, and the month may be a name such as "Mar". yyyycheck=1 reads
    ''' year-month-day and takes precedence over mmddcheck. Any other non-zero mmddcheck reads
    ''' month-day-year. For example, "5.3.2023" becomes "5-3-2023", giving dd=5 and mm=3, and the
    ''' result is "05-Mar-2023".
    ''' </summary>
    Public Function datevalidity(ByVal Source As String, Optional ByRef mmddcheck As Byte = 0, Optional ByRef yyyycheck As Byte = 0) As String
        On Error GoTo checkerr
        ' This second handler replaces the first, so a runtime error in the body, such as CShort
        ' on a non-numeric day, ends at exitblank with an empty result.
        On Error GoTo exitblank
        Dim yyyy, mm, dd, flag As Integer
        Dim temp As String
        Dim pos As String
        Dim mmtext As String
        datevalidity = ""
        ' Dots become dashes so that the separator search below works on them. Backslashes are
        ' converted only in year-first mode.
        Source = Replace(Source, ".", "-")
        If yyyycheck = 1 Then
            Source = Replace(Source, "\", "-")
        End If
        ' The external date check gates everything; if it rejects the text, the result is ""
        ' before any splitting is tried.
        If CommonObj.is_date_fromDLL(Source) = True Then
            pos = "-/. "
            flag = 0
            ' The value returned is used as the position of a separator from pos. In day-first
            ' mode, the text before it is the day and the rest goes to temp.
            flag = achpres(Source, pos, flag)
            If flag > 0 Then
                If mmddcheck = 0 And yyyycheck = 0 Then
                    dd = CShort(Mid(Source, 1, flag - 1))
                    ' The day is only capped at 31 here; whether it fits the month is left to
                    ' DateSerial below.
                    If dd > 31 Then Return ""
                    temp = Mid(Source, flag + 1)
                    flag = 0
                    flag = achpres(temp, pos, flag)
                    If flag < 0 Then
                        Return ""
                    Else
                        mmtext = Mid(temp, 1, flag - 1)
                        If Not IsNumeric(mmtext) Then
                            ' A month name is turned into a number by building a throwaway date
                            ' with day 24 and year 2003. For example, "Mar" gives "24-Mar-03",
                            ' then CDate and Month give 3.
                            mmtext = VB6.Format(CDate("24-" & mmtext & "-2003"), "dd-mmm-yy")
                            mm = Month(CDate(mmtext))
                        Else
                            mm = CShort(mmtext)
                        End If
                        If mm > 12 Then
                            Return ""
                        End If
                    End If
                Else
                    ' Year-first branch: achpres is called with 1 and the text after the returned
                    ' position is taken as the day. For "2023-03-05", dd=5 and temp="2023-03". A
                    ' second call splits off "03" as the month, leaving the year in front.
                    If yyyycheck = 1 Then
                        flag = 1
                        flag = achpres(Source, pos, flag)
                        dd = CShort(Mid(Source, flag + 1))
                        If dd > 31 Then
                            Return ""
                        End If
                        temp = Mid(Source, 1, flag - 1)
                        flag = 1
                        flag = achpres(temp, pos, flag)
                        If flag < 0 Then
                            Return ""
                        Else
                            mmtext = Mid(temp, flag + 1)
                        End If
                        If Not IsNumeric(mmtext) Then
                            mmtext = VB6.Format(CDate("24-" & mmtext & "-2003"), "dd-mmm-yy")
                            mm = Month(CDate(mmtext))
                        Else
                            mm = CShort(mmtext)
                        End If
                        If mm > 12 Then
                            Return ""
                        End If
                    Else
                        ' Month-first branch: the first segment is the month, which may be a name,
                        ' the second is the day, and the year follows.
                        mmtext = Mid(Source, 1, flag - 1)
                        If Not IsNumeric(mmtext) Then
                            mmtext = VB6.Format(CDate("24-" & mmtext & "-2003"), "dd-mmm-yy")
                            mm = Month(CDate(mmtext))
                        Else
                            mm = CShort(mmtext)
                        End If
                        If mm > 12 Then
                            Return ""
                        End If
                        temp = Mid(Source, flag + 1)
                        flag = 0
                        flag = achpres(temp, pos, flag)
                        If flag < 0 Then
                            Return ""
                        Else
                            dd = CShort(Mid(temp, 1, flag - 1))
                        End If
                        If dd > 31 Then
                            Return ""
                        End If
                    End If
                End If
                ' temp now holds the part that still contains the year. In year-first mode the
                ' year lies before the separator just found; otherwise it lies after it.
                If yyyycheck = 1 Then
                    temp = Mid(temp, 1, flag - 1)
                Else
                    temp = Mid(temp, flag + 1)
                End If
                flag = 0
                ' The year part must contain no further separator and be exactly 2 or 4 characters
                ' long. So "5-3-23" passes, while "5-3-123" and "5-3-2023-1" give "".
                If achpres(temp, pos, flag) > 0 Then
                    Return ""
                Else
                    Select Case Len(temp)
                        Case 2
                        Case 4
                        Case Else
                            Return ""
                    End Select
                    yyyy = CShort(temp)
                    ' DateSerial rolls an excess day into the next month. For example, day 31 of
                    ' month 4 comes out as 01-May, because the day check above does not consider
                    ' month length.
                    datevalidity = VB6.Format(DateSerial(yyyy, mm, dd), "dd-mmm-yyyy")
                    ' A 4-digit year below 100 is expanded by DateSerial like a 2-digit one. For
                    ' "15-03-0025", CShort gives 25, the formatted year differs from "0025", and
                    ' the year text is put back as typed, giving "15-Mar-0025".
                    If Len(temp) = 4 And Year(CDate(datevalidity)) <> CDbl(temp) Then
                        Return Replace(datevalidity, "-" + CStr(Year(CDate(datevalidity))), "-" + temp)
                    End If
                End If
            End If
        Else
            Return ""
        End If
        Return datevalidity
exitblank:
        Return ""
checkerr:
        msglog(Err.Description & " datevalidity ", False, True)
        Return datevalidity
    End Function

    ''' <summary>
    ''' Returns the grid row whose column 8 equals in_dex. Head selects the scan direction,
    ''' ForYrchMainGrd restricts the match to "MAIN" rows, and Subwindow_Zerocol restricts it to
    ''' rows with that column-0 tag. A miss returns 0, or -1 when RetMinus=1.
    ''' </summary>
    Public Function searchforindex(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal in_dex As String, ByVal row As Integer, ByVal Head As Integer, Optional ByRef ForYrchMainGrd As Boolean = False, Optional ByVal RetMinus As Byte = 0, Optional ByVal Subwindow_Zerocol As String = "") As Integer
        On Error GoTo errhand
        Dim i, rno As Integer
        Dim temp As String
        Dim OK As Boolean
        Dim headon_2 As Boolean
        Dim OK1 As Boolean
        in_dex = Trim(in_dex)
        ' Main-grid layout: the first digit of the index picks a group, and row and Head are
        ' ignored.
        If Trim(msfg1.TextMatrix(0, 0)) = "MAIN" Then
            rno = CInt(Val(Left(in_dex, 1)))
            ' arrindexposition gives the first row of that digit's group, and -1 means the group
            ' has no rows. For example, in_dex "3.2" gives rno=3, and the scan starts at the row
            ' stored for 3.
            row = arrindexposition(rno)
            If row = -1 Then
                searchforindex = 0
            Else
                ' Groups are contiguous, so the scan stops at the first row whose index begins
                ' with another digit instead of reading the rest of the grid.
                For i = row To msfg1.Rows - 1
                    temp = Trim(msfg1.TextMatrix(i, 8))
                    If Val(Left(temp, 1)) <> rno Then
                        searchforindex = 0
                        Exit For
                    Else
                        If temp = in_dex Then
                            OK = True
                            searchforindex = i
                            Exit Function
                        End If
                    End If
                Next
            End If
        Else
            ' A Head of 7 or more searches upward from row toward row 0.
            If Head >= 7 Then
                headon_2 = True
            Else
                headon_2 = False
            End If
            ' Head=1 searches the whole grid from the top, regardless of the row passed in.
            If Head = 1 Then
                If ForYrchMainGrd = False Then
                    If Trim(Subwindow_Zerocol) = "" Then
                        'no need to search within subwindow
                        For i = 0 To msfg1.Rows - 1
                            If Trim(msfg1.TextMatrix(i, 8)) = in_dex Then
                                OK = True
                                searchforindex = i
                                Exit Function
                            End If
                        Next
                    Else
                        Subwindow_Zerocol = UCase(Trim(Subwindow_Zerocol))
                        ' The subwindow's rows are taken as one contiguous block. OK1 marks entry
                        ' into the block, and the first non-matching row after it ends the search.
                        For i = 0 To msfg1.Rows - 1
                            If UCase(Trim(msfg1.TextMatrix(i, 0))) = Subwindow_Zerocol Then
                                OK1 = True
                                If Trim(msfg1.TextMatrix(i, 8)) = in_dex Then
                                    OK = True
                                    searchforindex = i
                                    Exit Function
                                End If
                            Else
                                If OK1 Then
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                Else
                    ' For the main grid, a row counts only if column 0 reads "MAIN" as well as the
                    ' index matching.
                    If Trim(Subwindow_Zerocol) = "" Then
                        'no need to search within subwindow
                        For i = 0 To msfg1.Rows - 1
                            If Trim(msfg1.TextMatrix(i, 8)) = in_dex Then
                                If UCase(Trim(msfg1.TextMatrix(i, 0))) = "MAIN" Then
                                    OK = True
                                    searchforindex = i
                                    Exit Function
                                End If
                            End If
                        Next
                    Else
                        ' When both filters apply, a matching row may be anywhere, so there is no
                        ' early stop at the end of a block.
                        Subwindow_Zerocol = UCase(Trim(Subwindow_Zerocol))
                        For i = 0 To msfg1.Rows - 1
                            If Trim(msfg1.TextMatrix(i, 8)) = in_dex Then
                                If UCase(Trim(msfg1.TextMatrix(i, 0))) = Subwindow_Zerocol Then
                                    OK = True
                                    searchforindex = i
                                    Exit Function
                                End If
                            End If
                        Next
                    End If
                End If
            Else
                If headon_2 = True Then
                    If ForYrchMainGrd = False Then
                        If Trim(Subwindow_Zerocol) = "" Then
                            'no need to search within subwindow
                            For i = row To 0 Step -1
                                If Trim(msfg1.TextMatrix(i, 8)) = in_dex Then
                                    OK = True
                                    searchforindex = i
                                    Exit Function
                                End If
                            Next
                        Else
                            Subwindow_Zerocol = UCase(Trim(Subwindow_Zerocol))
                            For i = row To 0 Step -1
                                If UCase(Trim(msfg1.TextMatrix(i, 0))) = Subwindow_Zerocol Then
                                    OK1 = True
                                    If Trim(msfg1.TextMatrix(i, 8)) = in_dex Then
                                        OK = True
                                        searchforindex = i
                                        Exit Function
                                    End If
                                Else
                                    If OK1 Then
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    Else
                        If Trim(Subwindow_Zerocol) = "" Then
                            'no need to search within subwindow
                            For i = row To 0 Step -1
                                If Trim(msfg1.TextMatrix(i, 8)) = in_dex Then
                                    If UCase(Trim(msfg1.TextMatrix(i, 0))) = "MAIN" Then
                                        OK = True
                                        searchforindex = i
                                        Exit Function
                                    End If
                                End If
                            Next
                        Else
                            Subwindow_Zerocol = UCase(Trim(Subwindow_Zerocol))
                            For i = row To 0 Step -1
                                If Trim(msfg1.TextMatrix(i, 8)) = in_dex Then
                                    If UCase(Trim(msfg1.TextMatrix(i, 0))) = Subwindow_Zerocol Then
                                        OK = True
                                        searchforindex = i
                                        Exit Function
                                    End If
                                End If
                            Next
                        End If
                    End If
                Else
                    ' Head values from 2 to 6, or 0, scan downward from the given row to the last
                    ' row.
                    If ForYrchMainGrd = False Then
                        If Trim(Subwindow_Zerocol) = "" Then
                            'no need to search within subwindow
                            For i = row To msfg1.Rows - 1
                                If Trim(msfg1.TextMatrix(i, 8)) = in_dex Then
                                    OK = True
                                    searchforindex = i
                                    Exit Function
                                End If
                            Next
                        Else
                            Subwindow_Zerocol = UCase(Trim(Subwindow_Zerocol))
                            For i = row To msfg1.Rows - 1
                                If UCase(Trim(msfg1.TextMatrix(i, 0))) = Subwindow_Zerocol Then
                                    OK1 = True
                                    If Trim(msfg1.TextMatrix(i, 8)) = in_dex Then
                                        OK = True
                                        searchforindex = i
                                        Exit Function
                                    End If
                                Else
                                    If OK1 Then
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    Else
                        If Trim(Subwindow_Zerocol) = "" Then
                            'no need to search within subwindow
                            For i = row To msfg1.Rows - 1
                                If Trim(msfg1.TextMatrix(i, 8)) = in_dex Then
                                    If UCase(Trim(msfg1.TextMatrix(i, 0))) = "MAIN" Then
                                        OK = True
                                        searchforindex = i
                                        Exit Function
                                    End If
                                End If
                            Next
                        Else
                            Subwindow_Zerocol = UCase(Trim(Subwindow_Zerocol))
                            For i = row To msfg1.Rows - 1
                                If Trim(msfg1.TextMatrix(i, 8)) = in_dex Then
                                    If UCase(Trim(msfg1.TextMatrix(i, 0))) = Subwindow_Zerocol Then
                                        OK = True
                                        searchforindex = i
                                        Exit Function
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If

        End If
        ' A miss otherwise leaves the default 0, which looks the same as a match on row 0.
        ' RetMinus=1 lets callers tell these cases apart.
        If RetMinus = 1 And OK = False Then
            Return -1
            'means do not show invalid index message
        End If
        Exit Function
errhand:
        ' The error is logged with the index and Head, and the function returns whatever value it
        ' held, normally 0.
        SpecialErrorMsgLog(Err.Description, "searchforindex", "in_dex =" & in_dex & ",Head =" & Head, msfg1, True, False, False, False, -1)
        Exit Function
    End Function

    ''' <summary>
    ''' Finds the row whose column 14 equals categ, using the same grouping and direction rules as
    ''' searchforindex, except that Head=1 is not special and there is no main-grid filter. Every
    ''' miss returns 0.
    ''' </summary>
    Public Function searchforcategory(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal categ As String, Optional ByVal row As Integer = 0, Optional ByVal Head As Integer = 0, Optional ByVal Subwindow_Zerocol As String = "") As Integer
        On Error GoTo errhand
        Dim i, columnn, rno As Integer
        Dim headon_2 As Boolean
        Dim OK As Boolean
        categ = Trim(categ)
        columnn = 14
        If Trim(msfg1.TextMatrix(0, 0)) = "MAIN" Then
            rno = CInt(Val(Left(categ, 1)))
            row = arrindexposition(rno)
            If row = -1 Then
                searchforcategory = 0
                Exit Function
            End If
            ' The group is still decided by the first digit of column 8, but the match is made on
            ' column 14. So categ must begin with the same digit as its rows' index.
            For i = row To msfg1.Rows - 1
                If Val(Left(Trim(msfg1.TextMatrix(i, 8)), 1)) <> rno Then
                    searchforcategory = 0
                    Exit Function
                Else
                    If Trim(msfg1.TextMatrix(i, columnn)) = categ Then
                        searchforcategory = i
                        Exit Function
                    End If
                End If
            Next
        Else
            ' A Head below 7 scans downward from row. Because row defaults to 0, an omitted row
            ' means a search of the whole grid.
            If Head >= 7 Then
                headon_2 = True
            Else
                headon_2 = False
            End If
            If headon_2 = True Then
                If Trim(Subwindow_Zerocol) = "" Then
                    'no need to search within subwindow
                    For i = row To 0 Step -1
                        If Trim(msfg1.TextMatrix(i, columnn)) = categ Then
                            searchforcategory = i
                            Exit Function
                        End If
                    Next
                Else
                    Subwindow_Zerocol = UCase(Trim(Subwindow_Zerocol))
                    For i = row To 0 Step -1
                        If UCase(Trim(msfg1.TextMatrix(i, 0))) = Subwindow_Zerocol Then
                            OK = True
                            If Trim(msfg1.TextMatrix(i, columnn)) = categ Then
                                searchforcategory = i
                                Exit Function
                            End If
                        Else
                            ' Leaving the subwindow's block without a match returns the unset
                            ' result, 0.
                            If OK Then
                                Return searchforcategory
                            End If
                        End If
                    Next
                End If
            Else
                If Trim(Subwindow_Zerocol) = "" Then
                    'no need to search within subwindow
                    For i = row To msfg1.Rows - 1
                        If Trim(msfg1.TextMatrix(i, columnn)) = categ Then
                            searchforcategory = i
                            Exit Function
                        End If
                    Next
                Else
                    Subwindow_Zerocol = UCase(Trim(Subwindow_Zerocol))
                    For i = row To msfg1.Rows - 1
                        If UCase(Trim(msfg1.TextMatrix(i, 0))) = Subwindow_Zerocol Then
                            OK = True
                            If Trim(msfg1.TextMatrix(i, columnn)) = categ Then
                                searchforcategory = i
                                Exit Function
                            End If
                        Else
                            If OK Then
                                Return searchforcategory
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Exit Function
errhand:
        SpecialErrorMsgLog(Err.Description, "searchforcategory", "Categ =" & categ & ",Head =" & Head, msfg1, True, False, False, False, -1)
        Exit Function
    End Function

    ''' <summary>
    ''' Recalculates formulas, then saves, discards or keeps the file. It returns "ok" or "cancel"
    ''' after a save attempt, "no" when changes are dropped, "cancel" when the user cancels, and ""
    ''' when nothing was decided or the file is locked.
    ''' </summary>
    Public Function save_validate(ByVal CommonDialog1 As Object, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal strmsg As String) As String
        On Error GoTo errhand
        Dim msg As Short
        Dim datechange As Boolean
        Dim fso As Scripting.FileSystemObject
        save_validate = ""
        ' A file locked by an earlier error is not saved. The edit flags are reset and "" is
        ' returned.
        If FileLockedByError = 1 Then
            setflags_forfile_edit(True)
            Exit Function
        End If
        ' Formulas are recalculated over at least 20 rows, or over rowsel when it is larger. For
        ' years from 2015 onward outside full mode, the count is always 20.
        If ay_First_part >= 2015 And fullmode = False Then
            ' The tag is visible in the module while processformula runs and is cleared
            ' afterwards, so later calls from elsewhere do not carry it.
            Processformula_calledproc = "save_validate1"
            processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
        Else
            If rowsel < 20 Then
                Processformula_calledproc = "save_validate2"
                processformula(msfg1, 20, False, False, False, False, False, False, "", 0)
            Else
                Processformula_calledproc = "save_validate3"
                processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
            End If
        End If
        Processformula_calledproc = ""

        ' The failure flag is cleared before saving, so a value of 1 after process_save can only
        ' come from this attempt.
        If FileSaveFailureMsg = 1 Then FileSaveFailureMsg = 0
        ' Saving is considered when there are unsaved changes on a writable file, or when an
        ' e-filing save was requested, even if changes were already saved.
        If ((changes_saved = False And ReadOnlyFile = "") Or efillingSave = 1) Then
            ' During imports and TDS export, the user is not asked and the changes are treated as
            ' declined.
            If IsConvertorImport() Or importall = 5 Or importall = 2 Or importall = 3 Or importall = 4 Or ExportDataToTDS = 1 Or importall = 8 Or importall = 9 Then
                msg = vbNo
            Else
                ' An e-filing save answers yes without a prompt, and its flag is cleared so that
                ' it applies only once.
                If efillingSave = 1 Then

                    msg = vbYes

                    setflags_forfile_edit(False)
                    efillingSave = 0
                Else
                    ' Exclamation plus button codes 2 and 1 make 3, the Yes/No/Cancel button set,
                    ' which is why the result is tested against vbYes, vbNo and vbCancel.
                    msg = MsgBoxvb6(strmsg, vbExclamation + vbAbortRetryIgnore + vbOKCancel, "File Save")
                    ' datechange is set only when the user was actually asked. The e-filing table
                    ' below is updated only for such prompted saves.
                    datechange = True
                End If
            End If
            If msg = vbYes Then
                ' process_save must return exactly "ok"; any other reply counts as a cancelled
                ' save.
                If process_save(CommonDialog1, msfg1, False, "", "") = "ok" Then
                    save_validate = "ok"
                Else
                    save_validate = "cancel"
                End If
                If FileSaveFailureMsg = 1 Then
                    save_validate = "cancel"
                End If
                ' After a prompted save that did not end in cancel, the e-filing table is updated
                ' for years from 2020 onward when a current file name exists.
                If datechange Then
                    If UCase(Trim(save_validate)) <> "CANCEL" Then
                        If (ay_First_part >= 2020) Then
                            If Trim(curfile) <> "" Then
                                add_details_to_efilingtable(ConCommonMIS, True)
                            End If
                        End If
                    End If
                End If
            ElseIf msg = vbNo Then
                ' Declining discards the autosave copy and clears its path, so it cannot later be
                ' taken as pending work.
                save_validate = "no"
                fso = New Scripting.FileSystemObjectClass
                If fso.FileExists(autosavefile) = True Then
                    fso.DeleteFile(autosavefile, True)
                End If
                autosavefile = ""
                setflags_forfile_edit(True)

                ' The MIS database is updated here only when GST_Software is 0, because the Exit
                ' Function below skips the common update at the end.
                If GST_Software = 0 Then
                    MIS_UpdateFromGrdToDB(False, Nothing, 0, False)
                End If
                If datechange Then
                    If (ay_First_part >= 2020) Then
                        If Trim(curfile) <> "" Then
                            add_details_to_efilingtable(ConCommonMIS, True)
                        End If
                    End If
                End If

                Exit Function
            ElseIf msg = vbCancel Then
                ' Cancel leaves the file unsaved, but execution still falls through to the MIS
                ' update below.
                save_validate = "cancel"
            End If
        Else
            ' A file already saved, or read-only, still gets its e-filing record outside imports
            ' and exports, under the same year and file-name conditions.
            If Not IsConvertorImport() And importall <> 5 And importall <> 2 And importall <> 3 And importall <> 4 And ExportDataToTDS <> 1 And importall <> 8 And importall <> 9 Then
                If (ay_First_part >= 2020) Then
                    If Trim(curfile) <> "" Then
                        add_details_to_efilingtable(ConCommonMIS, True)
                    End If
                End If
            End If
        End If
        ' Reached on the yes, cancel and already-saved paths. The grid is pushed to the MIS
        ' database regardless of whether the save succeeded.
        MIS_UpdateFromGrdToDB(False, Nothing, 0, False)
        Exit Function
errhand:
        ' The error is logged and the function returns whatever result had been set before the
        ' failure.
        msglog(Err.Description & " save_validate ", False, True)
        Exit Function
    End Function

End Module
