Option Strict Off
Option Explicit On

' The saves of the settings window that modules and the main window also call unqualified, so
' they live in a module. Options grid columns: 3 all files, 4 current file, 5 and 6 their saved
' copies, 8 scope ("P", "F", "U", "P,U" or blank), 9 file key, 12 input validation, 15 option ID.
Partial Module modTB

    ''' <summary>
    ''' Keeps the all-files values (column 3) that differ from their saved copy (column 5) under
    ''' TBOpt of the data path's server settings, as option ID and value; OverrideAllFileUserSettings
    ''' reads them back at start. Entries of options left unchanged stay as stored.
    ''' </summary>
    Public Sub SaveAllFileSettings(ByRef MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        Dim i, r As Integer, stored As String = "", scope As String
        Dim saved As New winhidegrid
        saved.Rows = 0
        saved.Cols = 0
        saved.Cols = 2
        GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "TBOpt", stored, "", Nothing)
        If stored <> "" Then StringToGrid(saved, stored, ">", "#", "/", True)
        For i = 3 To MsfgOptionsGrid.Rows - 1
            scope = UCase(Trim(MsfgOptionsGrid.TextMatrix(i, OptLevelTypeCol)))
            If Trim(MsfgOptionsGrid.TextMatrix(i, OptInputValidationCol)) <> "" And Trim(MsfgOptionsGrid.TextMatrix(i, OptIDCol)) <> "" And scope <> "F" And scope <> "U" Then
                If UCase(Trim(MsfgOptionsGrid.TextMatrix(i, OptAllFilesCol))) <> UCase(Trim(MsfgOptionsGrid.TextMatrix(i, OptAllFilesSavedCol))) Then
                    r = getrownum(UCase(Trim(MsfgOptionsGrid.TextMatrix(i, OptIDCol))), 0, saved, 1)
                    If r = -1 Then
                        saved.Rows = saved.Rows + 1
                        r = saved.Rows - 1
                        saved.TextMatrix(r, 0) = MsfgOptionsGrid.TextMatrix(i, OptIDCol)
                    End If
                    saved.TextMatrix(r, 1) = MsfgOptionsGrid.TextMatrix(i, OptAllFilesCol)
                End If
            End If
        Next
        SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "TBOpt", gridToString(saved, ">", "#", "/", 0, 0), "", Nothing, False, False, False)
        saved = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SaveAllFileSettings", False, True)
    End Sub

    ''' <summary>
    ''' Writes the file's own settings into main grid cell (1,22), which is saved with the file:
    ''' one entry per file-level option (scope blank or "F") as option ID, a blank second column
    ''' and the value in force for the file (column 4, or column 3 when that is blank), the list
    ''' that OverrideCurFileSettings and the settings window read. With a file key only the
    ''' options of that key (column 9, blank meaning "#MAINWINDOW#") are renewed; the others stay.
    ''' </summary>
    Public Sub SaveCurFileSettings(ByRef MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid, Optional ByVal filenonstr As String = "")
        On Error GoTo ErrHandler
        Dim i, r As Integer, scope, key, value As String
        Dim saved As New winhidegrid
        saved.Rows = 0
        saved.Cols = 0
        saved.Cols = 3
        value = frmmain.msfg1.TextMatrix(1, 22)
        If Trim(value) <> "" Then StringToGrid(saved, value, ">", "#", "/", True)
        If saved.Cols < 3 Then saved.Cols = 3
        For i = 3 To MsfgOptionsGrid.Rows - 1
            scope = UCase(Trim(MsfgOptionsGrid.TextMatrix(i, OptLevelTypeCol)))
            key = Trim(MsfgOptionsGrid.TextMatrix(i, OptWindowNameCol))
            If key = "" Then key = "#MAINWINDOW#"
            If Trim(MsfgOptionsGrid.TextMatrix(i, OptIDCol)) <> "" And (scope = "" Or scope = "F") And (Trim(filenonstr) = "" Or UCase(key) = UCase(Trim(filenonstr))) Then
                value = MsfgOptionsGrid.TextMatrix(i, OptCurrentFileOnlyCol)
                If Trim(value) = "" And scope = "" Then value = MsfgOptionsGrid.TextMatrix(i, OptAllFilesCol)
                r = getrownum(UCase(Trim(MsfgOptionsGrid.TextMatrix(i, OptIDCol))), 0, saved, 1)
                If r = -1 Then
                    saved.Rows = saved.Rows + 1
                    r = saved.Rows - 1
                    saved.TextMatrix(r, 0) = MsfgOptionsGrid.TextMatrix(i, OptIDCol)
                End If
                saved.TextMatrix(r, 1) = ""
                saved.TextMatrix(r, 2) = value
            End If
        Next
        frmmain.msfg1.TextMatrix(1, 22) = gridToString(saved, ">", "#", "/", 0, 0)
        saved = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SaveCurFileSettings", False, True)
    End Sub

End Module
