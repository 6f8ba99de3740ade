' Declares the fields of a Windows Forms form: a tooltip, a label, five menu items and four
' winhidegrid fields.
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Net.Mail
Imports System.Math
Imports System.Net.Mime.MediaTypeNames
Imports System.ServiceModel
Imports System.Security

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class MDIItax
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' WithEvents lets Handles clauses bind methods to these menu items' events.
    ''' </summary>
    Friend WithEvents _mnuOnlineArrayAis_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _mnuOnlineArrayAis_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_ITRStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_processingStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _mnusubviews_40 As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' These four are Public and lack WithEvents, so other code can reach them, but Handles clauses
    ''' cannot bind to their events.
    ''' </summary>
    Public msfgGlobalConstants As winhidegrid
    Public MsfgMsg As winhidegrid
    Public msfgGSP_Response As winhidegrid
    Public msfgLast100Events As winhidegrid
End Class
