' Imports a delimited Form 26AS text file into a grid, checks and reshapes it, and passes it on to
' Append_data_to_grd. formatForm26AS_Grid drives the flow: Load_Form26AS_Txt_to_grd fills the
' grid, then the routine checks the title, drops empty or note-only rows, shifts one column in the
' 15G/15H section, rejects files created on or before a fixed cutoff, and appends an end marker
' after the GSTR-3B part. The shared values Form26asTxtImprt and ay_First_part decide which of
' these steps run. import_adv_sa_tax_from_prefill_json separately converts a prefill JSON through
' an external converter into a new frmmain.MsfgInter grid and keeps it only when its tagged value
' matches frmmain.txtname(6).
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft
Imports ADODB
Imports System.Text

Partial Friend Class frmEreturnSubmit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets bResult to False on any rejection or error. inform_user_data_not_imported is only
    ''' passed through to Append_data_to_grd, which may set it.
    ''' </summary>
    Public Sub formatForm26AS_Grid(ByRef Msfgform26AS As AxwingridCAERPV1.Axwingrid, ByRef MsfgRead26AS As AxwingridCAERPV1.Axwingrid, ByVal filePath As String, Optional ByRef bResult As Boolean = True, Optional ByRef inform_user_data_not_imported As Byte = 0)
        On Error GoTo ErrHand
        Dim Flag As Byte
        Dim form_26as_note As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim Str_File_Creation_date As String
        Dim Form_26as_sr As Integer
        Dim form_26as_sr_last_part As Integer
        Dim Found_Form_26as_sr As Integer
        Dim Form_26_sr As Boolean
        Dim form_26_note As String

        ' Both note texts are used in the row cleanup below, where a cell containing either one
        ' counts as empty.
        form_26as_note = GetGlobalConstantValue("26ASNoTrasction", "")
        form_26_note = GetGlobalConstantValue("26AS_Note", "")

        ' The grid is cleared first so that rows from an earlier import are not mixed into this
        ' file's rows.
        Msfgform26AS.Cols = 0 : Msfgform26AS.Rows = 0
        Load_Form26AS_Txt_to_grd(Msfgform26AS, filePath)
        ' The title check runs only when Form26asTxtImprt is 1 or more. The title must be in row
        ' 0, column 1, and either accepted heading passes.
        If Form26asTxtImprt >= 1 Then '' it means input file is existing
            If Msfgform26AS.Cols > 1 And Msfgform26AS.Rows > 0 Then
                If UCase(Trim(Msfgform26AS.get_TextMatrix(0, 1))) <> "FORM 26AS" And UCase(Trim(Msfgform26AS.get_TextMatrix(0, 1))) <> "ANNUAL TAX STATEMENT" Then
                    modTB.MsgWelrezo("1133", "", "", "")
                    bResult = False
                    Exit Sub
                End If
            Else
                modTB.MsgWelrezo("1133", "", "", "")
                bResult = False
                Exit Sub
            End If
        End If

        ' Rows are walked bottom-up so that RemoveItem does not shift rows that have not been
        ' visited yet. A row is removed only if each of its cells is blank or holds a note. The
        ' first real cell sets Flag to 0 and stops the scan of that row.
        For i = Msfgform26AS.Rows - 1 To 0 Step -1
            For j = 0 To Msfgform26AS.Cols - 1
                If Trim(Msfgform26AS.get_TextMatrix(i, j)) = "" Or InStr(1, Msfgform26AS.get_TextMatrix(i, j), form_26as_note, CompareMethod.Text) > 0 Or InStr(1, Msfgform26AS.get_TextMatrix(i, j), form_26_note, CompareMethod.Text) > 0 Then
                    Flag = 1
                Else
                    Flag = 0
                    Exit For
                End If
            Next
            If Flag = 1 Then
                Msfgform26AS.RemoveItem(i)
            End If
        Next

        ' An assessment year starting in 2023 or later uses the PART-II/PART-III headings, and
        ' earlier years use the PART A1/A2 headings. getrownum returns -1 when a heading is
        ' missing.
        If ay_First_part >= 2023 Then
            Form_26as_sr = getrownum("PART-II - Details of Tax Deducted at Source for 15G / 15H", 1, Msfgform26AS, 1)
        Else
            Form_26as_sr = getrownum("PART A1 - DETAILS OF TAX DEDUCTED AT SOURCE for 15G / 15H", 1, Msfgform26AS, 1)
        End If

        If ay_First_part >= 2023 Then
            form_26as_sr_last_part = getrownum("PART-III - Details of Transactions under Proviso to section 194B/First Proviso to sub-section (1) of section 194R/ Proviso to sub-section(1) of section 194S", 1, Msfgform26AS, 1)
        Else
            form_26as_sr_last_part = getrownum("PART A2 - Details of Tax Deducted at Source on Sale of Immovable Property u/s 194IA/ TDS on Rent of Property u/s 194IB / TDS on payment to resident contractors and professionals u/s 194M (For Seller/Landlord of Property/Payee of resident contractors and professionals)", 1, Msfgform26AS, 1)

            ' Falls back to the shorter, older wording of the PART A2 heading.
            If form_26as_sr_last_part = -1 Then
                form_26as_sr_last_part = getrownum("PART A2 - DETAILS OF TAX DEDUCTED AT SOURCE ON SALE OF IMMOVABLE PROPERTY U/S 194IA(FOR SELLER OF PROPERTY)", 1, Msfgform26AS, 1)
            End If

        End If

        If Not (Form_26as_sr = -1) And Not (form_26as_sr_last_part = -1) Then

            ' The end row becomes the row just above the next part's heading, so the shift below
            ' touches only rows of the 15G/15H section.
            form_26as_sr_last_part = form_26as_sr_last_part - 1
            ' Looks for the "Date of Booking" column in the row three below the section heading.
            Found_Form_26as_sr = getcolnum("Date of Booking", Msfgform26AS, Form_26as_sr + 3, "", False)
            If Found_Form_26as_sr <> -1 Then
                ' Each section row is shifted one cell right from the found column, and that
                ' column is then cleared. Example: with Cols = 8 and the column at 5, column 6
                ' moves to 7, column 5 moves to 6, and column 5 is blanked. The old value in
                ' column 7 is overwritten.
                For i = Val(Form_26as_sr) + 1 To form_26as_sr_last_part
                    For j = Msfgform26AS.Cols - 2 To Found_Form_26as_sr Step -1
                        Msfgform26AS.set_TextMatrix(i, j + 1, Msfgform26AS.get_TextMatrix(i, j))
                    Next
                    Msfgform26AS.set_TextMatrix(i, Found_Form_26as_sr, "")
                Next
            End If


        End If

        If Form26asTxtImprt >= 1 Then
            For i = 0 To Msfgform26AS.Rows - 1
                ' The creation date is read from the cell directly below the "File Creation Date"
                ' label.
                If UCase(Trim(Msfgform26AS.get_TextMatrix(i, 0))) = UCase("File Creation Date") Then
                    Str_File_Creation_date = UCase(Trim(Msfgform26AS.get_TextMatrix(i + 1, 0)))
                    If Str_File_Creation_date <> "" Then
                        ' The value is passed with a dd-mmm-yyyy format spec to
                        ' get_required_format before CDate parses it.
                        Str_File_Creation_date = get_required_format(Str_File_Creation_date & ",dd-mmm-yyyy)")
                        ' A DateDiff of 0 or more means the file was created on or before the
                        ' cutoff, so the file is rejected.
                        If DateDiff(DateInterval.Day, CDate(Str_File_Creation_date), CDate("10-Aug-2015")) >= 0 Then
                            modTB.MsgWelrezo("1387", "", "", "")
                            bResult = False
                            Exit Sub
                        End If
                    End If
                    ' Only the first "File Creation Date" label is checked.
                    Exit For
                End If
            Next i
        End If

        ' For years from 2021 on, a grid that has the PART H heading gets an extra last row with
        ' "ENDROW" in column 1. This marks where the data ends.
        If ay_First_part >= 2021 Then
            For k = 0 To Msfgform26AS.Rows - 1
                If UCase(Trim(Msfgform26AS.get_TextMatrix(k, 1))) = "PART H - DETAILS OF TURNOVER AS PER GSTR-3B" Then
                    Form_26_sr = True

                    Exit For
                End If
            Next
            If Form_26_sr = True Then
                Msfgform26AS.AddItem("")
                Msfgform26AS.set_TextMatrix(Msfgform26AS.Rows - 1, 1, "ENDROW")   'to differenciate
            End If

        End If

        ' The reshaped grid is handed on together with MsfgRead26AS. An outcome of 3 in
        ' inform_user_data_not_imported comes back from this call.
        Append_data_to_grd(Msfgform26AS, MsfgRead26AS, inform_user_data_not_imported)
        If inform_user_data_not_imported = 3 Then Exit Sub
        Exit Sub
' Errors are logged, and bResult is set to False.
ErrHand:
        ' Any runtime error is logged under this routine's name, and the import is reported as
        ' failed.
        msglog(Err.Description & Space(10) & "FrmEret_formatForm26AS_Grid", False, True)
        bResult = False
    End Sub

    ''' <summary>
    ''' Does nothing if the file is missing, which leaves the grid empty, so the caller's title
    ''' check then rejects it.
    ''' </summary>
    Private Sub Load_Form26AS_Txt_to_grd(ByRef msfg As AxwingridCAERPV1.Axwingrid, ByVal filePath As String)
        On Error GoTo ErrHand
        Dim filer As String
        Dim FSO As New Scripting.FileSystemObject
        If FSO.FileExists(filePath) Then
            ' The bytes are decoded as ASCII, so any non-ASCII byte becomes "?".
            filer = Encoding.ASCII.GetString(FileBytesRead(Trim(filePath), 0))            ''Assign file to String
            ' Carets become tabs so that each caret-separated field goes into its own grid column.
            filer = Replace(filer, "^", vbTab)
            ' CRLF is collapsed to LF before lone CRs are converted, so a CRLF pair never turns
            ' into two breaks. Example: "a^b" CRLF "c" CR "d" becomes "a", tab, "b", CRLF, "c",
            ' CRLF, "d".
            filer = Replace(filer, vbCrLf, vbLf) '' Replace vbcrlf to vblf
            filer = Replace(filer, vbCr, vbLf)   '' Replace vbcr to vblf
            filer = Replace(filer, vbLf, vbCrLf)                                       '' Replace vblf to vbcrlf
            ' The normalised text goes to modTB.CopyFrmClipboardToGrd, which fills msfg.
            modTB.CopyFrmClipboardToGrd(filer, msfg, Nothing, -1, 1, 1, True)
        End If
        FSO = Nothing
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "FrmEret_Load_Form26AS_Txt_to_grd", False, True)
    End Sub

    ''' <summary>
    ''' Runs only when the assessment year starts in 2023 or later, the self-assessment checkbox is
    ''' ticked and Form26asTxtImprt is 2. inform_user_prefill_data_not_imported becomes 1 when the
    ''' values do not match, and 2 when the file is empty or the conversion gives no output.
    ''' </summary>
    Private Sub import_adv_sa_tax_from_prefill_json(ByRef dummyGrid As Integer, ByRef can_continue_prefill_import As Byte, Optional ByRef inform_user_prefill_data_not_imported As Byte = 0)
        'sub will update can_continue_prefill_import as below
        '0   -> can't continue
        '1   -> can continue prefill extraction 

        'sub will update dummyGrid = -1 if gets unloaded in case if is pan in prefil json!=pan in file
        can_continue_prefill_import = 0
        Try
            Dim FSO As Scripting.FileSystemObject = New Scripting.FileSystemObjectClass
            Dim prefill_json_path_dat As String
            Dim prwinpath As String
            Dim row As Integer
            Dim lineArray() As String = Nothing
            row = -1
            If ay_First_part >= 2023 AndAlso frmVbBrowserPopUp.chkAdvSelfASSMNT.CheckState = CheckState.Checked AndAlso Form26asTxtImprt = 2 Then
                If Trim(frmVbBrowserPopUp.prefill_json_path) <> "" Then

                    If FSO.FileExists(frmVbBrowserPopUp.prefill_json_path) Then
                        ' A file whose trimmed text is empty or reads "NULL" is treated as having
                        ' no prefill data.
                        If Trim(My.Computer.FileSystem.ReadAllText(frmVbBrowserPopUp.prefill_json_path)) <> "" AndAlso UCase(Trim(My.Computer.FileSystem.ReadAllText(frmVbBrowserPopUp.prefill_json_path))) <> "NULL" Then

                            prefill_json_path_dat = Miscdb_Folder_Path & "\Json.txt"
                            prwinpath = frmVbBrowserPopUp.prefill_json_path + "|" + prefill_json_path_dat

                            ' A leftover Json.txt is deleted first, so that the existence check
                            ' after the converter proves output from this run. If the delete
                            ' fails, the routine aborts.
                            If FSO.FileExists(prefill_json_path_dat) Then
                                If Not ModFilter.DeleteFileNew(prefill_json_path_dat, "import_adv_sa_tax_from_prefill_json", "") Then
                                    SpecialErrorMsgLog("Form26as_Prefill_json_Error_unable_to_delete_Json_txt", "import_adv_sa_tax_from_prefill_json", "", Nothing, True, False, False, False, -1)
                                    frmVbBrowserPopUp.prefill_json_path = ""
                                    FSO = Nothing
                                    Exit Sub
                                End If
                            End If

                            ' The converter gets a single argument made of the input and output
                            ' paths joined by "|".
                            CheckAndShell(curdir1 & "\SupportPrg\JsonToDat\JsonToDat.exe", prwinpath, False, AppWinStyle.Hide, 300000, "")

                            If Not FSO.FileExists(prefill_json_path_dat) Then 'IF AFTER CONVERSION FROM JSON TO DAT, DAT DOESNOT EXISTS CRASH
                                frmVbBrowserPopUp.prefill_json_path = ""
                                FSO = Nothing
                                inform_user_prefill_data_not_imported = 2
                                SpecialErrorMsgLog("Form26as_Prefill_json_Error_json_to_dat_error", "import_adv_sa_tax_from_prefill_json", "", Nothing, True, False, False, False, -1)
                                Exit Sub
                            End If


                            ' The new grid takes the next control-array index. It stays loaded for
                            ' the caller only when can_continue_prefill_import becomes 1.
                            ' Otherwise it is unloaded and dummyGrid is set to -1.
                            dummyGrid = frmmain.MsfgInter.UBound + 1
                            frmmain.MsfgInter.Load(dummyGrid)
                            frmmain.MsfgInter(dummyGrid).Name = getArrayGridname(frmmain.MsfgInter(dummyGrid).Name, dummyGrid)
                            frmmain.MsfgInter(dummyGrid).Rows = 0
                            frmmain.MsfgInter(dummyGrid).Cols = 0

                            FileReadWrite(prefill_json_path_dat, False, 25, "", "RA", lineArray, "", frmmain.MsfgInter(dummyGrid), "", "", False, True, "latefee_amt_notproper", False, Nothing)
                            For row = 0 To frmmain.MsfgInter(dummyGrid).Rows - 1
                                ' A row matches when column 0 equals the PAN_TAG_IN_PREFILL_JSON
                                ' constant and column 3 equals txtname(6), ignoring spaces and
                                ' case. For example, "abc de" matches "ABCDE".
                                If UCase(Trim(frmmain.MsfgInter(dummyGrid).get_TextMatrix(row, 0))) = UCase(Trim(GetGlobalConstantValue("PAN_TAG_IN_PREFILL_JSON", ""))) Then
                                    If UCase(Trim(Replace(frmmain.MsfgInter(dummyGrid).get_TextMatrix(row, 3), " ", ""))) = UCase(Trim(Replace(frmmain.txtname(6).Text, " ", ""))) Then
                                        can_continue_prefill_import = 1
                                        Exit For
                                    End If
                                End If
                            Next
                            If can_continue_prefill_import = 0 Then
                                inform_user_prefill_data_not_imported = 1
                                SpecialErrorMsgLog("Form26as_Prefill_json_Error_PAN_in_prefill_json_doesnot_match_with_pan_in_tax_file", "import_adv_sa_tax_from_prefill_json", "", Nothing, True, False, False, False, -1)
                                frmmain.MsfgInter.Unload(dummyGrid)
                                dummyGrid = -1
                            End If
                        Else
                            inform_user_prefill_data_not_imported = 2
                            SpecialErrorMsgLog("Form26as_Prefill_json_Error_prefill_json_file_path_is_set_but_file_is_empty", "import_adv_sa_tax_from_prefill_json", "", Nothing, True, False, False, False, -1)
                        End If
                    Else
                        SpecialErrorMsgLog("Form26as_Prefill_json_Error_prefill_json_file_path_is_set_but_file_does_not_exists", "import_adv_sa_tax_from_prefill_json", "", Nothing, True, False, False, False, -1)
                    End If

                    ' The prefill path is cleared once the file has been tried, so a later call
                    ' does not process it again.
                    frmVbBrowserPopUp.prefill_json_path = ""

                Else
                    SpecialErrorMsgLog("Form26as_Prefill_json_Error_prefill_json_file_path_not_set_for_AY", "import_adv_sa_tax_from_prefill_json", "", Nothing, True, False, False, False, -1)
                End If
            End If
            FSO = Nothing
        Catch ex As Exception
            ' Exceptions are only logged, and can_continue_prefill_import keeps whatever value it
            ' had reached.
            msglog(Err.Description & Space(10) & "import_adv_sa_tax_from_prefill_json", False, True)
        End Try
    End Sub
End Class
