' Shows a small progress form that runs report or form generation and then closes itself. On
' activation it either runs the Excel report routines or, when the shared ShowPBar_PaperEret flag
' is 1, hands off to common_FormGen. common_FormGen first checks the Excel sub-table row counts in
' CheckTheExcelANDBlock_RETURN, then calls generate_forms with arguments picked from the public
' fields. The public fields are read during activation, so they need to be set before the form is
' shown. The shared AvoidfrmActivated flag is raised around every self-close so the Activated
' handler does not run again while the form is selected and closed.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmReport
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Passed to generate_forms as the file name; the value "FORM_BILL" (any case) keeps the
    ''' progress frame hidden when form1flag is 0.
    ''' </summary>
    Public filename As String
    ''' <summary>
    ''' "XML" selects dosprn 2 and the XML-only arguments, and "XLS" selects dosprn 3 when form1flag
    ''' is 0. Any other value uses dosprn 0 and the 25,000-row Excel limit.
    ''' </summary>
    Public forms_medium As String
    ''' <summary>
    ''' Nonzero takes the form1 branch of common_FormGen; zero takes the other branch.
    ''' </summary>
    Public form1flag As Byte
    ''' <summary>
    ''' Specialxmlflag and ServicesSelected are forwarded only in the XML path with form1flag 0; the
    ''' other paths pass 0 and -1.
    ''' </summary>
    Public Specialxmlflag As Byte
    Public ServicesSelected As Integer
    ''' <summary>
    ''' advrecreate and AssNamPAN are forwarded only in the XML path with form1flag nonzero.
    ''' </summary>
    Public advrecreate As Boolean
    Public AssNamPAN As String
    ''' <summary>
    ''' ImprtMultShtArryMthd and the json byte below are forwarded only in the XML path with
    ''' form1flag 0.
    ''' </summary>
    Public ImprtMultShtArryMthd As Boolean
    ''for json

    Public json As Byte

    Private Sub frmReport_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        On Error GoTo err123
        ' Re-entrancy guard set by this form's own close sequence.
        If modFunction3.AvoidfrmActivated = 1 Then
            Exit Sub
        End If

        ' Moving from 1 to 2 before generating makes any activation during the long generate_forms
        ' call exit at the ElseIf. common_FormGen puts the flag back to 0 when it finishes.
        If ShowPBar_PaperEret = 1 Then
            ShowPBar_PaperEret = 2
            ProgressBar1.Visible = False
            common_FormGen()
            Exit Sub
        ElseIf ShowPBar_PaperEret = 2 Then
            Exit Sub
        End If
        ' Fits the form around the progress bar with a 300-twip margin in each direction.
        Me.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ProgressBar1.Width) + 300)
        Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(ProgressBar1.Height) + 300)

        ' Both inner branches make the same call, so only specialFBT_flag changes the path taken.
        If specialFBT_flag <> 1 Then
            Call reportinexcel(MSFG_report:=Nothing, ProgressBar1:=Nothing, Page:=0)
        Else
            If special_sw_name <> "WTX" And special_sw_name <> "92E" Then
                Call prepareReportinxl(MDIItax.MSFG_report, ProgressBar1)
            Else
                Call prepareReportinxl(MDIItax.MSFG_report, ProgressBar1)
            End If

        End If
        ' Selecting the form can raise Activated again; the flag makes that run exit at the top.
        AvoidfrmActivated = 1
        If Me.IsHandleCreated = False Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()
        Exit Sub
err123:
        Call msglog(Err.Description & Space(10) & "frmReport_Activate")
    End Sub

	Private Sub frmReport_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error GoTo err123
		
		Exit Sub
err123: 
		Call msglog(Err.Description & Space(10) & "frmReport_Unload")
	End Sub
	
	''' <summary>
	''' Escape only counts while the progress frame is visible. can_pro is then set to True, and
	''' common_FormGen sets it back to False at its end when ExportDataToTDS is 0.
	''' </summary>
	Private Sub frmReport_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		On Error GoTo err123
        If KeyAscii = System.Windows.Forms.Keys.Escape And fraform1.Visible Then
            can_pro = True
            xml_err_view = 0 ' Remove XML Validation Error window when press Escape
        End If
		GoTo EventExitSub
err123: 
		Call msglog(Err.Description & Space(10) & "Form_KeyPress")
EventExitSub:
		' KeyAscii is never changed, so the same character is written back, and Handled is set
		' only when the typed character code was 0.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
    End Sub

    ''' <summary>
    ''' Runs one generate_forms call chosen by form1flag and forms_medium, then hides and closes the
    ''' form. The same teardown runs on success, on a failed Excel check and on error.
    ''' </summary>
    Public Sub common_FormGen()
        Dim scrnvw As Boolean
        Dim redrawSaved As Boolean
        On Error GoTo err123
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        frmmain.Label4.Visible = False
        ' can_pro is left as it is when exporting to TDS or when importall is 8.
        If ExportDataToTDS = 0 And importall <> 8 Then
            can_pro = False
        End If
        frmmain.XlClxn_SwMoreDet = Nothing
        ' validate whether the Excel data to be imported is empty or not
        If CheckTheExcelANDBlock_RETURN() = False Then
            ' A failed Excel check runs the full teardown without generating anything.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            frmmain.Label4.Visible = True
            If ExportDataToTDS = 0 Then
                can_pro = False
            End If
            Me.Visible = False
            MDIItax.Select()
            ShowPBar_PaperEret = 0
            AvoidfrmActivated = 1
            If Me.IsHandleCreated = False Then
                Me.Select()
            End If
            AvoidfrmActivated = 0
            Me.Close()
            Exit Sub
        End If
        ' In the form1 branch the frame stays hidden during ITRMIS recreation.
        If form1flag <> 0 Then
            lblpercent.Text = "0%"

            pbar_frm1(2).Visible = False
            If ITRMISRecreation = False Then
                fraform1.Visible = True
            End If
            Me.Refresh()

            If forms_medium <> "XML" Then

                Call ChangePaperReturnIcon(frmmain.Toolbar(1), "paper.ico", "PaperComp.ico", "PAPERRETURN")

                With frmmain.Toolbar(1).Items
                    ' The e-compliance label and icon appear only when the toolbar tooltip,
                    ' compared without regard to case, is the mandatory e-return text.
                    If UCase(.Item(toolbar_index(frmmain.Toolbar(1), "PAPERRETURN")).ToolTipText) = UCase("Paper return [F8]. e-Return is mandatory(Rule 12)") Then
                        lblecomp.Visible = True
                        PicEcomp.Image = ImageFromFile(curdir1 & "\icons\PaperComp.ico")
                        PicEcomp.Visible = True
                    End If
                End With

                Call generate_forms(filename, pbar_frm1(0), dosprn:=0,
                                    form1flag:=1, bol_clr:=False, Specialxmlflag:=0, ServicesSelected:=-1)
            Else
                Call generate_forms(filename, pbar_frm1(0), 2, 1, False, 0, -1, advrecreate, AssNamPAN)
            End If
            fraform1.Visible = False
        Else

            If UCase(filename) <> "FORM_BILL" And ExportDataToTDS = 0 Then
                fraform1.Visible = True
            End If


            pbar_frm1(1).Visible = False
            pbar_frm1(2).Visible = False
            Me.Refresh()
            If forms_medium <> "XML" Then
                ' Non-XML output uses half the frame's height.
                Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraform1.Height) / 2)
                If forms_medium = "XLS" Then
                    Call generate_forms(filename, pbar_frm1(0), dosprn:=3, form1flag:=0, bol_clr:=False, Specialxmlflag:=0, ServicesSelected:=-1)
                Else
                    Call generate_forms(filename, pbar_frm1(0), dosprn:=0, form1flag:=0, bol_clr:=False, Specialxmlflag:=0, ServicesSelected:=-1)
                End If
            Else
                ' Grid redraw is switched off during generation. redrawSaved lets the error
                ' handler restore it only after it has been saved.
                scrnvw = frmmain.msfgxml.Redraw
                redrawSaved = True
                frmmain.msfgxml.Redraw = False
                Call generate_forms(filename, pbar_frm1(0), 2, 0, False, Specialxmlflag, ServicesSelected, ImprtMultShtArryMthd:=ImprtMultShtArryMthd, json:=json)
                frmmain.msfgxml.Redraw = scrnvw
            End If

        End If
        ' Normal teardown. It resets ShowPBar_PaperEret to 0 so a later activation starts afresh.
        Me.Cursor = System.Windows.Forms.Cursors.Default
        frmmain.Label4.Visible = True
        If ExportDataToTDS = 0 Then
            can_pro = False
        End If
        Me.Visible = False
        MDIItax.Select()
        ShowPBar_PaperEret = 0
        AvoidfrmActivated = 1
        If Me.IsHandleCreated = False Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()
        Exit Sub
' Logs the error and then repeats the teardown, so the form never stays open after a failure.
err123:
        Call msglog(Err.Description & Space(10) & "common_FormGen")
        If redrawSaved Then
            frmmain.msfgxml.Redraw = scrnvw
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        frmmain.Label4.Visible = True
        If ExportDataToTDS = 0 Then
            can_pro = False
        End If
        Me.Visible = False
        MDIItax.Select()
        ShowPBar_PaperEret = 0
        AvoidfrmActivated = 1
        If Me.IsHandleCreated = False Then
            Me.Select()
        End If
        AvoidfrmActivated = 0
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns False to block the import for FORM3CD when the summed row count exceeds the limit or
    ''' a sheet reports an error. Otherwise it returns True, warning first when the estimated time
    ''' is over a minute.
    ''' </summary>
    Public Function CheckTheExcelANDBlock_RETURN() As Boolean
        ' alert of row count and processing time of the Excel import
        Dim argval, getarr() As String
        Dim xlFileName As String
        Dim i, j, errflag_xml, Totalrow, lastrow As Integer
        Dim TotalMsg As String = ""
        Dim NoteMsg As String
        Dim LocalTotalTime As Single
        On Error GoTo err123
        If UCase(frmforms_form_name) = "FORM3CD" Then
            ' Cell (7,17) of msfg1 holds the import arguments; the sub-table names come back
            ' comma-separated.
            argval = getArgColVal("ImportFromXLsubtables", frmmain.msfg1.TextMatrix(7, 17))
            If Trim(argval) <> "" Then
                getarr = Split(argval, ",")
                If argval = "" Then
                    j = -1
                Else
                    j = UBound(getarr)
                End If
                For i = LBound(getarr) To j
                    xlFileName = getArgColVal(getarr(i), frmmain.msfg1.TextMatrix(7, 17))
                    ' The $DataPath$ token is replaced without regard to case, so "$datapath$"
                    ' also matches.
                    xlFileName = Replace(xlFileName, "$DataPath$", data_folder_path, , , CompareMethod.Text)

                    ' errflag_xml is passed to GetTotalRowCount on each pass and checked only
                    ' after the loop.
                    Totalrow = Totalrow + GetTotalRowCount(xlFileName, getarr(i), errflag_xml)
                Next i
                ' Limits and per-row seconds depend on the medium: 25,000 rows at 0.0501 s for
                ' non-XML, 50,000 at 0.03672 s for XML. For example, 20,000 non-XML rows give
                ' about 1002 s.
                If forms_medium <> "XML" Then
                    lastrow = 25000
                    LocalTotalTime = 0.0501 * (Totalrow)
                    NoteMsg = "Note: You can generate e-return for this file as the maximum number of rows allowable in the Excel file in case of e-return is 50,000."
                Else
                    lastrow = 50000
                    LocalTotalTime = 0.03672 * (Totalrow)
                    NoteMsg = ""
                End If
                If Totalrow > lastrow Then
                    Call MsgWelrezo(1541, "RowLimit|NOTE", lastrow & "|" & NoteMsg)
                    ' Clearing the cell discards the import arguments, so the import is not run
                    ' with them.
                    frmmain.msfg1.TextMatrix(7, 17) = ""
                    Return False
                End If
                If errflag_xml <> 0 Then
                    frmmain.msfg1.TextMatrix(7, 17) = ""
                    Return False
                End If
                ' For 1002 s, integer division by 3600 gives 0 hours, so no hour part is added.
                ' 1002 Mod 3600 is 1002, which divided by 60 gives 16, so the message reads 16
                ' minutes.
                If LocalTotalTime > 60 Then
                    If LocalTotalTime \ (60 * 60) > 0 Then
                        TotalMsg = LocalTotalTime \ (60 * 60) & " hour" & IIf(LocalTotalTime \ (60 * 60) > 1, "s", "")
                    End If
                    If (LocalTotalTime Mod (60 * 60)) \ 60 > 0 Then
                        TotalMsg = TotalMsg & " " & (LocalTotalTime Mod (60 * 60)) \ 60 & " minute" & IIf((LocalTotalTime Mod (60 * 60)) \ 60 > 1, "s", "")
                    End If
                    Call MsgWelrezo(1542, "Totaltime", TotalMsg)
                End If

            End If
        End If


        Return True
' After logging, the function ends without a Return and gives False, so common_FormGen closes
' without generating.
err123:
        Call msglog(Err.Description & Space(10) & "CheckTheExcelANDBlock_RETURN")
    End Function

    ''' <summary>
    ''' Exposes the designer's component collection to outside code.
    ''' </summary>
    Public Function FormComponents() As System.ComponentModel.ComponentCollection
        Return components.Components
    End Function


End Class
