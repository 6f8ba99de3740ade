' Handles four jobs for this form: laying out the toolbar icons, deciding whether a Tally data
' import for GSTR1 must be blocked, cleaning up after a temporary Excel workbook and QRMP
' subtables, and showing and saving the IGN tax difference box. blockTallyDataImport calls
' IsIFF_TallySalesExcelImport to decide non-quarter-end months of quarterly filers.
' set_IGNtaxDiffcontrols reads FraReconcile.Top, which setPosof_all_icons sets, so the icon layout
' should run first. validate_IGNTAXDiff then writes the shown box back into msfg_fbt. Every
' routine logs errors through msglog instead of raising them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.IO
Imports System.Collections.Generic
Partial Friend Class frmfbt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Positions are worked out in twips and turned back into pixels. All icons share one Top, and
    ''' each Left is chained from the icon before it, so the statements must stay in this order.
    ''' </summary>
    Public Sub setPosof_all_icons()
        On Error GoTo ErrHandler

        ' The icon row sits 100 twips below the bottom of lblchild.
        ImgUndo.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblchild.Top) + VB6.PixelsToTwipsY(lblchild.Height) + 100)
        ImgRedo.Top = ImgUndo.Top
        picExcelImport.Top = ImgUndo.Top
        picfilter.Top = ImgUndo.Top
        picdelete.Top = ImgUndo.Top
        Pic_Name.Top = ImgUndo.Top
        PicJson.Top = ImgUndo.Top
        picEreturn.Top = ImgUndo.Top
        cmdTooltip.Top = ImgUndo.Top
        piccomnHelp_Reconcile.Top = ImgUndo.Top
        Pic_QM.Top = ImgUndo.Top

        ' The reconcile frame starts 50 twips below the icon row.
        FraReconcile.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picdelete.Top) + VB6.PixelsToTwipsY(picdelete.Height) + 50)

        ' The row starts at fradummy.Left plus fradummy's width divided by 2.5; for example, a
        ' 5000-twip-wide frame gives a 2000-twip offset.
        ImgUndo.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradummy.Left) + VB6.PixelsToTwipsX(fradummy.Width) / 2.5)

        ' A visible icon pushes the next one right by its own width plus 300 twips. A hidden icon
        ' passes on its own Left, so the next one takes its slot; if ImgRedo is hidden,
        ' picExcelImport lands exactly where ImgRedo would be.
        If ImgUndo.Visible = True Then ImgRedo.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgUndo.Left) + VB6.PixelsToTwipsX(ImgUndo.Width) + 300) Else ImgRedo.Left = ImgUndo.Left
        If ImgRedo.Visible = True Then picExcelImport.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgRedo.Left) + VB6.PixelsToTwipsX(ImgRedo.Width) + 300) Else picExcelImport.Left = ImgRedo.Left
        If picExcelImport.Visible = True Then picdelete.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picExcelImport.Left) + VB6.PixelsToTwipsX(picExcelImport.Width) + 300) Else picdelete.Left = picExcelImport.Left
        If picdelete.Visible = True Then picfilter.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picdelete.Left) + VB6.PixelsToTwipsX(picdelete.Width) + 300) Else picfilter.Left = picdelete.Left
        If picfilter.Visible = True Then Pic_Name.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picfilter.Left) + VB6.PixelsToTwipsX(picfilter.Width) + 300) Else Pic_Name.Left = picfilter.Left
        If Pic_Name.Visible = True Then PicJson.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic_Name.Left) + VB6.PixelsToTwipsX(Pic_Name.Width) + 300) Else PicJson.Left = Pic_Name.Left
        If PicJson.Visible = True Then picEreturn.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(PicJson.Left) + VB6.PixelsToTwipsX(PicJson.Width) + 300) Else picEreturn.Left = PicJson.Left
        If picEreturn.Visible = True Then cmdTooltip.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picEreturn.Left) + VB6.PixelsToTwipsX(picEreturn.Width) + 300) Else cmdTooltip.Left = picEreturn.Left
        If cmdTooltip.Visible = True Then piccomnHelp_Reconcile.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdTooltip.Left) + VB6.PixelsToTwipsX(cmdTooltip.Width) + 300) Else piccomnHelp_Reconcile.Left = cmdTooltip.Left
        If piccomnHelp_Reconcile.Visible = True Then Pic_QM.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(piccomnHelp_Reconcile.Left) + VB6.PixelsToTwipsX(piccomnHelp_Reconcile.Width) + 300) Else Pic_QM.Left = piccomnHelp_Reconcile.Left

        ' The prev/next buttons are placed only when GST_Software = 1 and ay_First_part >= 2019.
        ' picNext sits 200 twips in from fradummy's right edge, and picPrev sits one picNext width
        ' to its left.
        If GST_Software = 1 And ay_First_part >= 2019 Then
            picPrev.Top = picdelete.Top
            picNext.Top = picPrev.Top

            picNext.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(fradummy.Left) + VB6.PixelsToTwipsX(fradummy.Width) - VB6.PixelsToTwipsX(picNext.Width) - 200)
            picPrev.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picNext.Left) - VB6.PixelsToTwipsX(picNext.Width))
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "setPosof_all_icons", False, True)
    End Sub
    ''' <summary>
    ''' Returns True to block the import, showing a message for the first check that fails. The
    ''' checks are: GSTR1 already uploaded, then a quarterly non-quarter-end month outside the IFF
    ''' case, then GSTR1 marked COMPLETED from 2022 on. On error it returns whatever was assigned
    ''' before the failure.
    ''' </summary>
    Public Function blockTallyDataImport() As Boolean
        On Error GoTo ErrHandler
        Dim importperiod As String
        Dim ExistingState As String
        Dim ch As Short, r As Integer
        Dim result As String
        Dim curMonth As Integer
        Dim savedRow As Integer
        blockTallyDataImport = False
        ' The upload check uses the Category taken from the DATFILE entry in column 27 of the
        ' GSTR1 row.
        If IsGSTRAlreadyUploaded("GSTR1", getArgColVal("Category", getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(GETRowNum_Group("GSTR1", Nothing, "", Nothing), 27)), "DATFILE", 0)), True, False, Nothing) Then
            blockTallyDataImport = True
            MsgWelrezo("2052", "", "", "")
            Exit Function
        End If

        importperiod = get_result_from_formula(msfg1, GetGlobalConstantValue("GST_RET_PERIODICITY", ""))
        If UCase(Trim(importperiod)) = "QUARTERLY" Then
            curMonth = CInt(Val(RetrunMonthNumber(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", "")))))
            ' Quarter-end months 3, 6, 9 and 12 fall through without any action here.
            Select Case curMonth
                Case 3, 6, 9, 12
                Case Else
                    'As per  GST circular postopone the van sales to next quarter 3 months
                    'Applicable for GTSR 1 for Quarterly filling
                    If IsIFF_TallySalesExcelImport(msfg1, importperiod, CStr(curMonth)) = True Then
                        ' The literal packs a row key and a checkbox column separated by "|": the
                        ' key finds the row, and the column number comes from the second part.
                        result = Split("1.04.05.00.00.00|3", "|")(0)
                        r = searchforindex(msfg1, result, 0, 0, False, 1, "")
                        If r <> -1 Then
                            ch = Split("1.04.05.00.00.00|3", "|")(1)
                            ' The checkbox is ticked and formulas are recalculated only when it is
                            ' not already "Y", so repeated calls do not reprocess the row.
                            ExistingState = GetOrPutStr(msfg1, "CHECKBOX," & CStr(ch) & "," & r, False, False) 'put HS to the list
                            If UCase(Trim(ExistingState)) <> "Y" Then
                                GetOrPutStr(msfg1, "CHECKBOX," & CStr(ch) & "," & r & ",Y", True, True) 'put HS to the list
                                ' processformula works on the shared rowsel, so rowsel is pointed
                                ' at the target row and then restored to the caller's selection.
                                savedRow = rowsel
                                rowsel = r
                                processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
                                rowsel = savedRow
                            End If
                        End If

                    Else
                        blockTallyDataImport = True
                        ' Which blocking message appears depends on whether the current month is
                        ' selected for QRMP.
                        If is_currmonth_selectd_forQRMP("", False, False) = True Then
                            MsgWelrezo("2172", "", "", "")
                        Else
                            MsgWelrezo("1980", "", "", "")
                        End If
                        Exit Function
                    End If
            End Select
        End If
        If ay_First_part >= 2022 Then
            ' If there is no GSTR1 row, the function exits unblocked (False).
            If GETRowNum_Group("GSTR1", Nothing, "", Nothing) = -1 Then Exit Function
            If UCase(Trim(msfg1.TextMatrix(GETRowNum_Group("GSTR1", Nothing, "", Nothing), 4))) = "COMPLETED" Then blockTallyDataImport = True : MsgWelrezo("2532", "", "", "") : Exit Function
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "blockTallyDataImport", False, True)
    End Function
    ''' <summary>
    ''' Stores the clicked menu item's Tag, trimmed and upper-cased, on mnutallyimpmain for later
    ''' use; Index picks the item from the menu control array.
    ''' </summary>
    Public Sub mnutallyimpPurchases_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnutallyimpPurchases.Click
        Dim Index As Integer = mnutallyimpPurchases.GetIndex(eventSender)
        On Error GoTo ErrHandler
        mnutallyimpmain.Tag = UCase(Trim(mnutallyimpPurchases(Index).Tag))
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "mnutallyimpPurchases_Click", False, True)
    End Sub
    ''' <summary>
    ''' The application object and the full path are read before closing, because the workbook is
    ''' used no further after the close.
    ''' </summary>
    Public Sub close_tempErrorXL(ByVal xlWB As Object)
        On Error GoTo ErrHandler
        Dim xlApp As Object
        Dim CardCode As String
        xlApp = xlWB.Application
        CardCode = xlWB.path & "\" & xlWB.Name
        ' Marking the workbook as saved lets the close proceed without keeping the edits.
        xlWB.Saved = True
        ExcelWorkBookClose(xlWB, False)
        ' Excel quits only when this was its last open workbook; the file is then deleted from
        ' disk.
        If xlApp.Workbooks.count = 0 Then xlApp.Quit()

        DeleteFileNew(CardCode, "close_tempErrorXL", "")

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "close_tempErrorXL", False, True)
    End Sub
    ''' <summary>
    ''' Acts only when qrmp_del_allsubtable is non-empty, GST_Software = 1 and mass_web_get_import =
    ''' 1. The GSTFORM and AFTERFILE arguments are read from that string.
    ''' </summary>
    Public Sub qrmp_allsubtable_delete()
        On Error GoTo ErrHandler
        Dim delete_all_subtable As String
        Dim gst_form As String
        If Trim(qrmp_del_allsubtable) = "" Then Exit Sub
        If GST_Software = 1 Then
            If mass_web_get_import = 1 Then
                gst_form = getArgColVal("GSTFORM", qrmp_del_allsubtable)
                delete_all_subtable = getArgColVal("AFTERFILE", qrmp_del_allsubtable)
                ' An AFTERFILE value of TRUE passes False as the third argument to
                ' gst_delete_all_subtables; any other value passes True.
                If UCase(Trim(delete_all_subtable)) = "TRUE" Then
                    gst_delete_all_subtables(msfg1, gst_form, False, False)
                Else
                    gst_delete_all_subtables(msfg1, gst_form, True, False)
                End If
                ' "DEL_DONE" marks the request as handled; on error the request is cleared to an
                ' empty string instead.
                qrmp_del_allsubtable = "DEL_DONE"
            End If
        End If
        Exit Sub
ErrHandler:
        qrmp_del_allsubtable = ""
        msglog(Err.Description & Space(10) & "qrmp_allsubtable_delete", False, True)
    End Sub
    ''' <summary>
    ''' Runs only when column 27 of the grid's header row contains "IGNDIFF", compared without
    ''' regard to case. Otherwise the label and text box are hidden.
    ''' </summary>
    Public Sub set_IGNtaxDiffcontrols()
        On Error GoTo ErrHandler
        'Hotfix
        If InStr(1, msfg_fbt.TextMatrix(0, 27), "IGNDIFF", CompareMethod.Text) > 0 Then
            ' The grid moves down by the gap between the bottom of lblchild and the top of
            ' FraReconcile, plus 50 twips. It then shrinks by 680 twips (340 * 2) to make room for
            ' the label and box.
            msfg_fbt.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg_fbt.Top) + (VB6.PixelsToTwipsY(FraReconcile.Top) - (VB6.PixelsToTwipsY(lblchild.Top) + VB6.PixelsToTwipsY(lblchild.Height))) + 50)
            msfg_fbt.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg_fbt.Height) - "340" * 2)
            ' ColWidth(0) is added as a twips value, so the label starts just past the grid's
            ' first column.
            lblIgn.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg_fbt.Left) + msfg_fbt.ColWidth(0) + 50)
            ' The label is centred vertically between the frame top and the new grid top.
            lblIgn.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(FraReconcile.Top) + (VB6.PixelsToTwipsY(msfg_fbt.Top) - VB6.PixelsToTwipsY(FraReconcile.Top)) / 2)
            txtIgn.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(lblIgn.Left) + VB6.PixelsToTwipsX(lblIgn.Width) + 50)
            txtIgn.Top = lblIgn.Top
            lblIgn.Visible = True
            txtIgn.Visible = True
        Else
            lblIgn.Visible = False
            txtIgn.Visible = False
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "set_IGNtaxDiffcontrols", False, True)
    End Sub
    Public Sub validate_IGNTAXDiff()
        Dim RowNo As Integer, ColNo As Integer, ignValue As String, sms As String
        On Error GoTo ErrHandler
        ' A non-empty sms means the entry failed the "N99" check.
        sms = special_lostfocus_validations(msfg_fbt, txtIgn.Text, "N99", True, False, "", 0, False)
        ' The stored value is read so it can be compared with the entry, or put back into the box.
        ignValue = get_IgntaxDiff(msfg_fbt, RowNo, ColNo)
        If sms <> "" Then
            ' On a failed check, a message is shown and the box is reset to the stored value.
            MsgWelrezo("2500", "msgStr", sms, "") : txtIgn.Text = ignValue
        ElseIf Trim(txtIgn.Text) <> ignValue Then
            msfg_fbt.TextMatrix(RowNo, ColNo) = txtIgn.Text
            setflags_forfile_edit(False)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "validate_IGNTAXDiff", False, True)
    End Sub
    ''' <summary>
    ''' Returns True only for quarterly periodicity in a non-quarter-end month. In 2022 only months
    ''' 1, 2, 7, 8, 10 and 11 qualify; after 2022 every such month does. For example, month 4 gives
    ''' False for 2022 and True for 2023, while month 6 gives False in any year. Empty arguments are
    ''' filled from the global settings.
    ''' </summary>
    Public Function IsIFF_TallySalesExcelImport(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal quarter As String = "", Optional ByVal cur_month As String = "") As Boolean
        On Error GoTo ErrHandler
        'As per the GST circular to postpone the TALLY SALES EXCEL IMPORT to Next QUARTER
        'Do Not call this function ON VAN SALES or SEZ  RCM B2C clarification
        'Specify the months after which experiation is reached.
        Dim SW_MONTH As Double
        IsIFF_TallySalesExcelImport = False
        If quarter = "" Then
            quarter = get_result_from_formula(msfg1, GetGlobalConstantValue("GST_RET_PERIODICITY", ""))
        End If
        If UCase(Trim(quarter)) = "QUARTERLY" Then
            If cur_month = "" Then cur_month = Val(RetrunMonthNumber(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))))
            ' The month string is converted to a number so the Select Case compares numerically.
            SW_MONTH = cur_month
            Select Case SW_MONTH
                Case 3, 6, 9, 12 : Exit Function
            End Select
            If ay_First_part = 2022 And (cur_month = 1 Or cur_month = 2 Or cur_month = 7 Or cur_month = 8 Or cur_month = 10 Or cur_month = 11) Then
                Return True
            ElseIf ay_First_part > 2022 Then
                Return True
            End If

        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "IsIFF_TallySalesExcelImport", False, True)
    End Function
    ''' <summary>
    ''' Exposes the designer's component collection to callers outside the form.
    ''' </summary>
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function
End Class
