' Resolves a row's multi-valued error links down to the one window that its repeat number falls
' in, and prepares and hands off a prior-year file mass import. ChkAndGet_LR_ErrLinkDet runs
' Get_LR_ErrLinkDet on a row and on the rows sharing its link segment. Get_LR_ErrLinkDet asks
' Find_LRErrWindowPos, which walks label definitions in MDIItax.MSFGformsTemp recursively, which
' window holds the repeat number. PYTaxFile_MassImport_1516 builds a scratch grid through
' PreparePYFilesGrid, flags which sorted rows to import, and unloads the grid after
' frmmain.PYFilesMassImport returns. Errors are logged through msglog rather than raised.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports ADODB
Imports System.IO
Partial Module modFunction4
    Public Sub ChkAndGet_LR_ErrLinkDet(ByRef msfgxml As Object, ByRef trow As Integer)
        On Error GoTo ErrHand
        Dim i As Integer
        ' Years before 2015 leave the row untouched.
        If ay_First_part < 2015 Then
            Exit Sub
        End If

        If InStr(1, msfgxml.TextMatrix(trow, 32), "$%ERLNK$%", vbTextCompare) = 0 Then
            Exit Sub
        End If

        ' Resolving trow first matters: once reduced, its column 32 holds one segment without
        ' markers, so the loop matches rows whose lists contain that segment, and trow itself then
        ' fails Get_LR_ErrLinkDet's marker check.
        Call Get_LR_ErrLinkDet(msfgxml, trow)

        For i = 1 To msfgxml.rows - 1
            ' Wrapping both sides in the marker makes this a whole-segment match, so a segment
            ' that is only a substring of another does not count.
            If InStr(1, "$%ERLNK$%" & msfgxml.TextMatrix(i, 32) & "$%ERLNK$%", "$%ERLNK$%" & msfgxml.TextMatrix(trow, 32) & "$%ERLNK$%", vbTextCompare) > 0 Then
                Call Get_LR_ErrLinkDet(msfgxml, i)
            End If
        Next i
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "ChkAndGet_LR_ErrLinkDet", False, True)
    End Sub
    Private Sub Get_LR_ErrLinkDet(ByRef msfgxml As Object, ByRef trow As Integer)
        On Error GoTo ErrHand
        Dim lnrow As Integer, ccol As Integer
        Dim strxmlDet As String
        Dim lValsCount As Integer
        Dim strLoopFldCount As String
        Dim ReptItemNoDeduct As Integer
        Dim rPos As Integer

        If InStr(1, msfgxml.TextMatrix(trow, 32), "$%ERLNK$%", vbTextCompare) = 0 Then
            Exit Sub
        End If

        strLoopFldCount = msfgxml.TextMatrix(trow, 7)
        strxmlDet = msfgxml.TextMatrix(trow, 3)

        ' Rows whose column 7 already contains their column 3 label are left as they are.
        If InStr(1, strLoopFldCount, strxmlDet) > 0 Then
            Exit Sub
        End If

        ccol = Val(msfgxml.TextMatrix(trow, 36))
        strxmlDet = msfgxml.TextMatrix(trow, 3)

        ' Find_LRErrWindowPos returns a 1-based window number, or 0 when nothing matches;
        ' subtracting one gives the Split index, and the 0 case falls back to the first segment.
        lnrow = Find_LRErrWindowPos(strxmlDet, ccol, ReptItemNoDeduct, lValsCount, rPos) - 1
        If lnrow = -1 Then lnrow = 0
        ' Columns 32, 33 and 34 hold parallel marker-separated lists, all cut to the same index; a
        ' window number of 2 gives index 1 and keeps the second segment of each. An index past the
        ' list end raises an error that goes to ErrHand, possibly after some columns were already
        ' cut.
        msfgxml.TextMatrix(trow, 32) = Split(msfgxml.TextMatrix(trow, 32), "$%ERLNK$%", -1, vbTextCompare)(lnrow)
        msfgxml.TextMatrix(trow, 33) = Split(msfgxml.TextMatrix(trow, 33), "$%ERLNK$%", -1, vbTextCompare)(lnrow)
        msfgxml.TextMatrix(trow, 34) = Split(msfgxml.TextMatrix(trow, 34), "$%ERLNK$%", -1, vbTextCompare)(lnrow)
        ' Subtraction binds tighter than &, so the repeat number relative to its window is
        ' appended; ccol 4 with deduct 2 appends "$%REPTNO$%2$%REPTNO$%".
        msfgxml.TextMatrix(trow, 11) = msfgxml.TextMatrix(trow, 11) & "$%REPTNO$%" & ccol - ReptItemNoDeduct & "$%REPTNO$%"
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "Get_LR_ErrLinkDet", False, True)
    End Sub
    ''' <summary>
    ''' ValsCount and rPos are running totals shared ByRef through every recursive call, so windows
    ''' are numbered and their "^" marks counted in the order the label definitions are walked.
    ''' </summary>
    Private Function Find_LRErrWindowPos(strLbl As String, ReptItemNo As Integer, ByRef ReptItemNoDeduct As Integer, Optional ByRef ValsCount As Integer = 0, Optional ByRef rPos As Integer = 0) As Integer
        On Error GoTo ErrHand
        Dim i As Integer
        Dim rstFndVal As String = ""
        Dim chekPos As Integer
        Dim bFound As Boolean
        Dim lval As String = ""
        Dim sVal As String
        Dim colPos As Byte

        ' Which column of MSFGformsTemp supplies the value string depends on the grid's Tag.
        If UCase(Trim(MDIItax.MSFGformsTemp.Tag)) = "FORM1" Then
            colPos = 7
        Else
            colPos = 6
        End If

        ' A dictionary lookup is tried first; otherwise the grid is scanned for the first row
        ' whose trimmed column 1 equals the label.
        If readmsfgformsDictnry(strLbl, chekPos, "Find_LRErrWindowPos") Then
            rstFndVal = Trim(MDIItax.MSFGformsTemp.TextMatrix(chekPos, 2))
            lval = MDIItax.MSFGformsTemp.TextMatrix(chekPos, colPos)
            bFound = True
        Else
            With MDIItax.MSFGformsTemp
                For chekPos = 1 To .Rows - 1
                    If Trim(.TextMatrix(chekPos, 1)) = Trim(strLbl) Then
                        rstFndVal = Trim(.TextMatrix(chekPos, 2))
                        lval = .TextMatrix(chekPos, colPos)
                        bFound = True
                        Exit For
                    End If
                Next chekPos
            End With
        End If
        If bFound Then ' get the line no
            ' A label wrapped in `LR` markers is followed to the label between the first pair.
            If InStr(1, rstFndVal, "`LR`", vbTextCompare) > 0 Then
                sVal = Mid(rstFndVal, InStr(1, rstFndVal, "`LR`", vbTextCompare) + Len("`LR`"))
                sVal = Mid(sVal, 1, InStr(1, sVal, "`LR`", vbTextCompare) - 1)
                Return Find_LRErrWindowPos(sVal, ReptItemNo, ReptItemNoDeduct, ValsCount, rPos)
            ElseIf InStr(1, rstFndVal, "[LB(", vbTextCompare) > 0 Then
                i = 1
                ' Each [LB(...)] reference is tried in order: the text up to ")]" is taken,
                ' anything up to the first "|" is dropped and "!" is removed before recursing, and
                ' the first positive result ends the search.
                While InStr(i, rstFndVal, "[LB(", vbTextCompare) > 0
                    sVal = Mid(rstFndVal, InStr(i, rstFndVal, "[LB(", vbTextCompare) + Len("[LB("))
                    sVal = Mid(sVal, 1, InStr(1, sVal, ")]") - 1)
                    If InStr(1, sVal, "|") > 0 Then
                        sVal = Mid(sVal, InStr(1, sVal, "|") + 1)
                    End If
                    sVal = Replace(sVal, "!", "")
                    Find_LRErrWindowPos = Find_LRErrWindowPos(sVal, ReptItemNo, ReptItemNoDeduct, ValsCount, rPos)
                    If Find_LRErrWindowPos > 0 Then Return Find_LRErrWindowPos
                    ' Moves the search start past the current "[LB(" so the next reference is
                    ' found.
                    i = InStr(i, rstFndVal, "[LB(", vbTextCompare) + Len("[LB(")
                End While
            Else
                ' Takes the running count before this window's marks are counted. With two windows
                ' holding 2 and 3 "^" marks and ReptItemNo 4, the first ends with deduct 0 and
                ' count 2, the second with deduct 2 and count 5, so 2 is returned.
                ReptItemNoDeduct = ValsCount
                If InStr(1, lval, "^") > 0 Then
                    ValsCount = ValsCount + Len(lval) - Len(Replace(lval, "^", ""))
                End If
                ' rPos counts every leaf window reached, including ones with no "^" marks.
                rPos = rPos + 1
                If ReptItemNo <= ValsCount Then
                    Return rPos
                End If
            End If
        End If
        ' Falling through returns 0, meaning the repeat number was not reached.
        Exit Function
ErrHand:
        Call msglog(Err.Description & Space(10) & "Find_LRErrWindowPos", False, True)
    End Function
    Public Sub PYTaxFile_MassImport_1516(ByVal msfgfiles As AxwingridCAERPV1.Axwingrid, ByVal PYMassImportPath As String, ByVal filecount As Integer)
        On Error GoTo ErrHand
        Dim fo As Scripting.FileSystemObject
        Dim x As Integer
        Dim notfilecount As Integer
        Dim yesfiles As Integer
        Dim newCnt As Integer
        Dim NewFileName As String
        Dim PrevFileName As String = ""
        ' A new member is loaded into the MsfgInter control array as a scratch grid and unloaded
        ' after the import.
        newCnt = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(newCnt)
        frmmain.MsfgInter(newCnt).Name = getArrayGridname(frmmain.MsfgInter(newCnt).Name, newCnt)
        frmmain.MsfgInter(newCnt).Rows = 0
        frmmain.MsfgInter(newCnt).Cols = 7
        Call PreparePYFilesGrid(msfgfiles, frmmain.MsfgInter(newCnt))
        notfilecount = 0
        yesfiles = 0
        With frmmain.MsfgInter(newCnt)
            ' PreparePYFilesGrid leaves rows sorted descending by columns 1 and 2, so only the
            ' first row of each run of equal column 1 values is considered for import; later rows
            ' in the run get code 2.
            For x = 0 To .Rows - 1
                NewFileName = .TextMatrix(x, 1)
                If UCase(Trim(NewFileName)) <> UCase(Trim(PrevFileName)) Then
                    ' Code 1 marks a chosen Yes row; code 3 marks a chosen row that is not Yes,
                    ' counted only when its path is outside the "Last 2 years return not filed"
                    ' folder.
                    If UCase(Trim(.TextMatrix(x, 5))) = "YES" Then
                        .TextMatrix(x, 6) = "1" ' allow files which contain previous year data and current year data.
                        yesfiles = yesfiles + 1
                    Else
                        .TextMatrix(x, 6) = "3"
                        If InStr(1, .TextMatrix(x, 0), "\Last 2 years return not filed\", vbTextCompare) = 0 Then
                            notfilecount = notfilecount + 1
                        End If
                    End If
                Else
                    .TextMatrix(x, 6) = "2"
                End If
                PrevFileName = NewFileName
            Next x
        End With
        If notfilecount > 0 Then
            bImportNotUpldFiles = 1
        End If
        ' This routine only sets the flag and never clears it, so a value of 1 left from before
        ' also creates the folder.
        If bImportNotUpldFiles = 1 Then
            fo = New Scripting.FileSystemObject
            If Not fo.FolderExists(data_folder_path & "\" & AssYear & "\Last 2 years return not filed") Then
                fo.CreateFolder(data_folder_path & "\" & AssYear & "\Last 2 years return not filed")
            End If
            fo = Nothing
        End If
        proc_stack = proc_stack & ">eq"
        Call frmmain.PYFilesMassImport(PYMassImportPath, filecount, frmmain.MsfgInter(newCnt))
        frmmain.MsfgInter.Unload(newCnt)
exitsub:
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "PYTaxFile_MassImport_1516", False, True)
        ' The range check keeps the unload from failing when the grid was never loaded or was
        ' already unloaded.
        If newCnt > 0 AndAlso newCnt <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(newCnt)
    End Sub
    Public Sub PreparePYFilesGrid(ByVal msfgfiles As AxwingridCAERPV1.Axwingrid, ByRef MSFGDetails As AxwingridCAERPV1.Axwingrid)
        Dim strToImpstr As String
        Dim fname As String = ""
        Dim rScrVal As String = ""
        Dim r As Integer
        Dim lval As String = ""
        Dim baseStr As String = ""
        On Error GoTo ErrHand
        Dim rVal As Byte
        Dim XISuffix As String = ""
        fname = ""
        lval = ""
        For r = 0 To msfgfiles.Rows - 1
            ' Ret_FileValues fills XISuffix, baseStr and rScrVal by reference; a return of 2 drops
            ' the file.
            rVal = Ret_FileValues(msfgfiles.TextMatrix(r, 0), XISuffix, baseStr, rScrVal)
            If rVal = 2 Then Continue For
            If GST_Software = 0 Then
                If rVal = 0 Then
                    ' Return codes other than 0 and 1 leave column 5 empty, since lval is reset at
                    ' the end of each row.
                    lval = "No"
                ElseIf rVal = 1 Then
                    lval = "Yes"
                End If
                fname = msfgfiles.TextMatrix(r, 0)
                If Trim(baseStr) <> "" Then
                    ' The sort key adds the numeric MIS priority to the date as YYYYMMDD, so a
                    ' date giving 20150731 with priority 3 yields 20150734.
                    strToImpstr = Val(VB6.Format(baseStr, "YYYYMMDD")) + Val(Ret_MIS_Priority(rScrVal))
                Else
                    strToImpstr = Val(Ret_MIS_Priority(rScrVal))
                End If

                MSFGDetails.Rows = MSFGDetails.Rows + 1
                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, 0) = fname
                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, 1) = XISuffix
                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, 2) = strToImpstr
                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, 3) = baseStr
                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, 4) = rScrVal
                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, 5) = lval
            Else
                ' With GST_Software set, the priority and date columns stay empty and every row is
                ' marked YES.
                fname = msfgfiles.TextMatrix(r, 0)

                MSFGDetails.Rows = MSFGDetails.Rows + 1
                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, 0) = fname
                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, 1) = XISuffix
                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, 2) = "" 'MIS Priority
                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, 3) = "" 'File Date
                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, 4) = rScrVal
                MSFGDetails.TextMatrix(MSFGDetails.Rows - 1, 5) = "YES"
            End If
            ' Resetting the by-reference outputs keeps one file's values from carrying into the
            ' next row.
            fname = ""
            XISuffix = ""
            strToImpstr = ""
            baseStr = ""
            rScrVal = ""
            lval = ""
        Next

        With MSFGDetails
            ' Selecting all rows and columns 1 to 2 makes the sort order rows by suffix, then by
            ' sort key, descending.
            .Row = 0
            .RowSel = .Rows - 1
            .Col = 1
            .ColSel = 2
            .Sort = wingridCAERPV1.FlexSortConstants.flexSortGenericDescending
        End With
ExitSub:
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "PreparePYFilesGrid", False, True)
    End Sub

End Module
