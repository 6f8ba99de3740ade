' Imports a partner's firm details from firm files into the main grid, then optionally looks up
' the partner PAN's name in a local PAN database. ImportDataFrom_FirmFile reads a "^"-separated
' list of import entries and finds each firm file by its firm PAN. It compares the stored details
' with the file's details through GetFirmDetailsFromArgValue, then writes the new details, status
' and warning tags back into the grid cell and reruns that row's formulas. filemodule.frow is
' zeroed during the import and restored on every exit after it was saved, including the error
' path. The remaining routines are small wrappers: one delegates key allotment and one stores a
' stage string in a grid cell.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Scripting
Partial Module modFunction4

    ''' <summary>
    ''' Returns 1 when any grid cell or PAN data was changed; otherwise it keeps the Byte default of
    ''' 0. The early guards exit before frow is touched, so they need no restore.
    ''' </summary>
    Public Function ImportDataFrom_FirmFile(Optional ByVal ImportDet_CurrSW As String = "", Optional ByVal FromFile As Boolean = False) As Byte
        On Error GoTo Err1
        Dim i As Integer, row_old As Integer
        Dim myrs As ADODB.Recordset, TDSCon As ADODB.Connection
        Dim strPartnerPAN As String
        Dim strFirmPAN As String
        Dim strFirmFilePath As String
        Dim bFile_Exists As Boolean

        Dim str As String = "", arr_firm_det(7) As String, arr_firm_det_frm_file(7) As String, arr_Partner_Details() As String = New String(6) {}
        Dim CurrSW() As String, c As Integer
        Dim fso As New FileSystemObject
        Dim bIsMatch As Boolean

        Dim CurrCol As Integer, tmpRev As Integer

        Dim lvlRow As Integer

        Dim bDoFirmDetailsMatch As Boolean
        Dim str_err_bup As String
        Dim sPANNoSpace As String, sPANSpaced As String
        Dim sFirstName As String, sMiddleName As String, sLastName As String, sFullName As String
        Dim sImportStatus As String
        Dim sImportWarning As String

        ' The caller's frow is saved here because it is zeroed below and must be put back at the
        ' end and in the error handler.
        row_old = filemodule.frow
        If filemodule.GST_Software = 1 Then
            Exit Function
        End If

        If (filemodule.FileLockedByError = 1) Then
            Exit Function
        End If

        ' For assessment years from 2022, and for an updated return, a non-empty cell (1,26) stops
        ' the import entirely.
        If filemodule.ay_First_part >= 2022 Then
            If Trim(frmMain.msfg1.TextMatrix(1, 26)) <> "" Then
                Exit Function
            End If
        End If

        If Trim(frmMain.msfg1.TextMatrix(2, 3)) = "Updated Return" Then
            If Trim(frmMain.msfg1.TextMatrix(1, 26)) <> "" Then
                Exit Function
            End If
        End If

        ' The partner PAN is the key looked up inside each firm file, so an empty PAN leaves
        ' nothing to import.
        strPartnerPAN = UCase(Trim(frmMain.txtname(6).Text))

        If strPartnerPAN = "" Then
            Exit Function
        End If

        If UCase(Trim(frmMain.msfg1.TextMatrix(0, 30))) = "TRUE" Then
            Exit Function
        End If

        filemodule.frow = 0

        Dim sOrg_Rev As String
        ' The formula classifies the return, for example as Original, Revised, Defective,
        ' Rectified or Updated Return, with a 0–3 code before 2013. Only ORIGINAL is checked next:
        ' if cell (5,25) already holds a tag of that name, the import is skipped and frow is
        ' restored.
        sOrg_Rev = Trim(get_result_from_formula(frmMain.msfg1, "S#$X={[GETVALF(@0.03.00.00.00.00IN3)]},$Y={[GETVALF(@0.03.00.00.00.00IN4)]},$Z={[GETVALF(@0.07.00.00.00.00IN9)]}E#[IF([MID([GETVALF(@0.01.00.00.00.00IN3)],1,4)]<2013)?[IF($X=Revised)?[IF($Y=Rectified)?3:2]:[IF($Y=Rectified)?1:0]]:[IF($X=Updated Return)?Updated Return:[IF([FORM1GETVALF(@1.04.01.00.00.00IN2)]=139(8A) - Updated return)?Updated Return:[IF($X=Revised)?[IF($Z=Defective)?Revised_Defective:[IF($Y=Rectified)?Revised_Rectified:Revised]]:[IF($Z=Defective)?Defective:[IF($Y=Rectified)?Rectified:Original]]]]]]"))

        If UCase(Trim(sOrg_Rev)) = "ORIGINAL" Then
            If GetOrSetArgValue(frmMain.msfg1.TextMatrix(5, 25), "%S%" & sOrg_Rev & "%M%", "%E%", "", False, "") <> "" Then
                filemodule.frow = row_old
                Exit Function
            End If
        End If

        Dim sFirmFile_AddressDetails As String
        sFirmFile_AddressDetails = GetGlobalConstantValue("PartnerDetailsAddressFirmFile", "")


        ' The constant is split at its first "|", so "A|B" gives slot 0 = "A" and slot 1 = "B";
        ' slots 2 and 3 are fixed. Slots 4–6 are reset for every entry and read after the lookup:
        ' slot 4 as a "YES" password flag and slot 6 as FIRMFILENUM.
        arr_Partner_Details(0) = Trim(Mid(sFirmFile_AddressDetails, 1, InStr(1, sFirmFile_AddressDetails, "|", CompareMethod.Binary) - 1))
        arr_Partner_Details(1) = Mid(sFirmFile_AddressDetails, InStr(1, sFirmFile_AddressDetails, "|", CompareMethod.Binary) + 1)
        arr_Partner_Details(2) = "0.07.00.00.00.00"
        arr_Partner_Details(3) = 5
        filemodule.frow = 0

        ' With no spec from the caller, the list comes from the FIRMIMPORT formula; each "^" entry
        ' carries FIRM_PAN, INDEX and COLNO tags.
        If ImportDet_CurrSW = "" Then
            ImportDet_CurrSW = get_result_from_formula(frmMain.msfg1, GetGlobalConstantValue("FIRMIMPORT", ""))
        End If

        CurrSW = Split(ImportDet_CurrSW, "^")

        ' An empty spec sets c to -1 so the loop body never runs.
        If ImportDet_CurrSW = "" Then
            c = -1
        Else
            c = UBound(CurrSW)
        End If

        For i = 0 To c
            sImportWarning = ""
            sImportStatus = ""

            arr_Partner_Details(4) = ""
            arr_Partner_Details(5) = ""
            arr_Partner_Details(6) = ""

            ' Blank entries do nothing and fall through to Next1, where the per-entry arrays are
            ' cleared.
            If Trim(CurrSW(i)) = "" Then
            ElseIf filemodule.GST_Software = 1 Then
                GoTo Next1
            Else
                ''Get Firm PAN
                strFirmPAN = GetOrSetArgValue(Trim(CurrSW(i)), "%S%FIRM_PAN%M%", "%E%", "", False, "")
                str = ""
                bFile_Exists = False
                If Trim(strFirmPAN) <> "" Then

                    ' An empty path means no firm file, so str stays "" and bFile_Exists is false;
                    ' a blank firm PAN ends the same way. bFile_Exists is passed to the detail
                    ' lookup and is only read again afterwards.
                    strFirmFilePath = GetFirmFilePathFromMISGivenPAN(strFirmPAN, False, False, "", False)
                    If strFirmFilePath <> "" Then
                        bFile_Exists = True
                        str = GetFirmFilePartnerDetailsGivenPAN(strFirmFilePath, strPartnerPAN, bFile_Exists, arr_Partner_Details)
                    Else
                        bFile_Exists = False
                    End If


                End If

                ''Get Decription of import
                Dim sDescription As String = GetOrSetArgValue(Trim(CurrSW(i)), "%S%INDEX%M%", "%E%", "", False, "")
                ''Compare column with Description
                CurrCol = searchforindex(frmMain.msfg1, sDescription, 0, 0, False, 0, "")

                ' CurrCol is used as the row index and tmpRev, from COLNO, as the column; a search
                ' result of 0 or less skips the entry.
                If CurrCol > 0 Then
                    tmpRev = CInt(Val(GetOrSetArgValue(Trim(CurrSW(i)), "%S%COLNO%M%", "%E%", "", False, "")))
                    If frmMain.msfg1.TextMatrix(CurrCol, tmpRev) <> "" Then
                        GetFirmDetailsFromArgValue(frmMain.msfg1.TextMatrix(CurrCol, tmpRev), arr_firm_det)
                    End If
                    If str <> "" Then
                        GetFirmDetailsFromArgValue(str, arr_firm_det_frm_file)
                    End If

                    ' bIsMatch becomes true if any stored field is non-blank, meaning an earlier
                    ' import exists. bDoFirmDetailsMatch turns false at the first differing slot.
                    ' For example, the same PAN with FIRM_SHARE 50 stored against 40 in the file
                    ' is a mismatch. Slot 7 is never filled, so it always compares equal.
                    bDoFirmDetailsMatch = True
                    bIsMatch = False
                    If frmMain.msfg1.TextMatrix(CurrCol, tmpRev) <> "" Or str <> "" Then
                        For lvlRow = 0 To UBound(arr_firm_det)
                            If Trim(arr_firm_det(lvlRow)) <> "" Then
                                bIsMatch = True
                            End If
                            If arr_firm_det(lvlRow) <> arr_firm_det_frm_file(lvlRow) Then
                                bDoFirmDetailsMatch = False
                                If frmMain.msfg1.TextMatrix(CurrCol, tmpRev) = "" Then
                                    Exit For
                                End If
                            End If
                        Next lvlRow
                    End If

                    ' When no file is found, the cell content is left as it is. The status depends
                    ' on the password flag in slot 4, and the "retained" suffix and the warning
                    ' are added only when earlier details exist.
                    If bFile_Exists = False Then
                        If UCase(arr_Partner_Details(4)) = "YES" Then
                            sImportStatus = "FIRM FILE PASSWORD PROTECTED"
                        Else
                            sImportStatus = "FIRM FILE NOT FOUND OR PASSWORD PROTECTED"
                        End If
                        If bIsMatch Then
                            sImportStatus = sImportStatus & ", LAST IMPORTED DETAILS RETAINED"
                        End If

                        If bIsMatch Then
                            If UCase(arr_Partner_Details(4)) = "YES" Then
                                sImportWarning = "FIRM FILE PASSWORD PROTECTED"
                            Else
                                sImportWarning = "FIRM FILE NOT FOUND OR PASSWORD PROTECTED"
                            End If
                        End If
                    Else
                        ' A found file without this partner gives str = "". If earlier details
                        ' exist, they differ from "", so the cell is overwritten with "", which is
                        ' the "deleted" case. With no earlier details, both sides are empty and
                        ' nothing is overwritten.
                        If str = "" Then
                            sImportStatus = "PARTNER PAN NOT FOUND IN FIRM FILE"
                            If bIsMatch Then
                                sImportStatus = sImportStatus & ", LAST IMPORTED DETAILS DELETED"
                            End If
                        Else
                            If bIsMatch Then
                                If bDoFirmDetailsMatch = True Then
                                    sImportStatus = "LAST IMPORTED DETAILS AND NEW DETAILS MATCH"
                                Else
                                    sImportStatus = "LAST IMPORTED DETAILS AND NEW DETAILS DO NOT MATCH"
                                End If
                            End If
                        End If

                        ' On a mismatch the cell is replaced by the file's string and stamped with
                        ' IMPORT_DATE and FIRMFILENUM. CHECK_DATE is stamped whenever a file is
                        ' found, so that case always returns 1.
                        If bDoFirmDetailsMatch = False Then
                            frmMain.msfg1.TextMatrix(CurrCol, tmpRev) = str
                            frmMain.msfg1.TextMatrix(CurrCol, tmpRev) = GetOrSetArgValue(frmMain.msfg1.TextMatrix(CurrCol, tmpRev), "%S%IMPORT_DATE%M%", "%E%", "", True, VB6.Format(VB.Now, FullDateFormat))

                            frmMain.msfg1.TextMatrix(CurrCol, tmpRev) = GetOrSetArgValue(frmMain.msfg1.TextMatrix(CurrCol, tmpRev), "%S%FIRMFILENUM%M%", "%E%", "", True, arr_Partner_Details(6))
                        End If

                        frmMain.msfg1.TextMatrix(CurrCol, tmpRev) = GetOrSetArgValue(frmMain.msfg1.TextMatrix(CurrCol, tmpRev), "%S%CHECK_DATE%M%", "%E%", "", True, VB6.Format(VB.Now, FullDateFormat))
                        ImportDataFrom_FirmFile = 1
                    End If

                    ' The status and warning tags are written only when their value changes,
                    ' including a change to ""; an unchanged entry therefore does not set the
                    ' return value.
                    If sImportStatus <> GetOrSetArgValue(frmMain.msfg1.TextMatrix(CurrCol, tmpRev), "%S%IMPORT_STATUS%M%", "%E%", "", False, "") Then
                        frmMain.msfg1.TextMatrix(CurrCol, tmpRev) = GetOrSetArgValue(frmMain.msfg1.TextMatrix(CurrCol, tmpRev), "%S%IMPORT_STATUS%M%", "%E%", "", True, sImportStatus)
                        ImportDataFrom_FirmFile = 1
                    End If

                    If sImportWarning <> GetOrSetArgValue(frmMain.msfg1.TextMatrix(CurrCol, tmpRev), "%S%IMPORT_WARNING%M%", "%E%", "", False, "") Then
                        frmMain.msfg1.TextMatrix(CurrCol, tmpRev) = GetOrSetArgValue(frmMain.msfg1.TextMatrix(CurrCol, tmpRev), "%S%IMPORT_WARNING%M%", "%E%", "", True, sImportWarning)
                        ImportDataFrom_FirmFile = 1
                    End If

                    ' The row's formulas are rerun only when new content was written. rowsel and
                    ' Processformula_calledproc are set for processformula; rowsel is left at
                    ' CurrCol afterwards.
                    If bFile_Exists And bDoFirmDetailsMatch = False Then
                        rowsel = CurrCol

                        Processformula_calledproc = "ImportDataFrom_FirmFile"

                        processformula(frmMain.msfg1, CurrCol, False, False, False, False, False, False, "", 0)

                        Processformula_calledproc = ""
                    End If

                End If
            End If
Next1:
            ' Both arrays are cleared because GetFirmDetailsFromArgValue fills them only when its
            ' source is non-empty; without this, the previous entry's fields would leak into the
            ' next comparison.
            Array.Clear(arr_firm_det, 0, arr_firm_det.Length)
            Array.Clear(arr_firm_det_frm_file, 0, arr_firm_det_frm_file.Length)
        Next
        filemodule.frow = row_old

        Array.Clear(arr_firm_det, 0, arr_firm_det.Length)
        Array.Clear(arr_firm_det_frm_file, 0, arr_firm_det_frm_file.Length)
        Array.Clear(arr_Partner_Details, 0, arr_Partner_Details.Length)

        ' The name lookup runs only if PANName.mdb exists, the year is 2015 or later, and FromFile
        ' is set. It is also skipped if cell (5,4) shows VALIDATION_FROM_IT_SITE = YES or PANNAME
        ' = Invalid PAN.
        If fso.FileExists(data_folder_path & "\OtherData\PANName.mdb") Then
            If filemodule.ay_First_part >= 2015 Then
                If FromFile = True Then
                    str_err_bup = "VALIDATION_FROM_IT_SITE"
                    str = "PANNAME"
                    If Not UCase(Trim(getArgColVal(str_err_bup, frmMain.msfg1.TextMatrix(5, 4)))) = "YES" And Not UCase(Trim(getArgColVal(str, frmMain.msfg1.TextMatrix(5, 4)))) = "INVALID PAN" Then

                        sPANNoSpace = Trim(Replace(strPartnerPAN, " ", ""))

                        ' For example, "ABCDE1234F" becomes "ABCDE 1234 F"; the query matches
                        ' either form, with quotes doubled.
                        sPANSpaced = Mid(sPANNoSpace, 1, 5) & " " & Mid(sPANNoSpace, 6, 4) & " " & Mid(sPANNoSpace, 10, 1)

                        TDSCon = New ADODB.Connection

                        str_err_bup = data_folder_path & "\OtherData\PANName.mdb"
                        If OpenCon_ReadonlyMdb(TDSCon, str_err_bup, False, False, -1, True, True, 0) Then
                            myrs = New ADODB.Recordset

                            ''added PAN condition in query
                            myrs.Open("select * from PANDetails where PAN='" & Replace(sPANSpaced, "'", "''") & "' or PAN='" & Replace(sPANNoSpace, "'", "''") & "'", TDSCon, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

                            If Not myrs.BOF And Not myrs.EOF Then
                                If IsDBNull(myrs.Fields("FirstName").Value) Then
                                    sFirstName = ""
                                Else
                                    sFirstName = CStr(myrs.Fields("FirstName").Value)
                                End If
                                If IsDBNull(myrs.Fields("MiddleName").Value) Then
                                    sMiddleName = ""
                                Else
                                    sMiddleName = CStr(myrs.Fields("MiddleName").Value)
                                End If
                                If IsDBNull(myrs.Fields("LastName").Value) Then
                                    sLastName = ""
                                Else
                                    sLastName = CStr(myrs.Fields("LastName").Value)
                                End If

                                ' With no first and no middle name, the last name stands alone.
                                ' Otherwise one pass replaces double spaces, so "A", "", "C" gives
                                ' "A  C" and then "A C".
                                If sFirstName = "" And sMiddleName = "" Then
                                    sFullName = sLastName
                                Else
                                    sFullName = Replace(sFirstName & Space(1) & sMiddleName & Space(1) & sLastName, Space(2), Space(1))
                                End If

                                ' The PAN cells are reset first and filled only when isValid reads
                                ' TRUE. Otherwise PANNAME is set to Invalid PAN in cell (5,4),
                                ' which makes the check above skip this lookup on later calls.
                                UpdatePANRelatedCells(0, "", "", "", "", "", True, False)

                                If IsDBNull(myrs.Fields("isValid").Value) = False AndAlso (UCase(Trim(CStr(myrs.Fields("isValid").Value))) = "TRUE") Then
                                    UpdatePANRelatedCells(1, Trim(sFirstName), Trim(sMiddleName), Trim(sLastName), Trim(sFullName), sPANSpaced, False, False)
                                Else
                                    AddToArgCol("PANNAME", "Invalid PAN", frmMain.msfg1, 5, 4, False)
                                End If
                                ImportDataFrom_FirmFile = 1
                            End If
                            myrs.Close()
                            myrs = Nothing
                        End If

                        If TDSCon.State = 1 Then
                            TDSCon.Close()
                        End If
                        TDSCon = Nothing

                    End If

                End If
            End If
        End If
        Exit Function

' The handler restores frow, logs the error with the routine name, and closes the connection and
' recordset. The return value keeps whatever was set before the error.
Err1:
        filemodule.frow = row_old
        str = Err.Description & Space(10) & "ImportDataFrom_FirmFile"

        msglog(str, False, True)
        close_adodbconnection_common(TDSCon, True)
        close_recordsetcommon(myrs, 0, 0, True)
        Exit Function

    End Function

    ''' <summary>
    ''' Fills slots 0–6 from the tagged string and leaves slot 7 untouched. The PAN has its spaces
    ''' removed, so spaced and unspaced forms compare equal. On error the failure is logged and the
    ''' array may be only partly filled.
    ''' </summary>
    Private Sub GetFirmDetailsFromArgValue(ByVal strArgVal As String, ByRef arr_firm_det() As String)
        On Error GoTo Err1
        Dim str As String

        arr_firm_det(0) = GetOrSetArgValue(strArgVal, "%S%FIRM_INTEREST%M%", "%E%", "", False, "")
        arr_firm_det(1) = GetOrSetArgValue(strArgVal, "%S%FIRM_SALARY%M%", "%E%", "", False, "")
        arr_firm_det(2) = Trim(Replace(GetOrSetArgValue(strArgVal, "%S%PAN%M%", "%E%", "", False, ""), " ", ""))
        arr_firm_det(3) = GetOrSetArgValue(strArgVal, "%S%FIRM_SHARE%M%", "%E%", "", False, "")
        arr_firm_det(4) = GetOrSetArgValue(strArgVal, "%S%FIRM_NAME%M%", "%E%", "", False, "")
        arr_firm_det(5) = GetOrSetArgValue(strArgVal, "%S%FIRM_AUDIT%M%", "%E%", "", False, "")
        arr_firm_det(6) = GetOrSetArgValue(strArgVal, "%S%DATE_92E%M%", "%E%", "", False, "")
        Exit Sub

Err1:
        str = Err.Description & Space(10) & "GetFirmDetailsFromArgValue"
        msglog(str, False, True)

    End Sub

    ''' <summary>
    ''' Hands the command line to CommonObj; any failure is only logged.
    ''' </summary>
    Public Sub RegKeyAllot_For_NewCust(ByVal cmdLine As String)
        On Error GoTo Err1

        CommonObj.RegKeyAllot_For_NewCust_fromDll(cmdLine)

        Exit Sub

Err1:
        Dim str As String
        str = Err.Description & Space(10) & "RegKeyAllot_For_NewCust" ''SUP-66391
        msglog(str, False, True)

    End Sub

    ''' <summary>
    ''' From assessment year 2020, replaces the value between the ±P± markers in cell (0,20) with
    ''' the given stage string; for earlier years it does nothing.
    ''' </summary>
    Public Sub subwindow_save_imported_char(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal existing_stage_str As String)
        On Error GoTo Err1
        Dim str As String
        If filemodule.ay_First_part >= 2020 Then
            msfg1.TextMatrix(0, 20) = GetOrSetArgValue(msfg1.TextMatrix(0, 20), "±P±", "±P±", "", True, existing_stage_str)
        End If

        Exit Sub
Err1:
        str = Err.Description & Space(10) & "subwindow_save_imported_char"
        msglog(str, False, True)
    End Sub

End Module
