' Decides whether a GST return may still be opened, from its due date and start date and from the
' return's status flags. Dates come from GetGST_duedate as a "start|due|web date" string, or from
' the local grid frmfbt.MSFGWEBDT when that string is missing. Ereturn_Basd_On_Setting is the
' entry point. It checks the start date, then BlockGSTR1_1A, then the submit and file status, and
' only then opens the GSP or offline handler. When a GSTR1 group is past its due date, it is
' stamped with AFTRDUEDT_LOCK_AVOID and unlocked. Once GSTR1A's start date arrives,
' convertToReconcileTable exports the group's reconcile rows and turns them into reconcile tables.
Option Strict Off
Option Explicit On

Imports ADODB

Imports Microsoft.VisualBasic.PowerPacks
Imports System.ServiceModel
Imports System.Reflection
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module modFunction4
	
    ''' <summary>
    ''' Returns True while GSTR1 stays open past its due date. The first call after the due date
    ''' passes unlocks the file and stamps column 35 with the time. Later calls see that stamp and
    ''' still return True. When GSTR1A's start date has also been reached, it converts to reconcile
    ''' tables and returns False.
    ''' </summary>
    Function Block_GSTR1_BAsedOn_Duedate() As Boolean
        Dim GstTableRowNum As Integer
        Dim GETGROUPSTR, GSTR1Duedate As String
        'GSTR1 is Blocking is Avoided sub
        On Error GoTo PROC_ERR
        GSTR1Duedate = "Check_GSTR1Duedate"
        GETGROUPSTR = ""
        ' Setting the global constant to NO turns off all due-date handling, and the function
        ' returns False.
        If UCase(Trim(ModProcessFormula.GetGlobalConstantValue(GSTR1Duedate, GETGROUPSTR))) = "NO" Then
            Exit Function
        End If
        GETGROUPSTR = SetAndGetGST_EreturnStatus("R", "GSTR1", "", "", -1, "AFTER_SAVE", Nothing, 0, False)
        GstTableRowNum = GETRowNum_Group("GSTR1", Nothing, "", Nothing)
        ' Column 35 of the group row holds keyed flags. Once ReconCile_CONVERTD is YES, the group
        ' is never stamped or converted again.
        If getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(GstTableRowNum, 35), "ReconCile_CONVERTD", 0) <> "YES" Then
            If getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(GstTableRowNum, 35), "AFTRDUEDT_LOCK_AVOID", 0) = "" Then
                ' A return whose SUBMITSTS is P is neither stamped nor unlocked.
                If UCase(Trim(getSpaceColSpecialStringValues(GETGROUPSTR, "SUBMITSTS", 0))) <> "P" Then
                    If Blck_Ertn_BasdOnWeb_Duedate("GSTR1") = True Then

                        Call UpdateAndRemoveFileLockIdentity(frmfbt.msfg1, "GSTR1", "", False, False, True)
                        frmfbt.msfg1.TextMatrix(GstTableRowNum, 35) = SetSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(GstTableRowNum, 35), "AFTRDUEDT_LOCK_AVOID", Format(Now(), "dd-MMM-yyyy hh:mm:ss tt"), 0)
                        Block_GSTR1_BAsedOn_Duedate = True

                    End If
                End If
            End If

            ' This also runs straight after the stamp above, so the first call past the due date
            ' can convert in the same pass.
            If getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(GstTableRowNum, 35), "AFTRDUEDT_LOCK_AVOID", 0) <> "" Then
                Block_GSTR1_BAsedOn_Duedate = True
                If Blck_Ertn_BasdOnWeb_Duedate("GSTR1A", True) = True Then
                    MsgWelrezo("1768", "", "", "")
                    convertToReconcileTable(GstTableRowNum, "GSTR1")
                    ' Return False replaces the True set on the line above, so BlockGSTR1_1A shows
                    ' no block message after a conversion.
                    Return False
                End If
            End If
        End If
        Exit Function
PROC_ERR:
        msglog(Err.Description & Space(10) & "Block_GSTR1_BAsedOn_Duedate", False, True)
    End Function

    ''' <summary>
    ''' Works in two modes. With CompareStrtDate False, it returns True when the return's due date
    ''' is earlier than the web date, or when no due date is known. For a due date on the 11th and a
    ''' web date on the 12th, DateDiff gives -1 and the result is True; on the same day it gives 0
    ''' and False. With CompareStrtDate True, it returns True once the web date is on or after the
    ''' start date, or when no start date is known. Before that, it returns False and, if ShowMsg is
    ''' set, shows message 1786.
    ''' </summary>
    Function Blck_Ertn_BasdOnWeb_Duedate(ByVal FormName As String, Optional ByVal CompareStrtDate As Boolean = False, Optional ByVal ShowMsg As Boolean = False) As Boolean
        On Error GoTo PROC_ERR
        Dim weDate, CurDate, WebStrtDAte As String
        Dim GetDues() As String
        Dim RowGSTR1A, CountDueDAte As Integer
        Dim stYear As String
        Dim CuRmonth, WebStatusDuedate As String
        Blck_Ertn_BasdOnWeb_Duedate = False
        WebStrtDAte = ""
        CurDate = ""
        weDate = ""
        RowGSTR1A = GETRowNum_Group(FormName, Nothing, "", Nothing)
        CuRmonth = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))
        ' The start year is the text before the first hyphen of AssYear, so text of the form
        ' YYYY-YY gives YYYY. It is used with the current month to pick the grid row.
        stYear = Mid(filemodule.AssYear, 1, InStr(1, filemodule.AssYear, "-") - 1)
        WebStatusDuedate = GetGST_duedate(FormName, CuRmonth, stYear)
        GetDues = Split(WebStatusDuedate, "|")

        ' Split of an empty string still yields one element, so an empty result is counted as -1
        ' explicitly. The three dates are used only when there are exactly three parts (UBound 2).
        If WebStatusDuedate = "" Then
            CountDueDAte = -1
        Else
            CountDueDAte = UBound(GetDues)
        End If
        If CountDueDAte = 2 Then
            WebStrtDAte = GetDues(0)
            CurDate = GetDues(1)
            weDate = GetDues(2)
        End If

        ' Dates missing from the web string are read from the local grid. Dates that are present
        ' are written back to the grid so a later call can fall back to them.
        If Trim(CurDate) = "" Then
            CurDate = GetOrUpdtDAteFromLocalGrid(FormName, CuRmonth, stYear)
        Else
            Call GetOrUpdtDAteFromLocalGrid(FormName, CuRmonth, stYear, True, CurDate)
        End If
        If Trim(WebStrtDAte) = "" Then
            WebStrtDAte = GetOrUpdtDAteFromLocalGrid(FormName, CuRmonth, stYear, False, "", True)
        Else
            Call GetOrUpdtDAteFromLocalGrid(FormName, CuRmonth, stYear, True, WebStrtDAte, True)
        End If
        If Trim(weDate) = "" Then
            ' With no web date, today's date is used as the comparison point.
            weDate = VB6.Format(Today, "dd-mmm-yyyy")
        End If
        If CompareStrtDate = False Then

            If Trim(CurDate) <> "" Then

                If DateDiff(DateInterval.Day, CDate(VB6.Format(weDate, "dd-mmm-yyyy")), CDate(VB6.Format(CurDate, "dd-mmm-yyyy"))) < 0 Then
                    Return True
                End If
            Else
                Return True
            End If
        Else
            If Trim(WebStrtDAte) <> "" Then
                If DateDiff(DateInterval.Day, CDate(VB6.Format(WebStrtDAte, "dd-mmm-yyyy")), CDate(VB6.Format(weDate, "dd-mmm-yyyy"))) < 0 Then
                    If ShowMsg = True Then
                        MsgWelrezo("1786", "Startdate", WebStrtDAte, "")
                    End If
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End If
        Exit Function
PROC_ERR:
        msglog(Err.Description & Space(10) & "Blck_Ertn_BasdOnWeb_Duedate", False, True)
    End Function
    ''' <summary>
    ''' Callers split the result on "|" and use it only when it has exactly three parts (start, due,
    ''' web date). Any other result makes them use the local grid.
    ''' </summary>
    Function GetGST_duedate(ByVal gFormname As String, ByVal dMonth As String, ByVal dYear As String) As String
        GetGST_duedate = ""
        On Error GoTo PROC_ERR
        Exit Function
PROC_ERR:
        msglog(Err.Description & Space(10) & "GetGST_duedate", False, True)
    End Function

    ''' <summary>
    ''' Reads or writes the due date, or with GEtOrUpdateStrtDAte the start date, in
    ''' frmfbt.MSFGWEBDT. The row is the first one whose form name, month and year match after
    ''' trimming and ignoring case. Returns an empty string in update mode or when no row matches.
    ''' </summary>
    Public Function GetOrUpdtDAteFromLocalGrid(ByVal FormName As String, ByVal Smonth As String, ByVal sYear As String, Optional ByVal Update As Boolean = False, Optional ByVal UpdatDate As String = "", Optional ByVal GEtOrUpdateStrtDAte As Boolean = False) As String
        Dim DuedateCol, FormnameCol, i, StartDateCOl, MonthCol, YearCol As Integer
        GetOrUpdtDAteFromLocalGrid = ""
        On Error GoTo PROC_ERR
        ' Columns are found by their header text in row 0. A missing header leaves its index at 0.
        For i = 0 To frmfbt.MSFGWEBDT.Cols - 1
            If UCase(Trim(frmfbt.MSFGWEBDT.TextMatrix(0, i))) = "FORMNAMES" Then
                FormnameCol = i
            ElseIf UCase(Trim(frmfbt.MSFGWEBDT.TextMatrix(0, i))) = "DUEDATE" Then
                DuedateCol = i
            ElseIf UCase(Trim(frmfbt.MSFGWEBDT.TextMatrix(0, i))) = "STARTDATE" Then
                StartDateCOl = i
            ElseIf UCase(Trim(frmfbt.MSFGWEBDT.TextMatrix(0, i))) = "MONTH" Then
                MonthCol = i
            ElseIf UCase(Trim(frmfbt.MSFGWEBDT.TextMatrix(0, i))) = "YEAR" Then
                YearCol = i
            End If
        Next
        ' The scan starts at row 0, so the header row is compared too. Exit For stops at the first
        ' match.
        For i = 0 To frmfbt.MSFGWEBDT.Rows - 1
            If UCase(Trim(frmfbt.MSFGWEBDT.TextMatrix(i, FormnameCol))) = UCase(Trim(FormName)) And UCase(Trim(frmfbt.MSFGWEBDT.TextMatrix(i, MonthCol))) = UCase(Trim(Smonth)) And UCase(Trim(frmfbt.MSFGWEBDT.TextMatrix(i, YearCol))) = UCase(Trim(sYear)) Then
                If Update = False Then
                    If GEtOrUpdateStrtDAte = True Then
                        Return frmfbt.MSFGWEBDT.TextMatrix(i, StartDateCOl)
                    Else
                        Return frmfbt.MSFGWEBDT.TextMatrix(i, DuedateCol)
                    End If
                Else
                    If GEtOrUpdateStrtDAte = True Then

                        frmfbt.MSFGWEBDT.TextMatrix(i, StartDateCOl) = UpdatDate
                    Else
                        frmfbt.MSFGWEBDT.TextMatrix(i, DuedateCol) = UpdatDate
                    End If
                End If
                Exit For
            End If
        Next
        Exit Function
PROC_ERR:
        msglog(Err.Description & Space(10) & "GetOrUpdtDAteFromLocalGrid", False, True)
    End Function

    ''' <summary>
    ''' GroupRow is the group's row number as text, and it is converted with CInt or CShort at each
    ''' use. Row 27 of the group names the data file, and its category gives the block of rows to
    ''' scan.
    ''' </summary>
    Public Sub convertToReconcileTable(ByVal GroupRow As String, ByVal FormName As String)
        On Error GoTo PROC_ERR
        Dim marray() As String
        Dim mcount, filerow, recolrow As Integer
        Dim file As String
        Dim DatFile As String
        Dim xlExtension As String
        Dim xlFilepath, CuRmonth, GSTINFold As String
        Dim RowValue As String
        Dim FileRowTag As Short
        Dim ReconTag As String
        Dim GSTR1Rowcount As Integer
        ReconTag = ""
        RowValue = ""
        DatFile = getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(CInt(GroupRow), 27), "DATFILE", 0)
        file = getArgColVal("Category", DatFile)
        filerow = searchforcategory(frmfbt.msfg1, file, 0, 0, "")
        ' Walks the contiguous rows of the category and stops at the first row of another
        ' category. A row is collected when its column 17 name contains "+" and it carries a
        ' ReconCile_TBLNme. RowValue records each name with its row as "#name$row|" so the row can
        ' be found again after export.
        For recolrow = filerow To frmfbt.msfg1.Rows - 1
            If frmfbt.msfg1.TextMatrix(recolrow, 14) = file Then
                If InStr(1, frmfbt.msfg1.TextMatrix(recolrow, 17), "+") > 0 Then
                    If Trim(getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(recolrow, 27), "ReconCile_TBLNme", 0)) <> "" Then
                        ReconTag = ReconTag & "," & frmfbt.msfg1.TextMatrix(recolrow, 17)
                        RowValue = "#" & frmfbt.msfg1.TextMatrix(recolrow, 17) & "$" & recolrow & "|" & RowValue
                        Call SetAndGetGST_EreturnStatus("W", FormName, "JSONSTATUS", "", recolrow, "", Nothing, 0, False)
                    End If
                End If
            Else
                Exit For
            End If
        Next
        If ReconTag <> "" Then
            ReconTag = Mid(ReconTag, 2)
            ' Excel version 12 or later gets an .xltx template, and earlier versions get .xlt.
            If Val(get_excel_version()) >= 12 Then
                xlExtension = ".xltx"
            Else
                xlExtension = ".xlt"
            End If

            CuRmonth = get_result_from_formula(frmmain.msfg1, GetGlobalConstantValue("GetGSTCurMonth", ""))

            If UCase(Trim(frmmain.msfg1.TextMatrix(7, 24))) = "GSTIN" Then
                GSTINFold = Replace(frmmain.txtname(11).Text, " ", "", 1, -1)
            Else
                GSTINFold = frmmain.txtname(xlFilterNoFill).Text
            End If
            xlFilepath = GSTdata_folder_path & "\E-returns\" & frmmain.txtname(2).Text & "\downloaded\" & GSTINFold & "\" & CuRmonth & "\Deleted Data\Reconcile Converted\"
            ' Keeps the first character and collapses doubled backslashes in the rest. A UNC path
            ' such as "\\server\x\\y" becomes "\\server\x\y" because its leading pair is split
            ' across the two parts.
            xlFilepath = Mid(xlFilepath, 1, 1) & Replace(xlFilepath, "\\", "\", 2)
            CreateFolderRecursive(xlFilepath)
            xlFilepath = xlFilepath & FormName & xlExtension
            Call frmfbt.ExportToExcelWithData(frmfbt.msfg1, False, ReconTag, file, xlFilepath)
            marray = Split(ReconTag, ",")
            If ReconTag = "" Then
                mcount = -1
            Else
                mcount = UBound(marray)
            End If
            ' For each collected name, its sub-tables are selected and the globals rowsel and
            ' rowselsub are set to its recorded row before common_del_child removes its children.
            For GSTR1Rowcount = LBound(marray) To mcount
                If Trim(marray(GSTR1Rowcount)) <> "" Then
                    FileRowTag = CShort(getArgColVal(marray(GSTR1Rowcount), RowValue))
                    frmfbt.SelectAndDeselectAllSubTbales(True, CStr(FileRowTag), file, frmfbt.msfg1)
                    rowsel = FileRowTag
                    rowselsub = FileRowTag
                    frmfbt.common_del_child(True)
                End If
            Next
        End If

        ' Unlike the first pass, this loop runs to the last row of the grid and acts only on rows
        ' of the category. It renames each reconcile row to its ReconCile_TBLNme and marks the
        ' group ReconCile_CONVERTD=YES.
        For recolrow = filerow To frmfbt.msfg1.Rows - 1
            If frmfbt.msfg1.TextMatrix(recolrow, 14) = file Then
                If getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(recolrow, 27), "ReconCile_TBLNme", 0) <> "" Then
                    frmfbt.msfg1.TextMatrix(recolrow, 17) = getSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(recolrow, 27), "ReconCile_TBLNme", 0)
                    frmfbt.msfg1.TextMatrix(CInt(GroupRow), 35) = SetSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(CInt(GroupRow), 35), "ReconCile_CONVERTD", "YES", 0)
                End If
            End If
        Next
        frmfbt.InitReconcileOptions(True)

        Call SetAndGetGST_EreturnStatus("W", FormName, "SUBMITSTS", "", CShort(GroupRow), "AFTER_SAVE", Nothing, 0, False)
        Call SetAndGetGST_EreturnStatus("W", FormName, "FILESTS", "", CShort(GroupRow), "AFTER_SAVE", Nothing, 0, False)
        ' UpdateAndRemoveFileLockIdentity is called here with its fourth argument True, where
        ' Block_GSTR1_BAsedOn_Duedate passes False.
        Call UpdateAndRemoveFileLockIdentity(frmfbt.msfg1, "GSTR1", "", True, False, True)
        ' Removing the stamp and having set CONVERTD=YES makes Block_GSTR1_BAsedOn_Duedate skip
        ' this group from now on.
        frmfbt.msfg1.TextMatrix(CInt(GroupRow), 35) = RemoveSpaceColSpecialStringValues(frmfbt.msfg1.TextMatrix(CInt(GroupRow), 35), "AFTRDUEDT_LOCK_AVOID")
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "convertToReconcileTable", False, True)
    End Sub
    ''' <summary>
    ''' Returns True, after showing message 1767, when GSTR1 has no SUBMITSTS of P and its due date
    ''' has passed. BlockGSTR1_1A then refuses to open GSTR1A. It is governed by the same
    ''' Check_GSTR1Duedate switch as GSTR1.
    ''' </summary>
    Function Chk_GSTR1_DuedateAnd_Block1A() As Boolean
        On Error GoTo PROC_ERR
        Dim GSTR1Duedate, GETGROUPSTR As String
        Chk_GSTR1_DuedateAnd_Block1A = False
        GSTR1Duedate = "Check_GSTR1Duedate"
        GETGROUPSTR = ""
        If UCase(Trim(GetGlobalConstantValue(GSTR1Duedate, GETGROUPSTR))) = "NO" Then
            Exit Function
        End If

        GETGROUPSTR = SetAndGetGST_EreturnStatus("R", "GSTR1", "", "", -1, "AFTER_SAVE", Nothing, 0, False)
        If UCase(Trim(getSpaceColSpecialStringValues(GETGROUPSTR, "SUBMITSTS", 0))) <> "P" Then
            If Blck_Ertn_BasdOnWeb_Duedate("GSTR1") = True Then
                MsgWelrezo("1767", "", "", "")
                Return True
            End If
        End If
        Exit Function
PROC_ERR:
        msglog(Err.Description & Space(10) & "Chk_GSTR1_DuedateAnd_Block1A", False, True)
    End Function

    ''' <summary>
    ''' Opens the requested return only after four checks pass in order: FRMFBT is active, the start
    ''' date is reached, the GSTR1/GSTR1A block is clear, and the status allows it.
    ''' </summary>
    Sub Ereturn_Basd_On_Setting(ByVal GSTRtag As String, ByVal methodtype As String, Optional ByVal ChildwindowIndexRow As Integer = -1)
        Dim GETGROUPSTR As String
        On Error GoTo PROC_ERR
        If CurActiveForm <> "FRMFBT" Then
            ' The picNext click is used to reach FRMFBT. If the active form is still not FRMFBT
            ' afterwards, the sub does nothing.
            frmmain.picNext_Click(Nothing, New System.EventArgs())

            If CurActiveForm <> "FRMFBT" Then
                Exit Sub
            End If
        End If

        If Blck_Ertn_BasdOnWeb_Duedate(GSTRtag, True, True) = False Then
            Exit Sub
        End If

        If BlockGSTR1_1A(GSTRtag) = True Then
            Exit Sub
        End If

        GETGROUPSTR = SetAndGetGST_EreturnStatus("R", GSTRtag, "", "", -1, "AFTER_SAVE", Nothing, 0, False)
        ' Opens only when SUBMITSTS is empty and FILESTS is not P. GSTR9 is forced to WEB, so it
        ' always takes the offline handler, as does any method other than GSP.
        If UCase(Trim(getSpaceColSpecialStringValues(GETGROUPSTR, "SUBMITSTS", 0))) = "" And UCase(Trim(getSpaceColSpecialStringValues(GETGROUPSTR, "FILESTS", 0))) <> "P" Then

            If GSTRtag = "GSTR9" Then
                methodtype = "WEB"
            End If
            If methodtype = "GSP" Then
                mnuGSPereturn_Click_Event(GSTRtag, ChildwindowIndexRow)
            Else
                mnuereturnOffline_Click_Event(GSTRtag, ChildwindowIndexRow)
            End If
        Else
            ' Messages go in priority order: FILESTS, then OFFSETSTS, then SUBMITSTS. Any other
            ' non-empty SUBMITSTS shows nothing.
            If UCase(Trim(getSpaceColSpecialStringValues(GETGROUPSTR, "FILESTS", 0))) = "P" Then
                MsgWelrezo("1692", "", "", "")
            ElseIf UCase(Trim(getSpaceColSpecialStringValues(GETGROUPSTR, "OFFSETSTS", 0))) = "P" Then
                MsgWelrezo("1697", "", "", "")

            ElseIf UCase(Trim(getSpaceColSpecialStringValues(GETGROUPSTR, "SUBMITSTS", 0))) = "P" Then
                MsgWelrezo("1691", "", "", "")

            End If

        End If
        Exit Sub
PROC_ERR:
        msglog(Err.Description & Space(10) & "Ereturn_Basd_On_Setting", False, True)
    End Sub
    ''' <summary>
    ''' Dispatches on the return tag. GSTR1 is blocked with message 1772 while it is open past its
    ''' due date. GSTR1A is blocked while GSTR1 is unsubmitted past its due date. Every other tag
    ''' returns False.
    ''' </summary>
    Public Function BlockGSTR1_1A(ByVal GSTRtag As String) As Boolean
        On Error GoTo PROC_ERR
        BlockGSTR1_1A = False
        If UCase(Trim(GSTRtag)) = "GSTR1" Then

            If Block_GSTR1_BAsedOn_Duedate() = True Then
                BlockGSTR1_1A = True
                MsgWelrezo(1772, "", "", "")
                Exit Function
            End If
        ElseIf UCase(Trim(GSTRtag)) = "GSTR1A" Then

            If Chk_GSTR1_DuedateAnd_Block1A() = True Then
                Return True
            End If
        End If
        Exit Function
PROC_ERR:
        msglog(Err.Description & Space(10) & "BlockGSTR1_1A", False, True)
    End Function
End Module
