Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports AxwingridCAERPV1
Imports TelvaNix.VB6Util

Partial Module modFunction4
	
	Public Sub form16_pdfimport()
        On Error GoTo LocalErrorHandler

        Dim YearList As String

        If CheckWebfeatureBlocked_new("CAERP_MENU_BLOCK", "IMPORTFROMFORM16", False, "") Then
            Exit Sub
        End If

        YearList = Trim(GetGlobalConstantValue("CurYearForm16ImportBlock", ""))
        If YearList <> "" Then
            ' The constant lists the blocked years. If ay_First_part appears anywhere in it, the
            ' import is refused with message 2583 before any usage is counted.
            If InStr(1, YearList, CStr(ay_First_part)) > 0 Then
                MsgWelrezo("2583", "", "", "")
                Exit Sub
            End If
        End If

        write_featurecount_inuserdata("FORM16PDFIMPORT", True, "")

        ' misdopload is set to 3 for the dialog and put back to 0 once ShowDialog returns.
        misdopload = 3
        frmmisadop.ShowDialog()
        If Not IsFormLoaded("frmmisadop", "") Then
            frmmisadop.Dispose()
        End If
        misdopload = 0
        Exit Sub

LocalErrorHandler:
        msglog(Err.Description & Space(10) & "form16_pdfimport", False, True)
    End Sub

    Private Function decide_New_or_Old_Logic_for_Import(ByRef dat_file_txtpath As String, ByRef msfg As winhidegrid, ByRef txt_based_import As Boolean) As Boolean
        'In Pet Day Testcase u can repro the ISSUE Just For Form_GSTR2B_2223.DAT file where for FY2223 the it has been missed to upload the File GroupPath.txt that became the error when it was trying to fetch the "deleted_col_path" from txt and found that single mainmenu changes row (the one which was perform once for whole mid grid)
        On Error GoTo LocalErrorHandler

        Dim i As Integer
        Dim dat_filename, txt_file_path, mainmenu, rating_mainmenu
        Dim fso As New Scripting.FileSystemObject
        Dim str(25) As String
        Dim force_new_logic_for_each_datfile As Boolean

        ' The GroupPath.txt sits beside the DAT file and shares its name up to the last
        ' underscore, so "...\Form_GSTR2B_2223.DAT" looks for "...\Form_GSTR2B_GroupPath.txt".
        txt_file_path = Mid(dat_file_txtpath, 1, InStrRev(dat_file_txtpath, "_")) & "GroupPath.txt"
        dat_filename = Mid(dat_file_txtpath, InStrRev(dat_file_txtpath, "\") + 1)
        If InStr(1, "|Form_GSTR2B_2223.DAT|Form_GSTR2B_2324.DAT|", "|" & dat_filename & "|") > 0 Then
            ' Without the txt file, the caller's path is cut to the bare file name and True is
            ' returned to force the new logic. With it, txt-based import is switched on.
            ' txt_based_import is never reset here, so a True passed in stays True.
            If Not (fso.FileExists(txt_file_path)) Then
                dat_file_txtpath = dat_filename
                force_new_logic_for_each_datfile = True
            Else
                txt_based_import = True
            End If
        End If


        If txt_based_import = True Then

            ' msfg is ByRef, so the caller receives this new grid in place of its own.
            msfg = New winhidegrid()
            msfg.Cols = 3
            FileReadWrite(txt_file_path, True, 25, "", "RA", str, "", msfg, "", "", False, False, "decide_New_or_Old_Logic_for_Import", False, Nothing)

            ' Runs bottom-up because RemoveItem shifts the rows below it. Only rows with a
            ' non-blank first cell whose year matches the menu list are kept.
            For i = msfg.Rows - 1 To 0 Step -1
                If Trim(msfg.TextMatrix(i, 0)) <> "" Then
                    rating_mainmenu = Trim(msfg.TextMatrix(i, 1))
                    mainmenu = Trim(msfg.TextMatrix(i, 2))
                    If Not (isYearmatching_inmenulist(rating_mainmenu, mainmenu)) Then
                        msfg.RemoveItem(i)
                    End If
                Else
                    msfg.RemoveItem(i)
                End If
            Next i
        End If


        ' True only for a listed GSTR2B DAT file whose GroupPath.txt is missing.
        decide_New_or_Old_Logic_for_Import = force_new_logic_for_each_datfile

        Exit Function
LocalErrorHandler:
        msglog(Err.Description & Space(10) & "decide_New_or_Old_Logic_for_Import", False, True)
    End Function

    Private Function set_baseval_fromtxt(ByVal msfg As TelvaNix.winhidegrid, ByVal pathVal As String, ByRef path_from_txt As String, ByRef baseval As String) As Boolean
        Dim i As Integer
        Dim gotit As Boolean = False

        On Error GoTo LocalErrorHandler

        For i = 0 To msfg.Rows - 1
            ' A row matches when pathVal begins with its first cell, ignoring case, and the first
            ' match wins. A blank first cell matches any pathVal, since InStr returns the start
            ' position for an empty search string.
            If InStr(1, pathVal, UCase(Trim(msfg.TextMatrix(i, 0))), CompareMethod.Text) = 1 Then
                gotit = True
                path_from_txt = UCase(Trim(msfg.TextMatrix(i, 0)))
                baseval = path_from_txt
                Exit For
            End If
        Next i

        ' On no match path_from_txt is cleared, while baseval keeps whatever it held.
        If Not gotit Then
            path_from_txt = ""
        End If

        set_baseval_fromtxt = gotit

        Exit Function
LocalErrorHandler:
        msglog(Err.Description & Space(10) & "set_baseval_fromtxt", False, True)
    End Function


    Public Function json_import_from_dwnld(ByVal MenuTag As String, ByVal GrpRow As Integer, ByVal GSTRtag As String, ByVal strInput As String)

    End Function

    Public Sub getgrnlrcoltypes(ByRef grnColTypeArr() As String, ByRef grnlrArr() As String, ByRef PKColtypeArr() As String, ByRef PKArr() As String, ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal iRow As Integer, ByVal GrnlrStr As String, ByVal pkstr As String, ByVal EndRow_cat As Integer, ByVal grnlrArr_Ubound As Integer, ByVal PKArr_Ubound As Integer)
        'Purpose : to get collection of coltypes of all common groupid columns

        On Error GoTo LocalErrorHandler

        Dim i As Integer
        Dim j As Integer
        Dim oldUBound As Integer
        Dim Col_found As Boolean

        If Not (grnColTypeArr Is Nothing) Then
            ' A grnlrArr_Ubound of -2 means UBound(grnlrArr) is used, and the same holds for
            ' PKArr_Ubound. An array that already reaches that bound is left untouched.
            If UBound(grnColTypeArr) >= IIf(grnlrArr_Ubound <> -2, grnlrArr_Ubound, UBound(grnlrArr)) Then
                Exit Sub
            ElseIf UBound(grnColTypeArr) < IIf(grnlrArr_Ubound <> -2, grnlrArr_Ubound, UBound(grnlrArr)) Then
                ' Only the new slots after oldUBound are filled, so existing column types are
                ' kept.
                oldUBound = UBound(grnColTypeArr)
                ReDim Preserve grnColTypeArr(IIf(grnlrArr_Ubound <> -2, grnlrArr_Ubound, UBound(grnlrArr)))
                For i = oldUBound + 1 To IIf(grnlrArr_Ubound <> -2, grnlrArr_Ubound, UBound(grnlrArr))
                    Col_found = False
                    If Trim(pkstr) <> "" Then
                        'first preference to the earlier added coltype
                        For j = LBound(PKArr) To IIf(PKArr_Ubound <> -2, PKArr_Ubound, UBound(PKArr))
                            If grnlrArr(i) = PKArr(j) Then
                                grnColTypeArr(i) = PKColtypeArr(j)
                                Col_found = True
                                Exit For
                            End If
                        Next j
                    End If

                    ' The fallback type comes from columns 11 and 15 of row iRow for every
                    ' unmatched column.
                    If Col_found = False Then
                        'check for using the first local database for e.g. purchase for coltype
                        '10-Feb-2016 DAT file must have no originating input file and zero GSPtype based GrpRow as CUR YEAR, This is being ensured in the
                        'Function DATcreatefromDB

                        'first find the set name based on gspType and gspsubtype

                        'Mark Starts|Purpose|01 May 2019 | LGPCAERP-361
                        'The Coltypename bank is fetched on this row based logic and in the end we apply this coltype for all the col so for other cols we are using the Coltypename based on the menunames not the one which is fetched on CRow

                        grnColTypeArr(i) = Trim(checkfordatavalidity(Trim(msfg.TextMatrix(iRow, 11)), Trim(msfg.TextMatrix(iRow, 15)), grnlrArr(i)))
                        'Mark Ends|01 May 2019 | LGPCAERP-361

                    End If
                Next i
            End If

            Exit Sub

        Else
            If Trim(pkstr) = "" Then
                GetColTypesFormatchingCols(msfg, grnlrArr, grnColTypeArr, EndRow_cat, grnlrArr_Ubound)
            Else
                ' Identical column lists mean the key column types apply one-to-one.
                If Trim(GrnlrStr) = Trim(pkstr) Then
                    'no need to take care for ubound
                    grnColTypeArr = VB6.CopyArray(PKColtypeArr)
                Else
                    ReDim grnColTypeArr(IIf(grnlrArr_Ubound <> -2, grnlrArr_Ubound, UBound(grnlrArr)))

                    For i = LBound(grnlrArr) To IIf(grnlrArr_Ubound <> -2, grnlrArr_Ubound, UBound(grnlrArr))
                        Col_found = False
                        For j = LBound(PKArr) To IIf(PKArr_Ubound <> -2, PKArr_Ubound, UBound(PKArr))
                            If grnlrArr(i) = PKArr(j) Then
                                grnColTypeArr(i) = PKColtypeArr(j)
                                Col_found = True
                                Exit For
                            End If
                        Next j
                        If Col_found = False Then
                            grnColTypeArr(i) = Trim(checkfordatavalidity(Trim(msfg.TextMatrix(iRow, 11)), Trim(msfg.TextMatrix(iRow, 15)), grnlrArr(i)))
                        End If
                    Next i
                End If
            End If
        End If

        Exit Sub

LocalErrorHandler:
        msglog(Err.Description & Space(10) & "getgrnlrcoltypes", False, True)
    End Sub

    Public Sub move_einvoice_todatapath(ByVal DDstring As String)

        On Error GoTo LocalErrorHandler
        Dim fso As New Scripting.FileSystemObject
        Dim invoicepath As String
        Dim einvoiceSpecificfolder As String
        Dim gstin As String
        Dim invoiceURL As String
        Dim filelen As Integer
        Dim filePostfix As Integer = 1
        Dim FinalPath As String

        ''2) User should provide the directory/location where these PDF’s and the JSON data file for IRN generation is to be
        gstin = getArgColVal("GST_ENVOICE_GSTIN", DDstring)
        ' One folder per GSTIN per calendar day, created on first use.
        einvoiceSpecificfolder = GSTdata_folder_path & "\E-Invoice\" + gstin + "\Invoice" + "\" & VB6.Format(VB.Now, "dd-mmm-yyyy")


        If (Not fso.FolderExists(einvoiceSpecificfolder)) Then
            CreateFolderRecursive(einvoiceSpecificfolder)
            'Mark Ends|Purpose|07 Nov 2019 | Inclusion of E-Invoice feature as a part of ROW Identifier Update
        End If


        'DD string has changed iff the SUCCESSFULLY DOWNLOADED PDF NOT FOUND then it would be having "<SUCCESS_PDF_NOT_FOUND|YES" else "<FAILED_DWNLD_PATH|No DWNLD Path found<FAILED_DWNLD_PATH|No DWNLD Path found"
        invoiceURL = getArgColVal("SUCCESS_DWNLD_PATH", DDstring)

        If getArgColVal("SUCCESS_PDF_NOT_FOUND", DDstring) = "YES" Then
            'the pdf was not found by filtering so we wud write the error json RAT on the same folder as einvoice pdf
            'Mark Starts|Purpose|06 Nov 2019 | Inclusion of E-Invoice feature as a part of ROW Identifier Update
            'Appended the timestamp in Excel Rat file name so that it wud not be overrided in the repetitive downlaod with event occurence
            FinalPath = einvoiceSpecificfolder + "\" & Mid(fso.GetFileName(invoiceURL), 1, InStr(1, fso.GetFileName(invoiceURL), ".") - 1) + "_" & Format(VB.Now, "dd-MMM-yyyy hh.mm.ss tt") + ".xlsx"
            'Mark Ends|06 Nov 2019 | Inclusion of E-Invoice feature as a part of ROW Identifier Update
        Else
            'Mark Starts|Purpose|09 Nov 2019 | Inclusion of E-Invoice feature as a part of ROW Identifier Update
            'the pdf has been found by filtering so simply copy and paste the file to the target location and increment the Postfix as the name of file
            'E-invoice-1.pdf, E-invoice-2.pdf and so on..till ...E-invoice-n.pdf| n = # of totaldwnldPDFs
            FinalPath = einvoiceSpecificfolder + "\" + "E-invoice-" & filePostfix & ".pdf"


            ' Takes the first free number counting from 1. With E-invoice-1.pdf and
            ' E-invoice-2.pdf present the file becomes E-invoice-3.pdf, and a gap such as a
            ' missing -1 is reused.
            While fso.FileExists(FinalPath)
                filePostfix = filePostfix + 1
                FinalPath = einvoiceSpecificfolder + "\" + "E-invoice-" & filePostfix & ".pdf"
            End While

            'Mark Ends|09 Nov 2019 | Inclusion of E-Invoice feature as a part of ROW Identifier Update
        End If

        CopyFileNew(invoiceURL, FinalPath, False, "DDEeventexecute", 5)

        ' Messages only show when no failed download path is reported. When the PDF was not found,
        ' the written workbook is opened for the user.
        If Trim(getArgColVal("FAILED_DWNLD_PATH", DDstring)) = "" Then
            If getArgColVal("SUCCESS_PDF_NOT_FOUND", DDstring) = "YES" Then
                CheckAndShellExecute(frmmain, "open", FinalPath, "", "", 3, True, 0)
                ShowPopUpMsg("#MsgID$291|", False, "", "")
            Else
                ShowPopUpMsg("#MsgID$280|", False, "", "")
            End If
        End If

        Exit Sub
LocalErrorHandler:
        msglog(Err.Description & Space(10) & "move_einvoice_todatapath", False, True)
    End Sub

    Private Sub gstr3b_iffchekbox_tick()
        On Error GoTo LocalErrorHandler
        Dim row_tobe_checked_with_index As Integer
        Dim col_tobeCHECKD_WITH_INDEX As Integer

        ' Row key and column index are packed as "key|column", and the column part is converted to
        ' Integer on assignment.
        Dim rowSETofCell = Split("1.04.05.00.00.00|3", "|")

        row_tobe_checked_with_index = -1

        row_tobe_checked_with_index = searchforindex(frmfbt.msfg1, rowSETofCell(0), 0, 0, False, 1, "")

        If row_tobe_checked_with_index <> -1 Then
            col_tobeCHECKD_WITH_INDEX = rowSETofCell(1)
            Dim chkSTR As String
            chkSTR = ModProcessFormula.GetOrPutStr(frmfbt.msfg1, "CHECKBOX," & col_tobeCHECKD_WITH_INDEX & "," & row_tobe_checked_with_index, False, False)

            ' Only an unticked box is ticked, so the formulas are not rerun when it is already Y.
            If UCase(Trim(chkSTR)) <> "Y" Then
                ModProcessFormula.GetOrPutStr(frmfbt.msfg1, "CHECKBOX," & col_tobeCHECKD_WITH_INDEX & "," & row_tobe_checked_with_index & ",Y", True, True)
                ' processformula runs with the shared rowsel pointing at the ticked row, and the
                ' previous selection is put back afterwards.
                Dim mysaverowsel As Integer = rowsel

                rowsel = row_tobe_checked_with_index
                processformula(frmfbt.msfg1, rowsel, False, False, False, False, False, False, "", 0)
                rowsel = mysaverowsel

            End If
        End If

        Exit Sub
LocalErrorHandler:
        msglog(Err.Description & Space(10) & "gstr3b_iffchekbox_tick", False, True)
    End Sub


End Module
