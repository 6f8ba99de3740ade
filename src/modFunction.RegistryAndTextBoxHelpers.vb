' Helpers for an inline text box that edits grid cells, plus grid form markers, clearing a
' selected row, Win32 registry access and seeding a company-info file. The text-box routines
' measure text in twips by drawing it on the form's pictooltip picture through txtsettings and
' convert to and from pixels with the VB6 helpers. The registry routines share the module-level
' MainKeyHandle, hKey, rtn and m_lngRetVal, so ParseKey must run before each open in
' SetStringValue and CreateKey. Each routine traps its own errors and logs them through msglog
' with its name instead of raising them.
Imports AxwingridCAERPV1
Imports Microsoft.VisualBasic.Compatibility
Imports adodb
Imports System.Runtime.InteropServices
Partial Module modFunction
    ''' <summary>
    ''' Alias of RegQueryValueExA whose data argument is a ByRef Integer, so a four-byte DWORD value
    ''' lands directly in an Integer; regQuery_A_Key uses it for type 4.
    ''' </summary>
    Private Declare Function RegQueryValueExLong Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As Integer, ByRef lpcbData As Integer) As Integer
    ''' <summary>
    ''' Widens the input box as keys are typed. KeyAscii is ByRef, so setting it to 0 swallows the
    ''' keystroke for the caller.
    ''' </summary>
    Private Sub txtbox_width_set(ByRef msfg1 As Axwingrid, ByRef dtype As String, ByRef KeyAscii As Integer, ByRef frm As Object)
        On Error GoTo ErrHandler
        ' The tooltip picture gets the text box's font so that measured widths match what the box
        ' renders.
        frm.pictooltip.Font = VB6.FontChangeName(frm.pictooltip.Font, frm.txtinput.Font.Name)
        frm.pictooltip.Font = VB6.FontChangeSize(frm.pictooltip.Font, frm.txtinput.Font.SizeInPoints)
        frm.pictooltip.Font = VB6.FontChangeBold(frm.pictooltip.Font, frm.txtinput.Font.Bold)
        frm.pictooltip.Font = VB6.FontChangeItalic(frm.pictooltip.Font, frm.txtinput.Font.Italic)

        ' Types starting with M, N, K or B are never resized or limited here.
        If Not ((Mid(Trim(dtype), 1, 1) = "M" Or Mid(Trim(dtype), 1, 1) = "N" Or Mid(Trim(dtype), 1, 1) = "K" Or Mid(Trim(dtype), 1, 1) = "B")) Then

            ' Acts only when the text is within 200 twips of the box's right edge and nothing is
            ' selected, since a selection would be replaced rather than extended.
            If txtsettings(LTrim(frm.txtinput.Text), frm.pictooltip, False, True) > VB6.PixelsToTwipsX(frm.txtinput.Width) - 200 _
               And frm.txtinput.SelectionLength = 0 Then
                If Not (Mid(Trim(dtype), 1, 1) = "D") Then
                    ' On backspace the box is set to the text's own width, but only once that
                    ' width exceeds the grid cell's width.
                    If KeyAscii = Keys.Back Then
                        'long text on backkey
                        If txtsettings(LTrim(frm.txtinput.Text), frm.pictooltip, False, True) > msfg1.CellWidth Then
                            frm.txtinput.Width = VB6.TwipsToPixelsX(txtsettings(LTrim(frm.txtinput.Text), frm.pictooltip, False, True))
                        End If

                    Else
                        'long text on other keys

                        If (txtsettings(LTrim(frm.txtinput.Text), frm.pictooltip, False, True) >= (VB6.PixelsToTwipsX(frm.Width) - VB6.PixelsToTwipsX(frm.txtinput.Left) - 600)) Then
                            KeyAscii = 0
                        Else
                            ' Grows the box by the measured width of just the typed character.
                            frm.txtinput.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(frm.txtinput.Width) + txtsettings(Chr(KeyAscii), frm.pictooltip, False, True))

                        End If
                    End If
                Else

                    ' For D types a non-backspace key caps the input at 11 characters instead of
                    ' widening the box.
                    If Not (KeyAscii = Keys.Back) Then
                        If Not (Mid(Trim(dtype), 1, 1) = "D") Then
                            KeyAscii = 0
                        Else
                            frm.txtinput.Maxlength = 11
                        End If
                    End If
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "txtbox_width_set", False, True)
    End Sub

    ''' <summary>
    ''' Makes sure the grid holds a START marker for the form matching the status. A non-empty
    ''' sStatus overrides filemodule.select_status; only DOMESTIC COMPANY (FORM1) and TRUST (FORM3A)
    ''' are handled, and any other status returns without change.
    ''' </summary>
    Public Sub chk_form1_ver_and_add_requirements(ByRef msfgtemp As Axwingrid, Optional ByRef sStatus As String = "")
        On Error GoTo ErrHandler

        Dim i As Integer
        Dim found As Boolean
        Dim frmname As String
        Dim sSearchStr As String

        'This function is to add the start form1 information in the _return of the existing form1_ variable 

        If Not (sStatus = "") Then
            sSearchStr = UCase(Trim(sStatus))
        Else
            sSearchStr = UCase(Trim(filemodule.select_status))
        End If

        If sSearchStr = "DOMESTIC COMPANY" Then
            frmname = "FORM1"
        ElseIf sSearchStr = "TRUST" Then
            frmname = "FORM3A"
        Else
            Exit Sub
        End If

        found = False
        ' Only column 0 is searched, and the text must equal the marker exactly, e.g. "START
        ' FORM1".
        For i = 0 To msfgtemp.Rows - 1
            If msfgtemp.TextMatrix(i, 0) = "START " & frmname Then
                found = True
                Exit For
            End If
        Next
        If Not (found) Then
            add_form1_st_to_old_file(msfgtemp, frmname)

        End If


        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "chk_form1_ver_and_add_requirements", False, True)

    End Sub


    ''' <summary>
    ''' Two blank rows go in at index 1, so the START marker lands at row 2 after an empty row 1.
    ''' Example: a 5-row grid becomes 7 rows, then 8, with END in row 7. The grid needs at least one
    ''' row.
    ''' </summary>
    Private Sub add_form1_st_to_old_file(ByRef msfgtemp As Axwingrid, ByRef strFormnam As String)
        On Error GoTo ErrHandler


        msfgtemp.AddItem("", 1)
        msfgtemp.AddItem("", 1)
        msfgtemp.TextMatrix(2, 0) = "START " & strFormnam
        msfgtemp.AddItem("")
        msfgtemp.TextMatrix(msfgtemp.Rows - 1, 0) = "END " & strFormnam

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "add_form1_st_to_old_file", False, True)
    End Sub

    ''' <summary>
    ''' Clears the list choice in row filemodule.rowsel. An F in column 19 makes column 3 the value
    ''' column, otherwise column 1; columns 17 and 34 are set to "-".
    ''' </summary>
    Private Sub removelist(ByRef msfg1 As Axwingrid, ByRef txtinput As TextBox)
        On Error GoTo ErrHandler
        Dim bpos As Boolean


        If InStr(1, msfg1.TextMatrix(filemodule.rowsel, 19), "F") > 0 Then
            DefaultListCheck(msfg1, filemodule.rowsel, 3, 2)
        Else
            DefaultListCheck(msfg1, filemodule.rowsel, 1, 2)

        End If
        msfg1.TextMatrix(filemodule.rowsel, 6) = ""
        msfg1.TextMatrix(filemodule.rowsel, 7) = ""
        msfg1.TextMatrix(filemodule.rowsel, 34) = "-"


        msfg1.Row = filemodule.rowsel
        If InStr(1, msfg1.TextMatrix(filemodule.rowsel, 19), "F") > 0 Then
            msfg1.Col = 3
        Else
            msfg1.Col = 1
        End If

        msfg1.TextMatrix(filemodule.rowsel, 17) = "-"
        msfg1.Text = ""
        ' The flag is raised only while the text box is cleared here.
        placetxtflag = True
        txtinput.Text = ""
        placetxtflag = False

        ' Redraw is saved and restored rather than forced on, so a caller that had already
        ' suspended drawing keeps it suspended.
        bpos = msfg1.Redraw
        msfg1.Redraw = False
        removeblankrow(msfg1, True, False, 0, False)
        processformula(msfg1, filemodule.rowsel, False, False, False, False, False, False, "", 0)
        msfg1.Redraw = bpos


        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "removelist", False, True)
    End Sub

    ''' <summary>
    ''' Splits a full path into a root handle and a subkey, writing both back through the ByRef
    ''' arguments. Example: "HKEY_CURRENT_USER\Software\X" puts the backslash at 18, giving the
    ''' handle for HKEY_CURRENT_USER and KeyName "Software\X". A name without the HKEY_ prefix, or
    ''' ending in a backslash, leaves both arguments untouched.
    ''' </summary>
    Public Sub ParseKey(ByRef KeyName As String, ByRef Keyhandle As Integer)
        On Error GoTo ErrHandler

        rtn = InStr(KeyName, "\")
        If Not (Left(KeyName, 5) = "HKEY_") Or Right(KeyName, 1) = "\" Then
            Exit Sub
        End If

        If rtn = 0 Then
            Keyhandle = GetMainKeyHandle(KeyName)
            KeyName = ""
        Else
            Keyhandle = GetMainKeyHandle(Left(KeyName, rtn - 1))
            KeyName = Right(KeyName, Len(KeyName) - rtn)
        End If

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "ParseKey", False, True)
    End Sub

    ''' <summary>
    ''' Writes a type 1 (REG_SZ) value under an existing key opened with write access, then closes
    ''' it; a failed open skips the write without logging.
    ''' </summary>
    Public Function SetStringValue(ByRef SubKey As String, ByRef entry As String, ByRef value As String) As Object
        On Error GoTo ErrHandler

        ParseKey(SubKey, MainKeyHandle)
        If MainKeyHandle <> 0 Then
            rtn = RegOpenKeyEx(MainKeyHandle, SubKey, 0, KEY_WRITE, hKey)
            If rtn = 0 Then
                rtn = RegSetValueEx(hKey, entry, 0, 1, value, Len(value))
                rtn = RegCloseKey(hKey)
            End If
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "SetStringValue", False, True)
    End Function

    ''' <summary>
    ''' RegCreateKey opens the key or creates it, and the handle is closed at once since only the
    ''' key's existence matters.
    ''' </summary>
    Public Function CreateKey(ByRef SubKey As String) As Object
        On Error GoTo ErrHandler

        ParseKey(SubKey, MainKeyHandle)
        If MainKeyHandle <> 0 Then
            rtn = RegCreateKey(MainKeyHandle, SubKey, hKey)
            If rtn = 0 Then
                rtn = RegCloseKey(hKey)
            End If
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "CreateKey", False, True)
    End Function

    ''' <summary>
    ''' Reads a value in two passes: first for type and size only, then into a buffer of that size.
    ''' Any failure yields an empty string.
    ''' </summary>
    Public Function regQuery_A_Key(ByVal lngRootKey As Integer, ByVal strRegKeyPath As String, ByVal strRegSubKey As String, Optional ByRef schema_error As String = "") As Object
        Dim lngKeyValue As Integer
        Dim lngDataType As Integer
        On Error GoTo ErrHandler

        Dim intPosition As Integer
        Dim lngDataLength As Integer
        Dim lngKeyHandle As Integer
        Dim strData As String

        lngKeyHandle = 0
        lngDataLength = 0

        m_lngRetVal = RegOpenKey(lngRootKey, strRegKeyPath, lngKeyHandle)
        ' Success is judged by whether the handle was filled, not by the return code.
        If lngKeyHandle = 0 Then
            regQuery_A_Key = ""
            m_lngRetVal = RegCloseKey(lngKeyHandle)
            Exit Function
        End If

        ' A zero buffer asks only for the value's type and byte length.
        m_lngRetVal = RegQueryValueEx(lngKeyHandle, strRegSubKey, 0, lngDataType, 0, lngDataLength)
        If lngKeyHandle = 0 Then
            regQuery_A_Key = ""
            m_lngRetVal = RegCloseKey(lngKeyHandle)
            Exit Function
        End If

        Select Case lngDataType
            Case 1, 7
                strData = Space(lngDataLength)
                m_lngRetVal = RegQueryValueEx(lngKeyHandle, strRegSubKey, 0, 0, strData, lngDataLength)
                If m_lngRetVal <> 0 Then
                    regQuery_A_Key = ""
                Else
                    intPosition = InStr(1, strData, vbNullChar)
                    ' REG_SZ (1) is cut at its first null; REG_MULTI_SZ (7) is returned whole,
                    ' embedded nulls included.
                    If intPosition > 0 And lngDataType = 1 Then
                        regQuery_A_Key = Left(strData, intPosition - 1)
                    Else
                        regQuery_A_Key = strData
                    End If
                End If
            Case 4
                lngDataLength = 4
                m_lngRetVal = RegQueryValueExLong(lngKeyHandle, strRegSubKey, 0, lngDataType, lngKeyValue, lngDataLength)
                If m_lngRetVal <> 0 Then
                    regQuery_A_Key = ""
                Else
                    regQuery_A_Key = lngKeyValue
                End If
            Case Else
                regQuery_A_Key = ""
        End Select

        m_lngRetVal = RegCloseKey(lngKeyHandle)
        Exit Function
ErrHandler:
        ' The $%$-delimited text is appended so a caller can collect errors from several calls in
        ' one string.
        schema_error = schema_error & Space(10) & "$%$ Proc: regQuery_A_Key   Error :" & Err.Description & " $%$"
        msglog(Err.Description & Space(10) & "regquery_A_Key", False, True)
    End Function

    'returns line numbers from the key and TextBox_control combintaion
    Function curLine(ByRef txtBox As TextBox)
        On Error GoTo ErrHandler
        ' EM_LINEFROMCHAR with -1 gives the zero-based line of the caret, or of the selection
        ' start; adding 1 makes it one-based.
        curLine = SendMessageLong(txtBox.Handle.ToInt32, EM_LINEFROMCHAR, -1, 0&) + 1
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "curLine", False, True)
    End Function

    ''' <summary>
    ''' Sets the vertical position and height of the multi-line input box. Its height is
    ''' txtCurHeight times the line count, starting at txtCurTop, and the child-window case measures
    ''' against the form's msfg_fbt grid.
    ''' </summary>
    Private Sub displayTxtBox(ByRef txtinput As TextBox, ByRef msfg As Axwingrid)
        On Error GoTo ErrHandler

        'This code is to display the inlinr textbox for the cell
        'and is used for text lines

        Dim frminput As Object
        Dim drawHeight As Integer
        Dim msfgwin As Axwingrid, txtinputwin As Axwingrid

        Dim parentwid As Integer, parentct As Integer

        frminput = msfg.FindForm

        If filemodule.inchildwindow = True Then
            msfgwin = frminput.msfg_fbt
            txtinputwin = msfgwin
        Else
            msfgwin = msfg
            txtinputwin = msfg
        End If
        Dim noOflines As Integer
        noOflines = getLineCount(txtinput)

        Dim txtinputHeight As Integer 'This variable stores total height of the textbox.
        Dim wintop As Integer = txtCurTop
        txtinputHeight = txtCurHeight * noOflines
        parentwid = VB6.PixelsToTwipsY(txtinputwin.Top)
        parentct = msfgwin.CellTop
        ' On frmforms, a grid at or above the top edge uses the header frame's bottom as its
        ' visible top, and the cell top is shifted by the same amount.
        If (parentwid <= 0) And msfg.FindForm.Name = "frmforms" Then
            drawHeight = VB6.PixelsToTwipsY(frminput.frahead.Top) + VB6.PixelsToTwipsY(frminput.frahead.Height)
            parentct = parentct + parentwid - drawHeight
            parentwid = drawHeight
        End If
        Dim txtinputTotal As Integer 'This variable stores total height of the textbox.

        txtinputTotal = VB6.PixelsToTwipsY(txtinputwin.Height)

        ' The visible area is capped at the form height less the grid top and a 500-twip margin.
        drawHeight = VB6.PixelsToTwipsY(txtinputwin.FindForm.Height) - _
               parentwid - 500

        If txtinputTotal > drawHeight Then
            txtinputTotal = drawHeight
        End If

        Dim cttotal As Integer 'This variable stores total height of the cell.
        cttotal = msfgwin.CellHeight

        ' Example: grid top 1000, cell top 2000, cell height 300, area 2200, box top 2500 and
        ' height 900. The box ends at 3400, past 3200, and 900 is not above 2300, so its bottom is
        ' aligned to the cell bottom: top = 1000+2000+300-900 = 2400.
        If ((wintop + txtinputHeight > parentwid + txtinputTotal) Or (wintop < parentct)) Then
            If Not (txtinputHeight > parentct + cttotal) Then
                wintop = parentwid + parentct + cttotal - txtinputHeight
            ElseIf Not (parentct + cttotal < txtinputTotal - (parentct + cttotal)) Then
                txtinputHeight = parentct + cttotal
                wintop = parentwid

            Else
                txtinputHeight = parentwid + txtinputTotal - wintop

            End If
        End If

        txtinput.Top = VB6.TwipsToPixelsY(wintop)
        txtinput.Height = VB6.TwipsToPixelsY(txtinputHeight)

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "displayTxtbox", False, True)
    End Sub

    ''' <summary>
    ''' Seeds a missing file by copying CompInfo.txt from filemodule.curdir1, never overwriting an
    ''' existing file; nothing happens if that source is absent.
    ''' </summary>
    Private Sub CheckCompInfoExists(ByVal fname As String)
        On Error GoTo ErrHandler
        Dim fso As New Scripting.FileSystemObject
        If Not (fso.FileExists(fname)) Then
            If fso.FileExists(filemodule.curdir1 & "\CompInfo.txt") Then
                If Not (fso.FileExists(fname)) Then
                    fso.CopyFile(filemodule.curdir1 & "\CompInfo.txt", fname, False)
                End If
            End If
        End If
        fso = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckCompInfoExists", False, True)
    End Sub

End Module
