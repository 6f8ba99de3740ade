' Cleans up and exports values held in the main grid msfg1. VC_PanValidationReplaceHtml decodes
' HTML characters in the name cells and the PANNAME argument, and raises its ByRef flag when
' anything changed. CopyPANNameToClipboard puts the proper-cased PANNAME on the clipboard.
' ExportCAPassword works out a membership number and passes it to DetailsForCALoginExport. That
' routine looks the number up in a login file loaded into a scratch MsfgInter grid and can show
' the matching details in a new Excel workbook. Every routine traps its own errors and logs them
' through msglog with its name instead of raising them.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Scripting
Partial Module modFunction4

    Function VC_PanValidationReplaceHtml(Optional ByRef VersionCon_FileSave As Byte = 0) As Object
        'pan should be replace html characters 

        On Error GoTo Err_
        Dim fname_s, MName, lname_S, pAN_name As String
        Dim PAN_Validate_ITDSite As String
        PAN_Validate_ITDSite = "VALIDATION_FROM_IT_SITE"
        ' Nothing runs unless the VALIDATION_FROM_IT_SITE argument in cell (5,4) is YES after
        ' trimming, in any case; otherwise the flag keeps its incoming value.
        If UCase(VB.Trim(getArgColVal(PAN_Validate_ITDSite, frmmain.msfg1.TextMatrix(5, 4)))) = "YES" Then
            fname_s = frmmain.msfg1.TextMatrix(3, 21)
            fname_s = replaceHTMLtoNormal(fname_s)
            MName = frmmain.msfg1.TextMatrix(3, 22)
            MName = replaceHTMLtoNormal(MName)
            lname_S = frmmain.msfg1.TextMatrix(3, 23)
            lname_S = replaceHTMLtoNormal(lname_S)

            PAN_Validate_ITDSite = "PANNAME"
            pAN_name = getArgColVal(PAN_Validate_ITDSite, frmmain.msfg1.TextMatrix(5, 4))
            pAN_name = replaceHTMLtoNormal(pAN_name)

            ' Blank decoded values are skipped, so decoding never clears a name cell.
            If VB.Trim(fname_s) <> "" Then
                ' The comparison is trimmed and case-insensitive, so a value that differs only in
                ' case or spacing is not written back and raises no flag.
                If UCase(VB.Trim(fname_s)) <> UCase(VB.Trim(frmmain.msfg1.TextMatrix(3, 21))) Then
                    frmmain.msfg1.TextMatrix(3, 21) = fname_s
                    AddToArgCol("FIRSTNAME", fname_s, frmmain.msfg1, 5, 4)
                    ' The flag is only ever set to 1 here, never reset, so the caller sees 1 if
                    ' any of the four values was updated.
                    VersionCon_FileSave = 1
                End If
            End If
            If VB.Trim(MName) <> "" Then
                If UCase(VB.Trim(MName)) <> UCase(VB.Trim(frmmain.msfg1.TextMatrix(3, 22))) Then
                    frmmain.msfg1.TextMatrix(3, 22) = MName
                    AddToArgCol("MIDDLENAME", MName, frmmain.msfg1, 5, 4)
                    VersionCon_FileSave = 1
                End If
            End If
            If VB.Trim(lname_S) <> "" Then
                If UCase(VB.Trim(lname_S)) <> UCase(VB.Trim(frmmain.msfg1.TextMatrix(3, 23))) Then
                    frmmain.msfg1.TextMatrix(3, 23) = lname_S
                    AddToArgCol("SURNMAE", lname_S, frmmain.msfg1, 5, 4)
                    VersionCon_FileSave = 1
                End If
            End If
            If VB.Trim(pAN_name) <> "" Then
                Select Case UCase(VB.Trim(pAN_name))
                    ' The decoded name is stored only when it differs from the PANNAME value
                    ' currently held in (5,4).
                    Case UCase(VB.Trim(getArgColVal("PANNAME", frmmain.msfg1.TextMatrix(5, 4))))
                        'fine pan name is unchanged 
                    Case Else
                        AddToArgCol("PANNAME", pAN_name, frmmain.msfg1, 5, 4)
                        VersionCon_FileSave = 1
                End Select
            End If

        End If
        Exit Function
Err_:
        ' The flag keeps whatever value it had when the error occurred.
        msglog(Err.Description & Space(10) & "VC_PanValidationReplaceHtml", False)
    End Function
    Function CopyPANNameToClipboard() As String

        On Error GoTo Err_
        ' Every path returns an empty string; a failed clipboard write only ends the function
        ' early.
        CopyPANNameToClipboard = ""
        Dim Pan_Name As String, PANNAME_ArgName As String = "PANNAME"


        Pan_Name = Trim(getArgColVal(PANNAME_ArgName, frmmain.msfg1.TextMatrix(5, 4)))
        ' ProperCase turns, for example, "ABC DEF" into "Abc Def".
        Pan_Name = StrConv(Pan_Name, VbStrConv.ProperCase)
        If CommonObj.SetClipboardText(Pan_Name) = False Then
            Exit Function
        End If

        Exit Function
Err_:
        msglog(Err.Description & Space(10) & "CopyPANNameToClipboard", False)
    End Function
    Function ExportCAPassword() As Object
        On Error GoTo Err_
        Dim membershipNumber As String, msgno As String, msgdesc As String, ResponseText As String

        ' The formula reads the same coded value three times; when its length is 5 it is combined
        ' with 0 through CONCATSTR, otherwise it is used unchanged.
        membershipNumber = get_result_from_formula(frmmain.msfg1, "[IF([GETSTR(LEN,[3CDVAL(@4.01.05.25.00.00IN2)])]=5)?[CONCATSTR(0,[3CDVAL(@4.01.05.25.00.00IN2)])]:[3CDVAL(@4.01.05.25.00.00IN2)]]")
        If VB.Trim(membershipNumber) = "" Then
            MsgWelrezo("1390", "", "", "")
            Exit Function
        End If
        ' The extra parentheses pass a copy, and the returned name is discarded; Export defaults
        ' to True, so a match opens Excel.
        DetailsForCALoginExport((membershipNumber))

        Exit Function
Err_:
        msglog(Err.Description & Space(10) & "ExportCAPassword", False)
    End Function
    Public Function DetailsForCALoginExport(ByVal membership_No As String, _
                                    Optional ByRef Export As Boolean = True) _
                                    As String
        On Error GoTo ERR_details
        DetailsForCALoginExport = ""


        ' Only TempString, Folder_Path and filename are typed String here; the other names, and
        ' temp, are Object.
        Dim EData, temp(25), CA_name, User_id, pwd, TempString As String, Folder_Path As String, filename As String
        ' Rowno is declared Object; only RowCount is Integer.
        Dim FlagDetailsOk As Boolean, Rowno, RowCount As Integer, FSO As FileSystemObject, Rowcc As Long
        Dim oldindex As Integer
        FSO = New FileSystemObject
        FlagDetailsOk = False
        ' A fresh element one past UBound serves as a scratch grid; each exit path below,
        ' including the error handler, unloads it.
        oldindex = frmmain.MsfgInter.UBound + 1
        frmmain.MsfgInter.Load(oldindex)
        frmmain.MsfgInter(oldindex).Name = getArrayGridname(frmmain.MsfgInter(oldindex).Name, oldindex)
        If FSO.FileExists(data_folder_path & "\OtherData\CALogin_details.txt") Then
            FileReadWrite((data_folder_path & "\OtherData\CALogin_details.txt"), True, 25, , "RA", temp, , frmmain.MsfgInter(oldindex))
            ValidateCALoginFile(frmmain.MsfgInter(oldindex))
            If frmmain.MsfgInter(oldindex).Rows > 0 Then
                ' A single trailing row whose first column is blank is dropped before searching.
                If Trim$(frmmain.MsfgInter(oldindex).TextMatrix(frmmain.MsfgInter(oldindex).Rows - 1, 0)) = "" Then
                    frmmain.MsfgInter(oldindex).Rows = frmmain.MsfgInter(oldindex).Rows - 1
                End If
            Else
                ' A missing file and an empty grid both give message 1389 and an empty result.
                MsgWelrezo("1389", "", "", "")
                frmmain.MsfgInter.Unload(oldindex)
                FSO = Nothing
                Exit Function
            End If
        Else
            MsgWelrezo("1389", "", "", "")
            frmmain.MsfgInter.Unload(oldindex)
            FSO = Nothing
            Exit Function
        End If
        For Rowno = 0 To frmmain.MsfgInter(oldindex).Rows - 1
            ' Val compares the numbers, so "012345" matches "12345"; rows with a blank column 3
            ' are skipped, and the first match wins.
            If Val(frmmain.MsfgInter(oldindex).TextMatrix(Rowno, 0)) = Val(membership_No) _
                And Not Trim(frmmain.MsfgInter(oldindex).TextMatrix(Rowno, 3)) = "" Then
                ' Column 5 holds the name, 4 the user id and 3 the password.
                CA_name = Trim(frmmain.MsfgInter(oldindex).TextMatrix(Rowno, 5))
                User_id = Trim(frmmain.MsfgInter(oldindex).TextMatrix(Rowno, 4))
                pwd = Trim(frmmain.MsfgInter(oldindex).TextMatrix(Rowno, 3))
                DetailsForCALoginExport = CA_name
                FlagDetailsOk = True
                ' Passing Export = False just returns the name without opening Excel.
                If Export Then
                    CAPasswordExportToXl(membership_No, CA_name, User_id, pwd)
                End If
                frmmain.MsfgInter.Unload(oldindex)
                FSO = Nothing
                Exit Function
            End If
        Next
        ' Reached only when no row matched, because a match exits inside the loop.
        If FlagDetailsOk = False Then
            MsgWelrezo("1389", "", "", "")
        End If
        FSO = Nothing
        frmmain.MsfgInter.Unload(oldindex)
        Exit Function
ERR_details:
        msglog(Err.Description & Space(10) & "DetailsForCALoginExport", False)
        ' The range check avoids unloading an element that was never loaded.
        If oldindex > 0 AndAlso oldindex <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(oldindex)

    End Function
    Private Sub CAPasswordExportToXl(ByRef Member_Num As String, ByRef CA_name As String, ByRef User_id As String, ByRef pwd As String)
        On Error GoTo PassWordExpToXLERR
        Dim xls As Object, xlb As Object, xls1 As Object

        ' CreateExcelappObject fills xls through its ByRef argument; every later call is
        ' late-bound.
        Call CreateExcelappObject(xls)

        xls.Workbooks.add()
        xls1 = xls.Workbooks(1)
        xlb = xls1.Worksheets(1)
        ' Labels go in bold in column A and values in column B, on rows 1 to 4.
        xlb.Cells(1, 1).columnwidth = 15
        xlb.Cells(1, 2).columnwidth = 18
        xlb.Cells(1, 1).value = "Membership Number"
        xlb.Cells(1, 1).Font.Bold = True
        xlb.Cells(1, 2).value = Member_Num

        xlb.Cells(2, 1).value = "Name"
        xlb.Cells(2, 1).Font.Bold = True
        xlb.Cells(2, 2).value = CA_name

        xlb.Cells(3, 1).value = "User Id"
        xlb.Cells(3, 1).Font.Bold = True
        xlb.Cells(3, 2).value = User_id

        xlb.Cells(4, 1).value = "Password"
        xlb.Cells(4, 1).Font.Bold = True
        xlb.Cells(4, 2).value = pwd


        ' The workbook is left open and unsaved; clearing the references below does not close
        ' Excel.
        xls.Visible = True

        xls = Nothing
        xlb = Nothing
        xls1 = Nothing
        ' The export is logged only after every cell is written; an error earlier skips the log.
        frmmain.UpdatePW_Export_Log(Member_Num)
        Exit Sub
PassWordExpToXLERR:
        msglog(Err.Description & Space(10) & "CAPasswordExportToXl", False)
    End Sub
    Function TrailingSlash(ByRef strFolder As String) As String
        On Error GoTo ERR_TrailingSlash

        TrailingSlash = ""

        ' An empty path returns an empty string; "C:\Data" becomes "C:\Data\", and "C:\Data\" is
        ' returned unchanged.
        If Len(strFolder) > 0 Then
            If VB.Right(strFolder, 1) = "\" Then
                TrailingSlash = strFolder
            Else
                TrailingSlash = strFolder & "\"
            End If
        End If
        Exit Function

ERR_TrailingSlash:
        msglog(Err.Description & Space(10) & "TrailingSlash", False)

    End Function
  

End Module
