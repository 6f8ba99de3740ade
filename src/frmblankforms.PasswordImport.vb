' Imports IT login passwords from an Excel sheet into the static_MIS table, and gives the user a
' blank workbook to fill in. Import_IT_Password checks the file and its header row, then reads all
' data rows into an array in one call and closes the workbook. It copies the rows into a temporary
' grid on frmmain, then passes each row with a PAN and a password to add_Password_static_MIS,
' which inserts a record or fills only its blank fields. CopyExcelTemplate builds a new workbook
' from the template, saves it where the user chooses and shows Excel.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.ServiceModel
Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every validation failure shows message 1515 and leaves the form open. Only a finished import
    ''' shows 1516 and closes the form.
    ''' </summary>
    Private Sub Import_IT_Password(ByVal ExcelPath As String)
        On Error GoTo Proc_Err

        ' Set only around Me.Close, so that the handler at Proc_Err can reset form_closed_in_code
        ' if closing raises an error.
        Dim closing_in_code As Boolean
        If Trim(ExcelPath) = "" Then
            MsgWelrezo("1515", "", "", "")
            Exit Sub
        End If

        Dim fs As New Scripting.FileSystemObject
        If Not fs.FileExists(ExcelPath) Then
            MsgWelrezo("1515", "", "", "")
            fs = Nothing
            Exit Sub
        End If

        Dim WithTemplate As Boolean = False
        Dim xlApp As Object = Nothing, xlBooks As Object = Nothing, xlSheet As Object
        ' detect_excel fills xlApp and xlBooks by reference. When WithTemplate comes back True,
        ' this method never closes the workbook.
        If Not detect_excel(ExcelPath, xlApp, xlBooks, WithTemplate, False) Then
            MsgWelrezo("1515", "", "", "")
            Exit Sub
        End If

        xlSheet = xlBooks.Worksheets(1)
        Dim excelColumnPAN As Integer
        Dim excelColumnPassword As Integer
        Dim excelColumnName As Integer
        ' Headers are trimmed and compared without regard to case, but only at fixed cells A1, B1
        ' and C1. A header in any other cell leaves its index at 0, and the check below then
        ' rejects the sheet, the name header included.
        If (UCase(Trim(xlSheet.Cells(1, 1).value)) = "PAN") Then excelColumnPAN = 1
        If (UCase(Trim(xlSheet.Cells(1, 2).value)) = "PASSWORD") Then excelColumnPassword = 2
        If (UCase(Trim(xlSheet.Cells(1, 3).value)) = "NAME (OPTIONAL)") Then excelColumnName = 3

        If excelColumnPAN = 0 Or excelColumnPassword = 0 Or excelColumnName = 0 Then
            If Not WithTemplate Then ExcelWorkBookClose(xlBooks, True)
            MsgWelrezo("1515", "", "", "")
            xlSheet = Nothing : xlBooks = Nothing : xlApp = Nothing
            fs = Nothing
            Exit Sub
        End If

        ' The grid is a staging table found by name on each access. It is removed on the
        ' empty-result path, after the save loop and in the error handler.
        addGridControl(frmmain, "MsfgLoginDetailsXML")
        CObj(frmmain.Controls("MsfgLoginDetailsXML")).cols = 6
        Dim excelrow As Integer = 2
        Dim griddata(,) As Object
        Dim i As Integer = 0

        ' Reading a range's Value gives a 1-based 2D array, so array row 1 is sheet row 2. For
        ' data in A1:C4, the array is 3x3 and holds sheet rows 2 to 4.
        griddata = xlSheet.Range(xlSheet.Cells(excelrow, 1), xlSheet.Cells(get_TextUsedRangeRowCol(xlSheet, False, False, True, False), get_TextUsedRangeRowCol(xlSheet, False, False, False, True))).value
        ' The workbook is closed straight after the single read, so Excel is not held open during
        ' the database work. Setting xlBooks to Nothing also keeps the error handler from closing
        ' it a second time.
        If Not WithTemplate Then ExcelWorkBookClose(xlBooks, True)
        xlBooks = Nothing

        ' Rows with a blank PAN are skipped, so i counts only kept rows. Each AddItem appends the
        ' row that TextMatrix(i, ...) then fills. Grid column 2 is left empty and the name goes to
        ' column 3.
        For excelrow = 1 To UBound(griddata, 1)
            If Trim(griddata(excelrow, excelColumnPAN)) <> "" Then
                CObj(frmmain.Controls("MsfgLoginDetailsXML")).AddItem("")

                CObj(frmmain.Controls("MsfgLoginDetailsXML")).TextMatrix(i, 0) = Trim(griddata(excelrow, excelColumnPAN))
                CObj(frmmain.Controls("MsfgLoginDetailsXML")).TextMatrix(i, 1) = Trim(griddata(excelrow, excelColumnPassword))
                CObj(frmmain.Controls("MsfgLoginDetailsXML")).TextMatrix(i, 3) = Trim(griddata(excelrow, excelColumnName))
                i = i + 1
            End If
        Next

        xlSheet = Nothing : xlBooks = Nothing : xlApp = Nothing
        ' Zero grid rows means no sheet row had a PAN.
        If CObj(frmmain.Controls("MsfgLoginDetailsXML")).rows = 0 Then
            MsgWelrezo("1515", "", "", "")
            frmmain.Controls.Remove(frmmain.Controls("MsfgLoginDetailsXML"))
            fs = Nothing
            Exit Sub
        End If

        Dim custname As String
        Dim panstr As String
        Dim password As String
        For excelrow = 0 To CObj(frmmain.Controls("MsfgLoginDetailsXML")).rows - 1
            panstr = Trim(CObj(frmmain.Controls("MsfgLoginDetailsXML")).TextMatrix(excelrow, 0))
            ' The PAN is passed through ITweb_LoginDetails_ValidationFormat before saving. A row
            ' is skipped without any message when that result or the password is blank. Names are
            ' saved in upper case.
            panstr = ITweb_LoginDetails_ValidationFormat(panstr, "PAN")
            password = Trim(CObj(frmmain.Controls("MsfgLoginDetailsXML")).TextMatrix(excelrow, 1))
            If Trim(password) <> "" And Trim(panstr) <> "" Then
                custname = UCase(Trim(CObj(frmmain.Controls("MsfgLoginDetailsXML")).TextMatrix(excelrow, 3)))
                add_Password_static_MIS(password, panstr, "", custname)
            End If
        Next
        frmmain.Controls.Remove(frmmain.Controls("MsfgLoginDetailsXML"))

        fs = Nothing

        MsgWelrezo("1516", "", "", "")
        ' form_closed_in_code is set before Close so that code run during closing can see it.
        closing_in_code = True
        form_closed_in_code = True
        If Not Me.IsHandleCreated Then Me.Select()
        Me.Close()
        closing_in_code = False
        Exit Sub
Proc_Err:
        msglog(Err.Description & Space(10) & "Import_IT_Password", False, True)
        If Not WithTemplate AndAlso xlBooks IsNot Nothing Then ExcelWorkBookClose(xlBooks, True)
        RemoveGridControl("MsfgLoginDetailsXML")
        If closing_in_code Then form_closed_in_code = False
    End Sub

    ''' <summary>
    ''' Finds the record by PAN, doubling any quotes for the SQL literal. For a new PAN it inserts a
    ''' record with username and PAN both set to pan_str. For an existing PAN it only fills fields
    ''' that are null or blank. For example, a null password_enc with a stored Date_Birth updates
    ''' only the password and logs "password_enc". A record whose password is already set is left
    ''' unchanged.
    ''' </summary>
    Sub add_Password_static_MIS(ByVal pass_wd As String, ByVal pan_str As String, ByVal DOB As String, ByVal CustName As String)
        On Error GoTo Proc_Err

        Dim rssmis As New ADODB.Recordset
        rssmis.Open("select * from static_MIS where PAN='" & Replace(pan_str, "'", "''") & "'", ConStaticMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Dim updaterecord As Byte ' 1 while an update is pending
        Dim dobflag As Byte
        Dim passflag As Byte
        If rssmis.EOF Then
            rssmis.AddNew()
            rssmis.Fields("Name").value = CustName
            rssmis.Fields("username").value = pan_str
            rssmis.Fields("password_enc").value = password_encryption(pass_wd, 0)
            rssmis.Fields("PAN").value = pan_str
            rssmis.Fields("Date_Birth").value = DOB
            rssmis.Fields("Date_time").value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
            updaterecord = 1
            rssmis.Update()
            updaterecord = 0
            ' The update log is written only when bit 0 of DatabaseType is clear. It records
            ' "ADDNEW" with no field list, or "UPDATE" with the changed fields joined by "|".
            If (DatabaseType And 1) <> 1 Then SaveMisUpdationINUpdationLog("static_MIS", pan_str, "ADDNEW", "", False, False)
        Else
            If Not IsDBNull(rssmis.Fields("password_enc").value) Then
                If Trim(CStr(rssmis.Fields("password_enc").value)) = "" Then
                    passflag = 1
                End If
            Else
                passflag = 1
            End If
            ' A null Date_Birth is always overwritten, even with an empty DOB. An empty-string
            ' Date_Birth is overwritten only when DOB is not blank.
            If Not IsDBNull(rssmis.Fields("Date_Birth").value) Then
                If Trim(DOB) <> "" And Trim(CStr(rssmis.Fields("Date_Birth").value)) = "" Then
                    dobflag = 1
                End If
            Else
                dobflag = 1
            End If
            If passflag = 1 And dobflag = 1 Then
                rssmis.Fields("password_enc").value = password_encryption(pass_wd, 0)
                rssmis.Fields("Date_Birth").value = DOB
                rssmis.Fields("Date_time").value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
                updaterecord = 1
                rssmis.Update()
                updaterecord = 0
                If (DatabaseType And 1) <> 1 Then SaveMisUpdationINUpdationLog("static_MIS", pan_str, "UPDATE", "password_enc|Date_Birth", False, False)
            ElseIf passflag = 1 Then
                rssmis.Fields("password_enc").value = password_encryption(pass_wd, 0)

                rssmis.Fields("Date_time").value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
                updaterecord = 1
                rssmis.Update()
                updaterecord = 0
                If (DatabaseType And 1) <> 1 Then SaveMisUpdationINUpdationLog("static_MIS", pan_str, "UPDATE", "password_enc", False, False)
            ElseIf dobflag = 1 Then
                rssmis.Fields("Date_Birth").value = DOB
                rssmis.Fields("Date_time").value = Format(Now, "dd-MMM-yyyy HH:mm:ss")
                updaterecord = 1
                rssmis.Update()
                updaterecord = 0
                If (DatabaseType And 1) <> 1 Then SaveMisUpdationINUpdationLog("static_MIS", pan_str, "UPDATE", "Date_Birth", False, False)
            End If
        End If
        If rssmis.State = 1 Then rssmis.Close()
        rssmis = Nothing
        Exit Sub
Proc_Err:
        msglog(Err.Description & Space(10) & "add_Password_static_MIS", False, True)
        ' updaterecord tells close_recordsetcommon whether the error happened during an Update.
        close_recordsetcommon(rssmis, updaterecord, 0, False)
    End Sub

    Sub CopyExcelTemplate()
        On Error GoTo Proc_Err

        Dim xlApp As Object = Nothing, xlBooks As Object, xlsheet As Object
        CreateExcelappObject(xlApp)
        Dim templatepath As String = curdir1 & "\docs\IT login details.xlt"
        With xlApp
            .EnableEvents = False
            .ScreenUpdating = False
            xlBooks = .Workbooks.add(templatepath)
            xlsheet = xlBooks.Worksheets(1)

            ' Version 12 and above saves as xlsx using Excel file format 51 (xlOpenXMLWorkbook).
            ' Older versions save as xls using format -4143 (xlWorkbookNormal). If the save does
            ' not return True, the method exits without showing Excel.
            If Save_Excel_File_As(CommonDialog1Save, "IT login details", xlApp, xlBooks, xlsheet, IIf(.version >= 12, "xlsx", "xls"), fGetSpecialFolder(0, Me), IIf(.version >= 12, 51, -4143), Me) <> True Then GoTo Proc_Exit
            xlsheet.Activate()
            .EnableEvents = True
            .ScreenUpdating = True
            .Visible = True
            .WindowState = -4137 ' xlMaximized
        End With
Proc_Exit:
        xlApp = Nothing
        xlBooks = Nothing
        xlsheet = Nothing
        Exit Sub
Proc_Err:
        msglog(Err.Description & Space(10) & "CopyExcelTemplate", False, True)
        ' Turns events and screen updating back on, so the Excel instance is not left without them
        ' after a failure.
        If Not xlApp Is Nothing Then
            With xlApp
                .EnableEvents = True
                .ScreenUpdating = True
            End With

        End If
        GoTo Proc_Exit
    End Sub


End Class
