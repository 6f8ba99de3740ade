' Builds the single assessee record that reports read, and extracts a password-protected archive
' through an external tool. assessee_info_to_db empties the assesseeinfo table on conRpt and adds
' one row. The row's values come from row 0 of the passed grid, from a few other cells and
' controls on frmmain, and from formula strings run through get_result_from_formula. Several steps
' branch on ay_First_part against year thresholds. Ret_MIS_Priority ranks return types.
' ExtractZipUsing7Zip writes a batch file that runs 7Zip.exe, launches it hidden, waits, and hands
' the captured console output to ReadResultOfFvuExtraction.
#Region "Imports"
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.DateAndTime
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports ADODB

#End Region

Partial Module modFunction2

    ''' <summary>
    ''' Saves at most one row per call. If an error occurs after the delete below, L0 logs it and
    ''' closes the recordset without calling Update, so the table is left without the new row.
    ''' </summary>
    Public Sub assessee_info_to_db(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef fbt_flag As Boolean)

        On Error GoTo L0

        Dim s_address As String = "", s_city As String = "", s_cntry As String = ""

        Dim s_state As String = "", s_zipcode As String = ""

        Dim rs_cntry As ADODB.Recordset

        rs_cntry = New ADODB.Recordset

        rs_cntry.CursorLocation = CursorLocationEnum.adUseClient

        ' Clearing the table before opening it means the table holds only the row added below, so
        ' reports never see an older assessee.
        conRpt.Execute("delete from assesseeinfo")

        rs_cntry.Open("assesseeinfo", conRpt, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTable)

        rs_cntry.AddNew()

        rs_cntry("Name").Value = Trim(msfg1.get_TextMatrix(0, 1))

        Dim Add_Line_Spilt_Array As String

        Dim temp_add_str As String, temp_add_str1 As String

        Dim temp3 As String = "", index As Integer

        Dim temp As Integer

        Dim a_add_line_spilt() As String

        ' Cleans up the address cell. CR is turned into LF, so a CRLF becomes two LFs; the text is
        ' split on LF, blank pieces are dropped and the rest are rejoined with vbNewLine. For
        ' example, "12 Main St", CRLF, CRLF, "Area" becomes "12 Main St", newline, "Area". The
        ' result is also written back into cell (0,5).
        temp_add_str = Trim(msfg1.get_TextMatrix(0, 5))

        temp_add_str = Replace(temp_add_str, Chr(13), Chr(10))

        a_add_line_spilt = Split(temp_add_str, Chr(10))

        ' An empty address sets the upper bound to -1, so the loop body never runs and temp3 stays
        ' empty.
        If temp_add_str = "" Then

            temp = -1

        Else

            temp = UBound(a_add_line_spilt)

        End If

        For index = LBound(a_add_line_spilt) To temp

            If Trim(a_add_line_spilt(index)) <> "" Then

                ' The first kept piece is added without a separator; each later piece is preceded
                ' by vbNewLine.
                If Trim(temp3) = "" Then

                    temp3 = temp3 & a_add_line_spilt(index)

                Else

                    temp3 = temp3 & vbNewLine & a_add_line_spilt(index)

                End If

            End If

        Next

        temp_add_str = temp3

        temp_add_str = Trim(temp_add_str)

        msfg1.set_TextMatrix(0, 5, temp_add_str)

        ' At the "2050" threshold the cleaned address is split by Newusr_AddressSplit_Upto2324
        ' into address, city, country and zip, then rebuilt as "address,city", country and zip on
        ' three lines. From "2024" up to that threshold, cell (3,28) is appended on a new line
        ' instead.
        If (ay_First_part >= "2050") Then

            Call Newusr_AddressSplit_Upto2324(temp3, s_address, s_city, s_cntry, s_zipcode, 1)

            temp3 = ""

            temp_add_str = ""

            temp3 = s_address & "," & s_city & vbNewLine & s_cntry & vbNewLine & s_zipcode

            temp_add_str = temp3

        Else

            If ay_First_part >= "2024" Then

                temp_add_str = temp_add_str & vbNewLine & Trim(msfg1.get_TextMatrix(3, 28))

            End If

        End If

        ' temp_add_str1 holds the city/pin line. Outside India the country and zip come from
        ' formulas. With city X, country Y and zip 123 the line is "X , Y - 123"; with no country
        ' it is "X , ZIP: 123"; with no zip it is "X , Y".
        If UCase(Trim(msfg1.get_TextMatrix(0, 10))) = "STATE OUTSIDE INDIA" Then

            Dim k_country As String

            Dim k_pin As String

            k_pin = Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Formula_Zipcode")))

            k_country = Trim(get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Formula_Country")))

            If k_pin <> "" Then

                If k_country <> "" Then

                    temp_add_str1 = k_country & " - " & k_pin

                Else

                    temp_add_str1 = "ZIP: " & k_pin

                End If

            Else

                temp_add_str1 = k_country

            End If

            If Trim(temp_add_str1) <> "" Then

                If Trim(msfg1.get_TextMatrix(0, 7)) <> "" Then

                    temp_add_str1 = Trim(msfg1.get_TextMatrix(0, 7)) & " , " & temp_add_str1

                End If

            Else

                temp_add_str1 = Trim(msfg1.get_TextMatrix(0, 7))

            End If

        Else

            ' Inside India, city (0,7) and pin (0,21) form a line such as "X - 400001". With no
            ' city it becomes "PIN: 400001", and with no pin it is the city alone.
            If Trim(msfg1.get_TextMatrix(0, 21)) <> "" Then

                If Trim(msfg1.get_TextMatrix(0, 7)) <> "" Then

                    temp_add_str1 = Trim(msfg1.get_TextMatrix(0, 7)) & " - " & Trim(msfg1.get_TextMatrix(0, 21))

                Else

                    ' Move pin code to first line if city is not there

                    temp_add_str1 = "PIN: " & Trim(msfg1.get_TextMatrix(0, 21))

                End If

            Else

                temp_add_str1 = Trim(msfg1.get_TextMatrix(0, 7))

            End If

        End If

        ' At the "2050" threshold, cell (0,12) is used only when it is non-empty and differs from
        ' both the city and the split zip. With no city it replaces the whole line as "(0,12) -
        ' pin"; otherwise it is prefixed with " , ".
        If ay_First_part >= "2050" Then

            If Trim(msfg1.get_TextMatrix(0, 12)) <> "" Then

                If UCase(Trim(msfg1.get_TextMatrix(0, 12))) <> UCase(Trim(msfg1.get_TextMatrix(0, 7))) Then

                    If UCase(Trim(s_zipcode)) <> UCase(Trim(msfg1.get_TextMatrix(0, 12))) Then

                        'Only City replace pincode

                        If Trim(msfg1.get_TextMatrix(0, 7)) = "" Then

                            temp_add_str1 = Trim(msfg1.get_TextMatrix(0, 12)) & " - " & Trim(msfg1.get_TextMatrix(0, 21))

                        Else

                            temp_add_str1 = Trim(msfg1.get_TextMatrix(0, 12)) & " , " & temp_add_str1

                        End If

                    End If

                End If

            End If

        End If

        ' Looks for a non-empty address that does not end in CRLF, since InStrRev of the pair
        ' would equal Len-1 only at the very end. For such an address the two parts are joined
        ' with a newline from "2050", or with ", " before that. Otherwise they are concatenated
        ' directly: "A" followed by CRLF has length 3 and the pair at position 2, so it takes the
        ' else branch and the city line starts on its own line.
        If ((InStrRev(temp_add_str, Chr(13) & Chr(10)) <> (Len(temp_add_str) - 1)) And Not (temp_add_str = "")) Then

            If temp_add_str1 <> "" Then

                If ay_First_part >= "2050" Then

                    rs_cntry("address").Value = temp_add_str & vbNewLine & temp_add_str1

                Else

                    rs_cntry("address").Value = temp_add_str & ", " & temp_add_str1

                End If

            Else

                rs_cntry("address").Value = temp_add_str

            End If

        Else

            ' If city address line exceeds pincode may not come and added in field below

            rs_cntry("address").Value = temp_add_str & temp_add_str1

        End If

        ' Post comes from a formula, independent of the address text built above.
        rs_cntry("Post").Value = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("Formula_City"))

        rs_cntry("pincode").Value = Trim(msfg1.get_TextMatrix(0, 21))
        rs_cntry("DOB").Value = Trim(msfg1.get_TextMatrix(0, 4))

        ' A TRUST status is taken from the grid; any other value is replaced by the status label
        ' on frmmain.
        If UCase(Trim(msfg1.get_TextMatrix(0, 14))) = "TRUST" Then

            rs_cntry("Status").Value = Trim(msfg1.get_TextMatrix(0, 14))

        Else

            rs_cntry("Status").Value = Trim(frmmain.lblchangestatus.Text)

        End If

        rs_cntry("Asstyear").Value = Trim(msfg1.get_TextMatrix(0, 3))

        rs_cntry("prevyear").Value = Trim(msfg1.get_TextMatrix(0, 22))

        ' For individuals, scitizen combines residence (0,15) with the age code (0,6). A value the
        ' helper treats as equal to 0 gives the plain label, "1" gives Senior Citizen and "2"
        ' gives Very Senior Citizen (80+). Any other code leaves the field unset. Other statuses
        ' only ever get "Non Resident".
        If UCase(Trim(select_status)) = "INDIVIDUAL" Then

            rs_cntry("gender").Value = Trim(msfg1.get_TextMatrix(0, 16))

            If msfg1.get_TextMatrix(0, 15) = "Non Resident" Then

                rs_cntry("scitizen").Value = "Non Resident"

            ElseIf msfg1.get_TextMatrix(0, 15) = "Resident" Then

                If check_condition_cdbl(0, Trim(msfg1.get_TextMatrix(0, 6)), "EQUAL") = True Then

                    rs_cntry("scitizen").Value = "Resident"

                ElseIf Trim(msfg1.get_TextMatrix(0, 6)) = "1" Then

                    rs_cntry("scitizen").Value = "Resident - Senior Citizen"
                ElseIf Trim(msfg1.get_TextMatrix(0, 6)) = "2" Then

                    rs_cntry("scitizen").Value = "Resident - Very Senior Citizen (80+)"

                End If

            ElseIf msfg1.get_TextMatrix(0, 15) = "Not Ordinarily Resident" Then

                If check_condition_cdbl(0, Trim(msfg1.get_TextMatrix(0, 6)), "EQUAL") = True Then

                    rs_cntry("scitizen").Value = "Not Ordinarily Resident "

                ElseIf Trim(msfg1.get_TextMatrix(0, 6)) = "1" Then

                    rs_cntry("scitizen").Value = "N.O. Resident - Senior Citizen"

                ElseIf Trim(msfg1.get_TextMatrix(0, 6)) = "2" Then

                    rs_cntry("scitizen").Value = "N.O. Resident - Very Senior Citizen (80+)"

                End If

            End If

            rs_cntry("fname").Value = Trim(msfg1.get_TextMatrix(0, 2))

        Else

            If msfg1.get_TextMatrix(0, 15) = "Non Resident" Then

                rs_cntry("scitizen").Value = "Non Resident"

            End If

        End If

        ' Without fbt_flag, filing return and revised come from grids, and the bank-name formula
        ' switches at 2021. With fbt_flag, the filing return comes from a fixed formula chosen by
        ' special_sw_name; names other than the three listed leave it unset.
        If fbt_flag <> True Then

            rs_cntry("filingreturn").Value = Trim(msfg1.get_TextMatrix(0, 13))

            rs_cntry("revised").Value = frmmain.msfg1.get_TextMatrix(2, 3)

            Dim bank_details_formula As String

            If ay_First_part >= 2021 Then
                bank_details_formula = GetGlobalConstantValue("BankDetails_AY_2122A")

            Else
                bank_details_formula = GetGlobalConstantValue("BankDetails")

            End If

            rs_cntry("BankName").Value = get_result_from_formula(MDIItax.MSFGFRM1(1), bank_details_formula)

        Else

            If special_sw_name = "FBR" Then

                rs_cntry("filingreturn").Value = get_result_from_formula(frmmain.msfg1, "[MSGETVALF(FBR,@1.00.01.00.00.00IN5)]")

            ElseIf special_sw_name = "WTX" Then

                rs_cntry("filingreturn").Value = get_result_from_formula(frmmain.msfg1, "[MSGETVALF(WTX,@1.03.00.00.00.00IN5)]")

            ElseIf special_sw_name = "92E" Then

                rs_cntry("filingreturn").Value = ""

            End If

        End If

        rs_cntry("PAN").Value = Trim(msfg1.get_TextMatrix(0, 9))

        If ay_First_part < 2019 Then

            rs_cntry("ward").Value = Trim(msfg1.get_TextMatrix(0, 10))

        End If

        ' The resident check uses the combo text after its first "-". If there is no "-", InStr
        ' returns 0 and Mid starts at 1, so the whole text is compared.
        If UCase(Trim(frmmain.lblchangestatus.Text)) = "INDIVIDUAL" Then

            If UCase(Trim(Mid(frmmain.cmbResStatus.Text, InStr(1, frmmain.cmbResStatus.Text, "-") + 1))) = "RESIDENT" Then


                temp3 = get_result_from_formula(frmmain.msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.17.00.00.00IN2)]:[FORM1GETVALF(@1.00.04.10.00.00IN2)]]")
                If Trim(temp3) <> "" Then

                    ' Groups the number in fours, so "123456789012" is stored as "1234 5678 9012".
                    temp3 = Mid(temp3, 1, 4) & " " & Mid(temp3, 5, 4) & " " & Mid(temp3, 9, 4)

                    rs_cntry("aadhaar").Value = temp3
                End If
            End If

        End If

        ' From 2021 the nested formula yields the chosen tax regime text. A blank result or "-"
        ' means none applies, and the field is left unset.
        If Not (ay_First_part < 2021) Then
            Dim s_opted_tax_section As String

            s_opted_tax_section = get_result_from_formula(frmmain.msfg1, "[IF([IF([GETVALF(@0.01.00.00.00.00IN3)]>2023-2024)?[GETVALF(@8.03.10.00.00.00IN2)]:[GETVALF(@8.03.10.00.00.00IN3)]]=Yes)?Opted Tax u/s 115BAD:[IF([GETVALF(@8.03.20.00.00.00IN3)]=Yes)?[IF([GETVALF(@0.01.00.00.00.00IN3)]>2023-2024)?Tax u/s 115BAC:Opted Tax u/s 115BAC]:[IF([GETVALF(@8.03.20.00.00.00IN3)]=No)?[IF([GETVALF(@0.01.00.00.00.00IN3)]>2023-2024)?Tax under Old Regime:-]:[IF([GETVALF(@8.03.20.00.00.00IN3)]=15% - 115BAB case)?[IF([GETVALF(@8.03.10.00.00.00IN3)]=15% - 115BAE case)?Opted Tax u/s 115BAE:Opted Tax u/s 115BAB]:[IF([GETVALF(@8.03.20.00.00.00IN3)]=22% - 115BAA case)?Opted Tax u/s 115BAA:[IF([GETVALF(@8.03.20.00.00.00IN3)]=25% - 115BA case)?Opted Tax u/s 115BA:-]]]]]]")

            If Trim(s_opted_tax_section) <> "" And Trim(s_opted_tax_section) <> "-" Then

                rs_cntry("opted_tax_section").Value = Trim(s_opted_tax_section)

            End If

        End If

        ' Mobile and email are stored only when the EXCEL_PRINT setting is YES and the year is at
        ' least 2021; otherwise both fields hold "NA".
        If UCase(Trim(GetCurSetting(frmmain.MsfgInter(0), "EXCEL_PRINT"))) = "YES" And ay_First_part >= 2021 Then

            rs_cntry("Mobileno").Value = Trim(msfg1.get_TextMatrix(0, 11))

            rs_cntry("Emailid").Value = get_result_from_formula(msfg1, "[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[FORM1GETVALF(@1.00.04.00.00.00IN2)]:[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]>2015)?[FORM1GETVALF(@6.25.05.00.00.00IN2)]:[FORM1GETVALF(@1.00.03.05.00.00IN2)]]]")

        Else

            rs_cntry("Mobileno").Value = "NA"

            rs_cntry("Emailid").Value = "NA"

        End If

        rs_cntry.Update()

        ' State 1 means open, so Close is skipped on a recordset that is not open.
        If rs_cntry.State = 1 Then rs_cntry.Close()

        rs_cntry = Nothing

        Exit Sub

' Errors are logged with the routine name and the recordset is closed through the helper. Nothing
' is raised, so the caller is not told that the save failed.
L0:

        msglog(Err.Description & Space(10) & "assessee_info_to_db")

        Call close_recordsetcommon(rs_cntry)

    End Sub

    ''' <summary>
    ''' Matching ignores case and surrounding spaces, so " revised " gives 2. Types not listed leave
    ''' the result at its default of 0, the same rank as ORIGINAL.
    ''' </summary>
    Public Function Ret_MIS_Priority(filetype As String) As Integer

        On Error GoTo L0
        Select Case UCase(Trim(filetype))

            Case "ORIGINAL"

                Ret_MIS_Priority = 0

            Case "RECTIFIED", "DEFECTIVE"

                Ret_MIS_Priority = 1

            Case "REVISED"

                Ret_MIS_Priority = 2

            Case "REVISED_RECTIFIED", "REVISED_DEFECTIVE"

                Ret_MIS_Priority = 3

            Case "UPDATED RETURN"

                Ret_MIS_Priority = 4

        End Select

        Exit Function

L0:

        msglog(Err.Description & Space(10) & "Ret_MIS_Priority")
        Exit Function

    End Function

    ''' <summary>
    ''' Returns whatever ReadResultOfFvuExtraction returns for the captured output file.
    ''' DestExtractPath is ByRef and is rewritten to the folder actually used.
    ''' </summary>
    Public Function ExtractZipUsing7Zip(ZipFilePath As String, password As String, pb As System.Windows.Forms.ProgressBar, Optional ByRef ExtractedFileName As String = "", Optional ByRef DestExtractPath As String = "") As String
        On Error GoTo L0

        Dim fileName As String
        Dim batchFilePath As String
        Dim batchContent As String
        Dim resultFilePath As String
        Dim foldername As String
        Dim file_no As Integer
        Dim zip7_exePath As String
        Dim Shellout As Double
        Dim phandle As Integer
        Dim ShellErr As Boolean
        Dim ctr As Integer
        Dim rtn_value As String
        Dim objFso As Scripting.FileSystemObject = New Scripting.FileSystemObject

        Dim fold_iteration As Integer
        Dim Startfolder As String
        Dim content_resultfilepath As String
        Dim wait_cntr As Integer

        ' Picks the first missing subfolder from 7Zip0 to 7Zip49 under the given base. If all
        ' fifty exist, the loop ends on 7Zip49, which is then deleted and recreated below.
        If DestExtractPath <> "" Then

            Startfolder = DestExtractPath

            For fold_iteration = 0 To 49

                DestExtractPath = Startfolder & "\7Zip" & CStr(fold_iteration)

                If objFso.FolderExists(DestExtractPath) Then

                    Continue For

                Else

                    Exit For

                End If

            Next

        Else

            ' Without a base, one fixed folder under CurUserAPPpath is reused on every call.
            DestExtractPath = CurUserAPPpath & "\7Zip"

        End If

        zip7_exePath = curdir1 & "\ref\7Zip.exe"

        'Create Batch file 

        batchFilePath = DestExtractPath & "\Extractfvu.bat"
        resultFilePath = DestExtractPath & "\ExtractResult.txt"

        foldername = DestExtractPath

        'If Folder exists then recreate it

        If objFso.FolderExists(DestExtractPath) = True Then

            objFso.DeleteFolder(DestExtractPath, False)

        End If

        objFso.CreateFolder(DestExtractPath)

        file_no = FreeFile()

        FileOpen(file_no, batchFilePath, OpenMode.Output)

        fileName = foldername

        ' Each argument is quoted. The command passes e to extract without paths, -p for the
        ' password, -aoa to overwrite existing files and -o for the output folder, and appends the
        ' tool's console output to the result file.
        batchContent = QuoteBatchArgument(zip7_exePath) & " e " & QuoteBatchArgument(ZipFilePath) & " -p" & QuoteBatchArgument(password) & _
            " -aoa -o" & QuoteBatchArgument(fileName)

        PrintLine(file_no, batchContent & " >>" & QuoteBatchArgument(resultFilePath))

        FileClose(file_no)

        file_no = 0

        ' Resume Next covers only the first Shell call. If it fails, ShellErr is set and the batch
        ' is launched through explorer.exe instead; both paths restore the L0 handler.
        On Error Resume Next

        Shellout = Shell("""" & batchFilePath & """", AppWinStyle.Hide)

        If Err.Number <> 0 Then

            ShellErr = True

            On Error GoTo L0

            Shellout = Shell("explorer.exe" & " """ & batchFilePath & """", AppWinStyle.Hide)

        Else

            On Error GoTo L0

        End If


        ' When the first Shell call succeeds it returns a process id. The code opens that process
        ' with SYNCHRONIZE access (&H100000) and waits up to 60000 ms. On the explorer path no
        ' such id is waited on, so the loop polls up to ten times, one second apart, for the
        ' result file.
        If Not (ShellErr) Then

            If Shellout <> 0 Then

                phandle = OpenProcess(&H100000, True, CInt(Shellout))

                Call WaitForSingleObject(phandle, 60000)

                Call CloseHandle(phandle)

            End If

        Else

            For wait_cntr = 0 To 9

                If objFso.FileExists(resultFilePath) Then

                    Exit For

                End If

                'wait here
                Sleep(1000)

            Next

        End If


        ' The progress bar and the ExtractedFileName reference are passed straight through to the
        ' reader.
        rtn_value = ReadResultOfFvuExtraction(resultFilePath, ExtractedFileName, pb)

        objFso = Nothing

        Return rtn_value

' file_no is non-zero only between FreeFile and the reset after FileClose, so the batch file is
' closed here only if the error came while it was open. rtn_value is still unset if the failure
' came before the result was read.
L0:

        msglog(Err.Description & Space(10) & "ExtractZipUsing7Zip" & Space(10))
        If file_no <> 0 Then

            FileClose(file_no)

        End If

        Return rtn_value

    End Function

    ''' <summary>
    ''' Doubling % keeps cmd from expanding variables inside the batch file, and doubling quotes
    ''' keeps an embedded quote from ending the argument. For example, 50%"x becomes "50%%""x".
    ''' </summary>
    Private Function QuoteBatchArgument(value As String) As String
        Return """" & Replace(Replace(value, "%", "%%"), """", """""") & """"
    End Function

End Module
