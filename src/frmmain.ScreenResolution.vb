' Sizes and styles the main form's controls for the screen width and appends rows to the grid
' msfg1 from the mainwindow table. ResizeWindow works out the screen width in pixels and runs
' convertPixel800By600 only when it is 800; every other width goes to convertPixel1024. It then
' copies lblchangestatus's font name and color onto some labels and places the error window.
' zeroindextogrid queries mainwindow through the connection con and adds one grid row per record.
' Both depend on form-level state: msfg1, the control arrays, colorin, con and CurStatus_Char.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
	Inherits System.Windows.Forms.Form
	
	Private Sub convertPixel800By600()
        ' Paired with Resume Next at the handler, so a failing step is reported and skipped and
        ' the rest of the layout still runs.
        On Error GoTo x
        Dim smallfont As Integer
        Dim bigfont As Integer
        Dim i As Integer
        smallfont = 9
        bigfont = 9
        ' Widths are in twips. Column 2 gets width 0, so it is not visible. Columns 6 and above
        ' keep their widths.
        msfg1.set_ColWidth(0, 400)
        msfg1.set_ColWidth(1, 6398)
        msfg1.set_ColWidth(2, 0)
        msfg1.set_ColWidth(3, 1600)
        msfg1.set_ColWidth(4, 1600)
        msfg1.set_ColWidth(5, 1600)
        txtname(2).BackColor = ColorTranslator.FromOle(colorin)
        txtname(2).Font = VB6.FontChangeSize(txtname(2).Font, 10)
        lblchangestatus.BackColor = ColorTranslator.FromOle(colorin)
        lblchangestatus.Font = VB6.FontChangeSize(lblchangestatus.Font, 10)
        frastatusdetails.BackColor = ColorTranslator.FromOle(colorin)
        cmbResStatus.Font = VB6.FontChangeSize(cmbResStatus.Font, 10)
        ' Each of Label1(0) to Label1(11) gets the small size. Only Label1(11) also takes its
        ' foreground color from Label1(15).
        For i = 0 To 11 Step 1
            Label1(i).Font = VB6.FontChangeSize(Label1(i).Font, smallfont)
            If i = 11 Then
                Label1(i).Font = VB6.FontChangeSize(Label1(i).Font, smallfont)
                Label1(i).ForeColor = Label1(15).ForeColor
            End If
        Next i
        Label1(14).Font = VB6.FontChangeSize(Label1(14).Font, smallfont)
        Label1(14).ForeColor = Label1(15).ForeColor

        optmale.Font = VB6.FontChangeSize(optmale.Font, smallfont)
        optfemale.Font = VB6.FontChangeSize(optfemale.Font, smallfont)
        chkSenior.Font = VB6.FontChangeSize(chkSenior.Font, smallfont)
        chkSenior_new(0).Font = VB6.FontChangeSize(chkSenior_new(0).Font, smallfont)
        chkSenior_new(1).Font = VB6.FontChangeSize(chkSenior_new(1).Font, smallfont)
        txtfildate.Font = VB6.FontChangeSize(txtfildate.Font, smallfont)
        txtfildate.Font = VB6.FontChangeName(txtfildate.Font, "Verdana")
        txtname(6).Font = VB6.FontChangeName(txtname(6).Font, "Verdana")
        txtname(3).Font = VB6.FontChangeName(txtname(3).Font, "Verdana")
        txtname(8).Font = VB6.FontChangeName(txtname(8).Font, "Verdana")
        txtname(9).Font = VB6.FontChangeName(txtname(9).Font, "Verdana")

        ' Setting i to 3 when it reaches 2 skips txtname(2), so it keeps the size 10 set above.
        ' The loop visits 0, 1 and 3 to 9.
        For i = 0 To 9 Step 1
            If i = 2 Then
                i = 3
            End If
            txtname(i).Font = VB6.FontChangeSize(txtname(i).Font, 8.25)
        Next i
        lblHeading(0).Font = VB6.FontChangeSize(lblHeading(0).Font, 12)
        lblHeading(1).Font = VB6.FontChangeSize(lblHeading(1).Font, 12)
        lblHeading(2).Font = VB6.FontChangeSize(lblHeading(2).Font, bigfont)
        lblHeading(3).Font = VB6.FontChangeSize(lblHeading(3).Font, bigfont)
        lblHeading(4).Font = VB6.FontChangeSize(lblHeading(4).Font, bigfont)
        lblHeading(5).Font = VB6.FontChangeSize(lblHeading(5).Font, bigfont)
        ChkArray(8).Font = VB6.FontChangeSize(ChkArray(8).Font, bigfont)
        ChkArray(6).Font = VB6.FontChangeSize(ChkArray(6).Font, bigfont)
        ChkArray(7).Font = VB6.FontChangeSize(ChkArray(7).Font, bigfont)
        ChkArray(3).Font = VB6.FontChangeSize(ChkArray(3).Font, bigfont)
        ChkArray(4).Font = VB6.FontChangeSize(ChkArray(4).Font, bigfont)
        ChkArray(5).Font = VB6.FontChangeSize(ChkArray(5).Font, bigfont)
        ChkArray(1).Font = VB6.FontChangeSize(ChkArray(1).Font, bigfont)
        ChkArray(2).Font = VB6.FontChangeSize(ChkArray(2).Font, bigfont)
        ChkArray(0).Font = VB6.FontChangeSize(ChkArray(0).Font, bigfont)
        chkfillingdate.BackColor = Label1(8).BackColor
        lbl78reg.BringToFront()
        If lbldemo.Visible Then
            lbldemo.Font = VB6.FontChangeSize(lbldemo.Font, 8)
            lbldemo.Font = VB6.FontChangeBold(lbldemo.Font, False)
        End If
        ' This overrides the size 9 set earlier, so the final size is 8.25. Its height and
        ' Shape(2)'s height are then matched to txtname(9).
        txtfildate.Font = VB6.FontChangeSize(txtfildate.Font, 8.25)
        txtfildate.Height = txtname(9).Height
        Shape(2).Height = txtfildate.Height
        ' Places lblerrlist 700 twips left of Label1(9), converting to twips and back. At 15 twips
        ' per pixel that is about 47 pixels.
        lblerrlist.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Label1(9).Left) - 700)
        ' Puts lblerrlist directly under Label1(9), at its top plus its height.
        lblerrlist.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Label1(9).Top) + VB6.PixelsToTwipsY(Me.Label1(9).Height))
        Exit Sub
x:
        ' Error 380 is VB's invalid property value. It shows message 581; any other error goes to
        ' the log.
        If Err.Number = 380 Then
            MsgWelrezo("581", "", "", "")
        Else
            msglog(Err.Description & Space(10) & "convertPixel800By600", False, True)
        End If
        Resume Next
    End Sub

    Sub ResizeWindow()

        On Error GoTo x

        ' Gives the screen width in pixels by integer-dividing the width in twips by twips per
        ' pixel. For example, 15360 \ 15 = 1024.
        X = VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) \ VB6.TwipsPerPixelX()
        ' Makes the grid 100 twips narrower than the form.
        msfg1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - 100)
        'we can handle only 800*600,1024*768 and vga resolutions for the time being for itd.Other reslns. default to 1024*768
        If X = 800 Then
            convertPixel800By600()
        ElseIf X = 1024 Then
            convertPixel1024()
        ElseIf X = 1152 Then
            convertPixel1024()
        ElseIf X = 1280 Then
            convertPixel1024()
        Else
            convertPixel1024()
        End If
        ' These run after the layout routine, so they set the final fonts of lbl78reg, lblreg(0)
        ' and lblxmlhelp to match lblchangestatus.
        lbl78reg.Font = VB6.FontChangeName(lbl78reg.Font, lblchangestatus.Font.Name)
        lbl78reg.Font = VB6.FontChangeSize(lbl78reg.Font, 10)
        lbl78reg.ForeColor = lblchangestatus.ForeColor
        lblreg(0).Font = VB6.FontChangeName(lblreg(0).Font, lblchangestatus.Font.Name)
        lblreg(0).Font = VB6.FontChangeSize(lblreg(0).Font, lblchangestatus.Font.SizeInPoints)
        lblreg(0).ForeColor = lblchangestatus.ForeColor
        lblxmlhelp.Font = VB6.FontChangeName(lblxmlhelp.Font, lblchangestatus.Font.Name)
        lblxmlhelp.Font = VB6.FontChangeSize(lblxmlhelp.Font, 9)
        lblxmlhelp.ForeColor = lblchangestatus.ForeColor
        lblxmlhelp.BringToFront()
        XMLErrorWindowPlacement()
        Exit Sub
' There is no Resume here, so an error logs and ends the method, skipping the steps after it.
x:
        msglog(Err.Description & Space(10) & " frmmain ResizeWindow ", False, True)
    End Sub

    Sub zeroindextogrid()
        On Error GoTo errhand
        Dim msg As String
        Dim Dsrec As ADODB.Recordset
        Dim Rowcount As Integer
        Dim RSopen As Byte
        Dim Re_try As Byte
        Dsrec = New ADODB.Recordset
        Dsrec = New ADODB.Recordset
        ' A client-side cursor is needed for the Sort below.
        Dsrec.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' RSopen is 1 while the Open is in progress and 0 after it. The error handler reports this
        ' value so a failed open can be told apart from a later failure.
        RSopen = 1
        ' Each single quote is doubled to escape it inside the SQL literal. LIKE with a trailing %
        ' matches indexes that begin with the Encrypt value of "0". instr(...)>0 keeps rows whose
        ' status contains the Encrypt value of CurStatus_Char.
        Dsrec.Open("select * from mainwindow where (index like '" & Replace(Encrypt("0", 0), "'", "''") & "%') " & " and instr(1,status,'" & Replace(Encrypt(CurStatus_Char, 0), "'", "''") & "')>0", con, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)
        RSopen = 0
        Re_try = 0
        Dsrec.Sort = "index " & " asc"
        Do While Not Dsrec.EOF
            ' Rows are appended and existing rows are kept, so calling this twice duplicates the
            ' entries. Rowcount is the index of the new last row.
            msfg1.Rows = msfg1.Rows + 1
            With msfg1
                Rowcount = .Rows - 1
                ' Columns 0 and 7 are empty and columns 2 to 6 hold a single space. Columns 1 and
                ' 8 to 30 take record fields passed through Encrypt with mode 1.
                .set_TextMatrix(Rowcount, 0, "")
                .set_TextMatrix(Rowcount, 1, Encrypt(Dsrec.Fields("fieldname").Value, 1))
                .set_TextMatrix(Rowcount, 2, " ")
                .set_TextMatrix(Rowcount, 3, " ")
                .set_TextMatrix(Rowcount, 4, " ")
                .set_TextMatrix(Rowcount, 5, " ")
                .set_TextMatrix(Rowcount, 6, " ")
                .set_TextMatrix(Rowcount, 7, "")
                .set_TextMatrix(Rowcount, 8, Encrypt(Dsrec.Fields("Index").Value, 1))
                .set_TextMatrix(Rowcount, 9, Encrypt(Dsrec.Fields("display").Value, 1))
                .set_TextMatrix(Rowcount, 10, Encrypt(Dsrec.Fields("fieldtype").Value, 1))
                .set_TextMatrix(Rowcount, 11, Encrypt(Dsrec.Fields("input").Value, 1))
                .set_TextMatrix(Rowcount, 12, Encrypt(Dsrec.Fields("output").Value, 1))
                .set_TextMatrix(Rowcount, 13, Encrypt(Dsrec.Fields("formula").Value, 1))
                .set_TextMatrix(Rowcount, 14, Encrypt(Dsrec.Fields("category").Value, 1))
                .set_TextMatrix(Rowcount, 15, Encrypt(Dsrec.Fields("inputvalidation").Value, 1))
                .set_TextMatrix(Rowcount, 16, Encrypt(Dsrec.Fields("outputvalidation").Value, 1))
                .set_TextMatrix(Rowcount, 17, Encrypt(Dsrec.Fields("subwindow").Value, 1))
                .set_TextMatrix(Rowcount, 18, Encrypt(Dsrec.Fields("foldflag").Value, 1))
                .set_TextMatrix(Rowcount, 19, Encrypt(Dsrec.Fields("condition").Value, 1))
                .set_TextMatrix(Rowcount, 20, Encrypt(Dsrec.Fields("value").Value, 1))
                .set_TextMatrix(Rowcount, 21, Encrypt(Dsrec.Fields("formulaflow").Value, 1))
                .set_TextMatrix(Rowcount, 22, Encrypt(Dsrec.Fields("rowhide").Value, 1))
                .set_TextMatrix(Rowcount, 23, Encrypt(Dsrec.Fields("showoutput").Value, 1))
                .set_TextMatrix(Rowcount, 24, Encrypt(Dsrec.Fields("messages").Value, 1))
                .set_TextMatrix(Rowcount, 25, Encrypt(Dsrec.Fields("reportcolumnorder").Value, 1))

                .set_TextMatrix(Rowcount, 26, Encrypt(Dsrec.Fields("underline").Value, 1))
                .set_TextMatrix(Rowcount, 27, Encrypt(Dsrec.Fields("Space").Value, 1))
                .set_TextMatrix(Rowcount, 28, Encrypt(Dsrec.Fields("changedtext").Value, 1))
                .set_TextMatrix(Rowcount, 29, Encrypt(Dsrec.Fields("subinmain").Value, 1))

                .set_TextMatrix(Rowcount, 30, Encrypt(Dsrec.Fields("reportrowhide").Value, 1))
                Rowcount = 0
            End With
            Dsrec.MoveNext()
        Loop
        Dsrec.Close()
        Dsrec = Nothing
        Exit Sub
' The log entry records RSopen and the retry count, along with the error text.
errhand:
        msg = Err.Description
        SpecialErrorMsgLog(msg, "zeroindextogrid", "RSopen=" & RSopen & ",RetryCount=" & Re_try, msfg1, True, False, False, False, -1)
        ' When close_and_open_con_again returns True, Resume re-runs the statement that failed,
        ' such as the Open. Otherwise the recordset is closed and the method ends.
        If close_and_open_con_again("zeroindextogrid", msg, RSopen, Re_try, con, False, False, True, "") Then
            Resume
        Else
            close_recordsetcommon(Dsrec, 0, 0, False)
        End If
    End Sub
End Class
