' Code-behind for a form that holds a grid, msfg1, and an in-cell text box. Its delete handler
' finds the contiguous block of grid rows that shares the current row's code prefix. It checks
' whether any of those rows hold data and, for the "1.01" section only, decrements a counter row
' before removing the block. It then recomputes which row to select and re-runs formulas with
' redraw suspended. The Load handler sets a completion flag that the Activated handler consumes
' once to attach the form to its MDI parent.
Option Strict Off
Option Explicit On
Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form
	
    Public WithEvents txtinput As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Grid whose column 8 holds dotted codes, columns 11 and 12 hold comma lists of column
    ''' numbers, and column 14 marks heads with "*".
    ''' </summary>
    Public WithEvents msfg1 As AxwingridCAERPV1.Axwingrid

	Public Sub dl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dl.Click
		On Error GoTo dl_Click_Error
		
		Dim rn As Integer
		Dim headrw As Integer
		Dim sTemp As String
		Dim a1 As Integer
		Dim e1 As Boolean
		Dim headreplace As String
		Dim ev As Integer
		Dim i As Integer
        Dim k As Integer
        Dim ans As Integer
		Dim l2 As Integer
		Dim b2 As Integer
		Dim r As String
		Dim rw2 As Integer
		Dim lnf2 As Boolean
		
        ' The position of "*" in column 14 sets the prefix length: sTemp keeps the code up to two
        ' characters before it, and b2 two characters after it. For "*" at 3 and code "1.01.02",
        ' sTemp is "1." and the block prefix is "1.01.".
        headrw = msfg1.Row
		
        sTemp = Trim(Mid(Trim(msfg1.TextMatrix(msfg1.Row, 8)), 1, InStr(1, Trim(msfg1.TextMatrix(msfg1.Row, 14)), "*", CompareMethod.Binary) - 2))
		
		b2 = InStr(1, Trim(msfg1.TextMatrix(msfg1.Row, 14)), "*", CompareMethod.Binary) + 2
		
		headreplace = Trim(Mid(Trim(msfg1.TextMatrix(headrw, 8)), 1, b2))
		
		' rw2 is the first row sharing the prefix; if none matches it stays 0.
		For i = 0 To msfg1.Rows - 1
			If Trim(Mid(Trim(msfg1.TextMatrix(i, 8)), 1, b2)) = headreplace Then
				rw2 = i
				Exit For
			End If
		Next 
		
		' If every later row matches, the loop ends with i = Rows, so ev becomes the last row.
		For i = rw2 To msfg1.Rows - 1
			If Trim(Mid(Trim(msfg1.TextMatrix(i, 8)), 1, b2)) <> headreplace Then
				Exit For
			End If
		Next 
		
		ev = i - 1
		
		e1 = False
		
		' Each column number listed in column 12 is tested for a non-empty cell; for "3,5" cells 3
		' and 5 are read. The trailing comma added first lets the loop consume the last entry.
		For i = rw2 To ev
			
			r = Trim(msfg1.TextMatrix(i, 12))
			
			If r <> "" And r <> "-" Then
				r = r & ","
				Do While InStr(1, r, ",", CompareMethod.Binary) > 0
					a1 = Val(Trim(Mid(r, 1, InStr(1, r, ",", CompareMethod.Binary) - 1)))
					If a1 > 0 Then
						If Trim(msfg1.TextMatrix(i, a1)) <> "" Then
							e1 = True
							Exit For
						End If
					End If
					r = Mid(r, InStr(1, r, ",", CompareMethod.Binary) + 1)
				Loop 
			End If
		Next 
		
		' Column 11 is checked only if column 12 found nothing, and its entries must exceed 1.
		If e1 = False Then
			For i = rw2 To ev
				
				r = Trim(msfg1.TextMatrix(i, 11))
				
				If r <> "" And r <> "-" Then
					r = r & ","
					Do While InStr(1, r, ",", CompareMethod.Binary) > 0
						a1 = Val(Trim(Mid(r, 1, InStr(1, r, ",", CompareMethod.Binary) - 1)))
						If a1 > 1 Then
							If Trim(msfg1.TextMatrix(i, a1)) <> "" Then
								e1 = True
								Exit For
							End If
						End If
						r = Mid(r, InStr(1, r, ",", CompareMethod.Binary) + 1)
					Loop 
				End If
			Next 
		End If
		' Only the "1.01" section can be deleted; any other prefix, a missing counter row or a
		' zero column leaves the grid unchanged.
		If sTemp = "1.01" Then
			
			rn = 0
			rn = searchforindex(msfg1, "1.00.00.01.00.00", 0, 0, False, 0, "")
			If rn <> 0 Then
				k = Val(msfg1.TextMatrix(rn, 11))
				If k > 0 Then
                    ' A counter of "1" blocks deletion with message 116; otherwise an answer of 7
                    ' to message 115 cancels, and the counter drops by one.
                    If Trim(msfg1.TextMatrix(rn, k)) = "1" Then
                        MsgWelrezo("116", "", "", "")
                        Exit Sub
                    End If

                    If e1 = True Then
                        ans = MsgWelrezo("115", "source", "under the source", "")
                        If ans = 7 Then Exit Sub
                    End If

                    msfg1.TextMatrix(rn, k) = Val(Trim(msfg1.TextMatrix(rn, k))) - 1 & "  "
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Else
            Exit Sub
		End If
		
        ClearUndoGrid(msfg1.FindForm(), False, Nothing)

        ' The head's "*" position is saved before removal so it can be compared afterwards to
        ' decide on renumbering.
        rn = InStr(1, Trim(msfg1.TextMatrix(rw2, 14)), "*", CompareMethod.Binary)

        releasesub(msfg1, rw2, ev)

        removehead(msfg1, rw2, ev)

		txtinput.Visible = False
		
		r = sTemp
		
		ev = rw2
		
		' After removal, rw2 may point past the section; it steps back one row to stay inside it.
		If Trim(Mid(Trim(msfg1.TextMatrix(rw2, 8)), 1, Len(sTemp))) <> r Then
			rw2 = rw2 - 1
		End If
		
		' The loop walks upward to the section start, where a "*" head or a foreign prefix stops
		' it; if nothing stops it, i ends at -1 and the next step gives 0.
		For i = rw2 To 0 Step -1
			If Mid(Trim(msfg1.TextMatrix(i, 14)), 1, 1) = "*" Then
				Exit For
			ElseIf Trim(Mid(Trim(msfg1.TextMatrix(i, 8)), 1, Len(sTemp))) <> r Then 
				Exit For
			End If
		Next 
		
		i = i + 1
		
		' The first row past the section, or the first row whose column 11 contains a 2, 3, 4 or
		' 5, becomes the selection and the start for formula processing.
		For l2 = i To msfg1.Rows - 1
			
			If Trim(Mid(Trim(msfg1.TextMatrix(l2, 8)), 1, Len(sTemp))) <> r Then
				Exit For
			ElseIf InStr(1, msfg1.TextMatrix(l2, 11), "2", CompareMethod.Binary) > 0 Then 
				Exit For
			ElseIf InStr(1, msfg1.TextMatrix(l2, 11), "3", CompareMethod.Binary) > 0 Then 
				Exit For
			ElseIf InStr(1, msfg1.TextMatrix(l2, 11), "4", CompareMethod.Binary) > 0 Then 
				Exit For
			ElseIf InStr(1, msfg1.TextMatrix(l2, 11), "5", CompareMethod.Binary) > 0 Then 
				Exit For
			End If
		Next 
		
		rowsel = l2
		If rn = InStr(1, Trim(msfg1.TextMatrix(rw2, 14)), "*", CompareMethod.Binary) Then
			renumberthesources(msfg1, ev)
		End If
		
		lnf2 = msfg1.Redraw
		msfg1.Redraw = False
		
        processformula(msfg1, l2, False, False, False, False, False, False, "", 0)

        msfg1.Redraw = lnf2
		
        Exit Sub
dl_Click_Error: 
		MsgLog(Err.Description & Space(10) & "dl_Click", False, True)
		
    End Sub

    Private Sub cmdTooltip_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTooltip.Click
        On Error GoTo cmdTooltip_Click_Error

        Dim BKM As String
        Dim SWBKM As String
        Dim structStrInBkm As String

        ' Under setup option 2 the help button first requires the ST_HELP feature.
        If InstalledSetupOption = 2 Then
            If ChkFeatureAvailable(Me, "ST_HELP", True, False) = False Then Exit Sub
        End If
        ' A tag such as "Name|page" splits into the bookmark name and the "|page" suffix passed
        ' with it; a tag without "|" gets the default pages.
        If InStr(1, CStr(Me.cmdTooltip.Tag), "|") > 0 Then
            structStrInBkm = Mid(Me.cmdTooltip.Tag, InStr(1, Me.cmdTooltip.Tag, "|"))
            SWBKM = Mid(Me.cmdTooltip.Tag, 1, InStr(1, Me.cmdTooltip.Tag, structStrInBkm, CompareMethod.Text) - 1)
            BKM = "BKM" & SpecialCharsreplaceForSWHelp(SWBKM, "")
            CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", BKM & structStrInBkm, False, AppWinStyle.NormalFocus, -1, "")
        Else
            BKM = "BKM" & SpecialCharsreplaceForSWHelp(Me.cmdTooltip.Tag, "")
            CheckAndShell(curdir1 & "\ST Help\WinHelp.exe", BKM & "|SWR.htm|SWMain.htm", False, AppWinStyle.NormalFocus, -1, "")
        End If
        Exit Sub

cmdTooltip_Click_Error:
        MsgLog(Err.Description & Space(10) & "cmdTooltip_Click", False, True)
    End Sub

    Private Sub frmfbt_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        On Error GoTo frmfbt_Activated_Error
        If AvoidfrmActivated = 1 Then Exit Sub
        If frmfbt_loadcompleted = 0 Then Exit Sub

        ' Clearing the flag lets this body run only once after each load.
        frmfbt_loadcompleted = 0

        ' AvoidfbtActv is held True while the MDI parent is assigned and the form refreshed, then
        ' restored. A value that was already True is then cleared.
        Dim strbbt As Boolean = AvoidfbtActv
        AvoidfbtActv = True
        Me.MdiParent = MDIItax
        Me.Refresh()
        AvoidfbtActv = strbbt

        If AvoidfbtActv = True Then
            AvoidfbtActv = False
        Else
            Exit Sub
        End If

        Exit Sub
frmfbt_Activated_Error:
        MsgLog(Err.Description & Space(10) & "frmfbt_Activated", False, True)
    End Sub

    Public Sub frmfbt_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo frmfbt_Load_Error
        form_load_manual()
        Me.frmfbt_Resize(eventSender, eventArgs)
        ' Setting the flag after resizing lets the next activation run its one-time attachment.
        frmfbt_loadcompleted = 1
        Toolbar3.Height = 23
        Exit Sub
frmfbt_Load_Error:
        no_rwcl_chg = 0
        MsgLog(Err.Description & Space(10) & "frmfbt_Load", False, True)
    End Sub

End Class
