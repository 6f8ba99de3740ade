' Loads, saves and deletes employer records in the detail table for a Form 16 screen, and handles
' the form's close, activation, key, load and resize events. The cmbmasterrec list holds a blank
' placeholder at position 0 and one entry per record, with the record id as item data. Selecting
' an entry fills the text boxes and the MSFGform16 grid, and cmdupdate_Click writes them back. The
' skip_cmb flag lets set_cmb and cmdupdate_Click change the selection without reloading the
' fields. The grid's columns 3, 4 and 5 are stored as vbCrLf-joined text in bsr_code, grid_date
' and grid_bank.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmform16
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the screen from the chosen detail row, or blanks it when the placeholder at index 0 is
    ''' chosen, then renumbers the grid rows and disables cmdupdate so the freshly loaded values
    ''' count as unchanged.
    ''' </summary>
    Private Sub cmbmasterrec_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbmasterrec.SelectedIndexChanged
        On Error GoTo errorhandler
        'if skip is true then the event should come out 'the function should come out
        Dim j As Integer
        Dim rsmaster As ADODB.Recordset

        ' A caller that changes the selection in code sets skip_cmb first; the flag is cleared
        ' here so only that one change is ignored.
        If skip_cmb = True Then
            skip_cmb = False
            Exit Sub
        End If

        rsmaster = New ADODB.Recordset
        ' The record is found by the id stored as item data on the selected combo entry.
        rsmaster.Open("select * from detail where id=" & CStr(VB6.GetItemData(cmbmasterrec, cmbmasterrec.SelectedIndex)), conemp, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

        Dim strQstr1, strQstr2, strQstr3 As String
        Dim strQ1, strQ2, strQ3, chqno As String
        Dim ptrQ1, ptrQ2, ptrQ3, ptrchqno As Integer

        Dim k As Short
        If cmbmasterrec.SelectedIndex = 0 Then
            For k = 0 To txtemployernam.Count() - 1
                ' Text box 5 is left alone both here and when the record is saved.
                If k <> 5 Then
                    txtemployernam.Item(k).Text = ""
                End If
            Next
            For k = 0 To txtCIT.Count() - 1
                txtCIT.Item(k).Text = ""
            Next

            txtQ1.Text = ""
            txtQ2.Text = ""
            txtQ3.Text = ""
            txtQ4.Text = ""


            MSFGform16.Clear()
            initsetting(MSFGform16)
            ' Clearing the grid and setting two rows leaves the header row plus one blank data
            ' row.
            MSFGform16.Rows = 2
            cmddelete.Enabled = False
        Else
            If Not (rsmaster.EOF And rsmaster.BOF) Then
                If rsmaster.EOF = False Then
                    ' Text boxes map to detail columns by position: text box k shows Fields(k).
                    For k = 0 To txtemployernam.Count() - 1
                        If k <> 5 Then
                            If IsDBNull(rsmaster.Fields(k).Value) = False Then
                                txtemployernam.Item(k).Text = rsmaster.Fields(k).Value
                            Else
                                txtemployernam.Item(k).Text = ""
                            End If
                        End If
                    Next
                    txtQ1.Text = IIf(IsDBNull(rsmaster.Fields("Q1").Value), "", rsmaster.Fields("Q1").Value)
                    txtQ2.Text = IIf(IsDBNull(rsmaster.Fields("Q2").Value), "", rsmaster.Fields("Q2").Value)
                    txtQ3.Text = IIf(IsDBNull(rsmaster.Fields("Q3").Value), "", rsmaster.Fields("Q3").Value)
                    txtQ4.Text = IIf(IsDBNull(rsmaster.Fields("Q4").Value), "", rsmaster.Fields("Q4").Value)

                    For k = 0 To txtCIT.Count() - 1
                        txtCIT.Item(k).Text = ""
                    Next

                    If IsDBNull(rsmaster.Fields("CIT_Address").Value) = False Then txtCIT.Item(0).Text = rsmaster.Fields("CIT_Address").Value
                    If IsDBNull(rsmaster.Fields("CIT_City").Value) = False Then txtCIT.Item(1).Text = rsmaster.Fields("CIT_City").Value
                    If IsDBNull(rsmaster.Fields("CIT_Pincode").Value) = False Then txtCIT.Item(2).Text = rsmaster.Fields("CIT_Pincode").Value

                    ' fill the grid
                    ' *********************
                    MSFGform16.Clear()
                    initsetting(MSFGform16)
                    MSFGform16.Rows = 2

                    If IsDBNull(rsmaster.Fields("grid_date").Value) = True Then
                        strQstr1 = ""
                        ptrQ1 = 0
                    Else
                        strQstr1 = rsmaster.Fields("grid_date").Value
                        ptrQ1 = 1
                    End If


                    If IsDBNull(rsmaster.Fields("grid_bank").Value) = True Then
                        strQstr2 = " "
                        ptrQ2 = 0
                    Else
                        strQstr2 = rsmaster.Fields("grid_bank").Value
                        ptrQ2 = 1
                    End If

                    If IsDBNull(rsmaster.Fields("bsr_code").Value) = True Then
                        strQstr3 = " "
                        ptrQ3 = 0
                    Else
                        strQstr3 = rsmaster.Fields("bsr_code").Value
                        ptrQ3 = 1
                    End If

                    If IsDBNull(rsmaster.Fields("chq_no").Value) = True Then
                        chqno = " "
                        ptrchqno = 0
                    Else
                        chqno = rsmaster.Fields("chq_no").Value
                        ptrchqno = 1
                    End If


                    j = 1 ' fixed
                    ' Each pass fills grid row j from every column that still has text. Example:
                    ' grid_date "01/04" & vbCrLf & "15/05" gives "01/04" in row 1 (the break is at
                    ' 6, so 5 characters, and the pointer moves to 8) and "15/05" in row 2, then
                    ' the pointer drops to 0. The loop ends once all three pointers are 0, so the
                    ' longest column sets the row count.
                    Do While (ptrQ1 <> 0 Or ptrQ2 <> 0 Or ptrQ3 <> 0) ' empty row is accepted
                        MSFGform16.Rows = j + 1
                        Dim pos As Integer
                        '/////// DATE THE CURRENT COLUMN INCLUDES DATES
                        If ptrQ1 <> 0 Then
                            pos = 4
                            If InStr(ptrQ1, strQstr1, vbCrLf) > 0 Then
                                MSFGform16.set_TextMatrix(j, pos, Mid(strQstr1, ptrQ1, InStr(ptrQ1, strQstr1, vbCrLf) - ptrQ1))
                                ptrQ1 = InStr(ptrQ1, strQstr1, vbCrLf) + 2
                            Else
                                MSFGform16.set_TextMatrix(j, pos, Mid(strQstr1, ptrQ1))
                                ptrQ1 = 0
                            End If

                        End If
                        If ptrQ2 <> 0 Then
                            pos = 5
                            If InStr(ptrQ2, strQstr2, vbCrLf) > 0 Then
                                MSFGform16.set_TextMatrix(j, pos, Mid(strQstr2, ptrQ2, InStr(ptrQ2, strQstr2, vbCrLf) - ptrQ2))
                                ptrQ2 = InStr(ptrQ2, strQstr2, vbCrLf) + 2
                            Else
                                MSFGform16.set_TextMatrix(j, pos, Mid(strQstr2, ptrQ2))
                                ptrQ2 = 0
                            End If

                        End If
                        If ptrQ3 <> 0 Then
                            pos = 3
                            If InStr(ptrQ3, strQstr3, vbCrLf) > 0 Then
                                MSFGform16.set_TextMatrix(j, pos, Mid(strQstr3, ptrQ3, InStr(ptrQ3, strQstr3, vbCrLf) - ptrQ3))
                                ptrQ3 = InStr(ptrQ3, strQstr3, vbCrLf) + 2
                            Else
                                MSFGform16.set_TextMatrix(j, pos, Mid(strQstr3, ptrQ3))
                                ptrQ3 = 0
                            End If

                        End If
                        j = j + 1

                    Loop
                    ' fill the grid
                    ' *********************
                End If
                ' Delete is only offered when an actual record has been loaded.
                cmddelete.Enabled = True
            End If
        End If
        slno_change()
        cmdupdate.Enabled = False

        rsmaster.Close()

        Exit Sub
' Logs the error and closes the recordset through close_recordsetcommon.
errorhandler:
        msglog(Err.Description & Space(10) & "cmbmasterrec_Click", False, True)
        close_recordsetcommon(rsmaster, 0, 0, True)
    End Sub

    ''' <summary>
    ''' Writes serial numbers 1, 2, 3 and so on into column 0 of every data row, below the header
    ''' row.
    ''' </summary>
    Private Sub slno_change()

        On Error GoTo errorhandler

        For i = 1 To MSFGform16.Rows - 1
            MSFGform16.set_TextMatrix(i, 0, CStr(i))
        Next
        Exit Sub
errorhandler:
        msglog(Err.Description & Space(10) & "slno_change", False, True)

    End Sub
    ''' <summary>
    ''' form_closed_in_code is set before closing, and AvoidfrmActivated is 1 while Select runs so
    ''' the Activated handler exits straight away.
    ''' </summary>
    Private Sub cmdclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdclose.Click
        On Error GoTo errorhandler

        Dim dont_close_form16 As Boolean
        dont_close_form16 = True
        form_closed_in_code = True
        AvoidfrmActivated = 1

        If Me.IsHandleCreated = False Then Me.Select()
        AvoidfrmActivated = 0
        Me.Close()

        dont_close_form16 = False
        Exit Sub

errorhandler:
        msglog(Err.Description & Space(10) & "cmdclose_Click", False, True)
        ' dont_close_form16 is still True only if Close failed, so the flag is reset to show the
        ' form was not closed by code.
        If dont_close_form16 = True Then
            form_closed_in_code = False
        End If
    End Sub
    ''' <summary>
    ''' Deletes the selected record by its item-data id, removes its combo entry and selects the
    ''' placeholder. That selection goes through cmbmasterrec_SelectedIndexChanged, which blanks the
    ''' fields unless skip_cmb is set.
    ''' </summary>
    Private Sub cmddelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmddelete.Click
        On Error GoTo errorhandler
        conemp.Execute("Delete from detail where id=" & CStr(VB6.GetItemData(cmbmasterrec, cmbmasterrec.SelectedIndex)))
        cmbmasterrec.Items.RemoveAt(cmbmasterrec.SelectedIndex)
        cmbmasterrec.Text = cmbmasterrec.Items(0).ToString
        cmbmasterrec.SelectedIndex = 0

        cmddelete.Enabled = False
        MsgWelrezo("113", "", "", "")
        Exit Sub
errorhandler:
        msglog(Err.Description & Space(10) & "cmddelete_Click", False, True)
    End Sub
    ''' <summary>
    ''' Passes the form name to dataforforms_30 with MDIItax.MSFGforms and conothers; only when that
    ''' returns True does common_click run with the table name.
    ''' </summary>
    Private Sub cmdform16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdform16.Click

        'dispatch requirements
        'form name
        'group - detail no need
        'table name - detail  no need
        'access tble assement no need
        Dim Fname As String
        Dim TName As String

        On Error GoTo errorhandler

        Fname = "Form16"
        TName = "FORM_16"

        'tablename for access and main

        If dataforforms_30(MDIItax.MSFGforms, Fname, conothers, "", False) = False Then
            Exit Sub
        End If
        Call common_click(TName)

        Exit Sub
errorhandler:
        msglog(Err.Description & Space(10) & "cmdform16_Click", False, True)

    End Sub

    ''' <summary>
    ''' Marks row 4 of frmmain.msfg1 as Form16 and copies the first three txtemployernam_16B boxes
    ''' into its columns 10 to 12. No return value is set.
    ''' </summary>
    Public Function form16togrid()

        On Error GoTo errorhandler

        'fill grid form16 first row
        frmmain.msfg1.set_TextMatrix(4, 1, "Form16")


        frmmain.msfg1.set_TextMatrix(4, 10, txtemployernam_16B.Item(0).Text)
        frmmain.msfg1.set_TextMatrix(4, 11, txtemployernam_16B.Item(1).Text)
        frmmain.msfg1.set_TextMatrix(4, 12, txtemployernam_16B.Item(2).Text)

        Exit Function

errorhandler:
        msglog(Err.Description & Space(10) & "form16togrid", False, True)

    End Function
    ''' <summary>
    ''' Works the same way as cmdform16_Click, with the Form16AA form and table names.
    ''' </summary>
    Private Sub cmdform16aa_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdform16aa.Click
        On Error GoTo errorhandler

        Dim Fname As String
        Dim TName As String

        Fname = "Form16AA"
        TName = "FORM_16AA"
        'tablename for access and main 

        If dataforforms_30(MDIItax.MSFGforms, Fname, conothers, "", False) = False Then
            Exit Sub
        End If
        Call common_click(TName)
        Exit Sub
errorhandler:
        msglog(Err.Description & Space(10) & "cmdform16aa_Click", False, True)
    End Sub
    ''' <summary>
    ''' Inserts a new detail row when the placeholder is selected, otherwise edits the selected row,
    ''' copying every field from the screen before calling Update.
    ''' </summary>
    Private Sub cmdupdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdupdate.Click
        On Error GoTo errorhandler

        Dim getid As Integer
        Dim rsmaster As ADODB.Recordset

        Dim i As Integer

        Dim strQstr1, strQstr2, strQstr3, strQstr4 As String
        Dim lineQstr1, lineQstr2, lineQstr3, lineQstr4 As String
        rsmaster = New ADODB.Recordset


        If cmbmasterrec.SelectedIndex = 0 Then
            ' The new id is one more than the highest id, read from the last row when sorted by
            ' id. Example: ids 1, 2 and 7 give 8, and an empty table gives 1.
            rsmaster.Open("select * from detail order by id", conemp, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If Not (rsmaster.EOF And rsmaster.BOF) Then
                rsmaster.MoveLast()
                getid = rsmaster.Fields("id").Value + 1
            Else
                getid = 1
            End If
            rsmaster.AddNew()
            rsmaster.Fields("id").Value = getid
        Else
            rsmaster.Open("select * from detail where id=" & CStr(VB6.GetItemData(cmbmasterrec, cmbmasterrec.SelectedIndex)), conemp, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            getid = rsmaster.Fields("id").Value

        End If


        ' Same positional mapping as when loading: text box i goes to Fields(i).
        For i = 0 To txtemployernam.Count() - 1
            'avoid country code txtemployernam
            If i <> 5 Then rsmaster.Fields(i).Value = txtemployernam.Item(i).Text

        Next

        rsmaster.Fields("Q1").Value = txtQ1.Text
        rsmaster.Fields("Q2").Value = txtQ2.Text
        rsmaster.Fields("Q3").Value = txtQ3.Text
        rsmaster.Fields("Q4").Value = txtQ4.Text

        rsmaster.Fields("CIT_Address").Value = txtCIT.Item(0).Text
        rsmaster.Fields("CIT_City").Value = txtCIT.Item(1).Text
        rsmaster.Fields("CIT_Pincode").Value = txtCIT.Item(2).Text

        ' grid of date
        ' *****************

        lineQstr4 = ""
        lineQstr1 = ""
        lineQstr2 = ""
        lineQstr3 = ""

        ' Rebuilds the three stored column texts by joining the grid rows with vbCrLf, the reverse
        ' of the parsing in cmbmasterrec_SelectedIndexChanged.
        For i = 1 To MSFGform16.Rows - 1
            If i = 1 Then
                lineQstr2 = MSFGform16.get_TextMatrix(i, 3)
                lineQstr4 = MSFGform16.get_TextMatrix(i, 4)
                lineQstr1 = MSFGform16.get_TextMatrix(i, 5)
            Else
                lineQstr2 = lineQstr2 & vbCrLf & MSFGform16.get_TextMatrix(i, 3)
                lineQstr4 = lineQstr4 & vbCrLf & MSFGform16.get_TextMatrix(i, 4)
                lineQstr1 = lineQstr1 & vbCrLf & MSFGform16.get_TextMatrix(i, 5)
            End If
        Next

        ' DBNull is written only when the joined text is empty after trimming spaces. With two or
        ' more rows the vbCrLf separators keep the text non-empty, so text is stored even if every
        ' cell is blank.
        If Trim(lineQstr4) <> "" Then rsmaster.Fields("grid_date").Value = lineQstr4 Else rsmaster.Fields("grid_date").Value = System.DBNull.Value
        If Trim(lineQstr1) <> "" Then rsmaster.Fields("grid_bank").Value = lineQstr1 Else rsmaster.Fields("grid_bank").Value = System.DBNull.Value
        If Trim(lineQstr2) <> "" Then rsmaster.Fields("bsr_code").Value = lineQstr2 Else rsmaster.Fields("bsr_code").Value = System.DBNull.Value

        ' grid of date
        ' *****************

        rsmaster.Update()


        skip_cmb = True 'avoid  leaving combo title blank
        ' A new record gets a combo entry labelled with text box 0 and tagged with its id, and is
        ' then selected; skip_cmb stops that selection from reloading the fields.
        If cmbmasterrec.SelectedIndex = 0 Then ' insert a new item as -1 is selected 'select neew item added
            cmbmasterrec.Items.Add(CType(txtemployernam.Item(0).Text, Object))
            VB6.SetItemData(cmbmasterrec, cmbmasterrec.Items.Count - 1, getid)

            cmbmasterrec.Text = cmbmasterrec.Items(cmbmasterrec.Items.Count - 1).ToString
            cmbmasterrec.SelectedIndex = cmbmasterrec.Items.Count - 1
        End If
        skip_cmb = False

        cmdupdate.Enabled = False
        rsmaster.Close()
        rsmaster = Nothing

        MsgWelrezo("114", "", "", "")
        Exit Sub
errorhandler:
        msglog(Err.Description & Space(10) & "cmdupdate_Click", False, True)

        ' Closes the recordset on any failure, including one raised before Update.
        close_recordsetcommon(rsmaster, 0, 0, True)
    End Sub
    ''' <summary>
    ''' Runs its body once after each load: frmform16_Load sets frmform16_loadcompleted to 1 and
    ''' this handler resets it. It then applies lockform with islocked and focuses the first
    ''' txtemployernam_16B box.
    ''' </summary>
    Private Sub frmform16_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        On Error GoTo errorhandler

        If AvoidfrmActivated = 1 Then Exit Sub

        If frmform16_loadcompleted = 0 Then
            Exit Sub
        End If
        frmform16_loadcompleted = 0

        lockform(Me, islocked)

        txtemployernam_16B.Item(0).Focus()

        txtemployernam_16B.Item(0).SelectionLength = 0




        Exit Sub
errorhandler:
        msglog(Err.Description & Space(10) & "frmform16_Activate", False, True)

    End Sub
    ''' <summary>
    ''' FormKeyPressEvent gets the key code. The cleanup runs whether or not it raises an error,
    ''' writes KeyAscii back into the event, and marks a zero code as handled.
    ''' </summary>
    Private Sub frmform16_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo errorhandler
        FormKeyPressEvent(KeyAscii)
        GoTo cleanup
errorhandler:
        msglog(Err.Description & Space(10) & "frmform16_KeyPress", False, True)
cleanup:

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Runs form_load_manual, sizes the controls once, and only then lets the Activated handler do
    ''' its one-time setup.
    ''' </summary>
    Public Sub frmform16_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo errorhandler


        form_load_manual()

        frmform16_Resize(eventSender, eventArgs)


        frmform16_loadcompleted = 1


        Exit Sub
errorhandler:
        msglog(Err.Description & Space(10) & "frmform16_Load", False, True)
    End Sub
    ''' <summary>
    ''' Refills the combo from the recordset: position 0 gets the blank placeholder, and each record
    ''' adds Fields(0) as text with its id as item data. skip_cmb stays True throughout so the
    ''' selection handler ignores these changes.
    ''' </summary>
    Private Sub set_cmb(ByRef rsmaster As ADODB.Recordset)
        Dim counter As Integer
        On Error GoTo errorhandler
        cmbmasterrec.Items.Clear()
        cmbmasterrec.ResetText()

        ' MoveFirst is skipped on an empty recordset, and the loop then adds nothing past the
        ' placeholder.
        If rsmaster.EOF = False And rsmaster.BOF = False Then
            rsmaster.MoveFirst()
        End If
        counter = 1
        skip_cmb = True
        VB6.SetItemString(cmbmasterrec, 0, " ")
        Do While rsmaster.EOF = False
            skip_cmb = True
            VB6.SetItemString(cmbmasterrec, counter, rsmaster.Fields(0).Value)
            VB6.SetItemData(cmbmasterrec, counter, rsmaster.Fields("id").Value)
            counter = counter + 1
            rsmaster.MoveNext()
        Loop
        skip_cmb = False
        Exit Sub
errorhandler:
        msglog(Err.Description & Space(10) & "set_cmb", False, True)
    End Sub
    ''' <summary>
    ''' Lays out controls for the primary screen width. The static alreadyresizeform16 flag blocks
    ''' nested calls while controls are resized and is cleared on both the normal and the error
    ''' path.
    ''' </summary>
    Private Sub frmform16_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        Static alreadyresizeform16 As Boolean
        On Error GoTo errorhandler
        If Isfrmform16Load = 0 Then Exit Sub
        If filemodule.IsInitializing Then Exit Sub
        If alreadyresizeform16 = True Then Exit Sub

        alreadyresizeform16 = True

        Dim useableRes As Integer

        ' Converting to twips and dividing by twips per pixel gives back the screen width in
        ' pixels, for example 1024.
        useableRes = (VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) \ VB6.TwipsPerPixelX)

        If useableRes <> 640 Then resolutionsetings("FrmForm16", Me, False)


        'Resize the screen
        'this form neet not have average resolution
        If useableRes = 1024 Then

            'hide control
            fradetail.Visible = False
            fra16partB.Visible = False


            Resolution1024()
            fra16partB.Visible = True

        ElseIf useableRes = 800 Then

            ' for msfgform16
            MSFGform16.set_RowHeight(0, 550)
            MSFGform16.set_ColWidth(0, (VB6.PixelsToTwipsX(MSFGform16.Width) - 250) / 23)
            MSFGform16.set_ColWidth(1, (VB6.PixelsToTwipsX(MSFGform16.Width) - 250) / 4.5)
            MSFGform16.set_ColWidth(2, (VB6.PixelsToTwipsX(MSFGform16.Width) - 250) / 7.6)
            MSFGform16.set_ColWidth(3, (VB6.PixelsToTwipsX(MSFGform16.Width) - 250) / 9)
            MSFGform16.set_ColWidth(4, (VB6.PixelsToTwipsX(MSFGform16.Width) - 250) / 7.5)
            MSFGform16.set_ColWidth(5, (VB6.PixelsToTwipsX(MSFGform16.Width) - 250) / 7.7)



        ElseIf useableRes = 1152 Then

            'hide control
            fradetail.Visible = False
            fra16partB.Visible = False

            Resolution1024()


            fra16partB.Visible = True

        ElseIf useableRes = 1280 Then

            fradetail.Visible = False
            fra16partB.Visible = False

            Resolution1024()

            fra16partB.Visible = True

        End If



        alreadyresizeform16 = False
        Exit Sub
errorhandler:
        msglog(Err.Description & "frmform16_Resize", False, True)
        alreadyresizeform16 = False

    End Sub

End Class
