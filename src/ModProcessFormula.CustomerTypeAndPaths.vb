' Looks up a customer's renewal and payment state from a price file, resolves data-file paths,
' finds separators outside bracketed regions, reads cells from form grids, expands short Windows
' paths and maps registry root names to handles. GetCustType picks between two price files, finds
' a header record to learn which column holds each field, then scans the data records and fills
' its ByRef outputs for the matching serial number. The other functions are independent of one
' another. All of them log errors through msglog instead of raising them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Scripting
Partial Module ModProcessFormula

    ''' <summary>
    ''' Returns "Unknown" unless a matching row has a positive SaralPercent, in which case it
    ''' returns "PaymentPending". The ByRef optional parameters are the real results. It also sets
    ''' the module-level showSendPayDetOnly to 2, 1 or 3, and it may shorten slNum in place.
    ''' </summary>
    Public Function GetCustType(ByRef slNum As String, Optional ByRef SaralPercent As String = "", Optional ByRef TDSPercent As String = "", Optional ByRef giveTotal As String = "", Optional ByRef BlockDate As String = "", Optional ByRef Discount As String = "", Optional ByRef updationYr As String = "", Optional ByRef SlNumExists As Boolean = False, Optional ByRef ReminderCnt As String = "", Optional ByRef PurchaseDate As String = "", Optional ByVal Avoidrenewalchk As Boolean = False, Optional ByRef commonSlno As String = "") As String
        'pls do increment for the return varible
        On Error GoTo err_Renamed
        Dim temp As Integer

        Dim blk As Integer
        Dim disc As Integer

        Dim Fnum As Integer
        Dim validfl As Boolean

        Dim FlNm As String
        Dim SALCOL As Integer

        Dim i As Integer

        Dim r As Integer
        Dim CnvrtDate As Integer

        Dim getDt As String
        Dim DateCol As Integer

        Dim giveCol As Integer
        Dim fso As New Scripting.FileSystemObjectClass
        Dim pth As String

        Dim ttempslnum As String
        Dim TA_Col As Integer

        Dim TA_str As String
        Dim TA_Num As Integer

        Dim TD_flnum As String
        Dim v As Integer

        Dim sealed_flnum As String
        Dim Tinsnum As String

        Dim TD_InsCol As Integer
        Dim tds_col As Integer

        Dim TCS_InsCol As Integer
        Dim comm As Integer

        Dim stateCol As Integer
        Dim CheckForCustExpiry As String

        Dim fl As Boolean
        Dim islatest As Boolean

        Dim w As Integer
        Dim updater As String

        Dim updYr As Integer
        Dim TA_Paidyr As Integer

        Dim TA_PaidMonth As Integer
        Dim renewalFileName As String

        Dim PriceCalcFileName As String
        Dim Getvalue As String

        Dim SalColout(25) As String
        Dim TDcolumn, updColrenewal, commColrenewal, SlnoColrenewal, TDpercentage, PaidDateColrenewal, GivetotColrenewal, ReminderCntColrenewal, BlockDateColrenewal, DiscountColrenewal, StateColrenewal As Integer
        Dim TA_purchaseMonth As Integer
        Dim TD_reqnum As String
        Dim TD_releasedwrongyr As Integer
        Dim reminderCntCol As Integer
        Dim iAl_Caniwork As Boolean
        Dim FileToClose As Integer
        Dim FilesTobeClosed() As Integer

        ' -1 marks the reminder column as not found, so older files without REMINDER_COUNT leave
        ' ReminderCnt untouched. Every other column index defaults to 0 when its header name is
        ' absent.
        reminderCntCol = -1
        showSendPayDetOnly = 2
        iAl_Caniwork = caniE
        fl = False
        islatest = False
        ' Both paths are built from CurDir1, so they depend on the current directory that was set
        ' before this call.
        renewalFileName = CurDir1 & "\Price\RenewalDetail.txt"
        PriceCalcFileName = CurDir1 & "\Price\PriceCal.txt"
        GetCustType = "Unknown"
        If slNum = "" Then Exit Function
        ' PriceCal.txt is used when it exists and either the renewal check is skipped or
        ' priceCalcFileIsLatest accepts it. Otherwise RenewalDetail.txt is used if it exists. If
        ' neither applies, fl stays False and "Unknown" is returned.
        If fso.FileExists(PriceCalcFileName) Then
            If Avoidrenewalchk = False Then
                If priceCalcFileIsLatest() = True Then ' if new column is exist then it is latest..
                    fl = True
                    islatest = True
                End If
            Else
                fl = True
                islatest = True
            End If
        End If
        If islatest = False And fso.FileExists(renewalFileName) Then fl = True
        If fl = True Then
            ' caniE is saved in iAl_Caniwork and forced False while the file is open. It is
            ' restored on both the normal exit and the error exit.
            caniE = False
            Fnum = FreeFile()
            If islatest = False Then
                FileOpen(Fnum, renewalFileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, -1)
                FileToClose = Fnum
            Else
                FileOpen(Fnum, PriceCalcFileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, -1)
                FileToClose = Fnum
            End If
            ' In PriceCal.txt the renewal header is not the first record. Records are read until
            ' one whose first field, decoded by Encrypt mode 1, is RENEWALDETAIL. In
            ' RenewalDetail.txt the first record is the header.
            If Not EOF(Fnum) Then
                If islatest = True Then
                    Do While Not EOF(Fnum)
                        FileGet(Fnum, SalColout)
                        ' r is still 0 here, so only the first field of each record is tested.
                        If UCase(Trim(Encrypt(SalColout(r), 1))) = "RENEWALDETAIL" Then Exit Do
                    Loop
                Else
                    FileGet(Fnum, SalColout)
                End If
                ' Each header field is decoded and upper-cased, and its name is mapped to the
                ' index where that value sits in every data record.
                For r = 0 To UBound(SalColout)
                    Select Case UCase(Trim(Encrypt(SalColout(r), 1)))
                        Case "SARALSLNO" : SALCOL = r
                        Case "TDSSLNO" : TD_InsCol = r
                        Case "COMMON_SLNO" : commColrenewal = r
                        Case "PERCENTAGE" : TDpercentage = r
                        Case "STATE" : StateColrenewal = r
                        Case "BLOCKDATE" : BlockDateColrenewal = r
                        Case "DISCOUNTDATE" : DiscountColrenewal = r
                        Case "UPDATIONYR" : updColrenewal = r
                        Case "GIVE_TOTAL" : GivetotColrenewal = r
                        Case "REMINDER_COUNT" : reminderCntCol = r
                        Case "DATE" : PaidDateColrenewal = r
                    End Select
                Next
                ' slNum is ByRef, so the caller sees the shortened value. For example, "12345678"
                ' becomes "1234567" and "123456" becomes "12345", while a 7-character number is
                ' kept as is.
                If Len(slNum) = 6 Or Len(slNum) = 8 Then slNum = Mid(slNum, 1, Len(slNum) - 1) 'bec if pass directly crafted sal sl no
            End If
            Do While Not EOF(Fnum)
                FileGet(Fnum, SalColout)
                ' In PriceCal.txt only rows tagged RENEWALDETAIL in their first field are
                ' considered. In RenewalDetail.txt every row is. A row only counts if its serial
                ' column decodes to a number greater than 0.
                If (islatest = True And UCase(Trim(Encrypt(SalColout(0), 1))) = "RENEWALDETAIL") Or islatest = False Then
                    If Val(Encrypt(SalColout(SALCOL), 1)) > 0 Then ' check next new entrade or not
                        FlNm = Encrypt(SalColout(SALCOL), 1)
                        ' Once a match has been seen, or the caller passed SlNumExists True, the
                        ' first row with a different serial ends the scan. This relies on a
                        ' customer's rows lying next to each other. Later matching rows overwrite
                        ' the outputs of earlier ones.
                        If SlNumExists = True AndAlso slNum <> FlNm Then
                            Exit Do
                        ElseIf (slNum <> "" AndAlso slNum = FlNm) Then
                            ' A positive TDS instalment column marks a TDS row, which supplies
                            ' only TDSPercent. A TDS percent of -1 sets showSendPayDetOnly to 1.
                            If Val(Encrypt(SalColout(TD_InsCol), 1)) > 0 Then
                                TDSPercent = Val(Encrypt(SalColout(TDpercentage), 1))
                                If Val(TDSPercent) = -1 Then showSendPayDetOnly = 1
                            Else
                                SaralPercent = Val(Encrypt(SalColout(TDpercentage), 1))
                                BlockDate = modFunction.datevalidity(Encrypt(SalColout(BlockDateColrenewal), 1), 0, 0)
                                Discount = datevalidity(Encrypt(SalColout(DiscountColrenewal), 1), 0, 0)
                                updationYr = Encrypt(SalColout(updColrenewal), 1)
                                giveTotal = Encrypt(SalColout(GivetotColrenewal), 1)
                                PurchaseDate = datevalidity(Encrypt(SalColout(PaidDateColrenewal), 1), 0, 0)
                                commonSlno = Encrypt(SalColout(commColrenewal), 1)

                                If reminderCntCol <> -1 Then ReminderCnt = Encrypt(SalColout(reminderCntCol), 1)
                                ' A positive percent means payment is pending, and a positive
                                ' give-total additionally sets mode 3. A percent of -1 sets mode 1
                                ' and blanks the discount date that was just read.
                                If Val(SaralPercent) > 0 Then
                                    GetCustType = "PaymentPending"
                                    'check customer is trail or not....
                                    If Val(giveTotal) > 0 Then showSendPayDetOnly = 3
                                ElseIf Val(SaralPercent) = -1 Then
                                    showSendPayDetOnly = 1
                                    Discount = ""
                                End If
                            End If
                            SlNumExists = True
                        End If
                    End If
                End If
            Loop
            ' FileClose takes an array of file numbers, so the single handle is wrapped in a
            ' one-element array.
            ReDim FilesTobeClosed(0)
            FilesTobeClosed(0) = Fnum
            FileClose(FilesTobeClosed)
            FileToClose = 0
            caniE = iAl_Caniwork
        End If
        fso = Nothing
        Exit Function
err_Renamed:
        ' The handle is closed only if FileToClose was set, i.e. the error happened after
        ' FileOpen.
        caniE = iAl_Caniwork : msglog(Err.Description & Space(10) & "GetCustType", False, True)
        If FileToClose <> 0 Then ReDim FilesTobeClosed(0) : FilesTobeClosed(0) = FileToClose : FileClose(FilesTobeClosed)
    End Function

    ''' <summary>
    ''' Files normally resolve under Miscdb_Folder_Path, or under CurUserAPPpath when that folder is
    ''' blank. Flags such as Recover do not change the result.
    ''' </summary>
    Public Function GetFileOriginalPath(ByRef flName As String, Optional ByRef Recover As Boolean = False) As String
        On Error GoTo ErrHandler
        Dim fso As New FileSystemObject
        If Miscdb_Folder_Path <> "" Then

            GetFileOriginalPath = Miscdb_Folder_Path & "\" & flName
            ' When IsFirtsCopyOpen is above 1, the seven named files (compared trimmed and
            ' case-insensitively) go to the folder name cut before its last "_#". For example,
            ' D:\Data\Misc_#2 with CompInfo.txt gives D:\Data\Misc\CompInfo.txt. Without "_#", the
            ' copy folder is kept.
            If IsFirtsCopyOpen > 1 Then
                If UCase(Trim(flName)) = "COMPINFO.TXT" Or UCase(Trim(flName)) = "QRYPENDING.TXT" Or UCase(Trim(flName)) = "PCDETAILS.TXT" Or UCase(Trim(flName)) = "GENVAL.TXT" Or UCase(Trim(flName)) = "GST_GENVAL.TXT" Or UCase(Trim(flName)) = "DIGESTLOG.TXT" Or UCase(Trim(flName)) = "3BCHK_RPT.TXT" Then
                    If InStrRev(Miscdb_Folder_Path, "_#") > 0 Then GetFileOriginalPath = Mid(Miscdb_Folder_Path, 1, InStrRev(Miscdb_Folder_Path, "_#") - 1) & "\" & flName : Exit Function 'pass original path for read process is started on other system
                End If
            End If
        Else
            GetFileOriginalPath = CurUserAPPpath & "\" & flName
            Exit Function
        End If
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetFileOriginalPath", False, True)
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first separator that is not inside a region opened by
    ''' IgStrtVar, or 0 if there is none. ignore_func supplies the position where each skipped
    ''' region ends.
    ''' </summary>
    Public Function GetFirstSepPos(ByRef seperator As String, ByRef IgStrtVar As String, ByRef IgEndVar As String, ByVal InptStr As String) As Integer
        On Error GoTo ErrHandler
        Dim dum As Integer
        Dim sepPos As Integer
        Dim StrtPos As Integer
        Dim StrtIgPos As Integer
        Dim EndIgPos As Integer
        ' With no opening marker anywhere in the string, a plain InStr search is enough.
        If InStr(1, InptStr, IgStrtVar) = 0 Then GetFirstSepPos = InStr(1, InptStr, seperator) : Exit Function
        StrtPos = 1 : sepPos = InStr(1, InptStr, seperator)
        Do While sepPos <> 0
            StrtIgPos = InStr(StrtPos, InptStr, IgStrtVar)
            ' An opening marker before the current separator means that separator may be inside an
            ' ignored region. The search resumes after the region's end. For "a(b,c),d" with ","
            ' and "(" ")", the comma at 4 follows "(" at 2. If ignore_func returns 6, the search
            ' restarts at 7, finds the comma at 7, sees no later "(", and returns 7.
            If StrtIgPos < sepPos And StrtIgPos <> 0 Then
                EndIgPos = ignore_func(InptStr, StrtPos, IgStrtVar, IgEndVar)
                StrtPos = EndIgPos + 1
            Else
                GetFirstSepPos = sepPos
                Exit Function
            End If
            sepPos = InStr(StrtPos, InptStr, seperator)
        Loop
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetFirstSepPos", False, True)
    End Function
    ''' <summary>
    ''' Returns Nothing when the grid, sub-grid header or matching row is not found. Column numbers
    ''' are resolved by header text through getcolnum, relative to the sub-grid's header row.
    ''' </summary>
    Public Function getGridVal(ByRef form_name As String, ByRef MainGridname As String, ByRef SubGridname As String, ByRef MatchCol As String, ByRef MatchVal As String, ByRef retcol As String, ByRef currow As Integer, Optional ByRef ForFlexRows As Boolean = False, Optional ByRef Gridindex As Integer = -1, Optional ByRef msfg As AxwingridCAERPV1.Axwingrid = Nothing, Optional ByRef headrow As Integer = -1) As Object
        On Error GoTo ErrHandler
        Dim r As Integer
        Dim pathstr As String
        Dim colnum As Integer
        Dim dispval As String
        Dim frm As Object
        Dim row As Integer
        Dim foundRow As Integer
        Dim grid As AxwingridCAERPV1.Axwingrid = Nothing
        row = -1
        ' A grid passed in msfg takes priority. Otherwise the open form is found by name, ignoring
        ' case, and its grid is taken either from the indexed control array through
        ' frmmodule.getControl or directly by name.
        If msfg IsNot Nothing Then
            grid = msfg
        Else
            For Each frm In My.Application.OpenForms
                If UCase(frm.Name) = UCase(Trim(form_name)) Then
                    If Gridindex > -1 Then
                        grid = frmmodule.getControl(MainGridname, Gridindex, form_name, False)
                    Else
                        grid = frm.Controls(MainGridname)
                    End If
                    Exit For
                End If
            Next
        End If
        If grid IsNot Nothing Then
            ' Without match criteria, the first row from headrow (or 0) whose column 0 equals
            ' SubGridname is taken as the header. Any row qualifies when SubGridname is blank. The
            ' next qualifying row supplies the value, or row currow does in flex mode.
            If VB.Trim(MatchCol) = "" Or VB.Trim(MatchVal) = "" Then
                For r = IIf(headrow = -1, 0, headrow) To grid.Rows - 1
                    If VB.Trim(SubGridname) = "" Or UCase(VB.Trim(grid.get_TextMatrix(r, 0))) = UCase(VB.Trim(SubGridname)) Then
                        If row = -1 Then
                            row = r
                        Else
                            If ForFlexRows = False Then
                                colnum = getcolnum(retcol, grid, row, SubGridname, False)
                                If colnum <> -1 Then getGridVal = grid.get_TextMatrix(r, colnum)
                            Else
                                ' In flex mode, getcolnum_with_log is used instead of getcolnum
                                ' while Ais_export is positive.
                                If Ais_export > 0 Then
                                    colnum = getcolnum_with_log(retcol, grid, row, SubGridname, False)
                                Else
                                    colnum = getcolnum(retcol, grid, row, SubGridname, True)
                                End If
                                If colnum <> -1 Then getGridVal = grid.get_TextMatrix(currow, colnum)
                            End If
                            Exit For
                        End If
                    End If
                Next
            Else
                ' With match criteria, only the non-flex mode returns a value. The header search
                ' always starts at row 0, and headrow is ignored.
                If ForFlexRows = False Then
                    For r = 0 To grid.Rows - 1
                        If VB.Trim(SubGridname) = "" Or UCase(VB.Trim(grid.get_TextMatrix(r, 0))) = UCase(VB.Trim(SubGridname)) Then
                            row = r
                            Exit For
                        End If
                    Next
                    If row = -1 Then Exit Function
                    ' CompareDataStringInGrid sets foundRow. The row is also checked to belong to
                    ' the same sub-grid before its cell is read.
                    If CompareDataStringInGrid(MatchVal, MatchCol, grid, foundRow, row, SubGridname) = True Then
                        If VB.Trim(SubGridname) = "" Or UCase(VB.Trim(grid.get_TextMatrix(foundRow, 0))) = UCase(VB.Trim(SubGridname)) Then
                            colnum = getcolnum(retcol, grid, row, SubGridname, False)
                            If colnum <> -1 Then getGridVal = grid.get_TextMatrix(foundRow, colnum)
                            Exit Function
                        End If
                    End If
                End If
            End If
        End If
        grid = Nothing
        Exit Function
ErrHandler:
        msglog(Err.Description & " getGridVal ", False, True)
    End Function
    ''' <summary>
    ''' GetLongPathName fills a 260-character null-padded buffer, and the text before the first null
    ''' is the long path.
    ''' </summary>
    Public Function GetLongPath(ByVal strShortPath As String, Optional ByVal FromFrmSplash As Boolean = False) As String
        On Error GoTo ErrHandler
        Dim buffer As String
        buffer = New String(Chr(0), 260)
        GetLongPathName(strShortPath, buffer, Len(buffer))
        ' If the API call fails and the buffer stays all nulls, InStr returns 1 and the result is
        ' "". If no null remains, Left gets -1 and the error handler runs, so the function returns
        ' Nothing.
        GetLongPath = VB.Left(buffer, InStr(buffer, Chr(0)) - 1)
        Exit Function
ErrHandler:
        If FromFrmSplash = False Then msglog(Err.Description & Space(10) & "GetLongPath", False, True)
    End Function
    ''' <summary>
    ''' Maps the predefined Windows registry root names to their handle values as signed 32-bit
    ''' integers. For example, HKEY_CLASSES_ROOT is 0x80000000, which is -2147483648, and each later
    ''' root is one higher. An unrecognised name returns 0.
    ''' </summary>
    Public Function GetMainKeyHandle(ByRef MainKeyName As String) As Integer
        On Error GoTo ErrHandler
        Select Case MainKeyName
            Case "HKEY_CLASSES_ROOT"
                ' The Double literal is converted to Integer implicitly because Option Strict is
                ' off. The value fits exactly as Integer.MinValue.
                GetMainKeyHandle = -2147483648#
            Case "HKEY_CURRENT_USER"
                GetMainKeyHandle = -2147483647
            Case "HKEY_LOCAL_MACHINE"
                GetMainKeyHandle = -2147483646
            Case "HKEY_USERS"
                GetMainKeyHandle = -2147483645
            Case "HKEY_PERFORMANCE_DATA"
                GetMainKeyHandle = -2147483644
            Case "HKEY_CURRENT_CONFIG"
                GetMainKeyHandle = -2147483643
            Case "HKEY_DYN_DATA"
                GetMainKeyHandle = -2147483642
        End Select
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "GetMainKeyHandle", False, True)
    End Function
End Module
