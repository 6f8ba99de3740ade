' Holds grid helpers for row validation and origin tags, plus two readers of small text files.
' first_inputcol_blank and get_origin_str look for markers such as "$%FirstcolNR$%" and
' "$%ORIGIN_STR$%" in a row's UNIQUE_ID column. Both depend on module-wide state: ay_First_part
' and special_sw_name, and for get_origin_str also the frmfbt grid and rowselsub. get_setupdate
' and get_serialno share one routine: open the file for shared binary read, take the first string
' FileGet returns, trim it, and close the file even after an error.
Option Explicit On
Imports ADODB
Partial Module modFunction3
	
    ''' <summary>
    ''' Returns True only when the user picked a column other than the row's first input column
    ''' while that column is still blank, with returnmsg then holding the prompt. Every early exit
    ''' and any error leave the result False.
    ''' </summary>
    Public Function first_inputcol_blank(ByVal msfg1 As Object, ByVal irowsel As Integer, ByVal icolsel As Integer, Optional ByRef pictooltip As System.Windows.Forms.PictureBox = Nothing, Optional ByRef lbltooltip As System.Windows.Forms.Label = Nothing, Optional ByVal showtolltip As Boolean = False, Optional ByRef returnmsg As String = "") As Boolean
        Dim firstcolNR As Integer

        On Error GoTo ErrPart
        first_inputcol_blank = False
        ' Under GST_Software = 1, the GST, GSTANNUAL and GSTCOMPOSITION variants skip the check
        ' entirely, as do years before 2018 and row 0.
        If GST_Software = 1 Then
            If special_sw_name = "GST" Or special_sw_name = "GSTANNUAL" Or UCase(Trim(special_sw_name)) = "GSTCOMPOSITION" Then
                Exit Function
            End If
        End If
        If ay_First_part < 2018 Then
            Exit Function
        End If
        If irowsel = 0 Then
            Exit Function
        End If
        ' From 2019 on, a row whose UNIQUE_ID carries the $%FirstcolNR$% marker is exempt from the
        ' check.
        Dim showbankeditform As Boolean = (ay_First_part >= 2019)
        If (showbankeditform And InStr(1, msfg1.TextMatrix(irowsel, FC.UNIQUE_ID), "$%FirstcolNR$%", CompareMethod.Text) > 0) Then
            Exit Function
        End If
        firstcolNR = 1
        ' Rows flagged F in REMARKS_INDIC whose GTI_SLAB list includes 3 take their first input in
        ' column 3. Commas wrap the list so only a whole item matches: "1,3" becomes ",1,3," and
        ' matches, while "13" becomes ",13," and does not.
        If InStr(1, msfg1.TextMatrix(irowsel, FC.REMARKS_INDIC), "F", CompareMethod.Binary) > 0 Then
            If InStr(1, "," & msfg1.TextMatrix(irowsel, FC.GTI_SLAB) & ",", ",3,", CompareMethod.Binary) > 0 Then
                firstcolNR = 3
            End If
        End If
        ' Selecting the first input column itself is allowed even when it is blank, so the user
        ' can fill it.
        If (icolsel <> firstcolNR And Trim(msfg1.TextMatrix(irowsel, firstcolNR)) = "") Then
            If firstcolNR = 1 Then
                returnmsg = "Enter details in the first column of this row"
            Else
                returnmsg = "Enter details in the particulars column on this row"
            End If

            ' The tooltip is drawn only on request, while returnmsg is set either way for callers
            ' that show their own message.
            If showtolltip Then
                showtooltip(msfg1, returnmsg, pictooltip, lbltooltip, False)
            End If
            first_inputcol_blank = True
            Exit Function
        End If

        Exit Function
ErrPart:
        msglog(Err.Description & Space(10) & "first_inputcol_blank", False, True)
    End Function
    ''' <summary>
    ''' Copies the ORIGIN_STR value tagged in a row's UNIQUE_ID into origin_str and returns True
    ''' when the result is non-blank. The parent row, defaulting to rowselsub, is tried before
    ''' RowNo. If neither row is tagged, origin_str keeps the caller's incoming value, so a
    ''' non-blank value passed in still returns True.
    ''' </summary>
    Public Function get_origin_str(ByRef origin_str As String, ByVal msfg1 As Object, Optional RowNo As Integer = 1, Optional parentRow As Integer = -1, Optional fromVC As Boolean = False) As Boolean
        get_origin_str = False
        On Error GoTo errPart
        If parentRow = -1 Then parentRow = rowselsub

        ' Without fromVC, the parent row is read from frmfbt's grid and the fallback row from
        ' msfg1; with fromVC, both come from msfg1.
        If Not fromVC Then
            If InStr(1, frmfbt.msfg1.TextMatrix(parentRow, FC.UNIQUE_ID), "$%ORIGIN_STR$%", CompareMethod.Text) > 0 Then
                origin_str = getSpaceColSpecialStringValues(Trim(frmfbt.msfg1.TextMatrix(parentRow, FC.UNIQUE_ID)), "ORIGIN_STR", 0)
            Else
                If InStr(1, msfg1.TextMatrix(RowNo, FC.UNIQUE_ID), "$%ORIGIN_STR$%", CompareMethod.Text) > 0 Then
                    origin_str = getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(RowNo, FC.UNIQUE_ID)), "ORIGIN_STR", 0)
                End If
            End If

            ' Outside GSTANNUAL, from 2021 on, an origin of 2A is rewritten to 2B when row 2's
            ' DESCRIPTION carries either GSTR2B import flag.
            If (special_sw_name <> "GSTANNUAL") Then
                If (InStr(1, origin_str, "#1A2A_ID$2A|", CompareMethod.Text) > 0) And (ay_First_part >= 2021) Then
                    If (InStr(1, frmfbt.msfg1.TextMatrix(2, FC.DESCRIPTION), "#GSTR2B_Imported$YES|", CompareMethod.Text) > 0) Or (InStr(1, frmfbt.msfg1.TextMatrix(2, FC.DESCRIPTION), "#GSTR2B_QTLY_Imported$YES|", CompareMethod.Text) > 0) Then
                        origin_str = Replace(origin_str, "#1A2A_ID$2A|", "#1A2A_ID$2B|")
                    End If
                End If
            End If


        Else
            If (InStr(1, msfg1.TextMatrix(parentRow, FC.UNIQUE_ID), "$%ORIGIN_STR$%", CompareMethod.Text) > 0) Then
                origin_str = getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(parentRow, FC.UNIQUE_ID)), "ORIGIN_STR", 0)
            Else
                If (InStr(1, msfg1.TextMatrix(RowNo, FC.UNIQUE_ID), "$%ORIGIN_STR$%", CompareMethod.Text) > 0) Then
                    origin_str = getSpaceColSpecialStringValues(Trim(msfg1.TextMatrix(RowNo, FC.UNIQUE_ID)), "ORIGIN_STR", 0)
                End If
            End If

            If (special_sw_name <> "GSTANNUAL") Then
                If (InStr(1, origin_str, "#1A2A_ID$2A|", CompareMethod.Text) > 0) And (ay_First_part >= 2021) Then
                    If (InStr(1, msfg1.TextMatrix(2, FC.DESCRIPTION), "#GSTR2B_Imported$YES|", CompareMethod.Text) > 0) Or (InStr(1, msfg1.TextMatrix(2, FC.DESCRIPTION), "#GSTR2B_QTLY_Imported$YES|", CompareMethod.Text) > 0) Then
                        origin_str = Replace(origin_str, "#1A2A_ID$2A|", "#1A2A_ID$2B|")
                    End If
                End If
            End If

        End If

        If Trim(origin_str) <> "" Then get_origin_str = True
        Exit Function
errPart:
        msglog(Err.Description & Space(10) & "get_origin_str", False, True)
    End Function

    ''' <summary>
    ''' Returns the trimmed first string read from Miscdb\Setupdt.txt under curdir1, or "" when the
    ''' file is missing, empty or unreadable.
    ''' </summary>
    Public Function get_setupdate() As String
        Dim txtfilepath As String
        Dim nofile As Integer
        Dim txtread() As String
        Dim txttring As String
        Dim fsunzip As Scripting.FileSystemObject
        Dim myarray As Array

        get_setupdate = ""
        On Error GoTo endPart111
        Dim loopctr As Integer
        ' FileGet fills the array it is given, so the array is sized to 11 elements first; only
        ' element 0 is used.
        ReDim txtread(10)
        txttring = ""

        fsunzip = New Scripting.FileSystemObject
        txtfilepath = curdir1 & "\Miscdb\Setupdt.txt"
        If fsunzip.FileExists(txtfilepath) Then
            nofile = FreeFile
            FileOpen(nofile, txtfilepath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            ' loopctr keeps the open file number so the error handler can close it, and it is
            ' reset to 0 after FileClose so the handler never closes the file a second time.
            loopctr = nofile
            If Not EOF(nofile) Then
                myarray = txtread
                FileGet(nofile, myarray)
                txtread = CType(myarray, String())

                txttring = txtread(0)
            End If
            get_setupdate = Trim(txttring)
            FileClose(nofile)
            loopctr = 0
        End If
        fsunzip = Nothing
        Exit Function
endPart111:
        fsunzip = Nothing
        msglog(Err.Description & Space(10) & "get_setupdate", False, True)
        If loopctr <> 0 Then FileClose(loopctr)
    End Function


    ''' <summary>
    ''' Does the same read as get_setupdate, but from the caller's filePath, returning "" when that
    ''' file is missing or empty.
    ''' </summary>
    Public Function get_serialno(ByVal filePath As String) As String
        Dim nofile As Integer
        Dim txtread() As String
        Dim txttring As String
        Dim fsunzip As Scripting.FileSystemObject
        Dim myarray As Array

        get_serialno = ""
        On Error GoTo endPart111
        Dim loopctr As Integer
        ReDim txtread(10)
        txttring = ""

        fsunzip = New Scripting.FileSystemObject
        If fsunzip.FileExists(filePath) Then
            nofile = FreeFile
            FileOpen(nofile, filePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            loopctr = nofile
            If Not EOF(nofile) Then
                myarray = txtread
                FileGet(nofile, myarray)
                txtread = CType(myarray, String())

                txttring = txtread(0)
            End If
            get_serialno = Trim(txttring)
            FileClose(nofile)
            loopctr = 0
        End If
        fsunzip = Nothing
        Exit Function
endPart111:
        fsunzip = Nothing
        msglog(Err.Description & Space(10) & "get_serialno", False, True)
        If loopctr <> 0 Then FileClose(loopctr)
    End Function

End Module
