' Gathers GST portal login credentials and starts a browser-based login task. It also keeps a
' per-assessment-year list of PANs in three copies of CAERP_EXT.txt and uses that list to decide
' whether a file may be processed. SetGSTTaskAndShow checks the online-feature block and the
' browser version, pulls credentials through GetGSTLogin_usernameAndPwd, packs them with the
' assessee details into a tagged parameter string, and hands that string to LoginToIT_Chrom.
' GetGSTLogin_usernameAndPwd reads the LoginDetails table in the static database first and falls
' back to the common database; for a password-protected file it reads named values from the main
' grid instead. ValidateLessFileCount keeps the registration-folder, OtherData and Mirror_Files
' copies in step, taking the copy with the most PAN entries when they differ, and then either
' checks a PAN or records it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modFunction4
    ''' <summary>
    ''' Exits silently when online features are blocked for the task or the browser check reports an
    ''' error. A runtime error is logged with the method name and is not raised.
    ''' </summary>
    Public Sub SetGSTTaskAndShow(ByVal task As String, ByVal AssesseName As String, ByVal AssesseGSTIN As String, ByVal loginRequired As Boolean)
        On Error GoTo ErrHandler
        Dim UserNamee As String = ""
        Dim password As String = ""
        Dim params As String = ""
        Dim copyPWto_static_fromCommon As Boolean = False
        Dim userPassEncripted = ""
        Dim passPassEncripted = ""
        Dim task_acc_name As String

        task_acc_name = task
        If modFunction2.BlockOnlineFeatures(task_acc_name) Then Exit Sub
        If loginRequired Then
            ' The ByRef flag returns True only when the password came from the common database
            ' instead of the static one, and it later adds the COPY_PWTOSTATIC tag.
            GetGSTLogin_usernameAndPwd(AssesseGSTIN, UserNamee, password, , , , copyPWto_static_fromCommon)
            ' When passwords may be saved, the GST user id and password held in column 17 of grid
            ' row 1 also go through password_encryption mode 1 and are sent as the file-form
            ' values.
            If avoid_password_save() = False Then
                userPassEncripted = modFunction3.password_encryption(getArgColVal("GST_USERID", frmmain.msfg1.TextMatrix(1, 17)), 1)
                passPassEncripted = modFunction3.password_encryption(getArgColVal("GST_PASS", frmmain.msfg1.TextMatrix(1, 17)), 1)
            End If
        End If

        Dim ChromeInvalidError As Boolean
        ' The third argument is set ByRef. True stops the task before any parameter is built.
        ChromeVersionValid(1, False, ChromeInvalidError)
        If ChromeInvalidError = True Then Exit Sub

        ' Each value is wrapped with its tag by ChromeCmdlineformat and appended in this order.
        ' The username and password are still appended, empty, when no login is required.
        params = params & ChromeCmdlineformat(Trim(AssesseName), "GST_Assesseename")
        params = params & ChromeCmdlineformat(Trim(AssesseGSTIN), "AssesseGSTIN")
        params = params & ChromeCmdlineformat(Trim(UserNamee), "GST_Username")
        params = params & ChromeCmdlineformat(Trim(password), "GST_Password")
        ' Passes the native handle of the txtname(10) textbox on frmmain as a decimal integer.
        params = params & ChromeCmdlineformat(CStr(frmmain.txtname(10).Handle.ToInt32), "SARALTDSTXTHWND")
        params = params & ChromeCmdlineformat(Trim(userPassEncripted), "GST_USERNAME_FILE")
        params = params & ChromeCmdlineformat(Trim(passPassEncripted), "GST_PASSWORD_FILE")

        If copyPWto_static_fromCommon Then
            ' Unlike the other values, this tag pair is appended as a literal and does not go
            ' through ChromeCmdlineformat.
            params = params & "$COPY_PWTOSTATIC%YES$COPY_PWTOSTATIC%"
        End If

        LoginToIT_Chrom(task, params)

        Exit Sub
ErrHandler:
        msglog(Err.Description & VB.Space(10) & "SetGSTTaskAndShow")

    End Sub
    ''' <summary>
    ''' Sets the ByRef outputs only from non-null fields, so a missing row or field leaves the
    ''' caller's incoming values in place. The e-way flag takes priority over the e-invoice flag;
    ''' with neither set, the main GST username and password are read.
    ''' </summary>
    Public Sub GetGSTLogin_usernameAndPwd(ByVal AssesseGSTIN As String,
                                      ByRef AssesseeUserName As String,
                                      ByRef AssesseePasswrd As String,
                                      Optional ByRef AssesseeName As String = "",
                                      Optional ByVal is_e_way_site As Boolean = False,
                                      Optional ByVal is_einvoice_site As Boolean = False,
                                      Optional ByRef copyPWto_static_fromCommon As Boolean = False)

        On Error GoTo ErrHandler

        ' Runs on every call, even when the method then exits because passwords are not saved.
        delete_password_db()
        Dim isEncrypted As Boolean
        Dim rsgstp As ADODB.Recordset

        ' When password saving is avoided, all outputs stay untouched and no recordset is opened.
        If avoid_password_save() Then Exit Sub

        rsgstp = New ADODB.Recordset

        Dim tableCreated As Byte
        ' tableCreated follows the lowest bit of DatabaseType: for example, 3 gives 1 and 2 gives
        ' 0. It is passed to CheckTableExist for the common database.
        If (DatabaseType And 1) = 1 Then
            tableCreated = 1
        Else
            tableCreated = 0
        End If

        If Not is_file_password_protected() Then
            ' Spaces are stripped from the GSTIN. In the query, single quotes are doubled so the
            ' value stays inside the SQL string literal.
            AssesseGSTIN = Replace(AssesseGSTIN, " ", "")
            rsgstp.Open("select * from LoginDetails where GSTIN='" & Replace(AssesseGSTIN, "'", "''") & "'", ConStaticMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)

            If Not rsgstp.EOF Then
                If is_e_way_site = True Then
                    If Not IsDBNull(rsgstp.Fields("eway_username").Value) Then AssesseeUserName = rsgstp.Fields("eway_username").Value
                    ' E-way and e-invoice passwords go through password_encryption mode 1 here.
                    ' The main GST password comes from get_password_from_db.
                    If Not IsDBNull(rsgstp.Fields("eway_password").Value) Then AssesseePasswrd = password_encryption(rsgstp.Fields("eway_password").Value, 1)
                ElseIf is_einvoice_site = True Then
                    If Not IsDBNull(rsgstp.Fields("einvoice_username").Value) Then AssesseeUserName = rsgstp.Fields("einvoice_username").Value
                    If Not IsDBNull(rsgstp.Fields("einvoice_password").Value) Then AssesseePasswrd = password_encryption(rsgstp.Fields("einvoice_password").Value, 1)
                Else
                    If Not IsDBNull(rsgstp.Fields("username").Value) Then AssesseeUserName = rsgstp.Fields("Username").Value
                    ' get_password_from_db also reports through isEncrypted whether the stored
                    ' value was encrypted.
                    AssesseePasswrd = modFunction3.get_password_from_db(rsgstp, AssesseGSTIN, isEncrypted)
                    ' If an encrypted password comes back blank, the same query is reopened and
                    ' read once more. A second blank result is kept.
                    If Trim(AssesseePasswrd) = "" And isEncrypted Then
                        If rsgstp.State = ADODB.ObjectStateEnum.adStateOpen Then rsgstp.Close()
                        rsgstp.Open("select * from LoginDetails where GSTIN='" & Replace(AssesseGSTIN, "'", "''") & "'", ConStaticMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                        If Not rsgstp.EOF Then AssesseePasswrd = modFunction3.get_password_from_db(rsgstp, AssesseGSTIN, isEncrypted)
                    End If
                End If

                ' The assessee name is read whatever the site type.
                If Not IsDBNull(rsgstp.Fields("assessee_name").Value) Then AssesseeName = rsgstp.Fields("Assessee_Name").Value

                If rsgstp.State = ADODB.ObjectStateEnum.adStateOpen Then rsgstp.Close()
            Else
                ' With no row in the static database, the common database is queried, but only
                ' when its LoginDetails table exists.
                If rsgstp.State = ADODB.ObjectStateEnum.adStateOpen Then rsgstp.Close()

                rsgstp = Nothing
                If CheckTableExist(ConCommonMIS, "LoginDetails", tableCreated) Then
                    rsgstp = New ADODB.Recordset
                    rsgstp.Open("select * from LoginDetails where GSTIN='" & Replace(AssesseGSTIN, "'", "''") & "'", ConCommonMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                    If Not rsgstp.EOF Then
                        If is_e_way_site = True Then
                            If Not IsDBNull(rsgstp.Fields("eway_username").Value) Then AssesseeUserName = rsgstp.Fields("eway_username").Value
                            If Not IsDBNull(rsgstp.Fields("eway_password").Value) Then AssesseePasswrd = password_encryption(rsgstp.Fields("eway_password").Value, 1)
                        ElseIf is_einvoice_site = True Then
                            If Not IsDBNull(rsgstp.Fields("einvoice_username").Value) Then AssesseeUserName = rsgstp.Fields("einvoice_username").Value
                            If Not IsDBNull(rsgstp.Fields("einvoice_password").Value) Then AssesseePasswrd = password_encryption(rsgstp.Fields("einvoice_password").Value, 1)
                        Else
                            If Not IsDBNull(rsgstp.Fields("username").Value) Then AssesseeUserName = rsgstp.Fields("Username").Value
                            AssesseePasswrd = modFunction3.get_password_from_db(rsgstp, AssesseGSTIN, isEncrypted)
                            If Trim(AssesseePasswrd) = "" And isEncrypted Then
                                If rsgstp.State = ADODB.ObjectStateEnum.adStateOpen Then rsgstp.Close()
                                rsgstp.Open("select * from LoginDetails where GSTIN='" & Replace(AssesseGSTIN, "'", "''") & "'", ConCommonMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                                If Not rsgstp.EOF Then AssesseePasswrd = modFunction3.get_password_from_db(rsgstp, AssesseGSTIN, isEncrypted)
                            End If
                        End If

                        If Not IsDBNull(rsgstp.Fields("assessee_name").Value) Then AssesseeName = rsgstp.Fields("Assessee_Name").Value

                        ' A password found only in the common database sets
                        ' copyPWto_static_fromCommon, which SetGSTTaskAndShow forwards as the
                        ' COPY_PWTOSTATIC tag. The static database path where the row was missing
                        ' is also logged.
                        If AssesseePasswrd <> "" Then
                            copyPWto_static_fromCommon = True

                            SpecialErrorMsgLog("Gst login details not found in new db but found in old db",
                          "GetGSTLogin_usernameAndPwd",
                          "DB Name = " & Miscdb_Folder_Path & "\StaticMIS.mdb")
                        End If
                    End If
                End If

            End If
            ' Releases the recordset on both the found and not-found paths before the shared
            ' cleanup below.
            close_recordsetcommon(rsgstp)
        Else
            ' For a password-protected file, credentials come from named values in column 17 of
            ' grid row 1, each passed through password_encryption mode 1. AssesseeName is not set
            ' on this path.
            If is_e_way_site = True Then
                AssesseeUserName = password_encryption(getArgColVal("E_WAY_USERID", frmmain.msfg1.TextMatrix(1, 17)), 1)
                AssesseePasswrd = password_encryption(getArgColVal("E_WAY_PASS", frmmain.msfg1.TextMatrix(1, 17)), 1)
            ElseIf is_einvoice_site = True Then
                AssesseeUserName = password_encryption(getArgColVal("E_INVOICE_USERID", frmmain.msfg1.TextMatrix(1, 17)), 1)
                AssesseePasswrd = password_encryption(getArgColVal("E_INVOICE_PASS", frmmain.msfg1.TextMatrix(1, 17)), 1)
            Else
                AssesseeUserName = password_encryption(getArgColVal("GST_USERID", frmmain.msfg1.TextMatrix(1, 17)), 1)
                AssesseePasswrd = password_encryption(getArgColVal("GST_PASS", frmmain.msfg1.TextMatrix(1, 17)), 1)

            End If
        End If

        rsgstp = Nothing
        Exit Sub
ErrHandler:
        ' On any error the failure is logged and the recordset is closed. The outputs keep
        ' whatever was assigned before the error.
        msglog(Err.Description & VB.Space(10) & "GetGSTLogin_usernameAndPwd")
        close_recordsetcommon(rsgstp)

    End Sub
    ''' <summary>
    ''' Without ForUpdate, returns True when PAN is already listed for AssYear or the list has fewer
    ''' than allowedfilecount entries. With ForUpdate, it appends PAN to the list and returns False,
    ''' because the result is never assigned on that path. An error is logged and returns any value
    ''' set before it.
    ''' </summary>
    Function ValidateLessFileCount(ByVal PAN As String, Optional ByVal ForUpdate As Boolean = False, Optional ByVal allowedfilecount As Integer = 0) As Boolean
        On Error GoTo Err_Renamed

        Dim fs As New Scripting.FileSystemObject
        Dim lenPAN1, lenPAN2 As Integer, FileSource As String
        Dim CurrentYearAllPan As String = ""
        Dim temppanpath As String
        Dim temppanpath_backup As String
        Dim CurrentYearAllPan_regfile As String = ""
        Dim CurrentYearAllPan_backup As String = ""
        Dim CurrentYearAllPan_temp As String = ""
        Dim objMD5 As New MD5Hash
        ' Holds the fields that FileReadWrite reads or writes: index 0 is the assessment year and
        ' index 1 is the semicolon-terminated PAN list.
        Dim myreadstring() As String = New String(25) {}
        Dim exe_regFolder As String
        Dim DLLRegFilePath As String

        DLLRegFilePath = CommonObj.get_regFilePath_fromDll
        ' Drops the file name from the registration file path, so C:\App\reg.dat gives C:\App.
        exe_regFolder = Mid(DLLRegFilePath, 1, InStrRev(DLLRegFilePath, "\", Len(DLLRegFilePath)) - 1)
        temppanpath = data_folder_path & "\OtherData"
        temppanpath_backup = curdir1 & "\Mirror_Files"
        If Not ForUpdate Then
            ' A missing registration copy is restored from OtherData, or failing that from
            ' Mirror_Files. If no copy exists anywhere, the check passes with True.
            If Not fs.FileExists(exe_regFolder & "\CAERP_EXT.txt") Then
                If fs.FileExists(temppanpath & "\CAERP_EXT.txt") = True Then
                    fs.CopyFile(temppanpath & "\CAERP_EXT.txt", exe_regFolder & "\CAERP_EXT.txt", True)
                    If Not fs.FileExists(temppanpath_backup & "\CAERP_EXT.txt") Then
                        fs.CopyFile(exe_regFolder & "\CAERP_EXT.txt", temppanpath_backup & "\CAERP_EXT.txt", True)
                    End If
                Else
                    If fs.FileExists(temppanpath_backup & "\CAERP_EXT.txt") = True Then
                        fs.CopyFile(temppanpath_backup & "\CAERP_EXT.txt", exe_regFolder & "\CAERP_EXT.txt", True)
                        fs.CopyFile(temppanpath_backup & "\CAERP_EXT.txt", temppanpath & "\CAERP_EXT.txt", True)
                    Else
                        ValidateLessFileCount = True
                        Exit Function
                    End If
                End If
            Else
                ' With the registration copy present, a missing OtherData copy is filled from
                ' Mirror_Files if it is there, else from the registration copy. A missing
                ' Mirror_Files copy is filled from the registration copy.
                If Not fs.FileExists(temppanpath & "\CAERP_EXT.txt") = True Then
                    If fs.FileExists(temppanpath_backup & "\CAERP_EXT.txt") = True Then
                        fs.CopyFile(temppanpath_backup & "\CAERP_EXT.txt", temppanpath & "\CAERP_EXT.txt", True)
                    Else
                        fs.CopyFile(exe_regFolder & "\CAERP_EXT.txt", temppanpath & "\CAERP_EXT.txt", True)
                        fs.CopyFile(exe_regFolder & "\CAERP_EXT.txt", temppanpath_backup & "\CAERP_EXT.txt", True)
                    End If
                Else
                    If Not fs.FileExists(temppanpath_backup & "\CAERP_EXT.txt") = True Then
                        fs.CopyFile(exe_regFolder & "\CAERP_EXT.txt", temppanpath_backup & "\CAERP_EXT.txt", True)
                    End If
                End If
            End If

            ' When GetCRC gives the same value for all three copies, the registration copy is read
            ' directly and the method returns without copying anything.
            If objMD5.GetCRC(exe_regFolder & "\CAERP_EXT.txt") = objMD5.GetCRC(temppanpath & "\CAERP_EXT.txt") And objMD5.GetCRC(temppanpath_backup & "\CAERP_EXT.txt") = objMD5.GetCRC(temppanpath & "\CAERP_EXT.txt") Then
                FileReadWrite(exe_regFolder & "\CAERP_EXT.txt", True, 25, AssYear, "R", myreadstring, "", Nothing, 0, "", False, False, "ValidateLessFileCount")
                ' The list is used only when the stored year equals AssYear, so a file for another
                ' year counts as empty.
                If myreadstring(0) = AssYear Then
                    CurrentYearAllPan = myreadstring(1)
                End If

                ' InStr runs a case-insensitive substring test over the whole list.
                If InStr(1, CurrentYearAllPan, PAN, CompareMethod.Text) > 0 Then
                    ValidateLessFileCount = True
                ElseIf allowedfilecount > (Len(CurrentYearAllPan) - Len(Replace(CurrentYearAllPan, ";", ""))) Then
                    ValidateLessFileCount = True
                Else
                    ValidateLessFileCount = False
                End If
                fs = Nothing
                Exit Function
            End If

            ' The copies differ, so each copy's entry count is read, and the one with the most
            ' entries becomes the source.
            Dim mylenofallpanincurrentyearInRegfile As Integer

            FileReadWrite(exe_regFolder & "\CAERP_EXT.txt", True, 25, AssYear, "R", myreadstring, "", Nothing, 0, "", False, False, "ValidateLessFileCount1")
            If myreadstring(0) = AssYear Then
                CurrentYearAllPan_regfile = myreadstring(1)
            End If
            mylenofallpanincurrentyearInRegfile = Len(CurrentYearAllPan_regfile) - Len(Replace(CurrentYearAllPan_regfile, ";", ""))

            FileReadWrite(temppanpath_backup & "\CAERP_EXT.txt", True, 25, AssYear, "R", myreadstring, "", Nothing, 0, "", False, False, "ValidateLessFileCount2")
            If myreadstring(0) = AssYear Then
                CurrentYearAllPan_backup = myreadstring(1)
            End If

            lenPAN1 = Len(CurrentYearAllPan_backup) - Len(Replace(CurrentYearAllPan_backup, ";", ""))

            FileReadWrite(temppanpath & "\CAERP_EXT.txt", True, 25, AssYear, "R", myreadstring, "", Nothing, 0, "", False, False, "ValidateLessFileCount3")
            If myreadstring(0) = AssYear Then
                CurrentYearAllPan_temp = myreadstring(1)
            End If

            lenPAN2 = Len(CurrentYearAllPan_temp) - Len(Replace(CurrentYearAllPan_temp, ";", ""))

            ' Picks the largest count, with ties going to OtherData and then Mirror_Files. For
            ' counts reg 5, backup 3, temp 4, the registration copy wins; for reg 2, backup 3,
            ' temp 3, OtherData wins.
            If mylenofallpanincurrentyearInRegfile <= lenPAN1 Then
                If lenPAN1 <= lenPAN2 Then
                    FileSource = temppanpath & "\CAERP_EXT.txt"
                    CurrentYearAllPan = CurrentYearAllPan_temp
                Else
                    FileSource = temppanpath_backup & "\CAERP_EXT.txt"
                    CurrentYearAllPan = CurrentYearAllPan_backup
                End If
            Else
                If mylenofallpanincurrentyearInRegfile <= lenPAN2 Then
                    FileSource = temppanpath & "\CAERP_EXT.txt"
                    CurrentYearAllPan = CurrentYearAllPan_temp
                Else
                    FileSource = exe_regFolder & "\CAERP_EXT.txt"
                    CurrentYearAllPan = CurrentYearAllPan_regfile
                End If
            End If

            ' Applies the same listed-or-under-limit test as the matching-CRC path, here to the
            ' chosen list.
            If InStr(1, CurrentYearAllPan, PAN, CompareMethod.Text) > 0 Then
                ValidateLessFileCount = True
            ElseIf allowedfilecount > (Len(CurrentYearAllPan) - Len(Replace(CurrentYearAllPan, ";", ""))) Then
                ValidateLessFileCount = True
            Else
                ValidateLessFileCount = False
            End If

            ' The chosen copy overwrites the other two, so all three match on the next call.
            ' Comparing paths in upper case stops a file from being copied onto itself.
            If UCase(FileSource) <> UCase(exe_regFolder & "\CAERP_EXT.txt") Then
                fs.CopyFile(FileSource, exe_regFolder & "\CAERP_EXT.txt", True)
            End If
            If UCase(FileSource) <> UCase(temppanpath_backup & "\CAERP_EXT.txt") Then
                fs.CopyFile(FileSource, temppanpath_backup & "\CAERP_EXT.txt", True)
            End If
            If UCase(FileSource) <> UCase(temppanpath & "\CAERP_EXT.txt") Then
                fs.CopyFile(FileSource, temppanpath & "\CAERP_EXT.txt", True)
            End If
        ElseIf ForUpdate Then
            ' Reads only the registration copy. If it is missing or holds another year, the list
            ' starts empty and the written file holds just this PAN.
            If fs.FileExists(exe_regFolder & "\CAERP_EXT.txt") Then
                FileReadWrite(exe_regFolder & "\CAERP_EXT.txt", True, 25, AssYear, "R", myreadstring, "", Nothing, 0, "", False, False, "ValidateLessFileCount4")
                If myreadstring(0) = AssYear Then
                    CurrentYearAllPan = myreadstring(1)
                End If
            End If
            ' A PAN already listed leaves every file untouched. Otherwise PAN and a trailing
            ' semicolon are appended, written to the registration copy, and mirrored to both other
            ' folders.
            If InStr(1, CurrentYearAllPan, PAN, CompareMethod.Text) = 0 Then
                myreadstring(0) = AssYear
                myreadstring(1) = CurrentYearAllPan & PAN & ";"
                FileReadWrite(exe_regFolder & "\CAERP_EXT.txt", True, 25, AssYear, "W", myreadstring, "", Nothing, 0, "", False, False, "ValidateLessFileCount5")

                fs.CopyFile(exe_regFolder & "\CAERP_EXT.txt", temppanpath_backup & "\CAERP_EXT.txt", True)
                fs.CopyFile(exe_regFolder & "\CAERP_EXT.txt", temppanpath & "\CAERP_EXT.txt", True)
            End If
        End If
        fs = Nothing

        Exit Function
Err_Renamed:
        ' Errors here, including failed copies, are only logged, so copies left out of step are
        ' reconciled on the next non-update call.
        msglog(Err.Description & VB.Space(10) & "ValidateLessFileCount")

    End Function


End Module
