' Controls parts of the main form and grid-based forms from configuration constants and grid
' contents, and includes a few helpers for strings, Excel workbooks and file versions. The
' quarterly menus and the e-return block both compare ay_First_part with values read through
' GetGlobalConstantValue. Disable_NextPrev_IT relies on CheckAutocreatedSubtbls_Entered to decide
' whether a linked subtable row counts as filled. In every routine, an error jumps to a local
' handler that logs Err.Description followed by the routine's name through msglog, so callers
' receive the default result rather than an exception.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Partial Module modFunction3


    ''' <summary>
    ''' Reads the constant as "year-month" and shows the CMP quarter menus up to that month.
    ''' Example: with ay_First_part equal to the year part, a month that resolves to "JUL" unblocks
    ''' "1,2". A year part above ay_First_part unblocks all four quarters, and a lower one unblocks
    ''' none. A constant with no "-" makes Arr(1) raise an error, so the routine only logs and the
    ''' menus are left untouched.
    ''' </summary>
    Public Sub SetCMPQuarterMenuVisibility()
        On Error GoTo errlable
        Dim curlastdeadline As String = "UnBlock_GST_CMPQtr"
        Dim startquar As Integer
        Dim monthtocompare As String
        Dim arrlen As Integer
        Dim Arr() As String
        Dim ArrLast As Integer
        Dim formatedstring As String
        Dim valueofunblockconstant As String = ""
        Dim qdeadline As String
        Dim UnblockQuarter As String
        formatedstring = GetGlobalConstantValue(curlastdeadline, valueofunblockconstant)
        Arr = Split(formatedstring, "-")
        If formatedstring = "" Then
            ArrLast = -1
        Else
            ArrLast = UBound(Arr)
        End If
        qdeadline = Trim$(Arr(0))
        monthtocompare = Trim$(Arr(1))
        UnblockQuarter = ""
        ' Val turns a blank or non-numeric year part into 0.
        If ay_First_part < Val(qdeadline) Then
            UnblockQuarter = "1,2,3,4"
        ElseIf ay_First_part = Val(qdeadline) Then
            monthtocompare = UCase$(Trim$(getmonthfromnumber(CInt(Val(monthtocompare)), False)))
            If monthtocompare = "APR" Then
                UnblockQuarter = "1"
            ElseIf monthtocompare = "JUL" Then
                UnblockQuarter = "1,2"
            ElseIf monthtocompare = "OCT" Then
                UnblockQuarter = "1,2,3"
            ElseIf monthtocompare = "JAN" Then
                UnblockQuarter = "1,2,3,4"
            End If
        End If
        ' All four quarter items are hidden first, so only the quarters listed in UnblockQuarter
        ' end up visible.
        For startquar = 1 To 4
            frmmain.mnusubGstForms(modTB.menu_index(frmmain.mnusubGstForms, "GSTRCMP" + CStr(startquar) + "_ERET_WEB")).Visible = False
        Next
        ' In GSTANNUAL mode the quarter items stay hidden whatever the constant says.
        If special_sw_name <> "GSTANNUAL" Then
            If Trim$(UnblockQuarter) <> "" Then
                Arr = Split(UnblockQuarter, ",")
                If UnblockQuarter = "" Then
                    ArrLast = -1
                Else
                    ArrLast = UBound(Arr)
                End If
                ' Each list entry is a quarter digit that builds the menu key, for example "2"
                ' gives "GSTRCMP2_ERET_WEB".
                For startquar = LBound(Arr) To ArrLast
                    frmmain.mnusubGstForms(modTB.menu_index(frmmain.mnusubGstForms, "GSTRCMP" + Arr(startquar) + "_ERET_WEB")).Visible = True
                Next
            Else
                ' When no quarter is unblocked, this fixed menu element is also hidden.
                frmmain._mnusubGstForms_21.Visible = False
            End If
        End If
        Exit Sub
errlable:

        valueofunblockconstant = Err.Description & Space(10) & "SetCMPQuarterMenuVisibility"
        msglog(valueofunblockconstant, False, True)
    End Sub
    ''' <summary>
    ''' Shows picNext or picPrev on frmSal1 only when a usable row exists after or before currow. A
    ''' row is usable when it is visible (height above 0), column 17 contains "+", and column 11 is
    ''' neither blank nor "-". If column 20 holds the "$%SW$%" marker, the linked subtable must also
    ''' have entered data.
    ''' </summary>
    Public Sub Disable_NextPrev_IT(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal currow As Integer)
        On Error GoTo errlable
        Dim formcount As Integer, enablenextprev As Boolean
        For formcount = currow + 1 To (msfg.Rows - 1)
            If msfg.get_RowHeight(formcount) > 0 Then
                If InStr(1, Trim$(msfg.get_TextMatrix(formcount, 17)), "+") > 0 Then
                    If (Trim$(msfg.get_TextMatrix(formcount, 11)) <> "" And Trim$(msfg.get_TextMatrix(formcount, 11)) <> "-") Then
                        If InStr(1, msfg.get_TextMatrix(formcount, 20), "$%SW$%") > 0 Then
                            If CheckAutocreatedSubtbls_Entered(msfg, formcount) Then
                                enablenextprev = True : Exit For
                            End If
                        Else
                            enablenextprev = True : Exit For
                        End If
                    End If
                End If
            End If
        Next
        If Not enablenextprev Then
            frmSal1.picNext.Visible = False
        Else
            frmSal1.picNext.Visible = True
            ' The flag is cleared so the backward scan starts from False and does not inherit the
            ' forward result.
            enablenextprev = False
        End If
        ' The scan runs from the row just above currow down to row 0, stopping at the first usable
        ' row.
        For formcount = currow - 1 To 0 Step -1
            If msfg.get_RowHeight(formcount) > 0 Then
                If InStr(1, Trim$(msfg.get_TextMatrix(formcount, 17)), "+") > 0 Then
                    If (Trim$(msfg.get_TextMatrix(formcount, 11)) <> "" And Trim$(msfg.get_TextMatrix(formcount, 11)) <> "-") Then
                        If InStr(1, msfg.get_TextMatrix(formcount, 20), "$%SW$%") > 0 Then
                            If CheckAutocreatedSubtbls_Entered(msfg, formcount) Then
                                enablenextprev = True : Exit For
                            End If
                        Else
                            enablenextprev = True : Exit For
                        End If
                    End If
                End If
            End If
        Next
        If Not enablenextprev Then
            frmSal1.picPrev.Visible = False
        Else
            frmSal1.picPrev.Visible = True
        End If
        Exit Sub
errlable:

        Dim valueofunblockconstant As String = Err.Description & Space(10) & "Disable_NextPrev_IT"
        msglog(valueofunblockconstant, False, True)
    End Sub
    ''' <summary>
    ''' Finds the subtable named after the "+" in column 17 and reports whether any of its rows
    ''' holds a real value. Example: "x+3" selects MSFGsw(3). Only subtable rows with "0" in column
    ''' 9 are checked, and column 11 of each such row lists column numbers separated by commas. The
    ''' function returns False when nothing qualifies or an error occurs.
    ''' </summary>
    Public Function CheckAutocreatedSubtbls_Entered(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer) As Boolean
        On Error GoTo errlable
        Dim Identifyautocreated As String
        Dim rw1 As Integer
        Dim tagformula As String
        Dim SUbTablemsfg As AxwingridCAERPV1.Axwingrid
        Dim val_tbl_ct As String
        Identifyautocreated = msfg.get_TextMatrix(rw, 17)
        ' Everything after the first "+" is trimmed and used as the subtable index; a non-numeric
        ' remainder makes CInt fail and goes to the handler.
        val_tbl_ct = Trim$(Mid$(Identifyautocreated, InStr(1, Identifyautocreated, "+") + 1))
        SUbTablemsfg = frmmain.MSFGsw(CInt(val_tbl_ct))
        If SUbTablemsfg.Rows > 0 Then
            For rw1 = 0 To SUbTablemsfg.Rows - 1
                If SUbTablemsfg.get_TextMatrix(rw1, 9) = "0" Then
                    If Trim$(SUbTablemsfg.get_TextMatrix(rw1, 11)) <> "" And Trim$(SUbTablemsfg.get_TextMatrix(rw1, 11)) <> "-" Then
                        ' A trailing comma is added so the last column number is cut out by the
                        ' same InStr logic. Example: "4,6" becomes "4,6,", column 4 is checked,
                        ' then the rest "6," leads to column 6, and then the empty string ends the
                        ' loop.
                        tagformula = SUbTablemsfg.get_TextMatrix(rw1, 11) & ","
                        Identifyautocreated = ""
                        Do While tagformula <> ""
                            Identifyautocreated = Val(Mid$(tagformula, 1, InStr(tagformula, ",") - 1))
                            ' A value counts as entered unless it is blank, "0" or "NIL"; the
                            ' first such value returns True at once.
                            If Trim$(SUbTablemsfg.get_TextMatrix(rw1, Identifyautocreated)) <> "" And Trim$(SUbTablemsfg.get_TextMatrix(rw1, Identifyautocreated)) <> "0" And Trim$(SUbTablemsfg.get_TextMatrix(rw1, Identifyautocreated)) <> "NIL" Then
                                Return True
                            End If
                            tagformula = Mid$(tagformula, InStr(tagformula, ",") + 1)
                        Loop
                    End If
                End If
            Next
        End If
        Exit Function
errlable:
        CheckAutocreatedSubtbls_Entered = False
        Dim valueofunblockconstant As String = Err.Description & Space(10) & "CheckAutocreatedSubtbls_Entered"
        msglog(valueofunblockconstant, False, True)
    End Function
    ''' <summary>
    ''' Returns the third `C`-separated part of the entry whose first part equals ColumnNum, or ""
    ''' when there is no match. Example: with ColumnNum "7" and
    ''' "%%IG%%`D`5`C`x`C`A+B`E`7`C`y`C`C*2`D`", the text between the two `D` markers splits into
    ''' "5`C`x`C`A+B" and "7`C`y`C`C*2", so the result is "C*2".
    ''' </summary>
    Public Function Getformulafromchangedtextcol(ByVal changedtextstr As String, ByVal ColumnNum As String) As String
        'FORMAT FOR CHANGEDTEXTSTR - %%IG%%Columnnum`C`formulaEnd`E`columnnumEnd`C`column formula`D`
        Getformulafromchangedtextcol = ""
        On Error GoTo Errhandler
        Dim StartTextColArray As Integer
        Dim TextColArray() As String
        Dim textcollimiter As Integer
        Dim StartStaColArray As Integer
        Dim Staarray() As String
        Dim stacollimiter As Integer
        Dim TextCol  As String
        If InStr(1, changedtextstr, "%%IG%%", CompareMethod.Text) > 0 Then
            ' This is only a quick check that ColumnNum appears after a `D` or `E` marker and is
            ' followed by a backtick. The exact match is made later on the split parts.
            If InStr(1, changedtextstr, "`D`" + ColumnNum + "`", CompareMethod.Text) > 0 Or InStr(1, changedtextstr, "`E`" + ColumnNum + "`", CompareMethod.Text) > 0 Then
                TextCol = Mid$(changedtextstr, InStr(1, changedtextstr, "`D`", CompareMethod.Text) + Len("`D`"))
                ' Only the text up to the second `D` is kept; if there is no second `D`, Mid$ gets
                ' a negative length, the error is logged and "" is returned.
                TextCol = Mid$(TextCol, 1, InStr(1, TextCol, "`D`", CompareMethod.Text) - 1)

                TextColArray = Split(TextCol, "`E`")

                If TextCol = "" Then textcollimiter = -1 Else textcollimiter = UBound(TextColArray)
                For StartTextColArray = LBound(TextColArray) To textcollimiter
                    If Trim$(TextColArray(StartTextColArray)) <> "" Then
                        Staarray = Split(TextColArray(StartTextColArray), "`C`")
                        If TextColArray(StartTextColArray) = "" Then stacollimiter = -1 Else stacollimiter = UBound(Staarray)
                        ' The comparison is an exact string match, so "07" does not match "7". An
                        ' entry with fewer than three parts raises an error here and leads to "".
                        If Staarray(0) = ColumnNum Then
                            Return Staarray(2)
                        End If
                    End If
                Next
            End If
        End If
        Exit Function
Errhandler:
        Dim valueofunblockconstant As String = Err.Description & Space(10) & "Getformulafromchangedtextcol"
        msglog(valueofunblockconstant, False, True)
    End Function
    ''' <summary>
    ''' Formats the cell at the grid's current row and at colnum, or the range down to RangeLastRow
    ''' when one is given. Only the first character of inpuvaldn_str selects the format. Rownum is
    ''' used only to read column 10 for the L/W check, and codes not listed here leave the alignment
    ''' unchanged.
    ''' </summary>
    Public Sub FormatSingleCell(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal inpuvaldn_str As String, ByVal colnum As Integer, ByVal Rownum As Integer, Optional ByVal RangeLastRow As Integer = -1)
        On Error GoTo errlable
        msfg1.Col = colnum
        If RangeLastRow <> -1 Then
            msfg1.RowSel = RangeLastRow
        End If
        inpuvaldn_str = Trim$(Mid$(inpuvaldn_str, 1, 1))
        ' Column 0 keeps its back color; every other column is reset to white before any subwindow
        ' color is applied.
        If msfg1.Col > 0 Then
            msfg1.CellBackColor = System.Drawing.Color.White
        End If
        If inpuvaldn_str = "A" Or inpuvaldn_str = "D" Then
            msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightBottom
        ElseIf inpuvaldn_str = "P" Then
            msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightBottom
        ElseIf inpuvaldn_str = "N" OrElse inpuvaldn_str = "M" OrElse inpuvaldn_str = "K" OrElse inpuvaldn_str = "J" OrElse inpuvaldn_str = "Z" OrElse inpuvaldn_str = "B" Then
            msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftBottom
        ElseIf (inpuvaldn_str = "L" Or inpuvaldn_str = "W") And ThisColHasControl(msfg1.get_TextMatrix(Rownum, 10), "P", msfg1.Col, "", False) Then
            msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightBottom
            If inpuvaldn_str = "W" Then
                msfg1.CellBackColor = System.Drawing.ColorTranslator.FromOle(subwindowcreatdedindication)
            End If
        ElseIf inpuvaldn_str = "L" Or inpuvaldn_str = "W" Then
            msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignLeftBottom
            msfg1.CellBackColor = System.Drawing.ColorTranslator.FromOle(subwindowcreatdedindication)
        ElseIf inpuvaldn_str = "E" Or inpuvaldn_str = "F" Or inpuvaldn_str = "G" Or inpuvaldn_str = "H" Then
            msfg1.CellAlignment = wingridCAERPV1.FlexAlignmentConstants.flexAlignRightBottom
        End If
        Exit Sub
errlable:

        Dim valueofunblockconstant As String = Err.Description & Space(10) & "FormatSingleCell"
        msglog(valueofunblockconstant, False, True)
    End Sub
    ''' <summary>
    ''' Deletes every sheet in xlWB except the one named sheetname. The name comparison ignores case
    ''' and surrounding spaces.
    ''' </summary>
    Public Sub DeleteOtherSheetsFromExcel(ByVal sheetname As String, ByRef xlapp As Object, ByRef xlWB As Object)
        On Error GoTo errlable
        Dim i As Integer
        ' Alerts are turned off so Excel does not ask for confirmation on each delete. They are
        ' switched back on both at the end and in the handler.
        xlapp.DisplayAlerts = False
        i = 1
        Do While i <= xlWB.Sheets.count
            If UCase$(Trim$(xlWB.Sheets(i).Name)) = UCase$(Trim$(sheetname)) Then
                ' i advances only past a kept sheet, because deleting a sheet shifts the later
                ' sheets down into index i.
                i = i + 1
            Else
                xlWB.Sheets(i).delete()
            End If
        Loop
        xlapp.DisplayAlerts = True
        Exit Sub
errlable:
        xlapp.DisplayAlerts = True
        Dim valueofunblockconstant As String = Err.Description & Space(10) & "DeleteOtherSheetsFromExcel"
        msglog(valueofunblockconstant, False, True)
    End Sub
    ''' <summary>
    ''' Returns True and shows a message when the constant has an entry "#tag$" for GSTRtag whose
    ''' blocked value is below ay_First_part. Example: a value of "10,msg" with ay_First_part 11
    ''' shows "msg" and returns True. In all other cases, including errors, it returns False.
    ''' </summary>
    Public Function IsEreturn_blocked(ByVal GSTRtag As String) As Boolean
        On Error GoTo errlable
        '2022-08-22 Assessment Year 2023-24 Blocking E-return for FY 2021-22
        Dim blockedfy As String

        Dim ValueOf_Static_Constant As String = GetGlobalConstantValue("ERETURN_HIGHEST_ENABLED_FY", "")
        Dim formatedstring() As String
        Dim ArrLast As Integer
        Dim assyearstr As String
        Dim msgtomake As String
        If InStr(1, ValueOf_Static_Constant, "#" + GSTRtag + "$", CompareMethod.Text) > 0 Then
            ' The entry is expected as "limit,message". A value without a comma makes
            ' formatedstring(1) raise an error, which is logged, and the function returns False.
            ValueOf_Static_Constant = getArgColVal(GSTRtag, ValueOf_Static_Constant)
            formatedstring = Split(ValueOf_Static_Constant, ",")
            If ValueOf_Static_Constant = "" Then ArrLast = -1 Else ArrLast = UBound(formatedstring)
            blockedfy = formatedstring(0)
            assyearstr = formatedstring(1)
            If ay_First_part > Val(blockedfy) Then
                Call MsgWelrezo(assyearstr, "", "", "")
                Return True
            End If
        End If
        Exit Function
errlable:
        Dim valueofunblockconstant As String = Err.Description & Space(10) & "IsEreturn_blocked"
        msglog(valueofunblockconstant, False, True)
    End Function

    ''' <summary>
    ''' Compares the version in client1.reportcolumnorder against Fileversion_Info, both as
    ''' "a.b....c". Parts are compared in order: the part before the first dot, then the part
    ''' between the first two dots, then the part after the last dot. versionminor is set True when
    ''' the client value is lower, and is never set back to False here. Example: with "20.5.3"
    ''' against "20.4.9", the first parts are equal and 4 &lt; 5 gives True. It returns True on
    ''' success; on error the return stays False.
    ''' </summary>
    Public Function getfromfile_version(ByRef tempfversion As String, ByRef client1 As client_info, ByRef versionminor As Boolean, ByRef Fileopened As Byte, ByRef filenum As Integer, ByVal filename As String, ByRef ErrorInPartOfProc_getfromfile As Byte, ByRef aychange As Boolean, ByRef getfromfile As Boolean, ByRef bAsseseeInfoFilled As Boolean, ByRef tflag As Boolean, ByRef MsgString As String) As Boolean
        On Error GoTo errhandler
        Dim uyear As String
        Dim umonth As String
        Dim udate As String
        uyear = Mid$(Fileversion_Info, 1, InStr(1, Fileversion_Info, ".") - 1)
        umonth = Mid$(Fileversion_Info, InStr(1, Fileversion_Info, ".") + 1)
        umonth = Mid$(umonth, 1, InStr(1, umonth, ".") - 1)
        udate = Mid$(Fileversion_Info, InStr(1, Fileversion_Info, ".") + 1)
        udate = Mid$(udate, InStrRev(udate, ".") + 1)

        tempfversion = Mid$(client1.reportcolumnorder, 1, InStr(1, client1.reportcolumnorder, ".") - 1)
        If CDbl(tempfversion) < CDbl(uyear) Then
            versionminor = True
        ElseIf CDbl(tempfversion) = CDbl(uyear) Then
            ' client1 is passed ByRef, so with equal first parts the caller's reportcolumnorder
            ' loses its first part and the following dot, for example "20.4.9" becomes "4.9".
            client1.reportcolumnorder = Mid$(client1.reportcolumnorder, InStr(1, client1.reportcolumnorder, ".") + 1) 'trim $ extra char
            tempfversion = Mid$(client1.reportcolumnorder, 1, InStr(1, client1.reportcolumnorder, ".") - 1)
            If CDbl(tempfversion) < CDbl(umonth) Then
                versionminor = True
            ElseIf CDbl(tempfversion) = CDbl(umonth) Then
                tempfversion = Mid$(client1.reportcolumnorder, InStrRev(client1.reportcolumnorder, ".") + 1)
                If CDbl(tempfversion) < CDbl(udate) Then
                    versionminor = True
                End If
            End If
        End If
        getfromfile_version = True
        Exit Function
errhandler:
        ' The error path clears the shared process flags and PYfileVersion, then closes the file
        ' only if it is marked open and has a nonzero number.
        VCChangePro = 0 : YearChangePro = 0 : UndoEventAvoidMassProcess = 0 : swLoading = 0
        PYfileVersion = ""
        If Fileopened = 1 AndAlso filenum <> 0 Then Call FileClose(filenum)

        ' The remaining error handling and flag updates are passed to getfromfileErrhndlr through
        ' its ByRef arguments.
        Call getfromfileErrhndlr(Err.Description, CStr(Err.Number), filename, ErrorInPartOfProc_getfromfile, aychange, getfromfile, bAsseseeInfoFilled, tflag, MsgString, False)

    End Function

End Module
