' Helpers for locating an Excel worksheet through a late-bound workbook object, turning a month
' number into its name, and showing or restyling the annual-return button on the main form's
' toolbar. Each routine traps errors with On Error GoTo. FindXLSheet's handler just exits, so it
' returns False; the other two log the error text and their own name through msglog.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic

Partial Module modFunction3

    ''' <summary>
    ''' The found sheet is passed back through the ByRef xlSH, and the Boolean says whether it was
    ''' found.
    ''' </summary>
    Function FindXLSheet(ByVal xlobj As Object, ByRef xlSH As Object, ByVal sheetname As String, Optional ByVal datarowcategory_or_subwindowname As String = "") As Boolean

        'find sheet with name 'sheetname'

        On Error GoTo ErrHandler
        Dim i As Integer

        ' With no category given, the sheet is looked up by sheetname, and a missing name raises
        ' an error that lands in the handler. With a category, sheetname is ignored and each sheet
        ' is checked in order, so the first match wins.
        If datarowcategory_or_subwindowname = "" Then
            xlSH = xlobj.Worksheets(sheetname)
            Return True
        End If

        For i = 1 To xlobj.Worksheets.count
            ' Compares the trimmed value of cell B1 (row 1, column 2) with the category.
            If Trim(xlobj.Worksheets(i).Cells(1, 2).value) = datarowcategory_or_subwindowname Then
                xlSH = xlobj.Worksheets(i)
                Return True
            End If
        Next

        ' Nothing has been assigned to the function name at this point, so this returns False.
        Return FindXLSheet

ErrHandler:
    End Function

    Function getmonthfromnumber(ByVal monthnumber As Integer, Optional ByVal fullname As Boolean = False) As String

        On Error GoTo ErrHandler
        ' A number outside 1 to 12, such as 0 or 13, falls through the Select and returns this
        ' empty string.
        getmonthfromnumber = ""

        Select Case monthnumber
            Case 1
                Return IIf(fullname = False, "Jan", "January")

            Case 2
                Return IIf(fullname = False, "Feb", "February")

            Case 3
                Return IIf(fullname = False, "Mar", "March")

            Case 4
                Return IIf(fullname = False, "Apr", "April")

            Case 5
                ' May is returned as is because its short and full names are the same.
                Return "May"

            Case 6
                Return IIf(fullname = False, "Jun", "June")

            Case 7
                Return IIf(fullname = False, "Jul", "July")

            Case 8
                Return IIf(fullname = False, "Aug", "August")

            Case 9
                Return IIf(fullname = False, "Sep", "September")

            Case 10
                Return IIf(fullname = False, "Oct", "October")

            Case 11
                Return IIf(fullname = False, "Nov", "November")

            Case 12
                Return IIf(fullname = False, "Dec", "December")

        End Select

        Exit Function

ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "getmonthfromnumber", False, True)

    End Function

    Sub toolbarvisible()
        On Error GoTo ErrHandler

        ' The button shows only when GST_Software is 1 and neither hiding condition holds.
        If GST_Software = 1 Then
            ' The label comparison ignores case and surrounding spaces.
            If (FormIn_FormsTextbox("CMP-08", False, "") = True And ay_First_part > Val(GetGlobalConstantValue("GSTR4Annual_HIGHEST_ENABLED_FY", ""))) Or UCase(Trim(frmmain.Label1(28).Text)) = "TAX DEDUCTOR" Then
                frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "ANNUALRETURN")).Visible = False

            Else
                ' The caption is computed from a formula against grid msfg1 and picks the icon and
                ' shortcut tooltip. Any other caption leaves the previous image and tooltip but
                ' still shows the button.
                If get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9/9C" Then
                    ' For example, with a configured limit of 2022, a first year of 2021 gets the
                    ' GSTR-9_9C icon and 2023 gets GSTR-9C.
                    If ay_First_part <= Val(GetGlobalConstantValue("GSTR9C_HIGHEST_ENABLED_FY", "")) Then
                        frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "ANNUALRETURN")).Image = ImageFromFile(curdir1 & "\Icons\GSTR-9_9C.ico")
                    Else
                        frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "ANNUALRETURN")).Image = ImageFromFile(curdir1 & "\Icons\GSTR-9C.ico")
                    End If
                    frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "ANNUALRETURN")).ToolTipText = "[Alt+9]"
                ElseIf get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9A" Then
                    frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "ANNUALRETURN")).Image = ImageFromFile(curdir1 & "\Icons\GSTR-9A.ico")
                    frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "ANNUALRETURN")).ToolTipText = "[Alt+9]"
                ElseIf get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-4" Then
                    frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "ANNUALRETURN")).Image = ImageFromFile(curdir1 & "\Icons\GSTR-4.ico")
                    frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "ANNUALRETURN")).ToolTipText = "[Alt+4]"
                End If

                frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "ANNUALRETURN")).Visible = True
            End If
        Else
            frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "ANNUALRETURN")).Visible = False
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "toolbarvisible", False, True)
    End Sub

End Module
