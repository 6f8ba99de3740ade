' Manages a floating error panel (Fraerr) that shows an error grid over another grid, and saves
' bill details to a database. XmlError_grd_location_set sizes and places the panel above or below
' a chosen row so that row stays in view. The close, minimize and restore handlers switch between
' the panel and the lblerrlist label, and Cmdbck2XML_Click returns to the main window's grid.
' SaveBillDetailsToDB checks that the bill database file exists and its folder is writable, then
' copies values from msfg1 into one Bill record as directed by the rows of the Bill_formula table.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Runtime.InteropServices
Imports Returns = System.Windows.Forms.DialogResult
Imports System.IO.Directory
Partial Friend Class frmSal1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The double-click is handed to modTB.msfgerr_doubleclickevent with this form and the error
    ''' grid; any error is logged through msglog and does not propagate.
    ''' </summary>
    Private Sub msfgxmlerr_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfgxmlerr.DblClick
        On Error GoTo errHandler
        modTB.msfgerr_doubleclickevent(Me, msfgxmlerr)
        Exit Sub
errHandler:
        Call msglog(Err.Description & Space(10) & "MSFGXMLerr_DblClick", False, True)
    End Sub

    Private Sub Cmdbck2XML_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmdbck2XML.Click
        On Error GoTo errHandler
        Fraerr.Visible = False
        ' xml_err_view is copied before backtomainwindow and written back after it, so the branch
        ' below always sees the value from before that call.
        Dim tempxmlview As Byte = xml_err_view
        ' When backtomainwindow(0) returns False, the panel is shown again and brought to the
        ' front, and nothing else runs.
        If Me.backtomainwindow(0) = False Then
            Fraerr.Visible = True
            Fraerr.BringToFront()
            Exit Sub
        End If
        xml_err_view = tempxmlview

        ' A view of 1 returns to msfgxml and 16 to msfgWarning; any other value is rounded down to
        ' a multiple of 15 by integer division, e.g. 17 \ 15 = 1 gives 15, and 14 gives 0.
        If xml_err_view = 1 Then
            Me.Cmdbck2XML_Click_event(frmmain.msfgxml)
        ElseIf xml_err_view = 16 Then
            Me.Cmdbck2XML_Click_event(frmmain.msfgWarning)
        Else
            xml_err_view = (15 * (xml_err_view \ 15))
        End If
        Exit Sub
errHandler:
        Call msglog(Err.Description & Space(10) & "Cmdbck2XML_Click", False, True)
    End Sub

    ''' <summary>
    ''' Works in twips, like the row heights. rowscollapsed is the distance from the grid's top
    ''' visible row down to the target row's top edge, and it is compared with half the grid height.
    ''' If the row is in the lower half, the panel hangs from the grid top; otherwise it sits on the
    ''' grid bottom. Example: with a 6000-twip grid (LT_mid 3000) and 4200 twips above the row,
    ''' 4200-3000 = 1200 &gt; 500, so the panel is 3700 twips high and ends 500 twips above the row.
    ''' </summary>
    Public Sub XmlError_grd_location_set(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal row As Integer, ByRef col As Integer)
        On Error GoTo errHandler
        Dim chckrow As Integer
        Dim rowscollapsed As Integer
        Dim LT_mid As Integer
        Dim rt_dwn As Integer
        Dim Scrn As System.Drawing.Rectangle
        Scrn = System.Windows.Forms.Screen.PrimaryScreen.Bounds
        rt_dwn = VB6.PixelsToTwipsY(Scrn.Height) - VB6.PixelsToTwipsY(Fraerr.Height) - 1000
        ' If row is at or above TopRow the loop does not run, rowscollapsed stays 0 and the
        ' lower-anchored branch is taken.
        For chckrow = msfg.TopRow To row - 1 'Till the top most row visible in the screen
            rowscollapsed = rowscollapsed + msfg.RowHeight(chckrow)
        Next chckrow
        LT_mid = VB6.PixelsToTwipsY(msfg.Height) / 2
        If LT_mid < rowscollapsed Then

            ' A gap of 500 twips or less falls back to half the grid height, so the panel is never
            ' shorter than LT_mid in this branch.
            If rowscollapsed - LT_mid > 500 Then
                Fraerr.Height = VB6.TwipsToPixelsY(rowscollapsed - 500)
            Else
                Fraerr.Height = VB6.TwipsToPixelsY(LT_mid)
            End If

            ' The child controls are laid out only after Fraerr.Height is final because they are
            ' derived from it: the buttons sit on the panel's bottom edge and the error grid fills
            ' the space between its own top and the buttons.
            Cmdbck2XML.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Fraerr.Height) - VB6.PixelsToTwipsY(Cmdbck2XML.Height))
            CmderrValid.Top = Cmdbck2XML.Top
            CmderrValid.Top = Cmdbck2XML.Top
            msfgxmlerr.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Fraerr.Height) - VB6.PixelsToTwipsY(Cmdbck2XML.Height) - VB6.PixelsToTwipsY(msfgxmlerr.Top))
            Fraerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg.Width))
            Fraerr.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg.Left))
            Fraerr.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg.Top))
            ' The error grid keeps a 100-twip margin on each side, and the buttons form a
            ' right-aligned chain with 100-twip gaps. The label is centred, close sits at the top
            ' right, and minimize sits 300 twips to its left.
            msfgxmlerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - 200)
            msfgxmlerr.Left = VB6.TwipsToPixelsX(100)
            Cmdbck2XML.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - VB6.PixelsToTwipsX(Cmdbck2XML.Width) - 100)
            CmderrValid.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Cmdbck2XML.Left) - VB6.PixelsToTwipsX(CmderrValid.Width) - 100)
            Lblerr.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) / 2 - VB6.PixelsToTwipsX(Lblerr.Width) * 0.5)
            cmdcls.Top = Lblerr.Top
            cmdcls.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - VB6.PixelsToTwipsX(cmdcls.Width) - 100)
            cmdminimize.Top = Lblerr.Top
            cmdminimize.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdcls.Left) - 300)

            cmdMinimizebutton.Top = CmderrValid.Top
            cmdMinimizebutton.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(CmderrValid.Left) - VB6.PixelsToTwipsX(cmdMinimizebutton.Width) - 100)
            Fraerr.Visible = True
        Else
            If LT_mid - rowscollapsed > 500 Then
                Fraerr.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg.Height) - rowscollapsed - 500)
            Else
                Fraerr.Height = VB6.TwipsToPixelsY(LT_mid)
            End If
            ' The target row's own height is removed so the panel measures from the row's bottom
            ' edge rather than its top.
            Fraerr.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Fraerr.Height) - msfg.RowHeight(row))

            Cmdbck2XML.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Fraerr.Height) - VB6.PixelsToTwipsY(Cmdbck2XML.Height))
            CmderrValid.Top = Cmdbck2XML.Top
            msfgxmlerr.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Fraerr.Height) - VB6.PixelsToTwipsY(Cmdbck2XML.Height) - VB6.PixelsToTwipsY(msfgxmlerr.Top))
            Fraerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg.Width))
            Fraerr.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(msfg.Left))
            ' The top is chosen so that the panel's bottom edge lines up with the grid's bottom
            ' edge.
            Fraerr.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(msfg.Top) + VB6.PixelsToTwipsY(msfg.Height) - VB6.PixelsToTwipsY(Fraerr.Height))

            msfgxmlerr.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - 200)
            msfgxmlerr.Left = VB6.TwipsToPixelsX(100)
            Cmdbck2XML.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - VB6.PixelsToTwipsX(Cmdbck2XML.Width) - 100)
            CmderrValid.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Cmdbck2XML.Left) - VB6.PixelsToTwipsX(CmderrValid.Width) - 100)
            Lblerr.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) / 2 - VB6.PixelsToTwipsX(Lblerr.Width) * 0.5)
            CmderrValid.Top = Cmdbck2XML.Top
            cmdcls.Top = Lblerr.Top
            cmdcls.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Fraerr.Width) - VB6.PixelsToTwipsX(cmdcls.Width) - 100)
            cmdminimize.Top = Lblerr.Top
            cmdminimize.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdcls.Left) - 300)

            cmdMinimizebutton.Top = CmderrValid.Top
            cmdMinimizebutton.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(CmderrValid.Left) - VB6.PixelsToTwipsX(cmdMinimizebutton.Width) - 100)
            Fraerr.Visible = True
        End If
        ' Shape1 is resized to the whole panel after both branches, so it follows whichever height
        ' was chosen.
        Fraerr.BringToFront()
        cmdcls.Height = cmdminimize.Height
        Shape1.Left = 0
        Shape1.Width = Fraerr.Width
        Shape1.Top = 0
        Shape1.Height = Fraerr.Height

        Exit Sub

errHandler:
        Call msglog(Err.Description & Space(10) & "XmlError_grd_location_set", False, True)
    End Sub

    ''' <summary>
    ''' Closing hides the panel and all tooltip controls, then calls lstsalaryitems_position with 0
    ''' and lbltooltip.
    ''' </summary>
    Private Sub cmdcls_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcls.Click
        On Error GoTo errHandler
        Fraerr.Visible = False
        pictooltip.Visible = False
        lbltooltip.Visible = False
        lblgtooltip.Visible = False
        lstsalaryitems_position(0, lbltooltip)
        Exit Sub
errHandler:
        Call msglog(Err.Description & Space(10) & "cmdcls_Click", False, True)
    End Sub

    ''' <summary>
    ''' Minimizing swaps the panel for lblerrlist and centres the label vertically on picok. For
    ''' example, picok top 100 and height 400 with a 200-high label give a label top of 100 +
    ''' (400-200)/2 = 200. Focus then returns to msfg1.
    ''' </summary>
    Private Sub cmdminimize_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdminimize.Click
        On Error GoTo errHandler
        Fraerr.Visible = False
        lblerrlist.Visible = True
        pictooltip.Visible = False
        lbltooltip.Visible = False
        lstsalaryitems_position(0, lbltooltip)
        lblerrlist.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(picok.Top) + (VB6.PixelsToTwipsY(picok.Height) - VB6.PixelsToTwipsY(lblerrlist.Height)) / 2)
        msfg1.Focus()
        Exit Sub
errHandler:
        Call msglog(Err.Description & Space(10) & "cmdminimize_Click", False, True)
    End Sub

    ''' <summary>
    ''' Restores the panel that cmdminimize_Click replaced with this label, and hides the label
    ''' again.
    ''' </summary>
    Private Sub lblerrlist_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblerrlist.Click
        On Error GoTo errHandler
        Fraerr.Visible = True
        Fraerr.BringToFront()
        lblerrlist.Visible = False
        Exit Sub
errHandler:
        Call msglog(Err.Description & Space(10) & "lblerrlist_Click", False, True)
    End Sub

    ''' <summary>
    ''' Fills one Bill record from msfg1. Each Bill_formula row names a target field (colName), a
    ''' key into msfg1 (Index), a grid column (ColNo) and an optional formula. The record is added
    ''' when BillFlag is 0 and otherwise edited.
    ''' </summary>
    Private Sub SaveBillDetailsToDB()
        On Error GoTo errHandler

        Dim rsBill As New ADODB.Recordset
        Dim rsbilltools As New ADODB.Recordset
        Dim str3, bill_table, str4 As String
        Dim Tablename As String
        Dim billno, billcolno, col_no, addformulafromrow As Integer
        Dim billdt As String
        Dim catname As Integer
        Dim rows_from_bottom As Integer
        Dim alladd As Boolean
        billdt = ""
        Dim FSO As New Scripting.FileSystemObject
        Dim file_path As String
        file_path = data_folder_path & "\" & "OtherData\" & "Billinfo.mdb"
        ' A missing file triggers message 191 with the file name and folder, split at the last
        ' backslash; the open bill connection is closed and nothing is saved.
        If FSO.FileExists(file_path) = False Then
            Call MsgWelrezo("191", "Mid1 | Mid2", Mid(file_path, InStrRev(file_path, "\") + 1) & "|" & Mid(file_path, 1, InStrRev(file_path, "\") - 1), "")
            If conBill.State = ADODB.ObjectStateEnum.adStateOpen Then conBill.Close()
            FSO = Nothing
            Exit Sub
        End If
        Dim msg As Integer
        Dim netfogname As String
        Dim shortcutText As String
        ' When read_only_check returns True, nothing is saved. A UNC path on another PC, or a
        ' mapped network folder, gets a sharing message (1228 with help when BigFirmLic > 0,
        ' otherwise 1522). A local folder gets message 1521, whose Yes/No answer is passed to
        ' ShareWelrezoFolders as different flags.
        If read_only_check(data_folder_path & "\OtherData") = True Then
            netfogname = CommonObj.GetPcName_fromdll(file_path)

            If (Mid(file_path, 1, 2) = "\\" And UCase(netfogname) <> UCase(pcname())) Or isNetworkfold(file_path) = "MAP_NET" Then
                shortcutText = CreateShortCutforsharing()
                If BigFirmLic > 0 Then
                    If MsgWelrezo("1228", "folderpath|processname", Mid(file_path, 1, InStrRev(file_path, "\") - 1) & "| ", "") = vbYes Then
                        Call Show_help(frmmain, "", "", "", Get_BKM_OSwise(GetGlobalConstantValue("ShareFolder_Help", "")))
                    End If
                Else
                    Call MsgWelrezo("1522", "folderpath|pcname|shortcut|processname", Mid(file_path, 1, InStrRev(file_path, "\") - 1) & "|" & netfogname & "|" & shortcutText & "|", "")
                End If
            Else
                msg = MsgWelrezo("1521", "processname|folderpath|softwarename", "|" & Mid(file_path, 1, InStrRev(file_path, "\") - 1) & "|" & ProductTitle, "")
                If msg = vbYes Then
                    ShareWelrezoFolders(False, True)
                ElseIf msg = vbNo Then
                    ShareWelrezoFolders(True, False)
                End If
            End If

            If conBill.State = ADODB.ObjectStateEnum.adStateOpen Then conBill.Close()
            FSO = Nothing
            Exit Sub
        End If

        FSO = Nothing
        rsbilltools.Open("select * from Bill_formula", conothers, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        ' The table suffix is characters 3-4 and 8-9 of AssYear, e.g. "2019-2020" gives Bill1920.
        Tablename = Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2)
        ' BillFlag 1 reads the bill number and date from columns 0 and 3 of the selected row in
        ' frmBill.MSFGViewbill, and BillFlag 3 parses them from BillPKStr. Other flags leave
        ' billno 0 and billdt empty.
        If BillFlag = 1 Then
            billno = Val((frmBill.MSFGViewbill.TextMatrix(frmBill.MSFGViewbill.Row, 0)))
            billdt = frmBill.MSFGViewbill.TextMatrix(frmBill.MSFGViewbill.Row, 3)
        ElseIf BillFlag = 3 Then
            billno = Val(getArgColVal("BillNo", BillPKStr))
            billdt = getArgColVal("BillDate", BillPKStr)
        End If
        ' From 2018 on, the bill number alone selects the record; earlier years also match the
        ' date, with single quotes doubled for the SQL literal.
        If ay_First_part >= 2018 Then
            rsBill.Open("select * from Bill" & Tablename & " where BillNo=" & billno, conBill, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

        Else
            rsBill.Open("select * from Bill" & Tablename & " where BillNo=" & billno & " and [Billdate] = '" & Replace(billdt, "'", "''") & "'", conBill, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

        End If
        ' The loop runs only when Bill_formula has at least one row.
        If Not rsbilltools.EOF Or Not rsbilltools.BOF Then
            rsbilltools.MoveFirst()
            If BillFlag = 0 Then rsBill.AddNew()
            Do While Not rsbilltools.EOF
                Dim col_index_row_formula As Integer
                ' Rows with a null Index, ColNo or colName are skipped entirely, and their bill
                ' field is left untouched.
                If IsDBNull(rsbilltools.Fields("Index").Value) OrElse IsDBNull(rsbilltools.Fields("ColNo").Value) OrElse IsDBNull(rsbilltools.Fields("colName").Value) Then
                    col_index_row_formula = 0
                Else
                    col_index_row_formula = 1
                End If
                If col_index_row_formula Then
                    str3 = Trim(rsbilltools.Fields("Index").Value)
                    col_no = CShort(Trim(rsbilltools.Fields("ColNo").Value))
                    bill_table = ""
                    ' A "*" marks a category key written as "<category>#<n>" or "<category>#><n>".
                    ' Starting at the category's row, rows are walked while column 14 still equals
                    ' the key, counting only rows with text in column 1. "#n" takes column col_no
                    ' of the nth counted row, while "#>n" joins the nth and every later one, each
                    ' stripped of "$" and ended with "$". Example: counted values A, B, C give "B"
                    ' for "#2" and "B$C$" for "#>2".
                    If InStr(1, str3, "*") > 0 Then
                        alladd = False
                        addformulafromrow = 0
                        str4 = Mid(str3, InStr(1, str3, "#") + 1)
                        If InStr(1, str4, ">") > 0 Then alladd = True : str4 = Mid(str4, 2)
                        rows_from_bottom = Val(str4)
                        str3 = Mid(str3, 1, InStr(1, str3, "#") - 1)
                        catname = searchforcategory(msfg1, str3, 0, 0, "")
                        If catname > 0 Then
                            For billcolno = catname To msfg1.Rows - 1
                                If str3 <> Trim(msfg1.TextMatrix(billcolno, 14)) Then Exit For
                                If Trim(msfg1.TextMatrix(billcolno, 1)) <> "" Then
                                    addformulafromrow = addformulafromrow + 1
                                    If addformulafromrow = rows_from_bottom Or (addformulafromrow > rows_from_bottom And alladd) Then

                                        If alladd Then
                                            bill_table = bill_table & Replace(msfg1.TextMatrix(billcolno, col_no), "$", "") & "$"
                                        Else
                                            bill_table = msfg1.TextMatrix(billcolno, col_no)
                                            Exit For
                                        End If
                                    End If

                                End If
                            Next billcolno
                        End If
                    Else
                        ' A formula row takes its value from get_result_from_formula; for the
                        ' MERGEDVALUES field, the msfg1 row matched by Index is also marked
                        ' "Saved" in column 6.
                        If Not IsDBNull(rsbilltools.Fields("formula").Value) Then
                            bill_table = get_result_from_formula(msfg1, rsbilltools.Fields("formula").Value)

                            If UCase(Trim(rsbilltools.Fields("colName").Value)) = "MERGEDVALUES" Then
                                catname = searchforindex(msfg1, str3, 0, 0, False, 0, "")
                                If catname > 0 Then
                                    msfg1.TextMatrix(catname, 6) = "Saved"
                                End If
                            End If
                        Else
                            ' Without a formula, the value is read from column col_no of the row
                            ' that searchforindex finds; if no row is found, the field receives an
                            ' empty string.
                            catname = searchforindex(msfg1, str3, 0, 0, False, 0, "")
                            If catname > 0 Then bill_table = msfg1.TextMatrix(catname, col_no)
                        End If

                    End If

                    rsBill.Fields(Trim(rsbilltools.Fields("colName").Value)).Value = bill_table
                End If
                rsbilltools.MoveNext()
            Loop
            ' All fields are written in one Update after the loop.
            rsBill.Update()
        End If
        rsBill.Close()
        rsbilltools.Close()
        rsBill = Nothing
        rsbilltools = Nothing
        GoTo ExitTool
' The handler logs the error and closes both recordsets through close_recordsetcommon; the success
' path jumps past it to ExitTool.
errHandler:
        Call msglog(Err.Description & Space(10) & "SaveBillDetailsToDB", False, True)
        Call close_recordsetcommon(rsBill, 0, 0, True)
        Call close_recordsetcommon(rsbilltools, 0, 0, True)
ExitTool:
    End Sub

End Class
