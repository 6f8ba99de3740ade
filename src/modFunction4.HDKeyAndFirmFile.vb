' Stores and reads back an encrypted key kept in a file under "ST Help", and adds helpers for the
' main grid, the firm/partner PAN import, a command text file for web sign-in, feature gating by
' assessment year, and restoring a minimised sub-window. ReadWriteHDkeyInJpg writes the key
' through a .tmp file and then swaps it in, so the real file is replaced only after a full write.
' The other routines read and set shared module state such as frow, rowsel, colsel,
' sPicMinimizeVariables and sPicMaximizeVariables. Each routine logs errors through msglog instead
' of raising them.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Partial Module modFunction4
	
	''' <summary>
	''' KeyGet=True reads the key into HDKey, otherwise HDKey is written. ForTempFile selects
	''' TempPage333.jpg instead of page333.jpg. A non-blank NetWrk_Path replaces curdir1 as the base
	''' folder.
	''' </summary>
	Public Sub ReadWriteHDkeyInJpg(ByRef HDKey As String, Optional ByRef KeyGet As Boolean = False, Optional ByRef ForTempFile As Boolean = False, Optional ByRef NetWrk_Path As String = "")
        '----,------------,---------,---------,------------------
        'SUB   : ReadWriteHDkeyInJpg
        'DATE  : 15-Jun-17
        '----,------------,---------,---------,------------------

        On Error GoTo LbErr
        Dim fsobj As Scripting.FileSystemObject
        Dim tempFile As String
        Dim HDkeyFile As String
        Dim FileNo1 As Integer
        Dim FileName1 As String
        Dim j As Integer
        Dim Count As Integer
        ' Each text line is 98 characters plus vbLf and vbCr, which exactly fills these 100
        ' characters, so every record holds one line.
        Dim txtContents As New VB6.FixedLengthString(100)
        tempFile = ""
        If ForTempFile = False Then

            If VB.Trim(NetWrk_Path) <> "" Then
                HDkeyFile = NetWrk_Path & "\ST Help\page333.jpg"
            Else
                HDkeyFile = curdir1 & "\ST Help\page333.jpg"
            End If


            ' When writing the normal file and it already exists, tempFile keeps the real name and
            ' the write goes to name.tmp, which is swapped in at the end of the sub.
            If KeyGet = False Then

                fsobj = New Scripting.FileSystemObject
                If fsobj.FileExists(HDkeyFile) Then
                    tempFile = HDkeyFile
                    If fsobj.FileExists(HDkeyFile & ".tmp") Then
                        Call DeleteFileNew(HDkeyFile & ".tmp", "ReadWriteHDkeyInJpg", "")
                    End If
                    HDkeyFile = HDkeyFile & ".tmp"
                End If
                fsobj = Nothing

            End If

        Else

            If VB.Trim(NetWrk_Path) <> "" Then
                HDkeyFile = NetWrk_Path & "\ST Help\TempPage333.jpg"
            Else
                HDkeyFile = curdir1 & "\ST Help\TempPage333.jpg"
            End If


        End If

        If KeyGet = True Then
            fsobj = New Scripting.FileSystemObject
            If fsobj.FileExists(HDkeyFile) Then
                FileNo1 = FreeFile()
                ' Tries the open up to 5 times, because another process may hold the file. Only
                ' the fifth failure is logged, and then HDKey is left unchanged.
                For Count = 1 To 5
                    On Error Resume Next
                    FileOpen(FileNo1, HDkeyFile, OpenMode.Random, OpenAccess.Read, OpenShare.Shared, 500)
                    If Err.Number = 0 Then

                        On Error GoTo LbErr
                        ' j records the open file number so the error handler can close it. It is
                        ' reset to 0 once the file is closed.
                        j = FileNo1
                        FileGet((FileNo1), txtContents.Value, 2, True)
                        ' Record 2 starts with "; ", and the key runs up to the "#$#$#$#" marker.
                        ' For "; ABC#$#$#$#..." InStr gives 6, so Mid(s, 2, 4) is " ABC", which
                        ' trims to "ABC".
                        HDKey = VB.Trim(VB.Mid((txtContents.Value), 2, InStr(1, txtContents.Value, "#$#$#$#") - 2))
                        ' Reading uses Encrypt mode 1, while the writer stores the key with mode
                        ' 0.
                        HDKey = Encrypt((HDKey), 1)
                        FileClose(FileNo1)
                        j = 0
                        Exit For

                    Else
                        If Count = 5 Then
                            msglog(Err.Description & Space(10) & "ReadWriteHDkeyInJpg", False, True)
                        End If
                        On Error GoTo LbErr
                    End If
                Next
            End If
            fsobj = Nothing
        Else

            ' The write happens only when IsFirtsCopyOpen is 1. Otherwise no file is written, and
            ' the later swap finds no .tmp file to move.
            If IsFirtsCopyOpen = 1 Then

                FileNo1 = FreeFile()


                'Replacing False File and Adding Correct HDKey
                FileOpen(FileNo1, HDkeyFile, OpenMode.Random, OpenAccess.ReadWrite, OpenShare.LockWrite, 500)
                j = FileNo1
                FilePut(FileNo1, (txtContents.Value), 1, True)

                txtContents.Value = Left("Many organisations now use computers to produce and organise written material, correspondence, membership lists " & Space(100), 98) & vbLf & vbCr
                FilePut(FileNo1, (txtContents.Value), 1, True)
                txtContents.Value = Left("; " & Encrypt((HDKey), 0) & "#$#$#$# and so on. This guide deals with the most common programme, MSWORD, that is used" & Space(100), 98) & vbLf & vbCr
                FilePut(FileNo1, (txtContents.Value), 2, True)
                txtContents.Value = Left(" on most computers. It is written for people who have not used the programme before and has very basic" & Space(100), 98) & vbLf & vbCr
                FilePut(FileNo1, (txtContents.Value), 3, True)

                txtContents.Value = Left("information about the keyboard and MSWORD. If you have taught yourself to use MSWORD," & Space(100), 98) & vbLf & vbCr
                FilePut(FileNo1, (txtContents.Value), 4, True)

                txtContents.Value = Left(" it may also be useful to you. Your MSWORD programme is called a word-processing package" & Space(100), 98) & vbLf & vbCr
                FilePut(FileNo1, (txtContents.Value), 5, True)

                txtContents.Value = Left(" This means that it is useful for typing and storing letters, articles and anything that consists mainly of words." & Space(100), 98) & vbLf & vbCr
                FilePut(FileNo1, (txtContents.Value), 6, True)


                txtContents.Value = Left(" It is basically a fancy typewriter with a built in filing-system. The more you use your computer the more you will" & Space(100), 98) & vbLf & vbCr
                FilePut(FileNo1, (txtContents.Value), 7, True)


                txtContents.Value = Left("learn about what it can do. This guide contains a few basic things to help you get started. If you have not used a computer " & Space(100), 98) & vbLf & vbCr
                FilePut(FileNo1, (txtContents.Value), 8, True)
                FileClose(FileNo1)
                j = 0
            End If
        End If

        ' Swaps the new file in: the real file becomes .old, the .tmp file takes the real name,
        ' and .old is deleted. Any stale .old file is removed first so that Rename does not fail.
        If ForTempFile = False And KeyGet = False Then
            fsobj = New Scripting.FileSystemObject
            If fsobj.FileExists(HDkeyFile) Then
                If VB.Trim(tempFile) <> "" Then
                    FileName1 = tempFile & ".old"
                    If fsobj.FileExists(FileName1) Then
                        Call DeleteFileNew((FileName1), "ReadWriteHDkeyInJpg", "")
                    End If
                    Rename(tempFile, FileName1)
                    Rename(HDkeyFile, tempFile)
                    If fsobj.FileExists(FileName1) Then
                        Call DeleteFileNew((FileName1), "ReadWriteHDkeyInJpg", "")
                    End If
                End If
            End If
            fsobj = Nothing
        End If

        Exit Sub
LbErr:
        msglog(Err.Description & Space(10) & "ReadWriteHDkeyInJpg", False, True)
        If j <> 0 Then
            FileClose(j)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the permanent-info grid, then evaluates the formula held in the global constant
    ''' "PINFO_Formula_RptWeb" against the main grid. On error it returns the String default.
    ''' </summary>
    Public Function Ret_PINFO_for_RptWeb() As String
        '----,------------,---------,---------,------------------
        'Sub    : Ret_PINFO_for_RptWeb
        'DATE   : 08-03-23
        'Purpose : Report Web
        '----,------------,---------,---------,------------------

        On Error GoTo LbErr

        Call get_Permanent_info((MDIItax.MSFG_Pinfo))

        Ret_PINFO_for_RptWeb = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("PINFO_Formula_RptWeb", ""))

        Exit Function
LbErr:
        msglog(Err.Description & Space(10) & "Ret_PINFO_for_RptWeb", False, True)

    End Function


    ''' <summary>
    ''' Writes cmdLine as the only line of CmdTxtName.txt in the user folder, then returns that
    ''' file's path relative to curdir1\UserData\.
    ''' </summary>
    Public Function Create_CmdTxtFile_ForWinWeb(ByVal cmdLine As String, ByVal CmdTxtName As String) As String
        ''''''*******Used to change command line opening of telvanix for win web authentication....
        '----,------------,---------,---------,------------------
        'Sub    : Create_CmdTxtFile_ForWinWeb
        'DATE   : 14 Jun 2023
        '----,------------,---------,---------,------------------

        On Error GoTo LbErr
  
        Dim FSO As Scripting.FileSystemObject
        ' Index 1 holds the line and index 0 is left empty.
        Dim Res_Line(10) As String
        Res_Line(1) = cmdLine
        FSO = New Scripting.FileSystemObject
        If FSO.FileExists(CurUserAPPpath + "\" + CmdTxtName + ".txt") Then
            FSO.DeleteFile(CurUserAPPpath + "\" + CmdTxtName + ".txt", True)
        End If

        FileReadWrite(CurUserAPPpath + "\" + CmdTxtName + ".txt", False, 10, "", "W", Res_Line, "", Nothing, 0, "", False, False, "Create_CmdTxtFile_ForWinWeb", False, Nothing)
        ' The folder prefix is removed without regard to case. For example, with CurUserAPPpath
        ' "X\UserData\U1", curdir1 "X" and name "cmd", the result is "U1\cmd.txt".
        Create_CmdTxtFile_ForWinWeb = Replace(CurUserAPPpath, curdir1 & "\UserData\", "", 1, -1, CompareMethod.Text) + "\" + CmdTxtName + ".txt"

        FSO = Nothing
        Array.Clear(Res_Line, 0, Res_Line.Length)

        Exit Function
LbErr:
        msglog(Err.Description & Space(10) & "Create_CmdTxtFile_ForWinWeb", False, True)
    End Function

    ''' <summary>
    ''' Returns True only when the user agrees to import firm details for a newly entered PAN and
    ''' the move back to the main window succeeds.
    ''' </summary>
    Public Function GetDetailsFromFirmFileOnPANentry(ByRef msfg1 As AxwingridCAERPV1.Axwingrid) As Boolean
        '----,------------,---------,---------,------------------
        'Sub    : GetDetailsFromFirmFileOnPANentry
        'DATE   : 11 Jun 2023
        'Purpose: Also share this function as per option selected to import firm details
        '----,------------,---------,---------,------------------
        On Error GoTo LbErr

        Dim sArr() As String
        Dim i, arrCnt As Integer
        Dim arrLine As Integer
        Dim curFormFileStatus As String
        Dim ConditionTrue As Boolean
        Dim rowselmain1 As Integer
        Dim VarrLine As String


        rowselmain1 = frow
        'If PAN Entry is not Textbox of PAN and Visible is False then passing of control
        If msfg1.FindForm IsNot frmSal1 Then Exit Function
        If sPicMinimizeVariables <> "" Then Exit Function
        If InStr(1, frmmain.msfg1.get_TextMatrix(rowselmain, 17), "Regdpartnershipfirm", CompareMethod.Text) = 0 Then Exit Function
        If msfg1.get_TextMatrix(rowsel, 8) <> "1.00.01.01.00.00" Then Exit Function
        If VB.Trim(msfg1.get_TextMatrix(rowsel, colsel)) = "" Then Exit Function

        If FileLockedByError = 1 Then Exit Function

        If VB.Trim(frmmain.txtname(6).Text) = "" Then Exit Function
        If VB.UCase(VB.Trim(frmmain.msfg1.get_TextMatrix(0, 30))) = "TRUE" Then Exit Function


        frow = 0

        ' The formula gives a filing status: a number from 0 to 3 for years before 2013, and
        ' otherwise a name such as Original, Revised, Rectified, Defective or Updated Return. Only
        ' "Original" is tested below.
        curFormFileStatus = VB.Trim(ModProcessFormula.get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]"))

        If VB.UCase(VB.Trim(curFormFileStatus)) = "ORIGINAL" Then
            VarrLine = frmmain.msfg1.get_TextMatrix(5, 25)
            ' If the main grid row 5, column 25 already holds an argument for this status, the
            ' import prompt is skipped.
            If GetOrSetArgValue((VarrLine), "%S%" & curFormFileStatus & "%M%", "%E%", "", False, "") <> "" Then
                frow = rowselmain1
                Exit Function
            End If
        End If

        ConditionTrue = False

        ' Checks the rows coded 1.01.01 or 1.01.02. A non-blank entry in column 11 that is absent
        ' from the comma list in column xlFilterNoFill sets ConditionTrue, and this blocks the
        ' prompt. Exit For leaves only the inner loop.
        For arrCnt = 0 To msfg1.Rows - 1
            If InStr(1, ",1.01.01.00.00.00,1.01.02.00.00.00,", "," & VB.Trim(msfg1.get_TextMatrix(arrCnt, 8)) & ",") > 0 Then
                sArr = Split(msfg1.get_TextMatrix(arrCnt, 11), ",")
                If msfg1.get_TextMatrix(arrCnt, 11) = "" Then arrLine = -1 Else arrLine = UBound(sArr)
                For i = 0 To arrLine
                    If VB.Trim(sArr(i)) <> "" Then
                        If InStr(1, "," & VB.Trim(msfg1.get_TextMatrix(arrCnt, xlFilterNoFill)) & ",", "," & VB.Trim(sArr(i)) & ",") = 0 Then
                            ConditionTrue = True
                            Exit For
                        End If
                    End If
                Next
            End If
        Next

        If ConditionTrue = False Then
            ' Spaces are removed before the PAN stored in the main grid is compared with the typed
            ' one, so "AB C" and "ABC" count as the same PAN.
            If Replace(frmmain.msfg1.get_TextMatrix(rowselmain, 2), " ", "") <> Replace(msfg1.get_TextMatrix(rowsel, colsel), " ", "") Then
                ' dontgolostfocus stays True while the message box is open, and it is cleared
                ' after the prompt whatever the user answers.
                dontgolostfocus = True
                If MsgWelrezo("1336", "PAN", VB.Trim(msfg1.get_TextMatrix(rowsel, colsel)), "") = vbYes Then
                    'get in firm to firm_partner form sub table navigation mode....
                    Firm2ParterImport_SubtblnavgnFlg = 1
                    If frmSal1.backtomainwindow(0) Then
                        GetDetailsFromFirmFileOnPANentry = True
                    Else
                        ' If the move back to the main window fails, the sub-table navigation flag
                        ' is cleared again.
                        Firm2ParterImport_SubtblnavgnFlg = 0
                    End If
                End If
                dontgolostfocus = False
            End If
         End If

        frow = rowselmain1
        Erase sArr
        Exit Function
LbErr:
        msglog(Err.Description & Space(10) & "GetDetailsFromFirmFileOnPANentry", False, True)
    End Function

    Public Function Allow_All_Features() As Boolean
        '----,------------,---------,---------,------------------
        'DATE    : 2 jan 2024
        'Purpose : For Unregister version Multiple Pan Adhar link remove and GST and Backup remove for 2022 onwards.
        '----,------------,---------,---------,------------------

        On Error GoTo LbErr

        ' And is evaluated before Or. The test is therefore (no GST and unregistered) Or (GST with
        ' both registration options 0).
        If GST_Software = 0 And UnRegister = True Or ((GST_Software = 1) And (CommonObj.GST_reg_option_fromDll = 0) And (CommonObj.PrevYearGST_reg_option_fromDll = 0)) Then
            ' Mid gives "2024", so the limit is 2022. An assessment year starting in 2022 is
            ' allowed, while 2023 is not.
            If ay_First_part <= Val(Mid("2024-2025", 1, 4)) - 2 Then
                Allow_All_Features = True  ''For All features in GST, ITR, TDS
            End If
        End If


        Exit Function
LbErr:
        msglog(Err.Description & Space(10) & "Allow_All_Features", False, True)

    End Function

    Public Sub MaximizeSWAfterMinimize()
        '----,------------,---------,---------,------------------
        'Sub    : MaximizeSWAfterMinimize
        'DATE   : 17-Jan-2024
        'Purpose : Maximize SW of isFreeze Perticular in-active state....
        '----,------------,---------,---------,------------------
        On Error GoTo LbErr
        Dim sArr() As String
        Dim arrLine As Integer
        Dim FrmNameforMax As String

        FrmNameforMax = ""

        ' Fields 4 and 5 of the pipe-separated string are the saved grid row and column. An empty
        ' or shorter string makes sArr(4) raise an error, and the handler then clears both saved
        ' strings.
        sArr = Split(sPicMaximizeVariables, "|")
        If sPicMaximizeVariables = "" Then
            arrLine = -1
        Else
            arrLine = UBound(sArr)
        End If

        frmmain.msfg1.Row = sArr(4)
        frmmain.msfg1.Col = sArr(5)
        rowsel = frmmain.msfg1.Row
        colsel = frmmain.msfg1.Col


        FrmNameforMax = Trim(frmmain.msfg1.get_TextMatrix(rowsel, 17))
        ' Only the part before the first "+" is kept. For example, "frmA+x" becomes "frmA".
        If InStr(1, FrmNameforMax, "+", CompareMethod.Binary) > 0 Then
            FrmNameforMax = Mid(FrmNameforMax, 1, InStr(1, FrmNameforMax, "+", CompareMethod.Binary) - 1)
        End If

        ' ">er" is appended to proc_stack before the sub-window is reopened for the restored row
        ' and column.
        proc_stack = proc_stack + ">er"
        Call gotosubwindow(frmmain.msfg1, "", FrmNameforMax)

        Erase sArr

        Exit Sub
LbErr:
        sPicMinimizeVariables = ""
        sPicMaximizeVariables = ""
        msglog(Err.Description & Space(10) & "MaximizeSWAfterMinimize", False, True)
    End Sub

End Module
