' Copies recreate data into the common MIS database and prepares ITR details from it. One routine
' copies a named table out of a Recreate_ SQL database; if the column layout does not match, it
' rebuilds the MIS fields once and retries. Another routine fills a grid from the Form1 mapping
' rows of a per-year Others mdb, and a third sets edit flags and regenerates form XML for an
' already entered ITR. Errors are logged with the routine's name instead of being raised.
Partial Module modFunction2

    Public Sub InsertInto_CommonMIS_From_RecreateMISDB(ByVal tblName As String)
        ' Set after the first column-mismatch repair so the copy is retried only once; a second
        ' mismatch falls through to the log.
        Dim eqerr As Boolean
1:      On Error GoTo LocalErr

2:      ConCommonMIS.Execute("select * into [" & Replace(tblName, "]", "]]") & "] from [Recreate_" & Replace(MIS_SQLDbName, "]", "]]") & "].dbo.[" & Replace(tblName, "]", "]]") & "]")

3:      Exit Sub
LocalErr:
        If eqerr = False And InStr(1, Err.Description, "Column name or number of supplied values does not match table definition", vbTextCompare) > 0 Then
            frmmain.createfieldsmis(Miscdb_Folder_Path & "\" & MISMDBname, False, ConCommonMIS)
            eqerr = True
            ' Resume reruns the failed SELECT INTO, now against the rebuilt fields.
            Resume
        End If
        msglog(Err.Description & Space(10) & "InsertInto_CommonMIS_From_RecreateMISDB", False, True)
    End Sub

    ''' <summary>
    ''' Rows are sorted by slno and each grid row starts with a tab, leaving the first column blank;
    ''' Label2d is cut before any `LR` marker.
    ''' </summary>
    Private Function loaddetails_forOtherRecreate(ByVal MSFGAdvRecreate As AxwingridCAERPV1.Axwingrid, ByVal ITRcon As ADODB.Connection, ByRef RecreateAy As String)
1:      On Error GoTo LocalErr

        Dim openfilepath As String, TempStr As String
        Dim rs_form1 As ADODB.Recordset
        Dim con_form1 As ADODB.Connection
        Dim ForTb As String
        Dim ITRMDBpath As String = ""
        If dbmainInLocalAppdata = True Then
            ' Reference year for choosing the path: with this setting, years from 2022 (2024 minus
            ' 2) read from LocalAppdata, and older years read from dbmain.
            ITRMDBpath = "2024-2025"
        End If

3:      rs_form1 = New ADODB.Recordset
4:      rs_form1.CursorLocation = ADODB.CursorLocationEnum.adUseClient
5:      con_form1 = New ADODB.Connection

6:      Dim fyr As String = Mid(RecreateAy, 1, 4)
7:      If dbmainInLocalAppdata = True Then
8:          If Val(fyr) >= (Val(Mid(ITRMDBpath, 1, 4)) - 2) Then
                ' For RecreateAy "2023-2024", characters 3–4 give "23" and characters from 8 on
                ' give "24", so the file is others_2324.mdb.
                openfilepath = LocalAppdataFolderPath & "\others_" & Mid(RecreateAy, 3, 2) & Mid(RecreateAy, 8) & ".mdb"
10:         Else
                openfilepath = curdir1 & "\dbmain\Others_" & Mid(RecreateAy, 3, 2) & Mid(RecreateAy, 8) & ".mdb"
11:         End If
12:     Else
            openfilepath = curdir1 & "\dbmain\Others_" & Mid(RecreateAy, 3, 2) & Mid(RecreateAy, 8) & ".mdb"
13:     End If
14:     OpenCon_ReadonlyMdb(con_form1, openfilepath, True, False, -1, False, False, 0)

15:     rs_form1.Open("select Label2d,slno,Forms,mistable,miscol,missubcol,misdatatype,misorder from Form1 where mistable<>'' and isnull(mistable)=false", con_form1, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
16:     If rs_form1.BOF = False And rs_form1.EOF = False Then
17:         rs_form1.Sort = "slno asc"
18:         rs_form1.MoveFirst()
19:     End If
20:     MSFGAdvRecreate.Rows = 1
21:     MSFGAdvRecreate.Cols = rs_form1.Fields.Count + 1
22:     MSFGAdvRecreate.Clear()
23:     Do While rs_form1.EOF = False
24:         TempStr = rs_form1.Fields("label2d").Value
25:         If InStr(1, TempStr, "`LR`", vbTextCompare) > 0 Then
26:             TempStr = Mid(TempStr, 1, InStr(1, TempStr, "`LR`", vbTextCompare) - 1)
27:         End If
28:         ForTb = vbTab & TempStr & vbTab & rs_form1.Fields("slNo").Value.ToString & vbTab & rs_form1.Fields("Forms").Value.ToString & vbTab & rs_form1.Fields("mistable").Value.ToString & vbTab & rs_form1.Fields("miscol").Value.ToString & vbTab & rs_form1.Fields("missubcol").Value.ToString & vbTab & rs_form1.Fields("misDatatype").Value.ToString & vbTab & rs_form1.Fields("misorder").Value.ToString
29:         MSFGAdvRecreate.AddItem(ForTb)
30:         rs_form1.MoveNext()
31:         IncrmtProgressBar(frmmain.PbarMassImport(0), 10, Nothing)
        Loop
32:     rs_form1.Close()
33:     rs_form1 = Nothing
34:     con_form1.Close()
35:     con_form1 = Nothing
36:     Exit Function
LocalErr:
        msglog(Err.Description & Space(10) & "loaddetails_forOtherRecreate", False, True)
        ' On failure, the connection and the recordset are both handed to the shared close
        ' helpers.
        close_adodbconnection_common(con_form1, True)
        close_recordsetcommon(rs_form1, 0, 0, True)
    End Function

    Private Sub saveDetails_OtherRecreate(ByRef AssNamPAN As String)
1:      On Error GoTo LocalErr

2:      setflags_forfile_edit(True)
3:      If itr_alreadyentered <> "" Then
            ' FORM is removed regardless of case, so "FORM 3" becomes "3" and XMLITRForms receives
            ' "Form3".
            Dim str As String = Trim(Replace(itr_alreadyentered, "FORM", "", 1, -1, vbTextCompare))
4:          frmmain.XMLITRForms("Form" & str, True, AssNamPAN)
5:      End If
6:      IncrmtProgressBar(frmmain.PbarMassImport(0), 10, Nothing)
        Exit Sub
LocalErr:
        msglog(Err.Description & Space(10) & "saveDetails_OtherRecreate", False, True)
    End Sub

End Module
