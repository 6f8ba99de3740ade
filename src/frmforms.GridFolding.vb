' Collapses and expands a section of one of the form's stacked grids. FoldGrid keeps rows up to
' the first row taller than 15, zeroes the height of the rows below it after UnsetPics clears
' their pictures and controls, shrinks the grid, moves every later grid up by the removed height,
' and lowers the scroll range. UnFoldGrid restores the row heights through ShowUndiddenRows. Each
' routine logs its errors with its own name and does not raise them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.PowerPacks
Partial Friend Class frmforms
	Inherits System.Windows.Forms.Form

	Private Sub FoldGrid(ByRef indx As Integer)
		On Error GoTo ErrHandler
		Dim i As Integer
		Dim r As Integer
		Dim h As Double

        ' The search stops at the first row taller than 15. If no row is found, r stays 0, so
        ' every row from 1 to Rows-2 is folded.
        i = 1
        While i <= MSFGform1(indx).Rows - 2
            If MSFGform1(indx).get_RowHeight(i) > 15 Then
                r = i
                Exit While
            End If
            i = i + 1
        End While

        MSFGform1(indx).Redraw = False
        ' The last row (Rows-1) is never folded. h sums the heights that are removed.
        For i = r + 1 To MSFGform1(indx).Rows - 2
            h = h + (MSFGform1(indx).get_RowHeight(i))
            UnsetPics(i, MSFGform1(indx))
            MSFGform1(indx).set_RowHeight(i, 0)
        Next i
        ' Height is in pixels and h is used as twips, so the height is converted to twips,
        ' reduced, and converted back.
        MSFGform1(indx).Height = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MSFGform1(indx).Height) - h))
        For i = indx + 1 To MSFGform1.Count() - 1
            MSFGform1(i).Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(MSFGform1(i).Top) - h))
        Next i
        picFoldUnfold(indx).Image = ImageFromFile(curdir1 & "\icons\Plus.bmp")

        ' The net effect is Maximum minus i. For example, h = 3000 and rowheight = 250 give i = 4,
        ' so a Maximum of 100 becomes 96. This is applied only when i is below Maximum -
        ' LargeChange + 1.
        i = CShort(h / rowheight / 3)
        If i < VScroll1.Maximum - VScroll1.LargeChange + 1 Then
            VScroll1.Maximum = VScroll1.Maximum - VScroll1.LargeChange + 1 - i + VScroll1.LargeChange - 1
        End If
        MSFGform1(indx).Redraw = True
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "FoldGrid", False, True)
    End Sub
	
	Private Sub UnsetPics(ByRef rw As Integer, ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler
        With msfg1
            If InStr(1, UCase(.get_TextMatrix(rw, 10)), "C") > 0 Then
                ' Setting Row, and Col where used, selects the cell that the next control or
                ' picture call acts on.
                .Row = rw
                RemControl_Cols(msfg1, "C", rw)
            End If
            If InStr(1, UCase(.get_TextMatrix(rw, 27)), "$%TLY$%") > 0 Then
                .Row = rw
                RemControl_Cols(msfg1, "$%TLY$%", rw)
            End If
            Dim wg As String
            wg = Trim(.get_TextMatrix(rw, 17))
            If Not (wg = "" Or wg = "-") Then
                .Row = rw
                .Col = 1
                .CellPicture = ""
            End If
            set_unset_notifyicon_forcell(msfg1, rw, False, "NI", "")
            set_unset_notifyicon_forcell(msfg1, rw, False, "WI", "")

            SetUnsetHelpPic(msfg1, rw, True, "")
            If InStr(1, Trim(.get_TextMatrix(rw, 27)), "$%LW$%", CompareMethod.Text) > 0 Then
                .Row = rw
                .Col = 1
                .CellPicture = ""
            End If
            If InStr(1, Trim(remove_imported_sw_identity(.get_TextMatrix(rw, 20))), "±E±") > 0 Then
                .Row = rw
                .Col = 1
                .CellPicture = ""
            End If
        End With
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "UnsetPics", False, True)
    End Sub

	Private Sub UnFoldGrid(ByRef indx As Integer)
		On Error GoTo ErrHandler

        ' The whole range is passed, but ShowUndiddenRows stops at the first shown row with + in
        ' column 0, so only the current section reopens.
        ShowUndiddenRows(MSFGform1(indx), 1, MSFGform1(indx).Rows - 2)
        showrowswhilefromulaprocess(MSFGform1(indx), 1, MSFGform1(indx).Rows - 2, False, False, False)
        picFoldUnfold(indx).Image = ImageFromFile(curdir1 & "\icons\Minus.bmp")
        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(10) & "UnFoldGrid", False, True)
    End Sub

    Private Sub ShowUndiddenRows(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal hstart As Integer, ByVal hend As Integer)
        On Error GoTo ErrHandler
        Dim i As Integer

        ' Row 2 is restored on its own only when the range starts at or after it. With hstart = 1,
        ' the loop handles row 2.
        If hstart >= 2 Then
            If InStr(1, UCase(msfg1.get_TextMatrix(2, 22)), "HIDE") = 0 Then
                msfg1.set_RowHeight(2, rowheight)
                setPics(2, msfg1)
            End If
        End If
        For i = hstart To hend
            ' Rows marked HIDE in column 22 keep their height and are not checked for the +
            ' marker.
            If InStr(1, UCase(msfg1.get_TextMatrix(i, 22)), "HIDE") = 0 Then
                ' A "+" in column 0 marks the next section, so the reveal stops at that row.
                If InStr(1, msfg1.get_TextMatrix(i, 0), "+") > 0 Then Exit Sub
                msfg1.set_RowHeight(i, rowheight)
                setPics(i, msfg1)
            End If
        Next i
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ShowUndiddenRows", False, True)
    End Sub
End Class
