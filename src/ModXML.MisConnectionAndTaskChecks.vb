Option Strict Off
Option Explicit On

' Members of ModXML that its pieces and the other modules call: the MIS
' connection of a year, the PDF password test, the window and task checks, the process-wait
' constants and the preparation of the XML error/warning grid.
Partial Module ModXML

    ' Access right that lets WaitForSingleObject wait on a process, and its time-out result.
    Public Const SYNCHRONIZE As Integer = &H100000
    Public Const WAIT_TIMEOUT As Integer = 258

    ''' <summary>
    ''' Points conmis at the MIS database that holds the tables of assessment year AsstYear
    ''' ("2023-2024" or "2023"; blank means AssYear): years from 2012 are in the common MIS, older
    ''' years in Miscdb\MIS.mdb (ConOldMIS), which is opened when needed.
    ''' </summary>
    Public Sub SetMisConnection(Optional ByVal AsstYear As String = "")
        On Error GoTo ErrHand
        If Trim(AsstYear) = "" Then AsstYear = AssYear
        If Val(Mid(Trim(AsstYear), 1, 4)) >= 2012 Then
            conmis = ConCommonMIS
        Else
            If ConOldMIS Is Nothing Then ConOldMIS = New ADODB.Connection
            If ConOldMIS.State = 0 Then OpenMdbConnection(ConOldMIS, Miscdb_Folder_Path & "\MIS.mdb")
            conmis = ConOldMIS
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "SetMisConnection", False, True)
    End Sub

    ''' <summary>
    ''' True when the PDF is encrypted (its trailer names an /Encrypt dictionary), as the
    ''' password-protected ITR-V files are.
    ''' </summary>
    Public Function IsPdfPwProtected(ByVal PdfPath As String) As Boolean
        Dim fnum As Integer
        Dim data As String
        On Error GoTo ErrHand
        fnum = FreeFile()
        FileOpen(fnum, PdfPath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        data = InputString(fnum, CInt(LOF(fnum)))
        FileClose(fnum)
        Return InStr(1, data, "/Encrypt", CompareMethod.Binary) > 0
ErrHand:
        If fnum <> 0 Then FileClose(fnum)
        msglog(Err.Description & Space(10) & "IsPdfPwProtected", False, True)
    End Function

    ''' <summary>
    ''' Resolves the ÷B÷row|col÷B÷ part of a row's error index (column 33). get_sum_cat_str
    ''' writes the index (column 8) of the row a value came from into that cell of
    ''' frmmain.msfgxml; that index takes the marked part's place, so the error link finds the
    ''' source row. Nothing changes while the cell is still empty.
    ''' </summary>
    Public Sub SplCharErrlinkFormula(ByRef msfgxml As Object, ByVal Rw As Integer)
        Dim ErrIndex As String, Cell As String, LinkVal As String
        Dim p1 As Integer, p2 As Integer
        On Error GoTo ErrHand
        ErrIndex = msfgxml.TextMatrix(Rw, 33)
        p1 = InStr(1, ErrIndex, "÷B÷", CompareMethod.Text)
        If p1 = 0 Then Exit Sub
        p2 = InStr(p1 + 3, ErrIndex, "÷B÷", CompareMethod.Text)
        If p2 = 0 Then Exit Sub
        Cell = Mid(ErrIndex, p1 + 3, p2 - p1 - 3)
        LinkVal = frmmain.msfgxml.TextMatrix(Val(Mid(Cell, 1, InStr(1, Cell, "|") - 1)), Val(Mid(Cell, InStr(1, Cell, "|") + 1)))
        If Trim(LinkVal) = "" Then Exit Sub
        msfgxml.TextMatrix(Rw, 33) = Mid(ErrIndex, 1, p1 - 1) & Trim(LinkVal) & Mid(ErrIndex, p2 + 3)
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "SplCharErrlinkFormula", False, True)
    End Sub

    ''' <summary>
    ''' True when a window with this title exists (it is brought to the front), as
    ''' checkWindowExists_ProcessId does for a process.
    ''' </summary>
    Public Function checkWindowExists(ByVal WindowTitle As String, ByVal Wait As Boolean) As Boolean
        On Error GoTo errhandler
        AppActivate(WindowTitle)
        Return True
errhandler:
    End Function

    ''' <summary>
    ''' True while a running program shows a main window titled TaskName (case ignored).
    ''' </summary>
    Public Function IsTaskRunning(ByVal TaskName As String) As Boolean
        Dim proc As Process
        On Error GoTo ErrHand
        For Each proc In Process.GetProcesses()
            If UCase(Trim(proc.MainWindowTitle)) = UCase(Trim(TaskName)) Then Return True
        Next
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "IsTaskRunning", False, True)
    End Function

    ''' <summary>
    ''' Empties the XML error/warning grid before a template is read into it: no fixed rows, no
    ''' rows, and 40 columns (template fields 0 to 35, then the entry number, error text, value and
    ''' last column, read as Cols - 4 to Cols - 1; column 36 is Cols - 4). xmlTeplateFileToGridd
    ''' fixes the header row again once rows are loaded.
    ''' </summary>
    Public Sub Error_WarningGridFormatting(ByRef msfgxml As AxwingridCAERPV1.Axwingrid)
        On Error GoTo ErrHand
        msfgxml.FixedRows = 0
        msfgxml.FixedCols = 0
        msfgxml.Rows = 0
        msfgxml.Cols = 40
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "Error_WarningGridFormatting", False, True)
    End Sub

End Module
