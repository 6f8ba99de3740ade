' Sends key-up events from the msfgxmlerr grid to the form's shared FormKeyUpEvent handler, and
' hides the lblgtooltip label whenever the mouse moves over the form; each handler logs failures
' through msglog, tagged with its own name.
Partial Friend Class frmSal1
	Inherits System.Windows.Forms.Form
	
	Private Sub msfgxmlerr_KeyUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyUpEvent) Handles msfgxmlerr.KeyUpEvent
		
		On Error GoTo ErrHandler
		FormKeyUpEvent(eventArgs.keyCode, eventArgs.shift)
		If eventArgs.keyCode = 0 Then Exit Sub
		
		Exit Sub
		
ErrHandler: 
		
		msglog(Err.Description & Space(10) & "msfgxmlerr_KeyUpEvent")
	End Sub
	
	Private Sub frmSal1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
		
		Try 
			lblgtooltip.Visible = False
			
		Catch ex As Exception
			
			msglog(Err.Description & Space(10) & "frmSal1_MouseMove")
		End Try
		
		
	End Sub
	
End Class
