' Helpers for GST return handling: moving downloaded files into an Imported folder, running a
' summary download and compare, checking a GSTIN edit against its state code, renaming per-GSTIN
' folders, auto-completing typed dates, typing grid columns, and creating folders with retries.
' Each routine traps errors with On Error GoTo and logs the message plus its own name through
' msglog instead of raising to the caller. Several routines read shared state from frmmain
' controls and grid cells, and from module-level variables such as Gridfocus, GSTINStrBeforeEdit
' and txtContent.
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Module modFunction4
	Public Sub movtoXML_import(ByVal cmbXMLay As String)
        On Error GoTo ErrPart
        Dim fs As Scripting.FileSystemObject
        Dim Src_folder_path As String
        Dim dst_folder_path As String
        Dim fldr As Object
        Dim fldrFiles As Object
        Dim oFile As Object
        fs = New Scripting.FileSystemObject
        ' The first four characters are read as a year, so "2021-22" gives 2021 and uses the XML
        ' tree, while "2022-23" uses the JSON tree; a non-numeric prefix gives Val 0 and also
        ' falls to XML.
        If Val(Mid(cmbXMLay, 1, 4)) < "2022" Then
            Src_folder_path = filemodule.data_folder_path & "\XML\" & cmbXMLay & "\Imported"
            dst_folder_path = filemodule.data_folder_path & "\XML\" & cmbXMLay & "\Downloads"
        Else
            Src_folder_path = filemodule.data_folder_path & "\JSON\" & cmbXMLay & "\Imported"
            dst_folder_path = filemodule.data_folder_path & "\JSON\" & cmbXMLay & "\Downloads"
        End If
        ' Nothing is moved unless the Downloads folder exists; the Imported folder is created on
        ' demand only in that case.
        If fs.FolderExists(dst_folder_path) Then
            If Not fs.FolderExists(Src_folder_path) Then CreateFolderRecursive(Src_folder_path)
            fldr = fs.GetFolder(dst_folder_path)
            fldrFiles = fldr.Files
            For Each oFile In fldrFiles
                ' A same-named file already in Imported is deleted first, so the moved file takes
                ' its place.
                If fs.FileExists(Src_folder_path & "\" & oFile.Name) Then
                    DeleteFileNew(Src_folder_path & "\" & oFile.Name, "movtoXML_import", "")
                End If
                MoveFileNew(dst_folder_path & "\" & oFile.Name, Src_folder_path & "\", "movtoXML_import")
            Next
        End If
        fs = Nothing
        fldr = Nothing
        fldrFiles = Nothing
        oFile = Nothing
        Exit Sub
ErrPart:
        msglog(Err.Description & Space(10) & "movtoXML_import")
	End Sub

	Public Sub GST_Download_and_Compare_Summary(ByVal FormName As String)
        On Error GoTo ErrPart
        Dim filenm As String
        Dim reftag As String
        Dim GSTIn As String
        Dim retperiod As String
        Dim Version As String
        Dim itctype As Byte
        Dim monthflag As Byte
        Dim returntype As Byte
        Dim totalmonth As Byte
        Dim ErrorCode As String
        Dim ErrDesc As String
        Dim mappdbpath As String
        Dim Header_select As String
        Dim FName As String
        Dim original_vno_required As Integer
        Dim error_code As Integer
        Dim error_msg As String
        filenm = ""
        reftag = ""
        GSTIn = ""
        retperiod = ""
        Version = ""
        itctype = 0
        monthflag = 10
        returntype = 0
        totalmonth = 0
        ErrorCode = ""
        ErrDesc = ""
        mappdbpath = ""
        Header_select = ""
        FName = ""
        original_vno_required = -1
        error_code = 0
        error_msg = ""
        ' The summary step runs only when GST_Getrequest reports success; FName passes on whatever
        ' value it holds after that call.
        If GST_Getrequest(GSTIn, totalmonth, monthflag, FormName, retperiod, Version, ErrorCode, ErrDesc, original_vno_required, FName, returntype, error_code) = True Then
            ' Only GSTR1 and GSTR2 get a header path; any other form name reaches
            ' GeneratepaperReturn_Summary with an empty Header_select.
            If UCase(FormName) = "GSTR1" Then
                Header_select = "<sec_sum>\<{>\<cpty_sum>"
            ElseIf UCase(FormName) = "GSTR2" Then
                Header_select = "<section_summary>\<{>\<cpty_sum>"
            End If
            GeneratepaperReturn_Summary(FormName, FName, Header_select)

        End If

        Exit Sub
ErrPart:
        ErrDesc = Err.Description & Space(10) & "GST_Download_and_Compare_Summary"
        msglog((ErrDesc))
	End Sub
	<System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)> Public Sub ChangeMDIcaption()
        On Error GoTo ErrPart
        Dim fs As Scripting.FileSystemObject
        Exit Sub
ErrPart:
        msglog((Err.Description & Space(10) & "ChangeMDIcaption"))
    End Sub
    ''' <summary>
    ''' Returns True unless the state code in the pre-edit GSTIN differs from the first two
    ''' characters of the new one, in which case the textbox is restored and False is returned.
    ''' </summary>
    Public Function Check_GSTINStateCodeEdit(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal GSTINstr As String) As Boolean
        On Error GoTo ErrPart
        Dim CheckGSTINStateCodeEdit_bkup As Boolean
        ' Gridfocus is saved so the error path can put it back.
        CheckGSTINStateCodeEdit_bkup = Gridfocus
        Dim statecode As String
        Check_GSTINStateCodeEdit = True
        ' No check is made while grid cell (7,29) is blank.
        If Trim(msfg1.TextMatrix(7, 29)) = "" Then
        Else
            If Trim(GSTINStrBeforeEdit) <> "" Then
                ' The state code is read from characters 4–5 of the trimmed pre-edit value; for a
                ' value like "XYZ27..." this gives "27", so a new GSTIN starting "29" fails.
                statecode = Mid(Trim(GSTINStrBeforeEdit), 4, 2)
                If Trim(statecode) <> "" Then
                    If statecode <> Mid(Trim(GSTINstr), 1, 2) Then
                        ' Gridfocus is held True only while the textbox is reset, then set to
                        ' False rather than to its saved value.
                        Gridfocus = True
                        frmmain.txtname(11).Text = Mid(Trim(GSTINStrBeforeEdit), 4)
                        Gridfocus = False
                        MsgWelrezo("1778")
                        Check_GSTINStateCodeEdit = False
                    End If
                End If
            End If
        End If
        Exit Function
ErrPart:
        Gridfocus = CheckGSTINStateCodeEdit_bkup
        msglog((Err.Description & Space(10) & "Check_GSTINStateCodeEdit"))
    End Function
    ''' <summary>
    ''' In the downloaded, uploaded and imported folders of the company in txtname(2), the old GSTIN
    ''' folder is renamed to the new GSTIN from txtname(11), with spaces stripped from both names.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)> Public Sub RenameGSTINFolder_OnChange(ByVal OldGSTIN As String)
        On Error GoTo ErrPart
        Dim fs As New Scripting.FileSystemObject
        OldGSTIN = Replace(OldGSTIN, " ", "")
        If fs.FolderExists(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & OldGSTIN) Then
            ' If a folder for the new GSTIN already exists, the old folder stays where it is.
            If Not fs.FolderExists(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & Replace(frmmain.txtname(11).Text, " ", "")) Then
                Rename(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & OldGSTIN, GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & Replace(frmmain.txtname(11).Text, " ", ""))
            End If
        End If
        If fs.FolderExists(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\uploaded\" & OldGSTIN) Then
            If Not fs.FolderExists(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\uploaded\" & Replace(frmmain.txtname(11).Text, " ", "")) Then
                Rename(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\uploaded\" & OldGSTIN, GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\uploaded\" & Replace(frmmain.txtname(11).Text, " ", ""))
            End If
        End If
        If fs.FolderExists(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\imported\" & OldGSTIN) Then
            If Not fs.FolderExists(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\imported\" & Replace(frmmain.txtname(11).Text, " ", "")) Then
                Rename(GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\imported\" & OldGSTIN, GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\imported\" & Replace(frmmain.txtname(11).Text, " ", ""))
            End If
        End If
        fs = Nothing
        Exit Sub
ErrPart:
        fs = Nothing
        msglog((Err.Description & Space(10) & "RenameGSTINFolder_OnChange"))
    End Sub
    ''' <summary>
    ''' When it completes a date, it appends month and year to the typed day and sets KeyAscii to 0
    ''' so the keystroke is consumed.
    ''' </summary>
    Public Function checkDate_TofillMonth(ByRef KeyAscii As Integer, ByRef txtinput As System.Windows.Forms.TextBox, ByRef MonthFill_Flag As Boolean)
        On Error GoTo ErrPart
        Dim monthNum As String
        Dim Slash1 As String = "-"
        Dim blnLastDigit As Boolean
        Dim todayYear As String
        '***** If BackSpace Or Esc key is pressed
        If KeyAscii = Keys.Back Or KeyAscii = Keys.Escape Or KeyAscii = Keys.Return Then Exit Function
        '***** If user input first month characterwise
        If txtinput.SelectionStart = 0 Then
            ' A first digit of 4–9 cannot begin a two-digit day, so "7" becomes "07" at once;
            ' digits 0–3 and non-digits wait for more input.
            If Not IsNumeric(Chr(KeyAscii)) OrElse Val(Chr(KeyAscii)) <= 3 Then
            Else
                txtinput.Text = "0" & Chr(KeyAscii)
                MonthFill_Flag = True
            End If
        End If
        ' At caret 1, a second digit completes the day, e.g. "1" then "5" gives "15"; a separator
        ' (. / space -) also triggers the fill and is used between the parts.
        If MonthFill_Flag = False And (txtinput.SelectionStart = 1 Or txtinput.SelectionStart = 2) Then
            If IsNumeric(Chr(KeyAscii)) And txtinput.SelectionStart = 1 Then
                ' If the text is already longer than three characters, the key is left to normal
                ' handling.
                If Len(txtinput.Text) > 3 Then
                    Exit Function
                End If
                '****** If user input second character of month
                txtinput.Text = txtinput.Text & Chr(KeyAscii)
                MonthFill_Flag = True
            Else
                Select Case Chr(KeyAscii)
                    Case "."c
                        MonthFill_Flag = True
                    Case "/"c
                        MonthFill_Flag = True
                    Case " "c
                        MonthFill_Flag = True
                    Case "-"c
                        MonthFill_Flag = True
                End Select
                ' Slash1 takes any key here, but it is only used when one of the separators above
                ' set the flag.
                Slash1 = Chr(KeyAscii)
                ' A separator typed after a two-digit day moves the later selection one place
                ' right.
                If MonthFill_Flag = True And txtinput.SelectionStart = 2 Then
                    blnLastDigit = True
                    txtinput.SelectedText = ""
                End If
            End If
        End If
        If MonthFill_Flag = True Then
            monthNum = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth"))
            monthNum = RetrunMonthNumber(monthNum)
            ' The year is the text before the first "-" in grid cell (0,3).
            todayYear = Mid((frmmain.msfg1.TextMatrix(0, 3)), 1, InStr(1, frmmain.msfg1.TextMatrix(0, 3), "-") - 1)
            ' Month numbers below 4 move to the following year: with "2023" and month 2 the year
            ' becomes 2024, while month 7 stays 2023.
            If Val(monthNum) < 4 Then
                todayYear = Val(todayYear) + 1
            End If
            ' For example "07" with "-", month "08" and year "2023" gives "07-08-2023".
            txtinput.Text = txtinput.Text & Slash1 & monthNum & Slash1 & todayYear
            If blnLastDigit Then
                txtinput.SelectionStart = 3
            Else
                txtinput.SelectionStart = 2
            End If
            ' The filled-in month and year stay selected, so the next keystroke overwrites them.
            txtinput.SelectionLength = Len(txtinput.Text) - txtinput.SelectionStart
            txtinput.Focus()
            ' If the result is not a valid date, the selected fill is removed and only the day
            ' remains.
            If CommonObj.is_date_fromDLL(datevalidity(txtinput.Text)) = False Then
                txtinput.SelectedText = ""
            End If
            ' txtContent keeps the completed text.
            txtContent = txtinput.Text
            KeyAscii = 0
        End If
        Exit Function
ErrPart:
        msglog((Err.Description & Space(10) & "checkDate_TofillMonth"))
    End Function
    ''' <summary>
    ''' A ColsArr_Ubound of -2 means the whole of ColsArr is used; any other value sets the last
    ''' index.
    ''' </summary>
    Public Sub GetColTypesFormatchingCols(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByRef ColsArr() As String, ByRef ColTypeArr() As String, ByVal EndRow_cat As Integer, ByVal ColsArr_Ubound As Integer)
        On Error GoTo ErrPart
        Dim i As Integer
        ReDim ColTypeArr(IIf(ColsArr_Ubound <> -2, ColsArr_Ubound, UBound(ColsArr)))
        For i = LBound(ColsArr) To IIf(ColsArr_Ubound <> -2, ColsArr_Ubound, UBound(ColsArr))
            ' Each type comes from checkfordatavalidity, using the row after EndRow_cat (columns
            ' 11 and 15) and the column name.
            ColTypeArr(i) = Trim(checkfordatavalidity(Trim(msfg.TextMatrix(EndRow_cat + 1, 11)), Trim(msfg.TextMatrix(EndRow_cat + 1, 15)), ColsArr(i)))
        Next
        Exit Sub
ErrPart:
        msglog((Err.Description & Space(10) & "GetColTypesFormatchingCols"))
    End Sub
	Public Function CreateFolderNew(ByVal FolderName As String, ByVal Proc_name As String) As Boolean
        On Error GoTo ErrPart
        Dim fs As Scripting.FileSystemObject
        fs = New Scripting.FileSystemObject
        Dim ErrorCount As Byte
        fs.CreateFolder((FolderName))
        CreateFolderNew = True
        fs = Nothing
        Exit Function
ErrPart:
        ' The retry count is local to the call, so each call gets up to five retries.
        If ErrorCount < 5 Then
            ErrorCount = ErrorCount + 1
            msglog((Err.Description & Space(10) & "Called ProcName:" & Proc_name & ", Foldername:" & FolderName & ", errorCount:" & ErrorCount & Space(10) & "CreateFolderNew"))
            ' After a 500 ms wait, Resume runs the failing CreateFolder line again, so a call
            ' makes up to six attempts in all.
            Sleep(500)
            Resume
        End If
        ' Once the retries are used up, the final error is logged and the function returns False.
        msglog((Err.Description & Space(10) & "Called ProcName:" & Proc_name & ", Foldername:" & FolderName & Space(10) & "CreateFolderNew"))
        fs = Nothing
	End Function

End Module
