' Creates database tables on demand and opens return forms from this main form.
' CREATE_TABLE_STATIC_MIS and CREATE_TABLE test for a table by running a SELECT on it. An error
' whose number and text mark the table as missing is what makes them run the DDL string they were
' given. Both return a status message rather than raising. DirectOrPopup and
' mnuformBA_Paperret_Click choose which form-opening routine to call from the caller's mode, the
' form list in str_forms and the GST_Software flag.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.IO
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form
#Region "Upgrade Support "
#End Region
    ''' <summary>
    ''' Returns "Table X already exist" when the probe SELECT succeeds. Returns "Table X created
    ''' successfully" after a missing-table error. Returns "Database error" when the connection
    ''' fails or a different error number occurs.
    ''' </summary>
    Public Function CREATE_TABLE_STATIC_MIS(ByRef Table_name As String, Optional ByRef strTable_structure As String = "", Optional ByRef Dbpath As String = "") As String
        On Error GoTo ErrHand
        Dim Conn As ADODB.Connection = New ADODB.Connection
        Dim RS_check_Entry_Exist As ADODB.Recordset = New ADODB.Recordset
        Dim Constr As String
        Dim ReturnValue As String
        ' An empty Dbpath falls back to MIS.mdb inside miscdb_Folder_Path.
        If Dbpath = "" Then
            Constr = miscdb_Folder_Path & "\MIS.mdb"
        Else
            Constr = Dbpath
        End If
        If Not (OpenDBConnection_Common(Conn, Constr, False, False, -1, True, 0, False, False, "CREATE_TABLE_STATIC_MIS")) Then
            CREATE_TABLE_STATIC_MIS = "Database error"
            Exit Function
        End If
        ' The open succeeds only if the table exists; a missing table jumps straight to ErrHand.
        RS_check_Entry_Exist.Open("select * from " & Table_name, Conn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        ReturnValue = "Table " & Table_name & " already exist"
        RS_check_Entry_Exist.Close()
        Conn.Close()
        CREATE_TABLE_STATIC_MIS = ReturnValue
        Exit Function
ErrHand:
        ' The same error number with a description matching neither phrase leaves ReturnValue
        ' unassigned, so the caller gets no status text.
        If Err.Number = -2147217865 Then
            If InStr(1, Err.Description, "The Microsoft Jet database engine cannot find the input table or query") > 0 Or InStr(1, Err.Description, "Make sure it exists and that its name is spelled correctly.") > 0 Then
                ' GoTo -1 clears the error currently being handled. Without it, the new handler
                ' could not take effect and a DDL failure would not reach errHand1.
                On Error GoTo -1
                On Error GoTo errHand1
                ' A blank structure string runs nothing, yet the code below still reports the
                ' table as created.
                If Trim(strTable_structure) <> "" Then
                    Conn.Execute(strTable_structure)
                    Conn.Close()
                End If
                Sleep(500)
                ReturnValue = "Table " & Table_name & " created successfully"
            End If
        Else
            ReturnValue = "Database error"
            msglog((Err.Description & VB.Space(10) & "CREATE_TABLE_STATIC_MIS"), False, True)
        End If
        close_recordsetcommon(RS_check_Entry_Exist, 0, 0, False)
        close_adodbconnection_common(Conn, True)
        CREATE_TABLE_STATIC_MIS = ReturnValue
        Exit Function
' The DDL failed before ReturnValue was set, so the value returned here is whatever ErrHand had
' assigned, normally nothing.
errHand1:
        msglog((Err.Description & VB.Space(10) & "CREATE_TABLE_STATIC_MIS_extra"), False, True)
        close_recordsetcommon(RS_check_Entry_Exist, 0, 0, False)
        close_adodbconnection_common(Conn, True)
        CREATE_TABLE_STATIC_MIS = ReturnValue
    End Function
    ''' <summary>
    ''' The probe works like CREATE_TABLE_STATIC_MIS, but with issql = 1 it connects through the SQL
    ''' connection string built from the Sqlname settings instead of the Db_name path.
    ''' </summary>
    Public Function CREATE_TABLE(ByRef Table_name As String, ByRef Db_name As String, Optional ByRef strTable_structure As String = "", Optional ByRef issql As Byte = 0, Optional ByRef Sqlname As String = "") As String
        'This function will check if table is already created or not?
        'If not then it will create another functin will be called which will create the table and its format

        On Error GoTo ErrHand
        Dim Conn As ADODB.Connection = New ADODB.Connection
        Dim RS_check_Entry_Exist As ADODB.Recordset = New ADODB.Recordset
        Dim ReturnValue As String
        If issql = 1 Then
            Conn.ConnectionString = GetSQLConstrFrmSettingValues(Sqlname, False, Nothing, False)
            Conn.Open("", "", "", )
        Else
            If Not (OpenDBConnection_Common(Conn, Db_name, False, False, -1, True, 0, False, False, "CREATE_TABLE")) Then
                CREATE_TABLE = "Database error"
                Exit Function
            End If
        End If

        RS_check_Entry_Exist.Open("select * from " & Table_name, Conn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        ReturnValue = "Table " & Table_name & " already exist"
        RS_check_Entry_Exist.Close()
        Conn.Close()
        CREATE_TABLE = ReturnValue
        Exit Function
ErrHand:
        If Err.Number = -2147217865 Then
            ' The SQL Server "Invalid object name" text counts as a missing table only for SQL
            ' connections. The Jet phrases are accepted for either kind.
            If InStr(1, Err.Description, "The Microsoft Jet database engine cannot find the input table or query") > 0 Or InStr(1, Err.Description, "Make sure it exists and that its name is spelled correctly.") > 0 Or ((InStr(1, UCase(Err.Description), "INVALID OBJECT NAME", CompareMethod.Text) > 0) And issql = 1) Then
                ' ExecuteQry handles its own errors and returns False on failure, so the success
                ' message is set only when the DDL actually ran or was blank.
                If ExecuteQry(strTable_structure, Conn) = True Then
                    Sleep(500)
                    ReturnValue = "Table " & Table_name & " created successfully"
                End If
            End If
        Else
            ReturnValue = "Database error"
            msglog((Err.Description & VB.Space(10) & "CREATE_TABLES"), False, True)
        End If
        close_adodbconnection_common(Conn, True)
        close_recordsetcommon(RS_check_Entry_Exist, 0, 0, False)
        CREATE_TABLE = ReturnValue
    End Function
    ''' <summary>
    ''' Returns True for a blank query without touching the connection. On an execution error it
    ''' logs the query text and returns the Boolean default, False.
    ''' </summary>
    Private Function ExecuteQry(ByVal qrystr As String, ByRef Conexecute As ADODB.Connection) As Boolean
        On Error GoTo errHand
        If Trim(qrystr) <> "" Then
            Conexecute.Execute((qrystr))
        End If
        ExecuteQry = True
        Exit Function
errHand:
        msglog((Err.Description & " qry: " & qrystr & VB.Space(10) & "ExecuteQry"), False, True)
    End Function
    ''' <summary>
    ''' Returns True only when it opened a form itself, so the caller can skip its own chooser.
    ''' Modes outside 1 to 3 return False.
    ''' </summary>
    Private Function DirectOrPopup(ByRef EnterEretPaper As Byte, ByRef FilledItrNo As String, ByRef RecommendedItrNo As String, Optional ByRef ITROpened As Boolean = False) As Boolean
        On Error GoTo ErrHand
        Select Case (EnterEretPaper)
            Case 1
                If FilledItrNo <> "" Then
                    ' In mode 1 a filled ITR is opened only when there is no recommendation or it
                    ' matches the recommendation. Otherwise the function returns False.
                    If RecommendedItrNo = "" Or FilledItrNo = RecommendedItrNo Then
                        DirectOrPopup = True
                        Call EnterITRForms("Form" & FilledItrNo, True, False, False)
                        Call toolbar_enterdetailsclick(False, ITROpened, "")
                    End If
                Else  'When Filled Itr Is Null
                    ' Counting commas by length difference tests for exactly one listed form. For
                    ' example, str_forms = "2A," has one comma, so the Mid up to that comma gives
                    ' "2A" and opens "Form2A".
                    If Len(str_forms) - Len(Replace(str_forms, ",", "")) = 1 Then
                        DirectOrPopup = True
                        Call EnterITRForms("Form" & Trim(Mid(Trim(str_forms), 1, InStr(1, Trim(str_forms), ",") - 1)), True, False, False)
                        Call toolbar_enterdetailsclick(False, ITROpened, "")
                    End If
                End If

            Case 2
                If FilledItrNo <> "" Then

                    XMLITRForms("Form" & FilledItrNo, False, "")
                    DirectOrPopup = True
                    ' The enter-details toolbar action follows only when ShowEnterDetailsMsg is 3,
                    ' 5 or 6.
                    If ShowEnterDetailsMsg = 3 Or ShowEnterDetailsMsg = 5 Or ShowEnterDetailsMsg = 6 Then
                        Call toolbar_enterdetailsclick(False, False, "")
                    End If
                Else
                    If Len(str_forms) - Len(Replace(str_forms, ",", "")) = 1 Then
                        DirectOrPopup = True
                        ' Setting ShowEnterDetailsMsg to 1 before opening the only listed form
                        ' changes how the toolbar call below behaves.
                        ShowEnterDetailsMsg = 1
                        Call EnterITRForms("Form" & Trim(Mid(Trim(str_forms), 1, InStr(1, Trim(str_forms), ",") - 1)), True, False, False)  'Carefully Observe this Mid(Trim(str_forms),
                        Call toolbar_enterdetailsclick(False, False, "")
                    End If
                End If

            Case 3 'for mix download
                If FilledItrNo <> "" Then

                    ' Mode 3 shows the filled form in DOC mode instead of the XML form used by
                    ' mode 2.
                    Call ShowITRForms("Form" & FilledItrNo, False, 0, "DOC", 0, False, "", 0, 0)
                    DirectOrPopup = True
                    If ShowEnterDetailsMsg = 3 Or ShowEnterDetailsMsg = 5 Or ShowEnterDetailsMsg = 6 Then
                        Call toolbar_enterdetailsclick(False, False, "")
                    End If
                Else
                    If Len(str_forms) - Len(Replace(str_forms, ",", "")) = 1 Then
                        DirectOrPopup = True
                        ShowEnterDetailsMsg = 1
                        Call EnterITRForms("Form" & Trim(Mid(Trim(str_forms), 1, InStr(1, Trim(str_forms), ",") - 1)), True, False, False)  'Carefully Observe this Mid(Trim(str_forms),
                        Call toolbar_enterdetailsclick(False, False, "")
                    End If
                End If

        End Select
        Exit Function
ErrHand:
        msglog((Err.Description & VB.Space(10) & "DirectOrPopup"), False, True)
    End Function
    Public Sub mnuformBA_Paperret_Click(Optional ByVal GSTRtag As String = "", Optional ByVal paper_ret_type As Integer = 0)
        On Error GoTo ErrHand
        ' The menu stays disabled while the click runs so it cannot be re-entered. Every exit
        ' path, including the error handler, re-enables it.
        mnuformBA.Enabled = False
        If GST_Software <> 1 Then
            frmforms_form_name = "FormBB"
        Else 'This For Gst Software
            ' For GST builds the form name is the caller's tag in upper case, so "gstr1" and
            ' "GSTR1 " give the same name.
            frmforms_form_name = UCase(Trim(GSTRtag)) 'gstr type will be passed here
        End If
        If GST_Software <> 1 Then
            If BlockFeatures("BBPAPERRETURN", "BB", True) = True Then
                ' When the feature is blocked, a nonzero auto-population mode is forced to 3
                ' before leaving.
                If PaperReturn_Auto <> 0 Then PaperReturn_Auto = 3
                mnuformBA.Enabled = True
                Exit Sub
            End If
        End If
        If GST_Software = 1 Then 'this is for gst software
            If PaperReturn_Auto = 0 Then    'This is when file is not being used for Auto Poulation
                ' Feature usage is recorded only for manual use, not while auto-population is
                ' running.
                Call StoreUsedFeatureInFile("PAPER" & GSTRtag, False)
            End If
            ' A paper_ret_type of 2 selects the XLS form layout. Any other value, and every
            ' non-GST build, uses DOC.
            If (paper_ret_type = 2) Then
                form1_type_forms_show_click_event("XLS", 1, 0, False, "", False, "", 0, 0)
            Else
                form1_type_forms_show_click_event("DOC", 1, 0, False, "", False, "", 0, 0)
            End If
        Else
            form1_type_forms_show_click_event("DOC", 1, 0, False, "", False, "", 0, 0)
        End If
        mnuformBA.Enabled = True
        Exit Sub
ErrHand:
        msglog((Err.Description & VB.Space(10) & "mnuformBA_Paperret_Click"), False, True)
        mnuformBA.Enabled = True
    End Sub
End Class
