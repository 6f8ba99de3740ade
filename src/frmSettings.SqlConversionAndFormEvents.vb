' Converts the program's MIS and StaticMIS data to SQL Server, applies later SQL connection
' setting changes, and handles load, close and key events for the settings form.
' SQLConnectionChange_ApplySetting dispatches on a change code, and codes 3 and 4 run
' SQLConversion. SQLConversion creates or reuses both databases, builds their tables, then fills
' them from Access files or, through MergeDataFromsqltoSQl and Check_OLDSQLOPENED, from the SQL
' connections already open. State is shared through globals such as ConCommonMIS, ConStaticMIS,
' DatabaseType, errinSettings and the database-name variables. Expected failures show a MsgWelrezo
' message code and set errinSettings to 1, while unexpected errors jump to an Err_ label that logs
' through msglog.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports System.IO
Partial Friend Class frmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when both databases exist, carry their tables and have received data. A
    ''' sourceType of 2 reads the Access files under data_folder_path\otherdata, and any other value
    ''' merges from the SQL connections already held in ConCommonMIS and ConStaticMIS.
    ''' </summary>
    Public Function SQLConversion(ByVal sourceType As Byte) As Boolean
        On Error GoTo Err_
        ' The Err_ handler below sets the return value to False.
        SQLConversion = True
        Dim conStr2Get_MDFPath As String, conStr2Get_LDFPath As String, SQLInstanceName As String
        Dim varReturn As Boolean, SrcConString As String, Pwd As String, uid As String, selOLDFILEPATH As String, LDFPath As String, MDFPath As String
        Dim NewConStrMsg As String, errstr As String, ErrDescription As String, fsize As String
        Dim ConPrev As Connection, ConNext As Connection, f_selOLDFILEPATH As String, ConStr As String, varDatabaseType As Byte
        LDFPath = ""
        ' Keeps the starting DatabaseType so the Err_ handler can undo the SQL bit set further
        ' down.
        varDatabaseType = DatabaseType
        ' When the program is running on a client PC, the user must confirm with message 1490, and
        ' answering No stops before anything is touched.
        If (AppRunninginAnyClientPC(CurUserAPPpath, False, False) = True) Then
            errstr = "1490": ErrDescription = "": fsize = "": NewConStrMsg = ""
            If MsgWelrezo(errstr, ErrDescription, fsize, NewConStrMsg) = MsgBoxResult.No Then
                SQLConversion = False
                errinSettings = 1
                Exit Function
            End If
        End If
        SQLInstanceName = Trim(GetCurSetting(frmmain.MsfgInter(0), "SVRNAME", 0, False, "", False))
        uid = Trim(GetCurSetting(frmmain.MsfgInter(0), "AUTHENTICATION_OPT", 0, False, "", False))
        ' uid first holds the authentication option and is replaced by the stored user name only
        ' when that option is "SQL".
        If UCase(Trim(uid)) = "SQL" Then
            uid = Trim(GetCurSetting(frmmain.MsfgInter(0), "UNAME", 0, False, "", False))
            Pwd = Trim(GetCurSetting(frmmain.MsfgInter(0), "PASSWORD", 0, False, "", False))
        End If
        MDFPath = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQL_MDF", 0, False, "", False))
        ' With no MDF folder in the settings, SetDefaultmdfPath is asked for a default, and if it
        ' reports failure the conversion stops with message 1454.
        If MDFPath = "" Then
            If Not SetDefaultmdfPath(MDFPath, LDFPath, SQLInstanceName) Then
                errstr = "1454": ErrDescription = "": fsize = "": NewConStrMsg = ""
                MsgWelrezo(errstr, ErrDescription, fsize, NewConStrMsg)
                SQLConversion = False
                errinSettings = 1
                Exit Function
            End If
        End If
        ConPrev = New Connection
        '////////////MIS database conversion starts here/////////////////
        conStr2Get_MDFPath = GetSQLConstrFrmSettingValues("MASTER", False, Nothing, False)

        If Not frmmain.openSqlConnection(conStr2Get_MDFPath, ConPrev, "SQLConversion", False) Then
            errstr = "1454": ErrDescription = "": fsize = "": NewConStrMsg = ""
            MsgWelrezo(errstr, ErrDescription, fsize, NewConStrMsg)
            SQLConversion = False
            errinSettings = 1
            Exit Function
        End If

        ' varReturn, passed to Get_sqlDBNAME, decides at the "Main MIS begin" branch whether the
        ' main database must be created (False) or already exists (True).
        MIS_SQLDbName = Get_sqlDBNAME(ConPrev, varReturn)
        ' Writes the resolved name back into the settings grid under the key returned by
        ' GST_saral_Variables for SQL_DBNAME.
        GetCurSetting(frmmain.MsfgInter(0), GST_saral_Variables("SQL_DBNAME"), 1, True, MIS_SQLDbName, False)

        ' Temporary names are the real names prefixed with "Temp", so a database named MIS gets
        ' TempMIS.
        TempMIS_SQLDbName = "Temp" & MIS_SQLDbName
        '//////////// variables for staticmis database starts here /////////////////
        StaticMIS_SQLDbName = return_staticmis_database_name(MIS_SQLDbName)
        Dim db_exist_bool As Boolean
        db_exist_bool = CheckDbExist(StaticMIS_SQLDbName, ConPrev)
        TempStaticMIS_SQLDbName = "Temp" & StaticMIS_SQLDbName
        '//////////// variables for staticmis database ends here /////////////////
        ConPrev.Close()
        ConPrev = Nothing

        LDFPath = Trim(GetCurSetting(frmmain.MsfgInter(0), "SQL_LDF", 0, False, "", False))

        ' Without a separate log folder, the log file goes with the data file and the recovery
        ' mode passed to createNewDb is "SIMPLE". A separate log folder gives "FULL".
        If LDFPath = "" Then
            LDFPath = MDFPath
            f_selOLDFILEPATH = "SIMPLE"
        Else
            f_selOLDFILEPATH = "FULL"
        End If

        ConNext = New Connection
        conStr2Get_LDFPath = GetSQLConstrFrmSettingValues("", False, Nothing, False)
        selOLDFILEPATH = ""
        SrcConString = ""

        If Not varReturn Then 'Main MIS begin
            ' Creates the main database, then its tblMisc table through a connection string
            ' without a catalog override. If either step fails, the half-made database is deleted
            ' and message 1711 or 1457 is shown depending on GST_Software.
            If createNewDb(MIS_SQLDbName, MDFPath, LDFPath, f_selOLDFILEPATH) Then
                If Not createTblMisc(conStr2Get_LDFPath) Then
                    'Folder is not Deleted
                    Delete_SQLSBAfterconversion("", "")
                    If GST_Software = 1 Then
                        errstr = "1711": ErrDescription = "": fsize = "": NewConStrMsg = ""
                        MsgWelrezo(errstr, ErrDescription, fsize, NewConStrMsg)
                        errinSettings = 1
                    Else
                        errstr = "1457": ErrDescription = "": fsize = "": NewConStrMsg = ""
                        MsgWelrezo(errstr, ErrDescription, fsize, NewConStrMsg)
                        errinSettings = 1
                    End If
                    Return False
                End If
            Else
                If GST_Software = 1 Then
                    errstr = "1711": ErrDescription = "": fsize = "": NewConStrMsg = ""
                    MsgWelrezo(errstr, ErrDescription, fsize, NewConStrMsg)
                    errinSettings = 1
                Else
                    errstr = "1457": ErrDescription = "": fsize = "": NewConStrMsg = ""
                    MsgWelrezo(errstr, ErrDescription, fsize, NewConStrMsg)
                    errinSettings = 1
                End If
                Return False
            End If
            ' Only after the database exists can ConNext be opened on it.
            frmmain.openSqlConnection(conStr2Get_LDFPath, ConNext, "SQLConversion", False)
        Else
            frmmain.openSqlConnection(conStr2Get_LDFPath, ConNext, "SQLConversion", False)
            ' For an existing database, GetFilePaths reads the server's real file paths into
            ' SrcConString and selOLDFILEPATH, which are reused as scratch variables. If either
            ' path differs, the settings are overwritten so the static database below is created
            ' beside the main one.
            GetFilePaths(ConNext, SrcConString, selOLDFILEPATH)
            If Not SrcConString = MDFPath Or Not selOLDFILEPATH = LDFPath Then
                MDFPath = SrcConString
                LDFPath = selOLDFILEPATH
                GetCurSetting(frmmain.MsfgInter(0), "SQL_MDF", 1, True, MDFPath, False)
                GetCurSetting(frmmain.MsfgInter(0), "SQL_LDF", 1, True, LDFPath, False)
            End If
        End If

        '/////////////////static mis Part or SaralMasters  ////////////////////
        Dim Conbackup As Connection
        ' Conbackup is the connection to the static database, opened once that database is known
        ' to exist.
        Conbackup = New Connection
        Conbackup = New Connection
        Dim conStr2Get_MDFPathStatic As String
        conStr2Get_MDFPathStatic = GetSQLConstrFrmSettingValues("", False, Nothing, True)

        ' db_exist_bool was read earlier on the master connection. Creation follows the same
        ' pattern as the main database, but failure shows message 2593 and closes ConNext (State 1
        ' means open) before leaving.
        If Not db_exist_bool Then '//// Not Exist
            If createNewDb(StaticMIS_SQLDbName, MDFPath, LDFPath, f_selOLDFILEPATH) Then
                If Not createTblMisc(conStr2Get_MDFPathStatic) Then
                    'Folder is not Deleted
                    Delete_SQLSBAfterconversion("", StaticMIS_SQLDbName)
                    errstr = "2593": ErrDescription = "": fsize = "": NewConStrMsg = ""
                    MsgWelrezo(errstr, ErrDescription, fsize, NewConStrMsg)
                    errinSettings = 1
                    SQLConversion = False
                    If ConNext.State = 1 Then ConNext.Close()
                    Exit Function
                End If
            Else
                errstr = "2593": ErrDescription = "": fsize = "": NewConStrMsg = ""
                MsgWelrezo(errstr, ErrDescription, fsize, NewConStrMsg)
                errinSettings = 1
                SQLConversion = False
                If ConNext.State = 1 Then ConNext.Close()
                Exit Function
            End If
            frmmain.openSqlConnection(conStr2Get_MDFPathStatic, Conbackup, "SQLConversion", False)
        Else
            frmmain.openSqlConnection(conStr2Get_MDFPathStatic, Conbackup, "SQLConversion", False)
        End If
        ' Both databases receive the extended property and are closed. Setting bit 1 of
        ' DatabaseType then marks SQL mode, the same bit SQLConnectionChange_ApplySetting checks
        ' before doing anything.
        Call SaveSQLExtendedProperty(ConNext)
        ConNext.Close()
        Call SaveSQLExtendedProperty(Conbackup)
        Conbackup.Close()
        DatabaseType = DatabaseType Or 1

        ErrDescription = ""
        ' ErrDescription is cleared before each call so one table builder's text does not carry
        ' into the next.
        Create_Tables_Fields_MIS(ErrDescription, "", False)
        ErrDescription = ""
        Create_Tables_Fields_StaticMIS(ErrDescription, "", False)
        '/////////////////static mis ends here ////////////////////

        If sourceType = 2 Then
            ' The function's own result variable is passed along with each Access file, first the
            ' MIS file named by MISMDBname and then StaticMIS.mdb.
            SrcConString = data_folder_path & "\otherdata\" & MISMDBname
            Call SQLConversionfromAccess(SrcConString, conStr2Get_LDFPath, MISMDBname, ConCommonMIS, varDatabaseType, SQLConversion, False)
            SrcConString = data_folder_path & "\otherdata\StaticMIS.mdb"
            Call SQLConversionfromAccess(SrcConString, conStr2Get_MDFPathStatic, "StaticMIS.mdb", ConStaticMIS, varDatabaseType, SQLConversion, True)
        Else

            ' The merge runs while ConCommonMIS still points at the old source. Only after it
            ' succeeds is ConCommonMIS reopened on the new database and handed to
            ' SetMisConnection. A failed merge jumps to Err_, so the result is False and
            ' DatabaseType is restored.
            If Not MergeDataFromsqltoSQl(conStr2Get_LDFPath, False) Then GoTo Err_

            If ConCommonMIS.State = 1 Then ConCommonMIS.Close()
            frmmain.openSqlConnection(conStr2Get_LDFPath, ConCommonMIS, "SQLConversion", False)
            SetMisConnection("")

            If Not MergeDataFromsqltoSQl(conStr2Get_MDFPathStatic, True) Then GoTo Err_
            If ConStaticMIS.State = 1 Then ConStaticMIS.Close()
            frmmain.openSqlConnection(conStr2Get_MDFPathStatic, ConStaticMIS, "SQLConversion", False)
        End If
        Return SQLConversion
' Reached by runtime errors and by the GoTo after a failed merge. All three local connections go
' through close_adodbconnection_common whatever state they are in.
Err_:
        SQLConversion = False
        DatabaseType = varDatabaseType
        errdescription = Err.Description & Space(10) & "SQLConversion"
        msglog(errdescription, False, True)
        Call close_adodbconnection_common(ConPrev, True)
        Call close_adodbconnection_common(ConNext, True)
        Call close_adodbconnection_common(Conbackup, True)
    End Function
    ''' <summary>
    ''' Copies data from the connection currently held open into the database named by
    ''' sqlconnectionstring. Returns True only when the merge went through.
    ''' </summary>
    Public Function MergeDataFromsqltoSQl(ByVal sqlconnectionstring As String, Optional ByRef IsStatic As Boolean = False) As Boolean
        ' Every exit except the final Return leaves the result False. IsStatic selects
        ' ConStaticMIS instead of ConCommonMIS as the other side of MISDataUpdate_FromDifferentDB.
        On Error GoTo Err_
        Dim errstr As String, ErrDescription As String, fsize As String, NewConStrMsg As String, ConsourceSql As Connection
        ' If the matching global connection is not open, or cannot be reopened, the merge stops
        ' with message 1545 before any new connection is made.
        If Check_OLDSQLOPENED(IsStatic) = False Then
            errstr = "1545": ErrDescription = "": fsize = "": NewConStrMsg = ""
            MsgWelrezo(errstr, ErrDescription, fsize, NewConStrMsg)
            Exit Function
        End If
        ConsourceSql = New Connection
        frmmain.openSqlConnection(sqlconnectionstring, ConsourceSql, "MergeDataFromsqltoSQl", False)
        If IsStatic = False Then
            If MISDataUpdate_FromDifferentDB(1, 1, ConCommonMIS, ConsourceSql, "", "") = False Then
                errstr = "1545": ErrDescription = "": fsize = "": NewConStrMsg = ""
                MsgWelrezo(errstr, ErrDescription, fsize, NewConStrMsg)
                ConsourceSql.Close()
                Exit Function
            End If
        Else
            If MISDataUpdate_FromDifferentDB(1, 1, ConStaticMIS, ConsourceSql, "", "") = False Then
                errstr = "1545": ErrDescription = "": fsize = "": NewConStrMsg = ""
                MsgWelrezo(errstr, ErrDescription, fsize, NewConStrMsg)
                ConsourceSql.Close()
                Exit Function
            End If
        End If
        ConsourceSql.Close()
        Return True
Err_:
        NewConStrMsg = Err.Description & Space(10) & "MergeDataFromsqltoSQl"
        msglog(NewConStrMsg, False, True)
        Call close_adodbconnection_common(ConsourceSql, True)
    End Function
    ''' <summary>
    ''' Returns True only when the chosen global connection is open. It then closes and reopens it
    ''' with its existing settings. A closed connection returns False, and an error while reopening
    ''' is logged and also returns False.
    ''' </summary>
    Private Function Check_OLDSQLOPENED(Optional ByVal IsStatic As Boolean = False) As Boolean
        On Error GoTo Err_
        If (IsStatic = True) Then
            If ConStaticMIS.State = 1 Then
                ConStaticMIS.Close()
                ConStaticMIS.Open()
                Check_OLDSQLOPENED = True
            End If
        Else
            If ConCommonMIS.State = 1 Then
                ConCommonMIS.Close()
                ConCommonMIS.Open()
                Check_OLDSQLOPENED = True
            End If
        End If
        Exit Function

Err_:
        msglog(Err.Description & Space(10) & "Check_OLDSQLOPENED", False, True)
    End Function

    ''' <summary>
    ''' Returns False at once unless DatabaseType has bit 1 set. Code 1 tests the new connection
    ''' string and then moves ConCommonMIS onto it, codes 2 and 5 handle a changed server PC, codes
    ''' 3 and 4 run SQLConversion(1), and any other code returns False.
    ''' </summary>
    Public Function SQLConnectionChange_ApplySetting(ByVal SettingTypeChng As Byte) As Boolean
        Dim ConPrev As Connection
        On Error GoTo err_
        Dim SQLInstanceName As String, connstringnew As String, ErrDescription As String, NewConStrMsg As String, errstr As String, fsize As String
        If Not (DatabaseType And 1) = 1 Then Exit Function
        If SettingTypeChng = 1 Then
            ConPrev = New Connection()
            connstringnew = GetSQLConstrFrmSettingValues("", False, Nothing, False)
            ' A failed test connection stops with message 1454 while the global connection stays
            ' untouched.
            If Not frmmain.openSqlConnection(connstringnew, ConPrev, "SQLConnectionChange_ApplySetting", False) Then
                errstr = "1454": ErrDescription = "": fsize = "": NewConStrMsg = ""
                MsgWelrezo(errstr, ErrDescription, fsize, NewConStrMsg)
                errinSettings = 1
                Exit Function
            End If
            SQLConnectionChange_ApplySetting = True
            ConPrev.Close()
            ConPrev = Nothing
            If ConCommonMIS.State = 1 Then ConCommonMIS.Close()
            frmmain.openSqlConnection(connstringnew, ConCommonMIS, "SQLConversion", False)
            SetMisConnection("")
        ElseIf SettingTypeChng = 2 Or SettingTypeChng = 5 Then ' SqlpcName changed.
            Dim conStr2Get_LDFPath As String
            SQLInstanceName = GetCurSetting(frmmain.MsfgInter(0), "SVRNAME", 0, False, "", False)
            ' Drops the instance part, so "PC1\SQLEXPRESS" becomes "PC1", and compares it with
            ' pcname() ignoring case. Only a server on this machine allows detach and attach, and
            ' any other server gives message 1494 with "SQLPC" and the server name.
            If InStr(1, SQLInstanceName, "\") > 0 Then
                SQLInstanceName = Mid(SQLInstanceName, 1, InStr(1, SQLInstanceName, "\") - 1)
            End If
            If UCase(Trim(SQLInstanceName)) = UCase(Trim(pcname())) Then
                '///call detach, and ask for attach sql file db from new sqlserver.
                If DettachandAttachDB() = False Then
                    SQLConnectionChange_ApplySetting = False
                    errinSettings = 1
                    Exit Function
                End If
                Return True
            Else
                errstr = "1494": ErrDescription = "SQLPC": fsize = ""
                MsgWelrezo(errstr, ErrDescription, SQLInstanceName, fsize)
                errinSettings = 1
                Exit Function
            End If
        ElseIf SettingTypeChng = 3 Or SettingTypeChng = 4 Then
            ' call function for conversion.
            If SQLConversion(1) = False Then
                SQLConnectionChange_ApplySetting = False
                errinSettings = 1
                Exit Function
            Else
                Return True
            End If
        End If
        Exit Function
err_:
        NewConStrMsg = Err.Description & Space(10) & "SQLConnectionChange_ApplySetting"
        msglog(NewConStrMsg, False, True)
        Call close_adodbconnection_common(ConPrev, True)
    End Function
    ''' <summary>
    ''' Keeps DomainUser.txt in curdir1 in step with the DOMAIN_USER setting. "YES" creates the file
    ''' if missing, "NO" deletes it if present, and any other value leaves it as it is.
    ''' </summary>
    Private Sub DomainUser_Onchange()
        On Error GoTo err_
        Dim FileSystemObject As New Scripting.FileSystemObject, NewConStrMsg As String
        If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "DOMAIN_USER", 0, False, "", False))) = "YES" Then
            If Not FileSystemObject.FileExists(curdir1 & "\DomainUser.txt") Then
                FileSystemObject.CreateTextFile(curdir1 & "\DomainUser.txt", True, False).Close()
            End If
        ElseIf UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "DOMAIN_USER", 0, False, "", False))) = "NO" Then
            If Not FileSystemObject.FileExists(curdir1 & "\DomainUser.txt") Then
            Else
                NewConStrMsg = ""
                DeleteFileNew(curdir1 & "\DomainUser.txt", "DomainUser_Onchange", NewConStrMsg)
            End If
        End If
        Exit Sub
err_:
        NewConStrMsg = Err.Description & Space(10) & "DomainUser_Onchange"
        msglog(NewConStrMsg, False, True)
    End Sub

    ''' <summary>
    ''' Clearing IsfrmSettingsLoad lets the next form_load_manual run its full setup again.
    ''' </summary>
    Private Sub frmSettings_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim errdescription As String
        On Error GoTo err_
        IsfrmSettingsLoad = 0
        Unset_loadedformslist(Me.Name)
        Exit Sub
err_:
        errdescription = Err.Description & Space(10) & "Form_Unload"
        msglog(errdescription, False, True)
    End Sub

    ''' <summary>
    ''' Gives callers the designer's component collection for this form.
    ''' </summary>
    Public Function FormComponents() As ComponentModel.ComponentCollection
        Return components.Components()
    End Function

    ''' <summary>
    ''' The form is added to the loaded-forms list on every call, but the IsfrmSettingsLoad flag
    ''' lets the setup run only once until FormClosed clears it.
    ''' </summary>
    Public Sub form_load_manual()
        Dim errdescription As String
        On Error GoTo Err_
        Call set_loadedformslist(Me.Name)
        If IsfrmSettingsLoad = 1 Then Exit Sub
        IsfrmSettingsLoad = 1
        txtoptInput.AutoSize = False
        lblnote.Text = "Note: Changes done in settings will be applicable for all other copies of the software using the same Data- path. Therefore, the other copies need to be closed and re-opened for these changes to take effect in those copies."
        ' At 96 DPI, which is 15 twips per pixel, 195 twips makes the input box 13 pixels high.
        txtoptInput.Height = VB6.TwipsToPixelsY(195)
        'check for data_folder_path  setting in Local(ster.sst) and then in Server sst(Generally from Election Tab Use Service)
        Call checkandsetmdfldfpath()
        copyGrid(frmmain.MsfgInter(0), MsfgOptionsGrid)
        FormatOptGrid()
        timeruserbtns.Enabled = True
        ' CanEdit is only ever raised to 1 here, never cleared, when CanEditInserverCopy allows
        ' editing TOOLS_SETTINGS.
        If CanEditInserverCopy("TOOLS_SETTINGS", True) = True Then
            CanEdit = 1
        End If
        ' Widths pass through twips so both grow by the same 2200 twips. At 96 DPI a 600-pixel
        ' form becomes 9000 + 2200 = 11200 twips, about 747 pixels.
        Me.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) + 2200)
        MsfgOptionsGrid.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(MsfgOptionsGrid.Width) + 2200)
        Me.CenterToScreen()
        Me.Icon = New System.Drawing.Icon(curdir1 & "\icons\ico4.ico")
        Exit Sub
Err_:
        errdescription = Err.Description & Space(10) & "frmSettings_form_load_manual"
        msglog(errdescription, False, True)
    End Sub
    ''' <summary>
    ''' Escape closes the innermost open editor first, the text box and then the option list. With
    ''' neither showing, it acts as a click on user button 1 and sets the ByRef KeyCode to 0 so the
    ''' caller treats the key as handled.
    ''' </summary>
    Public Sub FormKeyDownEvent(ByRef KeyCode As Integer, ByRef Shift As Integer)
        Dim errdescription As String
        On Error GoTo Err_
        If KeyCode = System.Windows.Forms.Keys.Escape Then
            If txtoptInput.Visible Then
                txtoptInput.Visible = False
            ElseIf lstOpts.Visible Then
                lstOpts.Visible = False
            Else
                PicUserBtns_Click(PicUserBtns.Item(1), New System.EventArgs())
                KeyCode = 0
            End If
        End If
        ' A form disposed by that click also reports the key as consumed.
        If Me.IsDisposed Then
            KeyCode = 0
        End If

        Exit Sub
Err_:
        errdescription = Err.Description & Space(10) & "FormKeyDownEvent"
        msglog(errdescription, False, True)
    End Sub
    ''' <summary>
    ''' Any mouse movement over the form hides the tooltip label.
    ''' </summary>
    Private Sub frmSettings_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            lbltooltip.Visible = False
        Catch ex As Exception
            Dim errdescription As String
            errdescription = Err.Description & Space(10) & "frmSettings_MouseMove"
            msglog(errdescription, False, True)
        End Try
    End Sub

End Class
