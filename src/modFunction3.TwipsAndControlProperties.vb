' Converts vertical twips to pixels and exports a form's control layout to a new Excel workbook.
' ControlProperties asks whether font data is wanted, starts Excel through CreateExcelappObject,
' writes a header row, and hands the sheet, row counter and font flag to All_Properties for the
' data rows. It then saves the workbook beside the application and shows Excel; on any error it
' reports and quits Excel.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.Win32
Imports Scripting
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Module modFunction3
    Public Function Conv_TwipsToPixelsY(ByVal y As Double) As Double
        Dim retval As Double
        ' If the conversion throws, the error is logged and 0 is returned.
        retval = 0
        Try
            retval = TwipsToPixelsY(y)
        Catch ex As Exception
            msglog(Err.Description & Space((TokenStatistics)) & "Conv_TwipsToPixelsY", False, True)
        End Try

        Return retval
    End Function
    Public Sub ControlProperties(ByVal container As Control, ByVal parent_path As String)
        '-------------------------------------------------------------
        '   Purpose: To loop through form, control arrays, user controls
        '            and export the properties.
        '   Inputs: Form to export and Path string used to recursively call
        '           this routine.
        '   Outputs: none but calls routine to write control name, path,
        '            position and size to an Excel workbook.
        '-------------------------------------------------------------
        On Error GoTo Err_Handler
        Dim objXLApp As Object

        Dim rowNo As Integer
        Dim xlbook, xlSheet, XLBooks As Object
        Dim ch As Byte

        rowNo = 0

        ch = 0
        ' A Yes answer sets ch to 1, which adds the Font header column and is passed on to
        ' All_Properties.
        If MsgBoxvb6("Font-Size Export Required?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, ProductTitle) = MsgBoxResult.Yes Then
            ch = 1
        End If

        CreateExcelappObject(objXLApp)
        objXLApp.Workbooks.Add()
        XLBooks = objXLApp.Workbooks(1)
        xlSheet = XLBooks.Worksheets(1)
        ' Row 1 holds the headers.
        rowNo = 1

        xlSheet.Cells(rowNo, 1).Value = "Form"
        xlSheet.Cells(rowNo, 2).Value = "Control Name"
        xlSheet.Cells(rowNo, 3).Value = "Control Index"
        xlSheet.Cells(rowNo, 4).Value = "Left"
        xlSheet.Cells(rowNo, 5).Value = "Top"
        xlSheet.Cells(rowNo, 6).Value = "Width"
        xlSheet.Cells(rowNo, 7).Value = "Height"
        If ch = 1 Then
            xlSheet.Cells(rowNo, 8).value = "Font"
        End If

        ' parent_path is passed twice, as two separate arguments.
        All_Properties(xlSheet, rowNo, container, parent_path, parent_path, ch)

        ' The fixed file name means each export is saved to the same path.
        XLBooks.SaveAs((My.Application.Info.DirectoryPath & "\ControlDetails.xls"))
        objXLApp.Visible = True
        XLBooks = Nothing
        objXLApp = Nothing
        MsgBoxvb6("Exported", MsgBoxStyle.OkOnly, Nothing)
        Exit Sub

Err_Handler:
        MsgBoxvb6(Err.Description & Err.Number & "ModMainControlProperties", MsgBoxStyle.OkOnly, Nothing)
        If Not objXLApp Is Nothing Then
            ' Turning off alerts lets Quit close Excel without prompting about the unsaved
            ' workbook.
            objXLApp.DisplayAlerts = False
            objXLApp.Quit()
            objXLApp = Nothing
        End If

    End Sub
End Module
