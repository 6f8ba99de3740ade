' Builds the encrypted identification comment that goes into generated return XML, using a web
' service reply that carries the server IP address, date and time and any block instruction.
' Through ByRef flags it reports whether upload must stop or XML save is still allowed. The other
' routines copy a PDF into a hidden per-year folder, strip commas before closing JSON brackets in
' grid column 24, and convert a JSON file through an external program into a temporary grid that
' is exported to Excel. They also substitute a %RI%-delimited category before formula evaluation
' and record a digest in the main grid. Each routine logs runtime errors through MsgLog.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.ServiceModel
Imports Scripting

Partial Module ModXML
    ''' <summary>
    ''' Returns "&lt;!-- encrypted header --&gt;" and reports the outcome through ByRef arguments.
    ''' ip_date_time receives the raw service reply, which is cleared to "" when the text-file
    ''' fallback reports a block. blockupload becomes True on a "No" answer to a YESNO message or on
    ''' type BLOCK. Allw_XML_Block_upload becomes True for ALLOW_XML_SAVE. Neither flag is ever
    ''' reset to False here, so the caller's starting value stands. On error it logs and returns "".
    ''' </summary>
    Private Function Return_XMLcomments(sForm_Name As String, sYear As String, ByRef blockupload As Boolean, ByRef ip_date_time As String, ByRef Allw_XML_Block_upload As Boolean) As String
        On Error GoTo ErrHand
        Dim sBlockType As String, sBlockMsg As String, sProduct As String, sHeaderPC As String,
            sHeaderUser As String, sHeaderHDKey As String, sHeaderTime As String, sIP_address As String,
            sHeaderSlno As String, sIP_Date As String, sIP_Time As String, sUpAlert As String, sReturnYes As String, lz2_found As Boolean

        Dim blockupload_localworldtimediff As Boolean

        sReturnYes = ""
        sIP_address = ""
        sIP_Date = ""
        sIP_Time = ""
        sHeaderSlno = "Slno:" & frmmain.Label1(13).Text
        sHeaderPC = "PcName:" & pcname()
        sHeaderUser = "User Name:" & Get_PC_UserName()
        ' The HD key is worked out once and cached in HDkeyValue_XMLcomment, which keeps the
        ' "HDKey:" prefix; later calls and the header below reuse that cached value.
        If Trim(HDkeyValue_XMLcomment) = "" Then
            ' A local install that has a registry file path from the dll reads the drive serial; a
            ' network path, or one with no registry path, falls back to the Windows drive key.
            If CurPathIsNetwork(curdir1) = False And Trim(CommonObj.regFilePath_fromDll) <> "" Then
                sHeaderHDKey = "HDKey:" & RetHD_SlNo(1, 0, "")
            Else
                sHeaderHDKey = "HDKey:" & GetWindowsDrive_HDKey()
            End If
            HDkeyValue_XMLcomment = sHeaderHDKey
        End If
        sHeaderTime = "LocalDateTime:" & VB6.Format(Now, "dd-mmm-yyyy hh:mm:ss AMPM")

        ' The shared MACaddress is filled only when it is empty, so the header's MACaddress field
        ' is not blank.
        If MACaddress = "" Then
            getcurpcmacaddress(False)
        End If

        ' This is a string comparison, which works for four-digit years. For example, "2021" with
        ' form "ITR1" runs the formula, and a result of "Updated Return" turns the name into
        ' "ITR1U", so the service is asked about the updated-return form.
        If ay_First_part >= "2020" And ay_First_part <= "2023" Then
            If InStr(1, sForm_Name, "ITR", vbTextCompare) > 0 Then
                Dim curItrRetType As String
                'Code added for flg_updatedreturn flag setting problem- in case of Revised
                curItrRetType = get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]")
                If UCase(Trim(curItrRetType)) = "UPDATED RETURN" Then
                    sForm_Name = sForm_Name & "U"
                End If
            End If
        End If

        ' The reply is a keyed list read with getArgColVal. It is treated as usable only when it
        ' is non-blank and contains "IPAddress".
        ip_date_time = EreturnUpload_RetVal(sForm_Name, sYear, sReturnYes)

        ' For an unusable reply, the failure is logged and schemablockmsgfromtxt decides whether
        ' to block. A True result skips the server fields and clears ip_date_time at the end. A
        ' usable reply is recorded through update_msfgschemablock.
        If Trim(ip_date_time) = "" Or InStr(1, ip_date_time, "IPAddress", vbTextCompare) = 0 Then
            SpecialErrorMsgLog("For CAERP,Schema related webservice returned blank" & Space(10) & "Schema_error: " & sReturnYes, "Return_XMLcomments", "", Nothing, True, False, False, False, -1)
            If schemablockmsgfromtxt(sForm_Name, sYear, ip_date_time) = True Then
                blockupload_localworldtimediff = True
            End If
        Else
            update_msfgschemablock(sForm_Name, sYear, ip_date_time)
        End If

        ' The server date and time are also kept in the module-level serverdate and servertime.
        If blockupload_localworldtimediff = False Then
            sIP_address = "IPAddress:" & getArgColVal("IPAddress", ip_date_time)
            sIP_Date = "WebDate:" & getArgColVal("Date", ip_date_time)
            serverdate = getArgColVal("Date", ip_date_time)
            sIP_Time = "WebTime:" & getArgColVal("Time", ip_date_time)
            servertime = getArgColVal("Time", ip_date_time)
        End If


        ' Block fields are read whichever branch ran above, so a block instruction can still apply
        ' after the fallback path.
        sBlockType = getArgColVal("BLOCKTYPE", ip_date_time)
        sBlockMsg = getArgColVal("BLOCKMSG", ip_date_time)


        ' Messages appear only when GST_Software is 0 and a block message exists. ALLOW_XML_SAVE
        ' shows the message and permits the save without blocking. Any other type shows the
        ' message, but only BLOCK stops the upload.
        If GST_Software = 0 And Trim(sBlockMsg) <> "" Then ' 27-09-2022
            If UCase(Trim(sBlockType)) = "YESNO" Then
                If MsgWelrezo("2543", "Msg", sBlockMsg, "") = vbNo Then 'Schemas Upgraded. Create a new return to start afresh for online upload?
                    blockupload = True
                End If
            Else
                '<XMLCommentFld>BLOCKMSGBLOCKTYPE:ALLOW_XML_SAVE,BLOCKMSG:As per Section 139(5) of Income Tax Act return of income can be revised by the taxpayer by 31st December of the Assessment Year or business reorganisation by 31 st March of the Assessment year,whichever is earlier.WebDate:07-Jan-2015,WebTime:11.23.22 AM</XMLCommentFld>
                If UCase(Trim(sBlockType)) = "ALLOW_XML_SAVE" Then
                    'Earlier return : As per Section 139(5) of Income Tax Act return of income can be revised by the taxpayer by 31st December of the Assessment Year or business reorganisation by 31 st March of the Assessment year,whichever is earlier.
                    'Now    : For Filing belated/updated returns,use the Forms 139(4) / 139(8A). (i.e. for movement from accepted return header to return preparation pending)
                    MsgWelrezo("1864", "Msg", sBlockMsg, "")

                    Allw_XML_Block_upload = True 'on 16.04.2015. This will facilitate to allow movement from accepted header (online returns) to preparation
                Else
                    MsgWelrezo("1864", "Msg", sBlockMsg, "")

                    If UCase(Trim(sBlockType)) = "BLOCK" Then
                        blockupload = True 'on 03.12.2014. this will alert and not allow to return and more
                    End If
                End If
            End If
        End If
        ' Example layout: "Slno:..,PcName:..,User
        ' Name:..,HDKey:..,LocalDateTime:..,MACaddress:..,IPAddress:..,WebDate:..,WebTime:..". The
        ' three web fields stay empty when the fallback path flagged a block.
        sUpAlert = sHeaderSlno & "," & sHeaderPC & "," & sHeaderUser & "," & HDkeyValue_XMLcomment &
            "," & sHeaderTime & ",MACaddress:" & MACaddress & "," & sIP_address & "," & sIP_Date & "," & sIP_Time 'Added on 08-10-2019. for MACaddress

        If frmmain.frabetaedit.Visible = True Then
            sUpAlert = sUpAlert & ",Version:Beta"
        End If


        ' The whole header is encrypted before it is wrapped in XML comment markers.
        sUpAlert = AsciiEncrypt(sUpAlert, 0, "Return_XMLcomments")
        Return_XMLcomments = "<" & "!-- " & sUpAlert & " --" & ">"

        If blockupload_localworldtimediff = True Then
            ip_date_time = ""
        End If

        Exit Function
ErrHand:
        MsgLog(Err.Description & Space(10) & "Return_XMLcomments", False, True)
    End Function


    ''' <summary>
    ''' Copies the file, without moving it, into "&lt;data
    ''' folder&gt;\FormV\&lt;AssYear&gt;\Protected ITRV\" and sets that folder's attribute to Hidden
    ''' on every call. For example, ...\ABC.xml becomes ABC.pdf, or PDF_ABC.pdf when FLGPDF is True.
    ''' An existing target is left untouched because of the FileExists check.
    ''' </summary>
    Sub MovePDFtoOrgProtectedFolder(filePath As String, Optional FLGPDF As Boolean = False)
        On Error GoTo ErrHand:
        Dim fso As Scripting.FileSystemObject : fso = New Scripting.FileSystemObject

        Dim newPath As String : newPath = data_folder_path & "\FormV\" & AssYear & "\Protected ITRV\"
        CreateFolderRecursive(newPath)
        fso.GetFolder(newPath).attributes = Scripting.FileAttribute.Hidden

        If FLGPDF = False Then
            newPath = newPath & fso.GetBaseName(filePath) & ".pdf"
        Else
            newPath = newPath & "PDF_" & fso.GetBaseName(filePath) & ".pdf"
        End If

        If fso.FileExists(newPath) = False Then
            fso.CopyFile(filePath, newPath, True)
        End If
        fso = Nothing

        Exit Sub
ErrHand:
        MsgLog(Err.Description & Space(10) & "MovePDFtoOrgProtectedFolder", False, True)

    End Sub
    ''' <summary>
    ''' Edits column 24 of the grid in place so that no element ends in a comma before a closing
    ''' bracket; it always returns "". Example rows: "a":1, then } become "a":1 then }.
    ''' </summary>
    Private Function RemoveUnwantedCharFrom(ByRef msfgxml As AxwingridCAERPV1.Axwingrid) As String
        Dim i As Integer
        Dim blfoundData As Boolean, lastDataRowValue As Integer
        RemoveUnwantedCharFrom = ""
        On Error GoTo ErrHand

        ' Holds a pending row whose text ends in ",". Blank and "-" rows are skipped without
        ' clearing that pending row.
        For i = 0 To msfgxml.Rows - 1
            If blfoundData <> True Then
                If Right(Trim(msfgxml.TextMatrix(i, 24)), 1) = "," Then
                    blfoundData = True
                    lastDataRowValue = i
                End If
            Else
                If Trim(msfgxml.TextMatrix(i, 24)) <> "" And Trim(msfgxml.TextMatrix(i, 24)) <> "-" Then
                    ' When the next real row is a closer (",", "}", "]", "},", "],"), the pending
                    ' row loses its trailing "}," / "]," comma or its final character.
                    If Trim(msfgxml.TextMatrix(i, 24)) = "," Or Trim(msfgxml.TextMatrix(i, 24)) = "}" Or Trim(msfgxml.TextMatrix(i, 24)) = "]" Or Trim(msfgxml.TextMatrix(i, 24)) = "}," Or Trim(msfgxml.TextMatrix(i, 24)) = "]," Then
                        If Right(msfgxml.TextMatrix(lastDataRowValue, 24), 2) = "}," Then
                            msfgxml.TextMatrix(lastDataRowValue, 24) = Replace(msfgxml.TextMatrix(lastDataRowValue, 24), "},", "}")
                        ElseIf Right(msfgxml.TextMatrix(lastDataRowValue, 24), 2) = "]," Then
                            msfgxml.TextMatrix(lastDataRowValue, 24) = Replace(msfgxml.TextMatrix(lastDataRowValue, 24), "],", "]")
                        ElseIf Right(msfgxml.TextMatrix(lastDataRowValue, 24), 1) = "," Then
                            msfgxml.TextMatrix(lastDataRowValue, 24) = Mid(msfgxml.TextMatrix(lastDataRowValue, 24), 1, Len(msfgxml.TextMatrix(lastDataRowValue, 24)) - 1)

                        End If
                    End If
                    ' The current row becomes the new pending row if it ends in a comma; otherwise
                    ' tracking stops.
                    If Right(Trim(msfgxml.TextMatrix(i, 24)), 1) = "," Then
                        blfoundData = True
                        lastDataRowValue = i
                    Else
                        blfoundData = False
                        lastDataRowValue = 0
                    End If
                End If
            End If
        Next

        ' A comma still pending at the end of the grid is removed as well, since nothing follows
        ' it.
        If blfoundData = True Then
            If Right(msfgxml.TextMatrix(lastDataRowValue, 24), 2) = "}," Then
                msfgxml.TextMatrix(lastDataRowValue, 24) = Replace(msfgxml.TextMatrix(lastDataRowValue, 24), "},", "}")
            ElseIf Right(msfgxml.TextMatrix(lastDataRowValue, 24), 2) = "]," Then
                msfgxml.TextMatrix(lastDataRowValue, 24) = Replace(msfgxml.TextMatrix(lastDataRowValue, 24), "],", "]")
            ElseIf Right(msfgxml.TextMatrix(lastDataRowValue, 24), 1) = "," Then
                msfgxml.TextMatrix(lastDataRowValue, 24) = Mid(msfgxml.TextMatrix(lastDataRowValue, 24), 1, Len(msfgxml.TextMatrix(lastDataRowValue, 24)) - 1)
            End If
        End If

        Exit Function
ErrHand:
        MsgLog(Err.Description & Space(10) & "RemoveUnwantedCharFrom", False, True)

    End Function


    ''' <summary>
    ''' Runs JsonToDat.exe hidden with "json|dest" plus "|cmdLine" when given, loads its Json.txt
    ''' output into a temporary grid on frmmain, exports that grid to Excel and removes it. Exits
    ''' silently when the input file is missing.
    ''' </summary>
    Sub export_jsonToExcel(JsonData_file As String, Optional ByVal cmdLine As String = "")

        On Error GoTo ErrHand:
        Dim fso As Scripting.FileSystemObject : fso = New Scripting.FileSystemObject
        If Not fso.FileExists(JsonData_file) Then fso = Nothing : Exit Sub

        Dim datdest As String, datfile As String, Msf As AxwingridCAERPV1.Axwingrid, arrFileData() As String

        datdest = Miscdb_Folder_Path & "\Json.txt"

        If Trim(cmdLine) <> "" Then
            datfile = JsonData_file & "|" & datdest & "|" & cmdLine
        Else
            datfile = JsonData_file & "|" & datdest
        End If

        ' Any old Json.txt is deleted first, so a converter that writes nothing cannot lead to
        ' stale data being exported.
        If fso.FileExists(datdest) = True Then
            DeleteFileNew(datdest, "GeneratePaperRetrunForJSON", "")
        End If

        CheckAndShell(curdir1 & "\SupportPrg\JsonToDat\JsonToDat.exe", datfile, False, AppWinStyle.Hide, 300000, "")

        ' No output file means the conversion failed, so the routine stops without a message.
        If fso.FileExists(datdest) = False Then fso = Nothing : Exit Sub

        If addGridControl(frmmain, "Msfg_JSONFILEDATA") = False Then
            Exit Sub
        End If

        FileReadWrite(datdest, False, 25, "", "RA", arrFileData, "", frmmain.Controls("Msfg_JSONFILEDATA"), "", "", False, True, "export_jsonToExcel", False, Nothing)
        Msf = frmmain.Controls("Msfg_JSONFILEDATA")
        frmmain.ExportGridToExcel(Msf.FindForm, "", Msf, "")
        ' The temporary grid is removed after export so it does not remain on the main form.
        frmmain.Controls.Remove(frmmain.Controls("Msfg_JSONFILEDATA"))

        Exit Sub
ErrHand:
        MsgLog(Err.Description & Space(10) & "export_jsonToExcel", False, True)
    End Sub

    ''' <summary>
    ''' Gives the box focus and clears the selection length so no text stays highlighted.
    ''' </summary>
    Sub SetBackFocus_textBox(ByRef txtBox As System.Windows.Forms.TextBox)
        On Error GoTo ErrHand:

        txtBox.Focus()
        txtBox.SelectionLength = 0

        Exit Sub
ErrHand:
        MsgLog(Err.Description & Space(10) & "SetBackFocus_textBox", False, True)
    End Sub
    ''' <summary>
    ''' Takes the text between the first two %RI% markers as the category. Example: "A%RI%Cat%RI%B"
    ''' with index "3" gives "A3B". With a blank index only "Cat" is removed, giving "A%RI%%RI%B".
    ''' The result is then evaluated as a formula. Input without markers raises an error in Mid, so
    ''' svalue is returned unevaluated after logging.
    ''' </summary>
    Function ReplaceCategoryToIndex_RM(ByVal svalue As String, ByVal sCurIndex As String) As String
        On Error GoTo ErrHandler
        Dim sCurCategory As String

        ReplaceCategoryToIndex_RM = svalue
        sCurCategory = Mid(svalue, InStr(1, svalue, "%RI%") + 4)
        sCurCategory = Mid(sCurCategory, 1, InStr(1, sCurCategory, "%RI%") - 1)

        If Trim(sCurIndex) <> "" Then
            ReplaceCategoryToIndex_RM = Replace(svalue, "%RI%" & sCurCategory & "%RI%", sCurIndex)
        Else
            ReplaceCategoryToIndex_RM = Replace(svalue, sCurCategory, "")
        End If
        ReplaceCategoryToIndex_RM = get_result_from_formula(frmmain.msfg1, ReplaceCategoryToIndex_RM)
        Exit Function
ErrHandler:
        MsgLog(Err.Description & Space(10) & "ReplaceCategoryToIndex_RM", False, True)

    End Function

    ''' <summary>
    ''' Returns True only when the IE version is below 11. In that case it opens the folder
    ''' containing File_Path maximized (show command 3) and shows the message. Otherwise it returns
    ''' False and does nothing.
    ''' </summary>
    Private Function avoid3cderetupld(File_Path As String) As Boolean
        On Error GoTo ErrHand:
        Dim fs1 As Scripting.FileSystemObject, destination_folder As String
        avoid3cderetupld = False
        If Val(CStr(GetIEVersion())) < 11 Then
            fs1 = New Scripting.FileSystemObject
            destination_folder = fs1.GetParentFolderName(File_Path)
            If Trim(File_Path) <> "" Then
                ShellExecute(frmmain.Handle.ToInt32, "open", destination_folder, Nothing, "", 3)
            End If
            MsgWelrezo("1870", "", "", "")
            avoid3cderetupld = True
            fs1 = Nothing
        End If

        Exit Function
ErrHand:
        fs1 = Nothing
        MsgLog(Err.Description & Space(10) & "avoid3cderetupld", False, True)
    End Function

    ''' <summary>
    ''' Does nothing before year 2020 or for a blank digest. Otherwise it stores the digest in msfg1
    ''' row 8, column 12 and marks the file as edited.
    ''' </summary>
    Private Function save_digest_to_taxfile(digestvalue As String)
        On Error GoTo ErrHand:
        If ay_First_part < 2020 Then
            Exit Function
        End If

        If Trim(digestvalue) <> "" Then
            If ay_First_part >= 2022 Then
                ' For 2022 onward with the RETURNRECHECK item visible, an entry "#<previous
                ' digest>$<5,26>,<8,9>,<timestamp>|" is appended to row 9, column 2. It must run
                ' before row 8, column 12 is overwritten below. It is skipped when "#<new
                ' digest>$" is already present.
                If frmmain.Toolbar.Item(0).Items(toolbar_index(frmmain.Toolbar.Item(0), "RETURNRECHECK")).Visible = True Then
                    If InStr(1, frmmain.msfg1.TextMatrix(9, 2), "#" & digestvalue & "$", vbTextCompare) = 0 Then
                        frmmain.msfg1.TextMatrix(9, 2) = frmmain.msfg1.TextMatrix(9, 2) & "#" & frmmain.msfg1.TextMatrix(8, 12) & "$" & frmmain.msfg1.TextMatrix(5, 26) & "," & frmmain.msfg1.TextMatrix(8, 9) & "," & Format(Now, "dd-MMM-yyyy hh.mm.ss tt") & "|"
                    End If
                End If
            End If
            frmmain.msfg1.TextMatrix(8, 12) = Trim(digestvalue) 'issignverifed 18.12.2014
            setflags_forfile_edit(True)
        End If
        Exit Function
ErrHand:
        MsgLog(Err.Description & Space(10) & "save_digest_to_taxfile", False, True)
    End Function

    ''' <summary>
    ''' json 0 opens the file with its associated program in a normal window (show command 1). Any
    ''' other value opens it in Notepad, minimized with focus.
    ''' </summary>
    Private Sub open_XML_Json_File(ByVal json As Byte, File_Path As String)
        On Error GoTo ErrHand:
        If json = 0 Then
            ShellExecute(frmmain.Handle.ToInt32, "open", File_Path, Nothing, "", 1)
        Else
            Shell("notepad.exe " & File_Path, vbMinimizedFocus, False, -1)
        End If

        Exit Sub
ErrHand:
        MsgLog(Err.Description & Space(10) & "open_XML_Json_File", False, True)
    End Sub

End Module
