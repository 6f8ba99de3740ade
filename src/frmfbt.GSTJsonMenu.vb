' Runs the GST JSON menu on this form and keeps the GST e-return tables it shares with the main
' window in step. The click handler reads the clicked item's Tag as a command and clears it. After
' a .NET framework check, it routes the command using the DATFILE data in column 27 of the current
' grid row. Depending on the command, it calls a frmmain menu handler, calls
' mnuGSTRereturnArr_Click_Event, or sets impcon and opens frmblankforms modally.
' Update_GST_eReturnGenTbls writes a group ID and a semicolon-separated sub-window list into row
' 2, columns 43 and 44, of three grids. SelectAndDeselectAllSubTbales ticks or unticks column 7
' over one category's rows and hands back the touched row numbers through Items.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.ServiceModel
Imports vb6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmfbt
	Inherits System.Windows.Forms.Form

    Public Sub mnusubGSTJson_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnusubGSTJson.Click
        ' Index tells which item of the mnusubGSTJson control array raised the event.
        Dim Index As Integer = Me.mnusubGSTJson.GetIndex(eventSender)
        On Error GoTo ErrHandler
        ' The Tag is read once and then cleared, so that item carries no command until its Tag is
        ' set again.
        Dim selected_row_imptype As String = UCase(Trim(Me.mnusubGSTJson.Item(Index).Tag))
        Me.mnusubGSTJson.Item(Index).Tag = ""
        ' When CheckDotnetFrameworkVersion returns 0, only the feature download is offered and no
        ' command runs.
        If CheckDotnetFrameworkVersion(False, False) = 0 Then
            Call CheckAndDownloadOtherfeature(frmmain, "DOTNET4Full", False, False, False)
            Exit Sub
        End If
        Select Case selected_row_imptype
            Case "DOWNLDANDIMPORT", "2BGETDATAGSTN", "2BQRTR_GETDATAGSTN"
                Dim mnu_cap, is_submitted_not_filed As String
                ' The File argument of the DATFILE entry at index 0 names the return; for example
                ' "Form_GSTR3B" becomes "GSTR3B" once "Form_" is removed without regard to case
                ' and the text is upper-cased.
                mnu_cap = getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 0)
                Dim datfile As String
                datfile = getArgColVal("File", mnu_cap)
                is_submitted_not_filed = UCase(Trim(Replace(datfile, "Form_", "", 1, -1, CompareMethod.Text)))
                Call GSTR_mnuVISIBLITY(False, Nothing)
                '--in--getdata gstn,2b getdata gstn,2bq getdata gstn-captions are different
                'datafile variable always contains group id name at index 0 msfg columnwise
                If is_submitted_not_filed = "GSTR9C" Then
                    ' GSTR9C, and GSTR2 under GSTANNUAL, go to frmmain's own handlers, which are
                    ' found by menu key and called directly with an empty EventArgs.
                    frmmain.mnusubGSTR9C_Click(frmmain.mnusubGSTR9C.Item(menu_index(frmmain.mnusubGSTR9C, "GETDATAGSTN")), New System.EventArgs())
                    Exit Sub
                ElseIf special_sw_name = "GSTANNUAL" And is_submitted_not_filed = "GSTR2" Then
                    frmmain.mnusubGSTR9_Click(frmmain.mnusubGSTR9.Item(menu_index(frmmain.mnusubGSTR9, "GETDATA2A_ANNUAL")), New System.EventArgs())
                    Exit Sub
                ElseIf UCase(Trim(selected_row_imptype)) = "2BGETDATAGSTN" Or UCase(Trim(selected_row_imptype)) = "2BQRTR_GETDATAGSTN" Then
                    Call mnuGSTRereturnArr_Click_Event(is_submitted_not_filed, selected_row_imptype, "", False)
                Else
                    Call mnuGSTRereturnArr_Click_Event(is_submitted_not_filed, "GETDATAGSTN", "", False)
                End If
            Case "BROWSEANDIMPORT"
                Dim eretuploaded, eret_filed_msg As String
                Dim mnu_cap As String
                eretuploaded = getArgColVal("File", getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 0))
                eret_filed_msg = getArgColVal("Category", getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 0))
                ' Import is refused when the return is already uploaded or completed. The message
                ' shows the JSONGRPID value with GSTR2 mapped to GSTR2A and "GSTR" turned into
                ' "GSTR-", so "GSTR2" appears as "GSTR-2A".
                If (IsGSTRAlreadyUploaded(eretuploaded, eret_filed_msg, True, False, Nothing)) Or is_gst_return_completed(Replace(getArgColVal("File", getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 0)), "Form_", "", 1, -1, CompareMethod.Text), False) Then
                    mnu_cap = getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "JSONGRPID", 0)
                    If UCase(Trim(mnu_cap)) = "GSTR2" Then mnu_cap = "GSTR2A"
                    '---Return Has laready been submitted or filed so can't import.....
                    '--Submitted or filed msg if file is uploaded
                    mnu_cap = Replace(mnu_cap, "GSTR", "GSTR-", 1, -1, CompareMethod.Text)
                    MsgWelrezo("2486", "Form", mnu_cap, "")
                    Exit Sub
                ElseIf IsAnySubwindowEntered(msfg1.Row, -1) Then
                    mnu_cap = getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "JSONGRPID", 0)
                    If UCase(Trim(mnu_cap)) = "GSTR2" Then mnu_cap = "GSTR2A"
                    mnu_cap = Replace(mnu_cap, "GSTR", "GSTR-", 1, -1, CompareMethod.Text)
                    If MsgWelrezo("2487", "Form", mnu_cap, "") = MsgBoxResult.No Then Exit Sub
                End If
                ' impcon is set before the modal frmblankforms opens, and
                ' after_blankform_close_process runs once it closes. The form is disposed only
                ' when IsFormLoaded reports it is no longer loaded.
                impcon = 35
                frmblankforms.ShowDialog()
                If Not IsFormLoaded("frmblankforms", "") Then Disposeforms(frmblankforms)
                after_blankform_close_process()
            Case "BROWSEIMPORT_MSWORD", "2BBROWSEANDIMPORT"
                ' A return that is submitted or filed shows the lock message and stops here.
                If IsGStSubmittedOrFiled(msfg1, Replace(getArgColVal("File", getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 0)), "Form_", "", 1, -1, CompareMethod.Text), "", -1, "SUBMITTED_OR_FILED", False) Then
                    Dim ims As String
                    ims = Replace(getArgColVal("File", getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 0)), "Form_", "", 1, -1, CompareMethod.Text)
                    gst_lock_msg(ims)
                    Exit Sub
                ElseIf UCase(Trim(Replace(getArgColVal("File", getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 0)), "Form_", "", 1, -1, CompareMethod.Text))) = "GSTR3B" And is_currmonth_selectd_forQRMP("", True, False) Then
                    Dim currMnth As Short
                    Dim option9 As String
                    currMnth = RetrunMonthNumber(UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", "")))))
                    option9 = getmonthfromnumber(currMnth - 2, True) & ", " & getmonthfromnumber(currMnth - 1, True) & " && " & getmonthfromnumber(currMnth, True)
                    If MsgWelrezo("2175", "monthval", option9, "") = MsgBoxResult.No Then Exit Sub
                ElseIf IsAnySubwindowEntered(msfg1.Row, -1) Then
                    ' From assessment year 2023, a 2B import asks only when the books-present
                    ' constant evaluates to YES; all other cases ask with message 1726.
                    If ay_First_part >= 2023 And selected_row_imptype = "2BBROWSEANDIMPORT" Then
                        If UCase(Trim(get_result_from_formula(msfg1, GetGlobalConstantValue("GC_Gstr2b_BooksPresent", "")))) = "YES" Then
                            If MsgWelrezo("3115", "", "", "") = MsgBoxResult.No Then Exit Sub
                        End If
                    Else
                        If MsgWelrezo("1726", "", "", "") = MsgBoxResult.No Then Exit Sub
                    End If
                End If
                ' 2BBROWSEANDIMPORT uses 41, the same value as the 4A browse, and the Word import
                ' uses 43.
                If UCase(Trim(selected_row_imptype)) = "2BBROWSEANDIMPORT" Then
                    impcon = 41
                Else
                    impcon = 43 'BROWSEIMPORT_MSWORD
                End If
                frmblankforms.ShowDialog()
                If Not IsFormLoaded("frmblankforms", "") Then Disposeforms(frmblankforms)
                after_blankform_close_process()
            Case "JSONBRWSE_RPT"
                Dim jsonfile As String
                jsonfile = getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 0)
                Dim eretuploaded As String
                eretuploaded = getArgColVal("File", jsonfile)
                Dim is_submitted_not_filed As String
                is_submitted_not_filed = UCase(Trim(Replace(eretuploaded, "Form_", "", 1, -1, CompareMethod.Text)))
                ' The JSON report path passes the return name with "GET_PAPRRTN".
                Call mnuGSTRereturnArr_Click_Event(is_submitted_not_filed, "GET_PAPRRTN", "", False)
            Case "4AGETDATAGSTN"
                Call mnuGSTRereturnArr_Click_Event("GSTR4A", "4AGETDATAGSTN", "", False)
            Case "4AGET_PAPRRTN"
                Call mnuGSTRereturnArr_Click_Event("GSTR4A", "4AGET_PAPRRTN", "", False)
            Case "4ABROWSEANDIMPORT"
                ' Unlike the other branches, the 4A browse reads the DATFILE entry at index 2
                ' instead of 0.
                If IsGStSubmittedOrFiled(msfg1, Replace(getArgColVal("File", getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 2)), "Form_", "", 1, -1, CompareMethod.Text), "", -1, "SUBMITTED_OR_FILED", False) Then
                    Dim ims As String
                    ims = Replace(getArgColVal("File", getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(msfg1.Row, 27)), "DATFILE", 2)), "Form_", "", 1, -1, CompareMethod.Text)
                    gst_lock_msg(ims)
                    Exit Sub
                ElseIf IsAnySubwindowEntered(msfg1.Row, -1) Then
                    If MsgWelrezo("1726", "", "", "") = MsgBoxResult.No Then Exit Sub
                End If
                impcon = 41
                frmblankforms.ShowDialog()
                If Not IsFormLoaded("frmblankforms", "") Then Disposeforms(frmblankforms)
                after_blankform_close_process()
            Case "JSONGETDATA"
                ' The command is forwarded by the GC_GSTR9_9A_CAPTION formula result, and any
                ' caption other than the two tested does nothing.
                If get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9/9C" Then
                    frmmain.mnusubGetData_Click(frmmain.mnusubGetData.Item(menu_index(frmmain.mnusubGetData, "GETDATAGSTR1")), New System.EventArgs())
                ElseIf get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GC_GSTR9_9A_CAPTION", "")) = "GSTR-9A" Then
                    frmmain.mnusubGSTR9_Click(frmmain.mnusubGSTR9.Item(menu_index(frmmain.mnusubGSTR9, "GSTR4_GETDATA")), New System.EventArgs())
                End If
        End Select
        Exit Sub
ErrHandler:
        ' Errors from any branch are logged with the method name and are not raised.
        msglog(Err.Description & Space(10) & "mnusubGSTJson_Click", False, True)
	End Sub

    ''' <summary>
    ''' When SetByvalValues is False the sub-window list is built from MDIItax.MSFG_GST and merged
    ''' into any eret_subwindows passed in; when True the passed list is written unchanged.
    ''' </summary>
    Private Sub Update_GST_eReturnGenTbls(ByVal GSTR_Group_ID As String, Optional ByVal SetByvalValues As Boolean = False, Optional ByVal eret_subwindows As String = "")
        On Error GoTo ErrHandler
        Dim frmfbtindex, trow, msfg1index As Integer
        If Not SetByvalValues Then
            ' The grid is scanned upward from the last row and stops at the first row whose column
            ' 0 lacks "+", so only the trailing block of "+" rows is collected. Each row is
            ' resolved through column 17 and contributes the column 8 name of the found row.
            For trow = MDIItax.MSFG_GST.Rows - 1 To 0 Step -1
                If InStr(1, MDIItax.MSFG_GST.TextMatrix(trow, 0), "+") > 0 Then
                    frmfbtindex = searchforsubwindow(MDIItax.MSFG_GST, 17, MDIItax.MSFG_GST.TextMatrix(trow, 0), -1, -1, False)
                    ' A name is skipped if it already appears in the list as a whole entry, so
                    ' each name is added once.
                    If InStr(1, ";" & eret_subwindows & ";", ";" & MDIItax.MSFG_GST.TextMatrix(frmfbtindex, 8) & ";", CompareMethod.Text) = 0 Then
                        eret_subwindows = eret_subwindows & ";" & MDIItax.MSFG_GST.TextMatrix(frmfbtindex, 8)
                    End If
                Else
                    Exit For
                End If
            Next trow
            ' The leading separator is dropped, so ";A;B" becomes "A;B".
            If Mid(eret_subwindows, 1, 1) = ";" Then eret_subwindows = Mid(eret_subwindows, 2)
        End If
        ' This form's own grid is written only while the form is loaded.
        If IsFormLoaded("frmfbt", "") Then
            msfg1.TextMatrix(2, 43) = GSTR_Group_ID
            msfg1.TextMatrix(2, 44) = eret_subwindows
        End If
        'frmfbt is loded inside frmmain where eretarray is assign to msfg tbl...so assingning frmmain.msfg1...itself
        Dim Jsongrupcol, eretarray As Object
        ' The group key in frmmain row 7, column 29 is looked up in column 10, and column 17 of
        ' that row holds "+" and an MSFGsw index. For "+3", InStr gives 1 and Val of the text from
        ' position 2 gives 3.
        Jsongrupcol = Trim(frmmain.msfg1.TextMatrix(7, 29))
        msfg1index = searchforindex(frmmain.msfg1, Jsongrupcol, frmmain.msfg1.Rows - 1, 10, False, 0, "")
        eretarray = InStr(1, Trim(frmmain.msfg1.TextMatrix(msfg1index, 17)), "+") 'eretarray is array-if +
        frmfbtindex = Val(Mid(Trim(frmmain.msfg1.TextMatrix(msfg1index, 17)), eretarray + 1))
        ' The same two values go to the sub-window grid and the MDI GST grid so every copy
        ' matches.
        frmmain.MSFGsw(frmfbtindex).TextMatrix(2, 43) = GSTR_Group_ID
        frmmain.MSFGsw(frmfbtindex).TextMatrix(2, 44) = eret_subwindows
        MDIItax.MSFG_GST.TextMatrix(2, 43) = GSTR_Group_ID
        MDIItax.MSFG_GST.TextMatrix(2, 44) = eret_subwindows
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Update_GST_eReturnGenTbls", False, True)
    End Sub

    ''' <summary>
    ''' Selecting appends row numbers to Items as a comma list, and deselecting reads that list
    ''' back, so the caller must keep Items between the two calls.
    ''' </summary>
    Public Sub SelectAndDeselectAllSubTbales(ByVal Deselect As Boolean, ByRef Items As String, ByVal ExportExcelcategory As String, ByRef msfg1 As AxwingridCAERPV1.Axwingrid)
        Dim startIndex, endIndex As Integer
        On Error GoTo ErrHandler
        Dim row, cnt, i As Integer
        Dim checkredraw As Boolean
        Dim strary() As String
        ' Redraw is off during the bulk edits and is restored to its earlier value on both the
        ' normal and the error path.
        checkredraw = msfg1.Redraw
        msfg1.Redraw = False
        If Not Deselect Then
            'to select all tables
            startIndex = searchforcategory(msfg1, ExportExcelcategory, 0, 0, "")
            endIndex = msfg1.Rows - 1
            For row = startIndex To msfg1.Rows - 1
                If msfg1.TextMatrix(row, 14) <> ExportExcelcategory Then
                    endIndex = row - 1
                    Exit For
                End If
            Next
            For row = startIndex To endIndex
                ' Only rows whose column 7 is not 1 are ticked and recorded. For example, an Items
                ' of "5" with rows 10 and 12 ticked becomes "5,10,12".
                If check_condition_cdbl(1, Trim(msfg1.TextMatrix(row, 7)), "NOTEQUAL") Then
                    Items = Items & "," & row
                    msfg1.TextMatrix(row, 7) = Space(5) & CStr(1)
                End If
            Next row
            If Mid(Items, 1, 1) = "," Then Items = Mid(Items, 2)
        Else
            'to deselect previously selected tables
            strary = Split(Items, ",")
            ' An empty Items sets cnt to -1 so the loop does not run; otherwise each listed row
            ' still holding 1 is reset to 0.
            If Items = "" Then
                cnt = -1
            Else
                cnt = UBound(strary)
            End If
            For i = LBound(strary) To cnt 'tbl cnt
                If check_condition_cdbl(1, Trim(msfg1.TextMatrix(strary(i), 7)), "EQUAL") Then
                    msfg1.TextMatrix(strary(i), 7) = 0
                End If
            Next i
        End If
        showrowswhilefromulaprocess(msfg1, startIndex, endIndex, False, False, False)
        msfg1.Redraw = checkredraw
        msfg1.Refresh()
        Exit Sub
ErrHandler:
        msfg1.Redraw = checkredraw
        msglog(Err.Description & Space(10) & "SelectAndDeselectAllSubTbales", False, True)
    End Sub
End Class
