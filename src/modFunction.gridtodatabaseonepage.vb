' Copies one grid's header cells and chosen detail rows into two report tables through the shared
' connection conRpt. First it empties assesseeinfo and writes one record built from row 0: name,
' an address made of cleaned lines plus a foot line of city, PIN or ZIP and country, then status
' and formula results. Then it empties reportmorecolumns and report and appends one row for each
' grid row from 20 to Rows - 2 whose column 31 formula gives UNHIDE. printflag ends as 1 on
' success or 2 after an error is logged, so callers can check it afterwards.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports WorddLib
Imports ADODB
Imports Microsoft.VisualBasic.FileIO

Partial Module modFunction

    Public Sub gridtodatabaseonepage(ByVal msfg1 As AxwingridCAERPV1.Axwingrid)
        ' Any error jumps to l0. Records already updated stay written, and the recordset is closed
        ' there.
        On Error GoTo l0

        Dim temparr() As String
        Dim addressstr As String
        Dim templine As Integer
        Dim usrrec As ADODB.Recordset
        Dim address As String = ""
        Dim address1 As String = ""
        Dim fname As String
        Dim first2 As Boolean
        Dim int1 As Integer
        Dim fieldcap As String = ""
        Dim underline As String = ""
        Dim address2 As String = ""
        Dim Post As String = ""
        Dim State As String
        Dim pin As String
        Dim Strcity As String = ""
        Dim StrCountry As String
        Dim strcountryname As String
        Dim Strpin As String
        Dim addressfoot As String
        Dim row As Integer
        Dim fieldseq As String
        Dim fieldname As String
        Dim col1 As String
        Dim spaceinoneline As String = "", col3 As String
        Dim col2 As String
        Dim TMPSTR As String = ""
        Dim col5 As String
        Dim col4 As String
        Dim strfieldno As String
        Dim strout As String
        Dim etrweb_str As String

        ' A client-side cursor is opened on the table before it is emptied, and AddNew then adds
        ' the single header record. Clearing first keeps assesseeinfo at one record per call.
        usrrec = New ADODB.Recordset()
        usrrec.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        usrrec.Open("assesseeinfo", conRpt, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable)
        conRpt.Execute("delete from assesseeinfo")
        usrrec.AddNew()

        usrrec.Fields("Name").Value = Trim(msfg1.TextMatrix(0, 1))
        fname = Trim(msfg1.TextMatrix(0, 5)) 'REMOVE BLANK LINES IN ADDRESS


        ' Every CR becomes LF, so CRLF, CR and LF all split on one separator. A CRLF turns into
        ' two LFs and leaves an empty element, which the loop drops: "A"&vbCrLf&"B" gives
        ' {"A","","B"}.
        fname = Replace(fname, vbCr, vbLf)
        temparr = Split(fname, vbLf)
        ' A templine of -1 makes the loop below run zero times for an empty cell.
        If fname = "" Then
            templine = -1
        Else
            templine = UBound(temparr)
        End If

        For int1 = LBound(temparr) To templine
            ' Lines that are blank or only spaces are skipped. The first kept line starts address
            ' and later ones are joined with CRLF, so {"A","","B"} becomes "A"&vbCrLf&"B".
            If Trim(temparr(int1)) <> "" Then
                If Trim(address) = "" Then
                    address = address & temparr(int1)
                Else
                    address = address & vbCrLf & temparr(int1)
                End If
            End If
        Next

        fname = address
        fname = Trim(fname)
        ' The cleaned text is written back into the grid cell, so the grid itself changes.
        msfg1.TextMatrix(0, 5) = fname
        ' END HERE
        If ay_First_part >= "2050" Then
            ' After this call the address is rebuilt as three lines from address1, Strcity,
            ' address2 and Post: address1 and Strcity joined by a comma, then address2, then Post.
            Newusr_AddressSplit_Upto2324(address, address1, Strcity, address2, Post, 1) '***29.07.2022
            address = ""
            fname = ""
            address = address1 & "," & Strcity & vbCrLf & address2 & vbCrLf & Post
            fname = address
        Else
            ' For values from "2024" up to "2050", cell (3,28) is added as one more line of the
            ' cleaned address.
            If ay_First_part >= "2024" Then
                fname = fname & vbCrLf & Trim(msfg1.TextMatrix(3, 28))
            End If
        End If

        ' Outside India the country and zip come from global formulas. Country "X" with zip "123"
        ' gives "X - 123". Zip only gives "ZIP: 123", and country only gives "X".
        If UCase(Trim(msfg1.TextMatrix(0, 10))) = STATE_OUTSIDE_INDIA Then
            Strpin = Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Formula_Zipcode")))  '***12.11.2022
            StrCountry = Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Formula_Country"))) '***12.11.2022


            If Strpin <> "" Then
                If StrCountry <> "" Then
                    addressfoot = StrCountry + " - " + Strpin
                Else
                    addressfoot = "ZIP: " + Strpin
                End If
            Else
                addressfoot = StrCountry
            End If

            ' A non-empty cell (0,7) is put in front with " , ". With no country or zip, cell
            ' (0,7) alone becomes the foot.
            If Trim(addressfoot) <> "" Then
                If Trim(msfg1.TextMatrix(0, 7)) <> "" Then
                    addressfoot = Trim(msfg1.TextMatrix(0, 7)) + " , " + addressfoot
                End If
            Else
                addressfoot = Trim(msfg1.TextMatrix(0, 7))
            End If

        Else
            ' Inside India, cell (0,7) "A" with PIN "123" in (0,21) gives "A - 123". With (0,7)
            ' empty it gives "PIN: 123", and with no PIN it gives (0,7) alone.
            If Trim(msfg1.TextMatrix(0, 21)) <> "" Then
                If Trim(msfg1.TextMatrix(0, 7)) <> "" Then
                    addressfoot = Trim(msfg1.TextMatrix(0, 7)) + " - " + Trim(msfg1.TextMatrix(0, 21))
                Else
                    addressfoot = "PIN: " + Trim(msfg1.TextMatrix(0, 21))
                End If
            Else
                addressfoot = Trim(msfg1.TextMatrix(0, 7))
            End If
        End If

        ' From "2050", cell (3,28) is added to the foot only if it differs, ignoring case, from
        ' both (0,7) and Post, so a value already shown is not repeated. Inside India with (0,7)
        ' empty and a PIN, "(3,28) - PIN" replaces the "PIN: " form.
        If ay_First_part >= "2050" Then
            If Trim(msfg1.TextMatrix(3, 28)) <> "" Then
                If UCase(Trim(msfg1.TextMatrix(3, 28))) <> UCase(Trim(msfg1.TextMatrix(0, 7))) Then
                    If UCase(Trim(Post)) <> UCase(Trim(msfg1.TextMatrix(3, 28))) Then
                        If Trim(msfg1.TextMatrix(0, 7)) = "" And UCase(Trim(msfg1.TextMatrix(0, 10))) <> STATE_OUTSIDE_INDIA And Trim(msfg1.TextMatrix(0, 21)) <> "" Then
                            addressfoot = Trim(msfg1.TextMatrix(3, 28)) + " - " + Trim(msfg1.TextMatrix(0, 21))
                        ElseIf Trim(addressfoot) = "" Then
                            addressfoot = Trim(msfg1.TextMatrix(3, 28))
                        Else
                            addressfoot = Trim(msfg1.TextMatrix(3, 28)) + " , " + addressfoot
                        End If
                    End If
                End If
            End If
        End If

        ' InStrRev gives the position of the last CRLF, which equals Len - 1 only when fname ends
        ' in CRLF. Otherwise a non-empty fname gets the foot after CRLF (from "2050") or ", ". An
        ' empty fname or one ending in CRLF takes the foot joined directly.
        If InStrRev(fname, vbCrLf) <> Len(fname) - 1 And fname <> "" Then
            If addressfoot <> "" Then
                If ay_First_part >= "2050" Then
                    usrrec.Fields("address").Value = fname & vbCrLf & addressfoot
                Else
                    usrrec.Fields("address").Value = fname & ", " & addressfoot
                End If
            Else
                usrrec.Fields("address").Value = fname
            End If
        Else
            usrrec.Fields("address").Value = fname & addressfoot
        End If

        If UCase(Trim(select_status)) = "INDIVIDUAL" Then
            ' The column index here is the value of WM_CLOSE.
            usrrec.Fields("gender").Value = Trim(msfg1.TextMatrix(0, WM_CLOSE))
            If msfg1.TextMatrix(0, 15) = "Non Resident" Then
                usrrec.Fields("scitizen").Value = "Non Resident"
            ElseIf msfg1.TextMatrix(0, 15) = "Resident" Then
                ' A zero in cell (0,6), checked as a number, gives the plain label, "1" gives
                ' senior and "2" very senior. Any other value leaves scitizen unset.
                If check_condition_cdbl(0, Trim(msfg1.TextMatrix(0, 6)), "EQUAL") = True Then
                    usrrec.Fields("scitizen").Value = "Resident"
                ElseIf Trim(msfg1.TextMatrix(0, 6)) = "1" Then
                    usrrec.Fields("scitizen").Value = "Resident - Senior Citizen"
                ElseIf Trim(msfg1.TextMatrix(0, 6)) = "2" Then
                    usrrec.Fields("scitizen").Value = "Resident - Very Senior Citizen (80+)"
                End If
            ElseIf msfg1.TextMatrix(0, 15) = "Not Ordinarily Resident" Then
                If check_condition_cdbl(0, Trim(msfg1.TextMatrix(0, 6)), "EQUAL") = True Then
                    usrrec.Fields("scitizen").Value = "Not Ordinarily Resident "
                ElseIf Trim(msfg1.TextMatrix(0, 6)) = "1" Then
                    usrrec.Fields("scitizen").Value = "N.O. Resident - Senior Citizen"
                ElseIf Trim(msfg1.TextMatrix(0, 6)) = "2" Then
                    usrrec.Fields("scitizen").Value = "N.O. Resident - Very Senior Citizen (80+)"
                End If
            End If
            usrrec.Fields("fname").Value = Trim(msfg1.TextMatrix(0, 2))
        Else
            If msfg1.TextMatrix(0, 15) = "Non Resident" Then
                usrrec.Fields("scitizen").Value = "Non Resident"
            End If
        End If

        If Trim(UCase(frmmain.lblchangestatus.Text)) = "INDIVIDUAL" Then
            ' Only the text after the first "-" in the combo is compared. With no "-", InStr
            ' returns 0 and Mid starts at 1, taking the whole text.
            If Trim(UCase(Trim(Mid(frmmain.cmbResStatus.Text, InStr(1, frmmain.cmbResStatus.Text, "-") + 1)))) = "RESIDENT" Then
                strout = get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.17.00.00.00IN2)]:[FORM1GETVALF(@1.00.04.10.00.00IN2)]]")

                If Trim(strout) <> "" Then
                    ' The result is grouped into blocks of four: "123456789012" becomes "1234 5678
                    ' 9012".
                    strout = Mid(strout, 1, 4) & " " & Mid(strout, 5, 4) & " " & Mid(strout, 9, 4)
                    usrrec.Fields("aadhaar").Value = strout
                End If
            End If
        End If
        If ay_First_part >= 2021 Then
            etrweb_str = get_result_from_formula(frmmain.msfg1, "[IF([IF([GETVALF(@0.01.00.00.00.00IN3)]>2023-2024)?[GETVALF(@8.03.10.00.00.00IN2)]:[GETVALF(@8.03.10.00.00.00IN3)]]=Yes)?Opted Tax u/s 115BAD:[IF([GETVALF(@8.03.20.00.00.00IN3)]=Yes)?[IF([GETVALF(@0.01.00.00.00.00IN3)]>2023-2024)?Tax u/s 115BAC:Opted Tax u/s 115BAC]:[IF([GETVALF(@8.03.20.00.00.00IN3)]=No)?[IF([GETVALF(@0.01.00.00.00.00IN3)]>2023-2024)?Tax under Old Regime:-]:[IF([GETVALF(@8.03.20.00.00.00IN3)]=15% - 115BAB case)?[IF([GETVALF(@8.03.10.00.00.00IN3)]=15% - 115BAE case)?Opted Tax u/s 115BAE:Opted Tax u/s 115BAB]:[IF([GETVALF(@8.03.20.00.00.00IN3)]=22% - 115BAA case)?Opted Tax u/s 115BAA:[IF([GETVALF(@8.03.20.00.00.00IN3)]=25% - 115BA case)?Opted Tax u/s 115BA:-]]]]]]")

            ' The formula returns "-" when no regime applies. That result and an empty one leave
            ' opted_tax_section unset.
            If Trim(etrweb_str) <> "" And Trim(etrweb_str) <> "-" Then
                usrrec.Fields("opted_tax_section").Value = Trim(etrweb_str)
            End If
        End If
        '''''''''''''''
        usrrec.Fields("Post").Value = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Formula_City"))
        usrrec.Fields("pincode").Value = Trim(msfg1.TextMatrix(0, 21))
        usrrec.Fields("DOB").Value = Trim(msfg1.TextMatrix(0, 4))
        ' Status comes from cell (0,14) only when that cell is TRUST; otherwise it takes the label
        ' text.
        If UCase(Trim(msfg1.TextMatrix(0, 14))) = "TRUST" Then
            usrrec.Fields("Status").Value = Trim(msfg1.TextMatrix(0, 14))
        Else
            usrrec.Fields("Status").Value = Trim(frmmain.lblchangestatus.Text)
        End If
        usrrec.Fields("Asstyear").Value = Trim(msfg1.TextMatrix(0, 3))
        usrrec.Fields("prevyear").Value = Trim(msfg1.TextMatrix(0, 22))
        usrrec.Fields("filingreturn").Value = Trim(msfg1.TextMatrix(0, 13))
        usrrec.Fields("PAN").Value = Trim(msfg1.TextMatrix(0, 9))

        If ay_First_part < 2019 Then
            ' ward is filled only for years before 2019, from the same cell (0,10) that was tested
            ' against STATE_OUTSIDE_INDIA above.
            usrrec.Fields("ward").Value = Trim(msfg1.TextMatrix(0, 10))
        End If

        ' Mobile number and email are copied only when the EXCEL_PRINT setting is YES and the year
        ' is 2021 or later. Otherwise both hold "NA".
        If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "EXCEL_PRINT", 0, False, "", False))) = "YES" _
        And ay_First_part >= 2021 Then
            usrrec.Fields("mobileno").Value = Trim(msfg1.TextMatrix(0, 11))
            usrrec.Fields("Emailid").Value = get_result_from_formula(msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[FORM1GETVALF(@1.00.04.00.00.00IN2)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.05.00.00.00IN2)]:[FORM1GETVALF(@1.00.03.05.00.00IN2)]]]")
        Else
            usrrec.Fields("mobileno").Value = "NA"
            usrrec.Fields("Emailid").Value = "NA"
        End If

        usrrec.Update()
        ' The recordset must be closed here because the same object is opened again on report
        ' below.
        If usrrec.State = 1 Then usrrec.Close()

100:

        usrrec.Open("report", conRpt, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable)
        ' Both tables are emptied, so RowNo starts again at 1 on each call.
        conRpt.Execute("delete from reportmorecolumns")
        conRpt.Execute("delete from report")
        row = 0
        ' Rows 0 to 19 are skipped, and so is the last grid row.
        For int1 = 20 To msfg1.Rows - 2
            first2 = False


            ' Column 31 holds a formula. An empty cell or "-" skips the row, and only a result of
            ' UNHIDE, in any case, includes it.
            If Trim(msfg1.TextMatrix(int1, 31)) <> "" And Trim(msfg1.TextMatrix(int1, 31)) <> "-" Then
                TMPSTR = UCase(Trim(get_result_from_formula(msfg1, Trim(msfg1.TextMatrix(int1, 31)))))
                If TMPSTR = "UNHIDE" Then
                    first2 = True
                End If
            End If
            If first2 = True Then
                ' The font code is chosen from the first three characters of column 10. fieldcap
                ' is not reset for each row, so a code with no match keeps the previous row's
                ' value, or "" for the first row.
                strfieldno = Trim(Mid(Trim(msfg1.TextMatrix(int1, 10)), 1, 3))
                If strfieldno = "H11" Or strfieldno = "H21" Or strfieldno = "H17" Or strfieldno = "H22" Or strfieldno = "H23" Then '***09.11.2023
                    fieldcap = "B,,11,"
                ElseIf strfieldno = "H12" Or strfieldno = "H19" Then '***09.11.2023
                    fieldcap = "B,,10,"
                ElseIf strfieldno = "H13" Then '***09.11.2023
                    fieldcap = ",,10,"
                ElseIf strfieldno = "H14" Or strfieldno = "H41" Then '***09.11.2023
                    fieldcap = ",,9,"
                ElseIf strfieldno = "H15" Then '***09.11.2023
                    fieldcap = ",,9,"
                ElseIf strfieldno = "H16" Then '***09.11.2023
                    fieldcap = ",,9,"
                ElseIf strfieldno = "H18" Or strfieldno = "H20" Then '***09.11.2023
                    fieldcap = "B,,11,"
                End If
                fieldname = Trim(msfg1.TextMatrix(int1, 1))
                col1 = Trim(msfg1.TextMatrix(int1, 2))
                spaceinoneline = Trim(msfg1.TextMatrix(int1, 3))
                col4 = Trim(msfg1.TextMatrix(int1, 4))
                col5 = Trim(msfg1.TextMatrix(int1, 5))
                usrrec.AddNew()
                row = row + 1
                usrrec.Fields("RowNo").Value = row
                usrrec.Fields("fieldname").Value = fieldname
                ' Columns 2 to 5 of the grid row pass through currformat into col2 to col5.
                usrrec.Fields("col2").Value = currformat(col1, True)
                usrrec.Fields("col3").Value = currformat(spaceinoneline, True)
                usrrec.Fields("col4").Value = currformat(col4, True)
                usrrec.Fields("col5").Value = currformat(col5, True)
                usrrec.Fields("underline").Value = underline
                usrrec.Fields("condition").Value = "SUMMARY"
                usrrec.Fields("Font").Value = fieldcap
                usrrec.Fields("Space").Value = ""
                fieldseq = msfg1.TextMatrix(int1, 10)
                ' fieldseq is the three characters starting at the first "H" in column 10. In
                ' fieldtype they are replaced with "H16" and " ONE" is added, so "xH12y" becomes
                ' "xH16y ONE".
                fieldseq = Mid(fieldseq, InStr(1, fieldseq, "H", CompareMethod.Binary), 3)
                usrrec.Fields("fieldtype").Value = Replace(msfg1.TextMatrix(int1, 10), fieldseq, "H16", , , CompareMethod.Binary) & " ONE"  '***09.11.2023
                ' Index takes only the first character of column 8.
                usrrec.Fields("Index").Value = Trim(Mid(Trim(msfg1.TextMatrix(int1, 8)), 1, 1))

                usrrec.Update()
            End If
        Next
        If usrrec.State = 1 Then usrrec.Close()
        ' A printflag of 1 tells callers that both tables were filled without error.
        printflag = 1
        Exit Sub
l0:
        ' The message includes the method name. printflag 2 marks the failure, and the shared
        ' close routine releases the recordset.
        msglog(Err.Description + " gridtodatabaseonepage ", False, True)
        printflag = 2
        close_recordsetcommon(usrrec, 0, 0, True)
        Exit Sub
    End Sub


End Module
