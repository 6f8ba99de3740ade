' Inserts the matching employer (source) rows into the grid when a new main-window index is added,
' and decides whether the current Windows user counts as a power user. InsertRowMWsourcewiseVC
' locates the index's position among the main-window records and finds an earlier record that
' already shows in the grid. For each existing employer row of that source, it adds a sibling row
' through addemployer. It then either runs processformula at once or queues the row in
' PF_Pending_MAIN. The power-user routines share the PowerUserLoggedIn_ForAll flag: 1 means the
' user is listed, 2 means the check does not apply, and 0 means not listed.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Module modFunction4
    ''' <summary>
    ''' Rowind carries the index and, after an "E", the character position of the two-digit employer
    ''' number, so "12.3E5" gives eno2 = 5 and Rowind = "12.3". Returns True when there is nothing
    ''' to insert and False only on a failed addemployer or a runtime error.
    ''' </summary>
    Public Function InsertRowMWsourcewiseVC(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByVal Rowind As String, ByRef VersionCon_FileSave As Byte, Optional ByRef SpecialVersionConversion As Boolean = False, Optional ByRef PF_Pending_MAIN As String = "") As Boolean
        On Error GoTo ErrHand
        Dim rsemp As Recordset
        Dim rowno As Integer
        Dim eno As Boolean
        Dim tmpstr As Boolean
        Dim tstr As String
        Dim newempno As Integer
        Dim ind1 As String
        Dim ind2 As String
        Dim indstr As String = ""
        Dim eno2 As Integer
        tstr = ""
        eno = True
        eno2 = CShort(Mid(Rowind, InStr(1, UCase(Trim(Rowind)), "E") + 1))
        Rowind = Mid(Rowind, 1, InStr(1, UCase(Trim(Rowind)), "E") - 1)
        Dim eno3 As Byte '5.6
        rsemp = New Recordset
        ' An index with no head record, or one already present in the grid, is not an error and
        ' returns True without touching the grid or VersionCon_FileSave.
        If Not GivenIndexHeadexist(Rowind) Then
            Return eno
        End If
        If InStr(1, Rowind, "*") = 0 Then
            If searchforindex(msfg1, Rowind, 20, 1, False, 0, "") > 0 Then
                Return eno
            End If
        End If
        rsemp.CursorLocation = 3
        ' Loads the active records that share Rowind's prefix before the first ".", in index
        ' order, so that MovePrevious below walks toward lower indexes of the same head.
        rsemp.Open("select * from mainwindow where mid(index,1,instr(1,index,'" & Replace(Encrypt(".", 0), "'", "''") & "')-1)='" & Replace(Encrypt(Mid(Rowind, 1, InStr(1, Rowind, ".") - 1), 0), "'", "''") & "' and instr(1,status,'" & Replace(Encrypt(CurStatus_Char, 0), "'", "''") & "')>0 order by index", con, 2, 3)
        If rsemp.EOF = False And rsemp.BOF = False Then
            rsemp.MoveFirst()
            rsemp.Find("index='" & Replace(Encrypt(Rowind, 0), "'", "''") & "'")
            If Not rsemp.EOF Then
                rsemp.MoveFirst()
                rsemp.Find("index='" & Replace(Encrypt(Rowind, 0), "'", "''") & "'")
                If rsemp.EOF = False Then
                    ' Walks backward from Rowind's record to the nearest earlier record that
                    ' already has a grid row. A record whose display is "*" is looked up by its
                    ' own index (FIXED), and any other record by its category (FLEX). If BOF is
                    ' reached first, rowno stays 0 and nothing is inserted.
                    rsemp.MovePrevious()
                    Do While rsemp.BOF = False
                        If Not IsDBNull(rsemp.Fields("display").Value) Then
                            If Trim(rsemp.Fields("display").Value) = Encrypt("*", 0) Then GoTo LoopSkip
                        End If
                        GoTo NewLoop
LoopSkip:
                        tstr = "FIXED"
                        indstr = Encrypt(rsemp.Fields("Index").Value, 1)
                        rowno = modFunction.searchforindex(msfg1, indstr, 0, 0, False, 0, "")
                        GoTo LoopExit
NewLoop:
                        tstr = "FLEX"
                        indstr = Encrypt(rsemp.Fields("category").Value, 1)
                        rowno = searchforcategory(msfg1, indstr, 0, 1, "")
LoopExit:
                        If rowno <> 0 Then
                            rsemp.MoveFirst()
                            ' Repositions onto Rowind's own record, because addemployer receives
                            ' rsemp and the Index field read below must be Rowind's.
                            rsemp.Find("index='" & Replace(Encrypt(Rowind, 0), "'", "''") & "'")
                            Exit Do
                        End If
                        rsemp.MovePrevious()
                    Loop
                    If rowno <> 0 Then
                        VersionCon_FileSave = 1
                        ' Scans forward from the anchor row only while column 8 keeps the same
                        ' prefix before "." as the anchor. Rows whose column 19 is blank or "-"
                        ' are passed over.
                        Do While rowno <= (msfg1.Rows - 1)
                            If Mid(msfg1.get_TextMatrix(rowno, 8), 1, InStr(1, msfg1.get_TextMatrix(rowno, 8), ".") - 1) = Mid(indstr, 1, InStr(1, indstr, ".") - 1) Then
                                If Not (Trim(msfg1.get_TextMatrix(rowno, 19)) = "" Or Trim(msfg1.get_TextMatrix(rowno, 19)) = "-") Then
                                    If tstr = "FLEX" Then
                                        ' Cuts out the two employer-number characters at eno2 and
                                        ' compares what remains with indstr. With eno2 = 5,
                                        ' "10.2030" and "10.2050" both reduce to "10.2" and "0",
                                        ' so they count as siblings.
                                        ind1 = Mid(msfg1.get_TextMatrix(rowno, 14), 1, eno2 - 1)
                                        ind2 = Mid(msfg1.get_TextMatrix(rowno, 14), eno2 + 2)
                                    Else
                                        ind1 = Mid(msfg1.get_TextMatrix(rowno, 8), 1, eno2 - 1)
                                        ind2 = Mid(msfg1.get_TextMatrix(rowno, 8), eno2 + 2)
                                    End If
                                    If Mid(indstr, 1, eno2 - 1) = ind1 And Mid(indstr, eno2 + 2) = ind2 Then
                                        If tstr = "FLEX" Then
                                            ' For FLEX anchors, steps past the consecutive rows
                                            ' that carry the same category in column 14 and "0" in
                                            ' column 9, so the new row lands after that block.
                                            Do While rowno < (msfg1.Rows - 1) AndAlso msfg1.get_TextMatrix(rowno, 14) = indstr And msfg1.get_TextMatrix(rowno, 9) = "0"
                                                rowno = rowno + 1
                                            Loop
                                            totalsubwindowcolumns = 5
                                            ' Reads the sibling's two-digit employer number from
                                            ' column 8. The new row goes one row below it, so for
                                            ' "10.2030" newempno is 3.
                                            newempno = Val(Mid(Trim(msfg1.get_TextMatrix(rowno, 8)), eno2, 2))
                                            rowno = rowno + 1
                                            eno3 = 0 '5.6
                                            ' Only in special version conversion is an existing
                                            ' row for this employer checked. A return of 1 skips
                                            ' addemployer but still queues or processes the row at
                                            ' rowno.
                                            If SpecialVersionConversion = True Then eno3 = check_SourceFixedRowExist(msfg1, rsemp.Fields("Index").Value, eno2, newempno)
                                            If eno3 = 0 Then
                                                tmpstr = True '5.6
                                                ' tmpstr is passed ByRef and comes back False when
                                                ' addemployer fails. The whole insert is then
                                                ' abandoned, and rows already added stay in the
                                                ' grid.
                                                Call addemployer(msfg1, rowno, rsemp, newempno, newempno, eno2, tmpstr)
                                                If tmpstr = False Then '5.6
                                                    eno = False
                                                    Call close_recordsetcommon(rsemp, 0, 0, True)
                                                    Return eno
                                                End If
                                            End If
                                            ' From 2015 onward, formulas are deferred. The row's
                                            ' column-8 index is appended once, compared without
                                            ' regard to case, to the pipe-separated
                                            ' PF_Pending_MAIN list for the caller to process
                                            ' later.
                                            If ay_First_part >= 2015 Then
                                                If InStr(1, "|" & PF_Pending_MAIN & "|", "|" & msfg1.get_TextMatrix(rowno, 8) & "|", CompareMethod.Text) = 0 Then PF_Pending_MAIN = PF_Pending_MAIN & "|" & msfg1.get_TextMatrix(rowno, 8)
                                            Else
                                                ' Processformula_calledproc tags the caller during
                                                ' the immediate recalculation and is cleared
                                                ' afterward, so later calls are not mislabeled.
                                                Processformula_calledproc = "InsertRowMWsourcewiseVC1"
                                                Call processformula(msfg1, rowno, False, False, False, False, False, False, "", 0) '5.6
                                                Processformula_calledproc = ""
                                            End If
                                        Else
                                            ' FIXED anchors follow the same insert path, but
                                            ' without the category-block skip, since their
                                            ' siblings were matched on column 8.
                                            totalsubwindowcolumns = 5
                                            newempno = Val(Mid(Trim(msfg1.get_TextMatrix(rowno, 8)), eno2, 2))
                                            rowno = rowno + 1
                                            eno3 = 0 '5.6
                                            If SpecialVersionConversion = True Then eno3 = check_SourceFixedRowExist(msfg1, rsemp.Fields("Index").Value, eno2, newempno)
                                            If eno3 = 0 Then
                                                tmpstr = True '5.6
                                                Call addemployer(msfg1, rowno, rsemp, newempno, newempno, eno2, tmpstr)
                                                If tmpstr = False Then '5.6
                                                    eno = False
                                                    Call close_recordsetcommon(rsemp, 0, 0, True)
                                                    Return eno
                                                End If
                                            End If
                                            If ay_First_part >= 2015 Then
                                                If InStr(1, "|" & PF_Pending_MAIN & "|", "|" & msfg1.get_TextMatrix(rowno, 8) & "|", CompareMethod.Text) = 0 Then PF_Pending_MAIN = PF_Pending_MAIN & "|" & msfg1.get_TextMatrix(rowno, 8)
                                            Else
                                                Processformula_calledproc = "InsertRowMWsourcewiseVC2"
                                                Call processformula(msfg1, rowno, False, False, False, False, False, False, "", 0) '5.6
                                                Processformula_calledproc = ""
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                Exit Do
                            End If
                            ' Moves past the row just examined, or just inserted, so each sibling
                            ' row yields at most one insert.
                            rowno = rowno + 1
                        Loop
                    End If
                End If
            End If
        End If
        If rsemp.State = 1 Then rsemp.Close()
        rsemp = Nothing
        Return eno
' Any runtime error logs the message with the routine name, closes the recordset and reports
' False.
ErrHand:
        eno = False
        Call msglog(Err.Description & Space(10) & "InsertRowMWsourcewiseVC", False, True)
        Call close_recordsetcommon(rsemp, 0, 0, True)
        Return eno
    End Function
    ''' <summary>
    ''' Rebuilds the index that employer empno would have, by replacing the two characters at
    ''' empchangepos with the number zero-padded to two digits. For example, "10.2030" with position
    ''' 5 and empno 3 gives "10.2030". Returns 1 when the grid already holds that index, and 0
    ''' otherwise or on error.
    ''' </summary>
    Private Function check_SourceFixedRowExist(ByVal msfg1 As AxwingridCAERPV1.Axwingrid, ByVal indexval As String, ByVal empchangepos As Integer, ByVal empno As Integer) As Byte
        On Error GoTo ErrHand
        Dim ind As String
        ind = empno
        If Len(Trim(ind)) < 2 Then ind = "0" & Trim(ind)
        Dim encind As String
        encind = Trim(Encrypt(indexval, 1))
        ind = Mid(encind, 1, empchangepos - 1) & ind & Mid(encind, empchangepos + 2, Len(encind))
        If searchforindex(msfg1, ind, 20, 1, False, 0, "") > 0 Then
            Return 1
        End If
        Exit Function
ErrHand:
        Call msglog(Err.Description & Space(10) & "check_SourceFixedRowExist", False, True)
    End Function
    ''' <summary>
    ''' Returns True at once when an earlier check already set the flag to 1 or 2, or when web
    ''' validation returned 1. With checkonly, the function stops there and returns False instead of
    ''' reading settings.
    ''' </summary>
    Public Function PowerUserCanEditCondChk(Optional ByVal checkonly As Boolean = False) As Boolean
        On Error GoTo ErrHand
        Dim ela As Integer, str1() As String, a As String = Get_PC_UserName(), LastElement As Integer, PowerUserReq As String
        Dim PowerUserName As String
        PowerUserReq = "" : PowerUserName = ""
        If PowerUserLoggedIn_ForAll > 0 Or WebRetValue_ValidateUser = 1 Then Return True
        If checkonly = True Then Exit Function
        GetPowerUserNameFromCompInfo(PowerUserReq, PowerUserName)
        ' When power-user logic is "YES" and a semicolon-separated name list exists, the PC user
        ' name must match one entry, ignoring case and surrounding spaces. A miss falls through
        ' and returns False, leaving the flag unchanged.
        If Trim(UCase(PowerUserReq)) = "YES" Then
            If Trim(PowerUserName) <> "" Then
                str1 = Split(Trim(PowerUserName), ";")
                If Trim(PowerUserName) = "" Then LastElement = -1 Else LastElement = UBound(str1)
                For ela = LBound(str1) To LastElement
                    If Trim(UCase(str1(ela))) = Trim(UCase(a)) Then
                        PowerUserLoggedIn_ForAll = 1 : Return True
                    End If
                Next ela
            Else
                ' An empty name list, or logic that is switched off, lets every user edit. The
                ' flag is set to 2 so later calls return immediately.
                PowerUserLoggedIn_ForAll = 2 : Return True
            End If
        Else
            PowerUserLoggedIn_ForAll = 2 : Return True
        End If
        Exit Function
ErrHand:
        Call msglog(Err.Description & Space(10) & "PowerUserCanEditCondChk", False, True)
    End Function
    ''' <summary>
    ''' Sets the power-user flag from the settings grid instead of company info: 1 when the PC user
    ''' is in the list, 0 when a list exists without the user, and 2 when the logic is off or the
    ''' list is empty.
    ''' </summary>
    Public Sub SetPowerUserVriable()
        On Error GoTo ErrHand
        Dim ela As Integer, str1() As String, LastElement As Integer, PowerUser As String, PowerUserReq As Boolean
        Dim a As String = Get_PC_UserName()
        PowerUserReq = Trim(UCase(ModProcessFormula.GetCurSetting(frmmain.MsfgInter.Item(0), "PowerUserLogicReq", 0, False, "", False))) = "YES"
        ' The list is read once here only to test that it is non-empty, then read again for its
        ' value.
        If PowerUserReq = True And Trim(UCase(ModProcessFormula.GetCurSetting(frmmain.MsfgInter.Item(0), "Poweruser", 0, False, "", False))) <> "" Then
            PowerUser = Trim(ModProcessFormula.GetCurSetting(frmmain.MsfgInter.Item(0), "PowerUser", 0, False, "", False))
            str1 = Split(PowerUser, ";")
            ' Split never returns an empty array for a non-empty string, so the loop below always
            ' covers at least one entry.
            If PowerUser = "" Then LastElement = -1 Else LastElement = UBound(str1)
            For ela = LBound(str1) To LastElement
                If Trim(UCase(str1(ela))) = Trim(UCase(a)) Then
                    PowerUserLoggedIn_ForAll = 1 : Exit Sub
                End If
            Next ela
            PowerUserLoggedIn_ForAll = 0
        Else
            PowerUserLoggedIn_ForAll = 2
        End If
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "SetPowerUserVriable", False, True)
    End Sub
    ''' <summary>
    ''' Fills both ByRef arguments from the "TBOpt" company info. When that info is empty, the
    ''' routine returns early and leaves the caller's values unchanged.
    ''' </summary>
    Public Sub GetPowerUserNameFromCompInfo(ByRef PowerUserReq As String, ByRef PowerUserName As String)
        On Error GoTo ErrHand
        Dim rowno As String, CompInfo As String = ""
        Dim TempRetstr As String = ""
        Dim SectStrNumber As Integer = 15
        Dim PowerUserLogicReqSectStrNumber As Integer = 5
        Dim PowerUserLogicReqOldSectStrNumber As Integer = 7
        modTB.GetCompInfoFromGrid(MDIItax.Msfg_ServerSetting, "TBOpt", CompInfo, "", Nothing) : If CompInfo = "" Then Exit Sub
        Dim msfg2 As New winhidegrid
        msfg2.Rows = 0 : msfg2.Cols = 0
        ' Unpacks the company info string into a temporary hidden grid, using ">", "#" and "/" as
        ' separators, so keys can be looked up by row with their value in column 1.
        ModFilter.StringToGrid(msfg2, CompInfo, ">", "#", "/", True)
        rowno = ModProcessFormula.getrownum(UCase(Trim("PowerUserLogicReq")), 0, msfg2, 1)
        If rowno <> -1 Then
            PowerUserReq = msfg2.get_TextMatrix(rowno, 1)
        End If
        ' Falls back to the main settings grid when company info has no PowerUserLogicReq value.
        ' The row is found using column 15, and the value is taken from column 7.
        If Trim(PowerUserReq) = "" Then
            rowno = ModProcessFormula.getrownum(UCase(Trim("PowerUserLogicReq")), SectStrNumber, frmmain.MsfgInter.Item(0), 1)
            If rowno <> -1 Then
                TempRetstr = frmmain.MsfgInter.Item(0).get_TextMatrix(rowno, PowerUserLogicReqOldSectStrNumber)
            End If
            If Trim(TempRetstr) <> "" Then
                ' A value that contains "[" is treated as a formula and evaluated against the main
                ' grid, and its trimmed result is used.
                If InStr(1, TempRetstr, "[") > 0 Then
                    PowerUserReq = Trim(ModProcessFormula.get_result_from_formula(frmmain.msfg1, TempRetstr))
                Else
                    PowerUserReq = TempRetstr
                End If
            End If
        End If
        ' The power-user name list comes only from company info, with no fallback. It stays as the
        ' caller passed it when the key is absent.
        rowno = ModProcessFormula.getrownum(UCase(Trim("PowerUser")), 0, msfg2, 1)
        If rowno <> -1 Then
            PowerUserName = msfg2.get_TextMatrix(rowno, 1)
        End If
        msfg2 = Nothing
        Exit Sub
ErrHand:
        Call msglog(Err.Description & Space(10) & "GetPowerUserNameFromCompInfo", False, True)
    End Sub
End Module
