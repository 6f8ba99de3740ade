' Designer-side partial of a Windows Forms form that declares its controls and form-level working
' fields, then builds and tears down the form. The constructor raises a shared initializing flag
' around InitializeComponent, then runs the manual load routine only when a shared switch in
' modFunction3 is zero. Dispose releases the designer's component container before handing off to
' the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmMIS
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Lst_AssessDetail As WinCheckedListbox
    Public WithEvents cmdcancel As System.Windows.Forms.Button
    Public WithEvents cmdExporttoexcel As System.Windows.Forms.Button
    Public WithEvents Lst_CompDetail As WinCheckedListbox
    Public WithEvents cmbAssessmentyr As System.Windows.Forms.ComboBox
    Public WithEvents lststatus As WinCheckedListbox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Pic_satatus As System.Windows.Forms.PictureBox
    Public WithEvents Pic_Assess_Det As System.Windows.Forms.PictureBox
    Public WithEvents Pic_compDet As System.Windows.Forms.PictureBox
    Public WithEvents Txt_Assesedet_1 As System.Windows.Forms.TextBox
    Public WithEvents Txt_compDet_1 As System.Windows.Forms.TextBox
    Public WithEvents txt_Satus_1 As System.Windows.Forms.TextBox
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents LblAY As System.Windows.Forms.Label
    Public WithEvents LblStat As System.Windows.Forms.Label
    Public WithEvents LblAssDet As System.Windows.Forms.Label
    Public WithEvents LblComp As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Shape1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Public WithEvents Fra_MIS As System.Windows.Forms.Panel
    Public WithEvents cmdadop1 As System.Windows.Forms.Button
    Public WithEvents _Check1_0 As System.Windows.Forms.CheckBox
    Public WithEvents cmdSelectall As System.Windows.Forms.Button
    Public WithEvents cmdSelectnone As System.Windows.Forms.Button
    Public WithEvents cmdselectnonecomp As System.Windows.Forms.Button
    Public WithEvents cmdselectallcomp As System.Windows.Forms.Button
    Public WithEvents _chkcomp_0 As System.Windows.Forms.CheckBox
    Public WithEvents txtNamesearch As System.Windows.Forms.TextBox
    Public WithEvents msfgMISExportData As AxwingridCAERPV1.Axwingrid
    Public WithEvents _Lblchkbox_1 As System.Windows.Forms.Label
    Public WithEvents Sh2 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Public WithEvents _Lblchkbox_0 As System.Windows.Forms.Label
    Public WithEvents Sh1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Public WithEvents lblNamesearch As System.Windows.Forms.Label
    Public WithEvents lblAssessmentyr As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Check1, Lblchkbox and chkcomp are VB6-compatibility control arrays that group controls by
    ''' index, so handlers can address the underscored, number-suffixed controls as array elements.
    ''' </summary>
    Public WithEvents Check1 As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
    Public WithEvents Lblchkbox As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents chkcomp As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
    Public WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer

    ''' <summary>
    ''' Form-level recordset shared by the form's methods; it starts as Nothing until some method of
    ''' the class assigns it.
    ''' </summary>
    Dim rst As ADODB.Recordset
    Dim can_pro As Boolean
    ''' <summary>
    ''' Unsized dynamic arrays, so they stay Nothing until a ReDim or assignment gives them bounds.
    ''' </summary>
    Dim ARR_AssessDetail() As String
    Dim ARR_CompDetail() As String

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        ' The flag is true only while the controls are being created, so code reacting to control
        ' events can tell setup from user action; resetting it afterwards keeps later events from
        ' being ignored.
        filemodule.IsInitializing = True
        InitializeComponent()
        filemodule.IsInitializing = False
        ' Any nonzero switch value skips the load routine, leaving the form built but not loaded.
        If modFunction3.Avoidformloadforvarref = 0 Then form_load_manual()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            ' components may be Nothing when no designer component needed it, so the check avoids
            ' a null call.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whether or not Disposing is true, so the base form always cleans up.
        MyBase.Dispose(Disposing)
    End Sub
End Class
