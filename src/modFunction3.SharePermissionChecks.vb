' Provides checks and helpers used when the program's folder is shared or opened for a new file:
' it tests whether a local folder already lies under a Windows share, whether a folder grants
' Everyone full access, and whether the process token holds the built-in Administrators group. It
' also builds a desktop-style shortcut to the launcher, reads a cached browser version from a text
' file, and switches menus by assessment year. Every routine logs failures through msglog with its
' own name appended, then returns its default value. Most results are False, Nothing or "0".
Imports System.Runtime.InteropServices
Partial Module modFunction3



    Public Function ispathalreadyshared(ByVal FolderPath As String) As Boolean
        On Error GoTo errHandler
        Dim objServer As Object
        Dim objshares As Object
        Dim objshare As Object
        Dim tmppath, mymessage As String

        ' UNC paths are already network locations, so they count as shared without querying WMI.
        If Mid(FolderPath, 1, 2) = "\\" Then
            ispathalreadyshared = True
            Exit Function
        End If

        ' Adding the trailing backslash makes the substring test below match whole folder names.
        ' Share "C:\Data\" then matches "C:\Data\Sub\" but not "C:\DataOld\". An empty path makes
        ' Mid raise an error, so it reaches errHandler and returns False.
        If Mid(FolderPath, Len(FolderPath)) <> "\" Then FolderPath = FolderPath & "\"

        objServer = GetObject("winmgmts:")
        ' Lists every share on the local machine through WMI.
        objshares = objServer.ExecQuery("select * from Win32_Share")
        For Each objshare In objshares
            If Trim(objshare.path) <> "" Then
                tmppath = objshare.path
                If Mid(tmppath, Len(tmppath)) <> "\" Then tmppath = tmppath & "\"

                ' The match is case-insensitive, and it is true when the share path appears inside
                ' FolderPath. So a folder nested below a shared folder also counts as shared.
                ' Shares whose caption is "DEFAULT SHARE" are ignored.
                If InStr(1, FolderPath, tmppath, CompareMethod.Text) > 0 And UCase(objshare.caption) <> "DEFAULT SHARE" Then
                    ispathalreadyshared = True
                    Exit For
                End If
            End If
        Next

        objshares = Nothing
        objshare = Nothing

        Exit Function
errHandler:
        mymessage = Err.Description & Space(10) & "ispathalreadyshared"
        msglog(mymessage, False, True)
    End Function

    Public Function CheckFolderPermission(ByVal FolderPath As String) As Boolean
        On Error GoTo errHandler

        Dim mypermission As String
        Dim FSObj As New Scripting.FileSystemObject
        Dim command As String
        Dim mydrive As String
        ' The result is True when the folder is considered writable by everyone. For local paths
        ' this is decided from the ACL, and for network paths from read_only_check.
        If CurPathIsNetwork(FolderPath) = False Then
            mydrive = FSObj.GetDriveName(FolderPath)
            mypermission = UCase(Trim(FSObj.GetDrive(mydrive).FileSystem))
            ' Drives that are not NTFS carry no ACLs to check, so they pass.
            If mypermission <> "NTFS" Then
                CheckFolderPermission = True
                FSObj = Nothing
                Exit Function
            End If

            ' Quotes are stripped from the path before it is wrapped in quotes. The CACLS output
            ' is then filtered by find twice, keeping only lines that contain ")f" and "everyone".
            ' Only an Everyone entry with full-control access survives both filters.
            command = "CACLS """ & Replace(FolderPath, """", "") & """ | find /i "")f"" | find /i ""everyone"""
            mypermission = RunBatFile(command, False, False)
            ' The function stays False unless the filtered output still contains "Everyone:".
            If InStr(1, Trim(mypermission), "Everyone:", CompareMethod.Text) > 0 Then CheckFolderPermission = True
        Else
            If read_only_check(FolderPath) = False Then CheckFolderPermission = True
        End If
        FSObj = Nothing
        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "CheckFolderPermission", False, True)
    End Function

    ''' <summary>
    ''' Indicates whether the current user is a member of the Administrators group.
    ''' </summary>
    Public Function IsAdministrator() As Boolean


        Try
            Dim hProcess As IntPtr = NativeMethods.GetCurrentProcess()
            If hProcess <> IntPtr.Zero Then
                Dim tok As SafeTokenHandle = Nothing
                Try
                    ' If the token cannot be opened, nothing throws and the function returns
                    ' False.
                    If NativeMethods.OpenProcessToken(hProcess, TOKEN_READ, tok) Then
                        Dim tokenInfoSize As Int32 = 0
                        Dim ptrTokenInformation As IntPtr = IntPtr.Zero
                        ' The first call passes a zero-length buffer only to learn the required
                        ' size. Failure with ERROR_INSUFFICIENT_BUFFER is the expected outcome;
                        ' any other error is thrown.
                        Dim result = NativeMethods.GetTokenInformation(tok, TOKEN_INFORMATION_CLASS.TokenGroups, ptrTokenInformation, 0, tokenInfoSize)
                        Dim dwErrorCode As Integer = Marshal.GetLastWin32Error

                        If Not (result) AndAlso (dwErrorCode = ERROR_INSUFFICIENT_BUFFER) Then

                            Try
                                ptrTokenInformation = Marshal.AllocHGlobal(tokenInfoSize)

                                result = NativeMethods.GetTokenInformation(tok, TOKEN_INFORMATION_CLASS.TokenGroups, ptrTokenInformation, tokenInfoSize, tokenInfoSize)

                                If Not (result) Then
                                    Throw New ComponentModel.Win32Exception
                                End If

                                ' TOKEN_GROUPS starts with an Int32 group count. The
                                ' SID_AND_ATTRIBUTES array follows at offset IntPtr.Size, which is
                                ' 4 on 32-bit and 8 on 64-bit because of pointer alignment.
                                Dim groupCount As Int32 = Marshal.ReadInt32(ptrTokenInformation)
                                Dim identifierAuthority As New SID_IDENTIFIER_AUTHORITY
                                identifierAuthority.Value = {0, 0, 0, 0, 0, 5}
                                Dim administratorsGroup As SafeSidHandle = Nothing
                                Try

                                    ' Builds the built-in Administrators SID from two
                                    ' sub-authorities, so its account name can be compared with
                                    ' each token group.
                                    result = NativeMethods.AllocateAndInitializeSid(identifierAuthority, 2, SECURITY_BUILTIN_DOMAIN_RID, DOMAIN_ALIAS_RID_ADMINS, 0, 0, 0, 0, 0, 0, administratorsGroup)

                                    If Not (result) Then
                                        Throw New ComponentModel.Win32Exception
                                    End If

                                    Dim administratorGroupName As String() = GetNameAndDomainName(administratorsGroup.DangerousGetHandle)
                                    Dim administratorsGroupName = administratorGroupName(0)
                                    Dim administratorsDomainName = administratorGroupName(1)
                                    Dim sid As IntPtr
                                    Dim PtrSAA = IntPtr.Size
                                    Dim saaSize As Int32 = Marshal.SizeOf(GetType(SID_AND_ATTRIBUTES))

                                    For i As Int32 = 0 To groupCount - 1
                                        ' Each SID_AND_ATTRIBUTES entry begins with the SID
                                        ' pointer. Reading at PtrSAA and then advancing by the
                                        ' structure size walks the array entry by entry.
                                        sid = Marshal.ReadIntPtr(ptrTokenInformation, PtrSAA)
                                        Dim sidGroupName As String()

                                        PtrSAA += saaSize
                                        sidGroupName = GetNameAndDomainName(sid)
                                        ' Groups are compared by account name and domain rather
                                        ' than by SID bytes.
                                        If sidGroupName(0) = administratorsGroupName AndAlso sidGroupName(1) = administratorsDomainName Then
                                            Return True
                                        End If

                                    Next i

                                Finally
                                    ' The inner Finally blocks release the SID, then the buffer,
                                    ' then the token, in reverse order of acquisition. They run
                                    ' both on the early Return True and on a thrown exception.
                                    If administratorsGroup IsNot Nothing AndAlso Not administratorsGroup.IsInvalid AndAlso Not administratorsGroup.IsClosed Then
                                        administratorsGroup.Dispose()
                                    End If
                                End Try
                            Finally
                                If ptrTokenInformation <> IntPtr.Zero Then
                                    Marshal.FreeHGlobal(ptrTokenInformation)
                                End If
                            End Try
                        Else
                            Throw New ComponentModel.Win32Exception(dwErrorCode)
                        End If
                    End If
                Finally
                    If tok IsNot Nothing AndAlso Not tok.IsClosed AndAlso Not tok.IsInvalid Then
                        tok.Dispose()
                    End If
                End Try
            Else
                Throw New ComponentModel.Win32Exception
            End If
        Catch ex As Exception

            ' Any thrown Win32Exception ends here. It is logged, and the function returns False.
            msglog(Err.Description & Space(10) & "IsAdministrator", False, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns a two-element array, with the account name at index 0 and the domain at index 1.
    ''' </summary>
    Public Function GetNameAndDomainName(ByVal pSid As IntPtr) As String()
        Dim cchName = 0
        Dim dwError As Int32
        Dim peUse As SID_NAME_USE
        Dim cchReferencedDomainName = 0

        ' The first call passes no buffers, so a successful lookup is unexpected. It only fills
        ' cchName and cchReferencedDomainName with the sizes the second call needs.
        Dim result As Boolean = NativeMethods.LookupAccountSid(Nothing, pSid, Nothing, cchName, Nothing, cchReferencedDomainName, peUse)
        dwError = Marshal.GetLastWin32Error

        If Not (result) Then

            Select Case dwError
                Case ERROR_INSUFFICIENT_BUFFER

                    Dim name As New Text.StringBuilder(cchName)
                    Dim referencedDomainName As New Text.StringBuilder(cchReferencedDomainName)

                    result = NativeMethods.LookupAccountSid(Nothing, pSid, name, cchName, referencedDomainName, cchReferencedDomainName, peUse)

                    If Not (result) Then
                        Throw New ComponentModel.Win32Exception
                    End If

                    Return New String() {name.ToString, referencedDomainName.ToString}
                ' An unmapped SID returns a placeholder pair instead of throwing. This lets
                ' IsAdministrator's loop move past groups that have no account name.
                Case 1332 ' ERROR_NONE_MAPPED
                    Return New String() {"ERROR_NONE_MAPPED", "ERROR_NONE_MAPPED"}

                Case Else
                    Throw New ComponentModel.Win32Exception(dwError)
            End Select
        Else
            Throw New ComponentModel.Win32Exception
        End If
    End Function
    Public Function CreateShortCutforsharing() As String
        On Error GoTo errHandler
        Dim FSObj As New Scripting.FileSystemObject
        Dim Arguments, shortCutPath, windowshort As String
        Dim descriptionStr, iconPath As String
        Dim obj, winscripthost As Object
        ' GST_Software equal to 1 selects the GST launch arguments and icon. Any other value
        ' selects the other set.
        If GST_Software = 1 Then
            Arguments = "FROMGSTOPEN*##Type$GST|"
            descriptionStr = "Welrezo Network GST (" & pcname() & ")"
            iconPath = curdir1 & "\Icons\GSTMain.ico"
        Else
            descriptionStr = "Welrezo Network CA ERP (" & pcname() & ")"
            Arguments = "FROMSARALOPEN*#"
            iconPath = curdir1 & "\Icons\ico7ico.ico"
        End If
        winscripthost = CreateObject("WScript.Shell", "")

        ' The file name is the description text, so the returned string also names the .lnk file.
        shortCutPath = FSObj.BuildPath(fGetSpecialFolder(0, frmmain), "\" & descriptionStr & ".lnk")

        ' An existing shortcut is deleted first, so the one saved below is always rebuilt with
        ' current values.
        If FSObj.FileExists(shortCutPath) Then
            DeleteFileNew(shortCutPath, "CreateShortCutforsharing", "")
        End If
        obj = winscripthost.CreateShortCut(shortCutPath)


        ' The target, description and working directory all use the path GetNetworkPath returns
        ' for curdir1, not curdir1 itself.
        obj.TargetPath = GetNetworkPath(curdir1) & "\Welrezo_Launcher.exe"
        If iconPath <> "" Then
            ' The icon is set only when the icon file exists. Otherwise the shortcut keeps the
            ' target's default icon.
            If FSObj.FileExists(iconPath) Then
                obj.IconLocation = iconPath
            End If
        End If
        obj.Description = GetNetworkPath(curdir1) & "\Welrezo_Launcher.exe"
        obj.Arguments = Arguments
        obj.WorkingDirectory = GetNetworkPath(curdir1)
        obj.save()
        CreateShortCutforsharing = descriptionStr

        Exit Function
errHandler:
        windowshort = Err.Description & Space(10) & "CreateShortCutforsharing"
        msglog(windowshort, False, True)
    End Function

  
    Function get_ieversion_fromtxt(ByVal openedtime As String) As String
        On Error GoTo err1
        Dim filepath As String
        Dim fnum As Integer
        Dim FSobj As New Scripting.FileSystemObject
        Dim CIArr(10) As String
        Dim temp As String
        Dim ieversion, dateTimestr As String
        fnum = 0
        ieversion = ""
        dateTimestr = ""
        FSobj = New Scripting.FileSystemObject

        ' Assigning 0 to a String result yields "0", which callers receive whenever no fresher
        ' version is found.
        get_ieversion_fromtxt = 0
        filepath = CurUserAPPpath & "\Ie_version.txt"
        If FSobj.FileExists(filepath) Then
            fnum = FreeFile()
            FileOpen(fnum, CurUserAPPpath & "\Ie_version.txt", OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            If (Not EOF(fnum)) Then
                ' The binary read fills the 11-element array. Only element 0 is used, parsed with
                ' getArgColVal for the Ieversion and Datetime keys.
                FileGet(fnum, CIArr)
            End If
            FileClose(fnum)
            ' Resetting fnum lets err1 tell whether the file is still open.
            fnum = 0
            If Trim(CIArr(0)) <> "" Then
                ieversion = Trim(getArgColVal("Ieversion", CIArr(0)))
                dateTimestr = Trim(getArgColVal("Datetime", CIArr(0)))

            End If
            If Trim(openedtime) <> "" Then
                If Trim(dateTimestr) <> "" Then
                    ' Both times are reformatted to whole seconds before comparing. The version is
                    ' returned only when the file's Datetime is later than openedtime. For
                    ' example, opened 10:00:00 and written 10:00:05 gives 5 > 0, so the version is
                    ' returned. Equal or earlier times leave "0".
                    If DateDiff(DateInterval.Second, CDate(Format(CDate(openedtime), "dd-MMM-yyyy hh:mm:ss tt")), CDate(Format(CDate(dateTimestr), "dd-MMM-yyyy hh:mm:ss tt"))) > 0 Then
                        get_ieversion_fromtxt = ieversion
                    End If
                End If
            End If

        End If

        FSobj = Nothing
        Exit Function
err1:
        FSobj = Nothing
        get_ieversion_fromtxt = 0
        temp = Err.Description & Space(10) & "get_ieversion_fromtxt"
        msglog(temp, False, True)
        If fnum <> 0 Then
            FileClose(fnum)
        End If
    End Function
  

    Public Function showF6windowFornewfile() As Boolean
        On Error GoTo ErrHnd
        Dim statusFromtable As String = ""
        Dim ColInfo As New Collection
        showF6windowFornewfile = False

        ' The dialog is only offered when GST_Software is 0. Otherwise the function returns False.
        If GST_Software = 0 Then
            Dim str As String
            str = ""
            ColInfo = New Collection
            GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "ShowStatus", str, "", Nothing)
            GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "DefaultStatus", statusFromtable, "", ColInfo)


            If statusFromtable <> "" Then
                ' A leading "?" on the stored default status is dropped. The value is taken from
                ' ColInfo(1) rather than from statusFromtable.
                If Mid(ColInfo(1), 1, 1) = "?" Then
                    statusFromtable = Mid(ColInfo(1), 2)
                End If
            End If
            ' The function returns True exactly when ShowStatus is "1" and the dialog is shown.
            If str = "1" Then
                showF6windowFornewfile = True
                ' The Tag tells the dialog it was opened for a new file. ErrHnd clears it so a
                ' failure does not leave that mode set.
                frmassessmentyearchange.Tag = "FORNEWFILE"
                If UCase(Trim(frmassessmentyearchange.cmbStatus.Text)) <> UCase(Trim(statusFromtable)) Then
                    Dim cur As Integer
                    ' The default status is applied only if it matches a combo entry
                    ' case-insensitively. An unknown status leaves the current selection.
                    For cur = 0 To frmassessmentyearchange.cmbStatus.Items.Count - 1
                        If UCase(Trim(frmassessmentyearchange.cmbStatus.Items(cur))) = UCase(Trim(statusFromtable)) Then
                            frmassessmentyearchange.cmbStatus.Text = statusFromtable
                            Exit For
                        End If
                    Next
                End If
                frmassessmentyearchange.ShowDialog()
                If IsFormLoaded("frmassessmentyearchange", "") = False Then
                    frmassessmentyearchange.Dispose()
                End If

                ' When previous-year permanent info was loaded, the form is pushed into msfg1 and
                ' the permanent info view is opened.
                If PrevYear_PermInfo_Loaded = 1 Then
                    formtogrid(frmmain, frmmain.msfg1, -1, -1)
                    frmmain.mnusubviews_Click_event("PERMANENT INFO")
                End If
            End If

        End If
        Exit Function
ErrHnd:
        frmassessmentyearchange.Tag = ""
        msglog(Err.Description & Space(10) & "showF6windowFornewfile", False, True)
        Exit Function
    End Function
    Public Sub Enable_permanentInfo()
        On Error GoTo ErrHnd
        Dim str_ayyr, str_ayyr_From, str_ayyr_to As String
        Dim result As Integer
        If GST_Software = 1 Then
            result = Val(Mid("2024-2025", 1, 4))
            str_ayyr_to = "2024-2025"
        Else
            result = Val(Mid("2024-2025", 1, 4))
            str_ayyr_to = "2024-2025"
        End If
        ' Worked example: result is 2024, so str_ayyr_From is "2023-2024". After the decrement,
        ' str_ayyr is "2022-2023". Together with str_ayyr_to, three consecutive years are
        ' accepted.
        str_ayyr_From = (result - 1) & "-" & result
        result = result - 1
        str_ayyr = (result - 1) & "-" & result
        ' Only these three years enable the permanent info menu. The bill and contact menus are
        ' also enabled, but only when GST_Software is 0. Any other AssYear disables or hides the
        ' same items.
        If AssYear = str_ayyr_to Or AssYear = str_ayyr_From Or AssYear = str_ayyr Then
            If GST_Software = 0 Then
                frmmain.mnumiscsub(menu_index(frmmain.mnumiscsub, "CREATEBILLS")).Enabled = True
                MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "BILL DETAILS")).Enabled = True
                MDIItax.mnuOnlineArray_Others(menu_index(MDIItax.mnuOnlineArray_Others, "SEC_CONTACT")).Visible = True
            End If
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "PERMANENT INFO")).Enabled = True
        Else
            If GST_Software = 0 Then
                MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "BILL DETAILS")).Enabled = False
                frmmain.mnumiscsub(menu_index(frmmain.mnumiscsub, "CREATEBILLS")).Enabled = False
                MDIItax.mnuOnlineArray_Others(menu_index(MDIItax.mnuOnlineArray_Others, "SEC_CONTACT")).Visible = False
            End If
            MDIItax.mnusubviews(menu_index(MDIItax.mnusubviews, "PERMANENT INFO")).Enabled = False
        End If

        Exit Sub
ErrHnd:
        msglog(Err.Description & Space(10) & "Enable_permanentInfo", False, True)
    End Sub

End Module
