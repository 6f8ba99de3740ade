' Fills in missing backup and user-list settings, and adds missing columns to the yearly MIS
' tables. periodic_backup_settings and chkuser_list_settings read each key with
' GetCompInfoFromGrid and write a default with SaveCompInfoToGrid only when the stored value is
' blank or invalid, so values already set are kept. createfieldsmis walks the assessment years
' backward from 2024, compares each existing MISxy table with the field list held in Formula_Tbl,
' and adds the missing columns with one ALTER TABLE per year. Each routine catches its own errors
' and logs them through msglog with its name, instead of raising them.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports Scripting
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    Private Sub periodic_backup_settings()
        On Error GoTo ErrHandler
        Dim fld_val, filecnt_val, date_val, mypath, backup_path As String
        Dim Fs3 As New FileSystemObjectClass
        Dim backupfreq_val As String : backupfreq_val = ""
        Dim backuppath_val As String = "" : fld_val = "" : date_val = "" : filecnt_val = ""
        Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupFreq", backupfreq_val)
        Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", backuppath_val)

        If Trim(backupfreq_val) = "" Then
            Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupFreq", "2")
        End If

        If Trim(backuppath_val) = "" Then
            mypath = get_available_drives(curdir1)
            ' Adds a separator only when needed, so "D:\" becomes "D:\welrezo_backup" and not
            ' "D:\\welrezo_backup".
            If Mid(mypath, Len(mypath)) = "\" Then
                mypath = mypath & "welrezo_backup"
            Else
                mypath = mypath & "\welrezo_backup"
            End If


            ' All three flags are passed as False, and whatever GetBackUpPath returns is stored
            ' unchanged as the periodic backup path.
            backup_path = GetBackUpPath(mypath, False, False, False, Nothing)
            Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "PeriodicBackupPath", backup_path)
        End If

        ' The external backup keys are set up only when BigFirmLic is 0.
        If BigFirmLic = 0 Then
            Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_PATH", fld_val)
            If fld_val = "" Then
                fld_val = get_available_drives(curdir1)
                ' The UNC form of the drive is preferred; when it comes back empty, the plain
                ' drive path from get_available_drives is stored instead.
                mypath = CommonObj.GetGivenPathUNCname_InDll(fld_val)
                If mypath <> "" Then
                    Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_PATH", mypath)
                Else
                    Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_PATH", fld_val)
                End If
            End If
            Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_FILECNT", filecnt_val)
            ' A non-numeric count such as "abc" is reset to 50 just as an empty one is.
            If filecnt_val = "" Or IsNumeric(filecnt_val) = False Then
                Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_FILECNT", "50")
            End If

            Call GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_DATE", date_val)
            If date_val = "" Or CommonObj.is_date_fromDLL(date_val) = False Then
                ' The date is written in day, abbreviated month, four-digit year form, so a later
                ' is_date_fromDLL check can accept it.
                Call SaveCompInfoToGrid(MDIItax.Msfg_ServerSetting, "EXTRNL_BKP_DATE", VB6.Format(Today, "dd-mmm-yyyy"))
            End If
        End If
        Exit Sub
' An error skips any defaults not yet saved; the message is logged followed by ten spaces and the
' routine name.
ErrHandler:
        msglog(Err.Description & Space(10) & "periodic_backup_settings")
    End Sub

    ''' <summary>
    ''' When TIPOFDAY is absent it is stored as "0" in the user-info store, with a fourth argument
    ''' of "0" that the server-setting calls above do not pass.
    ''' </summary>
    Private Sub chkuser_list_settings()
        On Error GoTo ErrHandler
        Dim CompPath As String
        Dim Fs2 As Scripting.FileSystemObject
        Dim TIPOFDAY_val As String = ""
        Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "TIPOFDAY", TIPOFDAY_val)
        If TIPOFDAY_val = "" Then
            Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "TIPOFDAY", "0", "0")
        End If

        Fs2 = New FileSystemObjectClass
        CompPath = GetFileOriginalPath("CompInfo.txt")

        If Fs2.FileExists(CompPath) = False Then
        End If
        Fs2 = Nothing
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "chkuser_list_settings")
    End Sub

    ''' <summary>
    ''' Does nothing to the tables when MISBelow1213 is True. TempConMIS must already be open on the
    ''' MIS database, and Db_name is used only at the end to choose the data-path update and to name
    ''' the database for memo conversion.
    ''' </summary>
    Public Sub createfieldsmis(ByRef Db_name As String, ByRef MISBelow1213 As Boolean, ByRef TempConMIS As ADODB.Connection)
        On Error GoTo ErrHandler
        Dim varr1 As String
        Dim cntr As Integer
        Dim dattyp As String
        Dim cntr1 As Byte
        Dim Fs As Scripting.FileSystemObject
        Dim cnt1 As Integer
        Dim Memocolumns As String
        Dim RsMisTemp As New ADODB.Recordset
        Dim Fld_list_tmp As New ADODB.Recordset
        Dim esc As Byte
        Dim i2 As Integer
        Dim varr2 As String
        Dim lowyear As String
        Dim varr3 As String
        Dim nextyear As String
        Dim Newcolumns As String = "" : dattyp = "" : Memocolumns = ""
        Fs = New Scripting.FileSystemObjectClass
        ' Both branches give lowyear = 2024 - 9 = 2015 and varr3 = "2024", so the loop covers 2024
        ' down to 2015.
        If GST_Software <> 1 Then
            lowyear = (Val(Mid("2024-2025", 1, 4)) - 9)
            varr3 = Mid("2024-2025", 1, 4)
        Else
            lowyear = (Val(Mid("2024-2025", 1, 4)) - 9)
            varr3 = Mid("2024-2025", 1, 4)
        End If
        ' nextyear starts at 2025; each later pass sets it to the previous varr3, so it always
        ' stays one above varr3.
        nextyear = Val(varr3) + 1

        varr1 = "MIS" : RsMisTemp.CursorLocation = CursorLocationEnum.adUseClient : Fld_list_tmp.CursorLocation = CursorLocationEnum.adUseClient
        ' Rows are picked by AssesseeKey. The field names of the 'dummy' row give the expected MIS
        ' columns, and the 'ZeroReplace', 'SqlDatatype' and 'Datatype' rows hold per-column values
        ' at the same field index.
        Fld_list_tmp.Open(Formula_Tbl, conothers, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, CommandTypeEnum.adCmdTable)
        Fld_list_tmp.Find("AssesseeKey='dummy'")

        If Fld_list_tmp.EOF = False Then
            i2 = 1
            Do
                If MISBelow1213 = False Then
                    If GST_Software = 1 Then
                        If Val(varr3) >= 2017 Then
                            ' The suffix joins the last digit of each year, so 2024 and 2025 give
                            ' MIS45. In GST mode, years before 2017 get an empty suffix and are
                            ' skipped.
                            varr2 = Mid(varr3, 4, 1) & Mid(nextyear, 4, 1)
                        Else
                            varr2 = ""
                        End If
                    Else
                        varr2 = Mid(varr3, 4, 1) & Mid(nextyear, 4, 1)
                    End If

                    If Trim(varr2) <> "" Then
                        ' Only tables that Create_table_MIS reports as already existing are
                        ' checked for missing columns.
                        If Create_table_MIS(varr1 & varr2, TempConMIS, Fld_list_tmp, Val(varr3)) = "Table already exist" Then
                            RsMisTemp.Open(varr1 & varr2, TempConMIS, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, CommandTypeEnum.adCmdTable)
                            For cnt1 = 0 To Fld_list_tmp.Fields.Count - 1
                                ' Names are compared case-insensitively with outer spaces trimmed;
                                ' a match sets cntr1 to 1, which marks the column as present.
                                For cntr = 0 To RsMisTemp.Fields.Count - 1
                                    If UCase(Trim(RsMisTemp.Fields(cntr).Name)) = UCase(Trim(Fld_list_tmp.Fields(cnt1).Name)) Then
                                        ' Only for MIS23, esc records that a FILEPATH column
                                        ' exists, and every other matched column of ADO type 203
                                        ' (long Unicode text) is collected in Memocolumns for
                                        ' conversion after the loop.
                                        If varr2 = "23" Then
                                            If UCase(Trim(RsMisTemp.Fields(cntr).Name)) = "FILEPATH" Then
                                                esc = 1
                                            End If
                                            If RsMisTemp.Fields(cntr).Type = 203 And Trim(UCase(RsMisTemp.Fields(cntr).Name)) <> "FILEPATH" Then
                                                Memocolumns = Memocolumns & RsMisTemp.Fields(cntr).Name & ","
                                            End If
                                        End If
                                        cntr1 = 1
                                        Exit For
                                    End If
                                Next
                                ' Find searches forward from the current record, so MoveFirst
                                ' comes before each Find to restart the lookup.
                                Fld_list_tmp.MoveFirst()
                                Fld_list_tmp.Find("AssesseeKey='ZeroReplace'")
                                Dim val1 As Boolean
                                ' A missing column with a non-blank ZeroReplace value is added
                                ' only when YearRangeValied accepts the table's year; otherwise it
                                ' is treated as present and skipped.
                                If IsDBNull(Fld_list_tmp.Fields(cnt1).Value) = True OrElse Trim(Fld_list_tmp.Fields(cnt1).Value) = "" Then
                                    val1 = False
                                Else
                                    val1 = True
                                End If
                                If val1 = True And cntr1 = 0 Then
                                    If YearRangeValied(Val(varr3), Trim(Fld_list_tmp.Fields(cnt1).Value)) = False Then
                                        cntr1 = 1
                                    End If
                                End If
                                If cntr1 = 0 Then
                                    Fld_list_tmp.MoveFirst()
                                    ' Bit 0 of DatabaseType selects SQL Server syntax: bracketed
                                    ' names and a default of varchar(255). Otherwise Access
                                    ' text(255) is used with bare names.
                                    If (DatabaseType And 1) = 1 Then
                                        Fld_list_tmp.Find("AssesseeKey='SqlDatatype'")
                                        If IsDBNull(Fld_list_tmp.Fields(cnt1).Value) = False Then
                                            dattyp = Fld_list_tmp.Fields(cnt1).Value
                                        End If

                                        If dattyp = "" Then
                                            dattyp = "varchar(255)"
                                        End If
                                        Newcolumns = Newcolumns & "[" & Trim(Fld_list_tmp.Fields(cnt1).Name) & "] " & dattyp & ","
                                    Else
                                        Fld_list_tmp.Find("AssesseeKey='Datatype'")
                                        If IsDBNull(Fld_list_tmp.Fields(cnt1).Value) = False Then
                                            dattyp = Fld_list_tmp.Fields(cnt1).Value
                                        End If

                                        If dattyp = "" Then
                                            dattyp = "text(255)"
                                        End If
                                        Newcolumns = Newcolumns & Trim(Fld_list_tmp.Fields(cnt1).Name) & " " & dattyp & ","
                                    End If

                                End If

                                ' The reset of cntr1 and dattyp matters here. Without it, a type
                                ' read for one column would carry over to the next column that has
                                ' no type of its own.
                                Fld_list_tmp.MoveFirst()
                                Fld_list_tmp.Find("AssesseeKey='dummy'")
                                cntr1 = 0 : dattyp = ""
                            Next
                            If Newcolumns <> "" Then
                                ' The trailing comma is cut, so "[A] int,[B] varchar(255),"
                                ' becomes "[A] int,[B] varchar(255)" for a single ADD.
                                Newcolumns = Mid(Newcolumns, 1, InStrRev(Newcolumns, ",") - 1)
                                TempConMIS.Execute("alter table " & varr1 & varr2 & " add " & Newcolumns)
                            End If

                            RsMisTemp.Close()
                        End If
                        ' The column list is cleared for each year so one table's columns are not
                        ' added to the next table.
                        Newcolumns = ""
                    End If
                End If
                ' The loop stops after the lowyear pass or after ten passes, whichever comes
                ' first.
                If varr3 = lowyear Then Exit Do
                nextyear = Val(varr3)
                varr3 = Val(varr3) - 1
                i2 = i2 + 1
            Loop Until i2 > 10
        End If

        Fld_list_tmp.Close()
        Fld_list_tmp = Nothing
        If RsMisTemp.State = 1 Then
            RsMisTemp.Close()
        End If
        RsMisTemp = Nothing
        ' esc is set only when MIS23 has a FILEPATH column. In that case the data paths may be
        ' updated through ConCommonMIS, and the memo columns collected from MIS23 are converted.
        If esc = 1 Then
            If GST_Software = 0 And OneTimeProc_saral > 0 And OneTimeProc_saral < 4 Then
                If UCase(Trim(Db_name)) = UCase(Trim(data_folder_path & "\otherdata\" & MISMDBname)) Then
                    If OpenMdbConnection(ConCommonMIS, Miscdb_Folder_Path & "\" & MISMDBname) = True Then
                        Call UpdateDatapathMisData()
                        ConCommonMIS.Close()
                    End If
                End If
            End If
            Call ConvertMemoColumnInMDB(TempConMIS, Db_name, Memocolumns, "MIS23", True)
        End If

        Fs = Nothing
        Exit Sub
' On an error, both recordsets are closed through close_recordsetcommon before the routine exits.
ErrHandler:
        msglog(Err.Description & Space(10) & "createfieldsmis")
        close_recordsetcommon(RsMisTemp)
        close_recordsetcommon(Fld_list_tmp)
    End Sub
End Class
