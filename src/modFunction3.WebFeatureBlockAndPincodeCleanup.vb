' Decides whether a web page or menu feature is blocked for the current batch, using a block list
' cached in the hidden grid MDIItax.Msfg_webblock. The list is refreshed from a web call once a
' set interval has passed, filtered to this product and batch, and saved to a text file in the
' user's folder. The matching row shows its message through MsgWelrezo and can return True so the
' caller stops. The remaining routines clean up data on frmmain grids. Two of them set
' VersionCon_FileSave to 1 when they change something, so the caller knows to save.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction3

    ''' <summary>
    ''' Returns True when the caller must not go on. Any query string is removed from URL before it
    ''' is compared with column 0. feature_str is compared with column 1. methodtype is set from
    ''' column 9 on menu rows. avoid_reporttocol is only ever raised to True, never reset.
    ''' </summary>
    Function CheckWebfeatureBlocked_new(ByVal URL As String, ByVal feature_str As String, Optional ByRef avoid_reporttocol As Boolean = False, Optional ByRef methodtype As String = "") As Boolean
        On Error GoTo ERR_

        Dim allrows As Boolean
        Dim msgstr As String
        Dim blockwin As String
        Dim i As Integer
        Dim cols As String
        Dim result As Boolean
        Dim URLinBlock As String
        Dim newVersionAvl As String
        Dim statuscol As String
        Dim onforms As String
        Dim batchnofrom As String
        Dim batchnoto As String
        Dim disp As String
        Dim rowLOB As String
        Dim slnomatched As Boolean


        Dim fs As Scripting.FileSystemObject
        Dim strfolder As String
        Dim blockOutputArray(25) As String

        Dim LOBstr As String
        Dim reportorfeature As String
        Dim ay_List As String
        Dim k As Integer


        Dim lastchkstatus As String
        Dim Desclocaffected As String
        Dim website_blockLOB As String


        CheckWebfeatureBlocked_new = False
        ' With a zero or non-numeric batchno nothing is loaded or checked, and the result is
        ' False.
        If Val(batchno) = 0 Then Exit Function

        disp = ""
        allrows = False

        ' Its second-to-last character is later checked against the row's SLNO list.
        LOBstr = frmmain.Label1(13).Text
        Dim Argsplit() As String
        Dim T As Integer


        fs = New Scripting.FileSystemObject

        newVersionAvl = ""

        strfolder = CurUserAPPpath

        ' Cuts the path at the last "_#", so "X_#3" becomes "X" and the block file is read from
        ' the shorter folder.
        If InStrRev(strfolder, "_#") > 0 Then
            strfolder = Mid(strfolder, 1, InStrRev(strfolder, "_#") - 1)
        End If

        ' The file name and the product tag change together. During a refresh, rows whose column 7
        ' does not list the tag are dropped.
        website_blockLOB = "websiteBlockmsg.txt"
        newVersionAvl = "SARAL"
        If GST_Software = 1 Then
            website_blockLOB = "websiteBlockmsg_GST.txt"
            newVersionAvl = "GST"
        End If

        ' The last "?" is used, so "a.aspx?x=1" becomes "a.aspx".
        If InStr(1, URL, "?") > 0 Then
            URL = Mid(Trim(URL), 1, InStrRev(Trim(URL), "?") - 1)
        End If

        ' The first call in a session fills the grid from the saved file. Tag "LOADED" marks the
        ' grid as usable without a fetch.
        If MDIItax.Msfg_webblock.Tag <> "LOADED" Then
            If fs.FileExists(strfolder & "\" & website_blockLOB) Then
                Call FileReadWrite(strfolder & "\" & website_blockLOB, False, 25, "", "RA", blockOutputArray, "", MDIItax.Msfg_webblock, "", "", False, False, "", False, Nothing)
                MDIItax.Msfg_webblock.Tag = "LOADED"
            End If
        End If
        Dim webBlockCheckTimeinMinutes As Integer

        If MDIItax.Msfg_webblock.Tag = "LOADED" Then

            ' Row 0 holds the fetch time in column 0 and the interval in minutes in column 1. A
            ' blank or zero interval means 60. For example, if it was loaded at 10:00 with 30, a
            ' call at 10:30 clears Tag and forces a web fetch.
            webBlockCheckTimeinMinutes = Val(MDIItax.Msfg_webblock.TextMatrix(0, 1))
            If webBlockCheckTimeinMinutes = 0 Then
                webBlockCheckTimeinMinutes = 60
            End If
            If DateDiff(DateInterval.Minute, CDate(MDIItax.Msfg_webblock.TextMatrix(0, 0)), CDate(Format(Now, "dd-MMM-yyyy hh:mm:ss tt"))) >= webBlockCheckTimeinMinutes Then
                MDIItax.Msfg_webblock.Tag = ""
            End If
        End If

        If MDIItax.Msfg_webblock.Tag <> "LOADED" Then
            ' allrows goes to the web call and is read again below when the reply is empty.
            msgstr = CommonObj.get_ITsite_block_message_from_web_InDll(allrows)
            If msgstr <> ("") Then
                MDIItax.Msfg_webblock.Clear()
                MDIItax.Msfg_webblock.Rows = 0
                ' The timestamp is inserted as row 0, so block rows always start at row 1.
                Call StringToGrid(MDIItax.Msfg_webblock, msgstr, ">", "#", "/", True)
                MDIItax.Msfg_webblock.AddItem(Format(Now, "dd-MMM-yyyy hh:mm:ss tt"), 0)
                ' The loop runs backwards because RemoveItem shifts the rows after it, and going
                ' forward would skip rows.
                For i = MDIItax.Msfg_webblock.Rows - 1 To 1 Step -1
                    onforms = Trim(MDIItax.Msfg_webblock.TextMatrix(i, 0))
                    rowLOB = UCase(Trim(MDIItax.Msfg_webblock.TextMatrix(i, 7)))
                    result = False
                    ' Commas on both sides force a whole-item match. "SARAL,GST" matches "GST",
                    ' but "GSTX" would not.
                    If InStr(1, "," & rowLOB & ",", "," & newVersionAvl & ",", vbTextCompare) > 0 Then

                        If onforms <> "" Then

                            ' Column 0 is rewritten through AsciiEncrypt before it is matched
                            ' against URL. Rows with an empty column 0 are removed.
                            MDIItax.Msfg_webblock.TextMatrix(i, 0) = AsciiEncrypt(onforms, 1, "CheckWebfeatureBlocked_new")
                            batchnofrom = Trim(MDIItax.Msfg_webblock.TextMatrix(i, 5))
                            batchnoto = Trim(MDIItax.Msfg_webblock.TextMatrix(i, 6))
                            ' If both bounds are blank, every batch is kept, and a single bound
                            ' leaves the other side open. With 100 and 200, batch 150 is kept and
                            ' batch 250 is removed.
                            If batchnofrom = "" And batchnoto = "" Then
                                result = True
                            ElseIf batchnofrom <> "" And batchnoto <> "" Then
                                If Val(batchno) >= Val(batchnofrom) And Val(batchno) <= Val(batchnoto) Then
                                    result = True
                                End If
                            ElseIf batchnofrom <> "" Then
                                If Val(batchno) >= Val(batchnofrom) Then
                                    result = True
                                End If
                            ElseIf batchnoto <> "" Then
                                If Val(batchno) <= Val(batchnoto) Then
                                    result = True
                                End If
                            End If

                        End If
                    End If
                    If result = False Then
                        MDIItax.Msfg_webblock.RemoveItem(i)
                    End If
                Next
                ' The refresh interval comes from column 10 of the first kept row. If no row is
                ' kept, column 1 stays blank and the next check falls back to 60.
                If MDIItax.Msfg_webblock.Rows > 1 Then
                    MDIItax.Msfg_webblock.TextMatrix(0, 1) = MDIItax.Msfg_webblock.TextMatrix(1, 10)
                End If
            Else
                ' On an empty reply with allrows set and the file present, only the timestamp is
                ' renewed and the old rows stay. Otherwise the grid is reduced to the timestamp
                ' row, so nothing is blocked until the next refresh.
                If allrows = True And fs.FileExists(strfolder & "\" & website_blockLOB) Then
                    MDIItax.Msfg_webblock.TextMatrix(0, 0) = Format(Now, "dd-MMM-yyyy hh:mm:ss tt") '"The website blocking info is updated.so we are trying to reload the website blocking info from grid into massive grid."
                Else
                    MDIItax.Msfg_webblock.Clear()
                    MDIItax.Msfg_webblock.Rows = 0
                    MDIItax.Msfg_webblock.AddItem(Format(Now, "dd-MMM-yyyy hh:mm:ss tt"))
                End If
            End If
            ' The file is written on every refresh, including empty ones, so the next session
            ' starts from this state.
            Call FileReadWrite(strfolder & "\" & website_blockLOB, False, 25, "", "WA", blockOutputArray, "", MDIItax.Msfg_webblock, "", "", False, False, "", False, Nothing)

            MDIItax.Msfg_webblock.Tag = "LOADED"

        End If


        If MDIItax.Msfg_webblock.Tag = "LOADED" Then
            ' When only the timestamp row is left, nothing is blocked.
            If MDIItax.Msfg_webblock.Rows = 1 Then
                fs = Nothing
                Exit Function
            End If
            ' The scan stops at the first matching row that reaches Exit For, and later rows are
            ' not looked at.
            For i = 1 To MDIItax.Msfg_webblock.Rows - 1

                URLinBlock = UCase(Trim(MDIItax.Msfg_webblock.TextMatrix(i, 0)))
                blockwin = UCase(Trim(MDIItax.Msfg_webblock.TextMatrix(i, 1)))
                cols = Trim(MDIItax.Msfg_webblock.TextMatrix(i, 2))
                Desclocaffected = UCase(Trim(MDIItax.Msfg_webblock.TextMatrix(i, 3)))
                statuscol = UCase(Trim(MDIItax.Msfg_webblock.TextMatrix(i, 4)))
                lastchkstatus = UCase(Trim(MDIItax.Msfg_webblock.TextMatrix(i, 11)))
                msgstr = UCase(Trim(MDIItax.Msfg_webblock.TextMatrix(i, 9)))


                If URLinBlock = UCase(Trim(URL)) Then
                    ' A menu row acts only when its feature matches, its status is MENUCLICK, and
                    ' column 11 is empty or lists ay_First_part.
                    If URLinBlock = "CAERP_MENU_BLOCK" Then
                        If blockwin = "" Then

                        ElseIf blockwin = UCase(Trim(feature_str)) Then
                            If statuscol = "MENUCLICK" Then
                                If lastchkstatus = "" Or InStr("," & lastchkstatus & ",", "," & ay_First_part & ",") > 0 Then

                                    If Trim(msgstr) <> "" Then
                                        methodtype = msgstr
                                    End If

                                    ' These placeholders stand for characters that the grid loader
                                    ' treats as separators or that appear in URLs. Only the menu
                                    ' path also turns the literal text vbNewline into a line
                                    ' break.
                                    If InStr(1, cols, "$QN$", vbTextCompare) > 0 Then cols = Replace(cols, "$QN$", "?", 1, -1, vbTextCompare)
                                    If InStr(1, cols, "$HASH$", vbTextCompare) > 0 Then cols = Replace(cols, "$HASH$", "#", 1, -1, vbTextCompare)
                                    If InStr(1, cols, "$FWSLASH$", vbTextCompare) > 0 Then cols = Replace(cols, "$FWSLASH$", "/", 1, -1, vbTextCompare)
                                    If InStr(1, cols, "$GREATER$", vbTextCompare) > 0 Then cols = Replace(cols, "$GREATER$", ">", 1, -1, vbTextCompare)
                                    If InStr(1, cols, "vbNewline", vbTextCompare) > 0 Then cols = Replace(cols, "vbNewline", vbNewLine, 1, -1, vbTextCompare)

                                    ' WARNING shows the message and returns False, and BLOCK
                                    ' returns True. YESNO returns True only when the user answers
                                    ' No. Any other value shows nothing but still ends the scan.
                                    If Desclocaffected = "WARNING" Then
                                        Call MsgWelrezo("2197", "IT_BLOCK_STR", cols, "")
                                    ElseIf Desclocaffected = "BLOCK" Then
                                        Call MsgWelrezo("2438", "IT_BLOCK_STR", cols, "")
                                        CheckWebfeatureBlocked_new = True
                                    ElseIf Desclocaffected = "YESNO" Then

                                        If MsgWelrezo("2439", "IT_BLOCK_STR", cols, "") = vbNo Then
                                            CheckWebfeatureBlocked_new = True
                                        End If

                                    End If

                                    Exit For

                                End If
                            End If
                        End If

                    ElseIf blockwin <> "" And blockwin = UCase(Trim(feature_str)) Or blockwin = "" Then

                        ' The message is shown with the warning code whatever the row's action is.
                        If Trim(cols) <> "" Then

                            If InStr(1, cols, "$QN$", vbTextCompare) > 0 Then cols = Replace(cols, "$QN$", "?", 1, -1, vbTextCompare)
                            If InStr(1, cols, "$HASH$", vbTextCompare) > 0 Then cols = Replace(cols, "$HASH$", "#", 1, -1, vbTextCompare)
                            If InStr(1, cols, "$FWSLASH$", vbTextCompare) > 0 Then cols = Replace(cols, "$FWSLASH$", "/", 1, -1, vbTextCompare)
                            If InStr(1, cols, "$GREATER$", vbTextCompare) > 0 Then cols = Replace(cols, "$GREATER$", ">", 1, -1, vbTextCompare)

                            Call MsgWelrezo("2197", "IT_BLOCK_STR", cols, "")
                        End If

                        ' For non-BLOCK rows, an SLNO list in column 8 blocks the feature unless
                        ' the second-to-last character of LOBstr is in that list. With SLNO=1,3
                        ' and LOBstr ending "3X" it matches, so nothing is blocked. If LOBstr is
                        ' empty it never matches, so the feature is blocked.
                        If Desclocaffected = "BLOCK" Then
                            CheckWebfeatureBlocked_new = True
                        Else

                            ay_List = UCase(Trim(MDIItax.Msfg_webblock.TextMatrix(i, 8)))

                            disp = getArgColVal("SLNO", ay_List)

                            reportorfeature = getArgColVal("REPORTCOL_NOT_REQD", ay_List)

                            If Trim(disp) <> "" Then
                                If Trim(LOBstr) <> "" Then
                                    lastchkstatus = Mid(LOBstr, Len(LOBstr) - 1, 1)
                                    Argsplit = Split(disp, ",")
                                    ' disp is already known to be non-blank here, so T is always
                                    ' UBound.
                                    If disp = "" Then
                                        T = -1
                                    Else
                                        T = UBound(Argsplit)
                                    End If
                                    For k = LBound(Argsplit) To T
                                        If lastchkstatus = Argsplit(k) Then
                                            slnomatched = True
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' SLNO= NA
                                If slnomatched = False Then


                                    CheckWebfeatureBlocked_new = True
                                Else
                                    ' REPORTCOL_NOT_REQD=YES is honoured only after an SLNO match.
                                    If UCase(reportorfeature) = "YES" Then
                                        avoid_reporttocol = True
                                    End If

                                End If
                            End If

                        End If

                        ' A matching row ends the scan even when nothing was blocked.
                        Exit For
                    End If
                End If
            Next


        End If
        fs = Nothing

        Exit Function

' On error the function returns whatever value it had been given before the failure.
ERR_:
        Call msglog(Err.Description & Space(10) & "CheckWebfeatureBlocked_new", False, True)
    End Function

    ''' <summary>
    ''' Removes every ":null," from cells (3,21) to (3,23) of frmmain.msfg1, ignoring case. The flag
    ''' is set to 1 only when a cell actually changed.
    ''' </summary>
    Public Sub VC_remove_null_fetchedITname(ByRef VersionCon_FileSave As Byte)

        Dim namestr As String

        On Error GoTo ERR_
        namestr = ":null,"

        If InStr(1, frmmain.msfg1.TextMatrix(3, 21), namestr, vbTextCompare) > 0 Then
            frmmain.msfg1.TextMatrix(3, 21) = Replace(frmmain.msfg1.TextMatrix(3, 21), namestr, "", 1, -1, vbTextCompare)
            VersionCon_FileSave = 1
        End If
        If InStr(1, frmmain.msfg1.TextMatrix(3, 22), namestr, vbTextCompare) > 0 Then
            frmmain.msfg1.TextMatrix(3, 22) = Replace(frmmain.msfg1.TextMatrix(3, 22), namestr, "", 1, -1, vbTextCompare)
            VersionCon_FileSave = 1
        End If
        If InStr(1, frmmain.msfg1.TextMatrix(3, 23), namestr, vbTextCompare) > 0 Then
            frmmain.msfg1.TextMatrix(3, 23) = Replace(frmmain.msfg1.TextMatrix(3, 23), namestr, "", 1, -1, vbTextCompare)
            VersionCon_FileSave = 1
        End If

        Exit Sub
ERR_:
        Call msglog(Err.Description & Space(10) & "VC_remove_null_fetchedname", False, True)
    End Sub
    ''' <summary>
    ''' Clears pincode entries stored in the sub-windows of certain sections. It then recomputes
    ''' each affected parent row, records and logs what it changed, and blanks row 8 cells 2 to 7.
    ''' </summary>
    Public Sub VC_RemovePincodeSavedInSubWindow(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef VersionCon_FileSave As Byte)
        Dim VC_pincode_moved_to_costinfo_173 As Boolean
        Dim rowno As Integer
        Dim allArrs As String
        Dim errmsg As String
        Dim dowhilecount As Integer
        Dim arr As String
        Dim arrno As Integer
        Dim i As Integer
        Dim isError As Boolean
        Dim subwin As AxwingridCAERPV1.Axwingrid
        Dim currentw110version As String
        Dim topten As String
        Dim loc As String

        On Error GoTo ERR_
        allArrs = ""
        topten = ""

        currentw110version = Trim(frmmain.msfg1.TextMatrix(1, 30))
        '/////////////Problem:
        'subwindow having pincode not watched in 5.0.5, but in later version of the w/c pincode added
        'so values goes to pincode tag.
        'this needs a VC to update the pincode values to v tag of country or taxable country
        '////////////////////////////////////////////////////////
        'solution =
        'consider pincode availability in values of every row of the loan from all loan sub window.
        '////////////////////////////////////////////////////////

        If InStr(1, "/" & currentw110version & "/", "/6.9.7/") = 0 Then Exit Sub

        Processformula_calledproc = "VC_RemovePincodeSavedInSubWindow"
        ' Main rows from 20 down carry "name+index" in column 17. For example, "HPDetails+4" gives
        ' the section HPDetails and the sub-window MSFGsw(4).
        For rowno = 20 To msfg1.Rows - 1
            If InStr(1, msfg1.TextMatrix(rowno, 17), "+") > 0 Then
                arr = Mid(msfg1.TextMatrix(rowno, 17), 1, InStr(1, msfg1.TextMatrix(rowno, 17), "+") - 1)
                If InStr(1, "|80GDonations|80GGADonation|AgriculturalIncome|AMT|Deemed Incomes|Employerinfo|HPDetails|LongGrossGain|mat|Section35&35AC|ShortGrossGain|SOPHPDetails|92E|", "|" & arr & "|", vbTextCompare) > 0 Then
                    arrno = Val(Mid(msfg1.TextMatrix(rowno, 17), InStr(1, msfg1.TextMatrix(rowno, 17), "+") + 1))
                    subwin = frmmain.MSFGsw(arrno)
                    isError = False
                    For i = 0 To subwin.Rows - 1
                        ' Every sub-window row whose column 17 holds the pincode marker is
                        ' cleared, and a single hit marks the whole sub-window as changed.
                        If InStr(1, subwin.TextMatrix(i, 17), "%S%PINCODE%M%", vbTextCompare) > 0 Then
                            subwin.TextMatrix(i, 17) = ""
                            isError = True
                            VersionCon_FileSave = 1
                            VC_pincode_moved_to_costinfo_173 = True
                        End If
                    Next
                    If isError = True Then
                        ' Only parent rows of changed sub-windows are recomputed. Names build up
                        ' with a leading comma, for example ",HPDetails,92E".
                        processformula(msfg1, rowno, False, False, False, False, False, False, "", 0)
                        allArrs = allArrs & "," & arr
                        ' For 92E, the word "ENTERED" in row 8, column 2 of the sub-window is also
                        ' cleared.
                        If UCase(arr) = "92E" Then
                            If UCase(Trim(subwin.TextMatrix(8, 2))) = "ENTERED" Then
                                subwin.TextMatrix(8, 2) = ""
                            End If
                        End If
                    End If
                    subwin = Nothing
                End If
            End If
        Next
        Processformula_calledproc = ""
        ' The changed section list is stored in (8,25). The old values of (8,2) to (8,7) are
        ' collected into topten before being blanked, and both go to the special error log.
        If VC_pincode_moved_to_costinfo_173 = True Then
            msfg1.TextMatrix(8, 25) = allArrs
            For dowhilecount = 2 To 7
                topten = topten & "," & msfg1.TextMatrix(8, dowhilecount)
                msfg1.TextMatrix(8, dowhilecount) = ""
            Next
            loc = "PINCODE_SUBWINDOW_ERR_VC"
            errmsg = "error subwindow -" & allArrs & ";topten val before vc -" & topten
            Call SpecialErrorMsgLog(loc, "VC_RemovePincodeSavedInSubWindow", errmsg, Nothing, True, True, False, False, -1)
            'Taxable country to be updated  :  done in top two if
            'file version has to be updated : done in calling sub routine
        End If

        Exit Sub

ERR_:
        Call msglog(Err.Description & Space(10) & "VC_RemovePincodeSavedInSubWindow", False, True)
    End Sub

    ''' <summary>
    ''' Blanks the same row 8 cells 2 to 7 with no condition, no save flag and no log.
    ''' </summary>
    Public Sub VC_RemovePincodetoptenerrorcell()
        Dim jj As Integer

        On Error GoTo ERR_
        For jj = 2 To 7
            frmmain.msfg1.TextMatrix(8, jj) = ""
        Next
        Exit Sub
ERR_:
        Call msglog(Err.Description & Space(10) & "VC_RemovePincodetoptenerrorcell", False, True)
    End Sub

End Module
