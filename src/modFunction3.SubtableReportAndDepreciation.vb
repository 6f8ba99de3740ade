' Runs follow-up recalculations on grid rows and answers small questions about the assessment year
' and the current GST month. ShowReport_Insubtable recomputes one row twice, first with an
' alternate value read from a marker in column 27 and then with the cell's own value.
' DepreciationPF_3cd_papereret recomputes every row of one category in a subtable grid, and
' CheckDepreciationPF_Reqd supplies a Subid and category in the form that routine takes. Both
' recalculating routines use the main form's progress frame and save swLoading and rowsel before
' calling modFunction.processformula with swLoading set to 1. They put layout and state back on
' both the normal and the error path. The remaining functions build a month-suffixed name and
' decide from the year and month whether to return True.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Runtime.InteropServices
Imports AxwingridCAERPV1
Imports ADODB
Partial Module modFunction3

    ''' <summary>
    ''' Acts only when column 27 of the row carries the SWRPRT marker, the assessment year is 2021
    ''' or later, GST_Software is 0, and none of the listed import, 3CD-navigation or linked-window
    ''' states is active. If any of these checks fails, the sub exits without touching the grid or
    ''' the form.
    ''' </summary>
    Public Sub ShowReport_Insubtable(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal row_no As Integer)
        On Error GoTo Err_handler
        Dim colinsub As Integer
        Dim colvalueformu As String
        Dim Col1 As Integer
        Dim Frm_prg_curtop, frmprogresstop, frmprogressleft, Frm_prg_curleft As Integer
        Dim Lin4X1, Lin4X2, Lin1y1, Lin1y2, Lin6y2, Lin6x1, Lin6x2 As Integer
        Dim swloadstatic As Byte
        Dim rowsel_static As Integer
        Dim colsel_static As Integer
        Dim labeltext As String
        Dim tmp_sw_2024_25 As Byte
        Dim str_it_for_2425 As String
        Dim str_split_fun As String
        Dim str_col_val As String
        Dim arr_str_col_val() As String
        Dim ub_val As Integer
        Dim str_col2_val As String
        If InStr(1, msfg.TextMatrix(row_no, 27), "$%SWRPRT$%", CompareMethod.Text) <= 0 Then Exit Sub
        If ay_First_part < 2021 Then Exit Sub
        If GST_Software <> 0 Then Exit Sub
        If importall = 5 Or IsConvertorImport() = True Or importall = 9 Or importall = 8 Or Frm3cdnavigation > 0 Or LinkedwindowOpen > 0 Then Exit Sub

        str_it_for_2425 = getSpaceColSpecialStringValues(msfg.TextMatrix(row_no, 27), "SWRPRT", 0)

        If Trim(str_it_for_2425) = "" Then Exit Sub

        arr_str_col_val = Split(str_it_for_2425, ",")
        If str_it_for_2425 = "" Then
            ub_val = -1
        Else
            ub_val = UBound(arr_str_col_val)
        End If

        ' The extracted text is split on commas: element 0 is the column to change and element 1
        ' is the alternate value. Text with no comma raises an error on element 1, and the handler
        ' only logs it because nothing has been changed yet.
        colinsub = Val(arr_str_col_val(0))
        str_col2_val = arr_str_col_val(1)

        ' From 2024 on, a value starting with "[" is evaluated as a formula against the grid, so
        ' the alternate value can depend on other cells.
        If ay_First_part >= 2024 Then
            If InStr(1, str_col2_val, "[") = 1 Then
                str_col2_val = get_result_from_formula(msfg, Trim(str_col2_val))
            End If
        End If

        colvalueformu = Trim(msfg.TextMatrix(row_no, colinsub))

        ' The comparison is trimmed and case-insensitive. For an extract of "5,Yes", if cell 5
        ' holds "yes" nothing is recomputed. If cell 5 holds "No", the row is run once with "Yes"
        ' and again with "No".
        If UCase(Trim(colvalueformu)) = UCase(Trim(str_col2_val)) Then Exit Sub

        ' The progress frame is placed above the current cell and grown by 1000 twips each way.
        ' Its old width and height are kept in twips in Frm_prg_curtop and frmprogresstop so they
        ' can be restored.
        frmmain.fraprogress.Top = VB6.TwipsToPixelsY(msfg.CellTop - msfg.CellHeight)
        frmmain.fraprogress.Left = VB6.TwipsToPixelsX(msfg.CellLeft / 2)


        Frm_prg_curtop = VB6.PixelsToTwipsX(frmmain.fraprogress.Width)
        frmprogresstop = VB6.PixelsToTwipsY(frmmain.fraprogress.Height)

        frmmain.fraprogress.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frmmain.fraprogress.Width) + 1000)
        frmmain.fraprogress.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.fraprogress.Height) + 1000)

        ' Saves the end points of the four border lines before moving them to the grown frame's
        ' right and bottom edges, 10 twips inside. The same values are written back on both exit
        ' paths.
        Lin4X1 = VB6.PixelsToTwipsX(frmmain.Lines(12).X2)
        Lin4X2 = VB6.PixelsToTwipsX(frmmain.Lines(13).X2)
        Lin1y1 = VB6.PixelsToTwipsY(frmmain.Lines(13).Y1)
        Lin1y2 = VB6.PixelsToTwipsY(frmmain.Lines(13).Y2)
        Lin6y2 = VB6.PixelsToTwipsY(frmmain.Lines(1).Y2)
        Lin6x1 = VB6.PixelsToTwipsX(frmmain.Lines(2).X1)
        Lin6x2 = VB6.PixelsToTwipsX(frmmain.Lines(2).X2)
        Dim ldl3X2 As Integer
        ldl3X2 = VB6.PixelsToTwipsY(frmmain.Lines(2).Y2)


        frmmain.Lines(12).X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frmmain.fraprogress.Width))
        frmmain.Lines(13).X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frmmain.Lines(12).X2))
        frmmain.Lines(13).Y1 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.fraprogress.Height) - 10)
        frmmain.Lines(13).Y2 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.Lines(13).Y1))

        frmmain.Lines(1).Y2 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.fraprogress.Height) - 10)
        frmmain.Lines(2).X1 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frmmain.Lines(12).X2) - 10)
        frmmain.Lines(2).X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frmmain.Lines(2).X1))
        frmmain.Lines(2).Y2 = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.Lines(13).Y1))


        Dim Prg_curtop As Integer
        Dim ProgressLeft As Integer
        ' Prg_curtop keeps the bar's Left and ProgressLeft keeps its Top, both in twips, before
        ' the bar is centred in the frame.
        Prg_curtop = VB6.PixelsToTwipsX(frmmain.ProgressBar2.Left)
        ProgressLeft = VB6.PixelsToTwipsY(frmmain.ProgressBar2.Top)


        frmmain.ProgressBar2.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(frmmain.fraprogress.Width) - VB6.PixelsToTwipsX(frmmain.ProgressBar2.Width)) / 2)
        frmmain.ProgressBar2.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(frmmain.fraprogress.Height) - VB6.PixelsToTwipsY(frmmain.ProgressBar2.Height)) / 2)
        labeltext = frmmain.Label4.Text
        Dim swprgsta As Byte
        ' Marks that the layout has been changed, so the error handler knows it must restore it.
        swprgsta = 1
        frmmain.Label4.Text = "Comparing taxes u/s 115BAC and normal rates..."
        frmmain.Label2(2).Visible = False
        frmmain.ProgressBar2.Value = 0
        frmmain.ProgressBar2.Maximum = 100
        frmmain.ProgressBar2.Visible = True
        frmmain.fraprogress.Visible = True
        frmmain.fraprogress.Refresh()

        frmmain.fraprogress.BringToFront()

        ' Four steps of 20 take the bar to 80 before it is hidden.
        frmmain.ProgressBar2.Value = frmmain.ProgressBar2.Value + 20
        ' rowsel is set to the row before each processformula call, so the caller's selection and
        ' loading flag are saved here. tmp_sw_2024_25 tells the handler that the cell may still
        ' hold the alternate value.
        swloadstatic = swLoading
        rowsel_static = rowsel
        colsel_static = colsel
        swLoading = 1
        tmp_sw_2024_25 = 1
        ' First pass: the row is recomputed with the alternate value in the cell, with the call
        ' tagged as pass 1 in Processformula_calledproc.
        msfg.TextMatrix(row_no, colinsub) = str_col2_val
        rowsel = row_no
        Processformula_calledproc = "ShowReport_Insubtable1"
        modFunction.processformula(msfg, row_no, False, False, False, False, False, False, "", 0)
        frmmain.ProgressBar2.Value = frmmain.ProgressBar2.Value + 20
        ' Second pass: the original value goes back and the row is recomputed again, so the grid
        ' ends on results for the user's own value.
        msfg.TextMatrix(row_no, colinsub) = colvalueformu
        frmmain.ProgressBar2.Value = frmmain.ProgressBar2.Value + 20
        rowsel = row_no
        Processformula_calledproc = "ShowReport_Insubtable2"
        modFunction.processformula(msfg, row_no, False, False, False, False, False, False, "", 0)

        ' Clears the tag and restores selection and loading state before the layout, so later code
        ' sees the state as it was before the call.
        Processformula_calledproc = ""
        rowsel = rowsel_static
        colsel = colsel_static
        swLoading = swloadstatic
        tmp_sw_2024_25 = 0

        frmmain.ProgressBar2.Value = frmmain.ProgressBar2.Value + 20
        frmmain.fraprogress.Visible = False

        frmmain.fraprogress.Width = VB6.TwipsToPixelsX(Frm_prg_curtop)
        frmmain.fraprogress.Height = VB6.TwipsToPixelsY(frmprogresstop)
        frmmain.ProgressBar2.Value = 0
        frmmain.ProgressBar2.Left = VB6.TwipsToPixelsX(Prg_curtop)
        frmmain.ProgressBar2.Top = VB6.TwipsToPixelsY(ProgressLeft)
        frmmain.Label4.Text = labeltext
        frmmain.Label2(2).Visible = True

        frmmain.Lines(12).X2 = VB6.TwipsToPixelsX(Lin4X1)
        frmmain.Lines(13).X2 = VB6.TwipsToPixelsX(Lin4X2)
        frmmain.Lines(13).Y1 = VB6.TwipsToPixelsY(Lin1y1)
        frmmain.Lines(13).Y2 = VB6.TwipsToPixelsY(Lin1y2)
        frmmain.Lines(1).Y2 = VB6.TwipsToPixelsY(Lin6y2)
        frmmain.Lines(2).X1 = VB6.TwipsToPixelsX(Lin6x1)
        frmmain.Lines(2).X2 = VB6.TwipsToPixelsX(Lin6x2)
        frmmain.Lines(2).Y2 = VB6.TwipsToPixelsY(ldl3X2)

        Erase arr_str_col_val

        Exit Sub
Err_handler:
        ' Undoes only what was changed: the layout if swprgsta is set, and the original cell value
        ' plus saved state if the passes had begun. The error is then logged, not raised.
        frmmain.fraprogress.Visible = False
        Processformula_calledproc = ""
        If swprgsta = 1 Then
            frmmain.fraprogress.Width = VB6.TwipsToPixelsX(Frm_prg_curtop)
            frmmain.fraprogress.Height = VB6.TwipsToPixelsY(frmprogresstop)
            frmmain.ProgressBar2.Value = 0
            frmmain.ProgressBar2.Left = VB6.TwipsToPixelsX(Prg_curtop)
            frmmain.ProgressBar2.Top = VB6.TwipsToPixelsY(ProgressLeft)
            frmmain.Label4.Text = labeltext
            frmmain.Label2(2).Visible = True
            frmmain.Lines(12).X2 = VB6.TwipsToPixelsX(Lin4X1)
            frmmain.Lines(13).X2 = VB6.TwipsToPixelsX(Lin4X2)
            frmmain.Lines(13).Y1 = VB6.TwipsToPixelsY(Lin1y1)
            frmmain.Lines(13).Y2 = VB6.TwipsToPixelsY(Lin1y2)
            frmmain.Lines(1).Y2 = VB6.TwipsToPixelsY(Lin6y2)
            frmmain.Lines(2).X1 = VB6.TwipsToPixelsX(Lin6x1)
            frmmain.Lines(2).X2 = VB6.TwipsToPixelsX(Lin6x2)
            frmmain.Lines(2).Y2 = VB6.TwipsToPixelsY(ldl3X2)
        End If

        If tmp_sw_2024_25 = 1 Then
            msfg.TextMatrix(row_no, colinsub) = colvalueformu
            swLoading = swloadstatic
            rowsel = rowsel_static
            colsel = colsel_static

        End If

        msglog(Err.Description & Space(10) & "ShowReport_Insubtable", False, True)

    End Sub
    ''' <summary>
    ''' Returns FormName unchanged outside GST mode. In GST mode it appends "_" and the current GST
    ''' month number, so a month number of "03" turns "Sales" into "Sales_03". On error the result
    ''' is left unset and the error is logged.
    ''' </summary>
    Public Function get_FormName_ForWarningDeletion(ByVal FormName As String)
        Dim strtm As String
        On Error GoTo Err_handler
        If GST_Software = 0 Then

            get_FormName_ForWarningDeletion = FormName
            Exit Function
        End If
        strtm = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
        strtm = RetrunMonthNumber(strtm)

        get_FormName_ForWarningDeletion = FormName & "_" & strtm


        Exit Function
Err_handler:
        msglog(Err.Description & Space(10) & "get_FormName_ForWarningDeletion", False, True)

    End Function
    ''' <summary>
    ''' Recomputes each row of subtable grid frmmain.MSFGsw(Subid) in the block whose column 14
    ''' equals categorystr, with swLoading set to 1. msfg is used only to centre the progress frame
    ''' over it. A Subid of -1, the value CheckDepreciationPF_Reqd uses as its default, exits at
    ''' once.
    ''' </summary>
    Public Sub DepreciationPF_3cd_papereret(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal Subid As Integer, ByVal categorystr As String, ByVal Prg1 As System.Windows.Forms.ProgressBar)

        'Added For Showing Progress Bar 
        Dim row_noforprogress1 As Integer
        Dim subid1 As Integer
        Dim Frm_prg_curtop, frmprogresstop, frmprogressleft, Frm_prg_curleft As Integer
        Dim ProgressLeft, Prg_curtop As Integer
        Dim labeltext As String
        Dim row_first As Integer
        Dim swloadstatic1 As Byte
        Dim rowsel_static1 As Integer
        On Error GoTo Err_handler
        If Subid = -1 Then Exit Sub

        frmmain.fraprogress.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(msfg.Height) - VB6.PixelsToTwipsY(frmmain.fraprogress.Height)) / 2)
        frmmain.fraprogress.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(msfg.Width) - VB6.PixelsToTwipsX(frmmain.fraprogress.Width)) / 2)


        ' Prg_curtop keeps Prg1's Left and ProgressLeft its Top, both in twips. The label's Left
        ' is saved as well, because the label is moved 70 twips left of the centred bar.
        Prg_curtop = VB6.PixelsToTwipsX(Prg1.Left)
        ProgressLeft = VB6.PixelsToTwipsY(Prg1.Top)


        Prg1.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(frmmain.fraprogress.Width) - VB6.PixelsToTwipsX(Prg1.Width)) / 2)
        Prg1.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(frmmain.fraprogress.Height) - VB6.PixelsToTwipsY(Prg1.Height)) / 2)
        labeltext = frmmain.Label4.Text
        frmmain.Label4.Text = "Fetching data from IT computation window to 3CD. Please wait."
        Dim labeltext_left As Integer
        labeltext_left = VB6.PixelsToTwipsX(frmmain.Label4.Left)

        frmmain.Label4.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Prg1.Left) - 70)

        frmmain.Label2(2).Visible = False
        Prg1.Value = 0
        Prg1.Maximum = 100
        Prg1.Visible = True
        frmmain.fraprogress.Visible = True
        frmmain.fraprogress.Refresh()
        Prg1.Value = Prg1.Value + 1
        Dim rowsel_depre As Integer
        Dim swloadstatic As Byte
        rowsel_depre = rowsel
        swloadstatic = swLoading
        swLoading = 1
        Dim swdepresta As Byte
        ' Set once layout and state are changed, so the handler restores them only after this
        ' point. It is cleared before the normal exit.
        swdepresta = 1

        With frmmain.MSFGsw(Subid)


            ' The loop starts at the row searchforcategory returns and stops at the first row
            ' whose column 14 differs, so only one contiguous block is processed.
            row_first = searchforcategory(frmmain.MSFGsw(Subid), categorystr, 0, 0, "")

            For row_noforprogress1 = row_first To .Rows - 1
                If .TextMatrix(row_noforprogress1, 14) = categorystr Then


                    ' Rows whose column 20 contains the ±A±EMPTY±A± marker are skipped and do not
                    ' advance the bar.
                    If InStr(.TextMatrix(row_noforprogress1, 20), "±A±EMPTY±A±") = 0 Then
                        rowsel = row_noforprogress1
                        modFunction.processformula(frmmain.MSFGsw(Subid), row_noforprogress1, True, True, False, False, False, False, "", 0)

                        ' The bar wraps to 0 when it reaches its maximum of 100. With more than
                        ' 100 rows it cycles instead of being set past its maximum, which a
                        ' ProgressBar rejects.
                        If Prg1.Value >= Prg1.Maximum Then
                            Prg1.Value = 0
                        End If
                        Prg1.Value = Prg1.Value + 1
                    End If
                Else
                    Exit For
                End If
            Next
        End With
        rowsel = rowsel_depre
        swLoading = swloadstatic
        swdepresta = 0
        frmmain.fraprogress.Visible = False
        Prg1.Value = 0
        Prg1.Left = VB6.TwipsToPixelsX(Prg_curtop)
        Prg1.Top = VB6.TwipsToPixelsY(ProgressLeft)
        frmmain.Label4.Text = labeltext
        frmmain.Label4.Left = VB6.TwipsToPixelsX(labeltext_left)

        frmmain.Label2(2).Visible = True


        Exit Sub
Err_handler:
        ' Restores state and layout only if they were changed, then logs the error instead of
        ' raising it.
        If swdepresta = 1 Then
            swLoading = swloadstatic : rowsel = rowsel_depre
            frmmain.fraprogress.Visible = False
            Prg1.Value = 0
            Prg1.Left = VB6.TwipsToPixelsX(Prg_curtop)
            Prg1.Top = VB6.TwipsToPixelsY(ProgressLeft)
            frmmain.Label4.Text = labeltext
            frmmain.Label4.Left = VB6.TwipsToPixelsX(labeltext_left)
            frmmain.Label2(2).Visible = True
        End If


        msglog(Err.Description & Space(10) & "DepreciationPF_3cd_papereret", False, True)
    End Sub
    ''' <summary>
    ''' Returns True and fills Subid and categorystr only outside GST mode, from 2021 on, when the
    ''' global constant depreciationPFfor3CDreturn holds "category|name". Some row's column 17, of
    ''' the form "code+number", must also have a code equal to name after trimming and upper-casing.
    ''' Otherwise the result is False and the ByRef arguments keep their values.
    ''' </summary>
    Public Function CheckDepreciationPF_Reqd(ByVal msfg As AxwingridCAERPV1.Axwingrid, Optional ByRef Subid As Integer = -1, Optional ByRef categorystr As String = "") As Boolean

        Dim i As Integer
        Dim StrName_depre, StrName_depre_CODE As String
        Dim VarToCHeck As String
        Dim strtemp As String

        Dim cnt As Integer
        On Error GoTo Err_handler
        If GST_Software = 0 Then
            If ay_First_part < 2021 Then Exit Function

            VarToCHeck = "depreciationPFfor3CDreturn"

            strtemp = GetGlobalConstantValue(VarToCHeck, "")
            If InStr(1, strtemp, "|") = 0 Then Exit Function

            ' The name part is trimmed and upper-cased, while the category part is taken as it
            ' stands. For a constant of "Plant|DEP" and a column 17 of "dep+4", Subid becomes 4
            ' and categorystr becomes "Plant".
            StrName_depre = UCase(Trim(Mid(strtemp, InStr(1, strtemp, "|") + 1)))
            For i = 0 To msfg.Rows - 1
                If InStr(1, msfg.TextMatrix(i, 17), "+") <> 0 Then
                    StrName_depre_CODE = Mid(msfg.TextMatrix(i, 17), 1, InStr(1, msfg.TextMatrix(i, 17), "+") - 1)
                    If UCase(Trim(StrName_depre_CODE)) = StrName_depre Then

                        Subid = Val(Mid(msfg.TextMatrix(i, 17), InStr(1, msfg.TextMatrix(i, 17), "+") + 1))
                        categorystr = Mid(strtemp, 1, InStr(1, strtemp, "|") - 1)
                        ' The first matching row wins and also becomes rowselmain.
                        rowselmain = i
                        ' Unless colselmain is already 1, it becomes the number after the last
                        ' comma in column 11. For example, "2,7" gives 7, and text without a comma
                        ' is read whole by Val.
                        If colselmain <> 1 Then
                            colselmain = Val(Mid(msfg.TextMatrix(i, 11), InStrRev(msfg.TextMatrix(i, 11), ",") + 1))

                        End If
                        CheckDepreciationPF_Reqd = True

                        Exit Function
                    End If
                End If
            Next i
            Exit Function
        End If
        Exit Function
Err_handler:
        CheckDepreciationPF_Reqd = False
        msglog(Err.Description & Space(10) & "CheckDepreciationPF_Reqd", False, True)

    End Function
    ''' <summary>
    ''' Returns False before 2021. In 2021 it returns True for GSTANNUAL, or when the current GST
    ''' month number is "02" or "03". After 2021 it always returns True. Errors give False and are
    ''' logged.
    ''' </summary>
    Public Function Show_NewFAQ() As Boolean
        Dim tmpstrpartb As String
        Dim gstmonth As String
        On Error GoTo Err_handler
        If ay_First_part < 2021 Then Exit Function
        If ay_First_part = 2021 Then
            If special_sw_name = "GSTANNUAL" Then Show_NewFAQ = True : Exit Function

            gstmonth = UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))))
            gstmonth = RetrunMonthNumber(gstmonth)
            If gstmonth = "02" Or gstmonth = "03" Then Show_NewFAQ = True
            Exit Function
        Else
            Show_NewFAQ = True
        End If

        Exit Function
Err_handler:
        Show_NewFAQ = False
        msglog(Err.Description & Space(10) & "Show_NewFAQ", False, True)

    End Function
End Module
