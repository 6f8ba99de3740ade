' Keeps the CALogin_details.txt file in the OtherData folder in step with the serial number shown
' in frmmain's Label1(13). It loads the file's rows into a grid, filters and edits them there,
' then writes the grid back. Column 9 of each row holds a serial, and rows tagged with a different
' serial are dropped. ValidateCALoginFile parks the column 3 value in column 10 when no serial is
' shown, and UpdateCALoginFileSlno moves it back. When rows are dropped, the old file is first
' moved to a timestamped backup if the backup folder exists, and an empty result deletes the file.
Option Strict Off
Option Explicit On

Imports ADODB
Imports TelvaNix.modTB
Imports TelvaNix.modGF
Imports SARALsupport
Imports Microsoft.Win32.Registry
Imports TelvaNix.ModDocumentclass
Partial Module modFunction4

    ''' <summary>
    ''' Stamps untagged rows with slNo (falling back to Label1(13)) and removes rows tagged with
    ''' another serial. Unless FromOTP is True, it also restores column 10 into column 3 for
    ''' matching rows. It does nothing if there is no serial or no file.
    ''' </summary>
    Public Sub UpdateCALoginFileSlno(Optional ByVal FromOTP As Boolean = False, Optional ByVal slNo As String = "")


        On Error GoTo ErrHand

        Dim arrlApp(25) As String

        Dim fso As Scripting.FileSystemObject
        Dim counter1, gridCount As Integer
        fso = New Scripting.FileSystemObject

        ' Loads a new MsfgInter member one past the current upper bound to use as a scratch grid;
        ' it is unloaded at Finish or in ErrHand.
        Dim ff1 As Integer = frmmain.MsfgInter.UBound + 1

        frmmain.MsfgInter.Load(ff1)
        frmmain.MsfgInter(ff1).Name = getArrayGridname(frmmain.MsfgInter(ff1).Name, ff1)
        frmmain.MsfgInter(ff1).Rows = 0
        frmmain.MsfgInter(ff1).Cols = 0

        If slNo = "" Then slNo = frmmain.Label1(13).Text
        If slNo = "" Then GoTo Finish
        If fso.FileExists(filemodule.data_folder_path & "\OtherData\" & "CALogin_details.txt") = False Then
            GoTo Finish
        End If

        ' Mode "RA" fills the scratch grid from the file, and the rest of the method edits that
        ' grid.
        Call modTB.FileReadWrite(filemodule.data_folder_path & "\OtherData\" & "CALogin_details.txt", True, 25, "", "RA", arrlApp, "", frmmain.MsfgInter(ff1), "", "", False, False, "UpdateCALoginFileSlno", False, Nothing)

        ' A trailing row with an empty first cell is dropped so it is neither counted in gridCount
        ' nor written back.
        If frmmain.MsfgInter(ff1).TextMatrix(frmmain.MsfgInter(ff1).Rows - 1, 0) = "" Then
            frmmain.MsfgInter(ff1).Rows = frmmain.MsfgInter(ff1).Rows - 1
        End If

        ' Row count before filtering; a smaller count afterwards means rows were removed, which
        ' triggers the backup.
        gridCount = frmmain.MsfgInter(ff1).Rows

        ' Walks bottom-up so RemoveItem does not shift rows not yet visited; rows with an empty
        ' first cell are skipped.
        For counter1 = frmmain.MsfgInter(ff1).Rows - 1 To 0 Step -1
            If Trim(frmmain.MsfgInter(ff1).TextMatrix(counter1, 0)) <> "" Then
                If Trim(frmmain.MsfgInter(ff1).TextMatrix(counter1, 9)) = "" Then
                    frmmain.MsfgInter(ff1).TextMatrix(counter1, 9) = slNo
                    'not equal to slno
                ElseIf Trim(frmmain.MsfgInter(ff1).TextMatrix(counter1, 9)) <> "" And Trim(frmmain.MsfgInter(ff1).TextMatrix(counter1, 9)) <> slNo Then
                    ' The last remaining row is cleared with Rows = 0 rather than RemoveItem, and
                    ' the loop ends because nothing is left.
                    If frmmain.MsfgInter(ff1).Rows > 1 Then
                        frmmain.MsfgInter(ff1).RemoveItem(counter1)
                    Else
                        frmmain.MsfgInter(ff1).Rows = 0
                        Exit For
                    End If
                Else
                    ' For rows already tagged with slNo, the value parked in column 10 goes back
                    ' into column 3 if column 3 is empty, then column 10 is cleared. FromOTP
                    ' leaves the parked value in place.
                    If FromOTP = False Then
                        If Trim(frmmain.MsfgInter(ff1).TextMatrix(counter1, 10)) <> "" Then
                            If frmmain.MsfgInter(ff1).TextMatrix(counter1, 3) = "" Then
                                frmmain.MsfgInter(ff1).TextMatrix(counter1, 3) = Trim(frmmain.MsfgInter(ff1).TextMatrix(counter1, 10))
                            End If
                            frmmain.MsfgInter(ff1).TextMatrix(counter1, 10) = ""
                        End If
                    End If
                End If
            End If
        Next counter1

        If gridCount > frmmain.MsfgInter(ff1).Rows Then
            'make backup
            Dim backupFileName As String
            Dim backFolder As String
            Dim newFileName1Attach3 As String
            backFolder = ModFilter.GetBackUpFolderPath()
            ' Stripping the folder and extension gives "CALogin_details", so the backup is that
            ' name plus the timestamp plus ".txt".
            backupFileName = Replace(Replace("\OtherData\" & "CALogin_details.txt", "\OtherData\", "", 1, -1, CompareMethod.Text), ".txt", "", 1, -1, CompareMethod.Text)
            If backFolder <> "" Then
                If fso.FolderExists(backFolder & "\buck1" & "\user_info") = True Then
                    newFileName1Attach3 = backFolder & "\buck1\user_info\" & backupFileName & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".txt"
                    MoveFileNew(filemodule.data_folder_path & "\OtherData\" & "CALogin_details.txt", newFileName1Attach3, "UpdateCALoginFileSlno")
                End If
            End If
        End If

        ' Mode "WA" writes the filtered grid back to the same file; with no rows left the file is
        ' deleted instead.
        If frmmain.MsfgInter(ff1).Rows > 0 Then
            Call modTB.FileReadWrite(filemodule.data_folder_path & "\OtherData\" & "CALogin_details.txt", True, 25, "", "WA", arrlApp, "", frmmain.MsfgInter(ff1), "", "", False, False, "UpdateCALoginFileSlno1", False, Nothing)
        Else
            If DeleteFileNew(filemodule.data_folder_path & "\OtherData\" & "CALogin_details.txt", "UpdateCALoginFileSlno", "") Then
                GoTo Finish
            End If
        End If

Finish:
        frmmain.MsfgInter.Unload((ff1))
        fso = Nothing

        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "UpdateCALoginFileSlno", False, True)
        ' The error is logged with the method name, and the scratch grid is unloaded only if it
        ' had been loaded.
        If ff1 > 0 AndAlso ff1 <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload((ff1))
    End Sub

    ''' <summary>
    ''' Filters the caller's already-filled grid in place against Label1(13) and rewrites the file
    ''' only if something changed, so the caller sees the edited rows.
    ''' </summary>
    Public Sub ValidateCALoginFile(ByRef CA_loginDummyGrid As AxwingridCAERPV1.Axwingrid)

        On Error GoTo ErrHand


        Dim arrlApp(25) As String

        Dim fso As Scripting.FileSystemObject
        Dim counter1, gridCount1 As Integer
        fso = New Scripting.FileSystemObject

        Dim actionSL As String
        Dim FileChanged As Boolean

        actionSL = frmmain.Label1(13).Text

        If CA_loginDummyGrid.TextMatrix(CA_loginDummyGrid.Rows - 1, 0) = "" Then
            CA_loginDummyGrid.Rows = CA_loginDummyGrid.Rows - 1
        End If

        gridCount1 = CA_loginDummyGrid.Rows

        ' When a serial is shown, rows tagged with another serial are removed and untagged rows
        ' stay; when none is shown, the else branch runs for every row.
        For counter1 = CA_loginDummyGrid.Rows - 1 To 0 Step -1
            If Trim(CA_loginDummyGrid.TextMatrix(counter1, 0)) <> "" Then
                If actionSL <> "" Then
                    If Trim(CA_loginDummyGrid.TextMatrix(counter1, 9)) <> "" And Trim(CA_loginDummyGrid.TextMatrix(counter1, 9)) <> actionSL Then
                        If CA_loginDummyGrid.Rows > 1 Then
                            CA_loginDummyGrid.RemoveItem(counter1)
                            FileChanged = True
                        Else
                            CA_loginDummyGrid.Rows = 0
                            FileChanged = True
                            Exit For
                        End If
                    End If
                Else
                    If actionSL = "" Then
                        If Trim(CA_loginDummyGrid.TextMatrix(counter1, 9)) <> "" Then
                            ' A tagged row's column 3 value moves to column 10. For example,
                            ' column 9 "A1" and column 3 "X" become column 3 "" and column 10 "X".
                            If CA_loginDummyGrid.TextMatrix(counter1, 3) <> "" Then
                                CA_loginDummyGrid.TextMatrix(counter1, 10) = Trim(CA_loginDummyGrid.TextMatrix(counter1, 3))
                                CA_loginDummyGrid.TextMatrix(counter1, 3) = ""
                                FileChanged = True
                            End If
                        End If
                    End If
                End If
            End If
        Next counter1

        ' A backup is made only for removals, since moving a value leaves the row count unchanged.
        If FileChanged = True Then

            If gridCount1 > CA_loginDummyGrid.Rows Then
                'make backup
                Dim backupFileName As String
                Dim backFolder As String
                Dim newFileName1Attach3 As String
                backFolder = ModFilter.GetBackUpFolderPath()
                backupFileName = Replace(Replace("\OtherData\" & "CALogin_details.txt", "\OtherData\", "", 1, -1, CompareMethod.Text), ".txt", "", 1, -1, CompareMethod.Text)
                If backFolder <> "" Then
                    If fso.FolderExists(backFolder & "\buck1" & "\user_info") = True Then
                        newFileName1Attach3 = backFolder & "\buck1\user_info\" & backupFileName & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & ".txt"
                        MoveFileNew(filemodule.data_folder_path & "\OtherData\" & "CALogin_details.txt", newFileName1Attach3, "ValidateCALoginFile")
                    End If
                End If
            End If

            If CA_loginDummyGrid.Rows > 0 Then
                Call modTB.FileReadWrite(filemodule.data_folder_path & "\OtherData\" & "CALogin_details.txt", True, 25, "", "WA", arrlApp, "", CA_loginDummyGrid, "", "", False, False, "ValidateCALoginFile", False, Nothing)
            Else
                If DeleteFileNew(filemodule.data_folder_path & "\OtherData\" & "CALogin_details.txt", "ValidateCALoginFile", "") Then
                    GoTo Finish1
                End If
            End If

        End If

Finish1:
        fso = Nothing

        Exit Sub
ErrHand:
        ' After logging, the sub returns and the caller's grid may be left partly edited.
        msglog(Err.Description & Space(10) & "ValidateCALoginFile", False, True)
    End Sub

End Module
