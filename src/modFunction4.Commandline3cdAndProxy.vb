' Assembles the long argument string handed to a command-line upload step, and prepares
' proxy-aware HTTP objects and a per-session open counter. prepare_commandline_3cd appends tagged
' segments to the caller's string. Each segment is written as $TAG%value$TAG%, so the same marker
' opens and closes the value. Most values come from formulas evaluated against frmmain.msfg1, plus
' module-level state such as xml_file_path, data_folder_path and AssYear. IsServerXmlHttp relies
' on GetProxyAddress to read the current user's Internet Settings, and applies any proxy found to
' a new ServerXMLHTTP object. AddSoftwareOpenCount records each launch as a locked text file in a
' folder keyed by data folder and terminal session.
Imports ADODB
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports MSXML2
Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Module modFunction4

    ''' <summary>
    ''' Appends to ComndLinStr rather than replacing it, so the caller's existing content is kept.
    ''' With otherform True, the form is chosen by frmmain.FrmXML.Tag. Otherwise the form name comes
    ''' from the "3CDEnteredForm" global constant formula. The common segments after the branch are
    ''' written for every form. Any runtime error jumps to L0, which logs the error and leaves
    ''' ComndLinStr holding only the segments appended so far.
    ''' </summary>
    Public Sub prepare_commandline_3cd(ByRef ComndLinStr As String, Optional otherform As Boolean = False)
        On Error GoTo L0

        Dim Form_Val As String
        Dim ErrDesc As String
        Dim Form3CDConstVal As String
        Dim Form3CDH As String
        Dim FormTypeVal As String
        Dim FormDMValue As String
        Dim FormMemNoValue As String
        Dim VerifierNameFinal As String
        Dim FormName As String = ""
        Dim fs As New Scripting.FileSystemObject()
        Form_Val = ""
        Form3CDConstVal = ""
        Form3CDH = ""
        FormTypeVal = ""
        FormDMValue = ""
        FormMemNoValue = ""
        Dim Pagers As String
        Dim Form_SubName As String

        If otherform Then
            Dim FormName1 As String
            ' Comparison is on the trimmed, upper-cased tag. A tag matching none of the five names
            ' appends only the three segments after the branch, with empty form values.
            FormName1 = UCase(Trim(CStr(frmmain.FrmXML.Tag)))
            If FormName1 = "FORM10B" Then
                ' The formula left-pads a five-character membership number with a single 0, so
                ' 12345 becomes 012345; any other length is passed through unchanged.
                FormMemNoValue = Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[FORM1GETVALF(@4.97.09.05.00.00IN2)]}E#[IF([GETSTR(LEN,$X)]=5)?[CONCATSTR(0,$X)]:$X]"))
                Form_Val = "100"
                FormTypeVal = Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2022)?[IF([FORM1GETVALF(@4.95.08.00.00.00IN2)]=Original)?Original:[IF([FORM1GETVALF(@4.95.08.00.00.00IN2)]=Revised)?Revised:]]:[IF([GETSTR(ARGVAL,FORM10B,[GETVALF(@0.06.00.00.00.00IN13)])]=)?Original:Revised]]"))
                Form3CDConstVal = "10B"
                Form3CDH = Form3CDConstVal
                ' This is a string comparison, which orders four-digit years correctly: "2024" >=
                ' "2023" takes the longer "(A.Y. 2023-24 onwards)" label. That label also becomes
                ' the FORMNAMEINSITE value through Form3CDH.
                If ay_First_part >= "2023" Then
                    Form3CDH = Form3CDConstVal & " (A.Y. 2023-24 onwards)"
                    FormName = "FORM " & Form3CDH
                Else
                    FormName = "FORM " & Form3CDConstVal
                End If
                Dim UDIN_NO As String
                UDIN_NO = Trim(get_result_from_formula(frmmain.msfg1, "[FORM1GETVALF(@4.97.09.01.00.00IN2)]"))
                ComndLinStr &= ChromeCmdlineformat(UDIN_NO, "UDIN_VAL", "")
                Pagers = ">Persons not dependent on any Source of Income<"
            ElseIf FormName1 = "FORM10BB" Then
                FormMemNoValue = Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[FORM1GETVALF(@6.05.03.00.00.00IN2)]}E#[IF([GETSTR(LEN,$X)]=5)?[CONCATSTR(0,$X)]:$X]"))
                Form_Val = "103"
                FormTypeVal = Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2022)?[FORM1GETVALF(@6.03.05.05.00.00IN2)]:[IF([GETSTR(ARGVAL,FORM10BB,[GETVALF(@0.06.00.00.00.00IN13)])]=)?Original:Revised]]"))
                Form3CDConstVal = "10BB"
                Form3CDH = Form3CDConstVal
                If ay_First_part >= "2023" Then
                    Form3CDH = Form3CDConstVal & " (A.Y. 2023-24 onwards)"
                    FormName = "FORM " & Form3CDH
                Else
                    FormName = "FORM " & Form3CDConstVal
                End If
                Dim UDIN_NO As String
                ' The formula reads the UDIN from one of two different cells depending on whether
                ' the year prefix exceeds 2021.
                UDIN_NO = Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2021)?[FORM1GETVALF(@6.05.00.14.00.00IN2)]:[FORM1GETVALF(@6.05.00.00.00.00IN2)]]"))
                ComndLinStr &= ChromeCmdlineformat(UDIN_NO, "UDIN_VAL", "")
                Pagers = ">Persons not dependent on any Source of Income<"
            ElseIf FormName1 = "FORM3CEB" Then
                FormMemNoValue = Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[MSGETVALF(92E,@4.01.05.25.00.00IN2)])]=5)?[CONCATSTR(0,[MSGETVALF(92E,@4.01.05.25.00.00IN2)])]:[MSGETVALF(92E,@4.01.05.25.00.00IN2)]]"))
                Form_Val = "104"
                FormTypeVal = Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(ARGVAL,FORM3CEB,[GETVALF(@0.06.00.00.00.00IN13)])]=)?Original:Revised]"))
                Form3CDConstVal = "3CEB"
                Form3CDH = Form3CDConstVal
                FormName = "FORM " & Form3CDConstVal
                Dim UDIN_NO As String
                UDIN_NO = Trim(get_result_from_formula(frmmain.msfg1, "[MSGETVALF(92E,@4.01.05.13.00.00IN2)]"))
                ComndLinStr &= ChromeCmdlineformat(UDIN_NO, "UDIN_VAL", "")
                Pagers = ">Persons with Business"
            ElseIf FormName1 = "FORM29B" Then
                FormMemNoValue = Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[MSGETVALF(mat,@6.01.05.25.00.00IN3)])]=5)?[CONCATSTR(0,[MSGETVALF(mat,@6.01.05.25.00.00IN3)])]:[MSGETVALF(mat,@6.01.05.25.00.00IN3)]]"))
                Form_Val = "101"
                FormTypeVal = Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(ARGVAL,FORM29B,[GETVALF(@0.06.00.00.00.00IN13)])]=)?Original:Revised]"))
                Form3CDConstVal = "29B"
                Form3CDH = Form3CDConstVal
                FormName = "FORM " & Form3CDConstVal
                Dim UDIN_NO As String
                UDIN_NO = Trim(get_result_from_formula(frmmain.msfg1, "[MSGETVALF(MAT,@6.01.04.00.01.00IN3)] "))
                ComndLinStr &= ChromeCmdlineformat(UDIN_NO, "UDIN_VAL", "")
                Pagers = ">Persons with Business"
            ElseIf FormName1 = "FORM29C" Then
                FormMemNoValue = Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([GETSTR(LEN,[MSGETVALF(AMT,@6.01.05.25.00.00IN3)])]=5)?[CONCATSTR(0,[MSGETVALF(AMT,@6.01.05.25.00.00IN3)])]:[MSGETVALF(AMT,@6.01.05.25.00.00IN3)]]:[IF([3CDVAL(@4.01.05.25.00.00IN2)]=)?[IF([PINFOVAL(@1.01.02.00.00.00IN1)]=)?[PINFOVAL(@1.01.01.00.00.00IN3)]:]:[3CDVAL(@4.01.05.25.00.00IN2)]]]"))
                Form_Val = "102"
                FormTypeVal = Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[IF([GETSTR(ARGVAL,FORM29C,[GETVALF(@0.06.00.00.00.00IN13)])]=)?Original:Revised]:]"))
                Form3CDConstVal = "29C"
                Form3CDH = Form3CDConstVal
                FormName = "FORM " & Form3CDConstVal
                Dim UDIN_NO As String
                UDIN_NO = Trim(get_result_from_formula(frmmain.msfg1, "[MSGETVALF(AMT,@6.01.04.00.01.00IN3)] "))
                ComndLinStr &= ChromeCmdlineformat(UDIN_NO, "UDIN_VAL", "")
                Pagers = ">Persons with Business"
            End If
            ' These three segments are only added for the other-form branch. The 3CD branch
            ' instead writes GC_3CD_CA_MEMNO.
            ComndLinStr = ComndLinStr & "$MSG_ID%" & Form_Val & "$MSG_ID%"
            ComndLinStr = ComndLinStr & "$GC_OTHERS_MEMNO%" & FormMemNoValue & "$GC_OTHERS_MEMNO%"
            ComndLinStr = ComndLinStr & "$TAXFORMPAGE%" & Pagers & "$TAXFORMPAGE%"
        Else
            ' For years after 2016 the filing type is taken straight from a 3CD cell. Older years
            ' fall back to nested original/revised checks.
            FormTypeVal = Trim(get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2016)?[3CDVAL(@4.01.05.10.05.00IN2)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([GETVALF(@0.07.00.00.00.00IN6)]=)?[IF([IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[IF([FORM1GETVALF(@6.99.47.00.00.00IN3)]=)?[IF([FORM1GETVALF(@6.99.48.00.00.00IN3)]=)?:1]:1]:[FORM1GETVALF(@1.06.03.00.00.00IN2)]]=)?Original:Revised]:Revised]:[IF([GETVALF(@0.07.00.00.00.00IN6)]=)?Original:Revised]]]"))
            FormName = "Form " & get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("3CDEnteredForm", "")) & "-3CD"
            Form3CDH = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("3CDEnteredForm", "")) & "-3CD"
            ' For 3CD, the upload name and the on-site name are the same value, built as the
            ' evaluated form name plus "-3CD".
            Form3CDConstVal = Form3CDH
            FormMemNoValue = Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[3CDVAL(@4.01.05.25.00.00IN2)])]=5)?[CONCATSTR(0,[3CDVAL(@4.01.05.25.00.00IN2)])]:[3CDVAL(@4.01.05.25.00.00IN2)]]"))
            ' Evaluates the same padding formula as FormMemNoValue above, so GC_3CD_CA_MEMNO and
            ' CA_MEMNO carry equal values.
            ComndLinStr = ComndLinStr & "$GC_3CD_CA_MEMNO%" & Trim(get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[3CDVAL(@4.01.05.25.00.00IN2)])]=5)?[CONCATSTR(0,[3CDVAL(@4.01.05.25.00.00IN2)])]:[3CDVAL(@4.01.05.25.00.00IN2)]]")) & "$GC_3CD_CA_MEMNO%"
            Dim UDIN_NO As String
            UDIN_NO = Trim(get_result_from_formula(frmmain.msfg1, "[3CDVAL(@4.01.05.12.00.00IN2)]"))
            ComndLinStr &= ChromeCmdlineformat(UDIN_NO, "UDIN_VAL", "")
        End If
        ComndLinStr = ComndLinStr & "$XMLPATH%" & xml_file_path & "$XMLPATH%"
        ' The signature path is the XML file's parent folder joined to whatever DSfile_exists
        ' returns for the assessee name, taken from txtname(6) with all spaces removed.
        ComndLinStr = ComndLinStr & "$DSCPATH%" & fs.GetParentFolderName(xml_file_path) & "\" & DSfile_exists(False, xml_file_path, (Replace(Trim(frmmain.txtname.Item(6).Text), " ", ""))) & "$DSCPATH%"
        ComndLinStr = ComndLinStr & "$CA_MEMNO%" & FormMemNoValue & "$CA_MEMNO%"
        ComndLinStr = ComndLinStr & "$COMBO_FORM_SELECT%" & FormName & "$COMBO_FORM_SELECT%"
        ' Takes characters 1–5 and from character 8 onward of the year field, so a value shaped
        ' like 2023-2024 gives 2023-24.
        ComndLinStr = ComndLinStr & "$AY_FROM_FILE%" & Trim(get_result_from_formula(frmmain.msfg1, "[CONCATSTR([MID([GETVALF(@0.01.00.00.00.00IN3)],1,5)],[MID([GETVALF(@0.01.00.00.00.00IN3)],8)])]")) & "$AY_FROM_FILE%"
        ComndLinStr = ComndLinStr & "$FORMNAMETOUPLOAD%" & Form3CDConstVal & "$FORMNAMETOUPLOAD%"
        ' FormTypeVal already holds an evaluated result, and here it is passed through the formula
        ' evaluator a second time before trimming.
        ComndLinStr = ComndLinStr & "$FILINGTYPE%" & Trim(get_result_from_formula(frmmain.msfg1, FormTypeVal)) & "$FILINGTYPE%"
        ComndLinStr = ComndLinStr & "$DATA_FOLDER_PATH%" & data_folder_path & "$DATA_FOLDER_PATH%"
        ' Spaces are removed from the PAN inside the formula, and the result is then upper-cased
        ' and trimmed.
        ComndLinStr = ComndLinStr & "$PAN_ASSESSEE%" & Trim(UCase(get_result_from_formula(frmmain.msfg1, "[REPLACE([GETVALF(@0.01.00.00.00.00IN9)]|&| |&|)]"))) & "$PAN_ASSESSEE%"
        ComndLinStr = ComndLinStr & "$MEMSHIPNO_FORM_TAXFILE%" & frmmain.msfg1.TextMatrix(5, 6) & "$MEMSHIPNO_FORM_TAXFILE%" 'Membership No in the tax Project File
        ' Literal text is run through get_result_from_formula, so these fixed strings are written
        ' as the evaluator returns them.
        ComndLinStr = ComndLinStr & "$GC_LISTOFCA_ACTVESTAUS_STR%" & Trim(get_result_from_formula(frmmain.msfg1, "Active")) & "$GC_LISTOFCA_ACTVESTAUS_STR%"
        ComndLinStr = ComndLinStr & "$GC_ERETURNUPLOAD_FORMNAMESINWEB%" & Trim(get_result_from_formula(frmmain.msfg1, "|FORM3CA|FORM3CB|FORM29B|FORM10B|FORM3CEB|FORM10BB|FORM29C|")) & "$GC_ERETURNUPLOAD_FORMNAMESINWEB%"
        ComndLinStr = ComndLinStr & "$GC_ADDCA_SUCCESSURL_STR%" & Trim(get_result_from_formula(frmmain.msfg1, "CA has been added successfully to your profile")) & "$GC_ADDCA_SUCCESSURL_STR%"
        ComndLinStr = ComndLinStr & "$GC_ADDCA_MEMNO_VALSTR%" & Trim(get_result_from_formula(frmmain.msfg1, "The membership number is not registered with eFiling application")) & "$GC_ADDCA_MEMNO_VALSTR%"
        ComndLinStr = ComndLinStr & "$AY%" & AssYear & "$AY%"
        ComndLinStr = ComndLinStr & "$GC_VERIFIERPAN_ITR%" & Replace(Trim(get_result_from_formula(frmmain.msfg1, "S#$X={[FORM1GETVALF(@1.00.05.02.00.00IN4)]},$Y={[GETVALF(!@0.01.00.00.00.00IN9)]},$Z={[FORM1GETVALF(@6.30.05.00.00.00IN2)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[IF([INSTR(1,[FORM1GETVALF(@1.03.03.00.00.00IN17)],+)]>0)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$Z:[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2018)?[IF([GETSTR(IO,[FORM1GETVALF(@6.30.01.00.00.00IN20)]IN2)]=O)?[IF([GETSTR(IO,[FORM1GETVALF(@6.30.05.00.00.00IN20)]IN2)]=O)?$Y:$Z]:$Z]:[IF([INSTR(1,[FORM1GETVALF(@6.30.01.00.00.00IN12)],2)]>0)?[IF([INSTR(1,[FORM1GETVALF(@6.30.05.00.00.00IN12)],2)]>0)?$Y:$Z]:$Z]]:$Z]]:[IF([GETVALF(!@0.01.00.00.00.00IN14)]=Individual)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@6.55.05.00.00.00IN20)],,±C±,,±C±,,0)],,^2|,,^,,0)]=1)?$Z:$Y]:$Z]]:[IF(@0.01.00.00.00.00IN14=Individual)?[IF([MIDSTR([MIDSTR([FORM1GETVALF(@1.00.17.12.00.00IN20)],,±C±,,±C±,,0)],,^4|,,^,,0)]=1)?$X:[IF([INSTR(1,[FORM1GETVALF(@1.00.05.02.00.00IN12)],2)]>0)?[IF([INSTR(1,[FORM1GETVALF(@1.00.05.02.00.00IN12)],4)]>0)?$Y:$X]:$X]]:$X]]")), " ", "") & "$GC_VERIFIERPAN_ITR%"
        VerifierNameFinal = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("VerifierName_Formula", ""))
        ComndLinStr = ComndLinStr & "$VERIFIERNAME_FORMULA%" & Trim(VerifierNameFinal) & "$VERIFIERNAME_FORMULA%"

        ' The closing marker sits inside the parenthesised literal, so the segment still ends up
        ' wrapped in the same tag as the others.
        ComndLinStr = ComndLinStr & "$GC_ApproveWorklist_SuccessURL1%" & ("has been uploaded and the Transaction ID is :$GC_ApproveWorklist_SuccessURL1%")
        ComndLinStr = ComndLinStr & "$GC_ApproveWorklist_SuccessURL2%" & "An e-mail confirming the successful submission of the Form" & "$GC_ApproveWorklist_SuccessURL2%"
        ComndLinStr = ComndLinStr & "$FORMNAMEINSITE%" & Form3CDH & "$FORMNAMEINSITE%"
        ' Reads the AUTO_AUDIT_DOWNLOAD setting from MsfgInter(0) and sends it upper-cased.
        ComndLinStr = ComndLinStr & "$AUDIT_DWND%" & UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "AUTO_AUDIT_DOWNLOAD", 0, False, "", False))) & "$AUDIT_DWND%"
        fs = Nothing
        ' xml_file_path is cleared on both the success and error paths. Every call therefore needs
        ' it set again beforehand.
        xml_file_path = ""
        Exit Sub
L0:
        fs = Nothing
        xml_file_path = ""
        ErrDesc = Err.Description + Space(10) + "prepare_commandline_3cd_eh"
        Call msglog(ErrDesc, False, True)
    End Sub

    ''' <summary>
    ''' Counts launches by creating one file per launch. The base name and counter come from the
    ''' data folder's name, and the terminal session id keeps concurrent sessions apart.
    ''' </summary>
    Public Sub AddSoftwareOpenCount()
        On Error GoTo L0

        Dim strFolderPathnoID As String
        Dim fs As Scripting.FileSystemObject
        Dim newfilepath As String
        Dim newSoftwareInstruction(1) As String
        Dim swOpencounter As Integer
        Dim strTerminalSId As String
        Dim confName As String

        fs = New Scripting.FileSystemObject()
        strFolderPathnoID = GetFolderName(Miscdb_Folder_Path)
        If InStr(1, strFolderPathnoID, "_#") > 0 Then
            ' A folder name such as Data_#3 gives counter 3 and base name Data. Val makes a
            ' non-numeric suffix yield 0.
            swOpencounter = CInt(Val(Mid(strFolderPathnoID, InStr(1, strFolderPathnoID, "_#") + 2)))
            strFolderPathnoID = Mid(strFolderPathnoID, 1, InStr(1, strFolderPathnoID, "_#") - 1)
        Else
            swOpencounter = 1 ' Not including the initial open count 
        End If
        strTerminalSId = TerminalServerSessionId(0)
        strFolderPathnoID = strFolderPathnoID & "_" & strTerminalSId
        confName = curdir1 & "\SWopenCount\" & strFolderPathnoID
        ' Removes any plain file occupying the counter folder's path, so the folder can be created
        ' there.
        If fs.FileExists(confName) Then
            DeleteFileNew(confName, "AddSoftwareOpenCount", "")
        End If
        If Not fs.FolderExists(confName) Then
            If CreateFolderRecursive(confName) = False Then
                ' Failing to create the counter folder ends the program through endProg.
                Call endProg("AddSoftwareOpenCount Folder: " & confName, False, False)
            End If
        End If
        newfilepath = confName & "\" & CStr(swOpencounter) & ".txt"
        ifreeSWOPENLockfile = FreeFile()
        ' The file stays open after this procedure returns, and its number is kept in
        ' ifreeSWOPENLockfile, so the write lock lasts as long as that file number is open. An
        ' existing file of the same counter name is opened in place rather than recreated.
        FileOpen(ifreeSWOPENLockfile, newfilepath, OpenMode.Binary, OpenAccess.Write, OpenShare.LockWrite)
        newSoftwareInstruction(0) = Format(Now(), "dd-MMM-yyyy hh.mm.ss tt")
        FilePut(ifreeSWOPENLockfile, newSoftwareInstruction)

        Exit Sub
L0:
        ' On error the stored file number is reset to 0, and the folder name and file path are
        ' logged for context.
        ifreeSWOPENLockfile = 0
        SpecialErrorMsgLog(Err.Description, "AddSoftwareOpenCount", strFolderPathnoID & "," & newfilepath, Nothing, True, True, False, False, -1)
    End Sub

    ''' <summary>
    ''' Returns 1 when the ServerXMLHTTP object is created and configured, and 2 on any error.
    ''' Errors are also appended to schema_error between $%$ markers and logged. objXmlHttp is
    ''' assigned through ByRef, so the caller receives the new object.
    ''' </summary>
    Public Function IsServerXmlHttp(ByRef objXmlHttp As Object, Optional ByVal timeout As Integer = 10000, Optional ByRef schema_error As String = "") As Byte
        On Error GoTo L0
        Dim retVal As Byte = 0
        Dim uProxy As String
        uProxy = GetProxyAddress(schema_error)
        objXmlHttp = New ServerXMLHTTP
        If Trim(uProxy) <> "" Then
            If (UCase(Trim(GetHTTPpart(schema_error))) = "HTTP://") Then
                ' Mode 2 of setProxy sets an explicit proxy server, here with an empty bypass
                ' list.
                objXmlHttp.setProxy(2, "http=" & uProxy, "")
            Else
                objXmlHttp.setProxy(2, "https=" & uProxy, "")
            End If
        End If
        ' The same value in milliseconds applies to resolve, connect, send and receive. The
        ' default 10000 allows ten seconds for each.
        objXmlHttp.setTimeouts(timeout, timeout, timeout, timeout)
        Return 1
L0:
        retVal = 2
        schema_error = schema_error + Space(10) + "$%$ Proc: IsServerXmlHttp  Error :" + Err.Description + " $%$"
        Call msglog(Err.Description + Space(10) + "IsServerXmlHttp", False, True)
        Return retVal

    End Function

    ''' <summary>
    ''' Returns the ProxyServer value only when ProxyEnable reads as 1 and the server string
    ''' contains a colon, as in host:port. Every other case, including registry errors, returns the
    ''' empty string set at the start. Errors are appended to schema_error in the same $%$ format as
    ''' IsServerXmlHttp.
    ''' </summary>
    Public Function GetProxyAddress(Optional ByRef schema_error As String = "") As String
        Dim RetStr As String
        GetProxyAddress = ""
        RetStr = ""
        On Error GoTo L0
        If Val(regQuery_A_Key(&H80000001, "Software\Microsoft\Windows\CurrentVersion\Internet Settings", "ProxyEnable", schema_error)) = 1 Then
            RetStr = regQuery_A_Key(&H80000001, "Software\Microsoft\Windows\CurrentVersion\Internet Settings", "ProxyServer", schema_error)
            If InStr(1, RetStr, ":") > 0 Then
                Return RetStr
            End If
        End If
        Exit Function
L0:
        schema_error = schema_error + Space(10) + "$%$ Proc: GetProxyAddress   Error :" + Err.Description + " $%$"
        Call msglog(Err.Description + Space(10) + "GetProxyAddress", False, True)
    End Function
End Module
