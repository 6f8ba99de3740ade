' Manages shared use of the billing and intimation Access databases kept in the OtherData
' subfolder of data_folder_path, and fills a bill grid from the bill view. A small binary lock
' file per process records the process tag, the PC name, a timestamp and curdir1, and
' BillInfoOpenedByOtherUser reads and writes it. CheckAndOpenBillinfo checks the folders and
' folder access, checks the lock without writing it, makes sure the database exists through
' BillDBExistCheck, opens conBill for billing, and only then stamps the lock with this PC.
' FillBillDetails maps each column of the selected bill-view row to a target grid cell through the
' Bill_formula table.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

#Region "Declarations"
#End Region

#Region "Methods common for Billing, CheckLokpal & ITR_ISS_BFA"
    ''' <summary>
    ''' Returns True when the selected lock file exists and was stamped on the current day,
    ''' whichever PC stamped it. The flags pick the file in this order: ForRecreation, then
    ''' ForItrMdb, then ForMassPANvalidation = 1, otherwise ConBillInfo.txt. When the lock is not
    ''' held and checkonly is False, the file is stamped with this PC. If an error occurs, it is
    ''' logged and the function returns the value set before the failure.
    ''' </summary>
    Public Function BillInfoOpenedByOtherUser(Optional ByRef checkonly As Boolean = False, Optional ByRef forRestore As String = "", Optional ByRef ForItrMdb As Boolean = False, Optional ByRef AvoidMsg As Boolean = False, Optional ByRef ForRecreation As Boolean = False, Optional ByVal ForMassPANvalidation As Byte = 0) As Boolean
        'Description    :   To know whether billinfo is opened by other user
        'Created On     :   30.09.2003
        'Modified On    :   15.08.2014

        On Error GoTo ERR_HDLR
        'Checkonly = false for updating info(PCName) in the text file ConBillInfo.txt
        'forRestore = "RESTORE"  Used while restroing billinfo
        Dim xpath1 As String
        Dim pc As String
        Dim fs As New Scripting.FileSystemObject
        Dim xfilenum As Integer
        Dim tf As Integer
        ' Ten slots, of which 0 to 3 are used: process tag, PC name, timestamp text and curdir1.
        ' FileGet and FilePut move the whole array, so reading depends on the file having been
        ' written in this same array layout.
        Dim shar(9) As String
        BillInfoOpenedByOtherUser = False
        If ForRecreation Then
            If ITRMISRecreation Then
                xpath1 = data_folder_path & "\OtherData\ITRMISRecreation.txt"
            Else
                ' The recreation file name is appended directly to data_folder_path, as the
                ' literal paths are, so the looked-up value is used with no separator added.
                xpath1 = data_folder_path & GST_saral_Variables("SQLRecreation")
            End If
        Else
            If Not ForItrMdb Then
                If ForMassPANvalidation = 1 Then
                    xpath1 = data_folder_path & "\OtherData\MassPan.txt"
                Else
                    xpath1 = data_folder_path & "\OtherData\ConBillInfo.txt"
                End If
            Else
                xpath1 = data_folder_path & "\OtherData\ConReadPdfInfo.txt"
            End If
        End If
        'xpath1     :   text file(ConBillInfo.txt) path
        'pc         :   For current pcname
        pc = pcname()
        Dim OpeningProcess As String
        Dim FilePcName As String
        If fs.FileExists(xpath1) Then
            xfilenum = FreeFile()
            FileOpen(xfilenum, xpath1, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.Shared)
            ' tf holds the open file number so the error handler can close it; it is reset to 0
            ' after each close, so the handler never closes a file twice.
            tf = xfilenum
            FileGet(xfilenum, shar)
            OpeningProcess = shar(3)
            FilePcName = shar(1)
            Call FileClose(xfilenum)
            tf = 0
            ' The lock counts as held only if it was written on the same calendar day; an older
            ' file is treated as free, returns False and is written over below.
            If DateDiff(DateInterval.Day, CDate(shar(2)), CDate(Format(Now, "dd-MMM-yyyy hh.mm.ss tt"))) = 0 Then
                BillInfoOpenedByOtherUser = True
                ' In restore mode no message is shown; the holder's PC name is passed back through
                ' the ByRef forRestore argument in place of "RESTORE".
                If forRestore = "RESTORE" Then
                    forRestore = shar(1)
                Else
                    If Not AvoidMsg Then
                        If ForRecreation Then
                            Call MsgWelrezo("1176", "odata", shar(1), "")
                        Else
                            If Not ForItrMdb Then
                                If ForMassPANvalidation = 1 Then
                                    ' For mass PAN validation, a lock stamped today by this same
                                    ' PC counts as stale when PANValidation.exe is not running.
                                    ' The function then returns False and exits before the write
                                    ' block, so the file keeps its old stamp.
                                    If UCase(Trim(pc)) = UCase(Trim(FilePcName)) Then
                                        If Not IsExeRunning("PANValidation.exe", curdir1, 0, 0, False, False) Then
                                            BillInfoOpenedByOtherUser = False
                                            fs = Nothing
                                            Exit Function
                                        End If
                                    End If
                                    ' Reached for any other PC, or for this PC while
                                    ' PANValidation.exe is running; the result stays True.
                                    Call MsgWelrezo("1381", "", "", "")
                                Else
                                    Call MsgWelrezo("609", "odata", shar(1), "")
                                End If
                            Else
                                Call MsgWelrezo("610", "odata", shar(1), "")
                            End If
                        End If
                    End If
                End If
            End If
        End If
        If Not BillInfoOpenedByOtherUser Then
            ' A missing lock file, or one from an earlier day, is written here with this PC's
            ' name and the current date.
            If Not checkonly Then
                ' Reached when the file is missing or its stamp is from an earlier day. Opening in
                ' Binary mode with Write access creates a missing file.
                xfilenum = FreeFile()
                FileOpen(xfilenum, xpath1, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared)
                tf = xfilenum
                If ForRecreation Then
                    shar(0) = "Recreation"
                ElseIf Not ForItrMdb Then
                    If ForMassPANvalidation = 1 Then
                        shar(0) = "MassPANValidation"
                    Else
                        shar(0) = "Billinfo"
                    End If
                Else
                    shar(0) = "ReadPdf"
                End If
                shar(1) = pc
                ' This timestamp format is the one CDate parses when the file is read back, and
                ' the same-day test depends on it; the 12-hour clock does not matter because only
                ' the day is compared.
                shar(2) = Format(Now, "dd-MMM-yyyy hh.mm.ss tt")
                shar(3) = curdir1
                FilePut(xfilenum, shar)
                Call FileClose(xfilenum)
                tf = 0
            End If
        End If
        fs = Nothing
        Exit Function
' Logs the error and closes any lock file still open, as recorded in tf.
ERR_HDLR:
        Call msglog(Err.Description & Space(10) & "BillInfoOpenedByOtherUser", False, True)
        If tf <> 0 Then
            Call FileClose(tf)
        End If
    End Function

    ''' <summary>
    ''' Copies the Billinfo.mdb template from curdir1\miscdb when the database is missing; otherwise
    ''' it calls createfieldsbillinfo on the existing file. A freshly copied template does not go
    ''' through createfieldsbillinfo in this call. Errors are logged only.
    ''' </summary>
    Private Sub CheckForBillInfoDB()
        'Description    :   Check Bill Info DB is already exist
        On Error GoTo Err_Handler
        Dim fs As New Scripting.FileSystemObject
        Dim xpath1 As String
        xpath1 = data_folder_path & "\OtherData\Billinfo.mdb"
        If Not fs.FileExists(xpath1) Then
            fs.CopyFile(curdir1 & "\miscdb\Billinfo.mdb", xpath1, True)
        Else
            Call createfieldsbillinfo()
        End If

        fs = Nothing
        Exit Sub
Err_Handler:
        Call msglog(Err.Description & Space(10) & "CheckForBillInfoDB", False, True)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Copies the selected row of frmBill.MSFGViewbill into msfg1. For each view column whose
    ''' header (row 0) matches a Colname in Bill_formula, the Index field locates the target row and
    ''' the ColNo field gives the target column. Headers with no match, or with a null Index or
    ''' ColNo, are skipped.
    ''' </summary>
    Private Sub FillBillDetails(ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
        'Description    :   FILLING BILL DETAILS
        'Created On     :   30.09.2003
        'Modified On    :   17.03.2010
        On Error GoTo ERR_HDLR
        Dim xto As Boolean
        Dim xwd As Short
        Dim coun, coun1, coun2, j As Integer
        Dim xskip As Integer
        Dim val2 As String
        Dim d As Integer
        Dim srt As String
        Dim rstbillform As ADODB.Recordset
        Dim amtindis As String
        rstbillform = New Recordset
        Dim xdone As String = "#"
        rstbillform.Open("select * from Bill_formula", conothers, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        If Not rstbillform.EOF Then
            coun1 = frmBill.MSFGViewbill.Row
            For coun = 0 To frmBill.MSFGViewbill.Cols - 1
                val2 = frmBill.MSFGViewbill.get_TextMatrix(coun1, coun)
                ' Find searches forward from the current record, so each lookup starts again at
                ' the first record. A header with no match leaves the recordset at EOF, and
                ' that column is skipped.
                rstbillform.MoveFirst()
                rstbillform.Find("Colname='" & frmBill.MSFGViewbill.get_TextMatrix(0, coun) & "'")
                If Not rstbillform.EOF AndAlso Not (IsDBNull(rstbillform.Fields("Index").Value) OrElse IsDBNull(rstbillform.Fields("ColNo").Value)) Then
                    amtindis = Trim(CStr(rstbillform.Fields("Index").Value))
                    xwd = CShort(Trim(CStr(rstbillform.Fields("ColNo").Value)))
                    ' An Index containing "*" names a category with an occurrence number after
                    ' "#". For example, "ABC*#2" gives srt "2", j = 2 and amtindis "ABC*". A
                    ' leading ">" after "#" is stripped before Val reads the number.
                    If InStr(1, amtindis, "*", CompareMethod.Binary) > 0 Then
                        coun2 = 0
                        xto = False
                        srt = Mid(amtindis, InStr(1, amtindis, "#", CompareMethod.Binary) + 1)
                        If InStr(1, srt, ">", CompareMethod.Binary) > 0 Then
                            xto = True
                            srt = Mid(srt, 2)
                        Else
                            ' Outside the ">" form, "$" is appended as a segment end, except for a
                            ' blank value in target column 1. For example, "500" becomes "500$",
                            ' and the split below writes "500" to a single row.
                            If xwd = 1 And Trim(val2) = "" Then
                            Else
                                val2 = val2 & "$"
                            End If
                        End If
                        j = Val(srt)
                        amtindis = Mid(amtindis, 1, InStr(1, amtindis, "#", CompareMethod.Binary) - 1)
                        ' Starting from the row searchforcategory returns, the loop walks down
                        ' while column 14 still holds the category key and stops on the (j -
                        ' xskip)th row. With j = 2 and xskip = 0, it stops on the second row of
                        ' the category. If the category is shorter, it stops on the first row past
                        ' it.
                        d = searchforcategory(msfg1, amtindis, 0, 0, "")
                        Do While msfg1.get_TextMatrix(d, 14) = amtindis
                            coun2 = coun2 + 1
                            If coun2 = j - xskip Then
                                Exit Do
                            End If
                            d = d + 1
                        Loop
                    Else
                        d = searchforindex(msfg1, amtindis, 0, 0, False, 0, "")
                    End If
                    ' A result of 0 or less means no target row, so the column writes nothing.
                    If d > 0 Then
                        If xwd = 1 Then
                            If val2 <> "" Then
                                ' Each "$"-terminated segment goes into the next row down,
                                ' starting at d. When column 9 of a row reads "0", rowsel is set
                                ' to that row and addrow is called before the write.
                                If (InStr(1, val2, "$", CompareMethod.Binary) > 0) And (InStr(1, amtindis, "*", CompareMethod.Binary) > 0) Then
                                    Do Until (InStr(1, val2, "$", CompareMethod.Binary) = 0)
                                        If Trim(msfg1.get_TextMatrix(d, 9)) = "0" Then
                                            rowsel = d
                                            addrow(msfg1, 0, False, False, False)
                                        End If
                                        Call msfg1.set_TextMatrix(d, xwd, Mid(val2, 1, InStr(1, val2, "$", CompareMethod.Binary) - 1))
                                        val2 = Mid(val2, InStr(1, val2, "$", CompareMethod.Binary) + 1)
                                        d = d + 1
                                    Loop
                                Else
                                    If Trim(msfg1.get_TextMatrix(d, 9)) = "0" Then
                                        rowsel = d
                                        addrow(msfg1, 0, False, False, False)
                                    End If
                                    Call msfg1.set_TextMatrix(d, xwd, val2)
                                End If
                            Else
                                If (InStr(1, val2, "$", CompareMethod.Binary) > 0) And (InStr(1, amtindis, "*", CompareMethod.Binary) > 0) Then
                                    xskip = xskip + 1
                                    xdone = xdone & CStr(j) & "#"
                                End If
                            End If
                        Else
                            ' For columns other than 1, starred values are split across successive
                            ' rows the same way, but without the column-9 check, and only when the
                            ' occurrence number is not listed in xdone. Other values are written
                            ' whole into the single cell.
                            If (InStr(1, val2, "$", CompareMethod.Binary) > 0) And (InStr(1, amtindis, "*", CompareMethod.Binary) > 0) Then
                                If InStr(1, xdone, "#" & j & "#", CompareMethod.Binary) = 0 Then
                                    Do Until (InStr(1, val2, "$", CompareMethod.Binary) = 0)
                                        Call msfg1.set_TextMatrix(d, xwd, Mid(val2, 1, InStr(1, val2, "$", CompareMethod.Binary) - 1))
                                        val2 = Mid(val2, InStr(1, val2, "$", CompareMethod.Binary) + 1)
                                        d = d + 1
                                    Loop
                                End If
                            Else
                                Call msfg1.set_TextMatrix(d, xwd, val2)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        rstbillform.Close()

        rstbillform = Nothing
        Exit Sub
ERR_HDLR:
        Call msglog(Err.Description & Space(10) & "FillBillDetails", False, True)
        ' On error, the recordset is closed through close_recordsetcommon instead of the normal
        ' Close.
        Call close_recordsetcommon(rstbillform, 0, 0, False)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns True without doing anything when conBill is already open, unless ForItrMdb is set,
    ''' in which case the checks run on every call. The order is: folder checks, lock check without
    ''' writing, database existence, opening conBill (billing only), then stamping the lock.
    ''' Billclose is set True only when that whole sequence completes, and is left unchanged on any
    ''' failure.
    ''' </summary>
    Public Function CheckAndOpenBillinfo(ByRef Billclose As Boolean, Optional ByRef ForItrMdb As Boolean = False, Optional ByRef AvoidMsg As Boolean = False) As Boolean
        'Description    :   SEE THE STATUS OF BILLING DATABASE
        'Modified On    :   17.03.2010
        On Error GoTo ERR_HDLR
        Dim fs As New Scripting.FileSystemObject
        Dim shareres As MsgBoxResult
        Dim shortc As String
        Dim pth As String
        Dim otherPcName As String
        CheckAndOpenBillinfo = True
        Dim blname As String
        If conBill.State = 0 Or ForItrMdb Then
            If Not ForItrMdb Then
                blname = data_folder_path & "\OtherData\Billinfo.mdb"
            Else
                blname = data_folder_path & "\OtherData\ITR.mdb"
            End If
            If fs.FolderExists(data_folder_path) Then
                If fs.FolderExists(data_folder_path & "\OtherData") Then
                    pth = data_folder_path & "\OtherData"
                    ' When read_only_check returns True for OtherData, the user gets sharing
                    ' guidance and the call fails at the end of this branch, whichever message was
                    ' shown.
                    If (read_only_check(pth)) Then
                        If Not ForItrMdb Then
                            If BigFirmLic > 0 Then
                                If MsgWelrezo("1228", "folderpath|processname", data_folder_path & "|", "") = 6 Then
                                    Call Show_help(Me, "", "", "", Get_BKM_OSwise(GetGlobalConstantValue("ShareFolder_Help", "")))
                                End If
                            Else
                                otherPcName = CommonObj.GetPcName_fromdll(blname)
                                ' A UNC path owned by another PC, or a folder isNetworkfold
                                ' reports as "MAP_NET", gets message 1522 with a sharing shortcut.
                                ' Otherwise, Yes and No on message 1521 call the sharing routine
                                ' with (False, True) or (True, False). The folder text drops the
                                ' file name and trailing separator, so "X\OtherData\Billinfo.mdb"
                                ' gives "X\OtherData".
                                If (Mid(blname, 1, 2) = "\\" And UCase(otherPcName) <> UCase(pcname())) Or isNetworkfold(blname) = "MAP_NET" Then
                                    shortc = CreateShortCutforsharing()
                                    MsgWelrezo("1522", "folderpath|pcname|shortcut|processname", Mid(blname, 1, InStrRev(blname, "\") - 1) & "|" & otherPcName & "|" & shortc & "|", "")
                                Else
                                    shareres = MsgWelrezo("1521", "processname|folderpath|softwarename", "|" & Mid(blname, 1, InStrRev(blname, "\") - 1) & "|" & ProductTitle, "")
                                    If shareres = MsgBoxResult.Yes Then
                                        Call ShareWelrezoFolders(False, True)
                                    ElseIf shareres = MsgBoxResult.No Then
                                        Call ShareWelrezoFolders(True, False)
                                    End If
                                End If
                            End If
                        Else
                            ' For the ITR database the same guidance is shown only when AvoidMsg
                            ' is False; the result is False either way.
                            If Not AvoidMsg Then
                                If BigFirmLic > 0 Then
                                    If MsgWelrezo("1228", "folderpath|processname", data_folder_path & "|", "") = 6 Then
                                        Call Show_help(Me, "", "", "", Get_BKM_OSwise(GetGlobalConstantValue("ShareFolder_Help", "")))
                                    End If
                                Else
                                    otherPcName = CommonObj.GetPcName_fromdll(blname)
                                    If (Mid(blname, 1, 2) = "\\" And UCase(otherPcName) <> UCase(pcname())) Or isNetworkfold(blname) = "MAP_NET" Then
                                        MsgWelrezo("1522", "folderpath|pcname|shortcut|processname", Mid(blname, 1, InStrRev(blname, "\") - 1) & "|" & otherPcName & "|" & CreateShortCutforsharing() & "|", "")
                                    Else
                                        shareres = MsgWelrezo("1521", "processname|folderpath|softwarename", "|" & Mid(blname, 1, InStrRev(blname, "\") - 1) & "|" & ProductTitle, "")
                                        If shareres = MsgBoxResult.Yes Then
                                            ShareWelrezoFolders(False, True)
                                        ElseIf shareres = MsgBoxResult.No Then
                                            ShareWelrezoFolders(True, False)
                                        End If
                                    End If
                                End If
                            End If
                        End If


                        CheckAndOpenBillinfo = False
                        fs = Nothing
                        Exit Function
                    End If
                Else
                    ' A missing OtherData folder is created and the checks continue, so the
                    ' database itself can then be created by BillDBExistCheck.
                    Call fs.CreateFolder(data_folder_path & "\OtherData")
                End If
            Else
                If Not AvoidMsg Then
                    Call MsgWelrezo("614", "", "", "")
                End If
                CheckAndOpenBillinfo = False
                fs = Nothing
                Exit Function
            End If
            ' This call only reads the lock, with checkonly True. A stamp from today, including
            ' one from this PC, makes the open fail.
            If BillInfoOpenedByOtherUser(True, "", ForItrMdb, AvoidMsg, False, 0) Then
                CheckAndOpenBillinfo = False
                fs = Nothing
                Exit Function
            End If
            If Not BillDBExistCheck(ForItrMdb, AvoidMsg) Then
                CheckAndOpenBillinfo = False
                fs = Nothing
                Exit Function
            End If
            If Not ForItrMdb Then
                If Not OpenDBConnection_Common(conBill, blname, False, False, -1, False, 0, False, False, "CheckAndOpenBillinfo") Then
                    CheckAndOpenBillinfo = False
                    fs = Nothing
                    Exit Function
                End If
            End If
            ' This second call, with checkonly False, writes this PC's stamp. Because the first
            ' call found the lock free, it normally takes the write path without showing a
            ' message.
            Call BillInfoOpenedByOtherUser(False, "", ForItrMdb, False, False, 0)
            Billclose = True
        End If
        fs = Nothing
        Exit Function
ERR_HDLR:
        CheckAndOpenBillinfo = False
        Call msglog(Err.Description & Space(10) & "CheckAndOpenBillinfo", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Returns True when the database file exists, or when the user agrees to create it and it is
    ''' created. With AvoidMsg set, a missing file returns False without asking. Billing copies the
    ''' template from curdir1\Miscdb with overwrite; ITR uses CreateDBByCopyingTemplateDB.
    ''' </summary>
    Private Function BillDBExistCheck(Optional ByRef ForItrMdb As Boolean = False, Optional ByRef AvoidMsg As Boolean = False) As Boolean
        'Description    :   To Check Billinfo.mdb exist or not
        'Modified On    :   17.03.2010
        On Error GoTo ERR_HDLR
        BillDBExistCheck = True
        Dim fs As New Scripting.FileSystemObject
        Dim ans As String
        Dim xpath1 As String
        If Not ForItrMdb Then
            xpath1 = data_folder_path & "\OtherData\Billinfo.mdb"
        Else
            xpath1 = data_folder_path & "\OtherData\ITR.mdb"
        End If
        If Not fs.FileExists(xpath1) Then
            If Not ForItrMdb Then
                ' InStrRev splits the path. "D\OtherData\Billinfo.mdb" gives the name
                ' "Billinfo.mdb" and the folder "D\OtherData\", with the trailing separator kept
                ' here.
                ans = "Bill database (" & Mid(xpath1, InStrRev(xpath1, "\") + 1) & ") is missing. It was stored in '" & Mid(xpath1, 1, InStrRev(xpath1, "\")) & "' folder." & vbCrLf & vbCrLf & "If backup of the bill database is available, please copy the same to '" & Mid(xpath1, 1, InStrRev(xpath1, "\")) & "' folder and then try again. Otherwise, if you create a bill, a new bill database will be created, taking the required information like starting bill number, etc., from 'Bill Master'." & vbCrLf & vbCrLf & "Do you want to create a new bill database?"
            Else
                ans = "Database file (" & Mid(xpath1, InStrRev(xpath1, "\") + 1) & ") used for storing Intimations data is missing. It was stored in '" & Mid(xpath1, 1, InStrRev(xpath1, "\")) & "' folder." & vbCrLf & "If backup of the '" & Mid(xpath1, InStrRev(xpath1, "\") + 1) & "' is available, please copy the same to '" & Mid(xpath1, 1, InStrRev(xpath1, "\")) & "' folder and then try again. Otherwise, a new database will be created." & vbCrLf & "Do you want to create a new Intimations database?"
            End If

            If Not AvoidMsg Then
                If MsgBoxvb6(ans, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Welrezo") = MsgBoxResult.No Then
                    BillDBExistCheck = False
                    fs = Nothing
                    Exit Function
                End If

                If Not ForItrMdb Then
                    fs.CopyFile(curdir1 & "\Miscdb\Billinfo.mdb", xpath1, True)
                Else
                    CreateDBByCopyingTemplateDB(data_folder_path & "\OtherData\ITR.mdb", "")
                End If
            Else
                BillDBExistCheck = False
                fs = Nothing
                Exit Function
            End If
        End If
        fs = Nothing
        Exit Function
' Any error, including a failed copy, returns False after logging.
ERR_HDLR:
        BillDBExistCheck = False
        Call msglog(Err.Description & Space(10) & "BillDBExistCheck", False, True)
        Exit Function
    End Function
#End Region

End Class
