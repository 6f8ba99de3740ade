' Helper routines for the options form's data path handling: merging keyed text-file records,
' appending one text file to another, probing whether a database file is in use, reading which PC
' holds a check file, spotting tax-data folder names, choosing a drive with enough free space,
' estimating copy time and confirming a data path on drive C. The merge loads both files into two
' temporary grids on the main form, matches and updates rows in memory, then writes the
' destination grid back and removes both grids whether it succeeds or fails. Each routine logs
' trapped errors with its own name and then returns its default value.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' primaryCol is a space-separated list of key columns, each a number or a header name resolved
    ''' by getcolnum (for example "1 Name" gives keys "1" and the looked-up number). onConflict has
    ''' the form "RULE!column". Returns True on success; the return value is never assigned on early
    ''' exit or error, so the Object default comes back.
    ''' </summary>
    Private Function MergeTxtFile(ByVal filePath As String, ByVal FileNm As String, ByVal destpath As String, ByVal primaryCol As String, ByVal onConflict As String) As Object
        Dim colNums() As String
        Dim keyCols() As String
        Dim lastKey As Integer
        Dim destGrid, srcGrid As AxwingridCAERPV1.Axwingrid
        Dim destValue As Object
        Dim srcRow, col, destRow, keyIdx As Integer
        On Error GoTo ErrHandler
        Dim fileData(25) As String
        Dim matchRow As Integer
        Dim conflictCol, conflictColNum As String
        Dim srcValue As Object
        Dim secDiff As Integer

        ' If either temporary grid cannot be added, the function returns without reading any file.
        If Not ModFilter.addGridControl(My.Forms.frmmain, "MSFGSRC") Then
            Exit Function
        End If
        If Not ModFilter.addGridControl(My.Forms.frmmain, "MSFGDEST") Then
            Exit Function
        End If
        ' Both grids are emptied first so rows left from an earlier call cannot mix into this
        ' merge.
        CObj(My.Forms.frmmain.Controls("MSFGSRC")).rows = 0
        CObj(My.Forms.frmmain.Controls("MSFGSRC")).cols = 0
        CObj(My.Forms.frmmain.Controls("MSFGDEST")).rows = 0
        CObj(My.Forms.frmmain.Controls("MSFGDEST")).cols = 0

        modTB.FileReadWrite(filePath, True, 25, "", "RA", fileData, "", CType(My.Forms.frmmain.Controls("MSFGSRC"), AxwingridCAERPV1.Axwingrid), "", "", False, False, "MergeTxtFile", False, Nothing)
        srcGrid = CType(My.Forms.frmmain.Controls("MSFGSRC"), AxwingridCAERPV1.Axwingrid)
        ' The last loaded row is dropped when rows exist, so it takes no part in matching and, for
        ' the destination, is not written back.
        If CObj(My.Forms.frmmain.Controls("MSFGSRC")).rows > 0 Then
            srcGrid.Rows = srcGrid.Rows - 1
        End If

        modTB.FileReadWrite(destpath & "\" & FileNm, True, 25, "", "RA", fileData, "", CType(My.Forms.frmmain.Controls("MSFGDEST"), AxwingridCAERPV1.Axwingrid), "", "", False, False, "MergeTxtFile1", False, Nothing)
        destGrid = CType(My.Forms.frmmain.Controls("MSFGDEST"), AxwingridCAERPV1.Axwingrid)
        If CObj(My.Forms.frmmain.Controls("MSFGDEST")).rows > 0 Then
            destGrid.Rows = destGrid.Rows - 1
        End If

        ' An empty primaryCol sets lastKey to -1, so no key is compared, matchRow stays -1 and
        ' every source row is appended as a new destination row.
        keyCols = Split(primaryCol, " ")
        If primaryCol = "" Then
            lastKey = -1
        Else
            lastKey = UBound(keyCols, 1)
        End If
        For srcRow = LBound(keyCols, 1) To lastKey
            ReDim Preserve colNums(srcRow)
            If IsNumeric(keyCols(srcRow)) Then
                colNums(srcRow) = keyCols(srcRow)
            Else
                colNums(srcRow) = ModProcessFormula.getcolnum(keyCols(srcRow), CType(My.Forms.frmmain.Controls("MSFGSRC"), AxwingridCAERPV1.Axwingrid), 0, "", False)
            End If
        Next

        ' onConflict must contain "!": without it InStr returns 0, the length given to Mid below
        ' becomes -1 and an error sends control to the handler.
        conflictCol = Mid(onConflict, InStr(1, onConflict, "!") + 1)
        If IsNumeric(conflictCol) Then
            conflictColNum = conflictCol
        Else
            conflictColNum = ModProcessFormula.getcolnum(conflictCol, CType(My.Forms.frmmain.Controls("MSFGSRC"), AxwingridCAERPV1.Axwingrid), 0, "", False)
        End If
        onConflict = Mid(onConflict, 1, InStr(1, onConflict, "!") - 1)

        matchRow = -1
        For srcRow = 0 To CObj(My.Forms.frmmain.Controls("MSFGSRC")).rows - 1
            matchRow = -1
            ' A destination row matches only when every key column is equal; matchRow is set after
            ' each equal key and reset on the first mismatch, and the first matching row wins.
            For destRow = 0 To CObj(My.Forms.frmmain.Controls("MSFGDEST")).rows - 1
                For keyIdx = LBound(keyCols, 1) To lastKey
                    If srcGrid.get_TextMatrix(srcRow, CInt(colNums(keyIdx))) <> CObj(My.Forms.frmmain.Controls("MSFGDEST")).get_TextMatrix(destRow, colNums(keyIdx)) Then
                        matchRow = -1
                        Exit For
                    End If
                    matchRow = destRow
                Next
                If matchRow <> -1 Then
                    Exit For
                End If
            Next

            ' With COMPAREDATE_TIME, a positive second difference means the destination time is
            ' later (source 10:00:00, destination 10:00:05 gives 5), so that row is left
            ' untouched. Any other rule overwrites the matched row.
            If matchRow > -1 Then
                If UCase(Trim(onConflict)) = "COMPAREDATE_TIME" Then
                    srcValue = CObj(My.Forms.frmmain.Controls("MSFGSRC")).get_TextMatrix(srcRow, conflictColNum)
                    destValue = CObj(My.Forms.frmmain.Controls("MSFGDEST")).get_TextMatrix(matchRow, conflictColNum)
                    secDiff = DateDiff(DateInterval.Second, CDate(srcValue), CDate(destValue))
                    If secDiff > 0 Then
                        matchRow = -1
                    End If
                End If
            Else
                ' Unmatched source rows become a new blank row at the end of the destination grid,
                ' filled below.
                CObj(My.Forms.frmmain.Controls("MSFGDEST")).AddItem("")
                matchRow = CObj(My.Forms.frmmain.Controls("MSFGDEST")).rows - 1
            End If

            If matchRow <> -1 Then
                ' Only as many columns as the source has are copied; any extra destination columns
                ' keep their old text.
                For col = 0 To CObj(My.Forms.frmmain.Controls("MSFGSRC")).cols - 1
                    destGrid.set_TextMatrix(matchRow, col, CObj(My.Forms.frmmain.Controls("MSFGSRC")).get_TextMatrix(srcRow, col))
                Next
            End If
        Next

        ' The whole destination grid, including updated and appended rows, replaces the
        ' destination file.
        modTB.FileReadWrite(destpath & "\" & FileNm, True, 25, "", "WA", fileData, "", CType(My.Forms.frmmain.Controls("MSFGDEST"), AxwingridCAERPV1.Axwingrid), "", "", False, False, "MergeTxtFile2", False, Nothing)
        MergeTxtFile = True
        RemoveGridControl("MSFGSRC")
        RemoveGridControl("MSFGDEST")
        Exit Function
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "MergeTxtFile", False, True)
        RemoveGridControl("MSFGSRC")
        RemoveGridControl("MSFGDEST")
    End Function

    ''' <summary>
    ''' Reads the source file line by line into one string with CRLF after each line, then appends
    ''' it to destpath. openInFile and openOutFile hold handles still open so the error handler can
    ''' close them.
    ''' </summary>
    Private Sub AppendTwoTxtFiles(ByVal sFilePath As String, ByVal destpath As String)
        On Error GoTo ErrHandler
        Dim fileText As String = ""
        Dim inFile As Integer = FreeFile()
        FileOpen(inFile, sFilePath, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
        Dim outFile As Integer
        Dim openInFile As Integer = inFile
        Dim openOutFile As Integer
        Dim fileLine As String
        If Not EOF(inFile) Then
            Do While Not EOF(inFile)
                fileLine = LineInput(inFile)
                fileText = fileText & fileLine & vbCrLf
            Loop
        End If
        FileClose(inFile)
        openInFile = 0
        ' Blank or whitespace-only content is not appended; PrintLine adds its own line end after
        ' the text's final CRLF.
        If Trim(fileText) <> "" Then
            outFile = FreeFile()
            FileOpen(outFile, destpath, OpenMode.Append, OpenAccess.Default, OpenShare.Shared)
            openOutFile = outFile
            PrintLine(outFile, fileText)
            FileClose(outFile)
            openOutFile = 0
        End If
        Exit Sub
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "AppendTwoTxtFiles", False, True)
        If openInFile <> 0 Then
            FileClose(openInFile)
        End If
        If openOutFile <> 0 Then
            FileClose(openOutFile)
        End If
    End Sub

    ''' <summary>
    ''' Tests whether userlist.mdb under the new data path is in use by renaming it to a
    ''' timestamp-suffixed name and back. The result is set True before the first rename, so a
    ''' rename failure reaches the handler and returns True; a missing file or two successful
    ''' renames return False.
    ''' </summary>
    Private Function chkNewDPUserlistMdbRunning(ByVal NewDP As String) As Boolean
        On Error GoTo ErrHandler
        Dim tempName As String
        Dim mdbPath As String = NewDP & "\OtherData\userlist.mdb"
        If Not fs.FileExists(mdbPath) Then
            Exit Function
        End If
        tempName = mdbPath & Format(Now, "dd-MMM-yyyy hh.mm.ss tt")
        chkNewDPUserlistMdbRunning = True
        Rename(mdbPath, tempName)
        chkNewDPUserlistMdbRunning = False
        Rename(tempName, mdbPath)
        Exit Function
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "chkNewDPUserlistMdbRunning", False, True)
    End Function

    ''' <summary>
    ''' The check file is read as a string array; element 1 holds the PC name and element 2 a date.
    ''' The name is returned only when that date is today; otherwise, or if the file is missing or
    ''' unreadable, the result is empty.
    ''' </summary>
    Private Function UtilityNowUsingPC(ByRef sChkFile As String) As String
        Dim fso As Scripting.FileSystemObject
        Dim fileNum, openFileNum As Integer
        Dim pcName As String
        UtilityNowUsingPC = ""
        On Error GoTo ErrHandler
        fso = New Scripting.FileSystemObject
        Dim fileData(9) As String
        If fso.FileExists(sChkFile) Then
            fileNum = FreeFile()
            FileOpen(fileNum, sChkFile, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            openFileNum = fileNum
            FileGet(fileNum, fileData)
            pcName = fileData(1)
            FileClose(fileNum)
            openFileNum = 0
            ' Both sides are whole dates, so any date other than today gives a non-zero day
            ' difference.
            If DateDiff(DateInterval.Day, CDate(fileData(2)), CDate(VB6.Format(Now, "dd-mmm-yyyy"))) = 0 Then
                UtilityNowUsingPC = pcName
            End If
        End If
        fso = Nothing
        Exit Function
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "UtilityNowUsingPC", False, True)
        If openFileNum <> 0 Then
            FileClose(openFileNum)
        End If
    End Function

    ''' <summary>
    ''' Returns "Tax Data" when the path contains that folder, otherwise "Tax Data_N" for N from 2
    ''' to 25, or an empty string. Matching ignores case.
    ''' </summary>
    Private Function ChkFor_TAXDATA_folder(ByVal FolderPath As String) As String
        ChkFor_TAXDATA_folder = ""
        On Error GoTo ErrHandler
        ' The trailing backslash lets a path ending in the folder itself match, e.g. "D:\x\tax
        ' data_3" gives "Tax Data_3". An empty path makes Mid raise an error, so the handler
        ' returns "".
        If Mid(FolderPath, Len(FolderPath), 1) <> "\" Then
            FolderPath = FolderPath & "\"
        End If
        If InStr(1, FolderPath, "\Tax Data\", CompareMethod.Text) > 0 Then
            ChkFor_TAXDATA_folder = "Tax Data"
            Exit Function
        End If
        Dim suffix As Integer
        If InStr(1, FolderPath, "\Tax Data", CompareMethod.Text) > 0 Then
            ' The loop does not stop at a match, so the highest matching suffix wins.
            For suffix = 2 To 25
                If InStr(1, FolderPath, "\Tax Data_" & suffix & "\", CompareMethod.Text) > 0 Then
                    ChkFor_TAXDATA_folder = "Tax Data_" & suffix
                End If
            Next
        End If
        Exit Function
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "ChkFor_TAXDATA_folder", False, True)
    End Function

    ''' <summary>
    ''' The space needed is the source folder size plus 104857600 bytes. The folder from
    ''' fGetSpecialFolder(0, Me) is preferred; otherwise the first fixed drive with enough free
    ''' space is returned as an upper-case drive name such as "D:". The result is "" when none
    ''' qualifies.
    ''' </summary>
    Public Function checkSpaceAvailableReturnPath(ByVal SourcePath As String, ByRef PathisDesktop As Boolean) As String
        checkSpaceAvailableReturnPath = ""
        On Error GoTo ErrHandler
        Dim drv As Scripting.Drive
        Dim fso As Scripting.FileSystemObject = New Scripting.FileSystemObject
        Dim driveName, desktopPath As String
        Dim requiredSpace As Double = fso.GetFolder(SourcePath).Size + 104857600
        Dim freeSpace As Double
        desktopPath = ModFilter.fGetSpecialFolder(0, Me)
        driveName = fso.GetDriveName(desktopPath)
        freeSpace = fso.GetDrive(driveName).FreeSpace
        If freeSpace > requiredSpace Then
            checkSpaceAvailableReturnPath = desktopPath
            ' PathisDesktop is only ever set True here, so the caller must reset it before
            ' calling.
            PathisDesktop = True
        Else
            For Each drv In fso.Drives
                If drv.DriveType = Scripting.DriveTypeConst.Fixed Then
                    If drv.FreeSpace > requiredSpace Then
                        checkSpaceAvailableReturnPath = UCase(fso.GetDriveName(drv.Path))
                        Exit For
                    End If
                End If
            Next
        End If
        Exit Function
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "checkSpaceAvailableReturnPath", False, True)
    End Function

    ''' <summary>
    ''' Source bytes are converted to megabytes and the TimeToCopy100MbFiles constant is scaled by
    ''' size over 100; sizes up to 100 MB use the constant unscaled. Example: constant 30 and 250 MB
    ''' give 75, tripled for a non-empty destination to 225, doubled to 450, divided by 60 to 7.5,
    ''' then truncated and incremented to 8.
    ''' </summary>
    Public Function ShiftDP_EstimatedTime(ByVal SourceDP As String, ByVal DestDP As String) As String
        On Error GoTo ErrHandler
        Dim destSize As Double
        Dim sourceSizeMb As Double = fs.GetFolder(SourceDP).Size
        sourceSizeMb = sourceSizeMb / 1024
        sourceSizeMb = sourceSizeMb / 1024
        destSize = fs.GetFolder(DestDP).Size
        Dim estimate As String
        If sourceSizeMb <= 100 Then
            estimate = ModProcessFormula.GetGlobalConstantValue("TimeToCopy100MbFiles", "")
        Else
            ' estimate is a String; the arithmetic relies on Option Strict Off converting it to a
            ' number and back.
            estimate = ModProcessFormula.GetGlobalConstantValue("TimeToCopy100MbFiles", "") * sourceSizeMb / 100
        End If
        If destSize = 0 Then
            estimate = estimate
        Else
            estimate = estimate * 3
        End If
        estimate = estimate * 2
        estimate = estimate / 60
        estimate = Fix(Val(estimate)) + 1
        ShiftDP_EstimatedTime = estimate
        Exit Function
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "ShiftDP_EstimatedTime", False, True)
    End Function

    ''' <summary>
    ''' Takes the drive letter from the data path text box; for a UNC path it is the first character
    ''' after the server name, e.g. "\\srv\c\data" gives "c". For drive C, message 1480 is shown and
    ''' answering No returns False; any other drive returns True.
    ''' </summary>
    Private Function IsDataPathDriveOk() As Boolean
        On Error GoTo ErrHandler
        IsDataPathDriveOk = True
        Dim driveLetter As String
        If Mid(txtdatapath.Text, 1, 2) = "\\" Then
            driveLetter = Mid(txtdatapath.Text, InStr(1, txtdatapath.Text, "\\") + 2)
            driveLetter = Mid(driveLetter, InStr(1, driveLetter, "\") + 1, 1)
        Else
            driveLetter = Mid(txtdatapath.Text, 1, 1)
        End If
        If UCase(Trim(driveLetter)) = "C" Then
            If modTB.MsgWelrezo("1480", "", "", "") = MsgBoxResult.No Then
                IsDataPathDriveOk = False
                Exit Function
            End If
        End If
        Exit Function
ErrHandler:
        modFunction.msglog(Err.Description & Space(10) & "IsDataPathDriveOk", False, True)
    End Function

    ''' <summary>
    ''' Exposes the form's designer component collection to callers outside the form.
    ''' </summary>
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function
End Class
