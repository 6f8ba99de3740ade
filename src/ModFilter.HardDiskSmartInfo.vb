' Gathers machine and workbook facts for a licensing and data-entry module: it queries a disk over
' SMART, checks the Windows platform, folds a disk serial into a short key, runs shell commands
' through a throwaway batch file, counts same-day repair log entries, steps and matches grid
' cells, and decides whether a tax return may go ahead without Form 3CD. Most routines use VB's On
' Error GoTo to log the error text plus the routine name through msglog and then return the type's
' default (False, 0, "" or Nothing). GetHardDiskKey depends on ConvertToHDDKey, and NextCell and
' MatchCellValue are meant to be called in turn by a grid search loop.
Imports Microsoft.Win32.SafeHandles
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module ModFilter


    ''' <summary>
    ''' Succeeds when DeviceIoControl returns nonzero; the version data written into lpVersionParams
    ''' is thrown away, so only the success flag reaches the caller.
    ''' </summary>
    Private Function SmartGetVersion(ByVal hDrive As Integer) As Boolean
        On Error GoTo es
        Dim dwBytesReturned As Integer
        Dim lpVersionParams As GETVERSIONOUTPARAMS
        lpVersionParams = Nothing
        SmartGetVersion = DeviceIoControl(hDrive, DFP_GET_VERSION, IntPtr.Zero, 0, lpVersionParams, Len(lpVersionParams), dwBytesReturned, IntPtr.Zero) <> 0
        Exit Function
es:
        msglog(Err.Description & Space(10) & "SmartGetVersion")
    End Function
    ''' <summary>
    ''' Despite the name, the features register is loaded with SMART_ENABLE_SMART_OPERATIONS, so the
    ''' result is only whether the driver accepted that command.
    ''' </summary>
    Private Function SmartCheckEnabled(ByVal hDrive As Integer, ByRef drvNumber As IDE_DRIVE_NUMBER) As Boolean
        On Error GoTo es
        Dim dwBytesReturned As Integer, sciip As SENDCMDINPARAMS, sciop As SENDCMDOUTPARAMS
        sciip = Nothing : sciop = Nothing
        sciip.cBufferSize = 0  'no Input buffer
        sciip.irDriveRegs.bFeaturesReg = SMART_ENABLE_SMART_OPERATIONS
        sciip.irDriveRegs.bSectorCountReg = 1
        sciip.irDriveRegs.bSectorNumberReg = 1
        sciip.irDriveRegs.bCylLowReg = SMART_CYL_LOW
        sciip.irDriveRegs.bCylHighReg = SMART_CYL_HI
        sciip.irDriveRegs.bDriveHeadReg = &HA0
        ' On pre-NT platforms the drive is also selected through the head register: an odd drive
        ' number sets bit 4 (&HA0 becomes &HB0), while an even one leaves &HA0 unchanged.
        If Not IsWinNT4Plus() Then
            sciip.irDriveRegs.bDriveHeadReg = sciip.irDriveRegs.bDriveHeadReg Or ((drvNumber And 1) * &H10)
        End If
        sciip.irDriveRegs.bCommandReg = IDE_EXECUTE_SMART_FUNCTION
        sciip.bDriveNumber = drvNumber
        SmartCheckEnabled = (DeviceIoControl(hDrive, DFP_SEND_DRIVE_COMMAND, sciip, Marshal.SizeOf(sciip) - 4, sciop, Marshal.SizeOf(sciop) - 4, dwBytesReturned, 0) <> 0)

        Exit Function
es:
        msglog(Err.Description & Space(10) & "SmartCheckEnabled")
    End Function
    ''' <summary>
    ''' Platform id 2 is the Win32 NT family, so this is True only for NT 4.0 or later; if
    ''' GetVersionEx does not return 1, the result stays False.
    ''' </summary>
    Private Function IsWinNT4Plus() As Boolean
        On Error GoTo es
        Dim osvi As filemodule.OSVERSIONINFO
        osvi = Nothing
        osvi.dwOSVersionInfoSize = Len(osvi)
        If GetVersionEx(osvi) = 1 Then
            IsWinNT4Plus = (osvi.dwPlatformId = 2) And (osvi.dwMajorVersion >= 4)
        End If
        Exit Function
es:
        msglog(Err.Description & Space(10) & "IsWinNT4Plus")
    End Function
    ''' <summary>
    ''' Swaps each adjacent byte pair in place, so the caller's array is changed as well as copied.
    ''' Example: {1,2,3,4} becomes {2,1,4,3}. An odd-length array fails at b(q + 1) on the last
    ''' pass, the error is logged, and Nothing is returned with the earlier swaps already applied.
    ''' </summary>
    Private Function SwapBytes(ByRef b() As Byte) As Byte()
        On Error GoTo es
        Dim temp As Byte, q As Integer
        For q = LBound(b) To UBound(b) Step 2
            temp = b(q)
            b(q) = b(q + 1)
            b(q + 1) = temp
        Next
        Return VB6.CopyArray(b)
es:
        msglog(Err.Description & Space(10) & "SwapBytes")
    End Function

    ''' <summary>
    ''' Builds the key from the primary master's serial. A serial under 6 characters gives "". One
    ''' of 6 to 8 characters is passed straight to REG_KEY_CRYPT_InDll, and that result is padded
    ''' with "A" or truncated to exactly 8 characters. Longer serials are first folded by
    ''' ConvertToHDDKey and then passed to the same call.
    ''' </summary>
    Private Function GetHardDiskKey() As String
        On Error GoTo es
        Dim tempStr As String
        tempStr = ""
        Dim ss, st As String
        st = ""
        ss = GetHarddiskSlNo(tempStr, IDE_DRIVE_NUMBER.PRIMARY_MASTER)
        If Len(ss) < 6 Then
            GetHardDiskKey = ""
            Exit Function
        End If
        If Len(ss) <= 8 Then
            st = CommonObj.REG_KEY_CRYPT_InDll(ss, 0)
            GetHardDiskKey = Mid$(st & "AAAAAAAA", 1, 8)
            Exit Function
        End If

        st = ConvertToHDDKey(ss)

        st = CommonObj.REG_KEY_CRYPT_InDll(st, 0)
        GetHardDiskKey = st

        Exit Function
es:
        tempStr = Err.Description & Space(10) & "GetHardDiskKey"
        msglog(tempStr)
    End Function

    ''' <summary>
    ''' Keeps the serial's last four characters and folds all the earlier characters into four
    ''' accumulators, chosen by position mod 4. The result is those four characters plus a1 to a4,
    ''' so it is 8 characters long. Input shorter than 4 characters makes the first Mid call fail,
    ''' and the error handler then returns "".
    ''' </summary>
    Private Function ConvertToHDDKey(ByRef HardislSlNo As String) As String
        On Error GoTo es
        Dim tempstr As String, LP As Integer
        Dim a1, a2, a3, a4 As String
        Dim d, NewVal As Integer
        tempstr = Mid$(HardislSlNo, Len(HardislSlNo) - 3)
        Dim TempHdkey As String

        TempHdkey = Mid$(HardislSlNo, 1, Len(HardislSlNo) - 4)
        a1 = "A"

        a2 = "A"
        a3 = "A"
        a4 = "A"
        Do While TempHdkey <> ""
            d = Asc(Mid(TempHdkey, 1, 1))
            If Len(TempHdkey) > 1 Then
                TempHdkey = Mid(TempHdkey, 2)
            Else
                TempHdkey = ""
            End If
            ' Each step sets NewVal = Asc(accumulator) + LP² + constant + d × multiplier, mod 36.
            ' Example: the first character "W" (87) with a1 = "A" gives 65 + 0 + 14 + 609 = 688,
            ' and 688 mod 36 = 4, which becomes "E". Values 26 to 35 become the digits "0" to "9"
            ' instead, and the next pass uses that digit's character code.
            If LP Mod 4 = 0 Then
                NewVal = Asc(a1) + (LP * LP) + 14 + (d * 7)
                NewVal = NewVal Mod 36
                If NewVal < 26 Then
                    NewVal = NewVal + 65
                    a1 = Chr(NewVal)
                Else
                    a1 = CStr(NewVal - 26)
                End If


            ElseIf LP Mod 4 = 1 Then
                NewVal = Asc(a2) + (LP * LP) + 19 + (d * 13)
                NewVal = NewVal Mod 36
                If NewVal < 26 Then
                    NewVal = NewVal + 65
                    a2 = Chr(NewVal)
                Else
                    a2 = CStr(NewVal - 26)
                End If
            ElseIf LP Mod 4 = 2 Then
                NewVal = Asc(a3) + (LP * LP) + 17 + (d * 17)
                NewVal = NewVal Mod 36
                If NewVal < 26 Then
                    NewVal = NewVal + 65
                    a3 = Chr(NewVal)
                Else
                    a3 = CStr(NewVal - 26)
                End If

            Else
                NewVal = Asc(a4) + (LP * LP) + 29 + (d * 23)
                NewVal = NewVal Mod 36
                If NewVal < 26 Then
                    NewVal = NewVal + 65
                    a4 = Chr(NewVal)
                Else
                    a4 = CStr(NewVal - 26)
                End If
            End If
            LP = LP + 1
        Loop
        tempstr = tempstr + a1 + a2 + a3 + a4
        ConvertToHDDKey = tempstr
        Exit Function
es:
        msglog(Err.Description & Space(10) & "ConvertToHDDKey")

    End Function

    ''' <summary>
    ''' Returns True only if the command's redirected output contains "SUCCESS", compared without
    ''' regard to case. Old bat and result files are deleted first, so stale output is never read.
    ''' </summary>
    Private Function ChkbatFileSucess(ByVal BatFile As String, ByVal ResultFile As String, ByVal cmdstr As String, Optional ByRef bSilent As Boolean = True) As Boolean
        Dim temp As String, filenumber As Integer
        Dim FSO As New Scripting.FileSystemObject
        On Error GoTo errhandle
        '========================================================================
        If FSO.FileExists(BatFile) Then FSO.DeleteFile(BatFile, True)
        If FSO.FileExists(ResultFile) Then FSO.DeleteFile(ResultFile, True)
        '========================================================================
        filenumber = FreeFile
        FileOpen(filenumber, BatFile, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        PrintLine(filenumber, cmdstr & " >" & """" & ResultFile & """")
        FileClose(filenumber)
        filenumber = 0
        '========================================================================
        Call Shell(BatFile, AppWinStyle.Hide, True, 10000)
        Dim cTmr As Integer
        While cTmr <= 20
            Sleep(100)
            cTmr = cTmr + 1
        End While
        '========================================================================
        Do While Not FSO.FileExists(ResultFile)
            cTmr = cTmr + 1
            Sleep(100)
            If cTmr = 100 Then
                msglog("Result file not found after Extraction " & Space(10) & "ChkbatFileSucess")
                FSO = Nothing
                Exit Function
            End If
        Loop
        '========================================================================
        filenumber = FreeFile()
        FileOpen(filenumber, ResultFile, OpenMode.Input, , OpenShare.Shared)
        temp = InputString(filenumber, CInt(FileLen(ResultFile)))
        FileClose(filenumber)
        filenumber = 0
        If InStr(1, temp, "SUCCESS", CompareMethod.Text) > 0 Then
            ChkbatFileSucess = True
        Else
            ' The access-denied message is shown only when the caller passes bSilent = False; by
            ' default a failure is silent apart from the False result.
            If ((InStr(1, temp, "Requested registry access is not allowed", CompareMethod.Text) > 0) And (Not bSilent)) Then
                Call MsgWelrezo("842")
            End If
        End If
        '========================================================================
        If FSO.FileExists(BatFile) Then FSO.DeleteFile(BatFile, True)
        If FSO.FileExists(ResultFile) Then FSO.DeleteFile(ResultFile, True)
        '========================================================================
        FSO = Nothing
        Exit Function
errhandle:
        FSO = Nothing
        msglog(Err.Description & Space(10) & "ChkbatFileSucess")
        If filenumber <> 0 Then FileClose(filenumber)
        Exit Function
    End Function
    ''' <summary>
    ''' Reads RepairLOG.txt as binary records of 10 strings. It counts the records whose field 4
    ''' equals today's date as "dd-mmm-yy", whose field 0 equals prob_num and whose field 2 is
    ''' "PROBLEM" in any case. If the log file does not exist, it returns 0.
    ''' </summary>
    Private Function Chk_Repair_Occured_Sameday_Twice(ByRef prob_num As Integer) As Integer
        On Error GoTo es
        Dim temp As String
        Dim filenumber As Integer, ct As Integer
        Dim strarry(9) As String
        Dim fso1 As New Scripting.FileSystemObject

        Dim TmpFileName As String
        TmpFileName = CurUserAPPpath & "\RepairLOG.txt"
        If fso1.FileExists(TmpFileName) Then
            temp = Trim(VB6.Format(Today(), "dd-mmm-yy"))
            filenumber = FreeFile
            FileOpen(filenumber, TmpFileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            Do Until EOF(filenumber)
                FileGet(filenumber, strarry)
                If Trim(strarry(4)) = temp Then
                    If prob_num = strarry(0) Then
                        If UCase(strarry(2)) = "PROBLEM" Then ct = ct + 1
                    End If
                End If
            Loop
            FileClose(filenumber)
            filenumber = 0
            Chk_Repair_Occured_Sameday_Twice = ct
        End If
        fso1 = Nothing
        Exit Function
es:
        msglog(Err.Description & Space(10) & "Chk_Repair_Occured_Sameday_Twice")
        If filenumber <> 0 Then
            FileClose(filenumber)
        End If
    End Function

    ''' <summary>
    ''' Moves the row and column to the next cell, in place. Direction 0 walks across a row and
    ''' wraps to column 1 of the next row; any other value walks down a column and wraps to StartRow
    ''' of the next column. Both directions wrap back to the start after the last cell. Example: in
    ''' a grid of 3 columns and 5 rows, row 4, col 2 with Direction 0 goes to row StartRow, col 1.
    ''' </summary>
    Private Sub NextCell(ByRef msfgMain As Object, ByRef row As Integer, ByRef col As Integer, ByRef Direction As Byte, ByRef StartRow As Integer)
        On Error GoTo es
        If Direction = 0 Then
            col = col + 1
            If col > msfgMain.cols - 1 Then
                row = row + 1
                If row > msfgMain.rows - 1 Then
                    row = StartRow
                End If
                col = 1
            End If
        Else
            row = row + 1
            If row > msfgMain.rows - 1 Then
                col = col + 1
                If col > msfgMain.cols - 1 Then
                    col = 1
                End If
                row = StartRow
            End If
        End If
        Exit Sub
es:
        msfgMain.Redraw = True
        msglog(Err.Description & Space(10) & "NextCell")
    End Sub

    ''' <summary>
    ''' Only visible cells, with nonzero row height and column width, are tested. With chkCell
    ''' checked the whole cell text must equal SearchStr; otherwise a substring match is enough, and
    ''' chkMatch makes it case-sensitive. A hit selects the cell and sets found, but a miss never
    ''' clears found, so the caller must reset it.
    ''' </summary>
    Private Sub MatchCellValue(ByRef chkCell As System.Windows.Forms.CheckBox, ByRef chkMatch As System.Windows.Forms.CheckBox, ByRef msfgMain As Object, ByRef SearchStr As String, ByRef GrdStr As String, ByRef col As Integer, ByRef row As Integer, ByRef found As Boolean)
        On Error GoTo es
        Dim CellTop As Integer
        If msfgMain.get_rowheight(row) > 0 And msfgMain.get_ColWidth(col) > 0 Then
            If chkCell.CheckState = System.Windows.Forms.CheckState.Checked Then
                If SearchStr = GrdStr Then
                    If msfgMain.get_ColWidth(col) <> 0 Then
                        msfgMain.row = row
                        msfgMain.col = col
                        CellTop = msfgMain.CellTop
                        found = True
                        Exit Sub
                    End If
                End If
            Else
                If InStr(1, GrdStr, SearchStr, IIf(chkMatch.CheckState = System.Windows.Forms.CheckState.Checked, vbBinaryCompare, vbTextCompare)) > 0 Then
                    If msfgMain.get_ColWidth(col) <> 0 Then
                        msfgMain.row = row
                        msfgMain.col = col
                        CellTop = msfgMain.CellTop

                        found = True
                        Exit Sub
                    End If
                End If

            End If
        End If
        Exit Sub
es:
        msglog(Err.Description & Space(10) & "MatchCellValue")
    End Sub
    ''' <summary>
    ''' Passes the call straight to CommonObj and returns its value; if that call raises an error,
    ''' the result is 0.
    ''' </summary>
    Function GetBootPhysicalDrive(ByRef drv As String, ByRef SCSITargetId As Integer) As Integer
        On Error GoTo es
        GetBootPhysicalDrive = CommonObj.GetBootPhysicalDrive_fromdotnet(drv, SCSITargetId)
        Exit Function
es:
        msglog(Err.Description & Space(10) & "GetBootPhysicalDrive")
    End Function

    ''' <summary>
    ''' Starts from True, so a runtime error after this point still lets the caller go ahead. The
    ''' check applies only from assessment year 2016. It returns False when the first form's FORM
    ''' argument is not FORM3CD and the formula gives "Y"; AvoidMsg suppresses the message in that
    ''' case.
    ''' </summary>
    Function CanContinueITRWithout3CD(Optional ByVal AvoidMsg As Boolean = False) As Boolean
        On Error GoTo es

        CanContinueITRWithout3CD = True

        If filemodule.ay_First_part >= 2016 Then    'from A.Y. 2016 on, an ITR that needs the audit report cannot be filed without Form 3CD
            Dim forcheck As String = "FORM"


            If UCase(Trim(getArgColVal(forcheck, MDIItax.MSFGFRM1(2).Tag))) <> "FORM3CD" Then
                If UCase(Trim(get_result_from_formula(frmmain.msfg1, "[GETSTR(CHK,[FORM1GETVALF(@1.06.01.00.00.00IN20)]IN2)]"))) = "Y" Then

                    If Not AvoidMsg Then
                        MsgWelrezo("1439")
                    End If

                    Return False
                End If
            End If
        End If

        Exit Function
es:
        msglog(Err.Description & Space(10) & "CanContinueITRWithout3CD")
    End Function

End Module
