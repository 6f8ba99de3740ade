' Gathers form helpers: a check on whether a grid tooltip may show at a mouse position, a builder
' for a per-user temporary file path under local app data, a dispatcher that forwards a textbox
' Leave to the form named by a string, a loader that fills two XML converter lookups from a
' password-protected Jet database, and a grid column setup before frmfbt loads. The loader opens
' the connection, runs one query and hands the reader to Oledbtodictionaryloop, which fills
' XMLCodeDictnry and XMLListDictnry. If that fails, it falls back to AddXMLConverterCodeToDictnry.
' Most routines log errors through msglog instead of raising them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Module modFunction3
	
	Public Function CanshowTooltip(ByVal mouseposX As Integer, ByVal mouseposY As Integer, ByVal msfg As Object, ByVal ParentCntrl As Object) As Boolean
		On Error GoTo ErrHandler
		Dim RcvPnb_Row, RcvPnb_Col As Integer
		Dim PixelX, PixelY, PnbX, PnbY As Integer
		PixelX = 0
		PnbY = 0
		Dim msgstring As String
		msgstring = CStr(Val(mouseposX))
		Dim msgstring2 As String
		msgstring2 = CStr(Val(mouseposY))
		CanshowTooltip = False
        ' Any row other than the first and last returns True at once; only those two rows go
        ' through the position check below.
        If msfg.mouserow = 0 Or msfg.mouserow = msfg.rows - 1 Then
            ' The mouse must fall inside the grid's rectangle, offset by the parent control's
            ' position, before cell extents are measured.
            If ((msgstring > ParentCntrl.Left + msfg.Left) AndAlso (msgstring < ParentCntrl.Left + msfg.Left + msfg.Width)) And ((msgstring2 > ParentCntrl.Top + msfg.Top) AndAlso (msgstring2 < ParentCntrl.Top + msfg.Top + msfg.Height)) Then
                ' Summing every column width gives the occupied grid width in twips; for example,
                ' three columns of 1000 twips give 3000, which Conv_TwipsToPixelsX turns into
                ' pixels for the comparison.
                For RcvPnb_Col = 0 To msfg.Cols - 1
                    PixelX = PixelX + msfg.get_ColWidth(RcvPnb_Col)
                Next RcvPnb_Col
                For RcvPnb_Row = 0 To msfg.Rows - 1
                    PnbY = PnbY + msfg.get_RowHeight(RcvPnb_Row)
                Next RcvPnb_Row
                ' The vertical limit gets an extra 20 pixels beyond the summed row heights, so
                ' positions just below the last row still count.
                If (msgstring < ParentCntrl.Left + msfg.Left + Conv_TwipsToPixelsX(PixelX)) And (msgstring2 < ParentCntrl.Top + msfg.Top + Conv_TwipsToPixelsY(PnbY) + 20) Then
                    CanshowTooltip = True
                End If
            End If
        Else
            Return True
        End If
		Exit Function
ErrHandler: 
		CanshowTooltip = False
		' Any runtime error yields False, so the tooltip is suppressed.
		msglog(Err.Description & Space(TokenStatistics) & "CanshowTooltip", False, True)
	End Function
	
	Public Function createfolderIn_appdataForSave() As String
		On Error GoTo ErrHandler
		Dim tmppath As String
		createfolderIn_appdataForSave = ""
		Dim objfsoFolderBrowser As New Scripting.FileSystemObject
		Dim ROOT As String
		Dim ischeckroot As Boolean
		tmppath = ""
		ROOT = ""
		' The user app data path is cut back to its AppData root, so "...\AppData\Roaming" becomes
		' "...\AppData" and then "...\AppData\Local".
		tmppath = Trim(fGetSpecialFolder(CSIDL_USERAPPDATA, frmmain))
		If InStrRev(tmppath, "\AppData\", , CompareMethod.Text) > 0 Then
			tmppath = Mid(tmppath, 1, InStrRev(tmppath, "\AppData", , CompareMethod.Text) + Len("\AppData") - 1)
		ElseIf InStrRev(tmppath, "\Application Data\", , CompareMethod.Text) > 0 Then 
			tmppath = Mid(tmppath, 1, InStrRev(tmppath, "\Application Data", , CompareMethod.Text) + Len("\Application Data") - 1)
		End If
		
		tmppath = tmppath & "\Local"
		ischeckroot = False
		' If that Local folder is missing, the folder that fGetSpecialFolder returns for id 40 is
		' used instead, but only if it exists.
		If Not objfsoFolderBrowser.FolderExists(tmppath) Then
			tmppath = Trim(fGetSpecialFolder(40, frmmain))
			If objfsoFolderBrowser.FolderExists(tmppath) Then
				ischeckroot = True
			End If
		Else
			ischeckroot = True
		End If
		
		' The result stays "" when no root folder is found.
		If ischeckroot = True Then
			If objfsoFolderBrowser.FolderExists(tmppath) Then
				' The two fixed subfolders are created one level at a time, because CreateFolder
				' makes only the last level of a path.
				tmppath = tmppath & "\TelvaNix"
				If Not objfsoFolderBrowser.FolderExists(tmppath) Then
					objfsoFolderBrowser.CreateFolder(tmppath)
				End If
				tmppath = tmppath & "\TempTaxfiles"
				If Not objfsoFolderBrowser.FolderExists(tmppath) Then
					objfsoFolderBrowser.CreateFolder(tmppath)
				End If
				' Only the parent folders exist on disk; the returned name ends in "\_" plus a
				' generated key and is not created here.
				createfolderIn_appdataForSave = tmppath & "\_" & key_gen("")
			End If
		End If
		
		objfsoFolderBrowser = Nothing
        Exit Function
ErrHandler: 
        objfsoFolderBrowser = Nothing
        msglog(Err.Description & Space(TokenStatistics) & "createfolderIn_appdataForSave", False, True)
    End Function

    ''' <summary>
    ''' Routes by exact form name; a name that matches no branch does nothing. Only FRMSAL1 receives
    ''' listitemshown and avoidlstkeyprs.
    ''' </summary>
    Public Sub txtinput_leaveEvents(ByVal frmname As String, ByVal txtinput As TextBox, Optional ByRef listitemshown As Boolean = False, Optional ByVal avoidlstkeyprs As Boolean = False)
        On Error GoTo ErrHandler

        If frmname = "FRMMAIN" Then
            frmmain.txtinput_Leave(txtinput, New System.EventArgs)
        ElseIf frmname = "FRMFORMS" Then
            frmforms.txtinput_Leave(txtinput, New System.EventArgs)
        ElseIf frmname = "FRMFBT" Then
            frmfbt.txtinput_Leave(txtinput, New System.EventArgs)
        ElseIf frmname = "FRMSAL1" Then
            frmSal1.txtinput_Leave(txtinput, New System.EventArgs, listitemshown, avoidlstkeyprs)

        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "txtinput_leaveEvents", False, True)


    End Sub

	Public Sub AddXMLConverterCodeToDictnryOledb(Optional ByVal ConOtherPath As String = "")
		
        On Error GoTo ErrHandler
        Dim res As Boolean
		' GST_Software 0 needs ay_First_part of at least 2023, and GST_Software 1 needs at least
		' 2022; for example, 2022 with GST_Software 0 exits here. Other GST_Software values never
		' exit here.
		If (ay_First_part < 2023) And (GST_Software = 0) Then Exit Sub
		
		If (ay_First_part < 2022) AndAlso (GST_Software = 1) Then Exit Sub
		
		Dim rs_retrieve As Data.OleDb.OleDbDataReader
		Dim ConOtherAY2 As New OleDb.OleDbConnection

        ConOtherAY2 = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & ConOtherPath & ";Jet oledb:database password =" & db_password & ";")

		ConOtherAY2.Open()
		
		' Both dictionaries are replaced before reading, so entries from an earlier load are
		' discarded even if this load fails.
		XMLCodeDictnry = New Dictionary(Of String, String)
		XMLListDictnry = New Dictionary(Of String, String)
        rs_retrieve = New OleDb.OleDbCommand("Select [code],[Description],[List_items],[Month] from XML_converter", ConOtherAY2).ExecuteReader()
        res = Oledbtodictionaryloop(rs_retrieve, ConOtherAY2)
        rs_retrieve.Close()
        rs_retrieve = Nothing
        ' Only a True result exits here. A False result falls through into ErrHandler, which logs,
        ' closes the connection and rebuilds through AddXMLConverterCodeToDictnry.
        If res Then
            ConOtherAY2.Close()
            ConOtherAY2 = Nothing
            Exit Sub
        End If
ErrHandler:
        SpecialErrorMsgLog(Err.Description, "AddXMLConverterCodeToDictnry2", "Oledb", Nothing, True, False, False, False, -1)
        If ConOtherAY2 IsNot Nothing Then ConOtherAY2.Close()
        AddXMLConverterCodeToDictnry()
    End Sub

    ''' <summary>
    ''' Each row adds up to two kinds of entries: XMLCodeDictnry maps
    ''' UCase(Description|List_items[|month]) to code, and XMLListDictnry maps
    ''' UCase(Description|code[|month]) to List_items. The first row to produce a key wins, and
    ''' later duplicates are skipped.
    ''' </summary>
    Public Function Oledbtodictionaryloop(ByRef oRs As OleDb.OleDbDataReader, ByRef ConOtherAY2 As OleDb.OleDbConnection) As Boolean
        On Error GoTo ErrHandler
        Dim loopcnt As Integer
        Dim toloop As Integer
        Dim arr() As String
        Dim res As Boolean = True
        While oRs.Read
            If Not IsDBNull(oRs("code")) Then
                If Not IsDBNull(oRs("Month")) AndAlso Not Trim(oRs("month").ToString()) = "" Then
                    ' The first and last characters of Month are dropped and the rest split on
                    ' commas, so "[4,5]" gives two keys ending in "|4" and "|5".
                    arr = Split(Mid(oRs("month").ToString(), 2, Len(oRs("month").ToString()) - 2), ",")
                    ' An inner part that is empty, such as "[]", sets the loop end to -1, so that
                    ' row adds no code entry at all, not even the key without a month.
                    If Mid(oRs("month").ToString(), 2, Len(oRs("month").ToString()) - 2) = "" Then
                        toloop = -1
                    Else
                        toloop = UBound(arr)
                    End If
                    For loopcnt = LBound(arr) To toloop
                        If Not XMLCodeDictnry.ContainsKey(UCase(Trim(oRs("Description").ToString()) & "|" & Trim(oRs("List_items").ToString()) & "|" & arr(loopcnt))) Then
                            XMLCodeDictnry.Add(UCase(Trim(oRs("Description").ToString()) & "|" & Trim(oRs("List_items").ToString()) & "|" & arr(loopcnt)), oRs("code").ToString())
                        End If
                    Next
                Else
                    If Not XMLCodeDictnry.ContainsKey(UCase(Trim(oRs("Description").ToString()) & "|" & Trim(oRs("List_items").ToString()))) Then
                        XMLCodeDictnry.Add(UCase(Trim(oRs("Description").ToString()) & "|" & Trim(oRs("List_items").ToString())), oRs("code").ToString())
                    End If
                End If
            End If
            ' This check is independent of the code check, so a row with a null code still adds
            ' list entries, with an empty code segment in the key.
            If Not IsDBNull(oRs("List_Items")) Then
                If Not IsDBNull(oRs("Month")) AndAlso Not Trim(oRs("month").ToString()) = "" Then
                    arr = Split(Mid(oRs("month").ToString(), 2, Len(oRs("month").ToString()) - 2), ",")
                    If Mid(oRs("month").ToString(), 2, Len(oRs("month").ToString()) - 2) = "" Then
                        toloop = -1
                    Else
                        toloop = UBound(arr)
                    End If
                    For loopcnt = LBound(arr) To toloop
                        If Not XMLListDictnry.ContainsKey(UCase(Trim(oRs("Description").ToString()) & "|" & Trim(oRs("code").ToString()) & "|" & arr(loopcnt))) Then
                            XMLListDictnry.Add(UCase(Trim(oRs("Description").ToString()) & "|" & Trim(oRs("code").ToString()) & "|" & arr(loopcnt)), oRs("List_items").ToString())

                        End If
                    Next
                Else
                    If Not XMLListDictnry.ContainsKey(UCase(Trim(oRs("Description").ToString()) & "|" & Trim(oRs("code").ToString()))) Then
                        XMLListDictnry.Add(UCase(Trim(oRs("Description").ToString()) & "|" & Trim(oRs("code").ToString())), oRs("List_items").ToString())

                    End If
                End If

            End If

        End While
        arr = Nothing


        Return res

ErrHandler:
        ' Entries added before the error stay in the dictionaries; the caller only sees False.
        res = False

        msglog(Err.Description & Space(TokenStatistics) & "Oledbtodictionaryloop", False, True)


        Return res
    End Function
    Public Sub child_grid_load_new(ByRef msfg As AxwingridCAERPV1.Axwingrid, Optional ByVal avoidformload As Boolean = False)
        On Error GoTo ErrHandler
        ' From 2015 onward, up to five sub-window columns give 35 columns, and each extra one adds
        ' one beyond 36; for example, 7 columns give 38. Earlier years use 35 + (n - 3).
        If ay_First_part >= 2015 Then
            If totalsubwindowcolumns <= 5 Then
                msfg.Cols = 35
            Else
                msfg.Cols = 36 + (totalsubwindowcolumns - 5)
            End If
        Else
            msfg.Cols = 35 + (totalsubwindowcolumns - 3)
        End If
        msfg.set_ColWidth(-1, 0)
        msfg.set_ColWidth(0, 200)


        Dim colcnt As Integer

        ' Only the extra columns get width 1150, starting at index 36; with 7 sub-window columns
        ' these are indexes 36 and 37, the last two of 38.
        If totalsubwindowcolumns > 5 Then
            For colcnt = 1 To totalsubwindowcolumns - 5

                msfg.set_ColWidth(35 + colcnt, 1150)

            Next
        End If

        ' The frmfbt load runs only when the caller has not asked to skip it.
        If avoidformload = False Then
            frmfbt.fbt_load(msfg, avoidformload)

        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(TokenStatistics) & "child_grid_load_new", False, True)
    End Sub

End Module
