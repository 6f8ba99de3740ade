' Shows the filter values saved in a file next to the current option settings on this form,
' marking which options differ. It reads a packed string from cell (1,22) of frmmain.msfg1 into a
' scratch grid, then matches each entry by name against MsfgOptionsGrid. It hides every option
' row, then reshows only the matched rows whose saved value differs from the displayed one,
' followed by the parent group rows found above them. A new last column holds the saved values,
' and askuser is set to 1 when any main option needs the user's choice.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmSettings
    Inherits System.Windows.Forms.Form

#Region "Default Options"

    Public Function FilterChangedDefault( _
                                ByVal windowname As String, _
                                ByRef askuser As Byte) As Boolean
        On Error GoTo errHandle
        Dim show_minor_c As Boolean

        ' With no saved filter string the grid is left untouched and the function returns False.
        If Trim$(frmmain.msfg1.get_TextMatrix(1, 22)) = "" Then
            Exit Function
        Else
            ' For this year value, minor "C" rows are compared only when cell (5,19) of the main
            ' grid holds data; for any other year they always are.
            If assyear = "2024-2025" Or assyear = "2024-2025" Then
                If Trim$(frmmain.msfg1.get_TextMatrix(5, 19)) <> "" Then 'see6 is available
                    show_minor_c = True
                End If
            Else
                show_minor_c = True
            End If
        End If

        'Control texts need changing depending on selected variable name
        Dim i As Integer
        Dim rowdefault As Integer
        Dim row_al As Integer, user_d As String, temp_data As Integer
        Dim saveddefault As Integer
        Dim windowname_string As String
        Dim MsfgOptionsName As Integer, colDeduction As Integer, colMinor As Integer, colMaj As Integer
        Dim colSaved_Personal As Integer, colFld_Disp As Integer, colGroupHead As Integer, colDesc As Integer
        Dim colWindow As Integer, colSaved_Prop As Integer, colSaved_Corp As Integer

        rowdefault = 2
        MsfgOptionsName = 15
        colDeduction = 10
        colMinor = 20
        colMaj = 8
        colSaved_Personal = 4
        colFld_Disp = 3
        colGroupHead = 14
        colDesc = 1
        colWindow = 9
        colSaved_Prop = 22
        colSaved_Corp = 2

        Dim filterstrarr As New winhidegrid
        Dim temp As String
        filterstrarr.Cols = 0
        filterstrarr.Rows = 0

        ' Splits the saved string into rows and columns using the separators given; as read below,
        ' column 0 holds the option name, column 1 a marker and column 2 the saved value.
        StringToGrid(filterstrarr, frmmain.msfg1.get_TextMatrix(1, 22), ">", "#", "/", True)


        ' Guarantees that column index 2 exists, so reading the saved value cannot fail on short
        ' entries.
        If filterstrarr.Cols < 3 Then filterstrarr.Cols = 3

        With MsfgOptionsGrid
            ' Rows 0 to 2 are headers; every option row is cleared of pictures and hidden with
            ' height 0, so only rows reshown later stay visible.
            For i = 3 To .Rows - 1
                .Row = i
                .Col = colFld_Disp

                .CellPicture = ""
                .Col = colSaved_Personal
                .CellPicture = ""
                .Col = colSaved_Corp
                .CellPicture = ""
                .Col = colSaved_Prop
                .CellPicture = ""
                .set_RowHeight(i, 0)
            Next i

            ' The added last column receives the saved values; saveddefault keeps its index.
            .Cols = .Cols + 1

            saveddefault = .Cols - 1

            ' Widens the grid and the form by 1/50 of their width, e.g. 1000 twips becomes 1020,
            ' to make room for the new column.
            .Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(.Width) + VB6.PixelsToTwipsX(.Width) / 50)
            Me.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) + VB6.PixelsToTwipsX(Me.Width) / 50)

            .set_ColWidth(saveddefault, VB6.PixelsToTwipsX(.Width) / 4)
            .set_ColWidth(colSaved_Personal, 0) 'This is done on purpose
            .set_ColWidth(colFld_Disp, VB6.PixelsToTwipsX(.Width) / 4)

            .set_TextMatrix(rowdefault, saveddefault, "Saved in the file")

            'Retreive changed data and define screen default is filter setting
            For i = 0 To filterstrarr.Rows - 1
                temp = UCase$(Trim$(filterstrarr.get_TextMatrix(i, 0)))
                ' Looks the name up in column 15 of the options grid; -1 means no row matches and
                ' the entry is skipped.
                row_al = getrownum(temp, MsfgOptionsName, MsfgOptionsGrid, 1)
                If row_al <> -1 Then


                    ' Only rows flagged "Y" whose window column contains windowname, compared
                    ' without case, are considered.
                    If (UCase$(Trim$(.get_TextMatrix(row_al, colDeduction))) = "Y") And InStr(1, .get_TextMatrix(row_al, colWindow), windowname, CompareMethod.Text) > 0 Then 'Show only remaining rows
                        'as seen in creation of default form!!! not in minor
                        If Trim$(filterstrarr.get_TextMatrix(i, 1)) = "" Then
                            ' An entry with an empty marker applies to "M" rows. Rows whose major
                            ' code is "P", "F" or any other non-blank value are skipped.
                            If UCase(Trim$(.get_TextMatrix(row_al, colMinor))) = "M" Then
                                If UCase(Trim$(.get_TextMatrix(row_al, colMaj))) = "P" Then
                                Else
                                    If UCase(Trim$(.get_TextMatrix(row_al, colMaj))) = "F" Then
                                    Else
                                        If Trim$(.get_TextMatrix(row_al, colMaj)) = "" Then
                                            ' A differing value is written to the new column and
                                            ' the row is shown with PlaceCombo. askuser = 1 tells
                                            ' the caller that a choice is needed.
                                            If UCase$(Trim$(.get_TextMatrix(row_al, colFld_Disp))) <> UCase$(Trim$(filterstrarr.get_TextMatrix(i, 2))) Then
                                                .set_TextMatrix(row_al, saveddefault, filterstrarr.get_TextMatrix(i, 2))
                                                .set_RowHeight(row_al, "340")
                                                PlaceCombo(row_al)
                                                askuser = 1
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' Entries with a marker apply to "O" rows, and to "C" rows when
                                ' allowed. Their differing values go into the zero-width Personal
                                ' column, and askuser is not changed.
                                If UCase(Trim$(.get_TextMatrix(row_al, colMinor))) = "O" Or _
                                    (UCase(Trim$(.get_TextMatrix(row_al, colMinor))) = "C" And show_minor_c) Then
                                    If Trim$(.get_TextMatrix(row_al, colMaj)) = "" Then 'for othes updation
                                        If UCase$(Trim$(.get_TextMatrix(row_al, colFld_Disp))) <> _
                                            UCase$(Trim$(filterstrarr.get_TextMatrix(i, 2))) Then
                                            .set_TextMatrix(row_al, colSaved_Personal, filterstrarr.get_TextMatrix(i, 2))
                                            .set_RowHeight(row_al, "340")

                                        End If
                                    End If
                                Else
                                End If 'end of other
                            End If
                        End If
                    Else

                    End If
                End If

            Next
        End With
        filterstrarr = Nothing

        ' Walks upward over visible rows to reveal each one's group header. For "1.2.3" the prefix
        ' is "1.2.", which matches the nearest row above headed "1.2". A head with no dot gives an
        ' empty prefix and matches nothing.
        For i = MsfgOptionsGrid.Rows - 1 To rowdefault + 1 Step -1
            'IF row_al IS FOUND ONLY THEN BELOW
            If MsfgOptionsGrid.get_RowHeight(i) > 0 Then 'Show only remaining rows

                windowname_string = MsfgOptionsGrid.get_TextMatrix(i, colGroupHead)

                If Trim$(windowname_string) <> "" Then
                    user_d = Mid(windowname_string, 1, InStrRev(windowname_string, "."))

                    For temp_data = i - 1 To rowdefault + 1 Step -1
                        If user_d = Trim$(MsfgOptionsGrid.get_TextMatrix(temp_data, colGroupHead)) & "." Then
                            MsfgOptionsGrid.set_RowHeight(temp_data, "340")
                            ' Moves the outer loop to the matched header, so Next continues from
                            ' the row just above it.
                            i = temp_data
                            Exit For
                        End If
                    Next

                End If
            End If
        Next
        ' Makes the "Saved in the file" header cell bold.
        MsfgOptionsGrid.Col = saveddefault
        MsfgOptionsGrid.ColSel = saveddefault
        MsfgOptionsGrid.Row = rowdefault
        MsfgOptionsGrid.RowSel = rowdefault
        MsfgOptionsGrid.CellFontBold = True

        ' Selects the new column over every row, so the back color and alignment apply to that
        ' whole column.
        MsfgOptionsGrid.Row = 0
        MsfgOptionsGrid.RowSel = MsfgOptionsGrid.Rows - 1
        MsfgOptionsGrid.CellBackColor = ColorTranslator.FromOle(&H8000000F)
        MsfgOptionsGrid.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter

        ' Hides the second button panel and centres the first one across the form.
        PicUserBtns(1).Visible = False
        PicUserBtns(0).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) / 2 - VB6.PixelsToTwipsX(PicUserBtns(0).Width) / 2)

        Exit Function
errHandle:
        ' Any runtime error is logged with the function's name, and the function returns False.
        msglog(Err.Description & Space(10) & "FilterChangedDefault", False, True)
    End Function

#End Region

End Class
