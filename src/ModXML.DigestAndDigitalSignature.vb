' Runs browser-hosted pages and signer processes through temporary files and collects what they
' produce. generate_digest3 fills the Digest.htm template with a file's text, a key and an
' iteration count, runs it through modFunction4.LoginToIT_Chrom, and writes the result read back
' from Htmlcontent.log into the file's digest field. decrypt_ais_json follows the same template,
' launch, wait and read-back path with a JSON file and password, then hands the output to
' Ais_proc. Both procedures share Htmlcontent.log in Miscdb_Folder_Path and delete it before
' launching, so a result left by an earlier run is never read. DSfile_exists and IS_DS_FileCreated
' look for "<panstr>_*.signature" files, and get_CA_pan_name reads one stored login record.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.FileIO
Imports System.Xml
Imports System.Threading

Partial Module ModXML

    ''' <summary>
    ''' Returns the 44-character value produced by the page, or "" when no such value comes back or
    ''' an error occurs. json = 0 targets an XML digest element; any other value targets a JSON
    ''' "Digest" property.
    ''' </summary>
    Function generate_digest3(ByVal File_Path As String, ByVal Secret_Key As String, ByVal iterations As Integer, Optional ByRef json As Byte = 0) As String
        generate_digest3 = ""
        On Error GoTo ErrHand
        modTB.SpecialErrorMsgLog("generate_digest3 proc called for file " & File_Path, "generate_digest3", "File_Path=" & File_Path & ",json=" & json)
        Dim file_num As Integer
        Dim contents As String
        Dim FilecopyPath, Digest_file_copyPath, msg As String
        Dim fs1 As Scripting.FileSystemObject
        fs1 = New Scripting.FileSystemObject
        FilecopyPath = fs1.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path
        ' DateAndTime.Timer (seconds since midnight, with fractions) makes the temporary copy's
        ' name differ between calls.
        FilecopyPath = FilecopyPath & "\Digest" & DateAndTime.Timer & ".htm"
        If fs1.FileExists(FilecopyPath) Then ModFilter.DeleteFileNew((FilecopyPath), "generate_digest3")


        fs1.CopyFile(curdir1 & "\miscdb\Digest.htm", FilecopyPath, -1)

        file_num = FreeFile()
        FileOpen(file_num, FilecopyPath, OpenMode.Input, , OpenShare.Shared)
        contents = InputString(file_num, FileLen(FilecopyPath))
        FileClose(file_num)
        file_num = 0
        file_num = FreeFile()
        FileOpen(file_num, File_Path, OpenMode.Input, , OpenShare.Shared)
        Digest_file_copyPath = InputString(file_num, FileLen(File_Path))
        ' Line breaks are removed so the file's text can be placed into the template as a single
        ' line.
        Digest_file_copyPath = Replace(Digest_file_copyPath, vbCr, "")
        Digest_file_copyPath = Replace(Digest_file_copyPath, vbLf, "")
        FileClose(file_num)
        file_num = 0

        ' From ay_First_part 2018 on, XML uses <Digest> unless the file declares the ITRForm
        ' namespace, in which case it uses <ITRForm:Digest>. JSON uses "Digest":". Before 2018 the
        ' marker is always <ITRForm:Digest>.
        If ay_First_part >= 2018 Then
            If json = 0 Then
                msg = "<Digest>"
                If InStr(1, Digest_file_copyPath, "xmlns:ITRForm=", CompareMethod.Text) > 0 Then msg = "<ITRForm:Digest>"
            Else
                msg = """Digest"":"""
            End If
        Else
            msg = "<ITRForm:Digest>"
        End If


        ' Backslashes and double quotes are escaped before substitution, so the file text can sit
        ' inside a quoted string in the template without ending it early.
        contents = Replace(contents, "~1~", Replace(Replace(Digest_file_copyPath, "\", "\\"), """", "\"""))
        contents = Replace(contents, "~2~", Secret_Key)
        ' With Option Strict Off, the integer iterations is converted to text implicitly here.
        contents = Replace(contents, "~3~", iterations)

        file_num = FreeFile()

        FileOpen(file_num, FilecopyPath, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)

        PrintLine(file_num, contents)
        FileClose(file_num)
        file_num = 0
        Dim outfile, html_content, html_filepath_str As String

        outfile = Miscdb_Folder_Path & "\Htmlcontent.log"
        ' Deleting the old result first means the read-back at the next step only sees output from
        ' this launch.
        If fs1.FileExists(outfile) Then ModFilter.DeleteFileNew((outfile), "decrypt_ais_json")


        modFunction4.LoginToIT_Chrom("GETURLCONTENT", "$FILEPATH%" & outfile & "$FILEPATH%$HTMPATH%" & FilecopyPath & "$HTMPATH%" & _
        "$HIDEAUTOMATION%YES$HIDEAUTOMATION%" & "$GETCONTENT_INFORMAT%YES" & "$GETCONTENT_INFORMAT%")

        ' Polls the launched process every 100 ms and blocks until it exits. The page's result is
        ' only read after that point.
        If ChromeBrowserExe_ProcesseID <> 0 Then
            Dim handleP As Integer
            handleP = OpenProcess(SYNCHRONIZE, -1&, ChromeBrowserExe_ProcesseID)

            Dim Wait_result As Integer
            Wait_result = WaitForSingleObject(handleP, 100)
            While Wait_result = WAIT_TIMEOUT
                Wait_result = WaitForSingleObject(handleP, 100)

            End While
            CloseHandle(handleP)
        End If


        If fs1.FileExists(outfile) Then
            file_num = FreeFile()
            FileOpen(file_num, outfile, OpenMode.Input, , OpenShare.Shared)
            html_filepath_str = InputString(file_num, FileLen(outfile))
            FileClose(file_num)
            file_num = 0
            If Trim(html_filepath_str) <> "" Then
                ' getSpaceColSpecialStringValues pulls the GET_URL_CONTENT value out of the raw
                ' log text.
                html_filepath_str = getSpaceColSpecialStringValues(html_filepath_str, "GET_URL_CONTENT")
            End If

        End If
        ' Only a result of exactly 44 characters is accepted. Any other length leaves the return
        ' value "" and writes no output file, although the temporary template copy is still
        ' deleted.
        If Len(html_filepath_str) = 44 Then
            Dim newFile As Object

            If json = 0 Then
                ' temp2.xml is recreated empty on each call before it is opened for appending, so
                ' it only ever holds this call's output.
                fs1.CreateTextFile(CurUserAPPpath & "\temp2.xml", True).Close()
                newFile = fs1.OpenTextFile(CurUserAPPpath & "\temp2.xml", Scripting.IOMode.ForAppending)
                ' The placeholder "-" after the marker is swapped for the result,
                ' case-insensitively. For example, "<Digest>-</" becomes "<Digest>" & value &
                ' "</".
                Digest_file_copyPath = Replace(Digest_file_copyPath, msg & "-</", msg & html_filepath_str & "</", , , CompareMethod.Text)
            Else
                fs1.CreateTextFile(CurUserAPPpath & "\temp2.json", True).Close()
                newFile = fs1.OpenTextFile(CurUserAPPpath & "\temp2.json", Scripting.IOMode.ForAppending)
                Digest_file_copyPath = Replace(Digest_file_copyPath, msg & "-""", msg & html_filepath_str & """", , , CompareMethod.Text)
            End If


            newFile.Write(Digest_file_copyPath)
            newFile.Close()
            generate_digest3 = html_filepath_str
        End If
        ModFilter.DeleteFileNew((FilecopyPath), "generate_digest3")

        fs1 = Nothing
        Exit Function
' Logs the error and closes any file handle still open. The function returns whatever value had
' already been assigned, which is "" unless it was set at the end.
ErrHand:
        modFunction.msglog(Err.Description & Space(10) & "generate_digest3")
        If file_num <> 0 Then
            FileClose(file_num)
        End If
        Exit Function
    End Function
    ''' <summary>
    ''' Decrypts Json_File_Path through a browser page, writes the output to DestFilename, then
    ''' calls Ais_proc with the task in upper case. If no output appears and isoffline is True,
    ''' message 2582 is shown instead. Errors are appended to err_str and logged, and the password
    ''' is masked in that log.
    ''' </summary>
    Sub decrypt_ais_json(ByVal Json_File_Path As String, ByRef password As String, ByRef DestFilename As String, Optional ByVal isoffline As Boolean = False, Optional ByVal cur_task As String = "", Optional ByRef err_str As String = "", Optional ByVal cur_file_num_singl0_mult1or2 As Integer = 0, Optional ByRef isDataimportedOnce As Boolean = False _
                                                    , Optional ByRef prev_json_fy As String = "" _
                                                    )
        Try
            Dim file_num As Integer
            Dim file_contents As String
            Dim html_file, html_template_path, coutput, outfile, html_content As String
            Dim fs1 As Scripting.FileSystemObject
            fs1 = New Scripting.FileSystemObject

            html_template_path = Miscdb_Folder_Path & "\Untitled-1.html"
            outfile = Miscdb_Folder_Path & "\1.js"
            ' Both templates are copied fresh on every call, because 1.js is overwritten with
            ' substituted data below.
            fs1.CopyFile(curdir1 & "\miscdb\AIS\Untitled-1.html", html_template_path, True)
            fs1.CopyFile(curdir1 & "\miscdb\AIS\1.js", outfile, True)

            file_num = FreeFile()
            FileOpen(file_num, Json_File_Path, OpenMode.Input, , OpenShare.Shared)
            coutput = InputString(file_num, FileLen(Json_File_Path))
            coutput = Replace(coutput, vbCr, "")
            coutput = Replace(coutput, vbLf, "")
            FileClose(file_num)
            file_num = 0
            file_num = FreeFile()
            FileOpen(file_num, outfile, OpenMode.Input, , OpenShare.Shared)
            file_contents = InputString(file_num, FileLen(outfile))
            FileClose(file_num)
            file_num = 0

            ' The JSON text, flattened to one line, and the password replace placeholders ~1~ and
            ' ~2~ in the 1.js copy. Unlike generate_digest3, no escaping is applied here.
            file_contents = Replace(file_contents, "~1~", coutput)
            file_contents = Replace(file_contents, "~2~", password)

            file_num = FreeFile()
            FileOpen(file_num, outfile, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
            PrintLine(file_num, file_contents)
            FileClose(file_num)
            file_num = 0

            html_file = Miscdb_Folder_Path & "\Htmlcontent.log"
            If fs1.FileExists(html_file) Then ModFilter.DeleteFileNew((html_file), "decrypt_ais_json")

            ' Related browser processes are ended before the launch, which leaves only the new
            ' process id to wait on.
            modFunction4.KillChromeRelatedExes()
            modFunction4.LoginToIT_Chrom("GETURLCONTENT", "$FILEPATH%" & html_file & "$FILEPATH%$HTMPATH%" & html_template_path & "$HTMPATH%" & _
                                         "$HIDEAUTOMATION%YES$HIDEAUTOMATION%")
            If ChromeBrowserExe_ProcesseID <> 0 Then
                Dim handleP As Integer
                handleP = OpenProcess(SYNCHRONIZE, -1&, ChromeBrowserExe_ProcesseID)

                Dim Wait_result As Integer
                Wait_result = WaitForSingleObject(handleP, 100)
                While Wait_result = WAIT_TIMEOUT
                    Wait_result = WaitForSingleObject(handleP, 100)
                    ' Each 100 ms wait step advances the import progress bar by 2 while the
                    ' browser runs.
                    Call IncrmtProgressBar(frmmain.PbarMassImport(0), 2)
                    frmmain.PbarMassImport(0).Refresh()
                End While
                CloseHandle(handleP)
            End If
            ' The filled copies, which hold the password and data, are deleted once the browser
            ' has exited.
            ModFilter.DeleteFileNew((html_template_path), "decrypt_ais_json")
            ModFilter.DeleteFileNew((outfile), "decrypt_ais_json")
            If fs1.FileExists(html_file) Then
                file_num = FreeFile()
                FileOpen(file_num, html_file, OpenMode.Input, , OpenShare.Shared)
                html_content = InputString(file_num, FileLen(html_file))
                FileClose(file_num)
                file_num = 0
                ModFilter.DeleteFileNew((html_file), "decrypt_ais_json")


                file_num = FreeFile()
                FileOpen(file_num, DestFilename, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
                PrintLine(file_num, html_content)
                FileClose(file_num)
                file_num = 0
                ' Appends "fu" to proc_stack before control passes to Ais_proc.
                proc_stack = proc_stack & ">" & "fu" 'fu=full utility
                Ais_proc(DestFilename, UCase(Trim(cur_task)), , cur_file_num_singl0_mult1or2, isDataimportedOnce, prev_json_fy)
            ElseIf isoffline Then
                Call MsgWelrezo("2582")
            End If
            Exit Sub
        Catch ex As Exception
            err_str = err_str & Space(10) & "$%$ Proc: decrypt_ais_json    Error :" & Err.Description & " $%$"
            modFunction.msglog(Err.Description & Space(10) & "decrypt_ais_json")
            modTB.SpecialErrorMsgLog("decrypt_ais_json_NEW - Procedure failed to decrypt AIS json", "decrypt_ais_json", "Error = " & err_str & Space(10) & " Json file path = " & Json_File_Path & _
                                                                                                 "  pwd = *****" & "  DestFilename = " & DestFilename & _
                                                                                                 "  isoffline = " & isoffline & "  cur_task = " & cur_task)
        End Try
    End Sub

    ''' <summary>
    ''' FileFolder is a file path, and its parent folder is searched. The function returns the first
    ''' matching signature file name, or "". When ToDel is True, it deletes every match and
    ''' DSCerr.log, but still returns the name found before deletion.
    ''' </summary>
    Public Function DSfile_exists(ByVal ToDel As Boolean, ByVal FileFolder As String, ByVal panstr As String) As String
        On Error GoTo ErrHand
        Dim filesys1 As New Scripting.FileSystemObject
        Dim tempFile As String
        Dim nextFile As String
        FileFolder = filesys1.GetParentFolderName(FileFolder)

        tempFile = Dir(FileFolder & "\" & panstr & "_*.signature")
        DSfile_exists = tempFile

        If ToDel Then
            Do While Trim(tempFile) <> ""
                DeleteFileNew(FileFolder & "\" & tempFile, "DSfile_exists")
                tempFile = Dir()
            Loop
            If filesys1.FileExists(CurUserAPPpath & "\DSCerr.log") Then
                DeleteFileNew(CurUserAPPpath & "\DSCerr.log", "DSfile_exists")
            End If

        End If

        If tempFile <> "" Then nextFile = Dir()

        filesys1 = Nothing
        Exit Function
ErrHand:
        modFunction.msglog(Err.Description & Space(10) & "DSfile_exists")
    End Function

    ''' <summary>
    ''' First waits up to 300 × 100 ms (30 s) for "XML Digital Signer" to start. If the signer never
    ''' starts, the second loop does not run and the result is False. While the signer runs, the
    ''' folder is checked every 100 ms, and the first match sets True and SignFilepath.
    ''' </summary>
    Public Function IS_DS_FileCreated(ByVal FileFolder As String, ByVal panstr As String, Optional ByRef SignFilepath As String = "") As Boolean
        Dim tempFile As String
        Dim i As Integer

        IS_DS_FileCreated = False
        On Error GoTo ErrHand

        Dim filesys1 As New Scripting.FileSystemObject
        FileFolder = filesys1.GetParentFolderName(FileFolder)

        ' The counter only limits this start-up wait. The later wait is bounded only by the signer
        ' process staying alive.
        While i < 300 And Not IsTaskRunning("XML Digital Signer")
            Sleep(100)
            i += 1
        End While

        While Not IS_DS_FileCreated And IsTaskRunning("XML Digital Signer")
            Sleep(100)
            tempFile = Dir(FileFolder & "\" & panstr & "_*.signature")
            If Trim(tempFile) <> "" Then
                IS_DS_FileCreated = True
                SignFilepath = FileFolder & "\" & Trim(tempFile)
                Do While Trim(tempFile) <> ""
                    tempFile = Dir()
                Loop
                Exit Function
            Else
                ' Once the signer has exited, pauses 1 s, looks for the signature file again, and
                ' gives up early if it left DSCerr.log.
                If IsTaskRunning("XML Digital Signer") = False Then Sleep(1000)
                tempFile = Dir(FileFolder & "\" & panstr & "_*.signature")
                If Trim(tempFile) <> "" Then
                    IS_DS_FileCreated = True
                    SignFilepath = FileFolder & "\" & Trim(tempFile)
                    Exit Function
                End If
                ' A missing signer plus DSCerr.log means signing failed, so the function returns
                ' False without waiting further.
                If (IsTaskRunning("XML Digital Signer") = False) AndAlso filesys1.FileExists(CurUserAPPpath & "\DSCerr.log") Then Exit Function
            End If
        End While
        filesys1 = Nothing
        Exit Function
ErrHand:
        modFunction.msglog(Err.Description & Space(10) & "IS_DS_FileCreated")
    End Function

    ''' <summary>
    ''' When membership_No is blank, it is looked up from signatory. The record keyed by
    ''' membership_No in CALogin_details.txt then supplies field 2 to ca_pan and field 4 to User_id.
    ''' Field 5 goes to signatory only when signatory is blank.
    ''' </summary>
    Public Sub get_CA_pan_name(ByRef ca_pan As String, ByRef signatory As String, Optional ByVal membership_No As String = "", Optional ByRef User_id As String = "")
        On Error GoTo ErrHand
        Dim parse(25) As String
        Dim filesys1 As New Scripting.FileSystemObject

        If Trim(membership_No) = "" Then
            membership_No = get_CAmembershipNo(signatory)
        End If

        ' If the file is missing or no membership number is found, every ByRef argument except
        ' membership_No's local copy is left unchanged.
        If filesys1.FileExists(data_folder_path & "\OtherData\CALogin_details.txt") And Not Trim(membership_No) = "" Then
            FileReadWrite(data_folder_path & "\OtherData\CALogin_details.txt", True, 25, membership_No, "R", parse)
            If Trim(signatory) = "" Then signatory = Trim(parse(5))
            ca_pan = Trim(parse(2))
            User_id = Trim(parse(4))
        End If

        Exit Sub
ErrHand:
        modFunction.msglog(Err.Description & Space(10) & "get_CA_pan_name")
    End Sub

End Module
