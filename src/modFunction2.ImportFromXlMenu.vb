' Runs the import-from-Excel menu action for a grid. While it runs, the shared flag
' Mult_cell_Auto_proc is 1, and every exit path, including the error handler, sets it back to 0. A
' validated copy goes through a temporary grid into the supplier list table; otherwise an import
' dialog opens, tagged with the calling form and row. The two private helpers read a sheet name
' from grid column 20, between two copies of a marker string, keeping only the text after the
' first "|".
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient

Partial Module modFunction2

    Public Sub ImportFromXl_mnuClick(ByRef Form1 As Object, ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef txtinput As System.Windows.Forms.TextBox, ByRef txtdummy As System.Windows.Forms.TextBox, ByRef lstsalaryitems As WinListBox, ByRef Prg1 As System.Windows.Forms.ProgressBar, ByVal OverWrite As Boolean, Optional ByRef sRow As Integer = -1, Optional ByRef fromDataEntryMain As Boolean = False)
        On Error GoTo ErrHandler
        Mult_cell_Auto_proc = 1

        Dim xlShName As String = ""
        Dim iTag As Integer
        Dim errmsg As String

        errmsg = ""
        Dim cpydone As String
        Dim fromRow As Integer, toRow As Integer

        ' If UnlockWithMsg fails, the sub leaves before touching any grid or dialog.
        If Not UnlockWithMsg(Form1, 1, False, False) Then
            Mult_cell_Auto_proc = 0
            Exit Sub
        End If


        ' Hiding the input box and pumping messages lets the screen settle before validation runs.
        If txtinput.Visible Then
            Form1.makeinvisible()
            System.Windows.Forms.Application.DoEvents()
        End If

        ' ValidateExcelCopyForImport fills xlShName, fromRow, toRow and errmsg by reference. A
        ' non-empty result selects the direct-copy branch below.
        cpydone = Trim(ValidateExcelCopyForImport(xlShName, fromRow, toRow, errmsg))
        ' An errmsg of "YES" aborts only when the call does not come from the main data entry.
        If Not fromDataEntryMain And UCase(Trim(errmsg)) = "YES" Then
            MsgWelrezo("195", "", "", "")
            Mult_cell_Auto_proc = 0
            Exit Sub
        End If

        If cpydone <> "" Then
            ' A new control-array element is created at UBound + 1 with 0 rows and 4 columns, and
            ' PrepareForXlImport fills it. "CUSTMRLST" in row 0, column 3 selects the True flag.
            ' The element is unloaded again here or in the error handler.
            iTag = frmmain.MsfgInter.UBound + 1
            frmmain.MsfgInter.Load(CShort(iTag))
            frmmain.MsfgInter(iTag).Name = getArrayGridname(frmmain.MsfgInter(iTag).Name, iTag)
            frmmain.MsfgInter(iTag).Rows = 0
            frmmain.MsfgInter(iTag).Cols = 4
            ' here pass the Xl sheetname, if the Xl sheets contain single category of data
            PrepareForXlImport(Form1, msfg1, txtinput, txtdummy, lstsalaryitems, cpydone, xlShName, OverWrite, sRow, Prg1, fromRow, toRow, fromDataEntryMain, Nothing, False, False, frmmain.MsfgInter(iTag), "", Nothing)
            If frmmain.MsfgInter(iTag).Rows > 0 Then
                If frmmain.MsfgInter(iTag).get_TextMatrix(0, 3) = "CUSTMRLST" Then
                    AddRowsToSupplierListTable(frmmain.MsfgInter(iTag), True)
                Else
                    AddRowsToSupplierListTable(frmmain.MsfgInter(iTag), False)
                End If
            End If
            frmmain.MsfgInter.Unload(CShort(iTag))
        Else
            'open Excel Import form. Pl see Form_Activate and Form_Close events of that form.
            If xlImport_MultipleCategoriesPresent(msfg1, False, "±X±") Then  ' it checks using the entry in column20 ( XlShNm)
                ' With several categories present, a row is needed to pick one. The default sRow
                ' of -1 means none was given.
                If sRow = -1 Then
                    MsgWelrezo("201", "", "", "")
                    Mult_cell_Auto_proc = 0
                    Exit Sub
                End If
                ' When ay_First_part is 2023 or less, the row is rejected if it lacks both the ±X±
                ' and ±AIS± markers. Above 2023, it must also lack ±X26AS± to be rejected.
                ' Example: year 2024 with only ±X26AS± present passes the first check, fails
                ' nothing in the second, and reaches label 2.
                If Trim(GetXlShName_GivenCat(msfg1, sRow)) = "" Then
                    If Trim(GetXlShName_GivenCat(msfg1, sRow, "±AIS±")) = "" Then
                        If ay_First_part <= 2023 Then GoTo 1
                    End If
                End If
                If Trim(GetXlShName_GivenCat(msfg1, sRow)) = "" Then
                    If Trim(GetXlShName_GivenCat(msfg1, sRow, "±AIS±")) = "" Then
                        If Trim(GetXlShName_GivenCat(msfg1, sRow, "±X26AS±")) = "" Then
                            If ay_First_part > 2023 Then GoTo 1
                        End If
                    End If
                End If
                GoTo 2
1:
                MsgWelrezo("202", "", "", "")
                Mult_cell_Auto_proc = 0
                Exit Sub

            End If
2:
            ' The tag takes the form "MAIN|<form name>|<row>|" or "|<form name>|<row>|", with
            ' "OverWrite" appended when requested.
            frmExcelImport.Tag = IIf(fromDataEntryMain, "MAIN|", "|") & Form1.Name & "|" & sRow & "|"
            If OverWrite Then frmExcelImport.Tag = frmExcelImport.Tag & "OverWrite"

            ' A "??" result only shows a message; the dialog still opens.
            If ClipBoardText("ImportFromXl_mnuClick", 0, 0) = "??" Then
                MsgWelrezo("1337", "", "", "")
            End If
            frmExcelImport.ShowDialog(MDIItax)
            If IsFormLoaded("frmExcelImport", "") = False Then frmExcelImport.Dispose()
            after_frmExcelImport_close_process()
        End If
        Mult_cell_Auto_proc = 0
        Exit Sub

ErrHandler:
        Mult_cell_Auto_proc = 0
        msglog(Err.Description & Space(10) & "ImportFromXl_mnuClick", False, True)
        ' The iTag > 0 test skips the unload when the error came before any element was created,
        ' because iTag is then still 0.
        If iTag > 0 AndAlso iTag <= frmmain.MsfgInter.UBound Then frmmain.MsfgInter.Unload(CShort(iTag))

    End Sub

    ''' <summary>
    ''' Scans rows from the top and uses the first row whose column 20 contains the marker. The name
    ''' is trimmed before the "|" cut. Example: "±X±1|Salary±X±" gives a start of 1 and an end of
    ''' 12, so Mid(s, 4, 8) is "1|Salary", which becomes "Salary". If the second marker is missing,
    ''' Mid gets a negative length, and the handler logs the error while the result stays "".
    ''' </summary>
    Private Function GetXlShName_FirstOrTheOnlyCatInSw(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, Optional ByVal xlsplchr As String = "±X±") As String
        Dim iRow As Integer
        Dim iStart As Integer, iEnd As Integer
        GetXlShName_FirstOrTheOnlyCatInSw = ""
        On Error GoTo ErrHandler
        For iRow = 0 To msfg1.Rows - 1
            iStart = InStr(1, msfg1.get_TextMatrix(iRow, 20), xlsplchr, CompareMethod.Text)
            If iStart > 0 Then
                iEnd = InStr(iStart + Len(xlsplchr), msfg1.get_TextMatrix(iRow, 20), xlsplchr, CompareMethod.Text)
                GetXlShName_FirstOrTheOnlyCatInSw = Trim(Mid(msfg1.get_TextMatrix(iRow, 20), iStart + Len(xlsplchr), iEnd - iStart - Len(xlsplchr)))
                If InStr(1, GetXlShName_FirstOrTheOnlyCatInSw, "|") > 0 Then
                    GetXlShName_FirstOrTheOnlyCatInSw = Mid(GetXlShName_FirstOrTheOnlyCatInSw, InStr(1, GetXlShName_FirstOrTheOnlyCatInSw, "|") + 1)
                End If
                Exit For
            End If
        Next
        Exit Function

ErrHandler:
        Dim functionname As String = Err.Description & Space(10) & "GetXlShName_FirstOrTheOnlyCatInSw"
        Dim ask As Boolean = False
        Dim bytemode As Boolean = True
        msglog(functionname, ask, bytemode)
        Exit Function

    End Function

    ''' <summary>
    ''' Starting at sRow, walks up past rows whose column 9 is "0", then keeps climbing through the
    ''' adjacent non-"0" rows until one has the marker. Unlike the first helper, it returns the name
    ''' untrimmed, so callers apply Trim.
    ''' </summary>
    Private Function GetXlShName_GivenCat(ByRef msfg1 As AxwingridCAERPV1.Axwingrid, ByRef sRow As Integer, Optional ByRef xlsplchr As String = "±X±") As String
        Dim iRow As Integer
        Dim iStart As Integer, iEnd As Integer
        GetXlShName_GivenCat = ""
        On Error GoTo ErrHandler

        iRow = sRow
        While Trim(msfg1.get_TextMatrix(iRow, 9)) = "0"
            iRow = iRow - 1
            If iRow < 0 Then Exit Function
        End While
        While iRow >= 0
            If Trim(msfg1.get_TextMatrix(iRow, 9)) <> "0" Then
                If InStr(1, msfg1.get_TextMatrix(iRow, 20), xlsplchr, CompareMethod.Text) > 0 Then
                    iStart = InStr(1, msfg1.get_TextMatrix(iRow, 20), xlsplchr, CompareMethod.Text)
                    iEnd = InStr(iStart + 1, msfg1.get_TextMatrix(iRow, 20), xlsplchr, CompareMethod.Text)
                    GetXlShName_GivenCat = Mid(msfg1.get_TextMatrix(iRow, 20), iStart + Len(xlsplchr), iEnd - iStart - Len(xlsplchr))
                    If InStr(1, GetXlShName_GivenCat, "|") > 0 Then
                        GetXlShName_GivenCat = Mid(GetXlShName_GivenCat, InStr(1, GetXlShName_GivenCat, "|") + 1)
                    End If
                    Exit Function
                End If
            Else
                ' A "0" row ends the block above sRow, so markers in rows further up are never
                ' used.
                Exit While
            End If
            iRow = iRow - 1
        End While
        Exit Function

ErrHandler:
        Dim functionname As String = Err.Description & Space(10) & "GetXlShName_GivenCat"
        Dim ask As Boolean = False
        Dim bytemode As Boolean = True
        msglog(functionname, ask, bytemode)
        Exit Function

    End Function

End Module
