' Two private frmTB routines that rework grid contents and layout. PL_check, when given a section
' start, truncates the MsfgPL grid from that row and resets the caller's start and end markers. It
' then applies at most one "ChangeDesc" argument value to a DR or CR description cell.
' set_col_width sizes each column of a grid from directives in one control row and collapses every
' row but one. Both log errors through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Imports ADODB
Imports Microsoft.Win32

Partial Friend Class frmTB
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On an error the function logs and returns whatever result was assigned so far, or False if
    ''' none was assigned.
    ''' </summary>
    Private Function PL_check(ByRef strt_sec As Integer, ByRef end_sec As Integer, ByRef sec_name As String, ByVal dsg_sectioncol As Integer, ByVal dsg_descol As Integer, ByVal PL_row As Integer, ByVal dsg_Argcol As Integer, ByVal dsg_targetnamecol As Integer, ByVal heading_row As Integer, ByRef IsVertical As Boolean) As Boolean
        '*-To check the Argument name of P&L column,if it is present then it will put the Argument value again 
        On Error GoTo chk_error
        Dim col_num As Integer
        Dim target_col As Integer
        Dim PL_description As String
        Dim dsg_row As Integer
        Dim arg_name As String
        Dim arg_val As String
        Dim flag_rr As Boolean

        Dim counter As Integer
        Dim maxcounter As Integer

        Dim end_counter As Integer
        Dim maxend_counter As Integer

        Dim temp_sec_name As String
        Dim PL_sec_end_row As Integer

        If strt_sec <> 0 Then
            '*-Checking section start
            For counter = PL_row To 1 Step -1
                If InStr(1, UCase(MsfgPL.TextMatrix(counter, dsg_sectioncol)), "TOTAL") <> 0 Then
                    ' The section name is the text before "TOTAL", trimmed. For example, "EXPENSES
                    ' TOTAL" gives "EXPENSES".
                    temp_sec_name = Trim(Mid(UCase(MsfgPL.TextMatrix(counter, dsg_sectioncol)), 1, InStr(1, UCase(MsfgPL.TextMatrix(counter, dsg_sectioncol)), "TOTAL") - 1))
                Else
                    temp_sec_name = UCase(MsfgPL.TextMatrix(counter, dsg_sectioncol))
                End If
                ' The scan stops at the first row whose section differs. PL_sec_end_row therefore
                ' ends as the topmost row of the unbroken block of sec_name rows ending at PL_row.
                ' It stays 0 if PL_row itself does not match.
                If UCase(sec_name) = UCase(temp_sec_name) Then
                    PL_sec_end_row = counter
                Else
                    Exit For
                End If
            Next counter
            '*-Deleting the PL and starting for computation of other sections 
            For counter = (MsfgPL.Rows - 1) To strt_sec Step -1
                MsfgPL.RemoveItem(counter)
            Next counter
            PL_check = True

            ' These are ByRef, so the caller's section markers restart for the next section.
            strt_sec = 0
            end_sec = 0
            '*- Finding the description formula and overwrite is again 
            flag_rr = False
            '*-Checking Description in previous column

            If IsVertical Then
                ' In vertical layout, the search covers only the block just above the section
                ' whose rows share the section value of the row immediately above it. Otherwise it
                ' runs up to row 1.
                maxend_counter = PL_sec_end_row - 1
                For end_counter = (PL_sec_end_row - 2) To 1 Step -1
                    If UCase(Trim(MsfgPL.TextMatrix(PL_sec_end_row - 1, dsg_sectioncol))) = UCase(Trim(MsfgPL.TextMatrix(end_counter, dsg_sectioncol))) Then
                        maxend_counter = end_counter
                    Else
                        Exit For
                    End If
                Next end_counter
            Else
                maxend_counter = 1
            End If

            For counter = (PL_sec_end_row - 1) To maxend_counter Step -1
                ' flag_rr limits each call to one replacement; the function exits on the iteration
                ' after a match.
                If flag_rr = True Then
                    '*- exit If update specific row Is over
                    Exit Function
                End If

                arg_val = ModProcessFormula.getArgColVal("ChangeDesc", Trim(MsfgPL.TextMatrix(counter, dsg_Argcol)))
                If arg_val <> "" Then
                    PL_description = Trim(MsfgPL.TextMatrix(counter, dsg_descol))
                    If UCase(Trim(MsfgPL.TextMatrix(counter, dsg_targetnamecol))) = "DR" Then
                        target_col = PLDespCol1
                    ElseIf UCase(Trim(MsfgPL.TextMatrix(counter, dsg_targetnamecol))) = "CR" Then
                        target_col = PLDespCol2
                    End If

                    ' The search runs bottom-up, so the lowest matching description row below the
                    ' heading receives the value.
                    For dsg_row = (MsfgPL.Rows - 1) To heading_row + 1 Step -1
                        If UCase(Trim(MsfgPL.TextMatrix(dsg_row, target_col))) = UCase(PL_description) Then
                            MsfgPL.TextMatrix(dsg_row, target_col) = arg_val
                            flag_rr = True
                            Exit For
                        End If
                    Next dsg_row
                End If
            Next counter
        Else
            PL_check = True
        End If
        Exit Function
chk_error:
        Call msglog(Err.Description & Space(10) & "PL_check", False, True)
    End Function

    Private Sub set_col_width(ByRef MsfgCurr As AxwingridCAERPV1.Axwingrid, ByRef row_num As Integer, ByRef colhideRow As Integer)
        On Error GoTo LabelErr
        Dim colindex As Integer
        Dim linestr As String


        Dim colcount As Integer
        For colcount = 0 To MsfgCurr.Cols - 1
            linestr = UCase(Trim(MsfgCurr.TextMatrix(colhideRow, colcount)))
            ' An empty cell, "0" or any text that Val reads as 0 and that has no "=" all hide the
            ' column.
            If linestr = "HIDE" Or (Val(linestr) = 0 And InStr(1, linestr, "=") = 0) Then
                MsfgCurr.ColWidth(colcount) = 0
            ElseIf InStr(1, linestr, "=") > 0 Then
                ' A cell such as "W=1500" sets the width directly to 1500.
                MsfgCurr.ColWidth(colcount) = Val(Mid(linestr, InStr(1, linestr, "=") + 1))

            ElseIf linestr <> "" Then
                ' A plain number divides the grid width, converted to twips. For example, "4"
                ' gives a quarter of the grid width.
                MsfgCurr.ColWidth(colcount) = VB6.PixelsToTwipsX(MsfgCurr.Width) / Val(linestr)

            End If
        Next colcount

        Dim rcount As Integer
        ' Every row is collapsed first, so only row_num stays visible, at the height held in
        ' rowheight.
        For rcount = 0 To MsfgCurr.Rows - 1
            MsfgCurr.RowHeight(rcount) = 0
        Next rcount

        'set the row height for Current grid
        MsfgCurr.RowHeight(row_num) = rowheight
        Exit Sub
LabelErr:
        Call msglog(Err.Description & Space(10) & "set_col_width", False, True)
    End Sub

End Class
