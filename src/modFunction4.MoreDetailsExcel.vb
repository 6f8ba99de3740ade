' Works with linked Excel workbooks for the extra-details sub-windows: it exports a grid to a new
' workbook, records or removes the link to that workbook, counts data rows in it, and reads its
' data back into an array. The link lives as arguments in frmmain.msfg1 cell (7,17), which
' MoreDetSwXlDet_Save2Top10Rows writes and GetMoreDetXlDataToArray reads. In both the counting and
' reading paths, data sheets are those whose code name starts with "SHDATA" and whose cell A1
' matches the sub-window name. GetMoreDetXlDataToArray caches each sheet's array in
' frmmain.XlClxn_SwMoreDet, and CloseExcel releases the Excel objects at the end of the counting
' and reading paths.
Imports ADODB
Imports TelvaNix.modFunction3
Imports TelvaNix.modFunction
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4
    ''' <summary>
    ''' Adds up row counts from every matching SHDATA sheet and reports status through Removelink: 5
    ''' means the file is missing, 6 means the workbook could not be opened, and 7 means validation
    ''' failed while no other code was set. If an error occurs, the function returns whatever
    ''' partial sum it has reached.
    ''' </summary>
    Public Function GetTotalRowCount(ByVal ExcelPath As String, ByVal sw_name As String, ByRef Removelink As Integer) As Integer
        'checks whether the data has been entered in the excel file for each extra details PAYMENT RECEIPT sheets
        'Call assumes that the xl_file is already validated
        'sw_name refers to "Payment Receipt"
        On Error GoTo err_err
        Dim ErrStr As String, msgboxstr As String, msgboxhead As String, msgboxdata As String
        Dim xlapp As Object, xlWB As Object, xlSH As Object, xlDataSh As Object
        Dim chk_file As New Scripting.FileSystemObject
        Dim valcheck As Boolean
        GetTotalRowCount = 0
        ' Starting from Nothing lets CloseExcel in the error handler run even when no workbook was
        ' opened.
        xlSH = Nothing : xlWB = Nothing : xlapp = Nothing
        If chk_file.FileExists(ExcelPath) = True Then
            If SetXlObjects("±XLPATH±" & ExcelPath & "±XLPATH±", xlapp, xlWB, valcheck, True) = True Then
                If ValidateMoreDetails_Excel(xlapp, xlWB, valcheck, sw_name, True, Nothing, Removelink) = True Then
                    'go thru the sheets to find those starting with shdata
                    For Each xlSH In xlWB.Worksheets
                        If InStr(1, xlSH.codename, "SHDATA", vbTextCompare) = 1 Then
                            'now check if the sheet relates to the same sw_name and category in question
                            If UCase(Trim(xlSH.Cells(1, 1).value)) = UCase(Trim(sw_name)) Then
                                ' A sheet counts only when its used-row count is at least the
                                ' number in C1, and then its whole count is added. For example, 12
                                ' used rows with C1 = 5 gives 12 - 5 + 1 = 8 > 0, so 12 is added.
                                If get_TextUsedRangeRowCol(xlSH, False, False, True, False) - Val(xlSH.Cells(1, 3).value) + 1 > 0 Then GetTotalRowCount = GetTotalRowCount + get_TextUsedRangeRowCol(xlSH, False, False, True, False)
                            End If
                        End If
                    Next
                Else
                    ' This keeps any nonzero code that ValidateMoreDetails_Excel already put in
                    ' Removelink and only falls back to 7.
                    If Removelink = 0 Then Removelink = 7
                End If
            Else
                Removelink = 6
            End If
            If Removelink = 1 Then
                msgboxstr = "1648" : msgboxhead = "" : msgboxdata = "" : ErrStr = ""
                MsgWelrezo(msgboxstr, msgboxhead, msgboxdata, ErrStr)
            ElseIf Removelink = 2 Then
                ErrStr = "1649" : msgboxhead = "dest_ay"
                ' Builds a short year label from characters 3–4 and 8–9 of AssYear. For a value
                ' like "2023-2024", this gives "23-24".
                msgboxdata = Mid(AssYear, 3, 2) & "-" & Mid(AssYear, 8, 2)
                msgboxstr = ""
                MsgWelrezo(ErrStr, msgboxhead, msgboxdata, msgboxstr)
            ElseIf Removelink = 3 Then
                ErrStr = "1650" : msgboxhead = "" : msgboxdata = "" : msgboxstr = ""
                MsgWelrezo(ErrStr, msgboxhead, msgboxdata, msgboxstr)
            ElseIf Removelink = 4 Then
                ErrStr = "1651" : msgboxhead = "" : msgboxdata = "" : msgboxstr = ""
                MsgWelrezo(ErrStr, msgboxhead, msgboxdata, msgboxstr)
            ElseIf Removelink = 6 Or Removelink = 7 Then
                ErrStr = "1658" : msgboxhead = "" : msgboxdata = "" : msgboxstr = ""
                MsgWelrezo(ErrStr, msgboxhead, msgboxdata, msgboxstr)
            End If
            ' CloseExcel is reached on every path where the file exists, including failed opens,
            ' so the Excel references are always released.
            CloseExcel(xlapp, xlWB, xlSH, valcheck)
        Else
            ErrStr = 1531 : msgboxhead = "" : msgboxdata = "" : msgboxstr = ""
            MsgWelrezo(ErrStr, msgboxhead, msgboxdata, msgboxstr)
            ' Code 5 is set only here, after the missing-file message, so the message block above
            ' never shows for it.
            Removelink = 5
        End If

        Exit Function
err_err:
        ErrStr = Err.Description & Space(10) & "GetTotalRowCount"
        CloseExcel(xlapp, xlWB, xlSH, valcheck)
        msglog(ErrStr, False, True)
    End Function
    ''' <summary>
    ''' Builds a new workbook from the SW_ExtraDetails.xlt template, saves it under the data folder,
    ''' and records it as the linked file for the sub-window. It then leaves Excel visible for the
    ''' user. The grid's Row/Col and the global rowsel/colsel are saved at the start and restored at
    ''' the end.
    ''' </summary>
    Public Sub ExportExtraDetailsSubtableToExcel(ByRef Form1 As Object, _
                                                     ByRef msfg1 As AxwingridCAERPV1.Axwingrid, _
                                                     ByRef txtinput As TextBox, _
                                                     ByRef lstsalaryitems As WinListBox, _
                                                     ByRef CommonDialog1 As Object, _
                                                     ByRef pBar As ProgressBar, _
                                                     ByRef subwindowname As String)
        On Error GoTo err_err
        Dim rowselsave As Integer, colselsave As Integer, chkstr As String, xltempfilepath As String
        Dim xlapp As Object, xlWBss As Object, xlSHss As Object, xlWB As Object, xlSH As Object
        Dim chk_file As New Scripting.FileSystemObject, row As Integer, col As Integer, subw As String, formulastr As String
        If InstalledSetupOption = 2 Then
            If ChkFeatureAvailable(Form1, "OTHERS", True, False) = False Then Exit Sub
        End If
        ' This is a string comparison, so it orders four-digit years correctly. Years before 2022
        ' use the XML folder, and later years use the JSON folder.
        If ay_First_part < "2022" Then
            xltempfilepath = chk_file.BuildPath(data_folder_path, "\" & "XML\" & frmmain.txtname(2).Text)
        Else
            xltempfilepath = chk_file.BuildPath(data_folder_path, "\" & "JSON\" & frmmain.txtname(2).Text)
        End If
        ' "DEPRECIATIONNEW" shares the link name "Depreciation_Link". Every other sub-window gets
        ' its own name followed by "_Link".
        If UCase(Trim(subwindowname)) = "DEPRECIATIONNEW" Then
            subw = "Depreciation_Link"
        Else
            subw = subwindowname & "_Link"
        End If
        xltempfilepath = xltempfilepath & "\" & GetXlFileName(subw, Replace(frmmain.txtname(6).Text, " ", ""), False)

        row = msfg1.Row
        col = msfg1.Col
        rowselsave = rowsel : colselsave = colsel
        chkstr = checkfordatavalidity(Trim(msfg1.TextMatrix(rowsel, 11)), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
        ' Any cell edit in progress is committed through the owning form's txtinput_Leave before
        ' exporting, so the exported grid includes the typed value.
        If txtinput.Visible = True Then
            If (Mid(Trim(chkstr), 1, 1) = "L" Or Mid(Trim(chkstr), 1, 1) = "W") And _
                ThisColHasControl(msfg1.TextMatrix(rowsel, 10), "P", colsel, "", False) = True Then lstsalaryitems.Visible = False
            If Form1 Is My.Forms.m_frmforms Then
                frmforms.txtinput_Leave((Nothing), (New System.EventArgs))
            ElseIf Form1 Is My.Forms.m_frmSal1 Then
                frmSal1.txtinput_Leave((Nothing), (New System.EventArgs), False, False)
            ElseIf Form1 Is My.Forms.m_frmfbt Then
                frmfbt.txtinput_Leave((Nothing), (New System.EventArgs))
            End If
            txtinput.Visible = False
        End If
        CreateExcelappObject(xlapp)
        xlapp.ScreenUpdating = False
        xlWBss = xlapp.Workbooks.add(curdir1 & "\Docs\" & "SW_ExtraDetails.xlt")
        If xlapp.version > 11 Then
            xltempfilepath = xltempfilepath & ".xlsx"
        Else
            xltempfilepath = xltempfilepath & ".xls"
        End If
        If chk_file.FileExists(xltempfilepath) = True Then
            ' If the user declines to overwrite, Excel is quit and every reference is dropped
            ' before leaving, so no hidden Excel instance stays behind.
            If MsgWelrezo(1529, "FILEPATH", xltempfilepath, "") = vbNo Then
                'abort currently executing function
                'send control back
                ExcelWorkBookClose(xlWBss, False)
                xlapp.Quit()
                xlSH = Nothing
                xlWBss = Nothing
                xlapp = Nothing
                chk_file = Nothing
                Exit Sub
            End If
            'delete the file if it exists
            On Error Resume Next
            chk_file.DeleteFile(xltempfilepath, True)
            ' Error 70 is "Permission denied", which usually means the old file is still open. The
            ' export then stops instead of saving over a locked file.
            If Err.Number = 70 Then
                On Error GoTo err_err
                'remove link flag is set , file says permission denied, then abort the function
                'immaterial of any condition
                MsgWelrezo(831, "FILEPATH", xltempfilepath, "")
                'abort currently executing function
                'send control back
                ExcelWorkBookClose(xlWBss, False)
                xlapp.Quit()
                xlSH = Nothing
                xlWBss = Nothing
                xlapp = Nothing
                chk_file = Nothing
                Exit Sub
            End If
            On Error GoTo err_err
        End If
        ExportGridDesign_XtraDetXl(msfg1, subwindowname, xlapp, xlWBss, lstsalaryitems, pBar)
        xlWBss.SaveAs(filename:=xltempfilepath, FileFormat:=IIf(xlapp.version > 11, 51, xlNormal))
        xlSH = xlWBss.Worksheets(1)
        xlSH.Activate()
        ' The link is recorded only after SaveAs succeeds, so a failed save never leaves a link to
        ' a file that was never written.
        MoreDetSwXlDet_Save2Top10Rows(subwindowname, xltempfilepath)
        xlapp.ScreenUpdating = True
        xlapp.Visible = True
        ' The references are dropped without calling Quit, so the visible Excel session stays open
        ' for the user.
        xlapp = Nothing
        xlWBss = Nothing
        xlSH = Nothing
        rowsel = rowselsave : colsel = colselsave
        msfg1.Col = col : msfg1.Row = row

        Exit Sub
err_err:
        chkstr = Err.Description & Space(10) & "ExportExtraDetailsSubtableToExcel"
        ' Excel is quit only when it was created. The grid selection is restored only in that case
        ' as well.
        If Not xlapp Is Nothing Then
            xlapp.ScreenUpdating = True
            If Not xlWBss Is Nothing Then ExcelWorkBookClose(xlWBss, False)
            xlapp.Quit()
            xlSH = Nothing
            xlWBss = Nothing
            xlapp = Nothing
            rowsel = rowselsave : colsel = colselsave
            msfg1.Col = col : msfg1.Row = row
        End If
        msglog(chkstr, False, True)
    End Sub
    ''' <summary>
    ''' Adds or removes a sub-window's link inside the argument string in frmmain.msfg1 cell (7,17).
    ''' ImportFromXLsubtables holds a comma-separated list of linked sub-windows, and a separate
    ''' argument named after each sub-window holds its path. In both directions, dataentered is set
    ''' only when something was written.
    ''' </summary>
    Public Sub MoreDetSwXlDet_Save2Top10Rows(ByVal subwindowname As String, Optional ByVal xl_path As String = "", Optional ByVal flgClear As Boolean = False)
        On Error GoTo err_err
        Dim importvalues As String, chkstr As String, matchposition As Integer

        If flgClear = False Then
            'overwrite the XL file column whereever required
            importvalues = getArgColVal("ImportFromXLsubtables", frmmain.msfg1.TextMatrix(7, 17))
            ' Wrapping both sides in commas makes the match whole-name only. For example, ",A,B,"
            ' contains ",B," but ",AB," does not.
            If InStr(1, "," & importvalues & ",", "," & subwindowname & ",", vbTextCompare) = 0 Then
                importvalues = importvalues & IIf(importvalues <> "", ",", "") & subwindowname
            End If
            ' The data folder is stored as $DataPath$ so the link survives a moved data folder.
            ' GetMoreDetXlDataToArray swaps it back.
            xl_path = Replace(xl_path, data_folder_path, "$DataPath$", , , vbTextCompare)
            frmmain.msfg1.TextMatrix(7, 17) = Add_OR_Remove_Arg("ImportFromXLsubtables", importvalues, frmmain.msfg1.TextMatrix(7, 17), False)
            frmmain.msfg1.TextMatrix(7, 17) = Add_OR_Remove_Arg(subwindowname, xl_path, frmmain.msfg1.TextMatrix(7, 17), False)
            setflags_forfile_edit(False)
            dataentered = True
        Else
            importvalues = getArgColVal("ImportFromXLsubtables", frmmain.msfg1.TextMatrix(7, 17))
            matchposition = InStr(1, "," & importvalues & ",", "," & subwindowname & ",", vbTextCompare)
            If matchposition > 0 Then
                ' Cutting the name out leaves the surrounding commas. For example, ",A,B," becomes
                ' ",A,", Mid then strips it to "A", and a lone "," means the list is now empty.
                importvalues = Replace("," & importvalues & ",", "," & subwindowname & ",", ",", , , vbTextCompare)
                If Trim(importvalues) = "," Then
                    importvalues = ""
                Else
                    importvalues = Mid(importvalues, 2, Len(importvalues) - 2)
                End If
                ' When the list becomes empty, the last argument passed is True, so the
                ' ImportFromXLsubtables argument is dropped rather than stored as an empty value.
                frmmain.msfg1.TextMatrix(7, 17) = Add_OR_Remove_Arg("ImportFromXLsubtables", importvalues, frmmain.msfg1.TextMatrix(7, 17), IIf(importvalues = "", True, False))
                frmmain.msfg1.TextMatrix(7, 17) = Add_OR_Remove_Arg(subwindowname, "", frmmain.msfg1.TextMatrix(7, 17), True)
                setflags_forfile_edit(False)
                dataentered = True
            End If
        End If

        Exit Sub
err_err:
        chkstr = Err.Description & Space(10) & "MoreDetSwXlDet_Save2Top10Rows"
        msglog(chkstr, False, True)
    End Sub
    ''' <summary>
    ''' Returns True with arraydata filled from the first SHDATA sheet whose A1 matches sw_name
    ''' (case-insensitive) and whose D1 equals sw_cat (case-sensitive, trimmed). It returns False
    ''' when the linked file is missing or no sheet matches. CollctnKey always receives the cache
    ''' key so the caller can refer to the cached entry.
    ''' </summary>
    Public Function GetMoreDetXlDataToArray(ByRef arraydata(,) As Object, ByVal sw_name As String, ByVal sw_cat As String, ByRef CollctnKey As String) As Boolean
        GetMoreDetXlDataToArray = False
        On Error GoTo err_err
        'This function takes in the sw name and sw_cat as input, identifies the corresponding linked xl_path
        'as present in the arg IMPORTFROMXLSUBTABLES
        'looks for the sheets made for this data and prepares
        Dim mystr As String, chk_file As New Scripting.FileSystemObject, xl_path As String
        Dim xlapp As Object = Nothing, xlWB As Object = Nothing, xlSh As Object = Nothing, bookok As Boolean

        If frmmain.XlClxn_SwMoreDet Is Nothing Then frmmain.XlClxn_SwMoreDet = New Collection
        mystr = sw_name & "%%EXTXL%%" & sw_cat
        CollctnKey = mystr
        ' A cache hit returns at once without opening Excel. That means edits made to the workbook
        ' after the first read are not seen through this function.
        If GetValGivenKey_Collection(frmmain.XlClxn_SwMoreDet, mystr, arraydata) = True Then
            GetMoreDetXlDataToArray = True
            Exit Function
        End If

        ' Reads the path stored by MoreDetSwXlDet_Save2Top10Rows from cell (7,17) and expands
        ' $DataPath$ again.
        xl_path = GetOrSetArgValue(frmmain.msfg1.TextMatrix(7, 17), "#" & sw_name & "$", "|", "", False, "")
        xl_path = Replace(xl_path, "$DataPath$", data_folder_path, , , vbTextCompare)
        If chk_file.FileExists(xl_path) = False Then Exit Function

        'open the file
        If SetXlObjects("±XLPATH±" & xl_path & "±XLPATH±", xlapp, xlWB, bookok, False) = True Then
            'go thru the sheets to find those starting with shdata
            For Each xlSh In xlWB.Worksheets
                If InStr(1, xlSh.codename, "SHDATA", vbTextCompare) = 1 Then
                    'now check if the sheet relates to the same sw_name and category in question
                    If UCase(Trim(xlSh.Cells(1, 1).value)) = UCase(Trim(sw_name)) Then
                        If Trim(xlSh.Cells(1, 4).value) = Trim(sw_cat) Then
                            XlRangetoArr_Clip(xlSh, arraydata, 1, 1, -1, -1)
                            ' Only a sheet that matches is cached, so a later call for a pair with
                            ' no match opens the workbook again.
                            frmmain.XlClxn_SwMoreDet.Add(arraydata, mystr)
                            GetMoreDetXlDataToArray = True
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
        CloseExcel(xlapp, xlWB, xlSh, bookok)
        Exit Function
err_err:
        mystr = Err.Description & Space(5) & "xl_path=" & xl_path & Space(5) & "GetMoreDetXlDataToArray"
        CloseExcel(xlapp, xlWB, xlSh, bookok)
        msglog(mystr, False, True)
    End Function
    ''' <summary>
    ''' Collection.Item raises an error for a missing key. The handler turns that into a False
    ''' result and leaves rVal unchanged. VB Collection keys are compared without regard to case.
    ''' </summary>
    Public Function GetValGivenKey_Collection(ByRef gCollection As Collection, ByRef gKey As String, ByRef rVal As Object) As Boolean
        GetValGivenKey_Collection = False
        On Error GoTo err_err
        'gives back the value for the arg gKey
        rVal = gCollection.Item(gKey)
        GetValGivenKey_Collection = True
        Exit Function
err_err:
    End Function
    ''' <summary>
    ''' The workbook is closed only when BookOpen is False, and events are switched off around the
    ''' close so workbook event code does not run. Excel itself is never quit here. All three
    ''' references are set to Nothing whether or not a close took place.
    ''' </summary>
    Public Sub CloseExcel(ByRef xlapp As Object, ByRef xlWB As Object, ByRef xlSH As Object, Optional ByRef BookOpen As Boolean = False)
        On Error GoTo err_err
        If BookOpen = False Then
            If Not xlapp Is Nothing And Not xlWB Is Nothing Then
                xlapp.EnableEvents = False
                ExcelWorkBookClose(xlWB, True)
                xlapp.EnableEvents = True
                'don't quit excel here unless it was membership entry that opened it!!!!
                'still don't quit excel here , it may not have been tapp which started excel and opened the essf file
            End If
        End If
        xlapp = Nothing : xlWB = Nothing : xlSH = Nothing
        Exit Sub
err_err:
        Dim ErrStr As String
        ErrStr = Err.Description & Space(10) & "CloseExcel"
        msglog(ErrStr, False, True)
    End Sub
End Module
