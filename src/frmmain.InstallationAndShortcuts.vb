' Holds form helpers that decide whether a dated reminder or block message is due, rewrite
' percentage values in the yearly encrypted Perm_Info record files, manage a NewIns.txt marker
' file, open an ITR form from a shortcut, and move focus to a grid before a popup. Each routine
' logs its own errors through msglog. GetMsgDatesType expects the caller to keep
' NextMessageDetails between calls for different message types, because later types overwrite the
' date left by an earlier one.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Returns True and sets msgDisplayType to msgType when the message is due. NextMessageDetails
	''' needs at least two slots: index 0 is the message type and index 1 its date. On any error it
	''' logs and returns False.
	''' </summary>
	Private Function GetMsgDatesType(ByVal msgType As String, ByVal FeqDate As String, ByRef msgDisplayType As String, ByVal BlockDate As String, ByRef NextMessageDetails() As String) As Boolean
		Dim iMonthDiff As Integer
		Dim bShowMessage As Boolean = False
        On Error GoTo ERR_
		If msgType = "MONTHLY" Then
			' Counts days from FeqDate to today. For example, a FeqDate ten days ago gives 10, so
			' the message shows, and a future date gives a negative count, so it stays hidden.
			iMonthDiff = DateDiff(DateInterval.Day, CDate(datevalidity(FeqDate)), CDate(VB6.Format(Today, "dd-mmm-yyyy")))
			If iMonthDiff >= 0 Then ' display
                bShowMessage = True
                NextMessageDetails(0) = msgType
                NextMessageDetails(1) = datevalidity(FeqDate)
            End If
		ElseIf msgType = "WEEKLY" Then
			iMonthDiff = DateDiff(DateInterval.Day, CDate(datevalidity(FeqDate)), CDate(VB6.Format(Today, "dd-mmm-yyyy")))
			If iMonthDiff >= 0 Then ' display
                bShowMessage = True
                NextMessageDetails(0) = msgType
                NextMessageDetails(1) = datevalidity(FeqDate)
            End If
            ' If an earlier call left MONTHLY as the next message, its date is replaced with this
            ' weekly date, so the nearer reminder's date is carried forward.
            If NextMessageDetails(0) = "MONTHLY" Then
                NextMessageDetails(1) = datevalidity(FeqDate)
            End If

        ElseIf msgType = "DAILY WITHOUT BLOCK DATE" Then
            ' A FeqDate such as "BLOCKDATE-5" is turned into a real date: Val("-5") is -5, so the
            ' date becomes five days before BlockDate in dd-mmm-yyyy form.
            If InStr(1, FeqDate, "BLOCKDATE", CompareMethod.Text) > 0 Then FeqDate = VB6.Format(DateAdd(DateInterval.Day, Val(Replace(FeqDate, "BLOCKDATE", "", 1, , CompareMethod.Text)), CDate(BlockDate)), "dd-mmm-yyyy")
            iMonthDiff = DateDiff(DateInterval.Day, CDate(datevalidity(FeqDate)), CDate(VB6.Format(Today, "dd-mmm-yyyy")))
            If iMonthDiff >= 0 Then ' display
                bShowMessage = True
                NextMessageDetails(0) = msgType
                NextMessageDetails(1) = datevalidity(FeqDate)
            End If
            If NextMessageDetails(0) = "WEEKLY" Then
                NextMessageDetails(1) = datevalidity(FeqDate)
            End If


        ElseIf msgType = "DAILY WITH BLOCK DATE" Then

            ' Counts days from today up to the block date. The message is due only while the block
            ' date is still ahead and that gap plus the BLOCKDATE offset is zero or less. For
            ' example, block in 10 days with "BLOCKDATE-15" gives 10 + -15 = -5, so it shows.
            iMonthDiff = DateDiff(DateInterval.Day, CDate(VB6.Format(Today, "dd-mmm-yyyy")), CDate(datevalidity(BlockDate)))
            If iMonthDiff > 0 Then
                iMonthDiff = iMonthDiff + Val(Replace(FeqDate, "BLOCKDATE", "", 1, , CompareMethod.Text))
                If iMonthDiff <= 0 Then bShowMessage = True
            Else
                ' Once the block date is today or past, this type no longer applies and the
                ' display type is cleared.
                msgDisplayType = ""
            End If
            ' A pending daily message gets its date computed as BlockDate plus the offset, the
            ' same way as the conversion above.
            If NextMessageDetails(0) = "DAILY WITHOUT BLOCK DATE" Then NextMessageDetails(1) = VB6.Format(DateAdd(DateInterval.Day, Val(Replace(FeqDate, "BLOCKDATE", "", 1, , CompareMethod.Text)), CDate(BlockDate)), "dd-mmm-yyyy")

        ElseIf msgType = "BLOCK" Then

            ' A block message shows from the block date onward, including that day.
            iMonthDiff = DateDiff(DateInterval.Day, CDate(datevalidity(BlockDate)), CDate(VB6.Format(Today, "dd-mmm-yyyy")))
            If iMonthDiff >= 0 Then ' display
                bShowMessage = True
            End If

        End If

		If bShowMessage = True Then
			msgDisplayType = msgType
		End If
		GetMsgDatesType = bShowMessage
		Exit Function
ERR_: msglog(Err.Description & Space(10) & "GetMsgDatesType", False, True)
		Exit Function
	End Function
    Private Sub PermInfoFileEditForBillPercentage()
        ' Reads each Perm_Info file as fixed-length client_info records. Each record is decoded
        ' with fileencrypt mode 1 and re-encoded with mode 0 before being written to a temporary
        ' file, which replaces the source only if some record changed.
        Dim typPerInfoRec1, typPerInfoRec_tmp As client_info
        Dim sf_fn As Integer
        Dim nf_fn As Integer
        Dim filenm As String
        Dim fso As Scripting.FileSystemObject
        Dim strPresentValue As String
        Dim y As Byte
        Dim x As Integer


        On Error GoTo ErrHandler

        typPerInfoRec1 = New client_info
        fso = New Scripting.FileSystemObject
        strPresentValue = ""

        ' If the data folder is missing, the routine returns without saving the grid flag.
        If fso.FolderExists(data_folder_path) = False Then Exit Sub
        '-------------------- Check 31.05.2017 Already Saved
        GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PERM_INFO_1718_CHANGE", strPresentValue, "", Nothing)
        If strPresentValue <> "" Or 1 = 1 Then Exit Sub
        '----------------
        strPresentValue = "2"
        For x = 0 To 2
            y = 0
            If x = 0 Then filenm = data_folder_path & "\OtherData\Perm_Info_1516.txt"
            If x = 1 Then filenm = data_folder_path & "\OtherData\Perm_Info_1617.txt"
            If x = 2 Then filenm = data_folder_path & "\OtherData\Perm_Info_1718.txt"
            If fso.FileExists(filenm) = True Then
                Dim tmp_path As String
                ' One temp file is reused for each year, so it is deleted first to avoid leftover
                ' records.
                tmp_path = My.Application.Info.DirectoryPath & "\PI_tmp.txt"
                If fso.FileExists(tmp_path) = True Then fso.DeleteFile(tmp_path, True)
                sf_fn = FreeFile()    ' Get unused file number.
                FileOpen(sf_fn, filenm, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite, Len(typPerInfoRec1))
                nf_fn = FreeFile()    ' Get unused file number.
                FileOpen(nf_fn, tmp_path, OpenMode.Binary, OpenAccess.Write, OpenShare.Shared, Len(typPerInfoRec_tmp))
                FileGet(sf_fn, typPerInfoRec1)
                typPerInfoRec1 = fileencrypt(typPerInfoRec1, 1)

                ' Only files whose first record is a CLIENT header are copied record by record.
                ' Otherwise the temp file stays empty and y stays 0, so the source is left
                ' untouched.
                If typPerInfoRec1.windowname = "CLIENT" Then
                    FilePut(nf_fn, fileencrypt(typPerInfoRec1, 0))
                    While Not EOF(sf_fn)
                        FileGet(sf_fn, typPerInfoRec1)
                        typPerInfoRec1 = fileencrypt(typPerInfoRec1, 1)
                        If typPerInfoRec1.windowname = "PerInfo" Then
                            ' Rates of 12, 14, 14.5 or 15 in row 5.35 become 18. Any other value
                            ' is written back unchanged.
                            If typPerInfoRec1.in_dex = "5.35.00.00.00.00" Then
                                If Val(typPerInfoRec1.col4) = 12 Then
                                    typPerInfoRec1.col4 = "18"
                                    strPresentValue = "1"
                                    y = 1
                                ElseIf Val(typPerInfoRec1.col4) = 14 Then
                                    typPerInfoRec1.col4 = "18"
                                    strPresentValue = "3"
                                    y = 1
                                ElseIf Val(typPerInfoRec1.col4) = 14.5 Then
                                    typPerInfoRec1.col4 = "18"
                                    strPresentValue = "4"
                                    y = 1
                                ElseIf Val(typPerInfoRec1.col4) = 15 Then
                                    typPerInfoRec1.col4 = "18"
                                    strPresentValue = "5"
                                    y = 1
                                End If
                            ElseIf typPerInfoRec1.in_dex = "5.40.00.00.00.00" Or typPerInfoRec1.in_dex = "5.45.00.00.00.00" Then
                                ' Any positive value in rows 5.40 or 5.45 is blanked.
                                If Val(typPerInfoRec1.col4) > 0 Then
                                    typPerInfoRec1.col4 = ""
                                    strPresentValue = "1"
                                    y = 1
                                End If
                            End If
                        End If
                        FilePut(nf_fn, fileencrypt(typPerInfoRec1, 0))
                    End While

                End If
                ' File numbers are zeroed after closing so the error handler does not close them a
                ' second time.
                FileClose(sf_fn) : sf_fn = 0
                FileClose(nf_fn) : nf_fn = 0
                If y = 1 Then
                    fso.DeleteFile(filenm, True)
                    fso.CopyFile(tmp_path, filenm)
                End If
                If fso.FileExists(tmp_path) = True Then fso.DeleteFile(tmp_path, True)
            End If
        Next

        SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "PERM_INFO_1718_CHANGE", strPresentValue, "", Nothing, False, False, False)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "PermInfoFileEditForBillPercentage", False, True)
        ' A nonzero file number means that file was still open when the error occurred.
        If sf_fn Then FileClose(sf_fn)
        If nf_fn Then FileClose(nf_fn)
    End Sub

    ''' <summary>
    ''' CalledFor 0 creates an empty marker file, 1 reports whether it exists, and 2 deletes it. Any
    ''' other value does nothing. The result is False except for case 1 with the file present.
    ''' </summary>
    Private Function NewinstallationCheck(Optional ByRef CalledFor As Byte = 0) As Boolean
        Dim fSysObj As Scripting.FileSystemObject
        Dim filenm As String
        Dim retVal As String = ""
        On Error GoTo ErrHandler
        filenm = curdir1 & "\NewIns.txt"
        fSysObj = New Scripting.FileSystemObject

        If CalledFor = 0 Then 'new installation file create
            fSysObj.CreateTextFile(filenm).Close()
        ElseIf CalledFor = 1 Then 'new installation file check
            If fSysObj.FileExists(filenm) = True Then
                NewinstallationCheck = True
            End If
        ElseIf CalledFor = 2 Then 'new installation file delete
            If fSysObj.FileExists(filenm) = True Then
                DeleteFileNew(filenm, "NewinstallationCheck", retVal)
            End If
        End If
        fSysObj = Nothing
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "NewinstallationCheck", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Closes the current view without a prompt flag, stops with False if valid_formula_proces
    ''' returns 0, then opens the form for that number. For example, ITRNo 3 opens "Form3".
    ''' </summary>
    Private Function ItrShortcuts(ByRef ITRNo As Integer) As Boolean

        On Error GoTo ErrHandler

        cmdclose_Click_Event(False)
        If valid_formula_proces() = 0 Then Exit Function
        EnterITRForms("Form" & ITRNo, True, False, False)
        ItrShortcuts = True

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "ItrShortcuts", False, True)
        Exit Function
    End Function

    Private Sub SetFocusBeforePopup()


        On Error GoTo CancelSelect
        ' cmdclose_Click_Event not used to be called before popup due to screenrefresh in it which delays the focus set
        ' got_focus in msfg1.lostfocus does not work in some cases. ambiguity, inconsistency. hence used set focus in msfg1 to set focus
        focus_flag = False
        ' Pending window messages are processed before and after Focus so that the focus change
        ' goes through before the popup appears.
        System.Windows.Forms.Application.DoEvents()
        msfgfocus.Focus()
        System.Windows.Forms.Application.DoEvents()
        Dim y As Integer = 0
        ' The wait is bounded: after about 1001 passes without focus_flag being set, the routine
        ' returns anyway.
        While focus_flag = False
            If y > 1000 Then Exit Sub
            y = y + 1
        End While

        Exit Sub
CancelSelect:
        msglog(Err.Description & Space(10) & "SetFocusBeforePopup", False, True)
        Exit Sub
    End Sub
End Class
