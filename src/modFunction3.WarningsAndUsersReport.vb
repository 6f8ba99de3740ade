Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.SqlClient
Imports System.Math
Imports Scripting
Partial Module modFunction3

    ''' <summary>
    ''' Returns True only when some visible grid row (height above zero) carries one of two marker
    ''' strings in column 11; rows start at 1, so row 0 is skipped as the header. The check runs
    ''' only when xml_err_view \ 15 equals 1, i.e. values 15 through 29 (20 \ 15 = 1, but 30 \ 15 =
    ''' 2). Otherwise, and after any error, the result stays False.
    ''' </summary>
    Public Function seriouswarningexists(ByRef msfgError_warning As Object, Optional ByVal hidenormalwarnings As Boolean = False) As Boolean
        Dim i As Integer
        Dim colnum As Byte
        Dim wExists As Boolean
        On Error GoTo Err_Handler
        If (xml_err_view \ 15) = 1 Then
            For i = 1 To msfgError_warning.rows - 1
                colnum = 11
                ' UCase makes the search ignore case, and the first visible match ends the scan,
                ' since one is enough.
                If InStr(1, Trim(UCase(msfgError_warning.get_TextMatrix(i, colnum))), "$%ERR$%") > 0 Then
                    If msfgError_warning.get_rowheight(i) > 0 Then
                        wExists = True
                        Exit For
                    End If
                ElseIf InStr(1, Trim(UCase(msfgError_warning.get_TextMatrix(i, colnum))), "$%IGN_ERR$%") > 0 Then
                    If msfgError_warning.get_rowheight(i) > 0 Then
                        wExists = True
                        Exit For
                    End If
                End If
            Next
            seriouswarningexists = wExists
            ' When no marker is found and the caller asks for it, every non-header row is
            ' collapsed to height 0. Rows are hidden, not removed, so later calls still iterate
            ' them but skip them as invisible.
            If hidenormalwarnings = True And wExists = False Then
                For i = 1 To msfgError_warning.rows - 1
                    msfgError_warning.set_rowheight(i, 0)
                Next
            End If
        End If
        Exit Function
Err_Handler:
        Call msglog(Err.Description & Space(TokenStatistics) & "seriouswarningexists", False, True)
    End Function
    Sub generate_modified_users_report()
        Dim getArray() As String
        Dim arr1, arr2 As Integer
        Dim msfgInter_New As AxwingridCAERPV1.Axwingrid
        Dim flipgrid_Row As Integer
        Dim flipgrid_cOL As Integer
        Dim tempnew As Object = Nothing
        Dim tempnew1, excelBook_New
        Dim msg_code As String
        Dim msg1, msg2, msg3 As String
        On Error GoTo Err_Handler
        ' Two guard cases show a message and leave before any grid is created, so the cleanup
        ' below is never reached without a loaded control.
        If ay_First_part <= 2018 Then
            msg_code = "1958"
            msg1 = "" : msg2 = "" : msg3 = ""
            Call MsgWelrezo(msg_code, msg1, msg2, msg3)
            Exit Sub
        ElseIf Trim(frmmain.msfg1.get_TextMatrix(7, 34)) = "" Then
            msg3 = "1960" : msg2 = "" : msg1 = "" : msg_code = ""
            ' The message code travels in msg3 here, passed first, so the call gets the same
            ' argument order as the one above.
            Call MsgWelrezo(msg3, msg2, msg1, msg_code)
            Exit Sub
        End If
        ' A new element is appended to the MsfgInter control array as a scratch grid; it is
        ' unloaded again at CLEAR_RES or in the error handler.
        arr1 = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(arr1)
        frmmain.MsfgInter.Item(arr1).Name = getArrayGridname(frmmain.MsfgInter.Item(arr1).Name, arr1)
        msfgInter_New = frmmain.MsfgInter.Item(arr1)
        ' Clearing to zero rows, then adding one, leaves only the header row at index 0, so each
        ' entry below gets row index rows - 1.
        msfgInter_New.rows = 0 : msfgInter_New.Cols = 3
        msfgInter_New.AddItem("") : msfgInter_New.set_TextMatrix(0, 0, "Pc Name")
        msfgInter_New.set_TextMatrix(0, 1, "User Name") : msfgInter_New.set_TextMatrix(0, 2, "Date")
        ' The cell holds semicolon-separated entries like "A-B$D$C", which gives PC "A", user "B"
        ' and date "C". The split happens at the first hyphen, so anything after it, including
        ' further hyphens, goes to the user part.
        getArray = Split(frmmain.msfg1.get_TextMatrix(7, 34), ";")
        ' An arr2 of -1 makes the loop run zero times for an exactly empty cell. Split of "" would
        ' otherwise yield one empty element.
        If frmmain.msfg1.get_TextMatrix(7, 34) = "" Then
            arr2 = -1
        Else
            arr2 = UBound(getArray)
        End If
        For flipgrid_cOL = LBound(getArray) To arr2
            If Trim(getArray(flipgrid_cOL)) <> "" Then
                msfgInter_New.AddItem("")
                ' Entries without a hyphen get no PC or user name. They can still get a date if
                ' "$D$" is present.
                If InStr(1, getArray(flipgrid_cOL), "-") > 0 Then
                    msfgInter_New.set_TextMatrix(msfgInter_New.rows - 1, 0, Mid(getArray(flipgrid_cOL), 1, InStr(1, getArray(flipgrid_cOL), "-") - 1))
                    If InStr(1, getArray(flipgrid_cOL), "$D$", CompareMethod.Text) > 0 Then
                        ' The user name length is the "$D$" position minus the position after the
                        ' hyphen. For "A-B$D$C", hyphen at 2 and "$D$" at 4 give Mid(…, 3, 1) =
                        ' "B".
                        msfgInter_New.set_TextMatrix(msfgInter_New.rows - 1, 1, Mid(getArray(flipgrid_cOL), InStr(1, getArray(flipgrid_cOL), "-") + 1, InStr(1, getArray(flipgrid_cOL), "$D$", CompareMethod.Text) - (InStr(1, getArray(flipgrid_cOL), "-") + 1)))
                    Else
                        msfgInter_New.set_TextMatrix(msfgInter_New.rows - 1, 1, Mid(getArray(flipgrid_cOL), InStr(1, getArray(flipgrid_cOL), "-") + 1))
                    End If
                End If
                If InStr(1, getArray(flipgrid_cOL), "$D$", CompareMethod.Text) > 0 Then
                    msfgInter_New.set_TextMatrix(msfgInter_New.rows - 1, 2, Mid(getArray(flipgrid_cOL), InStr(1, getArray(flipgrid_cOL), "$D$", CompareMethod.Text) + Len("$D$")))
                End If
            End If
        Next
        ' More than one row means the header plus at least one parsed entry. Blank entries add no
        ' rows, so a list of only separators falls to the message branch.
        If msfgInter_New.rows > 1 Then
            Call CreateExcelappObject(tempnew)
            tempnew.Workbooks.add
            excelBook_New = tempnew.Workbooks(1)
            tempnew1 = excelBook_New.Worksheets(1)
            ' The text format "@" keeps values such as dates exactly as stored in the grid instead
            ' of letting the spreadsheet convert them.
            tempnew1.Cells.NumberFormat = "@"
            tempnew1.Cells.Font.Name = "Arial"
            tempnew1.Cells.Font.Size = 10
            For flipgrid_Row = 0 To msfgInter_New.rows - 1
                For flipgrid_cOL = 0 To msfgInter_New.Cols - 1
                    ' Grid indexes are 0-based and worksheet cells are 1-based, hence the +1 on
                    ' both.
                    tempnew1.Cells(flipgrid_Row + 1, flipgrid_cOL + 1).value = msfgInter_New.get_TextMatrix(flipgrid_Row, flipgrid_cOL)
                Next
            Next
            tempnew1.Range(tempnew1.Cells(1, 1), tempnew1.Cells(1, 3)).Font.Bold = True
            tempnew1.UsedRange.WrapText = False
            ' The workbook is left open and visible for the user, and only the references are
            ' released below.
            tempnew.Visible = True
        Else
            msg3 = "1960" : msg2 = "" : msg1 = "" : msg_code = ""
            Call MsgWelrezo(msg3, msg2, msg1, msg_code)
        End If
CLEAR_RES:
        frmmain.MsfgInter.Unload(arr1)
        Erase getArray
        tempnew = Nothing
        tempnew1 = Nothing
        excelBook_New = Nothing
        Exit Sub
Err_Handler:
        Call msglog(Err.Description & Space(TokenStatistics) & "generate_modified_users_report", False, True)
        If Not msfgInter_New Is Nothing Then frmmain.MsfgInter.Unload(arr1)
    End Sub
    ''' <summary>
    ''' svalue comes back as a pipe-delimited list like "|F1|F2|". UploadFormName is set only when
    ''' form_name is not yet in it, so the caller can tell a new name from a repeat. An already
    ''' listed name leaves UploadFormName untouched, but svalue is still replaced by the freshly
    ''' read list.
    ''' </summary>
    Sub updatefilecount(ByVal form_name As String, ByRef UploadFormName As String, ByRef svalue As String)
        Dim str_month As String
        On Error GoTo Err_Handler
        If Trim(form_name) <> "" Then
            If GST_Software = 1 Then
                svalue = Trim(readwrite_GSTcomp("R", 2, 3, "", "", "", 0, Nothing, ""))
            Else
                svalue = Trim(frmmain.msfg1.get_TextMatrix(6, 34))
            End If
            ' Searching with pipes on both sides, ignoring case, avoids matching one name inside a
            ' longer one.
            If InStr(1, svalue, "|" & form_name & "|", CompareMethod.Text) = 0 Then
                If GST_Software = 1 Then
                    str_month = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
                    str_month = RetrunMonthNumber(str_month)
                    UploadFormName = form_name & "_" & str_month & "_Save"
                Else
                    UploadFormName = form_name
                End If
                ' Starting an empty list with "|" keeps the leading delimiter, so "" becomes
                ' "|F1|".
                If svalue = "" Then svalue = "|"
                svalue = svalue & form_name & "|"
            End If
        End If
        Exit Sub
Err_Handler:
        Call msglog(Err.Description & Space(TokenStatistics) & "updatefilecount", False, True)
    End Sub
    Public Function getlastupdateinfodownloadtime() As String
        Dim fso As New FileSystemObject, lstcontents() As String
        Dim returnValue As Boolean
        ' lstcontents has indexes 0 through 7, and element 3 is returned only when the read
        ' succeeds. A missing file, a failed read or an error yields "".
        getlastupdateinfodownloadtime = "" : ReDim lstcontents(7)
        On Error GoTo Err_Handler
        If fso.FileExists(curdir1 & "\UpdInfo.txt") Then
            returnValue = FileReadWrite(curdir1 & "\UpdInfo.txt", False, 7, "UPDATE INFO DOWNLOADED", "R", lstcontents, "", Nothing, "0", "", False, False, "getlastupdateinfodownloadtime", False, Nothing)
            If returnValue = True Then
                getlastupdateinfodownloadtime = lstcontents(3)
            End If
        End If
        fso = Nothing : Array.Clear(lstcontents, 0, lstcontents.Length)
        On Error GoTo 0
        Exit Function
Err_Handler:
        Call msglog(Err.Description & Space(TokenStatistics) & "getlastupdateinfodownloadtime", False, True)
    End Function
    Public Function readcontentfromfile(Optional ByVal filePath As String = "") As String
        '=================================== *Introduction* ===================================
        '   Function Name       : readcontentfromfile
        '   Purpose             : Reading the contents from the contents file
        '   Argument            : $All the arguments will be passed as byval, failing which 
        '                         the original values would be changed
        '-------------------------------- *End of Introduction* --------------------------------
        Dim content As String = ""
        On Error GoTo Err_Handler
        Dim FileNum As Integer, _
            FSO As New FileSystemObject
        ' Only the first line is read. A missing file or an empty filePath returns "".
        If FSO.FileExists(filePath) Then
            FileNum = FreeFile()
            FileOpen(FileNum, filePath, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            content = LineInput(FileNum)
            FileClose(FileNum)
            FileNum = 0
        End If
        FSO = Nothing
        Return content
CLEAR_TAG:
        FSO = Nothing
        Exit Function
Err_Handler:
        Call msglog(Err.Description & Space(TokenStatistics) & "readcontentfromfile", False, True)
        If FileNum <> 0 Then _
        FileClose(FileNum)
        ' After an error the function exits through CLEAR_TAG without Return, so the caller gets
        ' Nothing instead of the content.
        Resume CLEAR_TAG
    End Function
    Public Function get_default_pdfviewer(ByRef exe_path As String) As String
        Dim FileNum As Integer
        Dim fso As FileSystemObject
        Dim pdffilepath As String, pdf_Content As Object = Nothing, pdf_filename As String
        On Error GoTo Err_Handler
        Dim temp_appdatpath As String
        get_default_pdfviewer = ""
        fso = New FileSystemObject
        ' Everything from the last "_#" onward is dropped, so "X_#1" becomes "X". Paths without
        ' "_#" are used whole.
        If InStrRev(CurUserAPPpath, "_#") > 0 Then
            temp_appdatpath = Mid(CurUserAPPpath, 1, InStrRev(CurUserAPPpath, "_#") - 1)
        Else
            temp_appdatpath = CurUserAPPpath
        End If
        pdffilepath = temp_appdatpath & "\pdfviewerdetails.txt"
        If fso.FileExists(pdffilepath) Then
            FileNum = FreeFile()
            FileOpen(FileNum, pdffilepath, OpenMode.Binary, OpenAccess.Default, OpenShare.Shared)
            If EOF(FileNum) = False Then
                pdf_Content = LineInput(FileNum)
            End If
            FileClose(FileNum)
            FileNum = 0
            ' Both keys must appear in the first line. Otherwise the function returns "", exe_path
            ' keeps its value, and pdf_file_assn_info is not updated.
            If InStr(1, pdf_Content, "PDFVIEWER_EXENAME", CompareMethod.Text) > 0 And _
            InStr(1, pdf_Content, "PDFVIEWER_EXEPATH", CompareMethod.Text) > 0 Then
                ' The raw line is also kept in pdf_file_assn_info, shared module state, besides
                ' being parsed here.
                pdf_file_assn_info = pdf_Content
                pdf_filename = "PDFVIEWER_EXENAME"
                get_default_pdfviewer = getArgColVal(pdf_filename, pdf_file_assn_info)
                pdf_filename = "PDFVIEWER_EXEPATH"
                exe_path = getArgColVal(pdf_filename, pdf_file_assn_info)
            End If
        End If
        Exit Function
Err_Handler:
        Call msglog(Err.Description & Space(TokenStatistics) & "get_default_pdfviewer", False, True)
        ' A non-zero FileNum means the file is still open, because it is reset to 0 right after a
        ' normal close.
        If FileNum Then FileClose(FileNum)
    End Function
End Module
