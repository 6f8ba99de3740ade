' Loads saved values from the template grid msfgtemp into the live form grid msfg1. The rows used
' are either the msfgtemp block whose key column matches msfg1's row 0 key or, when perm_info is
' set, every msfgtemp row. Each live row with a category list in column 11 is paired with one
' template row by column 8, or by column 14 for repeating-group rows (column 9 = "0"); template
' entries for a group also add live rows through addrow. Listed cells are copied, their
' input/output kind is matched to the template, and processformula reruns, deferred while
' following rows share the same column 21 value. Checkbox rows, linked-category rows (column 7
' only) and a last processformulasub pass over rows whose id contains "+" come after the main
' loop; rowsel is set to the current row before each addrow and processformula call.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports AxwingridCAERPV1
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Module modFunction2

    ''' <summary>
    ''' frm is late bound and is only used as frm.msfg_fbt, when a template column 17 contains "+";
    ''' leaving it Nothing in that case raises an error that goes to the handler.
    ''' </summary>
    Public Sub form1_getrowsofcategory(ByVal msfg1 As Axwingrid, ByRef msfgtemp As Axwingrid, Optional ByRef perm_info As Boolean = False, _
     Optional ByRef frm As Object = Nothing)
        ' Any error jumps to form1_getrows_err, which logs it and ends the Sub, so the live rows
        ' after the failing one are left unprocessed.
        On Error GoTo form1_getrows_err
        Dim loopvar As Integer
        Dim maxloop As Integer
        Dim i As Integer
        Dim flg As Boolean
        Dim sls() As Integer
        Dim chckmaxinp As Boolean
        Dim maxinp As Boolean
        Dim cmb, procstr As String
        Dim declrelblerow As Integer
        Dim PrevIOvalue, CurIOvalue As String
        Dim copyrowvalue As Boolean
        Dim tempvar As String
        Dim rowflags, linkedcat As String
        Dim unit As Byte
        Dim lastcol As Boolean
        Dim prevprint As String
        Dim prevpin As Byte
        Dim chkrowid As Boolean
        Dim twovaluestr As Byte
        Dim cmbtemp, catcd As Integer
        Dim getactualvalue As Short
        Dim previdchk As String
        Dim ct2, cat, actcd, idno As String
        Dim FetchedValue, SlNoCntchk, CurImportedSlNoCnt As Integer
        Dim firstrow As Integer
        Dim lvl, lvltemp As Short
        Dim lvlact As Byte
        Dim ValuesString, ValuesString_act As String
        Dim firstcolchk, importchk As Boolean
        Dim tmp1, tmp2 As Integer
        Dim tmp3, tmp4 As String
        Dim Count1, StartPos As Integer, CurrentStartPos, CurrentEndPos As Integer, rowchk As Integer
        Dim tmp5 As Integer
        Dim XMLHtmlLink As String
        Dim refreshgrid As Boolean
        Dim chklvl As Short
        Dim proclist(20) As Integer
        Dim form1queryno, form1redraw, chkredraw As Boolean
        Dim par_action As Byte
        Dim title, linkfilename As String

        ct2 = ""
        XMLHtmlLink = ""
        ' Kept so the error handler can restore Redraw if an error occurs while the checkbox
        ' branch has it turned off.
        form1redraw = msfg1.Redraw
        tempvar = UCase(Trim(msfg1.get_TextMatrix(0, KEY_NOTIFY)))
        If Not perm_info Then
            tmp5 = -1
            tmp2 = -1
            ' Finds the block of template rows whose key column equals the form's key in row 0.
            ' tmp5 becomes the first match. tmp2 becomes the block's last row, which is the
            ' last grid row when the block runs to the end. The scans below run from tmp5 to tmp2
            ' inclusive.
            For Count1 = 0 To msfgtemp.Rows - 1
                If tmp5 = -1 Then
                    If UCase(Trim(msfgtemp.get_TextMatrix(Count1, KEY_NOTIFY))) = tempvar Then
                        tmp5 = Count1
                    End If
                Else
                    If UCase(Trim(msfgtemp.get_TextMatrix(Count1, KEY_NOTIFY))) <> tempvar Then
                        tmp2 = Count1 - 1
                        Exit For
                    End If
                End If
            Next
            ' No template row carries this form's key, so the grid is left unchanged.
            If tmp5 = -1 Then Exit Sub
            If tmp2 = -1 Then tmp2 = msfgtemp.Rows - 1
            If tmp5 < msfgtemp.Rows - 1 AndAlso Val(Trim(msfgtemp.get_TextMatrix(tmp5 + 1, 0))) = 1 Then msfg1.set_TextMatrix(1, 0, msfgtemp.get_TextMatrix(tmp5 + 1, 0))
        Else
            tmp5 = 0
            tmp2 = msfgtemp.Rows - 1
            ' Only for the 2017 year with the previous year's permanent info loaded: putting "2"
            ' in column 12 of that row puts category 2 in the list that makes its copy depend on
            ' IsIOCell.
            If filemodule.ay_First_part = 2017 And filemodule.PrevYear_PermInfo_Loaded = 1 Then
                rowchk = searchforindex(msfgtemp, "1.01.01.00.00.00", 0, 0, False, 0, "")
                If rowchk > 0 Then msfgtemp.set_TextMatrix(rowchk, 12, "2")
            End If
        End If
        firstrow = tmp5
        ' loopvar starts at 0 and msfg1.Rows is read again on each pass, so rows that addrow
        ' inserts are visited too; the last grid row is never processed itself and only serves as
        ' the "next row" for the checks on column 21.
        Do While loopvar < msfg1.Rows - 1
            cat = Trim(msfg1.get_TextMatrix(loopvar, 11))
            rowflags = msfg1.get_TextMatrix(loopvar, 10)
            If (cat <> "-") And (cat <> "") Then
                actcd = Trim(msfg1.get_TextMatrix(loopvar, 8))
                lvlact = 0
                ' Each row starts its template scan at the start of the block again, unless the
                ' group case below moves it forward.
                tmp5 = firstrow
                ' Column 9 = "0" marks a repeating-group row: it is matched by the group id in
                ' column 14, not by the code in column 8.
                If msfg1.get_TextMatrix(loopvar, 9) = "0" Then
                    lvlact = 1
                    actcd = Trim(msfg1.get_TextMatrix(loopvar, 14))
                    ' Count1 still holds the template row that matched the previous live row, so a
                    ' second row of the same group resumes at the next template row instead of
                    ' matching the first entry again.
                    If (Trim(msfg1.get_TextMatrix(loopvar, 14)) = Trim(msfg1.get_TextMatrix(loopvar - 1, 14))) AndAlso (msfg1.get_TextMatrix(loopvar - 1, 9) = "0") Then
                        tmp5 = Count1 + 1
                    End If
                End If
                refreshgrid = False
                For Count1 = tmp5 To tmp2
                    importchk = False
                    If lvlact = 0 Then
                        If Trim(msfgtemp.get_TextMatrix(Count1, 8)) = actcd Then
                            importchk = True
                        End If
                    Else
                        If (Trim(msfgtemp.get_TextMatrix(Count1, 14)) = actcd) And (msfgtemp.get_TextMatrix(Count1, 9) = "0") Then
                            importchk = True
                        End If
                    End If
                    If importchk Then
                        idno = msfg1.get_TextMatrix(loopvar, 0)
                        ' An id with "+" must equal the template's column 0 exactly; when it
                        ' doesn't, the scan goes on to later template rows instead of stopping.
                        If InStr(1, idno, "+") = 0 Or Trim(msfgtemp.get_TextMatrix(Count1, 0)) = Trim(idno) Then
                            chkrowid = False
                            ' chkrowid marks a template row that closes its repeating group: the
                            ' next row has another column 14 value, or Count1 + 1 is at or past the
                            ' last row index. Such a row copies nothing and only runs the pending
                            ' formula check.
                            If msfgtemp.get_TextMatrix(Count1, 9) = "0" Then
                                If Count1 + 1 < msfgtemp.Rows - 1 Then
                                    If Trim(msfgtemp.get_TextMatrix(Count1, 14)) <> Trim(msfgtemp.get_TextMatrix(Count1 + 1, 14)) Then
                                        chkrowid = True
                                    End If
                                Else
                                    chkrowid = True
                                End If
                            End If
                            If Not chkrowid Then
                                If Trim(msfg1.get_TextMatrix(loopvar, 9)) = "0" Then
                                    ' Adds one live row for the next group entry and writes this
                                    ' template row's id into it at loopvar + 1, which the main
                                    ' loop visits on its next pass.
                                    rowsel = loopvar
                                    If InStr(1, msfgtemp.get_TextMatrix(Count1, 0), "+") > 0 Then
                                        addrow(msfg1, 0, True, False, False)
                                    Else
                                        addrow(msfg1, 0, False, False, False)
                                    End If
                                    msfg1.set_TextMatrix(loopvar + 1, 0, msfgtemp.get_TextMatrix(Count1, 0))
                                    If InStr(1, msfg1.get_TextMatrix(rowsel, 19), "F") > 0 Then gen_SlNo(msfg1, msfg1.get_TextMatrix(rowsel, 14), 1)
                                    If (msfgtemp.get_TextMatrix(Count1, 17) <> "-") And (msfgtemp.get_TextMatrix(Count1, 17) <> "") Then
                                        msfg1.set_TextMatrix(loopvar, 17, msfgtemp.get_TextMatrix(Count1, 17))
                                        ' In the 2021 year a column 17 value that contains
                                        ' "%S%PINCODE%M%" (case-insensitive) is cleared, while
                                        ' column 15 is still copied.
                                        If filemodule.ay_First_part = 2021 Then
                                            If InStr(1, msfg1.get_TextMatrix(loopvar, 17), "%S%PINCODE%M%", CompareMethod.Text) > 0 Then
                                                msfg1.set_TextMatrix(loopvar, 17, "")
                                            End If
                                        End If
                                        msfg1.set_TextMatrix(loopvar, 15, msfgtemp.get_TextMatrix(Count1, 15))
                                    End If
                                End If
                                ' Both lists get a leading comma so each token can be found as
                                ' ",n," once another comma is added around the template list.
                                ValuesString = "," & Trim(msfgtemp.get_TextMatrix(Count1, 11))
                                ValuesString_act = "," & cat
                                StartPos = 1
                                cmbtemp = 1
                                FetchedValue = Len(ValuesString_act)
                                ' The loop jumps from comma to comma: for cat "3,40" the string is
                                ' ",3,40" (length 5); i = 1 gives token 3 (positions 2..2), then i
                                ' becomes 3 and gives token 40 (positions 4..5), then i becomes 6
                                ' and the loop ends.
                                For i = StartPos To FetchedValue
                                    CurrentStartPos = InStr(i, ValuesString_act, ",") + 1
                                    CurrentEndPos = InStr(CurrentStartPos, ValuesString_act, ",")
                                    If CurrentEndPos = 0 Then
                                        CurrentEndPos = FetchedValue + 1
                                    End If
                                    ' CShort throws on a token that isn't a number, for example an
                                    ' empty one from "3,,40", and that goes to the error handler.
                                    catcd = CShort(Trim(Mid(ValuesString_act, CurrentStartPos, CurrentEndPos - CurrentStartPos)))
                                    ' A category is applied only if the template row lists it too,
                                    ' so cells in only one of the two lists are left as they are.
                                    If InStr(1, "," & ValuesString & ",", "," & catcd & ",", CompareMethod.Binary) > 0 Then
                                        previdchk = "-"
                                        PrevIOvalue = "-"
                                        If catcd = 1 Then
                                            ' When catcd is absent from the template's column 12
                                            ' list, the value is copied without condition and
                                            ' marked final; when present, it is copied only if
                                            ' IsIOCell on the template reports it as an input
                                            ' ("I").
                                            If InStr(1, "," & msfgtemp.get_TextMatrix(Count1, 12) & ",", "," & catcd & ",") = 0 Then
                                                If Trim(msfg1.get_TextMatrix(loopvar, catcd)) <> Trim(msfgtemp.get_TextMatrix(Count1, catcd)) Then refreshgrid = True
                                                msfg1.set_TextMatrix(loopvar, catcd, msfgtemp.get_TextMatrix(Count1, catcd))
                                                makeinputfinal(msfg1, loopvar, catcd, "form1_getrowsofcategory1")
                                                previdchk = "I"
                                            Else
                                                ' previdchk is reset to "-" above and tested for "I"
                                                ' after this call, so a template cell that IsIOCell
                                                ' doesn't report as "I" is not copied.
                                                If IsIOCell(msfgtemp, Count1, catcd, previdchk, "", "", "", "", "") = True Then
                                                    If previdchk = "I" Then
                                                        If Trim(msfg1.get_TextMatrix(loopvar, catcd)) <> Trim(msfgtemp.get_TextMatrix(Count1, catcd)) Then refreshgrid = True
                                                        msfg1.set_TextMatrix(loopvar, catcd, msfgtemp.get_TextMatrix(Count1, catcd))
                                                    End If
                                                End If
                                            End If
                                            If previdchk = "I" Then
                                                If IsIOCell(msfg1, loopvar, catcd, PrevIOvalue, "", "", "", "", "") = True Then
                                                    If PrevIOvalue <> previdchk Then
                                                        ' AvoidIOProcessFormula is set to 1 only while the
                                                        ' live cell is switched to the template's kind, and
                                                        ' its prior value is restored afterwards.
                                                        prevpin = AvoidIOProcessFormula
                                                        AvoidIOProcessFormula = 1
                                                        convert_IO_Click_event(msfg1, loopvar, catcd, previdchk, False, "")
                                                        AvoidIOProcessFormula = prevpin
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' Live columns above 35 read the template column 14 to
                                            ' the left: catcd 40 copies template column 26. The
                                            ' rest of this branch follows the same steps as the
                                            ' catcd = 1 and general branches.
                                            If catcd > 35 Then
                                                If InStr(1, "," & msfgtemp.get_TextMatrix(Count1, 12) & ",", "," & catcd & ",") = 0 Then
                                                    If Trim(msfg1.get_TextMatrix(loopvar, catcd)) <> Trim(msfgtemp.get_TextMatrix(Count1, catcd - 14)) Then refreshgrid = True
                                                    msfg1.set_TextMatrix(loopvar, catcd, msfgtemp.get_TextMatrix(Count1, catcd - 14))
                                                    makeinputfinal(msfg1, loopvar, catcd, "form1_getrowsofcategory2")
                                                    previdchk = "I"
                                                Else
                                                    If IsIOCell(msfgtemp, Count1, catcd, previdchk, "", "", "", "", "") = True Then
                                                        If previdchk = "I" Then
                                                            If Trim(msfg1.get_TextMatrix(loopvar, catcd)) <> Trim(msfgtemp.get_TextMatrix(Count1, catcd - 14)) Then refreshgrid = True
                                                            msfg1.set_TextMatrix(loopvar, catcd, msfgtemp.get_TextMatrix(Count1, catcd - 14))
                                                        End If
                                                    End If
                                                End If
                                                If previdchk = "I" Then
                                                    If IsIOCell(msfg1, loopvar, catcd, PrevIOvalue, "", "", "", "", "") = True Then
                                                        If PrevIOvalue <> previdchk Then
                                                            prevpin = AvoidIOProcessFormula
                                                            AvoidIOProcessFormula = 1
                                                            convert_IO_Click_event(msfg1, loopvar, catcd, previdchk, False, "")
                                                            AvoidIOProcessFormula = prevpin
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                If InStr(1, "," & msfgtemp.get_TextMatrix(Count1, 12) & ",", "," & catcd & ",") = 0 Then
                                                    If Trim(msfg1.get_TextMatrix(loopvar, catcd)) <> Trim(msfgtemp.get_TextMatrix(Count1, catcd)) Then refreshgrid = True
                                                    msfg1.set_TextMatrix(loopvar, catcd, msfgtemp.get_TextMatrix(Count1, catcd))
                                                    makeinputfinal(msfg1, loopvar, catcd, "form1_getrowsofcategory3")
                                                    previdchk = "I"
                                                Else
                                                    If IsIOCell(msfgtemp, Count1, catcd, previdchk, "", "", "", "", "") = True Then
                                                        If previdchk = "I" Then
                                                            If Trim(msfg1.get_TextMatrix(loopvar, catcd)) <> Trim(msfgtemp.get_TextMatrix(Count1, catcd)) Then refreshgrid = True
                                                            msfg1.set_TextMatrix(loopvar, catcd, msfgtemp.get_TextMatrix(Count1, catcd))
                                                        End If
                                                    End If
                                                End If
                                                If previdchk = "I" Then
                                                    If IsIOCell(msfg1, loopvar, catcd, PrevIOvalue, "", "", "", "", "") = True Then
                                                        If PrevIOvalue <> previdchk Then
                                                            prevpin = AvoidIOProcessFormula
                                                            AvoidIOProcessFormula = 1
                                                            convert_IO_Click_event(msfg1, loopvar, catcd, previdchk, False, "")
                                                            AvoidIOProcessFormula = prevpin
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    If CurrentEndPos = 0 Then Exit For
                                    ' Setting i to the position before the token's closing comma
                                    ' makes Next land on that comma, so the following InStr starts
                                    ' the next token.
                                    StartPos = CurrentEndPos - 1
                                    i = StartPos
                                    cmbtemp = cmbtemp + 1
                                Next

                                ' Saved checkbox states ("±C±" in template column 20) are applied
                                ' only to live rows flagged "C", and doing so counts as a change
                                ' that needs formula revalidation.
                                If InStr(1, msfgtemp.get_TextMatrix(Count1, 20), "±C±") > 0 And InStr(1, rowflags, "C") > 0 Then
                                    FillSavedChkVal(msfg1, loopvar, msfgtemp.get_TextMatrix(Count1, 20))
                                    refreshgrid = True
                                End If
                                ' Runs for every matched non-closing row, whether or not any cell
                                ' changed.
                                FillSavedDefaultListId(msfg1, loopvar, msfgtemp.get_TextMatrix(Count1, 20))
                                If refreshgrid Then
                                    If InStr(1, idno, "+") > 0 Then
                                        Inpvaldn_basedonFormula(msfg1, loopvar, True, True, True, -1, "")
                                    Else
                                        Inpvaldn_basedonFormula(msfg1, loopvar, True, False, True, -1, "")
                                    End If
                                End If
                                ' chckmaxinp is not reset between rows: after a changed row whose
                                ' next row has the same column 21 value and its own categories,
                                ' processformula is put off until the last row of that run. For
                                ' example, changed rows 5 and 6 share column 21 and row 7 differs,
                                ' so row 5 only sets chckmaxinp and row 6 runs processformula.
                                maxinp = False
                                If refreshgrid Then
                                    cmb = Trim(msfg1.get_TextMatrix(loopvar + 1, 11))
                                    procstr = msfg1.get_TextMatrix(loopvar, 12)
                                    twovaluestr = 0
                                    If (msfg1.get_TextMatrix(loopvar, 21) = msfg1.get_TextMatrix(loopvar + 1, 21)) And (cmb <> "-") And (cmb <> "") Then
                                        twovaluestr = 1
                                    End If
                                    If twovaluestr = 1 Then
                                        If Trim(procstr) = "" Or Trim(procstr) = "-" Then
                                            chckmaxinp = True
                                        Else
                                            If Not CheckCurRowHasOutput(msfg1, loopvar, procstr) Then
                                                chckmaxinp = True
                                            Else
                                                ' Rows with a formula list that already has output
                                                ' get processformula now, with different flags, and
                                                ' the final run is still put off.
                                                chckmaxinp = True
                                                rowsel = loopvar
                                                processformula(msfg1, loopvar, True, True, False, False, False, False, "", 0)
                                            End If
                                        End If
                                    Else
                                        maxinp = True
                                    End If
                                Else
                                    ' Unchanged row: a put-off formula run is done once the next
                                    ' row starts another column 21 value.
                                    If chckmaxinp Then
                                        If (msfg1.get_TextMatrix(loopvar, 21) <> msfg1.get_TextMatrix(loopvar + 1, 21)) Then
                                            chckmaxinp = False
                                            maxinp = True
                                        End If
                                    End If
                                End If

                                If maxinp Then
                                    rowsel = loopvar
                                    processformula(msfg1, loopvar, False, False, False, False, False, False, "", 0)
                                End If
                            Else
                                ' Closing rows of a group copy nothing but still finish any
                                ' formula run that was put off.
                                maxinp = False
                                If chckmaxinp Then
                                    If (msfg1.get_TextMatrix(loopvar, 21) <> msfg1.get_TextMatrix(loopvar + 1, 21)) Then
                                        chckmaxinp = False
                                        maxinp = True
                                    End If
                                End If
                                If maxinp Then
                                    rowsel = loopvar
                                    processformula(msfg1, loopvar, False, False, False, False, False, False, "", 0)
                                End If
                            End If

                            ' When template column 17 contains "+" and the live row already has a
                            ' column 17 value, that value is replaced by the template's and its
                            ' subwindow is rebuilt from the template data.
                            If InStr(1, msfgtemp.get_TextMatrix(Count1, 17), "+") > 0 Then
                                procstr = msfg1.get_TextMatrix(loopvar, 17)
                                If procstr <> "" And procstr <> "-" Then
                                    procstr = msfgtemp.get_TextMatrix(Count1, 17)
                                    msfg1.set_TextMatrix(loopvar, 17, procstr)
                                    update_imported_to_1strow_reqd(Count1, procstr, msfgtemp, XMLHtmlLink)
                                    create_form1_subwindow(Trim(procstr), msfg1, loopvar, frm.msfg_fbt, XMLHtmlLink)
                                    GetUpdateBatchFromGrid(Count1, procstr, msfgtemp, msfg1)
                                End If
                            End If
                            ' Only the first template row that passes the id check is used for
                            ' each live row.
                            Exit For
                        End If
                    End If
                Next
            Else
                ' Rows without a category list but flagged "C" only get their saved checkbox
                ' states from the first template row with the same column 8 code, followed by a
                ' formula run.
                If (InStr(1, rowflags, "C") > 0) Then
                    actcd = Trim(msfg1.get_TextMatrix(loopvar, 8))
                    ' *********** Check Box Case *********** Start
                    If filemodule.ay_First_part >= 2022 Then
                        chkredraw = msfg1.Redraw
                        msfg1.Redraw = False
                    End If
                    For Count1 = tmp5 To tmp2
                        If Trim(msfgtemp.get_TextMatrix(Count1, 8)) = actcd Then
                            ValuesString = msfgtemp.get_TextMatrix(Count1, 20)
                            FillSavedChkVal(msfg1, loopvar, ValuesString)
                            rowsel = loopvar
                            processformula(msfg1, loopvar, False, False, False, False, False, False, "", 0)
                            Exit For
                        End If
                    Next
                    If filemodule.ay_First_part >= 2022 Then
                        msfg1.Redraw = chkredraw
                    End If
                    ' *********** Check Box Case *********** End
                End If
            End If
            ' A linked-category row ("L" flag, column 9 = "*") takes the category text after "L"
            ' up to an optional "ÿ": rowflags "L12ÿX" gives "12".
            If InStr(1, UCase(rowflags), "L") > 0 And msfg1.get_TextMatrix(loopvar, 9) = "*" Then
                linkedcat = Mid(rowflags, InStr(1, UCase(rowflags), "L") + 1)
                If InStr(1, linkedcat, "ÿ") > 0 Then
                    linkedcat = Mid(linkedcat, 1, InStr(1, linkedcat, "ÿ") - 1)
                End If
                tmp1 = searchforcategory(msfg1, linkedcat, loopvar + 1, 0, "")
                declrelblerow = searchforcategory(msfgtemp, linkedcat, 0, 0, "")
                ' Walks the template rows of the linked category in order and, for each, looks for
                ' the next live row of that category with the same column 8 code and copies only
                ' column 7; both walks stop at the first row of another category.
                For Count1 = declrelblerow To msfgtemp.Rows - 1
                    If msfgtemp.get_TextMatrix(Count1, 14) = linkedcat Then
                        For i = tmp1 To msfg1.Rows - 1
                            If msfg1.get_TextMatrix(i, 14) = linkedcat Then
                                If msfg1.get_TextMatrix(i, 8) = msfgtemp.get_TextMatrix(Count1, 8) Then
                                    msfg1.set_TextMatrix(i, 7, msfgtemp.get_TextMatrix(Count1, 7))
                                    ' The live search goes on after the matched row, so matches
                                    ' stay in template order.
                                    tmp1 = i + 1
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If
                        Next i
                    Else
                        Exit For
                    End If
                Next Count1
            End If
            loopvar = loopvar + 1
        Loop
        ' processformulasub runs once per run of equal "+" ids: ids "3+", "3+", "4+" run it on the
        ' first "3+" row and the "4+" row. Rows without "+" in between don't reset ct2.
        For i = 0 To msfg1.Rows - 1
            If InStr(1, msfg1.get_TextMatrix(i, 0), "+") > 0 Then
                If ct2 <> msfg1.get_TextMatrix(i, 0) Then
                    ct2 = msfg1.get_TextMatrix(i, 0)
                    processformulasub(msfg1, i, False)
                End If
            End If
        Next
ExitProc:
        Array.Clear(proclist, 0, proclist.Length)
        Exit Sub

' Redraw is restored from the value saved on entry, for the same years that the checkbox branch
' switches it off.
form1_getrows_err:
        If filemodule.ay_First_part >= 2022 Then
            msfg1.Redraw = form1redraw
        End If
        ' The log gets the form key from row 0 and the last IO kinds read, then the Sub ends with
        ' no Resume.
        SpecialErrorMsgLog((Err.Description), "form1_getrowsofcategory", "windowname=" & tempvar & ",PrevIOvalue=" & previdchk & ",CurIOvalue=" & PrevIOvalue, msfg1, True, False, False, False, -1)
    End Sub

End Module
