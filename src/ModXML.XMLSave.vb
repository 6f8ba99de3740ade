' Writes the rows of an export grid into a temporary XML or JSON file and, when the caller asks,
' moves that file to its destination and runs the follow-up steps. It first builds a target folder
' and a cleaned file name from Specialxmlflag, the form tag, ay_First_part and fields on frmmain.
' It then appends grid rows to temp1.xml or temp1.json under CurUserAPPpath. From 2015 onward it
' may fetch trailer text and web block rules that can cancel the save. When msg is True, the file
' is moved after an optional digest step that may produce temp2, usage counters are updated, and
' the file is opened or passed to a submit routine. Errors jump to x1, which logs and closes any
' file still open.
Option Strict Off
Option Explicit On

Partial Module ModXML


    ''' <summary>
    ''' Specialxmlflag values other than 0, 1, 3 and 4 set no folder, so the path becomes just a
    ''' backslash and the file name unless a later branch replaces it. SeriousWarningExist is ByVal,
    ''' so setting it inside this method only changes the local copy. Answering No to the validation
    ''' prompt returns before any file is touched.
    ''' </summary>
    Public Sub XMLSave(ByRef msfgxml As AxwingridCAERPV1.Axwingrid, ByRef ValidationError As Boolean, ByRef msg As Boolean, ByRef DelFile As Boolean, Optional ByRef NoData As Boolean = False, Optional ByRef ErrorFinal As Boolean = False, Optional ByRef Specialxmlflag As Byte = 0, Optional ByVal SeriousWarningExist As Boolean = False, Optional ByRef json As Byte = 0, Optional FromCmdProc As Boolean = False)
        '1. msg - when msg is true, the saved file is offered for upload, otherwise it simply creates the xml.
        '2. DelFile - when DelFile is true, it deletes the existing temporary file and writes the xml header.
        '3. NoData - when it is true means no grid has data. therefore dont print any record in XML.
        '4. Error - it true when mandatory field is not filled or waring.
        '5. Errorfinal - it true when ERROR = Y exists in Grid.
        '6. Specialxmlflag
        '(a) 0 for normal ITR
        '(b) 1 save to XMLSavePath
        '(c) 3 for 3CD
        '(d) 4 for FORM29B and other forms

        Dim i As Integer
        Dim blocktype As String
        Dim blockmsg As String
        Dim msgstr As String
        Dim response As Byte
        Dim fldpath As String = ""
        Dim Msg1file As String
        Dim f1 As String
        Dim c As String
        Dim E As String
        Dim FormName As String
        Dim Success As Boolean
        Dim count As Integer
        Dim fld1 As String = ""
        Dim uploadtoweb As Byte
        Dim getxmldata_fromweb As Byte
        Dim itr_status As String
        Dim cntrow As Integer
        Dim fileNo As Integer
        Dim openedFile As Integer
        Dim cleanName As String
        Dim sysdir As String
        Dim fs As New Scripting.FileSystemObject
        Dim j As Integer
        Dim Dont_sendtoweb As Boolean
        Dim upload_digestlog As Boolean
        Dim block As Boolean
        Dim json_applicable As Boolean
        Dim json_name As String
        Dim filetype As String = ""
        Dim return_label As String = ""
        Dim Digest_GenLog As String
        Dim digest As String
        Dim secretKey As String
        Dim secretKeyId As Integer
        Dim schema_error As String
        Dim xml_save_formarrage_block_msg As Boolean
        Dim Last_Web_Flag As Boolean
        Dim Xml_json_file_save As Boolean
        Dim digest_failed As Boolean
        Dim replace_status As Boolean
        Dim Flag As Boolean
        Dim upload_blocked As Boolean
        Dim no_upload As String
        Dim tempFileName As String
        Dim ITR_Name As String
        Dim Filecountcolname As String
        Dim gstr_form As String = ""
        Dim saved_frow As Integer
        Dim search_val As Object
        Dim search_index As Object
        Dim Itr_indx As Object
        Dim MsgLine_index As Integer

        ' Any untrapped error from here jumps to x1, which only logs and closes the file. The grid
        ' is not cleared and temp files stay where they are.
        On Error GoTo x1

        Digest_GenLog = ""
        cleanName = ""
        digest = ""
        secretKey = ""
        FormName = ""
        schema_error = ""

        ' Keeps a diagnostic string of the form name, the flag, the FrmXML tag and the current
        ' time for later error reporting.
        Last_EreturnData = "frmforms_form_name:" & frmforms_form_name & ",Specialxmlflag:" & CStr(Specialxmlflag) & ",FrmXML.Tag:" & frmmain.FrmXML.Tag & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
        ' Only json = 1 gives a JSON extension. Later tests mix json = 0 with json <> 1, so only
        ' the values 0 and 1 give matching choices throughout.
        If json = 1 Then
            json_name = ".json"
        Else
            json_name = ".xml"  ' if json flag=0 then XML
        End If

        ' sysdir is the settings key read later from MsfgInter(0). A value of NO blocks upload for
        ' normal returns, and YES enables the submit paths for flags 3 and 4.
        If GST_Software = 1 Then
            sysdir = "GST_EFILING_WINDOW"
        Else
            sysdir = "EFILING_WINDOW"
        End If

        ' For normal returns the folder is data_folder_path\XML\<year text> before 2022 and
        ' \JSON\<year text> from 2022 on. This folder is not created here, unlike the folders for
        ' flags 3 and 4.
        If Specialxmlflag = 0 Then   ' for normal ITR, Specialxmlflag=0
            'To keep all the xml in data directory
            If ay_First_part < 2022 Then
                fldpath = fs.BuildPath(data_folder_path, "\XML\" & frmmain.txtname(2).Text)
            Else
                fldpath = fs.BuildPath(data_folder_path, "\JSON\" & frmmain.txtname(2).Text)
            End If

            FormName = frmforms_form_name
        Else
            ' Flag 1 takes XMLSavePath as the folder and does no existence check.
            If Specialxmlflag = 1 Then
                fldpath = XMLSavePath
            Else
                ' Flag 3 uses a fixed 3CD folder and FormName. The 3CD_ prefix is later added in
                ' front of the cleaned file name.
                If Specialxmlflag = 3 Then
                    If ay_First_part < 2022 Then
                        fldpath = fs.BuildPath(data_folder_path, "\3CD_XML\" & frmmain.txtname(2).Text)
                    Else
                        fldpath = fs.BuildPath(data_folder_path, "\3CD_JSON\" & frmmain.txtname(2).Text)
                    End If


                    ' The folder is created before any move into it, because the later MoveFile
                    ' needs an existing parent folder.
                    If fs.FolderExists(fldpath) = False Then
                        CreateFolderRecursive(fldpath)
                    End If

                    filetype = "3CD_"
                    FormName = "FORM3CD"
                Else
                    ' Flag 4 takes FormName from the FrmXML tag. The tag picks both the folder and
                    ' the file-name prefix.
                    If Specialxmlflag = 4 Then  ' for FORM29B, Specialxmlflag=4
                        FormName = frmmain.FrmXML.Tag
                        Select Case UCase(frmmain.FrmXML.Tag)
                            Case "FORM29B"
                                filetype = "29B_"
                                If ay_First_part < 2022 Then
                                    fldpath = fs.BuildPath(data_folder_path, "\29B_XML\" & frmmain.txtname(2).Text)
                                Else
                                    fldpath = fs.BuildPath(data_folder_path, "\29B_JSON\" & frmmain.txtname(2).Text)
                                End If

                            Case "FORM10B"
                                filetype = "10B_"

                                If ay_First_part < 2022 Then
                                    fldpath = fs.BuildPath(data_folder_path, "\10B_XML\" & frmmain.txtname(2).Text)
                                Else
                                    fldpath = fs.BuildPath(data_folder_path, "\10B_JSON\" & frmmain.txtname(2).Text)
                                End If
                            Case "FORM3CEB"
                                filetype = "3CEB_"
                                If ay_First_part < 2022 Then
                                    fldpath = fs.BuildPath(data_folder_path, "\3CEB_XML\" & frmmain.txtname(2).Text)
                                Else
                                    fldpath = fs.BuildPath(data_folder_path, "\3CEB_JSON\" & frmmain.txtname(2).Text)
                                End If
                            Case "FORMBB"
                                filetype = "BB_"
                                If ay_First_part < 2022 Then
                                    fldpath = fs.BuildPath(data_folder_path, "\BB_XML\" & frmmain.txtname(2).Text)
                                Else
                                    fldpath = fs.BuildPath(data_folder_path, "\BB_JSON\" & frmmain.txtname(2).Text)
                                End If
                            Case Else
                                ' Wrapping the tag in pipes makes only whole entries match, so
                                ' FORMGSTR3 does not match inside FORMGSTR3B. The compare ignores
                                ' case. A tag that is not listed leaves fldpath and filetype
                                ' empty.
                                If InStr(1, "|FORM10BB|FORMGSTR1|FORMGSTR2|FORMGSTR3|FORMGSTR3B|FORMGSTR4|FORMGSTR5|FORMGSTR6|FORMGSTR7|FORMGSTR8|FORM29C|FORMGSTR1A|FORMGSTR9|FORMGSTR9A|FORMGSTR9C|FORMGSTRCMP|", "|" & Trim(frmmain.FrmXML.Tag) & "|", CompareMethod.Text) > 0 Then
                                    ' The prefix is the tag without FORM plus an underscore, e.g.
                                    ' FORMGSTR3B gives GSTR3B_.
                                    filetype = Replace(Trim(frmmain.FrmXML.Tag), "FORM", "", 1, -1, CompareMethod.Text) & "_"

                                    If GST_Software = 1 And InStr(1, Trim(frmmain.FrmXML.Tag), "FORMGSTR", CompareMethod.Text) > 0 Then
                                        Dim PeriodString As String
                                        PeriodString = gst_get_monthname_or_annual()

                                        Dim gstinOrTan As String

                                        ' Row 7, column 24 of msfg1 decides which identifier forms
                                        ' the folder segment: txtname(11) with spaces removed when
                                        ' it reads GSTIN, otherwise txtname(12) as typed.
                                        If UCase(Trim(frmmain.msfg1.get_TextMatrix(7, 24))) = "GSTIN" Then
                                            gstinOrTan = Replace(frmmain.txtname(11).Text, " ", "")
                                        Else
                                            gstinOrTan = frmmain.txtname(12).Text
                                        End If
                                        fldpath = fs.BuildPath(GSTdata_folder_path, "\E-returns\" & frmmain.txtname(2).Text & "\uploaded\" & gstinOrTan & "\" & PeriodString & "\" & Replace(frmmain.FrmXML.Tag, "FORM", "", 1, -1, CompareMethod.Text))
                                    Else
                                        If ay_First_part < 2022 Then
                                            fldpath = fs.BuildPath(data_folder_path, "\" & filetype & "XML\" & frmmain.txtname(2).Text)
                                        Else
                                            fldpath = fs.BuildPath(data_folder_path, "\" & filetype & "JSON\" & frmmain.txtname(2).Text)
                                        End If
                                    End If
                                End If
                        End Select
                        ' Runs for every flag 4 tag, including unlisted ones whose fldpath is
                        ' still empty.
                        If fs.FolderExists(fldpath) = False Then
                            CreateFolderRecursive(fldpath)
                        End If
                    End If
                End If
            End If
        End If

        f1 = Trim(frmmain.txtname(2).Text)  ' check the Assessment YEAR in transaction form
        ' Builds the year suffix from characters 3-4 and 8-9. For a text such as 2023-2024 this
        ' gives _23-24, which the cleaning loop below turns into _2324.
        f1 = "_" & Mid(f1, 3, 2) & "-" & Mid(f1, 8, 2)  'find out assessment year

        If Specialxmlflag = 0 Then    'for Normal ITR
            ' Only normal returns get the return-type label from RevisedRetificationLabel put in
            ' front of the year suffix.
            RevisedRetificationLabel(return_label, True)   'find out the return type
            f1 = return_label & f1
        End If

        If GST_Software = 1 Then
            ' The base name is txtname(12) for GST software and txtname(0) otherwise, with the
            ' listed punctuation removed.
            Msg1file = findall_and_replace(Trim(frmmain.txtname(12).Text), "`~!@#$%^&/\:?*""<>|()[]{};,.'", "") & f1 & json_name 'find out the file name to be saved
        Else
            Msg1file = findall_and_replace(Trim(frmmain.txtname(0).Text), "`~!@#$%^&/\:?*""<>|()[]{};,.'", "") & f1 & json_name 'find out the file name to be saved
        End If
        Msg1file = Replace(Msg1file, " ", "")
        ' Scans all but the last four characters. For .xml this drops the whole extension, and for
        ' .json it leaves the dot, which the pattern then rejects. Hyphens also fail the pattern.
        ' Example: ABC_23-24.json is scanned as ABC_23-24. and cleaned to ABC_2324. The commas
        ' inside the brackets are literal class members, but commas were already removed above.
        For i = 1 To Len(Msg1file) - 4
            If Mid(Msg1file, i, 1) Like "[A-Z,a-z,0-9,_]" Then
                'keep only alpha numeric & _ chars in the file name
                cleanName = cleanName & Mid(Msg1file, i, 1)
            End If
        Next i
        ' The final name is prefix + cleaned name + extension, e.g. 3CD_ABC_2324.xml, placed
        ' inside the folder chosen above.
        Msg1file = cleanName & json_name
        Msg1file = filetype & Msg1file
        fldpath = fldpath & "\" & Msg1file   'find out the file path & name
        ' With a validation error, the user is asked only when msg is True. Otherwise response
        ' stays 0, which matches neither Yes nor No, so the computed path is kept and the save
        ' goes on.
        If ValidationError Then
            msgstr = "e-Return validation failed !" & vbCr & "Either you have not entered compulsory values or entered invalid values. " & vbCr & "Still, do you want to generate e-Return ?"

            If msg = True Then
                response = MsgBoxvb6(msgstr, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "e-Return")
            End If
        Else
            msgstr = "If this is your final e-Return, then click Yes to save the e-Return file." & vbCr & "otherwise click No."
            ' With no validation error the code acts as if the user had answered Yes.
            response = MsgBoxResult.Yes
        End If

        'For automatically reply YES to e-Return when ValidationError = False
        If response = MsgBoxResult.Yes Then
            ' The computed destination is kept only for a clean save that will be offered to the
            ' user. Forced or silent saves point fldpath at CurUserAPPpath\temp with the chosen
            ' extension.
            If ValidationError = False Then
                If msg = True Then
                    'If msg is true then do not replace filename
                Else
                    fldpath = CurUserAPPpath & "\temp" & json_name
                End If
            Else
                fldpath = CurUserAPPpath & "\temp" & json_name
            End If
        Else 'Press Button No
            ' No to the validation prompt cancels here, before the temp file is opened.
            If response = MsgBoxResult.No Then
                If ValidationError = True Then
                    Exit Sub
                Else
                    fldpath = CurUserAPPpath & "\temp" & json_name
                End If
            End If
        End If

        ' CSV attachments are prepared only for JSON with data and an existing dic_csvatchmt. Any
        ' non-blank text returned counts as failure: it is logged, message 2539 is shown, and the
        ' save ends before temp1 is opened.
        If NoData = False AndAlso json = 1 AndAlso dic_csvatchmt IsNot Nothing Then
            'store Csv Atachment Text In List So that We Can append That List to XML/JSON 
            Dim retString As String = ""
            PrepareAndUpdateCSVAtachment(msfgxml, retString)
            If Trim(retString) <> "" Then
                SpecialErrorMsgLog(retString & " proc_name:-" & "PrepareAndUpdateCSVAtachment", "XMLSave_speacialError_handle", "", Nothing, True, False, False, False, -1)
                retString = ""
                MsgWelrezo("2539", "", "", "")
                Exit Sub
            End If
        End If
        If json = 1 And Not NoData Then
            ' For JSON, unwanted characters are stripped from the grid before the rows are counted
            ' and written.
            RemoveUnwantedCharFrom(msfgxml)
        End If
        ' cntrow bounds both write loops below. Rows are read from 1 to cntrow, so row 0 is never
        ' written.
        cntrow = XMLMSFGXMLRows(msfgxml, Specialxmlflag)   'find total rows to be printed in xml file!

        'CHECK EXISTNG XML PRESENCE IN "TEMP1" FOLDER AND DELETE IT!
        If DelFile Then
            If fs.FileExists(CurUserAPPpath & "\temp1" & json_name) Then
                fs.DeleteFile(CurUserAPPpath & "\temp1" & json_name, False)
            End If
        End If

        ' Resume Next lets the loop inspect Err after each FileOpen. It retries up to five times,
        ' one second apart, and after the sixth failure it sets Success only to leave the loop.
        ' The file is then not open, so any later write raises an error and goes to x1.
        On Error Resume Next
        'Create a tempory file in Efiling directory
        Do While Not Success
            fileNo = FreeFile()
            Err.Clear()
            ' Append mode with shared access. openedFile is set only on success, so x1 closes only
            ' a file that really opened.
            FileOpen(fileNo, CurUserAPPpath & "\temp1" & json_name, OpenMode.Append, OpenAccess.Write, OpenShare.Shared)
            If Err.Number = 0 Then
                openedFile = fileNo
                Success = True
            Else
                If j < 5 Then
                    j = j + 1

                    msglog("XMLSave" & Space(5) & "Err.Number = " & Err.Number & ",  Count = " & j & Space(5) & "ResumeNext called", False, True)
                    Sleep(1000)
                Else
                    msglog("XMLSave" & Space(5) & "On Error ResumeNext failed 5 Times, Err.Number = " & Err.Number & ",  Count = " & j, False, True)
                    Success = True
                End If
            End If
        Loop


        ' The normal handler comes back here, so write errors below go to x1.
        On Error GoTo x1

        ' The XML declaration is written only when a new file is started, only for flags 0, 3 and
        ' 4, and never for JSON. Every branch writes version 1.0 and UTF-8. Only FORM29B and
        ' FORM29C under flag 4 get standalone yes; all other cases get no.
        If DelFile Then   'write in temp1
            'print the xml structure
            If Specialxmlflag = 0 Or Specialxmlflag = 3 Or Specialxmlflag = 4 Then   ' 29B
                If json <> 1 Then
                    If Specialxmlflag = 4 And UCase(frmmain.FrmXML.Tag) = "FORMBB" Then
                        PrintLine(fileNo, "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & " standalone=" & Chr(34) & "no" & Chr(34) & "?>")
                    ElseIf Specialxmlflag = 4 And (UCase(frmmain.FrmXML.Tag) = "FORM29B" Or UCase(frmmain.FrmXML.Tag) = "FORM29C") Then
                        PrintLine(fileNo, "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & " standalone=" & Chr(34) & "yes" & Chr(34) & "?>")
                    ElseIf Specialxmlflag = 3 Or Specialxmlflag = 4 Then
                        If Specialxmlflag = 4 Then
                            PrintLine(fileNo, "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & " standalone=" & Chr(34) & "no" & Chr(34) & "?>")
                        Else
                            PrintLine(fileNo, "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & " standalone=" & Chr(34) & "no" & Chr(34) & "?>")
                        End If
                    Else
                        PrintLine(fileNo, "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & " standalone=" & Chr(34) & "no" & Chr(34) & "?>")
                    End If
                End If
            End If
        End If

        ' NoData skips the rows and the whole trailer block, so no block rules are fetched and
        ' Dont_sendtoweb stays False.
        If Not NoData Then
            ' JSON rows come from column 24, trimmed and joined without separators, and are
            ' flushed every 1000 rows. count starts at 1 and is reset to 0 and then raised to 1
            ' after each flush. With 2500 rows, flushes happen after rows 1000 and 2000, and the
            ' last 500 rows are written after the loop.
            If json = 1 Then  'only for jSon
                count = 1
                For i = 1 To cntrow
                    fld1 = fld1 & Trim(msfgxml.get_TextMatrix(i, 24))
                    If count = 1000 Then
                        If GST_Software = 1 Then
                            PrintLine(fileNo, fld1)
                        Else
                            ' Print adds no line break, so for non-GST output the chunks join into
                            ' one continuous text. GST output uses PrintLine, which ends each
                            ' chunk with a line break.
                            Print(fileNo, fld1)   'to skip the empty consecutive line
                        End If
                        fld1 = ""
                        count = 0
                    End If
                    count = count + 1
                Next i
                ' Writes the rows left after the last full chunk, and only when they are not
                ' blank.
                If Trim(fld1) <> "" Then
                    If GST_Software = 1 Then
                        PrintLine(fileNo, fld1)
                    Else
                        Print(fileNo, fld1)   'to skip the empty consecutive line
                    End If
                End If
            Else
                ' XML rows are written from column 7 as they stand, one line per row, without
                ' trimming.
                For i = 1 To cntrow
                    fld1 = msfgxml.get_TextMatrix(i, 7)
                    PrintLine(fileNo, fld1)
                Next i
            End If

            'For Adding Warning and Error in End of xml file
            If Specialxmlflag = 0 Or Specialxmlflag = 3 Or Specialxmlflag = 4 Then   ' for specialxmlflag 0 & 3 & 4 print warnings also in the xml file
                ' True for XML and for non-GST JSON. GST JSON takes the Else branch, which fetches
                ' block rules instead.
                If json <> 1 Or (json = 1 And GST_Software = 0) Then
                    ' The ERROR marker wins over the WARNING marker. The WARNING marker needs
                    ' msfgWarning to have more than its header row. Both markers are written only
                    ' for XML.
                    If msg And ErrorFinal Then
                        If json = 0 Then
                            PrintLine(fileNo, "<!--$ERROR$-->")
                        End If
                    Else
                        If msg And frmmain.msfgWarning.Rows > 1 Then
                            If json = 0 Then
                                PrintLine(fileNo, "<!--$WARNING$-->")
                            End If
                        End If
                    End If
                    ' Trailer text and web flags are fetched only from 2015 onward, when offering
                    ' the file, and only when there is no final error or serious warning.
                    If msg AndAlso ay_First_part >= 2015 Then
                        If Not ErrorFinal And Not SeriousWarningExist Then
                            If Specialxmlflag = 0 Then   'for  Specialxmlflag=0 ----> FORMName is Normal ITR form
                                ' For normal returns FORM becomes ITR-, e.g. FORM1 becomes ITR-1.
                                ' Under flag 4, FormName keeps the tag.
                                FormName = Replace(UCase(FormName), "FORM", "ITR-", 1, -1, CompareMethod.Text)
                            ElseIf Specialxmlflag = 3 Then
                                ' The 3CD form name is FORM followed by the result of the formula
                                ' stored under the 3CDEnteredForm constant.
                                FormName = "FORM" & get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("3CDEnteredForm", ""))
                            End If
                            If json = 0 Then
                                ' For XML the returned text is written after the rows with no
                                ' trailing line break. For JSON the call is made only for its
                                ' effect on the variables passed to it. The later checks of
                                ' Dont_sendtoweb, Digest_GenLog and xml_save_formarrage_block_msg
                                ' depend on what this call leaves in them.
                                Print(fileNo, Return_XMLcomments(FormName, CStr(ay_First_part), Dont_sendtoweb, Digest_GenLog, xml_save_formarrage_block_msg))
                            Else
                                Return_XMLcomments(FormName, CStr(ay_First_part), Dont_sendtoweb, Digest_GenLog, xml_save_formarrage_block_msg)
                            End If
                            ' upload_digestlog makes the final Uploaddigestlog_toweb call happen
                            ' on the exit paths below.
                            If Not Dont_sendtoweb Then
                                upload_digestlog = True
                            End If
                            ' The AvdDigestlog entry from Digest_GenLog is passed through
                            ' AsciiEncrypt and then checked. A False result from
                            ' checkwebconfig_enabled_toupdatetoweb sets uploadtoweb, which is
                            ' passed on to Uploaddigestlog_toweb.
                            c = getArgColVal("AvdDigestlog", Digest_GenLog)
                            c = AsciiEncrypt(c, 1, "XMLSave")
                            If Not checkwebconfig_enabled_toupdatetoweb("", c, False) Then
                                uploadtoweb = 1
                            End If
                            ' An Avdxmlgencnt value of 1 sets getxmldata_fromweb, which is also
                            ' passed to Uploaddigestlog_toweb.
                            E = getArgColVal("Avdxmlgencnt", Digest_GenLog)
                            If Val(E) = 1 Then
                                getxmldata_fromweb = 1
                            End If
                        End If
                    End If
                Else
                    If GST_Software = 1 Then
                        If msg Then
                            If Not ErrorFinal And Not SeriousWarningExist Then
                                ' For GST the bare form name is used, e.g. FORMGSTR1 becomes
                                ' GSTR1. UCase comes first, so the case-sensitive Replace still
                                ' matches.
                                FormName = Replace(UCase(FormName), "FORM", "", 1, -1, CompareMethod.Binary)
                                itr_status = EreturnUpload_RetVal(FormName, CStr(ay_First_part), schema_error)  'updating RC codes for GST

                                ' A blank reply, or one without IPAddress, is logged with
                                ' schema_error and then checked against the text-file rules. A
                                ' usable reply updates the schema block grid instead.
                                If itr_status = "" Or InStr(1, itr_status, "IPAddress", CompareMethod.Text) = 0 Then
                                    SpecialErrorMsgLog("For GST,Schema related webservice returned blank" & Space(10) & "Schema_error: " & schema_error, "XMLSAVE", "", Nothing, True, False, False, False, -1)
                                    If schemablockmsgfromtxt(FormName, CStr(ay_First_part), itr_status) Then 'read from TextMsg File
                                        block = True
                                    End If
                                Else
                                    update_msfgschemablock(FormName, CStr(ay_First_part), itr_status)
                                End If

                                ' Both keys are parsed even from an unusable reply. A blank
                                ' BLOCKMSG means no message and no block.
                                blocktype = getArgColVal("BLOCKTYPE", itr_status)
                                blockmsg = getArgColVal("BLOCKMSG", itr_status)
                                If Trim(blockmsg) <> "" Then
                                    ' BLOCKTYPE rules: with YESNO, answering No cancels the save.
                                    ' ALLOW_XML_SAVE shows
                                    ' the message, saves, and later skips the submit calls. BLOCK
                                    ' shows the message and cancels. Any other value only shows
                                    ' the message.
                                    If UCase(Trim(blocktype)) = "YESNO" Then
                                        If MsgWelrezo("2543", "Msg", blockmsg, "") = MsgBoxResult.No Then
                                            Dont_sendtoweb = True
                                        End If
                                    Else
                                        If UCase(Trim(blocktype)) = "ALLOW_XML_SAVE" Then
                                            MsgWelrezo("1864", "Msg", blockmsg, "")
                                            xml_save_formarrage_block_msg = True
                                        Else
                                            MsgWelrezo("1864", "Msg", blockmsg, "")
                                            If UCase(Trim(blocktype)) = "BLOCK" Then
                                                Dont_sendtoweb = True
                                            End If
                                        End If
                                    End If
                                End If

                                ' In this GST branch Digest_GenLog is not filled by
                                ' Return_XMLcomments, so both entries are read from its initial
                                ' value. uploadtoweb here needs the encrypted value to be
                                ' numerically 1.
                                If Not Dont_sendtoweb Then
                                    upload_digestlog = True
                                End If
                                c = getArgColVal("AvdDigestlog", Digest_GenLog)
                                c = AsciiEncrypt(c, 1, "XMLSave")
                                If Val(c) = 1 Then
                                    uploadtoweb = 1
                                End If
                                E = getArgColVal("Avdxmlgencnt", Digest_GenLog)
                                If Val(E) = 1 Then
                                    getxmldata_fromweb = 1
                                End If
                            End If
                        End If
                    End If
                End If

                ' An office-copy mark in row 1, column 34 of msfg1 raises SeriousWarningExist.
                ' That sends the file to the temp folder later and skips the digest, counters and
                ' submit steps.
                If Not Dont_sendtoweb Then
                    If UCase(Trim(frmmain.msfg1.get_TextMatrix(1, 34))) = "EDITEDINOFFICECOPY" Then
                        SeriousWarningExist = True
                        MsgWelrezo("1942", "", "", "")
                    End If
                End If
            End If
        End If

        ' The file must be closed before the digest step reads it and before MoveFile moves it.
        If fileNo <> 0 Then
            FileClose(fileNo)
        End If
        openedFile = 0

        ' A block from the web rules or the user clears the grid and ends the call. temp1 stays in
        ' CurUserAPPpath.
        If Dont_sendtoweb Then
            Call XML_clear_grid(msfgxml)
            Exit Sub
        Else
            Dont_sendtoweb = False
        End If
        no_upload = ""

        ' With msg False nothing below runs except the final digest-log check. That check cannot
        ' fire, because its flags are set only when msg is True, so temp1 is left for the caller.
        If msg Then

            If Not Last_Web_Flag Then

                If IsFormLoaded("FrmReport", "") Then   ' unload the form if it is loaded earlier
                    frmReport.Visible = False
                    MDIItax.Select()
                    frmReport.fraform1.Visible = False
                End If

                ' Flag 1 resets fldpath to XMLSavePath itself, dropping the file name added
                ' earlier, so the move below targets that exact path.
                If Specialxmlflag = 1 Then
                    fldpath = XMLSavePath
                Else
                    ' A clean save goes through the save dialog, starting from the computed path.
                    ' An error or serious warning sends the file to the system temp folder as
                    ' temp1.
                    If Not ErrorFinal And Not SeriousWarningExist Then
                        If GST_Software = 1 And False Then   'Auto saving
                            fldpath = fs.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path & "\" & Msg1file
                        Else
                            cDialogSave("e-Return (*" & json_name & ")|*" & json_name, fldpath, json_name, Msg1file)    'with jSON added
                            ' Cancelling the dialog returns with temp1 in place and the grid not
                            ' cleared.
                            If fldpath = "" Then
                                Exit Sub
                            End If
                            ' From 2021, clean dialog saves are recorded later through
                            ' Updategeneratedxml_details.
                            If ay_First_part >= 2021 Then
                                Xml_json_file_save = True
                            End If
                        End If
                    Else
                        fldpath = fs.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path & "\temp1" & json_name
                    End If
                End If
            End If

            ' tempFileName tracks which temp file, temp1 or temp2, is finally moved.
            tempFileName = "temp1" & json_name
            If Specialxmlflag = 0 Then    'for Normal ITR
                If ay_First_part >= 2015 Then
                    ' Removes any old temp2 so that only this run's digest output can be moved.
                    DeleteFileNew(CurUserAPPpath & "\temp2" & json_name, "XMLSave", "")
                    If Not ErrorFinal And Not SeriousWarningExist Then
                        ' Digest steps: generate_digest first, then generate_digest2 if the result
                        ' is blank. A non-blank digest is passed to ReplaceDigest to produce
                        ' temp2. If both are blank, generate_digest3 is tried, and on its success
                        ' the code switches to temp2 without calling ReplaceDigest.
                        getSecret_Key(CStr(ay_First_part), secretKey, secretKeyId)
                        digest = generate_digest(CurUserAPPpath & "\" & tempFileName, secretKey, secretKeyId)
                        If Trim(digest) = "" Then
                            digest = generate_digest2(CurUserAPPpath & "\" & tempFileName, secretKey, secretKeyId)
                        End If
                        If Trim(digest) <> "" Then
                            ' Only a successful ReplaceDigest stores the digest to the tax file. A
                            ' False result marks the digest as failed.
                            If ReplaceDigest(CurUserAPPpath & "\" & tempFileName, CurUserAPPpath & "\temp2" & json_name, digest, False, json, replace_status) Then
                                save_digest_to_taxfile(digest)
                                tempFileName = "temp2" & json_name
                            Else
                                digest_failed = True
                            End If
                        Else
                            digest = generate_digest3(CurUserAPPpath & "\" & tempFileName, secretKey, secretKeyId, json)
                            If Trim(digest) <> "" Then
                                save_digest_to_taxfile(digest)
                                tempFileName = "temp2" & json_name
                            Else
                                digest_failed = True
                            End If
                        End If
                    Else
                        digest_failed = True
                    End If
                    ' On failure ReplaceDigest is called with an empty digest and True to produce
                    ' temp2 anyway. The destination moves to the system temp folder, and
                    ' SeriousWarningExist skips counters and submit.
                    If digest_failed Then
                        SeriousWarningExist = True
                        ReplaceDigest(CurUserAPPpath & "\" & tempFileName, CurUserAPPpath & "\temp2" & json_name, "", True, json, replace_status)
                        tempFileName = "temp2" & json_name
                        fldpath = fs.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path & "\" & tempFileName
                    End If
                End If
            End If

            ' Any existing target is deleted first, because FileSystemObject.MoveFile fails when
            ' the destination already exists.
            If fs.FileExists(fldpath) Then
                fs.DeleteFile(fldpath, True)
            End If
            fs.MoveFile(CurUserAPPpath & "\" & tempFileName, fldpath)
            ' Once temp2 has been moved, the leftover temp1 is removed. When temp1 itself was
            ' moved, it is already gone.
            If tempFileName = "temp2" & json_name Then
                DeleteFileNew(CurUserAPPpath & "\temp1" & json_name, "XMLSave", "")
            End If

            ' Counters and records are updated only for saves with no final error and no serious
            ' warning.
            If Not ErrorFinal And Not SeriousWarningExist Then
                If json = 1 Then
                    json_applicable = True
                End If
                If Xml_json_file_save Then
                    Updategeneratedxml_details(fldpath, UCase(FormName), digest)
                End If
                ' For non-GST software, the file-count check runs only when the DLL reports a
                ' nonzero value. It is keyed by txtname(6) with spaces removed.
                If GST_Software <> 1 And CommonObj.get_LessFileCount_fromDll() <> 0 Then
                    Filecountcolname = Replace(Trim(frmmain.txtname(6).Text), " ", "")
                    ValidateLessFileCount(Filecountcolname, True, 0)
                End If

                If Specialxmlflag = 0 Then    'for Normal ITR
                    ' Unregistered non-GST copies either run the extent check or raise
                    ' demoremainEreturn by one, depending on the DLL limit.
                    If UnRegister = True Then
                        If GST_Software <> 1 Then
                            If CommonObj.get_DemoExtentSavingLimit_fromDll() > 0 Then
                                demoExtentCheck("ERETLIMIT", True)
                            Else
                                demoremainEreturn = demoremainEreturn + 1
                            End If
                        End If
                    End If
                    ' ERETLIMIT is counted whether or not the copy is registered.
                    BlockCountSavetoRegFile("ERETLIMIT")
                    StoreUsedFeatureInFile("ITR " & Trim(Replace(itr_alreadyentered, "FORM", "", 1, -1, CompareMethod.Text)) & " e-Return", True)

                    ' A SHOW_XML setting of YES makes the saved file open before it is submitted.
                    If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "SHOW_XML", 0, False, "", False))) = "YES" Then
                        Flag = True
                    End If
                Else
                    ' The 3CD counterpart uses separate limit keys and a separate counter.
                    If Specialxmlflag = 3 Then    'for Special 3CD
                        If UnRegister = True Then
                            If GST_Software <> 1 Then
                                If CommonObj.get_DemoExtentSavingLimit_fromDll() > 0 Then
                                    demoExtentCheck("3CD_ERETLIMIT", True)
                                Else
                                    demoremain_3cd_Ereturn = demoremain_3cd_Ereturn + 1
                                End If
                            End If
                        End If
                        BlockCountSavetoRegFile("3CD_ERETLIMIT")
                    End If
                End If
            End If

            ' Saves with an error or a serious warning skip upload and are only opened, at the
            ' Else at the end.
            If Not ErrorFinal And Not SeriousWarningExist Then

                If Specialxmlflag = 0 Then   'for Normal ITR

                    ' FormName is read back from the saved file, so the checks below use the
                    ' file's own content.
                    ITR_Name = Trim(Get_Info_From_XML(fldpath, "FormName"))

                    If ay_First_part < 2021 Then
                        ' Before 2021, an ITR file whose formula result is 92CD gets message 2204,
                        ' a backup, a cleared grid and the digest-log call, and then ends without
                        ' submitting.
                        If InStr(1, ITR_Name, "ITR", CompareMethod.Text) > 0 And UCase(Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF([GETSTR(ITRDET,CURITR)]=7)?[FORM1GETVALF(@1.00.04.00.00.00IN2)]:[FORM1GETVALF(@1.00.01.00.00.00IN2)]]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2016)?[FORM1GETVALF(@1.00.01.00.00.00IN2)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2019)?[FORM1GETVALF(@1.03.05.00.00.00IN2)]:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(1) seventh proviso)?139:[FORM1GETVALF(@1.04.01.00.00.00IN2)]]]]]"))) = "92CD" Then
                            MsgWelrezo("2204", "", "", "")
                            Xml_FormV_bakup(fldpath)
                            Call XML_clear_grid(msfgxml)
                            If upload_digestlog Or json_applicable Then
                                Uploaddigestlog_toweb(digest, FormName, fldpath, json_applicable, getxmldata_fromweb, uploadtoweb)
                            End If
                            Exit Sub

                        End If
                    End If

                    If InStr(1, ITR_Name, "ITR", CompareMethod.Text) > 0 And (UCase(frmmain.msfg1.get_TextMatrix(2, 4)) = "RECTIFIED" And UCase(Trim(frmmain.msfg1.get_TextMatrix(6, 9))) <> "DEFECTIVE") Then
                    End If

                    ' Upload is blocked by a sysdir setting of NO. Otherwise BlockFeatures and
                    ' then BlockOnlineFeatures are checked in that order, each only while nothing
                    ' has blocked yet.
                    If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), sysdir, 0, False, "", False))) = "NO" Then
                        no_upload = CStr(1)
                    End If
                    If Trim(no_upload) = "1" Then
                        upload_blocked = True
                    End If
                    If Not upload_blocked Then
                        upload_blocked = BlockFeatures("ERETURNUPLOAD", frmforms_form_name, True)
                    End If
                    If Not upload_blocked Then
                        upload_blocked = BlockOnlineFeatures("", fldpath)
                    End If

                    ' When not blocked, any open submit form is closed and xml_file_path is set
                    ' for the submit routine.
                    If Not upload_blocked Then
                        If Flag Then
                            open_XML_Json_File(json, fldpath)
                        End If
                        frmmain.ChkAndUnload_frmEreturnSubmitform()
                        xml_file_path = fldpath
                        ' The checked ERETURN menu item submits unless an ALLOW_XML_SAVE rule was
                        ' seen. The item is then re-enabled and unchecked, so it acts once.
                        If MDIItax.mnuOnlineArray_Chrome(menu_index(MDIItax.mnuOnlineArray_Chrome, "ERETURN")).Checked Then
                            If Not xml_save_formarrage_block_msg Then
                                ChromeEreturnSubmit(xml_file_path)
                            End If
                            MDIItax.mnuOnlineArray_Chrome(menu_index(MDIItax.mnuOnlineArray_Chrome, "ERETURN")).Enabled = True
                            MDIItax.mnuOnlineArray_Chrome(menu_index(MDIItax.mnuOnlineArray_Chrome, "ERETURN")).Checked = False
                        Else
                            If Specialxmlflag = 0 Then
                                ' Without the menu item, submit happens only when
                                ' ChromeVersionValid passes. The path then always backs up, clears
                                ' the grid, logs and returns.
                                If ChromeVersionValid(1, False, False, False, "", False, False, False) Then
                                    If Not xml_save_formarrage_block_msg Then
                                        ChromeEreturnSubmit(xml_file_path)
                                    End If
                                End If
                                Xml_FormV_bakup(fldpath)
                                Call XML_clear_grid(msfgxml)
                                If upload_digestlog Or json_applicable Then
                                    Uploaddigestlog_toweb(digest, FormName, fldpath, json_applicable, getxmldata_fromweb, uploadtoweb)
                                End If
                                Exit Sub
                            End If
                        End If
                    Else
                        ' A blocked upload only opens the file and calls UncheckCurDate.
                        open_XML_Json_File(json, fldpath)
                        UncheckCurDate(1, False, 0, False)
                    End If

                    ' Backup for the normal-return paths that reach this line.
                    Xml_FormV_bakup(fldpath)

                ElseIf Specialxmlflag = 3 Or Specialxmlflag = 4 Then

                    ' For flags 3 and 4, the sysdir setting must be YES to take any submit path.
                    ' Otherwise the file is only opened.
                    If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), sysdir, 0, False, "", False))) = "YES" Then
                        If Specialxmlflag = 4 And UCase(frmmain.FrmXML.Tag) = "FORM3CEB" Then
                            StoreUsedFeatureInFile("3CEB-eRet", False)
                        End If
                        If Specialxmlflag = 3 Then
                            ' frow is zeroed while the formula runs and restored right after the
                            ' branch.
                            saved_frow = frow
                            frow = 0   'to avoid the validation of dependent field like, name of trust is dependent on form no. for calculation.
                            ' The formula result alone picks the branch: a value above 0 only
                            ' opens the file, and anything else saves through
                            ' Ereturn_Formname_Save.
                            If Val(get_result_from_formula(frmmain.msfg1, "S#$X={[MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]}E#[IF($X<2014)?[IF([3CDVAL(@1.00.00.05.00.00IN6)]=)?1:[3CDVAL(@1.00.00.05.00.00IN6)]]:[IF($X>2015)?[IF($X>2022)?0:[IF([3CDVAL(@1.00.00.06.00.00IN3)]=)?[IF([ADD([IF([GETVALF(@0.07.00.00.00.00IN6)]=)?[IF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])]=)?1:]:],[IF([DTDIF([GETVALF(@0.07.00.00.00.00IN6)],19-08-2018)]=0)?:1],[IF([DTDIF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])],19-08-2018)]=0)?:1])]>0)?0:2]:[3CDVAL(@1.00.00.06.00.00IN6)]]]:[IF([3CDVAL(@1.00.00.05.00.00IN6)]=)?[IF([ADD([IF([GETVALF(@0.07.00.00.00.00IN6)]=)?[IF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])]=)?1:]:],[IF([DTDIF([GETVALF(@0.07.00.00.00.00IN6)],24-07-2014)]=0)?:1],[IF([DTDIF([GETSTR(ARGVAL,Original,[GETVALF(@0.06.00.00.00.00IN25)])],24-07-2014)]=0)?:1])]>0)?2:1]:[3CDVAL(@1.00.00.05.00.00IN6)]]]]")) > 0 Then
                                open_XML_Json_File(json, fldpath)
                            Else
                                'no upload for Cancel 3CD
                                If Not xml_save_formarrage_block_msg Then
                                    Ereturn_Formname_Save(Specialxmlflag, fldpath)
                                End If
                            End If
                            frow = saved_frow
                        Else
                            ' FORMBB, XML output and non-GST JSON all go through
                            ' Ereturn_Formname_Save, unless an ALLOW_XML_SAVE rule was seen.
                            If UCase(frmmain.FrmXML.Tag) = "FORMBB" Then
                                If Not xml_save_formarrage_block_msg Then
                                    Ereturn_Formname_Save(Specialxmlflag, fldpath)
                                End If
                            Else
                                If json = 0 Or (GST_Software = 0 And json = 1) Then
                                    If Not xml_save_formarrage_block_msg Then
                                        Ereturn_Formname_Save(Specialxmlflag, fldpath)
                                    End If
                                Else
                                    ' gstr_form is set only for GSTR3B tags. Every other tag
                                    ' passes an empty string to GST_EretrunUploadMethod.
                                    If InStr(1, frmmain.FrmXML.Tag, "GSTR3B", CompareMethod.Text) > 0 Then
                                        gstr_form = "GSTR3B"
                                    End If
                                    'GST Ereturn_Web_upload_Option
                                    If UCase(Trim(GST_EretrunUploadMethod(gstr_form, False))) = "GSP" Then
                                        'eRet Idntification Option in Form option
                                        If FromCmdProc = True Then
                                            ' Finds the identification grid. The value in row 7,
                                            ' column 29 locates a row of msfg1, and the number
                                            ' after + in that row's column 17 picks MSFGsw.
                                            ' Example: ABC+3 gives InStr 4, Mid from 5 gives 3, so
                                            ' MSFGsw(3) is used. With no +, InStr is 0 and the
                                            ' whole text goes to Val.
                                            search_val = Trim(frmmain.msfg1.get_TextMatrix(7, 29))
                                            search_index = searchforindex(frmmain.msfg1, search_val, frmmain.msfg1.Rows - 1, 10, False, 0, "")
                                            Itr_indx = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(search_index, 17)), "+", CompareMethod.Binary)
                                            MsgLine_index = Val(Mid(Trim(frmmain.msfg1.get_TextMatrix(search_index, 17)), Itr_indx + 1))
                                            UpdateAndRemove_eReturnIdentification(MDIItax.MSFG_GST, frmmain.MSFGsw(MsgLine_index), False, "", "")
                                        Else
                                            ' Without FromCmdProc, the frmfbt grid is used when
                                            ' that form is loaded, and the lookup otherwise.
                                            If IsFormLoaded("frmfbt", "") Then
                                                Call UpdateAndRemove_eReturnIdentification(MDIItax.MSFG_GST, frmfbt.msfg1, False, "", "")
                                            Else
                                                search_val = Trim(frmmain.msfg1.get_TextMatrix(7, 29))
                                                search_index = searchforindex(frmmain.msfg1, search_val, frmmain.msfg1.Rows - 1, 10, False, 0, "")
                                                Itr_indx = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(search_index, 17)), "+", CompareMethod.Binary)
                                                MsgLine_index = Val(Mid(Trim(frmmain.msfg1.get_TextMatrix(search_index, 17)), Itr_indx + 1))
                                                UpdateAndRemove_eReturnIdentification(MDIItax.MSFG_GST, frmmain.MSFGsw(MsgLine_index), False, "", "")
                                            End If
                                        End If

                                        If Not xml_save_formarrage_block_msg Then
                                            ' The GSTR3B_OFFSET tag is rewritten in place to its
                                            ' base name and given save type 3; other tags get type
                                            ' 1. Example: FORMGSTR1 gives
                                            ' #jsonfilepath$<path>|#isSaveType$1|#FormName$GSTR1|.
                                            If UCase(frmmain.FrmXML.Tag) = "FORMGSTR3B_OFFSET" Then
                                                frmmain.FrmXML.Tag = Replace(frmmain.FrmXML.Tag, "_OFFSET", "", 1, -1, CompareMethod.Text)
                                                GSTuploadDetails = "#jsonfilepath$" & fldpath & "|" & "#isSaveType$" & "3" & "|" & "#FormName$" & Replace(frmmain.FrmXML.Tag, "FORM", "", 1, -1, CompareMethod.Text) & "|"
                                            Else
                                                GSTuploadDetails = "#jsonfilepath$" & fldpath & "|" & "#isSaveType$" & "1" & "|" & "#FormName$" & Replace(frmmain.FrmXML.Tag, "FORM", "", 1, -1, CompareMethod.Text) & "|"
                                            End If

                                        End If
                                        ' The GSP path ends here. Its digest-log call passes an
                                        ' empty digest, an empty path and json_applicable False.
                                        Xml_FormV_bakup(fldpath)
                                        Call XML_clear_grid(msfgxml)
                                        If upload_digestlog Or json_applicable Then

                                            Uploaddigestlog_toweb("", FormName, "", False, getxmldata_fromweb, uploadtoweb)
                                        End If
                                        Exit Sub

                                    End If
                                    'eRet Idntification Option in Form option
                                    If FromCmdProc = True Then
                                        ' The non-GSP GST path repeats the same identification
                                        ' lookup and then uploads through GST_EreturnUploadWeb,
                                        ' unless an ALLOW_XML_SAVE rule was seen.
                                        search_val = Trim(frmmain.msfg1.get_TextMatrix(7, 29))
                                        search_index = searchforindex(frmmain.msfg1, search_val, frmmain.msfg1.Rows - 1, 10, False, 0, "")
                                        Itr_indx = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(search_index, 17)), "+", CompareMethod.Binary)
                                        MsgLine_index = Val(Mid(Trim(frmmain.msfg1.get_TextMatrix(search_index, 17)), Itr_indx + 1))
                                        UpdateAndRemove_eReturnIdentification(MDIItax.MSFG_GST, frmmain.MSFGsw(MsgLine_index), False, "", "")
                                    Else
                                        If IsFormLoaded("frmfbt", "") Then
                                            Call UpdateAndRemove_eReturnIdentification(MDIItax.MSFG_GST, frmfbt.msfg1, False, "", "")
                                        Else
                                            search_val = Trim(frmmain.msfg1.get_TextMatrix(7, 29))
                                            search_index = searchforindex(frmmain.msfg1, search_val, frmmain.msfg1.Rows - 1, 10, False, 0, "")
                                            Itr_indx = InStr(1, Trim(frmmain.msfg1.get_TextMatrix(search_index, 17)), "+", CompareMethod.Binary)
                                            MsgLine_index = Val(Mid(Trim(frmmain.msfg1.get_TextMatrix(search_index, 17)), Itr_indx + 1))
                                            UpdateAndRemove_eReturnIdentification(MDIItax.MSFG_GST, frmmain.MSFGsw(MsgLine_index), False, "", "")
                                        End If
                                    End If


                                    If Not xml_save_formarrage_block_msg Then
                                        GST_EreturnUploadWeb(fldpath, "", Replace(frmmain.FrmXML.Tag, "FORM", "", 1, -1, CompareMethod.Text))
                                    End If
                                End If
                            End If
                        End If
                    Else
                        open_XML_Json_File(json, fldpath)
                    End If
                    ' Backup for the flag 3 and 4 paths that reach this line.
                    Xml_FormV_bakup(fldpath)
                End If
            Else
                open_XML_Json_File(json, fldpath)
            End If

            ' Clears the export grid on every offered save that reaches this point.
            Call XML_clear_grid(msfgxml)
        End If

        ' The final digest-log call, reached by paths that did not exit earlier, including calls
        ' with msg False.
        If upload_digestlog Or json_applicable Then
            Uploaddigestlog_toweb(digest, FormName, fldpath, json_applicable, getxmldata_fromweb, uploadtoweb)
        End If
        Exit Sub

x1:

        ' Logs the error text with the method name. openedFile is reset to 0 after the normal
        ' close, so the file is never closed twice.
        msglog(Err.Description & Space(10) & "XMLSave", False, True)
        If openedFile <> 0 Then
            FileClose(openedFile)
        End If

    End Sub

End Module
