' Routes online e-challan menu choices and manages the XML error panel. A menu tag selects a
' per-tax routine that fills the shared MDIItax.MSFGforms grid. Depending on the browser check,
' the grid rows are then either packed into a command-line string for LoginToIT_Chrom or written
' to a text file for an external executable. Separately, a detail table gains missing columns on
' demand by probing it with a query, the XML error grid's events are forwarded to shared handlers,
' and the error panel is placed so it does not cover the control that raised the error. Each
' routine logs its errors through msglog instead of raising them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.PowerPacks
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	Public WithEvents Lblerr As System.Windows.Forms.Label
	Public WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
	Public WithEvents fraprogress As System.Windows.Forms.Panel
    ''' <summary>
    ''' strtag selects the challan kind, and pymntchkval = True jumps straight to the payment page.
    ''' samefilename becomes True only when the per-tax routine returns True, and only then is the
    ''' grid, progress panel and file path used; strar receives a numeric code that is implicitly
    ''' converted to a string under Option Strict Off.
    ''' </summary>
    Public Sub mnuOnlineChallanArray_Click_event(ByRef strtag As String, Optional ByVal pymntchkval As Boolean = False)
        On Error GoTo ErrorHandler
        Dim msg As String = ""
        Dim cmdlinematter As String = ""
        Dim filename As String
        Dim exename As String
        Const echallanfeature2 As String = "BlockALL_online_EchallanFeature"
        ' Val returns 0 for blank or non-numeric text, so only a stored value of 1 blocks every
        ' online challan action before anything else runs.
        If Val(GetGlobalConstantValue(echallanfeature2, msg)) = 1 Then
            MsgWelrezo("1112", "", "", "")
            Exit Sub
        End If

        Dim fnvt As New Scripting.FileSystemObject
        Dim strar As String = ""
        Dim Cnt As Integer
        Dim samefilename As Boolean
        Dim chromeCancelled As Boolean
        Dim oldlbl As String
        If pymntchkval = True Then
            LoginToIT_Chrom("ECHALLAN_PAYMENT_ITSITE", "", False, False, "", False, "", False)
            Exit Sub
        End If
        ' The correction and status tags open the browser themselves and leave samefilename False,
        ' so nothing runs after the Select for them; an unrecognised tag does nothing at all.
        Select Case strtag
            Case "E-ADVTAX"
                If mnuadvtaxchallan_Click_event(True) = True Then samefilename = True
                strar = 280
            Case "E-SELF-ASSTAX"
                If mnuselfassesstaxchallan_Click_event(True) = True Then samefilename = True
                strar = 280
            Case "E-FBT-SELF-ASSTAX"
                If mnuFbtSelf_Click_event(True) = True Then samefilename = True
                strar = 283
            Case "E-DIVTAX"
                If mnudivtaxchallan_Click_event(True) = True Then samefilename = True
                strar = 280
            Case "E-REG-ASSTAX"
                If mnuregassesstaxchallan_Click_event(True) = True Then samefilename = True
                strar = 280
            Case "E-WELTAX"
                If mnuWealthtaxchallan_Click_event(True) = True Then samefilename = True
                strar = 282
            Case "E-CHALLANCORRECTION"
                Const echallanfeature4 As String = "ECHALLAN_CRCTN_RQUST"
                If BlockOnlineFeatures(echallanfeature4, "") Then Exit Sub
                If ChromeVersionValid(1, False, False, False, "", False, False, False) Then LoginToIT_Chrom("ECHALLAN_CRCTN_RQUST", "", False, False, "", False, "", False)
            Case "E-CHECKSTATUS"
                Const echallanfeature5 As String = "ECHALLAN_CRCTN_STATUS"
                If BlockOnlineFeatures(echallanfeature5, "") Then Exit Sub
                If ChromeVersionValid(1, False, False, False, "", False, False, False) Then LoginToIT_Chrom("ECHALLAN_CRCTN_STATUS", "", False, False, "", False, "", False)

        End Select
        ' Centres the progress panel on the primary screen. For example, a 1920 px screen and a
        ' 400 px panel give Left = (1920 - 400) / 2 = 760 px; the twips round trip yields the same
        ' value as plain pixel arithmetic.
        If samefilename = True Then
            fraprogress.Visible = True
            ProgressBar2.Visible = True
            fraprogress.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(fraprogress.Width)) / 2)
            fraprogress.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(fraprogress.Height)) / 2)
            oldlbl = Label4.Text
            Label4.Text = "e-Challan is being generated..."
            For Cnt = 0 To MDIItax.MSFGforms.Rows - 1
                MDIItax.MSFGforms.set_TextMatrix(Cnt, 4, "")
            Next
            grid_values_formatting(ProgressBar2, 0, 0, "")

            ' Drops the grid's last column before the rows are read and before grid_to_file writes
            ' the file, so both see one column fewer than the helper produced.
            MDIItax.MSFGforms.Cols = MDIItax.MSFGforms.Cols - 1
            ' chromeCancelled is handed to the check so a user cancellation can be told apart from
            ' a failed check: cancellation cleans up and exits, while a plain failure falls
            ' through to the file-and-executable path below.
            If ChromeVersionValid(1, False, chromeCancelled, False, "", False, False, False) Then
                ' Rows with a blank column 9 are skipped. When column 11 is filled, a row is added
                ' only if column 6 is also filled, and it uses column 11's value; otherwise column
                ' 6's value is used. For example, col9 "A", col11 "", col6 "100" appends
                ' "$A%100$A%".
                For Cnt = 0 To MDIItax.MSFGforms.Rows - 1
                    If Trim(MDIItax.MSFGforms.get_TextMatrix(Cnt, 9)) <> "" Then
                        If Trim(MDIItax.MSFGforms.get_TextMatrix(Cnt, 11)) <> "" Then
                            If Trim(MDIItax.MSFGforms.get_TextMatrix(Cnt, 6)) <> "" Then
                                cmdlinematter = cmdlinematter & "$" & MDIItax.MSFGforms.get_TextMatrix(Cnt, 9) & "%" & MDIItax.MSFGforms.get_TextMatrix(Cnt, 11) & "$" & MDIItax.MSFGforms.get_TextMatrix(Cnt, 9) & "%"
                            End If
                        Else
                            cmdlinematter = cmdlinematter & "$" & MDIItax.MSFGforms.get_TextMatrix(Cnt, 9) & "%" & MDIItax.MSFGforms.get_TextMatrix(Cnt, 6) & "$" & MDIItax.MSFGforms.get_TextMatrix(Cnt, 9) & "%"
                        End If
                    End If
                Next Cnt
                ' Each tag has its own block switch. A blocked feature skips only the browser
                ' call, and the cleanup below still restores the label and clears the grid.
                If UCase(Trim(strtag)) = "E-REG-ASSTAX" Then
                    Const echallanfeature6 As String = "ECHALLAN_REG_ASSTAX"
                    If Not BlockOnlineFeatures(echallanfeature6, "") Then LoginToIT_Chrom("ECHALLAN_REG_ASSTAX", cmdlinematter, False, False, "", False, "", False)
                ElseIf UCase(Trim(strtag)) = "E-SELF-ASSTAX" Then
                    Const echallanfeature7 As String = "ECHALLAN_SELF_ASSTAX"
                    If Not BlockOnlineFeatures(echallanfeature7, "") Then
                        ' Appends a SHOW_SA_NOTE flag of YES when the SURCHARGE_EXIST formula
                        ' evaluated against msfg1 gives "Y", and NO for any other result.
                        If Trim(UCase(get_result_from_formula(msfg1, GetGlobalConstantValue("SURCHARGE_EXIST", "")))) = "Y" Then
                            cmdlinematter = cmdlinematter & ChromeCmdlineformat("YES", "SHOW_SA_NOTE", "")
                        Else
                            cmdlinematter = cmdlinematter & ChromeCmdlineformat("NO", "SHOW_SA_NOTE", "")
                        End If
                        LoginToIT_Chrom("ECHALLAN_SELF_ASSTAX", cmdlinematter, False, False, "", False, "", False)
                    End If
                Else
                    Const echallanfeature3 As String = "ECHALLAN"
                    If Not BlockOnlineFeatures(echallanfeature3, "") Then LoginToIT_Chrom("ECHALLAN", cmdlinematter, False, False, "", False, "", False)
                End If
                ' Restores the panel and label and clears the grid, then exits so the browser path
                ' never also writes the file or starts the executable.
                ProgressBar2.Visible = False
                fraprogress.Visible = False
                Label4.Text = oldlbl
                cleargrid(MDIItax.MSFGforms)
                Exit Sub
            ElseIf chromeCancelled = True Then
                ProgressBar2.Visible = False
                fraprogress.Visible = False
                Label4.Text = oldlbl
                cleargrid(MDIItax.MSFGforms)
                Exit Sub
            End If

            ' Reached only when the browser check fails without cancellation. The file path, strar
            ' and the name text are joined with ">", and the user path with curdir1 removed
            ' (case-insensitive) is prefixed with "$%". For example, with C:\App\U1 and C:\App
            ' this gives "\U1$%C:\App\U1\Echallan.txt>280>name".
            filename = CurUserAPPpath & "\Echallan.txt"

            grid_to_file(MDIItax.MSFGforms, filename)
            ProgressBar2.Visible = False
            fraprogress.Visible = False
            Label4.Text = oldlbl
            filename = Trim(filename) & ">" & strar & ">" & txtname(0).Text

            filename = Replace(CurUserAPPpath, curdir1, "", 1, -1, CompareMethod.Text) & "$%" & filename
            ' The executable's short path contains no spaces, so Shell does not split its own path
            ' into several arguments.
            exename = fnvt.GetFile(curdir1 & "\Echallan.exe").ShortPath
            ' Shell returns without waiting, and the grid is cleared right after, so the external
            ' program has to read its data from Echallan.txt.
            Shell(exename & " " & filename, AppWinStyle.NormalFocus)
            cleargrid(MDIItax.MSFGforms)
        End If
        fnvt = Nothing
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineChallanArray_Click_event", False, True)
    End Sub
    ''' <summary>
    ''' The clicked menu item's index gives its Tag, which becomes strtag; the internet-related
    ''' checks run after the challan action returns.
    ''' </summary>
    Public Sub mnuOnlineChallanArray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOnlineChallanArray.Click
        Dim Index As Integer = mnuOnlineChallanArray.GetIndex(eventSender)
        On Error GoTo ErrorHandler
        mnuOnlineChallanArray_Click_event(mnuOnlineChallanArray(Index).Tag, False)
        CheckAndCallInternetRelatedProcess(False)
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "mnuOnlineChallanArray_Click", False, True)
    End Sub
    ''' <summary>
    ''' Probes the detail table by selecting one column. If that query fails with the specific error
    ''' number tested below, the matching columns are added. Otherwise the probe recordset is closed
    ''' and nothing changes.
    ''' </summary>
    Private Sub coladdtoemployeeMDB(ByRef concol As ADODB.Connection, Optional ByRef CIT As Boolean = False)
        On Error GoTo addcols
        Dim rs As New ADODB.Recordset
        If CIT = False Then
            rs.Open("select Q1 from detail order by id", concol, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Else
            rs.Open("select CIT_Address from detail order by id", concol, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        End If

        rs.Close()
        rs = Nothing
        Exit Sub
addcols:
        ' Only the probed column is tested, so finding Q1 (or CIT_Address) is taken to mean the
        ' whole group of columns already exists. Any other error number is logged by its number
        ' only.
        If Err.Number = -2147217904 Then
            If CIT = False Then
                concol.Execute("alter table detail add Q1 memo NULL,Q2 memo NULL,Q3 memo NULL,Q4 memo NULL")
            Else
                concol.Execute("alter table detail add CIT_Address memo NULL,CIT_City text(50) NULL,CIT_Pincode text(10) NULL")
            End If

        Else
            msglog(Err.Number & Space(10) & "coladdtoemployeeMDB", False, True)
        End If
        close_recordsetcommon(rs, 0, 0, True)
    End Sub
    Private Sub MSFGXmlerr_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgxmlerr.DblClick
        On Error GoTo ErrorHandler
        ' Passes this form and the XML error grid to the shared double-click handler, so the
        ' behaviour lives outside this form.
        msfgerr_doubleclickevent(Me, msfgxmlerr)
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "MSFGXMLerr_DblClick", False, True)
    End Sub
    Private Sub MSFGXmlerr_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgxmlerr.EnterCell
        On Error GoTo ErrorHandler
        MSFGXMLerr_EnterCellevent(Me, msfgxmlerr)
        Exit Sub
ErrorHandler:
        msglog(Err.Description & Space(10) & "MSFGXMLerr_EnterCell", False, True)
    End Sub
    ''' <summary>
    ''' topscr is the bottom edge, in twips, of the first non-Nothing control in the order text box,
    ''' combo, list, check box, and stays 0 when none is given. cmbxmlerr is typed Object, so its
    ''' Top and Height are late-bound.
    ''' </summary>
    Sub XmlError_grd_location_set(Optional ByVal txtxmlerr As TextBox = Nothing, Optional ByVal cmbxmlerr As Object = Nothing, Optional ByVal lstxmlerr As WinListBox = Nothing, Optional ByVal chkxmlerr As CheckBox = Nothing)
        On Error GoTo xmlerror
        Dim scr As Integer
        Dim topscr As Integer
        ' scr is the lowest bottom edge that still leaves room for the panel plus a 1000 twip
        ' margin. At 15 twips per pixel, a 768 px screen and a 150 px panel give 11520 - 2250 -
        ' 1000 = 8270.
        scr = VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Fraerr.Height) - 1000
        If Not txtxmlerr Is Nothing Then
            topscr = VB6.PixelsToTwipsY(txtxmlerr.Top) + VB6.PixelsToTwipsY(txtxmlerr.Height)
        ElseIf Not cmbxmlerr Is Nothing Then
            topscr = VB6.PixelsToTwipsY(cmbxmlerr.Top) + VB6.PixelsToTwipsY(cmbxmlerr.Height)
        ElseIf Not lstxmlerr Is Nothing Then
            topscr = VB6.PixelsToTwipsY(lstxmlerr.Top) + VB6.PixelsToTwipsY(lstxmlerr.Height)
        ElseIf Not chkxmlerr Is Nothing Then
            topscr = VB6.PixelsToTwipsY(chkxmlerr.Top) + VB6.PixelsToTwipsY(chkxmlerr.Height)
        End If
        Me.Lblerr.Top = VB6.TwipsToPixelsY(50)
        ' A control ending below scr switches to a wide layout: the panel spans the screen less
        ' 800 twips, starts 200 twips in, and sits 100 twips above pictooltip; otherwise
        ' set_error_frame positions it.
        If topscr > scr Then
            Me.Fraerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - 800)
            Me.Fraerr.Left = VB6.TwipsToPixelsX(200)
            Me.Fraerr.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.pictooltip.Top) - 100 - VB6.PixelsToTwipsY(Me.Fraerr.Height))
            Me.msfgxmlerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Fraerr.Width) - 200)
            Me.msfgxmlerr.Left = VB6.TwipsToPixelsX(100)
            ' Buttons 1 and 0 line up on the label's row, right-aligned with 100 twip gaps.
            ' Buttons 4, 3 and 2 share button 2's top and also pack leftwards from the right edge.
            Me.cmdErrorWindow(1).Top = Me.Lblerr.Top
            Me.cmdErrorWindow(0).Top = Me.Lblerr.Top
            Me.cmdErrorWindow(1).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Fraerr.Width) - VB6.PixelsToTwipsX(Me.cmdErrorWindow(1).Width) - 100)
            Me.cmdErrorWindow(0).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.cmdErrorWindow(1).Left) - VB6.PixelsToTwipsX(Me.cmdErrorWindow(0).Width) - 100)
            Me.cmdErrorWindow(2).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Fraerr.Width) - VB6.PixelsToTwipsX(Me.cmdErrorWindow(2).Width) - 100)
            Me.cmdErrorWindow(3).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.cmdErrorWindow(2).Left) - VB6.PixelsToTwipsX(Me.cmdErrorWindow(3).Width) - 100)
            Me.cmdErrorWindow(3).Top = Me.cmdErrorWindow(2).Top
            Me.cmdErrorWindow(4).Top = Me.cmdErrorWindow(2).Top
            Me.cmdErrorWindow(4).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.cmdErrorWindow(3).Left) - VB6.PixelsToTwipsX(Me.cmdErrorWindow(4).Width) - 100)
            ' The border shape is one unit smaller than the panel in each direction, so its edges
            ' stay inside the panel's area.
            Me._Shape_3.Left = 0
            Me._Shape_3.Top = 0
            Me._Shape_3.Width = Me.Fraerr.Width - 1
            Me._Shape_3.Height = Me.Fraerr.Height - 1
            Me.Fraerr.Visible = True
            Me.Fraerr.BringToFront()
            ' Hiding and reshowing the grid makes it redraw after the panel was moved and resized.
            If msfgxmlerr.Visible = True Then
                msfgxmlerr.Visible = False
                msfgxmlerr.Visible = True
            End If
        Else
            set_error_frame(Me, _Shape_3)
        End If
        ' Both layouts end with button 1 matched to button 0's height and the label centred
        ' horizontally in the panel.
        Me.cmdErrorWindow(1).Height = Me.cmdErrorWindow(0).Height
        Me.Lblerr.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Me.Fraerr.Width) - VB6.PixelsToTwipsX(Me.Lblerr.Width)) / 2)


        Exit Sub
xmlerror:
        msglog(Err.Description & Space(10) & "XmlError_grd_location_set", False, True)
    End Sub
End Class
