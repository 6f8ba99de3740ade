' Holds the button handlers of a multi-purpose dialog, plus two import helpers: one maps a
' form-number string across the 2016/2017 year boundary, the other reads a converted value from a
' set of parallel recordsets. impcon decides which handlers act and which branch they take.
' Handlers hand results back by writing marker text into cell (1,15) of frmmain.msfg1, or by
' setting frmblankforms_closedfor, IsEsc or cmdGSTCancel.Tag. Most close paths set
' form_closed_in_code before calling Me.Close, and use a local a_mode flag so the error handler
' clears it again only when closing fails.
Partial Friend Class frmblankforms
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the trimmed, upper-cased form number, remapped only when the source year and the
    ''' target year lie on opposite sides of 2016/2017. When importall is 1 it is returned without
    ''' mapping. On error, the untyped return value stays Nothing.
    ''' </summary>
    Function GetNewITRNumForXMLImport(ByVal ITRNum As String, ByVal XML_AY As String, ByVal To_AY As Integer)
        On Error GoTo ErrHandler
        ITRNum = UCase(Trim(ITRNum))
        If importall = 1 Then
            GetNewITRNumForXMLImport = ITRNum
            Exit Function
        End If
        ' Each If/ElseIf chain applies at most one step, so a value is never mapped twice. For
        ' example, "ITR-2" with XML_AY "2017" and To_AY 2016 becomes "ITR-3" and does not go on to
        ' "ITR-4".
        If (Val(XML_AY) >= 2017 And To_AY <= 2016) Then
            If ITRNum = "ITR-2" Then
                ITRNum = "ITR-3"
            ElseIf ITRNum = "ITR-4" Then
                ITRNum = "ITR-4S"
            ElseIf ITRNum = "ITR-3" Then
                ITRNum = "ITR-4"
            End If
        ElseIf Val(XML_AY) <= 2016 And To_AY >= 2017 Then
            If ITRNum = "ITR-2A" Then
                ITRNum = "ITR-2"
            ElseIf ITRNum = "ITR-3" Then
                ITRNum = "ITR-2"
            ElseIf ITRNum = "ITR-4S" Then
                ITRNum = "ITR-4"
            ElseIf ITRNum = "ITR-4" Then
                ITRNum = "ITR-3"
            End If
        End If
        GetNewITRNumForXMLImport = ITRNum
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetNewITRNumForXMLImport", False, True)
    End Function

    ''' <summary>
    ''' Asks the year's formula table which source table holds targetcolName, finds that name in
    ''' tablenamesAry, and reads the column from the recordset at the same index in rstcolor_new.
    ''' The two arrays must therefore be parallel. A null field yields "".
    ''' </summary>
    Private Function GetConvertorValue(ByRef tablenamesAry() As String, ByRef rstcolor_new() As ADODB.Recordset, ByVal conconvertor As ADODB.Connection, ByVal targetcolName As String, ByVal Conditionstr As String, ByVal tablenamesAry_Ubound As Integer) As String
        GetConvertorValue = ""
        On Error GoTo ErrHandler
        Dim i As Integer, j As Integer, tablename_to_search As String
        Dim rstdetail As ADODB.Recordset, sqlstr As String, formulatablename As String
        ' For an AssYear such as "2016-2017", Mid(3,2) gives "16" and Mid(8) gives "17", producing
        ' Formula_1617. Years before 2016 all share one fixed table.
        If ay_First_part >= 2016 Then
            formulatablename = "Formula_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8)
        Else
            formulatablename = "Formula_1516B"
        End If
        ' Single quotes in the column name are doubled to keep the SQL literal intact.
        ' Conditionstr is appended as raw SQL, so callers must pass a complete predicate.
        sqlstr = "select [TableName] from " & formulatablename & " where target_col='" & Replace(targetcolName, "'", "''") & "' and " & Conditionstr
        rstdetail = New ADODB.Recordset
        rstdetail.Open(sqlstr, impc, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        ' DETAILS is used when the formula table has no matching row or its TableName is null.
        tablename_to_search = "DETAILS"
        If rstdetail.EOF = False Then
            If IsDbNull(rstdetail.Fields(0).Value) = False Then tablename_to_search = rstdetail.Fields(0).Value
        End If
        rstdetail.Close()
        rstdetail = Nothing
        ' The comparison is trimmed and case-insensitive. If no entry matches, j stays 0 and the
        ' first recordset is read.
        For i = LBound(tablenamesAry) To tablenamesAry_Ubound
            If Trim(UCase(tablenamesAry(i))) = Trim(UCase(tablename_to_search)) Then
                j = i
                Exit For
            End If
        Next i
        ' Looking up a field name that the chosen recordset lacks raises an error, which is
        ' logged. The function then returns the "" set at the start.
        If IsDbNull(rstcolor_new(j).Fields(targetcolName).Value) = False Then
            GetConvertorValue = rstcolor_new(j).Fields(targetcolName).Value
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetConvertorValue", False, True)
        close_recordsetcommon(rstdetail, 0, 0, False)
    End Function

    ''' <summary>
    ''' Adds each checked list entry to the &lt;SEPG&gt;-separated list in grid cell (1,15),
    ''' skipping entries already present, then closes the form.
    ''' </summary>
    Private Sub cmdImport_Click()
        On Error GoTo ErrHandler
        Dim i As Integer
        Dim a_mode As Boolean
        For i = 0 To Lstcmp.Items.Count - 1 Step 1
            If Lstcmp.GetItemChecked(i) = True Then
                ' Wrapping both the list and the item in <SEPG> limits the case-insensitive InStr
                ' to whole entries. For example, "AB" is not found in "<SEPG>ABC<SEPG>".
                If InStr(1, "<SEPG>" & frmmain.msfg1.get_TextMatrix(1, 15) & "<SEPG>", "<SEPG>" & Lstcmp.Items.Item(i) & "<SEPG>", CompareMethod.Text) = 0 Then
                    frmmain.msfg1.set_TextMatrix(1, 15, frmmain.msfg1.get_TextMatrix(1, 15) & "<SEPG>" & Lstcmp.Items.Item(i))
                End If

            End If
        Next
        a_mode = True
        form_closed_in_code = True
        If Not IsHandleCreated Then
            Call [Select]()
        End If
        Me.Close()
        a_mode = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CmdImport_Click", False, True)
        ' a_mode is True only between setting the flag and a successful Close, so the flag is
        ' rolled back only when the close step itself failed.
        If a_mode = True Then
            form_closed_in_code = False
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a .PFX/.P12 certificate file and puts its path in txtpfx. Cancelling the
    ''' dialog or returning a blank name leaves txtpfx as it was.
    ''' </summary>
    Private Sub cmdbrow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdbrow.Click
        On Error GoTo ErrHandler
        CommonDialog1Open.Filter = "*|*.PFX;*.P12"
        CommonDialog1Open.ShowReadOnly = False
        CommonDialog1Open.CheckFileExists = True
        CommonDialog1Open.CheckPathExists = True
        CommonDialog1Open.RestoreDirectory = False
        If CommonDialog1Open.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        If Trim(CommonDialog1Open.FileName) <> "" Then
            txtpfx.Text = CommonDialog1Open.FileName
            txtpfx.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdbrow_Click", False, True)
    End Sub

    ''' <summary>
    ''' Builds an overflow message for a field. In paste mode it overwrites sMsg and never touches
    ''' bSaved. Otherwise it acts only when the value changed, appends to sMsg, and sets bSaved to 1
    ''' even when the length is within the limit. For example, StringLen 10 and a 13-character value
    ''' report 3 extra characters.
    ''' </summary>
    Public Sub CheckLenAndRetMsg(ByVal old_Val As String, ByVal New_Val As String, ByVal StringLen As Integer, ByRef sMsg As String, ByRef bSaved As Byte, ByVal sFieldName As String, Optional ByRef Rgt_paste As Boolean = False)
        On Error GoTo ErrHandler
        If Rgt_paste = True Then
            If Len(New_Val) > StringLen Then
                sMsg = sFieldName & " can contain maximum " & StringLen & " characters only." & vbNewLine & "You have entered " & Len(New_Val) - StringLen & " extra characters."
            End If
        Else
            If New_Val <> old_Val Then
                If Len(New_Val) > StringLen Then
                    sMsg = sMsg & vbNewLine & sFieldName & " can contain maximum " & StringLen & " characters only. You have entered " & Len(New_Val) - StringLen & " extra characters."
                End If
                bSaved = 1
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CheckLenAndRetMsg", False, True)
    End Sub

#Region "Cancel Button Click"
    ''' <summary>
    ''' Prefixing &lt;EXIT&gt; to the grid cell keeps any entries already listed there while marking
    ''' the dialog as cancelled. The form then closes with the same flag handling as
    ''' cmdImport_Click.
    ''' </summary>
    Private Sub cmdCancel_Click()
        On Error GoTo ErrHandler
        frmmain.msfg1.set_TextMatrix(1, 15, "<EXIT>" & frmmain.msfg1.get_TextMatrix(1, 15))
        Dim a_mode As Boolean
        a_mode = True
        form_closed_in_code = True
        If Not IsHandleCreated Then
            Call [Select]()
        End If
        Me.Close()
        a_mode = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdCancel_Click", False, True)
        If a_mode = True Then
            form_closed_in_code = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' impcon picks the cell id passed to validatexln_rtnheader: 44 gives 1, 45 or 48 give 2, 51
    ''' gives 3, and any other value leaves 0. The header check runs even after Cancel, using
    ''' whatever path txtxlpath already held.
    ''' </summary>
    Private Sub cmdbrwse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdbrwse.Click
        Dim itax_cellID As Byte
        On Error GoTo ErrHandler
        If impcon = 44 Then
            itax_cellID = 1
        ElseIf impcon = 45 Or impcon = 48 Then
            itax_cellID = 2
        ElseIf impcon = 51 Then
            itax_cellID = 3
        End If
        CommonDialog1Open.Filter = "Excel (*.xls;*.xlsx;*.xlsm)|*.xls;*.xlsx;*.xlsm"
        CommonDialog1Open.ShowReadOnly = False
        CommonDialog1Open.CheckFileExists = True
        CommonDialog1Open.CheckPathExists = True
        CommonDialog1Open.RestoreDirectory = False
        Dim a_mode As DialogResult
        a_mode = CommonDialog1Open.ShowDialog()
        If Not a_mode = System.Windows.Forms.DialogResult.Cancel Then
            txtxlpath.Text = CommonDialog1Open.FileName
        End If
        txtrw.Text = validatexln_rtnheader(txtxlpath.Text, False, "", "", itax_cellID)
        ' A non-empty header result shows the row box and its label; an empty one hides both.
        If txtrw.Text <> "" Then
            lbltally4.Visible = True
            txtrw.Visible = True

        Else
            lbltally4.Visible = False
            txtrw.Visible = False
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdbrwse_Click", False, True)
    End Sub


    ''' <summary>
    ''' Acts only when impcon is 28, setting IsEsc to 1 before closing; in any other mode the click
    ''' does nothing.
    ''' </summary>
    Private Sub cmdcanceldsc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcanceldsc.Click
        On Error GoTo ErrHandler
        Dim a_mode As Boolean
        If impcon = 28 Then
            IsEsc = 1
            a_mode = True
            form_closed_in_code = True
            If Not IsHandleCreated Then
                Call [Select]()
            End If
            Me.Close()
            a_mode = False
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdcanceldsc_Click", False, True)
        If a_mode = True Then
            form_closed_in_code = False
        End If
    End Sub

    ''' <summary>
    ''' Closes only when impcon is 27; in other modes the click is ignored.
    ''' </summary>
    Private Sub cmdCancl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancl.Click
        On Error GoTo ErrHandler
        Dim a_mode As Boolean
        If impcon = 27 Then
            a_mode = True
            form_closed_in_code = True
            If Not IsHandleCreated Then
                Call [Select]()
            End If
            Me.Close()
            a_mode = False
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdCancl", False, True)
        If a_mode = True Then
            form_closed_in_code = False
        End If
    End Sub

    ''' <summary>
    ''' Takes the name and PAN from the labels for an existing assessee, or from the text boxes for
    ''' a different one. A non-empty result from special_lostfocus_validations counts as a failed
    ''' PAN check: it shows a message and leaves the form open. impcon 33 runs the login task, 32
    ''' runs registration, and any other value just closes the form.
    ''' </summary>
    Private Sub CmdGSTLogin_Click()
        On Error GoTo ErrHandler
        Dim retval As String
        Dim AssesseeName As String = ""
        Dim AssesseePAN As String = ""
        Dim a_mode As Boolean
        Dim button_name As String
        If optexistAssessee.Checked = True Then
            AssesseeName = lbl_AssesseeName.Text
            AssesseePAN = LblGSTPANnum.Text
        ElseIf optdiffAssessee.Checked = True Then
            AssesseeName = txtassesseename.Text
            AssesseePAN = UCase("" + txtPANnum.Text + "")
            retval = special_lostfocus_validations(frmmain.msfg1, AssesseePAN, "TZ", True, True, "", 1, False)
            If Trim(retval) <> "" Then
                MsgWelrezo("1561", "", "", "")
                Exit Sub
            End If
        End If
        If impcon = 32 Then
            SetGSTTaskAndShow("GST_Register", AssesseeName, AssesseePAN, False)
        ElseIf impcon = 33 Then
            SetGSTTaskAndShow("GST_login", AssesseeName, AssesseePAN, True)

        End If
        a_mode = True
        form_closed_in_code = True
        If Not IsHandleCreated Then
            Call [Select]()
        End If
        Me.Close()
        a_mode = False
        Exit Sub
ErrHandler:
        button_name = "CmdGSTLogin_Click"
        msglog(Err.Description & Space(10) & button_name, False, True)
        If a_mode = True Then
            form_closed_in_code = False
        End If
    End Sub

    ''' <summary>
    ''' Control-array index 0 or 1 stores a different closedfor marker; other indexes leave
    ''' frmblankforms_closedfor unchanged. Unlike the other close paths, this one does not set
    ''' form_closed_in_code.
    ''' </summary>
    Private Sub cmdchangedatapath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdchangedatapath.Click
        Dim Index As Integer = cmdchangedatapath.GetIndex(eventSender)
        On Error GoTo ErrHandler
        Select Case Index
            Case 0
                frmblankforms_closedfor = "#Closedfor$2|"
            Case 1
                frmblankforms_closedfor = "#Closedfor$3|"
        End Select
        If Not IsHandleCreated Then
            Call [Select]()
        End If
        Me.Close()
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdchangedatapath_Click", False, True)
    End Sub

    Private Sub cmdcncl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcncl.Click
        On Error GoTo ErrHandler
        Dim a_mode As Boolean
        a_mode = True
        form_closed_in_code = True
        If Not IsHandleCreated Then
            Call [Select]()
        End If
        Me.Close()
        a_mode = False
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdcncl_Click", False, True)
        If a_mode = True Then
            form_closed_in_code = False
        End If
    End Sub

    ''' <summary>
    ''' Accepts only a non-blank mobile number of 10 or 11 characters made solely of digits before
    ''' requesting the OTP.
    ''' </summary>
    Private Sub cmdgenotp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdgenotp.Click
        On Error GoTo ErrHandler
        Dim mnostr As String
        Dim ivalidv As Integer
        Dim k As Integer
        mnostr = txtentermno.Text
        If Trim(mnostr) = "" Then
            MsgWelrezo("1758", "", "", "")
            Exit Sub
        End If
        If Len(mnostr) < 10 Or Len(mnostr) > 11 Then
            MsgWelrezo("1129", "PhNo", "Mobile number", "")
            txtentermno.Focus()
            txtentermno.SelectionLength = 0
            Exit Sub
        End If
        If IsNumeric(mnostr) = False Then
            MsgWelrezo("1128", "Field", "", "")
            txtentermno.Focus()
            txtentermno.SelectionLength = 0
            Exit Sub
        End If
        ' IsNumeric alone would let "1234567.89" pass, since it is 10 characters and numeric. The
        ' per-character check against ASCII 48–57 ('0'–'9') rejects the decimal point.
        For k = 1 To Len(mnostr)
            ivalidv = Asc(Mid(mnostr, k, 1))
            If ivalidv < 48 Or ivalidv > 57 Then
                MsgWelrezo("1128", "Field", "", "")
                txtentermno.Focus()
                txtentermno.SelectionLength = 0
                Exit Sub
            End If
        Next
        SendOTP_ForGSP("SEND", "", mnostr)
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdgenotp_Click", False, True)
    End Sub



    ''' <summary>
    ''' Its only effect is setting the button's Tag to "CANCEL"; the form is not closed here.
    ''' </summary>
    Public Sub cmdGSTCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGSTCancel.Click
        On Error GoTo ErrHandler
        cmdGSTCancel.Tag = "CANCEL"
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "cmdGSTCancel_Click", False, True)
    End Sub


    ''' <summary>
    ''' Dispatches on the trimmed, upper-cased Tag of the clicked control-array button, so Tag text
    ''' such as " name " still matches.
    ''' </summary>
    Private Sub CmdMainName_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdMainName.Click
        Dim Index As Integer = CmdMainName.GetIndex(eventSender)
        On Error GoTo ErrHandler
        Dim button_name As String = UCase(Trim(CmdMainName(Index).Tag))
        If button_name = "NAME" Then
            SaveVal_ToGrid(1, 1, False)
        ElseIf button_name = "ADDRESS" Then
            SaveVal_ToGrid(0, 1, False)
        ElseIf button_name = "VALIDATE_ALL_PAN" Then
            RunMassPANValidator()
        ElseIf button_name = "COPYNAME" Then
            Dim retval As String
            retval = "VALIDATION_FROM_IT_SITE"
            ' The values come from the argument string in grid cell (5,4). The name is copied only
            ' when VALIDATION_FROM_IT_SITE is YES; otherwise the message shown depends on whether
            ' PANNAME holds "INVALID PAN".
            If UCase(Trim(getArgColVal(retval, frmmain.msfg1.get_TextMatrix(5, 4)))) = "YES" Then
                retval = "PANNAME"
                Dim clipbrd_txt As String
                clipbrd_txt = Trim(getArgColVal(retval, frmmain.msfg1.get_TextMatrix(5, 4)))
                ' Proper-casing turns, for example, "ABC TRADERS" into "Abc Traders" before it
                ' goes to the clipboard.
                clipbrd_txt = StrConv(clipbrd_txt, VbStrConv.ProperCase)
                If (CommonObj.SetClipboardText(clipbrd_txt) = False) Then
                    Exit Sub
                End If
            Else
                retval = "PANNAME"
                If UCase(Trim(getArgColVal(retval, frmmain.msfg1.get_TextMatrix(5, 4)))) = "INVALID PAN" Then
                    MsgWelrezo("1383", "", "", "")
                Else
                    MsgWelrezo("1384", "", "", "")
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "CmdMainName_Click", False, True)
    End Sub

End Class
