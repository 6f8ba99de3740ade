' Holds GST helpers that work on the main form's grid frmmain.msfg1. They check the assessee
' fields and pick a starting month before opening a GST sub-window. They keep a per-field change
' history as delimited text in row 7, column 20 of that grid, and paste into a range of grid rows
' one cell at a time. They also pull keyed values out of "$%key$%…$%key$%" strings and start the
' price calculator for the login check. Module globals such as rowsel, colsel, placetxtflag and
' Mult_cell_Auto_proc are shared with the grid's editing routines, and each routine logs its
' errors through msglog under its own name.
Option Strict Off
Option Explicit On

Imports Scripting
Imports VB = Microsoft.VisualBasic
Imports MsXML2
Imports ADODB
Imports System.Data.OleDb
Imports VB6 = Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility

Partial Module modFunction4
    
    ''' <summary>
    ''' Evaluates the formula stored under the global constant GetFormBasedOnTaxPayerType against
    ''' the main grid; on an error the message is logged and the function returns the default empty
    ''' String.
    ''' </summary>
    Function Set_Forms_BasedOnTaxPayerType() As String
        On Error GoTo errHandler

        Set_Forms_BasedOnTaxPayerType = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetFormBasedOnTaxPayerType", ""))

        Exit Function
errHandler:
        msglog(Err.Description & Space(10) & "Set_Forms_BasedOnTaxPayerType", False, True)
    End Function

    Sub GSTNext_Window()
        On Error GoTo ErrHandler

        Dim GST_Type As Byte
        Dim Next_sw_month As Byte
        Dim mon As Byte
        If Trim(frmmain.txtname(xlFilterNoFill).Text) = "" Then
            modTB.MsgWelrezo("1670", "", "", "")
            frmmain.txtname(xlFilterNoFill).Focus()
            Exit Sub
        End If
        If Trim(frmmain.txtname(11).Text) = "" Then
            modTB.MsgWelrezo("1678", "", "", "")
            frmmain.txtname(11).Focus()
            Exit Sub
        End If
        ' The field at index 18 is required only while check box 9 is ticked and ay_First_part is
        ' 2020 or earlier; the same condition later forces quarterly month handling.
        If frmmain.ChkArray(9).CheckState = CheckState.Checked And Trim(frmmain.txtname(18).Text) = "" And ay_First_part <= 2020 Then
            modTB.MsgWelrezo("1802", "", "", "")
            frmmain.txtname(18).Focus()
            frmmain.txtname(18).SelectionLength = 0
            Exit Sub
        End If
        Dim res As Boolean
        res = True
        res = frmmain.inputvalidations()
        If res = False Then
            Exit Sub
        End If
        ' A value in row 7, column 29 sends that value to menu_sw_save and ends here, so no GST
        ' month window is opened.
        If Trim(frmmain.msfg1.get_TextMatrix(7, 29)) <> "" Then
            menu_sw_save(frmmain.msfg1.get_TextMatrix(7, 29), Nothing, True, False)
            Exit Sub
        End If
        ' GST_Type is a Byte and starts at 0 (monthly); it becomes 1 (quarterly) when the formula
        ' result reads QUATERLY or the ticked-box rule above applies.
        If UCase(Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GST_QUATER_IDENTITY", "")))) = "QUATERLY" Then
            GST_Type = 1
        End If
        If frmmain.ChkArray(9).CheckState = CheckState.Checked And ay_First_part <= 2020 Then
            GST_Type = 1
        End If
        ' Picks the period before today's month. Monthly returns use the previous month, and
        ' January gives 12. Quarterly returns use the last month of the previous quarter: May
        ' gives 3, November gives 9, February gives 12.
        Next_sw_month = Month(Today)
        If Next_sw_month = 1 Then
            mon = 12
        Else
            If GST_Type = 1 Then
                If Next_sw_month > 1 And Next_sw_month < 4 Then
                    mon = 12
                Else
                    If Next_sw_month > 3 And Next_sw_month < 7 Then
                        mon = 3
                    Else
                        If Next_sw_month > 6 And Next_sw_month < 10 Then
                            mon = 6
                        Else
                            If Next_sw_month > 9 And Next_sw_month <= 12 Then
                                mon = 9
                            End If
                        End If
                    End If
                End If
            Else
                mon = Next_sw_month - 1
            End If
        End If
        
        ' Mid(AssYear, 6) is the end year, so "2017-2018" gives 2018. From April of that year
        ' onward the month is forced to 3. Otherwise, for 2017-2018 only, quarterly months 3 to 8
        ' move to 9 and monthly months 4 to 6 move to 7.
        If Year(Today) >= Val(Mid(AssYear, 6)) And Next_sw_month > 3 Then
            mon = 3
        Else
            If AssYear = "2017-2018" Then
                If GST_Type = 1 Then
                    If mon < 9 And mon > 2 Then
                        mon = 9
                    End If
                Else
                    If mon < 7 And mon > 3 Then
                        mon = 7
                    End If
                End If
            End If
        End If
        
        ' Without CMP-08 among the listed forms the month window opens at the chosen month; with
        ' it, the supplier taxable window opens and the month is not passed.
        If FormIn_FormsTextbox("CMP-08", False, "") = False Then
            OpenGST_SubWindow("GST_MONTH", mon, True)
        Else
            OpenGST_SubWindow("GST_SUPPLIER_TAXABLE", 0, False)
        End If

       
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "GSTNext_Window", False, True)
    End Sub


    ''' <summary>
    ''' The history string brackets each field index with markers and holds "VALUE,date" entries
    ''' joined by "||", for example "$%12$%ABC,d1||XYZ,d2$%12$%". When row 7, column 30 is filled,
    ''' the string in column 20 is updated field by field. Otherwise a fresh string is built from
    ''' the non-blank fields from index 11 up. Column 20 is written only when the result is not
    ''' blank.
    ''' </summary>
    Sub Save_GSTAssesseeInfo_Changes(ByVal thisform As Object, ByVal msfg1 As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHandler

        Dim CurrentValue As String
        Dim idx As Integer
        CurrentValue = ""
        If Trim(frmmain.msfg1.get_TextMatrix(7, 30)) <> "" Then
            CurrentValue = Trim(frmmain.msfg1.get_TextMatrix(7, 20))
            For idx = 11 To thisform.txtname.Count - 1
                getGSTAssessee_ChangedValues(idx, CurrentValue, thisform)
            Next
        Else
            For idx = 11 To thisform.txtname.Count - 1
                If Trim(Trim(thisform.txtname(idx).Text)) <> "" Then
                    CurrentValue = CurrentValue & "$%" & idx & "$%" & UCase(Trim(thisform.txtname(idx).Text)) & "," & Today & "$%" & idx & "$%"
                End If
            Next
        End If
        If Trim(CurrentValue) <> "" Then
            frmmain.msfg1.set_TextMatrix(7, 20, CurrentValue)
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "Save_GSTAssesseeInfo_Changes", False, True)
    End Sub

    ''' <summary>
    ''' Updates HistoryStr in place for one field index. It compares the current text with the
    ''' latest recorded value, ignoring case, and appends a new "VALUE,date" entry only when they
    ''' differ. A field with no segment yet gets a new segment only if its text is not blank.
    ''' </summary>
    Sub getGSTAssessee_ChangedValues(ByVal Index As Integer, ByRef HistoryStr As String, ByVal thisform As Object)
        On Error GoTo ErrHandler

      
        Dim OldListValue As String
        Dim FinalStrList As String
        Dim CurrentValue As String
        
        CurrentValue = thisform.txtname(Index).Text
        If InStr(1, HistoryStr, "$%" & Index & "$%", CompareMethod.Text) > 0 Then
            ' midstr is given the history with this index's opening and closing markers, and its
            ' result is the stored entry list for the field.
            OldListValue = midstr("MIDSTR(" & HistoryStr & ",,$%" & Index & "$%,,$%" & Index & "$%,,0)")
            If InStr(1, OldListValue, "||") > 0 Then
                ' The latest entry follows the last "||", and cutting at its last comma drops the
                ' date. For "ABC,d1||XYZ,d2" this leaves "XYZ". An entry with no comma makes Mid
                ' get a negative length, which raises an error that is logged, and HistoryStr is
                ' left unchanged.
                FinalStrList = Mid(OldListValue, InStrRev(OldListValue, "||") + 2)
                FinalStrList = Mid(FinalStrList, 1, InStrRev(FinalStrList, ",") - 1)
            Else
                FinalStrList = Mid(OldListValue, 1, InStrRev(OldListValue, ",") - 1)
            End If
            If UCase(Trim(FinalStrList)) <> UCase(Trim(CurrentValue)) Then
                Dim varFinalStrList As String
                varFinalStrList = OldListValue & "||" & UCase(Trim(CurrentValue)) & "," & Today
                ' Replaces the whole bracketed segment, markers included, so the other fields'
                ' segments stay as they are.
                HistoryStr = Replace(HistoryStr, "$%" & Index & "$%" & OldListValue & "$%" & Index & "$%", "$%" & Index & "$%" & varFinalStrList & "$%" & Index & "$%", 1, -1, CompareMethod.Text)
            End If
        Else
            If Trim(CurrentValue) <> "" Then
                HistoryStr = HistoryStr & "$%" & Index & "$%" & UCase(Trim(CurrentValue)) & "," & Today & "$%" & Index & "$%"
            End If
        End If
        Exit Sub
ErrHandler:
        msglog(Err.Description & Space(10) & "getGSTAssessee_ChangedValues", False, True)
    End Sub

    Sub MultiplecellPaste(ByRef Form1 As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox, ByRef pictooltip As PictureBox, ByRef lbltooltip As Label, Optional ByRef GridCellPaste As Boolean = False)
        On Error GoTo ErrHandler

        ' Mult_cell_Auto_proc stays 2 while the paste runs and is reset to 0 on both the normal
        ' and the error exits.
        Mult_cell_Auto_proc = 2

        Dim RowIdx As Integer
        Dim MultiRowsel As Integer
        Dim MultiRow As Integer

        Dim EndIdx As Integer
        Dim ColIdx As Integer
        Dim m_ReconcileSWStatus As Boolean
        Dim ScreenMapStrVal As String
        Dim DeleteColIdx As Integer = -1
        Dim BoolSaveCellData As Boolean
        Dim SaveCellData As String = ""
        Dim ActionColIdx As Integer
        Dim OriginColIdx As Integer

        ' Orders the selection so the loop runs from the top row to the bottom row whichever way
        ' the user dragged.
        If msfg1.Row > msfg1.RowSel Then
            MultiRowsel = msfg1.RowSel
            MultiRow = msfg1.Row
        Else
            MultiRowsel = msfg1.Row
            MultiRow = msfg1.RowSel
        End If

        Dim ColSelectedIdx As Integer

        ColSelectedIdx = msfg1.Col
        colsel = ColSelectedIdx

        ActionColIdx = -1
        OriginColIdx = -1


        ' For GST reconcile tables, shown when row column 9 is "0" and the header's RECONCILE_TBL
        ' value is YES, the Action column is looked up and a Delete column takes its place if
        ' present. The Origin of the first selected row is kept for comparison.
        If GST_Software = 1 Then
            If (special_sw_name = "GST" Or special_sw_name = "GSTANNUAL" Or UCase(Trim(special_sw_name)) = "GSTCOMPOSITION") And inchildwindow Then
                If msfg1.get_TextMatrix(MultiRowsel, 9) = "0" Then
                    If UCase(Trim(getSpaceColSpecialStringValues(Trim(msfg1.get_TextMatrix(0, 27)), "RECONCILE_TBL"))) = "YES" Then
                        m_ReconcileSWStatus = True
                        ActionColIdx = GetGSTColnum(msfg1, msfg1.get_TextMatrix(MultiRowsel, 14), "Action", -1, -1)
                        DeleteColIdx = GetGSTColnum(msfg1, msfg1.get_TextMatrix(MultiRowsel, 14), "Delete", -1, -1)
                        If DeleteColIdx <> -1 Then
                            ActionColIdx = DeleteColIdx
                        End If
                        OriginColIdx = GetGSTColnum(msfg1, msfg1.get_TextMatrix(MultiRowsel, 14), "Origin", -1, -1)
                        SaveCellData = Trim(msfg1.get_TextMatrix(MultiRowsel, OriginColIdx))
                    End If
                End If
            End If
        End If

        For RowIdx = MultiRowsel To MultiRow
            ' txtinput is cleared while placetxtflag is raised, and the flag is lowered again
            ' before the paste.
            placetxtflag = True
            txtinput.Text = ""
            placetxtflag = False

            ' rowsel and colsel are set for each row because the validity check and the list event
            ' below read the current cell through them.
            rowsel = RowIdx
            msfg1.Col = ColSelectedIdx
            colsel = msfg1.Col

            msfg1.Row = RowIdx
            ' Hidden rows (height 0) are skipped. So are columns whose number does not appear in
            ' the row's column 11 text.
            If (msfg1.get_RowHeight(RowIdx) > 0) Then
                If InStr(1, Trim(msfg1.get_TextMatrix(RowIdx, 11)), CStr(msfg1.Col)) > 0 Then
                    BoolSaveCellData = True
                    If GST_Software = 1 And (ActionColIdx <> -1) And (OriginColIdx <> -1) Then
                        ' When pasting into the Action or Delete column, rows whose Origin differs
                        ' from the first row's are left unchanged.
                        If (colsel = ActionColIdx) Then
                            If StrComp(msfg1.get_TextMatrix(RowIdx, OriginColIdx), SaveCellData, CompareMethod.Text) <> 0 Then
                                BoolSaveCellData = False
                                ScreenMapStrVal = msfg1.get_TextMatrix(RowIdx, OriginColIdx)
                            End If
                        End If
                    End If


                    If BoolSaveCellData Then
                        ' A False from TextBoxPaste stops the whole loop, so later rows are not
                        ' pasted.
                        If modFunction2.TextBoxPaste(Form1, msfg1, txtinput, Form1.pictooltip, Form1.lbltooltip, True, True) = False Then
                            Exit For
                        End If
                        ' Cells whose validity code starts with "L" and whose row has a "P"
                        ' control for this column finish through the list's mouse-up event; all
                        ' others finish through the text box lost-focus event.
                        If Mid(UCase(Trim(checkfordatavalidity(Trim(msfg1.get_TextMatrix(CInt(rowsel), 11)), Trim(msfg1.get_TextMatrix(CInt(rowsel), 15)), -1))), 1, 1) = "L" And ThisColHasControl(CStr(msfg1.get_TextMatrix(rowsel, 10)), "P", CInt(colsel), "", False) Then
                            frmfbt.lstsalaryitems_MouseUp_event(CInt(1), 0, 0, 0, msfg1)
                        Else
                            textbox_LostFocus_event(msfg1, txtinput, Form1)
                        End If
                    End If
                End If
            End If

        Next
        Form1.makeinvisible()
        Mult_cell_Auto_proc = 0
        Exit Sub
ErrHandler:
        Mult_cell_Auto_proc = 0
        msglog(Err.Description & Space(10) & "MultiplecellPaste", False, True)
    End Sub
    ''' <summary>
    ''' Finds the value between "$%key$%" markers. Keys in the list below return it whole. For other
    ''' keys, return_part 0 or 1 gives the text before the first "/", 2 gives the text after it, and
    ''' 3 gives all of it. For "$%K$%A/B$%K$%", part 0 gives "A" and part 2 gives "B". A missing key
    ''' or any other return_part gives "".
    ''' </summary>
    Function getSpaceColSpecialStringValues(ByVal SpaceColVal As String, ByVal key As String, Optional ByVal return_part As Byte = 0) As String
        getSpaceColSpecialStringValues = ""

        On Error GoTo ErrHandler

        Dim retval As String
        Dim midstrval As String
        retval = ""
        midstrval = ""
        If InStr(1, SpaceColVal, "$%" & key & "$%", CompareMethod.Text) > 0 Then
            midstrval = midstr("MIDSTR(" & SpaceColVal & ",,$%" & key & "$%,,$%" & key & "$%,,0)")
        End If

        If InStr(1, "|JSONGRPID|DATFILE|GETUNQKEY|JSONREQID|JSONSPL|JSONIMPDT|PARENTGRPID|TOKENUNQ|WEB_REQ_DT|WEB_REQ_DT_ORG|SHOWINPAPERRETURN|FLTOKEN|GSP_PEND|WEB_REQ_XL_DT|", "|" & key & "|", CompareMethod.Text) <> 0 Then
            Return midstrval
        End If


        If midstrval <> "" Then
            If return_part = 0 Or return_part = 1 Then
                If InStr(1, midstrval, "/") > 0 Then
                    Return Mid(midstrval, 1, InStr(1, midstrval, "/") - 1)
                Else
                    Return midstrval
                End If
            ElseIf return_part = 2 Then ' RETURNS THE PART AFTER "/"
                If InStr(1, midstrval, "/") > 0 Then
                    Return Mid(midstrval, InStr(1, midstrval, "/") + 1)
                Else
                    Return ""
                End If
            ElseIf return_part = 3 Then ' RETURN COMPLETE STRING
                Return midstrval
            End If
        End If

        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "getSpaceColSpecialStringValues", False, True)

    End Function


    ''' <summary>
    ''' With frmmenu False the function returns True at once. With True it resets the login flag,
    ''' sets PriceCalExe to 8, starts the price calculator and the internet-related process, and
    ''' reaches Exit Function, which returns False.
    ''' </summary>
    Function Check_LoginAccount(Optional ByRef frmmenu As Boolean = False) As Boolean
        On Error GoTo errLabel

        If frmmenu = False Then
            Check_LoginAccount = True
            Exit Function
        End If

        frmmain.isPricecal_usrLoginDone = 0
        If frmmenu = True Then
            PriceCalExe = 8
        Else
            PriceCalExe = 9
        End If


        Dim pricecal_exe_PID As Integer
        Dim iExitCode As Integer
        Dim cntr As Integer
        Dim proc As String
        Dim var_Process_pricecal As Integer


        var_Process_pricecal = RunPriceCalculator(False, False)
        frmmain.CheckAndCallInternetRelatedProcess(False)
        If frmmenu = False Then
            If (var_Process_pricecal <> 0) Then
                pricecal_exe_PID = OpenProcess(&H100000, -1, var_Process_pricecal)
                iExitCode = WaitForSingleObject(pricecal_exe_PID, 100)
                While (iExitCode = 258)
                    iExitCode = WaitForSingleObject(pricecal_exe_PID, 100)
                    Application.DoEvents()
                    If frmmain.isPricecal_usrLoginDone = 1 Then
                        Exit While
                    End If
                End While
                CloseHandle(pricecal_exe_PID)
            End If
            For cntr = 0 To 2
                Sleep(100)
                If frmmain.isPricecal_usrLoginDone = 1 Then
                    frmmain.isPricecal_usrLoginDone = 0
                    Return True
                End If
            Next
        End If
        Exit Function
errLabel:
        proc = Err.Description & Space(10) & "Check_LoginAccount"
        msglog(proc, False, True)
    End Function

End Module
