' Opens the sub-window form frmSal1 for the selected cell of a main grid and links its result back
' to that row. Column 17 of the row holds the subtable name, optionally followed by "+" and the
' index of a grid already built in frmmain.MSFGsw. Column 11 holds a comma list whose last item is
' the control column. If an index exists, that hidden grid is copied into frmSal1.msfg1. Otherwise
' a new grid array element is built from the subwindow table and its index is appended to column
' 17. Afterwards the row's formulas are rerun, and depending on module flags the code may move on
' to another row or linked window.
#Region "Imports"
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.ServiceModel
Imports Scripting
Imports System.Drawing.Imaging
Imports System.Threading.Thread
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.Serialization.Formatters.Binary

#End Region

Partial Module modFunction

    ''' <summary>
    ''' msfg1 is the main grid, and the module globals rowsel and colsel give the cell to work on.
    ''' extra_detls is handed to frmSal1.form_activate_event only when an existing grid is reopened
    ''' in a non-interactive mode. When SubtableName is not blank, it must match the name in column
    ''' 17, ignoring case and spaces, or the program is ended.
    ''' </summary>
    Public Sub gotosubwindow(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByRef extra_detls As String = "", Optional ByVal SubtableName As String = "")
        ' Every runtime error goes to Error_Handler. The only exception is the grid Load attempt
        ' at 318-327, which switches to Resume Next for a moment.
        On Error GoTo Error_Handler
        Dim RowSearchIndx As Integer, ColSearchIndx As Integer, coli As Integer, err_msg As String, pausemsg As Boolean, lookinsubtablename As String
        Dim no_of_records As Integer, RecNo As Integer, aftervar As Byte, SWGrid_Colsrc As Integer, err_desc As String, RSopen As Byte
        Dim subName As String, colseltext As String, totalcellformat As Integer, Retry As Byte, RowLooper As Integer = 0, ColLooper As Integer, SplitedVal As String
        Dim lstnme = ""
        Dim txtinputvalue As String
        Dim subformula_temp As String, plusposition As Integer, newSWIndx As Integer
        Dim chkthereftforrepeatingtbl As String, startrow As Integer, endrow As Integer, increment As Integer
        Dim currow As Integer
        Dim errorflag As Integer ' 0:widows error msgs 1: own error msgs
        Dim errflag As Byte
        Dim isrowfound As Boolean
        Dim lastopenstring As String
        Dim pre_subformula_temp As String
        Dim rs_swgrid As Recordset, sw_db_row_count As Integer, old_temp_dup_str As String = ""
        Dim sum_Totsw_rows As Integer, tot_row_Hgt As Integer

        Dim remainrows As Integer
        Dim isErrorReported As Boolean
        Dim reverse_directn_import As Byte

        Dim frmSal1_w_doctxt_cap As String
        Dim matched As String
        Dim templatedbname As String
        Dim finalanslnk As String, finalansSno As String
        Dim finaltempname As String

        Dim lCurCol As Integer
        Dim tmpAction As String

        Dim windowsErrMsgGoback As String, temp_welrezo As String, str_not_reqd As String
        Dim show_err_msg_in_diff_form As Boolean, exit_from_subform As Boolean, catch_string As String

        ' The subtableopened flag guards against re-entry. A second call while a sub-window is
        ' still open logs a full snapshot of the selection and mode globals, then ends the program
        ' through endProg.
        If subtableopened = 1 Then
            catch_string = "Already Other subtable is opened"
            str_not_reqd = "gotosubwindow"
            temp_welrezo = "Error for subtables Opening: " & SubtableName & ", AlrdyOpnd: " & SubtableAlreadyOpened & ", rowselmain= " & rowselmain & ", colselmain= " & colselmain & ", rowsel= " & rowsel & ", colsel= " & colsel & ", msfg1.row= " & msfg1.Row & ", msfg1.col= " & msfg1.Col & ", importall= " & importall & ", SwRowNumLoopIndx= " & SwRowNumLoopIndx & ", LinkedwindowOpen= " & LinkedwindowOpen & ", Firm2ParterImp= " & Firm2ParterImport_SubtblnavgnFlg & ", Ais_export= " & Ais_export & ", ExportSWtoExcel= " & ExportSWtoExcel & ", frm26_import_clk_avoid= " & frm26_import_clk_avoid & ", proc_stack= " & proc_stack & ", prev_proc_stack= " & prev_proc_stack
            show_err_msg_in_diff_form = True : exit_from_subform = False
            SpecialErrorMsgLog(catch_string, str_not_reqd, temp_welrezo, msfg1, show_err_msg_in_diff_form, exit_from_subform, False, False, -1)

            windowsErrMsgGoback = "3120" : temp_welrezo = "" : txtinputvalue = "" : subName = ""
            MsgWelrezo(windowsErrMsgGoback, temp_welrezo, txtinputvalue, subName)
            endProg("gotosubwindow3", False, False)
        End If
        ' The flag stays 1 for the whole call. Each early Exit Sub below resets it to 0 and clears
        ' SubtableAlreadyOpened, so the next call is not refused by the guard above.
        subtableopened = 1
        ' The caller's trail is kept in prev_proc_stack, which is what the error logs report.
        ' proc_stack then starts empty and collects this call's markers such as ">dz" and ">ea".
        prev_proc_stack = proc_stack : proc_stack = ""
        ' A client-side cursor is used because rs_swgrid.Sort is set later, on the new-grid path.
        rs_swgrid = New Recordset
        rs_swgrid.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        msfg1.Row = rowsel : msfg1.Col = colsel

        Dim ColImportAll As String, rowexpand As String

        ' Column 17 gives the subtable name with an optional "+index" suffix. Column 11 gives the
        ' list whose last entry is the control column number.
        ColImportAll = Trim(msfg1.TextMatrix(rowsel, 17))
        rowexpand = msfg1.TextMatrix(rowsel, 11)

        'UPDATE 1.1
        Dim TmpColImportAll As String
        TmpColImportAll = ColImportAll

        ' The suffix is cut off so only the name is compared. For example, "TDS+ 3" gives
        ' TmpColImportAll = "TDS".
        If InStr(1, ColImportAll, "+") > 0 Then
            TmpColImportAll = Mid(ColImportAll, 1, InStr(1, ColImportAll, "+") - 1)
        End If

        SubtableAlreadyOpened = TmpColImportAll
        If Trim(SubtableName) <> "" Then
            If UCase(Trim(SubtableName)) <> UCase(Trim(TmpColImportAll)) Then
                catch_string = "Subtable Name Mismatch-1"
                str_not_reqd = "gotosubwindow"
                temp_welrezo = "Error for subtables (Passed): " & SubtableName & " (Opening): " & TmpColImportAll & ", rowselmain= " & rowselmain & ", colselmain= " & colselmain & ", rowsel= " & rowsel & ", colsel= " & colsel & ", msfg1.row= " & msfg1.Row & ", msfg1.col= " & msfg1.Col & ", importall= " & importall & ", LinkedwindowOpen= " & LinkedwindowOpen & ", Firm2ParterImport= " & Firm2ParterImport_SubtblnavgnFlg & ", Ais_export= " & Ais_export & ", ExportSWtoExcel= " & ExportSWtoExcel & ", frm26_import_clk_avoid= " & frm26_import_clk_avoid & ", proc_stack= " & prev_proc_stack
                show_err_msg_in_diff_form = True : exit_from_subform = False
                SpecialErrorMsgLog(catch_string, str_not_reqd, temp_welrezo, msfg1, show_err_msg_in_diff_form, exit_from_subform, False, False, -1)

                windowsErrMsgGoback = "3120" : temp_welrezo = "" : txtinputvalue = "" : subName = ""
                MsgWelrezo(windowsErrMsgGoback, temp_welrezo, txtinputvalue, subName)
                endProg("gotosubwindow1", False, False)
            End If
        End If

        ' Columns 0 and 1 do not open anything themselves. Column 1 of a row that has a subtable
        ' is redirected to the control column, so rowexpand "4,7" sets colsel to 7. Any other case
        ' exits with the flags reset.
        If colsel < 2 Then
            If colsel = 1 And ColImportAll <> "" And ColImportAll <> "-" Then
                colsel = Val(Mid(rowexpand, InStrRev(rowexpand, ",") + 1))
            Else
                totalsubwindowcolumns = 5
                subtableopened = 0 : SubtableAlreadyOpened = ""
                Exit Sub
            End If
        End If

        ' Only the control column opens a subtable. With rowexpand "4,7", a click in column 4
        ' exits here. When there is no comma, InStrRev gives 0 and the whole text is read, so "7"
        ' gives 7.
        If ColImportAll = "-" Or ColImportAll = "" Or colsel <> Val(Mid(rowexpand, InStrRev(rowexpand, ",") + 1)) Then
            totalsubwindowcolumns = 5 : subtableopened = 0 : SubtableAlreadyOpened = "" : Exit Sub
        End If

        Dim ControlColNo As Integer, ControlColValue As String
        'UPDATE 3.0 - 'b'
        ''also to bypass for import block
        If islocked = True Then GoTo jump10
        ' This confirmation block is skipped when islocked is True. Otherwise it applies only when
        ' the control cell already holds a value and no grid has been built yet, meaning column 17
        ' has no "+".
        ControlColNo = Val(Mid(rowexpand, InStrRev(rowexpand, ",") + 1))
        ControlColValue = Trim(msfg1.TextMatrix(rowsel, ControlColNo))
        If ControlColValue <> "" And ControlColValue <> "-" Then
            If InStr(ColImportAll, "+") = 0 Then
                Dim clicktocontinue As Boolean
                clicktocontinue = True
                'UPDATE 1.0 - 'ad'
                If InStr(1, "," & Trim(rowexpand) & ",", "," & colsel & ",") > 0 Then
                    ' The prompt is suppressed only when colsel appears in both the column 11 and
                    ' column 12 lists. In that case it is also suppressed if the
                    ' checkfordatavalidity result has no "?", or if the "^colsel|" argument in
                    ' column 20 is "O" or blank.
                    If InStr(1, "," & Trim(msfg1.TextMatrix(rowsel, 12)) & ",", "," & colsel & ",") > 0 Then
                        Dim selrowcellValue As String, leftpart As String, columnvalue As String
                        selrowcellValue = checkfordatavalidity(Trim(rowexpand), Trim(msfg1.TextMatrix(rowsel, 15)), -1)
                        If Find_SplChar(selrowcellValue, "?") = True Then
                            leftpart = UCase(msfg1.TextMatrix(rowsel, 20))
                            Dim srchargname As String = "^" & colsel & "|"
                            ' GetOrSetArgValue reads the argument stored after "^<colsel>|" in the
                            ' column 20 text, using "^" and "±I±" as delimiters. The result is
                            ' upper-cased before it is compared with "O".
                            columnvalue = UCase(Trim(GetOrSetArgValue(leftpart, srchargname, "^", "±I±", False, "")))
                            If columnvalue = "O" Or columnvalue = "" Then
                                clicktocontinue = False
                            End If
                        Else
                            clicktocontinue = False
                        End If
                    End If
                End If
                If clicktocontinue = True Then
                    windowsErrMsgGoback = "724" : temp_welrezo = "" : txtinputvalue = "" : subName = ""
                    ' A "No" answer puts the cell's formula back into the visible input box,
                    ' unless the grid is on column 1. It then restores colsel from the grid and
                    ' leaves with the flags reset. Any other answer checks the cell formula and
                    ' carries on to open the subtable.
                    If MsgWelrezo(windowsErrMsgGoback, temp_welrezo, txtinputvalue, subName) = vbNo Then
                        If frmmain.txtinput.Visible = False Then
                            msfg1.Focus()
                        Else
                            If Not msfg1.Col = 1 Then
                                Dim txtinputboxvalue As String
                                txtinputboxvalue = getTxtboxformula(msfg1, rowsel, colsel)

                                If txtinputboxvalue <> "" Then
                                    frmmain.txtinput.Text = txtinputboxvalue
                                    ChkIfCellFormulaPrsnt("", msfg1, rowsel, colsel, True)
                                End If
                            End If
                        End If
                        colsel = msfg1.Col
                        totalsubwindowcolumns = 5
                        subtableopened = 0 : SubtableAlreadyOpened = ""
                        Exit Sub
                    Else
                        ChkIfCellFormulaPrsnt("", msfg1, rowsel, colsel, True)
                    End If
                End If
            End If
        End If

jump10:
        ' lstnme is the subtable name without the "+index" suffix. It is used in the list queries
        ' and stored in the help image's Tag.
        plusposition = InStr(1, ColImportAll, "+")
        If plusposition > 0 Then
            lstnme = Trim(Mid(ColImportAll, 1, plusposition - 1))
        Else
            lstnme = Trim(Mid(ColImportAll, 1))
        End If

        ShowReport_Insubtable(msfg1, msfg1.Row)

        ' The main-grid cell is remembered here. The navigation at the end of the method starts
        ' from rowselmain, and ImportDataFrom_FirmFile reads its column 7.
        rowselmain = rowsel
        colselmain = colsel

        ' Column 17 is read again after ShowReport_Insubtable has run, and the name check is
        ' repeated against the fresh value.
        TmpColImportAll = Trim(msfg1.TextMatrix(rowsel, 17))
        If InStr(1, TmpColImportAll, "+") > 0 Then
            TmpColImportAll = Mid(TmpColImportAll, 1, InStr(1, TmpColImportAll, "+") - 1)
        End If

        If Trim(SubtableName) <> "" Then
            If UCase(Trim(SubtableName)) <> UCase(Trim(TmpColImportAll)) Then
                catch_string = "Subtable Name Mismatch-2"
                str_not_reqd = "gotosubwindow"
                temp_welrezo = "Error for subtables (Passed): " & SubtableName & " (Opening): " & TmpColImportAll & ", rowselmain= " & rowselmain & ", colselmain= " & colselmain & ", rowsel= " & rowsel & ", colsel= " & colsel & ", msfg1.row= " & msfg1.Row & ", msfg1.col= " & msfg1.Col & ", importall= " & importall & ", LinkedwindowOpen= " & LinkedwindowOpen & ", Firm2ParterImport= " & Firm2ParterImport_SubtblnavgnFlg & ", Ais_export= " & Ais_export & ", ExportSWtoExcel= " & ExportSWtoExcel & ", frm26_import_clk_avoid= " & frm26_import_clk_avoid & ", proc_stack= " & prev_proc_stack
                show_err_msg_in_diff_form = True : exit_from_subform = False
                SpecialErrorMsgLog(catch_string, str_not_reqd, temp_welrezo, msfg1, show_err_msg_in_diff_form, exit_from_subform, False, False, -1)

                windowsErrMsgGoback = "3120" : temp_welrezo = "" : txtinputvalue = "" : subName = ""
                MsgWelrezo(windowsErrMsgGoback, temp_welrezo, txtinputvalue, subName)
                endProg("gotosubwindow2", False, False)
            End If
        End If

        'Rev 1.5
        If ay_First_part >= 2020 Then
            is_subtable_edited = 0
        End If
        ' A "+" in column 17 means a grid for this subtable already exists, and its array index
        ' follows the "+".
        If plusposition > 0 Then
            ' Val skips the leading space that Str$ writes, so "TDS+ 3" gives index 3.
            newSWIndx = Val(Mid(ColImportAll, plusposition + 1))
            If rssublist.State = ADODB.ObjectStateEnum.adStateOpen Then rssublist.Close()
            ' The query combines the listitemssub rows for this name with the user-list rows for
            ' the same name. Those user-list rows must carry one of the current status characters,
            ' or "-". Their year range must also cover ay_First_part, where a From_Year or To_Year
            ' of 0, blank or null means there is no limit on that side. For example, year 2022
            ' matches From_Year 2020 with To_Year 0. Single quotes in the name are doubled.
            If CurStatus_List_Char <> "" Then
                openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" &
                            Replace(UCase(lstnme), "'", "''") & "' UNION ALL " &
                            "Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub" &
                            " where ucase(trim(mainfieldname))='" & Replace(UCase(lstnme), "'", "''") & "' and" &
                            " (instr(1,status,'" & CurStatus_List_Char & "')>0 or instr(1,status,'" & CurStatus_Char & "')>0 or trim(status)='-')" &
                            " and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True)" &
                            " and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
            Else
                openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" &
                            Replace(UCase(lstnme), "'", "''") & "' UNION ALL " &
                            "Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub" &
                            " where ucase(trim(mainfieldname))='" & Replace(UCase(lstnme), "'", "''") & "' and" &
                            " (instr(1,status,'" & CurStatus_Char & "')>0 or trim(status)='-')" &
                            " and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True)" &
                            " and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
            End If
            ' RSopen is 1 only while a recordset Open is running. The error handler passes it to
            ' Close_and_open_con_again together with Retry and lastopenstring, which lets that
            ' routine treat a failed open differently.
            RSopen = 1
            rssublist.Open(openstring, con, 2, 3, 1)
            RSopen = 0
            ' The previous index is saved first. If an error happens after aftervar is set, the
            ' handler puts frmArrayIndex back to this value, unless the value is -1.
            prev_frmArrayIndex = frmArrayIndex : frmArrayIndex = newSWIndx
            ''UPDATE 2.4 
            cur_frmArrayIndex = frmArrayIndex
            aftervar = 1
            ' Header cell (0,31) starts with the column count, followed by a backslash. For
            ' example, "12\..." gives totalsubwindowcolumns = 12.
            totalsubwindowcolumns = Val(Trim(Mid(Trim(frmmain.MSFGsw(newSWIndx).TextMatrix(0, 31)), 1, InStr(1, Trim(frmmain.MSFGsw(newSWIndx).TextMatrix(0, 31)), "\") - 1)))
            ' The stored grid is copied cell by cell into the form's grid. Every row except the
            ' last is formatted as a sub-grid row, and every row gets the common rowheight.
            frmSal1.msfg1.Rows = frmmain.MSFGsw(newSWIndx).Rows : frmSal1.msfg1.Cols = frmmain.MSFGsw(newSWIndx).Cols
            For RowSearchIndx = 0 To frmmain.MSFGsw(newSWIndx).Rows - 1
                For ColSearchIndx = 0 To frmmain.MSFGsw(newSWIndx).Cols - 1
                    frmSal1.msfg1.TextMatrix(RowSearchIndx, ColSearchIndx) = frmmain.MSFGsw(newSWIndx).TextMatrix(RowSearchIndx, ColSearchIndx)
                Next ColSearchIndx
                samecolwidth = 0
                If Not RowSearchIndx = frmmain.MSFGsw(newSWIndx).Rows - 1 Then
                    formatgrid(frmSal1.msfg1, RowSearchIndx, "SUB", -1)
                End If
                frmSal1.msfg1.RowHeight(RowSearchIndx) = rowheight
            Next RowSearchIndx
            Dim getctl As String : Dim getsubval As String : Dim substr As String
            getctl = msfg1.TextMatrix(rowsel, 1)
            ' The caption is the main row's column 1 text, with a leading "LESS:" or "ADD:"
            ' removed. For example, "Less: Interest" becomes "Interest".
            If InStr(1, Trim(getctl), "LESS:", vbTextCompare) = 1 Or InStr(1, Trim(getctl), "ADD:", vbTextCompare) = 1 Then frmSal1.lblCaption.Text = Trim(Mid(Trim(getctl), InStr(1, Trim(getctl), ":") + 1)) Else frmSal1.lblCaption.Text = Trim(getctl)
            frmSal1.ImgHelp.Tag = lstnme
            ''UPDATE 1.3
            ''18/07/2006
            If GST_Software <> 1 Then
                ' A row whose column 20 carries the sub-window marker cannot have its subtable
                ' deleted, so the delete picture is hidden. The GST build looks for its own marker
                ' instead.
                If InStr(1, msfg1.TextMatrix(rowsel, 20), "$%SW$%") > 0 Then frmSal1.picdelete.Visible = False
            Else
                If InStr(1, msfg1.TextMatrix(rowsel, 20), "$%SWGST$%") > 0 Then frmSal1.picdelete.Visible = False
            End If
            dataentered = True
            ' Header cell (0,28) is captured before the user edits anything. CALL_processIndexes
            ' gets this earlier value after the form closes.
            old_temp_dup_str = frmSal1.msfg1.TextMatrix(0, 28)
            Subwindow_SaveBatchNumber(frmSal1.msfg1, dataentered, False)
            frmSal1.Enabled = True
            ' In row loops and in import modes 5, 9, 13, 14 or converter import, the form's
            ' activate logic runs directly without a dialog. Interactive use shows it modally with
            ' errflag = 1. While that flag is set, an error sends the handler to end the program
            ' instead of retrying.
            If SwRowNumLoopIndx <> 0 Or importall = 5 Or IsConvertorImport() = True Or importall = 9 Or _
                    importall = 13 Or importall = 14 Then
                proc_stack = proc_stack & ">dz"
                frmSal1.form_activate_event(extra_detls)
            Else
                errflag = 1 ''UNLOCKMODEON
                frmSal1.ShowDialog(MDIItax)
                errflag = 0
                If IsFormLoaded("frmSal1", "") = False Then
                    Disposeforms(frmSal1)
                End If
            End If
            If ay_First_part >= 2015 Then swLoading = 0      ''frm_subtable_swLoadingFalse
        Else

            ' A new grid is built only when the form is unlocked or an Excel export is running.
            ' Otherwise UnlockWithMsg is called and no subtable is opened.
            If islocked = False Or ExportSWtoExcel > 0 Then     ''frmmain_UnlockDirectlySelctedWinFrom_Chkmenu

                chkthereftforrepeatingtbl = ColImportAll
                Dim getauthname As String, getigst_Paidby As String, getsgst_Paidby As String, getctl As String, getsubval As String, substr As String
                If rssublist.State = ADODB.ObjectStateEnum.adStateOpen Then rssublist.Close()

                If CurStatus_List_Char <> "" Then
                    openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" &
                                Replace(UCase(lstnme), "'", "''") & "' UNION ALL " &
                                "Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub" &
                                " where ucase(trim(mainfieldname))='" & Replace(UCase(lstnme), "'", "''") & "' and" &
                                " (instr(1,status,'" & CurStatus_List_Char & "')>0 or instr(1,status,'" & CurStatus_Char & "')>0 or trim(status)='-')" &
                                " and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True)" &
                                " and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
                Else
                    openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" &
                                Replace(UCase(lstnme), "'", "''") & "' UNION ALL " &
                                "Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub" &
                                " where ucase(trim(mainfieldname))='" & Replace(UCase(lstnme), "'", "''") & "' and" &
                                " (instr(1,status,'" & CurStatus_Char & "')>0 or trim(status)='-')" &
                                " and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True)" &
                                " and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
                End If

                RSopen = 1
                rssublist.Open(openstring, con, 2, 3, 1)
                RSopen = 0

                lastopenstring = openstring
                Retry = 0

                If rs_swgrid.State = ADODB.ObjectStateEnum.adStateOpen Then rs_swgrid.Close()
                RSopen = 1
                ' The subwindow definition rows are matched on the full column 17 text, which has
                ' no "+" on this path, and on the encrypted current status character.
                rs_swgrid.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(chkthereftforrepeatingtbl, "'", "''") & "' and instr(1,status,'" & Encrypt(CurStatus_Char, 0) & "')>0", con, 2, 3, 1)
                RSopen = 0

                ' When no definition rows exist, there is nothing to build, and the method leaves
                ' with the defaults and flags reset.
                If rs_swgrid.EOF And rs_swgrid.BOF Then
                    rs_swgrid.Close()
                    totalsubwindowcolumns = 5 : subtableopened = 0 : SubtableAlreadyOpened = "" : Exit Sub
                Else
                    ' The next control-array slot is tried first. If loading it raises an error,
                    ' for example because that index is already loaded, the grid is loaded at
                    ' UBound + 1 instead. Error handling returns to Error_Handler in both
                    ' branches.
                    frmArrayIndex = frmArrayIndex + 1
                    On Error Resume Next
                    frmmain.MSFGsw.Load(CShort(frmArrayIndex))
                    frmmain.MSFGsw(frmArrayIndex).Name = getArrayGridname(frmmain.MSFGsw(frmArrayIndex).Name, frmArrayIndex)
                    If Err.Number Then
                        On Error GoTo Error_Handler
                        frmArrayIndex = frmmain.MSFGsw.UBound + 1
                        frmmain.MSFGsw.Load(CShort(frmArrayIndex))
                        frmmain.MSFGsw(frmArrayIndex).Name = getArrayGridname(frmmain.MSFGsw(frmArrayIndex).Name, frmArrayIndex)
                    Else
                        On Error GoTo Error_Handler
                    End If
                    ' swLoading stays 1 while the new grid is being built and is set back to 0
                    ' once the main cell has been coloured.
                    swLoading = 1
                    ''UPDATE 2.4 ''toconsider only if !eof && !bof only
                    cur_frmArrayIndex = frmArrayIndex
                    prev_frmArrayIndex = frmArrayIndex

                    'UPDATE 3.9 - 'gp77' results not getting displayed in subtable (str format)-1 ( if its not at the end, because rstable is string type)
                    If rs_swgrid.EOF = False And rs_swgrid.BOF = False Then
                        rs_swgrid.Sort = "index asc"
                        rs_swgrid.MoveFirst()
                    End If
                    ' The subtomain field is decrypted and read like header cell (0,31). The
                    ' number before the first backslash is the column count.
                    totalsubwindowcolumns = Val(Trim(Mid(Trim(Encrypt(rs_swgrid.Fields("subtomain").Value, 1)), 1, InStr(1, Trim(Encrypt(rs_swgrid.Fields("subtomain").Value, 1)), "\") - 1)))
                    subformdetails(frmSal1.msfg1, rs_swgrid, 0, False, False, False, False)
                    write_sw_name_in_grid(frmSal1.msfg1, TmpColImportAll)

                    getctl = msfg1.TextMatrix(rowsel, 1)
                    If InStr(1, Trim(getctl), "LESS:", vbTextCompare) = 1 Or InStr(1, Trim(getctl), "ADD:", vbTextCompare) = 1 Then frmSal1.lblCaption.Text = Trim(Mid(Trim(getctl), InStr(1, Trim(getctl), ":") + 1)) Else frmSal1.lblCaption.Text = Trim(getctl)
                    frmSal1.ImgHelp.Tag = lstnme
                    ''UPDATE 1.3
                    ''18/07/2006
                    If GST_Software <> 1 Then
                        If InStr(1, msfg1.TextMatrix(rowsel, 20), "$%SW$%") > 0 Then frmSal1.picdelete.Visible = False
                    Else
                        If InStr(1, msfg1.TextMatrix(rowsel, 20), "$%SWGST$%") > 0 Then frmSal1.picdelete.Visible = False
                    End If
                    ' The main cell and the input box are coloured to show that a subtable has
                    ' been created for this row.
                    msfg1.Row = rowsel : msfg1.Col = colsel
                    msfg1.CellBackColor = ColorTranslator.FromOle(subwindowcreatdedindication)
                    frmmain.txtinput.BackColor = ColorTranslator.FromOle(subwindowcreatdedindication)
                    swLoading = 0      ''frm_subtable_swLoadingFalse
                    dataentered = False
                    old_temp_dup_str = frmSal1.msfg1.TextMatrix(0, 28)
                    Subwindow_SaveBatchNumber(frmSal1.msfg1, dataentered, False)
                    ' Imported rows are flagged "Y" only for year 2024 or later and only when
                    ' importall is 6 or 7. Every other case falls into the empty branch.
                    If Not ay_First_part >= 2024 OrElse (importall <> 6 AndAlso importall <> 7) Then
                    Else
                        ''Rev 1.9
                        subwindow_save_imported_char(frmSal1.msfg1, "Y")
                    End If
                    AppendTextFromMainToSub(msfg1, frmSal1.msfg1)
                    frmSal1.Enabled = True

                    If SwRowNumLoopIndx <> 0 Or importall = 5 Or IsConvertorImport() = True Or importall = 9 Or importall = 13 Or importall = 14 Then
                        proc_stack = proc_stack & ">ea"
                        frmSal1.form_activate_event("")
                    Else
                        errflag = 1 ''UNLOCKMODEON
                        frmSal1.ShowDialog(MDIItax)
                        errflag = 0
                        If IsFormLoaded("frmSal1", "") = False Then
                            Disposeforms(frmSal1)
                        End If
                    End If
                    '''UNLOCKMODEOFF
                    ''UPDATE 3.8
                    If ay_First_part >= 2015 Then swLoading = 0      ''frm_subtable_swLoadingFalse
                    'upd_4.3
                    If dataentered = True Then
                        'UPDATE 2.0 - 'aw'
                        If InStr(1, msfg1.TextMatrix(rowsel, 17), "+") > 0 Then
                            ' When dataentered comes back True, the new grid is tied to the row
                            ' through column 17. If a "+" is already there, the index is not
                            ' appended again, and the conflict is logged instead. When dataentered
                            ' is False, column 17 is left unchanged and the new grid is not linked
                            ' to the row.
                            msglog("Old Value = " & msfg1.TextMatrix(rowsel, 17) & "  New Value = " & msfg1.TextMatrix(rowsel, 17) & "+" & Str$(frmArrayIndex) & "  rowsel = " & rowsel & Chr(9) & frmmain.MSFGsw(frmArrayIndex).TextMatrix(1, 1) & "  gotosubwindow", False, True)
                            Dim RecordNotFound As String
                            RecordNotFound = "frmArrayIndex Already Present"
                            SpecialErrorMsgLog(RecordNotFound, "gotosubwindow4", "Old Value = " & msfg1.TextMatrix(rowsel, 17) & "  New Value = " & msfg1.TextMatrix(rowsel, 17) & "+" & Str$(frmArrayIndex) & "  rowsel = " & rowsel & Chr(9) & frmmain.MSFGsw(frmArrayIndex).TextMatrix(1, 1) & ", Ais_export= " & Ais_export & ", ExportSWtoExcel= " & ExportSWtoExcel & ", frm26_import_clk_avoid= " & frm26_import_clk_avoid & ", proc_stack= " & prev_proc_stack & "  gotosubwindow", msfg1, True, False, False, False, -1)
                        Else
                            msfg1.TextMatrix(rowsel, 17) = msfg1.TextMatrix(rowsel, 17) & "+" & Str$(frmArrayIndex)
                        End If

                    End If
                End If
            Else
                UnlockWithMsg(frmmain, 3, False, False)
            End If
        End If
        ''UPDATE 2.9
        Processformula_calledproc = "gotosubwindow2"
        ' Processformula_calledproc names the caller only for the length of this recalculation of
        ' the main row.
        Call processformula(msfg1, rowsel, False, False, False, False, False, False, "", 0)
        Processformula_calledproc = ""
        ' From column 2 the cursor moves on to the next input box. In interactive use, with no
        ' import and no export, the input box is placed back on the cell, but only if that cell is
        ' itself the input position.
        If colsel <> 2 Then
            If importall = 0 And Ais_export = 0 Then
                If checkwhetherinputposition(msfg1, rowsel, colsel) = colsel Then
                    placetxtinput(msfg1, frmmain.txtinput, rowsel, colsel)
                End If
            End If
        Else
            Call nextinputbox(msfg1, frmmain.txtinput, rowsel, colsel, False, False, False)
        End If
        ' CALL_processIndexes receives the header (0,28) value captured before the sub-window was
        ' used.
        Call CALL_processIndexes(old_temp_dup_str, msfg1, False)
        If rs_swgrid.State = ADODB.ObjectStateEnum.adStateOpen Then rs_swgrid.Close()
        If rssublist.State = ADODB.ObjectStateEnum.adStateOpen Then rssublist.Close()
        ' 5 is the default column count that every exit path restores.
        totalsubwindowcolumns = 5
        If UnlockedTheForm <> 0 Then ProcessAfterUnlocking(False)
        ' Flag 1 imports the partner firm data for the remembered main row and then reopens this
        ' row's subtable. subtableopened is cleared around the recursive call so the re-entry
        ' guard lets it through.
        If Firm2ParterImport_SubtblnavgnFlg = 1 Then
            Firm2ParterImport_SubtblnavgnFlg = 0
            ImportDataFrom_FirmFile(frmmain.msfg1.TextMatrix(rowselmain, 7), False)
            subtableopened = 0
            proc_stack = proc_stack & ">eb"
            Call gotosubwindow(msfg1)
            subtableopened = 1

        ElseIf Firm2ParterImport_SubtblnavgnFlg = 2 Or Firm2ParterImport_SubtblnavgnFlg = 3 Then
            ' Flag 2 scans forward from the row after rowselmain, and flag 3 scans backward to row
            ' 0. For example, rowselmain 5 with flag 3 checks rows 4 down to 0. A row qualifies
            ' when it is visible, has a column 11 value and has a built grid. Marked auto-created
            ' rows qualify only if their subtable has data.
            If Firm2ParterImport_SubtblnavgnFlg = 2 Then
                increment = 1
                startrow = rowselmain + 1
                endrow = msfg1.Rows - 1
            Else
                increment = -1
                startrow = rowselmain - 1
                endrow = 0
            End If
            ' The flag is cleared before the scan, so a nested call reached through the key
            ' handler sees 0.
            Firm2ParterImport_SubtblnavgnFlg = 0
            For currow = startrow To endrow Step increment
                If msfg1.RowHeight(currow) > 0 Then
                    If Not Trim(msfg1.TextMatrix(currow, 11)) = "" And Not Trim(msfg1.TextMatrix(currow, 11)) = "-" Then
                        If InStr(1, Trim(msfg1.TextMatrix(currow, 17)), "+") > 0 Then
                            If InStr(1, msfg1.TextMatrix(currow, 20), "$%SW$%") > 0 Then
                                If CheckAutocreatedSubtbls_Entered(msfg1, currow) Then
                                    'row has to be moved's subtable has data
                                    isrowfound = True
                                    Exit For
                                End If
                            Else
                                isrowfound = True
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next currow
            If isrowfound Then
                msfg1.Row = currow : msfg1.Col = 1
                rowsel = currow : colsel = 1
                subtableopened = 0
                proc_stack = proc_stack & ">ec"
                ' An F11 key press on the main grid is replayed at the found row, with rowsel and
                ' colsel already pointing at column 1 of that row.
                Call frmmain.MSFG1_KeyDownEvent_proc(Nothing, New AxwingridCAERPV1.__wingrid_KeyDownEvent(Keys.F11, Nothing))
                subtableopened = 1
            End If
        ElseIf LinkedwindowOpen = 1 And Frm3cdnavigation > 0 And ay_First_part >= 2021 Then
            If dataentered = False And InStr(msfg1.TextMatrix(msfg1.Row, 17), "+") = 0 And InStr(1, msfg1.TextMatrix(msfg1.Row, 20), "$%SW$%") = 0 Then
                If DelNotenterdSubtbl = True Then
                    rightclick_delete_row(msfg1, "MAIN")
                End If
                DelNotenterdSubtbl = False
            End If
            ' Unless AvoidNav_NextLink is set, the code moves to the next link row of the grd3CD
            ' grid. subtableopened is cleared around that call so a nested open is allowed.
            If AvoidNav_NextLink = False Then
                subtableopened = 0
                proc_stack = proc_stack & ">ed"
                getNextLinkrw(frmmain.MsfgInter(grd3CD).Row, frmmain.MsfgInter(grd3CD), False)
                subtableopened = 1
            End If
        ElseIf LinkedwindowOpen = 1 And ay_First_part >= 2021 Then
            If dataentered = False And InStr(msfg1.TextMatrix(msfg1.Row, 17), "+") = 0 And InStr(1, msfg1.TextMatrix(msfg1.Row, 20), "$%SW$%") = 0 Then
                If DelNotenterdSubtbl = True Then
                    rightclick_delete_row(msfg1, "MAIN")
                End If
                DelNotenterdSubtbl = False
            End If
        End If
        ' The normal exit releases the re-entry guard and the remembered subtable name.
        subtableopened = 0
        SubtableAlreadyOpened = ""

        Exit Sub
' The error and the state counters are logged first. If the error happened inside the modal dialog
' (errflag = 1), a message is shown and the program ends. Otherwise the connection-retry routine
' can Resume the failing statement. If it does not, the grid index is rolled back when aftervar
' was set, the shared flags are reset and rs_swgrid is closed.
Error_Handler:
        Dim errstr As String : errstr = Err.Description

        str_not_reqd = "gotosubwindow"
        temp_welrezo = "Subname=" & lstnme & ", PlusPos=" & plusposition & ",aftervar=" & aftervar & ",RSopen=" & RSopen & ",Retry=" & Retry & ",importall=" & importall & ", errflag= " & errflag & ", Ais_export= " & Ais_export & ", ExportSWtoExcel= " & ExportSWtoExcel & ", frm26_import_clk_avoid= " & frm26_import_clk_avoid & ", proc_stack= " & prev_proc_stack
        show_err_msg_in_diff_form = True : exit_from_subform = False
        SpecialErrorMsgLog(errstr, str_not_reqd, temp_welrezo, msfg1, show_err_msg_in_diff_form, exit_from_subform, False, False, -1)
        If errflag = 1 Then
            windowsErrMsgGoback = "3076" : temp_welrezo = "" : txtinputvalue = "" : subName = ""
            MsgWelrezo(windowsErrMsgGoback, temp_welrezo, txtinputvalue, subName)

            endProg("gotosubwindow", False, False)
        Else
            ' Resume re-runs the statement that failed, usually the recordset Open that had RSopen
            ' set to 1. The code after it runs only when that routine returns False.
            If Close_and_open_con_again("gotosubwindow", errstr, RSopen, Retry, con, False, True, True, lastopenstring) Then Resume
            ''UPDATE 2.2 
            If aftervar = 1 Then
                If Not (prev_frmArrayIndex = -1) Then
                    frmArrayIndex = prev_frmArrayIndex
                End If
            End If
            cur_frmArrayIndex = -1
            totalsubwindowcolumns = 5
            subtableopened = 0
            swLoading = 0      ''frm_subtable_swLoadingFalse
            Firm2ParterImport_SubtblnavgnFlg = 0
            SubtableAlreadyOpened = ""
            close_recordsetcommon(rs_swgrid)
        End If

    End Sub

End Module
