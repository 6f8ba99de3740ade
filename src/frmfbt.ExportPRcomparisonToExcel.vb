' Builds an Excel comparison of the register held in msfg_fbt. It copies the register into a new
' grid, and XportGST2A_To_2 splits that copy into per-category grids on frmmain plus one grid of
' candidate pending rows. Each category grid is written to a "Revised" sheet. When the header asks
' for it, the sheet saved earlier is also loaded, written as an "Original" sheet and compared with
' the revised data. Rows not marked PENDING are then dropped and the rest go to a "Pending" sheet.
' Every control-array grid loaded here is unloaded before the sub ends, and Excel settings changed
' for a new workbook are restored.
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When xlSH is given, sheets are added to its parent workbook and Excel is left as the caller
    ''' had it. Otherwise a new Excel instance with a one-sheet workbook is created, then shown or
    ''' closed at the end.
    ''' </summary>
    Public Sub ExportPRcomparisonToExcel(Optional ByVal xlSH As Object = Nothing)

        ' Any runtime error goes to the handler, which logs the description with this method's
        ' name and leaves the sub.
        On Error GoTo err_Handler
        Dim CatRow As Integer, colno As Integer
        Dim xapp As Object = Nothing
        Dim fso As New Scripting.FileSystemObject
        Dim cols As String
        Dim ShName As String = ""
        Dim c As Integer = -1, MsfgIntegerForPurchaseReg As Integer, MsfgIntergerForPPReg As Integer
        Dim ar As Integer, Ar1 As Integer, str As String
        Dim wb As Object
        Dim lastrow As Integer
        Dim MsfgPRNew As AxwingridCAERPV1.Axwingrid
        Dim MsfgPR As AxwingridCAERPV1.Axwingrid
        Dim ShowcommonSheets As Boolean, XportGridBy As String = ""
        Dim ArrayColNos() As String, UboundArrayColNo As Integer, isGRrequired As Boolean, exportSkipped As Boolean
        Dim ShNmofOLDPR As String, ShNmofNewPR As String
        Dim colWithPRSRNm As Integer
        Dim strFileStorthlyPRSR As String, IntFileStorthlyPRSR As String, PRSRwbOpen, PRSRws
        Dim ExclhstPath As String, OpenedWB As Boolean
        Dim SheetsInNewWb As Integer, sheetExported As Boolean
        If xlSH Is Nothing Then
            CreateExcelappObject(xapp)
            ' The user's SheetsInNewWorkbook value is kept so it can be restored after forcing one
            ' sheet per new workbook.
            SheetsInNewWb = xapp.SheetsInNewWorkbook
            xapp.ScreenUpdating = False
            xapp.SheetsInNewWorkbook = 1
            xapp.Workbooks.add()
            wb = xapp.Workbooks(1)
        Else
            ' This flag means the caller owns the workbook. Every category sheet is appended, and
            ' the final activation, restore and release steps are skipped.
            ShowcommonSheets = True
            xapp = xlSH.Parent.Application
            wb = xlSH.Parent
        End If
        ' Name of the sheet that receives the pending rows.
        cols = "Pending"
        If InStr(1, msfg_fbt.TextMatrix(0, 27), "$%PRSRName$%", CompareMethod.Text) > 0 Then
            ' A $%PRSRName$% value in header cell (0,27) names both comparison sheets; a value X
            ' gives "Revised X" and "Original X".
            ShNmofNewPR = "Revised " & getSpaceColSpecialStringValues(msfg_fbt.TextMatrix(0, 27), "PRSRName", 0)
            ShNmofOLDPR = "Original " & getSpaceColSpecialStringValues(msfg_fbt.TextMatrix(0, 27), "PRSRName", 0)
        Else
            ShNmofNewPR = "Purchase Reg New"
            ShNmofOLDPR = "Purchase Reg Old"
        End If

        ' A new element of this form's MsfgInter array is loaded at the next free index and gets a
        ' full copy of msfg_fbt, so the work below does not alter the visible grid.
        MsfgIntegerForPurchaseReg = MsfgInter.UBound + 1
        MsfgInter.Load(CShort(MsfgIntegerForPurchaseReg))
        MsfgInter(MsfgIntegerForPurchaseReg).Name = getArrayGridname(MsfgInter(MsfgIntegerForPurchaseReg).Name, MsfgIntegerForPurchaseReg)
        MsfgPR = MsfgInter(MsfgIntegerForPurchaseReg)
        MsfgPR.Redraw = False
        MsfgPR.Clear()
        GridToGrid(msfg_fbt, MsfgPR, 0, False)
        SetColWidth(MsfgPR, 0, "", False)
        showrowswhilefromulaprocess(MsfgPR, 0, MsfgPR.Rows - 1, False, False, False)

        MsfgIntergerForPPReg = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(CShort(MsfgIntergerForPPReg))
        frmmain.MsfgInter(MsfgIntergerForPPReg).Name = getArrayGridname(frmmain.MsfgInter(MsfgIntergerForPPReg).Name, MsfgIntergerForPPReg)
        MsfgPRNew = frmmain.MsfgInter(MsfgIntergerForPPReg)
        MsfgPRNew.Redraw = False

        ' Fills MsfgPRNew and returns in XportGridBy a comma-separated list of frmmain.MsfgInter
        ' indices, each holding one category grid. exportSkipped is set when nothing should be
        ' exported.
        XportGST2A_To_2(0, MsfgPR.Rows - 1, -1, False, MsfgPRNew, Nothing, XportGridBy, MsfgPR, True, "", 0, True, exportSkipped, False)
        If exportSkipped = False Then

            If Trim(XportGridBy) <> "" Then
                ' A leading comma is dropped before splitting; ",5,7" becomes {"5","7"}, and a
                ' lone "," becomes "" so the loop below runs zero times.
                If Mid(XportGridBy, 1, 1) = "," Then XportGridBy = VB.Mid(XportGridBy, 2)
                ArrayColNos = Split(XportGridBy, ",")
                If XportGridBy = "" Then
                    UboundArrayColNo = -1
                Else
                    UboundArrayColNo = UBound(ArrayColNos)
                End If
                ' The Yes/No value tagged $%PRGRDRQD$% in header cell (0,27) decides whether saved
                ' data is loaded and compared for each category.
                If InStr(1, MsfgPR.TextMatrix(0, 27), "$%PRGRDRQD$%", CompareMethod.Text) > 0 Then
                    str = getSpaceColSpecialStringValues(Trim(MsfgPR.TextMatrix(0, 27)), "PRGRDRQD", 0)
                    If UCase(Trim(str)) = "YES" Then
                        isGRrequired = True
                    End If
                End If
                If isGRrequired Then
                    ' One extra frmmain grid, emptied to zero rows and columns, is reused for the
                    ' saved data of each category in turn.
                    colWithPRSRNm = frmmain.MsfgInter.UBound + 1
                    frmmain.MsfgInter.Load(CShort(colWithPRSRNm))
                    frmmain.MsfgInter(colWithPRSRNm).Name = getArrayGridname(frmmain.MsfgInter(colWithPRSRNm).Name, colWithPRSRNm)
                    frmmain.MsfgInter(colWithPRSRNm).Rows = 0
                    frmmain.MsfgInter(colWithPRSRNm).Cols = 0
                End If
                For ar = LBound(ArrayColNos) To UboundArrayColNo
                    ' An empty entry, such as one left by a trailing comma, ends the loop.
                    If ArrayColNos(ar) = "" Then Exit For
                    If frmmain.MsfgInter(CInt(ArrayColNos(ar))).Rows > 0 Then
                        ' Finds the category's row in MsfgPR, then walks upward to the nearest row
                        ' whose column 20 has a ±X±…±X± pair. The text between the markers, taken
                        ' after its first "|", becomes ShName; "±X±A|B±X±" gives "B".
                        CatRow = searchforcategory(MsfgPR, Trim(frmmain.MsfgInter(CInt(ArrayColNos(ar))).TextMatrix(0, 14)), 0, 0, "")
                        For Ar1 = CatRow To 0 Step -1
                            If InStr(1, MsfgPR.TextMatrix(Ar1, 20), "±X±", CompareMethod.Text) > 0 Then
                                Dim j As Integer
                                j = InStr(1, MsfgPR.TextMatrix(Ar1, 20), "±X±", CompareMethod.Binary)
                                If j > 0 Then
                                    Dim j1 As Integer
                                    j1 = InStr(j + 1, MsfgPR.TextMatrix(Ar1, 20), Trim("±X±"), CompareMethod.Binary)
                                    ShName = Mid(MsfgPR.TextMatrix(Ar1, 20), j + Len("±X±"), j1 - j - Len("±X±"))
                                    If InStr(1, ShName, "|", CompareMethod.Binary) > 0 Then ShName = Mid(ShName, InStr(1, ShName, "|", CompareMethod.Binary) + 1)
                                End If
                                Exit For
                            End If
                        Next Ar1
                        ' In a new workbook the first category is passed position 0. Every later
                        ' sheet is passed the current sheet count.
                        If ar = LBound(ArrayColNos) And Not ShowcommonSheets Then
                            colno = 0
                        Else
                            colno = wb.Worksheets.count
                        End If
                        ExportPRGridtoExcel(MsfgPR, CShort(ArrayColNos(ar)), xapp, wb, ShNmofNewPR, colno, 0, False, CatRow)
                        sheetExported = True
                        If isGRrequired Then
                            ' The saved file's path comes from the argument list in msfg1 cell
                            ' (1,7), looked up by "ShName:" plus column 8 of the selected row.
                            ' $DataPath$ is then replaced with the data folder.
                            strFileStorthlyPRSR = msfg1.TextMatrix(1, 7)

                            ExclhstPath = ShName & ":" & msfg1.TextMatrix(filemodule.rowselsub, 8)

                            IntFileStorthlyPRSR = getArgColVal(ExclhstPath, strFileStorthlyPRSR)
                            IntFileStorthlyPRSR = Replace(IntFileStorthlyPRSR, "$DataPath$", filemodule.GSTdata_folder_path, 1, -1, CompareMethod.Text)
                            ' A .bkp copy left by an earlier comparison replaces the current file,
                            ' so the comparison reads that saved version.
                            If fso.FileExists(IntFileStorthlyPRSR & ".bkp") Then
                                If fso.FileExists(IntFileStorthlyPRSR) Then DeleteFileNew(IntFileStorthlyPRSR, "ExportPRcomparisonToExcel", "")
                                Rename(IntFileStorthlyPRSR & ".bkp", IntFileStorthlyPRSR)
                            End If
                            If fso.FileExists(IntFileStorthlyPRSR) Then
                                ' The sheet is loaded into the extra grid. The workbook is opened
                                ' separately only to check whether cell A1 reads "GST", and it is
                                ' closed without saving.
                                ExcelToGrid(IntFileStorthlyPRSR, ShName, frmmain.MsfgInter(colWithPRSRNm), True)
                                PRSRwbOpen = xapp.Workbooks.open(IntFileStorthlyPRSR)
                                PRSRws = PRSRwbOpen.Worksheets(ShName)

                                OpenedWB = False
                                If (Trim(PRSRws.Cells(1, 1).value) = "GST") Then
                                    OpenedWB = True
                                End If

                                ExcelWorkBookClose(PRSRwbOpen, False)
                                PRSRwbOpen = Nothing
                                PRSRws = Nothing
                                If OpenedWB Then
                                    ' With the "GST" check passed, the first loaded row is removed
                                    ' and columns 0 and 6-35 are inserted to match the category
                                    ' grid's width. The result is exported as the Original sheet,
                                    ' the file is renamed to .bkp, and old and new grids are
                                    ' compared into the workbook.
                                    frmmain.MsfgInter(colWithPRSRNm).RemoveItem(0)
                                    colno = wb.Worksheets.count
                                    insertcolstogrid(frmmain.MsfgInter(colWithPRSRNm), "0,6-35", frmmain.MsfgInter(CInt(ArrayColNos(ar))).Cols)
                                    ExportPRGridtoExcel(MsfgPR, colWithPRSRNm, xapp, wb, ShNmofOLDPR, colno, lastrow, True, CatRow)
                                    Rename(IntFileStorthlyPRSR, IntFileStorthlyPRSR & ".bkp")
                                    GST_PRgrids_compare(frmmain.MsfgInter(colWithPRSRNm), frmmain.MsfgInter(CInt(ArrayColNos(ar))), MsfgPR, wb, lastrow)
                                Else
                                    ' Otherwise the file is deleted and the extra grid is emptied
                                    ' for the next category.
                                    If fso.FileExists(IntFileStorthlyPRSR) Then DeleteFileNew(IntFileStorthlyPRSR, "ExportPRcomparisonToExcel", "")
                                    frmmain.MsfgInter(colWithPRSRNm).Rows = 0
                                    frmmain.MsfgInter(colWithPRSRNm).Cols = 0
                                End If
                            End If
                        End If
                    End If
                    ' Each category grid is unloaded after its turn, whether or not it had rows.
                    frmmain.MsfgInter.Unload(CShort(ArrayColNos(ar)))
                Next ar
                If isGRrequired Then frmmain.MsfgInter.Unload(CShort(colWithPRSRNm))
                ArrayColNos = Nothing
            End If
        Else
            MsfgPRNew.Rows = 0
        End If
        If MsfgPRNew.Rows > 0 Then
            ' The Action column is used, unless a Delete column exists, which takes over.
            Ar1 = GetGSTColnum(MsfgPR, Trim(MsfgPRNew.TextMatrix(0, 14)), "Action", -1, -1)
            c = GetGSTColnum(MsfgPR, Trim(MsfgPRNew.TextMatrix(0, 14)), "Delete", -1, -1)
            If c <> -1 Then
                Ar1 = c
            End If
            ' Rows whose value is not PENDING are removed from the bottom up so the remaining
            ' indices stay valid. The last remaining row is cleared with Rows = 0 instead.
            For ar = MsfgPRNew.Rows - 1 To 0 Step -1
                If UCase(Trim(MsfgPRNew.TextMatrix(ar, Ar1))) <> "PENDING" Then
                    If MsfgPRNew.Rows > 1 Then
                        MsfgPRNew.RemoveItem(ar)
                    Else
                        MsfgPRNew.Rows = 0
                    End If
                End If
            Next ar
        End If
        If MsfgPRNew.Rows > 0 Then
            colno = wb.Worksheets.count
            ExportPRGridtoExcel(MsfgPR, MsfgIntergerForPPReg, xapp, wb, cols, colno, 0, False, -1)
            sheetExported = True
        End If
        ' The PRHelp sheet from the CommonSheets template is appended as "Help" only when
        ' comparison was on and the workbook has more than one sheet.
        If isGRrequired And wb.Worksheets.count > 1 Then
            PRSRwbOpen = xapp.Workbooks.add(curdir1 & "\Docs\CommonSheets.xlt")
            PRSRwbOpen.Worksheets("PRHelp").Copy(After:=wb.Worksheets(wb.Worksheets.count))
            wb.Worksheets(wb.Worksheets.count).Name = "Help"
            ExcelWorkBookClose(PRSRwbOpen, False)
            PRSRwbOpen = Nothing
        End If
        MsfgInter.Unload(CShort(MsfgIntegerForPurchaseReg))
        ' MsfgPRNew's index is looked up again through GetGridIndex so its array element can be
        ' unloaded.
        frmmain.MsfgInter.Unload(CShort(GetGridIndex(MsfgPRNew, "", "")))
        If Not ShowcommonSheets Then
            ' A new workbook is shown on its first sheet only if something was exported. Otherwise
            ' it is closed unsaved and Excel quits.
            If sheetExported Then
                wb.Activate()
                wb.Worksheets(1).Activate()
                xapp.ScreenUpdating = True
                wb.Application.Visible = True
            End If
            xapp.SheetsInNewWorkbook = SheetsInNewWb
            If Not sheetExported Then
                ExcelWorkBookClose(wb, False)
                xapp.Quit()
            End If
            xapp = Nothing
            wb = Nothing
            xlSH = Nothing
        End If
        Exit Sub
err_Handler:
        msglog(Err.Description & Space(10) & "ExportPRcomparisonToExcel", False, True)
    End Sub

End Class
