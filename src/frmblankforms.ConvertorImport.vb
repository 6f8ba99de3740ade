' Copies values produced by an import converter into the program's grids, one formula recordset
' row per call. Convertor_importAndPrepareGrid reads the row's gr, gc, WindowName and
' CAERP_Validation fields and runs each through Replace_ConvValFormula, which substitutes
' [CONVVAL(name)] placeholders from a value table. It then writes DestValue into frmmain.msfg1,
' MsfgComputationDet, msfgDet or frmmain's Msfg3cdDet grid, depending on the window name.
' CheckedIndex and cur_row_compdet come back by reference, so a caller looping over rows must
' carry them between calls. GetTableNamelist_FromconvertorFormula collects the distinct table
' names used by the year's formula table, and SetCustCareControls lays out the contact panel.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmblankforms
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Routes one formula row's converted value into a grid. When gr and gc are both set,
    ''' WindowName picks the target: MAIN, FRM1 or FRM3CD. When either is empty, only the
    ''' count-driven head creation for MAIN can run.
    ''' </summary>
    Private Sub Convertor_importAndPrepareGrid(ByRef RsFormula As ADODB.Recordset, ByVal DestValue As String, _
    ByRef ConvertFormulaCols_ary() As String, ByRef CheckedIndex As String, ByRef CheckedHeadStr As String, ByVal computation_valuecol As Integer, _
    ByRef ReplaceFormulaColName() As String, ByRef ReplaceFormulaVal(,) As String, _
    ByVal ConvertFormulaCols_ary_Ubound As Integer, ByVal ReplaceFormulaColName_Ubound As Integer, Optional ByRef ReplaceFormulaVal_col As Integer = 0, _
    Optional ByRef cur_row_compdet As Integer = 0)
        On Error GoTo Err
        Dim i As Integer, grnode As String, gcnode As String
        Dim linkcode As String, irow As Integer, cgcount As Integer
        Dim ActionStr As String, windowname As String, CAERP_Validation As String
        ' frow is not a local, and it is reset on every call whichever branch runs.
        frow = 0
        ' DBNull fields become empty strings, so the later tests for "" treat a missing value as
        ' absent.
        grnode = IIf(IsDBNull(RsFormula.Fields("gr").Value), "", RsFormula.Fields("gr").Value)
        gcnode = IIf(IsDBNull(RsFormula.Fields("gc").Value), "", RsFormula.Fields("gc").Value)
        windowname = IIf(IsDBNull(RsFormula.Fields("WindowName").Value), "", RsFormula.Fields("WindowName").Value)
        CAERP_Validation = IIf(IsDBNull(RsFormula.Fields("CAERP_Validation").Value), "", RsFormula.Fields("CAERP_Validation").Value)
        ' Placeholders are substituted before any test, so gr, gc or the window name can
        ' themselves be computed from the converted values.
        CAERP_Validation = Replace_ConvValFormula(CAERP_Validation, ReplaceFormulaColName, ReplaceFormulaVal, ReplaceFormulaVal_col, ReplaceFormulaColName_Ubound)
        grnode = Replace_ConvValFormula(grnode, ReplaceFormulaColName, ReplaceFormulaVal, ReplaceFormulaVal_col, ReplaceFormulaColName_Ubound)
        gcnode = Replace_ConvValFormula(gcnode, ReplaceFormulaColName, ReplaceFormulaVal, ReplaceFormulaVal_col, ReplaceFormulaColName_Ubound)
        windowname = Replace_ConvValFormula(windowname, ReplaceFormulaColName, ReplaceFormulaVal, ReplaceFormulaVal_col, ReplaceFormulaColName_Ubound)
        If Not grnode = "" And Not gcnode = "" Then
            If UCase(windowname) = "MAIN" Then
                ' gc must be a positive column number. "0" or non-numeric text gives Val 0 and
                ' skips the MAIN write entirely.
                If Val(gcnode) > 0 Then
                    ' A gr starting "0." is a row key looked up in frmmain.msfg1. Any other gr,
                    ' such as "5.06", is a head code routed to the computation grid instead.
                    If Mid(Trim(grnode), 1, 2) = "0." Then
                        irow = searchforindex(frmmain.msfg1, grnode, 0, 0, False, 0, "")
                        ' The checks are chained. Each next one runs only when the previous
                        ' returns blank text. The write below happens whatever they return.
                        If Not Trim(CAERP_Validation) = "" Then
                            If Trim(special_lostfocus_validations(Nothing, DestValue, CAERP_Validation, True, True, "", 1, False)) = "" Then
                                If Trim(OtherCommmonValidation(CAERP_Validation, DestValue)) = "" Then
                                    common_checkValidation_Subwindow(Nothing, CAERP_Validation, DestValue)
                                End If
                            End If
                        End If
                        frmmain.msfg1.set_TextMatrix(irow, Val(gcnode), DestValue)
                    Else
                        ' Both sides are pipe-wrapped and compared case-insensitively, so "5.0"
                        ' cannot match inside "5.06". With CheckedIndex "5.06|", the search text
                        ' is "|5.06||", which contains "|5.06|". The head for each gr is therefore
                        ' created at most once while CheckedIndex is carried.
                        If InStr(1, "|" & CheckedIndex & "|", "|" & grnode & "|", vbTextCompare) = 0 Then
                            cgcount = 0
                            If Not IsDBNull(RsFormula.Fields("Argument").Value) Then
                                If InStr(1, RsFormula.Fields("Argument").Value, "#SourceCOUNT$", vbTextCompare) > 0 Then
                                    ' Counts pipe characters, that is separators: "a|b|c" gives 5
                                    ' - 3 = 2.
                                    cgcount = Len(DestValue) - Len(Replace(DestValue, "|", ""))
                                ElseIf InStr(1, RsFormula.Fields("Argument").Value, "#CGSourceCOUNT$", vbTextCompare) > 0 AndAlso Val(DestValue) > 0 Then
                                    ' CShort raises an error outside the Short range. The handler
                                    ' below then logs it and nothing is written for this row.
                                    cgcount = CShort(DestValue)
                                End If
                            End If
                            clear_CreateHead(grnode, 1, CheckedHeadStr, cgcount)
                            ' & binds looser than +, so this is (CheckedIndex + grnode) & "|",
                            ' appending "5.06|".
                            CheckedIndex = CheckedIndex + grnode & "|"
                        End If
                        ' The row counter is incremented before writing, so the first row filled
                        ' is the caller's value plus one. The new value returns through ByRef.
                        cur_row_compdet = cur_row_compdet + 1
                        ' Each formula column i is copied to grid column i. The upper bound comes
                        ' from the caller, not from UBound.
                        For i = LBound(ConvertFormulaCols_ary) To ConvertFormulaCols_ary_Ubound
                            linkcode = IIf(IsDBNull(RsFormula.Fields(ConvertFormulaCols_ary(i)).Value), "", RsFormula.Fields(ConvertFormulaCols_ary(i)).Value)
                            linkcode = Replace_ConvValFormula(linkcode, ReplaceFormulaColName, ReplaceFormulaVal, ReplaceFormulaVal_col, ReplaceFormulaColName_Ubound)
                            MsfgComputationDet.set_TextMatrix(cur_row_compdet, i, linkcode)
                        Next
                        ActionStr = "OutputImport"
                        ' Only when the OutputImport argument in column 13 of the row just filled
                        ' reads YES, and validation is N or B, is DestValue passed through
                        ' currformat before it is stored.
                        If UCase(Trim(ModProcessFormula.getArgColVal(ActionStr, MsfgComputationDet.get_TextMatrix(cur_row_compdet, 13)))) = "YES" Then
                            If Not IsDBNull(RsFormula.Fields("validation").Value) Then
                                linkcode = Trim(UCase(RsFormula.Fields("validation").Value))
                                If linkcode = "N" OrElse linkcode = "B" Then DestValue = currformat(DestValue, True, "", False, False)
                            End If
                        End If
                        ' Written after the loop, so it overrides anything the loop put into
                        ' computation_valuecol.
                        MsfgComputationDet.set_TextMatrix(cur_row_compdet, computation_valuecol, DestValue)
                    End If
                End If
            ElseIf UCase(windowname) = "FRM1" Then
                ' FRM1 always appends a new row. There is no duplicate check and no use of
                ' cur_row_compdet.
                msfgDet.Rows = msfgDet.Rows + 1
                For i = LBound(ConvertFormulaCols_ary) To ConvertFormulaCols_ary_Ubound
                    linkcode = IIf(IsDBNull(RsFormula.Fields(ConvertFormulaCols_ary(i)).Value), "", RsFormula.Fields(ConvertFormulaCols_ary(i)).Value)
                    linkcode = Replace_ConvValFormula(linkcode, ReplaceFormulaColName, ReplaceFormulaVal, ReplaceFormulaVal_col, ReplaceFormulaColName_Ubound)
                    msfgDet.set_TextMatrix(msfgDet.Rows - 1, i, linkcode)
                Next
                msfgDet.set_TextMatrix(msfgDet.Rows - 1, computation_valuecol, DestValue)
            ElseIf UCase(windowname) = "FRM3CD" Then
                Dim objMsfltext As AxwingridCAERPV1.Axwingrid
                ' The grid is fetched by name from frmmain's controls and filled with the same
                ' append logic as FRM1.
                objMsfltext = frmmain.Controls("Msfg3cdDet")
                objMsfltext.Rows = objMsfltext.Rows + 1
                For i = LBound(ConvertFormulaCols_ary) To ConvertFormulaCols_ary_Ubound
                    linkcode = IIf(IsDBNull(RsFormula.Fields(ConvertFormulaCols_ary(i)).Value), "", RsFormula.Fields(ConvertFormulaCols_ary(i)).Value)
                    linkcode = Replace_ConvValFormula(linkcode, ReplaceFormulaColName, ReplaceFormulaVal, ReplaceFormulaVal_col, ReplaceFormulaColName_Ubound)
                    objMsfltext.set_TextMatrix(objMsfltext.Rows - 1, i, linkcode)
                Next
                objMsfltext.set_TextMatrix(objMsfltext.Rows - 1, computation_valuecol, DestValue)
            End If
        Else
            ' Reached when gr or gc is empty. Only the STCG or LTCG count arguments act, creating
            ' heads 5.06 or 5.01 sized by DestValue. CheckedIndex is not updated here.
            If UCase(windowname) = "MAIN" Then
                If Not IsDBNull(RsFormula.Fields("Argument").Value) Then
                    If InStr(1, RsFormula.Fields("Argument").Value, "#STCGSourceCOUNT$", vbTextCompare) > 0 Then
                        If Val(DestValue) > 0 Then
                            cgcount = CShort(DestValue)
                            clear_CreateHead("5.06", 1, CheckedHeadStr, cgcount)
                        End If
                    ElseIf InStr(1, RsFormula.Fields("Argument").Value, "#LTCGSourceCOUNT$", vbTextCompare) > 0 Then
                        If Val(DestValue) > 0 Then
                            cgcount = CShort(DestValue)
                            clear_CreateHead("5.01", 1, CheckedHeadStr, cgcount)
                        End If
                    End If
                End If
            End If
        End If
        Exit Sub
' Errors are logged with the routine name and swallowed. ByRef values changed before the error
' stay changed.
Err:
        Dim errstr As String
        errstr = Err.Description & Space(10) & "Convertor_importAndPrepareGrid"
        msglog(errstr, False, True)
    End Sub

    ''' <summary>
    ''' Returns the text unchanged unless it contains "[". Otherwise it substitutes CONVVAL
    ''' placeholders from column ReplaceFormulaVal_col and evaluates the result against
    ''' frmmain.msfg1.
    ''' </summary>
    Private Function Replace_ConvValFormula(ByVal Fromulastr As String, ByRef ReplaceFormulaColName() As String, ByRef ReplaceFormulaVal(,) As String, ByVal ReplaceFormulaVal_col As Integer, ByVal ReplaceFormulaColName_Ubound As Integer) As String
        On Error GoTo Err
        Dim j As Integer, colValue As String, RepColName As String
        If InStr(1, Fromulastr, "[") > 0 Then
            ' InStr here is case-sensitive, while the Replace below is not, so only the exact
            ' "[CONVVAL" spelling triggers substitution.
            If InStr(1, Fromulastr, "[CONVVAL") > 0 Then
                ' A bound of -2 means "use the array's own UBound". Example: names {"PAN","AMT"}
                ' with column 1 turn "[CONVVAL(AMT)]*2" into ReplaceFormulaVal(1,1) & "*2".
                For j = LBound(ReplaceFormulaColName) To IIf(Not ReplaceFormulaColName_Ubound = -2, ReplaceFormulaColName_Ubound, UBound(ReplaceFormulaColName))
                    colValue = ReplaceFormulaVal(j, ReplaceFormulaVal_col)
                    RepColName = "[CONVVAL(" & ReplaceFormulaColName(j) & ")]"
                    Fromulastr = Replace(Fromulastr, RepColName, colValue, 1, -1, vbTextCompare)
                Next j
            End If
            ' Any text containing "[" is evaluated, even when it had no CONVVAL placeholder.
            Fromulastr = get_result_from_formula(frmmain.msfg1, Fromulastr)
        End If
        Replace_ConvValFormula = Fromulastr
        Exit Function
' On error the return value was never assigned, so the function returns Nothing.
Err:
        Dim errstr As String
        errstr = Err.Description & Space(10) & "Replace_ConvValFormula"
        msglog(errstr, False, True)
    End Function

    ''' <summary>
    ''' Returns a pipe-separated list of distinct table names, always starting with "Details".
    ''' </summary>
    Private Function GetTableNamelist_FromconvertorFormula() As String
        On Error GoTo Err
        Dim rsform As ADODB.Recordset
        Dim Formulatablename As String, AssesseName_uniq_tablelist As String
        Dim AyTable As String
        ' For later years the table name comes from characters 3-4 and 8-9 of AssYear: "2016-2017"
        ' gives "Formula_1617".
        If ay_First_part >= 2016 Then
            AyTable = "Formula_" & Mid(AssYear, 3, 2) & Mid(AssYear, 8, 2) 'Formula_1415
        Else
            AyTable = "Formula_1516B"
        End If
        AssesseName_uniq_tablelist = "Details"

        rsform = New ADODB.Recordset
        ' A forward-only, read-only cursor is enough for this single pass.
        rsform.Open("select tablename from " & AyTable, impc, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        While Not rsform.EOF
            If Not IsDBNull(rsform.Fields(0).Value) Then
                Formulatablename = rsform.Fields(0).Value
                If Not Trim(Formulatablename) = "" Then
                    ' The pipe-wrapped, case-insensitive match skips duplicates, including a row
                    ' named "Details", without partial-name matches.
                    If InStr(1, "|" & AssesseName_uniq_tablelist & "|", "|" & Formulatablename & "|", vbTextCompare) = 0 Then
                        AssesseName_uniq_tablelist = AssesseName_uniq_tablelist + "|" + Formulatablename
                    End If
                End If
            End If
            rsform.MoveNext()
        End While
        rsform.Close()
        rsform = Nothing
        GetTableNamelist_FromconvertorFormula = AssesseName_uniq_tablelist
        Exit Function
' The recordset is closed through close_recordsetcommon, and the function returns Nothing.
Err:
        Dim errstr As String
        errstr = Err.Description & Space(10) & "GetTableNamelist_FromconvertorFormula"
        msglog(errstr, False, True)
        close_recordsetcommon(rsform, 0, 0, False)
    End Function

    ''' <summary>
    ''' Shows the contact frame over the form and stacks its labels top to bottom. The form's width
    ''' and height are set to follow the frame.
    ''' </summary>
    Private Sub SetCustCareControls()
        On Error GoTo Err
        fraCustCare.Left = 0
        fraCustCare.Top = 0
        fraCustCare.Visible = True
        fraCustCare.BringToFront()
        Me.Width = fraCustCare.Width
        Me.Text = "Contact us"
        ' Centres the OK button horizontally by working in twips and converting back to pixels.
        cmdCustCareOk.Left = TwipsToPixelsX((PixelsToTwipsX(Me.Width) - PixelsToTwipsX(cmdCustCareOk.Width)) / 2)
        fraCustCare.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(231, 227, 232))
        cmdCustCareOk.BackColor = fraCustCare.BackColor
        LblCustCaption.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 100))
        LblCustNote.ForeColor = LblCustCaption.ForeColor
        LblNoteCaption.ForeColor = LblCustCaption.ForeColor
        LblCustCare.ForeColor = LblCustCaption.ForeColor
        lblcustcare1.ForeColor = LblCustCaption.ForeColor
        LblAddress.ForeColor = LblCustCaption.ForeColor
        LblEmail.ForeColor = LblCustCaption.ForeColor
        Label1.Visible = False
        LblCustCare.Visible = True
        lblcustcare1.Visible = True
        LblCustNote.Visible = True
        LblAddress.Visible = True
        LblCustCare.BringToFront()
        lblcustcare1.BringToFront()
        LblCustNote.BringToFront()
        LblAddress.BringToFront()
        LblCustCaption.Text = "Customer care:"
        LblCustNote.Text = Space(4) + "To resolve your queries, go to 'Help' menu, " & vbCrLf & Space(5) & "click 'Query manager' and post the query"
        LblNoteCaption.Text = "If 'Query manager' is not working, call:"
        LblCustCare.Text = Space(4) + "000 0000 0001" + Space(5) + "000 0000 0002" & Space(5) + "000 0000 0003"
        lblcustcare1.Text = Space(4) + "Branch office:" & vbCrLf & Space(5) + "00 0000 0004" + Space(7) + "00 0000 0005"
        LblAddress.Text = "Example Tax Services" & vbCrLf & "1 Example Road, Example City - 000 000"
        LblEmail.Text = "info@taxservices.example" & vbCrLf & "www.taxservices.example"
        LblCustCaption.Top = TwipsToPixelsY(240)
        ' The sales block appears only when UnRegister is true and frmmain.Label1(13) is empty.
        ' The customer-care caption is then pushed below that block.
        If (UnRegister And frmmain.Label1(13).Text = "") Then
            LblSalesEnqry.Visible = True
            LblSalesCaption.Visible = True
            LblSalesEnqry.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 100))
            LblSalesCaption.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 100))
            LblSalesCaption.Text = "Sales enquiries:"
            LblSalesEnqry.Text = Space(4) + "000 0000 0006" + Space(5) + "sales@taxservices.example"
            LblSalesCaption.Top = TwipsToPixelsY(240)
            LblSalesEnqry.Top = TwipsToPixelsY(PixelsToTwipsY(LblSalesCaption.Top) + PixelsToTwipsY(LblSalesCaption.Height) + 50)
            LblCustCaption.Top = TwipsToPixelsY(PixelsToTwipsY(LblSalesEnqry.Top) + PixelsToTwipsY(LblSalesEnqry.Height) + 150)
        End If
        ' Each Top is the previous label's Top plus its Height, plus a gap: 50 twips inside a
        ' group and 150 between groups. These lines must stay in this order.
        LblCustNote.Top = TwipsToPixelsY(PixelsToTwipsY(LblCustCaption.Top) + PixelsToTwipsY(LblCustCaption.Height) + 50)
        LblNoteCaption.Top = TwipsToPixelsY(PixelsToTwipsY(LblCustNote.Top) + PixelsToTwipsY(LblCustNote.Height) + 150)
        LblCustCare.Top = TwipsToPixelsY(PixelsToTwipsY(LblNoteCaption.Top) + PixelsToTwipsY(LblNoteCaption.Height) + 50)
        lblcustcare1.Top = TwipsToPixelsY(PixelsToTwipsY(LblCustCare.Top) + PixelsToTwipsY(LblCustCare.Height) + 50)
        LblAddress.Top = TwipsToPixelsY(PixelsToTwipsY(lblcustcare1.Top) + PixelsToTwipsY(lblcustcare1.Height) + 150)
        LblEmail.Top = TwipsToPixelsY(PixelsToTwipsY(LblAddress.Top) + PixelsToTwipsY(LblAddress.Height) + 150)
        cmdCustCareOk.Top = TwipsToPixelsY(PixelsToTwipsY(LblEmail.Top) + PixelsToTwipsY(LblEmail.Height) + 200)
        ' Adds a 600-twip margin below the button, and the form height is then set to match the
        ' frame.
        fraCustCare.Height = TwipsToPixelsY(PixelsToTwipsY(cmdCustCareOk.Top) + PixelsToTwipsY(cmdCustCareOk.Height) + 600)
        Me.Height = fraCustCare.Height
        Exit Sub
Err:
        Dim errstr As String
        errstr = Err.Description & Space(10) & "SetCustCareControls"
        msglog(errstr, False, True)
    End Sub
End Class
