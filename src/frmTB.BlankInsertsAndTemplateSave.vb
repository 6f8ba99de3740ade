' Adds blank, manually inserted group or ledger rows to the trial balance grid, and saves that
' grid as an encrypted template file. GetEmptyRow works out a parent index prefix from a row's
' index (column 11) and type (column 18). It scans the neighbouring rows that share that prefix
' and inserts through InsertGroup or InsertLedger after the last one. It skips the insert when a
' BLNKGRPLDGR row of the same type already sits there. Saving copies the grid into
' MSFgTrialBalAdj, writes header, caption and row records to a temporary file, then swaps it in
' for the chosen file while caniE is held False.
Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' TempType "Y" means group and "N" means ledger. For a ledger row whose column 18 is "Y" or
    ''' "H", the prefix is its own index plus ".", so the block is its children. Otherwise the
    ''' prefix runs up to the last dot, so the block is its siblings; for example "06.01.00001" of
    ''' type "N" gives "06.01.". If no branch matches, tmpText stays "" and every row counts as the
    ''' same head.
    ''' </summary>
    Private Function GetEmptyRow(ByVal TempRow As Integer, ByRef TempType As String) As Boolean
        On Error GoTo ERR_

        Dim tmpIndex As String
        Dim tmpText As String
        Dim actRow As Integer
        Dim actCol As Integer

        ' The selected cell is saved here and put back after an insert, because inserting rows
        ' moves the selection.
        actRow = Me.MSFgTrialBal.Row
        actCol = Me.MSFgTrialBal.Col

        tmpText = ""

        If (MSFgTrialBal.TextMatrix(TempRow, 18) = "Y" Or MSFgTrialBal.TextMatrix(TempRow, 18) = "H") And TempType = "N" Then
            '1) if the Amaount and/or Salary column is not empty for an Ledger, and
            '2) the ledger has sub-ledger=Y then ignore this case
            tmpText = MSFgTrialBal.TextMatrix(TempRow, 11) & "."  'ledger since it has sub-ledger

        ElseIf TempType = "Y" Then   'check if the specified group has child group
            If MSFgTrialBal.TextMatrix(TempRow, 18) = "H" Then
                tmpText = MSFgTrialBal.TextMatrix(TempRow, 11) & "."  'ledger since it has sub-ledger
            Else
                tmpText = MSFgTrialBal.TextMatrix(TempRow, 11)   'group
                If InStr(1, tmpText, ".") > 0 Then
                    tmpText = Mid(tmpText, 1, InStrRev(tmpText, "."))
                End If
            End If

        ElseIf MSFgTrialBal.TextMatrix(TempRow, 18) = "N" Then 'check if the specified ledger has subledger of not
            tmpText = MSFgTrialBal.TextMatrix(TempRow, 11)   'ledger
            If InStr(1, tmpText, ".") > 0 Then
                tmpText = Mid(tmpText, 1, InStrRev(tmpText, "."))
            End If
        End If

        Dim intBelow As Integer
        Dim intAbove As Integer

        intAbove = TempRow
        Dim strArgCol As String : strArgCol = "BLNKGRPLDGR"

        ' A row that is itself a manually inserted blank gets no further blank beside it.
        If getArgColVal(strArgCol, MSFgTrialBal.TextMatrix(TempRow, 21)) = "YES" Then   'if the current Group/Ledger is manualy inserted one
            Exit Function
        End If

        ' intAbove ends as the last consecutive row below TempRow whose index starts with the
        ' prefix. For example, if rows 20 to 24 all start with "06.01.", a scan from row 20 gives
        ' intAbove = 24.
        For intBelow = TempRow + 1 To MSFgTrialBal.Rows - 1             'find below
            tmpIndex = MSFgTrialBal.TextMatrix(intBelow, 11) 'ledger index
            If Mid(tmpIndex, 1, Len(tmpText)) = tmpText Then 'if same head
                If intAbove < intBelow Then intAbove = intBelow
            Else
                Exit For
            End If

            ' Cutting to the row's own parent prefix lets only direct siblings, not deeper
            ' descendants, match tmpText below.
            If InStr(1, tmpIndex, ".") > 0 Then
                tmpIndex = Mid(tmpIndex, 1, InStrRev(tmpIndex, "."))
            End If

            If tmpIndex = tmpText Then   'check for same head for **ledger type entry only** 
                If TempType = MSFgTrialBal.TextMatrix(intBelow, 18) Then   'same type i.e. Ledger or Group
                    strArgCol = "BLNKGRPLDGR"
                    If getArgColVal(strArgCol, MSFgTrialBal.TextMatrix(intBelow, 21)) = "YES" Then   'if the current Group/Ledger is manualy inserted one
                        Exit Function
                    End If
                End If
            End If
        Next intBelow

        ' Row 8 is the first data row. Rows above TempRow can never raise intAbove, so this scan
        ' only looks for an existing blank sibling of the same type.
        For intBelow = TempRow - 1 To 8 Step -1          'find above
            tmpIndex = MSFgTrialBal.TextMatrix(intBelow, 11)
            If Mid(tmpIndex, 1, Len(tmpText)) = tmpText Then 'if same head
                If intAbove < intBelow Then intAbove = intBelow
            Else
                Exit For
            End If

            If InStr(1, tmpIndex, ".") > 0 Then
                tmpIndex = Mid(tmpIndex, 1, InStrRev(tmpIndex, "."))
            End If

            If tmpIndex = tmpText Then   'check for same head for **ledger type entry only** 
                If TempType = MSFgTrialBal.TextMatrix(intBelow, 18) Then   'same type i.e. Ledger or Group
                    strArgCol = "BLNKGRPLDGR"
                    If getArgColVal(strArgCol, MSFgTrialBal.TextMatrix(intBelow, 21)) = "YES" Then   'if the current Group/Ledger is manualy inserted one
                        Exit Function
                    End If
                End If
            End If
        Next intBelow

        ' intAbove starts at TempRow and only grows, so this holds for any TempRow above zero.
        If intAbove > 0 Then
            If TempType = "Y" Then
                Call InsertGroup(intAbove, tmpText)   'insert blank group after the specified index
            ElseIf TempType = "N" Then 'check if the specified ledger has subledger of not
                InsertLedger(MSFgTrialBal, intAbove, tmpText, False)
            End If
        End If

        MSFgTrialBal.Row = actRow
        MSFgTrialBal.Col = actCol

        Exit Function
ERR_:
        Call msglog(Err.Description & Space(10) & "GetEmptyRow", False, True)
    End Function
    ''' <summary>
    ''' Works only when the index contains a dot; a top-level index adds nothing. The "*" makes
    ''' GetNewIndex place the new group after its last sibling. Both the new index and
    ''' CheckMovePossible's result must be non-empty before a row is added.
    ''' </summary>
    Private Sub InsertGroup(ByVal RowNumber As Integer, ByRef tempIndex As String)
        On Error GoTo ERR_
        Dim lenLedger As Integer
        Dim tmpText As String
        Dim tmpIndex As String

        If InStr(1, tempIndex, ".") > 0 Then
            tempIndex = Mid(tempIndex, 1, InStrRev(tempIndex, ".")) & "*" ' an asteriks to use in finding a proper position to insert the ledger . BecuScouler OF * larger ascii value the group shall be inserted just next previous group
            tempIndex = GetNewIndex(MSFgTrialBal, tempIndex, 11, RowNumber, -1)
            tmpIndex = CheckMovePossible(MSFgTrialBal, tempIndex, "", False, RowNumber)
            If Trim(tempIndex) = "" Or Trim(tmpIndex) = "" Then Exit Sub
            ' Counting the dots gives the nesting depth, and the label is indented three spaces
            ' per level. For example, "06.01.00001" has 2 dots, giving 6 spaces followed by "- ".
            lenLedger = Len(tempIndex) - Len(Replace(tempIndex, ".", "")) 'fetch the length of the head eg 06.01.00001 shall return 2
            tmpText = Space(3 * lenLedger) & "- "

            ' The row is moved past any nested rows first, so the new group is not placed inside a
            ' deeper group.
            RowNumber = GetNextIndexRow(MSFgTrialBal, RowNumber) 'find the next row number such that the new incremented row will not be a part of the upper level group

            InsertRowAndFillDetailsInTB(MSFgTrialBal, RowNumber, tmpText, tmpIndex, tempIndex, False, False)
        End If

        Exit Sub
ERR_:
        Call msglog(Err.Description & Space(10) & "InsertGroup", False, True)
    End Sub
    Private Sub mnuInBnkLed_Click()
        On Error GoTo ERR_

        ' A declined confirmation leaves the grid unchanged.
        If Not AskMessageBeforeEdit(Me.MSFgTrialBal.Row, Me.MSFgTrialBal.Col, "") Then Exit Sub 'ask if for change if the record is of prev years

        InsertBlankLedger()

        Exit Sub
ERR_:
        Call msglog(Err.Description & Space(10) & "mnuInBnkLed_Click", False, True)
    End Sub
    Private Sub mnuInBnkGrp_Click()
        On Error GoTo ERR_

        If Not AskMessageBeforeEdit(Me.MSFgTrialBal.Row, Me.MSFgTrialBal.Col, "") Then Exit Sub 'ask if for change if the record is of prev years

        InsertBlankGroup()

        Exit Sub
ERR_:
        Call msglog(Err.Description & Space(10) & "mnuInBnkGrp_Click", False, True)
    End Sub
    Private Sub mnutemplatesave_Click()
        On Error GoTo ERR_

        Dim TemplateFilename As String
        Dim temppath As String
        Dim repcomm As Scripting.FileSystemObject
        Dim dlgResult As System.Windows.Forms.DialogResult

        repcomm = New Scripting.FileSystemObject
        ' Templates go under "TB Templates" in the data folder, in a subfolder named from
        ' frmMain.txtname(2), and both folders are created if missing.
        If Not repcomm.FolderExists(data_folder_path & "\TB Templates") Then
            Call check_folder_create_if_not(data_folder_path & "\TB Templates", True, "Nothing")
        End If
        With CommonDialog1Save
            .Filter = "Template(*.tbt)|*.tbt"

            temppath = repcomm.BuildPath(data_folder_path, "\TB Templates\" & frmMain.txtname(2).Text)
            Call check_folder_create_if_not(temppath, True, "Nothing")
            .InitialDirectory = temppath
            .Title = "Save As"
            .CheckPathExists = False
            .OverwritePrompt = True
            .RestoreDirectory = False
        End With
        ' If curfile already contains this text, no suffix is added. Otherwise the suffix is "_",
        ' characters 3–4, "-", then characters 8–9; for example "ABCDEFGHIJ" gives "_CD-HI".
        TemplateFilename = Trim(frmMain.txtname(2).Text)
        If InStr(1, curfile, TemplateFilename) > 0 Then
            TemplateFilename = ""
        Else
            TemplateFilename = "_" & Mid(TemplateFilename, 3, 2) & "-" & Mid(TemplateFilename, 8, 2)
        End If

        CommonDialog1Save.FileName = GetValidTaxFileName(Trim(frmMain.txtname(0).Text) & TemplateFilename)
        ' An error while showing the dialog goes on to the same Cancel check below.
        On Error GoTo err_1
        dlgResult = CommonDialog1Save.ShowDialog()
err_1:
        If dlgResult = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

        On Error GoTo ERR_

        If Trim(CommonDialog1Save.FileName) = "" Then Exit Sub
        ' The extra parentheses pass a copy, so the ByRef parameter cannot change the dialog's
        ' FileName.
        Call SaveTrailBalTemplate((CommonDialog1Save.FileName))

        repcomm = Nothing
        Exit Sub
ERR_:
        Call msglog(Err.Description & Space(10) & "mnutemplatesave_Click", False, True)
    End Sub
    Private Sub SaveTrailBalTemplate(ByRef TemplateFileName As String)
        On Error GoTo ERR_

        Dim FreeNo As Integer
        Dim templen As Integer
        Dim colref As Integer
        Dim rowref As Integer
        Dim actcol As String
        Dim tmpArr(39) As String
        Dim StrHistory As String
        Dim strCurVerHist As String

        Dim canw As Boolean
        Dim bcp As Scripting.FileSystemObject
        Dim RetuTempFileName As String
        Dim FreeNo1 As Integer

        StrHistory = ""
        strCurVerHist = ""
        ' caniE is held False for the whole save and restored on both the normal and the error
        ' exit.
        canw = caniE
        bcp = New Scripting.FileSystemObject
        caniE = False
        ' The rows are written from MSFgTrialBalAdj, a copy of the grid with its indexes saved and
        ' reloaded, so the visible grid is not changed.
        GridToGrid(MSFgTrialBal, MSFgTrialBalAdj, 0, False)
        Call SaveIndexInArgCol(MSFgTrialBalAdj)
        Call LoadMSFgTrialBal(MSFgTrialBalAdj, False, False)

        ' The temporary name is the part before the last dot plus "_temp.tbt". A name with no dot
        ' raises an error here, which goes to the handler.
        RetuTempFileName = Mid(TemplateFileName, 1, InStrRev(TemplateFileName, ".") - 1) & "_temp.tbt"
        If bcp.FileExists(RetuTempFileName) Then
            ' Attributes are cleared first so Kill also works on a read-only file.
            bcp.GetFile(RetuTempFileName).Attributes = 0
            Kill(RetuTempFileName)
        End If
        FreeNo = FreeFile()
        FileOpen(FreeNo, RetuTempFileName, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
        FreeNo1 = FreeNo

        Call SaveCurFileSettings(frmMain.MsfgInter(0), "")
        Call BatchEXEHistorySaveToGrid("TB", 1, StrHistory, strCurVerHist)

        ' The header record holds label/value pairs in slots 0–14 of the 40-slot array, all
        ' encrypted with key 0.
        tmpArr(0) = Encrypt("Welrezo TB Template", 0)
        tmpArr(1) = Encrypt("Assessment Year", 0)
        tmpArr(2) = Encrypt(AssYear, 0)
        tmpArr(3) = Encrypt("Status", 0)
        tmpArr(4) = Encrypt(CurStatus_Char, 0)

        tmpArr(5) = Encrypt("Batch Number", 0)
        tmpArr(6) = Encrypt(batchno, 0)
        tmpArr(7) = Encrypt("exe Version", 0)
        tmpArr(8) = Encrypt(modFunction3.Fileversion_Info, 0)
        tmpArr(9) = Encrypt("Batch History", 0)
        tmpArr(10) = Encrypt(StrHistory, 0)
        tmpArr(11) = Encrypt("exe Version History", 0)
        tmpArr(12) = Encrypt(strCurVerHist, 0)
        tmpArr(13) = Encrypt("TB Setting", 0)
        tmpArr(14) = Encrypt(frmMain.msfg1.TextMatrix(1, 22), 0)

        FilePut(FreeNo, tmpArr)
        ' Each record's slots are cleared after writing, so values never carry over into the next
        ' record.
        For templen = 0 To UBound(tmpArr)
            tmpArr(templen) = ""
        Next templen

        ' The caption record comes from grid row 0, one slot per column, which assumes at most 40
        ' columns.
        For colref = 0 To MSFgTrialBalAdj.Cols - 1
            tmpArr(colref) = Encrypt(MSFgTrialBalAdj.TextMatrix(0, colref), 0)
        Next colref
        FilePut(FreeNo, tmpArr)

        For templen = 0 To UBound(tmpArr)
            tmpArr(templen) = ""
        Next templen

        ' Only rows from 8 down whose index passes IsNormalIndex are written. A column flagged "N"
        ' in grid row 4 is stored as an encrypted empty string instead of its value.
        For rowref = 8 To MSFgTrialBalAdj.Rows - 1   'only the ledger rows
            If IsNormalIndex(MSFgTrialBalAdj.TextMatrix(rowref, 11)) Then  'include only sub foot balance 
                For colref = 0 To MSFgTrialBal.Cols - 1
                    actcol = UCase(Trim(MSFgTrialBalAdj.TextMatrix(4, colref)))
                    Select Case actcol
                        Case "N"
                            tmpArr(colref) = Encrypt("", 0)
                        Case Else
                            tmpArr(colref) = Encrypt(MSFgTrialBalAdj.TextMatrix(rowref, colref), 0)
                    End Select
                Next colref
                FilePut(FreeNo, tmpArr)
                For templen = 0 To UBound(tmpArr)
                    tmpArr(templen) = ""
                Next templen
            End If
        Next rowref

        ' The "LASTROW" record in slot 0 marks the end of the data records.
        tmpArr(0) = Encrypt("LASTROW", 0)
        FilePut(FreeNo, tmpArr)

        FileClose(FreeNo)
        ' Setting this to zero stops the error handler from closing the already closed file again.
        FreeNo1 = 0

        ' The target file is replaced only after the temporary file has been fully written.
        If bcp.FileExists(TemplateFileName) Then
            bcp.GetFile(TemplateFileName).Attributes = 0
            Kill(TemplateFileName)
        End If
        bcp.MoveFile(RetuTempFileName, TemplateFileName)

        caniE = canw
        bcp = Nothing
        Exit Sub
ERR_:
        ' On an error the temporary file is closed if open and left on disk.
        caniE = canw
        Call msglog(Err.Description & Space(10) & "SaveTrailBalTemplate", False, True)
        If FreeNo1 <> 0 Then
            FileClose(FreeNo1)
        End If
    End Sub
End Class
