' Reads a mass download status file into a temporary grid on the main form, turns its rows into a
' spreadsheet report, and then either passes the download folder to the converter or shows the
' report. Status lines go from FileReadWrite into the grid, grid rows fill a two-dimensional
' array, and that array is written into one range of a new workbook. The grid is read by column
' index: 0 is the PAN, 3 the status, 4 the reason, 5 the year, 7 the value passed to the converter
' and 8 the name. The grid control is removed from the form before any prompt is shown.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Scripting

Partial Module modFunction4


    ''' <summary>
    ''' Module-level workbook reference, set while the report is built and cleared on both the
    ''' normal exit and the error exit.
    ''' </summary>
    Public xlWorkBookObj As Object
    Public Sub MultiXML_Import(ByVal DowloadAy As String, Optional ByVal completedowloaded As String = "")
        Dim SalaryRmk(25), stryear, strrate, strforyear, strAsstComm, strWorkCode As String
        Dim MailtxtFile As String
        Dim ActOBj As Object
        Dim MailFile, SubFolder As String
        Dim MailObj, downloadmailObj As Object
        Dim ErrMsgBody(,) As String
        Dim dd As Boolean
        Dim SendMail As Byte
        Dim XMldownloadOBJ, XMldownloadOBJCLmn As AxwingridCAERPV1.Axwingrid
        Dim File As Scripting.FileSystemObject
        Dim IntXML As Integer
        Dim i, k As Integer
        Dim qus As Boolean

        Dim year As Byte
        On Error GoTo L1

        File = New Scripting.FileSystemObject

        IntXML = 0

        ' Without the status file there is nothing to report, so the sub returns before creating
        ' the grid.
        If File.FileExists(Miscdb_Folder_Path & "\MassXMLdownldStatus.txt") = False Then Exit Sub


        addGridControl(frmmain, "MsfgXMLimport")

        XMldownloadOBJ = frmmain.Controls("MsfgXMLimport")


        FileReadWrite(Miscdb_Folder_Path & "\MassXMLdownldStatus.txt", True, 25, "", "RA", SalaryRmk, "", XMldownloadOBJ, "", "", False, False, "MassItrXMLdownload", False, Nothing)

        ' A last row with an empty first cell is dropped so that it is not counted among the
        ' entries.
        If XMldownloadOBJ.get_TextMatrix(XMldownloadOBJ.Rows - 1, 0) = "" Then
            XMldownloadOBJ.RemoveItem(XMldownloadOBJ.Rows - 1)
        End If


        If XMldownloadOBJ.Rows = 1 Then
            If Trim(XMldownloadOBJ.get_TextMatrix(0, 3)) = "" Then
                Exit Sub
            End If
        End If

        ' Stops with message 3016 when the main window cannot take focus, another form is marked
        ' active, or Frmsal1 is loaded.
        If MDIItax.CanFocus = False OrElse Trim(CurActiveForm) <> "" OrElse IsFormLoaded("Frmsal1", "") = True Then
            MsgWelrezo("3016", "FormID", "Json/XML", "")
            Exit Sub
        End If


        ' qus is set when any row has a non-blank status, and it decides both whether the workbook
        ' is built and whether it is shown.
        For i = 0 To XMldownloadOBJ.Rows - 1
            If UCase(Trim(XMldownloadOBJ.get_TextMatrix(i, 3))) <> "" Then
                qus = True
                Exit For
            End If
        Next i

        If qus Then

            ' Row 0 holds the headers, so the array has one row more than the grid. For example, 3
            ' grid rows give ErrMsgBody(3,4), which covers A1:E4, and the fifth column stays
            ' empty.
            ReDim ErrMsgBody(XMldownloadOBJ.Rows, 4)

            ErrMsgBody(0, 0) = "PAN"
            ErrMsgBody(0, 1) = "Download Status"
            ErrMsgBody(0, 2) = "Reason"
            ErrMsgBody(0, 3) = "Assessee Name"


            k = 1

            ' Failed rows are placed first and successful rows second, sharing counter k. Rows
            ' with any other status are skipped, which leaves empty rows at the end of the array.
            For i = 0 To XMldownloadOBJ.Rows - 1
                If UCase(Trim(XMldownloadOBJ.get_TextMatrix(i, 3))) = "FAILED" Then

                    ErrMsgBody(k, 0) = UCase(XMldownloadOBJ.get_TextMatrix(i, 0))
                    ErrMsgBody(k, 1) = "FAILED"
                    ErrMsgBody(k, 2) = XMldownloadOBJ.get_TextMatrix(i, 4)
                    ErrMsgBody(k, 3) = XMldownloadOBJ.get_TextMatrix(i, 8)
                    k = k + 1

                End If
            Next

            For i = 0 To XMldownloadOBJ.Rows - 1
                If UCase(Trim(XMldownloadOBJ.get_TextMatrix(i, 3))) = "SUCCESS" Then

                    ErrMsgBody(k, 0) = UCase(XMldownloadOBJ.get_TextMatrix(i, 0))
                    ErrMsgBody(k, 1) = "SUCCESS"
                    ErrMsgBody(k, 2) = ""
                    ErrMsgBody(k, 3) = XMldownloadOBJ.get_TextMatrix(i, 8)
                    k = k + 1
                    ' Records that at least one download succeeded, which is the only case where
                    ' the conversion prompt is offered.
                    SendMail = 1

                End If
            Next

            CreateExcelappObject(downloadmailObj)

            With downloadmailObj
                .ScreenUpdating = False
                .SheetsInNewWorkbook = 1
            End With

            xlWorkBookObj = downloadmailObj.Workbooks.add

            ActOBj = xlWorkBookObj.Sheets(1)
            ActOBj.Name = "Download Report"
            ActOBj.columns(1).columnwidth = 15
            ActOBj.columns(2).columnwidth = 15
            ActOBj.columns(3).columnwidth = 30
            ActOBj.columns(4).columnwidth = 30

            With ActOBj
                ' Writes the whole array in one assignment to a range sized from its bounds.
                .Range(.Cells(1, 1), ActOBj.Cells(UBound(ErrMsgBody, 1) + 1, UBound(ErrMsgBody, 2) + 1)).FormulaArray = VB6.CopyArray(ErrMsgBody)

                ErrMsgBody = Nothing

                .Range(.Cells(1, 1), .Cells(1, 4)).Font.Bold = True
                .Range(.Cells(1, 1), .Cells(1, 4)).HorizontalAlignment = xlCenter

            End With

        End If

        ' The status file is deleted only when the caller passes "YES", compared after trimming
        ' and without regard to case.
        If UCase(Trim(completedowloaded)) = "YES" Then
            DeleteFileNew(Miscdb_Folder_Path & "\MassXMLdownldStatus.txt", "MultiXML_Import", "")
        End If


        ' The year and the converter value come from the first grid row only.
        stryear = Trim(XMldownloadOBJ.get_TextMatrix(0, 5))

        strAsstComm = Trim(XMldownloadOBJ.get_TextMatrix(0, 7))

        XMldownloadOBJ.Rows = 0
        XMldownloadOBJ.Cols = 0

        frmmain.Controls.Remove(frmmain.Controls("MsfgXMLimport"))

        If SendMail = 1 Then
            If MsgWelrezo("1500", "", "", "") = vbYes Then
                year = 1
            Else
                ' The first four characters of the year are compared as a number with 2022. For
                ' example, "2021-22" gives 2021 and selects the XML folder, while later years
                ' select the JSON folder.
                If CDbl(Trim(VB.Mid(stryear, 1, 4))) < "2022" Then
                    MsgWelrezo("1538", "DownloadPath", data_folder_path & "\XML\" & stryear & "\Downloads", "")
                Else
                    MsgWelrezo("1538", "DownloadPath", data_folder_path & "\JSON\" & stryear & "\Downloads", "")
                End If

            End If
        End If

        ' A value of 1 means prompt 1500 was accepted. Otherwise the report workbook, if one was
        ' built, is made visible.
        If year = 1 Then

            ' This folder choice reads its year from DowloadAy, while the folder path itself is
            ' built from stryear.
            If Val(VB.Mid(DowloadAy, 1, 4)) < "2022" Then
                frmmain.mnuconverterdatabase_Click(1, data_folder_path & "\XML\" & stryear & "\Downloads", strAsstComm, False)
            Else
                frmmain.mnuconverterdatabase_Click(1, data_folder_path & "\JSON\" & stryear & "\Downloads", strAsstComm, False)
            End If
        Else


            If qus Then
                With downloadmailObj
                    .ScreenUpdating = True
                    .Visible = True
                    .WindowState = xlMaximized
                End With
            End If


        End If

        xlWorkBookObj = Nothing
        ActOBj = Nothing
        downloadmailObj = Nothing
        File = Nothing
        Exit Sub
' Releases the COM references and logs the error text together with the routine name.
L1:
        xlWorkBookObj = Nothing
        File = Nothing
        ActOBj = Nothing
        downloadmailObj = Nothing
        msglog(Err.Description & Space(10) & "MultiXML_Import", False, True)

    End Sub

End Module
