' Imports trial-balance rows into the form from an Excel workbook whose path is taken from the
' clipboard, and routes the import/export menu items to their work. The path must be on the
' clipboard, wrapped by the marker, before the import runs. The import clears earlier markings on
' the "Trial Balance" sheet and copies its data block. On failure it writes the per-row messages
' back into the sheet as highlighted cell comments; on success it refreshes the grid and, when
' previous-year figures exist, restores the mapping and loads their values.
Option Strict Off
Option Explicit On
Partial Class frmTB
	Inherits System.Windows.Forms.Form
	
	
	Private Sub ImportTBfromExcel()
		
        On Error GoTo ErrHandler
		Dim xlAppl As Object
		Dim xlWkB As Object
		Dim xlsht As Object
		Dim strOtherMsg As String
		Dim K As Integer
		Dim lMsgReply As Integer
		Dim strCommentData As String
		Dim TemplatePath As String
		Dim L As Integer
		Dim intBgnRw As Integer
		Dim blnGridRedrawStat As Boolean
		
		If modTB.UnlockWithMsg(Me, 1, False, False) = False Then Exit Sub
		
		' The clipboard text must contain the marker; otherwise message 458 is shown and nothing
		' in Excel is touched.
		If (InStr(1, Trim(modFunction4.ClipBoardText("ImportTBfromExcel", 0, 0)), "±XLPATH±", CompareMethod.Text) = 0) Then
            modTB.MsgWelrezo("458", "", "", "")
			Exit Sub
		End If
		
        lMsgReply = modTB.MsgWelrezo("459", "", "", "")
		If lMsgReply = MsgBoxResult.No Then
			Exit Sub
		End If
		
		' The workbook path is read from the clipboard here, before the clipboard is cleared
		' further down.
		TemplatePath = Trim(Replace(modFunction4.ClipBoardText("ImportTBfromExcel", 0, 0), "±XLPATH±", ""))
		
        ModFilter.detect_excel(TemplatePath, xlAppl, xlWkB, False, False)

        xlsht = xlWkB.Worksheets("Trial Balance")


        ' B1 holds the first data row. The A:D block from row L to the last used text row is the
        ' import range.
        L = Val(xlsht.Range("B1").text)

        ' C1 may name a range whose font colour index is set to 2; an empty C1 skips this.
        If Trim(xlsht.Cells(1, 3).value) <> "" Then
            xlsht.Range(xlsht.Cells(1, 3).value).Font.ColorIndex = 2
        End If

        ' Comments and fill left from an earlier failed import are removed, so only this run's
        ' messages remain.
        xlsht.Range("A" & L & ":D" & get_TextUsedRangeRowCol(xlsht, False, False, True, False)).ClearComments
        ' -4142 is Excel's no-colour index, which removes the fill.
        xlsht.Range("A" & L & ":D" & get_TextUsedRangeRowCol(xlsht, False, False, True, False)).Interior.ColorIndex = -4142
        My.Computer.Clipboard.Clear()
        RemoveNewLineChars_XlImport(xlsht.Range("A" & L & ":D" & get_TextUsedRangeRowCol(xlsht, False, False, True, False)))
        xlsht.Range("A" & L & ":D" & get_TextUsedRangeRowCol(xlsht, False, False, True, False)).Copy()

        ' When the import fails, column 7 of msfgMyTemp holds "message$column" for each rejected
        ' row.
        If ImportFromxl(xlsht, L, 1) = False Then
            For K = 0 To msfgMyTemp.Rows - 1
                If Trim(msfgMyTemp.TextMatrix(K, 7)) <> "" Then
                    strCommentData = Mid(msfgMyTemp.TextMatrix(K, 7), 1, InStr(1, msfgMyTemp.TextMatrix(K, 7), "$") - 1)
                    ' The text after "$" plus one gives the column. For "Bad amount$2" on K=0 with
                    ' L=5, excelcol(3) at row 5 is coloured index 36 and receives "Bad amount".
                    ' Entries must contain "$".
                    intBgnRw = Val(Trim(Mid(msfgMyTemp.TextMatrix(K, 7), InStr(1, msfgMyTemp.TextMatrix(K, 7), "$") + 1))) + 1
                    xlsht.Range(excelcol(intBgnRw) & K + L).Interior.ColorIndex = 36
                    xlsht.Range(excelcol(intBgnRw) & K + L).AddComment(strCommentData)
                End If
            Next K

            MsgWelrezo("460", "", "", "")
        Else
            MsgWelrezo("461", "", "", "")
            FillStockArg(MSFgTrialBal, 8, MSFgTrialBal.Rows - 1, True)
            HandlePrevYrAppropriation()
            ' Redraw is turned off during the refresh and then set back to the value saved here.
            blnGridRedrawStat = MSFgTrialBal.Redraw
            MSFgTrialBal.Redraw = False

            If prevYrFigExist(MDIItax.GrdTrBalMain(0)) = True Then
                RestoreSavedMapping(True, False) 'Restore column mapping
                GetPrevYearValue()
            End If
            MSFgTrialBal.Redraw = blnGridRedrawStat
        End If

        xlAppl = Nothing
        xlWkB = Nothing
        xlsht = Nothing
        Exit Sub

' Errors are logged with the procedure name, and the Excel references are not released on this
' path.
ErrHandler: ' Error handling procedure.
        strOtherMsg = Err.Description & Space(10) & "ImportTBfromExcel"
        msglog(strOtherMsg, False, True)

	End Sub
    Private Sub mnuEditImprtFrmXl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEditImprtFrmXl.Click
        Dim Index As Integer = mnuEditImprtFrmXl.GetIndex(eventSender)

        On Error GoTo ErrHandler
        ' Forwards to the import menu handler, passing the item at the same index.
        mnuImprtFrmXl_Click((mnuImprtFrmXl(Index)), New System.EventArgs())
        Exit Sub
ErrHandler:
        Dim strProcName As String = "mnuEditImprtFrmXl_Click"
        Call msglog(Err.Description & Space(10) & strProcName, False, True)
    End Sub
    Private Sub mnuImprtFrmXl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuImprtFrmXl.Click
        Dim Index As Integer = mnuImprtFrmXl.GetIndex(eventSender)

        On Error GoTo ErrHandler
        Dim strTag As String
        strTag = mnuImprtFrmXl(Index).Tag
        ' The item's Tag picks the action. An unknown tag does nothing.
        Select Case strTag
            Case "IMPRTVALUE"
                ImportTBfromExcel()
            Case "EXPRTFORMAT"
                ExportFormatToExcel(False)
            Case "EXPRTWITHVALUES"
                ExportFormatToExcel(True)
        End Select
        Exit Sub
ErrHandler:
        Dim strProcName As String = "mnuImprtFrmXl_Click"
        Call msglog(Err.Description & Space(10) & strProcName, False, True)
    End Sub


End Class
