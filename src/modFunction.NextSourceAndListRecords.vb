' Rewrites record references inside formula strings and loads the list-item recordsets. The two
' formula functions share one scanning loop: each "@" marks a reference running up to the nearest
' following "IN", "UP" or "DN" (case-insensitive), or to the end of the formula. Qualifying
' references have the digits at position empchangepos overwritten with in_dex. selectlistrecords
' fills rssalaryitems through the shared connection con, merging built-in list items with the user
' list database for the year in ay_First_part.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modFunction
    ''' <summary>
    ''' Returns strFormula with each "@" reference renumbered at position empchangepos; on a trapped
    ''' error it logs, calls close_and_open_con_again, sets ErrWhileMinorVerConv to 1 when from_vc
    ''' is True, and returns Nothing because the result is never assigned.
    ''' </summary>
    Function setdatafornextsource(ByVal strFormula As String, ByVal empchangepos As String, ByVal in_dex As String, Optional ByRef ErrWhileMinorVerConv As Byte = 0, Optional ByRef from_vc As Boolean = False) As String
        On Error GoTo IsErr
        Dim frmstr As String
        Dim actualstr As String
        Dim i, fnd, fnd1, pos1, pos, strlen As Integer
        Dim substr As String
        Dim splstr As String
        ' The untouched formula is kept so the error log shows the input, since strFormula is
        ' rebuilt inside the loop.
        splstr = strFormula

        pos = 1
        strlen = Len(strFormula)
        fnd = 1
        ' The loop bound only limits the number of passes; strlen is not recomputed after a
        ' rebuild, and the loop stops earlier as soon as no further "@" is found.
        For i = pos To strlen

            fnd = InStr(fnd, strFormula, "@")

            If fnd = 0 Then Exit For
            ' pos1 ends up as the smallest nonzero position among "IN", "UP" and "DN" after the
            ' "@", or strlen + 1 when none occurs.
            pos1 = InStr(fnd + 1, UCase(strFormula), "IN") 'finds next occurance of the "IN"
            fnd1 = InStr(fnd + 1, UCase(strFormula), "UP") 'finds next occurance of the "up"

            If fnd1 > 0 Then
                If pos1 = 0 Then
                    pos1 = fnd1
                Else
                    If fnd1 < pos1 Then pos1 = fnd1
                End If
            End If

            If pos1 = 0 Then pos1 = fnd1

            fnd1 = InStr(fnd + 1, UCase(strFormula), "DN") 'finds next occurance of the "dn"

            If fnd1 > 0 Then
                If fnd1 < pos1 Then pos1 = fnd1
            End If

            If pos1 = 0 Then pos1 = fnd1 'if there is no 'up' or "dn"

            If pos1 = 0 Then pos1 = strlen + 1

            ' The reference text sits between the "@" and the keyword, so the "@" stays in frmstr
            ' and the keyword stays in actualstr.
            substr = Trim(Mid(strFormula, fnd + 1, pos1 - (fnd + 1)))
            ' With Option Strict Off, the string empchangepos is coerced to a number here and in
            ' the Mid arithmetic below. A reference is renumbered only if it has no "F" and its
            ' "*" is not exactly at empchangepos.
            If (InStr(1, UCase(substr), "F") = 0) And (InStr(1, substr, "*") <> empchangepos) Then
                'The recordnumber is adjusted to the number where the insertion have taken place'
                frmstr = Trim(Mid(strFormula, 1, fnd))
                actualstr = Trim(Mid(strFormula, pos1))
                If InStr(1, UCase(substr), "~") > 0 Or InStr(1, UCase(substr), "L") > 0 Then
                    ' When "~" or "L" is present, the two characters after empchangepos are
                    ' replaced. For example, with substr "~12x", empchangepos "1" and in_dex "07",
                    ' the result is "~" & "07" & "x", giving "~07x".
                    substr = Mid(substr, 1, empchangepos) & in_dex & Mid(substr, empchangepos + 3)
                Else
                    ' Otherwise the two characters starting at empchangepos are replaced. For
                    ' example, with "12.5", empchangepos "1" and in_dex "07", the result is "" &
                    ' "07" & ".5", giving "07.5".
                    substr = Mid(substr, 1, empchangepos - 1) & in_dex & Mid(substr, empchangepos + 2)
                End If
                strFormula = frmstr & substr & actualstr
            Else
                frmstr = Trim(Mid(strFormula, 1, fnd))
                actualstr = Trim(Mid(strFormula, pos1))
                ' Replace is case-sensitive by default, so only uppercase "F" is stripped from the
                ' reference.
                strFormula = frmstr & Replace(substr, "F", "") & actualstr
            End If
            ' The next "@" search starts at pos1, the keyword's position before the rebuild, and
            ' the For's Next then adds one to i.
            pos = pos1 - 1
            i = pos
            fnd = i + 1
        Next
        setdatafornextsource = strFormula

        Exit Function
IsErr:
        SpecialErrorMsgLog(Err.Description, "setdatafornextsource", "formula=" & splstr & ",emppos=" & empchangepos & ",index=" & in_dex, Nothing, True, True, False, False, -1)
        close_and_open_con_again(Err.Description, "setdatafornextsource", 0, 4, Nothing, False, False, True, "")
        If from_vc = True Then ErrWhileMinorVerConv = 1
    End Function
    ''' <summary>
    ''' Works like setdatafornextsource but leaves "%G%" formulas unchanged, skips any reference
    ''' containing "L", and replaces digits up to the next "." instead of exactly two characters.
    ''' </summary>
    Function setdatafornextFlexRow(ByVal strFormula As String, ByVal empchangepos As String, ByVal in_dex As String, Optional ByRef ErrWhileMinorVerConv As Byte = 0, Optional ByRef from_vc As Boolean = False) As String
        On Error GoTo IsErr
        Dim frmstr As String
        Dim actualstr As String
        Dim i, fnd, fnd1, pos1, pos, strlen As Integer
        Dim substr As String
        Dim splstr As String
        splstr = strFormula
        If Mid(VB.Trim(splstr), 1, 3) = "%G%" Then
            setdatafornextFlexRow = splstr
            Exit Function
        End If

        pos = 1
        strlen = Len(strFormula)
        fnd = 1
        For i = pos To strlen

            fnd = InStr(fnd, strFormula, "@")

            If fnd = 0 Then Exit For
            pos1 = InStr(fnd + 1, UCase(strFormula), "IN") 'finds next occurance of the "IN"
            fnd1 = InStr(fnd + 1, UCase(strFormula), "UP") 'finds next occurance of the "up"

            If fnd1 > 0 Then
                If pos1 = 0 Then
                    pos1 = fnd1
                Else
                    If fnd1 < pos1 Then pos1 = fnd1
                End If
            End If

            If pos1 = 0 Then pos1 = fnd1

            fnd1 = InStr(fnd + 1, UCase(strFormula), "DN") 'finds next occurance of the "dn"

            If fnd1 > 0 Then
                If fnd1 < pos1 Then pos1 = fnd1
            End If

            If pos1 = 0 Then pos1 = fnd1 'if there is no 'up' or "dn"

            If pos1 = 0 Then pos1 = strlen + 1

            substr = Trim(Mid(strFormula, fnd + 1, pos1 - (fnd + 1)))
            ' A reference with "F" is not skipped here. When the test fails, the formula is left
            ' as it is rather than having "F" removed.
            If (InStr(1, UCase(substr), "L") = 0) And (InStr(1, substr, "*") <> empchangepos) Then
                'The recordnumber is adjusted to the number where the insertion have taken place'
                frmstr = Trim(Mid(strFormula, 1, fnd))
                actualstr = Trim(Mid(strFormula, pos1))
                If InStr(1, substr, "~") > 0 Then
                    ' With "~", the text from empchangepos + 1 up to the first "." after
                    ' empchangepos is replaced, because the Mid start simplifies to that "."
                    ' position.
                    substr = Mid(substr, 1, empchangepos) & in_dex & Mid(substr, empchangepos + (InStr(CInt(empchangepos) + 1, substr, ".") - empchangepos))
                Else
                    ' The text from empchangepos up to the first "." at or after it is replaced.
                    ' For example, with "3.12.4", empchangepos "3" and in_dex "7", the "." is
                    ' found at 5, so "3." & "7" & ".4" gives "3.7.4". If no "." follows, Mid gets
                    ' start 0 and raises an error, which lands in IsErr.
                    substr = Mid(substr, 1, empchangepos - 1) & in_dex & Mid(substr, empchangepos + InStr(CShort(empchangepos), substr, ".") - empchangepos)
                End If
                strFormula = frmstr & substr & actualstr
            End If
            pos = pos1 - 1
            i = pos
            fnd = i + 1
        Next
        setdatafornextFlexRow = strFormula
        Exit Function
' Unlike setdatafornextsource, this handler only logs and sets the flag; it does not reopen the
' connection.
IsErr:
        SpecialErrorMsgLog(Err.Description, "setdatafornextFlexRow", "formula=" & splstr & ",emppos=" & empchangepos & ",in_dex=" & in_dex, Nothing, True, True, False, False, -1)
        If from_vc = True Then ErrWhileMinorVerConv = 1
    End Function
    ''' <summary>
    ''' Fills slots 1 to 3 and 5 to 9 of rssalaryitems, one per leading digit of index. Each slot
    ''' gets the listitems rows followed (UNION ALL) by the ulistitem rows from UserList.mdb in
    ''' Miscdb_Folder_Path.
    ''' </summary>
    Public Sub selectlistrecords()
        On Error GoTo IsErr
        Dim show_error_msg As Boolean
        ' A user item is included when ay_First_part falls within From_Year to To_Year. A zero,
        ' blank or null bound counts as open, so an item with no years set applies to every year.
        rssalaryitems(1) = con.Execute("select * from listitems where index like '1%' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitem where index like '1%' and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))")
        rssalaryitems(2) = con.Execute("select * from listitems where index like '2%' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitem where index like '2%' and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))")
        rssalaryitems(3) = con.Execute("select * from listitems where index like '3%' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitem where index like '3%' and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))")
        ' 4 is already used for related employee details file
        rssalaryitems(5) = con.Execute("select * from listitems where index like '5%' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitem where index like '5%' and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))")
        ' Slot 6 also collects items whose index starts with "*".
        rssalaryitems(6) = con.Execute("select * from listitems where index like '6%' or index like '*%' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitem where (index like '6%' or index like '*%') and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))")
        rssalaryitems(7) = con.Execute("select * from listitems where index like '7%' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitem where index like '7%' and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))")
        rssalaryitems(8) = con.Execute("select * from listitems where index like '8%' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitem where index like '8%' and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))")
        rssalaryitems(9) = con.Execute("select * from listitems where index like '9%' UNION ALL Select * from [" & Miscdb_Folder_Path & "\UserList.mdb;PWD=" & db_password & "].ulistitem where index like '9%' and ((From_Year<=" & ay_First_part & " or From_Year=0 or trim(From_Year)='' or isnull(From_Year)=True) and (To_Year>=" & ay_First_part & " or To_Year=0 or trim(To_Year)='' or isnull(To_Year)=True))")
        Exit Sub
IsErr:
        ' On the first union column-count mismatch, the code logs it, runs
        ' frmmain.one_time_process(0, 2, "", "") and retries the failing query with Resume.
        ' Because show_error_msg is set first, a second failure falls through to the plain log
        ' instead of looping.
        If show_error_msg = False And InStr(1, Err.Description, "The number of columns in the two selected tables or queries of a union query do not match", vbTextCompare) > 0 Then
            show_error_msg = True
            msglog(Err.Description & Space(10) & "selectlistrecords-Recovery", False, True)
            My.Forms.frmmain.one_time_process(0, 2, "", "")
            Resume
        End If
        msglog(Err.Description & " selectlistrecords ", False, True)

    End Sub

End Module
