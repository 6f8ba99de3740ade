Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction3


    ''' <summary>
    ''' Reads two dash-separated strings from client1. in_dex holds one 0/1 flag per income head and
    ''' sets the head check boxes and the head counters from it. category holds one number per head
    ''' and fills the combo boxes and the old-value and combo-count fields. Returns True only on
    ''' success; on any error it returns False after ErrHandler runs.
    ''' </summary>
    Public Function getfromfile_windownameHead(ByRef chkval As Integer, ByRef chk As Integer, ByRef client1 As filemodule.client_info, ByRef start As Integer, ByRef Fileopened As Byte, ByRef filenum As Integer, ByVal filename As String, ByRef ErrorInPartOfProc_getfromfile As Byte, ByRef aychange As Boolean, ByRef getfromfile As Boolean, ByRef bAsseseeInfoFilled As Boolean, ByRef tflag As Boolean, ByRef MsgString As String) As Boolean

        On Error GoTo ErrHandler

        ' Stage marker passed to getfromfileErrhndlr, so the handler can tell which part of
        ' loading failed; it becomes 35 only after every field is read.
        ErrorInPartOfProc_getfromfile = 30

        ' Each field is read the same way: find the next dash from start, then take Val of the
        ' text from start. For "1-0-1-", start=1 gives chk=2 and Mid(...,1,1)="1", so the value is
        ' 1. Then start=3 gives chk=4 and Val("0-1")=0, because Val stops at the dash. If no dash
        ' remains, InStr returns 0, Mid gets a negative length and the error goes to ErrHandler,
        ' so every field, the last included, needs a trailing dash.
        start = 1
        chk = InStr(start, Trim(client1.in_dex), "-")
        chkval = Val(Mid(Trim(client1.in_dex), start, chk - 1))

        filemodule.headalreadyselected = True
        ' The flag is assigned straight to CheckState, so 0 leaves the box unchecked and 1 checks
        ' it; only 1 enables the matching combo and bumps the counters.
        frmmain.ChkArray(0).CheckState = chkval
        If chkval = 1 Then
            frmmain.cmbArray(0).Enabled = True
            filemodule.headsselected = filemodule.headsselected + 1
            filemodule.cntSalary = filemodule.cntSalary + 1
        End If
        start = chk + 1
        chk = InStr(start, Trim(client1.in_dex), "-")
        chkval = Val(Mid(Trim(client1.in_dex), start, chk - 1))

        filemodule.headalreadyselected = True
        ' For years before 2020 this head is checked and counted but its combo, cmbArray(6), stays
        ' as it was.
        frmmain.ChkArray(1).CheckState = chkval
        If chkval = 1 Then
            If filemodule.ay_First_part < 2020 Then
            Else
                frmmain.cmbArray(6).Enabled = True
            End If
            filemodule.headsselected = filemodule.headsselected + 1
            filemodule.cntHouse = filemodule.cntHouse + 1
        End If
        start = chk + 1
        chk = InStr(start, Trim(client1.in_dex), "-")
        chkval = Val(Mid(Trim(client1.in_dex), start, chk - 1))

        filemodule.headalreadyselected = True
        frmmain.ChkArray(2).CheckState = chkval
        If chkval = 1 Then
            frmmain.cmbArray(1).Enabled = True
            filemodule.headsselected = filemodule.headsselected + 1
            filemodule.cntHouse = filemodule.cntHouse + 1
        End If
        start = chk + 1
        chk = InStr(start, Trim(client1.in_dex), "-")
        chkval = Val(Mid(Trim(client1.in_dex), start, chk - 1))

        filemodule.headalreadyselected = True
        ' The fourth field maps to ChkArray(4), not ChkArray(3); ChkArray(3) is filled from the
        ' sixth field, so field order differs from check-box index order.
        frmmain.ChkArray(4).CheckState = chkval
        If chkval = 1 Then
            frmmain.cmbArray(2).Enabled = True
            filemodule.headsselected = filemodule.headsselected + 1
            filemodule.cntBusiness = filemodule.cntBusiness + 1
        End If
        start = chk + 1
        chk = InStr(start, Trim(client1.in_dex), "-")
        chkval = Val(Mid(Trim(client1.in_dex), start, chk - 1))

        filemodule.headalreadyselected = True
        frmmain.ChkArray(5).CheckState = chkval
        If chkval = 1 Then
            frmmain.cmbArray(3).Enabled = True
            filemodule.headsselected = filemodule.headsselected + 1
            filemodule.cntBusiness = filemodule.cntBusiness + 1
        End If
        start = chk + 1
        chk = InStr(start, Trim(client1.in_dex), "-")
        chkval = Val(Mid(Trim(client1.in_dex), start, chk - 1))

        filemodule.headalreadyselected = True
        ' This head has no combo to enable; it only adds to headsselected and cntBusiness.
        frmmain.ChkArray(3).CheckState = chkval
        If chkval = 1 Then
            filemodule.headsselected = filemodule.headsselected + 1
            filemodule.cntBusiness = filemodule.cntBusiness + 1
        End If

        start = chk + 1
        chk = InStr(start, Trim(client1.in_dex), "-")
        chkval = Val(Mid(Trim(client1.in_dex), start, chk - 1))

        filemodule.headalreadyselected = True
        frmmain.ChkArray(6).CheckState = chkval

        If chkval = 1 Then
            frmmain.cmbArray(4).Enabled = True
            filemodule.headsselected = filemodule.headsselected + 1
            filemodule.cntCapitalgain = filemodule.cntCapitalgain + 1
        End If

        start = chk + 1
        chk = InStr(start, Trim(client1.in_dex), "-")
        chkval = Val(Mid(Trim(client1.in_dex), start, chk - 1))

        filemodule.headalreadyselected = True
        frmmain.ChkArray(7).CheckState = chkval

        If chkval = 1 Then
            frmmain.cmbArray(5).Enabled = True
            filemodule.headsselected = filemodule.headsselected + 1
            filemodule.cntCapitalgain = filemodule.cntCapitalgain + 1
        End If
        start = chk + 1
        chk = InStr(start, Trim(client1.in_dex), "-")
        chkval = Val(Mid(Trim(client1.in_dex), start, chk - 1))

        ' Ninth and last flag; reading stops here, so any further dash-separated fields in in_dex
        ' are ignored.
        filemodule.headalreadyselected = True
        frmmain.ChkArray(8).CheckState = chkval
        If chkval = 1 Then
            filemodule.headsselected = filemodule.headsselected + 1
            filemodule.cntOtherincome = filemodule.cntOtherincome + 1
        End If

        ' category is parsed from its own start with the same dash rule; each value is written to
        ' a combo and copied into both an oldvalue field and a combo-count field.
        start = 1
        chk = InStr(start, Trim(client1.category), "-")
        chkval = Val(Mid(Trim(client1.category), start, chk - 1))
        frmmain.cmbArray(0).Text = chkval
        filemodule.oldvalueSalary = chkval
        filemodule.cntSalarycombo = chkval
        ' The category layout depends on the year: from 2020 the second field belongs to
        ' cmbArray(6); before 2020 that field is absent and the next value goes to cmbArray(1).
        If filemodule.ay_First_part < 2020 Then
        Else
            start = chk + 1
            chk = InStr(start, Trim(client1.category), "-")
            chkval = Val(Mid(Trim(client1.category), start, chk - 1))
            frmmain.cmbArray(6).Text = chkval
            filemodule.oldvalueSelfOccupied = chkval
            filemodule.cntSelfOccupiedcombo = chkval
        End If

        start = chk + 1
        chk = InStr(start, Trim(client1.category), "-")
        chkval = Val(Mid(Trim(client1.category), start, chk - 1))
        frmmain.cmbArray(1).Text = chkval
        filemodule.oldvalueLetout = chkval
        filemodule.cntLetoutcombo = chkval
        start = chk + 1
        chk = InStr(start, Trim(client1.category), "-")
        chkval = Val(Mid(Trim(client1.category), start, chk - 1))

        frmmain.cmbArray(2).Text = chkval
        filemodule.oldvalueBusiness = chkval
        filemodule.cntBusinesscombo = chkval

        start = chk + 1
        chk = InStr(start, Trim(client1.category), "-")
        chkval = Val(Mid(Trim(client1.category), start, chk - 1))
        frmmain.cmbArray(3).Text = chkval
        filemodule.oldvalueProfession = chkval
        filemodule.cntProfessioncombo = chkval

        start = chk + 1
        chk = InStr(start, Trim(client1.category), "-")
        chkval = Val(Mid(Trim(client1.category), start, chk - 1))

        frmmain.cmbArray(4).Text = chkval
        filemodule.oldvalueLongterm = chkval
        filemodule.cntLongtermcombo = chkval

        start = chk + 1
        chk = InStr(start, Trim(client1.category), "-")
        chkval = Val(Mid(Trim(client1.category), start, chk - 1))
        frmmain.cmbArray(5).Text = chkval

        filemodule.oldvalueShortterm = chkval
        filemodule.cntShorttermcombo = chkval

        ' Reaching here means all fields parsed; the marker moves to 35 before the True result is
        ' set.
        ErrorInPartOfProc_getfromfile = 35
        getfromfile_windownameHead = True
        Exit Function
' Clears the loading and change flags and closes the file if this load opened it, then hands the
' error to getfromfileErrhndlr; the function's result stays False.
ErrHandler:


        filemodule.VCChangePro = 0
        filemodule.YearChangePro = 0
        filemodule.UndoEventAvoidMassProcess = 0
        filemodule.swLoading = 0
        filemodule.PYfileVersion = ""


        If (Fileopened = 1) And (filenum <> 0) Then
            FileClose(filenum)
        End If

        getfromfileErrhndlr(Err.Description, Err.Number, filename, ErrorInPartOfProc_getfromfile, aychange, getfromfile, bAsseseeInfoFilled, tflag, MsgString, False)

    End Function
    ''' <summary>
    ''' Sets the main window caption from the current file and mode; returns True on success and
    ''' goes through the same cleanup as the head loader on error.
    ''' </summary>
    Public Function getfromfile_MDIItax_CaptionSet(ByRef Fileopened As Byte, ByRef filenum As Integer, ByVal filename As String, ByRef ErrorInPartOfProc_getfromfile As Byte, ByRef aychange As Boolean, ByRef getfromfile As Boolean, ByRef bAsseseeInfoFilled As Boolean, ByRef tflag As Boolean, ByRef MsgString As String) As Boolean

        On Error GoTo ErrHandler

        ' In full mode the caption also carries the year from txtname(2) and a name shortened by
        ' NameWordWiseTrim. Otherwise it only says "Home Page".
        If fullmode Then


            ' A non-empty ReadOnlyFile is shown as it stands; otherwise only the part of curfile
            ' after the last backslash is shown, or all of curfile if it has no backslash.
            If ReadOnlyFile <> "" Then

                ' GST mode labels the year "F.Y." and takes the name from txtname(12). The tax
                ' mode labels it "A.Y.", adds lblchangestatus and takes the name from txtname(0).
                If GST_Software = 1 Then
                    MDIItax.Text = ReadOnlyFile & " - GST" & Space(20) & "F.Y. : " & Trim(frmmain.txtname(2).Text) & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(12).Text), 30)
                Else
                    MDIItax.Text = ReadOnlyFile & " - Tax Computation" & Space(20) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                End If
            Else

                If GST_Software = 1 Then
                    MDIItax.Text = Mid(curfile, InStrRev(curfile, "\") + 1) & " - GST" & Space(20) & "F.Y. : " & Trim(frmmain.txtname(2).Text) & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(12).Text), 30)
                Else
                    MDIItax.Text = Mid(curfile, InStrRev(curfile, "\") + 1) & " - Tax Computation" & Space(20) & "A.Y. : " & Trim(frmmain.txtname(2).Text) & Space(5) & frmmain.lblchangestatus.Text & Space(20) & NameWordWiseTrim(Trim(frmmain.txtname(0).Text), 30)
                End If
            End If
        Else
            If ReadOnlyFile <> "" Then
                If GST_Software = 1 Then
                    MDIItax.Text = ReadOnlyFile & " - GST - Home Page"
                Else
                    MDIItax.Text = ReadOnlyFile & " - Tax Computation - Home Page"
                End If
            Else
                If GST_Software = 1 Then
                    MDIItax.Text = Mid(curfile, InStrRev(curfile, "\") + 1) & " - GST - Home Page"
                Else
                    MDIItax.Text = Mid(curfile, InStrRev(curfile, "\") + 1) & " - Tax Computation - Home Page"
                End If
            End If
        End If

        getfromfile_MDIItax_CaptionSet = True
        Exit Function
ErrHandler:


        filemodule.VCChangePro = 0
        filemodule.YearChangePro = 0
        filemodule.UndoEventAvoidMassProcess = 0
        filemodule.swLoading = 0
        filemodule.PYfileVersion = ""


        If (Fileopened = 1) And (filenum <> 0) Then
            FileClose(filenum)
        End If

        getfromfileErrhndlr(Err.Description, Err.Number, filename, ErrorInPartOfProc_getfromfile, aychange, getfromfile, bAsseseeInfoFilled, tflag, MsgString, False)

    End Function

    ''' <summary>
    ''' Looks up OptNumber in the options grid MsfgInter(0) and trims the result. On error it logs
    ''' and returns Nothing.
    ''' </summary>
    Public Function GetOptionsGridValue(ByRef OptNumber As String) As String
        On Error GoTo ErrHand
        GetOptionsGridValue = Trim(GetCurSetting(frmmain.MsfgInter(0), OptNumber, 0, False, "", False))
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "GetOptionsGridValue", False, True)
    End Function

    Public Sub delete_checkupdateservice()
        On Error GoTo ErrHand

        Dim strPara As String
        ' Action string passed as the command-line parameter to the helper executable.
        strPara = "CA-ERP*|#ACTION$DELETESERVICE|"
        ' Starts the helper under the update folder with this parameter; whatever it does with the
        ' service happens outside this code.
        CheckAndShellExecute(frmmain, "Open", "update\WelrezoServiceAdd.exe", strPara, "", 0, False, 0)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "delete_checkupdateservice", False, True)
    End Sub

    ''' <summary>
    ''' Records one e-return upload in grid cell (8,14), keyed by the acknowledgement number. It
    ''' only runs for years from 2020 with a non-blank ack_no_str.
    ''' </summary>
    Public Sub save_uploaddetailsinfile(ByVal ack_no_str As String, Optional ByVal filingdate_str As String = "", Optional ByVal is_ereturn_recheck_case As Boolean = False)
        On Error GoTo ErrHand
        If ay_First_part >= 2020 Then
            If Trim(ack_no_str) <> "" Then
                ' The cell stores each acknowledgement wrapped as $%ack$%. If that text is already
                ' present (case-insensitive), nothing is recorded, so repeated calls with the same
                ' number do not duplicate the entry.
                If InStr(1, frmmain.msfg1.get_TextMatrix(8, 14), "$%" & Trim(ack_no_str) & "$%", CompareMethod.Text) = 0 Then
                    Dim clientnameStr, ackNoStr, verunderformstr, newcluster As String
                    clientnameStr = Trim(frmmain.txtname(0).Text)
                    If Trim(filingdate_str) = "" Then
                        ' A blank filing date falls back to today, formatted like "05-Mar-2021".
                        filingdate_str = VB6.Format(Now, "dd-MMM-yyyy")
                    End If
                    ' Upper-cases txtname(6) and removes its spaces, so " itr 1 " is stored as
                    ' "ITR1".
                    verunderformstr = UCase(Replace(frmmain.txtname(6).Text, " ", ""))
                    ' ackNoStr here holds the result of the grid formula, not the acknowledgement.
                    ' For assessment years from 2013 it yields a return-type label such as
                    ' Original, Revised, Defective, Rectified or Updated Return. For earlier years
                    ' it yields a code from 0 to 3.
                    ackNoStr = get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]")
                    Dim flagEverificationDone_str As String = ""
                    ' The seventh character from the right of the acknowledgement sets the
                    ' e-verification flag. For "...1234567" it is "1", giving Yes; "0" gives No;
                    ' anything else leaves it empty.
                    If Mid(Right(ack_no_str, 7), 1, 1) = "1" Then
                        flagEverificationDone_str = "Yes"
                    ElseIf Mid(Right(ack_no_str, 7), 1, 1) = "0" Then
                        flagEverificationDone_str = "No"
                    End If
                    ' Builds one pipe-separated record: name, status, filing date, form, return
                    ' type, e-verification flag, itr_alreadyentered and a timestamp.
                    newcluster = clientnameStr & "|Return uploaded|" & filingdate_str & "|" & verunderformstr & "|" & ackNoStr & "|" & flagEverificationDone_str & "|" & itr_alreadyentered & "|" & Format(Now, "dd-MMM-yyyy HH.mm.ss")

                    ' Passes the existing cell text, the acknowledgement as key and the new record
                    ' to SetSpaceColSpecialStringValues, and writes its result back to the cell.
                    frmmain.msfg1.set_TextMatrix(8, 14, SetSpaceColSpecialStringValues(frmmain.msfg1.get_TextMatrix(8, 14), ack_no_str, newcluster, 0))
                    ' Updates the file-edit flags through setflags_forfile_edit(False), then
                    ' clears ereturnupload_curfile.
                    setflags_forfile_edit(False)
                    ereturnupload_curfile = ""

                    ' Only the recheck path also writes the details to the e-filing table through
                    ' ConCommonMIS.
                    If is_ereturn_recheck_case Then
                        add_details_to_efilingtable(ConCommonMIS, True)
                    End If

                End If
            End If
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "save_uploaddetailsinfile", False, True)
    End Sub

    ''' <summary>
    ''' Returns the full paths of the files in data_folder_path\OtherData whose names begin with
    ''' "DP_Details_" (any case). Each path is followed by "|", so the list ends in "|". The result
    ''' is empty if the folder is missing, holds no such file, or an error occurs.
    ''' </summary>
    Public Function GetAll_DP_ID_txt_Paths() As String
        Dim addMsg As String = ""
        GetAll_DP_ID_txt_Paths = ""
        On Error GoTo ErrHand

        Dim objfolder As Object
        Dim objfile As Object
        Dim fs As New Scripting.FileSystemObject
        Dim objcoll As Object


        If fs.FolderExists(data_folder_path & "\OtherData") = False Then
            Exit Function
        End If

        objfolder = fs.GetFolder(data_folder_path & "\OtherData")

        objcoll = objfolder.Files
        For Each objfile In objcoll

            ' InStr must return 1, so the prefix has to open the name; "Old_DP_Details_x.txt" does
            ' not match.
            If InStr(1, objfile.Name, "DP_Details_", CompareMethod.Text) = 1 Then
                addMsg = addMsg & objfile.path & "|"
            End If
        Next

        GetAll_DP_ID_txt_Paths = addMsg

        ' Releases the file-system objects once the list is built; the error path logs and returns
        ' whatever was set before the failure.
        objfile = Nothing
        objcoll = Nothing
        objfolder = Nothing
        fs = Nothing
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "Check_DP_Details_Exist", False, True)

    End Function


End Module
