' Provides two unrelated helpers for the module: a wrap-around text search over a late-bound grid,
' and a chain that reads an IDE drive's model and serial number. FindInGrid walks cells from the
' current position using NextCell, GetfindColumn and MatchCellValue until it finds a match or
' returns to its start cell, then moves the find window off the matched row. GetDriveInfo opens
' the drive through SmartOpen, checks SMART support, and calls IdentifyDrive to fill the result.
' The drive handle must come from SmartOpen before any IOCTL and is closed once the queries
' finish.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module ModFilter

    ''' <summary>
    ''' FromReplace controls the search: 2 skips the walk and checks only the current cell, and 0 is
    ''' the only value that shows the not-found message.
    ''' </summary>
    Private Sub FindInGrid(ByRef msfgMain As Object, ByRef FromReplace As Byte, ByRef txtFind As System.Windows.Forms.TextBox, ByRef chkMatch As System.Windows.Forms.CheckBox, ByRef chkCell As System.Windows.Forms.CheckBox, ByRef cmbSearch As System.Windows.Forms.ComboBox, ByRef StartRow As Integer, ByRef MatchCols As String)
        On Error GoTo ErrHand
        Dim txt As String
        Dim matchfound As Boolean
        Dim c As Integer
        Dim r As Integer
        Dim StrText As New VB6.FixedLengthString(50)
        Dim FstRow As Integer
        Dim FstCol As Integer
        Dim lRet As Integer
        Dim colNo As Integer
        r = msfgMain.Row
        c = msfgMain.Col
        ' Column 0 and row 0 are headers, so a cursor resting on them starts from column 1 or
        ' StartRow instead.
        If c = 0 Then
            c = 1
        End If
        If r = 0 Then
            r = StartRow
        End If

        ' The first position is stored before advancing so the loop can stop after one full lap of
        ' the grid.
        FstRow = r
        FstCol = c
        If r < StartRow Then
            r = StartRow
        End If
        ' Redraw stays off while the cursor moves cell by cell, and the error handler turns it
        ' back on if anything fails.
        msfgMain.Redraw = False

        defaultstr = txtFind.Text
        If chkMatch.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' Unless match case is checked, both the search text and the cell text are
            ' upper-cased. The fixed-length buffer truncates text to 50 characters and pads
            ' shorter text with spaces.
            StrText.Value = txtFind.Text
        Else
            StrText.Value = UCase(txtFind.Text)
        End If
        NextCell(msfgMain, r, c, cmbSearch.SelectedIndex, StartRow)
        ' When NextCell runs past the last row, the search wraps to StartRow, so a grid with 10
        ' rows and StartRow 1 goes from row 10 back to row 1.
        If r > msfgMain.Rows - 1 Then r = StartRow
        If c > msfgMain.Cols - 1 Then c = 0

        Do While (r <> FstRow Or c <> FstCol)
            If FromReplace = 2 Then Exit Do
            txt = UCase(Trim(msfgMain.TextMatrix(0, c)))
            ' The header text decides which column is actually read, so the value compared can
            ' come from a column other than c.
            colNo = GetfindColumn(MatchCols, txt, c, msfgMain)


            If chkMatch.CheckState = System.Windows.Forms.CheckState.Checked Then
                defaultstr = msfgMain.TextMatrix(r, colNo)
            Else
                defaultstr = UCase(msfgMain.TextMatrix(r, colNo))
            End If

            MatchCellValue(chkCell, chkMatch, msfgMain, StrText.Value, defaultstr, c, r, matchfound)

            If matchfound = True Then Exit Do
            NextCell(msfgMain, r, c, cmbSearch.SelectedIndex, StartRow)

        Loop
        ' The loop exits before testing its starting cell, so that cell is checked last here.
        If matchfound = False Then

            txt = UCase(Trim(msfgMain.TextMatrix(0, c)))
            colNo = GetfindColumn(MatchCols, txt, c, msfgMain)

            If chkMatch.CheckState = System.Windows.Forms.CheckState.Checked Then
                defaultstr = msfgMain.TextMatrix(r, colNo)
            Else
                defaultstr = UCase(msfgMain.TextMatrix(r, colNo))
            End If

            MatchCellValue(chkCell, chkMatch, msfgMain, StrText.Value, defaultstr, c, r, matchfound)
        End If
        If matchfound = True Then
            'If the cell that contains the value is beyond the visible range
            If PixelsToTwipsY(FrmFind.Top) _
                < (PixelsToTwipsY(msfgMain.FindForm.Top) + PixelsToTwipsY(msfgMain.Top)) + msfgMain.RowPos(msfgMain.Row) + msfgMain.RowHeight(msfgMain.Row) + 750 And PixelsToTwipsY(FrmFind.Top) + PixelsToTwipsY(FrmFind.Height) > (PixelsToTwipsY(msfgMain.FindForm.Top) + PixelsToTwipsY(msfgMain.Top)) _
                + msfgMain.RowPos(msfgMain.Row) + 250 Then
                ' The find window overlaps the matched row when its top is above the row's bottom
                ' plus 750 twips and its bottom is below the row's top plus 250 twips. In that
                ' case it moves to 750 twips below the row, and if it then runs past the bottom of
                ' the grid's form, it moves to sit above the row instead.
                FrmFind.Top = msfgMain.FindForm.Top + TwipsToPixelsY(PixelsToTwipsY(msfgMain.Top) + msfgMain.RowPos(msfgMain.Row) + msfgMain.RowHeight(msfgMain.Row) + 750)
                If FrmFind.Top + FrmFind.Height > msfgMain.FindForm.Height + msfgMain.FindForm.Top Then
                    FrmFind.Top = msfgMain.FindForm.Top + TwipsToPixelsY(PixelsToTwipsY(msfgMain.Top) + msfgMain.RowPos(msfgMain.Row) - PixelsToTwipsY(FrmFind.Height) + 250)
                End If
            End If


        End If
        If matchfound = False And FromReplace = 0 Then
            MsgBoxvb6("Search text is not found in the entire table!", MsgBoxStyle.Information)
        End If
        msfgMain.Redraw = True
        lRet = msfgMain.CellTop
        Exit Sub
ErrHand:
        msfgMain.Redraw = True
        msglog(Err.Description & Space(10) & "FindInGrid", False, True)
    End Sub

    ''' <summary>
    ''' The result is filled only when the handle opens, the version query succeeds, SMART is
    ''' enabled and the identify call succeeds. Otherwise the function's default value is returned.
    ''' </summary>
    Private Function GetDriveInfo(ByRef drvNumber As IDE_DRIVE_NUMBER) As DRIVE_INFO
        On Error GoTo ErrHand
        Dim d As DRIVE_INFO
        Dim hDrive As Integer
        d = New DRIVE_INFO
        hDrive = SmartOpen(drvNumber)
        If hDrive <> INVALID_HANDLE_VALUE Then
            If SmartGetVersion(hDrive) Then
                d.bDriveType = 0
                d.NumAttributes = 0
                ReDim d.Attributes(0)
                d.bDriveType = IDE_BUS

                If SmartCheckEnabled(hDrive, drvNumber) Then
                    If IdentifyDrive(hDrive, IDE_ID_FUNCTION, drvNumber, d) Then
                        GetDriveInfo = d
                    End If
                End If
            End If
        End If

        ' On the normal path the handle is closed whether or not the queries succeeded.
        Call CloseHandle(hDrive)
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "GetDriveInfo", False, True)
    End Function
    ''' <summary>
    ''' Returns False, its default, when the IOCTL fails or an error is raised.
    ''' </summary>
    Private Function IdentifyDrive(ByVal hDrive As Integer, ByVal IDCmd As Byte, ByVal drvNumber As IDE_DRIVE_NUMBER, ByRef di As DRIVE_INFO) As Boolean
        On Error GoTo ErrHand
        Dim cBytesDeliv As Integer
        Dim bufOutput(OUTPUT_DATA_SIZE - 1) As Byte
        Dim indata As New SENDCMDINPARAMS
        Dim info As New IDSECTOR
        Dim c As Integer
        Dim Outdata As SENDCMDOUTPARAMS
        indata.cBufferSize = IDENTIFY_BUFFER_SIZE
        indata.bDriveNumber = drvNumber
        indata.irDriveRegs.bFeaturesReg = 0
        indata.irDriveRegs.bSectorCountReg = 1
        indata.irDriveRegs.bSectorNumberReg = 1
        indata.irDriveRegs.bCylLowReg = 0
        indata.irDriveRegs.bCylHighReg = 0
        indata.irDriveRegs.bDriveHeadReg = &HA0S
        If Not IsWinNT4Plus() Then
            ' Before NT4 the low bit of the drive number is added into the head register, so drive
            ' 1 turns &HA0 into &HB0.
            indata.irDriveRegs.bDriveHeadReg = indata.irDriveRegs.bDriveHeadReg Or ((drvNumber And 1) * &H10S)
        End If
        indata.irDriveRegs.bCommandReg = IDCmd
        Outdata = New SENDCMDOUTPARAMS
        'variant of non sata
        c = DeviceIoControl(hDrive, _
                            DFP_RECEIVE_DRIVE_DATA, _
                            indata, _
                            Marshal.SizeOf(indata) - 4, _
                            Outdata, _
                            Marshal.SizeOf(Outdata) - 4, _
                            cBytesDeliv, _
                            IntPtr.Zero)
        If c Then
            CopyMemory(info, CInt(bufOutput(16)), Len(info))
            ' ATA identify strings store each pair of characters swapped, so the bytes are swapped
            ' back before ASCII decoding.
            di.Model = System.Text.Encoding.ASCII.GetString(SwapBytes(info.sModelNumber))
            di.SerialNumber = System.Text.Encoding.ASCII.GetString(SwapBytes(info.sSerialNumber))
            IdentifyDrive = True
        End If
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "IdentifyDrive", False, True)
    End Function

    Private Function SmartOpen(ByRef drvNumber As IDE_DRIVE_NUMBER) As Integer
        On Error GoTo ErrHand
        Dim sDevice As String
        ' On NT4 and later, drive 0 opens "\\.\PhysicalDrive0". The raw CreateFile handle is
        ' returned, and the caller compares it with INVALID_HANDLE_VALUE.
        If IsWinNT4Plus() Then
            sDevice = "\\.\PhysicalDrive" & drvNumber
            SmartOpen = CreateFile(sDevice, _
                       GENERIC_READ Or GENERIC_WRITE, _
                       FILE_SHARE_READ Or FILE_SHARE_WRITE, _
                       0, OPEN_EXISTING, 0, 0)
        Else
            sDevice = "\\.\SMARTVSD"
            SmartOpen = CreateFile(sDevice, _
                       0, 0, 0, CREATE_NEW, 0, 0)
        End If
        Exit Function
' If an error is raised, the function returns 0 rather than a handle.
ErrHand:
        msglog(Err.Description & Space(10) & "SmartOpen", False, True)
    End Function

End Module
