' Builds a GSTR 4A B2B Excel workbook from a user's Excel file, steered by a text template that
' lists, per row, a sheet, a heading key, search and data start rows, a PAN and an invoice number.
' Template rows are walked in order: the source sheet is reloaded into one hidden grid whenever
' the sheet name changes, and matched columns are gathered into a second grid. Each time the PAN
' changes, the gathered grid is handed to find_and_replace_GStr4a_xl with the workbook before
' being cleared. The workbook is then saved as a macro-enabled file when the Excel version allows,
' and shown.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Partial Module modFunction4

    Public Function B2BExcelImport(ByVal ExcelFilePath As String) As Object
        On Error GoTo Err_
        Dim I As Integer
        Dim J As Integer
        Dim L As Integer
        Dim m As Object
        Dim oSheet4 As Object
        Dim Xlbook4 As Object
        Dim XlApp4 As Object
        Dim MsfGrid1 As AxwingridCAERPV1.Axwingrid
        Dim msfgb2bcopy As AxwingridCAERPV1.Axwingrid
        Dim msfGridNamecopy4 As String
        Dim newfilefound As Boolean
        Dim ColHeadings(25) As String
        Dim Flg_FileCreated As Boolean
        Dim msg As String
        Dim InvNO As String
        Dim StrPan As String = ""
        Dim StrSheet As String = ""
        Dim InvStartrow As String = ""
        Dim InvoiceNumberUniqueKey As String
        Dim StartRow As Integer
        ' A failed addGridControl returns at once, before Excel is started.
        If Not addGridControl(My.Forms.frmmain, "msfgwebXL") Then Exit Function
        MsfGrid1 = My.Forms.frmmain.Controls("msfgwebXL")

        If Not addGridControl(My.Forms.frmmain, "msfgB2Bxlt") Then Exit Function
        msfgb2bcopy = My.Forms.frmmain.Controls("msfgB2Bxlt")

        Xlbook4 = Nothing

        msfGridNamecopy4 = "msfg_template"
        If Not addGridControl(My.Forms.frmmain, msfGridNamecopy4) Then Exit Function
        ' Template grid columns read below: 0 sheet name, 1 heading key, 2 row searched for the
        ' key, 3 first data row, 4 PAN, 5 invoice number. Rows must be grouped by PAN and by
        ' sheet, since only a change of value triggers a flush or a reload.
        Call FileReadWrite(curdir1 & "\miscdb\GSTR4A_ImportTemplate.txt", True, 25, "", "RA", ColHeadings, "", My.Forms.frmmain.Controls(msfGridNamecopy4), "", "", False, False, "createFilesForEfilingProcessingStatusCheck", False, Nothing)
        Call CreateExcelappObject(XlApp4)
        Call AddExcelWorkBook(curdir1 & "\docs\GSTR 4A_B2B.xlt", XlApp4, Xlbook4, "GSTR 4A_B2B", "", False)

        ' These stay off until the end of the function; the error handler switches them back on.
        XlApp4.EnableEvents = False
        XlApp4.ScreenUpdating = False

        oSheet4 = Xlbook4.Worksheets("INTER")
        ' Row 1 of INTER carries the marker, version, batch, assessment year and status values for
        ' the workbook.
        If TDSSWVersionConversionFlag <> 2 Then
            oSheet4.Cells(1, 1).value = "$WiNsArAlXlImPoRt$"
        End If

        oSheet4.Cells(1, 2).value = Fileversion_Info
        oSheet4.Cells(1, 3).value = batchno
        oSheet4.Cells(1, 4).value = AssYear
        oSheet4.Cells(1, 5).value = CurStatus_Char

        If (ay_First_part >= 2021) Then
            oSheet4.Cells(1, 7).value = "1"
        End If

        For I = 0 To CObj(My.Forms.frmmain.Controls(msfGridNamecopy4)).rows - 1

            m = -1

            ' A PAN change flushes the columns gathered for the previous PAN. The first row also
            ' lands here, but nothing is flushed because the copy grid is still empty.
            If UCase(Trim(StrPan)) <> UCase(Trim(CObj(My.Forms.frmmain.Controls(msfGridNamecopy4)).TextMatrix(I, 4))) Then

                If msfgb2bcopy.Rows > 0 Then find_and_replace_GStr4a_xl(msfgb2bcopy, curdir1 & "\docs\GSTR 4A_B2B.xlt", StrPan, XlApp4, Xlbook4, oSheet4, newfilefound)
                msfgb2bcopy.Rows = 0
                msfgb2bcopy.Cols = 0
                Flg_FileCreated = False
                StrPan = CObj(My.Forms.frmmain.Controls(msfGridNamecopy4)).TextMatrix(I, 4)

            End If

            ' The last PAN group is flushed only when a row with another PAN, such as a blank one,
            ' is reached.
            If Trim(StrPan) = "" Then Exit For

            ' Consecutive rows naming the same sheet reuse the grid loaded earlier.
            If UCase(Trim(StrSheet)) <> UCase(Trim(CObj(My.Forms.frmmain.Controls(msfGridNamecopy4)).TextMatrix(I, 0))) Then


                StrSheet = CObj(My.Forms.frmmain.Controls(msfGridNamecopy4)).TextMatrix(I, 0)
                InvStartrow = CObj(My.Forms.frmmain.Controls(msfGridNamecopy4)).TextMatrix(I, 3)

                If MsfGrid1.Rows > 0 Then
                    MsfGrid1.Rows = 0
                End If

                ExcelToGrid(ExcelFilePath, StrSheet, MsfGrid1, True)

            End If

            InvoiceNumberUniqueKey = CObj(My.Forms.frmmain.Controls(msfGridNamecopy4)).TextMatrix(I, 1)
            InvNO = CObj(My.Forms.frmmain.Controls(msfGridNamecopy4)).TextMatrix(I, 5)
            StartRow = CInt(Val(CObj(My.Forms.frmmain.Controls(msfGridNamecopy4)).TextMatrix(I, 2)))

            ' m stays -1 when no column in row StartRow matches the key case-insensitively.
            For J = 0 To MsfGrid1.Cols - 1
                If UCase(Trim(InvoiceNumberUniqueKey)) = UCase(Trim(MsfGrid1.TextMatrix(StartRow, J))) Then
                    m = J
                    Exit For
                End If
            Next

            ' Each template row adds a column holding its invoice number in row 0, even when no
            ' column matched.
            msfgb2bcopy.Cols = msfgb2bcopy.Cols + 1
            If msfgb2bcopy.Rows = 0 Then
                msfgb2bcopy.Rows = msfgb2bcopy.Rows + 1
                msfgb2bcopy.TextMatrix(msfgb2bcopy.Rows - 1, msfgb2bcopy.Cols - 1) = InvNO
            Else
                msfgb2bcopy.TextMatrix(0, msfgb2bcopy.Cols - 1) = InvNO
            End If

            If m >= 0 Then

                ' With InvStartrow 5, source row 5 goes to copy row 1 and row 6 to copy row 2.
                For L = InvStartrow To MsfGrid1.Rows - 1

                    ' Rows are grown only for the first matched column of a PAN group; later
                    ' columns write into those same rows.
                    If Not Flg_FileCreated Then
                        msfgb2bcopy.Rows = msfgb2bcopy.Rows + 1
                    End If

                    msfgb2bcopy.TextMatrix(L - (InvStartrow - 1), msfgb2bcopy.Cols - 1) = MsfGrid1.TextMatrix(L, m)

                Next L

                Flg_FileCreated = True

            End If

        Next I


        msg = "The data as per GSTR-4A is imported to Excel successfully."
        ' newfilefound is passed to find_and_replace_GStr4a_xl, and its value picks the message
        ' code.
        If newfilefound Then
            Call MsgWelrezo("2112", "MSG_FIRST_PART", msg, "")

        Else
            Call MsgWelrezo("2111", "MSG_FIRST_PART", msg, "")

        End If

        If XlApp4.version >= xlFilterNoFill Then
            Call WorkBookHideSheets_Macro(XlApp4)
            ' The workbook name loses its last two characters, and the file is saved as xlsm with
            ' file format 52. If saving fails, the references are dropped and the function
            ' returns.
            If Not Save_Excel_File_As(My.Forms.frmmain.CommonDialog1Save, Mid(Xlbook4.Name, 1, Len(Xlbook4.Name) - 2), XlApp4, Xlbook4, oSheet4, "xlsm", fGetSpecialFolder(0, My.Forms.frmmain), 52, My.Forms.frmmain) Then
                XlApp4 = Nothing
                Xlbook4 = Nothing
                oSheet4 = Nothing
                Exit Function
            End If
            ' Marking the workbook saved stops Excel from prompting to save again when the user
            ' closes it.
            Call WorkBookUnhideSheet_Macro(XlApp4)
            Xlbook4.Worksheets("INTER").rows(1).Hidden = False
            oSheet4 = Xlbook4.Worksheets(1)
            oSheet4.Activate()
            Xlbook4.Saved = True
        Else
            oSheet4 = Xlbook4.Worksheets(1)
            oSheet4.Activate()
        End If

        XlApp4.EnableEvents = True
        XlApp4.ScreenUpdating = True
        XlApp4.Visible = True

        ' The temporary grids are removed only on the success path.
        My.Forms.frmmain.Controls.Remove(My.Forms.frmmain.Controls(msfGridNamecopy4))
        My.Forms.frmmain.Controls.Remove(MsfGrid1)
        My.Forms.frmmain.Controls.Remove(msfgb2bcopy)


        Exit Function
Err_:

        ' Errors are logged, the workbook is closed unsaved, and Excel quits only when no other
        ' workbook remains open.
        Call msglog(Err.Description & Space(10) & "B2BExcelImport", False, True)

        XlApp4.EnableEvents = True
        XlApp4.ScreenUpdating = True

        If Not Xlbook4 Is Nothing Then Xlbook4.Close(False)
        If XlApp4.Workbooks.Count = 0 Then XlApp4.Quit()

        XlApp4 = Nothing
        Xlbook4 = Nothing
        oSheet4 = Nothing

    End Function

End Module
