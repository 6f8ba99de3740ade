' Handles part of a grid-based data-entry form. It covers one-time cleanup on close, moving
' between sub-table rows, laying out the toolbar icons, saving the current file as a separate
' child file, jumping to a return-type cell, and routing Tab from the input textbox. Most methods
' act on the grid chosen by the shared gridid and the shared rowsel/colsel selection. They pass
' key codes to the grid key handlers to open sub-windows or editors. Errors are logged through
' msglog with the method name instead of being raised.
Imports Microsoft.VisualBasic.PowerPacks
Imports TelvaNix.modFunction
Imports TelvaNix.filemodule
Imports TelvaNix.modDeclaration
Imports TelvaNix.ModMain
Imports TelvaNix.modFunction2
Imports TelvaNix.ModQM
Imports System.Math
Imports TelvaNix.ModProcessFormula
Imports TelvaNix.ModXML
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmforms
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The flag isfprmsfrmclosed_forcefully makes the cleanup run once; once it is 1 the handler
    ''' returns at once. The cleanup clears the load flag, removes this form from the loaded-forms
    ''' list and appends a timestamped close record with the main status text to cmbResVal.
    ''' </summary>
    Private Sub frmforms_FormClosed(eventSender As Object, eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'call this function only once
        On Error GoTo ErrHandler
        If isfprmsfrmclosed_forcefully = 1 Then Exit Sub
        isfprmsfrmclosed_forcefully = 1
        IsfrmformsLoad = 0
        Unset_loadedformslist(Me.Name)
        CHKListbox = Nothing
        cmbResVal &= " frmforms_closed: " & frmmain.cmbResStatus.Text & "," & Format(Now, "dd-MMM-yyyy hh:mm:ss tt")
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Form_Unload", False, True)
    End Sub
    ''' <summary>
    ''' Only EndScroll is forwarded, so VScroll1_Change runs once with the final position and not
    ''' for each intermediate thumb move.
    ''' </summary>
    Private Sub VScroll1_Scroll(eventSender As Object, eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll1.Scroll
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll
                VScroll1_Change(eventArgs.NewValue)
        End Select
    End Sub

    ''' <summary>
    ''' Exposes the designer's component container so callers can enumerate the form's non-visual
    ''' components.
    ''' </summary>
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function

    ''' <summary>
    ''' Searches from rowselsub, forward or backward, for the nearest row with nonzero height whose
    ''' columns 11 and 17 are both filled. Going forward, the search stops at a row whose column 0
    ''' holds "+", so it stays inside the current section. Going backward, it runs down to row 0
    ''' with no such stop.
    ''' </summary>
    Public Sub NavigateTo_Subtbl(NextSubtbl As Boolean)

        On Error GoTo ErrHandler
        Dim i As Integer
        Dim fromval As Integer
        Dim toval As Integer
        Dim stepval As Integer
        Dim subitemflag As Boolean
        If NextSubtbl = True Then
            fromval = rowselsub + 1
            toval = MSFGform1(gridid).Rows - 1
            stepval = 1
        ElseIf NextSubtbl = False Then
            fromval = rowselsub - 1
            toval = 0
            stepval = -1
        End If

        ' On a match, i is left at the matching row; e.g. rowselsub 5 going forward with row 7
        ' matching exits with i = 7.
        For i = fromval To toval Step stepval
            If NextSubtbl = True Then
                If InStr(1, Trim(MSFGform1(gridid).get_TextMatrix(i, 0)), "+") > 0 Then
                    Exit For
                End If
            End If
            If MSFGform1(gridid).get_RowHeight(i) > 0 Then
                If Trim(MSFGform1(gridid).get_TextMatrix(i, 11)) <> "" And
                    Trim(MSFGform1(gridid).get_TextMatrix(i, 17)) <> "" Then
                    subitemflag = True
                    Exit For
                End If
            End If
        Next

        If subitemflag = True Then
            ' The found row is selected at column 1, rowsel/colsel are synced and key 122 is
            ' replayed through the grid handler only if returning to the sub-window succeeds.
            If backtosubwindow(MSFGform1(gridid), False) = True Then
                Application.DoEvents()
                MSFGform1(gridid).Row = i
                MSFGform1(gridid).Col = 1
                rowsel = i
                colsel = 1
                MSFGform1_KeyDownEvent(MSFGform1(gridid), New AxwingridCAERPV1.__wingrid_KeyDownEvent(122, 0))
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "NavigateTo_Subtbl", False, True)
    End Sub

    ''' <summary>
    ''' Chains the icons left to right: undo, redo, print, Excel import, delete, tooltip, QM, all on
    ''' undo's Top. Each icon sits 400 twips past the previous one's right edge when that one is
    ''' visible; otherwise it takes the previous one's Left, so a hidden icon leaves no gap.
    ''' Example: undo at Left 10 px, 20 px wide and visible puts redo at 30 px plus 400 twips
    ''' converted to pixels.
    ''' </summary>
    Public Sub setPosof_all_icons()
        On Error GoTo ErrHandler
        ImgRedo.Top = ImgUndo.Top
        picprint.Top = ImgUndo.Top
        picExcelImport.Top = ImgUndo.Top
        picdelete.Top = ImgUndo.Top
        cmdTooltip.Top = ImgUndo.Top
        Pic_QM.Top = ImgUndo.Top
        If ImgUndo.Visible = True Then
            ImgRedo.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgUndo.Left) + VB6.PixelsToTwipsX(ImgUndo.Width) + 400))
        Else
            ImgRedo.Left = ImgUndo.Left
        End If
        If ImgRedo.Visible = True Then
            picprint.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ImgRedo.Left) + VB6.PixelsToTwipsX(ImgRedo.Width) + 400))
        Else
            picprint.Left = ImgRedo.Left
        End If
        If picprint.Visible = True Then
            picExcelImport.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picprint.Left) + VB6.PixelsToTwipsX(picprint.Width) + 400))
        Else
            picExcelImport.Left = picprint.Left
        End If
        If picExcelImport.Visible = True Then
            picdelete.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picExcelImport.Left) + VB6.PixelsToTwipsX(picExcelImport.Width) + 400))
        Else
            picdelete.Left = picExcelImport.Left
        End If
        If picdelete.Visible = True Then
            cmdTooltip.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(picdelete.Left) + VB6.PixelsToTwipsX(picdelete.Width) + 400))
        Else
            cmdTooltip.Left = picdelete.Left
        End If
        If cmdTooltip.Visible = True Then
            Pic_QM.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdTooltip.Left) + VB6.PixelsToTwipsX(cmdTooltip.Width) + 400))
        Else
            Pic_QM.Left = cmdTooltip.Left
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "setPosof_all_icons", False, True)
    End Sub

    ''' <summary>
    ''' An empty name from show_createnewfilemsg cancels. Otherwise any open handle is closed (-120
    ''' marks none open), a new key is generated, the current file is copied to the new path, and
    ''' another telvanix.exe instance is started with the parent file, child file, child key and
    ''' file type.
    ''' </summary>
    Public Sub saveseparatefile(ByVal filetype As String)
        On Error GoTo ErrHandler
        Dim c As String
        Dim tempfile As String
        Dim ChildufnEN As String
        tempfile = ""
        Call show_createnewfilemsg(filetype, tempfile)
        If tempfile = "" Then Exit Sub
        If openfnumber <> -120 Then
            FileClose(openfnumber)
            openfnumber = -120
        End If
        c = ""
        ChildufnEN = key_gen(c)
        CopyFileNew(curfile, tempfile, True, "Toolbar1_ButtonClick", 0)
        CheckAndShell(curdir1 & "\telvanix.exe", "SELF*##Saveparentfile$" & curfile & "|#Childfile$" & pathtosave(tempfile) & "|#ChildUFN$" & ChildufnEN & "|#Filetype$" & filetype & "|", False, AppWinStyle.NormalFocus, -1, "")
        ' Must run before the write to (6,5) below, because it stores the parent path together
        ' with the parent key that is about to be replaced.
        frmmain.msfg1.set_TextMatrix(8, 34, pathtosave(curfile) & "|" & Trim(frmmain.msfg1.get_TextMatrix(6, 5)))
        curfile = tempfile
        frmmain.msfg1.set_TextMatrix(6, 5, ChildufnEN) ' parent msfg
        setflags_forfile_edit(False)
        frmmain.saveselect(False, "", "", False)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "saveseparatefile", False, True)
    End Sub

#Region "  Combo ITR "
    Private Sub SelectupdatedReturnType()
        On Error GoTo ErrHandler
        Dim index, j, setfocusrow, setfocuscol, setfocusgrid As Integer
        set_dof()
        ' The formula result is read as row key, column, grid; e.g. "X,3,2" targets grid 2, column
        ' 3, on the row found by searching column 0 for X.
        Dim sResult As String = get_result_from_formula(frmmain.msfg1, "1.04.01.00.00.00,2,1")
        Dim sData() As String = Split(sResult, ",")
        If sResult = "" Then
            j = -1
        Else
            j = UBound(sData)
        End If
        setfocusgrid = CInt(Val(sData(2)))
        setfocusrow = searchforindex(MSFGform1(setfocusgrid), sData(0), 0, 0, False, 0, "")
        setfocuscol = CShort(sData(1))
        ' Switching grids first lets set_initial_values_in_grid prepare the target grid before its
        ' Row and Col are set.
        If gridid <> setfocusgrid Then set_initial_values_in_grid(setfocusgrid)
        MSFGform1(setfocusgrid).Row = setfocusrow
        MSFGform1(setfocusgrid).Col = setfocuscol
        grid_keydown_event(115, 0, Me, MSFGform1(setfocusgrid), txtinput)
        ' The list match is trimmed and case-insensitive, and the simulated left click applies the
        ' item as if the user had picked it.
        If lstsalaryitems.Visible = True Then
            For index = 0 To lstsalaryitems.Items.Count - 1
                If UCase(Trim(CStr(lstsalaryitems.Items.Item(index)))) = "139(8A) - UPDATED RETURN" Then
                    CType(lstsalaryitems, ListBox).Text = CStr(lstsalaryitems.Items.Item(index))
                    lstsalaryitems_MouseUp(lstsalaryitems, New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 0, 0, 0), False)
                    Exit For
                End If
            Next
        End If
        CType(MSFGform1(setfocusgrid), Control).Focus()

        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "SelectupdatedReturnType", False, True)
    End Sub
#End Region

#Region "  Private Sub txtinput_PreviewKeyDown"
    ''' <summary>
    ''' Tab is sent to the textbox key handler instead of moving focus. The child-window grid
    ''' msfg_fbt is used when it is showing; otherwise the current main grid is used. When iKey
    ''' comes back as 0, Tab is marked as an input key.
    ''' </summary>
    Private Sub txtinput_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtinput.PreviewKeyDown
        Try
            If e.KeyData = Keys.Tab Then
                e.IsInputKey = False
                Dim iKey As Integer
                iKey = e.KeyData
                If (inchildwindow = True) And CType(msfg_fbt, Control).Visible = True Then

                    textbox_KeyPress_event(iKey, Me, msfg_fbt, txtinput)
                Else
                    textbox_KeyPress_event(iKey, Me, MSFGform1(gridid), txtinput)
                End If
                If iKey = 0 Then e.IsInputKey = True

            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "txtinput_PreviewKeyDown", False, True)
        End Try

    End Sub
#End Region

End Class
