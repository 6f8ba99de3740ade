' Helpers that pull values out of formula text and grid cells, plus helpers for system and licence
' details. Getmid and get_val_at_str take formula fragments apart and read the grid;
' get_val_at_str always reads frmmain.msfg1, whatever grid is passed to it.
' get_value_at_last_nb_index walks one category block, GetOrderRow finds a matching row, and the
' other routines pick a drive, split a registration code, read a limit, name the OS or look up a
' reference table. They share module state: frow, rowsel and OS_Version. Every routine traps its
' own errors, logs them through msglog with its name, and returns whatever its result held at that
' moment.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Partial Module ModProcessFormula

    ''' <summary>
    ''' Parses text of the form NAME(text,start,len) or NAME(text,start) and returns the matching
    ''' substring. For example, MID(ABCDEF,2,3) gives "BCD" and MID(ABCDEF,2) gives "BCDEF". code is
    ''' ByRef, so the caller's string is left trimmed to the inside of the brackets.
    ''' </summary>
    Private Function Getmid(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef code As String) As String
        Dim tmpcode As String
        Dim colmn, pstng As String
        Getmid = ""
        On Error GoTo ErrHandler
        ' Keeps only what lies between the first "(" and the last ")". The arguments are then
        ' split from the right, so commas inside the text of a three-argument call stay part of
        ' the text.
        code = Mid(code, InStr(1, code, "(") + 1)
        code = Mid(code, 1, InStrRev(code, ")") - 1)
        colmn = Mid(code, InStrRev(code, ",") + 1)
        code = Mid(code, 1, InStrRev(code, ",") - 1)
        pstng = Mid(code, InStrRev(code, ",") + 1)
        ' With no comma left there was only a start argument. The values shift one slot, and "F"
        ' marks that no length was given, so the rest of the string is taken.
        If InStrRev(code, ",") > 0 Then
            tmpcode = Mid(code, 1, InStrRev(code, ",") - 1)
        Else
            tmpcode = pstng
            pstng = colmn
            colmn = "F"
        End If
        ' Text that holds "@" together with IN, UP or DN is a grid reference, so
        ' get_value_at_index resolves it before slicing.
        If InStr(1, tmpcode, "@") > 0 And (InStr(1, tmpcode, "IN") > 0 Or InStr(1, tmpcode, "UP") > 0 Or InStr(1, tmpcode, "DN") > 0) Then tmpcode = get_value_at_index(msfg1, tmpcode, False, False, "")
        If colmn = "F" Then
            ' A start that is zero or not numeric leaves the result at "".
            If Val(pstng) > 0 Then
                Getmid = Mid(tmpcode, Val(pstng))
            End If
        Else
            If Val(pstng) > 0 And Val(colmn) > 0 Then
                Getmid = Mid(tmpcode, Val(pstng), Val(colmn))
            End If
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "Getmid", False, True)
    End Function

    ''' <summary>
    ''' Scans from row 0 downward and returns the first row whose OrderCol cell equals Comapreno
    ''' exactly. It returns 0 both when row 0 matches and when nothing matches.
    ''' </summary>
    Public Function GetOrderRow(ByRef mygrid As AxwingridCAERPV1.Axwingrid, ByRef OrderCol As Integer, ByRef Comapreno As String) As Integer
        On Error GoTo ErrHandler
        Dim count As Integer
        GetOrderRow = 0
        For count = 0 To mygrid.Rows - 1
            If mygrid.get_TextMatrix(count, OrderCol) = Comapreno Then
                GetOrderRow = count
                Exit Function
            End If
        Next count
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetOrderRow", False, True)
    End Function

    ''' <summary>
    ''' Sums one column over the contiguous block of rows that share the selected row's column-14
    ''' value. A row counts only if its column-1 text contains the search word and its cell in the
    ''' summed column is not blank. For example, "[BCO,7]" gives search word "BCO" and column 7; two
    ''' matching rows holding 100 and 250 return "350".
    ''' </summary>
    Private Function get_val_at_str(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String

        Dim listcheckflagon As Boolean
        On Error GoTo ErrHandler
        Dim srow, i As Integer
        Dim Getmid, category As String
        Dim search_str As String
        Dim col As Short

        ' "0" is the result whenever no row qualifies.
        get_val_at_str = "0"
        '************CAER.NET Refcode: 17384
        '************Begin: getting sum based on BCO given at list column
        If filemodule.ay_First_part >= 2016 Then
            ' The `OL` marker is honoured only when ay_First_part is 2016 or later. It is removed
            ' from the text before parsing, and it adds the rule that DefaultListCheck must report
            ' "LIST" for the row.
            If InStr(1, code, "`OL`", CompareMethod.Text) > 0 Then
                listcheckflagon = True
                code = Replace(code, "`OL`", "", 1, -1, CompareMethod.Text)
            End If
        End If

        '************CAER.NET Refcode: 17384
        '************End: getting sum based on BCO given at list column
        search_str = UCase(Trim(Mid(code, 2, InStr(1, code, ",") - 2)))
        ' Takes everything after the comma except the last character, which is the closing bracket
        ' in the example above.
        col = Mid(code, InStr(1, code, ",") + 1, Len(code) - InStr(1, code, ",") - 1)
        ' Both branches switch to the main form's grid. Only the starting row differs: rowsel when
        ' the passed grid is MSFGSW, otherwise the main grid's current row.
        If UCase(Trim(getGridname(msfg1))) = "MSFGSW" Then
            msfg1 = My.Forms.frmmain.msfg1
            srow = rowsel
        Else
            msfg1 = My.Forms.frmmain.msfg1
            srow = msfg1.Row
        End If
        category = Trim(msfg1.get_TextMatrix(srow, 14))
        For i = srow To 0 Step -1
            If Trim(msfg1.get_TextMatrix(i, 14)) = category Then
                Exit For
            End If
        Next i
        srow = i
        ' First pass goes upward from the start row, including it, and stops at the first row with
        ' a different category.
        For i = srow To 0 Step -1
            If Trim(msfg1.get_TextMatrix(i, 14)) <> category Then
                Exit For
            Else

                '************CAER.NET Refcode: 17384
                '************Begin: getting sum based on BCO given at list column

                If listcheckflagon = True Then
                    If Trim(msfg1.get_TextMatrix(i, col)) <> "" And InStr(1, UCase(msfg1.get_TextMatrix(i, 1)), search_str) > 0 And UCase(Trim(DefaultListCheck(msfg1, i, 1, 0))) = "LIST" Then
                        get_val_at_str = Val(get_val_at_str) + Val(val_clear_coma(Trim(msfg1.get_TextMatrix(i, col))))
                    Else
                        get_val_at_str = Val(get_val_at_str)
                    End If
                Else

                    '************CAER.NET Refcode: 17384
                    '************End: getting sum based on BCO given at list column
                    If Trim(msfg1.get_TextMatrix(i, col)) <> "" And InStr(1, UCase(msfg1.get_TextMatrix(i, 1)), search_str) > 0 Then
                        get_val_at_str = Val(get_val_at_str) + Val(val_clear_coma(Trim(msfg1.get_TextMatrix(i, col))))
                    Else
                        get_val_at_str = Val(get_val_at_str)
                    End If

                End If
            End If
        Next i
        ' Second pass goes downward from the row after the start, so the start row is never
        ' counted twice.
        For i = srow + 1 To msfg1.Rows - 1
            If Trim(msfg1.get_TextMatrix(i, 14)) <> category Then
                Exit For
            Else

                '************CAER.NET Refcode: 17384
                '************Begin: getting sum based on BCO given at list column

                If listcheckflagon = True Then
                    If Trim(msfg1.get_TextMatrix(i, col)) <> "" And InStr(1, UCase(msfg1.get_TextMatrix(i, 1)), search_str) > 0 And UCase(Trim(DefaultListCheck(msfg1, i, 1, 0))) = "LIST" Then
                        get_val_at_str = Val(get_val_at_str) + Val(val_clear_coma(Trim(msfg1.get_TextMatrix(i, col))))
                    Else
                        get_val_at_str = Val(get_val_at_str)
                    End If
                Else

                    '************CAER.NET Refcode: 17384
                    '************End: getting sum based on BCO given at list column
                    If Trim(msfg1.get_TextMatrix(i, col)) <> "" And InStr(1, UCase(msfg1.get_TextMatrix(i, 1)), search_str) > 0 Then
                        get_val_at_str = Val(get_val_at_str) + Val(val_clear_coma(Trim(msfg1.get_TextMatrix(i, col))))
                    Else
                        get_val_at_str = Val(get_val_at_str)
                    End If

                End If
            End If
        Next i
        Exit Function
ErrHandler:
        msglog(Err.Description & " get_val_at_str ", False, True)
        get_val_at_str = Getmid
    End Function

    Public Function get_value_at_last_nb_index(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal categ As String) As String
        On Error GoTo ErrHandler
        categ = Trim(Replace(categ, "@", ""))
        If InStr(1, UCase(categ), "UP") > 0 Then
            categ = Trim(Mid(categ, 1, InStrRev(UCase(categ), "UP") - 1))
        ElseIf InStr(1, UCase(categ), "DN") > 0 Then
            categ = Trim(Mid(categ, 1, InStrRev(UCase(categ), "DN") - 1))
        End If
        Dim temp As String
        Dim srow As Integer
        get_value_at_last_nb_index = "0"
        ' Starts at the row that searchforcategory returns for the category and walks down while
        ' column 14 still equals it.
        For srow = searchforcategory(msfg1, categ, 0, 1, "") To msfg1.Rows - 1
            If Trim(msfg1.get_TextMatrix(srow, 14)) <> categ Then
                Exit For
            ElseIf srow + 1 <= msfg1.Rows - 1 AndAlso Trim(msfg1.get_TextMatrix(srow + 1, 14)) <> categ Then
                Exit For
            ElseIf rowwithvalues(msfg1, srow) Then
                get_value_at_last_nb_index = "@" & Trim(msfg1.get_TextMatrix(srow, 8))
            End If
        Next srow
        Exit Function
ErrHandler:
        msglog(Err.Description & " get_value_at_last_nb_index ", False, True)
        get_value_at_last_nb_index = temp
    End Function

    ''' <summary>
    ''' Returns a fixed drive other than both the Windows drive and the drive of str1, always ending
    ''' in "\". For example, with str1 "C:\data", Windows on C: and fixed drives C: and D:, it
    ''' returns "D:\". If no such drive exists it returns str1's own drive name, again with "\"
    ''' added.
    ''' </summary>
    Public Function get_available_drives(ByRef str1 As String) As String
        On Error GoTo ErrHandler
        Dim temp, required_Drive As String
        Dim drive_Object As Scripting.Drive
        Dim drive As New Scripting.FileSystemObject
        Dim actual_Syste As String
        required_Drive = drive.GetDriveName(str1)
        actual_Syste = drive.GetDriveName(drive.GetSpecialFolder(Scripting.SpecialFolderConst.WindowsFolder).Path)

        '**/ Donot try the drive name which is of the system.
        For Each drive_Object In drive.Drives

            temp = drive.GetDriveName(drive_Object.Path)

            ' The first qualifying drive in the Drives collection's order wins.
            If drive_Object.DriveType = Scripting.DriveTypeConst.Fixed Then
                If temp <> actual_Syste Then
                    If temp <> required_Drive Then
                        get_available_drives = temp
                        If Not Mid(get_available_drives, Len(get_available_drives)) = "\" Then
                            get_available_drives = get_available_drives & "\"
                        End If
                        drive = Nothing
                        Exit Function
                    End If
                End If
            End If
        Next drive_Object
        get_available_drives = required_Drive
        If Not Mid(get_available_drives, Len(get_available_drives)) = "\" Then
            get_available_drives = get_available_drives & "\"
        End If
        drive = Nothing
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "Get_available_drives", False, True)
    End Function

    ''' <summary>
    ''' Runs only when tmpRegcode is exactly two characters longer than str_key. It searches x from
    ''' 1 to 1000 for the value whose offset, added to str_key, equals the leading part of
    ''' tmpRegcode. The last two digits must then match a value computed from AddlCnt and x. For
    ''' example, str_key "1000", AddlCnt "1" and tmpRegcode "106426" match at x=3:
    ''' 1000+(3+5)^2=1064, and (1*5^3+1) mod 100=26.
    ''' </summary>
    Private Sub ServerRegcode(ByVal str_key As String, ByVal AddlCnt As String, ByRef ServerCopCount As Integer, ByRef tmpRegcode As String)
        Dim x As Integer
        On Error GoTo Error_Renamed
        Dim expt As Double
        Dim prising_digit As String
        If Len(str_key) + 2 = Len(tmpRegcode) Then

            For x = 1 To 1000
                If x < 100 Then
                    ' The loop stops at the first x whose offset matches. ServerCopCount is set
                    ' only if the two trailing digits also match.
                    If check_condition_cdbl(Val(str_key) + (x + 5) ^ 2, Mid(tmpRegcode, 1, Len(tmpRegcode) - 2), "EQUAL") Then
                        If Right(tmpRegcode, 2) = VB6.Format(((Val(AddlCnt) * (x + 2) ^ 3) + Val(AddlCnt)) Mod 100, "00") Then
                            ServerCopCount = x
                        End If
                        Exit For
                    End If
                Else
                    ' From x=100 onward a different offset formula applies, and Modulus_Operator
                    ' gives the two trailing digits.
                    expt = (Val(AddlCnt) * (x + 2) ^ 3) + Val(AddlCnt)
                    prising_digit = VB6.Format(Modulus_Operator(expt, 100), "00")
                    If check_condition_cdbl(Val(str_key) + 10816 + (x * 2 - 764), Mid(tmpRegcode, 1, Len(tmpRegcode) - 2), "EQUAL") Then
                        If Right(tmpRegcode, 2) = prising_digit Then
                            ServerCopCount = x
                        End If
                        Exit For
                    End If
                End If
            Next x
        End If

        ' On a match the two trailing digits are dropped and the offset is subtracted. The example
        ' above leaves tmpRegcode as "1000". x still holds the loop value here and decides which
        ' offset formula to undo.
        If ServerCopCount > 0 Then
            tmpRegcode = Mid(tmpRegcode, 1, Len(tmpRegcode) - 2)
            If x < 100 Then
                ' Option Strict Off lets the string take part in arithmetic, and the numeric
                ' result is stored back into the string.
                tmpRegcode = tmpRegcode - ((ServerCopCount + 5) ^ 2)
            Else
                tmpRegcode = tmpRegcode - (10816 + (ServerCopCount * 2 - 764))
            End If

        End If

        Exit Sub
Error_Renamed:
        msglog(Err.Description & Space(10) & "ServerRegcode", False, True)
    End Sub

    ''' <summary>
    ''' Reads a limit from a validation string. A string containing "[" is evaluated as a formula
    ''' from the "[" onward. Otherwise the result is the text from the first digit at position 2 or
    ''' later, so "&lt;=500" gives "500" and a string with no digit gives "".
    ''' </summary>
    Public Function get_maxlimit(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal validation_str As String) As String
        Dim count, temp As Integer
        get_maxlimit = ""
        On Error GoTo ErrHandler
        If InStr(validation_str, "[") > 0 Then
            ' frow is swapped to rowsel around the call, so the formula is evaluated against the
            ' selected row, and then the previous frow is put back.
            temp = frow
            frow = rowsel
            get_maxlimit = get_result_from_formula(msfg, Mid(validation_str, InStr(1, validation_str, "[")))
            frow = temp
        Else
            For count = 2 To Len(validation_str)
                If IsNumeric(Mid(validation_str, count, 1)) Then
                    Return Mid(validation_str, count)
                End If
            Next
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "get_maxlimit", False, True)
    End Function

    ''' <summary>
    ''' Fills an OSVERSIONINFOEX through GetVersionExOS and maps platform, major and minor version,
    ''' and product type to a Windows name. It also stores the name in OS_Version.
    ''' </summary>
    Public Function get_OS_Version(Optional ByRef schema_error As String = "") As String
        Dim uOSPlat As OSVERSIONINFOEX
        get_OS_Version = ""
        On Error GoTo ErrHandler
        Dim s As String
        Dim Success As Integer
        ' The size field has to be set before the call, and the service-pack buffer is pre-filled
        ' with spaces.
        uOSPlat.dwOSVersionInfoSize = 156
        uOSPlat.szCSDVersion = CType(Space(128), Char())
        Success = GetVersionExOS(uOSPlat)
        ' A leading zero character means there is no service-pack text, so the buffer is cleared
        ' and only the name remains.
        If Asc(New String(uOSPlat.szCSDVersion)) = 0 Then uOSPlat.szCSDVersion = CType("", Char())
        Select Case uOSPlat.dwPlatformId
            Case VER_PLATFORM_WIN32_WINDOWS
                Select Case uOSPlat.dwMinorVersion
                    Case 0
                        get_OS_Version = "Windows 95"
                    Case 10
                        get_OS_Version = "Windows 98"
                    Case 90
                        get_OS_Version = "Windows Millennium"
                End Select
            Case VER_PLATFORM_WIN32_NT
                Select Case uOSPlat.dwMajorVersion
                    Case 3
                        get_OS_Version = "Windows NT 3.51"
                    Case 4
                        get_OS_Version = "Windows NT 4.0"
                    Case 5
                        If uOSPlat.dwMinorVersion = 0 Then
                            ' The first 14 characters of the service-pack text are appended,
                            ' trimmed, so an empty buffer adds nothing.
                            s = "Windows 2000 " & RTrim(LTrim(Mid(New String(uOSPlat.szCSDVersion), 1, 14)))
                            get_OS_Version = s
                        ElseIf uOSPlat.dwMinorVersion = 1 Then
                            s = "Windows XP " & RTrim(LTrim(Mid(New String(uOSPlat.szCSDVersion), 1, 14)))
                            get_OS_Version = s
                        ElseIf uOSPlat.dwMinorVersion = 2 And uOSPlat.wProductType = 1 Then
                            s = "Windows XP " & RTrim(LTrim(Mid(New String(uOSPlat.szCSDVersion), 1, 14)))
                            get_OS_Version = s
                        ElseIf uOSPlat.dwMinorVersion = 2 And GetSystemMetrics(SM_SERVERR2) = 0 Then
                            get_OS_Version = "Windows Server 2003 " & RTrim(LTrim(Mid(New String(uOSPlat.szCSDVersion), 1, 14)))
                        ElseIf uOSPlat.dwMinorVersion = 2 And GetSystemMetrics(SM_SERVERR2) <> 0 Then
                            get_OS_Version = "Windows Server 2003 R2 " & RTrim(LTrim(Mid(New String(uOSPlat.szCSDVersion), 1, 14)))
                        End If
                    Case 6
                        If uOSPlat.dwMinorVersion = 1 Then
                            If uOSPlat.wProductType = 1 Then
                                s = "Windows 7 " & RTrim(LTrim(Mid(New String(uOSPlat.szCSDVersion), 1, 14)))
                                get_OS_Version = s
                            Else
                                get_OS_Version = "Windows Server 2008 R2"
                            End If
                        ElseIf uOSPlat.dwMinorVersion = 2 Then
                            If uOSPlat.wProductType = 1 Then
                                s = "Windows 8 " & RTrim(LTrim(Mid(New String(uOSPlat.szCSDVersion), 1, 14)))
                                get_OS_Version = s
                            Else
                                get_OS_Version = "Windows Server 2012"
                            End If
                        ElseIf uOSPlat.dwMinorVersion = 3 Then
                            If uOSPlat.wProductType = 1 Then
                                s = "Windows 8.1 " & RTrim(LTrim(Mid(New String(uOSPlat.szCSDVersion), 1, 14)))
                                get_OS_Version = s
                            Else
                                get_OS_Version = "Windows Server 2012 R2"
                            End If
                        Else
                            ' Any other 6.x minor version is treated as Vista or Server 2008.
                            If uOSPlat.wProductType = 1 Then
                                get_OS_Version = "Windows Vista"
                            Else
                                get_OS_Version = "Windows Server 2008"
                            End If
                        End If
                    Case 10
                        If uOSPlat.dwMinorVersion = 0 Then
                            If uOSPlat.wProductType = 1 Then
                                s = "Windows 10 " & RTrim(LTrim(Mid(New String(uOSPlat.szCSDVersion), 1, 14)))
                                get_OS_Version = s
                            Else
                                get_OS_Version = "Windows Server 2016 Technical Preview"
                            End If
                        End If
                End Select
            ' Only an unknown platform returns "Failed". An unlisted NT major version leaves the
            ' result as "".
            Case Else
                get_OS_Version = "Failed"
        End Select
        OS_Version = get_OS_Version
        Exit Function
ErrHandler:
        ' The error is also appended to the caller's schema_error, wrapped in "$%$" markers.
        schema_error = schema_error & Space(10) & "$%$ Proc: get_OS_Version   Error :" & Err.Description & " $%$"
        msglog(Err.Description & Space(10) & "get_OS_Version", False, True)
    End Function

    ''' <summary>
    ''' Looks up the REF_TABLE setting for a form through details_get_from_table and returns "" when
    ''' the value is blank.
    ''' </summary>
    Public Function get_ref_table_name(Optional ByRef sFormname As String = "") As String
        get_ref_table_name = ""
        On Error GoTo ErrHandler
        Dim table_name As String
        ' An empty form name falls back to frmforms_form_name. Because the parameter is ByRef, the
        ' caller's variable receives that name.
        If sFormname = "" Then
            sFormname = frmforms_form_name
        End If
        table_name = details_get_from_table(sFormname, "REF_TABLE", "")
        If Trim(table_name) <> "" Then
            Return table_name
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "get_ref_table_name", False, True)
    End Function
End Module
