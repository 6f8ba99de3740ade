' Shared helpers for the main and GST forms. One routine shows a full-form wait overlay, with its
' text and layout chosen by the caller's flags. Another writes an encrypted connection string to a
' file. Others read amendment-column settings through a temporary grid, conditionally replace a
' grid cell's value, open a message popup, strip whitespace from markup, and pick a default
' filter. Every routine sends its error text to msglog with a tag appended, and several read
' globals such as frmmain, rowselsub, AssYear and ay_First_part rather than taking parameters.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modFunction3
    Private moduleFlag As Boolean

    ''' <summary>
    ''' Covers the whole active form with an overlay panel, centres its cancel button and places a
    ''' status label above it. When GST_Software is 1 this happens on frmfbt, otherwise on frmmain.
    ''' isgsp_mass only matters on the GST form, where it is stored in the cancel button's Tag. task
    ''' only matters on frmmain, where it picks the label text and whether the extra note is shown.
    ''' </summary>
    Public Sub display_chrome_automation_frame(Optional ByVal isgsp_mass As Boolean = False, Optional ByVal task As String = "")
        On Error GoTo ERR1
        If GST_Software = 1 Then
            ' The GST branch and the error handler both reset gstrannualsave to False; the frmmain
            ' branch does not touch it.
            gstrannualsave = False
            If isgsp_mass = True Then
                frmfbt.cmd_getcancel.Tag = "GSP_MASS"
            Else
                frmfbt.cmd_getcancel.Tag = ""
            End If
            frmfbt.fragetimport.Top = frmfbt.Top
            frmfbt.fragetimport.Left = frmfbt.Left
            frmfbt.fragetimport.Height = frmfbt.Height
            frmfbt.fragetimport.Width = frmfbt.Width
            ' Centring works as half the form height minus half the button height, done in twips
            ' and converted back. For a 600 px form and a 40 px button, the top is 300 - 20 = 280.
            frmfbt.cmd_getcancel.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(frmfbt.Height) / 2) - (VB6.PixelsToTwipsY(frmfbt.cmd_getcancel.Height) / 2))
            frmfbt.cmd_getcancel.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(frmfbt.Width) / 2) - (VB6.PixelsToTwipsX(frmfbt.cmd_getcancel.Width) / 2))
            frmfbt.lbl_gstgetImport.Text = "Data is being imported.  Please wait..."
            ' The label's top is the button's top minus one button height, so it sits directly
            ' above the button; with the numbers above, 280 - 40 = 240.
            frmfbt.lbl_gstgetImport.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(frmfbt.cmd_getcancel.Top)) - (VB6.PixelsToTwipsY(frmfbt.cmd_getcancel.Height)))
            frmfbt.lbl_gstgetImport.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(frmfbt.Width) / 2) - (VB6.PixelsToTwipsX(frmfbt.lbl_gstgetImport.Width) / 2))
            frmfbt.fragetimport.BringToFront()
            frmfbt.fragetimport.Visible = True
        Else
            frmmain.fraonlinefeature.Top = frmmain.Top
            frmmain.fraonlinefeature.Left = frmmain.Left
            frmmain.fraonlinefeature.Height = frmmain.Height
            frmmain.fraonlinefeature.Width = frmmain.Width
            frmmain.cmd_onlinefeaturecancel.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(frmmain.Height) / 2) - (VB6.PixelsToTwipsY(frmmain.cmd_onlinefeaturecancel.Height) / 2))
            frmmain.cmd_onlinefeaturecancel.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(frmmain.Width) / 2) - (VB6.PixelsToTwipsX(frmmain.cmd_onlinefeaturecancel.Width) / 2))
            frmmain.lbl_onlinefeature.Text = "Online feature is going on. Please wait..."
            frmmain.lbl_onlinefeature.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(frmmain.cmd_onlinefeaturecancel.Top)) - (VB6.PixelsToTwipsY(frmmain.cmd_onlinefeaturecancel.Height)))
            frmmain.lbl_onlinefeature.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(frmmain.Width) / 2) - (VB6.PixelsToTwipsX(frmmain.lbl_onlinefeature.Width) / 2))
            ' task is trimmed and upper-cased before comparing, so " xmldownload_import_single "
            ' also matches.
            If UCase(Trim(task)) = "XMLDOWNLOAD_IMPORT_MASS" Or UCase(Trim(task)) = "XMLDOWNLOAD_IMPORT_SINGLE" Then
                frmmain.lbl_onlinefeature.Text = "ITR JSON/XML is being downloaded. Please wait..."
            End If
            If UCase(Trim(task)) = "XMLDOWNLOAD_IMPORT_MASS" Then
                ' For a mass download the controls are restacked: the label moves 50 up, the note
                ' goes two label heights below it, and the cancel button goes two note heights
                ' below the note.
                frmmain.lbl_onlinefeature.Top = frmmain.lbl_onlinefeature.Top - 50
                frmmain.lblNote.Text = "The process might take some time. You may open another copy of CA-ERP and proceed with your work. On completion of this process, a message along with Excel Report will be shown." + vbCrLf + vbCrLf + "To open another CA-ERP copy, double-click on ""Welrezo CA-ERP"" shortcut on the desktop."
                frmmain.lblNote.Top = frmmain.lbl_onlinefeature.Top + (2 * frmmain.lbl_onlinefeature.Height)
                frmmain.lblNote.Left = (frmmain.Width / 2) - (frmmain.lblNote.Width / 2)
                frmmain.lblNote.Visible = True
                frmmain.cmd_onlinefeaturecancel.Top = frmmain.lblNote.Top + (2 * frmmain.lblNote.Height)
            Else
                ' The same lblNote control is reused across calls, so any other task clears and
                ' hides it; otherwise an earlier mass-download note would still be showing.
                frmmain.lblNote.Text = ""
                frmmain.lblNote.Visible = False
            End If
            frmmain.fraonlinefeature.BringToFront()
            frmmain.fraonlinefeature.Visible = True
        End If
        Exit Sub
ERR1:
        gstrannualsave = False
        Dim strError As String = Err.Description & Space(TokenStatistics) & "display_chrome_automation_frame"
        msglog(strError, False, True)
    End Sub

    ''' <summary>
    ''' A blank or whitespace-only string does nothing, so any existing file is kept. Otherwise the
    ''' encrypted string is written as one line to Detstr.txt, or to DetStaticstr.txt when isStatic
    ''' is set. Output mode replaces whatever the file held before.
    ''' </summary>
    Public Sub save_connectionstr_sql(ByVal sqlconnectionstring As String, Optional ByVal isStatic As Boolean = False)
        On Error GoTo ERR1
        Dim savestr As String, hh As Integer, hh1 As Integer, ll1 As Integer
        If Trim(sqlconnectionstring) <> "" Then
            If isStatic = False Then
                savestr = Miscdb_Folder_Path & "\" & "Detstr.txt"
            Else
                savestr = Miscdb_Folder_Path & "\" & "DetStaticstr.txt"
            End If
            hh = FreeFile()
            FileOpen(hh, savestr, OpenMode.Output, OpenAccess.Write)
            ' hh1 holds the file number only while the file is open, so the error handler closes
            ' it only in that window. It is reset to 0 right after FileClose.
            hh1 = hh
            PrintLine(hh, Encrypt(sqlconnectionstring, 0))
            FileClose(hh)
            hh1 = 0
        End If
        Exit Sub
ERR1:
        Dim strError As String = Err.Description & Space(TokenStatistics) & "save_connectionstr_sql"
        msglog(strError, False, True)
        If hh1 <> 0 Then FileClose(hh1)
    End Sub

    ''' <summary>
    ''' Loads amendcols.txt into a temporary grid and takes the first row that matches: column 3 is
    ''' AMENDCOL, the start year of AssYear falls within columns 0–1, column 2 equals subwindowname
    ''' exactly, and, if a category is given, column 4 is blank or equal to it. The result is the
    ''' number in column 5. If column 5 is blank, the result stays -1 and column 4 is returned
    ''' through amendcategorystr. No match, or any error, also gives -1.
    ''' </summary>
    Public Function getamendmentcolnum(ByVal subwindowname As String, Optional ByVal categorytomatch As String = "", Optional ByRef amendcategorystr As String = "") As Integer
        On Error GoTo ERR_
        Dim badj_yr As Short, badjcolnum As Integer, ll As Integer, tmp_grd As AxwingridCAERPV1.Axwingrid, tmparr(25) As String
        Dim currentgridindex As Integer
        ' The new grid is loaded one index past the current upper bound so it cannot collide with
        ' grids already loaded in the MsfgInter array.
        currentgridindex = frmmain.MsfgInter.UBound() + 1
        frmmain.MsfgInter.Load(currentgridindex)
        frmmain.MsfgInter(currentgridindex).Name = getArrayGridname(frmmain.MsfgInter(currentgridindex).Name, currentgridindex)
        tmp_grd = frmmain.MsfgInter(currentgridindex)
        getamendmentcolnum = -1
        badjcolnum = -1
        FileReadWrite(curdir1 & "\Miscdb\amendcols.txt", True, 25, "", "RA", tmparr, "", tmp_grd, "", "", False, False, "getamendmentcolnum", False, Nothing)
        ' Takes the text before the first dash, so "2020-21" gives 2020. A row with 2019 in column
        ' 0 and 2022 in column 1 then qualifies.
        badj_yr = Mid(AssYear, 1, InStr(1, AssYear, "-") - 1)
        For ll = 0 To tmp_grd.Rows - 1
            If UCase(Trim(tmp_grd.get_TextMatrix(ll, 3))) = "AMENDCOL" Then
                If Val(tmp_grd.get_TextMatrix(ll, 0)) <= badj_yr And Val(tmp_grd.get_TextMatrix(ll, 1)) >= badj_yr Then
                    If tmp_grd.get_TextMatrix(ll, 2) = subwindowname Then
                        If categorytomatch <> "" Then
                            ' A blank column 4 acts as a wildcard and matches any requested
                            ' category.
                            If tmp_grd.get_TextMatrix(ll, 4) = "" Or tmp_grd.get_TextMatrix(ll, 4) = categorytomatch Then
                                badjcolnum = ll
                                Exit For
                            End If
                        Else
                            badjcolnum = ll
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        If badjcolnum <> -1 Then
            If Trim(tmp_grd.get_TextMatrix(badjcolnum, 5)) <> "" Then
                getamendmentcolnum = Val(tmp_grd.get_TextMatrix(badjcolnum, 5))
            Else
                amendcategorystr = Trim(tmp_grd.get_TextMatrix(badjcolnum, 4))
            End If
        End If
        Array.Clear(tmparr, 0, tmparr.Length())

        ' The temporary grid is unloaded on both the success and error paths, so repeated calls do
        ' not keep growing the control array.
        frmmain.MsfgInter.Unload(GetGridIndex(tmp_grd, "", ""))
        tmp_grd = Nothing
        Exit Function
ERR_:
        frmmain.MsfgInter.Unload(currentgridindex)
        Dim strerror As String = Err.Description & Space(TokenStatistics) & "getamendmentcolnum"
        msglog(strerror, False, True)
        Exit Function
    End Function

    ''' <summary>
    ''' Does nothing, and returns False, when ay_First_part is below 2019 or newvalue is blank.
    ''' Otherwise it returns True, but only replaces the cell when colnum is outside 8–34, oldvalue
    ''' is non-blank, and the cell's current value matches oldvalue ignoring case. After a
    ''' replacement it calls check_and_make_input for the cell.
    ''' </summary>
    Public Function replace_newvalue_ver_mc_yrch(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal oldvalue As String, ByVal newvalue As String, ByVal colnum As String, ByVal sRow As Integer, ByVal argument_col_str As String) As Boolean

        On Error GoTo ERR_
        Dim oldselectedvalue As String, getval As String, spcval As Integer
        Dim csel_text_value As String
        If ay_First_part < 2019 Then
            Exit Function
        End If
        If Trim(newvalue) <> "" Then
            replace_newvalue_ver_mc_yrch = True
            ' A non-numeric colnum makes CDbl raise, which sends control to the error handler.
            If CDbl(colnum) < 8 Or CDbl(colnum) > 34 Then
                If Trim(oldvalue) <> "" Then
                    oldselectedvalue = Trim(msfg1.get_TextMatrix(sRow, colnum))
                    If Trim(argument_col_str) <> "" Then
                        getval = getArgColVal("LISTMATCH", argument_col_str)
                        ' With LISTMATCH=YES, only the code before the first colon (or, failing
                        ' that, before the first double space) is compared, so "A1: Salary" is
                        ' compared as "A1". An empty code becomes ":".
                        If UCase(Trim(getval)) = "YES" Then
                            If InStr(1, oldselectedvalue, ":") > 0 Then
                                oldselectedvalue = Trim(Mid(oldselectedvalue, 1, InStr(1, oldselectedvalue, ":") - 1))
                            Else
                                If InStr(1, oldselectedvalue, Space(2)) > 0 Then
                                    oldselectedvalue = Trim(Mid(oldselectedvalue, 1, InStr(1, oldselectedvalue, Space(2)) - 1))
                                End If
                            End If
                            If oldselectedvalue = "" Then
                                oldselectedvalue = ":"
                            End If
                        End If
                        getval = getArgColVal("RETAIN_USER_TEXT", argument_col_str)
                        ' With RETAIN_USER_TEXT=YES, the user's text after the separator is
                        ' appended to the new value, keeping the original spacing. For the cell
                        ' "A1:  extra", spcval = 7 - 5 = 2, so a new value of "B2" becomes "B2
                        ' extra". After a double-space separator the gap is always 2.
                        If UCase(Trim(getval)) = "YES" Then
                            csel_text_value = msfg1.get_TextMatrix(sRow, colnum)
                            If InStr(1, csel_text_value, ":") > 0 Then
                                spcval = Len(Mid(csel_text_value, InStr(1, csel_text_value, ":") + 1)) - Len(LTrim(Mid(csel_text_value, InStr(1, csel_text_value, ":") + 1)))
                                csel_text_value = Trim(Mid(csel_text_value, InStr(1, csel_text_value, ":") + 1))
                            Else
                                If InStr(1, csel_text_value, Space(2)) > 0 Then
                                    spcval = 2
                                    csel_text_value = Trim(Mid(csel_text_value, InStr(1, csel_text_value, Space(2)) + 2))
                                End If
                            End If
                            If Trim(csel_text_value) <> "" Then
                                newvalue = Trim(newvalue) & Space(spcval) & Trim(csel_text_value)
                            End If
                        End If
                    End If
                    ' The comparison uses the stripped code when LISTMATCH applied; otherwise it
                    ' uses the whole trimmed cell text.
                    If UCase(Trim(oldselectedvalue)) = UCase(Trim(oldvalue)) Then
                        msfg1.set_TextMatrix(sRow, colnum, Trim(newvalue))
                        check_and_make_input(msfg1, argument_col_str, sRow, Val(colnum))
                    End If
                End If
            End If

        End If
        Exit Function
ERR_:
        Dim strerror As String = Err.Description & Space(TokenStatistics) & "replace_newvalue_ver_mc_yrch"
        msglog(strerror, False, True)
        Exit Function
    End Function
    ''' <summary>
    ''' Reads MsgID from the argument string; Val gives 0 if it is missing or not numeric. By
    ''' default this starts the external popup program with backtick-delimited arguments. For id 12,
    ''' find "X" and replace "Y" the argument is `ST``I`12`I``R`X`R``L`Y`L`, and the R/L parts are
    ''' omitted when FindString is blank. When winmanmessage is True, the id is passed to the
    ''' in-process message routine instead.
    ''' </summary>
    Public Function ShowPopUpMsg(ByVal MsgIdArgStr As String, Optional ByRef winmanmessage As Boolean = False, Optional ByRef FindString As String = "", Optional ByRef ReplaceString As String = "") As Object
        Dim MyBillNoteID As Integer
        Dim Str As String

        On Error GoTo ERR1

        MyBillNoteID = Val(getArgColVal("MsgID", MsgIdArgStr))
        If winmanmessage = False Then
            If Trim(FindString) = "" Then
                CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`" & MyBillNoteID & "`I`", False, AppWinStyle.NormalFocus, -1, "")
            Else

                CheckAndShell(curdir1 & "\SupportPrg\Welrezo_PopUpMsg\Welrezo_PopUpMsg.exe", "`ST``I`" & MyBillNoteID & "`I``R`" & FindString & "`R``L`" & ReplaceString & "`L`", False, AppWinStyle.NormalFocus, -1, "")
            End If
        Else
            MsgWelrezo(CStr(MyBillNoteID), "", "", "")
        End If
        Exit Function
ERR1:
        Dim strerror As String
        strerror = Err.Description & Space(TokenStatistics) & "FrmEret_ShowPopupMsg"
        msglog(strerror, False, True)
        Exit Function
    End Function
    ''' <summary>
    ''' The function result is set to the untouched input first, so if an error occurs the caller
    ''' gets the original string back.
    ''' </summary>
    Public Function removespacecharfromhtml(ByVal html_val As String) As String
        On Error GoTo ERR_
        removespacecharfromhtml = html_val
        ' Removes spaces, CR, LF and tabs. "<td> 5" & vbCrLf & "</td>" becomes "<td>5</td>". The
        ' later vbCrLf and vbNewLine replacements find nothing, because CR and LF are already gone
        ' by then.
        html_val = Replace(html_val, " ", "")
        html_val = Replace(html_val, ChrW(13), "")
        html_val = Replace(html_val, ChrW(10), "")
        html_val = Replace(html_val, vbCrLf, "")
        html_val = Replace(html_val, vbNewLine, "")
        html_val = Replace(html_val, vbTab, "")
        Return html_val
ERR_:
        Dim strerror As String = Err.Description & Space(TokenStatistics) & "removespacecharfrmhtml"
        msglog(strerror, False, True)
        Exit Function
    End Function
    ''' <summary>
    ''' Uses the PARENTGRPID in column 27 of the currently selected row (rowselsub) to find its
    ''' group row. If that row's column 35 does not contain JSONIMPDT, case-insensitively, the
    ''' result is column 2 of the first filter row whose column 4 has Default=YES. In every other
    ''' case the result is "".
    ''' </summary>
    Public Function default_filter_option(ByRef MSFGFilter As AxwingridCAERPV1.Axwingrid, ByRef msfg1 As AxwingridCAERPV1.Axwingrid) As String
        On Error GoTo ERR_
        Dim ll As Integer, deffoundstr As String
        default_filter_option = ""
        Dim acrstring As String
        acrstring = getSpaceColSpecialStringValues(msfg1.get_TextMatrix(rowselsub, 27), "PARENTGRPID", 0)
        Dim grpselrow As Integer = GETRowNum_Group(acrstring, Nothing, "", Nothing)
        If InStr(1, msfg1.get_TextMatrix(grpselrow, 35), "JSONIMPDT", vbTextCompare) = 0 Then
            ' Starts at row 1, so row 0 of the filter grid is never checked.
            For ll = 1 To MSFGFilter.Rows - 1
                If MSFGFilter.get_TextMatrix(ll, 4) <> "" Then
                    deffoundstr = getArgColVal("Default", (MSFGFilter.get_TextMatrix(ll, 4)))
                    If UCase(Trim(deffoundstr)) = "YES" Then
                        default_filter_option = MSFGFilter.get_TextMatrix(ll, 2)
                        Exit For
                    End If
                End If
            Next
        End If
        Exit Function
ERR_:
        Dim strerror As String = Err.Description & Space(TokenStatistics) & "default_filter_option"
        msglog(strerror, False, True)
        Exit Function
    End Function
End Module
