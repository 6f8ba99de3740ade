' Detects whether another client session has the application open by probing per-user marker
' folders under a shared SWOpenCount directory, and reads a file-type label from the main form's
' grid. The probe finds the SWOpenCount path two levels above the given user data folder and
' builds the current user's marker name from the last path segment plus the terminal server
' session id. A folder or file that cannot be renamed is treated as in use, and any rename that
' succeeds is undone. Errors are logged with the function name rather than raised.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Math
Imports System.ServiceModel
Imports System.IO
Imports System
Imports wingridCAERPV1
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Module modFunction4

    Public Function AppRunninginAnyClientPC(Userdatafolderpath As String, Optional sameuser_anothercopy As Boolean = False, Optional CheckSameUserOnly As Boolean = False) As Boolean
        On Error GoTo L0
        Dim objFso As New Scripting.FileSystemObject

        Dim FolderSameUser As String, Currentuser As String, oFolder As Object, bln_processChanged As Boolean
        Dim foldername As String, ofileinFolder As Object, i As Integer, afname As String, tsid As String

        ' For example, "C:\App\Data\Bob" gives "C:\App\Data" and then "C:\App\SWOpenCount". A path
        ' with fewer than two backslashes makes Mid get a negative length, which jumps to L0.
        foldername = Mid(Userdatafolderpath, 1, InStrRev(Userdatafolderpath, "\") - 1)
        foldername = Mid(foldername, 1, InStrRev(foldername, "\") - 1) & "\SWOpenCount"
        ' "Bob_#2" becomes "BOB_#2", is cut at "_#" to "BOB", and then becomes "BOB_" plus the
        ' session id.
        Currentuser = UCase(Mid(Userdatafolderpath, InStrRev(Userdatafolderpath, "\") + 1))
        If Currentuser <> "" Then
            If InStr(1, Currentuser, "_#") > 0 Then Currentuser = Mid(Currentuser, 1, InStr(1, Currentuser, "_#") - 1)
            tsid = TerminalServerSessionId(0)
            Currentuser = Currentuser & "_" & tsid
        End If
        If objFso.FolderExists(foldername) Then
            For Each oFolder In objFso.GetFolder(foldername).SubFolders
                bln_processChanged = True
                If CheckSameUserOnly Then
                    ' With CheckSameUserOnly set, only the current user's folder is examined.
                    If UCase(oFolder.Name) = Currentuser Then bln_processChanged = True Else bln_processChanged = False
                End If
                If bln_processChanged = True Then
                    If UCase(oFolder.Name) <> Currentuser And CheckSameUserOnly = False Then
                        afname = oFolder.path
                        On Error Resume Next
                        ' A failed rename of another user's folder means it is locked, so the
                        ' result is True and the scan stops.
                        Rename(afname, afname & "_old")
                        If Err.Number <> 0 Then
                            AppRunninginAnyClientPC = True
                            Exit For
                        End If
                        ' This restores the original name so the probe leaves the folder as it
                        ' found it.
                        If objFso.FolderExists(afname & "_old") Then Rename(afname & "_old", afname)
                        On Error GoTo L0
                    Else
                        If sameuser_anothercopy Then
                            ' Only a folder with more than one marker file is probed. The first
                            ' locked file is tolerated, and a second locked file returns True.
                            If objFso.GetFolder(foldername & "\" & Currentuser).Files.Count > 1 Then
                                i = 0
                                For Each ofileinFolder In objFso.GetFolder(foldername & "\" & Currentuser).Files
                                    afname = ofileinFolder.path
                                    On Error Resume Next
                                    Rename(afname, afname & "_old")
                                    If Err.Number <> 0 Then
                                        i = i + 1
                                        If i > 1 Then
                                            AppRunninginAnyClientPC = True
                                            Exit For
                                        End If
                                    End If
                                    If objFso.FileExists(afname & "_old") Then Rename(afname & "_old", afname)
                                    On Error GoTo L0
                                Next
                            End If
                            If CheckSameUserOnly Then Exit For
                        End If
                    End If
                End If
            Next
        End If
        objFso = Nothing
        oFolder = Nothing
        Exit Function
L0:
        ' After logging, the function returns False unless it was already set to True.
        msglog(Err.Description & Space(10) & "AppRunninginAnyClientPC", False, True)
    End Function

    Public Function DecideFileType() As String
        On Error GoTo L0

        DecideFileType = ""
        ' Row 2, column 3 is read. A blank cell or "ORIGINAL" in any case gives an empty string.
        ' Any other text is returned trimmed.
        If UCase(Trim(frmmain.msfg1.TextMatrix(2, 3))) <> "ORIGINAL" And Trim(frmmain.msfg1.TextMatrix(2, 3)) <> "" Then
            DecideFileType = Trim(frmmain.msfg1.TextMatrix(2, 3))
        End If
        Exit Function
L0:
        msglog(Err.Description & Space(10) & "DecideFileType", False, True)
    End Function


End Module
