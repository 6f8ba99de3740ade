Option Strict Off
Option Explicit On
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO
Partial Module modFunction4

    ''' <summary>
    ''' Which portal a browser check is for. 1 is passed by the e-filing and GST portal logins,
    ''' 2 by the CA and password logins.
    ''' </summary>
    Public Enum CChromeCompulsory As Byte
        CETF = 1
        CECS = 2
        CITR = 3
    End Enum

    ''' <summary>
    ''' Columns of a sub-window grid: 0 the window label, 3 the tick column, 4 the filing state,
    ''' 8 the row index, 17 the "name+n" sheet link, 20 the stage markers, 35 the keyed dates.
    ''' </summary>
    Public Enum GridSWcolid
        Name = 0
        Description = 3
        fd_tm = 4
        tr_prprty = 8
        rate = 17
        Stage = 20
        doc_no = 35
    End Enum

    ''' <summary>One answer of message 1175 kept for a run of MIS extra-table updates.</summary>
    Public Enum MsgReturn As Byte
        _NotApplicable = 0
        _Yes = 1
        _No = 2
    End Enum

    Public Enum msgButton
        vbYesbutton = MsgBoxResult.Yes
    End Enum

    ''' <summary>The database kinds that DatabaseType holds as bits (1 is MS SQL).</summary>
    Public Enum VbDBMS As Byte
        Access = 2
    End Enum

    ''' <summary>txtname index of the GSTIN box on frmmain.</summary>
    Public Enum SameGstintxName
        GSTin_Nm = 11
    End Enum

    ''' <summary>Wait time for WaitForSingleObject that never runs out.</summary>
    Public Const INFINITE As Integer = -1

    ''' <summary>A fresh empty string for ByRef text arguments.</summary>
    Public Function getemptyStr() As String
        Return ""
    End Function

    ''' <summary>Shows a message of the message table in the program's own window and returns the button.</summary>
    Public Function msgwinman(ByVal id As String, Optional ByVal varstr As String = "", Optional ByVal ValStr As String = "", Optional ByVal ReturnOnlyMsgStr As String = "") As Integer
        Return MsgWelrezo(id, varstr, ValStr, ReturnOnlyMsgStr)
    End Function

    Public Function result_from_formula(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal code As String) As String
        Return get_result_from_formula(msfg1, code)
    End Function

    ''' <summary>
    ''' True when one of the input columns (column 11 list) of the row holds a value. Column 1,
    ''' the caption, counts only with CountCaptionCol.
    ''' </summary>
    Public Function Flex_row_hasInput(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, Optional ByVal CountCaptionCol As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim inputcols() As String = Split(Trim(msfg.TextMatrix(rw, 11)), ",")
        Dim i, colno As Integer
        For i = 0 To UBound(inputcols)
            colno = Val(Trim(inputcols(i)))
            If IsNumeric(Trim(inputcols(i))) And (colno <> 1 Or CountCaptionCol) Then
                If Trim(msfg.TextMatrix(rw, colno)) <> "" Then Return True
            End If
        Next
        Exit Function
ErrHandler:
        msglog(Err.Description & Space(10) & "Flex_row_hasInput", False, True)
    End Function

    ''' <summary>
    ''' A cell whose column the row lists both as input (column 11) and as formula output
    ''' (column 12) keeps the value given to it: it becomes an input/output cell ("?" in its
    ''' column 15 type) set to "I" in the ±I± part of column 20, which the formula run skips.
    ''' </summary>
    Public Sub makeinputfinal(ByVal msfg As AxwingridCAERPV1.Axwingrid, ByVal rw As Integer, ByVal col As Integer, ByVal CalledFrom As String)
        On Error GoTo ErrHandler
        Dim ColNumArr() As String, lbValuesArr() As String, tmpval As String = "", i As Integer
        If InStr(1, "," & Replace(msfg.TextMatrix(rw, 11), " ", "") & ",", "," & col & ",") = 0 Then Exit Sub
        If InStr(1, "," & Replace(msfg.TextMatrix(rw, 12), " ", "") & ",", "," & col & ",") = 0 Then Exit Sub
        ColNumArr = Split(Trim(msfg.TextMatrix(rw, 11)), ",")
        lbValuesArr = str_cut(form_SepCutArgArr("SepCut", ",", "[", "]"), Trim(msfg.TextMatrix(rw, 15)), -1)
        For i = 0 To UBound(ColNumArr)
            If i > 0 Then tmpval = tmpval & ","
            If Val(ColNumArr(i)) = col And InStr(1, lbValuesArr(i), "?") = 0 Then lbValuesArr(i) = lbValuesArr(i) & "?"
            tmpval = tmpval & lbValuesArr(i)
        Next
        msfg.TextMatrix(rw, 15) = tmpval
        msfg.TextMatrix(rw, 20) = GetOrSetArgValue(msfg.TextMatrix(rw, 20), "^" & col & "|", "^", IOtypeSep, True, "I")
        Exit Sub
ErrHandler:
        SpecialErrorMsgLog(Err.Description, "makeinputfinal", "CalledFrom=" & CalledFrom & ",Row:" & rw & ",Col:" & col, msfg, True, False, False, False, -1)
    End Sub

    ''' <summary>
    ''' Opens the workbook named between the ±XLPATH± markers, in a running Excel or a new one.
    ''' BookOpen tells whether it was open already (CloseExcel then leaves it open).
    ''' </summary>
    Public Function SetXlObjects(ByVal XlPathStr As String, ByRef xlapp As Object, ByRef xlWB As Object, Optional ByRef BookOpen As Boolean = False, Optional ByVal hideflag As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim xlpath As String = XlPathStr
        Dim pos As Integer = InStr(1, xlpath, "±XLPATH±")
        If pos > 0 Then
            xlpath = Mid(xlpath, pos + Len("±XLPATH±"))
            If InStr(1, xlpath, "±XLPATH±") > 0 Then xlpath = Mid(xlpath, 1, InStr(1, xlpath, "±XLPATH±") - 1)
        End If
        xlpath = Trim(xlpath)
        If xlpath = "" OrElse Not My.Computer.FileSystem.FileExists(xlpath) Then Return False
        If detect_excel(xlpath, xlapp, xlWB, BookOpen, hideflag) = False Then Return False
        Return Not xlWB Is Nothing
ErrHandler:
        msglog(Err.Description & Space(10) & "SetXlObjects", False, True)
        SetXlObjects = False
    End Function

    ''' <summary>
    ''' Writes OutPath as an unprotected copy of the password-protected PDF InPath (the two may be
    ''' the same file). Returns False when the password does not open it.
    ''' </summary>
    Public Function RemovePdfPW(ByVal InPath As String, ByVal OutPath As String, ByVal Password As String, Optional ByVal ShowMsg As Boolean = False) As Boolean
        On Error GoTo ErrHandler
        Dim ms As New System.IO.MemoryStream(System.IO.File.ReadAllBytes(InPath))
        Dim srcdoc As PdfDocument = PdfReader.Open(ms, Password, PdfDocumentOpenMode.Import)
        ms.Close()
        Dim outdoc As New PdfDocument()
        For Each pg As PdfPage In srcdoc.Pages
            outdoc.AddPage(pg)
        Next
        outdoc.Save(OutPath)
        Return True
ErrHandler:
        msglog(Err.Description & Space(10) & "RemovePdfPW", False, ShowMsg)
        RemovePdfPW = False
    End Function

    ''' <summary>
    ''' A TAN is four letters, five digits and a letter. The rule for its last (check) letter is
    ''' not published, so the form is what is checked.
    ''' </summary>
    Public Function TanValidateByCheckBit(ByVal TAN As String) As Boolean
        Return UCase(Trim(TAN)) Like TAN_pattern
    End Function

    ''' <summary>
    ''' Identity lines of a physical drive, read by the Windows drive layer (S.M.A.R.T.), which
    ''' this platform lacks: no identity is given, and the caller goes on with an empty key.
    ''' </summary>
    Public Function getHardDriveComputerID(ByRef J As Integer, ByRef K As Integer, ByRef DiskNum As Integer, ByVal SCSITargetId As Integer) As String
        Return ""
    End Function

    ''' <summary>Serial numbers of the drives, read the same way as getHardDriveComputerID.</summary>
    Public Function Ret_AllDrvDet(ByVal NoOfDrives As Integer) As String
        Return ""
    End Function

End Module
