' Lists the user-defined field names kept in three UserList.mdb tables, and lets the user rename
' or delete them in place. setgrid reads ulistitem, ulistitemsub and listitemsfrm, filtered by the
' year value ay_First_part, into the grid. It tags each row M, S or E in a hidden column and adds
' blank rows between Index/category groups and between tables. Clicking highlights a row; delete
' and save then call deletelist or editupdate, which find the record matching that row's hidden
' Index, category, fieldname and tag. Each change goes first through conuser and, unless
' BigFirmLic is 1, is repeated against a second UserList.mdb under data_folder_path, after which
' the grid is rebuilt.
Option Strict Off
Option Explicit On
#If SARALPVT <> 1 Then
Imports System.Data.SqlClient
#End If
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support
Partial Friend Class frmUserlist
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid row whose column 1 cell is currently highlighted; the click handler repaints it white
    ''' before highlighting a new row, and setgrid resets it to 0.
    ''' </summary>
    Private lastrow As Integer
    ''' <summary>
    ''' Connection to UserList.mdb under Miscdb_Folder_Path. It is opened in form_load_manual, read
    ''' by setgrid, used by deletelist and editupdate when no second database is requested, and
    ''' closed in FormClosed.
    ''' </summary>
    Dim conuser As ADODB.Connection
    ''' <summary>
    ''' Set to 1 once Load finishes and cleared by the first Activated event, so the grid is built
    ''' once per load rather than on every reactivation.
    ''' </summary>
    Dim frmUserlist_loadcompleted As Byte = 0

    ''' <summary>
    ''' This button only dismisses the edit frame, doing the same as the cancel image; it does not
    ''' close the form.
    ''' </summary>
    Private Sub cmdclose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdclose.Click
        On Error GoTo Err_
        Call imgcancel_Click(imgcancel, New System.EventArgs())
        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "cmdClose_Click"
        Call msglog(errstr1, 0, 1)
    End Sub
    ''' <summary>
    ''' Delete is applied in two steps. The record is removed from conuser's database first, and
    ''' only if a record was found there is the deletion repeated on the second database and the
    ''' grid rebuilt. If nothing matched, the grid is left as it is.
    ''' </summary>
    Private Sub cmddelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmddelete.Click

        On Error GoTo Err_
        If deletelist() = True Then
            ' The True argument makes deletelist open the Otherdata copy of UserList.mdb; its
            ' result is ignored, so a miss there does not stop the grid refresh.
            If BigFirmLic <> 1 Then
                Call deletelist(True)
            End If
            Call setgrid(0)
        End If
        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "cmddelete_Click"
        Call msglog(errstr1, 0, 1)
    End Sub
    ''' <summary>
    ''' Deletes the database record that the selected grid row came from and returns True, or False
    ''' when no record matches. Columns 2, 3 and 4 of the row supply Index, category and the M/S/E
    ''' tag, and column 1 the fieldname. Each table is scanned in turn and only the one whose tag
    ''' matches can give a hit, so at most one record is removed, the first in Index,category order.
    ''' With Updt_DPUserList True it uses its own connection to
    ''' data_folder_path\Otherdata\UserList.mdb and closes it on every exit; otherwise it borrows
    ''' conuser and leaves it open.
    ''' </summary>
    Private Function deletelist(Optional ByRef Updt_DPUserList As Boolean = False) As Boolean
        On Error GoTo Err_
        Dim rsuser As New ADODB.Recordset, rsuser1 As ADODB.Recordset, rsuser2 As ADODB.Recordset, conuser1 As ADODB.Connection
        ' And binds tighter than Or, so the selection test (non-white column 1 cell with text) is
        ' skipped when Updt_DPUserList is True. That second pass relies on the grid row still
        ' being the one the first pass matched, since the grid is not rebuilt in between.
        If msfglist.CellBackColor.Equals(System.Drawing.Color.White) = False And (msfglist.Col = 1) And Trim(msfglist.Text) <> "" Or Updt_DPUserList = True Then
            If Updt_DPUserList = True Then
                conuser1 = New ADODB.Connection
                Dim databasepath As String

                databasepath = data_folder_path & "\Otherdata\UserList.mdb"
                ' If the second database cannot be opened, the function returns False without
                ' changing anything.
                If OpenDBConnection_Common(conuser1, databasepath, False, False, -1, True, 0, False, False, "deletelist") Then
                Else
                    Exit Function
                End If
            Else
                conuser1 = conuser
            End If
            ' Keeps records whose year range covers ay_First_part, where a zero, blank or null
            ' bound counts as open. For example, From_Year 0 with To_Year 0 is always kept, while
            ' a To_Year below ay_First_part drops the record. The dynamic optimistic cursor allows
            ' matching records to be deleted through it, and the filter and order are the same as
            ' in setgrid.
            rsuser.Open("select * from ulistitem where (From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True) order by index,category", conuser1, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If rsuser.EOF = False And rsuser.BOF = False Then rsuser.MoveFirst()
            Dim field_not_null As Integer
            Do While rsuser.EOF = False
                ' Records with a null Index, category or fieldname are skipped rather than
                ' compared against the grid text.
                If IsDBNull(rsuser.Fields("Index").Value) OrElse IsDBNull(rsuser.Fields("category").Value) OrElse IsDBNull(rsuser.Fields("fieldname").Value) Then field_not_null = 0 Else field_not_null = 1
                If field_not_null Then
                    ' The fieldname comparison trims both sides, so extra spaces do not block a
                    ' match; Index and category are compared against the ToString text that
                    ' setgrid wrote into the grid.
                    If rsuser.Fields("Index").Value = msfglist.TextMatrix(msfglist.Row, 2) And rsuser.Fields("category").Value = msfglist.TextMatrix(msfglist.Row, 3) And (Trim(rsuser.Fields("fieldname").Value) = Trim(msfglist.TextMatrix(msfglist.Row, 1))) And msfglist.TextMatrix(msfglist.Row, 4) = "M" Then
                        ' Only the first hit is deleted, so duplicate records with the same key
                        ' and fieldname lose one copy per call.
                        rsuser.Delete()
                        rsuser.Close()
                        rsuser = Nothing
                        deletelist = True
                        If Updt_DPUserList = True Then
                            conuser1.Close()
                            conuser1 = Nothing
                        End If
                        Exit Function
                    End If
                End If
                rsuser.MoveNext()
            Loop
            rsuser.Close()
            rsuser = Nothing
            ' Reached only when no ulistitem record matched; the sub-item table is searched next,
            ' with the S tag.
            rsuser2 = New ADODB.Recordset
            rsuser2.Open("select * from ulistitemsub where (From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True) order by index,category", conuser1, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If rsuser2.EOF = False And rsuser2.BOF = False Then rsuser2.MoveFirst()
            Do While rsuser2.EOF = False
                If IsDBNull(rsuser2.Fields("Index").Value) OrElse IsDBNull(rsuser2.Fields("category").Value) OrElse IsDBNull(rsuser2.Fields("fieldname").Value) Then field_not_null = 0 Else field_not_null = 1
                If field_not_null Then
                    If rsuser2.Fields("Index").Value = msfglist.TextMatrix(msfglist.Row, 2) And rsuser2.Fields("category").Value = msfglist.TextMatrix(msfglist.Row, 3) And (Trim(rsuser2.Fields("fieldname").Value) = Trim(msfglist.TextMatrix(msfglist.Row, 1))) And msfglist.TextMatrix(msfglist.Row, 4) = "S" Then
                        rsuser2.Delete()
                        rsuser2.Close()
                        rsuser2 = Nothing
                        deletelist = True
                        If Updt_DPUserList = True Then
                            conuser1.Close()
                            conuser1 = Nothing
                        End If
                        Exit Function
                    End If
                End If
                rsuser2.MoveNext()
            Loop
            rsuser2.Close()
            rsuser2 = Nothing

            ' Last table searched, holding the rows setgrid tagged E.
            rsuser1 = New ADODB.Recordset
            rsuser1.Open("select * from listitemsfrm where (From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True) order by index,category", conuser1, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If rsuser1.EOF = False And rsuser1.BOF = False Then rsuser1.MoveFirst()
            Do While rsuser1.EOF = False
                If IsDBNull(rsuser1.Fields("Index").Value) OrElse IsDBNull(rsuser1.Fields("category").Value) OrElse IsDBNull(rsuser1.Fields("fieldname").Value) Then field_not_null = 0 Else field_not_null = 1
                If field_not_null Then
                    If rsuser1.Fields("Index").Value = msfglist.TextMatrix(msfglist.Row, 2) And rsuser1.Fields("category").Value = msfglist.TextMatrix(msfglist.Row, 3) And (Trim(rsuser1.Fields("fieldname").Value) = Trim(msfglist.TextMatrix(msfglist.Row, 1))) And msfglist.TextMatrix(msfglist.Row, 4) = "E" Then
                        rsuser1.Delete()
                        rsuser1.Close()
                        rsuser1 = Nothing
                        deletelist = True
                        If Updt_DPUserList = True Then
                            conuser1.Close()
                            conuser1 = Nothing
                        End If
                        Exit Function
                    End If
                End If
                rsuser1.MoveNext()
            Loop
            rsuser1.Close()
            rsuser1 = Nothing
            ' No record matched in any table, so the function falls through and returns False.
            If Updt_DPUserList = True Then
                conuser1.Close()
                conuser1 = Nothing
            End If
        End If
        Exit Function
' Logs the error and closes the recordsets; the connection is closed here only on the
' second-database pass, since conuser belongs to the form.
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "deletelist"
        Call msglog(errstr1, False, True)
        Call close_recordsetcommon(rsuser, 0, 0, False)
        Call close_recordsetcommon(rsuser2, 0, 0, False)
        Call close_recordsetcommon(rsuser1, 0, 0, False)
        If Updt_DPUserList = True Then
            Call close_adodbconnection_common(conuser1, True)
        End If

    End Function
    ''' <summary>
    ''' Opens the inline edit frame for the current column 1 cell and copies its text into txtedit.
    ''' The grid and the other buttons are disabled so the selection cannot change until save or
    ''' cancel. Blank separator rows and other columns are ignored.
    ''' </summary>
    Private Sub cmdedit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdedit.Click

        On Error GoTo Err_
        If (Trim(msfglist.Text) <> "") And msfglist.Col = 1 Then
            txtedit.Text = msfglist.Text
            cmddelete.Enabled = False
            cmdedit.Enabled = False
            cmdok.Enabled = False
            msfglist.Enabled = False
            fraedit.Visible = True
            txtedit.Focus()
            ' Places the caret without selecting the copied text.
            txtedit.SelectionLength = 0
        End If
        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "cmdedit_Click"
        Call msglog(errstr1, False, 1)
    End Sub
    Private Sub Cmdok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdok.Click
        On Error GoTo Err_

        ' AvoidfrmActivated is raised around Select so that an activation it causes does not run
        ' the Activated handler while the form closes.
        AvoidfrmActivated = 1
        If Not Me.IsHandleCreated Then Me.Select()
        AvoidfrmActivated = 0
        Call Me.Close()
        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "cmdOK_Click"
        Call msglog(errstr1, 0, 1)
    End Sub
    ''' <summary>
    ''' Builds the grid on the first activation after Load, passing True so that an empty list shows
    ''' message 1033 before the form closes. Later activations do nothing because the load flag is
    ''' cleared here, and AvoidfrmActivated suppresses the handler while other code selects or
    ''' closes the form.
    ''' </summary>
    Private Sub frmUserlist_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        On Error GoTo Err_
        If AvoidfrmActivated = 1 Then Exit Sub
        If frmUserlist_loadcompleted = 0 Then Exit Sub
        frmUserlist_loadcompleted = 0
        Call setgrid(True)
        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "frmUserlist_Activate"
        Call msglog(errstr1, 0, 1)
    End Sub

    ''' <summary>
    ''' Routes form-level keys through FormKeyPressEvent, then writes KeyAscii back into the event.
    ''' A value of zero (Keys.None) marks the key handled. Continue_Sub is reached both normally and
    ''' after a logged error.
    ''' </summary>
    Private Sub frmUserlist_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)

        On Error GoTo Err_
        Call FormKeyPressEvent(KeyAscii)
        GoTo Continue_sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "frmUserlist_KeyPress"
        Call msglog(errstr1, 0, 1)
Continue_Sub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = Keys.None Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Runs the one-time setup and then marks loading complete, so the next Activated event fills
    ''' the grid.
    ''' </summary>
    Public Sub frmUserlist_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        On Error GoTo Err_
        Call form_load_manual()
        frmUserlist_loadcompleted = 1
        Exit Sub

Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "frmUserlist_Load"
        Call msglog(errstr1, 0, 1)

    End Sub
    ''' <summary>
    ''' Rebuilds the grid from the three tables through conuser. Row 0 is a header row; each data
    ''' row holds the fieldname in column 1 and Index, category and the M, S or E tag in hidden
    ''' columns 2 to 4. A blank row is added whenever the Index+category key changes within a table,
    ''' and one more before each following table. If all three tables are empty, the form closes
    ''' instead, showing message 1033 only when canshow is True.
    ''' </summary>
    Private Sub setgrid(ByRef canshow As Boolean)
        On Error GoTo Err_
        Dim i As Integer, rsuser As New ADODB.Recordset, rsuser1 As New ADODB.Recordset, rsuser2 As New ADODB.Recordset
        Dim key As String

        key = ""
        ' Forward-only read-only cursors are enough because each table is read once, in the same
        ' filter and order that deletelist and editupdate use.
        rsuser.Open("select * from ulistitem where (From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True) order by index,category", conuser, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        rsuser1.Open("select * from ulistitemsub where (From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True) order by index,category", conuser, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        rsuser2.Open("select * from listitemsfrm where (From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True) order by index,category", conuser, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        If rsuser.BOF = True And rsuser.EOF = True And rsuser1.BOF = True And rsuser1.EOF = True And rsuser2.BOF = True And rsuser2.EOF = True Then
            If canshow Then Call MsgWelrezo("1033", "", "", "")
            rsuser1.Close()
            rsuser.Close()
            rsuser2.Close()
            AvoidfrmActivated = 1
            If Not Me.IsHandleCreated Then Me.Select()
            AvoidfrmActivated = 0
            Call Me.Close()
            Exit Sub
        End If

        ' i tracks the index of the next grid row, and .Rows grows by one for each added row, so
        ' RowPosition(.Rows - 1) = i leaves each row where it was added.
        i = 1
        With msfglist
            .Col = 1
            If rsuser.BOF = False And rsuser.EOF = False Then
                rsuser.MoveFirst()
                ' Seeding key with the first record's key means the first group gets no blank row
                ' above it.
                key = rsuser.Fields("Index").Value.ToString + rsuser.Fields("category").Value.ToString
            End If
            .Rows = 1

            While rsuser.EOF = False
                ' Example: keys 1A, 1A, 2B give rows 1 and 2 for 1A, blank row 3, then row 4 for
                ' 2B, with i ending at 5.
                If key <> rsuser.Fields("Index").Value.ToString + rsuser.Fields("category").Value.ToString Then
                    .Rows = .Rows + 1
                    .TextMatrix(.Rows - 1, 0) = ""
                    .TextMatrix(.Rows - 1, 1) = ""
                    .TextMatrix(.Rows - 1, 2) = ""
                    .TextMatrix(.Rows - 1, 3) = ""
                    .TextMatrix(.Rows - 1, 4) = ""
                    .RowPosition(.Rows - 1) = i
                    i = i + 1
                End If

                .Rows = .Rows + 1
                .TextMatrix(.Rows - 1, 0) = ""
                .TextMatrix(.Rows - 1, 1) = rsuser.Fields("fieldname").Value.ToString
                .TextMatrix(.Rows - 1, 2) = rsuser.Fields("Index").Value.ToString
                .TextMatrix(.Rows - 1, 3) = rsuser.Fields("category").Value.ToString
                .TextMatrix(.Rows - 1, 4) = "M"
                .RowPosition(.Rows - 1) = i
                key = rsuser.Fields("Index").Value.ToString + rsuser.Fields("category").Value.ToString
                rsuser.MoveNext()
                i = i + 1
            End While
            rsuser.Close()

            ' key is reset to this table's first key, so its first group gets no extra separator;
            ' if this table is empty, the loop does not run.
            If rsuser1.BOF = False And rsuser1.EOF = False Then
                rsuser1.MoveFirst()
                key = rsuser1.Fields("Index").Value.ToString + rsuser1.Fields("category").Value.ToString
            End If
            ' After a non-empty earlier section, i is bumped and .Rows set to it, which appends
            ' one blank row between tables. Continuing the example, i becomes 6, rows 0 to 5
            ' exist, and the first S row lands at 6. When no rows were added, i stays 1 and no
            ' blank row is inserted.
            If i <> 1 Then i = i + 1
            .Rows = i
            While rsuser1.EOF = False
                If key <> rsuser1.Fields("Index").Value.ToString + rsuser1.Fields("category").Value.ToString Then
                    .Rows = .Rows + 1
                    .TextMatrix(.Rows - 1, 0) = ""
                    .TextMatrix(.Rows - 1, 1) = ""
                    .TextMatrix(.Rows - 1, 2) = ""
                    .TextMatrix(.Rows - 1, 3) = ""
                    .TextMatrix(.Rows - 1, 4) = ""
                    .RowPosition(.Rows - 1) = i
                    i = i + 1
                End If

                .Rows = .Rows + 1
                .TextMatrix(.Rows - 1, 0) = ""
                .TextMatrix(.Rows - 1, 1) = rsuser1.Fields("fieldname").Value.ToString
                .TextMatrix(.Rows - 1, 2) = rsuser1.Fields("Index").Value.ToString
                .TextMatrix(.Rows - 1, 3) = rsuser1.Fields("category").Value.ToString
                .TextMatrix(.Rows - 1, 4) = "S"
                .RowPosition(.Rows - 1) = i
                key = rsuser1.Fields("Index").Value.ToString + rsuser1.Fields("category").Value.ToString
                rsuser1.MoveNext()
                i = i + 1

            End While
            rsuser1.Close()

            If rsuser2.BOF = False And rsuser2.EOF = False Then
                rsuser2.MoveFirst()
                key = rsuser2.Fields("Index").Value.ToString + rsuser2.Fields("category").Value.ToString
            End If
            ' Same table break before listitemsfrm, whose rows are tagged E.
            If i <> 1 Then i = i + 1
            .Rows = i
            While rsuser2.EOF = False
                If key <> rsuser2.Fields("Index").Value.ToString + rsuser2.Fields("category").Value.ToString Then
                    .Rows = .Rows + 1
                    .TextMatrix(.Rows - 1, 0) = ""
                    .TextMatrix(.Rows - 1, 1) = ""
                    .TextMatrix(.Rows - 1, 2) = ""
                    .TextMatrix(.Rows - 1, 3) = ""
                    .TextMatrix(.Rows - 1, 4) = ""
                    .RowPosition(.Rows - 1) = i
                    i = i + 1
                End If

                .Rows = .Rows + 1
                .TextMatrix(.Rows - 1, 0) = ""
                .TextMatrix(.Rows - 1, 1) = rsuser2.Fields("fieldname").Value.ToString
                .TextMatrix(.Rows - 1, 2) = rsuser2.Fields("Index").Value.ToString
                .TextMatrix(.Rows - 1, 3) = rsuser2.Fields("category").Value.ToString
                .TextMatrix(.Rows - 1, 4) = "E"
                .RowPosition(.Rows - 1) = i
                key = rsuser2.Fields("Index").Value.ToString + rsuser2.Fields("category").Value.ToString
                rsuser2.MoveNext()
                i = i + 1

            End While
            rsuser2.Close()

            ' Column 0 of every row, header and separators included, is painted grey as a margin.
            ' lastrow is reset because the old highlight is gone after the rebuild.
            For i = 0 To .Rows - 1
                .Row = i
                .Col = 0
                .CellBackColor = ColorTranslator.FromOle(RGB(192, 192, 192))
            Next
            lastrow = 0
            .Row = 0
            .Col = 1
        End With
        Exit Sub

Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "setgrid"
        Call msglog(errstr1, False, True)
        Call close_recordsetcommon(rsuser, 0, 0, False)
        Call close_recordsetcommon(rsuser1, 0, 0, False)
        Call close_recordsetcommon(rsuser2, 0, 0, False)

    End Sub
    ''' <summary>
    ''' Renames the record behind the selected row to the trimmed txtedit text and returns True. It
    ''' returns False when the text is over 255 characters, nothing is selected, no record matches,
    ''' or the stored name already equals the new text. Matching works as in deletelist, first hit
    ''' only, and Updt_DPUserList opens the second database the same way, but here the selection
    ''' test also applies on that pass.
    ''' </summary>
    Private Function editupdate(Optional ByRef Updt_DPUserList As Boolean = False) As Boolean
        On Error GoTo Err_
        Dim rsuser As New ADODB.Recordset, rsuser1 As ADODB.Recordset, rsuser2 As ADODB.Recordset, conuser1 As ADODB.Connection
        ' Each flag is 1 only while its recordset's Update runs, so the error handler can pass
        ' that state to close_recordsetcommon for the recordset that failed.
        Dim updatecount As Byte, updatecount1 As Byte, updatecount2 As Byte
        ' Length is measured after trimming; message 1004 is shown and nothing is written.
        If (Len(Trim(txtedit.Text))) > 255 Then
            Call MsgWelrezo("1004", "", "", "")
            Exit Function
        End If
        If msfglist.CellBackColor.Equals(System.Drawing.Color.White) = False And (msfglist.Col = 1) Then
            If Updt_DPUserList = True Then
                conuser1 = New ADODB.Connection
                Dim databasepath As String

                databasepath = data_folder_path & "\Otherdata\UserList.mdb"
                If OpenDBConnection_Common(conuser1, databasepath, False, False, -1, True, 0, False, False, "editupdate") Then
                Else
                    Exit Function
                End If
            Else
                conuser1 = conuser
            End If
            rsuser.Open("select * from ulistitem where (From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True) order by index,category", conuser1, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If rsuser.EOF = False And rsuser.BOF = False Then rsuser.MoveFirst()
            Dim field_not_null As Integer
            Do While rsuser.EOF = False
                If IsDBNull(rsuser.Fields("Index").Value) OrElse IsDBNull(rsuser.Fields("category").Value) OrElse IsDBNull(rsuser.Fields("fieldname").Value) Then field_not_null = 0 Else field_not_null = 1
                If field_not_null Then
                    If rsuser.Fields("Index").Value = msfglist.TextMatrix(msfglist.Row, 2) And rsuser.Fields("category").Value = msfglist.TextMatrix(msfglist.Row, 3) And (Trim(rsuser.Fields("fieldname").Value) = Trim(msfglist.TextMatrix(msfglist.Row, 1))) And msfglist.TextMatrix(msfglist.Row, 4) = "M" Then
                        ' An unchanged name returns False, so imgsave neither repeats the edit on
                        ' the second database nor refreshes the grid.
                        If rsuser.Fields("fieldname").Value = Trim(txtedit.Text) Then
                            rsuser.Close()
                            If Updt_DPUserList = True Then
                                conuser1.Close()
                                conuser1 = Nothing
                            End If
                            Exit Function
                        Else
                            rsuser.Fields("fieldname").Value = Trim(txtedit.Text)
                            updatecount2 = 1
                            rsuser.Update()
                            updatecount2 = 0
                            editupdate = True
                            ' Exit Do leaves only this loop; the function goes on into the other
                            ' tables, whose tag checks cannot match an M row, so they change
                            ' nothing.
                            Exit Do
                        End If
                    End If
                End If
                rsuser.MoveNext()
            Loop
            If rsuser.State = 1 Then rsuser.Close()

            rsuser2 = New ADODB.Recordset
            rsuser2.Open("select * from ulistitemsub where (From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True) order by index,category", conuser1, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If rsuser2.EOF = False And rsuser2.BOF = False Then rsuser2.MoveFirst()
            Do While rsuser2.EOF = False
                If IsDBNull(rsuser2.Fields("Index").Value) OrElse IsDBNull(rsuser2.Fields("category").Value) OrElse IsDBNull(rsuser2.Fields("fieldname").Value) Then field_not_null = 0 Else field_not_null = 1
                If field_not_null Then
                    If rsuser2.Fields("Index").Value = msfglist.TextMatrix(msfglist.Row, 2) And rsuser2.Fields("category").Value = msfglist.TextMatrix(msfglist.Row, 3) And (Trim(rsuser2.Fields("fieldname").Value) = Trim(msfglist.TextMatrix(msfglist.Row, 1))) And msfglist.TextMatrix(msfglist.Row, 4) = "S" Then
                        If IsDBNull(rsuser2.Fields("fieldname").Value) = False Then
                            If rsuser2.Fields("fieldname").Value = Trim(txtedit.Text) Then
                                rsuser2.Close()
                                If Updt_DPUserList = True Then
                                    conuser1.Close()
                                    conuser1 = Nothing
                                End If
                                Exit Function
                            End If
                        End If
                        rsuser2.Fields("fieldname").Value = Trim(txtedit.Text)
                        updatecount1 = 1
                        rsuser2.Update()
                        updatecount1 = 0
                        editupdate = True
                        Exit Do
                    End If
                End If
                rsuser2.MoveNext()
            Loop
            If rsuser2.State = 1 Then rsuser2.Close()

            rsuser1 = New ADODB.Recordset

            rsuser1.Open("select * from listitemsfrm where (From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True) order by index,category", conuser1, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            If rsuser1.EOF = False And rsuser1.BOF = False Then rsuser1.MoveFirst()
            Do While rsuser1.EOF = False
                If IsDBNull(rsuser1.Fields("Index").Value) OrElse IsDBNull(rsuser1.Fields("category").Value) OrElse IsDBNull(rsuser1.Fields("fieldname").Value) Then field_not_null = 0 Else field_not_null = 1
                If field_not_null Then
                    If rsuser1.Fields("Index").Value = msfglist.TextMatrix(msfglist.Row, 2) And rsuser1.Fields("category").Value = msfglist.TextMatrix(msfglist.Row, 3) And (Trim(rsuser1.Fields("fieldname").Value) = Trim(msfglist.TextMatrix(msfglist.Row, 1))) And msfglist.TextMatrix(msfglist.Row, 4) = "E" Then
                        If rsuser1.Fields("fieldname").Value = Trim(txtedit.Text) Then
                            rsuser1.Close()
                            If Updt_DPUserList = True Then
                                conuser1.Close()
                                conuser1 = Nothing
                            End If
                            Exit Function
                        Else
                            rsuser1.Fields("fieldname").Value = Trim(txtedit.Text)
                            updatecount = 1
                            rsuser1.Update()
                            updatecount = 0
                            editupdate = True
                            Exit Do
                        End If
                    End If
                End If
                rsuser1.MoveNext()
            Loop
            If rsuser1.State = 1 Then rsuser1.Close()
            If Updt_DPUserList = True Then
                conuser1.Close()
                conuser1 = Nothing
            End If
        End If
        Exit Function

' Recordsets are closed with their update flags, and the private connection only on the
' second-database pass.
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "editupdate"
        Call msglog(errstr1, False, True)
        Call close_recordsetcommon(rsuser, updatecount2, 0, False)
        Call close_recordsetcommon(rsuser2, updatecount1, 0, False)
        Call close_recordsetcommon(rsuser1, updatecount, 0, False)

        If Updt_DPUserList = True Then
            Call close_adodbconnection_common(conuser1, True)
        End If
    End Function

    ''' <summary>
    ''' Clears IsfrmUserlistLoad so the next load runs form_load_manual's setup again, removes the
    ''' form from the loaded-forms list, and closes conuser if it is open (State 1).
    ''' </summary>
    Private Sub frmUserlist_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


        On Error GoTo Err_
        IsfrmUserlistLoad = 0
        Call Unset_loadedformslist(Me.Name)

        If conuser.State = 1 Then conuser.Close()

        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "frmUserlist_Unload"
        Call msglog(errstr1, 0, 1)


    End Sub
    ''' <summary>
    ''' Hides the edit frame without saving and re-enables the grid and buttons that cmdedit_Click
    ''' disabled; the grid selection is unchanged.
    ''' </summary>
    Private Sub imgcancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgcancel.Click
        On Error GoTo Err_
        fraedit.Visible = False
        cmddelete.Enabled = True
        cmdedit.Enabled = True
        cmdok.Enabled = True
        msfglist.Enabled = True
        msfglist.Focus()
        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "imgcancel_Click"
        Call msglog(errstr1, 0, 1)

    End Sub
    ''' <summary>
    ''' Saving blank text deletes the selected entry instead of renaming it. Otherwise the rename
    ''' goes to conuser's database first; when that changed a record and BigFirmLic is not 1, it is
    ''' repeated on the second database and the grid is rebuilt. The edit frame closes whether or
    ''' not anything changed.
    ''' </summary>
    Private Sub imgsave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgsave.Click
        On Error GoTo Err_
        If Trim(txtedit.Text) = "" Then
            Call cmddelete_Click(cmddelete, New System.EventArgs())
        Else
            If editupdate() = True Then
                If BigFirmLic <> 1 Then
                    Call editupdate(True)
                End If

                Call setgrid(0)
            End If
            fraedit.Visible = False
            cmddelete.Enabled = True
            cmdedit.Enabled = True
            cmdok.Enabled = True
            msfglist.Enabled = True
            msfglist.Focus()
        End If
        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "imgsave_Click"
        Call msglog(errstr1, 0, 1)
    End Sub
    ''' <summary>
    ''' Moves the highlight to the clicked row's column 1 cell: the previous row's cell is painted
    ''' white, then the new one gets RGB(200,200,240). Clicking a blank separator row clears the old
    ''' highlight without setting a new one and leaves lastrow unchanged. cmdedit_Click and
    ''' deletelist also ignore such a row because its text is blank.
    ''' </summary>
    Private Sub msfglist_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfglist.ClickEvent
        On Error GoTo Err_
        ' Column 1 is forced because the highlight and the selection tests in deletelist and
        ' editupdate all work on that column.
        msfglist.Col = 1
        Dim currow As Integer = msfglist.Row
        msfglist.Row = lastrow
        msfglist.CellBackColor = Color.White
        msfglist.Row = currow
        If Trim(msfglist.TextMatrix(currow, 1)) = "" Then Exit Sub
        lastrow = msfglist.Row
        msfglist.CellBackColor = ColorTranslator.FromOle(RGB(200, 200, 240))
        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "msfglist_Click"
        Call msglog(errstr1, 0, 1)
    End Sub
    ''' <summary>
    ''' Double-click opens the editor, as Enter does.
    ''' </summary>
    Private Sub msfglist_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfglist.DblClick
        On Error GoTo Err_
        Call cmdedit_Click(cmdedit, New System.EventArgs())
        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "msfglist_DblClick"
        Call msglog(errstr1, 0, 1)
    End Sub
    ''' <summary>
    ''' The Delete key removes the selected entry through the same path as the delete button.
    ''' </summary>
    Private Sub msfglist_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyDownEvent) Handles msfglist.KeyDownEvent
        On Error GoTo Err_
        If eventArgs.keyCode = System.Windows.Forms.Keys.Delete Then
            Call cmddelete_Click(cmddelete, New System.EventArgs())
        End If
        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "msfglist_KeyDown"
        Call msglog(errstr1, 0, 1)
    End Sub
    ''' <summary>
    ''' Grid keys get the form-level Escape handling first; Enter then opens the editor.
    ''' </summary>
    Private Sub msfglist_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxwingridCAERPV1.__wingrid_KeyPressEvent) Handles msfglist.KeyPressEvent
        On Error GoTo Err_
        Call FormKeyPressEvent(eventArgs.keyAscii)

        If eventArgs.keyAscii = System.Windows.Forms.Keys.Return Then
            Call cmdedit_Click(cmdedit, New System.EventArgs())
        End If
        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "msfglist_KeyPress"
        Call msglog(errstr1, 0, 1)
    End Sub
    ''' <summary>
    ''' Keyboard navigation moves the highlight the same way a click does.
    ''' </summary>
    Private Sub msfglist_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles msfglist.SelChange
        On Error GoTo Err_
        Call msfglist_ClickEvent(msfglist, New System.EventArgs())
        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "msfglist_SelChange"
        Call msglog(errstr1, 0, 1)
    End Sub
    ''' <summary>
    ''' Inside the edit box, Escape cancels and Enter saves. The key is then written back and
    ''' swallowed only if it is zero, as in the form KeyPress handler.
    ''' </summary>
    Private Sub txtedit_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtedit.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        On Error GoTo Err_
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            Call imgcancel_Click(imgcancel, New System.EventArgs())
        ElseIf KeyAscii = System.Windows.Forms.Keys.Return Then
            Call imgsave_Click(imgsave, New System.EventArgs())
        End If
        GoTo Continue_sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "txtedit_KeyPress"
        Call msglog(errstr1, 0, 1)
Continue_Sub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = System.Windows.Forms.Keys.None Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Exposes the designer's component collection to code outside the form.
    ''' </summary>
    Public Function FormComponents() As ComponentModel.ComponentCollection
        Return components.Components
    End Function

    ''' <summary>
    ''' One-time setup: registers the form, and returns early if IsfrmUserlistLoad shows setup
    ''' already ran. It then sizes the edit box, loads icons and opens conuser. If the database
    ''' cannot be opened, the form is only centred and the grid layout is not applied.
    ''' </summary>
    Public Sub form_load_manual()
        On Error GoTo Err_
        Call set_loadedformslist(Me.Name)
        If IsfrmUserlistLoad = 1 Then Exit Sub
        IsfrmUserlistLoad = 1
        txtedit.AutoSize = False
        txtedit.Height = VB6.TwipsToPixelsY(390)
        conuser = New ADODB.Connection
        cmdclose.BackgroundImage = ImageFromFile(curdir1 & "\icons\x.ico")
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\Tax.ico")
        imgsave.Image = ImageFromFile(curdir1 & "\Icons\savelist.ico")
        imgcancel.Image = ImageFromFile(curdir1 & "\Icons\cancellist.ico")
        ' This is the primary database; deletelist and editupdate open the
        ' data_folder_path\Otherdata copy separately for the second pass.
        If OpenDBConnection_Common(conuser, Miscdb_Folder_Path & "\UserList.mdb", False, False, -1, True, 0, False, False, "frmuserlist-Form_Load") Then
        Else
            Me.CenterToScreen()
            Exit Sub
        End If
        ' Column 0 is a 500-twip margin, and column 1 takes the grid width less 650 twips. Columns
        ' 2 to 4 are hidden at width 0 but still hold the keys that deletelist and editupdate
        ' match on.
        msfglist.ColWidth(0) = 500
        msfglist.ColWidth(1) = VB6.PixelsToTwipsX(msfglist.Width) - 650
        msfglist.ColWidth(2) = 0
        msfglist.ColWidth(3) = 0
        msfglist.ColWidth(4) = 0

        fraedit.BackColor = ColorTranslator.FromOle(form2dcolorin)
        Me.BackColor = ColorTranslator.FromOle(form2dcolorin)
        cmdclose.BackColor = ColorTranslator.FromOle(form2dcolorin)
        cmddelete.BackColor = ColorTranslator.FromOle(form2dcolorin)
        cmdedit.BackColor = ColorTranslator.FromOle(form2dcolorin)
        cmdok.BackColor = ColorTranslator.FromOle(form2dcolorin)
        imgsave.Image = ImageFromFile(curdir1 & "\icons\savelist.ico")
        imgcancel.Image = ImageFromFile(curdir1 & "\icons\cancellist.ico")
        msfglist.ColAlignment(1) = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftCenter

        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "frmuserlist_form_load_manual"
        Call msglog(errstr1, 0, 1)
    End Sub
    ''' <summary>
    ''' Escape closes the edit frame if it is open, otherwise the whole form; other keys are
    ''' ignored. The AvoidfrmActivated guard keeps Select from running the Activated handler during
    ''' the close.
    ''' </summary>
    Public Sub FormKeyPressEvent(ByRef KeyAscii As Integer)
        On Error GoTo Err_
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            If fraedit.Visible = True Then
                Call imgcancel_Click(imgcancel, New System.EventArgs())
            Else
                AvoidfrmActivated = 1
                If Not Me.IsHandleCreated Then Me.Select()
                AvoidfrmActivated = 0
                Call Me.Close()
            End If
        End If
        Exit Sub
Err_:
        Dim errstr1 As String
        errstr1 = Err.Description & Space(10) & "frmUserlist_FormKeyPressEvent"
        Call msglog(errstr1, 0, 1)
    End Sub
End Class
