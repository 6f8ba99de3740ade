' Builds the XML error grid from the error/warning grid. It copies the header row, sizes columns
' by view mode, then appends each visible source row whose column 32 position matches the field
' named in filemodule.ErrWindowNme, and hides that source row. Column 32 formulas are evaluated in
' place before matching, and filemodule.frow is restored on both normal and error exit. When the
' field name carries a "!!" suffix, rows must also share the selected row's key in column Cols-4.
' Afterwards row heights are recalculated and a serious-warning check may run.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Windows.Forms
Partial Module ModXML

    Public Sub fill_xml_error_grid(ByRef msfgxmlerr As AxwingridCAERPV1.Axwingrid, ByRef msfgError_warning As Object, ByRef cmdErrorRecheck As System.Windows.Forms.Button)
        On Error GoTo ErrHandler
        Dim cnt As Integer
        Dim i As Integer, line2 As String, line3 As String, selValue As String, selKey As String
        Dim getFormulaField As String
        Dim position As String
        ' Saves frow so it can be put back after the formula evaluation below zeroes it.
        Dim frm_row As Integer = filemodule.frow
        Dim search_ign_err As Integer = -1
        Dim Aggr_row_chk As Boolean
        Dim form_row As Byte

        ' CByte raises an overflow when Cols is below 4 or above 259, and On Error sends that to
        ' ErrHandler.
        form_row = CByte(msfgError_warning.Cols - 4)

        msfgxmlerr.Cols = msfgError_warning.Cols
        msfgxmlerr.Rows = 1
        msfgxmlerr.set_RowHeight(0, rowheight + 200)
        ' Every column width starts at zero, so only the columns sized below are visible.
        For cnt = 0 To msfgError_warning.Cols - 1
            msfgxmlerr.set_TextMatrix(msfgxmlerr.Rows - 1, cnt, msfgError_warning.get_TextMatrix(0, cnt))
            msfgxmlerr.set_ColWidth(cnt, 0)
        Next cnt

        ' Integer division picks the view mode, so non-negative values below 15 give 0. Widths are
        ' fractions of the screen width in twips: dividing by 20/3 gives 3/20 = 15%, 17/5 gives
        ' about 29%, and 40/11 gives 27.5%.
        If xml_err_view \ 15 = 0 Then
            msfgxmlerr.set_ColWidth(1, PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / (15))
            msfgxmlerr.set_ColWidth(2, PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / (20 / 3))
            msfgxmlerr.set_ColWidth(msfgxmlerr.Cols - 4, PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / 12)
            msfgxmlerr.set_ColWidth(9, PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / (17 / 5))
            msfgxmlerr.set_ColAlignment(9, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)
            msfgxmlerr.set_ColWidth(msfgxmlerr.Cols - 3, PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / (40 / 11))
        Else
            ' In the other mode, columns 1, 2 and Cols-4 stay hidden and the message column Cols-3
            ' gets 5/8 = 62.5% of the screen.
            msfgxmlerr.set_ColWidth(1, 0)
            msfgxmlerr.set_ColWidth(2, 0)
            msfgxmlerr.set_ColWidth(msfgxmlerr.Cols - 4, 0)
            msfgxmlerr.set_ColWidth(9, PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / (17 / 5))
            msfgxmlerr.set_ColAlignment(9, wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter)
            msfgxmlerr.set_ColWidth(msfgxmlerr.Cols - 3, PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) / (8 / 5))
            cmdErrorRecheck.Visible = False
        End If

        frm_row = filemodule.frow
        ' The text before "!!" is the field to match, and the presence of "!!" turns on key
        ' matching. For example, "F1!!2" gives "F1" with Aggr_row_chk True.
        If InStr(1, filemodule.ErrWindowNme, "!!") > 0 Then
            getFormulaField = Mid(filemodule.ErrWindowNme, 1, InStr(1, filemodule.ErrWindowNme, "!!") - 1)
            Aggr_row_chk = True
        Else
            getFormulaField = filemodule.ErrWindowNme
        End If

        search_ign_err = -1
        ' This is the selected row's key. When its column 33 contains "*", only the part before
        ' "#" counts, so "K7#3" becomes "K7".
        selValue = msfgError_warning.get_TextMatrix(msfgError_warning.Row, form_row)
        selKey = selValue
        If InStr(1, msfgError_warning.get_TextMatrix(msfgError_warning.Row, 33), "*") > 0 Then
            If InStr(1, selValue, "#") > 0 Then
                selKey = Mid(selValue, 1, InStr(1, selValue, "#") - 1)
            End If
        End If

        For i = 1 To msfgError_warning.Rows - 1
            ' Zero-height rows are skipped, including rows hidden by an earlier call, so each row
            ' is moved at most once.
            If msfgError_warning.get_RowHeight(i) > 0 Then

                If InStr(1, msfgError_warning.get_TextMatrix(i, 33), "÷B÷", CompareMethod.Text) > 0 Then
                    Call SplCharErrlinkFormula(msfgError_warning, i)
                End If

                If InStr(1, msfgError_warning.get_TextMatrix(i, 32), "[") > 0 Then
                    ' frow is zeroed while column 32 formulas are evaluated and restored at
                    ' exit.
                    filemodule.frow = 0
                    If InStr(1, msfgError_warning.get_TextMatrix(i, 32), "!!") = 0 Then
                        msfgError_warning.set_TextMatrix(i, 32, get_result_from_formula(frmmain.msfg1, msfgError_warning.get_TextMatrix(i, 32)))
                    Else
                        msfgError_warning.set_TextMatrix(i, 32, EvaluateRepeatErrLinkFormula(msfgError_warning, msfgError_warning.get_TextMatrix(i, 32), i, True))
                    End If
                End If

                position = msfgError_warning.get_TextMatrix(i, 32)
                ' Positions with "!!" are compared on the stripped key (selKey). Plain positions
                ' compare against the full selected value.
                If InStr(1, position, "!!") > 0 Then
                    position = Mid(position, 1, InStr(1, position, "!!") - 1)
                    line2 = Trim(msfgError_warning.get_TextMatrix(i, form_row))

                    If InStr(1, msfgError_warning.get_TextMatrix(i, 33), "*") > 0 Then
                        If InStr(1, line2, "#") > 0 Then
                            line2 = Mid(line2, 1, InStr(1, line2, "#") - 1)
                        End If
                    End If
                    line3 = selKey
                Else
                    line2 = Trim(msfgError_warning.get_TextMatrix(i, form_row))
                    line3 = selValue
                End If

                ' Without Aggr_row_chk only the position must equal the field, and line2/line3 are
                ' ignored. Both sides are trimmed before comparing.
                If getFormulaField = position And (Not Aggr_row_chk Or (Aggr_row_chk And Trim(line2) = Trim(line3))) Then
                    msfgxmlerr.Rows = msfgxmlerr.Rows + 1

                    For cnt = 0 To msfgError_warning.Cols - 1
                        ' In the key column only the text after the first "#" is shown, so "K7#3"
                        ' becomes "3".
                        If cnt = form_row Then
                            If InStr(1, msfgError_warning.get_TextMatrix(i, cnt), "#") > 0 Then
                                msfgxmlerr.set_TextMatrix(msfgxmlerr.Rows - 1, cnt, Mid(msfgError_warning.get_TextMatrix(i, cnt), (InStr(1, msfgError_warning.get_TextMatrix(i, cnt), "#") + 1)))
                            Else
                                msfgxmlerr.set_TextMatrix(msfgxmlerr.Rows - 1, cnt, msfgError_warning.get_TextMatrix(i, cnt))
                            End If
                        Else
                            msfgxmlerr.set_TextMatrix(msfgxmlerr.Rows - 1, cnt, msfgError_warning.get_TextMatrix(i, cnt))
                        End If
                    Next cnt


                    ' Hiding the source row keeps it out of later passes of this method.
                    msfgError_warning.set_RowHeight(i, 0)
                    ' Only in view mode 1, this records the last matched row whose column 11
                    ' carries either marker. Only whether such a row was found is checked
                    ' afterwards.
                    If xml_err_view \ 15 = 1 Then
                        If InStr(1, Trim(UCase(msfgError_warning.get_TextMatrix(i, 11))), "$%ERR$%") > 0 Then
                            search_ign_err = i
                        ElseIf InStr(1, Trim(UCase(msfgError_warning.get_TextMatrix(i, 11))), "$%IGN_ERR$%") > 0 Then
                            search_ign_err = i
                        End If
                    End If
                End If
            End If
        Next i

        ' IIf passes True exactly when checkAllErrorsCleared on msfgxml returns False.
        If search_ign_err <> -1 Then seriouswarningexists(msfgError_warning, IIf(frmmain.checkAllErrorsCleared(frmmain.msfgxml), False, True))

        Call SET_Error_WarningGridRowheight(msfgxmlerr, msfgxmlerr.Cols - 3)

        filemodule.frow = frm_row

        ' FixedRows is set after the rows are added, keeping the header row 0 fixed.
        msfgxmlerr.FixedRows = 1
        Exit Sub
' Restores frow and logs the error with the method name. Rows already copied or hidden stay as
' they are.
ErrHandler:
        filemodule.frow = frm_row
        msglog(Err.Description & Space(10) & "fill_xml_error_grid", False, True)
    End Sub

End Module
