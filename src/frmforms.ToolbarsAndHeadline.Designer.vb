Partial Class frmforms
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents Prg1 As System.Windows.Forms.ProgressBar
	Public WithEvents cmdTooltip As System.Windows.Forms.PictureBox
	Public WithEvents Pic_QM As System.Windows.Forms.PictureBox
	Public WithEvents Pic_Note As System.Windows.Forms.PictureBox
	Public WithEvents lbl_Note As System.Windows.Forms.Label
	Public WithEvents ImgRedo As System.Windows.Forms.PictureBox
	Public WithEvents ImgUndo As System.Windows.Forms.PictureBox
	Public WithEvents linetop As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents lblchild As System.Windows.Forms.Label
	Public WithEvents Lineright As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Linebottom As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Lineleft As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents fradummy As System.Windows.Forms.Panel
	Public WithEvents Lstfbt As WinCheckedListbox
	Public WithEvents _Toolbar1_Button1 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar1_Button2 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar1_Button3 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar1_Button4 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar1_Button5 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar1_Button6 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar1_Button7 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar1_Button8 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar1_Button9 As System.Windows.Forms.ToolStripButton
	Public WithEvents Toolbar1 As System.Windows.Forms.ToolStrip
	Public WithEvents _Toolbar2_Button1 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar2_Button2 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar2_Button3 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar2_Button4 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar2_Button5 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar2_Button6 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar2_Button7 As System.Windows.Forms.ToolStripButton
	Public WithEvents Toolbar2 As System.Windows.Forms.ToolStrip
	Public WithEvents _Toolbar3_Button1 As System.Windows.Forms.ToolStripButton
	Public WithEvents _Toolbar3_Button2 As System.Windows.Forms.ToolStripButton
	Public WithEvents Toolbar3 As System.Windows.Forms.ToolStrip
	Public WithEvents lblxmlhelp As System.Windows.Forms.Label
	Public WithEvents ShXml As Microsoft.VisualBasic.PowerPacks.RectangleShape
	Public WithEvents fraheadline As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents _lblkey_0 As System.Windows.Forms.Label
	Public WithEvents frahead As System.Windows.Forms.Panel
	Public WithEvents txtdummy As System.Windows.Forms.TextBox
#End Region 
End Class
