' Holds several independent helpers for the e-return front end; they share only the main form's
' grids and the module's logging. One records when a form's worklist was approved in a per-year
' MIS table, inserting or updating the latest row and creating the table and retrying once when it
' is missing. Another logs a rectification after upload onto the open return. A third merges
' duplicate Form 26AS grid rows inside the row ranges listed in an index grid, and
' `decrementStartEndRows` shifts those ranges after each removal. The rest hit-test a grid cell
' picture and fill a grid with data-file names read from a backup info file.
Partial Module modFunction4
    Public Function WorklistApproveDate(Optional ByVal From_Chrome As Boolean = False, Optional ByVal DDEstring As String = "")
        On Error GoTo ErrTrap
        Dim rs As New ADODB.Recordset
        Dim strConst As String
        Dim AssesseeKey, Assesseename, CAName, AssesseePan, FormName As String
        Dim file_type As String 'scanned,unscanned
        Dim strQuery, strDate, AssYear, UpdatedTableStr As String
        Dim UpdatedTableName As String
        Dim updatedataExecuteFirstTime As Boolean


        updatedataExecuteFirstTime = False

        ' The function has no declared return type and no other assignment to its name, so every
        ' caller gets Nothing.
        WorklistApproveDate = Nothing

        strQuery = ""
        Dim ColStr As String = ""

        'code start
        ColStr = "ASSESSEEPAN"
        ' The grid key is stored only when the PAN passed in matches the PAN box on the main form
        ' (spaces removed, case-insensitive); otherwise new rows get an empty key.
        If UCase(Trim(ModProcessFormula.getArgColVal(ColStr, DDEstring))) = UCase(Trim(Replace(frmmain.txtname(6).Text, " ", ""))) Then
            AssesseeKey = Trim(frmmain.msfg1.TextMatrix(0, 34))
        Else
            AssesseeKey = ""
        End If
        ColStr = "ASSESSEENAME"
        Assesseename = ModProcessFormula.getArgColVal(ColStr, DDEstring)
        ColStr = "ASSESSEEPAN"
        AssesseePan = ModProcessFormula.getArgColVal(ColStr, DDEstring)

        ColStr = "FORMNAME"
        FormName = ModProcessFormula.getArgColVal(ColStr, DDEstring)

        ' This 12-hour AM/PM value goes into WorkListApprove, while Date_time below uses a 24-hour
        ' format.
        strDate = Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
        ' Forms outside this pipe-delimited list skip all database work and the function just
        ' returns.
        If InStr(1, "|FORM3CA|FORM3CB|FORM29B|FORM10B|FORM3CEB|FORM10BB|FORM29C|", "|" & FormName & "|", CompareMethod.Text) > 0 Then


            ColStr = "CANAME"
            CAName = ModProcessFormula.getArgColVal(ColStr, DDEstring)

            ColStr = "ASSTYEAR"
            AssYear = ModProcessFormula.getArgColVal(ColStr, DDEstring)
            ' The table name is built from the year text: "2015-16" gives Mid(3,2)="15" and
            ' Mid(6)="16", so the table is Others_Efiling1516.
            UpdatedTableName = "Others_Efiling" & Mid(AssYear, 3, 2) & Mid(AssYear, 6)
            ' The name is concatenated straight into the select, so it is limited to letters,
            ' digits and underscores, and any other text stops the function.
            If Not IsPlainTableName(UpdatedTableName) Then Exit Function
            strQuery = ""

            'default value of ddestring is "" means fuction will call from atp-1 with no data

            strQuery = "select * from " & UpdatedTableName & " where AssesseePAN='" & Replace(AssesseePan, "'", "''") & "' and FormName='" & Replace(FormName, "'", "''") & "' order by AutoID desc"
            ' Ordering by AutoID descending makes the first record the newest one for this PAN and
            ' form, and only that record is updated.
            rs.Open(strQuery, ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If Not rs.EOF Then
                rs.Fields("WorkListApprove").Value = strDate
                rs.Fields("AssesseeName").Value = Assesseename
                ' For years from 2014 on, the stored file type is read back so it can be part of
                ' the log key below.
                If Val(Mid(AssYear, 1, 4)) >= 2014 Then file_type = rs.Fields("File_type").Value
                rs.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
                rs.Update()
                If Val(Mid(AssYear, 1, 4)) < 2014 Then
                    ' Before 2014 the change is logged only when bit 0 of DatabaseType is clear;
                    ' from 2014 on it is always logged with the file type.
                    If Not (DatabaseType And 1) = 1 Then
                        SaveMisUpdationINUpdationLog(UpdatedTableName, AssesseePan & "|" & FormName, "UPDATE", "WorkListApprove|AssesseeName")
                    End If
                Else
                    SaveMisUpdationINUpdationLog(UpdatedTableName, AssesseePan & "|" & FormName & "|" & file_type, "UPDATE", "WorkListApprove|AssesseeName")
                End If
            Else
                rs.AddNew()
                rs.Fields("Assesseekey").Value = AssesseeKey
                rs.Fields("FormName").Value = FormName
                rs.Fields("AssesseePAN").Value = AssesseePan
                rs.Fields("AssesseeName").Value = Assesseename
                rs.Fields("CAName").Value = CAName
                rs.Fields("WorkListApprove").Value = strDate
                ' New rows from 2014 on have no known file type yet, so a placeholder is written
                ' and also used in the log key.
                If Val(Mid(AssYear, 1, 4)) >= 2014 Then file_type = "Not available" : rs.Fields("File_type").Value = file_type
                rs.Fields("Date_time").Value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
                rs.Update()
                If Val(Mid(AssYear, 1, 4)) < 2014 Then
                    If Not (DatabaseType And 1) = 1 Then
                        SaveMisUpdationINUpdationLog(UpdatedTableName, AssesseePan & "|" & FormName, "ADDNEW", "")
                    End If
                Else
                    SaveMisUpdationINUpdationLog(UpdatedTableName, AssesseePan & "|" & FormName & "|" & file_type, "ADDNEW", "")
                End If
            End If

            If rs.State = 1 Then rs.Close()
            rs = Nothing
        End If
        Exit Function
ErrTrap:
        ' -2147217865 is the error raised here when the table does not exist; the flag allows only
        ' one create-and-retry pass, so a second failure is logged instead of looping.
        If Err.Number = -2147217865 And Not updatedataExecuteFirstTime Then
            If InStr(1, Err.Description, "The Microsoft Jet database engine cannot find the input table or query") > 0 Or InStr(1, Err.Description, "Make sure it exists and that its name is spelled correctly.") > 0 Or InStr(1, UCase(Err.Description), "INVALID OBJECT NAME") > 0 And (DatabaseType And 1) = 1 Then 'non server (msaccess)
                strConst = Miscdb_Folder_Path & "\" & ConCommonMIS.ConnectionString
                ' The year is widened for table creation: "2015-16" becomes Mid(1,5)="2015-" plus
                ' "20" plus "16", giving "2015-2016".
                Call createFilesForEfilingProcessingStatusCheck(strConst, "Othersefiling", "", "" & Mid(AssYear, 1, 5) & "20" & Mid(AssYear, 6) & "")

                ConCommonMIS.Close()
                ' The connection is reopened so the newly created table is seen before the retry.
                ConCommonMIS.Open("")
                If Not (DatabaseType And 1) = 1 Then
                    SaveMisUpdationINUpdationLog(UpdatedTableName, "", "CreateEfilingTable", "")
                End If
                updatedataExecuteFirstTime = True
                ' Resume re-runs the statement that failed, normally the recordset open, now
                ' against the created table.
                Resume
            End If
            msglog(Err.Description & Space(10) & "FrmEret_WorklistApproveDate", False, True)
        Else
            msglog(Err.Description & Space(10) & "FrmEret_WorklistApproveDate", True, True)
        End If
        Call close_recordsetcommon(rs)

    End Function
    ''' <summary>
    ''' Accepts only ASCII letters, digits and underscore; empty or Nothing is rejected, so
    ''' "Others_Efiling1516" passes and "a b" or "x;y" fails.
    ''' </summary>
    Private Function IsPlainTableName(ByVal name As String) As Boolean
        If String.IsNullOrEmpty(name) Then Return False
        For Each c As Char In name
            If Not ((c >= "0"c AndAlso c <= "9"c) OrElse (c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "a"c AndAlso c <= "z"c) OrElse c = "_"c) Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Applies a rectification reported after upload to the open return: records the upload date,
    ''' transaction id and optional stage, then appends the reason to the notes cell.
    ''' </summary>
    Public Sub RectificationAfterUpload(ByVal DDEstring As String)
        On Error GoTo ErrTrap
        Dim Reason As String
        Dim ColStr As String
        ColStr = "RectificationReseaon"

        Reason = ModProcessFormula.getArgColVal(ColStr, DDEstring)

        ColStr = "ASSEESSEE_PAN"
        ' Proceeds only when the DDE PAN matches the open return's PAN, or, for a deceased
        ' assessee, a PAN chosen by formula depending on whether the year is after 2015, with the
        ' DDE year also compared to AssYear.
        If (UCase(Trim(Replace(frmmain.txtname(6).Text, " ", ""))) = UCase(Trim(ModProcessFormula.getArgColVal(ColStr, DDEstring))) Or _
        UCase(Trim(ModProcessFormula.getArgColVal("DESCEASEDASSESSE", DDEstring))) = "YES" And UCase(Trim(ModProcessFormula.getArgColVal("ASSEESSEE_PAN", DDEstring))) = Trim(UCase(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[REPLACE([FORM1GETVALF(@6.55.04.00.00.00IN2)]|&| |&|)]:[REPLACE([FORM1GETVALF(@1.00.17.09.00.00IN4)]|&| |&|)]]")))) And _
        Trim(ModProcessFormula.getArgColVal("AY", DDEstring)) = AssYear Then
            SaveITRuploadedDate("")
            ColStr = "TransID"
            ' The transaction id from the portal is kept in cell (8,31) of the main grid.
            frmmain.msfg1.TextMatrix(8, 31) = ModProcessFormula.getArgColVal(ColStr, DDEstring)
            ColStr = "ERETURN_STAGE"
            If UCase(Trim(ModProcessFormula.getArgColVal(ColStr, DDEstring))) = "YES" Then
                ColStr = "STAGEID"
                save_ereturn_stage_and_browser(UCase(Trim(ModProcessFormula.getArgColVal(ColStr, DDEstring))), "CHROME", False, False)
            End If
            ' Existing note text gets a blank line first so each rectification entry stays
            ' separate.
            If frmmain.msfg1.TextMatrix(1, 9) <> "" Then
                frmmain.msfg1.TextMatrix(1, 9) = frmmain.msfg1.TextMatrix(1, 9) & vbCrLf & vbCrLf
            End If
            frmmain.msfg1.TextMatrix(1, 9) = frmmain.msfg1.TextMatrix(1, 9) & "Rectification Return (" & Microsoft.VisualBasic.Compatibility.VB6.Support.Format(Now, "dd-mmm-yyyy") & ") Reason:" & vbCrLf & "(Mentioned in e-filing website while uploading)" & vbCrLf
            ' Tabs in the reason become spaces, keeping the note text free of tab characters.
            frmmain.msfg1.TextMatrix(1, 9) = frmmain.msfg1.TextMatrix(1, 9) & Replace(Reason, vbTab, " ")

            Call setflags_forfile_edit(False)
            If Trim(curfile) <> "" Then
                ' Runs only when a file is open, since it works on the current file.
                UncheckCurDate(0.5, True)
            End If

        End If
        Exit Sub
ErrTrap:
        msglog(Err.Description & Space(10) & "RectificationAfterUpload", False, True)
    End Sub


    ''' <summary>
    ''' For each index row of MsfgInter(read26AS) flagged IGNORE_CERTIFICATE_COL=YES, merges rows of
    ''' form26ASgrid between its start row (column 5) and end row (column 6) that agree on every
    ''' "Spl_positiveMatch" column, summing the "spl_add_cols" columns into the surviving row.
    ''' </summary>
    Public Sub form26as_mergemultiplesrows(ByVal read26AS As Integer)
10:     On Error GoTo ErrTrap
        Dim gridform26AS As AxwingridCAERPV1.Axwingrid
        Dim x As Integer
        Dim i As Integer
        Dim j As Integer
        Dim v As Integer

        Dim m As Integer
        Dim n As Integer

        Dim strSpl_positiveMatch As String
        Dim arr1() As String
        Dim arr2() As String
        Dim arrnuma() As Integer
        Dim arrnumb() As Integer
        Dim l As Integer
        Dim k As Integer  'for the loop

        Dim MaxRowNum As Integer

20:     gridform26AS = frmmain.Controls("form26ASgrid")
        ' Removals shrink the 26AS grid and shift later ranges, so each index row's column 5 and 6
        ' values are read only when that row is reached, after earlier merges have adjusted them.
        For i = 0 To frmmain.MsfgInter(read26AS).Rows - 1
30:         If getArgColVal("IGNORE_CERTIFICATE_COL", frmmain.MsfgInter(read26AS).TextMatrix(i, 4)) = "YES" Then
40:             If getArgColVal("Spl_positiveMatch", frmmain.MsfgInter(read26AS).TextMatrix(i, 4)) <> "" And getArgColVal("spl_add_cols", frmmain.MsfgInter(read26AS).TextMatrix(i, 4)) <> "" Then
                    ' Both lists are "^"-separated column names that getcolnum resolves to column
                    ' numbers in the 26AS grid using the section's start row; both must be
                    ' non-empty to reach here, so n and m are never -1 in practice.
                    strSpl_positiveMatch = getArgColVal("Spl_positiveMatch", frmmain.MsfgInter(read26AS).TextMatrix(i, 4))
                    arr1 = Split(strSpl_positiveMatch, "^")
50:                 If strSpl_positiveMatch = "" Then
                        n = -1
                    Else
                        n = UBound(arr1)
                    End If

                    ' Amounts are summed through Val, so blank or non-numeric cells count as 0.
                    strSpl_positiveMatch = getArgColVal("spl_add_cols", frmmain.MsfgInter(read26AS).TextMatrix(i, 4))
                    arr2 = Split(strSpl_positiveMatch, "^")
60:                 If strSpl_positiveMatch = "" Then
                        m = -1
                    Else
                        m = UBound(arr2)
                    End If
70:                 x = Val(frmmain.MsfgInter(read26AS).TextMatrix(i, 5))
80:                 MaxRowNum = Val(frmmain.MsfgInter(read26AS).TextMatrix(i, 6))
90:                 v = MaxRowNum
100:                ReDim arrnuma(n)
110:                For k = 0 To n
120:                    arrnuma(k) = getcolnum(arr1(k), frmmain.Controls("form26ASgrid"), x)
130:                Next k
140:                ReDim arrnumb(m)
150:                For k = 0 To m
160:                    arrnumb(k) = getcolnum(arr2(k), frmmain.Controls("form26ASgrid"), x)
170:                Next k
                    ' Walks candidate row v down from the section's end to just above its start;
                    ' for each v, scans j from the current end down and stops at the first other
                    ' row equal to v on every match column (trimmed, case-insensitive), keeps the
                    ' lower-numbered row with the summed amounts and deletes the higher one.
                    ' Example: section rows 3 to 5 with rows 3 and 5 matching, so row 3 gets row
                    ' 5's amounts added, row 5 is removed and the end becomes 4.
                    Dim b1 As Boolean
180:                While v > x
190:                    MaxRowNum = Val(frmmain.MsfgInter(read26AS).TextMatrix(i, 6))
200:                    For j = MaxRowNum To x + 1 Step -1
210:                        If j <> v Then
220:                            b1 = False
230:                            For l = 0 To UBound(arrnuma)
240:                                If UCase(Trim(gridform26AS.TextMatrix(j, arrnuma(l)))) = UCase(Trim(gridform26AS.TextMatrix(v, arrnuma(l)))) Then
250:                                    b1 = True
260:                                Else
270:                                    b1 = False
280:                                    Exit For
290:                                End If
300:                            Next l

310:                            If b1 Then
320:                                If v > j Then
330:                                    For k = 0 To UBound(arrnumb)
340:                                        gridform26AS.TextMatrix(j, arrnumb(k)) = Val(gridform26AS.TextMatrix(j, arrnumb(k))) + Val(gridform26AS.TextMatrix(v, arrnumb(k)))
350:                                    Next k
360:                                    CObj(frmmain.Controls("form26ASgrid")).RemoveItem(v)
370:                                    decrementStartEndRows(v, frmmain.MsfgInter(read26AS), 5, 6)
380:                                    v = v - 1
390:                                Else
400:                                    For k = 0 To UBound(arrnumb)
410:                                        gridform26AS.TextMatrix(v, arrnumb(k)) = Val(gridform26AS.TextMatrix(v, arrnumb(k))) + Val(gridform26AS.TextMatrix(j, arrnumb(k)))
420:                                    Next k
430:                                    CObj(frmmain.Controls("form26ASgrid")).RemoveItem(j)
440:                                    decrementStartEndRows(j, frmmain.MsfgInter(read26AS), 5, 6)
450:                                End If
460:                                Exit For
470:                            End If
480:                        End If
490:                    Next j
500:                    v = v - 1
510:                End While

520:            End If
530:        End If
540:    Next i
550:    Exit Sub
' Any error ends the whole merge, so index rows not yet reached stay unmerged.
ErrTrap:
560:    msglog(Err.Description & Space(10) & "form26as_mergemultiplesrows", False, True)

    End Sub
    ''' <summary>
    ''' Keeps the start/end row pairs in msfg aligned after grid row Rownum is deleted. Starts above
    ''' Rownum and ends at or above it move up by one, so with ranges (3,5) and (6,8) removing row 5
    ''' gives (3,4) and (5,7). A range starting exactly at Rownum keeps its start because the next
    ''' row moves into that position.
    ''' </summary>
    Public Sub decrementStartEndRows(ByRef Rownum As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef StartRowCol As Integer, ByRef EndRowCol As Integer)
        Dim i As Integer
        On Error GoTo ErrTrap

        For i = 0 To msfg.Rows - 1
            If Val(msfg.TextMatrix(i, StartRowCol)) > Rownum Then
                msfg.TextMatrix(i, StartRowCol) = Val(msfg.TextMatrix(i, StartRowCol)) - 1
            End If
            If Val(msfg.TextMatrix(i, EndRowCol)) >= Rownum Then
                msfg.TextMatrix(i, EndRowCol) = Val(msfg.TextMatrix(i, EndRowCol)) - 1
            End If
        Next i

        Exit Sub

ErrTrap:
        msglog(Err.Description & Space(10) & "FrmEret_decrementStartEndRows", False, True)

    End Sub
    ''' <summary>
    ''' Tests whether a point given in twips falls on the current cell's picture; the picture width
    ''' is in pixels and is scaled by TwipsPerPixelX to match the cell coordinates.
    ''' </summary>
    Function is_picture_click(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal X_pos As Single, ByVal Y_Pos As Single) As Boolean
        Dim Picture_Left, Picture_Right, Picture_Top, Picture_Bottom As Single
        Try

            If msfg.CellPicture <> "" Then
                ' The horizontal bounds depend on alignment; for any other alignment both stay 0,
                ' so only an X of exactly 0 can count as a hit.
                If msfg.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignRightCenter Then
                    Picture_Left = msfg.CellLeft + msfg.CellWidth - msfg.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() - 15
                    Picture_Right = msfg.CellLeft + msfg.CellWidth - 15
                ElseIf msfg.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignCenterCenter Then
                    Picture_Left = msfg.CellLeft + msfg.CellWidth / 2 - msfg.CellPictureWidth / 2 * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX()
                    Picture_Right = msfg.CellLeft + msfg.CellWidth / 2 + msfg.CellPictureWidth / 2 * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX()
                ElseIf msfg.CellPictureAlignment = wingridCAERPV1.FlexPictureAlignmentConstants.flexAlignLeftCenter Then
                    Picture_Left = msfg.CellLeft + 15
                    Picture_Right = msfg.CellLeft + msfg.CellPictureWidth * Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX() + 15
                End If
                Picture_Top = msfg.CellTop
                ' The vertical band is the whole cell height less 15 twips, whatever the
                ' alignment.
                Picture_Bottom = msfg.CellTop + msfg.CellHeight - 15
                If (X_pos >= Picture_Left And X_pos <= Picture_Right And Y_Pos >= Picture_Top And Y_Pos <= Picture_Bottom) Then
                    is_picture_click = True
                End If
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "is_picture_click", False, True)
        End Try
    End Function
    ''' <summary>
    ''' Fills msfg with one row per record in BkupInfo.txt; column 2 shows the first field, columns
    ''' 3 onward hold the other fields at zero width, and column 1 is hidden.
    ''' </summary>
    Sub LoadGrid(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef MergeMDb As Boolean = False)
        Dim strmdbnames(25) As String
        Dim fn As Integer
        Dim fsMdbs As New Scripting.FileSystemObject
        Dim i, j As Integer
        On Error GoTo ErrTrap
        With msfg
            .Visible = False
            .Rows = 1
            ' Cols is 27, so columns 2 to 26 take record fields 0 to 24, and field 25 is read but
            ' not shown.
            .Cols = UBound(strmdbnames) + 2
            .TextMatrix(0, 2) = "Select other data files"
            .ColWidth(0) = 250
            .ColWidth(1) = 0
            .ColWidth(2) = 3800
        End With
        If fsMdbs.FileExists(curdir1 & "\Miscdb\BkupInfo.txt") Then
            fn = FreeFile()
            FileOpen(fn, curdir1 & "\Miscdb\BkupInfo.txt", OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            j = fn
            'get in msfg0 all the names of the .mdb files saved in bkupinfo.txt
            Do While Not EOF(fn)
                ' Each read fills the whole 26-string array as one binary record, so the file must
                ' hold whole records in this layout.
                FileGet(fn, strmdbnames, -1, False, False)
                ' Records with an empty field 2 are skipped unless MergeMDb is set, in which case
                ' every record is listed.
                If Trim(strmdbnames(2)) <> "" Or MergeMDb = True Then
                    msfg.Rows = msfg.Rows + 1
                    For i = 2 To msfg.Cols - 1
                        msfg.TextMatrix(msfg.Rows - 1, i) = strmdbnames(i - 2)
                    Next i
                End If

            Loop
            If MergeMDb = True Then
                ' Merge mode adds one blank row after the listed files.
                msfg.Rows = msfg.Rows + 1
            End If
            FileClose(fn)
            ' Clearing the saved handle stops the error handler from closing the file a second
            ' time.
            j = Nothing
            ' FixedRows is set only when the file exists; otherwise the grid keeps just its header
            ' row.
            msfg.FixedRows = 1
        End If

        ' The grid is left hidden here, so showing it is up to the caller.
        For i = 3 To msfg.Cols - 1
            msfg.ColWidth(i) = 0
        Next i
        fsMdbs = Nothing

        Exit Sub
ErrTrap:
        msglog(Err.Description & Space(10) & "LoadGrid", False, True)
        ' The file is closed only when it was opened and not yet closed, which is what a nonzero j
        ' means.
        If j Then FileClose(j)
    End Sub
End Module
