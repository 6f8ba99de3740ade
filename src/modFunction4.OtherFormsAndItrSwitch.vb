' Helpers behind the main tax screen that open form documents, reconcile the batch number, start a
' download tool, clean a key string, decide ITR form-switch outcomes, copy files from MiscDb,
' write PAN name values and copy grid contents. The form path picks a table name, connection and
' document name from ay_First_part, AssYear and the status, loads data through dataforforms_30
' and, only when that returns True, opens the document through frmmain.common_click. Most routines
' share the globals curdir1, batchno, select_status and ay_First_part and write to frmmain.msfg1.
' Every routine traps errors and logs them through msglog instead of raising them to the caller.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Module modFunction4
    ''' <summary>
    ''' Opens the document for a named form. The branch chosen sets the table, the connection
    ''' (ConOtherAY for year-specific tables, conothers for the fixed 1415/1516 tables) and the
    ''' document name. A form name that matches no branch only runs formtogrid and clears the
    ''' warning button tag.
    ''' </summary>
    Public Sub OtherForms_showClick_event(ByRef sFormname As String)

        On Error GoTo LocalErr

        Dim Form29BTable As String
        Dim Form29BFileName As String
        Dim Form29BConnection As ADODB.Connection

        Dim AYString, Bkmk As String

        ' Takes characters 3-4 and 8-9 of AssYear, so an AssYear of 2016-2017 gives 1617, which is
        ' appended to year-specific document names.
        AYString = Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)

        ' Runs for every form name before any branch is chosen.
        Call formtogrid(frmmain, frmmain.msfg1, -1, -1)

        If sFormname = "FORM10B" Then

            ' After 2015 the year-specific Form10B table and a name such as FORM_10B_1617 are
            ' used. Any earlier year, not just 2015, falls back to the fixed 1516 table and
            ' document.
            If ay_First_part > 2015 Then

                ' The document is opened only if loading the form data returns True, and the same
                ' rule holds in every branch below.
                If dataforforms_30(MDIItax.MSFGforms, "Form10B", ConOtherAY, "", False) = True Then
                    Call frmmain.common_click("FORM_10B_" & AYString, "DOC", 0, 0, -1, False, "", False, 0)
                End If

            Else

                If dataforforms_30(MDIItax.MSFGforms, "Form10B_1516", conothers, "", False) = True Then
                    Call frmmain.common_click("FORM_10B_1516", "DOC", 0, 0, -1, False, "", False, 0)
                End If

            End If

        ElseIf sFormname = "FORM29B" Or sFormname = "FORM29C" Then

            ' The choice between 29B and 29C rests on the status, not on sFormname, so FORM29C for
            ' a domestic company still opens Form 29B.
            If UCase(Trim(select_status)) = "DOMESTIC COMPANY" Then

                ' Year mapping: after 2015 the year-specific table on ConOtherAY; exactly 2015 the
                ' 1516 table; anything earlier the 1415 table, both on conothers.
                If ay_First_part > 2015 Then
                    Form29BTable = "Form29B"
                    Form29BFileName = "FORM_29B_" & AYString
                    Form29BConnection = ConOtherAY
                Else
                    If ay_First_part = 2015 Then
                        Form29BTable = "Form29B_1516"
                        Form29BFileName = "FORM_29B_1516"
                        Form29BConnection = conothers
                    Else
                        Form29BTable = "Form29B_1415"
                        Form29BFileName = "FORM_29B_1415"
                        Form29BConnection = conothers
                    End If
                End If

            Else

                If ay_First_part > 2015 Then
                    Form29BTable = "Form29C"
                    Form29BFileName = "FORM_29C_" & AYString
                    Form29BConnection = ConOtherAY
                Else
                    If ay_First_part = 2015 Then
                        Form29BTable = "Form29C_1516"
                        Form29BFileName = "FORM_29C_1516"
                        Form29BConnection = conothers
                    Else
                        Form29BTable = "Form29C_1415"
                        Form29BFileName = "FORM_29C_1415"
                        Form29BConnection = conothers
                    End If
                End If

            End If

            Call formtogrid(frmmain, frmmain.msfg1, -1, -1)

            If dataforforms_30(MDIItax.MSFGforms, Form29BTable, Form29BConnection, "", False) = True Then
                Call frmmain.common_click(Form29BFileName, "DOC", 0, 0, -1, False, "", False, 0)
            End If

        ElseIf InStr(1, "|" & "FORM10BB" & "|" & "FORMGSTR1" & "|" & "FORMGSTR2" & "|" & "FORMGSTR3" & "|" & "FORMGSTR3B" & "|" & "FORMGSTR4" & "|" & "FORMGSTR5" & "|" & "FORMGSTR6" & "|" & "FORMGSTR7" & "|" & "FORMGSTR8" & "|" & "FORM29C" & "|" & "FORMGSTR1A" & "|" & "FORMGSTR9" & "|" & "FORMGSTR9A" & "|" & "FORMGSTR9C" & "|" & "FORMGSTRCMP" & "|", "|" & sFormname & "|", CompareMethod.Text) > 0 Then


            ' Reached when sFormname wrapped in pipes matches an entry of the pipe-delimited list.
            ' The pipes stop FORMGSTR1 from matching inside FORMGSTR1A, and the text compare
            ' ignores case. Only FORM10BB in year 2015 uses the fixed 1516 table.
            If ay_First_part = 2015 And Trim(UCase(sFormname)) = "FORM10BB" Then

                If dataforforms_30(MDIItax.MSFGforms, sFormname & "_1516", conothers, "", False) = True Then
                    Call frmmain.common_click("FORM_10BB_1516", "DOC", 0, 0, -1, False, "", False, 0)
                End If

            Else

                ' From 2020 a GSTR1 request becomes FORMGSTR1IFF when the IFF upload option is
                ' selected. Because sFormname is ByRef, the caller also sees the changed name.
                If UCase(Trim(sFormname)) = "FORMGSTR1" And ay_First_part >= 2020 Then
                    If isGST_UploadinvoiceIFF_selected(False, Nothing) Then
                        sFormname = Replace(sFormname, "GSTR1", "GSTR1IFF")
                    End If
                End If

                If dataforforms_30(MDIItax.MSFGforms, sFormname, ConOtherAY, "", False) = True Then
                    ' Every FORM becomes FORM_ and the year suffix is added, so FORMGSTR3B with
                    ' AYString 1617 opens FORM_GSTR3B_1617.
                    Call frmmain.common_click(Replace(sFormname, "FORM", "FORM_", 1, -1, CompareMethod.Text) & "_" & AYString, "DOC", 0, 0, -1, False, "", False, 0)
                End If

            End If
        End If

        ' Runs only when no error occurred, since an error jumps past it to LocalErr.
        frmmain.lblErrWarningButton.Item(1).Tag = ""

        Exit Sub

LocalErr:
        Bkmk = Err.Description & Space(10) & "showClick_event"
        Call msglog(Bkmk, False, True)
    End Sub


    ''' <summary>
    ''' Brings the global batchno in line with the batch number kept in MiscDb\BatchNum.txt. The
    ''' function assigns no return value; its effect is the changed batchno and, at most, a restored
    ''' file.
    ''' </summary>
    Function CheckAndAddMinorBatchNumber()

        On Error GoTo LocalErr

        Dim strBatchNo As String = ""
        Dim BatchNumTxtFile As String
        Dim FPHMVB As Integer
        Dim strBatchInTextFile As String = ""


        BatchNumTxtFile = curdir1 & "\MiscDb\BatchNum.txt"

        GetBatchNumNExeNumFromFile(BatchNumTxtFile, strBatchNo, "", "", "")

        If Trim(strBatchNo) = "" Then

            'Need to add batchnum txt file is lost due to visual resync.
            'copy batchnum.txt from ref folder
            GetBatchNumNExeNumFromFile(curdir1 & "\Ref\BatchNum.txt", strBatchInTextFile, "", "", "")

            ' The Ref copy replaces the missing file only when its batch number equals the running
            ' batchno. strBatchNo is not read again after the copy, so the merge below is skipped
            ' on this call.
            If strBatchInTextFile = batchno Then
                Call CopyFileNew(curdir1 & "\Ref\BatchNum.txt", BatchNumTxtFile, True, "CheckAndAddMinorBatchNumber", 0)
            End If

        End If

        ' Position of the first dot in the file's batch number. Without a dot the file holds no
        ' minor part and batchno is left unchanged.
        FPHMVB = InStr(1, strBatchNo, ".")
        If FPHMVB > 0 Then
            If InStr(1, batchno, ".") > 0 Then
                ' Compares the parts before the dots, so with file 12.3 and batchno 12.1, Val
                ' gives 12 on both sides and batchno becomes 12.3.
                If Val(Mid$(strBatchNo, 1, FPHMVB - 1)) = Val(Mid$(batchno, 1, InStr(1, batchno, ".") - 1)) Then
                    batchno = strBatchNo
                End If
            Else

                ' With batchno 12 and file 12.3, Val(12) equals Val(12), so batchno takes the file
                ' value 12.3. A different major number leaves batchno unchanged.
                If Val(Mid$(strBatchNo, 1, FPHMVB - 1)) = Val(batchno) Then
                    batchno = strBatchNo
                End If


            End If
        End If


        Exit Function

LocalErr:
        Call msglog(Err.Description & Space(10) & "CheckAndAddMinorBatchNumber", False, True)
    End Function


    Sub mnuUltraVNC_Click()

        On Error GoTo LocalErr

        ' For setup option 2 the REF1 feature check must pass, or the routine returns without
        ' launching anything.
        If InstalledSetupOption = 2 Then
            If Not ChkFeatureAvailable(frmmain, "REF1", True, False) Then
                Exit Sub
            End If
        End If

        ' The arguments form a pipe-delimited list of #key$value pairs read by WebDownload.exe.
        Call CheckAndShell(curdir1 & "\WebDownload.exe", "#Identity$HiddendownloadVNC_Kasp|#RunAs$DIRECTPLAY|#GetDownloadDetailsFromGrid$YES|", False, AppWinStyle.NormalFocus, -1, "")

        Exit Sub
LocalErr:
        Call msglog(Err.Description & Space(10) & "mnuUltraVNC_Click", False, True)
    End Sub

    ''' <summary>
    ''' Removes every ~, -, `, / and \ from the key, so AB-12/CD becomes AB12CD. On error the
    ''' unmodified input is returned.
    ''' </summary>
    Function ReplaceSplCharFromHdKey(ByVal hd_key As String) As String

        On Error GoTo LocalErr

        ' Kept so the error path can return the original key even after some replacements have
        ' run.
        Dim strHdKeyTemp As String = hd_key

        hd_key = Replace(hd_key, "~", "", 1, -1, CompareMethod.Text)
        hd_key = Replace(hd_key, "-", "", 1, -1, CompareMethod.Text)
        hd_key = Replace(hd_key, "`", "", 1, -1, CompareMethod.Text)
        hd_key = Replace(hd_key, "/", "", 1, -1, CompareMethod.Text)
        hd_key = Replace(hd_key, "\", "", 1, -1, CompareMethod.Text)

        ReplaceSplCharFromHdKey = hd_key

        Exit Function
LocalErr:
        Call msglog(Err.Description & Space(10) & "ReplaceSplCharFromHdKey", False, True)
        ReplaceSplCharFromHdKey = strHdKeyTemp
    End Function

    ''' <summary>
    ''' Returns True for FORM8 and for the from/to pairs listed below. Every other case, including
    ''' choosing the same form, ends with the default False. For example, an individual in 2017
    ''' moving from FORM2 to FORM4 gets True, while moving from FORM2 to FORM3 gets False.
    ''' </summary>
    Function DataLossOnITRswitch(ByRef AlreadyEnteredITR As String, _
        ByRef SelectedITR As String) As Boolean


        On Error GoTo LocalErr

        Dim ToFormName As String

        'Don't give warning while selecting form8
        If UCase(Trim(SelectedITR)) = "FORM8" Then
            DataLossOnITRswitch = True
            Exit Function
        End If

        'Check for Individual / HUF

        If UCase(select_status) = "INDIVIDUAL" Or UCase(select_status) = "HUF" Then
            ' Names are compared trimmed and uppercased, so re-selecting the current form returns
            ' False.
            If UCase(Trim(AlreadyEnteredITR)) <> UCase(Trim(SelectedITR)) Then

                ' ToFormName holds the form already entered, that is, the form being left, not the
                ' selected one.
                ToFormName = UCase(Trim(AlreadyEnteredITR))

                'If it is Form4
                If ToFormName = "FORM4" Then
                    '4 is First ITR, so no warning from All forms
                    'while selection in 2016-17 and remove the warning to other selection in
                    '2015-16 also
                    If ay_First_part >= 2017 Then
                        'Don't give warning while switching Form4 to Form1 or Form2
                        If UCase(Trim(SelectedITR)) = "FORM1" Or UCase(Trim(SelectedITR)) = "FORM2" Then
                            DataLossOnITRswitch = True
                            Exit Function
                        End If
                    Else
                        ' Before 2017 leaving FORM4 returns True whatever the target. From 2017
                        ' only FORM1 or FORM2 as the target return True.
                        DataLossOnITRswitch = True
                        Exit Function
                    End If

                    'Check for FORM4S
                ElseIf ToFormName = "FORM4S" Then
                    'No formulas were found in Form 4S based on soft copy.
                    'So data loss is required for switching from 4S to other forms
                    If ay_First_part >= 2015 Then
                        ' From 2015 leaving FORM4S returns True for any target. Earlier years
                        ' return True only for FORM1 or FORM2.
                        DataLossOnITRswitch = True
                        Exit Function
                    Else
                        'Don't give warning while switching Form4S to Form1 or Form2
                        If UCase(Trim(SelectedITR)) = "FORM1" Or UCase(Trim(SelectedITR)) = "FORM2" Then
                            DataLossOnITRswitch = True
                            Exit Function
                        End If
                    End If

                    'Check for FORM3
                ElseIf ToFormName = "FORM3" Then
                    ' Leaving FORM3: from 2017 any target returns True; in 2015-2016 only 1, 2A, 2
                    ' or 4S; earlier only FORM1.
                    If ay_First_part >= 2017 Then
                        DataLossOnITRswitch = True
                        Exit Function
                    ElseIf ay_First_part >= 2015 Then

                        'Allow switching to 1 / 2 / 2A / 4S
                        If UCase(Trim(SelectedITR)) = "FORM1" Or UCase(Trim(SelectedITR)) = "FORM2A" Or UCase(Trim(SelectedITR)) = "FORM2" Or UCase(Trim(SelectedITR)) = "FORM4S" Then
                            DataLossOnITRswitch = True
                            Exit Function
                        End If
                    Else

                        'In Form 3, we can only switch to form1
                        If UCase(Trim(SelectedITR)) = "FORM1" Then
                            DataLossOnITRswitch = True
                            Exit Function
                        End If

                    End If

                    'Check for FORM2
                ElseIf ToFormName = "FORM2" Then

                    ' Leaving FORM2: from 2017 targets 1 or 4; in 2015-2016 targets 1, 2A or 4S;
                    ' earlier only FORM1.
                    If ay_First_part >= 2017 Then
                        If UCase(Trim(SelectedITR)) = "FORM1" Or UCase(Trim(SelectedITR)) = "FORM4" Then
                            DataLossOnITRswitch = True
                            Exit Function
                        End If
                    ElseIf ay_First_part >= 2015 Then
                        If UCase(Trim(SelectedITR)) = "FORM1" Or UCase(Trim(SelectedITR)) = "FORM2A" Or UCase(Trim(SelectedITR)) = "FORM4S" Then
                            DataLossOnITRswitch = True
                            Exit Function
                        End If
                    Else
                        If UCase(Trim(SelectedITR)) = "FORM1" Then
                            DataLossOnITRswitch = True
                            Exit Function
                        End If
                    End If

                    'Check for FORM2A
                ElseIf ToFormName = "FORM2A" Then

                    ' Leaving FORM2A returns True only for targets 1 or 4S, and only from 2015.
                    ' Earlier years fall through to False.
                    If ay_First_part >= 2015 Then
                        If UCase(Trim(SelectedITR)) = "FORM1" Or UCase(Trim(SelectedITR)) = "FORM4S" Then
                            DataLossOnITRswitch = True
                            Exit Function
                        End If
                    End If

                    'Check for Form 1
                ElseIf ToFormName = "FORM1" Then
                    ' Leaving FORM1 always returns False, whatever the target.
                    DataLossOnITRswitch = False
                    Exit Function

                End If

            End If

        Else
            ' Other statuses are read from the status label, not select_status. Only a partnership
            ' firm from 2016 leaving FORM5 can get True: to FORM4 from 2017, or to FORM4S in 2016.
            If UCase(Trim(frmmain.lblchangestatus.Text)) = "PARTNERSHIP FIRM" And ay_First_part >= 2016 Then
                If UCase(Trim(AlreadyEnteredITR)) <> UCase(Trim(SelectedITR)) Then

                    ToFormName = UCase(Trim(AlreadyEnteredITR))

                    'If it is Form5
                    If ToFormName = "FORM5" Then
                        If ay_First_part >= 2017 Then
                            If UCase(Trim(SelectedITR)) = "FORM4" Then
                                DataLossOnITRswitch = True
                                Exit Function
                            End If
                        Else
                            'Check for Form4S
                            If UCase(Trim(SelectedITR)) = "FORM4S" Then
                                DataLossOnITRswitch = True
                                Exit Function
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Exit Function
LocalErr:
        Call msglog(Err.Description & Space(10) & "DataLossOnITRswitch", False, True)
    End Function


    ''' <summary>
    ''' Copies curdir1\Miscdb\fname over filePath. Returns True only when the source exists and
    ''' CopyFileNew reports success. A missing source is logged and returns False.
    ''' </summary>
    Function CopyFileFromMiscDb(ByVal filePath As String, ByRef fname As String) As Boolean

        On Error GoTo LocalErr

        Dim fso As Scripting.FileSystemObject
        Dim miscPath As String

        fso = New Scripting.FileSystemObject
        miscPath = curdir1 & "\Miscdb\" & fname

        If fso.FileExists(miscPath) Then
            If CopyFileNew(miscPath, filePath, True, "CopyFileFromMiscDb", 5) = True Then
                CopyFileFromMiscDb = True
            End If
        Else
            Call msglog("File not found in Misc folder." & Space(10) & "CopyFileFromMiscDb" & _
                       " Filepath=" & filePath & " Miscpath=" & miscPath, False, True)
        End If
        ' Releases the file system object on the normal path only; an error skips this line.
        fso = Nothing

        Exit Function


LocalErr:
        Call msglog(Err.Description & Space(10) & "CopyFileFromMiscDb" & _
               " Filepath=" & filePath & " Miscpath=" & miscPath, False, True)

    End Function

    ''' <summary>
    ''' Works on the argument collection of msfg1 cell (5,4). A fill of 0 clears the name and
    ''' validation keys, plus PAN and PAN4THCHAR unless RetainPAN is set. Any other fill writes the
    ''' given names, name, PAN and VALIDATION_FROM_IT_SITE=YES, and leaves PAN4THCHAR and
    ''' OLDMETHODCONV as they are.
    ''' </summary>
    Function UpdatePANRelatedCells(ByVal fill As Byte, Optional ByVal FirstName As String = "", _
                                   Optional ByVal MiddleName As String = "", _
                                   Optional ByVal SurName As String = "", _
                                   Optional ByVal strname As String = "", _
                                   Optional ByVal PAN As String = "", _
                                   Optional ByVal RetainPAN As Boolean = False, _
                                   Optional ByVal OnlyPANValidCells As Boolean = False)
        On Error GoTo LocalErr
        Dim sCheck As String
        'SAVE PAN RELATED RESULT TO ARG2, ARGUMENT
        If fill = 0 Then

            sCheck = Trim(getArgColVal("PANNAME", frmmain.msfg1.get_TextMatrix(5, 4)))

            If Not RetainPAN Then
                Call AddToArgCol("PAN4THCHAR", "", frmmain.msfg1, 5, 4, True)
                Call AddToArgCol("PAN", "", frmmain.msfg1, 5, 4, True)
            End If
            Call AddToArgCol("FIRSTNAME", "", frmmain.msfg1, 5, 4, True)
            Call AddToArgCol("MIDDLENAME", "", frmmain.msfg1, 5, 4, True)
            Call AddToArgCol("SURNMAE", "", frmmain.msfg1, 5, 4, True)
            Call AddToArgCol("VALIDATION_FROM_IT_SITE", "", frmmain.msfg1, 5, 4, True)
            Call AddToArgCol("PANNAME", "", frmmain.msfg1, 5, 4, True)
            Call AddToArgCol("OLDMETHODCONV", "", frmmain.msfg1, 5, 4, True)
        Else
            Call AddToArgCol("FIRSTNAME", FirstName, frmmain.msfg1, 5, 4, False)
            Call AddToArgCol("MIDDLENAME", MiddleName, frmmain.msfg1, 5, 4, False)
            Call AddToArgCol("SURNMAE", SurName, frmmain.msfg1, 5, 4, False)
            Call AddToArgCol("VALIDATION_FROM_IT_SITE", "YES", frmmain.msfg1, 5, 4, False)
            Call AddToArgCol("PANNAME", strname, frmmain.msfg1, 5, 4, False)
            Call AddToArgCol("PAN", PAN, frmmain.msfg1, 5, 4, False)
        End If
        Exit Function
LocalErr:
        Call msglog(Err.Description & Space(10) & "UpdatePANRelatedCells", False, True)

    End Function

    ''' <summary>
    ''' Always sets the destination's column count to the source's. addValue 0 copies rows and text,
    ''' plus layout when WithFormatting is set; addValue 1 copies rows and text only; any other
    ''' value changes only the column count.
    ''' </summary>
    Public Sub GridToGrid(ByRef MsfgSource As AxwingridCAERPV1.Axwingrid, ByRef msfgDest As AxwingridCAERPV1.Axwingrid, Optional ByRef addValue As Byte = 0, Optional ByRef WithFormatting As Boolean = False)

        On Error GoTo LocalErr

        Dim iRow As Integer, iCol As Integer

        msfgDest.Cols = MsfgSource.Cols
        If addValue = 0 Then

            msfgDest.Rows = MsfgSource.Rows

            If WithFormatting Then

                For iCol = 0 To MsfgSource.Cols - 1

                    ' Width and alignment are copied per column once, before the row loop.
                    msfgDest.set_ColWidth(iCol, MsfgSource.get_ColWidth(iCol))
                    msfgDest.set_ColAlignment(iCol, MsfgSource.get_ColAlignment(iCol))

                Next iCol

            End If

            For iRow = 0 To MsfgSource.Rows - 1
                If WithFormatting Then
                    msfgDest.set_RowHeight(iRow, MsfgSource.get_RowHeight(iRow))
                    ' The Cell properties act on the current Row and Col, so both grids' cursors
                    ' are moved to the same cell before copying. Both grids are left positioned on
                    ' the last cell.
                    msfgDest.Row = iRow
                    MsfgSource.Row = iRow
                End If

                For iCol = 0 To MsfgSource.Cols - 1

                    msfgDest.set_TextMatrix(iRow, iCol, MsfgSource.get_TextMatrix(iRow, iCol))
                    If WithFormatting Then
                        msfgDest.Col = iCol
                        MsfgSource.Col = iCol
                        msfgDest.CellFontBold = MsfgSource.CellFontBold
                        msfgDest.CellAlignment = MsfgSource.CellAlignment
                        msfgDest.CellPictureAlignment = MsfgSource.CellPictureAlignment
                    End If
                Next iCol

            Next iRow

        ElseIf addValue = 1 Then

            ' Text-only copy with no cursor moves, so Row and Col of both grids stay as they were.
            msfgDest.Rows = MsfgSource.Rows

            For iRow = 0 To MsfgSource.Rows - 1
                For iCol = 0 To MsfgSource.Cols - 1

                    msfgDest.set_TextMatrix(iRow, iCol, MsfgSource.get_TextMatrix(iRow, iCol))

                Next iCol
            Next iRow

        End If

        Exit Sub

LocalErr:
        Call msglog(Err.Description & Space(10) & "GridToGrid", False, True)
    End Sub

End Module
