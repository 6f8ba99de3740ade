' Finds a ledger grid on the main form and reports where its supplier or customer GSTIN records
' lie. It first scans frmmain.msfg1 for a "name+index" entry matching the chosen ledger name, then
' takes the grid at that index from frmmain.MSFGsw. It searches that grid for the category's first
' row and its header columns, then walks down to the last row of that category. All results return
' through the ByRef arguments.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports Scripting
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.PowerPacks.printing.Compatibility.VB6
Imports ADODB.BlobTypeEnum
Imports ADODB.DataOperationEnum
Imports ADODB.DataTypeEnum
Imports ADODB.CursorLocationEnum
Imports ADODB.CommandTypeEnum
Imports ADODB.ConnectModeEnum
Imports ADODB.LockTypeEnum
Imports ADODB.CursorTypeEnum
Imports ADODB.ExecuteOptionEnum
Partial Module modFunction4
    Public Sub ReturnSuplierListGrid(ByRef MsfgSup As Object, ByRef start_row As Integer, ByRef End_row As Integer, ByRef namecol As Integer, ByRef GSTINCol As Integer, Optional ByVal customerlist As Boolean = False, Optional ByVal only_grd_return As Boolean = False, Optional ByRef gstin_status_col As Integer = 0, Optional ByRef gstin_from_web_col As Integer = 0)
        On Error GoTo errhand
        Dim row As Integer, Leadgcode As String, Forced, ledgername As String, category As String
        Dim row1 As Integer, arIndex As Integer, Msfg As String
        If customerlist = False Then
            ledgername = UCase("GSTSupplierInfo")
        Else
            ledgername = UCase("GSTClintlist")
        End If
        ' -1 means no match. If it stays -1, no output argument is assigned.
        arIndex = -1
        ' From row 20 on, column 17 holds entries such as "NAME+3". The text before "+" is
        ' compared case-insensitively with ledgername, and the number after it gives the index
        ' into MSFGsw.
        For row1 = 20 To frmmain.msfg1.Rows - 1
            Msfg = frmmain.msfg1.TextMatrix(row1, 17)
            If InStr(1, Msfg, "+") > 0 Then
                If UCase(Trim(ledgername)) = UCase(Trim(Mid(Msfg, 1, InStr(1, Msfg, "+") - 1))) Then arIndex = CShort(Trim(Mid(Msfg, InStr(1, Msfg, "+") + 1))) : Exit For
            End If
        Next
        If arIndex <> -1 Then
            MsfgSup = frmmain.MSFGsw(arIndex)
            ' only_grd_return stops here, so MsfgSup is set but the row and column arguments are
            ' left unchanged.
            If only_grd_return = True Then Exit Sub
            If MsfgSup.Rows > 0 Then
                If customerlist = False Then
                    start_row = searchforcategory(MsfgSup, "6.56.02.*.00.00", 0, 0)
                    GSTINCol = GetGSTColnum(MsfgSup, "6.56.02.*.00.00", "GSTIN", start_row)
                    namecol = GetGSTColnum(MsfgSup, "6.56.02.*.00.00", "Name", start_row)
                    category = "6.56.02.*.00.00"
                Else
                    start_row = searchforcategory(MsfgSup, "6.50.04.*.00.00", 0, 0, "")
                    GSTINCol = GetGSTColnum(MsfgSup, "6.50.04.*.00.00", "GSTIN", start_row)
                    namecol = GetGSTColnum(MsfgSup, "6.50.04.*.00.00", "Name", start_row)
                    gstin_status_col = GetGSTColnum(MsfgSup, "6.50.04.*.00.00", "GSTIN Status", start_row)
                    gstin_from_web_col = GetGSTColnum(MsfgSup, "6.50.04.*.00.00", "GSTINfromWEB", start_row)
                    category = "6.50.04.*.00.00"
                End If
                ' Column 14 holds each row's category code. End_row becomes the row before the
                ' first row whose code differs. If every row to the end matches, End_row is not
                ' assigned.
                For row = start_row To MsfgSup.Rows - 1
                    Leadgcode = MsfgSup.TextMatrix(row, 14)
                    If Trim(Leadgcode) <> category Then End_row = row - 1 : Exit For
                Next
            End If
        End If
Exit Sub
errhand:
        ' After any runtime error, the sub logs the error and exits, and outputs assigned before
        ' the error keep their values.
        msglog(Err.Description & Space(10) & "Update_resultgrid")
    End Sub

End Module
