' Moves a tax-audit subtable's rows from one grid into another, starts a .NET executable after a
' framework check, writes e-filing upload details into a per-assessment-year table on the
' ConCommonMIS connection, and maintains the file-type history kept in frmmain.msfg1. The history
' lives in two parallel comma-separated cells: row 5 column 1 holds file types and row 5 column 2
' holds the matching row 6 column 5 values. UpdateFileTypeHistory appends one entry to each list
' when something changes. UpdtFileTypeHistory_VerConv instead replaces both lists with a full
' chain built from the current type.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction2
    ''' <summary>
    ''' subtablename must contain "+". Its text before the "+" (cmpval) finds the row in msfg3cdgrd
    ''' whose column 17 is that prefix. Without a "+", Mid gets a negative length, which raises an
    ''' error that Err_Part logs. subtableCnt of -1 asks for a rescan of existing suffixes; any
    ''' other value is just incremented. Both subtableCnt and RemovedRowcnt are returned through
    ''' ByRef.
    ''' </summary>
    Private Sub CutAndPaste_TaxAuditSubtable(ByRef msfg3cdgrd As AxwingridCAERPV1.Axwingrid, ByRef msfgitrGrd As AxwingridCAERPV1.Axwingrid, ByRef subtablename As String, ByRef RemovedRowcnt As Integer, ByRef subtableCnt As Integer)
        On Error GoTo Err_Part
        Dim chkno As Integer, j As Integer, itrno As Integer
        Dim ann As String, cmpval As String, lastsrow As Integer, lastsrow2 As Integer
        cmpval = (Mid(subtablename, 1, InStr(1, subtablename, "+") - 1))
        chkno = -1 : lastsrow = 0
        ' The scan stops at the first row whose KEY_NOTIFY column reads "Annex 1". Rows after it
        ' are never matched or counted, and copied rows are inserted at that position. If no such
        ' row exists, lastsrow2 stays 0.
        For j = 0 To msfg3cdgrd.Rows - 1
            If subtableCnt = -1 Then
                If InStr(1, msfg3cdgrd.TextMatrix(j, 17), "+") > 0 Then
                    ' Mid starts at the "+" itself, so "SchA+3" gives Val("+3") = 3.
                    itrno = Val(Mid(msfg3cdgrd.TextMatrix(j, 17), InStr(1, msfg3cdgrd.TextMatrix(j, 17), "+")))
                    If itrno > lastsrow Then lastsrow = itrno
                End If
            End If
            If UCase(Trim(msfg3cdgrd.TextMatrix(j, 17))) = UCase(Trim(cmpval)) Then
                chkno = j
            ElseIf UCase(Trim(msfg3cdgrd.TextMatrix(j, KEY_NOTIFY))) = UCase("Annex 1") Then
                lastsrow2 = j
                Exit For
            End If
        Next j
        ' If suffixes 1 and 3 were seen, the new number is 4. A caller that passes back the
        ' previous count gets the next number without a rescan.
        If subtableCnt = -1 Then
            subtableCnt = lastsrow + 1
        Else
            subtableCnt = subtableCnt + 1
        End If
        msfgitrGrd.TextMatrix(msfgitrGrd.Row, 17) = Trim(cmpval)
        cmpval = cmpval & "+" & subtableCnt
        RemovedRowcnt = 0
        ' The matched row gets the numbered key, e.g. "SchA+4". Column 3 is copied from the itr
        ' row, using the column index stored in that row's column 11.
        msfg3cdgrd.TextMatrix(chkno, 17) = cmpval
        msfg3cdgrd.TextMatrix(chkno, 3) = msfgitrGrd.TextMatrix(msfgitrGrd.Row, msfgitrGrd.TextMatrix(msfgitrGrd.Row, 11))
        ' This positioning compares column 0 exactly, while the copy loop below trims and ignores
        ' case.
        For j = msfgitrGrd.Row To msfgitrGrd.Rows - 1
            If msfgitrGrd.TextMatrix(j, 0) = subtablename Then
                msfgitrGrd.Row = j
                Exit For
            End If
        Next j
        ' Each matching row is inserted at lastsrow2, so rows keep their order ahead of the "Annex
        ' 1" row. The row is then removed from the source grid, and j is decremented so the row
        ' that shifted up into position j is examined next.
        For j = msfgitrGrd.Row To msfgitrGrd.Rows - 1
            If UCase(Trim(msfgitrGrd.TextMatrix(j, 0))) = UCase(Trim(subtablename)) Then
                msfg3cdgrd.AddItem(" ", lastsrow2)
                For itrno = 1 To msfgitrGrd.Cols - 1
                    msfg3cdgrd.TextMatrix(lastsrow2, itrno) = msfgitrGrd.TextMatrix(j, itrno)
                Next itrno
                msfg3cdgrd.TextMatrix(lastsrow2, 0) = cmpval
                msfg3cdgrd.TextMatrix(lastsrow2, KEY_NOTIFY) = "3CD"
                lastsrow2 = lastsrow2 + 1
                msfgitrGrd.RemoveItem(j)
                RemovedRowcnt = RemovedRowcnt + 1
                j = j - 1
            End If
            ' The For bound was fixed when the loop started, but removals shrink the grid; this
            ' check stops j from running past the last remaining row.
            If j >= msfgitrGrd.Rows - 1 Then Exit For
        Next
        Exit Sub
Err_Part:
        ' Errors are only logged, so the ByRef outputs and both grids may be left partly updated.
        msglog(Err.Description & Space(10) & "CutAndPaste_TaxAuditSubtable", False, True)
    End Sub
    ''' <summary>
    ''' A zero result from CheckDotnetFrameworkVersion starts the "DOTNET4Full" download routine and
    ''' returns False without launching. Otherwise curdir1 &amp; ExePath is run with cmdln. True
    ''' only means CheckAndShell returned without raising an error.
    ''' </summary>
    Function Open_Dotnet_Exe(ByVal frm As Object, ByVal ExePath As String, Optional ByVal cmdln As String = "") As Boolean
        On Error GoTo Error_Part
        Dim netOK As Boolean = False
        Dim msg As Boolean = False

        If ModFilter.CheckDotnetFrameworkVersion(netOK, msg) = 0 Then
            Call ModFilter.CheckAndDownloadOtherfeature(frm, "DOTNET4Full", False, False, False)
            Open_Dotnet_Exe = False
            Exit Function
        Else
            Call CheckAndShell(curdir1 & ExePath, cmdln, False, vbNormalFocus, -1, "")
            Open_Dotnet_Exe = True
            Exit Function
        End If
Error_Part:
        Open_Dotnet_Exe = False
        msglog(Err.Description & Space(10) & "Open_Dotnet_Exe", False, True)
    End Function
    ''' <summary>
    ''' Builds a pipe-delimited list of values and pairs each one by position with a comma-separated
    ''' column list read from a global constant. It then updates or inserts one row, keyed on
    ''' AssesseePAN, FormName and File_type.
    ''' </summary>
    Public Function SaveUploadDetailsInOtherEfilingComMIS(ByVal savevalstr As String, ByVal DiffAssesseUpdate As Boolean, ByVal sCAName As String, Optional ByRef VerCon As Boolean = False, Optional ByRef RevisedFile_Other_Forms As Boolean = False, Optional ByRef fromchrome As Boolean = False)
        Dim valstr As String, colnames As String, CurFilePAN As String, FormCode As String, FileType As String
        Dim Cnt As Integer, rssave As ADODB.Recordset, SetVal As String, fso As Scripting.FileSystemObject
        SaveUploadDetailsInOtherEfilingComMIS = Nothing : On Error GoTo errHandl
        colnames = "" : SetVal = ""
        fso = New Scripting.FileSystemObject
        rssave = New ADODB.Recordset
        CurFilePAN = "" : FormCode = "" : FileType = ""
        Dim colname As String, colvals() As String, vals() As String, cnt1 As Integer, cnt2 As Integer, errinsert As Boolean

        ' Only the non-VerCon column list expects the CA name, so " |" & sCAName is appended only
        ' in that branch.
        If VerCon Then
            colname = GetGlobalConstantValue("OtherEfilingMISCol_VerConv", "")
        Else
            colname = GetGlobalConstantValue("OtherEfilingMISCol_Above2013", "")
            savevalstr = savevalstr & " |" & sCAName
        End If
        ' Two empty fields are appended so the later values keep the same positions as their
        ' columns.
        If Not DiffAssesseUpdate Then
            savevalstr = savevalstr & "|" & Trim(frmmain.msfg1.TextMatrix(0, 34))
            savevalstr = savevalstr & "|" & frmmain.txtname(0).Text
        Else
            savevalstr = savevalstr & "|"
            savevalstr = savevalstr & "|"
        End If
        If RevisedFile_Other_Forms Then
            savevalstr = savevalstr & "|REVISED" : FileType = "REVISED"
        Else
            savevalstr = savevalstr & "|ORIGINAL" : FileType = "ORIGINAL"
        End If
        ' vals(i) is written to colvals(i), so the column list needs at least as many entries as
        ' there are values, or colvals(Cnt) fails. For example, "X|Y" (not VerCon, not
        ' DiffAssesseUpdate, original) becomes "X|Y |CA|pan|name|ORIGINAL", which is six fields.
        vals = Split(savevalstr, "|")
        If savevalstr = "" Then
            cnt2 = -1
        Else
            cnt2 = UBound(vals)
        End If
        colvals = Split(colname, ",")
        If colname = "" Then
            cnt1 = -1
        Else
            cnt1 = UBound(colvals)
        End If
        For Cnt = LBound(vals) To cnt2
            ' Single quotes are doubled for the SQL literals. colnames becomes the VALUES list and
            ' SetVal becomes the UPDATE assignments.
            colnames = colnames & ",'" & Replace(vals(Cnt), "'", "''") & "'"
            SetVal = SetVal & "," & colvals(Cnt) & "='" & Replace(vals(Cnt), "'", "''") & "'"
        Next

        If Mid(Trim(colnames), 1, 1) = "," Then
            colnames = Mid(Trim(colnames), 2)
        End If
        If Mid(Trim(SetVal), 1, 1) = "," Then
            SetVal = Mid(Trim(SetVal), 2)
        End If

        ' The key fields are filled only on these paths. Otherwise PAN and form name stay empty,
        ' and the lookup below matches rows with empty keys.
        If VerCon = True Or fromchrome Then
            CurFilePAN = vals(3) ' AssesseePAN
            FormCode = vals(4) ' FormName
        End If
        valstr = Replace(colname, ",", "|")
        Dim table As String
        ' For an AssYear such as "2019-2020", Mid gives "19" and "20", so the table is
        ' Others_Efiling1920.
        table = "Others_Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 8)
        ' Cursor type 2 and lock type 3 are ADO's dynamic cursor and optimistic locking.
        rssave.Open("select * from " & table & " where AssesseePAN='" & Replace(CurFilePAN, "'", "''") & "' and FormName='" & Replace(FormCode, "'", "''") & "'" & _
                 "  and File_type='" & FileType & "'", ConCommonMIS, 2, 3)
        If Not rssave.EOF Then
            ' An existing row is updated and re-stamped with Date_Time. The log receives the
            ' column list rejoined with pipes.
            ConCommonMIS.Execute("Update " & table & " set " & SetVal & ",Date_Time='" & VB6.Format(Now, "dd-mmm-yyyy hh:mm:ss") & _
                            "' where AssesseePAN='" & Replace(CurFilePAN, "'", "''") & "' and FormName='" & Replace(FormCode, "'", "''") & "'" & _
                            " and File_type='" & FileType & "'")
            SaveMisUpdationINUpdationLog(table, CurFilePAN & "|" & FormCode & "|" & FileType, "Update", valstr, False, False)
        Else
            ' Only version-conversion inserts add WorkListApprove. Every insert adds Date_Time
            ' after the positional columns.
            If VerCon Then
                colname = colname & ",WorkListApprove"
                colnames = colnames & ",'Not available'"
            End If
            colname = colname & ",Date_Time"
            colnames = colnames & ",'" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "'"
            ConCommonMIS.Execute("Insert into " & table & "(" & colname & ") values(" & colnames & ")")
            SaveMisUpdationINUpdationLog(table, CurFilePAN & "|" & FormCode & "|" & FileType, "ADDNEW", "", False, False)
        End If
        If rssave.State = 1 Then rssave.Close()
        rssave = Nothing
Function_Exit:
Exit Function
errHandl:
        ' And binds tighter than Or, so the DatabaseType test applies only to the "INVALID OBJECT
        ' NAME" check. On a missing table, the table files are created, the connection is
        ' reopened, and Resume retries the failing statement. errinsert limits this to one retry.
        If Err.Number = -2147217865 And Not errinsert Then
            If InStr(1, Err.Description, "The Microsoft Jet database engine cannot find the input table or query") > 0 Or InStr(1, Err.Description, "Make sure it exists and that its name is spelled correctly.") > 0 Or InStr(1, UCase(Err.Description), "INVALID OBJECT NAME", CompareMethod.Text) > 0 And (DatabaseType And 1) = 1 Then
                Call createFilesForEfilingProcessingStatusCheck(Miscdb_Folder_Path & "\" & ConCommonMIS.ConnectionString, "Othersefiling", "", AssYear)
                ConCommonMIS.Close()
                ConCommonMIS.Open()
                If Not (DatabaseType And 1) = 1 Then SaveMisUpdationINUpdationLog(table, "", "CreateEfilingTable", "", False, False)
                errinsert = True

                Resume
            End If
            msglog(Err.Description & Space(10) & "SaveUploadDetailsInOtherEfilingComMIS", False, True)
        Else
            msglog(Err.Description & Space(10) & "SaveUploadDetailsInOtherEfilingComMIS", False, True)
        End If
        ' Reached only on the error path; the normal path has already closed the recordset.
        close_recordsetcommon(rssave, 0, 0, True)
    End Function
    ''' <summary>
    ''' An entry is appended when the last type in row 5 column 1 differs from the current type, or
    ''' when the last value in row 5 column 2 differs from row 6 column 5. For example, "Original"
    ''' followed by current "Revised" becomes "Original,Revised".
    ''' </summary>
    Public Function UpdateFileTypeHistory(ByVal sCurFilType As String)
        Dim sFtypefrmhistory1 As String, sFtypefrmhistory2 As String
        UpdateFileTypeHistory = Nothing : On Error GoTo UpdateFileTypeHistory
        sFtypefrmhistory1 = frmmain.msfg1.TextMatrix(5, 1)
        sFtypefrmhistory2 = frmmain.msfg1.TextMatrix(5, 2)
        ' When no type is passed, it is derived from grid values by a formula. Per the formula,
        ' years before 2013 yield codes 0 to 3 and later years yield names such as "Original" or
        ' "Revised_Defective".
        If sCurFilType = "" Then sCurFilType = get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}" _
                                                    & "E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]" _
                                                    & ":[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:" _
                                    & "[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]")
        ' The text after the last comma is compared; if there is no comma, InStrRev returns 0 and
        ' the whole string is compared.
        If Not (Trim(UCase(Mid(sFtypefrmhistory2, InStrRev(sFtypefrmhistory2, ",") + 1))) = Trim(UCase(frmmain.msfg1.TextMatrix(6, 5))) _
          ) Or Not (Trim(UCase(Mid(sFtypefrmhistory1, InStrRev(sFtypefrmhistory1, ",") + 1))) = Trim(UCase(sCurFilType))) Then
            If Trim(frmmain.msfg1.TextMatrix(5, 1)) = "" Then
                frmmain.msfg1.TextMatrix(5, 1) = sCurFilType
                frmmain.msfg1.TextMatrix(5, 2) = frmmain.msfg1.TextMatrix(6, 5)
            Else
                frmmain.msfg1.TextMatrix(5, 1) = frmmain.msfg1.TextMatrix(5, 1) & "," & sCurFilType
                frmmain.msfg1.TextMatrix(5, 2) = frmmain.msfg1.TextMatrix(5, 2) & "," & frmmain.msfg1.TextMatrix(6, 5)
                ' This runs only when the file type itself changed. For ay_First_part below 2022,
                ' row 1 column 26 is moved into the comma list in row 7 column 10. For 2020 and
                ' 2021, row 8 column 9 is also moved into the pipe list in row 8 column 30.
                If Not Trim(UCase(Mid(sFtypefrmhistory1, InStrRev(sFtypefrmhistory1, ",") + 1))) = Trim(UCase(sCurFilType)) Then
                    If ay_First_part < 2022 Then  ''for 22-23 irrelevant
                        frmmain.msfg1.TextMatrix(5, 26) = ""
                        If Trim(frmmain.msfg1.TextMatrix(1, 26)) <> "" Then
                            frmmain.msfg1.TextMatrix(7, 10) = frmmain.msfg1.TextMatrix(7, 10) & "," & frmmain.msfg1.TextMatrix(1, 26)
                        End If
                        frmmain.msfg1.TextMatrix(1, 26) = ""
                        If ay_First_part >= 2020 Then 'for 22-23 irrelevant
                            frmmain.msfg1.TextMatrix(8, 12) = ""
                            frmmain.msfg1.TextMatrix(8, 13) = ""
                            If Trim(frmmain.msfg1.TextMatrix(8, 9)) <> "" Then
                                frmmain.msfg1.TextMatrix(8, 30) = frmmain.msfg1.TextMatrix(8, 30) & "|" & frmmain.msfg1.TextMatrix(8, 9)
                            End If
                            frmmain.msfg1.TextMatrix(8, 9) = ""
                            ereturnsatge_icons_hide()
                        End If
                    End If
                End If
                ' For 2022 onward, this runs whenever either compared value changed, not only when
                ' the type changed.
                If GST_Software = 0 Then
                    If Not ay_First_part < 2022 Then
                        Uploaded_det_historycell_update()
                        ereturnsatge_icons_hide()
                    End If
                End If
            End If
        End If
Function_Exit:
        Exit Function
UpdateFileTypeHistory:
        msglog(Err.Description & Space(10) & "UpdateFileTypeHistory", False, True)
        Exit Function
    End Function
    ''' <summary>
    ''' The history is rebuilt from the current type alone: the implied earlier types are listed
    ''' first, each with a "0" placeholder value. For example, Revised_Rectified with row 6 column 5
    ''' "X" gives "Original,Revised,Revised_Rectified" and "0,0,X".
    ''' </summary>
    Public Function UpdtFileTypeHistory_VerConv(ByRef VersionCon_FileSave As Byte)
        Dim sFtypefrmhistory1 As String
        Dim finalvalstr As String, finalcolstr As String, strvalhistory As String

        UpdtFileTypeHistory_VerConv = Nothing : On Error GoTo errHandl
        sFtypefrmhistory1 = get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}" _
                                                      & "E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]" _
                                                      & ":[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:" _
                                      & "[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]")
        strvalhistory = frmmain.msfg1.TextMatrix(6, 5)
        If Trim(sFtypefrmhistory1) = "Original" Then
            finalvalstr = "Original"
            finalcolstr = strvalhistory
        ElseIf Trim(sFtypefrmhistory1) = "Revised" Then
            finalvalstr = "Original,Revised"
            finalcolstr = "0," & strvalhistory
        ElseIf Trim(sFtypefrmhistory1) = "Rectified" Then
            finalvalstr = "Original,Rectified"
            finalcolstr = "0," & strvalhistory
        ElseIf Trim(sFtypefrmhistory1) = "Defective" Then
            finalvalstr = "Original,Defective"
            finalcolstr = "0," & strvalhistory
        ElseIf Trim(sFtypefrmhistory1) = "Revised_Rectified" Then
            finalvalstr = "Original,Revised,Revised_Rectified"
            finalcolstr = "0,0," & strvalhistory
        ElseIf Trim(sFtypefrmhistory1) = "Revised_Defective" Then
            finalvalstr = "Original,Revised,Revised_Defective"
            finalcolstr = "0,0," & strvalhistory
        Else
            ' Any other result, including the pre-2013 numeric codes and "Updated Return", leaves
            ' the grid and VersionCon_FileSave unchanged.
            Exit Function
        End If

        frmmain.msfg1.TextMatrix(5, 1) = finalvalstr
        frmmain.msfg1.TextMatrix(5, 2) = finalcolstr
        ' Set to 1 only after both history cells have been rewritten, so the caller can tell the
        ' grid changed.
        VersionCon_FileSave = 1
        Exit Function
errHandl:
        msglog(Err.Description & Space(10) & "UpdtFileTypeHistory_VerConv", False, True)
        Exit Function
    End Function

End Module
