' Opens a sub-window on frmSal1 and decides whether demo-mode actions may go ahead.
' openmenusubwindow loads list rows into rssublist and layout rows for the key into rssubwindow,
' and may open the Billinfo connection. It then builds the grid and shows the form modally, or
' activates it directly for auto-open, and afterwards saves permanent info, restores fullmode and
' closes what it opened. refreshdemolbl uses demoremaindate and per-feature counters to allow or
' refuse an action, and calls demo_date_check to compare a supplied date with today. Both routines
' read and change module-level state such as fullmode, swLoading, totalsubwindowcolumns and
' time_demo.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmmain
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------------------------------------------------------------'
    'Sub and Functions used for Opening Menu Win.Form
    '-------------------------------------------------------------------------------------------------------------------------------------'
    Sub openmenusubwindow(ByVal subwindowkey As String, ByRef subwindowname As String, Optional ByRef allowprint As Boolean = False, Optional ByRef Permanent_Info As Byte = 0, Optional ByRef FromYear As String = "", Optional ByRef ForAutoOpen As Boolean = False)
        ' Any runtime error goes to the handler, which logs it and may reconnect and Resume the
        ' failing statement, so the flags set below must describe where execution currently is.
        On Error GoTo ErrHandler
        Dim rssubwindow As New ADODB.Recordset
        Dim subwindow_split_main As String
        Dim oldfullmode As Boolean
        Dim formname As String = ""
        Dim subform As Object
        Dim fs As New Scripting.FileSystemObject
        Dim retrycount As Byte, open_state As Byte
        Dim varstrformulalist As String
        Dim open_new_con_billinfo As Boolean

        ' fullmode is forced True while the sub-window is prepared, and the exit paths restore it
        ' from oldfullmode.
        oldfullmode = fullmode
        fullmode = True
        subwindow_split_main = subwindowkey
        If rssublist.State = 1 Then rssublist.Close()

        ' The two queries differ only in the status test: when CurStatus_List_Char is set, a
        ' user-list row may match either it or CurStatus_Char. User-list rows must also cover
        ' ay_First_part, and a zero, blank or null From_Year or To_Year leaves that side open.
        ' With ay_First_part 2020, a row with From_Year 2018 and To_Year 0 is included.
        If CurStatus_List_Char <> "" Then
            openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" & UCase(Replace(subwindow_split_main, "'", "''")) & "' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub where ucase(trim(mainfieldname))='" & UCase(Replace(subwindow_split_main, "'", "''")) & "' and (instr(1,status,'" & Replace(CurStatus_List_Char, "'", "''") & "')>0 or instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0 or trim(status)='-') and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"
        Else
            openstring = "select * from listitemssub where ucase(trim(mainfieldname))='" & UCase(Replace(subwindow_split_main, "'", "''")) & "' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitemsub where ucase(trim(mainfieldname))='" & UCase(Replace(subwindow_split_main, "'", "''")) & "' and (instr(1,status,'" & Replace(CurStatus_Char, "'", "''") & "')>0 or trim(status)='-') and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))"

        End If
        ' open_state is 1 only while a recordset Open runs, so the error handler can report and
        ' retry failures that happen during an open.
        open_state = 1
        rssublist.Open(openstring, con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, 1)
        open_state = 0
        ' Kept for close_and_open_con_again in the error handler, which receives this list query
        ' text.
        varstrformulalist = openstring
        retrycount = 0
        rssubwindow.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        If rssubwindow.State = 1 Then rssubwindow.Close()
        open_state = 1
        ' The status column is matched against the Encrypt form of CurStatus_Char, not the plain
        ' value. This needs the client cursor set above so that Sort can be used later.
        rssubwindow.Open("select * from subwindow where ucase(trim(fieldname))='" & Replace(subwindowkey, "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(CurStatus_Char, 0), "'", "''") & "')>0", con, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly, 1)
        open_state = 0
        ' With no layout rows the form cannot be built. If FromYear is later than ay_First_part,
        ' message 585 gets the year and the last two digits of the next year: FromYear "2021"
        ' gives "2021|22".
        If rssubwindow.EOF And rssubwindow.BOF Then     ' If no Data available in DataBase file
            rssubwindow.Close()
            fullmode = oldfullmode
            ' 585 - Form for this period
            If FromYear <> "" Then
                If ay_First_part < Val(FromYear) Then
                    MsgWelrezo("585", "FromYear | Mid", FromYear + "|" + Mid((Val(FromYear) + 1), 3), "")
                    ' totalsubwindowcolumns is put back to 5 before each early exit.
                    totalsubwindowcolumns = 5
                    Exit Sub
                End If
            End If
            ' 586 - Form not available.
            MsgWelrezo("586", "Caption", lblchangestatus.Text, "")
            totalsubwindowcolumns = 5
            Exit Sub
        End If
        ' In billing mode the bill info must be available before the form is shown.
        ' open_new_con_billinfo is passed along, and the cleanup reads it later.
        If IsBilling = 1 Then
            If CheckAndOpenBillinfo(open_new_con_billinfo, False, False) = False Then
                rssubwindow.Close()
                fullmode = oldfullmode
                totalsubwindowcolumns = 5
                Exit Sub
            Else
                ' Need to be enabled only if not detectted from currently open form
                frmSal1.cmdNew.Tag = subwindowkey
            End If
        Else
            ' Permanent info is stored in the bill database. If conBill is closed it is opened
            ' here and open_new_con_billinfo is set, so the cleanup closes only a connection this
            ' call opened.
            If Permanent_Info = 1 Then
                If BillDBExistCheck(False, False) = True Then
                    If conBill.State = 0 Then
                        If OpenDBConnection_Common(conBill, data_folder_path & "\OtherData\Billinfo.mdb",
                            False, False, -1, False, 0, False, False, "openmenusubwindow") = False Then

                            swLoading = 0
                            fullmode = oldfullmode
                            totalsubwindowcolumns = 5
                            rssubwindow.Close()
                            Exit Sub
                        End If
                        open_new_con_billinfo = True
                    End If
                Else
                    rssubwindow.Close()
                    fullmode = oldfullmode
                    totalsubwindowcolumns = 5
                    Exit Sub
                End If
            End If
        End If
        '-------------------------------------------------------------------------'
        ' Sort the Records in Proper SUBTOMAIN order and initilaise              '
        '-------------------------------------------------------------------------'
        swLoading = 1
        ' Rows are ordered by index before the first row is read. The column count is the text
        ' before the first backslash of the decoded subtomain value: a value of "12\..." gives 12.
        If Not (rssubwindow.EOF Or rssubwindow.BOF) Then
            rssubwindow.Sort = "index asc"
            rssubwindow.MoveFirst()
        End If

        ' To find the total columns in the sub window using the SUBTOMAIN field
        totalsubwindowcolumns = Val(Trim(Mid(Trim(Encrypt(rssubwindow.Fields("subtomain").Value, 1)), 1, InStr(1, Trim(Encrypt(rssubwindow.Fields("subtomain").Value, 1)), "\") - 1)))
        '******************************************************************************************
        '*                                    FORM PREPARATION                                    *
        '-----------------------------------------------------------------------------------------'
        subform = frmSal1
        ' Lays out the grid from the sorted layout rows; the permanent-info rows, bill details and
        ' headings that follow are added to that layout.
        subformdetails(subform.msfg1, rssubwindow, 1, False, False, False, False)    ' SET GRID LAYOUT
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '*                                    PERMENENT INFO PREPARATION                                    *
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        subform.picdelete.Visible = False
        ' Copies permanent-info rows from MDIItax.MSFG_Pinfo into the grid, and moves a
        ' PrevYear_PermInfo_Loaded value of 1 on to 2.
        If Permanent_Info = 1 Then
            form1_getrowsofcategory(subform.msfg1, MDIItax.MSFG_Pinfo, True, Nothing)
            If PrevYear_PermInfo_Loaded = 1 Then
                PrevYear_PermInfo_Loaded = 2
            End If

        End If
        If IsBilling = 1 And BillFlag <> 0 Then
            FillBillDetails(subform.msfg1)
        End If
        '*******************************************************************************************
        'To put the headings
        processformulasub(subform.msfg1, 0, False)
        '-------------------------------------------------------------------------'
        swLoading = 0
        ' If header column 10 contains "¿", the caption is taken from header column 1; otherwise
        ' the passed name is used.
        If InStr(1, subform.msfg1.get_TextMatrix(0, CByte(10)), "¿") = 0 Then
            subform.lblCaption.Text = subwindowname
        Else
            subform.lblCaption.Text = subform.msfg1.get_TextMatrix(0, CByte(1))
        End If
        Dim oldkeyname As String
        ' Read before the form is shown and passed to CALL_processIndexes after it closes.
        oldkeyname = subform.msfg1.get_TextMatrix(0, CByte(28))
        rowselmain = 0
        If allowprint = False Then  ' allowprint
            no_print_doc = True
        End If

        ' Resets shared state before display; dataentered starts False so that only edits made in
        ' the form trigger the permanent-info save.
        prev_frmArrayIndex = -1
        cur_frmArrayIndex = -1
        dataentered = False ' No change in data, so make DataEnterd as False
        DontUnloadSalSW = True
        formname = subform.name
        ' When BillFlag is 2 the form is printed and exited at once and is never shown to the
        ' user.
        If IsBilling = 1 And BillFlag = 2 Then ' cancel has been selected. so close the form
            subform.picprint_Click(Nothing, New EventArgs())
            subform.cmdExit_Click(Nothing, New EventArgs())
        Else
            ' The sub-window key is stored in a control's Tag for use by the form.
            If UCase(Trim(subform.Name)) = "FRMSAL1" Then
                subform.imghelp.Tag = subwindow_split_main
            Else
                subform.cmdTooltip.Tag = subwindow_split_main
            End If
            subform.PicMinimize.Visible = False
            ' Auto-open skips the modal dialog. It runs the activation code directly and sets
            ' dataentered, so permanent info is still saved below.
            If ForAutoOpen = False Then
                subform.ShowDialog(MDIItax)
                ' If the form unloaded itself during the dialog, it is disposed here.
                If Not IsFormLoaded(formname, "") Then subform.Dispose()
            Else
                dataentered = True
                subform.form_activate_event()
            End If

        End If
        If ay_First_part >= 2015 Then
            swLoading = 0
        End If
        DontUnloadSalSW = False
        cur_frmArrayIndex = -1
        no_print_doc = False

        ' Saves only when this is a permanent-info window and something in the form set
        ' dataentered.
        If Permanent_Info = 1 Then  ' If Permanent Infor is True then Save The Data into the Database.
            If dataentered = True Then  ' if User Changed Data in opened Sub Form. 
                Call save_Permanent_info(subform.msfg1, MDIItax.MSFG_Pinfo, False)
            End If
        End If
        ' AvoidfrmActivated is 1 only around Select, so that call is marked while the still-loaded
        ' form is closed.
        If IsFormLoaded(formname, "") Then
            AvoidfrmActivated = 1
            If subform.IsHandleCreated = False Then subform.Select()
            AvoidfrmActivated = 0
            subform.Close()
        End If
        ' If fullmode changed while the form was open, index processing and closing are skipped
        ' and control jumps straight to the final reset.
        If fullmode <> oldfullmode Then
            GoTo exitsub
        End If
        totalsubwindowcolumns = 5
        '=====================
        CALL_processIndexes(oldkeyname, msfg1, False)
        '=====================

        If rssubwindow.State = 1 Then
            rssubwindow.Close()
        End If
        If rssublist.State = 1 Then
            rssublist.Close()
        End If
        fullmode = oldfullmode
        ' Only a Billinfo connection opened by this call is closed. In billing mode the
        ' ConBillInfo.txt file is also deleted if it exists.
        If IsBilling = 1 Then   'called from billing then only self closing
            If open_new_con_billinfo = True Then    ' no need to close if already open.
                If fs.FileExists(data_folder_path & "\OtherData\ConBillInfo.txt") Then
                    DeleteFileNew(data_folder_path & "\OtherData\ConBillInfo.txt", "openmenusubwindow", "")
                End If
                If conBill.State = 1 Then
                    conBill.Close()
                End If
            End If
        Else
            If Permanent_Info = 1 Then
                If open_new_con_billinfo = True Then    ' no need to close if already open.
                    If conBill.State = 1 Then
                        conBill.Close()
                    End If
                End If
            End If
        End If

exitsub:
        fs = Nothing
        totalsubwindowcolumns = 5
        Exit Sub
ErrHandler:
        ' Logs the key, permanent-info flag, billing flag, open state and retry count. If
        ' close_and_open_con_again returns True, Resume runs the failing statement again;
        ' otherwise state is restored and rssubwindow closed.
        Dim errmsg As String
        errmsg = Err.Description
        SpecialErrorMsgLog(errmsg, "openmenusubwindow",
            "subwindow=" & subwindowkey & ",PermInfo=" & Permanent_Info &
            ",Bill=" & IsBilling & ",RSopen=" & open_state &
            ",RetryCount=" & retrycount, Nothing, True, False, False, False, -1)
        If close_and_open_con_again("openmenusubwindow", errmsg, open_state, retrycount, con, False, True, True, varstrformulalist) Then
            Resume
        End If

        swLoading = 0
        fullmode = oldfullmode
        close_recordsetcommon(rssubwindow, 0, 0, False)
    End Sub

    ''' <summary>
    ''' Returns True when a demo-mode action may proceed. Hidden modes 4 and 8 leave the default
    ''' False, and a registered copy or Allow_All_Features returns True at once. Otherwise
    ''' demoremaindate decides: below 15 allows, 15 allows and sets time_demo, and above 15 shows
    ''' message 587 and refuses.
    ''' </summary>
    Function refreshdemolbl(Optional ByRef pclick As Byte = 0, Optional ByRef demoCheck_date As String = "") As Boolean

        On Error GoTo err_Renamed

        ' flag used in Checking that demo version is expired.

        If (ExeRunningInHiddenMode = 4 Or ExeRunningInHiddenMode = 8) Then
            Exit Function
        Else
            refreshdemolbl = True
        End If

        If UnRegister = False OrElse Allow_All_Features() Then
            Exit Function
        End If

        If demoremaindate <= 5 Then

            refreshdemolbl = True

        Else

            ' Values from 6 to 14 also call demo_setting(False) while UnRegister is True.
            If demoremaindate > 5 And demoremaindate < 15 Then
                refreshdemolbl = True

                If UnRegister = True Then
                    demo_setting(False)
                End If

            Else

                If demoremaindate = 15 Then

                    refreshdemolbl = True
                    time_demo = True

                Else

                    If demoremaindate > 15 Then

                        MsgWelrezo("587", "", "", "")

                        refreshdemolbl = False
                    End If
                End If
            End If
        End If

        If refreshdemolbl = True Then

            ' pclick selects a feature counter and its limit: 1 refuses past 25, 2 past 5, 3 past
            ' 3, and 4 past 5. Any other value skips the counter checks.
            If pclick = 1 Then
                If demoremainprint > 25 Then
                    MsgWelrezo("588", "", "", "")
                    Return False
                End If
            ElseIf pclick = 2 Then
                If demoremainEreturn > 5 Then
                    MsgWelrezo("589", "", "", "")
                    Return False
                End If
            ElseIf pclick = 3 Then
                If demoremain_3cd_Ereturn > 3 Then
                    MsgWelrezo("1138", "", "", "")
                    Return False
                End If
            ElseIf pclick = 4 Then
                If demoremain_ServiceTax_Ereturn > 5 Then
                    MsgWelrezo("1485", "", "", "")
                    Return False
                End If
            End If

            ' A failed date check forces the expired state by setting demoremaindate to 15 and
            ' time_demo, and refuses the action.
            If Not demo_date_check(demoCheck_date) Then
                refreshdemolbl = True
                time_demo = True
                demoremaindate = 15

                Return False

            End If

        End If

        Exit Function

err_Renamed:

        ' An error is logged and the function returns whatever result was set before the failure.
        msglog(Err.Description & Space(10) & "refreshdemolbl", False, True)

    End Function

    ''' <summary>
    ''' Returns False only when a date is given and it lies more than 30 days before today. With
    ''' today as day 31 after the given date, DateDiff is 31 and the check fails, while exactly 30
    ''' passes. An empty or future date passes, and an error after the first assignment leaves True
    ''' and is logged.
    ''' </summary>
    Function demo_date_check(demoCheck_date As String) As Boolean

        On Error GoTo err_Renamed


        Dim datevalue As String

        demo_date_check = True

        If demoCheck_date <> "" Then


            datevalue = demoCheck_date

            If DateDiff(DateInterval.Day, CDate(datevalidity(datevalue, 0, 0)), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) > 30 Then

                ' The message is shown only when the program is not running in a hidden mode.
                If ExeRunningInHiddenMode = 0 Then
                    MsgWelrezo("590", "", "", "")
                End If

                demo_date_check = False
                datevalue = ""

                Exit Function

            End If

            datevalue = ""

        End If

        Exit Function


err_Renamed:

        msglog(Err.Description & Space(10) & "demo_date_check", False, True)


    End Function

End Class
