' Loads PAN, password and name entries for a mass XML download into a grid that is added to the
' main form. In Excel mode they come from the first sheet of a workbook, and in single-import mode
' from the main form's access id field. After the registration, file and header checks, the rows
' are copied into the grid and the assessment years are stored in grid row 0 and in
' xmldwnldimport_ay. The main form's start flag is then set, the grid is removed and this form
' closes. Errors are logged, and a workbook this routine opened is closed.
Option Strict Off
Option Explicit On

Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form

    Private Sub Mass_XML_Download(ByVal ExcelPath As String, Optional ByVal single_xml_import As Boolean = False)
        On Error GoTo ErrHand

        Dim InputExcelApp As Object
        Dim InputWorkbook As Object
        Dim ObjInputWorkSheet As Object
        Dim ExcelWasOpen As Boolean

        Dim irow As Integer
        Dim FSO As Scripting.FileSystemObject

        Dim itcp As Integer
        Dim out_array() As String
        Dim Fileval As String
        Dim LogName As Boolean
        Dim temp_access_id As String
        Dim YearText As String
        Dim Dweldata(,) As Object
        Dim Taxusername_fld_no As Integer
        Dim Access_id_fld_no As Integer
        Dim Deducteename_fld_no As Integer
        Dim bUnloadflg As Boolean

        ' Holds 26 slots, indexes 0 to 25, and is passed to FileReadWrite when the status file is
        ' written.
        ReDim out_array(0 To 25)
        Fileval = ""
        temp_access_id = ""
        bUnloadflg = False
        FSO = New Scripting.FileSystemObject

        ' The registration check is skipped only for a single import while PaymentBlock is not 1.
        If Not (single_xml_import = True AndAlso PaymentBlock <> 1) Then
            If UnRegister = False Then
                If (cmbXMLay.Text = "2024-2025" OrElse cmbImportAY.Text = "2024-2025") And CommonObj.get_reg_option_fromDll = 0 Then
                    ' Mid keeps "2024" and the text from position 8 on, "25", so YearText becomes
                    ' "2024-25".
                    YearText = Mid("2024-2025", 1, 4) & "-" & Mid("2024-2025", 8)
                    MsgWelrezo("251", "sYear", YearText, "")
                    Exit Sub
                End If
            End If
        End If

        If single_xml_import = False Then
            '-----Check the Input Excel file Exists Or Not
            If Trim(ExcelPath) = "" Or Not FSO.FileExists(ExcelPath) Then
                MsgWelrezo("1515", "", "", "")
                Exit Sub
            End If
        End If

        addGridControl(frmmain, "MsfgLoginDetailsXML")

        ' In single-import mode Excel is never opened, and grid row 0 is filled from the main
        ' form's access id field.
        If single_xml_import = True Then
            movtoXML_import(cmbXMLay.Text)

            CObj(frmmain.Controls("MsfgLoginDetailsXML")).cols = 26
            If Not frmmain.txtname(6).Text = "" Then
                ' Spaces are removed from the id before it goes into column 0, while the password
                ' lookup uses the raw text.
                temp_access_id = Replace(frmmain.txtname(6).Text, " ", "")
                Fileval = GetlatestLoginPW((frmmain.txtname(6).Text), "", 0, "", False, False, False, False)
            End If
            CObj(frmmain.Controls("MsfgLoginDetailsXML")).AddItem("")
            CObj(frmmain.Controls("MsfgLoginDetailsXML")).set_TextMatrix(0, 0, Trim(temp_access_id))
            CObj(frmmain.Controls("MsfgLoginDetailsXML")).set_TextMatrix(0, 1, Trim(Fileval))

            CObj(frmmain.Controls("MsfgLoginDetailsXML")).set_TextMatrix(0, 5, cmbXMLay.Text)
            CObj(frmmain.Controls("MsfgLoginDetailsXML")).set_TextMatrix(0, 6, "")
            CObj(frmmain.Controls("MsfgLoginDetailsXML")).set_TextMatrix(0, 7, cmbImportAY.Text)
            ' With "2023-2024" and "2024-2025" selected, this gives
            ' "#DOWNLOADAY$2023-2024|#IMPORTAY$2024-2025|".
            xmldwnldimport_ay = "#DOWNLOADAY$" & cmbXMLay.Text & "|#IMPORTAY$" & cmbImportAY.Text & "|"

            frmmain.MassXMLdownloadstart = 1

            frmmain.Controls.Remove(frmmain.Controls.Item("MsfgLoginDetailsXML"))

            FSO = Nothing

            ' The flag stays True only while Close runs, so the handler can reset
            ' form_closed_in_code if closing raises an error.
            bUnloadflg = True
            form_closed_in_code = True
            If Me.IsHandleCreated = 0 Then
                Me.Select()
            End If
            Me.Close()
            bUnloadflg = False
            Exit Sub
        End If

        ' Open the input excel file
        If detect_excel(ExcelPath, InputExcelApp, InputWorkbook, ExcelWasOpen, False) = False Then
            MsgWelrezo("1515", "", "", "")
            Exit Sub
        End If

        ' Only the first worksheet is read, and row 1 must hold the headers.
        ObjInputWorkSheet = InputWorkbook.Worksheets(1)
        CObj(frmmain.Controls("MsfgLoginDetailsXML")).cols = 9

        'Checking valid form or not
        irow = 2

        itcp = 0

        'Only 3 columns 1->PAN, 2->Password, 3->Name (optional) are mandatory fields.
        If UCase(Trim(ObjInputWorkSheet.Cells(1, 1).value)) = "PAN" Then Taxusername_fld_no = 1
        If UCase(Trim(ObjInputWorkSheet.Cells(1, 2).value)) = "PASSWORD" Then Access_id_fld_no = 2
        If UCase(Trim(ObjInputWorkSheet.Cells(1, 3).value)) = "NAME (OPTIONAL)" Then Deducteename_fld_no = 3
        ' A header that does not match leaves its field number at 0, and any zero aborts before
        ' data is read.
        If Taxusername_fld_no = 0 Or Access_id_fld_no = 0 Or Deducteename_fld_no = 0 Then
            If Not ExcelWasOpen Then
                ExcelWorkBookClose(InputWorkbook, True)
            End If
            MsgWelrezo("1515", "", "", "")
            ObjInputWorkSheet = Nothing
            InputWorkbook = Nothing
            InputExcelApp = Nothing
            FSO = Nothing

            Exit Sub
        End If
        ' Copies the block from row 2 to the last used row and column into one array, so the
        ' workbook is no longer needed afterwards. The array is 1-based, which is why the loop
        ' below starts at 1.
        Dweldata = ObjInputWorkSheet.Range(ObjInputWorkSheet.Cells(irow, 1), ObjInputWorkSheet.Cells(get_TextUsedRangeRowCol(ObjInputWorkSheet, False, False, True, False), get_TextUsedRangeRowCol(ObjInputWorkSheet, False, False, False, True))).value
        ' The workbook is closed only if this routine opened it, so a workbook the user already
        ' had open is left alone. Setting it to Nothing stops the error handler from closing it a
        ' second time.
        If Not ExcelWasOpen Then
            ExcelWorkBookClose(InputWorkbook, True)
            InputWorkbook = Nothing
        End If

        ' Rows with a blank PAN are skipped, and itcp counts only the rows added. Sheet rows 2, 3
        ' and 4, with row 3 blank, fill grid rows 0 and 1.
        For irow = 1 To UBound(Dweldata)
            If Trim(Dweldata(irow, Taxusername_fld_no)) <> "" Then
                CObj(frmmain.Controls("MsfgLoginDetailsXML")).AddItem("")
                CObj(frmmain.Controls("MsfgLoginDetailsXML")).set_TextMatrix(itcp, 0, Trim(CStr(Dweldata(irow, Taxusername_fld_no))))
                CObj(frmmain.Controls("MsfgLoginDetailsXML")).set_TextMatrix(itcp, 1, Trim(CStr(Dweldata(irow, Access_id_fld_no))))
                CObj(frmmain.Controls("MsfgLoginDetailsXML")).set_TextMatrix(itcp, 8, Trim(CStr(Dweldata(irow, Deducteename_fld_no))))
                itcp += 1
            End If
        Next

        ObjInputWorkSheet = Nothing
        InputWorkbook = Nothing
        InputExcelApp = Nothing
        If CObj(frmmain.Controls("MsfgLoginDetailsXML")).rows > 0 Then
            LogName = False
            ' A single row whose first cell reads PAN means only a header was found, so the import
            ' stops with message 3079.
            If CObj(frmmain.Controls("MsfgLoginDetailsXML")).rows = 1 Then
                If UCase(Trim(CObj(frmmain.Controls("MsfgLoginDetailsXML")).get_textMatrix(0, 0))) = "PAN" AndAlso UCase(Trim(CObj(frmmain.Controls("MsfgLoginDetailsXML")).get_textMatrix(0, 0))) = "PAN" Then
                    LogName = True
                    MsgWelrezo("3079", "", "", "")
                    frmmain.Controls.Remove(frmmain.Controls.Item("MsfgLoginDetailsXML"))
                    FSO = Nothing
                    Exit Sub
                End If
            End If
            If LogName = False Then
                movtoXML_import(cmbXMLay.Text)

                ' Row 0 carries the run settings: column 5 holds the download year, column 6 the
                ' Excel path and column 7 the import year.
                CObj(frmmain.Controls("MsfgLoginDetailsXML")).set_TextMatrix(0, 5, cmbXMLay.Text)
                CObj(frmmain.Controls("MsfgLoginDetailsXML")).set_TextMatrix(0, 6, ExcelPath)
                CObj(frmmain.Controls("MsfgLoginDetailsXML")).set_TextMatrix(0, 7, cmbImportAY.Text)
                CObj(frmmain.Controls("MsfgLoginDetailsXML")).cols = 26 'So the xml will be read only after initializing the excel.

                xmldwnldimport_ay = "#DOWNLOADAY$" & cmbXMLay.Text & "|#IMPORTAY$" & cmbImportAY.Text & "|"

                ' Writes the filled grid to MassXMLdownldStatus.txt in the Miscdb folder before
                ' the grid is removed from the main form.
                FileReadWrite(Miscdb_Folder_Path & "\MassXMLdownldStatus.txt", True, 25, "", "WA", out_array, "", frmmain.Controls.Item("MsfgLoginDetailsXML"), "", "", False, False, "Mass_XML_Download1", False, Nothing)
                ' Set only after the grid and status file are prepared.
                frmmain.MassXMLdownloadstart = 1

                frmmain.Controls.Remove(frmmain.Controls.Item("MsfgLoginDetailsXML"))

                FSO = Nothing

                bUnloadflg = True

                form_closed_in_code = True
                If Me.IsHandleCreated = 0 Then
                    Me.Select()
                End If
                Me.Close()

                bUnloadflg = False
                Exit Sub
            End If
        Else
            ' An empty grid is reported with the same message as a missing or invalid file.
            MsgWelrezo("1515", "", "", "")
            frmmain.Controls.Remove(frmmain.Controls.Item("MsfgLoginDetailsXML"))
            FSO = Nothing
            Exit Sub
        End If
        Exit Sub
' Logs the error text followed by the routine name. It closes the workbook only if this routine
' opened it and has not closed it yet.
ErrHand:
        msglog(Err.Description & Space(10) & "Mass_XML_Download", False, True)
        If Not ExcelWasOpen AndAlso Not InputWorkbook Is Nothing Then
            ExcelWorkBookClose(InputWorkbook, True)
        End If
        If bUnloadflg = True Then
            form_closed_in_code = False
        End If
    End Sub

End Class
