Option Strict Off
Option Explicit On

' Members of ModYrch that its pieces and the other modules call: the messages
' and settings of a previous-year import, the head creation of a list selection and the ITR
' entered check after a file is opened.
Partial Module ModYrch

    ''' <summary>
    ''' Reports a previous-year file whose windows could not be read: in mass import the selected
    ''' row of the import grid is marked corrupted (status 1), otherwise message 666 is shown, as
    ''' getfromoldfileyrch does when the file itself fails.
    ''' </summary>
    Public Sub PYImport_shwmsg()
        Dim MassGrd As AxwingridCAERPV1.Axwingrid
        On Error GoTo ErrHand
        If importall = 2 Or importall = 3 Then
            MassGrd = CType(frmmain.Controls.Item("PyMassImprtGrd"), AxwingridCAERPV1.Axwingrid)
            MassGrd.set_TextMatrix(MassGrd.Row, 1, "File has been corrupted!")
            MassGrd.set_TextMatrix(MassGrd.Row, 2, "1")
        Else
            MsgWelrezo("666", "")
        End If
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "PYImport_shwmsg", False, True)
    End Sub

    ''' <summary>
    ''' Puts the settings saved with a file into the current-file column (4) of the options grid,
    ''' or the all-files column (3) with AllFiles = 1. SettingStr is the saved list (option name,
    ''' scope, value; gridToString with ">", "#", "/"); blank means the open file's list in main
    ''' grid cell (1,22). KeepInFile = 1 also stores a given list in that cell. Only file-level
    ''' entries (blank scope) are applied, as the settings window lists them.
    ''' </summary>
    Public Sub OverrideCurFileSettings(ByRef MsfgOptionsGrid As AxwingridCAERPV1.Axwingrid, ByVal SettingStr As String, Optional ByVal KeepInFile As Byte = 0, Optional ByVal AllFiles As Byte = 0)
        Dim saved As winhidegrid, i As Integer, r As Integer
        On Error GoTo ErrHand
        If Trim(SettingStr) = "" Then
            SettingStr = frmmain.msfg1.TextMatrix(1, 22)
        ElseIf KeepInFile = 1 Then
            frmmain.msfg1.TextMatrix(1, 22) = SettingStr
        End If
        If Trim(SettingStr) = "" Then Exit Sub
        saved = New winhidegrid
        saved.Rows = 0
        saved.Cols = 0
        StringToGrid(saved, SettingStr, ">", "#", "/", True)
        If saved.Cols < 3 Then saved.Cols = 3
        For i = 0 To saved.Rows - 1
            r = getrownum(UCase(Trim(saved.TextMatrix(i, 0))), 15, MsfgOptionsGrid, 1)
            If r <> -1 And Trim(saved.TextMatrix(i, 1)) = "" Then
                MsfgOptionsGrid.TextMatrix(r, IIf(AllFiles = 1, 3, 4)) = saved.TextMatrix(i, 2)
            End If
        Next
        saved = Nothing
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "OverrideCurFileSettings", False, True)
    End Sub

    ''' <summary>
    ''' Creates income head headname ("OTHERSOURCE", "SALARY", ...) in the main grid by ticking its
    ''' check box (Tag "CHK" and the name), as clear_CreateHead does for a head index. Returns the
    ''' head name, or "" for an unknown head.
    ''' </summary>
    Public Function createhead(ByVal headname As String) As String
        Dim i As Integer
        createhead = ""
        On Error GoTo ErrHand
        For i = 0 To frmmain.ChkArray.Count - 1
            If UCase(Trim(frmmain.ChkArray(i).Tag)) = "CHK" & UCase(Trim(headname)) Then
                headalreadyselected = False
                If frmmain.ChkArray(i).CheckState = CheckState.Unchecked Then frmmain.ChkArray(i).CheckState = CheckState.Checked
                Return UCase(Trim(headname))
            End If
        Next
        Exit Function
ErrHand:
        msglog(Err.Description & Space(10) & "createhead", False, True)
    End Function

    ''' <summary>
    ''' After a file is opened (getfromfile clears itr_alreadyentered), sets itr_alreadyentered to
    ''' the ITR form whose details the file holds: the #FORM$ tag of the ITR details grid, which
    ''' getfromfile fills from the file's FRMITR record.
    ''' </summary>
    Public Sub CheckFor_ITRData_Entered_new()
        Dim FormName As String
        On Error GoTo ErrHand
        FormName = UCase(Trim(getArgColVal("FORM", MDIItax.MSFGFRM1(1).Tag)))
        If FormName <> "" And FormName <> "FORM3CD" Then itr_alreadyentered = FormName
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "CheckFor_ITRData_Entered_new", False, True)
    End Sub

    ''' <summary>
    ''' A previous-year trial balance of the old 23-column layout (files up to 3.3.2) takes the
    ''' 34 columns of the current trial balance grid; the cells already copied stay where they are.
    ''' </summary>
    Public Sub VersionConvNewTlyDesign()
        On Error GoTo ErrHand
        MDIItax.GrdTrBalMain(0).Cols = 34
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "VersionConvNewTlyDesign", False, True)
    End Sub

    ''' <summary>
    ''' The design rows 0 to 7 of a previous-year trial balance keep their own layout: only the
    ''' ledger rows from row 8 have last year's amounts (columns 9 and 10 of the file's TRLBAL rows)
    ''' moved to the previous-year columns 1 and 2, as the old-layout import does. Each design row
    ''' is copied again from the file's TRLBAL rows with file column c+1 in grid column c.
    ''' </summary>
    Public Sub LoadTBDesign(ByRef GrdTrBal As AxwingridCAERPV1.Axwingrid)
        Dim SrcRow As Integer, r As Integer, c As Integer
        On Error GoTo ErrHand
        For SrcRow = 0 To frmmain.msfgfocus.Rows - 1
            If UCase(Trim(frmmain.msfgfocus.get_TextMatrix(SrcRow, 0))) = "TRLBAL" Then Exit For
        Next
        For r = 0 To 7
            If r > GrdTrBal.Rows - 1 Or SrcRow + r > frmmain.msfgfocus.Rows - 1 Then Exit For
            For c = 0 To GrdTrBal.Cols - 1
                If c + 1 > frmmain.msfgfocus.Cols - 1 Then Exit For
                GrdTrBal.set_TextMatrix(r, c, Trim(frmmain.msfgfocus.get_TextMatrix(SrcRow + r, c + 1)))
            Next
        Next
        Exit Sub
ErrHand:
        msglog(Err.Description & Space(10) & "LoadTBDesign", False, True)
    End Sub

    ''' <summary>
    ''' True when the year-change Arguments let a zero of previous-year column col be imported:
    ''' #IMPORTZERO$ lists the columns separated by "\" (as the column lists of yearchange are), or
    ''' says ALL.
    ''' </summary>
    Public Function importzero_valfor_curcol(ByVal argument_str As String, ByVal col As Integer) As Boolean
        Dim cols As String
        On Error GoTo ErrHand
        cols = UCase(Trim(getArgColVal("IMPORTZERO", argument_str)))
        If cols = "" Then Exit Function
        Return cols = "ALL" Or InStr(1, "\" & cols & "\", "\" & col & "\") > 0
ErrHand:
        msglog(Err.Description & Space(10) & "importzero_valfor_curcol", False, True)
    End Function

End Module
