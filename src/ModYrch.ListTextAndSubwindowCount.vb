' Resolves display text for grid rows from the yearchdel table, counts how many sub-window entries
' two grids hold for one window name, and keeps a pair of backslash-separated lists in step.
' GetModifiedListText reads a row of the first grid to build its query, so the grid's category
' columns and its column 19 must be filled before it is called. CheckSubwindowCount compares
' entries whose text before "+" names the sub-window, scanning each grid from row 20. All three
' routines log errors through msglog rather than raising them, so callers get a fallback value
' instead of an exception.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.PowerPacks
Imports System.Data.DataRow
Imports System.Data.SqlClient
Imports System.ServiceModel

Partial Module ModYrch

    ''' <summary>
    ''' Returns sListText unchanged unless a ModifyList row in yearchdel matches this window, the
    ''' row's category and sListText in its Miscellaneous column; then it returns that row's
    ''' listtext, upper-cased unless avoid_ucase is set. Windowname is upper-cased in SQL but
    ''' windName is not, so only an upper-case windName can match. For assessment years from 2017
    ''' on, a non-null Arguement is also returned upper-cased through ArguementVal; otherwise
    ''' ArguementVal keeps what the caller passed.
    ''' </summary>
    Private Function GetModifiedListText(ByRef MSFGYRCH As AxwingridCAERPV1.Axwingrid, ByVal windName As String, ByVal sListText As String, ByRef filgridrow As Integer, Optional ByRef ArguementVal As String = "", Optional ByRef avoid_ucase As Boolean = False, Optional ByRef match_index As Boolean = False) As String
        On Error GoTo ErrHandller
        Dim rs_r As ADODB.Recordset
        Dim iPosition As Integer
        GetModifiedListText = sListText

        iPosition = 0

        ' Column 19 may end in "\n", where n is a 1-based character position in the category text.
        ' For example, "x\3" gives iPosition 3, and "x" with no backslash leaves it 0 so the
        ' category must match exactly.
        If InStr(1, MSFGYRCH.get_TextMatrix(filgridrow, 19), "\") > 0 Then
            iPosition = Val(Mid(MSFGYRCH.get_TextMatrix(filgridrow, 19), InStrRev(MSFGYRCH.get_TextMatrix(filgridrow, 19), "\") + 1))
        End If

        rs_r = New ADODB.Recordset

        ' With a position, the category is compared in two parts and the text between is ignored.
        ' Take grid text "AB12.X" with iPosition 3: the first two characters "AB" must match, and
        ' the grid text from the first "." at or after position 3 (".X") must equal the category
        ' from position 5. A category of "ABzz.X" therefore matches. If the grid text has no dot
        ' from that position on, Mid gets start 0 and throws, so the error handler runs and
        ' sListText is returned.
        If iPosition > 0 Then
            ' match_index takes the category from column 8; every other branch uses column 14.
            If match_index Then
                ' GST_Software picks one side of the GST flag: 1 keeps only rows marked YES, and
                ' any other value keeps unmarked or null rows.
                If GST_Software <> 1 Then
                    rs_r.Open("Select listtext,Arguement from yearchdel where action='ModifyList' and ucase(Windowname)='" & Replace(windName, "'", "''") & "' and mid(trim(category)," & 1 & "," & iPosition - 1 & ")='" & Replace(Mid(Trim(MSFGYRCH.get_TextMatrix(filgridrow, 8)), 1, iPosition - 1), "'", "''") & "' and mid(trim(category)," & (iPosition) + 2 & ")='" & Replace(Mid(Trim(MSFGYRCH.get_TextMatrix(filgridrow, 8)), InStr(iPosition, Trim(MSFGYRCH.get_TextMatrix(filgridrow, 8)), ".")), "'", "''") & "' and Miscellaneous='" & Replace(sListText, "'", "''") & "' and (ucase(trim(GST))<>'YES' or isnull(GST) = true)", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                Else
                    rs_r.Open("Select listtext,Arguement from yearchdel where action='ModifyList' and ucase(Windowname)='" & Replace(windName, "'", "''") & "' and mid(trim(category)," & 1 & "," & iPosition - 1 & ")='" & Replace(Mid(Trim(MSFGYRCH.get_TextMatrix(filgridrow, 8)), 1, iPosition - 1), "'", "''") & "' and mid(trim(category)," & (iPosition) + 2 & ")='" & Replace(Mid(Trim(MSFGYRCH.get_TextMatrix(filgridrow, 8)), InStr(iPosition, Trim(MSFGYRCH.get_TextMatrix(filgridrow, 8)), ".")), "'", "''") & "' and Miscellaneous='" & Replace(sListText, "'", "''") & "' and ucase(trim(GST))='YES'", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                End If
            Else
                If ay_First_part >= 2017 Then
                    ' Exactly 2017 applies no GST filter; later years split on GST_Software as
                    ' above.
                    If ay_First_part = 2017 Then
                        rs_r.Open("Select listtext,Arguement from yearchdel where action='ModifyList' and ucase(Windowname)='" & Replace(windName, "'", "''") & "' and mid(trim(category)," & 1 & "," & iPosition - 1 & ")='" & Replace(Mid(Trim(MSFGYRCH.get_TextMatrix(filgridrow, 14)), 1, iPosition - 1), "'", "''") & "' and mid(trim(category)," & (iPosition) + 2 & ")='" & Replace(Mid(Trim(MSFGYRCH.get_TextMatrix(filgridrow, 14)), InStr(iPosition, Trim(MSFGYRCH.get_TextMatrix(filgridrow, 14)), ".")), "'", "''") & "' and Miscellaneous='" & Replace(sListText, "'", "''") & "'", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                    Else
                        If GST_Software <> 1 Then
                            rs_r.Open("Select listtext,Arguement from yearchdel where action='ModifyList' and ucase(Windowname)='" & Replace(windName, "'", "''") & "' and mid(trim(category)," & 1 & "," & iPosition - 1 & ")='" & Replace(Mid(Trim(MSFGYRCH.get_TextMatrix(filgridrow, 14)), 1, iPosition - 1), "'", "''") & "' and mid(trim(category)," & (iPosition) + 2 & ")='" & Replace(Mid(Trim(MSFGYRCH.get_TextMatrix(filgridrow, 14)), InStr(iPosition, Trim(MSFGYRCH.get_TextMatrix(filgridrow, 14)), ".")), "'", "''") & "' and Miscellaneous='" & Replace(sListText, "'", "''") & "' and (ucase(trim(GST))<>'YES' or isnull(GST) = true)", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                        Else
                            rs_r.Open("Select listtext,Arguement from yearchdel where action='ModifyList' and ucase(Windowname)='" & Replace(windName, "'", "''") & "' and mid(trim(category)," & 1 & "," & iPosition - 1 & ")='" & Replace(Mid(Trim(MSFGYRCH.get_TextMatrix(filgridrow, 14)), 1, iPosition - 1), "'", "''") & "' and mid(trim(category)," & (iPosition) + 2 & ")='" & Replace(Mid(Trim(MSFGYRCH.get_TextMatrix(filgridrow, 14)), InStr(iPosition, Trim(MSFGYRCH.get_TextMatrix(filgridrow, 14)), ".")), "'", "''") & "' and Miscellaneous='" & Replace(sListText, "'", "''") & "' and ucase(trim(GST))='YES'", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                        End If
                    End If
                Else
                    ' Before 2017 only listtext is selected, which is why Fields(1) is read only
                    ' for 2017 and later.
                    rs_r.Open("Select listtext from yearchdel where action='ModifyList' and ucase(Windowname)='" & Replace(windName, "'", "''") & "' and mid(trim(category)," & 1 & "," & iPosition - 1 & ")='" & Replace(Mid(Trim(MSFGYRCH.get_TextMatrix(filgridrow, 14)), 1, iPosition - 1), "'", "''") & "' and mid(trim(category)," & (iPosition) + 2 & ")='" & Replace(Mid(Trim(MSFGYRCH.get_TextMatrix(filgridrow, 14)), InStr(iPosition, Trim(MSFGYRCH.get_TextMatrix(filgridrow, 14)), ".")), "'", "''") & "' and Miscellaneous='" & Replace(sListText, "'", "''") & "'", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

                End If
            End If
        Else
            ' Without a position the whole category must equal the grid cell exactly, with no
            ' trimming on the grid side.
            If match_index Then
                If GST_Software <> 1 Then
                    rs_r.Open("Select listtext,Arguement from yearchdel where action='ModifyList' and ucase(Windowname)='" & Replace(windName, "'", "''") & "' and category='" & Replace(MSFGYRCH.get_TextMatrix(filgridrow, 8), "'", "''") & "' and Miscellaneous='" & Replace(sListText, "'", "''") & "' and (ucase(trim(GST))<>'YES' or isnull(GST) = true) ", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                Else
                    rs_r.Open("Select listtext,Arguement from yearchdel where action='ModifyList' and ucase(Windowname)='" & Replace(windName, "'", "''") & "' and category='" & Replace(MSFGYRCH.get_TextMatrix(filgridrow, 8), "'", "''") & "' and Miscellaneous='" & Replace(sListText, "'", "''") & "' and ucase(trim(GST))='YES'", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                End If
            Else
                If ay_First_part >= 2017 Then
                    If ay_First_part = 2017 Then
                        rs_r.Open("Select listtext,Arguement from yearchdel where action='ModifyList' and ucase(Windowname)='" & Replace(windName, "'", "''") & "' and category='" & Replace(MSFGYRCH.get_TextMatrix(filgridrow, 14), "'", "''") & "' and Miscellaneous='" & Replace(sListText, "'", "''") & "'", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                    Else
                        If GST_Software <> 1 Then
                            rs_r.Open("Select listtext,Arguement from yearchdel where action='ModifyList' and ucase(Windowname)='" & Replace(windName, "'", "''") & "' and category='" & Replace(MSFGYRCH.get_TextMatrix(filgridrow, 14), "'", "''") & "' and Miscellaneous='" & Replace(sListText, "'", "''") & "' and (ucase(trim(GST))<>'YES' or isnull(GST) = true) ", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                        Else
                            rs_r.Open("Select listtext,Arguement from yearchdel where action='ModifyList' and ucase(Windowname)='" & Replace(windName, "'", "''") & "' and category='" & Replace(MSFGYRCH.get_TextMatrix(filgridrow, 14), "'", "''") & "' and Miscellaneous='" & Replace(sListText, "'", "''") & "' and ucase(trim(GST))='YES'", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                        End If
                    End If
                Else
                    rs_r.Open("Select listtext from yearchdel where action='ModifyList' and ucase(Windowname)='" & Replace(windName, "'", "''") & "' and category='" & Replace(MSFGYRCH.get_TextMatrix(filgridrow, 14), "'", "''") & "' and Miscellaneous='" & Replace(sListText, "'", "''") & "'", ConOtherAY, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
                End If
            End If
        End If

        ' Only the first matching row is used; with no match the default set at the start stands.
        If Not rs_r.EOF Then
            If avoid_ucase Then
                GetModifiedListText = rs_r.Fields(0).Value
            Else
                GetModifiedListText = UCase(rs_r.Fields(0).Value)
            End If
            If ay_First_part >= 2017 Then
                If Not IsDBNull(rs_r.Fields(1).Value) Then
                    ArguementVal = UCase(rs_r.Fields(1).Value)
                End If
            End If
        End If

        rs_r.Close()
        rs_r = Nothing

        Exit Function
' Logs the error and closes the recordset through the shared helper. The return value is whatever
' was assigned before the failure.
ErrHandller:
        Call msglog(Err.Description & Space(10) & "GetModifiedListText", 0, True)
        Call close_recordsetcommon(rs_r, 0, 0, True)
    End Function

    ''' <summary>
    ''' True when the two grids hold the same number of entries for SubWindName; the name comparison
    ''' ignores case and surrounding spaces.
    ''' </summary>
    Private Function CheckSubwindowCount(ByVal SubWindName As String, ByRef MSFGYRCH As AxwingridCAERPV1.Axwingrid, ByRef msfg1 As AxwingridCAERPV1.Axwingrid) As Boolean
        On Error GoTo ErrHandller

        Dim tempcat As String
        Dim MSFGYRCHInt As Integer
        Dim Cnt_In_Main As Integer
        Dim bprevcat As String
        Dim Cnt_In_rs As Integer
        Dim i As Integer

        bprevcat = ""
        CheckSubwindowCount = True
        Cnt_In_rs = 0
        Cnt_In_Main = 0

        ' Counts distinct entries in column 0 whose part before "+" equals the name. bprevcat
        ' changes only on rows containing "+", so a run of identical rows counts once, even with
        ' blank or plus-less rows between them. For example, "A+1", "A+1", "A+2" gives 2.
        For MSFGYRCHInt = 20 To MSFGYRCH.Rows - 1
            tempcat = Trim(MSFGYRCH.get_TextMatrix(MSFGYRCHInt, 0))
            If bprevcat <> tempcat And tempcat <> "" Then
                If InStr(1, tempcat, "+") > 0 Then
                    bprevcat = Trim(MSFGYRCH.get_TextMatrix(MSFGYRCHInt, 0))
                    If UCase(Trim(Mid(tempcat, 1, InStr(1, tempcat, "+") - 1))) = UCase(Trim(SubWindName)) Then
                        Cnt_In_Main = Cnt_In_Main + 1
                    End If
                End If
            End If
        Next

        ' Column 17 of msfg1 is counted row by row with no duplicate check, so repeated rows each
        ' add one.
        For i = 20 To msfg1.Rows - 1
            If InStr(1, msfg1.get_TextMatrix(i, 17), "+") > 0 Then
                If UCase(Trim(Mid(msfg1.get_TextMatrix(i, 17), 1, InStr(1, msfg1.get_TextMatrix(i, 17), "+") - 1))) = UCase(Trim(SubWindName)) Then
                    Cnt_In_rs = Cnt_In_rs + 1
                End If
            End If
        Next

        ' Any difference, in either direction, gives False.
        If Cnt_In_Main <> Cnt_In_rs Then
            CheckSubwindowCount = False
        Else
            CheckSubwindowCount = True
        End If
        Exit Function

' An error is only logged; the result stays at the True set on entry.
ErrHandller:
        Call msglog(Err.Description & Space(10) & "CheckSubwindowCount", 0, True)

    End Function

    ''' <summary>
    ''' Appends ArrInd to StrArrInd and row to strrow, each after a backslash, unless ArrInd is
    ''' already one of the pieces of StrArrInd, so the two lists keep the same piece count. For
    ''' example, "3\7" and "12\15" with ArrInd 5 and row 20 become "3\7\5" and "12\15\20", while
    ''' ArrInd 7 leaves both unchanged. Duplicates are checked only in StrArrInd.
    ''' </summary>
    Private Sub add_araind(ByRef ArrInd As Integer, ByRef row As Integer, ByRef StrArrInd As String, ByRef strrow As String)
        Dim CntModCat As Integer
        Dim Contentarr As String
        On Error GoTo ErrHandller
        Dim bopt As Byte
        Contentarr = StrArrInd
        bopt = 0
        Do While Len(Contentarr) > 0
            CntModCat = InStr(Contentarr, "\")
            ' With no backslash left, the rest of the text is the last piece.
            If CntModCat = 0 Then CntModCat = Len(Contentarr) + 1

            ' Under Option Strict Off each piece is converted to a number for this comparison, so
            ' "07" matches 7. A piece that is not numeric throws and lands in the handler without
            ' appending.
            If Mid(Contentarr, 1, CntModCat - 1) = ArrInd Then
                bopt = 1
            End If

            If InStr(Contentarr, "\") = 0 Then Exit Do
            Contentarr = Mid(Contentarr, CntModCat + 1)
        Loop
        If bopt = 0 Then
            ' An empty or blank list starts fresh with the bare values, so no leading backslash is
            ' written.
            If Trim(StrArrInd) <> "" Then
                StrArrInd = Trim(StrArrInd) & "\" & ArrInd
                strrow = Trim(strrow) & "\" & row
            Else
                StrArrInd = ArrInd
                strrow = row
            End If
        End If
        Exit Sub
ErrHandller:
        Call msglog(Err.Description & Space(10) & "add_araind", 0, True)
    End Sub


End Module
