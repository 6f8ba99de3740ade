' Helpers called from the main and GST forms. They save a verification date into the main grid
' under a key chosen by return type, show or hide a toolbar item, and parse pipe-separated lookup
' strings and per-form month status lists. They also move a file to a free numbered name, check a
' GST return's stored status before an upload or offset step, and find a stored password for a PAN
' in two static_MIS tables. Most routines read or write cells of frmmain.msfg1 or frmfbt.msfg1 and
' depend on module-level values such as ay_First_part. Errors are not passed to callers: routines
' mostly log them through msglog and return whatever result they had built.
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction4
    Public Sub SaveITRV_verfied_date(ByVal itv_verified_date As String)
        On Error GoTo ErrHandler

        ''itrv verified date to be saved

        frmmain.msfg1.set_TextMatrix(9, 6, itv_verified_date)

        Dim vartext As String
        ' From this ay_First_part value on, the date is also kept per return type in column 11 of
        ' row 9.
        If ay_First_part >= 2024 Then
            ' The formula classifies the return from three grid values. When the first four
            ' characters of the @0.01 value compare below 2013, it yields a number from 0 to 3:
            ' Revised adds 2 and Rectified adds 1. Otherwise it yields a label such as Updated
            ' Return, Revised_Defective, Rectified or Original. For example, $X=Revised with
            ' $Z=Defective gives Revised_Defective.
            vartext = get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]}," & _
                                                            "$Y={[GETVALF(@0.03.00.00.00.00IN4)]}," & _
                                                            "$Z={[GETVALF(@0.07.00.00.00.00IN9)]}" & _
                                                              "E#" & _
                                                              "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?" & _
                                                                "[IF($X=Revised)?" & _
                                                                "[IF($Y=Rectified)?3:2]:" & _
                                                                "[IF($Y=Rectified)?1:0]]:" & _
                                                                "[IF($X=Updated Return)?Updated Return:" & _
                                                                "[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:" & _
                                                                "[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:" & _
                                                                "[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]")


            ' The label becomes part of the key %S%<label>_VERDATE%M%, ending at %E%, so each
            ' return type keeps its own date inside the same cell. The cell's current text and the
            ' date go through GetOrSetArgValue, and its result replaces the cell.
            frmmain.msfg1.set_TextMatrix(9, 11, GetOrSetArgValue(frmmain.msfg1.get_TextMatrix(9, 11), "%S%" & vartext & "_VERDATE%M%", "%E%", "", True, itv_verified_date))


        End If

        ' Skipped only when an error jumps to the handler.
        setflags_forfile_edit(False)

        Exit Sub

ErrHandler:
        msglog(Err.Description & Space(10) & "SaveITRV_verfied_date", False, True)
    End Sub

    ''' <summary>
    ''' Above the ay_First_part threshold, the MISC toolbar item is hidden and moremnu_hide is set
    ''' only when BigFirmLic or BigFirmType is positive; with neither, visibility is left as it was.
    ''' At or below the threshold the item is always shown. No value is returned, so callers read
    ''' moremnu_hide.
    ''' </summary>
    Public Function Show_moremnu(Optional ByRef moremnu_hide As Boolean = False)
        On Error GoTo ErrHandler

        If ay_First_part > 2017 Then
            If BigFirmLic > 0 Or BigFirmType > 0 Then
                frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "MISC")).Visible = False
                moremnu_hide = True
            End If
        Else
            frmmain.Toolbar(4).Items(toolbar_index(frmmain.Toolbar(4), "MISC")).Visible = True
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "Show_moremnu", False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Keys are trimmed and upper-cased before lookup, so the dictionary must hold upper-case keys.
    ''' On a miss, TryGetValue sets ValueStr to Nothing and the shared GSPR_rspnseERROR flag is set
    ''' to 1. This routine never clears that flag.
    ''' </summary>
    Public Function getval_from_dictrny(ByVal dictnry As Dictionary(Of String, String), ByRef ValueStr As String, ByVal KeyStr As String) As Boolean

        On Error GoTo ErrHandler

        If dictnry.TryGetValue(UCase(Trim(KeyStr)), ValueStr) Then
            Return True
        Else
            GSPR_rspnseERROR = 1
            Return False


        End If

        Exit Function

ErrHandler:
        GSPR_rspnseERROR = 1
        msglog(Err.Description & Space(10) & "getval_from_dictrny", False, True)
    End Function

    Public Function return_msgID_from_str(ByVal str As String, ByVal error_desc As String) As String
        Dim i As Integer, j As Integer
        Dim result_msgid As String = ""
        Dim temparry() As String
        On Error GoTo ErrHandler

        ' A single trailing period is dropped from error_desc, so it matches entries whether or
        ' not it ends with one.
        j = InStrRev(error_desc, ".")
        If j = Len(error_desc) And j > 0 Then
            error_desc = Mid(error_desc, 1, j - 1)
        End If

        ' str holds entries like "message $$ id" separated by "|". The first entry containing
        ' error_desc, ignoring case, wins, and the trimmed text after its "$$" is returned.
        ' Example: "Bad PAN $$ 101|Timeout $$ 202" with "timeout." gives "202". No match gives an
        ' empty string.
        If InStr(1, str, "|") > 0 Then
            temparry = Split(str, "|")

            For i = LBound(temparry) To UBound(temparry)
                If InStr(1, temparry(i), error_desc, vbTextCompare) > 0 Then

                    Return Trim(Mid(temparry(i), InStr(1, temparry(i), "$$") + 2))
                End If
            Next
        Else

            If InStr(1, str, error_desc, vbTextCompare) > 0 Then

                Return Trim(Mid(str, InStr(1, str, "$$") + 2))
            End If
        End If

        Return result_msgid

ErrHandler:
        msglog(Err.Description & Space(10) & "return_msgID_from_str", False, True)
        Return result_msgid
    End Function
    Public Function GetMonthBasedOnstage(ByVal formname As String, ByVal monthstage As String) As String

        Dim rc_month As String = ""
        Try
            Dim N As Integer
            Dim sbstr As String = ""
            Dim tempstr As String = ""
            Dim FindStr As String, i As Integer, j As Integer
            Dim tempArr() As String, monarry() As String, rc_mispan_nonefiling As String

            ' Reads the whole status list for formname from row 7, column 31 of the main grid.
            ' Entries are "|"-separated, each with a name between its first "#" and first "$"
            ' followed by comma-separated values.
            sbstr = getSpaceColSpecialStringValues(frmmain.msfg1.get_TextMatrix(7, 31), Trim(UCase(formname)) & "GETALL", 0)

            If Trim(sbstr) <> "" Then

                tempArr = Split(sbstr, "|")
                For N = LBound(tempArr) To UBound(tempArr)
                    If Trim(tempArr(N)) <> "" Then
                        i = InStr(1, tempArr(N), "#") + 1
                        j = InStr(1, tempArr(N), "$")
                        ' An entry without "$" gives a negative length here and throws. The Catch
                        ' logs it and the function returns an empty string, because rc_month is
                        ' set only after the loop.
                        FindStr = Mid(tempArr(N), i, j - i)
                        rc_mispan_nonefiling = Trim(GetOrSetArgValue(tempArr(N) & "|", "#" & FindStr & "$", "|", "", False, ""))

                        monarry = Split(rc_mispan_nonefiling, ",")
                        ' For HIGHESTMONTH, tempstr keeps being overwritten, so the last IMPORTED
                        ' entry in list order wins. Any other stage collects every matching name,
                        ' comma-joined. monthstage is compared as given, so it must be upper-case
                        ' to match. Example: APR then MAY both with first value IMPORTED give MAY
                        ' for HIGHESTMONTH and APR,MAY for IMPORTED.
                        If UCase(monthstage) = "HIGHESTMONTH" Then
                            If (UCase(Trim(monarry(0))) = "IMPORTED") Then
                                tempstr = FindStr
                            End If
                        Else
                            If (UCase(Trim(monarry(0))) = monthstage) Then
                                If Trim(tempstr) = "" Then
                                    tempstr = FindStr
                                Else
                                    tempstr = tempstr & "," & FindStr
                                End If

                            End If
                        End If


                    End If
                Next

            End If

            If Trim(tempstr) <> "" Then
                rc_month = tempstr
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GethighestMonthimported", False, True)
        End Try
        Return rc_month
    End Function

    ''This function is used to check if the file already exist in the current bkup folder location if yes then the file name is renamed with sequence number of file_1 ,file_2,...file_5 or so on.Accordingly the rename and move function is called on.
    Public Function ChkFilealreadyexist_B4Move(ByVal source_path As String, ByVal dest_path As String, Optional ByVal File_Count As Integer = 5) As String

        Dim tempstr As String = ""
        Try
            Dim file_filesys = New Scripting.FileSystemObject

            Dim base_fle_name As String = ""
            Dim file_dirr As String = ""
            Dim ext_name As String = ""

            base_fle_name = file_filesys.GetBaseName(dest_path)
            file_dirr = file_filesys.GetParentFolderName(dest_path)
            ext_name = file_filesys.GetExtensionName(dest_path)
            Dim try_count As Integer = 0
            If file_filesys.FileExists(dest_path) Then
                ' try_count starts at 0 and is raised before each try, so the names tried are _1
                ' to _(File_Count + 1). If all of them exist, no move is made.
                While try_count <= File_Count
                    try_count = try_count + 1
                    dest_path = file_dirr & "\" & base_fle_name & "_" & try_count & "." & ext_name
                    If Not file_filesys.FileExists(dest_path) Then
                        Exit While
                    End If
                End While

            End If
            ' This re-check skips the move when every numbered name was taken, leaving the source
            ' file in place.
            If Not file_filesys.FileExists(dest_path) Then
                MoveFileNew(source_path, dest_path, "ChkFilealreadyexist_B4Move")
            End If

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "ChkFilealreadyexist_B4Move", False, True)
        End Try
        Return tempstr
    End Function
    ''if rc_mispan_nonefiling is greater than 01-06-2021 returns true
    Private Function mass_nonefiling_year_cndtn_check(ByVal rc_mispan_nonefiling_datetime As String) As Boolean
        ' Only the text before the first space is parsed as a date, so the input must be a
        ' date-time containing a space; without one, Mid gets a negative length, the error is
        ' logged and False is returned. The result is True only when the date is strictly after
        ' dt1; the same day gives False.
        mass_nonefiling_year_cndtn_check = False
        Try
            Dim tempstring As String
            Dim dt1 As Date = "01-Jun-2021"
            tempstring = ""
            tempstring = rc_mispan_nonefiling_datetime
            tempstring = Mid(rc_mispan_nonefiling_datetime, 1, InStr(rc_mispan_nonefiling_datetime, " ") - 1)
            If DateDiff(DateInterval.Day, dt1, CDate(VB6.Format(CDate(tempstring), "dd-mmm-yyyy"))) > 0 Then
                mass_nonefiling_year_cndtn_check = True
            Else
                mass_nonefiling_year_cndtn_check = False
            End If


        Catch ex As Exception
            msglog(Err.Description & Space(10) & "mass_nonefiling_year_cndtn_check", False, True)
        End Try
    End Function
    ''' <summary>
    ''' Sets old_paswrd to the pass_word column run through password_encryption with argument 0.
    ''' Null or blank values leave old_paswrd unchanged.
    ''' </summary>
    Private Sub return_old_password(ByVal rs As Recordset, ByRef old_paswrd As String)

        Try
            If Not IsDBNull(rs.Fields("pass_word").Value) Then
                If Trim(rs.Fields("pass_word").Value) <> "" Then

                    old_paswrd = password_encryption(rs.Fields("pass_word").Value, 0)
                End If
            End If

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "return_old_password", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the caller should stop, because a status message was shown or the return
    ''' is already flagged by GST_CheckStatusToAvoidEreturn. False means go on, which includes
    ''' ay_First_part below the threshold and stored statuses other than PE, ER or IP.
    ''' </summary>
    Public Function GST_chk_jsonstatus(ByVal GSTRtag As String, Optional ByVal MenuTag As String = "") As Boolean
        GST_chk_jsonstatus = False
        Dim GSTR_column_val As String

        Try
            GSTR_column_val = ""
            Dim alrdy_nil As Boolean = False
            If ay_First_part >= 2022 Then
                If IsFormLoaded("frmfbt", "") Then
                    ' When frmfbt is loaded, the stored JSONSTATUS of the return decides.
                    ' GST_CheckStatusToAvoidEreturn receives the tag with "FORM" removed.
                    GSTR_column_val = UCase(Trim(SetAndGetGST_EreturnStatus("R", GSTRtag, "JSONSTATUS", "", -1, "", Nothing, 0, False)))
                    Dim tempStr As String = ""
                    tempStr = Replace(GSTRtag, "FORM", "")
                    alrdy_nil = GST_CheckStatusToAvoidEreturn(tempStr, True)
                    ' Not flagged and no stored status: this branch falls through and returns
                    ' False.
                    If alrdy_nil = False AndAlso Trim(GSTR_column_val) = "" Then
                    Else
                        If alrdy_nil = True Then
                            GST_chk_jsonstatus = True
                            Exit Function
                        Else
                            If Trim(GSTR_column_val) <> "" Then
                                If UCase(Trim(GSTR_column_val)) = "PE" OrElse UCase(Trim(GSTR_column_val)) = "ER" OrElse UCase(Trim(GSTR_column_val)) = "IP" Then

                                Else
                                    Exit Function
                                End If

                            End If
                        End If

                        ' ER and PE show their message; IP shows none but still blocks by reaching
                        ' the True below.
                        If UCase(Trim(GSTR_column_val)) = "ER" Then
                            If UCase(Trim(GSTRtag)) = "GSTR3B" Then
                                MsgWelrezo("3080", "task", "do ‘set-off liabilities’", "")
                            ElseIf UCase(Trim(GSTRtag)) = "GSTR1" OrElse UCase(Trim(GSTRtag)) = "GSTR9" OrElse UCase(Trim(GSTRtag)) = "GSTR9C" Then
                                MsgWelrezo("3080", "task", "file", "")
                            End If
                        ElseIf UCase(Trim(GSTR_column_val)) = "PE" Then
                            MsgWelrezo("3081", "", "", "")
                        End If
                        GST_chk_jsonstatus = True
                        Exit Function
                    End If
                Else

                    ' Only a row whose column 4 reads "e-Return Upload" is checked. GSTR1, GSTR9
                    ' and GSTR9C are blocked unless their nil-return formula gives YES. GSTR3B is
                    ' checked only for the OFFSET menus, with a different message for each.
                    If Trim(frmfbt.msfg1.get_TextMatrix(GETRowNum_Group(GSTRtag, Nothing, "", Nothing), 4)) = "e-Return Upload" Then
                        If UCase(Trim(GSTRtag)) = "GSTR1" OrElse UCase(Trim(GSTRtag)) = "GSTR9" OrElse UCase(Trim(GSTRtag)) = "GSTR9C" Then

                            If UCase(Trim(get_result_from_formula(frmfbt.msfg1, GetGlobalConstantValue("IS_" & UCase(Trim(GSTRtag)) & "_NIL_RETURN", "")))) <> "YES" Then
                                MsgWelrezo("2991", "", "", "")
                                GST_chk_jsonstatus = True
                                Exit Function
                            End If
                        Else

                            If UCase(Trim(GSTRtag)) = "GSTR3B" AndAlso (MenuTag = "OFFSET" OrElse MenuTag = "OFFSET_GSP") Then
                                If UCase(Trim(get_formularesult_frmfbt(GetGlobalConstantValue("IS_GSTR3B_NIL_RETURN", "")))) <> "YES" Then
                                    If MenuTag = "OFFSET" Then
                                        MsgWelrezo("2584", "", "", "")
                                    Else
                                        MsgWelrezo("2585", "", "", "")
                                    End If
                                    GST_chk_jsonstatus = True
                                    Exit Function
                                End If

                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            msglog(Err.Description & Space(10) & "GST_chk_jsonstatus", False, True)
        End Try
    End Function

    ''' <summary>
    ''' Marks the wheel event handled while the combo box lacks focus, so scrolling over it does not
    ''' change its selection. The cast needs e to be a HandledMouseEventArgs at run time, as
    ''' WinForms passes for MouseWheel; any other type throws and is logged.
    ''' </summary>
    Public Sub cmb_mousewheel_event(ByVal comboBox As System.Windows.Forms.ComboBox, ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            Dim ce As System.Windows.Forms.HandledMouseEventArgs
            If Not comboBox.Focused Then
                ce = CType(e, System.Windows.Forms.HandledMouseEventArgs)
                ce.Handled = True
            End If
        Catch ex As Exception
            msglog(Err.Description & Space(10) & "cmb_mousewheel_event", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Looks up searchPAN, with spaces removed, in the username column of static_MIS: first through
    ''' recSetStatic on ConStaticMIS, then, only if nothing was found, through recSetcommonStatic on
    ''' ConCommonMIS. In each table a non-blank password_enc is returned as stored; otherwise
    ''' pass_word is used via return_old_password. asesseename is set only from the first table.
    ''' Each recordset is opened only when closed, so an open one is reused with its current
    ''' contents.
    ''' </summary>
    Private Function GetpasswordfromStaticMis(ByVal searchPAN As String, ByVal recSetStatic As Recordset, ByVal recSetcommonStatic As Recordset, Optional ByRef asesseename As String = "") As String
        Dim count As Integer
        On Error GoTo ErrHandler
        Dim GotPassword As Boolean = False
        Dim staticMIS As Byte = 0
        Dim oldpassword As String = ""
        Dim result As String = ""
        searchPAN = Replace(searchPAN, " ", "")
        If recSetStatic.State = ObjectStateEnum.adStateClosed Then
            recSetStatic.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            recSetStatic.Open("select * from static_MIS", ConStaticMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        End If
        ' Not EOF Or Not BOF is true for any non-empty recordset. MoveFirst is needed because Find
        ' searches forward from the current row.
        If Not recSetStatic.EOF Or Not recSetStatic.BOF Then
            recSetStatic.MoveFirst()
            ' Single quotes are doubled so a PAN containing one still forms a valid Find
            ' criterion.
            recSetStatic.Find("[username] ='" & Replace(searchPAN, "'", "''") & "'")
            If Not recSetStatic.EOF Then
                staticMIS = 0
                If Not IsDBNull(recSetStatic.Fields("password_enc").Value) Then
                    If Trim(recSetStatic.Fields("password_enc").Value) <> "" Then
                        staticMIS = 1
                        result = recSetStatic.Fields("password_enc").Value
                        asesseename = recSetStatic.Fields("name").Value
                        count = count + 1
                        GotPassword = True
                    End If
                End If
                If staticMIS = 0 Then
                    oldpassword = ""
                    return_old_password(recSetStatic, oldpassword)
                    If Trim(oldpassword) <> "" Then
                        result = oldpassword
                        count = count + 1
                        GotPassword = True
                    End If
                End If
            End If
        End If
        If Not GotPassword Then
            ' Errors in the second lookup are skipped rather than logged, so a failing common
            ' table just leaves result empty.
            On Error Resume Next
            If recSetcommonStatic.State = ObjectStateEnum.adStateClosed Then
                recSetcommonStatic.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                recSetcommonStatic.Open("select * from static_MIS", ConCommonMIS, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            End If
            If Not recSetcommonStatic.EOF Or Not recSetcommonStatic.BOF Then
                recSetcommonStatic.MoveFirst()
                recSetcommonStatic.Find("[username] ='" & Replace(searchPAN, "'", "''") & "'")
                If Not recSetcommonStatic.EOF Then
                    staticMIS = 0
                    If Not IsDBNull(recSetcommonStatic.Fields("password_enc").Value) Then
                        If Trim(recSetcommonStatic.Fields("password_enc").Value) <> "" Then
                            staticMIS = 1
                            result = recSetcommonStatic.Fields("password_enc").Value
                            count = count + 1
                        End If
                    End If
                    If staticMIS = 0 Then
                        oldpassword = ""
                        return_old_password(recSetcommonStatic, oldpassword)
                        If Trim(oldpassword) <> "" Then
                            result = oldpassword
                            count = count + 1
                        End If
                    End If
                End If
            End If
            On Error GoTo ErrHandler
        End If
        Return result
' Reached only on an error outside the Resume Next block. recSetStatic is closed through
' close_recordsetcommon and the result found so far is returned.
ErrHandler:
        msglog(Err.Description & Space(10) & "GetpasswordfromStaticMis", False, True)
        close_recordsetcommon(recSetStatic, 0, 0, True)
        Return result
    End Function
End Module
