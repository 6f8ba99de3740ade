' Loads the records of a prior-year client file into the main grids during a year change.
' getfromfile_initializeGrid runs first. It empties the grids, counters, combo boxes and read
' cursors. getfromfile_entries then appends each record read from the file to a grid as one
' 35-column row. getfromfile_aychangeTrue handles a record whose formulaflow passes validate_yrch:
' it checks for an already saved PAN or GSTIN, loads the values, and reports corrupted data or a
' year issue. When importall is 2 or 3, messages go to the PyMassImprtGrd grid rather than to
' message boxes. All three routines share one error path: it resets the module flags, closes the
' file when Fileopened is 1, and calls getfromfileErrhndlr.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Math
Imports System.IO
Imports Microsoft.Win32
Partial Module modFunction3

    ''' <summary>
    ''' Runs a fixed sequence: duplicate check, loading, year check, then reset. flgcont, sMsg, valu
    ''' and File_Path are returned ByRef so the caller can see whether importing continued and why.
    ''' </summary>
    Public Sub getfromfile_aychangeTrue(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByRef versionminor As Boolean, ByRef fversion As String, ByRef sMsg As String, ByRef File_Path As String, ByRef valu As String, ByRef client1 As filemodule.client_info, ByRef flgcont As Boolean, ByRef Fileopened As Byte, ByRef filenum As Integer, ByVal filename As String, ByRef ErrorInPartOfProc_getfromfile As Byte, ByRef aychange As Boolean, ByRef getfromfile As Boolean, ByRef bAsseseeInfoFilled As Boolean, ByRef tflag As Boolean, ByRef MsgString As String)
        On Error GoTo getfromfile_Error
        Dim frm_corrupted_FY As String
        Dim pyImpName_prev As String = ""
        Dim issue As String
        Dim passstring, passstring2, retstr As String
        ' YearChangePro stays 1 while this routine runs. The normal end, the early exit inside the
        ' year check and the error handler all set it back to 0.
        filemodule.YearChangePro = 1
        ' A nonzero filenum counts as True here, so any file number still open is closed.
        ' Fileopened then goes to 0, which stops the error handler from closing the file a second
        ' time.
        If filenum Then FileClose(filenum)
        Fileopened = 0
        flgcont = True
        ' The current Row of the mass-import grid is the record being imported. Column 1 takes the
        ' message, and writing "1" to column 2 marks that row as failed.
        Dim grd_editrecords As AxwingridCAERPV1.Axwingrid = CType(frmmain.Controls("PyMassImprtGrd"), AxwingridCAERPV1.Axwingrid)
        ' A record whose formulaflow fails validate_yrch skips all processing and goes straight to
        ' the flag reset at the end.
        If validate_yrch(Trim(client1.formulaflow)) Then
            ' The identifier to check comes from in_put when GST_Software is 0, and from value
            ' otherwise.
            If GST_Software = 0 Then
                valu = client1.in_put
            Else
                valu = client1.value
            End If
            If Trim(valu) <> "" Then
                ' panexist is true when the identifier already belongs to a saved file, and it
                ' fills File_Path ByRef. An empty File_Path selects the wording without a file
                ' name.
                If flgcont And frmmain.panexist(valu, client1.messages, True, File_Path, "") Then
                    ' In mass import nobody is asked. The message goes into the grid and flgcont
                    ' becomes False, so this record is not loaded.
                    If importall = 2 Or importall = 3 Then
                        If Trim(File_Path) = "" Then
                            If GST_Software = 0 Then
                                ' The year text joins ay_First_part with the two characters of
                                ' AssYear that start at position 8.
                                grd_editrecords.set_TextMatrix(grd_editrecords.Row, 1, "A file with same PAN has been already saved in the A.Y." & CStr(ay_First_part) & "-" & Mid(LTrim(AssYear), 8, 2) & ". Please check whether you are creating a duplicate file!!!") 'modify description in grid is file is duplicate
                            Else
                                grd_editrecords.set_TextMatrix(grd_editrecords.Row, 1, "A file with same GSTIN has been already saved in the FY" & CStr(ay_First_part) & "-" & Mid(LTrim(AssYear), 8, 2) & ". Please check!") 'modify description in grid is file is duplicate 
                            End If
                        Else
                            ' The FileSystemObject only splits File_Path into the file name and
                            ' the parent folder for the message.
                            Dim fso As New Scripting.FileSystemObject
                            If GST_Software = 0 Then
                                grd_editrecords.set_TextMatrix(grd_editrecords.Row, 1, " A file with same PAN has been already saved. Please check whether you are creating a duplicate file!  File name - " & fso.GetFileName(File_Path) & ".  Path of the file - " & fso.GetParentFolderName(File_Path)) 'modify description in grid is file is duplicate
                            Else
                                grd_editrecords.set_TextMatrix(grd_editrecords.Row, 1, " A file with same GSTIN has been already saved. Please check whether you are creating a duplicate file!  File name - " & fso.GetFileName(File_Path) & ".  Path of the file - " & fso.GetParentFolderName(File_Path)) 'modify description in grid is file is duplicate 
                            End If
                        End If
                        grd_editrecords.set_TextMatrix(grd_editrecords.Row, 2, "1")
                        flgcont = False
                    Else
                        ' Interactive mode builds sMsg and asks the user. A No answer sets flgcont
                        ' to False; a Yes answer keeps importing despite the duplicate.
                        If Trim(File_Path) = "" Then
                            'modify description in grid is file is duplicate
                            If GST_Software = 0 Then
                                sMsg = "A file with same PAN has been already saved. Please check whether you are creating duplicate file!!!" + vbCrLf + "Do you want to continue importing?"
                            Else
                                sMsg = "A file with same GSTIN has been already saved. Please check whether you are creating duplicate file!!!" + vbCrLf + "Do you want to continue importing?"
                            End If
                        Else
                            Dim fso As New Scripting.FileSystemObject
                            If GST_Software = 0 Then
                                sMsg = "The following file with same PAN has been already saved. Please check whether you are creating a duplicate file!" + vbCrLf + vbCrLf + "File name         - " + fso.GetFileName(File_Path) + vbCrLf + "Path of the file - " + fso.GetParentFolderName(File_Path) + vbCrLf + "Do you want to continue importing?"
                            Else
                                sMsg = "The following file with same GSTIN has been already saved. Please check whether you are creating a duplicate file!" + vbCrLf + vbCrLf + "File name         - " + fso.GetFileName(File_Path) + vbCrLf + "Path of the file - " + fso.GetParentFolderName(File_Path) + vbCrLf + "Do you want to continue importing?"
                            End If
                        End If 'modify description in grid is file is duplicate 
                        If MsgBoxvb6(sMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Welrezo") = MsgBoxResult.No Then
                            flgcont = False
                        End If
                    End If
                End If
            End If
            ' flgcont may already be False from the duplicate check. In that case nothing is
            ' loaded and only the reset at the end runs.
            If flgcont = True Then
                ' PYfileVersion holds the file version while loading runs. It is cleared after
                ' loading, on the early exit and in the error handler.
                PYfileVersion = fversion
                Dim showyesno As Boolean
                ' store_values_in_grid returns False on failure, and showyesno tells the two kinds
                ' apart. False gives the plain corrupted-file message. True gives the
                ' corrupted-data message plus a msglog entry.
                If Not store_values_in_grid(filename, showyesno) Then
                    If importall = 2 Or importall = 3 Then
                        If Not showyesno Then
                            grd_editrecords.set_TextMatrix(grd_editrecords.Row, 1, "File has been corrupted!") 'corrupted data while getting data from the file
                            grd_editrecords.set_TextMatrix(grd_editrecords.Row, 2, "1")
                        Else
                            ' When the config value AVOID_SUBTABLE_ERROR_FOR_PYIMPORT, trimmed and
                            ' uppercased, equals YES, the grid shows the short corrupted-file text
                            ' instead of the customer-care text.
                            If UCase(Trim(GetWebConfigValue("AVOID_SUBTABLE_ERROR_FOR_PYIMPORT"))) <> "YES" Then
                                grd_editrecords.set_TextMatrix(grd_editrecords.Row, 1, "Corrupted data has been detected in this file. An automated query will be sent to Customer care and you will receive a call providing guidance on resolving the issue.")
                            Else
                                grd_editrecords.set_TextMatrix(grd_editrecords.Row, 1, "File has been corrupted!")
                            End If
                            grd_editrecords.set_TextMatrix(grd_editrecords.Row, 2, "1")
                            msglog("Corrupted data has been detected in PY IMP" & Space(TokenStatistics) & "- filename: " & filename, False, True)
                        End If
                    Else
                        If Not showyesno Then
                            MsgWelrezo("18", "", "", "") 'corrupted data while getting data from the file
                        Else
                            MsgWelrezo("3149", "", "", "")
                            msglog("Corrupted data has been detected in PY IMP" & Space(TokenStatistics) & "- filename: " & filename, False, True)
                        End If
                    End If
                Else
                    ' A non-empty fversion below 3.0.4 first gets
                    ' chk_form1_ver_and_add_requirements on msfgfocus, before getfromoldfileyrch
                    ' copies the old file's data.
                    If fversion < "3.0.4" And fversion <> "" Then
                        chk_form1_ver_and_add_requirements(frmmain.msfgfocus, client1.messages)
                    End If
                    getfromoldfileyrch(msfg1, filename, fversion)
                    rowsel = 20
                    ' The year check runs only when the first four characters of txtname(2) are
                    ' numerically 2019 or more and GST_Software is 0.
                    If Val(Mid(frmmain.txtname(2).Text, 1, 4)) >= 2019 And GST_Software = 0 Then
                        frow = 20
                        ' An empty result from get_result_from_formula means nothing needs
                        ' reporting. A non-empty result selects which message is shown.
                        retstr = get_result_from_formula(frmmain.msfg1, "S#$X={[GETVALF(@0.02.00.00.00.00IN29)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]=2019)?[IF([MID($X,[ADD([INSTRREV(-1,$X,/)],1)],F)]<908)?:[IF([MID($X,[ADD([INSTRREV(-1,$X,/)],1)],F)]>956)?:[IF([GETVALF(@9.60.00.00.00.00IN6)]>0)?1929,1930:]]]:]")
                        If Trim(retstr) <> "" Then
                            If importall = 2 Or importall = 3 Then
                                issue = "YES"
                                ' With a result like "A,B", mass import uses the part after the
                                ' first comma (B), and interactive mode uses the part before it
                                ' (A). A result with no comma is used whole.
                                If InStr(1, retstr, ",") > 0 Then
                                    frm_corrupted_FY = Mid(retstr, InStr(1, retstr, ",") + 1)
                                Else
                                    frm_corrupted_FY = retstr
                                End If
                                ' When the selected part does not start with a number, Val gives 0
                                ' and no message is shown.
                                If Val(frm_corrupted_FY) <> 0 Then
                                    passstring = "NewAY|OldAY"
                                    ' Builds the values for the NewAY and OldAY placeholders. For
                                    ' example, a txtname(2) text of 2019-2020 gives
                                    ' "2019-20|2018-19", because Mid from position 8 yields "20".
                                    passstring2 = CStr(Val(Mid(frmmain.txtname(2).Text, 1, 4))) & "-" & CStr(Val(Mid(frmmain.txtname(2).Text, 8))) & "|" & CStr(Val(Mid(frmmain.txtname(2).Text, 1, 4) - 1)) & "-" & CStr(Val(Mid(frmmain.txtname(2).Text, 8) - 1))
                                    MsgWelrezo(frm_corrupted_FY, passstring, passstring2, issue)
                                    ' If issue no longer reads YES after MsgWelrezo, its trimmed
                                    ' text becomes the grid message. Otherwise pyImpName_prev
                                    ' stays empty and column 1 is blanked.
                                    If UCase(Trim(issue)) <> "YES" Then
                                        pyImpName_prev = Trim(issue)
                                    End If
                                    grd_editrecords.set_TextMatrix(grd_editrecords.Row, 1, pyImpName_prev)
                                    grd_editrecords.set_TextMatrix(grd_editrecords.Row, 2, "1")
                                End If
                            Else
                                If InStr(1, retstr, ",") > 0 Then
                                    frm_corrupted_FY = Mid(retstr, 1, InStr(1, retstr, ",") - 1)
                                Else
                                    frm_corrupted_FY = retstr
                                End If
                                If Val(frm_corrupted_FY) <> 0 Then
                                    passstring = "NewAY|OldAY"
                                    passstring2 = CStr(Val(Mid(frmmain.txtname(2).Text, 1, 4))) & "-" & CStr(Val(Mid(frmmain.txtname(2).Text, 8))) & "|" & CStr(Val(Mid(frmmain.txtname(2).Text, 1, 4) - 1)) & "-" & CStr(Val(Mid(frmmain.txtname(2).Text, 8) - 1))
                                    ' In interactive mode the loaded data is put back into an
                                    ' editable, unnamed state, and the module flags are cleared
                                    ' here. Exit Sub then skips BatchEXEHistorySaveToGrid at the
                                    ' end.
                                    MsgWelrezo(frm_corrupted_FY, passstring, passstring2, "")
                                    setflags_forfile_edit(True)
                                    forstatuschange("Individual", False, True, "")
                                    formtogrid(frmmain, frmmain.msfg1, -1, -1)
                                    curfile = ""
                                    ReadOnlyFile = ""
                                    filepassword = ""
                                    YearChangePro = 0
                                    UndoEventAvoidMassProcess = 0
                                    PYfileVersion = ""
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                    ' After a load that did not exit early, curfile and ReadOnlyFile are cleared,
                    ' so the loaded data is not tied to any file name.
                    curfile = ""
                    ReadOnlyFile = ""
                End If
                PYfileVersion = ""
            End If
        End If

        YearChangePro = 0
        ' Runs on every normal exit, including a record that was skipped or refused, but not on
        ' the early exit or on an error.
        BatchEXEHistorySaveToGrid("SARAL", 0, "", "")
        UndoEventAvoidMassProcess = 0
        Exit Sub
' The error path resets more than the normal exit does; VCChangePro and swLoading are also
' cleared. getfromfileErrhndlr receives the ByRef status flags so the caller sees the failure.
getfromfile_Error:
        VCChangePro = 0
        YearChangePro = 0
        UndoEventAvoidMassProcess = 0
        swLoading = 0
        PYfileVersion = ""
        If Fileopened = 1 Then
            If filenum Then FileClose(filenum)
        End If
        getfromfileErrhndlr(Err.Description, CStr(Err.Number), filename, ErrorInPartOfProc_getfromfile, aychange, getfromfile, bAsseseeInfoFilled, tflag, MsgString, False)
    End Sub

    ''' <summary>
    ''' Returns True once every grid and control is reset. On an error the handler runs and the
    ''' function ends without Return, so the result is False.
    ''' </summary>
    Public Function getfromfile_initializeGrid(ByRef got_EOF As Boolean, ByRef Rownum As Integer, ByRef gridrow As Integer, ByRef readflag As Boolean, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef i As Integer, ByRef fversion As String, ByRef versionminor As Boolean, ByRef Fileopened As Byte, ByRef filenum As Integer, ByVal filename As String, ByRef ErrorInPartOfProc_getfromfile As Byte, ByRef aychange As Boolean, ByRef getfromfile As Boolean, ByRef bAsseseeInfoFilled As Boolean, ByRef tflag As Boolean, ByRef MsgString As String) As Boolean
        On Error GoTo getfromfile_Error
        ' These ByRef cursors and flags put the caller's read loop back at the start of the file.
        got_EOF = False
        Rownum = 0
        gridrow = 0
        readflag = True
        frmArrayIndex = 0
        rowsel = 20
        colsel = 0
        totalrowsinmaingrid = 0
        ' msfg1 is left with zero rows, so the first getfromfile_entries call writes row 0.
        msfg1.Clear()
        msfg1.Rows = 0
        msfg1.Refresh()


        MDIItax.MSFGYRCH.Clear()
        ' MSFGYRCH gets 35 columns and 2 rows. That is the same shape as msfgfocus below and the
        ' same column count getfromfile_entries fills (0 to 34).
        MDIItax.MSFGYRCH.Cols = 35
        MDIItax.MSFGYRCH.Rows = 2
        MDIItax.MSFGYRCH.Refresh()
        ClearITRGrid(MDIItax.MSFGFRM1B4YRCH(1))
        ClearITRGrid(MDIItax.MSFGFRM1B4YRCH(2))
        ClearITRGrid(MDIItax.MSFGFRM1(1))
        ClearITRGrid(MDIItax.MSFGFRM1(2))


        If GST_Software = 0 Then
            frmmain.Label1(32).Visible = False
            frmmain.Label1(32).Text = ""
            frmmain.Label1(33).Visible = False
        End If
        ' i is a ByRef parameter, so after the loop the caller sees it at MSFGSWB4YRCH.UBound + 1.
        For i = 1 To MDIItax.MSFGSWB4YRCH.UBound
            Call Cleargrid_OthersYrch(MDIItax.MSFGSWB4YRCH(i))
        Next
        MDIItax.GrdTrBalMain(0).Clear()
        MDIItax.GrdTrBalMain(1).Clear()
        ' The column count of GrdTrBalMain(0) depends on the file version. It is 23 when fversion
        ' is at most 3.3.2 and versionminor is set, and 34 otherwise.
        If fversion <= "3.3.2" And versionminor Then 'LTCGHYBRID
            MDIItax.GrdTrBalMain(0).Cols = 23
        Else
            MDIItax.GrdTrBalMain(0).Cols = 34
        End If
        MDIItax.GrdTrBalMain(0).Rows = 0
        MDIItax.GrdTrBalMain(0).Refresh()
        MDIItax.GrdTrBalMain(1).Clear()
        MDIItax.GrdTrBalMain(1).Cols = 13
        MDIItax.GrdTrBalMain(1).Rows = 0
        MDIItax.GrdTrBalMain(1).Refresh()
        Call cleargrid(MDIItax.MSFG_TMP_Forms)
        MDIItax.MSFG_TMP_Forms.Tag = ""
        frmmain.msfgfocus.Clear()
        frmmain.msfgfocus.Cols = 35
        frmmain.msfgfocus.Rows = 2
        frmmain.msfgfocus.Refresh()
        'to count the number of headers
        headsselected = 0
        ' The header counters restart at zero so the counts for this file do not include earlier
        ' ones.
        cntSalary = 0
        cntHouse = 0
        cntBusiness = 0
        cntCapitalgain = 0
        cntSalarycombo = 0
        cntSelfOccupiedcombo = 0
        cntLetoutcombo = 0
        cntBusinesscombo = 0
        cntProfessioncombo = 0
        cntLongtermcombo = 0
        cntShorttermcombo = 0
        ' The combo boxes stay disabled and the revised and beta frames stay hidden.
        ' locking_file(False) then unlocks the main form.
        frmmain.cmbArray(0).Enabled = False
        frmmain.cmbArray(6).Enabled = False
        frmmain.cmbArray(1).Enabled = False
        frmmain.cmbArray(2).Enabled = False
        frmmain.cmbArray(3).Enabled = False
        frmmain.cmbArray(4).Enabled = False
        frmmain.cmbArray(5).Enabled = False
        frmmain.frarevised.Visible = False
        frmmain.frabetaedit.Visible = False
        'make the main form enable
        Call frmmain.locking_file(False)
        Return True
' Same error path as the other routines. After getfromfileErrhndlr returns, the function yields
' False.
getfromfile_Error:
        VCChangePro = 0
        YearChangePro = 0
        UndoEventAvoidMassProcess = 0
        swLoading = 0
        PYfileVersion = ""
        If Fileopened = 1 Then
            If filenum Then FileClose(filenum)
        End If
        getfromfileErrhndlr(Err.Description, CStr(Err.Number), filename, ErrorInPartOfProc_getfromfile, aychange, getfromfile, bAsseseeInfoFilled, tflag, MsgString, False)
    End Function


    ''' <summary>
    ''' Returns True after adding one row. Each client1 field goes to a fixed column, so every
    ''' reader of this grid depends on that column order.
    ''' </summary>
    Public Function getfromfile_entries(ByRef grid As AxwingridCAERPV1.Axwingrid, ByRef client1 As filemodule.client_info, ByRef Fileopened As Byte, ByRef filenum As Integer, ByVal filename As String, ByRef ErrorInPartOfProc_getfromfile As Byte, ByRef aychange As Boolean, ByRef getfromfile As Boolean, ByRef bAsseseeInfoFilled As Boolean, ByRef tflag As Boolean, ByRef MsgString As String) As Boolean
        On Error GoTo getfromfile_Error
        Dim row As Integer
        With grid
            ' The row count grows by one and the new last row is written. On a grid just emptied
            ' by getfromfile_initializeGrid, the first record lands in row 0.
            .Rows = .Rows + 1
            row = .Rows - 1
            .set_TextMatrix(row, 0, client1.foldsign)
            .set_TextMatrix(row, 1, client1.fieldname)
            .set_TextMatrix(row, 2, client1.col2)
            .set_TextMatrix(row, 3, client1.col3)
            .set_TextMatrix(row, 4, client1.col4)
            .set_TextMatrix(row, 5, client1.col5)
            .set_TextMatrix(row, 6, client1.subwindowvalue1)
            .set_TextMatrix(row, 7, client1.subwindowvalue2)
            .set_TextMatrix(row, 8, client1.in_dex)
            .set_TextMatrix(row, 9, client1.display)
            .set_TextMatrix(row, 10, client1.fieldtype)
            .set_TextMatrix(row, 11, client1.in_put)
            .set_TextMatrix(row, 12, client1.output)
            .set_TextMatrix(row, 13, client1.formula)
            .set_TextMatrix(row, 14, client1.category)
            .set_TextMatrix(row, 15, client1.inputvalidation)
            .set_TextMatrix(row, 16, client1.subwindowformulaflow)
            .set_TextMatrix(row, 17, client1.subwindow)
            ' Column 18 is always written empty; no client1 field maps to it.
            .set_TextMatrix(row, 18, "")
            .set_TextMatrix(row, 19, client1.condition)
            .set_TextMatrix(row, 20, client1.value)
            .set_TextMatrix(row, 21, client1.formulaflow)
            .set_TextMatrix(row, 22, client1.rowhide)
            .set_TextMatrix(row, 23, client1.showoutput)
            .set_TextMatrix(row, 24, client1.messages)
            .set_TextMatrix(row, 25, client1.reportcolumnorder)
            .set_TextMatrix(row, 26, client1.underline)
            .set_TextMatrix(row, 27, client1.spaces)
            .set_TextMatrix(row, 28, client1.changedtext)
            .set_TextMatrix(row, 29, client1.subinmain)
            .set_TextMatrix(row, 30, client1.reportrowhide)
            .set_TextMatrix(row, 31, client1.subtomain)
            .set_TextMatrix(row, 32, client1.morecolumns)
            .set_TextMatrix(row, 33, client1.mergeflag)
            .set_TextMatrix(row, 34, client1.priority)
            row = 0
        End With

        Return True
' On a failed write the flags are reset, the file is closed if it was opened, and the function
' yields False.
getfromfile_Error:
        VCChangePro = 0
        YearChangePro = 0
        UndoEventAvoidMassProcess = 0
        swLoading = 0
        PYfileVersion = ""
        If Fileopened = 1 Then
            If filenum Then FileClose(filenum)
        End If
        getfromfileErrhndlr(Err.Description, CStr(Err.Number), filename, ErrorInPartOfProc_getfromfile, aychange, getfromfile, bAsseseeInfoFilled, tflag, MsgString, False)
    End Function

End Module
