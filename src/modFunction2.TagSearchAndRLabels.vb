' Copies element text from an XML string into a grid and sets which renewal and help controls are
' visible. search_tag walks the tags, keeps the backslash path of open elements, and writes each
' element's text into the first matching grid row, using two columns it adds at the right of the
' grid. Rows marked "R" in column 4 take repeated values joined with "^". When search_tag first
' fills such a row it calls XMLrLabelStartEnd to find the surrounding block, and when the block's
' enclosing element closes it calls UpdateRlabels so every row of the block ends up with the same
' number of fields. The grid and progress bar are passed by reference through these calls, and the
' block bounds come back through ByRef arguments; ShowNewFeatureORRenewalLabel is separate and
' only toggles controls on the main forms.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module modFunction2
    ''' <summary>
    ''' Walks strXml from one "&lt;" to the next and keeps tag as the backslash path of open
    ''' elements. For each opening element it looks for a grid row that matches that path and
    ''' itr_num, then writes the element's text into column Cols - 2 and a label into Cols - 1.
    ''' </summary>
    Private Function search_tag(ByRef strXml As String, ByVal start_row As Integer, ByVal End_row As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef PbConv As System.Windows.Forms.ProgressBar, Optional ByRef itr_num As Integer = 0) As String

        On Error GoTo search_tagvb
        Dim result As Boolean
        Dim p As Integer
        Dim e As Integer
        Dim t As String
        Dim tag As String
        Dim str_xmlcontent As String
        Dim first_line As Boolean
        Dim n As Integer
        Dim CompScan As Double
        Dim w As Double
        Dim i, j, qrcol As Integer
        Dim level As Double
        Dim tem_str, tem_str1, labelTag As String
        Dim line_count As Integer
        Dim XMLrTextLabel As Boolean
        Dim XMLrLabelTag As String
        Dim XMLrlabelStartRow As Integer
        Dim Rstartrow, RendRow As Integer

        ' The return value is set here and not changed later, so callers get it on every path, the
        ' error path included.
        search_tag = True
        t = ""
        tag = ""
        str_xmlcontent = ""
        labelTag = ""
        line_count = 1
        XMLrLabelTag = ""
        ' The row search starts here and moves forward: by one row per plain match, or back to the
        ' first row of an "R" block once one is found.
        XMLrlabelStartRow = start_row
        XMLrTextLabel = False
        level = 1
        qrcol = 1

        ' Steps the progress bar once per call and wraps it to 1 at its maximum, since setting
        ' Value above Maximum throws.
        If PbConv.Value < PbConv.Maximum Then
            PbConv.Value = PbConv.Value + 1
        Else
            PbConv.Value = 1
        End If
        If line_count = 0 Then
        End If

        p = 1
        ' p and e bracket the current tag; the loop stops once the ">" found is the last character
        ' of strXml, so a tag ending exactly there is never handled.
        p = InStr(p, strXml, "<")
        e = InStr(p, strXml, ">")
        CompScan = Len(strXml)
        If CompScan > 0 Then


            ' Each call adds its own pair of columns: Cols - 2 for values and Cols - 1 for labels;
            ' every later index into them relies on Cols staying unchanged during the scan.
            msfg.Cols = msfg.Cols + 2

            '---------------------------------------------------------------------------------------------------------------------------------------------------------------------
            'Finding start tag as well as data
            '---------------------------------------------------------------------------------------------------------------------------------------------------------------------
            While e <> CompScan

                ' result turns True only when an opening tag is followed at once by another "<",
                ' so the element has no text of its own and a matching row gets "[EMPTY]", or the
                ' scan ends for STATUS and PAN rows.
                result = False
                str_xmlcontent = ""
                tem_str1 = ""
                If Mid(strXml, p, 2) = "</" Then
                    ' For "</b>" at p, e is p + 3 and Mid returns "b>", so tem_str becomes "<b>",
                    ' the same form the opening branch pushed onto tag.
                    tem_str = "<" & Mid(strXml, p + 2, e - p - 1)
                    w = InStrRev(tem_str, ">")
                    tem_str = Trim(Mid(tem_str, 1, w - 1)) & ">"

                    If XMLrTextLabel = True Then
                        ' When the element enclosing the current "R" block closes, the block's
                        ' rows have had all their repeats, so their "^" counts are evened out and
                        ' the block tracking is reset; only the last segment of XMLrLabelTag,
                        ' after its final "\", is compared.
                        If UCase(tem_str) = UCase(Mid(XMLrLabelTag, InStrRev(XMLrLabelTag, "\") + 1)) Then
                            Call UpdateRlabels(Rstartrow, RendRow, msfg)
                            XMLrTextLabel = False
                            XMLrLabelTag = ""
                        End If
                    End If
                    ' Pops the innermost segment. For tag "<a>\<b>" and closing "<b>", w is 5 and
                    ' tag becomes "<a>"; a segment with attributes, "<b x='1'>", is popped too.
                    ' When w is 2 or less, the path is left unchanged.
                    w = Math.Max(InStrRev(tag, tem_str), InStrRev(tag, Mid(tem_str, 1, Len(tem_str) - 1) & " "))
                    If w > 2 Then
                        tag = Mid(tag, 1, w - 2)
                    End If

                Else
                    ' A comment is skipped by moving p onto its "-->"; the search for the next "<"
                    ' at the bottom of the loop then starts past it.
                    If Mid(strXml, p, 4) = "<!--" Then
                        p = InStr(p + 1, strXml, "-->")
                    Else
                        ' Self-closing elements are neither pushed onto tag nor matched against
                        ' the grid, so rows for them receive no value.
                        If Mid(strXml, e - 1, 2) <> "/>" Then   'Case for <settings/> and <setting />
                            ' Rebuilds the opening tag with outer spaces trimmed and attributes
                            ' kept: "<b x='1' >" gives "<b x='1'>".
                            tem_str = Mid(strXml, p, e - p + 1)
                            w = InStrRev(tem_str, ">")
                            tem_str = Trim(Mid(tem_str, 1, w - 1)) & ">"
                            w = InStrRev(tem_str, "<")
                            tem_str = "<" & RTrim(Mid(tem_str, w + 1))

                            'Taking XML tag
                            If Trim(tag) = "" Then
                                tag = tem_str
                            Else
                                tag = tag & "\" & tem_str
                            End If
                            If Mid(strXml, e + 1, 1) = "<" Then
                                result = True
                            End If

                            'Finding StartTAG In XML
                            For i = XMLrlabelStartRow To End_row
                                ' A row matches when its column 0 text equals tag, its column 2
                                ' value equals itr_num, and its value column is still empty or its
                                ' column 4 holds "R". The For stops at the first match, so rows
                                ' sharing a path and iteration are filled in grid order, one per
                                ' occurrence.
                                If Replace(Trim(msfg.get_TextMatrix(i, 0)), t, labelTag, 1, -1, vbTextCompare) = tag And Val(Trim(msfg.get_TextMatrix(i, 2))) = itr_num And (Trim(msfg.get_TextMatrix(i, msfg.Cols - 2)) = "" Or InStr(1, Trim(msfg.get_TextMatrix(i, 4)), "R", vbTextCompare) > 0) Then
                                    If result = False Then
                                        str_xmlcontent = ""
                                        w = InStr(e + 1, strXml, "<")
                                        ' The text runs from just after ">" to the next "<", so
                                        ' "<a>12</a>" yields "12" with inner spaces kept.
                                        tem_str1 = Mid(strXml, e + 1, w - e - 1)
                                        str_xmlcontent = ""
                                        If UCase(Trim(msfg.get_TextMatrix(i, 1))) = "STATUS" Then
                                            ' A STATUS row is decoded only when labelTag holds a
                                            ' 10-character value, which is the text saved from an
                                            ' earlier PAN row. Its fourth character picks the
                                            ' branch and the element text picks the label, so a
                                            ' fourth character "P" with text "I" gives
                                            ' "Individual"; any other pairing leaves the text
                                            ' empty.
                                            If Len(labelTag) = 10 Then	'->Pan number
                                                ' labelTag is overwritten with that one character,
                                                ' so a later STATUS row is decoded only after
                                                ' another PAN value has been read.
                                                labelTag = UCase(Mid(labelTag, 4, 1))
                                                If labelTag = "C" Then
                                                    If Trim(tem_str1) = "6" Or Trim(tem_str1) = "7" Then
                                                        'Foreign Company
                                                        first_line = True
                                                        tem_str1 = "Domestic Company"
                                                    Else
                                                        tem_str1 = ""
                                                    End If
                                                ElseIf labelTag = "P" Then
                                                    If Trim(tem_str1) = "I" Then
                                                        tem_str1 = "Individual"
                                                    Else
                                                        tem_str1 = ""
                                                    End If
                                                ElseIf labelTag = "H" Then
                                                    If Trim(tem_str1) = "H" Then
                                                        tem_str1 = "HUF"
                                                    Else
                                                        tem_str1 = ""
                                                    End If
                                                ElseIf labelTag = "L" Then
                                                    If Trim(tem_str1) = "2" Then
                                                        tem_str1 = "Local Authority"
                                                    Else
                                                        tem_str1 = ""
                                                    End If
                                                ElseIf labelTag = "J" Then
                                                    If Trim(tem_str1) = "6" Or Trim(tem_str1) = "8" Then
                                                        tem_str1 = "Artificial Juridical Person"
                                                    Else
                                                        tem_str1 = ""
                                                    End If
                                                ElseIf labelTag = "F" And Trim(tem_str1) = "1" Then
                                                    tem_str1 = "Partnership Firm"
                                                ElseIf labelTag = "F" And Trim(tem_str1) = "5" Then
                                                    tem_str1 = "LLP"
                                                ElseIf labelTag = "A" And (Trim(tem_str1) = "3" Or Trim(tem_str1) = "4") Then
                                                    tem_str1 = "Co-operative Society"
                                                ElseIf labelTag = "A" Then
                                                    If Trim(tem_str1) = "6" Or Trim(tem_str1) = "5" Then
                                                        tem_str1 = "AOP\AOP-MMR"
                                                        ' "Multiple Status" goes into the label column in
                                                        ' place of the row's own column 1 label.
                                                        str_xmlcontent = "Multiple Status"
                                                    Else
                                                        tem_str1 = ""
                                                    End If
                                                ElseIf labelTag = "B" Then
                                                    If Trim(tem_str1) = "6" Or Trim(tem_str1) = "5" Then
                                                        tem_str1 = "BOI\BOI-MMR"
                                                        str_xmlcontent = "Multiple Status"
                                                    Else
                                                        tem_str1 = ""
                                                    End If
                                                Else
                                                    tem_str1 = ""
                                                End If
                                            Else
                                                tem_str1 = ""
                                            End If

                                        ElseIf UCase(Trim(msfg.get_TextMatrix(i, 1))) = "DOMESTICCOMPFLG" Then
                                            If UCase(Trim(tem_str1)) = "N" Then
                                                ' Rewrites the first STATUS row between start_row
                                                ' and End_row, not necessarily the one filled in
                                                ' this call; the flag row itself still receives its
                                                ' own text below.
                                                If first_line = True Then
                                                    For j = start_row To End_row
                                                        If UCase(Trim(msfg.get_TextMatrix(j, 1))) = "STATUS" Then
                                                            msfg.set_TextMatrix(j, msfg.Cols - 2, "Foreign Company")
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                            End If

                                        ElseIf Trim(msfg.get_TextMatrix(i, 3)) = "" Or Trim(msfg.get_TextMatrix(i, 3)) = "-" Then
                                            ' Rows with column 3 empty or "-" take their label
                                            ' from column 1, and a label containing "DOB/DOI" has
                                            ' its text reformatted as dd-mm-yyyy.
                                            str_xmlcontent = Trim(msfg.get_TextMatrix(i, 1))
                                            If InStr(1, str_xmlcontent, "DOB/DOI", vbTextCompare) <> 0 Then
                                                tem_str1 = VB6.Format(tem_str1, "dd-mm-yyyy")
                                            End If

                                        ElseIf line_count = 0 Then

                                        End If
                                    End If


                                    ' Only a PAN row that went through the branch above sets
                                    ' str_xmlcontent, so only such a row feeds labelTag for the
                                    ' STATUS decoding.
                                    If UCase(str_xmlcontent) = UCase("PAN") Then
                                        labelTag = tem_str1
                                    End If

                                    ' This conversion runs after the PAN value is captured, so
                                    ' labelTag keeps the text as it appeared in the XML.
                                    tem_str1 = Replace_str(tem_str1, "Xml to normal", False)
                                    ' An empty STATUS or PAN value jumps to L1, which ends the
                                    ' whole scan and leaves later elements unread.
                                    If tem_str1 = "" Then
                                        If UCase(Trim(msfg.get_TextMatrix(i, 1))) = UCase("STATUS") Or UCase(Trim(msfg.get_TextMatrix(i, 1))) = UCase("PAN") Then
                                            qrcol = True
                                            GoTo L1
                                        End If
                                    End If
                                    ' Other empty values are stored as "[EMPTY]", a marker that
                                    ' the "^" joining below and UpdateRlabels remove when more
                                    ' values arrive.
                                    If tem_str1 = "" Then
                                        tem_str1 = "[EMPTY]"
                                    End If
                                    ' For an "R" row, the first match finds its block.
                                    ' XMLrlabelStartRow, passed by reference, becomes the block's
                                    ' first row, so later searches restart there and the same rows
                                    ' can take further repeats.
                                    If InStr(1, Trim(msfg.get_TextMatrix(i, 4)), "R", vbTextCompare) > 0 Then
                                        If XMLrTextLabel = False Then
                                            XMLrLabelStartEnd(i, start_row, End_row, XMLrlabelStartRow, XMLrLabelTag, RendRow, msfg, PbConv)
                                            Rstartrow = XMLrlabelStartRow
                                            XMLrTextLabel = True
                                        End If

                                        ' Repeats are joined with "^" and any "[EMPTY]" is
                                        ' removed, so "[EMPTY]" followed by "x" becomes "^x".
                                        If Trim(msfg.get_TextMatrix(i, msfg.Cols - 2)) = "" Then
                                            msfg.set_TextMatrix(i, msfg.Cols - 2, tem_str1)
                                        Else
                                            msfg.set_TextMatrix(i, msfg.Cols - 2, msfg.get_TextMatrix(i, msfg.Cols - 2) & "^" & tem_str1)
                                            msfg.set_TextMatrix(i, msfg.Cols - 2, Replace(msfg.get_TextMatrix(i, msfg.Cols - 2), "[EMPTY]", "", 1, -1, vbTextCompare))
                                        End If
                                    Else
                                        ' A plain match advances the search start by one row, not
                                        ' to i + 1.
                                        XMLrlabelStartRow = XMLrlabelStartRow + 1
                                        msfg.set_TextMatrix(i, msfg.Cols - 2, tem_str1)
                                    End If
                                    ' The label column takes the special label when one was set,
                                    ' otherwise the row's column 1 text.
                                    If str_xmlcontent <> "" Then
                                        msfg.set_TextMatrix(i, msfg.Cols - 1, str_xmlcontent)
                                    Else
                                        msfg.set_TextMatrix(i, msfg.Cols - 1, msfg.get_TextMatrix(i, 1))
                                    End If
                                    Exit For

                                End If
                            Next

                        End If
                    End If
                End If

                ' Moves to the next "<"; when none is left the loop ends even though e never
                ' reached the end of strXml.
                p = p + 1
                p = InStr(p, strXml, "<")
                If p = 0 Then Exit While
                e = InStr(p, strXml, ">")
            End While
        End If

' Reached both after the loop and from the jump for an empty STATUS or PAN value.
L1:
        If line_count = 0 Then
        End If
        Exit Function

' Errors are logged with the routine name, and the function then returns the value set at its
' start.
search_tagvb:
        msglog(Err.Description & Space(10) & "search_tag", False, True)

    End Function

    ''' <summary>
    ''' Pads the value cells of rows rStartRow to RendRow so each holds as many "^" as the fullest
    ''' one. The first pass finds that maximum and marks blank cells "[EMPTY]", and the second
    ''' appends "^" to shorter cells while removing the marker. For cells "a^b^c", "x" and "", the
    ''' maximum is 2, giving "a^b^c", "x^^" and "^^".
    ''' </summary>
    Private Sub UpdateRlabels(ByRef rStartRow As Integer, ByRef RendRow As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid)

        On Error GoTo L1
        Dim Rlcounter As Integer
        Dim stcounter As Integer
        Dim valcount As Integer

        stcounter = 0
        For Rlcounter = rStartRow To RendRow
            If InStr(1, msfg.get_TextMatrix(Rlcounter, msfg.Cols - 2), "^") > 0 Then
                ' Counts "^" as the length lost by removing them: "a^b^c" is 5 long and 3 without
                ' them, so 2.
                valcount = Len(msfg.get_TextMatrix(Rlcounter, msfg.Cols - 2)) - Len(Replace(msfg.get_TextMatrix(Rlcounter, msfg.Cols - 2), "^", ""))
                If valcount > stcounter Then
                    stcounter = valcount
                End If
                valcount = 0
            Else
                ' Blank cells are marked so they are not left blank when no row has "^"; if
                ' padding follows, the marker is removed again.
                If Trim(msfg.get_TextMatrix(Rlcounter, msfg.Cols - 2)) = "" Then
                    msfg.set_TextMatrix(Rlcounter, msfg.Cols - 2, "[EMPTY]")
                End If
            End If
        Next

        If stcounter > 0 Then
            For Rlcounter = rStartRow To RendRow
                valcount = Len(msfg.get_TextMatrix(Rlcounter, msfg.Cols - 2)) - Len(Replace(msfg.get_TextMatrix(Rlcounter, msfg.Cols - 2), "^", ""))
                If valcount < stcounter Then
                    valcount = stcounter - valcount
                    While valcount > 0
                        msfg.set_TextMatrix(Rlcounter, msfg.Cols - 2, Replace(msfg.get_TextMatrix(Rlcounter, msfg.Cols - 2), "[EMPTY]", "", 1, -1, vbTextCompare) & "^")
                        valcount = valcount - 1
                    End While
                End If
            Next

        End If

        Exit Sub
' On error, cells already padded keep their new text and the rest stay as they were.
L1:
        msglog(Err.Description & Space(10) & "UpdateRlabels", False, True)
    End Sub

    ''' <summary>
    ''' Finds the block of contiguous "R" rows around presentRow that share its parent path. It
    ''' returns the block's first row, that row's parent path and its last row through the ByRef
    ''' arguments. When a scan meets no boundary, the block runs to start_row or End_row.
    ''' </summary>
    Private Sub XMLrLabelStartEnd(ByVal presentRow As Integer, ByVal start_row As Integer, ByVal End_row As Integer, ByRef rStartRow As Integer, ByRef RlabelTag As String, ByRef RendRow As Integer, ByRef msfg As AxwingridCAERPV1.Axwingrid, ByRef PbConv As System.Windows.Forms.ProgressBar)

        On Error GoTo L1
        Dim Rlcounter As Integer
        Dim tempTag As String

        ' tempTag is the path of the row that triggered the search, and every boundary test
        ' compares against it.
        tempTag = msfg.get_TextMatrix(presentRow, 0)
        For Rlcounter = presentRow - 1 To start_row Step -1
            If InStr(1, msfg.get_TextMatrix(Rlcounter, 4), "R", vbTextCompare) > 0 Then
                ' A row ends the block only when neither path contains the other's parent, using a
                ' case-insensitive substring test. For example, "<a>\<b>" and "<a>\<c>" share the
                ' parent "<a>" and stay in one block.
                If InStr(1, tempTag, Mid(msfg.get_TextMatrix(Rlcounter, 0), 1, InStrRev(msfg.get_TextMatrix(Rlcounter, 0), "\") - 1), vbTextCompare) = 0 _
                    And InStr(1, msfg.get_TextMatrix(Rlcounter, 0), Mid(tempTag, 1, InStrRev(tempTag, "\") - 1), vbTextCompare) = 0 Then
                    rStartRow = Rlcounter + 1
                    RlabelTag = Mid(msfg.get_TextMatrix(rStartRow, 0), 1, InStrRev(msfg.get_TextMatrix(rStartRow, 0), "\") - 1)
                    If PbConv.Value < PbConv.Maximum Then
                        PbConv.Value = PbConv.Value + 1
                    Else
                        PbConv.Value = 1
                    End If
                    Exit For
                End If
            Else
                ' A row without "R" also ends the block, which then starts on the row after it.
                rStartRow = Rlcounter + 1
                RlabelTag = Mid(msfg.get_TextMatrix(rStartRow, 0), 1, InStrRev(msfg.get_TextMatrix(rStartRow, 0), "\") - 1)
                Exit For
            End If
        Next
        ' When the backward loop finds no boundary, For leaves Rlcounter at start_row - 1, so the
        ' block starts at start_row. This also covers presentRow equal to start_row, where the
        ' loop body never runs.
        If Rlcounter < start_row Then
            rStartRow = start_row
            RlabelTag = Mid(msfg.get_TextMatrix(start_row, 0), 1, InStrRev(msfg.get_TextMatrix(start_row, 0), "\") - 1)
        End If

        ' RendRow defaults to End_row; the forward scan includes presentRow itself, which contains
        ' its own parent and so never counts as a boundary.
        RendRow = End_row
        For Rlcounter = presentRow To End_row
            If InStr(1, msfg.get_TextMatrix(Rlcounter, 4), "R", vbTextCompare) > 0 Then
                If InStr(1, tempTag, Mid(msfg.get_TextMatrix(Rlcounter, 0), 1, InStrRev(msfg.get_TextMatrix(Rlcounter, 0), "\") - 1), vbTextCompare) = 0 _
                    And InStr(1, msfg.get_TextMatrix(Rlcounter, 0), Mid(tempTag, 1, InStrRev(tempTag, "\") - 1), vbTextCompare) = 0 Then
                    RendRow = Rlcounter - 1
                    Exit For
                End If
            Else
                RendRow = Rlcounter - 1
                Exit For
            End If
        Next
        Exit Sub
L1:
        msglog(Err.Description & Space(10) & "XMLrLabelStartEnd", False, True)
    End Sub

    ''' <summary>
    ''' Every control starts hidden, and the renewal label is decided first. The help link is
    ''' considered only when the renewal label stays hidden, so the two are never shown together by
    ''' this routine.
    ''' </summary>
    Public Sub ShowNewFeatureORRenewalLabel()
        On Error GoTo L1
        frmmain.ShReg.Visible = False
        frmmain.lbl78reg.Visible = False
        frmmain.lbl78reg.Text = "Renew now"
        frmmain.ShXml.Visible = False
        frmmain.lblxmlhelp.Visible = False
        Dim iGSTNum As Byte

        ' The renewal label needs BigFirmLic and BigFirmType both 0, a return of 1 from
        ' IsRenewal_applicable, and blnClosingDate False after that call. A showSendPayDetOnly of
        ' 0 calls GetCustType first, and a value of 1 keeps the label hidden.
        If BigFirmLic = 0 And BigFirmType = 0 Then
            Dim blnClosingDate As Boolean
            If IsRenewal_applicable(False, blnClosingDate) = 1 Then
                If blnClosingDate = False Then
                    If showSendPayDetOnly = 0 Then
                        GetCustType(frmmain.Label1(13).Text, "", "", "", "", "", "", False, "", "", False, "")
                    End If
                    If showSendPayDetOnly <> 1 Then
                        frmmain.ShReg.Visible = True
                        frmmain.lbl78reg.Visible = True
                    End If
                End If
            End If
        End If

        If frmmain.lbl78reg.Visible = False Then

            ' The constant read depends on GST_Software; its value, taken through Val into a Byte,
            ' must be 0 for the help link to be shown.
            If GST_Software = 1 Then
                iGSTNum = Val(GetGlobalConstantValue("NewfeatPdf_GST", ""))
            Else
                iGSTNum = Val(GetGlobalConstantValue("NewfeatPdf", ""))
            End If

            If iGSTNum = 0 Then
                ' Even then the link stays hidden when UnRegister is True and Label1(13) is empty.
                If UnRegister = True And frmmain.Label1(13).Text = "" Then
                    frmmain.ShXml.Visible = False
                    frmmain.lblxmlhelp.Visible = False
                Else
                    frmmain.ShXml.Visible = True
                    frmmain.lblxmlhelp.Visible = True
                End If
            End If
        End If

        Call GetYourInfoDetails("", "", True, "")

        ' The customer-details menu item is hidden only when Label1(13), custinforowid and
        ' Tdscustinforowid are all empty; nothing here makes it visible again.
        If frmmain.Label1(13).Text = "" And custinforowid = "" And Tdscustinforowid = "" Then
            MDIItax.mnuHelpArray(menu_index(MDIItax.mnuHelpArray, "UPD_CUST_DET")).Visible = False
        End If

        ' Needs a return of 2, a server license count above 1 and a non-blank Label1(13). Then
        ' REGONLINE is hidden, and ADD_LICENSE is shown only for a server license; with a big-firm
        ' license or type, CheckAppOpenedInstalledPC must also return True.
        If IsRenewal_applicable(True, False) = 2 And CommonObj.get_ServerLicCount_InDll() > 1 And Not Trim(frmmain.Label1(13).Text) = "" Then
            If ((BigFirmLic > 0 Or BigFirmType > 0) And (IsServerLic = 1 And frmSplash.CheckAppOpenedInstalledPC())) Or (IsServerLic = 1 And BigFirmLic = 0 And BigFirmType = 0) Then
                MDIItax.mnuHelpArray(menu_index(MDIItax.mnuHelpArray, "ADD_LICENSE")).Visible = True
            End If
            MDIItax.mnuHelpArray(menu_index(MDIItax.mnuHelpArray, "REGONLINE")).Visible = False
        End If
        Exit Sub
' An error logs the routine name and skips the remaining changes, so controls keep whatever state
' was set before it.
L1:
        msglog(Err.Description & Space(10) & "ShowNewFeatureORRenewalLabel", False, True)
    End Sub
End Module
