' Looks up firm data files listed in a yearly MIS table reached through conmis, matching rows by
' PAN, by file number or by GSTIN, and turns each row's stored paths into files that exist on this
' machine. The PAN and GSTIN lookups share the same steps: pick the table from the year text,
' query, then per row try filepath1, filepath2 and filepath3 in turn with $DataPath$ substitution,
' and join the found paths with "?". A partner lookup opens a firm file through frmmain and picks
' the partner entry whose PAN matches. A helper builds a file name from only an allowed set of
' characters, and each function logs its errors through msglog under its own name.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Scripting

Partial Module modFunction4

    ''' <summary>
    ''' Returns "" when conmis is not open or no row yields an existing file. With PanSearch every
    ''' matching row adds an entry, giving results like "C:\a.dat|F12?C:\b.dat" (a path, an optional
    ''' "|" and file number, and "?" between rows). Without PanSearch the first existing file ends
    ''' the search and is the whole result.
    ''' </summary>
    Public Function GetFirmFilePathFromMISGivenPAN(ByVal firmPAN As String, ByVal PanSearch As Boolean, Optional ByRef partialMatch As Boolean = False, Optional ByRef SelectedYear As String = "", Optional ByRef filenumsearch As Boolean = False) As String
        Dim filepath, firmdetails As String
        Dim fs As New FileSystemObject
        Dim rs_mis As Recordset
        Dim rs_misname As String
        Dim check_pan As String
        Dim file_exists As Boolean
        Dim i As Integer

        On Error GoTo err_handler

        GetFirmFilePathFromMISGivenPAN = ""
        filepath = ""

        If SelectedYear <> "" Then

            ' The table name comes from the 4th and the last character of the year text, so
            ' "2019-2020" gives "MIS90". With no year, the same rule is applied to
            ' frmmain.txtname(2).
            rs_misname = "MIS" & Mid(Trim(SelectedYear), 4, 1) & Mid(Trim(SelectedYear), Len(Trim(SelectedYear)), 1)
        Else

            rs_misname = "MIS" & Mid(Trim(frmmain.txtname(2).Text), 4, 1) & Mid(Trim(frmmain.txtname(2).Text), Len(Trim(frmmain.txtname(2).Text)), 1)
        End If

        rs_mis = New Recordset

        ' State 1 is adStateOpen. On a closed connection nothing is queried and "" is returned.
        If conmis.State = 1 Then
            ' File numbers keep their inner spaces, while PANs are compared with all spaces
            ' removed.
            If Not filenumsearch Then
                firmPAN = Trim(Replace(firmPAN, " ", ""))
            End If

            ' A space is inserted at each boundary between a letter in A-Z and a digit so that the
            ' pattern lines up with PANs stored in spaced form. For example, "ABCDE1234F" becomes
            ' "ABCDE 1234 F". The loop bound is fixed at the starting length of 10, and at i = 10
            ' the "4" is followed by "F", which adds the second space.
            If partialMatch Then
                check_pan = firmPAN

                For i = 1 To Len(check_pan)
                    If Mid(check_pan, i, 1) Like "[A-Z]" Then
                        If Mid(check_pan, i + 1, 1) Like "[0-9]" Then
                            check_pan = Mid(check_pan, 1, i) & " " & Mid(check_pan, i + 1)
                        End If
                    ElseIf Mid(check_pan, i, 1) Like "[0-9]" Then
                        If Mid(check_pan, i + 1, 1) Like "[A-Z]" Then
                            check_pan = Mid(check_pan, 1, i) & " " & Mid(check_pan, i + 1)
                        End If
                    End If
                Next i

                ' "*" is the caller's wildcard and is mapped to "%" for SQL LIKE. Single quotes
                ' are doubled before the value goes into the query text.
                check_pan = Replace(check_pan, "*", "%")


                rs_mis.Open("select * from " & rs_misname & " where ucase(trim([pan])) like '" & Replace(check_pan, "'", "''") & "'", conmis, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)

            ElseIf Not filenumsearch Then
                ' An exact search accepts the PAN either without spaces or in the spaced 5-4-1
                ' form, so both "ABCDE1234F" and "ABCDE 1234 F" match.
                check_pan = Mid(firmPAN, 1, 5) & " " & Mid(firmPAN, 6, 4) & " " & Mid(firmPAN, 10, 1)

                rs_mis.Open("select * from  " & rs_misname & _
                                " where (PAN ='" & Replace(Trim(firmPAN), "'", "''") & "' or PAN ='" & Replace(Trim(check_pan), "'", "''") & "')", conmis, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
            Else
                ' A file number is matched exactly, after uppercasing and trimming.
                rs_mis.Open("select * from  " & rs_misname & _
                                " where ([File_No] ='" & Replace(UCase(Trim(firmPAN)), "'", "''") & "')", conmis, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
            End If


            If Not rs_mis.BOF And Not rs_mis.EOF Then
                rs_mis.MoveFirst()
                While Not rs_mis.BOF And Not rs_mis.EOF
                    ' firmdetails is cleared for each row so that one row's file number is never
                    ' attached to another row's path.
                    firmdetails = ""
                    If PanSearch Then
                        ' A file number is added only when the first four characters of
                        ' SelectedYear read as 2018 or later. Val of an empty SelectedYear is 0,
                        ' so a call without a year never gets one, even though txtname(2) chose
                        ' the table.
                        If Val(Mid(SelectedYear, 1, 4)) >= 2018 Then
                            If Not IsDBNull(rs_mis.Fields("File_No").Value) Then
                                firmdetails = rs_mis.Fields("File_No").Value
                            End If
                        End If
                    End If
                    If Not IsDBNull(rs_mis.Fields("filepath1").Value) Then
                        filepath = rs_mis.Fields("filepath1").Value

                        ' filepath1 is read as "machine?path" and used only when the machine part
                        ' equals pcname, ignoring case and outer spaces. A value with no "?" is
                        ' skipped. rs_misname is reused as scratch here because the query is
                        ' already open.
                        If InStr(1, filepath, "?") > 0 Then
                            rs_misname = Mid(filepath, 1, InStr(1, filepath, "?") - 1)
                            If UCase(Trim(pcname)) = UCase(Trim(rs_misname)) Then
                                filepath = Mid(filepath, InStr(1, filepath, "?") + 1)
                                ' $DataPath$ is replaced without regard to case (compare argument
                                ' 1 is text), so stored paths resolve under the current
                                ' data_folder_path.
                                If InStr(1, filepath, "$DataPath$", 1) > 0 Then
                                    filepath = Replace(filepath, "$DataPath$", data_folder_path, 1, -1, CompareMethod.Text)
                                End If
                                If fs.FileExists(filepath) Then
                                    file_exists = True
                                    If GetFirmFilePathFromMISGivenPAN = "" Then
                                        GetFirmFilePathFromMISGivenPAN = filepath
                                    Else
                                        GetFirmFilePathFromMISGivenPAN = GetFirmFilePathFromMISGivenPAN & "?" & filepath
                                    End If
                                    ' Without PanSearch the recordset is closed here, because Exit
                                    ' Function skips the Close near the end.
                                    If PanSearch Then

                                        If Trim(firmdetails) <> "" Then
                                            GetFirmFilePathFromMISGivenPAN = GetFirmFilePathFromMISGivenPAN & "|" & firmdetails
                                        End If
                                    Else
                                        close_recordsetcommon(rs_mis, 0, 0, True)
                                        Exit Function
                                    End If
                                End If
                            End If
                        End If

                    End If
                    ' filepath2 and filepath3 have no machine prefix and are tried only when an
                    ' earlier column found no existing file, so each row adds at most one path.
                    If Not file_exists Then
                        If Not IsDBNull(rs_mis.Fields("filepath2").Value) Then
                            filepath = rs_mis.Fields("filepath2").Value
                            If Trim(filepath) <> "" Then
                                If InStr(1, filepath, "$DataPath$", 1) > 0 Then
                                    filepath = Replace(filepath, "$DataPath$", data_folder_path, 1, -1, CompareMethod.Text)
                                End If
                                If fs.FileExists(filepath) Then
                                    file_exists = True
                                    If GetFirmFilePathFromMISGivenPAN = "" Then
                                        GetFirmFilePathFromMISGivenPAN = filepath
                                    Else
                                        GetFirmFilePathFromMISGivenPAN = GetFirmFilePathFromMISGivenPAN & "?" & filepath
                                    End If
                                    If PanSearch Then

                                        If Trim(firmdetails) <> "" Then
                                            GetFirmFilePathFromMISGivenPAN = GetFirmFilePathFromMISGivenPAN & "|" & firmdetails
                                        End If
                                    Else
                                        close_recordsetcommon(rs_mis, 0, 0, True)
                                        Exit Function
                                    End If
                                End If
                            End If
                        End If
                    End If
                    If Not file_exists Then
                        If Not IsDBNull(rs_mis.Fields("filepath3").Value) Then
                            filepath = rs_mis.Fields("filepath3").Value
                            If Trim(filepath) <> "" Then
                                If InStr(1, filepath, "$DataPath$", 1) > 0 Then
                                    filepath = Replace(filepath, "$DataPath$", data_folder_path, 1, -1, CompareMethod.Text)
                                End If
                                If fs.FileExists(filepath) Then
                                    file_exists = True
                                    If GetFirmFilePathFromMISGivenPAN = "" Then
                                        GetFirmFilePathFromMISGivenPAN = filepath
                                    Else
                                        GetFirmFilePathFromMISGivenPAN = GetFirmFilePathFromMISGivenPAN & "?" & filepath
                                    End If
                                    If PanSearch Then

                                        If Trim(firmdetails) <> "" Then
                                            GetFirmFilePathFromMISGivenPAN = GetFirmFilePathFromMISGivenPAN & "|" & firmdetails
                                        End If
                                    Else
                                        close_recordsetcommon(rs_mis, 0, 0, True)
                                        Exit Function
                                    End If
                                End If
                            End If
                        End If
                    End If
                    rs_mis.MoveNext()
                    ' file_exists is reset after each move so that the next row starts its
                    ' fallback again from filepath1.
                    file_exists = False
                End While
            End If
            rs_mis.Close()
        End If

        rs_mis = Nothing

        Exit Function
' After logging, the function returns whatever paths were collected before the failure.
err_handler:
        msglog(Err.Description & Space(10) & "GetFirmFilePathFromMISGivenPAN", False, True)
        close_recordsetcommon(rs_mis, 0, 0, True)
    End Function

    ''' <summary>
    ''' Opens PartnerFile through frmmain.checkFileforOpen, which fills FirmDetails, and returns the
    ''' trimmed partner entry whose PAN matches PartnerPAN, or "" if none does. In this function
    ''' file_found is only ever set to False: when the open check fails or when FirmDetails(4) is
    ''' "YES".
    ''' </summary>
    Public Function GetFirmFilePartnerDetailsGivenPAN(ByVal PartnerFile As String, ByVal PartnerPAN As String, ByRef file_found As Boolean, ByRef FirmDetails As Object) As String
        Dim PartnerDetailsArr() As String
        Dim x, NoofAttributes As Integer
        GetFirmFilePartnerDetailsGivenPAN = ""
        On Error GoTo err_handler
        If Not frmmain.checkFileforOpen(PartnerFile, "", True, 0, "", True, FirmDetails, 0, False, "", False, False, False, "", False, False, Nothing, Nothing, False, "") Then
            file_found = False
            Exit Function
        End If


        If FirmDetails(4) = "YES" Then
            file_found = False
            Exit Function
        End If
        PartnerPAN = UCase(Trim(PartnerPAN))
        ' FirmDetails(5) holds the partner entries, separated by "^".
        PartnerDetailsArr = Split(FirmDetails(5), "^")
        ' An empty list sets the bound to -1, so the loop runs zero times.
        If FirmDetails(5) = "" Then
            NoofAttributes = -1
        Else
            NoofAttributes = UBound(PartnerDetailsArr)
        End If
        For x = 0 To NoofAttributes
            If Trim(PartnerDetailsArr(x)) <> "" Then
                ' The PAN is the value GetOrSetArgValue returns between "%S%PAN%M%" and "%E%".
                ' Both sides are uppercased and stripped of all spaces, so "abcde 1234 f" matches
                ' "ABCDE1234F", and the first matching entry wins.
                If Replace(UCase(Trim(GetOrSetArgValue(Trim(PartnerDetailsArr(x)), "%S%PAN%M%", "%E%", "", False, ""))), " ", "") = Replace(PartnerPAN, " ", "") Then
                    Return Trim(PartnerDetailsArr(x))
                End If
            End If
        Next
        Exit Function
' On error the result stays at the "" set before the handler was armed.
err_handler:
        msglog(Err.Description & Space(10) & "GetFirmFilePartnerDetailsGivenPAN", False, True)
    End Function
    ''' <summary>
    ''' Follows the same per-row walk as the PAN lookup but keys on GSTIN, with no file-number mode
    ''' and no early exit. Every matching row with an existing file adds its path, and the paths are
    ''' joined by "?".
    ''' </summary>
    Public Function GetFilePathFromMISGivenTIN(ByVal firmTIN As String, Optional ByRef partialMatch As Boolean = False, Optional ByRef SelectedYear As String = "") As String
        Dim filepath As String
        Dim fs As New FileSystemObject
        Dim rs_mis As Recordset
        Dim rs_misname As String
        Dim check_tin As String
        Dim file_exists As Boolean

        On Error GoTo err_handler

        GetFilePathFromMISGivenTIN = ""
        filepath = ""


        If SelectedYear <> "" Then

            ' Uses the 4th and 9th characters rather than the last, so a nine-character year such
            ' as "2019-2020" names the same table, "MIS90", as the PAN lookup.
            rs_misname = "MIS" & Mid(Trim(SelectedYear), 4, 1) & Mid(Trim(SelectedYear), 9, 1)
        Else

            rs_misname = "MIS" & Mid(Trim(frmmain.txtname(2).Text), 4, 1) & Mid(Trim(frmmain.txtname(2).Text), 9, 1)
        End If

        rs_mis = New Recordset

        If conmis.State = 1 Then

            ' Spaces are removed before both the partial and the exact search.
            firmTIN = Trim(Replace(firmTIN, " ", ""))
            If partialMatch Then
                firmTIN = Replace(firmTIN, "*", "%")
                rs_mis.Open("select * from " & rs_misname & " where ucase(trim([GSTIN])) like '" & Replace(firmTIN, "'", "''") & "'", conmis, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
            Else
                ' The spaced 2-10-3 form turns "27ABCDE1234F1Z5" into "27 ABCDE1234F 1Z5", and
                ' both forms are queried.
                check_tin = Mid(firmTIN, 1, 2) & " " & Mid(firmTIN, 3, 10) & " " & Mid(firmTIN, 13, 3)

                rs_mis.Open("select * from  " & rs_misname & _
                                " where (GSTIN ='" & Replace(Trim(firmTIN), "'", "''") & "' or GSTIN ='" & Replace(Trim(check_tin), "'", "''") & "')", conmis, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
            End If

            If Not rs_mis.BOF And Not rs_mis.EOF Then
                rs_mis.MoveFirst()
                While Not rs_mis.BOF And Not rs_mis.EOF
                    If Not IsDBNull(rs_mis.Fields("filepath1").Value) Then
                        filepath = rs_mis.Fields("filepath1").Value

                        ' Uses the same machine-prefix rule as filepath1 in the PAN lookup: the
                        ' part before "?" must equal pcname.
                        If InStr(1, filepath, "?") > 0 Then
                            rs_misname = Mid(filepath, 1, InStr(1, filepath, "?") - 1)
                            If UCase(Trim(pcname)) = UCase(Trim(rs_misname)) Then
                                filepath = Mid(filepath, InStr(1, filepath, "?") + 1)

                                If InStr(1, filepath, "$DataPath$", 1) > 0 Then
                                    filepath = Replace(filepath, "$DataPath$", data_folder_path, 1, -1, CompareMethod.Text)
                                End If

                                If fs.FileExists(filepath) Then
                                    file_exists = True
                                    If GetFilePathFromMISGivenTIN = "" Then
                                        GetFilePathFromMISGivenTIN = filepath
                                    Else
                                        GetFilePathFromMISGivenTIN = GetFilePathFromMISGivenTIN & "?" & filepath
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Falls back to filepath2, and then to filepath3, only while this row has
                    ' found no existing file.
                    If Not file_exists Then
                        If Not IsDBNull(rs_mis.Fields("filepath2").Value) Then
                            filepath = rs_mis.Fields("filepath2").Value
                            If Trim(filepath) <> "" Then
                                If InStr(1, filepath, "$DataPath$", 1) > 0 Then
                                    filepath = Replace(filepath, "$DataPath$", data_folder_path, 1, -1, CompareMethod.Text)
                                End If
                                If fs.FileExists(filepath) Then
                                    file_exists = True
                                    If GetFilePathFromMISGivenTIN = "" Then
                                        GetFilePathFromMISGivenTIN = filepath
                                    Else
                                        GetFilePathFromMISGivenTIN = GetFilePathFromMISGivenTIN & "?" & filepath
                                    End If
                                End If
                            End If
                        End If
                    End If
                    If Not file_exists Then
                        If Not IsDBNull(rs_mis.Fields("filepath3").Value) Then
                            filepath = rs_mis.Fields("filepath3").Value
                            If Trim(filepath) <> "" Then
                                If InStr(1, filepath, "$DataPath$", 1) > 0 Then
                                    filepath = Replace(filepath, "$DataPath$", data_folder_path, 1, -1, CompareMethod.Text)
                                End If
                                If fs.FileExists(filepath) Then
                                    file_exists = True
                                    If GetFilePathFromMISGivenTIN = "" Then
                                        GetFilePathFromMISGivenTIN = filepath
                                    Else
                                        GetFilePathFromMISGivenTIN = GetFilePathFromMISGivenTIN & "?" & filepath
                                    End If

                                End If
                            End If
                        End If
                    End If
                    rs_mis.MoveNext()
                    ' Reset so that the next row's fallback starts again from filepath1.
                    file_exists = False
                End While
            End If
            rs_mis.Close()
        End If

        rs_mis = Nothing

        Exit Function
' Paths collected before the error are still returned after logging.
err_handler:
        msglog(Err.Description & Space(10) & "GetFilePathFromMISGivenTIN", False, True)
        close_recordsetcommon(rs_mis, 0, 0, True)
    End Function

    ''' <summary>
    ''' Keeps each character of given_filename that is in the allowed set, in order, and drops the
    ''' rest. For example, "AB/C:D*1.xml" becomes "ABCD1.xml", and an empty input gives "".
    ''' </summary>
    Public Function GetValidTaxFileName(ByVal given_filename As String) As String
        Dim x As Integer
        Dim tempfilename As String = ""
        On Error GoTo err_handler
        GetValidTaxFileName = ""
        For x = 1 To Len(given_filename)
            ' The set covers A-Z, a-z, 0-9, comma, underscore, space and ! @ # % & ( ) { } ; . '
            ' -, with the trailing "-" taken literally. Square brackets are special in Like
            ' patterns, so each one is tested with its own one-character class, "[[]" and "[]]".
            If Mid(given_filename, x, 1) Like "[A-Z,a-z,0-9,_ !@#%&(){};.'-]" Or Mid(given_filename, x, 1) Like "[[]" Or Mid(given_filename, x, 1) Like "[]]" Then
                tempfilename = tempfilename & Mid(given_filename, x, 1)
            End If

        Next
        Return tempfilename
' The result is assigned only at Return, so an error returns "".
err_handler:
        msglog(Err.Description & Space(10) & "GetValidTaxFileName", False, True)
    End Function

End Module
