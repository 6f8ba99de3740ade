' Clicks a matching hyperlink in a web page, decides whether to show a training icon on the main
' form, and clears saved passwords from the password databases. The GST_Software flag picks which
' controls, identifier field and table (static_MIS or LoginDetails) each routine uses.
' check_trainingicon_condition reads and saves dates and flags in the grids, then hands its
' decision to showtraining_icon. delete_password_db runs only when is_file_password_protected or
' avoid_password_save allows it, and then clears passwords on both the static and common
' connections. Every routine logs its errors through msglog and returns its default value instead
' of raising them.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction3

    ''' <summary>
    ''' Returns the href of the clicked link, or "" when none was clicked. When both href and
    ''' innerHTML are non-blank, a link must contain both fragments (case-insensitive). Otherwise it
    ''' must contain whichever one is non-blank. When both are blank, no link ever matches.
    ''' </summary>
    Public Function clickOnwebHyperLink(ByRef HTMLdocument As Object, ByRef frm As Object,
                                        Optional ByVal href As String = "", Optional ByVal innerHTML As String = "") As String
        Dim Found As Boolean
        clickOnwebHyperLink = ""
        On Error GoTo ErrHand
        For Each link As Object In HTMLdocument.GetElementsByTagName(True, "A")
            ' Example: href "login" and innerHTML "" take the Else branch, so only the href is
            ' tested.
            If Trim(href) <> "" And Trim(innerHTML) <> "" Then
                If InStr(1, link.href, href, vbTextCompare) > 0 And _
                        InStr(1, link.innerHTML, innerHTML, vbTextCompare) > 0 Then
                    Found = True

                End If
            Else
                If Trim(href) <> "" Then
                    If InStr(1, link.href, href, vbTextCompare) > 0 Then
                        Found = True
                    End If
                End If
                If Trim(innerHTML) <> "" Then
                    If InStr(1, link.innerHTML, innerHTML, vbTextCompare) > 0 Then
                        Found = True
                    End If
                End If
            End If

            If Found Then
                ' The result is set before Click so the caller still gets the href.
                ' set_Submitdone_identity runs only after a click that Can_Submit allowed.
                If Can_Submit(frm, link.innerHTML, "") Then
                    clickOnwebHyperLink = link.href
                    link.Click()
                    Call set_Submitdone_identity(frm, link.innerHTML, "")
                End If
                ' The loop stops at the first matching link even when Can_Submit refuses it, so
                ' later matching links are never tried and the result stays "".
                Exit For
            End If
        Next link
        ' This runs both when nothing matched and when Can_Submit refused the match. It does not
        ' run when an error jumps to ErrHand.
        If Trim(clickOnwebHyperLink) = "" Then
            Call URLchangeCheck(frm, innerHTML, True, frm.TmrURLchange, "click link error", "clickOnwebHyperLink")
        End If
        Exit Function
' If the error comes after the result was set (for example in Click), the href is still returned.
ErrHand:
        Call msglog(Err.Description & Space(10) & "FrmEret_clickOnwebHyperLink", False, True)
    End Function


    ''' <summary>
    ''' Showing the icon sizes FraTraining to PicTraining, positions it, and realigns one row of
    ''' controls 150 twips below shpAssessborder. Hiding only clears Visible and leaves the moved
    ''' controls where they are.
    ''' </summary>
    Public Sub showtraining_icon(ByVal Show As Boolean)
        On Error GoTo ErrHand

        If Show Then
            frmmain.FraTraining.Width = frmmain.PicTraining.Width
            frmmain.FraTraining.Height = frmmain.PicTraining.Height
            ' The offsets are added in twips and converted back to pixels: fraGSTdetail.Top minus
            ' twice Label1(15).Top minus the border shape's Top.
            frmmain.FraTraining.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(frmmain.fraGSTdetail.Top) - 2 * VB6.PixelsToTwipsY(frmmain.Label1(15).Top) - VB6.PixelsToTwipsY(CType(frmmain.shpAssessborder, Microsoft.VisualBasic.PowerPacks.SimpleShape).Top))
            ' The frame is centred on the Toolbar(1) position plus the setleftpos offset for index
            ' 16, then moved a further 160 units left.
            frmmain.FraTraining.Left = frmmain.Toolbar(1).Left + setleftpos(frmmain.Toolbar(1), 16) - frmmain.FraTraining.Width / 2 - 160

            ' For GST_Software = 1, Label1(28) is the anchor row and Label1(20) is aligned with
            ' it. Otherwise Label1(15) and Label1(11) are used. The year pictures, txtName(2) and
            ' lblChangeStatus follow the anchor in both cases.
            If (GST_Software = 1) Then
                frmmain.Label1(28).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CType(frmmain.shpAssessborder, Microsoft.VisualBasic.PowerPacks.SimpleShape).Top) + 150)
                frmmain.Label1(20).Top = frmmain.Label1(28).Top
                frmmain.PicASstYear1(0).Top = frmmain.Label1(28).Top
                frmmain.PicASstYear1(1).Top = frmmain.Label1(28).Top
                frmmain.txtName(2).Top = frmmain.Label1(28).Top
                frmmain.lblChangeStatus.Top = frmmain.Label1(28).Top
            Else
                frmmain.Label1(15).Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CType(frmmain.shpAssessborder, Microsoft.VisualBasic.PowerPacks.SimpleShape).Top) + 150)
                frmmain.Label1(11).Top = frmmain.Label1(15).Top
                frmmain.PicASstYear1(0).Top = frmmain.Label1(15).Top
                frmmain.PicASstYear1(1).Top = frmmain.Label1(15).Top
                frmmain.txtName(2).Top = frmmain.Label1(15).Top
                frmmain.lblChangeStatus.Top = frmmain.Label1(15).Top
            End If

            frmmain.FraTraining.Visible = True
        Else
            frmmain.FraTraining.Visible = False
        End If
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "showtraining_icon", False, True)
    End Sub
    ''' <summary>
    ''' Works only when IsFirtsCopyOpen = 1. Any early exit leaves the icon in its current state,
    ''' because showtraining_icon is called only at the end.
    ''' </summary>
    Public Sub check_trainingicon_condition()
        On Error GoTo ErrHand
        Dim msg_show_First_cond As Boolean
        Dim PurchaseDate As String
        Dim lastMsgShownDate As String
        Dim TrainingVideoDwnld As String
        Dim MsgShownDay As String
        Dim path As String
        msg_show_First_cond = False
        PurchaseDate = ""
        lastMsgShownDate = ""
        TrainingVideoDwnld = ""
        If Not (IsFirtsCopyOpen = 1) Then Exit Sub
        MsgShownDay = ""
        Dim File_count As Integer

        ' When bAppOTPRunning = 1, any .avi file under curdir1\ST Help\Video saves
        ' TrainingVideoDwnld = YES and ends the check. With no .avi file it saves NO and goes on.
        If bAppOTPRunning = 1 Then
            frmmain.GetgstFileCount((curdir1 & "\ST Help\Video"), File_count, "avi")
            If File_count > 0 Then
                Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "TrainingVideoDwnld", "YES", "", Nothing, False, False, False)
                Exit Sub
            Else
                Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "TrainingVideoDwnld", "NO", "", Nothing, False, False, False)
            End If
        End If
        ' PurchaseDate is cached in the app-info grid. When it is blank, it is fetched through
        ' GetCustType using the Label1(13) text and then saved, even if it is still blank.
        Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "PurchaseDate", PurchaseDate, "", Nothing)
        If Trim(PurchaseDate) = "" Then
            path = ""
            Dim annex_name As String
            annex_name = frmmain.Label1(13).Text
            Call GetCustType(annex_name, path, "", "", "", "", "", False, "", PurchaseDate, True, "")
            Call SaveCompInfoToGrid(MDIItax.Msfg_AppInfo, "PurchaseDate", PurchaseDate, "", Nothing, False, False, False)
        End If
        If Trim(PurchaseDate) <> "" Then
            ' DateDiff in months counts calendar-month boundaries. For example, 31-Jan to 1-Jul
            ' gives 6 and still qualifies. A future purchase date gives a negative value and also
            ' qualifies. An unparsable date raises an error, goes to ErrHand, and the icon is not
            ' updated.
            If DateDiff(DateInterval.Month, CDate(VB6.Format(PurchaseDate, "dd-mmm-yyyy")), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) <= 6 Then
                msg_show_First_cond = True
                Call GetCompInfoFromGrid(MDIItax.Msfg_UserInfo, "TRAINING_TLTP_SHOWN", lastMsgShownDate, "", Nothing)
                ' The first qualifying run stores today in the user grid, so the five-day window
                ' starts then.
                If Trim(lastMsgShownDate) = "" Then
                    lastMsgShownDate = VB6.Format(Today, "dd-mmm-yyyy")
                    Call SaveCompInfoToGrid(MDIItax.Msfg_UserInfo, "TRAINING_TLTP_SHOWN", lastMsgShownDate, "", Nothing, False, False, False)
                End If
                ' The icon shows on days 0 to 4 after the stored date. Example: stored 1-Mar and
                ' today 6-Mar gives 5, so it is hidden. Within the window, a saved
                ' TrainingVideoDwnld = YES also hides it.
                If DateDiff(DateInterval.Day, CDate(lastMsgShownDate), CDate(VB6.Format(Today, "dd-mmm-yyyy"))) >= 5 Then
                    msg_show_First_cond = False
                Else
                    Call GetCompInfoFromGrid(MDIItax.Msfg_AppInfo, "TrainingVideoDwnld", TrainingVideoDwnld, "", Nothing)
                    If TrainingVideoDwnld = "YES" Then
                        msg_show_First_cond = False
                    End If
                End If
            End If
        End If
        Call showtraining_icon(msg_show_First_cond)
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "check_trainingicon_condition", False, True)
    End Sub
    ''' <summary>
    ''' Returns True only when the file is protected or password saving is avoided, the identifier
    ''' is non-blank, and no error occurs. It returns True even when no rows were updated. The
    ''' identifier is the PAN for GST_Software 0 and the GSTIN for 1. Any other flag value leaves it
    ''' blank, so the function exits.
    ''' </summary>
    Public Function delete_password_db(Optional ByVal add_AY_in_static As Boolean = False) As Boolean
        On Error GoTo ErrHand
        Dim tmp_var, str_query, foldername, tmp_var_sql As String
        Dim avoid_pass As Boolean
        Dim rs As New ADODB.Recordset
        Dim can_delete_pass As Boolean
        Dim updated_fld As String = ""
        Dim db_type As Byte
        ' Bit 0 of DatabaseType chooses the db_type passed to CheckTableExist.
        If (DatabaseType And 1) = 1 Then
            db_type = 1
        Else
            db_type = 0
        End If

        avoid_pass = avoid_password_save()
        If is_file_password_protected() = True Or avoid_pass = True Then
            If (GST_Software = 0) Then
                ' Spaces are removed and letters uppercased, e.g. " ab c1 " becomes "ABC1".
                tmp_var = UCase(Trim(Replace(frmmain.txtName(6).Text, " ", "")))
            ElseIf (GST_Software = 1) Then
                tmp_var = UCase(Trim(Replace(frmmain.txtName(11).Text, " ", "")))
            End If
            If Trim(tmp_var) = "" Then
                Exit Function
            End If
            ' Single quotes are doubled for the SQL literals. The unescaped tmp_var is kept for
            ' the update log.
            tmp_var_sql = Replace(tmp_var, "'", "''")
            If GST_Software = 0 Then
                ' Only rows that still hold pass_word or password_enc are selected, so rows that
                ' are already clear get no update and no log entry.
                rs.Open("select * from [static_MIS] where [PAN]='" & tmp_var_sql & "' and ([pass_word]<>'' or [password_enc]<>'')", ConStaticMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                If rs.EOF = False Then
                    ' can_delete_pass controls only whether Pswrd_prtcted_AY is also written. It
                    ' is True when add_AY_in_static is set, the file is protected, the column
                    ' exists, and the stored AY is blank or string-less than ay_First_part, e.g.
                    ' "2023" < "2024".
                    If add_AY_in_static = True Then
                        If is_file_password_protected() = True Then
                            If chk_col_exist_intable(ConStaticMIS, "static_MIS", "Pswrd_prtcted_AY") = True Then
                                Dim is_ay_same As Integer
                                If IsDBNull(rs.Fields("Pswrd_prtcted_AY").Value) OrElse rs.Fields("Pswrd_prtcted_AY").Value.ToString = "" Then
                                    is_ay_same = 0
                                Else
                                    is_ay_same = 1
                                End If
                                If is_ay_same <> 0 Then
                                    If Trim(rs.Fields("Pswrd_prtcted_AY").Value.ToString) < Trim(ay_First_part) Then
                                        can_delete_pass = True
                                    Else
                                        can_delete_pass = False
                                    End If
                                Else
                                    can_delete_pass = True
                                End If

                            Else
                                can_delete_pass = False
                            End If
                        End If
                    Else
                        can_delete_pass = False
                    End If

                    If can_delete_pass = True Then
                        ' Both branches blank the passwords and stamp Date_Time. This one also
                        ' records the current AY.
                        str_query = "update [static_MIS] set [pass_word]='',[password_enc]='',[Pswrd_prtcted_AY]='" & ay_First_part & "',[Date_Time]='" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "' where [PAN]='" & Trim(tmp_var_sql) & "'"
                        updated_fld = "pass_word|password_enc|Pswrd_prtcted_AY"
                    Else
                        str_query = "update [static_MIS] set [pass_word]='',[password_enc]='',[Date_Time]='" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "' where [PAN]='" & Trim(tmp_var_sql) & "'"
                        updated_fld = "pass_word|password_enc"
                    End If
                    ConStaticMIS.Execute(str_query)
                    ' The updated_fld list matches the columns changed by whichever query ran.
                    Call SaveMisUpdationINUpdationLog("static_MIS", tmp_var, "Update", updated_fld, False, False)
                End If
                str_query = ""
                Call close_recordsetcommon(rs, 0, 0, True)
                rs = New ADODB.Recordset
                ' The common connection is cleared only when its static_MIS table exists, and its
                ' AY column is never written.
                If CheckTableExist(ConCommonMIS, "static_MIS", db_type) Then
                    rs.Open("select * from [static_MIS] where [PAN]='" & tmp_var_sql & "' and ([pass_word]<>'' or [password_enc]<>'')", ConCommonMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                    If rs.EOF = False Then
                        str_query = "update [static_MIS] set [pass_word]='',[password_enc]='',[Date_Time]='" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "' where [PAN]='" & Trim(tmp_var_sql) & "'"
                        ConCommonMIS.Execute(str_query)
                        Call SaveMisUpdationINUpdationLog("static_MIS", tmp_var, "Update", "pass_word|password_enc", True, False)
                    End If
                End If
            Else
                ' The GST branch also clears eway_password on both connections.
                rs.Open("select * from [LoginDetails] where [GSTIN]='" & tmp_var_sql & "' and ([Password]<>'' or [password_enc]<>'' or [eway_password]<>'')", ConStaticMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                If rs.EOF = False Then
                    str_query = "update [LoginDetails] set [Password]='',[password_enc]='',[eway_password]='',[Date_time]='" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "' where [GSTIN]='" & Trim(tmp_var_sql) & "'"
                    ConStaticMIS.Execute(str_query)
                    Call SaveMisUpdationINUpdationLog("LoginDetails", tmp_var, "Update", "Password|password_enc|eway_password", False, False)
                End If
                str_query = ""
                Call close_recordsetcommon(rs, 0, 0, True)
                rs = New ADODB.Recordset
                If CheckTableExist(ConCommonMIS, "LoginDetails", db_type) Then
                    rs.Open("select * from [LoginDetails] where [GSTIN]='" & tmp_var_sql & "' and ([Password]<>'' or [password_enc]<>'' or [eway_password]<>'')", ConCommonMIS, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic)
                    If rs.EOF = False Then
                        str_query = "update [LoginDetails] set [Password]='',[password_enc]='',[eway_password]='',[Date_time]='" & Format(Now, "dd-MMM-yyyy HH:mm:ss") & "' where [GSTIN]='" & Trim(tmp_var_sql) & "'"
                        ConCommonMIS.Execute(str_query)
                        Call SaveMisUpdationINUpdationLog("LoginDetails", tmp_var, "Update", "Password|password_enc|eway_password", True, False)
                    End If
                End If
            End If

            ' When saving is avoided, grid cell (1,17) is also emptied.
            ' setflags_forfile_edit(False) runs only if that cell held something.
            If avoid_pass = True Then
                If frmmain.msfg1.get_TextMatrix(1, 17) <> "" Then
                    frmmain.msfg1.set_TextMatrix(1, 17, "")
                    Call setflags_forfile_edit(False)
                End If
            End If
            delete_password_db = True
            Call close_recordsetcommon(rs, 0, 0, True)
        End If
        Exit Function
' On error the result stays False and the recordset is still closed.
ErrHand:
        Call msglog(Err.Description & Space(10) & "delete_password_db", False, True)
        Call close_recordsetcommon(rs, 0, 0, True)
    End Function

    ''' <summary>
    ''' Treats the file as protected whenever msfg1 cell (1,4) holds any non-blank text. Returns
    ''' False when it is blank or when reading it fails.
    ''' </summary>
    Public Function is_file_password_protected() As Boolean
        On Error GoTo ErrHand
        If Trim(frmmain.msfg1.get_TextMatrix(1, 4)) <> "" Then is_file_password_protected = True
        Exit Function
ErrHand:
        Call msglog(Err.Description & Space(10) & "is_file_password_protected", False, True)
    End Function
    ''' <summary>
    ''' Returns True when the settings say the password should not be saved. For GST_Software 0,
    ''' EFILE_PSWD "NO" gives True. "YES" with a non-negative EFILE_PSWD_GTI limit gives True when
    ''' the grid formula's value exceeds that limit. For GST_Software 1, only GST_EFILE_PSWD "NO"
    ''' gives True. is_gti_exceeded is set only to True, never reset.
    ''' </summary>
    Public Function avoid_password_save(Optional ByRef is_gti_exceeded As Boolean = False) As Boolean
        On Error GoTo ErrHand
        Dim can_ask_pass As String
        Dim gti_price_limit As String
        If GST_Software = 0 Then
            If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "EFILE_PSWD", 0, False, "", False))) = "NO" Then
                avoid_password_save = True
                Exit Function
            End If
            If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "EFILE_PSWD", 0, False, "", False))) = "YES" Then
                gti_price_limit = Trim(GetCurSetting(frmmain.MsfgInter(0), "EFILE_PSWD_GTI", 0, False, "", False))
                If Trim(gti_price_limit) = "" Then
                    ' A blank limit becomes -1, which skips the formula check entirely.
                    gti_price_limit = "-1"
                End If
                If Val(gti_price_limit) >= 0 Then
                    ' Val turns the formula result into a number, and non-numeric text counts as
                    ' 0. Example: limit "500000" and result "650000" return True and set
                    ' is_gti_exceeded.
                    can_ask_pass = get_result_from_formula(frmmain.msfg1, "[HIGHER([ADD([GETVALF(@7.05.00.00.00.00IN5)],[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2023)?:[MSGETVALF(Income&tax,@2.08.00.00.00.00IN35)]])],[MSGETVALF(Previousyear,@1.00.08.01.00.00IN3)])]")
                    If Val(can_ask_pass) > Val(gti_price_limit) Then
                        avoid_password_save = True
                        is_gti_exceeded = True
                    End If
                End If
            End If
        ElseIf GST_Software = 1 Then
            If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "GST_EFILE_PSWD", 0, False, "", False))) = "NO" Then
                avoid_password_save = True
                Exit Function
            End If
        End If
        Exit Function
ErrHand:
        Call msglog(Err.Description & Space(10) & "avoid_password_save", False, True)
    End Function

End Module
