' Helpers for the main grid form. One conditionally replaces the filing date held in
' frmmain.msfg1. Another evaluates a bracketed formula into a comma-split array while temporarily
' repointing the shared frow row. Others look up a category in a comma- and hash-delimited cell
' value, rebuild a ToolStrip menu as a legacy ContextMenu up to three levels deep and pop it up,
' measure text in a control's font, and renumber the trailing index of an underscore-suffixed grid
' name. Every routine logs failures through msglog with its own name appended instead of raising,
' so functions fall back to an empty string, False, or the size computed so far.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Drawing.Printing
Imports System.Data.OleDb

Partial Module modFunction3

    ''' <summary>
    ''' The date is changed only when all of these hold: cell (8,9) contains /DIGEST_MATCHED
    ''' (case-insensitive), cells (5,26) and (1,26) are non-blank, the dates in (5,26) and (0,13)
    ''' differ by at least a day, (0,27) reads FALSE and (0,30) reads TRUE. The new date then goes
    ''' into (0,13) and txtfildate, and VersionCon_FileSave is set to 1. On every other path the
    ''' ByRef flag keeps whatever value the caller passed.
    ''' </summary>
    Public Sub VC_UpdateDOF(ByRef VersionCon_FileSave As Byte)
        On Error GoTo ErrHand
        Dim dateVal As String
        If InStr(1, frmmain.msfg1.get_TextMatrix(8, 9), "/DIGEST_MATCHED", vbTextCompare) > 0 Then
            dateVal = Trim(frmmain.msfg1.get_TextMatrix(5, 26)) ' Form 12BA DOF
            If dateVal <> "" Then
                If Trim(frmmain.msfg1.get_TextMatrix(1, 26)) <> "" Then 'Assignee DOF
                    ' Both values pass through VB6.Format as dd-mmm-yyyy before CDate, so an
                    ' unparsable cell raises and ErrHand logs it with nothing changed. Example:
                    ' 05-Apr-2023 against 06-Apr-2023 gives DateDiff 1, which is non-zero, so the
                    ' update goes ahead.
                    If DateDiff(DateInterval.Day, CDate(VB6.Format(dateVal, "dd-mmm-yyyy")), CDate(VB6.Format(Trim(frmmain.msfg1.get_TextMatrix(0, 13)), "dd-mmm-yyyy"))) <> 0 Then
                        If UCase(Trim(frmmain.msfg1.get_TextMatrix(0, 27))) = "FALSE" Then  'Form 16 not found
                            If UCase(Trim(frmmain.msfg1.get_TextMatrix(0, 30))) = "TRUE" Then
                                ' The old (0,13) value is kept by appending #VCDOF$<old date>| to
                                ' cell (5,16) before it is overwritten. Each update adds one more
                                ' such entry rather than replacing earlier ones.
                                frmmain.msfg1.set_TextMatrix(5, 16, frmmain.msfg1.get_TextMatrix(5, 16) & "#VCDOF$" & frmmain.msfg1.get_TextMatrix(0, 13) & "|")
                                frmmain.msfg1.set_TextMatrix(0, 13, VB6.Format(dateVal, "dd-mmm-yyyy"))
                                frmmain.txtfildate.Text = VB6.Format(dateVal, "dd-mmm-yyyy")
                                VersionCon_FileSave = 1
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "VC_UpdateDOF", False, True)
    End Sub

    ''' <summary>
    ''' Returns True only when GST_Software is not 1, ay_First_part is above 2021, and the trimmed,
    ''' upper-cased select_status is not INDIVIDUAL. For example, 2022 with status COMPANY gives
    ''' True, while 2021 gives False. Every other path, including an error, leaves the default
    ''' False.
    ''' </summary>
    Public Function Allow_squarebracket_check() As Boolean
        On Error GoTo ErrHand
        If GST_Software <> 1 Then
            If ay_First_part > 2021 Then
                If UCase(Trim(select_status)) <> "INDIVIDUAL" Then
                    Allow_squarebracket_check = True
                    Exit Function
                End If
            End If
        End If
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "Allow_squarebracket_check", False, True)
    End Function

    ''' <summary>
    ''' A formula is evaluated only if it contains '['; otherwise the result is empty and grnlrArr
    ''' and grnlrArr_Ubound are left as the caller passed them. get_result_from_formula is called
    ''' with the shared frow pointed at row, and frow is restored afterwards, also from ErrHand. The
    ''' result is split on commas into grnlrArr.
    ''' </summary>
    Public Function set_granularity(ByVal grnlr_formula As String, ByRef grnlrArr() As String, ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByRef grnlrArr_Ubound As Integer, Optional ByVal PEimport As Boolean = False) As String
        Dim grnlr_rowno As Integer
        set_granularity = ""
        On Error GoTo ErrHand
        ' The value -1 means frow has not been swapped yet, so ErrHand restores frow only if the
        ' swap already happened.
        grnlr_rowno = -1
        Dim grnlr_result As String
        If InStr(1, grnlr_formula, "[", vbBinaryCompare) > 0 Then
            grnlr_rowno = frow
            frow = row
            ' A formula of the form A/B holds two alternatives. Normal use keeps the text before
            ' the first slash, and PEimport keeps the text after it. For example, "[x]/[y]"
            ' evaluates "[x]" normally and "[y]" for PEimport.
            If InStr(1, grnlr_formula, "/", vbBinaryCompare) > 0 Then
                If PEimport = False Then  'For Power Export Usage Should take The Value of No
                    grnlr_formula = Mid(grnlr_formula, 1, InStr(1, grnlr_formula, "/", vbBinaryCompare) - 1)
                Else
                    grnlr_formula = Mid(grnlr_formula, InStr(1, grnlr_formula, "/", vbBinaryCompare) + 1)
                End If
            End If
            grnlr_result = get_result_from_formula(msfg1, grnlr_formula)
            frow = grnlr_rowno
            grnlrArr = Split(grnlr_result, ",")
            ' Split of an empty string still yields one empty element. The upper bound is
            ' therefore forced to -1, so callers looping from 0 to grnlrArr_Ubound do nothing for
            ' an empty result.
            If grnlr_result = "" Then
                grnlrArr_Ubound = -1
            Else
                grnlrArr_Ubound = UBound(grnlrArr)
            End If
            Return grnlr_result
        End If
        Exit Function
ErrHand:
        If grnlr_rowno <> -1 Then
            frow = grnlr_rowno
        End If
        msglog(Err.Description & Space(10) & "set_granularity", False, True)
    End Function

    ''' <summary>
    ''' Reads the value that getSpaceColSpecialStringValues returns for key DOPF from cell (rw, 27),
    ''' treating it as comma-separated key#category pairs. It returns True and sets categry from the
    ''' first pair whose key equals VCColnum; categry is left unchanged when nothing matches.
    ''' Example: "5#Basic,7#HRA" with VCColnum "7" gives True and categry HRA.
    ''' </summary>
    Public Function get_PFcategorylist(ByVal rw As Integer, ByVal VCColnum As String, _
    ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef categry As String) As Boolean
        Dim pf_catArr1() As String  ' To store the array holding categoryname and valuation col
        Dim pf_catArr() As String
        Dim sc_value As String
        Dim pf_categoryid As Integer
        Dim pf_catarrUb As Integer
        Dim i As Integer
        On Error GoTo ErrHand
        get_PFcategorylist = False
        sc_value = getSpaceColSpecialStringValues(msfg.get_TextMatrix(rw, 27), "DOPF", 0)
        If Trim(sc_value) <> "" Then
            pf_catArr1 = Split(sc_value, ",")
            If sc_value = "" Then
                pf_catarrUb = -1
            Else
                pf_catarrUb = UBound(pf_catArr1)
            End If
            For i = LBound(pf_catArr1) To pf_catarrUb
                pf_catArr = Split(pf_catArr1(i), "#")
                If pf_catArr1(i) = "" Then
                    pf_categoryid = -1
                Else
                    pf_categoryid = UBound(pf_catArr)
                End If
                ' Keys are compared as strings, so "07" does not match "7".
                If pf_catArr(0) = VCColnum Then
                    get_PFcategorylist = True
                    categry = pf_catArr(1)
                    Exit For
                End If
                pf_catArr = Nothing
            Next i
        End If
        pf_catArr1 = Nothing  ' initialising the arrays back to blank once the entire iteration is completed.
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "get_PFcategorylist", False, True)
    End Function

    ''' <summary>
    ''' Copies the drop-down items of mnu into a new legacy ContextMenu, carrying over text, Tag,
    ''' visibility, Enabled, Checked and shortcut, then shows it on frm. Items are added in source
    ''' order, so the indexes J, m and e address the legacy item that matches each source item at
    ''' every level.
    ''' </summary>
    Public Sub ShowPopupMenu(ByVal x_val As Integer, ByVal y_val As Integer, ByRef frm As System.Windows.Forms.Form, ByVal mnu As ToolStripMenuItem, Optional ByVal frommenuKey As Boolean = False)
        Try
            Dim cntxtMenu As System.Windows.Forms.ContextMenu
            Dim J As Integer
            Dim m As Integer
            Dim pt As System.Drawing.Point
            'Declare the transitional objects
            Dim MenuLevel1 As ToolStripMenuItem
            Dim MenuLevel2 As ToolStripMenuItem

            Dim mnuitm1 As Integer
            Dim mnuitm2 As Integer
            Dim mnuitm3 As Integer
            Dim frmpt As System.Drawing.Point
            cntxtMenu = New System.Windows.Forms.ContextMenu()
            pt = New System.Drawing.Point

            'Create Context menu on the win form.
            mnuitm1 = mnu.DropDownItems.Count - 1
            For J = 0 To mnuitm1
                ' A legacy MenuItem whose text is "-" is drawn as a separator line. This
                ' assignment also changes the Text of the source ToolStripSeparator.
                If TypeName(mnu.DropDownItems(J)) = "ToolStripSeparator" Then
                    mnu.DropDownItems(J).Text = "-" 'Change the value of separator into "-" for simpler handling
                End If
                With New modFunction3.ContextMenuRelay
                    .mnuItem = mnu.DropDownItems(J)
                    ' Each item gets its own ContextMenuRelay object holding the source ToolStripItem, and that
                    ' object's RunMnu becomes the click handler. The item can therefore be found
                    ' when the legacy menu item is clicked.
                    cntxtMenu.MenuItems.Add(mnu.DropDownItems(J).Text, AddressOf .RunMnu)
                End With
                cntxtMenu.MenuItems(J).Tag = mnu.DropDownItems(J).Tag
                ' Available is copied rather than Visible, because a ToolStripItem's Visible reads
                ' False whenever its owning drop-down is not open.
                cntxtMenu.MenuItems(J).Visible = mnu.DropDownItems(J).Available
                cntxtMenu.MenuItems(J).Enabled = mnu.DropDownItems(J).Enabled
                If TypeName(mnu.DropDownItems(J)) = "ToolStripMenuItem" Then
                    'First convert the item to a menu item for better handling
                    MenuLevel1 = New ToolStripMenuItem
                    MenuLevel1 = mnu.DropDownItems(J)
                    'Now Set its properties into context menu collection
                    cntxtMenu.MenuItems(J).Shortcut = retShortcutkey(MenuLevel1.ShortcutKeyDisplayString)
                    cntxtMenu.MenuItems(J).Checked = MenuLevel1.Checked
                    If MenuLevel1.DropDownItems.Count > 0 Then
                        mnuitm2 = MenuLevel1.DropDownItems.Count - 1
                        For m = 0 To mnuitm2
                            If TypeName(MenuLevel1.DropDownItems(m)) = "ToolStripSeparator" Then
                                MenuLevel1.DropDownItems(m).Text = "-" 'Change the value of separator into "-" for simpler handling
                            End If
                            ' Second-level entries use ContextMenuRelayLevel2 relays and are added
                            ' to item J's own MenuItems collection, so index m matches the source
                            ' position.
                            With New modFunction3.ContextMenuRelayLevel2
                                .mnuItem = MenuLevel1.DropDownItems(m)
                                cntxtMenu.MenuItems(J).MenuItems.Add(MenuLevel1.DropDownItems(m).Text, AddressOf .RunMnu)
                            End With
                            cntxtMenu.MenuItems(J).MenuItems(m).Tag = MenuLevel1.DropDownItems(m).Tag
                            cntxtMenu.MenuItems(J).MenuItems(m).Visible = MenuLevel1.DropDownItems(m).Available
                            cntxtMenu.MenuItems(J).MenuItems(m).Enabled = MenuLevel1.DropDownItems(m).Enabled
                            cntxtMenu.MenuItems(J).MenuItems(m).Shortcut = retShortcutkey(MenuLevel1.ShortcutKeyDisplayString)
                            If TypeName(MenuLevel1.DropDownItems(m)) = "ToolStripMenuItem" Then
                                MenuLevel2 = New ToolStripMenuItem
                                MenuLevel2 = MenuLevel1.DropDownItems(m)
                                cntxtMenu.MenuItems(J).MenuItems(m).Shortcut = retShortcutkey(MenuLevel2.ShortcutKeyDisplayString)
                                cntxtMenu.MenuItems(J).MenuItems(m).Checked = MenuLevel2.Checked
                                If MenuLevel2.DropDownItems.Count > 0 Then
                                    mnuitm3 = MenuLevel2.DropDownItems.Count - 1
                                    ' This is the deepest level copied. Any DropDownItems below
                                    ' these third-level items are not carried into the context
                                    ' menu.
                                    For e As Integer = 0 To mnuitm3
                                        If TypeName(MenuLevel2.DropDownItems(e)) = "ToolStripSeparator" Then
                                            MenuLevel2.DropDownItems(e).Text = "-" 'Change the value of separator into "-" for simpler handling
                                        End If
                                        With New modFunction3.ContextMenuRelayLevel3
                                            .mnuItem = MenuLevel2.DropDownItems(e)
                                            cntxtMenu.MenuItems(J).MenuItems(m).MenuItems.Add(MenuLevel2.DropDownItems(e).Text, AddressOf .RunMnu)
                                        End With
                                        cntxtMenu.MenuItems(J).MenuItems(m).MenuItems(e).Tag = MenuLevel2.DropDownItems(e).Tag
                                        cntxtMenu.MenuItems(J).MenuItems(m).MenuItems(e).Visible = MenuLevel2.DropDownItems(e).Available
                                        cntxtMenu.MenuItems(J).MenuItems(m).MenuItems(e).Enabled = MenuLevel2.DropDownItems(e).Enabled
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            'Now Show the context menu at desired positin
            frmpt = frm.PointToScreen(New System.Drawing.Point)
            ' When frommenuKey is True, x_val and y_val are used as they are, relative to frm.
            ' Otherwise they are treated as screen coordinates and frm's client origin, from
            ' PointToScreen of (0,0), is subtracted. Example: screen point (500,300) with origin
            ' (100,80) shows the menu at (400,220).
            If frommenuKey = True Then
                pt = New System.Drawing.Point(Val(x_val), Val(y_val))
            Else
                pt = New System.Drawing.Point(Val(x_val) - frmpt.X, Val(y_val) - frmpt.Y)
            End If
            ' DoEvents runs right after Show so that pending window messages are processed before
            ' this routine returns.
            cntxtMenu.Show(frm, pt)
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "ShowPopupMenu", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' With SetWidth, the width comes straight from CommonObj.setcontentwidth_fromDll, given the
    ''' font's name, size, bold and italic, and is returned at once. With SetHeight, the result is a
    ''' line height converted to twips. With neither flag, the result is 0.
    ''' </summary>
    Public Function txtsettings(ByVal textcontent As String, ByVal ControlObject As Object, Optional ByVal SetHeight As Boolean = False, Optional ByVal SetWidth As Boolean = False) As Single
        On Error GoTo ErrHand
        If SetWidth = True Then
            Return CommonObj.setcontentwidth_fromDll(textcontent, ControlObject.font.name, ControlObject.font.size, ControlObject.font.bold, ControlObject.font.italic)
        End If
        Dim ContentTxtBox As System.Windows.Forms.TextBox = Nothing
        Dim ContentGrid As AxwingridCAERPV1.Axwingrid = Nothing
        Dim ContentLbl As System.Windows.Forms.Label = Nothing
        Dim ContentListControl As WinListBox = Nothing
        Dim ContentCmbBox As System.Windows.Forms.ComboBox = Nothing
        Dim ContentCheckbox As System.Windows.Forms.CheckBox = Nothing
        Dim ContentPicctrl As System.Windows.Forms.PictureBox = Nothing
        Dim Contrl_Form As System.Windows.Forms.Form = Nothing
        ' Each later TryCast runs only when the cast just before it returned Nothing. A Nothing or
        ' unmatched ControlObject leaves every variable Nothing and reaches the final CheckBox
        ' branch below.
        If Not ControlObject Is Nothing Then
            ContentTxtBox = TryCast(ControlObject, System.Windows.Forms.TextBox)
            If ContentTxtBox Is Nothing Then
                ContentGrid = TryCast(ControlObject, AxwingridCAERPV1.Axwingrid)
                If ContentGrid Is Nothing Then
                    ContentLbl = TryCast(ControlObject, System.Windows.Forms.Label)
                End If
                If ContentLbl Is Nothing Then
                    ContentListControl = TryCast(ControlObject, System.Windows.Forms.ListBox)
                End If
                If ContentListControl Is Nothing Then
                    ContentCmbBox = TryCast(ControlObject, System.Windows.Forms.ComboBox)
                End If
                If ContentCmbBox Is Nothing Then
                    ContentCheckbox = TryCast(ControlObject, System.Windows.Forms.CheckBox)
                End If
                If ContentCheckbox Is Nothing Then
                    ContentPicctrl = TryCast(ControlObject, System.Windows.Forms.PictureBox)
                End If
                If ContentPicctrl Is Nothing Then
                    Contrl_Form = TryCast(ControlObject, System.Windows.Forms.Form)
                End If
            End If
        End If
        ' A temporary form supplies the Graphics used by MeasureString. grf, drawFont and textForm
        ' are all disposed before the normal return.
        Dim textForm As New System.Windows.Forms.Form()
        Dim FontNm As String
        Dim FontSIze As Single
        Dim FontStle As System.Drawing.FontStyle
        Dim grf As System.Drawing.Graphics
        If ContentTxtBox IsNot Nothing Then
            FontNm = ContentTxtBox.Font.Name
            FontSIze = ContentTxtBox.Font.Size
            FontStle = ContentTxtBox.Font.Style
            grf = textForm.CreateGraphics()
        ElseIf ContentLbl IsNot Nothing Then
            FontNm = ContentLbl.Font.Name
            FontSIze = ContentLbl.Font.Size
            FontStle = ContentLbl.Font.Style
            grf = textForm.CreateGraphics()
        ElseIf ContentGrid IsNot Nothing Then
            FontNm = ContentGrid.Font.Name
            FontSIze = ContentGrid.Font.Size
            FontStle = ContentGrid.Font.Style
            grf = textForm.CreateGraphics()
        ElseIf ContentListControl IsNot Nothing Then
            FontNm = ContentListControl.Font.Name
            FontSIze = ContentListControl.Font.Size
            FontStle = ContentListControl.Font.Style
            grf = textForm.CreateGraphics()
        ElseIf ContentCmbBox IsNot Nothing Then
            FontNm = ContentCmbBox.Font.Name
            FontSIze = ContentCmbBox.Font.Size
            FontStle = ContentCmbBox.Font.Style
            grf = textForm.CreateGraphics()
        ElseIf ContentPicctrl IsNot Nothing Then
            FontNm = ContentPicctrl.Font.Name
            FontSIze = ContentPicctrl.Font.Size
            FontStle = ContentPicctrl.Font.Style
            grf = textForm.CreateGraphics()
        ElseIf Contrl_Form IsNot Nothing Then
            FontNm = Contrl_Form.Font.Name
            FontSIze = Contrl_Form.Font.Size
            FontStle = Contrl_Form.Font.Style
            grf = textForm.CreateGraphics()
        Else
            FontNm = ContentCheckbox.Font.Name
            FontSIze = ContentCheckbox.Font.Size
            FontStle = ContentCheckbox.Font.Style
            grf = textForm.CreateGraphics()
        End If
        Dim drawFont As New System.Drawing.Font(FontNm, FontSIze, FontStle)
        Dim txtsize As SizeF
        Dim lnwidth As Single = 0
        If SetHeight = True Then
            ' Only one character is measured, because line height depends on the font rather than
            ' the text. An empty string is measured as "A" so that Substring(0, 1) is never called
            ' on it.
            If textcontent = "" Then
                txtsize = grf.MeasureString("A", drawFont)
            Else
                txtsize = grf.MeasureString(textcontent.Substring(0, 1), drawFont)
            End If
            If ContentTxtBox Is Nothing Then
                lnwidth = CInt(txtsize.Height)
            Else
                ' For a TextBox the height covers every line: Lines has UBound + 1 entries. For
                ' example, 3 lines at 16 pixels each give 48 pixels.
                lnwidth = (UBound(ControlObject.Lines) + 1) * CInt(txtsize.Height)
            End If
        ElseIf SetWidth = True Then
            txtsize = grf.MeasureString(textcontent, drawFont)
            lnwidth = CInt(txtsize.Width)
        End If
        ' VB6.PixelsToTwipsX converts using the screen's horizontal resolution. At 96 DPI one
        ' pixel is 15 twips, so 48 pixels becomes 720.
        lnwidth = VB6.PixelsToTwipsX(lnwidth)
        txtsize = Nothing
        grf.Dispose()
        drawFont.Dispose()
        textForm.Dispose()
        Return lnwidth ' Return the availble height as per control font style
' The function returns whatever lnwidth held when the error occurred, which is 0 if the error came
' before any measurement.
ErrHand:
        msglog(Err.Description & Space(10) & "txtsettings", False, True)
        Return lnwidth
    End Function

    ''' <summary>
    ''' Replaces the number after the last underscore in gridname with newgridIndex; for example,
    ''' "grid_2" with 5 gives "grid_5". An equal index returns gridname unchanged. A tail after the
    ''' last underscore, or a whole name without one, that CInt cannot convert is logged, and an
    ''' empty string is returned.
    ''' </summary>
    Public Function getArrayGridname(ByVal gridname As String, ByVal newgridIndex As Integer) As String
        getArrayGridname = ""
        Try
            Dim originalGridIndex As Integer

            originalGridIndex = CInt(Mid(gridname, InStrRev(gridname, "_", , CompareMethod.Text) + 1))

            If originalGridIndex <> newgridIndex Then
                getArrayGridname = Mid(gridname, 1, InStrRev(gridname, "_", , CompareMethod.Text))
                getArrayGridname = getArrayGridname & newgridIndex
            Else
                getArrayGridname = gridname
            End If

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "getArrayGridname", False, True)
        End Try
    End Function
End Module
