' Runs a modal Find dialog over a late-bound grid object. fndshow stores the grid, start row and
' match-column text in fields, optionally saves and clears the grid's FocusRect, then blocks in
' ShowDialog. Each Find click passes that stored state to ModFilter.find. Closing saves the
' options through ModFilter.frmfindqueryunload and restores FocusRect. The IsFrmFindLoad flag, set
' by form_load_manual and cleared in FormClosed, keeps setup to once per open.
Imports Microsoft.VisualBasic.PowerPacks
Partial Friend Class FrmFind
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set only by fndshow and set to Nothing once ShowDialog returns or fndshow fails.
    ''' </summary>
    Dim MsfgFind As Object
    Dim StartrowForFind As Integer
    Dim MatchColumnStr As String
    ''' <summary>
    ''' -1 means no FocusRect value has been saved, so FormClosing leaves the grid alone.
    ''' </summary>
    Dim FocusRectTmp As Integer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        IsInitializing = True
        InitializeComponent()
        IsInitializing = False
        ' The Load handler calls form_load_manual again, but the IsFrmFindLoad guard cuts the
        ' second call short after registration.
        If Avoidformloadforvarref = 0 Then form_load_manual()
    End Sub

    Private Sub cmdclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdclose.Click
        On Error GoTo cmdClose_Click_eh
        ' Closing through Close raises FormClosing, so the search options are saved and FocusRect
        ' restored.
        fndclose(Me)
        Exit Sub
cmdClose_Click_eh:
        msglog(Err.Description & Space(10) & "cmdClose_Click_eh", False, True)
    End Sub

    Private Sub cmdFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFind.Click
        On Error GoTo cmdFind_Click_eh

        ModFilter.find(MsfgFind, txtFind, chkMatch, chkCell, cmbSearch, StartrowForFind, MatchColumnStr)

        Exit Sub

cmdFind_Click_eh:
        msglog(Err.Description & Space(10) & "cmdFind_Click", False, True)
    End Sub

    Public Sub FrmFind_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo Form_Load_eh
        Call form_load_manual()

        Exit Sub

Form_Load_eh:
        msglog(Err.Description & Space(10) & "Form_Load", False, True)
    End Sub

    Private Sub txtFind_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFind.Enter
        On Error GoTo txtFind_GotFocus_eh

        ModFilter.txtfindgotfocus(txtFind)
        Exit Sub

txtFind_GotFocus_eh:
        msglog(Err.Description & Space(10) & "txtFind_GotFocus", False, True)
    End Sub

    Private Sub FrmFind_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The event values are copied into locals because frmfindqueryunload takes ByRef arguments
        ' and CloseReason must become an Integer.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        On Error GoTo Form_QueryUnload_eh
        Dim UnloadMode1 As Integer
        UnloadMode1 = UnloadMode

        ModFilter.frmfindqueryunload(Cancel, UnloadMode1, txtFind, cmbSearch, chkMatch, chkCell)
        UnloadMode = CType(UnloadMode1, System.Windows.Forms.CloseReason)

        ' Restores only when fndshow saved a value; the -1 check covers the case where
        ' FocusRectTmp was never overwritten.
        If GST_Software = 1 And FocusRectTmp <> -1 Then   'To reset back to original focus rectangle property value. 
            MsfgFind.FocusRect = FocusRectTmp
        End If

        eventArgs.Cancel = Cancel
        Exit Sub

Form_QueryUnload_eh:
        msglog(Err.Description & Space(10) & "Form_QueryUnload", False, True)
        ' Cancel is still written back on failure, so a cancel set before the error takes effect.
        eventArgs.Cancel = Cancel
    End Sub

    Public Sub fndclose(ByRef findfrm As Object)
        On Error GoTo fndclose_eh

        If findfrm.IsHandleCreated = False Then
            findfrm.Select()
        End If
        findfrm.Close()

        Exit Sub
fndclose_eh:
        msglog(Err.Description & Space(10) & "fndclose", False, True)
    End Sub

    Public Sub fndshow(ByRef FrmFind As Object, ByRef msfg As Object, Optional ByRef strrow As Integer = 1, Optional ByRef MatchCols As String = "")
        On Error GoTo fndshow_eh

        If IsFormLoaded("FrmFind", "") = False Then
            FrmFind.form_load_manual()
        End If
        MsfgFind = msfg
        StartrowForFind = strrow
        ' For example, " col1 " is stored as "COL1".
        MatchColumnStr = UCase(Trim(MatchCols))
        If GST_Software = 1 Then
            FocusRectTmp = MsfgFind.FocusRect
            MsfgFind.FocusRect = wingridCAERPV1.FlexFocusRectConstants.flexFocusNone   'To avoid main grid focus when find window is active.
        End If

        ' ShowDialog blocks until the dialog closes, so MsfgFind stays set for every Find click in
        ' this session.
        FrmFind.ShowDialog()
        ' FormClosed removes the name from the loaded-forms list, so a closed dialog is disposed
        ' here.
        If IsFormLoaded("FrmFind", "") = False Then
            FrmFind.Dispose()
        End If
        MsfgFind = Nothing

        Exit Sub
fndshow_eh:
        msglog(Err.Description & Space(10) & "fndshow", False, True)
        MsfgFind = Nothing
    End Sub

    Private Sub FrmFind_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error GoTo Form_Unload_eh
        ' Clearing the flag lets the next form_load_manual call run the full setup again.
        IsFrmFindLoad = 0
        Unset_loadedformslist(Me.Name)

        Exit Sub

Form_Unload_eh:
        msglog(Err.Description & Space(10) & "Form_Unload", False, True)
    End Sub
    Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function
    Public Sub form_load_manual()
        On Error GoTo frmfind_form_load_manual_eh
        ' Registration comes before the guard, so the form is recorded even when the setup below
        ' is skipped.
        set_loadedformslist(Me.Name)
        txtFind.AutoSize = False : txtReplace.AutoSize = False

        If IsFrmFindLoad = 1 Then
            Exit Sub
        End If
        IsFrmFindLoad = 1
        txtFind.AutoSize = False
        ' 1440 twips make an inch, so at 96 dpi a pixel is 15 twips: 330 twips gives 22 pixels and
        ' 300 gives 20.
        txtFind.Height = Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(330)
        txtReplace.Height = Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(300)
        ' Resets the sentinel at each full setup so a value left from an earlier open is not
        ' restored.
        FocusRectTmp = -1

        ModFilter.frmfindload(cmbSearch, txtFind)
        InitFrmfind(chkMatch, chkCell, cmbSearch)
        Me.CenterToScreen()
        ' If the icon file is missing, the error jumps to the handler after the rest of the setup
        ' has already run.
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico7ico.ico")

        Exit Sub
frmfind_form_load_manual_eh:
        msglog(Err.Description & Space(10) & "frmfind_form_load_manual", False, True)
    End Sub

    ' The search options as last left (saved by frmfindqueryunload): direction, match case and
    ' entire cell.
    Private Sub InitFrmfind(ByVal chkMatch As CheckBox, ByVal chkCell As CheckBox, ByVal cmbSearch As ComboBox)
        ' Val returns 0 for non-numeric text, and an index outside the item range leaves the
        ' selection as it is: a stored 5 with three items is ignored.
        Dim i As Integer = CInt(Val(GetSetting("TelvaNix", "Find", "cmbSearch", "0")))
        If i >= 0 And i < cmbSearch.Items.Count Then cmbSearch.SelectedIndex = i
        ' The stored number is cast straight to CheckState: 0 is unchecked, 1 checked, 2
        ' indeterminate.
        chkMatch.CheckState = CInt(Val(GetSetting("TelvaNix", "Find", "MatchCase", "0")))
        chkCell.CheckState = CInt(Val(GetSetting("TelvaNix", "Find", "EntireCell", "0")))
    End Sub

    Private Sub cmbSearch_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbSearch.MouseWheel

        Try

            ' The wheel event is handed to the shared handler with the combo box and the original
            ' arguments.
            modFunction4.cmb_mousewheel_event(Me.cmbSearch, sender, e)

        Catch ex As Exception

            msglog(Err.Description & Space(10) & "cmbSearch_MouseWheel", False, True)

        End Try

    End Sub


End Class
