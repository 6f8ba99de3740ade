' Decides which worksheet the main form loads into the grid msfg1 at startup, and sets the form's
' fonts, colours and layout. openautorecover first checks ExeRunningInHiddenMode. It then prefers
' an autorecover file in the user's application folder, and otherwise opens a file named on the
' command line or in the last-open-info file. Both load paths run the same chain:
' checkFileforOpen, getfromfile with Fileopening set to 1, edit-flag updates, password placement,
' PANimageshow and ChkTop20Index. Each routine traps errors with On Error GoTo ErrHand.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain

    Inherits System.Windows.Forms.Form

    Private Sub BelatedLossCorrectionMain()
        On Error GoTo ErrHand

        Exit Sub

' On error, importall is reset to 0 and the message is logged as Err.Description followed by ten
' spaces and the routine name.
ErrHand:
        importall = 0

        Dim msg As String
        msg = Err.Description & Space(10) & "BelatedLossCorrectionMain"
        modFunction.msglog(msg, False, True)

    End Sub

    ''' <summary>
    ''' Returns True only when the autorecover copy was loaded and passed ChkTop20Index. Opening a
    ''' command-line or last-open file leaves the result False even when it succeeds, so callers
    ''' cannot use the result to tell whether a normal file opened.
    ''' </summary>
    Public Function openautorecover() As Boolean

        On Error GoTo ErrHand

        Dim filename As String
        Dim FSO As New Scripting.FileSystemObject
        ' Launcher markers are removed case-insensitively from anywhere in the trimmed command
        ' line, so "LAUNCHER*#C:\a.tax" becomes "C:\a.tax". The #Type and other markers are still
        ' present here and are handled further down.
        filename = VB.Replace(VB.Trim(VB.Command()), "LAUNCHER*#", "", 1, -1, CompareMethod.Text)
        filename = VB.Replace(filename, "SELF*#", "", 1, -1, CompareMethod.Text)

        Dim paths As String
        paths = CurUserAPPpath

        Dim bTDSFormOpenFromVC As Boolean
        Dim bReadOnlyOpen As Boolean
        Dim isduedatechanged As Boolean
        Dim itmp As String
        Dim strtempvar As String


        ' Mode 3 runs BelatedLossCorrectionMain and ends the program through endProg without
        ' opening anything. Any other positive mode except 9 skips opening and returns False, so
        ' only modes 0 and 9 reach the file logic.
        If ExeRunningInHiddenMode = 3 Then
            BelatedLossCorrectionMain()

            FSO = Nothing
            endProg("BelatedLossCorrectionMain", True, False)

            Exit Function

        ElseIf (ExeRunningInHiddenMode > 0 And ExeRunningInHiddenMode <> 9) Then

            autosavefile = ""
            openautorecover = False
            FSO = Nothing
            Exit Function

        End If

        ' The recovery file's attributes are set to Normal, it is copied to a _temp sibling, and
        ' the original is deleted before loading. Because the original is gone, a later start will
        ' not find it again even if this load fails.
        If (FSO.FileExists(paths & "\" & AutorecoverStr)) Then

            FSO.GetFile(paths & "\" & AutorecoverStr).Attributes = Scripting.FileAttribute.Normal

            FSO.CopyFile(paths & "\" & AutorecoverStr, paths & "\" & AutorecoverStr & "_temp", True)

            modFunction.Sleep(2000)

            autosavefile = paths & "\" & AutorecoverStr & "_temp"
            DeleteFileNew(paths & "\" & AutorecoverStr, "openautorecover", "")


            filepassword = ""

            If (checkFileforOpen(autosavefile, "", True, 0, "", False, Nothing, 0, False, "", False, False, False, "", False, False, Nothing, Nothing, False, "") = False) Then
                autosavefile = ""
                Exit Function
            End If

            ' Do Not updated the File-Name & Address CellValue if it is a FileFormatVersion file 
            '(because this formualtion is specific to Form 26,27 & 10B (in ProcessCellProps sub routine))
            If bAvoid_Name_Address <> 2 Then bAvoid_Name_Address = 1

            ' Fileopening stays 1 while the load and the following steps run. Every failure exit
            ' after this point sets it back to 0, and the getfromfile failure also restores
            ' bAvoid_Name_Address.
            Fileopening = 1

            If Not getfromfile(msfg1, autosavefile, False, False, "") Then
                If bAvoid_Name_Address <> 2 Then bAvoid_Name_Address = 0
                Fileopening = 0
                autosavefile = "" 'crashed backup file does not opened then confirm before next off processbackup sub routine and terminate (if cancel is selected then)
                openautorecover = False
                FSO = Nothing
                Exit Function

            End If

            If bAvoid_Name_Address <> 2 Then bAvoid_Name_Address = 0

            setflags_forfile_edit(duechange)

            ' The recovered content is left with no current file name and no read-only label.
            curfile = ""
            ReadOnlyFile = ""
            ' filepassword was cleared before checkFileforOpen, so a non-empty value here was set
            ' during the open steps. It is written to row 1, column 4 of the grid, and the edit
            ' flags are then set with False.
            If filepassword <> "" Then
                msfg1.set_TextMatrix(1, 4, VB.Trim(filepassword))
                setflags_forfile_edit(False)
            End If

            ' openfnumber is reset to -120 after closing, which is the value this check treats as
            ' no open handle. The close happens before the temp copy is deleted.
            If openfnumber <> -120 Then
                FileClose(openfnumber)
                openfnumber = -120
            End If

            DeleteFileNew(autosavefile, "openautorecover", "")

            openautorecover = True

            ''to resolve the msg window manager issue on expirting mst file password on close.
            autosavefile = paths & "\" & AutorecoverStr
            PANimageshow("MAIN", VB.Trim(txtname.Item(6).Text))
            ' proc_stack gets ">q1" here and ">q2" on the normal-file path, which records which
            ' branch ran.
            proc_stack = proc_stack & ">q1"

            If TDSSWVersionConversionFlag = 1 Then CheckAndDeleteOldTDSSubWindow(AutorecoverStr & "." & File_Extnsn)

            ' A failed index check returns False and clears autosavefile, even though msfg1
            ' already holds the recovered content and the temp copy is already deleted.
            If ChkTop20Index(msfg1, True, False, "") = False Then
                autosavefile = ""
                openautorecover = False
                Fileopening = 0
                FSO = Nothing
                Exit Function
            End If

            Fileopening = 0

        Else

            'modification in the EXE to get inputfile name (command$)
            'from welrezo to open the feature and also used to
            'open latest files list from program


            If filename <> "" Or FSO.FileExists(lastopenfileinfotxt) Then

                ' The GST marker is always stripped. The VC_ERR marker also sets
                ' bTDSFormOpenFromVC, so the final path is later stored in vc_reopned_file.
                filename = Trim(VB.Replace(filename, "#Type$GST|", "", 1, -1, CompareMethod.Text))

                If InStr(1, filename, "#Type$VC_ERR|", CompareMethod.Text) > 0 Then
                    filename = Trim(VB.Replace(filename, "#Type$VC_ERR|", "", 1, -1, CompareMethod.Text))
                    bTDSFormOpenFromVC = True
                End If

                If InStr(1, filename, "#DonotReopen$YES", CompareMethod.Text) > 0 Then
                    filename = Trim(VB.Replace(filename, "#DonotReopen$YES", "", 1, -1, CompareMethod.Text)) 'Case: when C19 filename passed then file names of C20 and S285 (if parent C20) with # delimetered passed here to aviod their reopen at load income form time
                End If

                'updated the below code as child file name and version displayed in child row (filetype)
                '05/10/2021
                If InStr(1, filename, "#Saveparentfile$", CompareMethod.Text) > 0 Then
                    ' The values getArgColVal returns for Childfile, ChildUFN and Filetype are
                    ' joined with "|". For example, c.tax, U1 and T give strchildcellval
                    ' "c.tax|U1|T". filename then becomes the Saveparentfile value.
                    Dim strTempval(4) As String
                    strTempval(0) = getArgColVal("Childfile", filename)
                    strTempval(1) = "|"
                    strTempval(2) = getArgColVal("ChildUFN", filename)
                    strTempval(3) = "|"
                    strTempval(4) = getArgColVal("Filetype", filename)

                    strchildcellval = String.Concat(strTempval)
                    filename = getArgColVal("Saveparentfile", filename) 'if command name is the parent file name then it save in the specified location and display the child name in the child grid row
                End If

                filename = Trim(VB.Replace(filename, Chr(34), "")) ''for removing the " inserted commandline when filename has space (added " " to filename in welrezo before welrezo shelling)

                itmp = ""

                ' If the name does not exist as given, its first and last characters are dropped,
                ' so "<C:\a.tax>" becomes "C:\a.tax". A one- or two-character name leaves itmp
                ' empty.
                If FSO.FileExists(filename) Then
                    itmp = filename
                Else
                    If Len(filename) > 1 Then itmp = Mid(filename, 2, Len(Trim(filename)) - 2)
                End If

                ' The last-open-info content is used only if that path exists and its extension
                ' matches the product mode. The extension must be wgst when GST_Software is 1, or
                ' tax when it is 0; any other GST_Software value never accepts it. The extension
                ' comparison ignores case.
                If Not FSO.FileExists(itmp) Then
                    If FSO.FileExists(lastopenfileinfotxt) Then  ''Case :- when lastopenfileinfo File Exists in the Bin Folder, then get the WinTds file Name and PAth and store in the itmp variable to OpenTDS Work Sheet
                        strtempvar = readcontentfromfile(lastopenfileinfotxt)

                        If FSO.FileExists(strtempvar) Then
                            If (GST_Software = 1 And UCase(FSO.GetExtensionName(strtempvar)) = UCase("wgst")) Or (GST_Software = 0 And UCase(FSO.GetExtensionName(strtempvar)) = UCase("tax")) Then
                                itmp = strtempvar
                            End If
                        End If
                        strtempvar = ""
                    End If
                End If

                ' The info file is deleted whether or not it was used, so its hint applies to one
                ' start only.
                If FSO.FileExists(lastopenfileinfotxt) Then FSO.DeleteFile(lastopenfileinfotxt, False)


                If (FSO.FileExists(itmp)) Then
                    ' A "~" is treated as a sign of an 8.3 short name. The long path replaces it
                    ' only when GetLongPath returns a non-empty path that exists; otherwise the
                    ' short path is kept.
                    If InStr(1, itmp, "~", CompareMethod.Binary) > 0 Then
                        Dim l_long_path As String ''Handle 8.3 File Name Error => While Opening a older version of e.tax file
                        l_long_path = GetLongPath(itmp, False)
                        If l_long_path <> "" Then
                            If FSO.FileExists(l_long_path) Then
                                itmp = l_long_path
                            End If
                        End If
                    End If
                    filepassword = ""

                    ' After a failed check, the read-only route runs only if bReadOnlyOpen is
                    ' True. In that case OpenFileInReadOnlyMode is called with 1 and the check is
                    ' repeated. A second failure, or any failure without the read-only route,
                    ' returns False with autosavefile cleared.
                    If (checkFileforOpen(itmp, "", False, 0, "", False, Nothing, 0, False, "", bReadOnlyOpen, False, False, "", False, False, Nothing, Nothing, False, "") = False) Then

                        If bReadOnlyOpen Then
                            If OpenFileInReadOnlyMode(itmp, 1) = False Then
                                autosavefile = ""
                                openautorecover = False
                                FSO = Nothing
                                Exit Function
                            End If

                            If (checkFileforOpen(itmp, "", False, 0, "", False, Nothing, 0, False, "", bReadOnlyOpen, False, False, "", False, False, Nothing, Nothing, False, "") = False) Then
                                DeleteFileNew(itmp, "openselect", "")
                                autosavefile = ""
                                openautorecover = False
                                FSO = Nothing
                                Exit Function
                            Else
                                ' ReadOnlyFile keeps only the text after the last backslash plus "
                                ' (Read-Only)", so C:\d\a.tax gives "a.tax (Read-Only)". A
                                ' non-empty value later blocks the due-date save and triggers
                                ' OpenFileInReadOnlyMode with 2.
                                ReadOnlyFile = Mid(itmp, InStrRev(itmp, "\", Len(itmp), vbBinaryCompare) + 1) & " (Read-Only)"
                            End If
                        Else
                            autosavefile = ""
                            openautorecover = False
                            FSO = Nothing
                            Exit Function
                        End If
                    End If

                    If bTDSFormOpenFromVC Then
                        vc_reopned_file = itmp
                    End If

                    ' Do Not updated the File-Name & Address CellValue if it is a FileFormatVersion file 
                    '(because this formualtion is specific to Form 26,27 & 10B (in ProcessCellProps sub routine))
                    If bAvoid_Name_Address <> 2 Then bAvoid_Name_Address = 1

                    Fileopening = 1

                    If Not getfromfile(msfg1, itmp, False, False, "") Then
                        If bAvoid_Name_Address <> 2 Then bAvoid_Name_Address = 0
                        Fileopening = 0
                        autosavefile = ""
                        openautorecover = False
                        FSO = Nothing
                        Exit Function
                    End If

                    If bAvoid_Name_Address <> 2 Then bAvoid_Name_Address = 0

                    ' isduedatechanged is read after duedatestolist. The file is written back only
                    ' when no import, export or sample is active, the due dates changed,
                    ' FileLockedByError is not 1 and the file is not read-only. duechange is then
                    ' True, so setflags_forfile_edit receives it.
                    duedatestolist(msfg1, False, True, False, False, isduedatechanged)

                    If importall = 0 And ExportDataToTDS = 0 And sampleclick = False Then
                        If (isduedatechanged = True And Not FileLockedByError = 1) And ReadOnlyFile = "" Then
                            SaveToFile(msfg1, itmp, False, True, False, False)
                            duechange = True
                        End If
                    End If

                    setflags_forfile_edit(duechange)

                    ' VCmsgID is shown once and cleared so the message does not repeat on a later
                    ' open.
                    If VCmsgID <> "" Then MsgWelrezo(VCmsgID, "", "", "")
                    VCmsgID = ""

                    ''if file password is exists and file password is not as 'blank' i.e., ""

                    If (filepassword <> "" And msfg1.Rows > 1 And msfg1.Cols > 4) Then
                        msfg1.set_TextMatrix(1, 4, VB.Trim(filepassword))
                        setflags_forfile_edit(False)
                    End If

                    PANimageshow("MAIN", VB.Trim(txtname.Item(6).Text))
                    proc_stack = proc_stack & ">q2"

                    If TDSSWVersionConversionFlag = 1 Then

                        CheckAndDeleteOldTDSSubWindow(FSO.GetFileName(itmp))
                    End If

                    If ChkTop20Index(msfg1, False, False, "") = False Then
                        autosavefile = ""
                        Fileopening = 0
                        openautorecover = False
                        FSO = Nothing
                        Exit Function
                    End If
                    Fileopening = 0
                    ' The result is set to False even though the file loaded; only the recovery
                    ' branch returns True.
                    openautorecover = False

                    If ReadOnlyFile <> "" Then OpenFileInReadOnlyMode(itmp, 2) 'after resize codes and after setflags (to avoid txt-padding) for Read-only Files
                Else
                    openautorecover = False

                End If

            Else
                autosavefile = ""
                openautorecover = False
            End If


        End If

        FSO = Nothing

        Exit Function

ErrHand:

        ' Fileopening is reset so later code does not treat the form as mid-load. The return value
        ' keeps whatever was already assigned, so an error raised after the recovered file was
        ' marked loaded still returns True.
        Fileopening = 0

        Dim msg As String
        msg = Err.Description & Space(10) & "openautorecover"
        modFunction.msglog(msg, False, True)
        Exit Function

    End Function
    ''' <summary>
    ''' Applies a fixed layout to the main form: grid column widths (column 2 is hidden by width 0),
    ''' the colorin background on several controls, and mostly 9.75-point fonts. The lblerrlist
    ''' label is positioned relative to Label1(9).
    ''' </summary>
    Private Sub convertPixel1024()

        On Error GoTo ErrHand

        msfg1.set_ColWidth(0, 500)
        msfg1.set_ColWidth(1, 8410)
        msfg1.set_ColWidth(2, 0)
        msfg1.set_ColWidth(3, 2030)
        msfg1.set_ColWidth(4, 2030)
        msfg1.set_ColWidth(5, 2030)

        txtname.Item(2).BackColor = System.Drawing.ColorTranslator.FromOle(colorin)
        txtname.Item(2).Font = VB6.FontChangeSize(txtname.Item(2).Font, 9.75)

        Label1.Item(34).BackColor = System.Drawing.ColorTranslator.FromOle(colorin)
        Label1.Item(34).ForeColor = System.Drawing.ColorTranslator.FromOle(colorsubHeading)
        Label1.Item(15).BackColor = System.Drawing.ColorTranslator.FromOle(colorin)
        Label1.Item(15).Font = VB6.FontChangeSize(Label1.Item(15).Font, 9.75)
        lblchangestatus.BackColor = System.Drawing.ColorTranslator.FromOle(colorin)
        lblchangestatus.Font = VB6.FontChangeSize(lblchangestatus.Font, 9.75)

        frastatusdetails.BackColor = System.Drawing.ColorTranslator.FromOle(colorin)
        lstDuedate.Font = VB6.FontChangeSize(lstDuedate.Font, 9.75)
        cmbResStatus.Font = VB6.FontChangeSize(cmbResStatus.Font, 9.75)



        ' Resizes Label1 indices 0 to 11. Index 11 also takes Label1(15)'s background, which was
        ' set to colorin above.
        Dim j As Integer
        For j = 0 To 11
            Label1.Item(j).Font = VB6.FontChangeSize(Label1.Item(j).Font, 9.75)

            If j = 11 Then
                Label1.Item(j).Font = VB6.FontChangeSize(Label1.Item(j).Font, 9.75)
                Label1.Item(j).BackColor = Label1.Item(15).BackColor

            End If
        Next

        optmale.Font = VB6.FontChangeSize(optmale.Font, 9)

        optfemale.Font = VB6.FontChangeSize(optfemale.Font, 9)
        chkSenior.Font = VB6.FontChangeSize(chkSenior.Font, 9)
        chkSenior_new.Item(0).Font = VB6.FontChangeSize(chkSenior_new.Item(0).Font, 9)
        chkSenior_new.Item(1).Font = VB6.FontChangeSize(chkSenior_new.Item(1).Font, 9)
        txtfildate.Font = VB6.FontChangeSize(txtfildate.Font, 9.75)

        txtname.Item(6).Font = VB6.FontChangeName(txtname.Item(6).Font, "Verdana")
        txtname.Item(3).Font = VB6.FontChangeName(txtname.Item(3).Font, "Verdana")
        txtname.Item(8).Font = VB6.FontChangeName(txtname.Item(8).Font, "Verdana")
        txtname.Item(9).Font = VB6.FontChangeName(txtname.Item(9).Font, "Verdana")

        ' When j reaches 2 it is moved to 3, so txtname(2), already resized above, is skipped.
        ' Indices 0, 1 and 3 to 9 get 9.75 points.
        For j = 0 To 9
            If j = 2 Then
                j = 3
            End If
            txtname.Item(j).Font = VB6.FontChangeSize(txtname.Item(j).Font, 9.75)
        Next
        ''lblHeading resize starts here

        lblHeading.Item(0).Font = VB6.FontChangeSize(lblHeading.Item(0).Font, 12)

        lblHeading.Item(1).Font = VB6.FontChangeSize(lblHeading.Item(1).Font, 12)

        lblHeading.Item(2).Font = VB6.FontChangeSize(lblHeading.Item(2).Font, 9.75)
        lblHeading.Item(3).Font = VB6.FontChangeSize(lblHeading.Item(3).Font, 9.75)
        lblHeading.Item(4).Font = VB6.FontChangeSize(lblHeading.Item(4).Font, 9.75)
        lblHeading.Item(5).Font = VB6.FontChangeSize(lblHeading.Item(5).Font, 9.75)

        ''lblHeading resize ends here
        ChkArray.Item(8).Font = VB6.FontChangeSize(ChkArray.Item(8).Font, 9.75)
        ChkArray.Item(6).Font = VB6.FontChangeSize(ChkArray.Item(6).Font, 9.75)
        ChkArray.Item(7).Font = VB6.FontChangeSize(ChkArray.Item(7).Font, 9.75)

        ChkArray.Item(3).Font = VB6.FontChangeSize(ChkArray.Item(3).Font, 9.75)
        ChkArray.Item(4).Font = VB6.FontChangeSize(ChkArray.Item(4).Font, 9.75)
        ChkArray.Item(5).Font = VB6.FontChangeSize(ChkArray.Item(5).Font, 9.75)
        ChkArray.Item(1).Font = VB6.FontChangeSize(ChkArray.Item(1).Font, 9.75)
        ChkArray.Item(2).Font = VB6.FontChangeSize(ChkArray.Item(2).Font, 9.75)
        ChkArray.Item(0).Font = VB6.FontChangeSize(ChkArray.Item(0).Font, 9.75)
        chkfillingdate.BackColor = Label1.Item(8).BackColor


        lbl78reg.BringToFront()
        ' Label1(9)'s pixel position is converted to twips, shifted 1000 twips left and 900 twips
        ' down, and converted back to pixels. The offset is therefore fixed in twips and scales
        ' with the display's twips-per-pixel.
        lblerrlist.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Label1.Item(9).Left) - (200 * 5))
        lblerrlist.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Label1.Item(9).Top) + (150 * 6))


        Exit Sub

ErrHand:

        ' Error 380 shows message 581, and any other error is logged. Resume Next then continues
        ' with the statement after the failing one, so one rejected property does not stop the
        ' rest of the layout.
        If Err.Number = 380 Then 'Invalid property value

            MsgWelrezo("581", "", "", "")

        Else

            Dim msg As String
            msg = Err.Description & Space(10) & "convertPixel1024"
            modFunction.msglog(msg, False, True)

        End If

        Resume Next

    End Sub

End Class
